' Adds menu and context-menu handlers to the plugin class that turn a selection in the host
' application's views into a new list. The two main-menu handlers check which view is active. In a
' group or company list, one replaces the current list with the records that are not selected, and
' the other gathers the contacts of the selected records and opens them in the contact list view.
' The context-menu handlers come in Popup/Click pairs for the opportunity list view and the task
' view. Popup writes a related-record count into the item's caption and enables it only for a
' count above zero; Click repeats the same lookup and opens the related contacts, groups or
' companies. Each handler catches its own exceptions and shows them in a message box, so no
' exception leaves the handler.
#Region "Imports"

Imports Act.Framework
Imports Act.Shared.Config
Imports Act.UI
Imports Act.UI.Widgets
Imports Act.Shared.Diagnostics
Imports Act.Shared.Utilities
Imports Act.Shared.Collections
Imports Act.Framework.Contacts
Imports Act.Framework.Opportunities
Imports Act.Framework.Companies
Imports Act.Framework.Addresses
Imports Act.Framework.Activities
Imports Act.Framework.Groups
Imports Act.Framework.Authorization
Imports Act.Framework.Recurrence
Imports Act.Framework.Filters
Imports Act.Framework.Lookups
Imports Act.UI.Controls
Imports Act.UI.Dialogs
Imports Act.UI.ActivityViews
Imports Act.UI.OpportunityView
Imports Act.Framework.Forms
Imports Act.UI.Forms
Imports Act.UI.Calendar
Imports System.Xml.Serialization

Imports DalraRel.SybeVel5
Imports DalraRel.SybeVel5.Base
Imports DalraRel.SybeVel5.Plugin.SearchCriteria
Imports Act.Framework.Webs
Imports Act.Shared
Imports DalraRel.SybeVel5.Plugin.ActObjectives
Imports DalraRel.SybeVel5.Plugin.Classes
Imports DalraRel.Classes.Cryptography
Imports System.Web
Imports DalraRel.SybeVel5.Plugin.InfoMessage
Imports DalraRel.SybeVel5.Plugin.Dialogs
Imports System.IO.Path
Imports DalraRel.SybeVel5.Plugin.SuperDoc
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.TextBoxBuilder
Imports DalraRel.SybeVel5.Plugin.Commands
Imports DalraRel.SybeVel5.Plugin.QuickSearch
Imports DalraRel.SybeVel5.Plugin.SearchForms
Imports DalraRel.SybeVel5.Plugin.UserNotesHtml

Imports DalraRel.SybeVel5.Plugin.Windows
Imports DalraRel.SybeVel5.Plugin.Entity
Imports DalraRel.Enumerations

#Region ".NET Reflection/Type Library (COM) Imports"

Imports MSReg4Lib
Imports DalraRel.SybeVel5.Plugin.Grids
Imports Act.Framework.Security
Imports Act.UI.Activities.WorkflowActivityView
Imports Act.Framework.Activities.Workflow
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports DalraRel.SybeVel5.Plugin.Repository
Imports DalraRel.SybeVel5.Tools.Repository
Imports Act.UI.OpportunityView.OpportunityDetailView
Imports GC = System.GC
Imports TC = System.Timers
Imports System.Web.UI
Imports Act.UI.Resources
Imports ToolStripManager = System.Windows.Forms.ToolStripManager
Imports ToolStripMenuItem = System.Windows.Forms.ToolStripMenuItem
Imports DalraRel.SybeVel5.Tools.Repository.EMail

#End Region
#End Region



Namespace ActPlus

Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager

#Region "Declarations"

#End Region


#Region "Search for not selected (new)"

