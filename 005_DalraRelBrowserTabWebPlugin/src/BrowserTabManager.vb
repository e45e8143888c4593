' Registers browser tabs with the ACT web layout for contacts, companies, groups and
' opportunities. Init stores the session, adds assembly search folders, evaluates the SybeVel
' registration, and then handles each region in turn. For each region it loads the tab definitions
' from the current user's database preferences and adds one CustomTabProvider per tab to the
' layout's provider table through reflection. All providers of a region share one Serve callback,
' which walks that region's list using DisplayScriptErrors as a served marker: it hands out the
' next unserved tab on each call and clears every flag after the last one. Tab URLs lead to the
' tab page when registered or in a demo with time left, and to an error page otherwise.
Imports System.Text
Imports System.Web
Imports Act.Web.Framework
Imports Act.Web.Framework.Core
Imports Act.Web.Framework.Core.Layouts
Imports Microsoft.Win32
Imports System.Reflection

Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.BrowserTab

''' <summary>
''' All setup happens in Init, which must run before any Serve callback because oSession and the
''' four tab lists are only set there.
''' </summary>
Public Class BrowserTabManager
    Implements IWebPlugin

    ''' <summary>
    ''' Held in a field so the resolver and the folders added in InitAssemblyResolver stay
    ''' referenced for the lifetime of the plugin instance.
    ''' </summary>
    Private m_oResolver As AssemblyResolver

