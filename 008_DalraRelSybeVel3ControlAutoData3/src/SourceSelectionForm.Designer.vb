Partial Public Class SourceSelectionForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    '************************************************************************************************
    '*
    '* Windows Form Designer generated code
    '*
    '************************************************************************************************
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SourceSelectionForm))
        Me.cbFields = New System.Windows.Forms.ComboBox()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.PanelForm = New System.Windows.Forms.Panel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.gbCode = New System.Windows.Forms.GroupBox()
        Me.lblZeile = New System.Windows.Forms.Label()
        Me.cmdTesten = New System.Windows.Forms.Button()
        Me.lblFunctionEnd = New System.Windows.Forms.Label()
        Me.lblFunctionStart = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.RichTextBox()
        Me.menuContextMenu = New System.Windows.Forms.ContextMenu()
        Me.menuItemUndo = New System.Windows.Forms.MenuItem()
        Me.menuItemRedo = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.menuItemCut = New System.Windows.Forms.MenuItem()
        Me.menuItemCopy = New System.Windows.Forms.MenuItem()
        Me.menuItemPaste = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.menuItemSelectAll = New System.Windows.Forms.MenuItem()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.PanelEdit = New System.Windows.Forms.Panel()
        Me.gbEdit = New System.Windows.Forms.GroupBox()
        Me.tcEdit = New System.Windows.Forms.TabControl()
        Me.tpACTFelder = New System.Windows.Forms.TabPage()
        Me.gbOptionenFelder = New System.Windows.Forms.GroupBox()
        Me.lblAnführungszeichen = New System.Windows.Forms.Label()
        Me.chkStr = New System.Windows.Forms.CheckBox()
        Me.lblFeld = New System.Windows.Forms.Label()
        Me.gbVariantenFelder = New System.Windows.Forms.GroupBox()
        Me.optFeldname = New System.Windows.Forms.RadioButton()
        Me.optFeldplatzhalter = New System.Windows.Forms.RadioButton()
        Me.gbBeschreibungFelder = New System.Windows.Forms.GroupBox()
        Me.lblBeschreibungFelder2 = New System.Windows.Forms.Label()
        Me.lblBeschreibungFelder1 = New System.Windows.Forms.Label()
        Me.tpSetFieldValue = New System.Windows.Forms.TabPage()
        Me.gbBeschreibungSet = New System.Windows.Forms.GroupBox()
        Me.lblBeschreibungSet = New System.Windows.Forms.Label()
        Me.gbParameterSet = New System.Windows.Forms.GroupBox()
        Me.lblSField2 = New System.Windows.Forms.Label()
        Me.lblSValue = New System.Windows.Forms.Label()
        Me.lblBOverwriteAlways = New System.Windows.Forms.Label()
        Me.chkOverwriteAlways = New System.Windows.Forms.CheckBox()
        Me.txtValueSet = New System.Windows.Forms.TextBox()
        Me.cbFieldsSet = New System.Windows.Forms.ComboBox()
        Me.gbFunkModeSet = New System.Windows.Forms.GroupBox()
        Me.optFunctionSet2 = New System.Windows.Forms.RadioButton()
        Me.optFunctionSet1 = New System.Windows.Forms.RadioButton()
        Me.cmdInsertSet = New System.Windows.Forms.Button()
        Me.tpGetFieldValue = New System.Windows.Forms.TabPage()
        Me.gbBeschreibungGet = New System.Windows.Forms.GroupBox()
        Me.lblBeschreibungGet = New System.Windows.Forms.Label()
        Me.gbParameterGet = New System.Windows.Forms.GroupBox()
        Me.cbFieldsGet = New System.Windows.Forms.ComboBox()
        Me.lblSField = New System.Windows.Forms.Label()
        Me.gbFunkModeGet = New System.Windows.Forms.GroupBox()
        Me.optFunctionGet1 = New System.Windows.Forms.RadioButton()
        Me.cmdInsertGet = New System.Windows.Forms.Button()
        Me.tpSelectString = New System.Windows.Forms.TabPage()
        Me.gbBeschreibungSelect = New System.Windows.Forms.GroupBox()
        Me.lblBeschreibungSelect = New System.Windows.Forms.Label()
        Me.gbParameterSelect = New System.Windows.Forms.GroupBox()
        Me.lblDropdownListen = New System.Windows.Forms.Label()
        Me.lblSourceComment = New System.Windows.Forms.Label()
        Me.txtPreselectionSelect = New System.Windows.Forms.TextBox()
        Me.txtDescriptionSelect = New System.Windows.Forms.TextBox()
        Me.lblSSearchTerm = New System.Windows.Forms.Label()
        Me.cmdSelectPicklists = New System.Windows.Forms.Button()
        Me.txtStringList = New System.Windows.Forms.TextBox()
        Me.gbFunkModeSelect = New System.Windows.Forms.GroupBox()
        Me.optFunctionSelect2 = New System.Windows.Forms.RadioButton()
        Me.optFunctionSelect1 = New System.Windows.Forms.RadioButton()
        Me.cmdInsertSelect = New System.Windows.Forms.Button()
        Me.tpUsePicklist = New System.Windows.Forms.TabPage()
        Me.cmdInsertUse = New System.Windows.Forms.Button()
        Me.gbParameterUse = New System.Windows.Forms.GroupBox()
        Me.chkExpendable = New System.Windows.Forms.CheckBox()
        Me.cbTargetField = New System.Windows.Forms.ComboBox()
        Me.txtSourceCommentUse = New System.Windows.Forms.TextBox()
        Me.txtSearchTermUse = New System.Windows.Forms.TextBox()
        Me.cbPicklist = New System.Windows.Forms.ComboBox()
        Me.lblMultiple = New System.Windows.Forms.Label()
        Me.lblExpandable = New System.Windows.Forms.Label()
        Me.lblTargetField = New System.Windows.Forms.Label()
        Me.lblSourceComment2 = New System.Windows.Forms.Label()
        Me.lblSearchTerm = New System.Windows.Forms.Label()
        Me.lblPicklist = New System.Windows.Forms.Label()
        Me.chkMultiple = New System.Windows.Forms.CheckBox()
        Me.gbFunkModeUse = New System.Windows.Forms.GroupBox()
        Me.optFunctionUse4 = New System.Windows.Forms.RadioButton()
        Me.optFunctionUse3 = New System.Windows.Forms.RadioButton()
        Me.optFunctionUse2 = New System.Windows.Forms.RadioButton()
        Me.optFunctionUse1 = New System.Windows.Forms.RadioButton()
        Me.gbBeschreibungUse = New System.Windows.Forms.GroupBox()
        Me.lblBeschreibungUse = New System.Windows.Forms.Label()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelForm.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.gbCode.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.gbEdit.SuspendLayout()
        Me.tcEdit.SuspendLayout()
        Me.tpACTFelder.SuspendLayout()
        Me.gbOptionenFelder.SuspendLayout()
        Me.gbVariantenFelder.SuspendLayout()
        Me.gbBeschreibungFelder.SuspendLayout()
        Me.tpSetFieldValue.SuspendLayout()
        Me.gbBeschreibungSet.SuspendLayout()
        Me.gbParameterSet.SuspendLayout()
        Me.gbFunkModeSet.SuspendLayout()
        Me.tpGetFieldValue.SuspendLayout()
        Me.gbBeschreibungGet.SuspendLayout()
        Me.gbParameterGet.SuspendLayout()
        Me.gbFunkModeGet.SuspendLayout()
        Me.tpSelectString.SuspendLayout()
        Me.gbBeschreibungSelect.SuspendLayout()
        Me.gbParameterSelect.SuspendLayout()
        Me.gbFunkModeSelect.SuspendLayout()
        Me.tpUsePicklist.SuspendLayout()
        Me.gbParameterUse.SuspendLayout()
        Me.gbFunkModeUse.SuspendLayout()
        Me.gbBeschreibungUse.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbFields
        '
        Me.cbFields.AccessibleDescription = resources.GetString("cbFields.AccessibleDescription")
        Me.cbFields.AccessibleName = resources.GetString("cbFields.AccessibleName")
        Me.cbFields.Anchor = CType(resources.GetObject("cbFields.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cbFields.BackgroundImage = CType(resources.GetObject("cbFields.BackgroundImage"), System.Drawing.Image)
        Me.cbFields.Dock = CType(resources.GetObject("cbFields.Dock"), System.Windows.Forms.DockStyle)
        Me.cbFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFields.Enabled = CType(resources.GetObject("cbFields.Enabled"), Boolean)
        Me.cbFields.Font = CType(resources.GetObject("cbFields.Font"), System.Drawing.Font)
        Me.cbFields.ImeMode = CType(resources.GetObject("cbFields.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cbFields.IntegralHeight = CType(resources.GetObject("cbFields.IntegralHeight"), Boolean)
        Me.cbFields.ItemHeight = CType(resources.GetObject("cbFields.ItemHeight"), Integer)
        Me.cbFields.Location = CType(resources.GetObject("cbFields.Location"), System.Drawing.Point)
        Me.cbFields.MaxDropDownItems = CType(resources.GetObject("cbFields.MaxDropDownItems"), Integer)
        Me.cbFields.MaxLength = CType(resources.GetObject("cbFields.MaxLength"), Integer)
        Me.cbFields.Name = "cbFields"
        Me.cbFields.RightToLeft = CType(resources.GetObject("cbFields.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cbFields.Size = CType(resources.GetObject("cbFields.Size"), System.Drawing.Size)
        Me.cbFields.Sorted = True
        Me.cbFields.TabIndex = CType(resources.GetObject("cbFields.TabIndex"), Integer)
        Me.cbFields.Text = resources.GetString("cbFields.Text")
        Me.ToolTip.SetToolTip(Me.cbFields, resources.GetString("cbFields.ToolTip"))
        Me.cbFields.Visible = CType(resources.GetObject("cbFields.Visible"), Boolean)
        '
        'cmdInsert
        '
        Me.cmdInsert.AccessibleDescription = resources.GetString("cmdInsert.AccessibleDescription")
        Me.cmdInsert.AccessibleName = resources.GetString("cmdInsert.AccessibleName")
        Me.cmdInsert.Anchor = CType(resources.GetObject("cmdInsert.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.BackgroundImage = CType(resources.GetObject("cmdInsert.BackgroundImage"), System.Drawing.Image)
        Me.cmdInsert.Dock = CType(resources.GetObject("cmdInsert.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdInsert.Enabled = CType(resources.GetObject("cmdInsert.Enabled"), Boolean)
        Me.cmdInsert.FlatStyle = CType(resources.GetObject("cmdInsert.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdInsert.Font = CType(resources.GetObject("cmdInsert.Font"), System.Drawing.Font)
        Me.cmdInsert.Image = CType(resources.GetObject("cmdInsert.Image"), System.Drawing.Image)
        Me.cmdInsert.ImageAlign = CType(resources.GetObject("cmdInsert.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdInsert.ImageIndex = CType(resources.GetObject("cmdInsert.ImageIndex"), Integer)
        Me.cmdInsert.ImeMode = CType(resources.GetObject("cmdInsert.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdInsert.Location = CType(resources.GetObject("cmdInsert.Location"), System.Drawing.Point)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.RightToLeft = CType(resources.GetObject("cmdInsert.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdInsert.Size = CType(resources.GetObject("cmdInsert.Size"), System.Drawing.Size)
        Me.cmdInsert.TabIndex = CType(resources.GetObject("cmdInsert.TabIndex"), Integer)
        Me.cmdInsert.Text = resources.GetString("cmdInsert.Text")
        Me.cmdInsert.TextAlign = CType(resources.GetObject("cmdInsert.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdInsert, resources.GetString("cmdInsert.ToolTip"))
        Me.cmdInsert.Visible = CType(resources.GetObject("cmdInsert.Visible"), Boolean)
        '
        'cmdCancel
        '
        Me.cmdCancel.AccessibleDescription = resources.GetString("cmdCancel.AccessibleDescription")
        Me.cmdCancel.AccessibleName = resources.GetString("cmdCancel.AccessibleName")
        Me.cmdCancel.Anchor = CType(resources.GetObject("cmdCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackgroundImage = CType(resources.GetObject("cmdCancel.BackgroundImage"), System.Drawing.Image)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = CType(resources.GetObject("cmdCancel.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdCancel.Enabled = CType(resources.GetObject("cmdCancel.Enabled"), Boolean)
        Me.cmdCancel.FlatStyle = CType(resources.GetObject("cmdCancel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdCancel.Font = CType(resources.GetObject("cmdCancel.Font"), System.Drawing.Font)
        Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
        Me.cmdCancel.ImageAlign = CType(resources.GetObject("cmdCancel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdCancel.ImageIndex = CType(resources.GetObject("cmdCancel.ImageIndex"), Integer)
        Me.cmdCancel.ImeMode = CType(resources.GetObject("cmdCancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdCancel.Location = CType(resources.GetObject("cmdCancel.Location"), System.Drawing.Point)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = CType(resources.GetObject("cmdCancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdCancel.Size = CType(resources.GetObject("cmdCancel.Size"), System.Drawing.Size)
        Me.cmdCancel.TabIndex = CType(resources.GetObject("cmdCancel.TabIndex"), Integer)
        Me.cmdCancel.Text = resources.GetString("cmdCancel.Text")
        Me.cmdCancel.TextAlign = CType(resources.GetObject("cmdCancel.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdCancel, resources.GetString("cmdCancel.ToolTip"))
        Me.cmdCancel.Visible = CType(resources.GetObject("cmdCancel.Visible"), Boolean)
        '
        'cmdOK
        '
        Me.cmdOK.AccessibleDescription = resources.GetString("cmdOK.AccessibleDescription")
        Me.cmdOK.AccessibleName = resources.GetString("cmdOK.AccessibleName")
        Me.cmdOK.Anchor = CType(resources.GetObject("cmdOK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.BackgroundImage = CType(resources.GetObject("cmdOK.BackgroundImage"), System.Drawing.Image)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Dock = CType(resources.GetObject("cmdOK.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdOK.Enabled = CType(resources.GetObject("cmdOK.Enabled"), Boolean)
        Me.cmdOK.FlatStyle = CType(resources.GetObject("cmdOK.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdOK.Font = CType(resources.GetObject("cmdOK.Font"), System.Drawing.Font)
        Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
        Me.cmdOK.ImageAlign = CType(resources.GetObject("cmdOK.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdOK.ImageIndex = CType(resources.GetObject("cmdOK.ImageIndex"), Integer)
        Me.cmdOK.ImeMode = CType(resources.GetObject("cmdOK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdOK.Location = CType(resources.GetObject("cmdOK.Location"), System.Drawing.Point)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = CType(resources.GetObject("cmdOK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdOK.Size = CType(resources.GetObject("cmdOK.Size"), System.Drawing.Size)
        Me.cmdOK.TabIndex = CType(resources.GetObject("cmdOK.TabIndex"), Integer)
        Me.cmdOK.Text = resources.GetString("cmdOK.Text")
        Me.cmdOK.TextAlign = CType(resources.GetObject("cmdOK.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdOK, resources.GetString("cmdOK.ToolTip"))
        Me.cmdOK.Visible = CType(resources.GetObject("cmdOK.Visible"), Boolean)
        '
        'PanelForm
        '
        Me.PanelForm.AccessibleDescription = resources.GetString("PanelForm.AccessibleDescription")
        Me.PanelForm.AccessibleName = resources.GetString("PanelForm.AccessibleName")
        Me.PanelForm.Anchor = CType(resources.GetObject("PanelForm.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelForm.AutoScroll = CType(resources.GetObject("PanelForm.AutoScroll"), Boolean)
        Me.PanelForm.AutoScrollMargin = CType(resources.GetObject("PanelForm.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelForm.AutoScrollMinSize = CType(resources.GetObject("PanelForm.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelForm.BackgroundImage = CType(resources.GetObject("PanelForm.BackgroundImage"), System.Drawing.Image)
        Me.PanelForm.Controls.Add(Me.PanelMain)
        Me.PanelForm.Controls.Add(Me.Splitter)
        Me.PanelForm.Controls.Add(Me.PanelEdit)
        Me.PanelForm.Controls.Add(Me.PanelBottom)
        Me.PanelForm.Dock = CType(resources.GetObject("PanelForm.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelForm.Enabled = CType(resources.GetObject("PanelForm.Enabled"), Boolean)
        Me.PanelForm.Font = CType(resources.GetObject("PanelForm.Font"), System.Drawing.Font)
        Me.PanelForm.ImeMode = CType(resources.GetObject("PanelForm.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelForm.Location = CType(resources.GetObject("PanelForm.Location"), System.Drawing.Point)
        Me.PanelForm.Name = "PanelForm"
        Me.PanelForm.RightToLeft = CType(resources.GetObject("PanelForm.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelForm.Size = CType(resources.GetObject("PanelForm.Size"), System.Drawing.Size)
        Me.PanelForm.TabIndex = CType(resources.GetObject("PanelForm.TabIndex"), Integer)
        Me.PanelForm.Text = resources.GetString("PanelForm.Text")
        Me.ToolTip.SetToolTip(Me.PanelForm, resources.GetString("PanelForm.ToolTip"))
        Me.PanelForm.Visible = CType(resources.GetObject("PanelForm.Visible"), Boolean)
        '
        'PanelMain
        '
        Me.PanelMain.AccessibleDescription = resources.GetString("PanelMain.AccessibleDescription")
        Me.PanelMain.AccessibleName = resources.GetString("PanelMain.AccessibleName")
        Me.PanelMain.Anchor = CType(resources.GetObject("PanelMain.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelMain.AutoScroll = CType(resources.GetObject("PanelMain.AutoScroll"), Boolean)
        Me.PanelMain.AutoScrollMargin = CType(resources.GetObject("PanelMain.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelMain.AutoScrollMinSize = CType(resources.GetObject("PanelMain.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelMain.BackgroundImage = CType(resources.GetObject("PanelMain.BackgroundImage"), System.Drawing.Image)
        Me.PanelMain.Controls.Add(Me.gbCode)
        Me.PanelMain.Dock = CType(resources.GetObject("PanelMain.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelMain.Enabled = CType(resources.GetObject("PanelMain.Enabled"), Boolean)
        Me.PanelMain.Font = CType(resources.GetObject("PanelMain.Font"), System.Drawing.Font)
        Me.PanelMain.ImeMode = CType(resources.GetObject("PanelMain.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelMain.Location = CType(resources.GetObject("PanelMain.Location"), System.Drawing.Point)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.RightToLeft = CType(resources.GetObject("PanelMain.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelMain.Size = CType(resources.GetObject("PanelMain.Size"), System.Drawing.Size)
        Me.PanelMain.TabIndex = CType(resources.GetObject("PanelMain.TabIndex"), Integer)
        Me.PanelMain.Text = resources.GetString("PanelMain.Text")
        Me.ToolTip.SetToolTip(Me.PanelMain, resources.GetString("PanelMain.ToolTip"))
        Me.PanelMain.Visible = CType(resources.GetObject("PanelMain.Visible"), Boolean)
        '
        'gbCode
        '
        Me.gbCode.AccessibleDescription = resources.GetString("gbCode.AccessibleDescription")
        Me.gbCode.AccessibleName = resources.GetString("gbCode.AccessibleName")
        Me.gbCode.Anchor = CType(resources.GetObject("gbCode.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbCode.BackgroundImage = CType(resources.GetObject("gbCode.BackgroundImage"), System.Drawing.Image)
        Me.gbCode.Controls.Add(Me.lblZeile)
        Me.gbCode.Controls.Add(Me.cmdTesten)
        Me.gbCode.Controls.Add(Me.lblFunctionEnd)
        Me.gbCode.Controls.Add(Me.lblFunctionStart)
        Me.gbCode.Controls.Add(Me.txtCode)
        Me.gbCode.Dock = CType(resources.GetObject("gbCode.Dock"), System.Windows.Forms.DockStyle)
        Me.gbCode.Enabled = CType(resources.GetObject("gbCode.Enabled"), Boolean)
        Me.gbCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbCode.Font = CType(resources.GetObject("gbCode.Font"), System.Drawing.Font)
        Me.gbCode.ImeMode = CType(resources.GetObject("gbCode.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbCode.Location = CType(resources.GetObject("gbCode.Location"), System.Drawing.Point)
        Me.gbCode.Name = "gbCode"
        Me.gbCode.RightToLeft = CType(resources.GetObject("gbCode.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbCode.Size = CType(resources.GetObject("gbCode.Size"), System.Drawing.Size)
        Me.gbCode.TabIndex = CType(resources.GetObject("gbCode.TabIndex"), Integer)
        Me.gbCode.TabStop = False
        Me.gbCode.Text = resources.GetString("gbCode.Text")
        Me.ToolTip.SetToolTip(Me.gbCode, resources.GetString("gbCode.ToolTip"))
        Me.gbCode.Visible = CType(resources.GetObject("gbCode.Visible"), Boolean)
        '
        'lblZeile
        '
        Me.lblZeile.AccessibleDescription = resources.GetString("lblZeile.AccessibleDescription")
        Me.lblZeile.AccessibleName = resources.GetString("lblZeile.AccessibleName")
        Me.lblZeile.Anchor = CType(resources.GetObject("lblZeile.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblZeile.AutoSize = CType(resources.GetObject("lblZeile.AutoSize"), Boolean)
        Me.lblZeile.Dock = CType(resources.GetObject("lblZeile.Dock"), System.Windows.Forms.DockStyle)
        Me.lblZeile.Enabled = CType(resources.GetObject("lblZeile.Enabled"), Boolean)
        Me.lblZeile.Font = CType(resources.GetObject("lblZeile.Font"), System.Drawing.Font)
        Me.lblZeile.Image = CType(resources.GetObject("lblZeile.Image"), System.Drawing.Image)
        Me.lblZeile.ImageAlign = CType(resources.GetObject("lblZeile.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblZeile.ImageIndex = CType(resources.GetObject("lblZeile.ImageIndex"), Integer)
        Me.lblZeile.ImeMode = CType(resources.GetObject("lblZeile.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblZeile.Location = CType(resources.GetObject("lblZeile.Location"), System.Drawing.Point)
        Me.lblZeile.Name = "lblZeile"
        Me.lblZeile.RightToLeft = CType(resources.GetObject("lblZeile.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblZeile.Size = CType(resources.GetObject("lblZeile.Size"), System.Drawing.Size)
        Me.lblZeile.TabIndex = CType(resources.GetObject("lblZeile.TabIndex"), Integer)
        Me.lblZeile.Text = resources.GetString("lblZeile.Text")
        Me.lblZeile.TextAlign = CType(resources.GetObject("lblZeile.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblZeile, resources.GetString("lblZeile.ToolTip"))
        Me.lblZeile.Visible = CType(resources.GetObject("lblZeile.Visible"), Boolean)
        '
        'cmdTesten
        '
        Me.cmdTesten.AccessibleDescription = resources.GetString("cmdTesten.AccessibleDescription")
        Me.cmdTesten.AccessibleName = resources.GetString("cmdTesten.AccessibleName")
        Me.cmdTesten.Anchor = CType(resources.GetObject("cmdTesten.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdTesten.BackColor = System.Drawing.SystemColors.Window
        Me.cmdTesten.BackgroundImage = CType(resources.GetObject("cmdTesten.BackgroundImage"), System.Drawing.Image)
        Me.cmdTesten.Dock = CType(resources.GetObject("cmdTesten.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdTesten.Enabled = CType(resources.GetObject("cmdTesten.Enabled"), Boolean)
        Me.cmdTesten.FlatStyle = CType(resources.GetObject("cmdTesten.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdTesten.Font = CType(resources.GetObject("cmdTesten.Font"), System.Drawing.Font)
        Me.cmdTesten.Image = CType(resources.GetObject("cmdTesten.Image"), System.Drawing.Image)
        Me.cmdTesten.ImageAlign = CType(resources.GetObject("cmdTesten.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdTesten.ImageIndex = CType(resources.GetObject("cmdTesten.ImageIndex"), Integer)
        Me.cmdTesten.ImeMode = CType(resources.GetObject("cmdTesten.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdTesten.Location = CType(resources.GetObject("cmdTesten.Location"), System.Drawing.Point)
        Me.cmdTesten.Name = "cmdTesten"
        Me.cmdTesten.RightToLeft = CType(resources.GetObject("cmdTesten.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdTesten.Size = CType(resources.GetObject("cmdTesten.Size"), System.Drawing.Size)
        Me.cmdTesten.TabIndex = CType(resources.GetObject("cmdTesten.TabIndex"), Integer)
        Me.cmdTesten.Text = resources.GetString("cmdTesten.Text")
        Me.cmdTesten.TextAlign = CType(resources.GetObject("cmdTesten.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdTesten, resources.GetString("cmdTesten.ToolTip"))
        Me.cmdTesten.Visible = CType(resources.GetObject("cmdTesten.Visible"), Boolean)
        '
        'lblFunctionEnd
        '
        Me.lblFunctionEnd.AccessibleDescription = resources.GetString("lblFunctionEnd.AccessibleDescription")
        Me.lblFunctionEnd.AccessibleName = resources.GetString("lblFunctionEnd.AccessibleName")
        Me.lblFunctionEnd.Anchor = CType(resources.GetObject("lblFunctionEnd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblFunctionEnd.AutoSize = CType(resources.GetObject("lblFunctionEnd.AutoSize"), Boolean)
        Me.lblFunctionEnd.BackColor = System.Drawing.SystemColors.Window
        Me.lblFunctionEnd.Dock = CType(resources.GetObject("lblFunctionEnd.Dock"), System.Windows.Forms.DockStyle)
        Me.lblFunctionEnd.Enabled = CType(resources.GetObject("lblFunctionEnd.Enabled"), Boolean)
        Me.lblFunctionEnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFunctionEnd.Font = CType(resources.GetObject("lblFunctionEnd.Font"), System.Drawing.Font)
        Me.lblFunctionEnd.Image = CType(resources.GetObject("lblFunctionEnd.Image"), System.Drawing.Image)
        Me.lblFunctionEnd.ImageAlign = CType(resources.GetObject("lblFunctionEnd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblFunctionEnd.ImageIndex = CType(resources.GetObject("lblFunctionEnd.ImageIndex"), Integer)
        Me.lblFunctionEnd.ImeMode = CType(resources.GetObject("lblFunctionEnd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblFunctionEnd.Location = CType(resources.GetObject("lblFunctionEnd.Location"), System.Drawing.Point)
        Me.lblFunctionEnd.Name = "lblFunctionEnd"
        Me.lblFunctionEnd.RightToLeft = CType(resources.GetObject("lblFunctionEnd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblFunctionEnd.Size = CType(resources.GetObject("lblFunctionEnd.Size"), System.Drawing.Size)
        Me.lblFunctionEnd.TabIndex = CType(resources.GetObject("lblFunctionEnd.TabIndex"), Integer)
        Me.lblFunctionEnd.Text = resources.GetString("lblFunctionEnd.Text")
        Me.lblFunctionEnd.TextAlign = CType(resources.GetObject("lblFunctionEnd.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblFunctionEnd, resources.GetString("lblFunctionEnd.ToolTip"))
        Me.lblFunctionEnd.Visible = CType(resources.GetObject("lblFunctionEnd.Visible"), Boolean)
        '
        'lblFunctionStart
        '
        Me.lblFunctionStart.AccessibleDescription = resources.GetString("lblFunctionStart.AccessibleDescription")
        Me.lblFunctionStart.AccessibleName = resources.GetString("lblFunctionStart.AccessibleName")
        Me.lblFunctionStart.Anchor = CType(resources.GetObject("lblFunctionStart.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblFunctionStart.AutoSize = CType(resources.GetObject("lblFunctionStart.AutoSize"), Boolean)
        Me.lblFunctionStart.BackColor = System.Drawing.SystemColors.Window
        Me.lblFunctionStart.Dock = CType(resources.GetObject("lblFunctionStart.Dock"), System.Windows.Forms.DockStyle)
        Me.lblFunctionStart.Enabled = CType(resources.GetObject("lblFunctionStart.Enabled"), Boolean)
        Me.lblFunctionStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFunctionStart.Font = CType(resources.GetObject("lblFunctionStart.Font"), System.Drawing.Font)
        Me.lblFunctionStart.Image = CType(resources.GetObject("lblFunctionStart.Image"), System.Drawing.Image)
        Me.lblFunctionStart.ImageAlign = CType(resources.GetObject("lblFunctionStart.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblFunctionStart.ImageIndex = CType(resources.GetObject("lblFunctionStart.ImageIndex"), Integer)
        Me.lblFunctionStart.ImeMode = CType(resources.GetObject("lblFunctionStart.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblFunctionStart.Location = CType(resources.GetObject("lblFunctionStart.Location"), System.Drawing.Point)
        Me.lblFunctionStart.Name = "lblFunctionStart"
        Me.lblFunctionStart.RightToLeft = CType(resources.GetObject("lblFunctionStart.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblFunctionStart.Size = CType(resources.GetObject("lblFunctionStart.Size"), System.Drawing.Size)
        Me.lblFunctionStart.TabIndex = CType(resources.GetObject("lblFunctionStart.TabIndex"), Integer)
        Me.lblFunctionStart.Text = resources.GetString("lblFunctionStart.Text")
        Me.lblFunctionStart.TextAlign = CType(resources.GetObject("lblFunctionStart.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblFunctionStart, resources.GetString("lblFunctionStart.ToolTip"))
        Me.lblFunctionStart.Visible = CType(resources.GetObject("lblFunctionStart.Visible"), Boolean)
        '
        'txtCode
        '
        Me.txtCode.AcceptsTab = True
        Me.txtCode.AccessibleDescription = resources.GetString("txtCode.AccessibleDescription")
        Me.txtCode.AccessibleName = resources.GetString("txtCode.AccessibleName")
        Me.txtCode.Anchor = CType(resources.GetObject("txtCode.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtCode.AutoSize = CType(resources.GetObject("txtCode.AutoSize"), Boolean)
        Me.txtCode.BackgroundImage = CType(resources.GetObject("txtCode.BackgroundImage"), System.Drawing.Image)
        Me.txtCode.BulletIndent = CType(resources.GetObject("txtCode.BulletIndent"), Integer)
        Me.txtCode.ContextMenu = Me.menuContextMenu
        Me.txtCode.Dock = CType(resources.GetObject("txtCode.Dock"), System.Windows.Forms.DockStyle)
        Me.txtCode.Enabled = CType(resources.GetObject("txtCode.Enabled"), Boolean)
        Me.txtCode.Font = CType(resources.GetObject("txtCode.Font"), System.Drawing.Font)
        Me.txtCode.HideSelection = False
        Me.txtCode.ImeMode = CType(resources.GetObject("txtCode.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtCode.Location = CType(resources.GetObject("txtCode.Location"), System.Drawing.Point)
        Me.txtCode.MaxLength = CType(resources.GetObject("txtCode.MaxLength"), Integer)
        Me.txtCode.Multiline = CType(resources.GetObject("txtCode.Multiline"), Boolean)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.RightMargin = CType(resources.GetObject("txtCode.RightMargin"), Integer)
        Me.txtCode.RightToLeft = CType(resources.GetObject("txtCode.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtCode.ScrollBars = CType(resources.GetObject("txtCode.ScrollBars"), System.Windows.Forms.RichTextBoxScrollBars)
        Me.txtCode.Size = CType(resources.GetObject("txtCode.Size"), System.Drawing.Size)
        Me.txtCode.TabIndex = CType(resources.GetObject("txtCode.TabIndex"), Integer)
        Me.txtCode.Text = resources.GetString("txtCode.Text")
        Me.ToolTip.SetToolTip(Me.txtCode, resources.GetString("txtCode.ToolTip"))
        Me.txtCode.Visible = CType(resources.GetObject("txtCode.Visible"), Boolean)
        Me.txtCode.WordWrap = CType(resources.GetObject("txtCode.WordWrap"), Boolean)
        Me.txtCode.ZoomFactor = CType(resources.GetObject("txtCode.ZoomFactor"), Single)
        '
        'menuContextMenu
        '
        Me.menuContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuItemUndo, Me.menuItemRedo, Me.MenuItem2, Me.menuItemCut, Me.menuItemCopy, Me.menuItemPaste, Me.MenuItem3, Me.menuItemSelectAll})
        Me.menuContextMenu.RightToLeft = CType(resources.GetObject("menuContextMenu.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'menuItemUndo
        '
        Me.menuItemUndo.Enabled = CType(resources.GetObject("menuItemUndo.Enabled"), Boolean)
        Me.menuItemUndo.Index = 0
        Me.menuItemUndo.Shortcut = CType(resources.GetObject("menuItemUndo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.menuItemUndo.ShowShortcut = CType(resources.GetObject("menuItemUndo.ShowShortcut"), Boolean)
        Me.menuItemUndo.Text = resources.GetString("menuItemUndo.Text")
        Me.menuItemUndo.Visible = CType(resources.GetObject("menuItemUndo.Visible"), Boolean)
        '
        'menuItemRedo
        '
        Me.menuItemRedo.Enabled = CType(resources.GetObject("menuItemRedo.Enabled"), Boolean)
        Me.menuItemRedo.Index = 1
        Me.menuItemRedo.Shortcut = CType(resources.GetObject("menuItemRedo.Shortcut"), System.Windows.Forms.Shortcut)
        Me.menuItemRedo.ShowShortcut = CType(resources.GetObject("menuItemRedo.ShowShortcut"), Boolean)
        Me.menuItemRedo.Text = resources.GetString("menuItemRedo.Text")
        Me.menuItemRedo.Visible = CType(resources.GetObject("menuItemRedo.Visible"), Boolean)
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = CType(resources.GetObject("MenuItem2.Enabled"), Boolean)
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Shortcut = CType(resources.GetObject("MenuItem2.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem2.ShowShortcut = CType(resources.GetObject("MenuItem2.ShowShortcut"), Boolean)
        Me.MenuItem2.Text = resources.GetString("MenuItem2.Text")
        Me.MenuItem2.Visible = CType(resources.GetObject("MenuItem2.Visible"), Boolean)
        '
        'menuItemCut
        '
        Me.menuItemCut.Enabled = CType(resources.GetObject("menuItemCut.Enabled"), Boolean)
        Me.menuItemCut.Index = 3
        Me.menuItemCut.Shortcut = CType(resources.GetObject("menuItemCut.Shortcut"), System.Windows.Forms.Shortcut)
        Me.menuItemCut.ShowShortcut = CType(resources.GetObject("menuItemCut.ShowShortcut"), Boolean)
        Me.menuItemCut.Text = resources.GetString("menuItemCut.Text")
        Me.menuItemCut.Visible = CType(resources.GetObject("menuItemCut.Visible"), Boolean)
        '
        'menuItemCopy
        '
        Me.menuItemCopy.Enabled = CType(resources.GetObject("menuItemCopy.Enabled"), Boolean)
        Me.menuItemCopy.Index = 4
        Me.menuItemCopy.Shortcut = CType(resources.GetObject("menuItemCopy.Shortcut"), System.Windows.Forms.Shortcut)
        Me.menuItemCopy.ShowShortcut = CType(resources.GetObject("menuItemCopy.ShowShortcut"), Boolean)
        Me.menuItemCopy.Text = resources.GetString("menuItemCopy.Text")
        Me.menuItemCopy.Visible = CType(resources.GetObject("menuItemCopy.Visible"), Boolean)
        '
        'menuItemPaste
        '
        Me.menuItemPaste.Enabled = CType(resources.GetObject("menuItemPaste.Enabled"), Boolean)
        Me.menuItemPaste.Index = 5
        Me.menuItemPaste.Shortcut = CType(resources.GetObject("menuItemPaste.Shortcut"), System.Windows.Forms.Shortcut)
        Me.menuItemPaste.ShowShortcut = CType(resources.GetObject("menuItemPaste.ShowShortcut"), Boolean)
        Me.menuItemPaste.Text = resources.GetString("menuItemPaste.Text")
        Me.menuItemPaste.Visible = CType(resources.GetObject("menuItemPaste.Visible"), Boolean)
        '
        'MenuItem3
        '
        Me.MenuItem3.Enabled = CType(resources.GetObject("MenuItem3.Enabled"), Boolean)
        Me.MenuItem3.Index = 6
        Me.MenuItem3.Shortcut = CType(resources.GetObject("MenuItem3.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem3.ShowShortcut = CType(resources.GetObject("MenuItem3.ShowShortcut"), Boolean)
        Me.MenuItem3.Text = resources.GetString("MenuItem3.Text")
        Me.MenuItem3.Visible = CType(resources.GetObject("MenuItem3.Visible"), Boolean)
        '
        'menuItemSelectAll
        '
        Me.menuItemSelectAll.Enabled = CType(resources.GetObject("menuItemSelectAll.Enabled"), Boolean)
        Me.menuItemSelectAll.Index = 7
        Me.menuItemSelectAll.Shortcut = CType(resources.GetObject("menuItemSelectAll.Shortcut"), System.Windows.Forms.Shortcut)
        Me.menuItemSelectAll.ShowShortcut = CType(resources.GetObject("menuItemSelectAll.ShowShortcut"), Boolean)
        Me.menuItemSelectAll.Text = resources.GetString("menuItemSelectAll.Text")
        Me.menuItemSelectAll.Visible = CType(resources.GetObject("menuItemSelectAll.Visible"), Boolean)
        '
        'Splitter
        '
        Me.Splitter.AccessibleDescription = resources.GetString("Splitter.AccessibleDescription")
        Me.Splitter.AccessibleName = resources.GetString("Splitter.AccessibleName")
        Me.Splitter.Anchor = CType(resources.GetObject("Splitter.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Splitter.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter.BackgroundImage = CType(resources.GetObject("Splitter.BackgroundImage"), System.Drawing.Image)
        Me.Splitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter.Dock = CType(resources.GetObject("Splitter.Dock"), System.Windows.Forms.DockStyle)
        Me.Splitter.Enabled = CType(resources.GetObject("Splitter.Enabled"), Boolean)
        Me.Splitter.Font = CType(resources.GetObject("Splitter.Font"), System.Drawing.Font)
        Me.Splitter.ImeMode = CType(resources.GetObject("Splitter.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Splitter.Location = CType(resources.GetObject("Splitter.Location"), System.Drawing.Point)
        Me.Splitter.MinExtra = CType(resources.GetObject("Splitter.MinExtra"), Integer)
        Me.Splitter.MinSize = CType(resources.GetObject("Splitter.MinSize"), Integer)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.RightToLeft = CType(resources.GetObject("Splitter.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Splitter.Size = CType(resources.GetObject("Splitter.Size"), System.Drawing.Size)
        Me.Splitter.TabIndex = CType(resources.GetObject("Splitter.TabIndex"), Integer)
        Me.Splitter.TabStop = False
        Me.ToolTip.SetToolTip(Me.Splitter, resources.GetString("Splitter.ToolTip"))
        Me.Splitter.Visible = CType(resources.GetObject("Splitter.Visible"), Boolean)
        '
        'PanelEdit
        '
        Me.PanelEdit.AccessibleDescription = resources.GetString("PanelEdit.AccessibleDescription")
        Me.PanelEdit.AccessibleName = resources.GetString("PanelEdit.AccessibleName")
        Me.PanelEdit.Anchor = CType(resources.GetObject("PanelEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelEdit.AutoScroll = CType(resources.GetObject("PanelEdit.AutoScroll"), Boolean)
        Me.PanelEdit.AutoScrollMargin = CType(resources.GetObject("PanelEdit.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelEdit.AutoScrollMinSize = CType(resources.GetObject("PanelEdit.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelEdit.BackgroundImage = CType(resources.GetObject("PanelEdit.BackgroundImage"), System.Drawing.Image)
        Me.PanelEdit.Controls.Add(Me.gbEdit)
        Me.PanelEdit.Dock = CType(resources.GetObject("PanelEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelEdit.Enabled = CType(resources.GetObject("PanelEdit.Enabled"), Boolean)
        Me.PanelEdit.Font = CType(resources.GetObject("PanelEdit.Font"), System.Drawing.Font)
        Me.PanelEdit.ImeMode = CType(resources.GetObject("PanelEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelEdit.Location = CType(resources.GetObject("PanelEdit.Location"), System.Drawing.Point)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
    End Sub


#End Region

End Class
