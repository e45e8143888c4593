' Handles the main window's user input and keeps its toolbars, context menu and list colouring in
' step with the selected call item. Toolbar clicks, shortcut keys, list double clicks and Enter
' presses are routed to the form's DoCommand methods, and F5, F6 and F8 go through the same
' toolbar click handlers as the buttons. Both lists keep a Guid in each item's Tag; selection
' handlers resolve the item and then call UpdateButtons and
' UpdatePanelCallingNumbersAndToolsStripButtons to show, hide or enable buttons. The
' m_bIgnoreEnter flag is shared by the context menu and the lists' KeyUp handlers, so an Enter
' used in a menu is not taken as a list command. Load resets state and activates TAPI before the
' form is shown, and closing writes layout and sort settings to g_Configuration before TAPI is
' deactivated.
Option Explicit On
Option Strict On

Imports TipTap.ModuleMain
Imports TipTap.Configuration
Imports TipTap.Configuration.Settings
Imports TipTap.Forms
Imports TapiTools
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.ACTRemote.Remote.Library

Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

#Region " Form Events "

#Region " ToolStrip Events "

    ''' <summary>
    ''' Each If tests the clicked item independently rather than as an Else chain, so exactly one
    ''' branch matches a given button. The selection-based commands run only when
    ''' TryGetSelectedCallItem finds an item in the call history list; without a selection the click
    ''' does nothing.
    ''' </summary>
    Private Sub ToolStripCallHistory_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripCallHistory.ItemClicked

        Dim SelectedItem As CallHistoryItem = Nothing
        Dim oListView As ListView = Me.lvCallHistory

        ' The monitor button's ImageIndex doubles as its on/off state: image 1 means the next
        ' click activates TAPI, any other image means it deactivates.
        If e.ClickedItem Is tsbActivateTapiMonitor Then
            If (Me.tsbActivateTapiMonitor.ImageIndex = 1) Then
                Me.DoCommandActivateTAPI()
            Else
                Me.DoCommandDectivateTAPI()
            End If
        End If

        If e.ClickedItem Is tsbEditPreferences Then
            Me.DoCommandEditConfiguration(ConfigurationTab.TAPI)
        End If

        If e.ClickedItem Is tsbDoReset Then
            Me.DoCommandResetTipTap()
        End If

        If (e.ClickedItem Is tsbDialClipboard) Then
            ' Unlike the commands below, this one does not require a selection;
            ' GetSelectedCallItem's result is passed straight to DoCommandDialNumber, which must
            ' cope with whatever it returns.
            Me.DoCommandDialNumber(Me.GetSelectedCallItem(lvCallHistory))
        End If

        If (e.ClickedItem Is tsbCHShowEntity) AndAlso Me.TryGetSelectedCallItem(oListView, SelectedItem) Then
            Me.DoCommandShowCallItem(SelectedItem)
        End If

        ' AndAlso keeps the RecordType test from running when no item was found, so SelectedItem
        ' is never read as Nothing here.
        If (e.ClickedItem Is tsbCHCreateHistory) AndAlso
            Me.TryGetSelectedCallItem(oListView, SelectedItem) AndAlso
            (SelectedItem.RecordType = CallHistoryItemTypes.ACTContact) Then

            ' In the history list the selected item is passed as both arguments; the search
            ' toolbar handler passes a search item and a separate history item instead.
            Me.DoCommandCreateACTHistory(SelectedItem, SelectedItem)
        End If

        If (e.ClickedItem Is tsbCHCallSelectedItem) AndAlso Me.TryGetSelectedCallItem(oListView, SelectedItem) Then
            Me.DoCommandCallCallItem(SelectedItem)
        End If

        If (e.ClickedItem Is tsbShowInfo) Then
            Me.DoCommandShowInfo()
        End If

        If (e.ClickedItem Is tsbAnswerOrDropCall) Then
            Me.DoCommandAnswerOrDropCall()
        End If

        If (e.ClickedItem Is tsbHoldOrUnholdCall) Then
            Me.DoCommandHoldOrUnHoldCall()
        End If

        ' The ten speed dial buttons map one to one onto SpeedDialList indexes 0 to 9;
        ' UpdateSpeedDialButtons hides the buttons whose entry has no number.
        If (e.ClickedItem Is tsbSpeedDial0) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(0))
        End If

        If (e.ClickedItem Is tsbSpeedDial1) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(1))
        End If

        If (e.ClickedItem Is tsbSpeedDial2) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(2))
        End If

        If (e.ClickedItem Is tsbSpeedDial3) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(3))
        End If

        If (e.ClickedItem Is tsbSpeedDial4) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(4))
        End If

        If (e.ClickedItem Is tsbSpeedDial5) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(5))
        End If

        If (e.ClickedItem Is tsbSpeedDial6) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(6))
        End If

        If (e.ClickedItem Is tsbSpeedDial7) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(7))
        End If

        If (e.ClickedItem Is tsbSpeedDial8) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(8))
        End If

        If (e.ClickedItem Is tsbSpeedDial9) Then
            Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(9))
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the call history toolbar, but the selection comes from the search list.
    ''' </summary>
    Private Sub ToolStripOtherCalls_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripOtherCalls.ItemClicked
        Dim SelectedItem As CallHistoryItem = Nothing
        Dim oListView As ListView = Me.lvCallSearch

        If e.ClickedItem Is tsbSCShowNumbersFromEntity Then
            Me.DoCommandShowNumbersOfCurrentACTContact()
        End If

        If (e.ClickedItem Is tsbSCShowEntity) AndAlso Me.TryGetSelectedCallItem(oListView, SelectedItem) Then
            Me.DoCommandShowCallItem(SelectedItem)
        End If

        If (e.ClickedItem Is tsbSCCreateHistory) AndAlso Me.TryGetSelectedCallItem(oListView, SelectedItem) Then
            Dim HistoryItem As CallHistoryItem = Nothing

            ' Creating a history entry needs two selections: the search item, which must be an
            ' ACTContact, and a call in the history list, which is passed as the second argument.
            ' If either is missing nothing happens.
            If Me.TryGetSelectedCallItem(lvCallHistory, HistoryItem) AndAlso (SelectedItem.RecordType = CallHistoryItemTypes.ACTContact) Then

                Me.DoCommandCreateACTHistory(SelectedItem, HistoryItem)

            End If
        End If

        If (e.ClickedItem Is tsbSCCallSelectedItem) AndAlso Me.TryGetSelectedCallItem(oListView, SelectedItem) Then
            Me.DoCommandCallCallItem(SelectedItem)
        End If

    End Sub

    Private Sub tspCallingNumbers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tspCallingNumbers.Click
        ' The panel's text is the parsed number set by SetPanelCallingNumbers; an empty panel
        ' means there is nothing to dial.
        If Me.tspCallingNumbers.Text.Length > 0 Then
            Me.DoCommandCallNumber(Me.tspCallingNumbers.Text)
        End If
    End Sub

    Private Sub tspSearchCacheSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tspSearchCacheSize.Click
        Me.DoCommandResetSearchCache()
    End Sub

    Private Sub NotifyIcon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InfoNotifyIcon.DoubleClick
        ' A minimized window is restored; an already visible one is only brought to the
        ' foreground, so its size and position stay as they are.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        Else
            SetForegroundWindow(Me.Handle)
        End If
    End Sub
#End Region

    Private Sub InfoNotifyIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InfoNotifyIcon.Click
        Me.SendToTopOfDesktop()
    End Sub

    Private Sub FormTipTap_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Timers are stopped first so neither can fire into a form that is being torn down.
        TimerCallPuffer.Enabled = False
        TimerPopupClick.Enabled = False
    End Sub

    Private Sub FormTipTap_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Shared state is reset before TAPI is activated, because activation can start delivering
        ' call events that use the buffer, the counter and the number analyzer.
        m_TapiEventAktiv = False
        m_bIsDataOperationActive = False
        m_CallBuffer = New CallHistoryList
        m_lMissedCallEventCounter = 0
        m_NumberAnalyzer = New NumberAnalyzer

        Me.DoCommandActivateTAPI()
        ' The buffer timer is enabled only after m_CallBuffer exists and TAPI is active.
        Me.TimerCallPuffer.Enabled = True

        ' Call control buttons stay hidden until UpdateButtons sees a selected call in a state
        ' that allows answering, dropping or holding.
        Me.tsbAnswerOrDropCall.Visible = False
        Me.tsbHoldOrUnholdCall.Visible = False

        Me.UpdateSpeedDialButtons()

        Me.Init_Form()
        Me.Show()

        ' Focus is requested after Show because a control can only take focus once it is visible.
        Me.lvCallHistory.Focus()

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Escape and Enter are swallowed while the description or search text box has focus;
        ' returning True marks the key as handled so the form does not process it further as a
        ' command key. All other keys fall through to the base class.
        If (keyData = Keys.Escape) Or (keyData = Keys.Enter) Then

            If (Me.txbDescription IsNot Nothing And Me.txbSCSearchText IsNot Nothing) AndAlso (Me.txbDescription.Focused Or Me.txbSCSearchText.Focused) Then

                Return True

            End If

        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    ' F5, F6 and F8 raise their tool bar's ItemClicked for the button, as a click does (Mono's
    ' PerformClick raises only the button's own Click, which nothing handles for them). With a
    ' modifier the key is read from KeyCode: Mono's KeyValue holds the modifiers too.
    Private Sub FormTipTap_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyValue = Keys.F5 Then
            Me.ToolStripCallHistory_ItemClicked(Me.ToolStripCallHistory, New ToolStripItemClickedEventArgs(Me.tsbDoReset))
            e.SuppressKeyPress = True

        End If

        If e.KeyValue = Keys.F6 Then
            Me.ToolStripOtherCalls_ItemClicked(Me.ToolStripOtherCalls, New ToolStripItemClickedEventArgs(Me.tsbSCShowNumbersFromEntity))
            e.SuppressKeyPress = True
        End If

        If e.KeyValue = Keys.F8 Then
            Me.ToolStripCallHistory_ItemClicked(Me.ToolStripCallHistory, New ToolStripItemClickedEventArgs(Me.tsbDialClipboard))
            e.SuppressKeyPress = True
        End If

        ' F9 acts only while the answer/drop button is visible, which UpdateButtons ties to a call
        ' that is connected or newly incoming or outgoing; the key is suppressed in every case.
        If e.KeyValue = Keys.F9 Then
            If Me.tsbAnswerOrDropCall.Visible Then
                Me.DoCommandAnswerOrDropCall()
            End If
            e.SuppressKeyPress = True
        End If

        ' Ctrl+F goes through the search button's own click, so whatever handles that button runs
        ' as for a mouse click.
        If e.Control AndAlso e.KeyCode = Keys.F Then
            Me.tsbSCSearchText.PerformClick()
        End If

        ' And binds tighter than AndAlso, so this reads as (Control and Shift both held) and then
        ' the C key.
        If e.Control And e.Shift AndAlso e.KeyCode = Keys.C Then
            Me.DoCommandShowContextMenuCopy()
        End If

        If e.Shift And e.KeyCode = Keys.F3 Then
            Me.DoCommandRufIdentTest()
        End If

        If e.Shift And e.KeyCode = Keys.F12 Then
            Me.DoCommandSpeakCallItem(GetSelectedCallItem(GetCurrentListView()))
        End If

        ' Alt with the top-row digit keys dials SpeedDialList(0) to (9). The Count check guards
        ' every index used below; with fewer than ten entries no Alt+digit key dials. Numeric
        ' keypad digits have other key codes and are not matched.
        If e.Alt AndAlso (g_Configuration.SpeedDialList.Count >= 10) Then

            Select Case e.KeyCode

                Case Keys.D0
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(0))
                    e.SuppressKeyPress = True

                Case Keys.D1
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(1))
                    e.SuppressKeyPress = True

                Case Keys.D2
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(2))
                    e.SuppressKeyPress = True

                Case Keys.D3
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(3))
                    e.SuppressKeyPress = True

                Case Keys.D4
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(4))
                    e.SuppressKeyPress = True

                Case Keys.D5
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(5))
                    e.SuppressKeyPress = True

                Case Keys.D6
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(6))
                    e.SuppressKeyPress = True

                Case Keys.D7
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(7))
                    e.SuppressKeyPress = True

                Case Keys.D8
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(8))
                    e.SuppressKeyPress = True

                Case Keys.D9
                    Me.DoCommandSpeedDial(g_Configuration.SpeedDialList(9))
                    e.SuppressKeyPress = True

            End Select

        End If

    End Sub

    Private Sub FormTipTap_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' The taskbar entry is hidden on minimize only when the configuration asks for it, leaving
        ' the tray icon as the way back; restoring or maximizing always shows it again.
        Select Case Me.WindowState

            Case FormWindowState.Minimized

                If Not g_Configuration.FormTipTap.ShowInTaskbar Then
                    Me.ShowInTaskbar = False
                End If

            Case FormWindowState.Normal, FormWindowState.Maximized

                Me.ShowInTaskbar = True

        End Select
    End Sub

    Private Sub FormTipTap_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        ' Keeps at least 24 pixels for the lower panel. For example, with panelMain 500 high and a
        ' splitter of 4, a lower panel that shrank below 24 sets the history panel to 500 - 24 - 4
        ' = 472.
        If Me.WindowState <> FormWindowState.Minimized Then
            If Me.panelOtherCalls.Height < 24 Then Me.panelCallHistory.Height = (Me.panelMain.Height - 24) - Me.Splitter.Height

        End If

    End Sub

    Private Sub FormTipTap_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim columnHeader As ExtendedColumnHeader
        Dim ex As Exception

        ' Window bounds and splitter position are saved only from a normal or maximized window,
        ' because a minimized window's position and size would not restore a usable layout.
        If Me.WindowState <> FormWindowState.Minimized Then

            With g_Configuration.FormTipTap
                .Top = Me.Top
                .Left = Me.Left
                .Width = Me.Width
                .Height = Me.Height
                .SplitterPosition = Me.panelCallHistory.Height
            End With

        End If

        ' A column counts as sorted when its header image index is above 0; if several qualify,
        ' the last one in column order is the one saved.
        For Each columnHeader In Me.lvCallHistory.Columns
            If columnHeader.ImageIndex > 0 Then
                g_Configuration.LVCallHistory.SortColumnName = columnHeader.Text
                g_Configuration.LVCallHistory.SortDirection = columnHeader.Sorting
            End If
        Next


        ' Any failure while deactivating TAPI is ignored so that closing always goes on to remove
        ' the tray icon and the call info window.
        Try
            m_Tapi.Deactivate()
        Catch ex

        End Try

        ' DoEvents lets the hidden tray icon be processed before the remaining cleanup runs.
        Me.InfoNotifyIcon.Visible = False
        Application.DoEvents()

        If m_frmCallInfo IsNot Nothing Then
            m_frmCallInfo.Close()
            m_frmCallInfo = Nothing
        End If

    End Sub

#Region " ListView Events "

    ''' <summary>
    ''' Shared by both lists. Each click flips the clicked column's direction, with an unsorted
    ''' column starting ascending, then installs a new comparer for that column's index and data
    ''' type. Assigning ListViewItemSorter re-sorts the list at once.
    ''' </summary>
    Private Sub ListViews_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvCallSearch.ColumnClick, lvCallHistory.ColumnClick

        Dim olvList As ListView = DirectCast(sender, ListView)
        Dim columnHeader As ExtendedColumnHeader = DirectCast(olvList.Columns(e.Column), ExtendedColumnHeader)

        With columnHeader

            ' reverse the sorting

            Select Case .Sorting
                Case SortOrder.Ascending
                    .Sorting = SortOrder.Descending
                Case SortOrder.Descending
                    .Sorting = SortOrder.Ascending
                Case SortOrder.None
                    .Sorting = SortOrder.Ascending
            End Select

        End With

        ' create the sorter

        olvList.ListViewItemSorter = New ListViewComparer(columnHeader.Index, columnHeader.DataType, columnHeader.Sorting)

        ' Colouring looks call items up in g_CallHistory for date columns, so it is skipped until
        ' the history exists.
        If Not g_CallHistory Is Nothing Then
            Me.SetBackgroundColorsInListView(olvList, columnHeader.Index)

        End If
    End Sub

    Private Sub lvCallHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCallHistory.SelectedIndexChanged

        Dim oSelectedItem As CallHistoryItem

        ' Selection events raised while the form is still hidden, such as during loading, are
        ' ignored.
        If Not Me.Visible Then Exit Sub

        If Me.lvCallHistory.SelectedItems Is Nothing Then
            Exit Sub
        End If

        If Me.lvCallHistory.SelectedItems.Count > 0 Then

            ' Each list item's Tag holds the Guid of its CallHistoryItem; a Guid no longer in
            ' g_CallHistory gives Nothing and leaves the form unchanged.
            oSelectedItem = g_CallHistory.GetItem(DirectCast(Me.lvCallHistory.SelectedItems(0).Tag, Guid))

            If Not oSelectedItem Is Nothing Then

                Me.txbDescription.Text = oSelectedItem.RecordDescription

                ' The description box is always refreshed, but buttons and panel are left alone
                ' while a data operation is active, so a bulk update does not trigger a refresh
                ' for each item it selects.
                If Not Me.m_bIsDataOperationActive Then

                    m_bShowSimilarRecordsInListView = True

                    Me.UpdateButtons(oSelectedItem)
                    Me.UpdatePanelCallingNumbersAndToolsStripButtons()
                    m_bIgnoreEnter = False

                    Me.Cursor = Cursors.Default

                End If

            End If

        End If

    End Sub

    Private Sub lvCallSearch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCallSearch.SelectedIndexChanged

        If Not Me.Visible Then Exit Sub

        ' Any selection change cancels a pending ignored Enter, so the next Enter acts on the new
        ' selection.
        Me.m_bIgnoreEnter = False
        Me.UpdatePanelCallingNumbersAndToolsStripButtons()

    End Sub

    Private Sub ListViews_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCallSearch.GotFocus, lvCallHistory.GotFocus

        If Not Me.Visible Then Exit Sub
        Me.UpdatePanelCallingNumbersAndToolsStripButtons()

    End Sub

    Private Sub lvCallSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCallSearch.KeyUp

        Dim oItem As CallHistoryItem

        Select Case e.KeyCode

            Case Keys.Enter

                ' m_bIgnoreEnter is set by the context menu and the copy command; the Enter that
                ' closes a menu is consumed here once instead of also opening or dialling the
                ' selected item.
                If Me.m_bIgnoreEnter = True Then
                    Me.m_bIgnoreEnter = False
                Else
                    oItem = Nothing

                    If TryGetSelectedCallItem(lvCallSearch, oItem) Then

                        ' Enter dials only when the search list currently shows the current ACT
                        ' entity and the configuration allows dialling by Enter; otherwise it
                        ' shows the item.
                        If g_CallSearch.CurrentFilterIsCurrentActEntity And g_Configuration.Tapi.DialTheCurrentActNumberByPressingEnter Then

                            Me.DoCommandCallCallItem(oItem)

                        Else
                            Me.DoCommandShowCallItem(oItem)

                        End If

                    End If

                End If

        End Select

    End Sub


    Private Sub lvCallHistory_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvCallHistory.KeyUp

        Dim oItem As CallHistoryItem

        Select Case e.KeyCode

            Case Keys.Enter

                If Me.m_bIgnoreEnter = True Then
                    Me.m_bIgnoreEnter = False
                Else
                    oItem = Nothing

                    If TryGetSelectedCallItem(lvCallHistory, oItem) Then

                        Me.DoCommandShowCallItem(oItem)

                    End If

                End If

        End Select

    End Sub

    Private Sub lvCallSearch_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCallSearch.DoubleClick

        Dim oItem As CallHistoryItem = Nothing

        If TryGetSelectedCallItem(lvCallSearch, oItem) Then

            ' Same rule as Enter in the search list: dial under the current-entity filter with the
            ' dial-by-Enter option on, otherwise show the item.
            If g_CallSearch.CurrentFilterIsCurrentActEntity And g_Configuration.Tapi.DialTheCurrentActNumberByPressingEnter Then

                Me.DoCommandCallCallItem(oItem)

            Else
                Me.DoCommandShowCallItem(oItem)

            End If

        End If

    End Sub

    Private Sub lvCallHistory_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvCallHistory.DoubleClick

        Dim oItem As CallHistoryItem = Nothing

        If TryGetSelectedCallItem(lvCallHistory, oItem) Then

            Me.DoCommandShowCallItem(oItem)

        End If

    End Sub

