#Region "Imports..."

Imports System.ComponentModel
Imports Act.UI
Imports DalraRel.SybeVel3.Plugin

#End Region

Partial Class ChosePickListForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Liste As System.Windows.Forms.ListBox
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents PanelForm As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelBanner As System.Windows.Forms.Panel
    Friend WithEvents picBanner As System.Windows.Forms.PictureBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChosePickListForm))
        Me.Liste = New System.Windows.Forms.ListBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.PanelForm = New System.Windows.Forms.Panel
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.PanelTop = New System.Windows.Forms.Panel
        Me.PanelBanner = New System.Windows.Forms.Panel
        Me.picBanner = New System.Windows.Forms.PictureBox
        Me.PanelForm.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelBanner.SuspendLayout()
        Me.SuspendLayout()
        '
        'Liste
        '
        Me.Liste.AccessibleDescription = resources.GetString("Liste.AccessibleDescription")
        Me.Liste.AccessibleName = resources.GetString("Liste.AccessibleName")
        Me.Liste.Anchor = CType(resources.GetObject("Liste.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Liste.BackgroundImage = CType(resources.GetObject("Liste.BackgroundImage"), System.Drawing.Image)
        Me.Liste.ColumnWidth = CType(resources.GetObject("Liste.ColumnWidth"), Integer)
        Me.Liste.Dock = CType(resources.GetObject("Liste.Dock"), System.Windows.Forms.DockStyle)
        Me.Liste.Enabled = CType(resources.GetObject("Liste.Enabled"), Boolean)
        Me.Liste.Font = CType(resources.GetObject("Liste.Font"), System.Drawing.Font)
        Me.Liste.HorizontalExtent = CType(resources.GetObject("Liste.HorizontalExtent"), Integer)
        Me.Liste.HorizontalScrollbar = CType(resources.GetObject("Liste.HorizontalScrollbar"), Boolean)
        Me.Liste.ImeMode = CType(resources.GetObject("Liste.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Liste.IntegralHeight = CType(resources.GetObject("Liste.IntegralHeight"), Boolean)
        Me.Liste.ItemHeight = CType(resources.GetObject("Liste.ItemHeight"), Integer)
        Me.Liste.Location = CType(resources.GetObject("Liste.Location"), System.Drawing.Point)
        Me.Liste.Name = "Liste"
        Me.Liste.RightToLeft = CType(resources.GetObject("Liste.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Liste.ScrollAlwaysVisible = CType(resources.GetObject("Liste.ScrollAlwaysVisible"), Boolean)
        Me.Liste.Size = CType(resources.GetObject("Liste.Size"), System.Drawing.Size)
        Me.Liste.TabIndex = CType(resources.GetObject("Liste.TabIndex"), Integer)
        Me.Liste.Visible = CType(resources.GetObject("Liste.Visible"), Boolean)
        '
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = resources.GetString("lblDescription.AccessibleDescription")
        Me.lblDescription.AccessibleName = resources.GetString("lblDescription.AccessibleName")
        Me.lblDescription.Anchor = CType(resources.GetObject("lblDescription.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.AutoSize = CType(resources.GetObject("lblDescription.AutoSize"), Boolean)
        Me.lblDescription.Dock = CType(resources.GetObject("lblDescription.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDescription.Enabled = CType(resources.GetObject("lblDescription.Enabled"), Boolean)
        Me.lblDescription.Font = CType(resources.GetObject("lblDescription.Font"), System.Drawing.Font)
        Me.lblDescription.Image = CType(resources.GetObject("lblDescription.Image"), System.Drawing.Image)
        Me.lblDescription.ImageAlign = CType(resources.GetObject("lblDescription.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDescription.ImageIndex = CType(resources.GetObject("lblDescription.ImageIndex"), Integer)
        Me.lblDescription.ImeMode = CType(resources.GetObject("lblDescription.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDescription.Location = CType(resources.GetObject("lblDescription.Location"), System.Drawing.Point)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.RightToLeft = CType(resources.GetObject("lblDescription.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDescription.Size = CType(resources.GetObject("lblDescription.Size"), System.Drawing.Size)
        Me.lblDescription.TabIndex = CType(resources.GetObject("lblDescription.TabIndex"), Integer)
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        Me.lblDescription.TextAlign = CType(resources.GetObject("lblDescription.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDescription.Visible = CType(resources.GetObject("lblDescription.Visible"), Boolean)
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
        Me.PanelForm.Controls.Add(Me.PanelBottom)
        Me.PanelForm.Controls.Add(Me.PanelTop)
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
        Me.PanelMain.Controls.Add(Me.Liste)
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
        'PanelBottom
        '
        Me.PanelBottom.AccessibleDescription = resources.GetString("PanelBottom.AccessibleDescription")
        Me.PanelBottom.AccessibleName = resources.GetString("PanelBottom.AccessibleName")
        Me.PanelBottom.Anchor = CType(resources.GetObject("PanelBottom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelBottom.AutoScroll = CType(resources.GetObject("PanelBottom.AutoScroll"), Boolean)
        Me.PanelBottom.AutoScrollMargin = CType(resources.GetObject("PanelBottom.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelBottom.AutoScrollMinSize = CType(resources.GetObject("PanelBottom.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelBottom.BackgroundImage = CType(resources.GetObject("PanelBottom.BackgroundImage"), System.Drawing.Image)
        Me.PanelBottom.Controls.Add(Me.cmdOK)
        Me.PanelBottom.Controls.Add(Me.cmdAbbrechen)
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
        'PanelTop
        '
        Me.PanelTop.AccessibleDescription = resources.GetString("PanelTop.AccessibleDescription")
        Me.PanelTop.AccessibleName = resources.GetString("PanelTop.AccessibleName")
        Me.PanelTop.Anchor = CType(resources.GetObject("PanelTop.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelTop.AutoScroll = CType(resources.GetObject("PanelTop.AutoScroll"), Boolean)
        Me.PanelTop.AutoScrollMargin = CType(resources.GetObject("PanelTop.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelTop.AutoScrollMinSize = CType(resources.GetObject("PanelTop.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelTop.BackgroundImage = CType(resources.GetObject("PanelTop.BackgroundImage"), System.Drawing.Image)
        Me.PanelTop.Controls.Add(Me.PanelBanner)
        Me.PanelTop.Controls.Add(Me.lblDescription)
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
        'ChosePickListForm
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
        Me.Controls.Add(Me.PanelForm)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "ChosePickListForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.PanelForm.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelBanner.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
