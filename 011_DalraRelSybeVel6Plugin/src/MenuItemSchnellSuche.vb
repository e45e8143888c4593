' Puts a quick-search entry into the Act application's menus and runs a search when the user
' clicks it. The constructor builds the menu item, the search helper, the error manager and the
' preference store, then loads default options into the PrefOption-marked properties.
' PrefManagerDB reads and writes those properties under a key made of a base path and the instance
' ID. activate shows the item only when the current user passes the role check, and
' refreshActMenuItem copies the option fields onto the item. A click reloads the history-type
' options, runs the search through SchnellSucheClass and saves the options back; moveUp and
' moveDown only raise events for an owner to act on.
Imports System.ComponentModel

Imports Act.Framework
Imports Act.Shared
Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.Lookup

''' <summary>
''' The PrefClass marker goes with the PrefOption attributes below, which each give a default value,
''' two preference types and a sync type that the preference store uses when loading and saving this
''' object.
''' </summary>
<PrefClass("1.0")> _
Public Class MenuItemSchnellSuche : Implements IMenuItemPlugin
    Implements Plugin.IPlugin
    Implements IHasErrorManager

#Region "Deklarationen"
    '--------------------------------------------------------

    Public Event WantToMoveUp As Plugin.IMenuItemPlugin.WantToMoveUpEventHandler Implements Plugin.IMenuItemPlugin.WantToMoveUp
    ''' <summary>
    ''' Both move events are raised with this instance as their argument by moveUp and moveDown;
    ''' this class never reorders itself, so a handler must be attached for either call to have an
    ''' effect.
    ''' </summary>
    Public Event WantToMoveDown As Plugin.IMenuItemPlugin.WantToMoveDownEventHandler Implements Plugin.IMenuItemPlugin.WantToMoveDown

    ''' <summary>
    ''' Host application from the constructor; its ActFramework supplies the role check, the
    ''' preference store and the current user ID used in every preference key.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    Private oErrorManager As IErrorManager

    'Private Modulvariablen, nicht in den Eigenschaften gekapselt
    '--------------------------------------------------------

    Private oActOpt As SybeVelManager

    ''' <summary>
    ''' Base preference key; loadPref, savePref and removePref each append "/" and the instance ID,
    ''' so every instance keeps its own set of options.
    ''' </summary>
    Private Const PrefPath_SchnellSuche As String = "DalraRel/SybeVel/SchnellSuche"
    'Preferencemanagement

    Private oPrefManager As PrefManagerDB

    'SchnellSuche Klasse

    Private oSchnellSuche As SchnellSuche.SchnellSucheClass

    'MenuItemManager
    '--------------------------------------------------------

    Private WithEvents _menuItem As Plugin.MenuItems.ActMenuItem

    'ActMenuItem Optionen
    '--------------------------------------------------------

    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.SchnellSuche
    ''' <summary>
    ''' Backing fields for the menu options below; they are filled by the preference store through
    ''' the public properties and copied onto the menu item only by refreshActMenuItem.
    ''' </summary>
    Private _GlobalPref As Boolean
    Private _NeededRole As Integer
    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/SchnellSuche/"
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    Private _oShortcut As Keys
    ''' <summary>
    ''' In the shown code activate can only clear this flag; it is set back to True only through the
    ''' Enabled property or a preference load.
    ''' </summary>
    Private _Enabled As Boolean
    Private _id As Integer

    ''' <summary>
    ''' Held as the enum but exposed as Integer through the ActRegion property, so the preference
    ''' store deals only in whole numbers.
    ''' </summary>
    Private _ActRegion As ActGlobal.ActRegion
    Private _sFieldArray() As String

    'SchnellSuche Optionen
    Private _searchHistory() As String
    ''' <summary>
    ''' Search options passed to the search on each click; _searchHistory can still be Nothing after
    ''' a load, which the click handler covers.
    ''' </summary>
    Private _phraseModus As Lookup.LookupManager.PhraseModus
    Private _SuchModus As Lookup.LookupManager.ACTSuchModus

#End Region

#Region "Structures / Enums"

#End Region

#Region "Properties - Public"

    '--------------------------------------------------------

#End Region

#Region "Properties - Implements"

    '--------------------------------------------------------

#End Region

#Region "Methods - Public"

    '--------------------------------------------------------

#End Region

#Region "Methods - Private"

    '--------------------------------------------------------

#End Region

#Region "Methods - Public - Sub New(inc. Initialize) and Finalize"

    '--- Initialize --------------------------


    '--- New ---------------------------------
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
        ' Each helper object is built in its own Try, so one failed construction does not stop
        ' the others; the helper's and the menu item's failures show a message box, and a failed
        ' field stays Nothing.
        Try
            '-------------------------------------------------

            oActApp = actApp
            oActOpt = actOpt

            Try
                oSchnellSuche = New SchnellSuche.SchnellSucheClass(oActApp)
            Catch ex As Exception
                ' A failed search helper only shows a message; oSchnellSuche then stays Nothing
                ' for the click handler.
                MSGlobal.ErrorMsgBox(ex)
            End Try


            Try
                ' The label holds the full type name, so recorded errors can be traced to this
                ' class; a failure here is swallowed and leaves the ErrorManager property
                ' returning Nothing.
                oErrorManager = New ErrorManager("Class: " + Me.GetType.FullName)
            Catch ex As Exception

            End Try
            Try
                _menuItem = New MenuItems.ActMenuItem(oActApp)
                ' The icon is set inside the same Try as the construction, so an exception from
                ' either shows one message and leaves the item without an icon.
                _menuItem.Icon = SchnellSuche.ResSchnellSuche.IconSchnellSuche()

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
            Try

                ' The store is built from the host's framework; on failure the error is recorded
                ' on the error manager rather than shown.
                oPrefManager = New PrefManagerDB(oActApp.ActFramework)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            'Einstellungen laden
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

            '-------------------------------------------------
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "Methods - Implements"

    '--- Old ---------------------------------
    Public Sub deactivate() Implements Plugin.IMenuItemPlugin.deactivate, Plugin.IPlugin.deactivate
        ' updateShortcut runs before the item is taken down, so the key the item holds at that
        ' moment is read back into _oShortcut and can be saved later.
        Try
            '-------------------------------------------------

            updateShortcut()

            _menuItem.deactivate()

            '-------------------------------------------------
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
    '--- Old ---------------------------------
    Public Sub activate() Implements Plugin.IMenuItemPlugin.activate, Plugin.IPlugin.activate
        Try
            'Wenn keine rechte dann sorge für reset oder schalte uns aus
            Dim oRoleManager As New RoleManager(oActApp.ActFramework)
            ' When the role check passes the item is activated, and if it still reports inactive
            ' the option is switched off; a failed check deactivates the item and switches it off
            ' as well.
            If oRoleManager.checkRole(_NeededRole) = True Then
                _menuItem.activate()
                If _menuItem.Activated = False Then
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

#End Region

#Region "Methods - Direct from wrapped objects"

    '--- Old ---------------------------------
    Public Sub reactivate() Implements Plugin.IPlugin.reactivate


        Try

            ' deactivate first captures the current shortcut, then activate repeats the role
            ' check, so a changed role or option takes effect.
            deactivate()
            activate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

#End Region

#Region "Methods - IMenuItemPlugin"

    '--------------------------------------------------------

#End Region

#Region "Methods - IPlugin"

    '--- Old ---------------------------------

#End Region

#Region "Methods - IHasErrorManager"

    ''' <summary>
    ''' Returns Nothing when the error manager could not be built in the constructor.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

#End Region

#Region "Properties - IPlugin"

    '--- Old ---------------------------------

#End Region

#Region "Properties - ActMenuItem Options"

    ''' <summary>
    ''' Defaults to True; on each click it decides whether the history options are saved with
    ''' SaveGlobal or SaveStandard.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements Plugin.IMenuItemPlugin.GlobalPref
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the Browse role; activate hands this value to RoleManager.checkRole.
    ''' </summary>
    <PrefOption(RoleManager.enmRoles.Browse, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NeededRole() As Integer Implements Plugin.IMenuItemPlugin.NeededRole
        Get
            Return _NeededRole
        End Get
        Set(ByVal value As Integer)
            _NeededRole = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Name() As String Implements Plugin.IMenuItemPlugin.Name
        Get
            Return _sName
        End Get
        Set(ByVal value As String)
            _sName = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Tooltip() As String Implements Plugin.IMenuItemPlugin.Tooltip
        Get
            Return _sTooltip
        End Get
        Set(ByVal value As String)
            _sTooltip = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Description() As String Implements Plugin.IMenuItemPlugin.Description
        Get
            Return _sDescription
        End Get
        Set(ByVal value As String)
            _sDescription = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property CommandBar() As String Implements Plugin.IMenuItemPlugin.CommandBar
        Get
            Return _sCommandBar
        End Get
        Set(ByVal value As String)
            _sCommandBar = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Menu() As String Implements Plugin.IMenuItemPlugin.Menu
        Get
            Return _sMenu
        End Get
        Set(ByVal value As String)
            _sMenu = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 and is copied to the menu item's Index by refreshActMenuItem.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Index() As Integer Implements Plugin.IMenuItemPlugin.Index
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Separator() As Boolean Implements Plugin.IMenuItemPlugin.Separator
        Get
            Return _bSeparator
        End Get
        Set(ByVal value As Boolean)
            _bSeparator = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a single Keys value; refreshActMenuItem turns it into the item's key array with
    ''' getKeyArray and updateShortcut turns it back with getKey.
    ''' </summary>
    <PrefOption(Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Shortcut() As Keys Implements Plugin.IMenuItemPlugin.Shortcut
        Get
            Return _oShortcut
        End Get
        Set(ByVal value As Keys)
            _oShortcut = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a private preference with the QuickChangeData sync type, unlike the other menu
    ''' options, which are standard preferences with NormalData.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean Implements Plugin.IMenuItemPlugin.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed to the SchnellSuche function; it has no setter and no PrefOption.
    ''' </summary>
    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements Plugin.IMenuItemPlugin.MenuFunction
        Get
            Return _oMenuFunction
        End Get
    End Property

    ''' <summary>
    ''' Not stored as a preference but part of every preference key and of the menu URN, so it must
    ''' be set before loadPref or refreshActMenuItem to reach this instance's entries.
    ''' </summary>
    Public Property ID() As Integer Implements Plugin.IMenuItemPlugin.ID
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    'SchnellSuche Optionen
    <PrefOption(ActGlobal.ActRegion.Contact, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property ActRegion() As Integer
        Get
            Return CInt(_ActRegion)
        End Get
        Set(ByVal value As Integer)
            ' CType casts any Integer into the enum without checking it against the defined
            ' members.
            _ActRegion = CType(value, ActGlobal.ActRegion)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to an empty array and is handed unchanged to runSchnellSuche as the list of fields.
    ''' </summary>
    <PrefOption(New String() {}, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property FieldArray() As String()
        Get
            Return _sFieldArray
        End Get
        Set(ByVal value As String())
            _sFieldArray = value
        End Set
    End Property

    ''' <summary>
    ''' Private preference with the HistoryData sync type, which is the sync type the click handler
    ''' loads and saves around each search.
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

    <PrefOption(Lookup.LookupManager.PhraseModus.exactPhrase, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property PhraseModus() As Integer
        Get
            ' Exposed as Integer for the preference store; the setter casts back to
            ' LookupManager.PhraseModus.
            Return CInt(_phraseModus)
        End Get
        Set(ByVal value As Integer)
            _phraseModus = CType(value, Lookup.LookupManager.PhraseModus)
        End Set
    End Property

    <PrefOption(Lookup.LookupManager.ACTSuchModus.Ersetzen, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> _
    Public Property SuchModus() As Integer
        Get
            Return CInt(_SuchModus)
        End Get
        Set(ByVal value As Integer)
            _SuchModus = CType(value, Lookup.LookupManager.ACTSuchModus)
        End Set
    End Property

#End Region

#Region "Properties - IMenuItemPlugin"

    '--- Old ---------------------------------

    Public ReadOnly Property Activated() As Boolean
        Get
            ' False when the menu item could not be built, instead of failing on a Nothing
            ' reference.
            Return _menuItem IsNot Nothing AndAlso _menuItem.Activated()
        End Get

    End Property

#End Region

#Region "Methods - Public"

    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, _
        ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements Plugin.IMenuItemPlugin.loadPref
        Try
            ' The key is the base path plus the instance ID, e.g. ID 3 gives
            ' "DalraRel/SybeVel/SchnellSuche/3". When the constructor calls this, _id is
            ' still 0, so the key ends in "/0".
            oPrefManager.loadComplexObject(PrefPath_SchnellSuche + "/" + _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, _
        ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements Plugin.IMenuItemPlugin.savePref
        Try
            ' Uses the same key and current user as loadPref, so a save followed by a load with
            ' matching modes returns the same values.
            oPrefManager.saveComplexObject(PrefPath_SchnellSuche + "/" + _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub removePref() Implements Plugin.IMenuItemPlugin.removePref
        Try
            ' Reads the ID property, which returns the same _id used in loadPref and savePref, so
            ' the entry removed is this instance's key.
            oPrefManager.PrefRemove(PrefPath_SchnellSuche + "/" + ID.ToString, True)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub refreshActMenuItem() Implements Plugin.IMenuItemPlugin.refreshActMenuItem
        Try

            ' An active item is deactivated, updated and activated again so the host picks up the
            ' new text, position and shortcut; an inactive item only has its values set.
            If _menuItem.Activated = True Then
                _menuItem.deactivate()
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                ' Each instance gets its own menu URN from the base and the ID, matching the
                ' per-instance preference key.
                _menuItem.URNMenu = _sURNBase + _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                _menuItem.Seperator = _bSeparator
                _menuItem.activate()
            Else
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase + _id.ToString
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

    Public Sub updateShortcut() Implements Plugin.IMenuItemPlugin.updateShortcut
        Try

            If _menuItem IsNot Nothing Then
                ' The item refreshes its shortcut first and then the result is read back, so
                ' _oShortcut follows whatever key the item now carries.
                _menuItem.updateMenuShortcut()
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveUp() Implements Plugin.IMenuItemPlugin.moveUp
        Try
            ' Any exception thrown by a handler of the event is caught here and shown as a
            ' message.
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveDown() Implements Plugin.IMenuItemPlugin.moveDown
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "Methods - Private"

    '--- Old ---------------------------------

    Private Sub mnuSchnellSuche_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click

        Try


            'Hole die Preferences die wir brauchen und starte den Command, aktualisiere evtl globale Options
            loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)

            'Wir müssen hier sicherstellen das es einen Array gibt wenn die Preferences nicht vollständig gespeichert sind
            If _searchHistory Is Nothing Then
                ' ReDim with upper bound 9 creates ten empty slots, giving the search a history
                ' array even when none was stored.
                ReDim _searchHistory(9)
            End If

            ' The current region, fields, history, modes, name and description go to the helper;
            ' the options are saved right after, so whatever the fields and arrays hold then is
            ' written back.
            oSchnellSuche.runSchnellSuche(_ActRegion, _sFieldArray, _searchHistory, _phraseModus, _SuchModus, _sName, _sDescription)

            ' With GlobalPref False the history is saved in standard mode, otherwise in global
            ' mode, in both cases limited to HistoryData.
            If _GlobalPref = False Then
                savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
            Else
                savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.HistoryData)
            End If

        Catch ex As Exception
            ' Unlike the other handlers this shows its own message box with the full exception
            ' text, stack included.
            MsgBox("Fehler beim Starten von SchnellSuche." + vbCrLf + vbCrLf + ex.ToString)
        End Try
    End Sub

#End Region

End Class
