<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PickListSelectionForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents PanelForm As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents cmdDeselect As System.Windows.Forms.Button
    Friend WithEvents SplitterLeftRight As System.Windows.Forms.Splitter
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents ListNotSelected As System.Windows.Forms.ListBox
    Friend WithEvents ListSelected As System.Windows.Forms.ListBox
    Friend WithEvents cmdSelect As System.Windows.Forms.Button


    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PickListSelectionForm))
        Me.ListNotSelected = New System.Windows.Forms.ListBox
        Me.ListSelected = New System.Windows.Forms.ListBox
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.cmdDeselect = New System.Windows.Forms.Button
        Me.PanelForm = New System.Windows.Forms.Panel
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.SplitterLeftRight = New System.Windows.Forms.Splitter
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.PanelLeft = New System.Windows.Forms.Panel
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.PanelForm.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.PanelRight.SuspendLayout()
        Me.PanelLeft.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListNotSelected
        '
        Me.ListNotSelected.AccessibleDescription = resources.GetString("ListNotSelected.AccessibleDescription")
        Me.ListNotSelected.AccessibleName = resources.GetString("ListNotSelected.AccessibleName")
        Me.ListNotSelected.Anchor = CType(resources.GetObject("ListNotSelected.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ListNotSelected.BackgroundImage = CType(resources.GetObject("ListNotSelected.BackgroundImage"), System.Drawing.Image)
        Me.ListNotSelected.ColumnWidth = CType(resources.GetObject("ListNotSelected.ColumnWidth"), Integer)
        Me.ListNotSelected.Dock = CType(resources.GetObject("ListNotSelected.Dock"), System.Windows.Forms.DockStyle)
        Me.ListNotSelected.Enabled = CType(resources.GetObject("ListNotSelected.Enabled"), Boolean)
        Me.ListNotSelected.Font = CType(resources.GetObject("ListNotSelected.Font"), System.Drawing.Font)
        Me.ListNotSelected.HorizontalExtent = CType(resources.GetObject("ListNotSelected.HorizontalExtent"), Integer)
        Me.ListNotSelected.HorizontalScrollbar = CType(resources.GetObject("ListNotSelected.HorizontalScrollbar"), Boolean)
        Me.ListNotSelected.ImeMode = CType(resources.GetObject("ListNotSelected.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ListNotSelected.IntegralHeight = CType(resources.GetObject("ListNotSelected.IntegralHeight"), Boolean)
        Me.ListNotSelected.ItemHeight = CType(resources.GetObject("ListNotSelected.ItemHeight"), Integer)
        Me.ListNotSelected.Location = CType(resources.GetObject("ListNotSelected.Location"), System.Drawing.Point)
        Me.ListNotSelected.Name = "ListNotSelected"
        Me.ListNotSelected.RightToLeft = CType(resources.GetObject("ListNotSelected.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ListNotSelected.ScrollAlwaysVisible = CType(resources.GetObject("ListNotSelected.ScrollAlwaysVisible"), Boolean)
        Me.ListNotSelected.Size = CType(resources.GetObject("ListNotSelected.Size"), System.Drawing.Size)
        Me.ListNotSelected.Sorted = True
        Me.ListNotSelected.TabIndex = CType(resources.GetObject("ListNotSelected.TabIndex"), Integer)
        Me.ListNotSelected.Visible = CType(resources.GetObject("ListNotSelected.Visible"), Boolean)
        '
        'ListSelected
        '
        Me.ListSelected.AccessibleDescription = resources.GetString("ListSelected.AccessibleDescription")
        Me.ListSelected.AccessibleName = resources.GetString("ListSelected.AccessibleName")
        Me.ListSelected.Anchor = CType(resources.GetObject("ListSelected.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ListSelected.BackgroundImage = CType(resources.GetObject("ListSelected.BackgroundImage"), System.Drawing.Image)
        Me.ListSelected.ColumnWidth = CType(resources.GetObject("ListSelected.ColumnWidth"), Integer)
        Me.ListSelected.Dock = CType(resources.GetObject("ListSelected.Dock"), System.Windows.Forms.DockStyle)
        Me.ListSelected.Enabled = CType(resources.GetObject("ListSelected.Enabled"), Boolean)
        Me.ListSelected.Font = CType(resources.GetObject("ListSelected.Font"), System.Drawing.Font)
        Me.ListSelected.HorizontalExtent = CType(resources.GetObject("ListSelected.HorizontalExtent"), Integer)
        Me.ListSelected.HorizontalScrollbar = CType(resources.GetObject("ListSelected.HorizontalScrollbar"), Boolean)
        Me.ListSelected.ImeMode = CType(resources.GetObject("ListSelected.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ListSelected.IntegralHeight = CType(resources.GetObject("ListSelected.IntegralHeight"), Boolean)
        Me.ListSelected.ItemHeight = CType(resources.GetObject("ListSelected.ItemHeight"), Integer)
        Me.ListSelected.Location = CType(resources.GetObject("ListSelected.Location"), System.Drawing.Point)
        Me.ListSelected.Name = "ListSelected"
        Me.ListSelected.RightToLeft = CType(resources.GetObject("ListSelected.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ListSelected.ScrollAlwaysVisible = CType(resources.GetObject("ListSelected.ScrollAlwaysVisible"), Boolean)
        Me.ListSelected.Size = CType(resources.GetObject("ListSelected.Size"), System.Drawing.Size)
        Me.ListSelected.TabIndex = CType(resources.GetObject("ListSelected.TabIndex"), Integer)
        Me.ListSelected.Visible = CType(resources.GetObject("ListSelected.Visible"), Boolean)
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
        'cmdSelect
        '
        Me.cmdSelect.AccessibleDescription = resources.GetString("cmdSelect.AccessibleDescription")
        Me.cmdSelect.AccessibleName = resources.GetString("cmdSelect.AccessibleName")
        Me.cmdSelect.Anchor = CType(resources.GetObject("cmdSelect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.BackgroundImage = CType(resources.GetObject("cmdSelect.BackgroundImage"), System.Drawing.Image)
        Me.cmdSelect.Dock = CType(resources.GetObject("cmdSelect.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdSelect.Enabled = CType(resources.GetObject("cmdSelect.Enabled"), Boolean)
        Me.cmdSelect.FlatStyle = CType(resources.GetObject("cmdSelect.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdSelect.Font = CType(resources.GetObject("cmdSelect.Font"), System.Drawing.Font)
        Me.cmdSelect.Image = CType(resources.GetObject("cmdSelect.Image"), System.Drawing.Image)
        Me.cmdSelect.ImageAlign = CType(resources.GetObject("cmdSelect.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdSelect.ImageIndex = CType(resources.GetObject("cmdSelect.ImageIndex"), Integer)
        Me.cmdSelect.ImeMode = CType(resources.GetObject("cmdSelect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdSelect.Location = CType(resources.GetObject("cmdSelect.Location"), System.Drawing.Point)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.RightToLeft = CType(resources.GetObject("cmdSelect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdSelect.Size = CType(resources.GetObject("cmdSelect.Size"), System.Drawing.Size)
        Me.cmdSelect.TabIndex = CType(resources.GetObject("cmdSelect.TabIndex"), Integer)
        Me.cmdSelect.Text = resources.GetString("cmdSelect.Text")
        Me.cmdSelect.TextAlign = CType(resources.GetObject("cmdSelect.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdSelect.Visible = CType(resources.GetObject("cmdSelect.Visible"), Boolean)
        '
        'cmdDeselect
        '
        Me.cmdDeselect.AccessibleDescription = resources.GetString("cmdDeselect.AccessibleDescription")
        Me.cmdDeselect.AccessibleName = resources.GetString("cmdDeselect.AccessibleName")
        Me.cmdDeselect.Anchor = CType(resources.GetObject("cmdDeselect.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdDeselect.BackgroundImage = CType(resources.GetObject("cmdDeselect.BackgroundImage"), System.Drawing.Image)
        Me.cmdDeselect.Dock = CType(resources.GetObject("cmdDeselect.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdDeselect.Enabled = CType(resources.GetObject("cmdDeselect.Enabled"), Boolean)
        Me.cmdDeselect.FlatStyle = CType(resources.GetObject("cmdDeselect.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.cmdDeselect.Font = CType(resources.GetObject("cmdDeselect.Font"), System.Drawing.Font)
        Me.cmdDeselect.Image = CType(resources.GetObject("cmdDeselect.Image"), System.Drawing.Image)
        Me.cmdDeselect.ImageAlign = CType(resources.GetObject("cmdDeselect.ImageAlign"), System.Drawing.ContentAlignment)
        Me.cmdDeselect.ImageIndex = CType(resources.GetObject("cmdDeselect.ImageIndex"), Integer)
        Me.cmdDeselect.ImeMode = CType(resources.GetObject("cmdDeselect.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdDeselect.Location = CType(resources.GetObject("cmdDeselect.Location"), System.Drawing.Point)
        Me.cmdDeselect.Name = "cmdDeselect"
        Me.cmdDeselect.RightToLeft = CType(resources.GetObject("cmdDeselect.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdDeselect.Size = CType(resources.GetObject("cmdDeselect.Size"), System.Drawing.Size)
        Me.cmdDeselect.TabIndex = CType(resources.GetObject("cmdDeselect.TabIndex"), Integer)
        Me.cmdDeselect.Text = resources.GetString("cmdDeselect.Text")
        Me.cmdDeselect.TextAlign = CType(resources.GetObject("cmdDeselect.TextAlign"), System.Drawing.ContentAlignment)
        Me.cmdDeselect.Visible = CType(resources.GetObject("cmdDeselect.Visible"), Boolean)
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
        Me.PanelMain.Controls.Add(Me.SplitterLeftRight)
        Me.PanelMain.Controls.Add(Me.PanelRight)
        Me.PanelMain.Controls.Add(Me.PanelLeft)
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
        'SplitterLeftRight
        '
        Me.SplitterLeftRight.AccessibleDescription = resources.GetString("SplitterLeftRight.AccessibleDescription")
        Me.SplitterLeftRight.AccessibleName = resources.GetString("SplitterLeftRight.AccessibleName")
        Me.SplitterLeftRight.Anchor = CType(resources.GetObject("SplitterLeftRight.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.SplitterLeftRight.BackgroundImage = CType(resources.GetObject("SplitterLeftRight.BackgroundImage"), System.Drawing.Image)
        Me.SplitterLeftRight.Dock = CType(resources.GetObject("SplitterLeftRight.Dock"), System.Windows.Forms.DockStyle)
        Me.SplitterLeftRight.Enabled = CType(resources.GetObject("SplitterLeftRight.Enabled"), Boolean)
        Me.SplitterLeftRight.Font = CType(resources.GetObject("SplitterLeftRight.Font"), System.Drawing.Font)
        Me.SplitterLeftRight.ImeMode = CType(resources.GetObject("SplitterLeftRight.ImeMode"), System.Windows.Forms.ImeMode)
        Me.SplitterLeftRight.Location = CType(resources.GetObject("SplitterLeftRight.Location"), System.Drawing.Point)
        Me.SplitterLeftRight.MinExtra = CType(resources.GetObject("SplitterLeftRight.MinExtra"), Integer)
        Me.SplitterLeftRight.MinSize = CType(resources.GetObject("SplitterLeftRight.MinSize"), Integer)
        Me.SplitterLeftRight.Name = "SplitterLeftRight"
        Me.SplitterLeftRight.RightToLeft = CType(resources.GetObject("SplitterLeftRight.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SplitterLeftRight.Size = CType(resources.GetObject("SplitterLeftRight.Size"), System.Drawing.Size)
        Me.SplitterLeftRight.TabIndex = CType(resources.GetObject("SplitterLeftRight.TabIndex"), Integer)
        Me.SplitterLeftRight.TabStop = False
        Me.SplitterLeftRight.Visible = CType(resources.GetObject("SplitterLeftRight.Visible"), Boolean)
        '
        'PanelRight
        '
        Me.PanelRight.AccessibleDescription = resources.GetString("PanelRight.AccessibleDescription")
        Me.PanelRight.AccessibleName = resources.GetString("PanelRight.AccessibleName")
        Me.PanelRight.Anchor = CType(resources.GetObject("PanelRight.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelRight.AutoScroll = CType(resources.GetObject("PanelRight.AutoScroll"), Boolean)
        Me.PanelRight.AutoScrollMargin = CType(resources.GetObject("PanelRight.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelRight.AutoScrollMinSize = CType(resources.GetObject("PanelRight.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelRight.BackgroundImage = CType(resources.GetObject("PanelRight.BackgroundImage"), System.Drawing.Image)
        Me.PanelRight.Controls.Add(Me.ListSelected)
        Me.PanelRight.Dock = CType(resources.GetObject("PanelRight.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelRight.Enabled = CType(resources.GetObject("PanelRight.Enabled"), Boolean)
        Me.PanelRight.Font = CType(resources.GetObject("PanelRight.Font"), System.Drawing.Font)
        Me.PanelRight.ImeMode = CType(resources.GetObject("PanelRight.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelRight.Location = CType(resources.GetObject("PanelRight.Location"), System.Drawing.Point)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.RightToLeft = CType(resources.GetObject("PanelRight.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelRight.Size = CType(resources.GetObject("PanelRight.Size"), System.Drawing.Size)
        Me.PanelRight.TabIndex = CType(resources.GetObject("PanelRight.TabIndex"), Integer)
        Me.PanelRight.Text = resources.GetString("PanelRight.Text")
        Me.PanelRight.Visible = CType(resources.GetObject("PanelRight.Visible"), Boolean)
        '
        'PanelLeft
        '
        Me.PanelLeft.AccessibleDescription = resources.GetString("PanelLeft.AccessibleDescription")
        Me.PanelLeft.AccessibleName = resources.GetString("PanelLeft.AccessibleName")
        Me.PanelLeft.Anchor = CType(resources.GetObject("PanelLeft.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PanelLeft.AutoScroll = CType(resources.GetObject("PanelLeft.AutoScroll"), Boolean)
        Me.PanelLeft.AutoScrollMargin = CType(resources.GetObject("PanelLeft.AutoScrollMargin"), System.Drawing.Size)
        Me.PanelLeft.AutoScrollMinSize = CType(resources.GetObject("PanelLeft.AutoScrollMinSize"), System.Drawing.Size)
        Me.PanelLeft.BackgroundImage = CType(resources.GetObject("PanelLeft.BackgroundImage"), System.Drawing.Image)
        Me.PanelLeft.Controls.Add(Me.ListNotSelected)
        Me.PanelLeft.Controls.Add(Me.cmdSelect)
        Me.PanelLeft.Controls.Add(Me.cmdDeselect)
        Me.PanelLeft.Dock = CType(resources.GetObject("PanelLeft.Dock"), System.Windows.Forms.DockStyle)
        Me.PanelLeft.Enabled = CType(resources.GetObject("PanelLeft.Enabled"), Boolean)
        Me.PanelLeft.Font = CType(resources.GetObject("PanelLeft.Font"), System.Drawing.Font)
        Me.PanelLeft.ImeMode = CType(resources.GetObject("PanelLeft.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PanelLeft.Location = CType(resources.GetObject("PanelLeft.Location"), System.Drawing.Point)
        Me.PanelLeft.Name = "PanelLeft"
        Me.PanelLeft.RightToLeft = CType(resources.GetObject("PanelLeft.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PanelLeft.Size = CType(resources.GetObject("PanelLeft.Size"), System.Drawing.Size)
        Me.PanelLeft.TabIndex = CType(resources.GetObject("PanelLeft.TabIndex"), Integer)
        Me.PanelLeft.Text = resources.GetString("PanelLeft.Text")
        Me.PanelLeft.Visible = CType(resources.GetObject("PanelLeft.Visible"), Boolean)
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
        'PickListSelectionForm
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
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "PickListSelectionForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.PanelForm.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.PanelRight.ResumeLayout(False)
        Me.PanelLeft.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
