' Provides a configurable menu entry in the host application that, when clicked, passes a stored
' source-code string to an AutoDataClass instance to run. Its settings live in private fields
' behind PrefOption-attributed properties, which a PrefManagerDB loads and saves under a path
' built from the item's ID. The constructor creates the helper objects and loads defaults. Then
' activate checks the user's role before showing the item, refreshActMenuItem copies the fields
' onto the ActMenuItem, and moveUp/moveDown only raise events so the owner can reorder. Most
' failures are shown in message boxes instead of being passed to callers.
Imports Act.UI
Imports HWND = System.Int32
Imports Act.UI.UICommon
Imports Act.UI.ActApplicationForm
Imports System.Windows.Forms

#Region "- MenuItemAutoData -"
#Region "   IMenuItemPlugin (Factory) Interface"
<PrefClass("1.0")> _
Public Class MenuItemAutoData
    Implements IMenuItemPlugin
    Implements IHasErrorManager

#Region "       Control Variables"
    ''' <summary>
    ''' Both move events pass this instance to the owner, which does the actual reordering; this
    ''' class never changes its own Index in response.
    ''' </summary>
    Event WantToMoveUp(ByVal AutoDatar As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveUp
    Event WantToMoveDown(ByVal autodataa As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveDown

    'Globals
    Private WithEvents oActApp As ActApplication
    Private oErrorManager As IErrorManager
    Private oActOpt As SybeVel5Manager
    ''' <summary>
    ''' This is the base preference path; loadPref, savePref and removePref each append "/" and the
    ''' item's ID.
    ''' </summary>
    Private Const PrefPath_AutoData As String = "DalraRel/SybeVel/AutoData"
    Private oPrefManager As PrefManagerDB
    Private oAutoData As DalraRel.SybeVel5.Plugin.AutoData.AutoDataClass
#End Region

#Region "       Menu Control Variables"
    ''' <summary>
    ''' The function is fixed at AutoData for every instance and is exposed read-only through
    ''' MenuFunction.
    ''' </summary>
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.AutoData
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/AutoData/"
    ''' <summary>
    ''' Declared WithEvents so its Click event reaches mnuAutoData_Clicked.
    ''' </summary>
    Private WithEvents _menuItem As MenuItems.ActMenuItem
#End Region

#Region "       Preferences"
    ' General Config
    Private _GlobalPref As Boolean
    Private _NeededRole As Integer
    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _Index As Integer
    Private _bSeparator As Boolean
    Private _oShortcut As System.Windows.Forms.Keys
    Private _Enabled As Boolean

    ' AutoData Config
    Private _id As Integer
    Private _SourceCode As String
#End Region
#End Region

#Region "       Properties"
    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return Me._oMenuFunction
        End Get
    End Property

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements IMenuItemPlugin.GlobalPref
        Get
            Return Me._GlobalPref
        End Get
        Set(ByVal Value As Boolean)
            Me._GlobalPref = Value
        End Set
    End Property

    <PrefOption(RoleManager.enmRoles.Standard, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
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
    ''' Unlike the other options, this one is a PrivatePref with QuickChangeData sync. activate
    ''' clears it when the role check fails or the menu item does not become active.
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

    ''' <summary>
    ''' This property has no PrefOption attribute. Its value builds both the preference path and the
    ''' menu URN, so it must be set before loadPref, savePref, removePref or refreshActMenuItem are
    ''' called.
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
    ''' This property is not part of IMenuItemPlugin. It holds the text that mnuAutoData_Clicked
    ''' hands to runAutoData.
    ''' </summary>
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property SourceCode() As String
        Get
            Return Me._SourceCode
        End Get
        Set(ByVal Value As String)
            Me._SourceCode = Value
        End Set
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' Returns False when the menu item was never created, for example when the constructor
    ''' swallowed its creation error.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean Implements IPlugin.Activated
        Get
            If Not (Me._menuItem Is Nothing) Then
                If Me._menuItem.Activated Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property
#End Region

#Region "       Constructors and Destructors"
    ''' <summary>
    ''' Each helper is built in its own Try so that one failure does not stop the others. A helper
    ''' that fails stays Nothing, and later calls that use it throw into their own Catch blocks.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVel5Manager)
        Try
            oActApp = actApp
            oActOpt = actOpt

            Try
                oAutoData = New AutoData.AutoDataClass(oActApp)
            Catch e As Exception
            End Try

            Try
                oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
            Catch e As Exception
            End Try

            Try
                Me._menuItem = New MenuItems.ActMenuItem(oActApp)
                Me._menuItem.Icon = AutoData.ResAutoData.IconAutoData
            Catch e As Exception
            End Try

            Try
                oPrefManager = New PrefManagerDB(oActApp)
            Catch e As Exception
                ' If the ErrorManager could not be created, this call itself fails and the outer
                ' Catch shows a message box instead.
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try


            'Load Default Configuration 
            'Fallback in case of a crash when loading pref
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.New()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub
#End Region

#Region "       Public Methods"
    ' Deactivation
    Public Sub deactivate()
        Try
            ' The shortcut is read back from the live menu item before it is deactivated, so a
            ' shortcut changed in the host is kept in _oShortcut.
            Me.updateShortcut()
            Me._menuItem.deactivate()
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.deactivate()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' These explicit implementations forward to the public methods, so the same code serves both
    ''' IMenuItemPlugin and IPlugin.
    ''' </summary>
    Private Sub IMenuItemPlugin_deactivate() Implements IMenuItemPlugin.deactivate, IPlugin.deactivate
        deactivate()
    End Sub


    ' Activation
    Public Sub activate()
        Dim oRoleManager As RoleManager
        Try
            ' A new RoleManager is created on every activation, so the role is checked against the
            ' state at the time of the call.
            oRoleManager = New RoleManager(oActApp)
            If oRoleManager.checkRole(Me._NeededRole) Then
                Me._menuItem.activate()
                ' If the host does not activate the item, Enabled is cleared to record that.
                ' Nothing here sets it back to True; only the property setter or a preference load
                ' can.
                If Me._menuItem.Activated = False Then
                    Me._Enabled = False
                End If
                Exit Sub
            Else
                ' When the role is insufficient, the item is removed from the menu and disabled,
                ' even if it was active before.
                Me._menuItem.deactivate()
                Me._Enabled = False
                Exit Sub
            End If

            Exit Sub
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.activate()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub
    Private Sub IMenuItemPlugin_activate() Implements IMenuItemPlugin.activate, IPlugin.activate
        activate()
    End Sub

    ' Refresh all Menu(Item) Data from ACT!
    Public Sub reactivate()
        Try
            ' Deactivating first also captures the current shortcut through updateShortcut before
            ' the role check runs again.
            Me.deactivate()
            Me.activate()
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.reactivate()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Passes this instance so the preference manager fills its attributed properties, scoped to
    ''' the current user's ID. The mode and sync type choose between stored values and defaults and
    ''' which groups of options are read.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.loadPref
        Try
            ' With ID 7 the path is "DalraRel/SybeVel/AutoData/7". In the constructor ID is
            ' still 0, so the default load there uses ".../AutoData/0".
            oPrefManager.loadComplexObject(PrefPath_AutoData & "/" & Me._id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.loadPref()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.savePref
        Try
            ' Writes to the same ID-based path that loadPref reads, so the ID must not change
            ' between a save and the next load.
            oPrefManager.saveComplexObject(PrefPath_AutoData & "/" & Me._id.ToString, Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.savePref()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub
    Public Sub removePref() Implements IMenuItemPlugin.removePref
        Try
            ' Uses the ID property, which returns the same _id value that loadPref and savePref
            ' use.
            oPrefManager.PrefRemove(PrefPath_AutoData & "/" & Me.ID.ToString, True)
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.removePref()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub

    ' Aktuelle Option-Werte an das ACT!-Menu(Item) uebertragen
    Public Sub refreshActMenuItem() Implements IMenuItemPlugin.refreshActMenuItem
        Try
            ' An active item is taken down, updated and reactivated so the host picks up the new
            ' values. An inactive item only receives the values, and they take effect on the next
            ' activate.
            If Me._menuItem.Activated = True Then ' Menu ist aktiv
                Me._menuItem.deactivate()

                Me._menuItem.CommandBar = Me._sCommandBar
                Me._menuItem.URNDestination = Me._sMenu
                Me._menuItem.URNMenu = Me._sURNBase & Me._id.ToString
                Me._menuItem.Text = Me._sName
                Me._menuItem.ToolTip = Me._sTooltip
                Me._menuItem.Index = Me._Index
                ' Converts the stored Keys value to the menu item's key-array form. updateShortcut
                ' uses getKey to convert in the other direction.
                Me._menuItem.ShortcutKey = ShortcutManager.getKeyArray(Me._oShortcut)
                Me._menuItem.Seperator = Me._bSeparator

                Me._menuItem.activate()
            Else
                Me._menuItem.CommandBar = Me._sCommandBar
                Me._menuItem.URNDestination = Me._sMenu
                Me._menuItem.URNMenu = Me._sURNBase & Me._id.ToString
                Me._menuItem.Text = Me._sName
                Me._menuItem.ToolTip = Me._sTooltip
                Me._menuItem.Index = Me._Index
                Me._menuItem.ShortcutKey = ShortcutManager.getKeyArray(Me._oShortcut)
                Me._menuItem.Seperator = Me._bSeparator
            End If
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.refreshActMenuItem()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub

    Public Sub updateShortcut() Implements IMenuItemPlugin.updateShortcut
        Try
            ' This guard lets deactivate run updateShortcut even when the constructor failed to
            ' create the menu item.
            If Not Me._menuItem Is Nothing Then
                Me._menuItem.updateMenuShortcut()
                ' Converts the menu item's key array back into Keys, so a later savePref stores
                ' the shortcut currently assigned to the item.
                Me._oShortcut = ShortcutManager.getKey(Me._menuItem.ShortcutKey)
            End If
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.updateShortcut()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub

    Public Sub moveUp() Implements IMenuItemPlugin.moveUp
        Try
            ' Raising the event is the whole action; if no owner is subscribed, nothing moves.
            RaiseEvent WantToMoveUp(Me)
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.moveUp()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub

    Public Sub moveDown() Implements IMenuItemPlugin.moveDown
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch e As Exception
            MsgBox("Fehler in MenuItemAutoData.moveDown()" & vbCrLf & vbCrLf & e.ToString)
        End Try
    End Sub
#End Region

#Region "       Form Events"
    Private Sub mnuAutoData_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click
        Try
            ' Runs whatever SourceCode currently holds. If the constructor failed to create
            ' oAutoData, the resulting exception is caught here and shown to the user.
            oAutoData.runAutoData(Me._SourceCode)
        Catch ex As Exception
            MsgBox("Fehler beim Starten von AutoData." & vbCrLf + vbCrLf + ex.ToString)
        End Try
    End Sub
#End Region
End Class
#End Region
