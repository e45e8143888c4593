<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RibbonAddIns
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RibbonAddIns))
        Me.TabSybeVel = Me.Factory.CreateRibbonTab
        Me.GroupCommands = Me.Factory.CreateRibbonGroup
        Me.ButtonActSave = Me.Factory.CreateRibbonButton
        Me.ButtonActSaveAs = Me.Factory.CreateRibbonButton
        Me.ButtonActPrint = Me.Factory.CreateRibbonButton
        Me.ButtonActCreateHistory = Me.Factory.CreateRibbonButton
        Me.ButtonShowFieldList = Me.Factory.CreateRibbonButton
        Me.ButtonInfo = Me.Factory.CreateRibbonButton
        Me.TabSybeVel.SuspendLayout()
        Me.GroupCommands.SuspendLayout()
        '
        'TabSybeVel
        '
        Me.TabSybeVel.Groups.Add(Me.GroupCommands)
        resources.ApplyResources(Me.TabSybeVel, "TabSybeVel")
        Me.TabSybeVel.Name = "TabSybeVel"
        '
        'GroupCommands
        '
        Me.GroupCommands.Items.Add(Me.ButtonActSave)
        Me.GroupCommands.Items.Add(Me.ButtonActSaveAs)
        Me.GroupCommands.Items.Add(Me.ButtonActPrint)
        Me.GroupCommands.Items.Add(Me.ButtonActCreateHistory)
        Me.GroupCommands.Items.Add(Me.ButtonShowFieldList)
        Me.GroupCommands.Items.Add(Me.ButtonInfo)
        resources.ApplyResources(Me.GroupCommands, "GroupCommands")
        Me.GroupCommands.Name = "GroupCommands"
        '
        'ButtonActSave
        '
        Me.ButtonActSave.Image = Global.SybeVel.Word.AddIn.My.Resources.Resources.disk_blue
        resources.ApplyResources(Me.ButtonActSave, "ButtonActSave")
        Me.ButtonActSave.Name = "ButtonActSave"
        Me.ButtonActSave.ShowImage = True
        '
        'ButtonActSaveAs
        '
        Me.ButtonActSaveAs.Image = Global.SybeVel.Word.AddIn.My.Resources.Resources.save_as
        resources.ApplyResources(Me.ButtonActSaveAs, "ButtonActSaveAs")
        Me.ButtonActSaveAs.Name = "ButtonActSaveAs"
        Me.ButtonActSaveAs.ShowImage = True
        '
        'ButtonActPrint
        '
        Me.ButtonActPrint.Image = Global.SybeVel.Word.AddIn.My.Resources.Resources.printer
        resources.ApplyResources(Me.ButtonActPrint, "ButtonActPrint")
        Me.ButtonActPrint.Name = "ButtonActPrint"
        Me.ButtonActPrint.ShowImage = True
        '
        'ButtonActCreateHistory
        '
        Me.ButtonActCreateHistory.Image = Global.SybeVel.Word.AddIn.My.Resources.Resources.history_add
        resources.ApplyResources(Me.ButtonActCreateHistory, "ButtonActCreateHistory")
        Me.ButtonActCreateHistory.Name = "ButtonActCreateHistory"
        Me.ButtonActCreateHistory.ShowImage = True
        '
        'ButtonShowFieldList
        '
        Me.ButtonShowFieldList.Image = Global.SybeVel.Word.AddIn.My.Resources.Resources.text_align_justified
        resources.ApplyResources(Me.ButtonShowFieldList, "ButtonShowFieldList")
        Me.ButtonShowFieldList.Name = "ButtonShowFieldList"
        Me.ButtonShowFieldList.ShowImage = True
        '
        'ButtonInfo
        '
        Me.ButtonInfo.Image = Global.SybeVel.Word.AddIn.My.Resources.Resources.about
        resources.ApplyResources(Me.ButtonInfo, "ButtonInfo")
        Me.ButtonInfo.Name = "ButtonInfo"
        Me.ButtonInfo.ShowImage = True
        '
        'RibbonAddIns
        '
        Me.Name = "RibbonAddIns"
        Me.RibbonType = "Microsoft.Word.Document"
        Me.Tabs.Add(Me.TabSybeVel)
        Me.TabSybeVel.ResumeLayout(False)
        Me.TabSybeVel.PerformLayout()
        Me.GroupCommands.ResumeLayout(False)
        Me.GroupCommands.PerformLayout()

    End Sub

    Friend WithEvents TabSybeVel As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GroupCommands As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonActSaveAs As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonActPrint As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonInfo As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonActCreateHistory As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonActSave As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonShowFieldList As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
