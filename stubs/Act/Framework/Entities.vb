' Stand-in for the CRM host's API (Act.Framework data objects): in-memory records, fields and lists
' read from the sample database (SampleDatabase.xml); only what the suite's parts call.

Namespace Act.Framework.Database
    Public Enum FieldDataType
        [Boolean] = 0
        UnicodeString = 1
        [String] = 2
        EmailAddress = 3
        HyperLink = 4
        FaxNumber = 5
        MultiLineString = 6
        Integer8 = 7
        Currency = 8
        Number64 = 9
        [Date] = 10
        Time = 11
        DateTime = 12
        TimeStamp = 13
        Image = 14
        Blob = 15
        Picklist = 16
        PhoneNumber = 17
        [Integer] = 7
        Number = 9
        CurrencyFormatted = 8
        CurrencyRaw = 6
        DateDM = 10
        DateFormatted = 12
        DateYear = 11
        DateYMD = 13
        Text = 1
        FormattedText = 16
        TextField = 2
        Memo = 3
        LongText = 5
        String50 = 17
        Type = 4
        AppointmentState = 18
        CharString = 19
        WideText = 20
        WideString = 21
        Formatted = 22
        [Long] = 23
        Float = 24
        Url = 25
        RowId = 26
        PickListMultiple = 27
        DateTime4 = 28
    End Enum
End Namespace

