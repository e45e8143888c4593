' Provides a dialog for creating or editing a menu item that runs user-written VB code. The dialog
' collects the caption, tooltip, description, position, separator, command bar, parent menu,
' shortcut, icon, global flag, required role and source code. Load first fills defaults and the
' command-bar list; choosing a command bar refills the menu list. If EditItem was set before Load,
' its values are then laid over the defaults, and fields are locked according to the user's role.
' Key presses build the shortcut in oShortcutKey. Closing with OK takes that key away from any
' other entry in the shortcut list that already holds it.
Imports Act.Framework.MutableEntities
Imports Act.UI
Imports Act.UI.Core
Imports DalraRel.SybeVel6.Plugin.Icons

Public Class ConfigMenuItemAutoData

    Private m_oActApp As ActApplication
    Private m_oAutoData As AutoData.AutoDataClass
    Private m_oSybeVel As SybeVelManager

    ''' <summary>
    ''' Keeps the application and manager for the other handlers, builds the AutoDataClass from the
    ''' same two objects, and registers this form's display name for the AutoData module.
    ''' </summary>
    Public Sub New(ByVal ACTApp As ActApplication, ByVal SybeVel As SybeVelManager)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        m_oActApp = ACTApp
        m_oSybeVel = SybeVel

        m_oAutoData = New AutoData.AutoDataClass(m_oActApp, m_oSybeVel)

        InsertDisplayName(enmModule.AutoData, Me)

    End Sub

    ReadOnly Property ACTApp() As ActApplication
        Get
            Return m_oActApp
        End Get
    End Property

    ''' <summary>
    ''' Set this before the form loads to edit an existing item; when it is Nothing, Load and
    ''' FormClosing treat the dialog as creating a new item.
    ''' </summary>
    Private _EditItem As MenuItemAutoData
    Public Property EditItem() As MenuItemAutoData
        Get
            Return _EditItem
        End Get
        Set(ByVal value As MenuItemAutoData)
            _EditItem = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters here: defaults and the command-bar list come first, because selecting a
    ''' command bar fires cbCommandBar_SelectedIndexChanged, and that fills cbMenu before the
    ''' EditItem block searches it; any exception ends the setup and is shown by ErrorMsgBox.
    ''' </summary>
    Private Sub ConfigMenuItemAutoData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.txtName.Text = GetModuleDisplayName(enmModule.AutoData)
            Me.txtTooltip.Text = ResSybeVel.tipAutoData
            Me.txtDescription.Text = ResSybeVel.descriptionAutoData

            _ShortcutManager = New ShortcutManager(m_oActApp)
            _MenuDictionary = ActGlobal.getMenuDictionary()

            ' A new item's editor starts with empty code plus the module's reference assemblies
            ' and imports; when editing, InitEditor is called again below with the stored source
            ' and empty assembly and import strings.
            Me.InitEditor(String.Empty, ActGlobal.GetListOfRefAssemblies(AutoData.ResAutoData.constListOfRefAssemblies), AutoData.ResAutoData.constListOfImports)

            Me.pbIcon.Image = IconManager.GetIcon(ResIcons.defaultIcon).ToBitmap
            Me.lbIcon.Text = ResIcons.defaultIcon

            Dim oCommandBar As CommandBar
            Me.cbCommandBar.Items.Clear()
            For i As Integer = 0 To m_oActApp.Explorer.CommandBarCollection.Count - 1
                oCommandBar = m_oActApp.Explorer.CommandBarCollection(i)
                Me.cbCommandBar.Items.Add(New ComboItem(oCommandBar.Name, oCommandBar.Name))
            Next
            ' Selecting index 0 raises SelectedIndexChanged, so cbMenu is filled for the first
            ' command bar right away.
            If Me.cbCommandBar.Items.Count > 0 Then
                Me.cbCommandBar.SelectedIndex = 0
            End If

            chkGlobalPref.Checked = True

            Dim oRoleManager As New RoleManager(m_oActApp.ActFramework)
            cbNeededRole.Items.AddRange(oRoleManager.getRoleNameList)
            ' Preselects the third role entry; if the role list has fewer than three names, this
            ' throws and the catch below reports it.
            cbNeededRole.SelectedIndex = 2

            If _EditItem IsNot Nothing Then
                txtName.Text = _EditItem.Name
                txtTooltip.Text = _EditItem.Tooltip
                txtDescription.Text = _EditItem.Description

                numIndex.Value = CDec(_EditItem.Index)
                chkSeparator.Checked = _EditItem.Separator

                If _EditItem.CommandBar IsNot Nothing Then
                    ' Clearing the selection first lets the search below detect "not found" as -1.
                    cbCommandBar.SelectedIndex = -1

                    For i As Integer = 0 To cbCommandBar.Items.Count - 1
                        If cbCommandBar.Items(i).ToString = _EditItem.CommandBar Then
                            cbCommandBar.SelectedIndex = i
                            Exit For
                        End If
                    Next

                    ' A stored command bar that is not currently loaded is still kept: Items.Add
                    ' returns the new index, so the new entry (text with the not-loaded suffix,
                    ' value the stored name) becomes the selection.
                    If cbCommandBar.SelectedIndex = -1 Then
                        cbCommandBar.SelectedIndex = cbCommandBar.Items.Add(New ComboItem(_EditItem.CommandBar & ResSybeVel.txtNotLoaded, _EditItem.CommandBar))
                    End If
                End If

                ' Matches by ComboItem.Value (the command), not by display text; if nothing
                ' matches, the selection made when cbMenu was refilled stays in place.
                If _EditItem.Menu IsNot Nothing Then
                    For i As Integer = 0 To cbMenu.Items.Count - 1
                        If CType(cbMenu.Items(i), ComboItem).Value = _EditItem.Menu Then
                            cbMenu.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If

                Me.oShortcutKey = _EditItem.Shortcut
                Me.txtShortcut.Text = ShortcutManager.getKeyName(_EditItem.Shortcut)

                Me.InitEditor(EditItem.SourceCode, String.Empty, String.Empty)

                Me.pbIcon.Image = IconManager.GetIcon(_EditItem.IconName).ToBitmap
                Me.lbIcon.Text = _EditItem.IconName

                Me.chkGlobalPref.Checked = _EditItem.GlobalPref
                ' NeededRole is stored as an index into the same role list that fills
                ' cbNeededRole.
                Me.cbNeededRole.SelectedIndex = _EditItem.NeededRole

                ' Administrators keep every field. Other users get a fully read-only dialog, OK
                ' included, when the item is global or they fail its role check; otherwise they
                ' may edit it but cannot change the global flag or the role.
                If Not (m_oActApp.ActFramework.CurrentUser.Role = m_oActApp.ActFramework.Roles.Role_Administrator) Then
                    If _EditItem.GlobalPref OrElse Not oRoleManager.checkRole(_EditItem.NeededRole) Then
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
                        Me.Editor.Enabled = False
                    Else
                        Me.chkGlobalPref.Enabled = False
                        Me.cbNeededRole.Enabled = False
                    End If
                End If
            Else
                ' Only administrators may create a new item: for other users the whole tab control
                ' and OK are disabled.
                If Not (m_oActApp.ActFramework.CurrentUser.Role = m_oActApp.ActFramework.Roles.Role_Administrator) Then
                    Me.TabControl1.Enabled = False
                    Me.cmdOk.Enabled = False
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On OK, the chosen key is taken from whatever shortcut entry already holds it by giving that
    ''' entry an empty key array. When editing, this only happens if the shortcut actually changed.
    ''' For Cancel or any other result, closing is refused while the second tab is shown, which
    ''' matches cmdCancel being disabled on that tab.
    ''' </summary>
    Private Sub ConfigMenuItemAutoData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Select Case Me.DialogResult
                Case Windows.Forms.DialogResult.OK
                    If _EditItem IsNot Nothing Then
                        If _EditItem.Shortcut <> oShortcutKey Then
                            If _ShortcutManager.ShortcutList.ContainsKey(oShortcutKey) Then
                                ' der Shortcut wird einem Dummy-Shortcut zugeordnet.
                                ' da der Shortcut nun neu Vergeben wird!
                                _ShortcutManager.ShortcutList(oShortcutKey).ShortcutKeys = New Keys() {}
                            End If
                        End If
                    Else
                        If _ShortcutManager.ShortcutList.ContainsKey(oShortcutKey) Then
                            ' der Shortcut wird einem Dummy-Shortcut zugeordnet.
                            ' da der Shortcut nun neu Vergeben wird!
                            _ShortcutManager.ShortcutList(oShortcutKey).ShortcutKeys = New Keys() {}
                        End If
                    End If
                Case Windows.Forms.DialogResult.Cancel
                    If Me.TabControl1.SelectedIndex = 1 Then
                        e.Cancel = True
                    End If
                Case Else
                    If Me.TabControl1.SelectedIndex = 1 Then
                        e.Cancel = True
                    End If
            End Select

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds cbMenu from the submenus of the selected command bar.
    ''' </summary>
    Private Sub cbCommandBar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCommandBar.SelectedIndexChanged
        Try
            If (Me.cbCommandBar.SelectedItem Is Nothing) Then Return

            Me.cbMenu.Items.Clear()

            Dim oComboItem As ComboItem = TryCast(Me.cbCommandBar.SelectedItem, ComboItem)
            If (oComboItem Is Nothing) Then Return

            ' Every bar except the connected menu bar offers "<Root>" with an empty value as its
            ' first choice.
            If oComboItem.Value <> m_oActApp.Explorer.CONNECTED_MENUBAR Then
                Me.cbMenu.Items.Add(New ComboItem("<Root>", String.Empty))
                Me.cbMenu.SelectedIndex = 0
            End If

            ' A bar that is not loaded (such as the not-loaded entry added in Load) returns
            ' Nothing, and cbMenu keeps only whatever was added above.
            Dim oCommandBar As CommandBar = m_oActApp.Explorer.CommandBarCollection(oComboItem.Value)

            If (oCommandBar Is Nothing) Then Return

            Dim oCommandBarControl As CommandBarControl

            For i As Integer = 0 To oCommandBar.ControlCollection.Count - 1
                oCommandBarControl = oCommandBar.ControlCollection(i)

                ' Only controls with subitems, which are submenus, can serve as a parent menu.
                If oCommandBarControl.SubItems IsNot Nothing AndAlso oCommandBarControl.SubItems.Length > 0 Then
                    ' The dictionary maps commands to display names. A command listed with an
                    ' empty name is hidden; a command missing from the dictionary falls back to
                    ' the control's own text.
                    If _MenuDictionary.ContainsKey(oCommandBarControl.Command) Then
                        If Not String.IsNullOrEmpty(_MenuDictionary(oCommandBarControl.Command)) Then
                            Me.cbMenu.Items.Add(New ComboItem(_MenuDictionary(oCommandBarControl.Command), oCommandBarControl.Command))
                        End If
                    Else
                        Me.cbMenu.Items.Add(New ComboItem(oCommandBarControl.Text, oCommandBarControl.Command))
                    End If
                End If
            Next

            If (Me.cbMenu.Items.Count > 0) Then Me.cbMenu.SelectedIndex = 0

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Private _ShortcutManager As ShortcutManager
    Private _MenuDictionary As Dictionary(Of String, String)

    ''' <summary>
    ''' Holds the combined shortcut key read at closing; Keys.None means no shortcut.
    ''' </summary>
    Public oShortcutKey As Keys

    ''' <summary>
    ''' Rebuilds the shortcut text and key from scratch on each key press. For example,
    ''' Ctrl+Shift+F5 gives the text "Ctrl+Shift+F5" and the key list {Control, Shift, F5}, which
    ''' getKey turns into a single Keys value.
    ''' </summary>
    Private Sub txtShortcut_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtShortcut.KeyDown
        Try
            Dim keyList As New List(Of Keys)

            ' Ignored keys leave the current shortcut as it is, except that an emptied text box
            ' resets it to Keys.None.
            If ShortcutManager.ignoreKey(e, Me.txtShortcut) Then
                If Me.txtShortcut.Text = String.Empty Then
                    Me.oShortcutKey = Keys.None
                End If

                Exit Sub
            End If
            Me.txtShortcut.Text = String.Empty
            keyList.Clear()

            If e.Alt Then
                Me.txtShortcut.Text &= "Alt+"
                keyList.Add(Keys.Alt)
            End If
            If e.Control Then
                Me.txtShortcut.Text &= "Ctrl+"
                keyList.Add(Keys.Control)
            End If
            If e.Shift Then
                Me.txtShortcut.Text &= "Shift+"
                keyList.Add(Keys.Shift)
            End If
            ' Pressing a modifier on its own (Menu is the Alt key) adds no key code, so holding
            ' only Ctrl shows "Ctrl+".
            If e.KeyCode <> Keys.Menu And e.KeyCode <> Keys.ControlKey And e.KeyCode <> Keys.ShiftKey Then
                Me.txtShortcut.Text &= e.KeyCode.ToString
                keyList.Add(e.KeyCode)
            End If

            Me.oShortcutKey = ShortcutManager.getKey(keyList.ToArray)

            ' An item's own current shortcut is not reported as a conflict; any other key already
            ' in the shortcut list shows the name of the entry that holds it.
            If _EditItem Is Nothing OrElse oShortcutKey <> _EditItem.Shortcut Then
                If Me._ShortcutManager.ShortcutList.ContainsKey(Me.oShortcutKey) Then
                    Me.lblShortcutInfo.Text = String.Format(ResSybeVel.txtAssignedWith, Me._ShortcutManager.ShortcutList(Me.oShortcutKey).Text)
                Else
                    lblShortcutInfo.Text = ResSybeVel.txtOK
                End If
            Else
                lblShortcutInfo.Text = ResSybeVel.txtOK
            End If

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the shortcut; the change is only applied when the form is closed with OK.
    ''' </summary>
    Private Sub cmdClearShortcut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearShortcut.Click
        Try
            Me.oShortcutKey = Keys.None
            Me.txtShortcut.Text = String.Empty
            Me.lblShortcutInfo.Text = ResSybeVel.txtOK

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

#Region "Quellcode"

    Private Sub cmdNext1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext1.LinkClicked
        ' Both links move the wizard-style tab control forward by one page.
        TabControl1.SelectedIndex = TabControl1.SelectedIndex + 1
    End Sub

    Private Sub cmdNext2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext2.LinkClicked
        TabControl1.SelectedIndex = TabControl1.SelectedIndex + 1
    End Sub

    Private Sub cmdReplaceCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceCode.Click
        Dim sCode As String = Me.GetVBCodeInClipboard
        ' An empty or missing clipboard text leaves the editor's code untouched.
        If Not String.IsNullOrEmpty(sCode) Then Editor.SetCustomCode(sCode)
    End Sub

    ''' <summary>
    ''' Clipboard text is trimmed and split on CRLF, and empty lines are dropped, so blank lines are
    ''' lost and text that uses only LF stays a single line. A paste of five or more lines is
    ''' treated as a wrapper when its first line contains "Class", its second line contains both
    ''' "Sub" and the ACTApp parameter, and its last two lines contain "End Sub" and "End Class". In
    ''' that case only the lines between are returned. For example, "Public Class X / Public Sub
    ''' Run(ByVal ACTApp As Act.UI.ActApplication) / a / b / End Sub / End Class" yields "a" and
    ''' "b". Otherwise all lines are returned, each ending in a newline.
    ''' </summary>
    Private Function GetVBCodeInClipboard() As String

        Dim oStringBuilder As New System.Text.StringBuilder

        Dim sClipboardText As String = System.Windows.Forms.Clipboard.GetText.Trim

        If String.IsNullOrEmpty(sClipboardText) = True Then Return String.Empty

        Dim arryLines As String() = sClipboardText.Split(New String() {vbNewLine}, StringSplitOptions.RemoveEmptyEntries)

        If arryLines.Length <= 4 Then
            'anfügen
            For i As Integer = 0 To arryLines.Length - 1
                oStringBuilder.AppendLine(arryLines(i))
            Next

        Else

            Dim sFirstLine As String
            Dim sSecondLine As String
            Dim sPreLastLine As String
            Dim sLastLine As String

            sFirstLine = arryLines(0)
            sSecondLine = arryLines(1)
            sPreLastLine = arryLines(arryLines.Length - 2)
            sLastLine = arryLines(arryLines.Length - 1)


            If sFirstLine.IndexOf("Class", StringComparison.CurrentCultureIgnoreCase) >= 0 And _
               sSecondLine.IndexOf("Sub", StringComparison.CurrentCultureIgnoreCase) >= 0 And _
               sSecondLine.IndexOf("ByVal ACTApp As Act.UI.ActApplication", StringComparison.CurrentCultureIgnoreCase) >= 0 And _
               sPreLastLine.IndexOf("End Sub", StringComparison.CurrentCultureIgnoreCase) >= 0 And _
               sLastLine.IndexOf("End Class", StringComparison.CurrentCultureIgnoreCase) >= 0 Then

                For i As Integer = 2 To arryLines.Length - 3
                    oStringBuilder.AppendLine(arryLines(i))
                Next

            Else
                'anfügen
                For i As Integer = 0 To arryLines.Length - 1
                    oStringBuilder.AppendLine(arryLines(i))
                Next

            End If

        End If

        Return oStringBuilder.ToString


    End Function

