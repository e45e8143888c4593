Option Strict On
Option Explicit On

Imports Act.Shared.Collections.Specialized
Imports Act.Shared.Collections
Imports Act.Shared

Public Class XmlItem

#Region "Constructors"

#End Region


#Region "Properties"
    ''' <summary> Name </summary>
    Private _Name As String = String.Empty
    ''' <summary>
    ''' Never returns Nothing. If Nothing is assigned, it reads back as an empty string.
    ''' </summary>
    Public Property Name As String
        Get
            If _Name IsNot Nothing Then
                Return _Name
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    ''' <summary> Value </summary>
    Private _Value As String = String.Empty
    ''' <summary>
    ''' Follows the same rule as Name.
    ''' </summary>
    Public Property Value As String
        Get
            If _Value IsNot Nothing Then
                Return _Value
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property

#End Region

#Region "Attributes"
    ''' <summary>
    ''' Represents the CustomAttributes Stored in the XMLItem
    ''' </summary>
    ''' <value>
    ''' IDictionary representing the Attributes of this XMLItem
    ''' </value>
    ''' <returns>
    ''' IDictionary representing the Attributes of this XMLItem
    ''' </returns>
    Private _Attributes As New System.Collections.Generic.Dictionary(Of String, String)
    ''' <summary>
    ''' The returned dictionary is this item's own store, so editing it changes the item.
    ''' </summary>
    Public ReadOnly Property Attributes() As Dictionary(Of String, String)
        Get
            Return _Attributes
        End Get
    End Property

    ''' <summary>
    ''' Represents the Children Stored in the XMLItem
    ''' </summary>
    ''' <value>
    ''' System.Collections.Generic.List(Of XMLItem) representing the Children of this XMLItem
    ''' </value>
    ''' <returns>
    ''' System.Collections.Generic.List(Of XMLItem) representing the Children of this XMLItem
    ''' </returns>
    Private _Children As New System.Collections.Generic.List(Of XmlItem)
    Public ReadOnly Property Children() As List(Of XmlItem)
        Get
            Return _Children
        End Get
    End Property

    ''' <summary>
    ''' Matches names case-insensitively and returns a new list in child order, empty when nothing
    ''' matches. Editing that list leaves Children unchanged.
    ''' </summary>
    Public Function filterChildren(ByVal sName As String) As List(Of XmlItem)
        Dim oFiltered As New List(Of XmlItem)

        For Each oItem As XmlItem In Children
            If String.Compare(oItem.Name, sName, True) = 0 Then
                oFiltered.Add(oItem)
            End If
        Next
        Return oFiltered

    End Function

    ''' <summary>
    ''' sName must not be Nothing. Returns the first match, or a new empty item instead of Nothing,
    ''' so use containsChild to detect a miss.
    ''' </summary>
    Public Function firstChild(ByVal sName As String) As XmlItem
        For Each oChind As XmlItem In Children
            If (oChind.Name.ToLower = sName.ToLower) Then
                Return oChind
            End If
        Next
        Return New XmlItem()
    End Function

    Public Function containsChild(ByVal sName As String) As Boolean
        For Each oChind As XmlItem In Children
            If (oChind.Name.ToLower = sName.ToLower) Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "Determination of the changed data"

#End Region

    Public Overrides Function ToString() As String
        Return "<XmlItem> " & _Name
    End Function

End Class
