<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatusForm2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StatusForm2))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.progressBar1 = New System.Windows.Forms.ProgressBar
        Me.gbBorder = New System.Windows.Forms.GroupBox
        Me.lblInfo3 = New System.Windows.Forms.Label
        Me.progressBar2 = New System.Windows.Forms.ProgressBar
        Me.picIcon = New System.Windows.Forms.PictureBox
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblInfo2 = New System.Windows.Forms.Label
        Me.lblInfo1 = New System.Windows.Forms.Label
        Me.StartTimer = New System.Windows.Forms.Timer(Me.components)
        Me.gbBorder.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'progressBar1
        '
        resources.ApplyResources(Me.progressBar1, "progressBar1")
        Me.progressBar1.Name = "progressBar1"
        '
        'gbBorder
        '
        Me.gbBorder.Controls.Add(Me.lblInfo3)
        Me.gbBorder.Controls.Add(Me.progressBar2)
        Me.gbBorder.Controls.Add(Me.picIcon)
        Me.gbBorder.Controls.Add(Me.lblTitle)
        Me.gbBorder.Controls.Add(Me.lblInfo2)
        Me.gbBorder.Controls.Add(Me.cmdCancel)
        Me.gbBorder.Controls.Add(Me.lblInfo1)
        Me.gbBorder.Controls.Add(Me.progressBar1)
        resources.ApplyResources(Me.gbBorder, "gbBorder")
        Me.gbBorder.Name = "gbBorder"
        Me.gbBorder.TabStop = False
        '
        'lblInfo3
        '
        resources.ApplyResources(Me.lblInfo3, "lblInfo3")
        Me.lblInfo3.Name = "lblInfo3"
        '
        'progressBar2
        '
        resources.ApplyResources(Me.progressBar2, "progressBar2")
        Me.progressBar2.Name = "progressBar2"
        '
        'picIcon
        '
        resources.ApplyResources(Me.picIcon, "picIcon")
        Me.picIcon.Name = "picIcon"
        Me.picIcon.TabStop = False
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Name = "lblTitle"
        '
        'lblInfo2
        '
        resources.ApplyResources(Me.lblInfo2, "lblInfo2")
        Me.lblInfo2.Name = "lblInfo2"
        '
        'lblInfo1
        '
        resources.ApplyResources(Me.lblInfo1, "lblInfo1")
        Me.lblInfo1.Name = "lblInfo1"
        '
        'StartTimer
        '
        Me.StartTimer.Interval = 1
        '
        'StatusForm2
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.gbBorder)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StatusForm2"
        Me.ShowInTaskbar = False
        Me.gbBorder.ResumeLayout(False)
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents progressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents gbBorder As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfo2 As System.Windows.Forms.Label
    Friend WithEvents lblInfo1 As System.Windows.Forms.Label
    Friend WithEvents StartTimer As System.Windows.Forms.Timer
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblInfo3 As System.Windows.Forms.Label
    Friend WithEvents progressBar2 As System.Windows.Forms.ProgressBar
End Class
