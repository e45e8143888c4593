#Region " Imports "

Imports System.Design
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Text

Imports Act.Framework
Imports Act.Framework.ComponentModel

Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Shared.ComponentModel
Imports Act.Shared.IO
Imports Act.Shared.Threading

Imports DalraRel.SybeVel3
Imports DalraRel.SybeVel3.Plugin
Imports DalraRel.SybeVel3.Plugin.VehicleBase

#End Region

Partial Public Class SourceSelectionForm
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart6()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SourceSelectionForm))
    Me.optFunctionUse4.TextAlign = CType(resources.GetObject("optFunctionUse4.TextAlign"), System.Drawing.ContentAlignment)
    Me.ToolTip.SetToolTip(Me.optFunctionUse4, resources.GetString("optFunctionUse4.ToolTip"))
    Me.optFunctionUse4.Visible = CType(resources.GetObject("optFunctionUse4.Visible"), Boolean)
    Me.optFunctionUse3.AccessibleDescription = resources.GetString("optFunctionUse3.AccessibleDescription")
    Me.optFunctionUse3.AccessibleName = resources.GetString("optFunctionUse3.AccessibleName")
    Me.optFunctionUse3.Anchor = CType(resources.GetObject("optFunctionUse3.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.optFunctionUse3.Appearance = CType(resources.GetObject("optFunctionUse3.Appearance"), System.Windows.Forms.Appearance)
    Me.optFunctionUse3.BackgroundImage = CType(resources.GetObject("optFunctionUse3.BackgroundImage"), System.Drawing.Image)
    Me.optFunctionUse3.CheckAlign = CType(resources.GetObject("optFunctionUse3.CheckAlign"), System.Drawing.ContentAlignment)
    Me.optFunctionUse3.Dock = CType(resources.GetObject("optFunctionUse3.Dock"), System.Windows.Forms.DockStyle)
    Me.optFunctionUse3.Enabled = CType(resources.GetObject("optFunctionUse3.Enabled"), Boolean)
    Me.optFunctionUse3.FlatStyle = CType(resources.GetObject("optFunctionUse3.FlatStyle"), System.Windows.Forms.FlatStyle)
    Me.optFunctionUse3.Font = CType(resources.GetObject("optFunctionUse3.Font"), System.Drawing.Font)
    Me.optFunctionUse3.Image = CType(resources.GetObject("optFunctionUse3.Image"), System.Drawing.Image)
    Me.optFunctionUse3.ImageAlign = CType(resources.GetObject("optFunctionUse3.ImageAlign"), System.Drawing.ContentAlignment)
    Me.optFunctionUse3.ImageIndex = CType(resources.GetObject("optFunctionUse3.ImageIndex"), Integer)
    Me.optFunctionUse3.ImeMode = CType(resources.GetObject("optFunctionUse3.ImeMode"), System.Windows.Forms.ImeMode)
    Me.optFunctionUse3.Location = CType(resources.GetObject("optFunctionUse3.Location"), System.Drawing.Point)
    Me.optFunctionUse3.Name = "optFunctionUse3"
    Me.optFunctionUse3.RightToLeft = CType(resources.GetObject("optFunctionUse3.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.optFunctionUse3.Size = CType(resources.GetObject("optFunctionUse3.Size"), System.Drawing.Size)
    Me.optFunctionUse3.TabIndex = CType(resources.GetObject("optFunctionUse3.TabIndex"), Integer)
    Me.optFunctionUse3.Text = resources.GetString("optFunctionUse3.Text")
    Me.optFunctionUse3.TextAlign = CType(resources.GetObject("optFunctionUse3.TextAlign"), System.Drawing.ContentAlignment)
    Me.ToolTip.SetToolTip(Me.optFunctionUse3, resources.GetString("optFunctionUse3.ToolTip"))
    Me.optFunctionUse3.Visible = CType(resources.GetObject("optFunctionUse3.Visible"), Boolean)
    Me.optFunctionUse2.AccessibleDescription = resources.GetString("optFunctionUse2.AccessibleDescription")
    Me.optFunctionUse2.AccessibleName = resources.GetString("optFunctionUse2.AccessibleName")
    Me.optFunctionUse2.Anchor = CType(resources.GetObject("optFunctionUse2.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.optFunctionUse2.Appearance = CType(resources.GetObject("optFunctionUse2.Appearance"), System.Windows.Forms.Appearance)
    Me.optFunctionUse2.BackgroundImage = CType(resources.GetObject("optFunctionUse2.BackgroundImage"), System.Drawing.Image)
    Me.optFunctionUse2.CheckAlign = CType(resources.GetObject("optFunctionUse2.CheckAlign"), System.Drawing.ContentAlignment)
    Me.optFunctionUse2.Dock = CType(resources.GetObject("optFunctionUse2.Dock"), System.Windows.Forms.DockStyle)
    Me.optFunctionUse2.Enabled = CType(resources.GetObject("optFunctionUse2.Enabled"), Boolean)
    Me.optFunctionUse2.FlatStyle = CType(resources.GetObject("optFunctionUse2.FlatStyle"), System.Windows.Forms.FlatStyle)
    Me.optFunctionUse2.Font = CType(resources.GetObject("optFunctionUse2.Font"), System.Drawing.Font)
    Me.optFunctionUse2.Image = CType(resources.GetObject("optFunctionUse2.Image"), System.Drawing.Image)
    Me.optFunctionUse2.ImageAlign = CType(resources.GetObject("optFunctionUse2.ImageAlign"), System.Drawing.ContentAlignment)
    Me.optFunctionUse2.ImageIndex = CType(resources.GetObject("optFunctionUse2.ImageIndex"), Integer)
    Me.optFunctionUse2.ImeMode = CType(resources.GetObject("optFunctionUse2.ImeMode"), System.Windows.Forms.ImeMode)
    Me.optFunctionUse2.Location = CType(resources.GetObject("optFunctionUse2.Location"), System.Drawing.Point)
    Me.optFunctionUse2.Name = "optFunctionUse2"
    Me.optFunctionUse2.RightToLeft = CType(resources.GetObject("optFunctionUse2.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.optFunctionUse2.Size = CType(resources.GetObject("optFunctionUse2.Size"), System.Drawing.Size)
    Me.optFunctionUse2.TabIndex = CType(resources.GetObject("optFunctionUse2.TabIndex"), Integer)
    Me.optFunctionUse2.Text = resources.GetString("optFunctionUse2.Text")
    Me.optFunctionUse2.TextAlign = CType(resources.GetObject("optFunctionUse2.TextAlign"), System.Drawing.ContentAlignment)
    Me.ToolTip.SetToolTip(Me.optFunctionUse2, resources.GetString("optFunctionUse2.ToolTip"))
    Me.optFunctionUse2.Visible = CType(resources.GetObject("optFunctionUse2.Visible"), Boolean)
    Me.optFunctionUse1.AccessibleDescription = resources.GetString("optFunctionUse1.AccessibleDescription")
    Me.optFunctionUse1.AccessibleName = resources.GetString("optFunctionUse1.AccessibleName")
    Me.optFunctionUse1.Anchor = CType(resources.GetObject("optFunctionUse1.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.optFunctionUse1.Appearance = CType(resources.GetObject("optFunctionUse1.Appearance"), System.Windows.Forms.Appearance)
    Me.optFunctionUse1.BackgroundImage = CType(resources.GetObject("optFunctionUse1.BackgroundImage"), System.Drawing.Image)
    Me.optFunctionUse1.CheckAlign = CType(resources.GetObject("optFunctionUse1.CheckAlign"), System.Drawing.ContentAlignment)
    Me.optFunctionUse1.Checked = True
    Me.optFunctionUse1.Dock = CType(resources.GetObject("optFunctionUse1.Dock"), System.Windows.Forms.DockStyle)
    Me.optFunctionUse1.Enabled = CType(resources.GetObject("optFunctionUse1.Enabled"), Boolean)
    Me.optFunctionUse1.FlatStyle = CType(resources.GetObject("optFunctionUse1.FlatStyle"), System.Windows.Forms.FlatStyle)
    Me.optFunctionUse1.Font = CType(resources.GetObject("optFunctionUse1.Font"), System.Drawing.Font)
    Me.optFunctionUse1.Image = CType(resources.GetObject("optFunctionUse1.Image"), System.Drawing.Image)
    Me.optFunctionUse1.ImageAlign = CType(resources.GetObject("optFunctionUse1.ImageAlign"), System.Drawing.ContentAlignment)
    Me.optFunctionUse1.ImageIndex = CType(resources.GetObject("optFunctionUse1.ImageIndex"), Integer)
    Me.optFunctionUse1.ImeMode = CType(resources.GetObject("optFunctionUse1.ImeMode"), System.Windows.Forms.ImeMode)
    Me.optFunctionUse1.Location = CType(resources.GetObject("optFunctionUse1.Location"), System.Drawing.Point)
    Me.optFunctionUse1.Name = "optFunctionUse1"
    Me.optFunctionUse1.RightToLeft = CType(resources.GetObject("optFunctionUse1.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.optFunctionUse1.Size = CType(resources.GetObject("optFunctionUse1.Size"), System.Drawing.Size)
    Me.optFunctionUse1.TabIndex = CType(resources.GetObject("optFunctionUse1.TabIndex"), Integer)
    Me.optFunctionUse1.TabStop = True
    Me.optFunctionUse1.Text = resources.GetString("optFunctionUse1.Text")
    Me.optFunctionUse1.TextAlign = CType(resources.GetObject("optFunctionUse1.TextAlign"), System.Drawing.ContentAlignment)
    Me.ToolTip.SetToolTip(Me.optFunctionUse1, resources.GetString("optFunctionUse1.ToolTip"))
    Me.optFunctionUse1.Visible = CType(resources.GetObject("optFunctionUse1.Visible"), Boolean)
    Me.gbBeschreibungUse.AccessibleDescription = resources.GetString("gbBeschreibungUse.AccessibleDescription")
    Me.gbBeschreibungUse.AccessibleName = resources.GetString("gbBeschreibungUse.AccessibleName")
    Me.gbBeschreibungUse.Anchor = CType(resources.GetObject("gbBeschreibungUse.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.gbBeschreibungUse.BackgroundImage = CType(resources.GetObject("gbBeschreibungUse.BackgroundImage"), System.Drawing.Image)
    Me.gbBeschreibungUse.Controls.Add(Me.lblBeschreibungUse)
    Me.gbBeschreibungUse.Dock = CType(resources.GetObject("gbBeschreibungUse.Dock"), System.Windows.Forms.DockStyle)
    Me.gbBeschreibungUse.Enabled = CType(resources.GetObject("gbBeschreibungUse.Enabled"), Boolean)
    Me.gbBeschreibungUse.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.gbBeschreibungUse.Font = CType(resources.GetObject("gbBeschreibungUse.Font"), System.Drawing.Font)
    Me.gbBeschreibungUse.ImeMode = CType(resources.GetObject("gbBeschreibungUse.ImeMode"), System.Windows.Forms.ImeMode)
    Me.gbBeschreibungUse.Location = CType(resources.GetObject("gbBeschreibungUse.Location"), System.Drawing.Point)
    Me.gbBeschreibungUse.Name = "gbBeschreibungUse"
    Me.gbBeschreibungUse.RightToLeft = CType(resources.GetObject("gbBeschreibungUse.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.gbBeschreibungUse.Size = CType(resources.GetObject("gbBeschreibungUse.Size"), System.Drawing.Size)
    Me.gbBeschreibungUse.TabIndex = CType(resources.GetObject("gbBeschreibungUse.TabIndex"), Integer)
    Me.gbBeschreibungUse.TabStop = False
    Me.gbBeschreibungUse.Text = resources.GetString("gbBeschreibungUse.Text")
    Me.ToolTip.SetToolTip(Me.gbBeschreibungUse, resources.GetString("gbBeschreibungUse.ToolTip"))
    Me.gbBeschreibungUse.Visible = CType(resources.GetObject("gbBeschreibungUse.Visible"), Boolean)
    Me.lblBeschreibungUse.AccessibleDescription = resources.GetString("lblBeschreibungUse.AccessibleDescription")
    Me.lblBeschreibungUse.AccessibleName = resources.GetString("lblBeschreibungUse.AccessibleName")
    Me.lblBeschreibungUse.Anchor = CType(resources.GetObject("lblBeschreibungUse.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.lblBeschreibungUse.AutoSize = CType(resources.GetObject("lblBeschreibungUse.AutoSize"), Boolean)
    Me.lblBeschreibungUse.Dock = CType(resources.GetObject("lblBeschreibungUse.Dock"), System.Windows.Forms.DockStyle)
    Me.lblBeschreibungUse.Enabled = CType(resources.GetObject("lblBeschreibungUse.Enabled"), Boolean)
    Me.lblBeschreibungUse.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.lblBeschreibungUse.Font = CType(resources.GetObject("lblBeschreibungUse.Font"), System.Drawing.Font)
    Me.lblBeschreibungUse.Image = CType(resources.GetObject("lblBeschreibungUse.Image"), System.Drawing.Image)
    Me.lblBeschreibungUse.ImageAlign = CType(resources.GetObject("lblBeschreibungUse.ImageAlign"), System.Drawing.ContentAlignment)
    Me.lblBeschreibungUse.ImageIndex = CType(resources.GetObject("lblBeschreibungUse.ImageIndex"), Integer)
    Me.lblBeschreibungUse.ImeMode = CType(resources.GetObject("lblBeschreibungUse.ImeMode"), System.Windows.Forms.ImeMode)
    Me.lblBeschreibungUse.Location = CType(resources.GetObject("lblBeschreibungUse.Location"), System.Drawing.Point)
    Me.lblBeschreibungUse.Name = "lblBeschreibungUse"
    Me.lblBeschreibungUse.RightToLeft = CType(resources.GetObject("lblBeschreibungUse.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.lblBeschreibungUse.Size = CType(resources.GetObject("lblBeschreibungUse.Size"), System.Drawing.Size)
    Me.lblBeschreibungUse.TabIndex = CType(resources.GetObject("lblBeschreibungUse.TabIndex"), Integer)
    Me.lblBeschreibungUse.Text = resources.GetString("lblBeschreibungUse.Text")
    Me.lblBeschreibungUse.TextAlign = CType(resources.GetObject("lblBeschreibungUse.TextAlign"), System.Drawing.ContentAlignment)
    Me.ToolTip.SetToolTip(Me.lblBeschreibungUse, resources.GetString("lblBeschreibungUse.ToolTip"))
    Me.lblBeschreibungUse.Visible = CType(resources.GetObject("lblBeschreibungUse.Visible"), Boolean)
    Me.PanelBottom.AccessibleDescription = resources.GetString("PanelBottom.AccessibleDescription")
    Me.PanelBottom.AccessibleName = resources.GetString("PanelBottom.AccessibleName")
    Me.PanelBottom.Anchor = CType(resources.GetObject("PanelBottom.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.PanelBottom.AutoScroll = CType(resources.GetObject("PanelBottom.AutoScroll"), Boolean)
    Me.PanelBottom.AutoScrollMargin = CType(resources.GetObject("PanelBottom.AutoScrollMargin"), System.Drawing.Size)
    Me.PanelBottom.AutoScrollMinSize = CType(resources.GetObject("PanelBottom.AutoScrollMinSize"), System.Drawing.Size)
    Me.PanelBottom.BackgroundImage = CType(resources.GetObject("PanelBottom.BackgroundImage"), System.Drawing.Image)
    Me.PanelBottom.Controls.Add(Me.cmdOK)
    Me.PanelBottom.Controls.Add(Me.cmdCancel)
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
    Me.ToolTip.SetToolTip(Me.PanelBottom, resources.GetString("PanelBottom.ToolTip"))
    Me.PanelBottom.Visible = CType(resources.GetObject("PanelBottom.Visible"), Boolean)
    Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
    Me.AccessibleName = resources.GetString("$this.AccessibleName")
    Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
    Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
    Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
    Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
    Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
    Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
    Me.Controls.Add(Me.PanelForm)
    Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
    Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
    Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
    Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
    Me.MinimizeBox = False
    Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
    Me.Name = "SourceSelectionForm"
    Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.ShowInTaskbar = False
    Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
    Me.Text = resources.GetString("$this.Text")
    Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
    Me.PanelForm.ResumeLayout(False)
    Me.PanelMain.ResumeLayout(False)
    Me.gbCode.ResumeLayout(False)
    Me.PanelEdit.ResumeLayout(False)
    Me.gbEdit.ResumeLayout(False)
    Me.tcEdit.ResumeLayout(False)
    Me.tpACTFelder.ResumeLayout(False)
    Me.gbOptionenFelder.ResumeLayout(False)
    Me.gbVariantenFelder.ResumeLayout(False)
    Me.gbBeschreibungFelder.ResumeLayout(False)
    Me.tpSetFieldValue.ResumeLayout(False)
    Me.gbBeschreibungSet.ResumeLayout(False)
    Me.gbParameterSet.ResumeLayout(False)
    Me.gbFunkModeSet.ResumeLayout(False)
    Me.tpGetFieldValue.ResumeLayout(False)
    Me.gbBeschreibungGet.ResumeLayout(False)
    Me.gbParameterGet.ResumeLayout(False)
    Me.gbFunkModeGet.ResumeLayout(False)
    Me.tpSelectString.ResumeLayout(False)
    Me.gbBeschreibungSelect.ResumeLayout(False)
    Me.gbParameterSelect.ResumeLayout(False)
    Me.gbFunkModeSelect.ResumeLayout(False)
    Me.tpUsePicklist.ResumeLayout(False)
    Me.gbParameterUse.ResumeLayout(False)
    Me.gbFunkModeUse.ResumeLayout(False)
    Me.gbBeschreibungUse.ResumeLayout(False)
    Me.PanelBottom.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
