Imports System
Imports Act.Framework
Imports Act.UI
Imports Act.Shared
Imports Act.Shared.Collections

Namespace Entity
	''' <summary>Kapselt eine Act!-Kontaktisteliste</summary>
	Public Class ActContactList
		Implements IHasErrorManager

#Region " Class Member Declarations "
		Private WithEvents oActApp As Act.UI.ActApplication
		Private oErrorManager As IErrorManager
		Private _ContactList As Act.Framework.Contacts.ContactList
		Private oContactManager As Act.Framework.Contacts.ContactManager
		Private oGroupManager As Act.Framework.Groups.GroupManager
		Private oCompanyManager As Act.Framework.Companies.CompanyManager
		Private _Cancel As Boolean
		Private _TargetList As ActContactList
		Private _ActContactListArray As ActContactList()
#End Region

		''' <summary>Ruft eine KontaktList ab</summary>
		''' <seealso cref="loadByContactList"/>
		''' <seealso cref="loadCurrentContactList"/>
		''' <seealso cref="loadAllContacts"/>
		Public ReadOnly Property List() As Act.Framework.Contacts.ContactList
			Get
				Return _ContactList
			End Get
		End Property

		''' <summary>Ruft die derzeit für Fehlermeldungen verwendete Instanz ab.</summary>
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return oErrorManager
			End Get
		End Property

		''' <summary>Initialisiert eine neue Instanz der DalraRel.SybeVel4.Plugin.Entity.ActContactList-Klasse.</summary>
		Public Sub New(ByRef actApp As Act.UI.ActApplication)
			Try
				Me.oActApp = actApp

				Try
					If Me.oErrorManager Is Nothing Then
						Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
					End If
				Catch ex As Exception
					'Keine Fehlerbehandlung, da Fehler anzeigen von z.B. nicht vorhandenen Write-Rechten
					'und dadurch fehlender Zugriff auf das Programmverzeichnis zu Fehlern und Problemen führt.
				End Try

				' Without an application the managers stay Nothing, which getLinkedCompanies
				' checks before use.
				If Not Me.oActApp Is Nothing Then
					'Set Managers
					Me.oContactManager = Me.oActApp.ActFramework.Contacts
					Me.oGroupManager = Me.oActApp.ActFramework.Groups
					Me.oCompanyManager = Me.oActApp.ActFramework.Companies
				Else
					Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
				End If

			Catch ex As Exception
				MsgBox("Fehler in ActContactList.New()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Sub

		''' <summary>Läd eine ausgewähle Kontaktliste</summary>
		''' <returns>Das Ergebnis als Standard-Act!-Rückgabecode</returns>
		''' <seelso c="ActApplication.OpenMessageLog"/>
		Public Function loadByContactList(ByVal contactList As Act.Framework.Contacts.ContactList) As Integer
			_ContactList = contactList
		End Function

		''' <summary>Läd die derzeit geöffnete Kontaktliste</summary>
		''' <returns>Das Ergebnis als Standard-Act!-Rückgabecode</returns>
		''' <seelso c="ActApplication.OpenMessageLog"/>
		Public Function loadCurrentContactList() As Integer
			Try
				_ContactList = Me.oActApp.ApplicationState.CurrentContactList
			Catch ex As Exception
				MsgBox("Fehler in ActContactList.loadCurrentContactList()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Function

		''' <summary>Läd eine Liste von allen Kontakten. Die Sortierreihenfolge wird aus den Benutzer-Einstellungen
		''' entnommen</summary>
		''' <returns>Das Ergebnis als Standard-Act!-Rückgabecode</returns>
		''' <seelso c="ActApplication.OpenMessageLog"/>
		Public Function loadAllContacts(ByVal oSortCriteria() As SortCriteria) As Integer
			Try
				_ContactList = Me.oContactManager.GetContacts(oSortCriteria)
			Catch ex As Exception
				MsgBox("Fehler in ActContactList.loadAllContacts()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Function

		''' <summary>Schnittbildung über beliebig viele Kontaktlisten. D.h. es werden nur die Kontakte dargestellt,
		''' die in allen Listen enthalten sind</summary>
		''' <returns>True, wenn der Vorgang nicht abgebrochen wurde</returns>
		Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActContactListArray() As ActContactList) As Boolean
			Try
				oStatus.StartEvent = New System.EventHandler(AddressOf Me.loadIntersection_Start)
				oStatus.CancelEvent = New System.EventHandler(AddressOf Me.Cancel)

				' The lists and the flag go into fields because the start handler receives only
				' sender and EventArgs. _Cancel is reset so an earlier cancelled run does not stop
				' this one at once.
				_ActContactListArray = oActContactListArray
				_Cancel = False
				' The status window is made an owned form of the Act! window so that it stays with
				' it while shown modally.
				CType(Me.oActApp, Form).AddOwnedForm(CType(oStatus, Form))
				' ShowDialog blocks until the status window closes, while the start handler does
				' the work. The outcome is read from _Cancel only after the window has closed.
				oStatus.ShowDialog(Me.oActApp)
				If Not _Cancel Then
					Return True
				Else
					Return False
				End If

			Catch ex As Exception
				' If the window cannot be shown, the function ends without a Return and so yields
				' False.
				MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Function

		''' <summary>Führt die Schnittbildung (Intersection) durch</summary>
		Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim oStatus As StatusForm1
				Dim oDummyLKT As Act.Framework.Contacts.ContactList
				Dim ExistsInAll As Boolean
				Dim ContactCount As Integer
				Dim oSortCriteriaArray As SortCriteria()

				oStatus = TryCast(sender, StatusForm1)
				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If

				'Abfangen: 0 Kontaktlisten ausgewählt
				If Me._ActContactListArray Is Nothing Then
					' With no lists at all the result is Nothing, not an empty list.
					Me._ContactList = Nothing
					Exit Sub
				End If
				If Me._ActContactListArray.Length = 0 Then
					Me._ContactList = Nothing
					Exit Sub
				End If

				'Abfangen: 1 Kontaktlist ausgewählt
				If Me._ActContactListArray.Length = 1 Then
					' With one list, that list's own List reference becomes the result and no pass
					' over the database is made.
					Me._ContactList = Me._ActContactListArray(0).List
					Exit Sub
				End If

				' Every contact in the database is a candidate, sorted like the current contact
				' list. Example: three lists of 10, 20 and 30 contacts in a database of 5000
				' contacts give 5000 passes, each with up to three Contains checks.
				If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
					oSortCriteriaArray = Nothing
				Else
					oSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
				End If
				oDummyLKT = Me.oActApp.ActFramework.Contacts.GetContacts(oSortCriteriaArray)
				' Tags are cleared first so that only contacts tagged in this run end up in the
				' result.
				oDummyLKT.TaggedItems.Clear()

				'Statusanzeige initialisieren
				oStatus.progressBar1.Minimum = 0
				' Maximum equals the count and Value is set to ContactCount + 1, so the bar is
				' full at the last contact. With zero contacts the loop does not run.
				oStatus.progressBar1.Maximum = oDummyLKT.Count
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Kontakten", "0", oDummyLKT.Count.ToString)

				'Schnittbild durchführen
				For ContactCount = 0 To oDummyLKT.Count - 1
					'Statusanzeige aktualisieren
					oStatus.progressBar1.Value = ContactCount + 1
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Kontakten", (ContactCount + 1).ToString, oDummyLKT.Count.ToString)

					' The loop runs on the UI thread, so DoEvents is what lets the dialog handle
					' the Cancel click; without it _Cancel could not change during the loop.
					System.Windows.Forms.Application.DoEvents()

					'Cancel-Button abfangen
					If Me._Cancel Then
						' After a cancel, _ContactList keeps its previous value; nothing is built
						' from the partial tags.
						Exit Sub
					End If

					'Ist der Kontakt enthalten?
					ExistsInAll = True
					Dim oCount As Integer
					For oCount = 0 To Me._ActContactListArray.Length - 1
						' The first list that lacks the contact is enough to exclude it.
						If Me._ActContactListArray(oCount).List.Contains(oDummyLKT.Item(ContactCount)) = False Then
							ExistsInAll = False
							Exit For
						End If
					Next oCount

					'Kontakt in der gemeinsamen Menge taggen
					If ExistsInAll Then
						oDummyLKT.TaggedItems.Add(oDummyLKT.Item(ContactCount))
					End If
				Next ContactCount
				'Ergebnisliste aus den getaggten Kontakten erstellen
				Try
					' The result is a new list built from the tagged contacts, sorted the same
					' way. If this fails the message goes to ErrorManager and _ContactList stays
					' unchanged.
					Me._ContactList = Me.oContactManager.GetTaggedContacts(oSortCriteriaArray, oDummyLKT)
				Catch ex As Exception
					Me.ErrorManager.SetError(ex.Message)
				End Try

			Catch ex As Exception
				MsgBox("Fehler in ActContactList.loadIntersection_Start()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Sub

		''' <summary>Vereinigung von beliebig vielen Kontaktlisten. D.h. es werden alle Kontakte dargestellt, die in
		''' mindestens einer der Listen enthalten sind</summary>
		''' <returns>True, wenn der Vorgang nicht abgebrochen wurde</returns>
		Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActContactListArray() As ActContactList) As Boolean
			Try
				oStatus.StartEvent = New System.EventHandler(AddressOf Me.loadUnion_Start)
				oStatus.CancelEvent = New System.EventHandler(AddressOf Me.Cancel)

				_ActContactListArray = oActContactListArray
				_Cancel = False
				CType(Me.oActApp, Form).AddOwnedForm(CType(oStatus, Form))
				oStatus.ShowDialog(Me.oActApp)
				If Not _Cancel Then
					Return True
				Else
					Return False
				End If

			Catch ex As Exception
				MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Function

		''' <summary>Führt die Vereinigung (Union) durch</summary>
		Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim oStatus As StatusForm1
				Dim oDummyLKT As Act.Framework.Contacts.ContactList
				Dim ExistsInSome As Boolean
				Dim ContactCount As Integer
				Dim oSortCriteriaArray As SortCriteria()

				oStatus = TryCast(sender, StatusForm1)
				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If

				'Abfangen: 0 Kontaktlisten ausgewählt
				If Me._ActContactListArray Is Nothing Then
					Me._ContactList = Nothing
					Exit Sub
				End If
				If Me._ActContactListArray.Length = 0 Then
					Me._ContactList = Nothing
					Exit Sub
				End If

				'Abfangen: 1 Kontaktlist ausgewählt
				If Me._ActContactListArray.Length = 1 Then
					Me._ContactList = Me._ActContactListArray(0).List
					Exit Sub
				End If

				If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
					oSortCriteriaArray = Nothing
				Else
					oSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
				End If
				' As with the intersection, all contacts are the candidates, and their tags are
				' cleared before the pass.
				oDummyLKT = Me.oActApp.ActFramework.Contacts.GetContacts(oSortCriteriaArray)
				oDummyLKT.TaggedItems.Clear()

				'Statusanzeige initialisieren
				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = oDummyLKT.Count
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Kontakten", "0", oDummyLKT.Count.ToString)

				'Vereinigung durchführen
				For ContactCount = 0 To oDummyLKT.Count - 1
					'Statusanzeige aktualisieren
					oStatus.progressBar1.Value = ContactCount + 1
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Kontakten", (ContactCount + 1).ToString, oDummyLKT.Count.ToString)

					System.Windows.Forms.Application.DoEvents()

					'Cancel-Button abfangen
					If Me._Cancel Then
						' A cancel leaves _ContactList as it was.
						Exit Sub
					End If

					'Ist der Kontakt enthalten?
					ExistsInSome = False
					Dim oCount As Integer
					For oCount = 0 To Me._ActContactListArray.Length - 1
						' The first list that contains the contact is enough to include it.
						If Me._ActContactListArray(oCount).List.Contains(oDummyLKT.Item(ContactCount)) Then
							ExistsInSome = True
							Exit For
						End If
					Next oCount

					'Kontakt in der gemeinsamen Menge taggen
					If ExistsInSome Then
						oDummyLKT.TaggedItems.Add(oDummyLKT.Item(ContactCount))
					End If
				Next ContactCount
				'Ergebnisliste aus den getaggten Kontakten erstellen
				Try
					Me._ContactList = Me.oContactManager.GetTaggedContacts(oSortCriteriaArray, oDummyLKT)
				Catch ex As Exception
					Me.ErrorManager.SetError(ex.Message)
				End Try

			Catch ex As Exception
				MsgBox("Fehler in ActContactList.loadUnion_Start()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Sub

		''' <summary>Invertierung von Kontaktlisten. Alle Kontakten der ersten Liste, die nicht in weiteren Listen enthalten
		''' sind, werden in die Zielliste geschrieben. Zurück bleiben nur die Kontakte, die in der Originalliste enthalten
		''' waren, aber in keiner weiteren Liste</summary>
		''' <returns>True, wenn der Vorgang nicht abgebrochen wurde</returns>
		Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActContactList, ByVal ParamArray oActContactListArray() As ActContactList) As Boolean
			Try
				oStatus.StartEvent = New System.EventHandler(AddressOf Me.loadInvert_Start)
				oStatus.CancelEvent = New System.EventHandler(AddressOf Me.Cancel)

				_TargetList = oTargetList
				_ActContactListArray = oActContactListArray
				_Cancel = False
				CType(Me.oActApp, Form).AddOwnedForm(CType(oStatus, Form))
				oStatus.ShowDialog(Me.oActApp)
				If Not _Cancel Then
					Return True
				Else
					Return False
				End If

			Catch ex As Exception
				MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Function

		''' <summary>Führt die Invertierung (Invert) durch</summary>
		Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim oStatus As StatusForm1
				Dim oDummyLKT As Act.Framework.Contacts.ContactList
				Dim ExistsInNone As Boolean
				Dim ContactCount As Integer
				Dim oSortCriteriaArray As SortCriteria()

				oStatus = TryCast(sender, StatusForm1)
				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If
				If Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
					oSortCriteriaArray = Nothing
				Else
					oSortCriteriaArray = Me.oActApp.ApplicationState.CurrentContactList.SortCriteria
				End If

				'TargetList initialisieren
				oDummyLKT = Me._TargetList.List
				oDummyLKT.TaggedItems.Clear()

				'Check: Sollen Kontakte überhaupt verglichen werden?
				If Me._ActContactListArray Is Nothing Then
					' With no lists to compare, the target list becomes the result unchanged.
					Me._ContactList = oDummyLKT
					Exit Sub
				End If
				'Ende: Keine weiteren Kontaktlisten vorhanden
				If Me._ActContactListArray.Length = 0 Then
					Me._ContactList = oDummyLKT
					Exit Sub
				End If

				'Statusanzeige initialisieren
				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = oDummyLKT.Count
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Kontakten", "0", oDummyLKT.Count.ToString)

				'Invertierung durchführen
				For ContactCount = 0 To oDummyLKT.Count - 1
					'Statusanzeige aktualisieren
					oStatus.progressBar1.Value = ContactCount + 1
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Kontakten", (ContactCount + 1).ToString, oDummyLKT.Count.ToString)
					System.Windows.Forms.Application.DoEvents()
					'Cancel-Button abfangen
					If Me._Cancel Then
						Exit Sub
					End If

					'Ist der Kontakt enthalten?
					ExistsInNone = True
					Dim oCount As Integer
					For oCount = 0 To Me._ActContactListArray.Length - 1
						' A match in any list excludes the contact. Example: a target of A, B and
						' C with lists holding B, and C and D, leaves only A.
						If Me._ActContactListArray(oCount).List.Contains(oDummyLKT.Item(ContactCount)) Then
							ExistsInNone = False
							Exit For
						End If
					Next oCount

					'Kontakt in der gemeinsamen Menge taggen
					If ExistsInNone Then
						oDummyLKT.TaggedItems.Add(oDummyLKT.Item(ContactCount))
					End If
				Next ContactCount
				'Ergebnisliste aus den getaggten Kontakten erstellen
				Try
					' The result is built from the tags on the target list and sorted like the
					' current contact list.
					Me._ContactList = Me.oContactManager.GetTaggedContacts(oSortCriteriaArray, oDummyLKT)
				Catch ex As Exception
					Me.ErrorManager.SetError(ex.Message)
				End Try

			Catch ex As Exception
				MsgBox("Fehler in ActContactList.loadInvert_Start()" & vbNewLine & vbNewLine & ex.ToString)
			End Try
		End Sub

		''' <summary>Bricht den Bearbeitungsvorgang ab</summary>
		Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)
			' This only sets the flag; the running loop sees it after its next DoEvents.
			_Cancel = True
		End Sub

		''' <summary>Ruft eine Act!-Firmenliste ab, welche alle mit der Kontaktliste verknüpften Firmen enthält</summary>
		Public Function getLinkedCompanies() As ActCompanyList
			Try
				Dim oActCompanyList As ActCompanyList
				Dim oCompanyList As Act.Framework.Companies.CompanyList

				'Check if Manager init
				If Me.oCompanyManager Is Nothing Then
					Me.ErrorManager.SetError("Fehler bei getLinkedCompanies(): CompanyManager wurde nicht geladen.")
					Return Nothing
				End If

				' This uses whatever list is loaded at the moment, so one of the load methods must
				' run first.
				oCompanyList = oCompanyManager.GetLinkedCompanies(_ContactList)
				' The wrapper gets the same application object so that its own managers are set.
				oActCompanyList = New ActCompanyList(Me.oActApp)
				oActCompanyList.loadByCompanyList(oCompanyList)
				Return oActCompanyList

			Catch ex As Exception
				MsgBox("Fehler in ActContactList.getLinkedCompanies()" & vbNewLine & vbNewLine & ex.ToString)
				Return Nothing
			End Try
		End Function
	End Class

End Namespace
