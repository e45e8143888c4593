' Extends the calendar's activity context menu and the history tab's context menu with commands
' that link the selected record to the contact, group, company or opportunity currently chosen in
' the application state. Each command is a pair of handlers. A Popup handler runs when the menu
' opens: it finds the single selected record, sets the item's caption (with the current record's
' name when there is one), and enables the item only when that record is not linked yet. A Click
' handler works out the same selection again, asks for confirmation and writes the link with
' Update. Activities come from an ActivityListBox's selected item or, for other source controls,
' from the calendar view's GetSelectedActivities method called by reflection. Every handler
' catches its own exceptions and reports them through ErrorMsgBox instead of letting them reach
' the host menu.
Imports System
Imports System.Web
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Management
Imports System.Runtime.Remoting


Imports MSReg4Lib
Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.History
Imports Act.UI
Imports Act.UI.Widgets
Imports Act.Framework.Opportunities
Imports Act.Framework.Companies
Imports Act.Framework.ActFiles
Imports Act.Framework.Activities.ActivityValues
Imports Act.Framework.Filters
Imports Act.Framework.Security
Imports Act.Framework.ActFiles.ActFileValues
Imports Act.Framework.Views
Imports Act.Framework.Widgets
Imports Act.Framework.Opportunities.OpportunityValues
Imports Act.Framework.Companies.CompanyValues
Imports Act.Framework.Groups.GroupValues
Imports Act.Framework.Contacts.ContactValues
Imports Act.Framework.Config
Imports Act.Framework.History.HistoryValues
Imports Act.UI.Views
Imports Act.UI.Calendar
Imports Act.UI.Dialogs

Imports Act.Shared
Imports Act.Shared.Diagnostics
Imports Act.Shared.Collections
Imports Act.Shared.Utilities
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Config

Imports Act.UI.Core

Imports Act.UI.Activities.Views
Imports Act.UI.Opportunities.Views
Imports Act.UI.Calendar.Views


Namespace ActPlus

    Partial Public Class ActPlusClass
        Implements IPlugin, IHasErrorManager

#Region "Common"

#End Region

#Region "Activity Extensions"

        '+++ Link To Current Contact
        Public Sub Calendar_LinkToCurrentContact_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                ' Without a menu item there is no caption or enabled state to set, so the handler
                ' returns at once and also skips the ItemsChanged call.
                If IsNothing(ctxMenuItem.MenuItem) = True Then
                    Exit Sub
                End If

                ' The command starts disabled. Only a single selected activity that lacks the
                ' current contact turns it on, so any other outcome leaves it off.
                Dim bEnabled As Boolean = False

                ' Stays Nothing unless exactly one activity is selected and a current contact
                ' exists. It decides between the plain caption and the named caption below.
                Dim sContact As String = Nothing

                ' CalendarUI is required even when the menu comes from an ActivityListBox. Without
                ' it the item ends up disabled with the plain caption.
                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    ' A list box source takes precedence and its selected item is used. The
                    ' calendar view is asked for its selection only for other source controls.
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        ' With nothing selected in the list box, oActivities stays Nothing and the
                        ' single-activity test below disables the command.
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            ' Wraps the item's Tag in a one-element array so both sources feed the
                            ' same test. A Tag that is not an Activity becomes a Nothing element,
                            ' which the test below rejects.
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        ' Called by reflection with no arguments. A result that is Nothing or not
                        ' an Activity array becomes Nothing through TryCast, which disables the
                        ' command.
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If

                    ' AndAlso short-circuits, so oActivities(0) is read only when the array exists
                    ' and holds exactly one entry. For example, with two activities selected
                    ' Length is 2. sContact then stays Nothing, and the menu shows the plain,
                    ' disabled caption even though a current contact exists.
                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        ' The contact's full name is captured before the link test. The caption
                        ' therefore names the contact even when the command ends up disabled
                        ' because the link already exists.
                        If IsNothing(oActApp.ApplicationState.CurrentContact) = False Then
                            sContact = oActApp.ApplicationState.CurrentContact.FullName
                            ' An activity with no contact collection has nothing to add the
                            ' contact to, so the command stays disabled.
                            If IsNothing(oActivities(0).ActivityContacts) = True Then
                                bEnabled = False
                            Else
                                bEnabled = True
                                ' Assumes the contact is not linked until a match is found. The
                                ' loop stops at the first ActivityContact whose Key equals the
                                ' current contact's ID, so matching is by ID rather than by
                                ' object.
                                For Each actContact As ActivityContact In oActivities(0).ActivityContacts
                                    If actContact.Key.Equals(oActApp.ApplicationState.CurrentContact.ID) = True Then
                                        bEnabled = False
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' A null name and an empty name both fall back to the generic caption, so a
                ' current contact with an empty full name looks as if none were set.
                If String.IsNullOrEmpty(sContact) = True Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
                Else
                    ' The resource string is a format string whose placeholder receives the name.
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sContact)
                End If
                ' Caption and enabled state are written on every path that gets this far. A menu
                ' opened again for another selection therefore shows values computed for that
                ' selection.
                ctxMenuItem.MenuItem.Enabled = bEnabled
                ' Calls the context menu's ItemsChanged method by reflection with the argument 0
                ' once the item has been changed. Its return value is ignored.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch oEx As Exception
                ' An exception anywhere above, including in the reflective calls, is shown to the
                ' user. The caption and enabled state may then keep their previous values.
                ErrorMsgBox(oEx)
            End Try
        End Sub

        ''' <summary>
        ''' Performs the link that Calendar_LinkToCurrentContact_Popup offers. It repeats the
        ''' selection steps instead of relying on state from the popup, so it acts on the activity
        ''' selected at click time.
        ''' </summary>
        Public Sub Calendar_LinkToCurrentContact_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try

                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If
                    ' Same single-activity rule as the popup. An empty, multiple or unreadable
                    ' selection silently does nothing.
                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentContact) = False Then
                            ' The question is formatted with the item kind from
                            ' ResSybeVel.Activity and the contact's full name. Answering No leaves
                            ' the activity unchanged.
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Activity, oActApp.ApplicationState.CurrentContact.FullName), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                                ' Adds the contact directly to the activity's contact collection.
                                ' The already-linked test and the test that ActivityContacts is
                                ' not Nothing both live in the popup handler, which enables the
                                ' item only when both pass.
                                oActivities(0).ActivityContacts.Add(oActApp.ApplicationState.CurrentContact)
                                ' Update is called after the change so that the modified activity
                                ' is written back.
                                oActivities(0).Update()
                            End If
                        End If
                    End If
                End If

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        '+++ Link To Current Group
        Public Sub Calendar_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Builds the group caption and enabled state the same way as the contact version.
            ' Membership is tested with GetGroups.Contains against the current group object
            ' instead of comparing IDs.
            Try
                If IsNothing(ctxMenuItem.MenuItem) = True Then
                    Exit Sub
                End If

                Dim bEnabled As Boolean = False
                Dim sGroup As String = Nothing

                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If

                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentGroup) = False Then
                            sGroup = oActApp.ApplicationState.CurrentGroup.Name
                            ' Unlike the activity contact case, an activity whose GetGroups
                            ' returns Nothing counts as having no groups, so the command is
                            ' enabled. When the result is not Nothing, GetGroups is called a
                            ' second time for the Contains test.
                            If IsNothing(oActivities(0).GetGroups) = True Then
                                bEnabled = True
                            ElseIf oActivities(0).GetGroups.Contains(oActApp.ApplicationState.CurrentGroup) = False Then
                                bEnabled = True
                            End If
                        End If
                    End If
                End If

                ' As with contacts, a group with a null or empty name gets the plain caption, even
                ' though the command may still be enabled.
                If String.IsNullOrEmpty(sGroup) = True Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sGroup)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        Public Sub Calendar_LinkToCurrentGroup_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Links the current group to the single selected activity after confirmation, using
            ' the popup's selection steps.
            Try
                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If
                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentGroup) = False Then
                            ' The question names the activity item kind and the current group's
                            ' name. Answering No leaves the groups untouched.
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Activity, oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                                ' The status form gets a fixed title, the generic link caption, an
                                ' empty second line and the plugin logo. It is passed to addGroup
                                ' and is neither shown nor closed in this method.
                                Dim Status As New StatusForm1
                                Status.lblTitle.Text = "ACTPlus"
                                Status.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                                Status.lblInfo2.Text = String.Empty
                                Status.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                ' The list object is created around oActApp and loaded from the
                                ' activity's existing groups before addGroup. Its List then
                                ' replaces the activity's groups.
                                Dim oList As New DalraRel.SybeVel6.Plugin.Entity.ActGroupList(oActApp)
                                oList.loadByGroupList(oActivities(0).GetGroups)
                                oList.addGroup(Status, oActApp.ApplicationState.CurrentGroup)
                                ' SetGroups replaces the activity's groups with the rebuilt list.
                                ' Update then writes the change.
                                oActivities(0).SetGroups(oList.List)
                                oActivities(0).Update()
                            End If
                        End If
                    End If
                End If

            Catch oEx As Exception
                ' Errors from the list classes, SetGroups or Update all end here, so a partly
                ' applied change is reported but not rolled back in this method.
                ErrorMsgBox(oEx)
            End Try
        End Sub

        '+++ Link To Current Company
        Public Sub Calendar_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Company version of the popup. It uses the current company's Name for the caption and
            ' GetCompanies.Contains for the link test.
            Try
                If IsNothing(ctxMenuItem.MenuItem) = True Then
                    Exit Sub
                End If

                Dim bEnabled As Boolean = False
                Dim sCompany As String = Nothing

                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If

                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentCompany) = False Then
                            sCompany = oActApp.ApplicationState.CurrentCompany.Name
                            ' A Nothing company list enables the command, the same as the group
                            ' case. Otherwise GetCompanies is queried again and the command is
                            ' enabled only if the current company is absent.
                            If IsNothing(oActivities(0).GetCompanies) = True Then
                                bEnabled = True
                            ElseIf oActivities(0).GetCompanies.Contains(oActApp.ApplicationState.CurrentCompany) = False Then
                                bEnabled = True
                            End If
                        End If
                    End If
                End If

                If String.IsNullOrEmpty(sCompany) = True Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sCompany)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        Public Sub Calendar_LinkToCurrentCompany_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Links the current company to the single selected activity after confirmation, using
            ' the same selection steps as its popup.
            Try
                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If
                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentCompany) = False Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.Activity, oActApp.ApplicationState.CurrentCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                                Dim Status As New StatusForm1
                                Status.lblTitle.Text = "ACTPlus"
                                Status.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                                Status.lblInfo2.Text = String.Empty
                                Status.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                ' Loads the activity's existing companies into the list before
                                ' addCompany, with the status form passed along. The resulting
                                ' List replaces the activity's companies.
                                Dim oList As New DalraRel.SybeVel6.Plugin.Entity.ActCompanyList(oActApp)
                                oList.loadByCompanyList(oActivities(0).GetCompanies)
                                oList.addCompany(Status, oActApp.ApplicationState.CurrentCompany)
                                ' SetCompanies followed by Update writes the rebuilt company list
                                ' back to the activity.
                                oActivities(0).SetCompanies(oList.List)
                                oActivities(0).Update()
                            End If
                        End If
                    End If
                End If

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        '+++ Link To Current Opportunity
        Public Sub Calendar_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Opportunity version of the popup. It uses the current opportunity's Name for the
            ' caption and GetOpportunities.Contains for the link test.
            Try
                If IsNothing(ctxMenuItem.MenuItem) = True Then
                    Exit Sub
                End If

                Dim bEnabled As Boolean = False
                Dim sOpportunity As String = Nothing

                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If

                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentOpportunity) = False Then
                            sOpportunity = oActApp.ApplicationState.CurrentOpportunity.Name
                            ' A Nothing opportunity list enables the command. Otherwise it is
                            ' enabled only when the current opportunity is not among the
                            ' activity's opportunities.
                            If IsNothing(oActivities(0).GetOpportunities) = True Then
                                bEnabled = True
                            ElseIf oActivities(0).GetOpportunities.Contains(oActApp.ApplicationState.CurrentOpportunity) = False Then
                                bEnabled = True
                            End If
                        End If
                    End If
                End If

                If String.IsNullOrEmpty(sOpportunity) = True Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, sOpportunity)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        Public Sub Calendar_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Links the current opportunity to the single selected activity after confirmation,
            ' following the group and company pattern.
            Try
                If IsNothing(ctxMenuItem.CalendarUI) = False Then
                    Dim oActivities() As Activity = Nothing
                    If TypeOf (ctxMenuItem.ContextMenu.SourceControl) Is ActivityListBox Then
                        Dim oLb As ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, ActivityListBox)
                        If oLb.SelectedItem IsNot Nothing Then
                            Dim oActLI As ActivityListItem = TryCast(oLb.SelectedItem, ActivityListItem)
                            oActivities = New Activity() {TryCast(oActLI.Tag, Activity)}
                        End If
                    Else
                        oActivities = TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Activity())
                    End If
                    If IsNothing(oActivities) = False AndAlso oActivities.Length = 1 AndAlso IsNothing(oActivities(0)) = False Then
                        If IsNothing(oActApp.ApplicationState.CurrentOpportunity) = False Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.Activity, oActApp.ApplicationState.CurrentOpportunity.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then
                                Dim Status As New StatusForm1
                                Status.lblTitle.Text = "ACTPlus"
                                Status.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                                Status.lblInfo2.Text = String.Empty
                                Status.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                ' Loads the activity's existing opportunities into the list, then
                                ' calls addOpportunity with the status form. The resulting List is
                                ' written back.
                                Dim oList As New DalraRel.SybeVel6.Plugin.Entity.ActOpportunityList(oActApp)
                                oList.loadByOpportunityList(oActivities(0).GetOpportunities)
                                oList.addOpportunity(Status, oActApp.ApplicationState.CurrentOpportunity)
                                ' SetOpportunities replaces the activity's opportunities, and
                                ' Update writes the change.
                                oActivities(0).SetOpportunities(oList.List)
                                oActivities(0).Update()
                            End If
                        End If
                    End If
                End If

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

#End Region

#Region "History Extensions"

        '+++ Link To Current Contact
        Public Sub TabHistory_LinkToCurrentContact_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' The history popup reads its selection from HistoryStriker instead of a calendar
            ' view. Exactly one selected history and a current contact must be present, all tested
            ' in one combined condition.
            Try
                If IsNothing(ctxMenuItem.MenuItem) = True Then
                    Exit Sub
                End If

                Dim bEnabled As Boolean = False
                Dim sContact As String = Nothing

                ' AndAlso evaluates left to right, so SelectedHistories is read only when
                ' HistoryStriker exists. With zero or several histories selected, sContact stays
                ' Nothing and the item shows the plain, disabled caption.
                If IsNothing(ctxMenuItem.HistoryStriker) = False AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso IsNothing(oActApp.ApplicationState.CurrentContact) = False Then
                    sContact = oActApp.ApplicationState.CurrentContact.FullName
                    ' A history whose ContactList is Nothing counts as having no contacts and
                    ' enables the command. The activity contact popup disables in that case.
                    ' Membership here is tested with Contains on the contact object.
                    If IsNothing(ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList) = True Then
                        bEnabled = True
                    ElseIf ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList.Contains(oActApp.ApplicationState.CurrentContact) = False Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sContact) = True Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sContact)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        Public Sub TabHistory_LinkToCurrentContact_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Links the current contact to the single selected history after confirmation.
            Try
                ' Returns early when there is no HistoryStriker. The following condition repeats
                ' that test, so the two checks overlap.
                If IsNothing(ctxMenuItem.HistoryStriker) = True Then
                    Exit Sub
                End If

                If IsNothing(ctxMenuItem.HistoryStriker) = False AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso IsNothing(oActApp.ApplicationState.CurrentContact) = False Then
                    ' Passes ResSybeVel.History as the item kind, so the question names a
                    ' history entry rather than an activity.
                    If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.History, oActApp.ApplicationState.CurrentContact.FullName), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                        ' Same status form setup as the activity links: fixed title, the generic
                        ' contact caption, an empty second line and the logo. It is passed to
                        ' addContact.
                        Dim Status As New StatusForm1
                        Status.lblTitle.Text = "ACTPlus"
                        Status.lblInfo1.Text = ResACTPlus.LinkToCurrentContact
                        Status.lblInfo2.Text = String.Empty
                        Status.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' Unlike the activity contact click, the history path rebuilds the contact
                        ' list through ActContactList, loaded from the history's current
                        ' ContactList, before adding the current contact.
                        Dim oList As New DalraRel.SybeVel6.Plugin.Entity.ActContactList(oActApp)
                        oList.loadByContactList(ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList)
                        oList.addContact(Status, oActApp.ApplicationState.CurrentContact)
                        ' Assigning ContactList replaces the history's contacts with the rebuilt
                        ' list. Update follows so that the history is written back.
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList = oList.List
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                    End If
                End If

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        '+++ Link To Current Group
        Public Sub TabHistory_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Group version of the history popup. It needs one selected history and a current
            ' group, and tests the history's GroupList.
            Try
                If IsNothing(ctxMenuItem.MenuItem) = True Then
                    Exit Sub
                End If

                Dim bEnabled As Boolean = False
                Dim sGroup As String = Nothing

                If IsNothing(ctxMenuItem.HistoryStriker) = False AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso IsNothing(oActApp.ApplicationState.CurrentGroup) = False Then
                    sGroup = oActApp.ApplicationState.CurrentGroup.Name
                    ' A Nothing GroupList enables the command. Otherwise it is enabled only when
                    ' the current group is not already in the list.
                    If IsNothing(ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList) = True Then
                        bEnabled = True
                    ElseIf ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList.Contains(oActApp.ApplicationState.CurrentGroup) = False Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sGroup) = True Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sGroup)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch oEx As Exception
                ErrorMsgBox(oEx)
            End Try
        End Sub

        Public Sub TabHistory_LinkToCurrentGroup_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            ' Links the current group to the single selected history after confirmation, with the
            ' same early return and repeated test as the contact version.
            Try
                If IsNothing(ctxMenuItem.HistoryStriker) = True Then
                    Exit Sub
                End If

                If IsNothing(ctxMenuItem.HistoryStriker) = False AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso IsNothing(oActApp.ApplicationState.CurrentGroup) = False Then
                    ' The question uses ResSybeVel.History as the item kind together with the
                    ' group's name.
                    If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.History, oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                        Dim Status As New StatusForm1
                        Status.lblTitle.Text = "ACTPlus"
                        Status.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                        Status.lblInfo2.Text = String.Empty
                        Status.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' The list is loaded from the history's existing GroupList before
                        ' addGroup, so the assigned list contains the earlier groups as well as
                        ' the new one.
                        Dim oList As New DalraRel.SybeVel6.Plugin.Entity.ActGroupList(oActApp)
                        oList.loadByGroupList(ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList)
                        oList.addGroup(Status, oActApp.ApplicationState.CurrentGroup)
                        ' Replaces the history's groups with the rebuilt list, then Update writes
                        ' the change.
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList = oList.List
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                    End If
                End If

            Catch oEx As Exception
                ' Any failure while rebuilding or saving the group list is reported here and not
                ' raised further.
                ErrorMsgBox(oEx)
            End Try
        End Sub

#End Region

    End Class

End Namespace
