' Adds "go to company" and "go to opportunity" context-menu entries for the activities tab, and
' wires the context-menu items of many views to the routines that serve them. Each Popup routine
' runs just before its menu shows: it gets the tab page from the menu item, calls
' GetSelectedActivities on it by name, and requires exactly one selected activity. It then puts
' that activity's linked-record count in the caption and enables the item only when the count is
' above zero. Each Click routine repeats the same lookup instead of relying on anything Popup
' stored, and opens the list when it is non-empty. The handlers below forward the
' ContextMenu_Popup and MenuItem_Click events of each ctx field to these routines, so one routine
' can serve the same tab kind on contact, group, company and opportunity views.
Imports Act.Shared
Imports Act.Framework
Imports Act.UI
Imports Act.UI.Core
Imports Act.Shared.Collections
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.Activities
Imports Act.UI.Activities.Views
Imports Act.UI.Opportunities.Views

Imports DalraRel.SybeVel6.Plugin.Menus
Imports DalraRel.SybeVel6.Plugin.MenuItems

Namespace ActPlus
  Partial Public Class ActPlusClass
    Implements IPlugin
    Implements IHasErrorManager

#Region "   Tab Activities Context Menus"

#Region "       Company"
    ''' <summary>
    ''' Before the menu shows, sets the company item's caption to the number of companies linked to
    ''' the single selected activity and enables it only when there is at least one. For example,
    ''' one selected activity linked to 2 companies gives a caption formatted with 2 and an enabled
    ''' item. Two selected activities, or none, leave the count at 0 and disable the item.
    ''' </summary>
    Public Sub TabActivities_GotoCompany_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
      Try
        ' Without a MenuItem there is nothing to relabel, so the routine leaves before any lookup;
        ' the Text and Enabled assignments further down would otherwise fail on Nothing.
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

        Dim tab As Object
        Dim comp As CompanyList
        Dim actList As Activity()
        Dim act As Activity
        Dim companyCount As Integer
        ' Becomes the item's Enabled state; it starts False so that any step that finds nothing
        ' leaves the entry disabled.
        Dim result As Boolean = False

        ' Starting at zero means every failed step still yields a caption that reads 0 rather than
        ' an unformatted string.
        companyCount = 0
        ' The tab page is held as Object and reached only through the reflective call below, so
        ' any page type that has a GetSelectedActivities method works here.
        tab = ctxMenuItem.TabPage

        If Not (tab Is Nothing) Then
          ' GetSelectedActivities is invoked by its name string with no arguments; TryCast turns a
          ' return value that is not an Activity array into Nothing, which the next check treats
          ' as "no selection".
          actList = TryCast(Reflect.InvokeMethod(tab, "GetSelectedActivities", Nothing, False), Activity())

          ' Exactly one non-null selected activity is required; with zero or several selected the
          ' count stays 0. AndAlso short-circuits, so Length is never read on Nothing and element
          ' 0 is never read from an empty array.
          If Not (actList Is Nothing) AndAlso actList.Length = 1 AndAlso Not (actList(0) Is Nothing) Then
            act = actList(0)
            ' The activity's linked companies; the result is tested for Nothing before Count is
            ' read.
            comp = act.GetCompanies

            If Not (comp Is Nothing) Then
              companyCount = comp.Count
              ' An empty company list keeps result False, so the caption shows 0 and the item is
              ' greyed out.
              If companyCount > 0 Then
                result = True
              End If
            End If
          End If
        End If

        ' The caption is rewritten on every path past the guard, including failed lookups, so a
        ' count from an earlier popup never lingers. The resource string receives the count as its
        ' first format argument.
        ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, companyCount)
        ctxMenuItem.MenuItem.Enabled = result
      Catch ex As Exception
        ' Errors from the reflective call or the framework are shown in a message box instead of
        ' reaching the host's menu code. If the throw happens before the caption is set, the item
        ' keeps its previous text and state.
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub
    ''' <summary>
    ''' On click, repeats the popup's lookup from scratch and opens the company list only when the
    ''' single selected activity has at least one company. The MenuItem is never touched here, so
    ''' this routine has no guard on it.
    ''' </summary>
    Public Sub TabActivities_GotoCompany_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
      Try
        Dim tab As Object
        Dim comp As CompanyList
        Dim actList As Activity()
        Dim act As Activity
        ' Used only for the greater-than-zero test; the click does not display the count.
        Dim companyCount As Integer

        companyCount = 0
        tab = ctxMenuItem.TabPage

        If Not (tab Is Nothing) Then
          ' This is the same reflective call as in the popup, so the selection is read at click
          ' time. A selection that changed after the menu opened is what counts.
          actList = TryCast(Reflect.InvokeMethod(tab, "GetSelectedActivities", Nothing, False), Activity())

          ' With several activities selected the click does nothing and gives no message. The
          ' popup normally disables the item in that case anyway.
          If Not (actList Is Nothing) AndAlso actList.Length = 1 AndAlso Not (actList(0) Is Nothing) Then
            act = actList(0)
            comp = act.GetCompanies

            If Not (comp Is Nothing) Then
              companyCount = comp.Count
              If companyCount > 0 Then
                ' Passes the class field oActApp together with the activity's own company list to
                ' ActGlobal.showCompanyList.
                ActGlobal.showCompanyList(oActApp, comp)
              End If
            End If
          End If
        End If
      Catch ex As Exception
        ' Same handling as the popup: errors are reported through MSGlobal.ErrorMsgBox and not
        ' rethrown.
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub
#End Region

#Region "       Opportunity"
    ''' <summary>
    ''' Opportunity counterpart of the company popup, using GetOpportunities on the single selected
    ''' activity. For example, an activity linked to 3 opportunities gives a caption formatted with
    ''' 3 and an enabled item; an activity with none gives 0 and a disabled item.
    ''' </summary>
    Public Sub TabActivities_GotoOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
      Try
        ' Exits before the lookup when there is no menu item to update, for the same reason as the
        ' company popup.
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

        Dim tab As Object
        Dim opp As OpportunityList
        Dim actList As Activity()
        Dim act As Activity
        Dim opportunityCount As Integer
        ' Stays False unless every step below succeeds and finds at least one opportunity.
        Dim result As Boolean = False

        opportunityCount = 0
        ' Same late-bound tab page as the company routines; its type is not checked here.
        tab = ctxMenuItem.TabPage

        If Not (tab Is Nothing) Then
          ' TryCast leaves actList as Nothing when the method returns something other than an
          ' Activity array, and the count then stays 0.
          actList = TryCast(Reflect.InvokeMethod(tab, "GetSelectedActivities", Nothing, False), Activity())

          ' Only a selection of exactly one activity is counted; the short-circuit order protects
          ' the Length and index reads.
          If Not (actList Is Nothing) AndAlso actList.Length = 1 AndAlso Not (actList(0) Is Nothing) Then
            act = actList(0)
            ' The opportunities linked to the chosen activity, possibly Nothing.
            opp = act.GetOpportunities

            If Not (opp Is Nothing) Then
              opportunityCount = opp.Count
              ' Enabling depends only on the count being positive; an empty list is treated the
              ' same as a failed lookup.
              If opportunityCount > 0 Then
                result = True
              End If
            End If
          End If
        End If

        ' Written on every path past the guard, so the caption always reflects the current
        ' selection, with 0 when nothing qualifies.
        ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, opportunityCount)
        ctxMenuItem.MenuItem.Enabled = result
      Catch ex As Exception
        ' Any exception ends the update and is shown to the user; the menu item may then keep its
        ' previous caption and state.
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub
    ''' <summary>
    ''' Recomputes the opportunity list at click time rather than trusting the popup's enabled
    ''' state, and opens it through ActGlobal.showOpportunityList only when it has at least one
    ''' entry.
    ''' </summary>
    Public Sub TabActivities_GotoOpportunity_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
      Try
        Dim tab As Object
        Dim opp As OpportunityList
        Dim actList As Activity()
        Dim act As Activity
        Dim opportunityCount As Integer

        opportunityCount = 0
        tab = ctxMenuItem.TabPage

        If Not (tab Is Nothing) Then
          ' Reads the current selection again through the same reflective call used by the popup.
          actList = TryCast(Reflect.InvokeMethod(tab, "GetSelectedActivities", Nothing, False), Activity())

          ' Zero or multiple selected activities make the click a silent no-op.
          If Not (actList Is Nothing) AndAlso actList.Length = 1 AndAlso Not (actList(0) Is Nothing) Then
            act = actList(0)
            opp = act.GetOpportunities

            If Not (opp Is Nothing) Then
              opportunityCount = opp.Count
              If opportunityCount > 0 Then
                ' The class field oActApp and the activity's opportunity list are handed to the
                ' display routine; the list is not filtered or copied here.
                ActGlobal.showOpportunityList(oActApp, opp)
              End If
            End If
          End If
        End If
      Catch ex As Exception
        ' Errors from the lookup or from opening the list are reported and swallowed.
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub
#End Region

#End Region

#Region "   Event Handles"

#Region "       Opportunity List"

    ''' <summary>
    ''' The Handles clause requires ctxOpportunityList_GotoContact to be a WithEvents field of this
    ''' class. The sender and event args are ignored, and the field itself is passed on so the
    ''' routine can reach its MenuItem and other members.
    ''' </summary>
    Private Sub ctxOpportunityList_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoContact.ContextMenu_Popup
      OpportunityList_GotoContact_Popup(Me.ctxOpportunityList_GotoContact)
    End Sub

    ''' <summary>
    ''' The click event of the same field goes to the matching Click routine, so Popup and Click
    ''' always receive the same item object.
    ''' </summary>
    Private Sub ctxOpportunityList_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoContact.MenuItem_Click
      OpportunityList_GotoContact_Click(Me.ctxOpportunityList_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the opportunity list; it follows the same forwarding pattern as the contact
    ''' entry above.
    ''' </summary>
    Private Sub ctxOpportunityList_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoGroup.ContextMenu_Popup
      OpportunityList_GotoGroup_Popup(Me.ctxOpportunityList_GotoGroup)
    End Sub

    ''' <summary>
    ''' Forwards the group item's click with the field itself as the argument.
    ''' </summary>
    Private Sub ctxOpportunityList_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoGroup.MenuItem_Click
      OpportunityList_GotoGroup_Click(Me.ctxOpportunityList_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the opportunity list. This list has contact, group and company entries
    ''' only.
    ''' </summary>
    Private Sub ctxOpportunityList_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoCompany.ContextMenu_Popup
      OpportunityList_GotoCompany_Popup(Me.ctxOpportunityList_GotoCompany)
    End Sub

    ''' <summary>
    ''' Forwards the company item's click to its routine.
    ''' </summary>
    Private Sub ctxOpportunityList_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_GotoCompany.MenuItem_Click
      OpportunityList_GotoCompany_Click(Me.ctxOpportunityList_GotoCompany)
    End Sub

#End Region

#Region "       Task View"

    ''' <summary>
    ''' Task-view entries are forwarded the same way. The TaskView routines receive the field, so
    ''' any change to their signature must be matched in all four pairs here.
    ''' </summary>
    Private Sub ctxTaskView_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoContact.ContextMenu_Popup
      TaskView_GotoContact_Popup(Me.ctxTaskView_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the task view's contact entry.
    ''' </summary>
    Private Sub ctxTaskView_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoContact.MenuItem_Click
      TaskView_GotoContact_Click(Me.ctxTaskView_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the task view.
    ''' </summary>
    Private Sub ctxTaskView_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoGroup.ContextMenu_Popup
      TaskView_GotoGroup_Popup(Me.ctxTaskView_GotoGroup)
    End Sub

    ''' <summary>
    ''' Forwards the task view group click.
    ''' </summary>
    Private Sub ctxTaskView_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoGroup.MenuItem_Click
      TaskView_GotoGroup_Click(Me.ctxTaskView_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the task view.
    ''' </summary>
    Private Sub ctxTaskView_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoCompany.ContextMenu_Popup
      TaskView_GotoCompany_Popup(Me.ctxTaskView_GotoCompany)
    End Sub

    ''' <summary>
    ''' Forwards the task view company click.
    ''' </summary>
    Private Sub ctxTaskView_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoCompany.MenuItem_Click
      TaskView_GotoCompany_Click(Me.ctxTaskView_GotoCompany)
    End Sub

    ''' <summary>
    ''' Unlike the opportunity list, the task view also has an opportunity entry, so it wires four
    ''' pairs.
    ''' </summary>
    Private Sub ctxTaskView_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoOpportunity.ContextMenu_Popup
      TaskView_GotoOpportunity_Popup(Me.ctxTaskView_GotoOpportunity)
    End Sub

    ''' <summary>
    ''' Forwards the task view opportunity click.
    ''' </summary>
    Private Sub ctxTaskView_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_GotoOpportunity.MenuItem_Click
      TaskView_GotoOpportunity_Click(Me.ctxTaskView_GotoOpportunity)
    End Sub

#End Region

#Region "       Calendar"
    ''' <summary>
    ''' The calendar handlers pass the field without Me., which refers to the same instance field as
    ''' the Me.-qualified form used above.
    ''' </summary>
    Private Sub ctxCalendar_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoContact.ContextMenu_Popup
      Calendar_GotoContact_Popup(ctxCalendar_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the calendar contact entry.
    ''' </summary>
    Private Sub ctxCalendar_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoContact.MenuItem_Click
      Calendar_GotoContact_Click(ctxCalendar_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the calendar.
    ''' </summary>
    Private Sub ctxCalendar_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoGroup.ContextMenu_Popup
      Calendar_GotoGroup_Popup(ctxCalendar_GotoGroup)
    End Sub

    ''' <summary>
    ''' Forwards the calendar group click.
    ''' </summary>
    Private Sub ctxCalendar_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoGroup.MenuItem_Click
      Calendar_GotoGroup_Click(ctxCalendar_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the calendar.
    ''' </summary>
    Private Sub ctxCalendar_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoCompany.ContextMenu_Popup
      Calendar_GotoCompany_Popup(ctxCalendar_GotoCompany)
    End Sub

    ''' <summary>
    ''' Forwards the calendar company click.
    ''' </summary>
    Private Sub ctxCalendar_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoCompany.MenuItem_Click
      Calendar_GotoCompany_Click(ctxCalendar_GotoCompany)
    End Sub

    ''' <summary>
    ''' Calendar opportunity entry; like the task view, the calendar wires four pairs.
    ''' </summary>
    Private Sub ctxCalendar_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoOpportunity.ContextMenu_Popup
      Calendar_GotoOpportunity_Popup(ctxCalendar_GotoOpportunity)
    End Sub

    ''' <summary>
    ''' Forwards the calendar opportunity click.
    ''' </summary>
    Private Sub ctxCalendar_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_GotoOpportunity.MenuItem_Click
      Calendar_GotoOpportunity_Click(ctxCalendar_GotoOpportunity)
    End Sub

#End Region

#Region "       Tab History"
    ''' <summary>
    ''' The TabHistory routines are shared: contact, group, company and opportunity history menus
    ''' below all call the same four Popup/Click pairs, so changing one routine changes the
    ''' behaviour on all four views.
    ''' </summary>
    Private Sub ctxContactHistory_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoContact.ContextMenu_Popup
      TabHistory_GotoContact_Popup(ctxContactHistory_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the contact view's history tab, contact entry.
    ''' </summary>
    Private Sub ctxContactHistory_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoContact.MenuItem_Click
      TabHistory_GotoContact_Click(ctxContactHistory_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the contact history menu.
    ''' </summary>
    Private Sub ctxContactHistory_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoGroup.ContextMenu_Popup
      TabHistory_GotoGroup_Popup(ctxContactHistory_GotoGroup)
    End Sub

    Private Sub ctxContactHistory_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoGroup.MenuItem_Click
      TabHistory_GotoGroup_Click(ctxContactHistory_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the contact history menu.
    ''' </summary>
    Private Sub ctxContactHistory_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoCompany.ContextMenu_Popup
      TabHistory_GotoCompany_Popup(ctxContactHistory_GotoCompany)
    End Sub

    Private Sub ctxContactHistory_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoCompany.MenuItem_Click
      TabHistory_GotoCompany_Click(ctxContactHistory_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the contact history menu.
    ''' </summary>
    Private Sub ctxContactHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoOpportunity.ContextMenu_Popup
      TabHistory_GotoOpportunity_Popup(ctxContactHistory_GotoOpportunity)
    End Sub

    Private Sub ctxContactHistory_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_GotoOpportunity.MenuItem_Click
      TabHistory_GotoOpportunity_Click(ctxContactHistory_GotoOpportunity)
    End Sub
#End Region

#Region "       Tab Notes"
    ''' <summary>
    ''' The TabNotes routines are likewise shared by the contact, group, company and opportunity
    ''' notes menus in this file.
    ''' </summary>
    Private Sub ctxContactNotes_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoContact.ContextMenu_Popup
      TabNotes_GotoContact_Popup(ctxContactNotes_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the contact notes contact entry.
    ''' </summary>
    Private Sub ctxContactNotes_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoContact.MenuItem_Click
      TabNotes_GotoContact_Click(ctxContactNotes_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the contact notes menu.
    ''' </summary>
    Private Sub ctxContactNotes_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoGroup.ContextMenu_Popup
      TabNotes_GotoGroup_Popup(ctxContactNotes_GotoGroup)
    End Sub

    Private Sub ctxContactNotes_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoGroup.MenuItem_Click
      TabNotes_GotoGroup_Click(ctxContactNotes_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the contact notes menu.
    ''' </summary>
    Private Sub ctxContactNotes_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoCompany.ContextMenu_Popup
      TabNotes_GotoCompany_Popup(ctxContactNotes_GotoCompany)
    End Sub

    Private Sub ctxContactNotes_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoCompany.MenuItem_Click
      TabNotes_GotoCompany_Click(ctxContactNotes_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the contact notes menu.
    ''' </summary>
    Private Sub ctxContactNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoOpportunity.ContextMenu_Popup
      TabNotes_GotoOpportunity_Popup(ctxContactNotes_GotoOpportunity)
    End Sub

    Private Sub ctxContactNotes_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_GotoOpportunity.MenuItem_Click
      TabNotes_GotoOpportunity_Click(ctxContactNotes_GotoOpportunity)
    End Sub
#End Region


#Region "       Tab Opportunity"
    ''' <summary>
    ''' The opportunity tab wires three pairs only (contact, group, company); no go-to-opportunity
    ''' entry is handled for it. The same three routines serve the contact, group and company views.
    ''' </summary>
    Private Sub ctxContactOpportunity_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoContact.ContextMenu_Popup
      TabOpportunity_GotoContact_Popup(ctxContactOpportunity_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the contact view's opportunity tab, contact entry.
    ''' </summary>
    Private Sub ctxContactOpportunity_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoContact.MenuItem_Click
      TabOpportunity_GotoContact_Click(ctxContactOpportunity_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the contact opportunity tab.
    ''' </summary>
    Private Sub ctxContactOpportunity_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoGroup.ContextMenu_Popup
      TabOpportunity_GotoGroup_Popup(ctxContactOpportunity_GotoGroup)
    End Sub

    Private Sub ctxContactOpportunity_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoGroup.MenuItem_Click
      TabOpportunity_GotoGroup_Click(ctxContactOpportunity_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the contact opportunity tab.
    ''' </summary>
    Private Sub ctxContactOpportunity_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoCompany.ContextMenu_Popup
      TabOpportunity_GotoCompany_Popup(ctxContactOpportunity_GotoCompany)
    End Sub

    Private Sub ctxContactOpportunity_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_GotoCompany.MenuItem_Click
      TabOpportunity_GotoCompany_Click(ctxContactOpportunity_GotoCompany)
    End Sub
#End Region

#Region "       Tab Activities"

    ''' <summary>
    ''' The activities tab on contact, group and company views routes into the TabActivities
    ''' routines. The company and opportunity ones among them are defined at the top of this file
    ''' and read the tab page from the item passed here.
    ''' </summary>
    Private Sub ctxContactActivities_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoContact.ContextMenu_Popup
      TabActivities_GotoContact_Popup(ctxContactActivities_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the contact activities contact entry.
    ''' </summary>
    Private Sub ctxContactActivities_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoContact.MenuItem_Click
      TabActivities_GotoContact_Click(ctxContactActivities_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the contact activities menu.
    ''' </summary>
    Private Sub ctxContactActivities_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoGroup.ContextMenu_Popup
      TabActivities_GotoGroup_Popup(ctxContactActivities_GotoGroup)
    End Sub

    Private Sub ctxContactActivities_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoGroup.MenuItem_Click
      TabActivities_GotoGroup_Click(ctxContactActivities_GotoGroup)
    End Sub

    ''' <summary>
    ''' Passes the contact view's activities-tab item to TabActivities_GotoCompany_Popup, which
    ''' requires exactly one selected activity.
    ''' </summary>
    Private Sub ctxContactActivities_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoCompany.ContextMenu_Popup
      TabActivities_GotoCompany_Popup(ctxContactActivities_GotoCompany)
    End Sub

    ''' <summary>
    ''' Click goes to the company Click routine defined above, which opens the company list for the
    ''' selected activity.
    ''' </summary>
    Private Sub ctxContactActivities_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoCompany.MenuItem_Click
      TabActivities_GotoCompany_Click(ctxContactActivities_GotoCompany)
    End Sub

    ''' <summary>
    ''' Uses the opportunity popup above, so the caption shows the opportunity count of the one
    ''' selected activity.
    ''' </summary>
    Private Sub ctxContactActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoOpportunity.ContextMenu_Popup
      TabActivities_GotoOpportunity_Popup(ctxContactActivities_GotoOpportunity)
    End Sub

    ''' <summary>
    ''' Opens the opportunity list through the Click routine above.
    ''' </summary>
    Private Sub ctxContactActivities_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_GotoOpportunity.MenuItem_Click
      TabActivities_GotoOpportunity_Click(ctxContactActivities_GotoOpportunity)
    End Sub

#End Region

#Region "       Tab History"
    ''' <summary>
    ''' Group view history tab; it forwards to the same TabHistory routines as the contact view.
    ''' </summary>
    Private Sub ctxGroupHistory_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoContact.ContextMenu_Popup
      TabHistory_GotoContact_Popup(ctxGroupHistory_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the group history contact entry.
    ''' </summary>
    Private Sub ctxGroupHistory_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoContact.MenuItem_Click
      TabHistory_GotoContact_Click(ctxGroupHistory_GotoContact)
    End Sub

    ''' <summary>
    ''' Group entry of the group history menu.
    ''' </summary>
    Private Sub ctxGroupHistory_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoGroup.ContextMenu_Popup
      TabHistory_GotoGroup_Popup(ctxGroupHistory_GotoGroup)
    End Sub

    Private Sub ctxGroupHistory_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoGroup.MenuItem_Click
      TabHistory_GotoGroup_Click(ctxGroupHistory_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the group history menu.
    ''' </summary>
    Private Sub ctxGroupHistory_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoCompany.ContextMenu_Popup
      TabHistory_GotoCompany_Popup(ctxGroupHistory_GotoCompany)
    End Sub

    Private Sub ctxGroupHistory_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoCompany.MenuItem_Click
      TabHistory_GotoCompany_Click(ctxGroupHistory_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the group history menu.
    ''' </summary>
    Private Sub ctxGroupHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoOpportunity.ContextMenu_Popup
      TabHistory_GotoOpportunity_Popup(ctxGroupHistory_GotoOpportunity)
    End Sub

    Private Sub ctxGroupHistory_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_GotoOpportunity.MenuItem_Click
      TabHistory_GotoOpportunity_Click(ctxGroupHistory_GotoOpportunity)
    End Sub
#End Region

#Region "       Tab Notes"
    ''' <summary>
    ''' Group view notes tab, sharing the TabNotes routines.
    ''' </summary>
    Private Sub ctxGroupNotes_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoContact.ContextMenu_Popup
      TabNotes_GotoContact_Popup(ctxGroupNotes_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the group notes contact entry.
    ''' </summary>
    Private Sub ctxGroupNotes_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoContact.MenuItem_Click
      TabNotes_GotoContact_Click(ctxGroupNotes_GotoContact)
    End Sub

    Private Sub ctxGroupNotes_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoGroup.ContextMenu_Popup
      TabNotes_GotoGroup_Popup(ctxGroupNotes_GotoGroup)
    End Sub

    Private Sub ctxGroupNotes_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoGroup.MenuItem_Click
      TabNotes_GotoGroup_Click(ctxGroupNotes_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the group notes menu.
    ''' </summary>
    Private Sub ctxGroupNotes_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoCompany.ContextMenu_Popup
      TabNotes_GotoCompany_Popup(ctxGroupNotes_GotoCompany)
    End Sub

    Private Sub ctxGroupNotes_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoCompany.MenuItem_Click
      TabNotes_GotoCompany_Click(ctxGroupNotes_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the group notes menu.
    ''' </summary>
    Private Sub ctxGroupNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoOpportunity.ContextMenu_Popup
      TabNotes_GotoOpportunity_Popup(ctxGroupNotes_GotoOpportunity)
    End Sub

    Private Sub ctxGroupNotes_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_GotoOpportunity.MenuItem_Click
      TabNotes_GotoOpportunity_Click(ctxGroupNotes_GotoOpportunity)
    End Sub
#End Region


#Region "       Tab Opportunity"
    ''' <summary>
    ''' Group view opportunity tab, again with contact, group and company entries only.
    ''' </summary>
    Private Sub ctxGroupOpportunity_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoContact.ContextMenu_Popup
      TabOpportunity_GotoContact_Popup(ctxGroupOpportunity_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the group opportunity tab contact entry.
    ''' </summary>
    Private Sub ctxGroupOpportunity_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoContact.MenuItem_Click
      TabOpportunity_GotoContact_Click(ctxGroupOpportunity_GotoContact)
    End Sub

    Private Sub ctxGroupOpportunity_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoGroup.ContextMenu_Popup
      TabOpportunity_GotoGroup_Popup(ctxGroupOpportunity_GotoGroup)
    End Sub

    Private Sub ctxGroupOpportunity_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoGroup.MenuItem_Click
      TabOpportunity_GotoGroup_Click(ctxGroupOpportunity_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the group opportunity tab.
    ''' </summary>
    Private Sub ctxGroupOpportunity_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoCompany.ContextMenu_Popup
      TabOpportunity_GotoCompany_Popup(ctxGroupOpportunity_GotoCompany)
    End Sub

    Private Sub ctxGroupOpportunity_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupOpportunity_GotoCompany.MenuItem_Click
      TabOpportunity_GotoCompany_Click(ctxGroupOpportunity_GotoCompany)
    End Sub
#End Region

#Region "       Tab Activities"

    ''' <summary>
    ''' Group view activities tab; the same TabActivities routines as the contact view.
    ''' </summary>
    Private Sub ctxGroupActivities_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoContact.ContextMenu_Popup
      TabActivities_GotoContact_Popup(ctxGroupActivities_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the group activities contact entry.
    ''' </summary>
    Private Sub ctxGroupActivities_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoContact.MenuItem_Click
      TabActivities_GotoContact_Click(ctxGroupActivities_GotoContact)
    End Sub

    Private Sub ctxGroupActivities_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoGroup.ContextMenu_Popup
      TabActivities_GotoGroup_Popup(ctxGroupActivities_GotoGroup)
    End Sub

    Private Sub ctxGroupActivities_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoGroup.MenuItem_Click
      TabActivities_GotoGroup_Click(ctxGroupActivities_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company count and enabling come from TabActivities_GotoCompany_Popup above.
    ''' </summary>
    Private Sub ctxGroupActivities_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoCompany.ContextMenu_Popup
      TabActivities_GotoCompany_Popup(ctxGroupActivities_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opens the companies of the single selected activity in the group view's activities tab.
    ''' </summary>
    Private Sub ctxGroupActivities_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoCompany.MenuItem_Click
      TabActivities_GotoCompany_Click(ctxGroupActivities_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity count comes from the popup routine above.
    ''' </summary>
    Private Sub ctxGroupActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoOpportunity.ContextMenu_Popup
      TabActivities_GotoOpportunity_Popup(ctxGroupActivities_GotoOpportunity)
    End Sub

    ''' <summary>
    ''' Opens the selected activity's opportunities.
    ''' </summary>
    Private Sub ctxGroupActivities_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_GotoOpportunity.MenuItem_Click
      TabActivities_GotoOpportunity_Click(ctxGroupActivities_GotoOpportunity)
    End Sub

#End Region

#Region "       Tab History"
    ''' <summary>
    ''' Company view history tab, the third caller of the shared TabHistory routines.
    ''' </summary>
    Private Sub ctxCompanyHistory_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoContact.ContextMenu_Popup
      TabHistory_GotoContact_Popup(ctxCompanyHistory_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the company history contact entry.
    ''' </summary>
    Private Sub ctxCompanyHistory_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoContact.MenuItem_Click
      TabHistory_GotoContact_Click(ctxCompanyHistory_GotoContact)
    End Sub

    Private Sub ctxCompanyHistory_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoGroup.ContextMenu_Popup
      TabHistory_GotoGroup_Popup(ctxCompanyHistory_GotoGroup)
    End Sub

    Private Sub ctxCompanyHistory_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoGroup.MenuItem_Click
      TabHistory_GotoGroup_Click(ctxCompanyHistory_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the company history menu.
    ''' </summary>
    Private Sub ctxCompanyHistory_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoCompany.ContextMenu_Popup
      TabHistory_GotoCompany_Popup(ctxCompanyHistory_GotoCompany)
    End Sub

    Private Sub ctxCompanyHistory_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoCompany.MenuItem_Click
      TabHistory_GotoCompany_Click(ctxCompanyHistory_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the company history menu.
    ''' </summary>
    Private Sub ctxCompanyHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoOpportunity.ContextMenu_Popup
      TabHistory_GotoOpportunity_Popup(ctxCompanyHistory_GotoOpportunity)
    End Sub

    Private Sub ctxCompanyHistory_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_GotoOpportunity.MenuItem_Click
      TabHistory_GotoOpportunity_Click(ctxCompanyHistory_GotoOpportunity)
    End Sub
#End Region

#Region "       Tab Notes"
    ''' <summary>
    ''' Company view notes tab, using the shared TabNotes routines.
    ''' </summary>
    Private Sub ctxCompanyNotes_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoContact.ContextMenu_Popup
      TabNotes_GotoContact_Popup(ctxCompanyNotes_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the company notes contact entry.
    ''' </summary>
    Private Sub ctxCompanyNotes_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoContact.MenuItem_Click
      TabNotes_GotoContact_Click(ctxCompanyNotes_GotoContact)
    End Sub

    Private Sub ctxCompanyNotes_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoGroup.ContextMenu_Popup
      TabNotes_GotoGroup_Popup(ctxCompanyNotes_GotoGroup)
    End Sub

    Private Sub ctxCompanyNotes_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoGroup.MenuItem_Click
      TabNotes_GotoGroup_Click(ctxCompanyNotes_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the company notes menu.
    ''' </summary>
    Private Sub ctxCompanyNotes_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoCompany.ContextMenu_Popup
      TabNotes_GotoCompany_Popup(ctxCompanyNotes_GotoCompany)
    End Sub

    Private Sub ctxCompanyNotes_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoCompany.MenuItem_Click
      TabNotes_GotoCompany_Click(ctxCompanyNotes_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the company notes menu.
    ''' </summary>
    Private Sub ctxCompanyNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoOpportunity.ContextMenu_Popup
      TabNotes_GotoOpportunity_Popup(ctxCompanyNotes_GotoOpportunity)
    End Sub

    Private Sub ctxCompanyNotes_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_GotoOpportunity.MenuItem_Click
      TabNotes_GotoOpportunity_Click(ctxCompanyNotes_GotoOpportunity)
    End Sub
#End Region

#Region "       Tab Opportunity"
    ''' <summary>
    ''' Company view opportunity tab, with the same three entries as the contact and group views.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoContact.ContextMenu_Popup
      TabOpportunity_GotoContact_Popup(ctxCompanyOpportunity_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the company opportunity tab contact entry.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoContact.MenuItem_Click
      TabOpportunity_GotoContact_Click(ctxCompanyOpportunity_GotoContact)
    End Sub

    Private Sub ctxCompanyOpportunity_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoGroup.ContextMenu_Popup
      TabOpportunity_GotoGroup_Popup(ctxCompanyOpportunity_GotoGroup)
    End Sub

    Private Sub ctxCompanyOpportunity_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoGroup.MenuItem_Click
      TabOpportunity_GotoGroup_Click(ctxCompanyOpportunity_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the company opportunity tab.
    ''' </summary>
    Private Sub ctxCompanyOpportunity_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoCompany.ContextMenu_Popup
      TabOpportunity_GotoCompany_Popup(ctxCompanyOpportunity_GotoCompany)
    End Sub

    Private Sub ctxCompanyOpportunity_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyOpportunity_GotoCompany.MenuItem_Click
      TabOpportunity_GotoCompany_Click(ctxCompanyOpportunity_GotoCompany)
    End Sub
#End Region

#Region "       Tab Activities"

    ''' <summary>
    ''' Company view activities tab, the third caller of the TabActivities routines.
    ''' </summary>
    Private Sub ctxCompanyActivities_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoContact.ContextMenu_Popup
      TabActivities_GotoContact_Popup(ctxCompanyActivities_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the company activities contact entry.
    ''' </summary>
    Private Sub ctxCompanyActivities_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoContact.MenuItem_Click
      TabActivities_GotoContact_Click(ctxCompanyActivities_GotoContact)
    End Sub

    Private Sub ctxCompanyActivities_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoGroup.ContextMenu_Popup
      TabActivities_GotoGroup_Popup(ctxCompanyActivities_GotoGroup)
    End Sub

    Private Sub ctxCompanyActivities_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoGroup.MenuItem_Click
      TabActivities_GotoGroup_Click(ctxCompanyActivities_GotoGroup)
    End Sub

    ''' <summary>
    ''' Uses the company popup above, which counts the companies linked to the selected activity.
    ''' </summary>
    Private Sub ctxCompanyActivities_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoCompany.ContextMenu_Popup
      TabActivities_GotoCompany_Popup(ctxCompanyActivities_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opens that company list on click.
    ''' </summary>
    Private Sub ctxCompanyActivities_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoCompany.MenuItem_Click
      TabActivities_GotoCompany_Click(ctxCompanyActivities_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity caption and enabled state come from the popup routine above.
    ''' </summary>
    Private Sub ctxCompanyActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoOpportunity.ContextMenu_Popup
      TabActivities_GotoOpportunity_Popup(ctxCompanyActivities_GotoOpportunity)
    End Sub

    ''' <summary>
    ''' Opens the opportunity list for the single selected activity.
    ''' </summary>
    Private Sub ctxCompanyActivities_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_GotoOpportunity.MenuItem_Click
      TabActivities_GotoOpportunity_Click(ctxCompanyActivities_GotoOpportunity)
    End Sub

#End Region

#Region "       Tab History"
    ''' <summary>
    ''' Opportunity view history tab, the fourth caller of the TabHistory routines.
    ''' </summary>
    Private Sub ctxOpportunityHistory_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoContact.ContextMenu_Popup
      TabHistory_GotoContact_Popup(ctxOpportunityHistory_GotoContact)
    End Sub
    ''' <summary>
    ''' Click forwarding for the opportunity history contact entry.
    ''' </summary>
    Private Sub ctxOpportunityHistory_GotoContact_MenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoContact.MenuItem_Click
      TabHistory_GotoContact_Click(ctxOpportunityHistory_GotoContact)
    End Sub

    Private Sub ctxOpportunityHistory_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoGroup.ContextMenu_Popup
      TabHistory_GotoGroup_Popup(ctxOpportunityHistory_GotoGroup)
    End Sub

    Private Sub ctxOpportunityHistory_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoGroup.MenuItem_Click
      TabHistory_GotoGroup_Click(ctxOpportunityHistory_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the opportunity history menu.
    ''' </summary>
    Private Sub ctxOpportunityHistory_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoCompany.ContextMenu_Popup
      TabHistory_GotoCompany_Popup(ctxOpportunityHistory_GotoCompany)
    End Sub

    Private Sub ctxOpportunityHistory_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoCompany.MenuItem_Click
      TabHistory_GotoCompany_Click(ctxOpportunityHistory_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the opportunity history menu.
    ''' </summary>
    Private Sub ctxOpportunityHistory_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoOpportunity.ContextMenu_Popup
      TabHistory_GotoOpportunity_Popup(ctxOpportunityHistory_GotoOpportunity)
    End Sub

    Private Sub ctxOpportunityHistory_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityHistory_GotoOpportunity.MenuItem_Click
      TabHistory_GotoOpportunity_Click(ctxOpportunityHistory_GotoOpportunity)
    End Sub

#End Region

#Region "       Tab Notes"
    ''' <summary>
    ''' Opportunity view notes tab, the fourth caller of the TabNotes routines.
    ''' </summary>
    Private Sub ctxOpportunityNotes_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoContact.ContextMenu_Popup
      TabNotes_GotoContact_Popup(ctxOpportunityNotes_GotoContact)
    End Sub

    ''' <summary>
    ''' Click forwarding for the opportunity notes contact entry.
    ''' </summary>
    Private Sub ctxOpportunityNotes_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoContact.MenuItem_Click
      TabNotes_GotoContact_Click(ctxOpportunityNotes_GotoContact)
    End Sub

    Private Sub ctxOpportunityNotes_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoGroup.ContextMenu_Popup
      TabNotes_GotoGroup_Popup(ctxOpportunityNotes_GotoGroup)
    End Sub

    Private Sub ctxOpportunityNotes_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoGroup.MenuItem_Click
      TabNotes_GotoGroup_Click(ctxOpportunityNotes_GotoGroup)
    End Sub

    ''' <summary>
    ''' Company entry of the opportunity notes menu.
    ''' </summary>
    Private Sub ctxOpportunityNotes_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoCompany.ContextMenu_Popup
      TabNotes_GotoCompany_Popup(ctxOpportunityNotes_GotoCompany)
    End Sub

    Private Sub ctxOpportunityNotes_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoCompany.MenuItem_Click
      TabNotes_GotoCompany_Click(ctxOpportunityNotes_GotoCompany)
    End Sub

    ''' <summary>
    ''' Opportunity entry of the opportunity notes menu.
    ''' </summary>
    Private Sub ctxOpportunityNotes_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoOpportunity.ContextMenu_Popup
      TabNotes_GotoOpportunity_Popup(ctxOpportunityNotes_GotoOpportunity)
    End Sub

    ''' <summary>
    ''' Forwards the opportunity notes opportunity click.
    ''' </summary>
    Private Sub ctxOpportunityNotes_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_GotoOpportunity.MenuItem_Click
      TabNotes_GotoOpportunity_Click(ctxOpportunityNotes_GotoOpportunity)
    End Sub
#End Region

#End Region

  End Class
End Namespace
