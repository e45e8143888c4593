' Holds one Act framework ContactList and builds new ones: loading the current or all contacts,
' adding a single contact, and forming the intersection, union or difference of several
' ActContactList objects. Each operation is split in two. A public method stores its inputs in
' fields, resets _Cancel, attaches its _Start routine and Cancel to a StatusForm1, and shows that
' form modally. The _Start routine tags qualifying contacts on a scratch list while reporting
' progress, then replaces _ContactList with the tagged contacts. The inputs and the cancel flag
' live in fields, so a _Start routine reads whatever the most recent public call stored.
Option Strict On
Option Explicit On 
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.AccountingEntries

Namespace Entity
Public Class ActContactList
    Implements IHasErrorManager

#Region " declarations "
    Private WithEvents oActApp As Act.UI.ActApplication
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' The wrapped list; each load or set operation replaces it, and a cancelled or failed
    ''' operation leaves the previous value in place.
    ''' </summary>
    Private _ContactList As ContactList
    ''' <summary>
    ''' Fetched once in the constructor; these stay Nothing when no ActApplication was passed.
    ''' </summary>
    Private oContactManager As ContactManager
    Private oGroupManager As GroupManager
    Private oCompanyManager As CompanyManager
    Private oOpportunityManager As OpportunityManager
    ''' <summary>
    ''' Reset to False by each public operation and set by Cancel. The _Start loops poll it right
    ''' after Application.DoEvents, so a click on the status form can end a loop early.
    ''' </summary>
    Private _Cancel As Boolean
    ''' <summary>
    ''' _TargetList, _ActContactListArray and _Contact carry inputs from a public operation to its
    ''' _Start routine, and they stay set after the operation ends.
    ''' </summary>
    Private _TargetList As ActContactList
    Private _ActContactListArray() As ActContactList
    Private _Contact As Contact
#End Region

#Region " properties "
    Public ReadOnly Property List() As ContactList
        Get
            Return _ContactList
        End Get
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

#Region " ctor "
    ''' <summary>
    ''' Without an ActApplication the managers are not fetched, and the problem is recorded on
    ''' ErrorManager instead of being thrown; the link methods check for the missing manager later.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication)
        Try
            oActApp = actApp
            ' Initialize new ErrorManager:
            Try
                If (oErrorManager Is Nothing) Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch
            End Try
            If Not (oActApp Is Nothing) Then
                oContactManager = oActApp.ActFramework.Contacts
                oGroupManager = oActApp.ActFramework.Groups
                oCompanyManager = oActApp.ActFramework.Companies
                oOpportunityManager = oActApp.ActFramework.Opportunities
            Else
                ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
            End If
        Catch ex As System.Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region " methods "

    ''' <summary>
    ''' Takes the given list as it is, without copying or sorting it.
    ''' </summary>
    Public Function loadByContactList(ByVal contactList As ContactList) As Integer
        _ContactList = contactList
    End Function
#Region " load "

    ''' <summary>
    ''' Uses the application's current contact list object directly; on error the previous list is
    ''' kept and the exception is shown.
    ''' </summary>
    Public Function loadCurrentContactList() As Integer
        Try
            _ContactList = oActApp.ApplicationState.CurrentContactList
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the list with the contacts from GetContacts, ordered by the given criteria.
    ''' </summary>
    Public Function loadAllContacts(ByVal oSortCriteria() As Act.Shared.Collections.SortCriteria) As Integer
        Try
            _ContactList = oContactManager.GetContacts(oSortCriteria)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Function

#End Region

