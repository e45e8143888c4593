''' <summary>
''' The window shown while TipTap starts and reloads: product name, a progress bar and the current
''' step. It has no task bar entry (and does not stay on top, so that messages of the start show).
''' </summary>
Public Class FormSplashScreen
    Inherits System.Windows.Forms.Form

    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Private lblProduct As System.Windows.Forms.Label
    Private lblStatus As System.Windows.Forms.Label

    Public Sub New()
        lblProduct = New Label With {.Dock = DockStyle.Top, .Height = 48, .TextAlign = ContentAlignment.MiddleCenter,
            .Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold), .Text = GlobalRes.ProductDisplayName}
        ProgressBar = New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 16}
        lblStatus = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        Me.Controls.Add(lblStatus)
        Me.Controls.Add(ProgressBar)
        Me.Controls.Add(lblProduct)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(400, 110)
        Me.Text = GlobalRes.ProductDisplayName
        Me.Icon = GlobalRes.iconTipTap
    End Sub

    ''' <summary>Shows the step and repaints at once, since the start work runs on this thread.</summary>
    Public Sub PrintStatus(ByVal Message As String)
        lblStatus.Text = Message
        Me.Refresh()
    End Sub

End Class
