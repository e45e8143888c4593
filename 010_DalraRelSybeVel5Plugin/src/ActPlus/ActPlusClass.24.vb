' Adds a context-menu command to a contact's notes, opportunities and activities tabs that links
' the one selected record to the company of the current contact. It also adds a
' show-linked-entities button to the history and note dialogs. Each Popup method finds the current
' contact's company, puts that company's name in the menu text, and enables the item only when the
' selected record is not yet linked to it. The matching Click method repeats those checks at click
' time, asks for confirmation and then writes the link. The private handlers at the end forward
' each context menu item's ContextMenu_Popup and MenuItem_Click events to these methods.
' ACTPlusPatchManager runs separately: DoPatches picks a patch by name, each patch inserts the
' button into the dialog's first child TableLayoutPanel at most once, and failures are stored in
' the inherited error state instead of being thrown.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Act.Shared
Imports Act.Shared.Windows.Forms
Imports Act.Framework
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Activities
Imports Act.Framework.Notes
Imports Act.Framework.Opportunities
Imports Act.Framework.Projects
Imports Act.Framework.ExternalData
Imports Act.UI
Imports Act.UI.Calendar
Imports Act.UI.Calendar.Data
Imports Act.UI.Calendar.Views
Imports Act.UI.Widgets
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.Entity
Imports DalraRel.SybeVel5.Plugin.ActPlusTelefon
Imports DalraRel.SybeVel5.Plugin.ErrorHandling

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements IPlugin
        Implements IHasErrorManager

#Region "Property"
#End Region 'Property

