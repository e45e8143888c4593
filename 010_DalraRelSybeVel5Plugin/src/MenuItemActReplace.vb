' Adds a configurable menu entry to the Act application that, when clicked, runs the
' search-and-replace routine of ActReplaceClass on the current Act region. The constructor builds
' the replace engine, error manager, menu item and pref manager, then loads default preferences.
' activate and deactivate show or remove the entry depending on the user's role. Preferences are
' stored under a path ending in the item's ID and are split into sync groups, so the click handler
' can reload and save only the history group around each run. refreshActMenuItem copies the stored
' standard preferences onto the menu item, and re-registers the item when it is already shown.
Imports System.Windows.Forms

Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.ActReplace

''' <summary>
''' The object itself is passed to PrefManagerDB as the target in loadPref and savePref, with its
''' PrefOption-marked properties as the settings. ID carries no PrefOption attribute, unlike the
''' properties around it.
''' </summary>
<PrefClass("1.0")>Public Class MenuItemActReplace
    Implements IMenuItemPlugin
#Region "Declarations"

#Region "Events"
    'necessary (otherwise: user.RaiseEvent -> compiler error)
    Public Event WantToMoveUp(ByVal sender As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveUp
    ''' <summary>
    ''' Raised only by moveUp and moveDown, with the item itself as sender. Nothing in this class
    ''' changes Index in response, so any reordering happens in whoever handles these events.
    ''' </summary>
    Public Event WantToMoveDown(ByVal sender As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveDown
#End Region

    ''' <summary>
    ''' Host application. It is handed to the replace engine, the menu item, the pref manager and
    ''' the role manager, and supplies the current user's ID for every preference call.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Stays Nothing if creating ErrorManager throws in New, because that exception is caught and
    ''' ignored there.
    ''' </summary>
    Private oErrorManager As IErrorManager

    Private oActOpt As SybeVel5Manager

    ''' <summary>
    ''' Root of the preference path. loadPref, savePref and removePref each append "/" and the item
    ''' ID to it.
    ''' </summary>
    Const PrefPath_ActReplace As String = "DalraRel/SybeVel/ACTReplace"
    Private oPrefManager As PrefManagerDB

    '========================================
    ' Optionen
    Private oActReplace As ActReplace.ActReplaceClass
    '========================================

#Region "Plugin-Variables"

    ''' <summary>
    ''' Declared WithEvents so mnuActReplace_Clicked can handle its Click event. It stays Nothing if
    ''' creation fails in New, and Activated checks for that case.
    ''' </summary>
    Private WithEvents _menuItem As MenuItems.ActMenuItem

    ''' <summary>
    ''' Fixed function kind, exposed read-only through MenuFunction and never reassigned in this
    ''' class.
    ''' </summary>
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.ACTReplace
    'base for each menu-button
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/ActReplace/"
#End Region

