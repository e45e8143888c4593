''' <summary>
''' The host actions, with the host stand-in running and its ACTApp published as 011 publishes it behind its
''' licence check (the driver does that part): TipTap reaches the host through its own ACTApplication.
''' </summary>
Public Class HostActionTests

    Private Const cAnna As String = "00000000-0000-0000-0000-000000000003"
    Private Const cJonas As String = "00000000-0000-0000-0000-000000000004"

    Private Function RunWithHost(ByVal ParamArray Args() As String) As Dictionary(Of String, String)
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim sSqlDir As String = IO.Path.Combine(sHome, "sqlserver")
        IO.Directory.CreateDirectory(sSqlDir)
        Return RunJobWithHostData(sHome, sSqlDir, {"host"}.Concat(Args).ToArray())
    End Function

    <Fact>
    Public Sub AClickOnTheCallersPopupShowsTheContactInTheHostOverTheStandardConnection()
        Dim oSeen = RunWithHost("show", "0305551234")
        Assert.Equal("Anna Becker", oSeen("RecordName"))
        Assert.Equal(cAnna, oSeen("HostContact"))
        ' The running host is found among the processes, with no error box.
        Assert.False(oSeen.ContainsKey("Message"))
    End Sub

    <Fact>
    Public Sub WithAnotherDatabaseOpenInTheHostTheUserIsAskedAndNoShowsNothing()
        Dim oSeen = RunWithHost("otherdb", "0305551234")
        Assert.Contains("Sales", oSeen("Message"))
        Assert.Contains("ActDemo", oSeen("Message"))
        Assert.NotEqual(cAnna, oSeen("HostContact"))
    End Sub

    <Fact>
    Public Sub AContactHistoryOfTheCallIsCreatedInTheHost()
        Dim oSeen = RunWithHost("history", "0305551234")
        Assert.NotEqual("0", oSeen("HistoryTypes"))
        Assert.Equal("Rückruf vereinbart", oSeen("HostHistory"))
        Assert.Equal("True", oSeen("RecordFlag"))
    End Sub

    <Fact>
    Public Sub DfnocacDialsTheFieldOfTheHostsCurrentContact()
        Dim oSeen = RunWithHost("dfnocac", cJonas)
        ' The Phone field of the host's current contact (+49 (30) 555-1235), dialled as a national number.
        Assert.Equal("305551235", oSeen("SearchRows"))
        Assert.Equal("0305551235", oSeen("Calls"))
    End Sub

    <Fact>
    Public Sub SnoacShowsANumberAddedInTheHostAfterTheCacheWasBuilt()
        Dim oSeen = RunWithHost("edited", cJonas)
        Assert.Equal(2, oSeen("SearchRows").Split(" "c).Length)
    End Sub

    <Fact>
    Public Sub RscRebuildsTheCacheWithANumberAddedInTheHost()
        Dim oSeen = RunWithHost("rsc", cJonas)
        Assert.Equal(CInt(oSeen("CacheBefore")) + 1, CInt(oSeen("CacheAfter")))
    End Sub

    <Fact>
    Public Sub TheTextSearchStartsFromTheFourthCharacterAndCtrlFRepeatsIt()
        Dim oSeen = RunWithHost("find", "Huber")
        Assert.Equal("0", oSeen("RowsAfter3"))
        Assert.Contains("Maria Huber", oSeen("RowsAfter4"))
        Assert.Equal(oSeen("RowsAfter4").Split("|"c).Length.ToString, oSeen("RowsAfterCtrlF"))
    End Sub

End Class
