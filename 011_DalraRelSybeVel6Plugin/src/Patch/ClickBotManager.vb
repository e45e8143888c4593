Namespace Patch
    ''' <summary>
    ''' Watches for the host's dialogs and asks the patch manager to patch them.
    ''' </summary>
    Public Class ClickBotManager
        Inherits ErrorHandling.BaseErrorMessage

        Public Event WantToRunACTPlusPatch(ByVal lHandle As System.IntPtr, ByVal ACTPlusPatchName As String)
        Public Event WantToRunControlPatch(ByVal lHandle As System.IntPtr, ByVal ControlPatchName As String)

        Private m_oACTApp As Act.UI.ActApplication

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub
    End Class
End Namespace
