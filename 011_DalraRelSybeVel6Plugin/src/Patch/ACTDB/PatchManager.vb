Namespace Patch.ACTDB
    ''' <summary>
    ''' Database patches, run on host events. No database patch is defined for this host, so the
    ''' list is empty.
    ''' </summary>
    Public Class PatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication
        Private ReadOnly m_lPatches As New List(Of PatchItemBase)

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub

        Public Sub DoPatches(ByVal ACTEvent As enmACTEvent)
            ClearError()
        End Sub

        Public Sub ShowInListView(ByVal oListView As ListView)
            PatchItemBase.ShowInListView(oListView, m_lPatches)
        End Sub
    End Class
End Namespace
