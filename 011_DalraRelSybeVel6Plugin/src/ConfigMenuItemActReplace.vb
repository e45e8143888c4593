' Dialog for setting up one menu entry for the replace module. Load fills the fields with module
' defaults, the available command bars and the role list. If EditItem is set, Load copies that
' item's values in and locks fields according to the current user's role. Choosing a command bar
' rebuilds the menu list, and the shortcut box turns key presses into oShortcutKey while warning
' about clashes. ACTApp, and EditItem when editing, must be assigned before the form loads,
' because Load reads both; on closing with OK, any other command holding the chosen shortcut loses
' its keys.
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Widgets

Public Class ConfigMenuItemActReplace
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
    ''' When set before Load the dialog edits this item; Nothing means a new entry is being created.
    ''' </summary>
    Private _EditItem As MenuItemActReplace
    Public Property EditItem() As MenuItemActReplace
        Get
            Return _EditItem
        End Get
        Set(ByVal value As MenuItemActReplace)
            _EditItem = value
        End Set
    End Property

    ''' <summary>
    ''' Created in Load; KeyDown and FormClosing use its ShortcutList to find which command already
    ''' owns a key combination.
    ''' </summary>
    Private _ShortcutManager As ShortcutManager
    ''' <summary>
    ''' Maps command IDs to menu display text; a command mapped to empty text is left out of the
    ''' menu list.
    ''' </summary>
    Private _MenuDictionary As Dictionary(Of String, String)
    ''' <summary>
    ''' Combined key value chosen in the dialog, Keys.None after clearing; in edit mode it starts as
    ''' the item's saved shortcut.
    ''' </summary>
    Public oShortcutKey As System.Windows.Forms.Keys

    Private Sub ConfigMenuItemActReplace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.txtName.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTReplace)
            Me.txtTooltip.Text = ResSybeVel.tipACTReplace
            Me.txtDescription.Text = ResSybeVel.descriptionACTReplace

            _ShortcutManager = New ShortcutManager(Me.oActApp)
            _MenuDictionary = ActGlobal.getMenuDictionary

            ' Load Avail CommandBars to the Combobox
            Me.cbCommandBar.Items.Clear()
            Dim oCommandbar As Act.UI.Core.CommandBar
            Dim i As Integer
            ' Each command bar name serves as both display text and value of its combo entry.
            For i = 0 To Me.oActApp.Explorer.CommandBarCollection.Count - 1
                oCommandbar = Me.oActApp.Explorer.CommandBarCollection.Item(i)
                Me.cbCommandBar.Items.Add(New ComboItem(oCommandbar.Name, oCommandbar.Name))
            Next i
            ' Setting SelectedIndex raises cbCommandBar_SelectedIndexChanged, which fills cbMenu,
            ' so the menu list exists before edit mode searches it further down.
            If Me.cbCommandBar.Items.Count > 0 Then
                Me.cbCommandBar.SelectedIndex = 0
            End If
            Me.chkGlobalPref.Checked = True

            'Benötigte Rolle laden
            Dim oRoleManager As RoleManager
            oRoleManager = New RoleManager(Me.oActApp.ActFramework)
            Me.cbNeededRole.Items.AddRange(oRoleManager.getRoleNameList)
            ' Preselects the second role entry; with fewer than two roles this throws and the
            ' catch skips the rest of Load.
            Me.cbNeededRole.SelectedIndex = 1

            ' Edit Mode
            If Me._EditItem IsNot Nothing Then
                Me.txtName.Text = Me._EditItem.Name
                Me.txtTooltip.Text = Me._EditItem.Tooltip
                Me.txtDescription.Text = Me._EditItem.Description
                Me.numIndex.Value = Me._EditItem.Index
                Me.chkSeparator.Checked = Me._EditItem.Separator

                If Me._EditItem.CommandBar IsNot Nothing Then
                    ' Resetting to -1 raises the change handler, which returns early because
                    ' nothing is selected; the later selection then refills cbMenu for the matched
                    ' bar.
                    Me.cbCommandBar.SelectedIndex = -1
                    For i = 0 To Me.cbCommandBar.Items.Count - 1
                        If Me.cbCommandBar.Items.Item(i).ToString = Me._EditItem.CommandBar Then
                            Me.cbCommandBar.SelectedIndex = i
                            Exit For
                        End If
                    Next i
                    ' A saved bar that is not currently present is still shown, with a suffix on
                    ' its text but its plain name as value, so it is kept when saved; cbMenu then
                    ' shows only the root entry, because the bar lookup finds nothing.
                    If Me.cbCommandBar.SelectedIndex = -1 Then Me.cbCommandBar.SelectedIndex = Me.cbCommandBar.Items.Add(New ComboItem(Me._EditItem.CommandBar & ResSybeVel.txtNotLoaded, Me._EditItem.CommandBar))
                End If

                ' Matches on the command value, not the display text; without a match the first
                ' entry chosen by the change handler stays selected.
                If Me._EditItem.Menu IsNot Nothing Then
                    For i = 0 To Me.cbMenu.Items.Count - 1
                        If CType(Me.cbMenu.Items.Item(i), ComboItem).Value = Me._EditItem.Menu Then
                            Me.cbMenu.SelectedIndex = i
                            Exit For
                        End If
                    Next i
                End If

                ' Keeping the saved key here lets KeyDown and FormClosing tell whether the user
                ' actually changed the shortcut.
                Me.oShortcutKey = Me._EditItem.Shortcut
                Me.txtShortcut.Text = ShortcutManager.getKeyName(Me._EditItem.Shortcut)

                Me.chkGlobalPref.Checked = Me._EditItem.GlobalPref
                ' The stored role value is used directly as an index into the role list, so it
                ' relies on getRoleNameList keeping the same order.
                Me.cbNeededRole.SelectedIndex = Me._EditItem.NeededRole

                ' Non-administrators get a read-only form (OK disabled) when the item is a global
                ' preference or they lack its role; otherwise they may edit everything except
                ' scope and role.
                If Me.oActApp.ActFramework.CurrentUser.Role <> Me.oActApp.ActFramework.Roles.Role_Administrator Then
                    If Me._EditItem.GlobalPref OrElse Not oRoleManager.checkRole(Me._EditItem.NeededRole) Then
                        Me.txtName.Enabled = False
                        Me.txtTooltip.Enabled = False
                        Me.txtDescription.Enabled = False
                        Me.numIndex.Enabled = False
                        Me.chkSeparator.Enabled = False
                        Me.cbCommandBar.Enabled = False
                        Me.cbMenu.Enabled = False
                        Me.txtShortcut.Enabled = False
                        Me.txtShortcut.BackColor = SystemColors.Control
                        Me.cmdClearShortcut.Enabled = False
                        Me.chkGlobalPref.Enabled = False
                        Me.cbNeededRole.Enabled = False
                        Me.cmdOk.Enabled = False
                    Else
                        Me.chkGlobalPref.Enabled = False
                        Me.cbNeededRole.Enabled = False
                    End If
                End If
            ElseIf Me.oActApp.ActFramework.CurrentUser.Role <> Me.oActApp.ActFramework.Roles.Role_Administrator Then
                Me.TabControl1.Enabled = False
                Me.cmdOk.Enabled = False
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub ConfigMenuItemActReplace_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Only an OK close takes over a shortcut; for example, if another command held Ctrl+T
            ' and the user picked it, that command's keys become an empty array.
            If Me.DialogResult = Windows.Forms.DialogResult.OK Then
                If Me._EditItem IsNot Nothing Then
                    ' Reset Shortcut
                    If Me._EditItem.Shortcut <> Me.oShortcutKey Then
                        If Me._ShortcutManager.ShortcutList.ContainsKey(Me.oShortcutKey) Then
                            Me._ShortcutManager.ShortcutList.Item(Me.oShortcutKey).ShortcutKeys = New Keys() {}
                        End If
                    End If
                Else
                    ' Reset Shortcut
                    If Me._ShortcutManager.ShortcutList.ContainsKey(Me.oShortcutKey) Then
                        Me._ShortcutManager.ShortcutList.Item(Me.oShortcutKey).ShortcutKeys = New Keys() {}
                    End If
                End If

            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cbCommandBar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCommandBar.SelectedIndexChanged
        Try
            ' Also reached when SelectedIndex is set to -1, which must not clear or refill the
            ' menu list.
            If cbCommandBar.SelectedItem Is Nothing Then Return
            Me.cbMenu.Items.Clear()
            Dim oComboItem As ComboItem = TryCast(Me.cbCommandBar.SelectedItem, ComboItem)
            If oComboItem Is Nothing Then Return
            ' Every bar except the connected menu bar offers a root entry with an empty value,
            ' which the final selection below then picks by default.
            If oComboItem.Value <> Me.oActApp.Explorer.CONNECTED_MENUBAR Then
                Me.cbMenu.Items.Add(New ComboItem("<Root>", String.Empty))
                Me.cbMenu.SelectedIndex = 0
            End If
            Dim oCommandBar As CommandBar = Me.oActApp.Explorer.CommandBarCollection(oComboItem.Value)

            If oCommandBar Is Nothing Then Return

            Dim oCommandBarControl As CommandBarControl
            Dim i As Integer
            For i = 0 To oCommandBar.ControlCollection.Count - 1
                oCommandBarControl = oCommandBar.ControlCollection.Item(i)
                ' Only controls with sub-items (submenus) are offered; dictionary text wins over
                ' the control's own text.
                If Not oCommandBarControl.SubItems Is Nothing AndAlso oCommandBarControl.SubItems.Length > 0 Then
                    If _MenuDictionary.ContainsKey(oCommandBarControl.Command) Then
                        If Not String.IsNullOrEmpty(_MenuDictionary.Item(oCommandBarControl.Command)) Then Me.cbMenu.Items.Add(New ComboItem(_MenuDictionary.Item(oCommandBarControl.Command), oCommandBarControl.Command))
                    Else
                        Me.cbMenu.Items.Add(New ComboItem(oCommandBarControl.Text, oCommandBarControl.Command))
                    End If
                End If
            Next i
            If Me.cbMenu.Items.Count > 0 Then
                Me.cbMenu.SelectedIndex = 0
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub txtShortcut_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtShortcut.KeyDown
        Try
            Dim ctrlKeys As New List(Of Keys)

            ' For keys ShortcutManager ignores, an empty box still resets the stored key to
            ' Keys.None.
            If ShortcutManager.ignoreKey(e, Me.txtShortcut) Then
                If Me.txtShortcut.Text = String.Empty Then Me.oShortcutKey = Keys.None
                Return
            End If

            ' The display is rebuilt on every press, with modifiers always in the order Alt, Ctrl,
            ' Shift.
            Me.txtShortcut.Text = String.Empty
            ctrlKeys.Clear()

            If e.Alt Then
                Me.txtShortcut.Text &= "Alt+"
                ctrlKeys.Add(Keys.Alt)
            End If
            If e.Control Then
                Me.txtShortcut.Text &= "Ctrl+"
                ctrlKeys.Add(Keys.Control)
            End If

            If e.Shift Then
                Me.txtShortcut.Text &= "Shift+"
                ctrlKeys.Add(Keys.Shift)
            End If

            ' A bare modifier press adds no key code, so pressing Ctrl alone shows "Ctrl+" and
            ' builds a key from Control only; Ctrl+Shift+F5 gives "Ctrl+Shift+F5" from {Control,
            ' Shift, F5}.
            If e.KeyCode <> Keys.Menu And e.KeyCode <> Keys.ControlKey And e.KeyCode <> Keys.ShiftKey Then
                Me.txtShortcut.Text &= e.KeyCode.ToString
                ctrlKeys.Add(e.KeyCode)
            End If

            Me.oShortcutKey = ShortcutManager.getKey(ctrlKeys.ToArray)
            ' The item's own saved shortcut is never reported as a clash with itself.
            If Me._EditItem Is Nothing OrElse Me.oShortcutKey <> Me._EditItem.Shortcut Then

                If Me._ShortcutManager.ShortcutList.ContainsKey(Me.oShortcutKey) Then
                    Me.lblShortcutInfo.Text = String.Format(ResSybeVel.txtAssignedWith, Me._ShortcutManager.ShortcutList.Item(Me.oShortcutKey).Text)
                Else
                    Me.lblShortcutInfo.Text = ResSybeVel.txtOK
                End If
            Else
                Me.lblShortcutInfo.Text = ResSybeVel.txtOK
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdClearShortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearShortcut.Click
        Try
            ' Keys.None here means FormClosing takes no shortcut from other commands unless
            ' ShortcutList holds Keys.None.
            Me.oShortcutKey = Keys.None
            Me.txtShortcut.Text = String.Empty
            Me.lblShortcutInfo.Text = ResSybeVel.txtOK
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdNext1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext1.LinkClicked
        Me.TabControl1.SelectedIndex = Me.TabControl1.SelectedIndex + 1
    End Sub

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Called after InitializeComponent, so the designer-built controls exist when the form is
        ' handed over.
        MSGlobal.InsertDisplayName(MSGlobal.enmModule.ACTReplace, Me)

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
End Class
