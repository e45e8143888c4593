' Puts a quick-search command onto an ACT menu and runs the search when the command is clicked.
' The constructor builds the search object, an error manager, the ACT menu item and a database
' preference manager, then loads default values into the PrefOption properties. Each item stores
' its preferences under PrefPath_SchnellSuche plus "/" plus its ID, so several items can keep
' separate settings. refreshActMenuItem copies the properties into the menu item, and activate
' registers the item only when the user holds NeededRole. A click reloads the history preferences,
' runs the search and saves the history back; most methods show errors in a message box instead of
' rethrowing them.
Imports System.Windows.Forms
Imports Act.UI
Imports Act.Shared.Collections

<PrefClass("1.0")> _
Public Class MenuItemSchnellSuche
    Implements IMenuItemPlugin, IPlugin, IHasErrorManager

#Region "Member"
    ''' <summary>
    ''' Passed to every helper the constructor builds, and read for the current user's ID whenever
    ''' preferences are loaded or saved.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    Dim oErrorManager As IErrorManager
    Dim oActOpt As SybeVel5Manager
    Const PrefPath_SchnellSuche As String = "DalraRel/SybeVel/SchnellSuche"
    Dim oPrefManager As PrefManagerDB

    ''' <summary>
    ''' Stays Nothing if its constructor throws, because that failure is swallowed; a later click
    ''' then fails inside the click handler and ends in its message box.
    ''' </summary>
    Dim oSchnellSuche As SchnellSuche.SchnellSucheClass

    ''' <summary>
    ''' Fixed for this class and only exposed through the read-only MenuFunction property.
    ''' </summary>
    Dim _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.SchnellSuche
    Dim _sURNBase As String = "ms-ui://DalraRel/SybeVel/SchnellSuche/"
    Dim WithEvents _menuItem As MenuItems.ActMenuItem

    Dim _sName As String
    Dim _sTooltip As String
    Dim _sDescription As String
    Dim _sCommandBar As String
    Dim _sMenu As String
    Dim _bSeparator As Boolean
    ''' <summary>
    ''' Held as a single Keys value. ShortcutManager.getKeyArray converts it into the menu item's
    ''' key array in refreshActMenuItem, and getKey converts it back in updateShortcut.
    ''' </summary>
    Dim _oShortcut As Keys
    Dim _sFieldArray As String()


    Public Event WantToMoveUp(ByVal sender As SybeVel5.Plugin.IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveUp
    Public Event WantToMoveDown(ByVal sender As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveDown
#End Region

#Region "Preferences"
    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> Public Property GlobalPref As Boolean Implements IPlugin.GlobalPref
    <PrefOption(RoleManager.enmRoles.Browse, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property NeededRole As Integer Implements IPlugin.NeededRole
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Name As String Implements IPlugin.Name
        Get
            Return _sName
        End Get
        Set(ByVal value As String)
            _sName = value
        End Set
    End Property
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Tooltip As String Implements IPlugin.Tooltip
        Get
            Return _sTooltip
        End Get
        Set(ByVal value As String)
            _sTooltip = value
        End Set
    End Property
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Description As String Implements IPlugin.Description
        Get
            Return _sDescription
        End Get
        Set(ByVal value As String)
            _sDescription = value
        End Set
    End Property
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property CommandBar As String Implements IPlugin.CommandBar
        Get
            Return _sCommandBar
        End Get
        Set(ByVal value As String)
            _sCommandBar = value
        End Set
    End Property
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Menu As String Implements IPlugin.Menu
        Get
            Return _sMenu
        End Get
        Set(ByVal value As String)
            _sMenu = value
        End Set
    End Property
    ''' <summary>
    ''' Only the auto-property backing field _Index is read, and only when refreshActMenuItem copies
    ''' it into the menu item.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Index As Integer
    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Separator As Boolean Implements IPlugin.Separator
        Get
            Return _bSeparator
        End Get
        Set(ByVal value As Boolean)
            _bSeparator = value
        End Set
    End Property
    <PrefOption(Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property Shortcut As Keys
        Get
            Return _oShortcut
        End Get
        Set(ByVal value As Keys)
            _oShortcut = value
        End Set
    End Property
    ''' <summary>
    ''' activate sets this to False in memory when the role check fails or the menu item does not
    ''' come up; nothing here saves that change.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> Public Property Enabled As Boolean Implements IPlugin.Enabled
    Public ReadOnly Property MenuFunction As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return _oMenuFunction
        End Get
    End Property
    ''' <summary>
    ''' Has no PrefOption attribute, so loading preferences never sets it; it only chooses which
    ''' preference key and menu URN belong to this item.
    ''' </summary>
    Public Property ID As Integer Implements IMenuItemPlugin.ID
    <PrefOption(ActGlobal.ActRegion.Contact, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property ActRegion As ActGlobal.ActRegion
    <PrefOption(New String() {}, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> Public Property FieldArray As String()
        Get
            Return _sFieldArray
        End Get
        Set(ByVal value As String())
            _sFieldArray = value
        End Set
    End Property
    ''' <summary>
    ''' This and the next two properties use the HistoryData sync type, the only group the click
    ''' handler reloads before a search and saves afterwards.
    ''' </summary>
    <PrefOption(New String() {}, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> Public Property SearchHistory As String()
    <PrefOption(Lookup.LookupManager.PhraseModus.exactPhrase, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> Public Property PhraseModus As Lookup.LookupManager.PhraseModus
    <PrefOption(Lookup.LookupManager.ACTSuchModus.Ersetzen, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.HistoryData)> Public Property SuchModus As Lookup.LookupManager.ACTSuchModus
#End Region

#Region "State"
    Public ReadOnly Property ErrorManager As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    Public ReadOnly Property Activated As Boolean Implements IPlugin.Activated
        Get
            ' Returns False rather than throwing when the menu item could not be created in the
            ' constructor.
            Return _menuItem IsNot Nothing AndAlso _menuItem.Activated
        End Get
    End Property
#End Region


#Region "Init"
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVel5Manager)
        ' Each helper is built in its own Try, so one failure does not stop the others; a helper
        ' that failed stays Nothing.
        Try
            oActApp = actApp
            oActOpt = actOpt
            Try
                oSchnellSuche = New SchnellSuche.SchnellSucheClass(oActApp)
            Catch ex As Exception

            End Try

            Try
                oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
            Catch ex As Exception

            End Try

            Try
                _menuItem = New MenuItems.ActMenuItem(oActApp)
                _menuItem.Icon = SchnellSuche.ResSchnellSuche.IconSchnellSuche
            Catch ex As Exception

            End Try

            Try
                oPrefManager = New PrefManagerDB(oActApp)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' Must come after oPrefManager is created, because loadPref calls into it. ALL_DATA
            ' loads every sync group here, not only history.
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Activate/Deactivate"
    Public Sub deactivate() Implements IMenuItemPlugin.deactivate, IPlugin.deactivate
        Try
            ' Reads the shortcut back from the menu item before deactivating it, so _oShortcut
            ' holds the key the item currently carries.
            updateShortcut()
            _menuItem.deactivate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub activate() Implements IMenuItemPlugin.activate, IPlugin.activate
        Try
            Dim oRoleManager As New RoleManager(oActApp)
            ' A failed role check unregisters the item even if it was active before and marks the
            ' plugin disabled.
            If oRoleManager.checkRole(_NeededRole) Then
                _menuItem.activate()
                ' Covers the case where the menu item refuses to activate even though the role
                ' check passed.
                If Not _menuItem.Activated Then
                    _Enabled = False
                End If
            Else
                _menuItem.deactivate()
                _Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub reactivate() Implements SybeVel5.Plugin.IMenuItemPlugin.reactivate
        Try
            ' Only cycles registration and rechecks the role; it does not push changed properties
            ' into the menu item, which is refreshActMenuItem's job.
            Me.deactivate()
            Me.activate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Load/Save/Remove Preference"
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            ' ID is still 0 when the constructor calls this, so that first load reads the key
            ' ending in "/0". A load after ID is set reads that item's own key, e.g. ID 3 gives
            ' "DalraRel/SybeVel/SchnellSuche/3".
            oPrefManager.loadComplexObject(PrefPath_SchnellSuche & "/" & _id.ToString, _
                                           Me, _
                                           oActApp.ActFramework.CurrentUser.ID, _
                                           oLoadMode, _
                                           oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.loadPref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            oPrefManager.saveComplexObject(PrefPath_SchnellSuche & "/" & _id.ToString, _
                                               Me, _
                                               oActApp.ActFramework.CurrentUser.ID, _
                                               oSaveMode, _
                                               oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.savePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub removePref()
        Try
            ' Removes the key of the current ID, the same key loadPref and savePref use, so ID
            ' must be set before this is called.
            oPrefManager.PrefRemove(PrefPath_SchnellSuche & "/" & ID.ToString, True)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.removePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Refresh/Shortcut"
    Public Sub refreshActMenuItem() Implements IMenuItemPlugin.refreshActMenuItem
        Try
            ' An active item is unregistered, updated and registered again so the new menu
            ' placement, text and shortcut take effect at once.
            If _menuItem.Activated Then
                _menuItem.deactivate()
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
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
            MsgBox("Fehler in MenuItemSchnellSuche.refreshActMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub updateShortcut() Implements IMenuItemPlugin.updateShortcut
        Try
            If _menuItem IsNot Nothing Then
                ' Runs only when the menu item exists, so a failed constructor does not raise an
                ' exception here.
                _menuItem.updateMenuShortcut()
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.updateShortcut()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Items WantToMoveUp/Down"
    Public Sub moveUp()
        Try
            ' Listeners get this item as sender; with no handler attached, RaiseEvent does
            ' nothing.
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.moveUp()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Sub moveDown()
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemSchnellSuche.moveDown()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Handle ACT Events"
    Private Sub mnuSchnellSuche_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles _menuItem.Click
        Try
            ' Reloads only the history group, so other users' or sessions' history changes are
            ' picked up before the search without reloading menu settings.
            loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)
            If _searchHistory Is Nothing Then
                ' New String(9) {} makes ten elements, indexes 0 to 9, all Nothing, so the search
                ' always gets an array even when no history was stored.
                _searchHistory = New String(9) {}
            End If
            ' Passes the backing fields directly, so the region, field list, history and both
            ' modes are the values loaded just above.
            oSchnellSuche.runSchnellSuche(_ActRegion, _sFieldArray, _searchHistory, _phraseModus, _SuchModus, _sName, _sDescription)

            ' History is saved with the same scope, standard or global, that the GlobalPref flag
            ' selects for this item, and the new ID-based key applies.
            If _GlobalPref = False Then
                savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.HistoryData)
            Else
                savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.HistoryData)
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Starten von SchnellSuche." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region
End Class