#Region "Public Events"
        ''' <summary>
        ''' Prepares the notes-tab item each time the menu opens. Enabling needs a notes striker,
        ''' exactly one selected note, a current contact whose CompanyID is not Guid.Empty, a lookup
        ''' that returns exactly one company, and that company missing from the note's CompanyList;
        ''' a Nothing list counts as missing. Example: the contact belongs to company Alpha and the
        ''' note lists no companies, so the text becomes LinkToCompanyOfContactWithInfo formatted
        ''' with Alpha and the item is enabled. If the note already lists Alpha, the text still
        ''' names Alpha but the item is disabled.
        ''' </summary>
        Public Sub TabNotes_LinkToCompanyOfContact_Popup(ctxMenuItem As ActContextMenuItem)
            Try
                'Abbruch
                If (ctxMenuItem.MenuItem Is Nothing) Then
                    Return
                End If

                Dim boolCreate As Boolean
                Dim strCompanyName As String
                Dim ActCompany As Act.Framework.Companies.Company
                Dim ActCompanyList As Act.Framework.Companies.CompanyList

                ' These defaults make any failed check below leave the item disabled with the
                ' plain text.
                boolCreate = False
                strCompanyName = Nothing

                ' The nested checks stop at the first one that fails, and the defaults above then
                ' stay in place.
                If (Not ctxMenuItem.NotesStriker Is Nothing) Then
                    If (ctxMenuItem.NotesStriker.SelectedNotes.Count = 1) Then
                        If (Not oActApp.ApplicationState.CurrentContact Is Nothing) Then
                            If (Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(System.Guid.Empty)) Then
                                ' The company is fetched by the contact's CompanyID alone. A
                                ' Nothing result, or a list with zero or several entries, is
                                ' treated as no company.
                                ActCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, New System.Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
                                If (Not ActCompanyList Is Nothing) Then
                                    If (ActCompanyList.Count = 1) Then
                                        ActCompany = ActCompanyList.Item(0)
                                        If (Not ActCompany Is Nothing) Then
                                            ' The name is set as soon as the company is found, so
                                            ' the text names the company even when the item ends
                                            ' up disabled because the link already exists.
                                            strCompanyName = ActCompany.Name
                                            'Unterfirma hinzufügen
                                            If (ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList Is Nothing) Then
                                                boolCreate = True
                                            Else
                                                ' The Contains method of the note's CompanyList
                                                ' decides whether the company is already linked.
                                                If (Not ctxMenuItem.NotesStriker.SelectedNotes.Item(0).CompanyList.Contains(ActCompany)) Then
                                                    boolCreate = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' An empty or unset name means an earlier check failed, so the generic text is
                ' used. Otherwise the format string gets the company name as its only argument.
                If (String.IsNullOrEmpty(strCompanyName)) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
                End If

                ctxMenuItem.MenuItem.Enabled = boolCreate
                ' ItemsChanged is called by name on the context menu through the Reflect helper,
                ' with 0 as its single argument. It runs after the text and enabled state are set,
                ' on every popup, including when the item stays disabled.
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As System.Exception
                ' Any exception is only shown in a message box with the method name and the full
                ' exception text. It is not rethrown, so the menu still opens.
                MsgBox("Fehler in ActPlusClass.TabNotes_LinkToCompanyOfContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Links the note when the item is clicked. It repeats the popup's checks against the
        ''' selection and contact as they are at click time. Before changing anything it asks a
        ''' Yes/No question that names the entity type and the company.
        ''' </summary>
        Public Sub TabNotes_LinkToCompanyOfContact_Click(ctxMenuItem As ActContextMenuItem)
            Try
                'Abbruch
                If (ctxMenuItem.NotesStriker Is Nothing) Then
                    Return
                End If

                Dim ActCompany As Act.Framework.Companies.Company
                Dim ActCompanyList As Act.Framework.Companies.CompanyList

                If (Not ctxMenuItem.NotesStriker Is Nothing) Then
                    If (ctxMenuItem.NotesStriker.SelectedNotes.Count = 1) Then
                        If (Not oActApp.ApplicationState.CurrentContact Is Nothing) Then
                            If (Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(System.Guid.Empty)) Then
                                ActCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, New System.Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
                                If (Not ActCompanyList Is Nothing) Then
                                    If (ActCompanyList.Count = 1) Then
                                        ActCompany = ActCompanyList.Item(0)
                                        If (Not ActCompany Is Nothing) Then
                                            ' Only a Yes answer continues; No leaves the note
                                            ' unchanged.
                                            If (MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, ResSybeVel.Note, ActCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes) Then
                                                ' The status form gets a title, text and logo and is
                                                ' passed to addCompany; this method does not show
                                                ' it.
                                                Dim oForm As New StatusForm1
                                                oForm.lblTitle.Text = "ACTPlus"
                                                oForm.lblInfo1.Text = ResACTPlus.LinkToCompanyOfContact
                                                oForm.lblInfo2.Text = String.Empty
                                                oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                                                ' The note's existing companies are loaded into the
                                                ' wrapper list first, so addCompany adds to the
                                                ' current links instead of starting from an empty
                                                ' list.
                                                Dim oList As New ActCompanyList(oActApp)
                                                oList.loadByCompanyList(ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList)
                                                'Unterfirma hinzufügen
                                                oList.addCompany(oForm, ActCompany)
                                                ' The combined list is assigned to the note before
                                                ' Update is called, so the changed company list is
                                                ' written with the note.
                                                ctxMenuItem.NotesStriker.SelectedNotes(0).CompanyList = oList.List
                                                ctxMenuItem.NotesStriker.SelectedNotes(0).Update()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As System.Exception
                MsgBox("Fehler in ActPlusClass.TabNotes_LinkToCompanyOfContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the notes popup rules to the opportunities tab. Exactly one opportunity must be
        ''' selected, checked through the array Length. The existing links come from
        ''' GetCompanies(Nothing), and a Nothing result counts as not linked.
        ''' </summary>
        Public Sub TabOpportunity_LinkToCompanyOfContact_Popup(ctxMenuItem As ActContextMenuItem)
            Try
                'Abbruch
                If (ctxMenuItem.MenuItem Is Nothing) Then
                    Return
                End If

                Dim boolCreate As Boolean
                Dim strCompanyName As String
                Dim ActCompany As Act.Framework.Companies.Company
                Dim ActCompanyList As Act.Framework.Companies.CompanyList
                Dim oCompanyList As Act.Framework.Companies.CompanyList

                boolCreate = False
                strCompanyName = Nothing

                ' A missing opportunity striker leaves the defaults, so the item shows the generic
                ' text and stays disabled.
                If (Not ctxMenuItem.OpportunityStriker Is Nothing) Then
                    If (ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then
                        If (Not oActApp.ApplicationState.CurrentContact Is Nothing) Then
                            If (Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(System.Guid.Empty)) Then
                                ActCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, New System.Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
                                If (Not ActCompanyList Is Nothing) Then
                                    If (ActCompanyList.Count = 1) Then
                                        ActCompany = ActCompanyList.Item(0)
                                        If (Not ActCompany Is Nothing) Then
                                            strCompanyName = ActCompany.Name
                                            'Unterfirma hinzufügen
                                            oCompanyList = ctxMenuItem.OpportunityStriker.SelectedOpportunities.Item(0).GetCompanies(Nothing)
                                            If (oCompanyList Is Nothing) Then
                                                boolCreate = True
                                            Else
                                                If (Not oCompanyList.Contains(ActCompany)) Then
                                                    boolCreate = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                If (String.IsNullOrEmpty(strCompanyName)) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
                End If

                ctxMenuItem.MenuItem.Enabled = boolCreate
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As System.Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCompanyOfContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Handles the click on the opportunities tab, with the same checks and confirmation as the
        ''' notes click. The link is written through the opportunity's own UpdateCompanies, not the
        ''' ActCompanyList wrapper, and no status form or Update call is used.
        ''' </summary>
        Public Sub TabOpportunity_LinkToCompanyOfContact_Click(ctxMenuItem As ActContextMenuItem)
            Try
                'Abbruch
                If (ctxMenuItem.OpportunityStriker Is Nothing) Then
                    Return
                End If

                Dim ActCompany As Act.Framework.Companies.Company
                Dim ActCompanyList As Act.Framework.Companies.CompanyList

                If (Not ctxMenuItem.OpportunityStriker Is Nothing) Then
                    If (ctxMenuItem.OpportunityStriker.SelectedOpportunities.Length = 1) Then
                        If (Not oActApp.ApplicationState.CurrentContact Is Nothing) Then
                            If (Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(System.Guid.Empty)) Then
                                ActCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, New System.Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
                                If (Not ActCompanyList Is Nothing) Then
                                    If (ActCompanyList.Count = 1) Then
                                        ActCompany = ActCompanyList.Item(0)
                                        If (Not ActCompany Is Nothing) Then
                                            If (MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, ResSybeVel.Opportunity, ActCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes) Then
                                                ' A one-element array holding only the current
                                                ' contact's CompanyID is passed. The opportunity's
                                                ' current companies are not read first, so what
                                                ' happens to companies already linked depends on how
                                                ' UpdateCompanies treats this array.
                                                Dim Companies(0) As System.Guid
                                                Companies(0) = oActApp.ApplicationState.CurrentContact.CompanyID
                                                'Unterfirma hinzufügen
                                                ctxMenuItem.OpportunityStriker.SelectedOpportunities.Item(0).UpdateCompanies(Companies, Nothing)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As System.Exception
                MsgBox("Fehler in ActPlusClass.TabOpportunity_LinkToCompanyOfContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Handles the popup on the activities tab. The selection is read from the tab page by
        ''' calling its GetSelectedActivities method through reflection, not from a striker. The
        ''' enabling and text rules are the same as in the notes popup.
        ''' </summary>
        Public Sub TabActivities_LinkToCompanyOfContact_Popup(ctxMenuItem As ActContextMenuItem)
            Try
                'Abbruch
                If (ctxMenuItem.MenuItem Is Nothing) Then
                    Return
                End If

                Dim boolCreate As Boolean
                Dim strCompanyName As String
                Dim Objekt As Object
                Dim ActiveActivities() As Act.Framework.Activities.Activity
                Dim ActCompany As Act.Framework.Companies.Company
                Dim ActCompanyList As Act.Framework.Companies.CompanyList

                boolCreate = False
                strCompanyName = Nothing

                ' The tab page is held as Object because it is used only as the target of the
                ' reflected call.
                Objekt = ctxMenuItem.TabPage
                If (Not Objekt Is Nothing) Then
                    ' TryCast gives Nothing when the reflected call returns nothing or something
                    ' other than an Activity array. The Nothing test that follows then leaves the
                    ' item disabled.
                    ActiveActivities = TryCast(Reflect.InvokeMethod(Objekt, "GetSelectedActivities", Nothing, False), Act.Framework.Activities.Activity())
                    If (Not ActiveActivities Is Nothing AndAlso ActiveActivities.Length = 1) Then
                        ' A selection array holding a Nothing entry is also treated as no
                        ' selection.
                        If (Not ActiveActivities(0) Is Nothing) Then
                            If (Not oActApp.ApplicationState.CurrentContact Is Nothing) Then
                                If (Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(System.Guid.Empty)) Then
                                    ActCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, New System.Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
                                    If (Not ActCompanyList Is Nothing) Then
                                        If (ActCompanyList.Count = 1) Then
                                            ActCompany = ActCompanyList.Item(0)
                                            If (Not ActCompany Is Nothing) Then
                                                strCompanyName = ActCompany.Name
                                                'Unterfirma hinzufügen
                                                If (ActiveActivities(0).GetCompanies() Is Nothing) Then
                                                    boolCreate = True
                                                Else
                                                    If (Not ActiveActivities(0).GetCompanies().Contains(ActCompany)) Then
                                                        boolCreate = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                If (String.IsNullOrEmpty(strCompanyName)) Then
                    ctxMenuItem.MenuItem.Text = ResACTPlus.LinkToCompanyOfContact
                Else
                    ctxMenuItem.MenuItem.Text = String.Format(ResACTPlus.LinkToCompanyOfContactWithInfo, strCompanyName)
                End If

                ctxMenuItem.MenuItem.Enabled = boolCreate
                Reflect.InvokeMethod(ctxMenuItem.ContextMenu, "ItemsChanged", New Object() {0}, False)
            Catch ex As System.Exception
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCompanyOfContact_Popup()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub
        ''' <summary>
        ''' Handles the click on the activities tab. It reads the selection through reflection like
        ''' its popup and repeats the popup's checks, but it has no early return for a missing menu
        ''' item. After confirmation it loads the existing companies, adds the contact's company,
        ''' stores the result with SetCompanies and calls Update.
        ''' </summary>
        Public Sub TabActivities_LinkToCompanyOfContact_Click(ctxMenuItem As ActContextMenuItem)
            Try
                Dim Index As Int32 = 0
                Dim Objekt As Object
                Dim ActiveActivities() As Activity
                Dim ActCompany As Act.Framework.Companies.Company
                Dim ActCompanyList As Act.Framework.Companies.CompanyList

                ' Without a tab page nothing is read or changed, and no message is shown.
                Objekt = ctxMenuItem.TabPage
                If (Not Objekt Is Nothing) Then
                    ActiveActivities = TryCast(Reflect.InvokeMethod(Objekt, "GetSelectedActivities", Nothing, False), Activity())
                    If (Not ActiveActivities Is Nothing AndAlso ActiveActivities.Length = 1) Then
                        If (Not ActiveActivities(0) Is Nothing) Then
                            If (Not oActApp.ApplicationState.CurrentContact Is Nothing) Then
                                If (Not oActApp.ApplicationState.CurrentContact.CompanyID.Equals(System.Guid.Empty)) Then
                                    ActCompanyList = oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, New System.Guid() {oActApp.ApplicationState.CurrentContact.CompanyID})
                                    If (Not ActCompanyList Is Nothing) Then
                                        If (ActCompanyList.Count = 1) Then
                                            ActCompany = ActCompanyList.Item(0)
                                            If (Not ActCompany Is Nothing) Then
                                                ' The question names the Activity entity type and
                                                ' the company, as in the other click methods.
                                                If (MsgBox(String.Format(ResACTPlus.QuestionLinkToCompanyOfContact, ResSybeVel.Activity, ActCompany.Name), MsgBoxStyle.YesNo, ResACTPlus.TitleLinkToCompanyOfContact) = MsgBoxResult.Yes) Then
                                                    Dim oForm As New StatusForm1
                                                    oForm.lblTitle.Text = "ACTPlus"
                                                    ' This status form shows LinkToCurrentCompany, while
                                                    ' the notes click shows LinkToCompanyOfContact.
                                                    oForm.lblInfo1.Text = ResACTPlus.LinkToCurrentCompany
                                                    oForm.lblInfo2.Text = String.Empty
                                                    oForm.picIcon.Image = ResACTPlus.Logo32_ACTPlus

                                                    Dim oList As New ActCompanyList(oActApp)
                                                    ' As with notes, the existing companies are loaded
                                                    ' first so the contact's company is added to them.
                                                    ' SetCompanies then stores the result before Update
                                                    ' is called.
                                                    oList.loadByCompanyList(ActiveActivities(0).GetCompanies())
                                                    'Unterfirma hinzufügen
                                                    oList.addCompany(oForm, ActCompany)
                                                    ActiveActivities(0).SetCompanies(oList.List)
                                                    ActiveActivities(0).Update()
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As System.Exception
                ' Errors are reported in a message box and not rethrown, so a failure partway
                ' through may leave the activity unchanged without any other signal.
                MsgBox("Fehler in ActPlusClass.TabActivities_LinkToCompanyOfContact_Click()" & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Sub
#End Region 'Public Events


        ''' <summary>
        ''' Each pair of private handlers ties the Popup and Click events of one context menu item
        ''' field to the public method for its tab, passing that field as the argument. Because the
        ''' public methods take the item as a parameter, one method serves every item that uses it.
        ''' </summary>
        Private Sub ctxContactHistory_LinkToCompanyOfContact_ContextMenu_Popup(sender As Object, e As System.EventArgs) Handles ctxContactHistory_LinkToCompanyOfContact.ContextMenu_Popup
            TabHistory_LinkToCompanyOfContact_Popup(ctxContactHistory_LinkToCompanyOfContact)
        End Sub

        Private Sub ctxContactHistory_LinkToCompanyOfContact_MenuItem_Click(sender As Object, e As System.EventArgs) Handles ctxContactHistory_LinkToCompanyOfContact.MenuItem_Click
            TabHistory_LinkToCompanyOfContact_Click(ctxContactHistory_LinkToCompanyOfContact)
        End Sub


        Private Sub ctxContactNotes_LinkToCompanyOfContact_ContextMenu_Popup(sender As Object, e As System.EventArgs) Handles ctxContactNotes_LinkToCompanyOfContact.ContextMenu_Popup
            TabNotes_LinkToCompanyOfContact_Popup(ctxContactNotes_LinkToCompanyOfContact)
        End Sub

        Private Sub ctxContactNotes_LinkToCompanyOfContact_MenuItem_Click(sender As Object, e As System.EventArgs) Handles ctxContactNotes_LinkToCompanyOfContact.MenuItem_Click
            TabNotes_LinkToCompanyOfContact_Click(ctxContactNotes_LinkToCompanyOfContact)
        End Sub

        Private Sub ctxContactOpportunity_LinkToCompanyOfContact_ContextMenu_Popup(sender As Object, e As System.EventArgs) Handles ctxContactOpportunity_LinkToCompanyOfContact.ContextMenu_Popup
            TabOpportunity_LinkToCompanyOfContact_Popup(ctxContactOpportunity_LinkToCompanyOfContact)
        End Sub

        Private Sub ctxContactOpportunity_LinkToCompanyOfContact_MenuItem_Click(sender As Object, e As System.EventArgs) Handles ctxContactOpportunity_LinkToCompanyOfContact.MenuItem_Click
            TabOpportunity_LinkToCompanyOfContact_Click(ctxContactOpportunity_LinkToCompanyOfContact)
        End Sub

        Private Sub ctxContactActivities_LinkToCompanyOfContact_ContextMenu_Popup(sender As Object, e As System.EventArgs) Handles ctxContactActivities_LinkToCompanyOfContact.ContextMenu_Popup
            TabActivities_LinkToCompanyOfContact_Popup(ctxContactActivities_LinkToCompanyOfContact)
        End Sub

        Private Sub ctxContactActivities_LinkToCompanyOfContact_MenuItem_Click(sender As Object, e As System.EventArgs) Handles ctxContactActivities_LinkToCompanyOfContact.MenuItem_Click
            TabActivities_LinkToCompanyOfContact_Click(ctxContactActivities_LinkToCompanyOfContact)
        End Sub
    End Class 'ActPlusClass

    ''' <summary>
    ''' Adds a show-linked-entities button to Act's history and note dialogs. Nothing is thrown to
    ''' the caller: each failure is recorded with SetError from BaseErrorMessage and the patch stops
    ''' there, so callers check the inherited error state after DoPatches.
    ''' </summary>
    Public Class ACTPlusPatchManager
        Inherits BaseErrorMessage

        ''' <summary>
        ''' The application passed to every ShowLinkedEntitiesButton that the patches create.
        ''' </summary>
        Private m_oACTApp As Act.UI.ActApplication

        ''' <summary>
        ''' Liste mit dem Namen der zuprüfenden Elemente
        ''' </summary>
#Region "ACTPlusPatchName"
        ''' <summary>
        ''' Zeigt die zugeordnete Firma unter dem Historienformular an
        ''' </summary>
#Region "HistoryFormShowEntities"
        ''' <summary>
        ''' These values are what DoPatches compares the patch name against. A name that matches
        ''' neither value makes DoPatches do nothing except clear the error.
        ''' </summary>
        Private m_cHistoryFormShowEntities As String = "HistoryFormShowEntities"
#End Region
        ''' <summary>
        ''' Zeigt die zugeordnete Firma unter dem Notizformular an
        ''' </summary>
#Region "NoteFormShowEntities"
        Private m_cNoteFormShowEntities As String = "NoteFormShowEntities"
#End Region
#End Region

        ''' <summary>
        ''' This name is given to each created button and looked up with ContainsKey in the dialog's
        ''' layout panel. A control with this name already in the panel makes a later patch of the
        ''' same dialog return early.
        ''' </summary>
        Private m_cButtonShowLinkedEntitiesName As String = "ButtonShowLinkedEntities"

        ''' <summary>
        ''' Only stores the application; no dialog is touched until DoPatches is called.
        ''' </summary>
        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub

        ''' <summary>
        ''' Erstellt/Ausbessert alle Menüpunkte
        ''' </summary>
        ''' <param name="ACTPlusPatchName"></param>
        ''' <param name="RootControl">Vom Menü abgeleitetes Kontextmenü</param>
        Public Sub DoPatches(ByVal ACTPlusPatchName As String, ByVal RootControl As Control)
            ' The error is cleared first, so HasAnError afterwards reflects only this call.
            Me.ClearError()

            ' There is no Case Else, so an unknown name falls through with no error set.
            Select Case ACTPlusPatchName
#Region "HistoryFormShowEntities"
                Case m_cHistoryFormShowEntities
                    Me.PatchHistorieFormShowEntities(RootControl)
#End Region
#Region "NoteFormShowEntities"
                Case m_cNoteFormShowEntities
                    Me.PatchNoteFormShowEntities(RootControl)
#End Region
            End Select

            ' When the patch recorded an error, SetError is called again with a message naming the
            ' patch. Example: a failed note patch gives "Fehler beim ACTPlusPatch
            ' 'NoteFormShowEntities'.". BaseErrorMessage decides how this combines with the
            ' earlier message.
            If Me.HasAnError Then Me.SetError("Fehler beim ACTPlusPatch '{0}'.", ACTPlusPatchName)
        End Sub

        ''' <summary>
        ''' Zeigt die zugeordnete Firma unter dem Historienformular an
        ''' </summary>
        ''' <param name="RootControl"></param>
        Private Sub PatchHistorieFormShowEntities(ByVal RootControl As Control)
            ' Patches the history dialog. The root control must be a NuRecordHistoryDialog whose
            ' first child is a TableLayoutPanel. Otherwise an error is recorded and nothing
            ' changes.
            Dim oActNuRecordHistoryDialog As Act.UI.History.NuRecordHistoryDialog
            Try
                ' DirectCast throws when the type is wrong; the catch turns that into a recorded
                ' error and an early return.
                oActNuRecordHistoryDialog = DirectCast(RootControl, Act.UI.History.NuRecordHistoryDialog)
            Catch ex As Exception     'System.InvalidCastException
                Me.SetError(ex, "Fehler beim Ermitteln des NuRecordHistoryDialogs.")
                Return
            End Try
            Dim oActTableLayoutPanel As TableLayoutPanel
            Try
                ' Controls(0) is taken as the dialog's layout panel. An empty control collection
                ' and a first control of another type both end here with a recorded error.
                oActTableLayoutPanel = DirectCast(oActNuRecordHistoryDialog.Controls(0), TableLayoutPanel)
            Catch ex As Exception     '(System.ArgumentOutOfRangeException, System.InvalidCastException)
                Me.SetError(ex, "Fehler beim Ermitteln des TableLayoutPanels vom NuRecordHistoryDialog.")
                Return
            End Try
            ' Returning without an error makes a repeated patch of the same dialog a no-op once a
            ' control with that name is present.
            If oActTableLayoutPanel.Controls.ContainsKey(m_cButtonShowLinkedEntitiesName) Then Return
            Dim ShowLinkedEntitiesButton1 As ShowLinkedEntitiesButton
            Try
                ' The button is built for the History entity type. Its name is set right after
                ' construction, before anything is placed in the panel.
                ShowLinkedEntitiesButton1 = New ShowLinkedEntitiesButton(m_oACTApp, oActNuRecordHistoryDialog, FrameworkEntityType.History)
                ShowLinkedEntitiesButton1.Button.Name = m_cButtonShowLinkedEntitiesName
            Catch ex As Exception
                Me.SetError(ex, "Fehler beim Erstellen des ShowLinkedEntitiesButton.")
                Return
            End Try
            Try
                ' Layout is suspended on the dialog while the control is added, so the dialog lays
                ' itself out once, at ResumeLayout.
                DirectCast(oActNuRecordHistoryDialog, Control).SuspendLayout()
                ' TableLayoutPanel.Controls.Add takes the column and then the row, so the control
                ' goes to column 6, row 6 of the history dialog's panel.
                oActTableLayoutPanel.Controls.Add(ShowLinkedEntitiesButton1.ButtonShowEntities, 6, 6)
                DirectCast(oActNuRecordHistoryDialog, Control).ResumeLayout()
            Catch ex As Exception     'System.ArgumentOutOfRangeException
                Me.SetError(ex, "Fehler beim Hinzufügen des ShowLinkedEnititiesButton.")
            End Try
        End Sub
        ''' <summary>
        ''' Zeigt die zugeordnete Firma unter dem Notizformular an
        ''' </summary>
        ''' <param name="RootControl"></param>
        Private Sub PatchNoteFormShowEntities(ByVal RootControl As Control)
            ' Patches the note dialog with the same steps as the history patch. The root is a
            ' NuInsertNoteDialog, the button uses the Note entity type, and the target cell
            ' differs.
            Dim oActNuInsertNoteDialog As Act.UI.Notes.NuInsertNoteDialog
            Try
                oActNuInsertNoteDialog = DirectCast(RootControl, Act.UI.Notes.NuInsertNoteDialog)
            Catch ex As Exception     ' System.InvalidCastException
                Me.SetError(ex, "Fehler beim Ermitteln des NuInsertNoteDialog.")
                Return
            End Try
            Dim oActTableLayoutPanel As TableLayoutPanel
            Try
                ' The same rule applies as in the history patch: the first child control must be
                ' the TableLayoutPanel, or an error is recorded.
                oActTableLayoutPanel = DirectCast(oActNuInsertNoteDialog.Controls(0), TableLayoutPanel)
            Catch ex As Exception     '(System.ArgumentOutOfRangeException, System.InvalidCastException)
                Me.SetError(ex, "Fehler beim Ermitteln des TableLayoutPanels vom NuInsertNoteDialog.")
                Return
            End Try
            ' An existing control with the button name ends the patch without an error, so the
            ' button is never added twice.
            If oActTableLayoutPanel.Controls.ContainsKey(m_cButtonShowLinkedEntitiesName) Then Return
            Dim ShowLinkedEntitiesButton1 As ShowLinkedEntitiesButton
            Try
                ' The Note entity type is passed here, where the history patch passes History.
                ShowLinkedEntitiesButton1 = New ShowLinkedEntitiesButton(m_oACTApp, oActNuInsertNoteDialog, FrameworkEntityType.Note)
                ShowLinkedEntitiesButton1.Button.Name = m_cButtonShowLinkedEntitiesName
            Catch ex As Exception
                Me.SetError(ex, "Fehler beim Erstellen des ShowLinkedEntitiesButton.")
                Return
            End Try
            Try
                DirectCast(oActNuInsertNoteDialog, Control).SuspendLayout()
                ' This places the control at column 5, row 5 of the note dialog's panel, one cell
                ' earlier in each direction than in the history dialog.
                oActTableLayoutPanel.Controls.Add(ShowLinkedEntitiesButton1.ButtonShowEntities, 5, 5)
                DirectCast(oActNuInsertNoteDialog, Control).ResumeLayout()
            Catch ex As Exception     'System.ArgumentOutOfRangeException
                ' Errors while adding are recorded and not rethrown, so DoPatches then adds its
                ' patch-level message.
                Me.SetError(ex, "Fehler beim Hinzufügen des ShowLinkedEnititiesButton.")
            End Try
        End Sub

    End Class 'ACTPlusPatchManager

End Namespace 'DalraRel.SybeVel5.Plugin.ActPlus
