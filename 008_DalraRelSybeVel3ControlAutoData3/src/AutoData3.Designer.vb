Partial Class AutoData3
  Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdAutoData As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AutoData3))
        Me.cmdAutoData = New System.Windows.Forms.Button
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cmdAutoData
        '
        Me.cmdAutoData.AccessibleDescription = resources.GetString("cmdAutoData.AccessibleDescription")
        Me.cmdAutoData.AccessibleName = resources.GetString("cmdAutoData.AccessibleName")
        Me.cmdAutoData.Anchor = CType(resources.GetObject("cmdAutoData.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdAutoData.BackgroundImage = CType(resources.GetObject("cmdAutoData.BackgroundImage"), System.Drawing.Image)
        Me.cmdAutoData.Dock = CType(resources.GetObject("cmdAutoData.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdAutoData.Enabled = CType(resources.GetObject("cmdAutoData.Enabled"), Boolean)
        Me.cmdAutoData.FlatStyle = CType(resources.GetObject("cmdAutoData.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdAutoData.Font = CType(resources.GetObject("cmdAutoData.Font"), System.Drawing.Font)
        Me.cmdAutoData.Image = CType(resources.GetObject("cmdAutoData.Image"), System.Drawing.Image)
        Me.cmdAutoData.ImageAlign = CType(resources.GetObject("cmdAutoData.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdAutoData.ImageIndex = CType(resources.GetObject("cmdAutoData.ImageIndex"), Integer)
        Me.cmdAutoData.ImeMode = CType(resources.GetObject("cmdAutoData.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdAutoData.Location = CType(resources.GetObject("cmdAutoData.Location"), System.Drawing.Point)
        Me.cmdAutoData.Name = "cmdAutoData"
        Me.cmdAutoData.RightToLeft = CType(resources.GetObject("cmdAutoData.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdAutoData.Size = CType(resources.GetObject("cmdAutoData.Size"), System.Drawing.Size)
        Me.cmdAutoData.TabIndex = CType(resources.GetObject("cmdAutoData.TabIndex"), Integer)
        Me.cmdAutoData.Text = resources.GetString("cmdAutoData.Text")
        Me.cmdAutoData.TextAlign = CType(resources.GetObject("cmdAutoData.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip.SetToolTip(Me.cmdAutoData, resources.GetString("cmdAutoData.ToolTip"))
        Me.cmdAutoData.Visible = CType(resources.GetObject("cmdAutoData.Visible"), Boolean)
        '
        'AutoData3
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.cmdAutoData)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "AutoData3"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)

    End Sub

End Class
