Imports System.IO
Imports Microsoft.Win32

' AddInSetup's jobs, each through ModuleMain.Main against Mono's file registry (MONO_REGISTRY_PATH,
' set by the test command) and add-in files made beside the program. One class: the tests share
' the registry and the program's folder, so they run one after another.
Public Class ModuleMainTests

    Private ReadOnly m_sExeFolder As String = Path.GetDirectoryName(GetType(AddInSetup.ModuleMain).Assembly.Location)
    Private ReadOnly m_sOut As New StringWriter

    Public Sub New()
        Console.SetOut(m_sOut)
    End Sub

    ' An Office application as the registry tells it: ProgID\CLSID → CLSID\{id}\LocalServer32 → exe.
    Private Sub SeedOfficeApp(sApp As String, sExe As String)
        Dim sClsId As String = "{" & Guid.NewGuid().ToString().ToUpper() & "}"
        Registry.ClassesRoot.CreateSubKey(sApp & ".Application\CLSID").SetValue("", sClsId)
        Registry.ClassesRoot.CreateSubKey("CLSID\" & sClsId & "\LocalServer32").SetValue("", """" & sExe & """ /automation")
    End Sub

    ' A copy of AddInSetup.exe: a 32-bit PE image with product version 1.
    Private Function Exe32() As String
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "WINWORD32-" & Guid.NewGuid().ToString("N") & ".EXE")
        File.Copy(GetType(AddInSetup.ModuleMain).Assembly.Location, sFile)
        Return sFile
    End Function

    Private Function Exe64() As String
        Dim aBytes(1023) As Byte
        aBytes(0) = &H4D : aBytes(1) = &H5A
        Dim aPE As Byte() = {&H50, &H45, 0, 0, &H64, &H86}
        Array.Copy(aPE, 0, aBytes, &H80, aPE.Length)
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "WINWORD64-" & Guid.NewGuid().ToString("N") & ".EXE")
        File.WriteAllBytes(sFile, aBytes)
        Return sFile
    End Function

    Private Sub MakeAddInFiles(sAddIn As String)
        For Each sFile In {sAddIn & ".dll", sAddIn & ".dll.manifest", sAddIn & ".vsto", "Microsoft.Office.Tools.Common.v4.0.Utilities.dll"}
            File.WriteAllText(Path.Combine(m_sExeFolder, sFile), "")
        Next
    End Sub

    Private Function AddInKey(oRoot As RegistryKey, sApp As String, sAddIn As String) As RegistryKey
        Return oRoot.OpenSubKey(String.Format("Software\Microsoft\Office\{0}\Addins\{1}", sApp, sAddIn))
    End Function

    <Fact>
    Public Sub RegisterAndUnregister_CurrentUserAndLocalMachine()
        SeedOfficeApp("Word", Exe32())
        MakeAddInFiles("WordAddIn1")

        ' Arguments are option, add-in name, Office application, allowed machine types and minimum
        ' version; the copied exe is 32-bit with version 1, so "32" and "1" both pass and Main
        ' returns 0.
        Assert.Equal(0, AddInSetup.ModuleMain.Main({"-rcu", "WordAddIn1", "Word", "32", "1"}))
        Dim oKey As RegistryKey = AddInKey(Registry.CurrentUser, "Word", "WordAddIn1")
        Assert.Equal("WordAddIn1", oKey.GetValue("FriendlyName"))
        Assert.Equal("WordAddIn1", oKey.GetValue("Description"))
        Assert.Equal(3, oKey.GetValue("LoadBehavior"))
        ' Manifest is a file URL built from the program's folder, with backslashes turned into
        ' forward slashes and "|vstolocal" appended to the .vsto path.
        Assert.Equal("file:///" & m_sExeFolder.Replace("\", "/") & "/WordAddIn1.vsto|vstolocal", oKey.GetValue("Manifest"))

        ' "msword" is accepted as a name for Word, and "3264" allows either bitness, so the 32-bit
        ' installation passes here too.
        Assert.Equal(0, AddInSetup.ModuleMain.Main({"-rlm", "WordAddIn1", "msword", "3264", "1"}))
        Assert.NotNull(AddInKey(Registry.LocalMachine, "Word", "WordAddIn1"))

        ' Load behaviour of the local machine's entry, e.g. for a daemon add-in.
        Assert.Equal(-1, AddInSetup.ModuleMain.Main({"-setloadbehaviourlocalmachine", "WordAddIn1", "Word", "32", "17"}))
        ' Office knows no load behaviour between 9 and 16.
        Assert.Equal(-1, AddInSetup.ModuleMain.Main({"-setloadbehaviourlocalmachine", "WordAddIn1", "Word", "32", "12"}))
        ' Neither refused call changed the value, so the local machine's entry still holds the 3
        ' written by -rlm.
        Assert.Equal(3, AddInKey(Registry.LocalMachine, "Word", "WordAddIn1").GetValue("LoadBehavior"))
        Assert.Equal(0, AddInSetup.ModuleMain.Main({"-setloadbehaviourlocalmachine", "WordAddIn1", "Word", "32", "16"}))
        Assert.Equal(16, AddInKey(Registry.LocalMachine, "Word", "WordAddIn1").GetValue("LoadBehavior"))

        ' Removes only the current user's key; the local machine's key stays until -urlm below.
        Assert.Equal(0, AddInSetup.ModuleMain.Main({"-urcu", "WordAddIn1", "Word"}))
        Assert.Null(AddInKey(Registry.CurrentUser, "Word", "WordAddIn1"))
        ' A key that is not there counts as unregistered.
        Assert.Equal(0, AddInSetup.ModuleMain.Main({"-urcu", "WordAddIn1", "Word"}))
        Assert.Equal(0, AddInSetup.ModuleMain.Main({"-urlm", "WordAddIn1", "Word"}))
        Assert.Null(AddInKey(Registry.LocalMachine, "Word", "WordAddIn1"))
    End Sub

    <Fact>
    Public Sub Register_RefusesWrongInstallationOrMissingFiles()
        SeedOfficeApp("Excel", Exe32())
        MakeAddInFiles("ExcelAddIn1")
        ' A 64-bit add-in for a 32-bit Excel, then a newer Excel than the one installed.
        Assert.Equal(-1, AddInSetup.ModuleMain.Main({"-rcu", "ExcelAddIn1", "Excel", "64"}))
        ' m_sOut keeps all output of this test, so each Contains also sees the messages of earlier
        ' calls.
        Assert.Contains("Excel 64 bit version is needed", m_sOut.ToString())
        ' Bitness passes with "3264", but the copied exe reports version 1, which is below the
        ' minimum of 14.
        Assert.Equal(-1, AddInSetup.ModuleMain.Main({"-rcu", "ExcelAddIn1", "Excel", "3264", "14"}))
        Assert.Contains("Excel version 14 (Excel 2010) is needed", m_sOut.ToString())
        ' The files of the add-in must stand beside the program.
        Assert.Equal(-1, AddInSetup.ModuleMain.Main({"-rcu", "NoSuchAddIn", "Excel", "32", "1"}))
        Assert.Contains("NoSuchAddIn.vsto", m_sOut.ToString())
        ' None of the three refused calls wrote the key.
        Assert.Null(AddInKey(Registry.CurrentUser, "Excel", "ExcelAddIn1"))
    End Sub

    <Fact>
    Public Sub OfficeAppVersionAndMachineType_AreTheExitCode()
        SeedOfficeApp("Word", Exe32())
        ' These options return the value itself as the exit code, not 0: product version 1 of the
        ' copied exe, then its bitness.
        Assert.Equal(1, AddInSetup.ModuleMain.Main({"-getofficeappversion", "Word"}))
        Assert.Equal(32, AddInSetup.ModuleMain.Main({"-getofficeappmachinetype", "Word"}))
        ' Seeding again gives Word.Application a new CLSID that points at the 64-bit image, so the
        ' next call reads that file.
        SeedOfficeApp("Word", Exe64())
        Assert.Equal(64, AddInSetup.ModuleMain.Main({"-getofficeappmachinetype", "Word"}))
    End Sub

    <Fact>
    Public Sub NoArguments_RegistersTheAddInBesideTheProgramForOutlook()
        SeedOfficeApp("Outlook", Exe32())
        MakeAddInFiles("OutlookAddIn1")
        ' Earlier tests leave WordAddIn1.vsto and ExcelAddIn1.vsto in the same folder, so this
        ' leaves OutlookAddIn1.vsto as the only manifest beside the program before Main runs with
        ' no arguments.
        For Each sVsto In Directory.GetFiles(m_sExeFolder, "*.vsto")
            If Path.GetFileNameWithoutExtension(sVsto) <> "OutlookAddIn1" Then File.Delete(sVsto)
        Next
        Assert.Equal(0, AddInSetup.ModuleMain.Main(New String() {}))
        Assert.NotNull(AddInKey(Registry.CurrentUser, "Outlook", "OutlookAddIn1"))
    End Sub

    ''' <summary>
    ''' Each row's first value is the expected message, and the rest are the arguments; every row is
    ''' a mistake in one argument, and "-rcu" is reported by its long name -registercurrentuser.
    ''' </summary>
    <Theory>
    <InlineData("Argument missing for option -registercurrentuser", "-rcu", "AddIn")>
    <InlineData("Unknown office application 'Access'", "-rcu", "AddIn", "Access")>
    <InlineData("'128' bad argument for AllowedMachineTypes", "-rlm", "AddIn", "Word", "128")>
    <InlineData("'x14' bad argument for MinimumVersion", "-rcu", "AddIn", "Word", "32", "x14")>
    <InlineData("'48' bad argument for office application machinetype", "-setloadbehaviourlocalmachine", "AddIn", "Word", "48", "3")>
    Public Sub Mistakes_ExitWithMinusOneAndTheirMessage(sMessage As String, ParamArray Args() As String)
        Assert.Equal(-1, AddInSetup.ModuleMain.Main(Args))
        Assert.Contains(sMessage, m_sOut.ToString())
    End Sub

End Class
