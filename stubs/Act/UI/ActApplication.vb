' Stand-in for the CRM host's API (Act.UI): the host's main window with its menu bar (built from the
' command bars), view area, status bar, application state, plug-in list and UI managers.

Imports Act.Framework.MutableEntities

Namespace Act.UI

    ''' <summary>A plug-in of the host: created by the host start, OnLoad after start, OnUnload at exit.</summary>
    Public Interface IPlugin
        Sub OnLoad(ByVal application As ActApplication)
        Sub OnUnload()
    End Interface

    ''' <summary>The plug-ins the host loaded.</summary>
    Public Class PluginManager
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of IPlugin)
        ' Registers a plug-in object (the host start does it for each loaded plug-in).
        Public Sub Add(plugin As IPlugin)
            Items.Add(plugin)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The window's command bars.</summary>
    Public Class ActExplorer
        Public ReadOnly CONNECTED_MENUBAR As String = "Menu Bar"
        Private ReadOnly _bars As New Act.UI.Core.CommandBarCollection
        Public ReadOnly Property CommandBarCollection As Act.UI.Core.CommandBarCollection
            Get
                Return _bars
            End Get
        End Property
    End Class

    Public Class ActApplication
        Inherits System.Windows.Forms.Form

        Private Shared _instance As ActApplication
        Private ReadOnly _fw As New Act.Framework.ActFramework
        Private ReadOnly _state As ActApplicationState
        Private ReadOnly _explorer As New ActExplorer
        Private ReadOnly _plugins As New PluginManager
        Private ReadOnly _statusBar As New System.Windows.Forms.StatusBar
        Private ReadOnly _viewArea As New System.Windows.Forms.Panel
        Private ReadOnly _views As New Dictionary(Of String, EntityViewBase)
        Private _currentView As IView
        Private ReadOnly _uiContacts As UIContactManager
        Private ReadOnly _uiGroups As UIGroupManager
        Private ReadOnly _uiCompanies As UICompanyManager
        Private ReadOnly _uiOpportunities As UIOpportunityManager
        Private ReadOnly _uiLookups As UILookupManager
        Private ReadOnly _uiLayout As UILayoutDesignerManager

        Public Event CurrentViewChanged As EventHandler
        Public Event ViewLoaded(ByVal sender As Object, ByVal e As ViewEventArgs)
        Public Event Open As EventHandler
        Public Event BeforeLogon As EventHandler
        Public Event AfterLogon As EventHandler
        Public Event BeforeLogoff As EventHandler
        Public Event AfterLogoff As EventHandler
        Public Event CurrentContactChanged As EventHandler
        Public Event CurrentContactListChanged As EventHandler
        Public Event CurrentGroupChanged As EventHandler
        Public Event CurrentGroupListChanged As EventHandler
        Public Event CurrentGroupDetailListChanged As EventHandler
        Public Event CurrentCompanyChanged As EventHandler
        Public Event CurrentCompanyListChanged As EventHandler
        Public Event CurrentCompanyDetailListChanged As EventHandler
        Public Event CurrentOpportunityChanged As EventHandler

        Public Sub New()
            _instance = Me
            _state = New ActApplicationState(Me)
            _uiContacts = New UIContactManager(Me)
            _uiGroups = New UIGroupManager(Me)
            _uiCompanies = New UICompanyManager(Me)
            _uiOpportunities = New UIOpportunityManager(Me)
            _uiLookups = New UILookupManager(Me)
            _uiLayout = New UILayoutDesignerManager(Me)
            Text = "CRM host (stand-in)"
            Size = New System.Drawing.Size(1000, 700)
            _viewArea.Dock = System.Windows.Forms.DockStyle.Fill
            _statusBar.ShowPanels = True
            For i = 0 To 2
                _statusBar.Panels.Add(New System.Windows.Forms.StatusBarPanel With {.AutoSize = If(i = 1, System.Windows.Forms.StatusBarPanelAutoSize.Spring, System.Windows.Forms.StatusBarPanelAutoSize.Contents)})
            Next
            Controls.Add(_viewArea)
            Controls.Add(_statusBar)
            BuildCommandBars()
            AddHandler _explorer.CommandBarCollection.Changed, Sub() RebuildMenu()
            AddHandler _fw.AfterLogon, Sub() OnFrameworkLogon()
            RebuildMenu()
        End Sub

        Public Shared ReadOnly Property Instance As ActApplication
            Get
                Return _instance
            End Get
        End Property

        Public ReadOnly Property ActFramework As Act.Framework.ActFramework
            Get
                Return _fw
            End Get
        End Property
        Public ReadOnly Property ApplicationState As ActApplicationState
            Get
                Return _state
            End Get
        End Property
        Public ReadOnly Property Explorer As ActExplorer
            Get
                Return _explorer
            End Get
        End Property
        Public ReadOnly Property PluginManager As PluginManager
            Get
                Return _plugins
            End Get
        End Property
        Public ReadOnly Property StatusBar As System.Windows.Forms.StatusBar
            Get
                Return _statusBar
            End Get
        End Property
        Public ReadOnly Property CurrentView As IView
            Get
                Return _currentView
            End Get
        End Property
        Public ReadOnly Property CurrentViewName As String
            Get
                Return If(_currentView Is Nothing, String.Empty, _currentView.Name)
            End Get
        End Property
        Public ReadOnly Property UIContactManager As UIContactManager
            Get
                Return _uiContacts
            End Get
        End Property
        Public ReadOnly Property UIGroupManager As UIGroupManager
            Get
                Return _uiGroups
            End Get
        End Property
        Public ReadOnly Property UICompanyManager As UICompanyManager
            Get
                Return _uiCompanies
            End Get
        End Property
        Public ReadOnly Property UIOpportunityManager As UIOpportunityManager
            Get
                Return _uiOpportunities
            End Get
        End Property
        Public ReadOnly Property UILookupManager As UILookupManager
            Get
                Return _uiLookups
            End Get
        End Property
        Public ReadOnly Property UILayoutDesignerManager As UILayoutDesignerManager
            Get
                Return _uiLayout
            End Get
        End Property

