' Stand-in for the TAPIEx telephony control: a simulated call and its state machine
' (offering -> accepted -> connected <-> on hold -> disconnected -> idle).
Public Interface ITAPICall
    Function Accept(ByVal Message As String) As Boolean
End Interface

Public Class TAPICall
    Implements ITAPICall

    Private ReadOnly m_Ctl As TAPIExCtl

    Friend Sub New(ByVal Ctl As TAPIExCtl, ByVal Line As TAPILine, ByVal Origin As LINECALLORIGIN)
        m_Ctl = Ctl
        Me.Line = Line
        CallOrigin = Origin
    End Sub

    Public ReadOnly Property Line As TAPILine
    Public ReadOnly Property CallOrigin As LINECALLORIGIN
    Public Property CallState As TAPI_CALLSTATE = TAPI_CALLSTATE.TAPI_CALLSTATE_IDLE
    Public Property CallerIDNumber As String = ""
    Public Property CalledIDNumber As String = ""
    Public Property ConnectedIDNumber As String = ""
    Public Property User_Data3 As Object
    Public Property Privilege As LINECALLPRIVILEGE = LINECALLPRIVILEGE.LINECALLPRIVILEGE_OWNER
    ''' <summary>The DTMF digits sent while the call was up, and where a blind transfer went.</summary>
    Public ReadOnly Property SentDigits As String = ""
    Public ReadOnly Property TransferredTo As String = ""
    Friend Property DisconnectMode As LINEDISCONNECTMODE = LINEDISCONNECTMODE.LINEDISCONNECTMODE_NORMAL

    Private Function InState(ByVal ParamArray States() As TAPI_CALLSTATE) As Boolean
        If Array.IndexOf(States, CallState) >= 0 Then Return m_Ctl.Succeed()
        Return m_Ctl.Fail(TAPIExCtl.LINEERR_INVALCALLSTATE, "Invalid call state.")
    End Function

    Public Function Accept(ByVal Message As String) As Boolean Implements ITAPICall.Accept
        If Not InState(TAPI_CALLSTATE.TAPI_CALLSTATE_OFFERING) Then Return False
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_ACCEPTED)
        Return True
    End Function

    Public Function Answer() As Boolean
        If Not InState(TAPI_CALLSTATE.TAPI_CALLSTATE_OFFERING, TAPI_CALLSTATE.TAPI_CALLSTATE_ACCEPTED) Then Return False
        ConnectedIDNumber = CallerIDNumber
        m_Ctl.InfoChanged(Me, LINECALLINFOSTATE.LINECALLINFOSTATE_CONNECTEDID)
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED)
        Return True
    End Function

    ''' <summary>The far end picks up an outbound call that is still ringing.</summary>
    Public Sub RemoteAnswer()
        If CallState <> TAPI_CALLSTATE.TAPI_CALLSTATE_RINGBACK Then Exit Sub
        ConnectedIDNumber = CalledIDNumber
        m_Ctl.InfoChanged(Me, LINECALLINFOSTATE.LINECALLINFOSTATE_CONNECTEDID)
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED)
    End Sub

    ''' <summary>The far end hangs up.</summary>
    Public Sub RemoteHangUp()
        If CallState = TAPI_CALLSTATE.TAPI_CALLSTATE_IDLE Then Exit Sub
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_DISCONNECTED)
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_IDLE)
    End Sub

    Public Function Drop() As Boolean
        If CallState = TAPI_CALLSTATE.TAPI_CALLSTATE_IDLE Then Return m_Ctl.Fail(TAPIExCtl.LINEERR_INVALCALLSTATE, "Invalid call state.")
        m_Ctl.Succeed()
        If CallState = TAPI_CALLSTATE.TAPI_CALLSTATE_OFFERING Then DisconnectMode = LINEDISCONNECTMODE.LINEDISCONNECTMODE_REJECT
        RemoteHangUp()
        Return True
    End Function

    Public Function Hold() As Boolean
        If Not InState(TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED) Then Return False
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_ONHOLD)
        Return True
    End Function

    Public Function UnHold() As Boolean
        If Not InState(TAPI_CALLSTATE.TAPI_CALLSTATE_ONHOLD) Then Return False
        m_Ctl.ChangeState(Me, TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED)
        Return True
    End Function

    ''' <summary>
    ''' The digits are only appended to SentDigits in this stub: no tones go out on the line, and
    ''' Mode is ignored.
    ''' </summary>
    Public Function GenerateDTMF(ByVal Digits As String, ByVal Mode As TAPI_DIGITMODE) As Boolean
        If Not InState(TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED, TAPI_CALLSTATE.TAPI_CALLSTATE_DIALING, TAPI_CALLSTATE.TAPI_CALLSTATE_RINGBACK) Then Return False
        _SentDigits &= Digits
        Return True
    End Function

    Public Function BlindTransfer(ByVal DestAddress As String) As Boolean
        If Not InState(TAPI_CALLSTATE.TAPI_CALLSTATE_CONNECTED, TAPI_CALLSTATE.TAPI_CALLSTATE_ONHOLD) Then Return False
        _TransferredTo = DestAddress
        RemoteHangUp()
        Return True
    End Function

    Public Function SetupTransfer() As Boolean
        ' In this stub it always fails with LINEERR_OPERATIONUNAVAIL, while TAPI's
        ' lineSetupTransfer sets up a consultation call for a transfer.
        Return m_Ctl.Fail(TAPIExCtl.LINEERR_OPERATIONUNAVAIL, "Consultation transfer is not available on the simulated line.")
    End Function

    Public Function SetCallPrivilege(ByVal Privilege As LINECALLPRIVILEGE) As Boolean
        Me.Privilege = Privilege
        Return m_Ctl.Succeed()
    End Function

    ''' <summary>
    ''' Recording here, and playback in the next method, always fail and leave ErrCode set, while
    ''' the real control records and plays wave files on the call.
    ''' </summary>
    Public Function Record(ByVal FileName As String) As Boolean
        Return m_Ctl.Fail(TAPIExCtl.LINEERR_OPERATIONUNAVAIL, "The simulated line has no wave device.")
    End Function

    Public Function PlaybackFile(ByVal FileName As String) As Boolean
        Return m_Ctl.Fail(TAPIExCtl.LINEERR_OPERATIONUNAVAIL, "The simulated line has no wave device.")
    End Function
End Class
