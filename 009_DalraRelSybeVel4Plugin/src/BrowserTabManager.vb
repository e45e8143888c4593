' Keeps three ordered lists of browser tab items, one each for the contact, group and company
' detail views of the host application, and ties their tab pages to the view layouts. Activation
' loads each list from a per-user preference that holds the item IDs as "!<array>id,id</array>".
' It then creates or removes each item's tab page according to its Enabled flag, and adds the
' pages of the list that matches the shown view to the layout. View, layout and item events later
' rebuild, re-add or refresh those pages, and move requests from items rewrite only the stored ID
' list. Saving writes the ID list and each item's own preference, whose key is the list path plus
' "/" plus the ID, and deactivation clears all three lists.
Imports Act.UI.ActApplication
Imports Act.Shared.Config
Imports System.Windows.Forms

''' <summary>
''' The three lists are the state every method below shares. Each region's add, remove, load, save
''' and move methods touch only their own list. SettingsChanged and the layout handlers are the
''' exception: they may add or remove pages of any of the three lists, depending on which detail
''' view is shown.
''' </summary>
Public Class BrowserTabManager
    Implements IPlugin
    Implements IHasErrorManager

    ''' <summary>
    ''' WithEvents makes the Handles clauses on the Current...Changed handlers attach as soon as the
    ''' constructor assigns this field, independent of activate and deactivate. The view-changed and
    ''' layout events, in contrast, are attached only in activate and detached in deactivate.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication

    Public Enum enmRefreshType
        refreshUrlAndPage
        refreshOnlyPage
    End Enum

    ''' <summary>
    ''' Created in the constructor with the class's full name as its label; if that creation throws,
    ''' the exception is swallowed and the field stays Nothing.
    ''' </summary>
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Handed on to every BrowserTabItem that the load methods create; this class makes no calls on
    ''' it itself.
    ''' </summary>
    Private oActOpt As SybeVel4Manager

    ''' <summary>
    ''' Used to test whether an item's preference exists and to remove and write the ID list.
    ''' Reading the ID list does not go through it but through the host's UserPreferencesDB, with
    ''' the current user's ID.
    ''' </summary>
    Private oPrefManager As PrefManagerDB

    ''' <summary>
    ''' Each constant is the preference key of one region's ID list and also the prefix of that
    ''' region's item keys: constant &amp; "/" &amp; ID.
    ''' </summary>
    Private Const PrefPath_BrowserTab_Contact As String = "DalraRel/SybeVel/BrowserTab_Contact"
    Private Const PrefPath_BrowserTab_Group As String = "DalraRel/SybeVel/BrowserTab_Group"
    Private Const PrefPath_BrowserTab_Company As String = "DalraRel/SybeVel/BrowserTab_Company"

    ''' <summary>
    ''' Set to True only when activate runs to its last line without an exception, and back to False
    ''' in deactivate.
    ''' </summary>
    Private _bActivated As Boolean

    ''' <summary>
    ''' The lists are created after the preference manager, so a PrefManagerDB failure, which has
    ''' its own Try, still leaves usable empty lists. Only an exception that reaches the outer
    ''' Catch, such as SetError called while the error manager is Nothing, skips their creation;
    ''' later Clear or ToArray calls on them then fail inside their own Try blocks.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVel4Manager)
        Try
            Me.oActApp = actApp
            Me.oActOpt = actOpt

            ' A failure here is ignored so the rest of the setup still runs.
            Try
                If Me.oErrorManager Is Nothing Then Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
            Catch ex As Exception
            End Try
            Try
                Me.oPrefManager = New PrefManagerDB(Me.oActApp)
            Catch ex As Exception
                Me.oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' The lists must exist before activate or any add method is called, because the
            ' loaders start with Clear and the add methods call ToArray.
            Me._BrowserTabsContact = New List(Of BrowserTabItem)
            Me._BrowserTabsGroup = New List(Of BrowserTabItem)
            Me._BrowserTabsCompany = New List(Of BrowserTabItem)

            Me._bActivated = False

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub


