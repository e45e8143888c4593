' Keeps five separate ordered lists of configurable menu items, one each for SchnellSuche,
' ActReplace, AutoNum, AutoData and UmkreisSuche, and ties them to the host application's user
' preferences and menus. activate rebuilds each list from one preference holding an
' "!<array>…</array>" list of item IDs; each ID points to a sub-preference that the item loads
' itself from. It then creates a default AutoData item or refreshes its script, and switches every
' item on or off by its Enabled flag. Adding an item gives it a unique name and the lowest free ID
' in its list, and wires its move-up and move-down events to handlers that reorder the list and
' persist only the ID order. Saving writes each item's own preference and then the ID list, and
' fillConfigListView shows all five lists as grouped rows; most methods catch their own exceptions
' and report them through MSGlobal.ErrorMsgBox or the error manager.
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Mit dem MenuItemManager können Menüpunkte für SybeVel erstellt werden.
''' </summary>
Public Class MenuItemManager
    Implements IPlugin, IHasErrorManager

    ''' <summary>
    ''' Host application. Its ActFramework supplies the preference store and the current user ID for
    ''' every load and save, and the same reference is handed to each menu item created by this
    ''' class.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Collects problems met while loading the lists, such as a listed ID whose sub-preference does
    ''' not exist, so that loading can go on instead of stopping. Exposed through the ErrorManager
    ''' property.
    ''' </summary>
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Passed unchanged into every menu item constructed here and into the XML parsing of the
    ''' default AutoData item.
    ''' </summary>
    Private oActOpt As SybeVelManager
    ''' <summary>
    ''' Maps an item's Menu value to the text shown in the configuration list view.
    ''' createListViewItem falls back to the raw Menu value when it is not a key.
    ''' </summary>
    Private _MenuDictionary As Dictionary(Of String, String) 'Created in the New Constructor
    ''' <summary>
    ''' Checks whether an item's sub-preference exists during loading, and removes and writes the
    ''' ID-list preferences during saving. Stays Nothing if its constructor threw, and later calls
    ''' that use it then fail inside their own Try blocks.
    ''' </summary>
    Private oPrefManager As PrefManagerDB

#Region " Constants for Preference Handling "
    ''' <summary>
    ''' Each constant is the preference path of one list's ID-list value. An item with ID n is
    ''' looked up at this path &amp; "/" &amp; n, for example "DalraRel/SybeVel/AutoNum" with ID 3
    ''' gives "DalraRel/SybeVel/AutoNum/3".
    ''' </summary>
    Private Const PrefPath_SchnellSuche As String = "DalraRel/SybeVel/SchnellSuche"
    Private Const PrefPath_ActReplace As String = "DalraRel/SybeVel/ACTReplace"
    Private Const PrefPath_AutoNum As String = "DalraRel/SybeVel/AutoNum"
    Private Const PrefPath_AutoData As String = "DalraRel/SybeVel/AutoData"
    Private Const PrefPath_UmkreisSuche As String = "DalraRel/SybeVel/UmkreisSuche"
#End Region

#Region " IPlugin "

    ''' <summary>
    ''' Set to True only at the end of activate and back to False by deactivate and by the
    ''' constructor.
    ''' </summary>
    Private _bActivated As Boolean

    ''' <summary>
    ''' If this plugin is successfully activated then set this property to true.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean
        Get
            Return _bActivated
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The position in each list is the order that saveMenuItemArray and saveJustArrayInfo write
    ''' out, so reordering a list changes the persisted order. getFreeID keeps IDs unique within one
    ''' list only, so two lists may hold items with the same ID.
    ''' </summary>
    Private _MenuItemArraySchnellSuche As List(Of MenuItemSchnellSuche)
    Private _MenuItemArrayActReplace As List(Of MenuItemActReplace)
    Private _MenuItemArrayAutoNum As List(Of MenuItemAutoNum)
    Private _MenuItemArrayAutoData As List(Of MenuItemAutoData)
    Private _MenuItemArrayUmkreisSuche As List(Of MenuItemUmkreisSuche)

    ''' <summary>
    ''' Only stores references, builds the error manager and preference manager, and creates empty
    ''' lists. No items exist until activate loads them.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
        MyBase.New()
        Try
            oActApp = actApp
            oActOpt = actOpt
            _MenuDictionary = ActGlobal.getMenuDictionary()
            Try
                If oErrorManager Is Nothing Then
                    ' The error manager is labelled with this class's full type name.
                    Me.oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception

            End Try
            Try
                ' A failure here is recorded but not rethrown, so construction continues with
                ' oPrefManager left as Nothing.
                oPrefManager = New PrefManagerDB(Me.oActApp.ActFramework)
            Catch ex As Exception
                Me.oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            'Init Arrays
            _MenuItemArraySchnellSuche = New List(Of MenuItemSchnellSuche)
            ' All five lists are created here so that Clear, Add and ToArray elsewhere never run
            ' on Nothing, even before activate.
            _MenuItemArrayActReplace = New List(Of MenuItemActReplace)
            _MenuItemArrayAutoNum = New List(Of MenuItemAutoNum)
            _MenuItemArrayAutoData = New List(Of MenuItemAutoData)
            _MenuItemArrayUmkreisSuche = New List(Of MenuItemUmkreisSuche)

            _bActivated = False
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. All five lists are loaded first because the TipTap import searches them
    ''' through GetMenuItems to decide whether to create or repair its item. activateAllMenuItems
    ''' comes last so it sees the final lists, including any item the import added.
    ''' </summary>
    Public Sub activate() Implements IPlugin.activate
        Try
            loadSchnellSucheArray()
            loadActReplaceArray()
            loadAutoNumArray()
            loadAutoDataArray()
            loadUmkreisSucheArray()
            importXMLPreferenceAutoDataTipTapCallContact()
            activateAllMenuItems()
            ' Reached only if no exception escaped the calls above. Each of those calls has its
            ' own Try, so errors inside them are reported there and do not stop this line.
            _bActivated = True
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates every item and then empties all five lists. The preferences are left untouched,
    ''' so a later activate can rebuild the same items from them.
    ''' </summary>
    Public Sub deactivate() Implements IPlugin.deactivate
        Try
            deactivateAllMenuItems()
            _bActivated = False
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties and reloads everything from the stored preferences. Any change made in memory that
    ''' has not been saved yet is replaced by what the preferences hold.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            Me.deactivate()
            Me.activate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Vergibt einen für das Arrays der MenuItems gültigen Namen für Menüpunkt
    ''' </summary>
    ''' <param name="oMenuItem">Menüpunkt, dessen Name überprüft werden soll</param>
    ''' <param name="oMenuItemArray">Array, in dem sich die gültigen Namen befinden</param>
    ''' <param name="number">Zahl, die an den Namen geängt wird, um zu überprüfen, ob Name gültig ist</param>
    Public Sub setValidName(ByVal oMenuItem As IMenuItemPlugin, ByVal oMenuItemArray() As IMenuItemPlugin, Optional ByVal number As Int32 = -1)
        ' Picks a name that no other item in the array uses. The first call tries the plain name;
        ' each clash retries with a counter starting at 2. Example: if "Suche" and "Suche (2)" are
        ' taken, the calls try "Suche", then "Suche (2)", then "Suche (3)", and assign "Suche
        ' (3)".
        Dim tmpName As String
        If number < 0 Then
            tmpName = oMenuItem.Name
        Else
            tmpName = oMenuItem.Name & " (" & number.ToString() & ")"
        End If
        For i As Integer = 0 To oMenuItemArray.Length - 1
            ' An entry with the same ID as the item being named counts as the item itself and is
            ' skipped.
            If oMenuItem.ID <> oMenuItemArray(i).ID AndAlso _
               oMenuItemArray(i).Name = tmpName Then
                If number < 0 Then
                    Me.setValidName(oMenuItem, oMenuItemArray, 2)
                Else
                    Me.setValidName(oMenuItem, oMenuItemArray, number + 1)
                End If
                Exit Sub
            End If
        Next
        ' Reached only when no other entry holds tmpName. Calls that found a clash exit after
        ' their recursive call, so the name is assigned exactly once, by the deepest call.
        oMenuItem.Name = tmpName
    End Sub

    ''' <summary>
    ''' Liefert eine Liste aller MenuItem-Objekte, deren Name <paramref>sName</paramref> entspricht.
    ''' </summary>
    ''' <param name="sName">Name der zu prüfenden MenuItem-Objekte</param>
    Public Function GetMenuItems(ByVal sName As String) As List(Of IMenuItemPlugin)
        ' Collects matches from all five lists in the fixed order SchnellSuche, ActReplace,
        ' AutoNum, AutoData, UmkreisSuche. Returns an empty list, not Nothing, when no name
        ' matches.
        Dim oReturn As New List(Of IMenuItemPlugin)
        With _MenuItemArraySchnellSuche
            For i As Integer = 0 To .Count - 1
                ' The third argument True makes the comparison ignore case, so "suche" matches an
                ' item named "Suche".
                If String.Compare(.Item(i).Name, sName, True) = 0 Then
                    oReturn.Add(.Item(i))
                End If
            Next
        End With
        With _MenuItemArrayActReplace
            For i As Integer = 0 To .Count - 1
                If String.Compare(.Item(i).Name, sName, True) = 0 Then
                    oReturn.Add(.Item(i))
                End If
            Next
        End With
        With _MenuItemArrayAutoNum
            For i As Integer = 0 To .Count - 1
                If String.Compare(.Item(i).Name, sName, True) = 0 Then
                    oReturn.Add(.Item(i))
                End If
            Next
        End With
        With _MenuItemArrayAutoData
            For i As Integer = 0 To .Count - 1
                If String.Compare(.Item(i).Name, sName, True) = 0 Then
                    oReturn.Add(.Item(i))
                End If
            Next
        End With
        With _MenuItemArrayUmkreisSuche
            For i As Integer = 0 To .Count - 1
                If String.Compare(.Item(i).Name, sName, True) = 0 Then
                    oReturn.Add(.Item(i))
                End If
            Next
        End With
        Return oReturn
    End Function

