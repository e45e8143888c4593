<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigItemLoadSelection
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigItemLoadSelection))
		Me.lvXmlItems = New System.Windows.Forms.ListView()
		Me.ColumnName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.ColumnDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.ColumnCreated = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
		Me.ImageListLarge = New System.Windows.Forms.ImageList(Me.components)
		Me.ImageListSmall = New System.Windows.Forms.ImageList(Me.components)
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.cmdLoad = New System.Windows.Forms.Button()
		Me.ImageListMedium = New System.Windows.Forms.ImageList(Me.components)
		Me.gbItemLoad = New System.Windows.Forms.GroupBox()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdCheckAll = New System.Windows.Forms.Button()
		Me.cmdCheckNone = New System.Windows.Forms.Button()
		Me.gbItemLoad.SuspendLayout()
		Me.SuspendLayout()
		'
		'lvXmlItems
		'
		resources.ApplyResources(Me.lvXmlItems, "lvXmlItems")
		Me.lvXmlItems.CheckBoxes = True
		Me.lvXmlItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName, Me.ColumnDescription, Me.ColumnCreated})
		Me.lvXmlItems.FullRowSelect = True
		Me.lvXmlItems.GridLines = True
		Me.lvXmlItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.lvXmlItems.LargeImageList = Me.ImageListLarge
		Me.lvXmlItems.MultiSelect = False
		Me.lvXmlItems.Name = "lvXmlItems"
		Me.lvXmlItems.SmallImageList = Me.ImageListSmall
		Me.lvXmlItems.UseCompatibleStateImageBehavior = False
		Me.lvXmlItems.View = System.Windows.Forms.View.Details
		'
		'ColumnName
		'
		resources.ApplyResources(Me.ColumnName, "ColumnName")
		'
		'ColumnDescription
		'
		resources.ApplyResources(Me.ColumnDescription, "ColumnDescription")
		'
		'ColumnCreated
		'
		resources.ApplyResources(Me.ColumnCreated, "ColumnCreated")
		'
		'ImageListLarge
		'
		Me.ImageListLarge.ImageStream = CType(resources.GetObject("ImageListLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageListLarge.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageListLarge.Images.SetKeyName(0, "1300_Logo48_SybeVel.png")
		Me.ImageListLarge.Images.SetKeyName(1, "1301_Logo48_SchnellSuche.png")
		Me.ImageListLarge.Images.SetKeyName(2, "1306_Logo48_ACTReplace.png")
		Me.ImageListLarge.Images.SetKeyName(3, "1302_Logo48_AutoNum.png")
		Me.ImageListLarge.Images.SetKeyName(4, "1308_Logo48_AutoData.png")
		Me.ImageListLarge.Images.SetKeyName(5, "1307_Logo48_UmkreisSuche.png")
		Me.ImageListLarge.Images.SetKeyName(6, "1304_Logo48_BrowserTab.png")
		Me.ImageListLarge.Images.SetKeyName(7, "1303_Logo48_ACTPlus.png")
		Me.ImageListLarge.Images.SetKeyName(8, "1305_Logo48_ACTRemote.png")
		'
		'ImageListSmall
		'
		Me.ImageListSmall.ImageStream = CType(resources.GetObject("ImageListSmall.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageListSmall.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageListSmall.Images.SetKeyName(0, "1000_Logo16_SybeVel.png")
		Me.ImageListSmall.Images.SetKeyName(1, "1001_Logo16_SchnellSuche.png")
		Me.ImageListSmall.Images.SetKeyName(2, "1006_Logo16_ACTReplace.png")
		Me.ImageListSmall.Images.SetKeyName(3, "1002_Logo16_AutoNum.png")
		Me.ImageListSmall.Images.SetKeyName(4, "1008_Logo16_AutoData.png")
		Me.ImageListSmall.Images.SetKeyName(5, "1007_Logo16_UmkreisSuche.png")
		Me.ImageListSmall.Images.SetKeyName(6, "1004_Logo16_BrowserTab.png")
		Me.ImageListSmall.Images.SetKeyName(7, "1003_Logo16_ACTPlus.png")
		Me.ImageListSmall.Images.SetKeyName(8, "1005_Logo16_ACTRemote.png")
		'
		'cmdCancel
		'
		resources.ApplyResources(Me.cmdCancel, "cmdCancel")
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cmdLoad
		'
		resources.ApplyResources(Me.cmdLoad, "cmdLoad")
		Me.cmdLoad.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdLoad.Name = "cmdLoad"
		Me.ToolTip1.SetToolTip(Me.cmdLoad, resources.GetString("cmdLoad.ToolTip"))
		Me.cmdLoad.UseVisualStyleBackColor = True
		'
		'ImageListMedium
		'
		Me.ImageListMedium.ImageStream = CType(resources.GetObject("ImageListMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageListMedium.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageListMedium.Images.SetKeyName(0, "1100_Logo24_SybeVel.png")
		Me.ImageListMedium.Images.SetKeyName(1, "1101_Logo24_SchnellSuche.png")
		Me.ImageListMedium.Images.SetKeyName(2, "1106_Logo24_ACTReplace.png")
		Me.ImageListMedium.Images.SetKeyName(3, "1102_Logo24_AutoNum.png")
		Me.ImageListMedium.Images.SetKeyName(4, "1108_Logo24_AutoData.png")
		Me.ImageListMedium.Images.SetKeyName(5, "1107_Logo24_UmkreisSuche.png")
		Me.ImageListMedium.Images.SetKeyName(6, "1104_Logo24_BrowserTab.png")
		Me.ImageListMedium.Images.SetKeyName(7, "1103_Logo24_ACTPlus.png")
		Me.ImageListMedium.Images.SetKeyName(8, "1105_Logo24_ACTRemote.png")
		'
		'gbItemLoad
		'
		resources.ApplyResources(Me.gbItemLoad, "gbItemLoad")
		Me.gbItemLoad.Controls.Add(Me.lvXmlItems)
		Me.gbItemLoad.Name = "gbItemLoad"
		Me.gbItemLoad.TabStop = False
		'
		'cmdCheckAll
		'
		resources.ApplyResources(Me.cmdCheckAll, "cmdCheckAll")
		Me.cmdCheckAll.Name = "cmdCheckAll"
		Me.cmdCheckAll.UseVisualStyleBackColor = True
		'
		'cmdCheckNone
		'
		resources.ApplyResources(Me.cmdCheckNone, "cmdCheckNone")
		Me.cmdCheckNone.Name = "cmdCheckNone"
		Me.cmdCheckNone.UseVisualStyleBackColor = True
		'
		'ConfigItemLoadSelection
		'
		Me.AcceptButton = Me.cmdLoad
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cmdCancel
		Me.Controls.Add(Me.cmdCheckNone)
		Me.Controls.Add(Me.cmdCheckAll)
		Me.Controls.Add(Me.gbItemLoad)
		Me.Controls.Add(Me.cmdLoad)
		Me.Controls.Add(Me.cmdCancel)
		Me.MaximizeBox = False
		Me.Name = "ConfigItemLoadSelection"
		Me.gbItemLoad.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lvXmlItems As System.Windows.Forms.ListView
	Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents ImageListLarge As System.Windows.Forms.ImageList
    Friend WithEvents ImageListSmall As System.Windows.Forms.ImageList
    Friend WithEvents ImageListMedium As System.Windows.Forms.ImageList
    Friend WithEvents ColumnCreated As System.Windows.Forms.ColumnHeader
    Friend WithEvents gbItemLoad As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdCheckAll As System.Windows.Forms.Button
    Friend WithEvents cmdCheckNone As System.Windows.Forms.Button
End Class
