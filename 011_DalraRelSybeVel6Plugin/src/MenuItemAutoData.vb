' Provides a menu entry that runs user-supplied AutoData code when clicked, with its label,
' placement, shortcut, icon and code kept as preferences under a key built from ID. The
' constructor creates the code runner, the error manager, the UI menu item and the preference
' store, then loads default values. Callers set ID, call loadPref, call refreshActMenuItem to push
' the values into the menu item, and then call activate, which checks the user's role first. A
' click marks this entry as active on the shared manager, runs the code and clears the mark again.
' Setting SourceCode drops the runner's compiled assembly, so the next click passes the new
' source.
Option Strict On
Option Explicit On
Imports System.Windows.Forms

<PrefClass("1.0")> _
Public Class MenuItemAutoData
    Implements IMenuItemPlugin
    Implements IPlugin
    Implements IHasErrorManager

#Region " Attribute "

    ''' <summary>
    ''' Raised only by moveUp; this class does not reorder itself, so nothing moves unless a
    ''' listener handles the event.
    ''' </summary>
    Public Event WantToMoveUp(ByVal oSender As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveUp
    ''' <summary>
    ''' Raised only by moveDown, with the same rule as WantToMoveUp.
    ''' </summary>
    Public Event WantToMoveDown(ByVal oSender As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveDown

    Private WithEvents oActApp As Act.UI.ActApplication
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Shared manager whose AutoData.ActiveAutoDataMenuItem points at this entry only while a click
    ''' is being handled.
    ''' </summary>
    Private oActOpt As SybeVelManager

    ''' <summary>
    ''' Base of the preference key. loadPref, savePref and removePref each append "/" and the ID.
    ''' </summary>
    Private Const PrefPath_AutoData As String = "DalraRel/SybeVel/AutoData"

    Private oPrefManager As PrefManagerDB

    ''' <summary>
    ''' Runs the code. Its CompiledAssembly decides whether a click passes the source text, and the
    ''' SourceCode setter resets it.
    ''' </summary>
    Private oAutoData As AutoData.AutoDataClass
#End Region

#Region " Eigenschaften "

    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.AutoData
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/AutoData/"

#Region " ActMenuItem "

    Private WithEvents _menuItem As MenuItems.ActMenuItem

#End Region

#Region " Preferences "

    Private _sName As String
    Private _sTooltip As String
    Private _sDescription As String
    Private _sCommandBar As String
    Private _sMenu As String
    Private _bSeparator As Boolean
    Private _oShortcut As Keys
    Private _id As Integer

    <PrefOption(True, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements IMenuItemPlugin.GlobalPref

    ''' <summary>
    ''' Auto-implemented. activate reads the backing field _NeededRole directly when it checks the
    ''' current user's role.
    ''' </summary>
    <PrefOption(RoleManager.enmRoles.Standard, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
            Public Property NeededRole() As Integer Implements IMenuItemPlugin.NeededRole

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
    ''' Auto-implemented. refreshActMenuItem copies the backing field _Index into the menu item.
    ''' </summary>
    <PrefOption(-1, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Index() As Integer Implements IMenuItemPlugin.Index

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

    ''' <summary>
    ''' Unlike the other options here, this one is private to each user and uses QuickChangeData
    ''' sync. activate only ever sets it to False, never back to True.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean Implements IMenuItemPlugin.Enabled

    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            Return _oMenuFunction
        End Get
    End Property

    ''' <summary>
    ''' Carries no PrefOption, because it is the key itself. loadPref, savePref, removePref and the
    ''' menu URN all depend on it.
    ''' </summary>
    Public Property ID() As Integer Implements IMenuItemPlugin.ID
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property SourceCode() As String
        Get
            Return _SourceCode
        End Get
        Set(ByVal Value As String)
            ' The cached assembly is cleared so that the next click runs the new text rather than
            ' the old build. The Nothing check covers the case where the runner could not be
            ' created.
            _SourceCode = Value
            If oAutoData IsNot Nothing Then
                oAutoData.CompiledAssembly = Nothing
            End If
        End Set
    End Property
    Private _SourceCode As String

    <PrefOption("SybeVel_AutoData", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property IconName() As String
        Get
            Return _IconName
        End Get
        Set(ByVal value As String)
            _IconName = value
            ' Assigning the name immediately looks up and applies the icon, so the menu item has
            ' to exist at that point. The value replaces the icon that the constructor set.
            Me._menuItem.Icon = Icons.IconManager.GetIcon(_IconName)
        End Set
    End Property
    Private _IconName As String


#End Region

#End Region

#Region " IHasErrorManager "

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Gibt zurück, ob das HTML, User-Control oder was auch immer gerade angezeigt wird.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean
        Get
            ' Returns False rather than failing when the menu item could not be created.
            Return (_menuItem IsNot Nothing AndAlso _menuItem.Activated)
        End Get
    End Property

#Region " New / Destruct "

    ''' <summary>
    ''' Creation failures inside are caught one by one, so the object is still constructed. The
    ''' helper's and the menu item's failures show a message box, as does an error outside.
    ''' </summary>
    Public Sub New(ByRef actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
        Try
            'Übergabe
            Me.oActApp = actApp
            Me.oActOpt = actOpt

            'Objekte initialisieren
            Try
                ' This is created before the preferences are loaded so that the SourceCode
                ' setter can reset its compiled assembly. Each creation step catches its own
                ' failure, so any of these fields may be Nothing afterwards.
                oAutoData = New AutoData.AutoDataClass(oActApp, Me.oActOpt)
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try
            Try
                ' A failure here is swallowed, leaving oErrorManager as Nothing.
                oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
            Catch ex As Exception
                'Ignorieren
            End Try

            Try
                _menuItem = New MenuItems.ActMenuItem(oActApp)
                _menuItem.Icon = AutoData.ResAutoData.IconAutoData
            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try

            'PrefManager
            Try
                ' If this fails, the failure is recorded through the error manager instead of a
                ' message box. Later loadPref and savePref calls then fail inside their own Try
                ' blocks and show a message.
                oPrefManager = New PrefManagerDB(oActApp.ActFramework)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' _id is still 0 here unless set elsewhere, so the defaults are loaded from
            ' "DalraRel/SybeVel/AutoData/0". Set ID and call loadPref again to load the real
            ' entry.
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region " ACT "


    ''' <summary>
    ''' The shortcut is read back from the menu item before the item is taken down, so a key the
    ''' user changed ends up in _oShortcut and is kept by the next save.
    ''' </summary>
    Public Sub deactivate() Implements IMenuItemPlugin.deactivate, IPlugin.deactivate
        Try
            'Shortcut speichern
            updateShortcut()

            'MenuItem deaktivieren
            Me._menuItem.deactivate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub activate() Implements IMenuItemPlugin.activate, IPlugin.activate
        Try
            Dim oRoleManager As New RoleManager(oActApp.ActFramework)
            ' If the role is insufficient, the UI is removed and Enabled is cleared. If activation
            ' of the menu item does not succeed, Enabled is cleared as well.
            If oRoleManager.checkRole(Me._NeededRole) Then
                'UI erstellen
                Me._menuItem.activate()
                If Me._menuItem.Activated = False Then
                    _Enabled = False
                    Exit Sub
                End If
            Else
                'UI entfernen
                Me._menuItem.deactivate()
                _Enabled = False
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Because deactivate captures the shortcut first, the key survives the rebuild.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            deactivate()
            activate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region " savePref "

    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.loadPref
        Try
            ' The key is built from _id. For example, ID 7 gives
            ' "DalraRel/SybeVel/AutoData/7", and the current user's ID selects that user's
            ' private values. ID must be set before loading or saving, or another entry's
            ' record is used.
            oPrefManager.loadComplexObject(PrefPath_AutoData & "/" & Me._id.ToString(), Me, oActApp.ActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.savePref
        Try
            ' Uses the same key as loadPref, so ID must match the entry being saved.
            oPrefManager.saveComplexObject(PrefPath_AutoData & "/" & Me._id.ToString(), Me, oActApp.ActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub removePref() Implements IMenuItemPlugin.removePref
        Try
            ' Builds the same key through the ID property, which returns _id.
            oPrefManager.PrefRemove(PrefPath_AutoData & "/" & ID.ToString(), True)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region " Methoden "

    ''' <summary>
    ''' Wird aufgerufen, wenn das UI aktualisiert werden soll
    ''' </summary>
    Public Sub refreshActMenuItem() Implements IMenuItemPlugin.refreshActMenuItem
        Try
            ' An active item is taken down, updated and rebuilt so that the changes appear at
            ' once. An inactive item only stores the values, which show up at its next activate.
            If Me._menuItem.Activated Then
                Me._menuItem.deactivate()

                Me._menuItem.CommandBar = _sCommandBar
                Me._menuItem.URNDestination = _sMenu
                Me._menuItem.URNMenu = _sURNBase & _id.ToString()
                Me._menuItem.Text = _sName
                Me._menuItem.ToolTip = _sTooltip
                Me._menuItem.Index = _Index
                ' Converts the single Keys value into the menu item's key array. updateShortcut
                ' converts it back with getKey.
                Me._menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                Me._menuItem.Seperator = _bSeparator

                Me._menuItem.activate()
            Else
                Me._menuItem.CommandBar = _sCommandBar
                Me._menuItem.URNDestination = _sMenu
                Me._menuItem.URNMenu = _sURNBase & _id.ToString()
                Me._menuItem.Text = _sName
                Me._menuItem.ToolTip = _sTooltip
                Me._menuItem.Index = _Index
                Me._menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                Me._menuItem.Seperator = _bSeparator

            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub updateShortcut() Implements IMenuItemPlugin.updateShortcut
        Try
            If _menuItem IsNot Nothing Then
                ' The menu item refreshes its own shortcut first, and only then is the key read
                ' back into _oShortcut.
                _menuItem.updateMenuShortcut()
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveUp() Implements IMenuItemPlugin.moveUp
        Try
            ' If no handler is attached, nothing happens.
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

#End Region

#Region " Event-Handlers "

    ''' <summary>
    ''' Mausklick verarbeiten
    ''' </summary>
    Private Sub mnuAutoData_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click
        ' The marker is set before the Try and cleared after it. Since the Try catches every
        ' exception from running, the marker is reset even when the run fails.
        oActOpt.AutoData.ActiveAutoDataMenuItem = Me

        Try
            ' Right after a SourceCode change, CompiledAssembly is Nothing, so the source text is
            ' passed in. On later clicks with unchanged code, the overload without parameters is
            ' called instead.
            If oAutoData.CompiledAssembly Is Nothing Then
                oAutoData.runAutoData(_SourceCode)
            Else
                oAutoData.runAutoData()
            End If

            ' Errors the runner reports itself appear as a warning with its message. Exceptions
            ' are shown separately with their full text.
            If oAutoData.HasAnError Then
                MsgBox(oAutoData.ErrorMessage, MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Starten von AutoData." & vbCrLf & vbCrLf & ex.ToString())
        End Try
        oActOpt.AutoData.ActiveAutoDataMenuItem = Nothing
    End Sub

#End Region

End Class
