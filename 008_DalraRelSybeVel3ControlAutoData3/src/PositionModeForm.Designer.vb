Partial Class PositionModeForm
	Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

	'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Wird vom Windows Form Designer benötigt.
	Private components As System.ComponentModel.IContainer

	Friend WithEvents optCenterParent As System.Windows.Forms.RadioButton
	Friend WithEvents opt1 As System.Windows.Forms.RadioButton
	Friend WithEvents opt2 As System.Windows.Forms.RadioButton
	Friend WithEvents opt3 As System.Windows.Forms.RadioButton
	Friend WithEvents opt4 As System.Windows.Forms.RadioButton
	Friend WithEvents opt5 As System.Windows.Forms.RadioButton
	Friend WithEvents opt6 As System.Windows.Forms.RadioButton
	Friend WithEvents opt7 As System.Windows.Forms.RadioButton
	Friend WithEvents opt8 As System.Windows.Forms.RadioButton
	Friend WithEvents PanelFenter As System.Windows.Forms.Panel
	Friend WithEvents cmd1 As System.Windows.Forms.Button
	Friend WithEvents cmd2 As System.Windows.Forms.Button
	Friend WithEvents cmd3 As System.Windows.Forms.Button
	Friend WithEvents cmd4 As System.Windows.Forms.Button
	Friend WithEvents cmd5 As System.Windows.Forms.Button
	Friend WithEvents cmd6 As System.Windows.Forms.Button
	Friend WithEvents cmd7 As System.Windows.Forms.Button
	Friend WithEvents cmd8 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PositionModeForm))
		Me.optCenterParent = New System.Windows.Forms.RadioButton
		Me.opt1 = New System.Windows.Forms.RadioButton
		Me.opt2 = New System.Windows.Forms.RadioButton
		Me.opt3 = New System.Windows.Forms.RadioButton
		Me.opt4 = New System.Windows.Forms.RadioButton
		Me.opt5 = New System.Windows.Forms.RadioButton
		Me.opt6 = New System.Windows.Forms.RadioButton
		Me.opt7 = New System.Windows.Forms.RadioButton
		Me.opt8 = New System.Windows.Forms.RadioButton
		Me.PanelFenter = New System.Windows.Forms.Panel
		Me.cmd1 = New System.Windows.Forms.Button
		Me.cmd2 = New System.Windows.Forms.Button
		Me.cmd3 = New System.Windows.Forms.Button
		Me.cmd4 = New System.Windows.Forms.Button
		Me.cmd5 = New System.Windows.Forms.Button
		Me.cmd6 = New System.Windows.Forms.Button
		Me.cmd7 = New System.Windows.Forms.Button
		Me.cmd8 = New System.Windows.Forms.Button
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.Panel4 = New System.Windows.Forms.Panel
		Me.Panel5 = New System.Windows.Forms.Panel
		Me.Panel6 = New System.Windows.Forms.Panel
		Me.Panel7 = New System.Windows.Forms.Panel
		Me.Panel8 = New System.Windows.Forms.Panel
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdAbbrechen = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'optCenterParent
		'
		Me.optCenterParent.AccessibleDescription = resources.GetString("optCenterParent.AccessibleDescription")
		Me.optCenterParent.AccessibleName = resources.GetString("optCenterParent.AccessibleName")
		Me.optCenterParent.Anchor = CType(resources.GetObject("optCenterParent.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.optCenterParent.Appearance = CType(resources.GetObject("optCenterParent.Appearance"), System.Windows.Forms.Appearance)
		Me.optCenterParent.BackgroundImage = CType(resources.GetObject("optCenterParent.BackgroundImage"), System.Drawing.Image)
		Me.optCenterParent.CheckAlign = CType(resources.GetObject("optCenterParent.CheckAlign"), System.Drawing.ContentAlignment)
		Me.optCenterParent.Dock = CType(resources.GetObject("optCenterParent.Dock"), System.Windows.Forms.DockStyle)
		Me.optCenterParent.Enabled = CType(resources.GetObject("optCenterParent.Enabled"), Boolean)
		Me.optCenterParent.FlatStyle = CType(resources.GetObject("optCenterParent.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.optCenterParent.Font = CType(resources.GetObject("optCenterParent.Font"), System.Drawing.Font)
		Me.optCenterParent.Image = CType(resources.GetObject("optCenterParent.Image"), System.Drawing.Image)
		Me.optCenterParent.ImageAlign = CType(resources.GetObject("optCenterParent.ImageAlign"), System.Drawing.ContentAlignment)
		Me.optCenterParent.ImageIndex = CType(resources.GetObject("optCenterParent.ImageIndex"), Integer)
		Me.optCenterParent.ImeMode = CType(resources.GetObject("optCenterParent.ImeMode"), System.Windows.Forms.ImeMode)
		Me.optCenterParent.Location = CType(resources.GetObject("optCenterParent.Location"), System.Drawing.Point)
		Me.optCenterParent.Name = "optCenterParent"
		Me.optCenterParent.RightToLeft = CType(resources.GetObject("optCenterParent.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.optCenterParent.Size = CType(resources.GetObject("optCenterParent.Size"), System.Drawing.Size)
		Me.optCenterParent.TabIndex = CType(resources.GetObject("optCenterParent.TabIndex"), Integer)
		Me.optCenterParent.Text = resources.GetString("optCenterParent.Text")
		Me.optCenterParent.TextAlign = CType(resources.GetObject("optCenterParent.TextAlign"), System.Drawing.ContentAlignment)
		Me.optCenterParent.Visible = CType(resources.GetObject("optCenterParent.Visible"), Boolean)
		'
		'opt1
		'
		Me.opt1.AccessibleDescription = resources.GetString("opt1.AccessibleDescription")
		Me.opt1.AccessibleName = resources.GetString("opt1.AccessibleName")
		Me.opt1.Anchor = CType(resources.GetObject("opt1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt1.Appearance = CType(resources.GetObject("opt1.Appearance"), System.Windows.Forms.Appearance)
		Me.opt1.BackgroundImage = CType(resources.GetObject("opt1.BackgroundImage"), System.Drawing.Image)
		Me.opt1.CheckAlign = CType(resources.GetObject("opt1.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt1.Dock = CType(resources.GetObject("opt1.Dock"), System.Windows.Forms.DockStyle)
		Me.opt1.Enabled = CType(resources.GetObject("opt1.Enabled"), Boolean)
		Me.opt1.FlatStyle = CType(resources.GetObject("opt1.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt1.Font = CType(resources.GetObject("opt1.Font"), System.Drawing.Font)
		Me.opt1.Image = CType(resources.GetObject("opt1.Image"), System.Drawing.Image)
		Me.opt1.ImageAlign = CType(resources.GetObject("opt1.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt1.ImageIndex = CType(resources.GetObject("opt1.ImageIndex"), Integer)
		Me.opt1.ImeMode = CType(resources.GetObject("opt1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt1.Location = CType(resources.GetObject("opt1.Location"), System.Drawing.Point)
		Me.opt1.Name = "opt1"
		Me.opt1.RightToLeft = CType(resources.GetObject("opt1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt1.Size = CType(resources.GetObject("opt1.Size"), System.Drawing.Size)
		Me.opt1.TabIndex = CType(resources.GetObject("opt1.TabIndex"), Integer)
		Me.opt1.Text = resources.GetString("opt1.Text")
		Me.opt1.TextAlign = CType(resources.GetObject("opt1.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt1.Visible = CType(resources.GetObject("opt1.Visible"), Boolean)
		'
		'opt2
		'
		Me.opt2.AccessibleDescription = resources.GetString("opt2.AccessibleDescription")
		Me.opt2.AccessibleName = resources.GetString("opt2.AccessibleName")
		Me.opt2.Anchor = CType(resources.GetObject("opt2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt2.Appearance = CType(resources.GetObject("opt2.Appearance"), System.Windows.Forms.Appearance)
		Me.opt2.BackgroundImage = CType(resources.GetObject("opt2.BackgroundImage"), System.Drawing.Image)
		Me.opt2.CheckAlign = CType(resources.GetObject("opt2.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt2.Dock = CType(resources.GetObject("opt2.Dock"), System.Windows.Forms.DockStyle)
		Me.opt2.Enabled = CType(resources.GetObject("opt2.Enabled"), Boolean)
		Me.opt2.FlatStyle = CType(resources.GetObject("opt2.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt2.Font = CType(resources.GetObject("opt2.Font"), System.Drawing.Font)
		Me.opt2.Image = CType(resources.GetObject("opt2.Image"), System.Drawing.Image)
		Me.opt2.ImageAlign = CType(resources.GetObject("opt2.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt2.ImageIndex = CType(resources.GetObject("opt2.ImageIndex"), Integer)
		Me.opt2.ImeMode = CType(resources.GetObject("opt2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt2.Location = CType(resources.GetObject("opt2.Location"), System.Drawing.Point)
		Me.opt2.Name = "opt2"
		Me.opt2.RightToLeft = CType(resources.GetObject("opt2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt2.Size = CType(resources.GetObject("opt2.Size"), System.Drawing.Size)
		Me.opt2.TabIndex = CType(resources.GetObject("opt2.TabIndex"), Integer)
		Me.opt2.Text = resources.GetString("opt2.Text")
		Me.opt2.TextAlign = CType(resources.GetObject("opt2.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt2.Visible = CType(resources.GetObject("opt2.Visible"), Boolean)
		'
		'opt3
		'
		Me.opt3.AccessibleDescription = resources.GetString("opt3.AccessibleDescription")
		Me.opt3.AccessibleName = resources.GetString("opt3.AccessibleName")
		Me.opt3.Anchor = CType(resources.GetObject("opt3.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt3.Appearance = CType(resources.GetObject("opt3.Appearance"), System.Windows.Forms.Appearance)
		Me.opt3.BackgroundImage = CType(resources.GetObject("opt3.BackgroundImage"), System.Drawing.Image)
		Me.opt3.CheckAlign = CType(resources.GetObject("opt3.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt3.Dock = CType(resources.GetObject("opt3.Dock"), System.Windows.Forms.DockStyle)
		Me.opt3.Enabled = CType(resources.GetObject("opt3.Enabled"), Boolean)
		Me.opt3.FlatStyle = CType(resources.GetObject("opt3.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt3.Font = CType(resources.GetObject("opt3.Font"), System.Drawing.Font)
		Me.opt3.Image = CType(resources.GetObject("opt3.Image"), System.Drawing.Image)
		Me.opt3.ImageAlign = CType(resources.GetObject("opt3.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt3.ImageIndex = CType(resources.GetObject("opt3.ImageIndex"), Integer)
		Me.opt3.ImeMode = CType(resources.GetObject("opt3.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt3.Location = CType(resources.GetObject("opt3.Location"), System.Drawing.Point)
		Me.opt3.Name = "opt3"
		Me.opt3.RightToLeft = CType(resources.GetObject("opt3.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt3.Size = CType(resources.GetObject("opt3.Size"), System.Drawing.Size)
		Me.opt3.TabIndex = CType(resources.GetObject("opt3.TabIndex"), Integer)
		Me.opt3.Text = resources.GetString("opt3.Text")
		Me.opt3.TextAlign = CType(resources.GetObject("opt3.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt3.Visible = CType(resources.GetObject("opt3.Visible"), Boolean)
		'
		'opt4
		'
		Me.opt4.AccessibleDescription = resources.GetString("opt4.AccessibleDescription")
		Me.opt4.AccessibleName = resources.GetString("opt4.AccessibleName")
		Me.opt4.Anchor = CType(resources.GetObject("opt4.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt4.Appearance = CType(resources.GetObject("opt4.Appearance"), System.Windows.Forms.Appearance)
		Me.opt4.BackgroundImage = CType(resources.GetObject("opt4.BackgroundImage"), System.Drawing.Image)
		Me.opt4.CheckAlign = CType(resources.GetObject("opt4.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt4.Dock = CType(resources.GetObject("opt4.Dock"), System.Windows.Forms.DockStyle)
		Me.opt4.Enabled = CType(resources.GetObject("opt4.Enabled"), Boolean)
		Me.opt4.FlatStyle = CType(resources.GetObject("opt4.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt4.Font = CType(resources.GetObject("opt4.Font"), System.Drawing.Font)
		Me.opt4.Image = CType(resources.GetObject("opt4.Image"), System.Drawing.Image)
		Me.opt4.ImageAlign = CType(resources.GetObject("opt4.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt4.ImageIndex = CType(resources.GetObject("opt4.ImageIndex"), Integer)
		Me.opt4.ImeMode = CType(resources.GetObject("opt4.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt4.Location = CType(resources.GetObject("opt4.Location"), System.Drawing.Point)
		Me.opt4.Name = "opt4"
		Me.opt4.RightToLeft = CType(resources.GetObject("opt4.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt4.Size = CType(resources.GetObject("opt4.Size"), System.Drawing.Size)
		Me.opt4.TabIndex = CType(resources.GetObject("opt4.TabIndex"), Integer)
		Me.opt4.Text = resources.GetString("opt4.Text")
		Me.opt4.TextAlign = CType(resources.GetObject("opt4.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt4.Visible = CType(resources.GetObject("opt4.Visible"), Boolean)
		'
		'opt5
		'
		Me.opt5.AccessibleDescription = resources.GetString("opt5.AccessibleDescription")
		Me.opt5.AccessibleName = resources.GetString("opt5.AccessibleName")
		Me.opt5.Anchor = CType(resources.GetObject("opt5.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt5.Appearance = CType(resources.GetObject("opt5.Appearance"), System.Windows.Forms.Appearance)
		Me.opt5.BackgroundImage = CType(resources.GetObject("opt5.BackgroundImage"), System.Drawing.Image)
		Me.opt5.CheckAlign = CType(resources.GetObject("opt5.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt5.Dock = CType(resources.GetObject("opt5.Dock"), System.Windows.Forms.DockStyle)
		Me.opt5.Enabled = CType(resources.GetObject("opt5.Enabled"), Boolean)
		Me.opt5.FlatStyle = CType(resources.GetObject("opt5.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt5.Font = CType(resources.GetObject("opt5.Font"), System.Drawing.Font)
		Me.opt5.Image = CType(resources.GetObject("opt5.Image"), System.Drawing.Image)
		Me.opt5.ImageAlign = CType(resources.GetObject("opt5.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt5.ImageIndex = CType(resources.GetObject("opt5.ImageIndex"), Integer)
		Me.opt5.ImeMode = CType(resources.GetObject("opt5.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt5.Location = CType(resources.GetObject("opt5.Location"), System.Drawing.Point)
		Me.opt5.Name = "opt5"
		Me.opt5.RightToLeft = CType(resources.GetObject("opt5.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt5.Size = CType(resources.GetObject("opt5.Size"), System.Drawing.Size)
		Me.opt5.TabIndex = CType(resources.GetObject("opt5.TabIndex"), Integer)
		Me.opt5.Text = resources.GetString("opt5.Text")
		Me.opt5.TextAlign = CType(resources.GetObject("opt5.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt5.Visible = CType(resources.GetObject("opt5.Visible"), Boolean)
		'
		'opt6
		'
		Me.opt6.AccessibleDescription = resources.GetString("opt6.AccessibleDescription")
		Me.opt6.AccessibleName = resources.GetString("opt6.AccessibleName")
		Me.opt6.Anchor = CType(resources.GetObject("opt6.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt6.Appearance = CType(resources.GetObject("opt6.Appearance"), System.Windows.Forms.Appearance)
		Me.opt6.BackgroundImage = CType(resources.GetObject("opt6.BackgroundImage"), System.Drawing.Image)
		Me.opt6.CheckAlign = CType(resources.GetObject("opt6.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt6.Dock = CType(resources.GetObject("opt6.Dock"), System.Windows.Forms.DockStyle)
		Me.opt6.Enabled = CType(resources.GetObject("opt6.Enabled"), Boolean)
		Me.opt6.FlatStyle = CType(resources.GetObject("opt6.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt6.Font = CType(resources.GetObject("opt6.Font"), System.Drawing.Font)
		Me.opt6.Image = CType(resources.GetObject("opt6.Image"), System.Drawing.Image)
		Me.opt6.ImageAlign = CType(resources.GetObject("opt6.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt6.ImageIndex = CType(resources.GetObject("opt6.ImageIndex"), Integer)
		Me.opt6.ImeMode = CType(resources.GetObject("opt6.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt6.Location = CType(resources.GetObject("opt6.Location"), System.Drawing.Point)
		Me.opt6.Name = "opt6"
		Me.opt6.RightToLeft = CType(resources.GetObject("opt6.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt6.Size = CType(resources.GetObject("opt6.Size"), System.Drawing.Size)
		Me.opt6.TabIndex = CType(resources.GetObject("opt6.TabIndex"), Integer)
		Me.opt6.Text = resources.GetString("opt6.Text")
		Me.opt6.TextAlign = CType(resources.GetObject("opt6.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt6.Visible = CType(resources.GetObject("opt6.Visible"), Boolean)
		'
		'opt7
		'
		Me.opt7.AccessibleDescription = resources.GetString("opt7.AccessibleDescription")
		Me.opt7.AccessibleName = resources.GetString("opt7.AccessibleName")
		Me.opt7.Anchor = CType(resources.GetObject("opt7.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt7.Appearance = CType(resources.GetObject("opt7.Appearance"), System.Windows.Forms.Appearance)
		Me.opt7.BackgroundImage = CType(resources.GetObject("opt7.BackgroundImage"), System.Drawing.Image)
		Me.opt7.CheckAlign = CType(resources.GetObject("opt7.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt7.Dock = CType(resources.GetObject("opt7.Dock"), System.Windows.Forms.DockStyle)
		Me.opt7.Enabled = CType(resources.GetObject("opt7.Enabled"), Boolean)
		Me.opt7.FlatStyle = CType(resources.GetObject("opt7.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt7.Font = CType(resources.GetObject("opt7.Font"), System.Drawing.Font)
		Me.opt7.Image = CType(resources.GetObject("opt7.Image"), System.Drawing.Image)
		Me.opt7.ImageAlign = CType(resources.GetObject("opt7.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt7.ImageIndex = CType(resources.GetObject("opt7.ImageIndex"), Integer)
		Me.opt7.ImeMode = CType(resources.GetObject("opt7.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt7.Location = CType(resources.GetObject("opt7.Location"), System.Drawing.Point)
		Me.opt7.Name = "opt7"
		Me.opt7.RightToLeft = CType(resources.GetObject("opt7.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt7.Size = CType(resources.GetObject("opt7.Size"), System.Drawing.Size)
		Me.opt7.TabIndex = CType(resources.GetObject("opt7.TabIndex"), Integer)
		Me.opt7.Text = resources.GetString("opt7.Text")
		Me.opt7.TextAlign = CType(resources.GetObject("opt7.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt7.Visible = CType(resources.GetObject("opt7.Visible"), Boolean)
		'
		'opt8
		'
		Me.opt8.AccessibleDescription = resources.GetString("opt8.AccessibleDescription")
		Me.opt8.AccessibleName = resources.GetString("opt8.AccessibleName")
		Me.opt8.Anchor = CType(resources.GetObject("opt8.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.opt8.Appearance = CType(resources.GetObject("opt8.Appearance"), System.Windows.Forms.Appearance)
		Me.opt8.BackgroundImage = CType(resources.GetObject("opt8.BackgroundImage"), System.Drawing.Image)
		Me.opt8.CheckAlign = CType(resources.GetObject("opt8.CheckAlign"), System.Drawing.ContentAlignment)
		Me.opt8.Dock = CType(resources.GetObject("opt8.Dock"), System.Windows.Forms.DockStyle)
		Me.opt8.Enabled = CType(resources.GetObject("opt8.Enabled"), Boolean)
		Me.opt8.FlatStyle = CType(resources.GetObject("opt8.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.opt8.Font = CType(resources.GetObject("opt8.Font"), System.Drawing.Font)
		Me.opt8.Image = CType(resources.GetObject("opt8.Image"), System.Drawing.Image)
		Me.opt8.ImageAlign = CType(resources.GetObject("opt8.ImageAlign"), System.Drawing.ContentAlignment)
		Me.opt8.ImageIndex = CType(resources.GetObject("opt8.ImageIndex"), Integer)
		Me.opt8.ImeMode = CType(resources.GetObject("opt8.ImeMode"), System.Windows.Forms.ImeMode)
		Me.opt8.Location = CType(resources.GetObject("opt8.Location"), System.Drawing.Point)
		Me.opt8.Name = "opt8"
		Me.opt8.RightToLeft = CType(resources.GetObject("opt8.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.opt8.Size = CType(resources.GetObject("opt8.Size"), System.Drawing.Size)
		Me.opt8.TabIndex = CType(resources.GetObject("opt8.TabIndex"), Integer)
		Me.opt8.Text = resources.GetString("opt8.Text")
		Me.opt8.TextAlign = CType(resources.GetObject("opt8.TextAlign"), System.Drawing.ContentAlignment)
		Me.opt8.Visible = CType(resources.GetObject("opt8.Visible"), Boolean)
		'
		'PanelFenter
		'
		Me.PanelFenter.AccessibleDescription = resources.GetString("PanelFenter.AccessibleDescription")
		Me.PanelFenter.AccessibleName = resources.GetString("PanelFenter.AccessibleName")
		Me.PanelFenter.Anchor = CType(resources.GetObject("PanelFenter.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.PanelFenter.AutoScroll = CType(resources.GetObject("PanelFenter.AutoScroll"), Boolean)
		Me.PanelFenter.AutoScrollMargin = CType(resources.GetObject("PanelFenter.AutoScrollMargin"), System.Drawing.Size)
		Me.PanelFenter.AutoScrollMinSize = CType(resources.GetObject("PanelFenter.AutoScrollMinSize"), System.Drawing.Size)
		Me.PanelFenter.BackColor = System.Drawing.Color.White
		Me.PanelFenter.BackgroundImage = CType(resources.GetObject("PanelFenter.BackgroundImage"), System.Drawing.Image)
		Me.PanelFenter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.PanelFenter.Dock = CType(resources.GetObject("PanelFenter.Dock"), System.Windows.Forms.DockStyle)
		Me.PanelFenter.Enabled = CType(resources.GetObject("PanelFenter.Enabled"), Boolean)
		Me.PanelFenter.Font = CType(resources.GetObject("PanelFenter.Font"), System.Drawing.Font)
		Me.PanelFenter.ImeMode = CType(resources.GetObject("PanelFenter.ImeMode"), System.Windows.Forms.ImeMode)
		Me.PanelFenter.Location = CType(resources.GetObject("PanelFenter.Location"), System.Drawing.Point)
		Me.PanelFenter.Name = "PanelFenter"
		Me.PanelFenter.RightToLeft = CType(resources.GetObject("PanelFenter.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.PanelFenter.Size = CType(resources.GetObject("PanelFenter.Size"), System.Drawing.Size)
		Me.PanelFenter.TabIndex = CType(resources.GetObject("PanelFenter.TabIndex"), Integer)
		Me.PanelFenter.Text = resources.GetString("PanelFenter.Text")
		Me.PanelFenter.Visible = CType(resources.GetObject("PanelFenter.Visible"), Boolean)
		'
		'cmd1
		'
		Me.cmd1.AccessibleDescription = resources.GetString("cmd1.AccessibleDescription")
		Me.cmd1.AccessibleName = resources.GetString("cmd1.AccessibleName")
		Me.cmd1.Anchor = CType(resources.GetObject("cmd1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd1.BackgroundImage = CType(resources.GetObject("cmd1.BackgroundImage"), System.Drawing.Image)
		Me.cmd1.Dock = CType(resources.GetObject("cmd1.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd1.Enabled = CType(resources.GetObject("cmd1.Enabled"), Boolean)
		Me.cmd1.FlatStyle = CType(resources.GetObject("cmd1.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd1.Font = CType(resources.GetObject("cmd1.Font"), System.Drawing.Font)
		Me.cmd1.Image = CType(resources.GetObject("cmd1.Image"), System.Drawing.Image)
		Me.cmd1.ImageAlign = CType(resources.GetObject("cmd1.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd1.ImageIndex = CType(resources.GetObject("cmd1.ImageIndex"), Integer)
		Me.cmd1.ImeMode = CType(resources.GetObject("cmd1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd1.Location = CType(resources.GetObject("cmd1.Location"), System.Drawing.Point)
		Me.cmd1.Name = "cmd1"
		Me.cmd1.RightToLeft = CType(resources.GetObject("cmd1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd1.Size = CType(resources.GetObject("cmd1.Size"), System.Drawing.Size)
		Me.cmd1.TabIndex = CType(resources.GetObject("cmd1.TabIndex"), Integer)
		Me.cmd1.Text = resources.GetString("cmd1.Text")
		Me.cmd1.TextAlign = CType(resources.GetObject("cmd1.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd1.Visible = CType(resources.GetObject("cmd1.Visible"), Boolean)
		'
		'cmd2
		'
		Me.cmd2.AccessibleDescription = resources.GetString("cmd2.AccessibleDescription")
		Me.cmd2.AccessibleName = resources.GetString("cmd2.AccessibleName")
		Me.cmd2.Anchor = CType(resources.GetObject("cmd2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd2.BackgroundImage = CType(resources.GetObject("cmd2.BackgroundImage"), System.Drawing.Image)
		Me.cmd2.Dock = CType(resources.GetObject("cmd2.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd2.Enabled = CType(resources.GetObject("cmd2.Enabled"), Boolean)
		Me.cmd2.FlatStyle = CType(resources.GetObject("cmd2.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd2.Font = CType(resources.GetObject("cmd2.Font"), System.Drawing.Font)
		Me.cmd2.Image = CType(resources.GetObject("cmd2.Image"), System.Drawing.Image)
		Me.cmd2.ImageAlign = CType(resources.GetObject("cmd2.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd2.ImageIndex = CType(resources.GetObject("cmd2.ImageIndex"), Integer)
		Me.cmd2.ImeMode = CType(resources.GetObject("cmd2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd2.Location = CType(resources.GetObject("cmd2.Location"), System.Drawing.Point)
		Me.cmd2.Name = "cmd2"
		Me.cmd2.RightToLeft = CType(resources.GetObject("cmd2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd2.Size = CType(resources.GetObject("cmd2.Size"), System.Drawing.Size)
		Me.cmd2.TabIndex = CType(resources.GetObject("cmd2.TabIndex"), Integer)
		Me.cmd2.Text = resources.GetString("cmd2.Text")
		Me.cmd2.TextAlign = CType(resources.GetObject("cmd2.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd2.Visible = CType(resources.GetObject("cmd2.Visible"), Boolean)
		'
		'cmd3
		'
		Me.cmd3.AccessibleDescription = resources.GetString("cmd3.AccessibleDescription")
		Me.cmd3.AccessibleName = resources.GetString("cmd3.AccessibleName")
		Me.cmd3.Anchor = CType(resources.GetObject("cmd3.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd3.BackgroundImage = CType(resources.GetObject("cmd3.BackgroundImage"), System.Drawing.Image)
		Me.cmd3.Dock = CType(resources.GetObject("cmd3.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd3.Enabled = CType(resources.GetObject("cmd3.Enabled"), Boolean)
		Me.cmd3.FlatStyle = CType(resources.GetObject("cmd3.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd3.Font = CType(resources.GetObject("cmd3.Font"), System.Drawing.Font)
		Me.cmd3.Image = CType(resources.GetObject("cmd3.Image"), System.Drawing.Image)
		Me.cmd3.ImageAlign = CType(resources.GetObject("cmd3.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd3.ImageIndex = CType(resources.GetObject("cmd3.ImageIndex"), Integer)
		Me.cmd3.ImeMode = CType(resources.GetObject("cmd3.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd3.Location = CType(resources.GetObject("cmd3.Location"), System.Drawing.Point)
		Me.cmd3.Name = "cmd3"
		Me.cmd3.RightToLeft = CType(resources.GetObject("cmd3.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd3.Size = CType(resources.GetObject("cmd3.Size"), System.Drawing.Size)
		Me.cmd3.TabIndex = CType(resources.GetObject("cmd3.TabIndex"), Integer)
		Me.cmd3.Text = resources.GetString("cmd3.Text")
		Me.cmd3.TextAlign = CType(resources.GetObject("cmd3.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd3.Visible = CType(resources.GetObject("cmd3.Visible"), Boolean)
		'
		'cmd4
		'
		Me.cmd4.AccessibleDescription = resources.GetString("cmd4.AccessibleDescription")
		Me.cmd4.AccessibleName = resources.GetString("cmd4.AccessibleName")
		Me.cmd4.Anchor = CType(resources.GetObject("cmd4.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd4.BackgroundImage = CType(resources.GetObject("cmd4.BackgroundImage"), System.Drawing.Image)
		Me.cmd4.Dock = CType(resources.GetObject("cmd4.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd4.Enabled = CType(resources.GetObject("cmd4.Enabled"), Boolean)
		Me.cmd4.FlatStyle = CType(resources.GetObject("cmd4.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd4.Font = CType(resources.GetObject("cmd4.Font"), System.Drawing.Font)
		Me.cmd4.Image = CType(resources.GetObject("cmd4.Image"), System.Drawing.Image)
		Me.cmd4.ImageAlign = CType(resources.GetObject("cmd4.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd4.ImageIndex = CType(resources.GetObject("cmd4.ImageIndex"), Integer)
		Me.cmd4.ImeMode = CType(resources.GetObject("cmd4.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd4.Location = CType(resources.GetObject("cmd4.Location"), System.Drawing.Point)
		Me.cmd4.Name = "cmd4"
		Me.cmd4.RightToLeft = CType(resources.GetObject("cmd4.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd4.Size = CType(resources.GetObject("cmd4.Size"), System.Drawing.Size)
		Me.cmd4.TabIndex = CType(resources.GetObject("cmd4.TabIndex"), Integer)
		Me.cmd4.Text = resources.GetString("cmd4.Text")
		Me.cmd4.TextAlign = CType(resources.GetObject("cmd4.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd4.Visible = CType(resources.GetObject("cmd4.Visible"), Boolean)
		'
		'cmd5
		'
		Me.cmd5.AccessibleDescription = resources.GetString("cmd5.AccessibleDescription")
		Me.cmd5.AccessibleName = resources.GetString("cmd5.AccessibleName")
		Me.cmd5.Anchor = CType(resources.GetObject("cmd5.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd5.BackgroundImage = CType(resources.GetObject("cmd5.BackgroundImage"), System.Drawing.Image)
		Me.cmd5.Dock = CType(resources.GetObject("cmd5.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd5.Enabled = CType(resources.GetObject("cmd5.Enabled"), Boolean)
		Me.cmd5.FlatStyle = CType(resources.GetObject("cmd5.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd5.Font = CType(resources.GetObject("cmd5.Font"), System.Drawing.Font)
		Me.cmd5.Image = CType(resources.GetObject("cmd5.Image"), System.Drawing.Image)
		Me.cmd5.ImageAlign = CType(resources.GetObject("cmd5.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd5.ImageIndex = CType(resources.GetObject("cmd5.ImageIndex"), Integer)
		Me.cmd5.ImeMode = CType(resources.GetObject("cmd5.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd5.Location = CType(resources.GetObject("cmd5.Location"), System.Drawing.Point)
		Me.cmd5.Name = "cmd5"
		Me.cmd5.RightToLeft = CType(resources.GetObject("cmd5.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd5.Size = CType(resources.GetObject("cmd5.Size"), System.Drawing.Size)
		Me.cmd5.TabIndex = CType(resources.GetObject("cmd5.TabIndex"), Integer)
		Me.cmd5.Text = resources.GetString("cmd5.Text")
		Me.cmd5.TextAlign = CType(resources.GetObject("cmd5.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd5.Visible = CType(resources.GetObject("cmd5.Visible"), Boolean)
		'
		'cmd6
		'
		Me.cmd6.AccessibleDescription = resources.GetString("cmd6.AccessibleDescription")
		Me.cmd6.AccessibleName = resources.GetString("cmd6.AccessibleName")
		Me.cmd6.Anchor = CType(resources.GetObject("cmd6.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd6.BackgroundImage = CType(resources.GetObject("cmd6.BackgroundImage"), System.Drawing.Image)
		Me.cmd6.Dock = CType(resources.GetObject("cmd6.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd6.Enabled = CType(resources.GetObject("cmd6.Enabled"), Boolean)
		Me.cmd6.FlatStyle = CType(resources.GetObject("cmd6.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd6.Font = CType(resources.GetObject("cmd6.Font"), System.Drawing.Font)
		Me.cmd6.Image = CType(resources.GetObject("cmd6.Image"), System.Drawing.Image)
		Me.cmd6.ImageAlign = CType(resources.GetObject("cmd6.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd6.ImageIndex = CType(resources.GetObject("cmd6.ImageIndex"), Integer)
		Me.cmd6.ImeMode = CType(resources.GetObject("cmd6.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd6.Location = CType(resources.GetObject("cmd6.Location"), System.Drawing.Point)
		Me.cmd6.Name = "cmd6"
		Me.cmd6.RightToLeft = CType(resources.GetObject("cmd6.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd6.Size = CType(resources.GetObject("cmd6.Size"), System.Drawing.Size)
		Me.cmd6.TabIndex = CType(resources.GetObject("cmd6.TabIndex"), Integer)
		Me.cmd6.Text = resources.GetString("cmd6.Text")
		Me.cmd6.TextAlign = CType(resources.GetObject("cmd6.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd6.Visible = CType(resources.GetObject("cmd6.Visible"), Boolean)
		'
		'cmd7
		'
		Me.cmd7.AccessibleDescription = resources.GetString("cmd7.AccessibleDescription")
		Me.cmd7.AccessibleName = resources.GetString("cmd7.AccessibleName")
		Me.cmd7.Anchor = CType(resources.GetObject("cmd7.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd7.BackgroundImage = CType(resources.GetObject("cmd7.BackgroundImage"), System.Drawing.Image)
		Me.cmd7.Dock = CType(resources.GetObject("cmd7.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd7.Enabled = CType(resources.GetObject("cmd7.Enabled"), Boolean)
		Me.cmd7.FlatStyle = CType(resources.GetObject("cmd7.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd7.Font = CType(resources.GetObject("cmd7.Font"), System.Drawing.Font)
		Me.cmd7.Image = CType(resources.GetObject("cmd7.Image"), System.Drawing.Image)
		Me.cmd7.ImageAlign = CType(resources.GetObject("cmd7.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd7.ImageIndex = CType(resources.GetObject("cmd7.ImageIndex"), Integer)
		Me.cmd7.ImeMode = CType(resources.GetObject("cmd7.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd7.Location = CType(resources.GetObject("cmd7.Location"), System.Drawing.Point)
		Me.cmd7.Name = "cmd7"
		Me.cmd7.RightToLeft = CType(resources.GetObject("cmd7.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd7.Size = CType(resources.GetObject("cmd7.Size"), System.Drawing.Size)
		Me.cmd7.TabIndex = CType(resources.GetObject("cmd7.TabIndex"), Integer)
		Me.cmd7.Text = resources.GetString("cmd7.Text")
		Me.cmd7.TextAlign = CType(resources.GetObject("cmd7.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd7.Visible = CType(resources.GetObject("cmd7.Visible"), Boolean)
		'
		'cmd8
		'
		Me.cmd8.AccessibleDescription = resources.GetString("cmd8.AccessibleDescription")
		Me.cmd8.AccessibleName = resources.GetString("cmd8.AccessibleName")
		Me.cmd8.Anchor = CType(resources.GetObject("cmd8.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmd8.BackgroundImage = CType(resources.GetObject("cmd8.BackgroundImage"), System.Drawing.Image)
		Me.cmd8.Dock = CType(resources.GetObject("cmd8.Dock"), System.Windows.Forms.DockStyle)
		Me.cmd8.Enabled = CType(resources.GetObject("cmd8.Enabled"), Boolean)
		Me.cmd8.FlatStyle = CType(resources.GetObject("cmd8.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmd8.Font = CType(resources.GetObject("cmd8.Font"), System.Drawing.Font)
		Me.cmd8.Image = CType(resources.GetObject("cmd8.Image"), System.Drawing.Image)
		Me.cmd8.ImageAlign = CType(resources.GetObject("cmd8.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmd8.ImageIndex = CType(resources.GetObject("cmd8.ImageIndex"), Integer)
		Me.cmd8.ImeMode = CType(resources.GetObject("cmd8.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmd8.Location = CType(resources.GetObject("cmd8.Location"), System.Drawing.Point)
		Me.cmd8.Name = "cmd8"
		Me.cmd8.RightToLeft = CType(resources.GetObject("cmd8.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmd8.Size = CType(resources.GetObject("cmd8.Size"), System.Drawing.Size)
		Me.cmd8.TabIndex = CType(resources.GetObject("cmd8.TabIndex"), Integer)
		Me.cmd8.Text = resources.GetString("cmd8.Text")
		Me.cmd8.TextAlign = CType(resources.GetObject("cmd8.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmd8.Visible = CType(resources.GetObject("cmd8.Visible"), Boolean)
		'
		'Panel1
		'
		Me.Panel1.AccessibleDescription = resources.GetString("Panel1.AccessibleDescription")
		Me.Panel1.AccessibleName = resources.GetString("Panel1.AccessibleName")
		Me.Panel1.Anchor = CType(resources.GetObject("Panel1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel1.AutoScroll = CType(resources.GetObject("Panel1.AutoScroll"), Boolean)
		Me.Panel1.AutoScrollMargin = CType(resources.GetObject("Panel1.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel1.AutoScrollMinSize = CType(resources.GetObject("Panel1.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel1.Dock = CType(resources.GetObject("Panel1.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel1.Enabled = CType(resources.GetObject("Panel1.Enabled"), Boolean)
		Me.Panel1.Font = CType(resources.GetObject("Panel1.Font"), System.Drawing.Font)
		Me.Panel1.ForeColor = System.Drawing.Color.Black
		Me.Panel1.ImeMode = CType(resources.GetObject("Panel1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel1.Location = CType(resources.GetObject("Panel1.Location"), System.Drawing.Point)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.RightToLeft = CType(resources.GetObject("Panel1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
		Me.Panel1.TabIndex = CType(resources.GetObject("Panel1.TabIndex"), Integer)
		Me.Panel1.Text = resources.GetString("Panel1.Text")
		Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
		'
		'Panel2
		'
		Me.Panel2.AccessibleDescription = resources.GetString("Panel2.AccessibleDescription")
		Me.Panel2.AccessibleName = resources.GetString("Panel2.AccessibleName")
		Me.Panel2.Anchor = CType(resources.GetObject("Panel2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel2.AutoScroll = CType(resources.GetObject("Panel2.AutoScroll"), Boolean)
		Me.Panel2.AutoScrollMargin = CType(resources.GetObject("Panel2.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel2.AutoScrollMinSize = CType(resources.GetObject("Panel2.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
		Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel2.Dock = CType(resources.GetObject("Panel2.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel2.Enabled = CType(resources.GetObject("Panel2.Enabled"), Boolean)
		Me.Panel2.Font = CType(resources.GetObject("Panel2.Font"), System.Drawing.Font)
		Me.Panel2.ForeColor = System.Drawing.Color.Black
		Me.Panel2.ImeMode = CType(resources.GetObject("Panel2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel2.Location = CType(resources.GetObject("Panel2.Location"), System.Drawing.Point)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.RightToLeft = CType(resources.GetObject("Panel2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel2.Size = CType(resources.GetObject("Panel2.Size"), System.Drawing.Size)
		Me.Panel2.TabIndex = CType(resources.GetObject("Panel2.TabIndex"), Integer)
		Me.Panel2.Text = resources.GetString("Panel2.Text")
		Me.Panel2.Visible = CType(resources.GetObject("Panel2.Visible"), Boolean)
		'
		'Panel3
		'
		Me.Panel3.AccessibleDescription = resources.GetString("Panel3.AccessibleDescription")
		Me.Panel3.AccessibleName = resources.GetString("Panel3.AccessibleName")
		Me.Panel3.Anchor = CType(resources.GetObject("Panel3.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel3.AutoScroll = CType(resources.GetObject("Panel3.AutoScroll"), Boolean)
		Me.Panel3.AutoScrollMargin = CType(resources.GetObject("Panel3.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel3.AutoScrollMinSize = CType(resources.GetObject("Panel3.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel3.BackgroundImage = CType(resources.GetObject("Panel3.BackgroundImage"), System.Drawing.Image)
		Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel3.Dock = CType(resources.GetObject("Panel3.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel3.Enabled = CType(resources.GetObject("Panel3.Enabled"), Boolean)
		Me.Panel3.Font = CType(resources.GetObject("Panel3.Font"), System.Drawing.Font)
		Me.Panel3.ForeColor = System.Drawing.Color.Black
		Me.Panel3.ImeMode = CType(resources.GetObject("Panel3.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel3.Location = CType(resources.GetObject("Panel3.Location"), System.Drawing.Point)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.RightToLeft = CType(resources.GetObject("Panel3.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel3.Size = CType(resources.GetObject("Panel3.Size"), System.Drawing.Size)
		Me.Panel3.TabIndex = CType(resources.GetObject("Panel3.TabIndex"), Integer)
		Me.Panel3.Text = resources.GetString("Panel3.Text")
		Me.Panel3.Visible = CType(resources.GetObject("Panel3.Visible"), Boolean)
		'
		'Panel4
		'
		Me.Panel4.AccessibleDescription = resources.GetString("Panel4.AccessibleDescription")
		Me.Panel4.AccessibleName = resources.GetString("Panel4.AccessibleName")
		Me.Panel4.Anchor = CType(resources.GetObject("Panel4.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel4.AutoScroll = CType(resources.GetObject("Panel4.AutoScroll"), Boolean)
		Me.Panel4.AutoScrollMargin = CType(resources.GetObject("Panel4.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel4.AutoScrollMinSize = CType(resources.GetObject("Panel4.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel4.BackgroundImage = CType(resources.GetObject("Panel4.BackgroundImage"), System.Drawing.Image)
		Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel4.Dock = CType(resources.GetObject("Panel4.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel4.Enabled = CType(resources.GetObject("Panel4.Enabled"), Boolean)
		Me.Panel4.Font = CType(resources.GetObject("Panel4.Font"), System.Drawing.Font)
		Me.Panel4.ForeColor = System.Drawing.Color.Black
		Me.Panel4.ImeMode = CType(resources.GetObject("Panel4.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel4.Location = CType(resources.GetObject("Panel4.Location"), System.Drawing.Point)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.RightToLeft = CType(resources.GetObject("Panel4.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel4.Size = CType(resources.GetObject("Panel4.Size"), System.Drawing.Size)
		Me.Panel4.TabIndex = CType(resources.GetObject("Panel4.TabIndex"), Integer)
		Me.Panel4.Text = resources.GetString("Panel4.Text")
		Me.Panel4.Visible = CType(resources.GetObject("Panel4.Visible"), Boolean)
		'
		'Panel5
		'
		Me.Panel5.AccessibleDescription = resources.GetString("Panel5.AccessibleDescription")
		Me.Panel5.AccessibleName = resources.GetString("Panel5.AccessibleName")
		Me.Panel5.Anchor = CType(resources.GetObject("Panel5.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel5.AutoScroll = CType(resources.GetObject("Panel5.AutoScroll"), Boolean)
		Me.Panel5.AutoScrollMargin = CType(resources.GetObject("Panel5.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel5.AutoScrollMinSize = CType(resources.GetObject("Panel5.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel5.BackgroundImage = CType(resources.GetObject("Panel5.BackgroundImage"), System.Drawing.Image)
		Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel5.Dock = CType(resources.GetObject("Panel5.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel5.Enabled = CType(resources.GetObject("Panel5.Enabled"), Boolean)
		Me.Panel5.Font = CType(resources.GetObject("Panel5.Font"), System.Drawing.Font)
		Me.Panel5.ForeColor = System.Drawing.Color.Black
		Me.Panel5.ImeMode = CType(resources.GetObject("Panel5.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel5.Location = CType(resources.GetObject("Panel5.Location"), System.Drawing.Point)
		Me.Panel5.Name = "Panel5"
		Me.Panel5.RightToLeft = CType(resources.GetObject("Panel5.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel5.Size = CType(resources.GetObject("Panel5.Size"), System.Drawing.Size)
		Me.Panel5.TabIndex = CType(resources.GetObject("Panel5.TabIndex"), Integer)
		Me.Panel5.Text = resources.GetString("Panel5.Text")
		Me.Panel5.Visible = CType(resources.GetObject("Panel5.Visible"), Boolean)
		'
		'Panel6
		'
		Me.Panel6.AccessibleDescription = resources.GetString("Panel6.AccessibleDescription")
		Me.Panel6.AccessibleName = resources.GetString("Panel6.AccessibleName")
		Me.Panel6.Anchor = CType(resources.GetObject("Panel6.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel6.AutoScroll = CType(resources.GetObject("Panel6.AutoScroll"), Boolean)
		Me.Panel6.AutoScrollMargin = CType(resources.GetObject("Panel6.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel6.AutoScrollMinSize = CType(resources.GetObject("Panel6.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel6.BackgroundImage = CType(resources.GetObject("Panel6.BackgroundImage"), System.Drawing.Image)
		Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel6.Dock = CType(resources.GetObject("Panel6.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel6.Enabled = CType(resources.GetObject("Panel6.Enabled"), Boolean)
		Me.Panel6.Font = CType(resources.GetObject("Panel6.Font"), System.Drawing.Font)
		Me.Panel6.ForeColor = System.Drawing.Color.Black
		Me.Panel6.ImeMode = CType(resources.GetObject("Panel6.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel6.Location = CType(resources.GetObject("Panel6.Location"), System.Drawing.Point)
		Me.Panel6.Name = "Panel6"
		Me.Panel6.RightToLeft = CType(resources.GetObject("Panel6.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel6.Size = CType(resources.GetObject("Panel6.Size"), System.Drawing.Size)
		Me.Panel6.TabIndex = CType(resources.GetObject("Panel6.TabIndex"), Integer)
		Me.Panel6.Text = resources.GetString("Panel6.Text")
		Me.Panel6.Visible = CType(resources.GetObject("Panel6.Visible"), Boolean)
		'
		'Panel7
		'
		Me.Panel7.AccessibleDescription = resources.GetString("Panel7.AccessibleDescription")
		Me.Panel7.AccessibleName = resources.GetString("Panel7.AccessibleName")
		Me.Panel7.Anchor = CType(resources.GetObject("Panel7.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel7.AutoScroll = CType(resources.GetObject("Panel7.AutoScroll"), Boolean)
		Me.Panel7.AutoScrollMargin = CType(resources.GetObject("Panel7.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel7.AutoScrollMinSize = CType(resources.GetObject("Panel7.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel7.BackgroundImage = CType(resources.GetObject("Panel7.BackgroundImage"), System.Drawing.Image)
		Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel7.Dock = CType(resources.GetObject("Panel7.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel7.Enabled = CType(resources.GetObject("Panel7.Enabled"), Boolean)
		Me.Panel7.Font = CType(resources.GetObject("Panel7.Font"), System.Drawing.Font)
		Me.Panel7.ForeColor = System.Drawing.Color.Black
		Me.Panel7.ImeMode = CType(resources.GetObject("Panel7.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel7.Location = CType(resources.GetObject("Panel7.Location"), System.Drawing.Point)
		Me.Panel7.Name = "Panel7"
		Me.Panel7.RightToLeft = CType(resources.GetObject("Panel7.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel7.Size = CType(resources.GetObject("Panel7.Size"), System.Drawing.Size)
		Me.Panel7.TabIndex = CType(resources.GetObject("Panel7.TabIndex"), Integer)
		Me.Panel7.Text = resources.GetString("Panel7.Text")
		Me.Panel7.Visible = CType(resources.GetObject("Panel7.Visible"), Boolean)
		'
		'Panel8
		'
		Me.Panel8.AccessibleDescription = resources.GetString("Panel8.AccessibleDescription")
		Me.Panel8.AccessibleName = resources.GetString("Panel8.AccessibleName")
		Me.Panel8.Anchor = CType(resources.GetObject("Panel8.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Panel8.AutoScroll = CType(resources.GetObject("Panel8.AutoScroll"), Boolean)
		Me.Panel8.AutoScrollMargin = CType(resources.GetObject("Panel8.AutoScrollMargin"), System.Drawing.Size)
		Me.Panel8.AutoScrollMinSize = CType(resources.GetObject("Panel8.AutoScrollMinSize"), System.Drawing.Size)
		Me.Panel8.BackgroundImage = CType(resources.GetObject("Panel8.BackgroundImage"), System.Drawing.Image)
		Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Panel8.Dock = CType(resources.GetObject("Panel8.Dock"), System.Windows.Forms.DockStyle)
		Me.Panel8.Enabled = CType(resources.GetObject("Panel8.Enabled"), Boolean)
		Me.Panel8.Font = CType(resources.GetObject("Panel8.Font"), System.Drawing.Font)
		Me.Panel8.ForeColor = System.Drawing.Color.Black
		Me.Panel8.ImeMode = CType(resources.GetObject("Panel8.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Panel8.Location = CType(resources.GetObject("Panel8.Location"), System.Drawing.Point)
		Me.Panel8.Name = "Panel8"
		Me.Panel8.RightToLeft = CType(resources.GetObject("Panel8.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Panel8.Size = CType(resources.GetObject("Panel8.Size"), System.Drawing.Size)
		Me.Panel8.TabIndex = CType(resources.GetObject("Panel8.TabIndex"), Integer)
		Me.Panel8.Text = resources.GetString("Panel8.Text")
		Me.Panel8.Visible = CType(resources.GetObject("Panel8.Visible"), Boolean)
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
		Me.cmdOK.Visible = CType(resources.GetObject("cmdOK.Visible"), Boolean)
		'
		'cmdAbbrechen
		'
		Me.cmdAbbrechen.AccessibleDescription = resources.GetString("cmdAbbrechen.AccessibleDescription")
		Me.cmdAbbrechen.AccessibleName = resources.GetString("cmdAbbrechen.AccessibleName")
		Me.cmdAbbrechen.Anchor = CType(resources.GetObject("cmdAbbrechen.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cmdAbbrechen.BackgroundImage = CType(resources.GetObject("cmdAbbrechen.BackgroundImage"), System.Drawing.Image)
		Me.cmdAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdAbbrechen.Dock = CType(resources.GetObject("cmdAbbrechen.Dock"), System.Windows.Forms.DockStyle)
		Me.cmdAbbrechen.Enabled = CType(resources.GetObject("cmdAbbrechen.Enabled"), Boolean)
		Me.cmdAbbrechen.FlatStyle = CType(resources.GetObject("cmdAbbrechen.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.cmdAbbrechen.Font = CType(resources.GetObject("cmdAbbrechen.Font"), System.Drawing.Font)
		Me.cmdAbbrechen.Image = CType(resources.GetObject("cmdAbbrechen.Image"), System.Drawing.Image)
		Me.cmdAbbrechen.ImageAlign = CType(resources.GetObject("cmdAbbrechen.ImageAlign"), System.Drawing.ContentAlignment)
		Me.cmdAbbrechen.ImageIndex = CType(resources.GetObject("cmdAbbrechen.ImageIndex"), Integer)
		Me.cmdAbbrechen.ImeMode = CType(resources.GetObject("cmdAbbrechen.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cmdAbbrechen.Location = CType(resources.GetObject("cmdAbbrechen.Location"), System.Drawing.Point)
		Me.cmdAbbrechen.Name = "cmdAbbrechen"
		Me.cmdAbbrechen.RightToLeft = CType(resources.GetObject("cmdAbbrechen.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cmdAbbrechen.Size = CType(resources.GetObject("cmdAbbrechen.Size"), System.Drawing.Size)
		Me.cmdAbbrechen.TabIndex = CType(resources.GetObject("cmdAbbrechen.TabIndex"), Integer)
		Me.cmdAbbrechen.Text = resources.GetString("cmdAbbrechen.Text")
		Me.cmdAbbrechen.TextAlign = CType(resources.GetObject("cmdAbbrechen.TextAlign"), System.Drawing.ContentAlignment)
		Me.cmdAbbrechen.Visible = CType(resources.GetObject("cmdAbbrechen.Visible"), Boolean)
		'
		'PositionModeForm
		'
		Me.AcceptButton = Me.cmdOK
		Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
		Me.AccessibleName = resources.GetString("$this.AccessibleName")
		Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
		Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
		Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
		Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
		Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
		Me.CancelButton = Me.cmdAbbrechen
		Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
		Me.Controls.Add(Me.cmdAbbrechen)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me.PanelFenter)
		Me.Controls.Add(Me.opt8)
		Me.Controls.Add(Me.opt7)
		Me.Controls.Add(Me.opt6)
		Me.Controls.Add(Me.opt5)
		Me.Controls.Add(Me.opt4)
		Me.Controls.Add(Me.opt3)
		Me.Controls.Add(Me.opt2)
		Me.Controls.Add(Me.opt1)
		Me.Controls.Add(Me.optCenterParent)
		Me.Controls.Add(Me.cmd8)
		Me.Controls.Add(Me.cmd7)
		Me.Controls.Add(Me.cmd6)
		Me.Controls.Add(Me.cmd5)
		Me.Controls.Add(Me.cmd4)
		Me.Controls.Add(Me.cmd3)
		Me.Controls.Add(Me.cmd2)
		Me.Controls.Add(Me.cmd1)
		Me.Controls.Add(Me.Panel8)
		Me.Controls.Add(Me.Panel7)
		Me.Controls.Add(Me.Panel6)
		Me.Controls.Add(Me.Panel5)
		Me.Controls.Add(Me.Panel4)
		Me.Controls.Add(Me.Panel3)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
		Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
		Me.MaximizeBox = False
		Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
		Me.MinimizeBox = False
		Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
		Me.Name = "PositionModeForm"
		Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.ShowInTaskbar = False
		Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
		Me.Text = resources.GetString("$this.Text")
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
