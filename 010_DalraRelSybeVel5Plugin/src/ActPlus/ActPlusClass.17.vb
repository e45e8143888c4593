' Routes the plugin's "go to" context menu entries to the code that fills and runs them. Each
' event handler receives a Popup or Click event from one menu-item field and passes that same
' field to a shared routine, chosen by the kind of tab or view the item belongs to. The
' activity-tab routines here read the item's TabPage and ask it by name, through
' Reflect.InvokeMethod, for its selected activities. They act only when exactly one activity is
' selected: Popup puts the count of linked records into the caption and enables the item only
' above zero, and Click looks the links up again and hands them to ActGlobal for display. Nothing
' is stored between Popup and Click, and every exception ends in a message box that names the
' routine.
Imports System.Windows.Forms
Imports DalraRel.SybeVel5.Plugin.MenuItems

Imports Act.Util
Imports Act.Framework
Imports Act.Framework.Base
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Resources
Imports Act.Framework.Opportunities
Imports Act.Framework.Activities
Imports Act.Framework.Documents
Imports Act.Framework.Groups
Imports Act.Framework.Users
Imports Act.Framework.Utilities
Imports Act.Framework.Utilities.EventLogging

Imports Framework = Act.Framework
Imports Base = Act.Framework.Base
Imports Resources = Act.Framework.Resources
Imports Documents = Act.Framework.Documents

Imports Act.Shared.Config
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Shared.Utilities


Namespace ActPlus

Partial Public Class ActPlusClass
	Implements IPlugin
	Implements IHasErrorManager

	'***************************************************************************************************************************
	' TabActivities
	'***************************************************************************************************************************
