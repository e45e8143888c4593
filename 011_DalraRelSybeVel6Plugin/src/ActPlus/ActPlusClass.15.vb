' Context-menu handlers that let a user jump from one selected opportunity, task, calendar
' activity or history record to the contacts, groups, companies or opportunities linked to it.
' Each Popup handler runs as its menu opens: it finds the single selected record, counts the
' linked records, puts that count into the item text through a format resource, and enables the
' item only when the count is above zero. The matching Click handler repeats the same lookup and,
' for a nonempty list, passes it to an ActGlobal show method. The selection comes from the current
' view control for task and opportunity lists, from the calendar UI or an activity list box for
' the calendar, and from HistoryStriker for history. Every handler catches its own exceptions and
' reports them through MSGlobal.ErrorMsgBox, so nothing escapes into the menu event.
Option Explicit On 


Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports Act.UI
Imports Act.UI.Widgets
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.UI.ActivityViews
Imports Act.UI.OpportunityView

Namespace ActPlus

    Partial Public Class ActPlusClass


        ''' <summary>
        ''' Shows the companies linked to the one opportunity selected in the opportunity list. The
        ''' selection is read by name through Reflect.GetObject rather than a typed property. The
        ''' method acts only when all of these hold: the current view is an OpportunityListView, the
        ''' read yields an Opportunity array, that array has exactly one element, and the
        ''' opportunity has at least one company. In every other case it returns without a message.
        ''' </summary>
        Private Sub OpportunityList_GotoCompany_Click( _
            ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim oList As Act.Framework.Companies.CompanyList
                ' TryCast returns Nothing when another kind of view is current, so the click does
                ' nothing outside the opportunity list.
                Dim oOptV As OpportunityListView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp),  _
                    OpportunityListView)
                If Not oOptV Is Nothing Then
                    Dim opportunities() As Act.Framework.Opportunities.Opportunity = Nothing
                    ' If the reflected value is not an Opportunity array, TryCast leaves Nothing
                    ' and the outer check skips the rest.
                    opportunities = TryCast(Reflect.GetObject( _
                        oOptV, "SelectedOpportunities", False),  _
                        Act.Framework.Opportunities.Opportunity())
                    If Not opportunities Is Nothing Then
                        ' With no selection, or with several opportunities selected, the click has
                        ' no effect; only one record's companies are ever shown.
                        If opportunities.Length = 1 Then
                            ' Passes the sort criteria of the company list already in the
                            ' application state, so the new list uses that ordering; when no
                            ' company list is current, Nothing is passed instead.
                            If Not Me.oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
                                oList = opportunities(0).GetCompanies(Me.oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
                            Else
                                oList = opportunities(0).GetCompanies(Nothing)
                            End If
                            If Not oList Is Nothing Then

                                ' An opportunity with no linked companies (Count = 0) leaves the
                                ' current view as it is rather than opening an empty list.
                                If (oList.Count > 0) Then
                                    ActGlobal.showCompanyList(Me.oActApp, oList)
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any exception, including one from the reflected read or from GetCompanies, is
                ' shown in a message box instead of leaving the handler.
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Labels and enables the task view's contact item before the menu appears. Example: one
        ''' task with 3 contacts gives iNum = 3, the count appears in the text and the item is
        ''' enabled. Two tasks selected, or one task with no contacts, gives iNum = 0 and a disabled
        ''' item. The Click handler below relies on the same conditions but checks them again
        ''' itself.
        ''' </summary>
        Public Sub TaskView_GotoContact_Popup( _
                             ByVal ctxMenuItem As ActContextMenuItem)
            Try
                ' With no menu item there is nothing to label, so the handler returns before any
                ' lookup.
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If
                ' These defaults mean that any failed check below leaves the item disabled and
                ' showing zero.
                Dim bEnabled As Boolean = False
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                If Not activities(0).ActivityContacts Is Nothing Then
                                    ' ActivityContacts is checked for Nothing first, because Count
                                    ' on a missing collection would throw and reach the catch
                                    ' block.
                                    iNum = activities(0).ActivityContacts.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Text and Enabled are written on every path, including the failed ones, so a
                ' count from an earlier opening of the menu never stays on the item.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                ' On an exception the text and enabled state keep whatever values they had before
                ' this call.
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Opens a contact list built from the contacts of the one selected task. The popup's
        ''' result is not stored, so the selection is read again here. A click therefore acts on the
        ''' current selection and does nothing when it no longer holds exactly one task with
        ''' contacts.
        ''' </summary>
        Public Sub TaskView_GotoContact_Click( _
                     ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If oTaskV IsNot Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                If Not activities(0).ActivityContacts Is Nothing Then
                                    iNum = activities(0).ActivityContacts.Count

                                    ' iNum serves only as this guard; its value is not used after
                                    ' it.
                                    If iNum > 0 Then
                                        Dim oList As Act.Framework.Contacts.ContactList
                                        ' Takes its ordering from the current contact list's sort
                                        ' criteria when one exists, and passes Nothing otherwise.
                                        If Not Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                                            ' The whole activities array is handed over; the
                                            ' Length check above ensures it holds exactly one
                                            ' activity.
                                            oList = Me.oActApp.ActFramework.Activities. _
                                                ActivityContactArrayAsContactList( _
                                                activities, _
                                                Me.oActApp.ApplicationState.CurrentContactList.SortCriteria)
                                        Else
                                            oList = Me.oActApp.ActFramework.Activities. _
                                                ActivityContactArrayAsContactList( _
                                                activities, Nothing)
                                        End If
                                        ActGlobal.showContactList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as the contact popup, but counts the groups returned by the selected task's
        ''' GetGroups.
        ''' </summary>
        Public Sub TaskView_GotoGroup_Popup( _
                     ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If
                Dim bEnabled As Boolean = False
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                ' GetGroups may return Nothing, which the next check treats like
                                ' an empty result: disabled, zero shown.
                                Dim oList As Act.Framework.Groups.GroupList = activities(0).GetGroups
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Fills the count into GotoGroupWithNum; e.g. a task in 2 groups yields the text
                ' with 2 and an enabled item.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the groups of the one selected task. The checks match TaskView_GotoGroup_Popup, so
        ''' a disabled item and a no-op click arise from the same cases.
        ''' </summary>
        Public Sub TaskView_GotoGroup_Click( _
           ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                Dim oList As Act.Framework.Groups.GroupList = activities(0).GetGroups
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        ' The GroupList from GetGroups is shown as is; no sort
                                        ' criteria are involved here.
                                        ActGlobal.showGroupList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Counts the companies linked to the one selected task and reflects that count in the
        ''' item's text and enabled state.
        ''' </summary>
        Public Sub TaskView_GotoCompany_Popup( _
             ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If
                Dim bEnabled As Boolean = False
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                ' Unlike the opportunity-list handler, GetCompanies is called here
                                ' with no sort criteria argument.
                                Dim oList As Act.Framework.Companies.CompanyList = activities(0).GetCompanies
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Example: one task linked to 1 company gives the text with 1 and an enabled item;
                ' a task with none gives 0 and a disabled item.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Shows the companies of the one selected task, under the same conditions the popup uses
        ''' to enable the item.
        ''' </summary>
        Public Sub TaskView_GotoCompany_Click( _
             ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                Dim oList As Act.Framework.Companies.CompanyList = activities(0).GetCompanies
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        ' Reached only when Count is above zero, so an empty
                                        ' company list is never opened.
                                        ActGlobal.showCompanyList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Counts the opportunities linked to the one selected task for the item's label and
        ''' enabled state.
        ''' </summary>
        Public Sub TaskView_GotoOpportunity_Popup( _
            ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If
                Dim bEnabled As Boolean = False
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                ' GetOpportunities may return Nothing; that case, like an empty
                                ' list, leaves the item disabled with zero.
                                Dim oList As Act.Framework.Opportunities.OpportunityList = activities(0).GetOpportunities
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Every failed check reaches this point with iNum = 0, so the text always shows a
                ' number, never a stale one.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Shows the opportunities linked to the one selected task, after repeating the popup's
        ''' checks against the current selection.
        ''' </summary>
        Public Sub TaskView_GotoOpportunity_Click( _
              ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim iNum As Integer = 0
                Dim oTaskV As TaskView = _
                    TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
                If Not oTaskV Is Nothing Then
                    Dim activities() As Act.Framework.Activities.Activity = oTaskV.SelectedActivities
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                Dim oList As Act.Framework.Opportunities.OpportunityList = activities(0).GetOpportunities
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        ' Only a nonempty OpportunityList is passed on; with 0
                                        ' opportunities the click leaves the view unchanged.
                                        ActGlobal.showOpportunityList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Calendar version of the contact popup. The selection comes from one of two places. If
        ''' the menu was opened on an ActivityListBox, the list box's selected item supplies the
        ''' activity. Otherwise GetSelectedActivities is invoked by name on the calendar UI. After
        ''' that, the count and enable rules match the task view handlers.
        ''' </summary>
        Public Sub Calendar_GotoContact_Popup( _
           ByVal ctxMenuItem As ActContextMenuItem)

            ' These are declared before the Try, so they keep their zero and false defaults if an
            ' early check fails.
            Dim bEnabled As Boolean = False
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing

            Try
                ' Returns before touching the calendar when there is no menu item to update.
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If

                ' "Is Nothing = False" means the calendar UI is present. Without it, no selection
                ' is read and the item ends disabled with zero.
                If ctxMenuItem.CalendarUI Is Nothing = False Then


                    ' A menu opened on an activity list box takes precedence over the calendar's
                    ' own selection.
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            ' Wraps the single selected list item in a one-element array, so both
                            ' selection sources feed the same checks below; from this source the
                            ' length check always passes.
                            activities = New Act.Framework.Activities.Activity(0) {}
                            ' If the item's Tag is not an Activity, the element is Nothing, and
                            ' the check further down leaves the item disabled.
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        ' Calls GetSelectedActivities with no arguments by reflection. A result
                        ' that is not an Activity array becomes Nothing through TryCast.
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        ' Several selected calendar activities give iNum = 0 and a disabled item,
                        ' as in the task view.
                        If activities.Length = 1 Then
                            If activities(0) Is Nothing = False Then
                                If activities(0).ActivityContacts Is Nothing = False Then
                                    iNum = activities(0).ActivityContacts.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
                ' Both selection sources end here with the same labelling, e.g. 4 contacts on the
                ' one selected activity give the text with 4.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Opens a contact list for the one calendar activity selected either in the activity list
        ''' box under the menu or in the calendar UI. The selection logic is repeated from the popup
        ''' rather than shared, so a change to one must be mirrored in the other.
        ''' </summary>
        Public Sub Calendar_GotoContact_Click( _
              ByVal ctxMenuItem As ActContextMenuItem)

            Try
                Dim iNum As Integer = 0
                Dim activities() As Act.Framework.Activities.Activity = Nothing
                If ctxMenuItem.CalendarUI Is Nothing = False Then
                    ' The source control decides which selection is used, just as in the popup; a
                    ' mismatch between the two would enable an item whose click then acts on other
                    ' data.
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            ' One-element array so ActivityContactArrayAsContactList receives the
                            ' same shape of input from both sources.
                            activities = New Act.Framework.Activities.Activity(0) {}
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        ' Reflection call by name; if the calendar returns something other than an
                        ' Activity array, activities stays Nothing and nothing is shown.
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If activities(0) Is Nothing = False Then
                                If activities(0).ActivityContacts Is Nothing = False Then
                                    iNum = activities(0).ActivityContacts.Count
                                    If iNum > 0 Then
                                        Dim oList As Act.Framework.Contacts.ContactList
                                        ' As in the task view, the current contact list's sort
                                        ' criteria are used if it exists, otherwise Nothing.
                                        If Not Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                                            oList = Me.oActApp.ActFramework.Activities.ActivityContactArrayAsContactList( _
                                            activities, _
                                            Me.oActApp.ApplicationState.CurrentContactList.SortCriteria)
                                        Else
                                            oList = Me.oActApp.ActFramework.Activities.ActivityContactArrayAsContactList( _
                                           activities, Nothing)
                                        End If
                                        ' Reached only with at least one contact on exactly one
                                        ' activity.
                                        ActGlobal.showContactList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Exceptions from the reflected call or the list building are shown here instead
                ' of propagating.
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Counts the groups of the one selected calendar activity, taken from the list box under
        ''' the menu or from the calendar UI, and labels and enables the item from that count.
        ''' </summary>
        Public Sub Calendar_GotoGroup_Popup( _
                    ByVal ctxMenuItem As ActContextMenuItem)
            Dim bEnabled As Boolean = False
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing
            Try
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If
                ' Without a calendar UI the item stays disabled, showing zero.
                If Not ctxMenuItem.CalendarUI Is Nothing Then

                    ' Checks the control the context menu was opened on, not the calendar itself.
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            activities = New Act.Framework.Activities.Activity(0) {}
                            ' The Tag of the selected list item carries the activity; a
                            ' non-Activity Tag leaves a Nothing element.
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        ' GetSelectedActivities is looked up by name at run time; a failed call
                        ' raises an exception that the catch below shows.
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                ' Groups come from GetGroups on the activity, and a Nothing result
                                ' is handled like zero groups.
                                Dim oList As Act.Framework.Groups.GroupList = activities(0).GetGroups
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Example: one calendar activity in 1 group gives the text with 1 and an enabled
                ' item; none selected gives 0, disabled.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Shows the groups of the one selected calendar activity, using the same two selection
        ''' sources and checks as Calendar_GotoGroup_Popup.
        ''' </summary>
        Public Sub Calendar_GotoGroup_Click( _
           ByVal ctxMenuItem As ActContextMenuItem)
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing
            Try
                If Not ctxMenuItem.CalendarUI Is Nothing Then

                    ' List-box selection first, calendar selection otherwise; this order must
                    ' match the popup so the click acts on what was counted.
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            activities = New Act.Framework.Activities.Activity(0) {}
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                Dim oList As Act.Framework.Groups.GroupList = activities(0).GetGroups
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        ' Only a nonempty group list is shown.
                                        ActGlobal.showGroupList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Counts the companies of the one selected calendar activity for the item's text and
        ''' enabled state.
        ''' </summary>
        Public Sub Calendar_GotoCompany_Popup( _
            ByVal ctxMenuItem As ActContextMenuItem)
            Dim bEnabled As Boolean = False
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing
            Try
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If

                ' A missing calendar UI skips every lookup, so the item ends disabled with a count
                ' of zero.
                If Not ctxMenuItem.CalendarUI Is Nothing Then

                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            ' Builds a one-element array from the list-box selection so the length
                            ' check below treats both sources alike.
                            activities = New Act.Framework.Activities.Activity(0) {}
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                ' GetCompanies is called without sort criteria, as in the task
                                ' view company handlers.
                                Dim oList As Act.Framework.Companies.CompanyList = activities(0).GetCompanies
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Each path, successful or not, rewrites the text and enabled state here.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the companies of the one selected calendar activity, after reading the selection
        ''' the same way the popup does.
        ''' </summary>
        Public Sub Calendar_GotoCompany_Click( _
             ByVal ctxMenuItem As ActContextMenuItem)
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing
            Try
                If Not ctxMenuItem.CalendarUI Is Nothing Then

                    ' The list box under the menu wins over the calendar's own selection, matching
                    ' the popup.
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            activities = New Act.Framework.Activities.Activity(0) {}
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        ' A reflected result that is not an Activity array leaves activities as
                        ' Nothing, so the click does nothing.
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                Dim oList As Act.Framework.Companies.CompanyList = activities(0).GetCompanies
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        ' Reached only with at least one company, so no empty
                                        ' company list is opened.
                                        ActGlobal.showCompanyList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Counts the opportunities of the one selected calendar activity for the menu item's text
        ''' and enabled state.
        ''' </summary>
        Public Sub Calendar_GotoOpportunity_Popup( _
            ByVal ctxMenuItem As ActContextMenuItem)
            Dim bEnabled As Boolean = False
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing
            Try
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If
                ' With no calendar UI, the defaults above produce a disabled item showing zero.
                If Not ctxMenuItem.CalendarUI Is Nothing Then
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            activities = New Act.Framework.Activities.Activity(0) {}
                            ' A list item whose Tag is not an Activity produces a Nothing element,
                            ' which disables the item.
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If

                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                ' GetOpportunities returning Nothing is treated the same as an
                                ' empty list.
                                Dim oList As Act.Framework.Opportunities.OpportunityList = activities(0).GetOpportunities
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Example: one selected activity with 2 opportunities gives the text with 2 and an
                ' enabled item.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the opportunities of the one selected calendar activity. It uses the popup's
        ''' selection order and checks, so it acts only when the popup would have enabled the item.
        ''' </summary>
        Public Sub Calendar_GotoOpportunity_Click( _
            ByVal ctxMenuItem As ActContextMenuItem)
            Dim iNum As Integer = 0
            Dim activities() As Act.Framework.Activities.Activity = Nothing
            Try
                If Not ctxMenuItem.CalendarUI Is Nothing Then
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is Act.UI.Widgets.ActivityListBox Then
                        Dim oListB As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
                        If oListB.SelectedItem Is Nothing = False Then
                            Dim activityItem As ActivityListItem = TryCast(oListB.SelectedItem, ActivityListItem)
                            activities = New Act.Framework.Activities.Activity(0) {}
                            activities(0) = TryCast(activityItem.Tag, Act.Framework.Activities.Activity)
                        End If
                    Else
                        ' Fetches the calendar's selection by reflection when the menu was not
                        ' opened on an activity list box.
                        activities = TryCast(Reflect.InvokeMethod( _
                            ctxMenuItem.CalendarUI, _
                            "GetSelectedActivities", _
                            Nothing, _
                            False),  _
                            Act.Framework.Activities.Activity())
                    End If
                    If Not activities Is Nothing Then
                        If activities.Length = 1 Then
                            If Not activities(0) Is Nothing Then
                                Dim oList As Act.Framework.Opportunities.OpportunityList = activities(0).GetOpportunities
                                If Not oList Is Nothing Then
                                    iNum = oList.Count
                                    If iNum > 0 Then
                                        ' Only a nonempty OpportunityList is passed to the show
                                        ' method.
                                        ActGlobal.showOpportunityList(Me.oActApp, oList)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' History tab version of the contact popup. The selection comes from
        ''' HistoryStriker.SelectedHistories, and only a single selected history counts. Example:
        ''' one history with 2 contacts gives the text with 2 and an enabled item; two selected
        ''' histories give 0 and a disabled item.
        ''' </summary>
        Public Sub TabHistory_GotoContact_Popup( _
                            ByVal ctxMenuItem As ActContextMenuItem)
            Try
                ' Returns before any lookup when there is no menu item to update.
                If ctxMenuItem.MenuItem Is Nothing Then
                    Return
                End If

                Dim bEnabled As Boolean = False
                Dim iNum As Integer = 0
                ' Without a HistoryStriker, the item is left disabled and showing zero.
                If Not ctxMenuItem.HistoryStriker Is Nothing Then

                    ' SelectedHistories is used without its own Nothing check; if it were missing,
                    ' the exception would go to the catch block.
                    If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 Then
                        ' The history's ContactList may be Nothing, which is treated like an empty
                        ' list.
                        If Not ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList Is Nothing Then
                            iNum = ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList.Count
                            If iNum > 0 Then
                                bEnabled = True
                            End If
                        End If
                    End If
                End If
                ' Text and enabled state are written on every path that gets past the early
                ' return.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, iNum)
                ctxMenuItem.MenuItem.Enabled = bEnabled

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the contacts of the one selected history. It returns at once when there is no
        ''' HistoryStriker, and otherwise applies the popup's single-selection and nonempty checks.
        ''' </summary>
        Public Sub TabHistory_GotoContact_Click( _
              ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.HistoryStriker Is Nothing Then
                    Return
                End If

                If Not ctxMenuItem.HistoryStriker Is Nothing Then

                    ' Exactly one history must be selected; with several selected the click does
                    ' nothing.
                    If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 Then
                        If Not ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList Is Nothing Then
                            If ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList.Count > 0 Then
                                ' The history's own ContactList is shown directly. Unlike the task
                                ' and calendar handlers, no new list is built and no sort criteria
                                ' are applied.
                                Dim oList As Act.Framework.Contacts.ContactList = ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList

                                ActGlobal.showContactList(Me.oActApp, oList)
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Failures while reading the history selection or showing the list end in a
                ' message box.
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

    End Class

End Namespace
