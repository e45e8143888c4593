' Context-menu handlers that link the single selected note, opportunity or activity to the record
' currently selected in the host application (contact, group, company or opportunity, read from
' oActApp.ApplicationState). Each Popup handler runs before its menu is shown. It writes the
' current record's name into the item text and enables the item only when exactly one item is
' selected, a current record exists and that record is not yet linked. It then calls the menu's
' ItemsChanged by reflection. Each Click handler repeats the selection check, asks a Yes/No
' question and writes the link. Any exception is shown in a message box naming the handler.
Imports Act.Shared.Windows.Forms
Imports Act.Framework
Imports Act.Framework.Entities
Imports Act.Framework.PrimaryTypes
Imports Act.Framework.FullTypes
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Framework.Companies
Imports Act.Framework.PrimaryTypes.Address
Imports Act.Shared.Utilities.Parses
Imports Act.Framework.MutableEntities
Imports Act.Framework.Activities
Imports Act.Framework.Fields
Imports Act.Shared.Collections
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Views
Imports Act.Shared.Configuration
Imports MSReg4Lib
Imports Act.UI.Calendar.Views
Imports Act.UI.Widgets
Imports Act.UI.Opportunities.Views
Imports Act.UI.Activities.Views
Imports DalraRel.SybeVel5.Plugin.Entity
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.ListFilterItems
Imports DalraRel.SybeVel5.Plugin.ListFilters
Imports DalraRel.SybeVel5.Plugin.CustomFields
Imports DalraRel.SybeVel5.Plugin.FavoritItems

Namespace ActPlus
    Partial Public Class ActPlusClass

#Region "Steuerelemente_Funktionen (Notes)"

