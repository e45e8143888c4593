' Handles context-menu Popup and Click events on Notes, Activities and History tabs. Some events
' are forwarded to shared TabNotes_ and TabActivities_ routines; others link one selected item to
' an opportunity or to the current contact's company. Each Popup routine runs as its menu opens:
' it sets the item's caption and Enabled state from the current selection, then calls the menu's
' ItemsChanged method by reflection. Each matching Click routine checks the selection again and
' asks for confirmation. It then merges the new opportunity or company into the item's existing
' links through ActOpportunityList or ActCompanyList, assigns the list back and calls Update. The
' Contact, Group and Company handlers reuse one routine per tab kind; they differ only in which
' menu item supplies the selected opportunity.
Imports System.Collections.Generic
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.Entity
Imports Act.Framework.Companies
Imports Act.Framework.Activities
Imports DalraRel.SybeVel5.Plugin.Helpers
Imports Act.Framework.Groups
Imports Act.Framework.Contacts
Imports Act.Framework.Notes
Imports Act.Framework.Documents

Namespace ActPlus
  Partial Public Class ActPlusClass
    Implements IPlugin
    Implements IHasErrorManager

#Region "ContextMenus"

#Region "Context Menus - Tabs - Notes"

#Region "Link To Current Contact"


    ''' <summary>
    ''' On the opportunity Notes tab the click is forwarded with this tab's own menu item, so the
    ''' linking logic for notes is shared by every tab that uses
    ''' TabNotes_LinkToCurrentContact_Click.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentContact.MenuItem_Click
      TabNotes_LinkToCurrentContact_Click(ctxOpportunityNotes_LinkToCurrentContact)
    End Sub

#End Region

#Region "Link To Current Group"

    ''' <summary>
    ''' Popup fires as the menu opens, so the shared routine can set this item's caption and Enabled
    ''' state before the user sees it.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentGroup.ContextMenu_Popup
      TabNotes_LinkToCurrentGroup_Popup(ctxOpportunityNotes_LinkToCurrentGroup)
    End Sub

    Private Sub ctxOpportunityNotes_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentGroup.MenuItem_Click
      TabNotes_LinkToCurrentGroup_Click(ctxOpportunityNotes_LinkToCurrentGroup)
    End Sub

#End Region

#Region "Link To Current Company"

    Private Sub ctxOpportunityNotes_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentCompany.ContextMenu_Popup
      TabNotes_LinkToCurrentCompany_Popup(ctxOpportunityNotes_LinkToCurrentCompany)
    End Sub

    ''' <summary>
    ''' Each target (contact, group, company, opportunity) pairs a Popup forwarder with a Click
    ''' forwarder that passes the same menu item, so both halves work on one item.
    ''' </summary>
    Private Sub ctxOpportunityNotes_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentCompany.MenuItem_Click
      TabNotes_LinkToCurrentCompany_Click(ctxOpportunityNotes_LinkToCurrentCompany)
    End Sub

#End Region

#Region "Link To Current Opportunity"

    Private Sub ctxOpportunityNotes_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentOpportunity.ContextMenu_Popup
      TabNotes_LinkToCurrentOpportunity_Popup(ctxOpportunityNotes_LinkToCurrentOpportunity)
    End Sub

    Private Sub ctxOpportunityNotes_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityNotes_LinkToCurrentOpportunity.MenuItem_Click
      TabNotes_LinkToCurrentOpportunity_Click(ctxOpportunityNotes_LinkToCurrentOpportunity)
    End Sub

#End Region

#End Region

#Region "Context Menus - Tabs - Activities"

#Region "Link To Current Contact"

    ''' <summary>
    ''' The Activities handlers follow the Notes pattern: each event hands its own menu item to the
    ''' matching TabActivities_ routine.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentContact.ContextMenu_Popup
      TabActivities_LinkToCurrentContact_Popup(ctxOpportunityActivities_LinkToCurrentContact)
    End Sub

    Private Sub ctxOpportunityActivities_LinkToCurrentContact_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentContact.MenuItem_Click
      TabActivities_LinkToCurrentContact_Click(ctxOpportunityActivities_LinkToCurrentContact)
    End Sub

