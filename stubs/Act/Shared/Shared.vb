' Stand-in for the CRM host's API (Act.Shared): sort criteria, preference values, trace, and the
' host's grid and menu-image controls; only what the suite's parts call.

Namespace Act.Shared.Collections
    ''' <summary>A data record of a list.</summary>
    Public Interface IData
        ReadOnly Property ID As Guid
    End Interface

    ''' <summary>A sorted list of data records.</summary>
    Public Class DataList(Of T As IData)
        Public Property SortCriteria As SortCriteria()
    End Class

    Public Class SortCriteria
        Public Property [Property] As Object
        Public Property Direction As System.ComponentModel.ListSortDirection
        Public Sub New(prop As Object, direction As System.ComponentModel.ListSortDirection)
            [Property] = prop : Me.Direction = direction
        End Sub
    End Class
End Namespace

Namespace Act.Shared.Config
    ''' <summary>A stored preference value.</summary>
    Public Class Value
        Private ReadOnly _name As String
        Private ReadOnly _value As Object
        Public Sub New(name As String, value As Object)
            _name = name : _value = value
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public Function GetObjectValue() As Object
            Return _value
        End Function
    End Class

    ''' <summary>A node of the preference tree and the names of the values below it.</summary>
    Public Class Key
        Private ReadOnly _name As String
        Private ReadOnly _keys As String()
        Public Sub New(name As String, keys As String())
            _name = name : _keys = keys
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public Function GetValueKeys() As String()
            Return _keys
        End Function
    End Class
End Namespace

Namespace Act.Shared.Diagnostics
    Public Enum TraceCategory
        General = 0
        [Error] = 1
        Application = 2
    End Enum

    ''' <summary>The host's trace log: lines go to System.Diagnostics.Trace with category and level.</summary>
    Public NotInheritable Class Trace
        Private Sub New()
        End Sub
        Public Shared Sub WriteLine(message As String, category As TraceCategory, level As TraceLevel)
            System.Diagnostics.Trace.WriteLine(message, category.ToString() & "/" & level.ToString())
        End Sub
    End Class
End Namespace

Namespace Act.Shared.Windows.Forms
    ''' <summary>The host's grid (lists, tabs): a ListView whose rows carry their records in Tag.</summary>
    Public Class ActFlexGrid
        Inherits System.Windows.Forms.ListView
        Public Sub New()
            View = System.Windows.Forms.View.Details
            FullRowSelect = True
            Dock = System.Windows.Forms.DockStyle.Fill
            HideSelection = False
        End Sub
    End Class

    ''' <summary>Images for classic menu items, by index key of its image list.</summary>
    Public Class MenuImage
        Inherits System.ComponentModel.Component
        Private ReadOnly _keys As New Dictionary(Of System.Windows.Forms.MenuItem, String)
        Public Property ImageList As System.Windows.Forms.ImageList
        Public Sub SetMenuImage(item As System.Windows.Forms.MenuItem, key As String)
            _keys(item) = key
        End Sub
        Public Function GetMenuImage(item As System.Windows.Forms.MenuItem) As String
            Dim k As String = Nothing
            _keys.TryGetValue(item, k)
            Return k
        End Function
    End Class
End Namespace
