''' <summary>
''' The Settings window (Tools menu): the plug-in's items (menu items, browser tabs, ACTPlus,
''' ACTRemote) with add, edit, remove, move up/down and enable, XML export and import, reset of
''' ACTPlus/ACTRemote and the patch settings. The items' dialogs edit the values; this form writes
''' them into the items and hands them to the manager, which stores them.
''' </summary>
Public Class ConfigForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ACTApp and ActOpt must both be set before the form loads. Load fills the list through
    ''' ActOpt, and the item dialogs and the default command bar come from ACTApp.
    ''' </summary>
    Public Property ACTApp As Act.UI.ActApplication
    Public Property ActOpt As SybeVelManager

    Friend WithEvents lvItems As New ListView
    Friend WithEvents cmdAdd As New Button
    Friend WithEvents cmdEdit As New Button
    Friend WithEvents cmdRemove As New Button
    Friend WithEvents cmdUp As New Button
    Friend WithEvents cmdDown As New Button
    Friend WithEvents cmdXmlSave As New Button
    Friend WithEvents cmdXmlLoad As New Button
    Friend WithEvents cmdResetActPlus As New Button
    Friend WithEvents cmdResetActRemote As New Button
    Friend WithEvents cmdPatch As New Button
    Friend WithEvents cmdClose As New Button
    Friend WithEvents mnuAdd As New ContextMenuStrip
    ''' <summary>
    ''' This is True while refreshList fills the list. It keeps check changes made by the fill from
    ''' being taken as user clicks, which would activate, deactivate and store items.
    ''' </summary>
    Private m_bFilling As Boolean

    Public Sub New()
        Text = ResSybeVel.txtSybeVelPreferences
        Icon = ResSybeVel.IconSybeVel
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MinimizeBox = False
        ClientSize = New Size(780, 440)

        lvItems.SetBounds(12, 12, 590, 416)
        lvItems.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvItems.View = View.Details
        lvItems.CheckBoxes = True
        lvItems.FullRowSelect = True
        lvItems.MultiSelect = False
        lvItems.HideSelection = False
        ' Six columns, each 90 pixels wide.
        For Each sColumn As String In New String() {"Name", "CommandBar", "Menü", "Index", "Funktion", "Beschreibung"}
            lvItems.Columns.Add(sColumn, 90)
        Next
        ' Image indexes as the managers set them: 1 SchnellSuche, 2 ACTReplace, 3 AutoNum,
        ' 4 AutoData, 5 UmkreisSuche, 6 BrowserTab, 7 ACTPlus, 8 ACTRemote.
        Dim ilIcons As New ImageList With {.ImageSize = New Size(16, 16)}
        ' Index 0 is the plug-in's own icon. The order of these adds fixes the indexes listed
        ' above, so any new icon must be added at the end.
        For Each oIcon As Icon In New Icon() {ResSybeVel.IconSybeVel, SchnellSuche.ResSchnellSuche.IconSchnellSuche, ActReplace.ResActReplace.IconACTReplace,
                                              AutoNum.ResAutoNum.IconAutoNum, AutoData.ResAutoData.IconAutoData, UmkreisSuche.ResUmkreisSuche.IconUmkreisSuche}
            ilIcons.Images.Add(oIcon)
        Next
        ' The browser tab entry uses the Refresh image at index 6.
        ilIcons.Images.Add(BrowserTab.ResBrowserTab.Refresh)
        ilIcons.Images.Add(ActPlus.ResACTPlus.IconACTPlus)
        ilIcons.Images.Add(ActRemote.ResActRemote.IconActRemote)
        lvItems.SmallImageList = ilIcons

        ' The ten buttons are stacked 32 pixels apart (26 high plus a 6 pixel gap), so cmdPatch,
        ' the tenth, sits at 12 + 9 × 32 = 300. cmdClose is placed on its own at the bottom.
        Dim lTop As Integer = 12
        For Each oButton As Button In New Button() {cmdAdd, cmdEdit, cmdRemove, cmdUp, cmdDown, cmdXmlSave, cmdXmlLoad, cmdResetActPlus, cmdResetActRemote, cmdPatch}
            oButton.SetBounds(614, lTop, 154, 26)
            oButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            lTop += 32
        Next
        cmdAdd.Text = "Hinzufügen..."
        cmdEdit.Text = "Bearbeiten..."
        cmdRemove.Text = ResSybeVel.cmdRemoveText
        cmdUp.Text = "Nach oben"
        cmdDown.Text = "Nach unten"
        cmdXmlSave.Text = ResSybeVel.cmdXmlSaveText
        cmdXmlLoad.Text = ResSybeVel.ItemLoadTitle
        cmdResetActPlus.Text = "ACTPlus zurücksetzen"
        cmdResetActRemote.Text = "ACTRemote zurücksetzen"
        cmdPatch.Text = "Patches..."
        cmdClose.Text = ResSybeVel.txtOK
        ' cmdClose is both the accept and the cancel button, so Enter and Esc both close a modal
        ' form with OK.
        cmdClose.DialogResult = DialogResult.OK
        cmdClose.SetBounds(614, 402, 154, 26)
        cmdClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Controls.Add(lvItems)
        Controls.AddRange(New Control() {cmdAdd, cmdEdit, cmdRemove, cmdUp, cmdDown, cmdXmlSave, cmdXmlLoad, cmdResetActPlus, cmdResetActRemote, cmdPatch, cmdClose})
        AcceptButton = cmdClose
        CancelButton = cmdClose

        ' Each entry's lambda calls addItem with its own menu kind. cmdAdd_Click shows this menu.
        mnuAdd.Items.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.SchnellSuche), Nothing, Sub() addItem(MenuItemManager.enmMenuFunction.SchnellSuche))
        mnuAdd.Items.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTReplace), Nothing, Sub() addItem(MenuItemManager.enmMenuFunction.ACTReplace))
        mnuAdd.Items.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoNum), Nothing, Sub() addItem(MenuItemManager.enmMenuFunction.AutoNum))
        mnuAdd.Items.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoData), Nothing, Sub() addItem(MenuItemManager.enmMenuFunction.AutoData))
        mnuAdd.Items.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche), Nothing, Sub() addItem(MenuItemManager.enmMenuFunction.UmkreisSuche))
        For Each eRegion As ActGlobal.ActRegion In New ActGlobal.ActRegion() {ActGlobal.ActRegion.Contact, ActGlobal.ActRegion.Group, ActGlobal.ActRegion.Company, ActGlobal.ActRegion.Opportunity}
            ' The copy gives each entry's lambda its own region.
            Dim eTabRegion As ActGlobal.ActRegion = eRegion
            ' There is one browser tab entry per region, labelled as the module name followed by
            ' the region's view name in brackets.
            mnuAdd.Items.Add(String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(eRegion)), Nothing, Sub() addBrowserTab(eTabRegion))
        Next
    End Sub

    Private Sub ConfigForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The properties can only be set after New, so the list is filled here rather than in the
        ' constructor.
        refreshList()
    End Sub

    ''' <summary>
    ''' Fills the list from the manager; the check boxes show Enabled.
    ''' </summary>
    Friend Sub refreshList()
        ' The flag is set only for the duration of the fill; see m_bFilling.
        m_bFilling = True
        ActOpt.fillConfigListView(lvItems)
        m_bFilling = False
        ' The fill can replace the items, so the buttons are re-evaluated for whatever selection
        ' is left.
        refreshButtons()
    End Sub

    Private ReadOnly Property SelectedTag() As Object
        Get
            ' No selection gives Nothing, and refreshButtons then disables Edit, Remove, Up and
            ' Down.
            If lvItems.SelectedItems.Count = 0 Then Return Nothing
            Return lvItems.SelectedItems(0).Tag
        End Get
    End Property

    Private Sub refreshButtons()
        Dim oTag As Object = SelectedTag
        ' Edit is enabled only for kinds that have a dialog: browser tabs, ACTRemote, and menu
        ' items other than SchnellSuche and UmkreisSuche. createDialog returns Nothing for those
        ' two, and ACTPlus has no dialog here.
        cmdEdit.Enabled = TypeOf oTag Is BrowserTab.BrowserTabItem OrElse TypeOf oTag Is ActRemote.ActRemoteClass OrElse
                          (TypeOf oTag Is IMenuItemPlugin AndAlso CType(oTag, IMenuItemPlugin).MenuFunction <> MenuItemManager.enmMenuFunction.SchnellSuche AndAlso
                           CType(oTag, IMenuItemPlugin).MenuFunction <> MenuItemManager.enmMenuFunction.UmkreisSuche)
        ' Only menu items and browser tabs can be removed or moved. ACTPlus and ACTRemote can only
        ' be switched on or off and reset.
        cmdRemove.Enabled = TypeOf oTag Is IMenuItemPlugin OrElse TypeOf oTag Is BrowserTab.BrowserTabItem
        cmdUp.Enabled = cmdRemove.Enabled
        cmdDown.Enabled = cmdRemove.Enabled
    End Sub

    Private Sub lvItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvItems.SelectedIndexChanged
        refreshButtons()
    End Sub

    Private Sub lvItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvItems.DoubleClick
        ' Uses the same rule as the Edit button, so editItem never gets a kind without a dialog.
        If cmdEdit.Enabled Then editItem(SelectedTag)
    End Sub

    ''' <summary>
    ''' A check box switches the item on or off and stores that at once.
    ''' </summary>
    Private Sub lvItems_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvItems.ItemChecked
        If m_bFilling Then Return
        ' Check changes made by the fill itself are ignored; see m_bFilling.
        setEnabled(e.Item.Tag, e.Item.Checked)
    End Sub

    Friend Sub setEnabled(ByVal oTag As Object, ByVal bEnabled As Boolean)
        Try
            If TypeOf oTag Is IMenuItemPlugin Then
                Dim oItem As IMenuItemPlugin = CType(oTag, IMenuItemPlugin)
                ' Enabled is set before activate or deactivate runs, and the item is then stored
                ' in its own mode (global or standard).
                oItem.Enabled = bEnabled
                If bEnabled Then oItem.activate() Else oItem.deactivate()
                savePref(oItem, oItem.GlobalPref)
            ElseIf TypeOf oTag Is BrowserTab.BrowserTabItem Then
                Dim oTab As BrowserTab.BrowserTabItem = CType(oTag, BrowserTab.BrowserTabItem)
                oTab.Enabled = bEnabled
                If bEnabled Then oTab.activate() Else oTab.deactivate()
                savePref(oTab, oTab.GlobalPref)
                ' After storing, the browser tab reloads its settings.
                oTab.refreshSettings()
            ElseIf TypeOf oTag Is ActPlus.ActPlusClass Then
                Dim oActPlus As ActPlus.ActPlusClass = CType(oTag, ActPlus.ActPlusClass)
                oActPlus.Enabled = bEnabled
                If bEnabled Then oActPlus.activate() Else oActPlus.deactivate()
                ' ACTPlus is always stored in standard mode, never globally.
                savePref(oActPlus, False)
            ElseIf TypeOf oTag Is ActRemote.ActRemoteClass Then
                Dim oActRemote As ActRemote.ActRemoteClass = CType(oTag, ActRemote.ActRemoteClass)
                oActRemote.Enabled = bEnabled
                If bEnabled Then oActRemote.activate() Else oActRemote.deactivate()
                savePref(oActRemote, oActRemote.GlobalPref)
            End If
        Catch ex As Exception
            ' Errors are shown in a message box rather than thrown, so the list and button
            ' handlers that call this don't fail.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Shared Sub savePref(ByVal oItem As Object, ByVal bGlobal As Boolean)
        ' oItem is Object, so this call is late bound. Any item with a savePref(SaveMode,
        ' SyncType) method works, and a missing method fails only at run time, where the callers'
        ' handlers catch it.
        oItem.savePref(If(bGlobal, PrefManagerDB.SaveMode.SaveGlobal, PrefManagerDB.SaveMode.SaveStandard), PrefOptionAttribute.SyncType.ALL_DATA)
    End Sub

