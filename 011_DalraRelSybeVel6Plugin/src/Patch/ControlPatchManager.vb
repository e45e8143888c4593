Namespace Patch
    ''' <summary>
    ''' Control patches: changes to the host's controls, run on host events and on the click bot's
    ''' request.
    ''' </summary>
    Public Class ControlPatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub
    End Class
End Namespace
