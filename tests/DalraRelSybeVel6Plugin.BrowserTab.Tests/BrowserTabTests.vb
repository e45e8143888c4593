Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.BrowserTab

' 011's BrowserTab: web tabs on the host's detail views, in the host stand-in with the plug-in loaded
' (behind the licence check: the tests activate the BrowserTab manager as a licensed logon would).
Public Class BrowserTabTests

    ''' <summary>
    ''' Each {!ACT.Region.Field} placeholder is replaced by that field of the record shown in the
    ''' detail view. A space inside the braces is part of the field name, so "Last Name" is looked
    ''' up as one field.
    ''' </summary>
    Private Const Template As String = "http://127.0.0.1/map?city={!ACT.Contact.City}&name={!ACT.Contact.Last Name}"

    ''' <summary>Logs on, shows the window and activates the BrowserTab manager.</summary>
    Private Shared Function Start(ByVal h As TestHost) As BrowserTabManager
        ' Logging on comes first. Activating the part returns the BrowserTab manager, which adds
        ' the configured tabs to detail views; the other helpers then search the current view for
        ' its pages.
        h.LogOn()
        h.App.Show()
        Return CType(h.ActivatePart("_BrowserTabManager"), BrowserTabManager)
    End Function

    ''' <summary>Adds a tab from the Settings window: its Add menu, the tab dialog filled in and OK.</summary>
    Private Shared Sub AddTab(ByVal h As TestHost, ByVal sName As String, ByVal sURL As String, Optional ByVal eRegion As ActGlobal.ActRegion = ActGlobal.ActRegion.Contact, Optional ByVal fill As Action(Of ConfigBrowserTab) = Nothing)
        ' The handler fills in only the tab dialog. Any other dialog raised while the Add menu
        ' item runs is passed through with True.
        h.OnDialog = Function(f)
                         Dim d As ConfigBrowserTab = TryCast(f, ConfigBrowserTab)
                         If d Is Nothing Then Return True
                         d.txtName.Text = sName
                         d.txtURL.Text = sURL
                         ' Refresh on record change is switched on for every added tab. The tests
                         ' that switch contacts and wait for a new address depend on it.
                         d.chkRefresh.Checked = True
                         If fill IsNot Nothing Then fill(d)
                         ' Setting DialogResult on a modal dialog closes it as if OK had been
                         ' clicked, so the menu item goes on to store the tab.
                         d.DialogResult = DialogResult.OK
                         Return True
                     End Function
        ' The Settings window is created but not shown; clicking its Add item still runs the add
        ' path. Using disposes it afterwards.
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            ' The Add menu holds one item per module and region, with the text "module name
            ' (region view name)". Single fails the test if that item is missing or appears twice.
            Dim sMenu As String = String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(eRegion))
            oConfig.mnuAdd.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = sMenu).PerformClick()
        End Using
        ' The handler is reset so that later dialogs in the same test are not filled with this
        ' tab's name and template.
        h.OnDialog = Function(f) True
    End Sub

    Private Shared Function Contact(ByVal h As TestHost, ByVal sName As String) As Act.Framework.Contacts.Contact
        ' GetContacts(Nothing) returns all contacts. Single throws when no contact or several
        ' contacts have that full name, so test data must keep full names unique.
        Return h.App.ActFramework.Contacts.GetContacts(Nothing).Cast(Of Act.Framework.Contacts.Contact).Single(Function(c) c.FullName = sName)
    End Function

    Private Shared Function Pages(ByVal c As Control) As IEnumerable(Of BrowserTabPage)
        ' The search is recursive and depth first. A BrowserTabPage is returned without looking
        ' inside it, and every other control is searched through its children. The result follows
        ' the order of the Controls collections, which the tab order assertions rely on.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is BrowserTabPage, {CType(x, BrowserTabPage)}, Pages(x)))
    End Function

    ''' <summary>The tab pages on the current detail view.</summary>
    Private Shared Function Pages(ByVal h As TestHost) As BrowserTabPage()
        ' The current view is cast to Control, so a view that is not a control makes the helper
        ' throw instead of returning no pages.
        Return Pages(CType(h.App.CurrentView, Control)).ToArray()
    End Function

    ''' <summary>Selects the page in its tab control (the browser becomes visible and loads).</summary>
    Private Shared Function Open(ByVal h As TestHost, ByVal sName As String) As BrowserTabPage
        Dim oPage As BrowserTabPage = Pages(h).Single(Function(p) p.Text = sName)
        ' Selecting the tab makes the page visible. Pump then lets the queued window messages run,
        ' so the browser gets to navigate before the caller reads its address.
        CType(oPage.Parent, TabControl).SelectedTab = oPage
        Pump(20)
        Return oPage
    End Function

    ''' <summary>
    ''' The loop body runs at least once, even for zero milliseconds. Each pass handles pending
    ''' messages and then sleeps 10 ms until the deadline has passed.
    ''' </summary>
    Private Shared Sub Pump(ByVal lMilliseconds As Integer)
        Dim t As DateTime = DateTime.Now.AddMilliseconds(lMilliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < t
    End Sub

    ''' <summary>Pumps until the condition holds (at most five seconds).</summary>
    Private Shared Function WaitFor(ByVal bCondition As Func(Of Boolean)) As Boolean
        ' The condition is checked before each pump, so a condition that is already true returns
        ' at once. After five seconds the helper returns False, and the callers pass the shown
        ' address as the assertion message.
        Dim t As DateTime = DateTime.Now.AddSeconds(5)
        Do Until bCondition()
            If DateTime.Now > t Then Return False
            Pump(20)
        Loop
        Return True
    End Function

    Private Shared Function Shown(ByVal p As BrowserTabPage) As String
        ' Url is Nothing before the first navigation. Returning Nothing makes the string
        ' comparisons simply fail instead of throwing.
        Return If(p.webBrowser1.Url Is Nothing, Nothing, p.webBrowser1.Url.ToString())
    End Function

    <Fact>
    Public Sub TabShowsTheAddressBuiltFromEachContactsValues()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            Dim oPage As BrowserTabPage = Open(h, "Map")
            ' The placeholders are filled with the shown contact's city and last name exactly as
            ' stored, with no encoding.
            Assert.Equal("http://127.0.0.1/map?city=Berlin&name=Becker", Shown(oPage))
            ' A WinForms label treats a single & as a mnemonic marker, so the label shows it
            ' doubled. Replace undoes the doubling before the comparison.
            Assert.Equal("http://127.0.0.1/map?city=Berlin&name=Becker", oPage.labelURL.Text.Replace("&&", "&"))

            h.App.UIContactManager.ShowContact(Contact(h, "Clara Hummel"))
            ' After the contact changes, the page refreshes asynchronously, so the new address is
            ' polled for rather than read at once.
            Assert.True(WaitFor(Function() Shown(oPage) = "http://127.0.0.1/map?city=Tempe&name=Hummel"), Shown(oPage))
        End Using
    End Sub

    ''' <summary>The tabs (name=template) as the Settings window lists them.</summary>
    Private Shared Function Listed(ByVal h As TestHost) As String()
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            oConfig.refreshList()
            ' Only items whose Tag is a BrowserTabItem are kept, which leaves out other modules'
            ' entries. Each entry is "Name=URL", with the URL as the stored template, not the
            ' expanded address.
            Return oConfig.lvItems.Items.Cast(Of ListViewItem).Where(Function(i) TypeOf i.Tag Is BrowserTabItem).Select(Function(i) CType(i.Tag, BrowserTabItem).Name & "=" & CType(i.Tag, BrowserTabItem).URL).ToArray()
        End Using
    End Function

    ''' <summary>Selects the tab in the Settings window and clicks one of its buttons.</summary>
    Private Shared Sub Click(ByVal h As TestHost, ByVal sName As String, ByVal fButton As Func(Of ConfigForm, Button))
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            ' The window is shown with the host as its owner before its button is clicked. The
            ' handler is reset afterwards, because callers set it only for this click.
            oConfig.Show(h.App)
            oConfig.lvItems.Items.Cast(Of ListViewItem).Single(Function(i) TypeOf i.Tag Is BrowserTabItem AndAlso CType(i.Tag, BrowserTabItem).Name = sName).Selected = True
            fButton(oConfig).PerformClick()
        End Using
        h.OnDialog = Function(f) True
    End Sub

    <Fact>
    Public Sub TabsAddedEditedMovedAndRemovedAreBackAfterARestart()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            AddTab(h, "Search", "http://127.0.0.1/search?q={!ACT.Contact.Company}")
            AddTab(h, "Old", "http://127.0.0.1/old")
            AddTab(h, "Map", "http://127.0.0.1/second")
            ' A second tab named Map gets the suffix " (2)". The pages appear in the order the
            ' tabs were added.
            Assert.Equal({"Map", "Search", "Old", "Map (2)"}, Pages(h).Select(Function(p) p.Text))

            ' The Up button moves the selected tab one place up, so Search ends up ahead of Map in
            ' the stored order.
            Click(h, "Search", Function(c) c.cmdUp)
            h.OnDialog = Function(f)
                             Dim d As ConfigBrowserTab = TryCast(f, ConfigBrowserTab)
                             ' The colon joins two statements on one line. Only the template
                             ' changes; the tab keeps its name.
                             If d IsNot Nothing Then d.txtURL.Text = "http://127.0.0.1/find?q={!ACT.Contact.Company}" : d.DialogResult = DialogResult.OK
                             Return True
                         End Function
            Click(h, "Search", Function(c) c.cmdEdit)
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                oConfig.refreshList()
                ' removeItem takes the item's Tag, the stored BrowserTabItem, not the ListViewItem
                ' itself.
                oConfig.removeItem(oConfig.lvItems.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Old").Tag)
            End Using
            ' The edited template is expanded with the current contact's company, unencoded.
            Assert.Equal("http://127.0.0.1/find?q=Becker Büro GmbH", Shown(Open(h, "Search")))

            h.Quit()
            ' Quit and Start restart the host on the same stored data. The assertion then checks
            ' the moved order, the edited template and that the removed tab is gone.
            h.Start()
            Start(h)
            Assert.Equal({"Search=http://127.0.0.1/find?q={!ACT.Contact.Company}", "Map=" & Template, "Map (2)=http://127.0.0.1/second"}, Listed(h))
            h.App.UIContactManager.ShowContact(Contact(h, "Jonas Weber"))
            Assert.Equal({"Search", "Map", "Map (2)"}, Pages(h).Select(Function(p) p.Text))
            Dim oMap As BrowserTabPage = Open(h, "Map")
            ' After the restart, the Map tab expands its template with the values of the contact
            ' shown now.
            Assert.True(WaitFor(Function() Shown(oMap) = "http://127.0.0.1/map?city=Berlin&name=Weber"), Shown(oMap))
        End Using
    End Sub

    <Fact>
    Public Sub TemplateTakesEnvironmentVariablesAndEncodesValuesOnlyWhenAsked()
        ' The variable is set for the whole process. The template's %BTAB_HOST% reference is
        ' expanded from it before the address is used.
        Environment.SetEnvironmentVariable("BTAB_HOST", "127.0.0.1")
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            ' The line break typed into the template does not appear in the final address. With
            ' the UTF-8 box checked, a field value is URL-encoded: spaces become + and non-ASCII
            ' letters become lower-case percent escapes of their UTF-8 bytes.
            AddTab(h, "Encoded", "http://%BTAB_HOST%/c?" & vbNewLine & "firm={!ACT.Contact.Company}", fill:=Sub(d) d.chkUTF8.Checked = True)
            AddTab(h, "Plain", "http://%BTAB_HOST%/c?firm={!ACT.Contact.Company}")
            Assert.Equal("http://127.0.0.1/c?firm=Becker+B%c3%bcro+GmbH", Open(h, "Encoded").URL)
            ' Without the UTF-8 box, the value goes in as it is, spaces included.
            Assert.Equal("http://127.0.0.1/c?firm=Becker Büro GmbH", Open(h, "Plain").URL)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownRegionOrFieldIsShownAsAnErrorInTheTab()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            ' Kunde is not a known region, and Shoe Size is not a Contact field. Both tabs are
            ' expected to show an error instead of an address.
            AddTab(h, "Region", "http://127.0.0.1/?x={!ACT.Kunde.City}")
            AddTab(h, "Field", "http://127.0.0.1/?x={!ACT.Contact.Shoe Size}")
            Dim oRegion As BrowserTabPage = Open(h, "Region")
            ' The error text is written into the page's document while the address stays at
            ' about:blank.
            Assert.True(WaitFor(Function() oRegion.webBrowser1.Document.Text.Contains("unknown data domain Kunde")), oRegion.webBrowser1.Document.Text)
            Assert.Equal("about:blank", Shown(oRegion))
            Dim oField As BrowserTabPage = Open(h, "Field")
            Assert.True(WaitFor(Function() oField.webBrowser1.Document.Text.Contains("unknown field Shoe Size")), oField.webBrowser1.Document.Text)
        End Using
    End Sub

    ''' <summary>Dialog values: stored for all users (global), needing the role.</summary>
    Private Shared Function ForAll(ByVal eRole As RoleManager.enmRoles) As Action(Of ConfigBrowserTab)
        Return Sub(d)
                   d.chkGlobalPref.Checked = True
                   ' Assigning the role enum to SelectedIndex relies on the role list being in the
                   ' same order as the enum values.
                   d.cbNeededRole.SelectedIndex = eRole
               End Sub
    End Function

    <Fact>
    Public Sub OnlyTabsTheUsersRoleAllowsAndEnabledTabsAppear()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Admins", "http://127.0.0.1/a", fill:=ForAll(RoleManager.enmRoles.Administrator))
            AddTab(h, "All", "http://127.0.0.1/b", fill:=ForAll(RoleManager.enmRoles.Browse))
            AddTab(h, "Off", "http://127.0.0.1/c", fill:=ForAll(RoleManager.enmRoles.Browse))
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                oConfig.refreshList()
                ' A tab switched off with setEnabled is still stored but gets no page. The
                ' Administrator tab does get one, because the user has that role at this point.
                oConfig.setEnabled(oConfig.lvItems.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Off").Tag, False)
            End Using
            Assert.Equal({"Admins", "All"}, Pages(h).Select(Function(p) p.Text))

            ' An administrator makes the user a Standard user.
            h.Quit()
            ' The role is changed in the host's data file while the host is stopped. The Replace
            ' must match the text exactly; otherwise the file stays unchanged and the later
            ' assertion fails.
            IO.File.WriteAllText(h.Database, IO.File.ReadAllText(h.Database).Replace("name=""Clara Hummel"" role=""Administrator""", "name=""Clara Hummel"" role=""Standard"""))
            h.Start()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            ' As a Standard user, only the tab that needs the Browse role is left.
            Assert.Equal({"All"}, Pages(h).Select(Function(p) p.Text))
        End Using
    End Sub

    <Fact>
    Public Sub RecordChangesInQuickSuccessionGiveOneRefresh()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            Dim oPage As BrowserTabPage = Open(h, "Map")
            ' The navigation count is taken after the first load, so only navigations caused by
            ' the record changes are measured.
            Dim lBefore As Integer = oPage.webBrowser1.Navigations.Count
            For Each sName As String In {"Clara Hummel", "Alexandra Meyer", "Jonas Weber"}
                h.App.UIContactManager.ShowContact(Contact(h, sName))
                ' The three changes come 200 ms apart. The count checked just afterwards shows
                ' that none of them navigated yet, so the refresh waits longer than that gap.
                Pump(200)
            Next
            Assert.Equal(lBefore, oPage.webBrowser1.Navigations.Count)
            Assert.True(WaitFor(Function() Shown(oPage) = "http://127.0.0.1/map?city=Berlin&name=Weber"), Shown(oPage))
            Pump(1000)
            ' Once the changes stop, exactly one navigation follows, using the last contact's
            ' values. The extra second of pumping shows that no further navigation follows.
            Assert.Equal(lBefore + 1, oPage.webBrowser1.Navigations.Count)
        End Using
    End Sub

    <Fact>
    Public Sub LoadedLayoutGetsTheTabsAgainWithTheCurrentRecord()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            Dim oOld As BrowserTabPage = Open(h, "Map")
            h.App.UIContactManager.ShowContact(Contact(h, "Jonas Weber"))
            ' LoadLayout rebuilds the detail view, so the tab gets a new page, which is filled
            ' with the contact that is current at that moment.
            h.App.ApplicationState.LoadLayout(New Act.UI.LayoutDesigner.LayoutFileInfo("Contact", Act.UI.LayoutDesigner.LayoutType.ContactDetailView))
            Dim oNew As BrowserTabPage = Open(h, "Map")
            Assert.NotSame(oOld, oNew)
            Assert.Equal("http://127.0.0.1/map?city=Berlin&name=Weber", Shown(oNew))
            ' ChangeLayout to the layout already shown returns True and keeps the existing page;
            ' Single also proves that it was not duplicated.
            Assert.True(h.App.ApplicationState.ChangeLayout(New Act.UI.LayoutDesigner.LayoutFileInfo("Contact", Act.UI.LayoutDesigner.LayoutType.ContactDetailView)))
            Assert.Same(oNew, Pages(h).Single())
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarGoesBackAndForwardReloadsStopsPrintsAndTogglesTheFullView()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            Dim oPage As BrowserTabPage = Open(h, "Map")
            h.App.UIContactManager.ShowContact(Contact(h, "Clara Hummel"))
            Assert.True(WaitFor(Function() Shown(oPage) = "http://127.0.0.1/map?city=Tempe&name=Hummel"), Shown(oPage))
            ' Back and Forward move through the browser history of the two contacts' addresses.
            oPage.buttonBack.PerformClick()
            Assert.Equal("http://127.0.0.1/map?city=Berlin&name=Becker", Shown(oPage))
            Assert.True(oPage.buttonForward.Enabled)
            oPage.buttonForward.PerformClick()
            Assert.Equal("http://127.0.0.1/map?city=Tempe&name=Hummel", Shown(oPage))

            Dim oChris As Act.Framework.Contacts.Contact = Contact(h, "Clara Hummel")
            oChris("TBL_CONTACT.BUSINESS_CITY") = "Phoenix"
            ' The city is changed and saved. Reload then rebuilds the address from the record's
            ' current values instead of loading the old address again.
            oChris.Update()
            oPage.buttonReload.PerformClick()
            Assert.Equal("http://127.0.0.1/map?city=Phoenix&name=Hummel", Shown(oPage))

            ' No navigation is running, so Stop is enabled by hand. Clicking it stops the browser
            ' once and disables the button again.
            oPage.buttonStop.Enabled = True
            oPage.buttonStop.PerformClick()
            Assert.Equal(1, oPage.webBrowser1.StopCount)
            Assert.False(oPage.buttonStop.Enabled)

            ' The recorded dialogs are cleared so that Contains only sees the preview opened by
            ' this click.
            h.Dialogs.Clear()
            oPage.buttonPrintPreview.PerformClick()
            Assert.Contains("Print preview: Form", h.Dialogs)

            ' Reflect.GetObject reads the view's member named "split". Full view toggles the
            ' splitter to the top and back again.
            Dim oSplitter As Act.UI.Widgets.ThemedSplitter = CType(Reflect.GetObject(h.App.CurrentView, "split"), Act.UI.Widgets.ThemedSplitter)
            Assert.False(oSplitter.AtTop)
            oPage.buttonFullview.PerformClick()
            Assert.True(oSplitter.AtTop)
            oPage.buttonFullview.PerformClick()
            Assert.False(oSplitter.AtTop)
        End Using
    End Sub

    <Fact>
    Public Sub PageScriptObjectShowsARecordAndLooksUpAListInTheHost()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            Dim oPage As BrowserTabPage = Open(h, "Map")
            ' The object exposed to page script is read through late binding. DoCommand1 takes the
            ' record's GUID in braces, and failures are reported through HasAnError and
            ' ErrorMessage.
            Dim oExternal As Object = oPage.webBrowser1.Document.Window.External
            Assert.Equal("DalraRel.ACTRemote.IECom.ACTApp", oExternal.GetType().FullName)
            oExternal.DoCommand1("showcontact", "{" & Contact(h, "Jonas Weber").ID.ToString() & "}")
            Assert.False(CBool(oExternal.HasAnError), CStr(oExternal.ErrorMessage))
            Assert.Equal("Jonas Weber", h.App.ApplicationState.CurrentContact.FullName)
            oExternal.DoCommand2("lookupcontacts", "City", "Tempe")
            Assert.False(CBool(oExternal.HasAnError), CStr(oExternal.ErrorMessage))
            ' The lookup makes the contacts whose City matches the current list. The names are
            ' sorted, because the lookup's order is not checked.
            Assert.Equal({"Alexandra Meyer", "Clara Hummel"}, h.App.ApplicationState.CurrentContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.FullName).OrderBy(Function(n) n))
        End Using
    End Sub

    ''' <summary>
    ''' A kundeninfo: tab, with the host running in the host start's folder (which holds
    ''' DalraRel/KI4Browser.exe, the stand-in): Show starts the KundenInfo browser with the address
    ''' and the view; while it runs, a record change hands it a refresh.
    ''' </summary>
    <Fact>
    Public Sub KundenInfoTabStartsTheKundenInfoBrowserAndRefreshesTheRunningOne()
        Dim sFolder As String = Environment.CurrentDirectory
        Dim sRoot As String = AppDomain.CurrentDomain.BaseDirectory
        ' The loop walks up from the test binaries' folder until it finds the folder that contains
        ' stubs/ActHost.
        Do Until IO.Directory.Exists(IO.Path.Combine(sRoot, "stubs", "ActHost"))
            sRoot = IO.Path.GetDirectoryName(sRoot.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Dim sLog As String = IO.Path.GetTempFileName()
        Environment.SetEnvironmentVariable("KI4BROWSER_STANDIN_LOG", sLog)
        ' The current directory is changed so the host starts in the folder that holds the
        ' external program. The launched program writes each command line it gets to the log file
        ' named by the environment variable.
        Environment.CurrentDirectory = IO.Path.Combine(sRoot, "stubs", "ActHost", "bin", "Debug")
        Dim oPage As BrowserTabPage = Nothing
        Using h As New TestHost()
            Try
                Start(h)
                h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
                AddTab(h, "KI", "kundeninfo:contact", fill:=Sub(d) d.optRefreshOnlyPage.Checked = True)
                oPage = Open(h, "KI")
                ' A kundeninfo: tab has no embedded browser; the external program is started
                ' instead.
                Assert.Null(oPage.webBrowser1)
                oPage.buttonShowKIBrowser.PerformClick()
                Assert.True(WaitFor(Function() oPage.IsKIBrowserRunning()), String.Join("|", h.Dialogs))
                h.App.UIContactManager.ShowContact(Contact(h, "Jonas Weber"))
                Assert.True(WaitFor(Function() IO.File.ReadAllLines(sLog).Length = 2))
                ' The first line is the start (-b) with the address and view name. The second is
                ' the refresh (-r) sent after the record change while the program was running.
                Assert.Equal({"-b kundeninfo:contact contactdetailview", "-r kundeninfo:contact contactdetailview"}, IO.File.ReadAllLines(sLog))
            Finally
                ' -q is sent to a program that is still running so it does not outlive the test.
                ' The previous current directory is restored as well.
                If oPage IsNot Nothing AndAlso oPage.IsKIBrowserRunning() Then oPage.TryRunKIBrowserCommand("-q")
                Environment.CurrentDirectory = sFolder
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TileViewOfAFolderReportsThatTheRendererShowsNoFileList()
        Dim oTrace As New IO.StringWriter
        Dim oListener As New Diagnostics.TextWriterTraceListener(oTrace)
        ' Trace output is captured into a string for the assertions and removed again in Finally,
        ' so later tests do not write into this writer.
        Diagnostics.Trace.Listeners.Add(oListener)
        Try
            Using h As New TestHost()
                Start(h)
                h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
                AddTab(h, "Files", "file:///tmp/")
                Dim oPage As BrowserTabPage = Open(h, "Files")
                ' Opening a folder address traces that the file list's handle was not found.
                Assert.Contains("Unable to find handle of class 'SysListView32'", oTrace.ToString())
                oPage.buttonTileView.PerformClick()
                Assert.True(oPage.buttonTileView.Checked)
                ' The tile-view click writes a second trace entry with the module's category text,
                ' which makes two in all.
                Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(oTrace.ToString(), "SybeVel - BrowserTab").Count)
            End Using
        Finally
            Diagnostics.Trace.Listeners.Remove(oListener)
        End Try
    End Sub

    <Fact>
    Public Sub TemplateEditorMarksUnknownFieldsInRed()
        Using h As New TestHost()
            Start(h)
            Dim oColours As New List(Of Drawing.Color)
            AddTab(h, "Map", "http://127.0.0.1/?a={!ACT.Contact.City}&b={!ACT.Contact.Shoe Size}&c={!ACT.Group.City}",
                   fill:=Sub(d)
                             For Each sField As String In {"{!ACT.Contact.City}", "{!ACT.Contact.Shoe Size}", "{!ACT.Group.City}", "http"}
                                 ' The selection starts two characters past the placeholder's
                                 ' start and takes three characters, inside the placeholder's
                                 ' prefix. The colour read there is the one the editor gave that
                                 ' placeholder; "http" serves as plain text.
                                 d.txtURL.Select(d.txtURL.Text.IndexOf(sField) + 2, 3)
                                 oColours.Add(d.txtURL.SelectionColor)
                             Next
                         End Sub)
            ' Colours are compared through ToArgb, because Color equality also compares named
            ' against unnamed colours. The Contact City field and the plain text stay black; the
            ' unknown field and the Group placeholder are red.
            Assert.Equal({Drawing.Color.Black.ToArgb(), Drawing.Color.Red.ToArgb(), Drawing.Color.Red.ToArgb(), Drawing.Color.Black.ToArgb()}, oColours.Select(Function(c) c.ToArgb()))
        End Using
    End Sub

    <Fact>
    Public Sub OpportunityTabShowsItsRecordAndFullViewFoldsTheFieldsAway()
        Using h As New TestHost()
            Start(h)
            ' First takes the first opportunity with that name, so duplicate names would not fail
            ' here.
            Dim oOpportunity As Act.Framework.Opportunities.Opportunity = h.App.ActFramework.Opportunities.GetOpportunities(Nothing).Cast(Of Act.Framework.Opportunities.Opportunity).First(Function(o) CStr(o("TBL_OPPORTUNITY.NAME")) = "Software licences")
            h.App.UIOpportunityManager.ShowOpportunity(oOpportunity)
            AddTab(h, "Deal", "http://127.0.0.1/deal?name={!ACT.Opportunity.Opportunity Name}&stage={!ACT.Opportunity.Stage}", ActGlobal.ActRegion.Opportunity)
            Dim oPage As BrowserTabPage = Open(h, "Deal")
            ' The expected stage comes from the record itself, so the test does not depend on its
            ' stored value.
            Assert.Equal("http://127.0.0.1/deal?name=Software licences&stage=" & CStr(oOpportunity("TBL_OPPORTUNITY.STAGE")), Shown(oPage))

            Dim oSplit As SplitContainer = CType(Reflect.GetObject(h.App.CurrentView, "splitter"), SplitContainer)
            ' In an opportunity view, full view sets the splitter to the first panel's minimum
            ' size. A second click restores the distance saved before.
            Dim lDistance As Integer = oSplit.SplitterDistance
            oPage.buttonFullview.PerformClick()
            Assert.Equal(oSplit.Panel1MinSize, oSplit.SplitterDistance)
            oPage.buttonFullview.PerformClick()
            Assert.Equal(lDistance, oSplit.SplitterDistance)
        End Using
    End Sub

    <Fact>
    Public Sub OpportunityTabRemovedStaysGoneAfterARestart()
        Using h As New TestHost()
            Start(h)
            ' The opportunity tab is added without an opportunity being shown. The assertions then
            ' check that its removal is stored and still holds after a restart.
            AddTab(h, "Deal", "http://127.0.0.1/deal", ActGlobal.ActRegion.Opportunity)
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                oConfig.refreshList()
                oConfig.removeItem(oConfig.lvItems.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Deal").Tag)
            End Using
            Assert.Empty(Listed(h))

            h.Quit()
            h.Start()
            Start(h)
            Assert.Empty(Listed(h))
        End Using
    End Sub
End Class
