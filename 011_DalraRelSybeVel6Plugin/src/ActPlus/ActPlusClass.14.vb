' Context-menu housekeeping, per-user preference persistence and several menu handlers of the
' ActPlusClass plugin class, all working through the shared oActApp application object. The
' deactivate subs call deactivate on fixed sets of context-menu item fields, grouped by the kind
' of link command. The group and company handlers read the current view and load the selected or
' listed records into ActGroupList or ActCompanyList wrappers. They check each wrapper's
' ErrorManager and, on success, write the result back into oActApp.ApplicationState or open a
' contact lookup. The opportunity-list handlers come in Popup/Click pairs: Popup counts the
' related records of the single selected opportunity to label and enable the item, and Click
' repeats the lookup to show them.
Option Strict Off
Option Explicit On 
Imports MSReg4Lib
Imports System
Imports Microsoft.Win32
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.UI.Opportunities
Imports Act.Framework.Groups
Imports Act.Framework.DbObjects
Imports Act.Framework.Activities
Imports Act.UI
Imports Act.UI.OpportunityView
Imports Act.UI.ActivityView
Imports Act.UI.Activities
Imports Act.UI.Activities.Views
Imports Act.UI.Calendar
Imports Act.UI.Calendar.Views
Imports Act.UI.History
Imports Act.UI.Companies
Imports Act.UI.Contacts
Imports Act.UI.Groups
Imports Act.UI.Notes
Imports Act.UI.Widgets
Imports Act.UI.Widgets.Core
Imports Act.UI.Opportunities.Views
Imports Act.UI.History.Views
Imports Act.UI.Contacts.Views
Imports Act.UI.Companies.Views
Imports Act.UI.Groups.Views
Imports Act.UI.Widgets.Core.WidgetTreeView
Imports Act.UI.Widgets.Core.WidgetListView
Imports Act.UI.Notes.Views
Imports Act.UI.ActivityView.Views
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.Entity
Imports DalraRel.SybeVel6.Plugin.PrefControls
Imports DalraRel.SybeVel6.Plugin.PrefOptions
Imports DalraRel.SybeVel6.Plugin.Values
Imports DalraRel.SybeVel6.Plugin.Interface
Imports DalraRel.NetScript.VBNetEditor
Imports Douple = System.Double
Imports System.Drawing
#If ACT_VERSION = "2008" Or ACT_VERSION = "12" Then
Imports Act.Shared
Imports Act.Shared.Utilities
Imports Act.Common
#End If


Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin
    Implements IHasErrorManager


