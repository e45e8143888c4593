Partial Class AutoData3Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AutoData3Form))
        Me.ilBanner = New System.Windows.Forms.ImageList(Me.components)
        Me.picBanner = New System.Windows.Forms.PictureBox()
        Me.PanelBanner = New System.Windows.Forms.Panel()
        Me.lblQuelle = New System.Windows.Forms.Label()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdEditEdit = New System.Windows.Forms.Button()
        Me.iEdit = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdEditDel = New System.Windows.Forms.Button()
        Me.cmdEditAdd = New System.Windows.Forms.Button()
        Me.txtEdit = New System.Windows.Forms.TextBox()
        Me.PanelForm = New System.Windows.Forms.Panel()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.lvListe = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.PanelEdit = New System.Windows.Forms.Panel()
        Me.cmdEditCancel = New System.Windows.Forms.Button()
        Me.cmdEditOK = New System.Windows.Forms.Button()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PanelBanner.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelForm.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelEdit.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'ilBanner
        '
        Me.ilBanner.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilBanner.ImageSize = CType(resources.GetObject("ilBanner.ImageSize"), System.Drawing.Size)
        Me.ilBanner.ImageStream = CType(resources.GetObject("ilBanner.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilBanner.TransparentColor = System.Drawing.Color.Transparent
        '
        'picBanner
        '
        Me.picBanner.AccessibleDescription = resources.GetString("picBanner.AccessibleDescription")
        Me.picBanner.AccessibleName = resources.GetString("picBanner.AccessibleName")
        Me.picBanner.Anchor = CType(resources.GetObject("picBanner.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.picBanner.BackgroundImage = CType(resources.GetObject("picBanner.BackgroundImage"), System.Drawing.Image)
        Me.picBanner.Dock = CType(resources.GetObject("picBanner.Dock"), System.Windows.Forms.DockStyle)
        Me.picBanner.Enabled = CType(resources.GetObject("picBanner.Enabled"), Boolean)
        Me.picBanner.Font = CType(resources.GetObject("picBanner.Font"), System.Drawing.Font)
        Me.picBanner.Image = CType(resources.GetObject("picBanner.Image"), System.Drawing.Image)
        Me.picBanner.ImeMode = CType(resources.GetObject("picBanner.ImeMode"), System.Windows.Forms.ImeMode)
        Me.picBanner.Location = CType(resources.GetObject("picBanner.Location"), System.Drawing.Point)
        Me.picBanner.Name = "picBanner"
        Me.picBanner.RightToLeft = CType(resources.GetObject("picBanner.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.picBanner.Size = CType(resources.GetObject("picBanner.Size"), System.Drawing.Size)
        Me.picBanner.SizeMode = CType(resources.GetObject("picBanner.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.picBanner.TabIndex = CType(resources.GetObject("picBanner.TabIndex"), Integer)
        Me.picBanner.TabStop = False
        Me.picBanner.Text = resources.GetString("picBanner.Text")
        Me.picBanner.Visible = CType(resources.GetObject("picBanner.Visible"), Boolean)
        '
        'PanelBanner
        '
        Me.PanelBanner.AccessibleDescription = resources.GetString("PanelBanner.AccessibleDescription")
        Me.PanelBanner.AccessibleName = resources.GetString("PanelBanner.AccessibleName")
        Me.PanelBanner.Anchor = CType(resources.GetObject("PanelBanner.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelBanner.AutoScroll = CType(resources.GetObject("PanelBanner.AutoScroll"), Boolean)
        Me.PanelBanner.AutoScrollMargin = CType(resources.GetObject("PanelBanner.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelBanner.AutoScrollMinSize = CType(resources.GetObject("PanelBanner.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelBanner.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.PanelBanner.BackgroundImage = CType(resources.GetObject("PanelBanner.BackgroundImage"), System.Drawing.Image)
        Me.PanelBanner.Controls.Add(Me.picBanner)
        Me.PanelBanner.Dock = CType(resources.GetObject("PanelBanner.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelBanner.Enabled = CType(resources.GetObject("PanelBanner.Enabled"), Boolean)
        Me.PanelBanner.Font = CType(resources.GetObject("PanelBanner.Font"), System.Drawing.Font)
        Me.PanelBanner.ImeMode = CType(resources.GetObject("PanelBanner.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelBanner.Location = CType(resources.GetObject("PanelBanner.Location"), System.Drawing.Point)
        Me.PanelBanner.Name = "PanelBanner"
        Me.PanelBanner.RightToLeft = CType(resources.GetObject("PanelBanner.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelBanner.Size = CType(resources.GetObject("PanelBanner.Size"), System.Drawing.Size)
        Me.PanelBanner.TabIndex = CType(resources.GetObject("PanelBanner.TabIndex"), Integer)
        Me.PanelBanner.Text = resources.GetString("PanelBanner.Text")
        Me.PanelBanner.Visible = CType(resources.GetObject("PanelBanner.Visible"), Boolean)
        '
        'lblQuelle
        '
        Me.lblQuelle.AccessibleDescription = resources.GetString("lblQuelle.AccessibleDescription")
        Me.lblQuelle.AccessibleName = resources.GetString("lblQuelle.AccessibleName")
        Me.lblQuelle.Anchor = CType(resources.GetObject("lblQuelle.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblQuelle.AutoSize = CType(resources.GetObject("lblQuelle.AutoSize"), Boolean)
        Me.lblQuelle.Dock = CType(resources.GetObject("lblQuelle.Dock"), System.Windows.Forms.DockStyle)
        Me.lblQuelle.Enabled = CType(resources.GetObject("lblQuelle.Enabled"), Boolean)
        Me.lblQuelle.Font = CType(resources.GetObject("lblQuelle.Font"), System.Drawing.Font)
        Me.lblQuelle.Image = CType(resources.GetObject("lblQuelle.Image"), System.Drawing.Image)
        Me.lblQuelle.ImageAlign = CType(resources.GetObject("lblQuelle.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblQuelle.ImageIndex = CType(resources.GetObject("lblQuelle.ImageIndex"), Integer)
        Me.lblQuelle.ImeMode = CType(resources.GetObject("lblQuelle.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblQuelle.Location = CType(resources.GetObject("lblQuelle.Location"), System.Drawing.Point)
        Me.lblQuelle.Name = "lblQuelle"
        Me.lblQuelle.RightToLeft = CType(resources.GetObject("lblQuelle.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblQuelle.Size = CType(resources.GetObject("lblQuelle.Size"), System.Drawing.Size)
        Me.lblQuelle.TabIndex = CType(resources.GetObject("lblQuelle.TabIndex"), Integer)
        Me.lblQuelle.Text = resources.GetString("lblQuelle.Text")
        Me.lblQuelle.TextAlign = CType(resources.GetObject("lblQuelle.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblQuelle.Visible = CType(resources.GetObject("lblQuelle.Visible"), Boolean)
        '
        'PanelTop
        '
        Me.PanelTop.AccessibleDescription = resources.GetString("PanelTop.AccessibleDescription")
        Me.PanelTop.AccessibleName = resources.GetString("PanelTop.AccessibleName")
        Me.PanelTop.Anchor = CType(resources.GetObject("PanelTop.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelTop.AutoScroll = CType(resources.GetObject("PanelTop.AutoScroll"), Boolean)
        Me.PanelTop.AutoScrollMargin = CType(resources.GetObject("PanelTop.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelTop.AutoScrollMinSize = CType(resources.GetObject("PanelTop.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelTop.BackgroundImage = CType(resources.GetObject("PanelTop.BackgroundImage"), System.Drawing.Image)
        Me.PanelTop.Controls.Add(Me.lblQuelle)
        Me.PanelTop.Dock = CType(resources.GetObject("PanelTop.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelTop.Enabled = CType(resources.GetObject("PanelTop.Enabled"), Boolean)
        Me.PanelTop.Font = CType(resources.GetObject("PanelTop.Font"), System.Drawing.Font)
        Me.PanelTop.ImeMode = CType(resources.GetObject("PanelTop.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelTop.Location = CType(resources.GetObject("PanelTop.Location"), System.Drawing.Point)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.RightToLeft = CType(resources.GetObject("PanelTop.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelTop.Size = CType(resources.GetObject("PanelTop.Size"), System.Drawing.Size)
        Me.PanelTop.TabIndex = CType(resources.GetObject("PanelTop.TabIndex"), Integer)
        Me.PanelTop.Text = resources.GetString("PanelTop.Text")
        Me.PanelTop.Visible = CType(resources.GetObject("PanelTop.Visible"), Boolean)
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
        Me.cmdCancel.Visible = CType(resources.GetObject("cmdCancel.Visible"), Boolean)
        '
        'cmdEditEdit
        '
        Me.cmdEditEdit.AccessibleDescription = resources.GetString("cmdEditEdit.AccessibleDescription")
        Me.cmdEditEdit.AccessibleName = resources.GetString("cmdEditEdit.AccessibleName")
        Me.cmdEditEdit.Anchor = CType(resources.GetObject("cmdEditEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdEditEdit.BackgroundImage = CType(resources.GetObject("cmdEditEdit.BackgroundImage"), System.Drawing.Image)
        Me.cmdEditEdit.Dock = CType(resources.GetObject("cmdEditEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdEditEdit.Enabled = CType(resources.GetObject("cmdEditEdit.Enabled"), Boolean)
        Me.cmdEditEdit.FlatStyle = CType(resources.GetObject("cmdEditEdit.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdEditEdit.Font = CType(resources.GetObject("cmdEditEdit.Font"), System.Drawing.Font)
        Me.cmdEditEdit.Image = CType(resources.GetObject("cmdEditEdit.Image"), System.Drawing.Image)
        Me.cmdEditEdit.ImageAlign = CType(resources.GetObject("cmdEditEdit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditEdit.ImageIndex = CType(resources.GetObject("cmdEditEdit.ImageIndex"), Integer)
        Me.cmdEditEdit.ImageList = Me.iEdit
        Me.cmdEditEdit.ImeMode = CType(resources.GetObject("cmdEditEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdEditEdit.Location = CType(resources.GetObject("cmdEditEdit.Location"), System.Drawing.Point)
        Me.cmdEditEdit.Name = "cmdEditEdit"
        Me.cmdEditEdit.RightToLeft = CType(resources.GetObject("cmdEditEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdEditEdit.Size = CType(resources.GetObject("cmdEditEdit.Size"), System.Drawing.Size)
        Me.cmdEditEdit.TabIndex = CType(resources.GetObject("cmdEditEdit.TabIndex"), Integer)
        Me.cmdEditEdit.Text = resources.GetString("cmdEditEdit.Text")
        Me.cmdEditEdit.TextAlign = CType(resources.GetObject("cmdEditEdit.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditEdit.Visible = CType(resources.GetObject("cmdEditEdit.Visible"), Boolean)
        '
        'iEdit
        '
        Me.iEdit.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.iEdit.ImageSize = CType(resources.GetObject("iEdit.ImageSize"), System.Drawing.Size)
        Me.iEdit.ImageStream = CType(resources.GetObject("iEdit.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iEdit.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdEditDel
        '
        Me.cmdEditDel.AccessibleDescription = resources.GetString("cmdEditDel.AccessibleDescription")
        Me.cmdEditDel.AccessibleName = resources.GetString("cmdEditDel.AccessibleName")
        Me.cmdEditDel.Anchor = CType(resources.GetObject("cmdEditDel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdEditDel.BackgroundImage = CType(resources.GetObject("cmdEditDel.BackgroundImage"), System.Drawing.Image)
        Me.cmdEditDel.Dock = CType(resources.GetObject("cmdEditDel.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdEditDel.Enabled = CType(resources.GetObject("cmdEditDel.Enabled"), Boolean)
        Me.cmdEditDel.FlatStyle = CType(resources.GetObject("cmdEditDel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdEditDel.Font = CType(resources.GetObject("cmdEditDel.Font"), System.Drawing.Font)
        Me.cmdEditDel.Image = CType(resources.GetObject("cmdEditDel.Image"), System.Drawing.Image)
        Me.cmdEditDel.ImageAlign = CType(resources.GetObject("cmdEditDel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditDel.ImageIndex = CType(resources.GetObject("cmdEditDel.ImageIndex"), Integer)
        Me.cmdEditDel.ImageList = Me.iEdit
        Me.cmdEditDel.ImeMode = CType(resources.GetObject("cmdEditDel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdEditDel.Location = CType(resources.GetObject("cmdEditDel.Location"), System.Drawing.Point)
        Me.cmdEditDel.Name = "cmdEditDel"
        Me.cmdEditDel.RightToLeft = CType(resources.GetObject("cmdEditDel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdEditDel.Size = CType(resources.GetObject("cmdEditDel.Size"), System.Drawing.Size)
        Me.cmdEditDel.TabIndex = CType(resources.GetObject("cmdEditDel.TabIndex"), Integer)
        Me.cmdEditDel.Text = resources.GetString("cmdEditDel.Text")
        Me.cmdEditDel.TextAlign = CType(resources.GetObject("cmdEditDel.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditDel.Visible = CType(resources.GetObject("cmdEditDel.Visible"), Boolean)
        '
        'cmdEditAdd
        '
        Me.cmdEditAdd.AccessibleDescription = resources.GetString("cmdEditAdd.AccessibleDescription")
        Me.cmdEditAdd.AccessibleName = resources.GetString("cmdEditAdd.AccessibleName")
        Me.cmdEditAdd.Anchor = CType(resources.GetObject("cmdEditAdd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdEditAdd.BackgroundImage = CType(resources.GetObject("cmdEditAdd.BackgroundImage"), System.Drawing.Image)
        Me.cmdEditAdd.Dock = CType(resources.GetObject("cmdEditAdd.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdEditAdd.Enabled = CType(resources.GetObject("cmdEditAdd.Enabled"), Boolean)
        Me.cmdEditAdd.FlatStyle = CType(resources.GetObject("cmdEditAdd.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdEditAdd.Font = CType(resources.GetObject("cmdEditAdd.Font"), System.Drawing.Font)
        Me.cmdEditAdd.Image = CType(resources.GetObject("cmdEditAdd.Image"), System.Drawing.Image)
        Me.cmdEditAdd.ImageAlign = CType(resources.GetObject("cmdEditAdd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditAdd.ImageIndex = CType(resources.GetObject("cmdEditAdd.ImageIndex"), Integer)
        Me.cmdEditAdd.ImageList = Me.iEdit
        Me.cmdEditAdd.ImeMode = CType(resources.GetObject("cmdEditAdd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdEditAdd.Location = CType(resources.GetObject("cmdEditAdd.Location"), System.Drawing.Point)
        Me.cmdEditAdd.Name = "cmdEditAdd"
        Me.cmdEditAdd.RightToLeft = CType(resources.GetObject("cmdEditAdd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdEditAdd.Size = CType(resources.GetObject("cmdEditAdd.Size"), System.Drawing.Size)
        Me.cmdEditAdd.TabIndex = CType(resources.GetObject("cmdEditAdd.TabIndex"), Integer)
        Me.cmdEditAdd.Text = resources.GetString("cmdEditAdd.Text")
        Me.cmdEditAdd.TextAlign = CType(resources.GetObject("cmdEditAdd.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditAdd.Visible = CType(resources.GetObject("cmdEditAdd.Visible"), Boolean)
        '
        'txtEdit
        '
        Me.txtEdit.AccessibleDescription = resources.GetString("txtEdit.AccessibleDescription")
        Me.txtEdit.AccessibleName = resources.GetString("txtEdit.AccessibleName")
        Me.txtEdit.Anchor = CType(resources.GetObject("txtEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtEdit.AutoSize = CType(resources.GetObject("txtEdit.AutoSize"), Boolean)
        Me.txtEdit.BackgroundImage = CType(resources.GetObject("txtEdit.BackgroundImage"), System.Drawing.Image)
        Me.txtEdit.Dock = CType(resources.GetObject("txtEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.txtEdit.Enabled = CType(resources.GetObject("txtEdit.Enabled"), Boolean)
        Me.txtEdit.Font = CType(resources.GetObject("txtEdit.Font"), System.Drawing.Font)
        Me.txtEdit.ImeMode = CType(resources.GetObject("txtEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtEdit.Location = CType(resources.GetObject("txtEdit.Location"), System.Drawing.Point)
        Me.txtEdit.MaxLength = CType(resources.GetObject("txtEdit.MaxLength"), Integer)
        Me.txtEdit.Multiline = CType(resources.GetObject("txtEdit.Multiline"), Boolean)
        Me.txtEdit.Name = "txtEdit"
        Me.txtEdit.PasswordChar = CType(resources.GetObject("txtEdit.PasswordChar"), Char)
        Me.txtEdit.ReadOnly = True
        Me.txtEdit.RightToLeft = CType(resources.GetObject("txtEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtEdit.ScrollBars = CType(resources.GetObject("txtEdit.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtEdit.Size = CType(resources.GetObject("txtEdit.Size"), System.Drawing.Size)
        Me.txtEdit.TabIndex = CType(resources.GetObject("txtEdit.TabIndex"), Integer)
        Me.txtEdit.Text = resources.GetString("txtEdit.Text")
        Me.txtEdit.TextAlign = CType(resources.GetObject("txtEdit.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtEdit.Visible = CType(resources.GetObject("txtEdit.Visible"), Boolean)
        Me.txtEdit.WordWrap = CType(resources.GetObject("txtEdit.WordWrap"), Boolean)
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
        Me.PanelForm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelForm.Controls.Add(Me.PanelMain)
        Me.PanelForm.Controls.Add(Me.PanelEdit)
        Me.PanelForm.Controls.Add(Me.PanelBottom)
        Me.PanelForm.Controls.Add(Me.PanelTop)
        Me.PanelForm.Controls.Add(Me.PanelBanner)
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
        Me.PanelMain.Controls.Add(Me.lvListe)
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
        Me.PanelMain.Visible = CType(resources.GetObject("PanelMain.Visible"), Boolean)
        '
        'lvListe
        '
        Me.lvListe.AccessibleDescription = resources.GetString("lvListe.AccessibleDescription")
        Me.lvListe.AccessibleName = resources.GetString("lvListe.AccessibleName")
        Me.lvListe.Alignment = CType(resources.GetObject("lvListe.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvListe.Anchor = CType(resources.GetObject("lvListe.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvListe.BackgroundImage = CType(resources.GetObject("lvListe.BackgroundImage"), System.Drawing.Image)
        Me.lvListe.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvListe.Dock = CType(resources.GetObject("lvListe.Dock"), System.Windows.Forms.DockStyle)
        Me.lvListe.Enabled = CType(resources.GetObject("lvListe.Enabled"), Boolean)
        Me.lvListe.Font = CType(resources.GetObject("lvListe.Font"), System.Drawing.Font)
        Me.lvListe.FullRowSelect = True
        Me.lvListe.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvListe.HideSelection = False
        Me.lvListe.ImeMode = CType(resources.GetObject("lvListe.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvListe.Items.AddRange(New System.Windows.Forms.ListViewItem() {CType(resources.GetObject("lvListe.Items"), System.Windows.Forms.ListViewItem)})
        Me.lvListe.LabelWrap = CType(resources.GetObject("lvListe.LabelWrap"), Boolean)
        Me.lvListe.Location = CType(resources.GetObject("lvListe.Location"), System.Drawing.Point)
        Me.lvListe.MultiSelect = False
        Me.lvListe.Name = "lvListe"
        Me.lvListe.RightToLeft = CType(resources.GetObject("lvListe.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvListe.Size = CType(resources.GetObject("lvListe.Size"), System.Drawing.Size)
        Me.lvListe.TabIndex = CType(resources.GetObject("lvListe.TabIndex"), Integer)
        Me.lvListe.Text = resources.GetString("lvListe.Text")
        Me.lvListe.View = System.Windows.Forms.View.Details
        Me.lvListe.Visible = CType(resources.GetObject("lvListe.Visible"), Boolean)
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = resources.GetString("ColumnHeader1.Text")
        Me.ColumnHeader1.TextAlign = CType(resources.GetObject("ColumnHeader1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ColumnHeader1.Width = CType(resources.GetObject("ColumnHeader1.Width"), Integer)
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
        Me.PanelEdit.Controls.Add(Me.cmdEditCancel)
        Me.PanelEdit.Controls.Add(Me.cmdEditOK)
        Me.PanelEdit.Controls.Add(Me.txtEdit)
        Me.PanelEdit.Controls.Add(Me.cmdEditDel)
        Me.PanelEdit.Controls.Add(Me.cmdEditEdit)
        Me.PanelEdit.Controls.Add(Me.cmdEditAdd)
        Me.PanelEdit.Dock = CType(resources.GetObject("PanelEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelEdit.Enabled = CType(resources.GetObject("PanelEdit.Enabled"), Boolean)
        Me.PanelEdit.Font = CType(resources.GetObject("PanelEdit.Font"), System.Drawing.Font)
        Me.PanelEdit.ImeMode = CType(resources.GetObject("PanelEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelEdit.Location = CType(resources.GetObject("PanelEdit.Location"), System.Drawing.Point)
        Me.PanelEdit.Name = "PanelEdit"
        Me.PanelEdit.RightToLeft = CType(resources.GetObject("PanelEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelEdit.Size = CType(resources.GetObject("PanelEdit.Size"), System.Drawing.Size)
        Me.PanelEdit.TabIndex = CType(resources.GetObject("PanelEdit.TabIndex"), Integer)
        Me.PanelEdit.Text = resources.GetString("PanelEdit.Text")
        Me.PanelEdit.Visible = CType(resources.GetObject("PanelEdit.Visible"), Boolean)
        '
        'cmdEditCancel
        '
        Me.cmdEditCancel.AccessibleDescription = resources.GetString("cmdEditCancel.AccessibleDescription")
        Me.cmdEditCancel.AccessibleName = resources.GetString("cmdEditCancel.AccessibleName")
        Me.cmdEditCancel.Anchor = CType(resources.GetObject("cmdEditCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdEditCancel.BackgroundImage = CType(resources.GetObject("cmdEditCancel.BackgroundImage"), System.Drawing.Image)
        Me.cmdEditCancel.Dock = CType(resources.GetObject("cmdEditCancel.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdEditCancel.Enabled = CType(resources.GetObject("cmdEditCancel.Enabled"), Boolean)
        Me.cmdEditCancel.FlatStyle = CType(resources.GetObject("cmdEditCancel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdEditCancel.Font = CType(resources.GetObject("cmdEditCancel.Font"), System.Drawing.Font)
        Me.cmdEditCancel.Image = CType(resources.GetObject("cmdEditCancel.Image"), System.Drawing.Image)
        Me.cmdEditCancel.ImageAlign = CType(resources.GetObject("cmdEditCancel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditCancel.ImageIndex = CType(resources.GetObject("cmdEditCancel.ImageIndex"), Integer)
        Me.cmdEditCancel.ImeMode = CType(resources.GetObject("cmdEditCancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdEditCancel.Location = CType(resources.GetObject("cmdEditCancel.Location"), System.Drawing.Point)
        Me.cmdEditCancel.Name = "cmdEditCancel"
        Me.cmdEditCancel.RightToLeft = CType(resources.GetObject("cmdEditCancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdEditCancel.Size = CType(resources.GetObject("cmdEditCancel.Size"), System.Drawing.Size)
        Me.cmdEditCancel.TabIndex = CType(resources.GetObject("cmdEditCancel.TabIndex"), Integer)
        Me.cmdEditCancel.Text = resources.GetString("cmdEditCancel.Text")
        Me.cmdEditCancel.TextAlign = CType(resources.GetObject("cmdEditCancel.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditCancel.Visible = CType(resources.GetObject("cmdEditCancel.Visible"), Boolean)
        '
        'cmdEditOK
        '
        Me.cmdEditOK.AccessibleDescription = resources.GetString("cmdEditOK.AccessibleDescription")
        Me.cmdEditOK.AccessibleName = resources.GetString("cmdEditOK.AccessibleName")
        Me.cmdEditOK.Anchor = CType(resources.GetObject("cmdEditOK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdEditOK.BackgroundImage = CType(resources.GetObject("cmdEditOK.BackgroundImage"), System.Drawing.Image)
        Me.cmdEditOK.Dock = CType(resources.GetObject("cmdEditOK.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdEditOK.Enabled = CType(resources.GetObject("cmdEditOK.Enabled"), Boolean)
        Me.cmdEditOK.FlatStyle = CType(resources.GetObject("cmdEditOK.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdEditOK.Font = CType(resources.GetObject("cmdEditOK.Font"), System.Drawing.Font)
        Me.cmdEditOK.Image = CType(resources.GetObject("cmdEditOK.Image"), System.Drawing.Image)
        Me.cmdEditOK.ImageAlign = CType(resources.GetObject("cmdEditOK.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditOK.ImageIndex = CType(resources.GetObject("cmdEditOK.ImageIndex"), Integer)
        Me.cmdEditOK.ImeMode = CType(resources.GetObject("cmdEditOK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdEditOK.Location = CType(resources.GetObject("cmdEditOK.Location"), System.Drawing.Point)
        Me.cmdEditOK.Name = "cmdEditOK"
        Me.cmdEditOK.RightToLeft = CType(resources.GetObject("cmdEditOK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdEditOK.Size = CType(resources.GetObject("cmdEditOK.Size"), System.Drawing.Size)
        Me.cmdEditOK.TabIndex = CType(resources.GetObject("cmdEditOK.TabIndex"), Integer)
        Me.cmdEditOK.Text = resources.GetString("cmdEditOK.Text")
        Me.cmdEditOK.TextAlign = CType(resources.GetObject("cmdEditOK.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdEditOK.Visible = CType(resources.GetObject("cmdEditOK.Visible"), Boolean)
        '
        'PanelBottom
        '
        Me.PanelBottom.AccessibleDescription = resources.GetString("PanelBottom.AccessibleDescription")
        Me.PanelBottom.AccessibleName = resources.GetString("PanelBottom.AccessibleName")
        Me.PanelBottom.Anchor = CType(resources.GetObject("PanelBottom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelBottom.AutoScroll = CType(resources.GetObject("PanelBottom.AutoScroll"), Boolean)
        Me.PanelBottom.AutoScrollMargin = CType(resources.GetObject("PanelBottom.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelBottom.AutoScrollMinSize = CType(resources.GetObject("PanelBottom.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelBottom.BackgroundImage = CType(resources.GetObject("PanelBottom.BackgroundImage"), System.Drawing.Image)
        Me.PanelBottom.Controls.Add(Me.cmdCancel)
        Me.PanelBottom.Controls.Add(Me.cmdOK)
        Me.PanelBottom.Dock = CType(resources.GetObject("PanelBottom.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelBottom.Enabled = CType(resources.GetObject("PanelBottom.Enabled"), Boolean)
        Me.PanelBottom.Font = CType(resources.GetObject("PanelBottom.Font"), System.Drawing.Font)
        Me.PanelBottom.ImeMode = CType(resources.GetObject("PanelBottom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelBottom.Location = CType(resources.GetObject("PanelBottom.Location"), System.Drawing.Point)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.RightToLeft = CType(resources.GetObject("PanelBottom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelBottom.Size = CType(resources.GetObject("PanelBottom.Size"), System.Drawing.Size)
        Me.PanelBottom.TabIndex = CType(resources.GetObject("PanelBottom.TabIndex"), Integer)
        Me.PanelBottom.Text = resources.GetString("PanelBottom.Text")
        Me.PanelBottom.Visible = CType(resources.GetObject("PanelBottom.Visible"), Boolean)
        '
        'AutoData3Form
        '
        Me.AcceptButton = Me.cmdOK
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.PanelForm)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KeyPreview = True
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "AutoData3Form"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.PanelBanner.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelForm.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelEdit.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ilBanner As System.Windows.Forms.ImageList
    Friend WithEvents picBanner As System.Windows.Forms.PictureBox
    Friend WithEvents PanelBanner As System.Windows.Forms.Panel
    Friend WithEvents lblQuelle As System.Windows.Forms.Label
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents iEdit As System.Windows.Forms.ImageList
    Friend WithEvents PanelForm As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents txtEdit As System.Windows.Forms.TextBox
    Friend WithEvents cmdEditOK As System.Windows.Forms.Button
    Friend WithEvents cmdEditCancel As System.Windows.Forms.Button
    Friend WithEvents cmdEditEdit As System.Windows.Forms.Button
    Friend WithEvents cmdEditDel As System.Windows.Forms.Button
    Friend WithEvents cmdEditAdd As System.Windows.Forms.Button
    Friend WithEvents lvListe As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

End Class
