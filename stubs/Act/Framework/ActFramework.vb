' Stand-in for the CRM host's API (Act.Framework): the framework object with the regions, lookups,
' user preferences, users and roles, history, notes and picklists, over the sample database.

Imports Act.Framework.MutableEntities

Namespace Act.Framework

    Partial Public Class ActFramework
        Private ReadOnly _contacts As New Contacts.ContactManager
        Private ReadOnly _groups As New Groups.GroupManager
        Private ReadOnly _companies As New Companies.CompanyManager
        Private ReadOnly _opportunities As New Opportunities.OpportunityManager
        Private ReadOnly _lookups As Lookups.FrameworkLookupManager
        Private ReadOnly _preferences As Preferences.PreferenceManager
        Private ReadOnly _roles As New Users.RoleManager
        Private ReadOnly _activities As Activities.ActivityManager
        Private ReadOnly _histories As History.HistoryManager
        Private ReadOnly _notes As Notes.NoteManager
        Private ReadOnly _picklists As PickLists.PickListManager
        Private _user As Users.User
        Friend ReadOnly Store As SampleStore
        Friend ReadOnly Users As New List(Of Users.User)

        ' The sample database shipped beside Act.dll (copy it before writing to it).
        Public Shared ReadOnly Property SampleDatabasePath As String
            Get
                Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ActFramework).Assembly.Location), "SampleDatabase.xml")
            End Get
        End Property

        Public Event AfterLogon As EventHandler
        Public Event AfterLogoff As EventHandler

        Public Sub New()
            For Each m As MutableEntityManager In New MutableEntityManager() {_contacts, _groups, _companies, _opportunities}
                m.Framework = Me
            Next
            Store = New SampleStore(Me)
            _lookups = New Lookups.FrameworkLookupManager(Me)
            _preferences = New Preferences.PreferenceManager(Me)
            _activities = New Activities.ActivityManager(Me)
            _histories = New History.HistoryManager(Me)
            _notes = New Notes.NoteManager(Me)
            _picklists = New PickLists.PickListManager(Me)
        End Sub

        ''' <summary>Opens the sample database file and logs the user on (password as stored, empty allowed when empty).</summary>
        Public Sub LogOn(databaseFile As String, userName As String, password As String)
            ' Where the host's LogOn opens the database that a .pad file points to on its database
            ' server, this stub loads the given XML file into memory and compares the password
            ' with the stored one in plain text. A missing user or a wrong password first empties
            ' the store and then throws, so a failed logon leaves no data loaded.
            Store.Load(databaseFile)
            Dim u = Users.FirstOrDefault(Function(x) String.Equals(x.Name, userName, StringComparison.OrdinalIgnoreCase))
            If u Is Nothing OrElse u.Password <> If(password, "") Then
                Store.Clear()
                Throw New UnauthorizedAccessException("Invalid user name or password.")
            End If
            _user = u
            SqlTables.Publish(Me)
            RaiseEvent AfterLogon(Me, EventArgs.Empty)
        End Sub

        Public Sub LogOff()
            If _user Is Nothing Then Return
            Store.Save()
            _user = Nothing
            Store.Clear()
            RaiseEvent AfterLogoff(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property IsLoggedOn As Boolean
            Get
                Return _user IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property CurrentUser As Users.User
            Get
                Return _user
            End Get
        End Property

        Public ReadOnly Property DatabaseName As String
            Get
                Return Store.DatabaseName
            End Get
        End Property

        Public ReadOnly Property CurrentHost As String
            Get
                Return Store.Server
            End Get
        End Property

        Public ReadOnly Property DatabaseFile As String
            Get
                Return Store.FileName
            End Get
        End Property

        Public ReadOnly Property Contacts As Contacts.ContactManager
            Get
                Return _contacts
            End Get
        End Property
        Public ReadOnly Property Groups As Groups.GroupManager
            Get
                Return _groups
            End Get
        End Property
        Public ReadOnly Property Companies As Companies.CompanyManager
            Get
                Return _companies
            End Get
        End Property
        Public ReadOnly Property Opportunities As Opportunities.OpportunityManager
            Get
                Return _opportunities
            End Get
        End Property
        Public ReadOnly Property Lookups As Lookups.FrameworkLookupManager
            Get
                Return _lookups
            End Get
        End Property
        Public ReadOnly Property Preferences As Preferences.PreferenceManager
            Get
                Return _preferences
            End Get
        End Property
        Public ReadOnly Property Roles As Users.RoleManager
            Get
                Return _roles
            End Get
        End Property
        Public ReadOnly Property Activities As Activities.ActivityManager
            Get
                Return _activities
            End Get
        End Property
        Public ReadOnly Property Histories As History.HistoryManager
            Get
                Return _histories
            End Get
        End Property
        Public ReadOnly Property Notes As Notes.NoteManager
            Get
                Return _notes
            End Get
        End Property
        Public ReadOnly Property PickLists As PickLists.PickListManager
            Get
                Return _picklists
            End Get
        End Property

        Friend Function Managers() As MutableEntityManager()
            Return New MutableEntityManager() {_contacts, _groups, _companies, _opportunities}
        End Function

        Friend Function FindEntity(id As Guid) As MutableEntity
            For Each m In Managers()
                Dim e = m.ById(id)
                If e IsNot Nothing Then Return e
            Next
            Return Nothing
        End Function

        ''' <summary>Links two records (contact-company, contact-group, opportunity-contact, ...).</summary>
        Public Sub Link(a As MutableEntity, b As MutableEntity)
            Store.AddLink(a.ID, b.ID)
            Store.Save()
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Users
    Public Class Role
        Private ReadOnly _name As String
        Friend ReadOnly Level As Integer
        Friend Sub New(name As String, level As Integer)
            _name = name : Level = level
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property RoleID As Integer
            Get
                Return Level
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _name
        End Function
        Public Shared Operator =(a As Role, b As Role) As Boolean
            Return Object.ReferenceEquals(a, b) OrElse (a IsNot Nothing AndAlso b IsNot Nothing AndAlso a.Level = b.Level)
        End Operator
        Public Shared Operator <>(a As Role, b As Role) As Boolean
            Return Not a = b
        End Operator
    End Class

    ''' <summary>The host's fixed roles, from the least to the most rights.</summary>
    Public Class RoleManager
        Public ReadOnly Role_Browse As New Role("Browse", 0)
        Public ReadOnly Role_Restricted As New Role("Restricted", 1)
        Public ReadOnly Role_Standard As New Role("Standard", 2)
        Public ReadOnly Role_Manager As New Role("Manager", 3)
        Public ReadOnly Role_Administrator As New Role("Administrator", 4)

        Public Function All() As Role()
            Return New Role() {Role_Browse, Role_Restricted, Role_Standard, Role_Manager, Role_Administrator}
        End Function

        Public Function GetRole(name As String) As Role
            Return All().FirstOrDefault(Function(r) String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class User
        Private ReadOnly _id As Guid
        Private ReadOnly _name As String
        Private ReadOnly _role As Role
        Friend ReadOnly Password As String
        Friend Sub New(id As Guid, name As String, role As Role, password As String)
            _id = id : _name = name : _role = role : Me.Password = password
        End Sub
        Public ReadOnly Property ID As Guid
            Get
                Return _id
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property DisplayName As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property Role As Role
            Get
                Return _role
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class
End Namespace
