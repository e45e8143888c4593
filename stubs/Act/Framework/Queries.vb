' Stand-in for the CRM host's API (Act.Framework): queries over linked records (contacts of groups
' and companies, opportunities of contacts, ...), the database field list and record types.

Imports Act.Framework.MutableEntities

Namespace Act.Framework
    Public Enum RecordType
        Contact
        Group
        Company
        Opportunity
    End Enum

    ''' <summary>The database field lists per record type.</summary>
    Public Class FieldManager
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        Public Function GetFields(type As RecordType) As Database.FieldDescriptorCollection
            Return New Database.FieldDescriptorCollection(_fw.Managers()(CInt(type)).Fields)
        End Function
    End Class

    Partial Public Class ActFramework
        Public ReadOnly Property Fields As FieldManager
            Get
                Return New FieldManager(Me)
            End Get
        End Property
    End Class

    Partial Public Class AttachedItem
        Public Function GetContacts(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Contacts.ContactList
            Return Fw.Contacts.GetContactsByID(sort, Owners.ToArray())
        End Function
        Public Function GetGroups(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Groups.GroupList
            Return Fw.Groups.GetGroupsByID(sort, Owners.ToArray())
        End Function
        Public Function GetCompanies(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Companies.CompanyList
            Return Fw.Companies.GetCompaniesByID(sort, Owners.ToArray())
        End Function
        Public Function GetOpportunities(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Opportunities.OpportunityList
            Return Fw.Opportunities.GetOpportunitiesByID(sort, Owners.ToArray())
        End Function
    End Class
End Namespace

Namespace Act.Framework.Database
    ''' <summary>A column of the database's field list.</summary>
    Public Class FieldDescriptor
        Private ReadOnly _field As MutableEntityFieldDescriptor
        Friend Sub New(field As MutableEntityFieldDescriptor)
            _field = field
        End Sub
        Public ReadOnly Property ColumnName As String
            Get
                Return _field.ColumnName
            End Get
        End Property
        Public Function GetLength() As Integer
            Return _field.Length
        End Function
    End Class

    Public Class FieldDescriptorCollection
        Private ReadOnly _fields As List(Of MutableEntityFieldDescriptor)
        Friend Sub New(fields As List(Of MutableEntityFieldDescriptor))
            _fields = fields
        End Sub
        Public Function FindByColumnName(column As String) As FieldDescriptor
            Dim f = _fields.FirstOrDefault(Function(x) String.Equals(x.ColumnName, column, StringComparison.OrdinalIgnoreCase))
            Return If(f Is Nothing, Nothing, New FieldDescriptor(f))
        End Function
    End Class
End Namespace

Namespace Act.Framework.MetaData
    Partial Public Class Column
        Public Enum ColumnTypeNum
            Physical = 0
            Calculated = 1
        End Enum
        ''' <summary>All the stand-in's columns are physical table columns.</summary>
        Public ReadOnly Property ColumnType As ColumnTypeNum
            Get
                Return ColumnTypeNum.Physical
            End Get
        End Property
    End Class
End Namespace

Namespace Act.Framework.MutableEntities
    Partial Public Class MutableEntityList
        Public Function GetMutableEntity(index As Integer) As MutableEntity
            Return Items(index)
        End Function
        Public Function GetEntity(index As Integer) As MutableEntity
            Return Items(index)
        End Function
    End Class

    Partial Public Class MutableEntityManager
        ''' <summary>The records of this region linked to any record of the list.</summary>
        Friend Function LinkedToAny(list As MutableEntityList) As IEnumerable(Of MutableEntity)
            If list Is Nothing Then Return New List(Of MutableEntity)
            Return list.Items.SelectMany(Function(o) Linked(o)).Distinct().ToList()
        End Function
    End Class
End Namespace

Namespace Act.Framework.Contacts
    Partial Public Class ContactManager
        Public Function GetContactsFromGroups(groups As Act.Framework.Groups.GroupList, sort As Act.Shared.Collections.SortCriteria()) As ContactList
            Return New ContactList(LinkedToAny(groups), sort)
        End Function
        Public Function GetContactsFromCompanies(companies As Act.Framework.Companies.CompanyList, sort As Act.Shared.Collections.SortCriteria()) As ContactList
            Return New ContactList(LinkedToAny(companies), sort)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Groups
    Partial Public Class Group
        Public ReadOnly Property Name As String
            Get
                Return Text("TBL_GROUP.NAME")
            End Get
        End Property
        Public Function GetContacts(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Act.Framework.Contacts.ContactList
            Return New Act.Framework.Contacts.ContactList(Manager.Framework.Contacts.Linked(Me), sort)
        End Function
    End Class

    Partial Public Class GroupManager
        Public Function GetGroupsByStaticContact(contact As Act.Framework.Contacts.Contact, sort As Act.Shared.Collections.SortCriteria()) As GroupList
            Return New GroupList(Linked(contact), sort)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Companies
    Partial Public Class Company
        Public ReadOnly Property Name As String
            Get
                Return Text("TBL_COMPANY.NAME")
            End Get
        End Property
        Public Function GetContacts(Optional sort As Act.Shared.Collections.SortCriteria() = Nothing) As Act.Framework.Contacts.ContactList
            Return New Act.Framework.Contacts.ContactList(Manager.Framework.Contacts.Linked(Me), sort)
        End Function
    End Class

    Partial Public Class CompanyManager
        Public Function GetCompaniesByStaticContact(contact As Act.Framework.Contacts.Contact, sort As Act.Shared.Collections.SortCriteria()) As CompanyList
            Return New CompanyList(Linked(contact), sort)
        End Function
        Public Function GetCompaniesByID(sort As Act.Shared.Collections.SortCriteria(), id As Guid) As CompanyList
            Return GetCompaniesByID(sort, New Guid() {id})
        End Function
        ''' <summary>The companies linked to any contact of the list.</summary>
        Public Function GetLinkedCompanies(contacts As Act.Framework.Contacts.ContactList) As CompanyList
            Return New CompanyList(LinkedToAny(contacts), Nothing)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Opportunities
    Partial Public Class OpportunityManager
        Public Function GetOpportunitiesByContact(contactID As Guid, sort As Act.Shared.Collections.SortCriteria(), filter As Object) As OpportunityList
            Return New OpportunityList(ByIds(Framework.Store.LinksOf(contactID)), sort)
        End Function
        Public Function GetOpportunitiesByContacts(contacts As Act.Framework.Contacts.ContactList) As OpportunityList
            Return New OpportunityList(LinkedToAny(contacts), Nothing)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Activities
    Partial Public Class ActivityContact
        Public ReadOnly Property Key As Guid
            Get
                Return ContactID
            End Get
        End Property
    End Class
End Namespace
