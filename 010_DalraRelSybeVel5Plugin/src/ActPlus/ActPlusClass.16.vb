#Region "Imports"

Imports System
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility

Imports Act.Shared
Imports Act.UI.Core
Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.History
Imports Act.Framework.Opportunities
Imports Act.Framework.Notes
Imports Act.UI.Activities.Views
Imports Act.UI.Calendar.Views
Imports Act.UI.Opportunities.Views

Imports DalraRel.ACTRemote.Remote.TimeSimuation

Imports DalraRel.SybeVel5.Plugin.Parameter
Imports DalraRel.SybeVel5.Plugin.Forms
Imports DalraRel.SybeVel5.Plugin.Structures
Imports DalraRel.SybeVel5.Plugin.MenuItems

#End Region

Namespace ActPlus

	Partial Public Class ActPlusClass
		Implements Act.UI.Widgets.IPlugin, Act.Shared.IHasErrorManager


		''' ----------------------------------------------------------------------------------------------------------------------------
#Region "---------------------- Kontextmenü-Events (Notizen) ---------------------------------------------------------------"
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Menüpunkt "Gehe zu Opportunity" des ACT+ Kontextmenüs für Historien im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabHistory_GotoOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				Try
					' Returns without a message when HistoryStriker is Nothing.
					If ctxMenuItem.HistoryStriker Is Nothing Then
						Exit Sub
					End If

					' The opportunity list opens only for a single selected history with at least
					' one linked opportunity. With several histories selected, nothing happens.
					If Not (ctxMenuItem.HistoryStriker Is Nothing) AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not (ctxMenuItem.HistoryStriker.SelectedHistories.Item(0).OpportunityList Is Nothing) AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Item(0).OpportunityList.Count > 0 Then
						Dim opportunities As Act.Framework.Opportunities.OpportunityList = ctxMenuItem.HistoryStriker.SelectedHistories.Item(0).OpportunityList

						Call ActGlobal.showOpportunityList(Me.oActApp, opportunities)
					End If

				Catch ex As Exception
					' Exceptions are shown with their full text in a message box and are not
					' rethrown, so the menu handler always returns normally after an error.
					MsgBox("Fehler in ActPlusClass.TabHistory_GotoOpportunity_Click()" & vbCrLf & vbCrLf & ex.ToString)
				End Try

			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabHistory_GotoOpportunity_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Kontakt" des ACT+ Kontextmenüs für Notizen im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				' With no menu item there is nothing to update, so the handler returns before
				' reading the selection.
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				' Only a single selected note is counted. With none or several selected, itemCount
				' stays 0, the text shows 0 and the entry is disabled. The null checks must stay
				' ahead of Item(0) and Count.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).ContactList Is Nothing) Then

					itemCount = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).ContactList.Count
					If itemCount > 0 Then enabled = True
				End If


				'Insert the contact count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, itemCount)
				' The entry is enabled only when itemCount > 0. With 3 linked contacts, format
				' argument 0 is 3 and the entry is enabled. With 0, the text still shows the count
				' but the entry is disabled.
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				' Errors are reported in a message box with the complete exception text and are
				' not rethrown. The menu text and Enabled state are then left as they were before
				' the failing step.
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoContact_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try

		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Kontakt" des ACT+ Kontextmenüs für Notizen im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

				' The click handler repeats the popup's checks instead of relying on the Enabled
				' state. It does nothing unless exactly one note with at least one linked contact
				' is selected.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).ContactList Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Item(0).ContactList.Count > 0 Then
					Dim contacts As Act.Framework.Contacts.ContactList = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).ContactList

					Call ActGlobal.showContactList(Me.oActApp, contacts)
				End If

			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoContact_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Gruppe" des ACT+ Kontextmenüs für Notizen im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				' The null test on GroupList must come before Count. With AndAlso, Count is read
				' only for exactly one selected note.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).GroupList Is Nothing) Then
					itemCount = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).GroupList.Count
					If itemCount > 0 Then enabled = True
				End If

				'Insert the group count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, itemCount)
				' With 2 linked groups, the text receives 2 as format argument 0 and the entry is
				' enabled. With none, the entry is disabled.
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoGroup_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try

		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Gruppe" des ACT+ Kontextmenüs für Notizen im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

				' The popup's checks are repeated here. Nothing is shown unless exactly one note
				' with at least one linked group is selected.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).GroupList Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Item(0).GroupList.Count > 0 Then
					Dim groups As Act.Framework.Groups.GroupList = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).GroupList


					Call ActGlobal.showGroupList(Me.oActApp, groups)
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoGroup_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Firma" des ACT+ Kontextmenüs für Notizen im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				' The null test on CompanyList must come before Count. With AndAlso, Count is read
				' only for exactly one selected note.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList Is Nothing) Then
					itemCount = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList.Count
					If itemCount > 0 Then enabled = True
				End If

				'Insert the company count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoCompany_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Firma" des ACT+ Kontextmenüs für Notizen im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

				' The popup's checks are repeated here. Nothing is shown unless exactly one note
				' with at least one linked company is selected.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList.Count > 0 Then
					Dim companys As Act.Framework.Companies.CompanyList = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList

					Call ActGlobal.showCompanyList(Me.oActApp, companys)
				End If

			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoCompany_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Opportunity" des ACT+ Kontextmenüs für Notizen im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				' The null test on OpportunityList must come before Count. With AndAlso, Count is
				' read only for exactly one selected note.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).OpportunityList Is Nothing) Then
					itemCount = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).OpportunityList.Count
					If itemCount > 0 Then enabled = True
				End If

				'Insert the opportunity count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoOpportunity_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Opportunity" des ACT+ Kontextmenüs für Notizen im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabNotes_GotoOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

				' The popup's checks are repeated here. Nothing is shown unless exactly one note
				' with at least one linked opportunity is selected.
				If Not (ctxMenuItem.NotesStriker Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).OpportunityList Is Nothing) AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Item(0).OpportunityList.Count > 0 Then
					Dim opportunities As Act.Framework.Opportunities.OpportunityList = ctxMenuItem.NotesStriker.SelectedNotes.Item(0).OpportunityList

					Call ActGlobal.showOpportunityList(Me.oActApp, opportunities)
				End If

			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabNotes_GotoOpportunity_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
#End Region
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' ----------------------------------------------------------------------------------------------------------------------------


		''' ----------------------------------------------------------------------------------------------------------------------------
