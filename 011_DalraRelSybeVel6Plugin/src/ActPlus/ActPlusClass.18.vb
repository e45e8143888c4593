Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.ExtensionMethods
Imports DalraRel.SybeVel6.Plugin.Entity
Imports DalraRel.SybeVel6.Plugin.Events
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports System.Windows.Forms
Imports Act.Framework.Companies
Imports Act.UI.Appointments.Views
Imports DalraRel.SybeVel6.Plugin.Entity.Activities
Imports DalraRel.SybeVel6.Plugin.Entity.Companies
Imports DalraRel.SybeVel6.Plugin.Entity.Contacts
Imports DalraRel.SybeVel6.Plugin.Entity.Groups
Imports DalraRel.SybeVel6.Plugin.Entity.Opportunities
Imports DalraRel.SybeVel6.Plugin.Forms.DisplayFields
Imports DalraRel.SybeVel6.Plugin.SpecialFieldsList
Imports Act.UI
Imports Act.UI.SubForms.Appointments
Imports Act.UI.Opportunities.Views
Imports Act.Framework.Contacts

Namespace ActPlus
Partial Public Class ActPlusClass

    Implements IPlugin
    Implements IHasErrorManager

#Region " ACT Fields "

#End Region

#Region " ACT Views "

#Region " Activities View "

    ' Initialize as regular object and not as added control to ensure correct form event handling

#End Region

#Region " Calendar View "

