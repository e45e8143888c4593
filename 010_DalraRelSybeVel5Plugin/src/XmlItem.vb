''' <summary>
''' Holds one node of a simple tree: a name, a text value, an attribute map and a list of child
''' nodes. The getters return String.Empty in place of Nothing, and the lookup helpers match child
''' names without regard to case.
''' </summary>
Public Class XmlItem
    Public Property Name() As String
        Get
            ' A setter may store Nothing, but callers never see it through this getter.
            If _Name IsNot Nothing Then Return _Name
            Return String.Empty
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property Value() As String
        Get
            If _Value IsNot Nothing Then Return _Value
            Return String.Empty

        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property
    Public ReadOnly Property Attributes() As Dictionary(Of String, String)
        Get
            Return _Attributes
        End Get
    End Property
    Public ReadOnly Property Children() As List(Of XmlItem)
        Get
            Return _Children
        End Get
    End Property

    Public Function filterChildren(ByVal sName As String) As List(Of XmlItem)
        Dim Result As New List(Of XmlItem)
        For Each oXmlItem As XmlItem In Children
            ' ToLower uses the current culture, so the names compare case-insensitively under that
            ' culture's rules.
            If oXmlItem.Name.ToLower = sName.ToLower Then
                Result.Add(oXmlItem)
            End If
        Next
        Return Result
    End Function

    Public Function firstChild(ByVal sName As String) As XmlItem
        For Each oXmlItem As XmlItem In Children
            If oXmlItem.Name.ToLower = sName.ToLower Then Return oXmlItem
        Next
        ' Returns a new empty item instead of Nothing, so chained lookups cannot fail on Nothing;
        ' use containsChild to tell a missing child apart from an empty one.
        Return New XmlItem()
    End Function

    Public Function containsChild(ByVal sName As String) As Boolean
        For Each oXmlItem As XmlItem In Children
            If oXmlItem.Name.ToLower = sName.ToLower Then Return True
        Next
        Return False
    End Function

    Public Sub New()
        _Name = String.Empty
        _Value = String.Empty
        _Attributes = New Dictionary(Of String, String)
        _Children = New List(Of XmlItem)
    End Sub

    Public Overrides Function ToString() As String
        Return "<XmlItem> " & Me._Name
    End Function

    Private _Name As String
    Private _Value As String
    Private _Attributes As Dictionary(Of String, String)
    Private _Children As List(Of XmlItem)
End Class
