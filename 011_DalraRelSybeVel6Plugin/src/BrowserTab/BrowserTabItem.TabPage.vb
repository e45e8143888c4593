Namespace BrowserTab
    Partial Public Class BrowserTabItem
        ' Calls on the item's tab page, run on the thread that owns the page (the refresh timer
        ' calls from another thread).

        Private Sub TabPage_KillBrowser()
            ' With no tab page the call does nothing.
            If _TabPage Is Nothing Then Return
            If _TabPage.InvokeRequired Then
                ' Invoke waits until the page's own thread has run the call, so the browser is
                ' already killed when this returns.
                _TabPage.Invoke(New MethodInvoker(AddressOf _TabPage.KillBrowser))
            Else
                _TabPage.KillBrowser()
            End If
        End Sub

        Private Sub TabPage_RefreshBrowser(ByVal refreshType As Integer)
            If _TabPage Is Nothing Then Return
            If _TabPage.InvokeRequired Then
                ' The refresh type travels through Invoke's argument array to the delegate.
                _TabPage.Invoke(New Action(Of Integer)(AddressOf _TabPage.RefreshBrowser), refreshType)
            Else
                _TabPage.RefreshBrowser(refreshType)
            End If
        End Sub

        Private Sub TabPage_displayError(ByVal sTitle As String, ByVal sError As String, ByVal sText() As String)
            If _TabPage Is Nothing Then Return
            If _TabPage.InvokeRequired Then
                ' The three values go to the delegate as three arguments; the string array arrives
                ' as one argument.
                _TabPage.Invoke(New Action(Of String, String, String())(AddressOf _TabPage.displayError), sTitle, sError, sText)
            Else
                _TabPage.displayError(sTitle, sError, sText)
            End If
        End Sub
    End Class
End Namespace
