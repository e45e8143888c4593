Imports TipTap.Configuration
Namespace Configuration
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfiguration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormConfiguration))
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.tabTAPI = New System.Windows.Forms.TabPage()
        Me.grpIncomingCall = New System.Windows.Forms.GroupBox()
        Me.txbOutgoingCallAddPrefix = New System.Windows.Forms.TextBox()
        Me.txbIncomingCallAddPrefix = New System.Windows.Forms.TextBox()
        Me.ckOutgoingCallAddPrefix = New System.Windows.Forms.CheckBox()
        Me.ckIncomingCallAddPrefix = New System.Windows.Forms.CheckBox()
        Me.lbAddPrefix = New System.Windows.Forms.Label()
        Me.txbOutgoingCallRemovePrefix = New System.Windows.Forms.TextBox()
        Me.lbRemovePrefix = New System.Windows.Forms.Label()
        Me.ckOutgoingCallRemovePrefix = New System.Windows.Forms.CheckBox()
        Me.txbIncomingCallRemovePrefix = New System.Windows.Forms.TextBox()
        Me.ckIncomingCallRemovePrefix = New System.Windows.Forms.CheckBox()
        Me.grpTAPIDevice = New System.Windows.Forms.GroupBox()
        Me.ckUseSwyxLastNumberFilter = New System.Windows.Forms.CheckBox()
        Me.lbDialPrefix = New System.Windows.Forms.Label()
        Me.txbDialPrefix = New System.Windows.Forms.TextBox()
        Me.ckUseOwnDialSettings = New System.Windows.Forms.CheckBox()
        Me.cmdShowTAPIInfos = New System.Windows.Forms.Button()
        Me.cmdDeleteLogFile = New System.Windows.Forms.Button()
        Me.cmdOpenLogFile = New System.Windows.Forms.Button()
        Me.ckUseIdleStateAsDisconnectEvent = New System.Windows.Forms.CheckBox()
        Me.cmdTAPIProperties = New System.Windows.Forms.Button()
        Me.ckTAPILogging = New System.Windows.Forms.CheckBox()
        Me.cbxTAPIDevice = New System.Windows.Forms.ComboBox()
        Me.tabForm = New System.Windows.Forms.TabPage()
        Me.grpCallHistoryColumns = New System.Windows.Forms.GroupBox()
        Me.cmdMoveCallHistoryColumnDown = New System.Windows.Forms.Button()
        Me.cmdMoveCallHistoryColumnUp = New System.Windows.Forms.Button()
        Me.lstCallHistoryColumns = New System.Windows.Forms.CheckedListBox()
        Me.grpFormOptions = New System.Windows.Forms.GroupBox()
        Me.cbxRemoveOldCalls = New System.Windows.Forms.ComboBox()
        Me.ckRemoveOldCalls = New System.Windows.Forms.CheckBox()
        Me.ckPopUpOnIncomingCall = New System.Windows.Forms.CheckBox()
        Me.ckStartMinimized = New System.Windows.Forms.CheckBox()
        Me.ckShowInTaskbar = New System.Windows.Forms.CheckBox()
        Me.tabPopup = New System.Windows.Forms.TabPage()
        Me.grpPopupMouseClick = New System.Windows.Forms.GroupBox()
        Me.ckPopupClickAnswerDropCall = New System.Windows.Forms.CheckBox()
        Me.optPopupClickShowCallHistory = New System.Windows.Forms.RadioButton()
        Me.optPopUpClickShowInACT = New System.Windows.Forms.RadioButton()
        Me.grpPopupOptions = New System.Windows.Forms.GroupBox()
        Me.ckSpeakCallItemOnPopup = New System.Windows.Forms.CheckBox()
        Me.ckPopupShowInACTAutomatic = New System.Windows.Forms.CheckBox()
        Me.ckPopupPopupOnOutgoingCalls = New System.Windows.Forms.CheckBox()
        Me.ckPopupPopupOnIncomingCall = New System.Windows.Forms.CheckBox()
        Me.lbPopupDuration = New System.Windows.Forms.Label()
        Me.cbxPopupDuration = New System.Windows.Forms.ComboBox()
        Me.tabSearchCache = New System.Windows.Forms.TabPage()
        Me.ckDialTheCurrentActNumberByPressingEnter = New System.Windows.Forms.CheckBox()
        Me.ckDontShowFaxNumbers = New System.Windows.Forms.CheckBox()
        Me.ckDataSourceAddZeroToNumbers = New System.Windows.Forms.CheckBox()
        Me.grpDataSources = New System.Windows.Forms.GroupBox()
        Me.cmdRemoveDataSource = New System.Windows.Forms.Button()
        Me.cmdAddDataSource = New System.Windows.Forms.Button()
        Me.lvDataSources = New System.Windows.Forms.ListView()
        Me.clmName = New System.Windows.Forms.ColumnHeader()
        Me.clmTag = New System.Windows.Forms.ColumnHeader()
        Me.ilDataSource = New System.Windows.Forms.ImageList(Me.components)
        Me.tabACTRemote = New System.Windows.Forms.TabPage()
        Me.grpACTRemoteConnection = New System.Windows.Forms.GroupBox()
        Me.txbACTRemoteURL = New System.Windows.Forms.TextBox()
        Me.optACTRemoteConnectionCustom = New System.Windows.Forms.RadioButton()
        Me.optACTRemoteConnectionStandard = New System.Windows.Forms.RadioButton()
        Me.tabSpeedDialButtons = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbDescription = New System.Windows.Forms.Label()
        Me.lbPhonenumber = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription0 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber0 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDialel0 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription9 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber9 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial9 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription8 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber8 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial8 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription7 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber7 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial7 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription6 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber6 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial6 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription5 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber5 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial5 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription4 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber4 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial4 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription3 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber3 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial3 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription2 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber2 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial2 = New System.Windows.Forms.Label()
        Me.txbSpeedDialDescription1 = New System.Windows.Forms.TextBox()
        Me.txbSpeedDialNumber1 = New System.Windows.Forms.TextBox()
        Me.lbSpeedDial1 = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TimerClipboard = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl.SuspendLayout()
        Me.tabTAPI.SuspendLayout()
        Me.grpIncomingCall.SuspendLayout()
        Me.grpTAPIDevice.SuspendLayout()
        Me.tabForm.SuspendLayout()
        Me.grpCallHistoryColumns.SuspendLayout()
        Me.grpFormOptions.SuspendLayout()
        Me.tabPopup.SuspendLayout()
        Me.grpPopupMouseClick.SuspendLayout()
        Me.grpPopupOptions.SuspendLayout()
        Me.tabSearchCache.SuspendLayout()
        Me.grpDataSources.SuspendLayout()
        Me.tabACTRemote.SuspendLayout()
        Me.grpACTRemoteConnection.SuspendLayout()
        Me.tabSpeedDialButtons.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.tabTAPI)
        Me.TabControl.Controls.Add(Me.tabForm)
        Me.TabControl.Controls.Add(Me.tabPopup)
        Me.TabControl.Controls.Add(Me.tabSearchCache)
        Me.TabControl.Controls.Add(Me.tabACTRemote)
        Me.TabControl.Controls.Add(Me.tabSpeedDialButtons)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'tabTAPI
        '
        Me.tabTAPI.Controls.Add(Me.grpIncomingCall)
        Me.tabTAPI.Controls.Add(Me.grpTAPIDevice)
        resources.ApplyResources(Me.tabTAPI, "tabTAPI")
        Me.tabTAPI.Name = "tabTAPI"
        '
        'grpIncomingCall
        '
        Me.grpIncomingCall.Controls.Add(Me.txbOutgoingCallAddPrefix)
        Me.grpIncomingCall.Controls.Add(Me.txbIncomingCallAddPrefix)
        Me.grpIncomingCall.Controls.Add(Me.ckOutgoingCallAddPrefix)
        Me.grpIncomingCall.Controls.Add(Me.ckIncomingCallAddPrefix)
        Me.grpIncomingCall.Controls.Add(Me.lbAddPrefix)
        Me.grpIncomingCall.Controls.Add(Me.txbOutgoingCallRemovePrefix)
        Me.grpIncomingCall.Controls.Add(Me.lbRemovePrefix)
        Me.grpIncomingCall.Controls.Add(Me.ckOutgoingCallRemovePrefix)
        Me.grpIncomingCall.Controls.Add(Me.txbIncomingCallRemovePrefix)
        Me.grpIncomingCall.Controls.Add(Me.ckIncomingCallRemovePrefix)
        Me.grpIncomingCall.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpIncomingCall, "grpIncomingCall")
        Me.grpIncomingCall.Name = "grpIncomingCall"
        Me.grpIncomingCall.TabStop = False
        '
        'txbOutgoingCallAddPrefix
        '
        resources.ApplyResources(Me.txbOutgoingCallAddPrefix, "txbOutgoingCallAddPrefix")
        Me.txbOutgoingCallAddPrefix.Name = "txbOutgoingCallAddPrefix"
        '
        'txbIncomingCallAddPrefix
        '
        resources.ApplyResources(Me.txbIncomingCallAddPrefix, "txbIncomingCallAddPrefix")
        Me.txbIncomingCallAddPrefix.Name = "txbIncomingCallAddPrefix"
        '
        'ckOutgoingCallAddPrefix
        '
        resources.ApplyResources(Me.ckOutgoingCallAddPrefix, "ckOutgoingCallAddPrefix")
        Me.ckOutgoingCallAddPrefix.Name = "ckOutgoingCallAddPrefix"
        '
        'ckIncomingCallAddPrefix
        '
        resources.ApplyResources(Me.ckIncomingCallAddPrefix, "ckIncomingCallAddPrefix")
        Me.ckIncomingCallAddPrefix.Name = "ckIncomingCallAddPrefix"
        '
        'lbAddPrefix
        '
        Me.lbAddPrefix.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbAddPrefix, "lbAddPrefix")
        Me.lbAddPrefix.Name = "lbAddPrefix"
        '
        'txbOutgoingCallRemovePrefix
        '
        resources.ApplyResources(Me.txbOutgoingCallRemovePrefix, "txbOutgoingCallRemovePrefix")
        Me.txbOutgoingCallRemovePrefix.Name = "txbOutgoingCallRemovePrefix"
        Me.ToolTip.SetToolTip(Me.txbOutgoingCallRemovePrefix, resources.GetString("txbOutgoingCallRemovePrefix.ToolTip"))
        '
        'lbRemovePrefix
        '
        Me.lbRemovePrefix.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbRemovePrefix, "lbRemovePrefix")
        Me.lbRemovePrefix.Name = "lbRemovePrefix"
        '
        'ckOutgoingCallRemovePrefix
        '
        resources.ApplyResources(Me.ckOutgoingCallRemovePrefix, "ckOutgoingCallRemovePrefix")
        Me.ckOutgoingCallRemovePrefix.Name = "ckOutgoingCallRemovePrefix"
        '
        'txbIncomingCallRemovePrefix
        '
        resources.ApplyResources(Me.txbIncomingCallRemovePrefix, "txbIncomingCallRemovePrefix")
        Me.txbIncomingCallRemovePrefix.Name = "txbIncomingCallRemovePrefix"
        Me.ToolTip.SetToolTip(Me.txbIncomingCallRemovePrefix, resources.GetString("txbIncomingCallRemovePrefix.ToolTip"))
        '
        'ckIncomingCallRemovePrefix
        '
        Me.ckIncomingCallRemovePrefix.CausesValidation = False
        resources.ApplyResources(Me.ckIncomingCallRemovePrefix, "ckIncomingCallRemovePrefix")
        Me.ckIncomingCallRemovePrefix.Name = "ckIncomingCallRemovePrefix"
        '
        'grpTAPIDevice
        '
        Me.grpTAPIDevice.Controls.Add(Me.ckUseSwyxLastNumberFilter)
        Me.grpTAPIDevice.Controls.Add(Me.lbDialPrefix)
        Me.grpTAPIDevice.Controls.Add(Me.txbDialPrefix)
        Me.grpTAPIDevice.Controls.Add(Me.ckUseOwnDialSettings)
        Me.grpTAPIDevice.Controls.Add(Me.cmdShowTAPIInfos)
        Me.grpTAPIDevice.Controls.Add(Me.cmdDeleteLogFile)
        Me.grpTAPIDevice.Controls.Add(Me.cmdOpenLogFile)
        Me.grpTAPIDevice.Controls.Add(Me.ckUseIdleStateAsDisconnectEvent)
        Me.grpTAPIDevice.Controls.Add(Me.cmdTAPIProperties)
        Me.grpTAPIDevice.Controls.Add(Me.ckTAPILogging)
        Me.grpTAPIDevice.Controls.Add(Me.cbxTAPIDevice)
        Me.grpTAPIDevice.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpTAPIDevice, "grpTAPIDevice")
        Me.grpTAPIDevice.Name = "grpTAPIDevice"
        Me.grpTAPIDevice.TabStop = False
        '
        'ckUseSwyxLastNumberFilter
        '
        resources.ApplyResources(Me.ckUseSwyxLastNumberFilter, "ckUseSwyxLastNumberFilter")
        Me.ckUseSwyxLastNumberFilter.Name = "ckUseSwyxLastNumberFilter"
        Me.ToolTip.SetToolTip(Me.ckUseSwyxLastNumberFilter, resources.GetString("ckUseSwyxLastNumberFilter.ToolTip"))
        Me.ckUseSwyxLastNumberFilter.UseVisualStyleBackColor = True
        '
        'lbDialPrefix
        '
        Me.lbDialPrefix.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbDialPrefix, "lbDialPrefix")
        Me.lbDialPrefix.Name = "lbDialPrefix"
        '
        'txbDialPrefix
        '
        resources.ApplyResources(Me.txbDialPrefix, "txbDialPrefix")
        Me.txbDialPrefix.Name = "txbDialPrefix"
        '
        'ckUseOwnDialSettings
        '
        resources.ApplyResources(Me.ckUseOwnDialSettings, "ckUseOwnDialSettings")
        Me.ckUseOwnDialSettings.Name = "ckUseOwnDialSettings"
        '
        'cmdShowTAPIInfos
        '
        resources.ApplyResources(Me.cmdShowTAPIInfos, "cmdShowTAPIInfos")
        Me.cmdShowTAPIInfos.Name = "cmdShowTAPIInfos"
        '
        'cmdDeleteLogFile
        '
        resources.ApplyResources(Me.cmdDeleteLogFile, "cmdDeleteLogFile")
        Me.cmdDeleteLogFile.Name = "cmdDeleteLogFile"
        Me.ToolTip.SetToolTip(Me.cmdDeleteLogFile, resources.GetString("cmdDeleteLogFile.ToolTip"))
        '
        'cmdOpenLogFile
        '
        resources.ApplyResources(Me.cmdOpenLogFile, "cmdOpenLogFile")
        Me.cmdOpenLogFile.Name = "cmdOpenLogFile"
        Me.ToolTip.SetToolTip(Me.cmdOpenLogFile, resources.GetString("cmdOpenLogFile.ToolTip"))
        '
        'ckUseIdleStateAsDisconnectEvent
        '
        resources.ApplyResources(Me.ckUseIdleStateAsDisconnectEvent, "ckUseIdleStateAsDisconnectEvent")
        Me.ckUseIdleStateAsDisconnectEvent.Name = "ckUseIdleStateAsDisconnectEvent"
        Me.ToolTip.SetToolTip(Me.ckUseIdleStateAsDisconnectEvent, resources.GetString("ckUseIdleStateAsDisconnectEvent.ToolTip"))
        '
        'cmdTAPIProperties
        '
        resources.ApplyResources(Me.cmdTAPIProperties, "cmdTAPIProperties")
        Me.cmdTAPIProperties.Name = "cmdTAPIProperties"
        '
        'ckTAPILogging
        '
        resources.ApplyResources(Me.ckTAPILogging, "ckTAPILogging")
        Me.ckTAPILogging.Name = "ckTAPILogging"
        Me.ToolTip.SetToolTip(Me.ckTAPILogging, resources.GetString("ckTAPILogging.ToolTip"))
        '
        'cbxTAPIDevice
        '
        Me.cbxTAPIDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxTAPIDevice, "cbxTAPIDevice")
        Me.cbxTAPIDevice.Name = "cbxTAPIDevice"
        '
        'tabForm
        '
        Me.tabForm.Controls.Add(Me.grpCallHistoryColumns)
        Me.tabForm.Controls.Add(Me.grpFormOptions)
        resources.ApplyResources(Me.tabForm, "tabForm")
        Me.tabForm.Name = "tabForm"
        '
        'grpCallHistoryColumns
        '
        Me.grpCallHistoryColumns.Controls.Add(Me.cmdMoveCallHistoryColumnDown)
        Me.grpCallHistoryColumns.Controls.Add(Me.cmdMoveCallHistoryColumnUp)
        Me.grpCallHistoryColumns.Controls.Add(Me.lstCallHistoryColumns)
        Me.grpCallHistoryColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpCallHistoryColumns, "grpCallHistoryColumns")
        Me.grpCallHistoryColumns.Name = "grpCallHistoryColumns"
        Me.grpCallHistoryColumns.TabStop = False
        '
        'cmdMoveCallHistoryColumnDown
        '
        resources.ApplyResources(Me.cmdMoveCallHistoryColumnDown, "cmdMoveCallHistoryColumnDown")
        Me.cmdMoveCallHistoryColumnDown.Name = "cmdMoveCallHistoryColumnDown"
        '
        'cmdMoveCallHistoryColumnUp
        '
        resources.ApplyResources(Me.cmdMoveCallHistoryColumnUp, "cmdMoveCallHistoryColumnUp")
        Me.cmdMoveCallHistoryColumnUp.Name = "cmdMoveCallHistoryColumnUp"
        '
        'lstCallHistoryColumns
        '
        resources.ApplyResources(Me.lstCallHistoryColumns, "lstCallHistoryColumns")
        Me.lstCallHistoryColumns.Name = "lstCallHistoryColumns"
        '
        'grpFormOptions
        '
        Me.grpFormOptions.Controls.Add(Me.cbxRemoveOldCalls)
        Me.grpFormOptions.Controls.Add(Me.ckRemoveOldCalls)
        Me.grpFormOptions.Controls.Add(Me.ckPopUpOnIncomingCall)
        Me.grpFormOptions.Controls.Add(Me.ckStartMinimized)
        Me.grpFormOptions.Controls.Add(Me.ckShowInTaskbar)
        Me.grpFormOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpFormOptions, "grpFormOptions")
        Me.grpFormOptions.Name = "grpFormOptions"
        Me.grpFormOptions.TabStop = False
        '
        'cbxRemoveOldCalls
        '
        Me.cbxRemoveOldCalls.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxRemoveOldCalls, "cbxRemoveOldCalls")
        Me.cbxRemoveOldCalls.Name = "cbxRemoveOldCalls"
        '
        'ckRemoveOldCalls
        '
        resources.ApplyResources(Me.ckRemoveOldCalls, "ckRemoveOldCalls")
        Me.ckRemoveOldCalls.Name = "ckRemoveOldCalls"
        '
        'ckPopUpOnIncomingCall
        '
        resources.ApplyResources(Me.ckPopUpOnIncomingCall, "ckPopUpOnIncomingCall")
        Me.ckPopUpOnIncomingCall.Name = "ckPopUpOnIncomingCall"
        '
        'ckStartMinimized
        '
        resources.ApplyResources(Me.ckStartMinimized, "ckStartMinimized")
        Me.ckStartMinimized.Name = "ckStartMinimized"
        '
        'ckShowInTaskbar
        '
        resources.ApplyResources(Me.ckShowInTaskbar, "ckShowInTaskbar")
        Me.ckShowInTaskbar.Name = "ckShowInTaskbar"
        '
        'tabPopup
        '
        Me.tabPopup.Controls.Add(Me.grpPopupMouseClick)
        Me.tabPopup.Controls.Add(Me.grpPopupOptions)
        resources.ApplyResources(Me.tabPopup, "tabPopup")
        Me.tabPopup.Name = "tabPopup"
        '
        'grpPopupMouseClick
        '
        Me.grpPopupMouseClick.Controls.Add(Me.ckPopupClickAnswerDropCall)
        Me.grpPopupMouseClick.Controls.Add(Me.optPopupClickShowCallHistory)
        Me.grpPopupMouseClick.Controls.Add(Me.optPopUpClickShowInACT)
        Me.grpPopupMouseClick.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpPopupMouseClick, "grpPopupMouseClick")
        Me.grpPopupMouseClick.Name = "grpPopupMouseClick"
        Me.grpPopupMouseClick.TabStop = False
        '
        'ckPopupClickAnswerDropCall
        '
        resources.ApplyResources(Me.ckPopupClickAnswerDropCall, "ckPopupClickAnswerDropCall")
        Me.ckPopupClickAnswerDropCall.Name = "ckPopupClickAnswerDropCall"
        '
        'optPopupClickShowCallHistory
        '
        resources.ApplyResources(Me.optPopupClickShowCallHistory, "optPopupClickShowCallHistory")
        Me.optPopupClickShowCallHistory.Name = "optPopupClickShowCallHistory"
        '
        'optPopUpClickShowInACT
        '
        resources.ApplyResources(Me.optPopUpClickShowInACT, "optPopUpClickShowInACT")
        Me.optPopUpClickShowInACT.Name = "optPopUpClickShowInACT"
        '
        'grpPopupOptions
        '
        Me.grpPopupOptions.Controls.Add(Me.ckSpeakCallItemOnPopup)
        Me.grpPopupOptions.Controls.Add(Me.ckPopupShowInACTAutomatic)
        Me.grpPopupOptions.Controls.Add(Me.ckPopupPopupOnOutgoingCalls)
        Me.grpPopupOptions.Controls.Add(Me.ckPopupPopupOnIncomingCall)
        Me.grpPopupOptions.Controls.Add(Me.lbPopupDuration)
        Me.grpPopupOptions.Controls.Add(Me.cbxPopupDuration)
        Me.grpPopupOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpPopupOptions, "grpPopupOptions")
        Me.grpPopupOptions.Name = "grpPopupOptions"
        Me.grpPopupOptions.TabStop = False
        '
        'ckSpeakCallItemOnPopup
        '
        resources.ApplyResources(Me.ckSpeakCallItemOnPopup, "ckSpeakCallItemOnPopup")
        Me.ckSpeakCallItemOnPopup.Name = "ckSpeakCallItemOnPopup"
        '
        'ckPopupShowInACTAutomatic
        '
        resources.ApplyResources(Me.ckPopupShowInACTAutomatic, "ckPopupShowInACTAutomatic")
        Me.ckPopupShowInACTAutomatic.Name = "ckPopupShowInACTAutomatic"
        '
        'ckPopupPopupOnOutgoingCalls
        '
        resources.ApplyResources(Me.ckPopupPopupOnOutgoingCalls, "ckPopupPopupOnOutgoingCalls")
        Me.ckPopupPopupOnOutgoingCalls.Name = "ckPopupPopupOnOutgoingCalls"
        '
        'ckPopupPopupOnIncomingCall
        '
        resources.ApplyResources(Me.ckPopupPopupOnIncomingCall, "ckPopupPopupOnIncomingCall")
        Me.ckPopupPopupOnIncomingCall.Name = "ckPopupPopupOnIncomingCall"
        '
        'lbPopupDuration
        '
        Me.lbPopupDuration.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbPopupDuration, "lbPopupDuration")
        Me.lbPopupDuration.Name = "lbPopupDuration"
        '
        'cbxPopupDuration
        '
        Me.cbxPopupDuration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxPopupDuration, "cbxPopupDuration")
        Me.cbxPopupDuration.Name = "cbxPopupDuration"
        '
        'tabSearchCache
        '
        Me.tabSearchCache.Controls.Add(Me.ckDialTheCurrentActNumberByPressingEnter)
        Me.tabSearchCache.Controls.Add(Me.ckDontShowFaxNumbers)
        Me.tabSearchCache.Controls.Add(Me.ckDataSourceAddZeroToNumbers)
        Me.tabSearchCache.Controls.Add(Me.grpDataSources)
        resources.ApplyResources(Me.tabSearchCache, "tabSearchCache")
        Me.tabSearchCache.Name = "tabSearchCache"
        '
        'ckDialTheCurrentActNumberByPressingEnter
        '
        resources.ApplyResources(Me.ckDialTheCurrentActNumberByPressingEnter, "ckDialTheCurrentActNumberByPressingEnter")
        Me.ckDialTheCurrentActNumberByPressingEnter.Name = "ckDialTheCurrentActNumberByPressingEnter"
        Me.ToolTip.SetToolTip(Me.ckDialTheCurrentActNumberByPressingEnter, resources.GetString("ckDialTheCurrentActNumberByPressingEnter.ToolTip"))
        Me.ckDialTheCurrentActNumberByPressingEnter.UseVisualStyleBackColor = True
        '
        'ckDontShowFaxNumbers
        '
        resources.ApplyResources(Me.ckDontShowFaxNumbers, "ckDontShowFaxNumbers")
        Me.ckDontShowFaxNumbers.Name = "ckDontShowFaxNumbers"
        Me.ToolTip.SetToolTip(Me.ckDontShowFaxNumbers, resources.GetString("ckDontShowFaxNumbers.ToolTip"))
        Me.ckDontShowFaxNumbers.UseVisualStyleBackColor = True
        '
        'ckDataSourceAddZeroToNumbers
        '
        resources.ApplyResources(Me.ckDataSourceAddZeroToNumbers, "ckDataSourceAddZeroToNumbers")
        Me.ckDataSourceAddZeroToNumbers.Name = "ckDataSourceAddZeroToNumbers"
        '
        'grpDataSources
        '
        Me.grpDataSources.Controls.Add(Me.cmdRemoveDataSource)
        Me.grpDataSources.Controls.Add(Me.cmdAddDataSource)
        Me.grpDataSources.Controls.Add(Me.lvDataSources)
        Me.grpDataSources.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpDataSources, "grpDataSources")
        Me.grpDataSources.Name = "grpDataSources"
        Me.grpDataSources.TabStop = False
        '
        'cmdRemoveDataSource
        '
        resources.ApplyResources(Me.cmdRemoveDataSource, "cmdRemoveDataSource")
        Me.cmdRemoveDataSource.Name = "cmdRemoveDataSource"
        '
        'cmdAddDataSource
        '
        resources.ApplyResources(Me.cmdAddDataSource, "cmdAddDataSource")
        Me.cmdAddDataSource.Name = "cmdAddDataSource"
        '
        'lvDataSources
        '
        Me.lvDataSources.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmName, Me.clmTag})
        Me.lvDataSources.FullRowSelect = True
        Me.lvDataSources.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvDataSources.HideSelection = False
        resources.ApplyResources(Me.lvDataSources, "lvDataSources")
        Me.lvDataSources.MultiSelect = False
        Me.lvDataSources.Name = "lvDataSources"
        Me.lvDataSources.SmallImageList = Me.ilDataSource
        Me.lvDataSources.UseCompatibleStateImageBehavior = False
        Me.lvDataSources.View = System.Windows.Forms.View.Details
        '
        'clmName
        '
        resources.ApplyResources(Me.clmName, "clmName")
        '
        'clmTag
        '
        resources.ApplyResources(Me.clmTag, "clmTag")
        '
        'ilDataSource
        '
        Me.ilDataSource.ImageStream = CType(resources.GetObject("ilDataSource.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilDataSource.TransparentColor = System.Drawing.Color.White
        Me.ilDataSource.Images.SetKeyName(0, "")
        Me.ilDataSource.Images.SetKeyName(1, "")
        Me.ilDataSource.Images.SetKeyName(2, "")
        '
        'tabACTRemote
        '
        Me.tabACTRemote.Controls.Add(Me.grpACTRemoteConnection)
        resources.ApplyResources(Me.tabACTRemote, "tabACTRemote")
        Me.tabACTRemote.Name = "tabACTRemote"
        '
        'grpACTRemoteConnection
        '
        Me.grpACTRemoteConnection.Controls.Add(Me.txbACTRemoteURL)
        Me.grpACTRemoteConnection.Controls.Add(Me.optACTRemoteConnectionCustom)
        Me.grpACTRemoteConnection.Controls.Add(Me.optACTRemoteConnectionStandard)
        Me.grpACTRemoteConnection.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpACTRemoteConnection, "grpACTRemoteConnection")
        Me.grpACTRemoteConnection.Name = "grpACTRemoteConnection"
        Me.grpACTRemoteConnection.TabStop = False
        '
        'txbACTRemoteURL
        '
        resources.ApplyResources(Me.txbACTRemoteURL, "txbACTRemoteURL")
        Me.txbACTRemoteURL.Name = "txbACTRemoteURL"
        '
        'optACTRemoteConnectionCustom
        '
        resources.ApplyResources(Me.optACTRemoteConnectionCustom, "optACTRemoteConnectionCustom")
        Me.optACTRemoteConnectionCustom.Name = "optACTRemoteConnectionCustom"
        '
        'optACTRemoteConnectionStandard
        '
        Me.optACTRemoteConnectionStandard.CausesValidation = False
        resources.ApplyResources(Me.optACTRemoteConnectionStandard, "optACTRemoteConnectionStandard")
        Me.optACTRemoteConnectionStandard.Name = "optACTRemoteConnectionStandard"
        '
        'tabSpeedDialButtons
        '
        Me.tabSpeedDialButtons.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.tabSpeedDialButtons, "tabSpeedDialButtons")
        Me.tabSpeedDialButtons.Name = "tabSpeedDialButtons"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbDescription)
        Me.GroupBox1.Controls.Add(Me.lbPhonenumber)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription0)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber0)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDialel0)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription9)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber9)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial9)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription8)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber8)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial8)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription7)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber7)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial7)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription6)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber6)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial6)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription5)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber5)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial5)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription4)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber4)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial4)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription3)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber3)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial3)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription2)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber2)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial2)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialDescription1)
        Me.GroupBox1.Controls.Add(Me.txbSpeedDialNumber1)
        Me.GroupBox1.Controls.Add(Me.lbSpeedDial1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lbDescription
        '
        Me.lbDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbDescription, "lbDescription")
        Me.lbDescription.Name = "lbDescription"
        '
        'lbPhonenumber
        '
        Me.lbPhonenumber.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbPhonenumber, "lbPhonenumber")
        Me.lbPhonenumber.Name = "lbPhonenumber"
        '
        'txbSpeedDialDescription0
        '
        resources.ApplyResources(Me.txbSpeedDialDescription0, "txbSpeedDialDescription0")
        Me.txbSpeedDialDescription0.Name = "txbSpeedDialDescription0"
        '
        'txbSpeedDialNumber0
        '
        resources.ApplyResources(Me.txbSpeedDialNumber0, "txbSpeedDialNumber0")
        Me.txbSpeedDialNumber0.Name = "txbSpeedDialNumber0"
        '
        'lbSpeedDialel0
        '
        Me.lbSpeedDialel0.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDialel0, "lbSpeedDialel0")
        Me.lbSpeedDialel0.Name = "lbSpeedDialel0"
        '
        'txbSpeedDialDescription9
        '
        resources.ApplyResources(Me.txbSpeedDialDescription9, "txbSpeedDialDescription9")
        Me.txbSpeedDialDescription9.Name = "txbSpeedDialDescription9"
        '
        'txbSpeedDialNumber9
        '
        resources.ApplyResources(Me.txbSpeedDialNumber9, "txbSpeedDialNumber9")
        Me.txbSpeedDialNumber9.Name = "txbSpeedDialNumber9"
        '
        'lbSpeedDial9
        '
        Me.lbSpeedDial9.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial9, "lbSpeedDial9")
        Me.lbSpeedDial9.Name = "lbSpeedDial9"
        '
        'txbSpeedDialDescription8
        '
        resources.ApplyResources(Me.txbSpeedDialDescription8, "txbSpeedDialDescription8")
        Me.txbSpeedDialDescription8.Name = "txbSpeedDialDescription8"
        '
        'txbSpeedDialNumber8
        '
        resources.ApplyResources(Me.txbSpeedDialNumber8, "txbSpeedDialNumber8")
        Me.txbSpeedDialNumber8.Name = "txbSpeedDialNumber8"
        '
        'lbSpeedDial8
        '
        Me.lbSpeedDial8.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial8, "lbSpeedDial8")
        Me.lbSpeedDial8.Name = "lbSpeedDial8"
        '
        'txbSpeedDialDescription7
        '
        resources.ApplyResources(Me.txbSpeedDialDescription7, "txbSpeedDialDescription7")
        Me.txbSpeedDialDescription7.Name = "txbSpeedDialDescription7"
        '
        'txbSpeedDialNumber7
        '
        resources.ApplyResources(Me.txbSpeedDialNumber7, "txbSpeedDialNumber7")
        Me.txbSpeedDialNumber7.Name = "txbSpeedDialNumber7"
        '
        'lbSpeedDial7
        '
        Me.lbSpeedDial7.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial7, "lbSpeedDial7")
        Me.lbSpeedDial7.Name = "lbSpeedDial7"
        '
        'txbSpeedDialDescription6
        '
        resources.ApplyResources(Me.txbSpeedDialDescription6, "txbSpeedDialDescription6")
        Me.txbSpeedDialDescription6.Name = "txbSpeedDialDescription6"
        '
        'txbSpeedDialNumber6
        '
        resources.ApplyResources(Me.txbSpeedDialNumber6, "txbSpeedDialNumber6")
        Me.txbSpeedDialNumber6.Name = "txbSpeedDialNumber6"
        '
        'lbSpeedDial6
        '
        Me.lbSpeedDial6.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial6, "lbSpeedDial6")
        Me.lbSpeedDial6.Name = "lbSpeedDial6"
        '
        'txbSpeedDialDescription5
        '
        resources.ApplyResources(Me.txbSpeedDialDescription5, "txbSpeedDialDescription5")
        Me.txbSpeedDialDescription5.Name = "txbSpeedDialDescription5"
        '
        'txbSpeedDialNumber5
        '
        resources.ApplyResources(Me.txbSpeedDialNumber5, "txbSpeedDialNumber5")
        Me.txbSpeedDialNumber5.Name = "txbSpeedDialNumber5"
        '
        'lbSpeedDial5
        '
        Me.lbSpeedDial5.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial5, "lbSpeedDial5")
        Me.lbSpeedDial5.Name = "lbSpeedDial5"
        '
        'txbSpeedDialDescription4
        '
        resources.ApplyResources(Me.txbSpeedDialDescription4, "txbSpeedDialDescription4")
        Me.txbSpeedDialDescription4.Name = "txbSpeedDialDescription4"
        '
        'txbSpeedDialNumber4
        '
        resources.ApplyResources(Me.txbSpeedDialNumber4, "txbSpeedDialNumber4")
        Me.txbSpeedDialNumber4.Name = "txbSpeedDialNumber4"
        '
        'lbSpeedDial4
        '
        Me.lbSpeedDial4.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial4, "lbSpeedDial4")
        Me.lbSpeedDial4.Name = "lbSpeedDial4"
        '
        'txbSpeedDialDescription3
        '
        resources.ApplyResources(Me.txbSpeedDialDescription3, "txbSpeedDialDescription3")
        Me.txbSpeedDialDescription3.Name = "txbSpeedDialDescription3"
        '
        'txbSpeedDialNumber3
        '
        resources.ApplyResources(Me.txbSpeedDialNumber3, "txbSpeedDialNumber3")
        Me.txbSpeedDialNumber3.Name = "txbSpeedDialNumber3"
        '
        'lbSpeedDial3
        '
        Me.lbSpeedDial3.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial3, "lbSpeedDial3")
        Me.lbSpeedDial3.Name = "lbSpeedDial3"
        '
        'txbSpeedDialDescription2
        '
        resources.ApplyResources(Me.txbSpeedDialDescription2, "txbSpeedDialDescription2")
        Me.txbSpeedDialDescription2.Name = "txbSpeedDialDescription2"
        '
        'txbSpeedDialNumber2
        '
        resources.ApplyResources(Me.txbSpeedDialNumber2, "txbSpeedDialNumber2")
        Me.txbSpeedDialNumber2.Name = "txbSpeedDialNumber2"
        '
        'lbSpeedDial2
        '
        Me.lbSpeedDial2.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial2, "lbSpeedDial2")
        Me.lbSpeedDial2.Name = "lbSpeedDial2"
        '
        'txbSpeedDialDescription1
        '
        resources.ApplyResources(Me.txbSpeedDialDescription1, "txbSpeedDialDescription1")
        Me.txbSpeedDialDescription1.Name = "txbSpeedDialDescription1"
        '
        'txbSpeedDialNumber1
        '
        resources.ApplyResources(Me.txbSpeedDialNumber1, "txbSpeedDialNumber1")
        Me.txbSpeedDialNumber1.Name = "txbSpeedDialNumber1"
        '
        'lbSpeedDial1
        '
        Me.lbSpeedDial1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbSpeedDial1, "lbSpeedDial1")
        Me.lbSpeedDial1.Name = "lbSpeedDial1"
        '
        'cmdCancel
        '
        Me.cmdCancel.CausesValidation = False
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        Me.cmdOK.CausesValidation = False
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdAccept
        '
        Me.cmdAccept.CausesValidation = False
        Me.cmdAccept.DialogResult = System.Windows.Forms.DialogResult.Yes
        resources.ApplyResources(Me.cmdAccept, "cmdAccept")
        Me.cmdAccept.Name = "cmdAccept"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        resources.ApplyResources(Me.ErrorProvider, "ErrorProvider")
        '
        'TimerClipboard
        '
        Me.TimerClipboard.Interval = 300
        '
        'FormConfiguration
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormConfiguration"
        Me.TabControl.ResumeLayout(False)
        Me.tabTAPI.ResumeLayout(False)
        Me.grpIncomingCall.ResumeLayout(False)
        Me.grpIncomingCall.PerformLayout()
        Me.grpTAPIDevice.ResumeLayout(False)
        Me.grpTAPIDevice.PerformLayout()
        Me.tabForm.ResumeLayout(False)
        Me.grpCallHistoryColumns.ResumeLayout(False)
        Me.grpFormOptions.ResumeLayout(False)
        Me.tabPopup.ResumeLayout(False)
        Me.grpPopupMouseClick.ResumeLayout(False)
        Me.grpPopupOptions.ResumeLayout(False)
        Me.tabSearchCache.ResumeLayout(False)
        Me.tabSearchCache.PerformLayout()
        Me.grpDataSources.ResumeLayout(False)
        Me.tabACTRemote.ResumeLayout(False)
        Me.grpACTRemoteConnection.ResumeLayout(False)
        Me.grpACTRemoteConnection.PerformLayout()
        Me.tabSpeedDialButtons.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabTAPI As System.Windows.Forms.TabPage
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents grpTAPIDevice As System.Windows.Forms.GroupBox
    Private WithEvents cbxTAPIDevice As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents tabForm As System.Windows.Forms.TabPage
    Friend WithEvents grpFormOptions As System.Windows.Forms.GroupBox
    Friend WithEvents ckShowInTaskbar As System.Windows.Forms.CheckBox
    Friend WithEvents ckStartMinimized As System.Windows.Forms.CheckBox
    Friend WithEvents ckTAPILogging As System.Windows.Forms.CheckBox
    Friend WithEvents ckPopUpOnIncomingCall As System.Windows.Forms.CheckBox
    Friend WithEvents tabPopup As System.Windows.Forms.TabPage
    Friend WithEvents grpPopupOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lbPopupDuration As System.Windows.Forms.Label
    Friend WithEvents cbxPopupDuration As System.Windows.Forms.ComboBox
    Friend WithEvents ckPopupPopupOnIncomingCall As System.Windows.Forms.CheckBox
    Friend WithEvents ckPopupPopupOnOutgoingCalls As System.Windows.Forms.CheckBox
    Friend WithEvents grpPopupMouseClick As System.Windows.Forms.GroupBox
    Friend WithEvents optPopUpClickShowInACT As System.Windows.Forms.RadioButton
    Friend WithEvents optPopupClickShowCallHistory As System.Windows.Forms.RadioButton
    Friend WithEvents tabSearchCache As System.Windows.Forms.TabPage
    Friend WithEvents grpDataSources As System.Windows.Forms.GroupBox
    Friend WithEvents lvDataSources As System.Windows.Forms.ListView
    Friend WithEvents cmdRemoveDataSource As System.Windows.Forms.Button
    Friend WithEvents clmName As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdAddDataSource As System.Windows.Forms.Button
    Friend WithEvents ilDataSource As System.Windows.Forms.ImageList
    Friend WithEvents cmdTAPIProperties As System.Windows.Forms.Button
    Friend WithEvents tabACTRemote As System.Windows.Forms.TabPage
    Friend WithEvents grpACTRemoteConnection As System.Windows.Forms.GroupBox
    Friend WithEvents optACTRemoteConnectionStandard As System.Windows.Forms.RadioButton
    Friend WithEvents txbACTRemoteURL As System.Windows.Forms.TextBox
    Friend WithEvents optACTRemoteConnectionCustom As System.Windows.Forms.RadioButton
    Friend WithEvents grpCallHistoryColumns As System.Windows.Forms.GroupBox
    Friend WithEvents lstCallHistoryColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdMoveCallHistoryColumnUp As System.Windows.Forms.Button
    Friend WithEvents cmdMoveCallHistoryColumnDown As System.Windows.Forms.Button
    Friend WithEvents TimerClipboard As System.Windows.Forms.Timer
    Friend WithEvents grpIncomingCall As System.Windows.Forms.GroupBox
    Friend WithEvents ckIncomingCallRemovePrefix As System.Windows.Forms.CheckBox
    Friend WithEvents ckUseIdleStateAsDisconnectEvent As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOpenLogFile As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteLogFile As System.Windows.Forms.Button
    Friend WithEvents ckOutgoingCallRemovePrefix As System.Windows.Forms.CheckBox
    Friend WithEvents lbRemovePrefix As System.Windows.Forms.Label
    Friend WithEvents clmTag As System.Windows.Forms.ColumnHeader
    Friend WithEvents lbAddPrefix As System.Windows.Forms.Label
    Friend WithEvents txbIncomingCallAddPrefix As System.Windows.Forms.TextBox
    Friend WithEvents ckOutgoingCallAddPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents ckIncomingCallAddPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents txbOutgoingCallRemovePrefix As System.Windows.Forms.TextBox
    Friend WithEvents txbIncomingCallRemovePrefix As System.Windows.Forms.TextBox
    Friend WithEvents ckDataSourceAddZeroToNumbers As System.Windows.Forms.CheckBox
    Friend WithEvents txbOutgoingCallAddPrefix As System.Windows.Forms.TextBox
    Friend WithEvents ckRemoveOldCalls As System.Windows.Forms.CheckBox
    Friend WithEvents cbxRemoveOldCalls As System.Windows.Forms.ComboBox
    Friend WithEvents tabSpeedDialButtons As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbSpeedDial1 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialNumber1 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialDescription1 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialDescription2 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber2 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial2 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription3 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber3 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial3 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription4 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber4 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial4 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription5 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial5 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription6 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber6 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial6 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription9 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber9 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial9 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription8 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber8 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial8 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription7 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber7 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDial7 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialDescription0 As System.Windows.Forms.TextBox
    Friend WithEvents txbSpeedDialNumber0 As System.Windows.Forms.TextBox
    Friend WithEvents lbSpeedDialel0 As System.Windows.Forms.Label
    Friend WithEvents txbSpeedDialNumber5 As System.Windows.Forms.TextBox
    Friend WithEvents lbPhonenumber As System.Windows.Forms.Label
    Friend WithEvents lbDescription As System.Windows.Forms.Label
    Friend WithEvents cmdShowTAPIInfos As System.Windows.Forms.Button
    Friend WithEvents ckPopupShowInACTAutomatic As System.Windows.Forms.CheckBox
    Friend WithEvents ckPopupClickAnswerDropCall As System.Windows.Forms.CheckBox
    Friend WithEvents ckUseOwnDialSettings As System.Windows.Forms.CheckBox
    Friend WithEvents txbDialPrefix As System.Windows.Forms.TextBox
    Friend WithEvents lbDialPrefix As System.Windows.Forms.Label
    Friend WithEvents ckDontShowFaxNumbers As System.Windows.Forms.CheckBox
    Friend WithEvents ckSpeakCallItemOnPopup As System.Windows.Forms.CheckBox
    Friend WithEvents ckUseSwyxLastNumberFilter As System.Windows.Forms.CheckBox
    Friend WithEvents ckDialTheCurrentActNumberByPressingEnter As System.Windows.Forms.CheckBox
End Class
End Namespace
