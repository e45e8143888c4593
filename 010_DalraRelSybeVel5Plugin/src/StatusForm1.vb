' Shows a status window that runs a caller-supplied start callback once the form has loaded and
' then closes itself, while its cancel button forwards to a caller-supplied cancel callback. Both
' callbacks are read from the StartEvent and CancelEvent properties, so they have to be assigned
' before the form loads. Loading arms a timer, and the timer's first tick triggers the start
' callback.
Option Strict On

Public Class StatusForm1

#Region "Member"

    ''' <summary>
    ''' Called once from the timer tick, with this form as sender and the tick's event args.
    ''' </summary>
    Private oStartEvent As System.EventHandler
    Private oCancelEvent As System.EventHandler

#End Region

#Region "Properites"

    Public Property StartEvent() As System.EventHandler
        Get
            Return Me.oStartEvent
        End Get
        Set(ByVal newStartEvent As System.EventHandler)
            Me.oStartEvent = newStartEvent
        End Set
    End Property

    Public Property CancelEvent() As System.EventHandler
        Get
            Return Me.oCancelEvent
        End Get
        Set(ByVal newCancelEvent As System.EventHandler)
            Me.oCancelEvent = newCancelEvent
        End Set
    End Property

#End Region

#Region "GUI Events"

    Private Sub frmStatus_Load(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '---
            'to ensure after loading the window,
            Me.StartTimer.Enabled = True
        Catch ex As Exception
            MsgBox("Fehler in StatusForm1.frmStatus_Load()" & vbNewLine & vbNewLine & _
                   ex.ToString)
            Me.Close()
        End Try
    End Sub

    Private Sub StartTimer_Tick(ByVal SENDER As System.Object, _
                                ByVal e As System.EventArgs) _
        Handles StartTimer.Tick
        Try
            ' Disabling the timer first makes the tick one-shot, so the start callback runs only
            ' once.
            Me.StartTimer.Enabled = False

            '---
            Try
                ' If StartEvent was never set, this call throws. The message below is shown and
                ' the form still closes afterwards.
                Me.oStartEvent.Invoke(Me, e)

            Catch ex As Exception
                MsgBox("Fehler beim Aufruf des Start Events." & vbNewLine & vbNewLine & _
                       ex.ToString)
            End Try

            ' Reached whether the callback returned or failed, so the form closes in both cases.
            Me.Close()

        Catch ex As Exception
            MsgBox("Fehler in StatusForm1.StartTimer_Tick()" & vbNewLine & vbNewLine & _
                   ex.ToString)
            Me.Close()
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                            Handles cmdCancel.Click
        ' A successful cancel call leaves the form open. Only a failing or unset CancelEvent leads
        ' to the Close call in the handler below.
        Try
            '---
            Me.oCancelEvent.Invoke(Me, e)

        Catch ex As Exception
            MsgBox("Fehler beim Aufruf des Cancel Events." & vbNewLine & vbNewLine & _
                   ex.ToString)

            Me.Close()
        End Try
    End Sub

#End Region

End Class
