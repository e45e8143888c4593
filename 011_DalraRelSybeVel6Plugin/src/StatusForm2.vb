''' <summary>
''' Shows a status window that runs a start handler supplied by the caller once the form is
''' displayed, then closes itself; the cancel button runs a separate handler. Both handlers are
''' invoked directly, so they are set through the properties before the form is shown.
''' </summary>
Public Class StatusForm2

    Private oStartEvent As EventHandler
    Private oCancelEvent As EventHandler

    Public Property StartEvent() As EventHandler
        Get
            Return oStartEvent
        End Get
        Set(ByVal value As EventHandler)
            oStartEvent = value
        End Set
    End Property

    Public Property CancelEvent() As EventHandler
        Get
            Return oCancelEvent
        End Get
        Set(ByVal value As EventHandler)
            oCancelEvent = value
        End Set
    End Property

    Private Sub frmStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Startet den Timer und damit das Start Event nach dem Anzeigen
            Me.StartTimer.Enabled = True

            ' ProductDisplayName setzen
            Me.Text = ProductDisplayName
        Catch ex As Exception
            ErrorMsgBox(ex)
            Me.Close()
        End Try
    End Sub

    Private Sub StartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartTimer.Tick
        ' The timer is disabled before anything else, so one tick runs the start handler only
        ' once.
        Try
            ' Timer abschalten
            Me.StartTimer.Enabled = False

            ' Start Event aufrufen
            Try
                ' With no start handler set, Invoke on Nothing throws NullReferenceException; the
                ' inner Catch reports it, and the form still closes because the error is not
                ' rethrown.
                Me.oStartEvent.Invoke(Me, e)
            Catch ex As Exception
                MsgBox("Fehler beim Aufruf des Start Events." & vbCrLf & vbCrLf & ex.ToString)
            End Try

            ' Wieder schließen
            Me.Close()
        Catch ex As Exception
            ErrorMsgBox(ex)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The form closes here only when invoking the cancel handler throws; after a handler that
    ''' succeeds it stays open.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Cancel Event aufrufen
            Me.oCancelEvent.Invoke(Me, e)
        Catch ex As Exception
            MsgBox("Fehler beim Aufruf des Cancel Events." & vbCrLf & vbCrLf & ex.ToString())
            Me.Close()
        End Try
    End Sub
End Class
