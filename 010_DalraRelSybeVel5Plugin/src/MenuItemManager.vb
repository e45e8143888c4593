' Keeps five ordered lists of menu-item plugins, one per enmMenuFunction kind, and stores each
' list as a comma-separated ID string wrapped in "!<array>" and "</array>" under that kind's base
' preference path, with each entry's own settings stored per ID. activate loads every list from
' the current user's preferences, then activates or deactivates each item by its Enabled flag.
' deactivate switches the items off and empties the lists, so reactivate, which runs both, rereads
' everything from preferences. The add, remove and move methods change one list in memory; the
' move handlers rewrite only the stored ID order, while the save*Array methods also save every
' item's settings. All lists share the same helpers for free IDs, unique names, shortcuts and
' ListView display, and failures are shown in message boxes or recorded in the error manager
' rather than passed to callers.
Imports Act.Shared.Collections
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Host-facing plugin object: the IPlugin members let the host switch all menu items on and off
''' together, and ErrorManager exposes the load errors collected while reading preferences.
''' </summary>
Public Class MenuItemManager : Implements IPlugin, IHasErrorManager

    ''' <summary>
    ''' Application object handed in by the constructor. It supplies the preference store and the
    ''' current user's ID used for every ID-list read and write, and it is passed on to each menu
    ''' item created while loading.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Created in the constructor with the class's runtime full name as its label. The loaders
    ''' record missing per-item preferences and parse failures here instead of showing a message
    ''' box.
    ''' </summary>
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Passed unchanged to the constructor of every menu item built by the load methods.
    ''' </summary>
    Private oActOpt As SybeVel5Manager

    ''' <summary>
    ''' Maps an item's Menu key to display text for the configuration ListView; keys without an
    ''' entry are shown as they are.
    ''' </summary>
    Private _MenuDictionary As Dictionary(Of String, String)

    ''' <summary>
    ''' Does the preference work beyond the plain read in the loaders: existence checks for per-item
    ''' preferences, removing the ID-list preference, and writing the ID-list string with a chosen
    ''' PrefType.
    ''' </summary>
    Private oPrefManager As PrefManagerDB

    ''' <summary>
    ''' Base paths of the ID lists. An entry's own settings are checked at
    ''' "&lt;path&gt;/&lt;ID&gt;", for example "DalraRel/SybeVel/AutoNum/3".
    ''' </summary>
    Private Const PrefPath_SchnellSuche As String = "DalraRel/SybeVel/SchnellSuche"
    ''' <summary>
    ''' Each base path is used by one load method, one save method and one saveJustArrayInfo
    ''' wrapper, so a list written under a path is read back only from that same path.
    ''' </summary>
    Private Const PrefPath_ActReplace As String = "DalraRel/SybeVel/ACTReplace"
    Private Const PrefPath_AutoNum As String = "DalraRel/SybeVel/AutoNum"
    Private Const PrefPath_AutoData As String = "DalraRel/SybeVel/AutoData"
    Private Const PrefPath_UmkreisSuche As String = "DalraRel/SybeVel/UmkreisSuche"

    ''' <summary>
    ''' Set to True only at the end of activate, and back to False in the constructor and in
    ''' deactivate; the host reads it through Activated.
    ''' </summary>
    Private _bActivated As Boolean

    Public ReadOnly Property Activated() As Boolean Implements PlugIn.IPlugIn.Activated
        Get
            Return _bActivated
        End Get
    End Property

    ''' <summary>
    ''' One list per kind. List order is the order written into the ID string on save and restored
    ''' on load, and the move handlers change it one place at a time. The lists are created once in
    ''' the constructor and only cleared afterwards, never replaced.
    ''' </summary>
    Dim _MenuItemArraySchnellSuche As List(Of MenuItemSchnellSuche)
    Dim _MenuItemArrayActReplace As List(Of MenuItemActReplace)
    Dim _MenuItemArrayAutoNum As List(Of MenuItemAutoNum)
    Dim _MenuItemArrayAutoData As List(Of MenuItemAutoData)
    Dim _MenuItemArrayUmkreisSuche As List(Of MenuItemUmkreisSuche)

    ''' <summary>
    ''' Identifies an item's kind: getFreeID picks the list by it, the move dispatchers route a
    ''' sender's event by its MenuFunction value, and createListViewItem maps it to an image index.
    ''' </summary>
    Public Enum enmMenuFunction
        SchnellSuche
        AutoNum
        ACTReplace
        AutoData
        UmkreisSuche
    End Enum

    ''' <summary>
    ''' Exposes the manager's own error list, which is filled mainly by the load methods.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' Only stores references and prepares empty lists; nothing is read from preferences until
    ''' activate runs. actApp is taken ByRef but is only read here.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVel5Manager)
        Try

            Me.oActApp = actApp
            Me.oActOpt = actOpt

            ' Fetched once here; createListViewItem is its only reader in this class.
            Me._MenuDictionary = ActGlobal.getMenuDictionary()

            Try
                ' The inner Try keeps a failing error-manager construction from aborting the rest
                ' of the constructor.
                If Me.oErrorManager Is Nothing Then
                    Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception
            End Try

            Try
                ' A failure here leaves oPrefManager as Nothing and only records the error, so
                ' later calls that use it end in their own exception handlers.
                Me.oPrefManager = New PrefManagerDB(Me.oActApp)
            Catch ex As Exception
                Me.oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' The lists must exist before any other member runs, because the loaders, activate and
            ' deactivate call Clear or ToArray on them without a Nothing check.
            Me._MenuItemArraySchnellSuche = New List(Of MenuItemSchnellSuche)
            Me._MenuItemArrayActReplace = New List(Of MenuItemActReplace)
            Me._MenuItemArrayAutoNum = New List(Of MenuItemAutoNum)
            Me._MenuItemArrayAutoData = New List(Of MenuItemAutoData)
            Me._MenuItemArrayUmkreisSuche = New List(Of MenuItemUmkreisSuche)

            Me._bActivated = False
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: every list is loaded first, because loading only builds the items and
    ''' refreshes their menu entries, and activateAllMenuItems then applies each item's Enabled
    ''' flag. Each loader clears its list first, so calling activate twice does not duplicate items.
    ''' The loaders catch their own failures, so one bad list stays empty or partly filled while the
    ''' others still load and Activated still becomes True.
    ''' </summary>
    Public Sub activate() Implements IPlugin.activate
        Try
            Me.loadSchnellSucheArray()
            Me.loadActReplaceArray()
            Me.loadAutoNumArray()
            Me.loadAutoDataArray()
            Me.loadUmkreisSucheArray()

            Me.activateAllMenuItems()

            Me._bActivated = True
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' deactivateAllMenuItems also empties every list, so afterwards the get methods return
    ''' Nothing. A save call in this state stores the empty ID string
    ''' "!&lt;array&gt;&lt;/array&gt;", which loads back as an empty list.
    ''' </summary>
    Public Sub deactivate() Implements IPlugin.deactivate
        Try
            Me.deactivateAllMenuItems()

            Me._bActivated = False
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' deactivate drops the in-memory lists and activate rebuilds them from preferences, so any
    ''' change not yet saved is lost here.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            Me.deactivate()
            Me.activate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the item a name that no other entry of oMenuItemArray uses, appending " (2)", " (3)"
    ''' and so on to the item's current Name. Entries with the same ID as oMenuItem count as the
    ''' item itself and are skipped. Example: the list holds "Suche" and "Suche (2)" and the new
    ''' item is named "Suche". The first pass finds "Suche" and recurses with 2, the second finds
    ''' "Suche (2)" and recurses with 3, and "Suche (3)" is assigned. Recursion depth grows by one
    ''' for each suffix already taken.
    ''' </summary>
    Public Sub setValidName(ByVal oMenuItem As IMenuItemPlugin, ByVal oMenuItemArray As IMenuItemPlugin(), Optional ByVal number As Integer = -1)
        Dim strName As String
        ' A number below zero marks the first call, which tries the bare name; the suffix form is
        ' built only on recursive calls.
        If number < 0 Then
            strName = oMenuItem.Name
        Else
            strName = oMenuItem.Name & " (" & number.ToString & ")"
        End If

        For x As Integer = 0 To oMenuItemArray.Length - 1
            If oMenuItem.ID <> oMenuItemArray(x).ID Then
                If oMenuItemArray(x).Name = strName Then
                    If number < 0 Then
                        Me.setValidName(oMenuItem, oMenuItemArray, 2)
                    Else
                        Me.setValidName(oMenuItem, oMenuItemArray, number + 1)
                    End If
                    ' The recursive call has already assigned the final name, so this call must
                    ' not fall through to the assignment below with its own taken candidate.
                    Return
                End If
            End If
        Next

        ' Reached only when no other entry uses strName, so the name is written once, by the
        ' innermost call.
        oMenuItem.Name = strName
    End Sub

