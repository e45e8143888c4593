Public Class HistoryTests

    ''' <summary>A call still connected when the program ended is closed as received by the next start.</summary>
    <Fact>
    Public Sub ACallLeftConnectedIsStoredAndReloadedAsReceived()
        Dim sFile As String = IO.Path.Combine(AppFolder(NewConfigHome()), "callhistory.mdb")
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
        Assert.Equal(oLoaded.CallStartDate, oLoaded.CallEndDate)
    End Sub

End Class
