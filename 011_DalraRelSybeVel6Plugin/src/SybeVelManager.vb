' Connects the host ACT! application to a set of feature modules: menu items, browser tabs,
' ACTPlus, ACTRemote, a status module and AutoData. These modules are switched on or off according
' to the license state held in a Registration object. The host calls OnLoad, which stores the
' application object so the Handles-bound events start arriving, then builds the patch manager and
' the config and info menu entries. AfterLogon runs activate, which creates the feature managers
' and lets checkRegMode decide which of them to enable. BeforeLogoff runs deactivate, which
' releases them and strips every command bar entry carrying the plugin's URN prefix. Load, unload,
' logon, logoff, view and resize events are also forwarded to the patch manager, and an
' AssemblyResolve handler set up at the start of the constructor serves assemblies the runtime
' cannot find on its own.
Imports Act.UI
Imports Act.UI.Core
Imports Act.Framework

Imports System.ComponentModel

Imports DalraRel.SybeVel6.Plugin.MenuItems
Imports DalraRel.SybeVel6.Plugin.BrowserTab
Imports DalraRel.SybeVel6.Plugin.Status
Imports DalraRel.SybeVel6.Plugin.Patch

''' <summary>
''' DalraRel : SybeVel v5
''' </summary>
''' <remarks>
''' ###########################################################################################################################################################<para/>
''' - ActPlus <para/> 
''' <para/>
''' <para/>
''' - Remote <para/> 
''' ActRemote is a code library that allows you to interact with ACT! remotely.
''' The most common use would be to open ACT! and log in in an automated fashion.
''' This means that you can use ACT! from another program (ACT!Optimum).
''' <para/>
''' (Easy way to create a package: Add the Act.Framework.dll to a copy of the ACT! Bin folder and zip it to ActRemote.zip. So no install needed) <para/>
''' http://www.codeproject.com/KB/database/ActRemote.aspx<para/>
''' http://sourceforge.net/projects/actremote/<para/>
''' <para/>
''' <para/>
''' - PrefManager Database / File 
''' <example>
'''     ' load a Preference:
'''     Dim sSchluessel As String = oPrefManager.PrefGetString("DalraRel/Test", "Tag1")
'''     ' save a Preference:
'''     oPrefManager.PrefSetString("DalraRel/Test", "Tag1", "Wert1", PrefOptionAttribute.PrefType.StandardPref)
''' </example>
''' </remarks>
Public Class SybeVelManager
    Implements Act.UI.IPlugin

    Implements ISybeVel5Manager
    Implements IHasErrorManager

#Region "Properties"
    ''' <summary>
    ''' Die Hauptapplikation.
    ''' </summary>
    Public ReadOnly Property ACTApp() As ActApplication Implements ISybeVel5Manager.ACTApp
        Get
            ' Returns the host object stored by OnLoad, so it is Nothing for as long as the host
            ' has not loaded the plugin.
            Return oActApp
        End Get
    End Property
    ''' <summary>
    ''' Declared WithEvents, so the assignment in OnLoad is what attaches every Handles oActApp.*
    ''' method in this class. Before that assignment none of the logon, logoff, view, resize or Open
    ''' handlers can run.
    ''' </summary>
    Private WithEvents oActApp As ActApplication

    ''' <summary>
    ''' Zeigt den ACTPatcher.
    ''' </summary>
    Public ReadOnly Property ACTPatcher() As PatchManager
        Get
            ' Nothing until OnLoad has built the patch manager, and it stays Nothing if that
            ' construction threw.
            Return _ACTPatcher
        End Get
    End Property

    ''' <summary>
    ''' Zeigt die Registrierung.
    ''' </summary>
    Public ReadOnly Property oRegistration() As Registration Implements ISybeVel5Manager.oRegistration
        Get
            ' Returns the same instance as the Registration property. Both are built once in the
            ' constructor, and both are Nothing if that construction failed.
            Return _Registration
        End Get
    End Property

    ''' <summary>
    ''' Die Registrierung (read by the AutoData control, 008).
    ''' </summary>
    Public ReadOnly Property Registration() As Global.DalraRel.SybeVel6.Plugin.Registration
        Get
            ' The same object as oRegistration, exposed under a second name with the fully
            ' qualified type.
            Return _Registration
        End Get
    End Property

    ''' <summary>
    ''' Der AutoData Manager.
    ''' </summary>
    Public ReadOnly Property AutoData() As AutoDataManager
        Get
            ' Set only between activate and deactivate, so outside a logged-on session this
            ' returns Nothing.
            Return _AutoDataManager
        End Get
    End Property

    ''' <summary>
    ''' Das Produkt-Icon.
    ''' </summary>
    Public ReadOnly Property ProductIcon() As Icon
        Get
            ' Read from the resources on each request; OnLoad puts the same resource icon on both
            ' menu entries.
            Return ResSybeVel.IconSybeVel
        End Get
    End Property

    ''' <summary>
    ''' Der ErrorManager der Klasse.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements ISybeVel5Manager.ErrorManager, IHasErrorManager.ErrorManager
        Get
            ' Created in the constructor with the full type name as its context text.
            ' InvokeAutoData and LoadOldConfig_Start write their errors into it.
            Return oErrorManager
        End Get
    End Property

#End Region
#Region "Private Attributes"

    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Database-backed preference store built in OnLoad. In this class it is only used by
    ''' checkRegMode, to test for and write the upgrade marker under PrefPath_ActOpt.
    ''' </summary>
    Private oPrefManager As PrefManagerDB
    ''' <summary>
    ''' Preference path whose existence tells checkRegMode that the question about importing an old
    ''' configuration has already been handled.
    ''' </summary>
    Private Const PrefPath_ActOpt As String = "DalraRel/SybeVel"

    ''' <summary>
    ''' Created in the constructor, before the host application object exists, so the license mode
    ''' is already available when OnLoad and the first logon run.
    ''' </summary>
    Private _Registration As Registration
    ''' <summary>
    ''' Apart from _ACTPatcher, which OnLoad creates once, the six manager fields here are created
    ''' together in activate and set to Nothing together in deactivate. Every member that
    ''' dereferences them therefore needs a logged-on session.
    ''' </summary>
    Private _MenuItemManager As MenuItemManager
    Private _BrowserTabManager As BrowserTabManager
    Private _ActPlus As ActPlus.ActPlusClass
    Private _ActRemote As ActRemote.ActRemoteClass
    Private _StatusPlugin As StatusPlugin
    Private _ACTPatcher As PatchManager
    Private _AutoDataManager As AutoDataManager

    ''' <summary>
    ''' WithEvents, so mnuConfig_Clicked and mnuInfo_Clicked are bound to these items as soon as
    ''' OnLoad assigns them.
    ''' </summary>
    Private WithEvents menuConfig As MenuItems.ActMenuItem
    Private WithEvents menuInfo As MenuItems.ActMenuItem
    ''' <summary>
    ''' True only between a completed AfterLogon handler and the next BeforeLogoff. oActApp_Open
    ''' reads it so that it calls checkRegMode only while the feature managers exist.
    ''' </summary>
    Private _UserIsLogOn As Boolean
    ''' <summary>
    ''' Hands the old configuration path from LoadOldConfig to LoadOldConfig_Start, because the
    ''' EventHandler signature of the latter cannot carry it.
    ''' </summary>
    Private _sPath As String

