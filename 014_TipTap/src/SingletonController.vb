Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Threading
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Security.Principal

''' <summary>
''' Steuerung für eine einzige Instanz.
''' Mit Hilfe der Methode IamFirst wird festgestellt, ob es bereits eine andere Instanz gibt.
''' Durch den Aufruf der Methode in einer frühen Phase der Initialisierung und der Cleanup-Funktion bei Exit Sub wird sichergestellt, dass
''' immer nur eine Instanz des Programms läuft.
''' </summary>
<Serializable()> _
Public Class SingletonController
    Inherits MarshalByRefObject

    Private Enum ShowWindowConstants As Integer
        [SW_HIDE] = 0
        [SW_SHOWNORMAL] = 1
        [SW_NORMAL] = 1
        [SW_SHOWMINIMIZED] = 2
        [SW_SHOWMAXIMIZED] = 3
        [SW_MAXIMIZE] = 3
        [SW_SHOWNOACTIVATE] = 4
        [SW_SHOW] = 5
        [SW_MINIMIZE] = 6
        [SW_SHOWMINNOACTIVE] = 7
        [SW_SHOWNA] = 8
        [SW_RESTORE] = 9
        [SW_SHOWDEFAULT] = 10
        [SW_FORCEMINIMIZE] = 11
        [SW_MAX] = 11
    End Enum

    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    Private Declare Auto Function IsIconic Lib "user32.dll" (ByVal hwnd As IntPtr) As Boolean
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Function SetWindowPos Lib "user32" (ByVal hwnd As IntPtr, ByVal hwndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    Private Declare Function AttachThreadInput Lib "user32" (ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Integer) As Integer

    Private Shared m_TCPChannel As TcpChannel = Nothing
    '------------------------------
    'Delegate'
    '------------------------------
    Public Delegate Sub ReceiveDelegate(ByVal Args() As String)
    '------------------------------
    'Event
    '------------------------------
    Private Shared m_delReceive As SingletonController.ReceiveDelegate = Nothing
    Private Shared m_Mutex As Mutex = Nothing
    Private Delegate Sub StringDelegate(ByVal Value As String)
    Private Delegate Sub StringStringBooleanDelegate(ByVal Command As String, ByVal Value As String, ByVal IsFirstRun As Boolean)
    Private Delegate Sub StringStringStringBooleanDelegate(ByVal Command As String, ByVal Value1 As String, ByVal Value2 As String, ByVal IsFirstRun As Boolean)
    Private Delegate Sub VoidDelegate()

    '''<summary>
    ''' Gibt alle Argumente des Remoteclients bei der Veranstaltung waehrend des Receive-Events zurueck
    ''' <example>
    ''' <code>    
    ''' Public Sub Receive(ByVal Args As String())
    '''    Dim s As String
    '''      For i As Integer = 0 To Args.Length - 1
    '''         Respond("Argument(" & i & ") = " & Args(i + 1))
    '''      Next
    ''' End Sub
    ''' </code> 
    ''' </example>
    ''' </summary>
    Public Shared Property Receiver() As SingletonController.ReceiveDelegate
        Get
            Return m_delReceive
        End Get

        Set(ByVal value As SingletonController.ReceiveDelegate)
            m_delReceive = value
        End Set
    End Property

    ''' <summary>
    ''' Überprüft, ob es schon eine Netzwerk- bzw. Dateiinstanz gibt.
    ''' Als Standard bei Exists negieren und Server direkt per Remoting ansprechen
    '''  <example>
    ''' <code>    
    '''    If SingletonController.IamFirst(AddressOf SingletonController_Receive) = False Then       
    '''       Dim args(2) As String
    '''       args(0) = "Mailto:"                     Sendet einen Mailtocommand
    '''       args(1) = "MailTo-Empfänger"            Variante1: Lädt die Datei und sendet (einschl.Fa-Stamm) die Flowcontrol_Order per E-mail
    '''       args(2) = "Pfad zur Flowcontrol_Order"  Dateiubermittlung: Lädt die Flowcontrol_Order und sendet diese als Attachement (einschl.Fa-Stamm)
    '''       SingletonController.Send(args)
    '''    End If 
    '''  </code> </example>
    '''</summary>
    ''' <param name="r">Delegat für Receive-Event: SingletonController.Receiver.Invoke(ByVal args As String())</param>
    ''' <returns></returns>
    Public Shared Function IamFirst(ByVal r As SingletonController.ReceiveDelegate) As Boolean
        If IamFirst() = True Then
            Receiver = [Delegate].Combine(Receiver, r)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Überprüft, ob bereits eine andere Instanz der Anwendung läuft
    ''' und wird als erste Anweisung in Form_Load als Wächter geschaltet.
    ''' ACHTUNG: Der Mutex wird bei App_Exit aufgeräumt 
    '''</summary>
    ''' <returns></returns>
    Public Shared Function IamFirst() As Boolean
        Dim s As String = Assembly.GetExecutingAssembly().GetName().Name.ToLower()
        Dim mutexCaption As String = s.Replace("\", "_") & "_" & GetFilteredUsername()

        m_Mutex = New Mutex(False, mutexCaption)

        If m_Mutex.WaitOne(1, True) Then
            CreateInstanceChannel()
            Return True
        Else
            m_Mutex.Close()
            m_Mutex = Nothing
            Return False
        End If

    End Function

    '''<summary>
    '''Bringt die erste Instanz der Anwendung in den Vordergrund
    ''' <example>
    ''' <code>    
    '''    If SingletonController.IamFirst(AddressOf SingletonController_Receive) = False Then
    '''        SingletonController.ShowFirstInstance()
    '''	   Close()
    '''	   Exit Function
    '''    End If 
    '''  </code> </example>
    ''' </summary>
    Public Shared Sub ShowFirstInstance()

        Dim myApplication As Form = GetMainForm()

        If myApplication IsNot Nothing Then
            If myApplication.InvokeRequired Then
                myApplication.BeginInvoke(New VoidDelegate(AddressOf ShowFirstInstance))
                Return
            End If

            ' Restore the window if it is minimized. 
            Dim hwnd As IntPtr = myApplication.Handle

            If IsIconic(hwnd) Then
                ShowWindow(hwnd, CInt(ShowWindowConstants.SW_RESTORE))
            Else
                ' Zeigen Fensterinhalt
                ShowWindow(hwnd, CInt(ShowWindowConstants.SW_SHOW))
            End If

            System.Threading.Thread.Sleep(100)
            If (SendToTopOfDesktop(myApplication, False) = True) Then
                System.Threading.Thread.Sleep(200)
                myApplication.Activate()
            End If
        End If
    End Sub

    '''<summary>
    ''' Führt ein Befehlsobjekt aus, welches als String übergeben wurde.
    ''' Offene Fragen: Was ist mit Befehlen mit einem Übergabeparameter?
    '''</summary>
    '''<param name="sCommand">Befehl als string</param>
    '''<param name="sValue1">Wert 1 des Befehls als string</param>
    '''<param name="sValue2">Wert 2 des Befehls als string</param>
    Public Shared Sub MainFormDoCommand(ByVal sCommand As String, ByVal sValue1 As String, ByVal sValue2 As String, ByVal bIsFirstRun As Boolean)

        Dim myApplication As Form = GetMainForm()

        If myApplication IsNot Nothing Then


            If myApplication.InvokeRequired Then
                myApplication.BeginInvoke(New StringStringStringBooleanDelegate(AddressOf MainFormDoCommand), sCommand, sValue1, sValue2, bIsFirstRun)
                Return
            End If

            Dim myMainForm As FormTipTap = DirectCast(myApplication, FormTipTap)
            myMainForm.DoCommand(sCommand, sValue1, sValue2, bIsFirstRun)
        End If

    End Sub

    ''' <summary>
    ''' Raeumt an nicht mehr benötigte Objekt (Mutex, TCPChannel) auf und muss daher beim Beenden der Anwendung aufgerufen werden
    ''' </summary>
    Public Shared Sub Cleanup()
        If m_Mutex IsNot Nothing Then m_Mutex.Close()
        If m_TCPChannel IsNot Nothing Then m_TCPChannel.StopListening(Nothing)

        m_Mutex = Nothing
        m_TCPChannel = Nothing
    End Sub

    ''' <summary>
    ''' Überträgt Daten an die erste Instanz des Programms.
    ''' </summary>
    ''' <param name="s">ByVal s As String Beliebiger Zeichenkette</param>
    ''' <remarks>Dient zum Verbinden mit dem TCPChannel und kann zur Übertragung von Daten an die erste Instanz des Programms verwendet werden</remarks>
    Public Shared Sub Send(ByVal s() As String)
        Dim singletonObjServer As SingletonController = Nothing

        ' URL der ersten Instanz aus der Registry ermitteln
        Dim sRemotingUrl As String = LoadURLFromRegistry()

        ' Erzeugung des (Remoting-) Channels
        Dim channelCom As New TcpChannel
        ChannelServices.RegisterChannel(channelCom)
        ' Erzeugen des Proxy-Objekts für den Client
        Try
            singletonObjServer = DirectCast(Activator.GetObject(GetType(SingletonController), sRemotingUrl), SingletonController)
            ' Aufruf einer Remoting-Methode
            If singletonObjServer IsNot Nothing Then singletonObjServer.Receive(s)
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Erstellen des Remoting-Client-Channels aufgetreten." & ControlChars.NewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dient als aufnahme der Daten für die erste Instanz und gibt diese beim raisen des delReceive-Events zurück.
    ''' </summary>
    ''' <param name="s">ByVal s As String Beliebiger Zeichenkette</param>
    Public Sub Receive(ByVal s As String())
        m_delReceive.Invoke(s)
    End Sub
    ''' <param name="oForm">Zu zeigendes Formular</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function SendToTopOfDesktop(ByVal oForm As System.Windows.Forms.Form, ByVal TopMost As Boolean) As Boolean

        Dim hBottom As IntPtr
        Dim hTopMost As IntPtr
        Dim hNotTopMost As IntPtr
        Dim hOnTop As IntPtr
        Dim thWnd As IntPtr
        Dim frgW As IntPtr
        Dim pWID As Integer
        Dim PwThread As Integer
        Dim bRetVal As Boolean
        '  Holt die Handles des eigenen Fensters
        thWnd = oForm.Handle
        PwThread = GetWindowThreadProcessId(thWnd, 0)
        '  Holt die Handles des Vordergrundes
        frgW = GetForegroundWindow()
        pWID = GetWindowThreadProcessId(frgW, 0)
        '  Aktiviert das neue Fenster und holt es zum Vordergrund
        If pWID = PwThread Then
            bRetVal = SetForegroundWindow(thWnd) <> 0
        Else
            AttachThreadInput(pWID, PwThread, -1)
            bRetVal = SetForegroundWindow(thWnd) <> 0
            AttachThreadInput(pWID, PwThread, 0)
        End If

        hTopMost = New IntPtr(-1)
        hBottom = New IntPtr(1)
        hNotTopMost = New IntPtr(-2)
        hOnTop = New IntPtr(0)

        ' Setzt das Fensterverhalten auf alle anderen bildschirmfüllenden Anwendungen
        If (TopMost = True) Then
            ' Alle anderen Anwendungen werden durch das Fenster überdeckt
            SetWindowPos(oForm.Handle, hTopMost, 0, 0, 0, 0, &H3)
        Else
            ' Alle anderen Anwendungen überdecken das Fenster
            SetWindowPos(oForm.Handle, hNotTopMost, 0, 0, 0, 0, &H3)
        End If
        Return bRetVal


    End Function

    '''<summary>
    ''' Ermittelt die MainForm anhand des Prozesses
    '''</summary>
    Private Shared Function GetMainForm() As Form
        ' Get this process.
        Dim hwndMain As IntPtr = Diagnostics.Process.GetCurrentProcess().MainWindowHandle

        ' No window found. Mono gives no process a main window handle: there the first visible
        ' form of the process is its main window.
        If hwndMain.Equals(IntPtr.Zero) Then Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible)

        ' Return the form.
        Return DirectCast(Control.FromHandle(hwndMain), Form)
    End Function


    ''' <summary>
    ''' Speichert die Remoting-URL in der Registry
    '''</summary>
    ''' <param name="sURL">Wert String</param>
    Private Shared Sub SaveURLToRegistry(ByVal sURL As String)
        Const sRemotingSubkey As String = "SOFTWARE\Jalnelia-Solsanor\Remoting\{0}"
        Const sRemotingValue As String = "RemotingURL"
        Try
            ' Closing the key at End Using writes the value through (Mono's registry is a file that another start reads).
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(String.Format(sRemotingSubkey, Application.ProductName))
                key.SetValue(sRemotingValue, sURL)
            End Using
        Catch ex As Exception
            MsgBox(String.Format("Es konnte nicht der Wert '{0}' in der Registry unter 'HKCU\{1}\{2}' gesetzt werden.", sURL, String.Format(sRemotingSubkey, Application.ProductName), sRemotingValue) & ControlChars.NewLine & ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub

    Private Shared Function GetFilteredUsername() As String

        Dim sb As New System.Text.StringBuilder

        ' nur Zeichen übernehmen, die im Namen für Kanalregistrierung erlaubt sind
        Dim sValidCharacterList As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
        For iPos As Integer = 0 To Environment.UserName.Length - 1
            If sValidCharacterList.IndexOf(Environment.UserName(iPos)) >= 0 Then
                sb.Append(Environment.UserName(iPos))
            End If
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Liest die Remoting-URL aus der Registry
    ''' </summary>
    Private Shared Function LoadURLFromRegistry() As String

        Const sRemotingSubkey As String = "SOFTWARE\Jalnelia-Solsanor\Remoting\{0}"
        Const sRemotingValue As String = "RemotingURL"

        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(String.Format(sRemotingSubkey, Application.ProductName))
            If (key IsNot Nothing) Then
                Return CStr(key.GetValue(sRemotingValue, String.Empty))
            Else
                Return String.Empty
            End If
        End Using
    End Function

    ''' <summary>
    ''' Erzeugt den normalen Channel-Singleton-Server-Kanal
    ''' </summary>
    Private Shared Sub CreateInstanceChannel()
        Try
            ' Singleton-Server aufbauen
            Dim sObjectUri As String = Application.ProductName + "_SingletonController_" + GetFilteredUsername()

            Dim oChannelProperties As New System.Collections.Hashtable()
            oChannelProperties("port") = 0  'Lokalen Port an das Betriebssystem delegieren
            oChannelProperties("bindTo") = System.Net.IPAddress.Loopback.ToString()
            oChannelProperties("machineName") = System.Net.IPAddress.Loopback.ToString()
            oChannelProperties("rejectRemoteRequests") = True
            m_TCPChannel = New TcpChannel(oChannelProperties, Nothing, Nothing)
            ChannelServices.RegisterChannel(m_TCPChannel)

            RemotingConfiguration.RegisterWellKnownServiceType(System.Type.GetType(Assembly.GetExecutingAssembly.GetName().Name & ".SingletonController"), sObjectUri, WellKnownObjectMode.SingleCall)

            ' diejenige URL ermitteln, die Remoting für diesen Channelsingleton erzeugt hat
            Dim x As String = m_TCPChannel.GetUrlsForUri(sObjectUri)(0)
            ' die erzeugte URL in die Registry schreiben
            SaveURLToRegistry(x)
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Erstellen des Remoting-Server-Channels für den SingletonController aufgetreten." & ControlChars.NewLine & ex.Message)
        End Try
    End Sub

End Class
