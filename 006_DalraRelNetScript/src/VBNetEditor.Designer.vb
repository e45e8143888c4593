<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VBNetEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VBNetEditor))
        Me.ToolStrip = New System.Windows.Forms.ToolStrip
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.slCommon = New System.Windows.Forms.ToolStripStatusLabel
        Me.slCurrentLine = New System.Windows.Forms.ToolStripStatusLabel
        Me.slCurrentColumn = New System.Windows.Forms.ToolStripStatusLabel
        Me.slStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.SyntaxEditor = New QWhale.Editor.SyntaxEdit(Me.components)
        Me.VbParser = New QWhale.Syntax.Parsers.VbParser
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitterMain = New System.Windows.Forms.Splitter
        Me.ImageListErrorList = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl = New System.Windows.Forms.TabControl
        Me.TabPageErrorList = New System.Windows.Forms.TabPage
        Me.ListViewErrorList = New System.Windows.Forms.ListView
        Me.TabPageOutput = New System.Windows.Forms.TabPage
        Me.TextBoxOutput = New System.Windows.Forms.TextBox
        Me.TabPageReferences = New System.Windows.Forms.TabPage
        Me.ListViewReferenceList = New System.Windows.Forms.ListView
        Me.PrintDialog = New System.Windows.Forms.PrintDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.ContextMenuStripDictionary = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuCopyValue = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuCopyDescription = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.TabPageErrorList.SuspendLayout()
        Me.TabPageOutput.SuspendLayout()
        Me.TabPageReferences.SuspendLayout()
        Me.ContextMenuStripDictionary.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip
        '
        resources.ApplyResources(Me.ToolStrip, "ToolStrip")
        Me.ToolStrip.Name = "ToolStrip"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slCommon, Me.slCurrentLine, Me.slCurrentColumn, Me.slStatus})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'slCommon
        '
        Me.slCommon.Name = "slCommon"
        resources.ApplyResources(Me.slCommon, "slCommon")
        '
        'slCurrentLine
        '
        resources.ApplyResources(Me.slCurrentLine, "slCurrentLine")
        Me.slCurrentLine.Name = "slCurrentLine"
        '
        'slCurrentColumn
        '
        resources.ApplyResources(Me.slCurrentColumn, "slCurrentColumn")
        Me.slCurrentColumn.Name = "slCurrentColumn"
        '
        'slStatus
        '
        Me.slStatus.Name = "slStatus"
        resources.ApplyResources(Me.slStatus, "slStatus")
        '
        'SyntaxEditor
        '
        Me.SyntaxEditor.BackColor = System.Drawing.SystemColors.Window
        Me.SyntaxEditor.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.SyntaxEditor, "SyntaxEditor")
        Me.SyntaxEditor.Lexer = Me.VbParser
        Me.SyntaxEditor.Name = "SyntaxEditor"
        '
        'VbParser
        '
        Me.VbParser.DefaultState = 0
        Me.VbParser.Options = CType(4063, QWhale.Syntax.SyntaxOptions)
        Me.VbParser.XmlScheme = resources.GetString("VbParser.XmlScheme")
        '
        'ToolTip
        '
        '
        'SplitterMain
        '
        Me.SplitterMain.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.SplitterMain.Cursor = System.Windows.Forms.Cursors.HSplit
        resources.ApplyResources(Me.SplitterMain, "SplitterMain")
        Me.SplitterMain.Name = "SplitterMain"
        Me.SplitterMain.TabStop = False
        '
        'ImageListErrorList
        '
        Me.ImageListErrorList.ImageStream = CType(resources.GetObject("ImageListErrorList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListErrorList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListErrorList.Images.SetKeyName(0, "imgCompilerWarning.png")
        Me.ImageListErrorList.Images.SetKeyName(1, "imgCompilerInformation.png")
        Me.ImageListErrorList.Images.SetKeyName(2, "imgCompilerError.png")
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPageErrorList)
        Me.TabControl.Controls.Add(Me.TabPageOutput)
        Me.TabControl.Controls.Add(Me.TabPageReferences)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabPageErrorList
        '
        Me.TabPageErrorList.Controls.Add(Me.ListViewErrorList)
        resources.ApplyResources(Me.TabPageErrorList, "TabPageErrorList")
        Me.TabPageErrorList.Name = "TabPageErrorList"
        Me.TabPageErrorList.UseVisualStyleBackColor = True
        '
        'ListViewErrorList
        '
        resources.ApplyResources(Me.ListViewErrorList, "ListViewErrorList")
        Me.ListViewErrorList.Name = "ListViewErrorList"
        Me.ListViewErrorList.SmallImageList = Me.ImageListErrorList
        Me.ListViewErrorList.UseCompatibleStateImageBehavior = False
        '
        'TabPageOutput
        '
        Me.TabPageOutput.Controls.Add(Me.TextBoxOutput)
        resources.ApplyResources(Me.TabPageOutput, "TabPageOutput")
        Me.TabPageOutput.Name = "TabPageOutput"
        Me.TabPageOutput.UseVisualStyleBackColor = True
        '
        'TextBoxOutput
        '
        resources.ApplyResources(Me.TextBoxOutput, "TextBoxOutput")
        Me.TextBoxOutput.Name = "TextBoxOutput"
        '
        'TabPageReferences
        '
        Me.TabPageReferences.Controls.Add(Me.ListViewReferenceList)
        resources.ApplyResources(Me.TabPageReferences, "TabPageReferences")
        Me.TabPageReferences.Name = "TabPageReferences"
        Me.TabPageReferences.UseVisualStyleBackColor = True
        '
        'ListViewReferenceList
        '
        Me.ListViewReferenceList.AllowDrop = True
        resources.ApplyResources(Me.ListViewReferenceList, "ListViewReferenceList")
        Me.ListViewReferenceList.Name = "ListViewReferenceList"
        Me.ListViewReferenceList.UseCompatibleStateImageBehavior = False
        '
        'PrintDialog
        '
        Me.PrintDialog.UseEXDialog = True
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.FileName = "Unbenannt"
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "Unbenannt"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'ContextMenuStripDictionary
        '
        Me.ContextMenuStripDictionary.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCopyValue, Me.MenuCopyDescription})
        Me.ContextMenuStripDictionary.Name = "ContextMenuStripDictionary"
        resources.ApplyResources(Me.ContextMenuStripDictionary, "ContextMenuStripDictionary")
        '
        'MenuCopyValue
        '
        Me.MenuCopyValue.Name = "MenuCopyValue"
        resources.ApplyResources(Me.MenuCopyValue, "MenuCopyValue")
        '
        'MenuCopyDescription
        '
        Me.MenuCopyDescription.Name = "MenuCopyDescription"
        resources.ApplyResources(Me.MenuCopyDescription, "MenuCopyDescription")
        '
        'VBNetEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SyntaxEditor)
        Me.Controls.Add(Me.SplitterMain)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ToolStrip)
        Me.MinimumSize = New System.Drawing.Size(280, 160)
        Me.Name = "VBNetEditor"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.TabPageErrorList.ResumeLayout(False)
        Me.TabPageOutput.ResumeLayout(False)
        Me.TabPageOutput.PerformLayout()
        Me.TabPageReferences.ResumeLayout(False)
        Me.ContextMenuStripDictionary.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents SyntaxEditor As QWhale.Editor.SyntaxEdit
    Friend WithEvents VbParser As QWhale.Syntax.Parsers.VbParser
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SplitterMain As System.Windows.Forms.Splitter
    Friend WithEvents ImageListErrorList As System.Windows.Forms.ImageList
    Friend WithEvents slCommon As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slCurrentLine As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slCurrentColumn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPageErrorList As System.Windows.Forms.TabPage
    Friend WithEvents TabPageReferences As System.Windows.Forms.TabPage
    Friend WithEvents ListViewErrorList As System.Windows.Forms.ListView
    Friend WithEvents ListViewReferenceList As System.Windows.Forms.ListView
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents slStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TabPageOutput As System.Windows.Forms.TabPage
    Friend WithEvents TextBoxOutput As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStripDictionary As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuCopyValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyDescription As System.Windows.Forms.ToolStripMenuItem

End Class
