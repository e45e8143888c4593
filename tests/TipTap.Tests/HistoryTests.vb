''' <summary>
''' Checks that call history written by one CallHistoryManager is still there in a second manager
''' opened on the same file, which plays the program's next start. Each test puts its file under a
''' fresh config home and resets the global g_Configuration before it creates any manager. It adds
''' items through the first manager, then builds a second one and calls Load before querying it. The
''' assertions pass ErrorMessage, so a failing HasAnError shows the manager's own reason.
''' </summary>
Public Class HistoryTests

    ''' <summary>A call still connected when the program ended is closed as received by the next start.</summary>
    <Fact>
    Public Sub ACallLeftConnectedIsStoredAndReloadedAsReceived()
        ' NewConfigHome returns a new GUID-named temp folder on each call, so every test starts
        ' from its own history file.
        Dim sFile As String = IO.Path.Combine(AppFolder(NewConfigHome()), "callhistory.mdb")
        ' Resetting the global configuration here keeps settings changed by another test, such as
        ' RemoveOldCalls, from reaching this manager.
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        Dim oHistory As New CallHistoryManager(sFile, "TBL_TipTap_CallHistory")
        Assert.False(oHistory.HasAnError, oHistory.ErrorMessage)
        Dim oCall As New CallHistoryItem With {.CallID = Guid.NewGuid, .CallNumber = "030123456", .CallState = CallHistoryItemStates.Connected,
            .CallDirection = CallHistoryItemDirection.Incoming, .CallStartDate = Now.AddMinutes(-3), .RecordDescription = "O'Neil"}
        oHistory.AddHistoryItem(oCall)
        Assert.False(oHistory.HasAnError, oHistory.ErrorMessage)

        ' The next start checks and compacts the file before it loads it.
        Dim oNext As New CallHistoryManager(sFile, "TBL_TipTap_CallHistory")
        Assert.False(oNext.HasAnError, oNext.ErrorMessage)
        oNext.Load()
        Dim oLoaded As CallHistoryItem = oNext.GetItem(oCall.CallID)
        Assert.Equal(CallHistoryItemStates.Call_Received, oLoaded.CallState)
        Assert.Equal("O'Neil", oLoaded.RecordDescription)
        ' The item was stored without an end date, and after the reload its end date must equal
        ' its start date, which makes it a call of zero length.
        Assert.Equal(oLoaded.CallStartDate, oLoaded.CallEndDate)
    End Sub

    ''' <summary>Removing calls older than 7 days keeps the newer ones, in the list and in the file.</summary>
    <Fact>
    Public Sub RemovingOldCallsKeepsTheNewerOnesAlsoAfterAReload()
        Dim sFile As String = IO.Path.Combine(AppFolder(NewConfigHome()), "callhistory.mdb")
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        Dim oHistory As New CallHistoryManager(sFile, "TBL_TipTap_CallHistory")
        Dim oIDs As New List(Of Guid)
        ' With a limit of 7 days, the calls 0 and 6 days old are kept and those 8 and 30 days old
        ' go, which gives the count of 2 below.
        For Each iDaysAgo As Integer In {0, 6, 8, 30}
            Dim oCall As New CallHistoryItem With {.CallID = Guid.NewGuid, .CallNumber = "040" & iDaysAgo, .CallState = CallHistoryItemStates.Call_Completed,
                .CallDirection = CallHistoryItemDirection.Outgoing, .CallStartDate = Now.AddDays(-iDaysAgo), .CallEndDate = Now.AddDays(-iDaysAgo).AddMinutes(1)}
            oHistory.AddHistoryItem(oCall)
            oIDs.Add(oCall.CallID)
        Next
        oHistory.RemoveOldHistoryItems(7)
        Assert.False(oHistory.HasAnError, oHistory.ErrorMessage)
        Assert.Equal(2, oHistory.Count)

        Dim oNext As New CallHistoryManager(sFile, "TBL_TipTap_CallHistory")
        oNext.Load()
        ' The expected flags follow the loop's order of ages 0, 6, 8 and 30, checked against the
        ' reloaded file rather than the first manager's list.
        Assert.Equal({True, True, False, False}, oIDs.Select(Function(id) oNext.CallExists(id)).ToArray())
    End Sub

    ''' <summary>A call left connected that is also older than the age limit is removed by the next start, which loads the rest.</summary>
    <Fact>
    Public Sub AnOldCallLeftConnectedIsRemovedWhenTheHistoryIsLoaded()
        Dim sFile As String = IO.Path.Combine(AppFolder(NewConfigHome()), "callhistory.mdb")
        g_Configuration = New TipTap.Configuration.TipTapConfiguration
        Dim oHistory As New CallHistoryManager(sFile, "TBL_TipTap_CallHistory")
        Dim oOld As New CallHistoryItem With {.CallID = Guid.NewGuid, .CallNumber = "030123456", .CallState = CallHistoryItemStates.Connected,
            .CallDirection = CallHistoryItemDirection.Incoming, .CallStartDate = Now.AddDays(-10)}
        Dim oNew As New CallHistoryItem With {.CallID = Guid.NewGuid, .CallNumber = "040123456", .CallState = CallHistoryItemStates.Call_Completed,
            .CallDirection = CallHistoryItemDirection.Outgoing, .CallStartDate = Now.AddDays(-1), .CallEndDate = Now.AddDays(-1).AddMinutes(1)}
        oHistory.AddHistoryItem(oOld)
        oHistory.AddHistoryItem(oNew)

        ' No removal is called here: the age limit in the configuration, set before the second
        ' manager is built, is expected to make its Load drop the 10-day-old Connected call and
        ' keep the 1-day-old one.
        g_Configuration.FormTipTap.RemoveOldCalls = 7
        Dim oNext As New CallHistoryManager(sFile, "TBL_TipTap_CallHistory")
        oNext.Load()
        Assert.False(oNext.HasAnError, oNext.ErrorMessage)
        Assert.Equal({False, True}, {oOld.CallID, oNew.CallID}.Select(Function(id) oNext.CallExists(id)).ToArray())
    End Sub

End Class
