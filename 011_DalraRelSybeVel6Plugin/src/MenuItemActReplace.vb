' Adds a search-and-replace command to the host application's menus as a plugin, keeps its menu
' settings and the user's last replace inputs in a PrefManagerDB, and starts ActReplaceClass when
' the item is clicked. The constructor builds the replace engine, error manager, menu item and
' preference manager in that order, then loads default preferences. activate checks the user's
' role before showing the item, and refreshActMenuItem copies the private fields onto the menu
' item. A click reloads the HistoryData preferences, runs the replace with them, and saves them
' back, either globally or per standard scope depending on GlobalPref.
Option Strict On
Option Explicit On
Imports Act.UI
Imports Act.UI.Core
Imports DalraRel.SybeVel6.Plugin.ActGlobal
Imports DalraRel.SybeVel6.Plugin.PrefOptionAttribute
Imports DalraRel.SybeVel6.Plugin.MSGlobal

<PrefClass("1.0")> _
Public Class MenuItemActReplace
    Implements IMenuItemPlugin, IPlugin, IHasErrorManager

    ''' <summary>
    ''' Raised by moveUp with this instance as argument, so whoever listens can reorder the menu
    ''' items; with no listener nothing happens.
    ''' </summary>
    Public Event WantToMoveUp As IMenuItemPlugin.WantToMoveUpEventHandler Implements IMenuItemPlugin.WantToMoveUp
    Public Event WantToMoveDown As IMenuItemPlugin.WantToMoveDownEventHandler Implements IMenuItemPlugin.WantToMoveDown

    ''' <summary>
    ''' Host application; its ActFramework supplies the role check, the preference store and the
    ''' current user ID used as the preference key owner.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Handed only to the ActReplaceClass constructor.
    ''' </summary>
    Private oActOpt As SybeVelManager

    ''' <summary>
    ''' Base key for this plugin's preferences; load, save and remove all append "/" and the
    ''' instance ID.
    ''' </summary>
    Private Const PrefPath_ActReplace As String = "DalraRel/SybeVel/ACTReplace"
    Private oPrefManager As PrefManagerDB
    Private oActReplace As ActReplace.ActReplaceClass
    ''' <summary>
    ''' Fixed for this class and exposed read-only through MenuFunction.
    ''' </summary>
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.ACTReplace
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/ActReplace/"

    ' Instanzenvariablen

    Private WithEvents _menuItem As MenuItems.ActMenuItem
    Private _GlobalPref As Boolean
    ''' <summary>
    ''' Compared by RoleManager.checkRole in activate; a failed check hides the item.
    ''' </summary>
    Private _NeededRole As Integer
    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    Private _oShortcut As Keys
    ''' <summary>
    ''' activate sets this to False when the role check fails or the item does not activate; no code
    ''' here sets it back to True.
    ''' </summary>
    Private _Enabled As Boolean
    Private _id As Integer
    ''' <summary>
    ''' Passed to runActReplace on each click; if still Nothing at click time it is sized to ten
    ''' empty slots first.
    ''' </summary>
    Private _searchHistory() As String
    Private _replaceHistory() As String
    Private _lastCaseSensitiv As Boolean
    Private _lastUseSeparator As Boolean
    Private _lastSeparator As String
    ''' <summary>
    ''' Stored as the enum but exposed as Integer through LastActList.
    ''' </summary>
    Private _lastActList As ActGlobal.ActList

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements IMenuItemPlugin.GlobalPref
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property

    <PrefOption(RoleManager.enmRoles.Manager, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NeededRole() As Integer Implements IMenuItemPlugin.NeededRole
        Get
            Return _NeededRole
        End Get
        Set(ByVal value As Integer)
            _NeededRole = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Name() As String Implements IMenuItemPlugin.Name
        Get
            Return _sName
        End Get
        Set(ByVal value As String)
            _sName = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Tooltip() As String Implements IMenuItemPlugin.Tooltip
        Get
            Return _sTooltip
        End Get
        Set(ByVal value As String)
            _sTooltip = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Description() As String Implements IMenuItemPlugin.Description
        Get
            Return _sDescription
        End Get
        Set(ByVal value As String)
            _sDescription = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property CommandBar() As String Implements IMenuItemPlugin.CommandBar
        Get
            Return _sCommandBar
        End Get
        Set(ByVal value As String)
            _sCommandBar = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Menu() As String Implements IMenuItemPlugin.Menu
        Get
            Return _sMenu
        End Get
        Set(ByVal value As String)
            _sMenu = value
        End Set
    End Property

    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Index() As Integer Implements IMenuItemPlugin.Index
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Separator() As Boolean Implements IMenuItemPlugin.Separator
        Get
            Return _bSeparator
        End Get
        Set(ByVal value As Boolean)
            _bSeparator = value
        End Set
    End Property

    <PrefOption(Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Shortcut() As Keys Implements IMenuItemPlugin.Shortcut
        Get
            Return _oShortcut
        End Get
        Set(ByVal value As Keys)
            _oShortcut = value
        End Set
    End Property

    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean Implements IMenuItemPlugin.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

#Region " Instanzenvariablen "
    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return Me._oMenuFunction
        End Get
    End Property

    Public Property ID() As Integer Implements IMenuItemPlugin.ID
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Tagged HistoryData, the sync type the click handler loads and saves with, so the history is
    ''' refreshed around every run.
    ''' </summary>
    <PrefOption(New String() {}, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property SearchHistory() As String()
        Get
            Return _searchHistory
        End Get
        Set(ByVal value As String())
            _searchHistory = value
        End Set
    End Property

    <PrefOption(New String() {}, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property ReplaceHistory() As String()
        Get
            Return _replaceHistory
        End Get
        Set(ByVal value As String())
            _replaceHistory = value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property LastCaseSensitiv() As Boolean
        Get
            Return _lastCaseSensitiv
        End Get
        Set(ByVal value As Boolean)
            _lastCaseSensitiv = value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property LastUseSeparator() As Boolean
        Get
            Return _lastUseSeparator
        End Get
        Set(ByVal value As Boolean)
            _lastUseSeparator = value
        End Set
    End Property

    <PrefOption(";", PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property LastSeparator() As String
        Get
            Return _lastSeparator
        End Get
        Set(ByVal value As String)
            _lastSeparator = value
        End Set
    End Property

    ''' <summary>
    ''' The preference layer sees an Integer, while the click handler passes the enum field
    ''' directly.
    ''' </summary>
    <PrefOption(ActGlobal.ActList.currentList, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property LastActList() As Integer
        Get
            Return CInt(_lastActList)
        End Get
        Set(ByVal value As Integer)
            ' CType does no range check, so any stored integer becomes an ActList value even if no
            ' member matches it.
            _lastActList = CType(value, ActGlobal.ActList)
        End Set
    End Property

#End Region

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' Each setup step has its own Try, so a failure leaves only that field as Nothing and
    ''' construction continues; a failed ActReplaceClass, for example, still yields a menu item
    ''' whose click reaches the handler's catch.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
        Try
            oActApp = actApp
            oActOpt = actOpt
            ' Instanzenvariablen initialisieren
            ' ActReplace
            Try
                oActReplace = New ActReplace.ActReplaceClass(oActApp, oActOpt)
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try

            ' ErrorManager
            Try
                ' The error manager is labelled with the runtime full type name, so a subclass
                ' would report its own name.
                oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            Catch ex As Exception

            End Try
            ' Initialisieren des Menueeintrags
            Try
                _menuItem = New MenuItems.ActMenuItem(oActApp)
                _menuItem.Icon = plugin.ActReplace.ResActReplace.IconACTReplace

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
            ' Initialisieren des Praeferenzmanagers
            Try
                oPrefManager = New PrefManagerDB(oActApp.ActFramework)
            Catch ex As Exception
                ' Failure here is recorded instead of shown, and oPrefManager stays Nothing for
                ' later load and save calls.
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try
            ' Prefs wiederherstellen
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ' Rückgabe der Aktivierung des Menüpunkts
    Public ReadOnly Property Activated() As Boolean
        Get
            ' With no menu item the plugin reports itself as not activated instead of failing.
            If Not _menuItem Is Nothing Then
                Return _menuItem.Activated
            End If
            Return False
        End Get
    End Property

    ' Methode zur Deaktivierung des Menüpunkts
    Public Sub deactivate() Implements IMenuItemPlugin.deactivate, IPlugin.deactivate
        Try
            ' The menu item's current shortcut is read back into _oShortcut before the item is
            ' deactivated, so a shortcut changed in the host UI is kept for the next savePref.
            updateShortcut()
            _menuItem.deactivate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ' Methode zur Aktivierung des Menüpunkts abhängig von der Rolle
    Public Sub activate() Implements IPlugin.activate, IMenuItemPlugin.activate
        Try
            ' A new RoleManager on each call, so the role is checked against the current user
            ' every time the item is activated.
            Dim oRoleManager As New RoleManager(oActApp.ActFramework)
            If oRoleManager.checkRole(_NeededRole) Then
                _menuItem.activate()
                ' The menu item may not activate, for example if its destination menu is unknown;
                ' Enabled is then cleared.
                If Not _menuItem.Activated Then
                    _Enabled = False
                End If
            Else
                _menuItem.deactivate()
                _Enabled = False
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            ' Deactivating first also runs updateShortcut, so the shortcut in use is saved into
            ' the field before activate rebuilds the item.
            deactivate()
            activate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region " Methoden für das direkte Einlesen und Speichern von Praeferenzen "

    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As SyncType) Implements IMenuItemPlugin.loadPref
        Try
            ' Prefs are keyed by instance ID under PrefPath_ActReplace, for example
            ' "DalraRel/SybeVel/ACTReplace/3" for ID 3. The current user's ID is passed along,
            ' which lets the PrefManagerDB keep private values per user.
            oPrefManager.loadComplexObject(PrefPath_ActReplace & "/" & _id.ToString(), Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same ID-based key as loadPref, so a save followed by a load with the same sync type
    ''' round-trips the tagged properties.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As SyncType) Implements IMenuItemPlugin.savePref
        Try
            oPrefManager.saveComplexObject(PrefPath_ActReplace & "/" & _id.ToString(), Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub removePref() Implements IMenuItemPlugin.removePref
        Try
            ' Me.ID reads the same _id field used by loadPref and savePref, so this removes the
            ' entry those two write.
            oPrefManager.PrefRemove(PrefPath_ActReplace & "/" & Me.ID.ToString(), True)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An active item is deactivated, updated and reactivated so the host redraws it with the new
    ''' values; an inactive item only stores them for the next activate.
    ''' </summary>
    Public Sub refreshActMenuItem() Implements IMenuItemPlugin.refreshActMenuItem
        Try
            If _menuItem.Activated Then
                _menuItem.deactivate()
                ' The two branches set the same eight properties; a new menu setting must be added
                ' to both to behave the same whether or not the item is showing.
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
                ' The stored Keys value becomes the menu item's key array here; updateShortcut
                ' does the reverse conversion with getKey.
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
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

    Public Sub updateShortcut() Implements IMenuItemPlugin.updateShortcut
        Try
            If Not _menuItem Is Nothing Then
                ' The menu item refreshes its own shortcut from the host first, and its key array
                ' is then converted back into a single Keys value.
                _menuItem.updateMenuShortcut()
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveUp() Implements IMenuItemPlugin.moveUp
        Try
            ' Passes Me so the listener knows which plugin instance wants to move.
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveDown() Implements IMenuItemPlugin.moveDown
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub mnuActReplace_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles _menuItem.Click
        Try


            ' Only HistoryData is reloaded, so the run starts from the stored search and replace
            ' inputs and not from whatever an earlier run left in memory.
            loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)
            If _searchHistory Is Nothing Then
                ' ReDim with upper bound 9 creates ten slots, indices 0 to 9, all Nothing.
                ReDim _searchHistory(9)
            End If
            If _replaceHistory Is Nothing Then
                ReDim _replaceHistory(9)
            End If

            ' Runs on the region returned by getCurrentActRegion for the host application, with
            ' the histories and last options; the item's name and description go along as well.
            oActReplace.runActReplace(ActGlobal.getCurrentActRegion(Me.oActApp), _
                                     _searchHistory, _
                                       _replaceHistory, _
                                     _lastCaseSensitiv, _
                                     _lastUseSeparator, _
                                      _lastSeparator, _
                                      _lastActList, _sName, _sDescription)
            ' GlobalPref picks the save scope: False saves the history with SaveStandard, True
            ' with SaveGlobal.
            If _GlobalPref = False Then
                savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
            Else
                savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.HistoryData)
            End If

        Catch ex As Exception
            ' Errors from loading, running or saving end here and are shown with the full
            ' exception text instead of through ErrorMsgBox.
            MsgBox("Fehler beim Starten von ACTReplace." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
End Class
