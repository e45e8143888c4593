' Stand-in for the CRM host's API (Act.Framework): lookups, user preferences, history, notes,
' activities and picklists, working on the in-memory sample database.

Imports Act.Framework.MutableEntities

Namespace Act.Framework.MetaData
    ''' <summary>A column of the host's SQL schema.</summary>
    Partial Public Class Column
        ''' <summary>
        ''' Lookups are evaluated in memory over the records of one region. Each criterion becomes a
        ''' true or false token, and the tokens are parsed with their parentheses, And binding
        ''' before Or. Replace keeps only the matches, Append adds them to the current lookup, and
        ''' Narrow keeps the current keys that also match. Preferences are read and written in the
        ''' store's PrefValues, keyed by user ID or "*" plus the path, and a user's own value comes
        ''' before the global one. Every preference or picklist change writes the whole database
        ''' file.
        ''' </summary>
        Private ReadOnly _name As String
        Private ReadOnly _table As String
        Public Sub New(table As String, name As String)
            _table = table : _name = name
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property TableName As String
            Get
                Return _table
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class
End Namespace

Namespace Act.Framework.Lookups
    Public Enum OperatorEnum
        Equals = 0
        Equal = 0
        NotEqual = 1
        strContain = 2
        Contains = 2
        BeginsWith = 3
        LikeStart = 3
        EndsWith = 4
        IsEmpty = 5
        IsNotEmpty = 6
        LessThan = 7
        GreaterThan = 8
    End Enum

    ''' <summary>Joins a criterion to the next one; None counts as And.</summary>
    Public Enum LogicalOperator
        None = 0
        [And] = 1
        AndOperator = 1
        [Or] = 2
        OrOperator = 2
    End Enum

    Public Class CriteriaColumn
        Private ReadOnly _field As MutableEntityFieldDescriptor
        Friend Sub New(field As MutableEntityFieldDescriptor)
            _field = field
        End Sub
        Public ReadOnly Property Field As MutableEntityFieldDescriptor
            Get
                Return _field
            End Get
        End Property
        Public ReadOnly Property Column As Act.Framework.MetaData.Column
            Get
                Return New Act.Framework.MetaData.Column(_field.TableName, _field.ColumnName)
            End Get
        End Property
        Public ReadOnly Property DisplayName As String
            Get
                Return _field.DisplayName
            End Get
        End Property
    End Class

    ''' <summary>One condition of a lookup: field, operator and value, with parentheses and the operator joining it to the next.</summary>
    Public Class Criteria
        Public ReadOnly LogicalOperator As LogicalOperator
        Public ReadOnly LeftParenthesis As Integer
        Public ReadOnly RightParenthesis As Integer
        Public ReadOnly CriteriaColumn As CriteriaColumn
        Public ReadOnly [Operator] As OperatorEnum
        Public ReadOnly Value As Object

        Public Sub New(logicalOperator As LogicalOperator, leftParenthesis As Integer, rightParenthesis As Integer, column As CriteriaColumn, op As OperatorEnum, value As Object)
            Me.LogicalOperator = logicalOperator : Me.LeftParenthesis = leftParenthesis : Me.RightParenthesis = rightParenthesis
            CriteriaColumn = column : [Operator] = op : Me.Value = value
        End Sub

        Friend Function Matches(e As MutableEntity) As Boolean
            Dim v = CriteriaColumn.Field.GetValue(e)
            Dim s = If(v Is Nothing, "", v.ToString())
            Dim w = If(Value Is Nothing, "", Value.ToString())
            Dim c = StringComparison.CurrentCultureIgnoreCase
            Select Case [Operator]
                Case OperatorEnum.Equals : Return String.Equals(s, w, c)
                Case OperatorEnum.NotEqual : Return Not String.Equals(s, w, c)
                Case OperatorEnum.Contains : Return s.IndexOf(w, c) >= 0
                Case OperatorEnum.BeginsWith : Return s.StartsWith(w, c)
                Case OperatorEnum.EndsWith : Return s.EndsWith(w, c)
                Case OperatorEnum.IsEmpty : Return s.Trim() = ""
                Case OperatorEnum.IsNotEmpty : Return s.Trim() <> ""
                Case OperatorEnum.LessThan : Return Compare(v, Value) < 0
                Case Else : Return Compare(v, Value) > 0
            End Select
        End Function

        Private Shared Function Compare(a As Object, b As Object) As Integer
            If IsNumeric(a) AndAlso IsNumeric(b) Then Return CDec(a).CompareTo(CDec(b))
            If IsDate(a) AndAlso IsDate(b) Then Return CDate(a).CompareTo(CDate(b))
            Return String.Compare(If(a, "").ToString(), If(b, "").ToString(), StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>Evaluates a criteria list with its parentheses; And binds before Or.</summary>
        Friend Shared Function Evaluate(criteria As Criteria(), e As MutableEntity) As Boolean
            ' Tokens: "(" ")" "T" (true) "F" (false) "&" "|"
            Dim t As New List(Of String)
            For i = 0 To criteria.Length - 1
                Dim c = criteria(i)
                If c Is Nothing Then Continue For
                For k = 1 To c.LeftParenthesis : t.Add("(") : Next
                t.Add(If(c.Matches(e), "T", "F"))
                For k = 1 To c.RightParenthesis : t.Add(")") : Next
                If i < criteria.Length - 1 Then t.Add(If(c.LogicalOperator = LogicalOperator.Or, "|", "&"))
            Next
            Dim pos = 0
            Return ParseOr(t, pos)
        End Function

        Private Shared Function ParseOr(t As List(Of String), ByRef pos As Integer) As Boolean
            Dim r = ParseAnd(t, pos)
            Do While pos < t.Count AndAlso t(pos) = "|"
                pos += 1
                r = ParseAnd(t, pos) Or r
            Loop
            Return r
        End Function

        Private Shared Function ParseAnd(t As List(Of String), ByRef pos As Integer) As Boolean
            Dim r = ParseTerm(t, pos)
            Do While pos < t.Count AndAlso t(pos) = "&"
                pos += 1
                r = ParseTerm(t, pos) And r
            Loop
            Return r
        End Function

        Private Shared Function ParseTerm(t As List(Of String), ByRef pos As Integer) As Boolean
            If pos >= t.Count Then Return True
            If t(pos) = "(" Then
                pos += 1
                Dim r = ParseOr(t, pos)
                If pos < t.Count AndAlso t(pos) = ")" Then pos += 1
                Return r
            End If
            Dim v = t(pos) = "T"
            pos += 1
            Return v
        End Function
    End Class

    ''' <summary>The result of a lookup: the keys of the matching records of one region.</summary>
    Public MustInherit Class Lookup
        Friend ReadOnly Keys As List(Of Guid)
        Friend ReadOnly Manager As MutableEntityManager
        Protected Sub New(manager As MutableEntityManager, keys As IEnumerable(Of Guid))
            Me.Manager = manager : Me.Keys = keys.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Keys.Count
            End Get
        End Property
        Friend Function Records(sort As Act.Shared.Collections.SortCriteria()) As MutableEntityList
            Return Manager.ListOf(Manager.ByIds(Keys), sort)
        End Function
    End Class

    Partial Public Class ContactLookup
        Inherits Lookup
        Friend Sub New(m As MutableEntityManager, keys As IEnumerable(Of Guid))
            MyBase.New(m, keys)
        End Sub
        Public Function GetContacts(sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.Contacts.ContactList
            Return DirectCast(Records(sort), Act.Framework.Contacts.ContactList)
        End Function
    End Class
    Partial Public Class GroupLookup
        Inherits Lookup
        Friend Sub New(m As MutableEntityManager, keys As IEnumerable(Of Guid))
            MyBase.New(m, keys)
        End Sub
        Public Function GetGroups(sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.Groups.GroupList
            Return DirectCast(Records(sort), Act.Framework.Groups.GroupList)
        End Function
    End Class
    Partial Public Class CompanyLookup
        Inherits Lookup
        Friend Sub New(m As MutableEntityManager, keys As IEnumerable(Of Guid))
            MyBase.New(m, keys)
        End Sub
        Public Function GetCompanies(sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.Companies.CompanyList
            Return DirectCast(Records(sort), Act.Framework.Companies.CompanyList)
        End Function
    End Class
    Partial Public Class OpportunityLookup
        Inherits Lookup
        Friend Sub New(m As MutableEntityManager, keys As IEnumerable(Of Guid))
            MyBase.New(m, keys)
        End Sub
        Public Function GetOpportunities(sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.Opportunities.OpportunityList
            Return DirectCast(Records(sort), Act.Framework.Opportunities.OpportunityList)
        End Function
    End Class

    ''' <summary>Lookups by criteria: replace the current lookup, add to it, or narrow it.</summary>
    Partial Public Class FrameworkLookupManager
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub

        Public Function GetCriteriaColumn(field As MutableEntityFieldDescriptor) As CriteriaColumn
            Return New CriteriaColumn(field)
        End Function

        Private Function Matching(m As MutableEntityManager, criteria As Criteria()) As List(Of Guid)
            If criteria Is Nothing OrElse criteria.Length = 0 Then Return New List(Of Guid)
            Return m.Records.Where(Function(e) Lookups.Criteria.Evaluate(criteria, e)).Select(Function(e) e.ID).ToList()
        End Function

        Private Function Combine(m As MutableEntityManager, criteria As Criteria(), current As Lookup, mode As Integer) As List(Of Guid)
            Dim found = Matching(m, criteria)
            If mode = 0 Then Return found
            Dim baseKeys = If(current Is Nothing, m.Records.Select(Function(e) e.ID).ToList(), current.Keys)
            If mode = 1 Then Return If(current Is Nothing, found, baseKeys.Union(found).ToList())
            Return baseKeys.Intersect(found).ToList()
        End Function

        Public Function LookupContactsReplace(criteria As Criteria(), Optional includePrivate As Boolean = True, Optional includeUsers As Boolean = True) As ContactLookup
            Return New ContactLookup(_fw.Contacts, Combine(_fw.Contacts, criteria, Nothing, 0))
        End Function
        Public Function LookupContactsAppend(criteria As Criteria(), current As Lookup) As ContactLookup
            Return New ContactLookup(_fw.Contacts, Combine(_fw.Contacts, criteria, current, 1))
        End Function
        Public Function LookupContactsNarrow(criteria As Criteria(), current As Lookup) As ContactLookup
            Return New ContactLookup(_fw.Contacts, Combine(_fw.Contacts, criteria, current, 2))
        End Function
        Public Function LookupGroupsReplace(criteria As Criteria()) As GroupLookup
            Return New GroupLookup(_fw.Groups, Combine(_fw.Groups, criteria, Nothing, 0))
        End Function
        Public Function LookupGroupsAppend(criteria As Criteria(), current As Lookup) As GroupLookup
            Return New GroupLookup(_fw.Groups, Combine(_fw.Groups, criteria, current, 1))
        End Function
        Public Function LookupGroupsNarrow(criteria As Criteria(), current As Lookup) As GroupLookup
            Return New GroupLookup(_fw.Groups, Combine(_fw.Groups, criteria, current, 2))
        End Function
        Public Function LookupCompaniesReplace(criteria As Criteria()) As CompanyLookup
            Return New CompanyLookup(_fw.Companies, Combine(_fw.Companies, criteria, Nothing, 0))
        End Function
        Public Function LookupCompaniesAppend(criteria As Criteria(), current As Lookup) As CompanyLookup
            Return New CompanyLookup(_fw.Companies, Combine(_fw.Companies, criteria, current, 1))
        End Function
        Public Function LookupCompaniesNarrow(criteria As Criteria(), current As Lookup) As CompanyLookup
            Return New CompanyLookup(_fw.Companies, Combine(_fw.Companies, criteria, current, 2))
        End Function
        Public Function LookupOpportunitiesReplace(criteria As Criteria()) As OpportunityLookup
            Return New OpportunityLookup(_fw.Opportunities, Combine(_fw.Opportunities, criteria, Nothing, 0))
        End Function
        Public Function LookupOpportunitiesAppend(criteria As Criteria(), current As Lookup) As OpportunityLookup
            Return New OpportunityLookup(_fw.Opportunities, Combine(_fw.Opportunities, criteria, current, 1))
        End Function
        Public Function LookupOpportunitiesNarrow(criteria As Criteria(), current As Lookup) As OpportunityLookup
            Return New OpportunityLookup(_fw.Opportunities, Combine(_fw.Opportunities, criteria, current, 2))
        End Function

        ''' <summary>A lookup holding exactly the given records.</summary>
        Friend Function FromList(list As MutableEntityList) As Lookup
            If list Is Nothing Then Return Nothing
            If TypeOf list Is Act.Framework.Contacts.ContactList Then Return New ContactLookup(_fw.Contacts, list.Keys)
            If TypeOf list Is Act.Framework.Groups.GroupList Then Return New GroupLookup(_fw.Groups, list.Keys)
            If TypeOf list Is Act.Framework.Companies.CompanyList Then Return New CompanyLookup(_fw.Companies, list.Keys)
            Return New OpportunityLookup(_fw.Opportunities, list.Keys)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Preferences
    ''' <summary>User preferences: values by path, per user or global (for all users), stored in the database.</summary>
    Public Class PreferenceManager
        Private ReadOnly _fw As ActFramework
        Private ReadOnly _user As UserPreferences
        Private ReadOnly _db As UserPreferencesDB
        Friend Sub New(fw As ActFramework)
            _fw = fw
            _user = New UserPreferences(fw)
            _db = New UserPreferencesDB(fw)
        End Sub
        Public ReadOnly Property UserPreferences As UserPreferences
            Get
                Return _user
            End Get
        End Property
        Public ReadOnly Property UserPreferencesDB As UserPreferencesDB
            Get
                Return _db
            End Get
        End Property
    End Class

    Public Class UserPreferences
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        ''' <summary>The folder of the user's preference files (beside the database).</summary>
        Public Function GetPath() As String
            Dim p = IO.Path.Combine(IO.Path.GetDirectoryName(_fw.DatabaseFile), "Preferences")
            IO.Directory.CreateDirectory(p)
            Return p
        End Function

        ''' <summary>Sets the value for one user.</summary>
        Public Sub SetObjectValue(path As String, value As Object, userID As Guid)
            _fw.Store.PrefValues(userID.ToString() & "|" & path) = value
            _fw.Store.Save()
        End Sub
        ''' <summary>Sets the global value (all users); removes the users' own values of that path.</summary>
        Public Sub AdminUpdateDBPreference(path As String, value As Object)
            For Each k In _fw.Store.PrefValues.Keys.Where(Function(x) x.EndsWith("|" & path, StringComparison.OrdinalIgnoreCase)).ToList()
                _fw.Store.PrefValues.Remove(k)
            Next
            _fw.Store.PrefValues("*|" & path) = value
            _fw.Store.Save()
        End Sub
        ''' <summary>Removes the path's values, global and per user.</summary>
        Public Sub RemoveDBPreference(path As String)
            For Each k In _fw.Store.PrefValues.Keys.Where(Function(x) x.Substring(x.IndexOf("|"c) + 1).Equals(path, StringComparison.OrdinalIgnoreCase)).ToList()
                _fw.Store.PrefValues.Remove(k)
            Next
            _fw.Store.Save()
        End Sub
    End Class

    Public Class UserPreferencesDB
        Private ReadOnly _fw As ActFramework
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        ''' <summary>The user's value of the path, else the global one, else Nothing.</summary>
        Public Function GetUserPreference(path As String, userID As Guid) As Act.Shared.Config.Value
            Dim v As Object = Nothing
            If _fw.Store.PrefValues.TryGetValue(userID.ToString() & "|" & path, v) OrElse _fw.Store.PrefValues.TryGetValue("*|" & path, v) Then
                Return New Act.Shared.Config.Value(path, v)
            End If
            Return Nothing
        End Function
        ''' <summary>The node at the path with the names of the values directly below it.</summary>
        Public Function GetUserPreferenceHive(path As String, userID As Guid) As Act.Shared.Config.Key
            Dim prefix = path.TrimEnd("/"c) & "/"
            Dim names As New List(Of String)
            For Each k In _fw.Store.PrefValues.Keys
                Dim user = k.Substring(0, k.IndexOf("|"c))
                Dim p = k.Substring(k.IndexOf("|"c) + 1)
                If (user = "*" OrElse user = userID.ToString()) AndAlso p.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
                    Dim rest = p.Substring(prefix.Length).Split("/"c)(0)
                    If rest <> "" AndAlso Not names.Contains(rest) Then names.Add(rest)
                End If
            Next
            Return New Act.Shared.Config.Key(path.TrimEnd("/"c), names.ToArray())
        End Function
    End Class
End Namespace

Namespace Act.Framework.PickLists
    Public Enum PickListType
        Number = 0
        Text = 1
        [String] = 1
        PickText = 1
    End Enum

    Public Class PickListItem
        Public Property Value As Object
        Public Property Type As PickListType
        Public Sub New(value As Object, type As PickListType)
            Me.Value = value : Me.Type = type
        End Sub
        Public Overrides Function ToString() As String
            Return If(Value, "").ToString()
        End Function
    End Class

    ''' <summary>The entries of a picklist.</summary>
    Public Class PickListItemCollection
        Inherits List(Of PickListItem)
        ''' <summary>The first entry whose value text equals the value, or Nothing.</summary>
        Public Function FindByStringValue(value As String, ignoreCase As Boolean) As PickListItem
            Return Me.FirstOrDefault(Function(i) String.Equals(If(i.Value, "").ToString(), value, If(ignoreCase, StringComparison.CurrentCultureIgnoreCase, StringComparison.CurrentCulture)))
        End Function
    End Class

    Public Class PickList
        Private ReadOnly _name As String
        Private ReadOnly _type As PickListType
        Private ReadOnly _items As New PickListItemCollection
        Public Sub New(name As String, type As PickListType)
            _name = name : _type = type
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property
        Public ReadOnly Property Type As PickListType
            Get
                Return _type
            End Get
        End Property
        Public ReadOnly Property Items As PickListItemCollection
            Get
                Return _items
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    Public Class PickListManager
        Private ReadOnly _fw As ActFramework
        Friend ReadOnly Items As New List(Of PickList)
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        Public Function GetPickList(name As String) As PickList
            Return Items.FirstOrDefault(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function GetPickLists() As PickList()
            Return Items.ToArray()
        End Function
        ''' <summary>Stores the picklist (a new one is added) and writes the database.</summary>
        Public Sub UpdatePickList(list As PickList)
            If Not Items.Contains(list) Then
                Items.RemoveAll(Function(p) String.Equals(p.Name, list.Name, StringComparison.OrdinalIgnoreCase))
                Items.Add(list)
            End If
            _fw.Store.Save()
        End Sub
    End Class
End Namespace
