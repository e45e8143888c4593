' Command handlers of the main form connect the call history and search cache list views to the
' telephony objects (m_Tapi, g_Tapi) and to the ACT! wrapper returned by TryGetACTApplication.
' Several ACT commands share one shape: show a wait cursor and status text, often pause
' TimerCallPuffer, get the ACT application, check its database, run the action, and then restore
' cursor, status and timer at a Do_Exit label. A selected row becomes a CallHistoryItem through
' the Guid kept in its ListViewItem Tag, which is looked up in g_CallHistory or g_CallSearch
' depending on which list view holds the row. Helpers at the end set toolbar images, choose the
' focused list view and rebuild the copy context menu from the columns of the selected row.
Imports System.Runtime.InteropServices
Imports TipTap.Configuration.Settings
Imports TipTap.ACTSizedContacts

Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

#Region "   Falls man ohne aktiven Call TAPI-Funktion anwendet"
    ''' <summary>
    ''' Removes a single history entry. A Nothing item does nothing, and the count panels are
    ''' refreshed after every removal attempt.
    ''' </summary>
    Private Sub DoCommandDeleteCallItem(ByVal oCallItem As CallHistoryItem)
        '#####################################################################
        'Wenn keine TAPI_Infos mehr in der Liste sind
        'soll das Delete unmöglich werden
        '#####################################################################
        If oCallItem Is Nothing Then Return

        ' Removal goes by the item's CallID and not by the object reference.
        g_CallHistory.RemoveHistoryItem(oCallItem.CallID)
        ' g_CallHistory reports failures through HasAnError and ErrorMessage, not through
        ' exceptions, so the message is shown and the method carries on.
        If g_CallHistory.HasAnError Then
            MsgBox(GlobalRes.ErrorWhileRemovingCallItem & vbCrLf & g_CallHistory.ErrorMessage, _
                    MsgBoxStyle.Exclamation)
        End If
        ' Runs whether or not the removal reported an error, so the panels match the current
        ' history.
        UpdateCountPanels()
    End Sub
#End Region

