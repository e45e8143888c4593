' Routes the right-click menu items of the contact, group, company and opportunity list tabs to
' shared TabOpportunity_, TabActivities_, TabHistory_ and TabNotes_ handlers, and implements the
' "link to selected opportunity" menu logic for history and notes records. Each
' ContextMenu_Popup/MenuItem_Click pair passes its own ActContextMenuItem to a shared routine, so
' one routine serves the same tab under every view and reads all state from the item it is given.
' The later routines take two menu items: one whose striker holds the selected history or note,
' and one whose OpportunityStriker holds the selected opportunity. The popup routines set the
' item's Text and Enabled and then call the menu's ItemsChanged by name, and the click routine
' writes the new opportunity link back to the record. With Option Strict Off, late binding and
' implicit narrowing conversions are allowed anywhere in this partial file.
Option Strict Off
Option Explicit On
Imports Act

Namespace ActPlus
Partial Public Class ActPlusClass

#Region "List Context Menus"
    ''' <summary>
    ''' The contact opportunity "link to current contact" item has only a click handler in this
    ''' file. Like every handler below, it ignores sender and e and passes the menu item field
    ''' itself, so the shared routine sees the item's properties directly rather than through a cast
    ''' of sender.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentContact.MenuItem_Click
        TabOpportunity_LinkToCurrentContact_Click(ctxContactOpportunity_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' The popup routine for an item gets the same ActContextMenuItem object as its click routine,
    ''' so any selection state the shared code reads while the menu opens is read from the same
    ''' source when the item is chosen.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentGroup.ContextMenu_Popup
        TabOpportunity_LinkToCurrentGroup_Popup(ctxContactOpportunity_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Contact, group and company opportunity menus all use the same TabOpportunity_ routines, so a
    ''' change to one of those routines changes the behaviour of all three views at once.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentGroup.MenuItem_Click
        TabOpportunity_LinkToCurrentGroup_Click(ctxContactOpportunity_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Opportunity-list menus in this file offer three link targets (current contact, group and
    ''' company); the activities, history and notes menus below also offer a current-opportunity
    ''' target.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentCompany.ContextMenu_Popup
        TabOpportunity_LinkToCurrentCompany_Popup(ctxContactOpportunity_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click counterpart of the popup above; it relies on the same
    ''' ctxContactOpportunity_LinkToCurrentCompany field, so both handlers must keep naming the same
    ''' item.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentCompany.MenuItem_Click
        TabOpportunity_LinkToCurrentCompany_Click(ctxContactOpportunity_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Contact activities menu: four Popup/Click pairs (contact, group, company, opportunity), all
    ''' routed to the TabActivities_ routines that the group, company and opportunity activities
    ''' menus also use.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentContact.ContextMenu_Popup
        TabActivities_LinkToCurrentContact_Popup(ctxContactActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' The Handles clause binds this method to the MenuItem_Click event of the WithEvents field; if
    ''' the field is reassigned, the handler follows the new instance.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentContact.MenuItem_Click
        TabActivities_LinkToCurrentContact_Click(ctxContactActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup routine for the group target of the contact activities list; the matching click
    ''' follows directly below and passes the same field.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(ctxContactActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Activities "link to current group" click, shared with the group, company and opportunity
    ''' activities menus.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentGroup.MenuItem_Click
        TabActivities_LinkToCurrentGroup_Click(ctxContactActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target; like every popup handler here, it has no logic of its own
    ''' beyond forwarding the item.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(ctxContactActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Activities "link to current company" click, delegated to the shared routine with this view's
    ''' menu item.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(ctxContactActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' The opportunity target exists for activities, history and notes menus, but not for the
    ''' opportunity list menus in this file.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        TabActivities_LinkToCurrentOpportunity_Popup(ctxContactActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click counterpart for the opportunity target of the contact activities menu.
    ''' </summary>
    Private Sub ctxContactActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToCurrentOpportunity.MenuItem_Click
        TabActivities_LinkToCurrentOpportunity_Click(ctxContactActivities_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Group history menu: four Popup/Click pairs feeding the TabHistory_ routines, which the
    ''' company and opportunity history menus below share.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentContact.ContextMenu_Popup
        TabHistory_LinkToCurrentContact_Popup(ctxGroupHistory_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Passing ctxGroupHistory_LinkToCurrentContact lets the shared history routine reach the
    ''' striker of the group view's history list through that item.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentContact.MenuItem_Click
        TabHistory_LinkToCurrentContact_Click(ctxGroupHistory_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of the group history menu, routed through the same routine as the
    ''' other history menus.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentGroup.ContextMenu_Popup
        TabHistory_LinkToCurrentGroup_Popup(ctxGroupHistory_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target; the shared routine cannot tell which view called it except
    ''' through the item passed in.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentGroup.MenuItem_Click
        TabHistory_LinkToCurrentGroup_Click(ctxGroupHistory_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Company target popup for group history items.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(ctxGroupHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Company target click for group history items.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentCompany.MenuItem_Click
        TabHistory_LinkToCurrentCompany_Click(ctxGroupHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Opportunity target popup for group history items; compare
    ''' TabHistory_LinkToSelectedOpportunity_Popup further down, which also takes a second item for
    ''' the opportunity selection.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        TabHistory_LinkToCurrentOpportunity_Popup(ctxGroupHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Opportunity target click for group history items.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToCurrentOpportunity.MenuItem_Click
        TabHistory_LinkToCurrentOpportunity_Click(ctxGroupHistory_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Group notes menu: four Popup/Click pairs routed to the TabNotes_ routines, shared with the
    ''' company and opportunity notes menus.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentContact.ContextMenu_Popup
        TabNotes_LinkToCurrentContact_Popup(ctxGroupNotes_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of group notes, passing its own menu item.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentContact.MenuItem_Click
        TabNotes_LinkToCurrentContact_Click(ctxGroupNotes_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of group notes.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentGroup.ContextMenu_Popup
        TabNotes_LinkToCurrentGroup_Popup(ctxGroupNotes_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of group notes.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentGroup.MenuItem_Click
        TabNotes_LinkToCurrentGroup_Click(ctxGroupNotes_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of group notes.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentCompany.ContextMenu_Popup
        TabNotes_LinkToCurrentCompany_Popup(ctxGroupNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of group notes.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentCompany.MenuItem_Click
        TabNotes_LinkToCurrentCompany_Click(ctxGroupNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of group notes.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        TabNotes_LinkToCurrentOpportunity_Popup(ctxGroupNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of group notes.
    ''' </summary>
    Private Sub ctxGroupNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToCurrentOpportunity.MenuItem_Click
        TabNotes_LinkToCurrentOpportunity_Click(ctxGroupNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Group opportunity menu: three Popup/Click pairs using the same TabOpportunity_ routines as
    ''' the contact and company opportunity menus.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentContact.ContextMenu_Popup
        TabOpportunity_LinkToCurrentContact_Popup(ctxGroupOpportunity_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of the group opportunity list.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentContact.MenuItem_Click
        TabOpportunity_LinkToCurrentContact_Click(ctxGroupOpportunity_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of the group opportunity list.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentGroup.ContextMenu_Popup
        TabOpportunity_LinkToCurrentGroup_Popup(ctxGroupOpportunity_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of the group opportunity list.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentGroup.MenuItem_Click
        TabOpportunity_LinkToCurrentGroup_Click(ctxGroupOpportunity_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of the group opportunity list.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentCompany.ContextMenu_Popup
        TabOpportunity_LinkToCurrentCompany_Popup(ctxGroupOpportunity_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of the group opportunity list.
    ''' </summary>
    Private Sub ctxGroupOpportunity_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_LinkToCurrentCompany.MenuItem_Click
        TabOpportunity_LinkToCurrentCompany_Click(ctxGroupOpportunity_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Group activities menu: same four targets and same TabActivities_ routines as the contact
    ''' activities menu above.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentContact.ContextMenu_Popup
        TabActivities_LinkToCurrentContact_Popup(ctxGroupActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentContact.MenuItem_Click
        TabActivities_LinkToCurrentContact_Click(ctxGroupActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(ctxGroupActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentGroup.MenuItem_Click
        TabActivities_LinkToCurrentGroup_Click(ctxGroupActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(ctxGroupActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(ctxGroupActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        TabActivities_LinkToCurrentOpportunity_Popup(ctxGroupActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of group activities.
    ''' </summary>
    Private Sub ctxGroupActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToCurrentOpportunity.MenuItem_Click
        TabActivities_LinkToCurrentOpportunity_Click(ctxGroupActivities_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Company history menu: four Popup/Click pairs into the TabHistory_ routines, identical in
    ''' shape to the group history block.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentContact.ContextMenu_Popup
        TabHistory_LinkToCurrentContact_Popup(ctxCompanyHistory_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentContact.MenuItem_Click
        TabHistory_LinkToCurrentContact_Click(ctxCompanyHistory_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentGroup.ContextMenu_Popup
        TabHistory_LinkToCurrentGroup_Popup(ctxCompanyHistory_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentGroup.MenuItem_Click
        TabHistory_LinkToCurrentGroup_Click(ctxCompanyHistory_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(ctxCompanyHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentCompany.MenuItem_Click
        TabHistory_LinkToCurrentCompany_Click(ctxCompanyHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        TabHistory_LinkToCurrentOpportunity_Popup(ctxCompanyHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of company history.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToCurrentOpportunity.MenuItem_Click
        TabHistory_LinkToCurrentOpportunity_Click(ctxCompanyHistory_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Company notes menu: four Popup/Click pairs into the shared TabNotes_ routines.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentContact.ContextMenu_Popup
        TabNotes_LinkToCurrentContact_Popup(ctxCompanyNotes_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentContact.MenuItem_Click
        TabNotes_LinkToCurrentContact_Click(ctxCompanyNotes_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentGroup.ContextMenu_Popup
        TabNotes_LinkToCurrentGroup_Popup(ctxCompanyNotes_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentGroup.MenuItem_Click
        TabNotes_LinkToCurrentGroup_Click(ctxCompanyNotes_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentCompany.ContextMenu_Popup
        TabNotes_LinkToCurrentCompany_Popup(ctxCompanyNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentCompany.MenuItem_Click
        TabNotes_LinkToCurrentCompany_Click(ctxCompanyNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        TabNotes_LinkToCurrentOpportunity_Popup(ctxCompanyNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of company notes.
    ''' </summary>
    Private Sub ctxCompanyNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToCurrentOpportunity.MenuItem_Click
        TabNotes_LinkToCurrentOpportunity_Click(ctxCompanyNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Company opportunity menu: three Popup/Click pairs (contact, group, company) into the
    ''' TabOpportunity_ routines.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentContact.ContextMenu_Popup
        TabOpportunity_LinkToCurrentContact_Popup(ctxCompanyOpportunity_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of the company opportunity list.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentContact.MenuItem_Click
        TabOpportunity_LinkToCurrentContact_Click(ctxCompanyOpportunity_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of the company opportunity list.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentGroup.ContextMenu_Popup
        TabOpportunity_LinkToCurrentGroup_Popup(ctxCompanyOpportunity_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of the company opportunity list.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentGroup.MenuItem_Click
        TabOpportunity_LinkToCurrentGroup_Click(ctxCompanyOpportunity_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of the company opportunity list.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentCompany.ContextMenu_Popup
        TabOpportunity_LinkToCurrentCompany_Popup(ctxCompanyOpportunity_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of the company opportunity list.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_LinkToCurrentCompany.MenuItem_Click
        TabOpportunity_LinkToCurrentCompany_Click(ctxCompanyOpportunity_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Company activities menu: four Popup/Click pairs into the TabActivities_ routines.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentContact.ContextMenu_Popup
        TabActivities_LinkToCurrentContact_Popup(ctxCompanyActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentContact.MenuItem_Click
        TabActivities_LinkToCurrentContact_Click(ctxCompanyActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(ctxCompanyActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentGroup.MenuItem_Click
        TabActivities_LinkToCurrentGroup_Click(ctxCompanyActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(ctxCompanyActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(ctxCompanyActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        TabActivities_LinkToCurrentOpportunity_Popup(ctxCompanyActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of company activities.
    ''' </summary>
    Private Sub ctxCompanyActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToCurrentOpportunity.MenuItem_Click
        TabActivities_LinkToCurrentOpportunity_Click(ctxCompanyActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Opportunity history menu: four Popup/Click pairs into the TabHistory_ routines, so histories
    ''' shown under an opportunity use the same link logic as those under a group or company.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentContact.ContextMenu_Popup
        TabHistory_LinkToCurrentContact_Popup(ctxOpportunityHistory_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentContact.MenuItem_Click
        TabHistory_LinkToCurrentContact_Click(ctxOpportunityHistory_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentGroup.ContextMenu_Popup
        TabHistory_LinkToCurrentGroup_Popup(ctxOpportunityHistory_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentGroup.MenuItem_Click
        TabHistory_LinkToCurrentGroup_Click(ctxOpportunityHistory_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentCompany.ContextMenu_Popup
        TabHistory_LinkToCurrentCompany_Popup(ctxOpportunityHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentCompany.MenuItem_Click
        TabHistory_LinkToCurrentCompany_Click(ctxOpportunityHistory_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        TabHistory_LinkToCurrentOpportunity_Popup(ctxOpportunityHistory_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of opportunity history.
    ''' </summary>
    Private Sub ctxOpportunityHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_LinkToCurrentOpportunity.MenuItem_Click
        TabHistory_LinkToCurrentOpportunity_Click(ctxOpportunityHistory_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Opportunity notes menu: four Popup/Click pairs into the shared TabNotes_ routines.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentContact.ContextMenu_Popup
        TabNotes_LinkToCurrentContact_Popup(ctxOpportunityNotes_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentContact.MenuItem_Click
        TabNotes_LinkToCurrentContact_Click(ctxOpportunityNotes_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentGroup.ContextMenu_Popup
        TabNotes_LinkToCurrentGroup_Popup(ctxOpportunityNotes_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentGroup.MenuItem_Click
        TabNotes_LinkToCurrentGroup_Click(ctxOpportunityNotes_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentCompany.ContextMenu_Popup
        TabNotes_LinkToCurrentCompany_Popup(ctxOpportunityNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentCompany.MenuItem_Click
        TabNotes_LinkToCurrentCompany_Click(ctxOpportunityNotes_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        TabNotes_LinkToCurrentOpportunity_Popup(ctxOpportunityNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of opportunity notes.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentOpportunity.MenuItem_Click
        TabNotes_LinkToCurrentOpportunity_Click(ctxOpportunityNotes_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Opportunity activities menu: four Popup/Click pairs into the TabActivities_ routines, the
    ''' last routing block in this file.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentContact.ContextMenu_Popup
        TabActivities_LinkToCurrentContact_Popup(ctxOpportunityActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Click for the contact target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentContact.MenuItem_Click
        TabActivities_LinkToCurrentContact_Click(ctxOpportunityActivities_LinkToCurrentContact)
    End Sub
    ''' <summary>
    ''' Popup for the group target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentGroup.ContextMenu_Popup
        TabActivities_LinkToCurrentGroup_Popup(ctxOpportunityActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Click for the group target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentGroup.MenuItem_Click
        TabActivities_LinkToCurrentGroup_Click(ctxOpportunityActivities_LinkToCurrentGroup)
    End Sub
    ''' <summary>
    ''' Popup for the company target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentCompany.ContextMenu_Popup
        TabActivities_LinkToCurrentCompany_Popup(ctxOpportunityActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Click for the company target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentCompany.MenuItem_Click
        TabActivities_LinkToCurrentCompany_Click(ctxOpportunityActivities_LinkToCurrentCompany)
    End Sub
    ''' <summary>
    ''' Popup for the opportunity target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentOpportunity.ContextMenu_Popup
        TabActivities_LinkToCurrentOpportunity_Popup(ctxOpportunityActivities_LinkToCurrentOpportunity)
    End Sub
    ''' <summary>
    ''' Click for the opportunity target of opportunity activities.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentOpportunity.MenuItem_Click
        TabActivities_LinkToCurrentOpportunity_Click(ctxOpportunityActivities_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Prepares the "link to selected opportunity" item for a history list. ctxMenuItem supplies
    ''' the menu item and the history selection, and ctxSelectedOpportunity supplies only the
    ''' opportunity selection, so the two selections can come from different lists.
    ''' </summary>
    Public Sub TabHistory_LinkToSelectedOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As MenuItems.ActContextMenuItem)
        Try
            ' With no MenuItem there is no Text or Enabled to set, so the method returns early. A
            ' Nothing ctxMenuItem itself throws here and ends up in the Catch.
            If ctxMenuItem.MenuItem Is Nothing Then
                Exit Sub
            End If

            ' ok starts False and oppName starts Nothing, so any failed check below leaves the
            ' item disabled with the generic caption.
            Dim ok As Boolean = False
            Dim oppName As String = Nothing
            ' Without a history striker, the item is shown disabled with the generic text rather
            ' than hidden.
            If Not ctxMenuItem.HistoryStriker Is Nothing Then
                ' AndAlso short-circuits in order: the striker is tested for Nothing before
                ' SelectedOpportunities is read, and Length before index 0. Example: two selected
                ' histories stop the chain at the first test, giving ok False and oppName Nothing.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso _
                        Not ctxSelectedOpportunity.OpportunityStriker Is Nothing AndAlso _
                        ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
                        Not ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) Is Nothing Then
                    ' The name is captured before the duplicate check, so an opportunity that is
                    ' already linked still appears in the caption while the item is disabled.
                    oppName = ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name
                    ' A history with no OpportunityList has no links yet, so any single selected
                    ' opportunity can be linked.
                    If ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing Then
                        ok = True
                    Else
                        ' Contains on the history's existing list decides duplicates. If the
                        ' selected opportunity is already there, ok stays False and the item is
                        ' greyed out.
                        If Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Contains(ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0)) Then
                            ok = True
                        End If
                    End If
                End If
            End If
            ' IsNullOrEmpty covers both "no valid selection" and an opportunity whose Name is
            ' empty; both use the plain resource caption.
            If String.IsNullOrEmpty(oppName) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToSelectedOpportunity
            Else
                ' oppName is the only format argument, so the WithInfo resource text places it at
                ' {0}.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToSelectedOpportunityWithInfo, oppName)
            End If
            ' Enabled is written on every path that reaches this line, so a state left by an
            ' earlier popup never carries over.
            ctxMenuItem.MenuItem.Enabled = ok
            ' ItemsChanged is called by name through Reflect after Text and Enabled change,
            ' passing 0 as its single argument. A renamed or missing method therefore fails only
            ' at run time, inside this Try.
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", {0}, False)
        Catch ex As Exception
            ' Every exception, including those from Nothing arguments or strikers, is shown
            ' through MSGlobal.ErrorMsgBox and not passed back to the event source.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Performs the link chosen from the history menu: after the same selection checks as the popup
    ''' and a Yes/No confirmation, it appends the selected opportunity to the single selected
    ''' history's OpportunityList and saves the history.
    ''' </summary>
    Public Sub TabHistory_LinkToSelectedOpportunity_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As MenuItems.ActContextMenuItem)
        Try
            ' This guard tests HistoryStriker, not MenuItem, because the click works only on the
            ' history selection and the menu item's text is not touched.
            If ctxMenuItem.HistoryStriker Is Nothing Then
                Exit Sub
            End If

            If Not ctxMenuItem.HistoryStriker Is Nothing Then
                ' The selection tests match the popup, but the Contains check is not repeated
                ' here. MsgBox is last in the AndAlso chain, so the question appears only when
                ' exactly one history and one opportunity are selected. {0} is the History
                ' resource and {1} is the opportunity name. Any answer but Yes leaves the record
                ' unchanged.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso _
                        Not ctxSelectedOpportunity.OpportunityStriker Is Nothing AndAlso _
                        ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
                        Not ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) Is Nothing AndAlso _
                        MsgBox(String.Format(ResACTPlus.QuestionLinkToSelectedOpportunity, ResSybeVel.History, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToSelectedOpportunity) = MsgBoxResult.Yes Then

                    ' A fresh status form is built and its labels and icon are set before it is
                    ' handed to addOpportunity below.
                    Dim myStatusForm As New StatusForm1
                    myStatusForm.lblTitle.Text = "ACTPlus"
                    myStatusForm.lblInfo1.Text = ResACTPlus.LinkToSelectedOpportunity
                    myStatusForm.lblInfo2.Text = String.Empty
                    myStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' The list wrapper is bound to the class-level oActApp, so this routine
                    ' depends on that field being set before any menu click.
                    Dim opportunityList As New Entity.ActOpportunityList(oActApp)
                    ' The wrapper is loaded from the history's current OpportunityList, which can
                    ' be Nothing when nothing is linked yet; the popup treats that case as
                    ' linkable.
                    opportunityList.loadByOpportunityList(ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList)
                    ' Only SelectedOpportunities(0) is added; the earlier Length = 1 test makes
                    ' that the whole selection.
                    opportunityList.addOpportunity(myStatusForm, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0))
                    ' The combined list is assigned back before Update is called, so the save
                    ' writes the new links; reversing the two lines would persist the old list.
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList = opportunityList.List
                    ' Update runs on the same history object the popup inspected, so the next
                    ' popup's Contains check sees the new link.
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                End If
            End If
        Catch ex As Exception
            ' Failures from the dialog, the list wrapper or Update are reported through
            ' MSGlobal.ErrorMsgBox; the history may already be modified in memory if Update is
            ' what threw.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Notes counterpart of the history popup: the same two-item signature and checks, but the
    ''' selection comes from NotesStriker.SelectedNotes.
    ''' </summary>
    Public Sub TabNotes_LinkToSelectedOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As MenuItems.ActContextMenuItem)
        Try
            ' Returns early without a MenuItem to update; as in the history version, a Nothing
            ' ctxMenuItem raises an exception that the Catch handles.
            If ctxMenuItem.MenuItem Is Nothing Then
                Exit Sub
            End If

            ' Both defaults mean "disabled, generic caption" until every condition below holds.
            Dim ok As Boolean = False
            Dim oppName As String = Nothing
            ' If this item has no notes striker, the popup still runs through the caption and
            ' Enabled lines with the defaults.
            If Not ctxMenuItem.NotesStriker Is Nothing Then
                ' Exactly one note and exactly one non-Nothing opportunity are needed. Example:
                ' one note selected but no opportunity striker stops the chain at the second test.
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso _
                        Not ctxSelectedOpportunity.OpportunityStriker Is Nothing AndAlso _
                        ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
                        Not ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) Is Nothing Then
                    ' Read before the link test, so the caption names the opportunity even when it
                    ' is already linked to the note.
                    oppName = ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name
                    ' A note with no OpportunityList is treated as having no links, which enables
                    ' the item.
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList Is Nothing Then
                        ok = True
                    Else
                        ' An opportunity already in the note's list leaves ok False, so the same
                        ' link is not offered again.
                        If Not ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList.Contains(ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0)) Then
                            ok = True
                        End If
                    End If
                End If
            End If
            ' An empty or missing name falls back to the generic caption, the same rule as for
            ' histories.
            If String.IsNullOrEmpty(oppName) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToSelectedOpportunity
            Else
                ' The WithInfo text receives the opportunity name as its only format argument.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToSelectedOpportunityWithInfo, oppName)
            End If
            ' Enabled is set on each pass so it always reflects the current selection.
            ctxMenuItem.MenuItem.Enabled = ok
            ' The menu is told by reflection, under the method name ItemsChanged with argument 0,
            ' that its items changed.
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", {0}, False)
        Catch ex As Exception
            ' Errors are reported to the user through MSGlobal.ErrorMsgBox, matching the other
            ' handlers in this region.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
