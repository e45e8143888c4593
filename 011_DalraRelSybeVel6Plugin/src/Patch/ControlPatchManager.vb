Namespace Patch
    ''' <summary>
    ''' Control patches: changes to the host's controls. A patch sets one property of a control
    ''' reached from a root control by a member path (read with Reflect, private members
    ''' included). The click bot asks for a patch by name with the dialog it found as the root;
    ''' on host events the patches of that event run with the host's main window as the root.
    ''' </summary>
    Public Class ControlPatchManager
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication
        Private ReadOnly m_lPatches As New List(Of ControlPatchItem)

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
            ' The details boxes of the host's history and note dialogs get a scroll bar.
            m_lPatches.Add(New ControlPatchItem With {.Name = "HistoryForm", .Description = "Historie: Bildlaufleiste im Details-Feld",
                                                      .ControlPath = "detailsBox", .PropertyName = "ScrollBars", .Value = "Vertical"})
            m_lPatches.Add(New ControlPatchItem With {.Name = "NoteForm", .Description = "Notiz: Bildlaufleiste im Details-Feld",
                                                      .ControlPath = "detailsBox", .PropertyName = "ScrollBars", .Value = "Vertical"})
        End Sub

        Public Sub DoPatches(ByVal ACTEvent As enmACTEvent)
            ClearError()
            For Each oPatch As ControlPatchItem In m_lPatches
                If (oPatch.ACTEvents And (ACTEvent Or enmACTEvent.EveryEvent)) <> 0 Then Apply(m_oACTApp, oPatch)
            Next
        End Sub

        Public Sub DoPatches(ByVal oControl As Control, ByVal sControlPatchName As String)
            ClearError()
            If oControl Is Nothing Then Return
            For Each oPatch As ControlPatchItem In m_lPatches
                If oPatch.Name = sControlPatchName Then Apply(oControl, oPatch)
            Next
        End Sub

        ''' <summary>
        ''' Sets the property to the value, converted from its text by the property's type converter.
        ''' </summary>
        Private Sub Apply(ByVal oRoot As Object, ByVal oPatch As ControlPatchItem)
            Try
                Dim oTarget As Object = If(String.IsNullOrEmpty(oPatch.ControlPath), oRoot, Reflect.GetObject(oRoot, oPatch.ControlPath, False))
                If oTarget Is Nothing Then
                    SetError("{0}: {1} ?", oPatch.Name, oPatch.ControlPath)
                    Return
                End If
                Dim oProperty As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(oTarget)(oPatch.PropertyName)
                oProperty.SetValue(oTarget, oProperty.Converter.ConvertFromInvariantString(oPatch.Value))
            Catch ex As Exception
                SetError(ex, "{0}: {1}.{2} = {3}", oPatch.Name, oPatch.ControlPath, oPatch.PropertyName, oPatch.Value)
            End Try
        End Sub

        Public Sub ShowInListView(ByVal oListView As ListView)
            PatchItemBase.ShowInListView(oListView, m_lPatches)
        End Sub
    End Class

    ''' <summary>
    ''' A control patch: PropertyName of the control at ControlPath (from the root control) is set
    ''' to Value; run by name on the click bot's request, and on the ACTEvents given.
    ''' </summary>
    Public Class ControlPatchItem
        Inherits PatchItemBase
        Public Property ControlPath As String = String.Empty
        Public Property PropertyName As String = String.Empty
        Public Property Value As String = String.Empty
        Public Property ACTEvents As enmACTEvent = enmACTEvent.Never
    End Class
End Namespace