#Region "   Command - Call History"
    ''' <summary>
    ''' Opens ACT! on the record that the item points to. RecordID is parsed as a Guid, so a
    ''' malformed ID throws inside the Try block and is shown by the Catch handler. The record type
    ''' decides whether a contact, company or group list is built.
    ''' </summary>
    Private Sub DoCommandShowACTRecord(ByVal oCallItem As CallHistoryItem)

        Dim oACTApplication As ACTApplication = Nothing

        ' Set for the length of the command and cleared after the Try block on the normal path.
        m_bIgnoreEnter = True
        Try
            PrintStatus(GlobalRes.txtACTShowEntityInAct, False)
            Cursor = Cursors.WaitCursor

            '### Guid holen
            Dim oGuid() As Guid
            ' The ACT list methods take an array of Guids, so the single record ID goes into a
            ' one-element array.
            ReDim oGuid(0)
            oGuid(0) = New Guid(oCallItem.RecordID)

            '### ACT! starten
            If Not TryGetACTApplication(oACTApplication) Then GoTo Do_Exit
            ' If either the application lookup or the database check fails, control jumps to
            ' Do_Exit, where the cursor and status line are reset.
            If Not CheckACTDatabase(oACTApplication, _
                                    oCallItem, _
                                    GlobalRes.msgShouldTryShowACTRecord) Then GoTo Do_Exit

            '### zum vorhandenen Record in ACT! springen
            Select Case oCallItem.RecordType
                ' Primary and secondary contacts both open as a contact list. The view moves to
                ' the contact detail view only when building the list reported no error.
                Case CallHistoryItemTypes.ACTContact, CallHistoryItemTypes.ACTSecondaryContact
                    PrintStatus(".", True)
                    oACTApplication.CreateContactList(oGuid)
                    If Not oACTApplication.HasAnError Then
                        PrintStatus(".", True)
                        oACTApplication.ChangeCurrentView(ViewType.ContactDetailView)
                    End If
                ' Companies and groups only get a list built, with no change of view. Any other
                ' record type makes no ACT call.
                Case CallHistoryItemTypes.ACTCompany
                    PrintStatus(".", True)
                    oACTApplication.CreateCompanyList(oGuid)
                Case CallHistoryItemTypes.ACTGroup
                    PrintStatus(".", True)
                    oACTApplication.CreateGroupList(oGuid)
            End Select
            ' A single error check covers whichever branch ran.
            If oACTApplication.HasAnError Then oACTApplication.ShowError()
        Catch oError As Exception
            ' Shows the full exception text, for example from a RecordID that is not a valid Guid.
            MsgBox(oError.ToString)
        End Try

        m_bIgnoreEnter = False
' Reached by the normal path and by every GoTo Do_Exit.
Do_Exit:
        Cursor = Cursors.Default
        PrintStatus(String.Empty, False)
    End Sub
    ''' <summary>
    ''' Deletes history entries older than AgeInDays. Order matters: the buffer timer stops, TAPI is
    ''' switched off and m_bIsDataOperationActive is raised before the removal. Afterwards the flag
    ''' is cleared, TAPI comes back on and the search display is reset.
    ''' </summary>
    Private Sub DoCommandDeleteOldCallItems(ByVal AgeInDays As Integer)
        Cursor = Cursors.WaitCursor
        PrintStatus(GlobalRes.txtDeletingItems, False)
        TimerCallPuffer.Enabled = False

        '### Ganz radikal TAPI-Betrieb einstellen
        DoCommandDectivateTAPI()
        ' The flag is True only while RemoveOldHistoryItems runs.
        m_bIsDataOperationActive = True
        ' A failed removal is only reported. TAPI and the timer are still restored afterwards.
        g_CallHistory.RemoveOldHistoryItems(AgeInDays)
        If g_CallHistory.HasAnError Then
            MsgBox(GlobalRes.ErrorWhileRemovingCallItem & vbCrLf & g_CallHistory.ErrorMessage, MsgBoxStyle.Exclamation)
        End If

        '### TAPI wieder einschalten
        m_bIsDataOperationActive = False
        DoCommandActivateTAPI()


        PrintStatus(String.Empty, False)
        Cursor = Cursors.Default
        ' The search results, the description box and the calling-number panel are emptied after
        ' the purge.
        lvCallSearch.Items.Clear()
        txbDescription.Text = String.Empty
        SetPanelCallingNumbers(String.Empty)
        ' The timer is switched back on whatever its state was before the command.
        TimerCallPuffer.Enabled = True
        UpdateCountPanels()
    End Sub
    ''' <summary>
    ''' Records a contact history carrying the call duration. Only CallHistoryItemTypes.ACTContact
    ''' is handled, so secondary contacts, companies and groups fall through and nothing happens.
    ''' </summary>
    Private Sub DoCommandRecordACTHistory(ByVal oCallItem As CallHistoryItem)

        Dim oACTApplication As ACTApplication = Nothing

        If oCallItem Is Nothing Then Exit Sub

        Select Case oCallItem.RecordType
            Case CallHistoryItemTypes.ACTContact
                If Not TryGetACTApplication(oACTApplication) Then Exit Sub
                Dim oGuid As New Guid(oCallItem.RecordID)

                oACTApplication.RecordContactHistory(oGuid, oCallItem.Duration)

                If oACTApplication.HasAnError Then
                    MsgBox(oACTApplication.ErrorMessage, MsgBoxStyle.OkOnly)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Creates an ACT history entry from two items, which may be the same object.
    ''' oCallItemWithACTData supplies the record (RecordType, RecordID, RecordName, RecordLocation).
    ''' oCallItemWithCallData supplies state, dates, duration, description and RecordFlag. A dialog
    ''' is filled with the recordable history types, and only a confirmed dialog writes the history
    ''' and marks the call item.
    ''' </summary>
    Private Sub DoCommandCreateACTHistory(ByVal oCallItemWithACTData As CallHistoryItem, _
                                          ByVal oCallItemWithCallData As CallHistoryItem)

        Dim oFormCreateACTHistory As FormCreateACTHistory = Nothing
        Dim oACTApplication As ACTApplication = Nothing
        Dim oGuid As Guid
        Dim nHistoryCount As Integer
        Dim nCount As Integer
        Dim ActType As SystemHistoryType
        Dim sActivityName As String
        Dim nActivityID As Integer
        Dim nHistoryID As Integer
        Dim asRegardings() As String
        Dim sHistoryName As String

        If oCallItemWithACTData Is Nothing Then Exit Sub
        If oCallItemWithCallData Is Nothing Then Exit Sub

        m_bIgnoreEnter = True

        '### Bewusstseinsanforderung
        If oCallItemWithCallData.RecordFlag Then
            ' RecordFlag marks a call for which a history was already written. The user may still
            ' create another one; answering No goes to Do_Exit.
            If MsgBox(GlobalRes.msgACTHistoryAlreadyCreated & vbCrLf _
                     & GlobalRes.msgShouldTryCreateHistory, _
                     MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                GoTo Do_Exit
            End If
        End If

        ' DoEvents lets the wait cursor and status text paint before the history-type enumeration,
        ' which may take a while.
        Cursor = Cursors.WaitCursor
        PrintStatus(GlobalRes.txtCreateACTHistory, False)
        TimerCallPuffer.Enabled = False
        Application.DoEvents()

        'Wenn EndDate leer ist soll StartDate verwendet werden
        If oCallItemWithCallData.CallEndDate = g_dZeroDate Then oCallItemWithCallData.CallEndDate = oCallItemWithCallData.CallStartDate

        ' Only ACT contacts get a history. Other record types reach Do_Exit without any message.
        Select Case oCallItemWithACTData.RecordType
            Case CallHistoryItemTypes.ACTContact
                If Not TryGetACTApplication(oACTApplication) Then GoTo Do_Exit
                If Not CheckACTDatabase(oACTApplication, _
                                        oCallItemWithACTData, _
                                        GlobalRes.msgShouldTryCreateHistory) Then GoTo Do_Exit
                oGuid = New Guid(oCallItemWithACTData.RecordID)
                ' Maps the call state to the history type the dialog preselects. Completed maps to
                ' CallCompleted and Attempted to CallAttempted. Received, Ignored and every other
                ' state map to CallReceived, so an ignored call opens with CallReceived chosen.
                Select Case oCallItemWithCallData.CallState
                    Case CallHistoryItemStates.Call_Completed
                        ActType = SystemHistoryType.CallCompleted
                    Case CallHistoryItemStates.Call_Attempted
                        ActType = SystemHistoryType.CallAttempted
                    Case CallHistoryItemStates.Call_Received
                        ActType = SystemHistoryType.CallReceived
                    Case CallHistoryItemStates.Call_Ignored
                        ActType = SystemHistoryType.CallReceived
                    Case Else
                        ActType = SystemHistoryType.CallReceived
                End Select

                ' The form is created only on this path, and Do_Exit disposes it whenever it
                ' exists, including after an early exit from the loop.
                oFormCreateACTHistory = New FormCreateACTHistory

                With oFormCreateACTHistory
                    .lbBanner.Text = oCallItemWithACTData.RecordName & vbCrLf _
                                    & oCallItemWithACTData.RecordLocation
                    .txbDetails.Text = oCallItemWithCallData.RecordDescription

                    ' History types are read by index from 0 to the count minus one. With a count
                    ' of 0 the loop is skipped and the combo boxes are set up with no types.
                    nHistoryCount = oACTApplication.GetHistoryTypesCount
                    sActivityName = String.Empty
                    sHistoryName = String.Empty
                    asRegardings = Nothing
                    For nCount = 0 To nHistoryCount - 1
                        ' The progress text changes only on every seventh index. For 20 types it
                        ' shows (1/20), (8/20) and (15/20).
                        If nCount Mod 7 = 0 Then
                            PrintStatus(GlobalRes.txtCreateACTHistory & String.Format(" ({0}/{1})", nCount + 1, nHistoryCount), False)
                        End If
                        ' A type is added only if it is user-recordable, its activity name is
                        ' non-empty and TryGetActivityHistoryType succeeds. Because And does not
                        ' short-circuit, both checks are evaluated for every index.
                        If oACTApplication.IsHistoryTypeUserRecordable(nCount) And _
                           (oACTApplication.GetHistoryTypeActivityName(nCount)).Length > 0 Then
                            If oACTApplication.TryGetActivityHistoryType(nCount, _
                                                                         sActivityName, _
                                                                         nActivityID, _
                                                                         sHistoryName, _
                                                                         nHistoryID, _
                                                                         asRegardings) Then
                                .AddActivityHistoryType(sActivityName, nActivityID, sHistoryName, nHistoryID, asRegardings)
                            End If
                        End If
                        ' An error at any index stops the whole command. The GoTo leaves the With
                        ' block, and the form is still disposed at Do_Exit.
                        If oACTApplication.HasAnError Then
                            MsgBox(oACTApplication.ErrorMessage, MsgBoxStyle.OkOnly)
                            GoTo Do_Exit
                        End If
                    Next
                    ' The combo boxes are set up after all types were added, so the preselected
                    ' ActType can be found among them.
                    .InitComboboxes(ActType)
                    .txbDate.Text = oCallItemWithCallData.CallStartDate.ToString
                    .txbDuration.Text = oCallItemWithCallData.Duration.ToString
                    .cbxRegarding.Focus()
                    PrintStatus(GlobalRes.txtCreateACTHistory, False)

                    ' Modal. The code below reads DialogResult and the edited controls only after
                    ' the dialog closes.
                    .ShowDialog()

                    '### Wenn OK geklickt wurde dann auch antrichten
                    If .DialogResult = Windows.Forms.DialogResult.OK Then
                        'Ich brauche CallEndDate sonst kommt es bei der Duration zu beim ACTHistory zu einem Versatz von 1 Tag ??
                        oACTApplication.CreateContactHistory(oGuid, _
                                                             .GetSelectedHistoryID, _
                                                             oCallItemWithCallData.CallStartDate, _
                                                             oCallItemWithCallData.CallEndDate, _
                                                             .cbxRegarding.Text, _
                                                             .txbDetails.Text)
                        ' RecordFlag is set and saved only when ACT reported no error, so a failed
                        ' write leaves the call unmarked.
                        If Not oACTApplication.HasAnError Then
                            oCallItemWithCallData.RecordFlag = True
                            g_CallHistory.UpdateHistoryItem(oCallItemWithCallData, True)
                        End If
                    End If
                End With

                ' Reports an error from CreateContactHistory. Errors raised during enumeration
                ' have already left through Do_Exit.
                If oACTApplication.HasAnError Then
                    MsgBox(oACTApplication.ErrorMessage, MsgBoxStyle.OkOnly)
                End If
        End Select

' Shared cleanup. The buffer timer is switched back on here on every path, including a No to the
' confirmation.
Do_Exit:
        If oFormCreateACTHistory IsNot Nothing Then oFormCreateACTHistory.Dispose()
        Cursor = Cursors.Default
        PrintStatus(String.Empty, False)
        TimerCallPuffer.Enabled = True
    End Sub
#End Region

#Region "   Command - Search Cache"
    ''' <summary>
    ''' Shows the numbers of whatever contact ACT! has open. If ACT! is not in the contact detail
    ''' view, it is switched there first, so GetCurrentGUID returns a contact ID. The prior timer
    ''' state is saved and restored. The inner call saves the already-disabled state and restores
    ''' False, and this method then restores the original state.
    ''' </summary>
    Private Sub DoCommandShowNumbersOfCurrentACTContact()

        Dim oACTApplication As ACTApplication = Nothing

        Cursor = Cursors.WaitCursor
        Dim bTimerCallPufferEnabled As Boolean = TimerCallPuffer.Enabled
        TimerCallPuffer.Enabled = False
        PrintStatus(GlobalRes.txtGettingCurrentACTContact, False)

        If Not TryGetACTApplication(oACTApplication) Then GoTo Do_Exit
        'Sollte einen Fehler produzieren wenn kein ACT!Contact akriv

        Dim sCurrentContactGUID As String = String.Empty
        If oACTApplication.CurrentView = ViewType.ContactDetailView Then
            sCurrentContactGUID = oACTApplication.GetCurrentGUID
        Else
            oACTApplication.ChangeCurrentView(ViewType.ContactDetailView)
            sCurrentContactGUID = oACTApplication.GetCurrentGUID
        End If

        ' One check covers both the view change and the GUID read. An empty GUID passed on is
        ' rejected by the callee.
        If oACTApplication.HasAnError Then
            oACTApplication.ShowError()
        Else
            DoCommandShowNumbersOfACTContact(sCurrentContactGUID)
        End If


Do_Exit:
        Cursor = Cursors.Default
        PrintStatus(String.Empty, False)
        TimerCallPuffer.Enabled = bTimerCallPufferEnabled
    End Sub
    ''' <summary>
    ''' Lists the cached search entries of one ACT contact. The data-source key is "ACT!, server,
    ''' database"; for server SRV1 and database Sales it is "ACT!, SRV1, Sales". A configured source
    ''' has its cache entry refreshed when the contact was edited after the cache was created, and
    ''' then up to three display passes are tried. An unconfigured source makes the user decide
    ''' whether to open the cache configuration.
    ''' </summary>
    Private Sub DoCommandShowNumbersOfACTContact(ByVal sContactID As String)

        Dim oACTApplication As ACTApplication = Nothing
        Dim oEditDate As Date

        Cursor = Cursors.WaitCursor
        Dim bIsListSelected As Boolean
        Dim bTimerCallPufferEnabled As Boolean = TimerCallPuffer.Enabled
        TimerCallPuffer.Enabled = False
        Dim sRecordID As String = sContactID
        Dim nLoopCount As Integer
        Dim sACTCurrentDB As String
        Dim sACTServer As String
        Dim sHashKey As String

        If Not TryGetACTApplication(oACTApplication) Then GoTo Do_Exit

        sACTServer = oACTApplication.CurrentServer
        If oACTApplication.HasAnError Then
            oACTApplication.ShowError()
            GoTo Do_Exit
        End If
        sACTCurrentDB = oACTApplication.CurrentDatabase
        If oACTApplication.HasAnError Then
            oACTApplication.ShowError()
            GoTo Do_Exit
        End If
        ' Or evaluates all three checks. Any empty server, database or record ID ends the command
        ' quietly through Do_Exit.
        If String.IsNullOrEmpty(sACTCurrentDB) Or _
           String.IsNullOrEmpty(sACTServer) Or _
           String.IsNullOrEmpty(sRecordID) Then GoTo Do_Exit    'damit die Suche oder was immer nicht vollständig durchgeführt wird

        '### Der Hashkey kann nun wieder daraus konstruiert werden :
        sHashKey = String.Format("{0}, {1}, {2}", "ACT!", sACTServer, sACTCurrentDB)
        ' The same key form must be used wherever DataSourceList entries are created, or the
        ' lookup misses.
        If g_Configuration.DataSourceList.Contains(sHashKey) Then
            ' If the edit date cannot be read, the ACT error is shown and no search runs.
            If oACTApplication.TryGetEditDate(sContactID, oEditDate) Then
                ' The cache is refreshed only when the contact changed after
                ' g_CallSearch.CreateDate; otherwise the cached data is shown as is.
                If oEditDate > g_CallSearch.CreateDate Then
                    If Not g_CallSearch.TryUpdateACTData(sHashKey, _
                                                         sACTServer, _
                                                         sACTCurrentDB, _
                                                         g_Configuration.DataSourceList.Item(sHashKey).Tag, _
                                                         sContactID, _
                                                         CallHistoryItemTypes.ACTContact) Then
                        g_CallSearch.ShowError()
                        GoTo Do_Exit
                    End If
                    UpdateCountPanels()
                End If

                '### Treffer zählen
                nLoopCount = 0
                ' Each pass shows the records and stops at the first pass that has rows, selecting
                ' the first row. An empty result refreshes the contact's cache data and tries
                ' again. nLoopCount > 2 stops the loop after the third pass, and a failed refresh
                ' leaves it at once.
                Do

                    Cursor = Cursors.WaitCursor
                    g_CallSearch.ShowACTRecordsInListView(sRecordID)
                    ' The group box caption shows the filter that ShowACTRecordsInListView
                    ' applied.
                    grpOtherCalls.Text = g_CallSearch.CurrentFilterDescription

                    nLoopCount += 1
                    If lvCallSearch.Items.Count > 0 Then
                        'lange enttäuschende Suche :-)
                        lvCallSearch.Focus()
                        lvCallSearch.Items(0).Selected = True
                        bIsListSelected = True
                    Else
                        'Try removing the cached data in the SearchCache and get a fresh copy
                        If Not g_CallSearch.TryUpdateACTData(sHashKey, _
                                                             sACTServer, _
                                                             sACTCurrentDB, _
                                                             g_Configuration.DataSourceList.Item(sHashKey).Tag, _
                                                             sContactID, _
                                                             CallHistoryItemTypes.ACTContact) Then

                            g_CallSearch.ShowError()
                            Exit Do
                        End If

                        bIsListSelected = False
                    End If
                Loop Until bIsListSelected Or nLoopCount > 2
            Else
                oACTApplication.ShowError()
            End If
        Else
            ' The message is formatted with the database and then the server as its two arguments.
            If MsgBox(String.Format(GlobalRes.msgACTDatabaseNotInTheConfiguartionOfTipTap _
                                     , sACTCurrentDB _
                                     , sACTServer) _
                      & vbCrLf & GlobalRes.msgDoYouWantToAddThisACTDatabaseInTheCacheConfiguration _
                      , MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                Cursor = Cursors.Default
                PrintStatus(String.Empty, False)
                TimerCallPuffer.Enabled = bTimerCallPufferEnabled

                ' Set only when the user answers Yes. The flag is the only effect here; the
                ' configuration itself is not opened in this method.
                m_bShowConfigurationSearchCache = True
            End If
        End If

Do_Exit:
        Cursor = Cursors.Default
        PrintStatus(String.Empty, False)
        TimerCallPuffer.Enabled = bTimerCallPufferEnabled

    End Sub
#End Region

#Region "   Command - Call"
    ''' <summary>
    ''' Acts on the selected call history row. Outgoing-pending or connected calls are dropped, and
    ''' a Disconnected copy with the same CallID is queued in m_CallBuffer so the buffered
    ''' processing sees the end of the call. New incoming calls are answered. Other states do
    ''' nothing.
    ''' </summary>
    Public Sub DoCommandAnswerOrDropCall()
        Dim oItem As CallHistoryItem

        oItem = GetSelectedCallItem(lvCallHistory)
        If oItem Is Nothing Then Return

        Select Case oItem.CallState
            Case CallHistoryItemStates.NewOutgoing, _
                 CallHistoryItemStates.Connected
                'auflegen
                m_Tapi.DropCall(oItem)
                If m_Tapi.HasAnError Then MsgBox(m_Tapi.ErrorMessage, MsgBoxStyle.OkOnly)

                'DisconnectTime ergänzen
                Dim oDisconnectItem As New CallHistoryItem
                ' CallStartDate of this synthetic item holds the moment of the drop, and
                ' CallEndDate is left at g_dZeroDate. CallState is assigned twice and ends as
                ' Disconnected.
                With oDisconnectItem
                    .CallID = oItem.CallID
                    .CallNumber = String.Copy(oItem.CallNumber)
                    .CallStartDate = Now
                    .CallEndDate = g_dZeroDate
                    .CallState = oItem.CallState
                    .CallAddress = String.Copy(oItem.CallAddress)
                    .CallDirection = oItem.CallDirection
                    .CallState = CallHistoryItemStates.Disconnected
                End With
                ' Queued even when DropCall reported an error; that error has already been shown
                ' by then.
                m_CallBuffer.Add(oDisconnectItem)

                UpdateCountPanels()
            Case CallHistoryItemStates.NewIncoming
                'abnehmen
                m_Tapi.AnswerCall(oItem)
                If m_Tapi.HasAnError Then MsgBox(m_Tapi.ErrorMessage, MsgBoxStyle.OkOnly)
        End Select

    End Sub
    ''' <summary>
    ''' Toggles hold on the selected call, and only for the Connected and OnHold states. The button
    ''' image and tooltip change even if TAPI reported an error. After a hold it shows image 10 with
    ''' Call_Hold, and after an unhold image 11 with Call_Unhold.
    ''' </summary>
    Public Sub DoCommandHoldOrUnHoldCall()
        Dim oItem As CallHistoryItem

        oItem = GetSelectedCallItem(lvCallHistory)
        If oItem Is Nothing Then Return

        Select Case oItem.CallState
            Case CallHistoryItemStates.Connected
                m_Tapi.HoldCall(oItem)
                If m_Tapi.HasAnError Then MsgBox(m_Tapi.ErrorMessage, MsgBoxStyle.OkOnly)
                tsbHoldOrUnholdCall.ImageIndex = 10
                tsbHoldOrUnholdCall.ToolTipText = GlobalRes.Call_Hold
            Case CallHistoryItemStates.OnHold
                m_Tapi.UnHoldCall(oItem)
                If m_Tapi.HasAnError Then MsgBox(m_Tapi.ErrorMessage, MsgBoxStyle.OkOnly)
                tsbHoldOrUnholdCall.ImageIndex = 11
                tsbHoldOrUnholdCall.ToolTipText = GlobalRes.Call_Unhold
        End Select

    End Sub
#End Region

#Region "   Command - Main"
    ''' <summary>
    ''' Shows the info dialog modally and disposes it afterwards. m_bIgnoreEnter is set here and not
    ''' cleared by this method.
    ''' </summary>
    Private Sub DoCommandShowInfo()
        Dim oInfo As FormInfo

        m_bIgnoreEnter = True
        oInfo = New FormInfo
        oInfo.ShowDialog()
        oInfo.Dispose()
        oInfo = Nothing
    End Sub
    Private Sub DoCommandUpdateDurations()
        ' Does nothing while g_CallHistory is Nothing.
        If Not (g_CallHistory Is Nothing) Then g_CallHistory.UpdateDurationsInListview()
    End Sub
    ''' <summary>
    ''' Only indexes 0 to 9 that also lie inside SpeedDialList are dialled. With 5 entries, index 7
    ''' is ignored; with 12 entries, index 10 is ignored as well.
    ''' </summary>
    Private Sub DoCommandSpeedDial(ByVal lSpeedDialNumber As Integer)
        '########################################################################################################
        'Die Funktion wählt eine Nummer aus dem Speed-Dial
        'Die Funktion wird ausgehend von einer Menuchoice sowie einem Tool-Button aufgerufen
        '########################################################################################################

        If g_Configuration.SpeedDialList.Count > 0 _
           AndAlso _
           (lSpeedDialNumber >= 0 And _
           lSpeedDialNumber < g_Configuration.SpeedDialList.Count And _
           lSpeedDialNumber <= 9) _
           Then
            ' Calls the SpeedDialItem overload, which filters out empty numbers.
            DoCommandSpeedDial(g_Configuration.SpeedDialList(lSpeedDialNumber))
        End If
    End Sub
    Private Sub DoCommandSpeedDial(ByVal oSpeedDial As SpeedDialItem)
        ' In Visual Basic a Nothing string compares equal to String.Empty, so entries with no
        ' number are skipped too.
        If Not oSpeedDial.Number = String.Empty Then
            DoCommandCallNumber(oSpeedDial.Number)
        End If
    End Sub
    ''' <summary>
    ''' Picks the TAPI action from the selected call. A connected call on a line that can
    ''' blind-transfer is transferred to sNumber. A pending outgoing call gets sNumber as DTMF
    ''' digits. Anything else, including a connected call that cannot be transferred or no selection
    ''' at all, places a new call.
    ''' </summary>
    Private Sub DoCommandCallNumber(ByVal sNumber As String)

        Dim oCallItem As CallHistoryItem

        oCallItem = GetSelectedCallItem(lvCallHistory)
        If Not (oCallItem Is Nothing) Then
            If oCallItem.CallState = CallHistoryItemStates.Connected _
               And g_Tapi.CanBlindTransferCall Then
                '#####################################################################
                'Wenn eine Verbindung offen ist dann soll 
                'auf den anderen kanal übergeleitet werden
                '#####################################################################
                g_Tapi.BlindTransferCall(oCallItem, sNumber)

            ElseIf oCallItem.CallState = CallHistoryItemStates.NewOutgoing Then
                g_Tapi.DialDTMFDigits(oCallItem, sNumber)
            Else
                g_Tapi.CallNumber(sNumber)
            End If

        Else
            g_Tapi.CallNumber(sNumber)
        End If
    End Sub
    ''' <summary>
    ''' Works like DoCommandCallNumber, but first cleans a link-style number. Only new calls pass
    ''' through m_NumberAnalyzer and GetParsedNumberForCall; transfers and DTMF use the cleaned text
    ''' unchanged.
    ''' </summary>
    Private Sub DoCommandCallNumberWithPrefix(ByVal sNumber As String)
        Dim oCallItem As CallHistoryItem

        '### Der Outlook Codierung entfernen
        'Calling number
        If sNumber.ToLower.IndexOf("tel:") = 0 And sNumber.Length > 4 Then
            ' "tel:" is stripped only as a case-insensitive prefix followed by more text.
            ' "TEL:+49%2030%20123" becomes "+49%2030%20123" here and then "+4930123" after the %20
            ' removal.
            sNumber = sNumber.Substring(4)
        End If
        If sNumber.IndexOf("%20") >= 0 Then
            sNumber = sNumber.Replace("%20", "")
        End If
        sNumber = sNumber.Trim

        oCallItem = GetSelectedCallItem(lvCallHistory)
        If Not (oCallItem Is Nothing) Then
            If oCallItem.CallState = CallHistoryItemStates.Connected _
               And g_Tapi.CanBlindTransferCall Then
                '#####################################################################
                'Wenn eine Verbindung offen ist dann soll 
                'auf den anderen kanal übergeleitet werden
                '#####################################################################
                g_Tapi.BlindTransferCall(oCallItem, sNumber)

            ElseIf oCallItem.CallState = CallHistoryItemStates.NewOutgoing Then
                g_Tapi.DialDTMFDigits(oCallItem, sNumber)
            Else
                ' The number is rebuilt from the analyzer's area and local codes, with the country
                ' code passed separately, before dialling.
                m_NumberAnalyzer.Analyze(sNumber)
                sNumber = g_Tapi.GetParsedNumberForCall(m_NumberAnalyzer.AreaCode & m_NumberAnalyzer.LocalCode, m_NumberAnalyzer.CountryCode)

                g_Tapi.CallNumber(sNumber)
            End If
        Else
            m_NumberAnalyzer.Analyze(sNumber)
            sNumber = g_Tapi.GetParsedNumberForCall(m_NumberAnalyzer.AreaCode & m_NumberAnalyzer.LocalCode, m_NumberAnalyzer.CountryCode)

            g_Tapi.CallNumber(sNumber)
        End If
    End Sub
#End Region

#Region "   Command - Context Menu and Toolbar"
    ''' <summary>
    ''' Needs a focused list view with a selected row. The copy menu is rebuilt for that row and
    ''' opened at the row's position inside the list view.
    ''' </summary>
    Private Sub DoCommandShowContextMenuCopy()

        '########################################################################################################
        'Die Funktion sorgt für die Auflistung der Items in den Unter-ToolstripMenuItems
        'und wird ausgehend von lvCallHistory KeyPress den ToolstripItems aufgerufen
        '########################################################################################################
        Dim oListview As System.Windows.Forms.ListView
        Dim oListviewItem As System.Windows.Forms.ListViewItem

        oListview = GetCurrentListView()
        If oListview Is Nothing Then Exit Sub

        oListviewItem = GetSelectedItem(oListview)
        If oListviewItem Is Nothing Then Exit Sub

        RefreshCopyMenuItems(ContextMenuStripCopyMenu.Items, oListview)
        ContextMenuStripCopyMenu.Show(oListview, oListviewItem.Position)
    End Sub
    ''' <summary>
    ''' Speaks a short announcement for a call and skips items without a CallNumber. The phrase
    ''' starts with the record name, or an unknown-caller text when there is none. A known mobile
    ''' provider name in CallArea is appended with "via"; other areas use "from" for incoming and
    ''' "in" for outgoing calls. Other directions leave the text empty.
    ''' </summary>
    Private Sub DoCommandSpeakCallItem(ByVal oCallItem As CallHistoryItem)

        Dim sIntro As String

        If oCallItem Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(oCallItem.CallNumber) Then Exit Sub

        sIntro = String.Empty
        ' The speech manager is created on first use and kept for later calls.
        If m_oSpeechSynthesizer Is Nothing Then
            m_oSpeechSynthesizer = New SpeechManager
        End If

        Select Case oCallItem.CallDirection
            Case CallHistoryItemDirection.Incoming
                If String.IsNullOrEmpty(oCallItem.RecordName) Then
                    sIntro = GlobalRes.txtSpeechAnUnknownCall
                Else
                    sIntro = String.Format(GlobalRes.txtSpeechACallFromX, oCallItem.RecordName)
                End If
                If Not String.IsNullOrEmpty(oCallItem.CallArea) Then
                    '### Handelt es sich um ein Handy ?
                    If g_CallHistory.IsMobileProviderName(oCallItem.CallArea) Then
                        sIntro = sIntro & String.Format(" {0} {1}", GlobalRes.txtSpeechVia, oCallItem.CallArea)
                    Else
                        sIntro = sIntro & String.Format(" {0} {1}", GlobalRes.txtSpeechFrom, oCallItem.CallArea)
                    End If
                End If
            Case CallHistoryItemDirection.Outgoing
                If String.IsNullOrEmpty(oCallItem.RecordName) Then
                    sIntro = GlobalRes.txtSpeechAnUnknownOutgoingCall
                Else
                    sIntro = String.Format(GlobalRes.txtSpeechAnOutgoingCallToX, oCallItem.RecordName)
                End If
                If Not String.IsNullOrEmpty(oCallItem.CallArea) Then
                    '### Handelt es sich um ein Handy ?
                    If g_CallHistory.IsMobileProviderName(oCallItem.CallArea) Then
                        sIntro = sIntro & String.Format(" {0} {1}", GlobalRes.txtSpeechVia, oCallItem.CallArea)
                    Else
                        sIntro = sIntro & String.Format(" {0} {1}", GlobalRes.txtSpeechIn, oCallItem.CallArea)
                    End If
                End If

        End Select

        ' Any failure of speech output is shown through the manager's own error display.
        If Not m_oSpeechSynthesizer.TryText2Speech(sIntro) Then
            m_oSpeechSynthesizer.ShowError()
        End If
    End Sub
#End Region

#Region "   Help Routines"
    ''' <summary>
    ''' Assigns indexes into ilButtonImages. Toolbar and menu entries for the same command share an
    ''' index, for example 15 for show entity and 16 for create history. The hold button starts at
    ''' 11, the image that DoCommandHoldOrUnHoldCall sets after an unhold.
    ''' </summary>
    Private Sub SetAllButtonAndMenuImages()
        '########################################################################################################
        'Sets the ImageList for the Buttons, and the menus
        '########################################################################################################
        Me.ToolStripCallHistory.ImageList = ilButtonImages
        Me.ToolStripOtherCalls.ImageList = ilButtonImages
        Me.ContextMenuStripListViews.ImageList = ilButtonImages
        Me.ContextMenuStripNotifyIcon.ImageList = ilButtonImages

        '## SetButtonImages
        Me.tsbActivateTapiMonitor.ImageIndex = 0
        Me.tsbEditPreferences.ImageIndex = 2
        Me.tsbDoReset.ImageIndex = 3

        Me.tsbCHShowEntity.ImageIndex = 15
        Me.tsbCHCreateHistory.ImageIndex = 16
        Me.tsbCHCallSelectedItem.ImageIndex = 12

        Me.tsbShowInfo.ImageIndex = 5

        Me.tsbDialClipboard.ImageIndex = 7
        Me.tsbAnswerOrDropCall.ImageIndex = 8
        Me.tsbHoldOrUnholdCall.ImageIndex = 11

        Me.tsbSpeedDial0.ImageIndex = 17
        Me.tsbSpeedDial1.ImageIndex = 18
        Me.tsbSpeedDial2.ImageIndex = 19
        Me.tsbSpeedDial3.ImageIndex = 20
        Me.tsbSpeedDial4.ImageIndex = 21
        Me.tsbSpeedDial5.ImageIndex = 22
        Me.tsbSpeedDial6.ImageIndex = 23
        Me.tsbSpeedDial7.ImageIndex = 24
        Me.tsbSpeedDial8.ImageIndex = 25
        Me.tsbSpeedDial9.ImageIndex = 26

        Me.tsbSCSearchText.ImageIndex = 14
        Me.tsbSCShowEntity.ImageIndex = 15
        Me.tsbSCCreateHistory.ImageIndex = 16
        Me.tsbSCShowNumbersFromEntity.ImageIndex = 4
        Me.tsbSCCallSelectedItem.ImageIndex = 12

        'Context-Menu
        Me.tsmShowEntity.ImageIndex = 15
        Me.tsmCallNumberFromSelectedItem.ImageIndex = 12
        Me.tsmCreateACTHistory.ImageIndex = 16

        'MainMenu
        Me.tsmShowInfo.ImageIndex = 5
        Me.tsmEditPreferences.ImageIndex = 2
        Me.tsmRefreshSearchCache.ImageIndex = 3

    End Sub

    '########################################################################################################
    'doch sowohl lvCallHistory als auch lvCallSearch hat ein wichtiges tag feld für die rekonstruktion
    'des Records und nicht nur fürs löschen
    'Wenn der Funktionsaufruf True retourniert ist sicher gestellt, dass oCallItem <> nothing ist
    '########################################################################################################
    Private Function TryGetSelectedCallItem(ByVal oListView As System.Windows.Forms.ListView, _
                                            ByRef oCallItem As CallHistoryItem) As Boolean

        ' True always means oCallItem is not Nothing, because the result is just the null test of
        ' the lookup.
        oCallItem = GetSelectedCallItem(oListView)
        Return Not (oCallItem Is Nothing)
    End Function
    ''' <summary>
    ''' Uses only the first selected row. Its Tag must hold a Guid, since CType fails on any other
    ''' Tag value. The Guid is looked up in the store that belongs to the list view, and list views
    ''' other than the two known ones give Nothing.
    ''' </summary>
    Private Function GetSelectedCallItem(ByVal oListView As System.Windows.Forms.ListView) As CallHistoryItem
        '########################################################################################################
        'Function retourniert immer ein gültiges Objekt oder nothing
        '########################################################################################################
        If oListView Is Nothing Then Return Nothing
        If oListView.Items.Count = 0 Then Return Nothing
        If oListView.SelectedItems Is Nothing Then Return Nothing
        If oListView.SelectedItems.Count = 0 Then Return Nothing
        If oListView.SelectedItems(0).Tag Is Nothing Then Return Nothing

        Select Case GetListViewType(oListView)
            Case ListViewType.CallHistory
                Return g_CallHistory.GetItem(CType(oListView.SelectedItems(0).Tag, System.Guid))
            Case ListViewType.SearchCache
                Return g_CallSearch.GetItem(CType(oListView.SelectedItems(0).Tag, System.Guid))
            Case Else
                Return Nothing
        End Select

    End Function
    '########################################################################################################
    'aber GetSelectedItem wird auch gebraucht um die CopyMenuItems zu füllen
    '########################################################################################################
    Private Function GetSelectedItem(ByVal oListView As System.Windows.Forms.ListView) As System.Windows.Forms.ListViewItem
        '########################################################################################################
        'Function retourniert immer ein gültiges Objekt oder nothing
        '########################################################################################################
        If oListView Is Nothing Then Return Nothing
        ' Same guards as GetSelectedCallItem, but returns the raw row without needing a Tag. This
        ' lets the copy menu work on any selected row.
        If oListView.Items.Count = 0 Then Return Nothing
        If oListView.SelectedItems Is Nothing Then Return Nothing
        If oListView.SelectedItems.Count = 0 Then Return Nothing

        Return oListView.SelectedItems(0)
    End Function
    ''' <summary>
    ''' Selects the first search row whose cell in the translated "Feld" column matches
    ''' sFieldNameForSelection, ignoring case. If several headers match, the last one wins because
    ''' the column loop does not stop. An empty field name never matches, and the list gets focus
    ''' even when nothing is found.
    ''' </summary>
    Private Function TrySelectFirstRowWithFieldName(ByVal sFieldNameForSelection As String) As Boolean

        Dim nCount As Integer
        Dim nCol As Integer
        Dim bFound As Boolean = False

        If lvCallSearch Is Nothing Then Return bFound
        If lvCallSearch.Items Is Nothing Then Return bFound
        If lvCallSearch.Items.Count > 0 Then
            lvCallSearch.Focus()

            'get position of "Feld" column
            Dim nColumId As Integer = -1
            For nCol = 0 To lvCallSearch.Columns.Count - 1
                ' The header is compared with the translated text, so this lookup follows the UI
                ' language.
                If String.Compare(lvCallSearch.Columns(nCol).Text, ModuleMain.Translate("Feld"), True) = 0 Then
                    nColumId = nCol
                End If
            Next

            If nColumId > -1 Then
                For nCount = 0 To lvCallSearch.Items.Count - 1
                    If Not String.IsNullOrEmpty(sFieldNameForSelection) Then
                        If String.Compare(lvCallSearch.Items(nCount).SubItems(nColumId).Text, sFieldNameForSelection, True) = 0 Then
                            lvCallSearch.Items.Item(nCount).Selected = True
                            bFound = True
                            Exit For
                        End If
                    End If
                Next
            End If

        End If
        Return bFound
    End Function

    '########################################################################################################
    'Returns lvCallHistory if focused, else lvCallSearch if able to return a listview
    'or Nothing;
    'use this function if working with listviews and do not use mywith lvCallSearc / lvCallHistory
    'see Private Sub DoCommandShowContextMenuCopy and
    'Private Sub tsmCall_Click
    '########################################################################################################
    Private Function GetCurrentListView() As System.Windows.Forms.ListView
        ' Decided purely by keyboard focus. When neither list view has focus the result is
        ' Nothing, and callers then do nothing.
        If lvCallHistory.Focused Then
            Return lvCallHistory
        ElseIf lvCallSearch.Focused Then
            Return lvCallSearch
        Else
            Return Nothing
        End If
    End Function
    Private Function GetCurrentListViewType() As ListViewType
        Return GetListViewType(GetCurrentListView)
    End Function
    ''' <summary>
    ''' Compares object identity against the two form fields, so any other ListView yields
    ''' ListViewType.None.
    ''' </summary>
    Private Function GetListViewType(ByVal oListview As System.Windows.Forms.ListView) As ListViewType
        If oListview Is Nothing Then
            Return ListViewType.None
        ElseIf Object.ReferenceEquals(oListview, lvCallHistory) Then
            Return ListViewType.CallHistory
        ElseIf Object.ReferenceEquals(oListview, lvCallSearch) Then
            Return ListViewType.SearchCache
        Else
            Return ListViewType.None
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the copy entries. Items are removed from the end back to the first separator, in
    ''' both the given collection and tsmCopySelectedItem's drop-down, so the fixed entries above
    ''' the separator survive. Without a separator every item goes. New entries are then added only
    ''' to oItemCollection, one for each part of each column of the selected row.
    ''' </summary>
    Private Sub RefreshCopyMenuItems(ByRef oItemCollection As ToolStripItemCollection, ByVal oListView As ListView)
        '########################################################################################################
        'Die Funktion sorgt für die Auflistung der Items in den Unter-ToolstripMenuItems
        '########################################################################################################
        Dim asItems As String()
        Dim asItem As String
        Dim oBuf As ToolStripMenuItem
        Dim nCol, nListItem As Integer
        Dim sButtonText As String

        If oItemCollection Is Nothing Then Exit Sub
        If oListView Is Nothing Then Exit Sub

        Try
            '### alle Elemente löschen
            For nCol = oItemCollection.Count - 1 To 0 Step -1
                If TypeOf oItemCollection.Item(nCol) Is ToolStripSeparator Then Exit For
                ' The handler is detached before removal, because each rebuild attaches a new one
                ' to every added item.
                RemoveHandler oItemCollection.Item(nCol).Click, AddressOf tsmCopySelectedItemValue_Click
                oItemCollection.RemoveAt(nCol)
            Next
            For nCol = tsmCopySelectedItem.DropDownItems.Count - 1 To 0 Step -1
                If TypeOf tsmCopySelectedItem.DropDownItems.Item(nCol) Is ToolStripSeparator Then Exit For
                RemoveHandler tsmCopySelectedItem.DropDownItems.Item(nCol).Click, AddressOf tsmCopySelectedItemValue_Click
                tsmCopySelectedItem.DropDownItems.RemoveAt(nCol)
            Next

            '### alle Items der CallHistory einzeln einfügen
            For nCol = 0 To oListView.Columns.Count - 1
                '############################################################
                'Damit der gesamte Inhalt in der Zwischenablage landet
                'Frage: woran unterscheide ich Multi-Eigenschaft-Rows ?
                'Berücksichtigen das spalten ohne Inhalt, nach letzter vorhandener Spalte
                '############################################################
                asItems = oListView.SelectedItems.Item(0).SubItems(nCol).Text.Split(New String() {", ", "; ", vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                For nListItem = 0 To asItems.Length - 1
                    'Listenelement aufteilen (Items können mit Komma "," getrennt sein
                    asItem = asItems(nListItem)
                    ' Captions keep 25 characters of the value plus "...", while the Tag still
                    ' holds the full value for the click handler. The leading & makes the column's
                    ' first letter the menu access key.
                    If asItem.Length > 25 Then
                        sButtonText = String.Format("&{0}: {1}...", oListView.Columns(nCol).Text, asItem.Substring(0, 25))
                    Else
                        sButtonText = String.Format("&{0}: {1}", oListView.Columns(nCol).Text, asItem)
                    End If
                    oBuf = New ToolStripMenuItem(sButtonText, Nothing, AddressOf tsmCopySelectedItemValue_Click)
                    oBuf.Tag = asItem
                    oItemCollection.Add(oBuf)
                Next
            Next
        Catch oError As Exception
            ' Any failure, such as no selected row, is only shown as a message and leaves the menu
            ' partly rebuilt.
            MsgBox(oError.Message)
        End Try
    End Sub

#End Region


End Class
