Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.BrowserTab

' 011's BrowserTab: web tabs on the host's detail views, in the host stand-in with the plug-in loaded
' (behind the licence check: the tests activate the BrowserTab manager as a licensed logon would).
Public Class BrowserTabTests

    Private Const Template As String = "http://127.0.0.1/map?city={!ACT.Contact.City}&name={!ACT.Contact.Last Name}"

    ''' <summary>Logs on, shows the window and activates the BrowserTab manager.</summary>
    Private Shared Function Start(ByVal h As TestHost) As BrowserTabManager
        h.LogOn()
        h.App.Show()
        Return CType(h.ActivatePart("_BrowserTabManager"), BrowserTabManager)
    End Function

    ''' <summary>Adds a tab from the Settings window: its Add menu, the tab dialog filled in and OK.</summary>
    Private Shared Sub AddTab(ByVal h As TestHost, ByVal sName As String, ByVal sURL As String, Optional ByVal eRegion As ActGlobal.ActRegion = ActGlobal.ActRegion.Contact, Optional ByVal fill As Action(Of ConfigBrowserTab) = Nothing)
        h.OnDialog = Function(f)
                         Dim d As ConfigBrowserTab = TryCast(f, ConfigBrowserTab)
                         If d Is Nothing Then Return True
                         d.txtName.Text = sName
                         d.txtURL.Text = sURL
                         d.chkRefresh.Checked = True
                         If fill IsNot Nothing Then fill(d)
                         d.DialogResult = DialogResult.OK
                         Return True
                     End Function
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            Dim sMenu As String = String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(eRegion))
            oConfig.mnuAdd.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = sMenu).PerformClick()
        End Using
        h.OnDialog = Function(f) True
    End Sub

    Private Shared Function Contact(ByVal h As TestHost, ByVal sName As String) As Act.Framework.Contacts.Contact
        Return h.App.ActFramework.Contacts.GetContacts(Nothing).Cast(Of Act.Framework.Contacts.Contact).Single(Function(c) c.FullName = sName)
    End Function

    Private Shared Function Pages(ByVal c As Control) As IEnumerable(Of BrowserTabPage)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is BrowserTabPage, {CType(x, BrowserTabPage)}, Pages(x)))
    End Function

    ''' <summary>The tab pages on the current detail view.</summary>
    Private Shared Function Pages(ByVal h As TestHost) As BrowserTabPage()
        Return Pages(CType(h.App.CurrentView, Control)).ToArray()
    End Function

    ''' <summary>Selects the page in its tab control (the browser becomes visible and loads).</summary>
    Private Shared Function Open(ByVal h As TestHost, ByVal sName As String) As BrowserTabPage
        Dim oPage As BrowserTabPage = Pages(h).Single(Function(p) p.Text = sName)
        CType(oPage.Parent, TabControl).SelectedTab = oPage
        Pump(20)
        Return oPage
    End Function

    Private Shared Sub Pump(ByVal lMilliseconds As Integer)
        Dim t As DateTime = DateTime.Now.AddMilliseconds(lMilliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While DateTime.Now < t
    End Sub

    ''' <summary>Pumps until the condition holds (at most five seconds).</summary>
    Private Shared Function WaitFor(ByVal bCondition As Func(Of Boolean)) As Boolean
        Dim t As DateTime = DateTime.Now.AddSeconds(5)
        Do Until bCondition()
            If DateTime.Now > t Then Return False
            Pump(20)
        Loop
        Return True
    End Function

    Private Shared Function Shown(ByVal p As BrowserTabPage) As String
        Return If(p.webBrowser1.Url Is Nothing, Nothing, p.webBrowser1.Url.ToString())
    End Function

    <Fact>
    Public Sub TabShowsTheAddressBuiltFromEachContactsValues()
        Using h As New TestHost()
            Start(h)
            h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
            AddTab(h, "Map", Template)
            Dim oPage As BrowserTabPage = Open(h, "Map")
            Assert.Equal("http://127.0.0.1/map?city=Berlin&name=Becker", Shown(oPage))
            Assert.Equal("http://127.0.0.1/map?city=Berlin&name=Becker", oPage.labelURL.Text.Replace("&&", "&"))

            h.App.UIContactManager.ShowContact(Contact(h, "Chris Huffman"))
            Assert.True(WaitFor(Function() Shown(oPage) = "http://127.0.0.1/map?city=Scottsdale&name=Huffman"), Shown(oPage))
        End Using
    End Sub

    ''' <summary>The tabs (name=template) as the Settings window lists them.</summary>
    Private Shared Function Listed(ByVal h As TestHost) As String()
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            oConfig.refreshList()
            Return oConfig.lvItems.Items.Cast(Of ListViewItem).Where(Function(i) TypeOf i.Tag Is BrowserTabItem).Select(Function(i) CType(i.Tag, BrowserTabItem).Name & "=" & CType(i.Tag, BrowserTabItem).URL).ToArray()
        End Using
    End Function

    ''' <summary>Selects the tab in the Settings window and clicks one of its buttons.</summary>
    Private Shared Sub Click(ByVal h As TestHost, ByVal sName As String, ByVal fButton As Func(Of ConfigForm, Button))
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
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
            Assert.Equal({"Map", "Search", "Old", "Map (2)"}, Pages(h).Select(Function(p) p.Text))

            Click(h, "Search", Function(c) c.cmdUp)
            h.OnDialog = Function(f)
                             Dim d As ConfigBrowserTab = TryCast(f, ConfigBrowserTab)
                             If d IsNot Nothing Then d.txtURL.Text = "http://127.0.0.1/find?q={!ACT.Contact.Company}" : d.DialogResult = DialogResult.OK
                             Return True
                         End Function
            Click(h, "Search", Function(c) c.cmdEdit)
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                oConfig.refreshList()
                oConfig.removeItem(oConfig.lvItems.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Old").Tag)
            End Using
            Assert.Equal("http://127.0.0.1/find?q=Becker Büro GmbH", Shown(Open(h, "Search")))

            h.Quit()
            h.Start()
            Start(h)
            Assert.Equal({"Search=http://127.0.0.1/find?q={!ACT.Contact.Company}", "Map=" & Template, "Map (2)=http://127.0.0.1/second"}, Listed(h))
            h.App.UIContactManager.ShowContact(Contact(h, "Jonas Weber"))
            Assert.Equal({"Search", "Map", "Map (2)"}, Pages(h).Select(Function(p) p.Text))
            Dim oMap As BrowserTabPage = Open(h, "Map")
            Assert.True(WaitFor(Function() Shown(oMap) = "http://127.0.0.1/map?city=Berlin&name=Weber"), Shown(oMap))
        End Using
    End Sub
End Class
