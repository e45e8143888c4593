' Provides context-menu commands for the plugin class. One command links a selected activity to
' the current contact's company. The others copy a link to the current contact, company, group or
' opportunity onto the clipboard. Each menu item's Popup and Click events are handled by a small
' Sub that forwards the item itself to a command routine. The copy routines share one path: the
' region decides which current record supplies the ID and name, a remote URL is built from the ID,
' and plain text, RTF and HTML forms of the link go onto the clipboard together.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Act.Framework.Companies
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports Act.UI

Namespace ActPlus
Partial Public Class ActPlusClass
  Implements IPlugin
  Implements IHasErrorManager

#Region "Form1 Name Constants and variables"
#End Region


#Region "TabActivities Name Constants and variables"

 
#End Region


#Region "LinkToCompanyOfContact"



#Region "Commands"

    ''' <summary>
    ''' Links the single selected activity to the company of the current contact after a Yes/No
    ''' confirmation. Nothing happens unless a current contact exists and its CompanyID is not
    ''' Guid.Empty, and that ID must resolve to exactly one company. Any exception is shown in an
    ''' error box instead of reaching the menu.
    ''' </summary>
    Public Sub TabActivities_LinkToCompanyOfContact_Click(ctxMenuItem As ActContextMenuItem)
        Try
            Dim nRecordCounter As Integer = 0

            ' Typed as Object because the tab page is only used through reflection below.
            Dim oTabPage As Object = ctxMenuItem.TabPage

            If oTabPage IsNot Nothing Then
                ' GetSelectedActivities is invoked by name through the Reflect helper; TryCast
                ' turns any result that is not an Activity array into Nothing, which the check
                ' below treats as no selection.
                Dim aSelectedActivities As Act.Framework.Activities.Activity() = TryCast(Reflect.InvokeMethod(oTabPage, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())

                ' With two activities selected the Length test fails and the click does nothing,
                ' so the link is never applied to several activities at once.
                If aSelectedActivities IsNot Nothing AndAlso
                    aSelectedActivities.Length = 1 AndAlso
                    aSelectedActivities(0) IsNot Nothing AndAlso
                    oActApp.ApplicationState.CurrentContact IsNot Nothing AndAlso
                    oActApp.ApplicationState.CurrentContact.CompanyID <> Guid.Empty Then

                    Dim oContactCompanies As Act.Framework.Companies.CompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, oActApp.ApplicationState.CurrentContact.CompanyID)

                    ' Count = 1 stops the command when the ID yields no company or more than one.
                    If oContactCompanies IsNot Nothing AndAlso oContactCompanies.Count = 1 Then

                        Dim oCompanyLink As Act.Framework.Companies.Company = oContactCompanies.Item(0)

                        If oCompanyLink IsNot Nothing Then
                            ' The question is built from a resource template with the activity
                            ' label as argument 0 and the company name as argument 1; only Yes
                            ' continues.
                            If MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact,
                                                    ResSybeVel.Activity,
                                                    oCompanyLink.Name),
                                      vbYesNo,
                                      ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes Then

                                ' The status form is filled with module title, text and icon and
                                ' then passed to addCompany; this method never shows it itself.
                                Dim oStatusForm As New StatusForm1
                                oStatusForm.lblTitle.Text = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTPlus)
                                oStatusForm.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                                oStatusForm.lblInfo2.Text = String.Empty
                                oStatusForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                                ' Loads the activity's existing companies first, so the contact's
                                ' company is added to them rather than replacing them.
                                Dim oCurrentCompanies As New Entity.ActCompanyList(oActApp)
                                oCurrentCompanies.loadByCompanyList(aSelectedActivities(0).GetCompanies)
                                oCurrentCompanies.addCompany(oStatusForm, oCompanyLink)

                                ' SetCompanies receives the whole merged list, and Update follows
                                ' it so the saved activity includes the added company.
                                aSelectedActivities(0).SetCompanies(oCurrentCompanies.List)
                                aSelectedActivities(0).Update()
                            End If
                        End If
                    End If
                End If
            End If

        Catch Ex As Exception
            MSGlobal.ErrorMsgBox(Ex)
        End Try
    End Sub

#Region "Popups"


#End Region

#End Region
#End Region

#Region "Form2 Name Constants and variables"


#End Region


