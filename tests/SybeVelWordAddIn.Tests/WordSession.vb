Imports Word = Microsoft.Office.Interop.Word

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Word (the stand-in) with the add-in and its ribbon loaded, as the example does it, and a user who
''' answers the dialogs a click opens: message boxes are read and closed, other dialogs go to a reaction.
''' </summary>
Friend Class WordSession
    Implements IDisposable

    Public ReadOnly App As New Word.Application
    Public ReadOnly Ribbon As SybeVel.Word.AddIn.RibbonAddIns
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p007-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New(Optional ByVal hostAddIn As Boolean = True)
        If hostAddIn Then WordExample.WordExample.LoadHostAddIn(App)
        App.Visible = True
        Dim oAddIn As New SybeVel.Word.AddIn.AOWAddIn(New Microsoft.Office.Tools.Word.Factory, App)
        Ribbon = CType(oAddIn.GetRibbons().Single(), SybeVel.Word.AddIn.RibbonAddIns)
        App.ShowRibbon(Ribbon)
        Ribbon.PerformLoad()
    End Sub

    ''' <summary>Clicks the button as the user does and answers what opens: reaction gets each other
    ''' dialog and returns True once it is done with it. Fails if a dialog is left open.</summary>
    Public Sub Click(ByVal button As Microsoft.Office.Tools.Ribbon.RibbonButton, Optional ByVal reaction As Func(Of Form, Boolean) = Nothing)
        Dim bDone As Boolean = False
        Dim oLeftOpen As New List(Of String)
        Dim oUser As New Threading.Thread(
            Sub()
                Dim oHandled As New HashSet(Of Form)
                Dim dEnd As Date = Date.Now.AddSeconds(20)
                While Not bDone
                    Threading.Thread.Sleep(50)
                    For Each oForm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                        If oForm Is App.Window OrElse oHandled.Contains(oForm) OrElse Not oForm.Visible Then Continue For
                        Dim oField As Reflection.FieldInfo = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        If oField IsNot Nothing Then
                            SyncLock Messages
                                Messages.Add(CStr(oField.GetValue(oForm)))
                            End SyncLock
                            oHandled.Add(oForm)
                            oForm.Invoke(New MethodInvoker(AddressOf oForm.Close))
                        ElseIf Date.Now > dEnd OrElse reaction Is Nothing OrElse reaction(oForm) Then
                            If Date.Now > dEnd OrElse reaction Is Nothing Then
                                oLeftOpen.Add(oForm.Text)
                                oForm.Invoke(New MethodInvoker(AddressOf oForm.Close))
                            End If
                            oHandled.Add(oForm)
                        End If
                    Next
                End While
            End Sub) With {.IsBackground = True}
        oUser.Start()
        Try
            button.PerformClick()
            Application.DoEvents()
        Finally
            bDone = True
            oUser.Join()
        End Try
        Assert.Empty(oLeftOpen)
    End Sub

    ''' <summary>Presses the dialog's default button, as the user clicking Save/OK.</summary>
    Public Shared Sub PressAccept(ByVal dialog As Form)
        dialog.Invoke(New MethodInvoker(Sub() dialog.AcceptButton.PerformClick()))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ribbon.PerformClose()
        App.Window.Dispose()
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
