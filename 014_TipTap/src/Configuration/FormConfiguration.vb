' A settings dialog that copies the global ModuleMain.g_Configuration into its controls and writes
' the control values back into that same object. The controls stay empty until
' SetConfigurationValues runs, so it has to be called before the form is shown; its TapiManager
' argument only supplies the device names. The cmdAccept and cmdOK buttons write back through
' ChangeConfigurationValues, and the Closing handler re-runs the field checks unless the dialog
' result is Cancel. Adding or removing a data source changes the global list at once rather than
' on write-back. Four change flags, exposed as read-only properties, let outside code tell which
' follow-up work a change needs, and TimerClipboard polls the clipboard for a connection URL while
' the custom remote option is active.
Namespace Configuration
Public Class FormConfiguration


#Region "Allgemein"

    ''' <summary>
    ''' Each flag is only ever set to True by the handlers below. The columns and search-cache flags
    ''' are reset at the end of SetConfigurationValues, after loading has fired change events. The
    ''' TAPI-logging and taskbar flags are set only in ChangeConfigurationValues and are never
    ''' cleared in this form.
    ''' </summary>
    Private m_bColumnsChanged As Boolean
    Private m_bSearchCacheChanged As Boolean
    Private m_bTAPIProtocolChanged As Boolean
    Private m_bShowInTaskbarChanged As Boolean

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        ' The icon is assigned after InitializeComponent, so it replaces whatever icon the
        ' designer code set.
        Me.Icon = GlobalRes.iconTipTap
    End Sub

    ''' <summary>
    ''' Fills every tab from ModuleMain.g_Configuration. Setting Checked only raises CheckedChanged
    ''' when the value actually changes, so dependent Enabled states are also set directly here
    ''' instead of being left to the handlers.
    ''' </summary>
    Public Sub SetConfigurationValues(ByVal Tapi As TapiManager)
        ' SelectedDevice stays 0 when no line name matches the stored device, so the first device
        ' is preselected. It is reused further down as the index of each added column item.
        Dim SelectedDevice As Integer = 0
        Dim Configuration As TipTapConfiguration

        Configuration = ModuleMain.g_Configuration

        cbxTAPIDevice.Items.Clear()
        For i As Integer = 0 To (Tapi.LineCount - 1)
            ' The comparison ignores case by lower-casing both sides. If several lines match, the
            ' last match wins, because each match overwrites SelectedDevice.
            If Tapi.LineName(i).ToLower = Configuration.Tapi.DeviceName.ToLower Then
                SelectedDevice = cbxTAPIDevice.Items.Add(Tapi.LineName(i))
            Else
                cbxTAPIDevice.Items.Add(Tapi.LineName(i))
            End If
        Next
        ' With no TAPI lines, the resource placeholder text becomes the only item, so index 0
        ' always exists. ChangeConfigurationValues recognises this text and stores
        ' GlobalRes.NoTAPIDevice instead of it.
        If cbxTAPIDevice.Items.Count = 0 Then
            cbxTAPIDevice.Items.Add(TipTapConfigurationRes.txtNoTAPIDriverFound)
        End If
        cbxTAPIDevice.SelectedIndex = SelectedDevice

        ckUseIdleStateAsDisconnectEvent.Checked = Configuration.Tapi.UseIdleStateAsDisconnectEvent
        ckTAPILogging.Checked = Configuration.Tapi.EnableLogging

        ckUseOwnDialSettings.Checked = Configuration.Tapi.UseOwnDialSettings
        txbDialPrefix.Text = Configuration.Tapi.DialPrefix
        lbDialPrefix.Enabled = Configuration.Tapi.UseOwnDialSettings
        txbDialPrefix.Enabled = Configuration.Tapi.UseOwnDialSettings

        ckUseSwyxLastNumberFilter.Checked = Configuration.Tapi.UseSwyxLastNumberFilter

        ckIncomingCallRemovePrefix.Checked = Configuration.Tapi.IncomingCallRemovePrefix
        txbIncomingCallRemovePrefix.Enabled = Configuration.Tapi.IncomingCallRemovePrefix
        txbIncomingCallRemovePrefix.Text = Configuration.Tapi.IncomingCallPrefix

        ckOutgoingCallRemovePrefix.Checked = Configuration.Tapi.OutgoingCallRemovePrefix
        txbOutgoingCallRemovePrefix.Enabled = Configuration.Tapi.OutgoingCallRemovePrefix
        txbOutgoingCallRemovePrefix.Text = Configuration.Tapi.OutgoingCallPrefix

        ckIncomingCallAddPrefix.Checked = Configuration.Tapi.IncomingCallAddPrefix
        txbIncomingCallAddPrefix.Enabled = Configuration.Tapi.IncomingCallAddPrefix
        txbIncomingCallAddPrefix.Text = Configuration.Tapi.IncomingCallAddPrefixes

        ckOutgoingCallAddPrefix.Checked = Configuration.Tapi.OutgoingCallAddPrefix
        txbOutgoingCallAddPrefix.Enabled = Configuration.Tapi.OutgoingCallAddPrefix
        txbOutgoingCallAddPrefix.Text = Configuration.Tapi.OutgoingCallAddPrefixes

        ckShowInTaskbar.Checked = Configuration.FormTipTap.ShowInTaskbar
        ckStartMinimized.Checked = Configuration.FormTipTap.StartMinimized
        ckPopUpOnIncomingCall.Checked = Configuration.FormTipTap.PopUpOnIncomingCall

        ' A stored value of -1 means old calls are not removed. Any other value turns the check
        ' box on.
        ckRemoveOldCalls.Checked = (Configuration.FormTipTap.RemoveOldCalls > -1)
        cbxRemoveOldCalls.Items.Clear()
        cbxRemoveOldCalls.Items.Add(TipTapConfigurationRes.txtRemoveAll)
        cbxRemoveOldCalls.Items.Add(TipTapConfigurationRes.txtOneDay)
        cbxRemoveOldCalls.Items.Add(TipTapConfigurationRes.txt7Days)
        cbxRemoveOldCalls.Items.Add(TipTapConfigurationRes.txt4Weeks)
        ' The stored value is a number of days, mapped to the four combo entries in the order
        ' added above. For example, 7 selects index 2. Both -1 and any unlisted value select index
        ' 3, so turning the option back on starts at 28 days.
        Select Case Configuration.FormTipTap.RemoveOldCalls
            Case -1
                cbxRemoveOldCalls.SelectedIndex = 3
            Case 0
                cbxRemoveOldCalls.SelectedIndex = 0
            Case 1
                cbxRemoveOldCalls.SelectedIndex = 1
            Case 7
                cbxRemoveOldCalls.SelectedIndex = 2
            Case 28
                cbxRemoveOldCalls.SelectedIndex = 3
            Case Else
                cbxRemoveOldCalls.SelectedIndex = 3
        End Select

        ckPopupPopupOnIncomingCall.Checked = Configuration.FormPopup.PopUpOnIncomingCall
        ckPopupPopupOnOutgoingCalls.Checked = Configuration.FormPopup.PopUpOnOutgoingCall
        ckPopupShowInACTAutomatic.Checked = Configuration.FormPopup.PopUpShowInACTAutomatic
        optPopupClickShowCallHistory.Checked = Configuration.FormPopup.PopUpClickShowCallHistory
        optPopUpClickShowInACT.Checked = Configuration.FormPopup.PopUpClickShowInACT
        ckPopupClickAnswerDropCall.Checked = Configuration.FormPopup.PopUpClickAnswerDropCall

        Dim Durations As Integer() = {0, 3, 5, 10, 15}
        cbxPopupDuration.Items.Clear()
        ' The entries are strings. ChangeConfigurationValues converts the selected text back to an
        ' Integer, so every entry has to stay numeric.
        For idex As Integer = 0 To Durations.Length - 1
            cbxPopupDuration.Items.Add(Durations(idex).ToString)
            If Durations(idex) = Configuration.FormPopup.PopupDuration Then cbxPopupDuration.SelectedIndex = idex
        Next
        ' A stored 0 selects index 0, and a value not in the list leaves the index at -1. That
        ' case is forced to index 1, so the combo then shows 3. For example, a stored 7 loads as
        ' 3.
        If cbxPopupDuration.SelectedIndex < 0 Then cbxPopupDuration.SelectedIndex = 1

        lvDataSources.Items.Clear()
        ' Each row keeps the data source ID in its Tag, and cmdRemoveDataSource_Click reads it
        ' back as a Guid. The Type value doubles as the image index in the list view's image list.
        For Each DSI As Settings.DataSourceItem In Configuration.DataSourceList
            With lvDataSources.Items.Add(DSI.Name)
                .Tag = DSI.ID
                .ImageIndex = DSI.Type
                .SubItems.Add(DSI.Tag)
            End With
        Next
        ' Disables the add button when ten or more sources were loaded.
        CheckDataSourceCount()
        AutoSizeListViewColumns()
        ' Setting this check box can raise its CheckedChanged handler, which marks the search
        ' cache as changed. The reset further down clears that.
        ckDataSourceAddZeroToNumbers.Checked = Configuration.Tapi.AddZeroToNumberWhileMissing
        ckDontShowFaxNumbers.Checked = Configuration.Tapi.DontShowFaxNumbers
        ckDialTheCurrentActNumberByPressingEnter.Checked = Configuration.Tapi.DialTheCurrentActNumberByPressingEnter

        optACTRemoteConnectionStandard.Checked = Configuration.ACTRemote.ConnectionStandard
        optACTRemoteConnectionCustom.Checked = Configuration.ACTRemote.ConnectionUserDefined
        txbACTRemoteURL.Text = Configuration.ACTRemote.URL

        lstCallHistoryColumns.Items.Clear()
        For Each ci As Settings.ColumnItem In ModuleMain.g_Configuration.LVCallHistory.Columns
            ' Items.Add returns the new index, which SetItemChecked needs. SetItemChecked raises
            ' ItemCheck, which sets m_bColumnsChanged.
            SelectedDevice = lstCallHistoryColumns.Items.Add(ci)
            lstCallHistoryColumns.SetItemChecked(SelectedDevice, ci.Checked)
        Next

        ' Both flags are cleared only after all controls are filled, so changes made by the
        ' loading code itself are not reported as user changes.
        m_bColumnsChanged = False
        m_bSearchCacheChanged = False

        ' An empty speed-dial list is reset before reading it. Only indexes 0 to 9 have text
        ' boxes, so any later entries are neither shown nor edited.
        If ModuleMain.g_Configuration.SpeedDialList.Count = 0 Then
            ModuleMain.g_Configuration.SpeedDialList.Reset()
        End If

        For i As Integer = 0 To ModuleMain.g_Configuration.SpeedDialList.Count - 1
            Select Case i
                Case 0
                    txbSpeedDialDescription0.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber0.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 1
                    txbSpeedDialDescription1.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber1.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 2
                    txbSpeedDialDescription2.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber2.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 3
                    txbSpeedDialDescription3.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber3.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 4
                    txbSpeedDialDescription4.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber4.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 5
                    txbSpeedDialDescription5.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber5.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 6
                    txbSpeedDialDescription6.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber6.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 7
                    txbSpeedDialDescription7.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber7.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number

                Case 8
                    txbSpeedDialDescription8.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber8.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
                Case 9
                    txbSpeedDialDescription9.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Description
                    txbSpeedDialNumber9.Text = ModuleMain.g_Configuration.SpeedDialList.Item(i).Number
            End Select
        Next


        ckSpeakCallItemOnPopup.Checked = Configuration.SpeechSynthesizer.SpeakCallInfoOnPopup
        ' This clears only the local reference. The global configuration object is untouched.
        Configuration = Nothing
    End Sub

    ''' <summary>
    ''' Copies every control back into ModuleMain.g_Configuration in place. Most values are assigned
    ''' unconditionally, but the logging and taskbar settings are compared first so that their flags
    ''' report only a real change.
    ''' </summary>
    Public Sub ChangeConfigurationValues()
        Dim Configuration As TipTapConfiguration
        Configuration = ModuleMain.g_Configuration

        ' The placeholder is matched without regard to case. A real device name is stored exactly
        ' as it was listed.
        If String.Compare(cbxTAPIDevice.SelectedItem.ToString, TipTapConfigurationRes.txtNoTAPIDriverFound, True) <> 0 Then
            Configuration.Tapi.DeviceName = cbxTAPIDevice.SelectedItem.ToString
        Else
            Configuration.Tapi.DeviceName = GlobalRes.NoTAPIDevice
        End If

        ' The flag is set only when the value differs from the stored one. Once set, it stays set
        ' even if a later Accept restores the old value.
        If Configuration.Tapi.EnableLogging <> ckTAPILogging.Checked Then
            Configuration.Tapi.EnableLogging = ckTAPILogging.Checked
            m_bTAPIProtocolChanged = True
        End If

        Configuration.Tapi.UseOwnDialSettings = ckUseOwnDialSettings.Checked
        Configuration.Tapi.DialPrefix = txbDialPrefix.Text

        Configuration.Tapi.UseIdleStateAsDisconnectEvent = ckUseIdleStateAsDisconnectEvent.Checked


        Configuration.Tapi.UseSwyxLastNumberFilter = ckUseSwyxLastNumberFilter.Checked

        Configuration.Tapi.IncomingCallRemovePrefix = ckIncomingCallRemovePrefix.Checked
        Configuration.Tapi.IncomingCallPrefix = txbIncomingCallRemovePrefix.Text
        Configuration.Tapi.OutgoingCallRemovePrefix = ckOutgoingCallRemovePrefix.Checked
        Configuration.Tapi.OutgoingCallPrefix = txbOutgoingCallRemovePrefix.Text

        Configuration.Tapi.IncomingCallAddPrefix = ckIncomingCallAddPrefix.Checked
        Configuration.Tapi.IncomingCallAddPrefixes = txbIncomingCallAddPrefix.Text
        Configuration.Tapi.OutgoingCallAddPrefix = ckOutgoingCallAddPrefix.Checked
        Configuration.Tapi.OutgoingCallAddPrefixes = txbOutgoingCallAddPrefix.Text

        If Configuration.FormTipTap.ShowInTaskbar <> ckShowInTaskbar.Checked Then
            Configuration.FormTipTap.ShowInTaskbar = ckShowInTaskbar.Checked
            m_bShowInTaskbarChanged = True
        End If

        Configuration.Tapi.AddZeroToNumberWhileMissing = ckDataSourceAddZeroToNumbers.Checked
        Configuration.Tapi.DontShowFaxNumbers = ckDontShowFaxNumbers.Checked
        Configuration.Tapi.DialTheCurrentActNumberByPressingEnter = ckDialTheCurrentActNumberByPressingEnter.Checked

        Configuration.FormTipTap.StartMinimized = ckStartMinimized.Checked
        Configuration.FormTipTap.PopUpOnIncomingCall = ckPopUpOnIncomingCall.Checked
        ' This is the reverse of the mapping in SetConfigurationValues, keyed on the visible
        ' resource text. For example, the one-day text stores 1. An unchecked box stores -1
        ' whatever the combo shows, and unknown text falls back to 28.
        If ckRemoveOldCalls.Checked = False Then
            Configuration.FormTipTap.RemoveOldCalls = -1
        Else
            Select Case cbxRemoveOldCalls.Text
                Case TipTapConfigurationRes.txtRemoveAll
                    Configuration.FormTipTap.RemoveOldCalls = 0
                Case TipTapConfigurationRes.txtOneDay
                    Configuration.FormTipTap.RemoveOldCalls = 1
                Case TipTapConfigurationRes.txt7Days
                    Configuration.FormTipTap.RemoveOldCalls = 7
                Case TipTapConfigurationRes.txt4Weeks
                    Configuration.FormTipTap.RemoveOldCalls = 28
                Case Else
                    Configuration.FormTipTap.RemoveOldCalls = 28
            End Select
        End If

        ' The text always comes from the numeric entries added at load time, so the conversion has
        ' a digit string to parse.
        Configuration.FormPopup.PopupDuration = CType(cbxPopupDuration.Text, Integer)
        Configuration.FormPopup.PopUpOnIncomingCall = ckPopupPopupOnIncomingCall.Checked
        Configuration.FormPopup.PopUpOnOutgoingCall = ckPopupPopupOnOutgoingCalls.Checked
        Configuration.FormPopup.PopUpShowInACTAutomatic = ckPopupShowInACTAutomatic.Checked
        Configuration.FormPopup.PopUpClickShowCallHistory = optPopupClickShowCallHistory.Checked
        Configuration.FormPopup.PopUpClickShowInACT = optPopUpClickShowInACT.Checked
        Configuration.FormPopup.PopUpClickAnswerDropCall = ckPopupClickAnswerDropCall.Checked

        Configuration.ACTRemote.ConnectionStandard = optACTRemoteConnectionStandard.Checked
        Configuration.ACTRemote.ConnectionUserDefined = optACTRemoteConnectionCustom.Checked
        Configuration.ACTRemote.URL = txbACTRemoteURL.Text

        ' The same empty-list reset as in SetConfigurationValues, so both methods walk the same
        ' number of entries. Boxes exist only for indexes 0 to 9.
        If Configuration.SpeedDialList.Count = 0 Then
            Configuration.SpeedDialList.Reset()
        End If

        For i As Integer = 0 To Configuration.SpeedDialList.Count - 1
            Select Case i
                Case 0
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription0.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber0.Text
                Case 1
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription1.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber1.Text
                Case 2
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription2.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber2.Text
                Case 3
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription3.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber3.Text
                Case 4
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription4.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber4.Text
                Case 5
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription5.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber5.Text
                Case 6
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription6.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber6.Text
                Case 7
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription7.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber7.Text
                Case 8
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription8.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber8.Text
                Case 9
                    Configuration.SpeedDialList.Item(i).Description = txbSpeedDialDescription9.Text
                    Configuration.SpeedDialList.Item(i).Number = txbSpeedDialNumber9.Text
            End Select
        Next

        Configuration.SpeechSynthesizer.SpeakCallInfoOnPopup = ckSpeakCallItemOnPopup.Checked

        ' The Configuration local is no longer used after this line. The column list below is
        ' written through ModuleMain.g_Configuration directly.
        Configuration = Nothing

        ' The column list is cleared and rebuilt in the current list-box order, so the order set
        ' with the move buttons becomes the stored order. Each item's Checked is taken from its
        ' check box.
        ModuleMain.g_Configuration.LVCallHistory.Columns.Clear()
        Dim Column As Settings.ColumnItem
        For i As Integer = 0 To lstCallHistoryColumns.Items.Count - 1
            Column = CType(lstCallHistoryColumns.Items.Item(i), Global.TipTap.Configuration.Settings.ColumnItem)
            Column.Checked = lstCallHistoryColumns.GetItemChecked(i)
            ModuleMain.g_Configuration.LVCallHistory.Columns.Add(Column)
        Next
    End Sub

    Public ReadOnly Property ColumnsChanged() As Boolean
        Get
            Return m_bColumnsChanged
        End Get
    End Property
    Public ReadOnly Property SearchCacheChanged() As Boolean
        Get
            Return m_bSearchCacheChanged
        End Get
    End Property
    Public ReadOnly Property TAPIProtocolChanged() As Boolean
        Get
            Return m_bTAPIProtocolChanged
        End Get
    End Property
    Public ReadOnly Property ShowInTaskbarChanged() As Boolean
        Get
            Return m_bShowInTaskbarChanged
        End Get
    End Property

    Private Sub cmdAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ChangeConfigurationValues()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ChangeConfigurationValues()
    End Sub

