' Wraps an ACT! group list and builds new group lists from it: adding one group, intersection,
' union and difference with other ActGroupList objects, loading the current, all or selected
' groups, and collecting the contacts of the held groups. Each long-running operation has two
' parts. A public method stores its inputs in fields, assigns a status form's StartEvent to the
' matching *_Start handler and its CancelEvent to Cancel, and shows the form modally. The handler
' does the work, calling Application.DoEvents between steps and checking the shared _Cancel flag.
' Results are built by tagging groups in a GroupList and asking the GroupManager for the tagged
' groups, which then replace _GroupList.
Imports System.Windows.Forms
Imports Act.Shared.Collections
Imports DalraRel.SybeVel5.Plugin.ACTGlobal
Imports Act.Framework
Imports Act.Framework.Groups
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Opportunities
Imports Act.Framework.MetaData
Imports Act.UI

Namespace Entity

    ''' <summary>
    ''' Holds one GroupList, exposed by List, as the current result; every load and set operation
    ''' replaces it, and other instances are read only through their List when combined.
    ''' </summary>
    Public Class ActGroupList
        Implements IHasErrorManager

        ''' <summary>
        ''' Host application; it supplies the framework managers, the application state (current
        ''' lists and their sort criteria) and the owner window of every status dialog.
        ''' </summary>
        Private WithEvents oActApp As Act.UI.ActApplication
        Private oErrorManager As IErrorManager
        ''' <summary>
        ''' The result that every operation writes; Nothing until something is loaded, and set back
        ''' to Nothing by intersection or union when they are given no lists.
        ''' </summary>
        Private _GroupList As Groups.GroupList

        ''' <summary>
        ''' Framework managers copied from the ActApplication in the constructor; they stay Nothing
        ''' when no application is passed.
        ''' </summary>
        Private oContactManager As ContactManager
        Private oGroupManager As GroupManager
        Private oCompanyManager As CompanyManager
        Private oOpportunityManager As OpportunityManager

        ''' <summary>
        ''' Shared by each starter, its _Start handler and Cancel; reset to False before every
        ''' dialog and read after each DoEvents call.
        ''' </summary>
        Private _Cancel As Boolean

        ''' <summary>
        ''' Inputs parked by the public starters for their _Start handlers, because the EventHandler
        ''' signature carries only sender and e.
        ''' </summary>
        Private _TargetList As ActGroupList
        Private _ActGroupListArray As ActGroupList()
        ''' <summary>
        ''' Result of getContacts_Start; stays Nothing until that handler finishes without cancel or
        ''' error.
        ''' </summary>
        Private _ContactList As ActContactList

        Private _Group As Groups.Group

        Public ReadOnly Property List() As Groups.GroupList
            Get
                Return _GroupList
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property

        ''' <summary>
        ''' The ErrorManager is created first so that a missing actApp can be recorded. The managers
        ''' are taken from the framework only when actApp is given.
        ''' </summary>
        Public Sub New(ByRef actApp As Act.UI.ActApplication)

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
                    ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
                End If

            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.New()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Adopts the given list as the result without sorting; the Integer result is never
        ''' assigned, so it is 0.
        ''' </summary>
        Public Function loadByGroupList(ByVal GroupList As Groups.GroupList) As Integer

            _GroupList = GroupList

        End Function

        ''' <summary>
        ''' Takes the group list the application is currently showing; on error the previous
        ''' _GroupList is kept and the exception is shown in a message box.
        ''' </summary>
        Public Function loadCurrentGroupList() As Integer

            Try
                _GroupList = oActApp.ApplicationState.CurrentGroupList

            Catch ex As Exception
                MsgBox("Fehler in ActGroupList.loadCurrentGroupList()" & vbCrLf & vbCrLf & ex.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Loads every group in the order given by oSortCriteria, with the same error handling as
        ''' loadCurrentGroupList.
        ''' </summary>
        Public Function loadAllGroups(ByVal oSortCriteria As SortCriteria()) As Integer

            Try
                _GroupList = Me.oGroupManager.GetGroups(oSortCriteria)

            Catch ex As Exception
                MsgBox("Fehler in ActGroupList.loadAllGroups()" & vbCrLf & vbCrLf & ex.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Adds one group to the held list through the status dialog, with addGroup_Start doing the
        ''' merge. Returns False when the user cancelled, True otherwise, and the default False if
        ''' showing the dialog throws.
        ''' </summary>
        Public Function addGroup(ByVal oStatus As StatusForm1, ByVal oGroup As Act.Framework.Groups.Group) As Boolean
            Try
                ' The handlers are assigned, not added, so each call replaces whatever was wired
                ' to this form before.
                oStatus.StartEvent = New EventHandler(AddressOf addGroup_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                _Group = oGroup

                _Cancel = False
                ' The form is owned by the application window and shown modally, so ShowDialog
                ' returns only after it closes; _Cancel is read afterwards to choose the result.
                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(Me.oActApp)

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
        ''' Same as the overload above, but takes the group from the wrapper's Entity.
        ''' </summary>
        Public Function addGroup(ByVal oStatus As StatusForm1, ByVal oActGroup As ActGroup) As Boolean
            Try
                oStatus.StartEvent = New EventHandler(AddressOf addGroup_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                _Group = oActGroup.Entity

                _Cancel = False
                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(Me.oActApp)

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
        ''' Builds a tagged set of _Group followed by every group of _GroupList, then replaces
        ''' _GroupList with the tagged groups in the sort order of the current group list. With no
        ''' held list, the result is just _Group.
        ''' </summary>
        Public Sub addGroup_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Return
                End If

                ' With no group to add, _GroupList is left untouched.
                If _Group Is Nothing Then
                    Return
                End If

                Dim tmpGroupList As Groups.GroupList

                If _GroupList Is Nothing Then

                    ' GetGroups only supplies a list object whose TaggedItems can carry the
                    ' selection; its tags are cleared so that only the groups added below count.
                    tmpGroupList = oActApp.ActFramework.Groups.GetGroups(Nothing)
                    tmpGroupList.TaggedItems.Clear()

                    ' A single step in total, so the bar and the label show 1 of 1 at once.
                    oStatus.progressBar1.Minimum = 00
                    oStatus.progressBar1.Maximum = 1
                    oStatus.progressBar1.Value = 1

                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, "1", "1")

                    tmpGroupList.TaggedItems.Add(_Group)
                    Application.DoEvents()

                    If _Cancel Then
                        Return
                    End If

                Else

                    tmpGroupList = oActApp.ActFramework.Groups.GetGroups(Nothing)
                    tmpGroupList.TaggedItems.Clear()

                    oStatus.progressBar1.Minimum = 00
                    ' _Group counts as step 1, plus one step per held group: with 3 held groups
                    ' the maximum is 4 and the loop sets the values 2, 3 and 4.
                    oStatus.progressBar1.Maximum = _GroupList.Count + 1
                    oStatus.progressBar1.Value = 1

                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, "1", (_GroupList.Count + 1).ToString)

                    tmpGroupList.TaggedItems.Add(_Group)

                    For i As Integer = 0 To _GroupList.Count - 1

                        oStatus.progressBar1.Value = i + 2

                        oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, (i + 2).ToString, (_GroupList.Count + 1).ToString)
                        ' DoEvents lets the dialog handle a Cancel click while this loop runs on
                        ' the UI thread; on cancel the handler returns before GetTaggedGroups, so
                        ' _GroupList keeps its old contents.
                        Application.DoEvents()

                        If _Cancel Then
                            Return
                        End If

                        tmpGroupList.TaggedItems.Add(_GroupList.Item(i))
                    Next

                End If

                Try
                    Dim SortCriteria As SortCriteria()
                    SortCriteria = Nothing
                    ' The new list follows the sort order of the group list currently shown, or no
                    ' order when none is shown.
                    If oActApp.ApplicationState.CurrentGroupList Is Nothing Then
                        SortCriteria = Nothing
                    Else
                        SortCriteria = oActApp.ApplicationState.CurrentGroupList.SortCriteria
                    End If
                    ' Only the groups tagged above end up in the new list; on failure the message
                    ' goes to the ErrorManager and _GroupList keeps its previous value.
                    Me._GroupList = oGroupManager.GetTaggedGroups(SortCriteria, tmpGroupList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.addGroup_Start()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the held list with the groups present in every given list;
        ''' loadIntersection_Start does the work. Returns False when cancelled.
        ''' </summary>
        Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean

            Try
                oStatus.StartEvent = New EventHandler(AddressOf loadIntersection_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                _ActGroupListArray = oActGroupListArray

                _Cancel = False
                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(Me.oActApp)

                If _Cancel = False Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Gruppenlisten." & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Walks all groups and tags those contained in each list of _ActGroupListArray. Example:
        ''' lists {A, B, C} and {B, C, D} give B and C.
        ''' </summary>
        Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Return
                End If

                ' A missing or empty array gives an empty result (Nothing), not all groups.
                If _ActGroupListArray Is Nothing Then
                    _GroupList = Nothing
                    Return
                End If

                If _ActGroupListArray.Length = 0 Then
                    _GroupList = Nothing
                    Return
                End If

                ' A single list is taken over as it stands, shared with that instance and not
                ' re-sorted, and no progress is shown.
                If _ActGroupListArray.Length = 1 Then
                    _GroupList = _ActGroupListArray(0).List
                    Return
                End If

                ' Without a current group list the groups are read unsorted.
                Dim SortCriteria As SortCriteria() = If(oActApp.ApplicationState.CurrentGroupList Is Nothing, Nothing, oActApp.ApplicationState.CurrentGroupList.SortCriteria)
                ' The candidates are all groups returned by GetGroups, not just those in the given
                ' lists, so the outer loop runs once per group and calls Contains up to once per
                ' list for each.
                Dim tmpGroupList As Groups.GroupList = oActApp.ActFramework.Groups.GetGroups(SortCriteria)

                tmpGroupList.TaggedItems.Clear()

                oStatus.progressBar1.Minimum = 00
                oStatus.progressBar1.Maximum = tmpGroupList.Count

                oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, "0", tmpGroupList.Count.ToString)

                ' Progress advances by one per candidate group, so with 20 groups the label runs
                ' from 1 of 20 to 20 of 20.
                For i As Integer = 0 To tmpGroupList.Count - 1

                    oStatus.progressBar1.Value = i + 1

                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, (i + 1).ToString, tmpGroupList.Count.ToString)
                    Application.DoEvents()

                    If _Cancel Then
                        Return
                    End If

                    ' Each group starts as a member and drops out at the first list that lacks it,
                    ' which also ends the inner loop early.
                    Dim found As Boolean = True

                    For j As Integer = 0 To _ActGroupListArray.Length - 1

                        If _ActGroupListArray(j).List.Contains(tmpGroupList.Item(i)) = False Then

                            found = False

                            Exit For

                        End If

                    Next

                    If found Then
                        tmpGroupList.TaggedItems.Add(tmpGroupList.Item(i))
                    End If

                Next

                Try
                    _GroupList = oGroupManager.GetTaggedGroups(SortCriteria, tmpGroupList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.loadIntersection_Start()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the held list with the groups present in at least one given list;
        ''' loadUnion_Start does the work. Returns False when cancelled.
        ''' </summary>
        Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
            Try
                oStatus.StartEvent = New EventHandler(AddressOf loadUnion_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                _ActGroupListArray = oActGroupListArray

                _Cancel = False
                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(Me.oActApp)

                If _Cancel = False Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Gruppenlisten." & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Same walk as loadIntersection_Start, but a group is tagged as soon as one list contains
        ''' it: lists {A, B} and {B, C} give A, B and C.
        ''' </summary>
        Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Return
                End If

                If _ActGroupListArray Is Nothing Then
                    _GroupList = Nothing
                    Return
                End If

                If _ActGroupListArray.Length = 0 Then
                    _GroupList = Nothing
                    Return
                End If

                ' A single list is taken over unchanged, as in the intersection.
                If _ActGroupListArray.Length = 1 Then
                    _GroupList = _ActGroupListArray(0).List
                    Return
                End If

                Dim SortCriteria As SortCriteria() = If(oActApp.ApplicationState.CurrentGroupList Is Nothing, Nothing, oActApp.ApplicationState.CurrentGroupList.SortCriteria)
                Dim tmpGroupList As Groups.GroupList = oActApp.ActFramework.Groups.GetGroups(SortCriteria)

                tmpGroupList.TaggedItems.Clear()

                oStatus.progressBar1.Minimum = 00
                oStatus.progressBar1.Maximum = tmpGroupList.Count

                oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, "0", tmpGroupList.Count.ToString)

                For i As Integer = 0 To tmpGroupList.Count - 1

                    oStatus.progressBar1.Value = i + 1

                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, (i + 1).ToString, tmpGroupList.Count.ToString)
                    Application.DoEvents()

                    If _Cancel Then
                        Return
                    End If

                    ' Each group starts as not found; the inner loop stops at the first list that
                    ' contains it.
                    Dim found As Boolean = False

                    For j As Integer = 0 To _ActGroupListArray.Length - 1

                        If _ActGroupListArray(j).List.Contains(tmpGroupList.Item(i)) Then

                            found = True

                            Exit For

                        End If

                    Next

                    If found Then
                        tmpGroupList.TaggedItems.Add(tmpGroupList.Item(i))
                    End If

                Next

                Try
                    Me._GroupList = oGroupManager.GetTaggedGroups(SortCriteria, tmpGroupList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.loadUnion_Start()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the held list with the groups of oTargetList that none of the given lists
        ''' contain; loadInvert_Start does the work. Returns False when cancelled.
        ''' </summary>
        Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActGroupList, ByVal ParamArray oActGroupListArray() As ActGroupList) As Boolean
            Try
                oStatus.StartEvent = New EventHandler(AddressOf loadInvert_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                _TargetList = oTargetList
                _ActGroupListArray = oActGroupListArray

                _Cancel = False
                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(Me.oActApp)

                If _Cancel = False Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Gruppenlisten." & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Only the target list's groups are candidates: target {A, B, C} minus lists {B} and {D}
        ''' gives A and C.
        ''' </summary>
        Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oStatus As StatusForm1 = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Return
                End If

                ' Unlike the other set operations, this reads the sort criteria before it checks
                ' its inputs; they are used only by GetTaggedGroups at the end.
                Dim SortCriteria As SortCriteria() = If(oActApp.ApplicationState.CurrentGroupList Is Nothing, Nothing, oActApp.ApplicationState.CurrentGroupList.SortCriteria)
                ' Works on the target's own list object, so the clearing and tagging below also
                ' change the tags on oTargetList.List.
                Dim tmpGroupList As Groups.GroupList = _TargetList.List

                tmpGroupList.TaggedItems.Clear()


                ' With nothing to subtract, the result is the target list itself with its tags
                ' cleared.
                If _ActGroupListArray Is Nothing Then
                    _GroupList = tmpGroupList
                    Return
                End If

                If _ActGroupListArray.Length = 0 Then
                    _GroupList = tmpGroupList
                    Return
                End If


                oStatus.progressBar1.Minimum = 00
                oStatus.progressBar1.Maximum = tmpGroupList.Count

                oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, "0", tmpGroupList.Count.ToString)

                For i As Integer = 0 To tmpGroupList.Count - 1

                    oStatus.progressBar1.Value = i + 1

                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, (i + 1).ToString, tmpGroupList.Count.ToString)
                    Application.DoEvents()

                    If _Cancel Then
                        Return
                    End If

                    ' A group stays in unless some list contains it, and the first such list ends
                    ' the inner loop.
                    Dim found As Boolean = True

                    For j As Integer = 0 To _ActGroupListArray.Length - 1

                        If _ActGroupListArray(j).List.Contains(tmpGroupList.Item(i)) Then

                            found = False

                            Exit For

                        End If

                    Next

                    If found Then
                        tmpGroupList.TaggedItems.Add(tmpGroupList.Item(i))
                    End If

                Next

                Try
                    _GroupList = oGroupManager.GetTaggedGroups(SortCriteria, tmpGroupList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.loadInvert_Start()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Collects the distinct contacts of all held groups via getContacts_Start. Returns Nothing
        ''' when no list is loaded, no form is given, the user cancels or collecting fails, because
        ''' _ContactList is reset before the dialog and set only at the end of the handler.
        ''' </summary>
        Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
            Try
                If _GroupList Is Nothing Then
                    Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine GroupList geladen.")
                    Return Nothing
                End If

                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                    Return Nothing
                End If

                oStatus.StartEvent = New EventHandler(AddressOf getContacts_Start)
                oStatus.CancelEvent = New EventHandler(AddressOf Cancel)

                _ContactList = Nothing

                _Cancel = False

                oActApp.AddOwnedForm(oStatus)
                oStatus.ShowDialog(Me.oActApp)

                ' Holds whatever getContacts_Start left: a new ActContactList or Nothing.
                Return _ContactList

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für GroupList.getContacts()." & vbCrLf & vbCrLf & ex.ToString)
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Gathers contact IDs group by group and keeps each ID once. It then fetches them all in
        ''' one GetContactsByID call, sorted like the current contact list, and wraps the result in
        ''' a new ActContactList.
        ''' </summary>
        Public Sub getContacts_Start(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' IDs are kept in first-seen order and repeats across groups are skipped: groups
                ' {c1, c2} and {c2, c3} yield c1, c2, c3.
                Dim GuidList As New List(Of Guid)

                Dim oStatus As StatusForm2 = TryCast(sender, StatusForm2)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                    Return
                End If

                Dim _Contact As Contacts.Contact
                Dim ContactList As Contacts.ContactList
                ' This local shadows the _Group field, so collecting contacts leaves the group
                ' stored by addGroup untouched.
                Dim _Group As Groups.Group
                Dim oSortCriteria As SortCriteria() = Nothing
                ' The sort criteria stay Nothing when no contact list is shown, and both
                ' GetContacts and GetContactsByID receive that.
                If oActApp.ApplicationState.CurrentContactList IsNot Nothing Then oSortCriteria = oActApp.ApplicationState.CurrentContactList.SortCriteria

                Try

                    oStatus.progressBar1.Minimum = 00
                    oStatus.progressBar1.Maximum = _GroupList.Count
                    oStatus.progressBar1.Value = 0

                    oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, "0", _GroupList.Count.ToString)

                    For i As Integer = 0 To _GroupList.Count - 1

                        ' Groups are read by index from the held list, in its current order.
                        _Group = CType(_GroupList.GetMutableEntity(i), Groups.Group)
                        ' Each group's contacts come in the sort order of the current contact
                        ' list, when one is shown.
                        ContactList = _Group.GetContacts(oSortCriteria)

                        oStatus.progressBar1.Value = i + 1
                        oStatus.progressBar2.Minimum = 00
                        ' The second bar tracks the contacts of the current group and restarts at
                        ' 0 for each group.
                        oStatus.progressBar2.Maximum = ContactList.Count
                        oStatus.progressBar2.Value = 0

                        oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, (i + 1).ToString, _GroupList.Count.ToString)
                        oStatus.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} " & ResSybeVel.Contacts, "0", ContactList.Count.ToString)

                        For j As Integer = 0 To ContactList.Count - 1
                            _Contact = ContactList.Item(j)

                            If Not GuidList.Contains(_Contact.ID) Then
                                GuidList.Add(_Contact.ID)
                            End If

                            oStatus.progressBar2.Value = j + 1

                            oStatus.lblInfo2.Text = String.Format("{0} von {1} " & ResSybeVel.Groups, (i + 1).ToString, _GroupList.Count.ToString)
                            oStatus.lblInfo2.Text &= vbCrLf & String.Format("{0} von {1} " & ResSybeVel.Contacts, (j + 1).ToString, ContactList.Count.ToString)
                            ' Running total of distinct contacts found so far across all groups.
                            oStatus.lblInfo3.Text = String.Format("{0} Kontakte gefunden.", GuidList.Count)

                            Application.DoEvents()
                            ' Cancelling returns before _ContactList is set, so getContacts
                            ' returns Nothing.
                            If _Cancel Then
                                Return
                            End If

                        Next
                    Next

                Catch ex As Exception
                    ' Any failure while reading groups or contacts is recorded and ends the
                    ' handler with no result.
                    Me.ErrorManager.SetError(ex.Message)
                    Return
                End Try
                Try
                    ContactList = oActApp.ActFramework.Contacts.GetContactsByID(oSortCriteria, GuidList.ToArray())
                    _ContactList = New ActContactList(oActApp)
                    Me._ContactList.loadByContactList(ContactList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Return
                End Try


            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.getContacts_Start()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Handles every status form's CancelEvent. It only raises the flag, which the running loop
        ''' reads after its next DoEvents call and which the starters turn into a False result.
        ''' </summary>
        Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)

            _Cancel = True

        End Sub

        ''' <summary>
        ''' Loads the groups selected in the current view. Returns True only when the group list
        ''' view is active and the selection is read; otherwise, when the user answers Yes at the
        ''' prompt or on error, it returns the default False.
        ''' </summary>
        Public Function loadSelectedGroups() As Boolean
            Try

                Dim oColumn As Column
                Dim ACTVersion As String

                If (ActGlobal.getCurrentActView(oActApp) = ActGlobal.ActView.GroupListView) Then

                    ACTVersion = ActGlobal.getACTVersion(oActApp)
                    Dim oSortCriteria As SortCriteria() = oActApp.ApplicationState.CurrentGroupList.SortCriteria

                    ' Only the first sort criterion is checked, and its column decides whether the
                    ' prompt appears.
                    If oSortCriteria IsNot Nothing Then
                        oColumn = oActApp.ActFramework.Lookups.GetCriteriaColumn(oSortCriteria(0).Property).Column

                        ' The prompt appears only when compareVersion of "9" against the running
                        ' version is negative and the sort column is not physical; answering Yes
                        ' ends the call without loading.
                        If (ActGlobal.compareVersion("9", ACTVersion) < 0) Then
                            If Not oColumn.ColumnType = Column.ColumnTypeNum.Physical Then
                                Dim result As MsgBoxResult = MsgBox(ResEntity.NotPhysicalField, MsgBoxStyle.YesNo)

                                If (result = MsgBoxResult.Yes) Then
                                    Return False
                                End If
                            End If
                        End If
                    End If

                    Try

                        ' The current view is cast to IProvideSelectedGroups; a view that does not
                        ' implement it, or a failure while reading the selection, leads to the
                        ' catch below, which records the error and returns False.
                        Me._GroupList = CType(oActApp.CurrentView, Act.UI.IProvideSelectedGroups).GetSelectedGroups

                        Return True

                    Catch ex As Exception

                        ' The wording of the recorded error depends on whether the running version
                        ' string starts with 10.1.
                        If (ACTVersion.StartsWith("10.1")) Then
                            Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Gruppen." & vbCrLf & "Dies liegt an einem Problem in der ACT! Version 10.1. Bitte machen Sie ein Update auf ACT! Version 10.2 oder höher um den Fehler zu beheben." & vbCrLf & vbCrLf & ex.Message)
                        Else
                            Me.ErrorManager.SetError("Fehler beim Laden der ausgewählten Gruppen." & vbCrLf & vbCrLf & ex.Message)
                        End If

                    End Try
                End If

            Catch ex2 As Exception
                MsgBox("Fehler in ActGroupList.loadSelectedGroups()" & vbCrLf & vbCrLf & ex2.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Variant without a status form: the ContactManager collects the contacts of all held
        ''' groups, sorted like the current contact list. Any exception, including one from reading
        ''' that list's sort criteria, is shown in a message box and Nothing is returned.
        ''' </summary>
        Public Function getContacts() As ActContactList
            Try
                Dim oSortCriteria As SortCriteria() = oActApp.ApplicationState.CurrentContactList.SortCriteria
                Dim ContactList As Contacts.ContactList = oContactManager.GetContactsFromGroups(Me._GroupList, oSortCriteria)
                Dim oActContactList As ActContactList

                oActContactList = New ActContactList(oActApp)
                oActContactList.loadByContactList(ContactList)

                Return oActContactList
            Catch ex As Exception
                MsgBox("Fehler in ActGroupList.getContacts()" & vbCrLf & vbCrLf & ex.ToString)
                Return Nothing
            End Try

        End Function

    End Class

End Namespace
