' Stand-in for the TAPIEx telephony control (a device, not rebuilt): two simulated lines whose calls
' are driven by the program's own calls (MakeCall, Answer, Hold, Drop, ...) and by the exchange:
' a file NAME.ring in the folder TAPIEX_RING_DIR (default: tapiex-ring in the temp folder) rings an
' incoming call from the number it holds on the first open line, a file NAME.hangup lets the far
' ends of that line's calls hang up. State changes raise the control's events on the program's thread.
Public Class TAPIExCtl
    Friend Const LINEERR_INVALCALLSTATE As Integer = &H8000001E
    Friend Const LINEERR_OPERATIONUNAVAIL As Integer = &H80000048
    Friend Const LINEERR_INVALLINEHANDLE As Integer = &H8000002B

    Private m_Lines As New TAPILines
    Private m_Initialized As Boolean
    ' Country name and code as the telephony settings of the machine list them.
    Private Shared ReadOnly s_Countries(,) As String = {{"Deutschland", "49"}, {"Österreich", "43"}, {"Schweiz", "41"},
        {"Frankreich", "33"}, {"Niederlande", "31"}, {"Italien", "39"}, {"Vereinigtes Königreich", "44"}, {"Vereinigte Staaten", "1"}}

    Public Property AboutUserName As String = ""
    Public Property AboutSerialNumber As String = ""
    Public Property WriteLogFile As Boolean
    Public Property WavePlayDeviceClass As String = ""
    Public Property WaveRecordDeviceClass As String = ""
    Public Property ErrCode As Integer
    Public Property ErrString As String = ""
    ''' <summary>The dialling location of this machine (TAPIEX_COUNTRY / TAPIEX_CITY override it).</summary>
    Public ReadOnly Property Locations As Object
    Public ReadOnly Property CurrentLocationID As Integer = 1

    Public Event OnNewCall(ByVal m_Call As TAPICall)
    Public Event OnCallStateChange(ByVal m_Call As TAPICall, ByVal NewState As TAPI_CALLSTATE)
    Public Event OnCallInfoChanged(ByVal m_Call As TAPICall, ByVal CallInfoState As LINECALLINFOSTATE)
    Public Event OnCallerID(ByVal m_Call As TAPICall, ByVal CallerName As String, ByVal CallerNumber As String)
    Public Event OnDialTone(ByVal m_Call As TAPICall, ByVal DialtoneMode As LINEDIALTONEMODE)
    Public Event OnConnected(ByVal m_Call As TAPICall, ByVal ConnectedMode As LINECONNECTEDMODE)
    Public Event OnDisConnected(ByVal m_Call As TAPICall, ByVal DisconnectedMode As LINEDISCONNECTMODE)
    Public Event OnHold(ByVal m_Call As TAPICall)
    Public Event OnIdle(ByVal m_Call As TAPICall)
    Public Event OnRequestMakeCall(ByVal DestAddress As String, ByVal AppName As String, ByVal CalledParty As String, ByVal Comment As String)

    Public Sub New()
        Dim oLocations As New IEnumLocation
        ' This stub builds a single location with ID 1 from fixed defaults (country 49, city 040)
        ' unless the environment variables are set, and does not read the telephony locations set
        ' up on the machine.
        oLocations.Add(New LocationInfo With {.PermanentLocationID = 1, .LocationName = "Standard",
            .CountryCode = CInt(If(Environment.GetEnvironmentVariable("TAPIEX_COUNTRY"), "49")),
            .CityCode = If(Environment.GetEnvironmentVariable("TAPIEX_CITY"), "040")})
        Locations = oLocations
    End Sub

    Public ReadOnly Property Lines As TAPILines
        Get
            Return m_Lines
        End Get
    End Property

    ''' <summary>
    ''' In this stub it always returns True and adds the two fixed simulated lines only on the first
    ''' call. The real control initializes TAPI and lists the machine's line devices, so it can
    ''' fail.
    ''' </summary>
    Public Function initialize() As Boolean
        If Not m_Initialized Then
            m_Lines.Add(New TAPILine(Me, "TAPIEx Simulated Line 1"))
            m_Lines.Add(New TAPILine(Me, "TAPIEx Simulated Line 2"))
            m_Initialized = True
            m_oExchange = New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler m_oExchange.Tick, AddressOf Exchange_Tick
            m_oExchange.Start()
        End If
        Return True
    End Function

    Private m_oExchange As System.Windows.Forms.Timer

    ''' <summary>The folder where the exchange drops incoming calls (NAME.ring) and hang-ups (NAME.hangup).</summary>
    Public Shared ReadOnly Property RingFolder As String
        Get
            Dim sDir As String = Environment.GetEnvironmentVariable("TAPIEX_RING_DIR")
            Return If(String.IsNullOrEmpty(sDir), IO.Path.Combine(IO.Path.GetTempPath(), "tapiex-ring"), sDir)
        End Get
    End Property

    Private Sub Exchange_Tick(ByVal sender As Object, ByVal e As EventArgs)
        If Not IO.Directory.Exists(RingFolder) Then Exit Sub
        Dim oLine As TAPILine = Nothing
        For Each oCandidate As TAPILine In m_Lines
            If oCandidate.IsOpen Then oLine = oCandidate : Exit For
        Next
        If oLine Is Nothing Then Exit Sub
        For Each sFile As String In IO.Directory.GetFiles(RingFolder)
            Dim sNumber As String = IO.File.ReadAllText(sFile).Trim()
            Select Case IO.Path.GetExtension(sFile).ToLowerInvariant()
                Case ".ring"
                    IO.File.Delete(sFile)
                    oLine.RingIn(sNumber)
                Case ".hangup"
                    IO.File.Delete(sFile)
                    For Each oCall As TAPICall In New List(Of TAPICall)(oLine.Calls)
                        oCall.RemoteHangUp()
                    Next
            End Select
        Next
    End Sub

    Public Sub CloseAll()
        For Each oLine As TAPILine In m_Lines
            oLine.Close()
        Next
    End Sub

    Public ReadOnly Property NumberOfCountries As Integer
        Get
            ' This is fixed at the eight entries of s_Countries, where the real control reports
            ' the country list that TAPI holds.
            Return s_Countries.GetLength(0)
        End Get
    End Property

    Public Function GetCountryName(ByVal Index As Integer) As String
        Return s_Countries(Index, 0)
    End Function

    Public Function GetCountryCode(ByVal Index As Integer) As Integer
        Return CInt(s_Countries(Index, 1))
    End Function

    Friend Function Fail(ByVal Code As Integer, ByVal Text As String) As Boolean
        ErrCode = Code
        ErrString = Text
        Return False
    End Function

    Friend Function Succeed() As Boolean
        ErrCode = 0
        ErrString = ""
        Return True
    End Function

    ''' <summary>Moves a call to a new state and raises the events TAPI raises for it.</summary>
    Friend Sub ChangeState(ByVal oCall As TAPICall, ByVal NewState As TAPI_CALLSTATE)
        oCall.CallState = NewState
        RaiseEvent OnCallStateChange(oCall, NewState)
        Select Case NewState
            Case TAPI_CALLSTATE.TAPI_CALLSTATE_DIALTONE
                RaiseEvent OnDialTone(oCall, LINEDIALTONEMODE.LINEDIALTONEMODE_NORMAL)
            Case TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED
                RaiseEvent OnConnected(oCall, LINECONNECTEDMODE.LINECONNECTEDMODE_ACTIVE)
            Case TAPI_CALLSTATE.TAPI_CALLSTATE_ONHOLD
                RaiseEvent OnHold(oCall)
            Case TAPI_CALLSTATE.TAPI_CALLSTATE_DISCONNECTED
                RaiseEvent OnDisConnected(oCall, oCall.DisconnectMode)
            Case TAPI_CALLSTATE.TAPI_CALLSTATE_IDLE
                RaiseEvent OnIdle(oCall)
                oCall.Line.Calls.Remove(oCall)
        End Select
    End Sub

    Friend Sub NewCall(ByVal oCall As TAPICall)
        oCall.Line.Calls.Add(oCall)
        RaiseEvent OnNewCall(oCall)
        If oCall.CallOrigin = LINECALLORIGIN.LINECALLORIGIN_INBOUND Then
            RaiseEvent OnCallerID(oCall, "", oCall.CallerIDNumber)
        End If
    End Sub

    Friend Sub InfoChanged(ByVal oCall As TAPICall, ByVal State As LINECALLINFOSTATE)
        RaiseEvent OnCallInfoChanged(oCall, State)
    End Sub
End Class

Public Class TAPILines
    Inherits System.Collections.ObjectModel.Collection(Of TAPILine)

    Default Public Overloads ReadOnly Property Item(ByVal Index As Object) As TAPILine
        Get
            Return MyBase.Item(CInt(Index))
        End Get
    End Property
End Class

Public Class TAPICalls
    Inherits System.Collections.ObjectModel.Collection(Of TAPICall)

    Default Public Overloads ReadOnly Property Item(ByVal Index As Object) As TAPICall
        Get
            Return MyBase.Item(CInt(Index))
        End Get
    End Property
End Class

Public Class IEnumLocation
    Inherits List(Of LocationInfo)
End Class

Public Class LocationInfo
    Public Property PermanentLocationID As Integer
    Public Property LocationName As String = ""
    Public Property CountryCode As Integer
    Public Property CityCode As String = ""
    Public Property LocalAccessCode As String = ""
    Public Property LongDistanceAccessCode As String = ""
End Class
