Namespace Patch
    ''' <summary>
    ''' AutoData patches: AutoData items run on host events. Each patch is an XML file in the
    ''' patch manager's all-users folder or database templates folder.
    ''' </summary>
    Public Class AutoDataPatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oPatchManager As PatchManager
        Private m_lPatches As List(Of AutoDataPatchItem)

        Public Sub New(ByVal oPatchManager As PatchManager)
            MyBase.New()
            m_oPatchManager = oPatchManager
        End Sub

        ''' <summary>
        ''' The patches of both folders, read on first use and again after Reset.
        ''' </summary>
        Private ReadOnly Property Patches() As List(Of AutoDataPatchItem)
            Get
                If m_lPatches Is Nothing Then
                    m_lPatches = New List(Of AutoDataPatchItem)
                    LoadFolder(m_oPatchManager.FolderAllUsers, ACTUI.PatchLocation.FileAllUsers)
                    LoadFolder(m_oPatchManager.FolderDatabaseTemplates, ACTUI.PatchLocation.FileDatabaseTemplates)
                End If
                Return m_lPatches
            End Get
        End Property

        Private Sub LoadFolder(ByVal sFolder As String, ByVal eLocation As ACTUI.PatchLocation)
            If String.IsNullOrEmpty(sFolder) OrElse Not IO.Directory.Exists(sFolder) Then Return
            For Each sFile As String In IO.Directory.GetFiles(sFolder, "*.xml")
                Dim oItem As AutoDataPatchItem = AutoDataPatchItem.TryLoad(sFile)
                If oItem Is Nothing Then
                    SetError(ResAutoDataPatch.msgUnableToLoadX, sFile)
                Else
                    oItem.Location = eLocation
                    m_lPatches.Add(oItem)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Forgets the loaded patches, so the next use reads the files again.
        ''' </summary>
        Public Sub Reset()
            m_lPatches = Nothing
        End Sub

        ''' <summary>
        ''' Runs every enabled patch whose events include this one, by its AutoData item's name.
        ''' </summary>
        Public Sub DoPatches(ByVal ACTEvent As enmACTEvent, Optional ByVal ExtraEventArg As Object = Nothing)
            ClearError()
            For Each oPatch As AutoDataPatchItem In Patches
                If oPatch.Enabled AndAlso (oPatch.ACTEvents And (ACTEvent Or enmACTEvent.EveryEvent)) <> 0 Then
                    m_oPatchManager.SybeVel.InvokeAutoData(oPatch.AutoDataName)
                    If m_oPatchManager.SybeVel.ErrorManager.HasAnError Then SetError(m_oPatchManager.SybeVel.ErrorManager.ErrorMessage)
                End If
            Next
        End Sub

        Public Sub ShowInListView(ByVal oListView As ListView)
            PatchItemBase.ShowInListView(oListView, Patches)
        End Sub
    End Class
End Namespace
