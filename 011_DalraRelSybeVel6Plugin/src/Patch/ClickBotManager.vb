Namespace Patch
    ''' <summary>
    ''' Watches for the host's dialogs while running: each patch names the text (and class) a
    ''' window's title begins with, found among the desktop's windows with ACTUI.WindowSearch. When
    ''' such a window appears, the ACTPlus patch and the control patch of that name are requested
    ''' from the patch manager, once per window.
    ''' </summary>
    Public Class ClickBotManager
        Inherits ErrorHandling.BaseErrorMessage

        Public Event WantToRunACTPlusPatch(ByVal lHandle As System.IntPtr, ByVal ACTPlusPatchName As String)
        Public Event WantToRunControlPatch(ByVal lHandle As System.IntPtr, ByVal ControlPatchName As String)

        Private m_oACTApp As Act.UI.ActApplication
        Private ReadOnly m_lPatches As New List(Of ClickBotItem)
        Private WithEvents m_oTimer As New Timer With {.Interval = 500}
        ''' <summary>The windows already patched, so a dialog is patched once while it is open.</summary>
        Private ReadOnly m_lPatched As New List(Of IntPtr)

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
            ' The host's history and note dialogs get the linked-records button (ACTPlusPatchManager)
            ' and their control patches (ControlPatchManager).
            m_lPatches.Add(New ClickBotItem With {.Name = "HistoryFormShowEntities", .Description = "Historie: Schaltfläche verknüpfte Datensätze",
                                                  .WindowText = "Record History", .ACTPlusPatchName = "HistoryFormShowEntities", .ControlPatchName = "HistoryForm"})
            m_lPatches.Add(New ClickBotItem With {.Name = "NoteFormShowEntities", .Description = "Notiz: Schaltfläche verknüpfte Datensätze",
                                                  .WindowText = "Insert Note", .ACTPlusPatchName = "NoteFormShowEntities", .ControlPatchName = "NoteForm"})
        End Sub

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return m_oTimer.Enabled
            End Get
        End Property

        Public Sub Start()
            m_oTimer.Start()
        End Sub

        Public Sub [Stop]()
            m_oTimer.Stop()
        End Sub

        ''' <summary>
        ''' Looks for each patch's window once; a window found for the first time is handed on.
        ''' Windows that are gone are forgotten.
        ''' </summary>
        Public Sub CheckWindows()
            ClearError()
            Dim lFound As New List(Of IntPtr)
            Try
                For Each oPatch As ClickBotItem In m_lPatches
                    Dim lHandle As IntPtr = New ACTUI.WindowSearch(IntPtr.Zero, IntPtr.Zero, oPatch.ClassName, oPatch.WindowText).GetHandle(False)
                    If lHandle = IntPtr.Zero Then Continue For
                    ' The handle of the host's form with that window (windows of other programs
                    ' are left alone): where a form's frame is a window of its own around the
                    ' form's (X11), the frame is what is found.
                    Dim sText As String = oPatch.WindowText
                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Handle = lHandle OrElse f.Text.StartsWith(sText, StringComparison.OrdinalIgnoreCase))
                    If oForm Is Nothing Then Continue For
                    lHandle = oForm.Handle
                    lFound.Add(lHandle)
                    If m_lPatched.Contains(lHandle) Then Continue For
                    m_lPatched.Add(lHandle)
                    If Not String.IsNullOrEmpty(oPatch.ACTPlusPatchName) Then RaiseEvent WantToRunACTPlusPatch(lHandle, oPatch.ACTPlusPatchName)
                    If Not String.IsNullOrEmpty(oPatch.ControlPatchName) Then RaiseEvent WantToRunControlPatch(lHandle, oPatch.ControlPatchName)
                Next
                m_lPatched.RemoveAll(Function(h) Not lFound.Contains(h))
            Catch ex As Exception
                ' E.g. no window functions on this system: the click bot stops.
                SetError(ex, ResPatchManager.txtClickBot)
                [Stop]()
            End Try
        End Sub

        Private Sub m_oTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_oTimer.Tick
            ' Once the host's window is gone, there are no more host dialogs to watch for.
            If m_oACTApp.IsDisposed Then
                [Stop]()
                Return
            End If
            CheckWindows()
        End Sub

        Public Sub ShowInListView(ByVal oListView As ListView)
            PatchItemBase.ShowInListView(oListView, m_lPatches)
        End Sub
    End Class

    ''' <summary>
    ''' A click bot patch: the window whose title begins with WindowText (and whose class begins
    ''' with ClassName; empty matches every class) gets the ACTPlus and control patch named here.
    ''' </summary>
    Public Class ClickBotItem
        Inherits PatchItemBase
        Public Property WindowText As String = String.Empty
        Public Property ClassName As String = String.Empty
        Public Property ACTPlusPatchName As String = String.Empty
        Public Property ControlPatchName As String = String.Empty
    End Class
End Namespace
