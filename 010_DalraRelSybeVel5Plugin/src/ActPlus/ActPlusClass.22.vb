Imports Act.Framework
Imports Act.Framework.History
Imports Act.Framework.Activities
Imports Act.Framework.Opportunities
Imports Act.Framework.Utilities
Imports Act.Shared.Data
Imports Act.Shared.Xml
Imports Act.UI
Imports Act.UI.Activities.Views
Imports Act.UI.Opportunities.Views
Imports Act.Shared.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Windows.Forms

Imports DalraRel.SybeVel5.Plugin.Entity
Imports DalraRel.SybeVel5.Plugin.ActPlus
Imports DalraRel.SybeVel5.Plugin.MenuItems

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin
    Implements IHasErrorManager
    ''' <summary>
    ''' Each handler passes its own menu item. The shared routine reads the view and the selection
    ''' from that item, so a handler must pass the matching field.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentContact.ContextMenu_Popup
        ' The item is passed through its field, not through sender, so the routine receives a
        ' typed ActContextMenuItem with no cast from Object. Neither sender nor e is read in this
        ' handler.
        OpportunityList_LinkToCurrentContact_Popup(Me.ctxOpportunityList_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Runs on the MenuItem_Click event of the same item whose popup is handled above. Both
    ''' handlers must name the same field; otherwise the entry would be prepared on one item while
    ''' the click acts on another.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentContact.MenuItem_Click
        ' Pairs with OpportunityList_LinkToCurrentContact_Popup. Both calls pass
        ' ctxOpportunityList_LinkToCurrentContact, so the popup routine and the click routine read
        ' the same item.
        OpportunityList_LinkToCurrentContact_Click(Me.ctxOpportunityList_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' The group entry of the opportunity list follows the contact pattern. The item's
    ''' ContextMenu_Popup event goes to the group popup routine, with this item as the argument.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentGroup.ContextMenu_Popup
        ' The argument must be the group field. If the fields share a type, passing the contact or
        ' company field here would still compile, and the group routine would then read another
        ' entry's item.
        OpportunityList_LinkToCurrentGroup_Popup(Me.ctxOpportunityList_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the group entry. It hands the same field as the popup handler above to the
    ''' group click routine.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentGroup.MenuItem_Click
        OpportunityList_LinkToCurrentGroup_Click(Me.ctxOpportunityList_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the opportunity list. The Handles clause wires this Sub to that item's
    ''' ContextMenu_Popup event.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentCompany.ContextMenu_Popup
        ' The company popup routine receives ctxOpportunityList_LinkToCurrentCompany, so it reads
        ' that item and no other.
        OpportunityList_LinkToCurrentCompany_Popup(Me.ctxOpportunityList_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' A Handles clause needs its field declared WithEvents. Renaming the field means changing both
    ''' this clause and the argument passed below, or the build fails.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentCompany.MenuItem_Click
        ' Passes the company item to the company click routine. The opportunity list wires three
        ' entries: contact, group and company.
        OpportunityList_LinkToCurrentCompany_Click(Me.ctxOpportunityList_LinkToCurrentCompany)
    End Sub


    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON TASK VIEW
    '===============================================================================================================================
    Private Sub ctxTaskView_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentContact.ContextMenu_Popup
        ' The task view has a separate set of routines from the list, calendar and tab views,
        ' since each view exposes its selection differently.
        TaskView_LinkToCurrentContact_Popup(Me.ctxTaskView_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the task-view contact entry. It goes to the TaskView click routine, not to the
    ''' TabActivities routines that the activities tabs use further down.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentContact.MenuItem_Click
        ' Passes ctxTaskView_LinkToCurrentContact, the same field its popup handler above passes.
        TaskView_LinkToCurrentContact_Click(Me.ctxTaskView_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Group entry on the task view. It is routed to TaskView_LinkToCurrentGroup_Popup with its own
    ''' field.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentGroup.ContextMenu_Popup
        ' Its own task-view field is passed to the task-view popup routine. Swapping in the
        ' calendar or history field here would route the popup through an item that belongs to
        ' another view.
        TaskView_LinkToCurrentGroup_Popup(Me.ctxTaskView_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click counterpart of the task-view group popup. It hands over the same field.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentGroup.MenuItem_Click
        TaskView_LinkToCurrentGroup_Click(Me.ctxTaskView_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Company entry on the task view. Its popup event forwards to the TaskView company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentCompany.ContextMenu_Popup
        TaskView_LinkToCurrentCompany_Popup(Me.ctxTaskView_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the task-view company entry.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentCompany.MenuItem_Click
        ' The TaskView company click routine receives ctxTaskView_LinkToCurrentCompany, matching
        ' the popup handler above.
        TaskView_LinkToCurrentCompany_Click(Me.ctxTaskView_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The task view wires four entries (contact, group, company and opportunity), where the
    ''' opportunity list above wires three.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentOpportunity.ContextMenu_Popup
        ' The task view gets a link-to-opportunity entry with its own routine, separate from the
        ' tab routines.
        TaskView_LinkToCurrentOpportunity_Popup(Me.ctxTaskView_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the task-view opportunity entry. The blank line inside the body has no
    ''' effect.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentOpportunity.MenuItem_Click

        ' Goes to TaskView_LinkToCurrentOpportunity_Click, not to
        ' TabActivities_LinkToCurrentOpportunity_Click at the end of this file. Editing that
        ' method therefore does not change what this task-view entry does.
        TaskView_LinkToCurrentOpportunity_Click(Me.ctxTaskView_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON CALENDAR VIEW
    '===============================================================================================================================
    Private Sub ctxCalendar_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentContact.ContextMenu_Popup
        ' Calendar items forward to their own Calendar routines. Like the other views, each item
        ' passes itself so its calendar view is used.
        Calendar_LinkToCurrentContact_Popup(Me.ctxCalendar_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the calendar contact entry. It passes the same calendar field as the popup handler
    ''' above.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentContact.MenuItem_Click
        ' The Calendar routines are separate from the TaskView ones, so a change to the task-view
        ' contact routine does not reach this entry.
        Calendar_LinkToCurrentContact_Click(Me.ctxCalendar_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Calendar group entry. Its popup event is routed to Calendar_LinkToCurrentGroup_Popup.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentGroup.ContextMenu_Popup
        ' The calendar group field is passed so that the routine works from the calendar item that
        ' raised the event.
        Calendar_LinkToCurrentGroup_Popup(Me.ctxCalendar_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the calendar group entry.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentGroup.MenuItem_Click
        ' The calendar group click routine receives the same field its popup routine received.
        Calendar_LinkToCurrentGroup_Click(Me.ctxCalendar_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Calendar company entry. Its popup event is routed to the Calendar company popup routine.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentCompany.ContextMenu_Popup
        ' Passing the calendar company field keeps this entry tied to the calendar rather than to
        ' the task view, whose company entry uses a field of its own.
        Calendar_LinkToCurrentCompany_Popup(Me.ctxCalendar_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the calendar company entry.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentCompany.MenuItem_Click
        Calendar_LinkToCurrentCompany_Click(Me.ctxCalendar_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The calendar wires four entries, the same four as the task view.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentOpportunity.ContextMenu_Popup
        ' The calendar's link-to-opportunity entry has its own routine, separate from the tab
        ' routines.
        Calendar_LinkToCurrentOpportunity_Popup(Me.ctxCalendar_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the calendar opportunity entry.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentOpportunity.MenuItem_Click
        ' Calendar opportunity clicks go to the Calendar routine, not to the activities-tab method
        ' at the end of this file.
        Calendar_LinkToCurrentOpportunity_Click(Me.ctxCalendar_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON CONTACT HISTORY
    '===============================================================================================================================
    Private Sub ctxContactHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentContact.ContextMenu_Popup
        ' Contact history uses the TabHistory routines, which are shared with group, company and
        ' opportunity history. The routines depend on the kind of tab, not on the kind of record
        ' that owns the tab.
        TabHistory_LinkToCurrentContact_Popup(Me.ctxContactHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the contact-history contact entry. It goes to the shared TabHistory click routine
    ''' with the contact-history field.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentContact.MenuItem_Click
        ' The same TabHistory click routine is called from the group, company and opportunity
        ' history handlers below. The field passed here is what marks this call as coming from
        ' contact history.
        TabHistory_LinkToCurrentContact_Click(Me.ctxContactHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Contact-history group entry. Its popup event is routed to
    ''' TabHistory_LinkToCurrentGroup_Popup.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentGroup.ContextMenu_Popup
        ' Group, company and opportunity history pass their own fields to this same routine
        ' further down.
        TabHistory_LinkToCurrentGroup_Popup(Me.ctxContactHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-history group entry.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentGroup.MenuItem_Click
        ' Uses the same field as the popup handler above, so the popup and the click work from one
        ' item.
        TabHistory_LinkToCurrentGroup_Click(Me.ctxContactHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Contact-history company entry. Its popup event is routed to the TabHistory company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(Me.ctxContactHistory_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-history company entry.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentCompany.MenuItem_Click
        ' The TabHistory company click routine receives the contact-history company field.
        TabHistory_LinkToCurrentCompany_Click(Me.ctxContactHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' History tabs also get an opportunity entry, so contact history wires four entries.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        ' Goes to the TabHistory opportunity popup routine, which the group, company and
        ' opportunity history tabs also call with their own fields.
        TabHistory_LinkToCurrentOpportunity_Popup(Me.ctxContactHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the contact-history opportunity entry.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentOpportunity.MenuItem_Click
        ' The history opportunity click goes to TabHistory_LinkToCurrentOpportunity_Click, not to
        ' the activities-tab method at the end of this file.
        TabHistory_LinkToCurrentOpportunity_Click(Me.ctxContactHistory_LinkToCurrentOpportunity)
    End Sub

    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON CONTACT NOTES
    '===============================================================================================================================
    Private Sub ctxContactNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentContact.ContextMenu_Popup
        ' Notes tabs of every record kind share the TabNotes routines, and only the menu item
        ' passed tells them apart.
        TabNotes_LinkToCurrentContact_Popup(Me.ctxContactNotes_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the contact-notes contact entry. It goes to the shared TabNotes click routine.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentContact.MenuItem_Click
        ' The same routine is called from the group and company notes handlers further down, each
        ' with its own field.
        TabNotes_LinkToCurrentContact_Click(Me.ctxContactNotes_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Contact-notes group entry. Its popup event is routed to the TabNotes group popup routine.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentGroup.ContextMenu_Popup
        ' The contact-notes group field is the argument, so the routine works from this notes
        ' item.
        TabNotes_LinkToCurrentGroup_Popup(Me.ctxContactNotes_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-notes group entry.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentGroup.MenuItem_Click
        TabNotes_LinkToCurrentGroup_Click(Me.ctxContactNotes_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Contact-notes company entry. Its popup event is routed to the TabNotes company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentCompany.ContextMenu_Popup
        TabNotes_LinkToCurrentCompany_Popup(Me.ctxContactNotes_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-notes company entry.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentCompany.MenuItem_Click
        ' Receives the same field as the popup handler above.
        TabNotes_LinkToCurrentCompany_Click(Me.ctxContactNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The signature is split over two lines by implicit line continuation after the open
    ''' parenthesis. It is the same signature as the other handlers.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentOpportunity_ContextMenu_Popup(
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        ' Notes tabs get an opportunity entry too, routed to the TabNotes opportunity popup
        ' routine with the contact-notes field.
        TabNotes_LinkToCurrentOpportunity_Popup(Me.ctxContactNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the contact-notes opportunity entry.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentOpportunity.MenuItem_Click
        ' Goes to the TabNotes opportunity click routine, not to the activities-tab method at the
        ' end of this file.
        TabNotes_LinkToCurrentOpportunity_Click(Me.ctxContactNotes_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON CONTACT OPPRTUNITY
    '===============================================================================================================================
    Private Sub ctxContactOpportunity_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentContact.ContextMenu_Popup
        ' Opportunity tabs of contacts, groups and companies share the TabOpportunity routines.
        TabOpportunity_LinkToCurrentContact_Popup(Me.ctxContactOpportunity_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the contact-opportunity-tab contact entry. It goes to the shared TabOpportunity
    ''' click routine.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentContact.MenuItem_Click
        ' The group and company opportunity tabs call the same routine further down with their own
        ' fields.
        TabOpportunity_LinkToCurrentContact_Click(Me.ctxContactOpportunity_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Contact-opportunity-tab group entry. Its popup event is routed to the TabOpportunity group
    ''' popup routine.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentGroup.ContextMenu_Popup
        ' Passes this tab's group field. Using the group-opportunity field here instead would make
        ' the routine work from another record kind's item.
        TabOpportunity_LinkToCurrentGroup_Popup(Me.ctxContactOpportunity_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-opportunity-tab group entry.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentGroup.MenuItem_Click
        TabOpportunity_LinkToCurrentGroup_Click(Me.ctxContactOpportunity_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Contact-opportunity-tab company entry. Its popup event is routed to the TabOpportunity
    ''' company popup routine.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentCompany.ContextMenu_Popup
        TabOpportunity_LinkToCurrentCompany_Popup(Me.ctxContactOpportunity_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-opportunity-tab company entry. The contact opportunity tab
    ''' wires three entries, with no opportunity entry.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentCompany.MenuItem_Click
        ' Receives the same field as the popup handler above.
        TabOpportunity_LinkToCurrentCompany_Click(Me.ctxContactOpportunity_LinkToCurrentCompany)
    End Sub

    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON CONTACT ACTIVITIES
    '===============================================================================================================================
    Private Sub ctxContactActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentContact.ContextMenu_Popup
        ' Activities tabs of contacts, groups and companies share the TabActivities routines,
        ' including the opportunity link below.
        TabActivities_LinkToCurrentContact_Popup(Me.ctxContactActivities_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the contact-activities contact entry. It goes to the shared TabActivities click
    ''' routine.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentContact.MenuItem_Click
        ' The group and company activities tabs call the same routine with their own fields.
        TabActivities_LinkToCurrentContact_Click(Me.ctxContactActivities_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Contact-activities group entry. Its popup event is routed to the TabActivities group popup
    ''' routine.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(Me.ctxContactActivities_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-activities group entry.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentGroup.MenuItem_Click
        ' Uses the same field as the popup handler above.
        TabActivities_LinkToCurrentGroup_Click(Me.ctxContactActivities_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Contact-activities company entry. Its popup event is routed to the TabActivities company
    ''' popup routine.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(Me.ctxContactActivities_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the contact-activities company entry.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(Me.ctxContactActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The contact activities tab wires four entries, the last being the opportunity link.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object,
                                                ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        ' The opportunity link on an activities tab goes through the routine defined at the end of
        ' this file.
        TabActivities_LinkToCurrentOpportunity_Popup(Me.ctxContactActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' This click runs the method at the end of this file with the contact-activities item. That
    ''' method reads the item's tab page, requires exactly one selected activity and an open
    ''' opportunity, and asks Yes or No. It then adds the current opportunity to the activity's
    ''' existing links and calls Update.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object,
                                                        ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentOpportunity.MenuItem_Click
        ' The item passed here is the one whose TabPage the method reads. A different field would
        ' make it look for the selection on another tab.
        TabActivities_LinkToCurrentOpportunity_Click(Me.ctxContactActivities_LinkToCurrentOpportunity)
    End Sub

    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON GROUP HISTORY
    '===============================================================================================================================

    Private Sub ctxGroupHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentContact.ContextMenu_Popup
        ' This calls the same routine as contact history. Only the menu item passed differs, and
        ' the routine reads its tab page from that item.
        TabHistory_LinkToCurrentContact_Popup(Me.ctxGroupHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the group-history contact entry. It shares the TabHistory click routine with
    ''' contact history.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentContact.MenuItem_Click
        ' Only the field differs from the contact-history call above.
        TabHistory_LinkToCurrentContact_Click(Me.ctxGroupHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Group-history group entry. Its popup event is routed to the TabHistory group popup routine.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentGroup.ContextMenu_Popup
        ' The group-history group field is passed, so the routine reads the group history tab's
        ' item.
        TabHistory_LinkToCurrentGroup_Popup(Me.ctxGroupHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the group-history group entry.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentGroup.MenuItem_Click
        TabHistory_LinkToCurrentGroup_Click(Me.ctxGroupHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Group-history company entry. Its popup event is routed to the TabHistory company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(Me.ctxGroupHistory_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the group-history company entry.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentCompany.MenuItem_Click
        ' Receives the same field as the popup handler above.
        TabHistory_LinkToCurrentCompany_Click(Me.ctxGroupHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Group history wires the opportunity entry as well, like contact history.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        TabHistory_LinkToCurrentOpportunity_Popup(Me.ctxGroupHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the group-history opportunity entry. It is routed to the TabHistory
    ''' opportunity click routine.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentOpportunity.MenuItem_Click
        TabHistory_LinkToCurrentOpportunity_Click(Me.ctxGroupHistory_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON GROUP NOTES
    '===============================================================================================================================

    Private Sub ctxGroupNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the same notes routine as on contacts and companies.
        TabNotes_LinkToCurrentContact_Popup(Me.ctxGroupNotes_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the group-notes contact entry. It goes to the TabNotes click routine, with the
    ''' group-notes field.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentContact.MenuItem_Click
        ' Same routine as the contact-notes contact click; the argument is what differs.
        TabNotes_LinkToCurrentContact_Click(Me.ctxGroupNotes_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Group-notes group entry. Its popup event is routed to the TabNotes group popup routine.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentGroup.ContextMenu_Popup
        TabNotes_LinkToCurrentGroup_Popup(Me.ctxGroupNotes_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the group-notes group entry.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentGroup.MenuItem_Click
        TabNotes_LinkToCurrentGroup_Click(Me.ctxGroupNotes_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Group-notes company entry. Its popup event is routed to the TabNotes company popup routine.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentCompany.ContextMenu_Popup
        TabNotes_LinkToCurrentCompany_Popup(Me.ctxGroupNotes_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the group-notes company entry.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentCompany.MenuItem_Click
        TabNotes_LinkToCurrentCompany_Click(Me.ctxGroupNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The parameters are laid out one per line. The event wiring is the same as in the one-line
    ''' handlers.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentOpportunity_ContextMenu_Popup(
                                                ByVal sender As System.Object,
                                                ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        ' The group-notes opportunity field goes to the shared TabNotes opportunity popup routine.
        TabNotes_LinkToCurrentOpportunity_Popup(Me.ctxGroupNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the group-notes opportunity entry.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object,
                                                      ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentOpportunity.MenuItem_Click
        ' Passes the same field as the popup handler above, to the TabNotes opportunity click
        ' routine.
        TabNotes_LinkToCurrentOpportunity_Click(Me.ctxGroupNotes_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON GROUP OPPRTUNITY
    '===============================================================================================================================
    Private Sub ctxGroupOpportunity_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the same opportunity-tab routine as on contacts and companies.
        TabOpportunity_LinkToCurrentContact_Popup(Me.ctxGroupOpportunity_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the group-opportunity-tab contact entry. It goes to the shared TabOpportunity
    ''' click routine.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentContact.MenuItem_Click
        TabOpportunity_LinkToCurrentContact_Click(Me.ctxGroupOpportunity_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Group-opportunity-tab group entry. Its popup event is routed to the TabOpportunity group
    ''' popup routine.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentGroup.ContextMenu_Popup
        TabOpportunity_LinkToCurrentGroup_Popup(Me.ctxGroupOpportunity_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the group-opportunity-tab group entry.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentGroup.MenuItem_Click
        ' Receives the same field as the popup handler above.
        TabOpportunity_LinkToCurrentGroup_Click(Me.ctxGroupOpportunity_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Group-opportunity-tab company entry. Its popup event is routed to the TabOpportunity company
    ''' popup routine.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentCompany.ContextMenu_Popup
        TabOpportunity_LinkToCurrentCompany_Popup(Me.ctxGroupOpportunity_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the group-opportunity-tab company entry. As on the contact opportunity
    ''' tab, three entries are wired here.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentCompany.MenuItem_Click
        TabOpportunity_LinkToCurrentCompany_Click(Me.ctxGroupOpportunity_LinkToCurrentCompany)
    End Sub

    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON GROUP ACTIVITIES
    '===============================================================================================================================
    Private Sub ctxGroupActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the same activities routine as on contacts and companies.
        TabActivities_LinkToCurrentContact_Popup(Me.ctxGroupActivities_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the group-activities contact entry. It goes to the shared TabActivities click
    ''' routine.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentContact.MenuItem_Click
        TabActivities_LinkToCurrentContact_Click(Me.ctxGroupActivities_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Group-activities group entry. Its popup event is routed to the TabActivities group popup
    ''' routine.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(Me.ctxGroupActivities_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the group-activities group entry.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentGroup.MenuItem_Click
        TabActivities_LinkToCurrentGroup_Click(Me.ctxGroupActivities_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Group-activities company entry. Its popup event is routed to the TabActivities company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(Me.ctxGroupActivities_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the group-activities company entry.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(Me.ctxGroupActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The popup for the group-activities opportunity entry uses the same TabActivities popup
    ''' routine as the contact activities tab.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object,
                                                        ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        TabActivities_LinkToCurrentOpportunity_Popup(Me.ctxGroupActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' The click runs the method at the end of this file with the group-activities item. The single
    ''' selected activity is looked up on that item's tab page.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object,
                                                            ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentOpportunity.MenuItem_Click
        ' If the group activities tab has no activity selected, or several, the method returns
        ' with no prompt. With exactly one, it asks before linking.
        TabActivities_LinkToCurrentOpportunity_Click(Me.ctxGroupActivities_LinkToCurrentOpportunity)
    End Sub

    '===============================================================================================================================
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON COMPANY HISTORY
    '  ===============================================================================================================================

    Private Sub ctxCompanyHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the history routine shared with contacts, groups and opportunities.
        TabHistory_LinkToCurrentContact_Popup(Me.ctxCompanyHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the company-history contact entry. It goes to the shared TabHistory click routine.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentContact.MenuItem_Click
        TabHistory_LinkToCurrentContact_Click(Me.ctxCompanyHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Company-history group entry. Its popup event is routed to the TabHistory group popup
    ''' routine.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentGroup.ContextMenu_Popup
        TabHistory_LinkToCurrentGroup_Popup(Me.ctxCompanyHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the company-history group entry.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentGroup.MenuItem_Click
        TabHistory_LinkToCurrentGroup_Click(Me.ctxCompanyHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Company-history company entry. Its popup event is routed to the TabHistory company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(Me.ctxCompanyHistory_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the company-history company entry.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentCompany.MenuItem_Click
        TabHistory_LinkToCurrentCompany_Click(Me.ctxCompanyHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Company history wires the opportunity entry too, giving four entries like contact and group
    ''' history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        TabHistory_LinkToCurrentOpportunity_Popup(Me.ctxCompanyHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the company-history opportunity entry.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentOpportunity.MenuItem_Click
        TabHistory_LinkToCurrentOpportunity_Click(Me.ctxCompanyHistory_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON COMPANY NOTES
    '===============================================================================================================================

    Private Sub ctxCompanyNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the notes routine shared with contacts and groups.
        TabNotes_LinkToCurrentContact_Popup(Me.ctxCompanyNotes_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the company-notes contact entry. It goes to the shared TabNotes click routine.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentContact.MenuItem_Click
        TabNotes_LinkToCurrentContact_Click(Me.ctxCompanyNotes_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Company-notes group entry. Its popup event is routed to the TabNotes group popup routine.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentGroup.ContextMenu_Popup
        TabNotes_LinkToCurrentGroup_Popup(Me.ctxCompanyNotes_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the company-notes group entry.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentGroup.MenuItem_Click
        TabNotes_LinkToCurrentGroup_Click(Me.ctxCompanyNotes_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Company-notes company entry. Its popup event is routed to the TabNotes company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentCompany.ContextMenu_Popup
        TabNotes_LinkToCurrentCompany_Popup(Me.ctxCompanyNotes_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the company-notes company entry.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentCompany.MenuItem_Click
        TabNotes_LinkToCurrentCompany_Click(Me.ctxCompanyNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The company-notes opportunity entry's popup goes to the shared TabNotes opportunity popup
    ''' routine.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        TabNotes_LinkToCurrentOpportunity_Popup(Me.ctxCompanyNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the company-notes opportunity entry.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentOpportunity.MenuItem_Click
        TabNotes_LinkToCurrentOpportunity_Click(Me.ctxCompanyNotes_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON COMPANY OPPRTUNITY
    '===============================================================================================================================
    Private Sub ctxCompanyOpportunity_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the opportunity-tab routine shared with contacts and groups.
        TabOpportunity_LinkToCurrentContact_Popup(Me.ctxCompanyOpportunity_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the company-opportunity-tab contact entry. It goes to the shared TabOpportunity
    ''' click routine.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentContact.MenuItem_Click
        TabOpportunity_LinkToCurrentContact_Click(Me.ctxCompanyOpportunity_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Company-opportunity-tab group entry. Its popup event is routed to the TabOpportunity group
    ''' popup routine.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentGroup.ContextMenu_Popup
        TabOpportunity_LinkToCurrentGroup_Popup(Me.ctxCompanyOpportunity_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the company-opportunity-tab group entry.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentGroup.MenuItem_Click
        TabOpportunity_LinkToCurrentGroup_Click(Me.ctxCompanyOpportunity_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Company-opportunity-tab company entry. Its popup event is routed to the TabOpportunity
    ''' company popup routine.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentCompany.ContextMenu_Popup
        TabOpportunity_LinkToCurrentCompany_Popup(Me.ctxCompanyOpportunity_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the company-opportunity-tab company entry. Three entries are wired here,
    ''' as on the contact and group opportunity tabs.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentCompany.MenuItem_Click
        TabOpportunity_LinkToCurrentCompany_Click(Me.ctxCompanyOpportunity_LinkToCurrentCompany)
    End Sub

    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON COMPANY ACTIVITIES
    '===============================================================================================================================
    Private Sub ctxCompanyActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentContact.ContextMenu_Popup
        ' This routes to the activities routine shared with contacts and groups.
        TabActivities_LinkToCurrentContact_Popup(Me.ctxCompanyActivities_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the company-activities contact entry. It goes to the shared TabActivities click
    ''' routine.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentContact.MenuItem_Click
        TabActivities_LinkToCurrentContact_Click(Me.ctxCompanyActivities_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Company-activities group entry. Its popup event is routed to the TabActivities group popup
    ''' routine.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(Me.ctxCompanyActivities_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the company-activities group entry.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentGroup.MenuItem_Click
        TabActivities_LinkToCurrentGroup_Click(Me.ctxCompanyActivities_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Company-activities company entry. Its popup event is routed to the TabActivities company
    ''' popup routine.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(Me.ctxCompanyActivities_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the company-activities company entry.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(Me.ctxCompanyActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The parameters start at column one. The event wiring is the same as in the other handlers.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentOpportunity_ContextMenu_Popup(
ByVal sender As System.Object,
ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        ' This is the same handler that contact and group activities use, passed this company
        ' item.
        TabActivities_LinkToCurrentOpportunity_Popup(Me.ctxCompanyActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' The click runs the method at the end of this file with the company-activities item. That
    ''' method reads the selection from this item's tab page.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentOpportunity_MenuItem_Click(
ByVal sender As System.Object,
ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentOpportunity.MenuItem_Click
        ' After a Yes, the method adds the open opportunity to the selected activity's current
        ' links and writes the activity back with Update.
        TabActivities_LinkToCurrentOpportunity_Click(Me.ctxCompanyActivities_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON OPPORTUNITY HISTORY
    '===============================================================================================================================
    Private Sub ctxOpportunityHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentContact.ContextMenu_Popup
        ' Opportunity history reuses the same TabHistory routines as contacts, groups and
        ' companies.
        TabHistory_LinkToCurrentContact_Popup(Me.ctxOpportunityHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click for the opportunity-history contact entry. It goes to the shared TabHistory click
    ''' routine.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentContact.MenuItem_Click
        TabHistory_LinkToCurrentContact_Click(Me.ctxOpportunityHistory_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Opportunity-history group entry. Its popup event is routed to the TabHistory group popup
    ''' routine.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentGroup.ContextMenu_Popup
        TabHistory_LinkToCurrentGroup_Popup(Me.ctxOpportunityHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Click handler for the opportunity-history group entry.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentGroup.MenuItem_Click
        TabHistory_LinkToCurrentGroup_Click(Me.ctxOpportunityHistory_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' Opportunity-history company entry. Its popup event is routed to the TabHistory company popup
    ''' routine.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(Me.ctxOpportunityHistory_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Click handler for the opportunity-history company entry.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentCompany.MenuItem_Click
        TabHistory_LinkToCurrentCompany_Click(Me.ctxOpportunityHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The opportunity history tab also wires an opportunity entry, routed to the shared TabHistory
    ''' opportunity popup routine.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As System.Object,
                                                        ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        TabHistory_LinkToCurrentOpportunity_Popup(Me.ctxOpportunityHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click handler for the opportunity-history opportunity entry.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As System.Object,
                                    ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentOpportunity.MenuItem_Click
        ' Passes the same field as the popup handler above, to the TabHistory opportunity click
        ' routine.
        TabHistory_LinkToCurrentOpportunity_Click(Me.ctxOpportunityHistory_LinkToCurrentOpportunity)
    End Sub
    '===============================================================================================================================
    '  CONTEXT MENU DEFINITIONS ON OPPORTUNITY NOTES
    '===============================================================================================================================

    Private Sub ctxOpportunityNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentContact.ContextMenu_Popup
        ' Opportunity notes reuse the shared TabNotes routine.
        TabNotes_LinkToCurrentContact_Popup(Me.ctxOpportunityNotes_LinkToCurrentContact)
    End Sub
    '===============================================================================================================================

#Region "Activities - Link To Current..."

    ''' <summary>
    ''' Links the one selected activity on the current tab to the opportunity that is open now. It
    ''' runs only after the user confirms. Every guard that fails returns quietly, with no message.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentOpportunity_Click(
                                                ByVal ctxMenuItem As ActContextMenuItem)
        ' Every step from reading the tab page to Update runs inside this Try. An exception at any
        ' step jumps to the Catch, and the steps after it do not run. For example, if Update
        ' throws, the opportunities already set on the activity in memory are not written back by
        ' this method.
        Try
            Dim iActivitiesSelected As Integer = 0
            ' The tab page comes from the menu item that was clicked. If the item sits on no tab
            ' page, the method does nothing.
            Dim oCurrentTabPage As Object = ctxMenuItem.TabPage

            ' The guards nest, so the prompt appears only when five checks pass: a tab page, a
            ' non-Nothing array, a length of one, a non-Nothing element and an open opportunity.
            If Not (oCurrentTabPage Is Nothing) Then
                ' The tab page is late-bound, so the selection is fetched by method name. If the
                ' result is not an Activity array, TryCast gives Nothing and the guard below ends
                ' the method.
                Dim oActivities As Act.Framework.Activities.Activity() =
                    TryCast(Reflect.InvokeMethod(oCurrentTabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                ' The call can return an empty array rather than Nothing. This test lets an empty
                ' array through, and the Length test below is what stops it.
                If Not (oActivities Is Nothing) Then
                    ' Exactly one activity must be selected. With none or with several, nothing is
                    ' linked and no prompt appears.
                    If oActivities.Length = 1 Then

                        ' A one-element array can still hold Nothing. Without this check,
                        ' GetOpportunities below would throw, and the Catch would show an error
                        ' box instead of the method returning quietly.
                        If Not (oActivities(0) Is Nothing) Then
                            ' Without an open opportunity there is nothing to link to, so no
                            ' question is asked.
                            If Not (Me.oActApp.ApplicationState.CurrentOpportunity Is Nothing) Then

                                ' The question is filled with the item kind and the current
                                ' opportunity's name. Any answer other than Yes leaves the
                                ' activity untouched.
                                If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentOpportunity.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then

                                    ' The status form is prepared here because addOpportunity
                                    ' receives it below.
                                    Dim frm As StatusForm1
                                    ' The status form is created only after the Yes answer, so
                                    ' none is built when a guard fails or the user answers No.
                                    frm = New StatusForm1
                                    ' The labels and icon are set before the form is handed to
                                    ' addOpportunity. That call therefore receives a form whose
                                    ' texts are already filled in.
                                    frm.lblTitle.Text = "ACTPlus"
                                    ' The wording of the first line comes from the resource
                                    ' string, not from this code.
                                    frm.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                                    ' The second label is set to String.Empty, so it shows no text
                                    ' when the form is handed over.
                                    frm.lblInfo2.Text = String.Empty
                                    frm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                    ' Despite its name, oCompanyList holds opportunities. It is
                                    ' built with the application object, the same one whose
                                    ' CurrentOpportunity is read here.
                                    Dim oCompanyList As New DalraRel.SybeVel5.Plugin.Entity.ActOpportunityList(Me.oActApp)
                                    ' The list starts from the opportunities the activity already
                                    ' has. SetOpportunities below then gets back the old links
                                    ' plus the new one, not just the new one.
                                    oCompanyList.loadByOpportunityList(oActivities(0).GetOpportunities)

                                    ' Worked example: an activity already linked to two
                                    ' opportunities gives a list of two after the load. Adding the
                                    ' open opportunity makes three, and SetOpportunities then
                                    ' receives those three.
                                    oCompanyList.addOpportunity(frm, Me.oActApp.ApplicationState.CurrentOpportunity)

                                    ' The activity's opportunities are replaced by the combined
                                    ' list, so the order of load, add, then set matters.
                                    oActivities(0).SetOpportunities(oCompanyList.List)
                                    ' The change is held only in memory until Update writes the
                                    ' activity back.
                                    oActivities(0).Update()

                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure is caught here and shown with the full exception text, including a
            ' failure in the reflection call, the list handling or Update. The method does not
            ' rethrow, so the menu stays usable.
            MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentOpportunity_Click()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

End Class
End Namespace