#Region "Public Properties"

    ''' <summary>
    ''' Per-region tab lists, each replaced once by its Generate method and walked by the matching
    ''' Serve callback; each item's DisplayScriptErrors doubles as the already-served marker.
    ''' </summary>
    Public Property OContactBrowserTabList As Generic.List(Of BrowserTabItem)
    Public Property OCompanyBrowserTabList As Generic.List(Of BrowserTabItem)
    Public Property OGroupBrowserTabList As Generic.List(Of BrowserTabItem)
    Public Property OOpportunityBrowserTabList As Generic.List(Of BrowserTabItem)

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Empty, since every step of setup needs the session passed to Init.
    ''' </summary>
    Sub New()

    End Sub

#End Region

#Region "IWebPlugin"

    ''' <summary>
    ''' Read by the Generate, preference, URL and reflection helpers, so it must be assigned before
    ''' any of them runs.
    ''' </summary>
    Public oSession As ACTSessionManager


    Public Sub Init(session As ACTSessionManager) Implements IWebPlugin.Init

        ' Assigned first because every step below reads oSession.
        oSession = session

        'Init AssemblyResolver
        InitAssemblyResolver()
        'Init SybeVel
        InitSybeVel()

        ' Each Generate call touches only its own list and its own layout key, so the order among
        ' the four regions does not matter.
        GenerateContactTabs()
        GenerateCompanyTabs()
        GenerateGroupTabs()
        GenerateOpportunityTabs()

        'Save in Session
        oSession.ACTSession("DalraRel.BrowserTab.Web.Plugin") = Me

    End Sub

    ''' <summary>
    ''' Hands out the next tab whose flag is False, in list order. With three tabs all False, the
    ''' first call returns tab 0 and sets its flag, and the second returns tab 1. The third returns
    ''' tab 2, which is the last index, so blnSetDisplayScriptErrors is raised and every flag is
    ''' reset; the fourth call therefore starts again at tab 0. A single tab is served and reset on
    ''' every call. Returns True; if no flag is False, the ByRef arguments keep the values passed
    ''' in.
    ''' </summary>
    Private Function ServeContactCustomTab(ByVal session As ACTSessionManager, ByRef tabName As String, ByRef tabURL As String) As Boolean
        Dim i As Integer
        Dim blnSetDisplayScriptErrors As Boolean

        blnSetDisplayScriptErrors = False

        For i = 0 To OContactBrowserTabList.Count - 1
            If OContactBrowserTabList.Item(i).DisplayScriptErrors = False Then
                tabName = OContactBrowserTabList(i).Name
                tabURL = GetBrowserTabUrl(OContactBrowserTabList.Item(i).ID, OContactBrowserTabList(i).Name)
                OContactBrowserTabList(i).DisplayScriptErrors = True
                ' Exits while a later tab remains; serving the last index instead marks the cycle
                ' as complete.
                If Not i = OContactBrowserTabList.Count - 1 Then
                    Exit For
                Else
                    blnSetDisplayScriptErrors = True
                End If
            End If
        Next

        'Browser-Errors auf false setzen
        If blnSetDisplayScriptErrors = True Then
            For i = 0 To OContactBrowserTabList.Count - 1
                OContactBrowserTabList(i).DisplayScriptErrors = False
            Next
        End If


        Return True
    End Function


    ''' <summary>
    ''' Same round-robin as ServeContactCustomTab over OCompanyBrowserTabList; all company providers
    ''' share these flags, so they draw from one cursor.
    ''' </summary>
    Private Function ServeCompanyCustomTab(ByVal session As ACTSessionManager, ByRef tabName As String, ByRef tabURL As String) As Boolean
        Dim i As Integer
        Dim blnSetDisplayScriptErrors As Boolean

        blnSetDisplayScriptErrors = False

        For i = 0 To OCompanyBrowserTabList.Count - 1
            If OCompanyBrowserTabList.Item(i).DisplayScriptErrors = False Then
                tabName = OCompanyBrowserTabList(i).Name
                tabURL = GetBrowserTabUrl(OCompanyBrowserTabList.Item(i).ID, OCompanyBrowserTabList(i).Name)
                OCompanyBrowserTabList(i).DisplayScriptErrors = True
                If Not i = OCompanyBrowserTabList.Count - 1 Then
                    Exit For
                Else
                    blnSetDisplayScriptErrors = True
                End If
            End If
        Next

        'Browser-Errors auf false setzen
        If blnSetDisplayScriptErrors = True Then
            For i = 0 To OCompanyBrowserTabList.Count - 1
                OCompanyBrowserTabList(i).DisplayScriptErrors = False
            Next
        End If


        Return True
    End Function


    ''' <summary>
    ''' Same round-robin as ServeContactCustomTab over OGroupBrowserTabList, with one shared cursor
    ''' for all group providers.
    ''' </summary>
    Private Function ServeGroupCustomTab(ByVal session As ACTSessionManager, ByRef tabName As String, ByRef tabURL As String) As Boolean

        Dim i As Integer
        Dim blnSetDisplayScriptErrors As Boolean

        blnSetDisplayScriptErrors = False

        For i = 0 To OGroupBrowserTabList.Count - 1
            If OGroupBrowserTabList.Item(i).DisplayScriptErrors = False Then
                tabName = OGroupBrowserTabList(i).Name
                tabURL = GetBrowserTabUrl(OGroupBrowserTabList.Item(i).ID, OGroupBrowserTabList(i).Name)
                OGroupBrowserTabList(i).DisplayScriptErrors = True
                If Not i = OGroupBrowserTabList.Count - 1 Then
                    Exit For
                Else
                    blnSetDisplayScriptErrors = True
                End If
            End If
        Next

        'Browser-Errors auf false setzen
        If blnSetDisplayScriptErrors = True Then
            For i = 0 To OGroupBrowserTabList.Count - 1
                OGroupBrowserTabList(i).DisplayScriptErrors = False
            Next
        End If


        Return True
    End Function


    ''' <summary>
    ''' Same round-robin as ServeContactCustomTab over OOpportunityBrowserTabList, with one shared
    ''' cursor for all opportunity providers.
    ''' </summary>
    Private Function ServeOpportunityCustomTab(ByVal session As ACTSessionManager, ByRef tabName As String, ByRef tabURL As String) As Boolean
        Dim i As Integer
        Dim blnSetDisplayScriptErrors As Boolean

        blnSetDisplayScriptErrors = False

        For i = 0 To OOpportunityBrowserTabList.Count - 1
            If OOpportunityBrowserTabList.Item(i).DisplayScriptErrors = False Then
                tabName = OOpportunityBrowserTabList(i).Name
                tabURL = GetBrowserTabUrl(OOpportunityBrowserTabList.Item(i).ID, OOpportunityBrowserTabList(i).Name)
                OOpportunityBrowserTabList(i).DisplayScriptErrors = True
                If Not i = OOpportunityBrowserTabList.Count - 1 Then
                    Exit For
                Else
                    blnSetDisplayScriptErrors = True
                End If
            End If
        Next

        'Browser-Errors auf false setzen
        If blnSetDisplayScriptErrors = True Then
            For i = 0 To OOpportunityBrowserTabList.Count - 1
                OOpportunityBrowserTabList(i).DisplayScriptErrors = False
            Next
        End If


        Return True
    End Function


#End Region

#Region "Private Method"

    ''' <summary>
    ''' Registers one provider per contact tab, all bound to ServeContactCustomTab, so the layout
    ''' holds as many contact providers as there are tabs. Flags are cleared first so the first
    ''' provider request receives the first tab.
    ''' </summary>
    Private Sub GenerateContactTabs()

        ' The two-argument overload returns a list on every path, possibly empty, so Count can be
        ' read here.
        OContactBrowserTabList = GetBrowserTabItems(oSession.Framework, ActGlobal.ActRegion.Contact)

        If OContactBrowserTabList.Count > 0 Then

            Dim i As Integer
            Dim oProvider As CustomTabProvider

            For i = 0 To OContactBrowserTabList.Count - 1

                OContactBrowserTabList(i).DisplayScriptErrors = False
                'Neuen CustomTabProvider erzeugen und dann in den ACT Scope hinzufügen
                oProvider = New CustomTabProvider(AddressOf ServeContactCustomTab)
                Me.addCustomTabProvider(LayoutType.Contact, oProvider)

            Next
        End If
    End Sub


    Private Sub GenerateCompanyTabs()

        OCompanyBrowserTabList = GetBrowserTabItems(oSession.Framework, ActGlobal.ActRegion.Company)

        If OCompanyBrowserTabList.Count > 0 Then

            Dim i As Integer
            Dim oProvider As CustomTabProvider

            For i = 0 To OCompanyBrowserTabList.Count - 1

                OCompanyBrowserTabList(i).DisplayScriptErrors = False
                'Neuen CustomTabProvider erzeugen und dann in den ACT Scope hinzufügen
                oProvider = New CustomTabProvider(AddressOf ServeCompanyCustomTab)
                ' Companies are registered under LayoutType.Account.
                Me.addCustomTabProvider(LayoutType.Account, oProvider)

            Next
        End If
    End Sub


    Private Sub GenerateGroupTabs()

        OGroupBrowserTabList = GetBrowserTabItems(oSession.Framework, ActGlobal.ActRegion.Group)

        If OGroupBrowserTabList.Count > 0 Then

            Dim i As Integer
            Dim oProvider As CustomTabProvider

            For i = 0 To OGroupBrowserTabList.Count - 1

                OGroupBrowserTabList(i).DisplayScriptErrors = False
                'Neuen CustomTabProvider erzeugen und dann in den ACT Scope hinzufügen
                oProvider = New CustomTabProvider(AddressOf ServeGroupCustomTab)
                ' Groups are registered under LayoutType.Team.
                Me.addCustomTabProvider(LayoutType.Team, oProvider)

            Next
        End If
    End Sub


    Private Sub GenerateOpportunityTabs()

        OOpportunityBrowserTabList = GetBrowserTabItems(oSession.Framework, ActGlobal.ActRegion.Opportunity)

        If OOpportunityBrowserTabList.Count > 0 Then

            Dim i As Integer
            Dim oProvider As CustomTabProvider

            For i = 0 To OOpportunityBrowserTabList.Count - 1

                OOpportunityBrowserTabList(i).DisplayScriptErrors = False
                'Neuen CustomTabProvider erzeugen und dann in den ACT Scope hinzufügen
                oProvider = New CustomTabProvider(AddressOf ServeOpportunityCustomTab)
                Me.addCustomTabProvider(LayoutType.Opportunity, oProvider)

            Next
        End If
    End Sub


    ''' <summary>
    ''' Appends a provider to the layout's customTabProviders table, a Hashtable keyed by LayoutType
    ''' whose values are ArrayLists. The table is reached by reading the field of that name from
    ''' oSession.LayoutTabs through Reflect.GetField.
    ''' </summary>
    Private Sub addCustomTabProvider(layoutType As LayoutType, provider As CustomTabProvider)
        'Access to the CustomTabProviders-Table in the LayoutTabs-Class
        Dim fld As FieldInfo = Reflect.GetField(oSession.LayoutTabs, "customTabProviders", True)
        Dim customTabProviders As Hashtable = DirectCast(fld.GetValue(oSession.LayoutTabs), Hashtable)

        'Get the Key (LayoutType) and get the Value (ArrayList) and add the
        'Data to it
        If Not customTabProviders.ContainsKey(layoutType) Then
            customTabProviders.Add(layoutType, New ArrayList())
        End If

        ' If the value stored under the key is not an ArrayList, TryCast yields Nothing and the
        ' provider is not added.
        Dim providerList As ArrayList = TryCast(customTabProviders(layoutType), ArrayList)

        If providerList IsNot Nothing Then
            providerList.Add(provider)
        End If

    End Sub


    ''' <summary>
    ''' Wraps the two-argument overload but returns Nothing instead of an empty list, so callers
    ''' must test for Nothing.
    ''' </summary>
    Private Function GetBrowserTabItems(_actRegion As ActGlobal.ActRegion) As Generic.List(Of BrowserTabItem)

        Dim oBrowserTabItems As Generic.List(Of BrowserTabItem)

        oBrowserTabItems = GetBrowserTabItems(oSession.Framework, _actRegion)

        If oBrowserTabItems IsNot Nothing And oBrowserTabItems.Count > 0 Then

            Return oBrowserTabItems
        Else

            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Folders are added in this sequence: the shared DalraRel folder under Common Program Files
    ''' and its en subfolder, then the ACT install path's plugins folder if that path exists. When
    ''' an APFW subfolder exists, APFW\plugins and the BrowserTab and KundenInfo bin folders follow.
    ''' </summary>
    Private Sub InitAssemblyResolver()
        Dim sInstallationFolder As String

        'Create a new AssemblyResolver
        m_oResolver = New AssemblyResolver()
        'Add folders to search for AssemblyResources
        'In addition to current folder of dll

        'New Installation-Structure for the ShellPlugins (ref. AddOn Module)
        m_oResolver.AddFolder(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "DalraRel"))
        m_oResolver.AddFolder(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles), "DalraRel", "en"))

        sInstallationFolder = GetInstallationFolder()
        If Not String.IsNullOrEmpty(sInstallationFolder) Then
            'Installation-Folder from Registry of ACT!
            If System.IO.Directory.Exists(sInstallationFolder) Then

                Dim sFolder As String

                'Old Installationfolder
                m_oResolver.AddFolder(System.IO.Path.Combine(sInstallationFolder, "plugins"))
                'Like DefaultInstall
                sFolder = System.IO.Path.Combine(sInstallationFolder, "APFW")
                If System.IO.Directory.Exists(sFolder) Then
                    m_oResolver.AddFolder(System.IO.Path.Combine(sFolder, "plugins"))
                    'for Webplugin in Plugin
                    m_oResolver.AddFolder(System.IO.Path.Combine(sFolder, "plugins", "DalraRel", "BrowserTab", "bin"))
                    m_oResolver.AddFolder(System.IO.Path.Combine(sFolder, "plugins", "DalraRel", "KundenInfo", "bin"))
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Reads InstallPath under HKLM\SOFTWARE\ACT\Install and returns an empty string when the key
    ''' or the value is absent. Using disposes the key even though the Return leaves the block.
    ''' </summary>
    Private Function GetInstallationFolder() As String

        Dim oACTReg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ACT\Install")

        If oACTReg IsNot Nothing Then

            Using oACTReg
                Return CType(oACTReg.GetValue("InstallPath", String.Empty), String)
            End Using
        Else
            Return String.Empty
        End If
    End Function


    ''' <summary>
    ''' Builds one region's tab list from the current user's preferences. The region selects the
    ''' preference path, and any other region returns an empty list. Every early exit also returns
    ''' an empty list rather than Nothing.
    ''' </summary>
    Private Function GetBrowserTabItems(_oACTFramework As Act.Framework.ActFramework, _aACTRegion As ActGlobal.ActRegion) As Generic.List(Of BrowserTabItem)
        Dim oCurrentUser As Act.Framework.Users.User = oSession.Framework.CurrentUser
        Dim oRoleManager As RoleManager = New RoleManager(_oACTFramework)
        Dim oPref As PrefManagerDB = New PrefManagerDB(_oACTFramework)
        Dim oFeldSettings As BrowserTabItem
        Dim oBrowserTabItems As Generic.List(Of BrowserTabItem) = New Generic.List(Of BrowserTabItem)

        Dim lPrefPath As String

        Select Case _aACTRegion
            Case ActGlobal.ActRegion.Contact
                lPrefPath = DalraRel.SybeVel6.Plugin.BrowserTab.ResBrowserTab.constPrevPathBrowserTabContact
            Case ActGlobal.ActRegion.Company
                lPrefPath = DalraRel.SybeVel6.Plugin.BrowserTab.ResBrowserTab.constPrevPathBrowserTabCompany
            Case ActGlobal.ActRegion.Group
                lPrefPath = DalraRel.SybeVel6.Plugin.BrowserTab.ResBrowserTab.constPrevPathBrowserTabGroup
            Case ActGlobal.ActRegion.Opportunity
                lPrefPath = DalraRel.SybeVel6.Plugin.BrowserTab.ResBrowserTab.constPrevPathBrowserTabOpportunity
            Case Else
                Return oBrowserTabItems
        End Select

        'Get the Preferences from the Database
        Dim oPreference As Act.Shared.Config.Value = _oACTFramework.Preferences.UserPreferencesDB.GetUserPreference(lPrefPath, _oACTFramework.CurrentUser.ID)

        'Get the Value and cast it into the correct Datatype
        If oPreference Is Nothing OrElse Object.ReferenceEquals(oPreference.GetObjectValue(), Nothing) Then
            Return oBrowserTabItems
        End If

        Dim sList As String
        Try
            sList = CType(oPreference.GetObjectValue(), String)
        Catch ex As Exception
            Return oBrowserTabItems
        End Try

        If String.IsNullOrEmpty(sList) Then
            Return oBrowserTabItems
        End If

        'Remove Type
        sList = Me.GetStringBetweenTags(sList, "!<array>", "</array>")
        Dim aTextArray() = sList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
        Dim ID As Integer

        If aTextArray.Length = 0 Then
            Return oBrowserTabItems
        End If


        For x As Integer = 0 To aTextArray.Length - 1
            'Wenn ID als Integer erkannt wird werden Sichtbarkeit und 
            'Reihenfolge relevante Daten für den FeldBrowser aufbereitet
            If Integer.TryParse(aTextArray(x), ID) Then
                ' An ID is loaded only when its own sub-preference exists, namely the region path
                ' followed by / and the ID.
                If oPref.PrefExist(lPrefPath & "/" & aTextArray(x)) = True Then
                    oFeldSettings = New BrowserTabItem(_oACTFramework)
                    oFeldSettings.ActRegion = _aACTRegion
                    oFeldSettings.ID = ID
                    ' loadPref reads the tab's stored settings, which supply NeededRole and
                    ' Enabled for the check below.
                    oFeldSettings.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.ALL_DATA)
                    ' An item is kept only when the user passes the role check and the tab is
                    ' enabled; kept items follow the order of the IDs in the preference.
                    If oRoleManager.checkRole(oFeldSettings.NeededRole) = True And oFeldSettings.Enabled = True Then
                        oBrowserTabItems.Add(oFeldSettings)
                    End If
                End If
            End If

        Next

        Return oBrowserTabItems
    End Function


    ''' <summary>
    ''' Returns the text between the first sStartTag and the next sEndTag after it; an empty start
    ''' tag means from position 0 and an empty end tag means to the end. Example: for
    ''' !&lt;array&gt;1,2&lt;/array&gt; the start tag is at 0 with length 8 and the end tag is found
    ''' at 11, so Substring(8, 3) gives 1,2. A missing tag gives an empty string.
    ''' </summary>
    Private Function GetStringBetweenTags(sText As String, sStartTag As String, sEndTag As String) As String

        Dim lPosStart As Integer
        Dim lPosEnd As Integer
        Dim lStartTagLength As Integer
        Dim lEndTagLength As Integer

        If String.IsNullOrEmpty(sStartTag) Then
            sStartTag = String.Empty
        End If
        lStartTagLength = sStartTag.Length
        If lStartTagLength = 0 Then
            lPosStart = 0
        Else
            lPosStart = sText.IndexOf(sStartTag)
            If lPosStart < 0 Then
                Return String.Empty
            End If
        End If
        ' When no character follows the start tag, the method falls through to return an empty
        ' string.
        If sText.Length > lPosStart + lStartTagLength Then
            If String.IsNullOrEmpty(sEndTag) Then
                sEndTag = String.Empty
            End If
            lEndTagLength = sEndTag.Length
            If lEndTagLength = 0 Then
                lPosEnd = sText.Length
            Else
                ' The search for the end tag starts after the start tag, so an end tag earlier in
                ' the text is ignored.
                lPosEnd = sText.IndexOf(sEndTag, lPosStart + lStartTagLength)
                If lPosEnd < 0 Then
                    Return String.Empty
                End If
            End If
            Return sText.Substring(lPosStart + lStartTagLength, lPosEnd - (lPosStart + lStartTagLength))
        End If

        Return String.Empty

    End Function


    ''' <summary>
    ''' The default names are set first so the error page still has a title when Registration can't
    ''' be created. A failed constructor, a blocked registration, or a test version with Testdauer of
    ''' 0 or less counts as unregistered; every other mode counts as registered.
    ''' </summary>
    Private Sub InitSybeVel()
        Dim oRegistration As Registration

        _sProductDisplayName = "SybeVel"
        _sModulDisplayName = "BrowserTab"

        Try
            oRegistration = New Registration
        Catch ex As Exception
            _bIsRegisteredOrTestversion = False
            Exit Sub
        End Try

        oRegistration.init(String.Empty)
        If oRegistration.RegistrierungsModus = RegistrationMode.Demo Then
            If oRegistration.Testdauer > 0 Then
                _bIsRegisteredOrTestversion = True
            Else
                _bIsRegisteredOrTestversion = False
            End If
        ElseIf oRegistration.RegistrierungsModus = RegistrationMode.Blocked Then
            _bIsRegisteredOrTestversion = False
        Else
            _bIsRegisteredOrTestversion = True
        End If

        ' Reached only after Registration was constructed, so the default names stay in place when
        ' the constructor throws.
        _sProductDisplayName = MSGlobal.GetProductDisplayName(oRegistration)
        _sModulDisplayName = MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab)

    End Sub


    ''' <summary>
    ''' Set by InitSybeVel and read by GetBrowserTabUrl and GetNeedRegistrationText; the flag
    ''' chooses between the tab page and the error page.
    ''' </summary>
    Private _sProductDisplayName As String
    Private _sModulDisplayName As String
    Private _bIsRegisteredOrTestversion As Boolean

    ''' <summary>
    ''' When registered, the URL is AppPath, tab path, tab page, "?", the ID parameter, "=" and
    ''' TabID. Otherwise it points to the error page with a title and an error text. For a tab
    ''' "News" with the default names, the title reads SybeVel - BrowserTab "News" before
    ''' encoding. HttpContext.Current is only read in that branch, so it needs a current request.
    ''' </summary>
    Private Function GetBrowserTabUrl(TabID As Integer, TabDisplayName As String) As String
        Dim sb As New System.Text.StringBuilder()
        Dim sAppPath As String

        ' Falls back to /APFW/ when the session has no application path.
        If String.IsNullOrEmpty(oSession.AppPath) Then
            sAppPath = "/APFW/"
        Else
            sAppPath = oSession.AppPath
        End If

        If _bIsRegisteredOrTestversion = True Then
            sb.Append(sAppPath)
            sb.Append(ResBrowserTab.urlPathBrowserTab)
            sb.Append(ResBrowserTab.urlPageBrowserTab)
            sb.Append("?")
            sb.Append(ResBrowserTab.urlParameterBrowserTabID)
            sb.Append("=")
            sb.Append(TabID)
        Else
            sb.Append(sAppPath)
            sb.Append(ResBrowserTab.urlPathBrowserTab)
            sb.Append(ResBrowserTab.urlPageErrorPage)
            sb.Append("?")
            sb.Append(ResBrowserTab.urlParameterTitle)
            sb.Append("=")
            ' The product name passes through Uri.EscapeDataString and then, together with the
            ' rest of the title, through UrlEncode; the module and tab names pass through
            ' UrlEncode only.
            sb.Append(HttpContext.Current.Server.UrlEncode(String.Format("{0} - {1} ""{2}""", Uri.EscapeDataString(_sProductDisplayName), _sModulDisplayName, TabDisplayName)))
            sb.Append("&")
            sb.Append(ResBrowserTab.urlParameterError)
            sb.Append("=")
            sb.Append(HttpContext.Current.Server.UrlEncode(GetNeedRegistrationText()))
        End If

        Return sb.ToString

    End Function


    ''' <summary>
    ''' Builds two lines, each ending in a line break from AppendLine and each naming the escaped
    ''' product name; the caller URL-encodes the whole text, line breaks included.
    ''' </summary>
    Private Function GetNeedRegistrationText() As String
        Dim sb = New System.Text.StringBuilder()
        sb.AppendLine(String.Format(ResBrowserTab.txtTheTestPeriodOrLicenseOfXExpired, Uri.EscapeDataString(_sProductDisplayName)))
        sb.AppendLine(String.Format(ResBrowserTab.txtPleaseRegisterXWithAValidLicenseOnTheWebServer, Uri.EscapeDataString(_sProductDisplayName)))
        Return sb.ToString
    End Function

#End Region


End Class
