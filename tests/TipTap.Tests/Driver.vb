''' <summary>
''' Runs one job of TipTap as a program beside TipTap's files (areacode data, user32 stand-in),
''' since TipTap finds them beside the running program: TipTap.Tests.exe JOB RESULTFILE. The job
''' drives the windows from a timer of their own message loop and writes what it saw as lines
''' "name=value" to RESULTFILE.
''' </summary>
Public Module Driver

    ''' <summary>
    ''' Collects "name=value" lines in the order Note is called. Main writes them once the job's
    ''' code returns, which for jobs that run ModuleMain.Main is after TipTap's message loop has
    ''' ended.
    ''' </summary>
    Private m_Results As New List(Of String)

    ''' <summary>
    ''' Args(0) picks the job and Args(1) is the result file; any further arguments belong to the
    ''' job. An unknown job name writes an empty result file, and 0 is returned in every case.
    ''' </summary>
    Public Function Main(ByVal Args() As String) As Integer
        Select Case Args(0)
            Case "start" : StartAndClose()
            Case "ce" : CallEventNoteAndDelete()
            Case "prefs" : ChangePreferences(Args(2))
            Case "numbers" : SplitNumbers()
            Case "match" : CallerFromTheSearchCache(Args(2))
            Case "dial" : DialAndHangUp(Args(2))
            Case "lookup" : LookUpTheCaller(Args(2))
            Case "first" : FirstInstance(Args(2), Args(3), Args(4))
            ' Runs TipTap's main with the remaining arguments as a second start; FirstInstance
            ' uses this job to hand a command on to the instance already running.
            Case "second" : ModuleMain.Main(Args.Skip(2).ToArray())
            Case "ring" : RingAnswerAndHangUp(Args(2))
            Case "transfer" : HoldAndTransfer(Args(2), Args(3))
            Case "cmd" : RunCommand(Args(2), Args(3))
            Case "dtmf" : DialThenSendDigits(Args(2), Args(3))
            Case "host" : WithTheHost(Args(2), Args(3))
            Case "noid" : DropBesideACallWithoutID()
            Case "otherline" : DialAfterLookingAtAnotherLine()
        End Select
        IO.File.WriteAllLines(Args(1), m_Results)
        Return 0
    End Function

    ''' <summary>
    ''' Convert.ToString turns Nothing into an empty string and a boxed enum into its name, so a
    ''' state is written as, for example, "State=Connected".
    ''' </summary>
    Private Sub Note(ByVal Name As String, ByVal Value As Object)
        m_Results.Add(Name & "=" & Convert.ToString(Value))
    End Sub

    ''' <summary>Calls Check on every tick of the running message loop until it returns True.</summary>
    Private Sub WhenReady(ByVal Check As Func(Of Boolean))
        ' A WinForms timer ticks on the thread whose message loop pumps it. Jobs call WhenReady
        ' before ModuleMain.Main, so the ticks come from TipTap's own loop. Stopping before Check
        ' means a Check that pumps messages or opens a dialog gets no overlapping tick. The timer
        ' restarts only on False, so a True result ends polling for good. At 200 ms, 20 ticks are
        ' about 4 s.
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    oTimer.Stop()
                                    If Not Check() Then oTimer.Start()
                                End Sub
        oTimer.Start()
    End Sub

    Private Function MainWindow() As FormTipTap
        ' Nothing while TipTap is still starting up, which every check treats as not ready yet.
        Return Application.OpenForms.OfType(Of FormTipTap)().FirstOrDefault(Function(f) f.Visible)
    End Function

    Private Sub StartAndClose()
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing Then Return False
                      Note("HistoryRows", oForm.lvCallHistory.Items.Count)
                      Note("SearchColumns", oForm.lvCallSearch.Columns.Count)
                      Note("TapiActive", g_Tapi.IsActive)
                      Note("TrayIcon", oForm.InfoNotifyIcon.Visible)
                      ' The user sorts the history by its second column.
                      GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm.lvCallHistory, {New ColumnClickEventArgs(1)})
                      Note("SortedColumn", oForm.lvCallHistory.Columns(1).Text)
                      g_Configuration.FormTipTap.RemoveOldCalls = 7
                      oForm.Close()
                      Return True
                  End Function)
        ' A plain start with no arguments. This call returns only when the message loop ends after
        ' the tick above closes the window.
        ModuleMain.Main(New String() {})
    End Sub

    Private Sub CallEventNoteAndDelete()
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      ' g_CallHistory stays Nothing until the history is open. The row waited for
                      ' comes from the "ce" start below.
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = "0410212345")
                      If oItem Is Nothing Then Return False
                      Dim oCall As CallHistoryItem = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      Note("CallID", oCall.CallID)
                      Note("Area", oCall.CallArea)
                      ' The note is typed into the box under the list and kept when the list gets the focus back.
                      oItem.Selected = True
                      oForm.txbDescription.Focus()
                      oForm.txbDescription.Text = "Rückruf am Montag"
                      oForm.lvCallHistory.Focus()
                      ' The note is read straight from the table by CallID, written in braces. A
                      ' DBNull value leaves StoredNote out of the results entirely.
                      g_CallHistory.Connect()
                      Dim r = g_CallHistory.GetSQLQuery("Select RecordDescription From TBL_TipTap_CallHistory Where CallID = '{" & oCall.CallID.ToString & "}'")
                      If r.Read() AndAlso Not r.IsDBNull(0) Then Note("StoredNote", r.GetString(0))
                      r.Close()
                      g_CallHistory.Disconnect()
                      oItem.Selected = True
                      oForm.tsmRemoveCallItem.PerformClick()
                      ' Counted right after the menu command's click, within the same tick.
                      Note("RowsAfterDelete", oForm.lvCallHistory.Items.Count)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {"ce", "0410212345"})
    End Sub

    Private Sub CallerFromTheSearchCache(ByVal Number As String)
        ' Counts the ticks on which the row is already present, so the wait starts from the row's
        ' first appearance.
        Dim iTicksSeen As Integer = 0
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then Return False
                      ' The similar numbers are looked up on a later tick of the call buffer (250 ms).
                      iTicksSeen += 1
                      ' Returns on the sixth tick that sees the row, about 1 s (5 × 200 ms) after
                      ' the first, which spans several call-buffer ticks.
                      If iTicksSeen < 6 Then Return False
                      Dim oCall As CallHistoryItem = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      Note("RecordName", oCall.RecordName)
                      Note("RecordType", oCall.RecordType)
                      Note("RecordSource", oCall.RecordSource)
                      Note("SearchRows", oForm.lvCallSearch.Items.Count)
                      ' One PopupLinesFit line per open call popup. It is True when the label's
                      ' text, word-wrapped to the label's width (height 0 lets it grow), is no
                      ' taller than the label.
                      For Each oInfo As Label In Application.OpenForms.OfType(Of FormCallInfo)().Select(Function(f) f.lbInfo)
                          Note("PopupLinesFit", TextRenderer.MeasureText(oInfo.Text, oInfo.Font, New Size(oInfo.Width, 0), TextFormatFlags.WordBreak).Height <= oInfo.Height)
                      Next
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {"ce", Number})
    End Sub

    ''' <summary>dn dials the number on the line; once the far end answered, the call is dropped.</summary>
    Private Sub DialAndHangUp(ByVal Number As String)
        Dim oCall As CallHistoryItem = Nothing
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then Return False
                      oCall = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      ' While the call is connected, the answer-or-drop command drops it and the
                      ' tick returns False. Later ticks wait until CallEndDate differs from
                      ' g_dZeroDate, the value for a call that has not ended, and only then note
                      ' the outcome.
                      If oCall.CallState = CallHistoryItemStates.Connected Then
                          oItem.Selected = True
                          oForm.DoCommandAnswerOrDropCall()
                          Return False
                      End If
                      If oCall.CallEndDate = g_dZeroDate Then Return False
                      Note("Direction", oCall.CallDirection)
                      Note("State", oCall.CallState)
                      Note("Area", oCall.CallArea)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {"dn", Number})
    End Sub

    ''' <summary>The caller's number is looked up from the call's context menu ("Search number").</summary>
    Private Sub LookUpTheCaller(ByVal Number As String)
        ' Any message box or history dialog the search opens is answered OK by the timer.
        AnswerDialogs(DialogResult.OK)
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then Return False
                      oItem.Selected = True
                      oForm.lvCallHistory.Focus()
                      ' The context menu is shown on the list before its item is clicked, as a
                      ' user reaches the command, and closed afterwards.
                      oForm.ContextMenuStripListViews.Show(oForm.lvCallHistory, New Point(20, 20))
                      oForm.tsmSearchNumber.PerformClick()
                      oForm.ContextMenuStripListViews.Close()
                      Note("Description", g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid)).RecordDescription)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {"ce", Number})
    End Sub

    ''' <summary>Runs until the call that a second start handed over is in the list; ReadyFile tells how many
    ''' main windows have been up (a reset shows a new one). Its questions are answered No. With a DuringACall
    ''' command, the first window dials a number and a second start hands that command on while the dialled
    ''' call's event is handled (before the call buffer's DoEvents).</summary>
    Private Sub FirstInstance(ByVal ReadyFile As String, ByVal Number As String, ByVal DuringACall As String)
        ' oWindows holds each distinct main window seen. Every new one rewrites ReadyFile with the
        ' count, so a waiting test reads "1" after the start and "2" once a reset shows a new
        ' window.
        Dim iTicksSeen As Integer = 0
        Dim oWindows As New List(Of FormTipTap)
        AnswerDialogs(DialogResult.No)
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      If Not oWindows.Contains(oForm) Then
                          oWindows.Add(oForm) : IO.File.WriteAllText(ReadyFile, oWindows.Count.ToString)
                          ' Only the first window, and only when DuringACall is given, goes on to
                          ' set up the handler and dial. Later windows and plain runs just wait
                          ' for the handed-over row.
                          If oWindows.Count > 1 OrElse DuringACall = "" Then Return False
                          AddHandler oForm.tspCallBuffer.TextChanged, Sub()
                                                                          ' The handler acts only when the call-buffer text
                                                                          ' reads "0". It then starts the "second" job with
                                                                          ' this process's config home, and clearing
                                                                          ' DuringACall makes it run at most once.
                                                                          If oForm.tspCallBuffer.Text <> "0" OrElse DuringACall = "" Then Return
                                                                          RunJob(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "second", DuringACall)
                                                                          DuringACall = ""
                                                                      End Sub
                          oForm.DoCommand("dn", "0301112233", "", False)
                      End If
                      If Not oForm.lvCallHistory.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = Number) Then Return False
                      ' The window is closed as a user would, after the call's popup has gone (3 s).
                      iTicksSeen += 1
                      ' Twenty ticks are about 4 s, past the popup's 3 s.
                      If iTicksSeen < 20 Then Return False
                      Note("HandedOver", Number)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    ''' <summary>The exchange rings a call in on the line; it is answered (F9's command) and the caller hangs up.</summary>
    Private Sub RingAnswerAndHangUp(ByVal Number As String)
        ' This job writes files into this folder: "call.ring" holding a number to ring a call in,
        ' and "call.hangup" to end it from the caller's side.
        Dim sRing As String = TAPIEx.TAPIExCtl.RingFolder
        Dim iTicksEnded As Integer = 0
        Dim bAnswered As Boolean = False
        Dim bRang As Boolean = False
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      ' The folder is recreated on each tick; CreateDirectory does nothing when it
                      ' already exists.
                      IO.Directory.CreateDirectory(sRing)
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then
                          ' bRang makes sure the ring file is written only once, even if several
                          ' ticks pass before the row appears.
                          If Not bRang Then
                              IO.File.WriteAllText(IO.Path.Combine(sRing, "call.ring"), Number)
                              bRang = True
                          End If
                          Return False
                      End If
                      Dim oCall As CallHistoryItem = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      Select Case oCall.CallState
                          Case CallHistoryItemStates.NewIncoming
                              ' The state can stay NewIncoming over several ticks, so bAnswered
                              ' keeps the answer command to a single call.
                              If Not bAnswered Then
                                  oItem.Selected = True
                                  oForm.DoCommandAnswerOrDropCall()
                                  bAnswered = True
                              End If
                          Case CallHistoryItemStates.Connected
                              ' The hang-up file is written once while the call is connected;
                              ' later ticks find it already there.
                              If Not IO.File.Exists(IO.Path.Combine(sRing, "call.hangup")) Then IO.File.WriteAllText(IO.Path.Combine(sRing, "call.hangup"), "")
                          Case Else
                              ' Closed after the popup has gone (3 s).
                              iTicksEnded += 1
                              If iTicksEnded < 20 Then Return False
                              Note("State", oCall.CallState)
                              Note("Direction", oCall.CallDirection)
                              Note("Area", oCall.CallArea)
                              Note("Ended", oCall.CallEndDate <> g_dZeroDate)
                              oForm.Close()
                              Return True
                      End Select
                      Return False
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    ''' <summary>A call rung in is answered, held, taken back, and a number dialled while it is up transfers it.</summary>
    Private Sub HoldAndTransfer(ByVal Number As String, ByVal Target As String)
        Dim sRing As String = TAPIEx.TAPIExCtl.RingFolder
        Dim oSteps As New List(Of String)
        ' iActions is 0 before the ring file is written and 1 after. From then on it equals the
        ' count of actions taken plus one, so an action runs only when a new state has been added.
        Dim iActions As Integer = 0
        Dim iTicksEnded As Integer = 0
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      IO.Directory.CreateDirectory(sRing)
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then
                          If iActions = 0 Then IO.File.WriteAllText(IO.Path.Combine(sRing, "call.ring"), Number) : iActions = 1
                          Return False
                      End If
                      oItem.Selected = True
                      Dim oState As CallHistoryItemStates = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid)).CallState
                      ' Only changes are recorded, so several ticks in one state add a single
                      ' entry, and a state that comes back later is added again. For example,
                      ' states A A B A give "A B A".
                      If oSteps.Count = 0 OrElse oSteps.Last <> oState.ToString Then oSteps.Add(oState.ToString)
                      ' One action for each state reached: answer, hold, take back, dial a number (a transfer).
                      If iActions = oSteps.Count Then
                          Select Case oSteps.Count
                              Case 1 : oForm.DoCommandAnswerOrDropCall()
                              Case 2, 3 : oForm.DoCommandHoldOrUnHoldCall()
                              Case 4 : oForm.DoCommand("dn", Target, "", False)
                          End Select
                          iActions += 1
                      End If
                      ' Five states are needed: one before each of the four actions plus the state
                      ' after the transfer. Then 20 more ticks pass before noting.
                      If oSteps.Count < 5 Then Return False
                      iTicksEnded += 1
                      If iTicksEnded < 20 Then Return False
                      Note("Steps", String.Join(" ", oSteps))
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    ''' <summary>Answers TipTap's dialogs as a user would: message boxes with Answer (their text is noted as
    ''' Message), the history dialog with a regarding and OK.</summary>
    Private Sub AnswerDialogs(ByVal Answer As DialogResult)
        ' A modal dialog's own message loop still pumps this thread's timer, so ticks reach
        ' dialogs while they are open. Setting DialogResult on a modal form closes it with that
        ' answer. Line breaks in texts become spaces so each note stays one "name=value" line. The
        ' timer is never stopped and runs for the rest of the job.
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        ' Only modal forms are answered, so the main window and
                                        ' the call popups are passed over.
                                        If Not oForm.Modal Then Continue For
                                        Dim oText = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        If oText IsNot Nothing Then
                                            Note("Message", CStr(oText.GetValue(oForm)).Replace(vbCr, " ").Replace(vbLf, " "))
                                            oForm.DialogResult = Answer
                                        ElseIf TypeOf oForm Is FormCreateACTHistory Then
                                            Dim oHistory As FormCreateACTHistory = DirectCast(oForm, FormCreateACTHistory)
                                            Note("HistoryTypes", oHistory.cbxHistoryType.Items.Count)
                                            oHistory.cbxRegarding.Text = "Rückruf vereinbart"
                                            oForm.DialogResult = DialogResult.OK
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    Private Function CallItems() As IEnumerable(Of CallHistoryItem)
        ' Maps each history row to its item through the GUID in the row's Tag and drops rows
        ' without one. It needs a visible main window.
        Return MainWindow().lvCallHistory.Items.Cast(Of ListViewItem)().Select(Function(i) g_CallHistory.GetItem(DirectCast(i.Tag, Guid))).Where(Function(c) c IsNot Nothing)
    End Function

    ''' <summary>An external command given to the running TipTap; notes the calls it placed and the messages it showed.</summary>
    Private Sub RunCommand(ByVal Command As String, ByVal Value As String)
        ' -1 means the command has not been given yet. The first ready tick gives it once and
        ' notes the TAPI error right away. Fifteen ticks later (about 3 s) the placed calls and
        ' the search-cache size are noted, to compare with CacheBefore.
        Dim iTicks As Integer = -1
        AnswerDialogs(DialogResult.OK)
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      If iTicks < 0 Then
                          iTicks = 0
                          Note("CacheBefore", g_CallSearch.Count)
                          oForm.DoCommand(Command, Value, "", False)
                          Note("TapiError", g_Tapi.ErrorMessage.Replace(vbCr, " ").Replace(vbLf, " "))
                      End If
                      iTicks += 1
                      If iTicks < 15 Then Return False
                      ' Outgoing numbers are joined by spaces. The result is an empty string when
                      ' no call was placed, which the tests compare with "".
                      Note("Calls", String.Join(" ", CallItems().Where(Function(c) c.CallDirection = CallHistoryItemDirection.Outgoing).Select(Function(c) c.CallNumber)))
                      Note("CacheAfter", g_CallSearch.Count)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    ''' <summary>A number is dialled and, while the far end has not answered yet, a second number is dialled.</summary>
    Private Sub DialThenSendDigits(ByVal Number As String, ByVal Digits As String)
        Dim bSent As Boolean = False
        Dim iTicks As Integer = 0
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then Return False
                      Dim oCall As CallHistoryItem = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      If Not bSent Then
                          oItem.Selected = True
                          Note("StateWhileDialling", oCall.CallState)
                          ' Dialling again while the first call's row exists and the call is still
                          ' unanswered sends Digits on that call. SentDigits is then read from the
                          ' TAPI call that the manager's private lookup returns for the call's ID.
                          oForm.DoCommand("dn", Digits, "", False)
                          bSent = True
                          Dim oTapiCall = DirectCast(GetType(TapiManager).GetMethod("GetTapiCallFromCallID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g_Tapi, {oCall.CallID}), TAPIEx.TAPICall)
                          Note("SentDigits", oTapiCall.SentDigits)
                      End If
                      iTicks += 1
                      If iTicks < 15 Then Return False
                      Note("Calls", String.Join(" ", CallItems().Where(Function(c) c.CallDirection = CallHistoryItemDirection.Outgoing).Select(Function(c) c.CallNumber)))
                      oForm.Close()
                      Return True
                  End Function)
        ' The "dn" start dials the first number, which makes the row the ticks wait for.
        ModuleMain.Main(New String() {"dn", Number})
    End Sub

    ''' <summary>
    ''' TipTap beside the host stand-in, logged on to a copy of its sample database, whose ACTApp is published
    ''' over TCP remoting on 127.0.0.1 as 011's RemotingHost publishes it (behind 011's licence check), with its
    ''' URL under the current user's key for the standard connection; this process, the host's, goes by one of
    ''' the host's program names, as the host stand-in does. The host's database is a data source.
    ''' </summary>
    Private Function StartHost() As Act.UI.ActApplication
        Dim oHost As New Act.UI.ActApplication
        oHost.LogOn(CopySampleDatabase("ActDemo"), "Clara Hummel", "")
        ' Port 0 lets the system choose a free port, and rejectRemoteRequests keeps the channel to
        ' local callers. GetChannelUri therefore carries the chosen port, which is why the URL is
        ' written to the registry only after the channel exists.
        Dim oChannel As New Runtime.Remoting.Channels.Tcp.TcpServerChannel(New Hashtable From {{"name", "host"}, {"port", 0}, {"rejectRemoteRequests", True}, {"machineName", "127.0.0.1"}}, New Runtime.Remoting.Channels.BinaryServerFormatterSinkProvider())
        Runtime.Remoting.Channels.ChannelServices.RegisterChannel(oChannel, False)
        ' The host object is published under the name "SybeVel.ACTRemote", the same path appended
        ' to the URL written below.
        Runtime.Remoting.RemotingServices.Marshal(New DalraRel.ACTRemote.Remote.ACTApp(oHost), "SybeVel.ACTRemote")
        Dim sConfig As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DalraRel", "TipTap", "config.xml")
        ' The config is loaded from the user's application data, changed by the lines below, and
        ' saved only at the end, before TipTap starts and reads it.
        Dim oConfig = TipTap.Configuration.TipTapConfiguration.Load(sConfig)
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\DalraRel\Remoting\SybeVel.ACTRemote")
            oKey.SetValue("RemotingURL", oChannel.GetChannelUri() & "/SybeVel.ACTRemote")
        End Using
        prctl(15, "act8.exe", IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        oConfig.FormPopup.PopUpClickShowInACT = True
        oConfig.Tapi.DialTheCurrentActNumberByPressingEnter = True
        Dim sServer As String = oHost.ActFramework.CurrentHost
        ' The name is the key that FormTipTap.DoCommandShowNumbersOfACTContact builds for the host's open database.
        oConfig.DataSourceList.Add(New TipTap.Configuration.Settings.DataSourceItem With {.Name = "ACT!, " & sServer & ", ActDemo", .Type = TipTap.Configuration.TipTapDataSourceType.ACT, .Connection = sServer, .DataQuery = "ActDemo"})
        oConfig.Save(sConfig)
        Return oHost
    End Function

    Private Declare Function prctl Lib "libc" (ByVal [option] As Integer, ByVal name As String, ByVal arg3 As IntPtr, ByVal arg4 As IntPtr, ByVal arg5 As IntPtr) As Integer

    Private Function CopySampleDatabase(ByVal Name As String) As String
        ' Each call writes a new temp file, renaming the database by swapping its name attribute.
        ' For example, "Sales" turns name="ActDemo" into name="Sales".
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "tiptap-host-" & Guid.NewGuid.ToString("N") & ".xml")
        IO.File.WriteAllText(sFile, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleDatabase.xml")).Replace("name=""ActDemo""", "name=""" & Name & """"))
        Return sFile
    End Function

    Private Function HostContact(ByVal oHost As Act.UI.ActApplication) As Guid
        ' Guid.Empty stands in when the host has no current contact, so HostContact always gets a
        ' value.
        Return If(oHost.ApplicationState.CurrentContact Is Nothing, Guid.Empty, oHost.ApplicationState.CurrentContact.ID)
    End Function

    ''' <summary>
    ''' Action with the host running: "show" a click on the popup of Number's call shows its record in the host;
    ''' "otherdb" the same after the host opened another database (the question is answered No); "history"
    ''' creates a contact history for the call; "dfnocac" dials the current host contact's Phone (Number
    ''' is the contact's ID); "edited" shows the numbers of that contact after the host added one; "rsc"
    ''' rebuilds the cache after that.
    ''' </summary>
    Private Sub WithTheHost(ByVal Action As String, ByVal Number As String)
        Dim oHost As Act.UI.ActApplication = StartHost()
        ' iStep is 0 before the action and 1 after it. iTicks is reset at the action, so the waits
        ' after it count from that moment.
        Dim iStep As Integer = 0
        Dim iTicks As Integer = 0
        AnswerDialogs(DialogResult.No)
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      iTicks += 1
                      Select Case Action
                          Case "show", "otherdb", "history"
                              Dim oCall = CallItems().FirstOrDefault(Function(c) c.CallNumber = Number)
                              ' The popup actions need the call's row to carry a record name found
                              ' in the host's database. Polling ends after more than 100 ticks
                              ' (about 20 s) if none appears.
                              If oCall Is Nothing OrElse String.IsNullOrEmpty(oCall.RecordName) Then Return iTicks > 100
                              Dim oPopup = Application.OpenForms.OfType(Of FormCallInfo)().FirstOrDefault(Function(f) f.Visible)
                              If iStep = 0 Then
                                  ' "history" works from the list's context menu, so it goes ahead
                                  ' without a visible popup.
                                  If oPopup Is Nothing AndAlso Action <> "history" Then Return False
                                  Note("RecordName", oCall.RecordName)
                                  If Action = "otherdb" Then
                                      oHost.LogOff()
                                      oHost.LogOn(CopySampleDatabase("Sales"), "Clara Hummel", "")
                                  End If
                                  If Action = "history" Then
                                      oForm.lvCallHistory.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = Number).Selected = True
                                      oForm.lvCallHistory.Focus()
                                      oForm.ContextMenuStripListViews.Show(oForm.lvCallHistory, New Point(20, 20))
                                      oForm.tsmCreateACTHistory.PerformClick()
                                      oForm.ContextMenuStripListViews.Close()
                                      Dim oHistory = oHost.ActFramework.Histories.GetHistories(New Guid(oCall.RecordID)).LastOrDefault()
                                      If oHistory IsNot Nothing Then Note("HostHistory", oHistory.Regarding)
                                      Note("RecordFlag", oCall.RecordFlag)
                                  Else
                                      ' Control's protected OnClick raises Click on the popup's
                                      ' title label, as a user's click on the popup does.
                                      GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oPopup.lbTitle, {EventArgs.Empty})
                                  End If
                                  iStep = 1
                                  iTicks = 0
                                  Return False
                              End If
                              ' Eight ticks, about 1.6 s, pass before the host's current contact
                              ' is read, to compare with the call's record.
                              If iTicks < 8 Then Return False
                              Note("HostContact", HostContact(oHost))
                              Note("RecordID", oCall.RecordID)
                          Case "find"
                              ' The cache is searched from the fourth character on; Ctrl+F opens the box again and
                              ' searches its text once more.
                              oForm.txbSCSearchText.Text = Number.Substring(0, 3)
                              Note("RowsAfter3", oForm.lvCallSearch.Items.Count)
                              oForm.txbSCSearchText.Text = Number
                              Note("RowsAfter4", String.Join("|", oForm.lvCallSearch.Items.Cast(Of ListViewItem)().Select(Function(i) g_CallSearch.GetItem(DirectCast(i.Tag, Guid)).RecordName)))
                              ' The rows are cleared first, so RowsAfterCtrlF counts only what the
                              ' Ctrl+F search puts back. OnKeyUp is raised on the form itself with
                              ' Ctrl+F.
                              oForm.lvCallSearch.Items.Clear()
                              GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oForm, {New KeyEventArgs(Keys.Control Or Keys.F)})
                              Note("RowsAfterCtrlF", oForm.lvCallSearch.Items.Count)
                          Case "dfnocac", "edited", "rsc"
                              If iStep = 0 Then
                                  ' The host keeps its edit dates to the second: the edit comes a while after the cache was built.
                                  If Action <> "dfnocac" AndAlso iTicks < 10 Then Return False
                                  Note("CacheBefore", g_CallSearch.Count)
                                  ' Number must be a contact's GUID here, or New Guid throws. The
                                  ' first contact returned is the one used.
                                  Dim oContact = oHost.ActFramework.Contacts.GetContactsByID(Nothing, {New Guid(Number)})(0)
                                  If Action = "dfnocac" Then
                                      oHost.ApplicationState.CurrentContact = oContact
                                      oForm.DoCommand("dfnocac", "Phone", "", False)
                                  Else
                                      ' The host's user adds a number to the contact after the cache was built.
                                      oContact("TBL_CONTACT.MOBILE_NUMBER") = "+49 (40) 555-7777"
                                      oContact.Update()
                                      If Action = "edited" Then oForm.DoCommand("snoac", Number, "", False)
                                      If Action = "rsc" Then oForm.DoCommand("rsc", "", "", False)
                                  End If
                                  Note("SearchRows", String.Join(" ", oForm.lvCallSearch.Items.Cast(Of ListViewItem)().Select(Function(i) g_CallSearch.GetItem(DirectCast(i.Tag, Guid)).CallNumber)))
                                  iStep = 1
                                  iTicks = 0
                                  Return False
                              End If
                              ' About 3 s (15 ticks) after the action, the placed calls and the
                              ' cache size are noted, to compare with CacheBefore.
                              If iTicks < 15 Then Return False
                              Note("Calls", String.Join(" ", CallItems().Where(Function(c) c.CallDirection = CallHistoryItemDirection.Outgoing).Select(Function(c) c.CallNumber)))
                              Note("CacheAfter", g_CallSearch.Count)
                      End Select
                      oForm.Close()
                      Return True
                  End Function)
        ' The popup actions start with a call event for Number, so a row exists to look up; the
        ' other actions start plainly.
        If Action = "show" OrElse Action = "otherdb" OrElse Action = "history" Then
            ModuleMain.Main(New String() {"ce", Number})
        Else
            ModuleMain.Main(New String() {})
        End If
    End Sub

    ''' <summary>On the open line a caller rings while the new-call event of a dialled call is handled, so that
    ''' call gets no ID; the dialled call is dropped, and so is one dialled after it.</summary>
    Private Sub DropBesideACallWithoutID()
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        g_Tapi = New TapiManager()
        g_Tapi.Activate("TAPIEx Simulated Line 1")
        ' The manager's private line is read through reflection, so the job can ring a call in and
        ' list the calls left on it.
        Dim oLine = DirectCast(GetType(TapiManager).GetField("m_oLine", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(g_Tapi), TAPIEx.TAPILine)
        Dim oIDs As New List(Of Guid)
        AddHandler g_Tapi.CallEvent, Sub(ID As Guid, Number As String, CallDate As Date, Address As String, Direction As CallHistoryItemDirection, State As CallHistoryItemStates)
                                         ' Each call ID is recorded once. The first new one rings
                                         ' a call in from inside the event's handling, so the ring
                                         ' arrives while that event is still being handled.
                                         If oIDs.Contains(ID) Then Return
                                         oIDs.Add(ID)
                                         If oIDs.Count = 1 Then oLine.RingIn("0301112233")
                                     End Sub
        For Each sNumber As String In {"040123456", "040654321"}
            ' Each number is dialled and then dropped through the most recently recorded call ID.
            g_Tapi.CallNumber(sNumber)
            g_Tapi.DropCall(New CallHistoryItem With {.CallID = oIDs.Last})
        Next
        ' The caller-ID numbers of the calls still on the line, joined by spaces; empty when every
        ' call is gone.
        Note("CallsLeft", String.Join(" ", oLine.Calls.Cast(Of TAPIEx.TAPICall).Select(Function(c) c.CallerIDNumber)))
    End Sub

    ''' <summary>With line 1 open, the preferences' TAPI buttons ask for the information and the properties of
    ''' line 2; after each a number is dialled.</summary>
    Private Sub DialAfterLookingAtAnotherLine()
        ' The answering timer ticks only while a message loop runs, such as a modal dialog's own
        ' loop.
        AnswerDialogs(DialogResult.OK)
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        g_Tapi = New TapiManager()
        g_Tapi.Activate("TAPIEx Simulated Line 1")
        g_Tapi.ShowInfos("TAPIEx Simulated Line 2")
        g_Tapi.CallNumber("040123456")
        Note("AfterInfos", g_Tapi.ErrorMessage.Replace(vbCr, " ").Replace(vbLf, " "))
        g_Tapi.ShowProperties("TAPIEx Simulated Line 2", 0)
        g_Tapi.CallNumber("040654321")
        Note("AfterProperties", g_Tapi.ErrorMessage.Replace(vbCr, " ").Replace(vbLf, " "))
    End Sub

    Private Sub ChangePreferences(ByVal ConfigFile As String)
        ' Loads the given file, resets the speed-dial list and checks the columns before the form
        ' is shown. The changes made in the form are then saved back to the same file, so the test
        ' can read them.
        g_Configuration = TipTap.Configuration.TipTapConfiguration.Load(ConfigFile)
        g_Configuration.SpeedDialList.Reset()
        g_Configuration.CheckColumns()
        Dim oTapi As New TapiManager()
        Using oForm As New TipTap.Configuration.FormConfiguration
            oForm.SetConfigurationValues(oTapi)
            oForm.Show()
            oForm.ckStartMinimized.Checked = True
            oForm.txbSpeedDialNumber3.Text = "040123456"
            ' Accept is clicked while the form is shown, as the user does after ticking
            ' start-minimized and typing speed-dial entry 3.
            oForm.cmdAccept.PerformClick()
            oForm.Close()
        End Using
        g_Configuration.Save(ConfigFile)
    End Sub

    Private Sub SplitNumbers()
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        g_Tapi = New TapiManager()
        ' The manager is created but never activated; its error text is noted as found.
        Note("TapiError", g_Tapi.ErrorMessage.Replace(vbCr, " ").Replace(vbLf, " "))
        Dim oAnalyzer As New NumberAnalyzer
        For Each sNumber As String In {"04102 12345", "0043 1 5879", "0151 1234567"}
            oAnalyzer.Analyze(sNumber)
            ' Each note is keyed by the raw number, spaces included, with country code, area code,
            ' local part and area name joined by "|".
            Note(sNumber, String.Join("|", oAnalyzer.CountryCode, oAnalyzer.AreaCode, oAnalyzer.LocalCode, oAnalyzer.Area))
        Next
    End Sub

End Module
