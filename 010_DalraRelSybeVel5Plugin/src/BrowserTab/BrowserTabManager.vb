' Keeps four ordered lists of browser tab items, one each for the contact, group, company and
' opportunity detail views, and ties them to the host application's views, layouts and record
' changes. Each list is stored as a user preference holding an ID list in the form
' !<array>id,id</array>, while every item keeps its own settings under that path plus its ID.
' activate loads all four lists, creates tab pages for them and places the current view's pages
' into the layout. deactivate empties the lists, so reactivate reads everything back from the
' stored preferences. Events from the application and from the items then rebuild, reorder or
' refresh the pages of one region at a time, and the view and layout handlers act only while the
' manager is activated.
Imports Act.UI
Imports Act.UI.LayoutDesigner
Imports DalraRel.ACTRemote
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.SybeVel5.Plugin.BrowserTab
Imports Act.Shared.Diagnostics
Imports Act.Shared.Utilities

Namespace BrowserTab
    ''' <summary>
    ''' Exposes Activated and ErrorManager through IPlugin and IHasErrorManager. Failures while
    ''' loading or activating are recorded in the error manager, while most other failures are shown
    ''' in a message box and swallowed, so public methods return normally after an error and callers
    ''' get no exception to react to.
    ''' </summary>
    Public Class BrowserTabManager
        Implements IPlugin, IHasErrorManager

        ''' <summary>
        ''' Declared WithEvents, so the Handles clauses below are wired as soon as the constructor
        ''' assigns it. The record-change handlers therefore run from construction on, not only
        ''' after activate.
        ''' </summary>
        Private WithEvents oActApp As Act.UI.ActApplication

#Region "[ACT] Layout-Change Events"
        ''' <summary>
        ''' Source of the LayoutLoading, LayoutLoaded and LayoutChanged events; taken from the
        ''' application once in the constructor.
        ''' </summary>
        Private WithEvents oActApplicationState As Act.UI.ActApplicationState
#End Region
        ''' <summary>
        ''' Created in the constructor; missing item preferences and activation failures are
        ''' recorded here instead of being shown to the user.
        ''' </summary>
        Private oErrorManager As IErrorManager
        ''' <summary>
        ''' Not used by the manager's own logic; handed to every BrowserTabItem built while loading
        ''' stored tabs.
        ''' </summary>
        Private oActOpt As SybeVel5Manager
        ''' <summary>
        ''' Used to test whether an item's preference exists, to remove the stored ID list and to
        ''' write it again; stays Nothing if its construction failed.
        ''' </summary>
        Private oPrefManager As PrefManagerDB

    ''' <summary>
    ''' Each constant is the preference path of one region's ID list. An item with ID 3 in the
    ''' contact list has its own settings below it, at DalraRel/SybeVel/BrowserTab_Contact/3, which
    ''' is the path the loaders check with PrefExist.
    ''' </summary>
    Private Const PrefPath_BrowserTab_Contact As String = "DalraRel/SybeVel/BrowserTab_Contact"
    Private Const PrefPath_BrowserTab_Group As String = "DalraRel/SybeVel/BrowserTab_Group"
        Private Const PrefPath_BrowserTab_Company As String = "DalraRel/SybeVel/BrowserTab_Company"
    Private Const PrefPath_BrowserTab_Opportunity As String = "DalraRel/SybeVel/BrowserTab_Opportunity"

        ''' <summary>
        ''' Set True only at the end of a successful activate and False by deactivate; the view and
        ''' layout handlers check it before touching the layout, the record-change handlers do not.
        ''' </summary>
        Private _bActivated As Boolean

        ''' <summary>
        ''' List order is the tab order: the save methods write IDs in this order, the loaders
        ''' restore it, and the move handlers change it one position at a time.
        ''' </summary>
        Private _BrowserTabsContact As List(Of BrowserTabItem)
        Private _BrowserTabsGroup As List(Of BrowserTabItem)
        Private _BrowserTabsCompany As List(Of BrowserTabItem)
        Private _BrowserTabsOpportunity As List(Of BrowserTabItem)

    Public Enum enmRefreshType
        refreshUrlAndPage
        refreshOnlyPage
    End Enum

        ''' <summary>
        ''' Stays False if activate threw part way, because the flag is set only after every region
        ''' has been loaded, created and placed.
        ''' </summary>
        Public ReadOnly Property Activated() As Boolean Implements Plugin.IPlugin.Activated
            Get
                Return _bActivated
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As Plugin.IErrorManager Implements Plugin.IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property

        ''' <summary>
        ''' Only wires references and creates four empty lists; no preference is read and no tab
        ''' page is built until activate. The inner Try blocks let construction continue when the
        ''' error manager or the preference manager cannot be created, leaving that field Nothing.
        ''' </summary>
        Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVel5Manager)
            Try
                Me.oActApp = actApp
                Me.oActApplicationState = Me.oActApp.ApplicationState

                Me.oActOpt = actOpt

                Try
                    If Me.oErrorManager Is Nothing Then
                        ' Labelled with this type's full name so recorded errors can be traced to
                        ' this class.
                        Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                End Try

                Try
                    ' A failure here is recorded and construction goes on, so the lists still
                    ' exist even without a preference manager.
                    Me.oPrefManager = New PrefManagerDB(Me.oActApp)
                Catch ex As Exception
                    Me.oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
                End Try

                Me._BrowserTabsContact = New List(Of BrowserTabItem)
                Me._BrowserTabsGroup = New List(Of BrowserTabItem)
                Me._BrowserTabsCompany = New List(Of BrowserTabItem)
                Me._BrowserTabsOpportunity = New List(Of BrowserTabItem)

            Me._bActivated = False
    Catch ex As Exception
        MsgBox("Fehler in BrowserTabManager.New()" & vbCrLf & vbCrLf & ex.ToString)
    End Try
    End Sub

    ''' <summary>
    ''' Loads and builds all four regions even though only one detail view can be shown, so a later
    ''' view switch only needs AddBrowserTabsToLayout. Each load clears and refills its list, which
    ''' is why loading must come before CreateBrowserTabs.
    ''' </summary>
    Public Sub activate()
            Try
                Me.loadBrowserTabsContact()
                Me.loadBrowserTabsGroup()
                Me.loadBrowserTabsCompany()
                Me.loadBrowserTabsOpportunity()
                ' CreateBrowserTabs creates pages for enabled items and removes pages of disabled
                ' ones, so each region's pages match the freshly loaded Enabled flags.
                Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)
                Me.CreateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                Me.CreateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                Me.CreateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)

                ' Only the region matching the current detail view is put into the layout; any
                ' other view adds nothing until CurrentViewChanged fires for a detail view.
                Select Case ActGlobal.getCurrentActView(Me.oActApp)
                    Case ActGlobal.ActView.ContactDetailView
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                    Case ActGlobal.ActView.GroupDetailView
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                    Case ActGlobal.ActView.CompanyDetailView
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                    Case ActGlobal.ActView.OpportunityDetailView
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                End Select

                Me._bActivated = True
            Catch ex As Exception
                ' On any failure the error is recorded and the pages of all four regions are
                ' removed; _bActivated is not set, so the view and layout handlers stay idle.
                Me.ErrorManager.SetError("BrowserTab -> enable" & vbCrLf & ex.Message & vbCrLf)
                Try
                    Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                    Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                    Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                    Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                Catch ex2 As Exception
                    Me.ErrorManager.SetError("BrowserTab -> disable")
                End Try
            End Try
    End Sub

    ''' <summary>
    ''' deactivateAllBrowserTabs also empties all four lists, so afterwards the manager holds no
    ''' items and only a new activate fills them again from preferences.
    ''' </summary>
    Public Sub deactivate()
            Try
                Me.deactivateAllBrowserTabs()
                Me._bActivated = False
    Catch ex As Exception
        MsgBox("Fehler in BrowserTabManager.deactivate()" & vbCrLf & vbCrLf & ex.ToString)
    End Try
    End Sub

    ''' <summary>
    ''' Any in-memory change not yet saved, such as a newly added tab or a changed order held only
    ''' in the list, is lost here, because deactivate clears the lists and activate reads the stored
    ''' ID lists again.
    ''' </summary>
    Public Sub reactivate()
            Try
                Me.deactivate()
                Me.activate()
    Catch ex As Exception
        MsgBox("Fehler in BrowserTabManager.reactivate()" & vbCrLf & vbCrLf & ex.ToString)
    End Try
    End Sub

    ''' <summary>
    ''' Gives the item a name that no other entry in the array uses, comparing only with entries of
    ''' a different ID so the item's own entry never counts as a clash. The first call tests the
    ''' bare name; on a clash it recurses with 2, then 3 and so on. Example: with Google and Google
    ''' (2) taken, a new Google tries Google, then Google (2), then Google (3), which is free and is
    ''' assigned.
    ''' </summary>
    Public Sub setValidName(ByVal oBrowserTabItem As BrowserTabItem, ByVal oBrowserTabArray() As BrowserTabItem, Optional ByVal number As Integer = -1)
            Dim counter As Integer
            Dim sName As String

            ' A number below zero marks the first call, where the name is tested without a suffix.
            If number < 0 Then
                sName = oBrowserTabItem.Name
            Else
                sName = oBrowserTabItem.Name & " (" & number.ToString & ")"
            End If

            For counter = 0 To oBrowserTabArray.Length - 1
                ' Relies on IDs being unique within the array; the add methods assign a free ID
                ' before calling here, so the new item is never skipped by mistake.
                If oBrowserTabItem.ID <> oBrowserTabArray(counter).ID Then
                    If oBrowserTabArray(counter).Name = sName Then
                        If number < 0 Then
                            ' Each clash starts a new call and returns at once, so only the
                            ' innermost call, the one that found no clash, writes the name.
                            Me.setValidName(oBrowserTabItem, oBrowserTabArray, 2)
                            Exit Sub
                        Else
                            Me.setValidName(oBrowserTabItem, oBrowserTabArray, number + 1)
                            Exit Sub
                        End If
                    End If
                End If
            Next counter

            ' Reached only when no other entry in the array has sName; uniqueness holds only
            ' within the one region's array that was passed in.
            oBrowserTabItem.Name = sName
    End Sub

        ''' <summary>
        ''' Adds a new item to the contact list and brings the contact pages up to date. Nothing is
        ''' saved here, so the new tab survives a reactivate only after saveBrowserTabsContact
        ''' writes both its settings and the ID list.
        ''' </summary>
        Public Sub addBrowserTabContact(ByVal oBrowserTabItem As BrowserTabItem)
            Try
                ' The ID is set first: getFreeID returns the lowest ID the contact list does not
                ' use, and setValidName relies on that ID to tell the new item apart from existing
                ' entries.
                oBrowserTabItem.ID = Me.getFreeID(ActGlobal.ActRegion.Contact)
                Me.setValidName(oBrowserTabItem, Me._BrowserTabsContact.ToArray, )
                ' ActRegion must be set before any item event can fire, because SettingsChanged
                ' and the move handlers pick the list by it.
                oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Contact
                ' Same three handlers as loaded items get, so added and loaded items behave alike
                ' when their settings change or they ask to move.
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                Me._BrowserTabsContact.Add(oBrowserTabItem)
                ' Applies the item's Enabled state before the pages are rebuilt.
                If oBrowserTabItem.Enabled = True Then
                    oBrowserTabItem.activate()
                Else
                    oBrowserTabItem.deactivate()
                End If

                ' All contact pages are removed and created again from the whole list, now
                ' including the new item; they are placed into the layout only while the contact
                ' detail view is showing.
                Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)
                Select Case ActGlobal.getCurrentActView(Me.oActApp)
                    Case ActGlobal.ActView.ContactDetailView
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                End Select
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.addBrowserTabContact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Index is zero-based; any value outside 0 to Count - 1 returns Nothing instead of throwing,
    ''' e.g. with three tabs both -1 and 3 give Nothing.
    ''' </summary>
    Public Function getBrowserTabContact(ByVal Index As Integer) As BrowserTabItem
            Try
                If Me._BrowserTabsContact IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsContact.Count - 1 Then
                        Return Me._BrowserTabsContact(Index)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabContact()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Deactivates the item and removes its own preference before taking it out of the list; an
    ''' out-of-range index does nothing. The stored ID list is not rewritten here; the save methods
    ''' write it from the current list.
    ''' </summary>
    Public Sub removeBrowserTabContact(ByVal Index As Integer)
            Try
                If Me._BrowserTabsContact IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsContact.Count - 1 Then
                        Me._BrowserTabsContact(Index).deactivate()
                        Me._BrowserTabsContact(Index).removePref()
                        Me._BrowserTabsContact.RemoveAt(Index)
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabContact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Deactivates the item and removes its preference even when the item is not in the contact
    ''' list; only then is it taken out of the list if List.Contains finds it. Like the index
    ''' overload, it leaves the stored ID list as it is.
    ''' </summary>
    Public Sub removeBrowserTabContact(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If oBrowserTabItem IsNot Nothing Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Me._BrowserTabsContact IsNot Nothing Then
                        If Me._BrowserTabsContact.Contains(oBrowserTabItem) Then
                            Me._BrowserTabsContact.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabContact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the contact list from preferences: reads the ID list for the current user, unwraps
    ''' and splits it, and for each ID whose own preference exists creates an item, loads its
    ''' settings and hooks its events. The list is cleared first, so every early exit leaves it
    ''' empty. Example: !&lt;array&gt;3, 0,5&lt;/array&gt; gives items with IDs 3, 0 and 5 in that
    ''' order.
    ''' </summary>
    Public Sub loadBrowserTabsContact()
            Try
                Dim counter As Integer
            Dim tmpBrowserTabItem As BrowserTabItem

            Dim PrefPath As String
            PrefPath = Me.PrefPath_BrowserTab_Contact

            Me._BrowserTabsContact.Clear()

            Dim objPref As Act.Shared.Config.Value
            ' Read for the current user's ID; a missing preference means there are no contact
            ' tabs.
            objPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, _
                oActApp.ActFramework.CurrentUser.ID)
            If objPref Is Nothing Then
                Exit Sub
            End If

            Dim sArrayInfo As String
            sArrayInfo = CStr(objPref.GetObjectValue)
            If sArrayInfo Is Nothing Then
                Me._BrowserTabsContact.Clear()
                Exit Sub
            End If

            ' The value must start with !<array> and end with </array>; anything else leaves the
            ' list empty. Substring keeps what lies between the markers: !<array>0,2</array> has
            ' 19 characters, so it starts at index 8 and takes 19 - 8 - 8 = 3 characters, giving
            ' 0,2.
            If sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>") Then
                sArrayInfo = sArrayInfo.Substring("!<array>".Length, (sArrayInfo.Length - "!<array>".Length - "</array>".Length))
            Else
                Me._BrowserTabsContact.Clear()
                Exit Sub
            End If

            ' A blank body, which the save methods write for an empty list as !<array></array>,
            ' means no tabs.
            If sArrayInfo.Trim = String.Empty Then
                Me._BrowserTabsContact.Clear()
                Exit Sub
            End If

            Dim pathArray() As String
                ' Entries are trimmed so spaces around commas do not end up in the preference path
                ' or in Integer.Parse; the array then goes through MSGlobal.removeItem with
                ' String.Empty, and a Nothing result ends the load with no tabs.
                pathArray = sArrayInfo.Split(CChar(","))
                For counter = 0 To pathArray.Length - 1
                    pathArray(counter) = pathArray(counter).Trim
                Next counter
                pathArray = MSGlobal.removeItem(pathArray, String.Empty)

                If pathArray Is Nothing Then
                    Me._BrowserTabsContact.Clear()
                    Exit Sub
                End If

                Dim strPref As String
                For counter = 0 To pathArray.Length - 1
                    ' Each entry names a child preference. Only IDs whose preference exists become
                    ' items; others are recorded in the error manager and skipped, so one stale ID
                    ' does not stop the remaining entries from loading.
                    strPref = PrefPath & "/" & pathArray(counter)
                    If Me.oPrefManager.PrefExist(strPref) = True Then
                        tmpBrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                        ' Integer.Parse throws on a non-numeric entry whose preference exists; in
                        ' this loader that goes straight to the outer handler's message box and
                        ' ends the load with the items read so far.
                        tmpBrowserTabItem.ID = Integer.Parse(pathArray(counter))
                        ' ID and region are set before loadPref is called, and the item is neither
                        ' activated nor given a page here; activate handles pages afterwards
                        ' through CreateBrowserTabs.
                        tmpBrowserTabItem.ActRegion = ActGlobal.ActRegion.Contact
                        tmpBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        AddHandler tmpBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                        AddHandler tmpBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                        AddHandler tmpBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                        Me._BrowserTabsContact.Add(tmpBrowserTabItem)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next counter
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsContact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Saves every contact item's own settings and then the ID list in list order; see
    ''' saveBrowserTabArray for the format and the global case.
    ''' </summary>
    Public Sub saveBrowserTabsContact(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveBrowserTabArray(Me.PrefPath_BrowserTab_Contact, Me._BrowserTabsContact.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsContact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Writes only the contact ID list, leaving every item's own preference as it is; the move
    ''' handlers use it after reordering.
    ''' </summary>
    Public Sub saveJustArrayInfo_Contact(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(Me.PrefPath_BrowserTab_Contact, Me._BrowserTabsContact.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Contact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the sender one place toward the front of the contact list and stores the new order as
    ''' a global ID list. Example: [A, B, C] with B found at index 1 becomes [A, C] after Remove and
    ''' [B, A, C] after Insert at 0. Only the list and its stored order change; no tab page is
    ''' removed or created here.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Contact(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsContact IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsContact.Count - 1
                            ' Matched by reference with Is, so a different item with equal
                            ' settings never matches.
                            If sender Is Me._BrowserTabsContact(counter) Then
                                ' The first item cannot move up; the loop then runs to its end
                                ' without any change or save.
                                If counter > 0 Then
                                    Me._BrowserTabsContact.Remove(sender)
                                    Me._BrowserTabsContact.Insert(counter - 1, sender)

                                    Me.saveJustArrayInfo_Contact(PrefOptionAttribute.PrefType.GlobalPref)
                                    ' Leaves at once, because the list has just been changed under
                                    ' the running index.
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Contact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of the move-up handler: [A, B, C] with B at index 1, which is less than Count - 1 =
    ''' 2, becomes [A, C] after Remove and [A, C, B] after Insert at 2. The last item stays where it
    ''' is and nothing is saved for it.
    ''' </summary>
    Private Sub BrowserTabMoveDown_Contact(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsContact IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsContact.Count - 1
                            If sender Is Me._BrowserTabsContact(counter) Then
                                If counter < Me._BrowserTabsContact.Count - 1 Then
                                    Me._BrowserTabsContact.Remove(sender)
                                    Me._BrowserTabsContact.Insert(counter + 1, sender)

                                    Me.saveJustArrayInfo_Contact(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Contact()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

        ''' <summary>
        ''' Same steps as addBrowserTabContact for the group region. Names are made unique only
        ''' within the group list, so a group tab may share its name with a tab of another region.
        ''' </summary>
        Public Sub addBrowserTabGroup(ByVal oBrowserTabItem As BrowserTabItem)
            Try
                oBrowserTabItem.ID = Me.getFreeID(ActGlobal.ActRegion.Group)
                Me.setValidName(oBrowserTabItem, Me._BrowserTabsGroup.ToArray, )
                oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Group
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                Me._BrowserTabsGroup.Add(oBrowserTabItem)
                If oBrowserTabItem.Enabled = True Then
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
            MsgBox("Fehler in BrowserTabManager.addBrowserTabGroup()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same bounds rule as getBrowserTabContact, applied to the group list.
    ''' </summary>
    Public Function getBrowserTabGroup(ByVal Index As Integer) As BrowserTabItem
            Try
                If Me._BrowserTabsGroup IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsGroup.Count - 1 Then
                        Return Me._BrowserTabsGroup(Index)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabGroup()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same order as the contact version: deactivate, remove the item's preference, then drop it
    ''' from the list; the ID list is not rewritten.
    ''' </summary>
    Public Sub removeBrowserTabGroup(ByVal Index As Integer)
            Try
                If Me._BrowserTabsGroup IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsGroup.Count - 1 Then
                        Me._BrowserTabsGroup(Index).deactivate()
                        Me._BrowserTabsGroup(Index).removePref()
                        Me._BrowserTabsGroup.RemoveAt(Index)
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabGroup()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Like the contact overload, cleans up the item even when it is not in the group list.
    ''' </summary>
    Public Sub removeBrowserTabGroup(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If oBrowserTabItem IsNot Nothing Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Me._BrowserTabsGroup IsNot Nothing Then
                        If Me._BrowserTabsGroup.Contains(oBrowserTabItem) Then
                            Me._BrowserTabsGroup.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabGroup()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same format and parsing as loadBrowserTabsContact, read from the group path; loaded items
    ''' get the Group region so their events reach the group handlers.
    ''' </summary>
    Public Sub loadBrowserTabsGroup()
            Try
                Dim counter As Integer
            Dim tmpBrowserTabItem As BrowserTabItem

            Dim PrefPath As String
            PrefPath = Me.PrefPath_BrowserTab_Group

            ' This inner handler records any failure in the error manager instead of showing a
            ' message box, so a bad entry ends the load quietly and the items read before it stay
            ' in the list.
            Try
                Me._BrowserTabsGroup.Clear()

                Dim objPref As Act.Shared.Config.Value
                objPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If objPref Is Nothing Then
                    Exit Sub
                End If

                Dim sArrayInfo As String
                sArrayInfo = CStr(objPref.GetObjectValue)
                If sArrayInfo Is Nothing Then
                    Me._BrowserTabsGroup.Clear()
                    Exit Sub
                End If

                If sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>") Then
                    sArrayInfo = sArrayInfo.Substring("!<array>".Length, (sArrayInfo.Length - "!<array>".Length - "</array>".Length))
                Else
                    Me._BrowserTabsGroup.Clear()
                    Exit Sub
                End If

                If sArrayInfo.Trim = String.Empty Then
                    Me._BrowserTabsGroup.Clear()
                    Exit Sub
                End If

                Dim pathArray() As String
                pathArray = sArrayInfo.Split(CChar(","))
                For counter = 0 To pathArray.Length - 1
                    pathArray(counter) = pathArray(counter).Trim
                Next counter
                pathArray = MSGlobal.removeItem(pathArray, String.Empty)

                If pathArray Is Nothing Then
                    Me._BrowserTabsGroup.Clear()
                    Exit Sub
                End If

                Dim strPref As String
                For counter = 0 To pathArray.Length - 1
                        strPref = PrefPath & "/" & pathArray(counter)
                        If Me.oPrefManager.PrefExist(strPref) Then
                            tmpBrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                            tmpBrowserTabItem.ID = Integer.Parse(pathArray(counter))
                            tmpBrowserTabItem.ActRegion = ActGlobal.ActRegion.Group
                            tmpBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                            AddHandler tmpBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                            AddHandler tmpBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                            AddHandler tmpBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                            Me._BrowserTabsGroup.Add(tmpBrowserTabItem)
                        Else
                            Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                        End If
                    Next counter
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsGroup()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Group counterpart of saveBrowserTabsContact; items save globally or normally by their own
    ''' GlobalPref flag.
    ''' </summary>
    Public Sub saveBrowserTabsGroup(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveBrowserTabArray(Me.PrefPath_BrowserTab_Group, Me._BrowserTabsGroup.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsGroup()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub saveJustArrayInfo_Group(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(Me.PrefPath_BrowserTab_Group, Me._BrowserTabsGroup.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Group()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reorders the group list exactly like BrowserTabMoveUp_Contact and stores the group ID list
    ''' as a global preference.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Group(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsGroup IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsGroup.Count - 1
                            If sender Is Me._BrowserTabsGroup(counter) Then
                                If counter > 0 Then
                                    Me._BrowserTabsGroup.Remove(sender)
                                    Me._BrowserTabsGroup.Insert(counter - 1, sender)

                                    Me.saveJustArrayInfo_Group(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Group()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Group counterpart of the contact move-down handler; the last group item is left in place.
    ''' </summary>
    Private Sub BrowserTabMoveDown_Group(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsGroup IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsGroup.Count - 1
                            If sender Is Me._BrowserTabsGroup(counter) Then
                                If counter < Me._BrowserTabsGroup.Count - 1 Then
                                    Me._BrowserTabsGroup.Remove(sender)
                                    Me._BrowserTabsGroup.Insert(counter + 1, sender)

                                    Me.saveJustArrayInfo_Group(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Group()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

        ''' <summary>
        ''' getFreeID works per region, so a company tab and a contact tab may both hold ID 0; their
        ''' stored settings stay apart because each path starts with its region's constant.
        ''' </summary>
        Public Sub addBrowserTabCompany(ByVal oBrowserTabItem As BrowserTabItem)
            Try
                oBrowserTabItem.ID = Me.getFreeID(ActGlobal.ActRegion.Company)
                Me.setValidName(oBrowserTabItem, Me._BrowserTabsCompany.ToArray, )
                oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Company
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                Me._BrowserTabsCompany.Add(oBrowserTabItem)
                If oBrowserTabItem.Enabled = True Then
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
            MsgBox("Fehler in BrowserTabManager.addBrowserTabCompany()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same bounds rule as the other getters, applied to the company list.
    ''' </summary>
    Public Function getBrowserTabCompany(ByVal Index As Integer) As BrowserTabItem
            Try
                If Me._BrowserTabsCompany IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsCompany.Count - 1 Then
                        Return Me._BrowserTabsCompany(Index)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabCompany()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same cleanup order as the other index overloads, on the company list.
    ''' </summary>
    Public Sub removeBrowserTabCompany(ByVal Index As Integer)
            Try
                If Me._BrowserTabsCompany IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsCompany.Count - 1 Then
                        Me._BrowserTabsCompany(Index).deactivate()
                        Me._BrowserTabsCompany(Index).removePref()
                        Me._BrowserTabsCompany.RemoveAt(Index)
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabCompany()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub removeBrowserTabCompany(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If oBrowserTabItem IsNot Nothing Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Me._BrowserTabsCompany IsNot Nothing Then
                        If Me._BrowserTabsCompany.Contains(oBrowserTabItem) Then
                            Me._BrowserTabsCompany.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabCompany()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Company counterpart of the loaders above; entries are checked against the company path and
    ''' loaded items get the Company region.
    ''' </summary>
    Public Sub loadBrowserTabsCompany()
            Try
                Dim counter As Integer
            Dim tmpBrowserTabItem As BrowserTabItem

            Dim PrefPath As String
            PrefPath = Me.PrefPath_BrowserTab_Company

            ' As in the group loader, failures inside are recorded in the error manager and leave
            ' the items read so far in the list.
            Try
                Me._BrowserTabsCompany.Clear()

                Dim objPref As Act.Shared.Config.Value
                objPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If objPref Is Nothing Then
                    Exit Sub
                End If

                Dim sArrayInfo As String
                sArrayInfo = CStr(objPref.GetObjectValue)
                If sArrayInfo Is Nothing Then
                    Me._BrowserTabsCompany.Clear()
                    Exit Sub
                End If

                If sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>") Then
                    sArrayInfo = sArrayInfo.Substring("!<array>".Length, (sArrayInfo.Length - "!<array>".Length - "</array>".Length))
                Else
                    Me._BrowserTabsCompany.Clear()
                    Exit Sub
                End If

                If sArrayInfo.Trim = String.Empty Then
                    Me._BrowserTabsCompany.Clear()
                    Exit Sub
                End If

                Dim pathArray() As String
                pathArray = sArrayInfo.Split(CChar(","))
                For counter = 0 To pathArray.Length - 1
                    pathArray(counter) = pathArray(counter).Trim
                Next counter
                pathArray = MSGlobal.removeItem(pathArray, String.Empty)

                If pathArray Is Nothing Then
                    Me._BrowserTabsCompany.Clear()
                    Exit Sub
                End If

                Dim strPref As String
                For counter = 0 To pathArray.Length - 1
                    strPref = PrefPath & "/" & pathArray(counter)
                    If Me.oPrefManager.PrefExist(strPref) = True Then
                        tmpBrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                        tmpBrowserTabItem.ID = Integer.Parse(pathArray(counter))
                        tmpBrowserTabItem.ActRegion = ActGlobal.ActRegion.Company
                        tmpBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        AddHandler tmpBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                        AddHandler tmpBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                        AddHandler tmpBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                        Me._BrowserTabsCompany.Add(tmpBrowserTabItem)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next counter
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsCompany()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub saveBrowserTabsCompany(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveBrowserTabArray(Me.PrefPath_BrowserTab_Company, Me._BrowserTabsCompany.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsCompany()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub saveJustArrayInfo_Company(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(Me.PrefPath_BrowserTab_Company, Me._BrowserTabsCompany.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Company()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reorders the company list by one step toward the front and saves only the company ID list.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Company(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsCompany IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsCompany.Count - 1
                            If sender Is Me._BrowserTabsCompany(counter) Then
                                If counter > 0 Then
                                    Me._BrowserTabsCompany.Remove(sender)
                                    Me._BrowserTabsCompany.Insert(counter - 1, sender)

                                    Me.saveJustArrayInfo_Company(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Company()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reorders the company list by one step toward the end and saves only the company ID list.
    ''' </summary>
    Private Sub BrowserTabMoveDown_Company(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsCompany IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsCompany.Count - 1
                            If sender Is Me._BrowserTabsCompany(counter) Then
                                If counter < Me._BrowserTabsCompany.Count - 1 Then
                                    Me._BrowserTabsCompany.Remove(sender)
                                    Me._BrowserTabsCompany.Insert(counter + 1, sender)

                                    Me.saveJustArrayInfo_Company(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Company()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

        ''' <summary>
        ''' The opportunity pages are rebuilt even when another view is current; they are placed
        ''' into the layout only while the opportunity detail view is showing.
        ''' </summary>
        Public Sub addBrowserTabOpportunity(ByVal oBrowserTabItem As BrowserTabItem)
            Try
                oBrowserTabItem.ID = Me.getFreeID(ActGlobal.ActRegion.Opportunity)
                Me.setValidName(oBrowserTabItem, Me._BrowserTabsOpportunity.ToArray, )
                oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Opportunity
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                Me._BrowserTabsOpportunity.Add(oBrowserTabItem)
                If oBrowserTabItem.Enabled = True Then
                    oBrowserTabItem.activate()
                Else
                    oBrowserTabItem.deactivate()
                End If

                Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                Me.CreateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                Select Case ActGlobal.getCurrentActView(Me.oActApp)
                    Case ActGlobal.ActView.OpportunityDetailView
                        Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                End Select
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.addBrowserTabOpportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same bounds rule as the other getters, applied to the opportunity list.
    ''' </summary>
    Public Function getBrowserTabOpportunity(ByVal Index As Integer) As BrowserTabItem
            Try
                If Me._BrowserTabsOpportunity IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsOpportunity.Count - 1 Then
                        Return Me._BrowserTabsOpportunity(Index)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getBrowserTabOpportunity()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function
    Public Sub removeBrowserTabOpportunity(ByVal Index As Integer)
            Try
                If Me._BrowserTabsOpportunity IsNot Nothing Then
                    If Index >= 0 And Index <= Me._BrowserTabsOpportunity.Count - 1 Then
                        Me._BrowserTabsOpportunity(Index).deactivate()
                        Me._BrowserTabsOpportunity(Index).removePref()
                        Me._BrowserTabsOpportunity.RemoveAt(Index)
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabOpportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub removeBrowserTabOpportunity(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If oBrowserTabItem IsNot Nothing Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Me._BrowserTabsOpportunity IsNot Nothing Then
                        If Me._BrowserTabsOpportunity.Contains(oBrowserTabItem) Then
                            Me._BrowserTabsOpportunity.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.removeBrowserTabOpportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opportunity counterpart of the loaders above; loaded items get the Opportunity region so
    ''' their events reach the opportunity handlers.
    ''' </summary>
    Public Sub loadBrowserTabsOpportunity()
            Try
                Dim counter As Integer
            Dim tmpBrowserTabItem As BrowserTabItem

            Dim PrefPath As String
            PrefPath = Me.PrefPath_BrowserTab_Opportunity

            ' Failures here are recorded in the error manager like in the group and company
            ' loaders, not shown in a message box.
            Try
                Me._BrowserTabsOpportunity.Clear()

                Dim objPref As Act.Shared.Config.Value
                objPref = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If objPref Is Nothing Then
                    Exit Sub
                End If

                Dim sArrayInfo As String
                sArrayInfo = CStr(objPref.GetObjectValue)
                If sArrayInfo Is Nothing Then
                    Me._BrowserTabsOpportunity.Clear()
                    Exit Sub
                End If

                If sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>") Then
                    sArrayInfo = sArrayInfo.Substring("!<array>".Length, (sArrayInfo.Length - "!<array>".Length - "</array>".Length))
                Else
                    Me._BrowserTabsOpportunity.Clear()
                    Exit Sub
                End If

                If sArrayInfo.Trim = String.Empty Then
                    Me._BrowserTabsOpportunity.Clear()
                    Exit Sub
                End If

                Dim pathArray() As String
                pathArray = sArrayInfo.Split(CChar(","))
                For counter = 0 To pathArray.Length - 1
                    pathArray(counter) = pathArray(counter).Trim
                Next counter
                pathArray = MSGlobal.removeItem(pathArray, String.Empty)

                If pathArray Is Nothing Then
                    Me._BrowserTabsOpportunity.Clear()
                    Exit Sub
                End If

                Dim strPref As String
                For counter = 0 To pathArray.Length - 1
                    strPref = PrefPath & "/" & pathArray(counter)
                    If Me.oPrefManager.PrefExist(strPref) = True Then
                        tmpBrowserTabItem = New BrowserTabItem(Me.oActApp, Me.oActOpt)
                        tmpBrowserTabItem.ID = Integer.Parse(pathArray(counter))
                        tmpBrowserTabItem.ActRegion = ActGlobal.ActRegion.Opportunity
                        tmpBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        AddHandler tmpBrowserTabItem.SettingsChanged, AddressOf Me.SettingsChanged
                        AddHandler tmpBrowserTabItem.WantToMoveUp, AddressOf Me.BrowserTabMoveUp
                        AddHandler tmpBrowserTabItem.WantToMoveDown, AddressOf Me.BrowserTabMoveDown
                        Me._BrowserTabsOpportunity.Add(tmpBrowserTabItem)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next counter
            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.loadBrowserTabsOpportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub saveBrowserTabsOpportunity(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveBrowserTabArray(Me.PrefPath_BrowserTab_Opportunity, Me._BrowserTabsOpportunity.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabsOpportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    Public Sub saveJustArrayInfo_Opportunity(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(Me.PrefPath_BrowserTab_Opportunity, Me._BrowserTabsOpportunity.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo_Opportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reorders the opportunity list by one step toward the front and stores only the opportunity
    ''' ID list.
    ''' </summary>
    Private Sub BrowserTabMoveUp_Opportunity(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsOpportunity IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsOpportunity.Count - 1
                            If sender Is Me._BrowserTabsOpportunity(counter) Then
                                If counter > 0 Then
                                    Me._BrowserTabsOpportunity.Remove(sender)
                                    Me._BrowserTabsOpportunity.Insert(counter - 1, sender)

                                    Me.saveJustArrayInfo_Opportunity(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp_Opportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reorders the opportunity list by one step toward the end and stores only the opportunity ID
    ''' list.
    ''' </summary>
    Private Sub BrowserTabMoveDown_Opportunity(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    If Me._BrowserTabsOpportunity IsNot Nothing Then
                        Dim counter As Integer
                        For counter = 0 To Me._BrowserTabsOpportunity.Count - 1
                            If sender Is Me._BrowserTabsOpportunity(counter) Then
                                If counter < Me._BrowserTabsOpportunity.Count - 1 Then
                                    Me._BrowserTabsOpportunity.Remove(sender)
                                    Me._BrowserTabsOpportunity.Insert(counter + 1, sender)

                                    Me.saveJustArrayInfo_Opportunity(PrefOptionAttribute.PrefType.GlobalPref)
                                    Exit Sub
                                End If
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown_Opportunity()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the region's list and returns its lowest unused ID; any other region returns 0, and so
    ''' does a failure after its message box, since the function then ends with the Integer default.
    ''' </summary>
    Public Function getFreeID(ByVal oActRegion As ActGlobal.ActRegion) As Integer
        Try
            Dim retInt As Integer = 0
            Select Case oActRegion
                Case ActGlobal.ActRegion.Contact
                    retInt = Me.getFreeID(Me._BrowserTabsContact.ToArray)
                Case ActGlobal.ActRegion.Group
                    retInt = Me.getFreeID(Me._BrowserTabsGroup.ToArray)
                Case ActGlobal.ActRegion.Company
                    retInt = Me.getFreeID(Me._BrowserTabsCompany.ToArray)
                Case ActGlobal.ActRegion.Opportunity
                    retInt = Me.getFreeID(Me._BrowserTabsOpportunity.ToArray)
            End Select
            Return retInt
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getFreeID()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Returns the smallest non-negative ID not used in the array. Candidates run from 0 to Length
    ''' inclusive, one more than there are entries, so at least one is free and the loop leaves
    ''' through Exit For with myID holding it. Examples: IDs {0, 1, 3} give 2, IDs {0, 1, 2} give 3,
    ''' an empty array gives 0.
    ''' </summary>
    Private Function getFreeID(ByVal oBrowserTabArray() As BrowserTabItem) As Integer
        Try
            Dim exists As Boolean
            Dim myID As Integer
            Dim counter As Integer

            myID = 0
            ' A Nothing array keeps myID at 0.
            If oBrowserTabArray IsNot Nothing Then
                For myID = 0 To oBrowserTabArray.Length
                    exists = False
                    For counter = 0 To oBrowserTabArray.Length - 1
                        If myID = oBrowserTabArray(counter).ID Then
                            exists = True
                            Exit For
                        End If
                    Next counter
                    If exists = False Then
                        Exit For
                    End If
                Next myID
            End If

            Return myID
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.getFreeID()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Adds one list view group per region, in contact, group, company, opportunity order, each
    ''' titled BrowserTab with the region's view name, and one row per tab inside its group. Groups
    ''' and rows are appended to whatever the list view already holds; nothing is cleared here.
    ''' </summary>
    Public Sub fillConfigListView(ByVal oListView As System.Windows.Forms.ListView)
            Try
                If oListView IsNot Nothing Then
                    'Contact
                    Dim oListViewGroupBrowserTabContact As New System.Windows.Forms.ListViewGroup("GroupBrowserTab_Contact", "BrowserTab (" & ActGlobal.getRegionViewName(ActGlobal.ActRegion.Contact) & ")")
                    oListView.Groups.Add(oListViewGroupBrowserTabContact)
                    Me.fillListViewWithArray(oListView, Me._BrowserTabsContact.ToArray, oListViewGroupBrowserTabContact)

                    'Group
                    Dim oListViewGroupBrowserTabGroup As New System.Windows.Forms.ListViewGroup("GroupBrowserTab_Group", "BrowserTab (" & ActGlobal.getRegionViewName(ActGlobal.ActRegion.Group) & ")")
                    oListView.Groups.Add(oListViewGroupBrowserTabGroup)
                    Me.fillListViewWithArray(oListView, Me._BrowserTabsGroup.ToArray, oListViewGroupBrowserTabGroup)

                    'Company
                    Dim oListViewGroupBrowserTabCompany As New System.Windows.Forms.ListViewGroup("GroupBrowserTab_Company", "BrowserTab (" & ActGlobal.getRegionViewName(ActGlobal.ActRegion.Company) & ")")
                    oListView.Groups.Add(oListViewGroupBrowserTabCompany)
                    Me.fillListViewWithArray(oListView, Me._BrowserTabsCompany.ToArray, oListViewGroupBrowserTabCompany)

                    'Opportunity
                    Dim oListViewGroupBrowserTabOpportunity As New System.Windows.Forms.ListViewGroup("GroupBrowserTab_Opportunity", "BrowserTab (" & ActGlobal.getRegionViewName(ActGlobal.ActRegion.Opportunity) & ")")
                    oListView.Groups.Add(oListViewGroupBrowserTabOpportunity)
                    Me.fillListViewWithArray(oListView, Me._BrowserTabsOpportunity.ToArray, oListViewGroupBrowserTabOpportunity)

                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.fillConfigListView()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Skips Nothing entries; rows keep list order, so the configuration list shows each region's
    ''' tabs in their tab order.
    ''' </summary>
    Private Sub fillListViewWithArray(ByVal oListView As System.Windows.Forms.ListView, ByVal oBrowserTabArray() As BrowserTabItem, ByVal oListViewGroup As System.Windows.Forms.ListViewGroup)
            Try
                If oListView IsNot Nothing Then
                    If oBrowserTabArray IsNot Nothing Then
                        Dim lvItem As System.Windows.Forms.ListViewItem
                        Dim counter As Integer
                        For counter = 0 To oBrowserTabArray.Length - 1
                            If oBrowserTabArray(counter) IsNot Nothing Then
                                lvItem = Me.createListViewItem(oBrowserTabArray(counter), oListViewGroup)
                                oListView.Items.Add(lvItem)
                            End If
                        Next counter
                    End If
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.fillListViewWithArray()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one row for a tab: the checkbox mirrors Enabled, Tag keeps the BrowserTabItem itself
    ''' so the row can be mapped back to it, and the subitems are the type text, the region's view
    ''' name, an empty column, the type text again and the description. Global items are drawn bold,
    ''' others regular. A Nothing item yields an empty row without a tag.
    ''' </summary>
    Private Function createListViewItem(ByVal oBrowserTabItem As BrowserTabItem, ByVal oListViewGroup As System.Windows.Forms.ListViewGroup) As System.Windows.Forms.ListViewItem
            Try
                ' Index into the list view's image list, used for every tab row.
                Dim IconType As Integer = 6
                Dim lvItem As New System.Windows.Forms.ListViewItem

                If oBrowserTabItem IsNot Nothing Then
                    lvItem.Tag = oBrowserTabItem
                    lvItem.Checked = oBrowserTabItem.Enabled
                    lvItem.Group = oListViewGroup
                    lvItem.Text = oBrowserTabItem.Name

                    lvItem.SubItems.Add("BrowserTab")
                    lvItem.SubItems.Add(ActGlobal.getRegionViewName(oBrowserTabItem.ActRegion))
                    lvItem.SubItems.Add(String.Empty)
                    lvItem.SubItems.Add("BrowserTab")
                    lvItem.SubItems.Add(oBrowserTabItem.Description)
                    lvItem.ToolTipText = oBrowserTabItem.Name & vbCrLf & "BrowserTab" & vbCrLf & _
                        ActGlobal.getRegionViewName(oBrowserTabItem.ActRegion) & vbCrLf & _
                        oBrowserTabItem.Description

                    If oBrowserTabItem.GlobalPref = False Then
                        lvItem.Font = New System.Drawing.Font(lvItem.Font, System.Drawing.FontStyle.Regular)
                    Else
                        lvItem.Font = New System.Drawing.Font(lvItem.Font, System.Drawing.FontStyle.Bold)
                    End If

                    lvItem.ImageIndex = IconType
                End If

                Return lvItem
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.createListViewItem()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

        ''' <summary>
        ''' Each region save has its own handler, so a failure in one region is shown and the
        ''' remaining regions are still saved.
        ''' </summary>
        Public Sub saveAllBrowserTabs(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveBrowserTabsContact(PrefType)
                Me.saveBrowserTabsGroup(PrefType)
                Me.saveBrowserTabsCompany(PrefType)
                Me.saveBrowserTabsOpportunity(PrefType)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveAllBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' For a global save the existing preference at PrefPath is removed first with PrefRemove's
    ''' second argument True, unlike saveJustArrayInfo, which passes False. Every item then saves
    ''' its own settings, globally or in standard mode by its own GlobalPref flag rather than by
    ''' PrefType, and the IDs are joined in list order. Example: IDs 0, 2, 1 give
    ''' !&lt;array&gt;0,2,1, which TrimEnd turns into !&lt;array&gt;0,2,1 before &lt;/array&gt; is
    ''' appended.
    ''' </summary>
    Private Sub saveBrowserTabArray(ByVal PrefPath As String, ByVal oBrowserTabArray() As BrowserTabItem, ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Select Case PrefType
                    Case PrefOptionAttribute.PrefType.GlobalPref
                        Me.oPrefManager.PrefRemove(PrefPath, True)
                End Select

                Dim ArrayInfo As String
                ArrayInfo = "!<array>"

                If oBrowserTabArray IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To oBrowserTabArray.Length - 1
                        ArrayInfo &= oBrowserTabArray(counter).ID.ToString & ","
                        If oBrowserTabArray(counter).GlobalPref = False Then
                            oBrowserTabArray(counter).savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA)
                        Else
                            oBrowserTabArray(counter).savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.ALL_DATA)
                        End If
                    Next counter
                End If

                ' Removes the trailing comma; an empty list has none, leaving !<array> so the
                ' result becomes !<array></array>, which the loaders read as no tabs.
                ArrayInfo = ArrayInfo.TrimEnd(CChar(","))

                ArrayInfo &= "</array>"

                ' A value over 5000 characters only triggers a warning; the write below is still
                ' attempted.
                If ArrayInfo.Length > 5000 Then
                    MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
                End If

                Try
                    ' Written for the current user with the requested PrefType; a failure here is
                    ' shown on its own and does not undo the item preferences already saved above.
                    Me.oPrefManager.PrefSetStringValue(PrefPath, ArrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveBrowserTabArray()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same ID-list format and same global pre-removal as saveBrowserTabArray, but no item saves
    ''' its settings, so a reorder costs a single preference write.
    ''' </summary>
    Private Sub saveJustArrayInfo(ByVal PrefPath As String, ByVal oBrowserTabArray() As BrowserTabItem, ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Select Case PrefType
                    Case PrefOptionAttribute.PrefType.GlobalPref
                        Me.oPrefManager.PrefRemove(PrefPath, False)
                End Select

                Dim ArrayInfo As String
                ArrayInfo = "!<array>"

                If oBrowserTabArray IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To oBrowserTabArray.Length - 1
                        ArrayInfo &= oBrowserTabArray(counter).ID.ToString & ","
                    Next counter
                End If

                ArrayInfo = ArrayInfo.TrimEnd(CChar(","))

                ArrayInfo &= "</array>"

                If ArrayInfo.Length > 5000 Then
                    MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
                End If

                Try
                    Me.oPrefManager.PrefSetStringValue(PrefPath, ArrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.saveJustArrayInfo()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only applies each item's Enabled flag through its own activate or deactivate; tab pages are
    ''' neither created nor placed here.
    ''' </summary>
    Public Sub activateAllBrowserTabs()
            Try
                Me.activateBrowserTabs(Me._BrowserTabsContact.ToArray)
                Me.activateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                Me.activateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                Me.activateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.activateAllBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Enabled items are activated and disabled ones deactivated, so calling this again after a
    ''' flag change brings every item in line.
    ''' </summary>
    Private Sub activateBrowserTabs(ByVal oBrowserTabArray() As BrowserTabItem)
            Try
                If oBrowserTabArray IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To oBrowserTabArray.Length - 1
                        If oBrowserTabArray(counter).Enabled = True Then
                            oBrowserTabArray(counter).activate()
                        Else
                            oBrowserTabArray(counter).deactivate()
                        End If
                    Next counter
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.activateBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Deactivates and then clears each region in turn; afterwards the manager no longer holds any
    ''' item, and only a load refills the lists.
    ''' </summary>
    Public Sub deactivateAllBrowserTabs()
            Try
                Me.deactivateBrowserTabs(Me._BrowserTabsContact.ToArray)
                Me._BrowserTabsContact.Clear()
                Me.deactivateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                Me._BrowserTabsGroup.Clear()
                Me.deactivateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                Me._BrowserTabsCompany.Clear()
                Me.deactivateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                Me._BrowserTabsOpportunity.Clear()
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.deactivateAllBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Used by deactivateAllBrowserTabs before each list is cleared; it calls deactivate on every
    ''' entry without looking at Enabled.
    ''' </summary>
    Private Sub deactivateBrowserTabs(ByVal oBrowserTabArray() As BrowserTabItem)
            Try
                If oBrowserTabArray IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To oBrowserTabArray.Length - 1
                        oBrowserTabArray(counter).deactivate()
                    Next counter
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.deactivateBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Places each item's page into the current layout. The pages come from CreateBrowserTabs,
    ''' called earlier by activate, the add methods, SettingsChanged or LayoutLoaded.
    ''' </summary>
    Private Sub AddBrowserTabsToLayout(ByRef TabPages() As BrowserTabItem)
            Try
                If TabPages IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To TabPages.Length - 1
                        If TabPages(counter) IsNot Nothing Then
                            TabPages(counter).addTabPageToLayout()
                        End If
                    Next counter
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.AddBrowserTabsToLayout()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Enabled items get a page and disabled ones lose theirs, so calling this after Enabled
    ''' changes makes the pages match the flags.
    ''' </summary>
    Private Sub CreateBrowserTabs(ByRef TabPages() As BrowserTabItem)
            Try
                If TabPages IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To TabPages.Length - 1
                        If TabPages(counter) IsNot Nothing Then
                            If TabPages(counter).Enabled Then
                                TabPages(counter).createTabPage()
                            Else
                                TabPages(counter).removeTabPage()
                            End If
                        End If
                    Next counter
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.CreateBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the pages of all non-Nothing items regardless of Enabled; used before a rebuild and
    ''' to undo a failed activation.
    ''' </summary>
    Private Sub RemoveBrowserTabs(ByRef TabPages() As BrowserTabItem)
            Try
                If TabPages IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To TabPages.Length - 1
                        If TabPages(counter) IsNot Nothing Then
                            TabPages(counter).removeTabPage()
                        End If
                    Next counter
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.RemoveBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Passes mustRefresh straight through to each item; every record-change handler here passes
    ''' False.
    ''' </summary>
    Private Sub RefreshBrowserTabs(ByRef TabPages() As BrowserTabItem, ByVal mustRefresh As Boolean)
            Try
                If TabPages IsNot Nothing Then
                    Dim counter As Integer
                    For counter = 0 To TabPages.Length - 1
                        If TabPages(counter) IsNot Nothing Then
                            TabPages(counter).refreshTabPage(mustRefresh)
                        End If
                    Next counter
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.RefreshBrowserTabs()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

        ''' <summary>
        ''' Raised by an item after its settings change. Only the sender's region is rebuilt:
        ''' Enabled flags are applied, all its pages are removed and created again, then the pages
        ''' of whichever region matches the current detail view are placed into the layout. Example:
        ''' a contact tab changed while the group detail view shows rebuilds the contact pages but
        ''' re-places only the group pages.
        ''' </summary>
        Private Sub SettingsChanged(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    Select Case sender.ActRegion
                        Case ActGlobal.ActRegion.Contact
                            Me.activateBrowserTabs(Me._BrowserTabsContact.ToArray)

                            ' Removing first means each enabled item goes through removeTabPage
                            ' before createTabPage, so no page from the old settings is kept.
                            Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)

                            Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)

                            ' The current view decides which region is placed, not the sender's
                            ' region; a non-detail view places nothing.
                            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                                Case ActGlobal.ActView.ContactDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                                Case ActGlobal.ActView.GroupDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                                Case ActGlobal.ActView.CompanyDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                                Case ActGlobal.ActView.OpportunityDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                            End Select
                        Case ActGlobal.ActRegion.Group
                            ' Group, company and opportunity follow the same four steps on their
                            ' own lists.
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
                                Case ActGlobal.ActView.OpportunityDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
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
                                Case ActGlobal.ActView.OpportunityDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                            End Select
                        Case ActGlobal.ActRegion.Opportunity
                            Me.activateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)

                            Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)

                            Me.CreateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)

                            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                                Case ActGlobal.ActView.ContactDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                                Case ActGlobal.ActView.GroupDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                                Case ActGlobal.ActView.CompanyDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                                Case ActGlobal.ActView.OpportunityDetailView
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                            End Select
                    End Select
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.SettingsChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Routes by the sender's ActRegion to the matching list; an item with any other region is
    ''' ignored.
    ''' </summary>
    Private Sub BrowserTabMoveUp(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    Select Case sender.ActRegion
                        Case ActGlobal.ActRegion.Contact
                            Me.BrowserTabMoveUp_Contact(sender)
                        Case ActGlobal.ActRegion.Group
                            Me.BrowserTabMoveUp_Group(sender)
                        Case ActGlobal.ActRegion.Company
                            Me.BrowserTabMoveUp_Company(sender)
                        Case ActGlobal.ActRegion.Opportunity
                            Me.BrowserTabMoveUp_Opportunity(sender)
                    End Select
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveUp()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Routes by ActRegion like BrowserTabMoveUp; the region handler does nothing for the last item
    ''' of its list.
    ''' </summary>
    Private Sub BrowserTabMoveDown(ByVal sender As BrowserTabItem)
            Try
                If sender IsNot Nothing Then
                    Select Case sender.ActRegion
                        Case ActGlobal.ActRegion.Contact
                            Me.BrowserTabMoveDown_Contact(sender)
                        Case ActGlobal.ActRegion.Group
                            Me.BrowserTabMoveDown_Group(sender)
                        Case ActGlobal.ActRegion.Company
                            Me.BrowserTabMoveDown_Company(sender)
                        Case ActGlobal.ActRegion.Opportunity
                            Me.BrowserTabMoveDown_Opportunity(sender)
                    End Select
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.BrowserTabMoveDown()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

        ''' <summary>
        ''' Sets VisibleEventEnabled on every item of one region; any other region value returns
        ''' without change. LayoutLoading switches it off for the region being loaded and
        ''' LayoutLoaded switches it back on.
        ''' </summary>
        Private Sub setBrowserTabVisibleChangedEvent(ByVal region As ActGlobal.ActRegion, ByVal enable As Boolean)
            Dim oListOfBrowserTab As List(Of BrowserTabItem)
            Select Case region
                Case ActGlobal.ActRegion.Contact
                    oListOfBrowserTab = Me._BrowserTabsContact
                Case ActGlobal.ActRegion.Group
                    oListOfBrowserTab = Me._BrowserTabsGroup
                Case ActGlobal.ActRegion.Company
                    oListOfBrowserTab = Me._BrowserTabsCompany
                Case ActGlobal.ActRegion.Opportunity
                    oListOfBrowserTab = Me._BrowserTabsOpportunity
                Case Else
                    Exit Sub
            End Select

            If oListOfBrowserTab IsNot Nothing Then
                For counter As Integer = 0 To oListOfBrowserTab.Count - 1
                    If oListOfBrowserTab(counter) IsNot Nothing Then
                        oListOfBrowserTab(counter).VisibleEventEnabled = enable
                    End If
                Next
            End If
        End Sub


    ''' <summary>
    ''' Only places pages into the layout; it neither creates nor removes pages, so it relies on
    ''' those built by activate or later rebuilds. Views other than the four detail views do
    ''' nothing.
    ''' </summary>
    Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentViewChanged
            Try
                If Me._bActivated = True Then
                    Select Case ActGlobal.getCurrentActView(Me.oActApp)
                        Case ActGlobal.ActView.ContactDetailView
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                        Case ActGlobal.ActView.GroupDetailView
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                        Case ActGlobal.ActView.CompanyDetailView
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                        Case ActGlobal.ActView.OpportunityDetailView
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                    End Select
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentViewChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#Region "[ACT] Layout-Change Events"
        ''' <summary>
        ''' Leaves cea untouched, so layout changes are never cancelled here.
        ''' </summary>
        Private Sub oActApplicationState_LayoutChanging(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs) Handles oActApplicationState.LayoutChanging
            Try
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApplicationState_LayoutChanging()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' Turns off VisibleEventEnabled for the region whose layout is about to load, and only
        ''' while activated; LayoutLoaded turns it back on for the same region.
        ''' </summary>
        Private Sub oActApplicationState_LayoutLoading(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoading
            Try
                If Me._bActivated = True Then
                    Select Case layoutFileInfo.layoutType
                        Case Act.UI.LayoutDesigner.LayoutType.Contact
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Contact, False)
                        Case Act.UI.LayoutDesigner.LayoutType.Group
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Group, False)
                        Case Act.UI.LayoutDesigner.LayoutType.Company
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Company, False)
                        Case Act.UI.LayoutDesigner.LayoutType.Opportunity
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Opportunity, False)
                    End Select
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApplicationState_LayoutLoading()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' After a region's layout has loaded, turns its items' VisibleEventEnabled back on and, if
        ''' that region's detail view is current, creates and places its pages again. A loaded
        ''' layout of a region that is not shown only gets the flag back.
        ''' </summary>
        Private Sub oActApplicationState_LayoutLoaded(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoaded
            Try
                If Me._bActivated = True Then
                    Select Case layoutFileInfo.layoutType
                        Case Act.UI.LayoutDesigner.LayoutType.Contact
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Contact, True)
                        Case Act.UI.LayoutDesigner.LayoutType.Group
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Group, True)
                        Case Act.UI.LayoutDesigner.LayoutType.Company
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Company, True)
                        Case Act.UI.LayoutDesigner.LayoutType.Opportunity
                            Me.setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Opportunity, True)
                    End Select

                    Select Case ActGlobal.getCurrentActView(Me.oActApp)
                        Case ActGlobal.ActView.ContactDetailView
                            ' Rebuilt only when the loaded layout belongs to the region currently
                            ' shown.
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Contact Then
                                Try
                                    Me.CreateBrowserTabs(Me._BrowserTabsContact.ToArray)
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                                Catch ex As Exception
                                    ' As in activate, a failure removes the pages of all four
                                    ' regions; _bActivated is left True, so later view changes
                                    ' still run their layout steps.
                                    Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesContact" & vbCrLf & ex.Message & vbCrLf)
                                    Try
                                        Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        Me.ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try
                            End If
                    Case ActGlobal.ActView.GroupDetailView
                        If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Group Then
                            Try
                                Me.CreateBrowserTabs(Me._BrowserTabsGroup.ToArray)
                                Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                            Catch ex As Exception
                                Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesGroup" & vbCrLf & ex.Message & vbCrLf)
                                Try
                                    Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                                    Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                                    Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                                    Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                                Catch ex2 As Exception
                                    Me.ErrorManager.SetError("BrowserTab -> disable")
                                End Try
                            End Try
                        End If
                        Case ActGlobal.ActView.CompanyDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company Then
                                Try
                                    Me.CreateBrowserTabs(Me._BrowserTabsCompany.ToArray)
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                                Catch ex As Exception
                                    Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesCompany" & vbCrLf & ex.Message & vbCrLf)
                                    Try
                                        Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        Me.ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try
                            End If
                        Case ActGlobal.ActView.OpportunityDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Opportunity Then
                                Try
                                    Me.CreateBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                                    Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                                Catch ex As Exception
                                    Me.ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesOpportunity" & vbCrLf & ex.Message & vbCrLf)
                                    Try
                                        Me.RemoveBrowserTabs(Me._BrowserTabsContact.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsGroup.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsCompany.ToArray)
                                        Me.RemoveBrowserTabs(Me._BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        Me.ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try
                            End If
                    End Select
                End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApplicationState_LayoutLoaded()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' Only re-places the current region's pages when the changed layout belongs to that
        ''' region; unlike LayoutLoaded it neither creates pages nor touches VisibleEventEnabled.
        ''' </summary>
        Private Sub oActApplicationState_LayoutChanged(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutChanged
            Try
                If Me._bActivated = True Then

                Select Case ActGlobal.getCurrentActView(Me.oActApp)
                    Case ActGlobal.ActView.ContactDetailView
                        If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Contact Then
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsContact.ToArray)
                        End If
                    Case ActGlobal.ActView.GroupDetailView
                        If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Group Then
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsGroup.ToArray)
                            End If
                    Case ActGlobal.ActView.CompanyDetailView
                        If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Company Then
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsCompany.ToArray)
                            End If
                    Case ActGlobal.ActView.OpportunityDetailView
                        If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.Opportunity Then
                            Me.AddBrowserTabsToLayout(Me._BrowserTabsOpportunity.ToArray)
                            End If
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApplicationState_LayoutChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Record-change handlers refresh the pages of the affected region with mustRefresh False. They
    ''' do not check _bActivated, so they run over whatever the list holds, which is nothing after
    ''' construction or deactivate.
    ''' </summary>
    Private Sub oActApp_CurrentContactChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentContactChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsContact.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentContactChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' A change of the contact list refreshes the contact pages in the same way as a change of
        ''' the current contact.
        ''' </summary>
        Private Sub oActApp_CurrentContactListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentContactListChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsContact.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentContactListChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' Group changes, group list changes and group detail list changes all refresh the group
        ''' pages the same way.
        ''' </summary>
        Private Sub oActApp_CurrentGroupChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentGroupChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsGroup.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentGroupChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        Private Sub oActApp_CurrentGroupListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentGroupListChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsGroup.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentGroupListChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        Private Sub oActApp_CurrentGroupDetailListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentGroupDetailListChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsGroup.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentGroupDetailListChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' Company changes, company list changes and company detail list changes all refresh the
        ''' company pages the same way.
        ''' </summary>
        Private Sub oActApp_CurrentCompanyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentCompanyChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsCompany.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentCompanyChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        Private Sub oActApp_CurrentCompanyListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentCompanyListChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsCompany.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentCompanyListChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        Private Sub oActApp_CurrentCompanyDetailListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentCompanyDetailListChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsCompany.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentCompanyDetailListChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
        ''' <summary>
        ''' Only a change of the current opportunity refreshes the opportunity pages here.
        ''' </summary>
        Private Sub oActApp_CurrentOpportunityChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentOpportunityChanged
            Try
                Me.RefreshBrowserTabs(Me._BrowserTabsOpportunity.ToArray, False)
        Catch ex As Exception
            MsgBox("Fehler in BrowserTabManager.oActApp_CurrentOpportunityChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    End Class
End Namespace
