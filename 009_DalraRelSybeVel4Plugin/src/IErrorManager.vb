''' <summary>
''' Interface that declares functions to manage errors
''' </summary>
Public Interface IErrorManager

    ''' <summary>
    ''' Errormessage as string
    ''' </summary>
    ReadOnly Property ErrorMessage() As String

    ''' <summary>
    ''' Errorheader (context) as string
    ''' </summary>
    ReadOnly Property ErrorHeader() As String

    ''' <summary>
    ''' Errortext as string
    ''' </summary>
    ReadOnly Property ErrorText() As String

    ''' <summary>
    ''' Array of errormessages
    ''' </summary>
    ReadOnly Property ErrorArray() As String()

    ''' <summary>
    ''' True if an error exists
    ''' </summary>
    ReadOnly Property HasAnError() As Boolean


    ''' <summary>
    ''' Set a Errormessage
    ''' </summary>
    Sub SetError(ByVal Message As String)

    ''' <summary>
    ''' Clear Error
    ''' </summary>
    Sub ClearError()

End Interface
