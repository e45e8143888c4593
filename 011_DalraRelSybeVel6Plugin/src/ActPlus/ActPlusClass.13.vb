' Builds and switches the plugin's extra context-menu entries in the host application's detail,
' list, calendar, task, history, notes, activities and opportunity views. InitContextMenuCopyLink
' creates the four copy-link entries and their splitters, placing them relative to an index passed
' in by the caller. activate turns on the group list, company list, go-to and copy-link entries
' for everyone, and turns the link-to entries on or off according to the Standard role check.
' deactivate turns every family off regardless of role, and reactivate runs deactivate and then
' activate. The bActivated flag records whether the last full switch-on or switch-off finished
' without an exception.
Imports Act.UI
Imports Act.UI.Activities.Views
Imports Act.UI.Calendar.Views
Imports Act.UI.Opportunities.Views
Imports Act.Framework
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports Act.Shared.Windows.Forms
Imports DalraRel.NetScript.VBNetEditor.CodeArea

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements IPlugin
        Implements IHasErrorManager

        ''' <summary>
        ''' Initialize context menu for copy link
        ''' </summary>
        ''' <param name="oMenuImage">The icon for the copy link tasks</param>
        ''' <param name="index">start index of menu items</param>
        ''' <remarks>all copy link ctx-menus are initialized</remarks>
        Private Sub InitContextMenuCopyLink(ByVal oMenuImage As MenuImage, ByVal index As Integer)

            ' Each call creates new item objects and overwrites these fields, so a second call
            ' replaces the earlier items. Later activate and deactivate calls then act only on the
            ' newest objects. The contact link takes Relative_Index equal to the index passed in,
            ' and Index stays at -1 as it does for the contact, company and group items.
            ctxContactDetail_CopyContactLink = New ActContextMenuItem(oActApp)
            ctxContactDetail_CopyContactLink.View = ActGlobal.ActView.ContactDetailView
            ctxContactDetail_CopyContactLink.Text = ResACTPlus.CopyContactLink
            ctxContactDetail_CopyContactLink.Index = -1
            ctxContactDetail_CopyContactLink.Relative_Index = index
            ctxContactDetail_CopyContactLink.MenuImage = oMenuImage

            ' In the contact view the splitter comes after the link (index + 1). In the company,
            ' group and opportunity views the splitter takes the index and the link takes index +
            ' 1. Because every splitter shows the same "-" text, its own field name in Tag is the
            ' only string that tells them apart.
            ctxContactDetail_CopyContactLinkSplitter1 = New ActContextMenuItem(oActApp)
            ctxContactDetail_CopyContactLinkSplitter1.View = ActGlobal.ActView.ContactDetailView
            ctxContactDetail_CopyContactLinkSplitter1.Text = "-"
            ctxContactDetail_CopyContactLinkSplitter1.Tag = "ctxContactDetail_CopyContactLinkSplitter1"
            ctxContactDetail_CopyContactLinkSplitter1.Index = -1
            ctxContactDetail_CopyContactLinkSplitter1.Relative_Index = index + 1
            ctxContactDetail_CopyContactLinkSplitter1.MenuImage = oMenuImage

            ' Worked example with index = 5: the company splitter gets Relative_Index 5 and the
            ' company link gets 6. The contact view gets the reverse, with the link at 5 and the
            ' splitter at 6.
            ctxCompanyDetail_CopyCompanyLinkSplitter1 = New ActContextMenuItem(oActApp)
            ctxCompanyDetail_CopyCompanyLinkSplitter1.View = ActGlobal.ActView.CompanyDetailView
            ctxCompanyDetail_CopyCompanyLinkSplitter1.Text = "-"
            ctxCompanyDetail_CopyCompanyLinkSplitter1.Tag = "ctxCompanyDetail_CopyCompanyLinkSplitter1"
            ctxCompanyDetail_CopyCompanyLinkSplitter1.Index = -1
            ctxCompanyDetail_CopyCompanyLinkSplitter1.Relative_Index = index
            ctxCompanyDetail_CopyCompanyLinkSplitter1.MenuImage = oMenuImage

            ' The link text comes from the resource class, while the splitter above uses the
            ' literal "-". Both items get the same MenuImage passed in by the caller.
            ctxCompanyDetail_CopyCompanyLink = New ActContextMenuItem(oActApp)
            ctxCompanyDetail_CopyCompanyLink.View = ActGlobal.ActView.CompanyDetailView
            ctxCompanyDetail_CopyCompanyLink.Text = ResACTPlus.CopyCompanyLink
            ctxCompanyDetail_CopyCompanyLink.Index = -1
            ctxCompanyDetail_CopyCompanyLink.Relative_Index = index + 1
            ctxCompanyDetail_CopyCompanyLink.MenuImage = oMenuImage

            ' The group items follow the same pattern as the company items, with the splitter at
            ' index and the link at index + 1, both in GroupDetailView.
            ctxGroupDetail_CopyGroupLinkSplitter1 = New ActContextMenuItem(oActApp)
            ctxGroupDetail_CopyGroupLinkSplitter1.View = ActGlobal.ActView.GroupDetailView
            ctxGroupDetail_CopyGroupLinkSplitter1.Text = "-"
            ctxGroupDetail_CopyGroupLinkSplitter1.Tag = "ctxGroupDetail_CopyGroupLinkSplitter1"
            ctxGroupDetail_CopyGroupLinkSplitter1.Index = -1
            ctxGroupDetail_CopyGroupLinkSplitter1.Relative_Index = index
            ctxGroupDetail_CopyGroupLinkSplitter1.MenuImage = oMenuImage

            ctxGroupDetail_CopyGroupLink = New ActContextMenuItem(oActApp)
            ctxGroupDetail_CopyGroupLink.View = ActGlobal.ActView.GroupDetailView
            ctxGroupDetail_CopyGroupLink.Text = ResACTPlus.CopyGroupLink
            ctxGroupDetail_CopyGroupLink.Index = -1
            ctxGroupDetail_CopyGroupLink.Relative_Index = index + 1
            ctxGroupDetail_CopyGroupLink.MenuImage = oMenuImage

            ' This is the only pair in the method whose Index is set to a fixed value instead of
            ' -1. The splitter gets 3 here and the link gets 4, while Relative_Index still follows
            ' the caller's index.
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1 = New ActContextMenuItem(oActApp)
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.View = ActGlobal.ActView.OpportunityDetailView
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.Text = "-"
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.Tag = "ctxOpportunityDetail_CopyOpportunityLinkSplitter1"
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.Index = 3
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.Relative_Index = index
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.MenuImage = oMenuImage

            ' The fixed Index 4 is one more than its splitter's 3, which keeps the same
            ' splitter-then-link order that the Relative_Index values give.
            ctxOpportunityDetail_CopyOpportunityLink = New ActContextMenuItem(oActApp)
            ctxOpportunityDetail_CopyOpportunityLink.View = ActGlobal.ActView.OpportunityDetailView
            ctxOpportunityDetail_CopyOpportunityLink.Text = ResACTPlus.CopyOpportunityLink
            ctxOpportunityDetail_CopyOpportunityLink.Index = 4
            ctxOpportunityDetail_CopyOpportunityLink.Relative_Index = index + 1
            ctxOpportunityDetail_CopyOpportunityLink.MenuImage = oMenuImage
        End Sub

