' Lets a property be edited in two modal steps: first a region dialog picks contact, group or
' company, which sets the mode of a field selection dialog shown next. Only when both dialogs end
' with OK does the result replace the property, as the selected list items joined with semicolons.
' Any cancel, or no chosen region, returns the incoming value unchanged.
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.ComponentModel


Friend Class TargetFieldSelectionEditor
    Inherits UITypeEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim edSvc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        ' With no editor service no dialog can be shown, so the value stays as it was.
        If edSvc Is Nothing Then
            Return value
        End If
        Using frmSelect As New TargetFieldSelectionForm
        Dim lResult As System.Windows.Forms.DialogResult

        frmSelect.Value = value

        Using fRegionForm As New RegionSelectionForm
        Dim dRegion As System.Windows.Forms.DialogResult
        Dim lText As String
        Dim lValue As Object

        dRegion = edSvc.ShowDialog(fRegionForm)

        If dRegion = Windows.Forms.DialogResult.OK Then
            If fRegionForm.optContact.Checked Then
                frmSelect.lFormularMode = enmRegion.Contact
            ElseIf fRegionForm.optGroup.Checked Then
                frmSelect.lFormularMode = enmRegion.Group

            ElseIf fRegionForm.optCompany.Checked Then
                frmSelect.lFormularMode = enmRegion.Company
            Else
                ' No region option checked means no mode for the field form, so it is never shown.
                Return value
            End If
            lResult = edSvc.ShowDialog(frmSelect)

            If lResult = Windows.Forms.DialogResult.OK Then

                'Ergebnis des Dialogfeldes übernehmen
                lText = ""
                For Each lValue In frmSelect.ListSelected.Items
                    lText &= CStr(lValue) & ";"
                Next
                ' Items "A" and "B" build "A;B;", which trims to "A;B"; an empty list gives "".
                lText = lText.TrimEnd(CChar(";"))

                Return lText
            Else
                Return value
            End If
        Else
            Return value

        End If
        End Using
        End Using


    End Function
    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        ' Modal makes the property grid offer a button that opens EditValue.
        Return UITypeEditorEditStyle.Modal
    End Function



End Class
