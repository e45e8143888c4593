' Adds context-menu handlers to the history and notes tabs that link the one selected history or
' note to the contact, group, company or opportunity currently open in the application. Each Popup
' handler runs while the menu is built: it sets the item's caption, including the current record's
' name when that applies, and enables the item only when a link can be added. Each Click handler
' checks the same conditions, asks for confirmation, and loads the item's existing link list into
' a list helper. It then adds the current record, writes the list back and calls Update. All
' handlers read the current record from the shared oActApp field's ApplicationState and show any
' exception in a message box instead of passing it on.
Option Explicit On

Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports Act
Imports Act.Shared
Imports Act.UI
Imports Act.Framework 
Imports Act.UI.CaptureHelper

Imports DalraRel.SybeVel5.Plugin.Entity


Namespace ActPlus

    Partial Public Class ActPlusClass
        Implements IPlugin : Implements IHasErrorManager

#Region "PluginEvents"

        ''' <summary>
        ''' Enables the item only when exactly one history is selected, a current group exists and
        ''' that history is not yet linked to it. A history whose GroupList is Nothing counts as
        ''' unlinked. When one history is selected and a current group exists, the caption shows the
        ''' group name even if the item ends up disabled.
        ''' </summary>
        Public Sub TabHistory_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                ' With no menu item there is nothing to update, so the handler returns before
                ' touching the selection or application state.
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' AndAlso short-circuits, so SelectedHistories is read only when a striker exists
                ' and index 0 is used only when the count is exactly 1. With zero or several
                ' selections, bEnabled stays False and sInfo stays Nothing, which gives a disabled
                ' item with the plain caption.
                If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentGroup.Name
                    ' A missing list is handled before Contains is called, so Contains is never
                    ' called on Nothing.
                    If ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList.Contains(oActApp.ApplicationState.CurrentGroup) Then
                        bEnabled = True
                    End If
                End If

                ' sInfo is Nothing when the selection check failed, and empty when the current
                ' group has an empty name; both use the caption without a name. Otherwise the
                ' group name is the first format argument of the WithInfo text.
                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                ' Runs only after the text and the enabled state are both set. The context menu's
                ' ItemsChanged method is looked up by name at run time through the Reflect helper,
                ' with 0 as its single argument, so renaming that member breaks nothing at compile
                ' time.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                ' Catches every exception so that a failure in building the menu reaches the user
                ' as a message with the method name and stack trace instead of going to the host.
                MsgBox(String.Format("Fehler in ActPlusClass.TabHistory_LinkToCurrentGroup_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabHistory_LinkToCurrentGroup_Popup

        ''' <summary>
        ''' Linking runs only after the same selection and current-group checks as the popup,
        ''' followed by a Yes answer to the confirmation dialog. If any check fails, or the user
        ''' answers No, nothing is written.
        ''' </summary>
        Public Sub TabHistory_LinkToCurrentGroup_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                If ctxMenuItem.HistoryStriker Is Nothing Then Return

                ' The MsgBox call comes last in the AndAlso chain, so the question appears only
                ' after every other condition holds. Its text is formatted with the record label
                ' (History) as the first argument and the group name as the second.
                If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.History, oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                    ' The status form is set up with title, info lines and icon, then handed to
                    ' addGroup; this method never shows or disposes it.
                    Dim frmStatus As New StatusForm1

                    frmStatus.lblTitle.Text = "ACTPlus"
                    frmStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' Loading the existing GroupList before adding keeps the links the history
                    ' already has. The list can be Nothing here, the same case the popup treats as
                    ' unlinked.
                    Dim clGroupList As New ActGroupList(Me.oActApp)
                    clGroupList.loadByGroupList(ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList)
                    clGroupList.addGroup(frmStatus, oActApp.ApplicationState.CurrentGroup)
                    ' The helper's List replaces the history's GroupList, and Update is called
                    ' afterwards so that it sees the new list; calling it earlier would save the
                    ' old links.
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).GroupList = clGroupList.List
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                End If
            Catch ex As Exception
                ' Any failure in the dialog, the list helper or Update ends here; changes made
                ' before the failure are not rolled back by this handler.
                MsgBox(String.Format("Fehler in ActPlusClass.TabHistory_LinkToCurrentGroup_Click(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabHistory_LinkToCurrentGroup_Click

        ''' <summary>
        ''' Same flow as the group popup, keyed on the current company and the history's
        ''' CompanyList. The caption uses the company name whenever a single history is selected and
        ''' a company is current.
        ''' </summary>
        Public Sub TabHistory_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' Zero or several selected histories, or no current company, leave the item
                ' disabled with the plain company caption.
                If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentCompany.Name
                    ' A CompanyList of Nothing counts as not linked, so the item is enabled.
                    If ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList.Contains(oActApp.ApplicationState.CurrentCompany) Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                ' Notifies the context menu by name after caption and enabled state are final, as
                ' in the other popups.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabHistory_LinkToCurrentCompany_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabHistory_LinkToCurrentCompany_Popup

        ''' <summary>
        ''' Links the single selected history to the current company after confirmation, with the
        ''' same guards as the matching popup.
        ''' </summary>
        Public Sub TabHistory_LinkToCurrentCompany_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                If ctxMenuItem.HistoryStriker Is Nothing Then Return

                ' The dialog gets the History label and the company name. MsgBox is the last
                ' operand, so it is never shown when a guard fails.
                If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.History, oActApp.ApplicationState.CurrentCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                    Dim frmStatus As New StatusForm1

                    frmStatus.lblTitle.Text = "ACTPlus"
                    frmStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' Existing company links are loaded first, the current company is added with
                    ' the status form, and the result is assigned back before Update runs.
                    Dim clCompanyList As New ActCompanyList(Me.oActApp)
                    clCompanyList.loadByCompanyList(ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList)
                    clCompanyList.addCompany(frmStatus, oActApp.ApplicationState.CurrentCompany)
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).CompanyList = clCompanyList.List
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                End If
            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabHistory_LinkToCurrentCompany_Click(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabHistory_LinkToCurrentCompany_Click

        ''' <summary>
        ''' Same flow as the group popup, keyed on the current opportunity and the history's
        ''' OpportunityList; the caption carries the opportunity name.
        ''' </summary>
        Public Sub TabHistory_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' Requires exactly one selected history and a current opportunity; otherwise the
                ' item stays disabled with the plain caption.
                If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentOpportunity.Name
                    ' A missing OpportunityList counts as unlinked, which enables the item.
                    If ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabHistory_LinkToCurrentOpportunity_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabHistory_LinkToCurrentOpportunity_Popup

        ''' <summary>
        ''' Links the selected history to the current opportunity once the guards pass and the user
        ''' answers Yes.
        ''' </summary>
        Public Sub TabHistory_LinkToCurrentOpportunity_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                If ctxMenuItem.HistoryStriker Is Nothing Then Return

                If Not ctxMenuItem.HistoryStriker Is Nothing AndAlso ctxMenuItem.HistoryStriker.SelectedHistories.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentOpportunity, ResSybeVel.History, oActApp.ApplicationState.CurrentOpportunity.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentOpportunity) = MsgBoxResult.Yes Then
                    Dim frmStatus As New StatusForm1

                    frmStatus.lblTitle.Text = "ACTPlus"
                    frmStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentOpportunity
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' Merges the current opportunity into the history's existing opportunity
                    ' links, then writes the list back. Update is called only after the
                    ' assignment.
                    Dim clOpportunityList As New ActOpportunityList(Me.oActApp)
                    clOpportunityList.loadByOpportunityList(ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList)
                    clOpportunityList.addOpportunity(frmStatus, oActApp.ApplicationState.CurrentOpportunity)
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).OpportunityList = clOpportunityList.List
                    ctxMenuItem.HistoryStriker.SelectedHistories(0).Update()
                End If
            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabHistory_LinkToCurrentOpportunity_Click(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabHistory_LinkToCurrentOpportunity_Click

#End Region 'PluginEvents

#Region "PluginNotes"

        ''' <summary>
        ''' The first notes handler, using NotesStriker and SelectedNotes instead of the history
        ''' striker. For contacts the caption shows the contact's FullName rather than a Name, so an
        ''' empty FullName falls back to the caption without a name.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentContact_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' Needs exactly one selected note and a current contact. With several notes
                ' selected, the item is disabled even if none of them is linked.
                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentContact.FullName
                    ' A note with a ContactList of Nothing is treated as having no contacts, which
                    ' enables the item.
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList.Contains(oActApp.ApplicationState.CurrentContact) Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentContactWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentContact_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentContact_Popup

        ''' <summary>
        ''' Links the one selected note to the current contact after confirmation, using the same
        ''' guards as its popup.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentContact_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                If ctxMenuItem.NotesStriker Is Nothing Then Return

                ' The question is formatted with the Note label and the contact's FullName, and is
                ' asked only after the striker, count and current-contact checks pass.
                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentContact Is Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentContact, ResSybeVel.Note, oActApp.ApplicationState.CurrentContact.FullName), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentContact) = MsgBoxResult.Yes Then
                    Dim frmStatus As New StatusForm1

                    frmStatus.lblTitle.Text = "ACTPlus"
                    frmStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentContact
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' The note's existing contacts are loaded, the current contact is added
                    ' through addContact with the status form, and the resulting List replaces
                    ' ContactList before Update.
                    Dim clContactList As New ActContactList(Me.oActApp)
                    clContactList.loadByContactList(ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList)
                    clContactList.addContact(frmStatus, oActApp.ApplicationState.CurrentContact)
                    ctxMenuItem.NotesStriker.SelectedNotes(0).ContactList = clContactList.List
                    ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                End If
            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentContact_Click(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentContact_Click

        ''' <summary>
        ''' Group variant for notes: enabled only for a single selected note that is not yet linked
        ''' to the current group, with Nothing counting as unlinked.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentGroup_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' Zero or several selected notes, or no current group, give a disabled item with
                ' the plain caption.
                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentGroup.Name
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList.Contains(oActApp.ApplicationState.CurrentGroup) Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentGroup
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentGroupWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentGroup_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentGroup_Popup

        ''' <summary>
        ''' Adds the current group to the single selected note after the user confirms; the dialog
        ''' uses the Note label.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentGroup_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                If ctxMenuItem.NotesStriker Is Nothing Then Return

                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentGroup Is Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentGroup, ResSybeVel.Note, oActApp.ApplicationState.CurrentGroup.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentGroup) = MsgBoxResult.Yes Then
                    Dim frmStatus As New StatusForm1

                    frmStatus.lblTitle.Text = "ACTPlus"
                    frmStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentGroup
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' Load first, then add, so the note keeps its earlier groups; the list is
                    ' assigned back before Update.
                    Dim clGroupList As New ActGroupList(Me.oActApp)
                    clGroupList.loadByGroupList(ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList)
                    clGroupList.addGroup(frmStatus, oActApp.ApplicationState.CurrentGroup)
                    ctxMenuItem.NotesStriker.SelectedNotes(0).GroupList = clGroupList.List
                    ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                End If
            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentGroup_Click(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentGroup_Click

        ''' <summary>
        ''' Company variant for notes: the caption carries the current company name, and the item is
        ''' enabled when the note's CompanyList is Nothing or does not contain that company.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentCompany_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' All three conditions must hold before CompanyList is read; otherwise the
                ' defaults give a disabled item with no name in its caption.
                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentCompany.Name
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList.Contains(oActApp.ApplicationState.CurrentCompany) Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentCompany
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentCompanyWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentCompany_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentCompany_Popup

        ''' <summary>
        ''' Links the single selected note to the current company after a Yes answer; the guards
        ''' match the popup's first three conditions.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentCompany_Click(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)
            Try
                If ctxMenuItem.NotesStriker Is Nothing Then Return

                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentCompany Is Nothing AndAlso MsgBox(String.Format(ResACTPlus.QuestionLinkToCurrentCompany, ResSybeVel.Note, oActApp.ApplicationState.CurrentCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCurrentCompany) = MsgBoxResult.Yes Then
                    Dim frmStatus As New StatusForm1

                    frmStatus.lblTitle.Text = "ACTPlus"
                    frmStatus.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                    frmStatus.lblInfo2.Text = String.Empty
                    frmStatus.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                    ' The company helper merges the current company into the note's existing
                    ' links; Update runs last so it sees the replaced CompanyList.
                    Dim clCompanyList As New ActCompanyList(Me.oActApp)
                    clCompanyList.loadByCompanyList(ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList)
                    clCompanyList.addCompany(frmStatus, oActApp.ApplicationState.CurrentCompany)
                    ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList = clCompanyList.List
                    ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                End If
            Catch ex As Exception
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentCompany_Click(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentCompany_Click

        ''' <summary>
        ''' Opportunity variant for notes: uses the current opportunity's Name and the note's
        ''' OpportunityList, with the same rule for a single selection and for Nothing.
        ''' </summary>
        Public Sub TabNotes_LinkToCurrentOpportunity_Popup(ByVal ctxMenuItem As MenuItems.ActContextMenuItem)

            Try
                If ctxMenuItem.MenuItem Is Nothing Then Return

                Dim bEnabled As Boolean = False
                Dim sInfo As String = Nothing

                ' Zero or several selected notes, or no current opportunity, leave the item
                ' disabled with the plain opportunity caption.
                If Not ctxMenuItem.NotesStriker Is Nothing AndAlso ctxMenuItem.NotesStriker.SelectedNotes.Count = 1 AndAlso Not oActApp.ApplicationState.CurrentOpportunity Is Nothing Then
                    sInfo = oActApp.ApplicationState.CurrentOpportunity.Name
                    If ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList Is Nothing Then
                        bEnabled = True
                    ElseIf Not ctxMenuItem.NotesStriker.SelectedNotes(0).OpportunityList.Contains(oActApp.ApplicationState.CurrentOpportunity) Then
                        bEnabled = True
                    End If
                End If

                If String.IsNullOrEmpty(sInfo) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCurrentOpportunity
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCurrentOpportunityWithInfo, sInfo)
                End If
                ctxMenuItem.MenuItem.Enabled = bEnabled
                ' As in every popup here, the menu is notified through the Reflect helper only
                ' after the caption and the enabled state have been set.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)

            Catch ex As Exception
                ' Exceptions are shown with the method name and stack trace; the menu item keeps
                ' whatever state was set before the failure.
                MsgBox(String.Format("Fehler in ActPlusClass.TabNotes_LinkToCurrentOpportunity_Popup(){0}{0}{1}", vbNewLine, ex.ToString))
            End Try
        End Sub 'TabNotes_LinkToCurrentOpportunity_Popup

#End Region 'PluginNotes

    End Class

End Namespace
