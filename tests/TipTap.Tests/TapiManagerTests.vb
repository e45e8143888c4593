''' <summary>The calls of the open line, as TipTap's buttons drive them through its TapiManager.</summary>
Public Class TapiManagerTests

    ''' <summary>A call that rang in while another call's new-call event was handled has no ID: the calls
    ''' dialled beside it are still dropped, and it keeps ringing.</summary>
    <Fact>
    Public Sub CallsAreDroppedBesideACallWithoutID()
        Dim oSeen = RunJob(NewConfigHome(), "noid")
        Assert.Equal("0301112233", oSeen("CallsLeft"))
    End Sub

    ''' <summary>Looking at another line's information or properties leaves the open line the one that dials.</summary>
    <Fact>
    Public Sub TheOpenLineStillDialsAfterAnotherLineWasShown()
        Dim oSeen = RunJob(NewConfigHome(), "otherline")
        Assert.Contains("TAPIEx Simulated Line 2", oSeen("Message"))
        Assert.Equal("", oSeen("AfterInfos"))
        Assert.Equal("", oSeen("AfterProperties"))
    End Sub

End Class
