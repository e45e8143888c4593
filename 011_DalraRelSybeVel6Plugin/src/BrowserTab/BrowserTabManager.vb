' Keeps four ordered lists of browser tab items, one each for the contact, group, company and
' opportunity detail views, reads and writes them through user preferences, and places their tab
' pages into the host's detail layouts. activate reads every list from a stored ID-list string,
' creates or removes each item's page and places the pages for the current detail view. deactivate
' empties the lists again. View and layout events from ActApplication and ActApplicationState only
' re-place pages while _bActivated is True. Item events (SettingsChanged, WantToMoveUp,
' WantToMoveDown) come back through the item's ActRegion to region code that rebuilds pages, or
' reorders the list and saves the new ID order. Record and list change events restart a
' single-shot 800 ms timer for each region, and its Elapsed handler refreshes that region's pages.
Imports System.Drawing
Imports ACTMSAddIn
Imports Act.Framework
Imports Act.UI
Imports Act.UI.Calendar.Views
Imports Act.UI.Activities.Views
Imports System.Timers

Namespace BrowserTab
    ''' <summary>
    ''' Implements IPlugin, so the host drives it through activate, deactivate and reactivate.
    ''' Implements IHasErrorManager, so non-fatal problems such as a listed item without its
    ''' preference entry are collected through ErrorManager.SetError instead of going to
    ''' ErrorMsgBox.
    ''' </summary>
    Public Class BrowserTabManager
        Implements IPlugin, IHasErrorManager

        Enum enmRefreshType
            refreshUrlAndPage
            refreshOnlyPage
        End Enum

        ''' <summary>
        ''' WithEvents lets the Handles clauses further down receive CurrentViewChanged and the
        ''' Current*Changed record and list events. The reference is assigned once, in the
        ''' constructor, and is also used to read the current view, the framework preferences and
        ''' the current user's ID.
        ''' </summary>
        Private WithEvents oActApp As ActApplication

        '-> Für Auswertung der Act Layouts, wenn einzelne Layouts geladen werden
        Private WithEvents oActApplicationState As ActApplicationState
        ''' <summary>
        ''' Created in the constructor before anything that could fail, and read through the
        ''' ErrorManager property by activate, the load methods and the layout handlers.
        ''' </summary>
        Private oErrorManager As IErrorManager
        ''' <summary>
        ''' Passed unchanged to every BrowserTabItem the load methods create. This class makes no
        ''' other use of it.
        ''' </summary>
        Private oActOpt As SybeVelManager

        '-> PrefManager
        Private oPrefManager As PrefManagerDB

        ''' <summary>
        ''' Starts False. It becomes True only after every step of activate has returned, and
        ''' deactivate sets it back to False. The view and layout handlers test it, so they do
        ''' nothing before activation and after deactivation.
        ''' </summary>
        Private _bActivated As Boolean
        Public ReadOnly Property Activated() As Boolean
            Get
                Return _bActivated
            End Get
        End Property

        ''' <summary>
        ''' Exposes the same instance the class writes to, so a caller can read the messages
        ''' collected during loading, such as preference paths that were listed but missing.
        ''' </summary>
        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property

        ''' <summary>
        ''' Prepares empty lists and four stopped timers but reads no preferences. The lists stay
        ''' empty until activate loads them, so getBrowserTab* returns Nothing and
        ''' fillConfigListView adds groups without rows until then.
        ''' </summary>
        Public Sub New(ByRef actApp As Act.UI.ActApplication, actOpt As SybeVelManager)
            Try
                Me.oActApp = actApp
                ' Kept as a WithEvents field so the LayoutLoading, LayoutLoaded, LayoutChanged and
                ' LayoutChanging handlers below are wired.
                Me.oActApplicationState = oActApp.ApplicationState
                Me.oActOpt = actOpt

                '-> ErrorManager initialisieren
                Try
                    ' ErrorManager is built first so the PrefManagerDB failure just below can be
                    ' reported through it instead of ending the constructor.
                    If Me.oErrorManager Is Nothing Then
                        Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                    '-> Fehler können nicht behandelt werden, weil Errormanager nicht da ist
                End Try

                '-> PrefManager initialisieren
                Try
                    ' If this throws, the constructor records the error and goes on with
                    ' oPrefManager left Nothing. The load methods use it to check item paths, and
                    ' the save methods use it to write.
                    Me.oPrefManager = New PrefManagerDB(oActApp.ActFramework)
                Catch ex As Exception
                    oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
                End Try

                ' All four lists exist from here on, so the rest of the class calls ToArray and
                ' Clear on them without null checks, even before activate.
                _BrowserTabsContact = New List(Of BrowserTabItem)
                _BrowserTabsGroup = New List(Of BrowserTabItem)
                _BrowserTabsCompany = New List(Of BrowserTabItem)
                _BrowserTabsOpportunity = New List(Of BrowserTabItem)

                ' Each region gets its own timer, so a burst of contact changes does not hold back
                ' a group refresh. AutoReset False makes the timer fire once for each Start.
                ' Because the change handlers stop and restart it, the 800 ms interval works as a
                ' quiet period and the refresh runs 800 ms after the last change in a burst.
                _oTimerUpdateContactTabs = New Timer
                With _oTimerUpdateContactTabs
                    .Enabled = False
                    .Interval = 800
                    .AutoReset = False
                End With

                ' Group timer, restarted by group record, group list and group detail list
                ' changes.
                _oTimerUpdateGroupTabs = New Timer
                With _oTimerUpdateGroupTabs
                    .Enabled = False
                    .Interval = 800
                    .AutoReset = False
                End With

                ' Company timer, restarted by company record, company list and company detail list
                ' changes.
                _oTimerUpdateCompanyTabs = New Timer
                With _oTimerUpdateCompanyTabs
                    .Enabled = False
                    .Interval = 800
                    .AutoReset = False
                End With

                ' Opportunity timer, restarted only by opportunity record changes.
                _oTimerUpdateOpportunityTabs = New Timer
                With _oTimerUpdateOpportunityTabs
                    .Enabled = False
                    .Interval = 800
                    .AutoReset = False
                End With

                ' The event handlers stay idle until activate succeeds.
                _bActivated = False

            Catch ex As Exception
                ' Only failures outside the two inner Try blocks reach this point. The object may
                ' then be partly built; for example, the timers may still be Nothing.
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads all four lists from preferences and creates or removes each item's page according
        ''' to Enabled. It then adds to the layout only the list whose detail view is showing. The
        ''' other regions are placed later by oActApp_CurrentViewChanged or the layout handlers.
        ''' </summary>
        Public Sub activate() Implements IPlugin.activate
            Try
                ' Each load method clears its list first and catches its own errors. A failed load
                ' therefore leaves that list empty or partly filled, and activate still continues
                ' and sets _bActivated.
                Me.loadBrowserTabsContact()
                Me.loadBrowserTabsGroup()
                Me.loadBrowserTabsCompany()
                Me.loadBrowserTabsOpportunity()

                ' Pages are created for every region up front, not only the current one. A later
                ' view change then only has to add existing pages to the layout.
                CreateBrowserTabs(_BrowserTabsContact.ToArray)
                CreateBrowserTabs(_BrowserTabsGroup.ToArray)
                CreateBrowserTabs(_BrowserTabsCompany.ToArray)
                CreateBrowserTabs(_BrowserTabsOpportunity.ToArray)

                ' Only the four detail views get pages placed. List views and any other view fall
                ' through the Select with nothing added.
                Select Case getCurrentActView(oActApp)
                    Case ActView.ContactDetailView
                        AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                    Case ActView.GroupDetailView
                        AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                    Case ActView.CompanyDetailView
                        AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                    Case ActView.OpportunityDetailView
                        AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                End Select

                ' Reached only if every call above returned normally. A failure leaves the flag as
                ' it was, which is False after deactivate or construction.
                _bActivated = True
            Catch ex As Exception
                ' The rollback removes the pages of all four regions, whichever step failed. If
                ' the rollback itself fails, that failure is only recorded.
                ErrorManager.SetError("BrowserTab -> enable" & vbNewLine & ex.Message & vbNewLine)
                Try
                    'Bei Fehler Deaktivieren
                    RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                    RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                    RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                    RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                Catch ex2 As Exception
                    ErrorManager.SetError("BrowserTab -> disable")
                End Try
            End Try
        End Sub

        ''' <summary>
        ''' Deactivates each item and empties all four lists. Nothing is saved, so anything not yet
        ''' written to preferences is lost when the lists are cleared.
        ''' </summary>
        Public Sub deactivate() Implements IPlugin.deactivate
            Try
                ' After this call, the timer refreshes and the getters find empty lists until
                ' activate reloads them.
                deactivateAllBrowserTabs()
                _bActivated = False
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' deactivate empties the lists and activate reloads them from preferences. reactivate
        ''' therefore rebuilds everything from the stored state and drops unsaved in-memory edits.
        ''' </summary>
        Public Sub reactivate() Implements IPlugin.reactivate
            Try
                deactivate()
                activate()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Makes oBrowserTabItem.Name unique among the other items in the array. On a clash it
        ''' appends " (n)", starting at 2 and counting up through recursion. For example, with
        ''' existing names "News" and "News (2)", a new "News" recurses with 2, finds "News (2)",
        ''' recurses with 3, and is assigned "News (3)".
        ''' </summary>
        Public Sub setValidName(ByVal oBrowserTabItem As BrowserTabItem, ByVal oBrowserTabArray() As BrowserTabItem, Optional ByVal number As Int32 = -1)
            'Falls Konflikt gefunden wurde und neues Name generiert werden soll, aktuellen Name anpassen
            Dim sCurrentName As String

            ' A number below zero means the first, unnumbered try. The suffix is always built on
            ' the original Name, because Name is assigned only once a free candidate is found.
            If number < 0 Then
                sCurrentName = oBrowserTabItem.Name
            Else
                sCurrentName = oBrowserTabItem.Name & " (" & number.ToString & ")"
            End If

            For i As Integer = 0 To oBrowserTabArray.Length - 1
                ' Entries with the same ID as the item are skipped, so an item that is already in
                ' the array never clashes with itself when renamed.
                If oBrowserTabItem.ID <> oBrowserTabArray(i).ID Then
                    If oBrowserTabArray(i).Name = sCurrentName Then
                        'Nummer vergeben, wenn ein Name gefunden wurde
                        If number < 0 Then
                            Me.setValidName(oBrowserTabItem, oBrowserTabArray, 2)
                        Else
                            Me.setValidName(oBrowserTabItem, oBrowserTabArray, number + 1)
                        End If
                        ' Return right after the recursive call, so the outer frames do not
                        ' overwrite the name the innermost call assigned with their own clashing
                        ' candidate.
                        Return
                    End If
                End If
            Next
            ' Reached only when no other entry carries sCurrentName, so this is the first free
            ' candidate in the sequence name, name (2), name (3), and so on.
            oBrowserTabItem.Name = sCurrentName
        End Sub

#Region "BrowserTabs anlegen, bearbeiten, loeschen, laden und Speichern"

#Region "Contact"
        '
        ' BrowserTabs Contact
        '
        Private _BrowserTabsContact As List(Of BrowserTabItem)
        ''' <summary>
        ''' BrowserTabItems der Region Contact, werden geladen und gespeichert
        ''' </summary>
        ''' <param name="oBrowserTabItem"></param>
        ''' <remarks></remarks>
        Public Sub addBrowserTabContact(ByVal oBrowserTabItem As BrowserTabItem)
            ' Adds a new contact item in this order: unique name, smallest free contact ID,
            ' region, event wiring, append to the list, then page rebuild. setValidName runs
            ' before the new ID is assigned, so it compares against the item's incoming ID.
            ' Nothing is written to preferences here; a save method has to run for the item to
            ' survive a reload.
            Try
                ' Names only have to be unique within the contact list, so a group tab may carry
                ' the same name.
                Me.setValidName(oBrowserTabItem, _BrowserTabsContact.ToArray)

                ' getFreeID scans the contact list before the new item is appended. For example,
                ' existing IDs 0, 1 and 3 give 2.
                oBrowserTabItem.ID = Me.getFreeID(ActRegion.Contact)
                oBrowserTabItem.ActRegion = ActRegion.Contact
                ' These handlers route item events back to this class. SettingsChanged rebuilds
                ' the region's pages, and WantToMoveUp and WantToMoveDown reorder the list and
                ' save the ID order.
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                _BrowserTabsContact.Add(oBrowserTabItem)
                ' Brings the item's own state in line with its Enabled flag before the pages of
                ' the region are rebuilt below.
                If oBrowserTabItem.Enabled = True Then oBrowserTabItem.activate() Else oBrowserTabItem.deactivate()

                'Erst Tabpages entfernen, dann hinzufügen
                RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                'Sodom and Gomorrha: Gut aussehen
                CreateBrowserTabs(_BrowserTabsContact.ToArray)

                'Erst Tabpages entfernen, dann hinzufügen
                Dim ActView As ActGlobal.ActView
                ' The whole contact region was removed and recreated, not just the new page, so
                ' CreateBrowserTabs has handled every contact item in list order.
                ActView = getCurrentActView(oActApp)

                ' Pages are placed only while the contact detail view is showing. Otherwise
                ' oActApp_CurrentViewChanged adds them when the user switches to that view.
                If ActView = ActGlobal.ActView.ContactDetailView Then
                    AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                End If

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the item at Index, or Nothing for any index outside 0 to Count-1. A caller can
        ''' walk indexes from 0 until Nothing comes back.
        ''' </summary>
        Public Function getBrowserTabContact(ByVal Index As Integer) As BrowserTabItem
            Try
                If Not (_BrowserTabsContact Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsContact.Count - 1 Then
                        Return _BrowserTabsContact.Item(Index)
                    End If
                    Return Nothing
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Out-of-range indexes are ignored. The stored ID list is not rewritten here, so one of
        ''' the save methods has to run for the removal to reach the region's ID-list preference.
        ''' </summary>
        Public Sub removeBrowserTabContact(ByVal Index As Integer)
            Try
                If Not (_BrowserTabsContact Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsContact.Count - 1 Then
                        ' Order matters: the item is deactivated and its own preference entry
                        ' removed while it can still be reached by index. Only then is it dropped
                        ' from the list.
                        _BrowserTabsContact.Item(Index).deactivate()
                        _BrowserTabsContact.Item(Index).removePref()
                        _BrowserTabsContact.RemoveAt(Index)
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Deactivates the item and removes its preference entry even when it is not in the contact
        ''' list. In that case only the list removal is skipped. Removal is by reference equality
        ''' through List.Remove.
        ''' </summary>
        Public Sub removeBrowserTabContact(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If Not (oBrowserTabItem Is Nothing) Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Not (_BrowserTabsContact Is Nothing) Then
                        If _BrowserTabsContact.Contains(oBrowserTabItem) Then
                            _BrowserTabsContact.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the contact list from the current user's preference. The preference is a string
        ''' of the form !&lt;array&gt;, then comma-separated IDs, then &lt;/array&gt;, and each ID's
        ''' item is loaded from the path PrefPath/ID. The list takes the order of the IDs in that
        ''' string, which is how a reordering persists. This region has no inner Try, so failures go
        ''' to ErrorMsgBox rather than ErrorManager.
        ''' </summary>
        Public Sub loadBrowserTabsContact()
            Try
                Dim oValue As Act.Shared.Config.Value
                Dim oBrowserTabItem As BrowserTabItem
                Dim TabItemFolder As String

                '-> Pfad zum Preference Frame
                Dim PrefPath As String = ResBrowserTab.constPrevPathBrowserTabContact

                '-> Pref mit ActFramework auslesen
                _BrowserTabsContact.Clear()

                ' The list was cleared just before this, so a missing preference (oValue is
                ' Nothing) and every early Exit Sub below leave it empty, never holding stale
                ' items.
                oValue = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                'Ausgelesene Preference verarbeiten
                If Not oValue Is Nothing Then
                    Dim ArrayPreference As String

                    ' CType of a Nothing object gives a Nothing string, which the next check
                    ' treats as no tabs. A non-string value would throw and end up in the Catch.
                    ArrayPreference = CType(oValue.GetObjectValue, String)

                    If ArrayPreference Is Nothing Then
                        _BrowserTabsContact.Clear()
                        Exit Sub
                    End If
                    ' A value that is not wrapped in both markers is treated as an empty
                    ' configuration rather than parsed partially.
                    If Not (ArrayPreference.StartsWith("!<array>") And ArrayPreference.EndsWith("</array>")) Then

                        Me._BrowserTabsContact.Clear()
                        Exit Sub
                    End If

                    ' Both markers are eight characters long, so the body starts at index 8 and is
                    ' Length-16 characters long. For example, "!<array>3, 0,5</array>" has 22
                    ' characters and gives "3, 0,5". "!<array></array>" gives an empty body and is
                    ' handled next.
                    Dim ArrayValues As String = ArrayPreference.Substring(("!<array>").Length, ArrayPreference.Length - ("!<array>").Length - ("</array>").Length)
                    'Wenn ArrayValues leer ist -> Exit Sub
                    If ArrayValues.Trim = String.Empty Then
                        Me._BrowserTabsContact.Clear()
                        Exit Sub
                    End If

                    ' Split on commas, then each piece is trimmed, so "3, 0,5" becomes "3", "0"
                    ' and "5". Empty pieces, as from "3,,5", are what the removeItem call with
                    ' String.Empty targets. A Nothing result from it counts as no tabs.
                    Dim ArrayOfValues As String() = ArrayValues.Split(CChar(","))
                    For I As Integer = 0 To ArrayOfValues.Length - 1
                        ArrayOfValues(I) = ArrayOfValues(I).Trim
                    Next
                    ArrayOfValues = removeItem(ArrayOfValues, String.Empty)

                    If ArrayOfValues Is Nothing Then
                        _BrowserTabsContact.Clear()
                        Exit Sub
                    End If

                    '-> Enthaltene Dateien verarbeiten
                    ' In Array BrowserTabs ziehen
                    For I As Integer = 0 To ArrayOfValues.Length - 1
                        ' Each ID names a sub-path under the region path. For example, ID 5 gives
                        ' PrefPath & "/5", and that path must exist for the item to load.
                        TabItemFolder = PrefPath & "/" & ArrayOfValues(I)

                        '-> Existiert die Preference?
                        If Me.oPrefManager.PrefExist(TabItemFolder) = True Then
                            '-> BrowserTabItem initialisieren, id uebergeben und laden

                            oBrowserTabItem = New BrowserTabItem(oActApp, Me.oActOpt)
                            ' The ID comes from the stored list, not from getFreeID, so it matches
                            ' the sub-path just checked and stays the same across saves. A
                            ' non-numeric entry makes Integer.Parse throw, which ends the load
                            ' with the items added so far kept.
                            oBrowserTabItem.ID = Integer.Parse(ArrayOfValues(I))
                            'BrowserTab initilaisieren
                            oBrowserTabItem.ActRegion = ActRegion.Contact
                            'Prefer laden
                            oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)

                            '-> Ereignisse rausschmiessen
                            AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                            AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                            AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                            _BrowserTabsContact.Add(oBrowserTabItem)
                        Else
                            ' A listed ID without its sub-preference is skipped and reported. The
                            ' remaining IDs still load, so one broken entry does not empty the
                            ' region.
                            Me.ErrorManager.SetError("Pref """ & TabItemFolder & """ existiert nicht!")
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Saves every contact item's own preference and then the ID list in current list order,
        ''' through saveBrowserTabArray.
        ''' </summary>
        Public Sub saveBrowserTabsContact(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                saveBrowserTabArray(ResBrowserTab.constPrevPathBrowserTabContact, _BrowserTabsContact.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Rewrites only the contact ID list and leaves the items' own entries as they are. The
        ''' move handlers call it because only the order changed.
        ''' </summary>
        Public Sub saveJustArrayInfo_Contact(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(ResBrowserTab.constPrevPathBrowserTabContact, _BrowserTabsContact.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Swaps the sender with its predecessor. For [A,B,C] with sender C, i is 2; removing C
        ''' gives [A,B], and Insert at 1 gives [A,C,B]. A sender at index 0, or one not in the list,
        ''' changes nothing and saves nothing.
        ''' </summary>
        Private Sub BrowserTabMoveUp_Contact(ByVal sender As BrowserTabItem)
            Try
                'up in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsContact Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsContact.Count - 1
                            If sender Is _BrowserTabsContact.Item(i) AndAlso i > 0 Then
                                ' The Exit Sub right after the change is what makes it harmless to
                                ' change the list inside the For loop.
                                _BrowserTabsContact.Remove(sender)
                                _BrowserTabsContact.Insert(i - 1, sender)
                                ' Saved as GlobalPref regardless of the items' own GlobalPref
                                ' flags. Item data did not change, so only the ID order is
                                ' rewritten.
                                Me.saveJustArrayInfo_Contact(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Swaps the sender with its successor. For [A,B,C] with sender A, i is 0; removing A gives
        ''' [B,C], and Insert at 1 gives [B,A,C]. The last item stays where it is and nothing is
        ''' saved.
        ''' </summary>
        Private Sub BrowserTabMoveDown_Contact(ByVal sender As BrowserTabItem)
            Try
                'down in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsContact Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsContact.Count - 1
                            ' The test i < Count-1 uses the count before removal. The insert
                            ' position i+1 is therefore valid after removal, for example 1 in a
                            ' list reduced to two items.
                            If sender Is _BrowserTabsContact.Item(i) AndAlso i < _BrowserTabsContact.Count - 1 Then
                                _BrowserTabsContact.Remove(sender)
                                _BrowserTabsContact.Insert(i + 1, sender)
                                Me.saveJustArrayInfo_Contact(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub
#End Region

#Region "Group"
        '
        ' BrowserTabs Group
        '
        Private _BrowserTabsGroup As List(Of BrowserTabItem)
        ''' <summary>
        ''' BrowserTabItems der Region Group, werden geladen und gespeichert
        ''' </summary>
        ''' <param name="oBrowserTabItem"></param>
        ''' <remarks></remarks>
        Public Sub addBrowserTabGroup(ByVal oBrowserTabItem As BrowserTabItem)
            ' Group counterpart of addBrowserTabContact. IDs come from the group list alone, so
            ' the same number can appear in several regions, and each region's items live under
            ' that region's own path.
            Try
                Me.setValidName(oBrowserTabItem, _BrowserTabsGroup.ToArray)

                ' With an empty group list the new item gets ID 0. With IDs 0 and 2 it gets 1.
                oBrowserTabItem.ID = Me.getFreeID(ActRegion.Group)
                oBrowserTabItem.ActRegion = ActRegion.Group

                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                _BrowserTabsGroup.Add(oBrowserTabItem)
                If oBrowserTabItem.Enabled = True Then oBrowserTabItem.activate() Else oBrowserTabItem.deactivate()

                'Erst Tabpages entfernen, dann hinzufügen
                RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                'Sodom and Gomorrha: Gut aussehen
                CreateBrowserTabs(_BrowserTabsGroup.ToArray)

                'Erst Tabpages entfernen, dann hinzufügen
                Dim ActView As ActGlobal.ActView = getCurrentActView(oActApp)
                ' Placement waits for the group detail view. In any other view the pages exist but
                ' are only added to the layout when that view appears.
                If ActView = ActGlobal.ActView.GroupDetailView Then
                    AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same bounds rule as the contact getter. With three group items, 3 and -1 both return
        ''' Nothing.
        ''' </summary>
        Public Function getBrowserTabGroup(ByVal Index As Integer) As BrowserTabItem
            Try
                If Not (_BrowserTabsGroup Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsGroup.Count - 1 Then
                        Return _BrowserTabsGroup.Item(Index)
                    End If
                    Return Nothing
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The item is deactivated and its preference removed before RemoveAt. The group ID list in
        ''' preferences is left unchanged until a save method runs.
        ''' </summary>
        Public Sub removeBrowserTabGroup(ByVal Index As Integer)
            Try
                If Not (_BrowserTabsGroup Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsGroup.Count - 1 Then
                        _BrowserTabsGroup.Item(Index).deactivate()
                        _BrowserTabsGroup.Item(Index).removePref()
                        _BrowserTabsGroup.RemoveAt(Index)
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Cleanup of the item runs even if it is not in the group list. List membership is checked
        ''' by reference.
        ''' </summary>
        Public Sub removeBrowserTabGroup(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If Not (oBrowserTabItem Is Nothing) Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Not (_BrowserTabsGroup Is Nothing) Then
                        If _BrowserTabsGroup.Contains(oBrowserTabItem) Then
                            _BrowserTabsGroup.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same string format and steps as loadBrowserTabsContact, for the group path. Here an
        ''' inner Try sends failures such as a non-numeric ID to ErrorManager.SetError instead of a
        ''' message box, and the items added before the failure are kept.
        ''' </summary>
        Public Sub loadBrowserTabsGroup()
            Try
                Dim oValue As Act.Shared.Config.Value
                Dim oBrowserTabItem As BrowserTabItem
                Dim TabItemFolder As String

                '-> Pfad zum Preference Frame
                Dim PrefPath As String
                PrefPath = ResBrowserTab.constPrevPathBrowserTabGroup
                ' The outer Catch only sees failures that this inner block does not cover, such as
                ' an exception from ErrorManager.SetError itself.
                Try
                    '-> Pref mit ActFramework auslesen
                    _BrowserTabsGroup.Clear()

                    ' Read for the current user's ID. A missing preference returns Nothing and
                    ' leaves the list empty.
                    oValue = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                    'Ausgelesene Preference verarbeiten
                    If Not oValue Is Nothing Then
                        Dim ArrayPreference As String

                        ArrayPreference = CType(oValue.GetObjectValue, String)

                        If ArrayPreference Is Nothing Then
                            _BrowserTabsGroup.Clear()
                            Exit Sub
                        End If
                        If Not (ArrayPreference.StartsWith("!<array>") And ArrayPreference.EndsWith("</array>")) Then

                            Me._BrowserTabsGroup.Clear()
                            Exit Sub
                        End If
                        Dim ArrayValues As String = ArrayPreference.Substring(("!<array>").Length, ArrayPreference.Length - ("!<array>").Length - ("</array>").Length)

                        'Wenn ArrayValues leer ist -> Exit Sub
                        If ArrayValues.Trim = String.Empty Then
                            _BrowserTabsGroup.Clear()
                            Exit Sub
                        End If

                        '-> String von Komma getrennten Werten in Array transportieren
                        Dim ArrayOfValues As String() = ArrayValues.Split(CChar(","))

                        '-> Alle Elemente im Array trimmen
                        For I As Integer = 0 To ArrayOfValues.Length - 1
                            ArrayOfValues(I) = ArrayOfValues(I).Trim
                        Next
                        ArrayOfValues = removeItem(ArrayOfValues, String.Empty)
                        If ArrayOfValues Is Nothing Then
                            _BrowserTabsGroup.Clear()
                            Exit Sub
                        End If

                        '-> Enthaltene Dateien verarbeiten
                        ' In Array BrowserTabs ziehen
                        For I As Integer = 0 To ArrayOfValues.Length - 1
                            TabItemFolder = PrefPath & "/" & ArrayOfValues(I)

                            '-> Existiert die Preference?
                            If Me.oPrefManager.PrefExist(TabItemFolder) = True Then
                                '-> BrowserTabItem initialisieren, id uebergeben und laden

                                oBrowserTabItem = New BrowserTabItem(oActApp, Me.oActOpt)
                                ' The parsed ID must match the sub-path that PrefExist just
                                ' confirmed, because both come from the same list entry.
                                oBrowserTabItem.ID = Integer.Parse(ArrayOfValues(I))
                                'BrowserTab initilaisieren
                                oBrowserTabItem.ActRegion = ActRegion.Group
                                'Prefer laden
                                oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)

                                '-> Ereignisse rausschmiessen
                                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                                _BrowserTabsGroup.Add(oBrowserTabItem)
                            Else
                                Me.ErrorManager.SetError("Pref """ & TabItemFolder & """ existiert nicht!")
                            End If
                        Next

                    End If
                Catch ex As Exception
                    ' Recorded rather than shown, so a broken group configuration does not open a
                    ' dialog during activate.
                    Me.ErrorManager.SetError(ex.Message)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Saves the group items and their ID list under the group path.
        ''' </summary>
        Public Sub saveBrowserTabsGroup(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                saveBrowserTabArray(ResBrowserTab.constPrevPathBrowserTabGroup, _BrowserTabsGroup.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Rewrites only the group ID order. The move handlers use it after a swap.
        ''' </summary>
        Public Sub saveJustArrayInfo_Group(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(ResBrowserTab.constPrevPathBrowserTabGroup, _BrowserTabsGroup.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Swaps with the predecessor, as in the contact version, and saves the order as a global
        ''' ID list only if something moved.
        ''' </summary>
        Private Sub BrowserTabMoveUp_Group(ByVal sender As BrowserTabItem)
            Try
                'up in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsGroup Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsGroup.Count - 1
                            If sender Is _BrowserTabsGroup.Item(i) AndAlso i > 0 Then
                                _BrowserTabsGroup.Remove(sender)
                                _BrowserTabsGroup.Insert(i - 1, sender)
                                Me.saveJustArrayInfo_Group(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Swaps with the successor. The last group item and unknown senders cause no change and no
        ''' save.
        ''' </summary>
        Private Sub BrowserTabMoveDown_Group(ByVal sender As BrowserTabItem)
            Try
                'down in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsGroup Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsGroup.Count - 1
                            If sender Is _BrowserTabsGroup.Item(i) AndAlso i < _BrowserTabsGroup.Count - 1 Then
                                _BrowserTabsGroup.Remove(sender)
                                _BrowserTabsGroup.Insert(i + 1, sender)
                                Me.saveJustArrayInfo_Group(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

#End Region

#Region "Company"
        '
        ' BrowserTabs Company
        '
        Private _BrowserTabsCompany As List(Of BrowserTabItem)
        ''' <summary>
        ''' BrowserTabItems der Region Company, werden geladen und gespeichert
        ''' </summary>
        ''' <param name="oBrowserTabItem"></param>
        ''' <remarks></remarks>
        Public Sub addBrowserTabCompany(ByVal oBrowserTabItem As BrowserTabItem)
            ' Company counterpart of the add methods. The name must be unique only among company
            ' items, and the ID is the smallest number not used in the company list.
            Try
                Me.setValidName(oBrowserTabItem, _BrowserTabsCompany.ToArray)

                ' For example, company IDs 1 and 2 give 0, because the search starts at 0, not
                ' after the highest ID.
                oBrowserTabItem.ID = Me.getFreeID(ActRegion.Company)
                oBrowserTabItem.ActRegion = ActRegion.Company
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                _BrowserTabsCompany.Add(oBrowserTabItem)
                If oBrowserTabItem.Enabled = True Then oBrowserTabItem.activate() Else oBrowserTabItem.deactivate()

                'Erst Tabpages entfernen, dann hinzufügen
                RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                'Sodom and Gomorrha: Gut aussehen
                CreateBrowserTabs(_BrowserTabsCompany.ToArray)

                'Erst Tabpages entfernen, dann hinzufügen
                Dim ActView As ActGlobal.ActView = getCurrentActView(oActApp)
                If ActView = ActGlobal.ActView.CompanyDetailView Then
                    AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns Nothing for indexes outside 0 to Count-1 of the company list.
        ''' </summary>
        Public Function getBrowserTabCompany(ByVal Index As Integer) As BrowserTabItem
            Try
                If Not (_BrowserTabsCompany Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsCompany.Count - 1 Then
                        Return _BrowserTabsCompany.Item(Index)
                    End If
                    Return Nothing
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Deactivation and preference removal happen before RemoveAt, while the index still
        ''' addresses the item. Out-of-range indexes do nothing.
        ''' </summary>
        Public Sub removeBrowserTabCompany(ByVal Index As Integer)
            Try
                If Not (_BrowserTabsCompany Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsCompany.Count - 1 Then
                        _BrowserTabsCompany.Item(Index).deactivate()
                        _BrowserTabsCompany.Item(Index).removePref()
                        _BrowserTabsCompany.RemoveAt(Index)
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Removes by reference. The item is deactivated and its preference removed even if the
        ''' company list does not hold it.
        ''' </summary>
        Public Sub removeBrowserTabCompany(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If Not (oBrowserTabItem Is Nothing) Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Not (_BrowserTabsCompany Is Nothing) Then
                        If _BrowserTabsCompany.Contains(oBrowserTabItem) Then
                            _BrowserTabsCompany.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Company version of the loader, with the same marker parsing and per-ID existence check.
        ''' Inner failures go to ErrorManager, and items parsed before the failure stay in the list.
        ''' </summary>
        Public Sub loadBrowserTabsCompany()
            Try
                Dim oValue As Act.Shared.Config.Value
                Dim oBrowserTabItem As BrowserTabItem
                Dim TabItemFolder As String

                '-> Pfad zum Preference Frame
                Dim PrefPath As String
                PrefPath = ResBrowserTab.constPrevPathBrowserTabCompany
                Try
                    '-> Pref mit ActFramework auslesen
                    _BrowserTabsCompany.Clear()

                    oValue = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                    'Ausgelesene Preference verarbeiten
                    If Not oValue Is Nothing Then
                        Dim ArrayPreference As String

                        ArrayPreference = CType(oValue.GetObjectValue, String)

                        If ArrayPreference Is Nothing Then
                            _BrowserTabsCompany.Clear()
                            Exit Sub
                        End If
                        If Not (ArrayPreference.StartsWith("!<array>") And ArrayPreference.EndsWith("</array>")) Then

                            Me._BrowserTabsCompany.Clear()
                            Exit Sub
                        End If

                        Dim ArrayValues As String = ArrayPreference.Substring(("!<array>").Length, ArrayPreference.Length - ("!<array>").Length - ("</array>").Length)
                        'Wenn ArrayValues leer ist -> Exit Sub
                        If ArrayValues.Trim = String.Empty Then
                            _BrowserTabsCompany.Clear()
                            Exit Sub
                        End If

                        '-> String von Komma getrennten Werten in Array transportieren
                        Dim ArrayOfValues As String() = ArrayValues.Split(CChar(","))

                        '-> Alle Elemente im Array trimmen
                        For I As Integer = 0 To ArrayOfValues.Length - 1
                            ArrayOfValues(I) = ArrayOfValues(I).Trim
                        Next
                        ArrayOfValues = removeItem(ArrayOfValues, String.Empty)
                        If ArrayOfValues Is Nothing Then
                            _BrowserTabsCompany.Clear()
                            Exit Sub
                        End If

                        '-> Enthaltene Dateien verarbeiten
                        ' In Array BrowserTabs ziehen
                        For I As Integer = 0 To ArrayOfValues.Length - 1
                            TabItemFolder = PrefPath & "/" & ArrayOfValues(I)

                            '-> Existiert die Preference?
                            If Me.oPrefManager.PrefExist(TabItemFolder) = True Then
                                '-> BrowserTabItem initialisieren, id uebergeben und laden

                                oBrowserTabItem = New BrowserTabItem(oActApp, Me.oActOpt)
                                oBrowserTabItem.ID = Integer.Parse(ArrayOfValues(I))
                                'BrowserTab initilaisieren
                                oBrowserTabItem.ActRegion = ActRegion.Company
                                'Prefer laden
                                oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)

                                '-> Ereignisse rausschmiessen
                                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                                _BrowserTabsCompany.Add(oBrowserTabItem)
                            Else
                                Me.ErrorManager.SetError("Pref """ & TabItemFolder & """ existiert nicht!")
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' Records the message only, so activate continues with the other regions.
                    Me.ErrorManager.SetError(ex.Message)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes every company item and then the company ID list, honouring each item's GlobalPref
        ''' flag.
        ''' </summary>
        Public Sub saveBrowserTabsCompany(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                saveBrowserTabArray(ResBrowserTab.constPrevPathBrowserTabCompany, _BrowserTabsCompany.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes only the company ID list in current order.
        ''' </summary>
        Public Sub saveJustArrayInfo_Company(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(ResBrowserTab.constPrevPathBrowserTabCompany, _BrowserTabsCompany.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Moves the sender one place toward the front and saves the order. The first item stays
        ''' first.
        ''' </summary>
        Private Sub BrowserTabMoveUp_Company(ByVal sender As BrowserTabItem)
            Try
                'up in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsCompany Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsCompany.Count - 1
                            If sender Is _BrowserTabsCompany.Item(i) AndAlso i > 0 Then
                                _BrowserTabsCompany.Remove(sender)
                                _BrowserTabsCompany.Insert(i - 1, sender)
                                Me.saveJustArrayInfo_Company(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Moves the sender one place toward the end and saves the order. The last item stays last.
        ''' </summary>
        Private Sub BrowserTabMoveDown_Company(ByVal sender As BrowserTabItem)
            Try
                'down in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsCompany Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsCompany.Count - 1
                            If sender Is _BrowserTabsCompany.Item(i) AndAlso i < _BrowserTabsCompany.Count - 1 Then
                                _BrowserTabsCompany.Remove(sender)
                                _BrowserTabsCompany.Insert(i + 1, sender)
                                Me.saveJustArrayInfo_Company(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

#End Region

#Region "Opportunity"
        '
        ' BrowserTabs Opportunity
        '
        Private _BrowserTabsOpportunity As List(Of BrowserTabItem)
        ''' <summary>
        ''' BrowserTabItems der Region Opportunity, werden geladen und gespeichert
        ''' </summary>
        ''' <param name="oBrowserTabItem"></param>
        ''' <remarks></remarks>
        Public Sub addBrowserTabOpportunity(ByVal oBrowserTabItem As BrowserTabItem)
            ' Opportunity version of the add sequence. Pages are placed only if the opportunity
            ' detail view is showing. With an empty list the item gets ID 0 and keeps its name if
            ' no other opportunity item uses it.
            Try
                Me.setValidName(oBrowserTabItem, _BrowserTabsOpportunity.ToArray)

                ' getFreeID runs before the append, so the item's own incoming ID does not take
                ' part in the search.
                oBrowserTabItem.ID = Me.getFreeID(ActRegion.Opportunity)
                oBrowserTabItem.ActRegion = ActRegion.Opportunity
                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                _BrowserTabsOpportunity.Add(oBrowserTabItem)
                If oBrowserTabItem.Enabled = True Then oBrowserTabItem.activate() Else oBrowserTabItem.deactivate()

                'Erst Tabpages entfernen, dann hinzufügen
                RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                'Sodom and Gomorrha: Gut aussehen
                CreateBrowserTabs(_BrowserTabsOpportunity.ToArray)

                'Erst Tabpages entfernen, dann hinzufügen
                Dim ActView As ActGlobal.ActView = getCurrentActView(oActApp)
                If ActView = ActGlobal.ActView.OpportunityDetailView Then
                    AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns Nothing for indexes outside 0 to Count-1 of the opportunity list.
        ''' </summary>
        Public Function getBrowserTabOpportunity(ByVal Index As Integer) As BrowserTabItem
            Try
                If Not (_BrowserTabsOpportunity Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsOpportunity.Count - 1 Then
                        Return _BrowserTabsOpportunity.Item(Index)
                    End If
                    Return Nothing
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The opportunity item is deactivated and its preference entry removed before it leaves
        ''' the list. Out-of-range indexes are ignored.
        ''' </summary>
        Public Sub removeBrowserTabOpportunity(ByVal Index As Integer)
            Try
                If Not (_BrowserTabsOpportunity Is Nothing) Then
                    If Index >= 0 And Index <= _BrowserTabsOpportunity.Count - 1 Then
                        _BrowserTabsOpportunity.Item(Index).deactivate()
                        _BrowserTabsOpportunity.Item(Index).removePref()
                        _BrowserTabsOpportunity.RemoveAt(Index)
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Cleans up the item even if it is not in the opportunity list. Only the List.Remove step
        ''' depends on membership.
        ''' </summary>
        Public Sub removeBrowserTabOpportunity(ByRef oBrowserTabItem As BrowserTabItem)
            Try
                If Not (oBrowserTabItem Is Nothing) Then
                    oBrowserTabItem.deactivate()
                    oBrowserTabItem.removePref()
                    If Not (_BrowserTabsOpportunity Is Nothing) Then
                        If _BrowserTabsOpportunity.Contains(oBrowserTabItem) Then
                            _BrowserTabsOpportunity.Remove(oBrowserTabItem)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Opportunity version of the loader. It reads the same marker format from the opportunity
        ''' path and rebuilds the list in stored order.
        ''' </summary>
        Public Sub loadBrowserTabsOpportunity()
            Try
                Dim oValue As Act.Shared.Config.Value
                Dim oBrowserTabItem As BrowserTabItem
                Dim TabItemFolder As String

                '-> Pfad zum Preference Frame
                Dim PrefPath As String
                PrefPath = ResBrowserTab.constPrevPathBrowserTabOpportunity
                Try
                    '-> Pref mit ActFramework auslesen
                    _BrowserTabsOpportunity.Clear()

                    oValue = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(PrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                    'Ausgelesene Preference verarbeiten
                    If Not oValue Is Nothing Then
                        Dim ArrayPreference As String

                        ArrayPreference = CType(oValue.GetObjectValue, String)

                        If ArrayPreference Is Nothing Then
                            _BrowserTabsOpportunity.Clear()
                            Exit Sub
                        End If
                        If Not (ArrayPreference.StartsWith("!<array>") And ArrayPreference.EndsWith("</array>")) Then

                            Me._BrowserTabsOpportunity.Clear()
                            Exit Sub
                        End If

                        Dim ArrayValues As String = ArrayPreference.Substring(("!<array>").Length, ArrayPreference.Length - ("!<array>").Length - ("</array>").Length)
                        'Wenn ArrayValues leer ist -> Exit Sub
                        If ArrayValues.Trim = String.Empty Then
                            _BrowserTabsOpportunity.Clear()
                            Exit Sub
                        End If

                        '-> String von Komma getrennten Werten in Array transportieren
                        Dim ArrayOfValues As String() = ArrayValues.Split(CChar(","))

                        '-> Alle Elemente im Array trimmen
                        For I As Integer = 0 To ArrayOfValues.Length - 1
                            ArrayOfValues(I) = ArrayOfValues(I).Trim
                        Next
                        ArrayOfValues = removeItem(ArrayOfValues, String.Empty)
                        If ArrayOfValues Is Nothing Then
                            _BrowserTabsOpportunity.Clear()
                            Exit Sub
                        End If

                        '-> Enthaltene Dateien verarbeiten
                        ' In Array BrowserTabs ziehen
                        For I As Integer = 0 To ArrayOfValues.Length - 1
                            TabItemFolder = PrefPath & "/" & ArrayOfValues(I)

                            '-> Existiert die Preference?
                            If Me.oPrefManager.PrefExist(TabItemFolder) = True Then
                                '-> BrowserTabItem initialisieren, id uebergeben und laden

                                oBrowserTabItem = New BrowserTabItem(oActApp, Me.oActOpt)
                                oBrowserTabItem.ID = Integer.Parse(ArrayOfValues(I))
                                'BrowserTab initilaisieren
                                oBrowserTabItem.ActRegion = ActRegion.Opportunity
                                'Prefer laden
                                oBrowserTabItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)

                                '-> Ereignisse rausschmiessen
                                AddHandler oBrowserTabItem.SettingsChanged, AddressOf SettingsChanged
                                AddHandler oBrowserTabItem.WantToMoveUp, AddressOf BrowserTabMoveUp
                                AddHandler oBrowserTabItem.WantToMoveDown, AddressOf BrowserTabMoveDown
                                _BrowserTabsOpportunity.Add(oBrowserTabItem)
                            Else
                                Me.ErrorManager.SetError("Pref """ & TabItemFolder & """ existiert nicht!")
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ' Any failure inside the block is recorded, and the opportunity list keeps
                    ' whatever was added before it.
                    Me.ErrorManager.SetError(ex.Message)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes every opportunity item and then the opportunity ID list.
        ''' </summary>
        Public Sub saveBrowserTabsOpportunity(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                saveBrowserTabArray(ResBrowserTab.constPrevPathBrowserTabOpportunity, _BrowserTabsOpportunity.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes only the opportunity ID order.
        ''' </summary>
        Public Sub saveJustArrayInfo_Opportunity(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Me.saveJustArrayInfo(ResBrowserTab.constPrevPathBrowserTabOpportunity, _BrowserTabsOpportunity.ToArray, PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Swaps the sender with its predecessor and saves the order. For [A,B] with sender B the
        ''' result is [B,A].
        ''' </summary>
        Private Sub BrowserTabMoveUp_Opportunity(ByVal sender As BrowserTabItem)
            Try
                'up in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsOpportunity Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsOpportunity.Count - 1
                            If sender Is _BrowserTabsOpportunity.Item(i) AndAlso i > 0 Then
                                _BrowserTabsOpportunity.Remove(sender)
                                _BrowserTabsOpportunity.Insert(i - 1, sender)
                                Me.saveJustArrayInfo_Opportunity(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Swaps the sender with its successor and saves the order. For [A,B] with sender A the
        ''' result is [B,A].
        ''' </summary>
        Private Sub BrowserTabMoveDown_Opportunity(ByVal sender As BrowserTabItem)
            Try
                'down in List
                If Not (sender Is Nothing) Then
                    If Not (_BrowserTabsOpportunity Is Nothing) Then
                        For i As Integer = 0 To _BrowserTabsOpportunity.Count - 1
                            If sender Is _BrowserTabsOpportunity.Item(i) AndAlso i < _BrowserTabsOpportunity.Count - 1 Then
                                _BrowserTabsOpportunity.Remove(sender)
                                _BrowserTabsOpportunity.Insert(i + 1, sender)
                                Me.saveJustArrayInfo_Opportunity(PrefOptionAttribute.PrefType.GlobalPref)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

#End Region

#Region "Allgemeine Funktionen für alle Regionen"

        ''' <summary>
        ''' Picks the list for the region and delegates to the array overload. A region other than
        ''' the four leaves ID at 0. On an exception the function leaves through the Catch without a
        ''' Return and yields 0, the Integer default.
        ''' </summary>
        Public Function getFreeID(ByVal oActRegion As ActGlobal.ActRegion) As Integer
            Try
                Dim ID As Integer = 0
                Select Case oActRegion
                    Case ActRegion.Contact
                        ID = getFreeID(_BrowserTabsContact.ToArray)
                    Case ActRegion.Group
                        ID = getFreeID(_BrowserTabsGroup.ToArray)
                    Case ActRegion.Company
                        ID = getFreeID(_BrowserTabsCompany.ToArray)
                    Case ActRegion.Opportunity
                        ID = getFreeID(_BrowserTabsOpportunity.ToArray)
                End Select
                ' For example, contact IDs 0, 1 and 3 return 2.
                Return ID
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Function

        ''' <summary>
        ''' Finds the smallest non-negative ID not used in the array by testing 0, 1, 2 and so on in
        ''' turn. With n items at most n values are taken, so a free value always lies in 0 to n.
        ''' For example, IDs 0, 1 and 3 give 2; IDs 2, 0 and 1 give 3; an empty or Nothing array
        ''' gives 0.
        ''' </summary>
        Private Function getFreeID(ByVal oBrowserTabArray() As BrowserTabItem) As Integer
            Try
                Dim ID As Integer = 0
                Dim bFoundID As Boolean
                If Not (oBrowserTabArray Is Nothing) Then
                    ' The bound ID <= Length is never the reason the loop ends, because at most
                    ' Length candidates can be taken. The Exit While on the first free value
                    ' always ends it.
                    While ID <= oBrowserTabArray.Length

                        bFoundID = False
                        For I As Integer = 0 To oBrowserTabArray.Length - 1
                            If ID = oBrowserTabArray(I).ID Then
                                'Gefunden !
                                bFoundID = True
                                Exit For
                            End If
                        Next
                        'Nicht vergeben? Dann ist die ID frei
                        If bFoundID = False Then Exit While
                        ID = ID + 1
                    End While
                End If
                Return ID

            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Function

        ''' <summary>
        ''' Adds four ListView groups, each headed by the module name plus the region's view name,
        ''' and one row per item under its group. Rows and groups are appended, not replaced, so a
        ''' second call on the same ListView adds them again.
        ''' </summary>
        Public Sub fillConfigListView(ByVal oListView As ListView)
            Try
                If Not (oListView Is Nothing) Then
                    Dim oListViewGroup As ListViewGroup
                    ' The group key such as GroupBrowserTab_Contact identifies the group. The
                    ' header text follows the format "{0} ({1})", for example module name followed
                    ' by the region name in brackets.
                    oListViewGroup = New ListViewGroup("GroupBrowserTab_Contact", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), getRegionViewName(ActRegion.Contact)))
                    oListView.Groups.Add(oListViewGroup)
                    fillListViewWithArray(oListView, _BrowserTabsContact.ToArray, oListViewGroup)

                    oListViewGroup = New ListViewGroup("GroupBrowserTab_Group", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), getRegionViewName(ActRegion.Group)))
                    oListView.Groups.Add(oListViewGroup)
                    fillListViewWithArray(oListView, _BrowserTabsGroup.ToArray, oListViewGroup)

                    oListViewGroup = New ListViewGroup("GroupBrowserTab_Company", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), getRegionViewName(ActRegion.Company)))
                    oListView.Groups.Add(oListViewGroup)
                    fillListViewWithArray(oListView, _BrowserTabsCompany.ToArray, oListViewGroup)

                    oListViewGroup = New ListViewGroup("GroupBrowserTab_Opportunity", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), getRegionViewName(ActRegion.Opportunity)))
                    oListView.Groups.Add(oListViewGroup)
                    fillListViewWithArray(oListView, _BrowserTabsOpportunity.ToArray, oListViewGroup)

                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Null entries are skipped, and each row is put into the group passed in, which keeps the
        ''' four regions apart in the list.
        ''' </summary>
        Private Sub fillListViewWithArray(ByVal oListView As ListView, ByVal oBrowserTabArray() As BrowserTabItem, ByVal oListViewGroup As ListViewGroup)
            Try
                If Not (oListView Is Nothing) AndAlso Not (oBrowserTabArray Is Nothing) Then
                    Dim oListViewItem As ListViewItem
                    For i As Integer = 0 To oBrowserTabArray.Length - 1
                        If Not (oBrowserTabArray(i) Is Nothing) Then
                            oListViewItem = createListViewItem(oBrowserTabArray(i), oListViewGroup)
                            oListView.Items.Add(oListViewItem)
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds one row. Tag holds the BrowserTabItem itself, so code reading a row can reach the
        ''' item directly, and Checked mirrors Enabled. Sub-items are positional: module name,
        ''' region name, an empty version cell, the module name again, then the description.
        ''' </summary>
        Private Function createListViewItem(ByVal oBrowserTabItem As BrowserTabItem, ByVal oListViewGroup As ListViewGroup) As ListViewItem
            Try
                Dim ImageIndex As Integer = 6 'BrowserTab.ico

                Dim oListViewItem As New ListViewItem
                ' A Nothing item yields an empty row, not Nothing. fillListViewWithArray never
                ' passes Nothing anyway.
                If Not (oBrowserTabItem Is Nothing) Then
                    'Tag beinhaltet das BrowserTabItem
                    oListViewItem.Tag = oBrowserTabItem
                    ' Checked reflects the Enabled flag when the row is built. Later checkbox
                    ' changes do not flow back through this method.
                    oListViewItem.Checked = oBrowserTabItem.Enabled

                    oListViewItem.Group = oListViewGroup
                    oListViewItem.Text = oBrowserTabItem.Name
                    'Modulename
                    oListViewItem.SubItems.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab))
                    'BrowserTabRegion (Kontakt, Gruppe, ...)
                    oListViewItem.SubItems.Add(getRegionViewName(oBrowserTabItem.ActRegion))
                    'Versionszahl
                    oListViewItem.SubItems.Add(String.Empty)
                    'Modulename
                    oListViewItem.SubItems.Add(MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab))
                    oListViewItem.SubItems.Add(oBrowserTabItem.Description)

                    oListViewItem.ToolTipText = oBrowserTabItem.Name & vbNewLine & _
                                                MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab) & vbNewLine & _
                                                getRegionViewName(oBrowserTabItem.ActRegion) & vbNewLine & _
                                                oBrowserTabItem.Description


                    ' Bold marks items stored as global preferences, and regular marks local ones.
                    ' The new Font is built from the row's current font, so only the style
                    ' changes.
                    If oBrowserTabItem.GlobalPref = False Then
                        'bei lokalen Prefs -> runterstufen
                        oListViewItem.Font = New System.Drawing.Font(oListViewItem.Font, FontStyle.Regular)
                    Else
                        'bei globalen Prefs -> hochstufen
                        oListViewItem.Font = New System.Drawing.Font(oListViewItem.Font, FontStyle.Bold)
                    End If
                    ' The index refers to the image list of the ListView the caller supplies.
                    oListViewItem.ImageIndex = ImageIndex
                End If

                Return oListViewItem
            Catch ex As Exception
                ErrorMsgBox(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Saves the regions one after another. Each save method has its own Catch, so a failure in
        ''' one region does not stop the others.
        ''' </summary>
        Public Sub saveAllBrowserTabs(ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                saveBrowserTabsContact(PrefType)
                saveBrowserTabsGroup(PrefType)
                saveBrowserTabsCompany(PrefType)
                saveBrowserTabsOpportunity(PrefType)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes each item's own preference, then the region's ID list in list order. Items with
        ''' IDs 3, 0 and 5 give "!&lt;array&gt;3,0,5&lt;/array&gt;". An empty array gives
        ''' "!&lt;array&gt;&lt;/array&gt;", which the loaders read as no tabs.
        ''' </summary>
        Private Sub saveBrowserTabArray(ByVal PrefPath As String, ByVal oBrowserTabArray() As BrowserTabItem, ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Select Case PrefType
                    ' Only a global save clears the region path first. Every item in the current
                    ' list is then written back below, followed by the ID list.
                    Case PrefOptionAttribute.PrefType.GlobalPref
                        '-> Alle unterverzeichnisse loeschen
                        oPrefManager.PrefRemove(PrefPath, True)
                End Select

                Dim ArrayInfo As String

                ' Each ID is appended with a trailing comma. The TrimEnd after the loop drops the
                ' last comma, and on an empty list there is none to drop.
                ArrayInfo = "!<array>"
                If Not (oBrowserTabArray Is Nothing) Then
                    For I As Integer = 0 To oBrowserTabArray.Length - 1
                        'In ArrayInfo alle Subverzeichnisse mit Komma aufzulisten
                        ArrayInfo = ArrayInfo & oBrowserTabArray(I).ID.ToString & ","
                        'Hier nur SyncType.ALL_DATA für alle Daten speichern, sonst wird z.B. die ID bei globalen Prefs nicht gespeichert
                        If oBrowserTabArray(I).GlobalPref = False Then oBrowserTabArray(I).savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA) _
                                                                Else oBrowserTabArray(I).savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.ALL_DATA)
                    Next
                End If

                '-> ArrayInfo speichern
                ArrayInfo = ArrayInfo.TrimEnd(CChar(","))
                ArrayInfo = ArrayInfo & "</array>"

                ' The warning only informs; the write below is still attempted. For scale, 1,000
                ' items with IDs 0 to 999 give 3,905 characters: 2,890 digits, 999 commas and 16
                ' marker characters.
                If ArrayInfo.Length > 5000 Then
                    MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
                End If

                Try
                    ' Written for the current user with the caller's PrefType. A failure here
                    ' shows the full exception text and does not reach the outer Catch.
                    oPrefManager.PrefSetStringValue(PrefPath, ArrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the same ID-list string as saveBrowserTabArray but saves no item. PrefRemove gets
        ''' False here, where saveBrowserTabArray passes True. The item entries are not rewritten,
        ''' and the loaders check them with PrefExist, so they have to stay in place.
        ''' </summary>
        Private Sub saveJustArrayInfo(ByVal PrefPath As String, ByVal oBrowserTabArray() As BrowserTabItem, ByVal PrefType As PrefOptionAttribute.PrefType)
            Try
                Select Case PrefType
                    ' Only the GlobalPref case removes anything first. Other pref types overwrite
                    ' the ID-list string directly.
                    Case PrefOptionAttribute.PrefType.GlobalPref
                        '-> Alle unterverzeichnisse loeschen
                        oPrefManager.PrefRemove(PrefPath, False)
                End Select

                Dim ArrayInfo As String

                ArrayInfo = "!<array>"
                If Not (oBrowserTabArray Is Nothing) Then
                    For I As Integer = 0 To oBrowserTabArray.Length - 1
                        'In ArrayInfo alle Subverzeichnisse mit Komma aufzulisten
                        ArrayInfo = ArrayInfo & oBrowserTabArray(I).ID.ToString & ","
                    Next
                End If

                '-> ArrayInfo speichern
                ArrayInfo = ArrayInfo.TrimEnd(CChar(","))
                ArrayInfo = ArrayInfo & "</array>"

                If ArrayInfo.Length > 5000 Then
                    MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
                End If
                Try
                    oPrefManager.PrefSetStringValue(PrefPath, ArrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

#End Region

#Region "Alle Regionen: Aktivierung und Deaktivierung aller BrowserTabs"
        ''' <summary>
        ''' Applies each item's Enabled flag to its active state in all four regions. It neither
        ''' creates pages nor touches the layout.
        ''' </summary>
        Public Sub activateAllBrowserTabs()
            Try
                activateBrowserTabs(_BrowserTabsContact.ToArray)
                activateBrowserTabs(_BrowserTabsGroup.ToArray)
                activateBrowserTabs(_BrowserTabsCompany.ToArray)
                activateBrowserTabs(_BrowserTabsOpportunity.ToArray)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Enabled decides between activate and deactivate for every entry, so a disabled item is
        ''' deactivated, not left as it was.
        ''' </summary>
        Private Sub activateBrowserTabs(ByVal oBrowserTabArray() As BrowserTabItem)
            Try
                If Not (oBrowserTabArray Is Nothing) Then
                    For i As Integer = 0 To oBrowserTabArray.Length - 1
                        If oBrowserTabArray(i).Enabled = True Then
                            oBrowserTabArray(i).activate()
                        Else
                            oBrowserTabArray(i).deactivate()
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Each list is emptied right after its items are deactivated. The empty lists leave the
        ''' timer refreshes and view handlers with nothing to walk until activate reloads them.
        ''' </summary>
        Public Sub deactivateAllBrowserTabs()
            Try
                deactivateBrowserTabs(_BrowserTabsContact.ToArray)
                ' After clearing, the items are still referenced only by the array copy passed
                ' above and by whoever else holds them. Their event handlers remain attached.
                _BrowserTabsContact.Clear()

                deactivateBrowserTabs(_BrowserTabsGroup.ToArray)
                _BrowserTabsGroup.Clear()

                deactivateBrowserTabs(_BrowserTabsCompany.ToArray)
                _BrowserTabsCompany.Clear()

                deactivateBrowserTabs(_BrowserTabsOpportunity.ToArray)
                _BrowserTabsOpportunity.Clear()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        Private Sub deactivateBrowserTabs(ByVal oBrowserTabArray() As BrowserTabItem)
            Try
                If Not (oBrowserTabArray Is Nothing) Then
                    For i As Integer = 0 To oBrowserTabArray.Length - 1
                        oBrowserTabArray(i).deactivate()
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub
#End Region

#Region "Tabpages"
        ''' <summary>
        ''' Asks each item to put its page into the layout that is showing. It is called for one
        ''' region at a time, always the region whose detail view is current. Null entries are
        ''' skipped.
        ''' </summary>
        Private Sub AddBrowserTabsToLayout(ByRef TabPages() As BrowserTabItem)
            Try
                If Not (TabPages Is Nothing) Then
                    For i As Integer = 0 To TabPages.Length - 1
                        If Not (TabPages(i) Is Nothing) Then
                            TabPages(i).addTabPageToLayout()
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Creates pages for enabled items and removes them for disabled ones. After a settings
        ''' change this both adds newly enabled pages and drops switched-off ones.
        ''' </summary>
        Private Sub CreateBrowserTabs(ByRef TabPages() As BrowserTabItem)
            Try
                If Not (TabPages Is Nothing) Then
                    For i As Integer = 0 To TabPages.Length - 1
                        If Not (TabPages(i) Is Nothing) Then
                            If TabPages(i).Enabled = True Then
                                TabPages(i).createTabPage()
                            Else
                                TabPages(i).removeTabPage()
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the page of every item, enabled or not. In the add methods and SettingsChanged,
        ''' CreateBrowserTabs follows to rebuild the region. In the rollback paths it is the last
        ''' step.
        ''' </summary>
        Private Sub RemoveBrowserTabs(ByRef TabPages() As BrowserTabItem)
            Try
                If Not (TabPages Is Nothing) Then
                    For i As Integer = 0 To TabPages.Length - 1
                        If Not (TabPages(i) Is Nothing) Then
                            TabPages(i).removeTabPage()
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Passes mustRefresh unchanged to every item. The timer handlers are the callers shown
        ''' here, and they pass False.
        ''' </summary>
        Private Sub RefreshBrowserTabs(ByRef TabPages() As BrowserTabItem, ByVal mustRefresh As Boolean)
            Try
                If Not (TabPages Is Nothing) Then
                    For i As Integer = 0 To TabPages.Length - 1
                        'Beim Aktualisieren ohne den Parameter die Seite aufrufen, sonst immer refresh
                        If Not (TabPages(i) Is Nothing) Then
                            TabPages(i).refreshTabPage(mustRefresh)
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub
#End Region

#End Region

#Region "Ereignisse"
        ''' <summary>
        ''' Ereignis, wird bei Aktualisierung des BrowserTabItems ausgelöst
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <remarks></remarks>
        Private Sub SettingsChanged(ByVal sender As BrowserTabItem)
            ' Rebuilds the sender's region in a fixed order: item states from Enabled, then all
            ' pages removed and recreated, then placement. Placement follows the current view, not
            ' the sender's region, so editing a contact item while the group detail view shows
            ' re-adds the group pages. Senders whose ActRegion is none of the four are ignored.
            Try
                If Not (sender Is Nothing) Then
                    Dim ActView As ActGlobal.ActView
                    Select Case sender.ActRegion
                        Case ActRegion.Contact
                            'Erst Activate, dann Create/Remove/_oStartUrl ist gesetzt
                            activateBrowserTabs(_BrowserTabsContact.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                            'Sodom and Gomorrha: TabPages löschen, erzeugen und ... gut aussehen
                            CreateBrowserTabs(_BrowserTabsContact.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            ActView = getCurrentActView(oActApp)
                            ' List views and other views fall through without placement. The
                            ' rebuilt pages are placed on the next view change into a detail view.
                            Select Case ActView
                                Case ActGlobal.ActView.ContactDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                                Case ActGlobal.ActView.GroupDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                                Case ActGlobal.ActView.CompanyDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                                Case ActGlobal.ActView.OpportunityDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                                Case ActGlobal.ActView.ContactListView
                                Case ActGlobal.ActView.GroupListView
                                Case ActGlobal.ActView.CompanyListView
                                Case Else
                            End Select
                        Case ActRegion.Group
                            'Erst Activate, dann Create/Remove/_oStartUrl ist gesetzt
                            activateBrowserTabs(_BrowserTabsGroup.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                            'Sodom and Gomorrha: Gut aussehen
                            CreateBrowserTabs(_BrowserTabsGroup.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            ActView = getCurrentActView(oActApp)
                            Select Case ActView
                                Case ActGlobal.ActView.ContactDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                                Case ActGlobal.ActView.GroupDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                                Case ActGlobal.ActView.CompanyDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                                Case ActGlobal.ActView.OpportunityDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                                Case ActGlobal.ActView.ContactListView
                                Case ActGlobal.ActView.GroupListView
                                Case ActGlobal.ActView.CompanyListView
                                Case Else
                            End Select
                        Case ActRegion.Company
                            'Erst Activate, dann Create/Remove/_oStartUrl ist gesetzt
                            activateBrowserTabs(_BrowserTabsCompany.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                            'Sodom and Gomorrha: Gut aussehen
                            CreateBrowserTabs(_BrowserTabsCompany.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            ActView = getCurrentActView(oActApp)
                            Select Case ActView
                                Case ActGlobal.ActView.ContactDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                                Case ActGlobal.ActView.GroupDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                                Case ActGlobal.ActView.CompanyDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                                Case ActGlobal.ActView.OpportunityDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                                Case ActGlobal.ActView.ContactListView
                                Case ActGlobal.ActView.GroupListView
                                Case ActGlobal.ActView.CompanyListView
                                Case Else
                            End Select
                        Case ActRegion.Opportunity
                            'Erst Activate, dann Create/Remove/_oStartUrl ist gesetzt
                            activateBrowserTabs(_BrowserTabsOpportunity.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                            'Sodom and Gomorrha: Gut aussehen
                            CreateBrowserTabs(_BrowserTabsOpportunity.ToArray)

                            'Erst Tabpages entfernen, dann hinzufügen
                            ActView = getCurrentActView(oActApp)
                            Select Case ActView
                                Case ActGlobal.ActView.ContactDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                                Case ActGlobal.ActView.GroupDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                                Case ActGlobal.ActView.CompanyDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                                Case ActGlobal.ActView.OpportunityDetailView
                                    AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                                Case Else
                            End Select
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' All items share this handler, so the request is routed by the sender's ActRegion. The
        ''' region method then finds the sender in its list by reference.
        ''' </summary>
        Private Sub BrowserTabMoveUp(ByVal sender As BrowserTabItem)
            Try
                If Not (sender Is Nothing) Then
                    Select Case sender.ActRegion
                        Case ActRegion.Contact
                            BrowserTabMoveUp_Contact(sender)
                        Case ActRegion.Group
                            BrowserTabMoveUp_Group(sender)
                        Case ActRegion.Company
                            BrowserTabMoveUp_Company(sender)
                        Case ActRegion.Opportunity
                            BrowserTabMoveUp_Opportunity(sender)
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Routes a move-down request like BrowserTabMoveUp does. Regions other than the four are
        ''' ignored.
        ''' </summary>
        Private Sub BrowserTabMoveDown(ByVal sender As BrowserTabItem)
            Try
                If Not (sender Is Nothing) Then
                    Select Case sender.ActRegion
                        Case ActRegion.Contact
                            BrowserTabMoveDown_Contact(sender)
                        Case ActRegion.Group
                            BrowserTabMoveDown_Group(sender)
                        Case ActRegion.Company
                            BrowserTabMoveDown_Company(sender)
                        Case ActRegion.Opportunity
                            BrowserTabMoveDown_Opportunity(sender)
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Sets VisibleEventEnabled on every item of one region. LayoutLoading turns it off and
        ''' LayoutLoaded turns it back on, so for an active plugin it is off while that region's
        ''' detail layout loads. Any other region value returns without changes.
        ''' </summary>
        Private Sub setBrowserTabVisibleChangedEvent(ByVal region As ActGlobal.ActRegion, ByVal enable As Boolean)
            Dim browserTabArray As List(Of BrowserTabItem)
            Select Case region
                Case ActRegion.Contact
                    browserTabArray = _BrowserTabsContact
                Case ActRegion.Group
                    browserTabArray = _BrowserTabsGroup
                Case ActRegion.Company
                    browserTabArray = _BrowserTabsCompany
                Case ActRegion.Opportunity
                    browserTabArray = _BrowserTabsOpportunity
                Case Else
                    Return
            End Select
            ' The list field itself is used, not a copy, so the flag reaches the live items.
            If Not browserTabArray Is Nothing Then
                For index As Integer = 0 To browserTabArray.Count - 1
                    If Not browserTabArray(index) Is Nothing Then
                        browserTabArray(index).VisibleEventEnabled = enable
                    End If
                Next
            End If
        End Sub

#Region "Application"
        ''' <summary>
        ''' Reagiert auf wechselnde Views -> Befehlsleiste
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks>Ereignis, neue AktView</remarks>
        Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentViewChanged
            ' When active, places the pages of the detail view just shown. They were already
            ' created by activate or a later rebuild, so only placement is needed. Leaving a
            ' detail view does nothing here.
            Try
                If _bActivated = True Then
                    Dim ActView As ActGlobal.ActView
                    ActView = getCurrentActView(oActApp)
                    Select Case ActView
                        Case ActGlobal.ActView.ContactDetailView
                            AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                        Case ActGlobal.ActView.GroupDetailView
                            AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                        Case ActGlobal.ActView.CompanyDetailView
                            AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                        Case ActGlobal.ActView.OpportunityDetailView
                            AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub
#End Region

#Region "ApplicationState"
        ''' <summary>
        ''' Takes no action and leaves cea untouched, so no layout change is cancelled from here.
        ''' </summary>
        Private Sub oActApplicationState_LayoutChanging(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs) Handles oActApplicationState.LayoutChanging
            Try
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Only while active, turns off VisibleEventEnabled for the region whose detail layout is
        ''' loading. Other layout types are ignored.
        ''' </summary>
        Private Sub oActApplicationState_LayoutLoading(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoading
            Try
                If Me._bActivated = True Then
                    Select Case layoutFileInfo.layoutType
                        Case Act.UI.LayoutDesigner.LayoutType.ContactDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Contact, False)
                        Case Act.UI.LayoutDesigner.LayoutType.GroupDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Group, False)
                        Case Act.UI.LayoutDesigner.LayoutType.CompanyDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Company, False)
                        Case Act.UI.LayoutDesigner.LayoutType.OpportunityDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Opportunity, False)
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Re-enables the visibility events for the loaded layout's region. It recreates and places
        ''' pages only if that layout belongs to the view currently shown. Loading the group detail
        ''' layout while the contact detail view is current changes nothing else.
        ''' </summary>
        Private Sub oActApplicationState_LayoutLoaded(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoaded
            Try
                If Me._bActivated = True Then
                    Select Case layoutFileInfo.layoutType
                        Case Act.UI.LayoutDesigner.LayoutType.ContactDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Contact, True)
                        Case Act.UI.LayoutDesigner.LayoutType.GroupDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Group, True)
                        Case Act.UI.LayoutDesigner.LayoutType.CompanyDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Company, True)
                        Case Act.UI.LayoutDesigner.LayoutType.OpportunityDetailView
                            setBrowserTabVisibleChangedEvent(ActGlobal.ActRegion.Opportunity, True)
                    End Select
                    'Wiederholung des InitialCode ohne Timer, um die Elemente nach neuem Layout zu plazieren, ohne sie neu zu erstellen
                    Select Case getCurrentActView(oActApp)
                        ' CreateBrowserTabs runs before placement, so pages are rebuilt against
                        ' the freshly loaded layout before being added to it.
                        Case ActGlobal.ActView.ContactDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.ContactDetailView Then
                                Try
                                    CreateBrowserTabs(_BrowserTabsContact.ToArray)
                                    AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                                Catch ex As Exception
                                    ' A failure removes the pages of all four regions, not just
                                    ' contact. _bActivated stays True, so later view changes try
                                    ' to place pages again.
                                    ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesContact" & vbNewLine & ex.Message & vbNewLine)
                                    Try
                                        'Bei Fehler Deaktivieren
                                        RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try

                            End If
                        Case ActGlobal.ActView.GroupDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.GroupDetailView Then
                                Try
                                    CreateBrowserTabs(_BrowserTabsGroup.ToArray)
                                    AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                                Catch ex As Exception
                                    ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesGroup" & vbNewLine & ex.Message & vbNewLine)
                                    Try
                                        'Bei Fehler Deaktivieren
                                        RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try

                            End If
                        Case ActGlobal.ActView.CompanyDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.CompanyDetailView Then
                                Try
                                    CreateBrowserTabs(_BrowserTabsCompany.ToArray)
                                    AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                                Catch ex As Exception
                                    ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesCompany" & vbNewLine & ex.Message & vbNewLine)
                                    Try
                                        'Bei Fehler Deaktivieren
                                        RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try

                            End If
                        Case ActGlobal.ActView.OpportunityDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.OpportunityDetailView Then
                                Try
                                    CreateBrowserTabs(_BrowserTabsOpportunity.ToArray)
                                    AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                                Catch ex As Exception
                                    ErrorManager.SetError("BrowserTab -> enable -> CreateTabPagesOpportunity" & vbNewLine & ex.Message & vbNewLine)
                                    Try
                                        'Bei Fehler Deaktivieren
                                        RemoveBrowserTabs(_BrowserTabsContact.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsGroup.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsCompany.ToArray)
                                        RemoveBrowserTabs(_BrowserTabsOpportunity.ToArray)
                                    Catch ex2 As Exception
                                        ErrorManager.SetError("BrowserTab -> disable")
                                    End Try
                                End Try

                            End If
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Places the current region's existing pages again without recreating them, and only if
        ''' the changed layout belongs to the detail view that is showing.
        ''' </summary>
        Private Sub oActApplicationState_LayoutChanged(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutChanged
            Try
                If Me._bActivated = True Then
                    Select Case getCurrentActView(oActApp)
                        Case ActGlobal.ActView.ContactDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.ContactDetailView Then
                                AddBrowserTabsToLayout(_BrowserTabsContact.ToArray)
                            End If
                        Case ActGlobal.ActView.GroupDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.GroupDetailView Then
                                AddBrowserTabsToLayout(_BrowserTabsGroup.ToArray)
                            End If
                        Case ActGlobal.ActView.CompanyDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.CompanyDetailView Then
                                AddBrowserTabsToLayout(_BrowserTabsCompany.ToArray)
                            End If
                        Case ActGlobal.ActView.OpportunityDetailView
                            If layoutFileInfo.layoutType = Act.UI.LayoutDesigner.LayoutType.OpportunityDetailView Then
                                AddBrowserTabsToLayout(_BrowserTabsOpportunity.ToArray)
                            End If
                    End Select
                End If
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub
#End Region

#Region "ThreadSave Event AppliactionState"
        ''' <summary>
        ''' Declared WithEvents so the Elapsed handlers below are wired. They are created and
        ''' configured in the constructor.
        ''' </summary>
        Private WithEvents _oTimerUpdateContactTabs As Timer
        Private WithEvents _oTimerUpdateGroupTabs As Timer
        Private WithEvents _oTimerUpdateCompanyTabs As Timer
        Private WithEvents _oTimerUpdateOpportunityTabs As Timer

        ''' <summary>
        ''' Stop then Start resets the countdown. Three contact changes 300 ms apart give one
        ''' refresh, 800 ms after the third and about 1,400 ms after the first. The handler does not
        ''' check _bActivated; before activate or after deactivate the contact list is empty, so the
        ''' refresh walks no items.
        ''' </summary>
        Private Sub oActApp_CurrentContactChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentContactChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateContactTabs.Stop()
                _oTimerUpdateContactTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Contact list changes share the contact timer. A record change and a list change close
        ''' together therefore yield one refresh.
        ''' </summary>
        Private Sub oActApp_CurrentContactListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentContactListChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateContactTabs.Stop()
                _oTimerUpdateContactTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Group record changes restart the group timer, which is shared with the two group list
        ''' events below.
        ''' </summary>
        Private Sub oActApp_CurrentGroupChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentGroupChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateGroupTabs.Stop()
                _oTimerUpdateGroupTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shares the group timer, so list and record changes in one burst lead to a single group
        ''' refresh.
        ''' </summary>
        Private Sub oActApp_CurrentGroupListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentGroupListChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateGroupTabs.Stop()
                _oTimerUpdateGroupTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Detail list changes also restart the group timer instead of refreshing directly.
        ''' </summary>
        Private Sub oActApp_CurrentGroupDetailListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentGroupDetailListChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateGroupTabs.Stop()
                _oTimerUpdateGroupTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Company record changes restart the company timer, which is shared with the two company
        ''' list events below.
        ''' </summary>
        Private Sub oActApp_CurrentCompanyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentCompanyChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateCompanyTabs.Stop()
                _oTimerUpdateCompanyTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Shares the company timer with record and detail list changes.
        ''' </summary>
        Private Sub oActApp_CurrentCompanyListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentCompanyListChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateCompanyTabs.Stop()
                _oTimerUpdateCompanyTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Detail list changes restart the company timer, so the refresh waits for 800 ms without
        ''' further company changes.
        ''' </summary>
        Private Sub oActApp_CurrentCompanyDetailListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentCompanyDetailListChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateCompanyTabs.Stop()
                _oTimerUpdateCompanyTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Opportunities have only this one trigger for their timer. List events are not wired for
        ''' this region.
        ''' </summary>
        Private Sub oActApp_CurrentOpportunityChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentOpportunityChanged
            Try
                'Bei Neuaufruf einer Seite den Timer resetten und erneut starten
                _oTimerUpdateOpportunityTabs.Stop()
                _oTimerUpdateOpportunityTabs.Start()
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try
        End Sub
#End Region

#Region "ThreadSave Event Timer"
        ''' <summary>
        ''' No SynchronizingObject is assigned, so System.Timers raises Elapsed on a thread-pool
        ''' thread and refreshTabPage runs off the UI thread. ToArray hands RefreshBrowserTabs a
        ''' snapshot of the list.
        ''' </summary>
        Private Sub _oTimerUpdateContactTabs_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _oTimerUpdateContactTabs.Elapsed
            RefreshBrowserTabs(_BrowserTabsContact.ToArray, False)
        End Sub

        ''' <summary>
        ''' Refreshes the group pages once the group timer's 800 ms quiet period has passed.
        ''' </summary>
        Private Sub _oTimerUpdateGroupTabs_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _oTimerUpdateGroupTabs.Elapsed
            RefreshBrowserTabs(_BrowserTabsGroup.ToArray, False)
        End Sub

        ''' <summary>
        ''' Refreshes the company pages once the company timer's 800 ms quiet period has passed.
        ''' </summary>
        Private Sub _oTimerUpdateCompanyTabs_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _oTimerUpdateCompanyTabs.Elapsed
            RefreshBrowserTabs(_BrowserTabsCompany.ToArray, False)
        End Sub

        ''' <summary>
        ''' Refreshes the opportunity pages 800 ms after the last opportunity record change.
        ''' </summary>
        Private Sub _oTimerUpdateOpportunityTabs_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _oTimerUpdateOpportunityTabs.Elapsed
            RefreshBrowserTabs(_BrowserTabsOpportunity.ToArray, False)
        End Sub

#End Region

#End Region

    End Class
End Namespace
