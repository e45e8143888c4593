' The jobs run one after another: each is a TipTap program, and a second one would hand over to the first.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts a driver job of TipTap as its own program and reads what it saw.</summary>
Friend Module Program

    ''' <summary>A fresh home for TipTap's preferences and call history (ApplicationData).</summary>
    Public Function NewConfigHome() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "tiptap-test-" & Guid.NewGuid.ToString("N"))
    End Function

    ''' <summary>TipTap's folder in that home: ApplicationData\Company\Product.</summary>
    Public Function AppFolder(ByVal ConfigHome As String) As String
        Return IO.Path.Combine(ConfigHome, "DalraRel", "TipTap")
    End Function

    ''' <summary>Preferences with the stand-in's first line, as a user chose it.</summary>
    Public Function WriteConfig(ByVal ConfigHome As String) As String
        Dim oConfig As New TipTap.Configuration.TipTapConfiguration
        oConfig.Tapi.DeviceName = "TAPIEx Simulated Line 1"
        Dim sFile As String = IO.Path.Combine(AppFolder(ConfigHome), "config.xml")
        oConfig.Save(sFile)
        Return sFile
    End Function

    Public Function RunJob(ByVal ConfigHome As String, ByVal ParamArray Args() As String) As Dictionary(Of String, String)
        Return RunJobWithHostData(ConfigHome, Nothing, Args)
    End Function

    ''' <summary>Starts a job without waiting for it; its results are read with ReadJob.</summary>
    Public Function StartJob(ByVal ConfigHome As String, ByVal ResultFile As String, ByVal ParamArray Args() As String) As Process
        Dim sExe As String = New Uri(GetType(Program).Assembly.CodeBase).LocalPath
        Dim oStart As New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" {3}", sExe, Args(0), ResultFile, String.Join(" ", Args.Skip(1).Select(Function(a) """" & a & """"))))
        oStart.UseShellExecute = False
        oStart.WorkingDirectory = IO.Path.GetDirectoryName(sExe)
        SetSession(oStart, ConfigHome)
        Return Process.Start(oStart)
    End Function

    ''' <summary>A test's jobs run as one user of their own: TipTap's single-instance lock (a file in the temp
    ''' folder) and the registry are theirs, so a TipTap running elsewhere on this machine is not taken for the
    ''' first instance.</summary>
    Private Sub SetSession(ByVal oStart As ProcessStartInfo, ByVal ConfigHome As String)
        IO.Directory.CreateDirectory(ConfigHome)
        oStart.EnvironmentVariables("XDG_CONFIG_HOME") = ConfigHome
        oStart.EnvironmentVariables("TMPDIR") = ConfigHome
        oStart.EnvironmentVariables("MONO_REGISTRY_PATH") = IO.Path.Combine(ConfigHome, "registry")
        oStart.EnvironmentVariables("MONO_IOMAP") = "all"
    End Sub

    Public Function ReadJob(ByVal ResultFile As String) As Dictionary(Of String, String)
        Return IO.File.ReadAllLines(ResultFile).Select(Function(l) l.Split({"="c}, 2)).ToDictionary(Function(p) p(0), Function(p) p(1))
    End Function

    ''' <summary>SqlServerDir: the folder of the host's SQL databases (stubs/Data's SqlClient).</summary>
    Public Function RunJobWithHostData(ByVal ConfigHome As String, ByVal SqlServerDir As String, ByVal ParamArray Args() As String) As Dictionary(Of String, String)
        Dim sResult As String = IO.Path.GetTempFileName()
        Dim sExe As String = New Uri(GetType(Program).Assembly.CodeBase).LocalPath
        Dim oStart As New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" {3}", sExe, Args(0), sResult, String.Join(" ", Args.Skip(1).Select(Function(a) """" & a & """"))))
        oStart.UseShellExecute = False
        oStart.RedirectStandardError = True
        oStart.RedirectStandardOutput = True
        oStart.WorkingDirectory = IO.Path.GetDirectoryName(sExe)
        SetSession(oStart, ConfigHome)
        oStart.EnvironmentVariables("TAPIEX_RING_DIR") = IO.Path.Combine(ConfigHome, "exchange")
        If SqlServerDir IsNot Nothing Then oStart.EnvironmentVariables("DATASTANDIN_SQLSERVER_DIR") = SqlServerDir
        Using oProcess As Process = Process.Start(oStart)
            If Not oProcess.WaitForExit(90000) Then
                ' Mono writes the stacks of its threads on SIGQUIT: they tell where the job stood.
                Process.Start("kill", "-QUIT " & oProcess.Id).WaitForExit()
                Threading.Thread.Sleep(2000)
                oProcess.Kill()
                Throw New TimeoutException("The job " & Args(0) & " did not end." & vbLf & String.Join(vbLf, oProcess.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.Contains("TipTap") OrElse l.StartsWith(""""))))
            End If
            Assert.True(oProcess.ExitCode = 0, oProcess.StandardError.ReadToEnd())
        End Using
        Return IO.File.ReadAllLines(sResult).Select(Function(l) l.Split({"="c}, 2)).ToDictionary(Function(p) p(0), Function(p) p(1))
    End Function

End Module
