Imports TipTap.Configuration

''' <summary>External commands given to the running TipTap (as from the command line or a second start), and the mistakes it handles.</summary>
Public Class CommandTests

    Private Function RunCommand(ByVal Command As String, ByVal Value As String, Optional ByVal Prepare As Action(Of TipTapConfiguration) = Nothing) As Dictionary(Of String, String)
        Dim sHome As String = NewConfigHome()
        Dim oConfig As New TipTapConfiguration
        oConfig.Tapi.DeviceName = "TAPIEx Simulated Line 1"
        If Prepare IsNot Nothing Then Prepare(oConfig)
        oConfig.Save(IO.Path.Combine(AppFolder(sHome), "config.xml"))
        Return RunJob(sHome, "cmd", Command, Value)
    End Function

    <Fact>
    Public Sub CnCleansATelLinkAndDialsIt()
        ' The %20 in the tel: link is decoded and the space dropped, so "tel:040%20123456" is
        ' dialled as "040123456".
        Dim oSeen = RunCommand("cn", "tel:040%20123456")
        Assert.Equal("040123456", oSeen("Calls"))
    End Sub

    <Fact>
    Public Sub SdDialsTheSpeedDialEntry()
        ' Reset clears the speed-dial list first, so entry 3 holds only the number set here and
        ' "sd 3" dials it.
        Dim oSeen = RunCommand("sd", "3", Sub(c)
                                              c.SpeedDialList.Reset()
                                              c.SpeedDialList(3).Number = "040123456"
                                          End Sub)
        Assert.Equal("040123456", oSeen("Calls"))
    End Sub

    <Fact>
    Public Sub WhileANumberIsDialledASecondNumberGoesAsDtmfDigits()
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        ' The "dtmf" job dials the first number and, while that call is still NewOutgoing, dials
        ' "123"; those digits go onto the existing call.
        Dim oSeen = RunJob(sHome, "dtmf", "040123456", "123")
        Assert.Equal(CallHistoryItemStates.NewOutgoing.ToString, oSeen("StateWhileDialling"))
        Assert.Equal("123", oSeen("SentDigits"))
        ' No second call is placed.
        Assert.Equal("040123456", oSeen("Calls"))
    End Sub

    <Fact>
    Public Sub AnUnknownCommandIsReported()
        Dim oSeen = RunCommand("xyz", "1")
        Assert.Contains("xyz", oSeen("Message"))
    End Sub

    <Fact>
    Public Sub ANonNumericSpeedDialIsReportedAndAnEmptyNumberIsNotDialled()
        ' "x" is no speed-dial index, so a message is shown and nothing is dialled. "dn" with an
        ' empty number shows no message and sets no TAPI error, yet still places no call.
        Dim oSeen = RunCommand("sd", "x")
        Assert.True(oSeen.ContainsKey("Message"))
        Assert.Equal("", oSeen("Calls"))
        oSeen = RunCommand("dn", "")
        Assert.False(oSeen.ContainsKey("Message"))
        Assert.Equal("", oSeen("TapiError"))
        Assert.Equal("", oSeen("Calls"))
    End Sub

    <Fact>
    Public Sub WithoutALineNothingIsDialledAndTheManagerSaysWhy()
        Dim oSeen = RunCommand("dn", "040123456", Sub(c) c.Tapi.DeviceName = "No such line")
        Assert.NotEqual("", oSeen("TapiError"))
        Assert.Equal("", oSeen("Calls"))
    End Sub

    <Fact>
    Public Sub WithoutAHostRunningF6SaysSo()
        ' With ConnectionStandard off, the configured URL is the one used, so the message names
        ' that URL when nothing answers there.
        Dim oSeen = RunCommand("snocac", "", Sub(c)
                                                 c.ACTRemote.ConnectionStandard = False
                                                 c.ACTRemote.URL = "tcp://127.0.0.1:9/SybeVel.ACTRemote"
                                             End Sub)
        Assert.Contains("tcp://127.0.0.1:9/SybeVel.ACTRemote", oSeen("Message"))
    End Sub

End Class
