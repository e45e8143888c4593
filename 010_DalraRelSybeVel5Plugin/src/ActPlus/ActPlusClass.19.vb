' Context-menu handlers here link one selected task, calendar activity or history record to the
' contact, group, company or opportunity that is currently active in the host application. Each
' Popup handler runs before its menu opens. It finds the single selected record, labels the item
' with the current target's name, and enables the item only when that target is not linked yet. It
' then calls the context menu's "ItemsChanged" by reflection. The matching Click handler finds the
' selection again, asks a Yes/No question and adds the link, then calls Update. Every handler
' catches any exception and shows it in a message box, so no error reaches the host.
Imports System.Collections.Generic
Imports System.Configuration.ConfigurationSettings
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms
Imports DalraRel.SybeVel5.Plugin.Entity
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Shared
Imports Act.Framework
Imports Act.Framework.ActivityViews
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities
Imports Act.Framework.Opportunities
Imports Act.Shared
Imports Act.Shared.Collections


Namespace ActPlus
  Partial Public Class ActPlusClass
    Implements IPlugin
    Implements [Shared].IHasErrorManager


#Region " Public Methods "

#Region " ActDeveloper "

    ''' <summary>
    ''' Links the one task selected in the task list to the current opportunity after asking the
    ''' user. No enabled check happens here, so an opportunity that is already linked is still
    ''' passed to addOpportunity.
    ''' </summary>
    Public Sub TaskView_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        ' TryCast yields Nothing when the active view is not a TaskView, so the handler does
        ' nothing from any other view.
        Dim oTaskView As Act.UI.ActivityViews.TaskView = TryCast(ActGlobal.getCurrentViewControl(Me.oActApp), Act.UI.ActivityViews.TaskView)
        If oTaskView IsNot Nothing Then
          Dim oActivites() As Activities.Activity = oTaskView.SelectedActivities()
          ' Only exactly one selected, non-null task is handled. With zero or two selected
          ' activities the method ends silently.
          If oActivites IsNot Nothing AndAlso oActivites.Length = 1 AndAlso oActivites(0) IsNot Nothing Then
            'Datensatz ändern
            If Me.oActApp.ApplicationState.CurrentOpportunity IsNot Nothing Then
              ' The question is formatted with the record-type word first and the opportunity name
              ' second. Any answer other than Yes leaves the task unchanged.
              If MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentOpportunity.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then
                ' The status form is only set up here; it is handed to addOpportunity below, so
                ' its labels must be filled before that call.
                Dim oFrmStatus As New StatusForm1
                With oFrmStatus
                  .lblTitle.Text = "ACTPlus"
                  .lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                  .lblInfo2.Text = String.Empty
                  .picIcon.Image = ResACTPlus.Logo32_ACTPlus
                End With
                ' The list that is written back is built from the task's existing opportunities
                ' plus the new one. Loading the existing links first keeps them in the list passed
                ' to SetOpportunities.
                Dim oNewOpportunityList As New ActOpportunityList(Me.oActApp)
                Dim oExistingOpportunityList = oActivites(0).GetOpportunities
                oNewOpportunityList.loadByOpportunityList(oExistingOpportunityList)
                oNewOpportunityList.addOpportunity(oFrmStatus, Me.oActApp.ApplicationState.CurrentOpportunity)
                ' SetOpportunities only changes the activity object; Update on the next line is
                ' what saves the modified links.
                oActivites(0).SetOpportunities(oNewOpportunityList.List)
                oActivites(0).Update()
              End If
            End If
          End If
        End If
      Catch ex As Exception
        ' Any failure, including one from Update, ends up here as a message box, so the click
        ' never throws into the host.
        MsgBox(String.Concat("Fehler in ActPlusClass.TaskView_LinkToCurrentOpportunity_Click()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

#End Region

#Region " CalendarView "

    ''' <summary>
    ''' Prepares the "link to current contact" item in the calendar context menu. It sets the item's
    ''' text to the current contact's name and enables it only if that contact is not yet among the
    ''' selected activity's contacts.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        ' Without a menu item there is nothing to relabel or enable, so the handler leaves early.
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
        ' Defaults are disabled and unnamed. Any failed check below therefore shows the generic
        ' label on a greyed-out item.
        Dim bEnabled As Boolean = False
        Dim sContactName As String = Nothing
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          ' A right-click inside an ActivityListBox takes the selection from that list box.
          ' Anywhere else, the selection is asked from the calendar UI itself.
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              ' The list item's Tag is wrapped into a one-element array. If the Tag is not an
              ' Activity, TryCast puts Nothing into the array and the (0) IsNot Nothing test below
              ' rejects it.
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            ' GetSelectedActivities is called by name through Reflect. TryCast returns Nothing if
            ' the result is not an Activity array, which then fails the check below.
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' The name is only filled when exactly one activity is selected and a current contact
          ' exists. Otherwise the generic label stays.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
            sContactName = Me.oActApp.ApplicationState.CurrentContact.FullName()
            ' When the activity exposes no contact collection, the item stays disabled. The group,
            ' company and opportunity popups enable it in that case.
            If oSelectedActivities(0).ActivityContacts Is Nothing Then
              bEnabled = False
            Else
              bEnabled = True
              ' Enabled is assumed and withdrawn on the first match. Example: contacts with keys
              ' K1 and K2 and a current contact ID of K2 give a match on the second entry, so the
              ' item is disabled.
              For Each oActivityContact As Activities.ActivityContact In oSelectedActivities(0).ActivityContacts
                If oActivityContact.Key.Equals(Me.oActApp.ApplicationState.CurrentContact.ID) Then
                  bEnabled = False
                  Exit For
                End If
              Next
            End If
          End If
        End If
        ' An empty or missing name picks the plain resource text. Otherwise the name is placed
        ' into the WithInfo format string.
        If String.IsNullOrEmpty(sContactName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sContactName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled
        ' The context menu is told through reflection that its items changed, after both Text and
        ' Enabled are set. The call runs even when nothing was selected.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As Exception
        ' A popup error is shown, and the item keeps whatever text and state were set before the
        ' failure.
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentContact_Popup()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

    ''' <summary>
    ''' Adds the current contact directly to the selected calendar activity's contact collection.
    ''' Unlike the other Click handlers, it uses no list helper and no status form.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' AndAlso short-circuits, so the confirmation dialog appears only after every selection
          ' and current-contact check has passed. The Yes/No answer is the last condition.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentContact.FullName()), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
            'Datensatz ändern
            oSelectedActivities(0).ActivityContacts.Add(Me.oActApp.ApplicationState.CurrentContact)
            ' Update saves the contact that was just added to ActivityContacts. Click does not
            ' check whether the contact is already linked; that check exists only in the Popup
            ' handler.
            oSelectedActivities(0).Update()
          End If
        End If
      Catch ex As Exception
        ' Errors from Add or Update are caught here and shown to the user.
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentContact_Click()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub


    ''' <summary>
    ''' Prepares the "link to current group" calendar item. It enables the item when the selected
    ''' activity has no groups or lacks the current group.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
        Dim bEnabled As Boolean = False
        Dim sGroupName As String = Nothing
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' A group name is only shown when exactly one activity is selected and a current group
          ' exists.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing Then
            sGroupName = Me.oActApp.ApplicationState.CurrentGroup.Name
            ' No group list counts as "not linked", so the item is enabled. Example: an activity
            ' in groups A and B with current group C gives Contains False, so the item is enabled
            ' with C's name. With current group A the item is disabled.
            If oSelectedActivities(0).GetGroups() Is Nothing Then
              bEnabled = True
            ElseIf Not oSelectedActivities(0).GetGroups.Contains(Me.oActApp.ApplicationState.CurrentGroup) Then
              bEnabled = True
            End If
          End If
        End If
        If String.IsNullOrEmpty(sGroupName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sGroupName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled
        ' As in the other popups, the menu refresh runs after the text and enabled state are set.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As Exception
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentGroup_Popup()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

    ''' <summary>
    ''' Links the selected calendar activity to the current group. It rebuilds the activity's group
    ''' list through ActGroupList.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentGroup_Click(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' The question dialog is evaluated last in the AndAlso chain, so it is shown only when a
          ' single activity and a current group exist.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentGroup IsNot Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
            Dim oFrmStatus As New StatusForm1
            With oFrmStatus
              .lblTitle.Text = "ACTPlus"
              .lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
              .lblInfo2.Text = String.Empty
              .picIcon.Image = ResACTPlus.Logo32_ACTPlus
            End With
            ' The existing groups are loaded before the add. Example: groups A and B plus current
            ' group C give a list of A, B and C, which SetGroups writes back.
            Dim oNewGroupList As New ActGroupList(Me.oActApp)
            Dim oExistingGroupList = oSelectedActivities(0).GetGroups()
            oNewGroupList.loadByGroupList(oExistingGroupList)
            oNewGroupList.addGroup(oFrmStatus, Me.oActApp.ApplicationState.CurrentGroup)
            oSelectedActivities(0).SetGroups(oNewGroupList.List)
            ' Update saves the group list that was set on the previous line.
            oSelectedActivities(0).Update()
          End If
        End If
      Catch ex As Exception
        ' Failures from the helper or from Update are reported here.
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentGroup_Click()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub


    ''' <summary>
    ''' Prepares the "link to current company" calendar item with the same selection and enabling
    ''' rules as the group popup, applied to GetCompanies.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
        Dim bEnabled As Boolean = False
        Dim sCompanyName As String = Nothing
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' A company name appears only for exactly one selected activity and a non-null current
          ' company.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing Then
            sCompanyName = Me.oActApp.ApplicationState.CurrentCompany.Name
            ' No company list, or a list without the current company, enables the item. If the
            ' company is already contained, the item stays disabled.
            If oSelectedActivities(0).GetCompanies() Is Nothing Then
              bEnabled = True
            ElseIf Not oSelectedActivities(0).GetCompanies.Contains(Me.oActApp.ApplicationState.CurrentCompany) Then
              bEnabled = True
            End If
          End If
        End If
        If String.IsNullOrEmpty(sCompanyName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sCompanyName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled
        ' The menu refresh follows the text and enabled updates.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As Exception
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentCompany_Popup()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

    ''' <summary>
    ''' Links the selected calendar activity to the current company after confirmation. The company
    ''' list is built through ActCompanyList.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentCompany_Click(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' Short-circuit order keeps the dialog from appearing unless every prior condition
          ' holds.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentCompany IsNot Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
            'Datensatz ändern
            Dim oFrmStatus As New StatusForm1
            With oFrmStatus
              .lblTitle.Text = "ACTPlus"
              .lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
              .lblInfo2.Text = String.Empty
              .picIcon.Image = ResACTPlus.Logo32_ACTPlus
            End With
            ' The new list starts with the activity's current companies, and the current company
            ' is added to it. The result replaces the activity's companies through SetCompanies.
            Dim oNewCompanyList As New ActCompanyList(Me.oActApp)
            Dim oExistingCompanyList = oSelectedActivities(0).GetCompanies()
            oNewCompanyList.loadByCompanyList(oExistingCompanyList)
            oNewCompanyList.addCompany(oFrmStatus, Me.oActApp.ApplicationState.CurrentCompany)
            oSelectedActivities(0).SetCompanies(oNewCompanyList.List)
            ' Update saves the company list that was just set.
            oSelectedActivities(0).Update()
          End If
        End If
      Catch ex As Exception
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentCompany_Click()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub


    ''' <summary>
    ''' Prepares the "link to current opportunity" calendar item, applying the group popup's rules
    ''' to GetOpportunities.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
        Dim bEnabled As Boolean = False
        Dim sOpportunityName As String = Nothing
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' The opportunity name is shown only for a single selected activity while a current
          ' opportunity exists.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentOpportunity IsNot Nothing Then
            sOpportunityName = Me.oActApp.ApplicationState.CurrentOpportunity.Name
            ' Missing opportunity links, or links without the current opportunity, enable the
            ' item. An opportunity that is already linked disables it.
            If oSelectedActivities(0).GetOpportunities() Is Nothing Then
              bEnabled = True
            ElseIf Not oSelectedActivities(0).GetOpportunities.Contains(Me.oActApp.ApplicationState.CurrentOpportunity) Then
              bEnabled = True
            End If
          End If
        End If
        If String.IsNullOrEmpty(sOpportunityName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, sOpportunityName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled
        ' The refresh comes last, after text and enabled state.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As Exception
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentOpportunity_Popup()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

    ''' <summary>
    ''' Calendar counterpart of the task-view opportunity link. It uses the same confirmation text
    ''' and the same ActOpportunityList steps.
    ''' </summary>
    Public Sub Calendar_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        If ctxMenuItem.CalendarUI IsNot Nothing Then
          Dim oSelectedActivities() As Activities.Activity = Nothing
          Dim oActivityListBox As Act.UI.Widgets.ActivityListBox = TryCast(ctxMenuItem.ContextMenu.SourceControl, Act.UI.Widgets.ActivityListBox)
          If oActivityListBox IsNot Nothing Then
            If oActivityListBox.SelectedItem IsNot Nothing Then
              Dim oActivityListItem As Act.UI.Widgets.ActivityListItem = TryCast(oActivityListBox.SelectedItem, Act.UI.Widgets.ActivityListItem)
              oSelectedActivities = _
                New Act.Framework.Activities.Activity() _
                  {TryCast(oActivityListItem.Tag, Act.Framework.Activities.Activity)}
            End If
          Else
            oSelectedActivities = _
              TryCast(Reflect.InvokeMethod(ctxMenuItem.CalendarUI, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
          End If
          ' The dialog is the final AndAlso operand, so it is skipped whenever selection or
          ' current opportunity is missing.
          If oSelectedActivities IsNot Nothing AndAlso oSelectedActivities.Length = 1 AndAlso oSelectedActivities(0) IsNot Nothing AndAlso Me.oActApp.ApplicationState.CurrentOpportunity IsNot Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.Activity, Me.oActApp.ApplicationState.CurrentOpportunity.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then
            'Datensatz ändern
            Dim oFrmStatus As New StatusForm1
            With oFrmStatus
              .lblTitle.Text = "ACTPlus"
              .lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
              .lblInfo2.Text = String.Empty
              .picIcon.Image = ResACTPlus.Logo32_ACTPlus
            End With
            ' Existing opportunities are loaded first so they remain in the list written back by
            ' SetOpportunities.
            Dim oNewOpportunityList As New ActOpportunityList(Me.oActApp)
            Dim oExistingOpportunityList = oSelectedActivities(0).GetOpportunities
            oNewOpportunityList.loadByOpportunityList(oExistingOpportunityList)
            oNewOpportunityList.addOpportunity(oFrmStatus, Me.oActApp.ApplicationState.CurrentOpportunity)
            oSelectedActivities(0).SetOpportunities(oNewOpportunityList.List)
            ' Update saves the new opportunity links.
            oSelectedActivities(0).Update()
          End If
        End If
      Catch ex As Exception
        MsgBox(String.Concat("Fehler in ActPlusClass.Calendar_LinkToCurrentOpportunity_Click()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

#End Region

#Region " History "

    ''' <summary>
    ''' Prepares the "link to current contact" item in the history tab. It works on the history
    ''' striker's selection instead of the calendar.
    ''' </summary>
    Public Sub TabHistory_LinkToCurrentContact_Popup(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        ' Returns early when there is no menu item to update.
        If ctxMenuItem.MenuItem Is Nothing Then Exit Sub
        Dim bEnabled As Boolean = False
        Dim sContactName As String = Nothing
        ' Exactly one selected history record and a current contact are required. With two
        ' selected histories the item stays disabled and generically labelled.
        If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Me.oActApp.ApplicationState.CurrentContact IsNot Nothing Then
          sContactName = Me.oActApp.ApplicationState.CurrentContact.FullName()
          ' A missing ContactList enables the item. Otherwise the item is enabled only when the
          ' current contact is not contained in the list.
          If ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList Is Nothing Then
            bEnabled = True
          ElseIf Not ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList.Contains(Me.oActApp.ApplicationState.CurrentContact) Then
            bEnabled = True
          End If
        End If
        If String.IsNullOrEmpty(sContactName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sContactName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled
        ' The menu is refreshed after both text and enabled state are set.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As Exception
        MsgBox(String.Concat("Fehler in ActPlusClass.TabHistory_LinkToCurrentContact_Popup()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

    ''' <summary>
    ''' Adds the current contact to the single selected history record's contact list after
    ''' confirmation.
    ''' </summary>
    Public Sub TabHistory_LinkToCurrentContact_Click(ByVal ctxMenuItem As ActContextMenuItem)
      Try
        ' A missing history striker ends the handler before its selection is read.
        If ctxMenuItem.HistoryStriker Is Nothing Then Exit Sub
        ' The question uses the history word instead of the activity word, with the contact's full
        ' name as the second argument.
        If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Me.oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.History, Me.oActApp.ApplicationState.CurrentContact.FullName), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
          'Datensatz ändern
          Dim oFrmStatus As New StatusForm1
          With oFrmStatus
            .lblTitle.Text = "ACTPlus"
            .lblInfo1.Text = ResACTPlus.LinkToCurrentContact
            .lblInfo2.Text = String.Empty
            .picIcon.Image = ResACTPlus.Logo32_ACTPlus
          End With
          ' The existing contacts are loaded and the current contact is added. The combined list
          ' is then assigned back to ContactList.
          Dim oNewContactList As New ActContactList(Me.oActApp)
          Dim oExistingContactList = ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList
          oNewContactList.loadByContactList(oExistingContactList)
          oNewContactList.addContact(oFrmStatus, Me.oActApp.ApplicationState.CurrentContact)
          ctxMenuItem.HistoryStriker.SelectedHistories(0).ContactList = oNewContactList.List
          ' Update saves the changed ContactList of the history record.
          ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
        End If
      Catch ex As Exception
        ' Errors from the list helper or from Update are shown here.
        MsgBox(String.Concat("Fehler in ActPlusClass.TabHistory_LinkToCurrentContact_Click()", vbCrLf, vbCrLf, ex.ToString))
      End Try
    End Sub

#End Region

#End Region

  End Class
End Namespace
