' Gathers error messages for one owner under a fixed header. It keeps both a line-joined text and
' a list of the individual messages, and SetError and ClearError keep the two in step.
' ErrorMessage and ShowError add a footer that pairs the txtSource resource text with the header.
Option Explicit On
Option Strict On

Public Class ErrorManager
    Implements IErrorManager

    Private _sErrorHeader As String
    ''' <summary>
    ''' Every entry is prefixed with a line break, so the text starts with one. After SetError("A")
    ''' and SetError("B") it is a break, A, a break, B, while ErrorArray holds {"A", "B"}.
    ''' </summary>
    Private _sErrorMessage As String
    Private _sErrorArray As List(Of String)

    Public Sub New(ByVal sErrorHeader As String)
        Try
            _sErrorHeader = sErrorHeader
            _sErrorMessage = String.Empty
            _sErrorArray = New List(Of String)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public ReadOnly Property ErrorMessage() As String Implements IErrorManager.ErrorMessage
        Get
            ' The footer is added even when no error is set, so this text is never empty; use
            ' HasAnError to test for errors.
            Return _sErrorMessage + vbNewLine + String.Format("({0}: {1})", ResSybeVel.txtSource, _sErrorHeader)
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
            ' ToArray builds a new array, so callers cannot change the stored list through it.
            Return _sErrorArray.ToArray()
        End Get
    End Property

    Public ReadOnly Property [HasAnError]() As Boolean Implements IErrorManager.HasAnError
        Get
            ' True after any SetError, even one with an empty message, because of the leading line
            ' break.
            Return (_sErrorMessage.Length <> 0)
        End Get
    End Property

    Public Sub [SetError](ByVal Message As String) Implements IErrorManager.SetError
        Try
            _sErrorMessage += vbNewLine + Message
            _sErrorArray.Add(Message)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub [ClearError]() Implements IErrorManager.ClearError
        Try
            _sErrorMessage = String.Empty
            _sErrorArray.Clear()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub [ShowError](ByVal Button As MsgBoxStyle, ByVal Title As String) Implements IErrorManager.ShowError
        Me.ShowError(String.Empty, Button, Title)
    End Sub

    ''' <summary>
    ''' Unlike ErrorText, the shown text includes the header footer. The title defaults to
    ''' MSGlobal.ProductDisplayName.
    ''' </summary>
    Public Sub [ShowError](ByVal Message As String, Optional ByVal Button As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = Nothing) Implements IErrorManager.ShowError
        Dim sMessageText As String = String.Empty
        Dim sMessageTitle As String = String.Empty

        sMessageText = Me.ErrorMessage
        If Not String.IsNullOrEmpty(Message) Then
            sMessageText = Message + vbNewLine + sMessageText
        End If

        If String.IsNullOrEmpty(Title) Then
            sMessageTitle = MSGlobal.ProductDisplayName
        Else
            sMessageTitle = Title
        End If

        MsgBox(sMessageText, Button, sMessageTitle)
    End Sub

End Class
