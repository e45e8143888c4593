' Switches the plugin's context-menu entries on and off as a unit, loads and saves its preferences
' per Act user, and handles a search-selected menu click. activate, deactivate and reactivate are
' the IPlugin entry points, and each one delegates to private helpers. Each helper calls activate
' or deactivate on a fixed set of ctx fields: the group and company list menus, the Goto entries,
' the LinkTo entries, the link to the selected opportunity, and the link to the company of the
' contact. The bActivated field records whether the last full pass finished. The three link groups
' depend on the Standard role reported by oRoleManager, and reactivate is the path that checks the
' role again from a clean state. Every public method catches its own exceptions and shows them in
' a message box naming the method, rather than passing them to the caller.
Imports System
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports System.Windows.Forms
Imports System.Web.Mail
Imports Act.Framework
Imports DalraRel.SybeVel5.Plugin.Entity

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager


    ''' <summary>
    ''' The list menus and the Goto entries are switched on for every user. The three link groups
    ''' are switched on only when checkRole reports the Standard role.
    ''' </summary>
    Public Sub activate() Implements IPlugin.activate
        Try
            activateGroupList()
            activateCompanyList()

            activateGoto()
            ' For users without the Standard role, the link groups are switched off explicitly
            ' rather than skipped. This means entries left on by an earlier activate call, with no
            ' deactivate in between, are turned off as well.
            If oRoleManager.checkRole(RoleManager.enmRoles.Standard) = True Then
                activateLinkTo()
                activateLinkToSelectedOpportunity()
                activateLinkToCompanyOfContact()
            Else
                deactivateLinkTo()
                deactivateLinkToSelectedOpportunity()
                deactivateLinkToCompanyOfContact()
            End If

            ' This is set only after every step above has returned. If any activate or deactivate
            ' call throws, the remaining groups keep whatever state they had, and bActivated keeps
            ' its previous value.
            Me.bActivated = True
        Catch ex As Exception
            ' The full exception text, including the stack trace, is shown to the user and nothing
            ' is rethrown. A caller therefore sees no exception, and learns of a failed activation
            ' only because bActivated did not change.
            MsgBox("Fehler in ActPlusClass.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Turns off every group the class manages, including the link groups, whatever the user's
    ''' role. After a successful call, no entry still depends on the role that was in force when
    ''' activate ran.
    ''' </summary>
    Public Sub deactivate() Implements IPlugin.deactivate
        Try
            ' The group order matches activate. All three link groups are deactivated even for a
            ' user who never had the Standard role, so those helpers can run on items that were
            ' never switched on.
            deactivateGroupList()
            deactivateCompanyList()
            deactivateGoto()
            deactivateLinkTo()
            deactivateLinkToSelectedOpportunity()
            deactivateLinkToCompanyOfContact()

            ' As in activate, the flag changes only if every deactivate call completed. A throw
            ' part-way through leaves bActivated True even though some entries are already off.
            Me.bActivated = False
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a full off-then-on cycle, so a changed role is applied on top of a state where every
    ''' entry has first been switched off.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            ' deactivate and activate each catch and report their own exceptions. A failure inside
            ' deactivate therefore still lets activate run, and this Catch only sees what escapes
            ' those handlers.
            deactivate()
            activate()
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of deactivateGroupList, working on the same three fields. activate calls it before
    ''' the role check, so these menus are active for every user.
    ''' </summary>
    Private Sub activateGroupList()
        Me.ctxMenuSelectedGroups.activate()
        Me.ctxMenuNotSelectedGroups.activate()
        Me.ctxMenuContactsGroup.activate()
    End Sub

    ''' <summary>
    ''' Same pattern as activateGroupList, applied to the three company-list menu fields. It is
    ''' mirrored by deactivateCompanyList and is also independent of role.
    ''' </summary>
    Private Sub activateCompanyList()
        Me.ctxMenuSelectedCompanies.activate()
        Me.ctxMenuNotSelectedCompanies.activate()
        Me.ctxMenuContactsCompany.activate()
    End Sub

    ''' <summary>
    ''' Switches on the Goto entries for 18 views. Each view block starts with its Splitter1 item,
    ''' followed by the Contact, Group and Company targets and, where present, the Opportunity
    ''' target. OpportunityList, ContactOpportunity, GroupOpportunity and CompanyOpportunity have no
    ''' Opportunity target, so their blocks hold four calls instead of five. deactivateGoto lists
    ''' the same items in the same order, and an item added here without a counterpart there stays
    ''' active after deactivate.
    ''' </summary>
    Private Sub activateGoto()

        ' Goto
        Me.ctxOpportunityList_GotoSplitter1.activate()
        Me.ctxOpportunityList_GotoContact.activate()
        Me.ctxOpportunityList_GotoGroup.activate()
        Me.ctxOpportunityList_GotoCompany.activate()

        ' The task view and calendar blocks carry all five items, including GotoOpportunity.
        Me.ctxTaskView_GotoSplitter1.activate()
        Me.ctxTaskView_GotoContact.activate()
        Me.ctxTaskView_GotoGroup.activate()
        Me.ctxTaskView_GotoCompany.activate()
        Me.ctxTaskView_GotoOpportunity.activate()

        Me.ctxCalendar_GotoSplitter1.activate()
        Me.ctxCalendar_GotoContact.activate()
        Me.ctxCalendar_GotoGroup.activate()
        Me.ctxCalendar_GotoCompany.activate()
        Me.ctxCalendar_GotoOpportunity.activate()

        ' The contact, group and company views each come as History, Notes, Opportunity and
        ' Activities blocks. Only the Opportunity block of each omits GotoOpportunity.
        Me.ctxContactHistory_GotoSplitter1.activate()
        Me.ctxContactHistory_GotoContact.activate()
        Me.ctxContactHistory_GotoGroup.activate()
        Me.ctxContactHistory_GotoCompany.activate()
        Me.ctxContactHistory_GotoOpportunity.activate()

        Me.ctxContactNotes_GotoSplitter1.activate()
        Me.ctxContactNotes_GotoContact.activate()
        Me.ctxContactNotes_GotoGroup.activate()
        Me.ctxContactNotes_GotoCompany.activate()
        Me.ctxContactNotes_GotoOpportunity.activate()

        Me.ctxContactOpportunity_GotoSplitter1.activate()
        Me.ctxContactOpportunity_GotoContact.activate()
        Me.ctxContactOpportunity_GotoGroup.activate()
        Me.ctxContactOpportunity_GotoCompany.activate()

        Me.ctxContactActivities_GotoSplitter1.activate()
        Me.ctxContactActivities_GotoContact.activate()
        Me.ctxContactActivities_GotoGroup.activate()
        Me.ctxContactActivities_GotoCompany.activate()
        Me.ctxContactActivities_GotoOpportunity.activate()

        ' Group views follow the same four-block layout as the contact views above.
        Me.ctxGroupHistory_GotoSplitter1.activate()
        Me.ctxGroupHistory_GotoContact.activate()
        Me.ctxGroupHistory_GotoGroup.activate()
        Me.ctxGroupHistory_GotoCompany.activate()
        Me.ctxGroupHistory_GotoOpportunity.activate()

        Me.ctxGroupNotes_GotoSplitter1.activate()
        Me.ctxGroupNotes_GotoContact.activate()
        Me.ctxGroupNotes_GotoGroup.activate()
        Me.ctxGroupNotes_GotoCompany.activate()
        Me.ctxGroupNotes_GotoOpportunity.activate()

        Me.ctxGroupOpportunity_GotoSplitter1.activate()
        Me.ctxGroupOpportunity_GotoContact.activate()
        Me.ctxGroupOpportunity_GotoGroup.activate()
        Me.ctxGroupOpportunity_GotoCompany.activate()

        Me.ctxGroupActivities_GotoSplitter1.activate()
        Me.ctxGroupActivities_GotoContact.activate()
        Me.ctxGroupActivities_GotoGroup.activate()
        Me.ctxGroupActivities_GotoCompany.activate()
        Me.ctxGroupActivities_GotoOpportunity.activate()

        ' Company views follow the same four-block layout again, with the Opportunity block at
        ' four calls.
        Me.ctxCompanyHistory_GotoSplitter1.activate()
        Me.ctxCompanyHistory_GotoContact.activate()
        Me.ctxCompanyHistory_GotoGroup.activate()
        Me.ctxCompanyHistory_GotoCompany.activate()
        Me.ctxCompanyHistory_GotoOpportunity.activate()

        Me.ctxCompanyNotes_GotoSplitter1.activate()
        Me.ctxCompanyNotes_GotoContact.activate()
        Me.ctxCompanyNotes_GotoGroup.activate()
        Me.ctxCompanyNotes_GotoCompany.activate()
        Me.ctxCompanyNotes_GotoOpportunity.activate()

        Me.ctxCompanyOpportunity_GotoSplitter1.activate()
        Me.ctxCompanyOpportunity_GotoContact.activate()
        Me.ctxCompanyOpportunity_GotoGroup.activate()
        Me.ctxCompanyOpportunity_GotoCompany.activate()

        Me.ctxCompanyActivities_GotoSplitter1.activate()
        Me.ctxCompanyActivities_GotoContact.activate()
        Me.ctxCompanyActivities_GotoGroup.activate()
        Me.ctxCompanyActivities_GotoCompany.activate()
        Me.ctxCompanyActivities_GotoOpportunity.activate()

        ' The opportunity-side views have History, Notes and Activities blocks but no Opportunity
        ' block, and all three carry GotoOpportunity.
        Me.ctxOpportunityHistory_GotoSplitter1.activate()
        Me.ctxOpportunityHistory_GotoContact.activate()
        Me.ctxOpportunityHistory_GotoGroup.activate()
        Me.ctxOpportunityHistory_GotoCompany.activate()
        Me.ctxOpportunityHistory_GotoOpportunity.activate()

        Me.ctxOpportunityNotes_GotoSplitter1.activate()
        Me.ctxOpportunityNotes_GotoContact.activate()
        Me.ctxOpportunityNotes_GotoGroup.activate()
        Me.ctxOpportunityNotes_GotoCompany.activate()
        Me.ctxOpportunityNotes_GotoOpportunity.activate()

        Me.ctxOpportunityActivities_GotoSplitter1.activate()
        Me.ctxOpportunityActivities_GotoContact.activate()
        Me.ctxOpportunityActivities_GotoGroup.activate()
        Me.ctxOpportunityActivities_GotoCompany.activate()
        Me.ctxOpportunityActivities_GotoOpportunity.activate()
    End Sub

    ''' <summary>
    ''' Uses the same 18 view blocks, and the same four-item exceptions, as activateGoto, but with
    ''' the LinkToCurrent items. activate reaches this method only for the Standard role. Its
    ''' counterpart, deactivateLinkTo, runs for every other user on each activate, so the two lists
    ''' have to stay in step.
    ''' </summary>
    Private Sub activateLinkTo()

        ' Verknüpfen mit aktuellem...
        Me.ctxOpportunityList_LinkToSplitter1.activate()
        Me.ctxOpportunityList_LinkToCurrentContact.activate()
        Me.ctxOpportunityList_LinkToCurrentGroup.activate()
        Me.ctxOpportunityList_LinkToCurrentCompany.activate()

        Me.ctxTaskView_LinkToSplitter1.activate()
        Me.ctxTaskView_LinkToCurrentContact.activate()
        Me.ctxTaskView_LinkToCurrentGroup.activate()
        Me.ctxTaskView_LinkToCurrentCompany.activate()
        Me.ctxTaskView_LinkToCurrentOpportunity.activate()

        Me.ctxCalendar_LinkToSplitter1.activate()
        Me.ctxCalendar_LinkToCurrentContact.activate()
        Me.ctxCalendar_LinkToCurrentGroup.activate()
        Me.ctxCalendar_LinkToCurrentCompany.activate()
        Me.ctxCalendar_LinkToCurrentOpportunity.activate()

        Me.ctxContactHistory_LinkToSplitter1.activate()
        Me.ctxContactHistory_LinkToCurrentContact.activate()
        Me.ctxContactHistory_LinkToCurrentGroup.activate()
        Me.ctxContactHistory_LinkToCurrentCompany.activate()
        Me.ctxContactHistory_LinkToCurrentOpportunity.activate()

        Me.ctxContactNotes_LinkToSplitter1.activate()
        Me.ctxContactNotes_LinkToCurrentContact.activate()
        Me.ctxContactNotes_LinkToCurrentGroup.activate()
        Me.ctxContactNotes_LinkToCurrentCompany.activate()
        Me.ctxContactNotes_LinkToCurrentOpportunity.activate()

        ' As with Goto, the Opportunity view of contact, group and company gets no
        ' LinkToCurrentOpportunity item.
        Me.ctxContactOpportunity_LinkToSplitter1.activate()
        Me.ctxContactOpportunity_LinkToCurrentContact.activate()
        Me.ctxContactOpportunity_LinkToCurrentGroup.activate()
        Me.ctxContactOpportunity_LinkToCurrentCompany.activate()

        Me.ctxContactActivities_LinkToSplitter1.activate()
        Me.ctxContactActivities_LinkToCurrentContact.activate()
        Me.ctxContactActivities_LinkToCurrentGroup.activate()
        Me.ctxContactActivities_LinkToCurrentCompany.activate()
        Me.ctxContactActivities_LinkToCurrentOpportunity.activate()

        Me.ctxGroupHistory_LinkToSplitter1.activate()
        Me.ctxGroupHistory_LinkToCurrentContact.activate()
        Me.ctxGroupHistory_LinkToCurrentGroup.activate()
        Me.ctxGroupHistory_LinkToCurrentCompany.activate()
        Me.ctxGroupHistory_LinkToCurrentOpportunity.activate()

        Me.ctxGroupNotes_LinkToSplitter1.activate()
        Me.ctxGroupNotes_LinkToCurrentContact.activate()
        Me.ctxGroupNotes_LinkToCurrentGroup.activate()
        Me.ctxGroupNotes_LinkToCurrentCompany.activate()
        Me.ctxGroupNotes_LinkToCurrentOpportunity.activate()

        Me.ctxGroupOpportunity_LinkToSplitter1.activate()
        Me.ctxGroupOpportunity_LinkToCurrentContact.activate()
        Me.ctxGroupOpportunity_LinkToCurrentGroup.activate()
        Me.ctxGroupOpportunity_LinkToCurrentCompany.activate()

        Me.ctxGroupActivities_LinkToSplitter1.activate()
        Me.ctxGroupActivities_LinkToCurrentContact.activate()
        Me.ctxGroupActivities_LinkToCurrentGroup.activate()
        Me.ctxGroupActivities_LinkToCurrentCompany.activate()
        Me.ctxGroupActivities_LinkToCurrentOpportunity.activate()

        Me.ctxCompanyHistory_LinkToSplitter1.activate()
        Me.ctxCompanyHistory_LinkToCurrentContact.activate()
        Me.ctxCompanyHistory_LinkToCurrentGroup.activate()
        Me.ctxCompanyHistory_LinkToCurrentCompany.activate()
        Me.ctxCompanyHistory_LinkToCurrentOpportunity.activate()

        Me.ctxCompanyNotes_LinkToSplitter1.activate()
        Me.ctxCompanyNotes_LinkToCurrentContact.activate()
        Me.ctxCompanyNotes_LinkToCurrentGroup.activate()
        Me.ctxCompanyNotes_LinkToCurrentCompany.activate()
        Me.ctxCompanyNotes_LinkToCurrentOpportunity.activate()

        Me.ctxCompanyOpportunity_LinkToSplitter1.activate()
        Me.ctxCompanyOpportunity_LinkToCurrentContact.activate()
        Me.ctxCompanyOpportunity_LinkToCurrentGroup.activate()
        Me.ctxCompanyOpportunity_LinkToCurrentCompany.activate()

        Me.ctxCompanyActivities_LinkToSplitter1.activate()
        Me.ctxCompanyActivities_LinkToCurrentContact.activate()
        Me.ctxCompanyActivities_LinkToCurrentGroup.activate()
        Me.ctxCompanyActivities_LinkToCurrentCompany.activate()
        Me.ctxCompanyActivities_LinkToCurrentOpportunity.activate()

        ' The opportunity-side blocks all include LinkToCurrentOpportunity, although they are
        ' views of an opportunity themselves.
        Me.ctxOpportunityHistory_LinkToSplitter1.activate()
        Me.ctxOpportunityHistory_LinkToCurrentContact.activate()
        Me.ctxOpportunityHistory_LinkToCurrentGroup.activate()
        Me.ctxOpportunityHistory_LinkToCurrentCompany.activate()
        Me.ctxOpportunityHistory_LinkToCurrentOpportunity.activate()

        Me.ctxOpportunityNotes_LinkToSplitter1.activate()
        Me.ctxOpportunityNotes_LinkToCurrentContact.activate()
        Me.ctxOpportunityNotes_LinkToCurrentGroup.activate()
        Me.ctxOpportunityNotes_LinkToCurrentCompany.activate()
        Me.ctxOpportunityNotes_LinkToCurrentOpportunity.activate()

        Me.ctxOpportunityActivities_LinkToSplitter1.activate()
        Me.ctxOpportunityActivities_LinkToCurrentContact.activate()
        Me.ctxOpportunityActivities_LinkToCurrentGroup.activate()
        Me.ctxOpportunityActivities_LinkToCurrentCompany.activate()
        Me.ctxOpportunityActivities_LinkToCurrentOpportunity.activate()
    End Sub

    ''' <summary>
    ''' Covers nine items: the History, Notes and Activities views of contact, group and company.
    ''' The Opportunity views, the task view, the calendar and the opportunity-side views get none.
    ''' Like the other link groups, it is reached only for the Standard role.
    ''' </summary>
    Private Sub activateLinkToSelectedOpportunity()

        ' Verknüpfen mit selektierter Verkaufschance
        Me.ctxContactHistory_LinkToSelectedOpportunity.activate()
        Me.ctxContactNotes_LinkToSelectedOpportunity.activate()
        Me.ctxContactActivities_LinkToSelectedOpportunity.activate()

        Me.ctxGroupHistory_LinkToSelectedOpportunity.activate()
        Me.ctxGroupNotes_LinkToSelectedOpportunity.activate()
        Me.ctxGroupActivities_LinkToSelectedOpportunity.activate()

        Me.ctxCompanyHistory_LinkToSelectedOpportunity.activate()
        Me.ctxCompanyNotes_LinkToSelectedOpportunity.activate()
        Me.ctxCompanyActivities_LinkToSelectedOpportunity.activate()
    End Sub

    ''' <summary>
    ''' Only the four contact-side views get this item, and ContactOpportunity is included. This
    ''' differs from the selected-opportunity group, which skips the Opportunity views.
    ''' </summary>
    Private Sub activateLinkToCompanyOfContact()

        ' Verknüpfen mit aktueller Firma
        Me.ctxContactHistory_LinkToCompanyOfContact.activate()
        Me.ctxContactNotes_LinkToCompanyOfContact.activate()
        Me.ctxContactActivities_LinkToCompanyOfContact.activate()
        Me.ctxContactOpportunity_LinkToCompanyOfContact.activate()
    End Sub

    ''' <summary>
    ''' Counterpart of activateGroupList. It is called only from deactivate, so the role check in
    ''' activate never turns the group-list menus off.
    ''' </summary>
    Private Sub deactivateGroupList()
        Me.ctxMenuSelectedGroups.deactivate()
        Me.ctxMenuNotSelectedGroups.deactivate()
        Me.ctxMenuContactsGroup.deactivate()
    End Sub

    ''' <summary>
    ''' Counterpart of activateCompanyList. As with the group lists, it is only called from
    ''' deactivate.
    ''' </summary>
    Private Sub deactivateCompanyList()
        Me.ctxMenuSelectedCompanies.deactivate()
        Me.ctxMenuNotSelectedCompanies.deactivate()
        Me.ctxMenuContactsCompany.deactivate()
    End Sub

    ''' <summary>
    ''' Must list exactly the items of activateGoto, block for block. An item missing here stays
    ''' active after deactivate and after the off phase of reactivate.
    ''' </summary>
    Private Sub deactivateGoto()

        ' Goto
        Me.ctxOpportunityList_GotoSplitter1.deactivate()
        Me.ctxOpportunityList_GotoContact.deactivate()
        Me.ctxOpportunityList_GotoGroup.deactivate()
        Me.ctxOpportunityList_GotoCompany.deactivate()

        Me.ctxTaskView_GotoSplitter1.deactivate()
        Me.ctxTaskView_GotoContact.deactivate()
        Me.ctxTaskView_GotoGroup.deactivate()
        Me.ctxTaskView_GotoCompany.deactivate()
        Me.ctxTaskView_GotoOpportunity.deactivate()

        Me.ctxCalendar_GotoSplitter1.deactivate()
        Me.ctxCalendar_GotoContact.deactivate()
        Me.ctxCalendar_GotoGroup.deactivate()
        Me.ctxCalendar_GotoCompany.deactivate()
        Me.ctxCalendar_GotoOpportunity.deactivate()

        Me.ctxContactHistory_GotoSplitter1.deactivate()
        Me.ctxContactHistory_GotoContact.deactivate()
        Me.ctxContactHistory_GotoGroup.deactivate()
        Me.ctxContactHistory_GotoCompany.deactivate()
        Me.ctxContactHistory_GotoOpportunity.deactivate()

        Me.ctxContactNotes_GotoSplitter1.deactivate()
        Me.ctxContactNotes_GotoContact.deactivate()
        Me.ctxContactNotes_GotoGroup.deactivate()
        Me.ctxContactNotes_GotoCompany.deactivate()
        Me.ctxContactNotes_GotoOpportunity.deactivate()

        Me.ctxContactOpportunity_GotoSplitter1.deactivate()
        Me.ctxContactOpportunity_GotoContact.deactivate()
        Me.ctxContactOpportunity_GotoGroup.deactivate()
        Me.ctxContactOpportunity_GotoCompany.deactivate()

        Me.ctxContactActivities_GotoSplitter1.deactivate()
        Me.ctxContactActivities_GotoContact.deactivate()
        Me.ctxContactActivities_GotoGroup.deactivate()
        Me.ctxContactActivities_GotoCompany.deactivate()
        Me.ctxContactActivities_GotoOpportunity.deactivate()

        Me.ctxGroupHistory_GotoSplitter1.deactivate()
        Me.ctxGroupHistory_GotoContact.deactivate()
        Me.ctxGroupHistory_GotoGroup.deactivate()
        Me.ctxGroupHistory_GotoCompany.deactivate()
        Me.ctxGroupHistory_GotoOpportunity.deactivate()

        Me.ctxGroupNotes_GotoSplitter1.deactivate()
        Me.ctxGroupNotes_GotoContact.deactivate()
        Me.ctxGroupNotes_GotoGroup.deactivate()
        Me.ctxGroupNotes_GotoCompany.deactivate()
        Me.ctxGroupNotes_GotoOpportunity.deactivate()

        Me.ctxGroupOpportunity_GotoSplitter1.deactivate()
        Me.ctxGroupOpportunity_GotoContact.deactivate()
        Me.ctxGroupOpportunity_GotoGroup.deactivate()
        Me.ctxGroupOpportunity_GotoCompany.deactivate()

        Me.ctxGroupActivities_GotoSplitter1.deactivate()
        Me.ctxGroupActivities_GotoContact.deactivate()
        Me.ctxGroupActivities_GotoGroup.deactivate()
        Me.ctxGroupActivities_GotoCompany.deactivate()
        Me.ctxGroupActivities_GotoOpportunity.deactivate()

        Me.ctxCompanyHistory_GotoSplitter1.deactivate()
        Me.ctxCompanyHistory_GotoContact.deactivate()
        Me.ctxCompanyHistory_GotoGroup.deactivate()
        Me.ctxCompanyHistory_GotoCompany.deactivate()
        Me.ctxCompanyHistory_GotoOpportunity.deactivate()

        Me.ctxCompanyNotes_GotoSplitter1.deactivate()
        Me.ctxCompanyNotes_GotoContact.deactivate()
        Me.ctxCompanyNotes_GotoGroup.deactivate()
        Me.ctxCompanyNotes_GotoCompany.deactivate()
        Me.ctxCompanyNotes_GotoOpportunity.deactivate()

        Me.ctxCompanyOpportunity_GotoSplitter1.deactivate()
        Me.ctxCompanyOpportunity_GotoContact.deactivate()
        Me.ctxCompanyOpportunity_GotoGroup.deactivate()
        Me.ctxCompanyOpportunity_GotoCompany.deactivate()

        Me.ctxCompanyActivities_GotoSplitter1.deactivate()
        Me.ctxCompanyActivities_GotoContact.deactivate()
        Me.ctxCompanyActivities_GotoGroup.deactivate()
        Me.ctxCompanyActivities_GotoCompany.deactivate()
        Me.ctxCompanyActivities_GotoOpportunity.deactivate()

        Me.ctxOpportunityHistory_GotoSplitter1.deactivate()
        Me.ctxOpportunityHistory_GotoContact.deactivate()
        Me.ctxOpportunityHistory_GotoGroup.deactivate()
        Me.ctxOpportunityHistory_GotoCompany.deactivate()
        Me.ctxOpportunityHistory_GotoOpportunity.deactivate()

        Me.ctxOpportunityNotes_GotoSplitter1.deactivate()
        Me.ctxOpportunityNotes_GotoContact.deactivate()
        Me.ctxOpportunityNotes_GotoGroup.deactivate()
        Me.ctxOpportunityNotes_GotoCompany.deactivate()
        Me.ctxOpportunityNotes_GotoOpportunity.deactivate()

        Me.ctxOpportunityActivities_GotoSplitter1.deactivate()
        Me.ctxOpportunityActivities_GotoContact.deactivate()
        Me.ctxOpportunityActivities_GotoGroup.deactivate()
        Me.ctxOpportunityActivities_GotoCompany.deactivate()
        Me.ctxOpportunityActivities_GotoOpportunity.deactivate()
    End Sub

    ''' <summary>
    ''' Runs from deactivate for every user and from activate for users without the Standard role.
    ''' It may therefore be called on items that activateLinkTo never switched on.
    ''' </summary>
    Private Sub deactivateLinkTo()

        ' Verknüpfen mit aktuellem...
        Me.ctxOpportunityList_LinkToSplitter1.deactivate()
        Me.ctxOpportunityList_LinkToCurrentContact.deactivate()
        Me.ctxOpportunityList_LinkToCurrentGroup.deactivate()
        Me.ctxOpportunityList_LinkToCurrentCompany.deactivate()

        Me.ctxTaskView_LinkToSplitter1.deactivate()
        Me.ctxTaskView_LinkToCurrentContact.deactivate()
        Me.ctxTaskView_LinkToCurrentGroup.deactivate()
        Me.ctxTaskView_LinkToCurrentCompany.deactivate()
        Me.ctxTaskView_LinkToCurrentOpportunity.deactivate()

        Me.ctxCalendar_LinkToSplitter1.deactivate()
        Me.ctxCalendar_LinkToCurrentContact.deactivate()
        Me.ctxCalendar_LinkToCurrentGroup.deactivate()
        Me.ctxCalendar_LinkToCurrentCompany.deactivate()
        Me.ctxCalendar_LinkToCurrentOpportunity.deactivate()

        Me.ctxContactHistory_LinkToSplitter1.deactivate()
        Me.ctxContactHistory_LinkToCurrentContact.deactivate()
        Me.ctxContactHistory_LinkToCurrentGroup.deactivate()
        Me.ctxContactHistory_LinkToCurrentCompany.deactivate()
        Me.ctxContactHistory_LinkToCurrentOpportunity.deactivate()
        ' Unlike the other blocks here, this one also turns off
        ' ctxContactHistory_LinkToSelectedOpportunity, which activateLinkTo never turns on. That
        ' item is switched on by activateLinkToSelectedOpportunity, so calling deactivateLinkTo on
        ' its own turns it off as well.
        Me.ctxContactHistory_LinkToSelectedOpportunity.deactivate()

        Me.ctxContactNotes_LinkToSplitter1.deactivate()
        Me.ctxContactNotes_LinkToCurrentContact.deactivate()
        Me.ctxContactNotes_LinkToCurrentGroup.deactivate()
        Me.ctxContactNotes_LinkToCurrentCompany.deactivate()
        Me.ctxContactNotes_LinkToCurrentOpportunity.deactivate()

        Me.ctxContactOpportunity_LinkToSplitter1.deactivate()
        Me.ctxContactOpportunity_LinkToCurrentContact.deactivate()
        Me.ctxContactOpportunity_LinkToCurrentGroup.deactivate()
        Me.ctxContactOpportunity_LinkToCurrentCompany.deactivate()

        Me.ctxContactActivities_LinkToSplitter1.deactivate()
        Me.ctxContactActivities_LinkToCurrentContact.deactivate()
        Me.ctxContactActivities_LinkToCurrentGroup.deactivate()
        Me.ctxContactActivities_LinkToCurrentCompany.deactivate()
        Me.ctxContactActivities_LinkToCurrentOpportunity.deactivate()

        Me.ctxGroupHistory_LinkToSplitter1.deactivate()
        Me.ctxGroupHistory_LinkToCurrentContact.deactivate()
        Me.ctxGroupHistory_LinkToCurrentGroup.deactivate()
        Me.ctxGroupHistory_LinkToCurrentCompany.deactivate()
        Me.ctxGroupHistory_LinkToCurrentOpportunity.deactivate()

        Me.ctxGroupNotes_LinkToSplitter1.deactivate()
        Me.ctxGroupNotes_LinkToCurrentContact.deactivate()
        Me.ctxGroupNotes_LinkToCurrentGroup.deactivate()
        Me.ctxGroupNotes_LinkToCurrentCompany.deactivate()
        Me.ctxGroupNotes_LinkToCurrentOpportunity.deactivate()

        Me.ctxGroupOpportunity_LinkToSplitter1.deactivate()
        Me.ctxGroupOpportunity_LinkToCurrentContact.deactivate()
        Me.ctxGroupOpportunity_LinkToCurrentGroup.deactivate()
        Me.ctxGroupOpportunity_LinkToCurrentCompany.deactivate()

        Me.ctxGroupActivities_LinkToSplitter1.deactivate()
        Me.ctxGroupActivities_LinkToCurrentContact.deactivate()
        Me.ctxGroupActivities_LinkToCurrentGroup.deactivate()
        Me.ctxGroupActivities_LinkToCurrentCompany.deactivate()
        Me.ctxGroupActivities_LinkToCurrentOpportunity.deactivate()

        Me.ctxCompanyHistory_LinkToSplitter1.deactivate()
        Me.ctxCompanyHistory_LinkToCurrentContact.deactivate()
        Me.ctxCompanyHistory_LinkToCurrentGroup.deactivate()
        Me.ctxCompanyHistory_LinkToCurrentCompany.deactivate()
        Me.ctxCompanyHistory_LinkToCurrentOpportunity.deactivate()

        Me.ctxCompanyNotes_LinkToSplitter1.deactivate()
        Me.ctxCompanyNotes_LinkToCurrentContact.deactivate()
        Me.ctxCompanyNotes_LinkToCurrentGroup.deactivate()
        Me.ctxCompanyNotes_LinkToCurrentCompany.deactivate()
        Me.ctxCompanyNotes_LinkToCurrentOpportunity.deactivate()

        Me.ctxCompanyOpportunity_LinkToSplitter1.deactivate()
        Me.ctxCompanyOpportunity_LinkToCurrentContact.deactivate()
        Me.ctxCompanyOpportunity_LinkToCurrentGroup.deactivate()
        Me.ctxCompanyOpportunity_LinkToCurrentCompany.deactivate()

        Me.ctxCompanyActivities_LinkToSplitter1.deactivate()
        Me.ctxCompanyActivities_LinkToCurrentContact.deactivate()
        Me.ctxCompanyActivities_LinkToCurrentGroup.deactivate()
        Me.ctxCompanyActivities_LinkToCurrentCompany.deactivate()
        Me.ctxCompanyActivities_LinkToCurrentOpportunity.deactivate()

        Me.ctxOpportunityHistory_LinkToSplitter1.deactivate()
        Me.ctxOpportunityHistory_LinkToCurrentContact.deactivate()
        Me.ctxOpportunityHistory_LinkToCurrentGroup.deactivate()
        Me.ctxOpportunityHistory_LinkToCurrentCompany.deactivate()
        Me.ctxOpportunityHistory_LinkToCurrentOpportunity.deactivate()

        Me.ctxOpportunityNotes_LinkToSplitter1.deactivate()
        Me.ctxOpportunityNotes_LinkToCurrentContact.deactivate()
        Me.ctxOpportunityNotes_LinkToCurrentGroup.deactivate()
        Me.ctxOpportunityNotes_LinkToCurrentCompany.deactivate()
        Me.ctxOpportunityNotes_LinkToCurrentOpportunity.deactivate()

        Me.ctxOpportunityActivities_LinkToSplitter1.deactivate()
        Me.ctxOpportunityActivities_LinkToCurrentContact.deactivate()
        Me.ctxOpportunityActivities_LinkToCurrentGroup.deactivate()
        Me.ctxOpportunityActivities_LinkToCurrentCompany.deactivate()
        Me.ctxOpportunityActivities_LinkToCurrentOpportunity.deactivate()
    End Sub

    ''' <summary>
    ''' Counterpart of activateLinkToSelectedOpportunity. At both call sites it runs right after
    ''' deactivateLinkTo, so ctxContactHistory_LinkToSelectedOpportunity receives deactivate twice
    ''' in a row.
    ''' </summary>
    Private Sub deactivateLinkToSelectedOpportunity()

        ' Verknüpfen mit selektierter Verkaufschance
        Me.ctxContactHistory_LinkToSelectedOpportunity.deactivate()
        Me.ctxContactNotes_LinkToSelectedOpportunity.deactivate()
        Me.ctxContactActivities_LinkToSelectedOpportunity.deactivate()

        Me.ctxGroupHistory_LinkToSelectedOpportunity.deactivate()
        Me.ctxGroupNotes_LinkToSelectedOpportunity.deactivate()
        Me.ctxGroupActivities_LinkToSelectedOpportunity.deactivate()

        Me.ctxCompanyHistory_LinkToSelectedOpportunity.deactivate()
        Me.ctxCompanyNotes_LinkToSelectedOpportunity.deactivate()
        Me.ctxCompanyActivities_LinkToSelectedOpportunity.deactivate()
    End Sub

    ''' <summary>
    ''' Counterpart of activateLinkToCompanyOfContact, covering the same four contact-side items.
    ''' </summary>
    Private Sub deactivateLinkToCompanyOfContact()

        ' Verknüpfen mit aktueller Firma
        Me.ctxContactHistory_LinkToCompanyOfContact.deactivate()
        Me.ctxContactNotes_LinkToCompanyOfContact.deactivate()
        Me.ctxContactActivities_LinkToCompanyOfContact.deactivate()
        Me.ctxContactOpportunity_LinkToCompanyOfContact.deactivate()
    End Sub

    ''' <summary>
    ''' Passes the class itself as the object to load into, together with PrefPath_ActPlus and the
    ''' ID of the Act framework's current user, so stored settings are looked up per user. oLoadMode
    ''' and oSyncPriority are handed through unchanged.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        ' If ActFramework.CurrentUser is Nothing, reading its ID throws a NullReferenceException.
        ' That exception ends up in the message box below, like any other load error.
        Try
            ' Preferences laden
            Me.oPrefManager.loadComplexObject(Me.PrefPath_ActPlus, Me, Me.oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.loadPref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes this object back under the same path and user ID that loadPref reads from. A change
    ''' to PrefPath_ActPlus or to the user key must be made in both methods, or saved settings are
    ''' no longer found on load.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        ' Failures are reported only through the message box, so a caller continues as if the save
        ' had succeeded.
        Try
            ' Preferences sichern
            Me.oPrefManager.saveComplexObject(Me.PrefPath_ActPlus, Me, Me.oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in ActPlusClass.savePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected groups or companies into a new list object, chosen by the current Act
    ''' view, and makes that list the application's current list. Only GroupListView and
    ''' CompanyListView have any effect. CompanyDetailView has an empty branch, and every other view
    ''' falls through the Select without effect.
    ''' </summary>
    Private Sub mnuSearchSelected_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.GroupListView
                    ' A new ActGroupList is created on each click and is not kept after the With
                    ' block, so no list object carries over from one click to the next.
                    With New ActGroupList(Me.oActApp)
                        .loadSelectedGroups()

                        ' The current group list is replaced only when loadSelectedGroups reported
                        ' no error. On error, the message is shown, the error is cleared and
                        ' ApplicationState keeps its previous list.
                        If .ErrorManager.HasAnError = True Then
                            MsgBox(.ErrorManager.ErrorMessage)
                            .ErrorManager.ClearError()
                        Else
                            Me.oActApp.ApplicationState.CurrentGroupList = .List
                        End If
                    End With
                Case ActGlobal.ActView.CompanyListView
                    ' Same flow as the group branch, applied to companies and CurrentCompanyList.
                    With New ActCompanyList(Me.oActApp)
                        .loadSelectedCompanies()

                        If .ErrorManager.HasAnError = True Then
                            MsgBox(.ErrorManager.ErrorMessage)
                            .ErrorManager.ClearError()
                        Else
                            Me.oActApp.ApplicationState.CurrentCompanyList = .List
                        End If
                    End With
                ' This case is matched but empty, so a click in the company detail view does
                ' nothing, the same as in any view not listed.
                Case ActGlobal.ActView.CompanyDetailView
            End Select
        Catch ex As Exception
            ' Anything thrown rather than reported through an ErrorManager, including from
            ' getCurrentActView or the list constructors, is shown here, and the application state
            ' is left as it was before the click.
            MsgBox("Fehler in ActPlusClass.mnuSearchSelected_Clicked()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

End Class
End Namespace
