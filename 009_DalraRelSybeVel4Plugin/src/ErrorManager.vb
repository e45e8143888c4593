''' <summary>
''' Realisierung der IErrorManager-Schnittstelle.
''' </summary>
Public Class ErrorManager
    Implements IErrorManager

    ''' <summary>Enthält den Kopf der Fehlermeldung, welche sich nicht ändert.</summary>
    Private _sErrorHeader As String
    ''' <summary>Enthält die Fehlermeldung.</summary>
    Private _sErrorMessage As String
    ''' <summary>Enthält das Fehlerarray.</summary>
    Private _sErrorArray As System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' The header is fixed for the lifetime of the manager; ClearError resets only the messages.
    ''' </summary>
    Public Sub New(ByVal sErrorHeader As String)
        Try
            _sErrorHeader = sErrorHeader
            _sErrorMessage = String.Empty
            _sErrorArray = New System.Collections.Generic.List(Of String)

        Catch ex As Exception
            MsgBox("Fehler in ErrorManager.New()" + ControlChars.CrLf + ControlChars.CrLf + ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Liefert die Fehlermeldung samt Kopf.
    ''' </summary>
    ''' <returns>Den kompletten Fehlertext.</returns>
    Public ReadOnly Property ErrorMessage() As String Implements IErrorManager.ErrorMessage
        Get
            ' The header is followed by CrLf and then the collected text, which itself starts with
            ' CrLf. With header "H" and errors "a" and "b" the result is H, an empty line, a, b,
            ' each on its own line.
            Return _sErrorHeader + ControlChars.CrLf + _sErrorMessage
        End Get
    End Property
    Public ReadOnly Property ErrorHeader() As String Implements IErrorManager.ErrorHeader
        Get
            Return _sErrorHeader
        End Get
    End Property
    ''' <summary>
    ''' Liefert den Fehlertext ohne den Kopf.
    ''' </summary>
    ''' <returns>Den kompletten Fehlertext.</returns>
    Public ReadOnly Property ErrorText() As String Implements IErrorManager.ErrorText
        Get
            Return _sErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' Liefert das Fehlerarray.
    ''' </summary>
    ''' <returns>Das Fehlerarray.</returns>
    Public ReadOnly Property ErrorArray() As String() Implements IErrorManager.ErrorArray
        Get
            ' ToArray hands out a new array, so callers cannot change the stored list through it.
            Return _sErrorArray.ToArray
        End Get
    End Property
    ''' <summary>
    ''' Prüft, ob ein Fehler vorliegt.
    ''' </summary>
    ''' <returns>Das Resultat.</returns>
    Public ReadOnly Property HasAnError() As Boolean Implements IErrorManager.HasAnError
        Get
            ' This checks the joined text, not the list. Even SetError with an empty message makes
            ' it True, because the CrLf separator is still added.
            If _sErrorMessage.Length = 0 Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Fügt einen neuen Fehlertext hinzu.
    ''' </summary>
    ''' <param name="Message">Der zusätzliche Fehlertext.</param>
    Public Sub SetError(ByVal Message As String) Implements IErrorManager.SetError
        Try
            ' Every message is prefixed with CrLf, so ErrorText begins with a line break once any
            ' error has been set.
            _sErrorMessage &= ControlChars.CrLf & Message
            _sErrorArray.Add(Message)
        Catch ex As Exception
            MsgBox("Fehler in ErrorManager.SetError()" + ControlChars.CrLf + ControlChars.CrLf + ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Leert die Fehlermeldung.
    ''' </summary>
    Public Sub ClearError() Implements IErrorManager.ClearError
        Try
            _sErrorMessage = String.Empty
            ' Text and list are cleared together so that ErrorText and ErrorArray stay consistent.
            _sErrorArray.Clear()
        Catch ex As Exception
            MsgBox("Fehler in ErrorManager.ClearError()" + ControlChars.CrLf + ControlChars.CrLf + ex.ToString())
        End Try
    End Sub
End Class
