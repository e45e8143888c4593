''' <summary>The calls of the history in the order they were added, found by their CallID.</summary>
Public Class CallHistoryList
    Inherits List(Of CallHistoryItem)

    ''' <summary>Nothing when no call has this ID.</summary>
    Default Public Overloads ReadOnly Property Item(ByVal CallID As Guid) As CallHistoryItem
        Get
            Dim i As Integer = IndexOf(CallID)
            If i < 0 Then Return Nothing
            Return MyBase.Item(i)
        End Get
    End Property

    Public Overloads Function IndexOf(ByVal CallID As Guid) As Integer
        Return FindIndex(Function(o) o.CallID = CallID)
    End Function

    Public Overloads Sub Remove(ByVal CallID As Guid)
        Dim i As Integer = IndexOf(CallID)
        If i >= 0 Then RemoveAt(i)
    End Sub

End Class
