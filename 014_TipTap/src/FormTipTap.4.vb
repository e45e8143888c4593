' Handles the main form's commands: switching the telephony monitor on and off, editing the
' configuration, rebuilding the search cache, showing the call popup, dialing, copying call data
' to the clipboard, and looking up callers by reverse search on the web. Editing the configuration
' deactivates telephony first, reactivates it afterwards and refreshes the panels. When the search
' cache or protocol changed, it ends by closing the form with a Retry result. Reverse search runs
' from DoCommandSearchNumber through RekRufIdent to a manager object. The older path,
' RekRufIdentOld, picks per-country URL masks and patterns and feeds them through TryRekRufIdent,
' which retries with altered numbers, and TryRufIdent, which fetches and parses one page. Handlers
' share the form's telephony object, call buffer, popup form and the call-buffer timer, which
' several of them stop and restart.
Imports System.Threading
Imports System.Text.RegularExpressions

Partial Public Class FormTipTap
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for a number, runs the analyzer on it and shows the parts the analyzer split it into.
    ''' </summary>
    Public Sub Test1()

        Dim _number As String = InputBox("Nummer")

        ' Analyze fills the analyzer's properties, which the message box reads back afterwards.
        m_NumberAnalyzer.Analyze(_number)

        MsgBox("Number: " & _number & _
               vbCrLf & "Filtered: " & m_NumberAnalyzer.FilterdNumber & _
               vbCrLf & "Country: " & m_NumberAnalyzer.CountryCode & _
               vbCrLf & "AreaCode: " & m_NumberAnalyzer.AreaCode & _
               vbCrLf & "LocalCode: " & m_NumberAnalyzer.LocalCode, MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Builds one fixed history item and adds it to the call history, showing any error the history
    ''' reports.
    ''' </summary>
    Public Sub Test2()

        Dim oItem As New CallHistoryItem
        With oItem
            .CallID = Guid.NewGuid
            .CallNumber = "00494102555010"
            .CallCountryCode = "49"
            .CallCountry = "Deutschland"
            .CallAreaCode = "04102"
            .CallArea = "Ahrensburg"
            .CallDirection = CallHistoryItemDirection.Incoming
            .CallState = CallHistoryItemStates.Disconnected
            ' The start lies 11 minutes 34 seconds before now, so the stored call lasts that long.
            .CallStartDate = Now.Subtract(New TimeSpan(0, 11, 34))
            .CallEndDate = Now
            .RecordType = CallHistoryItemTypes.Unkown
            .RecordName = "Max Mustermann"
            .RecordLocation = "Ahrensburg"
            .RecordDescription = "Ihr Act!-Partner im deutschsprachigem Raum."
        End With

        g_CallHistory.AddHistoryItem(oItem)

        ' The history reports failures through a flag and message rather than by throwing.
        If g_CallHistory.HasAnError Then
            MsgBox(g_CallHistory.ErrorMessage, MsgBoxStyle.OkOnly)
        End If

    End Sub

    Public Sub Test4()
        GC.Collect()
    End Sub

#Region "CommandHandlers..."

    ''' <summary>
    ''' Icon index 0 marks the monitor as active and 1 as inactive.
    ''' </summary>
    Private Sub DoCommandActivateTAPI()

        'TAPI einschalten, das TAPI Modul erledigt den Rest
        If g_Configuration.Tapi.DeviceName.Length = 0 Then
            MsgBox(GlobalRes.msgBeforeActivateTAPISelectTAPIDevice, MsgBoxStyle.Information)
            ' With no device configured, the user goes to the TAPI tab. DoCommandEditConfiguration
            ' calls this method again only if a device name was entered, so this recursion ends
            ' when the dialog leaves the name empty.
            DoCommandEditConfiguration(Configuration.ConfigurationTab.TAPI)
            Me.tsbActivateTapiMonitor.ImageIndex = 1

        Else

            'check if tapi device is available...
            If String.Compare(g_Configuration.Tapi.DeviceName, GlobalRes.NoTAPIDevice, True) <> 0 Then
                ' The device name is compared case-insensitively with the resource text meaning
                ' "no device"; only a real device name is passed to Activate.
                m_Tapi.Activate(g_Configuration.Tapi.DeviceName)
            Else
                MsgBox(GlobalRes.msgBeforeActivateTAPISelectTAPIDevice, MsgBoxStyle.Exclamation)
            End If

            'check if activation worked...
            If m_Tapi.IsActive = False Then

                ' IsActive is checked in both branches, so the icon follows the real state even
                ' when activation was never attempted.
                Me.tsbActivateTapiMonitor.ImageIndex = 1
                If m_Tapi.HasAnError Then
                    MsgBox(m_Tapi.ErrorMessage, MsgBoxStyle.Exclamation)
                End If

            Else
                Me.tsbActivateTapiMonitor.ImageIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deactivates telephony and sets the inactive icon.
    ''' </summary>
    Private Sub DoCommandDectivateTAPI()
        'TAPI abschalten...
        m_Tapi.Deactivate()
        Me.tsbActivateTapiMonitor.ImageIndex = 1
    End Sub

    ''' <summary>
    ''' Runs the configuration dialog with telephony switched off, so new settings take effect when
    ''' it is reactivated afterwards. Panels and buttons are refreshed in every case. A reset runs
    ''' last because it closes the form.
    ''' </summary>
    Private Sub DoCommandEditConfiguration(ByVal TabPage As Configuration.ConfigurationTab)

        Dim _ResetTAPIDEviceNecessary As Boolean = False
        m_bIgnoreEnter = True

        Dim _frm As New Configuration.FormConfiguration

        'TAPI dekativieren...
        DoCommandDectivateTAPI()

        'dialog anzeigen...
        With _frm
            .SetConfigurationValues(m_Tapi)
            ' The tab enum value is used as the page index, so its order must match the order of
            ' the dialog's tabs.
            .TabControl.SelectedTab = .TabControl.TabPages(TabPage)
            Dim _DialogResult As DialogResult = .ShowDialog

            ' Any result other than Cancel counts as accepted.
            If _DialogResult <> Windows.Forms.DialogResult.Cancel Then

                ' A reset is only flagged while the main form is visible. For example, a protocol
                ' change made before the form is shown does not trigger a reset.
                If .SearchCacheChanged Or .TAPIProtocolChanged Then
                    'tapi reset notwendig

                    If Me.Visible Then
                        'only when we where able to create the menus...
                        'have to reset the call monitor when the protocol changes
                        _ResetTAPIDEviceNecessary = True
                    End If

                End If

                ' A changed column layout requires the history list to be filled again.
                If _frm.ColumnsChanged Then
                    'Daten müssen neu angezeigt werden...
                    g_CallHistory.ShowInListView()
                End If
            End If
        End With
        ' The dialog is disposed only after all of its change flags have been read.
        _frm.Dispose()

        'TAPI einschalten...
        If g_Configuration.Tapi.DeviceName.Length > 0 Then DoCommandActivateTAPI()

        'Dialogbuttons true setzen...
        UpdateSpeedDialButtons()
        UpdateCountPanels()
        UpdatePanelCallingNumbersAndToolsStripButtons()

        'esetech...
        If _ResetTAPIDEviceNecessary Then
            ' Placed after the refresh calls because DoCommandResetTipTap may close this form.
            DoCommandResetTipTap()
        End If
    End Sub

    ''' <summary>
    ''' Closes the main form with a Retry result. When no data source is defined, it first offers to
    ''' add one. Yes opens the search-cache tab and returns without closing. No still closes the
    ''' form.
    ''' </summary>
    Private Sub DoCommandResetTipTap()

        If g_Configuration.DataSourceList.Count = 0 Then
            If MsgBox(GlobalRes.ErrorNoDatatSourceForSearchCacheDefined & vbCrLf & _
                      GlobalRes.msgDoYouWantToAddDataSources, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                DoCommandEditConfiguration(Configuration.ConfigurationTab.SearchCache)
                Exit Sub
            End If
        End If

        ' For a form shown modally, setting DialogResult already ends the dialog; Close also
        ' covers the non-modal case.
        Me.DialogResult = Windows.Forms.DialogResult.Retry
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the search cache from every configured data source. The call-buffer timer is paused
    ''' during the rebuild and afterwards set back to the state it had before.
    ''' </summary>
    Private Sub DoCommandResetSearchCache()

        ' Saving the state first lets the final line restore it, even when there are no data
        ' sources and nothing was stopped.
        Dim bCallPufferTimerEnabled As Boolean = Me.TimerCallPuffer.Enabled

        If g_Configuration.DataSourceList.Count <> 0 Then

            'daten aus adressbuch holen
            Cursor = Cursors.WaitCursor
            Me.TimerCallPuffer.Enabled = False

            g_frmSplashScreen.Visible = True
            ' Reset clears the cache before the list view is attached and the cache is filled
            ' again.
            g_CallSearch.Reset()
            g_CallSearch.ListView = Me.lvCallSearch

            Dim _Entry As Configuration.Settings.DataSourceItem
            For Each _Entry In g_Configuration.DataSourceList
                ' Only entries of the ACT type load data; entries of any other type are passed
                ' over.
                Select Case _Entry.Type

                    Case Configuration.TipTapDataSourceType.ACT
                        g_CallSearch.FillWithACTData(_Entry.Name, _Entry.Connection, _Entry.DataQuery, _Entry.Tag)

                End Select

                ' The error flag is checked after each entry, so one message appears per failing
                ' source and the loop carries on.
                If g_CallSearch.HasAnError Then
                    MsgBox(g_CallSearch.ErrorMessage)
                End If
            Next

            UpdateCountPanels()
        End If

        ' The splash screen, cursor and status line are reset whether or not any source was
        ' loaded.
        g_frmSplashScreen.Visible = False
        Me.Cursor = Cursors.Default
        PrintStatus(String.Empty, False)

        Me.TimerCallPuffer.Enabled = bCallPufferTimerEnabled
    End Sub

    ''' <summary>
    ''' Shows the call popup for an item, and speaks it if configured. The popup form is created
    ''' once and then reused.
    ''' </summary>
    Private Sub DoCommandPopup(oCallItem As CallHistoryItem)

        If m_frmCallInfo Is Nothing Then
            m_frmCallInfo = New FormCallInfo
            m_frmCallInfo.Show()
            ' The new popup is moved far off screen right after Show, so it exists without being
            ' visible until PopUp is called.
            m_frmCallInfo.Top = -32000
        End If

        ' While the popup is already active, a new item is ignored and the stored popup item keeps
        ' the earlier call.
        If m_frmCallInfo.IsActive = False Then
            m_oPopupCallItem = oCallItem

            ' Call CallInfo Popup
            m_frmCallInfo.PopUp(oCallItem)

            ' Speak CallItem
            If g_Configuration.SpeechSynthesizer.SpeakCallInfoOnPopup Then
                DoCommandSpeakCallItem(oCallItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the dial dialog. For a connected or newly outgoing call it only shows the call's
    ''' number. Otherwise it pre-fills a number found on the clipboard and dials what the user
    ''' confirms.
    ''' </summary>
    Private Sub DoCommandDialNumber(oCallItem As CallHistoryItem)
        Dim _frmDialNumber As FormDialNumber = Nothing

        m_bIgnoreEnter = True
        ' The local variable starts as Nothing, so a new dialog is created on every call and
        ' disposed at the end.
        If _frmDialNumber Is Nothing Then _frmDialNumber = New FormDialNumber(m_Tapi)

        'check if call is active...
        If oCallItem IsNot Nothing AndAlso ((oCallItem.CallState = CallHistoryItemStates.Connected) Or (oCallItem.CallState = CallHistoryItemStates.NewOutgoing)) Then
            'call is already connected or will be connected soon...
            _frmDialNumber.Init(oCallItem, oCallItem.CallNumber)
            _frmDialNumber.ShowDialog()
        Else
            Dim oClipboardManager As New ClipboardManager
            Dim sNumber As String = String.Empty

            'scan for number...
            If oClipboardManager.ScanForNumber() Then
                ' The clipboard number is rebuilt from area code and local code joined by a space.
                ' Trim drops the space when one part is empty. The result is passed with its
                ' country code to the telephony object for formatting.
                If g_Tapi.CurrentCountryCode = oClipboardManager.Number.CountryCode Then
                    'change to local number...
                    sNumber = m_Tapi.GetParsedNumberForCall(Trim(oClipboardManager.Number.AreaCode & " " & oClipboardManager.Number.LocalCode), oClipboardManager.Number.CountryCode)
                Else
                    sNumber = m_Tapi.GetParsedNumberForCall(Trim(oClipboardManager.Number.AreaCode & " " & oClipboardManager.Number.LocalCode), oClipboardManager.Number.CountryCode)
                End If
            End If

            'init...
            _frmDialNumber.Init(oCallItem, sNumber)
            ' The buffer timer is paused while the modal dialog is open and switched on again at
            ' the end on every path.
            Me.TimerCallPuffer.Enabled = False
            If _frmDialNumber.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                ' The number is read from the dialog's text box, so edits the user made are used;
                ' an empty box dials nothing.
                sNumber = _frmDialNumber.txbNumbers.Text
                'wählen....
                If sNumber <> String.Empty Then
                    DoCommandCallNumber(sNumber)
                End If
            End If
        End If

        Me.TimerCallPuffer.Enabled = True
        If _frmDialNumber IsNot Nothing Then
            _frmDialNumber.Dispose()
            _frmDialNumber = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Dials the selected item's number after formatting it with its country code. Nothing happens
    ''' for an empty number or for any other list type.
    ''' </summary>
    Private Sub DoCommandCallCallItem(oCallItem As CallHistoryItem)

        If oCallItem Is Nothing Then Exit Sub

        If oCallItem.CallNumber.Length > 0 Then
            'welche liste?
            Select Case GetCurrentListViewType()
                Case FormTipTap.ListViewType.CallHistory
                    DoCommandCallNumber(g_Tapi.GetParsedNumberForCall(oCallItem.CallNumber, oCallItem.CallCountryCode))

                Case FormTipTap.ListViewType.SearchCache
                    DoCommandCallNumber(g_Tapi.GetParsedNumberForCall(oCallItem.CallNumber, oCallItem.CallCountryCode))

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Copies the first selected row of the current list view as one "Column: value" line per
    ''' column, for example "Number: 0301234567". When the item is Nothing, the text stays empty.
    ''' </summary>
    Private Sub DoCommandCopyAll(oCallItem As CallHistoryItem)
        Dim i As Integer
        Dim oListView As ListView
        Dim _txt As New System.Text.StringBuilder
        Dim _str As String

        If oCallItem IsNot Nothing Then

            oListView = GetCurrentListView()

            For i = 0 To oListView.Columns.Count - 1
                _str = oListView.SelectedItems(0).SubItems(i).Text
                _txt.AppendLine(String.Format("{0}: {1}", oListView.Columns(i).Text, _str))
            Next
        End If

        ' Clipboard failures, such as the clipboard being held by another process, are caught and
        ' ignored here and in the other copy commands.
        Try
            Clipboard.SetDataObject(_txt.ToString)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' In the history list the stored number is copied as is; in the search cache it is copied in
    ''' the formatted form used for dialing.
    ''' </summary>
    Private Sub DoCommandCopyNumber(oCallItem As CallHistoryItem)

        If oCallItem Is Nothing Then Exit Sub

        If oCallItem IsNot Nothing Then
            If oCallItem.CallNumber.Length > 0 Then
                Try
                    Select Case GetCurrentListViewType()
                        Case FormTipTap.ListViewType.CallHistory
                            Clipboard.SetDataObject(oCallItem.CallNumber)

                        Case FormTipTap.ListViewType.SearchCache
                            Clipboard.SetDataObject(g_Tapi.GetParsedNumberForCall(oCallItem.CallNumber, oCallItem.CallCountryCode))

                    End Select
                Catch ex As Exception
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the item's area name when it is not empty.
    ''' </summary>
    Private Sub DoCommandCopyRegion(oCallItem As CallHistoryItem)

        If oCallItem Is Nothing Then Exit Sub

        If oCallItem IsNot Nothing Then
            If oCallItem.CallArea.Length > 0 Then
                Try
                    Clipboard.SetDataObject(oCallItem.CallArea)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the item's country name when it is not empty.
    ''' </summary>
    Private Sub DoCommandCopyCountry(oCallItem As CallHistoryItem)
        If oCallItem Is Nothing Then Exit Sub

        If oCallItem IsNot Nothing Then
            If oCallItem.CallCountry.Length > 0 Then
                Try
                    Clipboard.SetDataObject(oCallItem.CallCountry)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs a reverse search for the item's number and stores any description found in the history
    ''' and in the detail box. Each stage has its own error message, so a failure in one stage does
    ''' not stop the next.
    ''' </summary>
    Private Sub DoCommandSearchNumber(oCallItem As CallHistoryItem)
        Dim sDescription As String = String.Empty
        Dim sCountryCode As String = String.Empty
        Dim sPhoneNumber As String

        If oCallItem Is Nothing Then Exit Sub

        Cursor = Cursors.WaitCursor
        sPhoneNumber = oCallItem.CallNumber
        PrintStatus(String.Format(GlobalRes.txtInverseSearchX, sPhoneNumber), False)

        'Füllen der variable für den anrufenden Staat...
        Try
            ' The country code comes from the item, otherwise from the telephony object, and "49"
            ' is used when both are empty.
            If oCallItem.CallCountryCode.Length = 0 Then
                If m_Tapi.CurrentCountryCode.Length = 0 Then
                    'Entwickler
                    sCountryCode = "49"
                Else
                    sCountryCode = m_Tapi.CurrentCountryCode
                End If
            Else
                sCountryCode = oCallItem.CallCountryCode
            End If
        Catch ex As Exception
            MsgBox(GlobalRes.ErrorWhileGettingCountryCodeForInverseSearch & vbCrLf & ex.Message)
        End Try

        'lesen der rückwärtssuchinfos aus dem internet...
        Try
            sDescription = RekRufIdent(sPhoneNumber, sCountryCode)
        Catch ex As Exception
            MsgBox(GlobalRes.ErrorWhileInverseSearch & vbCrLf & ex.Message)
        End Try

        'Übergabe der information an die Datenbank und die detailanzeige...
        Try
            ' The description starts empty, so a failed or empty lookup leaves the stored record
            ' unchanged.
            If sDescription.Length > 0 Then
                oCallItem.RecordDescription = sDescription
                ' The history item is updated with the new description.
                g_CallHistory.UpdateHistoryItem(oCallItem, True)
                Me.txbDescription.Text = oCallItem.RecordDescription
            End If
        Catch ex As Exception
            MsgBox(GlobalRes.ErrorWhileShowingResultOfInverseSearch & vbCrLf & ex.Message)
        End Try

        PrintStatus(String.Empty, False)
        ' The timer is switched on at the end no matter what state it had before.
        Me.TimerCallPuffer.Enabled = True
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Creates the reverse-search manager if needed and shows its error when the provider test
    ''' fails.
    ''' </summary>
    Private Sub DoCommandRufIdentTest()
        Cursor = Cursors.WaitCursor

        If m_oRufIdent Is Nothing Then m_oRufIdent = New RufIdentManager

        If m_oRufIdent.TryTestProviders = False Then
            m_oRufIdent.ShowError(MsgBoxStyle.Exclamation, Nothing)
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub DoCommandTest()
        Dim oCallItem As CallHistoryItem

        ' Acts only on the selected history item, and only when it is a new incoming call, by
        ' accepting it with a fixed text.
        oCallItem = GetSelectedCallItem(Me.lvCallHistory)
        If oCallItem Is Nothing Then Exit Sub

        Select Case oCallItem.CallState
            Case CallHistoryItemStates.NewIncoming
                m_Tapi.AcceptCall(oCallItem, "Ich kann leider keinen Anruf entgegennehmen.")
                If m_Tapi.HasAnError Then MsgBox(m_Tapi.ErrorMessage)

        End Select

    End Sub

    ''' <summary>
    ''' Turns a telephony event value into a new incoming item and adds it to the call buffer. Empty
    ''' values are ignored.
    ''' </summary>
    Private Sub DoCommandCallEvent(sValue As String)
        Dim oCallItem As CallHistoryItem

        If String.IsNullOrEmpty(sValue) Then Exit Sub

        ' While an earlier event is still being buffered, a new one is only counted as missed and
        ' then dropped.
        If m_TapiEventAktiv Then
            'fehlermelde, da TapiEvent schon auf Bearbeitung wartet...
            m_lMissedCallEventCounter += 1
            Exit Sub
        End If

        m_TapiEventAktiv = True

        'im zweifel kann jemand anrufen...
        'set currentphone Call number...
        oCallItem = New CallHistoryItem
        With oCallItem
            .CallID = Nothing
            ' String.Copy gives the item its own string instance instead of sharing the event's.
            .CallNumber = String.Copy(sValue)
            .CallStartDate = DateTime.Now
            .CallState = CallHistoryItemStates.NewIncoming
            .CallAddress = String.Empty
            .CallDirection = CallHistoryItemDirection.Incoming

        End With

        m_CallBuffer.Add(oCallItem)
        UpdateCountPanels()
        m_TapiEventAktiv = False

    End Sub

    ''' <summary>
    ''' Delegates the lookup to the reverse-search manager, creating it on first use. The result
    ''' starts empty and is returned as the manager leaves it through the ByRef argument.
    ''' </summary>
    Private Function RekRufIdent(PhoneNumber As String, CountryCode As String) As String
        Dim _Result As String = String.Empty

        If m_oRufIdent Is Nothing Then m_oRufIdent = New RufIdentManager

        m_oRufIdent.TryGetNameForSimilarPhoneNumbers(PhoneNumber, CountryCode, _Result)

        Return _Result

    End Function

    ''' <summary>
    ''' Normalizes the number to national form, then queries country-specific providers until one
    ''' returns text. For example, "0049301234567" with country "49" becomes "301234567" and then
    ''' "0301234567".
    ''' </summary>
    Private Function RekRufIdentOld(PhoneNumber As String, CountryCode As String) As String

        Dim _Pattern As String
        Dim _URLPattern As String
        Dim _Result As String = String.Empty
        Dim s As String

        'vorbereiten der nummer
        If CountryCode.Length > 0 Then
            'landesvorwahl entfernen...
            s = "00" & CountryCode
            ' The length check keeps a number that consists only of the prefix.
            If (PhoneNumber.IndexOf(s) = 0) And (PhoneNumber.Length > s.Length) Then PhoneNumber = PhoneNumber.Substring(s.Length)
        End If

        'ist die rufnummer nicht nur intern?...
        If (PhoneNumber.Length > 0) AndAlso (PhoneNumber.Substring(0, 1) <> "0") Then PhoneNumber = "0" & PhoneNumber

        'hole informationen über anrufer mit allgemeinem pattern...
        Select Case CountryCode
            ' Each case sets a URL mask with a {0} slot for the number and a regex whose named
            ' groups Name and Address hold the listing.
            Case "49"
                'rückwärtssuche in deutschland...
                _URLPattern = "http://www.11880.com/rueckwaertssuche/{0}"
                _Pattern = "<h[123]\s*(class=""title"" itemprop=""name""|itemprop=""name"" class=""title"")[^>]*>[\s\n]*(?<Name>.*?)[\s\n]*</h[123]>[\s\n].*?<div.*?itemprop=""address""[^>]*>(?<Address>.*?)[\s\n]*</div>.*?"

                ' For "49", up to three providers are tried in order, each only when the ones
                ' before returned nothing.
                TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result)

                'Das Telefonbuch ist nur nach einem weiter geleitet. wenn die erste Suchanfrage nichts ergab, irrelevent!
                If String.IsNullOrEmpty(_Result) Then
                    _URLPattern = "https://www.dastelefonbuch.de/R%C3%BCckw%C3%A4rts-Suche/{0}"
                    _Pattern = "<span itemprop=""name"">(?<Name>.*?)</span>.*?<address>(?<Address>.*)</address>"
                    ' A False result means the page could not be fetched, and the search ends with
                    ' the result gathered so far.
                    If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then
                        Return _Result
                    End If
                End If

                'Das Telefonbuch ist nur nach einem weiter geleitet. wenn die erste Suchanfrage nichts ergab, geht diese URL!
                If String.IsNullOrEmpty(_Result) Then
                    _URLPattern = "https://www.dasoertliche.de/Controller?form_name=search_inv&page=5&context=4&action=43&ph={0}"
                    _Pattern = "<div class=""counter"">(?<Number>\d+)</div>.*?<span[^>]*>[\s\n]*(?<Name>.*?)[\s\n]*</span>.*?<address>[\s\n]*(?<Address>.*?)[\s\n]*</address>"
                    If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then
                        Return _Result
                    End If
                End If

            Case "41"
                'rückwärtssuche in der schweiz...
                _URLPattern = "http://tel.search.ch/?was={0}"
                _Pattern = "</div>\s*<h1>(<a[^>]+>|)(?<Name>.*?)(</a>|)</h1>.*?<div class=""tel-[\w\-]*address"">(?<Address>.*?)</div>"
                If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then Return _Result

            Case "43"
                'rückwärtssuche in österreich...
                'Neue URL für Reversiv sucheOesterreich
                _URLPattern = ("http://www.telefonabc.at/result.aspx?what={0}")
                _Pattern = "<h[123] itemprop=""name""[^>]*>(?<Name>.*?)</h[123]>.*?<div class=""address""[^>]+>.*?<span itemprop=[^>]+>(?<Address>.*?)(<br>)*[\s\n]*</div>"
                If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then Return _Result

            Case "31"
                'rückwärtssuche in den niederlanden...
                _URLPattern = "http://www.nummerid.com/result.php?input_telefoon={0}"
                _Pattern = "<tr class=""result_row2"">[\s\n]*<td class=""result_colom"" colspan=""2"">[\s\n]*(?<Number>[^<]+)</td>[\s\n]*<td class=""result_colom"" colspan=""2"">[\s\n]*(?<Name>[^<]+)</td>[\s\n]*<td class=""result_colom"" colspan=""2"">(?<Address>.*)<td class=""result_colomoptions"">"
                If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then Return _Result
                ' The second provider is tried only when the first found no listing.
                If String.IsNullOrEmpty(_Result) Then
                    _URLPattern = "http://www.gevonden.cc/telefoonnummer/{0}/lastname/"
                    _Pattern = "<meta name=""description"" content=""(?<Name>.+?) [0-9]+"" />"
                    If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then Return _Result
                End If

            Case "1"
                'rückwärtssuche in den USA...
                _URLPattern = "http://www.phonenumber.com/business/reverse_phone?phone_number={0}"
                ' Pattern compatible with the new template
                _Pattern = "(<div class=""bs_result mapped_result "" id=""result_[0-9]+"">.*?<p class=""result_name"">[\s\n]*(?<Name>.*?)[\s\n]*</p>.*?<div class=""address"">(?<Address>.*?)[\s\n]*</div>.*?</div>[\s\n]*</div>[\s\n]*)+"

                If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then Return _Result

            ' Any other country code uses the same provider as "49", with a looser pattern.
            Case Else
                'rückwärtssuche in deutschland...
                _URLPattern = "http://www.11880.com/rueckwaertssuche/{0}"
                _Pattern = "<h[123].*?itemprop=""name""[^>]*>[\s\n]*(?<Name>.*?)[\s\n]*</h[123]>[\s\n]*.*?<div.*?(itemprop|class)=""address\s*""[^>]*>[\s\n]*<(div|p)[^>]*>(?<Address>.*?)[\s\n]*</(div|p)>[\s\n]*</div>"

                If TryRekRufIdent(PhoneNumber, _URLPattern, _Pattern, _Result) = False Then Return _Result

        End Select

        'zurück zur hauptsub
        Return _Result

    End Function

    ''' <summary>
    ''' Tries to find information about the searched phone number (rufident)
    ''' </summary>
    ''' <param name="PhoneNumber">phone number to search</param>
    ''' <param name="sURLMask">URL Mask</param>
    ''' <param name="sRegExp">RegExp to parse information</param>
    ''' <param name="sResult">String</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function TryRufIdent(PhoneNumber As String, sURLMask As String, sRegExp As String, ByRef sResult As String) As Boolean

        ' Fetches one result page for the number and joins every Name/Address capture into one
        ' string, for example "A, Street 1, Town; B, Road 2, City". It returns False only when
        ' fetching fails; True with an empty result means nothing was found.
        Dim i As Integer
        Dim j As Integer
        Dim sName As String
        Dim sAddress As String
        Dim sResultTemp As String
        ' A single-keyword array holding the number is passed to the browser together with the
        ' mask.
        Dim sKeywords(0) As String
        Dim oHttpBrowser As HTTPBrowser
        Dim RegExpOptions As RegexOptions

        sResultTemp = String.Empty
        ' The result is cleared first, so callers see an empty string when fetching fails.
        sResult = sResultTemp


        'starte browsing 1 0
        sKeywords(0) = PhoneNumber

        'anzeige in der statusbar
        PrintStatus(String.Format(GlobalRes.txtInverseSearchX, PhoneNumber), False)

        'create new HTTPBrowser instance
        RegExpOptions = RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled Or RegexOptions.Singleline
        ' ExplicitCapture keeps the patterns' unnamed parentheses from capturing. Singleline lets
        ' ".*?" run across the lines of the HTML.
        oHttpBrowser = New HTTPBrowser(sURLMask, sKeywords, sRegExp, RegExpOptions)

        ' Try to browse
        oHttpBrowser.Browse()

        ' Returning False makes TryRekRufIdent stop trying further numbers.
        If (oHttpBrowser.HasAnError) Then
            Return False
        End If

        'Anzeige in der Statusbar des Host
        PrintStatus(String.Format(GlobalRes.txtInverseSearchX, PhoneNumber) & " " & oHttpBrowser.BrowsedHost & "...", False)

        ' Search
        oHttpBrowser.Search()

        sName = String.Empty
        sAddress = String.Empty

        If (oHttpBrowser.MatchCount > 0) Then
            For i = 0 To oHttpBrowser.MatchCount - 1

                If oHttpBrowser.CaptureCount(i) > 0 Then
                    ' Each match can hold several captures; every capture pair becomes its own
                    ' entry.
                    For j = 0 To oHttpBrowser.CaptureCount(i) - 1

                        sName = oHttpBrowser.Match(i, "Name", j).Trim
                        sAddress = oHttpBrowser.Match(i, "Address", j).Trim

                        'replace all white spaces..
                        If sName.Length > 0 Then
                            'eine Name einschliesslich anhang ab stelle 1
                            'Geschäftsname entfernen
                            sName = oHttpBrowser.GetTextOnly(sName)
                            ' After the tags are stripped, line breaks and repeated spaces are
                            ' collapsed. Commas are tidied and a trailing one is dropped, so " Foo
                            ' Ltd ," becomes "Foo Ltd".
                            sName = oHttpBrowser.RemoveWhiteSpaceAndEnter(sName)
                            sName = oHttpBrowser.RemoveMultiSpaces(sName)
                            'komma fehler suchen
                            sName = sName.Replace(" ,", ",")
                            sName = sName.Replace(",,", ",")
                            'komma am ende suchen
                            If sName.Length > 0 AndAlso sName.Substring(sName.Length - 1) = "," Then
                                sName = sName.Substring(0, sName.Length - 1)
                            End If
                            ' A leading "1. " list counter is removed, so "1. Foo" becomes "Foo".
                            If sName.IndexOf("1. ") = 0 Then
                                sName = sName.Substring(3)
                            End If
                        End If

                        If sAddress.Length > 0 Then
                            ' Line-break and closing tags become ", " before the tags are
                            ' stripped, so "Street 1<br>Town" reads "Street 1, Town".
                            sAddress = sAddress.Replace("<br />", ", ")
                            sAddress = sAddress.Replace("<br>", ", ")
                            sAddress = sAddress.Replace("</div>", ", ")
                            sAddress = sAddress.Replace("</p>", ", ")
                            'Strasse 
                            sAddress = oHttpBrowser.GetTextOnly(sAddress)
                            sAddress = oHttpBrowser.RemoveWhiteSpaceAndEnter(sAddress)
                            sAddress = oHttpBrowser.RemoveMultiSpaces(sAddress)
                            'komma fehler suchen
                            sAddress = sAddress.Replace(" ,", ",")
                            sAddress = sAddress.Replace(",,", ",")
                            'komma suche
                            If sAddress.Length > 0 AndAlso sAddress.Substring(sAddress.Length - 1) = "," Then
                                sAddress = sAddress.Substring(0, sAddress.Length - 1)
                            End If
                        End If

                        ' Entries with neither a name nor an address are skipped, and no separator
                        ' is added for them.
                        If sName.Length = 0 And sAddress.Length = 0 Then Continue For

                        If sResultTemp.Length > 0 Then
                            sResultTemp = sResultTemp & "; "
                        End If

                        If sName.Length = 0 Then
                            sResultTemp = sResultTemp & sAddress.Trim
                        ElseIf sAddress.Length = 0 Then
                            sResultTemp = sResultTemp & sName.Trim
                        Else
                            ' The joined text is tidied again because cleaned parts can still
                            ' create " ," or ",," at the join.
                            sResultTemp = sResultTemp & String.Format("{0}, {1}", sName.Trim, sAddress.Trim).Replace(" ,", ",").Replace(",,", ",").Trim
                        End If
                    Next
                End If
            Next
        End If

        sResult = sResultTemp

        Return True
    End Function

    ''' <summary>
    ''' Runs TryRufIdent first for the exact number, then for up to three altered numbers, and stops
    ''' at the first non-empty result. An empty or blank number returns True with an empty result.
    ''' </summary>
    Private Function TryRekRufIdent(PhoneNumber As String, sURLMask As String, sRegExp As String, ByRef sResult As String) As Boolean

        Dim i As Integer
        Dim sPhoneNumber As String = String.Empty

        'create a return empty string
        sResult = String.Empty

        If String.IsNullOrEmpty(PhoneNumber) Then
            Return True
        End If

        PhoneNumber = PhoneNumber.Trim
        If String.IsNullOrEmpty(PhoneNumber) Then
            Return True
        End If

        ' Numbers shorter than 8 characters are looked up once and never altered.
        If PhoneNumber.Length < 8 Then
            Return TryRufIdent(PhoneNumber, sURLMask, sRegExp, sResult)
        End If

        'search for key field
        For i = 0 To 3
            If i = 0 Then
                sPhoneNumber = PhoneNumber
            Else
                ' For attempt i, the last i digits are cut and a "0" is appended. For
                ' "0301234567", this gives "0301234560", "030123450" and "03012340".
                sPhoneNumber = PhoneNumber.Substring(0, PhoneNumber.Length - i) & "0"
            End If

            ' A fetch failure stops the search at once.
            If (TryRufIdent(sPhoneNumber, sURLMask, sRegExp, sResult) = False) Then Return False

            'wenn name und address gefunden wurde nicht weiter übersetzen...
            If sResult <> String.Empty Then
                If String.Compare(sPhoneNumber, PhoneNumber) <> 0 Then
                    ' A hit on an altered number is prefixed with that number, for example
                    ' "0301234560, Foo, Street 1".
                    sResult = String.Format("{0}, {1}", sPhoneNumber, sResult)
                    Return True
                Else
                    Return True
                End If
            End If

            'give some time...
            Application.DoEvents()
            ' Between attempts, pending UI messages are handled and the code then waits one
            ' second, so a search with no result adds about four seconds.
            Thread.Sleep(1000)
        Next i

        Return True
    End Function

    ''' <summary>
    ''' Opens the ACT record for the ACT record types, brings the main window to the front for Local
    ''' and Unkown, and does nothing for any other type.
    ''' </summary>
    Private Sub DoCommandShowCallItem(oCallItem As CallHistoryItem)

        If oCallItem Is Nothing Then Exit Sub

        Select Case oCallItem.RecordType
            Case CallHistoryItemTypes.ACTCompany, CallHistoryItemTypes.ACTContact, _
                 CallHistoryItemTypes.ACTGroup, CallHistoryItemTypes.ACTSecondaryContact
                'Act show record...
                DoCommandShowACTRecord(oCallItem)

            Case CallHistoryItemTypes.Local
                SendToTopOfDesktop()

            Case CallHistoryItemTypes.Unkown
                SendToTopOfDesktop()

        End Select

    End Sub

#End Region
End Class