#Region "Add / Edit"

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        ' The menu opens just below the button's lower left corner.
        mnuAdd.Show(cmdAdd, New Point(0, cmdAdd.Height))
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click
        editItem(SelectedTag)
    End Sub

    ''' <summary>
    ''' The settings dialog of a menu item kind; Nothing for the kinds that have none.
    ''' </summary>
    Friend Function createDialog(ByVal eFunction As MenuItemManager.enmMenuFunction) As Form
        ' SchnellSuche, UmkreisSuche and any other kind fall through to Nothing.
        Select Case eFunction
            Case MenuItemManager.enmMenuFunction.ACTReplace
                Return New ConfigMenuItemActReplace With {.ACTApp = ACTApp}
            Case MenuItemManager.enmMenuFunction.AutoNum
                Return New ConfigMenuItemAutoNum With {.ACTApp = ACTApp}
            Case MenuItemManager.enmMenuFunction.AutoData
                ' The AutoData dialog takes the app and the manager in its constructor; the others
                ' get the app through an initializer.
                Return New ConfigMenuItemAutoData(ACTApp, ActOpt)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a menu item of the kind; its values come from the dialog when the kind has one,
    ''' otherwise the kind's defaults are used.
    ''' </summary>
    Private Sub addItem(ByVal eFunction As MenuItemManager.enmMenuFunction)
        Try
            Dim oDialog As Form = createDialog(eFunction)
            If oDialog IsNot Nothing Then
                ' Cancelling the dialog creates nothing.
                If oDialog.ShowDialog(Me) <> DialogResult.OK Then Return
            End If
            ' With no dialog, addMenuItem keeps the defaults it sets for the kind.
            addMenuItem(eFunction, oDialog)
            refreshList()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the item from the dialog (or the defaults) and hands it to the manager.
    ''' </summary>
    Friend Function addMenuItem(ByVal eFunction As MenuItemManager.enmMenuFunction, ByVal oDialog As Form) As IMenuItemPlugin
        Dim oItem As IMenuItemPlugin = Nothing
        ' Only these five kinds are built. For any other kind oItem stays Nothing.
        Select Case eFunction
            Case MenuItemManager.enmMenuFunction.SchnellSuche
                Dim oSchnellSuche As New MenuItemSchnellSuche(ACTApp, ActOpt)
                setDefaults(oSchnellSuche, MSGlobal.enmModule.SchnellSuche, ResSybeVel.tipSchnellSuche, ResSybeVel.descriptionSchnellSuche, MenuItems.ResMenuItems.MenuLookup)
                oSchnellSuche.ActRegion = ActGlobal.ActRegion.Contact
                oItem = oSchnellSuche
            Case MenuItemManager.enmMenuFunction.UmkreisSuche
                Dim oUmkreisSuche As New MenuItemUmkreisSuche(ACTApp, ActOpt)
                setDefaults(oUmkreisSuche, MSGlobal.enmModule.UmkreisSuche, ResSybeVel.tipUmkreisSuche, ResSybeVel.descriptionUmkreisSuche, MenuItems.ResMenuItems.MenuLookup)
                oItem = oUmkreisSuche
            Case MenuItemManager.enmMenuFunction.ACTReplace
                oItem = New MenuItemActReplace(ACTApp, ActOpt)
            Case MenuItemManager.enmMenuFunction.AutoNum
                oItem = New MenuItemAutoNum(ACTApp, ActOpt)
            Case MenuItemManager.enmMenuFunction.AutoData
                oItem = New MenuItemAutoData(ACTApp, ActOpt)
        End Select
        ' New items start with ID -1, the same value addBrowserTab gives new tabs.
        oItem.ID = -1
        ' The dialog's values overwrite whatever the constructor or setDefaults set.
        If oDialog IsNot Nothing Then applyDialog(oDialog, oItem)
        ' The host menu entry is refreshed from the item's final values before the manager takes
        ' the item.
        oItem.refreshActMenuItem()
        ' Each kind is cast to its concrete type and handed to its own add method on the manager.
        Select Case eFunction
            Case MenuItemManager.enmMenuFunction.SchnellSuche : ActOpt.addSchnellSuche(CType(oItem, MenuItemSchnellSuche))
            Case MenuItemManager.enmMenuFunction.UmkreisSuche : ActOpt.addUmkreisSuche(CType(oItem, MenuItemUmkreisSuche))
            Case MenuItemManager.enmMenuFunction.ACTReplace : ActOpt.addActReplace(CType(oItem, MenuItemActReplace))
            Case MenuItemManager.enmMenuFunction.AutoNum : ActOpt.addAutoNum(CType(oItem, MenuItemAutoNum))
            Case MenuItemManager.enmMenuFunction.AutoData : ActOpt.addAutoData(CType(oItem, MenuItemAutoData))
        End Select
        Return oItem
    End Function

    Private Sub setDefaults(ByVal oItem As IMenuItemPlugin, ByVal eModule As MSGlobal.enmModule, ByVal sTooltip As String, ByVal sDescription As String, ByVal sMenu As String)
        oItem.Name = MSGlobal.GetModuleDisplayName(eModule)
        oItem.Tooltip = sTooltip
        oItem.Description = sDescription
        ' By default the item goes on the connected menu bar at index -1 and is enabled.
        oItem.CommandBar = ACTApp.Explorer.CONNECTED_MENUBAR
        oItem.Menu = sMenu
        oItem.Index = -1
        oItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes the dialog's values into the item. The item dialogs share the names of the common
    ''' controls (name, tooltip, description, command bar, menu, index, separator, shortcut,
    ''' global storage, needed role); AutoNum and AutoData add their own.
    ''' </summary>
    Friend Sub applyDialog(ByVal oDialog As Form, ByVal oItem As IMenuItemPlugin)
        oItem.Name = findControl(Of TextBox)(oDialog, "txtName").Text
        oItem.Tooltip = findControl(Of TextBox)(oDialog, "txtTooltip").Text
        oItem.Description = findControl(Of TextBox)(oDialog, "txtDescription").Text
        Dim oBar As ComboItem = TryCast(findControl(Of ComboBox)(oDialog, "cbCommandBar").SelectedItem, ComboItem)
        ' With no command bar selected, the item falls back to the connected menu bar.
        oItem.CommandBar = If(oBar Is Nothing, ACTApp.Explorer.CONNECTED_MENUBAR, oBar.Value)
        Dim oMenu As ComboItem = TryCast(findControl(Of ComboBox)(oDialog, "cbMenu").SelectedItem, ComboItem)
        ' With no menu selected, the item keeps the menu it already has.
        If oMenu IsNot Nothing Then oItem.Menu = oMenu.Value
        ' NumericUpDown.Value is a Decimal, so CInt converts it to the Integer index.
        oItem.Index = CInt(findControl(Of NumericUpDown)(oDialog, "numIndex").Value)
        oItem.Separator = findControl(Of CheckBox)(oDialog, "chkSeparator").Checked
        ' Late bound: the dialog must expose a public oShortcutKey member, otherwise this fails at
        ' run time.
        oItem.Shortcut = CObj(oDialog).oShortcutKey
        oItem.GlobalPref = findControl(Of CheckBox)(oDialog, "chkGlobalPref").Checked
        ' The role is the combo's index, so the combo's order must match the role values. With no
        ' selection (-1), NeededRole stays unchanged.
        Dim lRole As Integer = findControl(Of ComboBox)(oDialog, "cbNeededRole").SelectedIndex
        If lRole >= 0 Then oItem.NeededRole = lRole
        If TypeOf oItem Is MenuItemAutoNum Then
            Dim oAutoNum As MenuItemAutoNum = CType(oItem, MenuItemAutoNum)
            Dim oDlg As ConfigMenuItemAutoNum = CType(oDialog, ConfigMenuItemAutoNum)
            ' The region is picked by comparing the combo text with the localized names. Any other
            ' text, including an empty one, gives Contact; for example, text equal to
            ' ResSybeVel.Companies gives Company.
            Select Case oDlg.cbRegion.Text
                Case ResSybeVel.Groups : oAutoNum.ActRegion = ActGlobal.ActRegion.Group
                Case ResSybeVel.Companies : oAutoNum.ActRegion = ActGlobal.ActRegion.Company
                Case ResSybeVel.Opportunities : oAutoNum.ActRegion = ActGlobal.ActRegion.Opportunity
                Case Else : oAutoNum.ActRegion = ActGlobal.ActRegion.Contact
            End Select
            Dim oField As ComboItem = TryCast(oDlg.cbNumField.SelectedItem, ComboItem)
            ' With no number field selected, the field stays as it was.
            If oField IsNot Nothing Then oAutoNum.NumField = oField.Value
            oAutoNum.Prefix = oDlg.txtPrefix.Text
            oAutoNum.Suffix = oDlg.txtSuffix.Text
            oAutoNum.NumLength = CInt(oDlg.nNumLength.Value)
            oAutoNum.ShowLengthWarning = oDlg.chkShowLengthWarning.Checked
        ElseIf TypeOf oItem Is MenuItemAutoData Then
            Dim oDlg As ConfigMenuItemAutoData = CType(oDialog, ConfigMenuItemAutoData)
            ' The source code comes from the editor's custom code, and the icon name from the
            ' label's text.
            CType(oItem, MenuItemAutoData).SourceCode = oDlg.Editor.GetCustomCode()
            CType(oItem, MenuItemAutoData).IconName = oDlg.lbIcon.Text
        End If
    End Sub

    ''' <summary>
    ''' A control of the dialog by its name (the item dialogs name their common controls alike).
    ''' </summary>
    Private Shared Function findControl(Of T As Control)(ByVal oDialog As Form, ByVal sName As String) As T
        ' Find also searches nested controls and takes the first match. No match throws
        ' IndexOutOfRangeException, and a match of another type throws InvalidCastException; the
        ' callers' Try blocks show both.
        Return CType(oDialog.Controls.Find(sName, True)(0), T)
    End Function

    Private Sub addBrowserTab(ByVal eRegion As ActGlobal.ActRegion)
        Try
            ' The region comes from the menu entry and is handed to the dialog.
            Dim oDialog As New ConfigBrowserTab With {.ACTApp = ACTApp, .ActRegion = eRegion}
            If oDialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim oTab As New BrowserTab.BrowserTabItem(ACTApp, ActOpt)
            oTab.ActRegion = eRegion
            oTab.ID = -1
            ' A new tab is enabled from the start.
            oTab.Enabled = True
            applyBrowserTabDialog(oDialog, oTab)
            ActOpt.addBrowserTab(oTab)
            refreshList()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Friend Sub applyBrowserTabDialog(ByVal oDialog As ConfigBrowserTab, ByVal oTab As BrowserTab.BrowserTabItem)
        oTab.Name = oDialog.txtName.Text
        oTab.Description = oDialog.txtDescription.Text
        oTab.URL = oDialog.txtURL.Text
        oTab.Refresh = oDialog.chkRefresh.Checked
        ' RefreshType is 1 when only the page is to be refreshed, otherwise 0.
        oTab.RefreshType = If(oDialog.optRefreshOnlyPage.Checked, 1, 0)
        oTab.UTF8Encoding = oDialog.chkUTF8.Checked
        oTab.DisplayScriptErrors = oDialog.chkDisplayScriptErrors.Checked
        oTab.GlobalPref = oDialog.chkGlobalPref.Checked
        ' Uses the same role rule as applyDialog: index order equals role value, and -1 leaves the
        ' role unchanged.
        If oDialog.cbNeededRole.SelectedIndex >= 0 Then oTab.NeededRole = oDialog.cbNeededRole.SelectedIndex
    End Sub

    ''' <summary>
    ''' Opens the item's dialog with its values; on OK writes them back and stores the item.
    ''' </summary>
    Private Sub editItem(ByVal oTag As Object)
        Try
            If TypeOf oTag Is IMenuItemPlugin Then
                Dim oItem As IMenuItemPlugin = CType(oTag, IMenuItemPlugin)
                ' Late bound: the dialog must have an EditItem property. createDialog returns
                ' Nothing for SchnellSuche and UmkreisSuche, which is why refreshButtons keeps
                ' Edit disabled for them.
                Dim oDialog As Form = createDialog(oItem.MenuFunction)
                CObj(oDialog).EditItem = oItem
                If oDialog.ShowDialog(Me) <> DialogResult.OK Then Return
                applyDialog(oDialog, oItem)
                ' The host menu entry is updated before the item is stored.
                oItem.refreshActMenuItem()
                savePref(oItem, oItem.GlobalPref)
            ElseIf TypeOf oTag Is BrowserTab.BrowserTabItem Then
                Dim oTab As BrowserTab.BrowserTabItem = CType(oTag, BrowserTab.BrowserTabItem)
                ' The tab's ActRegion is converted back to ActGlobal.ActRegion for the dialog.
                Dim oDialog As New ConfigBrowserTab With {.ACTApp = ACTApp, .ActRegion = CType(oTab.ActRegion, ActGlobal.ActRegion), .EditItem = oTab}
                If oDialog.ShowDialog(Me) <> DialogResult.OK Then Return
                applyBrowserTabDialog(oDialog, oTab)
                savePref(oTab, oTab.GlobalPref)
                oTab.refreshSettings()
            ElseIf TypeOf oTag Is ActRemote.ActRemoteClass Then
                Dim oActRemote As ActRemote.ActRemoteClass = CType(oTag, ActRemote.ActRemoteClass)
                Dim oDialog As New ConfigActRemote With {.ACTApp = ACTApp, .EditItem = oActRemote}
                If oDialog.ShowDialog(Me) <> DialogResult.OK Then Return
                oActRemote.GlobalPref = oDialog.chkGlobalPref.Checked
                oActRemote.HasCustomPort = oDialog.optACTRemoteConnectionCustom.Checked
                ' Val reads leading digits only: "8080x" gives 8080, and an empty box gives 0.
                ' With the default connection chosen, the stored custom port stays as it was.
                If oActRemote.HasCustomPort Then oActRemote.CustomPortNumber = CInt(Val(oDialog.txtACTRemotePort.Text))
                savePref(oActRemote, oActRemote.GlobalPref)
                ' Only an enabled ACTRemote is restarted so it takes the new settings; a disabled
                ' one is only stored.
                If oActRemote.Enabled Then oActRemote.reactivate()
            End If
            ' Cancelling returns earlier and skips this refresh.
            refreshList()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "Remove / Move"

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
        Dim oTag As Object = SelectedTag
        If oTag Is Nothing Then Return
        ' The confirmation names the item by its first column's text.
        If MsgBox(String.Format(ResSybeVel.removeItem, lvItems.SelectedItems(0).Text), MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return
        removeItem(oTag)
    End Sub

    Friend Sub removeItem(ByVal oTag As Object)
        If TypeOf oTag Is IMenuItemPlugin Then
            ' Other tags change nothing, but the list is still refreshed.
            ActOpt.removeMenuItem(CType(oTag, IMenuItemPlugin))
        ElseIf TypeOf oTag Is BrowserTab.BrowserTabItem Then
            ActOpt.removeBrowserTab(CType(oTag, BrowserTab.BrowserTabItem))
        End If
        refreshList()
    End Sub

    Private Sub cmdUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdUp.Click
        moveItem(SelectedTag, True)
    End Sub

    Private Sub cmdDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDown.Click
        moveItem(SelectedTag, False)
    End Sub

    ''' <summary>
    ''' The item asks its manager to move it; the selection stays on it.
    ''' </summary>
    Private Sub moveItem(ByVal oTag As Object, ByVal bUp As Boolean)
        If oTag Is Nothing Then Return
        ' Late bound moveUp and moveDown on the tag. Only menu items and browser tabs get here,
        ' because Up and Down are disabled for everything else.
        If bUp Then oTag.moveUp() Else oTag.moveDown()
        refreshList()
        ' The refill rebuilt the list items. The selection is found again by reference, so it is
        ' restored only if the refill tags an item with the same object.
        For Each oListItem As ListViewItem In lvItems.Items
            If oListItem.Tag Is oTag Then oListItem.Selected = True
        Next
    End Sub

