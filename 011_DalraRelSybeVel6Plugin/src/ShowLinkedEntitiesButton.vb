' Builds a drop-down menu that lists the contacts, companies, groups and opportunities linked to a
' history or note dialog, and opens the chosen list in the ACT application. Each click clears the
' context menu and builds it again. CreateContextMenu picks a builder by entity type, and that
' builder reads four list fields from the dialog by reflection. Each Create...MenuItem then adds
' one entry per non-empty list, stores the list in the entry's Tag and wires a Show... handler
' that reads the Tag back. Errors are collected in m_Err rather than thrown, and the click handler
' shows the message instead of the menu when one is set.
Option Strict Off
Option Explicit On
Imports Act.Framework
Imports Act.UI
Imports System.Windows.Forms
Imports DalraRel.SybeVel6.Plugin.ActPlus
Imports DalraRel.SybeVel6.Plugin.ErrorHandling

Public Class ShowLinkedEntitiesButton
    Inherits System.ComponentModel.Component

    Private m_oCompanyList As Companies.CompanyList
    Private m_oContactList As Contacts.ContactList
    Private m_oGroupList As Groups.GroupList
    Private m_oOpportunityList As Opportunities.OpportunityList
    ''' <summary>
    ''' The dialog whose fields are read. The builder casts it to the history or note dialog type
    ''' matching m_lEntityType, and a mismatch throws inside that builder's Try, so it is recorded
    ''' in m_Err.
    ''' </summary>
    Private m_oEntityDisplayControl As Windows.Forms.Control
    Private m_lEntityType As FrameworkEntityType
    Private m_oACTApp As Act.UI.ActApplication
    Private m_Err As BaseErrorMessage
    ''' <summary>
    ''' Running total of linked records across all entries of one build. It is reset to 0 at the
    ''' start of each build and raised by each Create...MenuItem.
    ''' </summary>
    Private m_lCountLinkedEntities As Integer
    ''' <summary>
    ''' Added to every image index in the Create...MenuItem methods, so one image list serves both
    ''' icon sets.
    ''' </summary>
    Private m_lImageOffsetACTVersion As Integer

    Public ReadOnly Property Err() As BaseErrorMessage
        Get
            Return m_Err
        End Get
    End Property

    ''' <summary>
    ''' The parameterless constructor runs first, before the fields below are assigned.
    ''' </summary>
    Public Sub New(ByVal ACTApp As ActApplication, ByVal EntityDisplayControl As Windows.Forms.Control, ByVal lEntityType As FrameworkEntityType)
        MyClass.New()
        Me.m_Err = New BaseErrorMessage
        Me.m_oACTApp = ACTApp
        Me.m_oEntityDisplayControl = EntityDisplayControl
        Me.m_lEntityType = lEntityType
        Me.m_lCountLinkedEntities = 0
        ' When compareVersion returns 1 against "17", the offset is 0 and the contact icon is
        ' image 0. Any other result gives offset 4, so contacts, companies, opportunities and
        ' groups use images 4, 5, 6 and 7.
        If ActGlobal.compareVersion(ActGlobal.getACTVersion(ACTApp), "17") = 1 Then
            Me.m_lImageOffsetACTVersion = 0
        Else
            Me.m_lImageOffsetACTVersion = 4
        End If


    End Sub

    Public ReadOnly Property Button() As Windows.Forms.Button
        Get
            Return Me.ButtonShowEntities
        End Get
    End Property

    ''' <summary>
    ''' The menu is rebuilt on every click so the counts reflect what the dialog holds at that
    ''' moment.
    ''' </summary>
    Private Sub ButtonMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonShowEntities.Click
        Call CreateContextMenu()
        If Me.m_Err.HasAnError Then
            MsgBox(Me.m_Err.ErrorMessage, MsgBoxStyle.Exclamation)
        Else
            ' The point is relative to the button, so the menu opens at the button's top-left
            ' corner.
            ContextMenuStripMain.Show(Me.ButtonShowEntities, New System.Drawing.Point(0, 0))
        End If
    End Sub

    Private Sub ShowContacts(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The list comes from the clicked item's Tag, not from a field, so each entry opens
        ' exactly the list it was built with. The other three handlers work the same way.
        Call ActGlobal.showContactList(Me.m_oACTApp, CType(CType(sender, System.Windows.Forms.ToolStripItem).Tag, Act.Framework.Contacts.ContactList))
    End Sub

    Private Sub ShowCompanies(ByVal sender As Object, ByVal e As System.EventArgs)
        Call ActGlobal.showCompanyList(Me.m_oACTApp, CType(CType(sender, System.Windows.Forms.ToolStripItem).Tag, Act.Framework.Companies.CompanyList))
    End Sub

    Private Sub ShowGroups(ByVal sender As Object, ByVal e As System.EventArgs)
        Call ActGlobal.showGroupList(Me.m_oACTApp, CType(CType(sender, System.Windows.Forms.ToolStripItem).Tag, Act.Framework.Groups.GroupList))
    End Sub

    Private Sub ShowOpportunities(ByVal sender As Object, ByVal e As System.EventArgs)
        Call ActGlobal.showOpportunityList(Me.m_oACTApp, CType(CType(sender, System.Windows.Forms.ToolStripItem).Tag, Act.Framework.Opportunities.OpportunityList))
    End Sub


    Private Sub CreateContextMenu()
        Me.m_Err.ClearError()
        ' Without clearing, repeated clicks would append a second set of entries.
        If Not (Me.ContextMenuStripMain.Items Is Nothing) Then Call Me.ContextMenuStripMain.Items.Clear()
        Me.m_lCountLinkedEntities = 0
        ' Only Recordhistory and Note build entries. The other types leave the menu empty and set
        ' no error, so the click handler shows an empty menu.
        Select Case m_lEntityType
            Case FrameworkEntityType.Company
            Case FrameworkEntityType.Contact
            Case FrameworkEntityType.Group
            Case FrameworkEntityType.Opportunity
            Case FrameworkEntityType.Recordhistory
                Call Me.CreateHistoryDialogContextMenu()
                If Me.m_lCountLinkedEntities = 0 Then
                End If
            Case FrameworkEntityType.Note
                Call Me.CreateNoteDialogContextMenu()
                If Me.m_lCountLinkedEntities = 0 Then
                End If
        End Select
        ' A builder's failure is followed by a further message about the menu on the same error
        ' object, which the click handler then displays.
        If Me.m_Err.HasAnError Then
            Call Me.m_Err.SetError("Kontextmenü konnte nicht erstellt. werden.")
        End If
    End Sub

    Private Sub CreateHistoryDialogContextMenu()
        Dim oHistoryDialog As Act.UI.History.NuRecordHistoryDialog = Nothing
        Try
            oHistoryDialog = CType(Me.m_oEntityDisplayControl, Act.UI.History.NuRecordHistoryDialog)
            ' The call order fixes the entry order: contacts, companies, groups, opportunities. A
            ' failed cast or field read jumps to the Catch, and entries added before it stay in
            ' the menu. Because the error is set, the click handler shows the message instead of
            ' the menu.
            Call Me.CreateContactMenuItem(CType(Reflect.GetField(oHistoryDialog, "contacts", False).GetValue(oHistoryDialog), Contacts.ContactList))
            Call Me.CreateCompanyMenuItem(CType(Reflect.GetField(oHistoryDialog, "companies", False).GetValue(oHistoryDialog), Companies.CompanyList))
            Call Me.CreateGroupMenuItem(CType(Reflect.GetField(oHistoryDialog, "groups", False).GetValue(oHistoryDialog), Groups.GroupList))
            Call Me.CreateOpportunityMenuItem(CType(Reflect.GetField(oHistoryDialog, "opportunities", False).GetValue(oHistoryDialog), Opportunities.OpportunityList))
        Catch oEx As Exception
            Me.m_Err.SetError(oEx, "Fehler beim Erstellen des Kontextmenüs im Historiendialog.")
        End Try
    End Sub

    Private Sub CreateNoteDialogContextMenu()
        Dim oNotizDialog As Act.UI.Notes.NuInsertNoteDialog = Nothing
        Try
            oNotizDialog = CType(Me.m_oEntityDisplayControl, Act.UI.Notes.NuInsertNoteDialog)
            ' Same four field reads as the history builder, applied to the note dialog.
            Call Me.CreateContactMenuItem(CType(Reflect.GetField(oNotizDialog, "contacts", False).GetValue(oNotizDialog), Contacts.ContactList))
            Call Me.CreateCompanyMenuItem(CType(Reflect.GetField(oNotizDialog, "companies", False).GetValue(oNotizDialog), Companies.CompanyList))
            Call Me.CreateGroupMenuItem(CType(Reflect.GetField(oNotizDialog, "groups", False).GetValue(oNotizDialog), Groups.GroupList))
            Call Me.CreateOpportunityMenuItem(CType(Reflect.GetField(oNotizDialog, "opportunities", False).GetValue(oNotizDialog), Opportunities.OpportunityList))
        Catch oEx As Exception
            Me.m_Err.SetError(oEx, "Fehler beim Erstellen des Kontextmenüs im Notizdialog.")
        End Try

    End Sub

    ''' <summary>
    ''' A list that is Nothing or has no members adds no entry and leaves the count unchanged. For
    ''' example, 3 contacts add 3 to m_lCountLinkedEntities. They also add one entry whose text is
    ''' GotoContactWithNum formatted with 3 and whose icon is image 0 plus the version offset.
    ''' </summary>
    Private Sub CreateContactMenuItem(ByVal oContactList As Contacts.ContactList)
        If Not (oContactList Is Nothing) Then
            If oContactList.Count > 0 Then
                Me.m_lCountLinkedEntities += oContactList.Count
                Dim oMenuItem As System.Windows.Forms.ToolStripItem = Me.ContextMenuStripMain.Items.Add(String.Format(ResACTPlus.GotoContactWithNum, oContactList.Count),
                                                                                    Me.ImageListSmallIcons.Images(0 + Me.m_lImageOffsetACTVersion),
                                                                                    AddressOf ShowContacts)
                oMenuItem.Tag = oContactList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Company entries use image 1 plus the offset.
    ''' </summary>
    Private Sub CreateCompanyMenuItem(ByVal oCompanyList As Companies.CompanyList)
        If Not (oCompanyList Is Nothing) Then
            If oCompanyList.Count > 0 Then
                Me.m_lCountLinkedEntities += oCompanyList.Count
                Dim oMenuItem As System.Windows.Forms.ToolStripItem = Me.ContextMenuStripMain.Items.Add(String.Format(ResACTPlus.GotoCompanyWithNum, oCompanyList.Count),
                                                                                                                Me.ImageListSmallIcons.Images(1 + Me.m_lImageOffsetACTVersion),
                                                                                                                AddressOf ShowCompanies)
                oMenuItem.Tag = oCompanyList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Group entries use image 3, while opportunities use 2. The image order therefore differs from
    ''' the menu order.
    ''' </summary>
    Private Sub CreateGroupMenuItem(ByVal oGroupList As Groups.GroupList)
        If Not (oGroupList Is Nothing) Then
            If oGroupList.Count > 0 Then
                Me.m_lCountLinkedEntities += oGroupList.Count
                Dim oMenuItem As System.Windows.Forms.ToolStripItem = Me.ContextMenuStripMain.Items.Add(String.Format(ResACTPlus.GotoGroupWithNum, oGroupList.Count),
                                                                                                                Me.ImageListSmallIcons.Images(3 + Me.m_lImageOffsetACTVersion),
                                                                                                                AddressOf ShowGroups)
                oMenuItem.Tag = oGroupList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opportunity entries use image 2 plus the offset. The list is stored in Tag for
    ''' ShowOpportunities.
    ''' </summary>
    Private Sub CreateOpportunityMenuItem(ByVal oOpportunityList As Opportunities.OpportunityList)
        If Not (oOpportunityList Is Nothing) Then
            If oOpportunityList.Count > 0 Then
                Me.m_lCountLinkedEntities += oOpportunityList.Count
                Dim oMenuItem As System.Windows.Forms.ToolStripItem = Me.ContextMenuStripMain.Items.Add(String.Format(ResACTPlus.GotoOpportunityWithNum, oOpportunityList.Count),
                                                                                                                Me.ImageListSmallIcons.Images(2 + Me.m_lImageOffsetACTVersion),
                                                                                                                AddressOf ShowOpportunities)
                oMenuItem.Tag = oOpportunityList
            End If
        End If
    End Sub


End Class