#Region "Search for not selected - Main Group Entry point (New)"

  ''' <summary>
  ''' Handles the "search not selected" command: in the group or company list view it builds the
  ''' records of the current list that are not selected and makes that the new current list. A load
  ''' error on either input ends the handler with a message, so the current list is replaced only
  ''' after both inputs loaded without error.
  ''' </summary>
  Private Sub mnuSearchNotSelected_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

    Try

      ' The active view decides which record type is processed; only the group and company list
      ' branches change anything.
      Select Case ActGlobal.getCurrentActView(Me.oActApp)
        Case ActGlobal.ActView.GroupListView
          ' Special non-selected search for Group

          Dim statform As StatusForm1
          statform = New StatusForm1
          statform.lblTitle.Text = "ACTPlus"
          statform.lblInfo1.Text = "Suche nicht ausgewählte Gruppen..."
          statform.lblInfo2.Text = String.Empty
          statform.picIcon.Image = ResACTPlus.Logo32_ACTPlus

          ' The whole group list currently held by the application is the base set that the
          ' selection is taken out of.
          Dim oCurrentGroupList As ActGroupList
          oCurrentGroupList = New ActGroupList(Me.oActApp)
          oCurrentGroupList.loadCurrentGroupList()
          ' The message is shown and ClearError resets the error state; returning here leaves the
          ' application's current group list as it was.
          If oCurrentGroupList.ErrorManager.HasAnError Then
            MsgBox("Fehler beim Laden der aktuellen Gruppenliste." & vbNewLine & vbNewLine & oCurrentGroupList.ErrorManager.ErrorMessage)
            oCurrentGroupList.ErrorManager.ClearError()
            Exit Sub
          End If

          'Get the selected groups
          Dim oSelectedGroups As ActGroupList
          ' The selected groups are the second input to loadInvert, next to the full current list.
          oSelectedGroups = New ActGroupList(Me.oActApp)
          oSelectedGroups.loadSelectedGroups()
          If oSelectedGroups.ErrorManager.HasAnError Then
            MsgBox(oSelectedGroups.ErrorManager.ErrorMessage)
            oSelectedGroups.ErrorManager.ClearError()
            Exit Sub
          End If

          Dim oNewList As ActGroupList
          oNewList = New ActGroupList(Me.oActApp)
          ' loadInvert fills oNewList from the status window, the current list and the selection.
          ' CurrentGroupList is replaced only when it returns True and no error was recorded, so a
          ' failed or aborted run keeps the previous list on screen.
          If oNewList.loadInvert(statform, oCurrentGroupList, oSelectedGroups) Then
            If Not oNewList.ErrorManager.HasAnError Then
              Me.oActApp.ApplicationState.CurrentGroupList = oNewList.List
            End If
          End If
          ' Checked apart from the return value, so an error is reported even when loadInvert
          ' returned False.
          If oNewList.ErrorManager.HasAnError Then
            MsgBox("Fehler beim Suchen der nicht ausgewählten Gruppen." & vbNewLine & vbNewLine & oNewList.ErrorManager.ErrorMessage)
            oNewList.ErrorManager.ClearError()
          End If


          Exit Select
        ' Same steps as the group branch, applied to companies: load the current company list,
        ' load the selection, invert, then replace CurrentCompanyList.
        Case ActGlobal.ActView.CompanyListView
          ' Special non-selected search for Companies

          Dim statform As StatusForm1
          statform = New StatusForm1
          statform.lblTitle.Text = "ACTPlus"
          statform.lblInfo1.Text = "Suche nicht ausgewählte Firmen..."
          statform.lblInfo2.Text = String.Empty
          statform.picIcon.Image = ResACTPlus.Logo32_ACTPlus

          Dim oCurrentCompanyList As ActCompanyList
          oCurrentCompanyList = New ActCompanyList(Me.oActApp)
          oCurrentCompanyList.loadCurrentCompanyList()
          ' A failure to load the shown company list stops the command before any selection is
          ' read.
          If oCurrentCompanyList.ErrorManager.HasAnError Then
            MsgBox("Fehler beim Laden der aktuellen Firmenliste." & vbNewLine & vbNewLine & oCurrentCompanyList.ErrorManager.ErrorMessage)
            oCurrentCompanyList.ErrorManager.ClearError()
            Exit Sub
          End If

          'Get the selected Companys
          Dim oSelectedCompanys As ActCompanyList
          oSelectedCompanys = New ActCompanyList(Me.oActApp)
          ' The selected companies are the set that loadInvert takes out of the current company
          ' list.
          oSelectedCompanys.loadSelectedCompanies()
          If oSelectedCompanys.ErrorManager.HasAnError Then
            MsgBox(oSelectedCompanys.ErrorManager.ErrorMessage)
            oSelectedCompanys.ErrorManager.ClearError()
            Exit Sub
          End If

          Dim oNewList As ActCompanyList
          oNewList = New ActCompanyList(Me.oActApp)
          ' As with groups, CurrentCompanyList changes only on a True result with no recorded
          ' error.
          If oNewList.loadInvert(statform, oCurrentCompanyList, oSelectedCompanys) Then
            If Not oNewList.ErrorManager.HasAnError Then
              Me.oActApp.ApplicationState.CurrentCompanyList = oNewList.List
            End If
          End If
          ' Reports any error from loadInvert, whatever it returned, then clears it.
          If oNewList.ErrorManager.HasAnError Then
            MsgBox("Fehler beim Suchen der nicht ausgewählten Firmen." & vbNewLine & vbNewLine & oNewList.ErrorManager.ErrorMessage)
            oNewList.ErrorManager.ClearError()
          End If
          Exit Select

        Case ActGlobal.ActView.CompanyDetailView
          ' Special non-selected search from a company detail window for related companies
          ' is not yet implemented


          Exit Select

        Case Else

      End Select

    Catch exp As Exception
      ' Any unexpected exception is shown with its full text, type and stack included, instead of
      ' leaving the event handler.
      MsgBox("Fehler in ActPlusClass.mnuSearchNotSelected_Clicked()" & vbNewLine & vbNewLine & exp.ToString)
    End Try

  End Sub

