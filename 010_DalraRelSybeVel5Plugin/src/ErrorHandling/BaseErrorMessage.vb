Imports Act.Shared.Diagnostics
Imports Act.Framework

Namespace ErrorHandling

    ' SERVICES
    '           Create an error message during multiple processes and subprocesses and then return that error message to the calling method for disposition 
    '           from the client's point of view.
    '           You can add an error to this object and add a sub error, 
    '           and sub sub errors to the sub error, as many levels as you like. 
    ' 
    ' USAGE 1   SetError("ABC went wrong")
    '           is converted to:
    '           <Current Class Name>
    '           .<Current Subroutine>
    '           ABC went wrong
    '
    ' USAGE 2   SetError(New BaseErrorMessage("Xyz Failed"), "ABC went wrong")
    '           is converted to:
    '           <Current Class Name>
    '           .<Current Subroutine>
    '           ABC went wrong
    '           <Current Class Name>
    '           .<Current Subroutine>
    '           Xyz Failed
    '
    ' USAGE 3   Return BaseErrorMessage object to calling process. Calling process can add additional error messages before returning.
    '           Obj.SetError("Method was called but didn't work or return the right results")
    '           Return Msg
    '
    Public Class BaseErrorMessage

        Private m_sErrorMessage As String = String.Empty

        ''' <summary>
        ''' Error message, if there is one.
        ''' </summary>
        Public ReadOnly Property ErrorMessage() As String
            Get
                Return m_sErrorMessage
            End Get
        End Property

        ''' <summary>
        ''' True if there is an error message, false otherwise.
        ''' </summary>
        Public ReadOnly Property HasAnError() As Boolean
            Get
                ' True after any SetError, even one with an empty message, because the class and
                ' method lines are always written.
                Return (m_sErrorMessage.Length <> 0)
            End Get
        End Property

        '
        ' ERROR METHODS
        '
        Public Overloads Sub SetError(ByVal Message As String)
            SetError(Nothing, Nothing, Message, Nothing)
        End Sub
        Public Overloads Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
            SetError(Nothing, Nothing, Message, Args)
        End Sub
        Public Overloads Sub SetError(ByVal CurrentException As Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
            SetError(Nothing, CurrentException, Message, Args)
        End Sub
        Public Overloads Sub SetError(ByVal oSubError As BaseErrorMessage, ByVal Message As String, ByVal ParamArray Args() As Object)
            SetError(oSubError, Nothing, Message, Args)
        End Sub

        ''' <summary>
        ''' Frame 2 is the reporting caller only when this overload is entered through one of the
        ''' shorter overloads. Calling this overload directly puts the caller's caller at frame 2.
        ''' </summary>
        Public Overloads Sub SetError(ByVal oSubError As BaseErrorMessage, ByVal CurrentException As Exception, ByVal Message As String, ByVal ParamArray Args() As Object)

            ' Get the creator of this object assuming that the routine calling this
            ' is the creator and uses it to report the error. Go up two frames because
            ' the first frame is the current subroutine and the second is the SetError
            ' method of this object. The parent frame is at index 2.

            Dim oStack As New System.Diagnostics.StackFrame(2)
            ' The class line is written only by the first SetError, so it names the first
            ' reporting class. Calls from methods A then B give "Class: X", "Method: A", message
            ' A, "Method: B", message B. ClearError empties the text, so the next SetError writes
            ' a fresh class line.
            If m_sErrorMessage = String.Empty Then
                m_sErrorMessage = "Class: " & oStack.GetMethod.ReflectedType.FullName
            End If

            m_sErrorMessage &= ControlChars.CrLf & "Method: " & oStack.GetMethod.Name

            ' Add error message, but format it with args only if there are args.
            If Args IsNot Nothing Then
                If Args.Length = 0 Then
                    m_sErrorMessage &= ControlChars.CrLf & Message
                Else
                    m_sErrorMessage &= ControlChars.CrLf & String.Format(Message, Args)
                End If
            Else
                m_sErrorMessage &= ControlChars.CrLf & Message
            End If

            If CurrentException IsNot Nothing Then
                m_sErrorMessage &= ControlChars.CrLf & CurrentException.Message
            End If

            ' The sub error text goes after this level's own lines, so the outermost context reads
            ' first and nested errors follow below it. An empty sub error adds nothing.
            If oSubError IsNot Nothing AndAlso oSubError.ErrorMessage <> String.Empty Then
                m_sErrorMessage &= ControlChars.CrLf & oSubError.ErrorMessage
            End If

        End Sub

        Public Sub ClearError()
            m_sErrorMessage = String.Empty
        End Sub

        ''' <summary>
        ''' Writes through Act's Trace with the Application category. The entry type only picks the
        ''' trace level, and types other than Information, Error and Warning are written as Verbose.
        ''' Exceptions are swallowed so logging never fails the caller.
        ''' </summary>
        Public Sub WriteErrorToEventLog(ByVal appName As String, ByVal eltType As System.Diagnostics.EventLogEntryType)
            Dim sMessage As String = appName & ControlChars.CrLf & m_sErrorMessage
            Try
                Select Case eltType
                    Case EventLogEntryType.Information
                        Trace.WriteLine(sMessage, TraceCategory.Application, TraceLevel.Info)

                    Case EventLogEntryType.Error
                        Trace.WriteLine(sMessage, TraceCategory.Application, TraceLevel.Error)

                    Case EventLogEntryType.Warning
                        Trace.WriteLine(sMessage, TraceCategory.Application, TraceLevel.Warning)

                    Case Else
                        Trace.WriteLine(sMessage, TraceCategory.Application, TraceLevel.Verbose)
                End Select
            Catch ex As Exception
                ' do nothing if an exception in the app's access of the event log occurs
            End Try
        End Sub

    End Class

End Namespace
