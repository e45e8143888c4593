' Adds context-menu items that link the one selected history, note or opportunity to the contact,
' group, company or opportunity currently set in oActApp.ApplicationState. The handlers come in
' pairs. The Popup handler runs when the menu opens: it sets the caption and enables the item only
' if a link can be made, then has the menu refresh through Reflect.InvokeMethod. The Click handler
' repeats the selection check, asks for a Yes/No confirmation and then writes the link. The
' history and note handlers merge the current entity into the record's existing list, store it
' back and call Update. The opportunity contact handler calls UpdateContacts directly.
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Framework.Opportunities
Imports Act.Framework.ContactSources
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework
Imports Act.Framework.MutableEntities
Imports Act.UI
Imports Act.UI.Opportunities
Imports Act.UI.SharedObjects
Imports Act.UI.Notes
Imports Act.UI.Documents
Imports Act.UI.Histories
Imports Act.UI.Columns
Imports Act.UI.Contacts
Imports Act.UI.Calendar
Imports Act.UI.Groups
Imports Act.UI.ContactSources
Imports Act.UI.Sheets
Imports Act.UI.Widgets
Imports Act.UI.Options
Imports Act.UI.Invoices
Imports Act.UI.Accounts
Imports Act.UI.Core
Imports System.Drawing
Imports System.Windows.Forms
Imports DalraRel.SybeVel6.Plugin.Documents_Generics
Imports eintragen = DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.NetScript
Imports DalraRel.NetScript.VBNetEditor
Imports System.Runtime.InteropServices
Imports Act.UI.Calendar.Views
Imports Act.UI.Activities.Views
Imports Act.UI.Opportunities.Views
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.Entity
Imports DalraRel.ACTRemote.Remote.CLS_Remote

Namespace ActPlus
Partial Public Class ActPlusClass