#End Region

#Region "XML export / import"

    Private Sub cmdXmlSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdXmlSave.Click
        Using oDialog As New SaveFileDialog With {.Title = ResSybeVel.ItemSaveDialogTitle, .Filter = ResSybeVel.txtXMLFileFilter}
            If oDialog.ShowDialog(Me) = DialogResult.OK Then saveXml(oDialog.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Writes every listed item (menu items, browser tabs, ACTRemote) into one XML file.
    ''' </summary>
    Friend Sub saveXml(ByVal sPath As String)
        Dim oPrefXML As New PrefManagerXML()
        Dim oRoot As XmlItem = Nothing
        For Each oListItem As ListViewItem In lvItems.Items
            ' Tags with no XML type name, such as ACTPlus, are left out of the export.
            Dim sType As String = getXmlTypeName(oListItem.Tag)
            ' The root built so far is passed in and the updated root comes back; the first call
            ' passes Nothing.
            If sType IsNot Nothing Then oRoot = oPrefXML.buildXmlItem(sType, oListItem.Tag, oRoot)
        Next
        ' When no item could be exported, no file is written.
        If oRoot IsNot Nothing Then oPrefXML.writeXML(sPath, oRoot)
    End Sub

    Private Shared Function getXmlTypeName(ByVal oTag As Object) As String
        If TypeOf oTag Is MenuItemSchnellSuche Then Return PrefManagerXML.ITEM_SchnellSuche
        If TypeOf oTag Is MenuItemActReplace Then Return PrefManagerXML.ITEM_ActReplace
        If TypeOf oTag Is MenuItemAutoNum Then Return PrefManagerXML.ITEM_AutoNum
        If TypeOf oTag Is MenuItemAutoData Then Return PrefManagerXML.ITEM_AutoData
        If TypeOf oTag Is MenuItemUmkreisSuche Then Return PrefManagerXML.ITEM_UmkreisSuche
        If TypeOf oTag Is ActRemote.ActRemoteClass Then Return PrefManagerXML.ITEM_ActRemote
        If TypeOf oTag Is BrowserTab.BrowserTabItem Then
            ' A browser tab in any other region gets no type name and is skipped.
            Select Case CType(oTag, BrowserTab.BrowserTabItem).ActRegion
                Case ActGlobal.ActRegion.Contact : Return PrefManagerXML.ITEM_BrowserTabContact
                Case ActGlobal.ActRegion.Group : Return PrefManagerXML.ITEM_BrowserTabGroup
                Case ActGlobal.ActRegion.Company : Return PrefManagerXML.ITEM_BrowserTabCompany
                Case ActGlobal.ActRegion.Opportunity : Return PrefManagerXML.ITEM_BrowserTabOpportunity
            End Select
        End If
        Return Nothing
    End Function

    Private Sub cmdXmlLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdXmlLoad.Click
        Using oDialog As New OpenFileDialog With {.Title = ResSybeVel.ItemLoadDialogTitle, .Filter = ResSybeVel.txtXMLFileFilter}
            If oDialog.ShowDialog(Me) = DialogResult.OK Then loadXml(oDialog.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Lists the items of an XML file in ConfigItemLoadSelection and loads the ones ticked there.
    ''' </summary>
    Friend Sub loadXml(ByVal sPath As String)
        Dim oPrefXML As New PrefManagerXML()
        Dim oRoot As XmlItem = oPrefXML.loadXML(sPath)
        If oRoot.Children.Count = 0 Then Return ' (the file could not be read: loadXML has shown the error)
        ' Using disposes the selection dialog, which ShowDialog does not do on close.
        Using oSelection As New ConfigItemLoadSelection()
            oSelection.Text = ResSybeVel.ItemLoadTitle
            oSelection.gbItemLoad.Text = ResSybeVel.ItemLoadGroupTitle
            oPrefXML.fillListViewXml(oSelection.lvXmlItems, oRoot)
            ' Cancelling leaves inside the Using block, so nothing is loaded and the list is not
            ' refreshed.
            If oSelection.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Only checked entries are loaded. Their Tag holds the XmlItem that fillListViewXml
            ' attached.
            For Each oListItem As ListViewItem In oSelection.lvXmlItems.CheckedItems
                oPrefXML.loadSybeVelItem(CType(oListItem.Tag, XmlItem), ACTApp, ActOpt)
            Next
        End Using
        refreshList()
    End Sub

#End Region

#Region "Reset / Patches"

    Private Sub cmdResetActPlus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResetActPlus.Click
        ' Each reset is followed by a refresh so the list shows the new state.
        ActOpt.resetActPlus()
        refreshList()
    End Sub

    Private Sub cmdResetActRemote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdResetActRemote.Click
        ActOpt.resetActRemote()
        refreshList()
    End Sub

    Private Sub cmdPatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPatch.Click
        ' When there is no patcher, the button does nothing.
        If ActOpt.ACTPatcher IsNot Nothing Then ActOpt.ACTPatcher.ShowConfiguration()
    End Sub

#End Region

End Class
