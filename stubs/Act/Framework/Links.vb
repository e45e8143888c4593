' Stand-in for the CRM host's API (Act.Framework): links between records (contact-company, group
' members, opportunity contacts, ...), phone numbers, teams, record sources and entity kinds.

Imports Act.Framework.MutableEntities

Namespace Act.Framework
    Public Enum FrameworkEntityType
        Contact = 0
        Group = 1
        Company = 2
        Opportunity = 3
        Recordhistory = 6
        Note = 5
        Activity = 4
    End Enum

    ''' <summary>The workgroup folder of the database (supplemental files).</summary>
    Public Class SupplementalFileManager
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        Public ReadOnly Property Workgroup As Workgroup
            Get
                Return New Workgroup(IO.Path.Combine(IO.Path.GetDirectoryName(_fw.DatabaseFile), "Workgroup"))
            End Get
        End Property
    End Class

    Public Class Workgroup
        Private ReadOnly _path As String
        Friend Sub New(path As String)
            _path = path
            IO.Directory.CreateDirectory(path)
        End Sub
        Public ReadOnly Property Path As String
            Get
                Return _path
            End Get
        End Property
    End Class

    Partial Public Class ActFramework
        Private _phones As Phones.PhoneManager
        Private _teams As Teams.TeamManager

        Public ReadOnly Property CurrentDatabase As String
            Get
                Return Store.DatabaseName
            End Get
        End Property
        Public ReadOnly Property SupplementalFileManager As SupplementalFileManager
            Get
                Return New SupplementalFileManager(Me)
            End Get
        End Property
        Public ReadOnly Property PhoneManager As Phones.PhoneManager
            Get
                If _phones Is Nothing Then _phones = New Phones.PhoneManager(Me)
                Return _phones
            End Get
        End Property
        Public ReadOnly Property Teams As Teams.TeamManager
            Get
                If _teams Is Nothing Then _teams = New Teams.TeamManager(Me)
                Return _teams
            End Get
        End Property

        ''' <summary>The linked records of a region (ids of that region's records linked to owner).</summary>
        Friend Function LinkedIDs(owner As Guid, m As MutableEntityManager) As Guid()
            Return Store.LinksOf(owner).Where(Function(id) m.ById(id) IsNot Nothing).ToArray()
        End Function

        ''' <summary>Adds and removes links of owner to records of a region and writes the database.</summary>
        Friend Sub UpdateLinks(owner As Guid, add As Guid(), remove As Guid())
            If remove IsNot Nothing Then
                For Each id In remove
                    Store.RemoveLink(owner, id)
                Next
            End If
            If add IsNot Nothing Then
                For Each id In add
                    Store.AddLink(owner, id)
                Next
            End If
            Store.Save()
        End Sub
    End Class

    Partial Public Class AttachedItem
        Public Sub SetCompanies(list As Companies.CompanyList)
            CompanyList = list
        End Sub
        Public Sub SetGroups(list As Groups.GroupList)
            GroupList = list
        End Sub
        Public Sub SetOpportunities(list As Opportunities.OpportunityList)
            OpportunityList = list
        End Sub
        Private Sub UpdateIds(add As Guid(), remove As Guid())
            If remove IsNot Nothing Then Owners.RemoveAll(Function(id) remove.Contains(id))
            If add IsNot Nothing Then Owners.AddRange(add.Where(Function(id) Not Owners.Contains(id)))
            Update()
        End Sub
        Public Sub UpdateContacts(add As Guid(), remove As Guid())
            UpdateIds(add, remove)
        End Sub
        Public Sub UpdateGroups(add As Guid(), remove As Guid())
            UpdateIds(add, remove)
        End Sub
        Public Sub UpdateCompanies(add As Guid(), remove As Guid())
            UpdateIds(add, remove)
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Contacts
    Public Interface IContactSource
    End Interface

    Partial Public Class Contact
        ''' <summary>The company the contact is linked to (the first one), or Guid.Empty.</summary>
        Public ReadOnly Property CompanyID As Guid
            Get
                Dim ids = Manager.Framework.LinkedIDs(ID, Manager.Framework.Companies)
                Return If(ids.Length = 0, Guid.Empty, ids(0))
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return Text("TBL_CONTACT.FULLNAME")
            End Get
        End Property
    End Class
End Namespace

Namespace Act.Framework.Groups
    Public Interface IGroupSource
    End Interface
End Namespace

Namespace Act.Framework.Companies
    Public Interface ICompanySource
    End Interface
End Namespace

Namespace Act.Framework.Opportunities
    Public Interface IOpportunitySource
    End Interface

    Partial Public Class Opportunity
        Public ReadOnly Property Name As String
            Get
                Return Text("TBL_OPPORTUNITY.NAME")
            End Get
        End Property
        Private Function Fw() As ActFramework
            Return Manager.Framework
        End Function
        Public Function GetContacts(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Contacts.ContactList
            Return Fw.Contacts.GetContactsByID(sort, Fw.LinkedIDs(ID, Fw.Contacts))
        End Function
        Public Function GetGroups(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Groups.GroupList
            Return Fw.Groups.GetGroupsByID(sort, Fw.LinkedIDs(ID, Fw.Groups))
        End Function
        Public Function GetCompanies(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Companies.CompanyList
            Return Fw.Companies.GetCompaniesByID(sort, Fw.LinkedIDs(ID, Fw.Companies))
        End Function
        Public Sub UpdateContacts(add As Guid(), remove As Guid())
            Fw.UpdateLinks(ID, add, remove)
        End Sub
        Public Sub UpdateGroups(add As Guid(), remove As Guid())
            Fw.UpdateLinks(ID, add, remove)
        End Sub
        Public Sub UpdateCompanies(add As Guid(), remove As Guid())
            Fw.UpdateLinks(ID, add, remove)
        End Sub
    End Class
End Namespace

Namespace Act.Framework.Lookups
    Partial Public Class ContactLookup
        Implements Act.Framework.Contacts.IContactSource
    End Class
    Partial Public Class GroupLookup
        Implements Act.Framework.Groups.IGroupSource
    End Class
    Partial Public Class CompanyLookup
        Implements Act.Framework.Companies.ICompanySource
    End Class
    Partial Public Class OpportunityLookup
        Implements Act.Framework.Opportunities.IOpportunitySource
    End Class

    Partial Public Class FrameworkLookupManager
        ''' <summary>Records whose field compares to the value by the operator (a one-criterion lookup).</summary>
        Private Function One(field As MutableEntityFieldDescriptor, op As OperatorEnum, value As String) As Criteria()
            Return {New Criteria(LogicalOperator.None, 0, 0, New CriteriaColumn(field), op, value)}
        End Function
        Public Function LookupContactsReplace(value As String, op As OperatorEnum, field As MutableEntityFieldDescriptor, includePrivate As Boolean, includeUsers As Boolean) As ContactLookup
            Return LookupContactsReplace(One(field, op, value), includePrivate, includeUsers)
        End Function
        Public Function LookupGroupsReplace(value As String, op As OperatorEnum, field As MutableEntityFieldDescriptor) As GroupLookup
            Return LookupGroupsReplace(One(field, op, value))
        End Function
        Public Function LookupCompaniesReplace(value As String, op As OperatorEnum, field As MutableEntityFieldDescriptor) As CompanyLookup
            Return LookupCompaniesReplace(One(field, op, value))
        End Function
        Public Function LookupOpportunitiesReplace(value As String, op As OperatorEnum, field As MutableEntityFieldDescriptor) As OpportunityLookup
            Return LookupOpportunitiesReplace(One(field, op, value))
        End Function
        ''' <summary>A lookup of exactly the records of the list.</summary>
        Public Function LookupContacts(list As Act.Framework.Contacts.ContactList) As ContactLookup
            Return DirectCast(FromList(list), ContactLookup)
        End Function
        Public Function LookupGroups(list As Act.Framework.Groups.GroupList) As GroupLookup
            Return DirectCast(FromList(list), GroupLookup)
        End Function
        Public Function LookupCompanies(list As Act.Framework.Companies.CompanyList) As CompanyLookup
            Return DirectCast(FromList(list), CompanyLookup)
        End Function
        Public Function LookupOpportunities(list As Act.Framework.Opportunities.OpportunityList) As OpportunityLookup
            Return DirectCast(FromList(list), OpportunityLookup)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Phones
    ''' <summary>A phone number: the text shown and its digits only (raw).</summary>
    Public Class PhoneNumber
        Public Property FormattedNumber As String
        Public Property RawNumber As String
        Public Overrides Function ToString() As String
            Return FormattedNumber
        End Function
    End Class

    ''' <summary>A phone field read and written as a PhoneNumber; the raw number is kept beside the field value.</summary>
    Public Class PhoneNumberFieldDescriptor
        Private ReadOnly _field As MutableEntityFieldDescriptor
        Friend Sub New(field As MutableEntityFieldDescriptor)
            _field = field
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _field.Name
            End Get
        End Property
        Public Function GetValue(entity As MutableEntity) As PhoneNumber
            Dim raw As Object = Nothing
            entity.Values.TryGetValue(_field.Name & ":raw", raw)
            Dim formatted = CStr(_field.GetValue(entity))
            Return New PhoneNumber With {.FormattedNumber = formatted, .RawNumber = If(raw Is Nothing, New String(formatted.Where(Function(c) Char.IsDigit(c)).ToArray()), CStr(raw))}
        End Function
        Public Sub SetValue(entity As MutableEntity, value As PhoneNumber)
            _field.SetValue(entity, value.FormattedNumber)
            entity.Values(_field.Name & ":raw") = value.RawNumber
        End Sub
    End Class

    Public Class PhoneManager
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        ''' <summary>The phone field of that name in any region, or Nothing.</summary>
        Public Function GetPhoneNumberFieldDescriptor(name As String) As PhoneNumberFieldDescriptor
            For Each m In _fw.Managers()
                Dim d = m.GetPhoneNumberFieldDescriptor(name)
                If d IsNot Nothing Then Return New PhoneNumberFieldDescriptor(d)
            Next
            Return Nothing
        End Function
    End Class
End Namespace

Namespace Act.Framework.Teams
    Public Class Team
        Public Property Name As String
        Friend Members As New List(Of Guid)
    End Class

    ''' <summary>The database's teams of users.</summary>
    Public Class TeamManager
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        Public Function GetUsersTeams(user As Act.Framework.Users.User) As Team()
            Return _fw.Store.Teams.Where(Function(t) user IsNot Nothing AndAlso t.Members.Contains(user.ID)).ToArray()
        End Function
    End Class
End Namespace

Namespace Act.Framework.Licences
    ''' <summary>The host's licence state: the stand-in has no licence server (not registered).</summary>
    Public Class LicenceInfo
        Public ReadOnly Property IsRegistered As Boolean
            Get
                ' IsRegistered is always False in this stub, whereas Act's LicenceInfo reports
                ' whether the installed host is registered.
                Return False
            End Get
        End Property
    End Class
End Namespace
