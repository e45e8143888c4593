Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTipTap))
        Me.panelMain = New System.Windows.Forms.Panel()
        Me.panelOtherCalls = New System.Windows.Forms.Panel()
        Me.grpOtherCalls = New System.Windows.Forms.GroupBox()
        Me.lvCallSearch = New System.Windows.Forms.ListView()
        Me.ContextMenuStripListViews = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmShowEntity = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmEditNote = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmCopySelectedItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCopyAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCopyNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCopyRegion = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCopyCountry = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmCallNumberFromSelectedItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSearchNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmCreateACTHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmRemoveCallItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRemoveOldCallItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRemoveCallItemOlderThan1Day = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRemoveCallItemOlderThan7Days = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRemoveCallItemOlderThan4Weeks = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRemoveAllCallItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripOtherCalls = New System.Windows.Forms.ToolStrip()
        Me.tsbSCSearchText = New System.Windows.Forms.ToolStripButton()
        Me.txbSCSearchText = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSCShowNumbersFromEntity = New System.Windows.Forms.ToolStripButton()
        Me.tsbSCShowEntity = New System.Windows.Forms.ToolStripButton()
        Me.tsbSCCreateHistory = New System.Windows.Forms.ToolStripButton()
        Me.tsbSCCallSelectedItem = New System.Windows.Forms.ToolStripButton()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.panelCallHistory = New System.Windows.Forms.Panel()
        Me.grpCallHistory = New System.Windows.Forms.GroupBox()
        Me.lvCallHistory = New System.Windows.Forms.ListView()
        Me.clmNumber = New System.Windows.Forms.ColumnHeader()
        Me.clmDate = New System.Windows.Forms.ColumnHeader()
        Me.clmCalledNumber = New System.Windows.Forms.ColumnHeader()
        Me.clmDirection = New System.Windows.Forms.ColumnHeader()
        Me.clmGUID = New System.Windows.Forms.ColumnHeader()
        Me.ilCallState = New System.Windows.Forms.ImageList(Me.components)
        Me.txbDescription = New System.Windows.Forms.TextBox()
        Me.ToolStripCallHistory = New System.Windows.Forms.ToolStrip()
        Me.tsbActivateTapiMonitor = New System.Windows.Forms.ToolStripButton()
        Me.tsbEditPreferences = New System.Windows.Forms.ToolStripButton()
        Me.tsbDoReset = New System.Windows.Forms.ToolStripButton()
        Me.tsbDialClipboard = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCHShowEntity = New System.Windows.Forms.ToolStripButton()
        Me.tsbCHCreateHistory = New System.Windows.Forms.ToolStripButton()
        Me.tsbCHCallSelectedItem = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSpeedDial1 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial2 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial3 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial4 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial5 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial6 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial7 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial8 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial9 = New System.Windows.Forms.ToolStripButton()
        Me.tsbSpeedDial0 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbShowInfo = New System.Windows.Forms.ToolStripButton()
        Me.tsbAnswerOrDropCall = New System.Windows.Forms.ToolStripButton()
        Me.tsbHoldOrUnholdCall = New System.Windows.Forms.ToolStripButton()
        Me.InfoNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStripNotifyIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmShowCallHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmEditPreferences = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRefreshSearchCache = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmShowInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ilRecordType = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerCallPuffer = New System.Windows.Forms.Timer(Me.components)
        Me.PopUp = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerPopupClick = New System.Windows.Forms.Timer(Me.components)
        Me.ilButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tspStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspCallingNumbers = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspCallBuffer = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspSearchCacheSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspCallHistorieSize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ContextMenuStripCopyMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.panelMain.SuspendLayout()
        Me.panelOtherCalls.SuspendLayout()
        Me.grpOtherCalls.SuspendLayout()
        Me.ContextMenuStripListViews.SuspendLayout()
        Me.ToolStripOtherCalls.SuspendLayout()
        Me.panelCallHistory.SuspendLayout()
        Me.grpCallHistory.SuspendLayout()
        Me.ToolStripCallHistory.SuspendLayout()
        Me.ContextMenuStripNotifyIcon.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelMain
        '
        Me.panelMain.Controls.Add(Me.panelOtherCalls)
        Me.panelMain.Controls.Add(Me.Splitter)
        Me.panelMain.Controls.Add(Me.panelCallHistory)
        resources.ApplyResources(Me.panelMain, "panelMain")
        Me.panelMain.Name = "panelMain"
        '
        'panelOtherCalls
        '
        Me.panelOtherCalls.Controls.Add(Me.grpOtherCalls)
        Me.panelOtherCalls.Controls.Add(Me.ToolStripOtherCalls)
        resources.ApplyResources(Me.panelOtherCalls, "panelOtherCalls")
        Me.panelOtherCalls.Name = "panelOtherCalls"
        '
        'grpOtherCalls
        '
        Me.grpOtherCalls.Controls.Add(Me.lvCallSearch)
        resources.ApplyResources(Me.grpOtherCalls, "grpOtherCalls")
        Me.grpOtherCalls.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOtherCalls.Name = "grpOtherCalls"
        Me.grpOtherCalls.TabStop = False
        '
        'lvCallSearch
        '
        Me.lvCallSearch.ContextMenuStrip = Me.ContextMenuStripListViews
        resources.ApplyResources(Me.lvCallSearch, "lvCallSearch")
        Me.lvCallSearch.Name = "lvCallSearch"
        Me.lvCallSearch.UseCompatibleStateImageBehavior = False
        '
        'ContextMenuStripListViews
        '
        Me.ContextMenuStripListViews.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmShowEntity, Me.tsmEditNote, Me.ToolStripSeparator5, Me.tsmCopySelectedItem, Me.ToolStripSeparator6, Me.tsmCallNumberFromSelectedItem, Me.tsmSearchNumber, Me.tsmCreateACTHistory, Me.ToolStripSeparator8, Me.tsmRemoveCallItem, Me.tsmRemoveOldCallItems})
        Me.ContextMenuStripListViews.Name = "ContextMenuStripListViews"
        resources.ApplyResources(Me.ContextMenuStripListViews, "ContextMenuStripListViews")
        '
        'tsmShowEntity
        '
        Me.tsmShowEntity.Name = "tsmShowEntity"
        resources.ApplyResources(Me.tsmShowEntity, "tsmShowEntity")
        '
        'tsmEditNote
        '
        Me.tsmEditNote.Name = "tsmEditNote"
        resources.ApplyResources(Me.tsmEditNote, "tsmEditNote")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'tsmCopySelectedItem
        '
        Me.tsmCopySelectedItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCopyAll, Me.tsmCopyNumber, Me.tsmCopyRegion, Me.tsmCopyCountry, Me.ToolStripSeparator9})
        Me.tsmCopySelectedItem.Name = "tsmCopySelectedItem"
        resources.ApplyResources(Me.tsmCopySelectedItem, "tsmCopySelectedItem")
        '
        'tsmCopyAll
        '
        Me.tsmCopyAll.Name = "tsmCopyAll"
        resources.ApplyResources(Me.tsmCopyAll, "tsmCopyAll")
        '
        'tsmCopyNumber
        '
        Me.tsmCopyNumber.Name = "tsmCopyNumber"
        resources.ApplyResources(Me.tsmCopyNumber, "tsmCopyNumber")
        '
        'tsmCopyRegion
        '
        Me.tsmCopyRegion.Name = "tsmCopyRegion"
        resources.ApplyResources(Me.tsmCopyRegion, "tsmCopyRegion")
        '
        'tsmCopyCountry
        '
        Me.tsmCopyCountry.Name = "tsmCopyCountry"
        resources.ApplyResources(Me.tsmCopyCountry, "tsmCopyCountry")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'tsmCallNumberFromSelectedItem
        '
        Me.tsmCallNumberFromSelectedItem.Name = "tsmCallNumberFromSelectedItem"
        resources.ApplyResources(Me.tsmCallNumberFromSelectedItem, "tsmCallNumberFromSelectedItem")
        '
        'tsmSearchNumber
        '
        Me.tsmSearchNumber.Name = "tsmSearchNumber"
        resources.ApplyResources(Me.tsmSearchNumber, "tsmSearchNumber")
        '
        'tsmCreateACTHistory
        '
        Me.tsmCreateACTHistory.Name = "tsmCreateACTHistory"
        resources.ApplyResources(Me.tsmCreateACTHistory, "tsmCreateACTHistory")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'tsmRemoveCallItem
        '
        Me.tsmRemoveCallItem.Name = "tsmRemoveCallItem"
        resources.ApplyResources(Me.tsmRemoveCallItem, "tsmRemoveCallItem")
        '
        'tsmRemoveOldCallItems
        '
        Me.tsmRemoveOldCallItems.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmRemoveCallItemOlderThan1Day, Me.tsmRemoveCallItemOlderThan7Days, Me.tsmRemoveCallItemOlderThan4Weeks, Me.tsmRemoveAllCallItems})
        Me.tsmRemoveOldCallItems.Name = "tsmRemoveOldCallItems"
        resources.ApplyResources(Me.tsmRemoveOldCallItems, "tsmRemoveOldCallItems")
        '
        'tsmRemoveCallItemOlderThan1Day
        '
        Me.tsmRemoveCallItemOlderThan1Day.Name = "tsmRemoveCallItemOlderThan1Day"
        resources.ApplyResources(Me.tsmRemoveCallItemOlderThan1Day, "tsmRemoveCallItemOlderThan1Day")
        '
        'tsmRemoveCallItemOlderThan7Days
        '
        Me.tsmRemoveCallItemOlderThan7Days.Name = "tsmRemoveCallItemOlderThan7Days"
        resources.ApplyResources(Me.tsmRemoveCallItemOlderThan7Days, "tsmRemoveCallItemOlderThan7Days")
        '
        'tsmRemoveCallItemOlderThan4Weeks
        '
        Me.tsmRemoveCallItemOlderThan4Weeks.Name = "tsmRemoveCallItemOlderThan4Weeks"
        resources.ApplyResources(Me.tsmRemoveCallItemOlderThan4Weeks, "tsmRemoveCallItemOlderThan4Weeks")
        '
        'tsmRemoveAllCallItems
        '
        Me.tsmRemoveAllCallItems.Name = "tsmRemoveAllCallItems"
        resources.ApplyResources(Me.tsmRemoveAllCallItems, "tsmRemoveAllCallItems")
        '
        'ToolStripOtherCalls
        '
        Me.ToolStripOtherCalls.ContextMenuStrip = Me.ContextMenuStripListViews
        Me.ToolStripOtherCalls.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripOtherCalls.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSCSearchText, Me.txbSCSearchText, Me.ToolStripSeparator3, Me.tsbSCShowNumbersFromEntity, Me.tsbSCShowEntity, Me.tsbSCCreateHistory, Me.tsbSCCallSelectedItem})
        resources.ApplyResources(Me.ToolStripOtherCalls, "ToolStripOtherCalls")
        Me.ToolStripOtherCalls.Name = "ToolStripOtherCalls"
        '
        'tsbSCSearchText
        '
        Me.tsbSCSearchText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSCSearchText, "tsbSCSearchText")
        Me.tsbSCSearchText.Name = "tsbSCSearchText"
        '
        'txbSCSearchText
        '
        Me.txbSCSearchText.Name = "txbSCSearchText"
        resources.ApplyResources(Me.txbSCSearchText, "txbSCSearchText")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'tsbSCShowNumbersFromEntity
        '
        Me.tsbSCShowNumbersFromEntity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSCShowNumbersFromEntity, "tsbSCShowNumbersFromEntity")
        Me.tsbSCShowNumbersFromEntity.Name = "tsbSCShowNumbersFromEntity"
        '
        'tsbSCShowEntity
        '
        Me.tsbSCShowEntity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSCShowEntity, "tsbSCShowEntity")
        Me.tsbSCShowEntity.Name = "tsbSCShowEntity"
        '
        'tsbSCCreateHistory
        '
        Me.tsbSCCreateHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSCCreateHistory, "tsbSCCreateHistory")
        Me.tsbSCCreateHistory.Name = "tsbSCCreateHistory"
        '
        'tsbSCCallSelectedItem
        '
        Me.tsbSCCallSelectedItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSCCallSelectedItem, "tsbSCCallSelectedItem")
        Me.tsbSCCallSelectedItem.Name = "tsbSCCallSelectedItem"
        '
        'Splitter
        '
        resources.ApplyResources(Me.Splitter, "Splitter")
        Me.Splitter.Name = "Splitter"
        Me.Splitter.TabStop = False
        '
        'panelCallHistory
        '
        Me.panelCallHistory.Controls.Add(Me.grpCallHistory)
        Me.panelCallHistory.Controls.Add(Me.ToolStripCallHistory)
        resources.ApplyResources(Me.panelCallHistory, "panelCallHistory")
        Me.panelCallHistory.Name = "panelCallHistory"
        '
        'grpCallHistory
        '
        Me.grpCallHistory.Controls.Add(Me.lvCallHistory)
        Me.grpCallHistory.Controls.Add(Me.txbDescription)
        resources.ApplyResources(Me.grpCallHistory, "grpCallHistory")
        Me.grpCallHistory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCallHistory.Name = "grpCallHistory"
        Me.grpCallHistory.TabStop = False
        '
        'lvCallHistory
        '
        Me.lvCallHistory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmNumber, Me.clmDate, Me.clmCalledNumber, Me.clmDirection, Me.clmGUID})
        Me.lvCallHistory.ContextMenuStrip = Me.ContextMenuStripListViews
        resources.ApplyResources(Me.lvCallHistory, "lvCallHistory")
        Me.lvCallHistory.FullRowSelect = True
        Me.lvCallHistory.Name = "lvCallHistory"
        Me.lvCallHistory.StateImageList = Me.ilCallState
        Me.lvCallHistory.UseCompatibleStateImageBehavior = False
        Me.lvCallHistory.View = System.Windows.Forms.View.Details
        '
        'clmNumber
        '
        resources.ApplyResources(Me.clmNumber, "clmNumber")
        '
        'clmDate
        '
        resources.ApplyResources(Me.clmDate, "clmDate")
        '
        'clmCalledNumber
        '
        resources.ApplyResources(Me.clmCalledNumber, "clmCalledNumber")
        '
        'clmDirection
        '
        resources.ApplyResources(Me.clmDirection, "clmDirection")
        '
        'clmGUID
        '
        resources.ApplyResources(Me.clmGUID, "clmGUID")
        '
        'ilCallState
        '
        Me.ilCallState.ImageStream = CType(resources.GetObject("ilCallState.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilCallState.TransparentColor = System.Drawing.Color.White
        Me.ilCallState.Images.SetKeyName(0, "")
        Me.ilCallState.Images.SetKeyName(1, "")
        Me.ilCallState.Images.SetKeyName(2, "")
        Me.ilCallState.Images.SetKeyName(3, "")
        Me.ilCallState.Images.SetKeyName(4, "")
        Me.ilCallState.Images.SetKeyName(5, "")
        Me.ilCallState.Images.SetKeyName(6, "")
        Me.ilCallState.Images.SetKeyName(7, "")
        Me.ilCallState.Images.SetKeyName(8, "")
        Me.ilCallState.Images.SetKeyName(9, "")
        Me.ilCallState.Images.SetKeyName(10, "")
        '
        'txbDescription
        '
        Me.txbDescription.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.txbDescription, "txbDescription")
        Me.txbDescription.Name = "txbDescription"
        Me.PopUp.SetToolTip(Me.txbDescription, resources.GetString("txbDescription.ToolTip"))
        '
        'ToolStripCallHistory
        '
        Me.ToolStripCallHistory.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripCallHistory.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbActivateTapiMonitor, Me.tsbEditPreferences, Me.tsbDoReset, Me.tsbDialClipboard, Me.ToolStripSeparator4, Me.tsbCHShowEntity, Me.tsbCHCreateHistory, Me.tsbCHCallSelectedItem, Me.ToolStripSeparator1, Me.tsbSpeedDial1, Me.tsbSpeedDial2, Me.tsbSpeedDial3, Me.tsbSpeedDial4, Me.tsbSpeedDial5, Me.tsbSpeedDial6, Me.tsbSpeedDial7, Me.tsbSpeedDial8, Me.tsbSpeedDial9, Me.tsbSpeedDial0, Me.ToolStripSeparator2, Me.tsbShowInfo, Me.tsbAnswerOrDropCall, Me.tsbHoldOrUnholdCall})
        resources.ApplyResources(Me.ToolStripCallHistory, "ToolStripCallHistory")
        Me.ToolStripCallHistory.Name = "ToolStripCallHistory"
        '
        'tsbActivateTapiMonitor
        '
        Me.tsbActivateTapiMonitor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbActivateTapiMonitor, "tsbActivateTapiMonitor")
        Me.tsbActivateTapiMonitor.Name = "tsbActivateTapiMonitor"
        '
        'tsbEditPreferences
        '
        Me.tsbEditPreferences.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbEditPreferences, "tsbEditPreferences")
        Me.tsbEditPreferences.Name = "tsbEditPreferences"
        '
        'tsbDoReset
        '
        Me.tsbDoReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbDoReset, "tsbDoReset")
        Me.tsbDoReset.Name = "tsbDoReset"
        '
        'tsbDialClipboard
        '
        Me.tsbDialClipboard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbDialClipboard, "tsbDialClipboard")
        Me.tsbDialClipboard.Name = "tsbDialClipboard"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tsbCHShowEntity
        '
        Me.tsbCHShowEntity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbCHShowEntity, "tsbCHShowEntity")
        Me.tsbCHShowEntity.Name = "tsbCHShowEntity"
        '
        'tsbCHCreateHistory
        '
        Me.tsbCHCreateHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbCHCreateHistory, "tsbCHCreateHistory")
        Me.tsbCHCreateHistory.Name = "tsbCHCreateHistory"
        '
        'tsbCHCallSelectedItem
        '
        Me.tsbCHCallSelectedItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbCHCallSelectedItem, "tsbCHCallSelectedItem")
        Me.tsbCHCallSelectedItem.Name = "tsbCHCallSelectedItem"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tsbSpeedDial1
        '
        Me.tsbSpeedDial1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial1, "tsbSpeedDial1")
        Me.tsbSpeedDial1.Name = "tsbSpeedDial1"
        '
        'tsbSpeedDial2
        '
        Me.tsbSpeedDial2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial2, "tsbSpeedDial2")
        Me.tsbSpeedDial2.Name = "tsbSpeedDial2"
        '
        'tsbSpeedDial3
        '
        Me.tsbSpeedDial3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial3, "tsbSpeedDial3")
        Me.tsbSpeedDial3.Name = "tsbSpeedDial3"
        '
        'tsbSpeedDial4
        '
        Me.tsbSpeedDial4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial4, "tsbSpeedDial4")
        Me.tsbSpeedDial4.Name = "tsbSpeedDial4"
        '
        'tsbSpeedDial5
        '
        Me.tsbSpeedDial5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial5, "tsbSpeedDial5")
        Me.tsbSpeedDial5.Name = "tsbSpeedDial5"
        '
        'tsbSpeedDial6
        '
        Me.tsbSpeedDial6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial6, "tsbSpeedDial6")
        Me.tsbSpeedDial6.Name = "tsbSpeedDial6"
        '
        'tsbSpeedDial7
        '
        Me.tsbSpeedDial7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial7, "tsbSpeedDial7")
        Me.tsbSpeedDial7.Name = "tsbSpeedDial7"
        '
        'tsbSpeedDial8
        '
        Me.tsbSpeedDial8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial8, "tsbSpeedDial8")
        Me.tsbSpeedDial8.Name = "tsbSpeedDial8"
        '
        'tsbSpeedDial9
        '
        Me.tsbSpeedDial9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial9, "tsbSpeedDial9")
        Me.tsbSpeedDial9.Name = "tsbSpeedDial9"
        '
        'tsbSpeedDial0
        '
        Me.tsbSpeedDial0.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbSpeedDial0, "tsbSpeedDial0")
        Me.tsbSpeedDial0.Name = "tsbSpeedDial0"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'tsbShowInfo
        '
        Me.tsbShowInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbShowInfo, "tsbShowInfo")
        Me.tsbShowInfo.Name = "tsbShowInfo"
        '
        'tsbAnswerOrDropCall
        '
        Me.tsbAnswerOrDropCall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbAnswerOrDropCall, "tsbAnswerOrDropCall")
        Me.tsbAnswerOrDropCall.Name = "tsbAnswerOrDropCall"
        '
        'tsbHoldOrUnholdCall
        '
        Me.tsbHoldOrUnholdCall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsbHoldOrUnholdCall, "tsbHoldOrUnholdCall")
        Me.tsbHoldOrUnholdCall.Name = "tsbHoldOrUnholdCall"
        '
        'InfoNotifyIcon
        '
        Me.InfoNotifyIcon.ContextMenuStrip = Me.ContextMenuStripNotifyIcon
        resources.ApplyResources(Me.InfoNotifyIcon, "InfoNotifyIcon")
        '
        'ContextMenuStripNotifyIcon
        '
        Me.ContextMenuStripNotifyIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmShowCallHistory, Me.tsmEditPreferences, Me.tsmRefreshSearchCache, Me.ToolStripSeparator7, Me.tsmShowInfo})
        Me.ContextMenuStripNotifyIcon.Name = "ContextMenuStripNotifyIcon"
        resources.ApplyResources(Me.ContextMenuStripNotifyIcon, "ContextMenuStripNotifyIcon")
        '
        'tsmShowCallHistory
        '
        Me.tsmShowCallHistory.Name = "tsmShowCallHistory"
        resources.ApplyResources(Me.tsmShowCallHistory, "tsmShowCallHistory")
        '
        'tsmEditPreferences
        '
        Me.tsmEditPreferences.Name = "tsmEditPreferences"
        resources.ApplyResources(Me.tsmEditPreferences, "tsmEditPreferences")
        '
        'tsmRefreshSearchCache
        '
        Me.tsmRefreshSearchCache.Name = "tsmRefreshSearchCache"
        resources.ApplyResources(Me.tsmRefreshSearchCache, "tsmRefreshSearchCache")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'tsmShowInfo
        '
        Me.tsmShowInfo.Name = "tsmShowInfo"
        resources.ApplyResources(Me.tsmShowInfo, "tsmShowInfo")
        '
        'ilRecordType
        '
        Me.ilRecordType.ImageStream = CType(resources.GetObject("ilRecordType.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilRecordType.TransparentColor = System.Drawing.Color.White
        Me.ilRecordType.Images.SetKeyName(0, "2000_Unknown.png")
        Me.ilRecordType.Images.SetKeyName(1, "2001_Local.png")
        Me.ilRecordType.Images.SetKeyName(2, "2002_ACTContact.png")
        Me.ilRecordType.Images.SetKeyName(3, "2003_ACTSecondaryContact.png")
        Me.ilRecordType.Images.SetKeyName(4, "2004_ACTCompany.png")
        Me.ilRecordType.Images.SetKeyName(5, "2005_ACTGroup.png")
        '
        'TimerCallPuffer
        '
        Me.TimerCallPuffer.Interval = 250
        '
        'ilButtonImages
        '
        Me.ilButtonImages.ImageStream = CType(resources.GetObject("ilButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilButtonImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ilButtonImages.Images.SetKeyName(0, "1000_tsbActivateTapiMonitorOn.png")
        Me.ilButtonImages.Images.SetKeyName(1, "1001_tsbActivateTapiMonitorOff.png")
        Me.ilButtonImages.Images.SetKeyName(2, "1002_tsbEditPreferences.png")
        Me.ilButtonImages.Images.SetKeyName(3, "1003_tsbDoReset.png")
        Me.ilButtonImages.Images.SetKeyName(4, "1004_tsbShowNumbersOfCurrentContact.png")
        Me.ilButtonImages.Images.SetKeyName(5, "1005_tsbShowInfo.png")
        Me.ilButtonImages.Images.SetKeyName(6, "1006_tsbShow.png")
        Me.ilButtonImages.Images.SetKeyName(7, "1007_tsbDialClipboard.png")
        Me.ilButtonImages.Images.SetKeyName(8, "1008_tsbAnswerCall.png")
        Me.ilButtonImages.Images.SetKeyName(9, "1009_tsbHangOnCall.png")
        Me.ilButtonImages.Images.SetKeyName(10, "1010_tsbHoldOnCallOnActive.png")
        Me.ilButtonImages.Images.SetKeyName(11, "1011_tsbHoldOnCallDeaktiv.png")
        Me.ilButtonImages.Images.SetKeyName(12, "1012_tsbDialNumberAktiv.png")
        Me.ilButtonImages.Images.SetKeyName(13, "1013_tsbDialNumberDeaktiv.png")
        Me.ilButtonImages.Images.SetKeyName(14, "1014_tsbSearchCache.png")
        Me.ilButtonImages.Images.SetKeyName(15, "1015_tsbShowEntity.png")
        Me.ilButtonImages.Images.SetKeyName(16, "1016_tsbCreateHistory.png")
        Me.ilButtonImages.Images.SetKeyName(17, "1100_tsbSpeedDial0.png")
        Me.ilButtonImages.Images.SetKeyName(18, "1101_tsbSpeedDial1.png")
        Me.ilButtonImages.Images.SetKeyName(19, "1102_tsbSpeedDial2.png")
        Me.ilButtonImages.Images.SetKeyName(20, "1103_tsbSpeedDial3.png")
        Me.ilButtonImages.Images.SetKeyName(21, "1104_tsbSpeedDial4.png")
        Me.ilButtonImages.Images.SetKeyName(22, "1105_tsbSpeedDial5.png")
        Me.ilButtonImages.Images.SetKeyName(23, "1106_tsbSpeedDial6.png")
        Me.ilButtonImages.Images.SetKeyName(24, "1107_tsbSpeedDial7.png")
        Me.ilButtonImages.Images.SetKeyName(25, "1108_tsbSpeedDial8.png")
        Me.ilButtonImages.Images.SetKeyName(26, "1109_tsbSpeedDial9.png")
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tspStatus, Me.tspCallingNumbers, Me.tspCallBuffer, Me.tspSearchCacheSize, Me.tspCallHistorieSize})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        '
        'tspStatus
        '
        Me.tspStatus.Name = "tspStatus"
        resources.ApplyResources(Me.tspStatus, "tspStatus")
        Me.tspStatus.Spring = True
        '
        'tspCallingNumbers
        '
        resources.ApplyResources(Me.tspCallingNumbers, "tspCallingNumbers")
        Me.tspCallingNumbers.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tspCallingNumbers.Name = "tspCallingNumbers"
        '
        'tspCallBuffer
        '
        resources.ApplyResources(Me.tspCallBuffer, "tspCallBuffer")
        Me.tspCallBuffer.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tspCallBuffer.Name = "tspCallBuffer"
        '
        'tspSearchCacheSize
        '
        resources.ApplyResources(Me.tspSearchCacheSize, "tspSearchCacheSize")
        Me.tspSearchCacheSize.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tspSearchCacheSize.Name = "tspSearchCacheSize"
        '
        'tspCallHistorieSize
        '
        resources.ApplyResources(Me.tspCallHistorieSize, "tspCallHistorieSize")
        Me.tspCallHistorieSize.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.tspCallHistorieSize.Name = "tspCallHistorieSize"
        '
        'ContextMenuStripCopyMenu
        '
        Me.ContextMenuStripCopyMenu.Name = "ContextMenuStripCopyMenu"
        resources.ApplyResources(Me.ContextMenuStripCopyMenu, "ContextMenuStripCopyMenu")
        '
        'FormTipTap
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panelMain)
        Me.Controls.Add(Me.StatusStrip)
        Me.KeyPreview = True
        Me.Name = "FormTipTap"
        Me.panelMain.ResumeLayout(False)
        Me.panelOtherCalls.ResumeLayout(False)
        Me.panelOtherCalls.PerformLayout()
        Me.grpOtherCalls.ResumeLayout(False)
        Me.ContextMenuStripListViews.ResumeLayout(False)
        Me.ToolStripOtherCalls.ResumeLayout(False)
        Me.ToolStripOtherCalls.PerformLayout()
        Me.panelCallHistory.ResumeLayout(False)
        Me.panelCallHistory.PerformLayout()
        Me.grpCallHistory.ResumeLayout(False)
        Me.grpCallHistory.PerformLayout()
        Me.ToolStripCallHistory.ResumeLayout(False)
        Me.ToolStripCallHistory.PerformLayout()
        Me.ContextMenuStripNotifyIcon.ResumeLayout(False)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
