' Adds a menu entry that passes a set of numbering settings to AutoNumClass.runAutoNum when it is
' clicked. The public properties carry PrefOption attributes, and PrefManagerDB reads and writes
' them under a key built from the item ID. The constructor creates the helpers and loads the
' defaults. activate and deactivate attach the menu item to the host UI or remove it, depending on
' the user's role, and refreshActMenuItem copies the stored properties onto the menu item. A click
' reloads the history data, runs the numbering, stores the returned next number and saves it,
' globally or as standard depending on GlobalPref.
Imports Act.UI
Imports Act.Shared.Config
Imports Act.Shared.Windows.Forms
Imports DalraRel.SybeVel5.Plugin.AutoNum
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports Act.Shared.Utilities

<Act.Shared.Config.PrefClass("1.0")> _
Public Class MenuItemAutoNum
    Implements IMenuItemPlugin
    Implements IPlugin
    Implements IHasErrorManager

    ''' <summary>
    ''' moveUp and moveDown raise these events with this instance as the argument, so a listener
    ''' knows which entry to reorder; this class does no reordering itself.
    ''' </summary>
    Public Event WantToMoveUp As DalraRel.SybeVel5.Plugin.IMenuItemPlugin.WantToMoveUpEventHandler Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.WantToMoveUp
    Public Event WantToMoveDown As DalraRel.SybeVel5.Plugin.IMenuItemPlugin.WantToMoveDownEventHandler Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.WantToMoveDown

    'Allgemeine objektweite Deklarationen'
    Private WithEvents oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Created in the constructor and exposed through ErrorManager; the PrefManagerDB failure
    ''' handler in the constructor writes its message here, which is why it is built first.
    ''' </summary>
    Private oErrorManager As IErrorManager
    Private oActOpt As SybeVel5Manager
    'Optimum-spezifisches (mit evtl. enums)'
    Private Const PrefPath_AutoNum As String = "DalraRel/SybeVel/AutoNum"
    ''' <summary>
    ''' Shared by loadPref, savePref and removePref; if its creation fails it stays Nothing, and
    ''' those methods end in their own catch with a message box.
    ''' </summary>
    Private oPrefManager As PrefManagerDB
    Private oAutoNum As AutoNum.AutoNumClass
    ''' <summary>
    ''' Fixed to AutoNum and only exposed read-only through MenuFunction.
    ''' </summary>
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.AutoNum

    ''' <summary>
    ''' refreshActMenuItem appends the ID to build the menu URN, so ID 3 gives ".../AutoNum/3".
    ''' </summary>
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/AutoNum/"
    ''' <summary>
    ''' Declared WithEvents so that mnuAutoNum_Clicked handles its Click event.
    ''' </summary>
    Private WithEvents _menuItem As ActMenuItem
    Private _GlobalPref As Boolean
    Private _NeededRole As Integer
    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    ''' <summary>
    ''' Held as a single Keys value; ShortcutManager.getKeyArray converts it for the menu item, and
    ''' getKey converts it back in updateShortcut.
    ''' </summary>
    Private _oShortcut As System.Windows.Forms.Keys
    ''' <summary>
    ''' activate only ever sets this to False, when the role check fails or the menu item does not
    ''' report itself activated afterwards; nothing here sets it back to True.
    ''' </summary>
    Private _Enabled As Boolean
    Private _id As Integer
    Private _ActRegion As ActGlobal.ActRegion
    Private _NumField As String
    Private _Prefix As String
    Private _Suffix As String
    Private _NumLength As Integer
    Private _ShowLengthWarning As Boolean
    ''' <summary>
    ''' Passed to runAutoNum and replaced by its return value on each click, then saved with the
    ''' history data.
    ''' </summary>
    Private _NextNumber As Integer
    Private _lastActList As ActGlobal.ActList

    'Properties MenuItem'
    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, _
    PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to RoleManager.checkRole in activate to decide whether the menu item is attached or
    ''' removed.
    ''' </summary>
    <PrefOption(RoleManager.enmRoles.Manager, PrefOptionAttribute.PrefType.GlobalPref, _
    PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NeededRole() As Integer
        Get
            Return _NeededRole
        End Get
        Set(ByVal value As Integer)
            _NeededRole = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Name() As String
        Get
            Return _sName
        End Get
        Set(ByVal value As String)
            _sName = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Tooltip() As String
        Get
            Return _sTooltip
        End Get
        Set(ByVal value As String)
            _sTooltip = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Description() As String
        Get
            Return _sDescription
        End Get
        Set(ByVal value As String)
            _sDescription = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property CommandBar() As String
        Get
            Return _sCommandBar
        End Get
        Set(ByVal value As String)
            _sCommandBar = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Menu() As String
        Get
            Return _sMenu
        End Get
        Set(ByVal value As String)
            _sMenu = value
        End Set
    End Property

    ''' <summary>
    ''' Copied to the menu item's Index in refreshActMenuItem; the attribute's default is -1.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Index() As Integer
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Separator() As Boolean
        Get
            Return _bSeparator
        End Get
        Set(ByVal value As Boolean)
            _bSeparator = value
        End Set
    End Property

    <PrefOption(System.Windows.Forms.Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Shortcut() As System.Windows.Forms.Keys
        Get
            Return _oShortcut
        End Get
        Set(ByVal value As System.Windows.Forms.Keys)
            _oShortcut = value
        End Set
    End Property

    ''' <summary>
    ''' Tagged PrivatePref with QuickChangeData, unlike the other menu properties, which use
    ''' StandardPref and GlobalPref with NormalData.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction
        Get
            Return _oMenuFunction
        End Get
    End Property

    ''' <summary>
    ''' Forms part of both the preference key and the menu URN, so set it before loadPref, savePref,
    ''' removePref or refreshActMenuItem; the constructor's load runs while it is still 0.
    ''' </summary>
    Public Property ID() As Integer Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.ID
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    'Properties AutoNum
    <PrefOption(ActGlobal.ActRegion.UNKNOWN, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
Public Property ActRegion() As ActGlobal.ActRegion
        Get
            Return _ActRegion
        End Get
        Set(ByVal value As ActGlobal.ActRegion)
            _ActRegion = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NumField() As String
        Get
            Return _NumField
        End Get
        Set(ByVal value As String)
            _NumField = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Prefix() As String
        Get
            Return _Prefix
        End Get
        Set(ByVal value As String)
            _Prefix = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Suffix() As String
        Get
            Return _Suffix
        End Get
        Set(ByVal value As String)
            _Suffix = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to runAutoNum together with ShowLengthWarning; the attribute's default is 0.
    ''' </summary>
    <PrefOption(0, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NumLength() As Integer
        Get
            Return _NumLength
        End Get
        Set(ByVal value As Integer)
            _NumLength = value
        End Set
    End Property

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property ShowLengthWarning() As Boolean
        Get
            Return _ShowLengthWarning
        End Get
        Set(ByVal value As Boolean)
            _ShowLengthWarning = value
        End Set
    End Property

    ''' <summary>
    ''' Tagged HistoryData, the sync type that the click handler passes to both loadPref and
    ''' savePref, so this value and LastActList are refreshed and stored on every click.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property NextNumber() As Integer
        Get
            Return _NextNumber
        End Get
        Set(ByVal value As Integer)
            _NextNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Handed to runAutoNum; tagged PrivatePref, so it is stored separately from the global
    ''' numbering settings.
    ''' </summary>
    <PrefOption(ActGlobal.ActList.currentEntity, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property LastActList() As ActGlobal.ActList
        Get
            Return _lastActList
        End Get
        Set(ByVal value As ActGlobal.ActList)
            _lastActList = value
        End Set
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    Public ReadOnly Property Activated() As Boolean Implements DalraRel.SybeVel5.Plugin.IPlugin.Activated
        Get
            ' Returns False when the menu item could not be created in the constructor, instead of
            ' throwing.
            Return _menuItem IsNot Nothing AndAlso _menuItem.Activated
        End Get
    End Property
    'Klassenmethoden'
    '################'

    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVel5Manager)
        'Initialisiert das Menü.'
        Try
            ' Each helper below is created in its own Try, so one failure does not stop the
            ' others; a failed helper leaves its field Nothing.
            oActApp = actApp
            oActOpt = actOpt

            Try
                ' Any failure here is swallowed silently, and a later click then fails inside
                ' runAutoNum's call and shows the click handler's message.
                oAutoNum = New AutoNumClass(oActApp, oActOpt)
            Catch ex As Exception

            End Try

            Try
                oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
            Catch ex As Exception

            End Try

            Try
                _menuItem = New ActMenuItem(oActApp)
                ' The icon is set right after creation, and both steps sit in one Try, so an icon
                ' failure leaves the item created but without an icon.
                _menuItem.Icon = ResAutoNum.IconAutoNum
            Catch ex As Exception

            End Try

            Try
                oPrefManager = New PrefManagerDB(oActApp)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' Loads every sync group in defaults mode once the helpers exist; _id is still 0 here,
            ' so this uses the key ".../AutoNum/0".
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub deactivate() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.deactivate, DalraRel.SybeVel5.Plugin.IPlugin.deactivate
        Try
            ' Reads the shortcut back from the menu item before it is removed, so that a shortcut
            ' changed in the UI is kept in _oShortcut.
            updateShortcut()
            _menuItem.deactivate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.deactivate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub activate() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.activate, DalraRel.SybeVel5.Plugin.IPlugin.activate
        'Prüft ob, die Rollen übereinstimmen, in diesem Fall wird das Menü aktiviert. Sonst wird es deaktiviert	
        Try
            ' A new RoleManager is created on each call, so the role is checked against the
            ' current state every time the item is activated.
            Dim oRoleManager As New RoleManager(oActApp)
            If oRoleManager.checkRole(_NeededRole) = True Then
                'Aktivieren'
                _menuItem.activate()
                'Prüfen ob aktivierung erfolgreich'
                If _menuItem.Activated = False Then
                    ' The menu item may refuse activation; recording False here keeps Enabled
                    ' consistent with what is actually shown.
                    _Enabled = False
                End If
            Else
                'Deaktivieren'
                _menuItem.deactivate()
                _Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.activate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub reactivate()
        'Bringt das Menüelement auf den letzten Stand'
        Try
            ' deactivate runs first so the shortcut is captured and the old menu entry is removed
            ' before activate adds it again.
            deactivate()
            activate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.reactivate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The load mode and sync type are passed straight to PrefManagerDB; the constructor uses
    ''' LoadDefaults with ALL_DATA, and the click handler uses LoadNormal with HistoryData.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try

            ' The key is the base path plus the item ID, so each menu entry has its own settings.
            ' For ID 3 this gives "DalraRel/SybeVel/AutoNum/3". The current user's ID selects
            ' the per-user values.
            oPrefManager.loadComplexObject(Me.PrefPath_AutoNum & "/" & _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.loadPref()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            ' Uses the same key and user ID as loadPref, so a save followed by a load returns the
            ' same values for the given sync type.
            oPrefManager.saveComplexObject(Me.PrefPath_AutoNum & "/" & _id.ToString, Me _
            , oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.savePref()" & vbCr & vbLf & vbCr & vbLf & ex.ToString)
        End Try
    End Sub

    Public Sub removePref() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.removePref
        'Entfernt die Einstellungen'
        Try
            ' Removes the settings stored under this item's ID; the in-memory property values are
            ' left unchanged.
            oPrefManager.PrefRemove(Me.PrefPath_AutoNum & "/" & Me.ID.ToString, True)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.removePref()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub


    Public Sub refreshActMenuItem() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.refreshActMenuItem
        'Bringt das ActMenüitem auf den letzten Stand.'
        Try
            ' An active item is removed, updated and added again so the host UI shows the new
            ' values; an inactive one only gets the values, which take effect on its next
            ' activation.
            If _menuItem.Activated = True Then
                _menuItem.deactivate()

                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
                ' Converts the stored Keys value into the form the menu item expects, which is the
                ' reverse of the conversion in updateShortcut.
                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                _menuItem.Seperator = _bSeparator
                _menuItem.activate()
            Else
                'Daten aktualisieren'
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
            MsgBox("Fehler in MenuItemAutoNum.refreshActMenuItem()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub updateShortcut() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.updateShortcut
        Try
            ' Skips the update when the menu item was never created, so deactivate can still run
            ' without a menu item.
            If _menuItem Is Nothing = False Then
                _menuItem.updateMenuShortcut()
                ' updateMenuShortcut runs first so that ShortcutKey holds the current assignment
                ' before it is converted back into a Keys value.
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.updateShortcut()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub moveUp() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.moveUp
        'Löst Event aus welches alle Controls um einen Eintrag nach oben verschiebt '
        Try
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.moveUp()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub moveDown() Implements DalraRel.SybeVel5.Plugin.IMenuItemPlugin.moveDown
        'Löst Event aus welches alle Controls um einen Eintrag nach unten verschiebt '
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemAutoNum.moveDown()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub


    'Eigentlichen Funktionen'
    '#######################'
    Private Sub mnuAutoNum_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click
        ' Reloads the history data from storage first, so the run starts from the stored next
        ' number rather than from a stale value kept in memory.
        Try
            'PrefManagerDB aktualisieren'
            loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)

            'AutoNumStarten'
            _NextNumber = oAutoNum.runAutoNum(_ActRegion, _NumField, _Prefix, _Suffix, _NumLength _
            , _ShowLengthWarning, _NextNumber, _lastActList, _sName, _sDescription)

            'Sichern'
            If _GlobalPref = False Then
                savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
            Else
                savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.HistoryData)
            End If

        Catch ex As Exception
            ' Any failure in loading, running or saving ends here; if the run throws, the save is
            ' skipped and the previous next number stays stored.
            MsgBox("Fehler beim Starten von AutoNum." & vbCr & vbLf & vbCr & vbLf & ex.ToString)
        End Try
    End Sub

End Class
