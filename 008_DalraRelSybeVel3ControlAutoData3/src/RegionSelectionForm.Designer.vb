<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegionSelectionForm
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents optContact As System.Windows.Forms.RadioButton
    Friend WithEvents optGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optCompany As System.Windows.Forms.RadioButton
    Friend WithEvents lblTitel As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RegionSelectionForm))
        Me.optContact = New System.Windows.Forms.RadioButton
        Me.optGroup = New System.Windows.Forms.RadioButton
        Me.optCompany = New System.Windows.Forms.RadioButton
        Me.lblTitel = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'optContact
        '
        Me.optContact.AccessibleDescription = resources.GetString("optContact.AccessibleDescription")
        Me.optContact.AccessibleName = resources.GetString("optContact.AccessibleName")
        Me.optContact.Anchor = CType(resources.GetObject("optContact.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optContact.Appearance = CType(resources.GetObject("optContact.Appearance"), System.Windows.Forms.Appearance)
        Me.optContact.BackgroundImage = CType(resources.GetObject("optContact.BackgroundImage"), System.Drawing.Image)
        Me.optContact.CheckAlign = CType(resources.GetObject("optContact.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optContact.Dock = CType(resources.GetObject("optContact.Dock"), System.Windows.Forms.DockStyle)
        Me.optContact.Enabled = CType(resources.GetObject("optContact.Enabled"), Boolean)
        Me.optContact.FlatStyle = CType(resources.GetObject("optContact.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optContact.Font = CType(resources.GetObject("optContact.Font"), System.Drawing.Font)
        Me.optContact.Image = CType(resources.GetObject("optContact.Image"), System.Drawing.Image)
        Me.optContact.ImageAlign = CType(resources.GetObject("optContact.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optContact.ImageIndex = CType(resources.GetObject("optContact.ImageIndex"), Integer)
        Me.optContact.ImeMode = CType(resources.GetObject("optContact.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optContact.Location = CType(resources.GetObject("optContact.Location"), System.Drawing.Point)
        Me.optContact.Name = "optContact"
        Me.optContact.RightToLeft = CType(resources.GetObject("optContact.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optContact.Size = CType(resources.GetObject("optContact.Size"), System.Drawing.Size)
        Me.optContact.TabIndex = CType(resources.GetObject("optContact.TabIndex"), Integer)
        Me.optContact.Text = resources.GetString("optContact.Text")
        Me.optContact.TextAlign = CType(resources.GetObject("optContact.TextAlign"), System.Drawing.ContentAlignment)
        Me.optContact.Visible = CType(resources.GetObject("optContact.Visible"), Boolean)
        '
        'optGroup
        '
        Me.optGroup.AccessibleDescription = resources.GetString("optGroup.AccessibleDescription")
        Me.optGroup.AccessibleName = resources.GetString("optGroup.AccessibleName")
        Me.optGroup.Anchor = CType(resources.GetObject("optGroup.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optGroup.Appearance = CType(resources.GetObject("optGroup.Appearance"), System.Windows.Forms.Appearance)
        Me.optGroup.BackgroundImage = CType(resources.GetObject("optGroup.BackgroundImage"), System.Drawing.Image)
        Me.optGroup.CheckAlign = CType(resources.GetObject("optGroup.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optGroup.Dock = CType(resources.GetObject("optGroup.Dock"), System.Windows.Forms.DockStyle)
        Me.optGroup.Enabled = CType(resources.GetObject("optGroup.Enabled"), Boolean)
        Me.optGroup.FlatStyle = CType(resources.GetObject("optGroup.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optGroup.Font = CType(resources.GetObject("optGroup.Font"), System.Drawing.Font)
        Me.optGroup.Image = CType(resources.GetObject("optGroup.Image"), System.Drawing.Image)
        Me.optGroup.ImageAlign = CType(resources.GetObject("optGroup.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optGroup.ImageIndex = CType(resources.GetObject("optGroup.ImageIndex"), Integer)
        Me.optGroup.ImeMode = CType(resources.GetObject("optGroup.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optGroup.Location = CType(resources.GetObject("optGroup.Location"), System.Drawing.Point)
        Me.optGroup.Name = "optGroup"
        Me.optGroup.RightToLeft = CType(resources.GetObject("optGroup.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optGroup.Size = CType(resources.GetObject("optGroup.Size"), System.Drawing.Size)
        Me.optGroup.TabIndex = CType(resources.GetObject("optGroup.TabIndex"), Integer)
        Me.optGroup.Text = resources.GetString("optGroup.Text")
        Me.optGroup.TextAlign = CType(resources.GetObject("optGroup.TextAlign"), System.Drawing.ContentAlignment)
        Me.optGroup.Visible = CType(resources.GetObject("optGroup.Visible"), Boolean)
        '
        'optCompany
        '
        Me.optCompany.AccessibleDescription = resources.GetString("optCompany.AccessibleDescription")
        Me.optCompany.AccessibleName = resources.GetString("optCompany.AccessibleName")
        Me.optCompany.Anchor = CType(resources.GetObject("optCompany.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.optCompany.Appearance = CType(resources.GetObject("optCompany.Appearance"), System.Windows.Forms.Appearance)
        Me.optCompany.BackgroundImage = CType(resources.GetObject("optCompany.BackgroundImage"), System.Drawing.Image)
        Me.optCompany.CheckAlign = CType(resources.GetObject("optCompany.CheckAlign"), System.Drawing.ContentAlignment)
        Me.optCompany.Dock = CType(resources.GetObject("optCompany.Dock"), System.Windows.Forms.DockStyle)
        Me.optCompany.Enabled = CType(resources.GetObject("optCompany.Enabled"), Boolean)
        Me.optCompany.FlatStyle = CType(resources.GetObject("optCompany.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.optCompany.Font = CType(resources.GetObject("optCompany.Font"), System.Drawing.Font)
        Me.optCompany.Image = CType(resources.GetObject("optCompany.Image"), System.Drawing.Image)
        Me.optCompany.ImageAlign = CType(resources.GetObject("optCompany.ImageAlign"), System.Drawing.ContentAlignment)
        Me.optCompany.ImageIndex = CType(resources.GetObject("optCompany.ImageIndex"), Integer)
        Me.optCompany.ImeMode = CType(resources.GetObject("optCompany.ImeMode"), System.Windows.Forms.ImeMode)
        Me.optCompany.Location = CType(resources.GetObject("optCompany.Location"), System.Drawing.Point)
        Me.optCompany.Name = "optCompany"
        Me.optCompany.RightToLeft = CType(resources.GetObject("optCompany.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.optCompany.Size = CType(resources.GetObject("optCompany.Size"), System.Drawing.Size)
        Me.optCompany.TabIndex = CType(resources.GetObject("optCompany.TabIndex"), Integer)
        Me.optCompany.Text = resources.GetString("optCompany.Text")
        Me.optCompany.TextAlign = CType(resources.GetObject("optCompany.TextAlign"), System.Drawing.ContentAlignment)
        Me.optCompany.Visible = CType(resources.GetObject("optCompany.Visible"), Boolean)
        '
        'lblTitel
        '
        Me.lblTitel.AccessibleDescription = resources.GetString("lblTitel.AccessibleDescription")
        Me.lblTitel.AccessibleName = resources.GetString("lblTitel.AccessibleName")
        Me.lblTitel.Anchor = CType(resources.GetObject("lblTitel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTitel.AutoSize = CType(resources.GetObject("lblTitel.AutoSize"), Boolean)
        Me.lblTitel.Dock = CType(resources.GetObject("lblTitel.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTitel.Enabled = CType(resources.GetObject("lblTitel.Enabled"), Boolean)
        Me.lblTitel.Font = CType(resources.GetObject("lblTitel.Font"), System.Drawing.Font)
        Me.lblTitel.Image = CType(resources.GetObject("lblTitel.Image"), System.Drawing.Image)
        Me.lblTitel.ImageAlign = CType(resources.GetObject("lblTitel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblTitel.ImageIndex = CType(resources.GetObject("lblTitel.ImageIndex"), Integer)
        Me.lblTitel.ImeMode = CType(resources.GetObject("lblTitel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTitel.Location = CType(resources.GetObject("lblTitel.Location"), System.Drawing.Point)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.RightToLeft = CType(resources.GetObject("lblTitel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTitel.Size = CType(resources.GetObject("lblTitel.Size"), System.Drawing.Size)
        Me.lblTitel.TabIndex = CType(resources.GetObject("lblTitel.TabIndex"), Integer)
        Me.lblTitel.Text = resources.GetString("lblTitel.Text")
        Me.lblTitel.TextAlign = CType(resources.GetObject("lblTitel.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblTitel.Visible = CType(resources.GetObject("lblTitel.Visible"), Boolean)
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
        'RegionSelectionForm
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
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblTitel)
        Me.Controls.Add(Me.optCompany)
        Me.Controls.Add(Me.optGroup)
        Me.Controls.Add(Me.optContact)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "RegionSelectionForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub

End Class
