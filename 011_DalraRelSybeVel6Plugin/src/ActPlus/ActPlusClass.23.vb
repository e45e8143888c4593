' Drives context-menu items in the contact, group and company views that link one selected note,
' history or activity to the opportunity selected in a sibling menu item, or link a note, history,
' activity or opportunity to the current contact's company. Each Popup method runs as its menu
' opens: it works out the item's caption and whether the item is enabled, then asks the context
' menu to refresh. Each Click method repeats the selection checks, asks for confirmation, reads
' the record's existing links into a helper list, adds the new target, and writes the whole list
' back before calling Update. The private handlers at the end of the first region route each
' view's events to the shared Tab methods. Every method catches its own exceptions and shows them
' through MSGlobal.ErrorMsgBox.
Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Drawing.Printing
Imports Act.Framework.Contacts
Imports Act.Shared.Collections
Imports Act.Shared.Utilities

Imports Act.Shared

Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Widgets

Imports Act.Framework.Activities

Imports DalraRel.SybeVel6.Plugin.Data
Imports DalraRel.SybeVel6.Plugin.Entity
Imports DalraRel.SybeVel6.Plugin.Util
Imports DalraRel.SybeVel6.Plugin.ErrorHandling
Imports DalraRel.SybeVel6.Plugin.MenuItems

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager

