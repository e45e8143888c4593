' Partial of the main call window that gathers telephony call events, turns them into call-history
' rows, and runs the commands of its menus, note box, search box and external callers.
' m_Tapi_CallEvent only queues a CallHistoryItem in m_CallBuffer. TimerCallPuffer_Tick takes one
' queued item per tick, rewrites its number by the prefix and trimming rules, analyzes it, matches
' it, and then adds it to or updates g_CallHistory. Turning TimerCallPuffer off acts as a pause
' switch: commands, the note editor and the search box disable it while they work, and
' m_bCommandIsActive blocks re-entry into the longer menu commands. Flags such as
' m_bShowSimilarRecordsInListView let one tick leave work for the next.
Option Explicit On

Imports ACTRemote.Remote
Imports System.Data.OleDb
Imports TRSFunctions89
Imports TAPIEx_Wrap
Imports System.Threading


Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " private constant and global variables "

    ''' <summary>
    ''' Says which list view is current. GetCurrentListViewType returns one of these values, and the
    ''' menu handlers switch on it to decide which list's selection they use.
    ''' </summary>
    Private Enum ListViewType As Integer
        None = 0
        CallHistory = 1
        SearchCache = 2
    End Enum

#End Region

#Region " kontext menu functions "

    Private Sub tsmCallNumberFromSelectedItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCallNumberFromSelectedItem.Click
        ' Each copy/call/show menu item hands whatever GetSelectedCallItem returns for the current
        ' list view to the matching DoCommand method, without checking it first.
        Call DoCommandCallCallItem(Me.GetSelectedCallItem(Me.GetCurrentListView))
    End Sub

    Private Sub tsmEditNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmEditNote.Click
        Me.txbDescription.Focus()
    End Sub

    Private Sub tsmCopyAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCopyAll.Click
        Call DoCommandCopyAll(Me.GetSelectedCallItem(Me.GetCurrentListView))
    End Sub

    Private Sub tsmCopyNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCopyNumber.Click
        Call DoCommandCopyNumber(Me.GetSelectedCallItem(Me.GetCurrentListView))
    End Sub

    Private Sub tsmCopyRegion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCopyRegion.Click
        Call DoCommandCopyRegion(Me.GetSelectedCallItem(Me.GetCurrentListView))
    End Sub

    Private Sub tsmCopyCountry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCopyCountry.Click
        Call DoCommandCopyCountry(Me.GetSelectedCallItem(Me.GetCurrentListView))
    End Sub

    Private Sub tsmSearchNumber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmSearchNumber.Click
        ' m_bCommandIsActive stops a second click from re-entering while DoEvents below pumps
        ' messages. TimerCallPuffer is paused so no buffered call is processed in the middle of
        ' the lookup.
        If m_bCommandIsActive Then Exit Sub

        m_bCommandIsActive = True
        Me.TimerCallPuffer.Enabled = False

        Try

            Select Case Me.GetCurrentListViewType
                Case ListViewType.CallHistory
                    Call DoCommandSearchNumber(Me.GetSelectedCallItem(Me.GetCurrentListView))
                ' Reverse lookup is done only for call-history rows. A search-cache selection does
                ' nothing here.
                Case ListViewType.SearchCache
                    ' ..not possible yet
            End Select

            ' Pumps pending messages while the command flag is still set and the timer is still
            ' off. Any click that arrives during this pass exits at the guard above.
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            MsgBox(GlobalRes.ErrorWhileReverseLookup & ControlChars.CrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try

        ' The exception is caught, so this reset runs on success and on error alike. The buffer
        ' timer always resumes.
        m_bCommandIsActive = False
        Me.TimerCallPuffer.Enabled = True
    End Sub

    Private Sub tsmShowEntity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmShowEntity.Click
        Call DoCommandShowCallItem(Me.GetSelectedCallItem(Me.GetCurrentListView))
    End Sub

    Private Sub tsmRemoveCallItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmRemoveCallItem.Click
        If m_bCommandIsActive Then Exit Sub

        m_bCommandIsActive = True
        Me.TimerCallPuffer.Enabled = False

        Try
            ' Deletion always takes the selection from lvCallHistory, whichever list view is
            ' current.
            Call DoCommandDeleteCallItem(Me.GetSelectedCallItem(lvCallHistory))
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            MsgBox(GlobalRes.ErrorWhileRemovingCallItem & ControlChars.CrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try

        m_bCommandIsActive = False
        Me.TimerCallPuffer.Enabled = True
    End Sub

    Private Sub tsmRemoveAllCallItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmRemoveAllCallItems.Click
        ' The argument is an age in days. 0 clears all items, and the handlers below pass 1, 7 and
        ' 28 for one day, one week and four weeks.
        Call DoCommandDeleteOldCallItems(0)
    End Sub

    Private Sub tsmRemoveCallItemOlderThan1Day_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmRemoveCallItemOlderThan1Day.Click
        Call DoCommandDeleteOldCallItems(1)
    End Sub

    Private Sub tsmRemoveCallItemOlderThan7Days_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmRemoveCallItemOlderThan7Days.Click
        Call DoCommandDeleteOldCallItems(7)
    End Sub

    Private Sub tsmRemoveCallItemOlderThan4Weeks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmRemoveCallItemOlderThan4Weeks.Click
        Call DoCommandDeleteOldCallItems(28)
    End Sub

    Private Sub tsmCreateACTHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCreateACTHistory.Click


        Select Case Me.GetCurrentListViewType
            Case ListViewType.CallHistory
                ' The second argument is always the history selection. For a history row both
                ' arguments are the same item; for a search-cache row the first is the search
                ' result and the second is the history row.
                DoCommandCreateACTHistory(Me.GetSelectedCallItem(lvCallHistory), Me.GetSelectedCallItem(lvCallHistory))
            Case ListViewType.SearchCache
                DoCommandCreateACTHistory(Me.GetSelectedCallItem(lvCallSearch), Me.GetSelectedCallItem(lvCallHistory))
        End Select

    End Sub

    ''' <summary>
    ''' Closes the form with DialogResult Retry so the code that showed it can react.
    ''' tsmRefreshSearchCache_Click does the same two steps, and this method has no Handles clause
    ''' of its own.
    ''' </summary>
    Private Sub mnuResetSearchCache_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    Private Sub tsmShowCallHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmShowCallHistory.Click
        Call Me.SendToTopOfDesktop()
    End Sub

    Private Sub tsmEditPreferences_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmEditPreferences.Click
        ' Opens the configuration dialog on its PopUp tab. The timer tick opens the same dialog on
        ' the SearchCache tab.
        Call DoCommandEditConfiguration(Configuration.ConfigurationTab.PopUp)
    End Sub

    Private Sub tsmRefreshSearchCache_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmRefreshSearchCache.Click
        Me.DialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()
    End Sub

    Private Sub tsmShowInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmShowInfo.Click
        Call DoCommandShowInfo()
    End Sub

#End Region

#Region " CallEventHandler "

    ' this sub collect the incoming call events in a buffer
    ' the buffer is handled by the TimerCallPuffer function
    Private Sub m_Tapi_CallEvent(ByVal CallID As System.Guid, ByVal CallNumber As String, ByVal CallDate As Date, ByVal CallAddress As String, ByVal CallDirection As CallHistoryItemDirection, ByVal CallState As CallHistoryItemStates) Handles m_Tapi.CallEvent

        ' If an event arrives while the previous one is still being recorded, it is not queued. It
        ' is only counted in m_lMissedCallEventCounter, so that call is lost from the buffer.
        If m_TapiEventAktiv = True Then
            m_lMissedCallEventCounter += 1
            Exit Sub
        End If

        m_TapiEventAktiv = True

        Dim newCallItem As New CallHistoryItem
        With newCallItem
            .CallID = CallID

            ' we must create a copy of the callnumber-string, 
            ' because his is a reference to an string the underlying tapi dll.
            .CallNumber = CallNumber.Copy(CallNumber)
            .CallStartDate = CallDate
            .CallState = CallState
            ' String.Copy is a shared method called through the instance here. It returns a new
            ' string with the same characters, as done for the number above.
            .CallAddress = CallAddress.Copy(CallAddress)
            .CallDirection = CallDirection
        End With

        ' Items are only appended here and are taken from index 0 in TimerCallPuffer_Tick, so
        ' calls are processed in arrival order.
        m_CallBuffer.Add(newCallItem)

        Call Me.UpdateCountPanels()

        m_TapiEventAktiv = False
    End Sub

#End Region

#Region " telephoneEventCollector "

    ' this sub collects all telphone events from m_CallBuffer an passes it to OnTelephonyEvent
    Private Sub TimerCallPuffer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerCallPuffer.Tick

        Dim iLoop As Integer
        Dim oRefListItem As CallHistoryItem = Nothing
        Dim ListItem As ListViewItem

        ' The timer stays off until the end of the tick. The DoEvents call, popups and dialogs
        ' opened below therefore cannot start a nested tick on the same buffer item.
        TimerCallPuffer.Enabled = False

        ' This flag is set after a new call is added and selected in the previous tick. The
        ' similar-records search runs now, with that row already selected in lvCallHistory.
        If m_bShowSimilarRecordsInListView Then
            m_bShowSimilarRecordsInListView = False
            Dim CallItem As CallHistoryItem = Nothing

            If Me.TryGetSelectedCallItem(Me.lvCallHistory, CallItem) Then
                ' new-> v2.4.0.0
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                g_CallSearch.ShowSimilarRecordsInListView(CallItem)
                Me.grpOtherCalls.Text = g_CallSearch.CurrentFilterDescription
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End If

        ' Each tick does exactly one of three things: open the search-cache configuration, refresh
        ' call durations when the buffer is empty, or process one buffered call. A pending
        ' configuration request therefore delays the buffer by one tick.
        If m_bShowConfigurationSearchCache Then
            m_bShowConfigurationSearchCache = False
            Call DoCommandEditConfiguration(Configuration.ConfigurationTab.SearchCache)
        ElseIf m_CallBuffer.Count = 0 Then
            DoCommandUpdateDurations()
        Else

            ' Only the oldest item is handled per tick, so a burst of five events needs five ticks
            ' to clear.
            oRefListItem = m_CallBuffer.Item(0)

            If oRefListItem.CallNumber.Length > 0 Then    ' only change if call number is not empty

                Select Case oRefListItem.CallDirection
                    Case CallHistoryItemDirection.Unknown
                        ' do nothing
                    Case CallHistoryItemDirection.Incoming
                        ' Only the first matching prefix in list order is removed. With prefixes
                        ' {"0","00"} and number "0049…", "0" matches first and the result is
                        ' "049…". ChangeCallNumber with False simply assigns the new number.
                        If g_Configuration.Tapi.IncomingCallRemovePrefix Then
                            For iLoop = 0 To g_Configuration.Tapi.IncomingPrefixes.Length - 1
                                If g_Configuration.Tapi.IncomingPrefixes(iLoop).Length > 0 Then
                                    If oRefListItem.CallNumber.IndexOf(g_Configuration.Tapi.IncomingPrefixes(iLoop)) = 0 Then
                                        ' prefix found!
                                        ChangeCallNumber(oRefListItem, oRefListItem.CallNumber.Substring(g_Configuration.Tapi.IncomingPrefixes(iLoop).Length), False)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        ' Every non-empty add-prefix is prepended in turn, after any removal
                        ' above. With {"0","9"} and "123", the first pass gives "0123" and the
                        ' second gives "90123".
                        If g_Configuration.Tapi.IncomingCallAddPrefix Then
                            For iLoop = 0 To g_Configuration.Tapi.IncomingAddPrefixes.Length - 1
                                If g_Configuration.Tapi.IncomingAddPrefixes(iLoop).Length > 0 Then
                                    oRefListItem.CallNumber = g_Configuration.Tapi.IncomingAddPrefixes(iLoop) + oRefListItem.CallNumber
                                End If
                            Next
                        End If

                    Case CallHistoryItemDirection.Outgoing
                        ' Outgoing calls follow the same rules with their own lists: remove the
                        ' first matching prefix, then prepend every non-empty add-prefix in order.
                        If g_Configuration.Tapi.OutgoingCallRemovePrefix Then
                            For iLoop = 0 To g_Configuration.Tapi.OutgoingPrefixes.Length - 1
                                If g_Configuration.Tapi.OutgoingPrefixes(iLoop).Length > 0 Then
                                    If oRefListItem.CallNumber.IndexOf(g_Configuration.Tapi.OutgoingPrefixes(iLoop)) = 0 Then
                                        ' prefix found!
                                        ChangeCallNumber(oRefListItem, oRefListItem.CallNumber.Substring(g_Configuration.Tapi.OutgoingPrefixes(iLoop).Length), False)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        If g_Configuration.Tapi.OutgoingCallAddPrefix Then
                            For iLoop = 0 To g_Configuration.Tapi.OutgoingAddPrefixes.Length - 1
                                If g_Configuration.Tapi.OutgoingAddPrefixes(iLoop).Length > 0 Then
                                    oRefListItem.CallNumber = g_Configuration.Tapi.OutgoingAddPrefixes(iLoop) + oRefListItem.CallNumber
                                End If
                            Next
                        End If

                End Select

            End If

            ' Swyx - doppelte Nummer-Eingaben löschen
            If (oRefListItem.CallNumber.Length = 10 AndAlso g_Configuration.Tapi.UseSwyxLastNumberFilter) AndAlso oRefListItem.CallNumber.Substring(9, 1) = oRefListItem.CallNumber.Substring(4, 1) Then
                ' v2.4.0.1
                oRefListItem.RecordDescription = String.Format("{0}->{1}", oRefListItem.CallNumber, oRefListItem.CallNumber.Substring(0, 9))
                ' With the last-number filter on, a 10-digit number whose last digit equals the
                ' digit at index 4 loses its last digit. The change is recorded as "old->new" in
                ' RecordDescription, replacing any earlier text. Example: "0301234562" has '2' at
                ' index 4 and at index 9, so it becomes "030123456".
                oRefListItem.CallNumber = oRefListItem.CallNumber.Substring(0, 9)
            End If

            ' Same rule for 12 digits, comparing index 11 with index 5. The checks run from short
            ' to long lengths, so an 11-digit result cannot meet the 14-digit test.
            If (oRefListItem.CallNumber.Length = 12 AndAlso g_Configuration.Tapi.UseSwyxLastNumberFilter) AndAlso oRefListItem.CallNumber.Substring(11, 1) = oRefListItem.CallNumber.Substring(5, 1) Then
                oRefListItem.RecordDescription = String.Format("{0}->{1}", oRefListItem.CallNumber, oRefListItem.CallNumber.Substring(0, 11))
                oRefListItem.CallNumber = oRefListItem.CallNumber.Substring(0, 11)
            End If

            ' Same rule for 14 digits, comparing index 13 with index 6.
            If (oRefListItem.CallNumber.Length = 14 AndAlso g_Configuration.Tapi.UseSwyxLastNumberFilter) AndAlso oRefListItem.CallNumber.Substring(13, 1) = oRefListItem.CallNumber.Substring(6, 1) Then
                oRefListItem.RecordDescription = String.Format("{0}->{1}", oRefListItem.CallNumber, oRefListItem.CallNumber.Substring(0, 13))
                oRefListItem.CallNumber = oRefListItem.CallNumber.Substring(0, 13)
            End If


            ' now here the call is put into tiptap history or changed, if it is already there
            If g_CallHistory.CallExists(oRefListItem.CallID) Then

                ' For a call already in the history, the analyzer replaces the number with its
                ' filtered form before GetMatchingCallItem runs. The match therefore sees the
                ' analyzed number.
                If oRefListItem.CallNumber.Length > 0 Then
                    m_NumberAnalyzer.Analyze(oRefListItem.CallNumber)
                    With oRefListItem
                        .CallAreaCode = m_NumberAnalyzer.AreaCode
                        .CallCountryCode = m_NumberAnalyzer.CountryCode
                        .CallNumber = m_NumberAnalyzer.FilterdNumber
                        .CallCountry = m_NumberAnalyzer.Country
                        .CallArea = m_NumberAnalyzer.Area
                    End With
                End If

                g_CallSearch.GetMatchingCallItem(oRefListItem)
                ' The history row is updated in place, not added, so no popup, selection change or
                ' similar-records search happens for this state change.
                g_CallHistory.UpdateHistoryItem(oRefListItem, False)

            Else

                ' For a new call, GetMatchingCallItem runs on the prefix-adjusted number before
                ' the analyzer replaces it with FilterdNumber. This is the reverse of the order
                ' used for existing calls.
                If oRefListItem.CallNumber.Length > 0 Then    ' only change if call number is not empty

                    ' v2.4.0.3
                    g_CallSearch.GetMatchingCallItem(oRefListItem)

                    m_NumberAnalyzer.Analyze(oRefListItem.CallNumber)
                    With oRefListItem
                        .CallAreaCode = m_NumberAnalyzer.AreaCode
                        .CallCountryCode = m_NumberAnalyzer.CountryCode
                        .CallNumber = m_NumberAnalyzer.FilterdNumber
                        .CallCountry = m_NumberAnalyzer.Country
                        .CallArea = m_NumberAnalyzer.Area
                    End With

                    ' now the info boxes can be displayed
                    If (g_Configuration.FormPopup.PopUpOnIncomingCall And oRefListItem.CallDirection = CallHistoryItemDirection.Incoming) _
                      Or (g_Configuration.FormPopup.PopUpOnOutgoingCall And oRefListItem.CallDirection = CallHistoryItemDirection.Outgoing) Then
                        'v2.4.0.3
                        Call DoCommandPopup(oRefListItem)
                    End If

                    ' tiptop is to brought to the top after an incoming call
                    If (g_Configuration.FormTipTap.PopUpOnIncomingCall And oRefListItem.CallDirection = CallHistoryItemDirection.Incoming) Then
                        ' A failure to bring the window forward is ignored, so the item is still
                        ' added to the history and removed from the buffer.
                        Try
                            Me.SendToTopOfDesktop()
                        Catch ex As Exception
                        End Try
                    End If

                End If

                ' The call is added even when its number is empty; only the enrichment above is
                ' skipped. It is then selected and scrolled into view, and the similar-records
                ' search is left to the next tick.
                ListItem = g_CallHistory.AddHistoryItem(oRefListItem)
                ListItem.Selected = True
                ListItem.Focused = True
                ListItem.EnsureVisible()
                ' v2.4.0.3
                m_bShowSimilarRecordsInListView = True

            End If

            ' UpdateButtons receives the processed item in both branches, existing call or new.
            Call Me.UpdateButtons(oRefListItem)

            ' A history error is shown, but processing continues. The item is still removed below,
            ' so it is not retried.
            If g_CallHistory.HasAnError Then MsgBox(g_CallHistory.ErrorMessage)

            ' finally this function removes the processed item from the list
            m_CallBuffer.RemoveAt(0)

            ' Refreshes the buffer and history counts after the removal, so the buffer panel shows
            ' only calls that are still waiting.
            Call Me.UpdateCountPanels()

            ' Messages are pumped while the timer is still off, which keeps the UI responsive
            ' between items without starting a nested tick.
            System.Windows.Forms.Application.DoEvents()
        End If
        TimerCallPuffer.Enabled = True

    End Sub

    ''' <summary>
    ''' Does nothing when the numbers are equal ignoring case. With PrefixAdded, a change of exactly
    ''' one character is accepted only if the new number contains the old one. Example: "123"→"0123"
    ''' is accepted and "123"→"9124" is refused. Any other length difference, such as "123"→"00123",
    ''' is accepted. Callers in this file pass False, which simply assigns the number.
    ''' </summary>
    Private Sub ChangeCallNumber(ByVal oCallItem As CallHistoryItem, ByVal NewNumber As String, ByVal PrefixAdded As Boolean)

        If String.Compare(oCallItem.CallNumber, NewNumber, True) = 0 Then Exit Sub

        If PrefixAdded Then
            If Math.Abs(oCallItem.CallNumber.Length - NewNumber.Length) = 1 Then
                If NewNumber.IndexOf(oCallItem.CallNumber) >= 0 Then
                    oCallItem.CallNumber = NewNumber
                End If
            Else
                oCallItem.CallNumber = NewNumber
            End If
        Else
            oCallItem.CallNumber = NewNumber
        End If

    End Sub

#End Region

#Region " popup events "

    Private Sub m_frmCallInfo_UserClicked() Handles m_frmCallInfo.UserClicked
        ' If the A/E Button ist visible, the call state has not change since the call event, so you can proceed to answer or drop the call
        If Me.tsbAnswerOrDropCall.Visible And g_Configuration.FormPopup.PopUpClickAnswerDropCall Then

            Call DoCommandAnswerOrDropCall()

        End If
        If g_Configuration.FormPopup.PopUpClickShowInACT Then
            ' Showing the item is deferred for 200 ms through TimerPopupClick, not done inside
            ' this event. The tick reads m_oPopupCallItem at that time.
            TimerPopupClick.Interval = 200
            TimerPopupClick.Enabled = True
        Else
            Call Me.SendToTopOfDesktop()
        End If

    End Sub

    ' raised by m_frmCallInfo when the popup is show, the trimmings can't work directly in the event handler because the form has been show modal.
    Private Sub m_frmCallInfo_PoppedUp() Handles m_frmCallInfo.PoppedUp
        ' When automatic showing is configured, the popup's item is shown at once. Unlike the
        ' click path, m_oPopupCallItem is left set.
        If g_Configuration.FormPopup.PopUpShowInACTAutomatic Then Call DoCommandShowCallItem(Me.m_oPopupCallItem)
    End Sub

    Private Sub TimerPopupClick_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPopupClick.Tick
        ' Stopping first makes the timer act as a one-shot: one click shows the item once.
        TimerPopupClick.Stop()

        If Not Me.m_oPopupCallItem Is Nothing Then
            DoCommandShowCallItem(Me.m_oPopupCallItem)
        End If
        ' Clearing the item means a later click with no new popup finds Nothing and shows nothing.
        Me.m_oPopupCallItem = Nothing
    End Sub

#End Region

#Region " in place description note editing in listview "

    Private Sub txbDescription_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txbDescription.GotFocus
        txbDescription.BackColor = SystemColors.Window
        ' The buffer is paused while a note is edited. Processing a new call would select that
        ' call's row, and LostFocus would then save the note onto the wrong item.
        TimerCallPuffer.Enabled = False
    End Sub

    Private Sub txbDescription_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txbDescription.LostFocus
        txbDescription.BackColor = SystemColors.Control
        ' The note is saved to whichever history row is selected when focus leaves.
        Dim CallItem As CallHistoryItem = Me.GetSelectedCallItem(Me.lvCallHistory)
        If Not CallItem Is Nothing Then
            ' The comparison uses the text before truncation. A 300-character note differs from
            ' the stored one, so its first 254 characters are saved, and UpdateHistoryItem is
            ' called with True, unlike the False used by the timer.
            If CallItem.RecordDescription <> txbDescription.Text Then
                If txbDescription.Text.Length > 254 Then txbDescription.Text = txbDescription.Text.Substring(0, 254)  ' v2.4.0.2
                CallItem.RecordDescription = txbDescription.Text
                g_CallHistory.UpdateHistoryItem(CallItem, True)
            End If
        End If
        TimerCallPuffer.Enabled = True
    End Sub

    Private Sub txbDescription_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txbDescription.KeyUp

        Select Case e.KeyCode
            Case Keys.Enter
                e.SuppressKeyPress = True
                e.Handled = True
                ' Enter does not save directly. Moving focus to the list raises LostFocus, which
                ' performs the save.
                Me.lvCallHistory.Focus()
            Case Keys.Escape
                e.SuppressKeyPress = True
                e.Handled = True

                Dim CallItem As CallHistoryItem = Me.GetSelectedCallItem(Me.lvCallHistory)
                If Not CallItem Is Nothing Then
                    ' Escape restores the stored text before moving focus, so LostFocus finds no
                    ' difference and saves nothing.
                    txbDescription.Text = CallItem.RecordDescription
                End If

                Me.lvCallHistory.Focus()
        End Select
    End Sub

#End Region

#Region " searchbox events "

    ''' <summary>
    ''' This handler is wired to the toolbar button tsbSCSearchText. Calling the TextChanged handler
    ''' directly re-runs the search for any text already in the box.
    ''' </summary>
    Private Sub tsbSearchCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSCSearchText.Click
        Me.txbSCSearchText.Visible = True
        Me.txbSCSearchText.Focus()
        Me.txbSearchCache_TextChanged(Me.txbSCSearchText, Nothing)
    End Sub

    Private Sub txbSearchCache_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txbSCSearchText.TextChanged
        ' A search starts only above three characters: "abcd" searches and "abc" does not.
        ' Clearing the box on error raises TextChanged again, and with length 0 no new search
        ' starts.
        If Me.txbSCSearchText.Text.Length > 3 Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            g_CallSearch.ShowRecordLookupInListView(Me.txbSCSearchText.Text)
            Me.grpOtherCalls.Text = g_CallSearch.CurrentFilterDescription
            If g_CallSearch.HasAnError Then
                MsgBox(g_CallSearch.ErrorMessage)
                Me.txbSCSearchText.Text = String.Empty
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub txbSearchCache_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txbSCSearchText.GotFocus
        Me.txbSCSearchText.Visible = True
        ' As with the note editor, the buffer timer is paused while the search box has focus.
        ' LostFocus hides the box and resumes the timer.
        TimerCallPuffer.Enabled = False
    End Sub

    Private Sub txbSearchCache_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txbSCSearchText.LostFocus
        Me.txbSCSearchText.Visible = False
        TimerCallPuffer.Enabled = True
    End Sub

    Private Sub txbSearchCache_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txbSCSearchText.KeyUp

        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter moves focus into the results and selects the first row. That focus change
                ' raises LostFocus, which hides the box and restarts the timer.
                If Me.lvCallSearch.Items.Count > 0 Then
                    lvCallSearch.Focus()
                    lvCallSearch.Items(0).Selected = True
                End If
            Case Keys.Escape
                Me.lvCallHistory.Focus()
        End Select

    End Sub

#End Region

#Region " public functions "

    ''' <summary>
    ''' Restores the saved position, then checks only the top-left corner against the working area
    ''' of the screen Screen.FromControl returns. Example: a saved Top of -500 with a working area
    ''' starting at 0 becomes 10. The right and bottom edges are not limited.
    ''' </summary>
    Public Sub Init_Form()
        With g_Configuration.FormTipTap
            Me.Top = .Top
            Me.Left = .Left
            Dim CurrentScreen As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromControl(Me)
            If CurrentScreen Is Nothing Then
                Me.Top = 10
                Me.Left = 10
            Else
                If Me.Top < CurrentScreen.WorkingArea.Top Or Me.Top > CurrentScreen.WorkingArea.Bottom Then
                    Me.Top = CurrentScreen.WorkingArea.Top + 10
                End If
                If Me.Left < CurrentScreen.WorkingArea.Left Or Me.Left > CurrentScreen.WorkingArea.Right Then
                    Me.Left = CurrentScreen.WorkingArea.Left + 10
                End If
            End If

            ' Size and splitter height come from the configuration with no range check, after the
            ' position has been corrected.
            Me.Width = .Width
            Me.Height = .Height
            Me.panelCallHistory.Height = .SplitterPosition
            If .StartMinimized Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
            Else
                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            End If

        End With
    End Sub

    ''' <summary>
    ''' Clear removes columns as well as items, so columns must be added again after this call. Only
    ''' lvCallHistory gets the call-state image list. HideSelection False keeps the selected row
    ''' visible while the note or search box has focus.
    ''' </summary>
    Public Sub Init_ListViews()

        With lvCallHistory
            .BeginUpdate()
            .Clear()
            .View = View.Details
            .MultiSelect = False
            .FullRowSelect = True
            .Sorting = SortOrder.None
            .GridLines = True
            .LabelEdit = False
            .HeaderStyle = ColumnHeaderStyle.Clickable
            .SmallImageList = Me.ilRecordType
            .StateImageList = Me.ilCallState
            .EndUpdate()
            .HideSelection = False
        End With

        With lvCallSearch
            .BeginUpdate()
            .Clear()
            .View = View.Details
            .MultiSelect = False
            .FullRowSelect = True
            .Sorting = SortOrder.None
            .GridLines = True
            .LabelEdit = False
            .HeaderStyle = ColumnHeaderStyle.Clickable
            .SmallImageList = Me.ilRecordType
            .HideSelection = False
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' Each panel is updated only when its source object exists, so this can be called before the
    ''' history or search cache has been created.
    ''' </summary>
    Public Sub UpdateCountPanels()
        If Not m_CallBuffer Is Nothing Then
            tspCallBuffer.Text = m_CallBuffer.Count.ToString
        End If

        If Not g_CallHistory Is Nothing Then
            tspCallHistorieSize.Text = g_CallHistory.Count.ToString
        End If

        If Not g_CallSearch Is Nothing Then
            tspSearchCacheSize.Text = g_CallSearch.Count.ToString
        End If

    End Sub

    ''' <summary>
    ''' A minimized window is restored first, then SetForegroundWindow is called with the form's
    ''' handle.
    ''' </summary>
    Public Sub SendToTopOfDesktop()

        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        End If

        Call SetForegroundWindow(Me.Handle)

    End Sub


    ''' <summary>
    ''' Column names are looked up in lvCallHistory's headers, and the sort is applied to oListView.
    ''' Every header whose text matches is applied, not only the first one. Each column must be an
    ''' ExtendedColumnHeader, or the For Each conversion throws InvalidCastException.
    ''' </summary>
    Public Sub SetSorting(ByVal oListView As ListView, ByVal ColumnName As String, ByVal SortDrirection As SortOrder)
        Dim header As ExtendedColumnHeader

        For Each header In lvCallHistory.Columns
            If header.Text = ColumnName Then
                header.Sorting = SortDrirection
                oListView.ListViewItemSorter = New ListViewComparer(header.Index, header.DataType, header.Sorting)
                Me.SetBackgroundColorsInListView(oListView, header.Index)
            End If
        Next
    End Sub

    ' Value2 => not used yet, but added for future purposes.
    Public Sub DoCommand(ByVal sCommand As String, ByVal sValue1 As String, ByVal Value2 As String, ByVal IsFirstRun As Boolean)
        ' The command is lower-cased and compared with a short alias and with the lower-cased long
        ' name, so "DN", "dn" and "DialNumber" all dial.
        Dim command As String

        ' The window is shown and activated before any command runs, so an external command always
        ' brings the form up.
        Me.Show()
        ' I hope, that's the right way to bring it to the top ... 
        Me.Activate()
        Me.Focus()

        ' The status line shows the command while it runs and is cleared at the end, whichever
        ' branch runs, unless an uncaught exception leaves the method first.
        Call Me.PrintStatus(String.Format(GlobalRes.txtExternalCommand, sCommand, sValue1), False)

        command = sCommand.ToLower()

        ' DialNumber
        If command = "dn" OrElse command = "DialNumber".ToLower() Then
            Call DoCommandCallNumber(sValue1)
            ' CallNumber
        ElseIf command = "cn" OrElse command = "CallNumber".ToLower() Then
            Call DoCommandCallNumberWithPrefix(sValue1)
            ' v2.1.0.2
            ' ShowNumbersOfCurrentACTContact
        ElseIf command = "snocac" OrElse command = "ShowNumbersOfCurrentACTContact".ToLower() Then
            Call DoCommandShowNumbersOfCurrentACTContact()
            If Not String.IsNullOrEmpty(sValue1) Then
                Call TrySelectFirstRowWithFieldName(sValue1)
            End If
            ' CallFocusedNumberOfCurrentACTContact
        ElseIf command = "dfnocac" OrElse command = "DialFocusedNumberOfCurrentACTContact".ToLower() Then
            ' Dials only if a row with the given field name was found and selected, the current
            ' filter is the current entity, and dialing by Enter is enabled in the configuration.
            Call DoCommandShowNumbersOfCurrentACTContact()
            If Not String.IsNullOrEmpty(sValue1) Then
                If TrySelectFirstRowWithFieldName(sValue1) Then
                    Dim CallItem As CallHistoryItem = Nothing

                    If Me.TryGetSelectedCallItem(Me.lvCallSearch, CallItem) Then
                        If g_CallSearch.CurrentFilterIsCurrentActEntity And g_Configuration.Tapi.DialTheCurrentActNumberByPressingEnter Then
                            Call DoCommandCallCallItem(CallItem)
                        End If
                    End If
                End If
            End If
            ' ShowNumbersOfACTContact
        ElseIf command = "snoac" OrElse command = "ShowNumbersOfACTContact".ToLower() Then
            Call DoCommandShowNumbersOfACTContact(sValue1)
            ' ResetTipTap
        ElseIf command = "rtt" OrElse command = "ResetTipTap".ToLower() Then
            Call DoCommandResetTipTap()
            ' ResetSearchCache
        ElseIf command = "rsc" OrElse command = "ResetSearchCache".ToLower() Then
            Call DoCommandResetSearchCache()
            ' SpeedDial
        ElseIf command = "sd" OrElse command = "SpeedDial".ToLower() Then
            Try
                ' sValue1 must parse as an Int32. A value such as "abc" throws FormatException,
                ' which is shown in a message box.
                Call DoCommandSpeedDial(System.Int32.Parse(sValue1))
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' CallEvent
        ElseIf command = "ce" OrElse command = "CallEvent".ToLower() Then
            Try
                Call DoCommandCallEvent(sValue1)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            ' Any other command text, including an empty one, is reported as unknown.
            MsgBox(String.Format(GlobalRes.txtUnknownCommand, sCommand))
        End If
        Me.PrintStatus(String.Empty, False)
    End Sub

    Private Sub m_oRufIdent_StatusChanged(ByVal Status As String, ByVal Append As Boolean) Handles m_oRufIdent.StatusChanged
        ' Relays status messages from m_oRufIdent to the form's status output, passing the Append
        ' flag through unchanged.
        Call Me.PrintStatus(Status, Append)
    End Sub

#End Region


End Class
