' Own code of the ACTRemote family: the remote-control object of the host. 011's ActRemoteClass creates
' it with the host's main window and its RemotingHost publishes it over TCP remoting; 003's IECom.ACTApp
' and 014's ACTApplication call it from other processes.
Namespace Global.DalraRel.ACTRemote.Remote

    ''' <summary>
    ''' Drives the running host: shows lists, runs lookups, reads fields and views, records history.
    ''' Calls arrive on remoting threads and are run on the host's UI thread. A failing call sets
    ''' HasAnError, ErrorMessage and LastErrorMessage, which stay until the next call.
    ''' </summary>
    Public Class ACTApp
        Inherits MarshalByRefObject

        ''' <summary>
        ''' The four record kinds every entity-specific member switches on. In each such Select, any
        ''' value other than contact, company or group takes the opportunity branch. ShowList builds
        ''' its "not found" text by dropping the first two characters of the name and lowering it,
        ''' so etCompany gives "No company found."
        ''' </summary>
        Public Enum enmACTMainEntityType
            etContact
            etCompany
            etGroup
            etOpportunity
        End Enum

        ''' <summary>
        ''' The view numbers CurrentView and ChangeCurrentView use (014's ViewType has the same).
        ''' </summary>
        Private Enum enmACTView
            ''' <summary>
            ''' GetCurrentView matches the host's view class name against these member names, so
            ''' renaming a member changes what CurrentView reports for that view. The numbers are
            ''' what callers pass to ChangeCurrentView and read back from CurrentView.
            ''' </summary>
            NoView = 0
            ContactDetailView = 1
            ContactListView = 2
            CompanyDetailView = 3
            CompanyListView = 4
            GroupDetailView = 5
            GroupListView = 6
            ''' <summary>
            ''' ChangeCurrentView has no case for the calendar (7) or task (8) view, so asking for
            ''' either sets an error. CurrentView can still report them when the host's view class
            ''' has that name.
            ''' </summary>
            CalendarView = 7
            TaskView = 8
            OpportunityView = 9
            ''' <summary>
            ''' GetCurrentView returns this when the view class name matches no member.
            ''' ChangeCurrentView treats 10, like 0, as a view it cannot switch to.
            ''' </summary>
            Unknown = 10
        End Enum

        ''' <summary>
        ''' The host's system history type of a completed call, which RecordHistory writes.
        ''' </summary>
        Private Const cHistoryTypeCallCompleted As Integer = 1

        ''' <summary>
        ''' Every host call goes through this window. OnHost uses its InvokeRequired and Invoke to
        ''' move work onto the UI thread.
        ''' </summary>
        Private ReadOnly m_oActApp As Act.UI.ActApplication
        ''' <summary>
        ''' Holds all errors of the current call, joined by new lines. HasAnError only tests whether
        ''' this text is empty. Only OnHost clears it, so reading the error properties does not
        ''' reset it.
        ''' </summary>
        Private m_sErrorMessage As String = String.Empty
        ''' <summary>
        ''' Holds only the most recent message added by SetError during the current call.
        ''' </summary>
        Private m_sLastErrorMessage As String = String.Empty

        Public Sub New(ByVal ActApp As Act.UI.ActApplication)
            m_oActApp = ActApp
        End Sub

        ''' <summary>
        ''' The object lives as long as the host publishes it, not for the default lease.
        ''' </summary>
        Public Overrides Function InitializeLifetimeService() As Object
            ' In .NET remoting, a Nothing lease means the lease never expires, so the object is
            ' not collected while remote clients still hold proxies.
            Return Nothing
        End Function

