Namespace Patch
    ''' <summary>
    ''' An AutoData patch: the AutoData item run on the chosen host events. Stored as an XML file.
    ''' </summary>
    Public Class AutoDataPatchItem
        Inherits PatchItemBase

        Public Property Enabled As Boolean = True
        Public Property ACTEvents As enmACTEvent = enmACTEvent.Never
        Public Property AutoDataName As String = String.Empty

        ''' <summary>
        ''' Saves the patch into the folder (created if missing); on failure shows the error and
        ''' returns False.
        ''' </summary>
        Public Function TrySave(ByVal sFolder As String) As Boolean
            Try
                IO.Directory.CreateDirectory(sFolder)
                Using oWriter As New IO.StreamWriter(IO.Path.Combine(sFolder, GetFileName()))
                    Dim oSerializer As New Xml.Serialization.XmlSerializer(GetType(AutoDataPatchItem))
                    oSerializer.Serialize(oWriter, Me)
                End Using
                Return True
            Catch ex As Exception
                MsgBox(String.Format(ResPatchManager.msgSavePatch, Name) & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads a patch file; Nothing when it can't be read.
        ''' </summary>
        Public Shared Function TryLoad(ByVal sFile As String) As AutoDataPatchItem
            Try
                Using oReader As New IO.StreamReader(sFile)
                    Return CType(New Xml.Serialization.XmlSerializer(GetType(AutoDataPatchItem)).Deserialize(oReader), AutoDataPatchItem)
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class
End Namespace