#Region " Kontext-Menü "
#Region " Aufgabe "
#Region " Verknuepfung "
#Region " Aktuelle Firma "


    ''' <summary>
    ''' Sets the caption and enabled state each time the menu opens. For example, one history
    ''' selected, a current company "X" that is not in its CompanyList: the item is enabled and the
    ''' caption is formatted with "X". With two histories selected, or no current company, the
    ''' caption is the plain resource text and the item is disabled.
    ''' </summary>
    Public Sub TabHistory_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            ' These defaults mean the item stays disabled and shows the generic caption unless
            ' every test below passes.
            Dim bolNewEnabled As Boolean = False
            Dim strCompany As String = Nothing
            If ctxMenuItem.HistoryStriker IsNot Nothing Then
                ' Only SelectedHistories(0) can be linked, so a selection of zero or several
                ' histories leaves the item disabled.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                    'Ein Verlauf ist selektiert, eine aktuelle Firma ist gesetzt
                    strCompany = oActApp.ApplicationState.CurrentCompany.Name
                    ' A history whose CompanyList is Nothing has no linked companies yet, so it is
                    ' treated as linkable; this also avoids calling Contains on Nothing.
                    If ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' The item is enabled only when the current company is not already in the
                        ' history's list, so the same company is not offered twice.
                        If Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Contains(oActApp.ApplicationState.CurrentCompany) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' strCompany is still Nothing when the tests above failed, and it is empty when the
            ' company's Name is empty; in both cases the caption without a name is used.
            If String.IsNullOrEmpty(strCompany) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, strCompany)
            End If

            ' The enabled state depends only on the link test. The caption can therefore name the
            ' company while the item is disabled, for example when that company is already linked.
            ctxMenuItem.MenuItem.Enabled = bolNewEnabled

            ' After the caption and enabled state change, the context menu's ItemsChanged member
            ' is invoked by name with the single argument 0, so the menu is told that its items
            ' changed.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ' Any exception, whether from the Act objects, the resource formatting or the
            ' reflective call, is passed to ErrorMsgBox instead of reaching the caller of the
            ' handler.
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Links the current company to the single selected history after the user confirms. It
    ''' rechecks the selection count and the current company, but it does not repeat the popup's
    ''' Contains test.
    ''' </summary>
    Public Sub TabHistory_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.HistoryStriker Is Nothing Then Exit Sub

            If ctxMenuItem.HistoryStriker IsNot Nothing Then
                ' If there is not exactly one history or no current company, the click does
                ' nothing and shows no message.
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                    ' The question is formatted with two arguments: the resource word for a
                    ' history and the current company's name. The note handlers pass
                    ' ResSybeVel.Note in the same position.
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.History, oActApp.ApplicationState.CurrentCompany.Name)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany)
                    ' Any answer other than Yes leaves the history unchanged.
                    If result = MsgBoxResult.Yes Then
                        ' The status form is given a title, a caption and a logo and then passed
                        ' to addCompany; nothing here shows or closes it.
                        Dim oForm As New StatusForm1
                        oForm.lblTitle.Text = "ACTPlus"
                        oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                        oForm.lblInfo2.Text = String.Empty
                        oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' The wrapper is first loaded with the history's existing companies, so
                        ' adding the current company extends the current link set instead of
                        ' replacing it.
                        Dim oCompList As Entity.ActCompanyList = New ActCompanyList(oActApp)
                        oCompList.loadByCompanyList(ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList)
                        Call oCompList.addCompany(oForm, oActApp.ApplicationState.CurrentCompany)

                        ' The wrapper's list is assigned back before Update is called, so Update
                        ' runs on the record that already holds the new list. In the reverse order
                        ' it would run while the record still held the old list.
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList = oCompList.List
                        Call ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub
#End Region

#Region " Aktuelle Chance "
    ''' <summary>
    ''' Works like the history company popup, but tests CurrentOpportunity against the history's
    ''' OpportunityList and shows the opportunity's Name in the caption.
    ''' </summary>
    Public Sub TabHistory_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strOpportunity As String = Nothing
            If ctxMenuItem.HistoryStriker IsNot Nothing Then
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    'Ein Verlauf ist selektiert, eine aktuelle Chance ist gesetzt
                    strOpportunity = oActApp.ApplicationState.CurrentOpportunity.Name
                    ' An OpportunityList of Nothing means no opportunity is linked yet, so the
                    ' item is enabled.
                    If ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' The item is enabled only if the current opportunity is not yet among the
                        ' history's linked opportunities.
                        If Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' If the gate failed or the name is empty, the generic caption is used; otherwise the
            ' name is passed as the format argument.
            If String.IsNullOrEmpty(strOpportunity) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, strOpportunity)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled


            ' Tells the menu through reflection that its items changed, after the caption and the
            ' enabled flag are set.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the current opportunity to the single selected history after a Yes answer, using the
    ''' same load, add, assign and Update sequence as the company variant.
    ''' </summary>
    Public Sub TabHistory_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.HistoryStriker Is Nothing Then Exit Sub

            If ctxMenuItem.HistoryStriker IsNot Nothing Then
                If ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.History, oActApp.ApplicationState.CurrentOpportunity.Name)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity)
                    If result = MsgBoxResult.Yes Then
                        Dim oForm As New StatusForm1
                        oForm.lblTitle.Text = "ACTPlus"
                        oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                        oForm.lblInfo2.Text = String.Empty
                        oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' Seeding from the history's current OpportunityList keeps the links that
                        ' already exist when the new opportunity is added.
                        Dim oOppoList As Entity.ActOpportunityList = New ActOpportunityList(oActApp)
                        oOppoList.loadByOpportunityList(ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList)
                        Call oOppoList.addOpportunity(oForm, oActApp.ApplicationState.CurrentOpportunity)

                        ' The merged list goes back onto the history before Update, so the update
                        ' carries the added opportunity.
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList = oOppoList.List
                        Call ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub
#End Region
#End Region
#End Region
#Region " Notiz "
#Region " Verknuepfung "
#Region " Aktuelle Kontakt "


    ''' <summary>
    ''' Popup for the notes tab. It checks that exactly one note is selected and a current contact
    ''' exists, and that the contact is not in the note's ContactList. The caption uses FullName
    ''' rather than Name.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strContact As String = Nothing
            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                    'Eine Notiz ist selektiert, eine aktuelle Kontakt ist gesetzt
                    strContact = oActApp.ApplicationState.CurrentContact.FullName
                    ' A note without a ContactList counts as unlinked, so linking is offered.
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' If the current contact is already linked to this note, the item stays
                        ' disabled but still shows the contact's name.
                        If Not ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList.Contains(oActApp.ApplicationState.CurrentContact) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' The caption carries the contact's FullName only when the gate above passed and the
            ' name is not empty.
            If String.IsNullOrEmpty(strContact) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, strContact)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled

            ' Invoking ItemsChanged with 0 through reflection lets the open menu pick up the
            ' updated text and state.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Links the current contact to the single selected note after confirmation, following the
    ''' load, add, assign and Update pattern.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                    ' ResSybeVel.Note is the first format argument here, so the question names a
                    ' note rather than a history.
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Note, oActApp.ApplicationState.CurrentContact.FullName)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact)
                    If result = MsgBoxResult.Yes Then
                        Dim oForm As New StatusForm1
                        oForm.lblTitle.Text = "ACTPlus"
                        oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentContact
                        oForm.lblInfo2.Text = String.Empty
                        oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' The wrapper is built on oActApp and loaded with the note's current
                        ' contacts before the current contact is added through addContact with the
                        ' status form.
                        Dim oContList As Entity.ActContactList = New ActContactList(oActApp)
                        oContList.loadByContactList(ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList)
                        Call oContList.addContact(oForm, oActApp.ApplicationState.CurrentContact)
                        ' The note's ContactList is replaced by the wrapper's list, and then
                        ' Update is called on the same note.
                        ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList = oContList.List
                        Call ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub
