Namespace ActReplace
    ''' <summary>
    ''' The search and replace histories of ACTReplace's combo boxes.
    ''' </summary>
    Public Class History
        ''' <summary>
        ''' Puts the entry at the top of the history; an equal entry further down is dropped and at
        ''' most lMax entries are kept. An empty entry leaves the history as it is.
        ''' </summary>
        Public Shared Sub AddToHistory(ByRef aHistory() As String, ByVal sEntry As String, ByVal lMax As Integer)
            If String.IsNullOrEmpty(sEntry) Then Return
            Dim lHistory As New List(Of String) From {sEntry}
            If aHistory IsNot Nothing Then
                For Each sOld As String In aHistory
                    If Not String.IsNullOrEmpty(sOld) AndAlso sOld <> sEntry AndAlso lHistory.Count < lMax Then lHistory.Add(sOld)
                Next
            End If
            aHistory = lHistory.ToArray()
        End Sub
    End Class
End Namespace
