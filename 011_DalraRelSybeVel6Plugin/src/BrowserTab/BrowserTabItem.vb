' Each instance manages one browser tab for a single record area. The tab's settings are
' properties marked for the preference store, and loadPref, savePref and removePref read, write
' and delete them under a path built from ActRegion and ID, for the current user. A tab page is
' built only when the current user's role passes the check, and it is added to the layout once. It
' then loads a URL made from a template: line breaks are removed, environment variables are
' expanded, and each "{!Program.Domain.Field}" placeholder is replaced with a field value from the
' current record or from a given record ID. Errors from building the URL are collected in
' oErrorManager, and refreshTabPage shows them on the page instead of navigating. The usual order
' is createTabPage (through activate), then addTabPageToLayout, then refreshTabPage; removeTabPage
' tears the page down.
#Region " Imports "

Imports Act.Framework
Imports Act.Framework.Companies
Imports Act.Framework.Contacts
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities
Imports Act.Framework.Opportunities
Imports Act.Shared.Config
Imports Act.Shared.Collections
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Diagnostics
Imports Act.UI
Imports Act.UI.Views
Imports Act.UI.BaseItems
Imports Act.UI.Widgets

Imports DalraRel.SybeVel6.Plugin.Fields

Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports System.Management
Imports System.IO.Path
Imports System.Text
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Xml.XPath
Imports Microsoft.Win32

#End Region

Namespace BrowserTab

<PrefClass("1.0")> _
Partial Public Class BrowserTabItem
    Implements IPlugin, IHasErrorManager

