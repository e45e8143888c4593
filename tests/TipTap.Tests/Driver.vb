''' <summary>
''' Runs one job of TipTap as a program beside TipTap's files (areacode data, user32 stand-in),
''' since TipTap finds them beside the running program: TipTap.Tests.exe JOB RESULTFILE. The job
''' drives the windows from a timer of their own message loop and writes what it saw as lines
''' "name=value" to RESULTFILE.
''' </summary>
Public Module Driver

    Private m_Results As New List(Of String)

    Public Function Main(ByVal Args() As String) As Integer
        Select Case Args(0)
            Case "start" : StartAndClose()
            Case "ce" : CallEventNoteAndDelete()
            Case "prefs" : ChangePreferences(Args(2))
            Case "numbers" : SplitNumbers()
            Case "match" : CallerFromTheSearchCache(Args(2))
            Case "dial" : DialAndHangUp(Args(2))
            Case "lookup" : LookUpTheCaller(Args(2))
            Case "first" : FirstInstance(Args(2), Args(3))
            Case "second" : ModuleMain.Main(New String() {"ce", Args(2)})
            Case "ring" : RingAnswerAndHangUp(Args(2))
            Case "transfer" : HoldAndTransfer(Args(2), Args(3))
        End Select
        IO.File.WriteAllLines(Args(1), m_Results)
        Return 0
    End Function

    Private Sub Note(ByVal Name As String, ByVal Value As Object)
        m_Results.Add(Name & "=" & Convert.ToString(Value))
    End Sub

    ''' <summary>Calls Check on every tick of the running message loop until it returns True.</summary>
    Private Sub WhenReady(ByVal Check As Func(Of Boolean))
        Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    oTimer.Stop()
                                    If Not Check() Then oTimer.Start()
                                End Sub
        oTimer.Start()
    End Sub

    Private Function MainWindow() As FormTipTap
        Return Application.OpenForms.OfType(Of FormTipTap)().FirstOrDefault(Function(f) f.Visible)
    End Function

    Private Sub StartAndClose()
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing Then Return False
                      Note("HistoryRows", oForm.lvCallHistory.Items.Count)
                      Note("SearchColumns", oForm.lvCallSearch.Columns.Count)
                      Note("TapiActive", g_Tapi.IsActive)
                      g_Configuration.FormTipTap.RemoveOldCalls = 7
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    Private Sub CallEventNoteAndDelete()
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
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
                      g_CallHistory.Connect()
                      Dim r = g_CallHistory.GetSQLQuery("Select RecordDescription From TBL_TipTap_CallHistory Where CallID = '{" & oCall.CallID.ToString & "}'")
                      If r.Read() AndAlso Not r.IsDBNull(0) Then Note("StoredNote", r.GetString(0))
                      r.Close()
                      g_CallHistory.Disconnect()
                      oItem.Selected = True
                      oForm.tsmRemoveCallItem.PerformClick()
                      Note("RowsAfterDelete", oForm.lvCallHistory.Items.Count)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {"ce", "0410212345"})
    End Sub

    Private Sub CallerFromTheSearchCache(ByVal Number As String)
        Dim iTicksSeen As Integer = 0
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then Return False
                      ' The similar numbers are looked up on a later tick of the call buffer (250 ms).
                      iTicksSeen += 1
                      If iTicksSeen < 6 Then Return False
                      Dim oCall As CallHistoryItem = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      Note("RecordName", oCall.RecordName)
                      Note("RecordType", oCall.RecordType)
                      Note("RecordSource", oCall.RecordSource)
                      Note("SearchRows", oForm.lvCallSearch.Items.Count)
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
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then Return False
                      oItem.Selected = True
                      oForm.lvCallHistory.Focus()
                      oForm.ContextMenuStripListViews.Show(oForm.lvCallHistory, New Point(20, 20))
                      oForm.tsmSearchNumber.PerformClick()
                      oForm.ContextMenuStripListViews.Close()
                      Note("Description", g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid)).RecordDescription)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {"ce", Number})
    End Sub

    ''' <summary>Runs until the call that a second start handed over is in the list; ReadyFile tells the window is up.</summary>
    Private Sub FirstInstance(ByVal ReadyFile As String, ByVal Number As String)
        Dim iTicksSeen As Integer = 0
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      If Not IO.File.Exists(ReadyFile) Then IO.File.WriteAllText(ReadyFile, "ready")
                      If Not oForm.lvCallHistory.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = Number) Then Return False
                      ' The window is closed as a user would, after the call's popup has gone (3 s).
                      iTicksSeen += 1
                      If iTicksSeen < 20 Then Return False
                      Note("HandedOver", Number)
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    ''' <summary>The exchange rings a call in on the line; it is answered (F9's command) and the caller hangs up.</summary>
    Private Sub RingAnswerAndHangUp(ByVal Number As String)
        Dim sRing As String = TAPIEx.TAPIExCtl.RingFolder
        Dim iTicksEnded As Integer = 0
        Dim bAnswered As Boolean = False
        Dim bRang As Boolean = False
        WhenReady(Function()
                      Dim oForm As FormTipTap = MainWindow()
                      If oForm Is Nothing OrElse g_CallHistory Is Nothing Then Return False
                      IO.Directory.CreateDirectory(sRing)
                      Dim oItem = oForm.lvCallHistory.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.Text = Number)
                      If oItem Is Nothing Then
                          If Not bRang Then
                              IO.File.WriteAllText(IO.Path.Combine(sRing, "call.ring"), Number)
                              bRang = True
                          End If
                          Return False
                      End If
                      Dim oCall As CallHistoryItem = g_CallHistory.GetItem(DirectCast(oItem.Tag, Guid))
                      Select Case oCall.CallState
                          Case CallHistoryItemStates.NewIncoming
                              If Not bAnswered Then
                                  oItem.Selected = True
                                  oForm.DoCommandAnswerOrDropCall()
                                  bAnswered = True
                              End If
                          Case CallHistoryItemStates.Connected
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
                      If oSteps.Count < 5 Then Return False
                      iTicksEnded += 1
                      If iTicksEnded < 20 Then Return False
                      Note("Steps", String.Join(" ", oSteps))
                      oForm.Close()
                      Return True
                  End Function)
        ModuleMain.Main(New String() {})
    End Sub

    Private Sub ChangePreferences(ByVal ConfigFile As String)
        g_Configuration = TipTap.Configuration.TipTapConfiguration.Load(ConfigFile)
        g_Configuration.SpeedDialList.Reset()
        g_Configuration.CheckColumns()
        Dim oTapi As New TapiManager()
        Using oForm As New TipTap.Configuration.FormConfiguration
            oForm.SetConfigurationValues(oTapi)
            oForm.Show()
            oForm.ckStartMinimized.Checked = True
            oForm.txbSpeedDialNumber3.Text = "040123456"
            oForm.cmdAccept.PerformClick()
            oForm.Close()
        End Using
        g_Configuration.Save(ConfigFile)
    End Sub

    Private Sub SplitNumbers()
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        g_Tapi = New TapiManager()
        Note("TapiError", g_Tapi.ErrorMessage.Replace(vbCr, " ").Replace(vbLf, " "))
        Dim oAnalyzer As New NumberAnalyzer
        For Each sNumber As String In {"04102 12345", "0043 1 5879", "0151 1234567"}
            oAnalyzer.Analyze(sNumber)
            Note(sNumber, String.Join("|", oAnalyzer.CountryCode, oAnalyzer.AreaCode, oAnalyzer.LocalCode, oAnalyzer.Area))
        Next
    End Sub

End Module