#Region " MenuItemSchnellSuche "
    ''' <summary>
    ''' Fügt einen Menüpunkt aus dem modul "Schnellsuche" hinzu
    ''' </summary>
    ''' <param name="oMenuItemSchnellSuche">Hinzuzufügender Menüpunkt</param>
    Public Sub addSchnellSuche(ByVal oMenuItemSchnellSuche As MenuItemSchnellSuche)
        ' The order of steps is needed: the name is made unique and the ID chosen before the item
        ' joins the list. Otherwise getFreeID and setValidName would see the item itself as a
        ' taken slot. The item is only in memory until saveSchnellSucheArray or saveAllMenuItems
        ' runs.
        Try
            ' Uniqueness is checked only against this list, so items in different modules may
            ' share a name.
            setValidName(oMenuItemSchnellSuche, _MenuItemArraySchnellSuche.ToArray())

            ' Takes the lowest ID not used by any SchnellSuche item. For example, with IDs 0, 1
            ' and 3 present, the new item gets 2.
            oMenuItemSchnellSuche.ID = getFreeID(enmMenuFunction.SchnellSuche)

            ' Both events go to the shared dispatchers, which use the item's MenuFunction to find
            ' the list to reorder.
            AddHandler oMenuItemSchnellSuche.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemSchnellSuche.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArraySchnellSuche.Add(oMenuItemSchnellSuche)

            'Bugfix 09.07.2008: Must only be called if MenuBars are correctly initialized -> use oActOpt.activate() instead of oActOpt.SybeVelInflate() in IActPlugin.Inflate().
            oMenuItemSchnellSuche.refreshActMenuItem()

            'Bugfix 29.05.2008: Load.activate() MenuItem at the end of this function, otherwise Groups aren't working
            If oMenuItemSchnellSuche.Enabled Then
                oMenuItemSchnellSuche.activate()
            Else
                oMenuItemSchnellSuche.deactivate()
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of throwing for an index outside 0 to Count - 1. For example, with
    ''' three items, index 3 and index -1 both give Nothing.
    ''' </summary>
    Public Function getSchnellSuche(ByVal Index As Integer) As MenuItemSchnellSuche
        Try
            If Not _MenuItemArraySchnellSuche Is Nothing Then
                If Index >= 0 And Index <= _MenuItemArraySchnellSuche.Count - 1 Then
                    Return _MenuItemArraySchnellSuche.Item(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Switches the item off and removes its own preference before dropping it from the list. The
    ''' stored ID list is not rewritten here; it changes only when a save method runs.
    ''' </summary>
    Public Sub removeSchnellSuche(ByVal Index As Integer)
        Try
            If Not _MenuItemArraySchnellSuche Is Nothing AndAlso _
               (Index >= 0 And Index <= _MenuItemArraySchnellSuche.Count - 1) Then
                _MenuItemArraySchnellSuche(Index).deactivate()
                _MenuItemArraySchnellSuche(Index).removePref()
                _MenuItemArraySchnellSuche.RemoveAt(Index)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Löscht einen Menüpunkt
    ''' </summary>
    ''' <param name="oMenuItemSchnellSuche">Zu löschender Menüpunkt</param>
    Public Sub removeSchnellSuche(ByRef oMenuItemSchnellSuche As MenuItemSchnellSuche)
        ' The item is deactivated and its preference removed even when it is not in the list; only
        ' the list removal depends on Contains.
        Try
            If Not oMenuItemSchnellSuche Is Nothing Then
                oMenuItemSchnellSuche.deactivate()
                oMenuItemSchnellSuche.removePref()
                If Not _MenuItemArraySchnellSuche Is Nothing AndAlso _
                   _MenuItemArraySchnellSuche.Contains(oMenuItemSchnellSuche) Then
                    _MenuItemArraySchnellSuche.Remove(oMenuItemSchnellSuche)
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the stored ID list. For example, the value "!&lt;array&gt;3,
    ''' 7,,12&lt;/array&gt;" is cut to "3, 7,,12", split at commas into "3", " 7", "" and "12", and
    ''' trimmed. The entries are then passed through MSGlobal.removeItem with String.Empty, and each
    ''' remaining ID n whose sub-preference exists becomes a loaded, wired item.
    ''' </summary>
    Public Sub loadSchnellSucheArray()
        Try
            Dim i As Integer
            Dim oMenuItemSchnellSuche As MenuItemSchnellSuche
            Dim oActItem As Act.Shared.Config.Value
            Dim aPrefArray() As String
            Dim sPrefPath As String
            Dim sPrefIDPath As String
            Dim sArray As String
            Dim sArrayInfo As String
            sPrefPath = Me.PrefPath_SchnellSuche

            Try
                ' Cleared first, so every early Exit Sub below leaves the list empty rather than
                ' holding stale items.
                _MenuItemArraySchnellSuche.Clear()

                ' Read per user: the value is fetched for the current user's ID. A missing
                ' preference (Nothing) simply means an empty list.
                oActItem = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(sPrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If oActItem Is Nothing Then Exit Sub

                ' The stored value is converted to a String before its markers are checked.
                sArrayInfo = CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(oActItem.GetObjectValue(), GetType(String)), String)
                If sArrayInfo Is Nothing Then
                    _MenuItemArraySchnellSuche.Clear()
                    Exit Sub
                ElseIf Not (sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>")) Then
                    _MenuItemArraySchnellSuche.Clear()
                    Exit Sub
                End If

                ' Removes the 8-character start marker and the 8-character end marker. For
                ' example, "!<array>1,2</array>" (19 characters) gives Substring(8, 3) = "1,2",
                ' and "!<array></array>" gives an empty string.
                sArray = sArrayInfo.Substring("!<array>".Length, _
                    sArrayInfo.Length - "!<array>".Length - "</array>".Length)

                If sArray.Trim() = String.Empty Then
                    _MenuItemArraySchnellSuche.Clear()
                    Exit Sub
                End If

                ' IDs are separated by commas, as written by saveMenuItemArray and
                ' saveJustArrayInfo.
                aPrefArray = sArray.Split(CChar(","))

                For i = 0 To aPrefArray.Length - 1
                    aPrefArray(i) = aPrefArray(i).Trim()
                Next

                ' Entries that are empty after trimming, such as the gap in "3,,7", are passed to
                ' removeItem together with String.Empty. A Nothing result is handled below as an
                ' empty list.
                aPrefArray = MSGlobal.removeItem(aPrefArray, String.Empty)

                If aPrefArray Is Nothing Then
                    _MenuItemArraySchnellSuche.Clear()
                    Exit Sub
                End If

                For i = 0 To aPrefArray.Length - 1
                    ' Builds the sub-preference path for this entry, for example
                    ' "DalraRel/SybeVel/SchnellSuche/7" for entry "7".
                    sPrefIDPath = sPrefPath & "/" & aPrefArray(i)
                    'aPrefArray(i) must be of type int32

                    If oPrefManager.PrefExist(sPrefIDPath) Then
                        oMenuItemSchnellSuche = New MenuItemSchnellSuche(Me.oActApp, oActOpt)
                        ' Integer.Parse throws for a non-numeric entry. The inner Catch then
                        ' records the message; items added before it stay in the list and the rest
                        ' of the entries are not loaded.
                        oMenuItemSchnellSuche.ID = Integer.Parse(aPrefArray(i))
                        oMenuItemSchnellSuche.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        ' Each loaded item refreshes its host menu entry here. It is switched on
                        ' or off later, by activateAllMenuItems.
                        oMenuItemSchnellSuche.refreshActMenuItem()
                        AddHandler oMenuItemSchnellSuche.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemSchnellSuche.WantToMoveDown, AddressOf MenuItemMoveDown
                        _MenuItemArraySchnellSuche.Add(oMenuItemSchnellSuche)
                    Else
                        ' An ID with no sub-preference is skipped and recorded, and loading
                        ' continues with the next ID.
                        Me.ErrorManager.SetError("Pref """ & sPrefIDPath & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                ' Load problems go to the error manager rather than a message box. Whatever was
                ' added before the exception stays in the list.
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shortcuts are updated before anything is written. The full save then stores each item's own
    ''' preference as well as the ID order.
    ''' </summary>
    Public Sub saveSchnellSucheArray(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            updateShortcuts(_MenuItemArraySchnellSuche.ToArray())

            saveMenuItemArray(PrefPath_SchnellSuche, _MenuItemArraySchnellSuche.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only the ID order, not the items' own preferences. The move handlers use it, because
    ''' reordering changes nothing inside an item.
    ''' </summary>
    Public Sub saveJustArrayInfo_SchnellSuche(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            saveJustArrayInfo(PrefPath_SchnellSuche, _MenuItemArraySchnellSuche.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Handles MoveUp / MoveDown Event "
    ''' <summary>
    ''' Moves the sender one place toward the front. For example, in [A, B, C] B is found at i = 1;
    ''' it is removed, giving [A, C], and inserted at 0, giving [B, A, C]. The item at index 0 fails
    ''' i &gt; 0, so nothing changes and nothing is saved.
    ''' </summary>
    Private Sub MenuItemMoveUp_SchnellSuche(ByVal sender As MenuItemSchnellSuche)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArraySchnellSuche Is Nothing Then
                For i As Integer = 0 To _MenuItemArraySchnellSuche.Count - 1
                    If sender Is _MenuItemArraySchnellSuche.Item(i) AndAlso i > 0 Then
                        _MenuItemArraySchnellSuche.Remove(sender)
                        _MenuItemArraySchnellSuche.Insert(i - 1, sender)
                        ' The new order is always written as GlobalPref, whatever type the list
                        ' was last saved with.
                        saveJustArrayInfo_SchnellSuche(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the sender one place toward the end. For example, in [A, B, C] B is found at i = 1; it
    ''' is removed, giving [A, C], and inserted at 2, giving [A, C, B]. The last item fails i &lt;
    ''' Count - 1 and stays where it is.
    ''' </summary>
    Private Sub MenuItemMoveDown_SchnellSuche(ByVal sender As MenuItemSchnellSuche)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArraySchnellSuche Is Nothing Then
                For i As Integer = 0 To _MenuItemArraySchnellSuche.Count - 1
                    If sender Is _MenuItemArraySchnellSuche.Item(i) AndAlso i < _MenuItemArraySchnellSuche.Count - 1 Then
                        _MenuItemArraySchnellSuche.Remove(sender)
                        _MenuItemArraySchnellSuche.Insert(i + 1, sender)
                        saveJustArrayInfo_SchnellSuche(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#End Region

#Region " MenuItemActReplace "
    ''' <summary>
    ''' Same steps as addSchnellSuche, applied to the ActReplace list. The name is made unique and
    ''' the ID chosen before the item is added, so the item does not collide with itself.
    ''' </summary>
    Public Sub addActReplace(ByVal oMenuItemActReplace As MenuItemActReplace)
        Try
            setValidName(oMenuItemActReplace, _MenuItemArrayActReplace.ToArray())

            oMenuItemActReplace.ID = getFreeID(enmMenuFunction.ACTReplace)

            AddHandler oMenuItemActReplace.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemActReplace.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayActReplace.Add(oMenuItemActReplace)

            'Bugfix 09.07.2008: Must only be called if MenuBars are correctly initialized -> use oActOpt.activate() instead of oActOpt.SybeVelInflate() in IActPlugin.Inflate().
            oMenuItemActReplace.refreshActMenuItem()

            'Bugfix 29.05.2008: Load.activate() MenuItem at the end of this function, otherwise Groups aren't working
            If oMenuItemActReplace.Enabled Then
                oMenuItemActReplace.activate()
            Else
                oMenuItemActReplace.deactivate()
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index outside 0 to Count - 1 of the ActReplace list.
    ''' </summary>
    Public Function getActReplace(ByVal Index As Integer) As MenuItemActReplace
        Try
            If Not _MenuItemArrayActReplace Is Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayActReplace.Count - 1 Then
                    Return _MenuItemArrayActReplace.Item(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deactivates the item and removes its preference, then drops it from the list. The stored ID
    ''' list keeps the old ID until one of the ActReplace save methods runs.
    ''' </summary>
    Public Sub removeActReplace(ByVal Index As Integer)
        Try
            If Not _MenuItemArrayActReplace Is Nothing AndAlso _
                (Index >= 0 And Index <= _MenuItemArrayActReplace.Count - 1) Then
                _MenuItemArrayActReplace(Index).deactivate()
                _MenuItemArrayActReplace(Index).removePref()
                _MenuItemArrayActReplace.RemoveAt(Index)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Löscht einen Menüpunkt
    ''' </summary>
    ''' <param name="oMenuItemActReplace">Zu löschender Menüpunkt</param>
    Public Sub removeActReplace(ByRef oMenuItemActReplace As MenuItemActReplace)
        ' Deactivation and preference removal happen even if the item is not found in the
        ' ActReplace list.
        Try
            If Not oMenuItemActReplace Is Nothing Then
                oMenuItemActReplace.deactivate()
                oMenuItemActReplace.removePref()
                If Not _MenuItemArrayActReplace Is Nothing AndAlso _
                   _MenuItemArrayActReplace.Contains(oMenuItemActReplace) Then
                    _MenuItemArrayActReplace.Remove(oMenuItemActReplace)
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray, reading the ID list stored under
    ''' "DalraRel/SybeVel/ACTReplace". Each ID n is looked up at "DalraRel/SybeVel/ACTReplace/n".
    ''' </summary>
    Public Sub loadActReplaceArray()
        Try
            Dim i As Integer
            Dim oMenuItemActReplace As MenuItemActReplace
            Dim oActItem As Act.Shared.Config.Value
            Dim aPrefArray() As String
            Dim sPrefPath As String
            Dim sPrefIDPath As String
            Dim sArray As String
            Dim sArrayInfo As String
            sPrefPath = Me.PrefPath_ActReplace

            Try
                ' Cleared first, so a missing or malformed preference leaves the ActReplace list
                ' empty.
                _MenuItemArrayActReplace.Clear()

                oActItem = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(sPrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If oActItem Is Nothing Then Exit Sub

                sArrayInfo = CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(oActItem.GetObjectValue(), GetType(String)), String)
                If sArrayInfo Is Nothing Then
                    _MenuItemArrayActReplace.Clear()
                    Exit Sub
                ElseIf Not (sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>")) Then
                    _MenuItemArrayActReplace.Clear()
                    Exit Sub
                End If

                sArray = sArrayInfo.Substring("!<array>".Length, _
                    sArrayInfo.Length - "!<array>".Length - "</array>".Length)

                If sArray.Trim() = String.Empty Then
                    _MenuItemArrayActReplace.Clear()
                    Exit Sub
                End If

                ' For example, the inner text "0,2" gives the two entries "0" and "2".
                aPrefArray = sArray.Split(CChar(","))

                For i = 0 To aPrefArray.Length - 1
                    aPrefArray(i) = aPrefArray(i).Trim()
                Next

                aPrefArray = MSGlobal.removeItem(aPrefArray, String.Empty)

                If aPrefArray Is Nothing Then
                    _MenuItemArrayActReplace.Clear()
                    Exit Sub
                End If

                For i = 0 To aPrefArray.Length - 1
                    sPrefIDPath = sPrefPath & "/" & aPrefArray(i)
                    'aPrefArray(i) must be of type int32

                    If oPrefManager.PrefExist(sPrefIDPath) Then
                        oMenuItemActReplace = New MenuItemActReplace(Me.oActApp, oActOpt)
                        ' A non-numeric entry makes Integer.Parse throw. The loop then stops, and
                        ' the message is recorded by the inner Catch.
                        oMenuItemActReplace.ID = Integer.Parse(aPrefArray(i))
                        oMenuItemActReplace.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemActReplace.refreshActMenuItem()
                        AddHandler oMenuItemActReplace.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemActReplace.WantToMoveDown, AddressOf MenuItemMoveDown
                        _MenuItemArrayActReplace.Add(oMenuItemActReplace)
                    Else
                        ' A missing sub-preference only skips this ID.
                        Me.ErrorManager.SetError("Pref """ & sPrefIDPath & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then writes every ActReplace item's preference and the ID list.
    ''' </summary>
    Public Sub saveActReplaceArray(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            updateShortcuts(_MenuItemArrayActReplace.ToArray())

            saveMenuItemArray(PrefPath_ActReplace, _MenuItemArrayActReplace.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Persists only the order of ActReplace IDs.
    ''' </summary>
    Public Sub saveJustArrayInfo_ActReplace(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            saveJustArrayInfo(PrefPath_ActReplace, _MenuItemArrayActReplace.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Handles MoveUp / MoveDown Event "
    ''' <summary>
    ''' Moves the sender one place up in the ActReplace list and saves the new ID order as
    ''' GlobalPref. The first item is left unchanged.
    ''' </summary>
    Private Sub MenuItemMoveUp_ActReplace(ByVal sender As MenuItemActReplace)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayActReplace Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayActReplace.Count - 1
                    If sender Is _MenuItemArrayActReplace.Item(i) AndAlso i > 0 Then
                        _MenuItemArrayActReplace.Remove(sender)
                        _MenuItemArrayActReplace.Insert(i - 1, sender)
                        saveJustArrayInfo_ActReplace(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the sender one place down in the ActReplace list and saves the new ID order as
    ''' GlobalPref. The last item is left unchanged.
    ''' </summary>
    Private Sub MenuItemMoveDown_ActReplace(ByVal sender As MenuItemActReplace)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayActReplace Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayActReplace.Count - 1
                    If sender Is _MenuItemArrayActReplace.Item(i) AndAlso i < _MenuItemArrayActReplace.Count - 1 Then
                        _MenuItemArrayActReplace.Remove(sender)
                        _MenuItemArrayActReplace.Insert(i + 1, sender)
                        saveJustArrayInfo_ActReplace(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#End Region

#Region " MenuItemAutoNum "
    ''' <summary>
    ''' Same steps as addSchnellSuche, applied to the AutoNum list.
    ''' </summary>
    Public Sub addAutoNum(ByVal oMenuItemAutoNum As MenuItemAutoNum)
        Try
            setValidName(oMenuItemAutoNum, _MenuItemArrayAutoNum.ToArray())

            oMenuItemAutoNum.ID = getFreeID(enmMenuFunction.AutoNum)

            AddHandler oMenuItemAutoNum.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemAutoNum.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayAutoNum.Add(oMenuItemAutoNum)

            'Bugfix 09.07.2008: Must only be called if MenuBars are correctly initialized -> use oActOpt.activate() instead of oActOpt.SybeVelInflate() in IActPlugin.Inflate().
            oMenuItemAutoNum.refreshActMenuItem()

            'Bugfix 29.05.2008: Load.activate() MenuItem at the end of this function, otherwise Groups aren't working
            If oMenuItemAutoNum.Enabled Then
                oMenuItemAutoNum.activate()
            Else
                oMenuItemAutoNum.deactivate()
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index outside 0 to Count - 1 of the AutoNum list.
    ''' </summary>
    Public Function getAutoNum(ByVal Index As Integer) As MenuItemAutoNum
        Try
            If Not _MenuItemArrayAutoNum Is Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayAutoNum.Count - 1 Then
                    Return _MenuItemArrayAutoNum.Item(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first AutoNum item whose name matches, ignoring case, or Nothing. It has no Try,
    ''' so any exception reaches the caller.
    ''' </summary>
    Public Function getAutoNum(ByVal Name As String) As MenuItemAutoNum
        For i As Integer = 0 To _MenuItemArrayAutoNum.Count - 1
            If String.Compare(Name, _MenuItemArrayAutoNum.Item(i).Name, True) = 0 Then
                Return _MenuItemArrayAutoNum.Item(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Deactivates the item, removes its preference, then removes it from the AutoNum list. The
    ''' stored ID list is not touched here.
    ''' </summary>
    Public Sub removeAutoNum(ByVal Index As Integer)
        Try
            If Not _MenuItemArrayAutoNum Is Nothing AndAlso _
                (Index >= 0 And Index <= _MenuItemArrayAutoNum.Count - 1) Then
                _MenuItemArrayAutoNum(Index).deactivate()
                _MenuItemArrayAutoNum(Index).removePref()
                _MenuItemArrayAutoNum.RemoveAt(Index)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Löscht einen Menüpunkt
    ''' </summary>
    ''' <param name="oMenuItemAutoNum">Zu löschender Menüpunkt</param>
    Public Sub removeAutoNum(ByRef oMenuItemAutoNum As MenuItemAutoNum)
        ' The item is deactivated and its preference removed first; the list removal happens only
        ' if the AutoNum list contains it.
        Try
            If Not oMenuItemAutoNum Is Nothing Then
                oMenuItemAutoNum.deactivate()
                oMenuItemAutoNum.removePref()
                If Not _MenuItemArrayAutoNum Is Nothing AndAlso _
                   _MenuItemArrayAutoNum.Contains(oMenuItemAutoNum) Then
                    _MenuItemArrayAutoNum.Remove(oMenuItemAutoNum)
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray, reading the ID list under "DalraRel/SybeVel/AutoNum"
    ''' with one sub-preference per ID.
    ''' </summary>
    Public Sub loadAutoNumArray()
        Try
            Dim i As Integer
            Dim oMenuItemAutoNum As MenuItemAutoNum
            Dim oActItem As Act.Shared.Config.Value
            Dim aPrefArray() As String
            Dim sPrefPath As String
            Dim sPrefIDPath As String
            Dim sArray As String
            Dim sArrayInfo As String
            sPrefPath = Me.PrefPath_AutoNum

            Try
                _MenuItemArrayAutoNum.Clear()

                oActItem = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(sPrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If oActItem Is Nothing Then Exit Sub

                sArrayInfo = CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(oActItem.GetObjectValue(), GetType(String)), String)
                If sArrayInfo Is Nothing Then
                    _MenuItemArrayAutoNum.Clear()
                    Exit Sub
                ElseIf Not (sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>")) Then
                    _MenuItemArrayAutoNum.Clear()
                    Exit Sub
                End If

                sArray = sArrayInfo.Substring("!<array>".Length, _
                    sArrayInfo.Length - "!<array>".Length - "</array>".Length)

                If sArray.Trim() = String.Empty Then
                    _MenuItemArrayAutoNum.Clear()
                    Exit Sub
                End If

                aPrefArray = sArray.Split(CChar(","))

                For i = 0 To aPrefArray.Length - 1
                    aPrefArray(i) = aPrefArray(i).Trim()
                Next

                ' Entries that are empty after trimming are passed to removeItem. A Nothing result
                ' empties the list below.
                aPrefArray = MSGlobal.removeItem(aPrefArray, String.Empty)

                If aPrefArray Is Nothing Then
                    _MenuItemArrayAutoNum.Clear()
                    Exit Sub
                End If

                For i = 0 To aPrefArray.Length - 1
                    sPrefIDPath = sPrefPath & "/" & aPrefArray(i)
                    'aPrefArray(i) must be of type int32

                    If oPrefManager.PrefExist(sPrefIDPath) Then
                        oMenuItemAutoNum = New MenuItemAutoNum(Me.oActApp, oActOpt)
                        ' The ID comes from the stored list rather than getFreeID, so loaded items
                        ' keep the IDs they were saved with.
                        oMenuItemAutoNum.ID = Integer.Parse(aPrefArray(i))
                        oMenuItemAutoNum.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemAutoNum.refreshActMenuItem()
                        AddHandler oMenuItemAutoNum.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemAutoNum.WantToMoveDown, AddressOf MenuItemMoveDown
                        _MenuItemArrayAutoNum.Add(oMenuItemAutoNum)
                    Else
                        Me.ErrorManager.SetError("Pref """ & sPrefIDPath & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then writes every AutoNum item and the AutoNum ID list.
    ''' </summary>
    Public Sub saveAutoNumArray(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            updateShortcuts(_MenuItemArrayAutoNum.ToArray())

            saveMenuItemArray(PrefPath_AutoNum, _MenuItemArrayAutoNum.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Persists only the order of AutoNum IDs.
    ''' </summary>
    Public Sub saveJustArrayInfo_AutoNum(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            saveJustArrayInfo(PrefPath_AutoNum, _MenuItemArrayAutoNum.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Handles MoveUp / MoveDown Event "
    ''' <summary>
    ''' Swaps the sender with its predecessor in the AutoNum list and saves the order as GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_AutoNum(ByVal sender As MenuItemAutoNum)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayAutoNum Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayAutoNum.Count - 1
                    If sender Is _MenuItemArrayAutoNum.Item(i) AndAlso i > 0 Then
                        _MenuItemArrayAutoNum.Remove(sender)
                        _MenuItemArrayAutoNum.Insert(i - 1, sender)
                        saveJustArrayInfo_AutoNum(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the sender with its successor in the AutoNum list and saves the order as GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveDown_AutoNum(ByVal sender As MenuItemAutoNum)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayAutoNum Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayAutoNum.Count - 1
                    If sender Is _MenuItemArrayAutoNum.Item(i) AndAlso i < _MenuItemArrayAutoNum.Count - 1 Then
                        _MenuItemArrayAutoNum.Remove(sender)
                        _MenuItemArrayAutoNum.Insert(i + 1, sender)
                        saveJustArrayInfo_AutoNum(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#End Region

#Region " MenuItemAutoData "
    ''' <summary>
    ''' Same steps as addSchnellSuche, applied to the AutoData list. The TipTap import also adds its
    ''' default item through this method.
    ''' </summary>
    Public Sub addAutoData(ByVal oMenuItemAutoData As MenuItemAutoData)
        Try
            setValidName(oMenuItemAutoData, _MenuItemArrayAutoData.ToArray())

            oMenuItemAutoData.ID = getFreeID(enmMenuFunction.AutoData)

            AddHandler oMenuItemAutoData.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemAutoData.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayAutoData.Add(oMenuItemAutoData)

            'Bugfix 09.07.2008: Must only be called if MenuBars are correctly initialized -> use oActOpt.activate() instead of oActOpt.SybeVelInflate() in IActPlugin.Inflate().
            oMenuItemAutoData.refreshActMenuItem()

            'Bugfix 29.05.2008: Load.activate() MenuItem at the end of this function, otherwise Groups aren't working
            If oMenuItemAutoData.Enabled Then
                oMenuItemAutoData.activate()
            Else
                oMenuItemAutoData.deactivate()
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index outside 0 to Count - 1 of the AutoData list.
    ''' </summary>
    Public Function getAutoData(ByVal Index As Integer) As MenuItemAutoData
        Try
            If Not _MenuItemArrayAutoData Is Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayAutoData.Count - 1 Then
                    Return _MenuItemArrayAutoData.Item(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first AutoData item whose name matches, ignoring case, or Nothing. It has no
    ''' Try, so any exception reaches the caller.
    ''' </summary>
    Public Function getAutoData(ByVal Name As String) As MenuItemAutoData
        For i As Integer = 0 To _MenuItemArrayAutoData.Count - 1
            If String.Compare(Name, _MenuItemArrayAutoData.Item(i).Name, True) = 0 Then
                Return _MenuItemArrayAutoData.Item(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Deactivates the item, removes its preference, then removes it from the AutoData list.
    ''' </summary>
    Public Sub removeAutoData(ByVal Index As Integer)
        Try
            If Not _MenuItemArrayAutoData Is Nothing AndAlso _
                (Index >= 0 And Index <= _MenuItemArrayAutoData.Count - 1) Then
                _MenuItemArrayAutoData(Index).deactivate()
                _MenuItemArrayAutoData(Index).removePref()
                _MenuItemArrayAutoData.RemoveAt(Index)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Löscht einen Menüpunkt
    ''' </summary>
    ''' <param name="oMenuItemAutoData">Zu löschender Menüpunkt</param>
    Public Sub removeAutoData(ByRef oMenuItemAutoData As MenuItemAutoData)
        ' Deactivation and preference removal happen even if the item is not found in the AutoData
        ' list.
        Try
            If Not oMenuItemAutoData Is Nothing Then
                oMenuItemAutoData.deactivate()
                oMenuItemAutoData.removePref()
                If Not _MenuItemArrayAutoData Is Nothing AndAlso _
                   _MenuItemArrayAutoData.Contains(oMenuItemAutoData) Then
                    _MenuItemArrayAutoData.Remove(oMenuItemAutoData)
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray, reading the ID list under
    ''' "DalraRel/SybeVel/AutoData". It runs before the TipTap import, which needs the loaded items
    ''' to decide whether to create its item.
    ''' </summary>
    Public Sub loadAutoDataArray()
        Try
            Dim i As Integer
            Dim oMenuItemAutoData As MenuItemAutoData
            Dim oActItem As Act.Shared.Config.Value
            Dim aPrefArray() As String
            Dim sPrefPath As String
            Dim sPrefIDPath As String
            Dim sArray As String
            Dim sArrayInfo As String
            sPrefPath = Me.PrefPath_AutoData

            Try
                _MenuItemArrayAutoData.Clear()

                oActItem = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(sPrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If oActItem Is Nothing Then Exit Sub

                sArrayInfo = CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(oActItem.GetObjectValue(), GetType(String)), String)
                If sArrayInfo Is Nothing Then
                    _MenuItemArrayAutoData.Clear()
                    Exit Sub
                ElseIf Not (sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>")) Then
                    _MenuItemArrayAutoData.Clear()
                    Exit Sub
                End If

                sArray = sArrayInfo.Substring("!<array>".Length, _
                    sArrayInfo.Length - "!<array>".Length - "</array>".Length)

                If sArray.Trim() = String.Empty Then
                    _MenuItemArrayAutoData.Clear()
                    Exit Sub
                End If

                aPrefArray = sArray.Split(CChar(","))

                For i = 0 To aPrefArray.Length - 1
                    aPrefArray(i) = aPrefArray(i).Trim()
                Next

                aPrefArray = MSGlobal.removeItem(aPrefArray, String.Empty)

                If aPrefArray Is Nothing Then
                    _MenuItemArrayAutoData.Clear()
                    Exit Sub
                End If

                ' For example, entry "5" makes this loop check "DalraRel/SybeVel/AutoData/5"
                ' before creating the item.
                For i = 0 To aPrefArray.Length - 1
                    sPrefIDPath = sPrefPath & "/" & aPrefArray(i)
                    'aPrefArray(i) must be of type int32

                    If oPrefManager.PrefExist(sPrefIDPath) Then
                        oMenuItemAutoData = New MenuItemAutoData(Me.oActApp, oActOpt)
                        oMenuItemAutoData.ID = Integer.Parse(aPrefArray(i))
                        oMenuItemAutoData.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemAutoData.refreshActMenuItem()
                        AddHandler oMenuItemAutoData.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemAutoData.WantToMoveDown, AddressOf MenuItemMoveDown
                        _MenuItemArrayAutoData.Add(oMenuItemAutoData)
                    Else
                        Me.ErrorManager.SetError("Pref """ & sPrefIDPath & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then writes every AutoData item and the AutoData ID list. The TipTap
    ''' import calls this with GlobalPref.
    ''' </summary>
    Public Sub saveAutoDataArray(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            updateShortcuts(_MenuItemArrayAutoData.ToArray())

            saveMenuItemArray(PrefPath_AutoData, _MenuItemArrayAutoData.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Persists only the order of AutoData IDs.
    ''' </summary>
    Public Sub saveJustArrayInfo_AutoData(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            saveJustArrayInfo(PrefPath_AutoData, _MenuItemArrayAutoData.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Handles MoveUp / MoveDown Event "
    ''' <summary>
    ''' Swaps the sender with its predecessor in the AutoData list and saves the order as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_AutoData(ByVal sender As MenuItemAutoData)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayAutoData Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayAutoData.Count - 1
                    If sender Is _MenuItemArrayAutoData.Item(i) AndAlso i > 0 Then
                        _MenuItemArrayAutoData.Remove(sender)
                        _MenuItemArrayAutoData.Insert(i - 1, sender)
                        saveJustArrayInfo_AutoData(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the sender with its successor in the AutoData list and saves the order as GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveDown_AutoData(ByVal sender As MenuItemAutoData)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayAutoData Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayAutoData.Count - 1
                    If sender Is _MenuItemArrayAutoData.Item(i) AndAlso i < _MenuItemArrayAutoData.Count - 1 Then
                        _MenuItemArrayAutoData.Remove(sender)
                        _MenuItemArrayAutoData.Insert(i + 1, sender)
                        saveJustArrayInfo_AutoData(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#End Region

#Region " MenuItemUmkreisSuche "
    ''' <summary>
    ''' Same steps as addSchnellSuche, applied to the UmkreisSuche list.
    ''' </summary>
    Public Sub addUmkreisSuche(ByVal oMenuItemUmkreisSuche As MenuItemUmkreisSuche)
        Try
            setValidName(oMenuItemUmkreisSuche, _MenuItemArrayUmkreisSuche.ToArray())

            oMenuItemUmkreisSuche.ID = getFreeID(enmMenuFunction.UmkreisSuche)

            AddHandler oMenuItemUmkreisSuche.WantToMoveUp, AddressOf MenuItemMoveUp
            AddHandler oMenuItemUmkreisSuche.WantToMoveDown, AddressOf MenuItemMoveDown

            _MenuItemArrayUmkreisSuche.Add(oMenuItemUmkreisSuche)

            'Bugfix 09.07.2008: Must only be called if MenuBars are correctly initialized -> use oActOpt.activate() instead of oActOpt.SybeVelInflate() in IActPlugin.Inflate().
            oMenuItemUmkreisSuche.refreshActMenuItem()

            'Bugfix 29.05.2008: Load.activate() MenuItem at the end of this function, otherwise Groups aren't working
            If oMenuItemUmkreisSuche.Enabled Then
                oMenuItemUmkreisSuche.activate()
            Else
                oMenuItemUmkreisSuche.deactivate()
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index outside 0 to Count - 1 of the UmkreisSuche list.
    ''' </summary>
    Public Function getUmkreisSuche(ByVal Index As Integer) As MenuItemUmkreisSuche
        Try
            If Not _MenuItemArrayUmkreisSuche Is Nothing Then
                If Index >= 0 And Index <= _MenuItemArrayUmkreisSuche.Count - 1 Then
                    Return _MenuItemArrayUmkreisSuche.Item(Index)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deactivates the item, removes its preference, then removes it from the UmkreisSuche list.
    ''' </summary>
    Public Sub removeUmkreisSuche(ByVal Index As Integer)
        Try
            If Not _MenuItemArrayUmkreisSuche Is Nothing AndAlso _
                (Index >= 0 And Index <= _MenuItemArrayUmkreisSuche.Count - 1) Then
                _MenuItemArrayUmkreisSuche(Index).deactivate()
                _MenuItemArrayUmkreisSuche(Index).removePref()
                _MenuItemArrayUmkreisSuche.RemoveAt(Index)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Löscht einen Menüpunkt
    ''' </summary>
    ''' <param name="oMenuItemUmkreisSuche">Zu löschender Menüpunkt</param>
    Public Sub removeUmkreisSuche(ByRef oMenuItemUmkreisSuche As MenuItemUmkreisSuche)
        ' Deactivation and preference removal happen even if the item is not found in the
        ' UmkreisSuche list.
        Try
            If Not oMenuItemUmkreisSuche Is Nothing Then
                oMenuItemUmkreisSuche.deactivate()
                oMenuItemUmkreisSuche.removePref()
                If Not _MenuItemArrayUmkreisSuche Is Nothing AndAlso _
                   _MenuItemArrayUmkreisSuche.Contains(oMenuItemUmkreisSuche) Then
                    _MenuItemArrayUmkreisSuche.Remove(oMenuItemUmkreisSuche)
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing as loadSchnellSucheArray, reading the ID list under
    ''' "DalraRel/SybeVel/UmkreisSuche".
    ''' </summary>
    Public Sub loadUmkreisSucheArray()
        Try
            Dim i As Integer
            Dim oMenuItemUmkreisSuche As MenuItemUmkreisSuche
            Dim oActItem As Act.Shared.Config.Value
            Dim aPrefArray() As String
            Dim sPrefPath As String
            Dim sPrefIDPath As String
            Dim sArray As String
            Dim sArrayInfo As String
            sPrefPath = Me.PrefPath_UmkreisSuche

            Try
                _MenuItemArrayUmkreisSuche.Clear()

                oActItem = oActApp.ActFramework.Preferences.UserPreferencesDB.GetUserPreference(sPrefPath, _
                    oActApp.ActFramework.CurrentUser.ID)
                If oActItem Is Nothing Then Exit Sub

                sArrayInfo = CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(oActItem.GetObjectValue(), GetType(String)), String)
                If sArrayInfo Is Nothing Then
                    _MenuItemArrayUmkreisSuche.Clear()
                    Exit Sub
                ElseIf Not (sArrayInfo.StartsWith("!<array>") And sArrayInfo.EndsWith("</array>")) Then
                    _MenuItemArrayUmkreisSuche.Clear()
                    Exit Sub
                End If

                sArray = sArrayInfo.Substring("!<array>".Length, _
                    sArrayInfo.Length - "!<array>".Length - "</array>".Length)

                If sArray.Trim() = String.Empty Then
                    _MenuItemArrayUmkreisSuche.Clear()
                    Exit Sub
                End If

                aPrefArray = sArray.Split(CChar(","))

                For i = 0 To aPrefArray.Length - 1
                    aPrefArray(i) = aPrefArray(i).Trim()
                Next

                aPrefArray = MSGlobal.removeItem(aPrefArray, String.Empty)

                If aPrefArray Is Nothing Then
                    _MenuItemArrayUmkreisSuche.Clear()
                    Exit Sub
                End If

                ' Each remaining entry is tried in stored order, so the list's order matches the
                ' saved order minus any skipped IDs.
                For i = 0 To aPrefArray.Length - 1
                    sPrefIDPath = sPrefPath & "/" & aPrefArray(i)
                    'aPrefArray(i) must be of type int32

                    If oPrefManager.PrefExist(sPrefIDPath) Then
                        oMenuItemUmkreisSuche = New MenuItemUmkreisSuche(Me.oActApp, oActOpt)
                        oMenuItemUmkreisSuche.ID = Integer.Parse(aPrefArray(i))
                        oMenuItemUmkreisSuche.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        oMenuItemUmkreisSuche.refreshActMenuItem()
                        AddHandler oMenuItemUmkreisSuche.WantToMoveUp, AddressOf MenuItemMoveUp
                        AddHandler oMenuItemUmkreisSuche.WantToMoveDown, AddressOf MenuItemMoveDown
                        _MenuItemArrayUmkreisSuche.Add(oMenuItemUmkreisSuche)
                    Else
                        Me.ErrorManager.SetError("Pref """ & sPrefIDPath & """ existiert nicht!")
                    End If
                Next

            Catch ex As Exception
                Me.ErrorManager.SetError(ex.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updates shortcuts, then writes every UmkreisSuche item and the UmkreisSuche ID list.
    ''' </summary>
    Public Sub saveUmkreisSucheArray(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            updateShortcuts(_MenuItemArrayUmkreisSuche.ToArray())

            saveMenuItemArray(PrefPath_UmkreisSuche, _MenuItemArrayUmkreisSuche.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Persists only the order of UmkreisSuche IDs.
    ''' </summary>
    Public Sub saveJustArrayInfo_UmkreisSuche(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            saveJustArrayInfo(PrefPath_UmkreisSuche, _MenuItemArrayUmkreisSuche.ToArray(), PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Handles MoveUp / MoveDown Event "
    ''' <summary>
    ''' Swaps the sender with its predecessor in the UmkreisSuche list and saves the order as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveUp_UmkreisSuche(ByVal sender As MenuItemUmkreisSuche)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayUmkreisSuche Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayUmkreisSuche.Count - 1
                    If sender Is _MenuItemArrayUmkreisSuche.Item(i) AndAlso i > 0 Then
                        _MenuItemArrayUmkreisSuche.Remove(sender)
                        _MenuItemArrayUmkreisSuche.Insert(i - 1, sender)
                        saveJustArrayInfo_UmkreisSuche(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the sender with its successor in the UmkreisSuche list and saves the order as
    ''' GlobalPref.
    ''' </summary>
    Private Sub MenuItemMoveDown_UmkreisSuche(ByVal sender As MenuItemUmkreisSuche)
        Try
            If Not sender Is Nothing AndAlso _
               Not _MenuItemArrayUmkreisSuche Is Nothing Then
                For i As Integer = 0 To _MenuItemArrayUmkreisSuche.Count - 1
                    If sender Is _MenuItemArrayUmkreisSuche.Item(i) AndAlso i < _MenuItemArrayUmkreisSuche.Count - 1 Then
                        _MenuItemArrayUmkreisSuche.Remove(sender)
                        _MenuItemArrayUmkreisSuche.Insert(i + 1, sender)
                        saveJustArrayInfo_UmkreisSuche(PrefOptionAttribute.PrefType.GlobalPref)
                        Exit Sub
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Gibt eine für den Menüpunkt gültige ID zurück
    ''' </summary>
    ''' <param name="oMenuFunction">Menüpunkt</param>
    ''' <remarks>Wichtig! Die Prozedur ist auch im Plugin MenuItemDefinition enthalten!</remarks>
    Public Function getFreeID(ByVal oMenuFunction As enmMenuFunction) As Integer
        Try
            Dim tmpID As Integer = 0
            ' Picks the list that matches the function and passes a snapshot array of it to the
            ' private overload. A value outside the five cases leaves tmpID at 0.
            Select Case oMenuFunction
                Case MenuItemManager.enmMenuFunction.SchnellSuche
                    tmpID = getFreeID(_MenuItemArraySchnellSuche.ToArray())
                Case MenuItemManager.enmMenuFunction.ACTReplace
                    tmpID = getFreeID(_MenuItemArrayActReplace.ToArray())
                Case MenuItemManager.enmMenuFunction.AutoNum
                    tmpID = getFreeID(_MenuItemArrayAutoNum.ToArray())
                Case MenuItemManager.enmMenuFunction.AutoData
                    tmpID = getFreeID(_MenuItemArrayAutoData.ToArray())
                Case MenuItemManager.enmMenuFunction.UmkreisSuche
                    tmpID = getFreeID(_MenuItemArrayUmkreisSuche.ToArray())
            End Select
            Return tmpID
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the smallest non-negative integer that no item in the array uses as its ID. For
    ''' example, IDs {0, 1, 3}: 0 and 1 are found, 2 is not, so the result is 2. IDs {0, 1, 2} give
    ''' 3. An empty array gives 0.
    ''' </summary>
    Private Function getFreeID(ByVal oMenuItemArray() As IMenuItemPlugin) As Integer
        Try
            Dim i As Integer = 0
            Dim bFound As Boolean

            If Not oMenuItemArray Is Nothing Then
                ' Checking 0 to Length is enough: Length items cannot cover Length + 1 distinct
                ' values, so a free value is always found within this range.
                While i <= oMenuItemArray.Length
                    bFound = False
                    For j As Integer = 0 To oMenuItemArray.Length - 1
                        If i = oMenuItemArray(j).ID Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If bFound = False Then
                        Exit While
                    End If
                    i = i + 1
                End While
            End If

            Return i
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Function

    ''' <summary>
    ''' Adds one group per module in a fixed order and fills each group from its list. Nothing is
    ''' cleared first, so the caller decides whether the list view starts empty.
    ''' </summary>
    Public Sub fillConfigListView(ByVal oListView As ListView)
        Try
            If Not oListView Is Nothing Then
                ' The group header is the module's display name from MSGlobal; the first argument
                ' is the group's key.
                Dim oGroupSchnellSuche As New ListViewGroup("GroupSchnellSuche", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.SchnellSuche))
                oListView.Groups.Add(oGroupSchnellSuche)
                fillListViewWithArray(oListView, _MenuItemArraySchnellSuche.ToArray(), oGroupSchnellSuche)

                Dim oGroupActReplace As New ListViewGroup("GroupActReplace", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTReplace))
                oListView.Groups.Add(oGroupActReplace)
                fillListViewWithArray(oListView, _MenuItemArrayActReplace.ToArray(), oGroupActReplace)

                Dim oGroupAutoNum As New ListViewGroup("GroupAutoNum", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoNum))
                oListView.Groups.Add(oGroupAutoNum)
                fillListViewWithArray(oListView, _MenuItemArrayAutoNum.ToArray(), oGroupAutoNum)

                Dim oGroupAutoData As New ListViewGroup("GroupAutoData", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoData))
                oListView.Groups.Add(oGroupAutoData)
                fillListViewWithArray(oListView, _MenuItemArrayAutoData.ToArray(), oGroupAutoData)

                Dim oGroupUmkreisSuche As New ListViewGroup("GroupUmkreisSuche", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                oListView.Groups.Add(oGroupUmkreisSuche)
                fillListViewWithArray(oListView, _MenuItemArrayUmkreisSuche.ToArray(), oGroupUmkreisSuche)

            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row per item, tagged with the given group. Nothing entries in the array are
    ''' skipped.
    ''' </summary>
    Private Sub fillListViewWithArray(ByVal oListView As ListView, ByVal oMenuItemArray() As IMenuItemPlugin, ByVal oListViewGroup As ListViewGroup)
        Try
            If Not oListView Is Nothing AndAlso _
               Not oMenuItemArray Is Nothing Then
                For i As Integer = 0 To oMenuItemArray.Length - 1
                    If Not oMenuItemArray(i) Is Nothing Then
                        Dim oListViewItem As ListViewItem = createListViewItem(oMenuItemArray(i), oListViewGroup)
                        oListView.Items.Add(oListViewItem)
                    End If
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row from an item. Columns after the name come in this order: CommandBar, menu
    ''' text, Index, function name, Description. Global items are shown in bold, and the image is
    ''' chosen by the item's function.
    ''' </summary>
    Private Function createListViewItem(ByVal oMenuItem As IMenuItemPlugin, ByVal oListViewGroup As ListViewGroup) As ListViewItem
        Try
            ' These are positions in the list view's image list, one per function. Index 0 is
            ' never assigned here.
            Const imageIndexSchnellSuche As Integer = 1
            Const imageIndexActReplace As Integer = 2
            Const imageIndexAutoNum As Integer = 3
            Const imageIndexAutoData As Integer = 4
            Const imageIndexUmkreisSuche As Integer = 5


            Dim oListViewItem As New ListViewItem
            If Not oMenuItem Is Nothing Then
                With oListViewItem
                    ' The item itself is kept in Tag, so code handling a selected or checked row
                    ' can get back to the menu item.
                    .Tag = oMenuItem
                    'Bugfix 10.10.2007: Enabled - Property korrekt füllen
                    .Checked = oMenuItem.Enabled
                    .Group = oListViewGroup
                    .Text = oMenuItem.Name
                    ' The sub-item order fixes which column each value appears in.
                    .SubItems.Add(oMenuItem.CommandBar)
                    ' Shows the dictionary's text for a known Menu key and the raw Menu value
                    ' otherwise.
                    If _MenuDictionary.ContainsKey(oMenuItem.Menu) Then
                        .SubItems.Add(_MenuDictionary(oMenuItem.Menu))
                    Else
                        .SubItems.Add(oMenuItem.Menu)
                    End If
                    .SubItems.Add(oMenuItem.Index.ToString())
                    .SubItems.Add(MenuFunctionToString(oMenuItem.MenuFunction))
                    .SubItems.Add(oMenuItem.Description)
                    ' The tooltip uses the raw Menu value and the enum name, not the translated
                    ' texts shown in the columns.
                    .ToolTipText = oMenuItem.Name & vbCrLf & _
                                   oMenuItem.CommandBar & vbCrLf & _
                                   oMenuItem.Menu & vbCrLf & _
                                   oMenuItem.Index.ToString() & vbCrLf & _
                                   oMenuItem.MenuFunction.ToString() & vbCrLf & _
                                   oMenuItem.Description
                    ' Items saved as global preferences stand out in bold; all others use regular
                    ' weight.
                    If Not oMenuItem.GlobalPref Then
                        .Font = New Font(.Font, FontStyle.Regular)
                    Else
                        .Font = New Font(.Font, FontStyle.Bold)
                    End If

                    Select Case oMenuItem.MenuFunction
                        Case enmMenuFunction.SchnellSuche
                            .ImageIndex = imageIndexSchnellSuche
                        Case enmMenuFunction.ACTReplace
                            .ImageIndex = imageIndexActReplace
                        Case enmMenuFunction.AutoNum
                            .ImageIndex = imageIndexAutoNum
                        Case enmMenuFunction.AutoData
                            .ImageIndex = imageIndexAutoData
                        Case enmMenuFunction.UmkreisSuche
                            .ImageIndex = imageIndexUmkreisSuche
                    End Select
                End With
            End If
            Return oListViewItem
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves the five lists one after another with the same preference type; each save also updates
    ''' that list's shortcuts.
    ''' </summary>
    Public Sub saveAllMenuItems(ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            ' Bugfix: MenuItems sorted in List
            Me.saveSchnellSucheArray(PrefType)
            Me.saveActReplaceArray(PrefType)
            Me.saveAutoNumArray(PrefType)
            Me.saveAutoDataArray(PrefType)
            Me.saveUmkreisSucheArray(PrefType)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each item's own preference, then the ID list as
    ''' "!&lt;array&gt;id,id,...&lt;/array&gt;". For example, IDs 0, 2 and 5 give
    ''' "!&lt;array&gt;0,2,5&lt;/array&gt;", and an empty array gives
    ''' "!&lt;array&gt;&lt;/array&gt;", which the load methods read as an empty list.
    ''' </summary>
    Private Sub saveMenuItemArray(ByVal PrefPath As String, ByVal oMenuItemArray() As IMenuItemPlugin, ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            Select Case PrefType
                Case SybeVel6.Plugin.PrefOptionAttribute.PrefType.GlobalPref
                    ' Only for GlobalPref is the existing preference at PrefPath removed first,
                    ' with True passed as the second argument. saveJustArrayInfo passes False
                    ' instead.
                    oPrefManager.PrefRemove(PrefPath, True)
            End Select

            Dim i As Integer
            Dim sArrayInfo As String
            sArrayInfo = "!<array>"
            If Not oMenuItemArray Is Nothing Then
                For i = 0 To oMenuItemArray.Length - 1
                    ' IDs are written in list order, so the stored value records the current menu
                    ' order.
                    sArrayInfo = sArrayInfo & oMenuItemArray(i).ID.ToString() & ","

                    'Bugfix 14.05.2009: ACT! 2008: Save Global MenuItems as GlobalPref
                    If Not oMenuItemArray(i).GlobalPref Then
                        ' Each item is saved by its own GlobalPref flag, independent of the
                        ' PrefType used for the ID list.
                        oMenuItemArray(i).savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA)
                    Else
                        oMenuItemArray(i).savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.ALL_DATA)
                    End If
                Next
            End If
            ' Drops the comma after the last ID. With no IDs there is no comma and the value stays
            ' "!<array>".
            sArrayInfo = sArrayInfo.TrimEnd(CChar(","))
            sArrayInfo = sArrayInfo & "</array>"
            ' Only a warning: the value is still written after the message box.
            If sArrayInfo.Length > 5000 Then MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            ' A failure while writing is shown in its own message box, so it does not reach the
            ' outer handler.
            Try
                oPrefManager.PrefSetStringValue(PrefPath, sArrayInfo, oActApp.ActFramework.CurrentUser.ID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and writes the ID list exactly like saveMenuItemArray but does not save any item
    ''' preference. Used after a reorder, when only the order has changed.
    ''' </summary>
    Private Sub saveJustArrayInfo(ByVal PrefPath As String, ByVal oMenuItemArray() As IMenuItemPlugin, ByVal PrefType As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.PrefType)
        Try
            Select Case PrefType
                Case SybeVel6.Plugin.PrefOptionAttribute.PrefType.GlobalPref
                    ' Here PrefRemove receives False as its second argument, unlike the True
                    ' passed by saveMenuItemArray.
                    oPrefManager.PrefRemove(PrefPath, False)
            End Select

            Dim i As Integer
            Dim sArrayInfo As String
            sArrayInfo = "!<array>"
            If Not oMenuItemArray Is Nothing Then
                For i = 0 To oMenuItemArray.Length - 1
                    ' For example, after moving B (ID 4) above A (ID 1) the value becomes
                    ' "!<array>4,1</array>".
                    sArrayInfo = sArrayInfo & oMenuItemArray(i).ID.ToString() & ","
                Next
            End If
            sArrayInfo = sArrayInfo.TrimEnd(CChar(","))
            sArrayInfo = sArrayInfo & "</array>"
            If sArrayInfo.Length > 5000 Then MsgBox("Unerwarteter Fehler: ArrayInfo ist länger als 5000 Zeichen. Wahrscheinlich wird beim Schreiben der Preference ein Fehler auftreten.")
            Try
                oPrefManager.PrefSetStringValue(PrefPath, sArrayInfo, oActApp.ActFramework.CurrentUser.ID, PrefType)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies each item's Enabled flag to all five lists. The lists themselves are not changed.
    ''' </summary>
    Public Sub activateAllMenuItems()
        Try
            activateMenuItems(_MenuItemArraySchnellSuche.ToArray())
            activateMenuItems(_MenuItemArrayActReplace.ToArray())
            activateMenuItems(_MenuItemArrayAutoNum.ToArray())
            activateMenuItems(_MenuItemArrayAutoData.ToArray())
            activateMenuItems(_MenuItemArrayUmkreisSuche.ToArray())
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub activateMenuItems(ByVal oMenuItemArray() As IMenuItemPlugin)
        Try
            If Not oMenuItemArray Is Nothing Then
                For i As Integer = 0 To oMenuItemArray.Length - 1
                    ' Enabled items are activated and all others deactivated, so every item ends
                    ' up in the state its flag describes.
                    If oMenuItemArray(i).Enabled Then oMenuItemArray(i).activate() Else oMenuItemArray(i).deactivate()
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each list is deactivated through a snapshot array and then cleared. The lists are empty
    ''' afterwards until a load runs again.
    ''' </summary>
    Public Sub deactivateAllMenuItems()
        Try
            deactivateMenuItems(_MenuItemArraySchnellSuche.ToArray())
            _MenuItemArraySchnellSuche.Clear()
            deactivateMenuItems(_MenuItemArrayActReplace.ToArray())
            _MenuItemArrayActReplace.Clear()
            deactivateMenuItems(_MenuItemArrayAutoNum.ToArray())
            _MenuItemArrayAutoNum.Clear()
            deactivateMenuItems(_MenuItemArrayAutoData.ToArray())
            _MenuItemArrayAutoData.Clear()
            deactivateMenuItems(_MenuItemArrayUmkreisSuche.ToArray())
            _MenuItemArrayUmkreisSuche.Clear()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates every item in the array. An exception stops the loop and the remaining items are
    ''' left as they were.
    ''' </summary>
    Private Sub deactivateMenuItems(ByVal oMenuItemArray() As IMenuItemPlugin)
        Try
            If Not oMenuItemArray Is Nothing Then
                For i As Integer = 0 To oMenuItemArray.Length - 1
                    oMenuItemArray(i).deactivate()
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls updateShortcut on every item of all five lists without saving anything.
    ''' </summary>
    Public Sub updateAllShortcuts()
        Try
            updateShortcuts(_MenuItemArraySchnellSuche.ToArray())
            updateShortcuts(_MenuItemArrayActReplace.ToArray())
            updateShortcuts(_MenuItemArrayAutoNum.ToArray())
            updateShortcuts(_MenuItemArrayAutoData.ToArray())
            updateShortcuts(_MenuItemArrayUmkreisSuche.ToArray())
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls updateShortcut on each item in order. The per-list save methods call this before
    ''' writing.
    ''' </summary>
    Private Sub updateShortcuts(ByVal oMenuItemArray() As IMenuItemPlugin)
        Try
            If Not oMenuItemArray Is Nothing Then
                For i As Integer = 0 To oMenuItemArray.Length - 1
                    oMenuItemArray(i).updateShortcut()
                Next
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Standard-Menüpunkt "TipTapCallContact" hinzufügen bzw. dessen Scriptcode aktualisieren
    ''' </summary>
    Private Sub importXMLPreferenceAutoDataTipTapCallContact()
        ' Creates the default AutoData item from an embedded XML resource if no item with its name
        ' exists in any list. If the first match is an AutoData item whose script shows neither
        ' marker string, its SourceCode is replaced from the resource. Either change is saved at
        ' once as GlobalPref.
        Dim oMenuItem As MenuItemAutoData = Nothing
        Dim aMenuItems As List(Of IMenuItemPlugin)
        Try
            ' Searches all five lists by name, ignoring case, so an item of another module with
            ' the same name also counts as present.
            aMenuItems = Me.GetMenuItems(ResSybeVel.XMLPrefNameAutoDataTipTapCallContact)
            If aMenuItems.Count = 0 Then
                ' create Menu Item
                If TryGetMenuItemAutoDataFromResourceXML(ResSybeVel.XMLPrefFileAutoDataTipTapCallContact, oMenuItem) Then
                    ' addAutoData makes the name unique, assigns a free ID, wires the move events
                    ' and activates the item before the list is saved.
                    Me.addAutoData(oMenuItem)
                    Me.saveAutoDataArray(PrefOptionAttribute.PrefType.GlobalPref)
                End If
            ElseIf TypeOf aMenuItems(0) Is MenuItemAutoData Then
                ' overwrite Menu Item SourceCode
                Dim oTmpMenuItem As MenuItemAutoData = CType(aMenuItems(0), MenuItemAutoData)
                ' The script is replaced only when both IndexOf calls return 0 or less. For
                ' example, if "#ScriptName: RunTipTap" appears at position 10, the second test is
                ' False and the item is left alone.
                If oTmpMenuItem.SourceCode.IndexOf("#Version: 1.0.0") <= 0 And _
                    oTmpMenuItem.SourceCode.IndexOf("#ScriptName: RunTipTap") <= 0 Then
                    ' Old or unknown MenuItem
                    If TryGetMenuItemAutoDataFromResourceXML(ResSybeVel.XMLPrefFileAutoDataTipTapCallContact, oMenuItem) Then
                        ' Only SourceCode is copied from the resource item; the existing item
                        ' keeps its name, ID and other settings.
                        oTmpMenuItem.SourceCode = oMenuItem.SourceCode
                        Me.saveAutoDataArray(PrefOptionAttribute.PrefType.GlobalPref)
                    End If
                Else
                    ' New MenuItem Item, no need to repair
                End If
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hole MenuItemAutoData aus XMLString
    ''' </summary>
    ''' <param name="sResource">Resource mit dem XML-String</param>
    ''' <param name="oMenuItem">MenuItemAutoData</param>
    ''' <returns>True, wenn ohne Fehler abgearbeitet; oMenuItem ist gesetzt, falls ein MenuItem gefunden wurde</returns>
    ''' <remarks>Die XML-Strings sind als Resources gepackt.</remarks>
    Private Function TryGetMenuItemAutoDataFromResourceXML(ByVal sResource As String, ByRef oMenuItem As MenuItemAutoData) As Boolean
        ' Returns True whenever no exception occurs. oMenuItem stays Nothing unless the root has
        ' exactly one child and the item from getSybeVelItems has at least one child; only that
        ' first child is used. Exceptions while reading the XML reach the caller.
        Dim bReturn As Boolean = False
        Dim oPrefMgrXML As PrefManagerXML
        Dim oXItemRoot As XmlItem
        Dim oXItemOpt As XmlItem

        oMenuItem = Nothing

        oPrefMgrXML = New PrefManagerXML
        ' The resource text is turned into a byte stream so PrefManagerXML can load it like a
        ' file.
        oXItemRoot = oPrefMgrXML.loadXML(Me.GetStreamFromString(sResource))
        If oXItemRoot.Children.Count = 1 Then
            oXItemOpt = oPrefMgrXML.getSybeVelItems(oXItemRoot)
            If oXItemOpt.Children.Count >= 1 Then
                oMenuItem = oPrefMgrXML.getMenuItemAutoData(oXItemOpt.Children(0), oActApp, oActOpt)
            End If
        End If
        bReturn = True

        Return bReturn
    End Function

    ''' <summary>
    ''' Konvertiere String into MemoryStream
    ''' </summary>
    ''' <param name="sValue">Stringwert</param>
    ''' <returns>MemoryStream</returns>
    Private Function GetStreamFromString(ByVal sValue As String) As MemoryStream
        ' Encoding.Unicode gives UTF-16 little-endian bytes, and GetBytes adds no byte order mark,
        ' so loadXML receives bare UTF-16 data.
        Return New MemoryStream(System.Text.Encoding.Unicode.GetBytes(sValue))
    End Function

    ''' <summary>
    ''' Maps each known function to its module's display name; any other value falls back to the
    ''' enum name.
    ''' </summary>
    Private Function MenuFunctionToString(ByVal lMenuFunction As enmMenuFunction) As String
        Select Case lMenuFunction
            Case enmMenuFunction.ACTReplace
                Return MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTReplace)
            Case enmMenuFunction.AutoNum
                Return MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoNum)
            Case enmMenuFunction.AutoData
                Return MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoData)
            Case enmMenuFunction.SchnellSuche
                Return MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.SchnellSuche)
            Case enmMenuFunction.UmkreisSuche
                Return MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche)
            Case Else
                Return lMenuFunction.ToString()
        End Select
    End Function

#Region " Handles MoveUp / MoveDown Event "
    ''' <summary>
    ''' Shared handler for every item's WantToMoveUp event. It routes by MenuFunction to the
    ''' matching list handler. If the sender is not of the matching class, TryCast gives Nothing and
    ''' that handler does nothing.
    ''' </summary>
    Private Sub MenuItemMoveUp(ByVal sender As IMenuItemPlugin)
        Try
            If Not sender Is Nothing Then
                Select Case sender.MenuFunction
                    Case enmMenuFunction.SchnellSuche
                        MenuItemMoveUp_SchnellSuche(TryCast(sender, MenuItemSchnellSuche))
                    Case enmMenuFunction.ACTReplace
                        MenuItemMoveUp_ActReplace(TryCast(sender, MenuItemActReplace))
                    Case enmMenuFunction.AutoNum
                        MenuItemMoveUp_AutoNum(TryCast(sender, MenuItemAutoNum))
                    Case enmMenuFunction.AutoData
                        MenuItemMoveUp_AutoData(TryCast(sender, MenuItemAutoData))
                    Case enmMenuFunction.UmkreisSuche
                        MenuItemMoveUp_UmkreisSuche(TryCast(sender, MenuItemUmkreisSuche))
                End Select
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared handler for every item's WantToMoveDown event. It routes by MenuFunction the same way
    ''' as MenuItemMoveUp.
    ''' </summary>
    Private Sub MenuItemMoveDown(ByVal sender As IMenuItemPlugin)
        Try
            If Not sender Is Nothing Then
                Select Case sender.MenuFunction
                    Case enmMenuFunction.SchnellSuche
                        MenuItemMoveDown_SchnellSuche(TryCast(sender, MenuItemSchnellSuche))
                    Case enmMenuFunction.ACTReplace
                        MenuItemMoveDown_ActReplace(TryCast(sender, MenuItemActReplace))
                    Case enmMenuFunction.AutoNum
                        MenuItemMoveDown_AutoNum(TryCast(sender, MenuItemAutoNum))
                    Case enmMenuFunction.AutoData
                        MenuItemMoveDown_AutoData(TryCast(sender, MenuItemAutoData))
                    Case enmMenuFunction.UmkreisSuche
                        MenuItemMoveDown_UmkreisSuche(TryCast(sender, MenuItemUmkreisSuche))
                End Select
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Explicit values. The order of the lists in this class (SchnellSuche, ActReplace, AutoNum, …)
    ''' differs from these numbers, and nothing here depends on their numeric order.
    ''' </summary>
    Public Enum enmMenuFunction
        SchnellSuche = 0
        AutoNum = 1
        ACTReplace = 2
        AutoData = 3
        UmkreisSuche = 4
    End Enum

#Region " IHasErrorManager "

    ''' <summary>
    ''' Returns the manager built in the constructor; the load methods record non-fatal problems
    ''' through it.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property

#End Region

End Class