#Region "TabHistory Name Constants and variables"
    ''' <summary>
    ''' Each handler here passes its own menu item, not sender, to the tab routine, so that routine
    ''' receives the ActContextMenuItem directly.
    ''' </summary>
    Private Sub ctxContactHistory_LinkToCompanyOfContact_ContextMenu_Popup(sender As Object, e As System.EventArgs) Handles ctxContactHistory_LinkToCompanyOfContact.ContextMenu_Popup
        TabHistory_LinkToCompanyOfContact_Popup(ctxContactHistory_LinkToCompanyOfContact)
    End Sub
    Private Sub ctxContactHistory_LinkToCompanyOfContact_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactHistory_LinkToCompanyOfContact.MenuItem_Click
        TabHistory_LinkToCompanyOfContact_Click(ctxContactHistory_LinkToCompanyOfContact)
    End Sub

#End Region

#Region "TabNotes Name Constants and variables"
    Private Sub ctxContactNotes_LinkToCompanyOfContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactNotes_LinkToCompanyOfContact.ContextMenu_Popup
        TabNotes_LinkToCompanyOfContact_Popup(ctxContactNotes_LinkToCompanyOfContact)
    End Sub

    Private Sub ctxContactNotes_LinkToCompanyOfContact_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactNotes_LinkToCompanyOfContact.MenuItem_Click
        TabNotes_LinkToCompanyOfContact_Click(ctxContactNotes_LinkToCompanyOfContact)
    End Sub


#End Region

#Region "TabOpportunity Name Constants and variables"
    Private Sub ctxContactOpportunity_LinkToCompanyOfContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactOpportunity_LinkToCompanyOfContact.ContextMenu_Popup
        TabOpportunity_LinkToCompanyOfContact_Popup(ctxContactOpportunity_LinkToCompanyOfContact)
    End Sub

    Private Sub ctxContactOpportunity_LinkToCompanyOfContact_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactOpportunity_LinkToCompanyOfContact.MenuItem_Click
        TabOpportunity_LinkToCompanyOfContact_Click(ctxContactOpportunity_LinkToCompanyOfContact)
    End Sub
#End Region

#Region "TabActivities"
    Private Sub ctxContactActivities_LinkToCompanyOfContact_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactActivities_LinkToCompanyOfContact.ContextMenu_Popup
        TabActivities_LinkToCompanyOfContact_Popup(ctxContactActivities_LinkToCompanyOfContact)
    End Sub

    Private Sub ctxContactActivities_LinkToCompanyOfContact_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactActivities_LinkToCompanyOfContact.MenuItem_Click
        TabActivities_LinkToCompanyOfContact_Click(ctxContactActivities_LinkToCompanyOfContact)
    End Sub

#End Region


#Region "ContactDetail_CopyContactLink"

#Region "Commands"

    ''' <summary>
    ''' Empty, so opening the menu changes nothing; the Click below copies the current contact's
    ''' link.
    ''' </summary>
    Private Sub ContactDetail_CopyContactLink_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    End Sub


    Private Sub ContactDetail_CopyContactLink_Click(ByVal ctxMenuItem As ActContextMenuItem)
        CopyEntityToClipboard(ActGlobal.ActRegion.Contact)
    End Sub


#End Region

#Region "Popups"


#End Region
#End Region

#Region "CopyEntityToClipboard"


#Region "Popups"
    ''' <summary>
    ''' The Popup routines in this region are empty, so opening a menu leaves its copy item as it
    ''' is.
    ''' </summary>
    Private Sub CompanyDetail_CopyCompanyLink_Popup(ByVal ctxMenuItem As ActContextMenuItem)

    End Sub

    Private Sub GroupDetail_CopyGroupLink_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    End Sub

    Private Sub OpportunityDetail_CopyOpportunityLink_Popup(ByVal ctxMenuItem As ActContextMenuItem)
    End Sub
#End Region


