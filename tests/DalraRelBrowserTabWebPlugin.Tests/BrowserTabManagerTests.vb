Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports DalraRel.BrowserTab.Web.Plugin

' 005's Init as the web host stand-in runs it for a new web session (over HTTP on 127.0.0.1), with two contact tabs
' in the user's preferences (and a disabled one and one for managers, which a standard user doesn't see); the licence
' stand-in refuses.
Public Class BrowserTabManagerTests

    <Fact>
    Public Sub InitGivesEachAllowedTabOnceAndLeadsToTheLicenceTextWhenUnregistered()
        ' This folder holds the host's database, its Mono registry and its temp files, and it is
        ' deleted when the test ends.
        Dim sTemp As String = Path.Combine(Path.GetTempPath(), "webhost-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sTemp)
        Dim sRoot As String = AppDomain.CurrentDomain.BaseDirectory
        ' The search goes up from the test's output folder until it reaches the folder that holds
        ' Directory.Build.props, where the web host's build output is found.
        Do Until File.Exists(Path.Combine(sRoot, "Directory.Build.props"))
            sRoot = Path.GetDirectoryName(sRoot.TrimEnd("/"c))
        Loop
        ' The database has one standard user, "Web", and one contact region with a single record.
        File.WriteAllText(Path.Combine(sTemp, "db.xml"), "<Database name=""WebTest""><User id=""33333333-3333-3333-3333-333333333333"" name=""Web"" role=""Standard"" password="""" />" &
            "<Region name=""Contact""><Field name=""COMPANYNAME"" display=""Company"" /><Record id=""11111111-1111-1111-1111-111111111111""><V f=""COMPANYNAME"">Alt</V></Record></Region></Database>")
        ' The port is chosen the same way as in IEComTests: bind to 0, read the port, then stop.
        Dim oListener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim iPort As Integer = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
        ' Tabs take the form region|title|URL, with an optional number and enabled flag: "Off" is
        ' disabled and "Boss" carries 1, so only News and Maps should appear; the test never
        ' requests their port 9 URLs.
        Dim oStart As New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --db ""{2}"" --user Web --tab ""Contact|News|http://127.0.0.1:9/n"" --tab ""Contact|Maps|http://127.0.0.1:9/m"" --tab ""Contact|Off|http://127.0.0.1:9/o|4|false"" --tab ""Contact|Boss|http://127.0.0.1:9/b|1""",
            Path.Combine(sRoot, "stubs/WebHost/bin/Debug/WebHost.exe"), iPort, Path.Combine(sTemp, "db.xml"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        oStart.EnvironmentVariables("MONO_MANAGED_WATCHER") = "disabled"
        oStart.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(sTemp, "registry")
        ' TMPDIR moves the host's temp path into sTemp, so its temp files are removed with the
        ' folder.
        oStart.EnvironmentVariables("TMPDIR") = sTemp
        Dim oHost As Process = Process.Start(oStart)
        Try
            ' The host's first output line is its base URL; "Default.aspx" is appended to it
            ' directly, so the line ends with "/".
            Dim oLine = oHost.StandardOutput.ReadLineAsync()
            Assert.True(oLine.Wait(60000), "web host did not start")
            Dim oClient As New WebClient()
            Dim sView As String = oClient.DownloadString(oLine.Result & "Default.aspx")
            ' Captures the href and the text of each plain anchor on the page.
            Dim aLinks = Regex.Matches(sView, "<a href=""([^""]+)"">([^<]+)</a>").Cast(Of Match)().ToList()

            ' Only the two allowed tabs appear, each once, in the order they were given.
            Assert.Equal({"News", "Maps"}, aLinks.Select(Function(m) m.Groups(2).Value).ToArray())
            ' The href is HTML-encoded in the page, so it is decoded before it is requested.
            Dim sLink As String = Net.WebUtility.HtmlDecode(aLinks(0).Groups(1).Value)
            Assert.StartsWith("/APFW/plugins/DalraRel/BrowserTab/ErrorPage.aspx?Title=", sLink)
            ' The link is a path from the site root, so it is joined to the host and port.
            Dim sError As String = oClient.DownloadString("http://127.0.0.1:" & iPort & sLink)
            ' The error page shows the tab title between encoded quotes.
            Assert.Contains("BrowserTab &quot;News&quot;", sError)
            Assert.Contains("The test period or the license of", sError)
        Finally
            ' The host is killed and waited on for up to 5 seconds, so it has ended before its
            ' folder is deleted.
            oHost.Kill()
            oHost.WaitForExit(5000)
            Directory.Delete(sTemp, True)
        End Try
    End Sub

End Class
