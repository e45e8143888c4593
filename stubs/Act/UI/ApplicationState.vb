' Stand-in for the CRM host's API (Act.UI): the application state (current record, list and lookup
' per region, layout events) and the UI managers that show lists, records and lookups.

Imports Act.Framework.MutableEntities

Namespace Act.UI.LayoutDesigner
    Public Enum LayoutType
        ContactDetailView
        GroupDetailView
        CompanyDetailView
        OpportunityDetailView
    End Enum

    ''' <summary>A detail-view layout (its file and the view it is for).</summary>
    Public Class LayoutFileInfo
        Public Property FileName As String
        Public Property Name As String
        Public Property LayoutType As LayoutType
        Public Sub New(name As String, type As LayoutType)
            Me.Name = name : LayoutType = type : FileName = name & ".cly"
        End Sub
    End Class
End Namespace

Namespace Act.UI
    Public Class ActApplicationState
        Private ReadOnly _app As ActApplication
        Private ReadOnly _current As New Dictionary(Of String, MutableEntity)
        Private ReadOnly _lists As New Dictionary(Of String, MutableEntityList)
        Private ReadOnly _queries As New Dictionary(Of String, Act.Framework.Lookups.Lookup)

        Public Event LayoutLoading(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo)
        Public Event LayoutLoaded(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo)
        Public Event LayoutChanging(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs)
        Public Event LayoutChanged(ByVal layoutFileInfo As Act.UI.LayoutDesigner.LayoutFileInfo)

        Friend Sub New(app As ActApplication)
            _app = app
        End Sub

        ''' <summary>After logon: every region's list is all its records, the first one current.</summary>
        Friend Sub ResetLists()
            _current.Clear() : _lists.Clear() : _queries.Clear()
            For Each m In _app.ActFramework.Managers()
                Dim list = m.ListOf(m.Records, Nothing)
                _lists(m.RegionName) = list
                If list.Count > 0 Then _current(m.RegionName) = list(0)
            Next
        End Sub

        Friend Function CurrentOf(region As String) As MutableEntity
            Dim e As MutableEntity = Nothing
            _current.TryGetValue(region, e)
            Return e
        End Function

        Friend Function CurrentListOf(region As String) As MutableEntityList
            Dim l As MutableEntityList = Nothing
            _lists.TryGetValue(region, l)
            Return l
        End Function

        Friend Sub SetCurrent(region As String, e As MutableEntity)
            _current(region) = e
            _app.OnCurrentChanged(region)
        End Sub

        Friend Sub SetList(region As String, list As MutableEntityList, query As Act.Framework.Lookups.Lookup)
            _lists(region) = list
            _queries(region) = If(query, _app.ActFramework.Lookups.FromList(list))
            Dim cur = CurrentOf(region)
            If list IsNot Nothing AndAlso list.Count > 0 AndAlso (cur Is Nothing OrElse Not list.Contains(cur)) Then _current(region) = list(0) : _app.OnCurrentChanged(region)
            _app.OnListChanged(region)
        End Sub

        Private Function Query(region As String) As Act.Framework.Lookups.Lookup
            Dim q As Act.Framework.Lookups.Lookup = Nothing
            _queries.TryGetValue(region, q)
            Return q
        End Function

        Public Property CurrentContact As Act.Framework.Contacts.Contact
            Get
                Return DirectCast(CurrentOf("Contact"), Act.Framework.Contacts.Contact)
            End Get
            Set(value As Act.Framework.Contacts.Contact)
                SetCurrent("Contact", value)
            End Set
        End Property
        Public Property CurrentGroup As Act.Framework.Groups.Group
            Get
                Return DirectCast(CurrentOf("Group"), Act.Framework.Groups.Group)
            End Get
            Set(value As Act.Framework.Groups.Group)
                SetCurrent("Group", value)
            End Set
        End Property
        Public Property CurrentCompany As Act.Framework.Companies.Company
            Get
                Return DirectCast(CurrentOf("Company"), Act.Framework.Companies.Company)
            End Get
            Set(value As Act.Framework.Companies.Company)
                SetCurrent("Company", value)
            End Set
        End Property
        Public Property CurrentOpportunity As Act.Framework.Opportunities.Opportunity
            Get
                Return DirectCast(CurrentOf("Opportunity"), Act.Framework.Opportunities.Opportunity)
            End Get
            Set(value As Act.Framework.Opportunities.Opportunity)
                SetCurrent("Opportunity", value)
            End Set
        End Property

        Public Property CurrentContactList As Act.Framework.Contacts.ContactList
            Get
                Return DirectCast(CurrentListOf("Contact"), Act.Framework.Contacts.ContactList)
            End Get
            Set(value As Act.Framework.Contacts.ContactList)
                SetList("Contact", value, Nothing)
            End Set
        End Property
        Public Sub SetCurrentContactList(list As Act.Framework.Contacts.ContactList, Optional lookup As Act.Framework.Contacts.IContactSource = Nothing)
            SetList("Contact", list, TryCast(lookup, Act.Framework.Lookups.Lookup))
        End Sub
        Public Sub SetCurrentOpportunityList(list As Act.Framework.Opportunities.OpportunityList, Optional lookup As Act.Framework.Opportunities.IOpportunitySource = Nothing)
            SetList("Opportunity", list, TryCast(lookup, Act.Framework.Lookups.Lookup))
        End Sub
        Public Property CurrentGroupList As Act.Framework.Groups.GroupList
            Get
                Return DirectCast(CurrentListOf("Group"), Act.Framework.Groups.GroupList)
            End Get
            Set(value As Act.Framework.Groups.GroupList)
                SetList("Group", value, Nothing)
            End Set
        End Property
        Public Property CurrentCompanyList As Act.Framework.Companies.CompanyList
            Get
                Return DirectCast(CurrentListOf("Company"), Act.Framework.Companies.CompanyList)
            End Get
            Set(value As Act.Framework.Companies.CompanyList)
                SetList("Company", value, Nothing)
            End Set
        End Property
        Public Property CurrentOpportunities As Act.Framework.Opportunities.OpportunityList
            Get
                Return DirectCast(CurrentListOf("Opportunity"), Act.Framework.Opportunities.OpportunityList)
            End Get
            Set(value As Act.Framework.Opportunities.OpportunityList)
                SetList("Opportunity", value, Nothing)
            End Set
        End Property

        Public Property CurrentContactQuery As Act.Framework.Lookups.ContactLookup
            Get
                Return TryCast(Query("Contact"), Act.Framework.Lookups.ContactLookup)
            End Get
            Set(value As Act.Framework.Lookups.ContactLookup)
                _queries("Contact") = value
            End Set
        End Property
        Public Property CurrentGroupQuery As Act.Framework.Lookups.GroupLookup
            Get
                Return TryCast(Query("Group"), Act.Framework.Lookups.GroupLookup)
            End Get
            Set(value As Act.Framework.Lookups.GroupLookup)
                _queries("Group") = value
            End Set
        End Property
        Public Property CurrentCompanyQuery As Act.Framework.Lookups.CompanyLookup
            Get
                Return TryCast(Query("Company"), Act.Framework.Lookups.CompanyLookup)
            End Get
            Set(value As Act.Framework.Lookups.CompanyLookup)
                _queries("Company") = value
            End Set
        End Property
        Public Property CurrentOpportunityQuery As Act.Framework.Lookups.OpportunityLookup
            Get
                Return TryCast(Query("Opportunity"), Act.Framework.Lookups.OpportunityLookup)
            End Get
            Set(value As Act.Framework.Lookups.OpportunityLookup)
                _queries("Opportunity") = value
            End Set
        End Property

        ''' <summary>Loads a detail-view layout: raises LayoutLoading, shows its saved controls on the view, raises LayoutLoaded.</summary>
        Public Sub LoadLayout(info As Act.UI.LayoutDesigner.LayoutFileInfo)
            RaiseEvent LayoutLoading(info)
            Dim v = TryCast(_app.LoadedView(info.LayoutType.ToString()), EntityDetailViewBase)
            If v IsNot Nothing Then v.LoadLayoutControls()
            RaiseEvent LayoutLoaded(info)
        End Sub

        ''' <summary>Changes the layout unless a handler cancels: raises LayoutChanging/LayoutChanged.</summary>
        Public Function ChangeLayout(info As Act.UI.LayoutDesigner.LayoutFileInfo) As Boolean
            Dim cea As New System.ComponentModel.CancelEventArgs
            RaiseEvent LayoutChanging(info, cea)
            If cea.Cancel Then Return False
            RaiseEvent LayoutChanged(info)
            Return True
        End Function
    End Class

    ''' <summary>Shows a region's list view, detail view or a record.</summary>
    Public MustInherit Class UIEntityManager
        Protected ReadOnly App As ActApplication
        Private ReadOnly _region As String
        Friend Sub New(app As ActApplication, region As String)
            Me.App = app : _region = region
        End Sub
        Public Sub ShowListView()
            App.ChangeCurrentView(_region & "ListView")
        End Sub
        Public Sub ShowDetailView()
            App.ChangeCurrentView(_region & "DetailView")
        End Sub
        Protected Sub ShowRecord(e As MutableEntity)
            App.ShowRecord(_region, e)
        End Sub
    End Class

    Public Class UIContactManager
        Inherits UIEntityManager
        Friend Sub New(app As ActApplication)
            MyBase.New(app, "Contact")
        End Sub
        Public Sub ShowContact(c As Act.Framework.Contacts.Contact)
            ShowRecord(c)
        End Sub
    End Class
    Public Class UIGroupManager
        Inherits UIEntityManager
        Friend Sub New(app As ActApplication)
            MyBase.New(app, "Group")
        End Sub
        Public Sub ShowGroup(g As Act.Framework.Groups.Group)
            ShowRecord(g)
        End Sub
    End Class
    Public Class UICompanyManager
        Inherits UIEntityManager
        Friend Sub New(app As ActApplication)
            MyBase.New(app, "Company")
        End Sub
        Public Sub ShowCompany(c As Act.Framework.Companies.Company)
            ShowRecord(c)
        End Sub
    End Class
    Public Class UIOpportunityManager
        Inherits UIEntityManager
        Friend Sub New(app As ActApplication)
            MyBase.New(app, "Opportunity")
        End Sub
        Public Sub ShowOpportunity(o As Act.Framework.Opportunities.Opportunity)
            ShowRecord(o)
        End Sub
    End Class

    ''' <summary>Makes a list or lookup the current list of its region.</summary>
    Public Class UILookupManager
        Private ReadOnly _app As ActApplication
        Friend Sub New(app As ActApplication)
            _app = app
        End Sub
        Public Sub LookupContacts(list As Act.Framework.Contacts.ContactList)
            _app.ApplicationState.SetList("Contact", list, Nothing)
        End Sub
        Public Sub LookupContacts(lookup As Act.Framework.Lookups.ContactLookup, keepSort As Boolean)
            _app.ApplicationState.SetList("Contact", lookup.GetContacts(Nothing), lookup)
        End Sub
        Public Sub LookupContacts(sort As Act.Shared.Collections.SortCriteria(), list As Act.Framework.Contacts.ContactList)
            _app.ApplicationState.SetList("Contact", _app.ActFramework.Contacts.GetContactsByID(sort, list.Keys), Nothing)
        End Sub
        Public Sub LookupCompanies(lookup As Act.Framework.Lookups.CompanyLookup, keepSort As Boolean)
            _app.ApplicationState.SetList("Company", lookup.GetCompanies(Nothing), lookup)
        End Sub
        Public Sub LookupGroups(lookup As Act.Framework.Lookups.GroupLookup, keepSort As Boolean)
            _app.ApplicationState.SetList("Group", lookup.GetGroups(Nothing), lookup)
        End Sub
        Public Sub LookupGroups(list As Act.Framework.Groups.GroupList)
            _app.ApplicationState.SetList("Group", list, Nothing)
        End Sub
        Public Sub LookupCompanies(list As Act.Framework.Companies.CompanyList)
            _app.ApplicationState.SetList("Company", list, Nothing)
        End Sub
        ''' <summary>The tagged opportunities of the list become the current opportunity list.</summary>
        Public Sub LookupOpportunitiesSelected(sender As Object, list As Act.Framework.Opportunities.OpportunityList)
            _app.ApplicationState.SetList("Opportunity", _app.ActFramework.Opportunities.GetTaggedOpportunities(Nothing, list), Nothing)
        End Sub
    End Class

    ''' <summary>The layout designer's runtime part: tabs added to the current detail layout.</summary>
    Public Class UILayoutDesignerManager
        Private ReadOnly _app As ActApplication
        Friend Sub New(app As ActApplication)
            _app = app
        End Sub
        Public Sub AddTabToCurrentLayout(page As System.Windows.Forms.TabPage)
            Dim v = TryCast(_app.CurrentView, EntityDetailViewBase)
            If v Is Nothing Then Throw New InvalidOperationException("The current view has no layout.")
            Dim tabs = FindTabs(v)
            If Not tabs.TabPages.Contains(page) Then tabs.TabPages.Add(page)
        End Sub

        Private Shared Function FindTabs(c As System.Windows.Forms.Control) As Act.UI.TabPage.ActTabControl
            For Each child As System.Windows.Forms.Control In c.Controls
                Dim t = If(TryCast(child, Act.UI.TabPage.ActTabControl), FindTabs(child))
                If t IsNot Nothing Then Return t
            Next
            Return Nothing
        End Function
    End Class
End Namespace