#Region "Errors"

        Public ReadOnly Property HasAnError As Boolean
            Get
                ' No separate flag is kept; the state follows from the text alone.
                Return m_sErrorMessage.Length <> 0
            End Get
        End Property

        ''' <summary>All errors of the last call, one a line.</summary>
        Public ReadOnly Property ErrorMessage As String
            Get
                Return m_sErrorMessage
            End Get
        End Property

        ''' <summary>The latest error of the last call.</summary>
        Public ReadOnly Property LastErrorMessage As String
            Get
                Return m_sLastErrorMessage
            End Get
        End Property

        Private Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
            ' The message is formatted only when arguments are given. Exception text passed alone,
            ' such as a message containing "{x}", is kept as it is and never goes through
            ' String.Format.
            m_sLastErrorMessage = If(Args.Length = 0, Message, String.Format(Message, Args))
            ' The new-line separator goes only between messages. Errors "A" then "B" give
            ' ErrorMessage "A" & vbNewLine & "B", while LastErrorMessage is "B".
            If m_sErrorMessage.Length <> 0 Then m_sErrorMessage &= vbNewLine
            m_sErrorMessage &= m_sLastErrorMessage
        End Sub

        ''' <summary>
        ''' Clears the errors, runs Work on the host's UI thread and turns an exception into an
        ''' error; then the result is the type's default.
        ''' </summary>
        Private Function OnHost(Of T)(ByVal Work As Func(Of T)) As T
            ' Each public call starts clean, so errors stay readable until the next call. Several
            ' SetError calls made inside one Work, such as a check failing and then a lookup
            ' failing, accumulate.
            m_sErrorMessage = String.Empty
            m_sLastErrorMessage = String.Empty
            Try
                ' Invoke runs Work on the UI thread and waits for it. The boxed result comes back
                ' as Object and is cast to T.
                If m_oActApp.InvokeRequired Then Return DirectCast(m_oActApp.Invoke(Work), T)
                Return Work()
            Catch ex As Exception
                ' When the exception arrives wrapped in a TargetInvocationException, the inner
                ' exception's message is reported instead of the wrapper's.
                If TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
                SetError(ex.Message)
                ' Nothing becomes the default of T. That is False for Boolean, 0 for Integer and
                ' Guid.Empty for Guid, but for String it is Nothing, not an empty string.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' True when a database is open; otherwise sets the error.
        ''' </summary>
        Private Function CheckDatabaseIsOpen() As Boolean
            ' Logging on to the host's framework counts as having a database open. Callers chain
            ' this with AndAlso or If, so no framework data is touched once the check fails.
            If m_oActApp.ActFramework.IsLoggedOn Then Return True
            SetError("No database is open.")
            Return False
        End Function

#End Region

#Region "Host and user"

        Public ReadOnly Property Name As String
            Get
                Return OnHost(Function() m_oActApp.ProductName)
            End Get
        End Property

        Public ReadOnly Property DatabaseIsOpen As Boolean
            Get
                ' This only reports the state. Unlike CheckDatabaseIsOpen, it sets no error when
                ' no database is open.
                Return OnHost(Function() m_oActApp.ActFramework.IsLoggedOn)
            End Get
        End Property

        ''' <summary>The current user's name; empty when no database is open.</summary>
        Public ReadOnly Property CurrentUser As String
            Get
                ' Tests IsLoggedOn directly, so a closed database yields an empty name without an
                ' error. CurrentUserID below sets one.
                Return OnHost(Function() If(m_oActApp.ActFramework.IsLoggedOn, m_oActApp.ActFramework.CurrentUser.DisplayName, String.Empty))
            End Get
        End Property

        Public ReadOnly Property CurrentUserID As Guid
            Get
                ' With no database open, this returns Guid.Empty and sets the "No database is
                ' open." error.
                Return OnHost(Function() If(CheckDatabaseIsOpen(), m_oActApp.ActFramework.CurrentUser.ID, Guid.Empty))
            End Get
        End Property

        ''' <summary>The open database's name; empty when none is open.</summary>
        Public ReadOnly Property CurrentDatabase As String
            Get
                Return OnHost(Function() If(m_oActApp.ActFramework.IsLoggedOn, m_oActApp.ActFramework.CurrentDatabase, String.Empty))
            End Get
        End Property

        ''' <summary>The server of the open database; empty when none is open.</summary>
        Public ReadOnly Property CurrentServer As String
            Get
                Return OnHost(Function() If(m_oActApp.ActFramework.IsLoggedOn, m_oActApp.ActFramework.CurrentHost, String.Empty))
            End Get
        End Property

#End Region

