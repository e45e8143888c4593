' A call notification window that slides up from below the bottom-right corner of the primary
' screen, shows the call's details with a countdown, then slides back down. PopUp stores the call,
' computes the hidden and visible positions and a table of intermediate heights, fills the labels
' and starts TimerPopUp. Each tick then advances a phase machine from Start through MoveIn, Stop
' and MoveOut to End, walking the height table forward to rise and backward to sink. A click on
' the content skips ahead to MoveOut, and SendToTopOfDesktop raises the window and sets or clears
' its topmost state through user32.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Text

Public Class FormCallInfo
    Inherits System.Windows.Forms.Form

#Region "Win32 API"
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As Integer
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
     Private Shared Function ShowWindow(ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function SetWindowPos(ByVal hwnd As IntPtr, _
            ByVal hwndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, _
            ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function GetForegroundWindow() As IntPtr
    End Function
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function
    <DllImport("user32", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function AttachThreadInput(ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Integer) As Integer
    End Function
#End Region
#Region "Euvent & Delegates"
    Public Event UserClicked()
    Public Event PoppedUp()
#End Region
#Region "ENUM"
    ''' <summary>
    ''' The declaration order matters: User_Click compares phases with "&lt;", so Start, MoveIn and
    ''' Stop must stay declared before MoveOut.
    ''' </summary>
    Private Enum BlendPhase
        Start
        MoveIn
        [Stop]
        MoveOut
        [End]
    End Enum
#End Region
#Region "Members"
    Private m_lVisibleTop As Integer
    Private m_lVisibleLeft As Integer
    Private m_lHideTop As Integer
    Private m_lHideLeft As Integer
    Private m_BlendPhase As BlendPhase
    ''' <summary>
    ''' Shared position cursor into m_aPosition: MoveIn counts it up from 0, MoveOut counts it down
    ''' from the last entry, and PopUp reuses it as its loop variable.
    ''' </summary>
    Private m_lIndex As Integer
    Private m_aPosition() As Integer
    Private cMaxCountPostions As Integer = 10
    Private cMoveIntervall As Integer = 50
    ''' <summary>
    ''' Counts half-second ticks of the Stop phase rather than seconds, since Stop runs every 500
    ''' ms.
    ''' </summary>
    Private m_lDisplaySeconds As Integer = 3
    Private m_oCallItem As CallHistoryItem
#End Region

    ''' <summary>
    ''' True from PopUp until the slide-out finishes; the constructor and Load both leave the phase
    ''' at End.
    ''' </summary>
    Public ReadOnly Property IsActive() As Boolean
        Get
            Return Not m_BlendPhase = BlendPhase.End
        End Get
    End Property

    Public ReadOnly Property CallItem() As CallHistoryItem
        Get
            Return m_oCallItem
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Icon = GlobalRes.iconTipTap
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        m_BlendPhase = BlendPhase.End
    End Sub

    Public Sub PopUp(ByVal oCallItem As CallHistoryItem)
        Dim slogan As StringBuilder
        Dim dBase As Double
        Dim dPotenz As Double
        Dim dMultiplikator As Double
        Dim dStart As Double

        m_oCallItem = oCallItem

        ' Doubled because each Stop tick lasts 500 ms, so a PopupDuration of 5 gives 10 ticks, or
        ' 5 seconds. Zero or less returns before anything is shown or the timer starts, and the
        ' cap of 30 ticks limits the display to 15 seconds.
        m_lDisplaySeconds = 2 * g_Configuration.FormPopup.PopupDuration
        If m_lDisplaySeconds <= 0 Then
            Exit Sub
        End If

        If m_lDisplaySeconds >= 30 Then
            m_lDisplaySeconds = 30
        End If

        SendToTopOfDesktop(Me, False)

        m_lVisibleLeft = System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Width - (Me.Width + 8)
        ' This reduces to WorkingArea.Height - Me.Height, so the bottom edge of the form rests on
        ' the top of the taskbar area.
        m_lVisibleTop = System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Height - (System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Height - System.Windows.Forms.SystemInformation.WorkingArea.Height) - Me.Height
        m_lHideLeft = System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Width - (Me.Width + 8)
        ' Hidden and visible positions share the same left edge, 8 pixels in from the right screen
        ' edge, so the form only moves vertically.
        m_lHideTop = System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Height + Me.Height

        m_BlendPhase = BlendPhase.Start

        ReDim m_aPosition(cMaxCountPostions - 1)
        dStart = m_lHideTop
        dBase = cMaxCountPostions
        dPotenz = 0.5
        dMultiplikator = 1
        With Me
            For .m_lIndex = 0 To cMaxCountPostions - 1
                ' Each height is hideTop minus sqrt(i/10) times the travel distance, so steps
                ' start large and shrink. With hideTop 1000 and visibleTop 700: i=0 gives 1000,
                ' i=1 gives 905, i=9 gives 715. No entry reaches visibleTop; the Stop phase sets
                ' that exactly.
                m_aPosition(m_lIndex) = CInt(dStart - (System.Math.Pow(Me.m_lIndex / (dMultiplikator * dBase), dPotenz) * (m_lHideTop - m_lVisibleTop)))
            Next

            slogan = New StringBuilder
            slogan.Append(GlobalRes.ACall)
            slogan.Append(" ")
            slogan.Append(m_oCallItem.CallDirectionString.ToLower)
            slogan.Append(vbCrLf)
            slogan.Append(vbCrLf)
            ' With no number only the unknown text follows the header; otherwise the number is
            ' followed by the record name or the unknown-state text, then the location if there is
            ' one.
            If m_oCallItem.CallNumber.Length = 0 Then
                slogan.Append(GlobalRes.txtUnknown)
            Else
                slogan.Append(m_oCallItem.CallNumber)
                If m_oCallItem.RecordName.Length > 0 Then
                    slogan.Append(vbCrLf)
                    slogan.Append(vbCrLf)
                    slogan.Append(m_oCallItem.RecordName)
                Else
                    slogan.Append(vbCrLf)
                    slogan.Append(vbCrLf)
                    slogan.Append(GlobalRes.State_Unknown)
                End If
                If m_oCallItem.RecordLocation.Length > 0 Then
                    slogan.Append(vbCrLf)
                    slogan.Append(vbCrLf)
                    slogan.Append(m_oCallItem.RecordLocation)
                End If
            End If
            .lbInfo.Text = slogan.ToString
            ' RecordType is used directly as an index into ilRecordType, so its value must lie
            ' within the image list's range.
            .picRecordType.Image = .ilRecordType.Images(CInt(m_oCallItem.RecordType))
            ' The first tick fires after 100 ms and runs the Start phase.
            .TimerPopUp.Interval = 100
            .TimerPopUp.Enabled = True
            SendToTopOfDesktop(Me, True)
        End With
    End Sub

    Private Function SendToTopOfDesktop(ByVal oForm As System.Windows.Forms.Form, ByVal TopMost As Boolean) As Boolean
        Dim hWndTopMost As IntPtr
        Dim hWndNoTopMost As IntPtr
        Dim SWP_NOACTIVATE As IntPtr
        Dim SWP_SHOWWINDOW As IntPtr
        Dim iControlThreadId As Integer
        Dim iForeThreadId As Integer
        Dim hWndForeground As System.IntPtr
        Dim hWndControl As System.IntPtr
        Dim SetFore As Boolean

        hWndControl = oForm.Handle
        ' Only the returned thread id is used; the process id output goes to a discarded 0.
        iControlThreadId = GetWindowThreadProcessId(hWndControl, 0)
        hWndForeground = GetForegroundWindow()
        iForeThreadId = GetWindowThreadProcessId(hWndForeground, 0)

        ' SetForegroundWindow is usually refused while another thread owns the foreground, so that
        ' thread's input is attached for the call and detached right after.
        If iControlThreadId <> iForeThreadId Then
            AttachThreadInput(iForeThreadId, iControlThreadId, -1)
            SetFore = SetForegroundWindow(hWndControl)
            AttachThreadInput(iForeThreadId, iControlThreadId, 0)
        Else
            SetFore = SetForegroundWindow(hWndControl)
        End If

        hWndTopMost = New System.IntPtr(-1)
        SWP_SHOWWINDOW = New System.IntPtr(1)
        hWndNoTopMost = New System.IntPtr(-2)
        SWP_NOACTIVATE = New System.IntPtr(0)

        If TopMost Then
            'Place window at the top of the Z order.
            SetWindowPos(oForm.Handle, hWndTopMost, 0, 0, 0, 0, 3)

        Else
            SetWindowPos(oForm.Handle, hWndNoTopMost, 0, 0, 0, 0, 3)
        End If

        ' Reports whether SetForegroundWindow succeeded; the SetWindowPos results are ignored.
        Return SetFore
    End Function

    Private Sub TimerPopUp_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerPopUp.Tick
        ' The timer is re-enabled at the end only when this tick did not start in End, so the End
        ' step runs once.
        Dim ePhaseAtStart As BlendPhase = m_BlendPhase
        TimerPopUp.Enabled = False
        Select Case m_BlendPhase
            Case BlendPhase.Start
                Me.Top = m_lHideTop
                Me.Left = m_lHideLeft
                TimerPopUp.Interval = 100
                m_lIndex = 0
                m_BlendPhase = BlendPhase.MoveIn
            Case BlendPhase.MoveIn
                Me.Top = m_aPosition(m_lIndex)
                m_lIndex += 1
                ' PoppedUp fires once the last table entry has been applied; the form reaches the
                ' exact visible top on the next tick.
                If m_lIndex >= cMaxCountPostions Then
                    TimerPopUp.Interval = 100
                    m_BlendPhase = BlendPhase.Stop
                    RaiseEvent PoppedUp()
                Else
                    TimerPopUp.Interval = cMoveIntervall
                    m_BlendPhase = BlendPhase.MoveIn
                End If
            Case BlendPhase.Stop
                ' Shows whole seconds left: 10 ticks shows 5, 9 shows 4, so each number stays up
                ' for two ticks.
                lbSeconds.Text = (m_lDisplaySeconds \ 2).ToString()
                Me.Top = m_lVisibleTop
                TimerPopUp.Interval = 500
                m_lDisplaySeconds -= 1
                If m_lDisplaySeconds = 0 Then
                    ' The slide-out starts from the last table entry and walks back to entry 0,
                    ' reversing the rise.
                    m_lIndex = cMaxCountPostions - 1
                    m_BlendPhase = BlendPhase.MoveOut
                End If
            Case BlendPhase.MoveOut
                Me.Top = m_aPosition(m_lIndex)
                m_lIndex -= 1
                If m_lIndex <= -1 Then
                    TimerPopUp.Interval = 100
                    m_BlendPhase = BlendPhase.End
                Else
                    TimerPopUp.Interval = cMoveIntervall
                    m_BlendPhase = BlendPhase.MoveOut
                End If
            ' Parks the form below the screen and drops topmost; the timer stays off because this
            ' tick began in End.
            Case BlendPhase.End
                Me.Top = m_lHideTop
                SendToTopOfDesktop(Me, False)
        End Select

        If ePhaseAtStart <> BlendPhase.End Then
            TimerPopUp.Enabled = True
        End If

    End Sub

    Private Sub FormCallInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_BlendPhase = BlendPhase.End
    End Sub

    Private Sub User_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbTitle.Click, lbSeconds.Click, picRecordType.Click, lbInfo.Click
        TimerPopUp.Stop()
        ' During Start, MoveIn or Stop, the slide-out starts 100 ms later from the last entry,
        ' while a running MoveOut just continues. In End the timer restarts, so the End tick runs
        ' once more and then stops again.
        If m_BlendPhase < BlendPhase.MoveOut Then
            m_lIndex = cMaxCountPostions - 1
            m_BlendPhase = BlendPhase.MoveOut
            TimerPopUp.Interval = 100
        End If
        TimerPopUp.Start()
        ' Raised on every click, whatever the phase.
        RaiseEvent UserClicked()
    End Sub
End Class
