' Puts an auto-numbering command into the host application's menus and, when the command is
' clicked, runs the AutoNum worker with settings kept in the preference database. The constructor
' builds the worker, the error manager, the menu item and the preference manager, then loads
' default settings. activate checks the user's role before the item is shown. refreshActMenuItem
' copies the stored display settings onto the item. On each click, history data is reloaded, the
' numbering runs, and the returned next number is saved back, either globally or per user as
' GlobalPref decides.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Design


Imports Act.UI
Imports Act.Framework
Imports Act.Shared

''' <summary>
''' The whole instance is passed to the preference manager as Me, so the property values below are
''' what get loaded and saved under this item's path.
''' </summary>
<PrefClass("1.0")> _
Public Class MenuItemAutoNum
    Implements IMenuItemPlugin, IPlugin, IHasErrorManager

    ''' <summary>
    ''' Raised only by moveUp with this instance as argument; this class never changes _Index
    ''' itself, so any reordering is up to whoever handles the event.
    ''' </summary>
    Public Event WantToMoveUp As IMenuItemPlugin.WantToMoveUpEventHandler Implements IMenuItemPlugin.WantToMoveUp
    Public Event WantToMoveDown As IMenuItemPlugin.WantToMoveDownEventHandler Implements IMenuItemPlugin.WantToMoveDown

    Private WithEvents oActApp As ActApplication
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Handed unchanged to the AutoNum worker in the constructor.
    ''' </summary>
    Private oActOpt As SybeVelManager

    ''' <summary>
    ''' Base of every preference key; loadPref, savePref and removePref each append "/" and the ID.
    ''' </summary>
    Const PrefPath_AutoNum As String = "DalraRel/SybeVel/AutoNum"

    Private oPrefManager As PrefManagerDB

    'Hauptklasse bzw. Worker
    Private oAutoNum As AutoNum.AutoNumClass

#Region "Attribuse"
    ''' <summary>
    ''' Fixed for this class and exposed read-only through MenuFunction.
    ''' </summary>
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.AutoNum
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/AutoNum/"
    ''' <summary>
    ''' Declared WithEvents so that mnuAutoNum_Clicked can handle its Click event.
    ''' </summary>
    Private WithEvents _menuItem As DalraRel.SybeVel6.Plugin.MenuItems.ActMenuItem

    Private _GlobalPref As Boolean
    ''' <summary>
    ''' Compared against the current user by RoleManager.checkRole in activate.
    ''' </summary>
    Private _NeededRole As Integer

    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    ''' <summary>
    ''' Kept as a Keys value; ShortcutManager converts it to the menu item's key array in
    ''' refreshActMenuItem and back again in updateShortcut.
    ''' </summary>
    Private _oShortcut As Keys

    ''' <summary>
    ''' Cleared by activate when the role check fails or the item could not be activated; no shown
    ''' code sets it back to True except the setter.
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
    ''' Passed to runAutoNum on each click and then replaced by the value that call returns.
    ''' </summary>
    Private _NextNumber As Integer

    Private _lastActList As ActGlobal.ActList

#End Region

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ' Methods
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVelManager)

        Try
            Me.oActApp = actApp
            oActOpt = actOpt

            ' If the worker cannot be built, the error is shown and construction goes on, so
            ' oAutoNum stays Nothing and a later click ends in the click handler's error message.
            Try
                oAutoNum = New AutoNum.AutoNumClass(oActApp, oActOpt)
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try

            'Initialisierung des ErrorManagers
            Try
                oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            Catch ex As Exception

            End Try

            'Initialisierung des MenuItem und des Icons
            Try
                ' The icon is set in the same Try block, so a failure here leaves _menuItem
                ' Nothing, which updateShortcut and Activated both check for.
                _menuItem = New MenuItems.ActMenuItem(oActApp)
                _menuItem.Icon = DalraRel.SybeVel6.Plugin.AutoNum.ResAutoNum.IconAutoNum
            Catch ex As Exception
                ErrorMsgBox(ex)
            End Try

            Try
                oPrefManager = New PrefManagerDB(oActApp.ActFramework)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try



            ' Nothing has set ID yet, so _id is still 0 and the defaults come from
            ' "DalraRel/SybeVel/AutoNum/0".
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

