' Holds the plain value objects for the radius search: a country entry with a numeric code, a name
' and a culture string, and a postal-code entry tied to a numeric country code. Both classes only
' store values. Each parameterised constructor chains to the default one first, so a Nothing or
' empty string argument leaves that field at String.Empty.
Imports DalraRel.SybeVel6.Plugin.UmkreisSuche
Namespace UmkreisSuche
Public Class MSGeoDatCountryItem
    Private m_lCountryCode As Integer
    Private m_sCountry As String
    Private m_sCulture As String

    Public Sub New()
        m_lCountryCode = 0
        m_sCountry = String.Empty
        m_sCulture = String.Empty
    End Sub

    ''' <summary>
    ''' Fields start at 0 and String.Empty through Me.New(). The code is then copied as given, while
    ''' a Nothing or empty name or culture is skipped.
    ''' </summary>
    Public Sub New(ByVal lCountryCode As Integer, _
                   ByVal sCountry As String, _
                   ByVal sCulture As String)
        Me.New()

        m_lCountryCode = lCountryCode
        If Not String.IsNullOrEmpty(sCountry) Then
            m_sCountry = sCountry
        End If
        If Not String.IsNullOrEmpty(sCulture) Then
            m_sCulture = sCulture
        End If
    End Sub

    Public Property CountryCode() As Integer
        Get
            Return (m_lCountryCode)
        End Get
        Set(ByVal value As Integer)
            m_lCountryCode = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the constructor, the Country and Culture setters store any value, including Nothing
    ''' or an empty string.
    ''' </summary>
    Public Property Country() As String
        Get
            Return (m_sCountry)
        End Get
        Set(ByVal value As String)
            m_sCountry = value
        End Set
    End Property

    Public Property Culture() As String
        Get
            Return (m_sCulture)
        End Get
        Set(ByVal value As String)
            m_sCulture = value
        End Set
    End Property
End Class

Public Class MSGeoDatItem
    Private m_sZIP As String
    Private m_lCountryCode As Integer

    Public Property ZIP() As String
        Get
            Return (m_sZIP)
        End Get
        Set(ByVal value As String)
            m_sZIP = value
        End Set
    End Property

    Public Property CountryCode() As Integer
        Get
            Return (m_lCountryCode)
        End Get
        Set(ByVal value As Integer)
            m_lCountryCode = value
        End Set
    End Property

    ''' <summary>
    ''' A default item has an empty ZIP and country code 49. The two-argument constructor always
    ''' overwrites the code, so 49 remains only when this constructor is used directly.
    ''' </summary>
    Public Sub New()
        m_sZIP = String.Empty
        m_lCountryCode = 49
    End Sub

    Public Sub New(ByVal ZIP As String, _
                   ByVal CountryCode As Integer)
        Me.New()

        If Not String.IsNullOrEmpty(ZIP) Then
            m_sZIP = ZIP
        End If
        m_lCountryCode = CountryCode
    End Sub
End Class
End Namespace
