' Publishes the ACT application over remoting as a plugin and registers an "actremote" URL
' protocol in HKEY_CLASSES_ROOT that launches a helper executable. The constructor loads the
' preference properties through PrefManagerDB. activate builds the remote object and RemotingHost,
' starts the host, then checks the registry. deactivate stops the host and drops both objects.
' _Enabled is the shared state: each activation failure sets it False, which switches URL to the
' disabled message. RegistryManager wraps one key path under a given root, reopening and closing
' the key on every call, and reports failures through its inherited error state instead of
' exceptions, so callers test HasAnError after each call.
Option Explicit On
Option Strict On

Imports System.IO

Imports Act.Shared
Imports Act.Shared.Diagnostics
Imports Act.UI

Imports DalraRel.ACTRemote

Namespace ActRemote
<PrefClass("1.0")> _
Public Class ActRemoteClass
    Implements IPlugin
    Implements IHasErrorManager

#Region "1. Define"



#Region "Properties"

    ''' <summary>
    ''' Exposes the manager that the constructor creates; activation and registry failures are
    ''' collected here rather than raised, so callers read it after activate to learn why the remote
    ''' host is off.
    ''' </summary>
    Public Overloads ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' The application instance supplies ActFramework for the preference store and the current user
    ''' ID, and it is handed to the remote object built in InitRemoteHost.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property
    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property HasCustomPort() As Boolean
        Get
            Return _HasCustomPort
        End Get
        Set(ByVal value As Boolean)
            _HasCustomPort = value
        End Set
    End Property
    <PrefOption(50300, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property CustomPortNumber() As Integer
        Get
            Return _CustomPortNumber
        End Get
        Set(ByVal value As Integer)
            _CustomPortNumber = value
        End Set
    End Property
    ''' <summary>
    ''' While _Enabled is True this reads the host's URL, so it relies on activate having created
    ''' _oACTRemoteHost; otherwise it returns the formatted disabled text with the module's display
    ''' name.
    ''' </summary>
    Public ReadOnly Property URL() As String
        Get
            If (_Enabled) Then
                Return _oACTRemoteHost.URL
            Else
                Return String.Format(ResActRemote.ActRemoteDisabled(), GetModuleDisplayName(enmModule.ACTRemote))
            End If
        End Get
    End Property
    ''' <summary>
    ''' Mirrors _Enabled, so it turns False after any failed activation, even when the preference
    ''' was saved as True.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean
        Get
            Return _Enabled
        End Get
    End Property

#End Region

#Region "Constant"

    ''' <summary>
    ''' Store path under which loadPref and savePref keep this object's properties, keyed
    ''' additionally by the current user's ID.
    ''' </summary>
    Private Const PrefPath_ActRemote As String = "DalraRel/SybeVel/ActRemote"

#End Region

#Region "Variable"

    Private oErrorManager As IErrorManager

    Private oActOpt As SybeVelManager

    Private oPrefManager As PrefManagerDB

    ''' <summary>
    ''' Created once by InitRemoteHost and reused across restarts of the host; only KillRemoteHost
    ''' releases it.
    ''' </summary>
    Private _oACTRemoteObject As DalraRel.ACTRemote.Remote.ACTApp
    Private _oACTRemoteHost As RemotingHost
    Private _GlobalPref As Boolean
    ''' <summary>
    ''' Loaded from preferences and cleared on every activation failure; nothing in this class sets
    ''' it back to True except a preference load or the property setter.
    ''' </summary>
    Private _Enabled As Boolean
    Private _HasCustomPort As Boolean
    Private _CustomPortNumber As Integer

#End Region

#End Region

#Region "4. Constructor"
    ''' <summary>
    ''' The error manager is built before PrefManagerDB so that a failure to open the preference
    ''' store can be recorded. If that store fails, oPrefManager stays Nothing and the loadPref call
    ''' below fails inside its own Try, which shows a message box instead of aborting construction.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
        Try
            oActApp = actApp
            oActOpt = actOpt

            'ErrorManager laden 
            Try
                If (oErrorManager Is Nothing) Then
                    oErrorManager = New ErrorManager("Class: " & MyBase.GetType.FullName)
                End If
            Catch ex As Exception
            End Try

            Try
                oPrefManager = New PrefManagerDB(Me.oActApp.ActFramework)
            Catch ex As Exception
                oErrorManager.SetError(ResActRemote.ErrorWhileInitPrefManagerDB & ex.Message)
            End Try

            Me.loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region "ActivatorInterface"
    ''' <summary>
    ''' Clears earlier errors, then starts the host and checks the registry in that order.
    ''' InitRemoteHost catches its own exceptions and returns normally after a failed start, so the
    ''' registry is still checked when the host did not come up.
    ''' </summary>
    Public Sub activate() Implements IPlugin.activate
        Try
            oErrorManager.ClearError()
            InitRemoteHost()
            ValidateRegistryEntries()
        Catch ex As Exception
            oErrorManager.SetError("ACTRemote -> enable -> InitRemoteHost()" & ControlChars.NewLine & ex.Message)
            _Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' A failure here also forces _Enabled False, so URL reports the disabled text afterwards.
    ''' </summary>
    Public Sub deactivate() Implements IPlugin.deactivate
        Try
            KillRemoteHost()
        Catch ex As Exception
            Me.ErrorManager.SetError("ACTRemote -> disable -> KillRemoteHost()" & ControlChars.NewLine & ex.Message)
            _Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' A full teardown then rebuild, so changed port settings take effect: KillRemoteHost sets both
    ''' objects to Nothing, which makes InitRemoteHost create new ones. It does not set _Enabled
    ''' back to True after an earlier failure.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            deactivate()
            activate()
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region "Public Method"

#Region "Pref"

    ''' <summary>
    ''' Fills this object's preference properties from the store under PrefPath_ActRemote for the
    ''' current user, using the given load mode and sync priority.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            oPrefManager.loadComplexObject(PrefPath_ActRemote, Me, Me.oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The reverse of loadPref: writes the current property values under the same path and user.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            oPrefManager.saveComplexObject(PrefPath_ActRemote, Me, Me.oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub


#End Region

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The remote object and host are created lazily and reused. A host that is already running is
    ''' stopped first so that Activate picks up the current port setting. Any failure copies the
    ''' host's error message into this class's manager, clears the host's error so the next call
    ''' starts clean, and sets _Enabled False.
    ''' </summary>
    Private Sub InitRemoteHost()
        Try
            If _oACTRemoteObject Is Nothing Then

                _oACTRemoteObject = New DalraRel.ACTRemote.Remote.ACTApp(Me.oActApp)
            End If

            If _oACTRemoteHost Is Nothing Then
                _oACTRemoteHost = New RemotingHost("SybeVel.ACTRemote", _oACTRemoteObject)
            End If

            If _oACTRemoteHost.IsActive Then
                _oACTRemoteHost.Deactivate()
            End If

            ' Example: HasCustomPort True with CustomPortNumber 50300 calls Activate(50300); with
            ' HasCustomPort False the parameterless Activate is used and RemotingHost picks the
            ' port.
            If Me._HasCustomPort Then
                _oACTRemoteHost.Activate(Me._CustomPortNumber)
            Else
                _oACTRemoteHost.Activate()
            End If

            If Not _oACTRemoteHost.IsActive Then

                Me.ErrorManager.SetError("ACTRemote -> InitRemoteHost" & ControlChars.NewLine & _
                               ResActRemote.KeineRemoteInitialisierung & ControlChars.NewLine & _
                               _oACTRemoteHost.ErrorManager.ErrorMessage)
                _oACTRemoteHost.ErrorManager.ClearError()
                _Enabled = False

                Exit Sub
            Else
                ' The host came up but still reported an error; _Enabled is cleared, yet the host
                ' is left running.
                If _oACTRemoteHost.ErrorManager.HasAnError Then

                    Me.ErrorManager.SetError("ACTRemote -> InitRemoteHost" & ControlChars.NewLine & _
                                   _oACTRemoteHost.ErrorManager.ErrorMessage)
                    _oACTRemoteHost.ErrorManager.ClearError()
                    _Enabled = False

                End If
            End If

        Catch ex As Exception
            ErrorMsgBox(ex)
            _Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Stops the host only if it is running, then drops both references so the next InitRemoteHost
    ''' builds fresh instances.
    ''' </summary>
    Private Sub KillRemoteHost()
        Try
            If Not _oACTRemoteHost Is Nothing Then
                If _oACTRemoteHost.IsActive Then
                    _oACTRemoteHost.Deactivate()
                End If
                _oACTRemoteHost = Nothing
            End If

            If Not _oACTRemoteObject Is Nothing Then
                _oACTRemoteObject = Nothing
            End If

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks three registry entries in order: the protocol key's default value, its "URL Protocol"
    ''' value, and the open command. Each step stops at the first failure, records it together with
    ''' the run-as-administrator hint, and logs it under the event source "SybeVel". The method has
    ''' no Try, so exceptions from file or registry calls reach the caller; activate catches them.
    ''' </summary>
    Public Sub ValidateRegistryEntries()
        Dim bRegKeyExist As Boolean
        Dim bValueExist As Boolean

        Dim oRegKey As RegistryManager
        Dim sRegValueName As String
        Dim oObj As Object
        Dim sRegValueValue As String
        Dim sFilename As String

#Region "actremote String in HKEY_CLASSES_ROOT"
        ' An empty value name addresses the key's default value.
        sRegValueName = String.Empty
        ' The doubled quotes make the stored text include the quote characters themselves; the
        ' comparison below ignores case.
        sRegValueValue = """URL: actremote Protocol"""
        oRegKey = New RegistryManager(Microsoft.Win32.Registry.ClassesRoot, "actremote")

        bRegKeyExist = oRegKey.Exist()

        If oRegKey.HasAnError Then
            oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
            oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
            Exit Sub
        End If

        If bRegKeyExist Then

            ' If the key cannot be opened, GetValue returns -1, which never matches the expected
            ' text and leads to a rewrite.
            oObj = oRegKey.GetValue(sRegValueName, String.Empty)

            If oObj Is Nothing OrElse String.Compare(oObj.ToString, sRegValueValue, True) <> 0 Then
                oRegKey.SetValue(sRegValueName, sRegValueValue)

                If oRegKey.HasAnError Then
                    oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
                    oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
                    Exit Sub
                End If
            End If

        Else
            ' When Create returns False nothing is recorded here and the method continues to the
            ' "URL Protocol" step.
            If oRegKey.Create() Then
                oRegKey.SetValue(sRegValueName, sRegValueValue)

                If oRegKey.HasAnError Then
                    oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
                    oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
                    Exit Sub
                End If
            End If
        End If
#End Region

#Region "URL Protocol String in HKEY_CLASSES_ROOT\actremote"
        ' Windows treats a key carrying a "URL Protocol" value as a URL scheme handler; only its
        ' presence is checked, and an empty string is written when it is absent.
        sRegValueName = "URL Protocol"

        ' oRegKey still points at "actremote" from the first step.
        bValueExist = oRegKey.ValueExist(sRegValueName)

        If oRegKey.HasAnError Then
            oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
            oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
            Exit Sub
        End If

        If Not bValueExist Then
            oRegKey.SetValue(sRegValueName, String.Empty)

            If oRegKey.HasAnError Then
                oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
                oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
                Exit Sub
            End If
        End If
#End Region

#Region "Value of string in HKEY_CLASSES_ROOT\actremote\shell\open\command"
        ' In a 64-bit process the x86 common files folder is chosen explicitly; in a 32-bit
        ' process CommonProgramFiles already maps to that folder on 64-bit Windows, so both
        ' branches target the same location.
        If MSGlobal.IsCurrentProcess64Bit Then
            sFilename = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFilesX86) & Path.DirectorySeparatorChar & "DalraRel" & Path.DirectorySeparatorChar & "ACTRemoteCommand.exe"
        Else
            sFilename = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & Path.DirectorySeparatorChar & "DalraRel" & Path.DirectorySeparatorChar & "ACTRemoteCommand.exe"
        End If

        ' A missing executable only shows a message box; nothing is written to the error manager
        ' and the command key is left untouched.
        If Not File.Exists(sFilename) Then
            MsgBox(String.Format(ResActRemote.CantFindFile, sFilename), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' Example: "C:\Program Files (x86)\Common Files\DalraRel\ACTRemoteCommand.exe" "%1".
        ' Windows replaces %1 with the full actremote: URL that was opened.
        sRegValueValue = String.Format("""{0}"" ""%1""", sFilename)
        oRegKey = New RegistryManager(Microsoft.Win32.Registry.ClassesRoot, "actremote\shell\open\command")

        bRegKeyExist = oRegKey.Exist()

        If oRegKey.HasAnError Then
            oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
            oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
            Exit Sub
        End If

        If bRegKeyExist Then

            ' The existing command string is compared case-insensitively with the expected one and
            ' rewritten only when it differs.
            oObj = oRegKey.GetValue(String.Empty, String.Empty)

            If oObj Is Nothing OrElse String.Compare(oObj.ToString, sRegValueValue, True) <> 0 Then
                oRegKey.SetValue(String.Empty, sRegValueValue)

                If oRegKey.HasAnError Then
                    oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
                    oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
                    Exit Sub
                End If
            End If

        Else
            If oRegKey.Create() Then
                oRegKey.SetValue(String.Empty, sRegValueValue)

                If oRegKey.HasAnError Then
                    oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
                    oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
                    Exit Sub
                End If
            Else
                ' Unlike the first step, a failed Create of the command key is recorded and
                ' logged.
                oErrorManager.SetError(String.Format(ResActRemote.ErrorWhileValidatingRegistryEntries(), GetModuleName(enmModule.ACTRemote)) & ControlChars.NewLine & ResActRemote.RunACTAsAdmin & ControlChars.NewLine & oRegKey.ErrorMessage)
                oRegKey.WriteErrorToEventLog("SybeVel", EventLogEntryType.Error)
                Exit Sub
            End If
        End If
#End Region

    End Sub

#End Region

#Region "5. Class"


#End Region
End Class

#Region "RegistryManager"

''' <summary>
''' Holds one root key plus a subkey path. Every method calls ClearError first, so HasAnError
''' reflects only the latest call. Every method also closes any key it opened before returning.
''' </summary>
Public Class RegistryManager
    Inherits DalraRel.SybeVel6.Plugin.ErrorHandling.BaseErrorMessage

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        m_sRegKey = String.Empty
        m_oRegPart = Nothing
    End Sub

    ''' <summary>
    ''' RegistryPart is a root such as Registry.ClassesRoot; RegistryKeyPath is relative to it, for
    ''' example "actremote\shell\open\command".
    ''' </summary>
    Public Sub New(ByVal RegistryPart As Microsoft.Win32.RegistryKey, ByVal RegistryKeyPath As String)
        Me.New()

        m_oRegPart = RegistryPart
        m_sRegKey = RegistryKeyPath
    End Sub

#End Region

#Region "Variables"

    Private m_sRegKey As String
    Private m_oRegPart As Microsoft.Win32.RegistryKey

#End Region

#Region "Methods"

    ''' <summary>
    ''' Opens the key read-only just to test it. An empty path or a missing root returns False
    ''' without an error. An exception while opening is recorded, and the method returns False.
    ''' </summary>
    Public Function Exist() As Boolean
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing

        ClearError()

        If String.IsNullOrEmpty(m_sRegKey) Then
            Return False
        End If

        If m_oRegPart Is Nothing Then
            Return False
        End If

        Try
            oRegKey = m_oRegPart.OpenSubKey(m_sRegKey)
        Catch ex As Exception
            SetError(ex, ResRegistryManager.MsgErrorWhileOpenRegKey, m_sRegKey)
        End Try

        If Not oRegKey Is Nothing Then
            oRegKey.Close()
        End If

        Return Not oRegKey Is Nothing
    End Function

    ''' <summary>
    ''' CreateSubKey opens the key if it exists or creates it, so True means a handle was obtained
    ''' either way; an exception, such as missing rights, is recorded and the method returns False.
    ''' </summary>
    Public Function Create() As Boolean
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing

        ClearError()

        If String.IsNullOrEmpty(m_sRegKey) Then
            Return False
        End If

        If m_oRegPart Is Nothing Then
            Return False
        End If

        Try
            oRegKey = m_oRegPart.CreateSubKey(m_sRegKey)
        Catch ex As Exception
            SetError(ex, ResRegistryManager.MsgErrorWhileCreatinRegKey, m_sRegKey)
        End Try

        If Not oRegKey Is Nothing Then
            oRegKey.Close()
        End If

        Return Not oRegKey Is Nothing
    End Function

    ''' <summary>
    ''' A missing key is recorded as an error and returns False. A value whose data is an empty
    ''' string still counts as existing, because GetValue returns "" rather than Nothing for it.
    ''' </summary>
    Public Function ValueExist(ByVal Name As String) As Boolean
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim oObj As Object = Nothing

        ClearError()

        Try
            oRegKey = m_oRegPart.OpenSubKey(m_sRegKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
        Catch ex As Exception
            SetError(ex, ResRegistryManager.MsgErrorWhileOpenRegKey, m_sRegKey)
            Exit Function
        End Try

        If oRegKey Is Nothing Then
            SetError(ResRegistryManager.MsgCantFindRegKey, m_sRegKey)
        Else
            oObj = oRegKey.GetValue(Name)
        End If

        If Not oRegKey Is Nothing Then
            oRegKey.Close()
        End If

        Return Not oObj Is Nothing
    End Function

    ''' <summary>
    ''' The registry kind is chosen from the value's runtime type name: String maps to String, Int32
    ''' maps to DWord, and any other type is recorded as unsupported and nothing is written. A
    ''' Nothing Value throws at GetType, outside any Try.
    ''' </summary>
    Public Sub SetValue(ByVal Name As String, ByVal Value As Object)
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim oEntryType As Microsoft.Win32.RegistryValueKind

        ClearError()

        Try
            oRegKey = m_oRegPart.OpenSubKey(m_sRegKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        Catch ex As Exception
            SetError(ex, ResRegistryManager.MsgErrorWhileOpenRegKey, m_sRegKey)
            Exit Sub
        End Try

        If oRegKey Is Nothing Then
            SetError(ResRegistryManager.MsgCantFindRegKey, m_sRegKey)
        Else

            Select Case Value.GetType.ToString
                Case "System.String"
                    oEntryType = Microsoft.Win32.RegistryValueKind.String

                Case "System.Integer", "System.Int32"
                    oEntryType = Microsoft.Win32.RegistryValueKind.DWord

                Case Else
                    SetError(ResRegistryManager.MsgObjectTypeNotSupported, Value.GetType.ToString)
                    oRegKey.Close()
                    Exit Sub

            End Select

            Try
                oRegKey.SetValue(Name, Value, oEntryType)
            Catch ex As Exception
                SetError(ex, ResRegistryManager.MsgErrorWhileSettingValue, Name)
            End Try
        End If

        If Not oRegKey Is Nothing Then
            oRegKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' The result starts as the boxed Integer -1 and stays so when the key cannot be opened or
    ''' found. When the key exists but the name does not, DefaultValue is returned. Callers check
    ''' HasAnError to tell a real -1 apart from a failure.
    ''' </summary>
    Public Function GetValue(ByVal Name As String, ByVal DefaultValue As Object) As Object
        Dim oRegKey As Microsoft.Win32.RegistryKey = Nothing

        ClearError()

        GetValue = -1

        Try
            oRegKey = m_oRegPart.OpenSubKey(m_sRegKey, Microsoft.Win32.RegistryKeyPermissionCheck.ReadSubTree)
        Catch ex As Exception
            SetError(ex, ResRegistryManager.MsgErrorWhileOpenRegKey, m_sRegKey)
            Exit Function
        End Try

        If oRegKey Is Nothing Then
            SetError(ResRegistryManager.MsgCantFindRegKey, m_sRegKey)
        Else
            Try
                GetValue = oRegKey.GetValue(Name, DefaultValue)
            Catch ex As Exception
                SetError(ex, ResRegistryManager.MsgErrorWhileGettingValue, Name)
            End Try
        End If

        If Not oRegKey Is Nothing Then
            oRegKey.Close()
        End If
    End Function


#End Region

End Class
#End Region

End Namespace
