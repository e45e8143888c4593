<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigBrowserTab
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigBrowserTab))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpAllgemein = New System.Windows.Forms.TabPage
        Me.cmdNext1 = New System.Windows.Forms.LinkLabel
        Me.gbOptions = New System.Windows.Forms.GroupBox
        Me.chkDisplayScriptErrors = New System.Windows.Forms.CheckBox
        Me.lblBeimAktualisieren = New System.Windows.Forms.Label
        Me.optRefreshOnlyPage = New System.Windows.Forms.RadioButton
        Me.optRefreshUrlAndPage = New System.Windows.Forms.RadioButton
        Me.chkUTF8 = New System.Windows.Forms.CheckBox
        Me.chkRefresh = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.tpURL = New System.Windows.Forms.TabPage
        Me.cmdNext2 = New System.Windows.Forms.LinkLabel
        Me.gbURL = New System.Windows.Forms.GroupBox
        Me.cmdAutoformat = New System.Windows.Forms.Button
        Me.lblFields = New System.Windows.Forms.Label
        Me.cmdInsert = New System.Windows.Forms.Button
        Me.cbFields = New System.Windows.Forms.ComboBox
        Me.txtURL = New System.Windows.Forms.RichTextBox
        Me.ctxURLEditior = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuUndo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRedo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem
        Me.tpPrefManagement = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbNeededRole = New System.Windows.Forms.ComboBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.chkGlobalPref = New System.Windows.Forms.CheckBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblHeadline = New System.Windows.Forms.Label
        Me.lblIcon = New System.Windows.Forms.Label
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tpAllgemein.SuspendLayout()
        Me.gbOptions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpURL.SuspendLayout()
        Me.gbURL.SuspendLayout()
        Me.ctxURLEditior.SuspendLayout()
        Me.tpPrefManagement.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.TabControl1.Controls.Add(Me.tpURL)
        Me.TabControl1.Controls.Add(Me.tpPrefManagement)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'tpAllgemein
        '
        resources.ApplyResources(Me.tpAllgemein, "tpAllgemein")
        Me.tpAllgemein.Controls.Add(Me.cmdNext1)
        Me.tpAllgemein.Controls.Add(Me.gbOptions)
        Me.tpAllgemein.Controls.Add(Me.GroupBox1)
        Me.tpAllgemein.Controls.Add(Me.GroupBox3)
        Me.tpAllgemein.Name = "tpAllgemein"
        Me.tpAllgemein.UseVisualStyleBackColor = True
        '
        'cmdNext1
        '
        resources.ApplyResources(Me.cmdNext1, "cmdNext1")
        Me.cmdNext1.Name = "cmdNext1"
        Me.cmdNext1.TabStop = True
        '
        'gbOptions
        '
        resources.ApplyResources(Me.gbOptions, "gbOptions")
        Me.gbOptions.Controls.Add(Me.chkDisplayScriptErrors)
        Me.gbOptions.Controls.Add(Me.lblBeimAktualisieren)
        Me.gbOptions.Controls.Add(Me.optRefreshOnlyPage)
        Me.gbOptions.Controls.Add(Me.optRefreshUrlAndPage)
        Me.gbOptions.Controls.Add(Me.chkUTF8)
        Me.gbOptions.Controls.Add(Me.chkRefresh)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.TabStop = False
        '
        'chkDisplayScriptErrors
        '
        resources.ApplyResources(Me.chkDisplayScriptErrors, "chkDisplayScriptErrors")
        Me.chkDisplayScriptErrors.Name = "chkDisplayScriptErrors"
        '
        'lblBeimAktualisieren
        '
        resources.ApplyResources(Me.lblBeimAktualisieren, "lblBeimAktualisieren")
        Me.lblBeimAktualisieren.Name = "lblBeimAktualisieren"
        '
        'optRefreshOnlyPage
        '
        resources.ApplyResources(Me.optRefreshOnlyPage, "optRefreshOnlyPage")
        Me.optRefreshOnlyPage.Name = "optRefreshOnlyPage"
        '
        'optRefreshUrlAndPage
        '
        resources.ApplyResources(Me.optRefreshUrlAndPage, "optRefreshUrlAndPage")
        Me.optRefreshUrlAndPage.Name = "optRefreshUrlAndPage"
        '
        'chkUTF8
        '
        resources.ApplyResources(Me.chkUTF8, "chkUTF8")
        Me.chkUTF8.Name = "chkUTF8"
        '
        'chkRefresh
        '
        resources.ApplyResources(Me.chkRefresh, "chkRefresh")
        Me.chkRefresh.Name = "chkRefresh"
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
        'tpURL
        '
        Me.tpURL.Controls.Add(Me.cmdNext2)
        Me.tpURL.Controls.Add(Me.gbURL)
        resources.ApplyResources(Me.tpURL, "tpURL")
        Me.tpURL.Name = "tpURL"
        Me.tpURL.UseVisualStyleBackColor = True
        '
        'cmdNext2
        '
        resources.ApplyResources(Me.cmdNext2, "cmdNext2")
        Me.cmdNext2.Name = "cmdNext2"
        Me.cmdNext2.TabStop = True
        '
        'gbURL
        '
        resources.ApplyResources(Me.gbURL, "gbURL")
        Me.gbURL.Controls.Add(Me.cmdAutoformat)
        Me.gbURL.Controls.Add(Me.lblFields)
        Me.gbURL.Controls.Add(Me.cmdInsert)
        Me.gbURL.Controls.Add(Me.cbFields)
        Me.gbURL.Controls.Add(Me.txtURL)
        Me.gbURL.Name = "gbURL"
        Me.gbURL.TabStop = False
        '
        'cmdAutoformat
        '
        resources.ApplyResources(Me.cmdAutoformat, "cmdAutoformat")
        Me.cmdAutoformat.Name = "cmdAutoformat"
        Me.cmdAutoformat.UseVisualStyleBackColor = True
        '
        'lblFields
        '
        resources.ApplyResources(Me.lblFields, "lblFields")
        Me.lblFields.Name = "lblFields"
        '
        'cmdInsert
        '
        resources.ApplyResources(Me.cmdInsert, "cmdInsert")
        Me.cmdInsert.Name = "cmdInsert"
        '
        'cbFields
        '
        resources.ApplyResources(Me.cbFields, "cbFields")
        Me.cbFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFields.Name = "cbFields"
        Me.cbFields.Sorted = True
        '
        'txtURL
        '
        Me.txtURL.AcceptsTab = True
        resources.ApplyResources(Me.txtURL, "txtURL")
        Me.txtURL.ContextMenuStrip = Me.ctxURLEditior
        Me.txtURL.DetectUrls = False
        Me.txtURL.HideSelection = False
        Me.txtURL.Name = "txtURL"
        '
        'ctxURLEditior
        '
        Me.ctxURLEditior.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUndo, Me.mnuRedo, Me.ToolStripMenuItem1, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuDelete, Me.ToolStripMenuItem2, Me.mnuSelectAll})
        Me.ctxURLEditior.Name = "ctxURLEditior"
        resources.ApplyResources(Me.ctxURLEditior, "ctxURLEditior")
        '
        'mnuUndo
        '
        Me.mnuUndo.Name = "mnuUndo"
        resources.ApplyResources(Me.mnuUndo, "mnuUndo")
        '
        'mnuRedo
        '
        Me.mnuRedo.Name = "mnuRedo"
        resources.ApplyResources(Me.mnuRedo, "mnuRedo")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'mnuCut
        '
        Me.mnuCut.Name = "mnuCut"
        resources.ApplyResources(Me.mnuCut, "mnuCut")
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = "mnuCopy"
        resources.ApplyResources(Me.mnuCopy, "mnuCopy")
        '
        'mnuPaste
        '
        Me.mnuPaste.Name = "mnuPaste"
        resources.ApplyResources(Me.mnuPaste, "mnuPaste")
        '
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        resources.ApplyResources(Me.mnuDelete, "mnuDelete")
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        resources.ApplyResources(Me.mnuSelectAll, "mnuSelectAll")
        '
        'tpPrefManagement
        '
        Me.tpPrefManagement.Controls.Add(Me.GroupBox2)
        Me.tpPrefManagement.Controls.Add(Me.GroupBox9)
        resources.ApplyResources(Me.tpPrefManagement, "tpPrefManagement")
        Me.tpPrefManagement.Name = "tpPrefManagement"
        Me.tpPrefManagement.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.cbNeededRole)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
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
        'lblHeadline
        '
        resources.ApplyResources(Me.lblHeadline, "lblHeadline")
        Me.lblHeadline.Name = "lblHeadline"
        '
        'lblIcon
        '
        resources.ApplyResources(Me.lblIcon, "lblIcon")
        Me.lblIcon.ImageList = Me.ilIcons
        Me.lblIcon.Name = "lblIcon"
        '
        'ilIcons
        '
        Me.ilIcons.ImageStream = CType(resources.GetObject("ilIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilIcons.Images.SetKeyName(0, "2300_ACT_Contact_32.png")
        Me.ilIcons.Images.SetKeyName(1, "2301_ACT_Group_32.png")
        Me.ilIcons.Images.SetKeyName(2, "2302_ACT_Company_32.png")
        Me.ilIcons.Images.SetKeyName(3, "2303_ACT_Opportunity_32.png")
        '
        'ConfigBrowserTab
        '
        Me.AcceptButton = Me.cmdOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblHeadline)
        Me.Controls.Add(Me.lblIcon)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.PictureBox1)
        Me.MinimizeBox = False
        Me.Name = "ConfigBrowserTab"
        Me.ShowInTaskbar = False
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tpAllgemein.ResumeLayout(False)
        Me.tpAllgemein.PerformLayout()
        Me.gbOptions.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tpURL.ResumeLayout(False)
        Me.tpURL.PerformLayout()
        Me.gbURL.ResumeLayout(False)
        Me.ctxURLEditior.ResumeLayout(False)
        Me.tpPrefManagement.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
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
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblBeimAktualisieren As System.Windows.Forms.Label
    Friend WithEvents optRefreshOnlyPage As System.Windows.Forms.RadioButton
    Friend WithEvents optRefreshUrlAndPage As System.Windows.Forms.RadioButton
    Friend WithEvents chkUTF8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRefresh As System.Windows.Forms.CheckBox
    Friend WithEvents tpURL As System.Windows.Forms.TabPage
    Friend WithEvents gbURL As System.Windows.Forms.GroupBox
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents cbFields As System.Windows.Forms.ComboBox
    Friend WithEvents txtURL As System.Windows.Forms.RichTextBox
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents tpPrefManagement As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGlobalPref As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cbNeededRole As System.Windows.Forms.ComboBox
    Friend WithEvents cmdNext1 As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdNext2 As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdAutoformat As System.Windows.Forms.Button
    Friend WithEvents chkDisplayScriptErrors As System.Windows.Forms.CheckBox
    Friend WithEvents ctxURLEditior As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuUndo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRedo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
End Class
