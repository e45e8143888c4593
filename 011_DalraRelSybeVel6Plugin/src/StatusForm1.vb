''' <summary>
''' Shows a status window that, once loaded, titles itself with the product display name and starts
''' a timer whose first tick runs a caller-supplied start handler and then closes the window. A
''' Cancel button runs a separate caller-supplied cancel handler. Callers assign both handlers
''' through the properties before the form loads, since the timer fires soon after load.
''' </summary>
Public Class StatusForm1
    Private oStartEvent As EventHandler
    Private oCancelEvent As EventHandler

#Region "Properties"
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
#End Region

#Region "Form"
    Private Sub frmStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Text = MSGlobal.ProductDisplayName
            Me.StartTimer.Enabled = True
        Catch ex As Exception
            DalraRel.SybeVel6.Plugin.MSGlobal.ErrorMsgBox(ex)
            Me.Close()
        End Try
    End Sub

    Private Sub StartTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartTimer.Tick
        Try
            ' Disabling the timer first makes the tick one-shot, so the start handler cannot be
            ' re-entered while it runs or on later ticks.
            Me.StartTimer.Enabled = False
            Try
                ' The handler runs on the UI thread; the form closes after it returns, whether or
                ' not it threw.
                Me.oStartEvent(Me, e)
            Catch ex As Exception
                MsgBox("Fehler beim Aufruf des Start Events." + vbCrLf + vbCrLf + ex.ToString)
            End Try
            Me.Close()
        Catch ex As Exception
            DalraRel.SybeVel6.Plugin.MSGlobal.ErrorMsgBox(ex)
            Me.Close()
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' After the handler returns normally, the form stays open; it closes only when the
            ' handler throws.
            Me.oCancelEvent(Me, e)
        Catch ex As Exception
            MsgBox("Fehler beim Aufruf des Cancel Events." + vbCrLf + vbCrLf + ex.ToString)
            Me.Close()
        End Try
    End Sub
#End Region

End Class