#Region "Public Interface Implementation"

    ''' <summary>
    ''' The shortcut is read back from the live menu item before the item is taken down, so that a
    ''' savePref that follows stores the shortcut the item actually had.
    ''' </summary>
    Public Sub deactivate() Implements IMenuItemPlugin.deactivate, IPlugin.deactivate
        'updateShortCut wird nur aufgerufen, wo es sinnvoll ist!
        Try
            updateShortcut()
            _menuItem.deactivate()

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub activate() Implements IMenuItemPlugin.activate, IPlugin.activate

        Try

            'CheckRole
            Dim oRoleManager As New RoleManager(oActApp.ActFramework)
            ' If the role check fails, the item is removed as well as disabled, so an item that
            ' was already showing disappears.
            If oRoleManager.checkRole(_NeededRole) Then
                _menuItem.activate()

                'Wenn Activated = false ist, dann ist das MenuItem nicht an der richtigen Stelle,
                'damit wird es nicht aktiviert, und wir setzten enabled auf false, damit es gleich beim Start
                'nach einem Update deactiviert wird.
                If Not _menuItem.Activated Then
                    Me._Enabled = False
                End If
            Else
                _menuItem.deactivate()
                _Enabled = False
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' deactivate runs first, which also captures the shortcut, and activate then re-checks the
    ''' role.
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
    ''' Because Me is the target object, the loaded values arrive through the property setters of
    ''' this instance.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As dalraRel.SybeVel6.Plugin.PrefManagerDB.LoadMode, ByVal oSyncPriority As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.loadPref


        Try
            ' Settings are keyed per menu item. For example, ID 3 gives
            ' "DalraRel/SybeVel/AutoNum/3". savePref and removePref must build the same path.
            oPrefManager.loadComplexObject(PrefPath_AutoNum & "/" & _id.ToString(), Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same path as loadPref. The caller chooses whether the save is standard or global.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As dalraRel.SybeVel6.Plugin.PrefManagerDB.SaveMode, ByVal oSyncPriority As DalraRel.SybeVel6.Plugin.PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.savePref

        Try
            oPrefManager.saveComplexObject(PrefPath_AutoNum & "/" & _id.ToString(), Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub removePref() Implements IMenuItemPlugin.removePref

        Try
            ' ID returns _id, so this removes the same record that loadPref and savePref use.
            oPrefManager.PrefRemove(PrefPath_AutoNum & "/" & ID.ToString(), True)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the stored name, tooltip, placement, index, shortcut and separator onto the menu
    ''' item.
    ''' </summary>
    Public Sub refreshActMenuItem() Implements IMenuItemPlugin.refreshActMenuItem
        Try
            ' An active item is taken down, changed and put back so that the new placement takes
            ' effect. An inactive item only gets its properties set and stays inactive until
            ' activate runs.
            If _menuItem.Activated Then
                _menuItem.deactivate()

                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString()
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip

                _menuItem.Index = _Index

                ' Converts the stored Keys value into the key array form that the menu item uses.
                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)

                _menuItem.Seperator = _bSeparator

                _menuItem.activate()
            Else
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString()
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip

                _menuItem.Index = _Index

                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)

                _menuItem.Seperator = _bSeparator
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub updateShortcut() Implements IMenuItemPlugin.updateShortcut
        Try
            ' _menuItem stays Nothing if creating it in the constructor threw; the constructor
            ' shows that error.
            If Not _menuItem Is Nothing Then
                _menuItem.updateMenuShortcut()
                ' Converts the menu item's key array back into a Keys value so it can be saved
                ' with the other settings.
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises the event; the item's position does not change here.
    ''' </summary>
    Public Sub moveUp() Implements IMenuItemPlugin.moveUp
        Try
            'WantToMoveUpEvent
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveDown() Implements IMenuItemPlugin.moveDown
        Try
            'WantToMoveDownEvent
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "ActMenuItemClick"


    ''' <summary>
    ''' The order matters: history data is reloaded first so the run starts from the stored counter
    ''' rather than the copy held in memory. runAutoNum then returns the new next number, and
    ''' savePref writes it back.
    ''' </summary>
    Private Sub mnuAutoNum_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click
        Try
            'Execute User Function with current Parameters
            '    * Entitytyp
            '    * UrColumn
            '    * Suffix
            '    * Preffix
            '    * lastMenuItem
            '    * NumFill
            '    * Iteration

            'AutoNum Ausführen
            loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)
            'also: RegisteredName, Desciption

            _NextNumber = oAutoNum.runAutoNum(_ActRegion, _NumField, _Prefix, _Suffix, _NumLength, _ShowLengthWarning, _NextNumber, _lastActList, _sName, _sDescription)

            ' GlobalPref picks the save mode, so a global item writes its new counter with
            ' SaveGlobal instead of SaveStandard.
            If Not _GlobalPref Then
                savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
            Else
                savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.HistoryData)
            End If
        Catch ex As Exception
            ' An exception from loading or running skips the save, so the stored next number stays
            ' as it was. The full exception text is shown to the user.
            MsgBox("Fehler beim Starten von AutoNum." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Read after every run to decide whether the history data is saved with SaveGlobal or
    ''' SaveStandard.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements IMenuItemPlugin.GlobalPref
        Get
            Return Me._GlobalPref
        End Get

        Set(ByVal Value As Boolean)
            Me._GlobalPref = Value
        End Set
    End Property

    ''' <summary>
    ''' The role that activate requires; users without it get the item removed and Enabled cleared.
    ''' </summary>
    <PrefOption(RoleManager.enmRoles.Manager, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
  Public Property NeededRole() As Integer Implements IMenuItemPlugin.NeededRole
        Get
            Return Me._NeededRole
        End Get

        Set(ByVal Value As Integer)
            Me._NeededRole = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Name() As String Implements IMenuItemPlugin.Name
        Get
            Return Me._sName
        End Get

        Set(ByVal Value As String)
            Me._sName = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property Tooltip() As String Implements IMenuItemPlugin.Tooltip
        Get
            Return Me._sTooltip
        End Get

        Set(ByVal Value As String)
            Me._sTooltip = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property Description() As String Implements IMenuItemPlugin.Description
        Get
            Return Me._sDescription
        End Get

        Set(ByVal Value As String)
            Me._sDescription = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property CommandBar() As String Implements IMenuItemPlugin.CommandBar
        Get
            Return Me._sCommandBar
        End Get

        Set(ByVal Value As String)
            Me._sCommandBar = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property Menu() As String Implements IMenuItemPlugin.Menu
        Get
            Return Me._sMenu
        End Get

        Set(ByVal Value As String)
            Me._sMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied onto the menu item's Index by refreshActMenuItem.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property Index() As Integer Implements IMenuItemPlugin.Index
        Get
            Return Me._Index
        End Get

        Set(ByVal Value As Integer)
            Me._Index = Value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property Separator() As Boolean Implements IMenuItemPlugin.Separator
        Get
            Return Me._bSeparator
        End Get

        Set(ByVal Value As Boolean)
            Me._bSeparator = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by updateShortcut from the live menu item, and applied back to the item by
    ''' refreshActMenuItem.
    ''' </summary>
    <PrefOption(Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
      Public Property Shortcut() As Keys Implements IMenuItemPlugin.Shortcut
        Get
            Return Me._oShortcut
        End Get

        Set(ByVal Value As Keys)
            Me._oShortcut = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides LastActList, the only property given PrivatePref for both scope arguments.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
      Public Property Enabled() As Boolean Implements IMenuItemPlugin.Enabled
        Get
            Return Me._Enabled
        End Get

        Set(ByVal Value As Boolean)
            Me._Enabled = Value
        End Set
    End Property

    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return Me._oMenuFunction
        End Get
    End Property

    ''' <summary>
    ''' Key for both the preference path and the menu URN. Changing it after a load makes later
    ''' saves go to a different record.
    ''' </summary>
    Public Property ID() As Integer Implements IMenuItemPlugin.ID
        Get
            Return Me._id
        End Get

        Set(ByVal Value As Integer)
            Me._id = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the menu item was never created, instead of failing on Nothing.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean
        Get
            If Not _menuItem Is Nothing Then
                Return _menuItem.Activated
            Else
                Return False
            End If
        End Get
    End Property

    'Eigene Properties beginnen hier!
    <PrefOption(ActGlobal.ActRegion.UNKNOWN, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property ActRegion() As Integer
        Get
            Return _ActRegion
        End Get

        Set(ByVal Value As Integer)
            Me._ActRegion = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NumField() As String
        Get
            Return _NumField
        End Get

        Set(ByVal Value As String)
            Me._NumField = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Prefix() As String
        Get
            Return _Prefix
        End Get

        Set(ByVal Value As String)
            Me._Prefix = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Suffix() As String
        Get
            Return _Suffix
        End Get

        Set(ByVal Value As String)
            Me._Suffix = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to runAutoNum together with ShowLengthWarning.
    ''' </summary>
    <PrefOption(0, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NumLength() As Integer
        Get
            Return _NumLength
        End Get

        Set(ByVal Value As Integer)
            Me._NumLength = Value
        End Set
    End Property

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property ShowLengthWarning() As Boolean
        Get
            Return _ShowLengthWarning
        End Get

        Set(ByVal Value As Boolean)
            Me._ShowLengthWarning = Value
        End Set
    End Property

    ''' <summary>
    ''' Marked HistoryData like LastActList, so it is among the values reloaded before a run and
    ''' saved after it.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property NextNumber() As Integer
        Get
            Return _NextNumber
        End Get

        Set(ByVal Value As Integer)
            Me._NextNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer over an ActList field. The setter converts implicitly and checks nothing,
    ''' as with ActRegion.
    ''' </summary>
    <PrefOption(ActGlobal.ActList.currentEntity, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property LastActList() As Integer
        Get
            Return _lastActList
        End Get

        Set(ByVal Value As Integer)
            Me._lastActList = Value
        End Set
    End Property

#End Region

End Class
