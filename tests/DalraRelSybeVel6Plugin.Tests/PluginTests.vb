Imports DalraRel.SybeVel6.Plugin

Public Class PluginTests

    ''' <summary>
    ''' Load: the host start loads 011 and logs on without an error message; logon activates it. Without a licence (the licence
    ''' stand-in refuses) only the Help menu's Info item is there, not the Tools menu's settings;
    ''' logoff removes the plug-in's items again.
    ''' </summary>
    <Fact>
    Public Sub HostLoadsPlugin_LogonShowsInfoOnly_LogoffRemovesItems()
        Using h As New TestHost()
            h.LogOn()
            Application.DoEvents()
            Assert.Empty(h.Dialogs)
            Dim oInfo As Act.UI.Core.CommandBarControl = h.FindCommand(ResSybeVel.URN_SybeVel_Info)
            Assert.NotNull(oInfo)
            Assert.Contains(oInfo, h.FindCommand(MenuItems.ResMenuItems.MenuHelp).SubItems)
            Assert.Null(h.FindCommand(ResSybeVel.URN_SybeVel_Config))
            Assert.Equal(RegistrationMode.Blocked, h.Manager.Registration.RegistrierungsModus)

            h.App.LogOff()
            Assert.Null(h.FindCommand(ResSybeVel.URN_SybeVel_Info))
        End Using
    End Sub

    ''' <summary>
    ''' Info: the Help menu item opens the Info dialog with the licence state; its register button
    ''' starts the registration, which the stand-in refuses, so the dialog comes back unregistered
    ''' and the settings stay off.
    ''' </summary>
    <Fact>
    Public Sub InfoShowsLicenceRefused_RegisterIsRefused()
        Using h As New TestHost()
            h.LogOn()
            Dim lStates As New List(Of String)
            h.OnDialog = Function(f)
                             Dim oInfo As InfoForm = TryCast(f, InfoForm)
                             If oInfo Is Nothing Then Return True
                             lStates.Add(String.Join("|", oInfo.lvRegistrierung.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text)))
                             ' First time the register button, then OK.
                             If lStates.Count = 1 Then
                                 Assert.True(oInfo.cmdReg.Enabled)
                                 oInfo.cmdReg.PerformClick()
                             Else
                                 oInfo.cmdOK.PerformClick()
                             End If
                             Return False
                         End Function
            h.FindCommand(ResSybeVel.URN_SybeVel_Info).PerformClick()

            Assert.Equal(New String() {"Nicht registriert", "Nicht registriert"}, lStates.ToArray())
            Assert.Null(h.FindCommand(ResSybeVel.URN_SybeVel_Config))
        End Using
    End Sub

    ''' <summary>
    ''' Settings: an AutoNum item added in the Settings window is stored in the host's user
    ''' preferences and is there again after the host is restarted on the same database.
    ''' </summary>
    <Fact>
    Public Sub SettingsItemAddedIsBackAfterRestart()
        Using h As New TestHost()
            h.LogOn()
            h.ActivatePart("_MenuItemManager")
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                Dim oDialog As ConfigMenuItemAutoNum = CType(oConfig.createDialog(MenuItemManager.enmMenuFunction.AutoNum), ConfigMenuItemAutoNum)
                oDialog.txtName.Text = "Kundennummer vergeben"
                oDialog.txtPrefix.Text = "K-"
                oDialog.nNumLength.Value = 5
                oConfig.addMenuItem(MenuItemManager.enmMenuFunction.AutoNum, oDialog)
            End Using
            h.Quit()

            h.Start()
            h.LogOn()
            h.ActivatePart("_MenuItemManager")
            Using lv As New ListView
                h.Manager.fillConfigListView(lv)
                Dim oItem As MenuItemAutoNum = lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Tag).OfType(Of MenuItemAutoNum).Single()
                Assert.Equal("Kundennummer vergeben", oItem.Name)
                Assert.Equal("K-", oItem.Prefix)
                Assert.Equal(5, oItem.NumLength)
            End Using
            Assert.Empty(h.Dialogs)
        End Using
    End Sub

    ''' <summary>
    ''' Settings, XML: the items exported to an XML file come back when the file is imported and
    ''' its entries are picked in the selection dialog.
    ''' </summary>
    <Fact>
    Public Sub SettingsXmlExportImportRestoresItem()
        Using h As New TestHost()
            h.LogOn()
            h.ActivatePart("_MenuItemManager")
            Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "SybeVel6Items-" & Guid.NewGuid().ToString("N") & ".xml")
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                Dim oDialog As ConfigMenuItemActReplace = CType(oConfig.createDialog(MenuItemManager.enmMenuFunction.ACTReplace), ConfigMenuItemActReplace)
                oDialog.txtName.Text = "Ersetzen in Firma"
                Dim oItem As IMenuItemPlugin = oConfig.addMenuItem(MenuItemManager.enmMenuFunction.ACTReplace, oDialog)
                oConfig.refreshList()
                oConfig.saveXml(sPath)
                oConfig.removeItem(oItem)
                Assert.DoesNotContain(oConfig.lvItems.Items.Cast(Of ListViewItem), Function(i) i.Text = "Ersetzen in Firma")

                h.OnDialog = Function(f)
                                 Dim oSelection As ConfigItemLoadSelection = TryCast(f, ConfigItemLoadSelection)
                                 If oSelection Is Nothing Then Return True
                                 For Each oEntry As ListViewItem In oSelection.lvXmlItems.Items
                                     oEntry.Checked = (oEntry.Text = "Ersetzen in Firma")
                                 Next
                                 oSelection.cmdLoad.PerformClick()
                                 Return False
                             End Function
                oConfig.loadXml(sPath)
                Assert.Contains(oConfig.lvItems.Items.Cast(Of ListViewItem), Function(i) i.Text = "Ersetzen in Firma" AndAlso TypeOf i.Tag Is MenuItemActReplace)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Settings, enable and reset: switching ACTPlus off and on in the list is stored in the
    ''' user's preferences; "reset ACTPlus" stores the defaults again, with ACTPlus off.
    ''' </summary>
    <Fact>
    Public Sub SettingsEnableActPlusIsStored_ResetTurnsItOff()
        Using h As New TestHost()
            h.LogOn()
            Dim oActPlus As ActPlus.ActPlusClass = CType(h.ActivatePart("_ActPlus"), ActPlus.ActPlusClass)
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                oConfig.setEnabled(oActPlus, False)
                oActPlus.Enabled = True
                oActPlus.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                Assert.False(oActPlus.Enabled)
                oConfig.setEnabled(oActPlus, True)
                oActPlus.Enabled = False
                oActPlus.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                Assert.True(oActPlus.Enabled)

                h.Manager.resetActPlus()
                oActPlus.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                Assert.False(oActPlus.Enabled)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Migration: an old SybeVel3 config.xml is imported (with the progress window) into the v6
    ''' items: its AutoNum settings become the contact AutoNum item, without an error message.
    ''' </summary>
    <Fact>
    Public Sub OldConfigIsImported()
        Using h As New TestHost()
            h.LogOn()
            h.ActivatePart("_MenuItemManager")
            Dim oOld As New OldConfig.clConfiguration()
            oOld.conf_AutoNum.sNumFieldContact = "TBL_CONTACT.USER1"
            oOld.conf_AutoNum.sPraefixContact = "KD"
            oOld.conf_AutoNum.lStellenContact = 6
            Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "SybeVel3-" & Guid.NewGuid().ToString("N") & ".xml")
            oOld.Save(sPath)
            h.Dialogs.Clear()
            h.OnDialog = Function(f) Not TypeOf f Is StatusForm2

            h.Manager.LoadOldConfig(sPath)

            Assert.DoesNotContain(h.Dialogs, Function(d) d.Contains("Fehler"))
            Using lv As New ListView
                h.Manager.fillConfigListView(lv)
                Dim oItem As MenuItemAutoNum = lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Tag).OfType(Of MenuItemAutoNum).Single()
                Assert.Equal("TBL_CONTACT.USER1", oItem.NumField)
                Assert.Equal("KD", oItem.Prefix)
                Assert.Equal(6, oItem.NumLength)
                Assert.Equal(ActGlobal.ActRegion.Contact, CType(oItem.ActRegion, ActGlobal.ActRegion))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Status bar: in the contact list view panel 1 shows "x of y" contacts, the current list
    ''' against all contacts.
    ''' </summary>
    <Fact>
    Public Sub StatusBarCountsCurrentContactList()
        Using h As New TestHost()
            h.LogOn()
            h.ActivatePart("_StatusPlugin")
            h.App.ChangeCurrentView("ContactListView")
            Dim lAll As Integer = h.App.ActFramework.Contacts.GetContacts().Count
            Assert.True(lAll > 1)
            Assert.Equal(String.Format("{0} Kontakte von {0} Kontakte", lAll), h.App.StatusBar.Panels(1).Text)
        End Using
    End Sub

    ''' <summary>
    ''' ActRemote (behind the licence check): the host is published over TCP remoting on the
    ''' loopback address and its URL is written where the clients (003, TipTap) look for it; a
    ''' client from another thread reaches the host through it.
    ''' </summary>
    <Fact>
    Public Sub ActRemotePublishesTheHostAndWritesItsUrl()
        Using h As New TestHost()
            h.LogOn()
            h.ActivatePart("_ActRemote")
            Dim sUrl As String = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\DalraRel\Remoting\SybeVel.ACTRemote").GetValue("RemotingURL"))
            Assert.StartsWith("tcp://127.0.0.1:", sUrl)
            Dim sUser As String = Nothing
            Dim oClient As New Threading.Thread(Sub() sUser = CType(Activator.GetObject(GetType(DalraRel.ACTRemote.Remote.ACTApp), sUrl), DalraRel.ACTRemote.Remote.ACTApp).CurrentUser)
            oClient.Start()
            Dim dEnd As Date = Now.AddSeconds(20)
            While oClient.IsAlive AndAlso Now < dEnd
                Application.DoEvents()
            End While
            Assert.Equal("Clara Hummel", sUser)
        End Using
    End Sub

End Class
