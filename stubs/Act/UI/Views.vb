' Stand-in for the CRM host's API (Act.UI views): list and detail views of the four regions, the
' task list and calendar, with the class names the plug-ins test for and the detail views' tabs.

Imports Act.Framework.MutableEntities

Namespace Act.UI
    Public Interface IView
        ReadOnly Property Name As String
    End Interface
    Public Interface IContactDetailView
        Inherits IView
    End Interface
    Public Interface IGroupDetailView
        Inherits IView
    End Interface
    Public Interface ICompanyDetailView
        Inherits IView
    End Interface
    Public Interface IOpportunityDetailView
        Inherits IView
    End Interface
    Public Interface IProvideSelectedGroups
        Function GetSelectedGroups() As Act.Framework.Groups.GroupList
    End Interface
    Public Interface IProvideSelectedCompanies
        Function GetSelectedCompanies() As Act.Framework.Companies.CompanyList
    End Interface

    Public Class ViewEventArgs
        Inherits EventArgs
        Private ReadOnly _view As IView
        Public Sub New(view As IView)
            _view = view
        End Sub
        Public ReadOnly Property View As IView
            Get
                Return _view
            End Get
        End Property
    End Class

    ''' <summary>Common part of the host's views: a control shown in the window's view area for one region.</summary>
    Public MustInherit Class EntityViewBase
        Inherits System.Windows.Forms.UserControl
        Implements IView
        Protected ReadOnly App As ActApplication
        Friend ReadOnly Shadows Region As String

        Protected Sub New(app As ActApplication, region As String)
            Me.App = app : Me.Region = region
            Dock = System.Windows.Forms.DockStyle.Fill
            MyBase.Name = Me.GetType().Name
        End Sub

        Public Shadows ReadOnly Property Name As String Implements IView.Name
            Get
                Return MyBase.Name
            End Get
        End Property

        Friend Function Manager() As MutableEntityManager
            Return App.ManagerOf(Region)
        End Function

        ''' <summary>Shows the current data again.</summary>
        Public MustOverride Sub RefreshView()
    End Class

    ''' <summary>A list view: the region's current list in a grid; a double click opens the record.</summary>
    Public MustInherit Class EntityListViewBase
        Inherits EntityViewBase
        Protected ReadOnly grid As New Act.Shared.Windows.Forms.ActFlexGrid

        Protected Sub New(app As ActApplication, region As String)
            MyBase.New(app, region)
            grid.ContextMenu = New System.Windows.Forms.ContextMenu
            Controls.Add(grid)
            AddHandler grid.DoubleClick, Sub() If grid.SelectedItems.Count > 0 Then App.ShowRecord(Region, DirectCast(grid.SelectedItems(0).Tag, MutableEntity))
            AddHandler grid.SelectedIndexChanged, Sub()
                                                      Dim list = App.ApplicationState.CurrentListOf(Region)
                                                      If list Is Nothing Then Return
                                                      list.TaggedItems.Clear()
                                                      For Each it As System.Windows.Forms.ListViewItem In grid.SelectedItems
                                                          list.TaggedItems.Add(DirectCast(it.Tag, MutableEntity))
                                                      Next
                                                  End Sub
        End Sub

        Public Overrides Sub RefreshView()
            grid.BeginUpdate()
            grid.Items.Clear() : grid.Columns.Clear()
            Dim fields = Manager().GetMutableEntityFieldDescriptors().Where(Function(f) f.PropertyType Is GetType(String)).Take(5).ToList()
            For Each f In fields
                grid.Columns.Add(f.DisplayName, 140)
            Next
            Dim list = App.ApplicationState.CurrentListOf(Region)
            If list IsNot Nothing Then
                For Each e As MutableEntity In list
                    Dim it As New System.Windows.Forms.ListViewItem(fields.Select(Function(f) CStr(If(f.GetValue(e), ""))).ToArray())
                    it.Tag = e
                    grid.Items.Add(it)
                Next
            End If
            grid.EndUpdate()
        End Sub

        Friend Function SelectedRecords() As List(Of MutableEntity)
            Return grid.SelectedItems.Cast(Of System.Windows.Forms.ListViewItem)().Select(Function(i) DirectCast(i.Tag, MutableEntity)).ToList()
        End Function
    End Class

    ''' <summary>A detail view: the current record's fields above, the tabs (history, notes, ...) below.</summary>
    Public MustInherit Class EntityDetailViewBase
        Inherits EntityViewBase
        Protected ReadOnly fieldPanel As New System.Windows.Forms.TableLayoutPanel
        Protected ReadOnly tabPanel As New System.Windows.Forms.Panel
        Protected ReadOnly tabs As New Act.UI.TabPage.ActTabControl
        Private ReadOnly _editors As New Dictionary(Of String, System.Windows.Forms.TextBox)
        Private _shown As MutableEntity
        Friend ReadOnly HistoryGrid As New Act.Shared.Windows.Forms.ActFlexGrid
        Friend ReadOnly NotesGrid As New Act.Shared.Windows.Forms.ActFlexGrid
        Friend ReadOnly LinkedGrids As New Dictionary(Of String, Act.Shared.Windows.Forms.ActFlexGrid)

        Protected Sub New(app As ActApplication, region As String, linkedRegions As String())
            MyBase.New(app, region)
            fieldPanel.Dock = System.Windows.Forms.DockStyle.Fill
            fieldPanel.AutoScroll = True
            fieldPanel.ColumnCount = 4
            tabPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            tabPanel.Height = 200
            tabs.Dock = System.Windows.Forms.DockStyle.Fill
            tabPanel.Controls.Add(tabs)
            AddTab("History", HistoryGrid, "Date", "Type", "Regarding")
            AddTab("Notes", NotesGrid, "Date", "Note")
            For Each r In linkedRegions
                Dim g As New Act.Shared.Windows.Forms.ActFlexGrid
                LinkedGrids(r) = g
                AddTab(App.PluralOf(r), g, "Name")
                AddHandler g.DoubleClick, Sub(s, e)
                                              Dim gg = DirectCast(s, System.Windows.Forms.ListView)
                                              If gg.SelectedItems.Count > 0 Then App.ShowRecord(App.RegionOf(DirectCast(gg.SelectedItems(0).Tag, MutableEntity)), DirectCast(gg.SelectedItems(0).Tag, MutableEntity))
                                          End Sub
            Next
            Controls.Add(fieldPanel)
            Controls.Add(tabPanel)
        End Sub

        Private Sub AddTab(title As String, grid As Act.Shared.Windows.Forms.ActFlexGrid, ParamArray columns As String())
            Dim page As New System.Windows.Forms.TabPage(title) With {.Name = "tab" & title.Replace(" ", "")}
            grid.ContextMenu = New System.Windows.Forms.ContextMenu
            For Each c In columns
                grid.Columns.Add(c, 160)
            Next
            page.Controls.Add(grid)
            tabs.TabPages.Add(page)
        End Sub

        ''' <summary>The record shown: the region's current record.</summary>
        Friend ReadOnly Property Record As MutableEntity
            Get
                Return App.ApplicationState.CurrentOf(Region)
            End Get
        End Property

        Public Overrides Sub RefreshView()
            SaveEdits()
            Dim e = Record
            _shown = e
            fieldPanel.SuspendLayout()
            fieldPanel.Controls.Clear() : _editors.Clear()
            Dim fields = Manager().GetMutableEntityFieldDescriptors()
            fieldPanel.RowCount = CInt(Math.Ceiling(fields.Length / 2))
            For Each f In fields
                fieldPanel.Controls.Add(New System.Windows.Forms.Label With {.Text = f.DisplayName, .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left})
                Dim tb As New System.Windows.Forms.TextBox With {.Name = f.Name, .Width = 220, .ReadOnly = f.IsReadOnly OrElse e Is Nothing}
                If e IsNot Nothing Then tb.Text = CStr(If(f.GetValue(e), ""))
                _editors(f.Name) = tb
                fieldPanel.Controls.Add(tb)
            Next
            fieldPanel.ResumeLayout()
            Fill(HistoryGrid, If(e Is Nothing, {}, App.ActFramework.Histories.GetHistories(e)).Select(Function(h) New Object() {h, h.StartTime.ToString("g"), h.HistoryTypeName, h.Regarding}))
            Fill(NotesGrid, If(e Is Nothing, {}, App.ActFramework.Notes.GetNotes(e)).Select(Function(n) New Object() {n, n.StartTime.ToString("g"), n.Details}))
            For Each kv In LinkedGrids
                Fill(kv.Value, App.ManagerOf(kv.Key).Linked(e).Select(Function(x) New Object() {x, x.ToString()}))
            Next
        End Sub

        Private Shared Sub Fill(grid As System.Windows.Forms.ListView, rows As IEnumerable(Of Object()))
            grid.Items.Clear()
            For Each r In rows
                Dim it As New System.Windows.Forms.ListViewItem(r.Skip(1).Select(Function(o) CStr(o)).ToArray()) With {.Tag = r(0)}
                grid.Items.Add(it)
            Next
        End Sub

        ''' <summary>Writes the edited field values of the shown record back (as the host does when the record is left).</summary>
        Friend Sub SaveEdits()
            If _shown Is Nothing Then Return
            Dim changed = False
            For Each kv In _editors
                Dim f = Manager().GetMutableEntityFieldDescriptor(kv.Key, False)
                If f Is Nothing OrElse f.IsReadOnly Then Continue For
                If CStr(If(f.GetValue(_shown), "")) <> kv.Value.Text Then
                    f.SetValue(_shown, kv.Value.Text) : changed = True
                End If
            Next
            If changed Then _shown.Update()
        End Sub

        Friend Function FieldEditor(name As String) As System.Windows.Forms.TextBox
            Dim tb As System.Windows.Forms.TextBox = Nothing
            _editors.TryGetValue(name, tb)
            Return tb
        End Function
    End Class