#Region " CalendarWrapper "

    ''' <summary>
    ''' WithEvents ties the Handles clause to the field, so assigning a new ActContextMenuItem to it
    ''' detaches these handlers from the old instance and attaches them to the new one. Each handler
    ''' passes the item itself, so the shared TabActivities routine updates this item and no other.
    ''' </summary>
    Private Sub ctxOpportunityActivities_GotoContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoContact.ContextMenu_Popup
        TabActivities_GotoContact_Popup(ctxOpportunityActivities_GotoContact)
    End Sub

    Private Sub ctxOpportunityActivities_GotoContact_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoContact.MenuItem_Click
        TabActivities_GotoContact_Click(ctxOpportunityActivities_GotoContact)
    End Sub

    Private Sub ctxOpportunityActivities_GotoGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoGroup.ContextMenu_Popup
        TabActivities_GotoGroup_Popup(ctxOpportunityActivities_GotoGroup)
    End Sub

    Private Sub ctxOpportunityActivities_GotoGroup_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoGroup.MenuItem_Click
        TabActivities_GotoGroup_Click(ctxOpportunityActivities_GotoGroup)
    End Sub

    Private Sub ctxOpportunityActivities_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoCompany.ContextMenu_Popup
        TabActivities_GotoCompany_Popup(ctxOpportunityActivities_GotoCompany)
    End Sub

    Private Sub ctxOpportunityActivities_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoCompany.MenuItem_Click
        TabActivities_GotoCompany_Click(ctxOpportunityActivities_GotoCompany)
    End Sub

    Private Sub ctxOpportunityActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoOpportunity.ContextMenu_Popup
        TabActivities_GotoOpportunity_Popup(ctxOpportunityActivities_GotoOpportunity)
    End Sub

    Private Sub ctxOpportunityActivities_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityActivities_GotoOpportunity.MenuItem_Click
        TabActivities_GotoOpportunity_Click(ctxOpportunityActivities_GotoOpportunity)
    End Sub

#End Region

#End Region

#Region " Activity Views "

#Region " OpportunityListView "

    ''' <summary>
    ''' Sets the text and enabled state of the link-to-current-contact item each time the menu
    ''' opens. The item is enabled only when exactly one opportunity is selected, a contact is
    ''' current, and that contact is not yet among the opportunity's contacts; a null contact list
    ''' counts as not linked. The selection is read by name through Reflect, and TryCast yields
    ''' Nothing when the result is not an Opportunity array, which leaves the item disabled.
    ''' </summary>
    Private Sub OpportunityList_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        ' Every exception is caught and shown with MSGlobal.ErrorMsgBox, so the handler always
        ' returns normally. If it fails before the assignments below, the item keeps the text and
        ' state from its previous opening.
        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            ' Stays Nothing unless a current contact exists, and that alone picks the label. A
            ' contact that is already linked therefore still shows its name, on a disabled item.
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oListView As OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityView.OpportunityListView)
            ' Get current view
            If oListView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oListView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Do we have a valid contact selected
                        If oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                            ' Get the information
                            sInfo = oActApp.ApplicationState.CurrentContact.FullName
                            ' Get contacts
                            Dim oContacts As ContactList = oActivities(0).GetContacts(Nothing)
                            ' Do we have any contacts
                            If oContacts Is Nothing Then
                                ' Enable
                                bEnabled = True
                            Else
                                ' Is the current contact already assigend
                                If Not oContacts.Contains(oActApp.ApplicationState.CurrentContact) Then
                                    ' Enable
                                    bEnabled = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ' Generic label used when the current view is not the opportunity list, when the
                ' selection is not exactly one item, or when no contact is current.
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
            Else
                ' The WithInfo resource is a format string whose {0} receives the current
                ' contact's FullName.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sInfo)
            End If
            ' Text and Enabled are both set before ItemsChanged is invoked below, so the redraw
            ' reflects both values.
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)


        Catch ex As Exception
            ' Shown to the user and not rethrown, matching every other handler in this class.
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Links the selected opportunity to the current contact after a Yes/No confirmation. The view,
    ''' selection and current contact are read again here, not taken from the popup, because they
    ''' can change while the menu is open. Answering No leaves the opportunity untouched.
    ''' </summary>
    Private Sub OpportunityList_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Get current view
            Dim oListView As OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityView.OpportunityListView)
            ' Get current view
            If oListView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oListView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Do we have a valid contact selected
                        If oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                            ' Get the information
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact,
                                                    ResSybeVel.Opportunity,
                                                    oActApp.ApplicationState.CurrentContact.FullName),
                                      MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                                ' Add current contact
                                oActivities(0).UpdateContacts(New Guid() {oActApp.ApplicationState.CurrentContact.ID}, Nothing)
                                ' Update opportunity
                                oActivities(0).Update()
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
    ''' Same rules as the contact popup, for the current group: one selected opportunity, a current
    ''' group, and that group not already in GetGroups; a null group list counts as not linked.
    ''' </summary>
    Private Sub OpportunityList_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            ' Holds the current group's Name once a group is current, choosing the name-bearing
            ' label even when the item ends up disabled.
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oListView As OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityView.OpportunityListView)
            ' Get current view
            If oListView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oListView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Do we have a valid group selected
                        If oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                            ' Get the information
                            sInfo = oActApp.ApplicationState.CurrentGroup.Name
                            ' Get groups
                            Dim oGroups As Act.Framework.Groups.GroupList = oActivities(0).GetGroups(Nothing)
                            ' Do we have any groups
                            If oGroups Is Nothing Then
                                ' Enable
                                bEnabled = True
                            Else
                                ' Is the current group already assigend
                                If Not oGroups.Contains(oActApp.ApplicationState.CurrentGroup) Then
                                    ' Enable
                                    bEnabled = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sInfo)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)


        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The question gets ResSybeVel.Opportunity as {0} and the group Name as {1}. Only
    ''' MsgBoxResult.Yes leads to UpdateGroups with the single current group ID, followed by
    ''' Update().
    ''' </summary>
    Private Sub OpportunityList_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Get current view
            Dim oListView As OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityView.OpportunityListView)
            ' Get current view
            If oListView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oListView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Do we have a valid group selected
                        If oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                            ' Get the information
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup,
                                                    ResSybeVel.Opportunity,
                                                    oActApp.ApplicationState.CurrentGroup.Name),
                                      MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                                ' Add current group
                                oActivities(0).UpdateGroups(New Guid() {oActApp.ApplicationState.CurrentGroup.ID}, Nothing)
                                ' Update opportunity
                                oActivities(0).Update()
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
    ''' Same rules as the contact popup, for the current company; a null result from GetCompanies
    ''' counts as not linked.
    ''' </summary>
    Private Sub OpportunityList_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            ' Holds the current company's Name once a company is current, choosing the
            ' name-bearing label.
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oListView As OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityView.OpportunityListView)
            ' Get current view
            If oListView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oListView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Do we have a valid company selected
                        If oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                            ' Get the information
                            sInfo = oActApp.ApplicationState.CurrentCompany.Name
                            ' Get companies
                            Dim oCompanies As CompanyList = oActivities(0).GetCompanies(Nothing)
                            ' Do we have any companies
                            If oCompanies Is Nothing Then
                                ' Enable
                                bEnabled = True
                            Else
                                ' Is the current company already assigend
                                If Not oCompanies.Contains(oActApp.ApplicationState.CurrentCompany) Then
                                    ' Enable
                                    bEnabled = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sInfo)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Confirms with the company Name as {1} of the question; on Yes the current company ID is
    ''' passed to UpdateCompanies before Update() so the saved opportunity includes it.
    ''' </summary>
    Private Sub OpportunityList_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Get current view
            Dim oListView As OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityView.OpportunityListView)
            ' Get current view
            If oListView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oListView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Do we have a valid company selected
                        If oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                            ' Get the information
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany,
                                                    ResSybeVel.Opportunity,
                                                    oActApp.ApplicationState.CurrentCompany.Name),
                                      MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                                ' Add current company
                                oActivities(0).UpdateCompanies(New Guid() {oActApp.ApplicationState.CurrentCompany.ID}, Nothing)
                                ' Update opportunity
                                oActivities(0).Update()
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

