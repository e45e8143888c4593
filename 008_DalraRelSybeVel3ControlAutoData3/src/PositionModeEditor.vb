' Lets a designer pick a position mode in a modal dialog of option buttons. The incoming property
' value selects the matching button, the form is shown through the designer's editor service, and
' on OK the first checked button is turned back into an integer mode value. On cancel, or when no
' service is available, the value passes through unchanged.
Option Explicit On

Imports System.Drawing.Design

''' <summary>
''' Property-grid editor that shows PositionModeForm for an enmPositionMode property.
''' </summary>
Friend Class PositionModeEditor
    Inherits UITypeEditor

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
        ByVal provider As System.IServiceProvider, _
        ByVal value As Object) As Object

        ' The editor service is only present while a designer host supplies it.
        Dim edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService _
            = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), _
                System.Windows.Forms.Design.IWindowsFormsEditorService)

        ' Without a host there is nothing to show the dialog on, so the value is returned
        ' untouched.
        If (edSvc Is Nothing) Then
            Return value
        End If

        ' The Using block disposes the form on every return path below.
        Using ctrl As New PositionModeForm


        Dim objDialogResult As System.Windows.Forms.DialogResult

        ' A value matching no case checks no button here, so the form's own default selection
        ' stays.
        Select Case value
            Case enmPositionMode.CenterParent
                ctrl.optCenterParent.Checked = True

            Case enmPositionMode.UntenNachRechts
                ctrl.opt1.Checked = True

            Case enmPositionMode.UntenNachLinks
                ctrl.opt2.Checked = True

            Case enmPositionMode.LinksNachUnten
                ctrl.opt3.Checked = True

            Case enmPositionMode.LinksNachOben
                ctrl.opt4.Checked = True

            Case enmPositionMode.ObenNachLinks
                ctrl.opt5.Checked = True

            Case enmPositionMode.ObenNachRechts
                ctrl.opt6.Checked = True

            Case enmPositionMode.RechtssNachOben
                ctrl.opt7.Checked = True

            Case enmPositionMode.RechtsNachUnten
                ctrl.opt8.Checked = True

        End Select


        ' This call blocks until the user closes the form.
        objDialogResult = edSvc.ShowDialog(ctrl)


        If objDialogResult = System.Windows.Forms.DialogResult.OK Then


            ' The checks run in order and the first checked button wins. A boxed Integer is
            ' returned, not the enum.
            If ctrl.optCenterParent.Checked Then
                Return CInt(enmPositionMode.CenterParent)
            End If

            If ctrl.opt1.Checked Then
                Return CInt(enmPositionMode.UntenNachRechts)
            End If

            If ctrl.opt2.Checked Then
                Return CInt(enmPositionMode.UntenNachLinks)
            End If


            If ctrl.opt3.Checked Then
                Return CInt(enmPositionMode.LinksNachUnten)
            End If

            If ctrl.opt4.Checked Then
                Return CInt(enmPositionMode.LinksNachOben)
            End If

            If ctrl.opt5.Checked Then
                Return CInt(enmPositionMode.ObenNachLinks)
            End If

            If ctrl.opt6.Checked Then
                Return CInt(enmPositionMode.ObenNachRechts)
            End If

            If ctrl.opt7.Checked Then
                Return CInt(enmPositionMode.RechtssNachOben)
            End If

            If ctrl.opt8.Checked Then
                Return CInt(enmPositionMode.RechtsNachUnten)
            End If

        Else

            ' Cancel or any other result keeps the original value.
            Return value

        End If

        ' This is reached after OK only if no option is checked.
        Return value

        End Using

    End Function

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
        'So erzeugen wir den Button in der Property im Eigenschaftenfenster
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

End Class
