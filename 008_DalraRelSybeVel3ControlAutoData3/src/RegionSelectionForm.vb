''' <summary>
''' Dialog for choosing contact, group or company. Closing with OK is refused until one option is
''' checked, and double-clicking an option confirms it at once.
''' </summary>
Public Class RegionSelectionForm

  ''' <summary>
  ''' The form offers no opportunity choice; AutoDataDesigner asks for it, and it stays unchecked.
  ''' </summary>
  Friend optOpportunity As New System.Windows.Forms.RadioButton

  Private Sub RegionSelectionForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    ' Only an OK close is checked, so Cancel or the window's close button still exits with nothing
    ' chosen.
    If optContact.Checked = False And optGroup.Checked = False And optCompany.Checked = False And Me.DialogResult = DialogResult.OK Then
      With New clRes("locStrings")
        MsgBox(.GetText(clRes.enmResText.EineOptionAuswählen) + ControlChars.NewLine + .GetText(clRes.enmResText.VorgangAbgebrochen))
      End With
      e.Cancel = True
    End If
  End Sub

  Private Sub opt_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCompany.DoubleClick, _
        optContact.DoubleClick, optGroup.DoubleClick
    ' The OK result is set before Close so that the Closing handler runs its option check.
    DialogResult = DialogResult.OK
    Close()
  End Sub
End Class
