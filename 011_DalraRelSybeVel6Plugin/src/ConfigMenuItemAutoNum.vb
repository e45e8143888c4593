' A Windows Forms dialog for setting up one auto-numbering menu item: its menu text, where it sits
' in the host's command bars, its keyboard shortcut, access rules, and which field in which record
' region gets a prefix, number and suffix. Callers set ACTApp, and optionally EditItem, before the
' form loads, because Load reads both. Load fills the combo boxes and then copies the values from
' EditItem. For users who are not administrators, it also locks some or all of the controls.
' Changing the region swaps the chosen number field through saveFieldSelection and
' loadFieldSelection, which share sCurrentRegion. Closing with OK takes the chosen shortcut away
' from any other loaded entry that uses it.
Imports Act.UI
Imports Act.UI.Core
Imports System.Windows.Forms.Keys
Imports Act.UI.Widgets
Imports Microsoft.Win32

Public Class ConfigMenuItemAutoNum

    ''' <summary>
    ''' Host application used by every handler. It must be assigned before Load runs, or Load's
    ''' first use of Explorer throws and the error box is shown instead.
    ''' </summary>
    Private oActApp As ActApplication


    Public Property ACTApp() As ActApplication
        Get
            Return oActApp
        End Get
        Set(ByVal value As ActApplication)
            oActApp = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing means a new item is being created. Otherwise Load copies this item's values into the
    ''' controls, and the shortcut and next-number logic compare against it.
    ''' </summary>
    Private _EditItem As MenuItemAutoNum
    Public Property EditItem() As MenuItemAutoNum
        Get
            Return _EditItem
        End Get
        Set(ByVal value As MenuItemAutoNum)
            _EditItem = value
        End Set
    End Property

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        MSGlobal.InsertDisplayName(MSGlobal.enmModule.AutoNum, Me)
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Remembers the chosen number field per region, so switching regions back and forth keeps each
    ''' region's choice. Only the edited item's own region starts with a value; the others start
    ''' empty.
    ''' </summary>
    Private sNumFieldContact As String = String.Empty
    Private sNumFieldGroup As String = String.Empty
    Private sNumFieldCompany As String = String.Empty
    Private sNumFieldOpportunity As String = String.Empty

    ''' <summary>
    ''' The region whose fields cbNumField currently lists. loadFieldSelection sets it and
    ''' saveFieldSelection reads it, so the selection is stored under the region being left rather
    ''' than the newly chosen one.
    ''' </summary>
    Private sCurrentRegion As String

    Private _ShortcutManager As ShortcutManager
    Private _MenuDictionary As Dictionary(Of String, String)

    ''' <summary>
    ''' Shortcut currently captured in the dialog, with Keys.None meaning no shortcut. It is public,
    ''' so code outside the form can read it after the dialog closes.
    ''' </summary>
    Public oShortcutKey As Keys

    Private Sub ConfigMenuItemAutoNum_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            txtName.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoNum)
            txtTooltip.Text = ResSybeVel.tipAutoNum
            txtDescription.Text = ResSybeVel.descriptionAutoNum

            ' Created here and used later by the KeyDown and FormClosing handlers, so those depend
            ' on Load having run.
            _ShortcutManager = New ShortcutManager(oActApp)
            _MenuDictionary = ActGlobal.getMenuDictionary()

            cbRegion.Items.Clear()
            cbRegion.Items.Add(ResSybeVel.Contacts)
            cbRegion.Items.Add(ResSybeVel.Groups)
            cbRegion.Items.Add(ResSybeVel.Companies)
            cbRegion.Items.Add(ResSybeVel.Opportunities)

            ' Selecting index 0 raises cbRegion_SelectedIndexChanged. sCurrentRegion is not yet
            ' set at that point, so nothing is saved, and cbNumField is filled for contacts.
            cbRegion.SelectedIndex = 0

            cbCommandBar.Items.Clear()

            Dim oCB As Act.UI.Core.CommandBar
            ' Each command bar's name serves as both the display text and the value. Selecting the
            ' first one raises cbCommandBar_SelectedIndexChanged, which fills cbMenu.
            For i As Integer = 0 To oActApp.Explorer.CommandBarCollection.Count - 1
                oCB = oActApp.Explorer.CommandBarCollection.Item(i)
                cbCommandBar.Items.Add(New ComboItem(oCB.Name, oCB.Name))
            Next

            If cbCommandBar.Items.Count > 0 Then
                cbCommandBar.SelectedIndex = 0
            End If


            chkGlobalPref.Checked = True

            Dim oRoleManagement As New RoleManager(oActApp.ActFramework)
            cbNeededRole.Items.AddRange(oRoleManagement.getRoleNameList())
            ' Preselects the second role name for new items. In edit mode, the stored NeededRole
            ' index replaces it further down.
            cbNeededRole.SelectedIndex = 1

            cmdNextNumberReset.Enabled = False

            If Not _EditItem Is Nothing Then

                txtName.Text = _EditItem.Name
                txtTooltip.Text = _EditItem.Tooltip
                txtDescription.Text = _EditItem.Description

                numIndex.Value = _EditItem.Index
                chkSeparator.Checked = _EditItem.Separator

                ' SelectedIndex is reset to -1 so it can mark "not found". If the stored bar is
                ' not loaded, an entry built from its name plus the not-loaded text is added, and
                ' Add's returned index selects it. For example, a stored bar "X" that is missing
                ' appears as "X" followed by that text, with value "X".
                If Not _EditItem.CommandBar Is Nothing Then
                    cbCommandBar.SelectedIndex = -1
                    For i As Integer = 0 To cbCommandBar.Items.Count - 1
                        If cbCommandBar.Items.Item(i).ToString = _EditItem.CommandBar Then
                            cbCommandBar.SelectedIndex = i
                            Exit For
                        End If
                    Next
                    If cbCommandBar.SelectedIndex = -1 Then cbCommandBar.SelectedIndex = _
                    cbCommandBar.Items.Add(New ComboItem(_EditItem.CommandBar & ResSybeVel.txtNotLoaded, _EditItem.CommandBar))
                End If

                ' cbMenu was already filled when the command bar was selected above. The match is
                ' on the stored command value, not the displayed text; if nothing matches, the
                ' first entry chosen by that handler stays selected.
                If Not _EditItem.Menu Is Nothing Then
                    For i As Integer = 0 To cbMenu.Items.Count - 1
                        If DirectCast(cbMenu.Items.Item(i), ComboItem).Value = _EditItem.Menu Then
                            cbMenu.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If

                ' Keeping the original shortcut in oShortcutKey lets KeyDown and FormClosing treat
                ' an unchanged shortcut as the item's own.
                oShortcutKey = _EditItem.Shortcut
                txtShortcut.Text = ShortcutManager.getKeyName(_EditItem.Shortcut)

                ' The item's field is stored in its region's variable before the region text is
                ' set, so the explicit loadFieldSelection call that follows preselects it in
                ' cbNumField.
                Select Case _EditItem.ActRegion
                    Case ActGlobal.ActRegion.Contact
                        sNumFieldContact = _EditItem.NumField
                        cbRegion.Text = ResSybeVel.Contacts

                    Case ActGlobal.ActRegion.Group
                        sNumFieldGroup = _EditItem.NumField
                        cbRegion.Text = ResSybeVel.Groups

                    Case ActGlobal.ActRegion.Company
                        sNumFieldCompany = _EditItem.NumField
                        cbRegion.Text = ResSybeVel.Companies

                    Case ActGlobal.ActRegion.Opportunity
                        sNumFieldOpportunity = _EditItem.NumField
                        cbRegion.Text = ResSybeVel.Opportunities

                End Select

                loadFieldSelection()

                txtPrefix.Text = _EditItem.Prefix
                txtSuffix.Text = _EditItem.Suffix
                nNumLength.Value = _EditItem.NumLength
                chkShowLengthWarning.Checked = _EditItem.ShowLengthWarning

                ' A negative NextNumber means no number has been saved. The reset button is only
                ' enabled when a saved number exists, and the reset sets the value back to -1.
                If EditItem.NextNumber >= 0 Then
                    txtNextNumber.Text = _EditItem.NextNumber.ToString
                    cmdNextNumberReset.Enabled = True
                Else
                    txtNextNumber.Text = String.Empty
                    cmdNextNumberReset.Enabled = False
                End If

                chkGlobalPref.Checked = _EditItem.GlobalPref
                ' NeededRole is used directly as an index into the role list, so it relies on
                ' getRoleNameList returning roles in the same order as when the value was saved.
                cbNeededRole.SelectedIndex = _EditItem.NeededRole

                '' befindet sich der Benutzer im Optionsdialog und wird das MenuItem lediglich
                '' angezeigt wird, so werden die Steuerelemente deaktiviert.
                If Not oActApp.ActFramework.CurrentUser.Role = oActApp.ActFramework.Roles.Role_Administrator Then
                    If _EditItem.GlobalPref OrElse (Not oRoleManagement.checkRole(_EditItem.NeededRole)) Then
                        txtName.Enabled = False
                        txtTooltip.Enabled = False
                        txtDescription.Enabled = False
                        numIndex.Enabled = False
                        chkSeparator.Enabled = False

                        cbCommandBar.Enabled = False
                        cbMenu.Enabled = False
                        txtShortcut.Enabled = False
                        txtShortcut.BackColor = SystemColors.Control
                        cmdClearShortcut.Enabled = False

                        chkGlobalPref.Enabled = False
                        cbNeededRole.Enabled = False

                        cmdOk.Enabled = False

                        cbRegion.Enabled = False
                        cbNumField.Enabled = False
                        txtPrefix.Enabled = False
                        txtSuffix.Enabled = False
                        nNumLength.Enabled = False
                        chkShowLengthWarning.Enabled = False
                    Else
                        chkGlobalPref.Enabled = False
                        cbNeededRole.Enabled = False
                        cbRegion.Enabled = False
                        cbNumField.Enabled = False
                        txtPrefix.Enabled = False
                        txtSuffix.Enabled = False
                        nNumLength.Enabled = False
                        chkShowLengthWarning.Enabled = False
                    End If
                End If

            Else
                ' A non-administrator creating a new item gets a disabled tab control and OK
                ' button, so only administrators can create one.
                If Not oActApp.ActFramework.CurrentUser.Role = oActApp.ActFramework.Roles.Role_Administrator Then
                    TabControl1.Enabled = False
                    cmdOk.Enabled = False
                End If
            End If

            ' The preview uses the fixed sample number 14, which every prefix, suffix and length
            ' handler also passes.
            refreshPreview(14)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub ConfigMenuItemAutoNum_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only an OK close changes other entries' shortcuts; Cancel leaves them untouched.
            If DialogResult = Windows.Forms.DialogResult.OK Then

                If Not _EditItem Is Nothing Then

                    ' When editing, an unchanged shortcut is left alone. A changed one is cleared
                    ' from whichever loaded entry currently holds it, so the two do not share a
                    ' key.
                    If _EditItem.Shortcut <> oShortcutKey Then
                        ''' ist kein Menü geladen das diesen Shortcutkey verwendet
                        If _ShortcutManager.ShortcutList.ContainsKey(oShortcutKey) Then
                            _ShortcutManager.ShortcutList.Item(oShortcutKey).ShortcutKeys = New Keys() {}
                        End If
                    End If

                Else
                    ''' ist kein Menü geladen das diesen Shortcutkey verwendet
                    If _ShortcutManager.ShortcutList.ContainsKey(oShortcutKey) Then
                        _ShortcutManager.ShortcutList.Item(oShortcutKey).ShortcutKeys = New Keys() {}
                    End If

                End If

            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the ComboItem value selected in cbNumField under the region in sCurrentRegion. If
    ''' nothing is selected, the earlier value for that region is kept. This must run before
    ''' loadFieldSelection refills the combo and moves sCurrentRegion on.
    ''' </summary>
    Private Sub saveFieldSelection()
        Try

            Select Case sCurrentRegion
                Case ResSybeVel.Contacts
                    Dim oItem As ComboItem = TryCast(cbNumField.SelectedItem, ComboItem)
                    If Not oItem Is Nothing Then sNumFieldContact = oItem.Value

                Case ResSybeVel.Groups
                    Dim oItem As ComboItem = TryCast(cbNumField.SelectedItem, ComboItem)
                    If Not oItem Is Nothing Then sNumFieldGroup = oItem.Value

                Case ResSybeVel.Companies
                    Dim oItem As ComboItem = TryCast(cbNumField.SelectedItem, ComboItem)
                    If Not oItem Is Nothing Then sNumFieldCompany = oItem.Value

                Case ResSybeVel.Opportunities
                    Dim oItem As ComboItem = TryCast(cbNumField.SelectedItem, ComboItem)
                    If Not oItem Is Nothing Then sNumFieldOpportunity = oItem.Value

            End Select


        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub loadFieldSelection()
        Try

            ' Matching is against the same resource strings that Load put into cbRegion. The
            ' remembered field for the region is passed along so it can be preselected in the
            ' refilled combo.
            Select Case cbRegion.Text

                Case ResSybeVel.Contacts
                    ActGlobal.fillFieldComboBox(oActApp, ActGlobal.ActRegion.Contact, cbNumField, sNumFieldContact)
                Case ResSybeVel.Groups
                    ActGlobal.fillFieldComboBox(oActApp, ActGlobal.ActRegion.Group, cbNumField, sNumFieldGroup)
                Case ResSybeVel.Companies
                    ActGlobal.fillFieldComboBox(oActApp, ActGlobal.ActRegion.Company, cbNumField, sNumFieldCompany)
                Case ResSybeVel.Opportunities
                    ActGlobal.fillFieldComboBox(oActApp, ActGlobal.ActRegion.Opportunity, cbNumField, sNumFieldOpportunity)

            End Select

            sCurrentRegion = cbRegion.Text

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cbCommandBar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCommandBar.SelectedIndexChanged
        Try
            ' Selecting or adding an item can raise this event with no selection, so that case is
            ' skipped before cbMenu is cleared.
            If cbCommandBar.SelectedItem Is Nothing Then Exit Sub
            cbMenu.Items.Clear()

            Dim oItem As ComboItem = TryCast(cbCommandBar.SelectedItem, ComboItem)
            If oItem Is Nothing Then Exit Sub

            ' Every bar except the connected menu bar gets a leading "<Root>" entry with an empty
            ' value.
            If oItem.Value <> oActApp.Explorer.CONNECTED_MENUBAR Then
                cbMenu.Items.Add(New ComboItem("<Root>", String.Empty))
                cbMenu.SelectedIndex = 0
            End If

            ' The lookup is by name. A bar that is not loaded yields Nothing, which leaves cbMenu
            ' holding only "<Root>".
            Dim oCommandBar As Act.UI.Core.CommandBar = oActApp.Explorer.CommandBarCollection.Item(oItem.Value)
            If oCommandBar Is Nothing Then Exit Sub

            For i As Integer = 0 To oCommandBar.ControlCollection.Count - 1
                Dim oMenu As Act.UI.Core.CommandBarControl = oCommandBar.ControlCollection.Item(i)
                ' Only controls that have sub-items are offered as target menus.
                If Not oMenu.SubItems Is Nothing AndAlso oMenu.SubItems.Length > 0 Then
                    ' The menu dictionary supplies display names for known commands, and a known
                    ' command with an empty name is left out. Unknown commands fall back to the
                    ' control's own text.
                    If _MenuDictionary.ContainsKey(oMenu.Command) Then
                        If Not String.IsNullOrEmpty(_MenuDictionary.Item(oMenu.Command)) Then
                            cbMenu.Items.Add(New ComboItem(_MenuDictionary.Item(oMenu.Command), oMenu.Command))
                        End If
                    Else
                        cbMenu.Items.Add(New ComboItem(oMenu.Text, oMenu.Command))
                    End If
                End If
            Next


            If cbMenu.Items.Count > 0 Then
                cbMenu.SelectedIndex = 0
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub txtShortcut_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtShortcut.KeyDown
        Try
            Dim oList As New List(Of Keys)
            ' Keys that ShortcutManager.ignoreKey rejects change nothing, unless the box is empty,
            ' in which case the shortcut is cleared.
            If ShortcutManager.ignoreKey(e, txtShortcut) Then
                If txtShortcut.Text = String.Empty Then oShortcutKey = Keys.None
                Exit Sub
            Else
                ' The text and key list are rebuilt from scratch in a fixed order: Alt, Ctrl,
                ' Shift, then the key itself. For example, pressing Ctrl+Shift+N gives the text
                ' "Ctrl+Shift+N" and the list {Control, Shift, N}.
                txtShortcut.Text = String.Empty

                oList.Clear()

                '''Wenn die Alt Taste gedrückt ist dann...
                If e.Alt = True Then
                    txtShortcut.Text = txtShortcut.Text & "Alt+"
                    oList.Add(Keys.Alt)
                End If
                ''' wenn Str gedrückt ist dann...
                If e.Control = True Then
                    txtShortcut.Text = txtShortcut.Text & "Ctrl+"
                    oList.Add(Keys.Control)
                End If
                ''' wenn Shift gedrückt ist dann...
                If e.Shift = True Then
                    txtShortcut.Text = txtShortcut.Text & "Shift+"
                    oList.Add(Keys.Shift)
                End If
                ' A lone modifier press (Keys.Menu is the Alt key) adds only its prefix and no key
                ' name.
                If e.KeyCode <> Keys.Menu And e.KeyCode <> Keys.ControlKey And e.KeyCode <> Keys.ShiftKey Then
                    txtShortcut.Text = txtShortcut.Text & e.KeyCode.ToString
                    oList.Add(e.KeyCode)
                End If
            End If

            oShortcutKey = ShortcutManager.getKey(oList.ToArray)

            ' A new item, or a shortcut different from the item's own, is checked against the
            ' loaded shortcuts, and the label names the entry that already uses it. The item's own
            ' unchanged shortcut always reports OK.
            If _EditItem Is Nothing OrElse oShortcutKey <> _EditItem.Shortcut Then
                If _ShortcutManager.ShortcutList.ContainsKey(oShortcutKey) Then

                    lblShortcutInfo.Text = String.Format( _
                    ResSybeVel.txtAssignedWith, _
                    _ShortcutManager.ShortcutList.Item(oShortcutKey).Text)

                Else
                    lblShortcutInfo.Text = ResSybeVel.txtOK
                End If
            Else
                lblShortcutInfo.Text = ResSybeVel.txtOK
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdClearShortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearShortcut.Click
        Try
            ' Clearing sets the shortcut to Keys.None, which is the same value used for "no
            ' shortcut" in KeyDown.
            oShortcutKey = Keys.None
            txtShortcut.Text = String.Empty
            lblShortcutInfo.Text = ResSybeVel.txtOK
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cbRegion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbRegion.SelectedIndexChanged
        Try
            ' Order matters: the outgoing region's field must be saved before loadFieldSelection
            ' refills cbNumField and updates sCurrentRegion.
            saveFieldSelection()
            loadFieldSelection()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Like the suffix and length handlers, this redraws the preview with the sample number 14.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix.TextChanged
        Try
            refreshPreview(14)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub txtSuffix_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuffix.TextChanged
        Try
            refreshPreview(14)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub nNumLength_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nNumLength.ValueChanged
        Try
            refreshPreview(14)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub refreshPreview(ByVal number As Integer)
        Try
            ' The preview is the prefix, then the number formatted with the format string
            ' MSGlobal.Nullen returns for the chosen length, then the suffix.
            txtPreview.Text = txtPrefix.Text & number.ToString(MSGlobal.Nullen(Convert.ToInt32(nNumLength.Value))) & txtSuffix.Text

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdNext1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext1.LinkClicked
        ' Both "next" links move the tab control forward by one page.
        TabControl1.SelectedIndex = TabControl1.SelectedIndex + 1
    End Sub

    Private Sub cmdNext2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext2.LinkClicked
        TabControl1.SelectedIndex = TabControl1.SelectedIndex + 1
    End Sub

    Private Sub cmdNextNumberReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextNumberReset.Click
        ' Resetting asks for confirmation first. Once confirmed, it saves right away through
        ' savePref, independent of whether the dialog is later closed with OK or Cancel.
        Dim oResult As MsgBoxResult = MsgBox(ResSybeVel.msgDoYouWantToResetTheSavedNumberNow, MsgBoxStyle.YesNo)

        If oResult = MsgBoxResult.Yes Then
            If Not _EditItem Is Nothing Then
                ' -1 is the "no saved number" marker that Load tests when it sets up txtNextNumber
                ' and the reset button.
                _EditItem.NextNumber = -1
                _EditItem.savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
                txtNextNumber.Text = String.Empty
                cmdNextNumberReset.Enabled = False
            End If
        End If
    End Sub

End Class