#Region "Lists and lookups"

        Public Sub ShowContactList(ByVal GuidList() As Guid)
            ' AndAlso stops before GetContactsByID when no database is open. The Boolean result
            ' only satisfies OnHost's Func and is discarded. An empty result reaches ShowList,
            ' which reports "No contact found."
            OnHost(Function() CheckDatabaseIsOpen() AndAlso ShowList(enmACTMainEntityType.etContact, m_oActApp.ActFramework.Contacts.GetContactsByID(Nothing, GuidList)))
        End Sub

        Public Sub ShowCompanyList(ByVal GuidList() As Guid)
            OnHost(Function() CheckDatabaseIsOpen() AndAlso ShowList(enmACTMainEntityType.etCompany, m_oActApp.ActFramework.Companies.GetCompaniesByID(Nothing, GuidList)))
        End Sub

        Public Sub ShowGroupList(ByVal GuidList() As Guid)
            OnHost(Function() CheckDatabaseIsOpen() AndAlso ShowList(enmACTMainEntityType.etGroup, m_oActApp.ActFramework.Groups.GetGroupsByID(Nothing, GuidList)))
        End Sub

        Public Sub ShowOpportunityList(ByVal GuidList() As Guid)
            OnHost(Function() CheckDatabaseIsOpen() AndAlso ShowList(enmACTMainEntityType.etOpportunity, m_oActApp.ActFramework.Opportunities.GetOpportunitiesByID(Nothing, GuidList)))
        End Sub

        ''' <summary>
        ''' Shows the contacts whose field (by display name, ignoring case) equals Value.
        ''' </summary>
        Public Sub LookupContacts(ByVal FieldName As String, ByVal Value As String)
            ' The lambda itself does not check the database; Lookup does that first and sets the
            ' error.
            OnHost(Function() Lookup(enmACTMainEntityType.etContact, FieldName, Value))
        End Sub

        Public Sub LookupCompanies(ByVal FieldName As String, ByVal Value As String)
            OnHost(Function() Lookup(enmACTMainEntityType.etCompany, FieldName, Value))
        End Sub

        Public Sub LookupGroups(ByVal FieldName As String, ByVal Value As String)
            OnHost(Function() Lookup(enmACTMainEntityType.etGroup, FieldName, Value))
        End Sub

        Public Sub LookupOpportunities(ByVal FieldName As String, ByVal Value As String)
            OnHost(Function() Lookup(enmACTMainEntityType.etOpportunity, FieldName, Value))
        End Sub

        Private Function Lookup(ByVal EntityType As enmACTMainEntityType, ByVal FieldName As String, ByVal Value As String) As Boolean
            Dim oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor = Nothing
            ' The comparison is fixed to equality; callers cannot choose another operator.
            Dim oOperator As Act.Framework.Lookups.OperatorEnum = Act.Framework.Lookups.OperatorEnum.Equals
            If Not CheckDatabaseIsOpen() Then Return False
            ' Descriptors are scanned in the host's order and the first matching display name
            ' wins. For example, "city" selects a field displayed as "City".
            For Each oDescriptor In GetFieldDescriptors(EntityType)
                ' String.Compare with ignoreCase True compares using the current culture.
                If String.Compare(oDescriptor.DisplayName, FieldName, True) = 0 Then
                    oField = oDescriptor
                    Exit For
                End If
            Next
            If oField Is Nothing Then
                SetError("Unable to find the field '{0}'.", FieldName)
                Return False
            End If
            With m_oActApp.ActFramework.Lookups
                Select Case EntityType
                    Case enmACTMainEntityType.etContact
                        ' The contact lookup passes two extra True arguments that the other kinds
                        ' do not take. Each lookup's result is turned into a record list by its
                        ' Get call with Nothing, and ShowList then displays it.
                        Return ShowList(EntityType, .LookupContactsReplace(Value, oOperator, oField, True, True).GetContacts(Nothing))
                    Case enmACTMainEntityType.etCompany
                        Return ShowList(EntityType, .LookupCompaniesReplace(Value, oOperator, oField).GetCompanies(Nothing))
                    Case enmACTMainEntityType.etGroup
                        Return ShowList(EntityType, .LookupGroupsReplace(Value, oOperator, oField).GetGroups(Nothing))
                    Case Else
                        Return ShowList(EntityType, .LookupOpportunitiesReplace(Value, oOperator, oField).GetOpportunities(Nothing))
                End Select
            End With
        End Function

        ''' <summary>
        ''' Makes the list the host's current list: one record opens in its detail view, more in
        ''' the list view. An empty list is an error and leaves the view as it is.
        ''' </summary>
        Private Function ShowList(ByVal EntityType As enmACTMainEntityType, ByVal List As Object) As Boolean
            ' List is typed Object, so Count and List(0) are bound late. If a list lacks them, the
            ' call throws, and OnHost turns that into an error.
            If List Is Nothing OrElse List.Count = 0 Then
                SetError("No {0} found.", EntityType.ToString.Substring(2).ToLower)
                Return False
            End If
            Select Case EntityType
                Case enmACTMainEntityType.etContact
                    ' Contacts and groups set the host's lookup and switch the view in opposite
                    ' order for one record versus several. Keep each branch's order as it is when
                    ' changing it.
                    If List.Count = 1 Then
                        m_oActApp.UILookupManager.LookupContacts(List)
                        m_oActApp.UIContactManager.ShowContact(List(0))
                    Else
                        m_oActApp.UIContactManager.ShowListView()
                        m_oActApp.UILookupManager.LookupContacts(List)
                    End If
                Case enmACTMainEntityType.etCompany
                    If List.Count = 1 Then
                        ' Companies are made current by assigning
                        ' ApplicationState.CurrentCompanyList, not through UILookupManager as
                        ' contacts and groups are.
                        m_oActApp.ApplicationState.CurrentCompanyList = List
                        m_oActApp.UICompanyManager.ShowCompany(List(0))
                    Else
                        m_oActApp.UICompanyManager.ShowListView()
                        m_oActApp.ApplicationState.CurrentCompanyList = List
                    End If
                Case enmACTMainEntityType.etGroup
                    If List.Count = 1 Then
                        m_oActApp.UILookupManager.LookupGroups(List)
                        m_oActApp.UIGroupManager.ShowGroup(List(0))
                    Else
                        m_oActApp.UIGroupManager.ShowListView()
                        m_oActApp.UILookupManager.LookupGroups(List)
                    End If
                Case Else
                    ' Opportunities always switch to the list view first. A single record is then
                    ' opened on top of that list.
                    m_oActApp.UIOpportunityManager.ShowListView()
                    m_oActApp.UILookupManager.LookupOpportunitiesSelected(Nothing, List)
                    If List.Count = 1 Then m_oActApp.UIOpportunityManager.ShowOpportunity(List(0))
            End Select
            Return True
        End Function

#End Region

#Region "Views"

        Public ReadOnly Property CurrentView As Integer
            Get
                ' OnHost's type is the enum, and its value widens to Integer here. After a failure
                ' the result is its default, 0, which equals NoView.
                Return OnHost(Function() GetCurrentView())
            End Get
        End Property

        Private Function GetCurrentView() As enmACTView
            ' With no current view at all, the result is NoView (0).
            If m_oActApp.CurrentView Is Nothing Then Return enmACTView.NoView
            ' TypeName gives the runtime class's simple name. Both opportunity views map to 9
            ' because the enum has only one opportunity member.
            Select Case TypeName(m_oActApp.CurrentView)
                Case "OpportunityDetailView", "OpportunityListView"
                    Return enmACTView.OpportunityView
                Case Else
                    Dim oView As enmACTView
                    ' For example, a view class named ContactListView parses to 2. A class name
                    ' that matches no member gives Unknown (10).
                    If [Enum].TryParse(TypeName(m_oActApp.CurrentView), oView) Then Return oView
                    Return enmACTView.Unknown
            End Select
        End Function

        Public ReadOnly Property CurrentViewDisplayName As String
            Get
                Return OnHost(Function() m_oActApp.CurrentViewName)
            End Get
        End Property

        ''' <summary>
        ''' Switches to a contact, company or group detail or list view, or to the opportunity list
        ''' view. True when the host then shows that view.
        ''' </summary>
        Public Function ChangeCurrentView(ByVal View As Integer) As Boolean
            Return OnHost(Function()
                              ' CType does not validate the number, so a value such as 42 falls to
                              ' Case Else just as 0, 7, 8 and 10 do.
                              Select Case CType(View, enmACTView)
                                  Case enmACTView.ContactDetailView : m_oActApp.UIContactManager.ShowDetailView()
                                  Case enmACTView.ContactListView : m_oActApp.UIContactManager.ShowListView()
                                  Case enmACTView.CompanyDetailView : m_oActApp.UICompanyManager.ShowDetailView()
                                  Case enmACTView.CompanyListView : m_oActApp.UICompanyManager.ShowListView()
                                  Case enmACTView.GroupDetailView : m_oActApp.UIGroupManager.ShowDetailView()
                                  Case enmACTView.GroupListView : m_oActApp.UIGroupManager.ShowListView()
                                  ' Only the opportunity list is opened. GetCurrentView maps that
                                  ' list back to 9, so the check below can succeed.
                                  Case enmACTView.OpportunityView : m_oActApp.UIOpportunityManager.ShowListView()
                                  Case Else
                                      SetError("Unable to change to the view {0}.", View)
                                      Return False
                              End Select
                              ' Success is judged by reading the view back. For example, asking
                              ' for 1 returns True only when the new view's class name parses to
                              ' ContactDetailView. A False result from here sets no error.
                              Return GetCurrentView() = View
                          End Function)
        End Function

        Public Sub RefreshCurrentView()
            OnHost(Function()
                       ' Returning True only satisfies OnHost's Func signature.
                       m_oActApp.RefreshCurrentView()
                       Return True
                   End Function)
        End Sub

        ''' <summary>The current contact's ID as text; empty (with an error) when there is none.</summary>
        Public Function GetGUID() As String
            ' With no database open, this returns an empty string along with the database error.
            Return OnHost(Function()
                              If Not CheckDatabaseIsOpen() Then Return String.Empty
                              If m_oActApp.ApplicationState.CurrentContact Is Nothing Then
                                  SetError("There is no current contact.")
                                  Return String.Empty
                              End If
                              ' Guid.ToString without arguments uses the hyphenated 32-digit
                              ' format.
                              Return m_oActApp.ApplicationState.CurrentContact.ID.ToString
                          End Function)
        End Function