#End Region

#Region " ContextMenuStripListViews Events "

    ''' <summary>
    ''' Every menu item is first disabled, so if there is no current list, no selection or the
    ''' lookup fails, the menu still opens with all commands greyed out. Only ToolStripMenuItem
    ''' entries are touched; separators keep their state.
    ''' </summary>
    Private Sub ContextMenuStripListViews_Opening(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuStripListViews.Opening

        Dim SelectedCallItem As CallHistoryItem
        Dim oListView As ListView
        Dim ToolItem As ToolStripItem

        ' The Enter that picks a menu entry would otherwise reach the list's KeyUp handler and run
        ' its Enter action as well.
        Me.m_bIgnoreEnter = True

        For Each ToolItem In Me.ContextMenuStripListViews.Items
            If TypeOf (ToolItem) Is ToolStripMenuItem Then ToolItem.Enabled = False
        Next

        oListView = GetCurrentListView()
        If oListView Is Nothing Then Exit Sub

        Try
            SelectedCallItem = Me.GetSelectedCallItem(oListView)

        Catch ex As Exception
            MsgBox(ex.ToString)

            Exit Sub

        End Try

        If SelectedCallItem Is Nothing Then Exit Sub
        For Each ToolItem In Me.ContextMenuStripListViews.Items
            If TypeOf (ToolItem) Is ToolStripMenuItem Then ToolItem.Enabled = True
        Next

        Me.tsmCallNumberFromSelectedItem.Enabled = SelectedCallItem.CallNumber.Length > 0
        Me.tsmCopyNumber.Enabled = SelectedCallItem.CallNumber.Length > 0
        ' Region, country, number search and both remove commands apply to the call history list
        ' only; in the search list they stay disabled.
        Me.tsmCopyRegion.Enabled = (oListView Is lvCallHistory) And SelectedCallItem.CallArea.Length > 0
        Me.tsmCopyCountry.Enabled = (oListView Is lvCallHistory) And SelectedCallItem.CallCountry.Length > 0
        Me.tsmSearchNumber.Enabled = SelectedCallItem.CallNumber.Length > 0 And (oListView Is lvCallHistory)
        Me.tsmCreateACTHistory.Enabled = SelectedCallItem.RecordType = CallHistoryItemTypes.ACTContact
        ' Showing the entity needs an item of one of the four ACT record types; creating history
        ' needs an ACTContact specifically.
        Me.tsmShowEntity.Enabled = (SelectedCallItem.RecordType = CallHistoryItemTypes.ACTContact) Or
                                   (SelectedCallItem.RecordType = CallHistoryItemTypes.ACTSecondaryContact) Or
                                   (SelectedCallItem.RecordType = CallHistoryItemTypes.ACTCompany) Or
                                   (SelectedCallItem.RecordType = CallHistoryItemTypes.ACTGroup)
        Me.tsmRemoveCallItem.Enabled = (oListView Is lvCallHistory) And lvCallHistory.Items.Count > 0
        Me.tsmRemoveOldCallItems.Enabled = (oListView Is lvCallHistory) And lvCallHistory.Items.Count > 0

        ' Refreshes the copy submenu for the selected item of the current list.
        Me.RefreshCopyMenuItems(Me.tsmCopySelectedItem.DropDownItems, oListView)

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for menu items it has been attached to with
    ''' AddHandler. The text copied is the menu item's Tag, not its caption.
    ''' </summary>
    Private Sub tsmCopySelectedItemValue_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Me.m_bIgnoreEnter = True

            Clipboard.Clear()
            Clipboard.SetText(DirectCast(sender, ToolStripMenuItem).Tag.ToString)

        Catch ex As Exception
            MsgBox(GlobalRes.ErrorWhileCopyToTheClipboard & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)

        End Try

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Does nothing for Nothing. Answer/drop is shown for connected, new outgoing and new incoming
    ''' calls; it offers answer (image 8) for a new incoming call and drop (image 9) otherwise. Hold
    ''' is shown only for connected or held calls and only when m_Tapi.CanHoldCall, offering unhold
    ''' (image 10) for a held call and hold (image 11) otherwise.
    ''' </summary>
    Public Sub UpdateButtons(ByVal oCallItem As CallHistoryItem)

        If oCallItem Is Nothing Then Exit Sub

        If Not Me.tsbHoldOrUnholdCall Is Nothing And Not Me.tsbAnswerOrDropCall Is Nothing Then
            Me.tsbAnswerOrDropCall.Visible = (oCallItem.CallState = CallHistoryItemStates.Connected) Or
                                                (oCallItem.CallState = CallHistoryItemStates.NewOutgoing) Or
                                                (oCallItem.CallState = CallHistoryItemStates.NewIncoming)

            If oCallItem.CallState = CallHistoryItemStates.NewIncoming Then
                Me.tsbAnswerOrDropCall.ImageIndex = 8
                Me.tsbAnswerOrDropCall.ToolTipText = GlobalRes.Call_Answer
            Else
                Me.tsbAnswerOrDropCall.ImageIndex = 9
                Me.tsbAnswerOrDropCall.ToolTipText = GlobalRes.Call_Drop

            End If

            Me.tsbHoldOrUnholdCall.Visible = ((oCallItem.CallState = CallHistoryItemStates.Connected) Or
                                                (oCallItem.CallState = CallHistoryItemStates.OnHold)) And
                                                m_Tapi.CanHoldCall

            If oCallItem.CallState = CallHistoryItemStates.OnHold Then
                Me.tsbHoldOrUnholdCall.ImageIndex = 10
                Me.tsbHoldOrUnholdCall.ToolTipText = GlobalRes.Call_Unhold

            Else
                Me.tsbHoldOrUnholdCall.ImageIndex = 11
                Me.tsbHoldOrUnholdCall.ToolTipText = GlobalRes.Call_Hold
            End If

        End If

    End Sub

    ''' <summary>
    ''' Walks SpeedDialList; an entry whose Number is empty hides its button, and its ToString
    ''' becomes the tooltip. Only indexes 0 to 9 have buttons, and buttons beyond the list's count
    ''' keep their previous state. For example, numbers only at entries 0 and 3 show two buttons and
    ''' the separator.
    ''' </summary>
    Private Sub UpdateSpeedDialButtons()
        Dim CounterCallingNumbers As Integer = 0
        Dim SpeedDialItemExists As Boolean

        For I As Integer = 0 To g_Configuration.SpeedDialList.Count - 1
            SpeedDialItemExists = g_Configuration.SpeedDialList(I).Number <> String.Empty
            If SpeedDialItemExists Then CounterCallingNumbers += 1
            Select Case I
                Case 0
                    Me.tsbSpeedDial0.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial0.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 1
                    Me.tsbSpeedDial1.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial1.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 2
                    Me.tsbSpeedDial2.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial2.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 3
                    Me.tsbSpeedDial3.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial3.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 4
                    Me.tsbSpeedDial4.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial4.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 5
                    Me.tsbSpeedDial5.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial5.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 6
                    Me.tsbSpeedDial6.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial6.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 7
                    Me.tsbSpeedDial7.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial7.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 8
                    Me.tsbSpeedDial8.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial8.ToolTipText = g_Configuration.SpeedDialList(I).ToString

                Case 9
                    Me.tsbSpeedDial9.Visible = SpeedDialItemExists
                    Me.tsbSpeedDial9.ToolTipText = g_Configuration.SpeedDialList(I).ToString

            End Select
        Next
        ' The separator before the speed dial buttons is hidden when no entry has a number.
        Me.ToolStripSeparator1.Visible = CounterCallingNumbers > 0
    End Sub

    Private Sub PrintStatus(ByVal Message As String, Optional ByVal Append As Boolean = False)

        If Append Then
            tspStatus.Text += Message
        Else
            tspStatus.Text = Message
        End If
        ' DoEvents lets the status text repaint while a long operation keeps the UI thread busy.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Each toolbar's selection buttons are disabled first and re-enabled only for a selected item,
    ''' so clearing a selection also disables them. A call button is enabled only when its list is
    ''' also the current list. oCallItem is reused for each lookup, so each If reads only the item
    ''' its own TryGetSelectedCallItem found.
    ''' </summary>
    Public Sub UpdatePanelCallingNumbersAndToolsStripButtons()

        Dim oCallItem As CallHistoryItem = Nothing

        ' Pending UI messages are processed first so the selection and focus read below are
        ' current.
        Application.DoEvents()

        'Calls in History
        Me.tsbCHShowEntity.Enabled = False
        Me.tsbCHCreateHistory.Enabled = False
        Me.tsbCHCallSelectedItem.Enabled = False

        If TryGetSelectedCallItem(Me.lvCallHistory, oCallItem) Then
            Me.tsbCHShowEntity.Enabled = (oCallItem.RecordType = CallHistoryItemTypes.ACTContact) Or
                                            (oCallItem.RecordType = CallHistoryItemTypes.ACTSecondaryContact) Or
                                            (oCallItem.RecordType = CallHistoryItemTypes.ACTCompany) Or
                                            (oCallItem.RecordType = CallHistoryItemTypes.ACTGroup)
            Me.tsbCHCreateHistory.Enabled = oCallItem.RecordType = CallHistoryItemTypes.ACTContact
            Me.tsbCHCallSelectedItem.Enabled = Not String.IsNullOrEmpty(oCallItem.CallNumber) And (Me.GetCurrentListViewType = ListViewType.CallHistory)
        End If

        'Search
        Me.tsbSCShowEntity.Enabled = False
        Me.tsbSCCreateHistory.Enabled = False
        Me.tsbSCCallSelectedItem.Enabled = False
        If TryGetSelectedCallItem(Me.lvCallSearch, oCallItem) Then
            Me.tsbSCShowEntity.Enabled = True
            Me.tsbSCCreateHistory.Enabled = oCallItem.RecordType = CallHistoryItemTypes.ACTContact
            Me.tsbSCCallSelectedItem.Enabled = Not String.IsNullOrEmpty(oCallItem.CallNumber) And (Me.GetCurrentListViewType() = ListViewType.SearchCache)
        End If

        'Call by number
        If TryGetSelectedCallItem(Me.GetCurrentListView(), oCallItem) Then
            ' The panel shows the number as g_Tapi would dial it, parsed together with the item's
            ' country code; without a selection in the current list the panel keeps its previous
            ' text.
            SetPanelCallingNumbers(g_Tapi.GetParsedNumberForCall(oCallItem.CallNumber, oCallItem.CallCountryCode))
        End If

    End Sub

    Private Sub SetPanelCallingNumbers(ByVal sNumbers As String)
        Me.tspCallingNumbers.Text = sNumbers

        ' The count checks keep the image indexes in range: image 12 marks a number, image 13 an
        ' empty panel. With exactly 13 images an empty panel keeps whatever image it had.
        If Me.ilButtonImages.Images.Count >= 13 Then
            If Not String.IsNullOrEmpty(sNumbers) Then
                Me.tspCallingNumbers.Image = Me.ilButtonImages.Images(12)
            ElseIf Me.ilButtonImages.Images.Count >= 14 Then
                Me.tspCallingNumbers.Image = Me.ilButtonImages.Images(13)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks if ActRemote is running and informs the user if not. Then checks if there is an 
    ''' open ACT database and informs the user if there is none.
    ''' </summary>
    Private Function TryGetACTApplication(ByRef ACTApplication As ACTApplication) As Boolean
        Dim ActDatabase As String
        Dim Result As Boolean = False

        ' With the standard connection a local instance is created with an empty URL and must
        ' already be running; otherwise the configured URL is used and the running check is
        ' skipped. ACTApplication is assigned in both branches, so the caller receives an instance
        ' even when False is returned.
        If g_Configuration.ACTRemote.ConnectionStandard Then
            ACTApplication = New ACTApplication("")
            If ACTApplication.IsACTRunning() = False Then
                MsgBox(GlobalRes.msgPleaseStartACTFirst, MsgBoxStyle.Information)
                GoTo NoActDatabaseSelected
            Else
                GoTo CheckCurrentDatabase
            End If
        Else
            ACTApplication = New ACTApplication(g_Configuration.ACTRemote.URL)
        End If


' Both paths that got this far read CurrentDatabase; True is returned only when no error is
' reported and a database name is present.
CheckCurrentDatabase:
        ActDatabase = ACTApplication.CurrentDatabase

        If ACTApplication.HasAnError Then
            ACTApplication.ShowError()
        ElseIf String.IsNullOrEmpty(ActDatabase) Then
            MsgBox(GlobalRes.msgPleaseOpenACTDatabase, MsgBoxStyle.Information)
        Else
            Result = True
        End If
NoActDatabaseSelected:
        Return Result

    End Function


    ''' <summary>
    ''' Checks if the datasource of a call item is the currently active ACT database and warns the user if its not.
    ''' Returns false, if the call should not be performed.
    ''' </summary>
    ''' <param name="ACT">Current Act instance</param>
    ''' <param name="oCallItem">Call item to be checked</param>
    ''' <param name="sQuestion">Text to present the user (if asked)</param>
    ''' <returns>true: can be called | false: not okay to dial</returns>
    Private Function CheckACTDatabase(ByVal ACT As ACTApplication, ByVal oCallItem As CallHistoryItem, ByVal sQuestion As String) As Boolean

        ' The database name comes from the configured data source when RecordSource names one,
        ' otherwise from the third comma-separated field of RecordSource itself. For example, "a,
        ' b, Contacts" yields "Contacts"; a source with fewer than three fields leaves the name
        ' empty and the function returns False without asking.
        Dim DataSource As DataSourceItem = g_Configuration.DataSourceList.Item(oCallItem.RecordSource)
        Dim ACTDatabase As String = ""

        'Get Act database name
        If DataSource Is Nothing Then
            If oCallItem.RecordSource.Length > 0 Then
                If oCallItem.RecordSource.Split(","c).Length >= 3 Then
                    ACTDatabase = oCallItem.RecordSource.Split(","c)(2).Trim
                End If
            End If
        Else
            ACTDatabase = DataSource.DataQuery
        End If

        'Check ACT database
        If ACTDatabase.Length > 0 Then
            'Database is known

            If ACT.CurrentDatabase.ToLower = ACTDatabase.ToLower Then
                'Open in ACT and record ACTDatabase are the same => ok
                Return True
            Else
                'Open in ACT and record ACTDatabase differ => ok?
                If MsgBox(String.Format(GlobalRes.msgACTRecordDatabaseIsNotCurrentDatabase, ACTDatabase, ACT.CurrentDatabase) & vbNewLine & sQuestion, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            'Database is not known => not ok
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sets the background colors of the ListView items and of the column SortedColumnIndex.
    ''' </summary>
    ''' <param name="oListView">The ListView</param>
    ''' <param name="SortedColumnIndex">The column Index from the sorted column.</param>
    Public Sub SetBackgroundColorsInListView(ByVal oListView As ListView, ByVal SortedColumnIndex As Integer)

        Dim oHeader As ExtendedColumnHeader
        Dim Index As Integer
        Dim oCallItem As CallHistoryItem

        Dim dtCallStartDateCallitem As DateTime
        Dim dtCallStartDateToday As DateTime
        Dim iDayDifference As Integer

        Dim oBackColor As Color
        Dim OHslColor As HslColor

        If oListView Is Nothing Then Exit Sub

        oHeader = DirectCast(oListView.Columns(SortedColumnIndex), ExtendedColumnHeader)
        oBackColor = oListView.BackColor
        ' Only the date part is compared, so a call at any time yesterday counts as exactly one
        ' day old.
        dtCallStartDateToday = New DateTime(Now.Year, Now.Month, Now.Day)

        For Index = 0 To oListView.Items.Count - 1

            ' A fresh HslColor is built from the list's back colour for each row, so darkening
            ' never accumulates from one row to the next.
            OHslColor = HslColor.FromRgbColor(oBackColor)

            Select Case oHeader.DataType
                Case DbType.Date
                    ' Items are looked up by their Tag Guid in g_CallHistory, which is why
                    ' ListViews_ColumnClick skips colouring while g_CallHistory is Nothing.
                    oCallItem = g_CallHistory.GetItem(DirectCast(oListView.Items(Index).Tag, Guid))
                    dtCallStartDateCallitem = New DateTime(oCallItem.CallStartDate.Year, oCallItem.CallStartDate.Month, oCallItem.CallStartDate.Day)
                    iDayDifference = dtCallStartDateToday.Subtract(dtCallStartDateCallitem).Days

                    iDayDifference = Math.Min(10, Math.Max(0, iDayDifference))

                    If iDayDifference > 0 Then
                        OHslColor.Darken(iDayDifference * 4)
                    End If

                    'Color the sorted column
                    oListView.Items(Index).UseItemStyleForSubItems = False
                    oListView.Items(Index).SubItems(SortedColumnIndex).BackColor = OHslColor.ToRgbColor

                Case Else
                    ' Any other sort type returns each row to whole-item styling with the list's
                    ' back colour, clearing the date shading from an earlier sort.
                    oListView.Items(Index).UseItemStyleForSubItems = True
                    oListView.Items(Index).BackColor = oBackColor

            End Select
        Next

    End Sub

End Class
