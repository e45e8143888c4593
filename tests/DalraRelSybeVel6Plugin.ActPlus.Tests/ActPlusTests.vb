Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.ActPlus

' 011's ActPlus context menus in the host stand-in, behind the licence check: the tests activate
' ActPlusClass as a licensed logon would, then use the host's context menus or ActPlusClass's own
' handlers.
Public Class ActPlusTests

    Private Shared Function Start(ByVal h As TestHost) As ActPlusClass
        h.LogOn()
        h.App.Show()
        Application.DoEvents()
        Return CType(h.ActivatePart("_ActPlus"), ActPlusClass)
    End Function

    Private Shared Function Field(ByVal o As Object, ByVal sName As String) As Object
        Dim t As Type = o.GetType()
        While t IsNot Nothing
            Dim f As Reflection.FieldInfo = t.GetField(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            ' (WithEvents members are properties over a field "_Name")
            If f Is Nothing Then f = t.GetField("_" & sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If f IsNot Nothing Then Return f.GetValue(o)
            t = t.BaseType
        End While
        Throw New MissingFieldException(o.GetType().Name, sName)
    End Function

    ''' <summary>Answers the next dialogs (Yes/No questions) with the answer and returns their captions.</summary>
    Private Shared Function Answer(ByVal h As TestHost, ByVal eAnswer As DialogResult) As List(Of String)
        Dim lAsked As New List(Of String)
        h.OnDialog = Function(f)
                         f.DialogResult = eAnswer
                         lAsked.Add(f.Text)
                         Return True
                     End Function
        Return lAsked
    End Function

    Private Shared Function ContactIDs(ByVal oOpportunity As Act.Framework.Opportunities.Opportunity) As Guid()
        Dim oList As Act.Framework.Contacts.ContactList = oOpportunity.GetContacts(Nothing)
        If oList Is Nothing Then Return New Guid() {}
        Return oList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).ToArray()
    End Function

    ''' <summary>
    ''' Opportunity list, one opportunity selected: "link to current contact" asks Yes/No; No leaves
    ''' the opportunity as it is, Yes adds the current contact to it and the item is then disabled.
    ''' </summary>
    <Fact>
    Public Sub OpportunityList_LinkToCurrentContact_AsksThenLinks()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim oContact As Act.Framework.Contacts.Contact = h.App.ApplicationState.CurrentContact
            Dim oOpportunity As Act.Framework.Opportunities.Opportunity = h.App.ActFramework.Opportunities.GetOpportunities(Nothing).Cast(Of Act.Framework.Opportunities.Opportunity).First(Function(o) Not ContactIDs(o).Contains(oContact.ID))
            ShowList(h, "Opportunity", oOpportunity.Name)
            Dim oItem As MenuItems.ActContextMenuItem = CType(Field(oPlus, "ctxOpportunityList_LinkToCurrentContact"), MenuItems.ActContextMenuItem)
            Handler(oPlus, "OpportunityList_LinkToCurrentContact_Popup", oItem)
            Assert.True(oItem.MenuItem.Enabled)
            Assert.Equal(String.Format(ResACTPlus.LinkToCurrentContactWithInfo, oContact.FullName), oItem.MenuItem.Text)

            Dim lAsked As List(Of String) = Answer(h, DialogResult.No)
            Handler(oPlus, "OpportunityList_LinkToCurrentContact_Click", oItem)
            Assert.Equal(New String() {ResACTPlus.TitleLinkToCurrentContact}, lAsked.ToArray())
            Assert.DoesNotContain(oContact.ID, ContactIDs(oOpportunity))

            Answer(h, DialogResult.Yes)
            Handler(oPlus, "OpportunityList_LinkToCurrentContact_Click", oItem)
            Assert.Contains(oContact.ID, ContactIDs(oOpportunity))
            Handler(oPlus, "OpportunityList_LinkToCurrentContact_Popup", oItem)
            Assert.False(oItem.MenuItem.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The link items need the Standard role: a Restricted user gets the go-to items but no link
    ''' items in the opportunity list's context menu; a Standard user gets them.
    ''' </summary>
    <Fact>
    Public Sub LinkItems_NeedStandardRole()
        Dim sDatabase As String = IO.Path.Combine(IO.Path.GetTempPath(), "SybeVel6Tests-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim oXml As XDocument = XDocument.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleDatabase.xml"))
        oXml.Root.Elements("User").Last().AddAfterSelf(New XElement("User", New XAttribute("id", Guid.NewGuid().ToString()), New XAttribute("name", "Rita Restricted"), New XAttribute("role", "Restricted"), New XAttribute("password", "")))
        oXml.Save(sDatabase)
        For Each sUser As String In {"Rita Restricted", "Alexandra Meyer"}
            Using h As New TestHost(sDatabase)
                h.App.LogOn(sDatabase, sUser, "")
                h.App.Show()
                h.ActivatePart("_ActPlus")
                Dim lTexts As String() = ShowList(h, "Opportunity").ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
                Assert.Contains(ResACTPlus.GotoContact, lTexts)
                Assert.Equal(sUser = "Alexandra Meyer", lTexts.Contains(ResACTPlus.LinkToCurrentContact))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Copy link of the current contact: the clipboard holds the text, HTML (clipboard format with
    ''' its offsets) and RTF, each with the contact's name and its actremote: URL.
    ''' </summary>
    <Fact>
    Public Sub ContactDetail_CopyLink_TextHtmlRtf()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim oContact As Act.Framework.Contacts.Contact = h.App.ApplicationState.CurrentContact
            Handler(oPlus, "ContactDetail_CopyContactLink_Click", CType(Field(oPlus, "ctxContactDetail_CopyContactLink"), MenuItems.ActContextMenuItem))
            Dim sURL As String = "actremote:ShowContact/" & oContact.ID.ToString()
            Dim oData As IDataObject = Clipboard.GetDataObject()
            Assert.Equal(oContact.FullName & " <" & sURL & ">", CStr(oData.GetData(DataFormats.UnicodeText)))
            Dim sHTML As String = CStr(oData.GetData(DataFormats.Html))
            Dim lStart As Integer = CInt(Text.RegularExpressions.Regex.Match(sHTML, "StartFragment:(\d+)").Groups(1).Value)
            Dim lEnd As Integer = CInt(Text.RegularExpressions.Regex.Match(sHTML, "EndFragment:(\d+)").Groups(1).Value)
            Dim aBytes As Byte() = Text.Encoding.UTF8.GetBytes(sHTML)
            Assert.Equal(String.Format("<a href=""{0}"" title=""{1}"">{2}</a>", sURL, ResACTPlus.msgPleaseClickHereToShowContact, oContact.FullName), Text.Encoding.UTF8.GetString(aBytes, lStart, lEnd - lStart))
            Assert.Contains("HYPERLINK """ & sURL & """", CStr(oData.GetData(DataFormats.Rtf)))
        End Using
    End Sub

    ''' <summary>Calls one of ActPlusClass's own (private) handlers.</summary>
    Private Shared Sub Handler(ByVal oPlus As ActPlusClass, ByVal sName As String, ParamArray args() As Object)
        GetType(ActPlusClass).GetMethod(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(oPlus, args)
    End Sub

    ''' <summary>Shows the list view of the region and selects the rows whose text starts with one of the names.</summary>
    Private Shared Function ShowList(ByVal h As TestHost, ByVal sRegion As String, ParamArray names() As String) As ListView
        h.App.ChangeCurrentView(sRegion & "ListView")
        Dim grid As ListView = CType(Field(h.App.CurrentView, "grid"), ListView)
        Application.DoEvents()
        Assert.NotEmpty(grid.Items)
        For Each it As ListViewItem In grid.Items
            it.Selected = names.Any(Function(n) it.Text.StartsWith(n) OrElse it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(s) s.Text = n))
        Next
        Return grid
    End Function

    Private Shared Function Names(ByVal list As IEnumerable) As String()
        Return list.Cast(Of Object).Select(Function(o) CStr(CallByName(o, "Name", CallType.Get))).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Company list: the host's context menu has ActPlus's "search selected" item; clicking it
    ''' makes the selected companies the current company list.
    ''' </summary>
    <Fact>
    Public Sub CompanyList_SearchSelected_FromContextMenu()
        Using h As New TestHost()
            Start(h)
            Dim all As String() = Names(h.App.ActFramework.Companies.GetCompanies(Nothing))
            Dim grid As ListView = ShowList(h, "Company", all(0), all(1))
            Dim oItem As MenuItem = grid.ContextMenu.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = ResACTPlus.MenuSelectedCompanies)
            Assert.Equal(2, grid.SelectedItems.Count)
            oItem.PerformClick()
            Application.DoEvents()
            Assert.Equal(New String() {all(0), all(1)}, Names(h.App.ApplicationState.CurrentCompanyList))
            Assert.True(h.Dialogs.Count = 0, String.Join("|", h.Dialogs))
        End Using
    End Sub

    ''' <summary>
    ''' Group list: "search not selected" makes the groups of the current list that are not
    ''' selected the current group list.
    ''' </summary>
    <Fact>
    Public Sub GroupList_SearchNotSelected_GivesTheOthers()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim all As String() = Names(h.App.ActFramework.Groups.GetGroups(Nothing))
            Assert.True(all.Length >= 2)
            ShowList(h, "Group", all(1))
            ' (the status window closes itself when the search is done)
            h.OnDialog = Function(f) Not TypeOf f Is StatusForm1
            Handler(oPlus, "mnuSearchNotSelected_Clicked", Nothing, EventArgs.Empty)
            Assert.Equal(all.Where(Function(n) n <> all(1)).ToArray(), Names(h.App.ApplicationState.CurrentGroupList))
            Assert.True(h.Dialogs.Count = 0, String.Join("|", h.Dialogs))
        End Using
    End Sub

    ''' <summary>
    ''' Group list with no current contact list: "contacts of the selected groups" makes the selected
    ''' group's contacts the current contact list.
    ''' </summary>
    <Fact>
    Public Sub GroupList_SearchContacts_WithoutCurrentContactList()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim oGroup As Act.Framework.Groups.Group = h.App.ActFramework.Groups.GetGroups(Nothing).Cast(Of Act.Framework.Groups.Group).First(Function(g) g.GetContacts(Nothing).Count > 0)
            Dim aIDs As Guid() = oGroup.GetContacts(Nothing).Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).OrderBy(Function(g) g).ToArray()
            ShowList(h, "Group", oGroup.Name)
            h.App.ApplicationState.CurrentContactList = Nothing
            ' (the status window closes itself when the search is done)
            h.OnDialog = Function(f) Not TypeOf f Is StatusForm2
            Handler(oPlus, "mnuSearchContacts_Clicked", Nothing, EventArgs.Empty)
            Assert.True(h.Dialogs.Count = 0, String.Join("|", h.Dialogs))
            Assert.Equal(aIDs, h.App.ApplicationState.CurrentContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).OrderBy(Function(g) g).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Opportunity list, one opportunity selected: "go to contact" shows the number of its contacts
    ''' and makes them the current contact list.
    ''' </summary>
    <Fact>
    Public Sub OpportunityList_GotoContact_ShowsItsContacts()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim oOpportunity As Act.Framework.Opportunities.Opportunity = h.App.ActFramework.Opportunities.GetOpportunities(Nothing).Cast(Of Act.Framework.Opportunities.Opportunity).First(Function(o) ContactIDs(o).Length > 0)
            Dim aIDs As Guid() = ContactIDs(oOpportunity)
            ShowList(h, "Opportunity", oOpportunity.Name)
            Dim oItem As MenuItems.ActContextMenuItem = CType(Field(oPlus, "ctxOpportunityList_GotoContact"), MenuItems.ActContextMenuItem)
            Handler(oPlus, "OpportunityList_GotoContact_Popup", oItem)
            Assert.True(oItem.MenuItem.Enabled)
            Assert.Equal(String.Format(ResACTPlus.GotoContactWithNum, aIDs.Length), oItem.MenuItem.Text)
            Handler(oPlus, "OpportunityList_GotoContact_Click", oItem)
            Assert.Equal(aIDs.OrderBy(Function(g) g).ToArray(), h.App.ApplicationState.CurrentContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).OrderBy(Function(g) g).ToArray())
            Assert.True(h.Dialogs.Count = 0, String.Join("|", h.Dialogs))
        End Using
    End Sub

    ''' <summary>
    ''' Contact detail view, History tab, one history selected: "go to contact" on the tab's context
    ''' menu shows the number of the history's contacts and makes them the current contact list.
    ''' </summary>
    <Fact>
    Public Sub ContactHistoryTab_GotoContact_ShowsTheHistorysContacts()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim oTab As Object = CType(Field(h.App.CurrentView, "TabPagesByName"), IDictionary)("historyTab")
            Dim oGrid As ListView = CType(Field(Field(oTab, "GridTabPage"), "theGrid"), ListView)
            Assert.NotEmpty(oGrid.Items)
            oGrid.Items(0).Selected = True
            Dim oHistory As Act.Framework.History.History = CType(oGrid.Items(0).Tag, Act.Framework.History.History)
            Dim aIDs As Guid() = oHistory.ContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).ToArray()
            Dim oItem As MenuItems.ActContextMenuItem = CType(Field(oPlus, "ctxContactHistory_GotoContact"), MenuItems.ActContextMenuItem)
            Assert.Contains(oItem.MenuItem, oGrid.ContextMenu.MenuItems.Cast(Of MenuItem))
            Handler(oPlus, "TabHistory_GotoContact_Popup", oItem)
            Assert.Equal(String.Format(ResACTPlus.GotoContactWithNum, aIDs.Length), oItem.MenuItem.Text)
            Assert.True(oItem.MenuItem.Enabled)
            Handler(oPlus, "TabHistory_GotoContact_Click", oItem)
            Assert.Equal(aIDs, h.App.ApplicationState.CurrentContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).ToArray())
            Assert.True(h.Dialogs.Count = 0, String.Join("|", h.Dialogs))
        End Using
    End Sub

    ''' <summary>
    ''' Company detail view, Activities tab, one activity selected: "link to current contact" asks,
    ''' and Yes adds the current contact to the activity and writes it to the database.
    ''' </summary>
    <Fact>
    Public Sub CompanyActivitiesTab_LinkToCurrentContact_IsSaved()
        Using h As New TestHost()
            Dim oPlus As ActPlusClass = Start(h)
            Dim oContact As Act.Framework.Contacts.Contact = h.App.ApplicationState.CurrentContact
            Dim oGrid As ListView = Nothing
            For Each oCompany As Act.Framework.Companies.Company In h.App.ActFramework.Companies.GetCompanies(Nothing)
                h.App.UICompanyManager.ShowCompany(oCompany)
                Dim oTab As TabPage = CType(CType(Field(h.App.CurrentView, "TabPagesByName"), IDictionary)("activitiesTab"), TabPage)
                CType(oTab.Parent, TabControl).SelectedTab = oTab
                Application.DoEvents()
                oGrid = CType(Field(Field(oTab, "GridTabPage"), "theGrid"), ListView)
                If oGrid.Items.Count > 0 Then Exit For
            Next
            Assert.NotEmpty(oGrid.Items)
            oGrid.Items(0).Selected = True
            Dim oActivity As Act.Framework.Activities.Activity = CType(oGrid.Items(0).Tag, Act.Framework.Activities.Activity)
            Dim oItem As MenuItems.ActContextMenuItem = CType(Field(oPlus, "ctxCompanyActivities_LinkToCurrentContact"), MenuItems.ActContextMenuItem)
            Assert.Contains(oItem.MenuItem, oGrid.ContextMenu.MenuItems.Cast(Of MenuItem))
            Handler(oPlus, "TabActivities_LinkToCurrentContact_Popup", oItem)
            Assert.True(oItem.MenuItem.Enabled)

            Answer(h, DialogResult.Yes)
            Handler(oPlus, "TabActivities_LinkToCurrentContact_Click", oItem)
            Dim oSaved As XElement = XDocument.Load(h.Database).Root.Elements("Activity").Single(Function(x) x.Attribute("id").Value = oActivity.ID.ToString())
            Assert.Contains(oContact.ID.ToString(), oSaved.Attribute("owners").Value)
        End Using
    End Sub
End Class