#End Region

#Region "Link To Current Group"

    Private Sub ctxOpportunityActivities_LinkToCurrentGroup_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentGroup.ContextMenu_Popup
      TabActivities_LinkToCurrentGroup_Popup(ctxOpportunityActivities_LinkToCurrentGroup)
    End Sub

    Private Sub ctxOpportunityActivities_LinkToCurrentGroup_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentGroup.MenuItem_Click
      TabActivities_LinkToCurrentGroup_Click(ctxOpportunityActivities_LinkToCurrentGroup)
    End Sub

#End Region

#Region "Link To Current Company"

    Private Sub ctxOpportunityActivities_LinkToCurrentCompany_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentCompany.ContextMenu_Popup
      TabActivities_LinkToCurrentCompany_Popup(ctxOpportunityActivities_LinkToCurrentCompany)
    End Sub

    Private Sub ctxOpportunityActivities_LinkToCurrentCompany_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentCompany.MenuItem_Click
      TabActivities_LinkToCurrentCompany_Click(ctxOpportunityActivities_LinkToCurrentCompany)
    End Sub

#End Region

#Region "Link To Current Opportunity"

    ''' <summary>
    ''' The opportunity target on the Activities tab is wired like the others, with both Popup and
    ''' Click forwarded.
    ''' </summary>
    Private Sub ctxOpportunityActivities_LinkToCurrentOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentOpportunity.ContextMenu_Popup
      TabActivities_LinkToCurrentOpportunity_Popup(ctxOpportunityActivities_LinkToCurrentOpportunity)
    End Sub

    Private Sub ctxOpportunityActivities_LinkToCurrentOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxOpportunityActivities_LinkToCurrentOpportunity.MenuItem_Click
      TabActivities_LinkToCurrentOpportunity_Click(ctxOpportunityActivities_LinkToCurrentOpportunity)
    End Sub

#End Region

#End Region

#Region "Context Menu - Tab History - Select opportunity"

