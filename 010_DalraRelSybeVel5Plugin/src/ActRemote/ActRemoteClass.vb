Option Strict Off
Option Explicit On

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp

Imports Act.Shared
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Activities.ActivitiesView


Namespace ActRemote

''' <summary>
''' Publishes one object over .NET Remoting through a RemotingHost. activate creates or reuses the
''' object and the host and binds them to a port. deactivate tears both down. Any failure along the
''' way sets Enabled to False, and URL then returns the disabled text.
''' </summary>
<PrefClass("1.0")> Public Class ActRemoteClass
    Implements IPlugin
    Implements IHasErrorManager

    ' deklarieren der Objekte
    Private WithEvents oActApp As ActApplication

    ' deklarieren der Managerobjekte
    Private oErrorManager As IErrorManager
    Private oActOpt As SybeVel5Manager

    ' deklarieren der Macro Managerobjekte
    Private Const PrefPath_ActRemote As String = "DalraRel/SybeVel/ActRemote"

    ' deklarieren der öffentlichen globalen Variablen
    Private oPrefManager As PrefManagerDB

    ' deklarieren der Remote Klasse
    Private _oACTRemoteObject As DalraRel.ACTRemote.Remote.ACTApp
    ''' <summary>
    ''' The host wraps _oACTRemoteObject. Both stay set between activate calls, and only
    ''' KillRemoteHost releases them, so a later InitRemoteHost reuses the same instances.
    ''' </summary>
    Private _oACTRemoteHost As RemotingHost

    ' Einstellungen
    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, _
    PrefOptionAttribute.PrefType.GlobalPref, _
    PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean
        Get
            Return _GlobalPref
        End Get
        Set(ByVal Value As Boolean)
            _GlobalPref = Value
        End Set
    End Property
    Private _GlobalPref As Boolean

    ' Einstellungen
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' _Enabled is both a stored preference and the runtime switch. activate, deactivate and
    ''' InitRemoteHost set it to False on any failure, and URL and Activated read it directly.
    ''' </summary>
    Private _Enabled As Boolean

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, _
    PrefOptionAttribute.PrefType.GlobalPref, _
    PrefOptionAttribute.SyncType.NormalData)> _
    Public Property HasCustomPort() As Boolean
        Get
            Return _HasCustomPort
        End Get
        Set(ByVal Value As Boolean)
            _HasCustomPort = Value
        End Set
    End Property
    Private _HasCustomPort As Boolean

    ''' <summary>
    ''' InitRemoteHost passes this number to RemotingHost.Activate only when HasCustomPort is True.
    ''' Otherwise the number is ignored and port 0 is passed instead.
    ''' </summary>
    <PrefOption(50300, PrefOptionAttribute.PrefType.StandardPref, _
    PrefOptionAttribute.PrefType.GlobalPref, _
    PrefOptionAttribute.SyncType.NormalData)> _
    Public Property CustomPortNumber() As Integer
        Get
            Return _CustomPortNumber
        End Get
        Set(ByVal Value As Integer)
            _CustomPortNumber = Value
        End Set
    End Property
    Private _CustomPortNumber As Integer

    ' ACTRemote URL
    Public ReadOnly Property URL() As String
        Get
            ' Both conditions are needed. The host can still exist after a failure has set
            ' _Enabled to False, and _Enabled can be True before activate has created any host.
            If _Enabled AndAlso _oACTRemoteHost IsNot Nothing Then
                Return _oACTRemoteHost.URL
            Else
                Return ResActRemote.ActRemoteDisabled
            End If
        End Get
    End Property

    ' ErrorManager
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ' Activated
    Public ReadOnly Property Activated() As Boolean
        Get
            Return _Enabled
        End Get
    End Property

#Region " Initialisierung/Deinitialisierung "

    ' initialisieren der Klasse
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVel5Manager)
        ' Konstruktor aufrufen
        MyBase.New()

        ' The constructor only sets references, error reporting and preferences. The remoting host
        ' does not start until activate is called.
        Try

            ' globale Verweise einstellen
            oActApp = actApp
            oActOpt = actOpt

            ' initialisieren das ErrorManager
            Try
                If oErrorManager Is Nothing Then
                    ' The ErrorManager is created before PrefManagerDB because the catch below
                    ' reports that failure through oErrorManager.
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception
            End Try

            ' Einstellungen vorbereiten
            Try
                oPrefManager = New PrefManagerDB(oActApp)
            Catch ex As Exception
                ' If this fails, oPrefManager stays Nothing and the loadPref call below fails on
                ' it. loadPref catches that exception and shows its own message box.
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' globale Einstellungen laden
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            MsgBox("Fehler in ActRemoteClass.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ' aktivieren der Klasse
    Public Sub activate() Implements Act.Shared.IPlugin.activate

        Try

            ' InitRemoteHost reports its failures itself, through ErrorManager or a message box,
            ' and sets _Enabled to False. Callers learn the outcome by reading Activated or URL
            ' afterwards.
            InitRemoteHost()

        Catch ex As Exception
            ErrorManager.SetError("ACTRemote -> enable -> InitRemoteHost()" & vbCrLf & ex.Message)
            _Enabled = False
        End Try

    End Sub

    ' deaktivieren der Klasse
    Public Sub deactivate() Implements Act.Shared.IPlugin.deactivate

        Try
            ' KillRemoteHost drops both the host and the remote object, so the next activate
            ' builds new instances instead of reusing them.
            KillRemoteHost()

        Catch ex As Exception
            ErrorManager.SetError("ACTRemote -> disable -> KillRemoteHost()" & vbCrLf & ex.Message)
            _Enabled = False
        End Try

    End Sub

    ' reaktivieren der Klasse
    Public Sub reactivate()

        Try

            ' The order matters. The old channel must be unregistered so its name and port are
            ' free before activate registers a channel with the same name; changed port settings
            ' take effect through this sequence.
            deactivate()
            activate()

        Catch ex As Exception
            MsgBox("Fehler in ActRemoteClass.reactivate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

#Region " Einstellungen "

    ' Einstellungen laden
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, _
    ByVal oSyncPriority As PrefOptionAttribute.SyncType)

        ' loadComplexObject is given this instance, keyed by PrefPath_ActRemote and the current
        ' user's ID. oLoadMode and oSyncPriority are passed through unchanged.
        Try

            ' Einstellungen laden
            oPrefManager.loadComplexObject(PrefPath_ActRemote, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)

        Catch ex As Exception
            MsgBox("Fehler in ActRemoteClass.loadPref()" & vbCrLf & vbCrLf & ex.ToString)
        End Try

    End Sub

    ' Einstellungen speichern
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, _
    ByVal oSyncPriority As PrefOptionAttribute.SyncType)

        ' This mirrors loadPref and writes under the same path and the same user ID key.
        Try

            ' Einstellungen speichern
            oPrefManager.saveComplexObject(PrefPath_ActRemote, Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)

        Catch ex As Exception
            MsgBox("Fehler in ActRemoteClass.savePref()" & vbCrLf & vbCrLf & ex.ToString)
        End Try

    End Sub

#End Region

#Region " Methoden "

    ''' <summary>
    ''' The host listens with the current port settings. An existing object and host are reused, an
    ''' already active host is restarted, and any host-side error becomes an error on this class's
    ''' ErrorManager plus _Enabled = False.
    ''' </summary>
    Private Sub InitRemoteHost()
        Try
            ' Gibt es bereits eine Instanz?
            If Not _oACTRemoteObject Is Nothing Then
                ' Ja, dann kein erneutes Einhängen bzw. Konfiguration notwendig
            Else
                ' Nein, erstellen eines Objekts das via Remoting genutzt werden soll
                _oACTRemoteObject = New DalraRel.ACTRemote.Remote.ACTApp(oActApp)
            End If

            ' Gibt es bereits eine Instanz?
            If _oACTRemoteHost Is Nothing Then
                ' Nein, dann eine neue Instanz erstellen
                _oACTRemoteHost = New RemotingHost("SybeVel.ACTRemote", _oACTRemoteObject)
            End If

            ' An active host still holds its registered channel, and ChannelServices rejects a
            ' second channel with the same name. Deactivating first frees the name and port, so
            ' Activate can bind again, possibly to another port.
            If _oACTRemoteHost.IsActive Then
                _oACTRemoteHost.Deactivate()
            End If

            ' Example: HasCustomPort True with CustomPortNumber 50300 binds port 50300. With
            ' HasCustomPort False, port 0 lets the operating system pick a free port, and that
            ' port then shows up in the host's URL.
            If _HasCustomPort Then
                _oACTRemoteHost.Activate(_CustomPortNumber)
            Else
                _oACTRemoteHost.Activate(0)
            End If

            ' Konnte das Remoting-Objekt nicht erfolgreich aktiviert werden?
            If Not _oACTRemoteHost.IsActive Then
                ' The host's error text is copied into this class's ErrorManager and then cleared
                ' on the host. This way a later Activate does not start with a stale error.
                ErrorManager.SetError("ACTRemote -> InitRemoteHost" & vbCrLf & ResActRemote.KeineRemoteInitialisierung & vbCrLf & _oACTRemoteHost.ErrorManager.ErrorMessage)
                _oACTRemoteHost.ErrorManager.ClearError()
                _Enabled = False
            Else
                ' The host can be active and still carry an error, for example when writing the
                ' URL to the registry failed. The channel stays bound, but _Enabled becomes False,
                ' so URL returns the disabled text.
                If _oACTRemoteHost.ErrorManager.HasAnError Then
                    ErrorManager.SetError("ACTRemote -> InitRemoteHost" & vbCrLf & _oACTRemoteHost.ErrorManager.ErrorMessage)
                    _oACTRemoteHost.ErrorManager.ClearError()
                    _Enabled = False
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActRemoteClass.InitRemoteHost()" & vbCrLf & vbCrLf & ex.ToString)
            _Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Deactivate runs only when the host reports that it is active. The references are dropped in
    ''' either case.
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
            MsgBox("Fehler in ActRemoteClass.KillRemoteHost()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

End Class

#Region " ACT! ActRemote "

''' <summary>
''' Publishes one remoting object on a loopback TCP channel whose name and object URI include the
''' filtered Windows user name, then writes the resulting URL under HKCU. The channel is registered
''' for the whole application domain, so every successful Activate needs a matching Deactivate.
''' </summary>
Public Class RemotingHost
    Implements IHasErrorManager

    ' Member
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' An empty name makes Activate do nothing and IsActive return False.
    ''' </summary>
    Private m_sRemotingName As String
    ''' <summary>
    ''' This is set only after a successful Activate, and Deactivate leaves it unchanged.
    ''' </summary>
    Private m_sRemotingURL As String
    Private m_oServerChannel As TcpServerChannel
    ''' <summary>
    ''' IsActive, Deactivate and the cleanup in Activate look this name up with
    ''' ChannelServices.GetChannel to check whether the channel is still registered.
    ''' </summary>
    Private m_sServerChannelName As String
    Private m_sRemotingServerObjectName As String
    Private m_oRemotingObject As DalraRel.ACTRemote.Remote.ACTApp
    ''' <summary>
    ''' This is not Nothing only after RemotingServices.Marshal has succeeded. It tells Deactivate
    ''' and the cleanup whether Disconnect is needed.
    ''' </summary>
    Private m_oRemotingObjectRef As System.Runtime.Remoting.ObjRef

    ' Konstanten
    Private Const sRegKeyBasis As String = "SOFTWARE\DalraRel\Remoting"
    ''' <summary>
    ''' This value name sits under HKCU\sRegKeyBasis\&lt;remoting name&gt;. SetRemotingURLInRegistry
    ''' writes it and GetRemotingURL reads it.
    ''' </summary>
    Private Const sRegValueRemotingURL As String = "RemotingURL"

    ' ErrorManager
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ' Konstruktur
    Public Sub New()
        ' Construktor aufrufen
        MyBase.New()

        Try
            ' initialisieren das ErrorManager
            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception
            End Try

            ' The strings start empty rather than Nothing, so the Length checks in IsActive do not
            ' meet Nothing.
            m_sRemotingName = String.Empty
            m_sRemotingURL = String.Empty
            m_oServerChannel = Nothing
            m_sServerChannelName = String.Empty
            m_sRemotingServerObjectName = String.Empty
            m_oRemotingObject = Nothing
            m_oRemotingObjectRef = Nothing

        Catch ex As Exception
            MsgBox("Fehler in RemotingHost.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ' Konstruktur mit Organisation und Name initiieren
    Public Sub New(ByVal RemotingName As String, ByVal RemotingObject As DalraRel.ACTRemote.Remote.ACTApp)
        ' Konstruktor aufrufen
        Me.New()

        Try
            m_sRemotingName = RemotingName
            m_oRemotingObject = RemotingObject
            ' Example: the name "SybeVel.ACTRemote" and the user "a.b-c 1" give the object URI
            ' "SybeVel.ACTRemote_abc1" and the channel name
            ' "ServerChannel_SybeVel.ACTRemote_abc1". Each Windows user therefore gets separate
            ' names.
            m_sRemotingServerObjectName = String.Format("{0}_{1}", m_sRemotingName, FilteredUsername)
            m_sServerChannelName = String.Format("ServerChannel_{0}_{1}", m_sRemotingName, FilteredUsername)
        Catch ex As Exception
            MsgBox("Fehler in RemotingHost.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ' Aktivieren des Remoting-Objekts
    Public Sub Activate(ByVal lPortNumber As Integer)
        Try
            ' A missing name or object drops past the Else branch into the cleanup label. The host
            ' stays inactive and no error is set.
            If String.IsNullOrEmpty(m_sRemotingName) Then
                ' Kein Remoting-Name
            ElseIf m_oRemotingObject Is Nothing Then
                ' Kein Remoting-Objekt
            Else
                ' The error is cleared first, so any error found in ErrorManager after this call
                ' belongs to this activation.
                ErrorManager.ClearError()
                ' Erstellen des ServerChannels
                ' Formatter "BinaryServerFormatterSinkProvider" liest die Nachrichten der Clients mit TypeFilterLevel Low: das Remoting-Objekt
                ' nimmt nur einfache Werte (String, Integer, Guid, Date, TimeSpan, Enum) entgegen, Full (beliebige Objektgraphen) braucht es nicht.
                Dim bsfsp As New BinaryServerFormatterSinkProvider
                bsfsp.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Low

                ' This counts failed channel constructions. The loop below keeps trying until one
                ' succeeds or the limit is reached.
                Dim iErrTry As Integer = 0
                ' ServerChannel initiieren
                Do
                    Try
                        Dim oChannelProps As New System.Collections.Hashtable
                        oChannelProps("name") = m_sServerChannelName
                        oChannelProps("port") = lPortNumber
                        ' The channel binds to the loopback address only and refuses requests from
                        ' other machines, so only processes on this computer can connect.
                        oChannelProps("bindTo") = System.Net.IPAddress.Loopback.ToString()
                        oChannelProps("rejectRemoteRequests") = True
                        ' Constructing the channel opens the listener. A port that is still held
                        ' makes this throw, and the retry loop absorbs that.
                        m_oServerChannel = New TcpServerChannel(oChannelProps, bsfsp)
                        Exit Do
                    Catch exErr As Exception
                        iErrTry += 1
                        ' There are at most 30 attempts with 300 ms pauses between them. The 30th
                        ' failure gives up after 29 pauses, which is about 8.7 seconds of waiting.
                        If iErrTry >= 30 Then
                            ErrorManager.SetError(String.Format("Es ist ein Fehler beim Erstellen des TcpServerChannels für das Remoting-Objekt von '{0}' aufgetreten.", m_sRemotingName) & vbCrLf & vbCrLf & exErr.Message)
                            GoTo Aufraeumen
                        End If
                        Threading.Thread.Sleep(300)
                    End Try
                Loop

                ' Registrieren des ServerChannels (ensureSecurity bleibt False: die Clients verbinden ungesichert, und Monos TcpServerChannel lässt sich nicht sichern)
                Try
                    ' Registration makes the channel findable by ChannelServices.GetChannel under
                    ' m_sServerChannelName, which IsActive relies on.
                    ChannelServices.RegisterChannel(m_oServerChannel, False)
                Catch exErr As Exception
                    ErrorManager.SetError(String.Format("Es ist ein Fehler beim Registrieren des TcpServerChannels für das Remoting-Objekt von '{0}' aufgetreten.", m_sRemotingName) & vbCrLf & vbCrLf & exErr.Message)
                    GoTo Aufraeumen
                End Try

                ' Registrieren des Remoting-Objekts unter der erzeugten ChannelUri
                Try
                    ' Marshal publishes the existing instance itself under the object URI. The
                    ' returned ObjRef marks success for IsActive and the cleanup.
                    m_oRemotingObjectRef = RemotingServices.Marshal(m_oRemotingObject, m_sRemotingServerObjectName)
                Catch exErr As Exception
                    ErrorManager.SetError(String.Format("Es ist ein Fehler beim Marshaling für das Remoting-Objekt von '{0}' aufgetreten.", m_sRemotingName) & vbCrLf & vbCrLf & exErr.Message)
                    GoTo Aufraeumen
                End Try

                ' Remoting-URL erzeugen
                ' (Hinweis: Für den gleichzeitigen Betrieb verschiedener Instanzen eines Remoting-Objekts
                '           unter Windows Vista ist diese URL im aktuellen Kontext nicht geeignet!)
                m_sRemotingURL = String.Format("{0}/{1}", m_oServerChannel.GetChannelUri, m_sRemotingServerObjectName)

                ' Setzen der Remoting-URL in der Registry
                SetRemotingURLInRegistry()
                ' A successful start leaves here. The cleanup below runs only after a failure, or
                ' when the name or the object is missing.
                Exit Sub
            End If
            ' Fehler bei der Initialisierung
Aufraeumen:
            ' The cleanup undoes the steps in reverse order: first the object is disconnected,
            ' then the channel is unregistered.
            If Not m_oRemotingObjectRef Is Nothing Then
                RemotingServices.Disconnect(m_oRemotingObject)
                m_oRemotingObjectRef = Nothing
            End If
            If Not m_oServerChannel Is Nothing Then
                ' The channel is unregistered only if registration got that far. A channel that
                ' was created but never registered is simply dropped.
                If ChannelServices.GetChannel(m_sServerChannelName) IsNot Nothing Then
                    Try
                        ChannelServices.UnregisterChannel(m_oServerChannel)
                    Catch exErr As Exception
                    End Try
                End If
                m_oServerChannel = Nothing
            End If

        Catch ex As Exception
            MsgBox("Fehler in RemotingHost.Activate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ' Deaktivieren des Remoting-Objekts
    Public Sub Deactivate()
        ' Deactivate does nothing unless every check in IsActive passes.
        Try
            ' Gibt es überhaupt ein aktives und funtionsfähiges Remoting-Objekt?
            If IsActive Then
                ' Aushängen des Remoting-Objekts
                If Not m_oRemotingObjectRef Is Nothing Then
                    RemotingServices.Disconnect(m_oRemotingObject)
                    m_oRemotingObjectRef = Nothing
                End If
                ' Deregistrieren des ServerChannels
                If Not m_oServerChannel Is Nothing Then
                    If ChannelServices.GetChannel(m_sServerChannelName) IsNot Nothing Then
                        ChannelServices.UnregisterChannel(m_oServerChannel)
                    End If
                    m_oServerChannel = Nothing
                End If
            Else
                ' Es existiert kein aktives Remoting-Objekt
            End If
        Catch ex As Exception
            MsgBox("Fehler in RemotingHost.Deactivate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ' Gibt es ein funktionsfähiges Remoting-Objekt?
    Public ReadOnly Property IsActive() As Boolean
        Get
            ' The checks run from simple field tests to live ChannelServices and RemotingServices
            ' lookups. Any single failed check returns False.
            If m_sRemotingName.Length = 0 Then
                Return False
            End If
            ' Liegt ein gültiger ServerChannelName vor?
            If m_sServerChannelName.Length = 0 Then
                Return False
            End If
            ' Ist eine Instanz des Remoting-Objekts vorhanden?
            If m_oRemotingObject Is Nothing Then
                Return False
            End If
            ' Ist ein ServerChannel vorhanden?
            If m_oServerChannel Is Nothing Then
                Return False
            End If
            ' Ist der ServerChannel registriert?
            If ChannelServices.GetChannel(m_sServerChannelName) Is Nothing Then
                Return False
            End If
            ' Steht die Uri des Remoting-Objekts als Adresse/Bezeichnung zur Verfügung?
            If RemotingServices.GetObjectUri(m_oRemotingObject).Length = 0 Then
                ' GetObjectUri gives the URI that was passed to Marshal. An empty result means the
                ' object is not published.
                Return False
            End If
            ' Konnte eine Referenz auf das Remoting-Objekt erstellt werden?
            If m_oRemotingObjectRef Is Nothing Then
                Return False
            End If
            ' Alle Voraussetzungen für ein aktives und funktionsfähiges Remoting-Objekt wurden erfüllt
            Return True
        End Get
    End Property

    ' Gibt die Remoting-URL zurück
    Public ReadOnly Property URL() As String
        Get
            ' The last successful URL is kept, also after Deactivate.
            Return m_sRemotingURL
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_sRemotingName
        End Get
    End Property

    ' Gibt weitere Informationen zum Channel zurück
    Public ReadOnly Property ServerChannelInfo() As String
        Get
            ' This stays an empty string when the host is not active.
            Dim sResult As String = String.Empty
            If IsActive Then
                With m_oServerChannel
                    sResult &= "ServerChannel" & vbCrLf
                    sResult &= "Name: " & .ChannelName & vbCrLf
                    sResult &= "Data: " & .ChannelData.ToString & vbCrLf
                    sResult &= "Priority: " & .ChannelPriority.ToString & vbCrLf
                    sResult &= "Uri: " & .GetChannelUri & vbCrLf
                    ' Lists each URL the channel offers for its own channel URI.
                    For Each sUrl As String In .GetUrlsForUri(.GetChannelUri)
                        sResult &= "Url: " & sUrl & vbCrLf
                    Next
                End With
            End If
            Return sResult
        End Get
    End Property

#Region "(Erstellen  des) Registry-SubKey"
#Region "Eintragen der Remoting-URL in die Registry"
    Private Sub SetRemotingURLInRegistry()
        Try
            Dim sSubKey As String
            Dim oSubKey As Microsoft.Win32.RegistryKey

            ' HKEY_CURRENT_USER
            sSubKey = String.Concat(sRegKeyBasis, "\", m_sRemotingName)
            Try
                ' CreateSubKey opens the key if it exists or creates it, so repeated activations
                ' overwrite the same value. Using releases the key handle.
                oSubKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(sSubKey)
                Using oSubKey
                    oSubKey.SetValue(sRegValueRemotingURL, m_sRemotingURL)
                End Using
            Catch exErr As Exception
                ' A registry failure is only recorded in ErrorManager, so the host stays active.
                ' InitRemoteHost then turns that error into a disabled plugin.
                ErrorManager.SetError(String.Format("Es konnte nicht der Wert '{0}' in der Registry unter 'HKCU\{1}\{2}' gesetzt werden.", m_sRemotingURL, sSubKey, sRegValueRemotingURL) & vbCrLf & vbCrLf & exErr.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in RemotingHost.SetRemotingURLInRegistry()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region
#End Region

#Region "Gefilterter Username"
    ' Gibt nur die Zeichen des Users als String zurück, die NICHT herausgefiltert werden sollen
    Private Function FilteredUsername() As String
        ' Only ASCII letters and digits are kept. Every other character, including dots, spaces
        ' and accented letters, is dropped.
        Dim sValidChars As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
        Dim sResult As String = String.Empty
        For i As Integer = 0 To Environment.UserName.Length - 1
            If Not sValidChars.IndexOf(Environment.UserName(i)) < 0 Then
                sResult &= Environment.UserName(i)
            Else
                ' Nicht erlaubte Zeichen überspringen
            End If
        Next i
        ' The result can be empty when the user name has no allowed character. The object and
        ' channel names then end with an underscore.
        Return sResult
    End Function
#End Region

    ' Auslesen der Remoting-URL aus der Registrierung
    Public Function GetRemotingURL() As String
        Dim sSubKey As String = String.Concat(sRegKeyBasis, "\", m_sRemotingName)
        Dim oSubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sSubKey)
        ' OpenSubKey returns Nothing when the key does not exist, so the method returns
        ' String.Empty.
        If oSubKey IsNot Nothing Then
            Using oSubKey
                ' A missing value also gives String.Empty, through the default argument of
                ' GetValue.
                Return CType(oSubKey.GetValue(sRegValueRemotingURL, String.Empty), String)
            End Using
        End If
        Return String.Empty
    End Function

End Class

#End Region

End Namespace