#Region " Class-global declarations & Constructors "

    ''' <summary>
    ''' Stays Nothing when the framework-only constructor is used, so building the page, adding it
    ''' to the layout, reading the current record and writing the status bar need the second
    ''' constructor.
    ''' </summary>
    Dim WithEvents oActApp As ActApplication
    Dim oActFramework As ActFramework
    Dim oActOpt As SybeVelManager
    ''' <summary>
    ''' Collects errors from loadPref, finishURL, getFieldValue and convertToUTF8; refreshTabPage
    ''' and getFinalURL clear it first, so HasAnError afterwards reflects only the URL just built.
    ''' </summary>
    Dim oErrorManager As IErrorManager
    ''' <summary>
    ''' Reads and writes this object's preference-marked properties; loadPref, savePref and
    ''' removePref all go through it.
    ''' </summary>
    Dim oPrefManager As PrefManagerDB

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    Public ReadOnly Property Activated() As Boolean
        Get
        End Get
    End Property

    ''' <summary>
    ''' The page currently built for this item, or Nothing when no tab exists; each createTabPage
    ''' disposes it and creates a new one.
    ''' </summary>
    Private _TabPage As BrowserTabPage
    ''' <summary>
    ''' True from createTabPage until the page is removed or rebuilt.
    ''' </summary>
    Private _tabExists As Boolean
    ''' <summary>
    ''' Set once the page has been added to the layout; with _tabExists it makes addTabPageToLayout
    ''' act only once per created page.
    ''' </summary>
    Private _tabLoaded As Boolean
    'Pref-Settings:
    Private _GlobalPref As Boolean
    Private _NeededRole As Integer
    'Standard-Prefs:
    Private _sName As String
    Private _sDescription As String
    Private _sURL As String
    Private _bRefresh As Boolean
    Private _RefreshType As Integer
    Private _bUTF8Encoding As Boolean
    Private _bDisplayScriptErrors As Boolean
    Private _Enabled As Boolean
    Private _id As Integer

    Public ReadOnly Property TabExists() As Boolean
        Get
            Return _tabExists
        End Get
    End Property

    Public ReadOnly Property TabLoaded() As Boolean
        Get
            Return _tabLoaded
        End Get
    End Property

    ''' <summary>
    ''' Forwards to the page; reads False when there is no page, and a set with no page is ignored.
    ''' </summary>
    Public Property VisibleEventEnabled() As Boolean
        Get
            If Not _TabPage Is Nothing Then
                Return _TabPage.bVisibleEventEnabled
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not _TabPage Is Nothing Then
                _TabPage.bVisibleEventEnabled = value
            End If
        End Set
    End Property

    'Global Prefs:
    <PrefOption(False, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.beforeWrite)> _
    Public Property GlobalPref() As Boolean
        Get
            Return _GlobalPref
        End Get
        Set(ByVal value As Boolean)
            _GlobalPref = value
        End Set
    End Property

    ''' <summary>
    ''' Role level that activate and createTabPage pass to RoleManager.checkRole; it defaults to the
    ''' Browse role.
    ''' </summary>
    <PrefOption(RoleManager.enmRoles.Browse, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property NeededRole() As Integer
        Get
            Return _NeededRole
        End Get
        Set(ByVal value As Integer)
            _NeededRole = value
        End Set
    End Property
    'Standard-Prefs:
    Public Property ActRegion() As Integer
        Get
            ' Selects the preference path prefix in loadPref, savePref and removePref; a value
            ' that matches none of the four areas makes those methods do nothing.
            Return _ActRegion
        End Get
        Set(ByVal value As Integer)
            _ActRegion = value
        End Set
    End Property
    ''' <summary>
    ''' Integer values assigned through ActRegion are converted implicitly to this enum.
    ''' </summary>
    Dim _ActRegion As ActGlobal.ActRegion

    ''' <summary>
    ''' Also used as the page title and named in configuration error messages.
    ''' </summary>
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
    Public Property Description() As String
        Get
            Return _sDescription
        End Get
        Set(ByVal value As String)
            _sDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Template for the page address; it may hold line breaks, %VAR% environment variables and
    ''' {!...} placeholders, and finishURL resolves all three.
    ''' </summary>
    <PrefOption("", PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property URL() As String
        Get
            Return _sURL
        End Get
        Set(ByVal value As String)
            _sURL = value
        End Set
    End Property

    ''' <summary>
    ''' When False, refreshTabPage(False) returns at once; a forced refresh ignores this setting.
    ''' </summary>
    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property Refresh() As Boolean
        Get
            Return _bRefresh
        End Get
        Set(ByVal value As Boolean)
            _bRefresh = value
        End Set
    End Property

    ''' <summary>
    ''' 0 rebuilds the URL and then refreshes, 1 only refreshes the browser without rebuilding the
    ''' URL, and any other value acts like 0; in every case the value is also passed to
    ''' TabPage_RefreshBrowser.
    ''' </summary>
    <PrefOption(0, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property RefreshType() As Integer
        Get
            Return _RefreshType
        End Get
        Set(ByVal value As Integer)
            _RefreshType = value
        End Set
    End Property

    ''' <summary>
    ''' When True, each inserted field value is URL-encoded as UTF-8; otherwise it is inserted as it
    ''' is.
    ''' </summary>
    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property UTF8Encoding() As Boolean
        Get
            Return _bUTF8Encoding
        End Get
        Set(ByVal value As Boolean)
            _bUTF8Encoding = value
        End Set
    End Property

    <PrefOption(False, PrefOptionAttribute.PrefType.StandardPref, PrefOptionAttribute.PrefType.GlobalPref, PrefOptionAttribute.SyncType.NormalData)> _
    Public Property DisplayScriptErrors() As Boolean
        Get
            Return _bDisplayScriptErrors
        End Get
        Set(ByVal value As Boolean)
            _bDisplayScriptErrors = value
        End Set
    End Property

    ''' <summary>
    ''' A per-user preference that defaults to True; activate sets it to False when the role check
    ''' fails, but does not save that change.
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

    'No Prefs:
    Public Property ID() As Integer
        Get
            ' Not stored as a preference; together with ActRegion it forms the last segment of the
            ' preference path.
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves the application reference Nothing, so only paths that go through oActFramework, such
    ''' as preference handling and getFinalURL with a non-empty record ID, have what they need.
    ''' </summary>
    Public Sub New(ByVal actFramework As ActFramework)
        Try
            oActApp = Nothing
            oActOpt = Nothing
            oActFramework = actFramework
            Try : oErrorManager = New ErrorManager("Class: " + Me.GetType.FullName)
            Catch ex As Exception : End Try
            ' If PrefManagerDB cannot be created, the failure is recorded and construction
            ' continues; the loadPref call below then records its own error when it reaches the
            ' missing manager.
            Try : oPrefManager = New PrefManagerDB(actFramework)
            Catch ex As Exception : oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.") : End Try
            ' Fills the preference properties with their attribute defaults. ActRegion and ID
            ' still hold their initial values here, so a specific tab's stored settings need
            ' another loadPref after both are set.
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
        Catch ex As Exception
            oErrorManager.SetError(ResBrowserTab.errAnErrorOccurredWhileCreatingAnInstanceOfTheBrowserTabItemClass + vbNewLine + ex.Message)
        End Try
    End Sub

    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVelManager)
        Try
            oActApp = actApp
            oActOpt = actOpt
            ' The framework is taken from the application, so both constructors leave
            ' oActFramework set when their argument is valid.
            oActFramework = actApp.ActFramework


            Try : oErrorManager = New ErrorManager("Class: " + Me.GetType.FullName)
            Catch ex As Exception : End Try
            Try : oPrefManager = New PrefManagerDB(oActFramework)
            Catch ex As Exception : oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.") : End Try
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)
        Catch ex As Exception
            oErrorManager.SetError(ResBrowserTab.errAnErrorOccurredWhileCreatingAnInstanceOfTheBrowserTabItemClass + vbNewLine + ex.Message)
        End Try
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Only refreshSettings raises this event; the item does not reload itself when its settings
    ''' change.
    ''' </summary>
    Public Event SettingsChanged(ByVal sender As BrowserTabItem)

    ''' <summary>
    ''' This event and WantToMoveDown only report a request. The item does not change any ordering
    ''' itself.
    ''' </summary>
    Public Event WantToMoveUp(ByVal sender As BrowserTabItem)

    Public Event WantToMoveDown(ByVal sender As BrowserTabItem)

    Private Delegate Sub delInteger(ByVal value As Integer)

    Private Delegate Sub delNoParameter()

    Private Delegate Sub delStringStringArrayString(ByVal sTitle As String, ByVal sError As String, ByVal sText() As String)