#Region "popup"

    ''' <summary>
    ''' Sets caption and Enabled for linking a history entry to a selected opportunity. ctxMenuItem
    ''' supplies the history selection and the menu to update; ctxSelectedOpportunity is only read
    ''' for its OpportunityStriker, the source of the opportunity selection. The item is enabled
    ''' only when exactly one history entry and exactly one non-null opportunity are selected, and
    ''' that opportunity is not yet in the entry's OpportunityList.
    ''' </summary>
    Public Sub TabHistory_LinkToSelectedOpportunity_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        ' Without a MenuItem there is nothing to caption or enable, so the routine leaves before
        ' reading any selection.
        If ctxMenuItem.MenuItem Is Nothing Then Return

        ' Both values start in the "not applicable" state, so any failed condition below ends with
        ' a disabled item and the plain caption.
        Dim bEnabled As Boolean = False
        Dim sOpportunityName As String = Nothing


        ' AndAlso short-circuits, so SelectedHistories and SelectedOpportunities(0) are read only
        ' after the striker null checks pass. Selecting two histories or two opportunities fails
        ' the count tests and keeps the item disabled.
        If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso _
           ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then

          ' The name is taken as soon as a single opportunity qualifies, before the duplicate
          ' test, so an already linked opportunity still appears in the caption while the item
          ' stays disabled.
          sOpportunityName = ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name

          ' An entry with no OpportunityList has no links yet and can take the opportunity;
          ' otherwise Contains decides whether linking would add a duplicate.
          If ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing Then
            bEnabled = True
          ElseIf Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Contains(ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0)) Then
            bEnabled = True
          End If

        End If

        ' Example: with one history entry already linked to opportunity "Q3 Deal", the caption
        ' comes from LinkToSelectedOpportunityWithInfo with "Q3 Deal" but Enabled is False. With
        ' no single selection the caption is the plain LinkToSelectedOpportunity.
        If String.IsNullOrEmpty(sOpportunityName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToSelectedOpportunity
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToSelectedOpportunityWithInfo, sOpportunityName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled

        ' This runs only after both Text and Enabled are final, so the menu's ItemsChanged method,
        ' called by reflection with the argument 0, sees the finished item.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As System.Exception
        ' Any exception, including one from the reflection call, is shown with its full text
        ' instead of propagating into the host's menu handling.
        MsgBox("Fehler in ActPlusClass.TabHistory_LinkToSelectedOpportunity_Popup()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub
#End Region

#Region "click"
    ''' <summary>
    ''' Links the single selected history entry to the single selected opportunity after a Yes/No
    ''' question. The new link is merged with the entry's existing opportunities, then saved with
    ''' Update.
    ''' </summary>
    Public Sub TabHistory_LinkToSelectedOpportunity_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        If ctxMenuItem.HistoryStriker Is Nothing Then Return

        ' The popup's selection test is repeated here, so the click acts only on exactly one
        ' history entry and one non-null opportunity; otherwise it returns without a message.
        If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso _
           ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then

          ' The question text is shared by the history, note and activity variants. Here the
          ' history label and the opportunity name fill it, and answering No leaves the entry
          ' untouched.
          If MsgBox(String.Format(ResACTPlus.QuestionLinkToSelectedOpportunity, _
                                  ResSybeVel.History, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name), _
                    MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToSelectedOpportunity) = MsgBoxResult.Yes Then

            ' The status form gets a fixed title, the action caption, an empty second line and the
            ' logo, and is then handed to addOpportunity together with the opportunity.
            Dim oStatusForm As New StatusForm1

            oStatusForm.lblTitle.Text = "ACTPlus"
            oStatusForm.lblInfo1.Text = ResACTPlus.LinkToSelectedOpportunity
            oStatusForm.lblInfo2.Text = String.Empty
            oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

            ' loadByOpportunityList receives the entry's current OpportunityList, which is Nothing
            ' for an unlinked entry, before the new opportunity is added. The list written back
            ' therefore starts from the existing links.
            Dim oActOpportunityList As New ActOpportunityList(oActApp)
            oActOpportunityList.loadByOpportunityList(ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList)
            oActOpportunityList.addOpportunity(oStatusForm, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0))

            ' The merged list is assigned first and Update is called afterwards, so the stored
            ' entry carries the new list.
            ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList = oActOpportunityList.List
            ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()

          End If
        End If
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabHistory_LinkToSelectedOpportunity_Click()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub

#End Region

#End Region

#Region "Context Menu - Tab Notes - Select opportunity"

