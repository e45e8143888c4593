' Injects a show-linked-entities button into two host dialogs: a record history dialog and an
' insert-note dialog. DoPatches picks a routine by patch name and hands it the root control. The
' routine converts that control to the dialog type and takes the dialog's first child as its
' layout panel. It skips the patch if a control with the button name already exists, and otherwise
' builds the button and adds it to a fixed cell. Each step records its failure in the inherited
' error state, which DoPatches clears first and reads afterwards.
Imports System.Windows.Forms
Imports DalraRel.SybeVel6.Plugin.ErrorHandling
Imports Act.UI

Namespace ActPlus
Public Class ACTPlusPatchManager
    Inherits BaseErrorMessage

#Region "Declarations"
    Private m_oACTApp As ActApplication
    ''' <summary>
    ''' Patch names that DoPatches accepts; any other name falls through the Select Case and nothing
    ''' is patched.
    ''' </summary>
    Private m_cHistoryFormShowEntities As String = "HistoryFormShowEntities"
    Private m_cNoteFormShowEntities As String = "NoteFormShowEntities"
    ''' <summary>
    ''' Assigned to the new button's Button and searched for among the panel's children before
    ''' patching, so a dialog already holding a control of this name gets nothing added.
    ''' </summary>
    Private m_cButtonShowLinkedEntitiesName As String = "ButtonShowLinkedEntities"
#End Region

#Region "Constructor"
    Public Sub New(ByVal ACTApp As ActApplication)
        m_oACTApp = ACTApp
    End Sub
#End Region

    ''' <summary>
    ''' Clearing first makes HasAnError reflect only this call; after the patch routine runs, any
    ''' recorded failure is followed by a general message naming the patch.
    ''' </summary>
    Public Sub DoPatches(ByVal ACTPlusPatchName As String, ByVal RootControl As Control)
        ClearError()

        Select Case ACTPlusPatchName
            Case m_cHistoryFormShowEntities
                PatchHistorieFormShowEntities(RootControl)
            Case m_cNoteFormShowEntities
                PatchNoteFormShowEntities(RootControl)
        End Select

        If HasAnError Then SetError(ResACTPlus.errWhileExecutingACTPlusPatch, ACTPlusPatchName)
    End Sub

    ''' <summary>
    ''' Each step has its own Try so the error text says which step failed, and each failure exits
    ''' before a later step can use the unset variable.
    ''' </summary>
    Private Sub PatchHistorieFormShowEntities(ByVal RootControl As Control)
        Dim oHistoryForm As Act.UI.History.NuRecordHistoryDialog
        Dim oTableLayoutPanel1 As TableLayoutPanel

        Try
            ' Implicit conversion from Control; if RootControl is not a NuRecordHistoryDialog it
            ' throws, and the error is recorded.
            oHistoryForm = RootControl
        Catch ex As Exception
            SetError(ex, "Fehler beim Ermitteln des NuRecordHistoryDialogs.")
            Exit Sub
        End Try

        Try
            ' Assumes the dialog's first child is the TableLayoutPanel; any other control type
            ' makes this conversion throw.
            oTableLayoutPanel1 = oHistoryForm.Controls(0)
        Catch ex As Exception
            SetError(ex, "Fehler beim Ermitteln des TableLayoutPanels vom NuRecordHistoryDialog.")
            Exit Sub
        End Try

        If oTableLayoutPanel1.Controls.ContainsKey(m_cButtonShowLinkedEntitiesName) Then Exit Sub

        Dim oShowLinkedEntitiesButton As ShowLinkedEntitiesButton
        Try
            oShowLinkedEntitiesButton = New ShowLinkedEntitiesButton(m_oACTApp, oHistoryForm, 6)
            oShowLinkedEntitiesButton.Button.Name = m_cButtonShowLinkedEntitiesName
        Catch ex As Exception
            SetError(ex, "Fehler beim Erstellen des ShowLinkedEntitiesButton.")
            Exit Sub
        End Try

        Try
            ' Suspending layout lets the form lay out once after the insertion rather than on each
            ' change; the button goes to column 6, row 6, the same value passed to its
            ' constructor.
            oHistoryForm.SuspendLayout()
            oTableLayoutPanel1.Controls.Add(oShowLinkedEntitiesButton.ButtonShowEntities, 6, 6)
            oHistoryForm.ResumeLayout()
        Catch ex As Exception
            SetError(ex, "Fehler beim Hinzufügen des ShowLinkedEnititiesButton.")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the history patch, applied to the insert-note dialog with 5 in place of 6.
    ''' </summary>
    Private Sub PatchNoteFormShowEntities(ByVal RootControl As Control)
        Dim oNoteForm As Act.UI.Notes.NuInsertNoteDialog
        Dim oTableLayoutPanel1 As TableLayoutPanel

        Try
            oNoteForm = RootControl
        Catch ex As Exception
            SetError(ex, "Fehler beim Ermitteln des NuInsertNoteDialog.")
            Exit Sub
        End Try

        Try
            oTableLayoutPanel1 = oNoteForm.Controls(0)
        Catch ex As Exception
            SetError(ex, "Fehler beim Ermitteln des TableLayoutPanels vom NuInsertNoteDialog.")
            Exit Sub
        End Try

        If oTableLayoutPanel1.Controls.ContainsKey(m_cButtonShowLinkedEntitiesName) Then Exit Sub

        Dim oShowLinkedEntitiesButton As ShowLinkedEntitiesButton
        Try
            oShowLinkedEntitiesButton = New ShowLinkedEntitiesButton(m_oACTApp, oNoteForm, 5)
            oShowLinkedEntitiesButton.Button.Name = m_cButtonShowLinkedEntitiesName
        Catch ex As Exception
            SetError(ex, "Fehler beim Erstellen des ShowLinkedEntitiesButton.")
            Exit Sub
        End Try

        Try
            oNoteForm.SuspendLayout()
            oTableLayoutPanel1.Controls.Add(oShowLinkedEntitiesButton.ButtonShowEntities, 5, 5)
            oNoteForm.ResumeLayout()
        Catch ex As Exception
            SetError(ex, "Fehler beim Hinzufügen des ShowLinkedEnititiesButton.")
            Exit Sub
        End Try
    End Sub

End Class
End Namespace
