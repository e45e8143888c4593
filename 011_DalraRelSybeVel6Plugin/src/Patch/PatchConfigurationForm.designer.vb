Namespace Patch
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PatchConfigurationForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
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
        Me.TabPageAutoDataPatch = New System.Windows.Forms.TabPage()
        Me.ListViewAutoDataPatch = New System.Windows.Forms.ListView()
        Me.cmnuAutoDataPatch = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPatchEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPatchAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPatchRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbActivateAutoDataPatch = New System.Windows.Forms.CheckBox()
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
        Me.TabPageAutoDataPatch.SuspendLayout()
        Me.cmnuAutoDataPatch.SuspendLayout()
        CType(Me.PictureBoxTitel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        Me.ToolTip.SetToolTip(Me.OK_Button, resources.GetString("OK_Button.ToolTip"))
        '
        'TabPatches
        '
        resources.ApplyResources(Me.TabPatches, "TabPatches")
        Me.TabPatches.Controls.Add(Me.TabPageCulturePatch)
        Me.TabPatches.Controls.Add(Me.TabPageControlPatcher)
        Me.TabPatches.Controls.Add(Me.TabPageClickBot)
        Me.TabPatches.Controls.Add(Me.TabPageDBPatch)
        Me.TabPatches.Controls.Add(Me.TabPageAutoDataPatch)
        Me.TabPatches.Name = "TabPatches"
        Me.TabPatches.SelectedIndex = 0
        '
        'TabPageCulturePatch
        '
        Me.TabPageCulturePatch.Controls.Add(Me.PanelExtraCultureInfos)
        Me.TabPageCulturePatch.Controls.Add(Me.cbxCurrentUICulture)
        Me.TabPageCulturePatch.Controls.Add(Me.lbCurrentUICulture)
        Me.TabPageCulturePatch.Controls.Add(Me.cbxCurrentCulture)
        Me.TabPageCulturePatch.Controls.Add(Me.lbCurrentCulture)
        Me.TabPageCulturePatch.Controls.Add(Me.cbActivateCulturePatch)
        resources.ApplyResources(Me.TabPageCulturePatch, "TabPageCulturePatch")
        Me.TabPageCulturePatch.Name = "TabPageCulturePatch"
        Me.TabPageCulturePatch.UseVisualStyleBackColor = True
        '
        'PanelExtraCultureInfos
        '
        resources.ApplyResources(Me.PanelExtraCultureInfos, "PanelExtraCultureInfos")
        Me.PanelExtraCultureInfos.Controls.Add(Me.cbShowCultureInfos)
        Me.PanelExtraCultureInfos.Controls.Add(Me.lbCurrentCultureInfos)
        Me.PanelExtraCultureInfos.Controls.Add(Me.txbCultureInfo)
        Me.PanelExtraCultureInfos.Name = "PanelExtraCultureInfos"
        '
        'cbShowCultureInfos
        '
        resources.ApplyResources(Me.cbShowCultureInfos, "cbShowCultureInfos")
        Me.cbShowCultureInfos.Name = "cbShowCultureInfos"
        Me.cbShowCultureInfos.UseVisualStyleBackColor = True
        '
        'lbCurrentCultureInfos
        '
        resources.ApplyResources(Me.lbCurrentCultureInfos, "lbCurrentCultureInfos")
        Me.lbCurrentCultureInfos.Name = "lbCurrentCultureInfos"
        '
        'txbCultureInfo
        '
        resources.ApplyResources(Me.txbCultureInfo, "txbCultureInfo")
        Me.txbCultureInfo.Name = "txbCultureInfo"
        '
        'cbxCurrentUICulture
        '
        Me.cbxCurrentUICulture.FormattingEnabled = True
        resources.ApplyResources(Me.cbxCurrentUICulture, "cbxCurrentUICulture")
        Me.cbxCurrentUICulture.Name = "cbxCurrentUICulture"
        '
        'lbCurrentUICulture
        '
        resources.ApplyResources(Me.lbCurrentUICulture, "lbCurrentUICulture")
        Me.lbCurrentUICulture.Name = "lbCurrentUICulture"
        '
        'cbxCurrentCulture
        '
        Me.cbxCurrentCulture.FormattingEnabled = True
        resources.ApplyResources(Me.cbxCurrentCulture, "cbxCurrentCulture")
        Me.cbxCurrentCulture.Name = "cbxCurrentCulture"
        '
        'lbCurrentCulture
        '
        resources.ApplyResources(Me.lbCurrentCulture, "lbCurrentCulture")
        Me.lbCurrentCulture.Name = "lbCurrentCulture"
        '
        'cbActivateCulturePatch
        '
        resources.ApplyResources(Me.cbActivateCulturePatch, "cbActivateCulturePatch")
        Me.cbActivateCulturePatch.Name = "cbActivateCulturePatch"
        Me.cbActivateCulturePatch.UseVisualStyleBackColor = True
        '
        'TabPageControlPatcher
        '
        Me.TabPageControlPatcher.Controls.Add(Me.cbActivateControlPatch)
        Me.TabPageControlPatcher.Controls.Add(Me.ListViewControlPatch)
        resources.ApplyResources(Me.TabPageControlPatcher, "TabPageControlPatcher")
        Me.TabPageControlPatcher.Name = "TabPageControlPatcher"
        Me.TabPageControlPatcher.UseVisualStyleBackColor = True
        '
        'cbActivateControlPatch
        '
        resources.ApplyResources(Me.cbActivateControlPatch, "cbActivateControlPatch")
        Me.cbActivateControlPatch.Name = "cbActivateControlPatch"
        Me.cbActivateControlPatch.UseVisualStyleBackColor = True
        '
        'ListViewControlPatch
        '
        resources.ApplyResources(Me.ListViewControlPatch, "ListViewControlPatch")
        Me.ListViewControlPatch.Name = "ListViewControlPatch"
        Me.ListViewControlPatch.UseCompatibleStateImageBehavior = False
        Me.ListViewControlPatch.View = System.Windows.Forms.View.Details
        '
        'TabPageClickBot
        '
        Me.TabPageClickBot.Controls.Add(Me.ListViewClickBot)
        Me.TabPageClickBot.Controls.Add(Me.cbActivateClickBot)
        resources.ApplyResources(Me.TabPageClickBot, "TabPageClickBot")
        Me.TabPageClickBot.Name = "TabPageClickBot"
        Me.TabPageClickBot.UseVisualStyleBackColor = True
        '
        'ListViewClickBot
        '
        resources.ApplyResources(Me.ListViewClickBot, "ListViewClickBot")
        Me.ListViewClickBot.Name = "ListViewClickBot"
        Me.ListViewClickBot.UseCompatibleStateImageBehavior = False
        Me.ListViewClickBot.View = System.Windows.Forms.View.Details
        '
        'cbActivateClickBot
        '
        resources.ApplyResources(Me.cbActivateClickBot, "cbActivateClickBot")
        Me.cbActivateClickBot.Name = "cbActivateClickBot"
        Me.cbActivateClickBot.UseVisualStyleBackColor = True
        '
        'TabPageDBPatch
        '
        Me.TabPageDBPatch.Controls.Add(Me.ListViewDBPatch)
        Me.TabPageDBPatch.Controls.Add(Me.cbActivateDBPatch)
        resources.ApplyResources(Me.TabPageDBPatch, "TabPageDBPatch")
        Me.TabPageDBPatch.Name = "TabPageDBPatch"
        Me.TabPageDBPatch.UseVisualStyleBackColor = True
        '
        'ListViewDBPatch
        '
        resources.ApplyResources(Me.ListViewDBPatch, "ListViewDBPatch")
        Me.ListViewDBPatch.Name = "ListViewDBPatch"
        Me.ListViewDBPatch.UseCompatibleStateImageBehavior = False
        Me.ListViewDBPatch.View = System.Windows.Forms.View.Details
        '
        'cbActivateDBPatch
        '
        resources.ApplyResources(Me.cbActivateDBPatch, "cbActivateDBPatch")
        Me.cbActivateDBPatch.Name = "cbActivateDBPatch"
        Me.cbActivateDBPatch.UseVisualStyleBackColor = True
        '
        'TabPageAutoDataPatch
        '
        Me.TabPageAutoDataPatch.Controls.Add(Me.ListViewAutoDataPatch)
        Me.TabPageAutoDataPatch.Controls.Add(Me.cbActivateAutoDataPatch)
        resources.ApplyResources(Me.TabPageAutoDataPatch, "TabPageAutoDataPatch")
        Me.TabPageAutoDataPatch.Name = "TabPageAutoDataPatch"
        Me.TabPageAutoDataPatch.UseVisualStyleBackColor = True
        '
        'ListViewAutoDataPatch
        '
        resources.ApplyResources(Me.ListViewAutoDataPatch, "ListViewAutoDataPatch")
        Me.ListViewAutoDataPatch.ContextMenuStrip = Me.cmnuAutoDataPatch
        Me.ListViewAutoDataPatch.Name = "ListViewAutoDataPatch"
        Me.ListViewAutoDataPatch.UseCompatibleStateImageBehavior = False
        Me.ListViewAutoDataPatch.View = System.Windows.Forms.View.Details
        '
        'cmnuAutoDataPatch
        '
        Me.cmnuAutoDataPatch.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPatchEdit, Me.mnuPatchAdd, Me.mnuPatchRemove})
        Me.cmnuAutoDataPatch.Name = "cmnuAutoDataPatch"
        resources.ApplyResources(Me.cmnuAutoDataPatch, "cmnuAutoDataPatch")
        '
        'mnuPatchEdit
        '
        Me.mnuPatchEdit.Name = "mnuPatchEdit"
        resources.ApplyResources(Me.mnuPatchEdit, "mnuPatchEdit")
        '
        'mnuPatchAdd
        '
        Me.mnuPatchAdd.Name = "mnuPatchAdd"
        resources.ApplyResources(Me.mnuPatchAdd, "mnuPatchAdd")
        '
        'mnuPatchRemove
        '
        Me.mnuPatchRemove.Name = "mnuPatchRemove"
        resources.ApplyResources(Me.mnuPatchRemove, "mnuPatchRemove")
        '
        'cbActivateAutoDataPatch
        '
        resources.ApplyResources(Me.cbActivateAutoDataPatch, "cbActivateAutoDataPatch")
        Me.cbActivateAutoDataPatch.Name = "cbActivateAutoDataPatch"
        Me.cbActivateAutoDataPatch.UseVisualStyleBackColor = True
        '
        'PictureBoxTitel
        '
        resources.ApplyResources(Me.PictureBoxTitel, "PictureBoxTitel")
        Me.PictureBoxTitel.Name = "PictureBoxTitel"
        Me.PictureBoxTitel.TabStop = False
        '
        'LabelTitel
        '
        resources.ApplyResources(Me.LabelTitel, "LabelTitel")
        Me.LabelTitel.Name = "LabelTitel"
        '
        'PatchConfigurationForm
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.LabelTitel)
        Me.Controls.Add(Me.PictureBoxTitel)
        Me.Controls.Add(Me.TabPatches)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PatchConfigurationForm"
        Me.ShowInTaskbar = False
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
        Me.TabPageAutoDataPatch.ResumeLayout(False)
        Me.TabPageAutoDataPatch.PerformLayout()
        Me.cmnuAutoDataPatch.ResumeLayout(False)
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
    Friend WithEvents TabPageAutoDataPatch As System.Windows.Forms.TabPage
    Friend WithEvents cbActivateAutoDataPatch As System.Windows.Forms.CheckBox
    Friend WithEvents ListViewAutoDataPatch As System.Windows.Forms.ListView
    Friend WithEvents cmnuAutoDataPatch As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPatchEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPatchAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPatchRemove As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
