Namespace Patch.ACTDB
    ''' <summary>
    ''' Database patches, run on host events.
    ''' </summary>
    Public Class PatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub
    End Class
End Namespace
