' 004's ACTApp on the host stand-in, called as 014's ACTApplication calls it (fields, views, history).
<Collection("Host")>
Public Class ACTAppTests

    ''' <summary>
    ''' This contact is in the sample database, and the tests below read and add to it; the
    ''' collection shares one fixture, so its histories and the host's view carry over from test to
    ''' test.
    ''' </summary>
    Private Shared ReadOnly s_oContact As New Guid("00000000-0000-0000-0000-000000000003")
    Private ReadOnly m_oHost As HostFixture
    Private ReadOnly m_oApp As DalraRel.ACTRemote.Remote.ACTApp

    Public Sub New(oHost As HostFixture)
        m_oHost = oHost
        ' The tests call the fixture's ACTApp directly, not through the remoting proxy.
        m_oApp = oHost.Remote
    End Sub

    <Fact>
    Public Sub FieldValueByGuid_FindsTheContactsEditDateByFieldName()
        Dim eContact = DalraRel.ACTRemote.Remote.ACTApp.enmACTMainEntityType.etContact
        ' The field's index is found by its name, so the test does not depend on the order of the
        ' host's field list.
        Dim iField As Integer = Enumerable.Range(0, m_oApp.GetFieldsCount(eContact)).First(Function(i) m_oApp.GetFieldName(eContact, i) = "TBL_CONTACT.EDITDATE")

        Dim sValue As String = m_oApp.GetFieldValueFromMainEntityByGUID(eContact, iField, s_oContact)

        Assert.Equal(New DateTime(2026, 12, 1, 10, 0, 0), DateTime.Parse(sValue))
        ' An unknown GUID gives an empty string and sets HasAnError instead of throwing.
        Assert.Equal(String.Empty, m_oApp.GetFieldValueFromMainEntityByGUID(eContact, iField, Guid.NewGuid()))
        Assert.True(m_oApp.HasAnError)
    End Sub

    <Fact>
    Public Sub ChangeCurrentView_SwitchesTheHostsViewOrRefusesAViewItCannotShow()
        ' View number 4 makes the host show its company list; 7 is refused, and CurrentView keeps
        ' the last view that was accepted.
        Assert.True(m_oApp.ChangeCurrentView(4))
        Assert.Equal("CompanyListView", TypeName(m_oHost.Host.CurrentView))
        Assert.Equal(4, m_oApp.CurrentView)

        Assert.False(m_oApp.ChangeCurrentView(7))
        Assert.True(m_oApp.HasAnError)
        Assert.Equal(4, m_oApp.CurrentView)
    End Sub

    <Fact>
    Public Sub ShowContactList_OfOneContact_MakesItTheCurrentContact()
        ' With only one GUID, the list view (1) opens and that contact becomes current, so GetGUID
        ' returns it.
        m_oApp.ShowContactList({s_oContact})

        Assert.Equal(1, m_oApp.CurrentView)
        Assert.Equal(s_oContact.ToString(), m_oApp.GetGUID())
    End Sub

    <Fact>
    Public Sub HistoryTypes_ListTheHostsTypesWithTheirActivityAndRegardings()
        Dim iCount As Integer = m_oApp.GetHistoryTypesCount()
        ' History types are found by ID, not by position: ID 1 is a completed call that users can
        ' record, and ID 3 is a field change that they cannot.
        Dim iCompleted As Integer = Enumerable.Range(0, iCount).First(Function(i) m_oApp.GetHistoryTypeID(i) = 1)
        Dim iFieldChanged As Integer = Enumerable.Range(0, iCount).First(Function(i) m_oApp.GetHistoryTypeID(i) = 3)

        Assert.Equal("Call Completed", m_oApp.GetHistoryTypeName(iCompleted))
        Assert.Equal("Call", m_oApp.GetHistoryTypeActivityName(iCompleted))
        Assert.True(m_oApp.IsHistoryTypeUserRecordable(iCompleted))
        Assert.Contains("Follow-up", m_oApp.GetHistoryTypePickListValues(iCompleted))
        Assert.False(m_oApp.IsHistoryTypeUserRecordable(iFieldChanged))
    End Sub

    <Fact>
    Public Sub CreateContactHistory_StoresTheHistoryOnTheContact()
        Dim dStart As New DateTime(2026, 12, 14, 9, 0, 0)

        m_oApp.CreateContactHistory(s_oContact, 17, dStart, dStart.AddMinutes(5), "Follow-up", "Left a message")

        ' The second argument shows ErrorMessage in the failure report.
        Assert.False(m_oApp.HasAnError, m_oApp.ErrorMessage)
        Dim oHistory = m_oHost.Host.ActFramework.Histories.GetHistories(s_oContact).Single(Function(h) h.Details = "Left a message")
        Assert.Equal(17, oHistory.HistoryTypeID)
        Assert.Equal("Follow-up", oHistory.Regarding)
        Assert.Equal(dStart.AddMinutes(5), oHistory.EndTime)
    End Sub

    <Fact>
    Public Sub RecordHistory_StoresACompletedCallOfThatDuration()
        ' The database is shared with the other tests in the collection, so the count is taken
        ' first and the test checks for one more.
        Dim iBefore As Integer = m_oHost.Host.ActFramework.Histories.GetHistories(s_oContact).Length

        m_oApp.RecordHistory(s_oContact, TimeSpan.FromMinutes(3))

        Dim oHistory = m_oHost.Host.ActFramework.Histories.GetHistories(s_oContact).Last()
        Assert.Equal(iBefore + 1, m_oHost.Host.ActFramework.Histories.GetHistories(s_oContact).Length)
        ' RecordHistory always stores type 1, and the span from start to end equals the duration
        ' that was passed.
        Assert.Equal(1, oHistory.HistoryTypeID)
        Assert.Equal(TimeSpan.FromMinutes(3), oHistory.EndTime - oHistory.StartTime)
    End Sub

    <Fact>
    Public Sub CreateContactHistory_ForAnUnknownContact_IsAnError()
        m_oApp.CreateContactHistory(Guid.NewGuid(), 1, Now, Now, "", "")

        Assert.True(m_oApp.HasAnError)
        ' This message is read from LastErrorMessage; the other tests read ErrorMessage.
        Assert.Contains("Unknown contact", m_oApp.LastErrorMessage)
    End Sub

    <Fact>
    Public Sub WithoutAnOpenDatabase_CallsAreErrors()
        ' A new ActApplication that has not logged on has no database, which leaves this ACTApp
        ' apart from the shared fixture.
        Dim oApp As New DalraRel.ACTRemote.Remote.ACTApp(New Act.UI.ActApplication)

        Assert.False(oApp.DatabaseIsOpen)
        Assert.Equal(String.Empty, oApp.CurrentDatabase)
        ' The call does not throw; its failure shows only in ErrorMessage.
        oApp.ShowContactList({s_oContact})
        Assert.Equal("No database is open.", oApp.ErrorMessage)
    End Sub

End Class
