' Provides a dialog for creating or editing a browser tab item whose URL may contain record field
' placeholders. The caller sets ACTApp and either EditItem or ActRegion before the form loads. If
' EditItem is set, its region wins and its stored values fill the controls. Load picks the icon,
' headline and placeholder delimiters for the region and fills the field list. The URL rich text
' box is re-highlighted on every text change, and the insert, autoformat and context menu handlers
' all edit that same box.
Imports Act.Framework
Imports Act.UI

Public Class ConfigBrowserTab

    Private oActApp As ActApplication
    ''' <summary>
    ''' Chooses the icon, the headline and the placeholder prefix at load; replaced by the edit
    ''' item's region when EditItem is set.
    ''' </summary>
    Private _ActRegion As ActGlobal.ActRegion
    ''' <summary>
    ''' Nothing means a new item is being created; otherwise its values fill the form and decide
    ''' which controls stay editable.
    ''' </summary>
    Private _EditItem As BrowserTab.BrowserTabItem
    ''' <summary>
    ''' Field names of the current region, passed to the highlighter on every text change.
    ''' </summary>
    Private FieldArray As System.Collections.Generic.List(Of String)
    Private oSyntaxHighlighter As SyntaxHighlighter

    ''' <summary>
    ''' Placeholder delimiters built at load, e.g. "{!ACT." plus the region name plus "." and "}",
    ''' wrapped around the chosen field name by cmdInsert_Click.
    ''' </summary>
    Private sFieldBegin As String
    Private sFieldEnd As String

#Region "Properties"
    Public Property ActRegion() As ActGlobal.ActRegion
        Get
            Return _ActRegion
        End Get
        Set(ByVal value As ActGlobal.ActRegion)
            _ActRegion = value
        End Set
    End Property

    Public Property ACTApp() As ActApplication
        Get
            Return oActApp
        End Get
        Set(ByVal value As ActApplication)
            oActApp = value
        End Set
    End Property
    Public Property EditItem() As BrowserTab.BrowserTabItem
        Get
            Return _EditItem
        End Get
        Set(ByVal value As BrowserTab.BrowserTabItem)
            _EditItem = value
        End Set
    End Property

#End Region

    Private Sub ConfigBrowserTab_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Created first because setting txtURL.Text below raises TextChanged, whose handler
            ' uses the highlighter.
            oSyntaxHighlighter = New SyntaxHighlighter(txtURL)

            If Not _EditItem Is Nothing Then
                Me._ActRegion = CType(_EditItem.ActRegion, ActGlobal.ActRegion)
            End If
            ' All four known regions share the same delimiter pattern and differ only in icon
            ' index; any other region shows a message and closes the form.
            Select Case _ActRegion
                Case ActGlobal.ActRegion.Contact
                    lblIcon.ImageIndex = 0
                    lblHeadline.Text = ActGlobal.getRegionViewName(_ActRegion)
                    sFieldBegin = "{!ACT." + ActGlobal.getRegionName(_ActRegion, False) + "."
                    sFieldEnd = "}"
                Case ActGlobal.ActRegion.Group
                    lblIcon.ImageIndex = 1
                    lblHeadline.Text = ActGlobal.getRegionViewName(_ActRegion)
                    sFieldBegin = "{!ACT." + ActGlobal.getRegionName(_ActRegion, False) + "."
                    sFieldEnd = "}"
                Case ActGlobal.ActRegion.Company
                    lblIcon.ImageIndex = 2
                    lblHeadline.Text = ActGlobal.getRegionViewName(_ActRegion)
                    sFieldBegin = "{!ACT." + ActGlobal.getRegionName(_ActRegion, False) + "."
                    sFieldEnd = "}"
                Case ActGlobal.ActRegion.Opportunity
                    lblIcon.ImageIndex = 3
                    lblHeadline.Text = ActGlobal.getRegionViewName(_ActRegion)
                    sFieldBegin = "{!ACT." + ActGlobal.getRegionName(_ActRegion, False) + "."
                    sFieldEnd = "}"
                Case Else
                    MsgBox(String.Format(ResSybeVel.regionUnknown, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab)))
                    Me.Close()
            End Select
            ActGlobal.fillFieldComboBox(oActApp, _ActRegion, cbFields, String.Empty)
            FieldArray = ActGlobal.getFieldArray(oActApp, _ActRegion)

            txtName.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab)
            txtDescription.Text = ResSybeVel.descriptionBrowserTab

            txtURL.Text = String.Empty

            ' Default refresh mode, kept for new items and for stored refresh types other than 0
            ' or 1.
            optRefreshUrlAndPage.Checked = True

            Dim oRoleManager As New RoleManager(oActApp.ActFramework)

            cbNeededRole.Items.AddRange(oRoleManager.getRoleNameList)
            ' New items default to the fifth role in the list, so the role list must have at least
            ' five entries.
            cbNeededRole.SelectedIndex = 4

            If Not _EditItem Is Nothing Then 'Wenn Aktualisierung, dann Werte eintragen
                txtName.Text = _EditItem.Name
                txtDescription.Text = _EditItem.Description
                txtURL.Text = _EditItem.URL
                chkRefresh.Checked = _EditItem.Refresh
                Select Case _EditItem.RefreshType
                    Case 0 ' alles
                        optRefreshUrlAndPage.Checked = True
                    Case 1 ' nur die Seite, ohne Adressleiste
                        optRefreshOnlyPage.Checked = True
                End Select
                chkUTF8.Checked = _EditItem.UTF8Encoding
                chkDisplayScriptErrors.Checked = _EditItem.DisplayScriptErrors
                chkGlobalPref.Checked = _EditItem.GlobalPref
                cbNeededRole.SelectedIndex = _EditItem.NeededRole

                ' Administrators keep every control enabled. Other users get a fully read-only
                ' form if the item is global or they lack its needed role; otherwise they may edit
                ' it but may not change the global flag or the needed role.
                If (Not oActApp.ActFramework.CurrentUser.Role Is oActApp.ActFramework.Roles.Role_Administrator) Then
                    'Admin darf alles....
                    If _EditItem.GlobalPref OrElse Not oRoleManager.checkRole(_EditItem.NeededRole) Then
                        'Berechtigung prüfen
                        'Wenn der curUser überhaupt keine Berechtigung hat, dann keine Änderung erlauben!
                        Me.txtName.Enabled = False
                        txtDescription.Enabled = False
                        txtURL.Enabled = False
                        chkRefresh.Enabled = False
                        optRefreshUrlAndPage.Enabled = False
                        optRefreshOnlyPage.Enabled = False
                        chkUTF8.Enabled = False
                        chkDisplayScriptErrors.Enabled = False
                        chkGlobalPref.Enabled = False
                        cbNeededRole.Enabled = False
                        cbFields.Enabled = False
                        cmdInsert.Enabled = False
                        cmdOk.Enabled = False
                    Else
                        chkGlobalPref.Enabled = False
                        cbNeededRole.Enabled = False
                    End If
                End If
            Else
                ' Non-administrators cannot create items: the whole tab control and OK are
                ' disabled.
                If (Not oActApp.ActFramework.CurrentUser.Role Is oActApp.ActFramework.Roles.Role_Administrator) Then
                    Me.TabControl1.Enabled = False
                    Me.cmdOk.Enabled = False
                End If
            End If
            ' Highlights the final loaded text once more, after the edit item's URL and control
            ' states are in place.
            oSyntaxHighlighter.HighlightFieldsRTB(Me.txtURL, _ActRegion, FieldArray)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub ConfigBrowserTab_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then

            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Try
            Dim sTextBevor As String
            Dim sTextNach As String
            Dim sInsertText As String

            ' Replaces the current selection, or inserts at the caret, with a placeholder. For
            ' example, with text "a=b", caret at 2, no selection and field "Name", the before part
            ' is "a=" and the after part is "b". The result is "a={!ACT.<region>.Name}b" with the
            ' caret just after the closing brace.
            sTextBevor = txtURL.Text.Substring(0, txtURL.SelectionStart)
            sInsertText = sFieldBegin & cbFields.Text & sFieldEnd
            sTextNach = txtURL.Text.Substring(txtURL.SelectionStart + txtURL.SelectionLength, txtURL.Text.Length - (txtURL.SelectionStart + txtURL.SelectionLength))
            txtURL.Text = sTextBevor & sInsertText & sTextNach
            txtURL.SelectionStart = sTextBevor.Length + sInsertText.Length
            txtURL.SelectionLength = 0
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdNext1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext1.LinkClicked
        ' Moves to the next wizard page; the link is assumed to sit on a page that has a following
        ' one.
        Me.TabControl1.SelectedIndex = Me.TabControl1.SelectedIndex + 1
    End Sub

    Private Sub cmdNext2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext2.LinkClicked
        Me.TabControl1.SelectedIndex = Me.TabControl1.SelectedIndex + 1
    End Sub

    Private Sub cmdAutoformat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoformat.Click
        Try
            Dim sText As String
            Dim i As Integer

            sText = String.Empty
            For i = 0 To txtURL.Lines.Length - 1
                sText = sText.Trim & txtURL.Lines(i).Trim
            Next

            If sText.IndexOf("?") >= 0 Then
                sText = sText.Insert(sText.IndexOf("?") + 1, vbNewLine)
            End If
            sText = sText.Replace("&", "&" & vbNewLine)

            ' Assigning the text raises TextChanged, so highlighting is reapplied without an
            ' explicit call.
            txtURL.Text = sText
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub txtURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged
        Try
            ' Runs on every edit, including text set programmatically by load, insert and
            ' autoformat.
            oSyntaxHighlighter.HighlightFieldsRTB(Me.txtURL, _ActRegion, FieldArray)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region "Events"

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        ' Copy and cut act only on a non-empty selection, matching the enabled state set when the
        ' menu opens.
        If txtURL.SelectionLength > 0 Then
            txtURL.Copy()
        End If
    End Sub
    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        If txtURL.SelectionLength > 0 Then
            txtURL.Cut()
        End If
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        If Clipboard.ContainsText Then
            txtURL.Paste()
        End If
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        If txtURL.SelectionLength > 0 Then
            ' Assigning empty RTF to the selection deletes it without touching the clipboard.
            txtURL.SelectedRtf = ""
        End If
    End Sub

    Private Sub mnuUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click
        If txtURL.CanUndo Then
            txtURL.Undo()
        End If
    End Sub

    Private Sub mnuRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRedo.Click
        If txtURL.CanRedo Then
            txtURL.Redo()
        End If
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSelectAll.Click
        txtURL.SelectAll()
    End Sub

    Private Sub ctxURLEditior_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ctxURLEditior.Opening
        'freischalten oder sperr je nach aktueller Aktion ob Undo und Redo möglich ist oder nicht!
        mnuPaste.Enabled = Clipboard.ContainsText
        ' Recomputed each time the menu opens, so items reflect the current selection, clipboard
        ' and undo history.
        mnuCopy.Enabled = txtURL.SelectionLength > 0
        mnuCut.Enabled = txtURL.SelectionLength > 0
        mnuDelete.Enabled = txtURL.SelectionLength > 0
        mnuUndo.Enabled = txtURL.CanUndo
        mnuRedo.Enabled = txtURL.CanRedo
    End Sub
#End Region

    Public Sub New()
        InitializeComponent()
        ' The designer text of this option is a format string whose placeholder receives a module
        ' display name.
        Me.optRefreshOnlyPage.Text = String.Format(Me.optRefreshOnlyPage.Text, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.KundenInfo))
        MSGlobal.InsertDisplayName(MSGlobal.enmModule.BrowserTab, Me)
    End Sub
End Class
