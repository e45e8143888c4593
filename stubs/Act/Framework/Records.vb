' Stand-in for the CRM host's API (Act.Framework): history, notes and activities attached to records.

Imports System.Xml.Linq
Imports Act.Framework.MutableEntities

Namespace Act.Framework
    ''' <summary>Common part of history, note and activity: text fields and the records they belong to.</summary>
    Partial Public MustInherit Class AttachedItem
        Friend Fw As ActFramework
        Public Property ID As Guid = Guid.NewGuid()
        Public Property Regarding As String = String.Empty
        Public Property Details As String = String.Empty
        Public Property StartTime As DateTime = DateTime.Now
        Friend ReadOnly Owners As New List(Of Guid)

        Private Function ListOf(m As MutableEntityManager) As MutableEntityList
            Return m.ListOf(m.ByIds(Owners), Nothing)
        End Function
        Private Sub SetList(m As MutableEntityManager, list As MutableEntityList)
            Owners.RemoveAll(Function(id) m.ById(id) IsNot Nothing)
            If list IsNot Nothing Then Owners.AddRange(list.Keys)
        End Sub

        Public Property ContactList As Act.Framework.Contacts.ContactList
            Get
                Return DirectCast(ListOf(Fw.Contacts), Act.Framework.Contacts.ContactList)
            End Get
            Set(value As Act.Framework.Contacts.ContactList)
                SetList(Fw.Contacts, value)
            End Set
        End Property
        Public Property GroupList As Act.Framework.Groups.GroupList
            Get
                Return DirectCast(ListOf(Fw.Groups), Act.Framework.Groups.GroupList)
            End Get
            Set(value As Act.Framework.Groups.GroupList)
                SetList(Fw.Groups, value)
            End Set
        End Property
        Public Property CompanyList As Act.Framework.Companies.CompanyList
            Get
                Return DirectCast(ListOf(Fw.Companies), Act.Framework.Companies.CompanyList)
            End Get
            Set(value As Act.Framework.Companies.CompanyList)
                SetList(Fw.Companies, value)
            End Set
        End Property
        Public Property OpportunityList As Act.Framework.Opportunities.OpportunityList
            Get
                Return DirectCast(ListOf(Fw.Opportunities), Act.Framework.Opportunities.OpportunityList)
            End Get
            Set(value As Act.Framework.Opportunities.OpportunityList)
                SetList(Fw.Opportunities, value)
            End Set
        End Property

        Friend MustOverride ReadOnly Property Items As IList

        ''' <summary>Stores the item and writes the database.</summary>
        Public Sub Update()
            If Not Items.Contains(Me) Then Items.Add(Me)
            Fw.Store.Save()
        End Sub

        ''' <summary>Removes the item and writes the database.</summary>
        Public Sub Delete()
            Items.Remove(Me)
            Fw.Store.Save()
        End Sub

        Friend Function BaseXml(name As String) As XElement
            Return New XElement(name, New XAttribute("id", ID), New XAttribute("start", StartTime.ToString("s")), New XAttribute("regarding", Regarding),
                                New XAttribute("owners", String.Join(";", Owners)), Details)
        End Function

        Friend Sub ReadXml(fw As ActFramework, x As XElement)
            Me.Fw = fw
            ID = New Guid(x.Attribute("id").Value)
            StartTime = CDate(x.Attribute("start").Value)
            Regarding = x.Attribute("regarding").Value
            Details = x.Value
            Owners.AddRange(x.Attribute("owners").Value.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) New Guid(s)))
        End Sub

        Friend Function IsOf(e As MutableEntity) As Boolean
            Return e IsNot Nothing AndAlso Owners.Contains(e.ID)
        End Function
    End Class
End Namespace

Namespace Act.Framework.History
    ''' <summary>A kind of history record (Call Completed, Meeting Held, ...), with its activity type and regarding texts.</summary>
    Public Class HistoryType
        Public Property ID As Integer
        Public Property Name As String
        Public Property ActivityTypeID As Integer
        Public Property ActivityTypeName As String = String.Empty
        Public Property IsUserRecordable As Boolean
        Public Property Regardings As String() = New String() {}
    End Class

    Public Class History
        Inherits AttachedItem
        Public Property HistoryTypeID As Integer = 1
        Public Property EndTime As DateTime = DateTime.Now
        Public ReadOnly Property HistoryTypeName As String
            Get
                Dim t = HistoryManager.Types.FirstOrDefault(Function(x) x.ID = HistoryTypeID)
                Return If(t Is Nothing, HistoryTypeID.ToString(), t.Name)
            End Get
        End Property

        Friend Overrides ReadOnly Property Items As IList
            Get
                Return Fw.Histories.Items
            End Get
        End Property
        Friend Function ToXml() As XElement
            Dim x = BaseXml("History")
            x.Add(New XAttribute("type", HistoryTypeID), New XAttribute("end", EndTime.ToString("s")))
            Return x
        End Function
        Friend Shared Function FromXml(fw As ActFramework, x As XElement) As History
            Dim h As New History
            h.ReadXml(fw, x)
            If x.Attribute("type") IsNot Nothing Then h.HistoryTypeID = CInt(x.Attribute("type").Value)
            If x.Attribute("end") IsNot Nothing Then h.EndTime = CDate(x.Attribute("end").Value)
            Return h
        End Function
    End Class

    Public Class HistoryManager
        Private ReadOnly _fw As ActFramework
        Friend ReadOnly Items As New List(Of History)
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub

        Friend Shared ReadOnly Types As HistoryType() = {
            New HistoryType With {.ID = 0, .Name = "Call Attempted", .ActivityTypeID = 1, .ActivityTypeName = "Call", .IsUserRecordable = True, .Regardings = {"Call", "Follow-up"}},
            New HistoryType With {.ID = 1, .Name = "Call Completed", .ActivityTypeID = 1, .ActivityTypeName = "Call", .IsUserRecordable = True, .Regardings = {"Call", "Follow-up"}},
            New HistoryType With {.ID = 2, .Name = "Call Received", .ActivityTypeID = 1, .ActivityTypeName = "Call", .IsUserRecordable = True, .Regardings = {"Call", "Follow-up"}},
            New HistoryType With {.ID = 3, .Name = "Field Changed", .IsUserRecordable = False},
            New HistoryType With {.ID = 6, .Name = "Meeting Held", .ActivityTypeID = 2, .ActivityTypeName = "Meeting", .IsUserRecordable = True, .Regardings = {"Meeting"}},
            New HistoryType With {.ID = 17, .Name = "Call Left Message", .ActivityTypeID = 1, .ActivityTypeName = "Call", .IsUserRecordable = True, .Regardings = {"Call", "Follow-up"}},
            New HistoryType With {.ID = 20, .Name = "Letter Sent", .IsUserRecordable = True, .Regardings = {"Letter"}}}

        Public Function GetHistoryTypes() As HistoryType()
            Return Types.ToArray()
        End Function

        ''' <summary>Stores a history on the contact and writes the database.</summary>
        Public Function CreateHistory(contactID As Guid, historyTypeID As Integer, startTime As DateTime, endTime As DateTime, regarding As String, details As String) As History
            If _fw.Contacts.ById(contactID) Is Nothing Then Throw New ArgumentException("Unknown contact: " & contactID.ToString())
            If Not Types.Any(Function(t) t.ID = historyTypeID) Then Throw New ArgumentException("Unknown history type: " & historyTypeID)
            Dim h As New History With {.Fw = _fw, .HistoryTypeID = historyTypeID, .StartTime = startTime, .EndTime = endTime, .Regarding = If(regarding, ""), .Details = If(details, "")}
            h.Owners.Add(contactID)
            h.Update()
            Return h
        End Function

        Public Function GetHistories(owner As MutableEntity) As History()
            Return Items.Where(Function(h) h.IsOf(owner)).ToArray()
        End Function
        Public Function GetHistories(ownerID As Guid) As History()
            Return Items.Where(Function(h) h.Owners.Contains(ownerID)).ToArray()
        End Function
    End Class
End Namespace

Namespace Act.Framework.Notes
    Public Class Note
        Inherits AttachedItem
        Friend Overrides ReadOnly Property Items As IList
            Get
                Return Fw.Notes.Items
            End Get
        End Property
        Friend Function ToXml() As XElement
            Return BaseXml("Note")
        End Function
        Friend Shared Function FromXml(fw As ActFramework, x As XElement) As Note
            Dim n As New Note
            n.ReadXml(fw, x)
            Return n
        End Function
    End Class

    Public Class NoteManager
        Private ReadOnly _fw As ActFramework
        Friend ReadOnly Items As New List(Of Note)
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        Public Function CreateNote(text As String, ParamArray owners As MutableEntity()) As Note
            Dim n As New Note With {.Fw = _fw, .Details = text}
            n.Owners.AddRange(owners.Where(Function(o) o IsNot Nothing).Select(Function(o) o.ID))
            Return n
        End Function
        Public Function GetNotes(owner As MutableEntity) As Note()
            Return Items.Where(Function(n) n.IsOf(owner)).ToArray()
        End Function
    End Class
End Namespace

Namespace Act.Framework.Activities
    ''' <summary>A contact scheduled on an activity.</summary>
    Partial Public Class ActivityContact
        Private ReadOnly _contact As Act.Framework.Contacts.Contact
        Friend Sub New(c As Act.Framework.Contacts.Contact)
            _contact = c
        End Sub
        Public ReadOnly Property Contact As Act.Framework.Contacts.Contact
            Get
                Return _contact
            End Get
        End Property
        Public ReadOnly Property ContactID As Guid
            Get
                Return _contact.ID
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return _contact.ToString()
            End Get
        End Property
    End Class

    Public Class ActivityContactCollection
        Implements IEnumerable
        Private ReadOnly _a As Activity
        Friend Sub New(a As Activity)
            _a = a
        End Sub
        Public Sub Add(c As Act.Framework.Contacts.Contact)
            If c IsNot Nothing AndAlso Not _a.Owners.Contains(c.ID) Then _a.Owners.Add(c.ID)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items().Count
            End Get
        End Property
        Private Function Items() As List(Of ActivityContact)
            Return _a.Fw.Contacts.ByIds(_a.Owners).Select(Function(c) New ActivityContact(DirectCast(c, Act.Framework.Contacts.Contact))).ToList()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
        End Function
    End Class

    Public Class Activity
        Inherits AttachedItem
        Public Property ActivityTypeName As String = "Call"
        Public ReadOnly Property ActivityContacts As ActivityContactCollection
            Get
                Return New ActivityContactCollection(Me)
            End Get
        End Property
        Friend Overrides ReadOnly Property Items As IList
            Get
                Return Fw.Activities.Items
            End Get
        End Property
        Friend Function ToXml() As XElement
            Dim x = BaseXml("Activity")
            x.Add(New XAttribute("type", ActivityTypeName))
            Return x
        End Function
        Friend Shared Function FromXml(fw As ActFramework, x As XElement) As Activity
            Dim a As New Activity
            a.ReadXml(fw, x)
            If x.Attribute("type") IsNot Nothing Then a.ActivityTypeName = x.Attribute("type").Value
            Return a
        End Function
    End Class

    Public Class ActivityManager
        Private ReadOnly _fw As ActFramework
        Friend ReadOnly Items As New List(Of Activity)
        Friend Sub New(fw As ActFramework)
            _fw = fw
        End Sub
        ''' <summary>The contacts scheduled on the activities.</summary>
        Public Function ActivityContactArrayAsContactList(activities As Activity(), sort As Act.Shared.Collections.SortCriteria()) As Act.Framework.Contacts.ContactList
            Dim ids As New List(Of Guid)
            For Each a In activities
                If a IsNot Nothing Then ids.AddRange(a.Owners)
            Next
            Return _fw.Contacts.GetContactsByID(sort, ids.Distinct().ToArray())
        End Function
        Public Function GetActivities() As Activity()
            Return Items.ToArray()
        End Function
    End Class
End Namespace
