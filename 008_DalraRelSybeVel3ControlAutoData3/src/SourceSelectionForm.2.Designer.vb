Imports Act.Framework
Imports Act.Shared

Partial Public Class SourceSelectionForm
    Inherits System.Windows.Forms.Form

#Region "Vom Windows Form-Designer generierter Code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SourceSelectionForm))
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.RightToLeft = CType(resources.GetObject("PanelEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelEdit.Size = CType(resources.GetObject("PanelEdit.Size"), System.Drawing.Size)
        Me.PanelEdit.TabIndex = CType(resources.GetObject("PanelEdit.TabIndex"), Integer)
        Me.PanelEdit.Text = resources.GetString("PanelEdit.Text")
        Me.ToolTip.SetToolTip(Me.PanelEdit, resources.GetString("PanelEdit.ToolTip"))
        Me.PanelEdit.Visible = CType(resources.GetObject("PanelEdit.Visible"), Boolean)
        '
        'gbEdit
        '
        Me.gbEdit.AccessibleDescription = resources.GetString("gbEdit.AccessibleDescription")
        Me.gbEdit.AccessibleName = resources.GetString("gbEdit.AccessibleName")
        Me.gbEdit.Anchor = CType(resources.GetObject("gbEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbEdit.BackgroundImage = CType(resources.GetObject("gbEdit.BackgroundImage"), System.Drawing.Image)
        Me.gbEdit.Controls.Add(Me.tcEdit)
        Me.gbEdit.Dock = CType(resources.GetObject("gbEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.gbEdit.Enabled = CType(resources.GetObject("gbEdit.Enabled"), Boolean)
        Me.gbEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbEdit.Font = CType(resources.GetObject("gbEdit.Font"), System.Drawing.Font)
        Me.gbEdit.ImeMode = CType(resources.GetObject("gbEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbEdit.Location = CType(resources.GetObject("gbEdit.Location"), System.Drawing.Point)
        Me.gbEdit.Name = "gbEdit"
        Me.gbEdit.RightToLeft = CType(resources.GetObject("gbEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbEdit.Size = CType(resources.GetObject("gbEdit.Size"), System.Drawing.Size)
        Me.gbEdit.TabIndex = CType(resources.GetObject("gbEdit.TabIndex"), Integer)
        Me.gbEdit.TabStop = False
        Me.gbEdit.Text = resources.GetString("gbEdit.Text")
        Me.ToolTip.SetToolTip(Me.gbEdit, resources.GetString("gbEdit.ToolTip"))
        Me.gbEdit.Visible = CType(resources.GetObject("gbEdit.Visible"), Boolean)
        '
        'tcEdit
        '
        Me.tcEdit.AccessibleDescription = resources.GetString("tcEdit.AccessibleDescription")
        Me.tcEdit.AccessibleName = resources.GetString("tcEdit.AccessibleName")
        Me.tcEdit.Alignment = CType(resources.GetObject("tcEdit.Alignment"), System.Windows.Forms.TabAlignment)
        Me.tcEdit.Anchor = CType(resources.GetObject("tcEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tcEdit.Appearance = CType(resources.GetObject("tcEdit.Appearance"), System.Windows.Forms.TabAppearance)
        Me.tcEdit.BackgroundImage = CType(resources.GetObject("tcEdit.BackgroundImage"), System.Drawing.Image)
        Me.tcEdit.Controls.Add(Me.tpACTFelder)
        Me.tcEdit.Controls.Add(Me.tpSetFieldValue)
        Me.tcEdit.Controls.Add(Me.tpGetFieldValue)
        Me.tcEdit.Controls.Add(Me.tpSelectString)
        Me.tcEdit.Controls.Add(Me.tpUsePicklist)
        Me.tcEdit.Dock = CType(resources.GetObject("tcEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.tcEdit.Enabled = CType(resources.GetObject("tcEdit.Enabled"), Boolean)
        Me.tcEdit.Font = CType(resources.GetObject("tcEdit.Font"), System.Drawing.Font)
        Me.tcEdit.ImeMode = CType(resources.GetObject("tcEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tcEdit.ItemSize = CType(resources.GetObject("tcEdit.ItemSize"), System.Drawing.Size)
        Me.tcEdit.Location = CType(resources.GetObject("tcEdit.Location"), System.Drawing.Point)
        Me.tcEdit.Name = "tcEdit"
        Me.tcEdit.Padding = CType(resources.GetObject("tcEdit.Padding"), System.Drawing.Point)
        Me.tcEdit.RightToLeft = CType(resources.GetObject("tcEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tcEdit.SelectedIndex = 0
        Me.tcEdit.ShowToolTips = CType(resources.GetObject("tcEdit.ShowToolTips"), Boolean)
        Me.tcEdit.Size = CType(resources.GetObject("tcEdit.Size"), System.Drawing.Size)
        Me.tcEdit.TabIndex = CType(resources.GetObject("tcEdit.TabIndex"), Integer)
        Me.tcEdit.Text = resources.GetString("tcEdit.Text")
        Me.ToolTip.SetToolTip(Me.tcEdit, resources.GetString("tcEdit.ToolTip"))
        Me.tcEdit.Visible = CType(resources.GetObject("tcEdit.Visible"), Boolean)
        '
        'tpACTFelder
        '
        Me.tpACTFelder.AccessibleDescription = resources.GetString("tpACTFelder.AccessibleDescription")
        Me.tpACTFelder.AccessibleName = resources.GetString("tpACTFelder.AccessibleName")
        Me.tpACTFelder.Anchor = CType(resources.GetObject("tpACTFelder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tpACTFelder.AutoScroll = CType(resources.GetObject("tpACTFelder.AutoScroll"), Boolean)
        Me.tpACTFelder.AutoScrollMargin = CType(resources.GetObject("tpACTFelder.AutoScrollMargin"), System.Drawing.Size)
        Me.tpACTFelder.AutoScrollMinSize = CType(resources.GetObject("tpACTFelder.AutoScrollMinSize"), System.Drawing.Size)
        Me.tpACTFelder.BackgroundImage = CType(resources.GetObject("tpACTFelder.BackgroundImage"), System.Drawing.Image)
        Me.tpACTFelder.Controls.Add(Me.gbOptionenFelder)
        Me.tpACTFelder.Controls.Add(Me.gbVariantenFelder)
        Me.tpACTFelder.Controls.Add(Me.gbBeschreibungFelder)
        Me.tpACTFelder.Controls.Add(Me.cmdInsert)
        Me.tpACTFelder.Dock = CType(resources.GetObject("tpACTFelder.Dock"), System.Windows.Forms.DockStyle)
        Me.tpACTFelder.Enabled = CType(resources.GetObject("tpACTFelder.Enabled"), Boolean)
        Me.tpACTFelder.Font = CType(resources.GetObject("tpACTFelder.Font"), System.Drawing.Font)
        Me.tpACTFelder.ImageIndex = CType(resources.GetObject("tpACTFelder.ImageIndex"), Integer)
        Me.tpACTFelder.ImeMode = CType(resources.GetObject("tpACTFelder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tpACTFelder.Location = CType(resources.GetObject("tpACTFelder.Location"), System.Drawing.Point)
        Me.tpACTFelder.Name = "tpACTFelder"
        Me.tpACTFelder.RightToLeft = CType(resources.GetObject("tpACTFelder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tpACTFelder.Size = CType(resources.GetObject("tpACTFelder.Size"), System.Drawing.Size)
        Me.tpACTFelder.TabIndex = CType(resources.GetObject("tpACTFelder.TabIndex"), Integer)
        Me.tpACTFelder.Text = resources.GetString("tpACTFelder.Text")
        Me.ToolTip.SetToolTip(Me.tpACTFelder, resources.GetString("tpACTFelder.ToolTip"))
        Me.tpACTFelder.ToolTipText = resources.GetString("tpACTFelder.ToolTipText")
        Me.tpACTFelder.Visible = CType(resources.GetObject("tpACTFelder.Visible"), Boolean)
        '
        'gbOptionenFelder
        '
        Me.gbOptionenFelder.AccessibleDescription = resources.GetString("gbOptionenFelder.AccessibleDescription")
        Me.gbOptionenFelder.AccessibleName = resources.GetString("gbOptionenFelder.AccessibleName")
        Me.gbOptionenFelder.Anchor = CType(resources.GetObject("gbOptionenFelder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbOptionenFelder.BackgroundImage = CType(resources.GetObject("gbOptionenFelder.BackgroundImage"), System.Drawing.Image)
        Me.gbOptionenFelder.Controls.Add(Me.lblAnführungszeichen)
        Me.gbOptionenFelder.Controls.Add(Me.cbFields)
        Me.gbOptionenFelder.Controls.Add(Me.chkStr)
        Me.gbOptionenFelder.Controls.Add(Me.lblFeld)
        Me.gbOptionenFelder.Dock = CType(resources.GetObject("gbOptionenFelder.Dock"), System.Windows.Forms.DockStyle)
        Me.gbOptionenFelder.Enabled = CType(resources.GetObject("gbOptionenFelder.Enabled"), Boolean)
        Me.gbOptionenFelder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbOptionenFelder.Font = CType(resources.GetObject("gbOptionenFelder.Font"), System.Drawing.Font)
        Me.gbOptionenFelder.ImeMode = CType(resources.GetObject("gbOptionenFelder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbOptionenFelder.Location = CType(resources.GetObject("gbOptionenFelder.Location"), System.Drawing.Point)
        Me.gbOptionenFelder.Name = "gbOptionenFelder"
        Me.gbOptionenFelder.RightToLeft = CType(resources.GetObject("gbOptionenFelder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbOptionenFelder.Size = CType(resources.GetObject("gbOptionenFelder.Size"), System.Drawing.Size)
        Me.gbOptionenFelder.TabIndex = CType(resources.GetObject("gbOptionenFelder.TabIndex"), Integer)
        Me.gbOptionenFelder.TabStop = False
        Me.gbOptionenFelder.Text = resources.GetString("gbOptionenFelder.Text")
        Me.ToolTip.SetToolTip(Me.gbOptionenFelder, resources.GetString("gbOptionenFelder.ToolTip"))
        Me.gbOptionenFelder.Visible = CType(resources.GetObject("gbOptionenFelder.Visible"), Boolean)
        '
        'lblAnführungszeichen
        '
        Me.lblAnführungszeichen.AccessibleDescription = resources.GetString("lblAnführungszeichen.AccessibleDescription")
        Me.lblAnführungszeichen.AccessibleName = resources.GetString("lblAnführungszeichen.AccessibleName")
        Me.lblAnführungszeichen.Anchor = CType(resources.GetObject("lblAnführungszeichen.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblAnführungszeichen.AutoSize = CType(resources.GetObject("lblAnführungszeichen.AutoSize"), Boolean)
        Me.lblAnführungszeichen.Dock = CType(resources.GetObject("lblAnführungszeichen.Dock"), System.Windows.Forms.DockStyle)
        Me.lblAnführungszeichen.Enabled = CType(resources.GetObject("lblAnführungszeichen.Enabled"), Boolean)
        Me.lblAnführungszeichen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAnführungszeichen.Font = CType(resources.GetObject("lblAnführungszeichen.Font"), System.Drawing.Font)
        Me.lblAnführungszeichen.Image = CType(resources.GetObject("lblAnführungszeichen.Image"), System.Drawing.Image)
        Me.lblAnführungszeichen.ImageAlign = CType(resources.GetObject("lblAnführungszeichen.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblAnführungszeichen.ImageIndex = CType(resources.GetObject("lblAnführungszeichen.ImageIndex"), Integer)
        Me.lblAnführungszeichen.ImeMode = CType(resources.GetObject("lblAnführungszeichen.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblAnführungszeichen.Location = CType(resources.GetObject("lblAnführungszeichen.Location"), System.Drawing.Point)
        Me.lblAnführungszeichen.Name = "lblAnführungszeichen"
        Me.lblAnführungszeichen.RightToLeft = CType(resources.GetObject("lblAnführungszeichen.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblAnführungszeichen.Size = CType(resources.GetObject("lblAnführungszeichen.Size"), System.Drawing.Size)
        Me.lblAnführungszeichen.TabIndex = CType(resources.GetObject("lblAnführungszeichen.TabIndex"), Integer)
        Me.lblAnführungszeichen.Text = resources.GetString("lblAnführungszeichen.Text")
        Me.lblAnführungszeichen.TextAlign = CType(resources.GetObject("lblAnführungszeichen.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblAnführungszeichen, resources.GetString("lblAnführungszeichen.ToolTip"))
        Me.lblAnführungszeichen.Visible = CType(resources.GetObject("lblAnführungszeichen.Visible"), Boolean)
        '
        'chkStr
        '
        Me.chkStr.AccessibleDescription = resources.GetString("chkStr.AccessibleDescription")
        Me.chkStr.AccessibleName = resources.GetString("chkStr.AccessibleName")
        Me.chkStr.Anchor = CType(resources.GetObject("chkStr.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkStr.Appearance = CType(resources.GetObject("chkStr.Appearance"), System.Windows.Forms.Appearance)
        Me.chkStr.BackgroundImage = CType(resources.GetObject("chkStr.BackgroundImage"), System.Drawing.Image)
        Me.chkStr.CheckAlign = CType(resources.GetObject("chkStr.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkStr.Checked = True
        Me.chkStr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStr.Dock = CType(resources.GetObject("chkStr.Dock"), System.Windows.Forms.DockStyle)
        Me.chkStr.Enabled = CType(resources.GetObject("chkStr.Enabled"), Boolean)
        Me.chkStr.FlatStyle = CType(resources.GetObject("chkStr.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkStr.Font = CType(resources.GetObject("chkStr.Font"), System.Drawing.Font)
        Me.chkStr.Image = CType(resources.GetObject("chkStr.Image"), System.Drawing.Image)
        Me.chkStr.ImageAlign = CType(resources.GetObject("chkStr.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkStr.ImageIndex = CType(resources.GetObject("chkStr.ImageIndex"), Integer)
        Me.chkStr.ImeMode = CType(resources.GetObject("chkStr.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkStr.Location = CType(resources.GetObject("chkStr.Location"), System.Drawing.Point)
        Me.chkStr.Name = "chkStr"
        Me.chkStr.RightToLeft = CType(resources.GetObject("chkStr.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkStr.Size = CType(resources.GetObject("chkStr.Size"), System.Drawing.Size)
        Me.chkStr.TabIndex = CType(resources.GetObject("chkStr.TabIndex"), Integer)
        Me.chkStr.Text = resources.GetString("chkStr.Text")
        Me.chkStr.TextAlign = CType(resources.GetObject("chkStr.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.chkStr, resources.GetString("chkStr.ToolTip"))
        Me.chkStr.Visible = CType(resources.GetObject("chkStr.Visible"), Boolean)
        '
        'lblFeld
        '
        Me.lblFeld.AccessibleDescription = resources.GetString("lblFeld.AccessibleDescription")
        Me.lblFeld.AccessibleName = resources.GetString("lblFeld.AccessibleName")
        Me.lblFeld.Anchor = CType(resources.GetObject("lblFeld.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblFeld.AutoSize = CType(resources.GetObject("lblFeld.AutoSize"), Boolean)
        Me.lblFeld.Dock = CType(resources.GetObject("lblFeld.Dock"), System.Windows.Forms.DockStyle)
        Me.lblFeld.Enabled = CType(resources.GetObject("lblFeld.Enabled"), Boolean)
        Me.lblFeld.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFeld.Font = CType(resources.GetObject("lblFeld.Font"), System.Drawing.Font)
        Me.lblFeld.Image = CType(resources.GetObject("lblFeld.Image"), System.Drawing.Image)
        Me.lblFeld.ImageAlign = CType(resources.GetObject("lblFeld.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblFeld.ImageIndex = CType(resources.GetObject("lblFeld.ImageIndex"), Integer)
        Me.lblFeld.ImeMode = CType(resources.GetObject("lblFeld.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblFeld.Location = CType(resources.GetObject("lblFeld.Location"), System.Drawing.Point)
        Me.lblFeld.Name = "lblFeld"
        Me.lblFeld.RightToLeft = CType(resources.GetObject("lblFeld.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblFeld.Size = CType(resources.GetObject("lblFeld.Size"), System.Drawing.Size)
        Me.lblFeld.TabIndex = CType(resources.GetObject("lblFeld.TabIndex"), Integer)
        Me.lblFeld.Text = resources.GetString("lblFeld.Text")
        Me.lblFeld.TextAlign = CType(resources.GetObject("lblFeld.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblFeld, resources.GetString("lblFeld.ToolTip"))
        Me.lblFeld.Visible = CType(resources.GetObject("lblFeld.Visible"), Boolean)
        '
        'gbVariantenFelder
        '
        Me.gbVariantenFelder.AccessibleDescription = resources.GetString("gbVariantenFelder.AccessibleDescription")
        Me.gbVariantenFelder.AccessibleName = resources.GetString("gbVariantenFelder.AccessibleName")
        Me.gbVariantenFelder.Anchor = CType(resources.GetObject("gbVariantenFelder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbVariantenFelder.BackgroundImage = CType(resources.GetObject("gbVariantenFelder.BackgroundImage"), System.Drawing.Image)
        Me.gbVariantenFelder.Controls.Add(Me.optFeldname)
        Me.gbVariantenFelder.Controls.Add(Me.optFeldplatzhalter)
        Me.gbVariantenFelder.Dock = CType(resources.GetObject("gbVariantenFelder.Dock"), System.Windows.Forms.DockStyle)
        Me.gbVariantenFelder.Enabled = CType(resources.GetObject("gbVariantenFelder.Enabled"), Boolean)
        Me.gbVariantenFelder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbVariantenFelder.Font = CType(resources.GetObject("gbVariantenFelder.Font"), System.Drawing.Font)
        Me.gbVariantenFelder.ImeMode = CType(resources.GetObject("gbVariantenFelder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbVariantenFelder.Location = CType(resources.GetObject("gbVariantenFelder.Location"), System.Drawing.Point)
        Me.gbVariantenFelder.Name = "gbVariantenFelder"
        Me.gbVariantenFelder.RightToLeft = CType(resources.GetObject("gbVariantenFelder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbVariantenFelder.Size = CType(resources.GetObject("gbVariantenFelder.Size"), System.Drawing.Size)
        Me.gbVariantenFelder.TabIndex = CType(resources.GetObject("gbVariantenFelder.TabIndex"), Integer)
        Me.gbVariantenFelder.TabStop = False
        Me.gbVariantenFelder.Text = resources.GetString("gbVariantenFelder.Text")
        Me.ToolTip.SetToolTip(Me.gbVariantenFelder, resources.GetString("gbVariantenFelder.ToolTip"))
        Me.gbVariantenFelder.Visible = CType(resources.GetObject("gbVariantenFelder.Visible"), Boolean)
        '
        'optFeldname
        '
        Me.optFeldname.AccessibleDescription = resources.GetString("optFeldname.AccessibleDescription")
        Me.optFeldname.AccessibleName = resources.GetString("optFeldname.AccessibleName")
        Me.optFeldname.Anchor = CType(resources.GetObject("optFeldname.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optFeldname.Appearance = CType(resources.GetObject("optFeldname.Appearance"), System.Windows.Forms.Appearance)
        Me.optFeldname.BackgroundImage = CType(resources.GetObject("optFeldname.BackgroundImage"), System.Drawing.Image)
        Me.optFeldname.CheckAlign = CType(resources.GetObject("optFeldname.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optFeldname.Dock = CType(resources.GetObject("optFeldname.Dock"), System.Windows.Forms.DockStyle)
        Me.optFeldname.Enabled = CType(resources.GetObject("optFeldname.Enabled"), Boolean)
        Me.optFeldname.FlatStyle = CType(resources.GetObject("optFeldname.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optFeldname.Font = CType(resources.GetObject("optFeldname.Font"), System.Drawing.Font)
        Me.optFeldname.Image = CType(resources.GetObject("optFeldname.Image"), System.Drawing.Image)
        Me.optFeldname.ImageAlign = CType(resources.GetObject("optFeldname.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optFeldname.ImageIndex = CType(resources.GetObject("optFeldname.ImageIndex"), Integer)
        Me.optFeldname.ImeMode = CType(resources.GetObject("optFeldname.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optFeldname.Location = CType(resources.GetObject("optFeldname.Location"), System.Drawing.Point)
        Me.optFeldname.Name = "optFeldname"
        Me.optFeldname.RightToLeft = CType(resources.GetObject("optFeldname.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optFeldname.Size = CType(resources.GetObject("optFeldname.Size"), System.Drawing.Size)
        Me.optFeldname.TabIndex = CType(resources.GetObject("optFeldname.TabIndex"), Integer)
        Me.optFeldname.Text = resources.GetString("optFeldname.Text")
        Me.optFeldname.TextAlign = CType(resources.GetObject("optFeldname.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.optFeldname, resources.GetString("optFeldname.ToolTip"))
        Me.optFeldname.Visible = CType(resources.GetObject("optFeldname.Visible"), Boolean)
        '
        'optFeldplatzhalter
        '
        Me.optFeldplatzhalter.AccessibleDescription = resources.GetString("optFeldplatzhalter.AccessibleDescription")
        Me.optFeldplatzhalter.AccessibleName = resources.GetString("optFeldplatzhalter.AccessibleName")
        Me.optFeldplatzhalter.Anchor = CType(resources.GetObject("optFeldplatzhalter.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optFeldplatzhalter.Appearance = CType(resources.GetObject("optFeldplatzhalter.Appearance"), System.Windows.Forms.Appearance)
        Me.optFeldplatzhalter.BackgroundImage = CType(resources.GetObject("optFeldplatzhalter.BackgroundImage"), System.Drawing.Image)
        Me.optFeldplatzhalter.CheckAlign = CType(resources.GetObject("optFeldplatzhalter.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optFeldplatzhalter.Checked = True
        Me.optFeldplatzhalter.Dock = CType(resources.GetObject("optFeldplatzhalter.Dock"), System.Windows.Forms.DockStyle)
        Me.optFeldplatzhalter.Enabled = CType(resources.GetObject("optFeldplatzhalter.Enabled"), Boolean)
        Me.optFeldplatzhalter.FlatStyle = CType(resources.GetObject("optFeldplatzhalter.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optFeldplatzhalter.Font = CType(resources.GetObject("optFeldplatzhalter.Font"), System.Drawing.Font)
        Me.optFeldplatzhalter.Image = CType(resources.GetObject("optFeldplatzhalter.Image"), System.Drawing.Image)
        Me.optFeldplatzhalter.ImageAlign = CType(resources.GetObject("optFeldplatzhalter.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optFeldplatzhalter.ImageIndex = CType(resources.GetObject("optFeldplatzhalter.ImageIndex"), Integer)
        Me.optFeldplatzhalter.ImeMode = CType(resources.GetObject("optFeldplatzhalter.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optFeldplatzhalter.Location = CType(resources.GetObject("optFeldplatzhalter.Location"), System.Drawing.Point)
        Me.optFeldplatzhalter.Name = "optFeldplatzhalter"
        Me.optFeldplatzhalter.RightToLeft = CType(resources.GetObject("optFeldplatzhalter.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optFeldplatzhalter.Size = CType(resources.GetObject("optFeldplatzhalter.Size"), System.Drawing.Size)
        Me.optFeldplatzhalter.TabIndex = CType(resources.GetObject("optFeldplatzhalter.TabIndex"), Integer)
        Me.optFeldplatzhalter.TabStop = True
        Me.optFeldplatzhalter.Text = resources.GetString("optFeldplatzhalter.Text")
        Me.optFeldplatzhalter.TextAlign = CType(resources.GetObject("optFeldplatzhalter.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.optFeldplatzhalter, resources.GetString("optFeldplatzhalter.ToolTip"))
        Me.optFeldplatzhalter.Visible = CType(resources.GetObject("optFeldplatzhalter.Visible"), Boolean)
        '
        'gbBeschreibungFelder
        '
        Me.gbBeschreibungFelder.AccessibleDescription = resources.GetString("gbBeschreibungFelder.AccessibleDescription")
        Me.gbBeschreibungFelder.AccessibleName = resources.GetString("gbBeschreibungFelder.AccessibleName")
        Me.gbBeschreibungFelder.Anchor = CType(resources.GetObject("gbBeschreibungFelder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbBeschreibungFelder.BackgroundImage = CType(resources.GetObject("gbBeschreibungFelder.BackgroundImage"), System.Drawing.Image)
        Me.gbBeschreibungFelder.Controls.Add(Me.lblBeschreibungFelder2)
        Me.gbBeschreibungFelder.Controls.Add(Me.lblBeschreibungFelder1)
        Me.gbBeschreibungFelder.Dock = CType(resources.GetObject("gbBeschreibungFelder.Dock"), System.Windows.Forms.DockStyle)
        Me.gbBeschreibungFelder.Enabled = CType(resources.GetObject("gbBeschreibungFelder.Enabled"), Boolean)
        Me.gbBeschreibungFelder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbBeschreibungFelder.Font = CType(resources.GetObject("gbBeschreibungFelder.Font"), System.Drawing.Font)
        Me.gbBeschreibungFelder.ImeMode = CType(resources.GetObject("gbBeschreibungFelder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbBeschreibungFelder.Location = CType(resources.GetObject("gbBeschreibungFelder.Location"), System.Drawing.Point)
        Me.gbBeschreibungFelder.Name = "gbBeschreibungFelder"
        Me.gbBeschreibungFelder.RightToLeft = CType(resources.GetObject("gbBeschreibungFelder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbBeschreibungFelder.Size = CType(resources.GetObject("gbBeschreibungFelder.Size"), System.Drawing.Size)
        Me.gbBeschreibungFelder.TabIndex = CType(resources.GetObject("gbBeschreibungFelder.TabIndex"), Integer)
        Me.gbBeschreibungFelder.TabStop = False
        Me.gbBeschreibungFelder.Text = resources.GetString("gbBeschreibungFelder.Text")
        Me.ToolTip.SetToolTip(Me.gbBeschreibungFelder, resources.GetString("gbBeschreibungFelder.ToolTip"))
        Me.gbBeschreibungFelder.Visible = CType(resources.GetObject("gbBeschreibungFelder.Visible"), Boolean)
        '
        'lblBeschreibungFelder2
        '
        Me.lblBeschreibungFelder2.AccessibleDescription = resources.GetString("lblBeschreibungFelder2.AccessibleDescription")
        Me.lblBeschreibungFelder2.AccessibleName = resources.GetString("lblBeschreibungFelder2.AccessibleName")
        Me.lblBeschreibungFelder2.Anchor = CType(resources.GetObject("lblBeschreibungFelder2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblBeschreibungFelder2.AutoSize = CType(resources.GetObject("lblBeschreibungFelder2.AutoSize"), Boolean)
        Me.lblBeschreibungFelder2.Dock = CType(resources.GetObject("lblBeschreibungFelder2.Dock"), System.Windows.Forms.DockStyle)
        Me.lblBeschreibungFelder2.Enabled = CType(resources.GetObject("lblBeschreibungFelder2.Enabled"), Boolean)
        Me.lblBeschreibungFelder2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBeschreibungFelder2.Font = CType(resources.GetObject("lblBeschreibungFelder2.Font"), System.Drawing.Font)
        Me.lblBeschreibungFelder2.Image = CType(resources.GetObject("lblBeschreibungFelder2.Image"), System.Drawing.Image)
        Me.lblBeschreibungFelder2.ImageAlign = CType(resources.GetObject("lblBeschreibungFelder2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblBeschreibungFelder2.ImageIndex = CType(resources.GetObject("lblBeschreibungFelder2.ImageIndex"), Integer)
        Me.lblBeschreibungFelder2.ImeMode = CType(resources.GetObject("lblBeschreibungFelder2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblBeschreibungFelder2.Location = CType(resources.GetObject("lblBeschreibungFelder2.Location"), System.Drawing.Point)
        Me.lblBeschreibungFelder2.Name = "lblBeschreibungFelder2"
        Me.lblBeschreibungFelder2.RightToLeft = CType(resources.GetObject("lblBeschreibungFelder2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblBeschreibungFelder2.Size = CType(resources.GetObject("lblBeschreibungFelder2.Size"), System.Drawing.Size)
        Me.lblBeschreibungFelder2.TabIndex = CType(resources.GetObject("lblBeschreibungFelder2.TabIndex"), Integer)
        Me.lblBeschreibungFelder2.Text = resources.GetString("lblBeschreibungFelder2.Text")
        Me.lblBeschreibungFelder2.TextAlign = CType(resources.GetObject("lblBeschreibungFelder2.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblBeschreibungFelder2, resources.GetString("lblBeschreibungFelder2.ToolTip"))
        Me.lblBeschreibungFelder2.Visible = CType(resources.GetObject("lblBeschreibungFelder2.Visible"), Boolean)
        '
        'lblBeschreibungFelder1
        '
        Me.lblBeschreibungFelder1.AccessibleDescription = resources.GetString("lblBeschreibungFelder1.AccessibleDescription")
        Me.lblBeschreibungFelder1.AccessibleName = resources.GetString("lblBeschreibungFelder1.AccessibleName")
        Me.lblBeschreibungFelder1.Anchor = CType(resources.GetObject("lblBeschreibungFelder1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblBeschreibungFelder1.AutoSize = CType(resources.GetObject("lblBeschreibungFelder1.AutoSize"), Boolean)
        Me.lblBeschreibungFelder1.Dock = CType(resources.GetObject("lblBeschreibungFelder1.Dock"), System.Windows.Forms.DockStyle)
        Me.lblBeschreibungFelder1.Enabled = CType(resources.GetObject("lblBeschreibungFelder1.Enabled"), Boolean)
        Me.lblBeschreibungFelder1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBeschreibungFelder1.Font = CType(resources.GetObject("lblBeschreibungFelder1.Font"), System.Drawing.Font)
        Me.lblBeschreibungFelder1.Image = CType(resources.GetObject("lblBeschreibungFelder1.Image"), System.Drawing.Image)
        Me.lblBeschreibungFelder1.ImageAlign = CType(resources.GetObject("lblBeschreibungFelder1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblBeschreibungFelder1.ImageIndex = CType(resources.GetObject("lblBeschreibungFelder1.ImageIndex"), Integer)
        Me.lblBeschreibungFelder1.ImeMode = CType(resources.GetObject("lblBeschreibungFelder1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblBeschreibungFelder1.Location = CType(resources.GetObject("lblBeschreibungFelder1.Location"), System.Drawing.Point)
        Me.lblBeschreibungFelder1.Name = "lblBeschreibungFelder1"
        Me.lblBeschreibungFelder1.RightToLeft = CType(resources.GetObject("lblBeschreibungFelder1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblBeschreibungFelder1.Size = CType(resources.GetObject("lblBeschreibungFelder1.Size"), System.Drawing.Size)
        Me.lblBeschreibungFelder1.TabIndex = CType(resources.GetObject("lblBeschreibungFelder1.TabIndex"), Integer)
        Me.lblBeschreibungFelder1.Text = resources.GetString("lblBeschreibungFelder1.Text")
        Me.lblBeschreibungFelder1.TextAlign = CType(resources.GetObject("lblBeschreibungFelder1.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblBeschreibungFelder1, resources.GetString("lblBeschreibungFelder1.ToolTip"))
        Me.lblBeschreibungFelder1.Visible = CType(resources.GetObject("lblBeschreibungFelder1.Visible"), Boolean)
        '
        'tpSetFieldValue
        '
        Me.tpSetFieldValue.AccessibleDescription = resources.GetString("tpSetFieldValue.AccessibleDescription")
        Me.tpSetFieldValue.AccessibleName = resources.GetString("tpSetFieldValue.AccessibleName")
        Me.tpSetFieldValue.Anchor = CType(resources.GetObject("tpSetFieldValue.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tpSetFieldValue.AutoScroll = CType(resources.GetObject("tpSetFieldValue.AutoScroll"), Boolean)
        Me.tpSetFieldValue.AutoScrollMargin = CType(resources.GetObject("tpSetFieldValue.AutoScrollMargin"), System.Drawing.Size)
        Me.tpSetFieldValue.AutoScrollMinSize = CType(resources.GetObject("tpSetFieldValue.AutoScrollMinSize"), System.Drawing.Size)
        Me.tpSetFieldValue.BackgroundImage = CType(resources.GetObject("tpSetFieldValue.BackgroundImage"), System.Drawing.Image)
        Me.tpSetFieldValue.Controls.Add(Me.gbBeschreibungSet)
        Me.tpSetFieldValue.Controls.Add(Me.gbParameterSet)
        Me.tpSetFieldValue.Controls.Add(Me.gbFunkModeSet)
        Me.tpSetFieldValue.Controls.Add(Me.cmdInsertSet)
        Me.tpSetFieldValue.Dock = CType(resources.GetObject("tpSetFieldValue.Dock"), System.Windows.Forms.DockStyle)
        Me.tpSetFieldValue.Enabled = CType(resources.GetObject("tpSetFieldValue.Enabled"), Boolean)
        Me.tpSetFieldValue.Font = CType(resources.GetObject("tpSetFieldValue.Font"), System.Drawing.Font)
        Me.tpSetFieldValue.ImageIndex = CType(resources.GetObject("tpSetFieldValue.ImageIndex"), Integer)
        Me.tpSetFieldValue.ImeMode = CType(resources.GetObject("tpSetFieldValue.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tpSetFieldValue.Location = CType(resources.GetObject("tpSetFieldValue.Location"), System.Drawing.Point)
        Me.tpSetFieldValue.Name = "tpSetFieldValue"
        Me.tpSetFieldValue.RightToLeft = CType(resources.GetObject("tpSetFieldValue.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tpSetFieldValue.Size = CType(resources.GetObject("tpSetFieldValue.Size"), System.Drawing.Size)
        Me.tpSetFieldValue.TabIndex = CType(resources.GetObject("tpSetFieldValue.TabIndex"), Integer)
        Me.tpSetFieldValue.Text = resources.GetString("tpSetFieldValue.Text")
        Me.ToolTip.SetToolTip(Me.tpSetFieldValue, resources.GetString("tpSetFieldValue.ToolTip"))
        Me.tpSetFieldValue.ToolTipText = resources.GetString("tpSetFieldValue.ToolTipText")
        Me.tpSetFieldValue.Visible = CType(resources.GetObject("tpSetFieldValue.Visible"), Boolean)
        '
        'gbBeschreibungSet
        '
        Me.gbBeschreibungSet.AccessibleDescription = resources.GetString("gbBeschreibungSet.AccessibleDescription")
        Me.gbBeschreibungSet.AccessibleName = resources.GetString("gbBeschreibungSet.AccessibleName")
        Me.gbBeschreibungSet.Anchor = CType(resources.GetObject("gbBeschreibungSet.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbBeschreibungSet.BackgroundImage = CType(resources.GetObject("gbBeschreibungSet.BackgroundImage"), System.Drawing.Image)
        Me.gbBeschreibungSet.Controls.Add(Me.lblBeschreibungSet)
        Me.gbBeschreibungSet.Dock = CType(resources.GetObject("gbBeschreibungSet.Dock"), System.Windows.Forms.DockStyle)
        Me.gbBeschreibungSet.Enabled = CType(resources.GetObject("gbBeschreibungSet.Enabled"), Boolean)
        Me.gbBeschreibungSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbBeschreibungSet.Font = CType(resources.GetObject("gbBeschreibungSet.Font"), System.Drawing.Font)
        Me.gbBeschreibungSet.ImeMode = CType(resources.GetObject("gbBeschreibungSet.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbBeschreibungSet.Location = CType(resources.GetObject("gbBeschreibungSet.Location"), System.Drawing.Point)
        Me.gbBeschreibungSet.Name = "gbBeschreibungSet"
        Me.gbBeschreibungSet.RightToLeft = CType(resources.GetObject("gbBeschreibungSet.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbBeschreibungSet.Size = CType(resources.GetObject("gbBeschreibungSet.Size"), System.Drawing.Size)
        Me.gbBeschreibungSet.TabIndex = CType(resources.GetObject("gbBeschreibungSet.TabIndex"), Integer)
        Me.gbBeschreibungSet.TabStop = False
        Me.gbBeschreibungSet.Text = resources.GetString("gbBeschreibungSet.Text")
        Me.ToolTip.SetToolTip(Me.gbBeschreibungSet, resources.GetString("gbBeschreibungSet.ToolTip"))
        Me.gbBeschreibungSet.Visible = CType(resources.GetObject("gbBeschreibungSet.Visible"), Boolean)
        '
        'lblBeschreibungSet
        '
        Me.lblBeschreibungSet.AccessibleDescription = resources.GetString("lblBeschreibungSet.AccessibleDescription")
        Me.lblBeschreibungSet.AccessibleName = resources.GetString("lblBeschreibungSet.AccessibleName")
        Me.lblBeschreibungSet.Anchor = CType(resources.GetObject("lblBeschreibungSet.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblBeschreibungSet.AutoSize = CType(resources.GetObject("lblBeschreibungSet.AutoSize"), Boolean)
        Me.lblBeschreibungSet.Dock = CType(resources.GetObject("lblBeschreibungSet.Dock"), System.Windows.Forms.DockStyle)
        Me.lblBeschreibungSet.Enabled = CType(resources.GetObject("lblBeschreibungSet.Enabled"), Boolean)
        Me.lblBeschreibungSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBeschreibungSet.Font = CType(resources.GetObject("lblBeschreibungSet.Font"), System.Drawing.Font)
        Me.lblBeschreibungSet.Image = CType(resources.GetObject("lblBeschreibungSet.Image"), System.Drawing.Image)
        Me.lblBeschreibungSet.ImageAlign = CType(resources.GetObject("lblBeschreibungSet.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblBeschreibungSet.ImageIndex = CType(resources.GetObject("lblBeschreibungSet.ImageIndex"), Integer)
        Me.lblBeschreibungSet.ImeMode = CType(resources.GetObject("lblBeschreibungSet.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblBeschreibungSet.Location = CType(resources.GetObject("lblBeschreibungSet.Location"), System.Drawing.Point)
        Me.lblBeschreibungSet.Name = "lblBeschreibungSet"
        Me.lblBeschreibungSet.RightToLeft = CType(resources.GetObject("lblBeschreibungSet.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblBeschreibungSet.Size = CType(resources.GetObject("lblBeschreibungSet.Size"), System.Drawing.Size)
        Me.lblBeschreibungSet.TabIndex = CType(resources.GetObject("lblBeschreibungSet.TabIndex"), Integer)
        Me.lblBeschreibungSet.Text = resources.GetString("lblBeschreibungSet.Text")
        Me.lblBeschreibungSet.TextAlign = CType(resources.GetObject("lblBeschreibungSet.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.lblBeschreibungSet, resources.GetString("lblBeschreibungSet.ToolTip"))
        Me.lblBeschreibungSet.Visible = CType(resources.GetObject("lblBeschreibungSet.Visible"), Boolean)
        '
        'gbParameterSet
        '
        Me.gbParameterSet.AccessibleDescription = resources.GetString("gbParameterSet.AccessibleDescription")
        Me.gbParameterSet.AccessibleName = resources.GetString("gbParameterSet.AccessibleName")
        Me.gbParameterSet.Anchor = CType(resources.GetObject("gbParameterSet.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.gbParameterSet.BackgroundImage = CType(resources.GetObject("gbParameterSet.BackgroundImage"), System.Drawing.Image)
        Me.gbParameterSet.Controls.Add(Me.lblSField2)
        Me.gbParameterSet.Controls.Add(Me.lblSValue)
        Me.gbParameterSet.Controls.Add(Me.lblBOverwriteAlways)
        Me.gbParameterSet.Controls.Add(Me.chkOverwriteAlways)
        Me.gbParameterSet.Controls.Add(Me.txtValueSet)
        Me.gbParameterSet.Controls.Add(Me.cbFieldsSet)
        Me.gbParameterSet.Dock = CType(resources.GetObject("gbParameterSet.Dock"), System.Windows.Forms.DockStyle)
        Me.gbParameterSet.Enabled = CType(resources.GetObject("gbParameterSet.Enabled"), Boolean)
        Me.gbParameterSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbParameterSet.Font = CType(resources.GetObject("gbParameterSet.Font"), System.Drawing.Font)
        Me.gbParameterSet.ImeMode = CType(resources.GetObject("gbParameterSet.ImeMode"), System.Windows.Forms.ImeMode)
        Me.gbParameterSet.Location = CType(resources.GetObject("gbParameterSet.Location"), System.Drawing.Point)
        Me.gbParameterSet.Name = "gbParameterSet"
        Me.gbParameterSet.RightToLeft = CType(resources.GetObject("gbParameterSet.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.gbParameterSet.Size = CType(resources.GetObject("gbParameterSet.Size"), System.Drawing.Size)
        Me.gbParameterSet.TabIndex = CType(resources.GetObject("gbParameterSet.TabIndex"), Integer)
        Me.gbParameterSet.TabStop = False
        Me.gbParameterSet.Text = resources.GetString("gbParameterSet.Text")
        Me.ToolTip.SetToolTip(Me.gbParameterSet, resources.GetString("gbParameterSet.ToolTip"))
        Me.gbParameterSet.Visible = CType(resources.GetObject("gbParameterSet.Visible"), Boolean)
        '
        'lblSField2
        '
        Me.lblSField2.AccessibleDescription = resources.GetString("lblSField2.AccessibleDescription")
        Me.lblSField2.AccessibleName = resources.GetString("lblSField2.AccessibleName")
    End Sub
#End Region

End Class
