Partial Public Class SourceSelectionForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SourceSelectionForm))
        '
        'optFunctionGet1
        '
        Me.optFunctionGet1.Name = "optFunctionGet1"
        Me.optFunctionGet1.RightToLeft = CType(resources.GetObject("optFunctionGet1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optFunctionGet1.Size = CType(resources.GetObject("optFunctionGet1.Size"), System.Drawing.Size)
        Me.optFunctionGet1.TabIndex = CType(resources.GetObject("optFunctionGet1.TabIndex"), Integer)
        Me.optFunctionGet1.TabStop = True
        Me.optFunctionGet1.Text = resources.GetString("optFunctionGet1.Text")
        Me.optFunctionGet1.TextAlign = CType(resources.GetObject("optFunctionGet1.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.optFunctionGet1, resources.GetString("optFunctionGet1.ToolTip"))
        Me.optFunctionGet1.Visible = CType(resources.GetObject("optFunctionGet1.Visible"), Boolean)
        '
        'cmdInsertGet
        '
        Me.cmdInsertGet.AccessibleDescription = resources.GetString("cmdInsertGet.AccessibleDescription")
        Me.cmdInsertGet.AccessibleName = resources.GetString("cmdInsertGet.AccessibleName")
        Me.cmdInsertGet.Anchor = CType(resources.GetObject("cmdInsertGet.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdInsertGet.BackgroundImage = CType(resources.GetObject("cmdInsertGet.BackgroundImage"), System.Drawing.Image)
        Me.cmdInsertGet.Dock = CType(resources.GetObject("cmdInsertGet.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdInsertGet.Enabled = CType(resources.GetObject("cmdInsertGet.Enabled"), Boolean)
        Me.cmdInsertGet.FlatStyle = CType(resources.GetObject("cmdInsertGet.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdInsertGet.Font = CType(resources.GetObject("cmdInsertGet.Font"), System.Drawing.Font)
        Me.cmdInsertGet.Image = CType(resources.GetObject("cmdInsertGet.Image"), System.Drawing.Image)
        Me.cmdInsertGet.ImageAlign = CType(resources.GetObject("cmdInsertGet.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdInsertGet.ImageIndex = CType(resources.GetObject("cmdInsertGet.ImageIndex"), Integer)
        Me.cmdInsertGet.ImeMode = CType(resources.GetObject("cmdInsertGet.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdInsertGet.Location = CType(resources.GetObject("cmdInsertGet.Location"), System.Drawing.Point)
        Me.cmdInsertGet.Name = "cmdInsertGet"
        Me.cmdInsertGet.RightToLeft = CType(resources.GetObject("cmdInsertGet.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdInsertGet.Size = CType(resources.GetObject("cmdInsertGet.Size"), System.Drawing.Size)
        Me.cmdInsertGet.TabIndex = CType(resources.GetObject("cmdInsertGet.TabIndex"), Integer)
        Me.cmdInsertGet.Text = resources.GetString("cmdInsertGet.Text")
        Me.cmdInsertGet.TextAlign = CType(resources.GetObject("cmdInsertGet.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdInsertGet, resources.GetString("cmdInsertGet.ToolTip"))
        Me.cmdInsertGet.Visible = CType(resources.GetObject("cmdInsertGet.Visible"), Boolean)
        '
        'tpSelectString
        '
        Me.tpSelectString.AccessibleDescription = resources.GetString("tpSelectString.AccessibleDescription")
        Me.tpSelectString.AccessibleName = resources.GetString("tpSelectString.AccessibleName")
        Me.tpSelectString.Anchor = CType(resources.GetObject("tpSelectString.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tpSelectString.AutoScroll = CType(resources.GetObject("tpSelectString.AutoScroll"), Boolean)
        Me.tpSelectString.AutoScrollMargin = CType(resources.GetObject("tpSelectString.AutoScrollMargin"), System.Drawing.Size)
        Me.tpSelectString.AutoScrollMinSize = CType(resources.GetObject("tpSelectString.AutoScrollMinSize"), System.Drawing.Size)
        Me.tpSelectString.BackgroundImage = CType(resources.GetObject("tpSelectString.BackgroundImage"), System.Drawing.Image)
        Me.tpSelectString.Controls.Add(Me.gbBeschreibungSelect)
        Me.tpSelectString.Controls.Add(Me.gbParameterSelect)
        Me.tpSelectString.Controls.Add(Me.gbFunkModeSelect)
        Me.tpSelectString.Controls.Add(Me.cmdInsertSelect)
        Me.tpSelectString.Dock = CType(resources.GetObject("tpSelectString.Dock"), System.Windows.Forms.DockStyle)
        Me.tpSelectString.Enabled = CType(resources.GetObject("tpSelectString.Enabled"), Boolean)
        Me.tpSelectString.Font = CType(resources.GetObject("tpSelectString.Font"), System.Drawing.Font)
        Me.tpSelectString.ImageIndex = CType(resources.GetObject("tpSelectString.ImageIndex"), Integer)
        Me.tpSelectString.ImeMode = CType(resources.GetObject("tpSelectString.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tpSelectString.Location = CType(resources.GetObject("tpSelectString.Location"), System.Drawing.Point)
        Me.tpSelectString.Name = "tpSelectString"
        Me.tpSelectString.RightToLeft = CType(resources.GetObject("tpSelectString.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tpSelectString.Size = CType(resources.GetObject("tpSelectString.Size"), System.Drawing.Size)
        Me.tpSelectString.TabIndex = CType(resources.GetObject("tpSelectString.TabIndex"), Integer)
        Me.tpSelectString.Text = resources.GetString("tpSelectString.Text")
        Me.ToolTip.SetToolTip(Me.tpSelectString, resources.GetString("tpSelectString.ToolTip"))
        Me.tpSelectString.ToolTipText = resources.GetString("tpSelectString.ToolTipText")
        Me.tpSelectString.Visible = CType(resources.GetObject("tpSelectString.Visible"), Boolean)
        '
        'gbBeschreibungSelect
        '
        Me.gbBeschreibungSelect.AccessibleDescription = resources.GetString("gbBeschreibungSelect.AccessibleDescription")
        Me.gbBeschreibungSelect.AccessibleName = resources.GetString("gbBeschreibungSelect.AccessibleName")
        Me.gbBeschreibungSelect.Anchor = CType(resources.GetObject("gbBeschreibungSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbBeschreibungSelect.BackgroundImage = CType(resources.GetObject("gbBeschreibungSelect.BackgroundImage"), System.Drawing.Image)
        Me.gbBeschreibungSelect.Controls.Add(Me.lblBeschreibungSelect)
        Me.gbBeschreibungSelect.Dock = CType(resources.GetObject("gbBeschreibungSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.gbBeschreibungSelect.Enabled = CType(resources.GetObject("gbBeschreibungSelect.Enabled"), Boolean)
        Me.gbBeschreibungSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbBeschreibungSelect.Font = CType(resources.GetObject("gbBeschreibungSelect.Font"), System.Drawing.Font)
        Me.gbBeschreibungSelect.ImeMode = CType(resources.GetObject("gbBeschreibungSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbBeschreibungSelect.Location = CType(resources.GetObject("gbBeschreibungSelect.Location"), System.Drawing.Point)
        Me.gbBeschreibungSelect.Name = "gbBeschreibungSelect"
        Me.gbBeschreibungSelect.RightToLeft = CType(resources.GetObject("gbBeschreibungSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbBeschreibungSelect.Size = CType(resources.GetObject("gbBeschreibungSelect.Size"), System.Drawing.Size)
        Me.gbBeschreibungSelect.TabIndex = CType(resources.GetObject("gbBeschreibungSelect.TabIndex"), Integer)
        Me.gbBeschreibungSelect.TabStop = False
        Me.gbBeschreibungSelect.Text = resources.GetString("gbBeschreibungSelect.Text")
        Me.ToolTip.SetToolTip(Me.gbBeschreibungSelect, resources.GetString("gbBeschreibungSelect.ToolTip"))
        Me.gbBeschreibungSelect.Visible = CType(resources.GetObject("gbBeschreibungSelect.Visible"), Boolean)
        '
        'lblBeschreibungSelect
        '
        Me.lblBeschreibungSelect.AccessibleDescription = resources.GetString("lblBeschreibungSelect.AccessibleDescription")
        Me.lblBeschreibungSelect.AccessibleName = resources.GetString("lblBeschreibungSelect.AccessibleName")
        Me.lblBeschreibungSelect.Anchor = CType(resources.GetObject("lblBeschreibungSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblBeschreibungSelect.AutoSize = CType(resources.GetObject("lblBeschreibungSelect.AutoSize"), Boolean)
        Me.lblBeschreibungSelect.Dock = CType(resources.GetObject("lblBeschreibungSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.lblBeschreibungSelect.Enabled = CType(resources.GetObject("lblBeschreibungSelect.Enabled"), Boolean)
        Me.lblBeschreibungSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBeschreibungSelect.Font = CType(resources.GetObject("lblBeschreibungSelect.Font"), System.Drawing.Font)
        Me.lblBeschreibungSelect.Image = CType(resources.GetObject("lblBeschreibungSelect.Image"), System.Drawing.Image)
        Me.lblBeschreibungSelect.ImageAlign = CType(resources.GetObject("lblBeschreibungSelect.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblBeschreibungSelect.ImageIndex = CType(resources.GetObject("lblBeschreibungSelect.ImageIndex"), Integer)
        Me.lblBeschreibungSelect.ImeMode = CType(resources.GetObject("lblBeschreibungSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblBeschreibungSelect.Location = CType(resources.GetObject("lblBeschreibungSelect.Location"), System.Drawing.Point)
        Me.lblBeschreibungSelect.Name = "lblBeschreibungSelect"
        Me.lblBeschreibungSelect.RightToLeft = CType(resources.GetObject("lblBeschreibungSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblBeschreibungSelect.Size = CType(resources.GetObject("lblBeschreibungSelect.Size"), System.Drawing.Size)
        Me.lblBeschreibungSelect.TabIndex = CType(resources.GetObject("lblBeschreibungSelect.TabIndex"), Integer)
        Me.lblBeschreibungSelect.Text = resources.GetString("lblBeschreibungSelect.Text")
        Me.lblBeschreibungSelect.TextAlign = CType(resources.GetObject("lblBeschreibungSelect.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblBeschreibungSelect, resources.GetString("lblBeschreibungSelect.ToolTip"))
        Me.lblBeschreibungSelect.Visible = CType(resources.GetObject("lblBeschreibungSelect.Visible"), Boolean)
        '
        'gbParameterSelect
        '
        Me.gbParameterSelect.AccessibleDescription = resources.GetString("gbParameterSelect.AccessibleDescription")
        Me.gbParameterSelect.AccessibleName = resources.GetString("gbParameterSelect.AccessibleName")
        Me.gbParameterSelect.Anchor = CType(resources.GetObject("gbParameterSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbParameterSelect.BackgroundImage = CType(resources.GetObject("gbParameterSelect.BackgroundImage"), System.Drawing.Image)
        Me.gbParameterSelect.Controls.Add(Me.lblDropdownListen)
        Me.gbParameterSelect.Controls.Add(Me.lblSourceComment)
        Me.gbParameterSelect.Controls.Add(Me.txtPreselectionSelect)
        Me.gbParameterSelect.Controls.Add(Me.txtDescriptionSelect)
        Me.gbParameterSelect.Controls.Add(Me.lblSSearchTerm)
        Me.gbParameterSelect.Controls.Add(Me.cmdSelectPicklists)
        Me.gbParameterSelect.Controls.Add(Me.txtStringList)
        Me.gbParameterSelect.Dock = CType(resources.GetObject("gbParameterSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.gbParameterSelect.Enabled = CType(resources.GetObject("gbParameterSelect.Enabled"), Boolean)
        Me.gbParameterSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbParameterSelect.Font = CType(resources.GetObject("gbParameterSelect.Font"), System.Drawing.Font)
        Me.gbParameterSelect.ImeMode = CType(resources.GetObject("gbParameterSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbParameterSelect.Location = CType(resources.GetObject("gbParameterSelect.Location"), System.Drawing.Point)
        Me.gbParameterSelect.Name = "gbParameterSelect"
        Me.gbParameterSelect.RightToLeft = CType(resources.GetObject("gbParameterSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbParameterSelect.Size = CType(resources.GetObject("gbParameterSelect.Size"), System.Drawing.Size)
        Me.gbParameterSelect.TabIndex = CType(resources.GetObject("gbParameterSelect.TabIndex"), Integer)
        Me.gbParameterSelect.TabStop = False
        Me.gbParameterSelect.Text = resources.GetString("gbParameterSelect.Text")
        Me.ToolTip.SetToolTip(Me.gbParameterSelect, resources.GetString("gbParameterSelect.ToolTip"))
        Me.gbParameterSelect.Visible = CType(resources.GetObject("gbParameterSelect.Visible"), Boolean)
        '
        'lblDropdownListen
        '
        Me.lblDropdownListen.AccessibleDescription = resources.GetString("lblDropdownListen.AccessibleDescription")
        Me.lblDropdownListen.AccessibleName = resources.GetString("lblDropdownListen.AccessibleName")
        Me.lblDropdownListen.Anchor = CType(resources.GetObject("lblDropdownListen.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDropdownListen.AutoSize = CType(resources.GetObject("lblDropdownListen.AutoSize"), Boolean)
        Me.lblDropdownListen.Dock = CType(resources.GetObject("lblDropdownListen.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDropdownListen.Enabled = CType(resources.GetObject("lblDropdownListen.Enabled"), Boolean)
        Me.lblDropdownListen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDropdownListen.Font = CType(resources.GetObject("lblDropdownListen.Font"), System.Drawing.Font)
        Me.lblDropdownListen.Image = CType(resources.GetObject("lblDropdownListen.Image"), System.Drawing.Image)
        Me.lblDropdownListen.ImageAlign = CType(resources.GetObject("lblDropdownListen.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDropdownListen.ImageIndex = CType(resources.GetObject("lblDropdownListen.ImageIndex"), Integer)
        Me.lblDropdownListen.ImeMode = CType(resources.GetObject("lblDropdownListen.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDropdownListen.Location = CType(resources.GetObject("lblDropdownListen.Location"), System.Drawing.Point)
        Me.lblDropdownListen.Name = "lblDropdownListen"
        Me.lblDropdownListen.RightToLeft = CType(resources.GetObject("lblDropdownListen.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDropdownListen.Size = CType(resources.GetObject("lblDropdownListen.Size"), System.Drawing.Size)
        Me.lblDropdownListen.TabIndex = CType(resources.GetObject("lblDropdownListen.TabIndex"), Integer)
        Me.lblDropdownListen.Text = resources.GetString("lblDropdownListen.Text")
        Me.lblDropdownListen.TextAlign = CType(resources.GetObject("lblDropdownListen.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblDropdownListen, resources.GetString("lblDropdownListen.ToolTip"))
        Me.lblDropdownListen.Visible = CType(resources.GetObject("lblDropdownListen.Visible"), Boolean)
        '
        'lblSourceComment
        '
        Me.lblSourceComment.AccessibleDescription = resources.GetString("lblSourceComment.AccessibleDescription")
        Me.lblSourceComment.AccessibleName = resources.GetString("lblSourceComment.AccessibleName")
        Me.lblSourceComment.Anchor = CType(resources.GetObject("lblSourceComment.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSourceComment.AutoSize = CType(resources.GetObject("lblSourceComment.AutoSize"), Boolean)
        Me.lblSourceComment.Dock = CType(resources.GetObject("lblSourceComment.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSourceComment.Enabled = CType(resources.GetObject("lblSourceComment.Enabled"), Boolean)
        Me.lblSourceComment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSourceComment.Font = CType(resources.GetObject("lblSourceComment.Font"), System.Drawing.Font)
        Me.lblSourceComment.Image = CType(resources.GetObject("lblSourceComment.Image"), System.Drawing.Image)
        Me.lblSourceComment.ImageAlign = CType(resources.GetObject("lblSourceComment.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSourceComment.ImageIndex = CType(resources.GetObject("lblSourceComment.ImageIndex"), Integer)
        Me.lblSourceComment.ImeMode = CType(resources.GetObject("lblSourceComment.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSourceComment.Location = CType(resources.GetObject("lblSourceComment.Location"), System.Drawing.Point)
        Me.lblSourceComment.Name = "lblSourceComment"
        Me.lblSourceComment.RightToLeft = CType(resources.GetObject("lblSourceComment.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSourceComment.Size = CType(resources.GetObject("lblSourceComment.Size"), System.Drawing.Size)
        Me.lblSourceComment.TabIndex = CType(resources.GetObject("lblSourceComment.TabIndex"), Integer)
        Me.lblSourceComment.Text = resources.GetString("lblSourceComment.Text")
        Me.lblSourceComment.TextAlign = CType(resources.GetObject("lblSourceComment.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblSourceComment, resources.GetString("lblSourceComment.ToolTip"))
        Me.lblSourceComment.Visible = CType(resources.GetObject("lblSourceComment.Visible"), Boolean)
        '
        'txtPreselectionSelect
        '
        Me.txtPreselectionSelect.AccessibleDescription = resources.GetString("txtPreselectionSelect.AccessibleDescription")
        Me.txtPreselectionSelect.AccessibleName = resources.GetString("txtPreselectionSelect.AccessibleName")
        Me.txtPreselectionSelect.Anchor = CType(resources.GetObject("txtPreselectionSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtPreselectionSelect.AutoSize = CType(resources.GetObject("txtPreselectionSelect.AutoSize"), Boolean)
        Me.txtPreselectionSelect.BackgroundImage = CType(resources.GetObject("txtPreselectionSelect.BackgroundImage"), System.Drawing.Image)
        Me.txtPreselectionSelect.Dock = CType(resources.GetObject("txtPreselectionSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.txtPreselectionSelect.Enabled = CType(resources.GetObject("txtPreselectionSelect.Enabled"), Boolean)
        Me.txtPreselectionSelect.Font = CType(resources.GetObject("txtPreselectionSelect.Font"), System.Drawing.Font)
        Me.txtPreselectionSelect.ImeMode = CType(resources.GetObject("txtPreselectionSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtPreselectionSelect.Location = CType(resources.GetObject("txtPreselectionSelect.Location"), System.Drawing.Point)
        Me.txtPreselectionSelect.MaxLength = CType(resources.GetObject("txtPreselectionSelect.MaxLength"), Integer)
        Me.txtPreselectionSelect.Multiline = CType(resources.GetObject("txtPreselectionSelect.Multiline"), Boolean)
        Me.txtPreselectionSelect.Name = "txtPreselectionSelect"
        Me.txtPreselectionSelect.PasswordChar = CType(resources.GetObject("txtPreselectionSelect.PasswordChar"), Char)
        Me.txtPreselectionSelect.RightToLeft = CType(resources.GetObject("txtPreselectionSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtPreselectionSelect.ScrollBars = CType(resources.GetObject("txtPreselectionSelect.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtPreselectionSelect.Size = CType(resources.GetObject("txtPreselectionSelect.Size"), System.Drawing.Size)
        Me.txtPreselectionSelect.TabIndex = CType(resources.GetObject("txtPreselectionSelect.TabIndex"), Integer)
        Me.txtPreselectionSelect.Text = resources.GetString("txtPreselectionSelect.Text")
        Me.txtPreselectionSelect.TextAlign = CType(resources.GetObject("txtPreselectionSelect.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip.SetToolTip(Me.txtPreselectionSelect, resources.GetString("txtPreselectionSelect.ToolTip"))
        Me.txtPreselectionSelect.Visible = CType(resources.GetObject("txtPreselectionSelect.Visible"), Boolean)
        Me.txtPreselectionSelect.WordWrap = CType(resources.GetObject("txtPreselectionSelect.WordWrap"), Boolean)
        '
        'txtDescriptionSelect
        '
        Me.txtDescriptionSelect.AccessibleDescription = resources.GetString("txtDescriptionSelect.AccessibleDescription")
        Me.txtDescriptionSelect.AccessibleName = resources.GetString("txtDescriptionSelect.AccessibleName")
        Me.txtDescriptionSelect.Anchor = CType(resources.GetObject("txtDescriptionSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtDescriptionSelect.AutoSize = CType(resources.GetObject("txtDescriptionSelect.AutoSize"), Boolean)
        Me.txtDescriptionSelect.BackgroundImage = CType(resources.GetObject("txtDescriptionSelect.BackgroundImage"), System.Drawing.Image)
        Me.txtDescriptionSelect.Dock = CType(resources.GetObject("txtDescriptionSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.txtDescriptionSelect.Enabled = CType(resources.GetObject("txtDescriptionSelect.Enabled"), Boolean)
        Me.txtDescriptionSelect.Font = CType(resources.GetObject("txtDescriptionSelect.Font"), System.Drawing.Font)
        Me.txtDescriptionSelect.ImeMode = CType(resources.GetObject("txtDescriptionSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtDescriptionSelect.Location = CType(resources.GetObject("txtDescriptionSelect.Location"), System.Drawing.Point)
        Me.txtDescriptionSelect.MaxLength = CType(resources.GetObject("txtDescriptionSelect.MaxLength"), Integer)
        Me.txtDescriptionSelect.Multiline = CType(resources.GetObject("txtDescriptionSelect.Multiline"), Boolean)
        Me.txtDescriptionSelect.Name = "txtDescriptionSelect"
        Me.txtDescriptionSelect.PasswordChar = CType(resources.GetObject("txtDescriptionSelect.PasswordChar"), Char)
        Me.txtDescriptionSelect.RightToLeft = CType(resources.GetObject("txtDescriptionSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtDescriptionSelect.ScrollBars = CType(resources.GetObject("txtDescriptionSelect.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtDescriptionSelect.Size = CType(resources.GetObject("txtDescriptionSelect.Size"), System.Drawing.Size)
        Me.txtDescriptionSelect.TabIndex = CType(resources.GetObject("txtDescriptionSelect.TabIndex"), Integer)
        Me.txtDescriptionSelect.Text = resources.GetString("txtDescriptionSelect.Text")
        Me.txtDescriptionSelect.TextAlign = CType(resources.GetObject("txtDescriptionSelect.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip.SetToolTip(Me.txtDescriptionSelect, resources.GetString("txtDescriptionSelect.ToolTip"))
        Me.txtDescriptionSelect.Visible = CType(resources.GetObject("txtDescriptionSelect.Visible"), Boolean)
        Me.txtDescriptionSelect.WordWrap = CType(resources.GetObject("txtDescriptionSelect.WordWrap"), Boolean)
        '
        'lblSSearchTerm
        '
        Me.lblSSearchTerm.AccessibleDescription = resources.GetString("lblSSearchTerm.AccessibleDescription")
        Me.lblSSearchTerm.AccessibleName = resources.GetString("lblSSearchTerm.AccessibleName")
        Me.lblSSearchTerm.Anchor = CType(resources.GetObject("lblSSearchTerm.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSSearchTerm.AutoSize = CType(resources.GetObject("lblSSearchTerm.AutoSize"), Boolean)
        Me.lblSSearchTerm.Dock = CType(resources.GetObject("lblSSearchTerm.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSSearchTerm.Enabled = CType(resources.GetObject("lblSSearchTerm.Enabled"), Boolean)
        Me.lblSSearchTerm.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSSearchTerm.Font = CType(resources.GetObject("lblSSearchTerm.Font"), System.Drawing.Font)
        Me.lblSSearchTerm.Image = CType(resources.GetObject("lblSSearchTerm.Image"), System.Drawing.Image)
        Me.lblSSearchTerm.ImageAlign = CType(resources.GetObject("lblSSearchTerm.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSSearchTerm.ImageIndex = CType(resources.GetObject("lblSSearchTerm.ImageIndex"), Integer)
        Me.lblSSearchTerm.ImeMode = CType(resources.GetObject("lblSSearchTerm.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSSearchTerm.Location = CType(resources.GetObject("lblSSearchTerm.Location"), System.Drawing.Point)
        Me.lblSSearchTerm.Name = "lblSSearchTerm"
        Me.lblSSearchTerm.RightToLeft = CType(resources.GetObject("lblSSearchTerm.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSSearchTerm.Size = CType(resources.GetObject("lblSSearchTerm.Size"), System.Drawing.Size)
        Me.lblSSearchTerm.TabIndex = CType(resources.GetObject("lblSSearchTerm.TabIndex"), Integer)
        Me.lblSSearchTerm.Text = resources.GetString("lblSSearchTerm.Text")
        Me.lblSSearchTerm.TextAlign = CType(resources.GetObject("lblSSearchTerm.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblSSearchTerm, resources.GetString("lblSSearchTerm.ToolTip"))
        Me.lblSSearchTerm.Visible = CType(resources.GetObject("lblSSearchTerm.Visible"), Boolean)
        '
        'cmdSelectPicklists
        '
        Me.cmdSelectPicklists.AccessibleDescription = resources.GetString("cmdSelectPicklists.AccessibleDescription")
        Me.cmdSelectPicklists.AccessibleName = resources.GetString("cmdSelectPicklists.AccessibleName")
        Me.cmdSelectPicklists.Anchor = CType(resources.GetObject("cmdSelectPicklists.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectPicklists.BackgroundImage = CType(resources.GetObject("cmdSelectPicklists.BackgroundImage"), System.Drawing.Image)
        Me.cmdSelectPicklists.Dock = CType(resources.GetObject("cmdSelectPicklists.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdSelectPicklists.Enabled = CType(resources.GetObject("cmdSelectPicklists.Enabled"), Boolean)
        Me.cmdSelectPicklists.FlatStyle = CType(resources.GetObject("cmdSelectPicklists.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdSelectPicklists.Font = CType(resources.GetObject("cmdSelectPicklists.Font"), System.Drawing.Font)
        Me.cmdSelectPicklists.Image = CType(resources.GetObject("cmdSelectPicklists.Image"), System.Drawing.Image)
        Me.cmdSelectPicklists.ImageAlign = CType(resources.GetObject("cmdSelectPicklists.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdSelectPicklists.ImageIndex = CType(resources.GetObject("cmdSelectPicklists.ImageIndex"), Integer)
        Me.cmdSelectPicklists.ImeMode = CType(resources.GetObject("cmdSelectPicklists.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdSelectPicklists.Location = CType(resources.GetObject("cmdSelectPicklists.Location"), System.Drawing.Point)
        Me.cmdSelectPicklists.Name = "cmdSelectPicklists"
        Me.cmdSelectPicklists.RightToLeft = CType(resources.GetObject("cmdSelectPicklists.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdSelectPicklists.Size = CType(resources.GetObject("cmdSelectPicklists.Size"), System.Drawing.Size)
        Me.cmdSelectPicklists.TabIndex = CType(resources.GetObject("cmdSelectPicklists.TabIndex"), Integer)
        Me.cmdSelectPicklists.Text = resources.GetString("cmdSelectPicklists.Text")
        Me.cmdSelectPicklists.TextAlign = CType(resources.GetObject("cmdSelectPicklists.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdSelectPicklists, resources.GetString("cmdSelectPicklists.ToolTip"))
        Me.cmdSelectPicklists.Visible = CType(resources.GetObject("cmdSelectPicklists.Visible"), Boolean)
        '
        'txtStringList
        '
        Me.txtStringList.AccessibleDescription = resources.GetString("txtStringList.AccessibleDescription")
        Me.txtStringList.AccessibleName = resources.GetString("txtStringList.AccessibleName")
        Me.txtStringList.Anchor = CType(resources.GetObject("txtStringList.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtStringList.AutoSize = CType(resources.GetObject("txtStringList.AutoSize"), Boolean)
        Me.txtStringList.BackgroundImage = CType(resources.GetObject("txtStringList.BackgroundImage"), System.Drawing.Image)
        Me.txtStringList.Dock = CType(resources.GetObject("txtStringList.Dock"), System.Windows.Forms.DockStyle)
        Me.txtStringList.Enabled = CType(resources.GetObject("txtStringList.Enabled"), Boolean)
        Me.txtStringList.Font = CType(resources.GetObject("txtStringList.Font"), System.Drawing.Font)
        Me.txtStringList.ImeMode = CType(resources.GetObject("txtStringList.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtStringList.Location = CType(resources.GetObject("txtStringList.Location"), System.Drawing.Point)
        Me.txtStringList.MaxLength = CType(resources.GetObject("txtStringList.MaxLength"), Integer)
        Me.txtStringList.Multiline = CType(resources.GetObject("txtStringList.Multiline"), Boolean)
        Me.txtStringList.Name = "txtStringList"
        Me.txtStringList.PasswordChar = CType(resources.GetObject("txtStringList.PasswordChar"), Char)
        Me.txtStringList.RightToLeft = CType(resources.GetObject("txtStringList.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtStringList.ScrollBars = CType(resources.GetObject("txtStringList.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtStringList.Size = CType(resources.GetObject("txtStringList.Size"), System.Drawing.Size)
        Me.txtStringList.TabIndex = CType(resources.GetObject("txtStringList.TabIndex"), Integer)
        Me.txtStringList.Text = resources.GetString("txtStringList.Text")
        Me.txtStringList.TextAlign = CType(resources.GetObject("txtStringList.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip.SetToolTip(Me.txtStringList, resources.GetString("txtStringList.ToolTip"))
        Me.txtStringList.Visible = CType(resources.GetObject("txtStringList.Visible"), Boolean)
        Me.txtStringList.WordWrap = CType(resources.GetObject("txtStringList.WordWrap"), Boolean)
        '
        'gbFunkModeSelect
        '
        Me.gbFunkModeSelect.AccessibleDescription = resources.GetString("gbFunkModeSelect.AccessibleDescription")
        Me.gbFunkModeSelect.AccessibleName = resources.GetString("gbFunkModeSelect.AccessibleName")
        Me.gbFunkModeSelect.Anchor = CType(resources.GetObject("gbFunkModeSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbFunkModeSelect.BackgroundImage = CType(resources.GetObject("gbFunkModeSelect.BackgroundImage"), System.Drawing.Image)
        Me.gbFunkModeSelect.Controls.Add(Me.optFunctionSelect2)
        Me.gbFunkModeSelect.Controls.Add(Me.optFunctionSelect1)
        Me.gbFunkModeSelect.Dock = CType(resources.GetObject("gbFunkModeSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.gbFunkModeSelect.Enabled = CType(resources.GetObject("gbFunkModeSelect.Enabled"), Boolean)
        Me.gbFunkModeSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbFunkModeSelect.Font = CType(resources.GetObject("gbFunkModeSelect.Font"), System.Drawing.Font)
        Me.gbFunkModeSelect.ImeMode = CType(resources.GetObject("gbFunkModeSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbFunkModeSelect.Location = CType(resources.GetObject("gbFunkModeSelect.Location"), System.Drawing.Point)
        Me.gbFunkModeSelect.Name = "gbFunkModeSelect"
        Me.gbFunkModeSelect.RightToLeft = CType(resources.GetObject("gbFunkModeSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbFunkModeSelect.Size = CType(resources.GetObject("gbFunkModeSelect.Size"), System.Drawing.Size)
        Me.gbFunkModeSelect.TabIndex = CType(resources.GetObject("gbFunkModeSelect.TabIndex"), Integer)
        Me.gbFunkModeSelect.TabStop = False
        Me.gbFunkModeSelect.Text = resources.GetString("gbFunkModeSelect.Text")
        Me.ToolTip.SetToolTip(Me.gbFunkModeSelect, resources.GetString("gbFunkModeSelect.ToolTip"))
        Me.gbFunkModeSelect.Visible = CType(resources.GetObject("gbFunkModeSelect.Visible"), Boolean)
        '
        'optFunctionSelect2
        '
        Me.optFunctionSelect2.AccessibleDescription = resources.GetString("optFunctionSelect2.AccessibleDescription")
        Me.optFunctionSelect2.AccessibleName = resources.GetString("optFunctionSelect2.AccessibleName")
        Me.optFunctionSelect2.Anchor = CType(resources.GetObject("optFunctionSelect2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optFunctionSelect2.Appearance = CType(resources.GetObject("optFunctionSelect2.Appearance"), System.Windows.Forms.Appearance)
        Me.optFunctionSelect2.BackgroundImage = CType(resources.GetObject("optFunctionSelect2.BackgroundImage"), System.Drawing.Image)
        Me.optFunctionSelect2.CheckAlign = CType(resources.GetObject("optFunctionSelect2.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optFunctionSelect2.Dock = CType(resources.GetObject("optFunctionSelect2.Dock"), System.Windows.Forms.DockStyle)
        Me.optFunctionSelect2.Enabled = CType(resources.GetObject("optFunctionSelect2.Enabled"), Boolean)
        Me.optFunctionSelect2.FlatStyle = CType(resources.GetObject("optFunctionSelect2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optFunctionSelect2.Font = CType(resources.GetObject("optFunctionSelect2.Font"), System.Drawing.Font)
        Me.optFunctionSelect2.Image = CType(resources.GetObject("optFunctionSelect2.Image"), System.Drawing.Image)
        Me.optFunctionSelect2.ImageAlign = CType(resources.GetObject("optFunctionSelect2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optFunctionSelect2.ImageIndex = CType(resources.GetObject("optFunctionSelect2.ImageIndex"), Integer)
        Me.optFunctionSelect2.ImeMode = CType(resources.GetObject("optFunctionSelect2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optFunctionSelect2.Location = CType(resources.GetObject("optFunctionSelect2.Location"), System.Drawing.Point)
        Me.optFunctionSelect2.Name = "optFunctionSelect2"
        Me.optFunctionSelect2.RightToLeft = CType(resources.GetObject("optFunctionSelect2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optFunctionSelect2.Size = CType(resources.GetObject("optFunctionSelect2.Size"), System.Drawing.Size)
        Me.optFunctionSelect2.TabIndex = CType(resources.GetObject("optFunctionSelect2.TabIndex"), Integer)
        Me.optFunctionSelect2.Text = resources.GetString("optFunctionSelect2.Text")
        Me.optFunctionSelect2.TextAlign = CType(resources.GetObject("optFunctionSelect2.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.optFunctionSelect2, resources.GetString("optFunctionSelect2.ToolTip"))
        Me.optFunctionSelect2.Visible = CType(resources.GetObject("optFunctionSelect2.Visible"), Boolean)
        '
        'optFunctionSelect1
        '
        Me.optFunctionSelect1.AccessibleDescription = resources.GetString("optFunctionSelect1.AccessibleDescription")
        Me.optFunctionSelect1.AccessibleName = resources.GetString("optFunctionSelect1.AccessibleName")
        Me.optFunctionSelect1.Anchor = CType(resources.GetObject("optFunctionSelect1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optFunctionSelect1.Appearance = CType(resources.GetObject("optFunctionSelect1.Appearance"), System.Windows.Forms.Appearance)
        Me.optFunctionSelect1.BackgroundImage = CType(resources.GetObject("optFunctionSelect1.BackgroundImage"), System.Drawing.Image)
        Me.optFunctionSelect1.CheckAlign = CType(resources.GetObject("optFunctionSelect1.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optFunctionSelect1.Checked = True
        Me.optFunctionSelect1.Dock = CType(resources.GetObject("optFunctionSelect1.Dock"), System.Windows.Forms.DockStyle)
        Me.optFunctionSelect1.Enabled = CType(resources.GetObject("optFunctionSelect1.Enabled"), Boolean)
        Me.optFunctionSelect1.FlatStyle = CType(resources.GetObject("optFunctionSelect1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optFunctionSelect1.Font = CType(resources.GetObject("optFunctionSelect1.Font"), System.Drawing.Font)
        Me.optFunctionSelect1.Image = CType(resources.GetObject("optFunctionSelect1.Image"), System.Drawing.Image)
        Me.optFunctionSelect1.ImageAlign = CType(resources.GetObject("optFunctionSelect1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optFunctionSelect1.ImageIndex = CType(resources.GetObject("optFunctionSelect1.ImageIndex"), Integer)
        Me.optFunctionSelect1.ImeMode = CType(resources.GetObject("optFunctionSelect1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optFunctionSelect1.Location = CType(resources.GetObject("optFunctionSelect1.Location"), System.Drawing.Point)
        Me.optFunctionSelect1.Name = "optFunctionSelect1"
        Me.optFunctionSelect1.RightToLeft = CType(resources.GetObject("optFunctionSelect1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optFunctionSelect1.Size = CType(resources.GetObject("optFunctionSelect1.Size"), System.Drawing.Size)
        Me.optFunctionSelect1.TabIndex = CType(resources.GetObject("optFunctionSelect1.TabIndex"), Integer)
        Me.optFunctionSelect1.TabStop = True
        Me.optFunctionSelect1.Text = resources.GetString("optFunctionSelect1.Text")
        Me.optFunctionSelect1.TextAlign = CType(resources.GetObject("optFunctionSelect1.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.optFunctionSelect1, resources.GetString("optFunctionSelect1.ToolTip"))
        Me.optFunctionSelect1.Visible = CType(resources.GetObject("optFunctionSelect1.Visible"), Boolean)
        '
        'cmdInsertSelect
        '
        Me.cmdInsertSelect.AccessibleDescription = resources.GetString("cmdInsertSelect.AccessibleDescription")
        Me.cmdInsertSelect.AccessibleName = resources.GetString("cmdInsertSelect.AccessibleName")
        Me.cmdInsertSelect.Anchor = CType(resources.GetObject("cmdInsertSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdInsertSelect.BackgroundImage = CType(resources.GetObject("cmdInsertSelect.BackgroundImage"), System.Drawing.Image)
        Me.cmdInsertSelect.Dock = CType(resources.GetObject("cmdInsertSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdInsertSelect.Enabled = CType(resources.GetObject("cmdInsertSelect.Enabled"), Boolean)
        Me.cmdInsertSelect.FlatStyle = CType(resources.GetObject("cmdInsertSelect.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdInsertSelect.Font = CType(resources.GetObject("cmdInsertSelect.Font"), System.Drawing.Font)
        Me.cmdInsertSelect.Image = CType(resources.GetObject("cmdInsertSelect.Image"), System.Drawing.Image)
        Me.cmdInsertSelect.ImageAlign = CType(resources.GetObject("cmdInsertSelect.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdInsertSelect.ImageIndex = CType(resources.GetObject("cmdInsertSelect.ImageIndex"), Integer)
        Me.cmdInsertSelect.ImeMode = CType(resources.GetObject("cmdInsertSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdInsertSelect.Location = CType(resources.GetObject("cmdInsertSelect.Location"), System.Drawing.Point)
        Me.cmdInsertSelect.Name = "cmdInsertSelect"
        Me.cmdInsertSelect.RightToLeft = CType(resources.GetObject("cmdInsertSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdInsertSelect.Size = CType(resources.GetObject("cmdInsertSelect.Size"), System.Drawing.Size)
        Me.cmdInsertSelect.TabIndex = CType(resources.GetObject("cmdInsertSelect.TabIndex"), Integer)
        Me.cmdInsertSelect.Text = resources.GetString("cmdInsertSelect.Text")
        Me.cmdInsertSelect.TextAlign = CType(resources.GetObject("cmdInsertSelect.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdInsertSelect, resources.GetString("cmdInsertSelect.ToolTip"))
    End Sub


End Class