#Region " MenuItemSchnellSuche "

    ''' <summary>
    ''' Steps run in this order: the name is made unique and the ID chosen while the list still
    ''' lacks the new item; then the move events are wired, the item joins the list and its menu
    ''' entry is refreshed; finally Enabled decides whether it is switched on. Nothing is written to
    ''' preferences here, so the item is stored only when a save method runs.
    ''' </summary>
    Public Sub addSchnellSuche(ByVal oMenuItemSchnellSuche As MenuItemSchnellSuche)
        Try
            Me.setValidName(oMenuItemSchnellSuche, Me._MenuItemArraySchnellSuche.ToArray)
            ' Smallest non-negative ID not used in this kind's list. IDs are unique per kind only,
            ' which matches the separate base path of each kind.
            oMenuItemSchnellSuche.ID = Me.getFreeID(enmMenuFunction.SchnellSuche)

            ' Both events go through the shared dispatchers, which route by MenuFunction back to
            ' this kind's handlers.
            AddHandler oMenuItemSchnellSuche.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemSchnellSuche.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArraySchnellSuche.Add(oMenuItemSchnellSuche)
            oMenuItemSchnellSuche.refreshActMenuItem()

            ' Loaded items wait for activateAllMenuItems, but an added item is switched on or off
            ' here straight away.
            If oMenuItemSchnellSuche.Enabled Then
                oMenuItemSchnellSuche.activate()
            Else
                oMenuItemSchnellSuche.deactivate()
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.addSchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for any index outside 0 to Count - 1 instead of throwing.
    ''' </summary>
    Public Function getSchnellSuche(ByVal Index As Integer) As MenuItemSchnellSuche
        Try
            If _MenuItemArraySchnellSuche IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArraySchnellSuche.Count - 1 Then
                    Return _MenuItemArraySchnellSuche(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getSchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The item is switched off and removePref runs on it before it leaves the list. The stored ID
    ''' list is not rewritten here, so until a save runs it still names this ID. If that entry's
    ''' preference no longer exists at the next load, the loader records an error for it and skips
    ''' it.
    ''' </summary>
    Public Sub removeSchnellSuche(ByVal Index As Integer)
        Try
            If _MenuItemArraySchnellSuche IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArraySchnellSuche.Count - 1 Then
                    _MenuItemArraySchnellSuche(Index).deactivate()
                    _MenuItemArraySchnellSuche(Index).removePref()

                    _MenuItemArraySchnellSuche.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeSchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivation and removePref run even when the item is not in this list; the list changes
    ''' only when Contains finds the item. The ByRef parameter is never reassigned.
    ''' </summary>
    Public Sub removeSchnellSuche(ByRef oMenuItemSchnellSuche As MenuItemSchnellSuche)
        Try
            If oMenuItemSchnellSuche IsNot Nothing Then
                oMenuItemSchnellSuche.deactivate()
                oMenuItemSchnellSuche.removePref()

                If _MenuItemArraySchnellSuche IsNot Nothing Then
                    If _MenuItemArraySchnellSuche.Contains(oMenuItemSchnellSuche) Then
                        _MenuItemArraySchnellSuche.Remove(oMenuItemSchnellSuche)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeSchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the SchnellSuche list from the current user's preference at PrefPath_SchnellSuche.
    ''' Example: the stored value "!&lt;array&gt;3, 7&lt;/array&gt;" passes both marker checks and
    ''' is cut to "3, 7". Splitting and trimming give "3" and "7". For each ID whose own preference
    ''' exists, an item is built, given that ID, loaded, refreshed, wired for moves and appended, so
    ''' the stored order is kept.
    ''' </summary>
    Public Sub loadSchnellSucheArray()
        Try
            Dim strPrefPath As String = PrefPath_SchnellSuche
            Try
                ' Cleared first, so every early return below leaves an empty list rather than
                ' items from an earlier load.
                Me._MenuItemArraySchnellSuche.Clear()

                ' The read goes straight through the host's preference store with the current
                ' user's ID, not through oPrefManager.
                Dim v As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(strPrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                ' No stored value means no items of this kind; the list is already empty.
                If v Is Nothing Then
                    Return
                End If

                ' CTypeDynamic converts whatever object the preference holds to String; a Nothing
                ' value yields Nothing and leaves the list empty.
                Dim strArray As String = CTypeDynamic(v.GetObjectValue, GetType(String))
                If strArray Is Nothing Then
                    Me._MenuItemArraySchnellSuche.Clear()
                    Return
                End If

                ' A value without both the "!<array>" prefix and the "</array>" suffix is treated
                ' as no list at all.
                If strArray.StartsWith("!<array>") = False Or strArray.EndsWith("</array>") = False Then
                    Me._MenuItemArraySchnellSuche.Clear()
                    Return
                End If

                ' Both markers are 8 characters long, so "!<array>3,7</array>" (19 characters)
                ' gives Substring(8, 3), which is "3,7". The two markers cannot overlap, so a
                ' value that passed the checks has at least 16 characters and the length here is
                ' never negative.
                strArray = strArray.Substring("!<array>".Length, strArray.Length - "!<array>".Length - "</array>".Length)
                ' Whitespace alone between the markers, as in an empty saved list, also means no
                ' items.
                If strArray.Trim = String.Empty Then
                    Me._MenuItemArraySchnellSuche.Clear()
                    Return
                End If

                ' Example: "3, ,7" splits into "3", " " and "7", and the loop trims them to "3",
                ' "" and "7". The array then goes through removeItem with String.Empty before any
                ' ID is parsed, and a Nothing result empties the list.
                Dim arrMenuItems() As String = strArray.Split(",")

                For x As Integer = 0 To arrMenuItems.Length - 1
                    arrMenuItems(x) = arrMenuItems(x).Trim
                Next

                arrMenuItems = removeItem(arrMenuItems, String.Empty)

                If arrMenuItems Is Nothing Then
                    Me._MenuItemArraySchnellSuche.Clear()
                    Return
                End If

                'Aus den eintzelnen Pref-Einträgen die Schnellsuchen erstellen
                Dim oMenuItemSchnellSuche As MenuItemSchnellSuche
                Dim strPref As String
                For x As Integer = 0 To arrMenuItems.Length - 1
                    ' Each ID points to its own preference below the base path. IDs whose
                    ' preference is missing are recorded as errors and skipped, and the rest keep
                    ' their stored order.
                    strPref = strPrefPath & "/" & arrMenuItems(x)
                    If oPrefManager.PrefExist(strPref) Then
                        oMenuItemSchnellSuche = New MenuItemSchnellSuche(Me.oActApp, Me.oActOpt)

                        ' The ID is set before loadPref, so loadPref runs on an item that already
                        ' carries its stored ID. Int32.Parse throws on a non-numeric entry, which
                        ' ends the loop in the catch below; items added before that entry stay in
                        ' the list.
                        oMenuItemSchnellSuche.ID = Int32.Parse(arrMenuItems(x))
                        oMenuItemSchnellSuche.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemSchnellSuche.refreshActMenuItem()

                        AddHandler oMenuItemSchnellSuche.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemSchnellSuche.WantToMoveDown, AddressOf MenuItemMoveDown

                        Me._MenuItemArraySchnellSuche.Add(oMenuItemSchnellSuche)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                ' Load problems are recorded quietly in the error manager; the outer handler sees
                ' only exceptions raised while recording them.
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.loadSchnellSucheArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts first, then saveMenuItemArray writes each item's settings, with the mode
    ''' chosen per item, followed by the ID list under PrefType.
    ''' </summary>
    Public Sub saveSchnellSucheArray(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            'Shortcuts updaten
            Me.updateShortcuts(Me._MenuItemArraySchnellSuche.ToArray)

            Me.saveMenuItemArray(PrefPath_SchnellSuche, Me._MenuItemArraySchnellSuche.ToArray, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveSchnellSucheArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the ID order and leaves each item's stored settings as they are; the move
    ''' handlers call this after each reorder.
    ''' </summary>
    Public Sub saveJustArrayInfo_SchnellSuche(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_SchnellSuche, Me._MenuItemArraySchnellSuche.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveJustArrayInfo_SchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds sender by reference and swaps it with its predecessor. Example: in [A, B, C], B is at
    ''' x = 1; removing B gives [A, C], and inserting at 0 gives [B, A, C]. The first item (x = 0),
    ''' and any item not in the list, causes no change and no save. The new order is stored at once,
    ''' always as GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_SchnellSuche(ByVal sender As MenuItemSchnellSuche)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArraySchnellSuche IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArraySchnellSuche.Count - 1
                    If CBool(sender Is Me._MenuItemArraySchnellSuche(x)) _
                        AndAlso x > 0 Then

                        ' Changing the list inside the For loop does no harm only because the
                        ' method returns right after.
                        Me._MenuItemArraySchnellSuche.Remove(sender)
                        Me._MenuItemArraySchnellSuche.Insert(x - 1, sender)

                        Me.saveJustArrayInfo_SchnellSuche(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveUp_SchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of the move-up handler. Example: in [A, B, C], B is at x = 1; removing B gives [A,
    ''' C], and inserting at x + 1 = 2 gives [A, C, B]. The removal shifts the next item into
    ''' position x, which is why x + 1 lands after it. The last item is left where it is.
    ''' </summary>
    Private Sub MenuItemMoveDown_SchnellSuche(ByVal sender As MenuItemSchnellSuche)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArraySchnellSuche IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArraySchnellSuche.Count - 1
                    If CBool(sender Is Me._MenuItemArraySchnellSuche(x)) _
                        AndAlso x < Me._MenuItemArraySchnellSuche.Count - 1 Then

                        Me._MenuItemArraySchnellSuche.Remove(sender)
                        Me._MenuItemArraySchnellSuche.Insert(x + 1, sender)

                        Me.saveJustArrayInfo_SchnellSuche(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveDown_SchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region " MenuItemActReplace "

    ''' <summary>
    ''' Same steps and order as addSchnellSuche, applied to the ActReplace list; the ID comes from
    ''' the ACTReplace free-ID lookup.
    ''' </summary>
    Public Sub addActReplace(ByVal oMenuItemActReplace As MenuItemActReplace)
        Try
            Me.setValidName(oMenuItemActReplace, Me._MenuItemArrayActReplace.ToArray)
            oMenuItemActReplace.ID = Me.getFreeID(enmMenuFunction.ACTReplace)

            AddHandler oMenuItemActReplace.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemActReplace.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayActReplace.Add(oMenuItemActReplace)
            oMenuItemActReplace.refreshActMenuItem()

            If oMenuItemActReplace.Enabled Then
                oMenuItemActReplace.activate()
            Else
                oMenuItemActReplace.deactivate()
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.addActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Function getActReplace(ByVal Index As Integer) As MenuItemActReplace
        Try
            If _MenuItemArrayActReplace IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayActReplace.Count - 1 Then
                    Return _MenuItemArrayActReplace(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getActReplace()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same as removing a SchnellSuche by index: deactivate, removePref, then removal from the
    ''' ActReplace list, with the stored ID list unchanged.
    ''' </summary>
    Public Sub removeActReplace(ByVal Index As Integer)
        Try
            If _MenuItemArrayActReplace IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayActReplace.Count - 1 Then
                    _MenuItemArrayActReplace(Index).deactivate()
                    _MenuItemArrayActReplace(Index).removePref()

                    _MenuItemArrayActReplace.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeActReplace(ByRef oMenuItemActReplace As MenuItemActReplace)
        Try
            If oMenuItemActReplace IsNot Nothing Then
                oMenuItemActReplace.deactivate()
                oMenuItemActReplace.removePref()

                If _MenuItemArrayActReplace IsNot Nothing Then
                    If _MenuItemArrayActReplace.Contains(oMenuItemActReplace) Then
                        _MenuItemArrayActReplace.Remove(oMenuItemActReplace)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray on PrefPath_ActReplace; missing per-item preferences
    ''' and parse failures go to the error manager.
    ''' </summary>
    Public Sub loadActReplaceArray()
        Try
            Dim strPrefPath As String = PrefPath_ActReplace
            Try
                Me._MenuItemArrayActReplace.Clear()

                Dim v As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(strPrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                If v Is Nothing Then
                    Return
                End If

                Dim strArray As String = CTypeDynamic(v.GetObjectValue, GetType(String))
                If strArray Is Nothing Then
                    Me._MenuItemArrayActReplace.Clear()
                    Return
                End If

                If strArray.StartsWith("!<array>") = False Or strArray.EndsWith("</array>") = False Then
                    Me._MenuItemArrayActReplace.Clear()
                    Return
                End If

                strArray = strArray.Substring("!<array>".Length, strArray.Length - "!<array>".Length - "</array>".Length)
                If strArray.Trim = String.Empty Then
                    Me._MenuItemArrayActReplace.Clear()
                    Return
                End If

                Dim arrMenuItems() As String = strArray.Split(",")

                For x As Integer = 0 To arrMenuItems.Length - 1
                    arrMenuItems(x) = arrMenuItems(x).Trim
                Next

                arrMenuItems = removeItem(arrMenuItems, String.Empty)

                If arrMenuItems Is Nothing Then
                    Me._MenuItemArrayActReplace.Clear()
                    Return
                End If

                Dim oMenuItemActReplace As MenuItemActReplace
                Dim strPref As String
                For x As Integer = 0 To arrMenuItems.Length - 1
                    strPref = strPrefPath & "/" & arrMenuItems(x)
                    If oPrefManager.PrefExist(strPref) Then
                        oMenuItemActReplace = New MenuItemActReplace(Me.oActApp, Me.oActOpt)

                        oMenuItemActReplace.ID = Int32.Parse(arrMenuItems(x))
                        oMenuItemActReplace.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemActReplace.refreshActMenuItem()

                        AddHandler oMenuItemActReplace.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemActReplace.WantToMoveDown, AddressOf MenuItemMoveDown

                        Me._MenuItemArrayActReplace.Add(oMenuItemActReplace)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.loadActReplaceArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then saves every ActReplace item's settings and the ID list under
    ''' PrefPath_ActReplace.
    ''' </summary>
    Public Sub saveActReplaceArray(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            'Shortcuts updaten
            Me.updateShortcuts(Me._MenuItemArrayActReplace.ToArray)

            Me.saveMenuItemArray(PrefPath_ActReplace, Me._MenuItemArrayActReplace.ToArray, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveActReplaceArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub saveJustArrayInfo_ActReplace(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_ActReplace, Me._MenuItemArrayActReplace.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveJustArrayInfo_ActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as the SchnellSuche move-up handler, on the ActReplace list, stored at once as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_ActReplace(ByVal sender As MenuItemActReplace)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayActReplace IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayActReplace.Count - 1
                    If CBool(sender Is Me._MenuItemArrayActReplace(x)) _
                        AndAlso x > 0 Then
                        Me._MenuItemArrayActReplace.Remove(sender)
                        Me._MenuItemArrayActReplace.Insert(x - 1, sender)

                        Me.saveJustArrayInfo_ActReplace(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveUp_ActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same move-down logic as for SchnellSuche; the last ActReplace item stays where it is.
    ''' </summary>
    Private Sub MenuItemMoveDown_ActReplace(ByVal sender As MenuItemActReplace)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayActReplace IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayActReplace.Count - 1
                    If CBool(sender Is Me._MenuItemArrayActReplace(x)) _
                        AndAlso x < Me._MenuItemArrayActReplace.Count - 1 Then
                        Me._MenuItemArrayActReplace.Remove(sender)
                        Me._MenuItemArrayActReplace.Insert(x + 1, sender)

                        Me.saveJustArrayInfo_ActReplace(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveDown_ActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region " MenuItemAutoNum "

    ''' <summary>
    ''' Same steps and order as addSchnellSuche, on the AutoNum list.
    ''' </summary>
    Public Sub addAutoNum(ByVal oMenuItemAutoNum As MenuItemAutoNum)
        Try
            Me.setValidName(oMenuItemAutoNum, Me._MenuItemArrayAutoNum.ToArray)
            oMenuItemAutoNum.ID = Me.getFreeID(enmMenuFunction.AutoNum)

            AddHandler oMenuItemAutoNum.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemAutoNum.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayAutoNum.Add(oMenuItemAutoNum)
            oMenuItemAutoNum.refreshActMenuItem()

            If oMenuItemAutoNum.Enabled Then
                oMenuItemAutoNum.activate()
            Else
                oMenuItemAutoNum.deactivate()
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.addAutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Function getAutoNum(ByVal Index As Integer) As MenuItemAutoNum
        Try
            If _MenuItemArrayAutoNum IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayAutoNum.Count - 1 Then
                    Return _MenuItemArrayAutoNum(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getAutoNum()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same as the other index-based removals: the item is switched off and removePref runs before
    ''' the list entry goes; the ID list is not rewritten.
    ''' </summary>
    Public Sub removeAutoNum(ByVal Index As Integer)
        Try
            If _MenuItemArrayAutoNum IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayAutoNum.Count - 1 Then
                    _MenuItemArrayAutoNum(Index).deactivate()
                    _MenuItemArrayAutoNum(Index).removePref()

                    _MenuItemArrayAutoNum.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeAutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeAutoNum(ByRef oMenuItemAutoNum As MenuItemAutoNum)
        Try
            If oMenuItemAutoNum IsNot Nothing Then
                oMenuItemAutoNum.deactivate()
                oMenuItemAutoNum.removePref()

                If _MenuItemArrayAutoNum IsNot Nothing Then
                    If _MenuItemArrayAutoNum.Contains(oMenuItemAutoNum) Then
                        _MenuItemArrayAutoNum.Remove(oMenuItemAutoNum)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeAutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray on PrefPath_AutoNum; a non-numeric entry ends the loop
    ''' and keeps the items loaded before it.
    ''' </summary>
    Public Sub loadAutoNumArray()
        Try
            Dim strPrefPath As String = PrefPath_AutoNum
            Try
                Me._MenuItemArrayAutoNum.Clear()

                Dim v As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(strPrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                If v Is Nothing Then
                    Return
                End If

                Dim strArray As String = CTypeDynamic(v.GetObjectValue, GetType(String))
                If strArray Is Nothing Then
                    Me._MenuItemArrayAutoNum.Clear()
                    Return
                End If

                If strArray.StartsWith("!<array>") = False Or strArray.EndsWith("</array>") = False Then
                    Me._MenuItemArrayAutoNum.Clear()
                    Return
                End If

                strArray = strArray.Substring("!<array>".Length, strArray.Length - "!<array>".Length - "</array>".Length)
                If strArray.Trim = String.Empty Then
                    Me._MenuItemArrayAutoNum.Clear()
                    Return
                End If

                Dim arrMenuItems() As String = strArray.Split(",")

                For x As Integer = 0 To arrMenuItems.Length - 1
                    arrMenuItems(x) = arrMenuItems(x).Trim
                Next

                arrMenuItems = removeItem(arrMenuItems, String.Empty)

                If arrMenuItems Is Nothing Then
                    Me._MenuItemArrayAutoNum.Clear()
                    Return
                End If

                Dim oMenuItemAutoNum As MenuItemAutoNum
                Dim strPref As String
                For x As Integer = 0 To arrMenuItems.Length - 1
                    strPref = strPrefPath & "/" & arrMenuItems(x)
                    If oPrefManager.PrefExist(strPref) Then
                        oMenuItemAutoNum = New MenuItemAutoNum(Me.oActApp, Me.oActOpt)

                        oMenuItemAutoNum.ID = Int32.Parse(arrMenuItems(x))
                        oMenuItemAutoNum.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemAutoNum.refreshActMenuItem()

                        AddHandler oMenuItemAutoNum.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemAutoNum.WantToMoveDown, AddressOf MenuItemMoveDown

                        Me._MenuItemArrayAutoNum.Add(oMenuItemAutoNum)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.loadAutoNumArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then saves every AutoNum item's settings and the ID list under
    ''' PrefPath_AutoNum.
    ''' </summary>
    Public Sub saveAutoNumArray(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            'Shortcuts updaten
            Me.updateShortcuts(Me._MenuItemArrayAutoNum.ToArray)

            Me.saveMenuItemArray(PrefPath_AutoNum, Me._MenuItemArrayAutoNum.ToArray, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveAutoNumArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub saveJustArrayInfo_AutoNum(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_AutoNum, Me._MenuItemArrayAutoNum.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveJustArrayInfo_AutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as the SchnellSuche move-up handler, on the AutoNum list, stored at once as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_AutoNum(ByVal sender As MenuItemAutoNum)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayAutoNum IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayAutoNum.Count - 1
                    If CBool(sender Is Me._MenuItemArrayAutoNum(x)) _
                        AndAlso x > 0 Then
                        Me._MenuItemArrayAutoNum.Remove(sender)
                        Me._MenuItemArrayAutoNum.Insert(x - 1, sender)

                        Me.saveJustArrayInfo_AutoNum(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveUp_AutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same move-down logic on the AutoNum list; the last item stays in place.
    ''' </summary>
    Private Sub MenuItemMoveDown_AutoNum(ByVal sender As MenuItemAutoNum)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayAutoNum IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayAutoNum.Count - 1
                    If CBool(sender Is Me._MenuItemArrayAutoNum(x)) _
                        AndAlso x < Me._MenuItemArrayAutoNum.Count - 1 Then
                        Me._MenuItemArrayAutoNum.Remove(sender)
                        Me._MenuItemArrayAutoNum.Insert(x + 1, sender)

                        Me.saveJustArrayInfo_AutoNum(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveDown_AutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region " MenuItemAutoData "

    ''' <summary>
    ''' Same steps and order as addSchnellSuche, on the AutoData list.
    ''' </summary>
    Public Sub addAutoData(ByVal oMenuItemAutoData As MenuItemAutoData)
        Try
            Me.setValidName(oMenuItemAutoData, Me._MenuItemArrayAutoData.ToArray)
            oMenuItemAutoData.ID = Me.getFreeID(enmMenuFunction.AutoData)

            AddHandler oMenuItemAutoData.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemAutoData.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayAutoData.Add(oMenuItemAutoData)
            oMenuItemAutoData.refreshActMenuItem()

            If oMenuItemAutoData.Enabled Then
                oMenuItemAutoData.activate()
            Else
                oMenuItemAutoData.deactivate()
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.addAutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Function getAutoData(ByVal Index As Integer) As MenuItemAutoData
        Try
            If _MenuItemArrayAutoData IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayAutoData.Count - 1 Then
                    Return _MenuItemArrayAutoData(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getAutoData()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Index-based removal on the AutoData list, in the same order as the other kinds.
    ''' </summary>
    Public Sub removeAutoData(ByVal Index As Integer)
        Try
            If _MenuItemArrayAutoData IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayAutoData.Count - 1 Then
                    _MenuItemArrayAutoData(Index).deactivate()
                    _MenuItemArrayAutoData(Index).removePref()

                    _MenuItemArrayAutoData.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeAutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeAutoData(ByRef oMenuItemAutoData As MenuItemAutoData)
        Try
            If oMenuItemAutoData IsNot Nothing Then
                oMenuItemAutoData.deactivate()
                oMenuItemAutoData.removePref()

                If _MenuItemArrayAutoData IsNot Nothing Then
                    If _MenuItemArrayAutoData.Contains(oMenuItemAutoData) Then
                        _MenuItemArrayAutoData.Remove(oMenuItemAutoData)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeAutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray on PrefPath_AutoData; missing per-item preferences are
    ''' recorded and skipped.
    ''' </summary>
    Public Sub loadAutoDataArray()
        Try
            Dim strPrefPath As String = PrefPath_AutoData
            Try
                Me._MenuItemArrayAutoData.Clear()

                Dim v As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(strPrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                If v Is Nothing Then
                    Return
                End If

                Dim strArray As String = CTypeDynamic(v.GetObjectValue, GetType(String))
                If strArray Is Nothing Then
                    Me._MenuItemArrayAutoData.Clear()
                    Return
                End If

                If strArray.StartsWith("!<array>") = False Or strArray.EndsWith("</array>") = False Then
                    Me._MenuItemArrayAutoData.Clear()
                    Return
                End If

                strArray = strArray.Substring("!<array>".Length, strArray.Length - "!<array>".Length - "</array>".Length)
                If strArray.Trim = String.Empty Then
                    Me._MenuItemArrayAutoData.Clear()
                    Return
                End If

                Dim arrMenuItems() As String = strArray.Split(",")

                For x As Integer = 0 To arrMenuItems.Length - 1
                    arrMenuItems(x) = arrMenuItems(x).Trim
                Next

                arrMenuItems = removeItem(arrMenuItems, String.Empty)

                If arrMenuItems Is Nothing Then
                    Me._MenuItemArrayAutoData.Clear()
                    Return
                End If

                Dim oMenuItemAutoData As MenuItemAutoData
                Dim strPref As String
                For x As Integer = 0 To arrMenuItems.Length - 1
                    strPref = strPrefPath & "/" & arrMenuItems(x)
                    If oPrefManager.PrefExist(strPref) Then
                        oMenuItemAutoData = New MenuItemAutoData(Me.oActApp, Me.oActOpt)

                        oMenuItemAutoData.ID = Int32.Parse(arrMenuItems(x))
                        oMenuItemAutoData.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemAutoData.refreshActMenuItem()

                        AddHandler oMenuItemAutoData.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemAutoData.WantToMoveDown, AddressOf MenuItemMoveDown

                        Me._MenuItemArrayAutoData.Add(oMenuItemAutoData)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.loadAutoDataArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then saves every AutoData item's settings and the ID list under
    ''' PrefPath_AutoData.
    ''' </summary>
    Public Sub saveAutoDataArray(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            'Shortcuts updaten
            Me.updateShortcuts(Me._MenuItemArrayAutoData.ToArray)

            Me.saveMenuItemArray(PrefPath_AutoData, Me._MenuItemArrayAutoData.ToArray, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveAutoDataArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub saveJustArrayInfo_AutoData(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_AutoData, Me._MenuItemArrayAutoData.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveJustArrayInfo_AutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as the SchnellSuche move-up handler, on the AutoData list, stored at once as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_AutoData(ByVal sender As MenuItemAutoData)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayAutoData IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayAutoData.Count - 1
                    If CBool(sender Is Me._MenuItemArrayAutoData(x)) _
                        AndAlso x > 0 Then
                        Me._MenuItemArrayAutoData.Remove(sender)
                        Me._MenuItemArrayAutoData.Insert(x - 1, sender)

                        Me.saveJustArrayInfo_AutoData(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveUp_AutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same move-down logic on the AutoData list; the last item stays in place.
    ''' </summary>
    Private Sub MenuItemMoveDown_AutoData(ByVal sender As MenuItemAutoData)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayAutoData IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayAutoData.Count - 1
                    If CBool(sender Is Me._MenuItemArrayAutoData(x)) _
                        AndAlso x < Me._MenuItemArrayAutoData.Count - 1 Then
                        Me._MenuItemArrayAutoData.Remove(sender)
                        Me._MenuItemArrayAutoData.Insert(x + 1, sender)

                        Me.saveJustArrayInfo_AutoData(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveDown_AutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region " MenuItemUmkreisSuche "

    ''' <summary>
    ''' Same steps and order as addSchnellSuche, on the UmkreisSuche list.
    ''' </summary>
    Public Sub addUmkreisSuche(ByVal oMenuItemUmkreisSuche As MenuItemUmkreisSuche)
        Try
            Me.setValidName(oMenuItemUmkreisSuche, Me._MenuItemArrayUmkreisSuche.ToArray)
            oMenuItemUmkreisSuche.ID = Me.getFreeID(enmMenuFunction.UmkreisSuche)

            AddHandler oMenuItemUmkreisSuche.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemUmkreisSuche.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayUmkreisSuche.Add(oMenuItemUmkreisSuche)
            oMenuItemUmkreisSuche.refreshActMenuItem()

            If oMenuItemUmkreisSuche.Enabled Then
                oMenuItemUmkreisSuche.activate()
            Else
                oMenuItemUmkreisSuche.deactivate()
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.addUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Function getUmkreisSuche(ByVal Index As Integer) As MenuItemUmkreisSuche
        Try
            If _MenuItemArrayUmkreisSuche IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayUmkreisSuche.Count - 1 Then
                    Return _MenuItemArrayUmkreisSuche(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Index-based removal on the UmkreisSuche list, in the same order as the other kinds.
    ''' </summary>
    Public Sub removeUmkreisSuche(ByVal Index As Integer)
        Try
            If _MenuItemArrayUmkreisSuche IsNot Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayUmkreisSuche.Count - 1 Then
                    _MenuItemArrayUmkreisSuche(Index).deactivate()
                    _MenuItemArrayUmkreisSuche(Index).removePref()

                    _MenuItemArrayUmkreisSuche.RemoveAt(Index)
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeUmkreisSuche(ByRef oMenuItemUmkreisSuche As MenuItemUmkreisSuche)
        Try
            If oMenuItemUmkreisSuche IsNot Nothing Then
                oMenuItemUmkreisSuche.deactivate()
                oMenuItemUmkreisSuche.removePref()

                If _MenuItemArrayUmkreisSuche IsNot Nothing Then
                    If _MenuItemArrayUmkreisSuche.Contains(oMenuItemUmkreisSuche) Then
                        _MenuItemArrayUmkreisSuche.Remove(oMenuItemUmkreisSuche)
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.removeUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray on PrefPath_UmkreisSuche; missing per-item preferences
    ''' are recorded and skipped.
    ''' </summary>
    Public Sub loadUmkreisSucheArray()
        Try
            Dim strPrefPath As String = PrefPath_UmkreisSuche
            Try
                Me._MenuItemArrayUmkreisSuche.Clear()

                Dim v As Act.Shared.Config.Value = Me.oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(strPrefPath, Me.oActApp.ActFramework.CurrentUser.ID)

                If v Is Nothing Then
                    Return
                End If

                Dim strArray As String = CTypeDynamic(v.GetObjectValue, GetType(String))
                If strArray Is Nothing Then
                    Me._MenuItemArrayUmkreisSuche.Clear()
                    Return
                End If

                If strArray.StartsWith("!<array>") = False Or strArray.EndsWith("</array>") = False Then
                    Me._MenuItemArrayUmkreisSuche.Clear()
                    Return
                End If

                strArray = strArray.Substring("!<array>".Length, strArray.Length - "!<array>".Length - "</array>".Length)
                If strArray.Trim = String.Empty Then
                    Me._MenuItemArrayUmkreisSuche.Clear()
                    Return
                End If

                Dim arrMenuItems() As String = strArray.Split(",")

                For x As Integer = 0 To arrMenuItems.Length - 1
                    arrMenuItems(x) = arrMenuItems(x).Trim
                Next

                arrMenuItems = removeItem(arrMenuItems, String.Empty)

                If arrMenuItems Is Nothing Then
                    Me._MenuItemArrayUmkreisSuche.Clear()
                    Return
                End If

                Dim oMenuItemUmkreisSuche As MenuItemUmkreisSuche
                Dim strPref As String
                For x As Integer = 0 To arrMenuItems.Length - 1
                    strPref = strPrefPath & "/" & arrMenuItems(x)
                    If oPrefManager.PrefExist(strPref) Then
                        oMenuItemUmkreisSuche = New MenuItemUmkreisSuche(Me.oActApp, Me.oActOpt)

                        oMenuItemUmkreisSuche.ID = Int32.Parse(arrMenuItems(x))
                        oMenuItemUmkreisSuche.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemUmkreisSuche.refreshActMenuItem()

                        AddHandler oMenuItemUmkreisSuche.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemUmkreisSuche.WantToMoveDown, AddressOf MenuItemMoveDown

                        Me._MenuItemArrayUmkreisSuche.Add(oMenuItemUmkreisSuche)
                    Else
                        Me.ErrorManager.SetError("Pref """ & strPref & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.loadUmkreisSucheArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then saves every UmkreisSuche item's settings and the ID list under
    ''' PrefPath_UmkreisSuche.
    ''' </summary>
    Public Sub saveUmkreisSucheArray(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            'Shortcuts updaten
            Me.updateShortcuts(Me._MenuItemArrayUmkreisSuche.ToArray)

            Me.saveMenuItemArray(PrefPath_UmkreisSuche, Me._MenuItemArrayUmkreisSuche.ToArray, PrefType)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveUmkreisSucheArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub saveJustArrayInfo_UmkreisSuche(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            Me.saveJustArrayInfo(PrefPath_UmkreisSuche, Me._MenuItemArrayUmkreisSuche.ToArray, PrefType)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveJustArrayInfo_UmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same swap as the SchnellSuche move-up handler, on the UmkreisSuche list, stored at once as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_UmkreisSuche(ByVal sender As MenuItemUmkreisSuche)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayUmkreisSuche IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayUmkreisSuche.Count - 1
                    If CBool(sender Is Me._MenuItemArrayUmkreisSuche(x)) _
                        AndAlso x > 0 Then
                        Me._MenuItemArrayUmkreisSuche.Remove(sender)
                        Me._MenuItemArrayUmkreisSuche.Insert(x - 1, sender)

                        Me.saveJustArrayInfo_UmkreisSuche(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveUp_UmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same move-down logic on the UmkreisSuche list; the last item stays in place.
    ''' </summary>
    Private Sub MenuItemMoveDown_UmkreisSuche(ByVal sender As MenuItemUmkreisSuche)
        Try
            If sender IsNot Nothing AndAlso Me._MenuItemArrayUmkreisSuche IsNot Nothing Then
                For x As Integer = 0 To Me._MenuItemArrayUmkreisSuche.Count - 1
                    If CBool(sender Is Me._MenuItemArrayUmkreisSuche(x)) _
                        AndAlso x < Me._MenuItemArrayUmkreisSuche.Count - 1 Then
                        Me._MenuItemArrayUmkreisSuche.Remove(sender)
                        Me._MenuItemArrayUmkreisSuche.Insert(x + 1, sender)

                        Me.saveJustArrayInfo_UmkreisSuche(PrefOptionAttribute.PrefType.GlobalPref)

                        Return
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveDown_UmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Chooses the list for the requested kind and returns its smallest unused ID; an enum value
    ''' with no case leaves ID at 0.
    ''' </summary>
    Public Function getFreeID(ByVal oMenuFunction As enmMenuFunction) As Integer
        Try
            Dim ID As Integer = 0
            Select Case oMenuFunction
                Case enmMenuFunction.SchnellSuche
                    ID = getFreeID(Me._MenuItemArraySchnellSuche.ToArray)
                Case enmMenuFunction.ACTReplace
                    ID = getFreeID(Me._MenuItemArrayActReplace.ToArray)
                Case enmMenuFunction.AutoNum
                    ID = getFreeID(Me._MenuItemArrayAutoNum.ToArray)
                Case enmMenuFunction.AutoData
                    ID = getFreeID(Me._MenuItemArrayAutoData.ToArray)
                Case enmMenuFunction.UmkreisSuche
                    ID = getFreeID(Me._MenuItemArrayUmkreisSuche.ToArray)
            End Select

            Return ID
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getFreeID()" & vbNewLine & vbNewLine & ex.ToString)
            ' Nothing converts to 0 for an Integer result, so a failure here yields ID 0.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the smallest non-negative integer not used as an ID in the array. Example: with IDs
    ''' 0, 1 and 3, both 0 and 1 are found but 2 is not, so 2 is returned. With n items, at most n
    ''' of the n + 1 candidates 0 to n can be taken, so the loop always stops at Exit While by n. An
    ''' empty array gives 0, and so does Nothing, which skips the loop.
    ''' </summary>
    Private Function getFreeID(ByVal oMenuItemArray() As IMenuItemPlugin) As Integer
        Try
            Dim bItemExist As Boolean

            Dim x As Integer = 0
            If oMenuItemArray IsNot Nothing Then

                While x <= oMenuItemArray.Length
                    bItemExist = False
                    ' A linear scan per candidate, so the cost grows with the square of the list
                    ' length.
                    For y As Integer = 0 To oMenuItemArray.Length - 1
                        If x = oMenuItemArray(y).ID Then
                            bItemExist = True
                            Exit For
                        End If
                    Next

                    If bItemExist = False Then
                        Exit While 'x hat gewonnen
                    End If

                    x += 1
                End While

            End If

            Return x
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.getFreeID()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds one group per kind in a fixed order, each filled from its list in list order. Groups
    ''' and items are appended to whatever the ListView already holds.
    ''' </summary>
    Public Sub fillConfigListView(ByVal oListView As ListView)
        Try
            If oListView IsNot Nothing Then
                Dim grpSchnellSuche As New ListViewGroup("GroupSchnellSuche", "SchnellSuche")
                oListView.Groups.Add(grpSchnellSuche)
                fillListViewWithArray(oListView, _MenuItemArraySchnellSuche.ToArray, grpSchnellSuche)

                Dim grpActReplace As New ListViewGroup("GroupActReplace", "ACTReplace")
                oListView.Groups.Add(grpActReplace)
                fillListViewWithArray(oListView, _MenuItemArrayActReplace.ToArray, grpActReplace)

                Dim grpAutoNum As New ListViewGroup("GroupAutoNum", "AutoNum")
                oListView.Groups.Add(grpAutoNum)
                fillListViewWithArray(oListView, _MenuItemArrayAutoNum.ToArray, grpAutoNum)

                Dim grpAutoData As New ListViewGroup("GroupAutoData", "AutoData")
                oListView.Groups.Add(grpAutoData)
                fillListViewWithArray(oListView, _MenuItemArrayAutoData.ToArray, grpAutoData)

                Dim grpUmkreisSuche As New ListViewGroup("GroupUmkreisSuche", "UmkreisSuche")
                oListView.Groups.Add(grpUmkreisSuche)
                fillListViewWithArray(oListView, _MenuItemArrayUmkreisSuche.ToArray, grpUmkreisSuche)
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.fillConfigListView()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing entries are skipped; every row created here is placed in oListViewGroup.
    ''' </summary>
    Private Sub fillListViewWithArray(ByVal oListView As ListView, ByVal oMenuItemArray As IMenuItemPlugin(), ByVal oListViewGroup As ListViewGroup)
        Try
            If oListView IsNot Nothing AndAlso oMenuItemArray IsNot Nothing Then
                For x As Integer = 0 To oMenuItemArray.Length - 1
                    If oMenuItemArray(x) IsNot Nothing Then
                        Dim oLitItem As ListViewItem = createListViewItem(oMenuItemArray(x), oListViewGroup)
                        oListView.Items.Add(oLitItem)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.fillListViewWithArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row: Text is the name, followed by sub-items for command bar, menu display text,
    ''' index, kind and description, in that column order. A Nothing item gives an empty row with no
    ''' tag or group.
    ''' </summary>
    Private Function createListViewItem(ByVal oMenuItem As IMenuItemPlugin, ByVal oListViewGroup As ListViewGroup) As ListViewItem
        Try
            ' Image-list positions by kind. Position 0 is not assigned to any kind, and Case Else
            ' leaves ImageIndex unset.
            Dim ImageIndexSchnellSuche As Integer = 1
            Dim ImageIndexActReplace As Integer = 2
            Dim ImageIndexAutoNum As Integer = 3
            Dim ImageIndexAutoData As Integer = 4
            Dim ImageIndexUmkreisSuche As Integer = 5

            Dim oListViewItem As New ListViewItem()
            If oMenuItem IsNot Nothing Then
                ' Tag keeps the plugin object, so code that reads the ListView can get back to the
                ' item.
                oListViewItem.Tag = oMenuItem
                oListViewItem.Checked = oMenuItem.Enabled
                oListViewItem.Group = oListViewGroup

                oListViewItem.Text = oMenuItem.Name
                oListViewItem.SubItems.Add(oMenuItem.CommandBar)
                ' Menu keys found in _MenuDictionary are shown by their mapped text, others as
                ' stored; the tooltip below uses the raw key either way.
                If _MenuDictionary.ContainsKey(oMenuItem.Menu) Then
                    oListViewItem.SubItems.Add(_MenuDictionary(oMenuItem.Menu))
                Else
                    oListViewItem.SubItems.Add(oMenuItem.Menu)
                End If

                oListViewItem.SubItems.Add(oMenuItem.Index.ToString)

                oListViewItem.SubItems.Add(oMenuItem.MenuFunction.ToString)
                oListViewItem.SubItems.Add(oMenuItem.Description)

                oListViewItem.ToolTipText = oMenuItem.Name & vbNewLine & oMenuItem.CommandBar & vbNewLine & oMenuItem.Menu & vbNewLine & oMenuItem.Index.ToString & vbNewLine & oMenuItem.MenuFunction.ToString & vbNewLine & oMenuItem.Description

                ' Bold marks items whose settings are saved globally and regular those saved the
                ' standard way, matching the mode chosen per item in saveMenuItemArray.
                If oMenuItem.GlobalPref = False Then
                    oListViewItem.Font = New Font(oListViewItem.Font, FontStyle.Regular)
                Else
                    oListViewItem.Font = New Font(oListViewItem.Font, FontStyle.Bold)
                End If

                Select Case oMenuItem.MenuFunction
                    Case enmMenuFunction.SchnellSuche
                        'Schnellsuche
                        oListViewItem.ImageIndex = ImageIndexSchnellSuche
                    Case enmMenuFunction.ACTReplace
                        'ACTReplace
                        oListViewItem.ImageIndex = ImageIndexActReplace
                    Case enmMenuFunction.AutoNum
                        'AutoNum
                        oListViewItem.ImageIndex = ImageIndexAutoNum
                    Case enmMenuFunction.AutoData
                        'AutoData
                        oListViewItem.ImageIndex = ImageIndexAutoData
                    Case enmMenuFunction.UmkreisSuche
                        'UmkreisSuche
                        oListViewItem.ImageIndex = ImageIndexUmkreisSuche
                    Case Else
                        'nicht definiert
                End Select
            End If

            Return oListViewItem
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.createListViewItem()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves all five kinds in a fixed order. Each save catches its own errors, so a failing kind
    ''' does not stop the ones after it.
    ''' </summary>
    Public Sub saveAllMenuItems(ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            saveSchnellSucheArray(PrefType)
            saveActReplaceArray(PrefType)
            saveAutoNumArray(PrefType)
            saveAutoDataArray(PrefType)
            saveUmkreisSucheArray(PrefType)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveAllMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each item's settings, then the ID list string. Example: items with IDs 0, 2 and 5
    ''' build "!&lt;array&gt;0,2,5,", which TrimEnd turns into "!&lt;array&gt;0,2,5" before
    ''' "&lt;/array&gt;" is appended. An empty array gives "!&lt;array&gt;&lt;/array&gt;", which the
    ''' loaders read as an empty list.
    ''' </summary>
    Private Sub saveMenuItemArray(ByVal PrefPath As String, ByVal oMenuItemArray As IMenuItemPlugin(), ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            ' For GlobalPref the existing ID-list preference is removed before writing; for other
            ' PrefType values nothing is removed first.
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    'Array-Pref löschen
                    oPrefManager.PrefRemove(PrefPath, True)
            End Select

            'ArrayInfo reinschreiben
            Dim strArrayInfo As String = "!<array>"
            If oMenuItemArray IsNot Nothing Then
                For x As Integer = 0 To oMenuItemArray.Length - 1
                    strArrayInfo &= oMenuItemArray(x).ID.ToString & ","

                    ' Each item's save mode follows its own GlobalPref flag, not the PrefType
                    ' passed in. An exception from one item's savePref reaches the outer handler,
                    ' so the ID list is not written in that case.
                    If oMenuItemArray(x).GlobalPref = False Then
                        oMenuItemArray(x).savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA)
                    Else
                        oMenuItemArray(x).savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.ALL_DATA)
                    End If
                Next
            End If

            strArrayInfo = strArrayInfo.TrimEnd(",")
            strArrayInfo &= "</array>"

            ' Only a warning: the value is still written afterwards.
            If strArrayInfo.Length > 5000 Then
                MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            End If

            ' The ID list is written last, so a failure here comes after all item settings are
            ' already stored; it is shown directly and does not reach the outer handler.
            Try
                oPrefManager.PrefSetStringValue(PrefPath, strArrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveMenuItemArray()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same ID string as saveMenuItemArray but saves no item settings. For GlobalPref
    ''' the old list preference is removed first, with False where saveMenuItemArray passes True.
    ''' </summary>
    Private Sub saveJustArrayInfo(ByVal PrefPath As String, ByVal oMenuItemArray As IMenuItemPlugin(), ByVal PrefType As PrefOptionAttribute.PrefType)
        Try
            Select Case PrefType
                Case PrefOptionAttribute.PrefType.GlobalPref
                    'Array-Pref löschen
                    oPrefManager.PrefRemove(PrefPath, False)
            End Select

            'ArrayInfo reinschreiben
            Dim strArrayInfo As String = "!<array>"
            If oMenuItemArray IsNot Nothing Then
                For x As Integer = 0 To oMenuItemArray.Length - 1
                    strArrayInfo &= oMenuItemArray(x).ID.ToString & ","
                Next
            End If

            strArrayInfo = strArrayInfo.TrimEnd(",")
            strArrayInfo &= "</array>"

            If strArrayInfo.Length > 5000 Then
                MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            End If

            Try
                oPrefManager.PrefSetStringValue(PrefPath, strArrayInfo, Me.oActApp.ActFramework.CurrentUser.ID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.saveJustArrayInfo()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Applies each item's Enabled flag across all five lists; each list's call catches its own
    ''' errors.
    ''' </summary>
    Public Sub activateAllMenuItems()
        Try
            activateMenuItems(Me._MenuItemArraySchnellSuche.ToArray)
            activateMenuItems(Me._MenuItemArrayActReplace.ToArray)
            activateMenuItems(Me._MenuItemArrayAutoNum.ToArray)
            activateMenuItems(Me._MenuItemArrayAutoData.ToArray)
            activateMenuItems(Me._MenuItemArrayUmkreisSuche.ToArray)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.activateAllMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Disabled items get an explicit deactivate, so the Enabled flag is applied in both
    ''' directions. An exception from one item stops only the rest of that array.
    ''' </summary>
    Private Sub activateMenuItems(ByVal oMenuItemArray As IMenuItemPlugin())
        Try
            If oMenuItemArray IsNot Nothing Then
                For x As Integer = 0 To oMenuItemArray.Length - 1
                    If oMenuItemArray(x).Enabled Then
                        oMenuItemArray(x).activate()
                    Else
                        oMenuItemArray(x).deactivate()
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.activateMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each list is deactivated from a ToArray snapshot before it is cleared, so clearing cannot
    ''' disturb the loop. Afterwards the manager holds no items until the next load.
    ''' </summary>
    Public Sub deactivateAllMenuItems()
        Try
            deactivateMenuItems(Me._MenuItemArraySchnellSuche.ToArray)
            Me._MenuItemArraySchnellSuche.Clear()
            deactivateMenuItems(Me._MenuItemArrayActReplace.ToArray)
            Me._MenuItemArrayActReplace.Clear()
            deactivateMenuItems(Me._MenuItemArrayAutoNum.ToArray)
            Me._MenuItemArrayAutoNum.Clear()
            deactivateMenuItems(Me._MenuItemArrayAutoData.ToArray)
            Me._MenuItemArrayAutoData.Clear()
            deactivateMenuItems(Me._MenuItemArrayUmkreisSuche.ToArray)
            Me._MenuItemArrayUmkreisSuche.Clear()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.deactivateAllMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Switches off every item, whatever its Enabled flag.
    ''' </summary>
    Private Sub deactivateMenuItems(ByVal oMenuItemArray As IMenuItemPlugin())
        Try
            If oMenuItemArray IsNot Nothing Then
                For x As Integer = 0 To oMenuItemArray.Length - 1
                    oMenuItemArray(x).deactivate()
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.deactivateMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Calls updateShortcut on each item of every list; the save methods do the same for one kind
    ''' before they write.
    ''' </summary>
    Public Sub updateAllShortcuts()
        Try
            updateShortcuts(Me._MenuItemArraySchnellSuche.ToArray)
            updateShortcuts(Me._MenuItemArrayActReplace.ToArray)
            updateShortcuts(Me._MenuItemArrayAutoNum.ToArray)
            updateShortcuts(Me._MenuItemArrayAutoData.ToArray)
            updateShortcuts(Me._MenuItemArrayUmkreisSuche.ToArray)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.updateAllShortcuts()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub updateShortcuts(ByVal oMenuItemArray As IMenuItemPlugin())
        Try
            If oMenuItemArray IsNot Nothing Then
                For x As Integer = 0 To oMenuItemArray.Length - 1
                    oMenuItemArray(x).updateShortcut()
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.updateShortcuts()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shared handler for every item's WantToMoveUp event, routed by MenuFunction. If the sender's
    ''' actual type does not match its kind, TryCast yields Nothing and the typed handler does
    ''' nothing.
    ''' </summary>
    Private Sub MenuItemMoveUp(ByVal sender As IMenuItemPlugin)
        Try
            If sender IsNot Nothing Then
                Select Case sender.MenuFunction
                    Case enmMenuFunction.SchnellSuche
                        Me.MenuItemMoveUp_SchnellSuche(TryCast(sender, MenuItemSchnellSuche))
                    Case enmMenuFunction.ACTReplace
                        Me.MenuItemMoveUp_ActReplace(TryCast(sender, MenuItemActReplace))
                    Case enmMenuFunction.AutoNum
                        Me.MenuItemMoveUp_AutoNum(TryCast(sender, MenuItemAutoNum))
                    Case enmMenuFunction.AutoData
                        Me.MenuItemMoveUp_AutoData(TryCast(sender, MenuItemAutoData))
                    Case enmMenuFunction.UmkreisSuche
                        Me.MenuItemMoveUp_UmkreisSuche(TryCast(sender, MenuItemUmkreisSuche))
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveUp()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart for WantToMoveDown, with the same routing and the same Nothing behaviour on a
    ''' type mismatch.
    ''' </summary>
    Private Sub MenuItemMoveDown(ByVal sender As IMenuItemPlugin)
        Try
            If sender IsNot Nothing Then
                Select Case sender.MenuFunction
                    Case enmMenuFunction.SchnellSuche
                        Me.MenuItemMoveDown_SchnellSuche(TryCast(sender, MenuItemSchnellSuche))
                    Case enmMenuFunction.ACTReplace
                        Me.MenuItemMoveDown_ActReplace(TryCast(sender, MenuItemActReplace))
                    Case enmMenuFunction.AutoNum
                        Me.MenuItemMoveDown_AutoNum(TryCast(sender, MenuItemAutoNum))
                    Case enmMenuFunction.AutoData
                        Me.MenuItemMoveDown_AutoData(TryCast(sender, MenuItemAutoData))
                    Case enmMenuFunction.UmkreisSuche
                        Me.MenuItemMoveDown_UmkreisSuche(TryCast(sender, MenuItemUmkreisSuche))
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemManager.MenuItemMoveDown()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub


End Class
