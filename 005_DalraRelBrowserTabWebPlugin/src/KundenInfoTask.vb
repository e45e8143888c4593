' Runs a KIServer temp-file request on a background task and lets the caller wait for it with a
' time limit. TryDoTask starts the task on a fresh call, then sleeps in 100 ms steps until the
' task completes, faults or is cancelled, the limit passes, or Cancel sets the flag. A task that
' only ran out of time is kept, so a later call waits on it again instead of starting another. The
' worker writes Status from its own thread, and Result receives the task's string only on calls
' that return True. KundenInfoTaskArg carries URL, commands and values into the task as its state
' object.
Imports KundenInfo4

Public Class KundenInfoTask
    ''' <summary>
    ''' Bound once in the constructor and handed to StartNew together with the KundenInfoTaskArg as
    ''' the task's state object.
    ''' </summary>
    Private m_delFunction As Func(Of Object, String)
    Private m_oTask As Task(Of String)
    ''' <summary>
    ''' Set by Cancel and read by the wait loop after each sleep; it is reset only when a new task
    ''' is started, not when a kept task is resumed.
    ''' </summary>
    Private m_bIsCanceled As Boolean = False
    Private m_sResult As String
    Private m_sStatus As String

    Public Sub New()
        m_delFunction = AddressOf TheTaskWithArgument
        m_oTask = Nothing
        m_sResult = String.Empty
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Return m_sResult
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Return m_sStatus
        End Get
    End Property

    ''' <summary>
    ''' TimeOutLimit is in milliseconds: 5000 gives a five-second TimeSpan and the timeout message
    ''' shows 5000 \ 1000 = 5. True means the task completed without an exception.
    ''' </summary>
    Public Function TryDoTask(KIArg As KundenInfoTaskArg, TimeOutLimit As Integer) As Boolean
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Falls der Task unfertig abgebrochen wurde, neu anfangen
        If m_oTask Is Nothing Then
            m_sResult = String.Empty
            m_bIsCanceled = False
            m_oTask = Task.Factory.StartNew(Of String)(m_delFunction, KIArg)
            ' Until overwritten, Status holds the task state name right after start.
            Me.SetStatus(m_oTask.Status.ToString)
        Else
            'Mit fertigem Ergebnis zurückkehren
            If m_oTask.Status = TaskStatus.RanToCompletion Then
                ' A kept task that has finished in the meantime returns at once without waiting,
                ' and the KIArg of this call is not used.
                m_sResult = m_oTask.Result
                m_oTask = Nothing
                Return True
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Zeitabhängige Task-Initialisierung und Timer enthalten
        Dim mStart As Date = Now
        Dim mLimit As TimeSpan = New TimeSpan(0, 0, 0, 0, TimeOutLimit)
        Dim bIsOverTime As Boolean = False

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Task-Warte-Schleife
        Do
            ' Polling granularity is 100 ms, so the limit can be overshot by up to one sleep, and
            ' even a task that is already finished costs one sleep.
            System.Threading.Thread.Sleep(100)
            If (Now.Subtract(mStart) > mLimit) Then bIsOverTime = True
        Loop Until (m_oTask.IsCanceled Or m_oTask.IsCompleted Or m_oTask.IsFaulted Or bIsOverTime _
                Or m_bIsCanceled)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Interne Fehler abfangen
        If m_oTask.Exception IsNot Nothing Then
            ' Checked before IsCompleted because a faulted task also counts as completed; any
            ' exception therefore ends here with False and the exception text in Status.
            Me.SetStatus(m_oTask.Exception.ToString)
            m_oTask = Nothing
            Return False
        End If

        'Prüfung auf Ergebnis
        If m_oTask.IsCompleted Then
            ' A KIServer call that failed still completes the task, so this returns True with an
            ' empty Result and the error message, if any, left in Status.
            m_sResult = m_oTask.Result
            m_oTask = Nothing
            Return True
        ElseIf m_bIsCanceled Then
            ' Cancel only ends the wait; the worker receives no signal, and the Wait(10) gives it
            ' at most 10 ms before the task reference is dropped.
            Me.SetStatus(m_oTask.Status.ToString)
            'Task wird zwar sofort beendet, braucht aber definitiv eine gewisse Zeit, bis er das tut
            m_oTask.Wait(10)
            m_oTask = Nothing
            Return False
        ElseIf m_oTask.IsFaulted Then
            Me.SetStatus(m_oTask.Status.ToString)
            m_oTask = Nothing
            Return False
        ElseIf bIsOverTime Then
            Me.SetStatus(String.Format(ResBrowserTab.txtTaskTookLongerThanXSeconds, TimeOutLimit \ 1000))
            'Task wird zwar sofort beendet, braucht aber definitiv eine gewisse Zeit, bis er das tut
            m_oTask.Wait(10)
            ' The running task is kept, so the next call waits on it again.
            Return False
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Unvollständige Information
        'Derzeit noch keine weiteren Gründe vorgesehen
        Return False
    End Function

    Public Sub Cancel()
        ' Takes effect on the next loop check; if no call is waiting, it makes the next call that
        ' resumes a kept task return after one sleep.
        m_bIsCanceled = True
    End Sub

    ''' <summary>
    ''' Runs on a pool thread; if State is not a KundenInfoTaskArg, CType throws, which faults the
    ''' task and sends TryDoTask down its exception path.
    ''' </summary>
    Private Function TheTaskWithArgument(ByVal State As Object) As String
        Dim mResult As String = String.Empty
        Dim KIArg As KundenInfoTaskArg = CType(State, KundenInfoTaskArg)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim oKIServer As KIServer = New KIServer
        Try
            If oKIServer.TryCreateTempFile(KIArg.URL, KIArg.Commands, KIArg.Values) Then
                mResult = oKIServer.TempFile
            Else
                If oKIServer.HasAnError Then Me.SetStatus(oKIServer.ErrorMessage)
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Finally
            ' Runs even when TryCreateTempFile throws, so the COM reference is released before the
            ' exception faults the task.
            Runtime.InteropServices.Marshal.ReleaseComObject(oKIServer)
            oKIServer = Nothing
        End Try
        Return mResult
    End Function

    Private Sub SetResult(ByVal result As String)
        m_sStatus = result
    End Sub

    Private Sub SetStatus(ByVal status As String)
        m_sStatus = status
    End Sub

End Class

''' <summary>
''' Plain carrier whose fields start as empty strings, so the parameterless constructor yields empty
''' URL, Commands and Values.
''' </summary>
Public Class KundenInfoTaskArg
    Public URL As String = String.Empty
    Public Commands As String = String.Empty
    Public Values As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal sURL As String, ByVal sCommands As String, ByVal sValues As String)

        ' Runs the field initializers first, then the arguments overwrite them.
        Me.New()

        URL = sURL
        Commands = sCommands
        Values = sValues

    End Sub
End Class
