' Shows the entries of one Act framework pick list whose values have the form search word, "=",
' item, and lets the user add, rename and delete them. The list view lvListe holds only the item
' part, and each change is written to the pick list through UpdatePickList before the list view is
' changed to match. A three-state mode switches between browsing, where OK, Cancel, Add, Edit and
' Delete are available, and editing, where txtEdit is writable and only the edit OK and Cancel
' buttons show. Callers must set m_ACTApp, sSuchWort, sPickList and m_res before showing the form,
' because the handlers dereference them directly.
Imports Act.Framework.PickLists
Public Class AutoData3Form
    Inherits System.Windows.Forms.Form

    Private Enum enmFormMode
        Standard
        Add
        Edit
    End Enum

    Friend m_ACTApp As Act.UI.ActApplication
    ''' <summary>
    ''' Prefix joined with "=" to each item to build the stored pick list text, so "Ort" and
    ''' "Berlin" are stored as "Ort=Berlin".
    ''' </summary>
    Friend sSuchWort As String
    ''' <summary>
    ''' Name of the pick list; it is looked up again on every add and remove instead of being
    ''' cached.
    ''' </summary>
    Friend sPickList As String

    Friend m_res As clRes

    ''' <summary>
    ''' Current mode; the key handler and setEditEnter branch on it, and only setFormMode assigns
    ''' it.
    ''' </summary>
    Dim FormMode As enmFormMode

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Windows Form Designer generated code "

    Private Sub lvListe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvListe.SelectedIndexChanged
        refreshButtons()
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditAdd.Click
        setFormMode(enmFormMode.Add)
    End Sub
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditEdit.Click
        setFormMode(enmFormMode.Edit)
    End Sub
    Private Sub txtEdit_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEdit.LostFocus

    End Sub
    ''' <summary>
    ''' Enter and Escape are handled here in Add and Edit mode because setFormMode clears
    ''' AcceptButton and CancelButton there. In Standard mode F2 starts editing only when a
    ''' selection has enabled the Edit button.
    ''' </summary>
    Private Sub AutoData3Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If FormMode = enmFormMode.Add Or FormMode = enmFormMode.Edit Then
            Select Case e.KeyCode
                Case Keys.Escape
                    setEditCancel()
                Case Keys.Enter
                    setEditEnter()
            End Select
        Else
            Select Case e.KeyCode
                Case Keys.F2
                    If Me.cmdEditEdit.Enabled = True Then setFormMode(enmFormMode.Edit)
            End Select
        End If
    End Sub

    Private Sub cmdEditOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditOK.Click
        setEditEnter()
    End Sub

    Private Sub cmdEditCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditCancel.Click
        setEditCancel()
    End Sub
    ''' <summary>
    ''' Validation runs before the mode switch, so a rejected entry leaves the form in Add or Edit
    ''' mode with the typed text kept. In Edit mode the old entry is removed before the new one is
    ''' added; renaming "A" to "A" fails because the selected row still holds "A".
    ''' </summary>
    Public Sub setEditEnter()
        Select Case FormMode
            Case enmFormMode.Add
                If checkItem(txtEdit.Text) = True Then
                    setFormMode(enmFormMode.Standard)
                    addTolist(txtEdit.Text)
                    refreshButtons()
                End If

            Case enmFormMode.Edit
                If checkItem(txtEdit.Text) = True Then
                    If Me.lvListe.SelectedItems.Count <> 0 Then
                        setFormMode(enmFormMode.Standard)
                        removeFromList(Me.lvListe.SelectedItems(0))
                        addTolist(txtEdit.Text)
                        refreshButtons()
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' refreshButtons puts the selected item's text back into txtEdit, which discards the typed
    ''' text.
    ''' </summary>
    Public Sub setEditCancel()
        setFormMode(enmFormMode.Standard)
        refreshButtons()
    End Sub
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditDel.Click
        Dim Item As Windows.Forms.ListViewItem
        Dim Answer As MsgBoxResult
        If Me.lvListe.SelectedItems.Count <> 0 Then
            ' The confirmation text includes the selected item, and removal happens only on Yes.
            Answer = MsgBox(m_res.GetText(clRes.enmResText.EintragEntfernen, Me.lvListe.SelectedItems(0).Text), MsgBoxStyle.YesNo)
            If Answer = MsgBoxResult.Yes Then
                Item = Me.lvListe.SelectedItems(0)
                removeFromList(Item)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False with a message box when the text already appears as a row in lvListe, or when
    ''' the stored form is longer than 64 characters. Example: with sSuchWort "Ort" the prefix
    ''' "Ort=" takes 4 characters, so items of up to 60 characters pass and 61 fail.
    ''' </summary>
    Public Function checkItem(ByVal sItem As String) As Boolean
        Dim i As Integer
        Dim sHead As String

        For i = 0 To Me.lvListe.Items.Count - 1
            If Me.lvListe.Items(i).Text = sItem Then
                MsgBox(m_res.GetText(clRes.enmResText.EintragVorhanden, sItem) & vbNewLine & m_res.GetText(clRes.enmResText.VorgangAbgebrochen))
                Return False
            End If
        Next

        sHead = sSuchWort & "=" & sItem

        ' Length is measured on the combined text, so a longer search word leaves less room for
        ' the item.
        If sHead.Length > 64 Then
            MsgBox(m_res.GetText(clRes.enmResText.EintragZuLang) & vbNewLine & m_res.GetText(clRes.enmResText.VorgangAbgebrochen))
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Checks the item again even after setEditEnter has already done so. The pick list is updated
    ''' and saved first; the list view row is added only after that succeeds, and it becomes the
    ''' only selected row.
    ''' </summary>
    Public Sub addTolist(ByVal sItem As String)
        If checkItem(sItem) = False Then Exit Sub

        Dim sHead As String
        Dim plList As Act.Framework.PickLists.PickList
        Dim plItem As Act.Framework.PickLists.PickListItem

        sHead = sSuchWort & "=" & sItem
        plList = m_ACTApp.ActFramework.PickLists.GetPickList(Me.sPickList)
        If plList Is Nothing Then
            MsgBox(m_res.GetText(clRes.enmResText.PicklistNichtGefunden, sPickList) & vbNewLine & m_res.GetText(clRes.enmResText.VorgangAbgebrochen))
            Exit Sub
        End If

        ' Items are created as plain text entries holding the combined prefix and item.
        plItem = New PickListItem(sHead, PickListType.PickText)
        plList.Items.Add(plItem)
        m_ACTApp.ActFramework.PickLists.UpdatePickList(plList)

        lvListe.SelectedItems.Clear()
        lvListe.Items.Add(sItem).Selected = True
    End Sub
    ''' <summary>
    ''' Finds the stored entry by rebuilding the combined text from the row. If no matching pick
    ''' list entry exists, the row is still removed from the list view. If the pick list itself is
    ''' missing, neither the pick list nor the row is changed.
    ''' </summary>
    Public Sub removeFromList(ByRef Item As Windows.Forms.ListViewItem)
        Dim plList As Act.Framework.PickLists.PickList
        Dim plItem As Act.Framework.PickLists.PickListItem
        Dim sKey As String

        plList = m_ACTApp.ActFramework.PickLists.GetPickList(sPickList)
        If plList Is Nothing Then
            MsgBox(m_res.GetText(clRes.enmResText.PicklistNichtGefunden, sPickList) & vbNewLine & m_res.GetText(clRes.enmResText.VorgangAbgebrochen))
            Exit Sub
        End If

        If Item Is Nothing Then Exit Sub
        sKey = Item.Text

        plItem = plList.Items.FindByStringValue(sSuchWort & "=" & sKey, True)
        If plItem IsNot Nothing Then
            plList.Items.Remove(plItem)
            m_ACTApp.ActFramework.PickLists.UpdatePickList(plList)
        End If
        lvListe.Items.Remove(Item)
    End Sub

    ' Anfang Sonderoutinen
    Private Sub picBanner_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBanner.MouseHover
        ' ilBanner must hold at least three images: index 0 is the normal image, 1 is shown on
        ' hover and 2 while the mouse button is pressed.
        Me.picBanner.Image = ilBanner.Images(1)
    End Sub
    Private Sub picBanner_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBanner.MouseLeave
        Me.picBanner.Image = ilBanner.Images(0)
    End Sub
    Private Sub picBanner_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBanner.MouseDown
        Me.picBanner.Image = ilBanner.Images(2)
    End Sub
    Private Sub picBanner_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picBanner.MouseUp
        Me.picBanner.Image = ilBanner.Images(0)
    End Sub
    ''' <summary>
    ''' A row that the caller preselected before showing the form is scrolled into view and focused.
    ''' After that the form starts in Standard mode and the buttons are set from the selection.
    ''' </summary>
    Private Sub frmAutoData3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lvListe.Focus()
        If Me.lvListe.SelectedIndices IsNot Nothing AndAlso Me.lvListe.SelectedIndices.Count > 0 Then
            Me.lvListe.EnsureVisible(Me.lvListe.SelectedIndices(0))
            Me.lvListe.Items.Item(Me.lvListe.SelectedIndices(0)).Focused = True
        End If
        setFormMode(enmFormMode.Standard)
        refreshButtons()
    End Sub
#End Region

#Region " local Sub's and Function's "
    ''' <summary>
    ''' Disabling lvListe while editing stops selection changes, which would otherwise overwrite
    ''' txtEdit through refreshButtons. Add clears txtEdit, while Edit keeps the selected item's
    ''' text that refreshButtons placed there.
    ''' </summary>
    Private Sub setFormMode(ByVal newFormMode As enmFormMode)
        Select Case newFormMode
            Case enmFormMode.Standard
                Me.AcceptButton = Me.cmdOK
                Me.CancelButton = Me.cmdCancel
                Me.FormMode = enmFormMode.Standard
                Me.txtEdit.ReadOnly = True
                Me.cmdOK.Enabled = True
                Me.cmdCancel.Enabled = True
                Me.lvListe.Enabled = True

                Me.cmdEditOK.Visible = False
                Me.cmdEditCancel.Visible = False
                Me.cmdEditAdd.Visible = True
                Me.cmdEditEdit.Visible = True
                Me.cmdEditDel.Visible = True


            Case enmFormMode.Add
                ' Clearing these buttons lets Enter and Escape reach the form's KeyDown handler
                ' instead of closing the dialog.
                Me.AcceptButton = Nothing
                Me.CancelButton = Nothing
                Me.FormMode = enmFormMode.Add
                Me.txtEdit.Text = ""
                Me.txtEdit.ReadOnly = False
                Me.txtEdit.Focus()
                Me.cmdOK.Enabled = False
                Me.cmdCancel.Enabled = False
                Me.lvListe.Enabled = False

                Me.cmdEditOK.Visible = True
                Me.cmdEditCancel.Visible = True
                Me.cmdEditAdd.Visible = False
                Me.cmdEditEdit.Visible = False
                Me.cmdEditDel.Visible = False
            Case enmFormMode.Edit
                Me.AcceptButton = Nothing
                Me.CancelButton = Nothing
                Me.FormMode = enmFormMode.Edit
                Me.txtEdit.ReadOnly = False
                Me.txtEdit.Focus()
                Me.cmdOK.Enabled = False
                Me.cmdCancel.Enabled = False
                Me.lvListe.Enabled = False

                Me.cmdEditOK.Visible = True
                Me.cmdEditCancel.Visible = True
                Me.cmdEditAdd.Visible = False
                Me.cmdEditEdit.Visible = False
                Me.cmdEditDel.Visible = False
        End Select

    End Sub
    ''' <summary>
    ''' Delete and Edit are enabled only when a row is selected. The first selected row's text is
    ''' copied into txtEdit to serve as the starting value for Edit.
    ''' </summary>
    Private Sub refreshButtons()
        If Me.lvListe.SelectedItems.Count <> 0 Then
            Me.txtEdit.Text = Me.lvListe.SelectedItems(0).Text
            Me.cmdEditDel.Enabled = True
            Me.cmdEditEdit.Enabled = True
        Else
            Me.cmdEditDel.Enabled = False
            Me.cmdEditEdit.Enabled = False
        End If
    End Sub


#End Region

    ''' <summary>
    ''' cmdOK is enabled only in Standard mode, so a double click accepts the dialog only while no
    ''' edit is open.
    ''' </summary>
    Private Sub lvListe_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvListe.DoubleClick
        If Me.cmdOK.Enabled = True Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