#Region "-------------------- Kontextmenü-Events (Opportunity) -------------------------------------------------------------"
		''' ----------------------------------------------------------------------------------------------------------------------------

		''' <summary>
		''' Handles the event of one of our context menu items when its menu pops up.
		''' </summary>
		Private Sub TabOpportunity_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				'Check if we have an Oppertunity
				If Not (ctxMenuItem.OpportunityStriker Is Nothing) AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then

					' The popup only needs the count, so no sort criteria are passed. The click
					' handler asks again, using the current list's sort order.
					Dim contacts As Act.Framework.Contacts.ContactList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(Nothing)
					If Not (contacts Is Nothing) Then
						'Get number of contacts
						itemCount = contacts.Count
						If itemCount > 0 Then enabled = True
					End If
				End If

				'Insert the contact count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, itemCount)
				' The text and Enabled are set on every path past the MenuItem check, including
				' when no single opportunity is selected.
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabOpportunity_GotoContact_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
		''' <summary>
		''' Handles the event of one of our context menu items when the user clicks on it.
		''' </summary>
		Private Sub TabOpportunity_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

				' SelectedOpportunities is an array, so the single-selection test uses Length
				' where the note handlers use Count.
				If Not (ctxMenuItem.OpportunityStriker Is Nothing) AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
					Dim contacts As Act.Framework.Contacts.ContactList

					If Not oActApp.ApplicationState.CurrentContactList Is Nothing Then
						' The opened list reuses the sort order of the current contact list when
						' there is one. Without one, Nothing is passed.
						contacts = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(oActApp.ApplicationState.CurrentContactList.SortCriteria)
					Else
						contacts = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(Nothing)
					End If
					' A Nothing result and an empty list are both ignored, so no empty contact
					' list is ever opened.
					If Not contacts Is Nothing AndAlso contacts.Count > 0 Then
						Call ActGlobal.showContactList(Me.oActApp, contacts)
					End If
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabOpportunity_GotoContact_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Handles the event of one of our context menu items when its menu pops up.
		''' </summary>
		Private Sub TabOpportunity_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				'Check if we have an Oppertunity
				If Not (ctxMenuItem.OpportunityStriker Is Nothing) AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then

					Dim groups As Act.Framework.Groups.GroupList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(Nothing)
					If Not (groups Is Nothing) Then
						'Get number of groups
						itemCount = groups.Count
						If itemCount > 0 Then enabled = True
					End If
				End If

				'Insert the group count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabOpportunity_GotoGroup_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Handles the event of one of our context menu items when the user clicks on it.
		''' </summary>
		Private Sub TabOpportunity_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

				If Not (ctxMenuItem.OpportunityStriker Is Nothing) AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
					Dim groups As Act.Framework.Groups.GroupList
					If Not oActApp.ApplicationState.CurrentGroupList Is Nothing Then
						' The sort order is taken from the current group list when one exists, so
						' the opened list matches it.
						groups = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(oActApp.ApplicationState.CurrentGroupList.SortCriteria)
					Else
						groups = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(Nothing)
					End If
					' A Nothing result and an empty group list are both ignored.
					If Not groups Is Nothing AndAlso groups.Count > 0 Then
						Call ActGlobal.showGroupList(Me.oActApp, groups)
					End If
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabOpportunity_GotoGroup_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try

		End Sub

		''' <summary>
		''' Handles the event of one of our context menu items when its menu pops up.
		''' </summary>
		Private Sub TabOpportunity_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				'Check if we have an Oppertunity
				If Not (ctxMenuItem.OpportunityStriker Is Nothing) AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
					Dim companys As Act.Framework.Companies.CompanyList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(Nothing)
					If Not (companys Is Nothing) Then
						'Get number of companys
						itemCount = companys.Count
						If itemCount > 0 Then enabled = True
					End If
				End If

				'Insert the company count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabOpportunity_GotoCompany_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Handles the event of one of our context menu items when the user clicks on it.
		''' </summary>
		Private Sub TabOpportunity_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

				If Not (ctxMenuItem.OpportunityStriker Is Nothing) AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
					Dim companys As Act.Framework.Companies.CompanyList
					If Not oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
						' The sort order is taken from the current company list when one exists,
						' so the opened list matches it.
						companys = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
					Else
						companys = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(Nothing)
					End If
					' A Nothing result and an empty company list are both ignored.
					If Not companys Is Nothing AndAlso companys.Count > 0 Then
						Call ActGlobal.showCompanyList(Me.oActApp, companys)
					End If
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabOpportunity_GotoCompany_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
#End Region
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' ----------------------------------------------------------------------------------------------------------------------------


		''' ----------------------------------------------------------------------------------------------------------------------------
