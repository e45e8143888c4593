' Wraps an Act company list and derives new lists from it. It can load the current, all, selected
' or a given list, combine several wrappers by intersection, union or exclusion, and expand the
' companies into a contact list without duplicates. Each long operation uses two steps: a public
' method stores its inputs in fields, wires its start handler and Cancel onto a status form, and
' shows the form modally; the matching _Start handler then does the work and writes its result to
' _CompanyList or _ContactList. The shared _Cancel flag is reset before each dialog and polled in
' the loops right after Application.DoEvents. The methods catch exceptions and either record them
' through the error manager or show them in a message box.
Imports Act.Framework
Imports Act.Framework.Interfaces
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.MetaData

Namespace Entity
    Public Class ActCompanyList
        Implements IHasErrorManager

#Region " Membervariables "
        ''' <summary>
        ''' Host application: the source of the framework managers and of the current list state,
        ''' and the owner window of the status dialogs.
        ''' </summary>
        Dim WithEvents oActApp As Act.UI.ActApplication

        Private oErrorManager As IErrorManager
        ''' <summary>
        ''' Result of the last load or set operation, exposed by List and read by both getContacts
        ''' methods. A cancel or a failure before assignment leaves it at its earlier value, while
        ''' the empty-input branches of the intersection and union handlers set it to Nothing.
        ''' </summary>
        Private _CompanyList As Act.Framework.Companies.CompanyList
        ' Membervariables für den Zugriff auf das ACT! Objektmodell
        Private oContactManager As Act.Framework.Contacts.ContactManager
        Private oGroupManager As Act.Framework.Groups.GroupManager
        ''' <summary>
        ''' Used for GetCompanies and GetTaggedCompanies; it stays Nothing when the constructor
        ''' received no application.
        ''' </summary>
        Private oCompanyManager As Act.Framework.Companies.CompanyManager

        ' Membervariable, in dem der Cancel-Status abgelegt wird
        Private _Cancel As Boolean

        ' Membervariable für die Zielliste der Invertierung
        Private _TargetList As Entity.ActCompanyList

        ' Membervariable für die zu verknüpfenden Listen
        Private _ActCompanyListArray() As Entity.ActCompanyList

        ' Membervariable für ActContactList
        Private _ContactList As Entity.ActContactList
#End Region

#Region " Properties "
        ''' <summary>
        ''' Other wrappers read this during intersection, union and inversion, where each input's
        ''' List is tested with Contains; it can be Nothing before any load or after an empty set
        ''' operation.
        ''' </summary>
        Public ReadOnly Property List() As Act.Framework.Companies.CompanyList
            Get
                Return _CompanyList
            End Get
        End Property
#End Region

#Region "IHasErrorManager Member"
        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property