#End Region

#End Region

#Region "Search contacts for selected groups and companies"

  ''' <summary>
  ''' Handles the "search contacts" command: gathers the contacts linked to the selected groups or
  ''' companies and shows them in the contact list view. If getContacts returns Nothing, the view is
  ''' not switched and no list is loaded.
  ''' </summary>
  Private Sub mnuSearchContacts_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Try
      Select Case ActGlobal.getCurrentActView(Me.oActApp)

        Case ActGlobal.ActView.GroupListView
          ' StatusForm2 has a third info line; both extra lines are cleared before the form is
          ' passed to getContacts.
          Dim statform As StatusForm2
          statform = New StatusForm2
          statform.lblTitle.Text = "ACTPlus"
          statform.lblInfo1.Text = "Suche Kontakte zu ausgewählten Gruppen..."
          statform.lblInfo2.Text = String.Empty
          statform.lblInfo3.Text = String.Empty
          statform.picIcon.Image = ResACTPlus.Logo32_ACTPlus

          'Get the selected groups
          Dim oSelectedGroups As ActGroupList
          oSelectedGroups = New ActGroupList(Me.oActApp)
          ' Loads only the groups the user has selected in the group list view.
          oSelectedGroups.loadSelectedGroups()
          ' A load error is shown and the handler stops without switching views.
          If oSelectedGroups.ErrorManager.HasAnError Then
            MsgBox(oSelectedGroups.ErrorManager.ErrorMessage)
            oSelectedGroups.ErrorManager.ClearError()
            Exit Sub
          End If

          Dim resultList As ActContactList
          ' getContacts receives the status window and returns the combined contact list for the
          ' selected groups, or Nothing.
          resultList = oSelectedGroups.getContacts(statform)

          If Not resultList Is Nothing Then
            ' Reuses the sort criteria of the contact list the application already holds, so the
            ' results come in the same order as before. With no current list, or one without sort
            ' criteria, the overload without criteria is used.
            If Me.oActApp.ApplicationState.CurrentContactList Is Nothing OrElse Me.oActApp.ApplicationState.CurrentContactList.SortCriteria Is Nothing Then
              Me.oActApp.UILookupManager.LookupContacts(resultList.List)
            Else
              Me.oActApp.UILookupManager.LookupContacts(Me.oActApp.ApplicationState.CurrentContactList.SortCriteria, resultList.List)
            End If
            ' Switch to the contact list view once the lookup has loaded the found contacts.
            Me.oActApp.UIContactManager.ShowListView()
          End If

        ' Company branch: same flow as the group branch, using the companies selected in the
        ' company list view.
        Case ActGlobal.ActView.CompanyListView
          Dim statform As StatusForm2
          statform = New StatusForm2
          statform.lblTitle.Text = "ACTPlus"
          statform.lblInfo1.Text = "Suche Kontakte zu ausgewählten Firmen..."
          statform.lblInfo2.Text = String.Empty
          statform.lblInfo3.Text = String.Empty
          statform.picIcon.Image = ResACTPlus.Logo32_ACTPlus

          'Get the selected Companies
          Dim oSelectedCompanies As ActCompanyList
          oSelectedCompanies = New ActCompanyList(Me.oActApp)
          oSelectedCompanies.loadSelectedCompanies()
          ' As above, a failed load of the selection ends the handler with a message.
          If oSelectedCompanies.ErrorManager.HasAnError Then
            MsgBox(oSelectedCompanies.ErrorManager.ErrorMessage)
            oSelectedCompanies.ErrorManager.ClearError()
            Exit Sub
          End If

          Dim resultList As ActContactList
          ' Contacts belonging to the selected companies; a Nothing result leaves the current view
          ' unchanged.
          resultList = oSelectedCompanies.getContacts(statform)

          If Not resultList Is Nothing Then
            ' Sort criteria come from the current contact list, not from the company list, because
            ' the result is a contact list.
            If Me.oActApp.ApplicationState.CurrentContactList Is Nothing OrElse Me.oActApp.ApplicationState.CurrentContactList.SortCriteria Is Nothing Then
              Me.oActApp.UILookupManager.LookupContacts(resultList.List)
            Else
              Me.oActApp.UILookupManager.LookupContacts(Me.oActApp.ApplicationState.CurrentContactList.SortCriteria, resultList.List)
            End If
            Me.oActApp.UIContactManager.ShowListView()
          End If
        Case ActGlobal.ActView.CompanyDetailView
          ' Special non-selected search from a company detail window for related companies
          ' is not yet implemented


        Case Else


      End Select

    Catch exp As Exception
      ' Catches any exception from the lookups or view switch and shows its full text.
      MsgBox("Fehler in ActPlusClass.mnuSearchContacts_Clicked()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

#End Region


#Region "Goto Contact"

  ''' <summary>
  ''' Prepares the "go to contact" item of the opportunity list context menu: the caption shows how
  ''' many contacts the selected opportunity has, and the item is enabled only when that count is
  ''' above zero. Example: one opportunity with 3 contacts gives a caption with 3 and an enabled
  ''' item. Two selected opportunities fail the length check, so iNum stays 0 and the item reads 0
  ''' and is disabled.
  ''' </summary>
  Private Sub OpportunityList_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As OpportunityListView
    Dim selOpps As Act.Framework.Opportunities.Opportunity()
    Dim cntView As Act.Framework.Contacts.ContactList
    Dim bEnabled As Boolean = False
    Dim iNum As Integer = 0

    Try

      ' With no menu item there is nothing to update, so the handler leaves at once.
      If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

      ' TryCast gives Nothing when another kind of view is active, which leaves the count at 0.
      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), OpportunityListView)
      If oView IsNot Nothing Then
        ' SelectedOpportunities is read by name through the Reflect helper instead of a typed
        ' property. If the result is not an Opportunity array, TryCast gives Nothing and the item
        ' ends up disabled.
        selOpps = TryCast(Reflect.GetObject(oView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
        If selOpps IsNot Nothing Then
          If selOpps.Length = 1 Then
            ' Only the count is needed here, so no sort criteria are passed.
            cntView = selOpps(0).GetContacts(Nothing)
            If cntView IsNot Nothing Then
              iNum = cntView.Count
              If iNum > 0 Then bEnabled = True
            End If
          End If
        End If
      End If

      ' Caption and Enabled are written on every pass that gets this far, so a count left from an
      ' earlier opening of the menu is replaced.
      ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, iNum)
      ctxMenuItem.MenuItem.Enabled = bEnabled


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.OpportunityList_GotoContact_Popup()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Click counterpart of the popup above: repeats the single-selection checks, fetches the
  ''' opportunity's contacts and opens them with showContactList. An empty or Nothing result opens
  ''' nothing.
  ''' </summary>
  Private Sub OpportunityList_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As OpportunityListView
    Dim selOpps As Act.Framework.Opportunities.Opportunity()
    Dim cntView As Act.Framework.Contacts.ContactList

    Try

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), OpportunityListView)
      If oView IsNot Nothing Then
        selOpps = TryCast(Reflect.GetObject(oView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
        If selOpps IsNot Nothing Then
          If selOpps.Length = 1 Then
            ' The sort order follows the contact list the application currently holds, so the
            ' opened list is ordered like the one shown before. Without a current list, Nothing is
            ' passed as criteria.
            If Me.oActApp.ApplicationState.CurrentContactList IsNot Nothing Then
              cntView = selOpps(0).GetContacts(Me.oActApp.ApplicationState.CurrentContactList.SortCriteria)
            Else
              cntView = selOpps(0).GetContacts(Nothing)
            End If
            If cntView IsNot Nothing Then
              If cntView.Count > 0 Then
                ' Opened only for a non-empty result, matching the popup, which disables the item
                ' at a count of 0.
                ActGlobal.showContactList(oActApp, cntView)
              End If
            End If
          End If
        End If
      End If

    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.OpportunityList_GotoContact_Click()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

#End Region

#Region "Goto Groups related to opportunity"

  ''' <summary>
  ''' Prepares the "go to group" item for the opportunity list: caption with the number of groups
  ''' linked to the single selected opportunity, enabled only above zero. Multiple or no selected
  ''' opportunities give 0 and a disabled item.
  ''' </summary>
  Private Sub OpportunityList_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As OpportunityListView
    Dim selOpps As Act.Framework.Opportunities.Opportunity()
    Dim cntView As Act.Framework.Groups.GroupList
    Dim bEnabled As Boolean = False
    Dim iNum As Integer = 0

    Try

      ' Nothing to update without a menu item.
      If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), OpportunityListView)
      If oView IsNot Nothing Then
        selOpps = TryCast(Reflect.GetObject(oView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
        If selOpps IsNot Nothing Then
          If selOpps.Length = 1 Then
            ' Groups are counted without sort criteria, since only Count is read.
            cntView = selOpps(0).GetGroups(Nothing)
            If cntView IsNot Nothing Then
              iNum = cntView.Count
              If iNum > 0 Then bEnabled = True
            End If
          End If
        End If
      End If

      ' The group caption resource gets iNum as its format argument, so 0 is shown whenever a
      ' check above fails.
      ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, iNum)
      ctxMenuItem.MenuItem.Enabled = bEnabled


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.OpportunityList_GotoGroup_Popup()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Opens the groups linked to the single selected opportunity, ordered like the application's
  ''' current group list when one exists.
  ''' </summary>
  Private Sub OpportunityList_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As OpportunityListView
    Dim selOpps As Act.Framework.Opportunities.Opportunity()
    Dim cntView As Act.Framework.Groups.GroupList

    Try

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), OpportunityListView)
      If oView IsNot Nothing Then
        selOpps = TryCast(Reflect.GetObject(oView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
        If selOpps IsNot Nothing Then
          If selOpps.Length = 1 Then
            ' Groups take the current group list's sort criteria, not the contact list's.
            If Me.oActApp.ApplicationState.CurrentGroupList IsNot Nothing Then
              cntView = selOpps(0).GetGroups(Me.oActApp.ApplicationState.CurrentGroupList.SortCriteria)
            Else
              cntView = selOpps(0).GetGroups(Nothing)
            End If
            If cntView IsNot Nothing Then
              If cntView.Count > 0 Then
                ' showGroupList runs only for a non-empty result.
                ActGlobal.showGroupList(oActApp, cntView)
              End If
            End If
          End If
        End If
      End If

    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.OpportunityList_GotoGroup_Click()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

#End Region

#Region "Goto Companies related to opportunity"

  ''' <summary>
  ''' Prepares the "go to company" item for the opportunity list, counting the companies linked to
  ''' the single selected opportunity; enabled only when that count is above zero.
  ''' </summary>
  Private Sub OpportunityList_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As OpportunityListView
    Dim selOpps As Act.Framework.Opportunities.Opportunity()
    Dim cntView As Act.Framework.Companies.CompanyList
    Dim bEnabled As Boolean = False
    Dim iNum As Integer = 0

    Try

      ' Leave at once when there is no menu item to update.
      If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), OpportunityListView)
      If oView IsNot Nothing Then
        selOpps = TryCast(Reflect.GetObject(oView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
        If selOpps IsNot Nothing Then
          If selOpps.Length = 1 Then
            ' Counting needs no sort order, so Nothing is passed.
            cntView = selOpps(0).GetCompanies(Nothing)
            If cntView IsNot Nothing Then
              iNum = cntView.Count
              If iNum > 0 Then bEnabled = True
            End If
          End If
        End If
      End If

      ' Caption is built from the company resource text with the count; 0 with a disabled item
      ' when no single opportunity is selected.
      ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, iNum)
      ctxMenuItem.MenuItem.Enabled = bEnabled


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.OpportunityList_GotoCompany_Popup()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Opens the companies linked to the single selected opportunity in a company list.
  ''' </summary>
  Private Sub OpportunityList_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As OpportunityListView
    Dim selOpps As Act.Framework.Opportunities.Opportunity()
    Dim cntView As Act.Framework.Companies.CompanyList

    Try

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), OpportunityListView)
      If oView IsNot Nothing Then
        selOpps = TryCast(Reflect.GetObject(oView, "SelectedOpportunities", False), Act.Framework.Opportunities.Opportunity())
        If selOpps IsNot Nothing Then
          If selOpps.Length = 1 Then
            ' Uses the sort criteria of the current company list when the application holds one,
            ' otherwise Nothing.
            If Me.oActApp.ApplicationState.CurrentCompanyList IsNot Nothing Then
              cntView = selOpps(0).GetCompanies(Me.oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
            Else
              cntView = selOpps(0).GetCompanies(Nothing)
            End If
            If cntView IsNot Nothing Then
              If cntView.Count > 0 Then
                ' Only a non-empty company list is shown.
                ActGlobal.showCompanyList(oActApp, cntView)
              End If
            End If
          End If
        End If
      End If

    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.OpportunityList_GotoCompany_Click()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

#End Region

#Region "Goto related Contacts of Tasks"

  ''' <summary>
  ''' Task view variant of the contact item: the task view exposes SelectedActivities as a typed
  ''' property, so no reflection is needed. The count is the size of the activity's ActivityContacts
  ''' collection. Example: a task with 2 contacts gives a caption with 2 and an enabled item; a task
  ''' with none gives 0 and a disabled item.
  ''' </summary>
  Public Sub TaskView_GotoContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As TaskView
    Dim selActivities As Act.Framework.Activities.Activity()
    Dim bEnabled As Boolean = False
    Dim iNum As Integer = 0
    Dim oActivity As Act.Framework.Activities.Activity

    Try

      ' Nothing to update without a menu item.
      If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

      ' Any view other than the task view leaves the item at 0 and disabled.
      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
      If oView IsNot Nothing Then
        selActivities = oView.SelectedActivities
        If selActivities IsNot Nothing Then
          If selActivities.Length = 1 Then
            oActivity = selActivities(0)
            If oActivity IsNot Nothing Then
              ' A Nothing contact collection is treated like an empty one: count 0, item disabled.
              If oActivity.ActivityContacts IsNot Nothing Then
                iNum = oActivity.ActivityContacts.Count
                If iNum > 0 Then bEnabled = True
              End If
            End If
          End If
        End If
      End If

      ' Written on every pass that reaches this point, so the caption always matches the current
      ' selection.
      ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoContactWithNum, iNum)
      ctxMenuItem.MenuItem.Enabled = bEnabled


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.TaskView_GotoContact_Popup()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Opens the contacts of the single selected task. The count check only decides whether anything
  ''' is opened; the list itself is built from the selection array by the framework's activities
  ''' manager.
  ''' </summary>
  Public Sub TaskView_GotoContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As TaskView
    Dim selActivities As Act.Framework.Activities.Activity()
    Dim cntView As Act.Framework.Contacts.ContactList
    Dim iNum As Integer = 0
    Dim oActivity As Act.Framework.Activities.Activity

    Try

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
      If oView IsNot Nothing Then
        selActivities = oView.SelectedActivities
        If selActivities IsNot Nothing Then
          ' Exactly one selected task is required, the same rule the popup uses to enable the
          ' item.
          If selActivities.Length = 1 Then
            oActivity = selActivities(0)
            If oActivity IsNot Nothing Then
              If oActivity.ActivityContacts IsNot Nothing Then
                iNum = oActivity.ActivityContacts.Count
                If iNum > 0 Then
                  If Me.oActApp.ApplicationState.CurrentContactList IsNot Nothing Then
                    ' ActivityContactArrayAsContactList takes the whole selection array; the
                    ' length check above means it holds just one activity here. The current
                    ' contact list's sort criteria are passed when it exists.
                    cntView = Me.oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(selActivities, Me.oActApp.ApplicationState.CurrentContactList.SortCriteria)
                  Else
                    ' Without a current contact list, Nothing is passed as sort criteria.
                    cntView = Me.oActApp.ActFramework.Activities.ActivityContactArrayAsContactList(selActivities, Nothing)
                  End If
                  ActGlobal.showContactList(oActApp, cntView)
                End If
              End If
            End If
          End If
        End If
      End If

    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.TaskView_GotoContact_Click()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

#End Region

#Region "Goto Groups related to Task"

  ''' <summary>
  ''' Prepares the "go to group" item for the task view from the groups of the single selected task;
  ''' enabled only when at least one group is linked.
  ''' </summary>
  Public Sub TaskView_GotoGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As TaskView
    Dim selActivities As Act.Framework.Activities.Activity()
    Dim cntView As Act.Framework.Groups.GroupList
    Dim bEnabled As Boolean = False
    Dim iNum As Integer = 0
    Dim oActivity As Act.Framework.Activities.Activity

    Try

      ' Leave at once when the menu item is missing.
      If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
      If oView IsNot Nothing Then
        selActivities = oView.SelectedActivities
        If selActivities IsNot Nothing Then
          If selActivities.Length = 1 Then
            oActivity = selActivities(0)
            If oActivity IsNot Nothing Then
              ' GetGroups on the activity takes no sort criteria, unlike the opportunity calls.
              cntView = oActivity.GetGroups()
              If cntView IsNot Nothing Then
                iNum = cntView.Count
                If iNum > 0 Then bEnabled = True
              End If
            End If
          End If
        End If
      End If

      ' Caption with the group count; 0 and disabled when no single task is selected.
      ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoGroupWithNum, iNum)
      ctxMenuItem.MenuItem.Enabled = bEnabled


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.TaskView_GotoGroup_Popup()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Opens the groups of the single selected task. The same GetGroups call as in the popup is used,
  ''' so the opened list keeps the order that call returns and does not follow the current group
  ''' list.
  ''' </summary>
  Public Sub TaskView_GotoGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As TaskView
    Dim selActivities As Act.Framework.Activities.Activity()
    Dim cntView As Act.Framework.Groups.GroupList
    Dim iNum As Integer = 0
    Dim oActivity As Act.Framework.Activities.Activity

    Try

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
      If oView IsNot Nothing Then
        selActivities = oView.SelectedActivities
        If selActivities IsNot Nothing Then
          If selActivities.Length = 1 Then
            oActivity = selActivities(0)
            If oActivity IsNot Nothing Then
              cntView = oActivity.GetGroups()
              If cntView IsNot Nothing Then
                iNum = cntView.Count
                If iNum > 0 Then
                  ' Shown only when the task has at least one group.
                  ActGlobal.showGroupList(oActApp, cntView)
                End If
              End If
            End If
          End If
        End If
      End If


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.TaskView_GotoGroup_Click()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

#End Region

  ''' <summary>
  ''' Prepares the "go to company" item for the task view: counts the companies linked to the single
  ''' selected task and enables the item only above zero.
  ''' </summary>
  Public Sub TaskView_GotoCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As TaskView
    Dim selActivities As Act.Framework.Activities.Activity()
    Dim cntView As Act.Framework.Companies.CompanyList
    Dim bEnabled As Boolean = False
    Dim iNum As Integer = 0
    Dim oActivity As Act.Framework.Activities.Activity

    Try

      ' Nothing to update without a menu item.
      If ctxMenuItem.MenuItem Is Nothing Then Exit Sub

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
      If oView IsNot Nothing Then
        selActivities = oView.SelectedActivities
        If selActivities IsNot Nothing Then
          If selActivities.Length = 1 Then
            oActivity = selActivities(0)
            If oActivity IsNot Nothing Then
              ' Companies are read from the activity without sort criteria.
              cntView = oActivity.GetCompanies()
              If cntView IsNot Nothing Then
                iNum = cntView.Count
                If iNum > 0 Then bEnabled = True
              End If
            End If
          End If
        End If
      End If

      ' Caption with the company count; 0 and disabled when fewer or more than one task is
      ' selected.
      ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.GotoCompanyWithNum, iNum)
      ctxMenuItem.MenuItem.Enabled = bEnabled


    Catch exp As Exception
      MsgBox("Fehler in ActPlusClass.TaskView_GotoCompany_Popup()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

  ''' <summary>
  ''' Opens the companies linked to the single selected task, using the same GetCompanies call as
  ''' the popup.
  ''' </summary>
  Public Sub TaskView_GotoCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
    Dim oView As TaskView
    Dim selActivities As Act.Framework.Activities.Activity()
    Dim cntView As Act.Framework.Companies.CompanyList
    Dim iNum As Integer = 0
    Dim oActivity As Act.Framework.Activities.Activity

    Try

      oView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), TaskView)
      If oView IsNot Nothing Then
        selActivities = oView.SelectedActivities
        If selActivities IsNot Nothing Then
          ' The one-task rule matches the popup, so a click is only acted on in the state where
          ' the item was enabled.
          If selActivities.Length = 1 Then
            oActivity = selActivities(0)
            If oActivity IsNot Nothing Then
              cntView = oActivity.GetCompanies()
              If cntView IsNot Nothing Then
                iNum = cntView.Count
                If iNum > 0 Then
                  ' Only a non-empty company list is opened.
                  ActGlobal.showCompanyList(oActApp, cntView)
                End If
              End If
            End If
          End If
        End If
      End If


    Catch exp As Exception
      ' Any exception is shown with its full text and the click ends without opening a list.
      MsgBox("Fehler in ActPlusClass.TaskView_GotoCompany_Click()" & vbNewLine & vbNewLine & exp.ToString)
    End Try
  End Sub

End Class

End Namespace
