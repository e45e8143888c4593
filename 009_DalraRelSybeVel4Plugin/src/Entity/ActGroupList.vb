' Wraps an Act framework GroupList and derives new group lists from other ActGroupList instances
' by intersection, union or inversion, then gathers the contacts of the resulting groups. Each
' long-running operation follows one pattern: the public method stores its inputs in fields,
' resets _Cancel, points the status form's StartEvent at the matching _Start handler and its
' CancelEvent at Cancel, and shows the form modally with the application as owner. The handler
' gets the form as sender, updates its progress controls, calls DoEvents per item so Cancel can
' run, and writes its result into _GroupList or _ContactList. Errors go to the ErrorManager or a
' message box and are not rethrown. Inputs and results pass through shared fields, so a second
' call on the same instance overwrites the state of one in progress.
Imports System.Windows.Forms
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Shared.Collections
Imports Act.UI
Imports Act.UI.Core

Namespace Entity
	Public Class ActGroupList
		Implements IHasErrorManager
#Region "Members"
		''' <summary>
		''' Source of the framework managers, the application state (current group and contact
		''' lists, sort criteria) and the owner window for every status dialog.
		''' </summary>
		Private WithEvents oActApp As ActApplication
		Private oErrorManager As IErrorManager
		''' <summary>
		''' The list that List returns. Every load method and every successful set-operation handler
		''' replaces it, and it stays Nothing until one of them has run.
		''' </summary>
		Private _GroupList As GroupList

		Private oContactManager As Contacts.ContactManager
		Private oGroupManager As Groups.GroupManager
		Private oCompanyManager As Companies.CompanyManager

		''' <summary>
		''' Set only by Cancel and reset to False at the start of each operation. The handler loops
		''' poll it, and the set-operation methods turn it into their return value.
		''' </summary>
		Private _Cancel As Boolean
		''' <summary>
		''' Base list for the inversion; kept in a field so loadInvert_Start can reach it.
		''' </summary>
		Private _TargetList As ActGroupList

		''' <summary>
		''' Operands of the current set operation, handed from the public method to its _Start
		''' handler.
		''' </summary>
		Private _ActGroupListArray() As ActGroupList
		''' <summary>
		''' Output of getContacts_Start, which getContacts returns once the dialog closes.
		''' </summary>
		Private _ContactList As ActContactList
#End Region

#Region "Properties"

		Public ReadOnly Property List() As GroupList
			Get
				Return _GroupList
			End Get
		End Property

		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return oErrorManager
			End Get
		End Property
#End Region

#Region "Constructor"
		''' <summary>
		''' The ErrorManager is created before the check on actApp so that a missing application can
		''' still be reported through it. Without actApp the three manager fields stay Nothing, and
		''' methods that use them fail inside their own Try blocks.
		''' </summary>
		Public Sub New(ByRef actApp As ActApplication)
			Try
				oActApp = actApp

				Try
					If oErrorManager Is Nothing Then
						oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
					End If
				Catch ex As Exception
				End Try

				If Not oActApp Is Nothing Then
					oContactManager = oActApp.ActFramework.Contacts
					oGroupManager = oActApp.ActFramework.Groups
					oCompanyManager = oActApp.ActFramework.Companies
				Else
					Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.New()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
#End Region

#Region "Methods"
		''' <summary>
		''' Keeps the reference that is passed in; the GroupList is not copied.
		''' </summary>
		Public Function loadByGroupList(ByVal GroupList As GroupList) As Integer
			_GroupList = GroupList
		End Function

		Public Function loadCurrentGroupList() As Integer
			Try
				_GroupList = oActApp.ApplicationState.CurrentGroupList
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.loadCurrentGroupList()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Function

		Public Function loadAllGroups(ByVal oSortCriteria() As Act.Shared.Collections.SortCriteria) As Integer
			Try
				_GroupList = oGroupManager.GetGroups(oSortCriteria)
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.loadAllGroups()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Function


#Region "Loading helpers (Intersection, Union, Invert)"
		''' <summary>
		''' Returns True unless Cancel fired while the dialog was open. Errors that the handler
		''' reports to the ErrorManager still produce True. If showing the form throws, a message
		''' box appears and the function ends with its default value, False.
		''' </summary>
		Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
			Try
				oStatus.StartEvent = New EventHandler(AddressOf loadIntersection_Start)
				oStatus.CancelEvent = New EventHandler(AddressOf Me.Cancel)

				_ActGroupListArray = oActGroupListArray
				_Cancel = False
				oActApp.AddOwnedForm(oStatus)
				oStatus.ShowDialog(oActApp)

				If _Cancel = False Then
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Gruppenlisten." & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Function


		''' <summary>
		''' If there are no operands the result is Nothing, and a single operand's list is used as
		''' it is. Otherwise every group, sorted like the current group list, is tagged when it
		''' appears in every operand. Example: operands {A,B,C} and {B,C,D} give a result of B and
		''' C.
		''' </summary>
		Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)

				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If

				If _ActGroupListArray Is Nothing Then
					_GroupList = Nothing
					Exit Sub
				End If

				If _ActGroupListArray.Length = 0 Then
					_GroupList = Nothing
					Exit Sub
				End If

				If _ActGroupListArray.Length = 1 Then
					_GroupList = _ActGroupListArray(0).List
					Exit Sub
				End If

				' The sort criteria come from the current group list, so the result is ordered the
				' same way; with no current list no criteria are passed.
				Dim oSortCriteria() As SortCriteria = If(oActApp.ApplicationState.CurrentGroupList Is Nothing, Nothing, oActApp.ApplicationState.CurrentGroupList.SortCriteria)

				Dim oGroupList As GroupList = oActApp.ActFramework.Groups.GetGroups(oSortCriteria)
				' Tags are cleared so that tags left from earlier use of this list do not leak
				' into the result.
				oGroupList.TaggedItems.Clear()

				Dim orgCount As Integer = 0

				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = oGroupList.Count
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", "0", oGroupList.Count.ToString)

				' The progress bar runs from 1 to Count. DoEvents lets the modal form process a
				' click on cancel, and on cancel the handler exits with _GroupList unchanged.
				For orgCount = 0 To oGroupList.Count - 1
					oStatus.progressBar1.Value = orgCount + 1
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", (orgCount + 1).ToString, oGroupList.Count.ToString)
					System.Windows.Forms.Application.DoEvents()
					If _Cancel = True Then
						Exit Sub
					End If

					' AND test: the flag starts True, and the first operand that lacks the group
					' clears it and ends the scan.
					Dim oContains As Boolean = True
					Dim arrCount As Integer = 0
					For arrCount = 0 To _ActGroupListArray.Length - 1
						If _ActGroupListArray(arrCount).List.Contains(oGroupList(orgCount)) = False Then
							oContains = False
							Exit For
						End If
					Next

					If oContains = True Then
						oGroupList.TaggedItems.Add(oGroupList(orgCount))
					End If

				Next

				' The result list is built from the tagged items. On failure the message goes to
				' the ErrorManager and the previous _GroupList is kept.
				Try
					_GroupList = oGroupManager.GetTaggedGroups(oSortCriteria, oGroupList)
				Catch Ex As Exception
					Me.ErrorManager.SetError(Ex.Message)
				End Try
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.loadIntersection_Start()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Same flow as loadIntersection; only the handler differs.
		''' </summary>
		Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
			Try
				oStatus.StartEvent = New EventHandler(AddressOf loadUnion_Start)
				oStatus.CancelEvent = New EventHandler(AddressOf Me.Cancel)

				_ActGroupListArray = oActGroupListArray
				_Cancel = False
				oActApp.AddOwnedForm(oStatus)
				oStatus.ShowDialog(oActApp)

				If _Cancel = False Then
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Gruppenlisten." & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Function

		''' <summary>
		''' Same early exits and loop as loadIntersection_Start, but a group is tagged when at least
		''' one operand contains it. Example: {A,B} and {B,C} give A, B and C.
		''' </summary>
		Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)

				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If

				If _ActGroupListArray Is Nothing Then
					_GroupList = Nothing
					Exit Sub
				End If

				If _ActGroupListArray.Length = 0 Then
					_GroupList = Nothing
					Exit Sub
				End If

				If _ActGroupListArray.Length = 1 Then
					_GroupList = _ActGroupListArray(0).List
					Exit Sub
				End If


				Dim oSortCriteria() As SortCriteria = If(oActApp.ApplicationState.CurrentGroupList Is Nothing, Nothing, oActApp.ApplicationState.CurrentGroupList.SortCriteria)

				Dim oGroupList As GroupList = oActApp.ActFramework.Groups.GetGroups(oSortCriteria)

				oGroupList.TaggedItems.Clear()

				Dim orgCount As Integer = 0

				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = oGroupList.Count
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", "0", oGroupList.Count.ToString)

				For orgCount = 0 To oGroupList.Count - 1

					oStatus.progressBar1.Value = orgCount + 1
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", (orgCount + 1).ToString, oGroupList.Count.ToString)
					System.Windows.Forms.Application.DoEvents()
					If _Cancel = True Then
						Exit Sub
					End If

					' OR test: the flag starts False, and the first operand that contains the
					' group sets it and ends the scan.
					Dim oContains As Boolean = False
					Dim arrCount As Integer = 0
					For arrCount = 0 To _ActGroupListArray.Length - 1
						If _ActGroupListArray(arrCount).List.Contains(oGroupList(orgCount)) = True Then
							oContains = True
							Exit For
						End If
					Next


					If oContains = True Then
						oGroupList.TaggedItems.Add(oGroupList(orgCount))
					End If

				Next

				Try
					_GroupList = oGroupManager.GetTaggedGroups(oSortCriteria, oGroupList)
				Catch Ex As Exception
					Me.ErrorManager.SetError(Ex.Message)
				End Try
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.loadUnion_Start()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' oTargetList supplies the groups to filter, and the ParamArray lists the groups to remove
		''' from it.
		''' </summary>
		Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActGroupList, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
			Try
				oStatus.StartEvent = New EventHandler(AddressOf loadInvert_Start)
				oStatus.CancelEvent = New EventHandler(AddressOf Me.Cancel)

				_TargetList = oTargetList
				_ActGroupListArray = oActGroupListArray
				_Cancel = False
				oActApp.AddOwnedForm(oStatus)
				oStatus.ShowDialog(oActApp)

				If _Cancel = False Then
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Gruppenlisten." & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Function

		''' <summary>
		''' Tags each group of the target list that none of the operands contains. Example: target
		''' {A,B,C,D} with operands {B} and {D} gives A and C.
		''' </summary>
		Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)

				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If

				Dim oSortCriteria() As SortCriteria = If(oActApp.ApplicationState.CurrentGroupList Is Nothing, Nothing, oActApp.ApplicationState.CurrentGroupList.SortCriteria)

				' This is the target's own GroupList object, so the Clear and the tagging below
				' change that list's TaggedItems.
				Dim oGroupList As GroupList = _TargetList.List

				oGroupList.TaggedItems.Clear()

				' The early exits come after Clear, so the target's tags are already gone and
				' _GroupList becomes the same object as the target's list.
				If _ActGroupListArray Is Nothing Then
					_GroupList = oGroupList
					Exit Sub
				End If

				If _ActGroupListArray.Length = 0 Then
					_GroupList = oGroupList
					Exit Sub
				End If


				Dim orgCount As Integer = 0

				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = oGroupList.Count
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", "0", oGroupList.Count.ToString)

				For orgCount = 0 To oGroupList.Count - 1

					oStatus.progressBar1.Value = orgCount + 1
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", (orgCount + 1).ToString, oGroupList.Count.ToString)
					System.Windows.Forms.Application.DoEvents()
					If _Cancel = True Then
						Exit Sub
					End If

					' NOT-IN test: the flag starts True, and any operand that contains the group
					' clears it.
					Dim oContains As Boolean = True
					Dim arrCount As Integer = 0
					For arrCount = 0 To _ActGroupListArray.Length - 1
						If _ActGroupListArray(arrCount).List.Contains(oGroupList(orgCount)) = True Then
							oContains = False
							Exit For
						End If
					Next

					If oContains = True Then
						oGroupList.TaggedItems.Add(oGroupList(orgCount))
					End If

				Next

				Try
					_GroupList = oGroupManager.GetTaggedGroups(oSortCriteria, oGroupList)
				Catch Ex As Exception
					Me.ErrorManager.SetError(Ex.Message)
				End Try
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.loadInvert_Start()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
#End Region

		''' <summary>
		''' Checks its preconditions first and reports them through the ErrorManager with a result
		''' of Nothing. _ContactList is reset so that a canceled or failed run also returns Nothing.
		''' </summary>
		Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
			Try
				If _GroupList Is Nothing Then
					Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine GroupList geladen.")
					Return Nothing
				End If

				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
					Return Nothing
				End If

				oStatus.StartEvent = New EventHandler(AddressOf getContacts_Start)
				oStatus.CancelEvent = New EventHandler(AddressOf Me.Cancel)

				_ContactList = Nothing
				_Cancel = False
				oActApp.AddOwnedForm(oStatus)
				oStatus.ShowDialog(oActApp)
				Return _ContactList

			Catch ex As Exception
				MsgBox("Fehler beim Anzeigen des Status-Fensters für GroupList.getContacts()." & vbCrLf & vbCrLf & ex.ToString)
				Return Nothing
			End Try
		End Function


		''' <summary>
		''' Works in two stages. It collects the distinct IDs of every contact in every group, then
		''' loads those contacts in one call. A contact in several groups counts once. Example:
		''' groups {c1,c2} and {c2,c3} give three IDs, and lblInfo3 reports three contacts found.
		''' </summary>
		Public Sub getContacts_Start(ByVal sender As Object, ByVal e As System.EventArgs)

			Try
				' Keeps the IDs in order of first appearance; the Contains check below prevents
				' duplicates.
				Dim oContactIDs As New List(Of System.Guid)

				Dim oStatus As StatusForm2 = TryCast(sender, StatusForm2)

				If oStatus Is Nothing Then
					Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
					Exit Sub
				End If

				Dim CurrentGroup As Group
				Dim grpCount As Integer
				Dim CurrentContactList As ContactList
				Dim conCount As Integer

				Try
					oStatus.progressBar1.Minimum = 0
					oStatus.progressBar1.Maximum = _GroupList.Count
					oStatus.progressBar1.Value = 0
					oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", "0", _GroupList.Count.ToString)


					For grpCount = 0 To _GroupList.Count - 1
						CurrentGroup = CType(_GroupList.GetMutableEntity(grpCount), Group)
						' Each group's contacts are sorted like the current contact list, or get
						' no criteria when there is none.
						CurrentContactList = CurrentGroup.GetContacts(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria))

						' progressBar1 counts groups, and progressBar2 is reset for each group to
						' count that group's contacts.
						oStatus.progressBar1.Value = grpCount + 1
						oStatus.progressBar2.Minimum = 0
						oStatus.progressBar2.Maximum = CurrentContactList.Count
						oStatus.progressBar2.Value = 0
						oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", (grpCount + 1).ToString, _GroupList.Count.ToString)
						oStatus.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} Kontakten", "0", CurrentContactList.Count.ToString)

						For conCount = 0 To CurrentContactList.Count - 1
							If oContactIDs.Contains(CurrentContactList(conCount).ID) = False Then
								oContactIDs.Add(CurrentContactList(conCount).ID)
							End If
							oStatus.progressBar2.Value = conCount + 1
							oStatus.lblInfo2.Text = String.Format("{0} von {1} Gruppen", (grpCount + 1).ToString, _GroupList.Count.ToString)
							oStatus.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} Kontakten", (conCount + 1).ToString, CurrentContactList.Count.ToString)
							oStatus.lblInfo3.Text = String.Format("{0} Kontakte gefunden.", oContactIDs.Count)
							System.Windows.Forms.Application.DoEvents()
							' Cancel is polled only inside the contact loop, so groups without
							' contacts are passed over without a check. Leaving here skips the
							' second stage, so _ContactList stays Nothing.
							If _Cancel = True Then
								Exit Sub
							End If
						Next
					Next

				Catch Ex As Exception
					' A failure during collection also skips the second stage.
					Me.ErrorManager.SetError(Ex.Message)
					Exit Sub
				End Try

				Try
					' The contacts are fetched by ID using the same sort rule as above and wrapped
					' in a new ActContactList.
					CurrentContactList = oActApp.ActFramework.Contacts.GetContactsByID(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria), oContactIDs.ToArray())
					_ContactList = New ActContactList(oActApp)
					_ContactList.loadByContactList(CurrentContactList)
				Catch Ex As Exception
					Me.ErrorManager.SetError(Ex.Message)
					Exit Sub
				End Try
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.getContacts_Start()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Only raises the flag. The running handler sees it at its next check after DoEvents.
		''' </summary>
		Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
			_Cancel = True
		End Sub

		''' <summary>
		''' Acts only in the group list view; otherwise nothing is loaded and the default False is
		''' returned. If the current group list is sorted, the column of its first sort criterion is
		''' looked up. When the version comparison applies and the column type is nonzero, the user
		''' is asked (ResEntity.NotPhysicalField), and Yes aborts with False. The result is then the
		''' selection of the current view.
		''' </summary>
		Public Function loadSelectedGroups() As Boolean
			Try
				If ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.GroupListView Then
					Dim oVersion As String = ActGlobal.getACTVersion(oActApp)

					Dim oCriteria() As Act.Shared.Collections.SortCriteria = oActApp.ApplicationState.CurrentGroupList.SortCriteria
					If Not oCriteria Is Nothing Then
						Dim oColumn As Act.Framework.MetaData.Column = oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(oCriteria(0).Property, Act.Framework.Groups.GroupFieldDescriptor)).Column

						' The column check runs only when ActGlobal.compareVersion("9", oVersion)
						' returns a negative value.
						If ActGlobal.compareVersion("9", oVersion) < 0 Then
							If oColumn.ColumnType <> 0 Then


								Dim dlgRes As MsgBoxResult = MsgBox(ResEntity.NotPhysicalField, MsgBoxStyle.YesNo)

								If dlgRes = MsgBoxResult.Yes Then
									Return False
								End If
							End If
						End If
					End If

					Try
						' CType throws if the view does not implement IProvideSelectedGroups, and
						' that case is handled by the Catch below.
						_GroupList = CType(oActApp.CurrentView, Act.UI.IProvideSelectedGroups).GetSelectedGroups()
						Return True
					Catch Ex As Exception
						' Version strings that start with "10.1" get an extra note in the message.
						' Both branches log to the ErrorManager and leave with the default False.
						If oVersion.StartsWith("10.1") Then
							Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." & vbCrLf & "Dies liegt an einem Problem in der ACT! Version 10.1. Bitte machen Sie ein Update auf ACT! Version 10.2 oder hüher um den Fehler zu beheben." & vbCrLf & vbCrLf & Ex.Message)
						Else
							Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." & vbCrLf & vbCrLf & Ex.Message)
						End If
						Exit Function
					End Try
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.loadSelectedGroups()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Function

		''' <summary>
		''' Overload without progress or cancel: one framework call turns _GroupList into contacts.
		''' It reads CurrentContactList.SortCriteria directly, so any exception, including a missing
		''' current list, ends in a message box and Nothing.
		''' </summary>
		Public Function getContacts() As ActContactList
			Try
				Dim oSortCriteria() As Act.Shared.Collections.SortCriteria = oActApp.ApplicationState.CurrentContactList.SortCriteria
				Dim CurrentContactList As ContactList = oContactManager.GetContactsFromGroups(_GroupList, oSortCriteria)
				Dim oActContactList As New ActContactList(oActApp)
				oActContactList.loadByContactList(CurrentContactList)
				Return oActContactList

			Catch ex As Exception
				MsgBox("Fehler in ActGroupList.getContacts()" & vbCrLf & vbCrLf & ex.ToString)
				Return Nothing
			End Try
		End Function

#End Region


	End Class
End Namespace
