Namespace Patch
    ''' <summary>
    ''' Base of the patch items listed in the patch configuration.
    ''' </summary>
    Public Class PatchItemBase
        Public Property Name As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property Location As ACTUI.PatchLocation
        ''' <summary>
        ''' True for patches the user created (they may be edited and removed).
        ''' </summary>
        Public Property IsCustomized As Boolean

        ''' <summary>
        ''' The patch's file name: its name with characters not allowed in file names replaced.
        ''' </summary>
        Public Function GetFileName() As String
            Dim sName As String = Name
            For Each c As Char In IO.Path.GetInvalidFileNameChars()
                sName = sName.Replace(c, "_"c)
            Next
            Return sName & ".xml"
        End Function

        ''' <summary>
        ''' Lists the patches (name, description), each item carrying its patch in Tag.
        ''' </summary>
        Public Shared Sub ShowInListView(ByVal oListView As ListView, ByVal lPatches As IEnumerable(Of PatchItemBase))
            oListView.BeginUpdate()
            ' The lists are in details view: name and description columns.
            If oListView.Columns.Count = 0 Then
                oListView.Columns.Add("Name", 200)
                oListView.Columns.Add("Beschreibung", 320)
            End If
            oListView.Items.Clear()
            For Each oPatch As PatchItemBase In lPatches
                Dim oItem As New ListViewItem(oPatch.Name)
                oItem.SubItems.Add(oPatch.Description)
                oItem.Tag = oPatch
                oListView.Items.Add(oItem)
            Next
            oListView.EndUpdate()
        End Sub
    End Class
End Namespace
