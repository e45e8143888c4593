Imports System.Windows.Forms
Imports Act.UI
Imports DalraRel.SybeVel6.Plugin.UmkreisSuche
Imports DalraRel.SybeVel6.Plugin.MenuItems

''' <summary>
''' Umkreis Suchen Modul Menüeintrag
''' </summary>
''' <remarks></remarks>
<PrefClass("1.0")> _
Public Class MenuItemUmkreisSuche
    Implements IMenuItemPlugin
    Implements IPlugin
    Implements IHasErrorManager

#Region "Declarations"

#Region "Events"

    Public Event WantToMoveUp(ByVal MenuItem As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveUp

    Public Event WantToMoveDown(ByVal MenuItem As IMenuItemPlugin) Implements IMenuItemPlugin.WantToMoveDown

#End Region
#Region "Local and Shared Variables"

    '' ACT Application
    Private WithEvents oActApp As ActApplication

    '' Error Manager
    Private oErrorManager As IErrorManager

    '' SybeVel Manager
    Private oActOpt As SybeVelManager

    '' Pfad der Einstellungen für UmkreisSuche
    Private Const PrefPath_UmkreisSuche As String = "DalraRel/SybeVel/UmkreisSuche"

    '' Prefmanager DB
    Private oPrefManager As PrefManagerDB

    '' Neue Instanz von UmkreisSuche benötigt
    Private oUmkreisSuche As UmkreisSuche.UmkreisSucheClass

    '' Menü-Funktion
    Private _oMenuFunction As MenuItemManager.enmMenuFunction = MenuItemManager.enmMenuFunction.UmkreisSuche

    '' URN Base
    Private _sURNBase As String = "ms-ui://DalraRel/SybeVel/UmkreisSuche/"

    '' The MenuItem
    Private WithEvents _menuItem As ActMenuItem

#End Region
#Region "PrefProps"

    ''' <summary>
    ''' Globale Preference verwendet werden sollen
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    <PrefOption(True, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean Implements IMenuItemPlugin.GlobalPref
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property
    Private _GlobalPref As Boolean

    ''' <summary>
    ''' Rolle die benötigt wird bzw. wird von klassen verwendet
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    <PrefOption(RoleManager.enmRoles.Browse, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NeededRole() As Integer Implements IMenuItemPlugin.NeededRole
        Get
            ' Stored as Integer and passed to RoleManager.checkRole in activate. The default
            ' is RoleManager.enmRoles.Browse.
            Return _NeededRole
        End Get
        Set(ByVal value As Integer)
            _NeededRole = value
        End Set
    End Property
    Private _NeededRole As Integer

    ''' <summary>
    ''' Name der Funktion
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Name() As String Implements IMenuItemPlugin.Name
        Get
            Return _sName
        End Get
        Set(ByVal value As String)
            _sName = value
        End Set
    End Property
    Private _sName As String

    ''' <summary>
    ''' ToolTip der Funktion
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Tooltip() As String Implements IMenuItemPlugin.Tooltip
        Get
            Return _sTooltip
        End Get
        Set(ByVal value As String)
            _sTooltip = value
        End Set
    End Property
    Private _sTooltip As String

    ''' <summary>
    ''' Beschreibungstext der Funktion
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Description() As String Implements IMenuItemPlugin.Description
        Get
            Return _sDescription
        End Get
        Set(ByVal value As String)
            _sDescription = value
        End Set
    End Property
    Private _sDescription As String

    ''' <summary>
    ''' Ziel-CommandBar des Menüeintrags
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property CommandBar() As String Implements IMenuItemPlugin.CommandBar
        Get
            Return _sCommandBar
        End Get
        Set(ByVal value As String)
            _sCommandBar = value
        End Set
    End Property
    Private _sCommandBar As String

    ''' <summary>
    ''' Ziel-Menü des Menüeintrags
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Menu() As String Implements IMenuItemPlugin.Menu
        Get
            Return _sMenu
        End Get
        Set(ByVal value As String)
            _sMenu = value
        End Set
    End Property
    Private _sMenu As String

    ''' <summary>
    ''' Position des Menüeintrags
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    <PrefOption(-1, _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Index() As Integer Implements IMenuItemPlugin.Index
        Get
            Return _Index
        End Get
        Set(ByVal value As Integer)
            _Index = value
        End Set
    End Property
    Private _Index As Integer

    ''' <summary>
    ''' Trennerlinie über dem Menüeintrag
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    <PrefOption(False, _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Separator() As Boolean Implements IMenuItemPlugin.Separator
        Get
            Return _bSeparator
        End Get
        Set(ByVal value As Boolean)
            _bSeparator = value
        End Set
    End Property
    Private _bSeparator As Boolean

    ''' <summary>
    ''' Shortcut des Menüeintrags
    ''' </summary>
    ''' <value>Keys</value>
    ''' <returns>Keys</returns>
    ''' <remarks></remarks>
    <PrefOption(Keys.None, _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Shortcut() As Keys Implements IMenuItemPlugin.Shortcut
        Get
            Return _oShortcut
        End Get
        Set(ByVal value As Keys)
            _oShortcut = value
        End Set
    End Property
    Private _oShortcut As Keys

    ''' <summary>
    ''' Ist der Eintrag aktiviert oder deaktiviert
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    <PrefOption(True, _
             PrefOptionAttribute.PrefType.PrivatePref, _
             PrefOptionAttribute.PrefType.PrivatePref, _
             PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean Implements IMenuItemPlugin.Enabled
        Get
            ' This is the only option marked PrivatePref in both positions with
            ' QuickChangeData. activate clears the field directly when the role check or the
            ' activation fails.
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property
    Private _Enabled As Boolean

    ''' <summary>
    ''' Menü-Funktion (UmkreisSuchen, OptimumOpen, ...)
    ''' </summary>
    ''' <value></value>
    ''' <returns>enmMenuFunction-Wert</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MenuFunction() As MenuItemManager.enmMenuFunction Implements IMenuItemPlugin.MenuFunction
        Get
            ' Fixed to UmkreisSuche and read-only. It has no PrefOption attribute, so it is
            ' not part of the stored preferences.
            Return _oMenuFunction
        End Get
    End Property

    ''' <summary>
    ''' ID des Menüeintrags
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ID() As Integer Implements IMenuItemPlugin.ID
        Get
            ' ID has no PrefOption attribute and is not loaded from preferences. It selects
            ' the preference key and the menu URN, so it must be assigned before loadPref,
            ' savePref, removePref or refreshActMenuItem.
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    Private _id As Integer

    ''' <summary>
    ''' CRM Teil der in der Abfrage übergeben wird für die Weiterverarbeitung
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    <PrefOption(ActGlobal.ActRegion.Contact, _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property ActRegion() As Integer
        Get
            ' The value is stored as the enum but exposed as Integer for the preference
            ' system. CType from Integer does not check the range, so any integer is accepted.
            Return CType(_ActRegion, Integer)
        End Get
        Set(ByVal value As Integer)
            _ActRegion = CType(value, ActGlobal.ActRegion)
        End Set
    End Property
    Private _ActRegion As ActGlobal.ActRegion

    ''' <summary>
    ''' Feldname des PLZ-Feldes
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property FieldPLZ() As String
        Get
            Return _sFieldPLZ
        End Get
        Set(ByVal value As String)
            _sFieldPLZ = value
        End Set
    End Property
    Private _sFieldPLZ As String

    ''' <summary>
    ''' Feldname des Land-Feldes
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <PrefOption("", _
             PrefOptionAttribute.PrefType.StandardPref, _
             PrefOptionAttribute.PrefType.GlobalPref, _
             PrefOptionAttribute.SyncType.NormalData)> _
    Public Property FieldLand() As String
        Get
            Return _sFieldLand
        End Get
        Set(ByVal value As String)
            _sFieldLand = value
        End Set
    End Property
    Private _sFieldLand As String

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Greift auf das ErrorManager-Objekt zu.
    ''' </summary>
    ''' <value>IErrorManager-Objekt</value>
    ''' <returns>IErrorManager-Objekt</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' Menüeintrag aktiviert
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Activated() As Boolean
        Get
            ' Returns False rather than throwing when the menu item could not be created in
            ' the constructor.
            Return _menuItem IsNot Nothing AndAlso _menuItem.Activated
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Konstruktor der Klasse
    ''' </summary>
    ''' <param name="actApp"></param>
    ''' <param name="actOpt"></param>
    ''' <remarks></remarks>
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVelManager)
        ' Each setup step has its own Try so that one failing step does not stop the later
        ' ones. A field whose step failed stays Nothing. The outer Catch only shows exceptions
        ' that escape, such as those from loadPref.
        Try
            '' Übergabeparameter ins Lokale übertragen
            Me.oActApp = actApp
            Me.oActOpt = actOpt

            '' Neue Instanz des Plugins UmkreisSuche erstellen
            Try
                ' The search object receives the same ActApplication that the menu item and
                ' the preference manager use.
                Me.oUmkreisSuche = New UmkreisSuche.UmkreisSucheClass(Me.oActApp)

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try

            'Create the Errormanager
            Try
                ' The name includes the full type name, e.g. "Class:
                ' DalraRel.SybeVel6.Plugin.MenuItemUmkreisSuche".
                oErrorManager = New ErrorManager("Class: " + Me.GetType.FullName)
            Catch ex As Exception
            End Try

            '' Das Menu des UmkreisSuche Plugins initialisieren
            '' Create MenuItem and select it
            Try
                'MenuItem
                Me._menuItem = New ActMenuItem(Me.oActApp)
                ' The icon is set right after creation; the other menu properties are only
                ' assigned in refreshActMenuItem.
                Me._menuItem.Icon = ResUmkreisSuche.IconUmkreisSuche

            Catch ex As Exception
                MSGlobal.ErrorMsgBox(ex)
            End Try

            '' Den PrefManager initialisieren
            Try
                ' The loadPref call at the end of the constructor uses oPrefManager, so this
                ' must run first. No ID has been assigned at that point, so _id is still 0 and
                ' the key used there ends in "/0".
                Me.oPrefManager = New PrefManagerDB(Me.oActApp.ActFramework)

            Catch ex As Exception
                ' This relies on the ErrorManager having been created in the step above; keep
                ' that step first so this Catch has something to report to.
                Me.oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            '' Die Einstellungen laden
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Zustand und Shortcut des Menüeintrags speichern
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub deactivate() Implements IPlugin.deactivate, IMenuItemPlugin.deactivate
        ' The shortcut is read back from the menu item into _oShortcut while the item still
        ' exists, before it is deactivated. Nothing is stored here; that happens only when
        ' savePref is called.
        Try
            '' Shortcut updaten
            updateShortcut()

            '' Menüeintrag deaktivieren
            _menuItem.deactivate()

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ActMenuItem Objekt aktivieren
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub activate() Implements IPlugin.activate, IMenuItemPlugin.activate
        Try
            '' Es wird geprüft ob der Benutzer die Rolle haben um dieses Plugin anzuzeigen
            '' Der AktuelleBenutzer hat die nötige RollenID dieses Plugin nutzen zu könne
            Dim oRoleManager As New RoleManager(oActApp.ActFramework)
            ' The role is checked on every activation, so reactivate applies a changed role or
            ' NeededRole without needing a new instance.
            If oRoleManager.checkRole(_NeededRole) = True Then

                '' ActMenuItem Objekt aktivieren
                _menuItem.activate()

                '' Überprüfen ob es aktiviert wurde, wenn nein den Eintrag als deaktiviert markieren
                If (_menuItem.Activated = False) Then
                    ' A failed activation is recorded by clearing _Enabled directly, without
                    ' going through the property. activate never sets it back to True.
                    _Enabled = False
                    Exit Sub
                End If
            Else
                ' The entry is deactivated even if it was never shown, so an active entry
                ' disappears when the check fails during reactivate.
                _menuItem.deactivate()
                _Enabled = False
            End If

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ActMenuItem deaktivieren und aktivieren
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub reactivate() Implements IPlugin.reactivate
        ' The order matters: deactivate captures the current shortcut first, then activate
        ' checks the role again and shows the entry.
        Try
            '' ActMenuItem deaktivieren
            Me.deactivate()

            '' ActMenuItem aktivieren
            Me.activate()

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Preferences laden
    ''' </summary>
    ''' <param name="oLoadMode"></param>
    ''' <param name="oSyncPriority"></param>
    ''' <remarks></remarks>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, _
                        ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.loadPref
        ' The key is the fixed base plus this instance's ID, e.g. ID 3 gives
        ' "DalraRel/SybeVel/UmkreisSuche/3", and it is read for the current user's ID.
        ' savePref and removePref build the same key, so all three must change together.
        Try
            '' Objekt der Klasse laden
            oPrefManager.loadComplexObject(PrefPath_UmkreisSuche + "/" + _id.ToString, Me, _
                                                      Me.oActApp.ActFramework.CurrentUser.ID, _
                                                      oLoadMode, oSyncPriority)

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preferences speichern
    ''' </summary>
    ''' <param name="oSaveMode"></param>
    ''' <param name="oSyncPriority"></param>
    ''' <remarks></remarks>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, _
                        ByVal oSyncPriority As PrefOptionAttribute.SyncType) Implements IMenuItemPlugin.savePref
        Try
            '' Objekt speichern
            oPrefManager.saveComplexObject(PrefPath_UmkreisSuche + "/" + _id.ToString, Me, Me.oActApp.ActFramework.CurrentUser.ID, _
                                                       oSaveMode, oSyncPriority)

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Preferences löschen
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub removePref() Implements IMenuItemPlugin.removePref
        Try
            '' Objekt löschen
            oPrefManager.PrefRemove(PrefPath_UmkreisSuche + "/" + ID.ToString, True)

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ActMenuItem aktuallisieren
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub refreshActMenuItem() Implements IMenuItemPlugin.refreshActMenuItem
        ' When the entry is shown, it is taken down before its properties change and put back
        ' afterwards. When it is hidden, the values are only stored on the item and take
        ' effect at the next activate. Both branches assign the same list, so keep them in
        ' sync.
        Try
            '' Es wird kontrolliert ob das Menü aktiviert ist wenn ja: Deaktiveren, neu initialisieren und aktivieren
            '' Wenn nein: Einfach Object initialisieren
            If _menuItem.Activated = True Then

                '' ActMenuItem deaktivieren
                _menuItem.deactivate()

                '' Objekt initialisieren
                _menuItem.CommandBar = _sCommandBar
                _menuItem.URNDestination = _sMenu
                _menuItem.URNMenu = _sURNBase & _id.ToString
                _menuItem.Text = _sName
                _menuItem.ToolTip = _sTooltip
                ' _Index is passed unchanged, including its default of -1.
                _menuItem.Index = _Index
                ' The stored Keys value, Keys.None by default, is converted into the form
                ' ActMenuItem expects. updateShortcut converts it back with
                ' ShortcutManager.getKey.
                _menuItem.ShortcutKey = ShortcutManager.getKeyArray(_oShortcut)
                ' The member name Seperator is spelled the way ActMenuItem defines it.
                _menuItem.Seperator = _bSeparator

                '' ActMenuItem aktivieren
                _menuItem.activate()
            Else

                '' Objekt initialisieren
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

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updaten der Keys
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub updateShortcut() Implements IMenuItemPlugin.updateShortcut
        Try
            '' ActMenüeintrag aktiv?
            If Not (_menuItem Is Nothing) Then
                '' ActMenuItem Shortcut updaten
                _menuItem.updateMenuShortcut()
                '' Shortcut eintragen
                _oShortcut = ShortcutManager.getKey(_menuItem.ShortcutKey)
            End If

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MenuItem eins nach oben rücken
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub moveUp() Implements IMenuItemPlugin.moveUp
        Try
            ' The entry does not change its own Index; whoever handles the event performs the
            ' move.
            RaiseEvent WantToMoveUp(Me)

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' MenuItem eins nach unten rücken
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub moveDown() Implements IMenuItemPlugin.moveDown
        Try
            RaiseEvent WantToMoveDown(Me)

        Catch ex As Exception

            '' Fehler auswerten
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Methode wird aufgerufen wenn der Menüeintrag angeklickt wurde
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuUmkreisSuche_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles _menuItem.Click
        Try
            ' The configured region and the two field names go in as stored. Both field names
            ' default to an empty string until preferences set them.
            Me.oUmkreisSuche.runUmkreisSuche(Me._ActRegion, Me._sFieldPLZ, Me._sFieldLand)

            ' Errors from runUmkreisSuche are reported through HasAnError and not as
            ' exceptions, so both this check and the Catch below are needed.
            If oUmkreisSuche.HasAnError Then
                oUmkreisSuche.ShowError(String.Empty, MsgBoxStyle.Exclamation, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
            End If

        Catch ex As Exception

            '' Fehler anzeigen
            MsgBox("Fehler beim Starten von UmkreisSuche." & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

#End Region

#Region "Destruktor"

#End Region

End Class
