Namespace SchnellSuche
    ''' <summary>
    ''' Quick search: asks for the words in SchnellSucheForm, looks them up in the item's fields and
    ''' shows the matching records as the host's current list.
    ''' </summary>
    Public Class SchnellSucheClass
        Inherits ErrorHandling.BaseErrorMessage

        ''' <summary>
        ''' Owner of the search dialog, and source of the framework and application handed to the
        ''' field and lookup classes.
        ''' </summary>
        Private oActApp As Act.UI.ActApplication

        Public Sub New(ByVal actApp As Act.UI.ActApplication)
            MyBase.New()
            oActApp = actApp
        End Sub

        ''' <summary>
        ''' Shows the search dialog with the history and the last modes; on OK runs the lookup. The
        ''' history (newest first, up to 10 terms) and the modes chosen are handed back.
        ''' </summary>
        Public Sub runSchnellSuche(ByVal oActRegion As ActGlobal.ActRegion, ByVal sFieldArray() As String, ByRef searchHistory() As String,
                                   ByRef phraseModus As Lookup.LookupManager.PhraseModus, ByRef suchModus As Lookup.LookupManager.ACTSuchModus,
                                   ByVal sName As String, ByVal sDescription As String)
            ClearError()
            ' Without fields the user is told and nothing else happens: no dialog is shown, and
            ' the history and modes come back unchanged.
            If sFieldArray Is Nothing OrElse sFieldArray.Length = 0 Then
                MsgBox(String.Format(ResSchnellSuche.msgNoFields, sName), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Using frm As New SchnellSucheForm()
                frm.lblHeadline.Text = sName
                frm.lblInfo.Text = sDescription
                ' Empty history slots are skipped; since the history is kept newest first, index 0
                ' preselects the last term searched.
                For Each sEntry As String In searchHistory
                    If Not String.IsNullOrEmpty(sEntry) Then frm.cbSuche.Items.Add(sEntry)
                Next
                If frm.cbSuche.Items.Count > 0 Then frm.cbSuche.SelectedIndex = 0
                ' Each option is checked only when it matches the mode passed in; if a mode
                ' matches none and the user picks none, the read-back below falls to exactPhrase
                ' or Ersetzen.
                frm.optPhraseModusExactPhrase.Checked = (phraseModus = Lookup.LookupManager.PhraseModus.exactPhrase)
                frm.optPhraseModusOneWord.Checked = (phraseModus = Lookup.LookupManager.PhraseModus.oneWord)
                frm.optPhraseModusAllWords.Checked = (phraseModus = Lookup.LookupManager.PhraseModus.allWords)
                frm.optSuchModusErsetzen.Checked = (suchModus = Lookup.LookupManager.ACTSuchModus.Ersetzen)
                frm.optSuchModusHinzufügen.Checked = (suchModus = Lookup.LookupManager.ACTSuchModus.Hinzufügen)
                frm.optSuchModusEingrenzen.Checked = (suchModus = Lookup.LookupManager.ACTSuchModus.Eingrenzen)
                ' Any result but OK returns before the ByRef modes are touched, so cancelling
                ' keeps the caller's history and modes.
                If frm.ShowDialog(oActApp) <> DialogResult.OK Then Exit Sub

                If frm.optPhraseModusOneWord.Checked Then
                    phraseModus = Lookup.LookupManager.PhraseModus.oneWord
                ElseIf frm.optPhraseModusAllWords.Checked Then
                    phraseModus = Lookup.LookupManager.PhraseModus.allWords
                Else
                    phraseModus = Lookup.LookupManager.PhraseModus.exactPhrase
                End If
                If frm.optSuchModusHinzufügen.Checked Then
                    suchModus = Lookup.LookupManager.ACTSuchModus.Hinzufügen
                ElseIf frm.optSuchModusEingrenzen.Checked Then
                    suchModus = Lookup.LookupManager.ACTSuchModus.Eingrenzen
                Else
                    suchModus = Lookup.LookupManager.ACTSuchModus.Ersetzen
                End If
                ' The count returned is not used here; searchHistory is passed on ByRef, so
                ' runSearch's new array reaches this method's caller.
                runSearch(frm.cbSuche.Text.Trim(), oActRegion, sFieldArray, searchHistory, phraseModus, suchModus)
            End Using
        End Sub

        ''' <summary>
        ''' Runs one search: puts the text at the top of the history, looks it up and shows the
        ''' result in the host. Returns the number of records shown (-1 on error).
        ''' </summary>
        Public Function runSearch(ByVal sText As String, ByVal oActRegion As ActGlobal.ActRegion, ByVal sFieldArray() As String, ByRef searchHistory() As String,
                                  ByVal phraseModus As Lookup.LookupManager.PhraseModus, ByVal suchModus As Lookup.LookupManager.ACTSuchModus) As Integer
            ' Also catches whitespace-only input, which runSchnellSuche trims to an empty string;
            ' the history is then left as it was.
            If String.IsNullOrEmpty(sText) Then
                MsgBox(ResSchnellSuche.msgNoSearchText, MsgBoxStyle.Exclamation)
                Return -1
            End If
            ' The new term goes first, then old entries that differ from it ignoring case, up to
            ' 10 in all: history {"a","B","c"} and text "b" give {"b","a","c"}.
            Dim lHistory As New List(Of String) From {sText}
            For Each sEntry As String In searchHistory
                If Not String.IsNullOrEmpty(sEntry) AndAlso String.Compare(sEntry, sText, True) <> 0 AndAlso lHistory.Count < 10 Then lHistory.Add(sEntry)
            Next
            ' The history is replaced before the fields are checked, so a search that then fails
            ' is still remembered.
            searchHistory = lHistory.ToArray()

            Dim oFields As New Fields.ActFieldArray(oActApp.ActFramework, oActRegion, sFieldArray)
            If oFields.Items.Length = 0 Then
                MsgBox(ResSchnellSuche.msgNoFields, MsgBoxStyle.Exclamation)
                Return -1
            End If
            Dim oLookupManager As New Lookup.LookupManager(oActApp)
            Dim oUnit As Lookup.LookupCriteriaUnit = oLookupManager.Search(sText, phraseModus, oActRegion, oFields)
            ' -1 is returned when Search gives no criteria unit; otherwise the value comes from
            ' showLookupInACT.
            Dim lCount As Integer = -1
            If oUnit IsNot Nothing Then lCount = oLookupManager.showLookupInACT(oLookupManager.getLookup(suchModus, oUnit))
            ' Errors from the lookup manager are copied into this instance and shown, but the
            ' count, possibly already set, is still returned.
            If oLookupManager.ErrorManager.HasAnError Then
                SetError(oLookupManager.ErrorManager.ErrorMessage)
                MsgBox(ErrorMessage, MsgBoxStyle.Exclamation)
            End If
            Return lCount
        End Function
    End Class
End Namespace
