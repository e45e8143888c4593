''' <summary>
''' Closes the dialog when the OK button is clicked, without passing back any result.
''' </summary>
Public Class DataView

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

End Class
