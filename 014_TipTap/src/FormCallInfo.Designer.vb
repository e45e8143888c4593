<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> Partial Class FormCallInfo
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lbInfo As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCallInfo))
        Me.lbInfo = New System.Windows.Forms.Label()
        Me.TimerPopUp = New System.Windows.Forms.Timer(Me.components)
        Me.picRecordType = New System.Windows.Forms.PictureBox()
        Me.ilRecordType = New System.Windows.Forms.ImageList(Me.components)
        Me.lbTitle = New System.Windows.Forms.Label()
        Me.lbSeconds = New System.Windows.Forms.Label()
        CType(Me.picRecordType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbInfo
        '
        Me.lbInfo.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.lbInfo, "lbInfo")
        Me.lbInfo.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lbInfo.Name = "lbInfo"
        '
        'TimerPopUp
        '
        '
        'picRecordType
        '
        resources.ApplyResources(Me.picRecordType, "picRecordType")
        Me.picRecordType.Name = "picRecordType"
        Me.picRecordType.TabStop = False
        '
        'ilRecordType
        '
        Me.ilRecordType.ImageStream = CType(resources.GetObject("ilRecordType.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilRecordType.TransparentColor = System.Drawing.Color.White
        Me.ilRecordType.Images.SetKeyName(0, "322200_Unknown.png")
        Me.ilRecordType.Images.SetKeyName(1, "322001_Local.png")
        Me.ilRecordType.Images.SetKeyName(2, "322002_ACTContact.png")
        Me.ilRecordType.Images.SetKeyName(3, "322003_ACTSecondaryContact.png")
        Me.ilRecordType.Images.SetKeyName(4, "322004_ACTCompany.png")
        Me.ilRecordType.Images.SetKeyName(5, "322005_ACTGroup.png")
        '
        'lbTitle
        '
        resources.ApplyResources(Me.lbTitle, "lbTitle")
        Me.lbTitle.Name = "lbTitle"
        '
        'lbSeconds
        '
        resources.ApplyResources(Me.lbSeconds, "lbSeconds")
        Me.lbSeconds.Name = "lbSeconds"
        '
        'FormCallInfo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.lbSeconds)
        Me.Controls.Add(Me.lbTitle)
        Me.Controls.Add(Me.picRecordType)
        Me.Controls.Add(Me.lbInfo)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCallInfo"
        Me.ShowInTaskbar = False
        CType(Me.picRecordType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimerPopUp As System.Windows.Forms.Timer
    Friend WithEvents picRecordType As System.Windows.Forms.PictureBox
    Friend WithEvents ilRecordType As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lbTitle As System.Windows.Forms.Label
    Friend WithEvents lbSeconds As System.Windows.Forms.Label
End Class