#Region "----------------------- Kontextmenü-Events (Activity) -------------------------------------------------------------"
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' <summary>
		''' Menüpunkt "Gehe zu Kontakt" des ACT+ Kontextmenüs im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabActivities_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				'Set default values
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				'Try to get appropriate tab based on type
				Dim tabPage As Object = ctxMenuItem.TabPage
				' A missing tab page skips the lookup, so the entry shows 0 and is disabled.
				If Not (tabPage Is Nothing) Then

					'Check if exactly one activity is selected
					' WORKAROUND for Act 2009
					Dim activities As Act.Framework.Activities.Activity() = TryCast(Act.Framework.Utility.Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
					' The conditions rely on AndAlso short-circuiting: each null or length test
					' guards the access after it. Reordering them, or using And, would throw on an
					' empty result or on an activity whose ActivityContacts is Nothing.
					If Not (activities Is Nothing) AndAlso activities.Length = 1 AndAlso Not (activities(0) Is Nothing) AndAlso Not (activities(0).ActivityContacts Is Nothing) Then
						'Get number of contacts

						itemCount = activities(0).ActivityContacts.Count
						If itemCount > 0 Then enabled = True
					End If
				End If

				'Insert the contact count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabActivities_GotoContact_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try

		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Kontakt" des ACT+ Kontextmenüs im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabActivities_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
			' Unlike the popup handler, this one never touches MenuItem, so it does not check it.
			Try
				'Default values
				Dim itemCount As Integer = 0

				'Try to get appropriate tab based on type
				Dim tabPage As Object = ctxMenuItem.TabPage
				If Not (tabPage Is Nothing) Then

					'Check if exactly one activity is selected
					' WORKAROUND for Act 2009
					Dim activities As Act.Framework.Activities.Activity() = TryCast(Act.Framework.Utility.Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
					If Not (activities Is Nothing) AndAlso activities.Length = 1 AndAlso Not (activities(0) Is Nothing) AndAlso Not (activities(0).ActivityContacts Is Nothing) Then
						'Get number of contacts

						itemCount = activities(0).ActivityContacts.Count
						' The list opens only when the selected activity has at least one contact.
						' An activity with no contacts leaves the click without effect.
						If itemCount > 0 Then

							Dim contacts As Act.Framework.Contacts.ContactList

							' When a contact list is current, its SortCriteria is passed on so the
							' opened list is requested in the same order. Otherwise no sort
							' criteria are given.
							If Not oActApp.ApplicationState.CurrentContactList Is Nothing Then
								' The whole array is converted here, which gives the contacts of
								' one activity only because the check above allows exactly one
								' element. Loosening that check would change what this list holds.
								contacts = oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(activities, oActApp.ApplicationState.CurrentContactList.SortCriteria)
							Else
								contacts = oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(activities, Nothing)
							End If

							Call ActGlobal.showContactList(Me.oActApp, contacts)

						End If
					End If
				End If
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabActivities_GotoContact_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Gruppe" des ACT+ Kontextmenüs im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabActivities_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				'Set default values
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				'Try to get appropriate tab based on type
				Dim tabPage As Object = ctxMenuItem.TabPage
				' A missing tab page skips the lookup, so the entry shows 0 and is disabled.
				If Not (tabPage Is Nothing) Then

					'Check if exactly one activity is selected
					' WORKAROUND for Act 2009
					Dim activities As Act.Framework.Activities.Activity() = TryCast(Act.Framework.Utility.Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
					If Not (activities Is Nothing) AndAlso activities.Length = 1 AndAlso Not (activities(0) Is Nothing) Then
						' For activities, groups come from GetGroups() rather than from a list
						' property as the contacts do. A Nothing result counts as 0.
						Dim groups As Act.Framework.Groups.GroupList = activities(0).GetGroups()
						If Not (groups Is Nothing) Then
							'Get number of groups
							itemCount = groups.Count
							If itemCount > 0 Then enabled = True
						End If
					End If
				End If

				'Insert the groups count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabActivities_GotoGroup_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try

		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Gruppe" des ACT+ Kontextmenüs im Click-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabActivities_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

			Try
				'Default values
				Dim itemCount As Integer = 0

				'Try to get appropriate tab based on type
				Dim tabPage As Object = ctxMenuItem.TabPage
				If Not (tabPage Is Nothing) Then

					'Check if exactly one activity is selected
					' WORKAROUND for Act 2009
					Dim activities As Act.Framework.Activities.Activity() = TryCast(Act.Framework.Utility.Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
					If Not (activities Is Nothing) AndAlso activities.Length = 1 AndAlso Not (activities(0) Is Nothing) Then
						' The popup's lookup is repeated here, and the group list opens only when
						' it holds at least one group.
						Dim groups As Act.Framework.Groups.GroupList = activities(0).GetGroups()
						If Not (groups Is Nothing) Then
							'Get number of groups
							itemCount = groups.Count
							If itemCount > 0 Then
								Call ActGlobal.showGroupList(Me.oActApp, groups)
							End If
						End If
					End If
				End If

			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabActivities_GotoGroup_Click()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub

		''' <summary>
		''' Menüpunkt "Gehe zu Firma" des ACT+ Kontextmenüs im Popup-Event
		''' </summary>
		''' <param name="ctxMenuItem"></param>
		''' <remarks></remarks>
		Public Sub TabActivities_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
			Try
				'Set default values
				If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
				Dim enabled As Boolean = False
				Dim itemCount As Integer = 0

				'Try to get appropriate tab based on type
				Dim tabPage As Object = ctxMenuItem.TabPage
				' A missing tab page skips the lookup, so the entry shows 0 and is disabled.
				If Not (tabPage Is Nothing) Then

					'Check if exactly one activity is selected
					' WORKAROUND for Act 2009
					Dim activities As Act.Framework.Activities.Activity() = TryCast(Act.Framework.Utility.Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
					If Not (activities Is Nothing) AndAlso activities.Length = 1 AndAlso Not (activities(0) Is Nothing) Then
						' Companies come from GetCompanies(). A Nothing result counts as 0 and
						' keeps the entry disabled.
						Dim companys As Act.Framework.Companies.CompanyList = activities(0).GetCompanies()
						If Not (companys Is Nothing) Then
							'Get number of companys
							itemCount = companys.Count
							If itemCount > 0 Then enabled = True
						End If
					End If
				End If

				'Insert the companys count into the menu text
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, itemCount)
				ctxMenuItem.MenuItem.Enabled = enabled
			Catch ex As Exception
				MsgBox("Fehler in ActPlusClass.TabActivities_GotoCompany_Popup()" & vbCrLf & vbCrLf & ex.ToString)
			End Try
		End Sub
#End Region

		''' ----------------------------------------------------------------------------------------------------------------------------
		''' ----------------------------------------------------------------------------------------------------------------------------
		''' ----------------------------------------------------------------------------------------------------------------------------

	End Class
End Namespace
