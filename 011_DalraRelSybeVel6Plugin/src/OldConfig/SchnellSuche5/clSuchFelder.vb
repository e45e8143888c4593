' Keeps a growable list of field names in a plain array, with a separate empty flag because the
' array never shrinks to zero length. Add, Remove and Clear keep the flag and the array in step.
Namespace OldConfig.SchnellSuche5

    <Serializable()> Public Class clSuchFelder

        Public sList() As String
        Public bLeer As Boolean = True

        Public Sub Clear()
            ReDim sList(0)
            bLeer = True
        End Sub


        Public Function Count() As Int32
            ' After Clear the array still has one slot, so the flag decides emptiness, not the
            ' length.
            If Me.bLeer Then
                Return 0
            End If
            Return Me.sList.Length
        End Function

        Public Function Add(ByVal sFieldName As String) As Int32

            Dim j As Int32 = Me.Count()
            ' From empty, j is 0 and the array gets one slot. With two entries it grows to three,
            ' and the new name goes in slot 2.
            ReDim Preserve Me.sList(j)
            Me.sList(j) = sFieldName
            Me.bLeer = False

            Return j

        End Function

        Public Sub Remove(ByVal Index As Int32)

            ' Removing index 1 from A, B, C copies A to slot 0 and C to slot 1. A single entry
            ' falls back to Clear.
            If Me.sList.Length > 1 Then

                Dim x As Int32
                Dim sTempList((Me.sList.Length - 2)) As String
                For x = 0 To (Me.sList.Length - 1)
                    If x < Index Then
                        sTempList(x) = Me.sList(x)
                    ElseIf x > Index Then
                        sTempList(x - 1) = Me.sList(x)
                    End If
                Next
                ReDim Me.sList(sTempList.Length - 1)
                Me.sList = sTempList

            Else
                Me.Clear()
            End If

        End Sub

        Default Public Property Item(ByVal Index As Int32) As String
            Get
                Return Me.sList(Index)
            End Get
            Set(ByVal value As String)
                Me.sList(Index) = value
            End Set
        End Property

    End Class

End Namespace
