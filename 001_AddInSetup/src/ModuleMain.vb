' Registers and unregisters a VSTO add-in for an Office application by writing or deleting its
' Addins registry key, and reports the installed application's major version and 32/64-bit machine
' type. Main parses the command-line option, maps the application name to the OfficeApplication
' enum, and for registration first checks the installed application against an allowed machine
' type and a minimum version before writing registry values. Version and machine type both come
' from the same chain: the application's ProgID is resolved through its CLSID to the LocalServer32
' executable, and that file's version info or PE header is read. Every helper reports failures
' through the shared m_sErrorMessage text instead of throwing, so callers must call ClearError
' before a sequence and test HasAnError or the Boolean result afterwards. Main prints the
' collected message once at its exit label and returns an exit code.
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

Module ModuleMain

    ''' <summary>
    ''' Error text shared by every helper; SetError prepends each new message on its own line, so
    ''' the most recent failure is printed first, and an empty string means no error.
    ''' </summary>
    Private m_sErrorMessage As String

    ''' <summary>
    ''' The numeric values are not used in any arithmetic; the enum is only switched on, and
    ''' String.Format renders a member by its name, e.g. "Word" in a registry path.
    ''' </summary>
    Private Enum OfficeApplication
        Outlook = 1
        Word = 2
        Excel = 3
    End Enum

    Private Enum RegistryPart
        CurrentUser = 0
        LocalMachine = 1
        Both = 2
    End Enum

    ''' <summary>
    ''' Returns the process exit code: -1 on any failure, 0 on a successful register or unregister,
    ''' the major version for -getofficeappversion, and 32, 64 or 0 for -getofficeappmachinetype.
    ''' </summary>
    <STAThread>
    Public Function Main(Args() As String) As Integer
        ' Defaults used when the optional register arguments are left out: machine type "3264"
        ' accepts either bitness, and minimum version 9 is the lowest value
        ' GetOfficeNameFromVersionNumber names.
        Dim iOfficeAppMinimumVersion As Integer = 9
        Dim sAddIn As String = String.Empty
        Dim sOfficeAppMachineType As String = "3264"
        Dim sOfficeAppMinimumVersion As String = "9"
        Dim OfficeApp As OfficeApplication
        Dim iReturnCode As Integer
        Dim sOfficeApp As String = String.Empty
        Dim sAppMachineType As String = String.Empty
        Dim iAppVersion As Integer

        ClearError()

        Console.WriteLine()
        Console.WriteLine("AddInSetup, copyright 2017-2023 by Jalnelia-Solsanor")
        Console.WriteLine()
        Threading.Thread.Sleep(500)

        ' Starts as failure; each branch sets its own value only after every step has succeeded,
        ' so any GoTo Label_Exit keeps -1.
        iReturnCode = -1

        ' With no arguments the add-in name is taken from a .vsto/.dll pair next to the
        ' executable, and it is registered for Outlook without the machine type or version check
        ' that the -register option performs.
        If Args.Length = 0 Then
            If Not TryFindAddIn(sAddIn) Then
                SetError("No arguments")
            Else
                If Not TryInstallAddIn(sAddIn, OfficeApplication.Outlook, False) Then
                    SetError("Unable to register add-in '{0}'", sAddIn)
                Else
                    Console.WriteLine("Add-in '{0}' registered for current user.", sAddIn)
                    Threading.Thread.Sleep(2000)
                    iReturnCode = 0
                End If
            End If
        Else
            ' Options are matched case-insensitively; an option that matches no Case sets no error
            ' message, so nothing is printed and -1 is returned.
            Select Case Args(0).ToLower()

                Case "-register", "-r", "-registercurrentuser", "-rcu"
                    ' Install add-in for current user
                    Select Case Args.Length
                        ' Counts include the option itself, so 3 means add-in and application
                        ' only; e.g. "-r MyAddIn Word" keeps machine type "3264" and minimum
                        ' version 9, and arguments beyond the fifth are ignored.
                        Case 1, 2
                            SetError("Argument missing for option -registercurrentuser <add-in> <office app> <machinetype> <min. office app version>")
                            GoTo Label_Exit
                        Case 3
                            sAddIn = Args(1)
                            sOfficeApp = Args(2)
                        Case 4
                            sAddIn = Args(1)
                            sOfficeApp = Args(2)
                            sOfficeAppMachineType = Args(3)
                        Case Else ' 5 or more
                            sAddIn = Args(1)
                            sOfficeApp = Args(2)
                            sOfficeAppMachineType = Args(3)
                            sOfficeAppMinimumVersion = Args(4)
                    End Select
                    ' Check argument for office application name
                    If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                        SetError("'{0}' bad argument for Office application name (Outlook Word Excel).", sOfficeApp)
                        GoTo Label_Exit
                    End If
                    ' Check argument for office application machine type
                    If Not (sOfficeAppMachineType = "32" Or sOfficeAppMachineType = "64" Or sOfficeAppMachineType = "3264") Then
                        SetError("'{0}' bad argument for AllowedMachineTypes (32 64 3264).", sOfficeAppMachineType)
                        GoTo Label_Exit
                    End If
                    ' Check argument for minimum office application version, i.e. check if argument is a nummeric value
                    If Not Integer.TryParse(sOfficeAppMinimumVersion, iOfficeAppMinimumVersion) Then
                        SetError("'{0}' bad argument for MinimumVersion (e.g. 14 for Office 2010).", sOfficeAppMinimumVersion)
                        GoTo Label_Exit
                    End If
                    ' Install add-in for current user
                    Try
                        ' The installed application is checked before anything is written, so a
                        ' wrong bitness or a too-old version leaves the registry untouched.
                        If Not IsValidOfficeApplication(OfficeApp, sOfficeAppMachineType, iOfficeAppMinimumVersion) Then
                            SetError("Incorrect {0} installation for add-in '{1}'.", sOfficeApp, sAddIn)
                            GoTo Label_Exit
                        End If
                        If Not TryInstallAddIn(sAddIn, OfficeApp, False) Then
                            SetError("Unable to register add-in '{0}'", sAddIn)
                            GoTo Label_Exit
                        Else
                            Console.WriteLine("Add-in '{0}' registered for current user.", sAddIn)
                            Threading.Thread.Sleep(2000)
                        End If
                    Catch ex As Exception
                        ' Only the exception text is printed here, because m_sErrorMessage is not
                        ' set on this path; the return code stays -1.
                        Console.WriteLine(ex.Message)
                        GoTo Label_Exit
                    End Try
                    ' Exit without an error
                    iReturnCode = 0

                ' Same argument handling and validation as the current-user branch, but
                ' TryInstallAddIn is called with ForAllUsers True, so the key goes under
                ' HKEY_LOCAL_MACHINE, which normally needs elevated rights.
                Case "-registerlocalmachine", "-rlm"
                    ' Install add-in for all users
                    Select Case Args.Length
                        Case 1, 2
                            SetError("Argument missing for option -registerlocalmachine <add-in> <office app> <machinetype> <min. office app version>")
                            GoTo Label_Exit
                        Case 3
                            sAddIn = Args(1)
                            sOfficeApp = Args(2)
                        Case 4
                            sAddIn = Args(1)
                            sOfficeApp = Args(2)
                            sOfficeAppMachineType = Args(3)
                        Case Else ' 5 or more
                            sAddIn = Args(1)
                            sOfficeApp = Args(2)
                            sOfficeAppMachineType = Args(3)
                            sOfficeAppMinimumVersion = Args(4)
                    End Select
                    ' Check argument for office application name
                    If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                        SetError("'{0}' bad argument for Office application name (Outlook Word Excel).", sOfficeApp)
                        GoTo Label_Exit
                    End If
                    ' Check argument for Office application machine type
                    If Not (sOfficeAppMachineType = "32" Or sOfficeAppMachineType = "64" Or sOfficeAppMachineType = "3264") Then
                        SetError("'{0}' bad argument for AllowedMachineTypes.", sOfficeAppMachineType)
                        GoTo Label_Exit
                    End If
                    ' Check argument for minimum office application version, i.e. check if argument is a nummeric value
                    If Not Integer.TryParse(sOfficeAppMinimumVersion, iOfficeAppMinimumVersion) Then
                        SetError("'{0}' bad argument for MinimumVersion (e.g. 14 for Office 2010).", sOfficeAppMinimumVersion)
                        GoTo Label_Exit
                    End If
                    ' Install add-in for all users
                    Try
                        If Not IsValidOfficeApplication(OfficeApp, sOfficeAppMachineType, iOfficeAppMinimumVersion) Then
                            SetError("Incorrect {0} installation for add-in '{1}'.", sOfficeApp, sAddIn)
                            GoTo Label_Exit
                        End If
                        If Not TryInstallAddIn(sAddIn, OfficeApp, True) Then
                            SetError("Unable to register add-in '{0}'", sAddIn)
                            GoTo Label_Exit
                        Else
                            Console.WriteLine("Add-in '{0}' registered for local machine.", sAddIn)
                            Threading.Thread.Sleep(2000)
                        End If
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                        GoTo Label_Exit
                    End Try
                    ' Exit without an error
                    iReturnCode = 0

                ' Needs the add-in name and the application name; no machine type or version
                ' arguments are read for unregistering.
                Case "-unregister", "-ur", "-unregistercurrentuser", "-urcu"
                    ' Uninstall add-in for current user
                    If Args.Length <= 2 Then
                        SetError("Argument missing for option -unregistercurrentuser <add-in> <office app>")
                        GoTo Label_Exit
                    End If
                    ' Check argument for add-in name
                    sAddIn = Args(1)
                    ' Check argument for Office application name is MsOutlook MsWord MsExcel
                    sOfficeApp = Args(2)
                    If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                        SetError("'{0}' bad argument for office application name (Outlook Word Excel).", sOfficeApp)
                        GoTo Label_Exit
                    End If
                    ' Uninstall add-in for current user
                    If Not TryUninstallAddIn(sAddIn, OfficeApp, False) Then
                        SetError("Unable to unregsiter add-in '{0}'", sAddIn)
                        GoTo Label_Exit
                    End If
                    Console.WriteLine("Add-In '{0}' unregistered for current user.", sAddIn)
                    Threading.Thread.Sleep(2000)
                    ' Exit without an error
                    iReturnCode = 0

                ' Same steps as the current-user unregister, written as nested If/Else instead of
                ' GoTo, with ForAllUsers True.
                Case "-unregisterlocalmachine", "-urlm"
                    ' Uninstall add-in for all users
                    If Args.Length <= 2 Then
                        SetError("Argument missing for option -unregisterlocalmachine.")
                    Else
                        ' Check argument for add-in name
                        sAddIn = Args(1)
                        ' Check argument for Office application name is MsOutlook MsWord MsExcel
                        sOfficeApp = Args(2)
                        If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                            SetError("'{0}' bad argument for office application name.", sOfficeApp)
                        Else
                            ' Uninstall add-in for all users
                            If Not TryUninstallAddIn(sAddIn, OfficeApp, True) Then
                                SetError("Unable to unregister add-in '{0}' for local machine.", sAddIn)
                            Else
                                Console.WriteLine("Add-In '{0}' unregistered for local machine.", sAddIn)
                                Threading.Thread.Sleep(2000)
                                ' Exit without an error
                                iReturnCode = 0
                            End If
                        End If
                    End If

                ' The version is returned as the exit code, so a caller can test it, e.g. exit
                ' code 16 for a version 16 installation.
                Case "-getofficeappversion"
                    ' Get version of office application
                    If Args.Length = 1 Then
                        SetError("Argument missing for option -getofficeappversion.")
                    Else
                        ' Check argument for office application name
                        sOfficeApp = Args(1)
                        If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                            SetError("'{0}' bad argument for office application name.", sOfficeApp)
                        Else
                            ' Get office application version
                            If Not TryGetOfficeAppVersion(OfficeApp, iAppVersion) Then
                                SetError("Unable to get {0} version.", sOfficeApp)
                            Else
                                ' Example output: "Word version is 16 (Word 2016/2019 or Office
                                ' 365)."
                                Console.WriteLine("{0} version is {1} ({0} {2}).", sOfficeApp, iAppVersion, GetOfficeNameFromVersionNumber(iAppVersion))
                                ' Set return value to version number
                                iReturnCode = iAppVersion
                            End If
                        End If
                    End If

                Case "-getofficeappmachinetype"
                    ' Get machine type of office application
                    If Args.Length = 1 Then
                        SetError("Argument missing for option -getofficeappmachinetype.")
                    Else
                        ' Check argument for office application name
                        sOfficeApp = Args(1)
                        If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                            SetError("'{0}' bad argument for office application name.", sOfficeApp)
                        Else
                            ' Get office application machine type
                            If Not TryGetAppMachineType(OfficeApp, sAppMachineType) Then
                                SetError("Unable to get {0} machine type.", sOfficeApp)
                            Else
                                Console.WriteLine("{0} machine type is {1} bit.", sOfficeApp, sAppMachineType)
                                ' A file whose PE header matched neither known machine pattern is
                                ' reported with the "??" text and exit code 0.
                                Select Case sAppMachineType
                                    Case "32"
                                        iReturnCode = 32
                                    Case "64"
                                        iReturnCode = 64
                                    Case Else
                                        iReturnCode = 0
                                End Select
                            End If
                        End If
                    End If

                ' Changes the LoadBehavior value of an add-in already registered under
                ' HKEY_LOCAL_MACHINE; it needs five arguments: option, add-in, application,
                ' machine type and value.
                Case "-setloadbehaviourlocalmachine"
                    ' Set load behaviour for add-in e.g. for deamon add-ins
                    Dim iValue As Integer
                    Dim lRegistryHive As RegistryHive
                    Dim lRegistryView As Microsoft.Win32.RegistryView

                    If Args.Length <= 4 Then
                        SetError("Argument missing for option -setloadbehaviourlocalmachine <add-in> <office app> <office app machinetype> <loadbehaviour>")
                    Else
                        ' Check argument for add-in name
                        sAddIn = Args(1)
                        ' Check argument for Office application name is MsOutlook MsWord MsExcel
                        sOfficeApp = Args(2)
                        If Not TryGetOfficeAppFromOfficeAppName(sOfficeApp, OfficeApp) Then
                            SetError("'{0}' bad argument for office application name.", sOfficeApp)
                        Else
                            ' Get registry hive
                            lRegistryHive = RegistryHive.LocalMachine
                            ' Get registry view
                            sAppMachineType = Args(3)
                            ' Unlike the register options, "3264" is not accepted here, because
                            ' one specific registry view has to be opened.
                            Select Case sAppMachineType
                                Case "32"
                                    lRegistryView = RegistryView.Registry32
                                Case "64"
                                    lRegistryView = RegistryView.Registry64
                                Case Else
                                    SetError("'{0}' bad argument for office application machinetype (32 64).", sAppMachineType)
                                    GoTo Label_Exit
                            End Select
                            ' Check argument for load behaviour
                            If Not Integer.TryParse(Args(4), iValue) OrElse (iValue < 0 OrElse (iValue > 9 AndAlso iValue <> 16)) Then
                                SetError("'{0}' bad argument for loadbehavior (0-9,16).", Args(4))
                                GoTo Label_Exit
                            End If
                            ' Write load behaviour value
                            If Not TrySetAddInLoadBehaviour(lRegistryHive, lRegistryView, OfficeApp, sAddIn, iValue) Then
                                GoTo Label_Exit
                            Else
                                Console.WriteLine("Set LoadBehaviour for {0} add-in {1} to value {2} in registry hive local machine.", sOfficeApp, sAddIn, iValue)
                                Threading.Thread.Sleep(2000)
                                ' Exit without an error
                                iReturnCode = 0
                            End If
                        End If
                    End If

            End Select
        End If

