Namespace Patch
    ''' <summary>
    ''' AutoData patches: scripts run on host events, kept as files.
    ''' </summary>
    Public Class AutoDataPatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oPatchManager As PatchManager

        Public Sub New(ByVal oPatchManager As PatchManager)
            MyBase.New()
            m_oPatchManager = oPatchManager
        End Sub
    End Class
End Namespace
