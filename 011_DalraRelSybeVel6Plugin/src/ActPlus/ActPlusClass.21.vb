' Adds "link to current record" context-menu commands for opportunities and activities. Each
' command has a Popup routine that runs as the menu opens. It sets the item's caption, naming the
' current record when there is one, and enables the item only when exactly one item is selected, a
' current record exists in oActApp.ApplicationState, and the selection is not yet linked to it.
' The matching Click routine checks the same conditions again, asks for a Yes/No confirmation, and
' then writes the link. Activity routines get their selection by calling GetSelectedActivities on
' the tab page by reflection, and the final region routes each wrapper's Popup and Click events
' into these routines.
Imports System.Security.Cryptography
Imports System.Web

Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.Entity
Imports Act.Framework.Categories

Imports System.Management

Imports Act.UI
Imports Act.Framework
Imports Act.UI.Widgets
Imports Act.Shared.Collections
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Tasks
Imports Act.Framework.Opportunities
Imports Act.Framework.Processes
Imports Act.Framework.EntityQueries
Imports Act.Framework.Activities
Imports Act.UI.Calendar
Imports Act.UI.Calendar.Views
Imports Act.Shared.Diagnostics
Imports Act.UI.Activities.Views
Imports Act.UI.Tasks.Views
Imports Act.UI.Contacts
Imports Act.UI.Opportunities.Views
Imports DalraRel.SybeVel6.Plugin.ActPlus
Imports Act.UI.HistoryItems.Views


Namespace ActPlus
Partial Public Class ActPlusClass
	Implements IPlugin
    Implements IHasErrorManager


