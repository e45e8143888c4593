Partial Class FormInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lbProdukt As System.Windows.Forms.Label
    Friend WithEvents lbCopyright As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents txbVersion As System.Windows.Forms.TextBox
    Friend WithEvents cmdSearchForUpdates As System.Windows.Forms.Button
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents grpRegistrierung As System.Windows.Forms.GroupBox
    Friend WithEvents lvRegistrierung As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents grpProgrammdetails As System.Windows.Forms.GroupBox
    Friend WithEvents lvProgramDetails As System.Windows.Forms.ListView
    Friend WithEvents clmName As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmWert As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInfo))
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.lbProdukt = New System.Windows.Forms.Label()
    Me.lbCopyright = New System.Windows.Forms.Label()
    Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.cmdSearchForUpdates = New System.Windows.Forms.Button()
    Me.txbVersion = New System.Windows.Forms.TextBox()
    Me.PanelMain = New System.Windows.Forms.Panel()
    Me.PanelBottom = New System.Windows.Forms.Panel()
    Me.grpProgrammdetails = New System.Windows.Forms.GroupBox()
    Me.lvProgramDetails = New System.Windows.Forms.ListView()
    Me.clmName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.clmWert = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
    Me.Splitter1 = New System.Windows.Forms.Splitter()
    Me.PanelTop = New System.Windows.Forms.Panel()
    Me.grpRegistrierung = New System.Windows.Forms.GroupBox()
    Me.lvRegistrierung = New System.Windows.Forms.ListView()
    Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
    Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
    Me.PanelMain.SuspendLayout()
    Me.PanelBottom.SuspendLayout()
    Me.grpProgrammdetails.SuspendLayout()
    Me.PanelTop.SuspendLayout()
    Me.grpRegistrierung.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdOK
    '
    resources.ApplyResources(Me.cmdOK, "cmdOK")
    Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.cmdOK.Name = "cmdOK"
    '
    'lbProdukt
    '
    Me.lbProdukt.FlatStyle = System.Windows.Forms.FlatStyle.System
    resources.ApplyResources(Me.lbProdukt, "lbProdukt")
    Me.lbProdukt.Name = "lbProdukt"
    '
    'lbCopyright
    '
    resources.ApplyResources(Me.lbCopyright, "lbCopyright")
    Me.lbCopyright.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.lbCopyright.Name = "lbCopyright"
    '
    'ToolTip
    '
    Me.ToolTip.AutoPopDelay = 10000
    Me.ToolTip.InitialDelay = 500
    Me.ToolTip.ReshowDelay = 100
    '
    'cmdSearchForUpdates
    '
    resources.ApplyResources(Me.cmdSearchForUpdates, "cmdSearchForUpdates")
    Me.cmdSearchForUpdates.Name = "cmdSearchForUpdates"
    Me.ToolTip.SetToolTip(Me.cmdSearchForUpdates, resources.GetString("cmdSearchForUpdates.ToolTip"))
    '
    'txbVersion
    '
    resources.ApplyResources(Me.txbVersion, "txbVersion")
    Me.txbVersion.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.txbVersion.Name = "txbVersion"
    Me.txbVersion.ReadOnly = True
    '
    'PanelMain
    '
    resources.ApplyResources(Me.PanelMain, "PanelMain")
    Me.PanelMain.Controls.Add(Me.PanelBottom)
    Me.PanelMain.Controls.Add(Me.Splitter1)
    Me.PanelMain.Controls.Add(Me.PanelTop)
    Me.PanelMain.Name = "PanelMain"
    '
    'PanelBottom
    '
    Me.PanelBottom.Controls.Add(Me.grpProgrammdetails)
    resources.ApplyResources(Me.PanelBottom, "PanelBottom")
    Me.PanelBottom.Name = "PanelBottom"
    '
    'grpProgrammdetails
    '
    Me.grpProgrammdetails.Controls.Add(Me.lvProgramDetails)
    resources.ApplyResources(Me.grpProgrammdetails, "grpProgrammdetails")
    Me.grpProgrammdetails.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpProgrammdetails.Name = "grpProgrammdetails"
    Me.grpProgrammdetails.TabStop = False
    '
    'lvProgramDetails
    '
    Me.lvProgramDetails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmName, Me.clmWert})
    resources.ApplyResources(Me.lvProgramDetails, "lvProgramDetails")
    Me.lvProgramDetails.FullRowSelect = True
    Me.lvProgramDetails.GridLines = True
    Me.lvProgramDetails.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lvProgramDetails.HoverSelection = True
    Me.lvProgramDetails.MultiSelect = False
    Me.lvProgramDetails.Name = "lvProgramDetails"
    Me.lvProgramDetails.UseCompatibleStateImageBehavior = False
    Me.lvProgramDetails.View = System.Windows.Forms.View.Details
    '
    'clmName
    '
    resources.ApplyResources(Me.clmName, "clmName")
    '
    'clmWert
    '
    resources.ApplyResources(Me.clmWert, "clmWert")
    '
    'Splitter1
    '
    Me.Splitter1.BackColor = System.Drawing.SystemColors.Highlight
    resources.ApplyResources(Me.Splitter1, "Splitter1")
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.TabStop = False
    '
    'PanelTop
    '
    Me.PanelTop.Controls.Add(Me.grpRegistrierung)
    resources.ApplyResources(Me.PanelTop, "PanelTop")
    Me.PanelTop.Name = "PanelTop"
    '
    'grpRegistrierung
    '
    Me.grpRegistrierung.Controls.Add(Me.lvRegistrierung)
    resources.ApplyResources(Me.grpRegistrierung, "grpRegistrierung")
    Me.grpRegistrierung.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.grpRegistrierung.Name = "grpRegistrierung"
    Me.grpRegistrierung.TabStop = False
    '
    'lvRegistrierung
    '
    Me.lvRegistrierung.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
    resources.ApplyResources(Me.lvRegistrierung, "lvRegistrierung")
    Me.lvRegistrierung.FullRowSelect = True
    Me.lvRegistrierung.GridLines = True
    Me.lvRegistrierung.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lvRegistrierung.HoverSelection = True
    Me.lvRegistrierung.MultiSelect = False
    Me.lvRegistrierung.Name = "lvRegistrierung"
    Me.lvRegistrierung.UseCompatibleStateImageBehavior = False
    Me.lvRegistrierung.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
    '
    'ColumnHeader2
    '
    resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
    '
    'FormInfo
    '
    Me.AcceptButton = Me.cmdOK
    resources.ApplyResources(Me, "$this")
    Me.CancelButton = Me.cmdOK
    Me.Controls.Add(Me.PanelMain)
    Me.Controls.Add(Me.cmdSearchForUpdates)
    Me.Controls.Add(Me.txbVersion)
    Me.Controls.Add(Me.lbCopyright)
    Me.Controls.Add(Me.lbProdukt)
    Me.Controls.Add(Me.cmdOK)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FormInfo"
    Me.ShowInTaskbar = False
    Me.PanelMain.ResumeLayout(False)
    Me.PanelBottom.ResumeLayout(False)
    Me.grpProgrammdetails.ResumeLayout(False)
    Me.PanelTop.ResumeLayout(False)
    Me.grpRegistrierung.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

    End Sub

End Class