#Region " add "
    ''' <summary>
    ''' The True/False result only says whether Cancel was raised while the form was open. Errors
    ''' inside addContact_Start are recorded on ErrorManager, so True does not prove the contact was
    ''' added.
    ''' </summary>
    Public Function addContact(ByVal oStatus As StatusForm1, ByVal oContact As Contact) As Boolean
        Try
            oStatus.StartEvent = AddressOf addContact_Start
            oStatus.CancelEvent = AddressOf Cancel
            _Contact = oContact
            _Cancel = False
            oActApp.AddOwnedForm(CType(oStatus, Form))
            oStatus.ShowDialog(CType(oActApp, IWin32Window))
            If Not (_Cancel) Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Same as the Contact overload, but takes the contact from the ActContact's Entity.
    ''' </summary>
    Public Function addContact(ByVal oStatus As StatusForm1, ByVal oActContact As ActContact) As Boolean
        Try
            oStatus.StartEvent = AddressOf addContact_Start
            oStatus.CancelEvent = AddressOf Cancel
            _Contact = oActContact.Entity
            _Cancel = False
            oActApp.AddOwnedForm(CType(oStatus, Form))
            oStatus.ShowDialog(CType(oActApp, IWin32Window))
            If Not (_Cancel) Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new list made of _Contact plus every contact already in _ContactList, by tagging
    ''' them on a fresh ContactList and then fetching the tagged contacts. Progress counts the added
    ''' contact as item 1: with three existing contacts the bar runs from 1 to 4, and the label goes
    ''' from 1 of 4 to 4 of 4.
    ''' </summary>
    Public Sub addContact_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            Dim oContactList As ContactList
            Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
            Dim oStatus As StatusForm1
            oStatus = TryCast(sender, StatusForm1)
            If (oStatus Is Nothing) Then
                ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Return
            End If
            ' With no contact stored, the routine ends without touching the list.
            If (_Contact Is Nothing) Then
                Return
            End If
            ' With no list loaded yet, the result is just the one contact, and the bar is shown
            ' full at 1 of 1.
            If _ContactList Is Nothing Then
                oContactList = oActApp.ActFramework.Contacts.GetContacts
                ' The TaggedItems of this fresh list serve as the scratch set; clearing it first
                ' makes the tags hold only what this routine adds.
                oContactList.TaggedItems.Clear()
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = 1
                oStatus.progressBar1.Value = 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, "1", "1")
                oContactList.TaggedItems.Add(_Contact)
                Application.DoEvents()
                If (_Cancel) Then
                    Return
                End If
            Else
                oContactList = oActApp.ActFramework.Contacts.GetContacts
                oContactList.TaggedItems.Clear()
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = _ContactList.Count + 1
                oStatus.progressBar1.Value = 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, "1", CStr(_ContactList.Count + 1))
                oContactList.TaggedItems.Add(_Contact)

                ' Before each add, the UI is refreshed and the cancel flag polled. Returning here
                ' leaves _ContactList unchanged and discards the tags gathered so far.
                For i = 0 To _ContactList.Count - 1
                    oStatus.progressBar1.Value = i + 2
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, CStr(i + 2), CStr(_ContactList.Count + 1))
                    Application.DoEvents()
                    If (_Cancel) Then
                        Return
                    End If
                    oContactList.TaggedItems.Add(_ContactList.Item(i))
                Next
            End If
            Try
                ' The result follows the sort order of the application's current contact list when
                ' there is one; otherwise Nothing is passed as the criteria.
                If (oActApp.ApplicationState.CurrentContactList Is Nothing) Then
                    oSortCriteria = Nothing
                Else
                    oSortCriteria = oActApp.ApplicationState.CurrentContactList.SortCriteria
                End If
                ' A failure here is recorded on ErrorManager rather than shown, and _ContactList
                ' keeps its old value.
                _ContactList = oContactManager.GetTaggedContacts(oSortCriteria, oContactList)
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region " intersection "
    ''' <summary>
    ''' Intersection of the given lists, using the same status-form pattern as addContact, with the
    ''' lists stored for loadIntersection_Start.
    ''' </summary>
    Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActContactListArray() As ActContactList) As Boolean
        Try
            oStatus.StartEvent = AddressOf loadIntersection_Start
            oStatus.CancelEvent = AddressOf Cancel
            _ActContactListArray = oActContactListArray
            _Cancel = False
            oActApp.AddOwnedForm(CType(oStatus, Form))
            oStatus.ShowDialog(CType(oActApp, IWin32Window))
            If Not (_Cancel) Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            Dim j As Integer
            Dim bIsInAll As Boolean
            Dim oContactList As ContactList
            Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
            Dim oStatus As StatusForm1
            oStatus = TryCast(sender, StatusForm1)
            If (oStatus Is Nothing) Then
                ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Return
            End If
            ' Passing no lists gives Nothing. A single list is taken over without filtering or
            ' re-sorting. Only two or more lists go through the scan below.
            If _ActContactListArray Is Nothing Then
                _ContactList = Nothing
                Return
            End If
            If _ActContactListArray.Length = 0 Then
                _ContactList = Nothing
                Return
            End If
            If _ActContactListArray.Length = 1 Then
                _ContactList = _ActContactListArray(0).List
                Return
            End If
            ' The current contact list's sort criteria, if there is one, order both the candidates
            ' and the result.
            oSortCriteria = If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria)
            ' Candidates come from GetContacts rather than from the input lists, so the loop count
            ' and progress maximum are this list's Count, however short the inputs are.
            oContactList = oActApp.ActFramework.Contacts.GetContacts(oSortCriteria)
            oContactList.TaggedItems.Clear()
            oStatus.progressBar1.Minimum = 0
            oStatus.progressBar1.Maximum = oContactList.Count
            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, "0", oContactList.Count.ToString)
            For i = 0 To oContactList.Count - 1
                oStatus.progressBar1.Value = i + 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, CStr(i + 1), oContactList.Count.ToString)
                Application.DoEvents()
                If (_Cancel) Then
                    Return
                End If
                ' A candidate is tagged only if every list contains it, and the inner loop stops
                ' at the first list that lacks it. For example, lists {A,B,C} and {B,C,D} tag only
                ' B and C.
                bIsInAll = True
                For j = 0 To _ActContactListArray.Length - 1
                    If Not _ActContactListArray(j).List.Contains(oContactList(i)) Then
                        bIsInAll = False
                        Exit For
                    End If
                Next
                If (bIsInAll) Then
                    oContactList.TaggedItems.Add(oContactList(i))
                End If
            Next
            Try
                ' The tagged contacts become the new list in the same sort order as the
                ' candidates; a failure is recorded on ErrorManager and the old list is kept.
                _ContactList = oContactManager.GetTaggedContacts(oSortCriteria, oContactList)
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region " union "
    ''' <summary>
    ''' Union of the given lists, run through loadUnion_Start while the status form is open.
    ''' </summary>
    Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActContactListArray() As ActContactList) As Boolean
        Try
            oStatus.StartEvent = AddressOf loadUnion_Start
            oStatus.CancelEvent = AddressOf Cancel
            _ActContactListArray = oActContactListArray
            _Cancel = False
            oActApp.AddOwnedForm(CType(oStatus, Form))
            oStatus.ShowDialog(CType(oActApp, IWin32Window))
            If Not (_Cancel) Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            Dim j As Integer
            Dim bIsInAtLeastAOne As Boolean
            Dim oContactList As ContactList
            Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
            Dim oStatus As StatusForm1
            oStatus = TryCast(sender, StatusForm1)
            If (oStatus Is Nothing) Then
                ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Return
            End If
            ' Same shortcuts as the intersection: no lists gives Nothing, and a single list is
            ' taken over unchanged.
            If _ActContactListArray Is Nothing Then
                _ContactList = Nothing
                Return
            End If
            If _ActContactListArray.Length = 0 Then
                _ContactList = Nothing
                Return
            End If
            If _ActContactListArray.Length = 1 Then
                _ContactList = _ActContactListArray(0).List
                Return
            End If
            oSortCriteria = If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria)
            oContactList = oActApp.ActFramework.Contacts.GetContacts(oSortCriteria)
            oContactList.TaggedItems.Clear()
            oStatus.progressBar1.Minimum = 0
            oStatus.progressBar1.Maximum = oContactList.Count
            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, "0", oContactList.Count.ToString)
            For i = 0 To oContactList.Count - 1
                oStatus.progressBar1.Value = i + 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, CStr(i + 1), oContactList.Count.ToString)
                Application.DoEvents()
                If (_Cancel) Then
                    Return
                End If
                ' A candidate is tagged as soon as any list contains it. With {A,B} and {B,C} the
                ' result is A, B and C, because each candidate is visited once however many lists
                ' hold it.
                bIsInAtLeastAOne = False
                For j = 0 To _ActContactListArray.Length - 1
                    If _ActContactListArray(j).List.Contains(oContactList(i)) Then
                        bIsInAtLeastAOne = True
                        Exit For
                    End If
                Next
                If (bIsInAtLeastAOne) Then
                    oContactList.TaggedItems.Add(oContactList(i))
                End If
            Next
            Try
                _ContactList = oContactManager.GetTaggedContacts(oSortCriteria, oContactList)
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region " invert "
    ''' <summary>
    ''' Keeps the contacts of oTargetList that appear in none of the other lists. The target object
    ''' is left as it is, and the result becomes this object's list.
    ''' </summary>
    Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActContactList, ByVal ParamArray oActContactListArray() As ActContactList) As Boolean
        Try
            oStatus.StartEvent = AddressOf loadInvert_Start
            oStatus.CancelEvent = AddressOf Cancel
            _TargetList = oTargetList
            _ActContactListArray = oActContactListArray
            _Cancel = False
            oActApp.AddOwnedForm(CType(oStatus, Form))
            oStatus.ShowDialog(CType(oActApp, IWin32Window))
            If Not (_Cancel) Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim i As Integer
            Dim j As Integer
            Dim bIsInAtLeastAOne As Boolean
            Dim oContactList As ContactList
            Dim oSortCriteria() As Act.Shared.Collections.SortCriteria
            Dim oStatus As StatusForm1
            oStatus = TryCast(sender, StatusForm1)
            If (oStatus Is Nothing) Then
                ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Return
            End If
            oSortCriteria = If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria)
            ' Unlike union and intersection, the candidates here are the target's own contacts.
            oContactList = _TargetList.List
            ' The result is collected in a separate list, so the tags on the target's own
            ' ContactList object stay as they are.
            Dim oTaggedList As ContactList = oActApp.ActFramework.Contacts.GetContacts(oSortCriteria)
            oTaggedList.TaggedItems.Clear()
            ' With nothing to subtract, the result is the target's ContactList object itself, not
            ' a filtered copy.
            If _ActContactListArray Is Nothing Then
                _ContactList = oContactList
                Return
            End If
            If _ActContactListArray.Length = 0 Then
                _ContactList = oContactList
                Return
            End If
            oStatus.progressBar1.Minimum = 0
            oStatus.progressBar1.Maximum = oContactList.Count
            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, "0", oContactList.Count.ToString)
            For i = 0 To oContactList.Count - 1
                oStatus.progressBar1.Value = i + 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYContacts, CStr(i + 1), oContactList.Count.ToString)
                Application.DoEvents()
                If (_Cancel) Then
                    Return
                End If
                ' Here True means the contact is in none of the lists: the flag starts True and is
                ' cleared by the first list that contains the contact. For example, target
                ' {A,B,C,D} minus {B} and {D} gives {A,C}.
                bIsInAtLeastAOne = True
                For j = 0 To _ActContactListArray.Length - 1
                    If _ActContactListArray(j).List.Contains(oContactList(i)) Then
                        bIsInAtLeastAOne = False
                        Exit For
                    End If
                Next
                If (bIsInAtLeastAOne) Then
                    oTaggedList.TaggedItems.Add(oContactList(i))
                End If
            Next
            Try
                ' The result is ordered by the current contact list's criteria, not by the
                ' target's order.
                _ContactList = oContactManager.GetTaggedContacts(oSortCriteria, oTaggedList)
            Catch ex As Exception
                ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Attached as CancelEvent by every public operation. It only sets the flag, which the running
    ''' _Start loop sees at its next poll after DoEvents.
    ''' </summary>
    Public Sub Cancel(ByVal sender As Object, ByVal e As System.EventArgs)
        _Cancel = True
    End Sub


    ''' <summary>
    ''' Companies linked to the contacts of the current list, wrapped in a new ActCompanyList.
    ''' Returns Nothing if no CompanyManager was obtained in the constructor, or on error.
    ''' </summary>
    Public Function getLinkedCompanies() As ActCompanyList
        Try
            Dim oCompanyList As CompanyList
            Dim oActCompanyList As New ActCompanyList(oActApp)
            If oCompanyManager Is Nothing Then
                ErrorManager.SetError("Fehler bei getLinkedCompanies(): CompanyManager wurde nicht geladen.")
                Return Nothing
            End If
            oCompanyList = oCompanyManager.GetLinkedCompanies(_ContactList)
            oActCompanyList.loadByCompanyList(oCompanyList)
            Return oActCompanyList
        Catch ex As Exception
            ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opportunities for the contacts of the current list, wrapped in a new ActOpportunityList,
    ''' with the same Nothing cases as getLinkedCompanies.
    ''' </summary>
    Public Function getLinkedOpportunities() As ActOpportunityList
        Try
            Dim oOpportunityList As OpportunityList
            Dim oActOpportunityList As New ActOpportunityList(oActApp)
            If oOpportunityManager Is Nothing Then
                ErrorManager.SetError("Fehler bei getLinkedOpportunities(): OpportunityManager wurde nicht geladen.")
                Return Nothing
            End If
            oOpportunityList = oOpportunityManager.GetOpportunitiesByContacts(_ContactList)
            oActOpportunityList.loadByOpportunityList(oOpportunityList)
            Return oActOpportunityList
        Catch ex As Exception
            ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function
#End Region

End Class
End Namespace