#Region "Aktivitäten"

	''' <summary>
	''' Opens the companies linked to the single selected activity. GetSelectedActivities is called
	''' by name on the tab page, so the call binds only at run time. TryCast turns any result that
	''' is not an Activity array into Nothing instead of throwing. With no selection, two or more
	''' selected activities, or an activity without companies, the method returns without showing
	''' anything.
	''' </summary>
	Sub TabActivities_GotoCompany_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
		Try
			' Only tested for being above zero; unlike the Popup routines, this method never shows
			' the count.
			Dim newCount As Int32 = 0
			' Held as Object because the tab page is used only through the late-bound reflection
			' call below.
			Dim oTabPage As Object = ctxMenuItem.TabPage

			If Not oTabPage Is Nothing Then
				' The method name is a plain string, so the compiler cannot catch a renamed or
				' missing GetSelectedActivities on the tab page. Nothing is passed as the argument
				' list because the call takes no arguments.
				Dim selection As Activity() = TryCast(Reflect.InvokeMethod(oTabPage, "GetSelectedActivities", Nothing, False), Activity())

				' Exactly one activity must be selected. With two selected, nothing happens even
				' when both have companies. AndAlso short-circuits, so selection(0) is never read
				' when the array is Nothing or empty, and a Nothing first element is skipped as
				' well.
				If Not selection Is Nothing AndAlso selection.Length = 1 AndAlso Not selection(0) Is Nothing Then
					' Asks the Act framework for the companies attached to this activity; the
					' Nothing check below covers the case where no list is returned.
					Dim oCompanies As CompanyList = selection(0).GetCompanies
					If Not oCompanies Is Nothing Then
						newCount = oCompanies.Count
						' An empty list is not passed on, so showCompanyList is never asked to
						' display zero companies.
						If newCount > 0 Then
							' The display itself is left to ActGlobal together with the
							' application reference oActApp; this method only decides whether
							' there is anything to show.
							ActGlobal.showCompanyList(oActApp, oCompanies)
						End If
					End If
				End If
			End If

		Catch ex As Exception
			' Any failure, including one raised inside the reflection call or the Act framework,
			' is shown with the full exception text and not rethrown. The error therefore never
			' reaches whatever raised the menu event.
			MsgBox("Fehler in ActPlusClass.TabActivities_GotoCompany_Click()" + vbCrLf + vbCrLf + ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Prepares the go-to-opportunity entry when the context menu opens. The caption gets the
	''' number of opportunities linked to the one selected activity, and the item is enabled only
	''' when that number is above zero. For example, one selected activity with three opportunities
	''' gives a caption formatted with 3 and an enabled item. Two selected activities give 0 and a
	''' disabled item, whatever their links are.
	''' </summary>
	Sub TabActivities_GotoOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
		Try
			' Without a menu item there is nothing to update, so the whole routine, lookup
			' included, is skipped.
			If Not ctxMenuItem.MenuItem Is Nothing Then
				' These defaults cover every case where no single activity with opportunities is
				' found: the caption shows 0 and the item stays disabled.
				Dim newEnabled As Boolean = False
				Dim newCount As Int32 = 0
				Dim oTabPage As Object = ctxMenuItem.TabPage

				If Not oTabPage Is Nothing Then
					' Same late-bound lookup as in the Click routines. The qualified name
					' Framework.Activities.Activity and the plain Activity used above resolve to
					' the same type through the Imports.
					Dim selection As Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabPage, "GetSelectedActivities", Nothing, False), Framework.Activities.Activity())

					' The same single-selection rule as in the Click routines, so the Popup and
					' Click results agree as long as the selection does not change in between.
					If Not selection Is Nothing AndAlso selection.Length = 1 AndAlso Not selection(0) Is Nothing Then
						' The opportunity list is read fresh on every popup and is not kept
						' afterwards; Click fetches it again itself.
						Dim oOpportunitys As Framework.Opportunities.OpportunityList = selection(0).GetOpportunities
						If Not oOpportunitys Is Nothing Then
							newCount = oOpportunitys.Count
							' A non-empty list is the only way the item gets enabled.
							If newCount > 0 Then
								newEnabled = True
							End If
						End If
					End If
				End If

				' Runs on every path through the If blocks, so a caption left from an earlier
				' popup is always overwritten. The resource string is expected to hold a {0}
				' placeholder for the count. If it has none the number is simply dropped, and a
				' higher placeholder index makes String.Format throw into the Catch below.
				ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, newCount)
				' A disabled item cannot be clicked, so Click normally runs only after Popup found
				' at least one opportunity. Click still checks again on its own.
				ctxMenuItem.MenuItem.Enabled = newEnabled
			End If

		Catch ex As Exception
			' Reports the error with the routine name. The menu item keeps whatever caption and
			' state it had before the exception.
			MsgBox("Fehler in ActPlusClass.TabActivities_GotoOpportunity_Popup()" + vbCrLf + vbCrLf + ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Runs when the go-to-opportunity entry is chosen. It repeats the Popup lookup instead of
	''' reusing its result, so the opportunities shown match the selection at click time. With
	''' anything other than one selected activity, or with no linked opportunities, it does nothing.
	''' </summary>
	Sub TabActivities_GotoOpportunity_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
		Try
			' Only a guard against showing an empty list; the count itself is not displayed here.
			Dim newCount As Int32 = 0
			Dim oTabPage As Object = ctxMenuItem.TabPage

			If Not oTabPage Is Nothing Then
				' Rereads the selection through reflection rather than trusting the enabled state
				' set by Popup.
				Dim selection As Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabPage, "GetSelectedActivities", Nothing, False), Framework.Activities.Activity())

				' With a multi-selection nothing is opened, matching the disabled state Popup
				' gives that case.
				If Not selection Is Nothing AndAlso selection.Length = 1 AndAlso Not selection(0) Is Nothing Then
					Dim oOpportunitys As Framework.Opportunities.OpportunityList = selection(0).GetOpportunities
					' Checked separately from the count because GetOpportunities is not relied on
					' to return a list.
					If Not oOpportunitys Is Nothing Then
						newCount = oOpportunitys.Count
						If newCount > 0 Then
							' ActGlobal.showOpportunityList receives the whole list, so several
							' linked opportunities are opened together in one call and not one at
							' a time.
							ActGlobal.showOpportunityList(oActApp, oOpportunitys)
						End If
					End If
				End If
			End If

		Catch ex As Exception
			' The message names this routine, which tells it apart from the otherwise identical
			' text of the Popup routine.
			MsgBox("Fehler in ActPlusClass.TabActivities_GotoOpportunity_Click()" + vbCrLf + vbCrLf + ex.ToString)
		End Try
	End Sub

#End Region

	''' <summary>
	''' From here on, each handler is bound with Handles to an event of a menu-item field of this
	''' class. Each one ignores sender and e and passes its own field on, and the shared routine
	''' reads TabPage and MenuItem from that field. The Popup and Click of one field go to the Popup
	''' and Click routines of the same target, so the caption and the action stay in step.
	''' </summary>
	Private Sub ctxOpportunityList_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoContact.ContextMenu_Popup
		' The opportunity list view has its own OpportunityList_* routines instead of the Tab*
		' routines used by the detail-view tabs.
		OpportunityList_GotoContact_Popup(ctxOpportunityList_GotoContact)
	End Sub

	''' <summary>
	''' Passes the same field as the Popup handler above, so both routines work on one menu item and
	''' one tab page.
	''' </summary>
	Private Sub ctxOpportunityList_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoContact.MenuItem_Click
		OpportunityList_GotoContact_Click(ctxOpportunityList_GotoContact)
	End Sub

	''' <summary>
	''' Same pattern for the group target of the opportunity list; only the routine that is called
	''' differs.
	''' </summary>
	Private Sub ctxOpportunityList_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoGroup.ContextMenu_Popup
		OpportunityList_GotoGroup_Popup(ctxOpportunityList_GotoGroup)
	End Sub

	Private Sub ctxOpportunityList_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoGroup.MenuItem_Click
		OpportunityList_GotoGroup_Click(ctxOpportunityList_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the opportunity list follows the same forwarding scheme and goes to the
	''' OpportunityList_GotoCompany pair.
	''' </summary>
	Private Sub ctxOpportunityList_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoCompany.ContextMenu_Popup
		OpportunityList_GotoCompany_Popup(ctxOpportunityList_GotoCompany)
	End Sub

	Private Sub ctxOpportunityList_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoCompany.MenuItem_Click
		OpportunityList_GotoCompany_Click(ctxOpportunityList_GotoCompany)
	End Sub

	''' <summary>
	''' The task view's four go-to entries forward to TaskView_* routines, one Popup and one Click
	''' per target: contact, group, company and opportunity.
	''' </summary>
	Private Sub ctxTaskView_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoContact.ContextMenu_Popup
		TaskView_GotoContact_Popup(ctxTaskView_GotoContact)
	End Sub

	Private Sub ctxTaskView_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoContact.MenuItem_Click
		TaskView_GotoContact_Click(ctxTaskView_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the task view; sender and e are not used, and the field alone carries the
	''' context.
	''' </summary>
	Private Sub ctxTaskView_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoGroup.ContextMenu_Popup
		TaskView_GotoGroup_Popup(ctxTaskView_GotoGroup)
	End Sub

	Private Sub ctxTaskView_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoGroup.MenuItem_Click
		TaskView_GotoGroup_Click(ctxTaskView_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the task view, forwarded like the others.
	''' </summary>
	Private Sub ctxTaskView_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoCompany.ContextMenu_Popup
		TaskView_GotoCompany_Popup(ctxTaskView_GotoCompany)
	End Sub

	Private Sub ctxTaskView_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoCompany.MenuItem_Click
		TaskView_GotoCompany_Click(ctxTaskView_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the task view is the last of its four pairs.
	''' </summary>
	Private Sub ctxTaskView_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoOpportunity.ContextMenu_Popup
		TaskView_GotoOpportunity_Popup(ctxTaskView_GotoOpportunity)
	End Sub

	Private Sub ctxTaskView_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoOpportunity.MenuItem_Click
		TaskView_GotoOpportunity_Click(ctxTaskView_GotoOpportunity)
	End Sub

	''' <summary>
	''' The calendar view's entries go to Calendar_* routines, which are kept apart from the task
	''' view's even though they cover the same four targets.
	''' </summary>
	Private Sub ctxCalendar_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoContact.ContextMenu_Popup
		Calendar_GotoContact_Popup(ctxCalendar_GotoContact)
	End Sub

	Private Sub ctxCalendar_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoContact.MenuItem_Click
		Calendar_GotoContact_Click(ctxCalendar_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the calendar, forwarded with its own field.
	''' </summary>
	Private Sub ctxCalendar_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoGroup.ContextMenu_Popup
		Calendar_GotoGroup_Popup(ctxCalendar_GotoGroup)
	End Sub

	Private Sub ctxCalendar_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoGroup.MenuItem_Click
		Calendar_GotoGroup_Click(ctxCalendar_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the calendar.
	''' </summary>
	Private Sub ctxCalendar_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoCompany.ContextMenu_Popup
		Calendar_GotoCompany_Popup(ctxCalendar_GotoCompany)
	End Sub

	Private Sub ctxCalendar_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoCompany.MenuItem_Click
		Calendar_GotoCompany_Click(ctxCalendar_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the calendar completes its four pairs.
	''' </summary>
	Private Sub ctxCalendar_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoOpportunity.ContextMenu_Popup
		Calendar_GotoOpportunity_Popup(ctxCalendar_GotoOpportunity)
	End Sub

	Private Sub ctxCalendar_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoOpportunity.MenuItem_Click
		Calendar_GotoOpportunity_Click(ctxCalendar_GotoOpportunity)
	End Sub

	''' <summary>
	''' The contact detail view's history tab uses the shared TabHistory_* routines. The group,
	''' company and opportunity views below use the same routines, so a change to them alters all
	''' four history menus.
	''' </summary>
	Private Sub ctxContactHistory_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoContact.ContextMenu_Popup
		TabHistory_GotoContact_Popup(ctxContactHistory_GotoContact)
	End Sub

	Private Sub ctxContactHistory_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoContact.MenuItem_Click
		TabHistory_GotoContact_Click(ctxContactHistory_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the contact history tab goes to TabHistory_GotoGroup, which also serves
	''' the other three history tabs.
	''' </summary>
	Private Sub ctxContactHistory_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoGroup.ContextMenu_Popup
		TabHistory_GotoGroup_Popup(ctxContactHistory_GotoGroup)
	End Sub

	Private Sub ctxContactHistory_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoGroup.MenuItem_Click
		TabHistory_GotoGroup_Click(ctxContactHistory_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the contact history tab.
	''' </summary>
	Private Sub ctxContactHistory_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoCompany.ContextMenu_Popup
		TabHistory_GotoCompany_Popup(ctxContactHistory_GotoCompany)
	End Sub

	Private Sub ctxContactHistory_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoCompany.MenuItem_Click
		TabHistory_GotoCompany_Click(ctxContactHistory_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the contact history tab.
	''' </summary>
	Private Sub ctxContactHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoOpportunity.ContextMenu_Popup
		TabHistory_GotoOpportunity_Popup(ctxContactHistory_GotoOpportunity)
	End Sub

	Private Sub ctxContactHistory_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoOpportunity.MenuItem_Click
		TabHistory_GotoOpportunity_Click(ctxContactHistory_GotoOpportunity)
	End Sub

	''' <summary>
	''' The contact view's notes tab uses the TabNotes_* routines, which the group, company and
	''' opportunity notes tabs use as well, so each field passed in must supply the right tab page
	''' for its view.
	''' </summary>
	Private Sub ctxContactNotes_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoContact.ContextMenu_Popup
		TabNotes_GotoContact_Popup(ctxContactNotes_GotoContact)
	End Sub

	Private Sub ctxContactNotes_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoContact.MenuItem_Click
		TabNotes_GotoContact_Click(ctxContactNotes_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the contact notes tab.
	''' </summary>
	Private Sub ctxContactNotes_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoGroup.ContextMenu_Popup
		TabNotes_GotoGroup_Popup(ctxContactNotes_GotoGroup)
	End Sub

	Private Sub ctxContactNotes_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoGroup.MenuItem_Click
		TabNotes_GotoGroup_Click(ctxContactNotes_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the contact notes tab.
	''' </summary>
	Private Sub ctxContactNotes_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoCompany.ContextMenu_Popup
		TabNotes_GotoCompany_Popup(ctxContactNotes_GotoCompany)
	End Sub

	Private Sub ctxContactNotes_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoCompany.MenuItem_Click
		TabNotes_GotoCompany_Click(ctxContactNotes_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the contact notes tab.
	''' </summary>
	Private Sub ctxContactNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoOpportunity.ContextMenu_Popup
		TabNotes_GotoOpportunity_Popup(ctxContactNotes_GotoOpportunity)
	End Sub

	Private Sub ctxContactNotes_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoOpportunity.MenuItem_Click
		TabNotes_GotoOpportunity_Click(ctxContactNotes_GotoOpportunity)
	End Sub

	''' <summary>
	''' The contact view's opportunity tab forwards to the TabOpportunity_* routines for contact,
	''' group and company, the same three targets the group and company opportunity tabs bind.
	''' </summary>
	Private Sub ctxContactOpportunity_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoContact.ContextMenu_Popup
		TabOpportunity_GotoContact_Popup(ctxContactOpportunity_GotoContact)
	End Sub

	Private Sub ctxContactOpportunity_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoContact.MenuItem_Click
		TabOpportunity_GotoContact_Click(ctxContactOpportunity_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the contact opportunity tab.
	''' </summary>
	Private Sub ctxContactOpportunity_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoGroup.ContextMenu_Popup
		TabOpportunity_GotoGroup_Popup(ctxContactOpportunity_GotoGroup)
	End Sub

	Private Sub ctxContactOpportunity_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoGroup.MenuItem_Click
		TabOpportunity_GotoGroup_Click(ctxContactOpportunity_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the contact opportunity tab.
	''' </summary>
	Private Sub ctxContactOpportunity_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoCompany.ContextMenu_Popup
		TabOpportunity_GotoCompany_Popup(ctxContactOpportunity_GotoCompany)
	End Sub

	Private Sub ctxContactOpportunity_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoCompany.MenuItem_Click
		TabOpportunity_GotoCompany_Click(ctxContactOpportunity_GotoCompany)
	End Sub

	''' <summary>
	''' The contact view's activities tab feeds the TabActivities_* routines. Its company and
	''' opportunity entries therefore end in the single-selection lookups shown at the top of this
	''' class.
	''' </summary>
	Private Sub ctxContactActivities_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoContact.ContextMenu_Popup
		TabActivities_GotoContact_Popup(ctxContactActivities_GotoContact)
	End Sub

	Private Sub ctxContactActivities_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoContact.MenuItem_Click
		TabActivities_GotoContact_Click(ctxContactActivities_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the contact activities tab.
	''' </summary>
	Private Sub ctxContactActivities_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoGroup.ContextMenu_Popup
		TabActivities_GotoGroup_Popup(ctxContactActivities_GotoGroup)
	End Sub

	Private Sub ctxContactActivities_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoGroup.MenuItem_Click
		TabActivities_GotoGroup_Click(ctxContactActivities_GotoGroup)
	End Sub

	''' <summary>
	''' Click runs TabActivities_GotoCompany_Click above: exactly one selected activity with at
	''' least one company opens that company list.
	''' </summary>
	Private Sub ctxContactActivities_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoCompany.ContextMenu_Popup
		TabActivities_GotoCompany_Popup(ctxContactActivities_GotoCompany)
	End Sub

	Private Sub ctxContactActivities_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoCompany.MenuItem_Click
		TabActivities_GotoCompany_Click(ctxContactActivities_GotoCompany)
	End Sub

	''' <summary>
	''' With one activity selected and two linked opportunities, the popup caption shows 2 and a
	''' click opens both through ActGlobal.showOpportunityList.
	''' </summary>
	Private Sub ctxContactActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoOpportunity.ContextMenu_Popup
		TabActivities_GotoOpportunity_Popup(ctxContactActivities_GotoOpportunity)
	End Sub

	Private Sub ctxContactActivities_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoOpportunity.MenuItem_Click
		TabActivities_GotoOpportunity_Click(ctxContactActivities_GotoOpportunity)
	End Sub

	''' <summary>
	''' The group detail view reuses TabHistory_* exactly as the contact view does. Only the field
	''' passed in differs, and its TabPage tells the shared routine which tab to read.
	''' </summary>
	Private Sub ctxGroupHistory_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoContact.ContextMenu_Popup
		TabHistory_GotoContact_Popup(ctxGroupHistory_GotoContact)
	End Sub

	Private Sub ctxGroupHistory_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoContact.MenuItem_Click
		TabHistory_GotoContact_Click(ctxGroupHistory_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the group history tab.
	''' </summary>
	Private Sub ctxGroupHistory_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoGroup.ContextMenu_Popup
		TabHistory_GotoGroup_Popup(ctxGroupHistory_GotoGroup)
	End Sub

	Private Sub ctxGroupHistory_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoGroup.MenuItem_Click
		TabHistory_GotoGroup_Click(ctxGroupHistory_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the group history tab.
	''' </summary>
	Private Sub ctxGroupHistory_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoCompany.ContextMenu_Popup
		TabHistory_GotoCompany_Popup(ctxGroupHistory_GotoCompany)
	End Sub

	Private Sub ctxGroupHistory_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoCompany.MenuItem_Click
		TabHistory_GotoCompany_Click(ctxGroupHistory_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the group history tab.
	''' </summary>
	Private Sub ctxGroupHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoOpportunity.ContextMenu_Popup
		TabHistory_GotoOpportunity_Popup(ctxGroupHistory_GotoOpportunity)
	End Sub

	Private Sub ctxGroupHistory_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoOpportunity.MenuItem_Click
		TabHistory_GotoOpportunity_Click(ctxGroupHistory_GotoOpportunity)
	End Sub

	''' <summary>
	''' The group view's notes tab uses the shared TabNotes_* routines with its own menu-item
	''' fields.
	''' </summary>
	Private Sub ctxGroupNotes_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoContact.ContextMenu_Popup
		TabNotes_GotoContact_Popup(ctxGroupNotes_GotoContact)
	End Sub

	Private Sub ctxGroupNotes_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoContact.MenuItem_Click
		TabNotes_GotoContact_Click(ctxGroupNotes_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the group notes tab.
	''' </summary>
	Private Sub ctxGroupNotes_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoGroup.ContextMenu_Popup
		TabNotes_GotoGroup_Popup(ctxGroupNotes_GotoGroup)
	End Sub

	Private Sub ctxGroupNotes_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoGroup.MenuItem_Click
		TabNotes_GotoGroup_Click(ctxGroupNotes_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the group notes tab.
	''' </summary>
	Private Sub ctxGroupNotes_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoCompany.ContextMenu_Popup
		TabNotes_GotoCompany_Popup(ctxGroupNotes_GotoCompany)
	End Sub

	Private Sub ctxGroupNotes_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoCompany.MenuItem_Click
		TabNotes_GotoCompany_Click(ctxGroupNotes_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the group notes tab.
	''' </summary>
	Private Sub ctxGroupNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoOpportunity.ContextMenu_Popup
		TabNotes_GotoOpportunity_Popup(ctxGroupNotes_GotoOpportunity)
	End Sub

	Private Sub ctxGroupNotes_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoOpportunity.MenuItem_Click
		TabNotes_GotoOpportunity_Click(ctxGroupNotes_GotoOpportunity)
	End Sub

	''' <summary>
	''' The group view's opportunity tab binds the contact, group and company targets to the shared
	''' TabOpportunity_* routines.
	''' </summary>
	Private Sub ctxGroupOpportunity_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoContact.ContextMenu_Popup
		TabOpportunity_GotoContact_Popup(ctxGroupOpportunity_GotoContact)
	End Sub

	Private Sub ctxGroupOpportunity_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoContact.MenuItem_Click
		TabOpportunity_GotoContact_Click(ctxGroupOpportunity_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the group opportunity tab.
	''' </summary>
	Private Sub ctxGroupOpportunity_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoGroup.ContextMenu_Popup
		TabOpportunity_GotoGroup_Popup(ctxGroupOpportunity_GotoGroup)
	End Sub

	Private Sub ctxGroupOpportunity_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoGroup.MenuItem_Click
		TabOpportunity_GotoGroup_Click(ctxGroupOpportunity_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the group opportunity tab.
	''' </summary>
	Private Sub ctxGroupOpportunity_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoCompany.ContextMenu_Popup
		TabOpportunity_GotoCompany_Popup(ctxGroupOpportunity_GotoCompany)
	End Sub

	Private Sub ctxGroupOpportunity_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoCompany.MenuItem_Click
		TabOpportunity_GotoCompany_Click(ctxGroupOpportunity_GotoCompany)
	End Sub

	''' <summary>
	''' The group view's activities tab shares TabActivities_* with the contact, company and
	''' opportunity views. A selection count of one is still required whichever view the tab sits
	''' in.
	''' </summary>
	Private Sub ctxGroupActivities_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoContact.ContextMenu_Popup
		TabActivities_GotoContact_Popup(ctxGroupActivities_GotoContact)
	End Sub

	Private Sub ctxGroupActivities_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoContact.MenuItem_Click
		TabActivities_GotoContact_Click(ctxGroupActivities_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the group activities tab.
	''' </summary>
	Private Sub ctxGroupActivities_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoGroup.ContextMenu_Popup
		TabActivities_GotoGroup_Popup(ctxGroupActivities_GotoGroup)
	End Sub

	Private Sub ctxGroupActivities_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoGroup.MenuItem_Click
		TabActivities_GotoGroup_Click(ctxGroupActivities_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the group activities tab ends in the same single-activity company
	''' lookup as the contact view.
	''' </summary>
	Private Sub ctxGroupActivities_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoCompany.ContextMenu_Popup
		TabActivities_GotoCompany_Popup(ctxGroupActivities_GotoCompany)
	End Sub

	Private Sub ctxGroupActivities_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoCompany.MenuItem_Click
		TabActivities_GotoCompany_Click(ctxGroupActivities_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry: the popup count and the click action come from the one selected
	''' activity's GetOpportunities.
	''' </summary>
	Private Sub ctxGroupActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoOpportunity.ContextMenu_Popup
		TabActivities_GotoOpportunity_Popup(ctxGroupActivities_GotoOpportunity)
	End Sub

	Private Sub ctxGroupActivities_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoOpportunity.MenuItem_Click
		TabActivities_GotoOpportunity_Click(ctxGroupActivities_GotoOpportunity)
	End Sub

	''' <summary>
	''' The company detail view's history tab uses the same shared TabHistory_* routines as the
	''' contact and group views.
	''' </summary>
	Private Sub ctxCompanyHistory_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoContact.ContextMenu_Popup
		TabHistory_GotoContact_Popup(ctxCompanyHistory_GotoContact)
	End Sub

	Private Sub ctxCompanyHistory_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoContact.MenuItem_Click
		TabHistory_GotoContact_Click(ctxCompanyHistory_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the company history tab.
	''' </summary>
	Private Sub ctxCompanyHistory_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoGroup.ContextMenu_Popup
		TabHistory_GotoGroup_Popup(ctxCompanyHistory_GotoGroup)
	End Sub

	Private Sub ctxCompanyHistory_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoGroup.MenuItem_Click
		TabHistory_GotoGroup_Click(ctxCompanyHistory_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the company history tab.
	''' </summary>
	Private Sub ctxCompanyHistory_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoCompany.ContextMenu_Popup
		TabHistory_GotoCompany_Popup(ctxCompanyHistory_GotoCompany)
	End Sub

	Private Sub ctxCompanyHistory_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoCompany.MenuItem_Click
		TabHistory_GotoCompany_Click(ctxCompanyHistory_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the company history tab.
	''' </summary>
	Private Sub ctxCompanyHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoOpportunity.ContextMenu_Popup
		TabHistory_GotoOpportunity_Popup(ctxCompanyHistory_GotoOpportunity)
	End Sub

	Private Sub ctxCompanyHistory_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoOpportunity.MenuItem_Click
		TabHistory_GotoOpportunity_Click(ctxCompanyHistory_GotoOpportunity)
	End Sub

	''' <summary>
	''' The company view's notes tab uses the shared TabNotes_* routines.
	''' </summary>
	Private Sub ctxCompanyNotes_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoContact.ContextMenu_Popup
		TabNotes_GotoContact_Popup(ctxCompanyNotes_GotoContact)
	End Sub

	Private Sub ctxCompanyNotes_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoContact.MenuItem_Click
		TabNotes_GotoContact_Click(ctxCompanyNotes_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the company notes tab.
	''' </summary>
	Private Sub ctxCompanyNotes_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoGroup.ContextMenu_Popup
		TabNotes_GotoGroup_Popup(ctxCompanyNotes_GotoGroup)
	End Sub

	Private Sub ctxCompanyNotes_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoGroup.MenuItem_Click
		TabNotes_GotoGroup_Click(ctxCompanyNotes_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the company notes tab.
	''' </summary>
	Private Sub ctxCompanyNotes_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoCompany.ContextMenu_Popup
		TabNotes_GotoCompany_Popup(ctxCompanyNotes_GotoCompany)
	End Sub

	Private Sub ctxCompanyNotes_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoCompany.MenuItem_Click
		TabNotes_GotoCompany_Click(ctxCompanyNotes_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the company notes tab.
	''' </summary>
	Private Sub ctxCompanyNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoOpportunity.ContextMenu_Popup
		TabNotes_GotoOpportunity_Popup(ctxCompanyNotes_GotoOpportunity)
	End Sub

	Private Sub ctxCompanyNotes_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoOpportunity.MenuItem_Click
		TabNotes_GotoOpportunity_Click(ctxCompanyNotes_GotoOpportunity)
	End Sub

	''' <summary>
	''' The company view's opportunity tab uses the shared TabOpportunity_* routines for contact,
	''' group and company.
	''' </summary>
	Private Sub ctxCompanyOpportunity_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoContact.ContextMenu_Popup
		TabOpportunity_GotoContact_Popup(ctxCompanyOpportunity_GotoContact)
	End Sub

	Private Sub ctxCompanyOpportunity_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoContact.MenuItem_Click
		TabOpportunity_GotoContact_Click(ctxCompanyOpportunity_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the company opportunity tab.
	''' </summary>
	Private Sub ctxCompanyOpportunity_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoGroup.ContextMenu_Popup
		TabOpportunity_GotoGroup_Popup(ctxCompanyOpportunity_GotoGroup)
	End Sub

	Private Sub ctxCompanyOpportunity_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoGroup.MenuItem_Click
		TabOpportunity_GotoGroup_Click(ctxCompanyOpportunity_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the company opportunity tab.
	''' </summary>
	Private Sub ctxCompanyOpportunity_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoCompany.ContextMenu_Popup
		TabOpportunity_GotoCompany_Popup(ctxCompanyOpportunity_GotoCompany)
	End Sub

	Private Sub ctxCompanyOpportunity_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoCompany.MenuItem_Click
		TabOpportunity_GotoCompany_Click(ctxCompanyOpportunity_GotoCompany)
	End Sub

	''' <summary>
	''' The company view's activities tab feeds the same TabActivities_* routines, so their
	''' one-selected-activity rule applies here too.
	''' </summary>
	Private Sub ctxCompanyActivities_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoContact.ContextMenu_Popup
		TabActivities_GotoContact_Popup(ctxCompanyActivities_GotoContact)
	End Sub

	Private Sub ctxCompanyActivities_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoContact.MenuItem_Click
		TabActivities_GotoContact_Click(ctxCompanyActivities_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the company activities tab.
	''' </summary>
	Private Sub ctxCompanyActivities_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoGroup.ContextMenu_Popup
		TabActivities_GotoGroup_Popup(ctxCompanyActivities_GotoGroup)
	End Sub

	Private Sub ctxCompanyActivities_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoGroup.MenuItem_Click
		TabActivities_GotoGroup_Click(ctxCompanyActivities_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the company activities tab; an activity with no linked companies shows
	''' nothing on click.
	''' </summary>
	Private Sub ctxCompanyActivities_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoCompany.ContextMenu_Popup
		TabActivities_GotoCompany_Popup(ctxCompanyActivities_GotoCompany)
	End Sub

	Private Sub ctxCompanyActivities_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoCompany.MenuItem_Click
		TabActivities_GotoCompany_Click(ctxCompanyActivities_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the company activities tab; a multi-selection leaves the popup at 0
	''' and the item disabled.
	''' </summary>
	Private Sub ctxCompanyActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoOpportunity.ContextMenu_Popup
		TabActivities_GotoOpportunity_Popup(ctxCompanyActivities_GotoOpportunity)
	End Sub

	Private Sub ctxCompanyActivities_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoOpportunity.MenuItem_Click
		TabActivities_GotoOpportunity_Click(ctxCompanyActivities_GotoOpportunity)
	End Sub

	''' <summary>
	''' The opportunity detail view's history tab uses the shared TabHistory_* routines, the fourth
	''' view bound to them.
	''' </summary>
	Private Sub ctxOpportunityHistory_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoContact.ContextMenu_Popup
		TabHistory_GotoContact_Popup(ctxOpportunityHistory_GotoContact)
	End Sub

	Private Sub ctxOpportunityHistory_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoContact.MenuItem_Click
		TabHistory_GotoContact_Click(ctxOpportunityHistory_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the opportunity history tab.
	''' </summary>
	Private Sub ctxOpportunityHistory_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoGroup.ContextMenu_Popup
		TabHistory_GotoGroup_Popup(ctxOpportunityHistory_GotoGroup)
	End Sub

	Private Sub ctxOpportunityHistory_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoGroup.MenuItem_Click
		TabHistory_GotoGroup_Click(ctxOpportunityHistory_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the opportunity history tab.
	''' </summary>
	Private Sub ctxOpportunityHistory_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoCompany.ContextMenu_Popup
		TabHistory_GotoCompany_Popup(ctxOpportunityHistory_GotoCompany)
	End Sub

	Private Sub ctxOpportunityHistory_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoCompany.MenuItem_Click
		TabHistory_GotoCompany_Click(ctxOpportunityHistory_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the opportunity history tab.
	''' </summary>
	Private Sub ctxOpportunityHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoOpportunity.ContextMenu_Popup
		TabHistory_GotoOpportunity_Popup(ctxOpportunityHistory_GotoOpportunity)
	End Sub

	Private Sub ctxOpportunityHistory_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoOpportunity.MenuItem_Click
		TabHistory_GotoOpportunity_Click(ctxOpportunityHistory_GotoOpportunity)
	End Sub

	''' <summary>
	''' The opportunity view's notes tab uses the shared TabNotes_* routines, also the fourth view
	''' bound to them.
	''' </summary>
	Private Sub ctxOpportunityNotes_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoContact.ContextMenu_Popup
		TabNotes_GotoContact_Popup(ctxOpportunityNotes_GotoContact)
	End Sub

	Private Sub ctxOpportunityNotes_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoContact.MenuItem_Click
		TabNotes_GotoContact_Click(ctxOpportunityNotes_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the opportunity notes tab.
	''' </summary>
	Private Sub ctxOpportunityNotes_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoGroup.ContextMenu_Popup
		TabNotes_GotoGroup_Popup(ctxOpportunityNotes_GotoGroup)
	End Sub

	Private Sub ctxOpportunityNotes_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoGroup.MenuItem_Click
		TabNotes_GotoGroup_Click(ctxOpportunityNotes_GotoGroup)
	End Sub

	''' <summary>
	''' The company entry of the opportunity notes tab.
	''' </summary>
	Private Sub ctxOpportunityNotes_GotoCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoCompany.ContextMenu_Popup
		TabNotes_GotoCompany_Popup(ctxOpportunityNotes_GotoCompany)
	End Sub

	Private Sub ctxOpportunityNotes_GotoCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoCompany.MenuItem_Click
		TabNotes_GotoCompany_Click(ctxOpportunityNotes_GotoCompany)
	End Sub

	''' <summary>
	''' The opportunity entry of the opportunity notes tab.
	''' </summary>
	Private Sub ctxOpportunityNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoOpportunity.ContextMenu_Popup
		TabNotes_GotoOpportunity_Popup(ctxOpportunityNotes_GotoOpportunity)
	End Sub

	Private Sub ctxOpportunityNotes_GotoOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoOpportunity.MenuItem_Click
		TabNotes_GotoOpportunity_Click(ctxOpportunityNotes_GotoOpportunity)
	End Sub

	''' <summary>
	''' The opportunity view's activities tab binds its contact and group entries to the shared
	''' TabActivities_* routines.
	''' </summary>
	Private Sub ctxOpportunityActivities_GotoContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoContact.ContextMenu_Popup
		TabActivities_GotoContact_Popup(ctxOpportunityActivities_GotoContact)
	End Sub

	Private Sub ctxOpportunityActivities_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoContact.MenuItem_Click
		TabActivities_GotoContact_Click(ctxOpportunityActivities_GotoContact)
	End Sub

	''' <summary>
	''' The group entry of the opportunity activities tab, forwarded like every other handler with
	''' its own field.
	''' </summary>
	Private Sub ctxOpportunityActivities_GotoGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoGroup.ContextMenu_Popup
		TabActivities_GotoGroup_Popup(ctxOpportunityActivities_GotoGroup)
	End Sub

	''' <summary>
	''' Click of the group entry; like every handler here it only forwards and does no checks of its
	''' own.
	''' </summary>
	Private Sub ctxOpportunityActivities_GotoGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoGroup.MenuItem_Click
		TabActivities_GotoGroup_Click(ctxOpportunityActivities_GotoGroup)
	End Sub

End Class
End Namespace
