Option Explicit On
Option Strict On

Imports System.Collections.Generic

Imports MSReg4Lib
Imports Act
Imports Act.UI
Imports Act.UI.Calendar
Imports Act.Framework
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Framework.Companies
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Shared.KeyBuilder

Imports DalraRel.ACTRemote
Imports DalraRel.SybeVel6.Plugin.Manager
Imports DalraRel.SybeVel6.Plugin.TaskPane
Imports DalraRel.SybeVel6.Plugin.Business
Imports DalraRel.SybeVel6.Plugin.Profile

Imports System.Drawing

Namespace Entity
Public Class ActGroupList
    Implements IHasErrorManager

    ''' <summary>
    ''' Host application: the source of the framework managers and the application state (current
    ''' lists and sort criteria), and the owner window of every status dialog.
    ''' </summary>
    Private WithEvents oActApp As ActApplication

    ''' <summary>
    ''' Created in the constructor. The _Start handlers record failures here and return quietly, so
    ''' a True from addGroup, loadIntersection, loadUnion or loadInvert only means the dialog was
    ''' not cancelled, not that a new list was built.
    ''' </summary>
    Private oErrorManager As IErrorManager

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' The current result. It is replaced by each load method and by each completed set operation,
    ''' and it can be Nothing, for example after an intersection or union of zero lists.
    ''' </summary>
    Private _GroupList As Act.Framework.Groups.GroupList
    Public ReadOnly Property List() As Act.Framework.Groups.GroupList
        Get
            Return _GroupList
        End Get
    End Property

    ''' <summary>
    ''' These four managers are taken from the framework in the constructor and stay Nothing when no
    ''' application was passed, so later calls that use them fail inside their own Try blocks.
    ''' </summary>
    Private oContactManager As ContactManager
    Private oGroupManager As GroupManager
    Private oCompanyManager As CompanyManager
    Private oOpportunityManager As OpportunityManager

    ''' <summary>
    ''' Without an application the object is still created, but only the error is recorded. Every
    ''' later method that touches oActApp or a manager then ends in its Catch block.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication)
        Try
            oActApp = actApp
            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception

            End Try
            If Not oActApp Is Nothing Then
                oContactManager = oActApp.ActFramework.Contacts
                oGroupManager = oActApp.ActFramework.Groups
                oCompanyManager = oActApp.ActFramework.Companies
                oOpportunityManager = oActApp.ActFramework.Opportunities
            Else
                Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region "Load Known GroupList"
    ''' <summary>
    ''' Adopts the given list as the current one without checking it for Nothing, so later
    ''' operations work directly on the caller's list.
    ''' </summary>
    Public Function loadByGroupList(ByVal GroupList As Act.Framework.Groups.GroupList) As Integer
        _GroupList = GroupList
    End Function

    Public Function loadCurrentGroupList() As Integer
        Try
            ' Takes whatever group list the Act UI currently holds, which may be Nothing.
            _GroupList = oActApp.ApplicationState.CurrentGroupList
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    Public Function loadAllGroups(ByVal oSortCriteria() As SortCriteria) As Integer
        Try
            ' Loads every group from the GroupManager in the order given by oSortCriteria.
            _GroupList = oGroupManager.GetGroups(oSortCriteria)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shared cancel flag. Each dialog method resets it to False before showing its form, only
    ''' Cancel sets it to True, and each method reads it after ShowDialog returns to decide its
    ''' result.
    ''' </summary>
    Dim _Cancel As Boolean
    ''' <summary>
    ''' The single group that addGroup_Start places in front of the current list.
    ''' </summary>
    Dim _Group As Act.Framework.Groups.Group
    ''' <summary>
    ''' Result is True unless Cancel was raised while the dialog ran. If showing the dialog throws,
    ''' a message box appears and the function falls back to the Boolean default, False.
    ''' </summary>
    Public Function addGroup(ByVal oStatus As StatusForm1, ByVal oGroup As Act.Framework.Groups.Group) As Boolean
        Try
            oStatus.StartEvent = New EventHandler(AddressOf addGroup_Start)
            oStatus.CancelEvent = New EventHandler(AddressOf Cancel)
            _Group = oGroup
            _Cancel = False
            ' ShowDialog blocks until the status form closes, so the handler has finished or been
            ' cancelled by the time _Cancel is read below.
            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)
            If Not _Cancel Then
                addGroup = True
            Else
                addGroup = False
            End If

        Catch exp As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbCrLf & vbCrLf & exp.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Same as the other overload, except that the group is taken from the wrapper's Entity.
    ''' </summary>
    Public Function addGroup(ByVal oStatus As StatusForm1, ByVal oActGroup As ActGroup) As Boolean
        Try
            oStatus.StartEvent = New EventHandler(AddressOf addGroup_Start)
            oStatus.CancelEvent = New EventHandler(AddressOf Cancel)
            _Group = oActGroup.Entity
            _Cancel = False
            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)
            If Not _Cancel Then
                addGroup = True
            Else
                addGroup = False
            End If

        Catch exp As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbCrLf & vbCrLf & exp.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds the union of _Group and the current _GroupList. Example: with 3 groups loaded, the
    ''' progress maximum is 4, the label starts at 1 of 4, the new group is tagged first, and the
    ''' loop then tags the others as steps 2, 3 and 4. Nothing changes if _Group is Nothing or the
    ''' sender is not a StatusForm1.
    ''' </summary>
    Public Sub addGroup_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Exit Sub
            End If

            If _Group Is Nothing Then
                Exit Sub
            End If

            Dim olist As Act.Framework.Groups.GroupList
            Dim i As Integer
            If _GroupList Is Nothing Then
                ' A fresh list of all groups serves only to carry tags. It is cleared so that only
                ' the groups added below reach GetTaggedGroups.
                olist = oActApp.ActFramework.Groups.GetGroups(CType(Nothing, Act.Shared.Collections.SortCriteria()))
                olist.TaggedItems.Clear()
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = 1
                oStatus.progressBar1.Value = 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, "1", "1")
                olist.TaggedItems.Add(_Group)
                ' DoEvents lets the dialog process a Cancel click. Leaving at this point keeps the
                ' previous _GroupList untouched.
                Application.DoEvents()
                If _Cancel Then
                    Exit Sub
                End If
            Else
                olist = oActApp.ActFramework.Groups.GetGroups(CType(Nothing, Act.Shared.Collections.SortCriteria()))
                olist.TaggedItems.Clear()
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = _GroupList.Count + 1
                oStatus.progressBar1.Value = 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, "1", (_GroupList.Count + 1).ToString())
                olist.TaggedItems.Add(_Group)
                For i = 0 To _GroupList.Count - 1
                    oStatus.progressBar1.Value = i + 2
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, (i + 2).ToString, (_GroupList.Count() + 1).ToString())
                    Application.DoEvents()
                    If _Cancel Then
                        Exit Sub
                    End If
                    olist.TaggedItems.Add(_GroupList(i))
                Next
            End If

            Try
                Dim sortCriteria As Act.Shared.Collections.SortCriteria()
                ' The result takes the sort order of the group list currently shown, or the
                ' default order when none is shown.
                If Me.oActApp.ApplicationState.CurrentGroupList Is Nothing Then
                    sortCriteria = Nothing
                Else
                    sortCriteria = Me.oActApp.ApplicationState.CurrentGroupList.SortCriteria
                End If
                ' The result is a new list that holds only the tagged groups, and it replaces
                ' _GroupList.
                _GroupList = oGroupManager.GetTaggedGroups(sortCriteria, olist)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
        Catch exp As Exception
            MSGlobal.ErrorMsgBox(exp)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Any number of lists may be passed. They are kept in _ActGroupListArray for
    ''' loadIntersection_Start, which runs while the dialog is open.
    ''' </summary>
    Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
        Try
            oStatus.StartEvent = New EventHandler(AddressOf loadIntersection_Start)
            oStatus.CancelEvent = New EventHandler(AddressOf Cancel)
            Me._ActGroupListArray = oActGroupListArray
            _Cancel = False
            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)
            If Not _Cancel Then
                loadIntersection = True
            Else
                loadIntersection = False
            End If
        Catch exp As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Gruppenlisten." & vbCrLf & vbCrLf & exp.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Input lists for the intersection, union and difference handlers. Each public set method
    ''' stores them here before showing its dialog.
    ''' </summary>
    Dim _ActGroupListArray() As ActGroupList
    ''' <summary>
    ''' Tests every group in the database against every input list and keeps a group only if all
    ''' inputs contain it. Example: inputs {A,B,C} and {B,C,D} tag B and C. With zero inputs the
    ''' result is Nothing. With one input the result is that input's List as it stands, unsorted and
    ''' without progress display.
    ''' </summary>
    Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Exit Sub
            End If

            If _ActGroupListArray Is Nothing Then
                _GroupList = Nothing
                Exit Sub
            End If
            If _ActGroupListArray.Length = 0 Then
                _GroupList = Nothing
                Exit Sub
            ElseIf _ActGroupListArray.Length = 1 Then
                _GroupList = _ActGroupListArray(0).List
                Exit Sub
            End If
            Dim sortCriteria As Act.Shared.Collections.SortCriteria() = Nothing
            ' The sort criteria of the current group list decide both the order of the working
            ' list and the order of the result.
            If Me.oActApp.ApplicationState.CurrentGroupList IsNot Nothing Then sortCriteria = CType(Me.oActApp.ApplicationState.CurrentGroupList, DataList(Of IData)).SortCriteria
            Dim olistWork As Act.Framework.Groups.GroupList = oActApp.ActFramework.Groups.GetGroups(sortCriteria)
            Dim oInclude As Boolean
            Dim i, j As Integer
            olistWork.TaggedItems.Clear()
            oStatus.progressBar1.Minimum = 0
            ' Progress counts all groups in the database, not the groups in the inputs, because
            ' the outer loop runs over every group.
            oStatus.progressBar1.Maximum = olistWork.Count()
            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, "0", olistWork.Count().ToString)
            'Durchlaufe alle Gruppe
            For i = 0 To olistWork.Count - 1
                oStatus.progressBar1.Value = i + 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, (i + 1).ToString, olistWork.Count().ToString())
                Application.DoEvents()
                If _Cancel Then
                    Exit Sub
                End If
                oInclude = True
                'Prüfe ob die Gruppe in allen Listen vertreten ist
                For j = 0 To _ActGroupListArray.Length - 1
                    ' An input whose List is Nothing makes this call throw, and the outer Catch
                    ' then reports the exception in a message box.
                    If Not _ActGroupListArray(j).List.Contains(olistWork(i)) Then
                        oInclude = False
                        ' One input that lacks the group is enough to exclude it, so the remaining
                        ' inputs are skipped.
                        Exit For
                    End If
                Next
                If oInclude Then
                    olistWork.TaggedItems.Add(olistWork(i))
                End If
            Next
            Try
                Dim olist As Act.Framework.Groups.GroupList
                ' Builds the result from the tags alone and sorts it the same way as the working
                ' list.
                olist = oGroupManager.GetTaggedGroups(sortCriteria, olistWork)
                _GroupList = olist
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
        Catch exp As Exception
            MSGlobal.ErrorMsgBox(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Same dialog flow as loadIntersection, but with the union handler.
    ''' </summary>
    Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
        Try
            oStatus.StartEvent = New EventHandler(AddressOf loadUnion_Start)
            oStatus.CancelEvent = New EventHandler(AddressOf Cancel)
            Me._ActGroupListArray = oActGroupListArray
            _Cancel = False
            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)
            If Not _Cancel Then
                loadUnion = True
            Else
                loadUnion = False
            End If
        Catch exp As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Gruppenlisten." & vbCrLf & vbCrLf & exp.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Keeps a group if at least one input contains it and stops checking at the first hit.
    ''' Example: inputs {A,B} and {B,C} give A, B and C, each only once, because every group of the
    ''' database is visited exactly once. Zero inputs and a single input are handled as in
    ''' loadIntersection_Start.
    ''' </summary>
    Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Exit Sub
            End If

            If _ActGroupListArray Is Nothing Then
                _GroupList = Nothing
                Exit Sub
            End If
            If _ActGroupListArray.Length = 0 Then
                _GroupList = Nothing
                Exit Sub
            ElseIf _ActGroupListArray.Length = 1 Then
                _GroupList = _ActGroupListArray(0).List
                Exit Sub
            End If
            Dim sortCriteria As Act.Shared.Collections.SortCriteria() = Nothing
            If Me.oActApp.ApplicationState.CurrentGroupList IsNot Nothing Then sortCriteria = CType(Me.oActApp.ApplicationState.CurrentGroupList, DataList(Of IData)).SortCriteria
            Dim olistWork As Act.Framework.Groups.GroupList = oActApp.ActFramework.Groups.GetGroups(sortCriteria)
            Dim oInclude As Boolean
            Dim i, j As Integer
            olistWork.TaggedItems.Clear()
            oStatus.progressBar1.Minimum = 0
            oStatus.progressBar1.Maximum = olistWork.Count()
            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, "0", olistWork.Count().ToString)
            'Durchlaufe alle Gruppe
            For i = 0 To olistWork.Count - 1
                oStatus.progressBar1.Value = i + 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, (i + 1).ToString, olistWork.Count().ToString())
                Application.DoEvents()
                If _Cancel Then
                    Exit Sub
                End If
                ' The flag starts False here, the opposite of the intersection, so that any single
                ' match switches it on.
                oInclude = False
                'Prüfe ob die Gruppe in einer der Listen vertreten ist
                For j = 0 To _ActGroupListArray.Length - 1
                    If _ActGroupListArray(j).List.Contains(olistWork(i)) Then
                        oInclude = True
                        Exit For
                    End If
                Next
                If oInclude Then
                    olistWork.TaggedItems.Add(olistWork(i))
                End If
            Next
            Try
                Dim olist As Act.Framework.Groups.GroupList
                olist = oGroupManager.GetTaggedGroups(sortCriteria, olistWork)
                _GroupList = olist
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
        Catch exp As Exception
            MSGlobal.ErrorMsgBox(exp)
        End Try
    End Sub

    ''' <summary>
    ''' The list whose groups are filtered by loadInvert_Start. The groups to remove come from
    ''' _ActGroupListArray.
    ''' </summary>
    Dim _TargetList As ActGroupList
    ''' <summary>
    ''' The result is the groups of oTargetList that appear in none of oActGroupListArray. A target
    ''' without a loaded List makes the handler throw, and that exception is reported in a message
    ''' box.
    ''' </summary>
    Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActGroupList, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
        Try
            oStatus.StartEvent = New EventHandler(AddressOf loadInvert_Start)
            oStatus.CancelEvent = New EventHandler(AddressOf Cancel)
            _TargetList = oTargetList
            _ActGroupListArray = oActGroupListArray
            _Cancel = False
            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)
            If Not _Cancel Then
                loadInvert = True
            Else
                loadInvert = False
            End If
        Catch exp As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Gruppenlisten." & vbCrLf & vbCrLf & exp.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Example: target {A,B,C,D} with exclusion lists {B} and {D,E} tags A and C, and E has no
    ''' effect because only target groups are visited. Unlike intersection and union, a single
    ''' exclusion list still runs the loop.
    ''' </summary>
    Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Exit Sub
            End If

            Dim sortCriteria As Act.Shared.Collections.SortCriteria() = Nothing
            If Me.oActApp.ApplicationState.CurrentGroupList IsNot Nothing Then sortCriteria = CType(Me.oActApp.ApplicationState.CurrentGroupList, DataList(Of IData)).SortCriteria
            ' The target list's own GroupList is the working list. The result is tagged on a
            ' separate list, so the tags on the target's own list stay as they are.
            Dim olistWork As Act.Framework.Groups.GroupList = _TargetList.List
            Dim olistTagged As Act.Framework.Groups.GroupList = oActApp.ActFramework.Groups.GetGroups(sortCriteria)
            Dim oInclude As Boolean
            Dim i, j As Integer
            olistTagged.TaggedItems.Clear()
            ' With no lists to exclude, the result is the target list itself.
            If _ActGroupListArray Is Nothing Then
                _GroupList = olistWork
                Exit Sub
            End If
            If _ActGroupListArray.Length = 0 Then
                _GroupList = olistWork
                Exit Sub
            End If
            oStatus.progressBar1.Minimum = 0
            ' Progress counts the groups of the target list here, not all groups in the database.
            oStatus.progressBar1.Maximum = olistWork.Count()
            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, "0", olistWork.Count().ToString)
            'Durchlaufe alle Gruppe
            For i = 0 To olistWork.Count - 1
                oStatus.progressBar1.Value = i + 1
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, (i + 1).ToString, olistWork.Count().ToString())
                Application.DoEvents()
                If _Cancel Then
                    Exit Sub
                End If
                oInclude = True
                'Prüfe ob die Gruppe nicht in einer der Listen vorhanden ist
                For j = 0 To _ActGroupListArray.Length - 1
                    ' A match in any exclusion list removes the group, and the remaining lists are
                    ' skipped.
                    If _ActGroupListArray(j).List.Contains(olistWork(i)) Then
                        oInclude = False
                        Exit For
                    End If
                Next
                If oInclude Then
                    ' Tags go onto olistTagged, which holds all groups, so the tagged groups can
                    ' be resolved even though they are read from the target list.
                    olistTagged.TaggedItems.Add(olistWork(i))
                End If
            Next
            Try
                Dim olist As Act.Framework.Groups.GroupList
                olist = oGroupManager.GetTaggedGroups(sortCriteria, olistTagged)
                _GroupList = olist
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
        Catch exp As Exception
            MSGlobal.ErrorMsgBox(exp)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Result of getContacts(StatusForm2). It is reset to Nothing before each dialog, and only a
    ''' run that finishes without cancel or error assigns it, so Nothing signals both cancel and
    ''' failure.
    ''' </summary>
    Dim _ContactList As ActContactList
    ''' <summary>
    ''' Checks that a group list is loaded and a form was passed, then runs getContacts_Start inside
    ''' the modal dialog. Cancellation shows up as a Nothing result rather than as False.
    ''' </summary>
    Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
        Try
            If _GroupList Is Nothing Then
                Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine GroupList geladen.")
                getContacts = Nothing
                Exit Function
            End If
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                getContacts = Nothing
                Exit Function
            End If
            oStatus.StartEvent = New EventHandler(AddressOf getContacts_Start)
            oStatus.CancelEvent = New EventHandler(AddressOf Cancel)
            _ContactList = Nothing
            _Cancel = False
            oActApp.AddOwnedForm(oStatus)
            oStatus.ShowDialog(oActApp)
            getContacts = _ContactList
        Catch exp As Exception
            MsgBox("Fehler beim Anzeigen des Status-Fensters für GroupList.getContacts()." & vbCrLf & vbCrLf & exp.ToString)
            getContacts = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Visits every group and reads its contacts in the sort order of the current contact list. It
    ''' collects each contact ID once, in the order first seen, and then loads all those contacts in
    ''' one call. Example: groups with {c1,c2} and {c2,c3} give the IDs c1, c2 and c3, and the label
    ''' reports 3 contacts found. The outer bar tracks groups and the inner bar tracks the contacts
    ''' of the current group.
    ''' </summary>
    Public Sub getContacts_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oContactList As ContactList
            Dim oContactIDList As New System.Collections.Generic.List(Of Guid)
            Dim oStatus As StatusForm2 = TryCast(sender, StatusForm2)
            If oStatus Is Nothing Then
                Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                Exit Sub
            End If
            Dim oGroup As Act.Framework.Groups.Group
            Dim i, j As Integer
            Try
                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = _GroupList.Count()
                oStatus.progressBar1.Value = 0
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, "0", _GroupList.Count().ToString)
                'Durchlaufe alle Gruppe
                For i = 0 To _GroupList.Count - 1
                    ' Goes through the CObj conversion because GetMutableEntity does not return
                    ' the Group type directly.
                    oGroup = CType(CObj(_GroupList.GetMutableEntity(i)), Act.Framework.Groups.Group)
                    oContactList = oGroup.GetContacts(If(Me.oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentContactList.SortCriteria))
                    oStatus.progressBar1.Value = i + 1
                    oStatus.progressBar2.Minimum = 0
                    oStatus.progressBar2.Maximum = oContactList.Count
                    oStatus.progressBar2.Value = 0
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, (i + 1).ToString, _GroupList.Count().ToString())
                    oStatus.lblInfo2.Text &= vbCrLf & String.Format(ResEntity.msgXOfYContacts, "0", oContactList.Count.ToString())
                    For j = 0 To oContactList.Count - 1
                        ' List(Of Guid).Contains is a linear search, so removing duplicates costs
                        ' time that grows roughly with the square of the number of contacts.
                        If Not oContactIDList.Contains(CType(oContactList(j), Act.Framework.MutableEntities.MutableEntity).ID) Then
                            oContactIDList.Add(CType(oContactList(j), Act.Framework.MutableEntities.MutableEntity).ID)
                        End If
                        oStatus.progressBar2.Value = j + 1
                        oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYGroups, (i + 1).ToString, _GroupList.Count().ToString())
                        oStatus.lblInfo2.Text &= vbCrLf & String.Format(ResEntity.msgXOfYContacts, (j + 1).ToString, oContactList.Count.ToString())
                        ' lblInfo3 shows the running count of distinct contacts, not of contacts
                        ' visited.
                        oStatus.lblInfo3.Text = String.Format(ResEntity.msgXContactsFound, oContactIDList.Count)
                        Application.DoEvents()
                        ' A cancel in the middle of a group leaves _ContactList as Nothing, and
                        ' getContacts then returns Nothing.
                        If _Cancel Then
                            Exit Sub
                        End If
                    Next
                Next
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
            Try
                ' A single lookup of all the collected IDs. The result order comes from the
                ' current contact list's sort criteria, not from the order in which groups were
                ' visited.
                oContactList = oActApp.ActFramework.Contacts.GetContactsByID(If(Me.oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, Me.oActApp.ApplicationState.CurrentContactList.SortCriteria), oContactIDList.ToArray())
                _ContactList = New ActContactList(oActApp)
                _ContactList.loadByContactList(oContactList)
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
                Exit Sub
            End Try
        Catch exp As Exception
            MSGlobal.ErrorMsgBox(exp)
        End Try
    End Sub

    ''' <summary>
    ''' Attached as the CancelEvent of every status dialog. It only sets the flag, and the running
    ''' handler stops at its next check after DoEvents.
    ''' </summary>
    Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)
        _Cancel = True
    End Sub

    ''' <summary>
    ''' Acts only when the group list view is active and otherwise returns the Boolean default,
    ''' False. The primary sort column of the current list is checked first. If its ColumnType is
    ''' not 0, ActGlobal.compareVersion("9", ACTVersion) is negative and the user answers Yes, the
    ''' method stops with False. Otherwise _GroupList becomes the groups selected in the current
    ''' view.
    ''' </summary>
    Public Function loadSelectedGroups() As Boolean
        Try
            If ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.GroupListView Then
                Dim ACTVersion As String = ActGlobal.getACTVersion(Me.oActApp)

                Dim actColumn As Act.Framework.MetaData.Column

                ' Only the first sort criterion is looked at. An empty but non-Nothing array makes
                ' the index below throw, and the outer Catch reports that.
                Dim sortCriteria() As Act.Shared.Collections.SortCriteria = CType(Me.oActApp.ApplicationState.CurrentGroupList, DataList(Of IData)).SortCriteria
                If Not sortCriteria Is Nothing Then
                    actColumn = oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(CObj(sortCriteria(0).Property), Groups.GroupFieldDescriptor)).Column
                    If ActGlobal.compareVersion("9", ACTVersion) < 0 Then
                        If actColumn.ColumnType <> CType(0, Act.Framework.MetaData.Column.ColumnTypeNum) Then
                            Dim res As MsgBoxResult = MsgBox(ResEntity.NotPhysicalField, MsgBoxStyle.YesNo)
                            If res = vbYes Then
                                Return False
                            End If
                        End If
                    End If
                End If

                Try
                    ' The current view must implement IProvideSelectedGroups. If the cast or the
                    ' call fails, the error is recorded and False is returned, with an added hint
                    ' when the version string starts with 10.1.
                    _GroupList = CType(CObj(Me.oActApp.CurrentView), IProvideSelectedGroups).GetSelectedGroups()
                    Return True
                Catch ex As Exception
                    If ACTVersion.StartsWith("10.1") Then
                        Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Gruppen." & vbCrLf & "Dies liegt an einem Problem in der ACT! Version 10.1. Bitte machen Sie ein Update auf ACT! Version 10.2 oder höher um den Fehler zu beheben." & vbCrLf & vbCrLf & ex.Message)
                    Else
                        Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Gruppen." & vbCrLf & vbCrLf & ex.Message)
                    End If
                    Return False
                End Try
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' Overload without a dialog: the ContactManager returns the contacts of all groups in
    ''' _GroupList in one call, so there is no progress display and no cancel. It needs a current
    ''' contact list for the sort criteria. Any exception, including a missing contact list, shows a
    ''' message box and returns Nothing.
    ''' </summary>
    Public Function getContacts() As ActContactList
        Try
            Dim sortCriteria() As Act.Shared.Collections.SortCriteria = CType(Me.oActApp.ApplicationState.CurrentContactList, DataList(Of IData)).SortCriteria

            Dim oContactList As ContactList = CType(oContactManager.GetContactsFromGroups(Me._GroupList, sortCriteria), ContactList)

            ' Wraps the framework list so that callers get the same ActContactList type as from
            ' the dialog overload.
            Dim oActContactList As New ActContactList(oActApp)
            oActContactList.loadByContactList(oContactList)

            Return oActContactList

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
