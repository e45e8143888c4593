Namespace Patch
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchConfigurationForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PatchConfigurationForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TabPatches = New System.Windows.Forms.TabControl()
        Me.TabPageCulturePatch = New System.Windows.Forms.TabPage()
        Me.PanelExtraCultureInfos = New System.Windows.Forms.Panel()
        Me.cbShowCultureInfos = New System.Windows.Forms.CheckBox()
        Me.lbCurrentCultureInfos = New System.Windows.Forms.Label()
        Me.txbCultureInfo = New System.Windows.Forms.TextBox()
        Me.cbxCurrentUICulture = New System.Windows.Forms.ComboBox()
        Me.lbCurrentUICulture = New System.Windows.Forms.Label()
        Me.cbxCurrentCulture = New System.Windows.Forms.ComboBox()
        Me.lbCurrentCulture = New System.Windows.Forms.Label()
        Me.cbActivateCulturePatch = New System.Windows.Forms.CheckBox()
        Me.TabPageControlPatcher = New System.Windows.Forms.TabPage()
        Me.cbActivateControlPatch = New System.Windows.Forms.CheckBox()
        Me.ListViewControlPatch = New System.Windows.Forms.ListView()
        Me.TabPageClickBot = New System.Windows.Forms.TabPage()
        Me.ListViewClickBot = New System.Windows.Forms.ListView()
        Me.cbActivateClickBot = New System.Windows.Forms.CheckBox()
        Me.TabPageDBPatch = New System.Windows.Forms.TabPage()
        Me.ListViewDBPatch = New System.Windows.Forms.ListView()
        Me.cbActivateDBPatch = New System.Windows.Forms.CheckBox()
        Me.PictureBoxTitel = New System.Windows.Forms.PictureBox()
        Me.LabelTitel = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabPatches.SuspendLayout()
        Me.TabPageCulturePatch.SuspendLayout()
        Me.PanelExtraCultureInfos.SuspendLayout()
        Me.TabPageControlPatcher.SuspendLayout()
        Me.TabPageClickBot.SuspendLayout()
        Me.TabPageDBPatch.SuspendLayout()
        CType(Me.PictureBoxTitel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(361, 351)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(161, 29)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(87, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbruch"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(6, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        Me.ToolTip.SetToolTip(Me.OK_Button, "Auswahl übernehmen")
        '
        'TabPatches
        '
        Me.TabPatches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabPatches.Controls.Add(Me.TabPageCulturePatch)
        Me.TabPatches.Controls.Add(Me.TabPageControlPatcher)
        Me.TabPatches.Controls.Add(Me.TabPageClickBot)
        Me.TabPatches.Controls.Add(Me.TabPageDBPatch)
        Me.TabPatches.Location = New System.Drawing.Point(12, 62)
        Me.TabPatches.Name = "TabPatches"
        Me.TabPatches.SelectedIndex = 0
        Me.TabPatches.Size = New System.Drawing.Size(509, 283)
        Me.TabPatches.TabIndex = 1
        '
        'TabPageCulturePatch
        '
        Me.TabPageCulturePatch.Controls.Add(Me.PanelExtraCultureInfos)
        Me.TabPageCulturePatch.Controls.Add(Me.cbxCurrentUICulture)
        Me.TabPageCulturePatch.Controls.Add(Me.lbCurrentUICulture)
        Me.TabPageCulturePatch.Controls.Add(Me.cbxCurrentCulture)
        Me.TabPageCulturePatch.Controls.Add(Me.lbCurrentCulture)
        Me.TabPageCulturePatch.Controls.Add(Me.cbActivateCulturePatch)
        Me.TabPageCulturePatch.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCulturePatch.Name = "TabPageCulturePatch"
        Me.TabPageCulturePatch.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCulturePatch.Size = New System.Drawing.Size(501, 257)
        Me.TabPageCulturePatch.TabIndex = 0
        Me.TabPageCulturePatch.Text = "Sprachoptionen"
        Me.TabPageCulturePatch.UseVisualStyleBackColor = True
        '
        'PanelExtraCultureInfos
        '
        Me.PanelExtraCultureInfos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelExtraCultureInfos.Controls.Add(Me.cbShowCultureInfos)
        Me.PanelExtraCultureInfos.Controls.Add(Me.lbCurrentCultureInfos)
        Me.PanelExtraCultureInfos.Controls.Add(Me.txbCultureInfo)
        Me.PanelExtraCultureInfos.Location = New System.Drawing.Point(3, 83)
        Me.PanelExtraCultureInfos.Name = "PanelExtraCultureInfos"
        Me.PanelExtraCultureInfos.Size = New System.Drawing.Size(492, 158)
        Me.PanelExtraCultureInfos.TabIndex = 5
        '
        'cbShowCultureInfos
        '
        Me.cbShowCultureInfos.Location = New System.Drawing.Point(3, 3)
        Me.cbShowCultureInfos.Name = "cbShowCultureInfos"
        Me.cbShowCultureInfos.Size = New System.Drawing.Size(258, 39)
        Me.cbShowCultureInfos.TabIndex = 0
        Me.cbShowCultureInfos.Text = "Zeige Sprachinformationen beim den einzelnen Events an."
        Me.cbShowCultureInfos.UseVisualStyleBackColor = True
        '
        'lbCurrentCultureInfos
        '
        Me.lbCurrentCultureInfos.AutoSize = True
        Me.lbCurrentCultureInfos.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbCurrentCultureInfos.Location = New System.Drawing.Point(3, 45)
        Me.lbCurrentCultureInfos.Name = "lbCurrentCultureInfos"
        Me.lbCurrentCultureInfos.Size = New System.Drawing.Size(144, 13)
        Me.lbCurrentCultureInfos.TabIndex = 1
        Me.lbCurrentCultureInfos.Text = "Aktuelle Spracheinstellungen"
        '
        'txbCultureInfo
        '
        Me.txbCultureInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbCultureInfo.Location = New System.Drawing.Point(3, 72)
        Me.txbCultureInfo.Multiline = True
        Me.txbCultureInfo.Name = "txbCultureInfo"
        Me.txbCultureInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txbCultureInfo.Size = New System.Drawing.Size(486, 83)
        Me.txbCultureInfo.TabIndex = 2
        '
        'cbxCurrentUICulture
        '
        Me.cbxCurrentUICulture.FormattingEnabled = True
        Me.cbxCurrentUICulture.Location = New System.Drawing.Point(119, 56)
        Me.cbxCurrentUICulture.Name = "cbxCurrentUICulture"
        Me.cbxCurrentUICulture.Size = New System.Drawing.Size(191, 21)
        Me.cbxCurrentUICulture.TabIndex = 4
        '
        'lbCurrentUICulture
        '
        Me.lbCurrentUICulture.AutoSize = True
        Me.lbCurrentUICulture.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbCurrentUICulture.Location = New System.Drawing.Point(6, 59)
        Me.lbCurrentUICulture.Name = "lbCurrentUICulture"
        Me.lbCurrentUICulture.Size = New System.Drawing.Size(97, 13)
        Me.lbCurrentUICulture.TabIndex = 3
        Me.lbCurrentUICulture.Text = "Resourcensprache"
        '
        'cbxCurrentCulture
        '
        Me.cbxCurrentCulture.FormattingEnabled = True
        Me.cbxCurrentCulture.Location = New System.Drawing.Point(119, 29)
        Me.cbxCurrentCulture.Name = "cbxCurrentCulture"
        Me.cbxCurrentCulture.Size = New System.Drawing.Size(191, 21)
        Me.cbxCurrentCulture.TabIndex = 2
        '
        'lbCurrentCulture
        '
        Me.lbCurrentCulture.AutoSize = True
        Me.lbCurrentCulture.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbCurrentCulture.Location = New System.Drawing.Point(6, 32)
        Me.lbCurrentCulture.Name = "lbCurrentCulture"
        Me.lbCurrentCulture.Size = New System.Drawing.Size(107, 13)
        Me.lbCurrentCulture.TabIndex = 1
        Me.lbCurrentCulture.Text = "Anwendungssprache"
        '
        'cbActivateCulturePatch
        '
        Me.cbActivateCulturePatch.AutoSize = True
        Me.cbActivateCulturePatch.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cbActivateCulturePatch.Location = New System.Drawing.Point(6, 6)
        Me.cbActivateCulturePatch.Name = "cbActivateCulturePatch"
        Me.cbActivateCulturePatch.Size = New System.Drawing.Size(156, 17)
        Me.cbActivateCulturePatch.TabIndex = 0
        Me.cbActivateCulturePatch.Text = "Aktiviere Sprachanpassung"
        Me.cbActivateCulturePatch.UseVisualStyleBackColor = True
        '
        'TabPageControlPatcher
        '
        Me.TabPageControlPatcher.Controls.Add(Me.cbActivateControlPatch)
        Me.TabPageControlPatcher.Controls.Add(Me.ListViewControlPatch)
        Me.TabPageControlPatcher.Location = New System.Drawing.Point(4, 22)
        Me.TabPageControlPatcher.Name = "TabPageControlPatcher"
        Me.TabPageControlPatcher.Size = New System.Drawing.Size(501, 257)
        Me.TabPageControlPatcher.TabIndex = 1
        Me.TabPageControlPatcher.Text = "ControlPatches"
        Me.TabPageControlPatcher.UseVisualStyleBackColor = True
        '
        'cbActivateControlPatch
        '
        Me.cbActivateControlPatch.AutoSize = True
        Me.cbActivateControlPatch.Location = New System.Drawing.Point(6, 6)
        Me.cbActivateControlPatch.Name = "cbActivateControlPatch"
        Me.cbActivateControlPatch.Size = New System.Drawing.Size(248, 17)
        Me.cbActivateControlPatch.TabIndex = 0
        Me.cbActivateControlPatch.Text = "Aktiviere automatische Oberflächenkorrekturen"
        Me.cbActivateControlPatch.UseVisualStyleBackColor = True
        '
        'ListViewControlPatch
        '
        Me.ListViewControlPatch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewControlPatch.Location = New System.Drawing.Point(3, 29)
        Me.ListViewControlPatch.Name = "ListViewControlPatch"
        Me.ListViewControlPatch.Size = New System.Drawing.Size(495, 225)
        Me.ListViewControlPatch.TabIndex = 1
        Me.ListViewControlPatch.UseCompatibleStateImageBehavior = False
        Me.ListViewControlPatch.View = System.Windows.Forms.View.Details
        '
        'TabPageClickBot
        '
        Me.TabPageClickBot.Controls.Add(Me.ListViewClickBot)
        Me.TabPageClickBot.Controls.Add(Me.cbActivateClickBot)
        Me.TabPageClickBot.Location = New System.Drawing.Point(4, 22)
        Me.TabPageClickBot.Name = "TabPageClickBot"
        Me.TabPageClickBot.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageClickBot.Size = New System.Drawing.Size(501, 257)
        Me.TabPageClickBot.TabIndex = 2
        Me.TabPageClickBot.Text = "AutoClicks"
        Me.TabPageClickBot.UseVisualStyleBackColor = True
        '
        'ListViewClickBot
        '
        Me.ListViewClickBot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewClickBot.Location = New System.Drawing.Point(3, 29)
        Me.ListViewClickBot.Name = "ListViewClickBot"
        Me.ListViewClickBot.Size = New System.Drawing.Size(495, 215)
        Me.ListViewClickBot.TabIndex = 1
        Me.ListViewClickBot.UseCompatibleStateImageBehavior = False
        Me.ListViewClickBot.View = System.Windows.Forms.View.Details
        '
        'cbActivateClickBot
        '
        Me.cbActivateClickBot.AutoSize = True
        Me.cbActivateClickBot.Location = New System.Drawing.Point(6, 6)
        Me.cbActivateClickBot.Name = "cbActivateClickBot"
        Me.cbActivateClickBot.Size = New System.Drawing.Size(189, 17)
        Me.cbActivateClickBot.TabIndex = 0
        Me.cbActivateClickBot.Text = "Aktiviere automatische Mausklicks"
        Me.cbActivateClickBot.UseVisualStyleBackColor = True
        '
        'TabPageDBPatch
        '
        Me.TabPageDBPatch.Controls.Add(Me.ListViewDBPatch)
        Me.TabPageDBPatch.Controls.Add(Me.cbActivateDBPatch)
        Me.TabPageDBPatch.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDBPatch.Name = "TabPageDBPatch"
        Me.TabPageDBPatch.Size = New System.Drawing.Size(501, 257)
        Me.TabPageDBPatch.TabIndex = 3
        Me.TabPageDBPatch.Text = "DBPatches"
        Me.TabPageDBPatch.UseVisualStyleBackColor = True
        '
        'ListViewDBPatch
        '
        Me.ListViewDBPatch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewDBPatch.Location = New System.Drawing.Point(3, 29)
        Me.ListViewDBPatch.Name = "ListViewDBPatch"
        Me.ListViewDBPatch.Size = New System.Drawing.Size(495, 215)
        Me.ListViewDBPatch.TabIndex = 1
        Me.ListViewDBPatch.UseCompatibleStateImageBehavior = False
        Me.ListViewDBPatch.View = System.Windows.Forms.View.Details
        '
        'cbActivateDBPatch
        '
        Me.cbActivateDBPatch.AutoSize = True
        Me.cbActivateDBPatch.Location = New System.Drawing.Point(6, 6)
        Me.cbActivateDBPatch.Name = "cbActivateDBPatch"
        Me.cbActivateDBPatch.Size = New System.Drawing.Size(177, 17)
        Me.cbActivateDBPatch.TabIndex = 0
        Me.cbActivateDBPatch.Text = "Aktiviere Datenbankkorrekturen"
        Me.cbActivateDBPatch.UseVisualStyleBackColor = True
        '
        'PictureBoxTitel
        '
        Me.PictureBoxTitel.Image = CType(resources.GetObject("PictureBoxTitel.Image"), System.Drawing.Image)
        Me.PictureBoxTitel.Location = New System.Drawing.Point(12, 12)
        Me.PictureBoxTitel.Name = "PictureBoxTitel"
        Me.PictureBoxTitel.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxTitel.TabIndex = 2
        Me.PictureBoxTitel.TabStop = False
        '
        'LabelTitel
        '
        Me.LabelTitel.Location = New System.Drawing.Point(50, 12)
        Me.LabelTitel.Name = "LabelTitel"
        Me.LabelTitel.Size = New System.Drawing.Size(471, 47)
        Me.LabelTitel.TabIndex = 0
        Me.LabelTitel.Text = "SybeVel bietet verschiedene Korrekturen für die ACT!-Anwendung und für die ACT" & _
            "!-Datenbank an. Die einzelnen Typen von Korrekturen können jeweils aktiviert bz" & _
            "w. deaktiviert werden."
        '
        'PatchConfigurationForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(534, 392)
        Me.Controls.Add(Me.LabelTitel)
        Me.Controls.Add(Me.PictureBoxTitel)
        Me.Controls.Add(Me.TabPatches)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(420, 360)
        Me.Name = "PatchConfigurationForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Patches"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabPatches.ResumeLayout(False)
        Me.TabPageCulturePatch.ResumeLayout(False)
        Me.TabPageCulturePatch.PerformLayout()
        Me.PanelExtraCultureInfos.ResumeLayout(False)
        Me.PanelExtraCultureInfos.PerformLayout()
        Me.TabPageControlPatcher.ResumeLayout(False)
        Me.TabPageControlPatcher.PerformLayout()
        Me.TabPageClickBot.ResumeLayout(False)
        Me.TabPageClickBot.PerformLayout()
        Me.TabPageDBPatch.ResumeLayout(False)
        Me.TabPageDBPatch.PerformLayout()
        CType(Me.PictureBoxTitel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TabPatches As System.Windows.Forms.TabControl
    Friend WithEvents TabPageCulturePatch As System.Windows.Forms.TabPage
    Friend WithEvents cbShowCultureInfos As System.Windows.Forms.CheckBox
    Friend WithEvents txbCultureInfo As System.Windows.Forms.TextBox
    Friend WithEvents lbCurrentCultureInfos As System.Windows.Forms.Label
    Friend WithEvents cbxCurrentUICulture As System.Windows.Forms.ComboBox
    Friend WithEvents lbCurrentUICulture As System.Windows.Forms.Label
    Friend WithEvents cbxCurrentCulture As System.Windows.Forms.ComboBox
    Friend WithEvents lbCurrentCulture As System.Windows.Forms.Label
    Friend WithEvents cbActivateCulturePatch As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageClickBot As System.Windows.Forms.TabPage
    Friend WithEvents cbActivateClickBot As System.Windows.Forms.CheckBox
    Friend WithEvents TabPageControlPatcher As System.Windows.Forms.TabPage
    Friend WithEvents cbActivateControlPatch As System.Windows.Forms.CheckBox
    Friend WithEvents ListViewControlPatch As System.Windows.Forms.ListView
    Friend WithEvents PanelExtraCultureInfos As System.Windows.Forms.Panel
    Friend WithEvents ListViewClickBot As System.Windows.Forms.ListView
    Friend WithEvents TabPageDBPatch As System.Windows.Forms.TabPage
    Friend WithEvents ListViewDBPatch As System.Windows.Forms.ListView
    Friend WithEvents cbActivateDBPatch As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBoxTitel As System.Windows.Forms.PictureBox
    Friend WithEvents LabelTitel As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
