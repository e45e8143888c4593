Namespace Patch
    ''' <summary>
    ''' Edits an AutoData patch in a property grid; OK and Cancel close it.
    ''' </summary>
    Public Class FormAutoDataPatch
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The grid writes edits straight into the patch passed in, so they reach the caller
        ''' whichever button closes the form.
        ''' </summary>
        Public ReadOnly PropertyGrid As New System.Windows.Forms.PropertyGrid
        Private ReadOnly m_oACTPatcher As PatchManager

        Public Sub New(ByVal ACTPatcher As PatchManager, ByVal oPatch As AutoDataPatchItem)
            m_oACTPatcher = ACTPatcher
            Text = ResPatchManager.txtAutoDataPatch
            Size = New Size(420, 460)
            StartPosition = FormStartPosition.CenterParent
            ' Right-to-left flow puts the first button added, Cancel, at the right edge with OK to
            ' its left.
            Dim oButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim cmdCancel As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
            Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            oButtons.Controls.AddRange(New Control() {cmdCancel, cmdOK})
            PropertyGrid.Dock = DockStyle.Fill
            PropertyGrid.SelectedObject = oPatch
            ' Docking lays out the last-added control first, so the bottom panel takes its strip
            ' before the grid fills the rest.
            Controls.Add(PropertyGrid)
            Controls.Add(oButtons)
            AcceptButton = cmdOK
            CancelButton = cmdCancel
        End Sub
    End Class
End Namespace
