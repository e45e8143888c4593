' A design-time property editor that sets a Size by resizing a modal dialog: the dialog is sized
' so its inner panel matches the current value, and on OK the panel's size becomes the new value.
Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Drawing.Design

Friend Class AutoDataFormSizeEditor
    Inherits UITypeEditor

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' IWindowsFormsEditorService abrufen, um den Editor anzuzeigen.
        Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        ' Without the editor service no dialog can be shown, so the value is returned unchanged.
        If editorService Is Nothing Then
            Return value
        End If

        ' Erstellt eine Instanz des Formulars
        Dim frm As New AutoData3Form
        Dim oRes As New clRes("locStrings")
        frm.Text = oRes.GetText(clRes.enmResText.GroeßeEinstellen)
        frm.FormBorderStyle = FormBorderStyle.Sizable
        frm.StartPosition = FormStartPosition.CenterParent

        ' The gap between the form's size and the panel's size is added to the minimum, so the
        ' minimum still holds once the form's frame and other non-panel areas are counted.
        frm.MinimumSize = New System.Drawing.Size(frm.MinimumSize.Width + (frm.Size.Width - frm.PanelForm.Size.Width), _
                                                  frm.MinimumSize.Height + (frm.Size.Height - frm.PanelForm.Size.Height))

        ' Adds the same gap, e.g. form width 300 and panel width 280 with a value width of 400
        ' give a form width of 420.
        frm.Width = CType(value, System.Drawing.Size).Width + (frm.Size.Width - frm.PanelForm.Size.Width)
        frm.Height = CType(value, System.Drawing.Size).Height + (frm.Size.Height - frm.PanelForm.Size.Height)

        Try
            ' Zeigt das Formular modal an
            Dim result As DialogResult = editorService.ShowDialog(frm)

            ' Die neue Größe zurückgeben, wenn der Benutzer mit OK bestätigt hat
            If result = DialogResult.OK Then
                Return frm.PanelForm.Size
            End If
        Finally
            ' The form is disposed on every path: OK, cancel or exception.
            frm.Dispose()
        End Try
        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' Modalen Editor über die Schaltfläche rechts in der Eigenschaft anzeigen
        Return UITypeEditorEditStyle.Modal
    End Function
End Class