#Region "Deactivate Sections"

    ''' <summary>
    ''' Calls deactivate on every link-to item of the opportunity list, task view, calendar, and the
    ''' history, notes, opportunity and activities tabs under contacts, groups, companies and
    ''' opportunities. Each set starts with its Splitter1 entry. The opportunity list and the
    ''' opportunity tabs of contacts, groups and companies have no LinkToCurrentOpportunity item, so
    ''' those sets hold four fields. The others hold five, except contact history, which also lists
    ''' its LinkToSelectedOpportunity item.
    ''' </summary>
    Private Sub deactivateLinkTo()
        ctxOpportunityList_LinkToSplitter1.deactivate()
        ctxOpportunityList_LinkToCurrentContact.deactivate()
        ctxOpportunityList_LinkToCurrentGroup.deactivate()
        ctxOpportunityList_LinkToCurrentCompany.deactivate()
        ctxTaskView_LinkToSplitter1.deactivate()
        ctxTaskView_LinkToCurrentContact.deactivate()
        ctxTaskView_LinkToCurrentGroup.deactivate()
        ctxTaskView_LinkToCurrentCompany.deactivate()
        ctxTaskView_LinkToCurrentOpportunity.deactivate()
        ctxCalendar_LinkToSplitter1.deactivate()
        ctxCalendar_LinkToCurrentContact.deactivate()
        ctxCalendar_LinkToCurrentGroup.deactivate()
        ctxCalendar_LinkToCurrentCompany.deactivate()
        ctxCalendar_LinkToCurrentOpportunity.deactivate()
        ctxContactHistory_LinkToSplitter1.deactivate()
        ctxContactHistory_LinkToCurrentContact.deactivate()
        ctxContactHistory_LinkToCurrentGroup.deactivate()
        ctxContactHistory_LinkToCurrentCompany.deactivate()
        ctxContactHistory_LinkToCurrentOpportunity.deactivate()
        ' This item is also in deactivateLinkToSelectedOpportunity, so running this sub alone
        ' already deactivates it.
        ctxContactHistory_LinkToSelectedOpportunity.deactivate()
        ctxContactNotes_LinkToSplitter1.deactivate()
        ctxContactNotes_LinkToCurrentContact.deactivate()
        ctxContactNotes_LinkToCurrentGroup.deactivate()
        ctxContactNotes_LinkToCurrentCompany.deactivate()
        ctxContactNotes_LinkToCurrentOpportunity.deactivate()
        ctxContactOpportunity_LinkToSplitter1.deactivate()
        ctxContactOpportunity_LinkToCurrentContact.deactivate()
        ctxContactOpportunity_LinkToCurrentGroup.deactivate()
        ctxContactOpportunity_LinkToCurrentCompany.deactivate()
        ctxContactActivities_LinkToSplitter1.deactivate()
        ctxContactActivities_LinkToCurrentContact.deactivate()
        ctxContactActivities_LinkToCurrentGroup.deactivate()
        ctxContactActivities_LinkToCurrentCompany.deactivate()
        ctxContactActivities_LinkToCurrentOpportunity.deactivate()
        ctxGroupHistory_LinkToSplitter1.deactivate()
        ctxGroupHistory_LinkToCurrentContact.deactivate()
        ctxGroupHistory_LinkToCurrentGroup.deactivate()
        ctxGroupHistory_LinkToCurrentCompany.deactivate()
        ctxGroupHistory_LinkToCurrentOpportunity.deactivate()
        ctxGroupNotes_LinkToSplitter1.deactivate()
        ctxGroupNotes_LinkToCurrentContact.deactivate()
        ctxGroupNotes_LinkToCurrentGroup.deactivate()
        ctxGroupNotes_LinkToCurrentCompany.deactivate()
        ctxGroupNotes_LinkToCurrentOpportunity.deactivate()
        ctxGroupOpportunity_LinkToSplitter1.deactivate()
        ctxGroupOpportunity_LinkToCurrentContact.deactivate()
        ctxGroupOpportunity_LinkToCurrentGroup.deactivate()
        ctxGroupOpportunity_LinkToCurrentCompany.deactivate()
        ctxGroupActivities_LinkToSplitter1.deactivate()
        ctxGroupActivities_LinkToCurrentContact.deactivate()
        ctxGroupActivities_LinkToCurrentGroup.deactivate()
        ctxGroupActivities_LinkToCurrentCompany.deactivate()
        ctxGroupActivities_LinkToCurrentOpportunity.deactivate()
        ctxCompanyHistory_LinkToSplitter1.deactivate()
        ctxCompanyHistory_LinkToCurrentContact.deactivate()
        ctxCompanyHistory_LinkToCurrentGroup.deactivate()
        ctxCompanyHistory_LinkToCurrentCompany.deactivate()
        ctxCompanyHistory_LinkToCurrentOpportunity.deactivate()
        ctxCompanyNotes_LinkToSplitter1.deactivate()
        ctxCompanyNotes_LinkToCurrentContact.deactivate()
        ctxCompanyNotes_LinkToCurrentGroup.deactivate()
        ctxCompanyNotes_LinkToCurrentCompany.deactivate()
        ctxCompanyNotes_LinkToCurrentOpportunity.deactivate()
        ctxCompanyOpportunity_LinkToSplitter1.deactivate()
        ctxCompanyOpportunity_LinkToCurrentContact.deactivate()
        ctxCompanyOpportunity_LinkToCurrentGroup.deactivate()
        ctxCompanyOpportunity_LinkToCurrentCompany.deactivate()
        ctxCompanyActivities_LinkToSplitter1.deactivate()
        ctxCompanyActivities_LinkToCurrentContact.deactivate()
        ctxCompanyActivities_LinkToCurrentGroup.deactivate()
        ctxCompanyActivities_LinkToCurrentCompany.deactivate()
        ctxCompanyActivities_LinkToCurrentOpportunity.deactivate()
        ctxOpportunityHistory_LinkToSplitter1.deactivate()
        ctxOpportunityHistory_LinkToCurrentContact.deactivate()
        ctxOpportunityHistory_LinkToCurrentGroup.deactivate()
        ctxOpportunityHistory_LinkToCurrentCompany.deactivate()
        ctxOpportunityHistory_LinkToCurrentOpportunity.deactivate()
        ctxOpportunityNotes_LinkToSplitter1.deactivate()
        ctxOpportunityNotes_LinkToCurrentContact.deactivate()
        ctxOpportunityNotes_LinkToCurrentGroup.deactivate()
        ctxOpportunityNotes_LinkToCurrentCompany.deactivate()
        ctxOpportunityNotes_LinkToCurrentOpportunity.deactivate()
        ctxOpportunityActivities_LinkToSplitter1.deactivate()
        ctxOpportunityActivities_LinkToCurrentContact.deactivate()
        ctxOpportunityActivities_LinkToCurrentGroup.deactivate()
        ctxOpportunityActivities_LinkToCurrentCompany.deactivate()
        ctxOpportunityActivities_LinkToCurrentOpportunity.deactivate()
    End Sub

    ''' <summary>
    ''' Covers only the history, notes and activities tabs of contacts, groups and companies, nine
    ''' fields in all; no opportunity tab or opportunity view has a selected-opportunity item in
    ''' this list.
    ''' </summary>
    Private Sub deactivateLinkToSelectedOpportunity()
        ctxContactHistory_LinkToSelectedOpportunity.deactivate()
        ctxContactNotes_LinkToSelectedOpportunity.deactivate()
        ctxContactActivities_LinkToSelectedOpportunity.deactivate()
        ctxGroupHistory_LinkToSelectedOpportunity.deactivate()
        ctxGroupNotes_LinkToSelectedOpportunity.deactivate()
        ctxGroupActivities_LinkToSelectedOpportunity.deactivate()
        ctxCompanyHistory_LinkToSelectedOpportunity.deactivate()
        ctxCompanyNotes_LinkToSelectedOpportunity.deactivate()
        ctxCompanyActivities_LinkToSelectedOpportunity.deactivate()
    End Sub

    ''' <summary>
    ''' Only the contact-side tabs (history, notes, activities, opportunity) carry a
    ''' company-of-contact item, so exactly four fields are deactivated.
    ''' </summary>
    Private Sub deactivateLinkToCompanyOfContact()
        ctxContactHistory_LinkToCompanyOfContact.deactivate()
        ctxContactNotes_LinkToCompanyOfContact.deactivate()
        ctxContactActivities_LinkToCompanyOfContact.deactivate()
        ctxContactOpportunity_LinkToCompanyOfContact.deactivate()
    End Sub

    ''' <summary>
    ''' Hides the copy-link item and its splitter on each detail view. List views are not
    ''' touched here.
    ''' </summary>
    Private Sub deactivateCopyLink()
        ' The contact pair deactivates the item before its splitter, while the company, group and
        ' opportunity pairs do the splitter first; each of the eight fields is reached once.
        ctxContactDetail_CopyContactLink.deactivate()
        ctxContactDetail_CopyContactLinkSplitter1.deactivate()
        ctxCompanyDetail_CopyCompanyLinkSplitter1.deactivate()
        ctxCompanyDetail_CopyCompanyLink.deactivate()
        ctxGroupDetail_CopyGroupLinkSplitter1.deactivate()
        ctxGroupDetail_CopyGroupLink.deactivate()
        ctxOpportunityDetail_CopyOpportunityLinkSplitter1.deactivate()
        ctxOpportunityDetail_CopyOpportunityLink.deactivate()
    End Sub

#End Region

#Region "Pref Section"

    ''' <summary>
    ''' Fills this object's preference members through oPrefManager.loadComplexObject, keyed by
    ''' PrefPath_ActPlus and the current user's ID, so each user reads a separate stored set;
    ''' oLoadMode and oSyncPriority are passed through unchanged. Any exception, including one
    ''' raised while reading oActApp.ActFramework.CurrentUser.ID, is shown with MSGlobal.ErrorMsgBox
    ''' and swallowed, so the caller cannot tell a failed load from a successful one.
    ''' </summary>
    Public Overloads Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            oPrefManager.loadComplexObject(PrefPath_ActPlus, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of loadPref: writes this object's preference members under the same path and
    ''' user ID, so the values saved here are the ones loadPref reads back for that user. Failures
    ''' are shown and swallowed the same way, and the caller is not told that nothing may have been
    ''' stored.
    ''' </summary>
    Public Overloads Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            oPrefManager.saveComplexObject(PrefPath_ActPlus, Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "GroupList/CompanyList Menu Item Handler"

    '**
    '* Handler for Select all Groups/Companies
    '**
    Private Sub mnuSearchSelected_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Narrows the current list to the records the user has selected. In the group list view
        ' the selected groups become oActApp.ApplicationState.CurrentGroupList; in the company
        ' list or company detail view the selected companies become CurrentCompanyList. Views not
        ' named in the Select Case fall through without any action.
        Try
            Dim oGroupList As ActGroupList = Nothing
            Dim oCompanyList As ActCompanyList = Nothing
            Select Case ActGlobal.getCurrentActView(oActApp)
                Case ActGlobal.ActView.GroupListView
                    oGroupList = New ActGroupList(oActApp)
                    oGroupList.loadSelectedGroups()
                    ' On a load error the raw message is shown, the error is cleared and the
                    ' handler returns before the application state is touched, so the previously
                    ' shown list stays as it was.
                    If oGroupList.ErrorManager.HasAnError Then
                        MsgBox(oGroupList.ErrorManager.ErrorMessage)
                        oGroupList.ErrorManager.ClearError()
                        Exit Sub
                    Else
                        ' Replaces the application's current group list with only the selected
                        ' groups.
                        oActApp.ApplicationState.CurrentGroupList = oGroupList.List
                    End If

                ' The company detail view is accepted as well as the list view, so the command
                ' also works from a single company's detail page.
                Case ActGlobal.ActView.CompanyListView, ActGlobal.ActView.CompanyDetailView
                    oCompanyList = New ActCompanyList(oActApp)
                    oCompanyList.loadSelectedCompanies()
                    If oCompanyList.ErrorManager.HasAnError Then
                        MsgBox(oCompanyList.ErrorManager.ErrorMessage)
                        oCompanyList.ErrorManager.ClearError()
                        Exit Sub
                    Else
                        oActApp.ApplicationState.CurrentCompanyList = oCompanyList.List
                    End If
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    '**
    '* Handler for Select not selected Groups/Companies
    '**
    Private Sub mnuSearchNotSelected_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Builds the complement of the selection: it loads the whole current list, then the
        ' selected records, and hands both to loadInvert on a third wrapper, whose result becomes
        ' the current list. Only the company list view and the group list view are handled. Unlike
        ' the other two handlers in this region, the company detail view is not a case here and
        ' does nothing.
        Try
            Select Case ActGlobal.getCurrentActView(oActApp)
                Case ActGlobal.ActView.CompanyListView
                    ' The status form gets the module name, the search text and the logo before
                    ' any loading starts, but only loadInvert receives it; the two loads before it
                    ' run without it.
                    Dim oStatusForm As New StatusForm1
                    oStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                    oStatusForm.lblInfo1.Text = ResACTPlus.SearchingNotSelectedCompanies         '"Suche noch nicht selektierte Firmen"
                    oStatusForm.lblInfo2.Text = String.Empty
                    oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    Dim oCompanyList_All As ActCompanyList = New ActCompanyList(oActApp)
                    oCompanyList_All.loadCurrentCompanyList()
                    If oCompanyList_All.ErrorManager.HasAnError Then
                        ' A failure loading the full list is reported with the resource heading
                        ' and a blank line before the wrapper's own message, while the
                        ' selected-list failure below shows the bare message.
                        MsgBox(ResACTPlus.errWhileLoadingCompanyList & vbCrLf & vbCrLf & oCompanyList_All.ErrorManager.ErrorMessage)
                        oCompanyList_All.ErrorManager.ClearError()
                        Exit Sub
                    End If

                    Dim oCompanyList_Selected As ActCompanyList = New ActCompanyList(oActApp)
                    oCompanyList_Selected.loadSelectedCompanies()
                    If oCompanyList_Selected.ErrorManager.HasAnError Then
                        MsgBox(oCompanyList_Selected.ErrorManager.ErrorMessage)
                        oCompanyList_Selected.ErrorManager.ClearError()
                        Exit Sub
                    End If

                    Dim oCompanyList_Found As ActCompanyList = New ActCompanyList(oActApp)
                    ' The new list is applied only when loadInvert returns True and its
                    ' ErrorManager is clean; if either condition fails, CurrentCompanyList is left
                    ' unchanged.
                    If oCompanyList_Found.loadInvert(oStatusForm, oCompanyList_All, oCompanyList_Selected) Then
                        If Not oCompanyList_Found.ErrorManager.HasAnError Then
                            oActApp.ApplicationState.CurrentCompanyList = oCompanyList_Found.List
                        End If
                    End If

                    ' Checked outside the True branch, so an error is reported whether loadInvert
                    ' returned True or False. If it returns False without setting an error, the
                    ' handler ends without any message.
                    If oCompanyList_Found.ErrorManager.HasAnError Then
                        MsgBox(ResACTPlus.errWhileSearchingNotSelectedCompanies & vbCrLf & vbCrLf & oCompanyList_Found.ErrorManager.ErrorMessage)
                        oCompanyList_Found.ErrorManager.ClearError()
                        Exit Sub
                    End If

                ' Same sequence as the company branch, using ActGroupList, CurrentGroupList and
                ' the group resource texts.
                Case ActGlobal.ActView.GroupListView
                    Dim oStatusForm As New StatusForm1
                    oStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                    oStatusForm.lblInfo1.Text = ResACTPlus.SearchingNotSelectedGroups        '"Suche noch nicht selektierte Gruppen"
                    oStatusForm.lblInfo2.Text = String.Empty
                    oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    Dim oGroupList_All As ActGroupList = New ActGroupList(oActApp)
                    oGroupList_All.loadCurrentGroupList()
                    If oGroupList_All.ErrorManager.HasAnError Then
                        MsgBox(ResACTPlus.errWhileLoadingGroupList & vbCrLf & vbCrLf & oGroupList_All.ErrorManager.ErrorMessage)
                        oGroupList_All.ErrorManager.ClearError()
                        Exit Sub
                    End If

                    Dim oGroupList_Selected As ActGroupList = New ActGroupList(oActApp)
                    oGroupList_Selected.loadSelectedGroups()
                    If oGroupList_Selected.ErrorManager.HasAnError Then
                        MsgBox(oGroupList_Selected.ErrorManager.ErrorMessage)
                        oGroupList_Selected.ErrorManager.ClearError()
                        Exit Sub
                    End If

                    Dim oGroupList_Found As ActGroupList = New ActGroupList(oActApp)
                    If oGroupList_Found.loadInvert(oStatusForm, oGroupList_All, oGroupList_Selected) Then
                        If Not oGroupList_Found.ErrorManager.HasAnError Then
                            oActApp.ApplicationState.CurrentGroupList = oGroupList_Found.List
                        End If
                    End If

                    If oGroupList_Found.ErrorManager.HasAnError Then
                        MsgBox(ResACTPlus.errWhileSearchingNotSelectedGroups & vbCrLf & vbCrLf & oGroupList_Found.ErrorManager.ErrorMessage)
                        oGroupList_Found.ErrorManager.ClearError()
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    '**
    '* Handler for Select all Contacts of currently selected Groups/Companies
    '**
    Private Sub mnuSearchContacts_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Builds a contact lookup from the selected groups or companies. The selected records are
        ' loaded and their contacts gathered by getContacts, with a StatusForm2 passed in. A
        ' non-empty result is loaded through UILookupManager before the contact list view is
        ' opened.
        Try
            Select Case ActGlobal.getCurrentActView(oActApp)
                Case ActGlobal.ActView.GroupListView
                    Dim oStatusForm As New StatusForm2
                    oStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                    oStatusForm.lblInfo1.Text = ResACTPlus.SearchingContactsFromSelectedGroups               '"Suche Kontakte aus selektierten Gruppen"
                    ' StatusForm2 has a second and third info line; both start empty, and only the
                    ' title, first line and icon are filled here.
                    oStatusForm.lblInfo2.Text = String.Empty
                    oStatusForm.lblInfo3.Text = String.Empty
                    oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    Dim oGroupList As ActGroupList = New ActGroupList(oActApp)
                    oGroupList.loadSelectedGroups()
                    If oGroupList.ErrorManager.HasAnError Then
                        MsgBox(oGroupList.ErrorManager.ErrorMessage)
                        oGroupList.ErrorManager.ClearError()
                        Exit Sub
                    End If

                    Dim oContactList As ActContactList = oGroupList.getContacts(oStatusForm)
                    ' AndAlso makes the Nothing test run first, so List.Count is never read on a
                    ' missing result; a Nothing result and an empty one both end in the
                    ' no-contacts message.
                    If (oContactList IsNot Nothing) AndAlso oContactList.List.Count > 0 Then
                        'Entspricht dem "Lookup this Contacts" in ACT!
                        If oActApp.ApplicationState.CurrentContactList IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContactList.SortCriteria IsNot Nothing Then
                            ' When a current contact list with non-Nothing SortCriteria exists,
                            ' those criteria are reused so the lookup keeps the user's current
                            ' ordering; otherwise the overload without criteria is used.
                            oActApp.UILookupManager.LookupContacts(oActApp.ApplicationState.CurrentContactList.SortCriteria, oContactList.List)
                        Else
                            oActApp.UILookupManager.LookupContacts(oContactList.List)
                        End If
                        ' ShowListView runs after either lookup call, switching the user to the
                        ' contact list.
                        oActApp.UIContactManager.ShowListView()
                    Else
                        MsgBox(ResACTPlus.msgNoContactsFound, MsgBoxStyle.Information, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus))
                    End If

                Case ActGlobal.ActView.CompanyListView, ActGlobal.ActView.CompanyDetailView
                    Dim oStatusForm As New StatusForm2
                    oStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                    oStatusForm.lblInfo1.Text = ResACTPlus.SearchingContactsFromSelectedCompanies         '"Suche Kontakte aus selektierten Firmen"
                    oStatusForm.lblInfo2.Text = String.Empty
                    oStatusForm.lblInfo3.Text = String.Empty
                    oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    Dim oCompanyList As ActCompanyList = New ActCompanyList(oActApp)
                    oCompanyList.loadSelectedCompanies()
                    If oCompanyList.ErrorManager.HasAnError Then
                        MsgBox(oCompanyList.ErrorManager.ErrorMessage)
                        oCompanyList.ErrorManager.ClearError()
                        Exit Sub
                    End If

                    Dim oContactList As ActContactList = oCompanyList.getContacts(oStatusForm)
                    ' Not ... Is Nothing is the same test as IsNot Nothing in the group branch;
                    ' the rest of this branch mirrors it with the company wrapper.
                    If Not oContactList Is Nothing AndAlso oContactList.List.Count > 0 Then
                        'Entspricht dem "Lookup this Contacts" in ACT!
                        If oActApp.ApplicationState.CurrentContactList IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContactList.SortCriteria IsNot Nothing Then
                            oActApp.UILookupManager.LookupContacts(oActApp.ApplicationState.CurrentContactList.SortCriteria, oContactList.List)
                        Else
                            oActApp.UILookupManager.LookupContacts(oContactList.List)
                        End If
                        oActApp.UIContactManager.ShowListView()
                    Else
                        MsgBox(ResACTPlus.msgNoContactsFound, MsgBoxStyle.Information, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus))
                    End If

            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "GotoContact/GotoGroup/GotoCompany implementation for Opportunities"

    ''' <summary>
    ''' Runs when the context menu opens, to label and enable the goto-contact item of the
    ''' opportunity list. Outside an OpportunityListView, or when SelectedOpportunities is not
    ''' exactly one Opportunity, the item shows a count of 0 and is disabled. Example: one selected
    ''' opportunity with three linked contacts gives iNumContacts = 3, the text is
    ''' GotoContactWithNum formatted with 3, and the item is enabled. Two selected opportunities
    ''' give 0 and a disabled item.
    ''' </summary>
    Private Sub OpportunityList_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Without a MenuItem there is nothing to label, so the handler returns before any
            ' lookup.
            If ctxMenuItem.MenuItem Is Nothing Then
                Exit Sub
            End If

            Dim mayEnable As Boolean = False
            Dim iNumContacts As Integer = 0
            Dim oOpportunityListView As OpportunityListView = _
                TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityListView)
            If oOpportunityListView IsNot Nothing Then
                ' SelectedOpportunities is fetched through Reflect.GetObject by member name.
                ' TryCast turns any result that is not an Opportunity array into Nothing, which
                ' the next test treats like no selection.
                Dim opportunities As Opportunity() = TryCast(Reflect.GetObject(oOpportunityListView, "SelectedOpportunities", False), Opportunity())
                If opportunities IsNot Nothing AndAlso opportunities.Length = 1 Then
                    ' No sort criteria are passed because only the count is used here.
                    Dim oContactList As ContactList = _
                        opportunities(0).GetContacts(Nothing)
                    If oContactList IsNot Nothing Then
                        iNumContacts = oContactList.Count
                        If iNumContacts > 0 Then
                            mayEnable = True
                        End If
                    End If
                End If
            End If

            ' Text and Enabled are written on every path past the MenuItem check, so a count from
            ' an earlier popup never stays on the item.
            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, iNumContacts)
            ctxMenuItem.MenuItem.Enabled = mayEnable
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the selection checks from the Popup handler, because the selection is read again at
    ''' click time. Contacts are fetched with the current contact list's SortCriteria when such a
    ''' list exists, passed as is even if it is Nothing, and handed to ActGlobal.showContactList.
    ''' Zero contacts or a failed check end the handler with no message.
    ''' </summary>
    Private Sub OpportunityList_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            Dim oOpportunityListView As OpportunityListView = _
                TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityListView)
            If oOpportunityListView IsNot Nothing Then
                Dim opportunities As Opportunity() = TryCast(Reflect.GetObject(oOpportunityListView, "SelectedOpportunities", False), Opportunity())
                If opportunities IsNot Nothing AndAlso opportunities.Length = 1 Then
                    Dim oContactList As ContactList
                    If oActApp.ApplicationState.CurrentContactList IsNot Nothing Then
                        oContactList = _
                            opportunities(0).GetContacts(oActApp.ApplicationState.CurrentContactList.SortCriteria)
                    Else
                        oContactList = _
                            opportunities(0).GetContacts(Nothing)
                    End If
                    If oContactList IsNot Nothing AndAlso oContactList.Count > 0 Then
                        'Store the found contacts in the ContactList
                        ActGlobal.showContactList(oActApp, oContactList)
                    End If
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the contact popup, counting the single selected opportunity's groups through
    ''' GetGroups and formatting GotoGroupWithNum with that count; for example, two linked groups
    ''' give the number 2 and an enabled item.
    ''' </summary>
    Private Sub OpportunityList_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                Exit Sub
            End If

            Dim mayEnable As Boolean = False
            Dim iNumGroups As Integer = 0
            Dim oOpportunityListView As OpportunityListView = _
                TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityListView)
            If oOpportunityListView IsNot Nothing Then
                Dim opportunities As Opportunity() = TryCast(Reflect.GetObject(oOpportunityListView, "SelectedOpportunities", False), Opportunity())
                If opportunities IsNot Nothing AndAlso opportunities.Length = 1 Then
                    Dim oGroupList As GroupList = _
                        opportunities(0).GetGroups(Nothing)
                    If oGroupList IsNot Nothing Then
                        iNumGroups = oGroupList.Count
                        If iNumGroups > 0 Then
                            mayEnable = True
                        End If
                    End If
                End If
            End If

            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, iNumGroups)
            ctxMenuItem.MenuItem.Enabled = mayEnable
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the contact click handler: the groups are fetched with CurrentGroupList's
    ''' SortCriteria when that list exists, and a non-empty result goes to ActGlobal.showGroupList.
    ''' </summary>
    Private Sub OpportunityList_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            Dim oOpportunityListView As OpportunityListView = _
                TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityListView)
            If oOpportunityListView IsNot Nothing Then
                Dim opportunities As Opportunity() = TryCast(Reflect.GetObject(oOpportunityListView, "SelectedOpportunities", False), Opportunity())
                If opportunities IsNot Nothing AndAlso opportunities.Length = 1 Then
                    Dim oGroupList As GroupList
                    If oActApp.ApplicationState.CurrentGroupList IsNot Nothing Then
                        oGroupList = _
                            opportunities(0).GetGroups(oActApp.ApplicationState.CurrentGroupList.SortCriteria)
                    Else
                        oGroupList = _
                            opportunities(0).GetGroups(Nothing)
                    End If
                    If oGroupList IsNot Nothing AndAlso oGroupList.Count > 0 Then
                        'Store the found groups in the GroupList
                        ActGlobal.showGroupList(oActApp, oGroupList)
                    End If
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Labels and enables the company item the same way, from the count GetCompanies returns for
    ''' exactly one selected opportunity; with no companies linked, the text shows 0 and the item
    ''' stays disabled.
    ''' </summary>
    Private Sub OpportunityList_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                Exit Sub
            End If

            Dim mayEnable As Boolean = False
            Dim iNumCompanies As Integer = 0
            Dim oOpportunityListView As OpportunityListView = _
                TryCast(ActGlobal.getCurrentViewControl(oActApp), OpportunityListView)
            If oOpportunityListView IsNot Nothing Then
                Dim opportunities As Opportunity() = TryCast(Reflect.GetObject(oOpportunityListView, "SelectedOpportunities", False), Opportunity())
                If opportunities IsNot Nothing AndAlso opportunities.Length = 1 Then
                    Dim oCompanyList As CompanyList = _
                        opportunities(0).GetCompanies(Nothing)
                    If oCompanyList IsNot Nothing Then
                        iNumCompanies = oCompanyList.Count
                        If iNumCompanies > 0 Then
                            mayEnable = True
                        End If
                    End If
                End If
            End If

            ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, iNumCompanies)
            ctxMenuItem.MenuItem.Enabled = mayEnable
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
