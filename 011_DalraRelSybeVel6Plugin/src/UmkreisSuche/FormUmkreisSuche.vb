' Drives the radius search dialog: it shows the icon and logo on load, mirrors the kilometre
' radius as miles, and validates the ZIP, country and radius inputs. When focus leaves a field,
' the ZIP and country checks only show or clear error icons. FormClosing reruns all three checks
' with the form as sender and stops at the first one that cancels. Only then can an OK result keep
' the dialog open.
Imports DalraRel.SybeVel6.Plugin.UmkreisSuche
Namespace UmkreisSuche
Public Class FormUmkreisSuche

    Private Sub FormUmkreisSuche_Load(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = ResUmkreisSuche.IconUmkreisSuche
        picLogo.Image = ResUmkreisSuche.Logo32_UmkreisSuche
    End Sub

    ''' <summary>
    ''' Divides kilometres by 1.609344 and formats the result with the culture's "N" pattern. For
    ''' example, 10 km gives 6.2137… miles, shown as 6.21 where two decimals are the default.
    ''' </summary>
    Private Sub numRadius_ValueChanged(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles numRadius.ValueChanged
        'Kilometers to miles as string
        lbMilesValue.Text = String.Format("{0:N}", Convert.ToDouble(numRadius.Value) / 1.609344)
    End Sub

    Private Sub numRadius_Validating(ByVal sender As Object, _
                                     ByVal e As System.ComponentModel.CancelEventArgs) Handles numRadius.Validating
        ' Unlike the ZIP and country checks, this one sets Cancel for any sender and any dialog
        ' result. During closing, an out-of-range radius therefore keeps the form open whatever
        ' button was used.
        If numRadius.Value < numRadius.Minimum Or _
           numRadius.Value > numRadius.Maximum Then
            ErrorProvider.SetError(numRadius, String.Format(ResUmkreisSuche.MsgValueMustBetweenMinAndMax, _
                                                            numRadius.Minimum, _
                                                            numRadius.Maximum))
            e.Cancel = True
        End If
    End Sub

    Private Sub txbZIP_Validating(ByVal sender As Object, _
                                  ByVal e As System.ComponentModel.CancelEventArgs) Handles txbZIP.Validating
        ' Shows the error icon, and a filled field clears it. Only the closing check of an OK
        ' sets e.Cancel, so the focus may leave the field and Cancel still closes the dialog.
        If String.IsNullOrEmpty(txbZIP.Text) Then
            ErrorProvider.SetError(txbZIP, ResUmkreisSuche.ErrMissingZIP)
            If sender Is Me AndAlso Me.DialogResult = DialogResult.OK Then e.Cancel = True
        Else
            ErrorProvider.SetError(txbZIP, String.Empty)
        End If
    End Sub

    Private Sub cbxCountry_Validating(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.CancelEventArgs) Handles cbxCountry.Validating
        If String.IsNullOrEmpty(cbxCountry.Text) Then
            ErrorProvider.SetError(cbxCountry, ResUmkreisSuche.ErrMissingCountry)
            If sender Is Me AndAlso Me.DialogResult = DialogResult.OK Then e.Cancel = True
        Else
            ErrorProvider.SetError(cbxCountry, String.Empty)
        End If
    End Sub

    Private Sub FormUmkreisSuche_FormClosing(ByVal sender As Object, _
                                             ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosingEventArgs derives from CancelEventArgs, so the validating handlers can set
        ' Cancel on it directly. Returning after the first cancel leaves the later fields
        ' unchecked and their error icons unchanged.
        txbZIP_Validating(Me, e)
        If e.Cancel Then Return
        cbxCountry_Validating(Me, e)
        If e.Cancel Then Return
        numRadius_Validating(Me, e)
        If e.Cancel Then Return
    End Sub

    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        MSGlobal.InsertDisplayName(MSGlobal.enmModule.UmkreisSuche, Me)
    End Sub

End Class
End Namespace