#Region "popup"

    ''' <summary>
    ''' Notes version of the history popup: the rules are the same, but it reads
    ''' NotesStriker.SelectedNotes and the note's OpportunityList.
    ''' </summary>
    Public Sub TabNotes_LinkToSelectedOpportunity_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        If ctxMenuItem.MenuItem Is Nothing Then Return

        Dim bEnabled As Boolean = False
        Dim sOpportunityName As String = Nothing


        If ctxMenuItem.NotesStriker IsNot Nothing AndAlso _
           ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then

          sOpportunityName = ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name

          ' Nothing means the note has no opportunity links, so the item is enabled; otherwise
          ' Contains stops an already linked opportunity from being offered again.
          If ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList Is Nothing Then
            bEnabled = True
          ElseIf Not ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList.Contains(ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0)) Then
            bEnabled = True
          End If

        End If

        If String.IsNullOrEmpty(sOpportunityName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToSelectedOpportunity
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToSelectedOpportunityWithInfo, sOpportunityName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled

        ' Called after caption and Enabled are final, as in the history popup.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabNotes_LinkToSelectedOpportunity_Popup()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub
#End Region

#Region "click"
    ''' <summary>
    ''' Notes version of the history click: it confirms, merges the selected opportunity into the
    ''' note's OpportunityList and calls Update on the note.
    ''' </summary>
    Public Sub TabNotes_LinkToSelectedOpportunity_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        If ctxMenuItem.NotesStriker Is Nothing Then Return

        If ctxMenuItem.NotesStriker IsNot Nothing AndAlso _
           ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
           ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then

          ' ResSybeVel.Note fills argument {0} of the shared question text, and the opportunity
          ' name fills {1}.
          If MsgBox(String.Format(ResACTPlus.QuestionLinkToSelectedOpportunity, _
                                  ResSybeVel.Note, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name), _
                    MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToSelectedOpportunity) = MsgBoxResult.Yes Then

            Dim oStatusForm As New StatusForm1

            oStatusForm.lblTitle.Text = "ACTPlus"
            oStatusForm.lblInfo1.Text = ResACTPlus.LinkToSelectedOpportunity
            oStatusForm.lblInfo2.Text = String.Empty
            oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

            Dim oActOpportunityList As New ActOpportunityList(oActApp)
            ' The note's current links, possibly Nothing, seed the list before addOpportunity
            ' runs, so earlier links are part of what is written back.
            oActOpportunityList.loadByOpportunityList(ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList)
            oActOpportunityList.addOpportunity(oStatusForm, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0))

            ' The list is assigned before Update, in that order, so the saved note holds the
            ' merged list.
            ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList = oActOpportunityList.List
            ctxMenuItem.NotesStriker.SelectedNotes(0).Update()

          End If
        End If
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabNotes_LinkToSelectedOpportunity_Click()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub

#End Region

#End Region

#Region "Context Menu - Tab Activities - Select opportunity"

