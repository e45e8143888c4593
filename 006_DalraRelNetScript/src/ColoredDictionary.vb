''' <summary>
''' A named list of values and their descriptions, shown by the editor as a tab of its own. The
''' color underlines a value in the code and colors the tab's list, the image is the tab's icon.
''' </summary>
Public Class ColoredDictionary

    Private m_sName As String
    Private m_oColor As Color
    Private m_oImage As Image
    Private m_oDictionary As New Dictionary(Of String, String)

    Public Sub New(ByVal Name As String, ByVal oColor As Color, ByVal oImage As Image)
        m_sName = Name
        m_oColor = oColor
        m_oImage = oImage
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_sName
        End Get
    End Property

    Public ReadOnly Property Color() As Color
        Get
            Return m_oColor
        End Get
    End Property

    Public ReadOnly Property Image() As Image
        Get
            Return m_oImage
        End Get
    End Property

    ''' <summary>
    ''' Value (as written in the code) to description.
    ''' </summary>
    Public ReadOnly Property Dictionary() As Dictionary(Of String, String)
        Get
            Return m_oDictionary
        End Get
    End Property

    Public Function Contains(ByVal Value As String) As Boolean
        Return m_oDictionary.ContainsKey(Value)
    End Function

    Default Public ReadOnly Property Item(ByVal Key As String) As String
        Get
            Return m_oDictionary(Key)
        End Get
    End Property

    ''' <summary>
    ''' A value given twice keeps the last description.
    ''' </summary>
    Public Sub Add(ByVal Value As String, ByVal Description As String)
        m_oDictionary(Value) = Description
    End Sub

End Class