' Single exit point: every failure path jumps here, prints the accumulated messages and pauses
' before returning.
Label_Exit:

        If HasAnError() Then
            Console.WriteLine(m_sErrorMessage)
            Console.WriteLine("Continue in 5 seconds...")
            Threading.Thread.Sleep(5000)
        End If

        ' For -getofficeappversion and -getofficeappmachinetype the code is the value found, not
        ' 0, so those options never return 0 on success.
        Return iReturnCode

    End Function

    ''' <summary>
    ''' The name is trimmed and lowercased before matching, so " WinWord " gives Word; an unknown
    ''' name also sets its own error, which appears below the caller's message.
    ''' </summary>
    Private Function TryGetOfficeAppFromOfficeAppName(sOfficeAppName As String, ByRef OfficeApp As OfficeApplication) As Boolean
        Dim bReturnCode As Boolean = False
        Dim sOfficeAppName_ As String = sOfficeAppName.Trim.ToLower()
        If sOfficeAppName_ = "outlook" OrElse sOfficeAppName_ = "msoutlook" Then
            OfficeApp = OfficeApplication.Outlook
        ElseIf sOfficeAppName_ = "winword" OrElse sOfficeAppName_ = "word" OrElse sOfficeAppName_ = "msword" Then
            OfficeApp = OfficeApplication.Word
        ElseIf sOfficeAppName_ = "excel" OrElse sOfficeAppName_ = "msexcel" Then
            OfficeApp = OfficeApplication.Excel
        Else
            SetError("Unknown office application '{0}'.", sOfficeAppName)
            GoTo Label_Exit
        End If
        bReturnCode = True
