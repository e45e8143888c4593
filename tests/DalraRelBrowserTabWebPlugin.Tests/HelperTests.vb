Imports System.IO
Imports System.Text.RegularExpressions
Imports DalraRel.BrowserTab.Web.Plugin

' 005's helpers as 013's KundenInfo page uses them: the KundenInfo task over the KundenInfo4 stand-in, and the
' RegExpManager with the page's path and command patterns.
Public Class HelperTests

    <Fact>
    Public Sub KundenInfoTaskBuildsTheTempFileOrGivesNoneWhenTheServerFailsOrTimesOut()
        Dim oTask As New KundenInfoTask()
        ' The second and third arguments are parallel "||"-separated lists, five definitions
        ' against five values; the page shows the value "red", not the definition's "blue", and
        ' HTML-encodes "Alt & Co".
        Assert.True(oTask.TryDoTask(New KundenInfoTaskArg("kunden://contact", "ACT,Company||ACT,Contact||ACT,GUID||ACTCurrentUser||RegistryValue,Color,blue", "Alt & Co||Anna||1||Web||red"), 5000))
        ' Result is the path of a temporary file, read as Windows-1252 and deleted straight after
        ' so no file is left behind.
        Dim sPage As String = File.ReadAllText(oTask.Result, Text.Encoding.GetEncoding(1252))
        File.Delete(oTask.Result)
        Assert.Contains("<h1>Alt &amp; Co</h1>", sPage)
        Assert.Contains("Color: red", sPage)

        Dim oFailing As New KundenInfoTask()
        ' Empty definitions and values still finish inside the timeout, so TryDoTask returns True
        ' and only the empty Result marks the failure.
        Assert.True(oFailing.TryDoTask(New KundenInfoTaskArg("kunden://nothing", "", ""), 5000))
        Assert.Equal(String.Empty, oFailing.Result)

        ' A server that does not answer (its definition file is a pipe nobody writes to) runs into the timeout.
        Dim sPipe As String = Path.Combine(Path.GetTempPath(), "ki-" & Guid.NewGuid().ToString("N"))
        ' Opening a named pipe for reading blocks until a writer opens it, so the server hangs on
        ' its definitions.
        Process.Start("mkfifo", sPipe).WaitForExit()
        Environment.SetEnvironmentVariable("KUNDENINFO4_DEFINITIONS", sPipe)
        Try
            Dim oSlow As New KundenInfoTask()
            ' 2500 ms shows up in Status as 2 seconds.
            Assert.False(oSlow.TryDoTask(New KundenInfoTaskArg("kunden://contact", "", ""), 2500))
            Assert.Equal("The task took longer than 2 seconds.", oSlow.Status)
        Finally
            Environment.SetEnvironmentVariable("KUNDENINFO4_DEFINITIONS", Nothing)
            ' Opening the pipe for writing releases a reader still waiting on it; if none is left,
            ' the shell blocks instead, hence the 5-second wait and Kill.
            Dim oWriter As Process = Process.Start("sh", "-c "": > '" & sPipe & "'""")
            If Not oWriter.WaitForExit(5000) Then oWriter.Kill()
            File.Delete(sPipe)
        End Try
    End Sub

    <Fact>
    Public Sub RegExpManagerReplacesAndInjectsTheLinkGroup()
        ' In both alternatives Link is the lazy text before the file name, so the optional "name."
        ' segments and "js" or "css" stay outside the group.
        Dim oPath As New RegExpManager("(^\s*<script\s+.*src=[""'](?<Link>.+?)([\w_-]+\.)*js.*$)|(^\s*<link\s+.*href=[""'](?<Link>.+?)([\w_-]+\.)*css.*$)", RegexOptions.IgnoreCase)
        ' Link is "C:\KI\res\" ("a." and "min." go to the repeated group), and TryReplace swaps
        ' just that group.
        Assert.Equal("<script src=""ResourceHTML/a.min.js""></script>", oPath.TryReplace("<script src=""C:\KI\res\a.min.js""></script>", "ResourceHTML/"))
        ' Without a match the input comes back unchanged.
        Assert.Equal("<p>x</p>", oPath.TryReplace("<p>x</p>", "ResourceHTML/"))

        Dim oCmd As New RegExpManager("doCmdGotoURL+\('\w+\','(?<Link>.+?)([\w_-]+\.)*\'.+$", RegexOptions.IgnoreCase)
        Assert.Equal("doCmdGotoURL('h','KundenInfo.aspx?kiurl=kunden://h','_self')", oCmd.TryInject("doCmdGotoURL('h','kunden://h','_self')", "KundenInfo.aspx?kiurl="))

        Dim oSearch As New RegExpManager("(?<Link>\d+)", RegexOptions.None)
        Assert.True(oSearch.TrySearch("a1 b22"))
        ' Every match counts: "1" and "22" make two, and Match(1, "Link", 0) takes the first
        ' capture of the second match.
        Assert.Equal(2, oSearch.MatchCount)
        Assert.Equal("22", oSearch.Match(1, "Link", 0))
        Assert.Equal(1, oSearch.CaptureCount(1))
        ' A failed search also clears the counts left by the previous one.
        Assert.False(oSearch.TrySearch(""))
        Assert.Equal(0, oSearch.CaptureCount(0))
        ' An unparsable pattern makes TrySearch return False rather than throw.
        Assert.False(New RegExpManager("(", RegexOptions.None).TrySearch("x"))
    End Sub

End Class