#Region "TabNotes (Kontaktnotizen)"


        ''' <summary>
        ''' Adds the current opportunity to the opportunity list of the one selected contact note,
        ''' after the user confirms.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)

            ' Every exception thrown below, including those from the list helper or Update(), is
            ' caught and shown as a message box, so the host never sees it.
            Try

                '*****************************************************************************************
                ' Diese Funktion veknüpft eine Kontaktnotiz mit der aktuellen gewählten Verknüpfung
                '*****************************************************************************************

                If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub


                ' Needs exactly one selected note and a current opportunity. With zero or several
                ' notes selected, or no current opportunity, the handler ends without any message.
                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    ' In the question text, {0} receives the localized word for a note and {1} the
                    ' current opportunity's name. Only Yes continues; No or closing the box leaves
                    ' the note unchanged.
                    If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentOpportunity, My.Resources.ResSybeVel.Note, oActApp.ApplicationState.CurrentOpportunity.Name), _
                       MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then

                        ' The status form is filled with title, info text and icon here and then
                        ' handed to addOpportunity below. This handler does not show it itself.
                        Dim oStatusForm As New StatusForm1
                        oStatusForm.lblTitle.Text = "ACTPlus"
                        oStatusForm.lblInfo1.Text = My.Resources.ResACTPlus.LinkToCurrentOpportunity
                        oStatusForm.lblInfo2.Text = String.Empty
                        oStatusForm.picIcon.Image = My.Resources.ResACTPlus.Logo32_ACTPlus

                        ' The note's existing opportunity links are loaded into the helper list
                        ' first, so the current opportunity is added to them rather than building
                        ' a list from scratch.
                        Dim oOpportunityList As New ActOpportunityList(oActApp)
                        oOpportunityList.loadByOpportunityList(ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList)
                        ' The helper receives the status form and the current opportunity.
                        ' Whatever list it holds afterwards becomes the note's new link list.
                        oOpportunityList.addOpportunity(oStatusForm, oActApp.ApplicationState.CurrentOpportunity)
                        ' The merged list is assigned back before Update(), so the Update() call
                        ' writes the list that includes the added opportunity.
                        ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList = oOpportunityList.List
                        ' Writes the changed note. Without this call the new opportunity list is
                        ' only set on the object in memory.
                        ctxMenuItem.NotesStriker.SelectedNotes(0).Update()

                    End If

                End If

            Catch ex As Exception
                ' The message names this handler and appends the full exception text, including
                ' the stack trace, for diagnosis.
                MsgBox("Fehler in ActPlusClass.TabNotes_LinkToCurrentOpportunity_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

#End Region

#Region "TabOpportunity (Verknüpfungen)"

        ''' <summary>
        ''' Prepares the "link to current contact" item on the opportunities tab each time its
        ''' context menu opens. The text and enabled state set here decide whether the matching
        ''' Click handler can be reached.
        ''' </summary>
        Private Sub TabOpportunity_LinkToCurrentContact_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try


                ' Without a menu item there is no text or enabled state to set, so the handler
                ' leaves early.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub


                '*****************************************************************************************
                ' Diese Funktion verknüpft eine Verknüpfung mit dem aktuellen Kontakt aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' Stays Nothing unless all conditions below hold. That later selects the plain
                ' item text instead of the text with the contact name.
                Dim sContact As String = Nothing

                ' Requires exactly one selected opportunity and a current contact. If either is
                ' missing, blnEnable stays False and the item is shown disabled.
                If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then


                    ' Read before the link check, so the name appears in the text even when the
                    ' item ends up disabled because the contact is already linked.
                    sContact = oActApp.ApplicationState.CurrentContact.FullName

                    ' Reads the contacts already linked to the selected opportunity. The Nothing
                    ' argument is passed as is.
                    Dim oContactList As Act.Framework.Contacts.ContactList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(Nothing)
                    ' A Nothing list is treated as "no contacts linked", so linking is allowed.
                    If oContactList Is Nothing Then
                        blnEnable = True
                    Else
                        ' Enables the item only if the current contact is not already in the list.
                        ' This keeps the same contact from being linked twice through this menu.
                        If Not oContactList.Contains(oActApp.ApplicationState.CurrentContact) Then
                            blnEnable = True
                        End If
                    End If

                End If

                ' With no current contact or no single selection, the neutral resource text is
                ' used. Otherwise the contact's full name is put into the {0} slot of the WithInfo
                ' text.
                If String.IsNullOrEmpty(sContact) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentContactWithInfo, sContact)
                End If

                ' Takes the result of the checks above. Every path that skips them leaves the item
                ' disabled.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' ItemsChanged is looked up by name at run time with the argument 0, so the
                ' compiler cannot check it. It is called after text and Enabled are set, so the
                ' menu is told about the final state.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As Exception
                ' Popup errors are reported the same way as click errors, naming this handler.
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCurrentContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Links the current contact to the selected opportunity after a Yes/No question. Only the
        ''' popup checks whether the contact is already linked; this handler does not.
        ''' </summary>
        Private Sub TabOpportunity_LinkToCurrentContact_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                ' An item without an opportunity view has no selection to work on.
                If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft eine Verknüpfung (Verknüpfung) mit dem aktuellen Kontakt aus ACT!
                '*****************************************************************************************

                If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then

                    ' {0} receives the localized word for an opportunity and {1} the contact's
                    ' full name. The change below happens only on Yes.
                    If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentContact, My.Resources.ResSybeVel.Opportunity, oActApp.ApplicationState.CurrentContact.FullName), _
                        MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                        ' Passes a one-element Guid array holding only the current contact's ID,
                        ' with Nothing as the second argument.
                        ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateContacts(New Guid() {oActApp.ApplicationState.CurrentContact.ID}, Nothing)
                    End If

                End If

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCurrentContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Prepares the "link to current group" item on the opportunities tab. It follows the same
        ''' pattern as the contact popup, but checks the opportunity's group list.
        ''' </summary>
        Private Sub TabOpportunity_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try


                ' Without a menu item there is nothing to label or enable.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft eine Verknüpfung mit der aktuellen Gruppe aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' Stays Nothing when no group is current or the selection is not exactly one
                ' opportunity. In that case the plain text is shown.
                Dim sGroup As String = Nothing

                ' A current group and exactly one selected opportunity are both required before
                ' the link state is checked.
                If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then

                    sGroup = oActApp.ApplicationState.CurrentGroup.Name

                    ' Reads the groups already linked to the selected opportunity.
                    Dim oGroupList As Act.Framework.Groups.GroupList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(Nothing)
                    ' A Nothing group list counts as "no groups linked", so the item is enabled.
                    If oGroupList Is Nothing Then
                        blnEnable = True
                    Else
                        ' If the current group is already in the list, the item stays disabled.
                        If Not oGroupList.Contains(oActApp.ApplicationState.CurrentGroup) Then
                            blnEnable = True
                        End If
                    End If

                End If

                ' Chooses between the plain text and the text carrying the group name in {0}.
                If String.IsNullOrEmpty(sGroup) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentGroupWithInfo, sGroup)
                End If

                ' The computed flag decides whether the Click handler below can be reached from
                ' this menu.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' Tells the context menu by name-based invocation that its items changed, after
                ' the final text and state are set.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCurrentGroup_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the current group as a link of the one selected opportunity once the user
        ''' confirms.
        ''' </summary>
        Private Sub TabOpportunity_LinkToCurrentGroup_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                ' An item without an opportunity view has no selection, so nothing is done.
                If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft eine Verknüpfung (Verknüpfung) mit der aktuellen Gruppe aus ACT!
                '*****************************************************************************************

                If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then

                    ' {0} receives the localized word for an opportunity and {1} the group name.
                    ' No or closing the box skips the write.
                    If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentGroup, My.Resources.ResSybeVel.Opportunity, oActApp.ApplicationState.CurrentGroup.Name), _
                        MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                        ' Sends only the current group's ID, as a one-element Guid array, with
                        ' Nothing as the second argument.
                        ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateGroups(New Guid() {oActApp.ApplicationState.CurrentGroup.ID}, Nothing)
                    End If
                End If

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCurrentGroup_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Prepares the "link to current company" item on the opportunities tab, checking the
        ''' opportunity's company list.
        ''' </summary>
        Private Sub TabOpportunity_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try


                ' Without a menu item there is nothing to update.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft eine Verknüpfung mit der aktuellen Organisation aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' Holds the company name for the item text. It stays Nothing unless the conditions
                ' below hold.
                Dim sCompany As String = Nothing

                ' Needs a current company and exactly one selected opportunity before the existing
                ' links are checked.
                If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then

                    sCompany = oActApp.ApplicationState.CurrentCompany.Name

                    ' Reads the companies already linked to the selected opportunity.
                    Dim oCompanyList As Act.Framework.Companies.CompanyList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(Nothing)
                    ' A Nothing company list means no existing links, so linking is allowed.
                    If oCompanyList Is Nothing Then
                        blnEnable = True
                    Else
                        ' A company that is already linked keeps the item disabled.
                        If Not oCompanyList.Contains(oActApp.ApplicationState.CurrentCompany) Then
                            blnEnable = True
                        End If
                    End If

                End If

                ' Without a company name the plain resource text is used. Otherwise the name goes
                ' into {0}.
                If String.IsNullOrEmpty(sCompany) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentCompanyWithInfo, sCompany)
                End If

                ' Applies the result of the link check.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' Notifies the context menu by name-based invocation, after text and Enabled are
                ' final.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCurrentCompany_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Links the current company to the selected opportunity after confirmation.
        ''' </summary>
        Private Sub TabOpportunity_LinkToCurrentCompany_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                ' An item without an opportunity view has no selection to work on.
                If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft eine Verknüpfung (Verknüpfung) mit der aktuellen Organisation aus ACT!
                '*****************************************************************************************

                If Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then

                    ' {0} receives the localized word for an opportunity and {1} the company name.
                    If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentCompany, My.Resources.ResSybeVel.Opportunity, oActApp.ApplicationState.CurrentCompany.Name), _
                        MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                        ' Sends only the current company's ID, as a one-element Guid array, with
                        ' Nothing as the second argument.
                        ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateCompanies(New Guid() {oActApp.ApplicationState.CurrentCompany.ID}, Nothing)
                    End If

                End If

            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCurrentCompany_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub
#End Region

#Region "TabActivities (Termine)"

#Region "Kontakt"
        ''' <summary>
        ''' Prepares the "link to current contact" item on an activities tab. The selection is read
        ''' from the tab object through reflection, not through a typed view.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentContact_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try


                ' Without a menu item the handler has nothing to set.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin mit dem aktuellen Kontakt aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' Held as Object because the tab is only reached through name-based calls such as
                ' GetSelectedActivities.
                Dim sContact As String = Nothing
                Dim oActivities As Object = ctxMenuItem.TabPage
                If Not oActivities Is Nothing Then
                    ' TryCast returns Nothing when the call returns nothing or something other
                    ' than an Activity array. The check below then treats that as no selection.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' Needs a non-Nothing first entry in a one-element selection and a current
                    ' contact. Otherwise the item stays disabled with the plain text.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                        sContact = oActApp.ApplicationState.CurrentContact.FullName
                        ' A Nothing contact collection leaves nothing to add the contact to.
                        If aSelectedActivities(0).ActivityContacts Is Nothing Then
                            blnEnable = False
                        Else
                            ' Starts enabled and is switched off by the loop below if the contact
                            ' is already among the activity's contacts.
                            blnEnable = True
                            ' Example: the activity has three contacts and the second one's Key
                            ' equals the current contact ID. The loop stops at the second entry
                            ' and the item is disabled.
                            For Each oActivityContact As ActivityContact In aSelectedActivities(0).ActivityContacts
                                ' Compares the entry's Key with the contact's ID instead of
                                ' comparing contact objects.
                                If oActivityContact.Key.Equals(oActApp.ApplicationState.CurrentContact.ID) Then
                                    blnEnable = False
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                ' Chooses between the neutral text and the text showing the contact's full name.
                If String.IsNullOrEmpty(sContact) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentContactWithInfo, sContact)
                End If

                ' Unlike the group, company and opportunity popups, a Nothing collection here
                ' leads to a disabled item.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' Notifies the context menu by name, after text and Enabled are set.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception

                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)

            End Try

        End Sub

        ''' <summary>
        ''' Adds the current contact to the single selected activity after a Yes/No question.
        ''' Whether the contact is already linked is left to the popup.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentContact_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try


                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin (Verknüpfung) mit dem aktuellen Kontakt aus ACT!
                '*****************************************************************************************
                Dim iResult As Integer = 0
                ' The tab object is used only through reflection, like in the popup.
                Dim oActivities As Object = ctxMenuItem.TabPage

                If Not oActivities Is Nothing Then
                    ' The same reflection call as in the popup reads the selection again at click
                    ' time instead of reusing the popup's result.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' The selection must still be exactly one activity, and a current contact must
                    ' exist, at click time.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                        ' {0} receives the localized word for an activity and {1} the contact's
                        ' full name.
                        If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentContact, My.Resources.ResSybeVel.Activity, oActApp.ApplicationState.CurrentContact.FullName), _
                            MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then

                            ' The contact is added to the activity's contact collection first.
                            ' Update() then writes the changed activity.
                            aSelectedActivities(0).ActivityContacts.Add(oActApp.ApplicationState.CurrentContact)
                            aSelectedActivities(0).Update()

                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any exception from the reflection call, the collection or Update() ends up in
                ' this message box.
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try

        End Sub

#End Region

#Region "Verknüpfung/Gruppe"

        ''' <summary>
        ''' Prepares the "link to current group" item on an activities tab, using the activity's own
        ''' group list.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                ' Without a menu item there is nothing to update.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin mit der aktuellen Gruppe aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' The tab object is reached only by name-based calls.
                Dim sGroup As String = Nothing
                Dim oActivities As Object = ctxMenuItem.TabPage
                If Not oActivities Is Nothing Then
                    ' A result that is not an Activity array becomes Nothing and leaves the item
                    ' disabled.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' Requires one non-Nothing selected activity and a current group.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                        sGroup = oActApp.ApplicationState.CurrentGroup.Name
                        ' A Nothing group list counts as no linked groups, so the item is enabled.
                        If aSelectedActivities(0).GetGroups Is Nothing Then
                            blnEnable = True
                        Else
                            ' Enables the item only if the current group is not yet among the
                            ' activity's groups.
                            If Not aSelectedActivities(0).GetGroups.Contains(oActApp.ApplicationState.CurrentGroup) Then
                                blnEnable = True
                            End If
                        End If
                    End If
                End If

                ' Plain text without a group, otherwise the group name in {0}.
                If String.IsNullOrEmpty(sGroup) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentGroupWithInfo, sGroup)
                End If

                ' Applies the result of the link check.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' Notifies the menu by name, after its final text and state are set.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentGroup_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Adds the current group to the selected activity's groups by merging lists, then writes
        ''' the activity.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentGroup_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try


                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin (Verknüpfung) mit der aktuellen Gruppe aus ACT!
                '*****************************************************************************************
                Dim iResult As Integer = 0
                ' The tab object is used only through reflection.
                Dim oActivities As Object = ctxMenuItem.TabPage

                If Not oActivities Is Nothing Then
                    ' The selection is read again at click time.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' One non-Nothing selected activity and a current group are required;
                    ' otherwise nothing happens.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                        ' {0} receives the localized word for an activity and {1} the group name.
                        If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentGroup, My.Resources.ResSybeVel.Activity, oActApp.ApplicationState.CurrentGroup.Name), _
                            MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                            'die Gruppe aktualisieren
                            Dim oStatusForm As New StatusForm1
                            ' The status form is prepared and then given to addGroup below.
                            oStatusForm.lblTitle.Text = "ACTPlus"
                            oStatusForm.lblInfo1.Text = My.Resources.ResACTPlus.LinkToCurrentGroup
                            oStatusForm.lblInfo2.Text = String.Empty
                            oStatusForm.picIcon.Image = My.Resources.ResACTPlus.Logo32_ACTPlus

                            ' The helper starts from the activity's current groups, so existing
                            ' links are carried into the list written back.
                            Dim oGroupList As New ActGroupList(oActApp)
                            oGroupList.loadByGroupList(aSelectedActivities(0).GetGroups())
                            oGroupList.addGroup(oStatusForm, oActApp.ApplicationState.CurrentGroup)
                            ' The merged list replaces the activity's group list. Update() below
                            ' writes it.
                            aSelectedActivities(0).SetGroups(oGroupList.List)
                            aSelectedActivities(0).Update()

                        End If
                    End If
                End If

            Catch ex As Exception
                ' Reports any failure from the merge or the write with the handler name.
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentGroup_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try

        End Sub
#End Region

#Region "Organisation"
        ''' <summary>
        ''' Prepares the "link to current company" item on an activities tab, checking the
        ''' activity's company list.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                ' Without a menu item there is nothing to set.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin mit der aktuellen Organisation aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' Holds the company name for the item text. It stays Nothing unless the conditions
                ' below hold.
                Dim sCompany As String = Nothing
                Dim oActivities As Object = ctxMenuItem.TabPage
                If Not oActivities Is Nothing Then
                    ' A result of any other type becomes Nothing and disables the item.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' Requires one non-Nothing selected activity and a current company.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                        sCompany = oActApp.ApplicationState.CurrentCompany.Name
                        ' A Nothing company list means no linked companies, so the item is
                        ' enabled.
                        If aSelectedActivities(0).GetCompanies Is Nothing Then
                            blnEnable = True
                        Else
                            ' A company that is already linked leaves the item disabled.
                            If Not aSelectedActivities(0).GetCompanies.Contains(oActApp.ApplicationState.CurrentCompany) Then
                                blnEnable = True
                            End If
                        End If
                    End If
                End If

                ' Plain text without a company, otherwise the company name in {0}.
                If String.IsNullOrEmpty(sCompany) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentCompanyWithInfo, sCompany)
                End If

                ' Applies the result of the link check.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' Notifies the menu by name once text and state are final.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As Exception
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentCompany_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Merges the current company into the selected activity's companies and writes the
        ''' activity after confirmation.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentCompany_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin (Verknüpfung) mit der aktuellen Organisation aus ACT!
                '*****************************************************************************************
                Dim iResult As Integer = 0
                ' The tab object is used only through reflection.
                Dim oActivities As Object = ctxMenuItem.TabPage

                If Not oActivities Is Nothing Then
                    ' The selection is read again at click time.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' One non-Nothing selected activity and a current company are required.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                        ' {0} receives the localized word for an activity and {1} the company
                        ' name.
                        If MsgBox(String.Format(My.Resources.ResACTPlus.QuestionLinkToCurrentCompany, My.Resources.ResSybeVel.Activity, oActApp.ApplicationState.CurrentCompany.Name), _
                            MsgBoxStyle.YesNo, My.Resources.ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                            'die Organisation aktualisieren
                            Dim oStatusForm As New StatusForm1
                            ' The status form is prepared and then given to addCompany below.
                            oStatusForm.lblTitle.Text = "ACTPlus"
                            oStatusForm.lblInfo1.Text = My.Resources.ResACTPlus.LinkToCurrentCompany
                            oStatusForm.lblInfo2.Text = String.Empty
                            oStatusForm.picIcon.Image = My.Resources.ResACTPlus.Logo32_ACTPlus

                            ' The helper is loaded with the activity's existing companies before
                            ' the current one is added, so existing links stay in the list written
                            ' back.
                            Dim oCompanyList As New ActCompanyList(oActApp)
                            oCompanyList.loadByCompanyList(aSelectedActivities(0).GetCompanies())
                            oCompanyList.addCompany(oStatusForm, oActApp.ApplicationState.CurrentCompany)
                            ' The merged list replaces the activity's companies, and Update()
                            ' writes the change.
                            aSelectedActivities(0).SetCompanies(oCompanyList.List)
                            aSelectedActivities(0).Update()
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Reports any failure with the handler name and exception text.
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentCompany_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub
#End Region

#Region "Verknüpfung"
        ''' <summary>
        ''' Prepares the "link to current opportunity" item on an activities tab, checking the
        ''' activity's opportunity list.
        ''' </summary>
        Public Sub TabActivities_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
            Try

                ' Without a menu item there is nothing to update.
                If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

                '*****************************************************************************************
                ' Diese Funktion verknüpft einen Termin mit der aktuellen Verknüpfung aus ACT!
                '*****************************************************************************************
                Dim blnEnable As Boolean = False
                ' Holds the opportunity name for the item text. It stays Nothing unless the
                ' conditions below hold.
                Dim sOpportunity As String = Nothing
                Dim oActivities As Object = ctxMenuItem.TabPage
                If Not oActivities Is Nothing Then
                    ' A result that is not an Activity array yields Nothing and a disabled item.
                    Dim aSelectedActivities As Activity() = TryCast(Reflect.InvokeMethod(oActivities, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    ' Requires one non-Nothing selected activity and a current opportunity.
                    If Not aSelectedActivities Is Nothing AndAlso aSelectedActivities.Length = 1 AndAlso Not aSelectedActivities(0) Is Nothing AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                        sOpportunity = oActApp.ApplicationState.CurrentOpportunity.Name
                        ' A Nothing opportunity list counts as no links, so the item is enabled.
                        If aSelectedActivities(0).GetOpportunities Is Nothing Then
                            blnEnable = True
                        Else
                            ' The item stays disabled when the current opportunity is already
                            ' linked.
                            If Not aSelectedActivities(0).GetOpportunities.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                                blnEnable = True
                            End If
                        End If
                    End If
                End If

                ' Plain text without an opportunity, otherwise its name in {0}.
                If String.IsNullOrEmpty(sOpportunity) Then
                    ctxMenuItem.MenuItem.Text = My.Resources.ResACTPlus.LinkToCurrentOpportunity
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(My.Resources.ResACTPlus.LinkToCurrentOpportunityWithInfo, sOpportunity)
                End If

                ' Applies the result of the link check.
                ctxMenuItem.MenuItem.Enabled = blnEnable
                ' Notifies the menu by name after text and Enabled are set.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As Exception
                ' Popup failures are shown with this handler's name and the exception text.
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCurrentOpportunity_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

#End Region
#End Region

#End Region

    End Class

End Namespace
