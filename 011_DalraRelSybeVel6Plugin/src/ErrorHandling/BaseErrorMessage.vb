' Collects error text for one object across calls and hands it to a message box or to trace
' output. Every SetError overload funnels into the five-argument form. That form appends an entry
' tagged with the calling method, an optional exception message and an optional nested error's
' text. ShowError and WriteErrorToEventLog only read the accumulated text. ClearError is the only
' member that empties it, so entries pile up until it is called.
Option Explicit On
Option Strict On

Imports DalraRel.SybeVel6.Plugin.Entity
Imports Act.Shared.Diagnostics

Namespace ErrorHandling
Public Class BaseErrorMessage

#Region " Members "

    ''' <summary>
    ''' Accumulated error text, where empty means no error. A completed SetError call always leaves
    ''' it non-empty because the caller tag is appended unconditionally.
    ''' </summary>
    Private m_sErrorMessage As String = String.Empty

#End Region

#Region " Properties "

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property [ErrorMessage]() As String
        Get
            Return m_sErrorMessage
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property [HasAnError]() As Boolean
        Get
            Return m_sErrorMessage.Length <> 0
        End Get
    End Property

#End Region

#Region " SetError "

    Public Sub [SetError](ByVal Message As String)
        SetError(Nothing, Nothing, Message, Nothing)
    End Sub
    Public Sub [SetError](ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, Nothing, Message, Args)
    End Sub

    Public Sub [SetError](ByVal CurrentException As System.Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, CurrentException, Message, Args)
    End Sub
    Public Sub [SetError](ByVal oSubError As BaseErrorMessage, ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(oSubError, Nothing, Message, Args)
    End Sub

    ''' <summary>
    ''' Each entry has this layout: a line break if earlier text exists, the message, a space and
    ''' the exception message, a line break and the caller tag, then a blank line and the
    ''' sub-error's text. Example: on empty state, SetError("Load {0} failed", "X") yields "Load X
    ''' failed", a line break, then "(" + txtSource + ": Caller.Method)".
    ''' </summary>
    Public Sub [SetError](ByVal oSubError As BaseErrorMessage, ByVal CurrentException As System.Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        ' Frame 0 is this method and frame 1 its caller, so frame 2 is one level further out. When
        ' this method is entered through a shorter overload, that frame is the code which called
        ' the overload.
        Dim oFrame As New System.Diagnostics.StackFrame(2)
        Dim fullName As String = String.Format("({0}: {1}.{2})", ResSybeVel.txtSource, oFrame.GetMethod().ReflectedType.Name, oFrame.GetMethod().Name)

        If m_sErrorMessage <> String.Empty Then
            m_sErrorMessage += vbNewLine
        End If

        ' A Nothing or empty argument array leaves Message unformatted, so any braces in it are
        ' kept as written rather than read as placeholders.
        If Not (Args Is Nothing) Then
            If Args.Length = 0 Then
                m_sErrorMessage += Message
            Else
                m_sErrorMessage += String.Format(Message, Args)
            End If
        Else
            m_sErrorMessage += Message
        End If

        If Not CurrentException Is Nothing Then
            m_sErrorMessage += " " + CurrentException.Message
        End If

        m_sErrorMessage += vbNewLine + fullName

        ' A sub-error with no text adds nothing, not even the blank line.
        If Not (oSubError Is Nothing) Then
            If Not (oSubError.ErrorMessage = String.Empty) Then
                m_sErrorMessage += vbNewLine + vbNewLine + oSubError.ErrorMessage
            End If
        End If
    End Sub

#End Region

#Region " ClearError "

    Public Sub [ClearError]()
        m_sErrorMessage = String.Empty
    End Sub

#End Region

#Region " ShowError "

    Public Sub [ShowError](ByVal Button As MsgBoxStyle, Optional ByVal Title As String = Nothing)
        ShowError(String.Empty, Button, Title)
    End Sub

    ''' <summary>
    ''' The caller's own Message goes on a line above the stored text, which is left unchanged. The
    ''' title falls back to MSGlobal.ProductDisplayName.
    ''' </summary>
    Public Sub [ShowError](ByVal Message As String, Optional ByVal Button As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = Nothing)
        Dim sMessageText As String = String.Empty
        Dim sMessageTitle As String = String.Empty

        sMessageText = m_sErrorMessage
        If Not String.IsNullOrEmpty(Message) Then
            sMessageText = Message + vbNewLine + m_sErrorMessage
        End If

        If String.IsNullOrEmpty(Title) Then
            sMessageTitle = MSGlobal.ProductDisplayName
        Else
            sMessageTitle = Title
        End If

        MsgBox(sMessageText, Button, sMessageTitle)
    End Sub

#End Region

#Region " WriteErrorToEventLog "

    Public Sub [WriteErrorToEventLog](ByVal appName As String, ByVal eltType As System.Diagnostics.EventLogEntryType)
        Dim sEntry As String = appName + vbNewLine + m_sErrorMessage
        Try
            ' Maps the entry type to a trace level, and any other entry type is written at
            ' Verbose. Exceptions from tracing are caught here so they do not reach the caller.
            Select Case eltType
                Case EventLogEntryType.Information
                    Trace.WriteLine(sEntry, TraceCategory.Error, TraceLevel.Info)
                Case EventLogEntryType.Error
                    Trace.WriteLine(sEntry, TraceCategory.Error, TraceLevel.Error)
                Case EventLogEntryType.Warning
                    Trace.WriteLine(sEntry, TraceCategory.Error, TraceLevel.Warning)
                Case Else
                    Trace.WriteLine(sEntry, TraceCategory.Error, TraceLevel.Verbose)
            End Select
        Catch ex As Exception
            ' NOP
        End Try
    End Sub

#End Region

End Class
End Namespace
