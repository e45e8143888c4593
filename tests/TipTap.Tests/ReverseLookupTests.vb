Public Class ReverseLookupTests

    ''' <summary>"Search number" asks the providers (here the local directory service) and keeps the answer as the call's note.</summary>
    <Fact>
    Public Sub TheNameFoundForACallersNumberBecomesItsNote()
        Dim sHome As String = NewConfigHome()
        WriteConfig(sHome)
        Dim sService As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Program).Assembly.CodeBase).LocalPath), "ReverseLookup.exe")
        Using oService As Process = Process.Start(New ProcessStartInfo("mono", """" & sService & """ 8977") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                oService.StandardOutput.ReadLine()
                Dim oSeen = RunJob(sHome, "lookup", "0401234567")
                Assert.Equal("Anna Berger, Alsterufer 12, 20354 Hamburg", oSeen("Description"))
                ' A number the directory does not hold is asked for in several forms, each answered at once,
                ' and ends quietly as not found.
                oSeen = RunJob(sHome, "lookup", "0409876543")
                Assert.False(oSeen.ContainsKey("Message"))
                Assert.Equal("", oSeen("Description"))
            Finally
                oService.Kill()
            End Try
        End Using
    End Sub

End Class