#End Region

#Region "ListView Datasource"

    ''' <summary>
    ''' The current remote-connection fields are written into the global configuration before the
    ''' data-source dialog opens, even if that dialog is later cancelled.
    ''' </summary>
    Private Sub cmdAddDataSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddDataSource.Click
        Dim Config As TipTapConfiguration
        Dim DSC As FormDataSource
        Dim DSII As Settings.DataSourceItem

        Config = ModuleMain.g_Configuration
        Config.ACTRemote.ConnectionStandard = optACTRemoteConnectionStandard.Checked
        Config.ACTRemote.ConnectionUserDefined = optACTRemoteConnectionCustom.Checked
        Config.ACTRemote.URL = txbACTRemoteURL.Text
        Config = Nothing


        DSC = New FormDataSource

        ' The dialog is shown again until it is cancelled or yields a name not already in the
        ' list. Cancel disposes the dialog and leaves both the list and the list view unchanged.
        Do
            DSC.ShowDialog()
            If DSC.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                DSC.Dispose()
                Exit Sub
            End If

            DSII = New Settings.DataSourceItem
            With DSII
                .Type = TipTapDataSourceType.ACT
                ' The display name is built from a fixed label, the server and the database, and
                ' it is the key used in the duplicate check below. Two sources on the same server
                ' and database therefore collide even if their options differ.
                .Name = String.Format("{0}, {1}, {2}", "ACT!", DSC.txbACTServerName.Text, DSC.txbACTDatabaseName.Text)
                .Connection = DSC.txbACTServerName.Text
                .DataQuery = DSC.txbACTDatabaseName.Text
                .Tag = DSC.txbOptions.Text.Trim
            End With

            If ModuleMain.g_Configuration.DataSourceList.Contains(DSII.Name) Then
                MsgBox(String.Format(TipTapConfigurationRes.DataSourceAlreadyExist, DSII.Name), MsgBoxStyle.Information)
            Else
                Exit Do
            End If
        Loop
        DSC.Dispose()

        ' The new item goes straight into the global list. Writing the form back is not needed for
        ' it to be kept in the configuration.
        ModuleMain.g_Configuration.DataSourceList.Add(DSII)

        ' This overload sets the text and the image index together, matching what the load loop
        ' does with ImageIndex.
        With lvDataSources.Items.Add(DSII.Name, DSII.Type)
            .Tag = DSII.ID
            .SubItems.Add(DSII.Tag)
        End With
        CheckDataSourceCount()
        AutoSizeListViewColumns()

        ' Adding or removing a source marks the search cache as changed.
        m_bSearchCacheChanged = True
    End Sub

    ''' <summary>
    ''' Only the first selected row is removed. Its Tag holds the Guid stored when the row was
    ''' created, which identifies the entry in the global list.
    ''' </summary>
    Private Sub cmdRemoveDataSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveDataSource.Click
        Dim DataSourceID As Guid

        If lvDataSources.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        DataSourceID = CType(lvDataSources.SelectedItems.Item(0).Tag, System.Guid)

        ModuleMain.g_Configuration.DataSourceList.Remove(DataSourceID)

        lvDataSources.SelectedItems.Item(0).Remove()
        CheckDataSourceCount()
        AutoSizeListViewColumns()

        m_bSearchCacheChanged = True
    End Sub