#Region "Activate and Deactivate"

        ''' <summary>
        ''' The families are switched on in order: group list, company list, go-to, copy link, then
        ''' the role-dependent link-to entries. If a call throws, the entries already switched on
        ''' stay on, the later ones are not touched, and bActivated keeps its previous value.
        ''' </summary>
        Public Sub activate() Implements IPlugin.activate
            Try

                ' These four families are switched on whatever the user's role is. If any of their
                ' fields is still Nothing, the call throws a NullReferenceException, which the
                ' Catch below reports.
                activateGroupList()
                activateCompanyList()
                activateGoto()
                activateCopyLink()
                ' The three link-to families are on only when the Standard role check returns
                ' True. Otherwise they are actively switched off, so an activate call after the
                ' role changes also removes entries that an earlier activate turned on.
                If oRoleManager.checkRole(RoleManager.enmRoles.Standard) Then
                    activateLinkTo()
                    activateLinkToSelectedOpportunity()
                    activateLinkToCompanyOfContact()
                Else
                    deactivateLinkTo()
                    deactivateLinkToSelectedOpportunity()
                    deactivateLinkToCompanyOfContact()
                End If

                ' This line is reached only when every call above returns without throwing. A
                ' failed activation therefore never marks the plugin as activated.
                bActivated = True

            Catch ex As Exception
                ' The exception is shown and swallowed, so a caller of activate cannot tell from
                ' the call alone that it failed. It has to look at bActivated.
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Switches every family off in a fixed order, including the link-to families, even if the
        ''' role check kept them off during activate. A throw partway through leaves the later
        ''' families in their earlier state and leaves bActivated unchanged.
        ''' </summary>
        Public Sub deactivate() Implements IPlugin.deactivate
            Try
                ' Call all context menu items to turn them off
                deactivateGroupList()
                deactivateCompanyList()
                deactivateGoto()
                ' The link-to families are switched off here unconditionally, so deactivate does
                ' not depend on the result of the role check.
                deactivateLinkTo()
                deactivateLinkToSelectedOpportunity()
                deactivateLinkToCompanyOfContact()
                ' Copy link is switched off last, whereas activate switches it on before the
                ' link-to families.
                deactivateCopyLink()

                ' The flag is cleared only when every deactivation call above finished without an
                ' exception.
                Me.bActivated = False

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Because deactivate and activate each catch and report their own exceptions, a failure
        ''' inside deactivate does not stop activate from running. In that case the user may see two
        ''' error boxes from a single reactivate.
        ''' </summary>
        Public Sub reactivate() Implements IPlugin.reactivate
            Try
                ' Switching everything off first means that link-to entries enabled under the
                ' previous role are removed before activate runs the role check again.
                deactivate()
                activate()

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Switches on the three group-list context menus. deactivateGroupList switches off the
        ''' same three fields.
        ''' </summary>
        Private Sub activateGroupList()
            ctxMenuSelectedGroups.activate()
            ctxMenuNotSelectedGroups.activate()
            ctxMenuContactsGroup.activate()
        End Sub
        ''' <summary>
        ''' Switches on the three company-list context menus that deactivateCompanyList switches
        ''' off.
        ''' </summary>
        Private Sub activateCompanyList()
            ctxMenuSelectedCompanies.activate()
            ctxMenuNotSelectedCompanies.activate()
            ctxMenuContactsCompany.activate()
        End Sub
        ''' <summary>
        ''' Each view's go-to block starts with its splitter and then its targets. The opportunity
        ''' list and the three Opportunity tab views (contact, group and company) have only contact,
        ''' group and company targets. Every other view here also has a GotoOpportunity entry.
        ''' </summary>
        Private Sub activateGoto()
            ' The opportunity list block has no GotoOpportunity entry; it has only the splitter
            ' plus the contact, group and company targets.
            ctxOpportunityList_GotoSplitter1.activate()
            ctxOpportunityList_GotoContact.activate()
            ctxOpportunityList_GotoGroup.activate()
            ctxOpportunityList_GotoCompany.activate()

            ' The task view and the calendar each get all four go-to targets after their splitter.
            ctxTaskView_GotoSplitter1.activate()
            ctxTaskView_GotoContact.activate()
            ctxTaskView_GotoGroup.activate()
            ctxTaskView_GotoCompany.activate()
            ctxTaskView_GotoOpportunity.activate()

            ctxCalendar_GotoSplitter1.activate()
            ctxCalendar_GotoContact.activate()
            ctxCalendar_GotoGroup.activate()
            ctxCalendar_GotoCompany.activate()
            ctxCalendar_GotoOpportunity.activate()

            ' The contact, group and company History, Notes and Activities views each follow the
            ' same five-entry pattern: a splitter and then four targets.
            ctxContactHistory_GotoSplitter1.activate()
            ctxContactHistory_GotoContact.activate()
            ctxContactHistory_GotoGroup.activate()
            ctxContactHistory_GotoCompany.activate()
            ctxContactHistory_GotoOpportunity.activate()

            ctxContactNotes_GotoSplitter1.activate()
            ctxContactNotes_GotoContact.activate()
            ctxContactNotes_GotoGroup.activate()
            ctxContactNotes_GotoCompany.activate()
            ctxContactNotes_GotoOpportunity.activate()

            ' The contact Opportunity view has only three targets, with no GotoOpportunity entry,
            ' the same as the group and company Opportunity views further down.
            ctxContactOpportunity_GotoSplitter1.activate()
            ctxContactOpportunity_GotoContact.activate()
            ctxContactOpportunity_GotoGroup.activate()
            ctxContactOpportunity_GotoCompany.activate()

            ctxContactActivities_GotoSplitter1.activate()
            ctxContactActivities_GotoContact.activate()
            ctxContactActivities_GotoGroup.activate()
            ctxContactActivities_GotoCompany.activate()
            ctxContactActivities_GotoOpportunity.activate()

            ctxGroupHistory_GotoSplitter1.activate()
            ctxGroupHistory_GotoContact.activate()
            ctxGroupHistory_GotoGroup.activate()
            ctxGroupHistory_GotoCompany.activate()
            ctxGroupHistory_GotoOpportunity.activate()

            ctxGroupNotes_GotoSplitter1.activate()
            ctxGroupNotes_GotoContact.activate()
            ctxGroupNotes_GotoGroup.activate()
            ctxGroupNotes_GotoCompany.activate()
            ctxGroupNotes_GotoOpportunity.activate()

            ctxGroupOpportunity_GotoSplitter1.activate()
            ctxGroupOpportunity_GotoContact.activate()
            ctxGroupOpportunity_GotoGroup.activate()
            ctxGroupOpportunity_GotoCompany.activate()

            ctxGroupActivities_GotoSplitter1.activate()
            ctxGroupActivities_GotoContact.activate()
            ctxGroupActivities_GotoGroup.activate()
            ctxGroupActivities_GotoCompany.activate()
            ctxGroupActivities_GotoOpportunity.activate()

            ctxCompanyHistory_GotoSplitter1.activate()
            ctxCompanyHistory_GotoContact.activate()
            ctxCompanyHistory_GotoGroup.activate()
            ctxCompanyHistory_GotoCompany.activate()
            ctxCompanyHistory_GotoOpportunity.activate()

            ctxCompanyNotes_GotoSplitter1.activate()
            ctxCompanyNotes_GotoContact.activate()
            ctxCompanyNotes_GotoGroup.activate()
            ctxCompanyNotes_GotoCompany.activate()
            ctxCompanyNotes_GotoOpportunity.activate()

            ctxCompanyOpportunity_GotoSplitter1.activate()
            ctxCompanyOpportunity_GotoContact.activate()
            ctxCompanyOpportunity_GotoGroup.activate()
            ctxCompanyOpportunity_GotoCompany.activate()

            ctxCompanyActivities_GotoSplitter1.activate()
            ctxCompanyActivities_GotoContact.activate()
            ctxCompanyActivities_GotoGroup.activate()
            ctxCompanyActivities_GotoCompany.activate()
            ctxCompanyActivities_GotoOpportunity.activate()

            ' The opportunity History, Notes and Activities views include GotoOpportunity like the
            ' other history, notes and activities views, making five entries each.
            ctxOpportunityHistory_GotoSplitter1.activate()
            ctxOpportunityHistory_GotoContact.activate()
            ctxOpportunityHistory_GotoGroup.activate()
            ctxOpportunityHistory_GotoCompany.activate()
            ctxOpportunityHistory_GotoOpportunity.activate()

            ctxOpportunityNotes_GotoSplitter1.activate()
            ctxOpportunityNotes_GotoContact.activate()
            ctxOpportunityNotes_GotoGroup.activate()
            ctxOpportunityNotes_GotoCompany.activate()
            ctxOpportunityNotes_GotoOpportunity.activate()

            ctxOpportunityActivities_GotoSplitter1.activate()
            ctxOpportunityActivities_GotoContact.activate()
            ctxOpportunityActivities_GotoGroup.activate()
            ctxOpportunityActivities_GotoCompany.activate()
            ctxOpportunityActivities_GotoOpportunity.activate()
        End Sub

        ''' <summary>
        ''' Called only from the Standard-role branch of activate. It uses the same view layout as
        ''' activateGoto: the opportunity list and the three Opportunity views lack the opportunity
        ''' target, and each block starts with its splitter.
        ''' </summary>
        Private Sub activateLinkTo()
            ' The opportunity list gets link targets for the current contact, group and company
            ' only.
            ctxOpportunityList_LinkToSplitter1.activate()
            ctxOpportunityList_LinkToCurrentContact.activate()
            ctxOpportunityList_LinkToCurrentGroup.activate()
            ctxOpportunityList_LinkToCurrentCompany.activate()

            ctxTaskView_LinkToSplitter1.activate()
            ctxTaskView_LinkToCurrentContact.activate()
            ctxTaskView_LinkToCurrentGroup.activate()
            ctxTaskView_LinkToCurrentCompany.activate()
            ctxTaskView_LinkToCurrentOpportunity.activate()

            ctxCalendar_LinkToSplitter1.activate()
            ctxCalendar_LinkToCurrentContact.activate()
            ctxCalendar_LinkToCurrentGroup.activate()
            ctxCalendar_LinkToCurrentCompany.activate()
            ctxCalendar_LinkToCurrentOpportunity.activate()

            ctxContactHistory_LinkToSplitter1.activate()
            ctxContactHistory_LinkToCurrentContact.activate()
            ctxContactHistory_LinkToCurrentGroup.activate()
            ctxContactHistory_LinkToCurrentCompany.activate()
            ctxContactHistory_LinkToCurrentOpportunity.activate()

            ctxContactNotes_LinkToSplitter1.activate()
            ctxContactNotes_LinkToCurrentContact.activate()
            ctxContactNotes_LinkToCurrentGroup.activate()
            ctxContactNotes_LinkToCurrentCompany.activate()
            ctxContactNotes_LinkToCurrentOpportunity.activate()

            ' The contact Opportunity view gets three link targets and no LinkToCurrentOpportunity
            ' entry, as do the group and company Opportunity views below.
            ctxContactOpportunity_LinkToSplitter1.activate()
            ctxContactOpportunity_LinkToCurrentContact.activate()
            ctxContactOpportunity_LinkToCurrentGroup.activate()
            ctxContactOpportunity_LinkToCurrentCompany.activate()

            ctxContactActivities_LinkToSplitter1.activate()
            ctxContactActivities_LinkToCurrentContact.activate()
            ctxContactActivities_LinkToCurrentGroup.activate()
            ctxContactActivities_LinkToCurrentCompany.activate()
            ctxContactActivities_LinkToCurrentOpportunity.activate()

            ctxGroupHistory_LinkToSplitter1.activate()
            ctxGroupHistory_LinkToCurrentContact.activate()
            ctxGroupHistory_LinkToCurrentGroup.activate()
            ctxGroupHistory_LinkToCurrentCompany.activate()
            ctxGroupHistory_LinkToCurrentOpportunity.activate()

            ctxGroupNotes_LinkToSplitter1.activate()
            ctxGroupNotes_LinkToCurrentContact.activate()
            ctxGroupNotes_LinkToCurrentGroup.activate()
            ctxGroupNotes_LinkToCurrentCompany.activate()
            ctxGroupNotes_LinkToCurrentOpportunity.activate()

            ctxGroupOpportunity_LinkToSplitter1.activate()
            ctxGroupOpportunity_LinkToCurrentContact.activate()
            ctxGroupOpportunity_LinkToCurrentGroup.activate()
            ctxGroupOpportunity_LinkToCurrentCompany.activate()

            ctxGroupActivities_LinkToSplitter1.activate()
            ctxGroupActivities_LinkToCurrentContact.activate()
            ctxGroupActivities_LinkToCurrentGroup.activate()
            ctxGroupActivities_LinkToCurrentCompany.activate()
            ctxGroupActivities_LinkToCurrentOpportunity.activate()

            ctxCompanyHistory_LinkToSplitter1.activate()
            ctxCompanyHistory_LinkToCurrentContact.activate()
            ctxCompanyHistory_LinkToCurrentGroup.activate()
            ctxCompanyHistory_LinkToCurrentCompany.activate()
            ctxCompanyHistory_LinkToCurrentOpportunity.activate()

            ctxCompanyNotes_LinkToSplitter1.activate()
            ctxCompanyNotes_LinkToCurrentContact.activate()
            ctxCompanyNotes_LinkToCurrentGroup.activate()
            ctxCompanyNotes_LinkToCurrentCompany.activate()
            ctxCompanyNotes_LinkToCurrentOpportunity.activate()

            ctxCompanyOpportunity_LinkToSplitter1.activate()
            ctxCompanyOpportunity_LinkToCurrentContact.activate()
            ctxCompanyOpportunity_LinkToCurrentGroup.activate()
            ctxCompanyOpportunity_LinkToCurrentCompany.activate()

            ctxCompanyActivities_LinkToSplitter1.activate()
            ctxCompanyActivities_LinkToCurrentContact.activate()
            ctxCompanyActivities_LinkToCurrentGroup.activate()
            ctxCompanyActivities_LinkToCurrentCompany.activate()
            ctxCompanyActivities_LinkToCurrentOpportunity.activate()

            ' The opportunity-side History, Notes and Activities views each get all four
            ' current-record link targets.
            ctxOpportunityHistory_LinkToSplitter1.activate()
            ctxOpportunityHistory_LinkToCurrentContact.activate()
            ctxOpportunityHistory_LinkToCurrentGroup.activate()
            ctxOpportunityHistory_LinkToCurrentCompany.activate()
            ctxOpportunityHistory_LinkToCurrentOpportunity.activate()

            ctxOpportunityNotes_LinkToSplitter1.activate()
            ctxOpportunityNotes_LinkToCurrentContact.activate()
            ctxOpportunityNotes_LinkToCurrentGroup.activate()
            ctxOpportunityNotes_LinkToCurrentCompany.activate()
            ctxOpportunityNotes_LinkToCurrentOpportunity.activate()

            ctxOpportunityActivities_LinkToSplitter1.activate()
            ctxOpportunityActivities_LinkToCurrentContact.activate()
            ctxOpportunityActivities_LinkToCurrentGroup.activate()
            ctxOpportunityActivities_LinkToCurrentCompany.activate()
            ctxOpportunityActivities_LinkToCurrentOpportunity.activate()
        End Sub

        ''' <summary>
        ''' This group has nine entries, covering the History, Notes and Activities views of
        ''' contacts, groups and companies. It has no splitter of its own, and no Opportunity-view
        ''' or opportunity-side entries.
        ''' </summary>
        Private Sub activateLinkToSelectedOpportunity()
            ctxContactHistory_LinkToSelectedOpportunity.activate()
            ctxContactNotes_LinkToSelectedOpportunity.activate()
            ctxContactActivities_LinkToSelectedOpportunity.activate()

            ctxGroupHistory_LinkToSelectedOpportunity.activate()
            ctxGroupNotes_LinkToSelectedOpportunity.activate()
            ctxGroupActivities_LinkToSelectedOpportunity.activate()

            ctxCompanyHistory_LinkToSelectedOpportunity.activate()
            ctxCompanyNotes_LinkToSelectedOpportunity.activate()
            ctxCompanyActivities_LinkToSelectedOpportunity.activate()
        End Sub
        ''' <summary>
        ''' This group has four entries, all in contact views: History, Notes, Activities and the
        ''' contact Opportunity view. It has no splitter of its own.
        ''' </summary>
        Private Sub activateLinkToCompanyOfContact()
            ctxContactHistory_LinkToCompanyOfContact.activate()
            ctxContactNotes_LinkToCompanyOfContact.activate()
            ctxContactActivities_LinkToCompanyOfContact.activate()

            ' The contact Opportunity view gets this entry even though it gets no
            ' selected-opportunity link above.
            ctxContactOpportunity_LinkToCompanyOfContact.activate()
        End Sub
        ''' <summary>
        ''' The four link entries built in InitContextMenuCopyLink are switched here, together
        ''' with the four splitters created beside them.
        ''' </summary>
        Private Sub activateCopyLink()
            ' The items are switched on in creation order, so in the contact view the link comes
            ' before its splitter. In the company, group and opportunity views the splitter comes
            ' first.
            ctxContactDetail_CopyContactLink.activate()
            ctxContactDetail_CopyContactLinkSplitter1.activate()
            ctxCompanyDetail_CopyCompanyLinkSplitter1.activate()
            ctxCompanyDetail_CopyCompanyLink.activate()
            ctxGroupDetail_CopyGroupLinkSplitter1.activate()
            ctxGroupDetail_CopyGroupLink.activate()
            ctxOpportunityDetail_CopyOpportunityLinkSplitter1.activate()
            ctxOpportunityDetail_CopyOpportunityLink.activate()
        End Sub

        ''' <summary>
        ''' Mirrors activateGroupList field for field, so the same three menus that activate turned
        ''' on are turned off.
        ''' </summary>
        Private Sub deactivateGroupList()
            ctxMenuSelectedGroups.deactivate()
            ctxMenuNotSelectedGroups.deactivate()
            ctxMenuContactsGroup.deactivate()
        End Sub
        ''' <summary>
        ''' Mirrors activateCompanyList for the same three company menus.
        ''' </summary>
        Private Sub deactivateCompanyList()
            ctxMenuSelectedCompanies.deactivate()
            ctxMenuNotSelectedCompanies.deactivate()
            ctxMenuContactsCompany.deactivate()
        End Sub
        ''' <summary>
        ''' Goes through the same views, in the same order and with the same per-view entries as
        ''' activateGoto. An entry added to one method must be added to the other, or it will stay
        ''' visible after deactivate.
        ''' </summary>
        Private Sub deactivateGoto()
            ' Splitters are switched off together with their entries, which keeps an orphaned "-"
            ' line from staying in the menu.
            ctxOpportunityList_GotoSplitter1.deactivate()
            ctxOpportunityList_GotoContact.deactivate()
            ctxOpportunityList_GotoGroup.deactivate()
            ctxOpportunityList_GotoCompany.deactivate()

            ctxTaskView_GotoSplitter1.deactivate()
            ctxTaskView_GotoContact.deactivate()
            ctxTaskView_GotoGroup.deactivate()
            ctxTaskView_GotoCompany.deactivate()
            ctxTaskView_GotoOpportunity.deactivate()

            ctxCalendar_GotoSplitter1.deactivate()
            ctxCalendar_GotoContact.deactivate()
            ctxCalendar_GotoGroup.deactivate()
            ctxCalendar_GotoCompany.deactivate()
            ctxCalendar_GotoOpportunity.deactivate()

            ctxContactHistory_GotoSplitter1.deactivate()
            ctxContactHistory_GotoContact.deactivate()
            ctxContactHistory_GotoGroup.deactivate()
            ctxContactHistory_GotoCompany.deactivate()
            ctxContactHistory_GotoOpportunity.deactivate()

            ctxContactNotes_GotoSplitter1.deactivate()
            ctxContactNotes_GotoContact.deactivate()
            ctxContactNotes_GotoGroup.deactivate()
            ctxContactNotes_GotoCompany.deactivate()
            ctxContactNotes_GotoOpportunity.deactivate()

            ' As in activateGoto, the Opportunity-view blocks have no GotoOpportunity entry to
            ' switch off.
            ctxContactOpportunity_GotoSplitter1.deactivate()
            ctxContactOpportunity_GotoContact.deactivate()
            ctxContactOpportunity_GotoGroup.deactivate()
            ctxContactOpportunity_GotoCompany.deactivate()

            ctxContactActivities_GotoSplitter1.deactivate()
            ctxContactActivities_GotoContact.deactivate()
            ctxContactActivities_GotoGroup.deactivate()
            ctxContactActivities_GotoCompany.deactivate()
            ctxContactActivities_GotoOpportunity.deactivate()

            ctxGroupHistory_GotoSplitter1.deactivate()
            ctxGroupHistory_GotoContact.deactivate()
            ctxGroupHistory_GotoGroup.deactivate()
            ctxGroupHistory_GotoCompany.deactivate()
            ctxGroupHistory_GotoOpportunity.deactivate()

            ctxGroupNotes_GotoSplitter1.deactivate()
            ctxGroupNotes_GotoContact.deactivate()
            ctxGroupNotes_GotoGroup.deactivate()
            ctxGroupNotes_GotoCompany.deactivate()
            ctxGroupNotes_GotoOpportunity.deactivate()

            ctxGroupOpportunity_GotoSplitter1.deactivate()
            ctxGroupOpportunity_GotoContact.deactivate()
            ctxGroupOpportunity_GotoGroup.deactivate()
            ctxGroupOpportunity_GotoCompany.deactivate()

            ctxGroupActivities_GotoSplitter1.deactivate()
            ctxGroupActivities_GotoContact.deactivate()
            ctxGroupActivities_GotoGroup.deactivate()
            ctxGroupActivities_GotoCompany.deactivate()
            ctxGroupActivities_GotoOpportunity.deactivate()

            ctxCompanyHistory_GotoSplitter1.deactivate()
            ctxCompanyHistory_GotoContact.deactivate()
            ctxCompanyHistory_GotoGroup.deactivate()
            ctxCompanyHistory_GotoCompany.deactivate()
            ctxCompanyHistory_GotoOpportunity.deactivate()

            ctxCompanyNotes_GotoSplitter1.deactivate()
            ctxCompanyNotes_GotoContact.deactivate()
            ctxCompanyNotes_GotoGroup.deactivate()
            ctxCompanyNotes_GotoCompany.deactivate()
            ctxCompanyNotes_GotoOpportunity.deactivate()

            ctxCompanyOpportunity_GotoSplitter1.deactivate()
            ctxCompanyOpportunity_GotoContact.deactivate()
            ctxCompanyOpportunity_GotoGroup.deactivate()
            ctxCompanyOpportunity_GotoCompany.deactivate()

            ctxCompanyActivities_GotoSplitter1.deactivate()
            ctxCompanyActivities_GotoContact.deactivate()
            ctxCompanyActivities_GotoGroup.deactivate()
            ctxCompanyActivities_GotoCompany.deactivate()
            ctxCompanyActivities_GotoOpportunity.deactivate()

            ctxOpportunityHistory_GotoSplitter1.deactivate()
            ctxOpportunityHistory_GotoContact.deactivate()
            ctxOpportunityHistory_GotoGroup.deactivate()
            ctxOpportunityHistory_GotoCompany.deactivate()
            ctxOpportunityHistory_GotoOpportunity.deactivate()

            ctxOpportunityNotes_GotoSplitter1.deactivate()
            ctxOpportunityNotes_GotoContact.deactivate()
            ctxOpportunityNotes_GotoGroup.deactivate()
            ctxOpportunityNotes_GotoCompany.deactivate()
            ctxOpportunityNotes_GotoOpportunity.deactivate()

            ' The final block matches the last block of activateGoto, so after this call no go-to
            ' entry that activate turned on remains on.
            ctxOpportunityActivities_GotoSplitter1.deactivate()
            ctxOpportunityActivities_GotoContact.deactivate()
            ctxOpportunityActivities_GotoGroup.deactivate()
            ctxOpportunityActivities_GotoCompany.deactivate()
            ctxOpportunityActivities_GotoOpportunity.deactivate()
        End Sub

#End Region

    End Class

End Namespace