#Region "Commands"

    Private Sub CompanyDetail_CopyCompanyLink_Click(ByVal ctxMenuItem As ActContextMenuItem)
        CopyEntityToClipboard(ActGlobal.ActRegion.Company)
    End Sub

    Private Sub GroupDetail_CopyGroupLink_Click(ByVal ctxMenuItem As ActContextMenuItem)
        CopyEntityToClipboard(ActGlobal.ActRegion.Group)
    End Sub

    Private Sub OpportunityDetail_CopyOpportunityLink_Click(ByVal ctxMenuItem As ActContextMenuItem)
        CopyEntityToClipboard(ActGlobal.ActRegion.Opportunity)
    End Sub

    ''' <summary>
    ''' Builds the URL once and reuses it for all three formats so they point to the same record.
    ''' The matching current record must be set, because every builder below reads its name or ID
    ''' without checking.
    ''' </summary>
    Private Sub CopyEntityToClipboard(ByVal oACTRegion As ActGlobal.ActRegion)
        Dim sACTRemoteURL As String = GetACTRemoteURL(oACTRegion)

        Dim sTextEntity As String = GetTextEntity(oACTRegion, sACTRemoteURL)
        Dim sRTFEntity As String = GetRTFEntity(oACTRegion, sACTRemoteURL)
        ' The HTML fragment goes through HTMLClipboard.GetHTMLClipboardObject before it is stored
        ' under the Html format.
        Dim sHTMLEntity As String = HTMLClipboard.GetHTMLClipboardObject(GetHTMLEntity(oACTRegion, sACTRemoteURL))

        ' One DataObject carries plain text, HTML and RTF, so a paste target can take whichever
        ' format it supports.
        Dim oClipboardObject As New DataObject
        oClipboardObject.SetText(sTextEntity)
        oClipboardObject.SetText(sHTMLEntity, TextDataFormat.Html)
        oClipboardObject.SetText(sRTFEntity, TextDataFormat.Rtf)

        Clipboard.Clear()
        ' True keeps the data on the clipboard after the application exits; 3 and 1000 retry the
        ' call three times, 1000 ms apart, if another process holds the clipboard.
        Clipboard.SetDataObject(oClipboardObject, True, 3, 1000)
    End Sub

    ''' <summary>
    ''' Regions other than the four listed return an empty string. The HTML template gets the URL as
    ''' argument 0, the prompt text as argument 1 and the record name as argument 2, unlike the RTF
    ''' and text templates.
    ''' </summary>
    Private Function GetHTMLEntity(ByVal oACTRegion As ActGlobal.ActRegion, ByVal sACTRemoteURL As String) As String
        GetHTMLEntity = String.Empty
        Select Case oACTRegion
            Case ActGlobal.ActRegion.Contact
                GetHTMLEntity = String.Format(ResACTPlus.templateHTMLLink, sACTRemoteURL, ResACTPlus.msgPleaseClickHereToShowContact, oActApp.ApplicationState.CurrentContact.FullName)
            Case ActGlobal.ActRegion.Company
                GetHTMLEntity = String.Format(ResACTPlus.templateHTMLLink, sACTRemoteURL, ResACTPlus.msgPleaseClickHereToShowCompany, oActApp.ApplicationState.CurrentCompany.Name)
            Case ActGlobal.ActRegion.Group
                GetHTMLEntity = String.Format(ResACTPlus.templateHTMLLink, sACTRemoteURL, ResACTPlus.msgPleaseClickHereToShowGroup, oActApp.ApplicationState.CurrentGroup.Name)
            Case ActGlobal.ActRegion.Opportunity
                GetHTMLEntity = String.Format(ResACTPlus.templateHTMLLink, sACTRemoteURL, ResACTPlus.msgPleaseClickHereToShowOpportunity, oActApp.ApplicationState.CurrentOpportunity.Name)
        End Select
    End Function


    ''' <summary>
    ''' The RTF and text templates get the record name as argument 0 and the URL as argument 1. For
    ''' a contact the name is FullName; for the other regions it is Name.
    ''' </summary>
    Private Function GetRTFEntity(ByVal oACTRegion As ActGlobal.ActRegion, ByVal sACTRemoteURL As String) As String
        GetRTFEntity = String.Empty
        Select Case oACTRegion
            Case ActGlobal.ActRegion.Contact
                GetRTFEntity = String.Format(ResACTPlus.templateRTFLink, oActApp.ApplicationState.CurrentContact.FullName, sACTRemoteURL)
            Case ActGlobal.ActRegion.Company
                GetRTFEntity = String.Format(ResACTPlus.templateRTFLink, oActApp.ApplicationState.CurrentCompany.Name, sACTRemoteURL)
            Case ActGlobal.ActRegion.Group
                GetRTFEntity = String.Format(ResACTPlus.templateRTFLink, oActApp.ApplicationState.CurrentGroup.Name, sACTRemoteURL)
            Case ActGlobal.ActRegion.Opportunity
                GetRTFEntity = String.Format(ResACTPlus.templateRTFLink, oActApp.ApplicationState.CurrentOpportunity.Name, sACTRemoteURL)
        End Select
    End Function

    ''' <summary>
    ''' Plain-text counterpart of GetRTFEntity with the same argument order, so the two templates
    ''' must keep matching placeholders.
    ''' </summary>
    Private Function GetTextEntity(ByVal oACTRegion As ActGlobal.ActRegion, ByVal sACTRemoteURL As String) As String
        GetTextEntity = String.Empty
        Select Case oACTRegion
            Case ActGlobal.ActRegion.Contact
                GetTextEntity = String.Format(ResACTPlus.templateTextLink, oActApp.ApplicationState.CurrentContact.FullName, sACTRemoteURL)
            Case ActGlobal.ActRegion.Company
                GetTextEntity = String.Format(ResACTPlus.templateTextLink, oActApp.ApplicationState.CurrentCompany.Name, sACTRemoteURL)
            Case ActGlobal.ActRegion.Group
                GetTextEntity = String.Format(ResACTPlus.templateTextLink, oActApp.ApplicationState.CurrentGroup.Name, sACTRemoteURL)
            Case ActGlobal.ActRegion.Opportunity
                GetTextEntity = String.Format(ResACTPlus.templateTextLink, oActApp.ApplicationState.CurrentOpportunity.Name, sACTRemoteURL)
        End Select
    End Function

    ''' <summary>
    ''' Combines the region's command resource (argument 0) with the record's ID string (argument 1)
    ''' in one template, so the same command and ID always give the same URL. An unlisted region
    ''' gives an empty URL, which then flows into all three formats.
    ''' </summary>
    Private Function GetACTRemoteURL(ByVal oACTRegion As ActGlobal.ActRegion) As String
        GetACTRemoteURL = String.Empty
        Select Case oACTRegion
            Case ActGlobal.ActRegion.Contact
                GetACTRemoteURL = String.Format(ResACTPlus.templateACTRemotURL, ResACTPlus.cmdShowContact, oActApp.ApplicationState.CurrentContact.ID.ToString())
            Case ActGlobal.ActRegion.Company
                GetACTRemoteURL = String.Format(ResACTPlus.templateACTRemotURL, ResACTPlus.cmdShowCompany, oActApp.ApplicationState.CurrentCompany.ID.ToString())
            Case ActGlobal.ActRegion.Group
                GetACTRemoteURL = String.Format(ResACTPlus.templateACTRemotURL, ResACTPlus.cmdShowGroup, oActApp.ApplicationState.CurrentGroup.ID.ToString())
            Case ActGlobal.ActRegion.Opportunity
                GetACTRemoteURL = String.Format(ResACTPlus.templateACTRemotURL, ResACTPlus.cmdShowOpportunity, oActApp.ApplicationState.CurrentOpportunity.ID.ToString())
        End Select
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Detail-view handlers follow the same pattern: each forwards its own menu item to the Popup
    ''' or Click routine for its region.
    ''' </summary>
    Private Sub ctxContactDetail_CopyContactLink_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactDetail_CopyContactLink.ContextMenu_Popup
        ContactDetail_CopyContactLink_Popup(ctxContactDetail_CopyContactLink)
    End Sub

    Private Sub ctxContactDetail_CopyContactLink_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxContactDetail_CopyContactLink.MenuItem_Click
        ContactDetail_CopyContactLink_Click(ctxContactDetail_CopyContactLink)
    End Sub

    Private Sub ctxCompanyDetail_CopyCompanyLink_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxCompanyDetail_CopyCompanyLink.ContextMenu_Popup
        CompanyDetail_CopyCompanyLink_Popup(ctxCompanyDetail_CopyCompanyLink)
    End Sub

    Private Sub ctxCompanyDetail_CopyCompanyLink_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxCompanyDetail_CopyCompanyLink.MenuItem_Click
        CompanyDetail_CopyCompanyLink_Click(ctxCompanyDetail_CopyCompanyLink)
    End Sub

    Private Sub ctxGroupDetail_CopyGroupLink_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxGroupDetail_CopyGroupLink.ContextMenu_Popup
        GroupDetail_CopyGroupLink_Popup(ctxGroupDetail_CopyGroupLink)
    End Sub

    Private Sub ctxGroupDetail_CopyGroupLink_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxGroupDetail_CopyGroupLink.MenuItem_Click
        GroupDetail_CopyGroupLink_Click(ctxGroupDetail_CopyGroupLink)
    End Sub

    Private Sub ctxOpportunityDetail_CopyOpportunityLink_ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityDetail_CopyOpportunityLink.ContextMenu_Popup
        OpportunityDetail_CopyOpportunityLink_Popup(ctxOpportunityDetail_CopyOpportunityLink)
    End Sub

    Private Sub ctxOpportunityDetail_CopyOpportunityLink_MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxOpportunityDetail_CopyOpportunityLink.MenuItem_Click
        OpportunityDetail_CopyOpportunityLink_Click(ctxOpportunityDetail_CopyOpportunityLink)
    End Sub

End Class
End Namespace