#Region "IPlugin Members"

    ''' <summary>
    ''' Reports whether the last activate finished; during reactivate it is False between the
    ''' deactivate and activate calls.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean Implements Library.IPlugin.Activated
        Get
            Return Me._bActivated
        End Get
    End Property

    ''' <summary>
    ''' Order matters: the lists are loaded before pages are created, and pages are created before
    ''' any of them goes into the layout. Only the list that matches the current detail view is
    ''' added now. The others are added by actApp_CurrentViewChanged when the user switches to their
    ''' view.
    ''' </summary>
    Public Sub activate() Implements Library.IPlugin.activate
        Try
            ' Each loader clears its list first, so a second activate reloads the items and does
            ' not duplicate them.
            Me.loadBrowserTabsContact()
            Me.loadBrowserTabsGroup()
            Me.loadBrowserTabsCompany()

            ' Delegates to the same method on the same instance compare equal, so the New
            ' EventHandler built in deactivate removes this one.
            AddHandler Me.oActApp.CurrentViewChanged, New EventHandler(AddressOf actApp_CurrentViewChanged)

            AddHandler Me.oActApp.ApplicationState.LayoutChanged, AddressOf ApplicationState_LayoutChanged
            AddHandler Me.oActApp.ApplicationState.LayoutLoaded, AddressOf ApplicationState_LayoutLoaded

            Me.CreateBrowserTabs(Me.BrowserTabsContact.ToArray)
            Me.CreateBrowserTabs(Me.BrowserTabsGroup.ToArray)
            Me.CreateBrowserTabs(Me.BrowserTabsCompany.ToArray)

            ' Views other than the three detail views match no Case, and then no page is added to
            ' any layout.
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    Me.AddBrowserTabsToLayout(Me.BrowserTabsContact.ToArray)
                Case ActGlobal.ActView.GroupDetailView
                    Me.AddBrowserTabsToLayout(Me.BrowserTabsGroup.ToArray)
                Case ActGlobal.ActView.CompanyDetailView
                    Me.AddBrowserTabsToLayout(Me.BrowserTabsCompany.ToArray)
            End Select

            ' Reached only if nothing above threw; after a failure the flag keeps whatever value
            ' it had.
            Me._bActivated = True

        Catch ex As Exception
            ' The failure is logged, not rethrown, so a caller learns of it only through the error
            ' manager and through Activated not being set.
            Me.ErrorManager.SetError("BrowserTab -> enable" & vbNewLine & ex.Message & vbNewLine)

            ' Removes the tab pages of all three lists so that a half-finished activation leaves
            ' no page behind. The loaded lists stay in memory.
            Try
                Me.RemoveBrowserTabs(Me.BrowserTabsContact.ToArray)
                Me.RemoveBrowserTabs(Me.BrowserTabsGroup.ToArray)
                Me.RemoveBrowserTabs(Me.BrowserTabsCompany.ToArray)
            Catch exInner As Exception
                Me.ErrorManager.SetError("BrowserTab -> disable")
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' deactivateAllBrowserTabs deactivates every item and then clears all three lists. The
    ''' Handles-based refresh handlers stay attached after this, but they now iterate empty arrays
    ''' and change nothing.
    ''' </summary>
    Public Sub deactivate() Implements Library.IPlugin.deactivate
        Try
            Me.deactivateAllBrowserTabs()
            ' Built the same way as in activate, so the new delegate compares equal to the
            ' attached one and is removed.
            RemoveHandler Me.oActApp.CurrentViewChanged, New EventHandler(AddressOf actApp_CurrentViewChanged)

            RemoveHandler Me.oActApp.ApplicationState.LayoutChanged, AddressOf ApplicationState_LayoutChanged
            RemoveHandler Me.oActApp.ApplicationState.LayoutLoaded, AddressOf ApplicationState_LayoutLoaded

            Me._bActivated = False
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' deactivate clears the lists and activate reloads them from preferences, so any in-memory
    ''' change not yet saved is dropped, for example a tab added without a following
    ''' saveBrowserTabsContact.
    ''' </summary>
    Public Sub reactivate() Implements Library.IPlugin.reactivate
        Try
            Me.deactivate()
            Me.activate()
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Gives the item a name that no other entry of the array uses. Only entries whose ID differs
    ''' from the item's ID are compared, so an item already in the array never clashes with itself.
    ''' The base Name is read on every call, because Name is written only at the end. Example: with
    ''' "Web" and "Web (2)" taken, "Web" clashes, the recursion tries 2 and gets "Web (2)", which
    ''' clashes too, then tries 3, and "Web (3)" is assigned. A negative number means the plain
    ''' name, and the first suffix tried is 2.
    ''' </summary>
    Public Sub setValidName(ByVal oBrowserTabItem As BrowserTabItem, ByVal oBrowserTabArray As BrowserTabItem(), Optional ByVal number As Integer = -1)
        Dim validName As String
        If number < 0 Then
            validName = oBrowserTabItem.Name
        Else
            validName = oBrowserTabItem.Name & " (" & number.ToString & ")"
        End If

        For i As Integer = 0 To oBrowserTabArray.Length - 1
            If oBrowserTabItem.ID <> oBrowserTabArray(i).ID Then
                If oBrowserTabArray(i).Name = validName Then
                    If number < 0 Then
                        setValidName(oBrowserTabItem, oBrowserTabArray, 2)
                    Else
                        setValidName(oBrowserTabItem, oBrowserTabArray, number + 1)
                    End If
                    ' The recursive call has already assigned a name, so this call must not fall
                    ' through to the assignment below.
                    Exit Sub
                End If
            End If
        Next
        ' Reached only by the call whose candidate matched no other entry.
        oBrowserTabItem.Name = validName
    End Sub

#Region "BrowserTabs Contact"

    ''' <summary>
    ''' The order of this list is the order stored in the ID list preference and the order in which
    ''' pages are created.
    ''' </summary>
    Private _BrowserTabsContact As List(Of BrowserTabItem)

    ''' <summary>
    ''' The ID is assigned before setValidName, which skips entries that share the item's ID; a
    ''' fresh free ID matches none, so the name is checked against every entry. The item exists only
    ''' in memory after this, and saveBrowserTabsContact must follow for it to survive a reload or
    ''' reactivate.
    ''' </summary>
    Public Sub addBrowserTabContact(ByVal oBrowserTabItem As BrowserTabItem)
        Try
            ' Lowest unused ID in the contact list; for example 2 when IDs 0, 1 and 3 are taken.
            oBrowserTabItem.ID = getFreeID(ActGlobal.ActRegion.Contact)
            Me.setValidName(oBrowserTabItem, Me._BrowserTabsContact.ToArray)
            oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Contact

            ' The loader attaches the same three handlers, so every item in the list reports
            ' setting changes and move requests back to this manager.
            AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
            AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
            AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown

            Me._BrowserTabsContact.Add(oBrowserTabItem)
            ' Brings the item's active state in line with its Enabled flag before its page is
            ' built.
            If oBrowserTabItem.Enabled Then
                oBrowserTabItem.activate()
            Else
                oBrowserTabItem.deactivate()
            End If

            ' All contact pages are removed and created again from the whole list in its current
            ' order. The pages go into the layout only while the contact detail view is shown.
            Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
            Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
            End Select

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.addBrowserTabContact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for a list that is Nothing or an index outside 0 to Count - 1, instead of
    ''' throwing.
    ''' </summary>
    Public Function getBrowserTabContact(ByVal Index As Integer) As BrowserTabItem
        Try
            If Not Me._BrowserTabsContact Is Nothing Then
                If Index >= 0 And Index <= Me._BrowserTabsContact.Count - 1 Then
                    Return Me._BrowserTabsContact(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabContact()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The item is deactivated and its own preference removed while the index still reaches it, and
    ''' RemoveAt then drops it. The ID list preference is not rewritten here, so it keeps the ID
    ''' until the next save. Until then, the loader finds no item preference for that ID and reports
    ''' it.
    ''' </summary>
    Public Sub removeBrowserTabContact(ByVal Index As Integer)
        Try
            If Not Me._BrowserTabsContact Is Nothing Then
                If Index >= 0 And Index <= Me._BrowserTabsContact.Count - 1 Then
                    Me._BrowserTabsContact(Index).deactivate()
                    Me._BrowserTabsContact(Index).removePref()
                    Me._BrowserTabsContact.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabContact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates the item and removes its preference even when the item is not in the contact
    ''' list. The list itself is changed only if it contains the item.
    ''' </summary>
    Public Sub removeBrowserTabContact(ByRef oBrowserTabItem As BrowserTabItem)
        Try
            If Not oBrowserTabItem Is Nothing Then
                oBrowserTabItem.deactivate()
                oBrowserTabItem.removePref()
                If Not Me._BrowserTabsContact Is Nothing Then
                    If Me._BrowserTabsContact.Contains(oBrowserTabItem) Then
                        Me._BrowserTabsContact.Remove(oBrowserTabItem)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabContact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the contact list from the stored ID list. Example: "!&lt;array&gt;0,
    ''' 2,,5&lt;/array&gt;" loses its two wrappers and becomes "0, 2,,5". Splitting on commas and
    ''' trimming gives "0", "2", "" and "5", and removing the empty entry leaves 0, 2 and 5, which
    ''' are loaded in that order.
    ''' </summary>
    Public Sub loadBrowserTabsContact()
        Try
            Dim prefPath_ As String = PrefPath_BrowserTab_Contact
            Dim prefPathItem As String
            Dim arrayInfo As String
            Dim cpArrayInfo As String

            ' Cleared first, so every early exit below leaves an empty list rather than stale
            ' items.
            Me._BrowserTabsContact.Clear()

            Dim FCValue As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(prefPath_, Me.oActApp.ActFramework.CurrentUser.ID)
            ' A missing preference is no error: the list simply stays empty, as it does for a
            ' value without both wrappers.
            If FCValue Is Nothing Then Exit Sub
            arrayInfo = CType(FCValue.GetObjectValue, String)
            If arrayInfo Is Nothing Then Me._BrowserTabsContact.Clear() : Exit Sub
            If Not (arrayInfo.StartsWith("!<array>") And arrayInfo.EndsWith("</array>")) Then Me._BrowserTabsContact.Clear() : Exit Sub
            ' Both wrappers are 8 characters long and cannot overlap, so the check above
            ' guarantees a length of at least 16. This call keeps exactly the text between the
            ' wrappers.
            cpArrayInfo = arrayInfo.Substring(8, arrayInfo.Length - 8 - 8)
            ' An empty list is stored as "!<array></array>" and ends here with no items.
            If cpArrayInfo.Trim = String.Empty Then Me._BrowserTabsContact.Clear() : Exit Sub

            Dim cpArray() As String = cpArrayInfo.Split(CChar(","))
            For i As Integer = 0 To cpArray.Length - 1
                cpArray(i) = cpArray(i).Trim
            Next
            ' Drops the entries that doubled or trailing commas leave empty after trimming.
            cpArray = MSGlobal.removeItem(cpArray, String.Empty)
            If cpArray Is Nothing Then Me._BrowserTabsContact.Clear() : Exit Sub

            For i As Integer = 0 To cpArray.Length - 1
                prefPathItem = prefPath_ & "/" & cpArray(i)
                ' Each tab's own settings live under the list path plus "/" plus its ID, for
                ' example "DalraRel/SybeVel/BrowserTab_Contact/2". An ID without such a
                ' preference is logged and left out of the list, so the next save of the array
                ' no longer contains it.
                If Me.oPrefManager.PrefExist(prefPathItem) Then
                    Dim oBrowserTabItem As BrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                    ' If an entry's item preference exists but the entry is not an integer,
                    ' Integer.Parse throws. The outer Catch then shows a message, the loop stops,
                    ' and the items loaded before that entry stay in the list.
                    oBrowserTabItem.ID = Integer.Parse(cpArray(i))
                    oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Contact
                    oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, Library.Pref.PrefOptionAttribute.SyncType.ALL_DATA)
                    AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                    AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                    AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                    ' Items are appended in stored order, and this order becomes the tab order.
                    Me._BrowserTabsContact.Add(oBrowserTabItem)
                Else
                    Me.ErrorManager.SetError("Pref """ & prefPathItem & """ existiert nicht!")
                End If
            Next

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsContact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the full contact state, meaning every item's own preference plus the ID list; see
    ''' saveBrowserTabArray.
    ''' </summary>
    Public Sub saveBrowserTabsContact(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveBrowserTabArray(PrefPath_BrowserTab_Contact, Me._BrowserTabsContact.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsContact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only the ID list. The move handlers use it, because a reorder leaves item settings
    ''' unchanged.
    ''' </summary>
    Public Sub saveJustArrayInfo_Contact(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_BrowserTab_Contact, Me._BrowserTabsContact.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Contact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the sender by reference and moves it one slot toward the front. Example: in [A, B, C]
    ''' with B at index 1, Remove gives [A, C] and Insert at 0 gives [B, A, C]. The first item
    ''' cannot move up, and nothing is saved then. After a move the new ID order is written at once
    ''' as a global preference; tab pages are not rebuilt here.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Contact(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                If Not Me._BrowserTabsContact Is Nothing Then
                    For i As Integer = 0 To Me._BrowserTabsContact.Count - 1
                        If sender Is Me._BrowserTabsContact(i) Then
                            If i > 0 Then
                                Me._BrowserTabsContact.Remove(sender)
                                Me._BrowserTabsContact.Insert(i - 1, sender)
                                saveJustArrayInfo_Contact(Library.Pref.PrefOptionAttribute.PrefType.GlobalPref)
                                ' Leaves right after the change, since the loop index no longer
                                ' matches the modified list.
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Contact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Example: in [A, B, C] with B at index 1, Remove gives [A, C] and Insert at 2 gives [A, C,
    ''' B]. After the removal the later items shift back by one, so inserting at i + 1 puts the item
    ''' exactly one slot later. The last item stays where it is, and nothing is saved then.
    ''' </summary>
    Private Sub BrowserTabMoveDown_Contact(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                If Not Me._BrowserTabsContact Is Nothing Then
                    For i As Integer = 0 To Me._BrowserTabsContact.Count - 1
                        If sender Is Me._BrowserTabsContact(i) Then
                            If i < Me._BrowserTabsContact.Count - 1 Then
                                Me._BrowserTabsContact.Remove(sender)
                                Me._BrowserTabsContact.Insert(i + 1, sender)
                                saveJustArrayInfo_Contact(Library.Pref.PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Contact()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "BrowserTabs Group"

    ''' <summary>
    ''' Follows the same rules as the contact list, for the group detail view and the group
    ''' preference path.
    ''' </summary>
    Private _BrowserTabsGroup As List(Of BrowserTabItem)

    ''' <summary>
    ''' Same steps as addBrowserTabContact. The pages go into the layout only while the group detail
    ''' view is shown, and nothing is saved here.
    ''' </summary>
    Public Sub addBrowserTabGroup(ByVal oBrowserTabItem As BrowserTabItem)
        Try
            oBrowserTabItem.ID = getFreeID(ActGlobal.ActRegion.Group)
            Me.setValidName(oBrowserTabItem, Me._BrowserTabsGroup.ToArray)
            oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Group

            AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
            AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
            AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown

            Me._BrowserTabsGroup.Add(oBrowserTabItem)
            If oBrowserTabItem.Enabled Then
                oBrowserTabItem.activate()
            Else
                oBrowserTabItem.deactivate()
            End If

            Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
            Me.CreateBrowserTabs(Me._BrowserTabsGroup.ToArray)
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.GroupDetailView
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
            End Select

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.addBrowserTabGroup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for a list that is Nothing or an index out of range.
    ''' </summary>
    Public Function getBrowserTabGroup(ByVal Index As Integer) As BrowserTabItem
        Try
            If Not Me._BrowserTabsGroup Is Nothing Then
                If Index >= 0 And Index <= Me._BrowserTabsGroup.Count - 1 Then
                    Return Me._BrowserTabsGroup(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabGroup()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' As in the contact region, the item's own preference is removed but the ID list preference is
    ''' not rewritten.
    ''' </summary>
    Public Sub removeBrowserTabGroup(ByVal Index As Integer)
        Try
            If Not Me._BrowserTabsGroup Is Nothing Then
                If Index >= 0 And Index <= Me._BrowserTabsGroup.Count - 1 Then
                    Me._BrowserTabsGroup(Index).deactivate()
                    Me._BrowserTabsGroup(Index).removePref()
                    Me._BrowserTabsGroup.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabGroup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates the item and removes its preference even if the group list does not contain it.
    ''' </summary>
    Public Sub removeBrowserTabGroup(ByRef oBrowserTabItem As BrowserTabItem)
        Try
            If Not oBrowserTabItem Is Nothing Then
                oBrowserTabItem.deactivate()
                oBrowserTabItem.removePref()
                If Not Me._BrowserTabsGroup Is Nothing Then
                    If Me._BrowserTabsGroup.Contains(oBrowserTabItem) Then
                        Me._BrowserTabsGroup.Remove(oBrowserTabItem)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabGroup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the same "!&lt;array&gt;...&lt;/array&gt;" format as loadBrowserTabsContact.
    ''' </summary>
    Public Sub loadBrowserTabsGroup()
        Try
            Dim prefPath_ As String = PrefPath_BrowserTab_Group
            Dim prefPathItem As String
            Dim arrayInfo As String
            Dim cpArrayInfo As String

            ' Unlike the contact loader, an exception in this inner Try, for example from
            ' Integer.Parse, is logged to the error manager instead of shown in a message box. The
            ' loop still stops at that entry.
            Try
                Me._BrowserTabsGroup.Clear()
                Dim FCValue As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(prefPath_, Me.oActApp.ActFramework.CurrentUser.ID)
                If FCValue Is Nothing Then Exit Sub
                arrayInfo = CType(FCValue.GetObjectValue, String)
                If arrayInfo Is Nothing Then Me._BrowserTabsGroup.Clear() : Exit Sub
                If Not (arrayInfo.StartsWith("!<array>") And arrayInfo.EndsWith("</array>")) Then Me._BrowserTabsGroup.Clear() : Exit Sub
                cpArrayInfo = arrayInfo.Substring(8, arrayInfo.Length - 8 - 8)
                If cpArrayInfo.Trim = String.Empty Then Me._BrowserTabsGroup.Clear() : Exit Sub

                Dim cpArray() As String = cpArrayInfo.Split(CChar(","))
                For i As Integer = 0 To cpArray.Length - 1
                    cpArray(i) = cpArray(i).Trim
                Next
                cpArray = MSGlobal.removeItem(cpArray, String.Empty)
                If cpArray Is Nothing Then Me._BrowserTabsGroup.Clear() : Exit Sub

                For i As Integer = 0 To cpArray.Length - 1
                    prefPathItem = prefPath_ & "/" & cpArray(i)
                    If Me.oPrefManager.PrefExist(prefPathItem) Then
                        Dim oBrowserTabItem As BrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                        oBrowserTabItem.ID = Integer.Parse(cpArray(i))
                        oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Group
                        oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, Library.Pref.PrefOptionAttribute.SyncType.ALL_DATA)
                        AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                        AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                        AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                        Me._BrowserTabsGroup.Add(oBrowserTabItem)
                    Else
                        Me.ErrorManager.SetError("Pref """ & prefPathItem & """ existiert nicht!")
                    End If
                Next
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsGroup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the item preferences and the ID list of the group region.
    ''' </summary>
    Public Sub saveBrowserTabsGroup(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveBrowserTabArray(PrefPath_BrowserTab_Group, Me._BrowserTabsGroup.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsGroup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only the group ID list; the group move handlers use it.
    ''' </summary>
    Public Sub saveJustArrayInfo_Group(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_BrowserTab_Group, Me._BrowserTabsGroup.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Group()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as BrowserTabMoveUp_Contact: the first item stays, and any other item changes
    ''' places with its predecessor before the order is saved globally.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Group(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                If Not Me._BrowserTabsGroup Is Nothing Then
                    For i As Integer = 0 To Me._BrowserTabsGroup.Count - 1
                        If sender Is Me._BrowserTabsGroup(i) Then
                            If i > 0 Then
                                Me._BrowserTabsGroup.Remove(sender)
                                Me._BrowserTabsGroup.Insert(i - 1, sender)
                                saveJustArrayInfo_Group(Library.Pref.PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Group()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as BrowserTabMoveDown_Contact: the last item stays, and any other item changes
    ''' places with its successor before the order is saved globally.
    ''' </summary>
    Private Sub BrowserTabMoveDown_Group(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                If Not Me._BrowserTabsGroup Is Nothing Then
                    For i As Integer = 0 To Me._BrowserTabsGroup.Count - 1
                        If sender Is Me._BrowserTabsGroup(i) Then
                            If i < Me._BrowserTabsGroup.Count - 1 Then
                                Me._BrowserTabsGroup.Remove(sender)
                                Me._BrowserTabsGroup.Insert(i + 1, sender)
                                saveJustArrayInfo_Group(Library.Pref.PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Group()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "BrowserTabs Company"

    ''' <summary>
    ''' Follows the same rules as the contact list, for the company detail view and the company
    ''' preference path.
    ''' </summary>
    Private _BrowserTabsCompany As List(Of BrowserTabItem)

    ''' <summary>
    ''' Same steps as addBrowserTabContact. The pages go into the layout only while the company
    ''' detail view is shown.
    ''' </summary>
    Public Sub addBrowserTabCompany(ByVal oBrowserTabItem As BrowserTabItem)
        Try
            oBrowserTabItem.ID = getFreeID(ActGlobal.ActRegion.Company)
            Me.setValidName(oBrowserTabItem, Me._BrowserTabsCompany.ToArray)
            oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Company

            AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
            AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
            AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown

            Me._BrowserTabsCompany.Add(oBrowserTabItem)
            If oBrowserTabItem.Enabled Then
                oBrowserTabItem.activate()
            Else
                oBrowserTabItem.deactivate()
            End If

            Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
            Me.CreateBrowserTabs(Me._BrowserTabsCompany.ToArray)
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.CompanyDetailView
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
            End Select

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.addBrowserTabCompany()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for a list that is Nothing or an index out of range.
    ''' </summary>
    Public Function getBrowserTabCompany(ByVal Index As Integer) As BrowserTabItem
        Try
            If Not Me._BrowserTabsCompany Is Nothing Then
                If Index >= 0 And Index <= Me._BrowserTabsCompany.Count - 1 Then
                    Return Me._BrowserTabsCompany(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabCompany()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The ID list preference keeps the removed ID until the next save of the company region.
    ''' </summary>
    Public Sub removeBrowserTabCompany(ByVal Index As Integer)
        Try
            If Not Me._BrowserTabsCompany Is Nothing Then
                If Index >= 0 And Index <= Me._BrowserTabsCompany.Count - 1 Then
                    Me._BrowserTabsCompany(Index).deactivate()
                    Me._BrowserTabsCompany(Index).removePref()
                    Me._BrowserTabsCompany.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabCompany()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates the item and removes its preference even if the company list does not contain
    ''' it.
    ''' </summary>
    Public Sub removeBrowserTabCompany(ByRef oBrowserTabItem As BrowserTabItem)
        Try
            If Not oBrowserTabItem Is Nothing Then
                oBrowserTabItem.deactivate()
                oBrowserTabItem.removePref()
                If Not Me._BrowserTabsCompany Is Nothing Then
                    If Me._BrowserTabsCompany.Contains(oBrowserTabItem) Then
                        Me._BrowserTabsCompany.Remove(oBrowserTabItem)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabCompany()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Like the group loader, this one logs failures inside the inner Try to the error manager
    ''' rather than showing them.
    ''' </summary>
    Public Sub loadBrowserTabsCompany()
        Try
            Dim prefPath_ As String = PrefPath_BrowserTab_Company
            Dim prefPathItem As String
            Dim arrayInfo As String
            Dim cpArrayInfo As String

            Try
                Me._BrowserTabsCompany.Clear()

                Dim FCValue As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(prefPath_, Me.oActApp.ActFramework.CurrentUser.ID)
                If FCValue Is Nothing Then Exit Sub
                arrayInfo = CType(FCValue.GetObjectValue, String)
                If arrayInfo Is Nothing Then Me._BrowserTabsCompany.Clear() : Exit Sub
                If Not (arrayInfo.StartsWith("!<array>") And arrayInfo.EndsWith("</array>")) Then Me._BrowserTabsCompany.Clear() : Exit Sub
                cpArrayInfo = arrayInfo.Substring(8, arrayInfo.Length - 8 - 8)
                If cpArrayInfo.Trim = String.Empty Then Me._BrowserTabsCompany.Clear() : Exit Sub

                Dim cpArray() As String = cpArrayInfo.Split(CChar(","))
                For i As Integer = 0 To cpArray.Length - 1
                    cpArray(i) = cpArray(i).Trim
                Next
                cpArray = MSGlobal.removeItem(cpArray, String.Empty)
                If cpArray Is Nothing Then Me._BrowserTabsCompany.Clear() : Exit Sub

                For i As Integer = 0 To cpArray.Length - 1
                    prefPathItem = prefPath_ & "/" & cpArray(i)
                    If Me.oPrefManager.PrefExist(prefPathItem) Then
                        Dim oBrowserTabItem As BrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                        oBrowserTabItem.ID = Integer.Parse(cpArray(i))
                        oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Company
                        oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, Library.Pref.PrefOptionAttribute.SyncType.ALL_DATA)
                        AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                        AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                        AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                        Me._BrowserTabsCompany.Add(oBrowserTabItem)
                    Else
                        Me.ErrorManager.SetError("Pref """ & prefPathItem & """ existiert nicht!")
                    End If
                Next
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsCompany()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the item preferences and the ID list of the company region.
    ''' </summary>
    Public Sub saveBrowserTabsCompany(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveBrowserTabArray(PrefPath_BrowserTab_Company, Me._BrowserTabsCompany.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsCompany()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only the company ID list; the company move handlers use it.
    ''' </summary>
    Public Sub saveJustArrayInfo_Company(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_BrowserTab_Company, Me._BrowserTabsCompany.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Company()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as the contact move methods, with the company list and its ID list preference.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Company(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                If Not Me._BrowserTabsCompany Is Nothing Then
                    For i As Integer = 0 To Me._BrowserTabsCompany.Count - 1
                        If sender Is Me._BrowserTabsCompany(i) Then
                            If i > 0 Then
                                Me._BrowserTabsCompany.Remove(sender)
                                Me._BrowserTabsCompany.Insert(i - 1, sender)
                                saveJustArrayInfo_Company(Library.Pref.PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Company()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub BrowserTabMoveDown_Company(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                If Not Me._BrowserTabsCompany Is Nothing Then
                    For i As Integer = 0 To Me._BrowserTabsCompany.Count - 1
                        If sender Is Me._BrowserTabsCompany(i) Then
                            If i < Me._BrowserTabsCompany.Count - 1 Then
                                Me._BrowserTabsCompany.Remove(sender)
                                Me._BrowserTabsCompany.Insert(i + 1, sender)
                                saveJustArrayInfo_Company(Library.Pref.PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Company()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Dispatches to the array overload for the region's list. A region outside the three cases
    ''' yields 0, the value of an Integer set to Nothing; after an exception, the function also
    ''' returns 0.
    ''' </summary>
    Public Function getFreeID(ByVal oActRegion As ActGlobal.ActRegion) As Integer
        Try
            Dim ret As Integer = Nothing
            Select Case oActRegion
                Case ActGlobal.ActRegion.Contact
                    ret = getFreeID(Me._BrowserTabsContact.ToArray)
                Case ActGlobal.ActRegion.Group
                    ret = getFreeID(Me._BrowserTabsGroup.ToArray)
                Case ActGlobal.ActRegion.Company
                    ret = getFreeID(Me._BrowserTabsCompany.ToArray)
            End Select
            Return ret
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getFreeID()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns the smallest non-negative integer that no item uses as its ID. With n items at most
    ''' n IDs are taken, so one of 0 to n is free, and the loop can stop once id passes Length.
    ''' Examples: IDs {0, 1, 3} give 2, {0, 1, 2} give 3, and {0, 0} give 1. An empty array or
    ''' Nothing gives 0.
    ''' </summary>
    Private Function getFreeID(ByVal oBrowserTabArray() As BrowserTabItem) As Integer
        Try
            Dim id As Integer = 0
            Dim bFound As Boolean = False

            If Not oBrowserTabArray Is Nothing Then
                While id <= oBrowserTabArray.Length
                    bFound = False
                    For i As Integer = 0 To oBrowserTabArray.Length - 1
                        If id = oBrowserTabArray(i).ID Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If Not bFound Then Exit While
                    id += 1
                End While
            End If

            Return id

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getFreeID()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Appends three groups to the caller's list view, in the order contact, group, company, and
    ''' adds one row per tab. Existing groups and rows are left in place, so calling this twice on
    ''' the same view adds each tab twice.
    ''' </summary>
    Public Sub fillConfigListView(ByVal oListView As ListView)
        Try
            If Not oListView Is Nothing Then
                Dim oListViewGroup As ListViewGroup

                oListViewGroup = New ListViewGroup("GroupBrowserTab_Contact", "BrowserTab (Kontaktansicht)")
                oListView.Groups.Add(oListViewGroup)
                Me.fillListViewWithArray(oListView, Me._BrowserTabsContact.ToArray, oListViewGroup)

                oListViewGroup = New ListViewGroup("GroupBrowserTab_Group", "BrowserTab (Gruppenansicht)")
                oListView.Groups.Add(oListViewGroup)
                Me.fillListViewWithArray(oListView, Me._BrowserTabsGroup.ToArray, oListViewGroup)

                oListViewGroup = New ListViewGroup("GroupBrowserTab_Company", "BrowserTab (Firmenansicht)")
                oListView.Groups.Add(oListViewGroup)
                Me.fillListViewWithArray(oListView, Me._BrowserTabsCompany.ToArray, oListViewGroup)
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.fillConfigListView()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Entries that are Nothing are skipped, so createListViewItem never receives Nothing from
    ''' here.
    ''' </summary>
    Private Sub fillListViewWithArray(ByVal oListView As ListView, ByVal oBrowserTabArray() As BrowserTabItem, ByVal oListViewGroup As ListViewGroup)
        Try
            If Not oListView Is Nothing Then
                If Not oBrowserTabArray Is Nothing Then
                    For i As Integer = 0 To oBrowserTabArray.Length - 1
                        If Not oBrowserTabArray(i) Is Nothing Then
                            Dim oListViewItem As ListViewItem = Me.createListViewItem(oBrowserTabArray(i), oListViewGroup)
                            oListView.Items.Add(oListViewItem)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.fillListViewWithArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Tag carries the BrowserTabItem, so a caller can get from a selected row back to its tab. The
    ''' columns after the name are the type text, the region's view name, an empty column, the type
    ''' text again and the description. Bold marks tabs that saveBrowserTabArray writes with
    ''' SaveGlobal; regular marks those it writes with SaveStandard.
    ''' </summary>
    Private Function createListViewItem(ByVal oBrowserTabItem As BrowserTabItem, ByVal oListViewGroup As ListViewGroup) As ListViewItem
        Try
            Dim listViewItemImageIndex As Integer = 6
            Dim oListViewItem As New ListViewItem

            ' For a Nothing item an empty ListViewItem is returned, with no tag or group.
            If Not oBrowserTabItem Is Nothing Then
                oListViewItem.Tag = oBrowserTabItem
                oListViewItem.Checked = oBrowserTabItem.Enabled
                oListViewItem.Group = oListViewGroup
                oListViewItem.Text = oBrowserTabItem.Name
                oListViewItem.SubItems.Add("BrowserTab")
                oListViewItem.SubItems.Add(ActGlobal.getRegionViewName(oBrowserTabItem.ActRegion))
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add("BrowserTab")
                oListViewItem.SubItems.Add(oBrowserTabItem.Description)
                oListViewItem.ToolTipText = oBrowserTabItem.Name & vbNewLine & "BrowserTab" & vbNewLine & _
                                            ActGlobal.getRegionViewName(oBrowserTabItem.ActRegion) & vbNewLine & _
                                            oBrowserTabItem.Description
                ' New Font copies the row's current font and changes only its style.
                If Not oBrowserTabItem.GlobalPref Then
                    oListViewItem.Font = New Font(oListViewItem.Font, System.Drawing.FontStyle.Regular)
                Else
                    oListViewItem.Font = New Font(oListViewItem.Font, System.Drawing.FontStyle.Bold)
                End If
                oListViewItem.ImageIndex = listViewItemImageIndex
            End If

            Return oListViewItem

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.createListViewItem()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves the three regions one after another. Each save has its own Try, so a failure in one
    ''' region does not stop the others.
    ''' </summary>
    Public Sub saveAllBrowserTabs(ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Me.saveBrowserTabsContact(PrefType)
            Me.saveBrowserTabsGroup(PrefType)
            Me.saveBrowserTabsCompany(PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveAllBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each item's preference and then the ID list. For a global save, the existing list
    ''' preference is first removed with True as the second argument, where saveJustArrayInfo passes
    ''' False. Each item picks SaveGlobal or SaveStandard from its own GlobalPref flag, regardless
    ''' of PrefType. Example: IDs 0, 2 and 5 build "!&lt;array&gt;0,2,5,", which becomes
    ''' "!&lt;array&gt;0,2,5" and then "!&lt;array&gt;0,2,5&lt;/array&gt;".
    ''' </summary>
    Private Sub saveBrowserTabArray(ByVal PrefPath As String, ByVal oBrowserTabArray() As BrowserTabItem, ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Select Case PrefType
                Case Library.Pref.PrefOptionAttribute.PrefType.GlobalPref
                    Me.oPrefManager.PrefRemove(PrefPath, True)
            End Select

            Dim arrayInfo As String = "!<array>"

            If Not oBrowserTabArray Is Nothing Then
                For i As Integer = 0 To oBrowserTabArray.Length - 1
                    arrayInfo &= oBrowserTabArray(i).ID.ToString & ","
                    If Not oBrowserTabArray(i).GlobalPref Then
                        oBrowserTabArray(i).savePref(PrefManagerDB.SaveMode.SaveStandard, Library.Pref.PrefOptionAttribute.SyncType.ALL_DATA)
                    Else
                        oBrowserTabArray(i).savePref(PrefManagerDB.SaveMode.SaveGlobal, Library.Pref.PrefOptionAttribute.SyncType.ALL_DATA)
                    End If
                Next
            End If

            ' Removes the trailing comma. With no items there is none, and the result is
            ' "!<array></array>".
            arrayInfo = arrayInfo.TrimEnd(CChar(","))
            arrayInfo &= "</array>"
            ' The length warning is only shown; the write below still runs.
            If arrayInfo.Length > 5000 Then MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")

            ' A separate Try, so a failed write is reported on its own, with its exception text
            ' only.
            Try
                Me.oPrefManager.PrefSetStringValue(PrefPath, arrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same "!&lt;array&gt;...&lt;/array&gt;" value as saveBrowserTabArray, but leaves
    ''' the items' own preferences untouched.
    ''' </summary>
    Private Sub saveJustArrayInfo(ByVal PrefPath As String, ByVal oBrowserTabArray() As BrowserTabItem, ByVal PrefType As Library.Pref.PrefOptionAttribute.PrefType)
        Try
            Select Case PrefType
                Case Library.Pref.PrefOptionAttribute.PrefType.GlobalPref
                    Me.oPrefManager.PrefRemove(PrefPath, False)
            End Select

            Dim arrayInfo As String = "!<array>"

            If Not oBrowserTabArray Is Nothing Then
                For i As Integer = 0 To oBrowserTabArray.Length - 1
                    arrayInfo &= oBrowserTabArray(i).ID.ToString & ","
                Next
            End If

            arrayInfo = arrayInfo.TrimEnd(CChar(","))
            arrayInfo &= "</array>"
            If arrayInfo.Length > 5000 Then MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")

            Try
                Me.oPrefManager.PrefSetStringValue(PrefPath, arrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every item of all three lists active or inactive to match its Enabled flag. Tab pages
    ''' are not created or removed here.
    ''' </summary>
    Public Sub activateAllBrowserTabs()
        Try
            Me.activateBrowserTabs(Me._BrowserTabsContact.ToArray)
            Me.activateBrowserTabs(Me._BrowserTabsGroup.ToArray)
            Me.activateBrowserTabs(Me._BrowserTabsCompany.ToArray)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.activateAllBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Every entry must be non-Nothing: unlike the page methods below, this loop has no Nothing
    ''' check, and an exception ends the loop.
    ''' </summary>
    Private Sub activateBrowserTabs(ByVal oBrowserTabArray() As BrowserTabItem)
        Try
            If Not oBrowserTabArray Is Nothing Then
                For i As Integer = 0 To oBrowserTabArray.Length - 1
                    If oBrowserTabArray(i).Enabled Then
                        oBrowserTabArray(i).activate()
                    Else
                        oBrowserTabArray(i).deactivate()
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.activateBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each list is deactivated before it is cleared, so no item leaves a list while still active.
    ''' Afterwards the manager holds no items until a loader or activate refills the lists.
    ''' </summary>
    Public Sub deactivateAllBrowserTabs()
        Try
            Me.deactivateBrowserTabs(Me._BrowserTabsContact.ToArray)
            Me._BrowserTabsContact.Clear()
            Me.deactivateBrowserTabs(Me._BrowserTabsGroup.ToArray)
            Me._BrowserTabsGroup.Clear()
            Me.deactivateBrowserTabs(Me._BrowserTabsCompany.ToArray)
            Me._BrowserTabsCompany.Clear()
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.deactivateAllBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub deactivateBrowserTabs(ByVal oBrowserTabArray() As BrowserTabItem)
        Try
            If Not oBrowserTabArray Is Nothing Then
                For i As Integer = 0 To oBrowserTabArray.Length - 1
                    oBrowserTabArray(i).deactivate()
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.deactivateBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Asks each item to place its page in the current layout. The callers decide which region's
    ''' list fits the shown view.
    ''' </summary>
    Private Sub AddBrowserTabsToLayout(ByRef TabPages() As BrowserTabItem)
        Try
            If Not TabPages Is Nothing Then
                For i As Integer = 0 To TabPages.Length - 1
                    If Not TabPages(i) Is Nothing Then
                        TabPages(i).addTabPageToLayout()
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.AddBrowserTabsToLayout()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Enabled items get a page and disabled items lose theirs. After an Enabled change this brings
    ''' the pages in line, but it does not add them to a layout.
    ''' </summary>
    Private Sub CreateBrowserTabs(ByRef TabPages() As BrowserTabItem)
        Try
            If Not TabPages Is Nothing Then
                For i As Integer = 0 To TabPages.Length - 1
                    If Not TabPages(i) Is Nothing Then
                        If TabPages(i).Enabled Then
                            TabPages(i).createTabPage()
                        Else
                            TabPages(i).removeTabPage()
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.CreateBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the page of every item, whatever its Enabled flag. It is used before
    ''' CreateBrowserTabs to rebuild pages in list order, and as a rollback after failures.
    ''' </summary>
    Private Sub RemoveBrowserTabs(ByRef TabPages() As BrowserTabItem)
        Try
            If Not TabPages Is Nothing Then
                For i As Integer = 0 To TabPages.Length - 1
                    If Not TabPages(i) Is Nothing Then
                        TabPages(i).removeTabPage()
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.RemoveBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' mustRefresh is passed to every item unchanged; all callers in this class pass False.
    ''' </summary>
    Private Sub RefreshBrowserTabs(ByRef TabPages() As BrowserTabItem, ByVal mustRefresh As Boolean)
        Try
            If Not TabPages Is Nothing Then
                For i As Integer = 0 To TabPages.Length - 1
                    If Not TabPages(i) Is Nothing Then
                        TabPages(i).refreshTabPage(mustRefresh)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.RefreshBrowserTabs()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the sender's region: it syncs the active states, then removes and recreates that
    ''' region's pages. It then re-adds to the layout the list of whichever detail view is shown,
    ''' which need not be the sender's region. Example: a contact tab changes while the group detail
    ''' view is shown; the contact pages are rebuilt and the group list is re-added.
    ''' </summary>
    Private Sub SettingsChanged(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                Select Case sender.ActRegion
                    Case ActGlobal.ActRegion.Contact
                        Me.activateBrowserTabs(Me._BrowserTabsContact.ToArray)
                        Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                        Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)
                        Select Case ActGlobal.getCurrentActView(Me.oActApp)
                            Case ActGlobal.ActView.ContactDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                            Case ActGlobal.ActView.GroupDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                            Case ActGlobal.ActView.CompanyDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                        End Select
                    Case ActGlobal.ActRegion.Group
                        Me.activateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                        Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                        Me.CreateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                        Select Case ActGlobal.getCurrentActView(Me.oActApp)
                            Case ActGlobal.ActView.ContactDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                            Case ActGlobal.ActView.GroupDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                            Case ActGlobal.ActView.CompanyDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                        End Select
                    Case ActGlobal.ActRegion.Company
                        Me.activateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Me.CreateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Select Case ActGlobal.getCurrentActView(Me.oActApp)
                            Case ActGlobal.ActView.ContactDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                            Case ActGlobal.ActView.GroupDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                            Case ActGlobal.ActView.CompanyDetailView
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                        End Select
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.SettingsChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Routes a move request to the method for the sender's region; a region outside the three
    ''' cases is ignored.
    ''' </summary>
    Private Sub BrowserTabMoveUp(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                Select Case sender.ActRegion
                    Case ActGlobal.ActRegion.Contact
                        Me.BrowserTabMoveUp_Contact(sender)
                    Case ActGlobal.ActRegion.Group
                        Me.BrowserTabMoveUp_Group(sender)
                    Case ActGlobal.ActRegion.Company
                        Me.BrowserTabMoveUp_Company(sender)
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same routing as BrowserTabMoveUp, for moves toward the end of the list.
    ''' </summary>
    Private Sub BrowserTabMoveDown(ByVal sender As BrowserTabItem)
        Try
            If Not sender Is Nothing Then
                Select Case sender.ActRegion
                    Case ActGlobal.ActRegion.Contact
                        Me.BrowserTabMoveDown_Contact(sender)
                    Case ActGlobal.ActRegion.Group
                        Me.BrowserTabMoveDown_Group(sender)
                    Case ActGlobal.ActRegion.Company
                        Me.BrowserTabMoveDown_Company(sender)
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#Region " Handles oActApp "

    ''' <summary>
    ''' Each switch to a detail view re-adds that region's pages. Pages are created only in
    ''' activate, the add methods, SettingsChanged and LayoutLoaded.
    ''' </summary>
    Private Sub actApp_CurrentViewChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                Case ActGlobal.ActView.GroupDetailView
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                Case ActGlobal.ActView.CompanyDetailView
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
            End Select
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.actApp_CurrentViewChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the loaded layout's type matches the shown detail view, for example a contact
    ''' layout while the contact detail view is shown. Pages are created before they are added to
    ''' the layout. A failure removes the pages of all three regions, not only those of the failing
    ''' one.
    ''' </summary>
    Private Sub ApplicationState_LayoutLoaded(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo)
        Try
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    If layoutFileInfo.layoutType <> Act.UI.LayoutDesigner.LayoutType.Contact Then Exit Sub
                    Try
                        Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                    Catch ex As Exception
                        Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesContact" & vbNewLine & ex.Message & vbNewLine)
                        Try
                            Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                            Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                            Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Catch exInner As Exception
                            Me.ErrorManager.SetError("BrowserTab -> disable")
                        End Try
                    End Try
                Case ActGlobal.ActView.GroupDetailView
                    If layoutFileInfo.layoutType <> Act.UI.LayoutDesigner.LayoutType.Group Then Exit Sub
                    Try
                        Me.CreateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                    Catch ex As Exception
                        Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesGroup" & vbNewLine & ex.Message & vbNewLine)
                        Try
                            Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                            Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                            Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Catch exInner As Exception
                            Me.ErrorManager.SetError("BrowserTab -> disable")
                        End Try
                    End Try
                Case ActGlobal.ActView.CompanyDetailView
                    If layoutFileInfo.layoutType <> Act.UI.LayoutDesigner.LayoutType.Company Then Exit Sub
                    Try
                        Me.CreateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                    Catch ex As Exception
                        Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesCompany" & vbNewLine & ex.Message & vbNewLine)
                        Try
                            Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                            Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                            Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                        Catch exInner As Exception
                            Me.ErrorManager.SetError("BrowserTab -> disable")
                        End Try
                    End Try
            End Select
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.ApplicationState_LayoutLoaded()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike LayoutLoaded, this only re-adds existing pages and creates none. A layout type that
    ''' does not match the shown view is ignored.
    ''' </summary>
    Private Sub ApplicationState_LayoutChanged(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo)
        Try
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    If layoutFileInfo.layoutType <> Act.UI.LayoutDesigner.LayoutType.Contact Then Exit Sub
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                Case ActGlobal.ActView.GroupDetailView
                    If layoutFileInfo.layoutType <> Act.UI.LayoutDesigner.LayoutType.Group Then Exit Sub
                    Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                Case ActGlobal.ActView.CompanyDetailView
                    ' Tests for equality instead of exiting early; the effect is the same as in
                    ' the other two branches.
                    If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company Then Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
            End Select
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.ApplicationState_LayoutChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Attached through Handles, so it runs on every contact change, even while the plugin is
    ''' deactivated; the contact list is empty then.
    ''' </summary>
    Private Sub oActApp_CurrentContactChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentContactChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsContact.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentContactChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A change of the contact list refreshes the same contact pages as a change of the current
    ''' contact.
    ''' </summary>
    Private Sub oActApp_CurrentContactListChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentContactListChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsContact.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentContactListChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The three group events below all refresh the group pages in the same way.
    ''' </summary>
    Private Sub oActApp_CurrentGroupChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentGroupChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsGroup.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentGroupChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_CurrentGroupListChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentGroupListChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsGroup.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentGroupListChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_CurrentGroupDetailListChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentGroupDetailListChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsGroup.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentGroupDetailListChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The three company events below all refresh the company pages in the same way.
    ''' </summary>
    Private Sub oActApp_CurrentCompanyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentCompanyChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsCompany.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentCompanyChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_CurrentCompanyListChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentCompanyListChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsCompany.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentCompanyListChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_CurrentCompanyDetailListChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentCompanyDetailListChanged
        Try
            Me.RefreshBrowserTabs(Me._BrowserTabsCompany.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentCompanyDetailListChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "IHasErrorManager Members"

    ''' <summary>
    ''' Returns Nothing if the error manager could not be created in the constructor.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As Library.IErrorManager Implements Library.IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property

#End Region

End Class
