''' <summary>
''' Collects error texts for one object under a header fixed at construction. Each SetError appends
''' a newline plus the message to one running string and also adds the bare message to a list, so
''' ErrorText always starts with a newline and ErrorArray holds one entry per call. HasAnError looks
''' only at the running string, so even SetError("") makes it true. ErrorMessage joins header and
''' text with CrLf. ClearError empties both the string and the list but keeps the header. Exceptions
''' inside these methods open a message box instead of reaching the caller.
''' </summary>
Public Class ErrorManager
    Implements IErrorManager

    Private _sErrorHeader As String
    Private _sErrorMessage As String
    Private _sErrorArray As List(Of String)

    Public Sub New(ByVal sErrorHeader As String)
        Try
            _sErrorHeader = sErrorHeader
            _sErrorMessage = String.Empty
            _sErrorArray = New List(Of String)
        Catch ex As Exception
            MsgBox("Fehler in ErrorManager.New()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub

    Public ReadOnly Property ErrorMessage() As String Implements IErrorManager.ErrorMessage
        Get
            Return _sErrorHeader & vbCrLf & _sErrorMessage
        End Get
    End Property

    Public ReadOnly Property ErrorHeader() As String Implements IErrorManager.ErrorHeader
        Get
            Return _sErrorHeader
        End Get
    End Property

    Public ReadOnly Property ErrorText() As String Implements IErrorManager.ErrorText
        Get
            Return _sErrorMessage
        End Get
    End Property

    Public ReadOnly Property ErrorArray() As String() Implements IErrorManager.ErrorArray
        Get
            Return _sErrorArray.ToArray
        End Get
    End Property

    Public ReadOnly Property HasAnError() As Boolean Implements IErrorManager.HasAnError
        Get
            Return (_sErrorMessage.Length <> 0)
        End Get
    End Property

    Public Sub SetError(ByVal Message As String) Implements IErrorManager.SetError
        Try
            _sErrorMessage &= ControlChars.NewLine & Message
            _sErrorArray.Add(Message)
        Catch ex As Exception
            MsgBox("Fehler in ErrorManager.SetError()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub

    Public Sub ClearError() Implements IErrorManager.ClearError
        Try
            _sErrorMessage = String.Empty
            _sErrorArray.Clear()
        Catch ex As Exception
            MsgBox("Fehler in ErrorManager.ClearError()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub

End Class
