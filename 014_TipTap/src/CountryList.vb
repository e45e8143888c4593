''' <summary>The countries of the telephony settings, found by index or by country code, each with its areas.</summary>
Public Class CountryList
    Inherits List(Of CountryItem)

    ''' <summary>Nothing when no country has this code.</summary>
    Default Public Overloads ReadOnly Property Item(ByVal Code As String) As CountryItem
        Get
            Return Find(Function(o) o.Code = Code)
        End Get
    End Property

    ''' <summary>The country codes, separated by commas.</summary>
    Public Overrides Function ToString() As String
        Return String.Join(",", ConvertAll(Function(o) o.Code))
    End Function

End Class

Public Class CountryItem

    Private ReadOnly m_Areas As New AreaList

    Public Sub New(ByVal Name As String, ByVal Code As String)
        Me.Name = Name
        Me.Code = Code
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property Code As String

    Public ReadOnly Property Areas As AreaList
        Get
            Return m_Areas
        End Get
    End Property

    Public ReadOnly Property HaveAreaList As Boolean
        Get
            Return m_Areas.Count > 0
        End Get
    End Property

    Public Sub AddArea(ByVal Code As String, ByVal Name As String)
        m_Areas.Add(New AreaItem(Code, Name))
    End Sub

End Class

''' <summary>The areas of one country, found by index or by area code.</summary>
Public Class AreaList
    Inherits List(Of AreaItem)

    ''' <summary>Nothing when no area has this code.</summary>
    Default Public Overloads ReadOnly Property Item(ByVal Code As String) As AreaItem
        Get
            Return Find(Function(o) o.Code = Code)
        End Get
    End Property

End Class

Public Class AreaItem

    Public Sub New(ByVal Code As String, ByVal Name As String)
        Me.Code = Code
        Me.Name = Name
    End Sub

    Public ReadOnly Property Code As String
    Public ReadOnly Property Name As String

End Class
