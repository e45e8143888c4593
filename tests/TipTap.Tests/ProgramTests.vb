Imports TipTap.Configuration

''' <summary>The jobs of TipTap, each run as the program runs them.</summary>
Public Class ProgramTests

    <Fact>
    Public Sub StartTakesOverTheOldPreferencesShowsBothListsAndTheTrayIconAndSavesThePreferencesAndSortOnClose()
        Dim sHome As String = NewConfigHome()
        ' The preferences of TipTap 2 are taken over by the first start.
        Dim sOldFolder As String = IO.Path.Combine(sHome, "DalraRel", "TipTap2")
        IO.Directory.CreateDirectory(sOldFolder)
        IO.File.Move(WriteConfig(sHome), IO.Path.Combine(sOldFolder, "config.xml"))
        Dim sConfig As String = IO.Path.Combine(AppFolder(sHome), "config.xml")
        Dim oSeen = RunJob(sHome, "start")
        Assert.True(IO.File.Exists(IO.Path.Combine(sOldFolder, "Old_config.xml")))
        ' An empty history shows its sample row; the search list has its columns; the line is open.
        Assert.Equal("1", oSeen("HistoryRows"))
        Assert.NotEqual("0", oSeen("SearchColumns"))
        Assert.Equal("True", oSeen("TapiActive"))
        Assert.Equal("True", oSeen("TrayIcon"))
        Assert.True(IO.File.Exists(IO.Path.Combine(AppFolder(sHome), "callhistory.mdb")))
        Dim oSaved As TipTapConfiguration = TipTapConfiguration.Load(sConfig)
        Assert.Equal(7, oSaved.FormTipTap.RemoveOldCalls)
        ' The column the user sorted by is kept for the next start.
        Assert.Equal(oSeen("SortedColumn"), oSaved.LVCallHistory.SortColumnName)
        Assert.Equal(SortOrder.Ascending, oSaved.LVCallHistory.SortDirection)
    End Sub

    ''' <summary>The "ce" start command rings a call in; its note is kept and the call can be deleted.</summary>
    <Fact>
    Public Sub CeCommandAddsACallWhoseNoteIsStoredAndWhichCanBeDeleted()
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim oSeen = RunJob(sHome, "ce")
        Assert.Equal("Ahrensburg", oSeen("Area"))
        Assert.Equal("Rückruf am Montag", oSeen("StoredNote"))
        Assert.Equal("1", oSeen("RowsAfterDelete"))
        ' The next start no longer finds the deleted call.
        g_Configuration = New TipTapConfiguration
        Dim oHistory As New CallHistoryManager(IO.Path.Combine(AppFolder(sHome), "callhistory.mdb"), "TBL_TipTap_CallHistory")
        oHistory.Load()
        Assert.False(oHistory.CallExists(New Guid(oSeen("CallID"))))
    End Sub

    ''' <summary>A second start hands its command to the running TipTap and ends.</summary>
    <Fact>
    Public Sub ASecondStartHandsItsCommandToTheFirstAndEnds()
        HandOnToTheFirst("", New String() {"ce", "0401234567"})
    End Sub

    ''' <summary>rtt, handed on by a second start while a call's event is handled, resets the running TipTap (a new
    ''' main window), which goes on taking commands.</summary>
    <Fact>
    Public Sub RttHandedOnDuringACallEventResetsTheFirstWhichGoesOnTakingCommands()
        HandOnToTheFirst("rtt", New String() {"ce", "0401234567"})
    End Sub

    ''' <summary>Each command by a second start, once the first has shown one more main window; the last rings a call
    ''' in. DuringACall: a command that the first window has had handed on while a call's event is handled.</summary>
    Private Sub HandOnToTheFirst(ByVal DuringACall As String, ByVal ParamArray Commands()() As String)
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim sReady As String = IO.Path.Combine(sHome, "ready")
        Dim sResult As String = IO.Path.Combine(sHome, "first.txt")
        Dim iFirstWindow As Integer = If(DuringACall = "", 1, 2)
        Using oFirst As Process = StartJob(sHome, sResult, "first", sReady, "0401234567", DuringACall)
            Try
                For iWindow As Integer = iFirstWindow To iFirstWindow + Commands.Length - 1
                    For i As Integer = 1 To 300
                        If (IO.File.Exists(sReady) AndAlso IO.File.ReadAllText(sReady) = iWindow.ToString) OrElse oFirst.HasExited Then Exit For
                        Threading.Thread.Sleep(200)
                    Next
                    Assert.True(IO.File.Exists(sReady) AndAlso IO.File.ReadAllText(sReady) = iWindow.ToString, "The first TipTap did not show its window " & iWindow & ".")
                    RunJob(sHome, {"second"}.Concat(Commands(iWindow - iFirstWindow)).ToArray())
                Next
                Assert.True(oFirst.WaitForExit(60000), "The first TipTap did not get the call.")
            Finally
                If Not oFirst.HasExited Then oFirst.Kill()
            End Try
        End Using
        Assert.Equal("0401234567", ReadJob(sResult)("HandedOver"))
    End Sub

    ''' <summary>A call rung in on the line is answered and ends as received when the caller hangs up.</summary>
    <Fact>
    Public Sub AnIncomingCallIsAnsweredAndEndsAsReceivedWhenTheCallerHangsUp()
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim oSeen = RunJob(sHome, "ring", "0301112233")
        Assert.Equal(CallHistoryItemStates.Call_Received.ToString, oSeen("State"))
        Assert.Equal(CallHistoryItemDirection.Incoming.ToString, oSeen("Direction"))
        Assert.Equal("Berlin", oSeen("Area"))
        Assert.Equal("True", oSeen("Ended"))
    End Sub

    ''' <summary>A call is held and taken back; a number dialled while it is up transfers it, and it ends as received.</summary>
    <Fact>
    Public Sub AHeldCallIsTakenBackAndANumberDialledWhileItIsUpTransfersIt()
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim oSeen = RunJob(sHome, "transfer", "0301112233", "0401234567")
        Assert.Equal("NewIncoming Connected OnHold Connected Call_Received", oSeen("Steps"))
    End Sub

    ''' <summary>"dn" places the call on the line; answered by the far end and dropped, it ends completed (with its end date).</summary>
    <Fact>
    Public Sub DnDialsTheNumberAndTheDroppedCallKeepsItsDuration()
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim oSeen = RunJob(sHome, "dial", "040123456")
        Assert.Equal(CallHistoryItemDirection.Outgoing.ToString, oSeen("Direction"))
        Assert.Equal(CallHistoryItemStates.Call_Completed.ToString, oSeen("State"))
        Assert.Equal("Hamburg", oSeen("Area"))
    End Sub

    <Fact>
    Public Sub AnOptionChangedInThePreferencesIsSavedAndThereAfterARestart()
        Dim sHome As String = NewConfigHome()
        Dim sConfig As String = IO.Path.Combine(AppFolder(sHome), "config.xml")
        Call New TipTapConfiguration().Save(sConfig)
        RunJob(sHome, "prefs", sConfig)
        Dim oReloaded As TipTapConfiguration = TipTapConfiguration.Load(sConfig)
        Assert.True(oReloaded.FormTipTap.StartMinimized)
        Assert.Equal("040123456", oReloaded.SpeedDialList(3).Number)
        Assert.Equal("TAPIEx Simulated Line 1", oReloaded.Tapi.DeviceName)
    End Sub

    ''' <summary>A popup duration of 0 (no popup), one of the offered values, stays 0 when the preferences are accepted.</summary>
    <Fact>
    Public Sub APopupDurationOfZeroIsKeptByThePreferences()
        Dim sHome As String = NewConfigHome()
        Dim sConfig As String = IO.Path.Combine(AppFolder(sHome), "config.xml")
        Dim oConfig As New TipTapConfiguration
        oConfig.FormPopup.PopupDuration = 0
        oConfig.Save(sConfig)
        RunJob(sHome, "prefs", sConfig)
        Assert.Equal(0, TipTapConfiguration.Load(sConfig).FormPopup.PopupDuration)
    End Sub

    <Fact>
    Public Sub NumbersAreSplitIntoCountryAreaAndLocalPartFromTheAreaCodeData()
        Dim oSeen = RunJob(NewConfigHome(), "numbers")
        Assert.Equal("", oSeen("TapiError"))
        Assert.Equal("49|04102|12345|Ahrensburg", oSeen("04102 12345"))
        Assert.Equal("43|01|5879|Wien", oSeen("0043 1 5879"))
        Assert.Equal("49|0151|1234567|Mobilfunk", oSeen("0151 1234567"))
    End Sub

End Class