Label_Exit:
        Return bReturnCode
    End Function

    ''' <summary>
    ''' Returns False with a message when the application cannot be resolved, its bitness is not in
    ''' AllowedMachineType, or its major version is below MinimumVersion; the checks run in that
    ''' order and stop at the first failure.
    ''' </summary>
    Private Function IsValidOfficeApplication(OfficeApp As OfficeApplication, AllowedMachineType As String, MinimumVersion As Integer) As Boolean

        Dim bReturnValue As Boolean = False
        Dim sAppMachineType As String = String.Empty
        Dim sApp As String = String.Empty
        Dim iOfficeAppCurrentVersion As Integer = 0


        If Not TryGetApplicationNameFromOfficeApp(OfficeApp, sApp) Then
            Exit Function
        End If

        If Not TryGetAppMachineType(OfficeApp, sAppMachineType) Then
            Exit Function
        ElseIf AllowedMachineType.IndexOf(sAppMachineType) < 0 Then
            SetError(String.Format("{0} {1} bit version is needed.", sApp, AllowedMachineType) & vbNewLine &
                String.Format("The {0} bit version is installed.", sAppMachineType))
            Exit Function
        End If

        If Not TryGetOfficeAppVersion(OfficeApp, iOfficeAppCurrentVersion) Then
            Exit Function
        ElseIf iOfficeAppCurrentVersion < MinimumVersion Then
            SetError(String.Format("{0} version {1} ({0} {2}) is needed.", sApp, MinimumVersion, GetOfficeNameFromVersionNumber(MinimumVersion)) & vbNewLine &
                String.Format("Version {1} ({0} {2}) is installed.", sApp, iOfficeAppCurrentVersion, GetOfficeNameFromVersionNumber(iOfficeAppCurrentVersion)))
            Exit Function
        End If

        bReturnValue = True

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Scans the executable's own directory and takes the first file with extension .vsto (compared
    ''' case-insensitively) that has a .dll of the same base name beside it; the result is the base
    ''' name without extension.
    ''' </summary>
    Private Function TryFindAddIn(ByRef AddIn As String) As Boolean

        Dim aFiles As String()
        Dim iFile As Integer
        Dim sDll As String
        Dim sDirectory As String
        Dim bReturnCode As Boolean = False

        AddIn = String.Empty

        sDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        aFiles = Directory.GetFiles(sDirectory)

        For iFile = 0 To aFiles.Length - 1 Step 1
            ' Files are visited in the order Directory.GetFiles returns them, so with several
            ' pairs the add-in picked depends on that order.
            If String.Compare(Path.GetExtension(aFiles(iFile)), ".vsto", True) = 0 Then
                sDll = Path.GetFileNameWithoutExtension(aFiles(iFile))
                sDll = Path.Combine(sDirectory, sDll & ".dll")
                If File.Exists(sDll) Then
                    AddIn = Path.GetFileNameWithoutExtension(aFiles(iFile))
                    Exit For
                End If
            End If
        Next

        If String.IsNullOrEmpty(AddIn) Then
            GoTo Label_Exit
        End If

        bReturnCode = True