#Region "Pref-Variables"
    ' Global preference
    Private _GlobalPref As Boolean
    ''' <summary>
    ''' Role level that activate passes to RoleManager.checkRole before it shows the entry.
    ''' </summary>
    Private _NeededRole As Integer

    ' Standard preferences
    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    ''' <summary>
    ''' Brought back in line with the live menu item by updateShortcut, which reads back the key
    ''' currently assigned to the entry.
    ''' </summary>
    Private _oShortcut As Keys

    ' Private preferences
    Private _Enabled As Boolean
    Private _id As Integer
    ''' <summary>
    ''' Search and replace histories handed to the replace routine. The click handler swaps Nothing
    ''' for a ten-slot array before it uses them.
    ''' </summary>
    Private _searchHistory As String()
    Private _replaceHistory As String()
    ''' <summary>
    ''' Last-used dialog options. They are reloaded from the HistoryData group before each run and
    ''' saved back after it.
    ''' </summary>
    Private _lastCaseSensitiv As Boolean
    Private _lastUseSeparator As Boolean
    Private _lastSeparator As String
    Private _lastActList As ActGlobal.ActList

#End Region

#End Region

#Region "Properties"
    ' Plugin
    ReadOnly Property ErrorManager() As IErrorManager Implements IPlugin.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ReadOnly Property Activated() As Boolean Implements IPlugin.Activated
        Get
            ' Returns False when the menu item was never created, so callers do not need their own
            ' Nothing check.
            Return _menuItem IsNot Nothing AndAlso _menuItem.Activated
        End Get
    End Property

    ' Global preference
    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Property GlobalPref() As Boolean
        Get
            Return _GlobalPref
        End Get
        Set(ByVal Value As Boolean)
            _GlobalPref = Value
        End Set
    End Property
    <PrefOption(RoleManager.enmRoles.Manager, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property NeededRole() As Integer
        Get
            Return _NeededRole
        End Get
        Set(ByVal Value As Integer)
            _NeededRole = Value
        End Set
    End Property

    ' Standard preferences
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Name() As String Implements IMenuItemPlugin.Name
        Get
            Return _sName
        End Get
        Set(ByVal Value As String)
            _sName = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Tooltip() As String Implements IMenuItemPlugin.Tooltip
        Get
            Return _sTooltip
        End Get
        Set(ByVal Value As String)
            _sTooltip = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Description() As String Implements IMenuItemPlugin.Description
        Get
            Return _sDescription
        End Get
        Set(ByVal Value As String)
            _sDescription = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property CommandBar() As String Implements IMenuItemPlugin.CommandBar
        Get
            Return _sCommandBar
        End Get
        Set(ByVal Value As String)
            _sCommandBar = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Menu() As String Implements IMenuItemPlugin.Menu
        Get
            Return _sMenu
        End Get
        Set(ByVal Value As String)
            _sMenu = Value
        End Set
    End Property

    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Index() As Integer Implements IMenuItemPlugin.Index
        Get
            Return _Index
        End Get
        Set(ByVal Value As Integer)
            _Index = Value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Separator() As Boolean Implements IMenuItemPlugin.Separator
        Get
            Return _bSeparator
        End Get
        Set(ByVal Value As Boolean)
            _bSeparator = Value
        End Set
    End Property

    <PrefOption(Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Property Shortcut() As Keys Implements IMenuItemPlugin.Shortcut
        Get
            Return _oShortcut
        End Get
        Set(ByVal Value As Keys)
            _oShortcut = Value
        End Set
    End Property

    ' Private preferences
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Property Enabled() As Boolean Implements IMenuItemPlugin.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property
    ' Getter for MenuFunction
    ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return _oMenuFunction
        End Get
    End Property
    ''' <summary>
    ''' Selects which preference set and which menu URN this item uses. A change takes effect on the
    ''' next load, save, remove or refresh, because each of these builds its path or URN from _id.
    ''' </summary>
    Property ID() As Integer Implements IMenuItemPlugin.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As Integer)
            _id = Value
        End Set
    End Property
    ''' <summary>
    ''' Each history option, both arrays and the three last-used values, uses SyncType.HistoryData.
    ''' The click handler therefore loads and saves them together as one group.
    ''' </summary>
    <PrefOptionAttribute(New String() {}, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.HistoryData)> Public Property SearchHistory() As String()
        Get
            Return _searchHistory
        End Get
        Set(ByVal Value As String())
            _searchHistory = Value
        End Set
    End Property
    <PrefOptionAttribute(New String() {}, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.HistoryData)> Public Property ReplaceHistory() As String()
        Get
            Return _replaceHistory
        End Get
        Set(ByVal Value As String())
            _replaceHistory = Value
        End Set
    End Property
    <PrefOptionAttribute(False, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.HistoryData)> Public Property LastCaseSensitiv() As Boolean
        Get
            Return _lastCaseSensitiv
        End Get
        Set(ByVal Value As Boolean)
            _lastCaseSensitiv = Value
        End Set
    End Property
    <PrefOptionAttribute(False, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.HistoryData)> Public Property LastUseSeparator() As Boolean
        Get
            Return _lastUseSeparator
        End Get
        Set(ByVal Value As Boolean)
            _lastUseSeparator = Value
        End Set
    End Property
    <PrefOptionAttribute(";", _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.HistoryData)> Public Property LastSeparator() As String
        Get
            Return _lastSeparator
        End Get
        Set(ByVal Value As String)
            _lastSeparator = Value
        End Set
    End Property
    <PrefOptionAttribute(ActGlobal.ActList.currentList, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.PrefType.PrivatePref, _
    PrefOptionAttribute.SyncType.HistoryData)> Public Property LastActList() As ActGlobal.ActList
        Get
            Return _lastActList
        End Get
        Set(ByVal Value As ActGlobal.ActList)
            _lastActList = Value
        End Set
    End Property

#End Region

#Region "Constructors and Destructors"
    ''' <summary>
    ''' actApp is taken ByRef, but only its value is stored.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, _
                   ByVal actOpt As SybeVel5Manager)
        ' Each dependency is created inside its own Try, so a failure in one does not stop the
        ' others from being built.
        Try
            oActApp = actApp
            oActOpt = actOpt

            Try
                oActReplace = New ActReplace.ActReplaceClass(oActApp, oActOpt)
            Catch ex As Exception
                MsgBox("ActReplaceClass konnte nicht initialisiert werden." & vbNewLine & vbNewLine & ex.ToString)
            End Try

            Try
                oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            Catch ex As Exception

            End Try

            '========================================
            ' Optionen
            '========================================
            Try
                _menuItem = New ActMenuItem(oActApp)
                _menuItem.Icon = ResActReplace.IconACTReplace
            Catch ex As Exception

            End Try

            ' Created last because loadPref, called right after, goes through it. _id is still 0
            ' at this point, so the path passed for the defaults ends in "/0".
            Try
                oPrefManager = New PrefManagerDB(oActApp)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            '========================================
            ' Load defaults
            loadPref(PrefManagerDB.LoadMode.LoadDefaults)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ' deactivate
    Public Sub deactivate() Implements IPlugin.deactivate, IMenuItemPlugin.deactivate
        ' The shortcut is read back first, so a key changed while the entry was shown is kept in
        ' _oShortcut before the entry is removed.
        Try
            ' Update Shortcut in preferences
            updateShortcut()

            _menuItem.deactivate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ' activate
    Public Sub activate() Implements IPlugin.activate, IMenuItemPlugin.activate
        Try
            'Chekc for the matching user role, ms is only activated when the user has sufficient rights
            Dim roleMngr As New RoleManager(oActApp)
            ' Only a passing role check lets the entry be shown. In either failing case _Enabled
            ' is cleared, and nothing in this method sets it back to True.
            If roleMngr.checkRole(_NeededRole) = True Then
                _menuItem.activate()
                ' The menu item can stay inactive after activate(), so its Activated flag is read
                ' again afterwards.
                If _menuItem.Activated = False Then
                    _Enabled = False
                End If
            Else
                _menuItem.deactivate()
                _Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs deactivate first, so the current shortcut is captured in _oShortcut, and then repeats
    ''' the role check by calling activate.
    ''' </summary>
    Public Sub reactivate()
        Try
            deactivate()
            activate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The pref path ends in the item number, so each menu item keeps its own set. With _id = 3 the
    ''' path is "DalraRel/SybeVel/ACTReplace/3". By default every sync group is loaded.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, _
                        Optional ByVal oSyncPriority As PrefOptionAttribute.SyncType = PrefOptionAttribute.SyncType.ALL_DATA)
        ' Preferences are read for the current user's ID, so private values such as the histories
        ' are kept per user. Any exception, including one caused by a missing pref manager, ends
        ' in a message box instead of propagating to the caller.
        Try
            ' Load Menu_X_... Prefs
            oPrefManager.loadComplexObject(PrefPath_ActReplace & "/" & _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.loadPref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' By default this saves only the NormalData group, unlike loadPref, whose default is every
    ''' group. The caller chooses SaveStandard or SaveGlobal.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, _
                        Optional ByVal oSyncPriority As PrefOptionAttribute.SyncType = PrefOptionAttribute.SyncType.NormalData)
        Try
            ' Save Menu_X_... Prefs
            oPrefManager.saveComplexObject(PrefPath_ActReplace & "/" & _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.savePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Goes through the ID property, which returns the same _id that load and save use, so it
    ''' targets the same preference path.
    ''' </summary>
    Public Sub removePref()
        Try
            ' remove Menu_X_... Prefs
            oPrefManager.PrefRemove(PrefPath_ActReplace & "/" & ID.ToString, True)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.removePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub refreshActMenuItem()
        Try
            If _menuItem.Activated = True Then
                _menuItem.deactivate()

                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
                ' Converts the Keys value into the key-array form the menu item uses.
                ' updateShortcut performs the reverse conversion with getKey.
                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                _menuItem.Seperator = _bSeparator

                _menuItem.activate()
            Else
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                _menuItem.Seperator = _bSeparator
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.refreshActMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the menu item to refresh its shortcut, then converts the result back to a Keys value,
    ''' so a later savePref stores the key the entry currently has.
    ''' </summary>
    Public Sub updateShortcut()
        Try
            If _menuItem IsNot Nothing Then
                _menuItem.updateMenuShortcut()
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.updateShortcut()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Item functions"
    ''' <summary>
    ''' Only raises WantToMoveUp. This item's own Index stays unchanged here.
    ''' </summary>
    Public Sub moveUp()
        Try
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.moveUp()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises WantToMoveDown. As with moveUp, the item leaves its own Index unchanged.
    ''' </summary>
    Public Sub moveDown()
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemActReplace.moveDown()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Menu commands"

    ''' <summary>
    ''' Only the HistoryData group is reloaded before the run, so the latest saved histories and
    ''' options are used while the name, shortcut and menu placement stay as they are.
    ''' </summary>
    Private Sub mnuActReplace_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click
        Try
            ' Load ActReplace prefs
            loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)

            ' New String(9) {} has an upper bound of 9, which gives ten slots, all Nothing. It is
            ' used only when no history has been stored yet.
            If _searchHistory Is Nothing Then _searchHistory = New String(9) {}
            If _replaceHistory Is Nothing Then _replaceHistory = New String(9) {}
            ' The arrays are passed as references, so any changes the routine makes to their
            ' elements show up in the fields saved below. The target region comes from
            ' ActGlobal.getCurrentActRegion.
            oActReplace.runActReplace(ActGlobal.getCurrentActRegion(oActApp), _
                                                      _searchHistory, _
                                                      _replaceHistory, _
                                                      _lastCaseSensitiv, _
                                                      _lastUseSeparator, _
                                                      _lastSeparator, _
                                                      _lastActList, _
                                                      _sName, _
                                                      _sDescription)

            ' Save ActReplace prefs
            If _GlobalPref = False Then
                ' Only the HistoryData group is written back. It is saved in global mode when
                ' GlobalPref is set, and as a standard save otherwise.
                savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
            Else
                savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.HistoryData)
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Starten von ACTReplace." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region
End Class
