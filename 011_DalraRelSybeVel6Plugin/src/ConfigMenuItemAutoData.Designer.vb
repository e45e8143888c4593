<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigMenuItemAutoData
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigMenuItemAutoData))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpAllgemein = New System.Windows.Forms.TabPage
        Me.GroupBoxIcon = New System.Windows.Forms.GroupBox
        Me.pbIcon = New System.Windows.Forms.PictureBox
        Me.lbIcon = New System.Windows.Forms.Label
        Me.cmdSelectIcon = New System.Windows.Forms.Button
        Me.cmdNext1 = New System.Windows.Forms.LinkLabel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cmdClearShortcut = New System.Windows.Forms.Button
        Me.lblShortcutInfo = New System.Windows.Forms.Label
        Me.txtShortcut = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtTooltip = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.cbMenu = New System.Windows.Forms.ComboBox
        Me.cbCommandBar = New System.Windows.Forms.ComboBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.chkSeparator = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.numIndex = New System.Windows.Forms.NumericUpDown
        Me.tpSourceCode = New System.Windows.Forms.TabPage
        Me.cmdReplaceCode = New System.Windows.Forms.Button
        Me.cmdNext2 = New System.Windows.Forms.LinkLabel
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.gbCode = New System.Windows.Forms.GroupBox
        Me.Editor = New DalraRel.NetScript.VBNetEditor
        Me.tpPrefManagement = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.cbNeededRole = New System.Windows.Forms.ComboBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.chkGlobalPref = New System.Windows.Forms.CheckBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.menuContextMenu = New System.Windows.Forms.ContextMenu
        Me.menuItemUndo = New System.Windows.Forms.MenuItem
        Me.menuItemRedo = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.menuItemCut = New System.Windows.Forms.MenuItem
        Me.menuItemCopy = New System.Windows.Forms.MenuItem
        Me.menuItemPaste = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.menuItemSelectAll = New System.Windows.Forms.MenuItem
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tpAllgemein.SuspendLayout()
        Me.GroupBoxIcon.SuspendLayout()
        CType(Me.pbIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.numIndex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSourceCode.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.gbCode.SuspendLayout()
        Me.tpPrefManagement.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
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
        Me.TabControl1.Controls.Add(Me.tpSourceCode)
        Me.TabControl1.Controls.Add(Me.tpPrefManagement)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'tpAllgemein
        '
        resources.ApplyResources(Me.tpAllgemein, "tpAllgemein")
        Me.tpAllgemein.Controls.Add(Me.GroupBoxIcon)
        Me.tpAllgemein.Controls.Add(Me.cmdNext1)
        Me.tpAllgemein.Controls.Add(Me.GroupBox1)
        Me.tpAllgemein.Controls.Add(Me.GroupBox8)
        Me.tpAllgemein.Controls.Add(Me.GroupBox2)
        Me.tpAllgemein.Controls.Add(Me.GroupBox3)
        Me.tpAllgemein.Controls.Add(Me.GroupBox4)
        Me.tpAllgemein.Controls.Add(Me.GroupBox6)
        Me.tpAllgemein.Controls.Add(Me.GroupBox5)
        Me.tpAllgemein.Name = "tpAllgemein"
        Me.tpAllgemein.UseVisualStyleBackColor = True
        '
        'GroupBoxIcon
        '
        resources.ApplyResources(Me.GroupBoxIcon, "GroupBoxIcon")
        Me.GroupBoxIcon.Controls.Add(Me.pbIcon)
        Me.GroupBoxIcon.Controls.Add(Me.lbIcon)
        Me.GroupBoxIcon.Controls.Add(Me.cmdSelectIcon)
        Me.GroupBoxIcon.Name = "GroupBoxIcon"
        Me.GroupBoxIcon.TabStop = False
        '
        'pbIcon
        '
        resources.ApplyResources(Me.pbIcon, "pbIcon")
        Me.pbIcon.Name = "pbIcon"
        Me.pbIcon.TabStop = False
        '
        'lbIcon
        '
        resources.ApplyResources(Me.lbIcon, "lbIcon")
        Me.lbIcon.Name = "lbIcon"
        '
        'cmdSelectIcon
        '
        resources.ApplyResources(Me.cmdSelectIcon, "cmdSelectIcon")
        Me.cmdSelectIcon.Name = "cmdSelectIcon"
        Me.cmdSelectIcon.UseVisualStyleBackColor = True
        '
        'cmdNext1
        '
        resources.ApplyResources(Me.cmdNext1, "cmdNext1")
        Me.cmdNext1.Name = "cmdNext1"
        Me.cmdNext1.TabStop = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'GroupBox8
        '
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Controls.Add(Me.cmdClearShortcut)
        Me.GroupBox8.Controls.Add(Me.lblShortcutInfo)
        Me.GroupBox8.Controls.Add(Me.txtShortcut)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        '
        'cmdClearShortcut
        '
        resources.ApplyResources(Me.cmdClearShortcut, "cmdClearShortcut")
        Me.cmdClearShortcut.Name = "cmdClearShortcut"
        Me.cmdClearShortcut.UseVisualStyleBackColor = True
        '
        'lblShortcutInfo
        '
        resources.ApplyResources(Me.lblShortcutInfo, "lblShortcutInfo")
        Me.lblShortcutInfo.Name = "lblShortcutInfo"
        '
        'txtShortcut
        '
        resources.ApplyResources(Me.txtShortcut, "txtShortcut")
        Me.txtShortcut.BackColor = System.Drawing.SystemColors.Window
        Me.txtShortcut.Name = "txtShortcut"
        Me.txtShortcut.ReadOnly = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.txtTooltip)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'txtTooltip
        '
        resources.ApplyResources(Me.txtTooltip, "txtTooltip")
        Me.txtTooltip.Name = "txtTooltip"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.txtDescription)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.Name = "txtDescription"
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.cbMenu)
        Me.GroupBox4.Controls.Add(Me.cbCommandBar)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'cbMenu
        '
        resources.ApplyResources(Me.cbMenu, "cbMenu")
        Me.cbMenu.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMenu.FormattingEnabled = True
        Me.cbMenu.Name = "cbMenu"
        '
        'cbCommandBar
        '
        resources.ApplyResources(Me.cbCommandBar, "cbCommandBar")
        Me.cbCommandBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCommandBar.FormattingEnabled = True
        Me.cbCommandBar.Name = "cbCommandBar"
        '
        'GroupBox6
        '
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Controls.Add(Me.chkSeparator)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        '
        'chkSeparator
        '
        resources.ApplyResources(Me.chkSeparator, "chkSeparator")
        Me.chkSeparator.Name = "chkSeparator"
        Me.chkSeparator.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.numIndex)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'numIndex
        '
        resources.ApplyResources(Me.numIndex, "numIndex")
        Me.numIndex.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.numIndex.Name = "numIndex"
        Me.numIndex.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'tpSourceCode
        '
        Me.tpSourceCode.Controls.Add(Me.cmdReplaceCode)
        Me.tpSourceCode.Controls.Add(Me.cmdNext2)
        Me.tpSourceCode.Controls.Add(Me.PanelMain)
        resources.ApplyResources(Me.tpSourceCode, "tpSourceCode")
        Me.tpSourceCode.Name = "tpSourceCode"
        Me.tpSourceCode.UseVisualStyleBackColor = True
        '
        'cmdReplaceCode
        '
        resources.ApplyResources(Me.cmdReplaceCode, "cmdReplaceCode")
        Me.cmdReplaceCode.Name = "cmdReplaceCode"
        Me.cmdReplaceCode.UseVisualStyleBackColor = True
        '
        'cmdNext2
        '
        resources.ApplyResources(Me.cmdNext2, "cmdNext2")
        Me.cmdNext2.Name = "cmdNext2"
        Me.cmdNext2.TabStop = True
        '
        'PanelMain
        '
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Controls.Add(Me.gbCode)
        Me.PanelMain.Name = "PanelMain"
        '
        'gbCode
        '
        Me.gbCode.Controls.Add(Me.Editor)
        resources.ApplyResources(Me.gbCode, "gbCode")
        Me.gbCode.Name = "gbCode"
        Me.gbCode.TabStop = False
        '
        'Editor
        '
        resources.ApplyResources(Me.Editor, "Editor")
        Me.Editor.MinimumSize = New System.Drawing.Size(280, 160)
        Me.Editor.Name = "Editor"
        '
        'tpPrefManagement
        '
        Me.tpPrefManagement.Controls.Add(Me.GroupBox7)
        Me.tpPrefManagement.Controls.Add(Me.GroupBox9)
        resources.ApplyResources(Me.tpPrefManagement, "tpPrefManagement")
        Me.tpPrefManagement.Name = "tpPrefManagement"
        Me.tpPrefManagement.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Controls.Add(Me.cbNeededRole)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        '
        'cbNeededRole
        '
        resources.ApplyResources(Me.cbNeededRole, "cbNeededRole")
        Me.cbNeededRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNeededRole.FormattingEnabled = True
        Me.cbNeededRole.Name = "cbNeededRole"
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
        'menuContextMenu
        '
        Me.menuContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuItemUndo, Me.menuItemRedo, Me.MenuItem2, Me.menuItemCut, Me.menuItemCopy, Me.menuItemPaste, Me.MenuItem3, Me.menuItemSelectAll})
        '
        'menuItemUndo
        '
        Me.menuItemUndo.Index = 0
        resources.ApplyResources(Me.menuItemUndo, "menuItemUndo")
        '
        'menuItemRedo
        '
        Me.menuItemRedo.Index = 1
        resources.ApplyResources(Me.menuItemRedo, "menuItemRedo")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'menuItemCut
        '
        Me.menuItemCut.Index = 3
        resources.ApplyResources(Me.menuItemCut, "menuItemCut")
        '
        'menuItemCopy
        '
        Me.menuItemCopy.Index = 4
        resources.ApplyResources(Me.menuItemCopy, "menuItemCopy")
        '
        'menuItemPaste
        '
        Me.menuItemPaste.Index = 5
        resources.ApplyResources(Me.menuItemPaste, "menuItemPaste")
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 6
        resources.ApplyResources(Me.MenuItem3, "MenuItem3")
        '
        'menuItemSelectAll
        '
        Me.menuItemSelectAll.Index = 7
        resources.ApplyResources(Me.menuItemSelectAll, "menuItemSelectAll")
        '
        'ConfigMenuItemAutoData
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
        Me.Name = "ConfigMenuItemAutoData"
        Me.ShowInTaskbar = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tpAllgemein.ResumeLayout(False)
        Me.tpAllgemein.PerformLayout()
        Me.GroupBoxIcon.ResumeLayout(False)
        Me.GroupBoxIcon.PerformLayout()
        CType(Me.pbIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.numIndex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSourceCode.ResumeLayout(False)
        Me.tpSourceCode.PerformLayout()
        Me.PanelMain.ResumeLayout(False)
        Me.gbCode.ResumeLayout(False)
        Me.tpPrefManagement.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpAllgemein As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClearShortcut As System.Windows.Forms.Button
    Friend WithEvents lblShortcutInfo As System.Windows.Forms.Label
    Friend WithEvents txtShortcut As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTooltip As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cbMenu As System.Windows.Forms.ComboBox
    Friend WithEvents cbCommandBar As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSeparator As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents tpSourceCode As System.Windows.Forms.TabPage
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents gbCode As System.Windows.Forms.GroupBox
    Friend WithEvents menuContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents menuItemUndo As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemCut As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemCopy As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents numIndex As System.Windows.Forms.NumericUpDown
    Friend WithEvents tpPrefManagement As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGlobalPref As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cbNeededRole As System.Windows.Forms.ComboBox
    Friend WithEvents cmdNext1 As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdNext2 As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdReplaceCode As System.Windows.Forms.Button
    Friend WithEvents Editor As DalraRel.NetScript.VBNetEditor
    Friend WithEvents GroupBoxIcon As System.Windows.Forms.GroupBox
    Friend WithEvents pbIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lbIcon As System.Windows.Forms.Label
    Friend WithEvents cmdSelectIcon As System.Windows.Forms.Button
End Class
