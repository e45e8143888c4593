Namespace Patch
    ''' <summary>
    ''' Watches for the host's dialogs while running and asks the patch manager to patch them. No
    ''' click bot patch is defined for this host, so the list is empty and no request is raised.
    ''' </summary>
    Public Class ClickBotManager
        Inherits ErrorHandling.BaseErrorMessage

        Public Event WantToRunACTPlusPatch(ByVal lHandle As System.IntPtr, ByVal ACTPlusPatchName As String)
        Public Event WantToRunControlPatch(ByVal lHandle As System.IntPtr, ByVal ControlPatchName As String)

        Private m_oACTApp As Act.UI.ActApplication
        Private m_bIsRunning As Boolean
        Private ReadOnly m_lPatches As New List(Of PatchItemBase)

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return m_bIsRunning
            End Get
        End Property

        Public Sub Start()
            m_bIsRunning = True
        End Sub

        Public Sub [Stop]()
            m_bIsRunning = False
        End Sub

        Public Sub ShowInListView(ByVal oListView As ListView)
            PatchItemBase.ShowInListView(oListView, m_lPatches)
        End Sub
    End Class
End Namespace