#Region " Public Methods - Custom Menu Items - Link Selected Opportunity "

    ''' <summary>
    ''' Links the single selected note to the single opportunity selected through the second menu
    ''' item. ctxMenuItem supplies the note selection, and ctxSelectedOpportunity is used only for
    ''' its OpportunityStriker. The note changes only when exactly one note and exactly one non-null
    ''' opportunity are selected and the user answers Yes.
    ''' </summary>
    Public Sub TabNotes_LinkToSelectedOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem, ByVal ctxSelectedOpportunity As ActContextMenuItem)
        Try
            ' With no notes striker there is no note to change, so the method returns without a
            ' prompt.
            If ctxMenuItem.NotesStriker Is Nothing Then
                Exit Sub
            End If

            'enable
            '
            If ctxMenuItem.NotesStriker IsNot Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 Then
                ' SelectedOpportunities is an array, so its Length is tested here, while
                ' SelectedNotes is tested through Count. Two selected opportunities, for example,
                ' end the click silently with no prompt.
                If ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 Then
                    If ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then
                        ' The question is filled with the record kind as argument 0 and the
                        ' opportunity name as argument 1. Any answer other than Yes leaves the
                        ' note untouched.
                        If (MsgBox(String.Format(ResACTPlus.QuestionLinkToSelectedOpportunity, ResSybeVel.Note, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToSelectedOpportunity) = MsgBoxResult.Yes) Then
                            ' The status form is set up here but is not shown in this method; it
                            ' is passed to addOpportunity together with the opportunity to add.
                            Dim objStatusForm As New StatusForm1

                            objStatusForm.lblTitle.Text = "ACTPlus"
                            objStatusForm.lblInfo1.Text = ResACTPlus.LinkToSelectedOpportunity
                            objStatusForm.lblInfo2.Text = String.Empty
                            objStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                            ' The helper list is bound to the application object oActApp and acts
                            ' as a working copy that collects the note's links before they are
                            ' written back.
                            Dim opportunityList As New ActOpportunityList(oActApp)
                            ' Seeding the list with the note's current OpportunityList keeps the
                            ' note's earlier opportunity links in the list that replaces the
                            ' property below.
                            opportunityList.loadByOpportunityList(ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList)
                            opportunityList.addOpportunity(objStatusForm, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0))

                            'store
                            '
                            ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList = opportunityList.List
                            ' Update is called after the OpportunityList assignment so that the
                            ' changed link list is saved with the note; the new list is only
                            ' assigned to the note object until this call.
                            ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Failures anywhere in the chain, such as in the lookup, the add or the Update, are
            ' shown in a message box and not rethrown, so the menu event ends normally.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the activities-tab item before it is displayed. The caption names the selected
    ''' opportunity when there is one. The item is enabled only when exactly one activity and
    ''' exactly one opportunity are selected and that activity is not yet linked to that
    ''' opportunity.
    ''' </summary>
    Public Sub TabActivities_LinkToSelectedOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem, ByVal ctxSelectedOpportunity As ActContextMenuItem)
        Try
            ' Without a menu item there is nothing to caption or enable, so nothing further is
            ' read.
            If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

            ' Both values start at their "nothing applies" state. Any failed check below leaves
            ' the item disabled with the generic caption.
            Dim bEnable As Boolean = False
            Dim OpportunityNameOfSelectedOpportunity As String = Nothing

            ' The tab page is held as Object because its selection is read by method name through
            ' reflection, not through a typed interface.
            Dim objTabPage As Object = ctxMenuItem.TabPage

            If objTabPage IsNot Nothing Then
                ' TryCast yields Nothing when the invoked method returns Nothing or something
                ' other than an Activity array, and the checks below then leave the item disabled.
                Dim arrSelectedActivities = TryCast(Reflect.InvokeMethod(objTabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                ' Only a single, non-null selected activity qualifies. An empty selection and a
                ' multi-selection of, say, three activities both leave the item disabled.
                If arrSelectedActivities IsNot Nothing AndAlso arrSelectedActivities.Length = 1 AndAlso arrSelectedActivities(0) IsNot Nothing Then
                    If ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 Then
                        If ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then
                            ' The name is captured before the already-linked test, so the caption
                            ' still shows the opportunity name when the item ends up disabled
                            ' because the link exists.
                            OpportunityNameOfSelectedOpportunity = ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name
                            ' An activity with no opportunity list has no links yet, so linking is
                            ' allowed.
                            If arrSelectedActivities(0).GetOpportunities() Is Nothing Then
                                bEnable = True
                            Else
                                ' Example: an activity linked to opportunities A and B, with B
                                ' selected, gives Contains = True, so bEnable stays False. With C
                                ' selected, Contains is False and the item is enabled.
                                If arrSelectedActivities(0).GetOpportunities.Contains(ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0)) = False Then
                                    bEnable = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' A null or empty name means no usable opportunity was found, so the caption without
            ' the name placeholder is used.
            If String.IsNullOrEmpty(OpportunityNameOfSelectedOpportunity) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToSelectedOpportunity
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToSelectedOpportunityWithInfo, OpportunityNameOfSelectedOpportunity)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnable
            ' ItemsChanged is invoked on the context menu by name, and only after both Text and
            ' Enabled have their final values for this popup.
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ' Errors are reported but not rethrown. If the failure comes before Enabled is
            ' assigned, the item keeps whatever state it had from the previous popup.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Click counterpart of the activities popup. It repeats the single-activity and
    ''' single-opportunity checks, confirms, and then replaces the activity's opportunities with the
    ''' merged list. It does not repeat the popup's already-linked test; that test only decides
    ''' whether the item is enabled.
    ''' </summary>
    Public Sub TabActivities_LinkToSelectedOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem, ByVal ctxSelectedOpportunity As ActContextMenuItem)
        Try
            Dim iCounter As Integer = 0
            Dim objTabPage As Object = ctxMenuItem.TabPage

            If objTabPage IsNot Nothing Then
                ' The selection is read again here, not reused from the popup, so the activity
                ' changed is the one selected when the click happens.
                Dim arrSelectedActivities = TryCast(Reflect.InvokeMethod(objTabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                If arrSelectedActivities IsNot Nothing AndAlso arrSelectedActivities.Length = 1 AndAlso arrSelectedActivities(0) IsNot Nothing Then
                    If ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 Then
                        If ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then
                            ' The confirmation names the record kind and the opportunity;
                            ' answering No ends the method with nothing changed.
                            If (MsgBox(String.Format(ResACTPlus.QuestionLinkToSelectedOpportunity, ResSybeVel.Activity, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToSelectedOpportunity) = MsgBoxResult.Yes) Then
                                Dim objStatusForm As New StatusForm1

                                objStatusForm.lblTitle.Text = "ACTPlus"
                                objStatusForm.lblInfo1.Text = ResACTPlus.LinkToSelectedOpportunity
                                objStatusForm.lblInfo2.Text = String.Empty
                                objStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                                Dim opportunityList As New ActOpportunityList(oActApp)
                                ' The activity's current opportunities are read through
                                ' GetOpportunities before the new one is added, so the list passed
                                ' to SetOpportunities keeps the existing links.
                                opportunityList.loadByOpportunityList(arrSelectedActivities(0).GetOpportunities)
                                opportunityList.addOpportunity(objStatusForm, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0))

                                'store
                                '
                                arrSelectedActivities(0).SetOpportunities(opportunityList.List)
                                ' SetOpportunities is followed by Update so that the new link list
                                ' is saved with the activity.
                                arrSelectedActivities(0).Update()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, including one from SetOpportunities or Update, is shown to the user
            ' and swallowed.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Raise Events (Contact) "

    ''' <summary>
    ''' Contact view: each of the three tabs' Popup and Click events calls the matching shared Tab
    ''' method. The contact opportunity GotoContact item is passed as the source of the opportunity
    ''' selection.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxContactHistory_LinkToSelectedOpportunity.ContextMenu_Popup
        TabHistory_LinkToSelectedOpportunity_Popup(Me.ctxContactHistory_LinkToSelectedOpportunity, Me.ctxContactOpportunity_GotoContact)
    End Sub

    Private Sub ctxContactHistory_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxContactHistory_LinkToSelectedOpportunity.MenuItem_Click
        TabHistory_LinkToSelectedOpportunity_Click(Me.ctxContactHistory_LinkToSelectedOpportunity, Me.ctxContactOpportunity_GotoContact)
    End Sub

    Private Sub ctxContactNotes_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxContactNotes_LinkToSelectedOpportunity.ContextMenu_Popup
        TabNotes_LinkToSelectedOpportunity_Popup(Me.ctxContactNotes_LinkToSelectedOpportunity, Me.ctxContactOpportunity_GotoContact)
    End Sub

    Private Sub ctxContactNotes_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxContactNotes_LinkToSelectedOpportunity.MenuItem_Click
        TabNotes_LinkToSelectedOpportunity_Click(Me.ctxContactNotes_LinkToSelectedOpportunity, Me.ctxContactOpportunity_GotoContact)
    End Sub

    Private Sub ctxContactActivities_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxContactActivities_LinkToSelectedOpportunity.ContextMenu_Popup
        TabActivities_LinkToSelectedOpportunity_Popup(Me.ctxContactActivities_LinkToSelectedOpportunity, Me.ctxContactOpportunity_GotoContact)
    End Sub

    Private Sub ctxContactActivities_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxContactActivities_LinkToSelectedOpportunity.MenuItem_Click
        TabActivities_LinkToSelectedOpportunity_Click(Me.ctxContactActivities_LinkToSelectedOpportunity, Me.ctxContactOpportunity_GotoContact)
    End Sub

#End Region     ' Raise Events (Contact)

#Region " Raise Events (Group) "

    ''' <summary>
    ''' Group view: same routing as the contact handlers, with the group opportunity GotoContact
    ''' item as the opportunity source.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxGroupHistory_LinkToSelectedOpportunity.ContextMenu_Popup
        TabHistory_LinkToSelectedOpportunity_Popup(Me.ctxGroupHistory_LinkToSelectedOpportunity, Me.ctxGroupOpportunity_GotoContact)
    End Sub

    Private Sub ctxGroupHistory_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxGroupHistory_LinkToSelectedOpportunity.MenuItem_Click
        TabHistory_LinkToSelectedOpportunity_Click(Me.ctxGroupHistory_LinkToSelectedOpportunity, Me.ctxGroupOpportunity_GotoContact)
    End Sub

    Private Sub ctxGroupNotes_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxGroupNotes_LinkToSelectedOpportunity.ContextMenu_Popup
        TabNotes_LinkToSelectedOpportunity_Popup(Me.ctxGroupNotes_LinkToSelectedOpportunity, Me.ctxGroupOpportunity_GotoContact)
    End Sub

    Private Sub ctxGroupNotes_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxGroupNotes_LinkToSelectedOpportunity.MenuItem_Click
        TabNotes_LinkToSelectedOpportunity_Click(Me.ctxGroupNotes_LinkToSelectedOpportunity, Me.ctxGroupOpportunity_GotoContact)
    End Sub

    Private Sub ctxGroupActivities_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxGroupActivities_LinkToSelectedOpportunity.ContextMenu_Popup
        TabActivities_LinkToSelectedOpportunity_Popup(Me.ctxGroupActivities_LinkToSelectedOpportunity, Me.ctxGroupOpportunity_GotoContact)
    End Sub

    Private Sub ctxGroupActivities_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxGroupActivities_LinkToSelectedOpportunity.MenuItem_Click
        TabActivities_LinkToSelectedOpportunity_Click(Me.ctxGroupActivities_LinkToSelectedOpportunity, Me.ctxGroupOpportunity_GotoContact)
    End Sub

#End Region     ' Raise Events (Group)

#Region " Raise Events (Company) "

    ''' <summary>
    ''' Company view: same routing again, with the company opportunity GotoContact item supplying
    ''' the selected opportunity.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxCompanyHistory_LinkToSelectedOpportunity.ContextMenu_Popup
        TabHistory_LinkToSelectedOpportunity_Popup(Me.ctxCompanyHistory_LinkToSelectedOpportunity, Me.ctxCompanyOpportunity_GotoContact)
    End Sub

    Private Sub ctxCompanyHistory_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxCompanyHistory_LinkToSelectedOpportunity.MenuItem_Click
        TabHistory_LinkToSelectedOpportunity_Click(Me.ctxCompanyHistory_LinkToSelectedOpportunity, Me.ctxCompanyOpportunity_GotoContact)
    End Sub

    Private Sub ctxCompanyNotes_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxCompanyNotes_LinkToSelectedOpportunity.ContextMenu_Popup
        TabNotes_LinkToSelectedOpportunity_Popup(Me.ctxCompanyNotes_LinkToSelectedOpportunity, Me.ctxCompanyOpportunity_GotoContact)
    End Sub

    Private Sub ctxCompanyNotes_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxCompanyNotes_LinkToSelectedOpportunity.MenuItem_Click
        TabNotes_LinkToSelectedOpportunity_Click(Me.ctxCompanyNotes_LinkToSelectedOpportunity, Me.ctxCompanyOpportunity_GotoContact)
    End Sub

    Private Sub ctxCompanyActivities_LinkToSelectedOpportunity_ContextMenu_Popup(sender As Object, e As EventArgs) Handles ctxCompanyActivities_LinkToSelectedOpportunity.ContextMenu_Popup
        TabActivities_LinkToSelectedOpportunity_Popup(Me.ctxCompanyActivities_LinkToSelectedOpportunity, Me.ctxCompanyOpportunity_GotoContact)
    End Sub

    Private Sub ctxCompanyActivities_LinkToSelectedOpportunity_MenuItem_Click(sender As Object, e As EventArgs) Handles ctxCompanyActivities_LinkToSelectedOpportunity.MenuItem_Click
        TabActivities_LinkToSelectedOpportunity_Click(Me.ctxCompanyActivities_LinkToSelectedOpportunity, Me.ctxCompanyOpportunity_GotoContact)
    End Sub

#End Region     ' Raise Events (Company)

#End Region    ' Public Methods - Custom Menu Items - Link Selected Opportunity

#Region " Public Methods - Custom Menu Items - Link Company of Contact "

    ''' <summary>
    ''' Prepares the history-tab item that links the selected history to the current contact's
    ''' company. It shows the company name when the company resolves, and it is enabled only when
    ''' exactly one history is selected and that company is not yet in the history's CompanyList.
    ''' </summary>
    Public Sub TabHistory_LinkToCompanyOfContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

            Dim bEnable As Boolean = False
            Dim strCompanyName As String = Nothing

            ' Exactly one selected history is required; with zero or several selected, the item is
            ' disabled and keeps the generic caption.
            If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 Then
                ' The company is taken from the application's current contact, not from the
                ' history itself. A contact whose CompanyID is Guid.Empty has no company, so the
                ' item stays disabled.
                If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                    ' The company is looked up by an array holding just the contact's CompanyID,
                    ' so a successful lookup returns a single entry.
                    Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                    ' Anything other than exactly one returned company, such as an empty result
                    ' for an unknown ID, leaves the item disabled.
                    If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                        Dim objCompany As Act.Framework.Companies.Company = objCompanies.Item(0)
                        If objCompany IsNot Nothing Then
                            strCompanyName = objCompany.Name
                            ' A history whose CompanyList is Nothing has no company links, so
                            ' linking is allowed.
                            If ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing Then
                                bEnable = True
                            Else
                                ' If the history already lists this company, the item stays
                                ' disabled but still shows the company's name.
                                If ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Contains(objCompany) = False Then
                                    bEnable = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            If String.IsNullOrEmpty(strCompanyName) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnable
            ' As in the other popups, the context menu's ItemsChanged is invoked only after both
            ' caption and enabled state are set.
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Links the single selected history to the current contact's company after a Yes answer. The
    ''' existing CompanyList plus the new company is written back, and the history is then saved
    ''' with Update.
    ''' </summary>
    Public Sub TabHistory_LinkToCompanyOfContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.HistoryStriker Is Nothing Then
                Exit Sub
            End If

            'enable
            '
            If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 Then
                ' The same contact and company checks as the popup are repeated, so a click with
                ' no current contact or an empty CompanyID does nothing and shows no prompt.
                If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                    Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                    If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                        Dim objCompany As Act.Framework.Companies.Company = objCompanies.Item(0)
                        ' AndAlso short-circuits, so the confirmation box appears only when the
                        ' lookup produced a non-null company. A No answer leaves the history
                        ' unchanged.
                        If objCompany IsNot Nothing AndAlso (MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, ResSybeVel.History, objCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes) Then
                            Dim objStatusForm As New StatusForm1

                            ' The title comes from MSGlobal.GetModuleDisplayName here, whereas the
                            ' opportunity-link clicks above use a fixed title string.
                            objStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                            objStatusForm.lblInfo1.Text = ResACTPlus.LinkToCompanyOfContact
                            objStatusForm.lblInfo2.Text = String.Empty
                            objStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                            ' opportunityList here is an ActCompanyList, and it gathers company
                            ' links for the history.
                            Dim opportunityList As New ActCompanyList(oActApp)
                            ' The existing company links are loaded before adding, because
                            ' CompanyList is replaced by opportunityList.List as a whole below.
                            opportunityList.loadByCompanyList(ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList)
                            ' The status form is passed along with the company, as in the
                            ' opportunity variant.
                            opportunityList.addCompany(objStatusForm, objCompany)

                            'store
                            '
                            ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList = opportunityList.List
                            ' Update follows the CompanyList assignment so the merged company
                            ' links are saved with the history.
                            ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors from the lookup, the merge or the save are shown in a message box and are not
            ' rethrown.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Notes-tab version of the company popup. It applies the same rules as the history version but
    ''' reads the single selected note and that note's CompanyList.
    ''' </summary>
    Public Sub TabNotes_LinkToCompanyOfContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

            Dim bEnable As Boolean = False
            Dim strCompanyName As String = Nothing

            ' Exactly one selected note is required for the item to be enabled.
            If ctxMenuItem.NotesStriker IsNot Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 Then
                If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                    Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                    If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                        Dim objCompany As Act.Framework.Companies.Company = objCompanies.Item(0)
                        If objCompany IsNot Nothing Then
                            strCompanyName = objCompany.Name
                            If ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList Is Nothing Then
                                bEnable = True
                            Else
                                ' Example: a note already linked to the contact's company gives
                                ' Contains = True, so the item shows the name but stays disabled.
                                If ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList.Contains(objCompany) = False Then
                                    bEnable = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            If String.IsNullOrEmpty(strCompanyName) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnable
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Notes-tab click for the company link. It confirms with the note record kind in the question
    ''' and then merges and saves the note's company list as the history version does.
    ''' </summary>
    Public Sub TabNotes_LinkToCompanyOfContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Without a notes striker the click returns without prompting or changing anything.
            If ctxMenuItem.NotesStriker Is Nothing Then
                Exit Sub
            End If

            'enable
            '
            If ctxMenuItem.NotesStriker IsNot Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 Then
                If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                    Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                    If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                        Dim objCompany As Act.Framework.Companies.Company = objCompanies.Item(0)
                        If objCompany IsNot Nothing AndAlso (MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, ResSybeVel.Note, objCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes) Then
                            Dim objStatusForm As New StatusForm1

                            objStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                            objStatusForm.lblInfo1.Text = ResACTPlus.LinkToCompanyOfContact
                            objStatusForm.lblInfo2.Text = String.Empty
                            objStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                            Dim opportunityList As New ActCompanyList(oActApp)
                            ' Loading the note's current CompanyList first keeps the existing
                            ' company links in the list that replaces the property below.
                            opportunityList.loadByCompanyList(ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList)
                            opportunityList.addCompany(objStatusForm, objCompany)

                            'store
                            '
                            ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList = opportunityList.List
                            ' The note is saved only after its CompanyList has been replaced with
                            ' the merged list.
                            ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opportunity-tab version of the company popup. It needs exactly one selected opportunity and
    ''' reads that opportunity's companies through GetCompanies instead of a CompanyList property.
    ''' </summary>
    Public Sub TabOpportunity_LinkToCompanyOfContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

            Dim bEnable As Boolean = False
            Dim strCompanyName As String = Nothing

            If ctxMenuItem.OpportunityStriker IsNot Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
                If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                    Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                    If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                        Dim objCompany = objCompanies.Item(0)
                        If objCompany IsNot Nothing Then
                            strCompanyName = objCompany.Name
                            ' A Nothing result is treated as "no companies linked" and enables the
                            ' item. Otherwise Contains decides, as in the other popups.
                            Dim companies As Act.Framework.Companies.CompanyList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(Nothing)
                            If companies Is Nothing Then
                                bEnable = True
                            Else
                                If companies.Contains(objCompany) = False Then
                                    bEnable = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The caption falls back to the generic text when no company name was found, for
            ' example when the contact has no company.
            If String.IsNullOrEmpty(strCompanyName) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnable
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opportunity-tab click for the company link. Unlike the note and history versions, it builds
    ''' no helper list and no status form; it passes the company ID straight to the opportunity.
    ''' </summary>
    Public Sub TabOpportunity_LinkToCompanyOfContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            ' Without an opportunity striker there is no selection to act on, so the method
            ' returns at once.
            If ctxMenuItem.OpportunityStriker Is Nothing Then
                Exit Sub
            End If

            'enable
            '
            If ctxMenuItem.OpportunityStriker IsNot Nothing AndAlso ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 Then
                If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                    Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                    If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                        Dim objCompany As Act.Framework.Companies.Company = objCompanies.Item(0)
                        If objCompany IsNot Nothing AndAlso (MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, ResSybeVel.Opportunity, objCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes) Then
                            ' UpdateCompanies receives an array holding only the contact's
                            ' CompanyID; what becomes of the opportunity's other company links is
                            ' decided inside that call.
                            ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateCompanies({oActApp.ApplicationState.CurrentContact.CompanyID}, Nothing)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception from the lookup or from UpdateCompanies is shown and not rethrown.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Activities-tab version of the company popup. The selection is read through the tab page's
    ''' GetSelectedActivities method, and the item is enabled only for one non-null activity that
    ''' does not yet list the contact's company.
    ''' </summary>
    Public Sub TabActivities_LinkToCompanyOfContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

            Dim bEnable As Boolean = False
            Dim strCompanyName As String = Nothing

            Dim objTabPage As Object = ctxMenuItem.TabPage

            If objTabPage IsNot Nothing Then
                ' As in the opportunity-link popup, a failed reflective call or an unexpected
                ' return type gives Nothing, and the item stays disabled.
                Dim arrSelectedActivities = TryCast(Reflect.InvokeMethod(objTabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                If arrSelectedActivities IsNot Nothing AndAlso arrSelectedActivities.Length = 1 AndAlso arrSelectedActivities(0) IsNot Nothing Then
                    ' The contact and company checks run only after the activity selection has
                    ' passed, so a bad selection skips the company lookup entirely.
                    If oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then
                        Dim objCompanies = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, {oActApp.ApplicationState.CurrentContact.CompanyID})
                        If objCompanies IsNot Nothing AndAlso objCompanies.Count = 1 Then
                            Dim objCompany As Act.Framework.Companies.Company = objCompanies.Item(0)
                            If objCompany IsNot Nothing Then
                                strCompanyName = objCompany.Name
                                ' GetCompanies is called once for the null test and again for
                                ' Contains; a Nothing result counts as no links and enables the
                                ' item.
                                If arrSelectedActivities(0).GetCompanies() Is Nothing Then
                                    bEnable = True
                                Else
                                    If arrSelectedActivities(0).GetCompanies.Contains(objCompany) = False Then
                                        bEnable = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' The caption names the company whenever the lookup succeeded, even when the activity
            ' already lists it and the item is disabled.
            If String.IsNullOrEmpty(strCompanyName) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
            End If
            ctxMenuItem.MenuItem.Enabled = bEnable
            ' ItemsChanged is invoked after both values are final, matching the other popups.
            Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ' Errors are reported through the shared message box. If the failure comes before
            ' Enabled is assigned, the item keeps its previous enabled state.
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region    ' Public Methods - Custom Menu Items - Link Company of Contact

End Class
End Namespace
