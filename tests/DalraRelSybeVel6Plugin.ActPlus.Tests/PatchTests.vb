Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.Patch
Imports DalraRel.SybeVel6.Plugin.ActPlus

' 011's patch manager in the host stand-in: the click bot's patches of the host's history/note
' dialogs (linked-records button, control patch), the culture patch and the patch settings.
Public Class PatchTests

    ''' <summary>
    ''' Opens the host's dialog from its Contacts menu and waits (at most 10 s) until the running
    ''' click bot has found it and the linked-records button is there, then hands the dialog to
    ''' the check.
    ''' </summary>
    Private Shared Sub WithDialog(ByVal h As TestHost, ByVal sMenu As String, ByVal check As Action(Of Form))
        Dim bChecked As Boolean = False
        Dim dTimeout As Date = Date.Now.AddSeconds(10)
        Assert.True(h.Manager.ACTPatcher.ClickBot.IsRunning)
        h.OnDialog = Function(f)
                         If Not TypeOf f Is Act.UI.AttachedItemDialog OrElse bChecked Then Return True
                         If Not f.Controls(0).Controls.ContainsKey("ButtonShowLinkedEntities") AndAlso Date.Now < dTimeout Then Return False
                         bChecked = True
                         Assert.True(f.Controls(0).Controls.ContainsKey("ButtonShowLinkedEntities"), h.Manager.ACTPatcher.ClickBot.ErrorMessage & String.Join("|", h.Dialogs))
                         check(f)
                         Return True
                     End Function
        h.FindCommand("act-ui://com.act/application/menu/contact/" & sMenu).PerformClick()
        Assert.True(bChecked)
    End Sub

    ''' <summary>The linked-records button's menu (the button's click handler belongs to it).</summary>
    Private Shared Function MenuOf(ByVal oButton As Button) As ContextMenuStrip
        Dim oKey As Object = GetType(Control).GetField("ClickEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim oEvents As ComponentModel.EventHandlerList = CType(GetType(ComponentModel.Component).GetProperty("Events", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oButton), ComponentModel.EventHandlerList)
        Dim oOwner As ShowLinkedEntitiesButton = oEvents(oKey).GetInvocationList().Select(Function(d) d.Target).OfType(Of ShowLinkedEntitiesButton).Single()
        Return oOwner.ContextMenuStripMain
    End Function

    Private Shared Function Start(ByVal h As TestHost) As ActPlusClass
        h.LogOn()
        h.App.Show()
        Dim oPlus As ActPlusClass = CType(h.ActivatePart("_ActPlus"), ActPlusClass)
        ' (enabled in the Settings window by a licensed user)
        oPlus.Enabled = True
        Return oPlus
    End Function

    ''' <summary>
    ''' The running click bot finds the host's history dialog when it opens: it gets the
    ''' linked-records button, whose menu lists the current contact and the records linked to it
    ''' (the contact entry makes them the current contact list), and the control patch gives its
    ''' details box a scroll bar. The note dialog gets both too.
    ''' </summary>
    <Fact>
    Public Sub HistoryDialog_LinkedRecordsButton_GoesToTheContacts()
        Using h As New TestHost()
            Start(h)
            Dim oContact As Act.Framework.Contacts.Contact = h.App.ApplicationState.CurrentContact
            Dim lTexts As New List(Of String)
            WithDialog(h, "recordhistory",
                       Sub(f)
                           Dim oTable As Control = f.Controls(0)
                           Dim oButton As Button = CType(oTable.Controls("ButtonShowLinkedEntities"), Button)
                           Assert.Equal(ScrollBars.Vertical, CType(f.Controls(0).Controls.OfType(Of TextBox).Single(Function(t) t.Multiline), TextBox).ScrollBars)
                           oButton.PerformClick()
                           Dim oMenu As ContextMenuStrip = MenuOf(oButton)
                           lTexts.AddRange(oMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
                           oMenu.Items(0).PerformClick()
                           oMenu.Close()
                       End Sub)
            Assert.Contains(String.Format(ResACTPlus.GotoContactWithNum, 1), lTexts)
            Assert.Equal(lTexts.Count, lTexts.Distinct().Count())
            Assert.Equal(New Guid() {oContact.ID}, h.App.ApplicationState.CurrentContactList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.ID).ToArray())
            Assert.True(h.Dialogs.Count = 1, String.Join("|", h.Dialogs))

            ' The note dialog gets them as well.
            WithDialog(h, "insertnote", Sub(f) Assert.Equal(ScrollBars.Vertical, f.Controls(0).Controls.OfType(Of TextBox).Single(Function(t) t.Multiline).ScrollBars))
        End Using
    End Sub

    ''' <summary>
    ''' Settings window, "Patches": the patch settings list the click bot's and the control
    ''' patches; switching the click bot off and choosing cultures is saved to
    ''' Patch.Configuration.xml on OK, and the click bot then stays stopped.
    ''' </summary>
    <Fact>
    Public Sub PatchSettings_LoadEditSave()
        Dim sPath As String = Configuration.GetPath()
        If IO.File.Exists(sPath) Then IO.File.Delete(sPath)
        Try
            Using h As New TestHost()
                Start(h)
                Dim oPatcher As PatchManager = h.Manager.ACTPatcher
                Dim lListed As New List(Of String)
                h.OnDialog = Function(f)
                                 Dim oForm As PatchConfigurationForm = TryCast(f, PatchConfigurationForm)
                                 If oForm Is Nothing Then Return True
                                 Assert.True(oForm.cbActivateClickBot.Checked)
                                 lListed.AddRange(oForm.ListViewClickBot.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                 lListed.AddRange(oForm.ListViewControlPatch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                 oForm.cbActivateClickBot.Checked = False
                                 oForm.cbxCurrentCulture.SelectedItem = oForm.cbxCurrentCulture.Items.Cast(Of ACTUI.CultureItem).Single(Function(c) c.Culture.Name = "de-CH")
                                 oForm.cbxCurrentUICulture.SelectedItem = oForm.cbxCurrentUICulture.Items.Cast(Of ACTUI.CultureItem).Single(Function(c) c.Culture.Name = "fr-FR")
                                 oForm.OK_Button.PerformClick()
                                 Return False
                             End Function
                ' (the Settings window's "Patches" button)
                oPatcher.ShowConfiguration()
                Assert.Equal(New String() {"HistoryFormShowEntities", "NoteFormShowEntities", "HistoryForm", "NoteForm"}, lListed.ToArray())
                Assert.False(oPatcher.ClickBot.IsRunning)
            End Using
            Dim oSaved As Configuration = Configuration.Load(sPath)
            Assert.False(oSaved.ClickBotIsActive)
            Assert.True(oSaved.ControlPatchIsActive)
            Assert.Equal("de-CH", oSaved.CurrentCulture)
            Assert.Equal("fr-FR", oSaved.CurrentUICulture)
        Finally
            IO.File.Delete(sPath)
        End Try
    End Sub

    ''' <summary>
    ''' The culture patch sets the cultures the configuration names at logon (and none when it is
    ''' switched off).
    ''' </summary>
    <Fact>
    Public Sub CulturePatch_SetsTheNamedCultureAtLogon()
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim oUICulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture
        Try
            Using h As New TestHost()
                Dim oConfiguration As Configuration = h.Manager.ACTPatcher.Configuration
                oConfiguration.CurrentCulture = "de-CH"
                oConfiguration.CurrentUICulture = "fr-FR"
                oConfiguration.CulturePatchIsActive = False
                h.LogOn()
                Assert.Equal(oCulture.Name, Threading.Thread.CurrentThread.CurrentCulture.Name)
                h.App.LogOff()
                oConfiguration.CulturePatchIsActive = True
                h.LogOn()
                Assert.Equal("de-CH", Threading.Thread.CurrentThread.CurrentCulture.Name)
                Assert.Equal("fr-FR", Threading.Thread.CurrentThread.CurrentUICulture.Name)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
            Threading.Thread.CurrentThread.CurrentUICulture = oUICulture
        End Try
    End Sub

    ''' <summary>
    ''' An AutoData patch the user added, stored in the database's templates folder, is listed in
    ''' the patch settings; removing it asks Yes/No, deletes its file and empties the list.
    ''' </summary>
    <Fact>
    Public Sub PatchSettings_AutoDataPatchListedAndRemoved()
        Using h As New TestHost()
            Start(h)
            Dim oPatcher As PatchManager = h.Manager.ACTPatcher
            Dim oPatch As New AutoDataPatchItem With {.Name = "Kundennummer", .AutoDataName = "Kundennummer", .ACTEvents = enmACTEvent.OnAfterLogOn, .Location = ACTUI.PatchLocation.FileDatabaseTemplates, .IsCustomized = True}
            Assert.True(oPatch.TrySave(oPatcher.FolderDatabaseTemplates))
            Dim sFile As String = IO.Path.Combine(oPatcher.FolderDatabaseTemplates, "Kundennummer.xml")
            Assert.True(IO.File.Exists(sFile))
            oPatcher.AutoDataPatcher.Reset()
            Dim lListed As New List(Of String)
            Dim lAsked As New List(Of String)
            Dim iStep As Integer = 0
            h.OnDialog = Function(f)
                             Dim oForm As PatchConfigurationForm = TryCast(f, PatchConfigurationForm)
                             If oForm Is Nothing Then
                                 ' the question of the remove item
                                 lAsked.Add(f.Text)
                                 f.DialogResult = DialogResult.Yes
                                 Return True
                             End If
                             iStep += 1
                             If iStep = 1 Then
                                 lListed.AddRange(oForm.ListViewAutoDataPatch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                 oForm.TabPatches.SelectedTab = oForm.TabPageAutoDataPatch
                                 oForm.ListViewAutoDataPatch.Items(0).Selected = True
                                 oForm.BeginInvoke(New Action(Sub() oForm.mnuPatchRemove.PerformClick()))
                                 Return False
                             End If
                             If lAsked.Count = 0 AndAlso iStep < 50 Then Return False
                             lListed.Add(oForm.ListViewAutoDataPatch.Items.Count.ToString())
                             Return True
                         End Function
            oPatcher.ShowConfiguration()
            Assert.Equal(New String() {"Kundennummer", "0"}, lListed.ToArray())
            Assert.Single(lAsked)
            Assert.False(IO.File.Exists(sFile))
        End Using
    End Sub
End Class
