' A modal property-grid editor for a string value. It opens PickListSelectionForm with the current
' value and joins the items the user picked into one semicolon-separated string. If the editor
' service is missing or the dialog is not confirmed with OK, the original value is returned
' unchanged.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Friend Class PickListSelectionEditor
    Inherits UITypeEditor
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As [Object]) As [Object]
        Dim svc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If svc Is Nothing Then
            Return value
        End If

        Using picker As New PickListSelectionForm()
        picker.Value = CStr(value)


        Dim dlgResult As DialogResult = svc.ShowDialog(picker)
        If dlgResult = DialogResult.OK Then
            Dim objItem As Object
            Dim strResult As String = ""
            For Each objItem In picker.ListSelected.Items
                strResult &= CStr(objItem) & ";"
            Next

            ' Each item is followed by a ";", so the trailing separators are cut off. For example,
            ' items "A" and "B" build "A;B;", which becomes "A;B".
            strResult = strResult.TrimEnd(";"c)
            Return strResult
        Else
            Return value
        End If
        End Using
    End Function

    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal

    End Function 'GetEditStyle
End Class