#End Region

    ''' <summary>
    ''' Builds a colored lookup of entity fields. Each key is the field's display name as a quoted
    ''' string, and in wildcard mode it is wrapped as a placeholder in a different green. Each value
    ''' is the field name with its field type, plus the string size for the listed type codes when a
    ''' StringSizeAttribute is present.
    ''' </summary>
    Private Function GetFieldDictionaryFromMutableEntity(ByVal Name As String, ByVal aFieldDescriptor() As MutableEntityFieldDescriptor, ByVal bAsWildcards As Boolean, ByVal oImage As Image) As NetScript.ColoredDictionary
        Dim oFarbe As Color
        If bAsWildcards Then
            oFarbe = Color.DarkOliveGreen
        Else
            oFarbe = Color.Green
        End If

        Dim oColDic As New NetScript.ColoredDictionary(Name, oFarbe, oImage)

        For i As Integer = 0 To aFieldDescriptor.Length - 1
            Dim sText As String
            If bAsWildcards Then
                ' Doubled braces are literal braces, so the display name Company becomes
                ' "{!Company}" with the quotes included.
                sText = String.Format("""{{!{0}}}""", aFieldDescriptor(i).DisplayName)
            Else
                sText = String.Format("""{0}""", aFieldDescriptor(i).DisplayName)
            End If

            Dim sName As String
            Select Case aFieldDescriptor(i).ACTFieldType
                Case CType(1, Act.Framework.Database.FieldDataType), CType(2, Act.Framework.Database.FieldDataType), CType(3, Act.Framework.Database.FieldDataType), CType(4, Act.Framework.Database.FieldDataType), CType(6, Act.Framework.Database.FieldDataType), CType(16, Act.Framework.Database.FieldDataType)
                    If aFieldDescriptor(i).Attributes(GetType(StringSizeAttribute)) IsNot Nothing Then
                        sName = String.Format("{0} ({1} {2})", aFieldDescriptor(i).Name, aFieldDescriptor(i).ACTFieldType, CType(aFieldDescriptor(i).Attributes(GetType(StringSizeAttribute)), StringSizeAttribute).Size)
                    Else
                        sName = String.Format("{0} ({1})", aFieldDescriptor(i).Name, aFieldDescriptor(i).ACTFieldType)
                    End If

                Case Else
                    sName = String.Format("{0} ({1})", aFieldDescriptor(i).Name, aFieldDescriptor(i).ACTFieldType)

            End Select

            oColDic.Add(sText, sName)

        Next

        Return oColDic

    End Function

    ''' <summary>
    ''' The image and label are only replaced when the chosen name differs from the current one,
    ''' ignoring case.
    ''' </summary>
    Private Sub cmdSelectIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectIcon.Click
        Dim oIconManager As New IconManager

        Dim sIconName As String

        sIconName = oIconManager.SelectIcon(Me.lbIcon.Text)

        If String.Compare(sIconName, Me.lbIcon.Text, True) <> 0 Then
            'Icon ändert
            Me.pbIcon.Image = IconManager.GetIcon(sIconName).ToBitmap
            Me.lbIcon.Text = sIconName
        End If

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Cancel is unavailable on the second tab, the same tab on which FormClosing refuses to
        ' close for any result other than OK.
        Me.cmdCancel.Enabled = (TabControl1.SelectedIndex <> 1)
    End Sub
End Class
