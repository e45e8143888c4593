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

        ''' <summary>A context menu with the host's own entries (text, action; Nothing = an entry without a job here).</summary>
        Friend Shared Function HostMenu(ParamArray entries As Object()) As System.Windows.Forms.ContextMenu
            Dim menu As New System.Windows.Forms.ContextMenu
            For i = 0 To entries.Length - 1 Step 2
                Dim action = TryCast(entries(i + 1), Action)
                Dim mi As New System.Windows.Forms.MenuItem(CStr(entries(i)))
                If action IsNot Nothing Then AddHandler mi.Click, Sub() action()
                menu.MenuItems.Add(mi)
            Next
            Return menu
        End Function

        ''' <summary>The entries of the tabs, the task list and the calendar.</summary>
        Friend Shared Function ItemMenu(app As ActApplication, selected As Func(Of IEnumerable(Of Object))) As System.Windows.Forms.ContextMenu
            Return HostMenu("Schedule...", Nothing,
                            "Record History...", New Action(Sub() app.ShowDialogOf(New Act.UI.History.NuRecordHistoryDialog(app))),
                            "Insert Note...", New Action(Sub() app.ShowDialogOf(New Act.UI.Notes.NuInsertNoteDialog(app))),
                            "Edit...", Nothing,
                            "Delete", New Action(Sub()
                                                     For Each item In selected().OfType(Of Act.Framework.AttachedItem)().ToList()
                                                         item.Delete()
                                                     Next
                                                     app.RefreshLoadedViews()
                                                 End Sub),
                            "Print...", Nothing,
                            "Customize Columns...", Nothing)
        End Function
    End Class

    ''' <summary>A list view: the region's current list in a grid; a double click opens the record.</summary>
    Public MustInherit Class EntityListViewBase
        Inherits EntityViewBase
        Protected ReadOnly grid As New Act.Shared.Windows.Forms.ActFlexGrid

        Protected Sub New(app As ActApplication, region As String)
            MyBase.New(app, region)
            grid.ContextMenu = HostMenu("Lookup Selected", New Action(Sub() LookupRecords(SelectedRecords())),
                                        "Lookup All", New Action(Sub() LookupRecords(Manager().Records)),
                                        "Omit Selected", New Action(Sub()
                                                                        Dim list = App.ApplicationState.CurrentListOf(Region)
                                                                        Dim sel = SelectedRecords()
                                                                        LookupRecords(If(list Is Nothing, New List(Of MutableEntity), list.Items).Where(Function(e) Not sel.Contains(e)).ToList())
                                                                    End Sub),
                                        "Sort...", New Action(Sub()
                                                                  Dim first = Manager().Fields.FirstOrDefault()
                                                                  Dim list = App.ApplicationState.CurrentListOf(Region)
                                                                  If first Is Nothing OrElse list Is Nothing Then Return
                                                                  App.ApplicationState.SetList(Region, Manager().ListOf(list.Items, {New Act.Shared.Collections.SortCriteria(first, System.ComponentModel.ListSortDirection.Ascending)}), Nothing)
                                                              End Sub),
                                        "Customize Columns...", Nothing,
                                        "Print...", Nothing,
                                        "Export to Excel...", Nothing,
                                        "Select All", New Action(Sub()
                                                                     For Each it As System.Windows.Forms.ListViewItem In grid.Items
                                                                         it.Selected = True
                                                                     Next
                                                                 End Sub))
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

        ''' <summary>Makes the records the region's current list.</summary>
        Private Sub LookupRecords(records As IEnumerable(Of MutableEntity))
            App.ApplicationState.SetList(Region, Manager().ListOf(records.ToList(), Nothing), Nothing)
        End Sub
    End Class

    ''' <summary>A detail view: the current record's fields above (PanelDetail), a splitter, the tabs below
    ''' (history, notes, activities, opportunities and the linked records).</summary>
    Public MustInherit Class EntityDetailViewBase
        Inherits EntityViewBase
        Protected ReadOnly PanelDetail As New System.Windows.Forms.TableLayoutPanel
        Protected ReadOnly tabPanel As New System.Windows.Forms.Panel
        Protected ReadOnly tabs As New Act.UI.TabPage.ActTabControl
        Friend ReadOnly DetailSplitter As New Act.UI.Widgets.ThemedSplitter
        Private ReadOnly _editors As New Dictionary(Of String, System.Windows.Forms.TextBox)
        Private _shown As MutableEntity
        Friend ReadOnly TabPagesByName As New Dictionary(Of String, Act.UI.GridTabPage)

        Protected Sub New(app As ActApplication, region As String, linkedRegions As String())
            MyBase.New(app, region)
            PanelDetail.Dock = System.Windows.Forms.DockStyle.Fill
            PanelDetail.AutoScroll = True
            PanelDetail.ColumnCount = 4
            PanelDetail.ContextMenu = HostMenu("Cut", New Action(Sub() EditFocused(Sub(tb) tb.Cut())),
                                               "Copy", New Action(Sub() EditFocused(Sub(tb) tb.Copy())),
                                               "Paste", New Action(Sub() EditFocused(Sub(tb) tb.Paste())),
                                               "Record History...", New Action(Sub() App.ShowDialogOf(New Act.UI.History.NuRecordHistoryDialog(App))),
                                               "Insert Note...", New Action(Sub() App.ShowDialogOf(New Act.UI.Notes.NuInsertNoteDialog(App))),
                                               "Schedule...", Nothing,
                                               "Print...", Nothing)
            tabPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            tabPanel.Height = 220
            DetailSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
            tabs.Dock = System.Windows.Forms.DockStyle.Fill
            tabPanel.Controls.Add(tabs)
            AddTab("historyTab", "History", New Act.UI.History.HistoryTabStriker, "Date", "Type", "Regarding")
            AddTab("notesTab", "Notes", New Act.UI.Notes.NotesTabStriker, "Date", "Note")
            AddTab("activitiesTab", "Activities", Nothing, "Date", "Type", "Regarding")
            For Each r In linkedRegions
                AddTab(If(r = "Opportunity", "opportunityTab", r.ToLower() & "Tab"), App.PluralOf(r), If(r = "Opportunity", New Act.UI.Opportunities.OpportunityTabStriker, Nothing), "Name")
            Next
            Controls.Add(PanelDetail)
            Controls.Add(DetailSplitter)
            Controls.Add(tabPanel)
        End Sub

        Private Sub AddTab(name As String, title As String, striker As Object, ParamArray columns As String())
            Dim page As New Act.UI.GridTabPage(App, name, title, striker, columns)
            TabPagesByName(name) = page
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
            PanelDetail.SuspendLayout()
            PanelDetail.Controls.Clear() : _editors.Clear()
            Dim fields = Manager().GetMutableEntityFieldDescriptors()
            PanelDetail.RowCount = CInt(Math.Ceiling(fields.Length / 2)) + 1
            For Each f In fields
                PanelDetail.Controls.Add(New System.Windows.Forms.Label With {.Text = f.DisplayName, .AutoSize = True, .Anchor = System.Windows.Forms.AnchorStyles.Left})
                Dim tb As New System.Windows.Forms.TextBox With {.Name = f.Name, .Width = 220, .ReadOnly = f.IsReadOnly OrElse e Is Nothing}
                If e IsNot Nothing Then tb.Text = CStr(If(f.GetValue(e), ""))
                tb.Tag = tb.Text
                _editors(f.Name) = tb
                PanelDetail.Controls.Add(tb)
            Next
            PanelDetail.ResumeLayout()
            Dim fw = App.ActFramework
            TabPagesByName("historyTab").Fill(If(e Is Nothing, {}, fw.Histories.GetHistories(e)).Select(Function(h) New Object() {h, h.StartTime.ToString("g"), h.HistoryTypeName, h.Regarding}))
            TabPagesByName("notesTab").Fill(If(e Is Nothing, {}, fw.Notes.GetNotes(e)).Select(Function(n) New Object() {n, n.StartTime.ToString("g"), n.Details}))
            TabPagesByName("activitiesTab").Fill(fw.Activities.Items.Where(Function(a) a.IsOf(e)).Select(Function(a) New Object() {a, a.StartTime.ToString("g"), a.ActivityTypeName, a.Regarding}))
            For Each r In {"Contact", "Group", "Company", "Opportunity"}
                Dim t As Act.UI.GridTabPage = Nothing
                If TabPagesByName.TryGetValue(If(r = "Opportunity", "opportunityTab", r.ToLower() & "Tab"), t) Then t.Fill(App.ManagerOf(r).Linked(e).Select(Function(x) New Object() {x, x.ToString()}))
            Next
        End Sub

        ''' <summary>Writes the fields the user edited in the view back to the shown record (as the host does when the record is left).</summary>
        Friend Sub SaveEdits()
            If _shown Is Nothing OrElse _shown.Manager Is Nothing OrElse Not _shown.Manager.Records.Contains(_shown) Then Return
            Dim changed = False
            For Each kv In _editors
                Dim f = Manager().GetMutableEntityFieldDescriptor(kv.Key, False)
                If f Is Nothing OrElse f.IsReadOnly Then Continue For
                If kv.Value.Text <> CStr(kv.Value.Tag) Then
                    f.SetValue(_shown, kv.Value.Text) : changed = True
                End If
            Next
            If changed Then _shown.Update()
        End Sub

        ''' <summary>Places a layout control (a custom control of the layout) on the view, above the fields.</summary>
        Public Sub AddLayoutControl(c As System.Windows.Forms.Control)
            If layoutPanel.Parent Is Nothing Then
                Controls.Add(layoutPanel)
                layoutPanel.SendToBack()
            End If
            layoutPanel.Controls.Add(c)
        End Sub
        Private ReadOnly layoutPanel As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Top, .AutoSize = True}

        ''' <summary>Shows the controls of the region's saved layout in place of those shown.</summary>
        Friend Sub LoadLayoutControls()
            For Each old In layoutPanel.Controls.Cast(Of System.Windows.Forms.Control)().ToList()
                old.Dispose()
            Next
            For Each c In New Act.UI.Designer.Layout.LayoutLoader(Region.ToLower()).Load(Function(t, name) DirectCast(Activator.CreateInstance(t), System.Windows.Forms.Control))
                AddLayoutControl(c)
            Next
        End Sub

        Private Sub EditFocused(edit As Action(Of System.Windows.Forms.TextBox))
            Dim tb = _editors.Values.FirstOrDefault(Function(t) t.Focused)
            If tb IsNot Nothing Then edit(tb)
        End Sub

        Friend Function FieldEditor(name As String) As System.Windows.Forms.TextBox
            Dim tb As System.Windows.Forms.TextBox = Nothing
            _editors.TryGetValue(name, tb)
            Return tb
        End Function
    End Class

    ''' <summary>A tab of a detail view: a TabPage holding its grid page (GridTabPage field).</summary>
    Public Class GridTabPage
        Inherits System.Windows.Forms.TabPage
        Private ReadOnly GridTabPage As GridTabPageControl
        Friend Sub New(app As ActApplication, name As String, title As String, striker As Object, columns As String())
            MyBase.New(title)
            Me.Name = name
            GridTabPage = New GridTabPageControl(app, striker, columns)
            Controls.Add(GridTabPage)
        End Sub
        Friend Sub Fill(rows As IEnumerable(Of Object()))
            GridTabPage.Fill(rows)
        End Sub
        Friend ReadOnly Property Grid As Act.Shared.Windows.Forms.ActFlexGrid
            Get
                Return GridTabPage.theGrid
            End Get
        End Property
    End Class

    ''' <summary>The grid of a tab with its selection (striker) and context menu; a double click opens a linked record.</summary>
    Public Class GridTabPageControl
        Inherits System.Windows.Forms.UserControl
        Friend ReadOnly theGrid As New Act.Shared.Windows.Forms.ActFlexGrid
        Private ReadOnly striker As Object
        Private ReadOnly _app As ActApplication
        Friend Sub New(app As ActApplication, striker As Object, columns As String())
            _app = app
            Me.striker = striker
            Dock = System.Windows.Forms.DockStyle.Fill
            theGrid.ContextMenu = Act.UI.EntityViewBase.ItemMenu(app, Function() Selected())
            For Each c In columns
                theGrid.Columns.Add(c, 160)
            Next
            Controls.Add(theGrid)
            AddHandler theGrid.SelectedIndexChanged, Sub() UpdateStriker()
            AddHandler theGrid.DoubleClick, Sub()
                                                Dim e = TryCast(Selected().FirstOrDefault(), MutableEntity)
                                                If e IsNot Nothing Then _app.ShowRecord(_app.RegionOf(e), e)
                                            End Sub
        End Sub
        Friend Sub Fill(rows As IEnumerable(Of Object()))
            theGrid.Items.Clear()
            For Each r In rows
                theGrid.Items.Add(New System.Windows.Forms.ListViewItem(r.Skip(1).Select(Function(o) CStr(o)).ToArray()) With {.Tag = r(0)})
            Next
            UpdateStriker()
        End Sub
        Private Function Selected() As List(Of Object)
            Return theGrid.SelectedItems.Cast(Of System.Windows.Forms.ListViewItem)().Select(Function(i) i.Tag).ToList()
        End Function
        Private Sub UpdateStriker()
            Dim sel = Selected()
            If TypeOf striker Is Act.UI.History.HistoryTabStriker Then DirectCast(striker, Act.UI.History.HistoryTabStriker).SelectedHistories = sel.Cast(Of Act.Framework.History.History)().ToList()
            If TypeOf striker Is Act.UI.Notes.NotesTabStriker Then DirectCast(striker, Act.UI.Notes.NotesTabStriker).SelectedNotes = sel.Cast(Of Act.Framework.Notes.Note)().ToList()
            If TypeOf striker Is Act.UI.Opportunities.OpportunityTabStriker Then DirectCast(striker, Act.UI.Opportunities.OpportunityTabStriker).SelectedOpportunities = sel.Cast(Of Act.Framework.Opportunities.Opportunity)().ToArray()
        End Sub
        ''' <summary>The selected activities of the activities tab.</summary>
        Public Function GetSelectedActivities() As Act.Framework.Activities.Activity()
            Return Selected().OfType(Of Act.Framework.Activities.Activity)().ToArray()
        End Function
        Public ReadOnly Property SelectedOpportunities As Act.Framework.Opportunities.Opportunity()
            Get
                Return Selected().OfType(Of Act.Framework.Opportunities.Opportunity)().ToArray()
            End Get
        End Property
    End Class
