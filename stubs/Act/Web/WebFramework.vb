' Stand-in for the CRM host's web edition API (Act.Web.Framework): the per-session framework and
' state (current view, current records and lists), the session store, web plug-ins and custom tabs.

Imports Act.Framework.MutableEntities

Namespace Act.Web.Framework
    ''' <summary>A plug-in of the web edition: Init is called with each logged-on session.</summary>
    Public Interface IWebPlugin
        Sub Init(ByVal session As ACTSessionManager)
    End Interface

    ''' <summary>One region's current record id and current list in a web session.</summary>
    Public Class SessionRegion
        Private ReadOnly _session As ACTSessionManager
        Private ReadOnly _manager As MutableEntityManager
        Private _list As MutableEntityList
        Private _lookup As Act.Framework.Lookups.Lookup
        Friend CurrentID As String = String.Empty

        Friend Sub New(session As ACTSessionManager, manager As MutableEntityManager)
            _session = session : _manager = manager
        End Sub

        Friend Sub SetList(list As MutableEntityList, lookup As Act.Framework.Lookups.Lookup)
            _list = list : _lookup = lookup
            If list IsNot Nothing AndAlso list.Count > 0 Then CurrentID = list(0).ID.ToString()
        End Sub

        Friend ReadOnly Property List As MutableEntityList
            Get
                Return _list
            End Get
        End Property

        Public Sub SetCurrentContactList(list As Act.Framework.Contacts.ContactList, lookup As Act.Framework.Lookups.ContactLookup)
            SetList(list, lookup)
        End Sub
        Public Sub SetCurrentCompanyList(list As Act.Framework.Companies.CompanyList, lookup As Act.Framework.Lookups.CompanyLookup)
            SetList(list, lookup)
        End Sub
        Public Sub SetCurrentGroupList(list As Act.Framework.Groups.GroupList, lookup As Act.Framework.Lookups.GroupLookup)
            SetList(list, lookup)
        End Sub
        Public Sub SetCurrentOpportunityList(list As Act.Framework.Opportunities.OpportunityList, lookup As Act.Framework.Lookups.OpportunityLookup)
            SetList(list, lookup)
        End Sub

        Public Property CurrentCompanyID As String
            Get
                Return CurrentID
            End Get
            Set(value As String)
                CurrentID = value
            End Set
        End Property
        Public Property CurrentGroupID As String
            Get
                Return CurrentID
            End Get
            Set(value As String)
                CurrentID = value
            End Set
        End Property
        Public Property CurrentOpportunityID As String
            Get
                Return CurrentID
            End Get
            Set(value As String)
                CurrentID = value
            End Set
        End Property
    End Class

    ''' <summary>A web session: its own framework logged on to the sample database, its state and object store.</summary>
    Public Class ACTSessionManager
        Private ReadOnly _fw As New Act.Framework.ActFramework
        Private ReadOnly _store As New Hashtable
        Private ReadOnly _tabs As New Act.Web.Framework.Core.Layouts.LayoutTabs
        Private _contacts, _companies, _groups, _opportunities As SessionRegion

        Public Property CurrentView As String = "ContactDetail"
        Public Property AppPath As String = "/"

        ''' <summary>Logs on to the database (the sample database by default) and makes each region's first record current.</summary>
        Public Function LogOn(userName As String, password As String, Optional databaseFile As String = Nothing) As Boolean
            Try
                _fw.LogOn(If(databaseFile, Act.Framework.ActFramework.SampleDatabasePath), userName, password)
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
            _contacts = New SessionRegion(Me, _fw.Contacts)
            _companies = New SessionRegion(Me, _fw.Companies)
            _groups = New SessionRegion(Me, _fw.Groups)
            _opportunities = New SessionRegion(Me, _fw.Opportunities)
            _contacts.SetList(_fw.Contacts.GetContacts(), Nothing)
            _companies.SetList(_fw.Companies.GetCompanies(), Nothing)
            _groups.SetList(_fw.Groups.GetGroups(), Nothing)
            _opportunities.SetList(_fw.Opportunities.GetOpportunities(), Nothing)
            CurrentView = "ContactDetail"
            Return True
        End Function

        Public ReadOnly Property Framework As Act.Framework.ActFramework
            Get
                Return _fw
            End Get
        End Property
        Public ReadOnly Property ACTSession As Hashtable
            Get
                Return _store
            End Get
        End Property
        Public ReadOnly Property LayoutTabs As Act.Web.Framework.Core.Layouts.LayoutTabs
            Get
                Return _tabs
            End Get
        End Property
        Public Property CurrentContactID As String
            Get
                Return _contacts.CurrentID
            End Get
            Set(value As String)
                _contacts.CurrentID = value
            End Set
        End Property
        Public ReadOnly Property Contacts As SessionRegion
            Get
                Return _contacts
            End Get
        End Property
        Public ReadOnly Property Companies As SessionRegion
            Get
                Return _companies
            End Get
        End Property
        Public ReadOnly Property Groups As SessionRegion
            Get
                Return _groups
            End Get
        End Property
        Public ReadOnly Property Opportunities As SessionRegion
            Get
                Return _opportunities
            End Get
        End Property
    End Class

    ''' <summary>The logged-on sessions by session id.</summary>
    Public Class SessionStoreUtility
        Private Shared ReadOnly _sessions As New Dictionary(Of String, ACTSessionManager)
        Public Shared Function [Get](sessionID As String) As ACTSessionManager
            SyncLock _sessions
                Dim s As ACTSessionManager = Nothing
                If sessionID IsNot Nothing Then _sessions.TryGetValue(sessionID, s)
                Return s
            End SyncLock
        End Function
        Public Shared Sub Add(sessionID As String, session As ACTSessionManager)
            SyncLock _sessions
                _sessions(sessionID) = session
            End SyncLock
        End Sub
    End Class
End Namespace

Namespace Act.Web.Framework.Core
    ''' <summary>The detail views of the web edition.</summary>
    Public Enum DetailViewKind
        ContactDetail
        CompanyDetail
        GroupDetail
        OpportunityDetail
    End Enum
End Namespace

Namespace Act.Web.Framework.Core.Layouts
    Public Delegate Function CustomTabProvider(ByVal session As Act.Web.Framework.ACTSessionManager, ByRef tabName As String, ByRef tabURL As String) As Boolean

    Public Enum LayoutType
        Contact
        Account
        Team
        Opportunity
    End Enum

    ''' <summary>The custom tabs of the detail layouts: providers per layout type.</summary>
    Public Class LayoutTabs
        Private customTabProviders As Hashtable = New Hashtable()

        ''' <summary>Name and address of each tab whose provider serves it (returns True).</summary>
        Public Function GetCustomTabs(layoutType As LayoutType, session As Act.Web.Framework.ACTSessionManager) As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            Dim providers = TryCast(customTabProviders(layoutType), ArrayList)
            If providers Is Nothing Then Return result
            For Each p As CustomTabProvider In providers
                Dim name = String.Empty, url = String.Empty
                If p(session, name, url) Then result.Add(New KeyValuePair(Of String, String)(name, url))
            Next
            Return result
        End Function
    End Class
End Namespace
