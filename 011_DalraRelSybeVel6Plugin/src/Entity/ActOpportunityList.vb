' Wraps an Act opportunity list and builds new ones from it: adding one opportunity, intersecting,
' uniting or subtracting several lists, and collecting the contacts linked to the loaded
' opportunities. Each long operation is split in two. A public entry method stores its inputs in
' fields, hands its *_Start method to a status form as StartEvent and Cancel as CancelEvent,
' resets _Cancel and shows the form modally. The *_Start method does the work and leaves its
' result in _OpportunityList or _ContactList. Results are assembled by tagging items on a fresh
' list from the opportunity manager, then asking GetTaggedOpportunities for a sorted list of them,
' using the sort criteria of the application's current opportunity list when there is one.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Framework.Serialization.Xml
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Shared.Diagnostics
Imports Act.Shared.Windows.Forms
Imports Act.UI
Imports Act.UI.Calendar.Views
Imports Act.UI.Activities.Views
Imports Act.UI.Opportunities.Views

Namespace Entity

    ''' <summary>
    ''' Holds one OpportunityList as its current result. Each load and set operation replaces that
    ''' reference, and List exposes it so other instances can serve as inputs to intersection, union
    ''' and subtraction.
    ''' </summary>
    Public Class ActOpportunityList
        Implements IHasErrorManager

#Region " Private Members "
        Private WithEvents oActApp As Act.UI.ActApplication

        ''' <summary>
        ''' Failures inside the *_Start methods are recorded here with SetError rather than shown,
        ''' so they reach the caller only through this manager.
        ''' </summary>
        Private oErrorManager As IErrorManager

        ''' <summary>
        ''' The current result. A cancelled or failed *_Start run leaves the previous value in
        ''' place, unless the method sets it to Nothing on purpose.
        ''' </summary>
        Private _OpportunityList As Act.Framework.Opportunities.OpportunityList

        Private oContactManager As Act.Framework.Contacts.ContactManager
        Private oGroupManager As Act.Framework.Groups.GroupManager
        Private oOpportunityManager As Act.Framework.Opportunities.OpportunityManager

        ''' <summary>
        ''' Set only by Cancel and reset to False by every entry method before its dialog opens. The
        ''' work loops check it after each DoEvents, and the entry methods turn it into their
        ''' Boolean result.
        ''' </summary>
        Private _Cancel As Boolean

        ''' <summary>
        ''' These fields carry inputs from the entry methods to their *_Start counterparts, because
        ''' a StartEvent handler receives only sender and e. _TargetList is used only by the
        ''' subtraction; the array is shared by intersection, union and subtraction.
        ''' </summary>
        Private _TargetList As ActOpportunityList
        Private _ActOpportunityListArray() As ActOpportunityList

        ''' <summary>
        ''' Output of getContacts_Start. getContacts clears it first, so a cancelled or failed run
        ''' hands back Nothing.
        ''' </summary>
        Private _ContactList As ActContactList
        ''' <summary>
        ''' Input of addOpportunity_Start, set by either addOpportunity overload.
        ''' </summary>
        Private _Opportunity As Act.Framework.Opportunities.Opportunity
#End Region

#Region " Public Properties "
        Public ReadOnly Property List() As Act.Framework.Opportunities.OpportunityList
            Get
                Return _OpportunityList
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property
#End Region

