' Wraps one ACT! company list and builds new lists from it. A list can be loaded from a given
' list, the current view, all companies or the selected companies, or built by adding one company,
' by intersection, union or inversion of other wrappers, and turned into a contact list. Each long
' operation follows one pattern: a public method stores its inputs in fields, resets _Cancel,
' wires the status form's StartEvent to the matching *_Start handler and its CancelEvent to
' Cancel, then shows the form modally. The handler loops with Application.DoEvents so that Cancel
' can set the flag, and writes its result into _CompanyList or _ContactList. Company results are
' built by tagging companies in a fetched company list and asking the company manager for the
' tagged companies, sorted like the current company view. The fields carry state between the
' public method and its handler, so one operation must finish before another starts on the same
' instance.
Imports System.Collections.Generic

Imports Act.Framework
Imports Act.Framework.Collections
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Shared.Collections

Imports Act.UI

Namespace Entity
''' <summary>
''' Holds one CompanyList in _CompanyList; every load, set operation and addCompany replaces it, and
''' other instances' lists are read only through their List property.
''' </summary>
Public Class ActCompanyList
    Implements IHasErrorManager

#Region "Private Fields"
    ''' <summary>
    ''' Supplies the framework managers, the application state whose current lists provide sort
    ''' criteria, and the owner window for the status dialogs.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    Private oErrorManager As IErrorManager

    Private _CompanyList As CompanyList

    Private oContactManager As ContactManager
    Private oGroupManager As GroupManager
    Private oCompanyManager As CompanyManager

    ''' <summary>
    ''' Set only by Cancel and reset to False by each public method before its dialog opens; the
    ''' *_Start loops poll it after Application.DoEvents and leave early when it is True.
    ''' </summary>
    Private _Cancel As Boolean

    ''' <summary>
    ''' Input of loadInvert only: the wrapper whose companies are filtered.
    ''' </summary>
    Private _TargetList As ActCompanyList

    ''' <summary>
    ''' Operand lists stored by loadIntersection, loadUnion or loadInvert for the matching handler.
    ''' </summary>
    Private _ActCompanyListArray As ActCompanyList()

    ''' <summary>
    ''' Result slot of getContacts_Start; it stays Nothing when that handler is cancelled or fails.
    ''' </summary>
    Private _ContactList As ActContactList

    ''' <summary>
    ''' Company handed from addCompany to addCompany_Start.
    ''' </summary>
    Private _Company As Company

#End Region

#Region "Public Properties"
    Public ReadOnly Property List As CompanyList
        Get
            Return _CompanyList
        End Get
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements DalraRel.SybeVel5.Plugin.IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' If actApp is Nothing, only an error is recorded; the manager fields stay Nothing, and later
    ''' calls that use them fail into their own catch blocks.
    ''' </summary>
    Sub New(ByRef actApp As ActApplication)
        Try
            oActApp = actApp

            Try
                ' The error manager is labelled with the runtime type name so its messages show
                ' which class raised them.
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception

            End Try

            If Not oActApp Is Nothing Then
                oContactManager = oActApp.ActFramework.Contacts
                oGroupManager = oActApp.ActFramework.Groups
                oCompanyManager = oActApp.ActFramework.Companies
            Else
                Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Load"
    ''' <summary>
    ''' Stores a reference to the caller's list; no copy is made and no re-sorting takes place.
    ''' </summary>
    Function loadByCompanyList(ByVal CompanyList As CompanyList) As Integer
        Try
            _CompanyList = CompanyList
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadByCompanyList()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Takes over the list shown in the current company view, with that view's order.
    ''' </summary>
    Function loadCurrentCompanyList() As Integer
        Try
            _CompanyList = oActApp.ApplicationState.CurrentCompanyList
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadCurrentCompanyList()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Loads all companies through the company manager, using the given sort criteria.
    ''' </summary>
    Function loadAllCompanies(ByVal oSortCriteria() As SortCriteria) As Integer
        Try
            _CompanyList = oCompanyManager.GetCompanies(oSortCriteria)
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadAllCompanies()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' StartEvent runs addCompany_Start and CancelEvent runs Cancel. The method returns False only
    ''' when the user cancelled, and True otherwise, even if the handler only recorded an error.
    ''' </summary>
    Function addCompany(ByVal oStatus As StatusForm1, ByVal oCompany As Company) As Boolean
        Try
            oStatus.StartEvent = New System.EventHandler(AddressOf addCompany_Start)
            oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

            _Company = oCompany
            _Cancel = False

            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)

            If _Cancel = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Same as the Company overload, but unwraps the ActCompany's Entity first.
    ''' </summary>
    Function addCompany(ByVal oStatus As StatusForm1, ByVal oActCompany As ActCompany) As Boolean
        Try
            oStatus.StartEvent = New System.EventHandler(AddressOf addCompany_Start)
            oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

            _Company = oActCompany.Entity
            _Cancel = False

            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)

            If _Cancel = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Tags the stored company, then every company of _CompanyList, in a fresh list of all
    ''' companies, and fetches the tagged companies sorted like the current company view. Progress
    ''' counts the new company as item 1: with 3 existing companies the label runs from "1 von 4" to
    ''' "4 von 4".
    ''' </summary>
    Sub addCompany_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Init
            Dim oStatusForm As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatusForm Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If
            Dim I As Integer
            ' Without a company nothing changes, and addCompany still returns True because _Cancel
            ' stays False.
            If _Company Is Nothing Then
                Exit Sub
            End If

            Dim oTempCompanyList As CompanyList
            ' With no list loaded yet, the result holds only the new company.
            If _CompanyList Is Nothing Then
                ' This list serves only as a container whose TaggedItems select the result;
                ' clearing them first drops any tags left from earlier use.
                oTempCompanyList = oActApp.ActFramework.Companies.GetCompanies(Nothing)
                oTempCompanyList.TaggedItems.Clear()

                oStatusForm.progressBar1.Minimum = 0
                oStatusForm.progressBar1.Maximum = 1
                oStatusForm.progressBar1.Value = 1

                oStatusForm.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Companies, "1", "1")

                oTempCompanyList.TaggedItems.Add(_Company)

                Application.DoEvents()

                If _Cancel = True Then
                    Exit Sub
                End If
            Else
                oTempCompanyList = oActApp.ActFramework.Companies.GetCompanies(Nothing)
                oTempCompanyList.TaggedItems.Clear()

                oStatusForm.progressBar1.Minimum = 0
                oStatusForm.progressBar1.Maximum = _CompanyList.Count + 1
                oStatusForm.progressBar1.Value = 1

                oStatusForm.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Companies, "1", (_CompanyList.Count + 1).ToString())

                oTempCompanyList.TaggedItems.Add(_Company)

                ' Progress values run from 2 to Count+1, because value 1 stood for the new
                ' company.
                For I = 0 To _CompanyList.Count - 1
                    oStatusForm.progressBar1.Value = I + 2

                    oStatusForm.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Companies, (I + 2).ToString(), (_CompanyList.Count + 1).ToString())

                    Application.DoEvents()

                    ' Cancelling between items leaves _CompanyList unchanged, since the result is
                    ' assigned only after the loop.
                    If _Cancel = True Then
                        Exit Sub
                    End If

                    oTempCompanyList.TaggedItems.Add(_CompanyList.Item(I))
                Next
            End If

            Try
                Dim oSortCriteria As SortCriteria()
                ' The sort order follows the current company view when there is one; a failure in
                ' this step goes to ErrorManager rather than a message box.
                If oActApp.ApplicationState.CurrentCompanyList Is Nothing Then
                    oSortCriteria = Nothing
                Else
                    oSortCriteria = oActApp.ApplicationState.CurrentCompanyList.SortCriteria
                End If
                _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, oTempCompanyList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.addCompany_Start()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Set - Operations"
    ''' <summary>
    ''' The return value reflects only cancellation; the intersection itself is left in
    ''' _CompanyList.
    ''' </summary>
    Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActCompanyListArray() As ActCompanyList) As Boolean
        Try
            oStatus.StartEvent = New System.EventHandler(AddressOf loadIntersection_Start)
            oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

            _ActCompanyListArray = oActCompanyListArray
            _Cancel = False

            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)

            If _Cancel = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Firmenlisten." & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Keeps each company of the whole database that every operand list contains: operands {A,B}
    ''' and {B,C} give {B}. The result follows the current company view's sort order.
    ''' </summary>
    Sub loadIntersection_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Init
            Dim oStatusForm As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatusForm Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If

            ' Prüfung
            If _ActCompanyListArray Is Nothing Then
                _CompanyList = Nothing
                Exit Sub
            End If
            If _ActCompanyListArray.Length = 0 Then
                _CompanyList = Nothing
                Exit Sub
            End If
            If _ActCompanyListArray.Length = 1 Then
                _CompanyList = _ActCompanyListArray(0).List
                Exit Sub
            End If

            ' Tabelle sortieren
            Dim oSortCriteriaArray As SortCriteria() = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
            ' Every company is tested against the operand lists, so the work grows with the
            ' company count times the number of operands.
            Dim oTempCompanyList As CompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteriaArray)
            oTempCompanyList.TaggedItems.Clear()

            oStatusForm.progressBar1.Minimum = 0
            ' Maximum equals the company count and Value runs from 1 to Count, one step per
            ' company.
            oStatusForm.progressBar1.Maximum = oTempCompanyList.Count

            oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", oTempCompanyList.Count.ToString)

            'Create the Intersection
            Dim I, J As Integer
            Dim found As Boolean
            For I = 0 To oTempCompanyList.Count - 1

                oStatusForm.progressBar1.Value = I + 1

                oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", (I + 1).ToString, oTempCompanyList.Count.ToString)

                Application.DoEvents()

                If _Cancel = True Then
                    Exit Sub
                End If

                ' found starts True, and the inner loop stops at the first operand that lacks the
                ' company.
                found = True
                For J = 0 To _ActCompanyListArray.Length - 1
                    If Not _ActCompanyListArray(J).List.Contains(oTempCompanyList(I)) Then
                        found = False
                        Exit For
                    End If
                Next

                If found = True Then
                    oTempCompanyList.TaggedItems.Add(oTempCompanyList(I))
                End If


            Next
            Try
                _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteriaArray, oTempCompanyList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadIntersection_Start()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same dialog pattern as loadIntersection; only cancellation makes it return False.
    ''' </summary>
    Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActCompanyListArray() As ActCompanyList) As Boolean
        Try
            oStatus.StartEvent = New System.EventHandler(AddressOf loadUnion_Start)
            oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

            _ActCompanyListArray = oActCompanyListArray
            _Cancel = False

            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)

            If _Cancel = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Firmenlisten." & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Keeps each company contained in at least one operand: {A} and {B} give {A,B}. Each database
    ''' company is visited once, so no company appears twice in the result.
    ''' </summary>
    Sub loadUnion_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Init
            Dim oStatusForm As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatusForm Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If

            ' Prüfung
            If _ActCompanyListArray Is Nothing Then
                _CompanyList = Nothing
                Exit Sub
            End If
            If _ActCompanyListArray.Length = 0 Then
                _CompanyList = Nothing
                Exit Sub
            End If
            ' A single operand's list object is taken over directly, as in the intersection.
            If _ActCompanyListArray.Length = 1 Then
                _CompanyList = _ActCompanyListArray(0).List
                Exit Sub
            End If

            ' Tabelle sortieren
            Dim oSortCriteriaArray As SortCriteria() = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
            Dim oTempCompanyList As CompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteriaArray)
            oTempCompanyList.TaggedItems.Clear()

            oStatusForm.progressBar1.Minimum = 0
            oStatusForm.progressBar1.Maximum = oTempCompanyList.Count

            oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", oTempCompanyList.Count.ToString)

            'Create the Union
            Dim I, J As Integer
            Dim found As Boolean
            For I = 0 To oTempCompanyList.Count - 1

                oStatusForm.progressBar1.Value = I + 1

                oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", (I + 1).ToString, oTempCompanyList.Count.ToString)

                Application.DoEvents()

                If _Cancel = True Then
                    Exit Sub
                End If


                ' found starts False, and the inner loop stops at the first operand that contains
                ' the company.
                found = False
                For J = 0 To _ActCompanyListArray.Length - 1
                    If _ActCompanyListArray(J).List.Contains(oTempCompanyList(I)) Then
                        found = True
                        Exit For
                    End If
                Next

                If found = True Then
                    oTempCompanyList.TaggedItems.Add(oTempCompanyList(I))
                End If
            Next

            Try
                _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteriaArray, oTempCompanyList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadUnion_Start()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' oTargetList is the base list; the companies of the ParamArray lists are taken out of it.
    ''' </summary>
    Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActCompanyList, ByVal ParamArray oActCompanyListArray() As ActCompanyList) As Boolean
        Try
            oStatus.StartEvent = New System.EventHandler(AddressOf loadInvert_Start)
            oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

            _TargetList = oTargetList
            _ActCompanyListArray = oActCompanyListArray
            _Cancel = False

            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)

            If _Cancel = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Firmenlisten." & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Keeps the target's companies that appear in none of the operands: target {A,B,C} with
    ''' operands {B} and {C} gives {A}. Unlike union and intersection, this walks the target list
    ''' rather than the whole database.
    ''' </summary>
    Sub loadInvert_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Init
            Dim oStatusForm As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatusForm Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If

            ' Tabelle sortieren
            Dim oSortCriteriaArray As SortCriteria() = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
            ' The target's own CompanyList is the tagging container, so its TaggedItems are
            ' cleared and rewritten on the target instance.
            Dim oTempCompanyList As CompanyList = _TargetList.List
            oTempCompanyList.TaggedItems.Clear()

            ' With no operands the result is the target's list object itself, with its tags
            ' already cleared.
            If _ActCompanyListArray Is Nothing Then
                _CompanyList = oTempCompanyList
                Exit Sub
            End If
            If _ActCompanyListArray.Length = 0 Then
                _CompanyList = oTempCompanyList
                Exit Sub
            End If

            oStatusForm.progressBar1.Minimum = 0
            oStatusForm.progressBar1.Maximum = oTempCompanyList.Count

            oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", oTempCompanyList.Count.ToString)

            'Create the Inversion
            Dim I, J As Integer
            Dim found As Boolean
            For I = 0 To oTempCompanyList.Count - 1

                oStatusForm.progressBar1.Value = I + 1

                oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", (I + 1).ToString, oTempCompanyList.Count.ToString)

                Application.DoEvents()

                If _Cancel = True Then
                    Exit Sub
                End If


                ' found starts True and turns False at the first operand that contains the
                ' company.
                found = True
                For J = 0 To _ActCompanyListArray.Length - 1
                    If _ActCompanyListArray(J).List.Contains(oTempCompanyList(I)) Then
                        found = False
                        Exit For
                    End If
                Next

                If found = True Then
                    oTempCompanyList.TaggedItems.Add(oTempCompanyList(I))
                End If


            Next

            Try
                _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteriaArray, oTempCompanyList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadInvert_Start()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Tranformations"
    ''' <summary>
    ''' Both preconditions are checked before the dialog opens. The result is whatever
    ''' getContacts_Start left in _ContactList. That field is reset first, so a cancelled or failed
    ''' run returns Nothing instead of an earlier result.
    ''' </summary>
    Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
        Try
            If _CompanyList Is Nothing Then
                Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine CompanyList geladen.")
                Return Nothing
            End If

            If oStatus Is Nothing Then
                Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                Return Nothing
            End If

            oStatus.StartEvent = New System.EventHandler(AddressOf getContacts_Start)
            oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

            _ContactList = Nothing
            _Cancel = False

            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)

            Return _ContactList
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für CompanyList.getContacts()." & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Collects the distinct contact IDs of all companies, then fetches them in one call, sorted
    ''' like the current contact view. For companies with contacts {x,y} and {y,z}, the ID list ends
    ''' as x,y,z and lblInfo3 reports 3 contacts found.
    ''' </summary>
    Public Sub getContacts_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Init
            Dim oContactIDList As New List(Of Guid)
            Dim oStatusForm As StatusForm2 = TryCast(sender, StatusForm2)
            If oStatusForm Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If


            Dim I, J As Integer
            Dim oCompany As Company
            Dim oContactList As ContactList
            Dim oSortCriteria As SortCriteria() = Nothing
            ' Without a current contact list the sort criteria stay Nothing.
            If oActApp.ApplicationState.CurrentContactList IsNot Nothing Then oSortCriteria = oActApp.ApplicationState.CurrentContactList.SortCriteria
            Try
                oStatusForm.progressBar1.Minimum = 0
                oStatusForm.progressBar1.Maximum = _CompanyList.Count
                oStatusForm.progressBar1.Value = 0

                oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", "0", _CompanyList.Count.ToString)

                For I = 0 To _CompanyList.Count - 1
                    ' progressBar1 tracks companies, while progressBar2 restarts for each company
                    ' and tracks that company's contacts.
                    oCompany = _CompanyList.GetMutableEntity(I)

                    oContactList = oCompany.GetContacts(oSortCriteria)

                    oStatusForm.progressBar1.Value = I + 1

                    oStatusForm.progressBar2.Minimum = 0
                    oStatusForm.progressBar2.Maximum = oContactList.Count
                    oStatusForm.progressBar2.Value = 0
                    oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", (I + 1).ToString, _CompanyList.Count.ToString)
                    oStatusForm.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} " & ResSybeVel.Contacts, "0", oContactList.Count.ToString)

                    For J = 0 To oContactList.Count - 1
                        If oContactIDList.Contains(oContactList.Item(J).ID) = False Then
                            oContactIDList.Add(oContactList.Item(J).ID)
                        End If

                        oStatusForm.progressBar2.Value = J + 1
                        oStatusForm.lblInfo2.Text = String.Format("{0} von {1} Firmen", (I + 1).ToString, _CompanyList.Count.ToString)
                        oStatusForm.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} " & ResSybeVel.Contacts, (J + 1).ToString, oContactList.Count.ToString)
                        oStatusForm.lblInfo3.Text = String.Format("{0} Kontakte gefunden.", oContactIDList.Count)

                        Application.DoEvents()

                        ' Cancelling returns before the fetch, so _ContactList stays Nothing and
                        ' getContacts returns Nothing.
                        If _Cancel = True Then
                            Exit Sub
                        End If
                    Next
                Next
            Catch ex As Exception
                ' A failure while gathering also returns before the fetch, leaving _ContactList
                ' Nothing.
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
            Try
                ' A single lookup by the collected IDs replaces the per-company lists and brings
                ' the contacts into the current contact view's order.
                oContactList = oActApp.ActFramework.Contacts.GetContactsByID(oSortCriteria, oContactIDList.ToArray())
                _ContactList = New ActContactList(oActApp)
                _ContactList.loadByContactList(oContactList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.getContacts_Start()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Form Handler"
    ''' <summary>
    ''' Wired as CancelEvent; it only sets the flag, which the running handler checks after its next
    ''' DoEvents.
    ''' </summary>
    Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
        _Cancel = True
    End Sub
#End Region

#Region "OutlookBar Handler"
    ''' <summary>
    ''' Acts only when the company list view is current; otherwise _CompanyList stays as it was.
    ''' </summary>
    Public Function loadSelectedCompanies() As Integer
        Try
            If getCurrentActView(oActApp) = ActView.CompanyListView Then
                Dim ACTVerion As String = getACTVersion(oActApp)

                Dim SortCriteria As Act.Shared.Collections.SortCriteria() = oActApp.ApplicationState.CurrentCompanyList.SortCriteria

                ' Looks up the column of the first sort criterion. When compareVersion returns a
                ' negative value for "9" against the running version and that column is not
                ' physical, the user is asked; answering Yes leaves without loading.
                If Not SortCriteria Is Nothing Then
                    Dim Column As Act.Framework.MetaData.Column = oActApp.ActFramework.Lookups.GetCriteriaColumn(SortCriteria(0).Property).Column

                    If compareVersion("9", ACTVerion) < 0 AndAlso Column.ColumnType <> Act.Framework.MetaData.Column.ColumnTypeNum.Physical Then
                        Dim oResult As MsgBoxResult = MsgBox(ResEntity.NotPhysicalField, MsgBoxStyle.YesNo)
                        If oResult = MsgBoxResult.Yes Then
                            Exit Function
                        End If
                    End If
                End If

                Try
                    ' The current view is cast to IProvideSelectedCompanies. A failure is
                    ' recorded, with an extra hint when the version string starts with "10.1".
                    _CompanyList = CType(oActApp.CurrentView, Act.UI.IProvideSelectedCompanies).GetSelectedCompanies
                Catch ex As Exception
                    If ACTVerion.StartsWith("10.1") Then
                        Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." & vbCrLf & "Dies liegt an einem Problem in der ACT! Version 10.1. Bitte machen Sie ein Update auf ACT! Version 10.2 oder höher um den Fehler zu beheben." & vbCrLf & vbCrLf & ex.Message)
                    Else
                        Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." & vbCrLf & vbCrLf & ex.Message)
                    End If
                    Exit Function
                End Try
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.loadSelectedCompanies()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Variant without a dialog: asks the contact manager for the contacts of _CompanyList in one
    ''' call, sorted like the current contact view. Any exception, including one from a missing
    ''' current contact list, shows a message box and returns Nothing.
    ''' </summary>
    Function getContacts() As ActContactList
        Try
            Dim oSortCriteria As SortCriteria() = oActApp.ApplicationState.CurrentContactList.SortCriteria
            Dim oContacts As ContactList = oContactManager.GetContactsFromCompanies(_CompanyList, oSortCriteria)
            Dim oActContactList As New ActContactList(oActApp)
            oActContactList.loadByContactList(oContacts)
            Return oActContactList
        Catch ex As Exception
            MsgBox("Fehler in ActCompanyList.getContacts()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function
End Class
End Namespace
