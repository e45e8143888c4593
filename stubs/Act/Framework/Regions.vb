' Stand-in for the CRM host's API: the contact, group, company and opportunity regions (records, fields, lists, managers).

Namespace Act.Framework.Contacts
    Partial Public Class Contact
        Inherits Act.Framework.MutableEntities.MutableEntity
    End Class

    Public Class ContactFieldDescriptor
        Inherits Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Public Sub New(name As String, displayName As String, type As Act.Framework.Database.FieldDataType, length As Integer, isReadOnly As Boolean, isPhone As Boolean)
            MyBase.New(name, displayName, type, length, isReadOnly, isPhone)
        End Sub
    End Class

    Public Class ContactList
        Inherits Act.Framework.MutableEntities.MutableEntityList
        Public Sub New()
        End Sub
        Friend Sub New(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria())
            MyBase.New(records, sort)
        End Sub
        Default Public Shadows ReadOnly Property Item(index As Integer) As Contact
            Get
                Return DirectCast(Items(index), Contact)
            End Get
        End Property
        Public Shadows Function GetEnumerator() As IEnumerator(Of Contact)
            Return Items.Cast(Of Contact)().GetEnumerator()
        End Function
    End Class

    Partial Public Class ContactManager
        Inherits Act.Framework.MutableEntities.MutableEntityManager
        Friend Overrides ReadOnly Property RegionName As String
            Get
                Return "Contact"
            End Get
        End Property
        Friend Overrides ReadOnly Property NameField As String
            Get
                Return "TBL_CONTACT.FULLNAME"
            End Get
        End Property
        Friend Overrides Function NewEntity() As Act.Framework.MutableEntities.MutableEntity
            Return New Contact
        End Function
        Friend Overrides Function NewList(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.MutableEntities.MutableEntityList
            Return New ContactList(records, sort)
        End Function

        Public Function GetContactFieldDescriptors() As ContactFieldDescriptor()
            Return Fields.Cast(Of ContactFieldDescriptor)().ToArray()
        End Function
        Public Function GetContactFieldDescriptor(name As String, Optional byNameOrDisplayName As Boolean = True) As ContactFieldDescriptor
            Return DirectCast(GetMutableEntityFieldDescriptor(name, byNameOrDisplayName), ContactFieldDescriptor)
        End Function
        Public Function GetContacts() As ContactList
            Return GetContacts(Nothing)
        End Function
        Public Function GetContacts(sort As Act.Shared.Collections.SortCriteria()) As ContactList
            Return New ContactList(Records, sort)
        End Function
        Public Function GetContactsByID(sort As Act.Shared.Collections.SortCriteria(), ids As Guid()) As ContactList
            Return New ContactList(ByIds(If(ids, New Guid() {})), sort)
        End Function
        ''' <summary>The tagged records of the given list.</summary>
        Public Function GetTaggedContacts(sort As Act.Shared.Collections.SortCriteria(), list As Act.Framework.MutableEntities.MutableEntityList) As ContactList
            Return New ContactList(list.Tagged(), sort)
        End Function
        Public Function CreateContact() As Contact
            Return DirectCast(CreateEntity(), Contact)
        End Function
    End Class
End Namespace
Namespace Act.Framework.Groups
    Partial Public Class Group
        Inherits Act.Framework.MutableEntities.MutableEntity
    End Class

    Public Class GroupFieldDescriptor
        Inherits Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Public Sub New(name As String, displayName As String, type As Act.Framework.Database.FieldDataType, length As Integer, isReadOnly As Boolean, isPhone As Boolean)
            MyBase.New(name, displayName, type, length, isReadOnly, isPhone)
        End Sub
    End Class

    Public Class GroupList
        Inherits Act.Framework.MutableEntities.MutableEntityList
        Public Sub New()
        End Sub
        Friend Sub New(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria())
            MyBase.New(records, sort)
        End Sub
        Default Public Shadows ReadOnly Property Item(index As Integer) As Group
            Get
                Return DirectCast(Items(index), Group)
            End Get
        End Property
        Public Shadows Function GetEnumerator() As IEnumerator(Of Group)
            Return Items.Cast(Of Group)().GetEnumerator()
        End Function
    End Class

    Partial Public Class GroupManager
        Inherits Act.Framework.MutableEntities.MutableEntityManager
        Friend Overrides ReadOnly Property RegionName As String
            Get
                Return "Group"
            End Get
        End Property
        Friend Overrides ReadOnly Property NameField As String
            Get
                Return "TBL_GROUP.NAME"
            End Get
        End Property
        Friend Overrides Function NewEntity() As Act.Framework.MutableEntities.MutableEntity
            Return New Group
        End Function
        Friend Overrides Function NewList(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.MutableEntities.MutableEntityList
            Return New GroupList(records, sort)
        End Function

        Public Function GetGroupFieldDescriptors() As GroupFieldDescriptor()
            Return Fields.Cast(Of GroupFieldDescriptor)().ToArray()
        End Function
        Public Function GetGroupFieldDescriptor(name As String, Optional byNameOrDisplayName As Boolean = True) As GroupFieldDescriptor
            Return DirectCast(GetMutableEntityFieldDescriptor(name, byNameOrDisplayName), GroupFieldDescriptor)
        End Function
        Public Function GetGroups() As GroupList
            Return GetGroups(Nothing)
        End Function
        Public Function GetGroups(sort As Act.Shared.Collections.SortCriteria()) As GroupList
            Return New GroupList(Records, sort)
        End Function
        Public Function GetGroupsByID(sort As Act.Shared.Collections.SortCriteria(), ids As Guid()) As GroupList
            Return New GroupList(ByIds(If(ids, New Guid() {})), sort)
        End Function
        ''' <summary>The tagged records of the given list.</summary>
        Public Function GetTaggedGroups(sort As Act.Shared.Collections.SortCriteria(), list As Act.Framework.MutableEntities.MutableEntityList) As GroupList
            Return New GroupList(list.Tagged(), sort)
        End Function
        Public Function CreateGroup() As Group
            Return DirectCast(CreateEntity(), Group)
        End Function
    End Class
End Namespace
Namespace Act.Framework.Companies
    Partial Public Class Company
        Inherits Act.Framework.MutableEntities.MutableEntity
    End Class

    Public Class CompanyFieldDescriptor
        Inherits Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Public Sub New(name As String, displayName As String, type As Act.Framework.Database.FieldDataType, length As Integer, isReadOnly As Boolean, isPhone As Boolean)
            MyBase.New(name, displayName, type, length, isReadOnly, isPhone)
        End Sub
    End Class

    Public Class CompanyList
        Inherits Act.Framework.MutableEntities.MutableEntityList
        Public Sub New()
        End Sub
        Friend Sub New(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria())
            MyBase.New(records, sort)
        End Sub
        Default Public Shadows ReadOnly Property Item(index As Integer) As Company
            Get
                Return DirectCast(Items(index), Company)
            End Get
        End Property
        Public Shadows Function GetEnumerator() As IEnumerator(Of Company)
            Return Items.Cast(Of Company)().GetEnumerator()
        End Function
    End Class

    Partial Public Class CompanyManager
        Inherits Act.Framework.MutableEntities.MutableEntityManager
        Friend Overrides ReadOnly Property RegionName As String
            Get
                Return "Company"
            End Get
        End Property
        Friend Overrides ReadOnly Property NameField As String
            Get
                Return "TBL_COMPANY.NAME"
            End Get
        End Property
        Friend Overrides Function NewEntity() As Act.Framework.MutableEntities.MutableEntity
            Return New Company
        End Function
        Friend Overrides Function NewList(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.MutableEntities.MutableEntityList
            Return New CompanyList(records, sort)
        End Function

        Public Function GetCompanyFieldDescriptors() As CompanyFieldDescriptor()
            Return Fields.Cast(Of CompanyFieldDescriptor)().ToArray()
        End Function
        Public Function GetCompanyFieldDescriptor(name As String, Optional byNameOrDisplayName As Boolean = True) As CompanyFieldDescriptor
            Return DirectCast(GetMutableEntityFieldDescriptor(name, byNameOrDisplayName), CompanyFieldDescriptor)
        End Function
        Public Function GetCompanies() As CompanyList
            Return GetCompanies(Nothing)
        End Function
        Public Function GetCompanies(sort As Act.Shared.Collections.SortCriteria()) As CompanyList
            Return New CompanyList(Records, sort)
        End Function
        Public Function GetCompaniesByID(sort As Act.Shared.Collections.SortCriteria(), ids As Guid()) As CompanyList
            Return New CompanyList(ByIds(If(ids, New Guid() {})), sort)
        End Function
        ''' <summary>The tagged records of the given list.</summary>
        Public Function GetTaggedCompanies(sort As Act.Shared.Collections.SortCriteria(), list As Act.Framework.MutableEntities.MutableEntityList) As CompanyList
            Return New CompanyList(list.Tagged(), sort)
        End Function
        Public Function CreateCompany() As Company
            Return DirectCast(CreateEntity(), Company)
        End Function
    End Class
End Namespace
Namespace Act.Framework.Opportunities
    Partial Public Class Opportunity
        Inherits Act.Framework.MutableEntities.MutableEntity
    End Class

    Public Class OpportunityFieldDescriptor
        Inherits Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Public Sub New(name As String, displayName As String, type As Act.Framework.Database.FieldDataType, length As Integer, isReadOnly As Boolean, isPhone As Boolean)
            MyBase.New(name, displayName, type, length, isReadOnly, isPhone)
        End Sub
    End Class

    Public Class OpportunityList
        Inherits Act.Framework.MutableEntities.MutableEntityList
        Public Sub New()
        End Sub
        Friend Sub New(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria())
            MyBase.New(records, sort)
        End Sub
        Default Public Shadows ReadOnly Property Item(index As Integer) As Opportunity
            Get
                Return DirectCast(Items(index), Opportunity)
            End Get
        End Property
        Public Shadows Function GetEnumerator() As IEnumerator(Of Opportunity)
            Return Items.Cast(Of Opportunity)().GetEnumerator()
        End Function
    End Class

    Partial Public Class OpportunityManager
        Inherits Act.Framework.MutableEntities.MutableEntityManager
        Friend Overrides ReadOnly Property RegionName As String
            Get
                Return "Opportunity"
            End Get
        End Property
        Friend Overrides ReadOnly Property NameField As String
            Get
                Return "TBL_OPPORTUNITY.NAME"
            End Get
        End Property
        Friend Overrides Function NewEntity() As Act.Framework.MutableEntities.MutableEntity
            Return New Opportunity
        End Function
        Friend Overrides Function NewList(records As IEnumerable(Of Act.Framework.MutableEntities.MutableEntity), sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.MutableEntities.MutableEntityList
            Return New OpportunityList(records, sort)
        End Function

        Public Function GetOpportunityFieldDescriptors() As OpportunityFieldDescriptor()
            Return Fields.Cast(Of OpportunityFieldDescriptor)().ToArray()
        End Function
        Public Function GetOpportunityFieldDescriptor(name As String, Optional byNameOrDisplayName As Boolean = True) As OpportunityFieldDescriptor
            Return DirectCast(GetMutableEntityFieldDescriptor(name, byNameOrDisplayName), OpportunityFieldDescriptor)
        End Function
        Public Function GetOpportunities() As OpportunityList
            Return GetOpportunities(Nothing)
        End Function
        Public Function GetOpportunities(sort As Act.Shared.Collections.SortCriteria()) As OpportunityList
            Return New OpportunityList(Records, sort)
        End Function
        Public Function GetOpportunitiesByID(sort As Act.Shared.Collections.SortCriteria(), ids As Guid()) As OpportunityList
            Return New OpportunityList(ByIds(If(ids, New Guid() {})), sort)
        End Function
        ''' <summary>The tagged records of the given list.</summary>
        Public Function GetTaggedOpportunities(sort As Act.Shared.Collections.SortCriteria(), list As Act.Framework.MutableEntities.MutableEntityList) As OpportunityList
            Return New OpportunityList(list.Tagged(), sort)
        End Function
        Public Function CreateOpportunity() As Opportunity
            Return DirectCast(CreateEntity(), Opportunity)
        End Function
    End Class
End Namespace
