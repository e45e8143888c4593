' Context-menu handlers that let the user jump from one selected activity or history entry to the
' opportunities, contacts, groups or companies linked to it. Each Popup handler runs when the menu
' opens: it finds the current selection, counts the linked records, writes that count into the
' item text, and enables the item only when exactly one entry is selected and the count is above
' zero. Each matching Click handler repeats the same lookup on its own instead of reusing anything
' from the Popup, because the two share no state. It then passes the found list, together with the
' shared oActApp, to a show helper. The selection comes from the task view, from the calendar or
' its activity list box, or from the history tab's HistoryStriker. Every handler catches all
' exceptions and reports them in a message box.
Imports Microsoft.Win32

Imports Microsoft.VisualBasic
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.ActPlus.ActGlobal
Imports DalraRel.SybeVel5.Plugin.ActPlus

Imports Act.Framework
Imports Act.Shared.Collections
Imports Act.Shared.Data
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Widgets
Imports Act.UI.ActivityViews

Imports Act.Framework.Activities
Imports Act.Framework.Timers
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager

    ''' <summary>
    ''' Auto-implemented property backing IPlugin.Enabled; none of the handlers below check it.
    ''' </summary>
    Public Property Enabled As Boolean Implements IPlugin.Enabled

#Region "MenuItemsUsed"

#Region "Menu TaskView"

    ''' <summary>
    ''' Runs as the task view's context menu opens. The counter and flag start at 0 and False, so
    ''' every failed check below still yields a label showing 0 and a disabled item. For example,
    ''' one selected task linked to 2 opportunities gives the count 2 and an enabled item, while two
    ''' selected tasks give 0 and a disabled item.
    ''' </summary>
    Public Sub TaskView_GotoOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Without a menu item there is nothing to relabel, so the handler stops before doing
            ' any lookup.
            If ctxMenuItem.MenuItem Is Nothing Then Return
            Dim isEnabled As Boolean = False
            Dim opportunitieCount As Integer = 0

            Dim currentTaskView As TaskView = Nothing
            ' TryCast yields Nothing when the current view is not a TaskView, which skips the
            ' lookup and leaves the item disabled.
            currentTaskView = TryCast(getCurrentViewControl(Me.oActApp), TaskView)

            If Not currentTaskView Is Nothing Then

                Dim acts() As Activity = currentTaskView.SelectedActivities

                ' Only a single selected activity qualifies; an empty selection or several
                ' selected tasks fall through with the count still 0. The AndAlso chain keeps
                ' acts(0) from being read when the array is Nothing or empty.
                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then
                    ' The opportunity list is tested for Nothing before its Count is read, so an
                    ' activity without a list behaves like one with zero opportunities.
                    Dim opportunities As OpportunityList = acts(0).GetOpportunities
                    If Not opportunities Is Nothing Then
                        opportunitieCount = opportunities.Count
                        If opportunitieCount > 0 Then
                            isEnabled = True

                        End If
                    End If
                End If
            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, opportunitieCount)
            ' Text and Enabled are assigned only here at the end, after all lookups, so both
            ' always describe the same selection.
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            ' Exceptions are shown to the user with the handler name and ex.ToString rather than
            ' passed on to the host. If the exception is raised before the final assignments, the
            ' item keeps the label and state it had when it was last opened.
            MsgBox("Fehler in ActPlusClass.TaskView_GotoOpportunity_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Click counterpart of the Popup above. It reads the current task view selection again rather
    ''' than trusting the Popup's result, and it never touches ctxMenuItem.MenuItem, so it needs no
    ''' Nothing check for it.
    ''' </summary>
    Public Sub TaskView_GotoOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try

            ' Used only for the greater-than-zero test; with zero linked opportunities nothing is
            ' shown.
            Dim opportunitieCount As Integer = 0

            Dim currentTaskView As TaskView = Nothing
            currentTaskView = TryCast(getCurrentViewControl(Me.oActApp), TaskView)

            If Not currentTaskView Is Nothing Then

                Dim acts() As Activity = currentTaskView.SelectedActivities

                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then
                    Dim opportunities As OpportunityList = acts(0).GetOpportunities
                    If Not opportunities Is Nothing Then
                        opportunitieCount = opportunities.Count
                        ' The conditions match the Popup's enabling rule, so the list opens only
                        ' in the situation where the Popup would have enabled the item.
                        If opportunitieCount > 0 Then

                            'show the opportunities
                            showOpportunityList(Me.oActApp, opportunities)


                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TaskView_GotoOpportunity_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

