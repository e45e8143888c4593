' Stand-in for the TAPIEx telephony control: a simulated line. MakeCall places an outbound call
' (dial tone, dialling, ringback; the far end answers after RemoteAnswerDelay ms when that is above
' 0), RingIn offers an inbound call as the exchange would.
Public Class TAPILine
    Private ReadOnly m_Ctl As TAPIExCtl
    Private m_Calls As New TAPICalls

    Friend Sub New(ByVal Ctl As TAPIExCtl, ByVal Name As String)
        m_Ctl = Ctl
        Me.Name = Name
        Caps = New ILineCaps With {.Provider_Info = "TAPIEx stand-in", .Line_Features_Str = "MAKECALL",
            .Call_Features = LINECALLFEATURE.LINECALLFEATURE_ACCEPT Or LINECALLFEATURE.LINECALLFEATURE_ANSWER Or
                LINECALLFEATURE.LINECALLFEATURE_BLINDTRANSFER Or LINECALLFEATURE.LINECALLFEATURE_DIAL Or
                LINECALLFEATURE.LINECALLFEATURE_DROP Or LINECALLFEATURE.LINECALLFEATURE_GENERATEDIGITS Or
                LINECALLFEATURE.LINECALLFEATURE_HOLD Or LINECALLFEATURE.LINECALLFEATURE_UNHOLD,
            .Call_Features_Str = "ACCEPT ANSWER BLINDTRANSFER DIAL DROP GENERATEDIGITS HOLD UNHOLD",
            .GenerateDigitModes = TAPI_DIGITMODE.TAPIDIGITMODE_DTMF, .MonitorDigitModes = TAPI_DIGITMODE.TAPIDIGITMODE_DTMF,
            .CallerIDFlags = LINECALLPARTYID.LINECALLPARTYID_ADDRESS, .Max_active_calls = 1, .max_held_calls = 1}
    End Sub

    Public ReadOnly Property Name As String
    Public Property Privilege As LINECALLPRIVILEGE = LINECALLPRIVILEGE.LINECALLPRIVILEGE_NONE
    Public ReadOnly Property Caps As ILineCaps
    Public ReadOnly Property IsOpen As Boolean
    ''' <summary>Milliseconds until the far end answers an outbound call; 0 leaves it ringing.</summary>
    Public Property RemoteAnswerDelay As Integer = 2000
    ''' <summary>The number this line is reached under (the caller ID of its outbound calls).</summary>
    Public Property Address As String = ""

    Public ReadOnly Property Calls As TAPICalls
        Get
            Return m_Calls
        End Get
    End Property

    ''' <summary>
    ''' In this stub it always succeeds and only sets IsOpen. No device is opened and no privilege
    ''' or media mode is requested, unlike TAPI's lineOpen.
    ''' </summary>
    Public Function Open() As Boolean
        _IsOpen = True
        Return m_Ctl.Succeed()
    End Function

    Friend Sub Close()
        For Each oCall As TAPICall In New List(Of TAPICall)(m_Calls)
            oCall.Drop()
        Next
        _IsOpen = False
    End Sub

    Public Sub ConfigDlg(ByVal WindowHandle As Integer, ByVal DeviceClass As String)
        ' In this stub it throws, instead of showing the provider's configuration dialog as TAPI's
        ' lineConfigDialog does.
        Throw New NotSupportedException("The simulated line has no configuration dialog.")
    End Sub

    ''' <summary>
    ''' Number is stored as the called ID exactly as given, not translated or dialled. The call
    ''' passes through dial tone, dialling and ringback before this method returns.
    ''' </summary>
    Public Function MakeCall(ByVal Number As String) As TAPICall
        If Not _IsOpen Then
            m_Ctl.Fail(TAPIExCtl.LINEERR_INVALLINEHANDLE, "Line is not open.")
            Return Nothing
        End If
        m_Ctl.Succeed()
        Dim oCall As New TAPICall(m_Ctl, Me, LINECALLORIGIN.LINECALLORIGIN_OUTBOUND) With {.CallerIDNumber = Address}
        m_Ctl.NewCall(oCall)
        m_Ctl.ChangeState(oCall, TAPI_CALLSTATE.TAPI_CALLSTATE_DIALTONE)
        oCall.CalledIDNumber = Number
        m_Ctl.ChangeState(oCall, TAPI_CALLSTATE.TAPI_CALLSTATE_DIALING)
        m_Ctl.InfoChanged(oCall, LINECALLINFOSTATE.LINECALLINFOSTATE_CALLEDID)
        m_Ctl.ChangeState(oCall, TAPI_CALLSTATE.TAPI_CALLSTATE_RINGBACK)
        If RemoteAnswerDelay > 0 Then
            Dim oTimer As New System.Windows.Forms.Timer With {.Interval = RemoteAnswerDelay}
            AddHandler oTimer.Tick, Sub()
                                        oTimer.Dispose()
                                        oCall.RemoteAnswer()
                                    End Sub
            oTimer.Start()
        End If
        Return oCall
    End Function

    ''' <summary>An incoming call from CallerNumber rings on this open line.</summary>
    Public Function RingIn(ByVal CallerNumber As String) As TAPICall
        If Not _IsOpen Then Return Nothing
        Dim oCall As New TAPICall(m_Ctl, Me, LINECALLORIGIN.LINECALLORIGIN_INBOUND) With {.CallerIDNumber = CallerNumber, .CalledIDNumber = Address}
        oCall.CallState = TAPI_CALLSTATE.TAPI_CALLSTATE_OFFERING
        m_Ctl.NewCall(oCall)
        m_Ctl.ChangeState(oCall, TAPI_CALLSTATE.TAPI_CALLSTATE_OFFERING)
        Return oCall
    End Function
End Class

''' <summary>The capabilities of a simulated line.</summary>
Public Class ILineCaps
    Public Property Address_Capability_Flag_Str As String = ""
    Public Property Address_Features_Str As String = ""
    Public Property Address_Type_Str As String = "PHONENUMBER"
    Public Property Call_Features As Integer
    Public Property Call_Features_Str As String = ""
    Public Property CallStates_Str As String = "IDLE OFFERING ACCEPTED DIALTONE DIALING RINGBACK CONNECTED ONHOLD DISCONNECTED"
    Public Property Line_Features_Str As String = ""
    Public Property Bearer_Modes_str As String = "VOICE"
    Public Property Media_Modes_Str As String = "INTERACTIVEVOICE"
    Public Property Negotiated_Version As String = "2.2"
    Public Property Provider_Info As String = ""
    Public Property Supports As String = ""
    Public Property Switch_Info As String = ""
    Public Property CallerIDFlags As Integer
    Public Property GenerateDigitModes As Integer
    Public Property MonitorDigitModes As Integer
    Public Property GenerateToneModes As Integer
    Public Property Max_active_calls As Integer
    Public Property Max_conferenced_calls As Integer
    Public Property max_held_calls As Integer
    Public Property Max_Data_Rate As Integer
End Class
