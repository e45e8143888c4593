<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigActRemote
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigActRemote))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpAllgemein = New System.Windows.Forms.TabPage
        Me.cmdNext1 = New System.Windows.Forms.LinkLabel
        Me.gbCurrentURL = New System.Windows.Forms.GroupBox
        Me.txtACTRemoteHost = New System.Windows.Forms.TextBox
        Me.gbACTRemotePort = New System.Windows.Forms.GroupBox
        Me.txtACTRemotePort = New System.Windows.Forms.TextBox
        Me.lblPortInfo = New System.Windows.Forms.Label
        Me.optACTRemoteConnectionCustom = New System.Windows.Forms.RadioButton
        Me.optACTRemoteConnectionStandard = New System.Windows.Forms.RadioButton
        Me.tpPrefManagement = New System.Windows.Forms.TabPage
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.chkGlobalPref = New System.Windows.Forms.CheckBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tpAllgemein.SuspendLayout()
        Me.gbCurrentURL.SuspendLayout()
        Me.gbACTRemotePort.SuspendLayout()
        Me.tpPrefManagement.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        resources.ApplyResources(Me.cmdOk, "cmdOk")
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.tpAllgemein)
        Me.TabControl1.Controls.Add(Me.tpPrefManagement)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'tpAllgemein
        '
        resources.ApplyResources(Me.tpAllgemein, "tpAllgemein")
        Me.tpAllgemein.Controls.Add(Me.cmdNext1)
        Me.tpAllgemein.Controls.Add(Me.gbCurrentURL)
        Me.tpAllgemein.Controls.Add(Me.gbACTRemotePort)
        Me.tpAllgemein.Name = "tpAllgemein"
        Me.tpAllgemein.UseVisualStyleBackColor = True
        '
        'cmdNext1
        '
        resources.ApplyResources(Me.cmdNext1, "cmdNext1")
        Me.cmdNext1.Name = "cmdNext1"
        Me.cmdNext1.TabStop = True
        '
        'gbCurrentURL
        '
        resources.ApplyResources(Me.gbCurrentURL, "gbCurrentURL")
        Me.gbCurrentURL.Controls.Add(Me.txtACTRemoteHost)
        Me.gbCurrentURL.Name = "gbCurrentURL"
        Me.gbCurrentURL.TabStop = False
        '
        'txtACTRemoteHost
        '
        resources.ApplyResources(Me.txtACTRemoteHost, "txtACTRemoteHost")
        Me.txtACTRemoteHost.Name = "txtACTRemoteHost"
        Me.txtACTRemoteHost.ReadOnly = True
        '
        'gbACTRemotePort
        '
        resources.ApplyResources(Me.gbACTRemotePort, "gbACTRemotePort")
        Me.gbACTRemotePort.Controls.Add(Me.txtACTRemotePort)
        Me.gbACTRemotePort.Controls.Add(Me.lblPortInfo)
        Me.gbACTRemotePort.Controls.Add(Me.optACTRemoteConnectionCustom)
        Me.gbACTRemotePort.Controls.Add(Me.optACTRemoteConnectionStandard)
        Me.gbACTRemotePort.Name = "gbACTRemotePort"
        Me.gbACTRemotePort.TabStop = False
        '
        'txtACTRemotePort
        '
        resources.ApplyResources(Me.txtACTRemotePort, "txtACTRemotePort")
        Me.txtACTRemotePort.Name = "txtACTRemotePort"
        '
        'lblPortInfo
        '
        resources.ApplyResources(Me.lblPortInfo, "lblPortInfo")
        Me.lblPortInfo.Name = "lblPortInfo"
        '
        'optACTRemoteConnectionCustom
        '
        resources.ApplyResources(Me.optACTRemoteConnectionCustom, "optACTRemoteConnectionCustom")
        Me.optACTRemoteConnectionCustom.Name = "optACTRemoteConnectionCustom"
        '
        'optACTRemoteConnectionStandard
        '
        Me.optACTRemoteConnectionStandard.CausesValidation = False
        resources.ApplyResources(Me.optACTRemoteConnectionStandard, "optACTRemoteConnectionStandard")
        Me.optACTRemoteConnectionStandard.Name = "optACTRemoteConnectionStandard"
        '
        'tpPrefManagement
        '
        Me.tpPrefManagement.Controls.Add(Me.GroupBox9)
        resources.ApplyResources(Me.tpPrefManagement, "tpPrefManagement")
        Me.tpPrefManagement.Name = "tpPrefManagement"
        Me.tpPrefManagement.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Controls.Add(Me.chkGlobalPref)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        '
        'chkGlobalPref
        '
        resources.ApplyResources(Me.chkGlobalPref, "chkGlobalPref")
        Me.chkGlobalPref.Name = "chkGlobalPref"
        Me.chkGlobalPref.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ConfigActRemote
        '
        Me.AcceptButton = Me.cmdOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.PictureBox1)
        Me.MinimizeBox = False
        Me.Name = "ConfigActRemote"
        Me.ShowInTaskbar = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tpAllgemein.ResumeLayout(False)
        Me.tpAllgemein.PerformLayout()
        Me.gbCurrentURL.ResumeLayout(False)
        Me.gbCurrentURL.PerformLayout()
        Me.gbACTRemotePort.ResumeLayout(False)
        Me.gbACTRemotePort.PerformLayout()
        Me.tpPrefManagement.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpAllgemein As System.Windows.Forms.TabPage
    Friend WithEvents lblInfo As Windows.Forms.Label
    Friend WithEvents gbCurrentURL As Windows.Forms.GroupBox
    Friend WithEvents txtACTRemoteHost As Windows.Forms.TextBox
    Friend WithEvents gbACTRemotePort As Windows.Forms.GroupBox
    Friend WithEvents txtACTRemotePort As Windows.Forms.TextBox
    Friend WithEvents lblPortInfo As Windows.Forms.Label
    Friend WithEvents optACTRemoteConnectionCustom As Windows.Forms.RadioButton
    Friend WithEvents optACTRemoteConnectionStandard As Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider1 As Windows.Forms.ErrorProvider
    Friend WithEvents tpPrefManagement As Windows.Forms.TabPage
    Friend WithEvents GroupBox9 As Windows.Forms.GroupBox
    Friend WithEvents chkGlobalPref As Windows.Forms.CheckBox
    Friend WithEvents cmdNext1 As Windows.Forms.LinkLabel
End Class
