''' <summary>
''' Collects the error messages of one ribbon command and shows them in one message box; LogMessage
''' traces what the add-in does.
''' </summary>
Public Class ErrorManager

    ''' <summary>
    ''' Holds the collected messages, one per line; an empty string means no error. Messages pile up
    ''' until ClearError, so a command should clear before it starts collecting.
    ''' </summary>
    Private m_sErrorMessage As String = String.Empty

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_sErrorMessage
        End Get
    End Property

    Public ReadOnly Property HasAnError() As Boolean
        Get
            ' A SetError call with an empty message and no exception leaves the text empty when
            ' nothing came before, so this stays False.
            Return m_sErrorMessage.Length <> 0
        End Get
    End Property

    Public Sub SetError(ByVal Message As String)
        SetError(Nothing, Message)
    End Sub

    Public Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, Message, Args)
    End Sub

    Public Sub SetError(ByVal CurrentException As System.Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        ' Every message after the first starts on a new line. For example, SetError("A") and then
        ' SetError("B {0}", 2) give "A", a line break, and "B 2".
        If m_sErrorMessage <> String.Empty Then
            m_sErrorMessage += vbNewLine
        End If
        ' Without arguments the message is added as it is, so braces in it never reach
        ' String.Format.
        If Args Is Nothing OrElse Args.Length = 0 Then
            m_sErrorMessage += Message
        Else
            m_sErrorMessage += String.Format(Message, Args)
        End If
        If CurrentException IsNot Nothing Then
            m_sErrorMessage += " " + CurrentException.Message
        End If
    End Sub

    Public Sub ClearError()
        m_sErrorMessage = String.Empty
    End Sub

    Public Sub ShowError(ByVal Button As MsgBoxStyle)
        MsgBox(m_sErrorMessage, Button, AddInRes.constProductName)
    End Sub

    Public Sub LogMessage(ByVal Message As String, ByVal ParamArray Args() As Object)
        ' Without arguments the message is written unformatted. The product name is the trace
        ' category.
        Trace.WriteLine(If(Args.Length = 0, Message, String.Format(Message, Args)), AddInRes.constProductName)
    End Sub

End Class
