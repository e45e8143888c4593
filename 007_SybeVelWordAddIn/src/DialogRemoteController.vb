''' <summary>
''' Finds a dialog that another window (Word's main window) shows and works it as a user would: clears
''' and types into its edit control and presses Enter or Escape. Called from a timer thread, it does all
''' its work on the dialog's own thread.
''' </summary>
Public Class DialogRemoteController

    Private m_oDialog As Form
    Private m_oEdit As Control

    ''' <summary>The open dialog whose title holds sDialogTitlePart, owned by a window of class
    ''' sWindowClass whose title holds sWindowTitlePart.</summary>
    Public Function TryFindDialog(ByVal sWindowClass As String, ByVal sWindowTitlePart As String, ByVal sDialogTitlePart As String) As Boolean
        m_oDialog = Nothing
        m_oEdit = Nothing
        For Each oForm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
            Dim oOwner As Form = oForm.Owner
            If oOwner IsNot Nothing AndAlso oOwner.Name = sWindowClass AndAlso oOwner.Text.Contains(sWindowTitlePart) AndAlso oForm.Text.Contains(sDialogTitlePart) Then
                m_oDialog = oForm
                Exit For
            End If
        Next
        Return m_oDialog IsNot Nothing
    End Function

    ''' <summary>The dialog's control of that (window class) name.</summary>
    Public Function TryFindControl(ByVal sControlClass As String) As Boolean
        m_oEdit = Nothing
        If m_oDialog Is Nothing Then Return False
        m_oEdit = m_oDialog.Controls.Find(sControlClass, True).FirstOrDefault()
        Return m_oEdit IsNot Nothing
    End Function

    Public ReadOnly Property DialogIsVisible() As Boolean
        Get
            Return m_oDialog IsNot Nothing AndAlso m_oDialog.Visible
        End Get
    End Property

    Public Sub ClearEditControl()
        OnDialog(Sub() m_oEdit.Text = String.Empty)
    End Sub

    Public Sub SendCharsToEditControl(ByVal sText As String, ByVal iDelayBetweenChars As Integer)
        For Each c As Char In sText
            OnDialog(Sub() m_oEdit.Text &= c)
            System.Threading.Thread.Sleep(iDelayBetweenChars)
        Next
    End Sub

    ''' <summary>Enter presses the dialog's default button, Escape its cancel button.</summary>
    Public Sub SendKeyToDialog(ByVal key As ConsoleKey)
        Select Case key
            Case ConsoleKey.Enter
                OnDialog(Sub() m_oDialog.AcceptButton?.PerformClick())
            Case ConsoleKey.Escape
                OnDialog(Sub() m_oDialog.CancelButton?.PerformClick())
        End Select
    End Sub

    Private Sub OnDialog(ByVal action As Action)
        If m_oDialog Is Nothing OrElse m_oDialog.IsDisposed Then Return
        If m_oDialog.InvokeRequired Then
            m_oDialog.Invoke(action)
        Else
            action()
        End If
    End Sub

End Class