#End Region
#Region "Constructor"
    ''' <summary>
    ''' Initialize the Registration globale Registration
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            ' The resolve folder and assembly name lists are filled before any other object is
            ' created. The AssemblyResolve handler was attached when m_MainDomain was initialised,
            ' so it can already serve loads triggered by the steps below.
            InitExtraResolveFolders()
            InitExtraACTAssemblies()

            oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            ' The registration has its own Try, so a license setup failure shows its own message
            ' and leaves the object Nothing or partly set up. The outer handler then only catches
            ' failures of the resolve setup and the error manager.
            Try
                _Registration = New Registration()
                _Registration.init(ResSybeVel.DemoTextTitel & vbNewLine & ResSybeVel.DemoTextAutoNum & vbNewLine & ResSybeVel.DemoTextACTReplace)
                ' The display name is derived from the registration, so it is set only when init
                ' returned without an exception.
                MSGlobal.ProductDisplayName = MSGlobal.GetProductDisplayName(_Registration)
            Catch ex As Exception
                MsgBox("Es konnte nicht die DalraRel Registrierung initalisiert werden." & vbNewLine & vbNewLine & ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub
#End Region
#Region "ACT Derived Methods"

    ''' <summary>
    ''' Bei Beenden aufgerufen.
    ''' </summary>
    Public Overloads Sub OnUnLoad() Implements Act.UI.IPlugin.OnUnload
        ' Only the patch step runs on unload. Releasing the feature managers is left to
        ' deactivate, which runs on BeforeLogoff.
        _ACTPatcher.DoPatches(enmACTEvent.OnUnload)
    End Sub

    ''' <summary>
    ''' Beim Laden des Plugins wird es mit der Hauptapplikation verknüpft.
    ''' </summary>
    ''' <param name="oApp">Hauptapplikation.</param>
    ''' <remarks>Initialisierung der Attribute. Erstelle Menüeinträge.</remarks>
    Public Overloads Sub OnLoad(ByVal oApp As Act.UI.ActApplication) Implements Act.UI.IPlugin.OnLoad
        Try
            Me.oActApp = oApp
            ActGlobal.setACTVersion(oApp)

            Try
                ' A failed preference store is only recorded in ErrorManager, not shown.
                ' checkRegMode later uses oPrefManager inside its own Try and reports such a
                ' failure as an error while loading the old configuration.
                oPrefManager = New PrefManagerDB(oActApp.ActFramework)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            Try
                ' The patch manager receives both the host and this class, and it runs the patches
                ' for OnLoad at once. Each host event handler below calls it again with its own
                ' event value.
                _ACTPatcher = New PatchManager(oApp, Me)
                _ACTPatcher.DoPatches(enmACTEvent.OnLoad)
            Catch ex As Exception
                MsgBox("Fehler beim Initialisieren vom ACTPatcher." & vbNewLine & ex.Message)
            End Try

            'Menüeinträge registrieren
            Try
                ' The config entry goes on the connected menu bar under the Tools menu. It is only
                ' created here; checkRegMode activates it once the license mode allows it.
                menuConfig = New MenuItems.ActMenuItem(oApp)
                menuConfig.CommandBar = menuConfig.getConnectedMenuBar
                menuConfig.URNDestination = menuConfig.getActMenuURN(ActGlobal.ActMenus.Tools)
                menuConfig.URNMenu = ResSybeVel.URN_SybeVel_Config
                menuConfig.Text = ResSybeVel.txtSybeVelPreferences
                menuConfig.ToolTip = ResSybeVel.tipSybeVelPreferences
                menuConfig.Icon = ResSybeVel.IconSybeVel
                menuConfig.Seperator = False

                ' The info entry reuses menuConfig's menu bar and URN lookup, so menuConfig must
                ' be constructed first. It lands under Help with a separator, and activate
                ' switches it on whatever the license mode is, which keeps the registration dialog
                ' reachable.
                menuInfo = New MenuItems.ActMenuItem(oApp)
                menuInfo.CommandBar = menuConfig.getConnectedMenuBar
                menuInfo.URNDestination = menuConfig.getActMenuURN(ActGlobal.ActMenus.Help)
                menuInfo.URNMenu = ResSybeVel.URN_SybeVel_Info
                menuInfo.Text = ResSybeVel.txtSybeVelInfos
                menuInfo.ToolTip = ResSybeVel.tipSybeVelInfos
                menuInfo.Icon = ResSybeVel.IconSybeVel
                menuInfo.Seperator = True

            Catch ex As Exception
                MsgBox("Fehler beim Initialisieren der MenuEinträge Konfiguration und Info.")
            End Try
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.OnLoad()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#Region "ACT Events"

    Private Sub oActApp_BeforeLogon(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.BeforeLogon
        ' Only the patch step runs here; no feature state changes before logon.
        _ACTPatcher.DoPatches(enmACTEvent.OnBeforeLogOn)
    End Sub

    Private Sub oActApp_AfterLogon(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.AfterLogon
        ' The after-logon patches run before activate, so they see the host before any feature
        ' manager exists.
        _ACTPatcher.DoPatches(enmACTEvent.OnAfterLogOn)
        Try
            activate()
            ' activate handles its own exceptions, so reaching this assignment does not prove that
            ' every feature manager was created and activated.
            _UserIsLogOn = True
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.oActApp_AfterLogon()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_BeforeLogoff(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.BeforeLogoff
        ' The patches run first, while the feature managers still exist. deactivate then releases
        ' them, and clearing the flag stops oActApp_Open from re-applying the license mode.
        _ACTPatcher.DoPatches(enmACTEvent.OnBeforeLogOff)
        Try
            deactivate()
            _UserIsLogOn = False
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.oActApp_BeforeLogoff()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_AfterLogoff(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.AfterLogoff
        ' After logoff the feature managers are already gone, so only the patch manager takes
        ' part.
        _ACTPatcher.DoPatches(enmACTEvent.OnAfterLogOff)
    End Sub

    Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentViewChanged
        ' View changes and window resizes go straight to the patch manager with their own event
        ' values; this class does nothing else on them.
        _ACTPatcher.DoPatches(enmACTEvent.OnCurrentViewChanged)
    End Sub

    Private Sub oActApp_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.ResizeEnd
        _ACTPatcher.DoPatches(enmACTEvent.ResizeEnd)
    End Sub

#End Region

#Region "Activate - Deactivate"

    ''' <summary>
    ''' Wird nach dem Verknüpfen mit der Hauptapp aufgerufen.
    ''' </summary>
    ''' <remarks>Erstellt alle benötigten Objekte und die Menüstruktur.</remarks>
    Public Sub activate() Implements ISybeVel5Manager.activate
        Try
            ' Entries left from an earlier session carry the same URN prefix. Removing them first
            ' keeps repeated logons from stacking duplicate menu entries.
            removeMenuItems(ResSybeVel.URN_SybeVel)
            ' The info entry is switched on unconditionally, unlike menuConfig, which waits for
            ' checkRegMode.
            menuInfo.activate()

            ' Each manager receives the host and this class. All six must exist before
            ' checkRegMode runs, because it dereferences every one of them.
            _MenuItemManager = New MenuItemManager(oActApp, Me)
            _BrowserTabManager = New BrowserTabManager(oActApp, Me)
            _ActPlus = New ActPlus.ActPlusClass(oActApp, Me)
            _ActRemote = New ActRemote.ActRemoteClass(oActApp, Me)
            _StatusPlugin = New StatusPlugin(oActApp, Me)
            _AutoDataManager = New AutoDataManager(oActApp, Me)

            ' The license mode decides here which of the new managers get activated and whether
            ' ActPlus and ActRemote load and apply their stored settings.
            checkRegMode()

            If _ActPlus IsNot Nothing Then
                ' The patch manager is handed the ActPlus instance only after checkRegMode has
                ' loaded its preferences and set its activation state.
                _ACTPatcher.SetACTPlus(_ActPlus)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Alle Ressourcen freigeben.
    ''' </summary>
    ''' <remarks>Listener deregistrieren, Echtzeit Objekte freigeben, auch MenuitesmManager</remarks>
    Public Sub deactivate() Implements ISybeVel5Manager.deactivate
        Try
            ' Each manager's deactivate runs before its reference is dropped, so every manager can
            ' undo its own activation while the object still exists.
            _MenuItemManager.deactivate()
            _BrowserTabManager.deactivate()
            _ActPlus.deactivate()
            _ActRemote.deactivate()
            _StatusPlugin.deactivate()
            _AutoDataManager.deactivate()

            ' After these assignments, members that use the managers need another activate before
            ' they can work. This includes checkRegMode, fillConfigListView and the add, remove
            ' and reset members.
            _MenuItemManager = Nothing
            _BrowserTabManager = Nothing
            _ActPlus = Nothing
            _ActRemote = Nothing
            _StatusPlugin = Nothing
            _AutoDataManager = Nothing

            ' The menu entries go last: both items are switched off, then any command bar entry
            ' still carrying the URN prefix is stripped, mirroring the cleanup at the start of
            ' activate.
            menuConfig.deactivate()
            menuInfo.deactivate()
            removeMenuItems(ResSybeVel.URN_SybeVel)

        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#End Region
#Region "Menu Management"

#Region "Hauptinfos"
    ''' <summary>
    ''' Der Konfig ist angeklickt. Konfigurationsfenster aufrufen.
    ''' </summary>
    ''' <param name="sender">Optioal</param>
    ''' <param name="e">Optioal</param>
    Private Sub mnuConfig_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuConfig.Click
        Try
            ' A new modal form is built for each click and receives the host and this manager.
            ' Registering it as an owned form and passing the host to ShowDialog keeps it above
            ' the host window.
            Dim frmConfig As ConfigForm = New ConfigForm
            frmConfig.ACTApp = oActApp
            frmConfig.ActOpt = Me
            oActApp.AddOwnedForm(frmConfig)
            frmConfig.ShowDialog(oActApp)
        Catch ex As Exception
            MsgBox("Fehler beim Anzeigen des Konfigurationfensters." & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Zeigt den Infodialog.
    ''' </summary>
    Private Sub mnuInfo_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuInfo.Click
        Try
            Dim frmInfo As InfoForm = New InfoForm(oActApp, Me)

            With frmInfo
                ' Demo lists the remaining time and calls and leaves the register button enabled.
                ' Standard and Company list the license data and, for a time-limited license, the
                ' expiry date in long date format ("D"), with the button disabled. Any other mode
                ' shows only "Nicht registriert" and enables the button.
                Select Case _Registration.RegistrierungsModus
                    Case RegistrationMode.Demo
                        .PrintRegistrierung("Lizenztyp", _Registration.Lizenztyp)
                        .PrintRegistrierung("Restl. Dauer", _Registration.Testdauer.ToString)
                        .PrintRegistrierung("Restl. Aufrufe", _Registration.Testversuche.ToString)
                        .PrintRegistrierung("Hinweis SybeVel5", "DemoHinweisSybeVel")
                        .cmdReg.Enabled = True
                    Case RegistrationMode.Standard, RegistrationMode.Company
                        .PrintRegistrierung("Lizenztyp", _Registration.Lizenztyp)
                        .PrintRegistrierung("Systemnummer", _Registration.Systemnummer)
                        .PrintRegistrierung("Lizenznummer", _Registration.Lizenznummer)
                        .PrintRegistrierung("Registriercode", _Registration.Registriercode)
                        If (_Registration.IsTimeLimited) Then
                            .PrintRegistrierung("Lizenz ist gültig bis", _Registration.TimeLimit.ToString("D"))
                        End If
                        .cmdReg.Enabled = False
                    Case Else
                        .PrintRegistrierung(String.Empty, "Nicht registriert")
                        .cmdReg.Enabled = True
                End Select
            End With

            oActApp.AddOwnedForm(frmInfo)

            With frmInfo
                ' Retry is the result that requests registration. The code is entered,
                ' checkRegMode applies the new mode to the running features, and the method calls
                ' itself so that a fresh dialog shows the updated data. Each further Retry adds
                ' one more nested call.
                If .ShowDialog(oActApp) = DialogResult.Retry Then
                    _Registration.RegistrierungEingeben()
                    checkRegMode()
                    mnuInfo_Clicked(sender, e)
                End If
            End With
        Catch ex As Exception
            MsgBox("Das Infofenster von DalraRel SybeVel5 konnte nicht angezeigt werden." & vbNewLine & "Fehler: " & ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub

#End Region

#End Region
#Region "Preference Management"

    ''' <summary>
    ''' Löscht die unnötigen *.pref Dateien die ACT! anlegt. Nur benutzt, wenn Einstellungen aus Datenbank geladen werden.
    ''' </summary>
    ''' <param name="start">Start des Dateinamens.</param>
    Private Sub removePrefFiles(ByVal start As String)
        ' Folder of the host's user preference files.
        Dim sPath As String = oActApp.ActFramework.Preferences.UserPreferences.GetPath()

        Dim oDirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sPath)
        ' The pattern is start followed by "*", so every file whose name begins with start
        ' matches, whatever its extension. For example, "DalraRel" matches "DalraRel.pref" and
        ' "DalraRelTabs.pref". Each match is deleted without asking.
        Dim aFiles() As System.IO.FileInfo = oDirInfo.GetFiles(start & "*")

        For i As Integer = 0 To aFiles.Length - 1
            aFiles(i).Delete()
        Next
    End Sub

#End Region
#Region "Config Listview Füllung"

    ''' <summary>
    ''' Die anzuzeigenden Objekte hinzufügen.
    ''' </summary>
    Public Sub fillConfigListView(ByVal oListView As ListView) Implements ISybeVel5Manager.fillConfigListView
        Dim oMainForm As Form = Nothing
        Try
            ' Items and groups are cleared first because each filler below adds its own group and
            ' items. Calling this again therefore rebuilds the list rather than duplicating it.
            oListView.Items.Clear()
            oListView.Groups.Clear()
            ' The wait cursor goes on the containing form only if the list view sits on one.
            oMainForm = oListView.FindForm
            If oMainForm IsNot Nothing Then
                oMainForm.Cursor = Cursors.WaitCursor
            End If
            ' BeginUpdate suspends repainting while groups and items are added, and EndUpdate
            ' below repaints once.
            oListView.BeginUpdate()
            ' Menu items and browser tabs are listed only while their manager is activated, which
            ' checkRegMode allows only in a licensed mode. ActPlus and ActRemote are listed
            ' whenever their objects exist.
            If _MenuItemManager.Activated Then
                _MenuItemManager.fillConfigListView(oListView)
            End If
            If _BrowserTabManager.Activated Then
                _BrowserTabManager.fillConfigListView(oListView)
            End If

            fillListViewWithActPlus(oListView)
            fillListViewWithActRemote(oListView)
            ' Column widths are adjusted only after all items are present, because the sizing
            ' compares item texts with the column headers.
            autosizeListViewColumns(oListView)

            oListView.EndUpdate()
            oListView.Select()

        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.fillConfigListView()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
        ' Reset outside the Try, so an exception while filling does not leave the form showing the
        ' wait cursor.
        If oMainForm IsNot Nothing Then
            oMainForm.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Passt die Spaltenbreite für eine Listview an.
    ''' </summary>
    Private Sub autosizeListViewColumns(ByVal oListView As ListView)
        ' Only the Details view shows columns, so other views are left unchanged.
        If oListView.View <> View.Details Then Exit Sub
        With oListView
            ' Alle Spalten der ListView
            For i As Integer = 0 To .Columns.Count - 1
                ' Alle Einträge der ListView
                For i2 As Integer = 0 To .Items.Count - 1
                    Try
                        ' For each column, rows are scanned until the first cell text longer than
                        ' the header text. That column then gets width -1, which makes the
                        ' ListView fit it to its widest item, and the scan moves on. A header
                        ' "Name" (4 characters) and a cell "SchnellSuche" (12) switch the column
                        ' to auto width. Cells missing from short rows throw and are skipped by
                        ' the empty Catch.
                        If .Items(i2).SubItems(i).Text.Length > .Columns(i).Text.Length Then
                            .Columns(i).Width = -1
                            Exit For
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Die ActPlus Instanz als ListViewItem einfügen.
    ''' </summary>
    Private Sub fillListViewWithActPlus(ByVal oListView As ListView)
        Try
            ' Nothing is added when the list view or the ActPlus instance is Nothing. Otherwise
            ' one group with key "GroupActPlus" and one item are added.
            If oListView IsNot Nothing AndAlso _ActPlus IsNot Nothing Then
                'Gruppe erstellen
                Dim oGroup As ListViewGroup = New ListViewGroup("GroupActPlus", "ACTPlus")

                ' Gruppe der ListView hinzufügen
                oListView.Groups.Add(oGroup)

                'ListViewItem hinzufügen
                Dim oItem As ListViewItem = createListViewItemActPlus(_ActPlus, oGroup)
                If oItem IsNot Nothing Then
                    oListView.Items.Add(oItem)
                End If

            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.fillListViewWithActPlus()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Die ActRemote Instanz als ListViewItem einfügen.
    ''' </summary>
    Private Sub fillListViewWithActRemote(ByVal oListView As ListView)
        Try
            ' Same layout as fillListViewWithActPlus, using its own group keyed "GroupActRemote".
            If oListView IsNot Nothing AndAlso _ActRemote IsNot Nothing Then
                'Gruppe erstellen
                Dim oGroup As ListViewGroup = New ListViewGroup("GroupActRemote", "ACTRemote")

                ' Gruppe der ListView hinzufügen
                oListView.Groups.Add(oGroup)

                'ListViewItem hinzufügen
                Dim oItem As ListViewItem = createListViewItemActRemote(_ActRemote, oGroup)
                If oItem IsNot Nothing Then
                    oListView.Items.Add(oItem)
                End If

            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.fillListViewWithActRemote()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Erstellt einen Eintrag der als ListViewItem verwendet wird.
    ''' </summary>
    ''' <returns>ListViewItem oder Nothing.</returns>
    Private Function createListViewItemActPlus(ByVal oActPlus As ActPlus.ActPlusClass, ByVal oListViewGroup As ListViewGroup) As ListViewItem
        Try
            ' Index into the list view's image list that gives this row its icon.
            Dim ImageIndex As Integer = 7

            Dim oListViewItem As ListViewItem = New ListViewItem()
            ' Without an instance the item comes back blank rather than Nothing.
            ' fillListViewWithActPlus only calls this with a non-Nothing instance.
            If oActPlus IsNot Nothing Then
                ' Tag keeps the ActPlus object on the row so the row can be traced back to the
                ' module, and the check box mirrors its Activated state.
                oListViewItem.Tag = oActPlus
                oListViewItem.Checked = oActPlus.Activated
                oListViewItem.Group = oListViewGroup
                oListViewItem.Text = "ACTPlus"
                ' Text fills the first column, and the five subitems fill the next five. The name
                ' appears again in the fourth of them, with the others left empty.
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add("ACTPlus")
                oListViewItem.SubItems.Add(String.Empty)

                oListViewItem.ToolTipText = "ACTPlus"

                oListViewItem.ImageIndex = ImageIndex
            End If
            Return oListViewItem
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.createListViewItemActPlus()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Erstellt einen Eintrag der als ListViewItem verwendet wird.
    ''' </summary>
    ''' <returns>ListViewItem oder Nothing.</returns>
    Private Function createListViewItemActRemote(ByVal oActRemote As ActRemote.ActRemoteClass, ByVal oListViewGroup As ListViewGroup) As ListViewItem
        Try
            ' Index into the list view's image list that gives this row its icon.
            Dim ImageIndex As Integer = 8

            Dim oListViewItem As ListViewItem = New ListViewItem()
            If oActRemote IsNot Nothing Then
                ' Same row shape as createListViewItemActPlus: the Tag holds the module and the
                ' check box mirrors Activated.
                oListViewItem.Tag = oActRemote
                oListViewItem.Checked = oActRemote.Activated
                oListViewItem.Group = oListViewGroup
                oListViewItem.Text = "ACTRemote"
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add(String.Empty)
                oListViewItem.SubItems.Add("ACTRemote")
                oListViewItem.SubItems.Add(String.Empty)

                oListViewItem.ToolTipText = "ACTRemote"

                ' Bold marks an ActRemote whose preferences are stored globally, and regular marks
                ' one stored as a standard preference. The new Font is built from the item's
                ' current font, so only the style changes.
                If Not oActRemote.GlobalPref Then
                    oListViewItem.Font = New Font(oListViewItem.Font, FontStyle.Regular)
                Else
                    oListViewItem.Font = New Font(oListViewItem.Font, FontStyle.Bold)
                End If

                oListViewItem.ImageIndex = ImageIndex
            End If
            Return oListViewItem
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.createListViewItemActRemote()" & vbNewLine & vbNewLine & ex.ToString)
            Return Nothing
        End Try
    End Function

#End Region
#Region "Registrierung"

    ''' <summary>
    ''' Die licenz überprüfen.
    ''' </summary>
    Private Sub oActApp_Open(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.Open
        Try
            ' The license is re-checked every time the host raises Open. The mode is re-applied
            ' only while a user is logged on, because before activate the managers that
            ' checkRegMode touches are Nothing.
            _Registration.checkRegistrierung()
            If _UserIsLogOn Then
                checkRegMode()
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.oActApp_Open()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Überprüft den Registrierungsstatus.
    ''' </summary>
    Public Sub checkRegMode()
        Try
            If _Registration IsNot Nothing Then
                Select Case _Registration.RegistrierungsModus
                    ' Demo, Standard and Company all enable the same feature set; only the info
                    ' dialog treats Demo differently.
                    Case RegistrationMode.Demo, RegistrationMode.Standard, RegistrationMode.Company
                        ' Each manager is activated only if it is not already active. Calling this
                        ' again after registration or on Open therefore leaves running features
                        ' alone. Any error a manager records during activation is shown once and
                        ' then cleared.
                        If Not menuConfig.Activated Then menuConfig.activate()
                        If Not _MenuItemManager.Activated Then
                            _MenuItemManager.activate()
                            If _MenuItemManager.ErrorManager.HasAnError Then
                                MsgBox(_MenuItemManager.ErrorManager.ErrorMessage)
                                _MenuItemManager.ErrorManager.ClearError()
                            End If
                        End If
                        If Not _BrowserTabManager.Activated Then
                            _BrowserTabManager.activate()
                            If _BrowserTabManager.ErrorManager.HasAnError Then
                                MsgBox(_BrowserTabManager.ErrorManager.ErrorMessage)
                                _BrowserTabManager.ErrorManager.ClearError()
                            End If
                        End If

                        ' ActPlus and ActRemote reload their full stored settings on each call.
                        ' Their own Enabled setting then decides between activate and deactivate,
                        ' so a licensed mode alone does not switch them on.
                        _ActPlus.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        If _ActPlus.Enabled Then
                            _ActPlus.activate()
                        Else
                            _ActPlus.deactivate()
                        End If

                        _ActRemote.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                        If _ActRemote.Enabled Then
                            _ActRemote.activate()
                        Else
                            _ActRemote.deactivate()
                        End If
                        If _ActRemote.ErrorManager.HasAnError Then
                            MsgBox(_ActRemote.ErrorManager.ErrorMessage)
                            _ActRemote.ErrorManager.ClearError()
                        End If

                        ' Status and AutoData are activated on each call, without an Activated
                        ' check.
                        _StatusPlugin.activate()
                        _AutoDataManager.activate()

                        Try
                            ' The upgrade check runs only while the marker under PrefPath_ActOpt
                            ' is missing. If the old config.xml exists in the user's application
                            ' data folder, the user is asked whether to import it. The import
                            ' needs the managers activated above, because the add members store
                            ' nothing unless the managers are active.
                            If Not oPrefManager.PrefExist(PrefPath_ActOpt) Then
                                Dim sPathOldConfig As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DalraRel\SybeVel3\config.xml"
                                If System.IO.File.Exists(sPathOldConfig) Then
                                    Dim msgB As MsgBoxResult = MsgBox("Es wurde eine SybeVel3 Konfiguration gefunden." & vbNewLine & _
                                                      "Soll diese in SybeVel5 übernommen werden?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
                                    If msgB = MsgBoxResult.Yes Then
                                        LoadOldConfig(sPathOldConfig)
                                    End If
                                End If
                                ' The marker is written whether or not the old file existed and
                                ' whatever the user answered, so the question is not asked again
                                ' while the marker exists. Following the path, tag, value, type
                                ' order of PrefSetString, it stores the current user's ID under
                                ' the tag "4.0".
                                oPrefManager.PrefSetString(PrefPath_ActOpt, "4.0", oActApp.ActFramework.CurrentUser.ID, PrefOptionAttribute.PrefType.StandardPref)
                            End If
                        Catch ex As Exception
                            MsgBox("Fehler beim Laden der alten SybeVel3 Konfiguration." & vbNewLine & vbNewLine & ex.ToString)
                        End Try

                    Case Else
                        ' Any other mode, like a missing registration in the Else below, switches
                        ' off every feature and the config entry. The info entry stays active so
                        ' that registration can still be entered.
                        menuConfig.deactivate()
                        _MenuItemManager.deactivate()
                        _BrowserTabManager.deactivate()
                        _ActPlus.deactivate()
                        _ActRemote.deactivate()
                        _StatusPlugin.deactivate()
                        _AutoDataManager.deactivate()
                End Select
            Else
                menuConfig.deactivate()
                _MenuItemManager.deactivate()
                _BrowserTabManager.deactivate()
                _ActPlus.deactivate()
                _ActRemote.deactivate()
                _StatusPlugin.deactivate()
                _AutoDataManager.deactivate()
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.checkRegMode()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region
#Region "Upgrade SybeVel3 > SybeVel5"

    ''' <summary>
    ''' Nur für Upgrade. Bitte nicht verwenden.
    ''' </summary>
    Public Sub LoadOldConfig(ByVal sPath As String)
        Try
            _sPath = sPath

            Dim frmStatus As StatusForm2 = New StatusForm2()
            frmStatus.lblTitle.Text = "SybeVel5"
            frmStatus.lblInfo1.Text = "Lade alte SybeVel3 Konfiguration."
            frmStatus.lblInfo2.Text = String.Empty
            frmStatus.lblInfo3.Text = String.Empty
            frmStatus.picIcon.Image = ResSybeVel.Logo32_SybeVel
            ' The cancel button is hidden, so the import cannot be stopped from the dialog once it
            ' has started.
            frmStatus.cmdCancel.Visible = False

            ' The work itself happens in LoadOldConfig_Start, which the form receives as its
            ' StartEvent and which expects the form as sender. ShowDialog blocks here until the
            ' form is closed.
            frmStatus.StartEvent = New EventHandler(AddressOf LoadOldConfig_Start)

            oActApp.AddOwnedForm(frmStatus)
            frmStatus.ShowDialog(oActApp)
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.LoadOldConfig()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Starte das Laden des Thread.
    ''' </summary>
    Public Sub LoadOldConfig_Start(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim iCount As Integer
            ' The sender must be the StatusForm2 that raised the start event. Any other sender
            ' records an error and imports nothing.
            Dim oFrmStatus As StatusForm2 = TryCast(sender, StatusForm2)
            If oFrmStatus Is Nothing Then
                Me.ErrorManager.SetError("Status Fenster konnte nicht initialisiert werden.")
                Exit Sub
            End If

            Dim oConfig As OldConfig.clConfiguration = Nothing
            Try
                ' A load failure is reported and leaves oConfig as Nothing, which skips every
                ' section below.
                oConfig = OldConfig.clConfiguration.Load(_sPath)
            Catch ex As Exception
                MsgBox("Die alte SybeVel3 Konfiguration konnte nicht geladen werden." & vbNewLine & vbNewLine & ex.Message)
            End Try

            If Not oConfig Is Nothing Then

                ' progressBar1 counts seven sections: 1 quick search, 2 ACTReplace, 3 AutoNum, 4
                ' ACTRemote, and 5 to 7 browser tabs for contacts, groups and companies.
                ' progressBar2 shows progress inside a section and is reset to 0 of 1 at each
                ' section start.
                oFrmStatus.progressBar1.Minimum = 0
                oFrmStatus.progressBar1.Maximum = 7
                oFrmStatus.progressBar1.Value = 0
                oFrmStatus.lblInfo3.Text = String.Empty

                'Add SchnellSuche
                oFrmStatus.lblInfo2.Text = "Lade alte SchnellSuche Einstellungen"
                oFrmStatus.progressBar1.Value = 1
                oFrmStatus.progressBar2.Minimum = 0
                oFrmStatus.progressBar2.Maximum = 1
                oFrmStatus.progressBar2.Value = 0
                ' The import runs on the UI thread, so DoEvents is what lets the dialog repaint
                ' the new labels and bars between steps.
                Windows.Forms.Application.DoEvents()
                ' Each section has its own Try, so a failing section is reported and the following
                ' sections still run.
                Try
                    If oConfig.conf_SchnellSuche IsNot Nothing Then
                        Dim oSchnellSuche As New MenuItemSchnellSuche(oActApp, Me)
                        oSchnellSuche.Name = "SchnellSuche"
                        oSchnellSuche.Tooltip = "Durchsucht mehrere voreingestellte Felder gleichzeitig nach Wortfragmenten"
                        oSchnellSuche.Description = "Sucht die eingegebenen Wortfragmente in mehreren Feldern"
                        oSchnellSuche.CommandBar = oActApp.Explorer.CONNECTED_MENUBAR
                        oSchnellSuche.Menu = ResMenuItems.MenuLookup
                        oSchnellSuche.Index = 2
                        oSchnellSuche.Separator = True
                        oSchnellSuche.Shortcut = ShortcutManager.getKey(oConfig.conf_SchnellSuche.optMenuSettings.ShortcutKeys)
                        ' Like every item created by this import, it gets ID -1 and GlobalPref
                        ' False. Its role is copied only when the old configuration holds access
                        ' settings for that feature.
                        oSchnellSuche.ID = -1
                        oSchnellSuche.ActRegion = ActGlobal.ActRegion.Contact
                        oSchnellSuche.FieldArray = oConfig.conf_SchnellSuche.optSuchFelder.sList
                        If oSchnellSuche.FieldArray IsNot Nothing Then
                            For iCount = 0 To oSchnellSuche.FieldArray.Length - 1
                                ' Old field names without a table part get the contact table
                                ' prefix. "COMPANY" becomes "TBL_CONTACT.COMPANY", while
                                ' "TBL_CONTACT.CITY" and empty entries stay as they are.
                                If Not String.IsNullOrEmpty(oSchnellSuche.FieldArray(iCount)) AndAlso oSchnellSuche.FieldArray(iCount).IndexOf(".") < 0 Then
                                    oSchnellSuche.FieldArray(iCount) = "TBL_CONTACT." & oSchnellSuche.FieldArray(iCount)
                                End If
                            Next
                        End If
                        oSchnellSuche.refreshActMenuItem()
                        oSchnellSuche.GlobalPref = False
                        If oConfig.asSchnellSuche IsNot Nothing Then oSchnellSuche.NeededRole = oConfig.asSchnellSuche.changeRole
                        ' addSchnellSuche keeps the item only while the menu item manager is
                        ' activated, and it saves the whole quick-search list at once.
                        addSchnellSuche(oSchnellSuche)
                    End If
                Catch ex As Exception
                    MsgBox("Fehler beim Laden der alten SchnellSuche Einstellungen." & vbNewLine & vbNewLine & ex.ToString)
                End Try

                'Add ActReplace
                oFrmStatus.lblInfo2.Text = "Lade alte ACTReplace Einstellungen"
                oFrmStatus.progressBar1.Value = 2
                oFrmStatus.progressBar2.Minimum = 0
                oFrmStatus.progressBar2.Maximum = 1
                oFrmStatus.progressBar2.Value = 0
                Windows.Forms.Application.DoEvents()
                Try
                    If oConfig.conf_ACTReplace IsNot Nothing Then
                        Dim oACTReplace As New MenuItemActReplace(oActApp, Me)
                        oACTReplace.Name = "ACTReplace"
                        oACTReplace.Tooltip = "Ermöglicht das Suchen / Ersetzen von Fragmenten in beliebigen Feldern"
                        oACTReplace.Description = "Suchen / Ersetzen von Fragmenten in beliebigen Feldern"
                        oACTReplace.CommandBar = oActApp.Explorer.CONNECTED_MENUBAR
                        oACTReplace.Menu = ResMenuItems.MenuEdit
                        oACTReplace.Index = -1
                        oACTReplace.Separator = True
                        oACTReplace.Shortcut = ShortcutManager.getKey(oConfig.conf_ACTReplace.optMenuSettings.ShortcutKeys)
                        oACTReplace.ID = -1
                        oACTReplace.refreshActMenuItem()
                        oACTReplace.GlobalPref = False
                        If oConfig.asACTReplace IsNot Nothing Then oACTReplace.NeededRole = oConfig.asACTReplace.changeRole
                        ' Stored through the same activated-manager check and immediate global
                        ' save as the quick search.
                        addActReplace(oACTReplace)
                    End If
                Catch ex As Exception
                    MsgBox("Fehler beim Laden der alten ACTReplace Einstellungen." & vbNewLine & vbNewLine & ex.ToString)
                End Try

                'Add AutoNum
                oFrmStatus.lblInfo2.Text = "Lade alte AutoNum Einstellungen"
                oFrmStatus.progressBar1.Value = 3
                oFrmStatus.progressBar2.Minimum = 0
                oFrmStatus.progressBar2.Maximum = 1
                oFrmStatus.progressBar2.Value = 0
                Windows.Forms.Application.DoEvents()
                Try
                    If oConfig.conf_AutoNum IsNot Nothing Then
                        ' Up to three AutoNum entries are created, one each for contacts, groups
                        ' and companies, and only for regions whose old number field name is set.
                        ' They share the warning flag and the role; only the contact entry gets a
                        ' separator.
                        If Not String.IsNullOrEmpty(oConfig.conf_AutoNum.sNumFieldContact) Then
                            Dim oAutoNumContact As New MenuItemAutoNum(oActApp, Me)
                            oAutoNumContact.Name = "AutoNum - Kontakte"
                            oAutoNumContact.Tooltip = "Fortlaufende Nummerierung von Datensätzen"
                            oAutoNumContact.Description = "Fortlaufende Nummerierung von Datensätzen"
                            oAutoNumContact.CommandBar = oActApp.Explorer.CONNECTED_MENUBAR
                            oAutoNumContact.Menu = ResMenuItems.MenuEdit
                            oAutoNumContact.Index = -1
                            oAutoNumContact.Separator = True
                            oAutoNumContact.ID = -1
                            oAutoNumContact.ActRegion = ActGlobal.ActRegion.Contact
                            oAutoNumContact.NumField = oConfig.conf_AutoNum.sNumFieldContact
                            oAutoNumContact.Prefix = oConfig.conf_AutoNum.sPraefixContact
                            oAutoNumContact.Suffix = String.Empty
                            ' Prefix and digit count come from the old per-region settings. The
                            ' suffix starts empty for every region.
                            oAutoNumContact.NumLength = oConfig.conf_AutoNum.lStellenContact
                            oAutoNumContact.ShowLengthWarning = oConfig.conf_AutoNum.bMeldung
                            oAutoNumContact.refreshActMenuItem()
                            oAutoNumContact.GlobalPref = False
                            If oConfig.asAutoNum IsNot Nothing Then oAutoNumContact.NeededRole = oConfig.asAutoNum.changeRole
                            addAutoNum(oAutoNumContact)
                        End If
                        If Not String.IsNullOrEmpty(oConfig.conf_AutoNum.sNumFieldGroup) Then
                            Dim oAutoNumGroup As New MenuItemAutoNum(oActApp, Me)
                            oAutoNumGroup.Name = "AutoNum - Gruppen"
                            oAutoNumGroup.Tooltip = "Fortlaufende Nummerierung von Datensätzen"
                            oAutoNumGroup.Description = "Fortlaufende Nummerierung von Datensätzen"
                            oAutoNumGroup.CommandBar = oActApp.Explorer.CONNECTED_MENUBAR
                            oAutoNumGroup.Menu = ResMenuItems.MenuEdit
                            oAutoNumGroup.Index = -1
                            oAutoNumGroup.Separator = False
                            oAutoNumGroup.ID = -1
                            oAutoNumGroup.ActRegion = ActGlobal.ActRegion.Group
                            oAutoNumGroup.NumField = oConfig.conf_AutoNum.sNumFieldGroup
                            oAutoNumGroup.Prefix = oConfig.conf_AutoNum.sPraefixGroup
                            oAutoNumGroup.Suffix = String.Empty
                            oAutoNumGroup.NumLength = oConfig.conf_AutoNum.lStellenGroup
                            oAutoNumGroup.ShowLengthWarning = oConfig.conf_AutoNum.bMeldung
                            oAutoNumGroup.refreshActMenuItem()
                            oAutoNumGroup.GlobalPref = False
                            If oConfig.asAutoNum IsNot Nothing Then oAutoNumGroup.NeededRole = oConfig.asAutoNum.changeRole
                            addAutoNum(oAutoNumGroup)
                        End If
                        If Not String.IsNullOrEmpty(oConfig.conf_AutoNum.sNumFieldCompany) Then
                            Dim oAutoNumCompany As New MenuItemAutoNum(oActApp, Me)
                            oAutoNumCompany.Name = "AutoNum - Firmen"
                            oAutoNumCompany.Tooltip = "Fortlaufende Nummerierung von Datensätzen"
                            oAutoNumCompany.Description = "Fortlaufende Nummerierung von Datensätzen"
                            oAutoNumCompany.CommandBar = oActApp.Explorer.CONNECTED_MENUBAR
                            oAutoNumCompany.Menu = ResMenuItems.MenuEdit
                            oAutoNumCompany.Index = -1
                            oAutoNumCompany.Separator = False
                            oAutoNumCompany.ID = -1
                            oAutoNumCompany.ActRegion = ActGlobal.ActRegion.Company
                            oAutoNumCompany.NumField = oConfig.conf_AutoNum.sNumFieldCompany
                            oAutoNumCompany.Prefix = oConfig.conf_AutoNum.sPraefixCompany
                            oAutoNumCompany.Suffix = String.Empty
                            oAutoNumCompany.NumLength = oConfig.conf_AutoNum.lStellenCompany
                            oAutoNumCompany.ShowLengthWarning = oConfig.conf_AutoNum.bMeldung
                            oAutoNumCompany.refreshActMenuItem()
                            oAutoNumCompany.GlobalPref = False
                            If oConfig.asAutoNum IsNot Nothing Then oAutoNumCompany.NeededRole = oConfig.asAutoNum.changeRole
                            addAutoNum(oAutoNumCompany)
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Fehler beim Laden der alten AutoNum Einstellungen." & vbNewLine & vbNewLine & ex.ToString)
                End Try

                'Add ACTRemote
                oFrmStatus.lblInfo2.Text = "Lade alte ACTRemote Einstellungen"
                oFrmStatus.progressBar1.Value = 4
                oFrmStatus.progressBar2.Minimum = 0
                oFrmStatus.progressBar2.Maximum = 1
                oFrmStatus.progressBar2.Value = 0
                Windows.Forms.Application.DoEvents()
                Try
                    If oConfig.conf_ACTRemote IsNot Nothing Then
                        ' ACTRemote is not added as a new item. The existing module takes over the
                        ' custom port settings and is then reactivated or deactivated according to
                        ' its current Enabled state.
                        _ActRemote.HasCustomPort = oConfig.conf_ACTRemote.bCustomPort
                        _ActRemote.CustomPortNumber = oConfig.conf_ACTRemote.lCustomPort

                        If _ActRemote.Enabled Then
                            _ActRemote.reactivate()
                        Else
                            _ActRemote.deactivate()
                        End If

                        ' GlobalPref is forced to False just before the branch, so the save below
                        ' always takes the SaveStandard path.
                        _ActRemote.GlobalPref = False

                        If Not _ActRemote.GlobalPref Then
                            _ActRemote.savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA)
                        Else
                            _ActRemote.savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.ALL_DATA)
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Fehler beim Laden der alten ACTRemote Einstellungen." & vbNewLine & vbNewLine & ex.ToString)
                End Try

                'Add Browsertab
                Try
                    ' Browser tabs are imported in three passes with identical steps: contacts,
                    ' groups and companies. No opportunity tabs are imported here.
                    If oConfig.conf_BrowserTab IsNot Nothing Then

                        'Add Kontakte
                        oFrmStatus.lblInfo2.Text = "Lade alte BrowserTab-Kontakt Einstellungen"
                        oFrmStatus.progressBar1.Value = 5
                        oFrmStatus.progressBar2.Minimum = 0
                        oFrmStatus.progressBar2.Maximum = 1
                        oFrmStatus.progressBar2.Value = 0
                        Windows.Forms.Application.DoEvents()
                        If oConfig.conf_BrowserTab.TabPageSettingsContact IsNot Nothing Then
                            oFrmStatus.progressBar2.Minimum = 0
                            ' Within a region, progressBar2 runs from 0 to the entry count, and
                            ' lblInfo3 shows the position through the _of_ format. With three
                            ' entries the bar goes 1, 2, 3 and the format gets (1, 3), (2, 3), (3,
                            ' 3). Nothing entries still advance the bar but create no tab.
                            oFrmStatus.progressBar2.Maximum = oConfig.conf_BrowserTab.TabPageSettingsContact.Length

                            For iCount = 0 To oConfig.conf_BrowserTab.TabPageSettingsContact.Length - 1
                                oFrmStatus.progressBar2.Value = iCount + 1
                                oFrmStatus.lblInfo3.Text = String.Format(ResSybeVel._of_, iCount + 1, oConfig.conf_BrowserTab.TabPageSettingsContact.Length)
                                Windows.Forms.Application.DoEvents()
                                If oConfig.conf_BrowserTab.TabPageSettingsContact(iCount) IsNot Nothing Then
                                    ' Each tab takes its enabled state, title, URL, refresh
                                    ' settings and encoding from the old entry, plus a fixed
                                    ' description. addBrowserTab then routes it by its region and
                                    ' saves that region's list.
                                    Dim oBrowserTabItem As New BrowserTabItem(oActApp, Me)
                                    oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Contact
                                    oBrowserTabItem.Enabled = oConfig.conf_BrowserTab.TabPageSettingsContact(iCount).Enabled
                                    oBrowserTabItem.Name = oConfig.conf_BrowserTab.TabPageSettingsContact(iCount).Title
                                    oBrowserTabItem.Description = "Beliebige URL-Aufrufe in ACT!-Registerkarten integrieren"
                                    oBrowserTabItem.URL = oConfig.conf_BrowserTab.TabPageSettingsContact(iCount).URL
                                    oBrowserTabItem.Refresh = oConfig.conf_BrowserTab.TabPageSettingsContact(iCount).Refresh
                                    oBrowserTabItem.RefreshType = oConfig.conf_BrowserTab.TabPageSettingsContact(iCount).refreshType
                                    oBrowserTabItem.UTF8Encoding = oConfig.conf_BrowserTab.TabPageSettingsContact(iCount).UTF8Encoding
                                    oBrowserTabItem.GlobalPref = False
                                    If oConfig.asBrowserTab IsNot Nothing Then oBrowserTabItem.NeededRole = oConfig.asBrowserTab.changeRole
                                    oBrowserTabItem.ID = -1
                                    addBrowserTab(oBrowserTabItem)
                                End If
                            Next
                        End If

                        'Add Gruppen
                        oFrmStatus.lblInfo2.Text = "Lade alte BrowserTab-Gruppen Einstellungen"
                        oFrmStatus.progressBar1.Value = 6
                        oFrmStatus.progressBar2.Minimum = 0
                        oFrmStatus.progressBar2.Maximum = 1
                        oFrmStatus.progressBar2.Value = 0
                        Windows.Forms.Application.DoEvents()
                        If oConfig.conf_BrowserTab.TabPageSettingsGroup IsNot Nothing Then
                            oFrmStatus.progressBar2.Minimum = 0
                            oFrmStatus.progressBar2.Maximum = oConfig.conf_BrowserTab.TabPageSettingsGroup.Length

                            For iCount = 0 To oConfig.conf_BrowserTab.TabPageSettingsGroup.Length - 1
                                oFrmStatus.progressBar2.Value = iCount + 1
                                oFrmStatus.lblInfo3.Text = String.Format(ResSybeVel._of_, iCount + 1, oConfig.conf_BrowserTab.TabPageSettingsGroup.Length)
                                Windows.Forms.Application.DoEvents()
                                If oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount) IsNot Nothing Then
                                    Dim oBrowserTabItem As New BrowserTabItem(oActApp, Me)
                                    ' Same mapping as the contact tabs, but with the group region.
                                    oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Group
                                    oBrowserTabItem.Enabled = oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount).Enabled
                                    oBrowserTabItem.Name = oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount).Title
                                    oBrowserTabItem.Description = "Beliebige URL-Aufrufe in ACT!-Registerkarten integrieren"
                                    oBrowserTabItem.URL = oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount).URL
                                    oBrowserTabItem.Refresh = oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount).Refresh
                                    oBrowserTabItem.RefreshType = oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount).refreshType
                                    oBrowserTabItem.UTF8Encoding = oConfig.conf_BrowserTab.TabPageSettingsGroup(iCount).UTF8Encoding
                                    oBrowserTabItem.GlobalPref = False
                                    If oConfig.asBrowserTab IsNot Nothing Then oBrowserTabItem.NeededRole = oConfig.asBrowserTab.changeRole
                                    oBrowserTabItem.ID = -1
                                    addBrowserTab(oBrowserTabItem)
                                End If
                            Next
                        End If

                        'Add Firmen
                        oFrmStatus.lblInfo2.Text = "Lade alte BrowserTab-Firmen Einstellungen"
                        oFrmStatus.progressBar1.Value = 7
                        oFrmStatus.progressBar2.Minimum = 0
                        oFrmStatus.progressBar2.Maximum = 1
                        oFrmStatus.progressBar2.Value = 0
                        Windows.Forms.Application.DoEvents()
                        If oConfig.conf_BrowserTab.TabPageSettingsCompany IsNot Nothing Then
                            oFrmStatus.progressBar2.Minimum = 0
                            oFrmStatus.progressBar2.Maximum = oConfig.conf_BrowserTab.TabPageSettingsCompany.Length

                            For iCount = 0 To oConfig.conf_BrowserTab.TabPageSettingsCompany.Length - 1
                                oFrmStatus.progressBar2.Value = iCount + 1
                                oFrmStatus.lblInfo3.Text = String.Format(ResSybeVel._of_, iCount + 1, oConfig.conf_BrowserTab.TabPageSettingsCompany.Length)
                                Windows.Forms.Application.DoEvents()
                                If oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount) IsNot Nothing Then
                                    Dim oBrowserTabItem As New BrowserTabItem(oActApp, Me)
                                    ' Same mapping as the contact tabs, but with the company
                                    ' region.
                                    oBrowserTabItem.ActRegion = ActGlobal.ActRegion.Company
                                    oBrowserTabItem.Enabled = oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount).Enabled
                                    oBrowserTabItem.Name = oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount).Title
                                    oBrowserTabItem.Description = "Beliebige URL-Aufrufe in ACT!-Registerkarten integrieren"
                                    oBrowserTabItem.URL = oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount).URL
                                    oBrowserTabItem.Refresh = oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount).Refresh
                                    oBrowserTabItem.RefreshType = oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount).refreshType
                                    oBrowserTabItem.UTF8Encoding = oConfig.conf_BrowserTab.TabPageSettingsCompany(iCount).UTF8Encoding
                                    oBrowserTabItem.GlobalPref = False
                                    If oConfig.asBrowserTab IsNot Nothing Then oBrowserTabItem.NeededRole = oConfig.asBrowserTab.changeRole
                                    oBrowserTabItem.ID = -1
                                    addBrowserTab(oBrowserTabItem)
                                End If
                            Next
                        End If

                    End If
                Catch ex As Exception
                    MsgBox("Fehler beim Laden der alten BrowserTab Einstellungen." & vbNewLine & vbNewLine & ex.ToString)
                End Try
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.LoadOldConfig_Load()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region
#Region "Functional Item Add / Remove / Reset"

