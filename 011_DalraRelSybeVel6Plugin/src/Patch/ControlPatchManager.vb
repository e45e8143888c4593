Namespace Patch
    ''' <summary>
    ''' Control patches: changes to the host's controls, run on host events and on the click bot's
    ''' request. No control patch is defined for this host, so the list is empty.
    ''' </summary>
    Public Class ControlPatchManager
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

        Public Sub DoPatches(ByVal oControl As Control, ByVal sControlPatchName As String)
            ClearError()
        End Sub

        Public Sub ShowInListView(ByVal oListView As ListView)
            PatchItemBase.ShowInListView(oListView, m_lPatches)
        End Sub
    End Class
End Namespace
