' Gives a derived object one growing error text that callers read through ErrorMessage and
' HasAnError. SetError appends a formatted message, optionally followed by an exception message,
' the calling method's name and a sub-object's own error text. Derived classes call ClearError to
' reset the text. ShowError displays the text in a message box.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Reflection

Public MustInherit Class BaseErrorHandling

    ''' <summary>
    ''' An empty string means no error. The field is never Nothing, so the Length check in
    ''' HasAnError cannot throw.
    ''' </summary>
    Private m_sErrorMessage As String = String.Empty

    <ComponentModel.Browsable(False)>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_sErrorMessage
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public ReadOnly Property HasAnError() As Boolean
        Get
            Return (m_sErrorMessage.Length <> 0)
        End Get
    End Property

    <ComVisible(False)>
    Public Sub SetError(ByVal Message As String)
        SetError(Nothing, Nothing, Message, Nothing)
    End Sub
    <ComVisible(False)>
    Public Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, Nothing, Message, Args)
    End Sub
    <ComVisible(False)>
    Public Sub SetError(ByVal CurrentException As Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, CurrentException, Message, Args)
    End Sub
    <ComVisible(False)>
    Public Sub SetError(ByVal oSubError As BaseErrorHandling, ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(oSubError, Nothing, Message, Args)
    End Sub
    <ComVisible(False)>
    Public Sub SetError(ByVal oSubError As BaseErrorHandling, ByVal CurrentException As Exception, ByVal Message As String, ByVal ParamArray Args() As Object)
        ' Frame 0 is this overload and frame 1 is the short overload that forwarded here, so frame
        ' 2 names that overload's caller. A direct call to this overload names one level further
        ' up the stack.
        Dim oFrame As New System.Diagnostics.StackFrame(2) 'Access method, that called MyClass.SetError
        Dim sSource As String = String.Format("({0}: {1}.{2})", ResIECom.txtSource, oFrame.GetMethod.ReflectedType.Name, oFrame.GetMethod.Name)
        ' Messages accumulate, each on a new line, until ClearError runs, so nested helpers can
        ' leave a chain of entries.
        If m_sErrorMessage <> String.Empty Then
            m_sErrorMessage &= vbNewLine
        End If
        ' When Args is Nothing or empty, the message is appended literally and its braces are not
        ' parsed. Otherwise String.Format fills the placeholders, so "Field {0}" with "Name"
        ' becomes "Field Name".
        If Not Args Is Nothing Then
            If Args.Length = 0 Then
                m_sErrorMessage &= Message
            Else
                m_sErrorMessage &= String.Format(Message, Args)
            End If
        Else
            m_sErrorMessage &= Message
        End If
        If Not CurrentException Is Nothing Then
            m_sErrorMessage &= " " & CurrentException.Message
        End If
        m_sErrorMessage &= vbNewLine & sSource
        ' The sub-object's error text is appended after a blank line, keeping nested detail below
        ' this object's own entry.
        If Not oSubError Is Nothing Then
            If oSubError.ErrorMessage <> String.Empty Then
                m_sErrorMessage &= vbNewLine & vbNewLine & oSubError.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Protected, so only derived classes reset the text; they typically do it at the start of each
    ''' operation.
    ''' </summary>
    Protected Sub ClearError()
        m_sErrorMessage = String.Empty
    End Sub

    Public Sub ShowError()
        ShowError(MsgBoxStyle.Exclamation)
    End Sub

    <ComVisible(False)>
    Public Sub ShowError(ByVal Button As MsgBoxStyle, Optional ByVal Title As String = Nothing)
        ShowError(String.Empty, Button, Title)
    End Sub

    <ComVisible(False)>
    Public Sub ShowError(ByVal Message As String, Optional ByVal Button As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = Nothing)
        Dim sFullMessage As String = String.Empty
        Dim sTitle As String = String.Empty
        sFullMessage = m_sErrorMessage
        If Not String.IsNullOrEmpty(Message) Then
            sFullMessage = Message & vbNewLine & m_sErrorMessage
        End If
        If String.IsNullOrEmpty(Title) Then
            sTitle = Assembly.GetExecutingAssembly.GetName.Name
        Else
            sTitle = Title
        End If
        MsgBox(sFullMessage, Button, sTitle)
    End Sub
End Class