#Region "Add"

    Public Function addSchnellSuche(ByVal oMenuItemSchnellSuche As MenuItemSchnellSuche) As Integer Implements ISybeVel5Manager.addSchnellSuche
        Try
            ' Unless the menu item manager is activated this does nothing. Otherwise the item is
            ' added and the complete quick-search list is saved as a global preference right after
            ' the change.
            If _MenuItemManager.Activated Then
                _MenuItemManager.addSchnellSuche(oMenuItemSchnellSuche)
                _MenuItemManager.saveSchnellSucheArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addSchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Function addActReplace(ByVal oMenuItemActReplace As MenuItemActReplace) As Integer Implements ISybeVel5Manager.addActReplace
        Try
            ' Same pattern for ACTReplace items: add the item, then save the full list globally.
            If _MenuItemManager.Activated Then
                _MenuItemManager.addActReplace(oMenuItemActReplace)
                _MenuItemManager.saveActReplaceArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Function addAutoNum(ByVal oMenuItemAutoNum As MenuItemAutoNum) As Integer Implements ISybeVel5Manager.addAutoNum
        Try
            ' Same pattern for AutoNum items; LoadOldConfig_Start may call this up to three times
            ' in one import.
            If _MenuItemManager.Activated Then
                _MenuItemManager.addAutoNum(oMenuItemAutoNum)
                _MenuItemManager.saveAutoNumArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addAutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Function addAutoData(ByVal oMenuItemAutoData As MenuItemAutoData) As Integer Implements ISybeVel5Manager.addAutoData
        Try
            ' Same pattern for AutoData items: add the item, then save the full list globally.
            If _MenuItemManager.Activated Then
                _MenuItemManager.addAutoData(oMenuItemAutoData)
                _MenuItemManager.saveAutoDataArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addAutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Function addUmkreisSuche(ByVal oMenuItemUmkreisSuche As MenuItemUmkreisSuche) As Integer Implements ISybeVel5Manager.addUmkreisSuche
        Try
            ' Same pattern for UmkreisSuche items: add the item, then save the full list globally.
            If _MenuItemManager.Activated Then
                _MenuItemManager.addUmkreisSuche(oMenuItemUmkreisSuche)
                _MenuItemManager.saveUmkreisSucheArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

    Public Function addBrowserTab(ByVal oBrowserTabItem As BrowserTabItem) As Integer Implements ISybeVel5Manager.addBrowserTab
        Try
            ' The item goes to the list for its ActRegion, and that region's list is saved
            ' globally. Nothing items, other regions and an inactive browser tab manager leave
            ' everything unchanged.
            If _BrowserTabManager.Activated AndAlso oBrowserTabItem IsNot Nothing Then
                Select Case oBrowserTabItem.ActRegion
                    Case ActGlobal.ActRegion.Contact
                        _BrowserTabManager.addBrowserTabContact(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsContact(PrefOptionAttribute.PrefType.GlobalPref)
                    Case ActGlobal.ActRegion.Group
                        _BrowserTabManager.addBrowserTabGroup(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsGroup(PrefOptionAttribute.PrefType.GlobalPref)
                    Case ActGlobal.ActRegion.Company
                        _BrowserTabManager.addBrowserTabCompany(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsCompany(PrefOptionAttribute.PrefType.GlobalPref)
                    Case ActGlobal.ActRegion.Opportunity
                        _BrowserTabManager.addBrowserTabOpportunity(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsOpportunity(PrefOptionAttribute.PrefType.GlobalPref)
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addBrowserTab()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Function

#End Region
#Region "Remove"

    Public Sub removeMenuItem(ByVal oMenuItem As IMenuItemPlugin) Implements ISybeVel5Manager.removeMenuItem
        ' Dispatches on the runtime type to the matching remove member. After the TypeOf test,
        ' TryCast on the same object cannot return Nothing. Other IMenuItemPlugin types are
        ' ignored, and browser tabs go through removeBrowserTab instead.
        If TypeOf oMenuItem Is MenuItemSchnellSuche Then
            Dim oItem As MenuItemSchnellSuche = TryCast(oMenuItem, MenuItemSchnellSuche)
            If oItem IsNot Nothing Then removeSchnellSuche(oItem)
        ElseIf TypeOf oMenuItem Is MenuItemAutoNum Then
            Dim oItem As MenuItemAutoNum = TryCast(oMenuItem, MenuItemAutoNum)
            If oItem IsNot Nothing Then removeAutoNum(oItem)
        ElseIf TypeOf oMenuItem Is MenuItemActReplace Then
            Dim oItem As MenuItemActReplace = TryCast(oMenuItem, MenuItemActReplace)
            If oItem IsNot Nothing Then removeActReplace(oItem)
        ElseIf TypeOf oMenuItem Is MenuItemAutoData Then
            Dim oItem As MenuItemAutoData = TryCast(oMenuItem, MenuItemAutoData)
            If oItem IsNot Nothing Then removeAutoData(oItem)
        ElseIf TypeOf oMenuItem Is MenuItemUmkreisSuche Then
            Dim oItem As MenuItemUmkreisSuche = TryCast(oMenuItem, MenuItemUmkreisSuche)
            If oItem IsNot Nothing Then removeUmkreisSuche(oItem)
        End If
    End Sub

    Public Sub removeSchnellSuche(ByVal oMenuItemSchnellSuche As MenuItemSchnellSuche)
        Try
            ' The item is removed from the manager and the remaining list is saved globally. An
            ' inactive manager means no change.
            If _MenuItemManager.Activated Then
                _MenuItemManager.removeSchnellSuche(oMenuItemSchnellSuche)
                _MenuItemManager.saveSchnellSucheArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeSchnellSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeActReplace(ByVal oMenuItemActReplace As MenuItemActReplace)
        Try
            ' Same remove-then-save pattern for ACTReplace items.
            If _MenuItemManager.Activated Then
                _MenuItemManager.removeActReplace(oMenuItemActReplace)
                _MenuItemManager.saveActReplaceArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeActReplace()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeAutoNum(ByVal oMenuItemAutoNum As MenuItemAutoNum)
        Try
            ' Same remove-then-save pattern for AutoNum items.
            If _MenuItemManager.Activated Then
                _MenuItemManager.removeAutoNum(oMenuItemAutoNum)
                _MenuItemManager.saveAutoNumArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeAutoNum()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeAutoData(ByVal oMenuItemAutoData As MenuItemAutoData)
        Try
            ' Same remove-then-save pattern for AutoData items.
            If _MenuItemManager.Activated Then
                _MenuItemManager.removeAutoData(oMenuItemAutoData)
                _MenuItemManager.saveAutoDataArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeAutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeUmkreisSuche(ByVal oMenuItemUmkreisSuche As MenuItemUmkreisSuche)
        Try
            ' Same remove-then-save pattern for UmkreisSuche items.
            If _MenuItemManager.Activated Then
                _MenuItemManager.removeUmkreisSuche(oMenuItemUmkreisSuche)
                _MenuItemManager.saveUmkreisSucheArray(PrefOptionAttribute.PrefType.GlobalPref)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeUmkreisSuche()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub removeBrowserTab(ByVal oBrowserTabItem As BrowserTabItem)
        Try
            ' A Nothing item or an inactive browser tab manager leaves both the list and the
            ' stored preference unchanged.
            If _BrowserTabManager.Activated AndAlso oBrowserTabItem IsNot Nothing Then
                ' Contact, group, company and opportunity tabs are removed here. Any other region is
                ' ignored.
                Select Case oBrowserTabItem.ActRegion
                    Case ActGlobal.ActRegion.Contact
                        _BrowserTabManager.removeBrowserTabContact(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsContact(PrefOptionAttribute.PrefType.GlobalPref)
                    Case ActGlobal.ActRegion.Group
                        _BrowserTabManager.removeBrowserTabGroup(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsGroup(PrefOptionAttribute.PrefType.GlobalPref)
                    Case ActGlobal.ActRegion.Company
                        _BrowserTabManager.removeBrowserTabCompany(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsCompany(PrefOptionAttribute.PrefType.GlobalPref)
                    Case ActGlobal.ActRegion.Opportunity
                        _BrowserTabManager.removeBrowserTabOpportunity(oBrowserTabItem)
                        _BrowserTabManager.saveBrowserTabsOpportunity(PrefOptionAttribute.PrefType.GlobalPref)
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeBrowserTab()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region
#Region "Reset"

    Public Sub resetActRemote() Implements ISybeVel5Manager.resetActRemote
        Try
            ' The module is stopped before its settings are replaced with defaults.
            _ActRemote.deactivate()
            _ActRemote.loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
            ' Enabled is forced off after the defaults are loaded, so the saved reset state is
            ' always disabled, whatever the defaults contain.
            _ActRemote.Enabled = False
            ' The defaults are saved to the scope named by GlobalPref as it stands after the
            ' defaults were loaded.
            If Not _ActRemote.GlobalPref Then
                _ActRemote.savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA)
            Else
                _ActRemote.savePref(PrefManagerDB.SaveMode.SaveGlobal, PrefOptionAttribute.SyncType.ALL_DATA)
            End If
            ' The module is deactivated again after saving, in line with the disabled state just
            ' stored. Any error it recorded during the reset is then shown once and cleared.
            _ActRemote.deactivate()
            If _ActRemote.ErrorManager.HasAnError Then
                MsgBox(_ActRemote.ErrorManager.ErrorMessage)
                _ActRemote.ErrorManager.ClearError()
            End If

        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.resetActRemote()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Public Sub resetActPlus() Implements ISybeVel5Manager.resetActPlus
        Try
            ' Same sequence as resetActRemote, but ActPlus is always saved as a standard
            ' preference and its error manager is not read.
            _ActPlus.deactivate()
            _ActPlus.loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
            _ActPlus.Enabled = False
            _ActPlus.savePref(PrefManagerDB.SaveMode.SaveStandard, PrefOptionAttribute.SyncType.ALL_DATA)
            _ActPlus.deactivate()

        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.resetActPlus()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

    Friend Function getActRemote() As ActRemote.ActRemoteClass Implements ISybeVel5Manager.getActRemote
        ' Returns Nothing outside a logged-on session, since the instance exists only between
        ' activate and deactivate.
        Return _ActRemote
    End Function

    Private Sub removeMenuItems(ByVal startString As String) Implements ISybeVel5Manager.removeMenuItems
        Try
            Dim c, cc As Integer
            Dim oCommandBar As CommandBar
            Dim oControl As CommandBarControl

            '1. Kategorie
            For c = 0 To oActApp.Explorer.CommandBarCollection.Count - 1
                oCommandBar = oActApp.Explorer.CommandBarCollection.Item(c)
                '2. Eigentliche Einträge
                cc = 0
                ' After a removal the index is set to -1, and the increment brings it back to 0,
                ' so the scan of this bar starts over on the shifted collection. With controls A,
                ' X, B where only X matches, X is removed at index 1, then A and B are scanned
                ' again from index 0.
                While cc < oCommandBar.ControlCollection.Count
                    oControl = oCommandBar.ControlCollection.Item(cc)

                    ' SubEinträge durchsuchen und ggf. löschen.
                    removeSubMenuItems(oControl, startString)
                    ' Eintrag selbst löschen.
                    If oControl.Command.StartsWith(startString) Then
                        oCommandBar.ControlCollection.Remove(oControl)
                        cc = -1
                    End If

                    cc += 1
                End While
            Next


        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Rekursives entfernen von MenuItems.
    ''' </summary>
    ''' <param name="oControl"></param>
    ''' <param name="startString"></param>
    Private Sub removeSubMenuItems(ByVal oControl As CommandBarControl, ByVal startString As String)
        Try
            ' A control without subitems ends the recursion.
            If Not oControl.SubItems Is Nothing Then
                Dim i As Integer = 0
                While i < oControl.SubItems.Length
                    Dim oSubControl As CommandBarControl = oControl.SubItems(i)

                    ' Depth first: a subitem's own children are cleaned before the subitem itself
                    ' is tested. After a removal the scan restarts at index 0, as in
                    ' removeMenuItems.
                    removeSubMenuItems(oSubControl, startString)
                    If oSubControl.Command.StartsWith(startString) Then
                        oControl.RemoveSubItem(oSubControl)
                        i = -1
                    End If
                    i += 1
                End While
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.removeSubMenuItems()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Fehler bei Act2008, da nur auf 1.1 (2005) c-library"

    ' Dies muss enthalten sein, wenn dieses Plugin in Act 2008 läuft.
    ' Es fehlt "Contains("Act.UI") = False" vor "Contains("Act.") = True", 
    ' da sonst der Act. 1.1 Remoting Support geladen wird (Act.exe.Config) !!! 

    ' This resolves Issue: ACT! 2008 winact.exe launches winact.exe.Config which has 
    '   an assemblyBinding bug in it thus not allowing the current user running ACT! 
    '   to use a higher Framework version of an existing assembly.

    ' How does this work?
    ' When you register something to the AfterLoad event, it will look in the Act.exe.Config file for
    '   requireAssembly bindings. What we are doing here is modifying the Act.exe.Config file to
    '   no longer require one specific assembly vesion.
    Protected m_aExtraResolveFolders() As String = Nothing
    ''' <summary>
    ''' Names of assemblies that are mapped onto an already loaded assembly instead of being loaded
    ''' from disk. The array stays Nothing unless InitExtraACTAssemblies fills it.
    ''' </summary>
    Protected m_aExtraACTAssemblies() As String = Nothing

    ''' <summary>
    ''' WithEvents on the current AppDomain attaches m_MainDomain_AssemblyResolve when this field is
    ''' initialised, which happens before the constructor body runs.
    ''' </summary>
    Private WithEvents m_MainDomain As AppDomain = AppDomain.CurrentDomain

    Private Sub InitExtraResolveFolders()
        ' The only resolve folder is a DalraRel directory under the common program files folder;
        ' AddExtraResolveFolder drops it if that directory does not exist.
        AddExtraResolveFolder(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\DalraRel")
    End Sub

    Private Sub InitExtraACTAssemblies()
        ' The host executable is located as the domain's base directory joined with its friendly
        ' name, which for the default domain is the executable's file name.
        Dim sActAppPath As String = String.Format("{0}\{1}", m_MainDomain.BaseDirectory, m_MainDomain.FriendlyName)
        If IO.File.Exists(sActAppPath) Then
            Dim oFVI As FileVersionInfo = FileVersionInfo.GetVersionInfo(sActAppPath)
            ' For product version major 10, minor 2, ACT.Shared.Config becomes the single name to
            ' map onto a loaded assembly. For any other version, or if the file is missing, the
            ' list stays Nothing.
            If oFVI.ProductMajorPart = 10 And oFVI.ProductMinorPart = 2 Then ' ACT! 2008
                ReDim m_aExtraACTAssemblies(0)
                m_aExtraACTAssemblies(0) = "ACT.Shared.Config"
            End If
        End If
    End Sub

    Private Sub AddExtraResolveFolder(ByVal sCurrentFolderName As String)
        ' Empty or missing folders are skipped. The name is normalised by collapsing doubled
        ' backslashes and dropping one trailing backslash, so the resolver can join it with a
        ' single backslash and the file name.
        If sCurrentFolderName.Length > 0 AndAlso System.IO.Directory.Exists(sCurrentFolderName) Then
            sCurrentFolderName = sCurrentFolderName.Replace("\\", "\")
            If sCurrentFolderName(sCurrentFolderName.Length - 1) = "\" Then
                sCurrentFolderName = sCurrentFolderName.Substring(0, sCurrentFolderName.Length - 1)
            End If
            Dim n As Integer
            ' The array grows by one slot per call. From Nothing it gets one slot, index 0. With
            ' one entry, ReDim Preserve to upper bound 1 gives two slots and n becomes 2, so the
            ' new folder lands at index 1.
            If m_aExtraResolveFolders Is Nothing Then
                n = 1
                ReDim m_aExtraResolveFolders(n - 1)
            Else
                n = m_aExtraResolveFolders.Length
                ReDim Preserve m_aExtraResolveFolders(n)
                n += 1
            End If
            m_aExtraResolveFolders(n - 1) = sCurrentFolderName
        End If
    End Sub

    Private Function m_MainDomain_AssemblyResolve(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly Handles m_MainDomain.AssemblyResolve
        Dim n As Integer
        Dim sAssemblyFileName As String
        Dim oAssembly As System.Reflection.Assembly
        Dim sAssemblyShortName As String = args.Name.Split(New Char() {","c})(0)
        Dim sFolderName As String
        ' Each extra folder is probed for the short name plus ".dll", and the first existing file
        ' is loaded with LoadFile. An empty folder entry ends the whole search with Nothing.
        If Not m_aExtraResolveFolders Is Nothing Then
            For n = 0 To m_aExtraResolveFolders.Length - 1
                sFolderName = m_aExtraResolveFolders(n)
                If sFolderName.Length = 0 Then Return Nothing
                sAssemblyFileName = String.Format("{0}\{1}.dll", sFolderName, sAssemblyShortName)
                If IO.File.Exists(sAssemblyFileName) Then Return System.Reflection.Assembly.LoadFile(sAssemblyFileName)
            Next
        End If
        ' Otherwise a short name in the mapping list, compared case-insensitively, is answered
        ' with the first loaded assembly whose full name starts with it, so the version asked for
        ' is not checked. Returning Nothing lets the runtime's load fail as it would without this
        ' handler.
        If Not m_aExtraACTAssemblies Is Nothing Then
            For n = 0 To m_aExtraACTAssemblies.Length - 1
                If [String].Compare(sAssemblyShortName, m_aExtraACTAssemblies(n), True) = 0 Then
                    For Each oAssembly In m_MainDomain.GetAssemblies()
                        If oAssembly.FullName.ToLower().IndexOf(m_aExtraACTAssemblies(n).ToLower()) = 0 Then Return oAssembly
                    Next
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region
#Region "IAutoData"

    Public Sub addAutoDataControl(ByVal oAutoData As IAutoData) Implements ISybeVel5Manager.addAutoDataControl
        Try
            ' Passed straight to the AutoData manager, which exists only between activate and
            ' deactivate.
            _AutoDataManager.addAutoDataControl(oAutoData)
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.addAutoDataControl()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' AutoData starten.
    ''' </summary>
    ''' <param name="name">Name von AutoData</param>
    Public Sub InvokeAutoData(ByVal name As String)
        Try
            ' The class's own error is cleared first, so afterwards ErrorManager holds only a
            ' message copied from the AutoData manager during this invocation.
            ErrorManager.ClearError()
            _AutoDataManager.InvokeAutoData(name)
            If _AutoDataManager.ErrorManager.HasAnError Then
                ErrorManager.SetError(_AutoDataManager.ErrorManager.ErrorMessage)
            End If
        Catch ex As Exception
            MsgBox("Fehler in SybeVelManager.InvokeAutoData()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region
End Class
