' Stand-in for the CRM host's API (Act.UI.Core): command bars (menu bar, toolbar) whose controls the
' host window shows as its main menu; plug-ins add and remove items by URN.

Namespace Act.UI.Core

    ''' <summary>A menu or toolbar entry, addressed by its command URN; it may hold sub-items.</summary>
    Public Class CommandBarControl
        Inherits System.ComponentModel.Component

        Public Enum ItemDisplayStyle
            Text
            Image
            ImageAndText
        End Enum

        Private ReadOnly _subItems As New List(Of CommandBarControl)
        Private _visible As Boolean = True
        Friend Owner As Object ' CommandBarCollection that renders it

        Public Property Text As String
        Public Property ToolTip As String
        Public Property Command As String = String.Empty
        Public Property DisplayStyle As ItemDisplayStyle = ItemDisplayStyle.Text
        Public Property Icon As System.Drawing.Icon
        Public Property LargeImage As System.Drawing.Image
        Public Property HasSeparator As Boolean
        Public Property ShortcutKeys As System.Windows.Forms.Keys() = New System.Windows.Forms.Keys() {}
        Public Property Enabled As Boolean = True

        Public Sub New(text As String, command As String)
            Me.Text = text : Me.Command = If(command, String.Empty)
        End Sub

        Public Property IsVisible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        ''' <summary>The sub-items (an empty array when there are none).</summary>
        Public ReadOnly Property SubItems As CommandBarControl()
            Get
                Return _subItems.ToArray()
            End Get
        End Property

        Public Sub AddSubItem(item As CommandBarControl)
            _subItems.Add(item)
            Changed()
        End Sub
        Public Sub AddSubItem(item As CommandBarControl, index As Integer)
            _subItems.Insert(Math.Min(Math.Max(index, 0), _subItems.Count), item)
            Changed()
        End Sub
        Public Sub RemoveSubItem(item As CommandBarControl)
            _subItems.Remove(item)
            Changed()
        End Sub

        Friend Function Find(urn As String) As CommandBarControl
            If String.Equals(Command, urn, StringComparison.OrdinalIgnoreCase) Then Return Me
            For Each s In _subItems
                Dim f = s.Find(urn)
                If f IsNot Nothing Then Return f
            Next
            Return Nothing
        End Function

        Friend Sub Changed()
            Dim c = TryCast(Owner, CommandBarCollection)
            If c IsNot Nothing Then c.OnChanged()
            For Each s In _subItems
                s.Owner = Owner
            Next
        End Sub

        ''' <summary>Runs the entry's command (a click on it).</summary>
        Public Overridable Sub PerformClick()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A clickable entry; Click is raised when the user picks it.</summary>
    Public Class CommandBarButton
        Inherits CommandBarControl
        Private ReadOnly _handler As EventHandler

        Public Event Click(ByVal CommandBarControl As Object, ByVal e As EventArgs)

        Public Sub New(text As String, toolTip As String, handler As EventHandler, command As String, iconName As String)
            MyBase.New(text, command)
            Me.ToolTip = toolTip
            _handler = handler
        End Sub

        Public Overrides Sub PerformClick()
            If _handler IsNot Nothing Then _handler(Me, EventArgs.Empty)
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The entries of one bar, by index or URN.</summary>
    Public Class CommandBarControlCollection
        Implements IEnumerable
        Private ReadOnly _bar As CommandBar
        Friend ReadOnly Items As New List(Of CommandBarControl)
        Friend Sub New(bar As CommandBar)
            _bar = bar
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As CommandBarControl
            Get
                Return Items(index)
            End Get
        End Property
        ''' <summary>The entry (at any depth) with this URN, or Nothing.</summary>
        Default Public ReadOnly Property Item(urn As String) As CommandBarControl
            Get
                For Each c In Items
                    Dim f = c.Find(urn)
                    If f IsNot Nothing Then Return f
                Next
                Return Nothing
            End Get
        End Property
        Public Sub Add(c As CommandBarControl)
            Items.Add(c)
            c.Owner = _bar.Owner
            c.Changed()
        End Sub
        Public Sub Insert(index As Integer, c As CommandBarControl)
            Items.Insert(index, c)
            c.Owner = _bar.Owner
            c.Changed()
        End Sub
        Public Sub Remove(c As CommandBarControl)
            Items.Remove(c)
            _bar.Owner.OnChanged()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class CommandBar
        Private ReadOnly _name As String
        Private ReadOnly _controls As CommandBarControlCollection
        Friend Owner As CommandBarCollection
        Public Sub New(name As String)
            _name = name
            _controls = New CommandBarControlCollection(Me)
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property ControlCollection As CommandBarControlCollection
            Get
                Return _controls
            End Get
        End Property
        ''' <summary>Lays the bar out again (the host window rebuilds its menu).</summary>
        Public Sub RecalcLayout()
            Owner.OnChanged()
        End Sub
    End Class

    ''' <summary>All command bars of the window, by index or name.</summary>
    Public Class CommandBarCollection
        Private ReadOnly _bars As New List(Of CommandBar)
        Friend Event Changed As EventHandler

        Public Sub Add(bar As CommandBar)
            bar.Owner = Me
            _bars.Add(bar)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _bars.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As CommandBar
            Get
                Return _bars(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As CommandBar
            Get
                Return _bars.FirstOrDefault(Function(b) String.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        ''' <summary>The entry with this URN on any bar.</summary>
        Public Function GetBarControl(urn As String) As CommandBarControl
            For Each b In _bars
                Dim c = b.ControlCollection(urn)
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function
        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
