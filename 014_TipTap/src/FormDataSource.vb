' Holds a settings dialog in which the user enters a server name, a database name and an options
' string, or reads the first two from an ACTApplication connection. The dialog checks both names
' when it closes, unless it closes with Cancel. It calls the two Validating handlers in turn with
' the closing event's arguments, so a failed check keeps the dialog open. Each handler trims its
' text box, flags it as empty through ErrorProvider and moves the focus to it.
#Region " Imports "

Imports ACTRemote_CON
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Windows.Forms
#End Region

Public Class FormDataSource

      Public Sub New()
            MyBase.New()

            'Diese Anweisung ist für den Windows Form-Designer erforderlich.
            InitializeComponent()

            Me.Icon = GlobalRes.iconTipTap

            'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu

      End Sub

#Region " Events "

      Private Sub cmdSetCurrentACTDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSetCurrentACTDatabase.Click
            Dim ACTApp As ACTApplication

            ' A standard connection needs the local application to be running already. Otherwise
            ' the configured URL is used and is not checked first.
            If g_Configuration.ACTRemote.ConnectionStandard Then
                  ACTApp = New ACTApplication("")
                  If ACTApp.IsACTRunning = False Then
                        MsgBox(GlobalRes.msgPleaseStartACTFirst)
                        Exit Sub
                  End If
            Else
                  ACTApp = New ACTApplication(g_Configuration.ACTRemote.URL)
            End If

            ' After each property read, HasAnError is checked before the value is used. The text
            ' boxes are filled only after both reads succeed, so a failure leaves them unchanged.
            Dim db As String = ACTApp.CurrentDatabase
            If ACTApp.HasAnError Then
                  MsgBox(ACTApp.ErrorMessage)
                  Exit Sub
            End If
            ' An empty database name means no database is open.
            If db.Length = 0 Then
                  MsgBox(GlobalRes.msgPleaseOpenACTDatabase)
                  Exit Sub
            End If

            Dim serv As String = ACTApp.CurrentServer
            If ACTApp.HasAnError Then
                  MsgBox(ACTApp.ErrorMessage)
                  Exit Sub
            End If
            txbACTServerName.Text = serv
            txbACTDatabaseName.Text = db
      End Sub

      Private Sub FormDataSource_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
            ' Skipping validation on Cancel lets the user leave even when the fields are blank.
            If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' Both handlers share e, so a failed server check stops the closing and skips the
            ' database check.
            txbACTServerName_Validating(txbACTServerName, e)
            If e.Cancel = True Then Exit Sub
            txbACTDatabaseName_Validating(txbACTDatabaseName, e)
            If e.Cancel = True Then Exit Sub
      End Sub

      Private Sub txbACTServerName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbACTServerName.Validating
            Dim txb As TextBox = CType(sender, TextBox)
            txb.Text = txb.Text.Trim
            If txb.Text.Length = 0 Then
                  Me.ErrorProvider.SetError(sender, "Servername fehlt.")
                  e.Cancel = True
            Else
                  ' Drops everything from "\act7" on, matched in any case, so "SRV01\ACT7" becomes
                  ' "SRV01". Because the test is > 0, a name that starts with "\act7" is kept as
                  ' it is.
                  If txb.Text.ToLower.IndexOf("\act7") > 0 Then
                        txb.Text = txb.Text.Substring(0, txb.Text.ToLower.IndexOf("\act7"))
                  End If
                  Me.ErrorProvider.SetError(sender, "")
            End If
            If e.Cancel Then
                  CType(sender, TextBox).Focus()
            End If
            txb = Nothing
      End Sub

      Private Sub txbACTDatabaseName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbACTDatabaseName.Validating
            Dim txb As TextBox = CType(sender, TextBox)
            txb.Text = txb.Text.Trim
            If txb.Text.Length = 0 Then
                  Me.ErrorProvider.SetError(sender, "Datenbankname fehlt.")
                  e.Cancel = True
            Else
                  Me.ErrorProvider.SetError(sender, "")
            End If
            If e.Cancel Then
                  CType(sender, TextBox).Focus()
            End If
            txb = Nothing
      End Sub

      Private Sub lbOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbOptions.Click
            ' The default is filled in only when the box is empty, so options already entered are
            ' never overwritten.
            If txbOptions.Text.Trim.Length = 0 Then
                  txbOptions.Text = "ACTCompanyFieldRecordLocation=DIVISION"
            End If
      End Sub
#End Region

End Class