#Region "popup"

    ''' <summary>
    ''' Activities have no striker here. The selection comes from the tab page through a reflected
    ''' GetSelectedActivities call, and opportunity links are read through GetOpportunities instead
    ''' of a list property.
    ''' </summary>
    Public Sub TabActivities_LinkToSelectedOpportunity_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        If ctxMenuItem.MenuItem Is Nothing Then Return

        Dim bEnabled As Boolean = False
        Dim sOpportunityName As String = Nothing
        Dim oTab As Object
        ' When TabPage is Nothing the whole test is skipped, leaving the item disabled with the
        ' plain caption.
        oTab = ctxMenuItem.TabPage
        If oTab IsNot Nothing Then
          ' TryCast yields Nothing when the reflected result is missing or is not an Activity
          ' array, and the following test treats that as no usable selection.
          Dim oActivities As Activity() = TryCast(Reflect.InvokeMethod(oTab, "GetSelectedActivities", Nothing, False), Activity())
          If oActivities IsNot Nothing AndAlso oActivities.Length = 1 AndAlso oActivities(0) IsNot Nothing AndAlso _
             ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
             ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then
            sOpportunityName = ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name
            ' A Nothing result from GetOpportunities counts as "no links" and enables the item;
            ' otherwise the item is enabled only if the opportunity is not already contained.
            If oActivities(0).GetOpportunities() Is Nothing Then
              bEnabled = True
            ElseIf Not oActivities(0).GetOpportunities().Contains(ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0)) Then
              bEnabled = True
            End If
          End If
        End If

        If String.IsNullOrEmpty(sOpportunityName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToSelectedOpportunity
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToSelectedOpportunityWithInfo, sOpportunityName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled

        ' Same refresh as in the other popups, after the final caption and state are set.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabActivities_LinkToSelectedOpportunity_Popup()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub
#End Region

#Region "click"
    ''' <summary>
    ''' Activities click: it runs the popup's selection test again, then asks for confirmation and
    ''' saves the merged links through SetOpportunities and Update.
    ''' </summary>
    Public Sub TabActivities_LinkToSelectedOpportunity_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem, ByVal ctxSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        Dim iIndex As Int32 = 0
        Dim oTab As Object

        oTab = ctxMenuItem.TabPage
        If oTab IsNot Nothing Then
          ' The selection is fetched fresh at click time by the same reflected call, not carried
          ' over from the popup.
          Dim oActivities As Activity() = TryCast(Reflect.InvokeMethod(oTab, "GetSelectedActivities", Nothing, False), Activity())
          If oActivities IsNot Nothing AndAlso oActivities.Length = 1 AndAlso oActivities(0) IsNot Nothing AndAlso _
             ctxSelectedOpportunity.OpportunityStriker IsNot Nothing AndAlso ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities.Length = 1 AndAlso _
             ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0) IsNot Nothing Then

            ' ResSybeVel.Activity is argument {0} of the question text, and the opportunity
            ' name is {1}.
            If MsgBox(String.Format(ResACTPlus.QuestionLinkToSelectedOpportunity, _
                                  ResSybeVel.Activity, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0).Name), _
                    MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToSelectedOpportunity) = MsgBoxResult.Yes Then

              Dim oStatusForm As New StatusForm1

              oStatusForm.lblTitle.Text = "ACTPlus"
              oStatusForm.lblInfo1.Text = ResACTPlus.LinkToSelectedOpportunity
              oStatusForm.lblInfo2.Text = String.Empty
              oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

              Dim oActOpportunityList As New ActOpportunityList(oActApp)
              ' The activity's current opportunities seed the list and the chosen one is added.
              ' SetOpportunities writes the merged result back before Update saves the activity.
              oActOpportunityList.loadByOpportunityList(oActivities(0).GetOpportunities())
              oActOpportunityList.addOpportunity(oStatusForm, ctxSelectedOpportunity.OpportunityStriker.SelectedOpportunities(0))
              oActivities(0).SetOpportunities(oActOpportunityList.List())
              oActivities(0).Update()

            End If
          End If
        End If
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabActivities_LinkToSelectedOpportunity_Click()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub

#End Region

#End Region

#Region "Context Menu - Tabs - Link to selected opportunity"

#Region "Contact"
    ''' <summary>
    ''' Contact tabs pass ctxContactOpportunity_GotoContact as the second argument only so the
    ''' shared routine can read its OpportunityStriker, the source of the selected opportunity.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToSelectedOpportunity.ContextMenu_Popup
      TabHistory_LinkToSelectedOpportunity_Popup(ctxContactHistory_LinkToSelectedOpportunity, ctxContactOpportunity_GotoContact)
    End Sub
    Private Sub ctxContactHistory_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactHistory_LinkToSelectedOpportunity.MenuItem_Click
      TabHistory_LinkToSelectedOpportunity_Click(ctxContactHistory_LinkToSelectedOpportunity, ctxContactOpportunity_GotoContact)
    End Sub
    Private Sub ctxContactNotes_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToSelectedOpportunity.ContextMenu_Popup
      TabNotes_LinkToSelectedOpportunity_Popup(ctxContactNotes_LinkToSelectedOpportunity, ctxContactOpportunity_GotoContact)
    End Sub
    Private Sub ctxContactNotes_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactNotes_LinkToSelectedOpportunity.MenuItem_Click
      TabNotes_LinkToSelectedOpportunity_Click(ctxContactNotes_LinkToSelectedOpportunity, ctxContactOpportunity_GotoContact)
    End Sub
    Private Sub ctxContactActivities_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToSelectedOpportunity.ContextMenu_Popup
      TabActivities_LinkToSelectedOpportunity_Popup(ctxContactActivities_LinkToSelectedOpportunity, ctxContactOpportunity_GotoContact)
    End Sub
    Private Sub ctxContactActivities_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxContactActivities_LinkToSelectedOpportunity.MenuItem_Click
      TabActivities_LinkToSelectedOpportunity_Click(ctxContactActivities_LinkToSelectedOpportunity, ctxContactOpportunity_GotoContact)
    End Sub
#End Region