Namespace Act.Framework.MutableEntities

    ''' <summary>A record of one region (contact, group, company, opportunity): field values by field name.</summary>
    Public MustInherit Class MutableEntity
        Implements Act.Shared.Collections.IData
        Private _id As Guid
        Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Friend Manager As MutableEntityManager

        Protected Sub New()
            _id = Guid.NewGuid()
        End Sub

        Public ReadOnly Property ID As Guid Implements Act.Shared.Collections.IData.ID
            Get
                Return _id
            End Get
        End Property

        Friend Sub SetID(id As Guid)
            _id = id
        End Sub

        Public ReadOnly Property IsNew As Boolean
            Get
                Return Manager Is Nothing OrElse Not Manager.Records.Contains(Me)
            End Get
        End Property

        ''' <summary>The value of a field by its name or display name.</summary>
        Default Public Property Item(fieldName As String) As Object
            Get
                Dim d = Manager.GetMutableEntityFieldDescriptor(fieldName, True)
                Return If(d Is Nothing, Nothing, d.GetValue(Me))
            End Get
            Set(value As Object)
                Manager.GetMutableEntityFieldDescriptor(fieldName, True).SetValue(Me, value)
            End Set
        End Property

        ''' <summary>Stores the record (new ones join their region) and writes the database file.</summary>
        Public Overridable Sub Update()
            Dim table = "TBL_" & Manager.RegionName.ToUpperInvariant() & "."
            If Not Manager.Records.Contains(Me) Then
                Values(table & "CREATEDATE") = DateTime.Now
                Manager.Records.Add(Me)
            End If
            Values(table & "EDITDATE") = DateTime.Now
            ' Where the host's Update stores the record in its database, this stub rewrites the
            ' whole sample file on each call through Store.Save. The same happens on Delete and on
            ' Link, so a loop of updates writes the file once per record.
            Manager.Framework.Store.Save()
        End Sub

        Public Overridable Sub Delete()
            Manager.Records.Remove(Me)
            Manager.Framework.Store.RemoveLinks(ID)
            Manager.Framework.Store.Save()
        End Sub

        Friend Function Text(field As String) As String
            Dim v As Object = Nothing
            Values.TryGetValue(field, v)
            Return If(v Is Nothing, String.Empty, v.ToString())
        End Function

        Public Overrides Function ToString() As String
            Return Text(Manager.NameField)
        End Function
    End Class

    ''' <summary>The size of a text field.</summary>
    <AttributeUsage(AttributeTargets.All)>
    Public Class StringSizeAttribute
        Inherits Attribute
        Private ReadOnly _size As Integer
        Public Sub New(size As Integer)
            _size = size
        End Sub
        Public ReadOnly Property Size As Integer
            Get
                Return _size
            End Get
        End Property
    End Class

    ''' <summary>Describes one field of a region: names, type, length, read-only, phone.</summary>
    Public Class MutableEntityFieldDescriptor
        Inherits System.ComponentModel.PropertyDescriptor
        Private ReadOnly _displayName As String
        Private ReadOnly _type As Act.Framework.Database.FieldDataType
        Private ReadOnly _length As Integer
        Private ReadOnly _readOnly As Boolean
        Private ReadOnly _isPhone As Boolean
        Friend Manager As MutableEntityManager

        Public Sub New(name As String, displayName As String, type As Act.Framework.Database.FieldDataType, length As Integer, isReadOnly As Boolean, isPhone As Boolean)
            MyBase.New(name, If(length > 0, New Attribute() {New StringSizeAttribute(length)}, New Attribute() {}))
            _displayName = displayName : _type = type : _length = length : _readOnly = isReadOnly : _isPhone = isPhone
        End Sub

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return _displayName
            End Get
        End Property
        Public ReadOnly Property ACTFieldType As Act.Framework.Database.FieldDataType
            Get
                Return _type
            End Get
        End Property
        Public ReadOnly Property Length As Integer
            Get
                Return _length
            End Get
        End Property
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return _readOnly
            End Get
        End Property
        Public ReadOnly Property IsPhoneField As Boolean
            Get
                Return _isPhone
            End Get
        End Property
        ''' <summary>Table and column of the host's SQL schema (TBL_CONTACT etc.).</summary>
        Public ReadOnly Property TableName As String
            Get
                Return If(Name.Contains("."), Name.Substring(0, Name.IndexOf("."c)), "TBL_" & Manager.RegionName.ToUpperInvariant())
            End Get
        End Property
        Public ReadOnly Property ColumnName As String
            Get
                Return If(Name.Contains("."), Name.Substring(Name.IndexOf("."c) + 1), Name)
            End Get
        End Property
        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(MutableEntity)
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Select Case _type
                    Case Database.FieldDataType.Boolean : Return GetType(Boolean)
                    Case Database.FieldDataType.Date, Database.FieldDataType.DateTime, Database.FieldDataType.DateTime4, Database.FieldDataType.Time, Database.FieldDataType.TimeStamp
                        Return GetType(Nullable(Of DateTime))
                    Case Database.FieldDataType.Integer8, Database.FieldDataType.Number64, Database.FieldDataType.Long
                        Return GetType(Integer)
                    Case Database.FieldDataType.Currency, Database.FieldDataType.Float
                        Return GetType(Decimal)
                    Case Database.FieldDataType.Image, Database.FieldDataType.Blob : Return GetType(Byte())
                    Case Else : Return GetType(String)
                End Select
            End Get
        End Property

        Public Overrides Function GetValue(component As Object) As Object
            Dim entity = TryCast(component, MutableEntity)
            Dim v As Object = Nothing
            If entity IsNot Nothing Then entity.Values.TryGetValue(Name, v)
            If v Is Nothing AndAlso PropertyType Is GetType(String) Then Return String.Empty
            Return v
        End Function

        ''' <summary>Sets the value, converted to the field's type; strings are cut to the field length.</summary>
        Public Overrides Sub SetValue(component As Object, value As Object)
            If _readOnly Then Throw New InvalidOperationException("Field '" & _displayName & "' is read-only.")
            DirectCast(component, MutableEntity).Values(Name) = Convert(value)
        End Sub

        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return False
        End Function
        Public Overrides Sub ResetValue(component As Object)
        End Sub
        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            Return False
        End Function

        Friend Function Convert(value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            Dim t = PropertyType
            If t Is GetType(String) Then
                Dim s = value.ToString()
                If _length > 0 AndAlso s.Length > _length Then s = s.Substring(0, _length)
                Return s
            End If
            If TypeOf value Is String AndAlso CStr(value) = "" Then Return Nothing
            If t Is GetType(Boolean) Then Return CBool(value)
            If t Is GetType(Integer) Then Return CInt(value)
            If t Is GetType(Decimal) Then Return CDec(value)
            If t Is GetType(Nullable(Of DateTime)) Then Return CDate(value)
            Return value
        End Function

        ''' <summary>A value read from the database file (written invariant).</summary>
        Friend Function FromStore(text As String) As Object
            Dim t = PropertyType
            If t Is GetType(String) OrElse text = "" Then Return Convert(text)
            If t Is GetType(Nullable(Of DateTime)) Then Return DateTime.Parse(text, Globalization.CultureInfo.InvariantCulture)
            If t Is GetType(Byte()) Then Return System.Convert.FromBase64String(text)
            Return System.Convert.ChangeType(text, t, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A value as written to the database file (invariant).</summary>
        Friend Shared Function ToStore(value As Object) As String
            If TypeOf value Is DateTime Then Return CDate(value).ToString("s")
            If TypeOf value Is Byte() Then Return System.Convert.ToBase64String(DirectCast(value, Byte()))
            Return System.Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function ToString() As String
            Return _displayName
        End Function
    End Class

    ''' <summary>An ordered list of records with tagged items and sort criteria.</summary>
    Partial Public Class MutableEntityList
        Inherits Act.Shared.Collections.DataList(Of Act.Shared.Collections.IData)
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of MutableEntity)
        Private ReadOnly _tagged As New TaggedItemCollection

        Public Sub New()
        End Sub

        Friend Sub New(records As IEnumerable(Of MutableEntity), sort As Act.Shared.Collections.SortCriteria())
            Items.AddRange(records)
            SortCriteria = sort
            If sort IsNot Nothing AndAlso sort.Length > 0 AndAlso sort(0).Property IsNot Nothing Then
                Dim d = TryCast(sort(0).Property, MutableEntityFieldDescriptor)
                If d IsNot Nothing Then
                    Dim sorted = Items.OrderBy(Function(e) If(d.GetValue(e), "").ToString(), StringComparer.CurrentCultureIgnoreCase).ToList()
                    If sort(0).Direction = System.ComponentModel.ListSortDirection.Descending Then sorted.Reverse()
                    Items.Clear() : Items.AddRange(sorted)
                End If
            End If
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As MutableEntity
            Get
                Return Items(index)
            End Get
        End Property

        Public Function Contains(entity As MutableEntity) As Boolean
            Return entity IsNot Nothing AndAlso Items.Any(Function(e) e.ID = entity.ID)
        End Function

        Public Function IndexOf(entity As MutableEntity) As Integer
            Return Items.FindIndex(Function(e) entity IsNot Nothing AndAlso e.ID = entity.ID)
        End Function

        Public ReadOnly Property Keys As Guid()
            Get
                Return Items.Select(Function(e) e.ID).ToArray()
            End Get
        End Property

        Public ReadOnly Property TaggedItems As TaggedItemCollection
            Get
                Return _tagged
            End Get
        End Property


        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Friend Function Tagged() As List(Of MutableEntity)
            Return Items.Where(Function(e) _tagged.Contains(e.ID)).ToList()
        End Function
    End Class

    ''' <summary>The keys of the tagged (selected) records of a list.</summary>
    Public Class TaggedItemCollection
        Implements IEnumerable
        Private ReadOnly _keys As New List(Of Guid)

        Public Sub Add(entity As MutableEntity)
            If entity IsNot Nothing Then Add(entity.ID)
        End Sub
        Public Sub Add(key As Guid)
            _keys.Add(key)
        End Sub
        Public Sub AddRangeUnique(keys As IEnumerable(Of Guid))
            For Each k In keys
                If Not _keys.Contains(k) Then _keys.Add(k)
            Next
        End Sub
        Public Sub Remove(key As Guid)
            _keys.Remove(key)
        End Sub
        Public Sub Clear()
            _keys.Clear()
        End Sub
        Public Function Contains(key As Guid) As Boolean
            Return _keys.Contains(key)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _keys.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Guid
            Get
                Return _keys(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _keys.GetEnumerator()
        End Function
    End Class

    ''' <summary>The records and fields of one region.</summary>
    Partial Public MustInherit Class MutableEntityManager
        Friend ReadOnly Records As New List(Of MutableEntity)
        Friend ReadOnly Fields As New List(Of MutableEntityFieldDescriptor)
        Friend Framework As Act.Framework.ActFramework
        Friend MustOverride ReadOnly Property RegionName As String
        Friend MustOverride ReadOnly Property NameField As String
        Friend MustOverride Function NewEntity() As MutableEntity
        Friend MustOverride Function NewList(records As IEnumerable(Of MutableEntity), sort As Act.Shared.Collections.SortCriteria()) As MutableEntityList

        Friend Function Add(e As MutableEntity) As MutableEntity
            e.Manager = Me
            Records.Add(e)
            Return e
        End Function

        Public Function GetMutableEntityFieldDescriptors() As MutableEntityFieldDescriptor()
            Return Fields.ToArray()
        End Function

        ''' <summary>A field by its name, or by its display name.</summary>
        Public Function GetMutableEntityFieldDescriptor(name As String, Optional byNameOrDisplayName As Boolean = True) As MutableEntityFieldDescriptor
            Dim d = Fields.FirstOrDefault(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
            If d Is Nothing AndAlso byNameOrDisplayName Then d = Fields.FirstOrDefault(Function(f) String.Equals(f.DisplayName, name, StringComparison.OrdinalIgnoreCase))
            Return d
        End Function

        Public Function GetPhoneNumberFieldDescriptor(name As String) As MutableEntityFieldDescriptor
            Dim d = GetMutableEntityFieldDescriptor(name, True)
            Return If(d IsNot Nothing AndAlso d.IsPhoneField, d, Nothing)
        End Function

        Friend Function ById(id As Guid) As MutableEntity
            Return Records.FirstOrDefault(Function(e) e.ID = id)
        End Function

        Friend Function ListOf(records As IEnumerable(Of MutableEntity), sort As Act.Shared.Collections.SortCriteria()) As MutableEntityList
            Return NewList(records, sort)
        End Function

        Friend Function ByIds(ids As IEnumerable(Of Guid)) As IEnumerable(Of MutableEntity)
            Return ids.Select(Function(i) ById(i)).Where(Function(e) e IsNot Nothing).ToList()
        End Function

        ''' <summary>The records linked to a record of another region.</summary>
        Friend Function Linked(other As MutableEntity) As IEnumerable(Of MutableEntity)
            If other Is Nothing Then Return New List(Of MutableEntity)
            Return ByIds(Framework.Store.LinksOf(other.ID))
        End Function

        Friend Function CreateEntity() As MutableEntity
            Dim e = NewEntity()
            e.Manager = Me
            Return e
        End Function
    End Class
End Namespace
