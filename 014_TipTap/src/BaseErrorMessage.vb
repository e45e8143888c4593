''' <summary>
''' Collects error messages into one growing text, shows them, and writes a log of what the
''' inheriting manager did (TipTapLog.txt in the temp folder, while TAPI logging is on).
''' </summary>
Public Class BaseErrorMessage

    ''' <summary>
    ''' The collected text; empty means no error, which HasAnError tests, and it only grows until
    ''' ClearError.
    ''' </summary>
    Private m_sErrorMessage As String = String.Empty
    ''' <summary>
    ''' Shared by all instances, so every inheriting manager writes into the same file, its lines
    ''' told apart by the type name.
    ''' </summary>
    Private Shared ReadOnly s_sLogFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "TipTapLog.txt")

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_sErrorMessage
        End Get
    End Property

    Public ReadOnly Property HasAnError() As Boolean
        Get
            Return m_sErrorMessage.Length <> 0
        End Get
    End Property

    Public Sub SetError(ByVal Message As String)
        ' Every overload ends in the full SetError below, passing Nothing for the parts it lacks.
        SetError(Nothing, Nothing, Message, Nothing)
    End Sub

    Public Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, Nothing, Message, Args)
    End Sub

    Public Sub SetError(ByVal CurrentException As System.Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, CurrentException, Message, Args)
    End Sub

    Public Sub SetError(ByVal oSubError As BaseErrorMessage, ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(oSubError, Nothing, Message, Args)
    End Sub

    Public Sub SetError(ByVal oSubError As BaseErrorMessage, ByVal CurrentException As System.Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        ' Earlier errors are kept: a new one starts on its own line.
        If m_sErrorMessage <> String.Empty Then m_sErrorMessage &= vbNewLine

        ' An empty Args array leaves braces in a plain message as they are.
        If Args Is Nothing OrElse Args.Length = 0 Then
            m_sErrorMessage &= Message
        Else
            m_sErrorMessage &= String.Format(Message, Args)
        End If

        ' The exception's text follows on the same line as the message.
        If CurrentException IsNot Nothing Then m_sErrorMessage &= " " & CurrentException.Message

        If oSubError IsNot Nothing AndAlso oSubError.ErrorMessage <> String.Empty Then
            ' A sub-error's whole collected text comes after a blank line, so nested failures read
            ' top to bottom.
            m_sErrorMessage &= vbNewLine & vbNewLine & oSubError.ErrorMessage
        End If
        ' Passed as an argument, so braces inside the text are not read as format items; the whole
        ' collected text is logged each time.
        LogMessage("Error: {0}", m_sErrorMessage)
    End Sub

    Public Sub ClearError()
        m_sErrorMessage = String.Empty
    End Sub

    Public Sub ShowError()
        ShowError(String.Empty)
    End Sub

    Public Sub ShowError(ByVal Button As MsgBoxStyle, Optional ByVal Title As String = Nothing)
        ShowError(String.Empty, Button, Title)
    End Sub

    Public Sub ShowError(ByVal Message As String, Optional ByVal Button As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = Nothing)
        Dim sMessageText As String = m_sErrorMessage
        ' A given Message heads the collected errors on its own line; without one only the errors
        ' show.
        If Not String.IsNullOrEmpty(Message) Then sMessageText = Message & vbNewLine & m_sErrorMessage
        MsgBox(sMessageText, Button, If(String.IsNullOrEmpty(Title), GlobalRes.ProductDisplayName, Title))
    End Sub

    ''' <summary>Appends a line to the log while TAPI logging is configured; a failing write is dropped.</summary>
    Public Sub LogMessage(ByVal Message As String, ByVal ParamArray Args() As Object)
        ' Checked before formatting, so nothing is done while the configuration is not yet loaded
        ' or logging is off.
        If g_Configuration Is Nothing OrElse Not g_Configuration.Tapi.EnableLogging Then Exit Sub
        Try
            If Args IsNot Nothing AndAlso Args.Length > 0 Then Message = String.Format(Message, Args)
            ' One line per call: local time as yyyy-MM-dd HH:mm:ss, the runtime type name of the
            ' inheriting class, then the message.
            System.IO.File.AppendAllText(s_sLogFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}{3}", Now, Me.GetType.Name, Message, vbNewLine))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Starts a new log.</summary>
    Public Sub ClearLog()
        If g_Configuration Is Nothing OrElse Not g_Configuration.Tapi.EnableLogging Then Exit Sub
        Try
            System.IO.File.Delete(s_sLogFile)
        Catch ex As Exception
        End Try
    End Sub

End Class
