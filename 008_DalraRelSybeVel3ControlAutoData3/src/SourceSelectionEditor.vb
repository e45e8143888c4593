' Lets a property grid edit a value through two dialogs in turn: a region choice that sets the
' source form's mode, then the source form itself. The value changes only when both dialogs return
' OK.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing.Design


Class SourceSelectionEditor
    Inherits UITypeEditor
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        ' Without the editor service no dialog can be shown, so the value passes through
        ' unchanged.
        If edSvc Is Nothing Then Return value

        Using theEditor As New SourceSelectionForm
        theEditor.Value = value


        Using fRegionForm As New RegionSelectionForm
        Dim dRegion As DialogResult
        Dim d As DialogResult


        dRegion = edSvc.ShowDialog(fRegionForm)
        If dRegion = Windows.Forms.DialogResult.OK Then

            ' Options are tested in order; if none is checked, the edit is abandoned.
            If fRegionForm.optContact.Checked = True Then
                theEditor.lFormularMode = enmRegion.Contact
            ElseIf fRegionForm.optGroup.Checked Then
                theEditor.lFormularMode = enmRegion.Group
            ElseIf fRegionForm.optCompany.Checked Then
                theEditor.lFormularMode = enmRegion.Company
            Else
                Return value
            End If

            d = edSvc.ShowDialog(theEditor)
            If d = Windows.Forms.DialogResult.OK Then
                ' Only carriage returns and line feeds at both ends are trimmed, so "abc" & vbCrLf
                ' becomes "abc" while inner line breaks stay.
                Return theEditor.txtCode.Text.Trim(Chr(13), Chr(10))
            Else
                Return value
            End If
        End If
        End Using
        End Using

        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
End Class
