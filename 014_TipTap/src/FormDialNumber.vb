''' <summary>
''' Dial pad that either builds a number in its text box or, while a call is connected or newly
''' outgoing, sends each pressed key to that call as a DTMF digit through the TapiManager. Init
''' takes the call item and optional starting digits, sets the DTMF flag and title suffix, and the
''' shared key handler branches on the call's current state.
''' </summary>
Public Class FormDialNumber

    Private m_Tapi As TapiManager
    Private m_CallItem As CallHistoryItem
    Private m_bIsDTMFDialModus As Boolean

    Public Sub New()
        Me.InitializeComponent()
        Me.Icon = GlobalRes.iconTipTap
    End Sub

    Public Sub New(ByVal Tapi As TapiManager)
        Me.New()
        Me.m_Tapi = Tapi
        Me.m_bIsDTMFDialModus = False
    End Sub

    Public Sub Init(ByVal CallItem As CallHistoryItem, ByVal Numbers As String)
        Me.m_CallItem = CallItem
        Me.m_bIsDTMFDialModus = False

        If Not Me.m_CallItem Is Nothing Then
            If Me.m_CallItem.CallState = CallHistoryItemStates.Connected Or Me.m_CallItem.CallState = CallHistoryItemStates.NewOutgoing Then
                Me.m_bIsDTMFDialModus = True
            End If
        End If

        If Me.m_bIsDTMFDialModus Then
            ' Stripping any existing "DTMF" first keeps repeated Init calls from stacking the
            ' suffix.
            Me.Text = Me.Text.Replace("DTMF", String.Empty).Trim() + " DTMF"
        Else
            Me.Text = Me.Text.Replace("DTMF", String.Empty).Trim()
        End If

        ' Empty or Nothing leaves the current text unchanged, since VB compares Nothing as equal
        ' to an empty string.
        If Numbers <> String.Empty Then
            Me.txbNumbers.Text = Numbers
        End If
    End Sub

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles Button9.Click, Button8.Click, Button7.Click, Button6.Click, Button5.Click, Button4.Click, _
                Button3.Click, Button2.Click, Button1.Click, ButtonStar.Click, Button0.Click, ButtonHash.Click

        Dim SelectionStart As Integer
        Dim SelectionLength As Integer
        Dim strNumber As String

        Dim strValue As String = CType(sender, Button).Tag.ToString()

        If Me.m_CallItem Is Nothing Then
            Me.txbNumbers.Text += strValue
            Return
        End If

        If Me.m_CallItem.CallState = CallHistoryItemStates.Connected Or _
           Me.m_CallItem.CallState = CallHistoryItemStates.NewOutgoing Then
            ' The text box records a digit only when it was sent without error.
            Me.m_Tapi.DialDTMFDigits(Me.m_CallItem, strValue)
            If Me.m_Tapi.HasAnError Then
                MsgBox(Me.m_Tapi.ErrorMessage)
            Else
                Me.txbNumbers.Text += strValue
            End If
            Return
        End If

        ' A dialog opened in DTMF mode whose call has since left those states clicks Cancel.
        If Me.m_bIsDTMFDialModus Then Me.btnCancel.PerformClick()

        SelectionStart = Me.txbNumbers.SelectionStart
        SelectionLength = Me.txbNumbers.SelectionLength

        ' The selection is replaced: "12345" with start 1 and length 2 becomes "145", and
        ' inserting "9" gives "1945" with the caret at 2.
        If SelectionLength > 0 Then
            strNumber = Me.txbNumbers.Text.Substring(0, SelectionStart) + _
                        Me.txbNumbers.Text.Substring(SelectionStart + SelectionLength)
            Me.txbNumbers.Text = strNumber
        End If

        Me.txbNumbers.Text = Me.txbNumbers.Text.Insert(SelectionStart, strValue)
        Me.txbNumbers.Focus()
        Me.txbNumbers.SelectionStart = SelectionStart + 1
        Me.txbNumbers.SelectionLength = 0

    End Sub
End Class
