' Wraps one ACT company list and derives new lists from it: it can adopt a given list, the
' application's current list, all companies or the companies selected in the company view; it can
' add one company to the list, intersect, unite or subtract several lists, and gather the contacts
' of its companies. Each long-running operation follows the same pattern. The public method stores
' its inputs in fields, sets a matching *_Start handler as the status form's StartEvent and Cancel
' as its CancelEvent, clears _Cancel and shows the form modally; once ShowDialog returns, it reads
' the result from the fields the handler set. The set handlers tag companies in a freshly loaded
' list of all companies and rebuild _CompanyList from those tags with GetTaggedCompanies. Their
' loops call DoEvents so that Cancel can set the shared _Cancel flag.
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Shared

Namespace Entity
    ''' <summary>
    ''' Errors are handled in two ways: they are recorded in the ErrorManager exposed through
    ''' IHasErrorManager, or they are shown directly with ErrorMsgBox or MsgBox. A false or Nothing
    ''' result is therefore not the only sign of failure, and callers should also check
    ''' ErrorManager.
    ''' </summary>
    Public Class ActCompanyList
        Implements IHasErrorManager

        '#########################################################################################################
        'Atribute

        Private WithEvents oActApp As Act.UI.ActApplication
        ''' <summary>
        ''' Created once in the constructor and labelled with the runtime class name, so its
        ''' messages identify this class.
        ''' </summary>
        Private oErrorManager As IErrorManager
        ''' <summary>
        ''' This is the list the object represents. Every load method replaces it, and each *_Start
        ''' handler overwrites it with its result; the set operations read the List property of
        ''' other instances.
        ''' </summary>
        Private _CompanyList As Act.Framework.Companies.CompanyList
        Private oContactManager As Act.Framework.Contacts.ContactManager
        Private oGroupManager As Act.Framework.Groups.GroupManager
        Private oCompanyManager As Act.Framework.Companies.CompanyManager
        ''' <summary>
        ''' Shared cancel flag. Each operation clears it before showing its form, Cancel sets it,
        ''' and the handler loops poll it after DoEvents so they can stop early without writing a
        ''' result.
        ''' </summary>
        Private _Cancel As Boolean
        ''' <summary>
        ''' Holds the candidate list for loadInvert only; it is read by loadInvert_Start.
        ''' </summary>
        Private _TargetList As ActCompanyList
        ''' <summary>
        ''' Holds the operand lists passed to loadIntersection, loadUnion or loadInvert, kept
        ''' between the public call and the handler that the status form runs.
        ''' </summary>
        Private _ActCompanyListArray As ActCompanyList()
        ''' <summary>
        ''' Holds the result of getContacts(oStatus). It is reset to Nothing before each run, so a
        ''' cancelled or failed run returns Nothing.
        ''' </summary>
        Private _ContactList As ActContactList
        ''' <summary>
        ''' Holds the company that addCompany_Start places first in the new list.
        ''' </summary>
        Private _Company As Act.Framework.Companies.Company

        '#########################################################################################################
        'Properties

        Public ReadOnly Property List() As Act.Framework.Companies.CompanyList
            Get
                Return _CompanyList
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property

        '#########################################################################################################
        'Methods

        'Ctor
        Public Sub New(ByRef actApp As Act.UI.ActApplication)
            Try
                Me.oActApp = actApp
                Try
                    ' If the ErrorManager cannot be created, the failure is swallowed here, and
                    ' ErrorManager then returns Nothing.
                    If oErrorManager Is Nothing Then oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                Catch ex As Exception
                End Try

                ' The three managers are only fetched when an application is given. Without one
                ' they stay Nothing, and the error is recorded instead of being thrown.
                If Not oActApp Is Nothing Then
                    oContactManager = oActApp.ActFramework.Contacts()
                    oGroupManager = oActApp.ActFramework.Groups()
                    oCompanyManager = oActApp.ActFramework.Companies()
                Else
                    Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub   'New

        ''' <summary>
        ''' Adopts the given list as this object's list. Passing Nothing clears it, which later
        ''' changes addCompany_Start to its single-company branch and makes getContacts(oStatus)
        ''' refuse to run.
        ''' </summary>
        Public Function loadByCompanyList(ByVal CompanyList As Act.Framework.Companies.CompanyList) As Integer
            Try
                _CompanyList = CompanyList
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Function

        ''' <summary>
        ''' Adopts whatever list the application currently shows for companies.
        ''' </summary>
        Public Function loadCurrentCompanyList() As Integer
            Try
                _CompanyList = oActApp.ApplicationState.CurrentCompanyList
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Function


        ''' <summary>
        ''' Loads every company through the company manager in the given sort order.
        ''' </summary>
        Public Function loadAllCompanies(ByVal oSortCriteria() As Act.Shared.Collections.SortCriteria) As Integer
            Try
                _CompanyList = oCompanyManager.GetCompanies(oSortCriteria)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Function

        ''' <summary>
        ''' Runs addCompany_Start inside the modal status form to build a list made of oCompany
        ''' followed by the current list. The return value only reports whether the user cancelled.
        ''' Errors inside the handler go to ErrorManager and still yield True.
        ''' </summary>
        Public Function addCompany(ByVal oStatus As StatusForm1, ByVal oCompany As Act.Framework.Companies.Company) As Boolean
            '-----------------------------------------------------------------------------------------------------------
            '-----------------------------------------------------------------------------------------------------------
            Try

                ' The handler and the cancel callback must be set before ShowDialog, because the
                ' work runs only while the dialog is open.
                oStatus.StartEvent = New System.EventHandler(AddressOf addCompany_Start)
                oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

                _Company = oCompany
                _Cancel = False

                ' Registering the form as owned by the application window keeps the modal status
                ' window attached to ACT.
                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                ' After the dialog closes, _Cancel tells whether Cancel ran during the work.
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
        ''' This overload does the same as the one above, but takes the company from the wrapper's
        ''' Entity property.
        ''' </summary>
        Public Function addCompany(ByVal oStatus As StatusForm1, ByVal oActCompany As ActCompany) As Boolean
            '-----------------------------------------------------------------------------------------------------------
            '-----------------------------------------------------------------------------------------------------------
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
        ''' Builds the new list in the order "added company first, then each company of
        ''' _CompanyList". It tags these companies on a freshly loaded list of all companies and
        ''' lets the manager return only the tagged ones. If the run is cancelled, it exits before
        ''' the final assignment, so _CompanyList keeps its old value.
        ''' </summary>
        Public Sub addCompany_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                ' With no company to add there is nothing to do, and the list stays as it was.
                If _Company Is Nothing Then Exit Sub

                Dim oCompanyList As Act.Framework.Companies.CompanyList

                ' With no current list, the result contains the added company alone; otherwise the
                ' existing companies are appended after it.
                If _CompanyList Is Nothing Then


                    '------------------------------------------------------------
                    'Firmenliste kopieren
                    oCompanyList = oActApp.ActFramework.Companies.GetCompanies(Nothing)

                    ' The loaded list serves only as a container for tags. Clearing them first
                    ' ensures that only the companies added below end up in the result.
                    oCompanyList.TaggedItems.Clear()

                    oStatus.progressBar1.Minimum = 0
                    ' The progress bar reads 1 of 1, because only one company is placed in this
                    ' branch.
                    oStatus.progressBar1.Maximum = 1
                    oStatus.progressBar1.Value = 1

                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, "1", "1")

                    ' Tagging is what marks a company for GetTaggedCompanies at the end of the
                    ' handler.
                    oCompanyList.TaggedItems.Add(_Company)
                    System.Windows.Forms.Application.DoEvents()
                    If _Cancel = True Then Exit Sub

                Else

                    '------------------------------------------------------------
                    'Firmenliste kopieren
                    oCompanyList = oActApp.ActFramework.Companies.GetCompanies(Nothing)

                    oCompanyList.TaggedItems.Clear()

                    oStatus.progressBar1.Minimum = 0
                    ' The count includes the added company. For a list of 4, Maximum is 5: value 1
                    ' covers the new company, and the loop sets values 2 through 5.
                    oStatus.progressBar1.Maximum = _CompanyList.Count + 1
                    oStatus.progressBar1.Value = 1

                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, "1", (_CompanyList.Count + 1).ToString())

                    ' The added company is tagged before the loop, so it is counted as item 1.
                    oCompanyList.TaggedItems.Add(_Company)

                    '------------------------------------------------------------
                    'Firmen aus der Vergleichsliste einsetzen
                    For k As Integer = 0 To _CompanyList.Count - 1
                        ' The value is k + 2 because item 1 is the added company. For k = 0 this
                        ' gives 2, and for the last k it gives Count + 1.
                        oStatus.progressBar1.Value = k + 2
                        oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, (k + 2).ToString(), (_CompanyList.Count + 1).ToString())
                        System.Windows.Forms.Application.DoEvents()
                        If _Cancel = True Then Exit Sub

                        ' The cancel check runs before the tag is added, so a cancelled run never
                        ' reaches the final assignment.
                        oCompanyList.TaggedItems.Add(_CompanyList(k))
                    Next

                End If

                Try
                    ' The result uses the sort order of the company list the application shows, or
                    ' no sort order if none is open. A failure here is recorded, and _CompanyList
                    ' keeps its old value.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria), oCompanyList)
                Catch ex As Exception
                    ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub   'addCompany_Start


        ''' <summary>
        ''' Runs loadIntersection_Start in the modal status form. Afterwards, _CompanyList holds the
        ''' companies found in every list passed. The instance's own list only takes part if it is
        ''' passed too. The return value only reports whether the run was cancelled.
        ''' </summary>
        Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActCompanyListArray As ActCompanyList()) As Boolean
            '-----------------------------------------------------------------------------------------------------------
            '-----------------------------------------------------------------------------------------------------------
            Try

                oStatus.StartEvent = New System.EventHandler(AddressOf loadIntersection_Start)
                oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

                ' ParamArray lets the caller pass lists one by one or as an array. A call with no
                ' lists arrives as an empty array.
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


        Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            'Call subroutine to get the INTERSECTION of the company lists.
            Dim Success As Boolean

            Try
                'auslesen der Listen anhand des Parameter-Arrays (mit allen CompanyLists die übergeben worden sind)
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                ' No lists or an empty array clears the result. A single list is adopted as it is,
                ' as the same list object, without a scan.
                If _ActCompanyListArray Is Nothing Then
                    _CompanyList = Nothing
                    Exit Sub
                End If

                If _ActCompanyListArray.Length = 0 Then
                    _CompanyList = Nothing
                    Exit Sub
                End If

                ' With exactly one list, its List object becomes this instance's list, so both
                ' wrappers refer to the same list object.
                If _ActCompanyListArray.Length = 1 Then
                    _CompanyList = _ActCompanyListArray(0).List
                    Exit Sub
                End If

                Dim oCompanyList As Act.Framework.Companies.CompanyList

                '------------------------------------------------------------
                'Firmenliste kopieren

                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria

                ' The scan source is the whole database, loaded in the current view's sort order.
                ' The result therefore follows that order, not the order of any input list.
                oSortCriteria = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
                ' The loop below visits every company in the database and tests it against each
                ' input list. Its cost grows with the number of companies times the number of
                ' lists.
                oCompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteria)
                oCompanyList.TaggedItems.Clear()

                oStatus.progressBar1.Minimum = 0
                ' The bar counts all companies scanned, not the matches found.
                oStatus.progressBar1.Maximum = oCompanyList.Count
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, "0", oCompanyList.Count.ToString())

                ' The company is checked for cancellation before it is tested, so a cancelled run
                ' exits without touching _CompanyList.
                For i As Integer = 0 To oCompanyList.Count - 1
                    oStatus.progressBar1.Value = i + 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, (i + 1).ToString(), oCompanyList.Count.ToString())
                    System.Windows.Forms.Application.DoEvents()
                    If _Cancel = True Then Exit Sub

                    Success = True

                    For j As Integer = 0 To _ActCompanyListArray.Length - 1
                        ' A company is kept only if every list contains it; the first list that
                        ' lacks it ends the test. For example, lists {x, y} and {y, z} give {y}.
                        If _ActCompanyListArray(j).List.Contains(oCompanyList(i)) = False Then
                            Success = False
                            Exit For
                        End If
                    Next

                    ' Matches are marked on the same list that is being scanned. The tags are
                    ' turned into the result list after the loop.
                    If Success = True Then
                        oCompanyList.TaggedItems.Add(oCompanyList(i))
                    End If
                Next

                Try
                    ' If GetTaggedCompanies fails, the message is recorded and the previous
                    ' _CompanyList stays.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, oCompanyList)
                Catch ex As Exception
                    ErrorManager.SetError(ex.Message)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        '#########################################################################################################
        'Union
        '-----------------------------------------------------------------------------------------------------------
        '-----------------------------------------------------------------------------------------------------------
        Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActCompanyListArray As ActCompanyList()) As Boolean
            '-----------------------------------------------------------------------------------------------------------
            '-----------------------------------------------------------------------------------------------------------
            Try

                ' loadUnion uses the same dialog pattern as loadIntersection, but its handler
                ' keeps companies that appear in any of the given lists.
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
        ''' The guards match loadIntersection_Start: no lists or an empty array clears the result,
        ''' and a single list is adopted as it is. With two or more lists, every company in the
        ''' database is scanned in the current sort order.
        ''' </summary>
        Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            'Call subroutine to get the UNION of the companies lists.
            Dim Success As Boolean
            Try
                'auslesen der Listen anhand des Parameter-Arrays (mit allen CompanyLists die übergeben worden sind)
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                ' Nothing passed and an empty array both lead to a Nothing result.
                If _ActCompanyListArray Is Nothing Then
                    _CompanyList = Nothing
                    Exit Sub
                End If

                If _ActCompanyListArray.Length = 0 Then
                    _CompanyList = Nothing
                    Exit Sub
                End If

                ' A single list is adopted as it is; the scan would give the same companies but in
                ' database sort order.
                If _ActCompanyListArray.Length = 1 Then
                    _CompanyList = _ActCompanyListArray(0).List
                    Exit Sub
                End If

                Dim oCompanyList As Act.Framework.Companies.CompanyList


                '------------------------------------------------------------
                'Firmenliste kopieren
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
                oSortCriteria = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)
                oCompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteria)
                oCompanyList.TaggedItems.Clear()

                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = oCompanyList.Count
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, "0", oCompanyList.Count.ToString())

                For i As Integer = 0 To oCompanyList.Count - 1
                    oStatus.progressBar1.Value = i + 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, (i + 1).ToString(), oCompanyList.Count.ToString())
                    System.Windows.Forms.Application.DoEvents()
                    If _Cancel = True Then Exit Sub

                    ' Unlike the intersection, each company starts out unmatched, and one list
                    ' that contains it is enough.
                    Success = False

                    For j As Integer = 0 To _ActCompanyListArray.Length - 1
                        ' The inner loop stops at the first list that contains the company. For
                        ' example, lists {x} and {z} give {x, z}.
                        If _ActCompanyListArray(j).List.Contains(oCompanyList(i)) = True Then
                            Success = True
                            Exit For
                        End If
                    Next

                    If Success = True Then
                        oCompanyList.TaggedItems.Add(oCompanyList(i))
                    End If
                Next

                Try
                    ' The result follows the sort order of the scanned list, not the order of the
                    ' companies in the inputs.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, oCompanyList)
                Catch ex As Exception
                    ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub   'loadUnion_Start

        '#########################################################################################################
        'Invert
        '-----------------------------------------------------------------------------------------------------------
        '-----------------------------------------------------------------------------------------------------------
        Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActCompanyList, ByVal ParamArray oActCompanyListArray As ActCompanyList()) As Boolean
            '-----------------------------------------------------------------------------------------------------------
            '-----------------------------------------------------------------------------------------------------------
            Try

                ' loadInvert keeps the companies of oTargetList that appear in none of the other
                ' lists given. The return value again only reports whether the run was cancelled.
                oStatus.StartEvent = New System.EventHandler(AddressOf loadInvert_Start)
                oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

                ' The handler reads the target list through its List property, so oTargetList must
                ' not be Nothing.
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
        ''' Unlike union and intersection, the candidates come from the target list rather than from
        ''' all companies. Matches are tagged on a separate, freshly loaded list of all companies,
        ''' and that list is passed to GetTaggedCompanies.
        ''' </summary>
        Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Success As Boolean

            Try
                'auslesen der Listen anhand des Parameter-Arrays (mit allen CompanyLists die übergeben worden sind)
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                Dim oCompanyList As Act.Framework.Companies.CompanyList

                '------------------------------------------------------------
                'Firmenliste kopieren
                Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
                oSortCriteria = If(oActApp.ApplicationState.CurrentCompanyList Is Nothing, Nothing, oActApp.ApplicationState.CurrentCompanyList.SortCriteria)

                ' The target list is the source of candidates. The result is collected in a
                ' separate list, so the tags on the target's own list object stay as they are.
                oCompanyList = _TargetList.List
                Dim oTaggedList As Act.Framework.Companies.CompanyList = oActApp.ActFramework.Companies.GetCompanies(oSortCriteria)
                oTaggedList.TaggedItems.Clear()

                ' With no lists to exclude, the target's List object becomes the result, with no
                ' scan and no change of sort order.
                If _ActCompanyListArray Is Nothing Then
                    _CompanyList = oCompanyList
                    Exit Sub
                End If

                If _ActCompanyListArray.Length = 0 Then
                    _CompanyList = oCompanyList
                    Exit Sub
                End If


                oStatus.progressBar1.Minimum = 0
                ' Progress counts the target's companies, because only those are tested.
                oStatus.progressBar1.Maximum = oCompanyList.Count
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, "0", oCompanyList.Count.ToString())

                For i As Integer = 0 To oCompanyList.Count - 1
                    oStatus.progressBar1.Value = i + 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, (i + 1).ToString(), oCompanyList.Count.ToString())
                    System.Windows.Forms.Application.DoEvents()
                    If _Cancel = True Then Exit Sub

                    ' A candidate is kept unless some list contains it.
                    Success = True

                    For j As Integer = 0 To _ActCompanyListArray.Length - 1
                        ' The first list that contains the company excludes it. For example,
                        ' target {x, y, z} minus {y} gives {x, z}.
                        If _ActCompanyListArray(j).List.Contains(oCompanyList(i)) = True Then
                            Success = False
                            Exit For
                        End If
                    Next

                    If Success = True Then
                        ' Tagging goes to oTaggedList, which started with all its tags cleared.
                        ' The result therefore holds only candidates that survived the test.
                        oTaggedList.TaggedItems.Add(oCompanyList(i))
                    End If
                Next

                Try
                    ' The result is sorted by the current view's sort criteria, whatever order the
                    ' target list had.
                    _CompanyList = oCompanyManager.GetTaggedCompanies(oSortCriteria, oTaggedList)
                Catch ex As Exception
                    ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Collects the contacts of all companies in _CompanyList inside a status form that has two
        ''' progress bars. It returns the new contact list, or Nothing if there is no list or form,
        ''' if the run was cancelled, or if collecting failed.
        ''' </summary>
        Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
            Try
                If _CompanyList Is Nothing Then
                    ErrorManager.SetError("Fehler in getContacts(): Es ist keine CompanyList geladen.")
                    Return Nothing
                End If

                If oStatus Is Nothing Then
                    ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                    Return Nothing
                End If

                oStatus.StartEvent = New System.EventHandler(AddressOf getContacts_Start)
                oStatus.CancelEvent = New System.EventHandler(AddressOf Cancel)

                ' Clearing the previous result first is what makes a cancelled or failed handler
                ' run return Nothing below.
                _ContactList = Nothing
                _Cancel = False

                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(oActApp)

                ' This is the value that getContacts_Start assigned while the dialog was open.
                Return _ContactList
            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für CompanyList.getContacts()." & vbCrLf & vbCrLf & ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Collects contact IDs company by company and drops duplicates, then loads all of them in
        ''' one call to GetContactsByID. A contact linked to two companies therefore appears once:
        ''' companies with contacts {1, 2} and {2, 3} give three contacts.
        ''' </summary>
        Public Sub getContacts_Start(ByVal sender As Object, ByVal e As System.EventArgs)
            'get all contacts of the companies in the company list.
            'This routine should find ALL contacts even if they
            'are NOT in the contact list.
            Try
                Dim index1 As Integer
                Dim index2 As Integer
                Dim oCompany As Act.Framework.Companies.Company
                Dim oContacts As Act.Framework.Contacts.ContactList
                ' The IDs are kept in the order they were first found. Contains is a linear
                ' search, so the duplicate check slows down as the number of IDs grows.
                Dim aGuidList As New List(Of Guid)

                Dim oStatus As StatusForm2 = TryCast(sender, StatusForm2)
                If oStatus Is Nothing Then
                    ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                Try
                    oStatus.progressBar1.Minimum = 0
                    oStatus.progressBar1.Maximum = _CompanyList.Count
                    oStatus.progressBar1.Value = 0
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, "0", _CompanyList.Count.ToString())

                    For index1 = 0 To _CompanyList.Count - 1
                        ' Companies are fetched by index as entities so that GetContacts can be
                        ' called on each one.
                        oCompany = _CompanyList.GetMutableEntity(index1)
                        ' The contacts are read in the sort order of the current contact list, or
                        ' in no particular order if no contact list is open.
                        oContacts = oCompany.GetContacts(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria))

                        oStatus.progressBar1.Value = index1 + 1
                        oStatus.progressBar2.Minimum = 0
                        ' The second bar restarts for each company and counts that company's
                        ' contacts.
                        oStatus.progressBar2.Maximum = oContacts.Count
                        oStatus.progressBar2.Value = 0
                        oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, (index1 + 1).ToString(), _CompanyList.Count.ToString())
                        oStatus.lblInfo2.Text = oStatus.lblInfo2.Text & vbCrLf & String.Format(ResEntity.msgXOfYContacts, "0", oContacts.Count.ToString())

                        ' The cancel check sits in this inner loop, so it runs once per contact; a
                        ' company without contacts passes without a check.
                        For index2 = 0 To oContacts.Count - 1
                            'if contact isn't in the list already, add them.
                            If aGuidList.Contains(oContacts(index2).ID) = False Then aGuidList.Add(oContacts(index2).ID)

                            oStatus.progressBar2.Value = index2 + 1
                            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYCompanies, (index1 + 1).ToString(), _CompanyList.Count.ToString())
                            oStatus.lblInfo2.Text = oStatus.lblInfo2.Text & vbCrLf & String.Format(ResEntity.msgXOfYContacts, (index2 + 1).ToString(), oContacts.Count.ToString())
                            oStatus.lblInfo3.Text = String.Format(ResEntity.msgXContactsFound, aGuidList.Count)
                            System.Windows.Forms.Application.DoEvents()
                            ' A cancel exits before the final load, so _ContactList stays Nothing.
                            If _Cancel = True Then Exit Sub
                        Next
                    Next
                Catch ex As Exception
                    ' A failure while collecting stops the run, and no contact list is produced.
                    ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try

                Try
                    ' All collected IDs are loaded in one call. The result is wrapped in a new
                    ' ActContactList that this method creates for the caller.
                    oContacts = oActApp.ActFramework.Contacts.GetContactsByID(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria), aGuidList.ToArray())
                    _ContactList = New ActContactList(oActApp)
                    _ContactList.loadByContactList(oContacts)
                Catch ex As Exception
                    ErrorManager.SetError(ex.Message)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub


        ''' <summary>
        ''' This is the CancelEvent callback for every status form here; it only sets the flag, and
        ''' the running loop stops at its next check.
        ''' </summary>
        Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
            _Cancel = True
        End Sub

        ''' <summary>
        ''' Takes the companies selected in the ACT view. Outside the company list view, nothing
        ''' changes.
        ''' </summary>
        Public Function loadSelectedCompanies() As Integer
            Try
                ' The selection is only read when the current view is the company list view; in
                ' any other view the current list stays as it is.
                If getCurrentActView(oActApp) = ActGlobal.ActView.CompanyListView Then
                    Dim ACTVersion As String = getACTVersion(oActApp)
                    ' Only the first sort criterion is examined, and its column is looked up to
                    ' see how the list is sorted.
                    Dim sortCriteria As Act.Shared.Collections.SortCriteria() = oActApp.ApplicationState.CurrentCompanyList.SortCriteria
                    If sortCriteria IsNot Nothing Then
                        Dim col As Act.Framework.MetaData.Column = oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(sortCriteria(0).Property, Act.Framework.Companies.CompanyFieldDescriptor)).Column
                        ' The prompt is shown only when compareVersion returns a negative value
                        ' for "9" and the installed version, and the sort column's ColumnType is
                        ' not zero.
                        If compareVersion("9", ACTVersion) < 0 AndAlso col.ColumnType <> 0 Then
                            Dim result As MsgBoxResult = MsgBox(ResEntity.NotPhysicalField, MsgBoxStyle.YesNo)
                            If result = MsgBoxResult.Yes Then
                                ' Answering Yes leaves through Exit Try before the selection is
                                ' read, so _CompanyList stays unchanged.
                                Exit Try
                            End If
                        End If
                    End If
                    Try
                        ' The current view is cast to IProvideSelectedCompanies. If reading the
                        ' selection throws, the old list stays and an error is recorded.
                        _CompanyList = CType(oActApp.CurrentView, Act.UI.IProvideSelectedCompanies).GetSelectedCompanies()

                    Catch ex As Exception
                        ' For installed versions starting with "10.1", the recorded message adds a
                        ' version-specific hint; other versions get only the general message.
                        If ACTVersion.StartsWith("10.1") Then
                            ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." &
                                                  vbNewLine &
                                                  "Dies liegt an einem Problem in der ACT! Version 10.1. Bitte machen Sie ein Update auf ACT! Version 10.2 oder höher um den Fehler zu beheben." &
                                                  vbNewLine &
                                                  vbNewLine &
                                                  ex.Message)
                        Else
                            ErrorManager.SetError("Fehler beim Laden der ausgewählten Firmen." &
                                                  vbNewLine &
                                                  vbNewLine &
                                                  ex.Message)
                        End If
                    End Try
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Function

        ''' <summary>
        ''' This overload has no status form: the contact manager returns the contacts of all
        ''' companies in _CompanyList in one call. The contacts use the current contact list's sort
        ''' criteria. If reading them throws, for example because no contact list is open, the Catch
        ''' shows the error and returns Nothing.
        ''' </summary>
        Public Function getContacts() As ActContactList
            Try
                Dim contacts As Act.Framework.Contacts.ContactList
                Dim sortCriteria As Act.Shared.Collections.SortCriteria() = oActApp.ApplicationState.CurrentContactList.SortCriteria
                ' Unlike getContacts(oStatus), this overload does not check _CompanyList for
                ' Nothing first. Whatever GetContactsFromCompanies does with it decides the
                ' result.
                contacts = oContactManager.GetContactsFromCompanies(_CompanyList, sortCriteria)

                Dim ActContactList As New ActContactList(oActApp)
                ActContactList.loadByContactList(contacts)
                Return ActContactList
            Catch ex As Exception
                ErrorMsgBox(ex)
                Return Nothing
            End Try
        End Function
    End Class    'ActCompanyList

End Namespace