#End Region


        ''' <summary>
        ''' Resolves the contact, group and company managers once from the framework. Without an
        ''' application these stay Nothing and the problem is only recorded through the error
        ''' manager, so later calls that need them fail inside their own exception handlers.
        ''' </summary>
        Sub New(ByRef actApp As Act.UI.ActApplication)

            Try
                oActApp = actApp

                ' A failure while creating the error manager is swallowed so that the managers
                ' below are still resolved.
                Try
                    ' Fehlermanagement initialisieren
                    If oErrorManager Is Nothing Then
                        oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                    'Fehler ignorieren und selber weiterarbeiten
                End Try

                If Not oActApp Is Nothing Then
                    oContactManager = oActApp.ActFramework.Contacts
                    oGroupManager = oActApp.ActFramework.Groups
                    oCompanyManager = oActApp.ActFramework.Companies
                Else
                    Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.New()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

#Region " Firmendaten laden "
        ''' <summary>
        ''' Adopts the given list as it is, with no validation; Nothing is accepted and later makes
        ''' getContacts(StatusForm2) report that no list is loaded.
        ''' </summary>
        Public Function loadByCompanyList(ByVal CompanyList As Act.Framework.Companies.CompanyList) As Integer
            Try
                _CompanyList = CompanyList
            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadByCompanyList()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        Public Function loadCurrentCompanyList() As Integer
            Try
                ' The application state may hold no current company list, in which case
                ' _CompanyList becomes Nothing.
                _CompanyList = oActApp.ApplicationState.CurrentCompanyList
            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadCurrentCompanyList()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Loads every company in the database in the given order; the same full set is the
        ''' candidate set that the intersection and union handlers scan.
        ''' </summary>
        Public Function loadAllCompanies(ByVal oSortCriteria() As Act.Shared.Collections.SortCriteria) As Integer
            Try
                _CompanyList = oCompanyManager.GetCompanies(oSortCriteria)
            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadAllCompanies()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

#End Region

#Region " Firmen anzeigen "

#Region " Firmen als Schnittmenge neu anzeigen "
        ''' <summary>
        ''' Runs an intersection. The lists are stored for loadIntersection_Start, and the modal
        ''' ShowDialog blocks until the status form closes, so work started through its StartEvent
        ''' has finished before _Cancel is read. The Boolean only reports whether the user
        ''' cancelled: failures inside the handler go to the error manager, and an exception here
        ''' ends the function with the default False.
        ''' </summary>
        Public Function loadIntersection(ByVal oStatus As DalraRel.SybeVel4.Plugin.StatusForm1, ByVal ParamArray oActCompanyListArray() As Entity.ActCompanyList) As Boolean
            Try

                ' Events zuweisen 
                oStatus.StartEvent = New EventHandler(AddressOf loadIntersection_Start)
                ' Cancel is shared by every dialog of this class; it only raises _Cancel, which
                ' the running loop tests at its next check.
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                ' Parameter speichern
                _ActCompanyListArray = oActCompanyListArray

                ' Cancel-Flag initialisieren
                _Cancel = False

                ' einfügen in ActApp
                oActApp.AddOwnedForm(oStatus)

                ' Formular anzeigen
                oStatus.ShowDialog(oActApp)


                ' Cancel-Status auswerten
                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Firmenlisten." & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Builds the intersection by scanning every company in the database, tagging those that
        ''' each input list contains, and then asking the framework for the tagged companies.
        ''' Example with three lists: a company found in lists 0 and 1 but not in list 2 stops the
        ''' inner loop at index 2 with bOK False and stays untagged; a company found in all three is
        ''' tagged.
        ''' </summary>
        Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Try

                ' Status Fenster kommt via EventArgs rein
                Dim oStatus As DalraRel.SybeVel4.Plugin.StatusForm1 = TryCast(sender, DalraRel.SybeVel4.Plugin.StatusForm1)

                ' The handler expects the status form as sender, because it drives that form's
                ' progress bar and label directly.
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                ' Ausgabeliste leeren
                If _ActCompanyListArray Is Nothing Then
                    ' Leere Ausgabeliste zurückgeben
                    _CompanyList = Nothing
                    Exit Sub
                End If

                ' Zero lists give Nothing rather than an empty list, so callers must handle a
                ' Nothing List; a single list is taken over without the database scan.
                If _ActCompanyListArray.Length = 0 Then
                    ' Leere Ausgabeliste zurückgeben
                    _CompanyList = Nothing
                    Exit Sub
                ElseIf _ActCompanyListArray.Length = 1 Then
                    ' Nur eine Liste wurde übergeben, die mmit sich selbst geschnitten wird
                    _CompanyList = _ActCompanyListArray(0).List
                    Exit Sub
                End If

                ' Neue Sortierung von der Anwendung übernehmen
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria = Nothing
                ' The sort order comes from the company list the user currently sees, or is
                ' Nothing when there is none; the same criteria are reused for the final
                ' GetTaggedCompanies call.
                oSortCriteria = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)

                ' Hilfsliste erstellen, von der alle CompanyID'S übernommen werden
                Dim TemplateList As Act.Framework.Companies.CompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteria)

                ' Tagged Items leeren
                TemplateList.TaggedItems.Clear()

                Dim bOK As Boolean
                Dim Count1 As Integer
                Dim Count2 As Integer

                ' Vorgang starten
                oStatus.progressBar1.Minimum = 0
                ' The bar advances one step per company; with 500 companies it shows 1 to 500
                ' while Count1 runs from 0 to 499.
                oStatus.progressBar1.Maximum = TemplateList.Count
                oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", TemplateList.Count.ToString)

                ' Alle Firmen der Stammliste durchlaufen
                For Count1 = 0 To TemplateList.Count - 1
                    ' Statusanzeige aktualisieren
                    oStatus.progressBar1.Value = Count1 + 1
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", (Count1 + 1).ToString, TemplateList.Count.ToString)

                    ' RefeshUI, damit eventuell der Kancel-Button reagieren kann
                    System.Windows.Forms.Application.DoEvents()

                    ' Prüfen ob der Abbruch Button gedrückt wurde
                    If _Cancel = True Then Exit Sub

                    ' Die Schleife über die Listen abbrechen, sobald eine Liste die Firma nicht enthält
                    bOK = True
                    ' Each company costs up to one Contains call per input list, so the total work
                    ' grows with companies times lists; Exit For stops at the first list that
                    ' lacks the company.
                    For Count2 = 0 To _ActCompanyListArray.Length - 1
                        If _ActCompanyListArray(Count2).List.Contains(TemplateList(Count1)) = False Then
                            bOK = False
                            Exit For
                        End If
                    Next Count2

                    ' Firma kommt in jeder Liste vor. Also Tag setzen
                    If bOK = True Then
                        ' The tags are the loop's only output; the result list is built from them
                        ' afterwards.
                        TemplateList.TaggedItems.Add(TemplateList(Count1))
                    End If

                Next Count1

                ' Liste erzeugen
                Try
                    ' On a cancel this line is never reached, so _CompanyList keeps its earlier
                    ' value and the partial tags on the template are discarded.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, TemplateList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try


            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadIntersection_Start()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub
#End Region

#Region " Firmen als Vereinigungsmenge anzeigen "
        ''' <summary>
        ''' Follows the same flow as loadIntersection but starts loadUnion_Start; True again only
        ''' means that the user did not cancel.
        ''' </summary>
        Public Function loadUnion(ByVal oStatus As DalraRel.SybeVel4.Plugin.StatusForm1, ByVal ParamArray oActCompanyListArray() As Entity.ActCompanyList) As Boolean
            Try

                ' Events zuweisen 
                oStatus.StartEvent = New EventHandler(AddressOf loadUnion_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                ' Parameter speichern
                _ActCompanyListArray = oActCompanyListArray

                ' Cancel-Flag initialisieren
                _Cancel = False

                ' einfügen in ActApp
                oActApp.AddOwnedForm(oStatus)

                ' Formular anzeigen
                oStatus.ShowDialog(oActApp)


                ' Cancel-Status auswerten
                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Firmenlisten." & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Uses the same whole-database scan, but tags a company as soon as any input list contains
        ''' it. Example: lists {A,B} and {B,C} tag A and B on list 0 (the inner loop stops there)
        ''' and C on list 1, while D, which is in neither list, stays untagged.
        ''' </summary>
        Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Try

                ' Status Fenster kommt via EventArgs rein
                Dim oStatus As DalraRel.SybeVel4.Plugin.StatusForm1 = TryCast(sender, DalraRel.SybeVel4.Plugin.StatusForm1)

                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                ' Ausgabeliste leeren
                If _ActCompanyListArray Is Nothing Then
                    ' Leere Ausgabeliste zurückgeben
                    _CompanyList = Nothing
                    Exit Sub
                End If

                ' With zero lists the result is Nothing rather than an empty company list.
                If _ActCompanyListArray.Length = 0 Then
                    ' Leere Ausgabeliste zurückgeben
                    _CompanyList = Nothing
                    Exit Sub
                ElseIf _ActCompanyListArray.Length = 1 Then
                    ' Nur eine Liste wurde übergeben, die unverändert übernommen wird
                    _CompanyList = _ActCompanyListArray(0).List
                    Exit Sub
                End If

                ' Neue Sortierung von der Anwendung übernehmen
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria = Nothing
                ' As in the intersection, the current company list's sort criteria, or Nothing,
                ' are passed to both framework calls.
                oSortCriteria = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)

                ' Hilfsliste erstellen, von der alle CompanyID'S übernommen werden
                Dim TemplateList As Act.Framework.Companies.CompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteria)

                ' Tagged Items leeren
                TemplateList.TaggedItems.Clear()

                Dim bOK As Boolean
                Dim Count1 As Integer
                Dim Count2 As Integer

                ' Vorgang starten
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = TemplateList.Count
                oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", TemplateList.Count.ToString)

                ' Alle Firmen der Stammliste durchlaufen
                For Count1 = 0 To TemplateList.Count - 1
                    ' Statusanzeige aktualisieren
                    oStatus.progressBar1.Value = Count1 + 1
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", (Count1 + 1).ToString, TemplateList.Count.ToString)

                    ' RefeshUI, damit eventuell der Kancel-Button reagieren kann
                    System.Windows.Forms.Application.DoEvents()

                    ' Prüfen ob der Abbruch Button gedrückt wurde
                    If _Cancel = True Then Exit Sub

                    ' Die Schleife über die Listen bei einer Übereinstimmung in einer Liste abbrechen
                    bOK = False
                    ' bOK starts False and flips at the first hit; a company found in no list
                    ' falls through untagged.
                    For Count2 = 0 To _ActCompanyListArray.Length - 1
                        If _ActCompanyListArray(Count2).List.Contains(TemplateList(Count1)) = True Then
                            bOK = True
                            Exit For
                        End If
                    Next Count2

                    ' Firma kommt in mindestens einer Liste vor. Also Tag setzen
                    If bOK = True Then
                        TemplateList.TaggedItems.Add(TemplateList(Count1))
                    End If

                Next Count1

                ' Liste erzeugen
                Try
                    ' A framework failure is recorded through the error manager and leaves
                    ' _CompanyList unchanged, while loadUnion still returns True.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, TemplateList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadUnion_Start()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub
#End Region

#Region " Firmen als Umkehrmenge anzeigen "
        ''' <summary>
        ''' Stores the target list and the exclusion lists for loadInvert_Start. Unlike the other
        ''' set operations, the candidates here come from oTargetList, not from the whole database.
        ''' Calling it with no exclusion lists returns the target unchanged.
        ''' </summary>
        Public Function loadInvert(ByVal oStatus As DalraRel.SybeVel4.Plugin.StatusForm1, ByVal oTargetList As Entity.ActCompanyList, ByVal ParamArray oActCompanyListArray() As Entity.ActCompanyList) As Boolean
            Try

                ' Events zuweisen 
                oStatus.StartEvent = New EventHandler(AddressOf loadInvert_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                ' Parameter speichern
                _TargetList = oTargetList
                _ActCompanyListArray = oActCompanyListArray

                ' Cancel-Flag initialisieren
                _Cancel = False

                ' einfügen in ActApp
                oActApp.AddOwnedForm(oStatus)

                ' Formular anzeigen
                oStatus.ShowDialog(oActApp)


                ' Cancel-Status auswerten
                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Firmenlisten." & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Keeps the target companies that appear in none of the given lists. Example: target
        ''' {A,B,C,D,E} with exclusion lists {B} and {D,X}: B and D are found and stay untagged, A,
        ''' C and E are tagged, so the result holds three companies; X has no effect because only
        ''' target entries are scanned.
        ''' </summary>
        Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Try

                ' Status Fenster kommt via EventArgs rein
                Dim oStatus As DalraRel.SybeVel4.Plugin.StatusForm1 = TryCast(sender, DalraRel.SybeVel4.Plugin.StatusForm1)

                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                ' Neue Sortierung von der Anwendung übernehmen
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria = Nothing
                oSortCriteria = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)

                ' Tagged Items leeren
                Dim TemplateList As Act.Framework.Companies.CompanyList = _TargetList.List
                ' TemplateList is the target wrapper's own list, so clearing and tagging change
                ' that list's tagged items too; after a cancel it keeps the partial tags.
                TemplateList.TaggedItems.Clear()

                ' Keine Listen zum Ausschließen übergeben
                If _ActCompanyListArray Is Nothing Then
                    ' Zielliste unverändert zurückgeben
                    _CompanyList = TemplateList
                    Exit Sub
                End If

                ' Without exclusion lists the target list becomes the result as it is, with its
                ' tags already cleared.
                If _ActCompanyListArray.Length = 0 Then
                    ' Zielliste unverändert zurückgeben
                    _CompanyList = TemplateList
                    Exit Sub
                End If

                Dim bOK As Boolean
                Dim Count1 As Integer
                Dim Count2 As Integer

                ' Vorgang starten
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = TemplateList.Count
                oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", TemplateList.Count.ToString)

                ' Alle Firmen der Zielliste durchlaufen
                For Count1 = 0 To TemplateList.Count - 1
                    ' Statusanzeige aktualisieren
                    oStatus.progressBar1.Value = Count1 + 1
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", (Count1 + 1).ToString, TemplateList.Count.ToString)

                    ' RefeshUI, damit eventuell der Kancel-Button reagieren kann
                    System.Windows.Forms.Application.DoEvents()

                    ' Prüfen ob der Abbruch Button gedrückt wurde
                    If _Cancel = True Then Exit Sub

                    ' Die Schleife über die Listen bei einer Übereinstimmung in einer Liste abbrechen
                    bOK = True
                    ' bOK starts True and turns False at the first list that contains the company,
                    ' which also ends the inner loop.
                    For Count2 = 0 To _ActCompanyListArray.Length - 1
                        If _ActCompanyListArray(Count2).List.Contains(TemplateList(Count1)) = True Then
                            bOK = False
                            Exit For
                        End If
                    Next Count2

                    ' Firma kommt in keiner Liste vor. Also Tag setzen
                    If bOK = True Then
                        TemplateList.TaggedItems.Add(TemplateList(Count1))
                    End If

                Next Count1

                ' Liste erzeugen
                Try
                    ' The result is requested from the tags placed on the target's list, in the
                    ' current company list's sort order.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, TemplateList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadInvert_Start()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub
#End Region

#End Region

#Region " Kontakte anzeigen "

        ''' <summary>
        ''' Collects the contacts of every company in _CompanyList through a status dialog and
        ''' returns them as an ActContactList. _ContactList is reset to Nothing before ShowDialog,
        ''' so a cancel, an error in getContacts_Start, or a dialog that never raises StartEvent
        ''' makes this method return Nothing.
        ''' </summary>
        Public Function getContacts(ByVal oStatus As DalraRel.SybeVel4.Plugin.StatusForm2) As Entity.ActContactList
            Try

                ' Both checks report through the error manager and return Nothing before any
                ' dialog is shown.
                If _CompanyList Is Nothing Then
                    Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine CompanyList geladen.")
                    Return Nothing
                End If

                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                    Return Nothing
                End If

                ' Events zuweisen 
                oStatus.StartEvent = New EventHandler(AddressOf getContacts_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                ' Arbeitsliste zurücksetzen
                _ContactList = Nothing

                ' Cancel-Flag initialisieren
                _Cancel = False

                ' einfügen in ActApp
                oActApp.AddOwnedForm(oStatus)

                ' Formular anzeigen
                oStatus.ShowDialog(oActApp)

                Return _ContactList

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für CompanyList.getContacts()." & vbCrLf & vbCrLf & ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Walks each company's contacts, collecting contact IDs without duplicates, and then loads
        ''' all of them with one GetContactsByID call. Example: company A with contacts 1 and 2 and
        ''' company B with contacts 2 and 3 give the ID list {1, 2, 3}, and the label reports 3
        ''' contacts found.
        ''' </summary>
        Public Sub getContacts_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Try

                ' ID-Liste anlegen um die einzelnen ID-Listen einzufügen
                Dim oIDList As New List(Of System.Guid)

                ' Status Fenster kommt via EventArgs rein
                Dim oStatus As DalraRel.SybeVel4.Plugin.StatusForm2 = TryCast(sender, DalraRel.SybeVel4.Plugin.StatusForm2)

                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Exit Sub
                End If

                Dim oCompany As Act.Framework.Companies.Company
                Dim i As Integer
                Dim j As Integer
                Dim oContactList As Act.Framework.Contacts.ContactList

                ' Any failure while walking the companies aborts the whole collection, and no
                ' partial contact list is built.
                Try

                    oStatus.progressBar1.Minimum = 0
                    oStatus.progressBar1.Maximum = _CompanyList.Count
                    oStatus.progressBar1.Value = 0
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", _CompanyList.Count.ToString)

                    ' Alle Firmen der Liste durchlaufen
                    For i = 0 To _CompanyList.Count - 1
                        ' Fetches the company at index i; its contacts are read in the current
                        ' contact list's sort order, or with Nothing when no contact list is
                        ' current.
                        oCompany = _CompanyList.GetMutableEntity(i)

                        ' Sortierung des Aufrufers übernehmen
                        oContactList = oCompany.GetContacts(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria))

                        oStatus.progressBar1.Value = i + 1
                        oStatus.progressBar2.Minimum = 0
                        ' progressBar2 is rescaled for each company. The cancel check sits only
                        ' inside the contact loop, so companies without contacts pass without a
                        ' check.
                        oStatus.progressBar2.Maximum = oContactList.Count
                        oStatus.progressBar2.Value = 0
                        oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", (i + 1).ToString, _CompanyList.Count.ToString)
                        oStatus.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} Kontakten", "0", oContactList.Count.ToString)

                        ' Alle Kontakte der Firma durchlaufen
                        For j = 0 To oContactList.Count - 1

                            ' Kontakte-ID des Kontaktes hinzufügen, wenn noch nicht vorhanden
                            If oIDList.Contains(oContactList(j).ID) = False Then
                                ' List(Of Guid).Contains scans the list, so each check costs time
                                ' proportional to the number of IDs collected so far.
                                oIDList.Add(oContactList(j).ID)
                            End If

                            ' Statusanzeige aktualisieren
                            oStatus.progressBar2.Value = j + 1
                            oStatus.lblInfo2.Text = String.Format("{0} von {1} Firmen", (i + 1).ToString, _CompanyList.Count.ToString)
                            oStatus.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} Kontakten", (j + 1).ToString, oContactList.Count.ToString)
                            ' This shows the running count of distinct contacts, which can be
                            ' lower than the number of contacts visited.
                            oStatus.lblInfo3.Text = String.Format("{0} Kontakte gefunden.", oIDList.Count)

                            ' RefeshUI, damit eventuell der Kancel-Button reagieren kann
                            Application.DoEvents()

                            ' Prüfen ob der Abbruch Button gedrückt wurde
                            If _Cancel = True Then Exit Sub
                        Next j
                    Next i
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try

                ' Gefundene Kontakte als ContactList erzeugen
                Try
                    ' An empty ID array is still passed when no company has contacts, and the sort
                    ' order again follows the current contact list.
                    oContactList = oActApp.ActFramework.Contacts.GetContactsByID(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria), oIDList.ToArray)
                    ' A failure in GetContactsByID leaves _ContactList at Nothing; the wrapper is
                    ' assigned before loadByContactList runs, so a failure there leaves a wrapper
                    ' that was not loaded.
                    _ContactList = New Entity.ActContactList(oActApp)
                    _ContactList.loadByContactList(oContactList)

                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.getContacts_Start()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Handler for each status form's CancelEvent. The click is processed inside
        ''' Application.DoEvents, and the running loop tests the flag right after that call.
        ''' </summary>
        Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Membervariable für die Bearbeitung auf True setzen
            _Cancel = True
        End Sub

#Region " loadSelectedCompanies "
        ''' <summary>
        ''' Takes the companies selected in the current view, but only when that view is the company
        ''' list view; in any other view _CompanyList is left unchanged.
        ''' </summary>
        Public Function loadSelectedCompanies() As Integer
            Try
                Dim oColumn As Act.Framework.MetaData.Column
                Dim versions As String
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria

                If getCurrentActView(oActApp) = ActGlobal.ActView.CompanyListView Then
                    ' aktuelle ACT! Version ermitteln
                    versions = getACTVersion(oActApp)

                    ' aktuelle Sortierung ermitteln
                    oSortCriteria = oActApp.ApplicationState.CurrentCompanyList.SortCriteria
                    ' Only the first sort criterion is examined. Its column type, together with
                    ' compareVersion against "9", decides whether the user is asked before
                    ' loading.
                    If Not oSortCriteria Is Nothing Then
                        ' object für das Feld anlegen
                        oColumn = oActApp.ActFramework.Lookups.GetCriteriaColumn(oSortCriteria(0).Property).Column

                        ' Test, ob berechnetes Feld in altem ACT!
                        If compareVersion("9", versions) < 0 AndAlso oColumn.ColumnType <> Column.ColumnTypeNum.Simple Then

                            ' Answering Yes ends the method without loading; any other answer goes
                            ' on to read the selection.
                            Dim result1 As MsgBoxResult = MsgBox(ResEntity.NotPhysicalField, MsgBoxStyle.YesNo)

                            If result1 = MsgBoxResult.Yes Then Exit Function

                        End If
                    End If

                    Try

                        ' The cast throws when the current view does not provide selected
                        ' companies, and the catch below records that as a load error.
                        _CompanyList = CType(oActApp.CurrentView, Act.UI.IProvideSelectedCompanies).GetSelectedCompanies

                    Catch ex As Exception
                        ' The extra hint is chosen only when the version string starts with the
                        ' prefix tested here; both branches keep the exception message.
                        If versions.StartsWith("10.1") Then
                            Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." & vbCrLf & "Dies liegt an einem Problem in der ACT! Version 10.1. Bitte machen Sie ein Update auf ACT! Version 10.2 oder hüher um den Fehler zu beheben." & vbCrLf & vbCrLf & ex.Message)
                        Else
                            Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." & vbCrLf & vbCrLf & ex.Message)
                        End If
                        Exit Function
                    End Try
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.loadSelectedCompanies()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

#End Region

#Region " getContacts "
        ''' <summary>
        ''' Converts _CompanyList to contacts with one GetContactsFromCompanies call, in the current
        ''' contact list's sort order, with no status dialog and no cancel support. On failure it
        ''' shows a message box and returns Nothing.
        ''' </summary>
        Public Function getContacts() As Entity.ActContactList
            Try
                Dim oContactlist As Act.Framework.Contacts.ContactList
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
                Dim oActContactList As Entity.ActContactList

                ' Sortierung entnehmen
                oSortCriteria = oActApp.ApplicationState.CurrentContactList.SortCriteria

                ' Kontaktliste abrufen
                oContactlist = oContactManager.GetContactsFromCompanies(_CompanyList, oSortCriteria)
                oActContactList = New Entity.ActContactList(oActApp)

                oActContactList.loadByContactList(oContactlist)
                Return oActContactList

            Catch ex As Exception
                MsgBox("Fehler in ActCompanyList.getContacts()" & vbCrLf & vbCrLf & ex.ToString)
                Return Nothing
            End Try
        End Function
#End Region

    End Class
End Namespace