#End Region

#Region " Functions, Methods & Subs "

    ''' <summary>
    ''' Removes the tab page but keeps the settings, so activate can rebuild the page from them.
    ''' </summary>
    Public Sub deactivate() Implements IPlugin.deactivate
        Try
            removeTabPage()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' On a failed role check, any existing page is removed and Enabled is cleared in memory. On
    ''' success the page is built but not yet placed in the layout; addTabPageToLayout does that.
    ''' </summary>
    Public Sub activate() Implements IPlugin.activate
        Try
            Dim Role As New RoleManager(oActFramework)
            If Role.checkRole(_NeededRole) Then
                createTabPage()
            Else
                removeTabPage()
                _Enabled = False
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tears the page down and builds it again, so a changed name or URL takes effect.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try
            deactivate()
            activate()
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Path is the region prefix, "/" and ID; for example, ID 3 in the contact area reads under the
    ''' contact prefix followed by "/3", scoped to the current user's ID. Failures are recorded in
    ''' oErrorManager, not shown.
    ''' </summary>
    Public Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            Select Case _ActRegion
                Case ActGlobal.ActRegion.Contact : oPrefManager.loadComplexObject(ResBrowserTab.constPrevPathBrowserTabContact + "/" + _id.ToString, Me, oActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
                Case ActGlobal.ActRegion.Group : oPrefManager.loadComplexObject(ResBrowserTab.constPrevPathBrowserTabGroup + "/" + _id.ToString, Me, oActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
                Case ActGlobal.ActRegion.Company : oPrefManager.loadComplexObject(ResBrowserTab.constPrevPathBrowserTabCompany + "/" + _id.ToString, Me, oActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
                Case ActGlobal.ActRegion.Opportunity : oPrefManager.loadComplexObject(ResBrowserTab.constPrevPathBrowserTabOpportunity + "/" + _id.ToString, Me, oActFramework.CurrentUser.ID, oLoadMode, oSyncPriority)
            End Select
        Catch ex As Exception
            oErrorManager.SetError(ResBrowserTab.errAnErrorOccurredWhileLoadingPreferences + vbNewLine + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes under the same path as loadPref, so ActRegion and ID must match the values used when
    ''' loading; failures are shown in a message box.
    ''' </summary>
    Public Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
        Try
            Select Case _ActRegion
                Case ActGlobal.ActRegion.Contact : oPrefManager.saveComplexObject(ResBrowserTab.constPrevPathBrowserTabContact + "/" + ID.ToString, Me, oActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
                Case ActGlobal.ActRegion.Group : oPrefManager.saveComplexObject(ResBrowserTab.constPrevPathBrowserTabGroup + "/" + ID.ToString, Me, oActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
                Case ActGlobal.ActRegion.Company : oPrefManager.saveComplexObject(ResBrowserTab.constPrevPathBrowserTabCompany + "/" + ID.ToString, Me, oActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
                Case ActGlobal.ActRegion.Opportunity : oPrefManager.saveComplexObject(ResBrowserTab.constPrevPathBrowserTabOpportunity + "/" + ID.ToString, Me, oActFramework.CurrentUser.ID, oSaveMode, oSyncPriority)
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the stored entry under the same region and ID path that savePref writes.
    ''' </summary>
    Public Sub removePref()
        Try
            Select Case _ActRegion
                Case ActGlobal.ActRegion.Contact : oPrefManager.PrefRemove(ResBrowserTab.constPrevPathBrowserTabContact + "/" + ID.ToString, True)
                Case ActGlobal.ActRegion.Group : oPrefManager.PrefRemove(ResBrowserTab.constPrevPathBrowserTabGroup + "/" + ID.ToString, True)
                Case ActGlobal.ActRegion.Company : oPrefManager.PrefRemove(ResBrowserTab.constPrevPathBrowserTabCompany + "/" + ID.ToString, True)
                Case ActGlobal.ActRegion.Opportunity : oPrefManager.PrefRemove(ResBrowserTab.constPrevPathBrowserTabOpportunity + "/" + ID.ToString, True)
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats activate's role check, so a direct call also removes the page and resets both flags
    ''' when the user lacks the role.
    ''' </summary>
    Public Sub createTabPage()
        Try
            Dim Role As New RoleManager(oActFramework)
            If Not Role.checkRole(_NeededRole) Then
                If Not _TabPage Is Nothing Then
                    _TabPage.bVisibleEventEnabled = False

                    _TabPage.Dispose()
                End If
                _TabPage = Nothing
                _tabExists = False
                _tabLoaded = False
                Exit Sub
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

        Try
            ' Any previous page is disposed first, with its visibility event switched off, as at
            ' every other place where the page is torn down or moved.
            If Not _TabPage Is Nothing Then
                _TabPage.bVisibleEventEnabled = False

                _TabPage.Dispose()
                _TabPage = Nothing
                _tabExists = False
                _tabLoaded = False
            End If

            'Tab erzeugen
            _TabPage = New BrowserTabPage(oActApp, Me, _sName, finishURL(_sURL, _bUTF8Encoding, Guid.Empty))
            ' Reload clicks come back to refreshTabPage(True), and status text goes to the
            ' application status bar.
            AddHandler _TabPage.ReloadClicked, AddressOf TabPageReloadClicked
            AddHandler _TabPage.StatusChanged, AddressOf TabPageChangedStatus
            _tabExists = True
            ' The page exists but is not yet in the layout, which is the state addTabPageToLayout
            ' requires.
            _tabLoaded = False

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two stages: first it detaches the page from its TabControl, then it shuts down the
    ''' browser and drops the reference. Each stage has its own error handling, so the second stage
    ''' runs even if the first fails.
    ''' </summary>
    Public Sub removeTabPage()

        'Finde die TabControl, in der die TabPage enthalten ist:
        Try
            If Not _TabPage Is Nothing AndAlso Not _TabPage.Parent Is Nothing Then
                Dim oTabControl As TabControl
                ' Parent is converted implicitly; if it is not a TabControl, the conversion throws
                ' and the Catch below shows the text.
                oTabControl = _TabPage.Parent
                If Not oTabControl Is Nothing Then
                    ' When this page is the selected tab and not the first one, tab 0 is selected
                    ' before removal, and DoEvents lets that switch be processed. When index 0 is
                    ' selected, the page is removed directly.
                    If oTabControl.SelectedIndex > 0 AndAlso oTabControl.SelectedTab.Name = _TabPage.Name Then
                        'Wenn sie aktiv ist, dann wird zuerst der erste Tab aktiviert:
                        If oTabControl.TabCount > 0 Then
                            Try
                                oTabControl.SelectTab(0) 'Erster Tab ist der Übersichtstab
                                System.Windows.Forms.Application.DoEvents()
                            Catch ex As Exception
                                System.Windows.Forms.Application.DoEvents()
                            End Try
                        End If
                    End If

                    'Entfernen der Page:
                    If oTabControl.TabCount > 0 Then
                        oTabControl.TabPages.Remove(_TabPage)
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Shows the full exception text and then continues with the teardown below.
            MsgBox(ex.ToString)
        End Try


        Try
            'Dann wird das Objekt TabPage zerstört:
            If Not _TabPage Is Nothing Then
                _TabPage.bVisibleEventEnabled = False

                ' The browser is shut down while the reference is still held; only then is the
                ' page dropped.
                TabPage_KillBrowser()

                _TabPage = Nothing
            End If
            ' Both flags are reset even when there was no page, which leaves the item in the state
            ' that createTabPage expects.
            _tabExists = False
            _tabLoaded = False
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ''' <summary>
    ''' _tabLoaded is set before the page is added, so a second call during the add does nothing.
    ''' The visibility event is off while the layout takes the page, then turned on again, and a
    ''' forced refresh loads the first URL.
    ''' </summary>
    Public Sub addTabPageToLayout()
        Try
            'Tab zur Layoutverwaltung von ACT! hinzufügen:
            If _tabExists AndAlso Not _tabLoaded AndAlso Not _TabPage Is Nothing Then
                _tabLoaded = True
                _TabPage.bVisibleEventEnabled = False
                oActApp.UILayoutDesignerManager.AddTabToCurrentLayout(_TabPage)
                _TabPage.bVisibleEventEnabled = True
                refreshTabPage(True)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' When mustRefresh is False, nothing happens unless the Refresh setting is on. For example,
    ''' with RefreshType 1 the browser is refreshed with its current URL; with 0 or 5 the URL is
    ''' rebuilt first, and any error recorded while building it is shown on the page together with
    ''' the template (line breaks removed) instead of a refresh.
    ''' </summary>
    Public Sub refreshTabPage(ByVal mustRefresh As Boolean)
        Try
            If _TabPage Is Nothing Then
                Exit Sub
            End If
            If Not mustRefresh Then
                If Not _bRefresh Then
                    Exit Sub
                End If
            End If
            Select Case _RefreshType
                Case 0 'www (erst navigieren, danach refresh)
                    ' Clearing the errors here means that HasAnError reports only problems from
                    ' this URL build.
                    oErrorManager.ClearError()
                    _TabPage.URL = finishURL(_sURL, _bUTF8Encoding, Guid.Empty)
                    If Not oErrorManager.HasAnError Then
                        TabPage_RefreshBrowser(_RefreshType)
                    Else
                        'Fehler in TabPage, Konstruktor oder in finishURL() zeigen:
                        TabPage_displayError(ResBrowserTab.txtError, String.Format(ResBrowserTab.errInThisBrowserTab, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab)) + vbNewLine + vbNewLine + "URL:" + vbNewLine + _sURL.Replace(vbNewLine, String.Empty), oErrorManager.ErrorArray)
                    End If
                    Exit Sub
                Case 1 'www (Benutzersteuerung)
                    TabPage_RefreshBrowser(_RefreshType)
                    Exit Sub
                ' Same steps as case 0; only the RefreshType value passed on differs.
                Case Else 'autom (=auto per default -    test -    www welcher Parm? muss eingestellt sein, wenn gewünscht)
                    oErrorManager.ClearError()
                    _TabPage.URL = finishURL(_sURL, _bUTF8Encoding, Guid.Empty)
                    If Not oErrorManager.HasAnError Then
                        TabPage_RefreshBrowser(_RefreshType)
                    Else
                        'Fehler in TabPage, Konstruktor oder in finishURL() zeigen:
                        TabPage_displayError(ResBrowserTab.txtError, String.Format(ResBrowserTab.errInThisBrowserTab, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab)) + vbNewLine + vbNewLine + "URL:" + vbNewLine + _sURL.Replace(vbNewLine, String.Empty), oErrorManager.ErrorArray)
                    End If
                    Exit Sub
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only notifies handlers; reloading or rebuilding is left to them.
    ''' </summary>
    Public Sub refreshSettings()
        Try
            RaiseEvent SettingsChanged(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveUp()
        Try
            RaiseEvent WantToMoveUp(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub moveDown()
        Try
            RaiseEvent WantToMoveDown(Me)
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the template against one record ID instead of the current selection; an empty Guid
    ''' falls back to the current record. Errors are cleared first, so a caller can check
    ''' ErrorManager afterwards for problems with this URL alone.
    ''' </summary>
    Public Function getFinalURL(ByVal EntityID As Guid) As String
        oErrorManager.ClearError()
        Return finishURL(Me._sURL, Me._bUTF8Encoding, EntityID)
    End Function

    ''' <summary>
    ''' Sends the command only when a page exists and reports that its browser is running.
    ''' </summary>
    Public Sub closeKIBrowser()
        If Not _TabPage Is Nothing AndAlso _TabPage.IsKIBrowserRunning Then
            _TabPage.TryRunKIBrowserCommand("-q") 'Quit
        End If
    End Sub

    ''' <summary>
    ''' Line breaks are removed first, then environment variables are expanded, then placeholders
    ''' are replaced. For example, "q={!ACT.Contact.Name}" with the value "a b" becomes "q=a+b" when
    ''' UTF8Encoding is on, and "q=a b" when it is off.
    ''' </summary>
    Private Function finishURL(ByVal sURL As String, ByVal UTF8Encoding As Boolean, ByVal EntityID As Guid) As String

        '=====================================
        'Konverterung aus finishURL() -Variante
        '=====================================

        Try
            Dim sKeyStart As String = "{!"
            Dim sKeyEnd As String = "}"
            Dim iKeyStart, iKeyEnd, iSearchFrom As Integer
            Dim sTemplate, sKey, sFinished, sTemp As String

            ' A Nothing template gives Nothing, and no error is recorded.
            If sURL Is Nothing Then Return Nothing

            sTemplate = sURL

            sTemplate = sTemplate.Replace(vbCr, String.Empty)
            sTemplate = sTemplate.Replace(vbLf, String.Empty)

            ' Expansion happens before any substitution, so a %VAR% inside an inserted field value
            ' stays literal.
            sTemplate = System.Environment.ExpandEnvironmentVariables(sTemplate)

            ' Each pass replaces the next "{!...}" and searches on from the end of the inserted
            ' value, so placeholders are resolved left to right until none is left.
            Do Until False
                'Start of a Formular-Field:
                iKeyStart = sTemplate.IndexOf(sKeyStart, iSearchFrom)

                'If not found any more, all formular-fields are handled:
                If iKeyStart = -1 Then
                    ' No "{!" remains at or after iSearchFrom, so the template is fully resolved.
                    Return sTemplate
                End If

                'End of Formular-Fields which starts at iKeyStart: 
                iKeyEnd = sTemplate.IndexOf(sKeyEnd, iKeyStart)

                'Koplette Formularfelder und Text davor behalten:
                sFinished = sTemplate.Substring(0, iKeyStart)
                'Feldname von Formularfeld
                sKey = sTemplate.Substring(iKeyStart + sKeyStart.Length, iKeyEnd - (iKeyStart + sKeyStart.Length))
                'Text nach Formularfeld:
                sTemp = sTemplate.Substring(iKeyEnd + sKeyEnd.Length, sTemplate.Length - (iKeyEnd + sKeyEnd.Length))

                'Ausgewertetes Formularfeld einsetzen:
                If Not UTF8Encoding Then
                    'in "Standard":
                    sTemplate = sFinished + getFieldValue(sKey, EntityID) + sTemp
                Else
                    'in UTF8:
                    sTemplate = sFinished + convertToUTF8(getFieldValue(sKey, EntityID)) + sTemp
                End If
                ' Searching resumes right after the inserted value. For "a{!X}b" with value "VV",
                ' the result "aVVb" has length 4, and sTemp "b" has length 1, so the search starts
                ' at 3. A value that itself contains "{!" is therefore never parsed again.
                iSearchFrom = sTemplate.Length - sTemp.Length

            Loop
        Catch ex As Exception
            ' Any exception, such as a "{!" with no later "}" making Substring throw, records the
            ' error. The original template is then returned unchanged, with its line breaks and
            ' unexpanded variables.
            oErrorManager.SetError(ResBrowserTab.errAnErrorOccurredWhileParsingURL + vbNewLine + ex.Message)
            Return sURL
        End Try


    End Function

    ''' <summary>
    ''' HttpUtility.UrlEncode with UTF-8 turns spaces into "+" and each non-ASCII character into its
    ''' %XX-encoded bytes, so "ä" becomes "%c3%a4".
    ''' </summary>
    Private Function convertToUTF8(ByVal sText As String) As String
        Try
            Return UrlEncode(sText, System.Text.Encoding.UTF8)
        Catch ex As Exception
            oErrorManager.SetError(ResBrowserTab.errAnErrorOccurredWhileEncodingToUTF8 + vbNewLine + ex.Message)
            Return sText
        End Try
    End Function

    ''' <summary>
    ''' The path has the form Program.Domain.Field and is compared case-insensitively. The domain
    ''' can be given in German or English, singular or plural. The record is loaded by ID, or taken
    ''' as the current one from the application when the ID is empty. The field is found by its
    ''' display name, and its value is returned only when it is a String. Unknown names and failed
    ''' lookups record an error and return an empty string.
    ''' </summary>
    Private Function getFieldValue(ByVal sFieldPath As String, ByVal EntityID As Guid) As String
        Try
            Dim sSplitPath() As String
            Dim cSplitter() As Char = {"."c}
            Dim sFieldValue As String = String.Empty

            Dim bUseEntityID As Boolean
            ' Without a record ID the current selection is used, but a missing framework is
            ' reported first.
            If EntityID.Equals(Guid.Empty) Then
                bUseEntityID = False
                'Wenn Optimum ein Browser-Item erzeugt, ohne dann Refresh auszulösen, so ist kein gültiges ActFramework-Objekt vorhanden:
                If oActFramework Is Nothing Then
                    oErrorManager.SetError(ResBrowserTab.errNoEntityIdAndMissingACTFrameworkObject)
                    Return String.Empty
                End If
            Else
                bUseEntityID = True
            End If


            ' A new field helper is made for each call, so its error state holds only this lookup.
            Dim oFieldCollection As New ActField(oActFramework)

            sFieldPath = sFieldPath.Replace(vbCr, String.Empty)
            sFieldPath = sFieldPath.Replace(vbLf, String.Empty)

            ' The path is split into at most three parts, so "ACT.Contact.a.b" gives the field
            ' name "a.b". A path with fewer than three parts makes the indexing below throw, and
            ' the Catch returns an empty string.
            sSplitPath = sFieldPath.Split(cSplitter, 3)

            'Programm ermitteln:
            If sSplitPath(0).ToUpper = "ACT" OrElse sSplitPath(0).ToUpper = "ACT7" OrElse sSplitPath(0).ToUpper = "ACT8" OrElse sSplitPath(0).ToUpper = "ACT9" OrElse sSplitPath(0).ToUpper = "ACT10" OrElse sSplitPath(0).ToUpper = "ACT11" Then
                'Datenbereich ermitteln:
                If sSplitPath(1).ToUpper = "KONTAKTE" OrElse sSplitPath(1).ToUpper = "KONTAKT" OrElse sSplitPath(1).ToUpper = "CONTACTS" OrElse sSplitPath(1).ToUpper = "CONTACT" Then
                    Dim oMutableContactList As MutableEntityList
                    Dim oMutableContact As MutableEntity
                    If bUseEntityID Then
                        oMutableContactList = oActFramework.Contacts.GetContactsByID(Nothing, New Guid() {EntityID})
                        ' When no record matches the ID, the result is an empty string and no
                        ' error is recorded.
                        If oMutableContactList Is Nothing OrElse oMutableContactList.Count = 0 Then
                            Return String.Empty
                        Else
                            oMutableContact = oMutableContactList.GetMutableEntity(0)
                        End If
                    Else
                        ' The current contact comes from the application state, which the
                        ' framework-only constructor does not provide.
                        oMutableContact = oActApp.ApplicationState.CurrentContact()
                    End If
                    'Feld finden:
                    oFieldCollection.loadFieldByDisplayName(ActGlobal.ActRegion.Contact, sSplitPath(2))
                    ' TryCast gives Nothing for a value that is not a String, and the code below
                    ' turns that into an empty string.
                    sFieldValue = TryCast(oFieldCollection.getValue(oMutableContact), String)

                ElseIf sSplitPath(1).ToUpper = "GRUPPE" OrElse sSplitPath(1).ToUpper = "GRUPPEN" OrElse sSplitPath(1).ToUpper = "GROUP" OrElse sSplitPath(1).ToUpper = "GROUPS" Then
                    Dim oMutableGroupList As MutableEntityList
                    Dim oMutableGroup As MutableEntity
                    If bUseEntityID Then
                        oMutableGroupList = oActFramework.Groups.GetGroupsByID(Nothing, New Guid() {EntityID})
                        If oMutableGroupList Is Nothing OrElse oMutableGroupList.Count = 0 Then
                            Return String.Empty
                        Else
                            oMutableGroup = oMutableGroupList.GetMutableEntity(0)
                        End If
                    Else
                        oMutableGroup = oActApp.ApplicationState.CurrentGroup
                    End If
                    'Feld finden:
                    oFieldCollection.loadFieldByDisplayName(ActGlobal.ActRegion.Group, sSplitPath(2))
                    sFieldValue = TryCast(oFieldCollection.getValue(oMutableGroup), String)

                ElseIf sSplitPath(1).ToUpper = "FIRMA" OrElse sSplitPath(1).ToUpper = "FIRMEN" OrElse sSplitPath(1).ToUpper = "COMPANY" OrElse sSplitPath(1).ToUpper = "COMPANIES" Then
                    Dim oMutableCompanyList As MutableEntityList
                    Dim oMutableCompany As MutableEntity
                    If bUseEntityID Then
                        oMutableCompanyList = oActFramework.Companies.GetCompaniesByID(Nothing, New Guid() {EntityID})
                        If oMutableCompanyList Is Nothing OrElse oMutableCompanyList.Count = 0 Then
                            Return String.Empty
                        Else
                            oMutableCompany = oMutableCompanyList.GetMutableEntity(0)
                        End If
                    Else
                        oMutableCompany = oActApp.ApplicationState.CurrentCompany
                    End If
                    'Feld finden:
                    oFieldCollection.loadFieldByDisplayName(ActGlobal.ActRegion.Company, sSplitPath(2))
                    sFieldValue = TryCast(oFieldCollection.getValue(oMutableCompany), String)

                ElseIf sSplitPath(1).ToUpper = "VERKAUFSCHANCE" OrElse sSplitPath(1).ToUpper = "VERKAUFSCHANCEN" OrElse sSplitPath(1).ToUpper = "OPPORTUNITY" OrElse sSplitPath(1).ToUpper = "OPPORTUNITIES" Then
                    Dim oMutableOpportunityList As MutableEntityList
                    Dim oMutableOpportunity As MutableEntity
                    If bUseEntityID Then
                        oMutableOpportunityList = oActFramework.Opportunities.GetOpportunitiesByID(Nothing, New Guid() {EntityID})
                        If oMutableOpportunityList Is Nothing OrElse oMutableOpportunityList.Count = 0 Then
                            Return String.Empty
                        Else
                            oMutableOpportunity = oMutableOpportunityList.GetMutableEntity(0)
                        End If
                    Else
                        oMutableOpportunity = oActApp.ApplicationState.CurrentOpportunity
                    End If
                    'Feld finden:
                    oFieldCollection.loadFieldByDisplayName(ActGlobal.ActRegion.Opportunity, sSplitPath(2))
                    sFieldValue = TryCast(oFieldCollection.getValue(oMutableOpportunity), String)

                Else
                    ' An unknown domain records an error but does not return here; the
                    ' field-helper check below still runs, and sFieldValue stays empty.
                    oErrorManager.SetError("'" + sFieldPath + "'" + vbNewLine + String.Format(ResBrowserTab.errUnknownDataDomainX, sSplitPath(1)) + vbNewLine + String.Format(ResBrowserTab.errPleaseCheckXConfigY, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me._sName))
                End If
            Else
                oErrorManager.SetError("'" + sFieldPath + "'" + vbNewLine + String.Format(ResBrowserTab.errUnknownProgramX, sSplitPath(0)) + vbNewLine + String.Format(ResBrowserTab.errPleaseCheckXConfigY, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me._sName))
            End If
            ' Errors from the field lookup take priority: they are added to this item's errors,
            ' and an empty string is returned.
            If oFieldCollection.ErrorManager.HasAnError Then
                oErrorManager.SetError("'" + sFieldPath + "'" + vbNewLine + String.Format(ResBrowserTab.errUnknownFieldX, sSplitPath(2)) + vbNewLine + String.Format(ResBrowserTab.errPleaseCheckXConfigY, MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), Me._sName) + oFieldCollection.ErrorManager.ErrorMessage)
                Return String.Empty
            Else
                If Not sFieldValue Is Nothing Then
                    Return sFieldValue
                Else
                    Return String.Empty
                End If
            End If
        Catch ex As Exception
            oErrorManager.SetError(ResBrowserTab.errAnErrorOccurredWhileGettingFieldValueFromEntity + vbNewLine + ex.Message)
            Return String.Empty
        End Try
    End Function

#End Region

#Region " Event Trapping "

    ''' <summary>
    ''' Only the current page triggers a refresh; events from any other BrowserTabPage instance are
    ''' ignored.
    ''' </summary>
    Private Sub TabPageReloadClicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If sender Is Nothing Then Exit Sub
            Dim oTabPage As BrowserTabPage
            oTabPage = CType(sender, BrowserTabPage)
            If oTabPage Is _TabPage Then
                refreshTabPage(True)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the text into the second status bar panel (index 1); this needs the application
    ''' reference.
    ''' </summary>
    Private Sub TabPageChangedStatus(ByVal sender As Object, ByVal Status As String)
        Try
            oActApp.StatusBar.Panels.Item(1).Text = Status
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

End Class

End Namespace
