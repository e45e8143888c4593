' Runs a search-and-replace over one field of the records shown in the contact, group, company or
' opportunity view. runActReplace opens ActReplaceForm with the caller's histories and last
' options, passed ByRef, and copies the form's values back after the modal dialog closes, so they
' carry over to the next call. doReplace loads either the current list or every record of the
' region and reads the chosen field of each record. It writes back and updates only those whose
' text actually changes, and it reports progress and checks for cancellation through an IStatus.
' The two myReplace overloads do the text work: one replaces occurrences anywhere in the value,
' the other compares and replaces whole separator-delimited items.
Imports Act.Shared
Imports Act.UI
Imports DalraRel.SybeVel6.Plugin.Entity
Imports DalraRel.SybeVel6.Plugin.Fields
Imports Act.UI.Options
Imports DalraRel.SybeVel6.Plugin.Data.ContactEx

Namespace ActReplace
''' <summary>
''' Holds the host application, the options manager that doReplace consults for the demo limit, and
''' an error manager exposed through IHasErrorManager.
''' </summary>
Public Class ActReplaceClass
    Implements IHasErrorManager

#Region "Declarations"
    ''' <summary>
    ''' Host application: used as the dialog owner, to build the field and entity helpers, to read
    ''' the current list state and to refresh views after replacing.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Options manager; doReplace reads its registration mode to cap demo runs at ten changed
    ''' records.
    ''' </summary>
    Private oActOpt As SybeVelManager
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores both references. A failure while building the error manager is swallowed by the inner
    ''' Try, so the instance is still created, with ErrorManager left Nothing.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVelManager)
        Try
            oActApp = actApp
            oActOpt = actOpt
            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActReplaceClass.New()" & vbNewLine & vbNewLine & ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing if the constructor could not create the ErrorManager.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Opens the replace dialog for the given region. The ByRef arguments are both input and
    ''' output: the form starts from them and they receive the form's final values, so the caller
    ''' keeps histories and options between runs.
    ''' </summary>
    Public Sub runActReplace(ByVal oActRegion As ActGlobal.ActRegion, _
                             ByRef searchHistory As String(), _
                             ByRef replaceHistory As String(), _
                             ByRef lastCaseSensitiv As Boolean, _
                             ByRef lastUseSeparator As Boolean, _
                             ByRef lastSeparator As String, _
                             ByRef lastActList As ActGlobal.ActList, _
                             ByVal sTitel As String, _
                             ByVal sDescription As String)
        Try
            'ActReplaceForm für das Formular instanzieren
            Dim oForm As New ActReplaceForm()

            'Titel und Beschreibung über die Eigenschaft ins Formular übertragen
            oForm.Text = sTitel
            oForm.lblInfo.Text = sDescription

            'prüfen ob momentan eine der unterstützen Listen im Vordergrund ist (Kontakt, Gruppe, Firma, Verkaufschance)
            If oActRegion = ActGlobal.ActRegion.UNKNOWN Then
                ' On this early exit the form is never shown and the ByRef arguments keep their
                ' incoming values.
                MsgBox("ActReplace kann nur in der Kontakt-, Gruppen-, Firmen oder Verkaufschancensicht aufgerufen werden.")
                Exit Sub
            End If

            ' The form receives this instance, the host and the region, and starts from the
            ' caller's previous histories, case, separator and list choice.
            oForm.ActReplaceClass = Me
            oForm.ActApp = oActApp
            oForm.ActRegion = oActRegion
            oForm.SearchHistory = searchHistory
            oForm.ReplaceHistory = replaceHistory
            oForm.LastCaseSensitiv = lastCaseSensitiv
            oForm.LastUseSeparator = lastUseSeparator
            oForm.LastSeparator = lastSeparator
            oForm.LastActList = lastActList

            ' The host becomes the form's owner, and ShowDialog blocks until the user closes the
            ' dialog.
            oActApp.AddOwnedForm(oForm)
            'Formular öffnen
            oForm.ShowDialog(oActApp)
            ' These lines run only after the dialog has closed, so the caller gets whatever the
            ' form left in these properties, including updated histories.
            searchHistory = oForm.SearchHistory
            replaceHistory = oForm.ReplaceHistory
            lastCaseSensitiv = oForm.LastCaseSensitiv
            lastUseSeparator = oForm.LastUseSeparator
            lastSeparator = oForm.LastSeparator
            lastActList = oForm.LastActList
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des ACTReplace-Fensters." & vbNewLine & vbNewLine & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Steps run in this order: reject an unknown region, resolve the field, make sure a current
    ''' list exists if one was chosen, load the records, then walk them by index. Any exception is
    ''' shown in a message box and ends the run. Records already saved stay changed.
    ''' </summary>
    Public Sub doReplace(ByVal searchString As String, _
                         ByVal replaceString As String, _
                         ByVal oActRegion As ActGlobal.ActRegion, _
                         ByVal fieldName As String, _
                         ByVal bCaseSensitiv As Boolean, _
                         ByVal bSeparator As Boolean, _
                         ByVal sSeparator As String, _
                         ByVal oActList As ActGlobal.ActList, _
                         ByVal oStatus As IStatus _
                         )

        ' Number of loaded records and the progress maximum. It stays 0 if the region matches none
        ' of the four cases, and the loop then does nothing.
        Dim _count As Integer = 0
        Try

            Dim oActContactList As ActContactList = Nothing
            Dim oActGroupList As ActGroupList = Nothing
            Dim oActCompanyList As ActCompanyList = Nothing
            Dim oActOpportunityList As ActOpportunityList = Nothing
            'prüfen ob momentan eine der unterstützen Listen im Vordergrund ist (Kontakt, Gruppe, Firma, Verkaufschance)
            If oActRegion = ActGlobal.ActRegion.UNKNOWN Then
                MsgBox("ActReplace kann nur in der Kontakt-, Gruppen-, Firmen oder Verkaufschancensicht aufgerufen werden.")
                Exit Sub
            End If
            ' One field helper and one entity wrapper serve every record; the entity is reloaded
            ' for each index inside the loop.
            Dim oActField As New ActField(oActApp.ActFramework)
            Dim oEntity As New ActMutableEntity(oActApp)
            'zu bearbeitendes Feld laden
            oActField.loadFieldByName(oActRegion, fieldName)
            ' Stops before any list is loaded when the field name cannot be resolved for this
            ' region.
            If oActField.ErrorManager.HasAnError Then
                MsgBox(oActField.ErrorManager.ErrorMessage)
                Exit Sub
            End If
            'prüfen ob bei Option "Aktuelle Liste" wirklich eine aktuelle Liste vorhanden ist
            If oActList = ActGlobal.ActList.currentList Then
                ' Only for the current-list option. If the region has no current list, Yes shows
                ' its list view and the run continues. No sets the status to "Abgebrochen" and
                ' ends without changes.
                Select Case oActRegion
                    Case ActGlobal.ActRegion.Contact
                        If oActApp.ApplicationState.CurrentContactList Is Nothing Then
                            Select Case MsgBox(String.Format(ResSybeVel.ListeNichtGeladen, ActGlobal.getRegionListName(oActRegion), "ACTReplace"), MsgBoxStyle.YesNo)
                                Case MsgBoxResult.Yes
                                    oActApp.UIContactManager.ShowListView()
                                Case MsgBoxResult.No
                                    oStatus.Label1.Text = "Abgebrochen"
                                    Exit Sub
                            End Select
                        End If
                    Case ActGlobal.ActRegion.Group
                        If oActApp.ApplicationState.CurrentGroupList Is Nothing Then
                            Select Case MsgBox(String.Format(ResSybeVel.ListeNichtGeladen, ActGlobal.getRegionListName(oActRegion), "ACTReplace"), MsgBoxStyle.YesNo)
                                Case MsgBoxResult.Yes
                                    oActApp.UIGroupManager.ShowListView()
                                Case MsgBoxResult.No
                                    oStatus.Label1.Text = "Abgebrochen"
                                    Exit Sub
                            End Select
                        End If
                    Case ActGlobal.ActRegion.Company
                        If oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
                            Select Case MsgBox(String.Format(ResSybeVel.ListeNichtGeladen, ActGlobal.getRegionListName(oActRegion), "ACTReplace"), MsgBoxStyle.YesNo)
                                Case MsgBoxResult.Yes
                                    oActApp.UICompanyManager.ShowListView()
                                Case MsgBoxResult.No
                                    oStatus.Label1.Text = "Abgebrochen"
                                    Exit Sub
                            End Select
                        End If
                    Case ActGlobal.ActRegion.Opportunity
                        If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                            Select Case MsgBox(String.Format(ResSybeVel.ListeNichtGeladen, ActGlobal.getRegionListName(oActRegion), "ACTReplace"), MsgBoxStyle.YesNo)
                                Case MsgBoxResult.Yes
                                    oActApp.UIOpportunityManager.ShowListView()
                                Case MsgBoxResult.No
                                    oStatus.Label1.Text = "Abgebrochen"
                                    Exit Sub
                            End Select
                        End If
                End Select
            End If
            'Liste mit allen Datensätzen oder nur die aktuelle Liste laden
            Select Case oActRegion
                ' The list built here must match the region, because the loop below picks the list
                ' to index by the same region value.
                Case ActGlobal.ActRegion.Contact
                    oActContactList = New ActContactList(oActApp)
                    Select Case oActList
                        Case ActGlobal.ActList.currentList
                            oActContactList.loadCurrentContactList()
                        Case ActGlobal.ActList.completeList
                            oActContactList.loadAllContacts(Nothing)
                    End Select
                    'Anzahl aller oder der Kontakte, welche aufgrund der aktuellen Liste geladen wurden
                    _count = oActContactList.List.Count

                Case ActGlobal.ActRegion.Group
                    oActGroupList = New ActGroupList(oActApp)
                    Select Case oActList
                        Case ActGlobal.ActList.currentList
                            oActGroupList.loadCurrentGroupList()
                        Case ActGlobal.ActList.completeList
                            oActGroupList.loadAllGroups(Nothing)
                    End Select
                    'Anzahl aller oder der Gruppen, welche aufgrund der aktuellen Liste geladen wurden
                    _count = oActGroupList.List.Count

                Case ActGlobal.ActRegion.Company
                    oActCompanyList = New ActCompanyList(oActApp)
                    Select Case oActList
                        Case ActGlobal.ActList.currentList
                            oActCompanyList.loadCurrentCompanyList()
                        Case ActGlobal.ActList.completeList
                            oActCompanyList.loadAllCompanies(Nothing)
                    End Select
                    'Anzahl aller oder der Firmen, welche aufgrund der aktuellen Liste geladen wurden
                    _count = oActCompanyList.List.Count

                Case ActGlobal.ActRegion.Opportunity
                    oActOpportunityList = New ActOpportunityList(oActApp)
                    Select Case oActList
                        Case ActGlobal.ActList.currentList
                            oActOpportunityList.loadCurrentOpportunityList()
                        Case ActGlobal.ActList.completeList
                            oActOpportunityList.loadAllOpportunities(Nothing)
                    End Select
                    'Anzahl aller oder der Verkaufschancen, welche aufgrund der aktuellen Liste geladen wurden
                    _count = oActOpportunityList.List.Count
            End Select

            'Bearbeiten den Feldes initialisieren
            oStatus.Cancel = False
            Dim iCount As Integer = 0
            Dim i As Integer = 0
            ' One progress step per record, from 0 up to _count.
            oStatus.ProgressBar.Minimum = 0
            oStatus.ProgressBar.Maximum = _count
            oStatus.Label1.Text = String.Format(ResActReplace.replaceCountText, i.ToString(), _count.ToString(), iCount.ToString())
            'Über die Datensätze iterieren und schauen ob enthalten
            For i = 0 To _count - 1
                Select Case oActRegion
                    Case ActGlobal.ActRegion.Contact
                        oEntity.loadByMutableEntity(oActContactList.List.GetMutableEntity(i))
                    Case ActGlobal.ActRegion.Group
                        oEntity.loadByMutableEntity(oActGroupList.List.GetMutableEntity(i))
                    Case ActGlobal.ActRegion.Company
                        oEntity.loadByMutableEntity(oActCompanyList.List.GetMutableEntity(i))
                    Case ActGlobal.ActRegion.Opportunity
                        oEntity.loadByMutableEntity(oActOpportunityList.List.GetMutableEntity(i))
                End Select

                ' A field without a value comes back as Nothing and is treated as empty text, so
                ' it can still match an empty search.
                Dim _value As String = CStr(oActField.getValue(oEntity.Entity))

                If _value Is Nothing Then _value = String.Empty
                ' {0} in the search text is replaced by the current field value for this pre-test
                ' only; myReplace gets the raw searchString and substitutes {0} itself. For
                ' example, a search of "{0}" becomes the whole value, so every record passes. An
                ' empty search passes too, since IndexOf("") is 0.
                Dim _searchstring As String = searchString.Replace("{0}", _value)

                ' The containment test is only a filter, and a record that fails it is skipped
                ' without calling myReplace. Without case sensitivity, upper-cased copies of both
                ' strings are compared.
                If Not _value Is Nothing Then 'wenn nicht NULL
                    'wenn Feld enthält zu suchenden Teil (caseSensitiv) Then
                    If (bCaseSensitiv AndAlso _value.IndexOf(_searchstring) >= 0) OrElse (Not bCaseSensitiv AndAlso _value.ToUpper.IndexOf(_searchstring.ToUpper()) >= 0) Then
                        'Then Teil in Ziel ersetzen
                        Dim _replaceString As String
                        ' Without a separator, substrings anywhere in the value are replaced. With
                        ' one, only items equal to the search text are.
                        If bSeparator = False Then
                            _replaceString = myReplace(_value, searchString, replaceString, bCaseSensitiv)
                        Else
                            ' Items are trimmed and joined again without spaces only when an item
                            ' changed; when none did, the field comes back as it was and is not saved.
                            _replaceString = myReplace(_value, searchString, replaceString, bCaseSensitiv, sSeparator)
                        End If

                        'Wenn überhaubt Ersetzt wurde
                        If _value <> _replaceString Then
                            'Feld setzen
                            oActField.setValue(oEntity.Entity, _replaceString)
                            ' Each changed record is saved at once, so a later cancel, error or
                            ' demo stop leaves the earlier records changed.
                            oEntity.Entity.Update()

                            ' Counts only records whose text really changed; a match that yields
                            ' identical text is neither saved nor counted.
                            iCount += 1

                            'Wenn Demo nur max. 10 wirklich geänderte Datensätze
                            If oActOpt.oRegistration.RegistrierungsModus = RegistrationMode.Demo And iCount >= 10 Then
                                ' In demo mode the tenth changed record ends the run. The status
                                ' shows progress including this record, the views are refreshed, a
                                ' notice appears and the status form closes, skipping the normal
                                ' refresh after the loop.
                                oStatus.Cancel = True
                                oStatus.Label1.Text = String.Format("{0} von {1} geprüft ({2} ersetzt).", (i + 1).ToString(), _count.ToString(), iCount.ToString())
                                oStatus.Label1.Text += " - Demo Abbruch"
                                oActApp.RefreshLoadedViews()
                                MsgBox(ResActReplace.DemoAbbruchActReplace, MsgBoxStyle.Exclamation)
                                oStatus.closeForm()
                                Exit Sub
                            End If
                        End If
                    End If
                End If

                ' Value i + 1 reaches Maximum (_count) on the last record.
                oStatus.ProgressBar.Value = i + 1
                oStatus.Label1.Text = String.Format("{0} von {1} geprüft ({2} ersetzt).", (i + 1).ToString(), _count.ToString(), iCount.ToString())
                ' DoEvents lets the status window repaint and handle a cancel click that sets
                ' oStatus.Cancel, which is checked right after.
                Application.DoEvents()

                ' Cancellation takes effect only between records, after the current one is fully
                ' processed; the refresh after the loop still runs.
                If oStatus.Cancel Then
                    oStatus.Label1.Text += " - Abgebrochen"
                    Exit For
                End If
            Next
            ' Reloads the open views so they show the saved values.
            oActApp.RefreshLoadedViews()
        Catch ex As Exception
            MsgBox("Fehler in ActReplaceClass.doReplace()" & vbNewLine & vbNewLine & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every occurrence of sOldString in sText with sNewString and returns the result;
    ''' sText itself is not changed for the caller.
    ''' </summary>
    Function myReplace(ByVal sText As String, ByVal sOldString As String, ByVal sNewString As String, ByVal bCaseSensitiv As Boolean) As String
        Try
            ' {0} in either string stands for the whole original text. For example, old "{0}" and
            ' new "Nr. {0}" on "12" give "Nr. 12".
            Dim _oldString As String = sOldString.Replace("{0}", sText)
            Dim _newString As String = sNewString.Replace("{0}", sText)

            'Space, Replace funktioniert nicht richtig!
            If _oldString = String.Empty Then
                ' An empty search text replaces the entire value, so "abc" with an empty search
                ' and new "x" becomes "x".
                myReplace = _newString
                Exit Function
            End If

            If bCaseSensitiv Then
                ' The case-sensitive path uses String.Replace, which replaces every exact
                ' occurrence.
                myReplace = sText.Replace(_oldString, _newString)
            Else
                'Do not use the Replace(), because of not case sensitive can replace other words than intended
                'e.g. Replace("a", "b") OK, but Replace("aA", "bb") is not OK, because replace Part of the string
                myReplace = String.Empty
                ' Matching runs on upper-cased copies, but the pieces kept are cut from the
                ' original, so unmatched text keeps its case. Example: "Hallo Welt", old "welt",
                ' new "Erde": found at 6, so the result is "Hallo " & "Erde", and the rest is
                ' empty, giving "Hallo Welt" → "Hallo Erde".
                _oldString = _oldString.ToUpper
                Dim testString As String = sText.ToUpper
                Dim _found As Integer = testString.IndexOf(_oldString)
                Do While _found >= 0
                    myReplace &= sText.Substring(0, _found) & _newString
                    ' Both strings advance past the match by the same length, so the search
                    ' resumes after it and inserted text is never searched again. Old "a" and new
                    ' "aa" therefore cannot loop.
                    sText = sText.Substring(_found + _oldString.Length)
                    testString = testString.Substring(_found + _oldString.Length)

                    _found = testString.IndexOf(_oldString)
                Loop
                ' Appends the text after the last match; with no match at all the result is the
                ' whole unchanged sText.
                myReplace &= sText
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActReplaceClass.myReplace()" & vbNewLine & vbNewLine & ex.ToString())
            ' On error the original text is returned, so doReplace sees no change and saves
            ' nothing.
            myReplace = sText
        End Try
    End Function

    ''' <summary>
    ''' Splits sText on sSeparator and replaces items that equal the search text as a whole, not
    ''' substrings within items.
    ''' </summary>
    Function myReplace(ByVal sText As String, ByVal sOldString As String, ByVal sNewString As String, ByVal bCaseSensitiv As Boolean, ByVal sSeparator As String) As String
        Try
            'This Function is used if Replacement is deeper than a single string

            Dim _StringArray() As String = Split(sText, sSeparator)
            Dim _oldString As String
            Dim _newString As String
            Dim _found As Boolean
            Dim _changed As Boolean = False

            ' The search and replace strings are trimmed once and each item is trimmed in the
            ' loop, so a search "b" matches the item " b ".
            sOldString = sOldString.Trim(" "c)
            sNewString = sNewString.Trim(" "c)

            For j As Integer = 0 To _StringArray.Length - 1
                _StringArray(j) = _StringArray(j).Trim(" "c)
                ' {0} is replaced per item: old "{0}" matches every item, and new "[{0}]" turns
                ' "a;b" into "[a];[b]".
                _oldString = sOldString.Replace("{0}", _StringArray(j))
                _newString = sNewString.Replace("{0}", _StringArray(j))

                ' Equality, not containment: a search for "b" leaves the item "bc" untouched.
                If bCaseSensitiv Then
                    If _StringArray(j) = _oldString Then
                        _found = True
                    Else
                        _found = False
                    End If
                Else
                    If _StringArray(j).ToUpper = _oldString.ToUpper Then
                        _found = True
                    Else
                        _found = False
                    End If
                End If

                If _found = True Then
                    ' _changed is set only when the new text differs from the item; e.g.
                    ' case-insensitive old "B" with new "b" on item "b" leaves the field as it
                    ' was.
                    If _StringArray(j) <> _newString Then _changed = True
                    _StringArray(j) = _newString
                End If
            Next

            ' No item changed: the field stays as it was, with its spaces and empty items.
            If Not _changed Then
                myReplace = sText
                Exit Function
            End If

            ' Before joining, the array is filtered through MSGlobal.removeItem with String.Empty.
            _StringArray = MSGlobal.removeItem(_StringArray, String.Empty)

            Dim sText2 As String = String.Empty

            ' Separators go between items only, with none at the end. Example: "a; b;c", separator
            ' ";", old "b", new "x" gives the items a, x, c and the result "a;x;c".
            For i As Integer = 0 To _StringArray.Length - 2
                sText2 += _StringArray(i) + sSeparator
            Next

            ' An empty array after filtering yields an empty string.
            If _StringArray.Length > 0 Then
                sText2 += _StringArray(_StringArray.Length - 1)
            End If

            myReplace = sText2

        Catch ex As Exception
            MsgBox("Fehler in ActReplaceClass.myReplace()" & vbNewLine & vbNewLine & ex.ToString())
            ' On error the original text is returned unchanged, so the caller does not save the
            ' record.
            myReplace = sText
        End Try
    End Function

#End Region

End Class
End Namespace