End Namespace

Namespace Act.UI.History
    ''' <summary>The selection of a history tab.</summary>
    Public Class HistoryTabStriker
        Public Property SelectedHistories As New List(Of Act.Framework.History.History)
    End Class
End Namespace

Namespace Act.UI.Notes
    Public Class NotesTabStriker
        Public Property SelectedNotes As New List(Of Act.Framework.Notes.Note)
    End Class
End Namespace

Namespace Act.UI.Opportunities
    Public Class OpportunityTabStriker
        Public Property SelectedOpportunities As Act.Framework.Opportunities.Opportunity() = New Act.Framework.Opportunities.Opportunity() {}
    End Class
End Namespace

Namespace Act.UI.Widgets
    ''' <summary>The splitter between a detail view's fields and its tabs; toggles the tabs to full height and back.</summary>
    Public Class ThemedSplitter
        Inherits System.Windows.Forms.Splitter
        Private _oldHeight As Integer
        Public Sub New()
            MinExtra = 0
        End Sub
        Public ReadOnly Property AtTop As Boolean
            Get
                Return Parent IsNot Nothing AndAlso SplitPosition >= Parent.ClientSize.Height - Height - 1
            End Get
        End Property
        Public Sub ToggleMinMaxPosition()
            If AtTop Then
                SplitPosition = If(_oldHeight > 0, _oldHeight, 220)
            Else
                _oldHeight = SplitPosition
                SplitPosition = Parent.ClientSize.Height - Height
            End If
        End Sub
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
            split = DetailSplitter
        End Sub
        Private ReadOnly split As Act.UI.Widgets.ThemedSplitter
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
            splitter1 = DetailSplitter
        End Sub
        Private ReadOnly splitter1 As Act.UI.Widgets.ThemedSplitter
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
            splitter1 = DetailSplitter
        End Sub
        Private ReadOnly splitter1 As Act.UI.Widgets.ThemedSplitter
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
            ' The opportunity view splits fields and tabs with a split container.
            Controls.Remove(PanelDetail) : Controls.Remove(DetailSplitter) : Controls.Remove(tabPanel)
            splitter.Dock = System.Windows.Forms.DockStyle.Fill
            splitter.Orientation = System.Windows.Forms.Orientation.Horizontal
            splitter.Panel1MinSize = 25
            tabPanel.Dock = System.Windows.Forms.DockStyle.Fill
            splitter.Panel1.Controls.Add(PanelDetail)
            splitter.Panel2.Controls.Add(tabPanel)
            Controls.Add(splitter)
            AddHandler Layout, Sub() If splitter.Height > 300 AndAlso Not _sized Then splitter.SplitterDistance = splitter.Height - 240 : _sized = True
        End Sub
        Private ReadOnly splitter As New Act.UI.Widgets.ThemedSplitContainer
        Private _sized As Boolean
    End Class
    Public Class OpportunityListView
        Inherits Act.UI.EntityListViewBase
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Opportunity")
        End Sub
        Public ReadOnly Property SelectedOpportunities As Act.Framework.Opportunities.Opportunity()
            Get
                Return SelectedRecords().Cast(Of Act.Framework.Opportunities.Opportunity)().ToArray()
            End Get
        End Property
    End Class
End Namespace