#Region "Logon, plug-ins"
        ''' <summary>Opens the database and logs the user on; shows the contact detail view.</summary>
        Public Sub LogOn(databaseFile As String, userName As String, password As String)
            RaiseEvent BeforeLogon(Me, EventArgs.Empty)
            _fw.LogOn(databaseFile, userName, password)
            _lastLogOn = {databaseFile, userName, password}
        End Sub

        Private _lastLogOn As String()

        Private Sub OnFrameworkLogon()
            RaiseEvent Open(Me, EventArgs.Empty)
            Text = "CRM host - " & _fw.DatabaseName
            _statusBar.Panels(0).Text = _fw.CurrentUser.Name
            _state.ResetLists()
            RaiseEvent AfterLogon(Me, EventArgs.Empty)
            _uiContacts.ShowDetailView()
        End Sub

        Public Sub LogOff()
            If Not _fw.IsLoggedOn Then Return
            RaiseEvent BeforeLogoff(Me, EventArgs.Empty)
            Dim d = TryCast(_currentView, EntityDetailViewBase)
            If d IsNot Nothing Then d.SaveEdits()
            _fw.LogOff()
            _viewArea.Controls.Clear() : _views.Clear() : _currentView = Nothing
            RaiseEvent AfterLogoff(Me, EventArgs.Empty)
        End Sub

        ' Loads a plug-in assembly: each public class implementing IPlugin is created, registered and loaded.
        Public Function LoadPluginAssembly(path As String) As Integer
            Dim asm = Reflection.Assembly.LoadFrom(IO.Path.GetFullPath(path))
            Dim n = 0
            For Each t In asm.GetExportedTypes()
                If GetType(IPlugin).IsAssignableFrom(t) AndAlso t.IsClass AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing Then
                    LoadPlugin(DirectCast(Activator.CreateInstance(t), IPlugin))
                    n += 1
                End If
            Next
            Return n
        End Function

        Public Sub LoadPlugin(plugin As IPlugin)
            _plugins.Add(plugin)
            plugin.OnLoad(Me)
        End Sub

        Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
            LogOff()
            For Each p In _plugins.Items.ToArray()
                Try
                    p.OnUnload()
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString())
                End Try
            Next
            MyBase.OnFormClosed(e)
        End Sub
#End Region

#Region "Views"
        Friend Function ManagerOf(region As String) As MutableEntityManager
            Return _fw.Managers().First(Function(m) m.RegionName = region)
        End Function

        Friend Function RegionOf(e As MutableEntity) As String
            Return e.Manager.RegionName
        End Function

        Friend Function PluralOf(region As String) As String
            Select Case region
                Case "Company" : Return "Companies"
                Case "Opportunity" : Return "Opportunities"
                Case Else : Return region & "s"
            End Select
        End Function

        ''' <summary>Switches the view area to a view by class name (ContactDetailView, GroupListView, ...).</summary>
        Public Sub ChangeCurrentView(viewName As String)
            Dim v As EntityViewBase = Nothing
            Dim created = False
            If Not _views.TryGetValue(viewName, v) Then
                v = CreateView(viewName)
                If v Is Nothing Then Throw New ArgumentException("Unknown view: " & viewName)
                _views(viewName) = v
                _viewArea.Controls.Add(v)
                created = True
            End If
            Dim old = TryCast(_currentView, EntityDetailViewBase)
            If old IsNot Nothing Then old.SaveEdits()
            v.RefreshView()
            v.BringToFront()
            v.Visible = True
            For Each other In _views.Values
                If other IsNot v Then other.Visible = False
            Next
            If _currentView IsNot v Then
                _currentView = v
                If created Then RaiseEvent ViewLoaded(Me, New ViewEventArgs(v))
                RaiseEvent CurrentViewChanged(Me, EventArgs.Empty)
                ' A detail view loads its layout when it is first shown.
                If created AndAlso TypeOf v Is EntityDetailViewBase Then
                    _state.LoadLayout(New Act.UI.LayoutDesigner.LayoutFileInfo(v.Region, CType([Enum].Parse(GetType(Act.UI.LayoutDesigner.LayoutType), viewName), Act.UI.LayoutDesigner.LayoutType)))
                End If
            End If
        End Sub

        Friend Function LoadedView(name As String) As EntityViewBase
            Dim v As EntityViewBase = Nothing
            _views.TryGetValue(name, v)
            Return v
        End Function

        Private Function CreateView(name As String) As EntityViewBase
            Select Case name
                Case "ContactDetailView" : Return New Act.UI.ContactViews.ContactDetailView(Me)
                Case "ContactListView" : Return New Act.UI.ContactViews.ContactListView(Me)
                Case "GroupDetailView" : Return New Act.UI.Groups.Views.GroupDetailView(Me)
                Case "GroupListView" : Return New Act.UI.Groups.Views.GroupListView(Me)
                Case "CompanyDetailView" : Return New Act.UI.Companies.Views.CompanyDetailView(Me)
                Case "CompanyListView" : Return New Act.UI.Companies.Views.CompanyListView(Me)
                Case "OpportunityDetailView" : Return New Act.UI.OpportunityView.OpportunityDetailView(Me)
                Case "OpportunityListView" : Return New Act.UI.OpportunityView.OpportunityListView(Me)
                Case "TaskView" : Return New Act.UI.ActivityViews.TaskView(Me)
                Case "CalendarView" : Return New Act.UI.Calendar.Views.CalendarView(Me)
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>Shows the data again in the current view.</summary>
        Public Sub RefreshCurrentView()
            Dim v = TryCast(_currentView, EntityViewBase)
            If v IsNot Nothing Then v.RefreshView()
        End Sub

        ''' <summary>Shows the data again in all loaded views.</summary>
        Public Sub RefreshLoadedViews()
            For Each v In _views.Values
                v.RefreshView()
            Next
        End Sub

        Friend Sub ShowRecord(region As String, e As MutableEntity)
            _state.SetCurrent(region, e)
            ChangeCurrentView(region & "DetailView")
        End Sub

        Friend Sub OnCurrentChanged(region As String)
            Select Case region
                Case "Contact" : RaiseEvent CurrentContactChanged(Me, EventArgs.Empty)
                Case "Group" : RaiseEvent CurrentGroupChanged(Me, EventArgs.Empty)
                Case "Company" : RaiseEvent CurrentCompanyChanged(Me, EventArgs.Empty)
                Case "Opportunity" : RaiseEvent CurrentOpportunityChanged(Me, EventArgs.Empty)
            End Select
            Dim v = TryCast(_currentView, EntityViewBase)
            If v IsNot Nothing AndAlso v.Region = region Then v.RefreshView()
            If region = "Group" Then RaiseEvent CurrentGroupDetailListChanged(Me, EventArgs.Empty)
            If region = "Company" Then RaiseEvent CurrentCompanyDetailListChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub OnListChanged(region As String)
            Select Case region
                Case "Contact" : RaiseEvent CurrentContactListChanged(Me, EventArgs.Empty)
                Case "Group" : RaiseEvent CurrentGroupListChanged(Me, EventArgs.Empty)
                Case "Company" : RaiseEvent CurrentCompanyListChanged(Me, EventArgs.Empty)
            End Select
            Dim v = TryCast(_currentView, EntityViewBase)
            If v IsNot Nothing AndAlso v.Region = region Then v.RefreshView()
        End Sub
#End Region

#Region "Menu and commands"
        Private Sub BuildCommandBars()
            Dim bar As New Act.UI.Core.CommandBar(_explorer.CONNECTED_MENUBAR)
            _explorer.CommandBarCollection.Add(bar)
            _explorer.CommandBarCollection.Add(New Act.UI.Core.CommandBar("ACT! Toolbar"))
            Dim menus = {"file|&File", "edit|&Edit", "view|&View", "lookup|&Lookup", "contact|&Contacts", "group|&Groups", "schedule|&Schedule",
                         "write|&Write", "report|&Reports", "tools|&Tools", "window|W&indow", "help|&Help"}
            For Each m In menus
                Dim p = m.Split("|"c)
                bar.ControlCollection.Add(New Act.UI.Core.CommandBarControl(p(1), "act-ui://com.act/application/menu/" & p(0)))
            Next
            Dim viewMenu = bar.ControlCollection("act-ui://com.act/application/menu/view")
            For Each r In {"Contact", "Group", "Company", "Opportunity"}
                Dim region = r
                viewMenu.AddSubItem(New Act.UI.Core.CommandBarButton(PluralOf(r) & " (detail)", Nothing, Sub() ChangeCurrentView(region & "DetailView"), "act-ui://com.act/application/menu/view/" & r.ToLower() & "detail", ""))
                viewMenu.AddSubItem(New Act.UI.Core.CommandBarButton(PluralOf(r) & " (list)", Nothing, Sub() ChangeCurrentView(region & "ListView"), "act-ui://com.act/application/menu/view/" & r.ToLower() & "list", ""))
            Next
            viewMenu.AddSubItem(New Act.UI.Core.CommandBarButton("&Task List", Nothing, Sub() ChangeCurrentView("TaskView"), "act-ui://com.act/application/menu/view/tasklist", ""))
            viewMenu.AddSubItem(New Act.UI.Core.CommandBarButton("&Calendar", Nothing, Sub() ChangeCurrentView("CalendarView"), "act-ui://com.act/application/menu/view/calendar", ""))
            viewMenu.AddSubItem(New Act.UI.Core.CommandBarButton("&Refresh", Nothing, Sub() RefreshLoadedViews(), "act-ui://com.act/application/menu/view/refresh", ""))
            Dim lookupMenu = bar.ControlCollection("act-ui://com.act/application/menu/lookup")
            For Each r In {"Contact", "Group", "Company", "Opportunity"}
                Dim region = r
                lookupMenu.AddSubItem(New Act.UI.Core.CommandBarButton("All " & PluralOf(r), Nothing, Sub()
                                                                                                        Dim m = ManagerOf(region)
                                                                                                        _state.SetList(region, m.ListOf(m.Records, Nothing), Nothing)
                                                                                                        ChangeCurrentView(region & "ListView")
                                                                                                    End Sub, "act-ui://com.act/application/menu/lookup/all" & r.ToLower(), ""))
            Next
            Dim contactMenu = bar.ControlCollection("act-ui://com.act/application/menu/contact")
            contactMenu.AddSubItem(New Act.UI.Core.CommandBarButton("Record &History...", Nothing, Sub() ShowDialogOf(New Act.UI.History.NuRecordHistoryDialog(Me)), "act-ui://com.act/application/menu/contact/recordhistory", ""))
            contactMenu.AddSubItem(New Act.UI.Core.CommandBarButton("Insert &Note...", Nothing, Sub() ShowDialogOf(New Act.UI.Notes.NuInsertNoteDialog(Me)), "act-ui://com.act/application/menu/contact/insertnote", ""))
            contactMenu.AddSubItem(New Act.UI.Core.CommandBarButton("&Previous", Nothing, Sub() MoveRecord(-1), "act-ui://com.act/application/menu/contact/previous", ""))
            contactMenu.AddSubItem(New Act.UI.Core.CommandBarButton("&Next", Nothing, Sub() MoveRecord(1), "act-ui://com.act/application/menu/contact/next", ""))
            bar.ControlCollection("act-ui://com.act/application/menu/tools").AddSubItem(New Act.UI.Core.CommandBarButton("&Design Layouts...", Nothing, Sub() OpenLayoutDesigner(), "act-ui://com.act/application/menu/tools/designlayouts", ""))
            Dim fileMenu = bar.ControlCollection("act-ui://com.act/application/menu/file")
            fileMenu.AddSubItem(New Act.UI.Core.CommandBarButton("Log &On", Nothing, Sub() If Not _fw.IsLoggedOn AndAlso _lastLogOn IsNot Nothing Then LogOn(_lastLogOn(0), _lastLogOn(1), _lastLogOn(2)), "act-ui://com.act/application/menu/file/logon", ""))
            fileMenu.AddSubItem(New Act.UI.Core.CommandBarButton("Log O&ff", Nothing, Sub() LogOff(), "act-ui://com.act/application/menu/file/logoff", ""))
            fileMenu.AddSubItem(New Act.UI.Core.CommandBarButton("E&xit", Nothing, Sub() Close(), "act-ui://com.act/application/menu/file/exit", ""))
        End Sub

        ''' <summary>Opens the layout designer for the current view's region (contact by default).</summary>
        Public Function OpenLayoutDesigner() As Act.UI.Designer.Layout.DesignerForm
            Dim v = TryCast(_currentView, EntityViewBase)
            Dim region = If(v Is Nothing OrElse v.Region = "Activity", "Contact", v.Region)
            Dim f As New Act.UI.Designer.Layout.DesignerForm(region.ToLower())
            f.Show(Me)
            Return f
        End Function

        Friend Sub ShowDialogOf(dialog As System.Windows.Forms.Form)
            dialog.ShowDialog(Me)
        End Sub

        ''' <summary>Moves to the previous/next record of the current list in the current region.</summary>
        Private Sub MoveRecord(delta As Integer)
            Dim v = TryCast(_currentView, EntityViewBase)
            Dim region = If(v Is Nothing, "Contact", v.Region)
            Dim list = _state.CurrentListOf(region)
            If list Is Nothing OrElse list.Count = 0 Then Return
            Dim i = list.IndexOf(_state.CurrentOf(region)) + delta
            i = Math.Max(0, Math.Min(list.Count - 1, i))
            ShowRecord(region, list(i))
        End Sub

        ''' <summary>The main menu, rebuilt from the menu bar's entries.</summary>
        Private Sub RebuildMenu()
            Dim bar = _explorer.CommandBarCollection(_explorer.CONNECTED_MENUBAR)
            Dim main As New System.Windows.Forms.MainMenu
            For Each c As Act.UI.Core.CommandBarControl In bar.ControlCollection
                If c.IsVisible Then main.MenuItems.Add(ToMenuItem(c))
            Next
            Menu = main
        End Sub

        Private Function ToMenuItem(c As Act.UI.Core.CommandBarControl) As System.Windows.Forms.MenuItem
            Dim mi As New System.Windows.Forms.MenuItem(c.Text) With {.Enabled = c.Enabled, .Tag = c}
            If c.SubItems.Length > 0 OrElse Not TypeOf c Is Act.UI.Core.CommandBarButton Then
                For Each s In c.SubItems
                    If Not s.IsVisible Then Continue For
                    If s.HasSeparator AndAlso mi.MenuItems.Count > 0 Then mi.MenuItems.Add("-")
                    mi.MenuItems.Add(ToMenuItem(s))
                Next
            Else
                AddHandler mi.Click, Sub() c.PerformClick()
            End If
            Return mi
        End Function

        ''' <summary>Runs a host command by URN (a menu entry's command, or the host's own commands).</summary>
        Public Sub ExecuteCommand(urn As String)
            Dim c = _explorer.CommandBarCollection.GetBarControl(urn)
            If c IsNot Nothing Then
                c.PerformClick()
            ElseIf urn.EndsWith("/refresh", StringComparison.OrdinalIgnoreCase) Then
                RefreshLoadedViews()
            Else
                Throw New ArgumentException("Unknown command: " & urn)
            End If
        End Sub
#End Region
    End Class
End Namespace