#Region "Group"
    ''' <summary>
    ''' Group handlers mirror the contact ones; the selected opportunity comes from
    ''' ctxGroupOpportunity_GotoContact.
    ''' </summary>
    Private Sub ctxGroupHistory_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToSelectedOpportunity.ContextMenu_Popup
      TabHistory_LinkToSelectedOpportunity_Popup(ctxGroupHistory_LinkToSelectedOpportunity, ctxGroupOpportunity_GotoContact)
    End Sub
    Private Sub ctxGroupHistory_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupHistory_LinkToSelectedOpportunity.MenuItem_Click
      TabHistory_LinkToSelectedOpportunity_Click(ctxGroupHistory_LinkToSelectedOpportunity, ctxGroupOpportunity_GotoContact)
    End Sub
    Private Sub ctxGroupNotes_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToSelectedOpportunity.ContextMenu_Popup
      TabNotes_LinkToSelectedOpportunity_Popup(ctxGroupNotes_LinkToSelectedOpportunity, ctxGroupOpportunity_GotoContact)
    End Sub
    Private Sub ctxGroupNotes_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupNotes_LinkToSelectedOpportunity.MenuItem_Click
      TabNotes_LinkToSelectedOpportunity_Click(ctxGroupNotes_LinkToSelectedOpportunity, ctxGroupOpportunity_GotoContact)
    End Sub
    Private Sub ctxGroupActivities_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToSelectedOpportunity.ContextMenu_Popup
      TabActivities_LinkToSelectedOpportunity_Popup(ctxGroupActivities_LinkToSelectedOpportunity, ctxGroupOpportunity_GotoContact)
    End Sub
    Private Sub ctxGroupActivities_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxGroupActivities_LinkToSelectedOpportunity.MenuItem_Click
      TabActivities_LinkToSelectedOpportunity_Click(ctxGroupActivities_LinkToSelectedOpportunity, ctxGroupOpportunity_GotoContact)
    End Sub
#End Region

#Region "Company"
    ''' <summary>
    ''' Company handlers mirror the contact ones; the selected opportunity comes from
    ''' ctxCompanyOpportunity_GotoContact.
    ''' </summary>
    Private Sub ctxCompanyHistory_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToSelectedOpportunity.ContextMenu_Popup
      TabHistory_LinkToSelectedOpportunity_Popup(ctxCompanyHistory_LinkToSelectedOpportunity, ctxCompanyOpportunity_GotoContact)
    End Sub
    Private Sub ctxCompanyHistory_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyHistory_LinkToSelectedOpportunity.MenuItem_Click
      TabHistory_LinkToSelectedOpportunity_Click(ctxCompanyHistory_LinkToSelectedOpportunity, ctxCompanyOpportunity_GotoContact)
    End Sub
    Private Sub ctxCompanyNotes_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToSelectedOpportunity.ContextMenu_Popup
      TabNotes_LinkToSelectedOpportunity_Popup(ctxCompanyNotes_LinkToSelectedOpportunity, ctxCompanyOpportunity_GotoContact)
    End Sub
    Private Sub ctxCompanyNotes_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyNotes_LinkToSelectedOpportunity.MenuItem_Click
      TabNotes_LinkToSelectedOpportunity_Click(ctxCompanyNotes_LinkToSelectedOpportunity, ctxCompanyOpportunity_GotoContact)
    End Sub
    Private Sub ctxCompanyActivities_LinkToSelectedOpportunity_ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToSelectedOpportunity.ContextMenu_Popup
      TabActivities_LinkToSelectedOpportunity_Popup(ctxCompanyActivities_LinkToSelectedOpportunity, ctxCompanyOpportunity_GotoContact)
    End Sub
    Private Sub ctxCompanyActivities_LinkToSelectedOpportunity_MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxCompanyActivities_LinkToSelectedOpportunity.MenuItem_Click
      TabActivities_LinkToSelectedOpportunity_Click(ctxCompanyActivities_LinkToSelectedOpportunity, ctxCompanyOpportunity_GotoContact)
    End Sub
#End Region

#End Region