#End Region 'Menu TaskView

#Region "CalendarUI"

    ''' AppointmentUI "Gehe zu Kontakt" im Kontextmenü
    Public Sub Calendar_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Calendar handlers take the selection from one of two sources, depending on which control
        ' opened the menu. Both branches end in an Activity array that is then checked the same
        ' way.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim contactCount As Integer = 0

            ' Without a CalendarUI the whole lookup is skipped, even when the menu came from the
            ' activity list box, and the item shows 0 and stays disabled.
            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                ' ContextMenu.SourceControl identifies the control the menu was opened on. When
                ' that control is the ActivityListBox, the list's selected entry is used instead
                ' of the calendar's own selection.
                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    ' With no selected list entry, acts stays Nothing and the item ends up
                    ' disabled.
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        ' The Activity travels in the list item's Tag. Wrapping it in a
                        ' one-element array lets both branches share the Length = 1 check. A Tag
                        ' that is not an Activity gives a Nothing element, which the later acts(0)
                        ' check rejects.
                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                ' In the calendar branch the selection comes from calling GetSelectedActivities by
                ' name through Reflect.InvokeMethod, and TryCast turns any result that is not an
                ' Activity array into Nothing. From here on both sources are treated alike:
                ' exactly one non-Nothing activity is required.
                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then
                    ' Contacts are read from the activity's ActivityContacts collection, which is
                    ' checked for Nothing before Count. For example, an appointment with 3
                    ' contacts gives contactCount 3 and an enabled item.
                    If Not acts(0).ActivityContacts Is Nothing Then
                        contactCount = acts(0).ActivityContacts.Count

                        If contactCount > 0 Then
                            isEnabled = True
                        End If
                    End If
                End If

            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, contactCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoContact_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Kontakt" 
    Public Sub Calendar_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        ' Repeats the Popup's two-source selection lookup, then turns the single activity's
        ' contacts into a ContactList for display.
        Try
            Dim contactCount As Integer = 0

            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then
                    If Not acts(0).ActivityContacts Is Nothing Then
                        contactCount = acts(0).ActivityContacts.Count

                        ' Nothing is built or shown for an activity without contacts, matching the
                        ' disabled state the Popup gives it.
                        If contactCount > 0 Then

                            Dim contacts As ContactList

                            ' CurrentContactList is tested first because its SortCriteria is read
                            ' only when a current list exists. Otherwise Nothing is passed as the
                            ' sort criteria. In both cases the whole one-element acts array is
                            ' handed to ActivityContactArrayAsContactList.
                            If Not Me.oActApp.ApplicationState.CurrentContactList Is Nothing Then
                                contacts = Me.oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(acts, Me.oActApp.ApplicationState.CurrentContactList.SortCriteria)
                            Else
                                contacts = Me.oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(acts, Nothing)
                            End If
                            ' The list built from the activity, not the raw ActivityContacts
                            ' collection, is what showContactList receives.
                            showContactList(Me.oActApp, contacts)

                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoContact_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Gruppen" im Kontextmenü
    Public Sub Calendar_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Same two-source selection as the contact handlers, but this one counts groups returned
        ' by GetGroups, which is checked for Nothing before Count.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim groupCount As Integer = 0

            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                ' A multi-selection in the calendar leaves groupCount at 0, so the label shows 0
                ' even when each selected appointment belongs to groups.
                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then


                    Dim groups As GroupList = acts(0).GetGroups
                    If Not groups Is Nothing Then
                        groupCount = groups.Count
                        If groupCount > 0 Then
                            isEnabled = True
                        End If
                    End If

                End If

            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, groupCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoGroup_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Gruppen"
    Public Sub Calendar_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
        ' Opens showGroupList with the GroupList from GetGroups, but only when exactly one
        ' activity is selected and it has at least one group.
        Try
            Dim groupCount As Integer = 0

            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                ' Same single-activity rule as in the Popup; the group list is fetched only after
                ' this check passes.
                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then


                    Dim groups As GroupList = acts(0).GetGroups
                    If Not groups Is Nothing Then
                        groupCount = groups.Count
                        If groupCount > 0 Then

                            'show the group
                            showGroupList(Me.oActApp, groups)

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoGroup_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Firma" im Kontextmenü
    Public Sub Calendar_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Counts the companies returned by GetCompanies. For example, one appointment linked to 1
        ' company labels the item with 1 and enables it.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim companyCount As Integer = 0

            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                ' Zero linked companies leave the count at 0 and the item disabled, the same as a
                ' missing list.
                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then

                    Dim companies As CompanyList = acts(0).GetCompanies
                    If Not companies Is Nothing Then
                        companyCount = companies.Count
                        If companyCount > 0 Then
                            isEnabled = True
                        End If
                    End If

                End If

            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, companyCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoCompany_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Firmen"
    Public Sub Calendar_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
        ' Same lookup as the company Popup; the CompanyList from GetCompanies goes to
        ' showCompanyList only when it holds at least one company.
        Try
            Dim companyCount As Integer = 0

            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then

                    Dim companies As CompanyList = acts(0).GetCompanies
                    If Not companies Is Nothing Then
                        companyCount = companies.Count
                        If companyCount > 0 Then

                            'show the companies
                            showCompanyList(Me.oActApp, companies)

                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoCompany_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Geschäftschance"
    Public Sub Calendar_GotoOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Calendar version of the task view opportunity Popup. It differs only in where the
        ' selected activities come from, and it uses the same resource text.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim opportunitieCount As Integer = 0


            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                ' One non-Nothing activity is needed before GetOpportunities is called. Otherwise
                ' the label shows 0 and the item stays disabled.
                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then

                    Dim opportunities As OpportunityList = acts(0).GetOpportunities
                    If Not opportunities Is Nothing Then
                        opportunitieCount = opportunities.Count
                        If opportunitieCount > 0 Then
                            isEnabled = True
                        End If
                    End If
                End If

            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, opportunitieCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoOpportunity_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' AppointmentUI "Gehe zu Geschäftschance" 
    Public Sub Calendar_GotoOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
        ' Re-reads the calendar or list box selection and passes the activity's OpportunityList to
        ' showOpportunityList when it is non-empty.
        Try
            Dim opportunitieCount As Integer = 0

            If ctxMenuItem.CalendarUI IsNot Nothing Then

                Dim acts As Activity() = Nothing

                If TypeOf ctxMenuItem.ContextMenu.SourceControl Is ActivityListBox Then
                    'called by the ActivityListBox

                    Dim listbox As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                    If listbox.SelectedItem IsNot Nothing Then
                        Dim selectedActivity As ActivityListItem = TryCast(listbox.SelectedItem, ActivityListItem)

                        acts = New Activity() {TryCast(selectedActivity.Tag, Activity)}
                    End If
                Else
                    'called by the CalendarUI
                    acts = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                End If

                If Not acts Is Nothing AndAlso acts.Length = 1 AndAlso Not acts(0) Is Nothing Then
                    Dim opportunities As OpportunityList = acts(0).GetOpportunities
                    If Not opportunities Is Nothing Then
                        opportunitieCount = opportunities.Count
                        If opportunitieCount > 0 Then

                            'show the opportunities
                            showOpportunityList(Me.oActApp, opportunities)


                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.Calendar_GotoOpportunity_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

#End Region 'CalendarUI

#Region "Menu TabHistory"


    ''' TabHistory "Gehe zu Kontakt" im Kontextmenu
    Public Sub TabHistory_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' History tab handlers read the selection from
        ' ctxMenuItem.HistoryStriker.SelectedHistories. Each selected history carries its own
        ' ContactList, GroupList, CompanyList and OpportunityList, so neither an activity lookup
        ' nor reflection is needed here.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim contactCount As Integer = 0

            ' Without a HistoryStriker, the label is still written with a count of 0 and the item
            ' is disabled.
            If Not ctxMenuItem.HistoryStriker Is Nothing Then
                ' Exactly one selected history is required. AndAlso keeps SelectedHistories(0)
                ' from being read when nothing or several entries are selected.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList Is Nothing Then
                    contactCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList.Count()

                    ' For example, one selected history linked to 4 contacts labels the item with
                    ' 4 and enables it.
                    If contactCount > 0 Then
                        isEnabled = True
                    End If
                End If
            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, contactCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoContact_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' TabHistory "Gehe zu Kontakt" 
    Public Sub TabHistory_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Returns before any part of the SelectedHistories chain is evaluated when there is no
            ' HistoryStriker.
            If ctxMenuItem.HistoryStriker Is Nothing Then Exit Sub
            ' All conditions sit in one AndAlso chain, so SelectedHistories(0) and its ContactList
            ' are read only after the count and Nothing checks have passed. This matches the
            ' Popup's enabling rule.
            If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList.Count > 0 Then
                'show the contacts

                Dim contacts As ContactList
                ' The history's own ContactList is shown as it is, unlike the calendar handler,
                ' which builds a new list with sort criteria.
                contacts = ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList

                showContactList(Me.oActApp, contacts)
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoContact_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' TabHistory "Gehe zu Gruppe" im Kontextmenü
    Public Sub TabHistory_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Same rule applied to the history's GroupList. For example, one selected history in 2
        ' groups gives the count 2 and an enabled item.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim groupCount As Integer = 0

            If Not ctxMenuItem.HistoryStriker Is Nothing Then
                ' The GroupList is tested for Nothing before Count, so a history without groups
                ' yields 0 and a disabled item.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList Is Nothing Then
                    groupCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList.Count

                    If groupCount > 0 Then
                        isEnabled = True
                    End If
                End If
            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, groupCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoGroup_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' TabHistory "Gehe zu Gruppe" 
    Public Sub TabHistory_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Stops at once when no HistoryStriker is present, before the selection chain below is
            ' evaluated.
            If ctxMenuItem.HistoryStriker Is Nothing Then Exit Sub

            ' Single selection, a non-Nothing GroupList and at least one group are all required
            ' before showGroupList is called, just as the Popup requires them for enabling.
            If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList.Count > 0 Then
                'show the Group

                Dim groups As GroupList
                groups = ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList

                showGroupList(Me.oActApp, groups)
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoGroup_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' TabHistory "Gehe zu  Firma" 
    Public Sub TabHistory_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Same pattern with the history's CompanyList. Selecting two histories gives 0 and a
        ' disabled item, whatever companies they hold.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim companyCount As Integer = 0

            If Not ctxMenuItem.HistoryStriker Is Nothing Then
                ' The count is read only after exactly one history is confirmed and its
                ' CompanyList is not Nothing.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing Then
                    companyCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Count

                    If companyCount > 0 Then
                        isEnabled = True
                    End If
                End If
            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, companyCount)
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoCompany_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' TabHistory "Gehe zu  Firma"  
    Public Sub TabHistory_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Returns when no HistoryStriker is present, so nothing is shown and no exception
            ' reaches the message box.
            If ctxMenuItem.HistoryStriker Is Nothing Then Exit Sub

            If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Count > 0 Then
                'show the Company

                Dim companies As CompanyList
                companies = ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList

                ' The selected history's CompanyList is passed directly to showCompanyList with
                ' the shared oActApp.
                showCompanyList(Me.oActApp, companies)
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoCompany_Click()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub

    ''' TabHistory "Gehe zu  Geschäftschance" 
    Public Sub TabHistory_GotoOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        ' Same pattern with the history's OpportunityList. Two selected histories give 0 and a
        ' disabled item, whatever opportunities they are linked to.
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Return

            Dim isEnabled As Boolean = False
            Dim opportunityCount As Integer = 0

            If Not ctxMenuItem.HistoryStriker Is Nothing Then
                ' AndAlso guards the index and the Nothing check, so OpportunityList.Count is read
                ' only for a single selected history that has a list.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing Then
                    opportunityCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Count

                    If opportunityCount > 0 Then
                        isEnabled = True
                    End If
                End If
            End If

            'change the context menu item
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, opportunityCount)
            ' As in the other Popup handlers, Enabled follows the count: True only for one
            ' selected history with at least one opportunity.
            ctxMenuItem.MenuItem.Enabled = isEnabled

        Catch ex As Exception
            ' Reports the failure with this handler's name and the full exception text, so the
            ' host menu keeps working after an error.
            MsgBox("Fehler in ActPlusClass.TabHistory_GotoOpportunity_Popup()" & vbCrLf & vbCrLf & _
                        ex.ToString)
        End Try
    End Sub
#End Region 'Menu TabHistory
#End Region 'MenuItemsUsed
End Class
End Namespace