#End Region

#Region "TAPI"

    Private Sub cmdTAPIProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTAPIProperties.Click
        ' The device is passed by its visible text, which may be the no-driver placeholder. The
        ' form's window handle is narrowed to a 32-bit integer for the call.
        ModuleMain.g_Tapi.ShowProperties(cbxTAPIDevice.Text, Me.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' Each prefix box is editable only while its check box is on, and its Validating handler
    ''' demands text only in that case.
    ''' </summary>
    Private Sub ckIncomingCallRemovePrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckIncomingCallRemovePrefix.CheckedChanged
        txbIncomingCallRemovePrefix.Enabled = ckIncomingCallRemovePrefix.Checked
    End Sub

    Private Sub ckOutgoingCallRemovePrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckOutgoingCallRemovePrefix.CheckedChanged
        txbOutgoingCallRemovePrefix.Enabled = ckOutgoingCallRemovePrefix.Checked
    End Sub

    Private Sub ckIncomingCallAddPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckIncomingCallAddPrefix.CheckedChanged
        txbIncomingCallAddPrefix.Enabled = ckIncomingCallAddPrefix.Checked
    End Sub

    Private Sub ckOutgoingCallAddPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckOutgoingCallAddPrefix.CheckedChanged
        txbOutgoingCallAddPrefix.Enabled = ckOutgoingCallAddPrefix.Checked
    End Sub

    ''' <summary>
    ''' Any toggle marks the search cache as changed, including a toggle made while
    ''' SetConfigurationValues fills the form; that one is cleared there.
    ''' </summary>
    Private Sub ckDataSourceAddZeroToNumbers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckDataSourceAddZeroToNumbers.CheckedChanged
        m_bSearchCacheChanged = True
    End Sub

#End Region

#Region "ACTRemote"

    ''' <summary>
    ''' Trims the URL in place before checking it. An empty URL is rejected only while the custom
    ''' connection is selected. This handler is also called from the Closing handler with the
    ''' closing event's arguments.
    ''' </summary>
    Private Sub txbACTRemoteURL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbACTRemoteURL.Validating
        With CType(sender, TextBox)
            .Text = .Text.Trim

            If .Text.Length = 0 And optACTRemoteConnectionCustom.Checked Then
                ErrorProvider.SetError(CType(sender, Control), "URL fehlt.")
                e.Cancel = True
            Else
                ErrorProvider.SetError(CType(sender, Control), "")
            End If

            ' The same arguments object can arrive from the Closing handler with Cancel already
            ' set by an earlier check. Focus then moves here even when this field's own check
            ' passed.
            If e.Cancel Then
                CType(sender, TextBox).Focus()
            End If
        End With
    End Sub

#End Region

#Region "Call History"

    ''' <summary>
    ''' At least one call-history column must stay checked. Unlike the text checks, this one does
    ''' not move the focus.
    ''' </summary>
    Private Sub lstCallHistoryColumns_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lstCallHistoryColumns.Validating
        If lstCallHistoryColumns.CheckedItems.Count = 0 Then
            ErrorProvider.SetError(CType(sender, Control), "Eine Spalte muss angehakt sein.")
            e.Cancel = True
        Else
            ErrorProvider.SetError(CType(sender, Control), "")
        End If
    End Sub

    ''' <summary>
    ''' This check and the three prefix checks after it follow the URL pattern: trim, and require
    ''' text only while the matching check box is on.
    ''' </summary>
    Private Sub txbIncomingCallRemovePrefix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbIncomingCallRemovePrefix.Validating
        With CType(sender, TextBox)
            .Text = .Text.Trim

            If .Text.Length = 0 And ckIncomingCallRemovePrefix.Checked Then
                ErrorProvider.SetError(CType(sender, Control), "Präfix fehlt.")
                e.Cancel = True
            Else
                ErrorProvider.SetError(CType(sender, Control), "")
            End If

            If e.Cancel Then
                CType(sender, TextBox).Focus()
            End If
        End With

    End Sub

    Private Sub txbOutgoingCallRemovePrefix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbOutgoingCallRemovePrefix.Validating
        With CType(sender, TextBox)
            .Text = .Text.Trim

            If .Text.Length = 0 And ckOutgoingCallRemovePrefix.Checked Then
                ErrorProvider.SetError(CType(sender, Control), "Präfix fehlt.")
                e.Cancel = True
            Else
                ErrorProvider.SetError(CType(sender, Control), "")
            End If

            If e.Cancel Then
                CType(sender, TextBox).Focus()
            End If
        End With
    End Sub

    Private Sub txbIncomingCallAddPrefix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbIncomingCallAddPrefix.Validating
        With CType(sender, TextBox)
            .Text = .Text.Trim

            If .Text.Length = 0 And ckIncomingCallAddPrefix.Checked Then
                ErrorProvider.SetError(CType(sender, Control), "Präfix fehlt.")
                e.Cancel = True
            Else
                ErrorProvider.SetError(CType(sender, Control), "")
            End If

            If e.Cancel Then
                CType(sender, TextBox).Focus()
            End If
        End With
    End Sub

    Private Sub txbOutgoingCallAddPrefix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbOutgoingCallAddPrefix.Validating
        With CType(sender, TextBox)
            .Text = .Text.Trim

            If .Text.Length = 0 And ckOutgoingCallAddPrefix.Checked Then
                ErrorProvider.SetError(CType(sender, Control), "Präfix fehlt.")
                e.Cancel = True
            Else
                ErrorProvider.SetError(CType(sender, Control), "")
            End If

            If e.Cancel Then
                CType(sender, TextBox).Focus()
            End If
        End With
    End Sub


    ''' <summary>
    ''' The clipboard timer is stopped on every close, including a cancelled one.
    ''' </summary>
    Private Sub FormConfiguration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        TimerClipboard.Enabled = False
        ' A dialog result of Cancel skips all checks, so the form always closes.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        ' Each check receives the closing event's arguments and can only set Cancel to True, never
        ' back to False. A single failed field therefore keeps the form open.
        If optACTRemoteConnectionCustom.Checked Then txbACTRemoteURL_Validating(txbACTRemoteURL, e)
        If ckIncomingCallRemovePrefix.Checked Then txbIncomingCallRemovePrefix_Validating(txbIncomingCallRemovePrefix, e)
        If ckOutgoingCallRemovePrefix.Checked Then txbOutgoingCallRemovePrefix_Validating(txbOutgoingCallRemovePrefix, e)
        If ckIncomingCallAddPrefix.Checked Then txbIncomingCallAddPrefix_Validating(txbIncomingCallAddPrefix, e)
        If ckOutgoingCallAddPrefix.Checked Then txbOutgoingCallAddPrefix_Validating(txbOutgoingCallAddPrefix, e)
        lstCallHistoryColumns_Validating(lstCallHistoryColumns, e)
    End Sub

    ''' <summary>
    ''' Fires both for user clicks and for the SetItemChecked calls in the load and move code.
    ''' </summary>
    Private Sub lstCallHistoryColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCallHistoryColumns.ItemCheck
        m_bColumnsChanged = True
    End Sub

    ''' <summary>
    ''' Moves the selected column one place up and keeps its check state. The check state is read
    ''' first because the inserted copy starts unchecked.
    ''' </summary>
    Private Sub cmdMoveCallHistoryColumnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveCallHistoryColumnUp.Click
        Dim index As Integer
        Dim blnCurrentCheckedState As Boolean

        If lstCallHistoryColumns.SelectedItem Is Nothing Then Exit Sub

        index = lstCallHistoryColumns.SelectedIndex
        blnCurrentCheckedState = lstCallHistoryColumns.GetItemChecked(index)
        If index = 0 Then Exit Sub

        ' The item is inserted above and the old copy, now shifted one place down, is removed. For
        ' example, with index 2 the copy goes to 1, the original moves to 3, and RemoveAt(3)
        ' deletes it.
        lstCallHistoryColumns.Items.Insert(index - 1, lstCallHistoryColumns.SelectedItem)
        lstCallHistoryColumns.Items.RemoveAt(index + 1)
        lstCallHistoryColumns.SelectedIndex = index - 1
        lstCallHistoryColumns.SetItemChecked(index - 1, blnCurrentCheckedState)
        m_bColumnsChanged = True
    End Sub

    ''' <summary>
    ''' Moves the selected column one place down. The last item cannot move, and its check state is
    ''' restored on the new position.
    ''' </summary>
    Private Sub cmdMoveCallHistoryColumnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveCallHistoryColumnDown.Click
        Dim index As Integer
        Dim blnCurrentCheckedState As Boolean

        If lstCallHistoryColumns.SelectedItem Is Nothing Then Exit Sub

        index = lstCallHistoryColumns.SelectedIndex
        blnCurrentCheckedState = lstCallHistoryColumns.GetItemChecked(index)
        If index = lstCallHistoryColumns.Items.Count - 1 Then Exit Sub

        ' The item is inserted two places below because the original still occupies its slot. For
        ' example, with index 1 the copy goes to 3, RemoveAt(1) shifts it to 2, and index 2 is
        ' then selected.
        lstCallHistoryColumns.Items.Insert(index + 2, lstCallHistoryColumns.SelectedItem)
        lstCallHistoryColumns.Items.RemoveAt(index)
        lstCallHistoryColumns.SelectedIndex = index + 1
        lstCallHistoryColumns.SetItemChecked(index + 1, blnCurrentCheckedState)
        m_bColumnsChanged = True
    End Sub

    ''' <summary>
    ''' Selecting the custom connection enables the URL box and starts clipboard polling. Switching
    ''' back to the standard option leaves the timer running, but each tick ignores the clipboard
    ''' while custom is off.
    ''' </summary>
    Private Sub optACTRemoteConnectionCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optACTRemoteConnectionCustom.CheckedChanged
        If optACTRemoteConnectionCustom.Checked Then
            txbACTRemoteURL.Enabled = True
            TimerClipboard.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Disabling the URL box also clears any pending error mark, since an empty URL is allowed with
    ''' the standard connection.
    ''' </summary>
    Private Sub optACTRemoteConnectionStandard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optACTRemoteConnectionStandard.CheckedChanged
        If optACTRemoteConnectionStandard.Checked Then
            txbACTRemoteURL.Enabled = False
            ErrorProvider.SetError(txbACTRemoteURL, "")
        End If
    End Sub

    ''' <summary>
    ''' Polling runs only while the remote tab is visible and the custom option is selected.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        If TabControl.SelectedTab Is tabACTRemote Then
            If optACTRemoteConnectionCustom.Checked Then TimerClipboard.Enabled = True Else TimerClipboard.Enabled = False
        Else
            TimerClipboard.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each tick stops the timer first, so a slow clipboard read cannot overlap the next tick.
    ''' Every path then restarts it, except a successful match, which stops polling.
    ''' </summary>
    Private Sub TimerClipboard_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerClipboard.Tick
        Dim Data As Object
        Dim ClipBoardObject As System.Windows.Forms.IDataObject
        Dim ClipBoardContent As String

        TimerClipboard.Enabled = False

        If optACTRemoteConnectionCustom.Checked Then
            ' Another process can hold the clipboard, so an empty result simply means trying again
            ' on the next tick.
            ClipBoardObject = Clipboard.GetDataObject
            If ClipBoardObject Is Nothing Then
                TimerClipboard.Enabled = True
                Exit Sub
            End If
            ' Passing True for autoConvert also accepts text that is stored in another format and
            ' can be converted to a string.
            Data = ClipBoardObject.GetData("System.String", True)
            If Data Is Nothing Then
                TimerClipboard.Enabled = True
                Exit Sub
            End If

            ClipBoardContent = Data.ToString
            ' Text longer than 256 characters is never taken as a URL.
            If ClipBoardContent.Length > 256 Then
                TimerClipboard.Enabled = True
                Exit Sub
            End If
            If ClipBoardContent.IndexOf("tcp://") = 0 And ClipBoardContent.IndexOf("/SybeVel.ACTRemote") > 0 Then
                ' ok, es scheint, als ob wir es hier mit einem akzeptablen URL zu tun haben
                tabACTRemote.Show()
                ' jetzt spielt es keine Rolle mehr, ob es die Einstellungen des Users verändert... Ich denke, das tut's hier so...
                txbACTRemoteURL.Text = ClipBoardContent
                ' The error provider is used here as a visible notice that the URL was taken from
                ' the clipboard, not as an error.
                ErrorProvider.SetError(txbACTRemoteURL, "Wurde aktualisiert!")
                TimerClipboard.Enabled = False
                Exit Sub
            Else
                TimerClipboard.Enabled = True
                Exit Sub
            End If
        End If
        TimerClipboard.Enabled = True
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TabControl.SelectedTab = TabControl.TabPages(ConfigurationTab.PopUp)
    End Sub

    ''' <summary>
    ''' Überprüft, ob wir unter 10 Datenquellen sind. Wenn ja, erlauben wir das Hinzufügen
    ''' einer neuen Quelle. Ansonsten ist die Anzahl der Datenquellen auf 10 beschränkt
    ''' </summary>
    Private Sub CheckDataSourceCount()
        ' Called after loading, adding and removing, so the add button reflects the current row
        ' count. Ten rows disable it.
        If lvDataSources.Items.Count >= 10 Then
            cmdAddDataSource.Enabled = False
        Else
            cmdAddDataSource.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Dimensioniert die Spalten des Listviews automatisch so, dass die Inhalte sichtbar sind
    ''' </summary>
    Private Sub AutoSizeListViewColumns()
        ' For each column, the width is set to -1 (size to the longest item) as soon as one row's
        ' text is longer than the header text. Columns whose content is never longer keep their
        ' width. The Try skips rows with fewer subitems than columns.
        Dim Column As Integer
        Dim Row As Integer
        With lvDataSources
            For Column = 0 To .Columns.Count - 1
                For Row = 0 To .Items.Count - 1
                    Try
                        If .Items(Row).SubItems(Column).Text.Length > .Columns(Column).Text.Length Then
                            .Columns(Column).Width = -1
                            Exit For
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Opens up to two logs in Notepad: the TAPI log named by g_Tapi, and errorlog.txt under the
    ''' application-data folder, company name and product name. Both can open in one click, and the
    ''' not-found message appears only when neither file exists.
    ''' </summary>
    Private Sub cmdOpenLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenLogFile.Click
        Dim ProcessStart As ProcessStartInfo
        Dim sFilePath As String
        Dim bFileExist As Boolean
        Dim ex As Exception

        ProcessStart = New ProcessStartInfo
        bFileExist = False

        ' This first start sits outside any Try, so a failure here is not caught by the handler
        ' below.
        If IO.File.Exists(ModuleMain.g_Tapi.LogFile) Then
            With ProcessStart
                .FileName = "Notepad.exe"
                .Arguments = ModuleMain.g_Tapi.LogFile
                .WindowStyle = ProcessWindowStyle.Normal
                If .Arguments.Length = 0 Then
                    MsgBox(TipTapConfigurationRes.CantFindLogFile)
                    Exit Sub
                End If
            End With
            Process.Start(ProcessStart)
            bFileExist = True
        End If

        ' The same path is built in cmdDeleteLogFile_Click. Both handlers must be changed together
        ' if the location changes.
        sFilePath = IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), Application.CompanyName)
        sFilePath = IO.Path.Combine(sFilePath, Application.ProductName)
        sFilePath = IO.Path.Combine(sFilePath, "errorlog.txt")

        Try
            If IO.File.Exists(sFilePath) Then
                With ProcessStart
                    .FileName = "Notepad.exe"
                    .Arguments = sFilePath
                    .WindowStyle = ProcessWindowStyle.Normal
                End With
                Process.Start(ProcessStart)
                bFileExist = True
            End If
        Catch ex
            MsgBox(ex.Message)
        End Try

        If Not bFileExist Then
            MsgBox(TipTapConfigurationRes.CantFindLogFile)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the same two files that cmdOpenLogFile_Click opens. Any exception shows its message
    ''' and leaves the handler, so a failure on the TAPI log skips the error log.
    ''' </summary>
    Private Sub cmdDeleteLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteLogFile.Click
        Dim bFileDeleted As Boolean
        Dim sFilePath As String

        bFileDeleted = False
        sFilePath = ModuleMain.g_Tapi.LogFile
        Try
            ' An empty or missing TAPI log path is skipped silently rather than treated as an
            ' error.
            If Not String.IsNullOrEmpty(sFilePath) Then
                If IO.File.Exists(sFilePath) Then
                    IO.File.Delete(sFilePath)
                    bFileDeleted = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        sFilePath = IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), Application.CompanyName)
        sFilePath = IO.Path.Combine(sFilePath, Application.ProductName)
        sFilePath = IO.Path.Combine(sFilePath, "errorlog.txt")

        Try
            If IO.File.Exists(sFilePath) Then
                IO.File.Delete(sFilePath)
                bFileDeleted = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' One deleted file is enough for the success message.
        If bFileDeleted Then
            MsgBox(TipTapConfigurationRes.LogFilesDeleted)
        Else
            MsgBox(TipTapConfigurationRes.CantFindLogFile)
        End If
    End Sub

    ''' <summary>
    ''' Leaving the combo enabled state to this handler is fine on load too, because the stored text
    ''' and the check box are read independently when the form is written back.
    ''' </summary>
    Private Sub ckRemoveOldCalls_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckRemoveOldCalls.CheckedChanged
        cbxRemoveOldCalls.Enabled = ckRemoveOldCalls.Checked
    End Sub

    ''' <summary>
    ''' The selected text may be the no-driver placeholder. Any failure is reported through the
    ''' manager's error state rather than by an exception.
    ''' </summary>
    Private Sub cmdShowTAPIInfos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowTAPIInfos.Click
        ModuleMain.g_Tapi.ShowInfos(cbxTAPIDevice.SelectedItem.ToString())
        If ModuleMain.g_Tapi.HasAnError Then
            MsgBox(ModuleMain.g_Tapi.ErrorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Both popup handlers compute the same expression, so the result does not depend on which box
    ''' changed last.
    ''' </summary>
    Private Sub ckPopupPopupOnOutgoingCalls_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckPopupPopupOnOutgoingCalls.CheckedChanged
        ckPopupShowInACTAutomatic.Enabled = ckPopupPopupOnOutgoingCalls.Checked Or ckPopupPopupOnIncomingCall.Checked
    End Sub

    Private Sub ckPopupPopupOnIncomingCall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckPopupPopupOnIncomingCall.CheckedChanged
        ckPopupShowInACTAutomatic.Enabled = ckPopupPopupOnOutgoingCalls.Checked Or ckPopupPopupOnIncomingCall.Checked
    End Sub

    ''' <summary>
    ''' Mirrors the Enabled states set during loading, so the label and the prefix box follow the
    ''' check box while the dialog is open.
    ''' </summary>
    Private Sub ckUseOwnDialSettings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckUseOwnDialSettings.CheckedChanged
        lbDialPrefix.Enabled = ckUseOwnDialSettings.Checked
        txbDialPrefix.Enabled = ckUseOwnDialSettings.Checked
    End Sub

#End Region

End Class
End Namespace