#End Region

#Region "Fields"

        ''' <summary>
        ''' The order of this array defines the Index that GetFieldName and
        ''' GetFieldValueFromMainEntityByGUID take. Valid indexes run from 0 to GetFieldsCount minus
        ''' 1.
        ''' </summary>
        Private Function GetFieldDescriptors(ByVal EntityType As enmACTMainEntityType) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()
            With m_oActApp.ActFramework
                Select Case EntityType
                    Case enmACTMainEntityType.etContact : Return .Contacts.GetMutableEntityFieldDescriptors()
                    Case enmACTMainEntityType.etCompany : Return .Companies.GetMutableEntityFieldDescriptors()
                    Case enmACTMainEntityType.etGroup : Return .Groups.GetMutableEntityFieldDescriptors()
                    Case Else : Return .Opportunities.GetMutableEntityFieldDescriptors()
                End Select
            End With
        End Function

        Public Function GetFieldsCount(ByVal EntityType As enmACTMainEntityType) As Integer
            ' With no database open, the count is 0 and an error is set.
            Return OnHost(Function() If(CheckDatabaseIsOpen(), GetFieldDescriptors(EntityType).Length, 0))
        End Function

        ''' <summary>The field's table and column name, e.g. TBL_CONTACT.EDITDATE.</summary>
        Public Function GetFieldName(ByVal EntityType As enmACTMainEntityType, ByVal Index As Integer) As String
            ' An Index outside the array throws. OnHost reports the exception, and the result is
            ' then Nothing rather than an empty string.
            Return OnHost(Function() If(CheckDatabaseIsOpen(), GetFieldDescriptors(EntityType)(Index).Name, String.Empty))
        End Function

        ''' <summary>The field's value of the record as text; empty for no value or no record.</summary>
        Public Function GetFieldValueFromMainEntityByGUID(ByVal EntityType As enmACTMainEntityType, ByVal Index As Integer, ByVal ID As Guid) As String
            Return OnHost(Function()
                              If Not CheckDatabaseIsOpen() Then Return String.Empty
                              ' Wrapping the single ID in an array lets the same by-ID list calls
                              ' that ShowContactList and the others use serve here.
                              Dim aID() As Guid = {ID}
                              Dim oList As Object
                              With m_oActApp.ActFramework
                                  Select Case EntityType
                                      Case enmACTMainEntityType.etContact : oList = .Contacts.GetContactsByID(Nothing, aID)
                                      Case enmACTMainEntityType.etCompany : oList = .Companies.GetCompaniesByID(Nothing, aID)
                                      Case enmACTMainEntityType.etGroup : oList = .Groups.GetGroupsByID(Nothing, aID)
                                      Case Else : oList = .Opportunities.GetOpportunitiesByID(Nothing, aID)
                                  End Select
                              End With
                              ' No record has the ID. This error is what tells a missing record
                              ' apart from a field that is merely empty.
                              If oList.Count = 0 Then
                                  SetError("Unable to find the record {0}.", ID)
                                  Return String.Empty
                              End If
                              ' The descriptor reads its value from the found record. Index
                              ' selects the same field that GetFieldName reports for that index.
                              Dim oValue As Object = GetFieldDescriptors(EntityType)(Index).GetValue(oList(0))
                              ' Both Nothing and DBNull come back as an empty string, so an unset
                              ' field and an empty text look alike.
                              If oValue Is Nothing OrElse IsDBNull(oValue) Then Return String.Empty
                              Return oValue.ToString
                          End Function)
        End Function

#End Region

#Region "History"

        ''' <summary>
        ''' This does not wrap itself in OnHost; it is only called from inside OnHost lambdas. It
        ''' fetches the host's history types anew on each call, and an Index out of range throws
        ''' into OnHost's handler.
        ''' </summary>
        Private Function GetHistoryType(ByVal Index As Integer) As Act.Framework.History.HistoryType
            If Not CheckDatabaseIsOpen() Then Return Nothing
            Return m_oActApp.ActFramework.Histories.GetHistoryTypes()(Index)
        End Function

        Public Function GetHistoryTypesCount() As Integer
            Return OnHost(Function() If(CheckDatabaseIsOpen(), m_oActApp.ActFramework.Histories.GetHistoryTypes().Length, 0))
        End Function

        Public Function GetHistoryTypeName(ByVal Index As Integer) As String
            ' With no database open, the ?. yields Nothing as the name, and the database error is
            ' set.
            Return OnHost(Function() GetHistoryType(Index)?.Name)
        End Function

        Public Function GetHistoryTypeID(ByVal Index As Integer) As Integer
            ' With no database open, the ?. gives Nothing and If falls back to -1. Otherwise the
            ' type's ID is returned, which is what CreateContactHistory expects.
            Return OnHost(Function() If(GetHistoryType(Index)?.ID, -1))
        End Function

        Public Function GetHistoryTypeActivityName(ByVal Index As Integer) As String
            Return OnHost(Function() GetHistoryType(Index)?.ActivityTypeName)
        End Function

        Public Function GetHistoryTypeActivityID(ByVal Index As Integer) As Integer
            Return OnHost(Function() If(GetHistoryType(Index)?.ActivityTypeID, -1))
        End Function

        Public Function IsHistoryTypeUserRecordable(ByVal Index As Integer) As Boolean
            ' With no database open, the result is False.
            Return OnHost(Function() If(GetHistoryType(Index)?.IsUserRecordable, False))
        End Function

        ''' <summary>The regarding texts offered for the history type.</summary>
        Public Function GetHistoryTypePickListValues(ByVal Index As Integer) As String()
            ' With no database open, the result is Nothing rather than an empty array.
            Return OnHost(Function() GetHistoryType(Index)?.Regardings)
        End Function

        Public Sub CreateContactHistory(ByVal ContactGuid As Guid, ByVal HistoryTypeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date, ByVal Regarding As String, ByVal Details As String)
            OnHost(Function()
                       If Not CheckDatabaseIsOpen() Then Return False
                       ' HistoryTypeID is a history type ID, as from GetHistoryTypeID, not an
                       ' index into the types. All arguments are passed to the host unchanged.
                       m_oActApp.ActFramework.Histories.CreateHistory(ContactGuid, HistoryTypeID, StartDate, EndDate, Regarding, Details)
                       Return True
                   End Function)
        End Sub

        ''' <summary>
        ''' Records a completed call of the given duration, ending now, for the contact.
        ''' </summary>
        Public Sub RecordHistory(ByVal ContactGuid As Guid, ByVal Duration As TimeSpan)
            ' Local time is used. A Duration of 00:05:00 at 10:30 records a call from 10:25 to
            ' 10:30, with empty regarding and details.
            Dim dEnd As Date = Now
            CreateContactHistory(ContactGuid, cHistoryTypeCallCompleted, dEnd - Duration, dEnd, String.Empty, String.Empty)
        End Sub

#End Region

    End Class

End Namespace
