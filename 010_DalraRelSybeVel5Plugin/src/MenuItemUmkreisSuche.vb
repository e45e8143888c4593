' Defines a configurable menu entry that, when clicked, starts an UmkreisSuche run with a region
' and two field names taken from its settings. The constructor builds the search helper, the error
' manager, the menu item and the preference store, then loads the settings into the Pref
' properties. refreshActMenuItem copies those settings onto the menu item, and activate shows the
' item only if the current user holds NeededRole. loadPref, savePref and removePref all build
' their storage key from a fixed path plus the item ID, so ID must be set before these calls if
' the item's own settings are wanted.
Imports Act.UI
Imports Act.UI.Widgets
Imports System.Windows.Forms
Imports Act.Shared
Imports Act.Shared.Windows.Forms

''' <summary>
''' Tags the class with preference class version "1.0" through PrefClassAttribute.
''' </summary>
<PrefClass("1.0")> _
Public Class MenuItemUmkreisSuche
    Implements IMenuItemPlugin
    Implements IHasErrorManager

    ''' <summary>
    ''' Both events are raised only by moveUp and moveDown, with this item as argument; any
    ''' reordering is left to whoever handles them.
    ''' </summary>
    Event WantToMoveUp As IMenuItemPlugin.WantToMoveUpEventHandler Implements IMenuItemPlugin.WantToMoveUp
    Event WantToMoveDown As IMenuItemPlugin.WantToMoveDownEventHandler Implements IMenuItemPlugin.WantToMoveDown

    Private WithEvents oActApp As ActApplication
    ''' <summary>
    ''' WithEvents lets mnuUmkreisSuche_Clicked receive this item's Click through its Handles
    ''' clause.
    ''' </summary>
    Private WithEvents _menuItem As MenuItems.ActMenuItem
    Private oErrorManager As IErrorManager
    Private oActOpt As SybeVel5Manager

    ''' <summary>
    ''' loadPref, savePref and removePref each append "/" and the ID to this path to form the
    ''' storage key.
    ''' </summary>
    Private Const PrefPath_UmkreisSuche As String = "DalraRel/SybeVel/UmkreisSuche"
    Private oPrefManager As PrefManagerDB

    Private oUmkreisSuche As UmkreisSuche.UmkreisSucheClass

    ''' <summary>
    ''' Fixed at UmkreisSuche and only read, through MenuFunction.
    ''' </summary>
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.UmkreisSuche
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/UmkreisSuche/"

    ''' <summary>
    ''' Backing fields for the Pref properties below, which loadPref fills and savePref reads.
    ''' </summary>
    Private _GlobalPref As Boolean
    Private _NeededRole As Integer
    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    Private _oShortcut As Keys
    Private _Enabled As Boolean

    Private _id As Integer

    ''' <summary>
    ''' These three values are passed unchanged to runUmkreisSuche on each click.
    ''' </summary>
    Private _ActRegion As ActGlobal.ActRegion
    Private _sFieldPLZ As String
    Private _sFieldLand As String

    ''' <summary>
    ''' Each helper is created in its own Try, so a failure in one still lets the others be created;
    ''' a helper that fails stays Nothing.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVel5Manager)

        Try
            oActApp = actApp
            oActOpt = actOpt

            ' If this fails, a later click calls into Nothing, and the click handler's Catch shows
            ' the resulting exception.
            Try
                oUmkreisSuche = New UmkreisSuche.UmkreisSucheClass(oActApp)
            Catch ex As Exception

            End Try

            Try
                oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            Catch ex As Exception

            End Try

            Try
                _menuItem = New MenuItems.ActMenuItem(oActApp)
                _menuItem.Icon = UmkreisSuche.ResUmkreisSuche.IconUmkreisSuche
            Catch ex As Exception

            End Try

            ' The preference store must exist before the loadPref call at the end of the
            ' constructor.
            Try
                oPrefManager = New PrefManagerDB(oActApp)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")

            End Try

            ' Einstellungen laden
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' updateShortcut runs first, so a shortcut the user changed on the live menu item is copied
    ''' into _oShortcut before the item is hidden, and a later savePref can store it.
    ''' </summary>
    Public Sub deactivate() Implements IMenuItemPlugin.deactivate, IPlugin.deactivate

        Try
            updateShortcut()
            _menuItem.deactivate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' A new RoleManager is created on every call. Enabled is set to False when the role check
    ''' fails or the menu item does not activate, and nothing here sets it back to True.
    ''' </summary>
    Public Sub activate() Implements IMenuItemPlugin.activate, IPlugin.activate

        Dim oRM As RoleManager

        Try
            oRM = New RoleManager(oActApp)

            If oRM.checkRole(_NeededRole) Then
                _menuItem.activate()
                If Not _menuItem.Activated Then
                    _Enabled = False
                End If
            Else
                _menuItem.deactivate()
                _Enabled = False
            End If


        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' deactivate reads the shortcut back, and activate then checks the role again with the current
    ''' NeededRole.
    ''' </summary>
    Public Sub reactivate()

        Try
            Me.deactivate()
            Me.activate()
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.reactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IPlugin.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' Returns False while the menu item is Nothing, for example when its creation failed in the
    ''' constructor.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean Implements IPlugin.Activated
        Get
            Return Not _menuItem Is Nothing AndAlso _menuItem.Activated
        End Get
    End Property

    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            ' The key is the fixed path plus this item's ID, for example ID 3 gives
            ' "DalraRel/SybeVel/UmkreisSuche/3", so each item instance has its own settings for
            ' the current user.
            oPrefManager.loadComplexObject(PrefPath_UmkreisSuche & "/" & _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.loadPref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same key and user ID as loadPref, so saving and then loading with an unchanged ID
    ''' returns the same settings.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            oPrefManager.saveComplexObject(PrefPath_UmkreisSuche & "/" & _id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.savePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' ID returns _id, so this removes the same key that loadPref and savePref use.
    ''' </summary>
    Public Sub removePref()
        Try
            oPrefManager.PrefRemove(PrefPath_UmkreisSuche & "/" & ID.ToString, True)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.removePref()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the settings onto the menu item. An active item is deactivated first and activated
    ''' again afterwards so the changes show at once; an inactive item only gets the values and
    ''' shows them at its next activation.
    ''' </summary>
    Public Sub refreshActMenuItem()

        Try

            If _menuItem.Activated Then
                _menuItem.deactivate()
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                _menuItem.Index = _Index
                ' getKeyArray turns the stored Keys value into the form the menu item uses;
                ' updateShortcut converts it back with getKey.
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
            MsgBox("Fehler in MenuItemUmkreisSuche.refreshActMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the menu item's shortcut and stores it back as a Keys value; it does nothing while
    ''' _menuItem is Nothing.
    ''' </summary>
    Public Sub updateShortcut()
        Try
            If Not _menuItem Is Nothing Then
                _menuItem.updateMenuShortcut()
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.updateShortcut()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub moveUp()
        Try
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.moveUp()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub moveDown()
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MsgBox("Fehler in MenuItemUmkreisSuche.moveDown()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the search with the region and the two field names from the settings.
    ''' </summary>
    Private Sub mnuUmkreisSuche_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click

        Try
            oUmkreisSuche.runUmkreisSuche(_ActRegion, _sFieldPLZ, _sFieldLand)
        Catch ex As Exception
            MsgBox("Fehler beim Starten von UmkreisSuche." & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

#Region "Pref Properties"

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements IMenuItemPlugin.GlobalPref
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property

    ''' <summary>
    ''' activate reads this value through RoleManager.checkRole to decide whether the item may be
    ''' shown.
    ''' </summary>
    <PrefOption(RoleManager.enmRoles.Browse, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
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

    ''' <summary>
    ''' refreshActMenuItem copies this value to the menu item's Index.
    ''' </summary>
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

    ''' <summary>
    ''' Besides loadPref, updateShortcut also writes this value, from the menu item's current
    ''' shortcut.
    ''' </summary>
    <PrefOption(Keys.None, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Shortcut() As Keys Implements IMenuItemPlugin.Shortcut
        Get
            Return _oShortcut
        End Get
        Set(ByVal value As Keys)
            _oShortcut = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only property stored as a private preference with QuickChangeData sync; activate
    ''' sets it to False when the item cannot be shown.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean Implements IMenuItemPlugin.Enabled
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return _oMenuFunction
        End Get
    End Property

    ''' <summary>
    ''' ID has no PrefOption attribute, so it is not part of the stored settings; it is part of the
    ''' storage key and of the menu URN instead.
    ''' </summary>
    Public Property ID() As Integer Implements IMenuItemPlugin.ID
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to runUmkreisSuche as the region to search in.
    ''' </summary>
    <PrefOption(ActGlobal.ActRegion.Contact, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property ActRegion() As ActGlobal.ActRegion
        Get
            Return (_ActRegion)
        End Get
        Set(ByVal Value As ActGlobal.ActRegion)
            _ActRegion = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to runUmkreisSuche together with FieldLand when the menu item is clicked.
    ''' </summary>
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property FieldPLZ() As String
        Get
            Return (_sFieldPLZ)
        End Get
        Set(ByVal Value As String)
            _sFieldPLZ = Value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property FieldLand() As String
        Get
            Return (_sFieldLand)
        End Get
        Set(ByVal Value As String)
            _sFieldLand = Value
        End Set
    End Property

#End Region

End Class
