' Wraps an Act.Framework contact list and builds new lists from it. loadByContactList,
' loadCurrentContactList and loadAllContacts assign _ContactList directly. addContact,
' loadIntersection, loadUnion and loadInvert instead store their inputs in fields, reset _Cancel
' and open a modal status form, handing it the matching *_Start handler as StartEvent and Cancel
' as CancelEvent. Each handler tags contacts in a working list, updates the progress bar and
' checks _Cancel after every step, then replaces _ContactList with the tagged contacts.
' getLinkedCompanies and getLinkedOpportunities read whatever _ContactList holds when they are
' called.
Imports System.Windows.Forms
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.UI

Namespace Entity

    Public Class ActContactList
        Implements IHasErrorManager

        ''' <summary>
        ''' The application supplies the framework managers and the current contact list with its
        ''' sort criteria, and it owns every status dialog.
        ''' </summary>
        Private WithEvents oActApp As Act.UI.ActApplication
        Private oErrorManager As IErrorManager

        ''' <summary>
        ''' Holds the result of the last load or list operation. It stays Nothing until one
        ''' succeeds, and it keeps its old value when a *_Start handler is cancelled or fails before
        ''' its final assignment.
        ''' </summary>
        Private _ContactList As Act.Framework.Contacts.ContactList
        Private oContactManager As Act.Framework.Contacts.ContactManager
        Private oGroupManager As Act.Framework.Groups.GroupManager
        Private oCompanyManager As Act.Framework.Companies.CompanyManager
        Private oOpportunityManager As Act.Framework.Opportunities.OpportunityManager
        ''' <summary>
        ''' Each public list operation sets this to False before showing the dialog, and Cancel sets
        ''' it to True. The *_Start loops poll it after DoEvents, and the public method returns its
        ''' negation.
        ''' </summary>
        Private _Cancel As Boolean
        ''' <summary>
        ''' The list whose contacts loadInvert_Start filters. Only loadInvert sets it.
        ''' </summary>
        Private _TargetList As ActContactList
        ''' <summary>
        ''' Input lists for the list operations, kept from the ParamArray so the event handler can
        ''' reach them, because a handler receives only sender and e.
        ''' </summary>
        Private _ActContactListArray As ActContactList()
        ''' <summary>
        ''' The contact that addContact_Start puts first in the result. Both addContact overloads
        ''' write it.
        ''' </summary>
        Private _Contact As Act.Framework.Contacts.Contact

        'Property Accesemethods
        Public ReadOnly Property List() As Act.Framework.Contacts.ContactList
            Get
                Return Me._ContactList
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return Me.oErrorManager
            End Get
        End Property

        'New Method
        Public Sub New(ByRef actApp As Act.UI.ActApplication)
            Try
                Me.oActApp = actApp

                ' The error manager is created before the managers are read, so the Else branch
                ' can report a missing application through it. Any exception while creating it is
                ' swallowed here.
                Try
                    If Me.oErrorManager Is Nothing Then
                        Me.oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                    End If
                Catch ex As Exception
                End Try

                ' Without an application all four managers stay Nothing. getLinkedCompanies and
                ' getLinkedOpportunities check for that before using them.
                If Not Me.oActApp Is Nothing Then
                    Me.oContactManager = Me.oActApp.ActFramework.Contacts
                    Me.oGroupManager = Me.oActApp.ActFramework.Groups
                    Me.oCompanyManager = Me.oActApp.ActFramework.Companies
                    Me.oOpportunityManager = Me.oActApp.ActFramework.Opportunities
                Else
                    Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
                End If

            Catch ex As Exception
                ' Any other failure during construction is shown in a message box rather than
                ' thrown, so the caller still gets an object, possibly with its managers unset.
                MsgBox("Fehler in ActContactList.New()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub

        'Load-Methods
        Public Function loadByContactList(ByVal contactList As Act.Framework.Contacts.ContactList) As Integer
            ' Keeps the caller's list object itself, so later operations that read List see that
            ' same instance.
            Me._ContactList = contactList
        End Function

        Public Function loadCurrentContactList() As Integer
            Try
                ' Takes the list the application shows at the time of the call. A later change in
                ' the UI does not update this field.
                Me._ContactList = Me.oActApp.ApplicationState.CurrentContactList
            Catch ex As Exception
                MsgBox("Fehler in ActContactList.loadCurrentContactList()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        Public Function loadAllContacts(ByVal oSortCriteria As Act.Shared.Collections.SortCriteria()) As Integer
            Try
                ' Fetches the contacts from the contact manager sorted by oSortCriteria. The list
                ' operations call GetContacts the same way to get their working list.
                Me._ContactList = Me.oContactManager.GetContacts(oSortCriteria)
            Catch ex As Exception
                MsgBox("Fehler in ActContactList.loadAllContacts()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Adds one contact ahead of the current list through the status dialog. The work runs in
        ''' addContact_Start; this function only wires the events, stores oContact and reports True
        ''' unless Cancel ran. If showing the dialog throws, the message box appears and the
        ''' function returns its default value, False.
        ''' </summary>
        Public Function addContact(ByVal oStatus As StatusForm1, ByVal oContact As Act.Framework.Contacts.Contact) As Boolean
            Try
                'Ereignisse Zuordnen
                oStatus.StartEvent = New EventHandler(AddressOf addContact_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                'Member und Control laden
                Me._Contact = oContact
                Me._Cancel = False
                ' Making the form owned by the application ties it to the main window. ShowDialog
                ' blocks until the form closes, so _Cancel is read only after the handler has
                ' finished or been cancelled.
                Me.oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                'Status zurückgeben
                If Me._Cancel = False Then
                    ' True only means Cancel did not run. A handler that exits early or fails also
                    ' leaves _Cancel False, so True does not prove that a new list was stored.
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the other overload, but the contact comes from the wrapper's Entity
        ''' property.
        ''' </summary>
        Public Function addContact(ByVal oStatus As StatusForm1, ByVal oActContact As ActContact) As Boolean
            Try
                'Ereignisse Zuordnen
                oStatus.StartEvent = New EventHandler(AddressOf addContact_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                'Member und Control laden
                Me._Contact = oActContact.Entity
                Me._Cancel = False
                Me.oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                'Status zurückgeben
                If Me._Cancel = False Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Builds a fresh tagged list holding _Contact followed by every contact of _ContactList,
        ''' then replaces _ContactList with the tagged contacts sorted by the current list's
        ''' criteria. It expects the status form as sender. It leaves _ContactList untouched when
        ''' the sender is not a StatusForm1, when _Contact is Nothing, or when the operation is
        ''' cancelled.
        ''' </summary>
        Public Sub addContact_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim i As Integer
            Dim oContactList As Act.Framework.Contacts.ContactList
            Dim oActSortCriteriaArray As Act.Shared.Collections.SortCriteria()
            Dim oStatus As StatusForm1

            Try
                oStatus = TryCast(sender, StatusForm1)

                'Prüfen ob Objettyp korrekt geladen wurde
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                'Prüfen ob Member vorhanden sind
                If Me._Contact Is Nothing Then Exit Sub

                'Prüfen ob Ausgangskontaktliste existiert
                If Me._ContactList Is Nothing Then
                    ' With no existing list, the working list is the full contact set with its
                    ' tags cleared. Only the new contact gets tagged, so the result has one entry
                    ' and the bar is set straight to 1 of 1.
                    oContactList = oActApp.ActFramework.Contacts.GetContacts(Nothing)
                    oContactList.TaggedItems.Clear()

                    'Konfiguriere den Status-Fortschrittsbalken
                    oStatus.progressBar1.Minimum = 0
                    oStatus.progressBar1.Maximum = 1
                    oStatus.progressBar1.Value = 1

                    'Fortschrittsbalken und Status-Text aktualisieren
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, "1", "1")

                    'Neuen Kontakt in die Kontaktliste einfügen
                    oContactList.TaggedItems.Add(Me._Contact)

                    'Status aktualisieren
                    Application.DoEvents()

                    ' A cancel here exits before the tagged contacts are fetched, so _ContactList
                    ' stays Nothing.
                    If Me._Cancel = True Then Exit Sub
                Else

                    'Erzeuge neue Kontaktliste und kopiere alle Elemente in diese
                    oContactList = oActApp.ActFramework.Contacts.GetContacts(Nothing)
                    ' Tags are cleared first because every tag left on this list would end up in
                    ' the result.
                    oContactList.TaggedItems.Clear()

                    'Konfiguriere den Status-Fortschrittsbalken
                    oStatus.progressBar1.Minimum = 0
                    ' The new contact counts as step 1, so the bar runs to Count + 1. For an
                    ' existing list of 3 contacts the maximum is 4, the label starts at "1 von 4",
                    ' and the loop moves the value through 2, 3 and 4.
                    oStatus.progressBar1.Maximum = Me._ContactList.Count + 1
                    oStatus.progressBar1.Value = 1

                    'Fortschrittsbalken und Status-Text aktualisieren
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, "1", (Me._ContactList.Count + 1).ToString)

                    'Neuen Kontakt in die Kontaktliste einfügen
                    oContactList.TaggedItems.Add(Me._Contact)

                    'Kopiere Kontakte in die neue Kontaktliste
                    For i = 0 To Me._ContactList.Count - 1

                        'Fortschrittsbalken und Status-Text aktualisieren
                        oStatus.progressBar1.Value = i + 2
                        ' The step number is i + 2 because index 0 of the old list is the second
                        ' contact overall.
                        oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, (i + 2).ToString, (Me._ContactList.Count + 1).ToString)

                        'Status aktualisieren
                        Application.DoEvents()

                        ' DoEvents lets the form repaint and lets Cancel set _Cancel before this
                        ' check. After a cancel, the contacts tagged so far are not turned into a
                        ' result and _ContactList keeps the old list.
                        If Me._Cancel = True Then Exit Sub

                        'Datensatz hinzufügen
                        oContactList.TaggedItems.Add(Me._ContactList.Item(i))
                    Next
                End If

                'Tagged Contacts zurückgeben
                Try
                    ' The result is sorted like the list the application currently shows, or with
                    ' Nothing as the criteria when no list is shown.
                    If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                        oActSortCriteriaArray = Nothing
                    Else
                        oActSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
                    End If
                    ' The stored list is replaced only if this call succeeds. A failure is
                    ' recorded in the error manager, and the old list stays.
                    Me._ContactList = oContactManager.GetTaggedContacts(oActSortCriteriaArray, oContactList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActContactList.addContact_Start()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the status dialog to compute the intersection of the given lists into this object.
        ''' It returns False if Cancel ran. Any number of lists may be passed; Nothing, zero lists
        ''' or one list are handled in loadIntersection_Start.
        ''' </summary>
        Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActContactListArray As ActContactList()) As Boolean
            Try
                'Ereignisse Zuordnen
                oStatus.StartEvent = New EventHandler(AddressOf loadIntersection_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                'Member und Control laden
                Me._ActContactListArray = oActContactListArray
                Me._Cancel = False
                Me.oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                'Status zurückgeben
                If Me._Cancel = False Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Kontaktlisten." & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Walks every contact returned by GetContacts for the current sort criteria and tags those
        ''' that appear in all lists of _ActContactListArray. The inner check stops at the first
        ''' list that lacks the contact. For example, lists {A, B} and {B, C} tag only B, and the
        ''' tagged contacts then replace _ContactList.
        ''' </summary>
        Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim oStatus As StatusForm1
            Dim i As Integer
            Dim j As Integer
            Dim oContactList As Act.Framework.Contacts.ContactList
            Dim ItemIsInAllLists As Boolean
            Dim oActSortCriteriaArray As Act.Shared.Collections.SortCriteria()

            Try
                oStatus = TryCast(sender, StatusForm1)

                'Prüfen ob Objettyp korrekt geladen wurde
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                'Prüfen ob Member vorhanden sind
                If Me._ActContactListArray Is Nothing Then
                    ' No input lists gives an empty result, which is represented by Nothing.
                    Me._ContactList = Nothing
                    Exit Sub
                End If
                If Me._ActContactListArray.Length = 0 Then
                    Me._ContactList = Nothing
                    Exit Sub
                End If
                If Me._ActContactListArray.Length = 1 Then
                    ' A single list is passed through as the same object, without the loop or a
                    ' copy, and its tags are not touched.
                    Me._ContactList = Me._ActContactListArray(0).List
                    Exit Sub
                End If

                'Sortierkritierien ermitteln
                If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                    oActSortCriteriaArray = Nothing
                Else
                    oActSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
                End If

                'Erzeuge neue Kontaktliste und kopiere alle Elemente in diese
                oContactList = oActApp.ActFramework.Contacts.GetContacts(oActSortCriteriaArray)
                ' Existing tags are cleared because the tagged set becomes the result.
                oContactList.TaggedItems.Clear()

                'Konfiguriere den Status-Fortschrittsbalken
                oStatus.progressBar1.Minimum = 0
                ' The bar counts every contact returned by GetContacts, not only those in the
                ' input lists, so its length grows with the size of the contact set.
                oStatus.progressBar1.Maximum = oContactList.Count

                'Fortschrittsbalken und Status-Text aktualisieren
                oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, "0", oContactList.Count.ToString)

                'Kopiere alle Kontakte in die neue Kontaktliste
                For i = 0 To oContactList.Count - 1

                    'Konfiguriere den Status-Fortschrittsbalken
                    oStatus.progressBar1.Value = i + 1

                    'Fortschrittsbalken und Status-Text aktualisieren
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, (i + 1).ToString, oContactList.Count.ToString)

                    'Status aktualisieren
                    Application.DoEvents()

                    'Bei Abbruch, Funktion beenden
                    If Me._Cancel = True Then Exit Sub

                    'Prüfen ob der Datensatz in allen Listen enthalten ist
                    ItemIsInAllLists = True
                    ' Each Contains call searches one input list, so every contact of the outer
                    ' loop costs up to one search per list.
                    For j = 0 To Me._ActContactListArray.Length - 1

                        'Datensatz prüfen
                        If Me._ActContactListArray(j).List.Contains(oContactList.Item(i)) = False Then
                            ItemIsInAllLists = False
                            Exit For
                        End If
                    Next

                    'Falls der Datensatz vorhanden ist, Datensatz in neuer Kontaktliste taggen
                    If ItemIsInAllLists = True Then oContactList.TaggedItems.Add(oContactList.Item(i))
                Next

                'Tagged Contacts zurückgeben
                Try
                    ' The result uses the same sort criteria as the working list, so it follows
                    ' the current list's order.
                    Me._ContactList = oContactManager.GetTaggedContacts(oActSortCriteriaArray, oContactList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActContactList.loadIntersection_Start()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Works like loadIntersection, but its handler keeps the contacts that appear in at least
        ''' one of the lists.
        ''' </summary>
        Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActContactListArray As ActContactList()) As Boolean
            Try
                'Ereignisse Zuordnen
                oStatus.StartEvent = New EventHandler(AddressOf loadUnion_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                'Member und Control laden
                Me._ActContactListArray = oActContactListArray
                Me._Cancel = False
                Me.oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                'Status zurückgeben
                If Me._Cancel = False Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Runs the same pass as loadIntersection_Start with the test reversed: a contact is tagged
        ''' as soon as one list contains it. Lists {A, B} and {B, C} therefore give A, B and C.
        ''' Nothing, zero lists or one list are handled exactly as in the intersection.
        ''' </summary>
        Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim oStatus As StatusForm1
            Dim i As Integer
            Dim j As Integer
            Dim oContactList As Act.Framework.Contacts.ContactList
            Dim ItemExistsInList As Boolean
            Dim oActSortCriteriaArray As Act.Shared.Collections.SortCriteria()

            Try
                oStatus = TryCast(sender, StatusForm1)

                'Prüfen ob Objettyp korrekt geladen wurde
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                'Prüfen ob Member vorhanden sind
                If Me._ActContactListArray Is Nothing Then
                    Me._ContactList = Nothing
                    Exit Sub
                End If
                If Me._ActContactListArray.Length = 0 Then
                    Me._ContactList = Nothing
                    Exit Sub
                End If
                If Me._ActContactListArray.Length = 1 Then
                    ' As in the intersection, a single list is passed through unchanged.
                    Me._ContactList = Me._ActContactListArray(0).List
                    Exit Sub
                End If

                'Sortierkritierien ermitteln
                If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                    oActSortCriteriaArray = Nothing
                Else
                    oActSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
                End If

                'Erzeuge neue Kontaktliste und kopiere alle Elemente in diese
                oContactList = oActApp.ActFramework.Contacts.GetContacts(oActSortCriteriaArray)
                oContactList.TaggedItems.Clear()

                'Konfiguriere den Status-Fortschrittsbalken
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = oContactList.Count

                'Fortschrittsbalken und Status-Text aktualisieren
                oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, "0", oContactList.Count.ToString)

                'Kopiere alle Kontakte in die neue Kontaktliste
                For i = 0 To oContactList.Count - 1

                    'Konfiguriere den Status-Fortschrittsbalken
                    oStatus.progressBar1.Value = i + 1

                    'Fortschrittsbalken und Status-Text aktualisieren
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, (i + 1).ToString, oContactList.Count.ToString)

                    'Status aktualisieren
                    Application.DoEvents()

                    'Bei Abbruch, Funktion beenden
                    If Me._Cancel = True Then Exit Sub

                    'Prüfen ob der Datensatz in einer der Listen enthalten ist
                    ItemExistsInList = False
                    ' Exit For stops at the first list that contains the contact, because one hit
                    ' decides the union.
                    For j = 0 To Me._ActContactListArray.Length - 1

                        'Datensatz prüfen
                        If Me._ActContactListArray(j).List.Contains(oContactList.Item(i)) = True Then
                            ItemExistsInList = True
                            Exit For
                        End If
                    Next

                    'Falls der Datensatz vorhanden ist, Datensatz in neuer Kontaktliste taggen
                    If ItemExistsInList = True Then oContactList.TaggedItems.Add(oContactList.Item(i))
                Next

                'Tagged Contacts zurückgeben
                Try
                    ' On failure the error is recorded and the previous _ContactList is kept.
                    Me._ContactList = oContactManager.GetTaggedContacts(oActSortCriteriaArray, oContactList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActContactList.loadUnion_Start()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the status dialog to keep only those contacts of oTargetList that appear in none
        ''' of the given lists, that is, the target minus all the lists. It returns False if Cancel
        ''' ran.
        ''' </summary>
        Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActContactList, ByVal ParamArray oActContactListArray As ActContactList()) As Boolean
            Try
                'Ereignisse Zuordnen
                oStatus.StartEvent = New EventHandler(AddressOf loadInvert_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                'Member und Control laden
                Me._TargetList = oTargetList
                Me._ActContactListArray = oActContactListArray
                Me._Cancel = False
                Me.oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                'Status zurückgeben
                If Me._Cancel = False Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Kontaktlisten." & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other two list operations, the working list here is the target list itself
        ''' rather than a fresh GetContacts result, so its own tags are cleared and then set. For
        ''' example, target {A, B, C, D} with lists {B} and {D} gives A and C. With Nothing or no
        ''' lists, the target object itself becomes _ContactList.
        ''' </summary>
        Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim oStatus As StatusForm1
            Dim i As Integer
            Dim j As Integer
            Dim oContactList As Act.Framework.Contacts.ContactList
            Dim ItemIsInAllLists As Boolean
            Dim oActSortCriteriaArray As Act.Shared.Collections.SortCriteria()

            Try
                oStatus = TryCast(sender, StatusForm1)

                'Prüfen ob Objettyp korrekt geladen wurde
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                'Sortierkritierien ermitteln
                If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                    oActSortCriteriaArray = Nothing
                Else
                    oActSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
                End If

                'Zielliste laden und Markierungen zurücksetzen
                oContactList = Me._TargetList.List
                ' Tags are cleared before the input check, so even the early exits below leave the
                ' target with no tagged items.
                oContactList.TaggedItems.Clear()

                'Prüfen ob Member vorhanden sind
                If Me._ActContactListArray Is Nothing Then
                    Me._ContactList = oContactList
                    Exit Sub
                End If
                If Me._ActContactListArray.Length = 0 Then
                    Me._ContactList = oContactList
                    Exit Sub
                End If

                'Konfiguriere den Status-Fortschrittsbalken
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = oContactList.Count

                'Fortschrittsbalken und Status-Text aktualisieren
                oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, "0", oContactList.Count.ToString)

                'Prüfen ob eine Differenzmenge vorhanden ist
                For i = 0 To oContactList.Count - 1

                    'Konfiguriere den Status-Fortschrittsbalken
                    oStatus.progressBar1.Value = i + 1

                    'Fortschrittsbalken und Status-Text aktualisieren
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Contacts, (i + 1).ToString, oContactList.Count.ToString)

                    'Status aktualisieren
                    Application.DoEvents()

                    'Bei Abbruch, Funktion beenden
                    If Me._Cancel = True Then Exit Sub

                    'Prüfen ob der Datensatz in keiner der Listen enthalten ist
                    ItemIsInAllLists = True
                    ' In this handler ItemIsInAllLists stays True only when no list contains the
                    ' contact. The first hit sets it to False and ends the search.
                    For j = 0 To Me._ActContactListArray.Length - 1

                        'Datensatz prüfen
                        If Me._ActContactListArray(j).List.Contains(oContactList.Item(i)) = True Then
                            ItemIsInAllLists = False
                            Exit For
                        End If
                    Next

                    'Falls der Datensatz in keiner Liste vorhanden ist, Datensatz in der Kontaktliste taggen
                    If ItemIsInAllLists = True Then oContactList.TaggedItems.Add(oContactList.Item(i))
                Next

                'Tagged Contacts zurückgeben
                Try
                    ' The tagged contacts of the target become the new result. On failure the
                    ' error is recorded and _ContactList is not changed.
                    Me._ContactList = oContactManager.GetTaggedContacts(oActSortCriteriaArray, oContactList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActContactList.loadInvert_Start()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
            End Try
        End Sub

        'Cancel Method
        Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Only sets the flag. A running handler sees it after its next DoEvents, and the
            ' public method then returns False.
            Me._Cancel = True
        End Sub

        'Weitere wichtige Methoden
        Public Function getLinkedCompanies() As Entity.ActCompanyList
            ' Returns the companies linked to the contacts in _ContactList, wrapped in a new
            ' ActCompanyList on the same application, so a load or list operation should fill
            ' _ContactList first. Without a company manager, it records an error and returns
            ' Nothing. Exceptions are shown in a message box and also yield Nothing.
            Try
                Dim oCompanyList As Act.Framework.Companies.CompanyList
                Dim oActCompanyList As Entity.ActCompanyList
                If Me.oCompanyManager Is Nothing Then
                    Me.ErrorManager.SetError("Fehler bei getLinkedCompanies(): CompanyManager wurde nicht geladen.")
                    Return Nothing
                Else
                    oCompanyList = Me.oCompanyManager.GetLinkedCompanies(Me._ContactList)
                    oActCompanyList = New Entity.ActCompanyList(Me.oActApp)
                    oActCompanyList.loadByCompanyList(oCompanyList)
                    Return oActCompanyList
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActContactList.getLinkedCompanies()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
                Return Nothing
            End Try
        End Function

        Public Function getLinkedOpportunities() As Entity.ActOpportunityList
            Try
                Dim oOpportunityList As Act.Framework.Opportunities.OpportunityList
                Dim oActOpportunityList As Entity.ActOpportunityList
                If Me.oOpportunityManager Is Nothing Then
                    Me.ErrorManager.SetError("Fehler bei getLinkedOpportunities(): OpportunityManager wurde nicht geladen.")
                    Return Nothing
                Else
                    ' Both Nothing arguments are passed unchanged to GetOpportunitiesByContacts,
                    ' and the returned list is wrapped in an ActOpportunityList built on the same
                    ' application.
                    oOpportunityList = Me.oOpportunityManager.GetOpportunitiesByContacts(Me._ContactList, Nothing, Nothing)
                    oActOpportunityList = New Entity.ActOpportunityList(Me.oActApp)
                    oActOpportunityList.loadByOpportunityList(oOpportunityList)
                    Return oActOpportunityList
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActContactList.getLinkedOpportunities()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