Label_Exit:

        Return bReturnCode

    End Function

    ''' <summary>
    ''' Writes the add-in's registry entries under
    ''' Software\Microsoft\Office\&lt;app&gt;\Addins\&lt;add-in&gt; in the hive and view chosen from
    ''' ForAllUsers and the installed application's bitness; the add-in files must sit beside this
    ''' executable, because the manifest value points to that directory.
    ''' </summary>
    Private Function TryInstallAddIn(AddIn As String, OfficeApp As OfficeApplication, ForAllUsers As Boolean) As Boolean

        Dim aFiles As String()
        Dim aRegistyValues As Object()
        Dim aRegistyKeys As String()
        Dim iFile As Integer
        Dim iRegistyKey As Integer
        Dim sDirectory As String
        Dim sRegistyCurrentUserOfficeAddIns As String
        Dim lRegistyRoot As RegistryKey
        Dim lRegistyCurrentUserOfficeAddIns As RegistryKey
        Dim sFile As String
        Dim sOfficeAppMachineType As String
        Dim bReturnCode As Boolean = False
        Dim sOfficeApp As String = String.Empty

        ' Clears earlier messages so that the HasAnError check after the file loop sees only
        ' missing-file errors raised by this call.
        ClearError()

        If String.IsNullOrEmpty(AddIn) Then
            SetError("Missing Add-In name")
            GoTo Label_Exit
        End If

        If Not TryGetApplicationNameFromOfficeApp(OfficeApp, sOfficeApp) Then
            GoTo Label_Exit
        End If

        ' Entries containing {0} are formatted with the add-in name, e.g. "MyAddIn.dll.manifest";
        ' the runtime utilities DLL is required under its fixed name.
        aFiles = {"{0}.dll", "{0}.dll.manifest", "{0}.vsto", "Microsoft.Office.Tools.Common.v4.0.Utilities.dll"}

        sDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        For iFile = 0 To aFiles.Length - 1 Step 1
            If aFiles(iFile).IndexOf("{0}") >= 0 Then
                sFile = Path.Combine(sDirectory, String.Format(aFiles(iFile), AddIn))
            Else
                sFile = Path.Combine(sDirectory, aFiles(iFile))
            End If
            ' The loop does not stop at the first gap, so every missing file is reported in one
            ' combined message.
            If Not File.Exists(sFile) Then
                SetError(String.Format("Missing file '{0}'.", sFile))
            End If
        Next

        If HasAnError() Then
            GoTo Label_Exit
        End If

        sOfficeAppMachineType = String.Empty
        ' E.g. application "Excel" gives Software\Microsoft\Office\Excel\Addins; the add-in subkey
        ' is created below it.
        sRegistyCurrentUserOfficeAddIns = String.Format("Software\Microsoft\Office\{0}\Addins", sOfficeApp)
        lRegistyRoot = Nothing

        If Not TryGetAppMachineType(OfficeApp, sOfficeAppMachineType) Then
            SetError("Unable to install add-in.")
        Else
            ' For a 32-bit application the default Registry roots are used, and for a 64-bit one
            ' the 64-bit view is opened explicitly; the "??" result from an unrecognised header
            ' ends here with an error.
            Select Case sOfficeAppMachineType
                Case "32"
                    If ForAllUsers Then
                        lRegistyRoot = Registry.LocalMachine
                    Else
                        lRegistyRoot = Registry.CurrentUser
                    End If
                Case "64"
                    If ForAllUsers Then
                        lRegistyRoot = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                    Else
                        lRegistyRoot = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64)
                    End If
                Case Else
                    SetError("Unknown Office machine type '{0}'.", sOfficeAppMachineType)
                    GoTo Label_Exit
            End Select

            Try
                ' CreateSubKey opens the key if it already exists, so registering again overwrites
                ' the values instead of failing.
                lRegistyCurrentUserOfficeAddIns = lRegistyRoot.CreateSubKey(sRegistyCurrentUserOfficeAddIns)
            Catch ex As Exception
                SetError(ex, "Unable to create registry key '{0}'", sRegistyCurrentUserOfficeAddIns)
                SetError("Please run as administrator.")
                GoTo Label_Exit
            End Try

            Try
                lRegistyCurrentUserOfficeAddIns = lRegistyCurrentUserOfficeAddIns.CreateSubKey(AddIn)
            Catch ex As Exception
                SetError(ex, "Unable to create sub key '{0}' in '{1}'", AddIn, sRegistyCurrentUserOfficeAddIns)
                GoTo Label_Exit
            End Try

            aRegistyKeys = {"Description", "FriendlyName", "LoadBehavior", "Manifest"}
            aRegistyValues = {"{0}", "{0}", 3, "file:///{1}/{0}.vsto|vstolocal"}
            For iRegistyKey = 0 To aRegistyKeys.Length - 1 Step 1
                ' Only string templates are formatted; the Integer 3 is stored as it is, and
                ' backslashes in the directory are turned into forward slashes for the file URI.
                If TypeOf (aRegistyValues(iRegistyKey)) Is String AndAlso aRegistyValues(iRegistyKey).ToString().IndexOf("{0}") >= 0 Then
                    If aRegistyValues(iRegistyKey).ToString().IndexOf("{1}") >= 0 Then
                        aRegistyValues(iRegistyKey) = String.Format(aRegistyValues(iRegistyKey).ToString(), AddIn, sDirectory.Replace("\", "/"))
                    Else
                        aRegistyValues(iRegistyKey) = String.Format(aRegistyValues(iRegistyKey).ToString(), AddIn)
                    End If
                End If
                Try
                    ' An Integer passed to SetValue is stored as a DWORD, which is the type
                    ' TrySetAddInLoadBehaviour later requires.
                    lRegistyCurrentUserOfficeAddIns.SetValue(aRegistyKeys(iRegistyKey), aRegistyValues(iRegistyKey))
                Catch ex As Exception
                    SetError(ex, "Unable to set value '{0}' to '{1}' in registry.", aRegistyKeys(iRegistyKey), aRegistyValues(iRegistyKey))
                    GoTo Label_Exit
                End Try
            Next
            bReturnCode = True
        End If

Label_Exit:
        Return bReturnCode

    End Function

    ''' <summary>
    ''' Deletes the add-in's Addins subkey from the hive and view chosen from ForAllUsers and the
    ''' application's bitness; a key that does not exist counts as success.
    ''' </summary>
    Private Function TryUninstallAddIn(AddIn As String, OfficeApp As OfficeApplication, ForAllUsers As Boolean) As Boolean

        Dim bReturnCode As Boolean = False

        ClearError()

        Dim sOfficeAppName As String
        Dim lRegistyRoot As RegistryKey = Nothing
        Dim lRegistyKey As RegistryKey = Nothing
        Dim sRegistyCurrentUserOfficeAddIns As String
        Dim sOfficeAppMachineType As String = String.Empty

        If String.IsNullOrEmpty(AddIn) Then
            SetError("Missing add-in name")
            GoTo Label_Exit
        End If

        sOfficeAppName = String.Empty
        If Not TryGetApplicationNameFromOfficeApp(OfficeApp, sOfficeAppName) Then
            GoTo Label_Exit
        End If

        If Not TryGetAppMachineType(OfficeApp, sOfficeAppMachineType) Then
            SetError("Unable to uninstall add-in.")
        Else
            Select Case sOfficeAppMachineType
                Case "32"
                    If ForAllUsers Then
                        lRegistyRoot = Registry.LocalMachine
                    Else
                        lRegistyRoot = Registry.CurrentUser
                    End If
                Case "64"
                    If ForAllUsers Then
                        lRegistyRoot = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
                    Else
                        lRegistyRoot = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64)
                    End If
                Case Else
                    SetError("Unknown Office machine type '{0}'.", sOfficeAppMachineType)
                    GoTo Label_Exit
            End Select
            sRegistyCurrentUserOfficeAddIns = String.Format("Software\Microsoft\Office\{0}\Addins", sOfficeAppName)
            sRegistyCurrentUserOfficeAddIns &= "\" & AddIn
            Try
                ' The key is opened only to test whether it exists; the handle is not used for the
                ' deletion itself.
                lRegistyKey = lRegistyRoot.OpenSubKey(sRegistyCurrentUserOfficeAddIns)
            Catch ex As Exception
                SetError(ex, "Unable to remove registry key '{0}' in 'localmachine'.", sRegistyCurrentUserOfficeAddIns)
                GoTo Label_Exit
            End Try
            ' When the key is absent, nothing is deleted and the method still returns True.
            If lRegistyKey IsNot Nothing Then
                Try
                    ' DeleteSubKey fails when the key has child subkeys, and that failure is
                    ' reported as an error.
                    lRegistyRoot.DeleteSubKey(sRegistyCurrentUserOfficeAddIns)
                Catch ex As Exception
                    SetError(ex, "Unable to remove registry key '{0}'.", sRegistyCurrentUserOfficeAddIns)
                    GoTo Label_Exit
                End Try
            End If
            bReturnCode = True
        End If

Label_Exit:
        Return bReturnCode

    End Function

    ''' <summary>
    ''' Overwrites the LoadBehavior value of an existing registration in the given hive and view; it
    ''' does not create the key or the value, and the value that exists must already be an Integer.
    ''' </summary>
    Private Function TrySetAddInLoadBehaviour(lRegistryHive As RegistryHive, lRegistryView As Microsoft.Win32.RegistryView, OfficeApp As OfficeApplication,
            AddIn As String, LoadBehaviuor As Integer) As Boolean

        Dim iRegistryValue As Integer
        Dim lRegistryKey As RegistryKey
        Dim oRegistryValue As Object
        Dim sSubKey As String
        Dim bReturnValue As Boolean = False
        Dim sKey As String = "LoadBehavior"

        ClearError()

        lRegistryKey = RegistryKey.OpenBaseKey(lRegistryHive, lRegistryView)
        ' The enum formats as its member name, e.g.
        ' Software\Microsoft\Office\Outlook\Addins\MyAddIn.
        sSubKey = String.Format("Software\Microsoft\Office\{0}\Addins\{1}", OfficeApp, AddIn)
        ' Opened read-only first, so that a missing key or value is reported without needing write
        ' access.
        lRegistryKey = lRegistryKey.OpenSubKey(sSubKey, False)

        If lRegistryKey Is Nothing Then
            SetError("Registry key '{0}\{1}' in registry view '{2}' not exist.", lRegistryHive, sSubKey, lRegistryView)
            GoTo Label_Exit
        End If

        oRegistryValue = lRegistryKey.GetValue(sKey)

        If oRegistryValue Is Nothing Then
            SetError("Registry key '{0}\{1}' in registry view '{2}' have no value '{3}'.", lRegistryHive, sSubKey, lRegistryView, sKey)
            lRegistryKey.Close()
            GoTo Label_Exit
        End If

        ' A REG_DWORD value comes back as Integer; a string or other type is refused, so nothing
        ' is written.
        If Not TypeOf oRegistryValue Is Integer Then
            SetError("The '{0}' value is not an integer value.", sKey)
            lRegistryKey.Close()
            GoTo Label_Exit
        End If

        iRegistryValue = CType(oRegistryValue, Integer)
        lRegistryKey.Close()

        ' The key is opened a second time with write access, because the first handle was
        ' read-only and has been closed.
        lRegistryKey = RegistryKey.OpenBaseKey(lRegistryHive, lRegistryView)

        Try
            lRegistryKey = lRegistryKey.OpenSubKey(sSubKey, True)
        Catch ex As Exception
            SetError(ex, "An error occurred while writing registry key '{0}\{1}' in registry view '{2}'.", lRegistryHive, sSubKey, lRegistryView)
            GoTo Label_Exit
        End Try
        ' Writing an Integer keeps the value a DWORD.
        lRegistryKey.SetValue(sKey, LoadBehaviuor)
        lRegistryKey.Close()

        bReturnValue = True

Label_Exit:
        Return bReturnValue

    End Function

    ''' <summary>
    ''' Finds the application's server executable, first in the default registry view and then in
    ''' the 64-bit view, and returns the major product version of that file.
    ''' </summary>
    Private Function TryGetOfficeAppVersion(OfficeApp As OfficeApplication, ByRef Version As Integer) As Boolean

        Dim sClassName As String
        Dim bReturnValue As Boolean = False
        Dim sFile As String

        Version = 0

        Const sMachineType32 As String = "32"
        Const sMachineType64 As String = "64"

        sClassName = String.Empty
        sFile = String.Empty

        If Not TryGetApplicationClassNameFromOfficeApp(OfficeApp, sClassName) Then
            Exit Function
        ElseIf Not TryGetFilePathFromClassName(sClassName, sMachineType32, sFile) Then
            If m_sErrorMessage.Contains("Warning") Then
                Console.WriteLine(m_sErrorMessage)
            End If
            If Not TryGetFilePathFromClassName(sClassName, sMachineType64, sFile) Then
                Exit Function
            End If
        End If

        ' Removes the messages left by a failed first lookup once a path has been found, so they
        ' do not appear as errors later.
        ClearError()

        ' Only the major part is kept, e.g. product version 16.0.1234.1000 gives 16.
        If Not TryGetVersionFromFile(sFile, Version) Then
            Exit Function
        End If

        bReturnValue = True

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Same two-view lookup of the server executable as TryGetOfficeAppVersion, but it reads the
    ''' file's PE header to return "32" or "64".
    ''' </summary>
    Private Function TryGetAppMachineType(OfficeApp As OfficeApplication, ByRef MachineType As String) As Boolean

        Const sMachineType32 As String = "32"
        Const sMachineType64 As String = "64"

        Dim sFile As String
        Dim sClassName As String
        Dim bReturnValue As Boolean = False

        MachineType = "??"
        sFile = String.Empty
        sClassName = String.Empty

        If Not TryGetApplicationClassNameFromOfficeApp(OfficeApp, sClassName) Then
            Exit Function
        ElseIf Not TryGetFilePathFromClassName(sClassName, sMachineType32, sFile) Then
            If m_sErrorMessage.Contains("Warning") Then
                Console.WriteLine(m_sErrorMessage)
            End If
            If Not TryGetFilePathFromClassName(sClassName, sMachineType64, sFile) Then
                Exit Function
            End If
        End If

        ClearError()

        ' MachineType stays "??" when the lookup fails or when the header matches neither pattern.
        If Not TryGetFileMachineType(sFile, MachineType) Then
            Exit Function
        End If
        bReturnValue = True

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Gives the COM ProgID used as the starting key in HKEY_CLASSES_ROOT; an enum value outside
    ''' the three members fails.
    ''' </summary>
    Private Function TryGetApplicationClassNameFromOfficeApp(OfficeApp As OfficeApplication, ByRef ApplicationClassName As String) As Boolean
        Dim bReturnCode As Boolean = False
        ApplicationClassName = String.Empty
        Select Case OfficeApp
            Case OfficeApplication.Outlook
                ApplicationClassName = "Outlook.Application"
            Case OfficeApplication.Word
                ApplicationClassName = "Word.Application"
            Case OfficeApplication.Excel
                ApplicationClassName = "Excel.Application"
            Case Else
                SetError("Office application '{0}' not implemented.", OfficeApp)
                GoTo Label_Exit
        End Select
        bReturnCode = True
Label_Exit:
        Return bReturnCode
    End Function

    ''' <summary>
    ''' Gives the name used in the Office Addins registry path and in messages.
    ''' </summary>
    Private Function TryGetApplicationNameFromOfficeApp(OfficeApp As OfficeApplication, ByRef ApplicationName As String) As Boolean
        Dim bReturnCode As Boolean = False
        ApplicationName = String.Empty
        Select Case OfficeApp
            Case OfficeApplication.Outlook
                ApplicationName = "Outlook"
            Case OfficeApplication.Word
                ApplicationName = "Word"
            Case OfficeApplication.Excel
                ApplicationName = "Excel"
            Case Else
                SetError("Office application '{0}' not implemented.", OfficeApp)
                GoTo Label_Exit
        End Select
        bReturnCode = True
Label_Exit:
        Return bReturnCode
    End Function

    ''' <summary>
    ''' Any exception from reading version info is caught and turned into an error message, so
    ''' callers only see False.
    ''' </summary>
    Private Function TryGetVersionFromFile(File As String, ByRef Version As Integer) As Boolean
        Dim lFileVersionInfo As FileVersionInfo
        Dim bReturnValue As Boolean = False
        If Not System.IO.File.Exists(File) Then
            SetError("Unable to find file '{0}'.", File)
            GoTo Label_Exit
        End If
        Try
            lFileVersionInfo = FileVersionInfo.GetVersionInfo(File)
        Catch ex As Exception
            SetError(ex, "Unable to get file version info from file '{0}'.", File)
            GoTo Label_Exit
        End Try
        If lFileVersionInfo Is Nothing Then
            SetError("Unable to get file version info from file '{0}'.", File)
            GoTo Label_Exit
        End If
        Version = lFileVersionInfo.ProductMajorPart
        bReturnValue = True
Label_Exit:
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Resolves a ProgID to its executable in two steps: the default value of &lt;ProgID&gt;\CLSID
    ''' gives the class id, and the default value of CLSID\&lt;id&gt;\LocalServer32 gives the
    ''' command line, which is trimmed down to the file path.
    ''' </summary>
    Private Function TryGetFilePathFromClassName(ClassName As String, OfficeMachineType As String, ByRef File As String) As Boolean
        Dim lRegistryRoot As RegistryKey = Nothing
        Dim lRegistryKey As RegistryKey = Nothing
        Dim sRegistryKey As String
        Dim iPos As Integer
        Dim sAppCLSIDValue As String
        Dim bReturnValue As Boolean = False

        sRegistryKey = String.Format("{0}\CLSID", ClassName)

        Try
            ' "32" uses the default ClassesRoot view of this process, and "64" opens the 64-bit
            ' view; the same root is used for both lookups.
            Select Case OfficeMachineType
                Case "32"
                    lRegistryRoot = Registry.ClassesRoot
                Case "64"
                    lRegistryRoot = RegistryKey.OpenBaseKey(RegistryHive.ClassesRoot, RegistryView.Registry64)
                Case Else
                    SetError("Unknown Office machine type '{0}'.", OfficeMachineType)
                    GoTo Label_Exit
            End Select

            lRegistryKey = lRegistryRoot.OpenSubKey(sRegistryKey)
        Catch ex As Exception
            SetError(ex, "Unable to get registry key '{0}' in 'classesroot' for Office machine type '{1}'.", sRegistryKey, OfficeMachineType)
            GoTo Label_Exit
        End Try

        If lRegistryKey Is Nothing Then
            SetError("Registry key '{0}' not exist in 'classesroot' for Office machine type '{1}'.", sRegistryKey, OfficeMachineType)
            GoTo Label_Exit
        End If

        Try
            ' Default value with an empty-string fallback, so a missing value turns into an empty
            ' string and is caught by the check below.
            sAppCLSIDValue = lRegistryKey.GetValue(String.Empty, String.Empty).ToString()
        Catch ex As Exception
            SetError(ex, "Unable to get value from key '{0}' in 'classesroot'.", sRegistryKey)
            GoTo Label_Exit
        End Try

        If String.IsNullOrEmpty(sAppCLSIDValue) Then
            SetError("Unable to get value from key '{0}' in 'classesroot'.", sRegistryKey)
            GoTo Label_Exit
        End If

        sRegistryKey = String.Format("CLSID\{0}\LocalServer32", sAppCLSIDValue)

        Try
            lRegistryKey = lRegistryRoot.OpenSubKey(sRegistryKey)
        Catch ex As Exception
            SetError(ex, "Unable to get registry key '{0}' in 'classesroot' for Office machine type '{1}'.", sRegistryKey, OfficeMachineType)
            GoTo Label_Exit
        End Try

        If lRegistryKey Is Nothing Then
            SetError("Registry key '{0}' not exist in 'classesroot' for Office machine type '{1}'.", sRegistryKey, OfficeMachineType)
            GoTo Label_Exit
        End If

        Try
            File = lRegistryKey.GetValue(String.Empty, String.Empty).ToString()
        Catch ex As Exception
            SetError(ex, "Unable to get value from key '{0}' in 'classesroot'.", sRegistryKey)
            GoTo Label_Exit
        End Try

        If String.IsNullOrEmpty(File) Then
            SetError("Unable to get value from key '{0}' in 'classesroot'.", sRegistryKey)
            GoTo Label_Exit
        End If

        ' Command-line arguments after the file are cut off; e.g. C:\App\APP.EXE /automation ends
        ' with neither extension, so the text is kept up to and including ".exe", giving
        ' C:\App\APP.EXE.
        If Not File.ToLower().EndsWith(".dll") And Not File.ToLower().EndsWith(".exe") Then
            iPos = File.ToLower().IndexOf(".dll")
            If iPos > 0 Then
                File = File.Substring(0, iPos + Len(".dll"))
            Else
                iPos = File.ToLower().IndexOf(".exe")
                If iPos > 0 Then
                    File = File.Substring(0, iPos + Len(".exe"))
                End If
            End If
        End If

        ' A quoted path loses its opening quote; the closing quote was already cut off with the
        ' arguments after ".exe" or ".dll".
        If File.StartsWith("""") Then
            File = File.Substring(1)
        End If

        ' The "Warning!" prefix is what TryGetOfficeAppVersion and TryGetAppMachineType look for
        ' before printing this message.
        If Not System.IO.File.Exists(File) Then
            SetError("Warning! The file '{0}' doesn't exist. Path comes from registry key '{1}'.", File, sRegistryKey)
            GoTo Label_Exit
        End If

        bReturnValue = True

Label_Exit:
        Return bReturnValue

    End Function

    ''' <summary>
    ''' Reads the first 512 bytes of the file, finds the PE signature in them and checks the two
    ''' bytes right after it against the 32-bit and 64-bit machine patterns.
    ''' </summary>
    Private Function TryGetFileMachineType(File As String, ByRef MachineType As String) As Boolean

        Dim aHeader As Byte()
        Dim aHeader32 As Byte()
        Dim aHeader64 As Byte()
        Dim aPESignature As Byte()
        Dim iLength As Integer
        Dim iPos As Integer
        Dim loFileInfo As FileInfo
        Dim loFileStream As FileStream
        Dim bReturnValue As Boolean = False

        MachineType = "??"

        If Not System.IO.File.Exists(File) Then
            SetError("Unable to find file '{0}'.", File)
            GoTo Label_Exit
        End If

        iLength = 512
        ReDim aHeader(iLength - 1)

        loFileInfo = New FileInfo(File)

        ' Files shorter than the 512-byte buffer are refused, so the fixed-size read cannot run
        ' past the end.
        If loFileInfo.Length < iLength Then
            SetError("The length of file '{0}' is below '{1}' bytes.", File, iLength)
            GoTo Label_Exit
        End If

        Try
            loFileStream = loFileInfo.OpenRead()
        Catch ex As Exception
            SetError(ex, "Unable to open file '{0}'.", File)
            GoTo Label_Exit
        End Try

        Try
            loFileStream.Read(aHeader, 0, aHeader.Length)
        Catch ex As Exception
            SetError(ex, "Unable to read header data from file '{0}'.", File)
            GoTo Label_Exit
        End Try

        loFileStream.Close()

        iPos = 60

        aPESignature = {&H50, &H45, &H0, &H0} ' PE0
        aHeader32 = {&H4C, &H1} ' intel 32-bit image
        aHeader64 = {&H64, &H86} ' AMD64 (K8)

        ' The signature is searched from offset 0 across the whole buffer; its first occurrence is
        ' taken as the header position.
        iPos = GetPostionOfByteArrayXInByteArrayY(aPESignature, aHeader, 0)

        If iPos < 0 Then
            SetError("Unable to find PE signature in header of file '{0}'.", File)
            GoTo Label_Exit
        End If

        ' The search starts right after the signature, and comparing the result with that offset
        ' makes a match count only when it begins there; a match found further on is ignored.
        If GetPostionOfByteArrayXInByteArrayY(aHeader32, aHeader, iPos + aPESignature.Length) = iPos + aPESignature.Length Then
            MachineType = "32"
        ElseIf GetPostionOfByteArrayXInByteArrayY(aHeader64, aHeader, iPos + aPESignature.Length) = iPos + aPESignature.Length Then
            MachineType = "64"
        End If

        ' Success is returned even when neither pattern matched, leaving MachineType as "??",
        ' which the callers handle as an unknown type.
        bReturnValue = True

Label_Exit:
        Return bReturnValue

    End Function

    ''' <summary>
    ''' Brute-force search returning the first index at or after StartIndex where all of aXByte
    ''' occurs in aYByte, or -1; e.g. X = {2, 3}, Y = {1, 2, 3}, start 0 gives 1.
    ''' </summary>
    Private Function GetPostionOfByteArrayXInByteArrayY(aXByte As Byte(), aYByte As Byte(), StartIndex As Integer) As Integer
        Dim iArrayXPos As Integer
        Dim iArrayYPos As Integer
        Dim iReturnValue = -1
        Dim bIsFound As Boolean = False
        ' Returns -1 at once for an empty pattern, for a pattern longer than the data, or when
        ' fewer bytes than the pattern remain after StartIndex.
        If aXByte.Length > aYByte.Length OrElse
                aXByte.Length = 0 OrElse
                aYByte.Length - StartIndex < aXByte.Length Then
            Return iReturnValue
        End If
        ' The last start position is Length(Y) - Length(X), so the inner comparison never indexes
        ' past the end of aYByte.
        For iArrayYPos = 0 + StartIndex To aYByte.Length - aXByte.Length Step 1
            For iArrayXPos = 0 To aXByte.Length - 1
                If aXByte(iArrayXPos) = aYByte(iArrayYPos + iArrayXPos) Then
                    bIsFound = True
                Else
                    bIsFound = False
                    Exit For
                End If
            Next
            If bIsFound Then
                iReturnValue = iArrayYPos
                Exit For
            End If
        Next
        Return iReturnValue
    End Function

    ''' <summary>
    ''' Maps a major version number to a release label for messages; e.g. 14 gives "2010" and
    ''' anything above 16 gives the fallback text.
    ''' </summary>
    Private Function GetOfficeNameFromVersionNumber(Version As Integer) As String
        Select Case Version
            ' Ranges are checked in order, so negative values stop at the first case and 0 to 8 at
            ' the second.
            Case Is < 0
                Return "Unknown"
            Case Is < 9
                Return "very old"
            Case 9
                Return "2000"
            Case 10
                Return "XP/2002"
            Case 11
                Return "2003"
            Case 12
                Return "2007"
            Case 13
                Return "Unknown"
            Case 14
                Return "2010"
            Case 15
                Return "2013"
            Case 16
                Return "2016/2019 or Office 365"
            Case Else
                Return "very new, I need an update."
        End Select
    End Function

    ''' <summary>
    ''' Has to run before a sequence of helper calls, because HasAnError and the "Warning" checks
    ''' read whatever text is left over from earlier calls.
    ''' </summary>
    Private Sub ClearError()
        m_sErrorMessage = String.Empty
    End Sub

    ''' <summary>
    ''' The exception text goes on the line after the caller's message.
    ''' </summary>
    Private Sub SetError(CurrentException As System.Exception, Message As String)
        SetError(Message & vbNewLine & CurrentException.Message)
    End Sub

    Private Sub SetError(CurrentException As System.Exception, Message As String, ParamArray Args() As Object)
        SetError(String.Format(Message, Args) & vbNewLine & CurrentException.Message)
    End Sub

    Private Sub SetError(Message As String, ParamArray Args() As Object)
        SetError(String.Format(Message, Args))
    End Sub

    ''' <summary>
    ''' A new message is put above the existing ones; e.g. after "A" and then "B" the text is "B", a
    ''' newline, then "A".
    ''' </summary>
    Private Sub SetError(Message As String)
        If String.IsNullOrEmpty(m_sErrorMessage) Then
            m_sErrorMessage = Message
        Else
            m_sErrorMessage = Message & vbNewLine & m_sErrorMessage
        End If
    End Sub

    ''' <summary>
    ''' True whenever any message has been set since the last ClearError, including warnings that
    ''' were already printed.
    ''' </summary>
    Private Function HasAnError() As Boolean
        Return Not String.IsNullOrEmpty(m_sErrorMessage)
    End Function

End Module