#Region "Link History to company of contact"
    ''' <summary>
    ''' Enables linking a history entry to the current contact's company. This needs exactly one
    ''' selected entry and a current contact whose CompanyID is not Guid.Empty. That ID must resolve
    ''' to exactly one non-null company that is not yet in the entry's CompanyList.
    ''' </summary>
    Public Sub TabHistory_LinkToCompanyOfContact_Popup(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        If ctxMenuItem.MenuItem Is Nothing Then Return

        Dim bEnabled As Boolean = False
        Dim sCompanyName As String = Nothing

        ' A CompanyID of Guid.Empty means the contact has no company, so such a contact leaves the
        ' item disabled with the plain caption.
        If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso _
           ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso _
           oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso _
           Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(Guid.Empty) Then
          Dim oCompanyList As CompanyList
          ' The company is looked up with a one-element ID array; any result count other than 1
          ' keeps the item disabled.
          oCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, _
            New Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
          If oCompanyList IsNot Nothing AndAlso oCompanyList.Count() = 1 Then
            Dim oCompany As Act.Framework.Companies.Company
            ' Falls es mal weniger als 0 oder mehr als einen Treffer geben sollte,
            ' wird null zurückgegeben...
            oCompany = oCompanyList(0)

            If oCompany IsNot Nothing Then
              sCompanyName = oCompany.Name

              ' A CompanyList of Nothing means the entry has no company links and is enabled;
              ' otherwise Contains blocks a duplicate link.
              If ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing Then
                bEnabled = True
              ElseIf Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Contains(oCompany) Then
                bEnabled = True
              End If
            End If
          End If
        End If

        If String.IsNullOrEmpty(sCompanyName) Then
          ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
        Else
          ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, sCompanyName)
        End If
        ctxMenuItem.MenuItem.Enabled = bEnabled

        ' The menu is refreshed by reflection after the final caption and state, as in the
        ' opportunity popups.
        Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabHistory_LinkToCompanyOfContact_Popup()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub

    ''' <summary>
    ''' Click version: it repeats the contact and company lookup instead of reusing the popup's
    ''' result, asks with the company's name and merges the company into the entry's CompanyList
    ''' through ActCompanyList. It then saves with Update.
    ''' </summary>
    Public Sub TabHistory_LinkToCompanyOfContact_Click(ByVal ctxMenuItem As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem)
      Try
        If ctxMenuItem.HistoryStriker Is Nothing Then Return

        If ctxMenuItem.HistoryStriker IsNot Nothing AndAlso _
           ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso _
           oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso _
           Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(Guid.Empty) Then

          Dim oCompanyList As CompanyList
          oCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, _
            New Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
          If oCompanyList IsNot Nothing AndAlso oCompanyList.Count() = 1 Then
            Dim oCompany As Company
            ' Falls es mal weniger als 0 oder mehr als einen Treffer geben sollte,
            ' wird null zurückgegeben...
            oCompany = oCompanyList(0)

            ' Because of AndAlso, the question appears only for a non-null company; answering No
            ' skips the change.
            If oCompany IsNot Nothing AndAlso _
                MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, _
                                    ResSybeVel.History, oCompany.Name), _
                      MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes Then

              Dim oStatusForm As New StatusForm1

              oStatusForm.lblTitle.Text = "ACTPlus"
              oStatusForm.lblInfo1.Text = ResACTPlus.LinkToCompanyOfContact
              oStatusForm.lblInfo2.Text = String.Empty
              oStatusForm.picIcon.Image = ResActPlus.Logo32_ACTPlus

              ' The entry's existing company links, possibly Nothing, seed the list before
              ' addCompany, so the list written back starts from them.
              Dim oActCompanyList As New ActCompanyList(oActApp)
              oActCompanyList.loadByCompanyList(ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList)
              oActCompanyList.addCompany(oStatusForm, oCompany)

              ' The merged list is assigned before Update so the saved history entry includes the
              ' new company link.
              ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList = oActCompanyList.List
              ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
            End If
          End If
        End If
      Catch ex As System.Exception
        MsgBox("Fehler in ActPlusClass.TabHistory_LinkToCompanyOfContact_Click()" & vbNewLine & vbNewLine & ex.ToString())
      End Try
    End Sub


#End Region

#End Region

  End Class
End Namespace
