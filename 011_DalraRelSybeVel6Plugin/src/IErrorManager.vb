''' <summary>
''' Interface to access the error manager functionality
''' </summary>
Public Interface IErrorManager
    ReadOnly Property ErrorMessage() As String
    ReadOnly Property ErrorHeader() As String
    ReadOnly Property ErrorText() As String
    ReadOnly Property ErrorArray() As String()
    ReadOnly Property HasAnError() As Boolean

    Sub SetError(ByVal Message As String)

    Sub ClearError()
    ''' <summary>
    ''' Overload with no message argument; only the button style and the title are passed.
    ''' </summary>
    Sub ShowError(ByVal Button As MsgBoxStyle, ByVal Title As String)
    ''' <summary>
    ''' Overload that takes the message itself; when omitted, Button defaults to MsgBoxStyle.OkOnly
    ''' and Title to Nothing.
    ''' </summary>
    Sub ShowError(ByVal Message As String, Optional ByVal Button As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = Nothing)

End Interface
