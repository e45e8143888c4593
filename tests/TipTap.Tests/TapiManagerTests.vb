''' <summary>The calls of the open line, as TipTap's buttons drive them through its TapiManager.</summary>
Public Class TapiManagerTests

    ''' <summary>A call that rang in while another call's new-call event was handled has no ID: the calls
    ''' dialled beside it are still dropped, and it keeps ringing.</summary>
    <Fact>
    Public Sub CallsAreDroppedBesideACallWithoutID()
        Dim oSeen = RunJob(NewConfigHome(), "noid")
        Assert.Equal("0301112233", oSeen("CallsLeft"))
    End Sub

End Class