#Region " Constructor & Initialization "
        Public Sub New(ByRef actApp As Act.UI.ActApplication)
            MyBase.New()
            Try
                oActApp = actApp

                'ErrorManager
                Try
                    If oErrorManager Is Nothing Then
                        oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                End Try

                ' Without an application the managers stay Nothing. Later calls that reach oActApp
                ' or oOpportunityManager then fail inside their own Try blocks.
                If Not oActApp Is Nothing Then
                    oContactManager = oActApp.ActFramework.Contacts
                    oGroupManager = oActApp.ActFramework.Groups
                    oOpportunityManager = oActApp.ActFramework.Opportunities
                Else
                    Me.ErrorManager.SetError("Fehler beim Initialisieren: ActApplication wurde nicht übergeben.")
                End If
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Adopts the caller's list as the current result without copying or tagging. Later
        ''' operations on this instance work on that same list object.
        ''' </summary>
        Public Function loadByOpportunityList(ByVal OpportunityList As Act.Framework.Opportunities.OpportunityList) As Integer
            Try
                _OpportunityList = OpportunityList
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Function

        Public Function loadCurrentOpportunityList() As Integer
            Try
                ' Takes the application's current opportunity list, which other methods here treat
                ' as possibly Nothing.
                _OpportunityList = oActApp.ApplicationState.CurrentOpportunities
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Function

        Public Function loadAllOpportunities(ByVal oSortCriteria() As SortCriteria) As Integer
            Try
                _OpportunityList = oOpportunityManager.GetOpportunities(oSortCriteria)
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Function

        ''' <summary>
        ''' Adds one opportunity in front of the current list. Returns False when the user cancelled
        ''' and True otherwise. The combined list is read from List afterwards.
        ''' </summary>
        Public Function addOpportunity(ByVal oStatus As StatusForm1, ByVal oOpportunity As Act.Framework.Opportunities.Opportunity) As Boolean
            Try
                ' The work is done by addOpportunity_Start, handed to the form as StartEvent.
                ' ShowDialog blocks until the form closes, so the _Cancel value read below covers
                ' the whole run.
                oStatus.StartEvent = AddressOf addOpportunity_Start
                oStatus.CancelEvent = AddressOf Cancel

                _Opportunity = oOpportunity

                _Cancel = False
                ' An owned form stays above its owner, here the Act main window, while it is
                ' shown.
                oActApp.AddOwnedForm(CType(oStatus, System.Windows.Forms.Form))
                oStatus.ShowDialog(oActApp)

                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the other overload; only the opportunity is taken from the wrapper's
        ''' Entity.
        ''' </summary>
        Public Function addOpportunity(ByVal oStatus As StatusForm1, ByVal oActOpportunity As ActOpportunity) As Boolean
            Try
                oStatus.StartEvent = AddressOf addOpportunity_Start
                oStatus.CancelEvent = AddressOf Cancel

                _Opportunity = oActOpportunity.Entity

                _Cancel = False
                oActApp.AddOwnedForm(CType(oStatus, System.Windows.Forms.Form))
                oStatus.ShowDialog(oActApp)

                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Kontaktlisten." & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Tags the new opportunity first and then every item of the current list on a fresh list,
        ''' then sorts the tagged items into the new result. If the sender is not a StatusForm1 or
        ''' no opportunity was given, it returns without changing _OpportunityList.
        ''' </summary>
        Public Sub addOpportunity_Start(ByVal sender As Object, ByVal e As EventArgs)
            Dim oStatus As StatusForm1
            Dim i As Integer
            Dim oList As OpportunityList
            Dim oSortCriteria() As SortCriteria

            Try
                oStatus = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                If _Opportunity Is Nothing Then Exit Sub

                ' With no current list, the result holds just the one opportunity, and progress
                ' jumps straight to 1 of 1.
                If _OpportunityList Is Nothing Then
                    'OpportunityList erstellen
                    oList = oActApp.ActFramework.Opportunities.GetOpportunities(Nothing)
                    ' The fresh list serves only as a container for tags. Clearing its tags means
                    ' GetTaggedOpportunities sees only the items added below.
                    oList.TaggedItems.Clear()

                    oStatus.progressBar1.Minimum = 0
                    oStatus.progressBar1.Maximum = 1
                    oStatus.progressBar1.Value = 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, "1", "1")

                    'Opportunities hinzufügen

                    oList.TaggedItems.Add(_Opportunity)
                    Application.DoEvents()
                    If _Cancel Then
                        Exit Sub
                    End If
                Else
                    'OpportunityList erstellen
                    oList = oActApp.ActFramework.Opportunities.GetOpportunities(Nothing)
                    oList.TaggedItems.Clear()

                    oStatus.progressBar1.Minimum = 0
                    ' One slot is for the new opportunity plus one per existing item. With 4
                    ' existing items, Maximum is 5: the new one shows as 1 of 5, and items 0 to 3
                    ' show as 2 to 5.
                    oStatus.progressBar1.Maximum = _OpportunityList.Count + 1

                    'Verkaufschance hinzufügen
                    oStatus.progressBar1.Value = 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, "1", CStr(_OpportunityList.Count + 1))

                    oList.TaggedItems.Add(_Opportunity)

                    For i = 0 To _OpportunityList.Count - 1
                        oStatus.progressBar1.Value = i + 2
                        oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, CStr(i + 2), CStr(_OpportunityList.Count + 1))
                        ' DoEvents lets the form process a cancel click between items. A cancel
                        ' leaves _OpportunityList at its previous value.
                        Application.DoEvents()
                        If _Cancel Then
                            Exit Sub
                        End If

                        oList.TaggedItems.Add(_OpportunityList.Item(i))
                    Next
                End If

                'aktuelle Liste sortieren
                Try
                    ' The result follows the order of the application's current opportunity list.
                    ' With no current list, Nothing is passed as criteria.
                    If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                        oSortCriteria = Nothing
                    Else
                        oSortCriteria = oActApp.ApplicationState.CurrentOpportunities.SortCriteria
                    End If
                    ' A failure here is only recorded on ErrorManager. The entry method still
                    ' returns True, and List keeps its old value.
                    _OpportunityList = oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the current list with the opportunities that appear in every given list.
        ''' Returns False when the user cancelled.
        ''' </summary>
        Public Function loadIntersection(ByVal oStatus As StatusForm1, ByVal ParamArray oActOpportunityListArray() As ActOpportunityList) As Boolean
            Try
                oStatus.StartEvent = AddressOf loadIntersection_Start
                oStatus.CancelEvent = AddressOf Cancel

                _ActOpportunityListArray = oActOpportunityListArray

                _Cancel = False
                oActApp.AddOwnedForm(CType(oStatus, System.Windows.Forms.Form))
                oStatus.ShowDialog(oActApp)

                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Schnittbildung von Verkaufschancenlisten." & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Scans every opportunity from the manager in the current sort order and tags each one
        ''' that all input lists contain. Each check calls List.Contains, so the work grows with the
        ''' number of opportunities times the number of lists.
        ''' </summary>
        Public Sub loadIntersection_Start(ByVal sender As Object, ByVal e As EventArgs)
            Dim oStatus As StatusForm1
            Dim i, j As Integer

            Dim oList As OpportunityList
            Dim oSortCriteria() As SortCriteria

            Dim bIsInAll As Boolean

            Try
                oStatus = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                ' With no input lists, the result becomes Nothing.
                If _ActOpportunityListArray Is Nothing Then
                    _OpportunityList = Nothing
                    Exit Sub
                End If
                If _ActOpportunityListArray.Length = 0 Then
                    _OpportunityList = Nothing
                    Exit Sub
                End If
                ' A single list is its own intersection. _OpportunityList then refers to that
                ' input's List directly, without progress, tagging or re-sorting.
                If _ActOpportunityListArray.Length = 1 Then
                    _OpportunityList = _ActOpportunityListArray(0).List
                    Exit Sub
                End If

                'Chancenliste erstellen
                If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                    oSortCriteria = Nothing
                Else
                    oSortCriteria = oActApp.ApplicationState.CurrentOpportunities.SortCriteria
                End If
                ' The same criteria order both this scan and the tagged result built at the end.
                oList = oActApp.ActFramework.Opportunities.GetOpportunities(oSortCriteria)
                oList.TaggedItems.Clear()

                oStatus.progressBar1.Minimum = 0
                ' Progress counts scanned opportunities, not list items. With 250 opportunities,
                ' pass i=249 sets the bar to 250, its Maximum.
                oStatus.progressBar1.Maximum = oList.Count
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, "0", CStr(oList.Count))

                'Verkaufschancen hinzufügen
                For i = 0 To oList.Count - 1
                    oStatus.progressBar1.Value = i + 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, CStr(i + 1), CStr(oList.Count))
                    Application.DoEvents()
                    If _Cancel Then
                        Exit Sub
                    End If

                    ' Membership is assumed, and the check stops at the first list that lacks the
                    ' item. For example, an item in lists 0 and 2 of three fails at j=1 and is not
                    ' tagged; list 2 is never checked.
                    bIsInAll = True
                    'Verkaufschance kommt in allen Listen vor
                    For j = 0 To _ActOpportunityListArray.Length - 1
                        If Not _ActOpportunityListArray(j).List.Contains(oList.Item(i)) Then
                            bIsInAll = False
                            Exit For
                        End If
                    Next
                    If bIsInAll Then
                        oList.TaggedItems.Add(oList.Item(i))
                    End If
                Next

                'Chancenliste sortieren
                Try
                    ' A failure to build the sorted list is recorded rather than shown, and the
                    ' previous result stays in place.
                    _OpportunityList = oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the current list with the opportunities found in at least one given list.
        ''' Returns False when the user cancelled.
        ''' </summary>
        Public Function loadUnion(ByVal oStatus As StatusForm1, ByVal ParamArray oActOpportunityListArray() As ActOpportunityList) As Boolean
            Try
                oStatus.StartEvent = AddressOf loadUnion_Start
                oStatus.CancelEvent = AddressOf Cancel

                _ActOpportunityListArray = oActOpportunityListArray

                _Cancel = False
                oActApp.AddOwnedForm(CType(oStatus, System.Windows.Forms.Form))
                oStatus.ShowDialog(oActApp)

                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Vereinigung von Verkaufschancenlisten." & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Uses the same scan as loadIntersection_Start, but tags an item as soon as one input list
        ''' contains it. Each scanned opportunity is visited once by the outer loop, so it is tagged
        ''' at most once even if several lists hold it.
        ''' </summary>
        Public Sub loadUnion_Start(ByVal sender As Object, ByVal e As EventArgs)
            Dim oStatus As StatusForm1
            Dim i, j As Integer

            Dim oList As OpportunityList
            Dim oSortCriteria() As SortCriteria

            Dim bInAny As Boolean

            Try
                oStatus = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                If _ActOpportunityListArray Is Nothing Then
                    _OpportunityList = Nothing
                    Exit Sub
                End If
                If _ActOpportunityListArray.Length = 0 Then
                    _OpportunityList = Nothing
                    Exit Sub
                End If
                ' A single list is taken as the result directly, as in the intersection.
                If _ActOpportunityListArray.Length = 1 Then
                    _OpportunityList = _ActOpportunityListArray(0).List
                    Exit Sub
                End If

                'Chancenliste erstellen
                If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                    oSortCriteria = Nothing
                Else
                    oSortCriteria = oActApp.ApplicationState.CurrentOpportunities.SortCriteria
                End If
                oList = oActApp.ActFramework.Opportunities.GetOpportunities(oSortCriteria)
                oList.TaggedItems.Clear()

                oStatus.progressBar1.Minimum = 0
                oStatus.progressBar1.Maximum = oList.Count
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, "0", CStr(oList.Count))

                'Chancen hinzufügen
                For i = 0 To oList.Count - 1
                    oStatus.progressBar1.Value = i + 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, CStr(i + 1), CStr(oList.Count))
                    Application.DoEvents()
                    If _Cancel Then
                        Exit Sub
                    End If

                    ' For example, an item found only in list 2 of three passes j=0 and j=1, is
                    ' found at j=2 and is tagged. An item in no list leaves bInAny False.
                    bInAny = False
                    'Chance kommt in irgendeiner Liste vor
                    For j = 0 To _ActOpportunityListArray.Length - 1
                        If _ActOpportunityListArray(j).List.Contains(oList.Item(i)) Then
                            bInAny = True
                            Exit For
                        End If
                    Next
                    If bInAny Then
                        oList.TaggedItems.Add(oList.Item(i))
                    End If
                Next

                'Chancenliste sortieren
                Try
                    _OpportunityList = oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Keeps the items of oTargetList that none of the other lists contain, that is the target
        ''' minus the union of the rest. Returns False when the user cancelled.
        ''' </summary>
        Public Function loadInvert(ByVal oStatus As StatusForm1, ByVal oTargetList As ActOpportunityList, ByVal ParamArray oActOpportunityListArray() As ActOpportunityList) As Boolean
            Try
                oStatus.StartEvent = AddressOf loadInvert_Start
                oStatus.CancelEvent = AddressOf Cancel

                _TargetList = oTargetList
                _ActOpportunityListArray = oActOpportunityListArray

                _Cancel = False
                oActApp.AddOwnedForm(CType(oStatus, System.Windows.Forms.Form))
                oStatus.ShowDialog(oActApp)

                If Not _Cancel Then
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für die Invertierung von Verkaufschancenlisten." & vbNewLine & vbNewLine & ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Requires _TargetList to be set. Otherwise the outer Catch is reached before any work.
        ''' </summary>
        Public Sub loadInvert_Start(ByVal sender As Object, ByVal e As EventArgs)
            Dim oStatus As StatusForm1
            Dim i, j As Integer

            Dim oList As OpportunityList
            Dim oSortCriteria() As SortCriteria

            Dim oTagged As OpportunityList
            Dim bIsInOne As Boolean

            Try
                oStatus = TryCast(sender, StatusForm1)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                ' The criteria are read before the early exits below, but those exits return the
                ' target list without re-sorting.
                If oActApp.ApplicationState.CurrentOpportunities Is Nothing Then
                    oSortCriteria = Nothing
                Else
                    oSortCriteria = oActApp.ApplicationState.CurrentOpportunities.SortCriteria
                End If

                'Chancenliste initialisieren
                oList = _TargetList.List
                ' Unlike intersection and union, the scan runs over the target list only. oTagged
                ' is a separate fresh list that carries the tags, so the target list's own tags
                ' are not touched.
                oTagged = oActApp.ActFramework.Opportunities.GetOpportunities(Nothing)
                oTagged.TaggedItems.Clear()

                ' With no lists to subtract, the result is the target list object itself.
                If _ActOpportunityListArray Is Nothing Then
                    _OpportunityList = oList
                    Exit Sub
                End If
                If _ActOpportunityListArray.Length = 0 Then
                    _OpportunityList = oList
                    Exit Sub
                End If

                'Chancen hinzufügen
                oStatus.progressBar1.Minimum = 0
                ' Progress follows the target list: a target of 40 items gives Maximum 40.
                oStatus.progressBar1.Maximum = oList.Count
                oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, "0", CStr(oList.Count))

                For i = 0 To oList.Count - 1
                    oStatus.progressBar1.Value = i + 1
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, CStr(i + 1), CStr(oList.Count))
                    Application.DoEvents()
                    If _Cancel Then
                        Exit Sub
                    End If

                    ' bIsInOne stays True only if no other list contains the item. For example,
                    ' with target {A,B,C} and lists {B} and {C,D}, A survives, B drops at j=0 and
                    ' C at j=1. D is never seen, because only the target is scanned.
                    bIsInOne = True
                    'Chance kommt in keiner der Listen vor
                    For j = 0 To _ActOpportunityListArray.Length - 1
                        If _ActOpportunityListArray(j).List.Contains(oList.Item(i)) Then
                            bIsInOne = False
                            Exit For
                        End If
                    Next
                    If bIsInOne Then
                        oTagged.TaggedItems.Add(oList.Item(i))
                    End If
                Next

                'Chancenliste sortieren
                Try
                    ' Sorting uses the current opportunity criteria, so the result order can
                    ' differ from the target's own order.
                    _OpportunityList = oOpportunityManager.GetTaggedOpportunities(oSortCriteria, oTagged)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                End Try

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the distinct contacts linked to the loaded opportunities as an ActContactList.
        ''' It returns Nothing when no list is loaded, no form is given, the user cancels or the
        ''' collection fails.
        ''' </summary>
        Public Function getContacts(ByVal oStatus As StatusForm2) As ActContactList
            'Alle den Chancen zugeordneten Kontakte ermitteln
            Try
                If _OpportunityList Is Nothing Then
                    Me.ErrorManager.SetError("Fehler in getContacts(): Es ist keine OpportunityList geladen.")
                    Return Nothing
                End If
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError("Fehler in getContacts(): Es wurde kein StatusForm übergeben.")
                    Return Nothing
                End If

                oStatus.StartEvent = AddressOf getContacts_Start
                oStatus.CancelEvent = AddressOf Cancel

                ' This is cleared first so that every early exit of getContacts_Start, including a
                ' cancel, yields Nothing below.
                _ContactList = Nothing
                _Cancel = False
                oActApp.AddOwnedForm(CType(oStatus, System.Windows.Forms.Form))
                oStatus.ShowDialog(oActApp)
                Return _ContactList

            Catch ex As Exception
                MsgBox("Fehler beim Anzeigen des Status-Fensters für OpportunityList.getContacts()." & vbNewLine & vbNewLine & ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Works in two phases. It first gathers the IDs of all contacts of every opportunity into
        ''' a list without duplicates, then loads those contacts in one GetContactsByID call. Each
        ''' phase has its own Try, so a failure is recorded on ErrorManager and ends the run with
        ''' _ContactList still Nothing.
        ''' </summary>
        Public Sub getContacts_Start(ByVal sender As Object, ByVal e As EventArgs)
            Dim oStatus As StatusForm2
            Dim i, j As Integer
            Dim iContactIDList As New List(Of System.Guid)
            Dim oContactList As ContactList
            Dim oOpportunity As Act.Framework.Opportunities.Opportunity

            Try
                oStatus = TryCast(sender, StatusForm2)
                If oStatus Is Nothing Then
                    Me.ErrorManager.SetError(ResEntity.errUnableToSetupStatusWindow)
                    Exit Sub
                End If

                Try
                    'Alle IDs aller Kontakte zu allen Opportunities holen

                    'Opportunities durchsuchen
                    oStatus.progressBar1.Minimum = 0
                    oStatus.progressBar1.Maximum = _OpportunityList.Count
                    oStatus.progressBar1.Value = 0
                    oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, "0", CStr(_OpportunityList.Count))
                    For i = 0 To _OpportunityList.Count - 1
                        oOpportunity = CType(_OpportunityList.GetMutableEntity(i), Act.Framework.Opportunities.Opportunity)
                        ' The sort criteria of ApplicationState.CurrentContactList, if there is one,
                        ' are used here and again for the final load.
                        oContactList = oOpportunity.GetContacts(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria))

                        'Kontakte durchsuchen
                        oStatus.progressBar1.Value = i + 1
                        ' The second bar is reset for each opportunity and counts only that
                        ' opportunity's contacts.
                        oStatus.progressBar2.Minimum = 0
                        oStatus.progressBar2.Maximum = oContactList.Count
                        oStatus.progressBar2.Value = 0
                        oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, CStr(i + 1), CStr(_OpportunityList.Count))
                        oStatus.lblInfo2.Text &= ControlChars.NewLine & String.Format(ResEntity.msgXOfYContacts, "0", CStr(oContactList.Count))

                        For j = 0 To oContactList.Count - 1
                            'ID bei Bedarf eintragen
                            If Not iContactIDList.Contains(oContactList(j).ID) Then
                                ' For example, opportunity A with contacts c1 and c2, and B with
                                ' c2 and c3, give the IDs c1, c2, c3; c2 is stored once.
                                ' List.Contains searches linearly, so each check grows with the
                                ' IDs found so far.
                                iContactIDList.Add(oContactList(j).ID)
                            End If

                            'Fortschrittsbalken weitersetzen
                            oStatus.progressBar2.Value = j + 1
                            oStatus.lblInfo2.Text = String.Format(ResEntity.msgXOfYOpportunities, CStr(i + 1), CStr(_OpportunityList.Count))
                            oStatus.lblInfo2.Text &= ControlChars.NewLine & String.Format(ResEntity.msgXOfYContacts, CStr(j + 1), CStr(oContactList.Count))
                            ' lblInfo3 shows the running count of distinct contacts, not the
                            ' number of links visited.
                            oStatus.lblInfo3.Text = String.Format(ResEntity.msgXContactsFound, iContactIDList.Count)
                            Application.DoEvents()
                            ' A cancel here skips the load phase, so getContacts returns Nothing.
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
                    'Aus der Liste der IDs die Kontakte holen
                    oContactList = oActApp.ActFramework.Contacts.GetContactsByID(If(oActApp.ApplicationState.CurrentContactList Is Nothing, Nothing, oActApp.ApplicationState.CurrentContactList.SortCriteria), iContactIDList.ToArray)
                    'Ergebnis
                    _ContactList = New ActContactList(oActApp)
                    _ContactList.loadByContactList(oContactList)
                Catch ex As Exception
                    Me.ErrorManager.SetError(ex.Message)
                    Exit Sub
                End Try

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Handed to each status form as CancelEvent. It only raises the flag; the running loop
        ''' stops at its next check after DoEvents.
        ''' </summary>
        Public Sub Cancel(ByVal sender As Object, ByVal e As EventArgs)
            _Cancel = True
        End Sub
#End Region

#Region "old"
        Public Function loadSelectedOpportunities() As Integer
            MsgBox("FIX ME! loadSelectedOpportunities()")
        End Function
#End Region
    End Class

End Namespace