#End Region

#Region " TaskView "

    ''' <summary>
    ''' Task list counterpart of the opportunity popup. SelectedActivities is read directly from the
    ''' TaskView, and besides the one-item rule the single entry itself must not be Nothing.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oTaskView As ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            ' Any other current view, including the opportunity list, leaves the item disabled
            ' with the generic label.
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' A one-element selection can still hold Nothing, so the entry is tested
                        ' before its contacts are read.
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid contact selected
                            If oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                                ' Get the information
                                sInfo = oActApp.ApplicationState.CurrentContact.FullName
                                ' Do we have activtiy contacts
                                If oActivities(0).ActivityContacts Is Nothing Then
                                    ' No collection to add the contact to, so keep disabled
                                    bEnabled = False
                                Else
                                    ' Starts as not linked and only the loop below can turn it
                                    ' off, so an empty ActivityContacts collection leaves the
                                    ' command enabled.
                                    bEnabled = True
                                    ' Contacts are matched by comparing each Key with the current
                                    ' contact's ID, not with Contains on the contact object; Exit
                                    ' For stops at the first match.
                                    For Each oActivityContact As Act.Framework.Activities.ActivityContact In oActivities(0).ActivityContacts
                                        ' Disable, in case we have it already
                                        If oActivityContact.Key.Equals(oActApp.ApplicationState.CurrentContact.ID) Then bEnabled = False : Exit For
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sInfo)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the current contact straight to the task's ActivityContacts after confirmation.
    ''' ResSybeVel.Activity fills {0} of the question, so the same resource string serves both
    ''' the opportunity and the task list.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Get current view
            Dim oTaskView As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Guards the member access on the selected entry below.
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid contact selected
                            If oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                                ' Get the information
                                If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact,
                                                        ResSybeVel.Activity,
                                                        oActApp.ApplicationState.CurrentContact.FullName),
                                          MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                                    ' Add current contact
                                    oActivities(0).ActivityContacts.Add(oActApp.ApplicationState.CurrentContact)
                                    ' Update activity
                                    oActivities(0).Update()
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
    ''' Same rules for groups on a task: one non-null selected activity, a current group, and that
    ''' group not found by Contains in GetGroups(); a null group list counts as not linked.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oTaskView As ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        ' Tested before GetGroups() is called, since the call is made on this
                        ' entry.
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid group selected
                            If oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                                ' Get the information
                                sInfo = oActApp.ApplicationState.CurrentGroup.Name
                                ' Get groups
                                If oActivities(0).GetGroups() Is Nothing Then
                                    ' Enable
                                    bEnabled = True
                                Else
                                    ' Is the current group already assigend
                                    If Not oActivities(0).GetGroups().Contains(oActApp.ApplicationState.CurrentGroup) Then
                                        ' Enable
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sInfo)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Groups are not added to a collection on the activity; a group list is rebuilt through
    ''' ActGroupList, written back with SetGroups, and then saved with Update().
    ''' </summary>
    Public Sub TaskView_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Get current view
            Dim oTaskView As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid group selected
                            If oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                                ' Get the information
                                If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup,
                                                        ResSybeVel.Activity,
                                                        oActApp.ApplicationState.CurrentGroup.Name),
                                          MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                                    ' Add current group
                                    Dim FormStatus As New StatusForm1
                                    ' The status form is fully set up, title, both info lines and
                                    ' icon, before it is handed to the list helper; lblInfo2 is
                                    ' cleared explicitly.
                                    FormStatus.lblTitle.Text = "ACTPlus"
                                    FormStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                                    FormStatus.lblInfo2.Text = String.Empty
                                    FormStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                    ' The list is filled from the activity's existing groups
                                    ' before the current group is added, so SetGroups receives the
                                    ' earlier links together with the new one rather than the
                                    ' current group alone.
                                    Dim oMyGroups As New ActGroupList(oActApp)
                                    oMyGroups.loadByGroupList(oActivities(0).GetGroups())
                                    ' Receives the prepared status form together with the current
                                    ' group.
                                    oMyGroups.addGroup(FormStatus, oActApp.ApplicationState.CurrentGroup)
                                    oActivities(0).SetGroups(oMyGroups.List)
                                    ' Update activity
                                    oActivities(0).Update()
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
    ''' Same rules for companies on a task: one non-null selected activity, a current company, and
    ''' that company not in GetCompanies; a null list counts as not linked.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oTaskView As ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid company selected
                            If oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                                ' Get the information
                                sInfo = oActApp.ApplicationState.CurrentCompany.Name
                                ' Get companies
                                If oActivities(0).GetCompanies Is Nothing Then
                                    ' Enable
                                    bEnabled = True
                                Else
                                    ' Is the current company already assigend
                                    If Not oActivities(0).GetCompanies.Contains(oActApp.ApplicationState.CurrentCompany) Then
                                        ' Enable
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sInfo)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Companies are rebuilt through ActCompanyList and written back with SetCompanies before
    ''' Update(), in the same order as the group command.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Get current view
            Dim oTaskView As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid company selected
                            If oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                                ' Get the information
                                If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany,
                                                        ResSybeVel.Activity,
                                                        oActApp.ApplicationState.CurrentCompany.Name),
                                          MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                                    ' Add current company
                                    Dim FormStatus As New StatusForm1
                                    ' Set before the form is passed to addCompany.
                                    FormStatus.lblTitle.Text = "ACTPlus"
                                    FormStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                                    FormStatus.lblInfo2.Text = String.Empty
                                    FormStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                    ' Filled from the activity's existing companies before
                                    ' addCompany runs, so SetCompanies receives the earlier links
                                    ' plus the current company.
                                    Dim oMyCompanies As New ActCompanyList(oActApp)
                                    oMyCompanies.loadByCompanyList(oActivities(0).GetCompanies())
                                    oMyCompanies.addCompany(FormStatus, oActApp.ApplicationState.CurrentCompany)
                                    oActivities(0).SetCompanies(oMyCompanies.List)
                                    ' Update activity
                                    oActivities(0).Update()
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
    ''' Same rules for opportunities on a task: one non-null selected activity, a current
    ''' opportunity, and that opportunity not in GetOpportunities; a null list counts as not linked.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)

        Try
            ' Ensure that the menu item is initialized
            If ctxMenuItem.MenuItem Is Nothing Then Return

            ' Initialize
            Dim bEnabled As Boolean = False
            ' Holds the current opportunity's Name once one is current, choosing the name-bearing
            ' label.
            Dim sInfo As String = Nothing
            ' Get current view
            Dim oTaskView As ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid opportunity selected
                            If oActApp.ApplicationState.CurrentOpportunity IsNot Nothing Then
                                ' Get the information
                                sInfo = oActApp.ApplicationState.CurrentOpportunity.Name
                                ' Get opportunities
                                If oActivities(0).GetOpportunities Is Nothing Then
                                    ' Enable
                                    bEnabled = True
                                Else
                                    ' Is the current opportunity already assigend
                                    If Not oActivities(0).GetOpportunities.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                                        ' Enable
                                        bEnabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Update menu
            If String.IsNullOrEmpty(sInfo) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, sInfo)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnabled
            ' Update drawing
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opportunities are rebuilt through ActOpportunityList and written back with SetOpportunities
    ''' before Update(); No in the confirmation leaves the activity unchanged.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)

        Try

            ' Get current view
            Dim oTaskView As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), ActivityViews.TaskView)
            If oTaskView IsNot Nothing Then
                ' Get selected activities
                Dim oActivities() As Act.Framework.Activities.Activity = oTaskView.SelectedActivities
                ' Do we have a list selected
                If oActivities IsNot Nothing Then
                    ' Do we have exactly one item selected
                    If oActivities.Length = 1 Then
                        If oActivities(0) IsNot Nothing Then
                            ' Do we have a valid opportunity selected
                            If oActApp.ApplicationState.CurrentOpportunity IsNot Nothing Then
                                ' Get the information
                                If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity,
                                                        ResSybeVel.Activity,
                                                        oActApp.ApplicationState.CurrentOpportunity.Name),
                                          MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then
                                    ' Add current opportunity
                                    Dim FormStatus As New StatusForm1
                                    ' Set before the form is passed to addOpportunity.
                                    FormStatus.lblTitle.Text = "ACTPlus"
                                    FormStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                                    FormStatus.lblInfo2.Text = String.Empty
                                    FormStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                    ' Filled from the activity's existing opportunities before
                                    ' addOpportunity runs, so SetOpportunities receives the
                                    ' earlier links plus the current opportunity.
                                    Dim oMyOpportunities As New ActOpportunityList(oActApp)
                                    oMyOpportunities.loadByOpportunityList(oActivities(0).GetOpportunities)
                                    oMyOpportunities.addOpportunity(FormStatus, oActApp.ApplicationState.CurrentOpportunity)
                                    ' Replaces the activity's opportunity links with the rebuilt
                                    ' list; Update() below follows so the saved activity includes
                                    ' it.
                                    oActivities(0).SetOpportunities(oMyOpportunities.List)
                                    ' Update activity
                                    oActivities(0).Update()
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

#End Region

#End Region

#End Region

End Class
End Namespace
