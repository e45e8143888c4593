' Dialog for editing one remote connection item: its host, whether it uses the standard or a
' custom port, and its global-preference flag. On load it copies the item's values into the
' controls, then locks some of them for non-administrators. The two option buttons switch the port
' box on and off through refreshControls. Every edit of the port text runs checkSettings, which
' both returns the error text shown next to the box and enables or disables the OK button.
Imports Act.UI

Public Class ConfigActRemote

#Region "Property"
    ''' <summary>
    ''' Must be set before the form loads whenever EditItem is set, because Load reads the current
    ''' user's role through it.
    ''' </summary>
    Private oActApp As ActApplication
    Property ACTApp() As ActApplication
        Get
            Return oActApp
        End Get
        Set(ByVal value As ActApplication)
            oActApp = value
        End Set
    End Property

    ''' <summary>
    ''' Item whose settings are shown; if it is still Nothing at load, the whole tab control and the
    ''' OK button are disabled.
    ''' </summary>
    Private _EditItem As ActRemote.ActRemoteClass
    Property EditItem() As ActRemote.ActRemoteClass
        Set(ByVal Value As ActRemote.ActRemoteClass)
            _EditItem = Value
        End Set
        Get
            Return _EditItem
        End Get
    End Property
#End Region

#Region "Initialization"
    Private Sub ConfigActRemote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Me._EditItem IsNot Nothing Then
                If Not _EditItem.HasCustomPort Then
                    optACTRemoteConnectionStandard.Checked = True
                    optACTRemoteConnectionCustom.Checked = False
                Else
                    optACTRemoteConnectionStandard.Checked = False
                    optACTRemoteConnectionCustom.Checked = True
                End If

                ' A stored port outside 1000..65535 is replaced in the box by the standard port,
                ' e.g. a stored 0 shows 50300.
                If checkPort(Me._EditItem.CustomPortNumber) Then
                    txtACTRemotePort.Text = Me._EditItem.CustomPortNumber.ToString()
                Else
                    txtACTRemotePort.Text = lStandardPort.ToString()
                End If

                ' Setting Checked above already raises CheckedChanged, but this call makes sure
                ' the port box state matches even when no change event fired.
                refreshControls()

                chkGlobalPref.Checked = Me._EditItem.GlobalPref
                txtACTRemoteHost.Text = Me._EditItem.URL

                ' Non-administrators may never change the global checkbox; if the item is global
                ' they are also locked out of every port control, so a shared setting stays as it
                ' is.
                If Not Me.oActApp.ActFramework.CurrentUser.Role = Me.oActApp.ActFramework.Roles.Role_Administrator Then
                    If Me._EditItem.GlobalPref Then
                        Me.optACTRemoteConnectionStandard.Enabled = False
                        Me.optACTRemoteConnectionCustom.Enabled = False
                        Me.txtACTRemotePort.Enabled = False
                        Me.lblPortInfo.Enabled = False

                        Me.chkGlobalPref.Enabled = False
                    Else
                        Me.chkGlobalPref.Enabled = False
                    End If
                End If
            Else
                Me.TabControl1.Enabled = False
                Me.cmdOk.Enabled = False
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region


#Region "Clean up at Form-Event FormClosing"
    Private Sub ConfigActRemote_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region "SUPPORT"

    ''' <summary>
    ''' If neither option button is checked, the port box and its label keep their current enabled
    ''' state.
    ''' </summary>
    Public Sub refreshControls()
        Try
            If optACTRemoteConnectionStandard.Checked Then
                txtACTRemotePort.Enabled = False
                lblPortInfo.Enabled = False
            ElseIf optACTRemoteConnectionCustom.Checked Then
                txtACTRemotePort.Enabled = True
                lblPortInfo.Enabled = True
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inclusive port limits and the default port used by Load and by the range check.
    ''' </summary>
    Const lMinPort As Integer = 1000
    Const lMaxPort As Integer = 65535
    Const lStandardPort As Integer = 50300
    Private Function checkPort(ByVal lPort As Integer) As Boolean
        Try
            ' Both bounds are inclusive: 999 fails, while 1000 and 65535 pass.
            If lMinPort <= lPort And lPort <= lMaxPort Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return False
        End Try
    End Function

#End Region

#Region "EVENTS"

    Private Sub optACTRemoteConnectionStandard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optACTRemoteConnectionStandard.CheckedChanged
        Try
            refreshControls()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub optACTRemoteConnectionCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optACTRemoteConnectionCustom.CheckedChanged
        Try
            refreshControls()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub txtACTRemotePort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtACTRemotePort.KeyPress
        Try
            ' Rejects typed characters that are neither digits nor control keys such as Backspace;
            ' text can still arrive by pasting, so checkSettings parses it again.
            If Not (Char.IsNumber(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when valid, which clears the ErrorProvider message, and as a side
    ''' effect enables or disables OK. In standard mode any port text is accepted. In custom mode
    ''' "70000" parses but fails the range, so OK is disabled and the message is formatted with 1000
    ''' and 65535.
    ''' </summary>
    Public Function checkSettings() As String
        Try
            If optACTRemoteConnectionCustom.Checked Then
                Dim lPort As Integer
                If (Integer.TryParse(txtACTRemotePort.Text, lPort) AndAlso checkPort(lPort)) Then
                    cmdOk.Enabled = True
                    Return String.Empty
                Else
                    cmdOk.Enabled = False
                    Return String.Format(ActRemote.ResActRemote.ActRemotePortRange, lMinPort.ToString(), lMaxPort.ToString())
                End If
            Else
                cmdOk.Enabled = True
                Return String.Empty
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            ' After an error the returned empty string shows no port message, while OK keeps
            ' whatever state it had.
            Return String.Empty
        End Try
    End Function

    Private Sub txtACTRemotePort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtACTRemotePort.TextChanged
        Try
            ' Validation runs only on text changes; switching the option buttons does not call
            ' checkSettings.
            ErrorProvider1.SetError(Me.txtACTRemotePort, checkSettings())
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub cmdNext1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cmdNext1.LinkClicked
        ' Moves the tab control to the next page.
        TabControl1.SelectedIndex = TabControl1.SelectedIndex + 1
    End Sub

#End Region

    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Runs after InitializeComponent, so the form's controls already exist when the form is
        ' passed to MSGlobal.
        Call MSGlobal.InsertDisplayName(MSGlobal.enmModule.ACTRemote, Me)
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
End Class
