' Wraps an Act opportunity list and builds new lists from it. A list can be loaded directly, taken
' from the application's current opportunities, or fetched as all opportunities. A list can also
' be derived by adding one opportunity, or by intersecting, uniting or inverting other wrappers,
' and the distinct contacts of its opportunities can be collected. Each long operation follows one
' pattern: a public starter stores its inputs in fields, assigns a matching _Start handler and
' Cancel to the status form's StartEvent and CancelEvent, and shows the form modally. The handler
' receives the form as sender, walks the lists and tags matching opportunities, then asks the
' opportunity manager for the tagged ones. The result is stored in _OpportunityList, and a shared
' cancel flag is polled after each DoEvents.
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Framework
Imports Act.Framework.Opportunities
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.UI
Imports Act.UI.Core

Namespace Entity
''' <summary>
''' Holds one current list in _OpportunityList. Every load method and handler that reaches its
''' assignment replaces it, so List shows the latest completed operation. Handlers report problems
''' through the error manager or a message box and do not rethrow, so callers must check
''' ErrorManager.
''' </summary>
Public Class ActOpportunityList
	Implements IHasErrorManager

	''' <summary>
	''' Die ActApplication.
	''' </summary>
	''' <remarks></remarks>
	Private WithEvents oActApp As ActApplication

	''' <summary>
	''' Created in the constructor and exposed through ErrorManager. The _Start handlers record
	''' failures here with SetError instead of throwing, because they run as form callbacks.
	''' </summary>
	Private oErrorManager As IErrorManager
	Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
		Get
			Return Me.oErrorManager
		End Get
	End Property

	''' <summary>
	''' Nothing until a load method or handler assigns it. addOpportunity_Start and
	''' getContacts_Start read it as input, and the set operations overwrite it with their result.
	''' </summary>
	Private _OpportunityList As OpportunityList
	''' <summary>
	''' Zugriff auf OpportunityList.
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property List() As OpportunityList
		Get
			Return Me._OpportunityList
		End Get
	End Property

	''' <summary>
	''' Der angemeldete Kontaktmanager
	''' </summary>
	''' <remarks></remarks>
	Private oContactManager As ContactManager
	''' <summary>
	''' Der angemeldete Groupmanager
	''' </summary>
	''' <remarks></remarks>
	Private oGroupManager As GroupManager
	''' <summary>
	''' Der angemeldete Opportunitymanager.
	''' </summary>
	''' <remarks></remarks>
	Private oOpportunityManager As OpportunityManager
	''' <summary>
	''' Reset to False by each starter before the form is shown and set to True by Cancel. Loops
	''' check it right after DoEvents, so a cancel click handled during DoEvents stops the loop
	''' before the result is assigned. Starters return True only while it is still False.
	''' </summary>
	Private _Cancel As Boolean
	''' <summary>
	''' Initialisieren der Einstellungen
	''' </summary>
	''' <remarks></remarks>
	Public Sub New(ByRef actApp As ActApplication)
		' When actApp is Nothing, the three managers stay Nothing and only the error is recorded.
		' Later calls that use oActApp or a manager then fail inside their own Try blocks.
		Try
			Me.oActApp = actApp
			Try
				' On a new instance the field is always Nothing here, so every instance gets its
				' own ErrorManager labelled with the class's full type name.
				If Me.oErrorManager Is Nothing Then 'falls frmError schom offen war, noch vorhandene Objekt verwenden
					Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
				End If
			Catch ex As Exception
			End Try
			If Not (oActApp Is Nothing) Then
				oContactManager = oActApp.ActFramework.Contacts
				oGroupManager = oActApp.ActFramework.Groups
				oOpportunityManager = oActApp.ActFramework.Opportunities
			Else
				Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
			End If
		Catch ex As Exception
			MsgBox("Fehler in ActOpportunityList.New()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Keeps the given list reference as the current list without copying it, so later tagging on
	''' List acts on the caller's object.
	''' </summary>
	Public Function loadByOpportunityList(ByVal OpportunityList As OpportunityList) As Integer
		Try
			Me._OpportunityList = OpportunityList
		Catch ex As Exception
			MsgBox("Fehler in ActOpportunityList.loadByOpportunityList()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Uses the application's current opportunity list, which may be Nothing if none is active.
	''' </summary>
	Public Function loadCurrentOpportunityList() As Integer
		Try
			Me._OpportunityList = Me.oActApp.ApplicationState.CurrentOpportunities
		Catch ex As Exception
			MsgBox("Fehler in ActOpportunityList.loadCurrentOpportunityList()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Fetches every opportunity from the opportunity manager, ordered by the given sort criteria.
	''' </summary>
	Public Function loadAllOpportunities(ByVal oSortCriteria() As Act.Shared.Collections.SortCriteria) As Integer
		Try
			Me._OpportunityList = Me.oOpportunityManager.GetOpportunities(oSortCriteria)
		Catch ex As Exception
			MsgBox("Fehler in ActOpportunityList.loadAllOpportunities()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Stores the opportunity for addOpportunity_Start and shows the status form modally. Returns
	''' True unless Cancel ran while the form was open.
	''' </summary>
	Public Function addOpportunity(ByVal oStatus As StatusForm1, ByVal oOpportunity As Act.Framework.Opportunities.Opportunity) As Boolean
		Try
			oStatus.StartEvent = AddressOf Me.addOpportunity_Start
			oStatus.CancelEvent = AddressOf Me.Cancel
			Me._Opportunity = oOpportunity
			Me._Cancel = False
			' The form becomes owned by the application window, and ShowDialog blocks, so the flag
			' check below runs only after the form has closed.
			Me.oActApp.AddOwnedForm(oStatus)
			oStatus.ShowDialog(Me.oActApp)
			If Me._Cancel = False Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Same as the other overload, but takes the wrapped opportunity from the ActOpportunity's
	''' Entity property.
	''' </summary>
	Public Function addOpportunity(ByVal oStatus As StatusForm1, ByVal oActOpportunity As ActOpportunity) As Boolean
		Try
			oStatus.StartEvent = AddressOf Me.addOpportunity_Start
			oStatus.CancelEvent = AddressOf Me.Cancel
			Me._Opportunity = oActOpportunity.Entity
			Me._Cancel = False
			Me.oActApp.AddOwnedForm(oStatus)
			oStatus.ShowDialog(Me.oActApp)
			If Me._Cancel = False Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Builds a tag set from _Opportunity plus every item of the current list, then replaces the
	''' current list with the manager's tagged result. The single opportunity counts as step 1. With
	''' a current list of 3 items, the bar runs from 1 to 4 and the label ends at "4 von 4". Without
	''' a current list, the result holds only the new opportunity.
	''' </summary>
	Public Sub addOpportunity_Start(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Dim oStatus As StatusForm1
			oStatus = TryCast(sender, StatusForm1)
			If oStatus Is Nothing Then
				Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
				Exit Sub
			End If
			Dim iContact1 As Integer

			Dim oOpportunityList As OpportunityList
			Dim oSortCriteria() As SortCriteria

			' With no stored opportunity the handler ends here and leaves the current list
			' unchanged.
			If Me._Opportunity Is Nothing Then Exit Sub
			If Me._OpportunityList Is Nothing Then
				' This freshly fetched list only carries the tag set handed to
				' GetTaggedOpportunities. Clearing it first drops tags left from earlier work.
				oOpportunityList = Me.oActApp.ActFramework.Opportunities.GetOpportunities(Nothing)
				oOpportunityList.TaggedItems.Clear()

				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = 1
				oStatus.progressBar1.Value = 1
				oStatus.lblInfo2.Text = String.Format("{0} von {1} " + ResSybeVel.Opportunities, "1", "1")

				oOpportunityList.TaggedItems.Add(Me._Opportunity)
				System.Windows.Forms.Application.DoEvents()
				' Cancelling here skips the final assignment, so _OpportunityList keeps its
				' previous contents.
				If Me._Cancel = True Then Exit Sub
			Else
				oOpportunityList = Me.oActApp.ActFramework.Opportunities.GetOpportunities(Nothing)
				oOpportunityList.TaggedItems.Clear()

				oStatus.progressBar1.Minimum = 0
				oStatus.progressBar1.Maximum = Me._OpportunityList.Count + 1
				oStatus.progressBar1.Value = 1
				oStatus.lblInfo2.Text = String.Format("{0} von {1} " + ResSybeVel.Opportunities, "1", (Me._OpportunityList.Count + 1).ToString)

				oOpportunityList.TaggedItems.Add(Me._Opportunity)

				' Items are added after the cancel check, so a cancel seen at step i+2 leaves item
				' i untagged. Progress values run from 2 to Count+1.
				For iContact1 = 0 To Me._OpportunityList.Count - 1
					oStatus.progressBar1.Value = iContact1 + 2
					oStatus.lblInfo2.Text = String.Format("{0} von {1} " + ResSybeVel.Opportunities, (iContact1 + 2).ToString, (Me._OpportunityList.Count + 1).ToString)
					System.Windows.Forms.Application.DoEvents()
					If Me._Cancel = True Then Exit Sub
					oOpportunityList.TaggedItems.Add(Me._OpportunityList(iContact1))
				Next
			End If

			Try
				' Reuses the sort order of the current opportunity view, or Nothing when no view
				' is active.
				If Me.oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
					oSortCriteria = Nothing
				Else
					oSortCriteria = Me.oActApp.ApplicationState.CurrentOpportunities.SortCriteria
				End If
				' On failure the message is recorded and the previous list stays in place.
				Me._OpportunityList = Me.oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oOpportunityList)
			Catch ex As Exception
				Me.ErrorManager.SetError(ex.Message)
			End Try
		Catch ex As Exception
			MsgBox("Fehler in ActOpportunityList.addOpportunity_Start()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Stores the lists to intersect for loadIntersection_Start, shows the status form, and returns
	''' True unless cancelled.
	''' </summary>
	Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActOpportunityListArray() As ActOpportunityList) As Boolean

		Try
			oStatus.StartEvent = AddressOf Me.loadIntersection_Start
			oStatus.CancelEvent = AddressOf Me.Cancel
			Me._ActOpportunityListArray = oActOpportunityListArray
			Me._Cancel = False
			Me.oActApp.AddOwnedForm(oStatus)
			oStatus.ShowDialog(Me.oActApp)
			If Me._Cancel = False Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Verkaufschancenlisten." & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Scans every opportunity the manager returns and tags those contained in all given lists. For
	''' example, lists {A,B,C} and {B,C,D} give B and C. Cost is one Contains call per opportunity
	''' per list until the first miss.
	''' </summary>
	Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Dim oStatus As StatusForm1
			oStatus = TryCast(sender, StatusForm1)
			If oStatus Is Nothing Then
				Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
				Exit Sub
			End If
			Dim iContact1 As Integer
			Dim iContact2 As Integer

			Dim bContact As Boolean	'wird anstandslos auf true gesetzt, sonst false
			Dim oOpportunityList As OpportunityList
			Dim oSortCriteria() As SortCriteria

			' With no lists, or an empty array, the result is Nothing rather than an empty list.
			If Me._ActOpportunityListArray Is Nothing Then
				Me._OpportunityList = Nothing
				Exit Sub
			End If
			If Me._ActOpportunityListArray.Length = 0 Then
				Me._OpportunityList = Nothing
				Exit Sub
			End If
			' A single list is taken as is, by reference and without re-sorting, and no progress
			' is shown.
			If Me._ActOpportunityListArray.Length = 1 Then
				Me._OpportunityList = Me._ActOpportunityListArray(0).List
				Exit Sub
			End If

			' The current opportunity list's sort order, if there is one, is reused for the
			' result.
			oSortCriteria = If(Me.oActApp.ApplicationState.CurrentOpportunities Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentOpportunities.SortCriteria)
			oOpportunityList = Me.oActApp.ActFramework.Opportunities.GetOpportunities(oSortCriteria)
			oOpportunityList.TaggedItems.Clear()

			oStatus.progressBar1.Minimum = 0
			' The bar measures all opportunities in the database, not the sizes of the input
			' lists.
			oStatus.progressBar1.Maximum = oOpportunityList.Count
			oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", "0", oOpportunityList.Count.ToString)

			For iContact1 = 0 To oOpportunityList.Count - 1
				oStatus.progressBar1.Value = iContact1 + 1
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", (iContact1 + 1).ToString, oOpportunityList.Count.ToString)
				System.Windows.Forms.Application.DoEvents()
				If Me._Cancel = True Then Exit Sub
				' Starts True; the first list lacking the item clears it, and Exit For skips the
				' remaining lists.
				bContact = True
				For iContact2 = 0 To Me._ActOpportunityListArray.Length - 1
					If Me._ActOpportunityListArray(iContact2).List.Contains(oOpportunityList.Item(iContact1)) = False Then
						bContact = False
						Exit For
					End If
				Next iContact2
				If bContact = True Then
					oOpportunityList.TaggedItems.Add(oOpportunityList.Item(iContact1))
				End If
			Next iContact1

			Try
				Me._OpportunityList = oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oOpportunityList)
			Catch ex As Exception
				Me.ErrorManager.SetError(ex.Message)
			End Try
		Catch ex As Exception
            MsgBox("Fehler in ActOpportunityList.loadIntersection_Start()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Stores the lists to unite for loadUnion_Start, shows the status form, and returns True
	''' unless cancelled.
	''' </summary>
	Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActOpportunityListArray() As ActOpportunityList) As Boolean
		Try
			oStatus.StartEvent = AddressOf Me.loadUnion_Start
			oStatus.CancelEvent = AddressOf Me.Cancel
			Me._ActOpportunityListArray = oActOpportunityListArray
			Me._Cancel = False
			Me.oActApp.AddOwnedForm(oStatus)
			oStatus.ShowDialog(Me.oActApp)
			If Me._Cancel = False Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Verkaufschancenlisten." & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Tags every database opportunity contained in at least one given list. For example, {A,B} and
	''' {B,C} give A, B and C. Each appears once because the outer loop visits each opportunity
	''' once. Empty and single-list inputs are handled as in the intersection.
	''' </summary>
	Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Dim oStatus As StatusForm1
			oStatus = TryCast(sender, StatusForm1)
			If oStatus Is Nothing Then
				Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
				Exit Sub
			End If
			Dim iContact1 As Integer
			Dim iContact2 As Integer
			Dim bContact As Boolean	'wird anstandslos auf true gesetzt, sonst false
			Dim oOpportunityList As OpportunityList
			Dim oSortCriteria() As SortCriteria

			If Me._ActOpportunityListArray Is Nothing Then
				Me._OpportunityList = Nothing
				Exit Sub
			End If
			If Me._ActOpportunityListArray.Length = 0 Then
				Me._OpportunityList = Nothing
				Exit Sub
			End If
			If Me._ActOpportunityListArray.Length = 1 Then
				Me._OpportunityList = Me._ActOpportunityListArray(0).List
				Exit Sub
			End If

            oSortCriteria = If(Me.oActApp.ApplicationState.CurrentOpportunities Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentOpportunities.SortCriteria)
			oOpportunityList = Me.oActApp.ActFramework.Opportunities.GetOpportunities(oSortCriteria)
			oOpportunityList.TaggedItems.Clear()

			oStatus.progressBar1.Minimum = 0
			oStatus.progressBar1.Maximum = oOpportunityList.Count
			oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", "0", oOpportunityList.Count.ToString)

			For iContact1 = 0 To oOpportunityList.Count - 1
				oStatus.progressBar1.Value = iContact1 + 1
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", (iContact1 + 1).ToString, oOpportunityList.Count.ToString)
				System.Windows.Forms.Application.DoEvents()
				If Me._Cancel = True Then Exit Sub
				' Starts False; the first list containing the item sets it, and the remaining
				' lists are skipped.
				bContact = False
				For iContact2 = 0 To Me._ActOpportunityListArray.Length - 1
					If Me._ActOpportunityListArray(iContact2).List.Contains(oOpportunityList.Item(iContact1)) = True Then
						bContact = True
						Exit For
					End If
				Next iContact2
				If bContact = True Then
					oOpportunityList.TaggedItems.Add(oOpportunityList.Item(iContact1))
				End If
			Next iContact1

			Try
				Me._OpportunityList = Me.oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oOpportunityList)
			Catch ex As Exception
				Me.ErrorManager.SetError(ex.Message)
			End Try
		Catch ex As Exception
            MsgBox("Fehler in ActOpportunityList.loadUnion_Start()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Stores the target list and the lists whose members are removed from it, shows the status
	''' form, and returns True unless cancelled.
	''' </summary>
	Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActOpportunityList, ByVal ParamArray oActOpportunityListArray() As ActOpportunityList) As Boolean
		Try
			oStatus.StartEvent = AddressOf Me.loadInvert_Start
			oStatus.CancelEvent = AddressOf Me.Cancel
			Me._TargetList = oTargetList
			Me._ActOpportunityListArray = oActOpportunityListArray
			Me._Cancel = False
			Me.oActApp.AddOwnedForm(oStatus)
			oStatus.ShowDialog(Me.oActApp)
			If Me._Cancel = False Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Verkaufschancenlisten." & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Tags each item of the target list that appears in none of the given lists. For example,
	''' target {A,B,C} minus {B} gives A and C. Unlike intersection and union, it walks the target
	''' list instead of all opportunities.
	''' </summary>
	Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Dim oStatus As StatusForm1
			oStatus = TryCast(sender, StatusForm1)
			If oStatus Is Nothing Then
				Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
				Exit Sub
			End If
			Dim iContact1 As Integer
			Dim iContact2 As Integer

			Dim bContact As Boolean	'wird anstandslos auf true gesetzt, sonst false
			Dim oOpportunityList As OpportunityList
			Dim oSortCriteria() As SortCriteria

			oSortCriteria = If(Me.oActApp.ApplicationState.CurrentOpportunities Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentOpportunities.SortCriteria)
			' Works on the target wrapper's own list object, so clearing and adding tags here
			' changes that object's TaggedItems too.
			oOpportunityList = Me._TargetList.List
			oOpportunityList.TaggedItems.Clear()
			' Without lists to remove, the result is the target's list object itself, not a
			' freshly queried list.
			If Me._ActOpportunityListArray Is Nothing Then
				Me._OpportunityList = oOpportunityList
				Exit Sub
			End If
			If Me._ActOpportunityListArray.Length = 0 Then
				Me._OpportunityList = oOpportunityList
				Exit Sub
			End If

			oStatus.progressBar1.Minimum = 0
			oStatus.progressBar1.Maximum = oOpportunityList.Count
			oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", "0", oOpportunityList.Count.ToString)

			For iContact1 = 0 To oOpportunityList.Count - 1
				oStatus.progressBar1.Value = iContact1 + 1
				oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", (iContact1 + 1).ToString, oOpportunityList.Count.ToString)
				System.Windows.Forms.Application.DoEvents()
				If Me._Cancel = True Then Exit Sub
				' Starts True; the first list containing the item clears it, which excludes the
				' item.
				bContact = True
				For iContact2 = 0 To Me._ActOpportunityListArray.Length - 1
					If Me._ActOpportunityListArray(iContact2).List.Contains(oOpportunityList.Item(iContact1)) = True Then
						bContact = False
						Exit For
					End If
				Next iContact2
				If bContact = True Then
					oOpportunityList.TaggedItems.Add(oOpportunityList.Item(iContact1))
				End If
			Next iContact1

			Try
				Me._OpportunityList = Me.oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oOpportunityList)
			Catch ex As Exception
				Me.ErrorManager.SetError(ex.Message)
			End Try
		Catch ex As Exception
            MsgBox("Fehler in ActOpportunityList.loadInvert_Start()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Inputs stored by the starters for their handlers. They are not cleared afterwards.
	''' </summary>
	Private _TargetList As ActOpportunityList
	Private _ActOpportunityListArray() As ActOpportunityList

    ''' <summary>
    ''' Result slot for getContacts. It is reset to Nothing before the form opens, so a cancelled or
    ''' failed run returns Nothing.
    ''' </summary>
    Private _ContactList As ActContactList
    ''' <summary>
    ''' Requires a loaded list and a status form; otherwise it records an error and returns Nothing
    ''' without showing anything.
    ''' </summary>
    Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
        Try
            If Me._OpportunityList Is Nothing Then
                Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine OpportunityList geladen.")
                Return Nothing
            End If
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                Return Nothing
            End If
            oStatus.StartEvent = AddressOf Me.getContacts_Start
            oStatus.CancelEvent = AddressOf Me.Cancel
            Me._ContactList = Nothing
            Me._Cancel = False
            Me.oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(Me.oActApp)
            Return Me._ContactList
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für OpportunityList.getContacts()." & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' For each opportunity it reads its contacts and collects their distinct IDs in first-seen
    ''' order. It then loads all those contacts in one lookup and wraps them in a new
    ''' ActContactList. For example, one opportunity with contacts X,Y and another with Y,Z give IDs
    ''' X,Y,Z and "3 Kontakte gefunden."
    ''' </summary>
    Public Sub getContacts_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim iOpportunity1 As Integer
            Dim iContact1 As Integer

            Dim listContactsID As New List(Of Guid)
            Dim oOpportunity As Opportunity
            Dim oContactList As ContactList
            Dim oStatus As StatusForm2
            oStatus = TryCast(sender, StatusForm2)
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If

            Try
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = Me._OpportunityList.Count
                oStatus.progressBar1.Value = 0
                oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", "0", Me._OpportunityList.Count.ToString)
                For iOpportunity1 = 0 To Me._OpportunityList.Count - 1
                    ' Fetches the opportunity at this position so its linked contacts can be read.
                    oOpportunity = Me._OpportunityList.GetMutableEntity(iOpportunity1)
                    ' Contacts are read in the sort order of the current contact list, if there
                    ' is one.
                    oContactList = oOpportunity.GetContacts(If(Me.oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentContactList.SortCriteria))
                    oStatus.progressBar1.Value = iOpportunity1 + 1
                    oStatus.progressBar2.Minimum = 0
                    ' The second bar restarts for each opportunity and tracks that opportunity's
                    ' contacts.
                    oStatus.progressBar2.Maximum = oContactList.Count
                    oStatus.progressBar2.Value = 0
                    oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", (iOpportunity1 + 1).ToString, Me._OpportunityList.Count.ToString)
                    oStatus.lblInfo2.Text &= ControlChars.NewLine & String.Format("{0} von {1} " + ResSybeVel.Contacts, "0", oContactList.Count.ToString)
                    For iContact1 = 0 To oContactList.Count - 1
                        ' List.Contains scans linearly, so deduplication time grows with the
                        ' square of the number of distinct contacts.
                        If listContactsID.Contains(oContactList.Item(iContact1).ID) = False Then
                            listContactsID.Add(oContactList.Item(iContact1).ID)
                        End If
                        oStatus.progressBar2.Value = iContact1 + 1
                        oStatus.lblInfo2.Text = String.Format("{0} von {1} Verkaufschancen", (iOpportunity1 + 1).ToString, Me._OpportunityList.Count.ToString)
                        oStatus.lblInfo2.Text &= ControlChars.NewLine & String.Format("{0} von {1} " + ResSybeVel.Contacts, (iContact1 + 1).ToString, oContactList.Count.ToString)
                        oStatus.lblInfo3.Text = String.Format("{0} Kontakte gefunden.", listContactsID.Count)
                        System.Windows.Forms.Application.DoEvents()
                        ' Leaving here skips the lookup below, so getContacts returns Nothing.
                        If Me._Cancel = True Then Exit Sub
                    Next iContact1
                Next iOpportunity1
            Catch ex As Exception
                ' Any failure while collecting IDs is recorded and abandons the lookup, leaving
                ' the result as Nothing.
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try

            Try
                ' One lookup by the collected ID array, sorted like the current contact view when
                ' there is one.
                oContactList = Me.oActApp.ActFramework.Contacts.GetContactsByID(If(Me.oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentContactList.SortCriteria), listContactsID.ToArray)
                Me._ContactList = New ActContactList(Me.oActApp)
                Me._ContactList.loadByContactList(oContactList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActOpportunityList.getContacts_Start()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub

	''' <summary>
	''' Set by both addOpportunity overloads and read by addOpportunity_Start.
	''' </summary>
	Private _Opportunity As Opportunity

    ''' <summary>
    ''' Assigned as every status form's CancelEvent. It only sets the flag, which the running loop
    ''' notices at its next DoEvents check.
    ''' </summary>
    Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
        Me._Cancel = True
    End Sub

    Public Function loadSelectedOpportunities() As Integer
		MsgBox("FIX ME! loadSelectedOpportunities()")
	End Function

End Class
End Namespace