#End Region
#Region " Aktuelle Gruppe "


    ''' <summary>
    ''' Popup for linking the current group to one selected note. It enables the item only when the
    ''' group is missing from the note's GroupList, or when that list is Nothing.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strGroup As String = Nothing
            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                    'Eine Notiz ist selektiert, eine aktuelle Gruppe ist gesetzt
                    strGroup = oActApp.ApplicationState.CurrentGroup.Name
                    ' A note with GroupList Nothing has no groups, so the link is offered.
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' Contains keeps an already linked group from being offered again.
                        If Not ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList.Contains(oActApp.ApplicationState.CurrentGroup) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' With no current group, or a gate that failed, the generic caption is shown.
            If String.IsNullOrEmpty(strGroup) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, strGroup)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled

            ' Refreshes the menu through the reflective ItemsChanged call once both caption and
            ' enabled state are final.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Click counterpart of the note group popup. After a Yes answer it merges the current group
    ''' into the note's groups and saves the note.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                    ' The question names a note and the current group's Name.
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Note, oActApp.ApplicationState.CurrentGroup.Name)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup)
                    If result = MsgBoxResult.Yes Then
                        Dim oForm As New StatusForm1
                        oForm.lblTitle.Text = "ACTPlus"
                        oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                        oForm.lblInfo2.Text = String.Empty
                        oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' Loading the existing GroupList first means the add keeps the groups
                        ' already linked to the note.
                        Dim oGroupList As Entity.ActGroupList = New ActGroupList(oActApp)
                        oGroupList.loadByGroupList(ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList)
                        Call oGroupList.addGroup(oForm, oActApp.ApplicationState.CurrentGroup)

                        ' The list is written back before Update so that the note is updated with
                        ' the new group included.
                        ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList = oGroupList.List
                        Call ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub
#End Region
#Region " Aktuelle Firma "


    ''' <summary>
    ''' Popup for linking the current company to one selected note. It follows the same tests as the
    ''' history company popup, applied to SelectedNotes(0).CompanyList.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strCompany As String = Nothing
            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                    'Eine Notiz ist selektiert, eine aktuelle Firma ist gesetzt
                    strCompany = oActApp.ApplicationState.CurrentCompany.Name
                    ' CompanyList Nothing means no company is linked yet, so the item is enabled.
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        'Aktuelle Firma ist noch nicht verknuepft
                        If Not ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList.Contains(oActApp.ApplicationState.CurrentCompany) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' The company's Name appears in the caption only when the gate passed and the name is
            ' not empty.
            If String.IsNullOrEmpty(strCompany) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, strCompany)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled

            ' Invoking ItemsChanged makes the menu reflect the new caption and enabled flag.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, adds the current company to the selected note's companies and calls
    ''' Update on the note.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                    ' The question is formatted with the word for note and the current company's
                    ' name.
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.Note, oActApp.ApplicationState.CurrentCompany.Name)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany)
                    If result = MsgBoxResult.Yes Then
                        Dim oForm As New StatusForm1
                        oForm.lblTitle.Text = "ACTPlus"
                        oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                        oForm.lblInfo2.Text = String.Empty
                        oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' The wrapper is seeded with the note's existing companies, so the link
                        ' adds to them.
                        Dim oCompList As Entity.ActCompanyList = New ActCompanyList(oActApp)
                        oCompList.loadByCompanyList(ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList)
                        Call oCompList.addCompany(oForm, oActApp.ApplicationState.CurrentCompany)
                        ' The merged list is assigned to the note before Update is called.
                        ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList = oCompList.List
                        Call ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#Region " Aktuelle Chance "
    ''' <summary>
    ''' Popup for linking the current opportunity to one selected note. It tests OpportunityList
    ''' Nothing or Contains, as in the other note popups.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strOpportunity As String = Nothing
            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    'Eine Notiz ist selektiert, eine aktuelle Chance ist gesetzt
                    strOpportunity = oActApp.ApplicationState.CurrentOpportunity.Name
                    ' With no OpportunityList, the note has no linked opportunities and linking is
                    ' offered.
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' If the opportunity is already linked, the item stays disabled.
                        If Not ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' With an empty or Nothing name, the generic caption without information is used.
            If String.IsNullOrEmpty(strOpportunity) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, strOpportunity)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled


            ' The reflective ItemsChanged call follows every change to caption and enabled state.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After a Yes answer, merges the current opportunity into the selected note's OpportunityList
    ''' and calls Update.
    ''' </summary>
    Public Sub TabNotes_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
        Try
            If ctxMenuItem.NotesStriker Is Nothing Then Exit Sub

            If ctxMenuItem.NotesStriker IsNot Nothing Then
                If ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    ' The question uses the word for note and the opportunity's Name.
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.Note, oActApp.ApplicationState.CurrentOpportunity.Name)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity)
                    If result = MsgBoxResult.Yes Then
                        Dim oForm As New StatusForm1
                        oForm.lblTitle.Text = "ACTPlus"
                        oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                        oForm.lblInfo2.Text = String.Empty
                        oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus
                        ' The wrapper is loaded from the note's current opportunities before
                        ' addOpportunity runs with the status form.
                        Dim oOpportList As Entity.ActOpportunityList = New ActOpportunityList(oActApp)
                        oOpportList.loadByOpportunityList(ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList)
                        Call oOpportList.addOpportunity(oForm, oActApp.ApplicationState.CurrentOpportunity)
                        ' The merged list is stored on the note before Update.
                        ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList = oOpportList.List
                        Call ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub
#End Region
#End Region
#End Region
#Region " Chance "
#Region " Verknuepfung "
#Region " Aktueller Kontakt "

    ''' <summary>
    ''' Popup for the opportunity tab. The selection here is an array, so the test uses Length, and
    ''' the handler takes the ActContextMenuItem reached through the eintragen import alias.
    ''' </summary>
    Private Sub TabOpportunity_LinkToCurrentContact_Popup(ByVal ctxMenuItem As eintragen.ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strContact As String = Nothing
            If ctxMenuItem.OpportunityStriker IsNot Nothing Then
                ' Only a single selected opportunity with a current contact passes the gate; the
                ' caption uses the contact's FullName.
                If ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                    'Eine Chance ist selektiert, ein aktueller Kontakt ist gesetzt
                    strContact = oActApp.ApplicationState.CurrentContact.FullName
                    ' An opportunity has no ContactList property here, so its linked contacts are
                    ' fetched through GetContacts(Nothing). A result of Nothing is treated as no
                    ' contacts.
                    Dim oContList As Act.Framework.Contacts.ContactList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(Nothing)
                    If oContList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' The item is enabled only if the current contact is not among the
                        ' contacts returned for this opportunity.
                        If Not oContList.Contains(oActApp.ApplicationState.CurrentContact) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' The caption includes the contact name only when the gate passed and the name is not
            ' empty.
            If String.IsNullOrEmpty(strContact) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, strContact)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled

            ' Notifies the menu through reflection after the caption and the enabled flag are set.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Click for linking the current contact to the selected opportunity. Unlike the note and
    ''' history handlers, it uses no status form and no list wrapper.
    ''' </summary>
    Private Sub TabOpportunity_LinkToCurrentContact_Click(ByVal ctxMenuItem As eintragen.ActContextMenuItem)
        Try
            If ctxMenuItem.OpportunityStriker Is Nothing Then Exit Sub

            If ctxMenuItem.OpportunityStriker IsNot Nothing Then
                If ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                    ' ResSybeVel.Opportunity is the first format argument, so the question names
                    ' an opportunity.
                    Dim strMessage As String = String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Opportunity, oActApp.ApplicationState.CurrentContact.FullName)
                    Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact)
                    If result = MsgBoxResult.Yes Then
                        ' UpdateContacts receives an array with one Guid, the current contact's
                        ' ID, and Nothing as its second argument. No separate Update call follows
                        ' here.
                        ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).UpdateContacts(New Guid() {oActApp.ApplicationState.CurrentContact.ID}, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

    End Sub

#End Region
#Region " Aktuelle Gruppe "
    ''' <summary>
    ''' Popup for linking the current group to one selected opportunity. Linked groups come from
    ''' GetGroups(Nothing), since the opportunity offers no GroupList property here.
    ''' </summary>
    Private Sub TabOpportunity_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As eintragen.ActContextMenuItem)
        Try
            If ctxMenuItem.MenuItem Is Nothing Then
                'MenuItem wurde nicht übergeben, keine Funkitonalität darstellen
                Exit Sub
            End If

            Dim bolNewEnabled As Boolean = False
            Dim strGroup As String = Nothing
            If ctxMenuItem.OpportunityStriker IsNot Nothing Then
                If ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                    'Eine Chance ist selektiert, eine aktuelle Gruppe ist gesetzt
                    strGroup = oActApp.ApplicationState.CurrentGroup.Name
                    ' A GroupList of Nothing from GetGroups is treated as no linked groups, so the
                    ' item is enabled.
                    Dim oGroupList As Act.Framework.Groups.GroupList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(Nothing)
                    If oGroupList Is Nothing Then
                        bolNewEnabled = True
                    Else
                        ' The item is enabled only when the current group is not yet among the
                        ' opportunity's groups.
                        If Not oGroupList.Contains(oActApp.ApplicationState.CurrentGroup) Then
                            bolNewEnabled = True
                        End If
                    End If
                End If
            End If

            ' The caption carries the group's Name only when the gate passed and the name is not
            ' empty.
            If String.IsNullOrEmpty(strGroup) Then
                ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
            Else
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, strGroup)
            End If

            ctxMenuItem.MenuItem.Enabled = bolNewEnabled

            ' The reflective ItemsChanged call refreshes the menu with the final caption and
            ' enabled state.
            Call Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#End Region
#End Region
#End Region
End Class
End Namespace