End Namespace

Namespace Act.UI.TabPage
    ''' <summary>The tab control of the host's detail views.</summary>
    Public Class ActTabControl
        Inherits System.Windows.Forms.TabControl
    End Class
End Namespace

Namespace Act.UI.ContactViews
    Public Class ContactDetailView
        Inherits Act.UI.EntityDetailViewBase
        Implements Act.UI.IContactDetailView
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Contact", New String() {"Group", "Company", "Opportunity"})
        End Sub
    End Class
    Public Class ContactListView
        Inherits Act.UI.EntityListViewBase
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Contact")
        End Sub
    End Class
End Namespace

Namespace Act.UI.Groups.Views
    Public Class GroupDetailView
        Inherits Act.UI.EntityDetailViewBase
        Implements Act.UI.IGroupDetailView
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Group", New String() {"Contact", "Company", "Opportunity"})
        End Sub
    End Class
    Public Class GroupListView
        Inherits Act.UI.EntityListViewBase
        Implements Act.UI.IProvideSelectedGroups
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Group")
        End Sub
        Public Function GetSelectedGroups() As Act.Framework.Groups.GroupList Implements Act.UI.IProvideSelectedGroups.GetSelectedGroups
            Return App.ActFramework.Groups.GetGroupsByID(Nothing, SelectedRecords().Select(Function(e) e.ID).ToArray())
        End Function
    End Class
End Namespace

Namespace Act.UI.Companies.Views
    Public Class CompanyDetailView
        Inherits Act.UI.EntityDetailViewBase
        Implements Act.UI.ICompanyDetailView
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Company", New String() {"Contact", "Group", "Opportunity"})
        End Sub
    End Class
    Public Class CompanyListView
        Inherits Act.UI.EntityListViewBase
        Implements Act.UI.IProvideSelectedCompanies
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Company")
        End Sub
        Public Function GetSelectedCompanies() As Act.Framework.Companies.CompanyList Implements Act.UI.IProvideSelectedCompanies.GetSelectedCompanies
            Return App.ActFramework.Companies.GetCompaniesByID(Nothing, SelectedRecords().Select(Function(e) e.ID).ToArray())
        End Function
    End Class
End Namespace

Namespace Act.UI.OpportunityView
    Public Class OpportunityDetailView
        Inherits Act.UI.EntityDetailViewBase
        Implements Act.UI.IOpportunityDetailView
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Opportunity", New String() {"Contact", "Group", "Company"})
        End Sub
    End Class
    Public Class OpportunityListView
        Inherits Act.UI.EntityListViewBase
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Opportunity")
        End Sub
    End Class
End Namespace
