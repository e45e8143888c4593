' Context-menu handlers for the History, Notes, Opportunity and Activities tabs that let the user
' jump from one selected record to its related groups, companies, opportunities or contacts. Each
' *_Popup handler takes an ActContextMenuItem, counts the related records of the single selected
' item, writes that count into the menu text through a ResACTPlus format string, and enables the
' item only when the count is above zero. The matching *_Click handler repeats the same
' single-selection checks, gets the related list, and passes it with oActApp to one of the
' ActGlobal show methods. History and Notes read lists already held on the selected item,
' Opportunity calls GetContacts, GetGroups or GetCompanies on it, and Activities gets its
' selection by invoking GetSelectedActivities by name on the tab page object. Every handler
' catches any exception and passes it to ErrorMsgBox.
Imports DalraRel.NetScript.VBNetEngine
Imports DalraRel.NetScript.VBNetEditor

Imports Act.Framework
Imports Act.Shared
Imports Act.Shared.Utilities

Imports DalraRel.SybeVel6.Plugin.MenuItems


Namespace ActPlus

    Partial Public Class ActPlusClass : Implements IPlugin, IHasErrorManager


#Region " Properties "

        '----------

        '----------

#End Region


#Region " Call Methods for Group, Company and Opportunity "

        ''' <summary>
        ''' Sets the text and enabled state of the History tab's group entry. The item is enabled
        ''' only when exactly one history is selected and its GroupList holds at least one group; in
        ''' every other case the label carries 0 and the item is disabled. For example, one selected
        ''' history with 2 groups gives groupCount 2 and an enabled item, while two selected
        ''' histories give 0 and a disabled item.
        ''' </summary>
        Public Sub TabHistory_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                ' Without a MenuItem there is nothing to label or enable, so the handler leaves
                ' before reading the selection.
                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                ' Defaults that stay in force whenever the selection test below fails: disabled,
                ' with a count of 0.
                Dim isEnabled As Boolean = False
                Dim groupCount As Integer = 0

                ' AndAlso short-circuits from left to right, so the null check guards Count() and
                ' the single-selection test guards the access at index 0; reordering these
                ' conditions could raise an exception that would end in ErrorMsgBox.
                If (Not ctxMenuItem.HistoryStriker Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories.Count() = 1 AndAlso _
                    Not ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList Is Nothing) Then

                    groupCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList.Count

                    If (groupCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ' String.Format inserts groupCount into the resource format string, and the text
                ' is set on every path, including the 0 case.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, groupCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ' Any failure while reading the selection or setting the menu is shown through
                ' ErrorMsgBox, so no exception leaves the handler.
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the groups linked to the one selected history. The popup's checks are applied
        ''' again here, so a click with no HistoryStriker, several selected histories, a missing
        ''' GroupList or an empty one does nothing.
        ''' </summary>
        Public Sub TabHistory_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.HistoryStriker Is Nothing) Then Return

                If (Not ctxMenuItem.HistoryStriker Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories.Count() = 1 AndAlso _
                    Not ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList.Count() > 0) Then

                    Dim grpList As Act.Framework.Groups.GroupList = ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList

                    ' The GroupList read from the history is passed unchanged, with the
                    ' application object oActApp, to ActGlobal.showGroupList.
                    ActGlobal.showGroupList(oActApp, grpList)

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Same pattern as the History group entry, but it counts the CompanyList of the single
        ''' selected history. For example, one history with 1 company gives an enabled item with 1
        ''' in its text.
        ''' </summary>
        Public Sub TabHistory_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim companyCount As Integer = 0

                If (Not ctxMenuItem.HistoryStriker Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories.Count() = 1 AndAlso _
                    Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing) Then

                    companyCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Count

                    If (companyCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ' GotoCompanyWithNum gets the company count, which is 0 when the selection is not
                ' a single history with a CompanyList.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, companyCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the companies of the one selected history. It does nothing unless exactly one
        ''' history is selected and its CompanyList is present and non-empty.
        ''' </summary>
        Public Sub TabHistory_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.HistoryStriker Is Nothing) Then Return

                If (Not ctxMenuItem.HistoryStriker Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories.Count() = 1 AndAlso _
                    Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Count() > 0) Then

                    Dim cmpList As Act.Framework.Companies.CompanyList = ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList

                    ' The history's own CompanyList is what ActGlobal.showCompanyList receives.
                    ActGlobal.showCompanyList(oActApp, cmpList)

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Counts the OpportunityList of the single selected history and enables the entry only
        ''' when that count is above 0.
        ''' </summary>
        Public Sub TabHistory_GotoOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim opportunityCount As Integer = 0

                If (Not ctxMenuItem.HistoryStriker Is Nothing AndAlso _
                    ctxMenuItem.HistoryStriker.SelectedHistories.Count() = 1 AndAlso _
                    Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing) Then

                    opportunityCount = ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Count
                    If (opportunityCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ' The count placed into GotoOpportunityWithNum is 0 when the list is missing or
                ' the selection is not exactly one history.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, opportunityCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the opportunities of the one selected history. It uses the same guards as the
        ''' other History click handlers: the click is ignored unless there is one selection with a
        ''' non-empty OpportunityList.
        ''' </summary>
        Public Sub TabHistory_GotoOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                Try

                    If (ctxMenuItem.HistoryStriker Is Nothing) Then Return

                    If (Not ctxMenuItem.HistoryStriker Is Nothing AndAlso _
                        ctxMenuItem.HistoryStriker.SelectedHistories.Count() = 1 AndAlso _
                        Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing AndAlso _
                        ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Count() > 0) Then

                        Dim oppList As Act.Framework.Opportunities.OpportunityList = ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList

                        ' The OpportunityList is taken straight from the selected history and
                        ' passed to ActGlobal.showOpportunityList.
                        ActGlobal.showOpportunityList(oActApp, oppList)

                    End If

                Catch ex As System.Exception
                    ErrorMsgBox(ex)
                End Try

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Notes-tab version of the contact entry. It reads NotesStriker and SelectedNotes instead
        ''' of the history selection, and it is enabled only for exactly one selected note with a
        ''' non-empty ContactList.
        ''' </summary>
        Public Sub TabNotes_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim contactCount As Integer = 0

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList Is Nothing) Then

                    ' The note's ContactList is counted as held on the note; no query is made
                    ' here.
                    contactCount = ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList.Count

                    If (contactCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ' GotoContactWithNum gets contactCount, 0 unless the single-note test passed.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, contactCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the contacts of the one selected note, using the note's own ContactList. Any other
        ''' selection state leaves the click without effect.
        ''' </summary>
        Public Sub TabNotes_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.NotesStriker Is Nothing) Then Return

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList.Count() > 0) Then

                    Dim ctcList As Act.Framework.Contacts.ContactList = ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList

                    ' The list comes from the note unchanged; no sort criteria are applied on this
                    ' path.
                    ActGlobal.showContactList(oActApp, ctcList)

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Counts the GroupList of the single selected note. Zero groups, a missing list or a
        ''' selection other than one note leaves the entry disabled with 0.
        ''' </summary>
        Public Sub TabNotes_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim groupCount As Integer = 0

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList Is Nothing) Then

                    groupCount = ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList.Count

                    If (groupCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, groupCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the groups of the one selected note once the same guards as the popup pass.
        ''' </summary>
        Public Sub TabNotes_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.NotesStriker Is Nothing) Then Return

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList.Count() > 0) Then

                    Dim grpList As Act.Framework.Groups.GroupList = ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList

                    ActGlobal.showGroupList(oActApp, grpList)

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Counts the CompanyList of the single selected note to label and enable the company
        ''' entry.
        ''' </summary>
        Public Sub TabNotes_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim companyCount As Integer = 0

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList Is Nothing) Then

                    companyCount = ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList.Count

                    If (companyCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ' The label always receives a number, 0 when the guard fails.
                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, companyCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the companies of the one selected note once the note's CompanyList is present and
        ''' non-empty.
        ''' </summary>
        Public Sub TabNotes_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.NotesStriker Is Nothing) Then Return

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList.Count() > 0) Then

                    Dim cmpList As Act.Framework.Companies.CompanyList = ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList

                    ActGlobal.showCompanyList(oActApp, cmpList)

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Counts the OpportunityList of the single selected note. For example, one note with 3
        ''' opportunities gives 3 in the label and an enabled item.
        ''' </summary>
        Public Sub TabNotes_GotoOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim opportunityCount As Integer = 0

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList Is Nothing) Then

                    opportunityCount = ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList.Count
                    If (opportunityCount > 0) Then
                        isEnabled = True
                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoOpportunityWithNum, opportunityCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the opportunities of the one selected note once the same guards as the popup pass.
        ''' </summary>
        Public Sub TabNotes_GotoOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.NotesStriker Is Nothing) Then Return

                If (Not ctxMenuItem.NotesStriker Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes.Count() = 1 AndAlso _
                    Not ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList Is Nothing AndAlso _
                    ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList.Count() > 0) Then

                    Dim oppList As Act.Framework.Opportunities.OpportunityList = ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList

                    ActGlobal.showOpportunityList(oActApp, oppList)

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' For the Opportunity tab the related records are not read as a stored list. GetContacts
        ''' is called on the single selected opportunity, and SelectedOpportunities is tested with
        ''' Length because it is an array here. The popup only needs the count, so Nothing is passed
        ''' as the argument.
        ''' </summary>
        Private Sub TabOpportunity_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim contactCount As Integer = 0

                If (Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then

                    Dim ctcList As Act.Framework.Contacts.ContactList = _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(Nothing)

                    ' A Nothing result from GetContacts is handled like an empty list: the count
                    ' stays 0 and the entry stays disabled.
                    If (Not ctcList Is Nothing) Then

                        contactCount = ctcList.Count
                        If (contactCount > 0) Then
                            isEnabled = True
                        End If

                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, contactCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the contacts of the one selected opportunity. It calls GetContacts again at click
        ''' time instead of reusing anything from the popup, so the list reflects the opportunity as
        ''' it stands when clicked.
        ''' </summary>
        Private Sub TabOpportunity_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.OpportunityStriker Is Nothing) Then Return

                If (Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then

                    Dim ctcList As Act.Framework.Contacts.ContactList
                    ' When the application has a current contact list, its SortCriteria is passed
                    ' to GetContacts; otherwise Nothing is passed, as in the popup.
                    If Not oActApp.ApplicationState.CurrentContactList Is Nothing Then
                        ctcList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(oActApp.ApplicationState.CurrentContactList.SortCriteria)
                    Else
                        ctcList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetContacts(Nothing)
                    End If

                    ' Only a non-empty list is shown; a Nothing result or zero contacts ends the
                    ' click with no effect.
                    If (Not ctcList Is Nothing AndAlso _
                        ctcList.Count() > 0) Then

                        ActGlobal.showContactList(oActApp, ctcList)

                    End If

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Counts the groups of the single selected opportunity through GetGroups(Nothing), with
        ''' the same enable rule as the other popups.
        ''' </summary>
        Private Sub TabOpportunity_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim groupCount As Integer = 0

                If (Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then

                    Dim grpList As Act.Framework.Groups.GroupList = _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(Nothing)

                    ' GetGroups returning Nothing leaves groupCount at 0.
                    If (Not grpList Is Nothing) Then

                        groupCount = grpList.Count
                        If (groupCount > 0) Then
                            isEnabled = True
                        End If

                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, groupCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the groups of the one selected opportunity, asking GetGroups again at click time.
        ''' </summary>
        Private Sub TabOpportunity_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.OpportunityStriker Is Nothing) Then Return

                If (Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then

                    Dim grpList As Act.Framework.Groups.GroupList
                    ' The SortCriteria of the application's current group list is used when that
                    ' list exists; otherwise the call passes Nothing.
                    If Not oActApp.ApplicationState.CurrentGroupList Is Nothing Then
                        grpList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(oActApp.ApplicationState.CurrentGroupList.SortCriteria)
                    Else
                        grpList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetGroups(Nothing)
                    End If

                    ' Nothing or an empty group list means nothing is shown.
                    If (Not grpList Is Nothing AndAlso _
                        grpList.Count() > 0) Then

                        ActGlobal.showGroupList(oActApp, grpList)

                    End If

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Counts the companies of the single selected opportunity through GetCompanies(Nothing).
        ''' The entry is enabled only when at least one company comes back.
        ''' </summary>
        Private Sub TabOpportunity_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim isEnabled As Boolean = False
                Dim companyCount As Integer = 0

                If (Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then

                    Dim cmpList As Act.Framework.Companies.CompanyList = _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(Nothing)

                    If (Not cmpList Is Nothing) Then

                        companyCount = cmpList.Count
                        If (companyCount > 0) Then
                            isEnabled = True
                        End If

                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, companyCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the companies of the one selected opportunity, fetched again at click time.
        ''' </summary>
        Private Sub TabOpportunity_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.OpportunityStriker Is Nothing) Then Return

                If (Not ctxMenuItem.OpportunityStriker Is Nothing AndAlso _
                    ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then

                    Dim cmpList As Act.Framework.Companies.CompanyList
                    ' The current company list's SortCriteria is passed when there is one, so the
                    ' request uses the same criteria as that list; without one, Nothing is passed.
                    If Not oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
                        cmpList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
                    Else
                        cmpList = ctxMenuItem.OpportunityStriker.SelectedOpportunities(0).GetCompanies(Nothing)
                    End If

                    ' A missing or empty result leaves the click without effect.
                    If (Not cmpList Is Nothing AndAlso _
                        cmpList.Count() > 0) Then

                        ActGlobal.showCompanyList(oActApp, cmpList)

                    End If

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' For the Activities tab the tab page is held as Object, and its selection is read by
        ''' invoking GetSelectedActivities by name through Reflect.InvokeMethod. TryCast turns any
        ''' result that is not an Activity array into Nothing, which leaves the count at 0 and the
        ''' entry disabled.
        ''' </summary>
        Public Sub TabActivities_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim oTabView As Object
                Dim isEnabled As Boolean = False
                Dim contactCount As Integer = 0

                oTabView = ctxMenuItem.TabPage
                If (Not oTabView Is Nothing) Then

                    Dim actArr As Act.Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabView, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                    ' The tests run in this order: the array, exactly one element, that element,
                    ' then its ActivityContacts. Each later test relies on the earlier ones
                    ' through AndAlso.
                    If (Not actArr Is Nothing AndAlso _
                        actArr.Length() = 1 AndAlso _
                        Not actArr(0) Is Nothing AndAlso _
                        Not actArr(0).ActivityContacts Is Nothing) Then

                        ' The popup counts ActivityContacts directly. For example, an activity
                        ' with 4 attached contacts gives 4 in the label.
                        contactCount = actArr(0).ActivityContacts.Count
                        If (contactCount > 0) Then
                            isEnabled = True
                        End If

                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, contactCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the contacts of the one selected activity. There is no MenuItem check because this
        ''' handler never touches the menu item. It reads the selection again by reflection, exactly
        ''' as the popup does.
        ''' </summary>
        Public Sub TabActivities_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                Dim oTabView As Object
                Dim contactCount As Integer = 0

                oTabView = ctxMenuItem.TabPage
                If (Not oTabView Is Nothing) Then

                    Dim actArr As Act.Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabView, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                    If (Not actArr Is Nothing AndAlso _
                        actArr.Length() = 1 AndAlso _
                        Not actArr(0) Is Nothing AndAlso _
                        Not actArr(0).ActivityContacts Is Nothing) Then

                        ' The ActivityContacts count only decides whether to go on; the list that
                        ' is shown is built separately below.
                        contactCount = actArr(0).ActivityContacts.Count
                        If (contactCount > 0) Then

                            Dim ctcList As Act.Framework.Contacts.ContactList
                            If Not oActApp.ApplicationState.CurrentContactList Is Nothing Then
                                ' ActivityContactArrayAsContactList builds the list from the whole
                                ' activity array, which at this point holds the single checked
                                ' activity. It uses the current contact list's SortCriteria when
                                ' one exists, otherwise Nothing.
                                ctcList = oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(actArr, oActApp.ApplicationState.CurrentContactList.SortCriteria)
                            Else
                                ctcList = oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(actArr, Nothing)
                            End If
                            ActGlobal.showContactList(oActApp, ctcList)

                        End If

                    End If

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Group entry for the Activities tab. Unlike contacts, groups are fetched by calling
        ''' GetGroups() on the single selected activity, and the resulting list is counted.
        ''' </summary>
        Public Sub TabActivities_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                If (ctxMenuItem.MenuItem Is Nothing) Then Return

                Dim oTabView As Object
                Dim isEnabled As Boolean = False
                Dim groupCount As Integer = 0

                oTabView = ctxMenuItem.TabPage
                If (Not oTabView Is Nothing) Then

                    Dim actArr As Act.Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabView, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                    If (Not actArr Is Nothing AndAlso _
                        actArr.Length() = 1 AndAlso _
                        Not actArr(0) Is Nothing) Then

                        ' GetGroups takes no sort argument here, unlike the Opportunity calls.
                        Dim grpList As Act.Framework.Groups.GroupList = actArr(0).GetGroups()

                        If (Not grpList Is Nothing) Then
                            groupCount = grpList.Count
                            If (groupCount > 0) Then
                                isEnabled = True
                            End If
                        End If

                    End If

                End If

                ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, groupCount)
                ctxMenuItem.MenuItem.Enabled = isEnabled

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub


        ''' <summary>
        ''' Opens the groups of the one selected activity. It reads the selection by reflection and
        ''' calls GetGroups the same way as the popup, so the list shown matches the count the popup
        ''' displayed for that selection.
        ''' </summary>
        Public Sub TabActivities_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)

            Try

                Dim oTabView As Object
                Dim groupCount As Integer = 0

                oTabView = ctxMenuItem.TabPage
                If (Not oTabView Is Nothing) Then

                    Dim actArr As Act.Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabView, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                    If (Not actArr Is Nothing AndAlso _
                        actArr.Length() = 1 AndAlso _
                        Not actArr(0) Is Nothing) Then

                        Dim grpList As Act.Framework.Groups.GroupList = actArr(0).GetGroups()

                        If (Not grpList Is Nothing) Then
                            groupCount = grpList.Count
                            If (groupCount > 0) Then
                                ' Only a non-empty list reaches ActGlobal.showGroupList; a Nothing
                                ' or empty result ends the click silently.
                                ActGlobal.showGroupList(oActApp, grpList)
                            End If
                        End If

                    End If

                End If

            Catch ex As System.Exception
                ErrorMsgBox(ex)
            End Try

        End Sub

#End Region


    End Class

End Namespace
