' Drives context-menu items that link one selected opportunity, or one selected task-list
' activity, to the contact, group, company or opportunity that is currently active in the Act
' application. Each link target has a Popup method that runs as the menu opens. It finds the
' current view control, requires exactly one selected record, sets the item's caption and Enabled
' state, and then invokes ItemsChanged on the owning menu. Most targets also have a Click method
' that repeats the same checks, asks for Yes/No confirmation, writes the new relation and calls
' Update. All methods read the shared oActApp field and its ApplicationState, and each one turns
' any exception into a message box instead of letting it leave the menu event. The first four
' event handlers do no work of their own; they only forward the opportunity-activities tab's menu
' events to the TabActivities routines.
Imports Act.UI
Imports Act.UI.Core
Imports Act.Shared.Utilities
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.Entity
Imports DalraRel.SybeVel5.Plugin.AddressingForm
Imports DalraRel.SybeVel5.Plugin.Forms
Imports System.ComponentModel.Design
Imports System.Resources

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements IPlugin
        Implements IHasErrorManager

#Region "Declarations"

        ''' <summary>
        ''' Runs when the opportunity-activities context menu opens. It passes the
        ''' ActContextMenuItem wrapper field rather than sender, so the TabActivities routine works
        ''' on the object that holds both the MenuItem and its ContextMenu.
        ''' </summary>
        Private Sub ctxOpportunityActivities_GotoCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoCompany.ContextMenu_Popup
            TabActivities_GotoCompany_Popup(ctxOpportunityActivities_GotoCompany)
        End Sub

        ''' <summary>
        ''' The click is forwarded the same way, with the same wrapper field, so the popup and the
        ''' click routines see one shared object for this menu entry.
        ''' </summary>
        Private Sub ctxOpportunityActivities_GotoCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoCompany.MenuItem_Click

            TabActivities_GotoCompany_Click(ctxOpportunityActivities_GotoCompany)

        End Sub

        ''' <summary>
        ''' The GotoOpportunity pair follows the GotoCompany pattern: each event goes to its
        ''' TabActivities counterpart together with this tab's own wrapper field.
        ''' </summary>
        Private Sub ctxOpportunityActivities_GotoOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoOpportunity.ContextMenu_Popup
            TabActivities_GotoOpportunity_Popup(ctxOpportunityActivities_GotoOpportunity)
        End Sub

        Private Sub ctxOpportunityActivities_GotoOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_GotoOpportunity.MenuItem_Click
            TabActivities_GotoOpportunity_Click(ctxOpportunityActivities_GotoOpportunity)
        End Sub

        ''' <summary>
        ''' Sets the caption and Enabled state of the "link to current contact" item in the
        ''' opportunity list. The item is enabled only when all of these hold: the active view is an
        ''' OpportunityListView, exactly one opportunity is selected, a current contact exists, and
        ''' that contact is not already among the opportunity's contacts. Example: with two
        ''' opportunities selected, the length check fails and sInfo stays Nothing, so the plain
        ''' caption is shown and the item is disabled.
        ''' </summary>
        Private Sub OpportunityList_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                ' Without an underlying MenuItem there is nothing to label or enable, so the
                ' method returns before it touches the view.
                If ctxMenuItem.MenuItem Is Nothing Then Return

                ' Both values start in their "cannot link" state. A failed check below simply
                ' leaves them unchanged, and the caption and Enabled code after the checks runs in
                ' every case that reaches it.
                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                ' TryCast gives Nothing when a different view type is active. That case keeps the
                ' item disabled with its plain caption instead of throwing.
                Dim oViewControl As Act.UI.OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.OpportunityView.OpportunityListView)
                If oViewControl IsNot Nothing Then

                    ' The selection is read through Reflect.GetObject under the member name
                    ' SelectedOpportunities. TryCast turns any result that is not an Opportunity
                    ' array into Nothing, and the next check treats that like an empty selection.
                    Dim selectedOpportunities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oViewControl, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                    ' Linking targets exactly one record, so zero selected rows or several
                    ' selected rows leave the item disabled.
                    If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                        If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                            ' The name is captured as soon as a current contact exists, before the
                            ' membership test. As a result, the caption names the contact even
                            ' when the item ends up disabled because the link already exists.
                            sInfo = Me.oActApp.ApplicationState.CurrentContact.FullName

                            ' A Nothing contact list means there is nothing to compare against, so
                            ' linking is offered. Otherwise Contains decides. Example: if the
                            ' current contact is already linked, Contains returns True and bEnable
                            ' stays False.
                            Dim oContactList As Act.Framework.Contacts.ContactList = selectedOpportunities(0).GetContacts(Nothing)
                            If oContactList Is Nothing Then
                                bEnable = True
                            Else
                                If Not oContactList.Contains(Me.oActApp.ApplicationState.CurrentContact) Then
                                    bEnable = True
                                End If 'If Not oContactList.Contains(Me.oActApp.ApplicationState.CurrentContact) Then
                            End If 'If oContactList Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                    End If 'If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                End If 'If oViewControl IsNot Nothing Then

                ' IsNullOrEmpty also catches a current contact whose FullName is empty, and that
                ' case falls back to the caption without the name.
                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
                Else
                    ' The WithInfo resource is used as a format string, with sInfo passed as
                    ' argument 0.
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                ' ItemsChanged is invoked by name on the owning context menu with the argument 0.
                ' It runs only after both Text and Enabled have been assigned, so the call sees
                ' the item's final state.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                ' Any exception, including one raised inside the reflection calls, ends in a
                ' message box showing the full exception text instead of propagating out of the
                ' menu event.
                MsgBox("Fehler in ActPlusClass.OpportunityList_LinkToCurrentContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Performs the contact link after the same chain of checks as the matching popup: a list
        ''' view, one selected opportunity and a current contact. It does not repeat the popup's
        ''' already-linked test, so a click on an enabled item is what keeps a duplicate link from
        ''' being offered.
        ''' </summary>
        Private Sub OpportunityList_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim oViewControl As Act.UI.OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.OpportunityView.OpportunityListView)
                If oViewControl IsNot Nothing Then
                    Dim selectedOpportunities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oViewControl, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                    If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                        If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                            ' The question string receives the localized word for an opportunity
                            ' as argument 0 and the contact's full name as argument 1. Any answer
                            ' other than Yes leaves the opportunity unchanged.
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Opportunity, Me.oActApp.ApplicationState.CurrentContact.FullName), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                                ' UpdateContacts is given a one-element Guid array that holds only
                                ' the current contact's ID. Update is then called on the same
                                ' opportunity instance.
                                selectedOpportunities(0).UpdateContacts(New Guid() {Me.oActApp.ApplicationState.CurrentContact.ID}, Nothing)
                                selectedOpportunities(0).Update()
                            End If
                        End If 'If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                    End If 'If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                End If 'If oViewControl IsNot Nothing Then

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.OpportunityList_LinkToCurrentContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the contact popup's rule to the current group. The group Name supplies the
        ''' caption text, and the opportunity's GetGroups list is the membership that is checked.
        ''' </summary>
        Private Sub OpportunityList_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                Dim oViewControl As Act.UI.OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.OpportunityView.OpportunityListView)
                If oViewControl IsNot Nothing Then

                    Dim selectedOpportunities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oViewControl, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                    If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                        If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                            sInfo = Me.oActApp.ApplicationState.CurrentGroup.Name

                            ' If GetGroups returns Nothing, the item is enabled. Otherwise it is
                            ' enabled only when the current group is absent from the list; a group
                            ' that is already linked keeps it disabled.
                            Dim oGroupList As Act.Framework.Groups.GroupList = selectedOpportunities(0).GetGroups(Nothing)
                            If oGroupList Is Nothing Then
                                bEnable = True
                            Else
                                If Not oGroupList.Contains(Me.oActApp.ApplicationState.CurrentGroup) Then
                                    bEnable = True
                                End If 'If Not oGroupList.Contains(Me.oActApp.ApplicationState.CurrentGroup) Then
                            End If 'If oGroupList Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                    End If 'If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                End If 'If oViewControl IsNot Nothing Then

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.OpportunityList_LinkToCurrentGroup_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors the contact click for groups. The confirmation names the group, and UpdateGroups
        ''' receives only the current group's ID before Update is called.
        ''' </summary>
        Private Sub OpportunityList_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim oViewControl As Act.UI.OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.OpportunityView.OpportunityListView)
                If oViewControl IsNot Nothing Then
                    Dim selectedOpportunities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oViewControl, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                    If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                        If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Opportunity, Me.oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                                selectedOpportunities(0).UpdateGroups(New Guid() {Me.oActApp.ApplicationState.CurrentGroup.ID}, Nothing)
                                selectedOpportunities(0).Update()
                            End If
                        End If 'If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                    End If 'If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                End If 'If oViewControl IsNot Nothing Then

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.OpportunityList_LinkToCurrentGroup_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Applies the same popup rule to the current company. The company Name goes into the
        ''' caption, and GetCompanies supplies the existing links that are tested with Contains.
        ''' </summary>
        Private Sub OpportunityList_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                Dim oViewControl As Act.UI.OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.OpportunityView.OpportunityListView)
                If oViewControl IsNot Nothing Then

                    Dim selectedOpportunities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oViewControl, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                    If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                        If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                            sInfo = Me.oActApp.ApplicationState.CurrentCompany.Name

                            ' If the company list is Nothing, linking is offered. If the list
                            ' already contains the current company, bEnable stays False and the
                            ' caption still shows the company name.
                            Dim oCompanyList As Act.Framework.Companies.CompanyList = selectedOpportunities(0).GetCompanies(Nothing)
                            If oCompanyList Is Nothing Then
                                bEnable = True
                            Else
                                If Not oCompanyList.Contains(Me.oActApp.ApplicationState.CurrentCompany) Then
                                    bEnable = True
                                End If 'If Not oCompanyList.Contains(Me.oActApp.ApplicationState.CurrentCompany) Then
                            End If 'If oCompanyList Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                    End If 'If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                End If 'If oViewControl IsNot Nothing Then

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.OpportunityList_LinkToCurrentCompany_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors the other opportunity-list clicks. It confirms with the company name, passes the
        ''' current company's ID alone to UpdateCompanies, and then calls Update.
        ''' </summary>
        Private Sub OpportunityList_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim oViewControl As Act.UI.OpportunityView.OpportunityListView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.OpportunityView.OpportunityListView)
                If oViewControl IsNot Nothing Then
                    Dim selectedOpportunities() As Act.Framework.Opportunities.Opportunity = TryCast(Reflect.GetObject(oViewControl, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
                    If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                        If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.Opportunity, Me.oActApp.ApplicationState.CurrentCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                                selectedOpportunities(0).UpdateCompanies(New Guid() {Me.oActApp.ApplicationState.CurrentCompany.ID}, Nothing)
                                selectedOpportunities(0).Update()
                            End If
                        End If 'If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                    End If 'If selectedOpportunities IsNot Nothing AndAlso selectedOpportunities.Length = 1 Then
                End If 'If oViewControl IsNot Nothing Then

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.OpportunityList_LinkToCurrentCompany_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Reads the task list's SelectedActivities property directly, without reflection, and also
        ''' rejects a single selected entry that is Nothing. A missing ActivityContacts collection
        ''' disables the item here, which matches the click handler: that handler requires the
        ''' collection because it adds the contact straight into it.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then

                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                            sInfo = Me.oActApp.ApplicationState.CurrentContact.FullName

                            If selectedActivities(0).ActivityContacts Is Nothing Then
                                bEnable = False
                            Else
                                ' The item starts enabled and the activity's contacts are scanned.
                                ' The first entry whose Key equals the current contact's ID
                                ' disables the item and ends the loop. Example: with entries keyed
                                ' A and B and a current contact with ID B, the second iteration
                                ' matches and the item ends disabled.
                                bEnable = True
                                For Each oAC As Act.Framework.Activities.ActivityContact In selectedActivities(0).ActivityContacts
                                    If oAC.Key.Equals(Me.oActApp.ApplicationState.CurrentContact.ID) Then
                                        bEnable = False
                                        Exit For
                                    End If
                                Next
                            End If 'If selectedActivities(0).ActivityContacts Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

                ' As in the other popups, the name-bearing caption is used whenever a current
                ' contact was found. It is used even if the scan above disabled the item.
                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Checks ActivityContacts for Nothing together with the current contact, because after a
        ''' Yes answer the contact is added directly to that collection. Update is then called on
        ''' the activity.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then
                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso selectedActivities(0).ActivityContacts IsNot Nothing Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentContact.FullName), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                                selectedActivities(0).ActivityContacts.Add(Me.oActApp.ApplicationState.CurrentContact)
                                selectedActivities(0).Update()
                            End If
                        End If 'If Me.oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso selectedActivities(0).ActivityContacts IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the group rule to a single selected task-list activity. The activity's own
        ''' GetGroups result is tested for Nothing and then for containing
        ''' ApplicationState.CurrentGroup.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then

                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                            sInfo = Me.oActApp.ApplicationState.CurrentGroup.Name

                            ' GetGroups is called once for the Nothing test and again for
                            ' Contains. Each call works on whatever that call returns.
                            If selectedActivities(0).GetGroups() Is Nothing Then
                                bEnable = True
                            Else
                                If Not selectedActivities(0).GetGroups().Contains(Me.oActApp.ApplicationState.CurrentGroup) Then
                                    bEnable = True
                                End If 'If Not selectedActivities(0).GetGroups().Contains(Me.oActApp.ApplicationState.CurrentGroup) Then
                            End If 'If selectedActivities(0).GetGroups() Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentGroup_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Links the current group to the one selected activity after Yes/No confirmation. Unlike
        ''' the opportunity variant, it builds the group list through ActGroupList and hands it to
        ''' SetGroups.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then
                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                                ' A StatusForm1 is created and given a title, the link caption as
                                ' its first info line, an empty second line and the plugin icon.
                                ' The configured form is then passed to addGroup.
                                Dim statusForm As New StatusForm1
                                With statusForm
                                    .lblTitle.Text = "ACTPlus"
                                    .lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                                    .lblInfo2.Text = String.Empty
                                    .picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                End With

                                ' The ActGroupList is bound to oActApp and filled from the
                                ' activity's GetGroups result before addGroup adds the current
                                ' group. SetGroups then receives oGroupList.List, and Update
                                ' follows on the same activity.
                                Dim oGroupList As New ActGroupList(Me.oActApp)
                                oGroupList.loadByGroupList(selectedActivities(0).GetGroups)
                                oGroupList.addGroup(statusForm, Me.oActApp.ApplicationState.CurrentGroup)

                                selectedActivities(0).SetGroups(oGroupList.List)
                                selectedActivities(0).Update()
                            End If
                        End If 'If Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentGroup_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Applies the same enabling rule to companies on a task-list activity. An activity with no
        ''' company list, or one whose list lacks the current company, gets the enabled item.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then

                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                            sInfo = Me.oActApp.ApplicationState.CurrentCompany.Name

                            ' A Nothing result from GetCompanies enables linking. Otherwise the
                            ' item stays disabled when the current company is already contained.
                            If selectedActivities(0).GetCompanies() Is Nothing Then
                                bEnable = True
                            Else
                                If Not selectedActivities(0).GetCompanies().Contains(Me.oActApp.ApplicationState.CurrentCompany) Then
                                    bEnable = True
                                End If 'If Not selectedActivities(0).GetCompanies().Contains(Me.oActApp.ApplicationState.CurrentCompany) Then
                            End If 'If selectedActivities(0).GetCompanies() Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentCompany_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Follows the group click's pattern for companies: status form setup, an ActCompanyList
        ''' loaded from the activity's companies, addCompany with the current company, then
        ''' SetCompanies and Update.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then
                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                                Dim statusForm As New StatusForm1
                                With statusForm
                                    .lblTitle.Text = "ACTPlus"
                                    .lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                                    .lblInfo2.Text = String.Empty
                                    .picIcon.Image = ResACTPlus.Logo32_ACTPlus
                                End With

                                ' Loading comes before addCompany. The list handed to SetCompanies
                                ' is therefore built from the activity's current companies plus
                                ' the current company passed to addCompany.
                                Dim oCompanyList As New ActCompanyList(Me.oActApp)
                                oCompanyList.loadByCompanyList(selectedActivities(0).GetCompanies)
                                oCompanyList.addCompany(statusForm, Me.oActApp.ApplicationState.CurrentCompany)

                                selectedActivities(0).SetCompanies(oCompanyList.List)
                                selectedActivities(0).Update()
                            End If
                        End If 'If Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentCompany_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub


        ''' <summary>
        ''' Uses ApplicationState.CurrentOpportunity and the activity's GetOpportunities for the
        ''' enable test. The opportunity Name fills the WithInfo caption.
        ''' </summary>
        Public Sub TaskView_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnable As Boolean = False
                Dim sInfo As String = Nothing

                Dim oViewControl As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.ActivityViews.TaskView)
                If oViewControl IsNot Nothing Then

                    Dim selectedActivities() As Act.Framework.Activities.Activity = oViewControl.SelectedActivities
                    If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                        If Me.oActApp.ApplicationState.CurrentOpportunity IsNot Nothing Then
                            sInfo = Me.oActApp.ApplicationState.CurrentOpportunity.Name

                            ' No opportunity list enables the item. An existing list enables it
                            ' only when Contains reports that the current opportunity is not yet
                            ' linked.
                            If selectedActivities(0).GetOpportunities() Is Nothing Then
                                bEnable = True
                            Else
                                If Not selectedActivities(0).GetOpportunities().Contains(Me.oActApp.ApplicationState.CurrentOpportunity) Then
                                    bEnable = True
                                End If 'If Not selectedActivities(0).GetOpportunities().Contains(Me.oActApp.ApplicationState.CurrentOpportunity) Then
                            End If 'If selectedActivities(0).GetOpportunities() Is Nothing Then
                        End If 'If Me.oActApp.ApplicationState.CurrentOpportunity IsNot Nothing Then
                    End If 'If selectedActivities IsNot Nothing AndAlso selectedActivities.Length = 1 AndAlso selectedActivities(0) IsNot Nothing Then
                End If 'If oViewControl IsNot Nothing Then

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnable
                ' As in every popup here, ItemsChanged runs last, after the caption and Enabled
                ' state are final.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                ' Errors are reported with this method's name, so a message box identifies which
                ' popup failed.
                MsgBox("Fehler in ActPlusClass.TaskView_LinkToCurrentOpportunity_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

#End Region

    End Class 'Class ActPlusClass

End Namespace 'Namespace DalraRel.SybeVel5.Plugin.ActPlus