#Region "Register context menu: Opportunity"

    ''' <summary>
    ''' Links the single selected opportunity to the group that is current in the application. The
    ''' group's ID is passed in a one-element Guid array to UpdateGroups, with Nothing as the second
    ''' argument.
    ''' </summary>
    Private Sub TabOpportunity_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Without an opportunity view attached to this menu wrapper there is no selection to
            ' act on, so the handler leaves quietly.
            If ctxMenuItem.OpportunityStriker Is Nothing Then _
                Exit Sub

            ' AndAlso short-circuits, so the confirmation box appears only after every other
            ' condition holds. With zero, or two or more, selected opportunities, or with no
            ' current group, a click does nothing and shows no message.
            If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
               ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
               Not oActApp.ApplicationState.CurrentGroup Is Nothing AndAlso _
               MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Opportunity, oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then

                ' Index 0 is safe here because the condition above requires exactly one selected
                ' opportunity.
                ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateGroups(New Guid() {oActApp.ApplicationState.CurrentGroup.ID}, Nothing)
            End If

        Catch ex As Exception
            ' Any failure, including one from UpdateGroups, is shown in a message box and is not
            ' passed back to the menu that raised the click.
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the opportunity "link to current company" item before the menu is shown. Example:
    ''' one opportunity is selected, the current company is "X", and X is not in the opportunity's
    ''' company list, so the caption is formatted with "X" and the item is enabled. If there is no
    ''' current company, the generic caption is used and the item is disabled.
    ''' </summary>
    Private Sub TabOpportunity_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Both the caption and the Enabled flag are written to MenuItem, so there is nothing
            ' to do without it.
            If ctxMenuItem.MenuItem Is Nothing Then _
                Exit Sub

            ' These defaults (disabled, no name) remain whenever any check below fails, which
            ' gives the generic, greyed-out item.
            Dim enableCurrentCompanyMenu As Boolean = False
            Dim currentCompanyText As String = Nothing

            If Not ctxMenuItem.OpportunityStriker Is Nothing Then
                If ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
                    If Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                        currentCompanyText = oActApp.ApplicationState.CurrentCompany.Name

                        ' The company list is read once and reused for both the Nothing test and
                        ' the Contains test.
                        Dim companylist As Act.Framework.Companies.CompanyList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies()
                        ' An opportunity that returns no company list is treated as not linked
                        ' yet, so linking is offered.
                        If companylist Is Nothing Then
                            enableCurrentCompanyMenu = True
                        Else
                            ' Contains is given the current company object itself; the item stays
                            ' disabled when that company is already in the list.
                            If Not companylist.Contains(oActApp.ApplicationState.CurrentCompany) Then
                                enableCurrentCompanyMenu = True
                            End If
                        End If
                    End If
                End If
            End If

            ' The name is captured before the link check, so an already-linked company still
            ' appears by name, just disabled. A company with an empty name falls back to the
            ' generic caption.
            If String.IsNullOrEmpty(currentCompanyText) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, currentCompanyText)
            End If

            ' The enabled state is decided separately from the caption text.
            ctxMenuItem.MenuItem.Enabled = enableCurrentCompanyMenu

            ' Calls the context menu's ItemsChanged method by name through Reflect, passing 0,
            ' after the item's text and state have been changed.
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the group click above, but the current company's ID goes to UpdateCompanies.
    ''' The Popup routine's already-linked check is not repeated here.
    ''' </summary>
    Private Sub TabOpportunity_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.OpportunityStriker Is Nothing Then _
                Exit Sub

            ' The confirmation text is built from the Opportunity resource word and the current
            ' company's name. It is only shown when exactly one opportunity is selected and a
            ' current company exists.
            If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
               ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
               Not oActApp.ApplicationState.CurrentCompany Is Nothing AndAlso _
               MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, _
                                    ResSybeVel.Opportunity, oActApp.ApplicationState.CurrentCompany.Name), _
                      MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then

                ' Index 0 is guaranteed by the Length = 1 test in the condition.
                ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateCompanies(New Guid() {oActApp.ApplicationState.CurrentCompany.ID}, Nothing)
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


#End Region



#Region "Register context menu: Activity"

    ''' <summary>
    ''' Prepares the activity "link to current contact" item. The tab page is held as Object, and
    ''' its selection is fetched by calling GetSelectedActivities through reflection.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then _
                Exit Sub

            Dim enableCurrentContactMenu As Boolean = False
            Dim currentContactText As String = Nothing

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                ' TryCast returns Nothing when the reflected call returns anything other than an
                ' Activity array. That leaves the item disabled with the generic caption instead
                ' of throwing.
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 Then
                    If Not activities(0) Is Nothing Then
                        If Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                            ' Contacts are shown by FullName, whereas groups, companies and
                            ' opportunities below use Name.
                            currentContactText = oActApp.ApplicationState.CurrentContact.FullName

                            ' A Nothing contact collection has nothing to add the contact to.
                            If activities(0).ActivityContacts Is Nothing Then
                                enableCurrentContactMenu = False
                            Else
                                ' The item starts enabled and is switched off when a match is
                                ' found. Example: the activity's contacts have keys A and B. If
                                ' the current contact is C, the item stays enabled; if it is B,
                                ' the loop disables it on the second entry and stops.
                                enableCurrentContactMenu = True
                                For Each activitycontact As Act.Framework.Activities.ActivityContact In activities(0).ActivityContacts
                                    ' Each ActivityContact's Key is compared with the current
                                    ' contact's ID using Equals.
                                    If activitycontact.Key.Equals(oActApp.ApplicationState.CurrentContact.ID) Then
                                        enableCurrentContactMenu = False
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If


            If String.IsNullOrEmpty(currentContactText) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, currentContactText)
            End If

            ctxMenuItem.MenuItem.Enabled = enableCurrentContactMenu

            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the current contact to the single selected activity after confirmation. It uses the
    ''' same reflected selection lookup as the Popup routine.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            Dim idx As Integer = 0

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                ' The conditions mirror the Popup routine except for the already-linked scan, so
                ' the click path itself does not check for duplicates.
                If Not activities Is Nothing AndAlso activities.Length = 1 AndAlso _
                    Not activities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing AndAlso _
                    MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Activity, _
                                         oActApp.ApplicationState.CurrentContact.FullName), _
                           MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then

                    ' Update runs after the Add so that the activity is written back with its
                    ' changed contact collection.
                    activities(0).ActivityContacts.Add(oActApp.ApplicationState.CurrentContact)
                    activities(0).Update()

                End If
            End If

        Catch ex As Exception
            ' Errors from the reflection call, the Add or the Update all end up in this message
            ' box.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Same enabling rule as the contact popup, but for groups: a Nothing group list counts as not
    ''' linked, and otherwise Contains decides.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then _
                Exit Sub

            Dim enableCurrentGroupMenu As Boolean = False
            Dim currentGroupText As String = Nothing

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 Then
                    If Not activities(0) Is Nothing Then
                        If Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                            currentGroupText = oActApp.ApplicationState.CurrentGroup.Name

                            ' GetGroups is called again for the Contains test rather than being
                            ' kept in a variable.
                            If activities(0).GetGroups Is Nothing Then
                                enableCurrentGroupMenu = True
                            Else
                                If Not activities(0).GetGroups.Contains(oActApp.ApplicationState.CurrentGroup) Then
                                    enableCurrentGroupMenu = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If


            If String.IsNullOrEmpty(currentGroupText) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, currentGroupText)
            End If

            ctxMenuItem.MenuItem.Enabled = enableCurrentGroupMenu

            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Links the selected activity to the current group by rebuilding its full group list and
    ''' writing that list back, not by passing a single ID.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            Dim idx As Integer = 0

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 AndAlso _
                    Not activities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing AndAlso _
                    MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, _
                                         ResSybeVel.Activity, oActApp.ApplicationState.CurrentGroup.Name), _
                           MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then

                    ' The status form is given a title, the link caption, an empty second line and
                    ' the logo, and is then handed to addGroup below.
                    Dim statusForm As New StatusForm1
                    statusForm.lblTitle.Text = "ACTPlus"
                    statusForm.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                    statusForm.lblInfo2.Text = String.Empty
                    statusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' The list is seeded with the activity's existing groups, so the list later
                    ' passed to SetGroups contains those groups as well as the current one.
                    Dim groupList As New ActGroupList(oActApp)
                    groupList.loadByGroupList(activities(0).GetGroups())

                    ' The current group is added through ActGroupList, which receives the status
                    ' form prepared above.
                    groupList.addGroup(statusForm, oActApp.ApplicationState.CurrentGroup)

                    ' SetGroups gets the combined list, and Update then writes the activity; both
                    ' steps come only after the list has been fully built.
                    activities(0).SetGroups(groupList.List())
                    activities(0).Update()

                End If
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Company version of the activity popup. Caption and enabling follow the same pattern, using
    ''' GetCompanies and the current company's Name.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then _
                Exit Sub

            Dim enableCurrentCompanyMenu As Boolean = False
            Dim currentCompanyText As String = Nothing

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 Then
                    If Not activities(0) Is Nothing Then
                        If Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                            currentCompanyText = oActApp.ApplicationState.CurrentCompany.Name

                            ' A Nothing result from GetCompanies means no companies are linked
                            ' yet, so the item is enabled.
                            If activities(0).GetCompanies Is Nothing Then
                                enableCurrentCompanyMenu = True
                            Else
                                If Not activities(0).GetCompanies.Contains(oActApp.ApplicationState.CurrentCompany) Then
                                    enableCurrentCompanyMenu = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The generic caption is used when there is no single selected activity or no current
            ' company with a name.
            If String.IsNullOrEmpty(currentCompanyText) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, currentCompanyText)
            End If

            ctxMenuItem.MenuItem.Enabled = enableCurrentCompanyMenu

            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Company version of the group click. The existing companies are loaded into ActCompanyList,
    ''' the current company is added, and the combined list is written back with SetCompanies before
    ''' Update.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            Dim idx As Integer = 0

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 AndAlso _
                    Not activities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing AndAlso _
                    MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, _
                                         ResSybeVel.Activity, oActApp.ApplicationState.CurrentCompany.Name), _
                           MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then

                    ' The status form is set up as in the group path, with the company caption,
                    ' and is passed to addCompany.
                    Dim statusForm As New StatusForm1
                    statusForm.lblTitle.Text = "ACTPlus"
                    statusForm.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                    statusForm.lblInfo2.Text = String.Empty
                    statusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    Dim companyList As New ActCompanyList(oActApp)
                    ' Loading the activity's current companies first keeps them in the list that
                    ' SetCompanies receives.
                    companyList.loadByCompanyList(activities(0).GetCompanies())

                    companyList.addCompany(statusForm, oActApp.ApplicationState.CurrentCompany)

                    ' SetCompanies must be followed by Update for the activity to be written with
                    ' the new company list.
                    activities(0).SetCompanies(companyList.List())
                    activities(0).Update()

                End If
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Opportunity version of the activity popup. It compares against the current opportunity using
    ''' GetOpportunities and shows the opportunity's Name.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then _
                Exit Sub

            Dim enableCurrentOpportunityMenu As Boolean = False
            Dim currentOpportunityText As String = Nothing

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then

                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 Then
                    If Not activities(0) Is Nothing Then
                        If Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                            currentOpportunityText = oActApp.ApplicationState.CurrentOpportunity.Name

                            ' A Nothing list from GetOpportunities is treated as "no opportunities
                            ' linked", which enables the item.
                            If activities(0).GetOpportunities Is Nothing Then
                                enableCurrentOpportunityMenu = True
                            Else
                                If Not activities(0).GetOpportunities.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                                    enableCurrentOpportunityMenu = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If


            ' Without a current opportunity, currentOpportunityText stays Nothing, so the item is
            ' both disabled and captioned generically.
            If String.IsNullOrEmpty(currentOpportunityText) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, currentOpportunityText)
            End If

            ctxMenuItem.MenuItem.Enabled = enableCurrentOpportunityMenu

            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opportunity version of the group click. It rebuilds the activity's opportunity list through
    ''' ActOpportunityList, adds the current opportunity, and writes the list back.
    ''' </summary>
    Public Sub TabActivities_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            Dim idx As Integer = 0

            Dim tabPage As Object = ctxMenuItem.TabPage
            If Not tabPage Is Nothing Then
                Dim activities() As Act.Framework.Activities.Activity = TryCast( _
                    Reflect.InvokeMethod(tabPage, "GetSelectedActivities", Nothing, False), _
                    Act.Framework.Activities.Activity())
                If Not activities Is Nothing AndAlso activities.Length = 1 AndAlso _
                    Not activities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing AndAlso _
                    MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, _
                                         ResSybeVel.Activity, oActApp.ApplicationState.CurrentOpportunity.Name), _
                           MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then

                    ' The status form is prepared for addOpportunity in the same way as for the
                    ' group and company links.
                    Dim statusForm As New StatusForm1
                    statusForm.lblTitle.Text = "ACTPlus"
                    statusForm.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                    statusForm.lblInfo2.Text = String.Empty
                    statusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    Dim opportunityList As New ActOpportunityList(oActApp)
                    ' Starting from the activity's existing opportunities keeps them in the list
                    ' that SetOpportunities receives.
                    opportunityList.loadByOpportunityList(activities(0).GetOpportunities())

                    opportunityList.addOpportunity(statusForm, oActApp.ApplicationState.CurrentOpportunity)

                    ' The combined list is set and then saved with Update, in that order.
                    activities(0).SetOpportunities(opportunityList.List())
                    activities(0).Update()

                End If
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region



#Region "Context menu handlers"

    ''' <summary>
    ''' Each handler in this region listens to one wrapper field's ContextMenu_Popup or
    ''' MenuItem_Click event and forwards the wrapper itself. The target routine then reads the
    ''' wrapper's MenuItem, ContextMenu and selection directly from it.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentContact.ContextMenu_Popup
        Call OpportunityList_LinkToCurrentContact_Popup(ctxOpportunityList_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' Click events from the same wrapper go to the matching Click routine, so Popup and Click
    ''' always see the same wrapper object.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentContact.MenuItem_Click
        Call OpportunityList_LinkToCurrentContact_Click(ctxOpportunityList_LinkToCurrentContact)
    End Sub

    ''' <summary>
    ''' The group wrapper for the opportunity list follows the same Popup/Click pairing.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentGroup.ContextMenu_Popup
        Call OpportunityList_LinkToCurrentGroup_Popup(ctxOpportunityList_LinkToCurrentGroup)
    End Sub

    Private Sub ctxOpportunityList_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentGroup.MenuItem_Click
        Call OpportunityList_LinkToCurrentGroup_Click(ctxOpportunityList_LinkToCurrentGroup)
    End Sub

    ''' <summary>
    ''' The company wrapper for the opportunity list follows the same Popup/Click pairing.
    ''' </summary>
    Private Sub ctxOpportunityList_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentCompany.ContextMenu_Popup
        Call OpportunityList_LinkToCurrentCompany_Popup(ctxOpportunityList_LinkToCurrentCompany)
    End Sub

    Private Sub ctxOpportunityList_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityList_LinkToCurrentCompany.MenuItem_Click
        Call OpportunityList_LinkToCurrentCompany_Click(ctxOpportunityList_LinkToCurrentCompany)
    End Sub


    ''' <summary>
    ''' Task view wrappers (contact, group, company, opportunity) each forward their Popup and Click
    ''' events to the TaskView routines of the same name.
    ''' </summary>
    Private Sub ctxTaskView_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentContact.ContextMenu_Popup
        Call TaskView_LinkToCurrentContact_Popup(ctxTaskView_LinkToCurrentContact)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentContact.MenuItem_Click
        Call TaskView_LinkToCurrentContact_Click(ctxTaskView_LinkToCurrentContact)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentGroup.ContextMenu_Popup
        Call TaskView_LinkToCurrentGroup_Popup(ctxTaskView_LinkToCurrentGroup)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentGroup.MenuItem_Click
        Call TaskView_LinkToCurrentGroup_Click(ctxTaskView_LinkToCurrentGroup)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentCompany.ContextMenu_Popup
        Call TaskView_LinkToCurrentCompany_Popup(ctxTaskView_LinkToCurrentCompany)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentCompany.MenuItem_Click
        Call TaskView_LinkToCurrentCompany_Click(ctxTaskView_LinkToCurrentCompany)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentOpportunity.ContextMenu_Popup
        Call TaskView_LinkToCurrentOpportunity_Popup(ctxTaskView_LinkToCurrentOpportunity)
    End Sub

    Private Sub ctxTaskView_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxTaskView_LinkToCurrentOpportunity.MenuItem_Click
        Call TaskView_LinkToCurrentOpportunity_Click(ctxTaskView_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Calendar wrappers forward in the same way to the Calendar routines, one pair per link
    ''' target.
    ''' </summary>
    Private Sub ctxCalendar_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentContact.ContextMenu_Popup
        Call Calendar_LinkToCurrentContact_Popup(ctxCalendar_LinkToCurrentContact)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentContact.MenuItem_Click
        Call Calendar_LinkToCurrentContact_Click(ctxCalendar_LinkToCurrentContact)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentGroup.ContextMenu_Popup
        Call Calendar_LinkToCurrentGroup_Popup(ctxCalendar_LinkToCurrentGroup)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentGroup.MenuItem_Click
        Call Calendar_LinkToCurrentGroup_Click(ctxCalendar_LinkToCurrentGroup)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentCompany.ContextMenu_Popup
        Call Calendar_LinkToCurrentCompany_Popup(ctxCalendar_LinkToCurrentCompany)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentCompany.MenuItem_Click
        Call Calendar_LinkToCurrentCompany_Click(ctxCalendar_LinkToCurrentCompany)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentOpportunity.ContextMenu_Popup
        Call Calendar_LinkToCurrentOpportunity_Popup(ctxCalendar_LinkToCurrentOpportunity)
    End Sub

    Private Sub ctxCalendar_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCalendar_LinkToCurrentOpportunity.MenuItem_Click
        Call Calendar_LinkToCurrentOpportunity_Click(ctxCalendar_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Contact history wrappers are routed to the TabHistory routines, so the wrapper field's name
    ''' and the routine's prefix differ.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentContact.ContextMenu_Popup
        Call TabHistory_LinkToCurrentContact_Popup(ctxContactHistory_LinkToCurrentContact)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentContact.MenuItem_Click
        Call TabHistory_LinkToCurrentContact_Click(ctxContactHistory_LinkToCurrentContact)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentGroup.ContextMenu_Popup
        Call TabHistory_LinkToCurrentGroup_Popup(ctxContactHistory_LinkToCurrentGroup)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentGroup.MenuItem_Click
        Call TabHistory_LinkToCurrentGroup_Click(ctxContactHistory_LinkToCurrentGroup)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentCompany.ContextMenu_Popup
        Call TabHistory_LinkToCurrentCompany_Popup(ctxContactHistory_LinkToCurrentCompany)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentCompany.MenuItem_Click
        Call TabHistory_LinkToCurrentCompany_Click(ctxContactHistory_LinkToCurrentCompany)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentOpportunity.ContextMenu_Popup
        Call TabHistory_LinkToCurrentOpportunity_Popup(ctxContactHistory_LinkToCurrentOpportunity)
    End Sub

    Private Sub ctxContactHistory_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToCurrentOpportunity.MenuItem_Click
        Call TabHistory_LinkToCurrentOpportunity_Click(ctxContactHistory_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' Contact notes wrappers are routed to the TabNotes routines, one Popup and one Click per link
    ''' target.
    ''' </summary>
    Private Sub ctxContactNotes_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentContact.ContextMenu_Popup
        Call TabNotes_LinkToCurrentContact_Popup(ctxContactNotes_LinkToCurrentContact)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentContact.MenuItem_Click
        Call TabNotes_LinkToCurrentContact_Click(ctxContactNotes_LinkToCurrentContact)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentGroup.ContextMenu_Popup
        Call TabNotes_LinkToCurrentGroup_Popup(ctxContactNotes_LinkToCurrentGroup)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentGroup.MenuItem_Click
        Call TabNotes_LinkToCurrentGroup_Click(ctxContactNotes_LinkToCurrentGroup)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentCompany.ContextMenu_Popup
        Call TabNotes_LinkToCurrentCompany_Popup(ctxContactNotes_LinkToCurrentCompany)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentCompany.MenuItem_Click
        Call TabNotes_LinkToCurrentCompany_Click(ctxContactNotes_LinkToCurrentCompany)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentOpportunity.ContextMenu_Popup
        Call TabNotes_LinkToCurrentOpportunity_Popup(ctxContactNotes_LinkToCurrentOpportunity)
    End Sub

    Private Sub ctxContactNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToCurrentOpportunity.MenuItem_Click
        Call TabNotes_LinkToCurrentOpportunity_Click(ctxContactNotes_LinkToCurrentOpportunity)
    End Sub

    ''' <summary>
    ''' The contact opportunity wrapper's popup event is sent to
    ''' TabOpportunity_LinkToCurrentContact_Popup.
    ''' </summary>
    Private Sub ctxContactOpportunity_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactOpportunity_LinkToCurrentContact.ContextMenu_Popup
        Call TabOpportunity_LinkToCurrentContact_Popup(ctxContactOpportunity_LinkToCurrentContact)
    End Sub

#End Region


End Class
End Namespace
