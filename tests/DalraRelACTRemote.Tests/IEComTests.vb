Imports Microsoft.Win32

' 003's IECom.ACTApp as a web page uses it: created with no argument, it finds the host's URL in the
' registry and drives the host over TCP remoting on 127.0.0.1.
<Collection("Host")>
Public Class IEComTests

    ''' <summary>
    ''' Each GUID is 36 characters long; DoCommand1 takes several of them joined with no separator.
    ''' </summary>
    Private Const cContact1 As String = "00000000-0000-0000-0000-000000000001"
    Private Const cContact2 As String = "00000000-0000-0000-0000-000000000002"
    Private ReadOnly m_oHost As HostFixture

    Public Sub New(oHost As HostFixture)
        m_oHost = oHost
        ' xUnit builds a new instance for each test, so this restores the URL that the tests below
        ' delete or replace.
        m_oHost.PublishUrl()
    End Sub

    Private Function CurrentContactIDs() As String()
        ' Keys are turned into strings in the list's order, so the assertion checks the order as
        ' well as the contents.
        Return m_oHost.Host.ApplicationState.CurrentContactList.Keys.Select(Function(g) g.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub DoCommand1_ShowContactList_ShowsTheContactsInTheHostsListView()
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        ' Contact 1 is given twice, but it is shown once, in the order first seen: {1, 2}.
        oIECom.DoCommand1("ShowContactList", cContact1 & cContact2 & cContact1)

        Assert.False(oIECom.HasAnError, oIECom.ErrorMessage)
        Assert.Equal("ContactListView", TypeName(m_oHost.Host.CurrentView))
        Assert.Equal({cContact1, cContact2}, CurrentContactIDs())
    End Sub

    <Fact>
    Public Sub DoCommand2_LookupContacts_ShowsTheContactWithThatFieldValue()
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        ' The field is named by its display name in lower case.
        oIECom.DoCommand2("LookupContacts", "last name", "Huber")

        Assert.False(oIECom.HasAnError, oIECom.ErrorMessage)
        Assert.Equal("ContactDetailView", TypeName(m_oHost.Host.CurrentView))
        Assert.Equal("Maria Huber", m_oHost.Host.ApplicationState.CurrentContact.FullName)
    End Sub

    <Fact>
    Public Sub DoCommand2_LookupWithAnUnknownField_ReportsTheHostsError()
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        oIECom.DoCommand2("LookupCompanies", "Shoe Size", "42")

        ' The host's own message is passed through in ErrorMessage.
        Assert.Contains("Unable to find the field 'Shoe Size'.", oIECom.ErrorMessage)
    End Sub

    <Theory>
    <InlineData("1234", "not a multiple of 36")>
    <InlineData(cContact1 & "zzzzzzzz-zzzz-zzzz-zzzz-zzzzzzzzzzzz", "in position 2 is no GUID")>
    <InlineData("", "no GUIDs")>
    Public Sub DoCommand1_MalformedGuidList_IsAnErrorAndShowsNothing(sGuids As String, sError As String)
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()
        ' The group list is shown first, so the test can tell that a refused call left the view
        ' unchanged.
        m_oHost.Host.UIGroupManager.ShowListView()

        oIECom.DoCommand1("ShowContactList", sGuids)

        Assert.Contains(sError, oIECom.ErrorMessage)
        Assert.Equal("GroupListView", TypeName(m_oHost.Host.CurrentView))
    End Sub

    <Fact>
    Public Sub DoCommand_UnknownCommand_IsAnError()
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        ' An unknown command returns an empty string; ShowContactList is known only to DoCommand1,
        ' so DoCommand2 rejects it as well.
        Assert.Equal(String.Empty, oIECom.DoCommand1("Frobnicate", cContact1))
        Assert.Contains("Unknown command 'Frobnicate'.", oIECom.ErrorMessage)
        oIECom.DoCommand2("ShowContactList", cContact1, "")
        Assert.Contains("Unknown command 'ShowContactList'.", oIECom.ErrorMessage)
    End Sub

    <Fact>
    Public Sub KundenInfoValue_SetThenGet_RoundTripsThroughTheRegistry()
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        oIECom.DoCommand2("SetKIRegistryValue", "LastCustomer", "4711")

        Assert.Equal("4711", Registry.GetValue("HKEY_CURRENT_USER\Software\DalraRel\KundenInfo4\Values", "LastCustomer", Nothing))
        ' The get reads back what the set wrote under HKCU\Software\DalraRel\KundenInfo4\Values.
        Assert.Equal("4711", oIECom.DoCommand1("GetKIRegistryValue", "LastCustomer"))
        Assert.False(oIECom.HasAnError, oIECom.ErrorMessage)
    End Sub

    <Fact>
    Public Sub IsLoggedOn_WithTheHostRunning_IsTrueAndNamesTheDatabase()
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        Assert.True(oIECom.IsLoggedOn, oIECom.ErrorMessage)
        ' CurrentDatabase gives the database name "ActDemo", not the path of the temporary copy.
        Assert.Equal("ActDemo", oIECom.CurrentDatabase)
    End Sub

    <Fact>
    Public Sub IsLoggedOn_WithoutAPublishedUrl_IsFalseWithAnError()
        ' The key is gone only until the next test's constructor calls PublishUrl again.
        Registry.CurrentUser.DeleteSubKeyTree(HostFixture.RegistryKey, False)
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        Assert.False(oIECom.IsLoggedOn)
        Assert.Contains("Unable to get the URL", oIECom.ErrorMessage)
    End Sub

    <Fact>
    Public Sub IsLoggedOn_WhenNothingListensAtTheUrl_IsFalseWithAnError()
        ' Binding to port 0 and stopping at once yields a port that, right afterwards, nobody
        ' listens on.
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oListener.Start()
        Dim iPort As Integer = CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
        oListener.Stop()
        Dim sUrl As String = String.Format("tcp://127.0.0.1:{0}/SybeVel.ACTRemote_Tests", iPort)
        Registry.CurrentUser.CreateSubKey(HostFixture.RegistryKey).SetValue("RemotingURL", sUrl)
        Dim oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        Assert.False(oIECom.IsLoggedOn)
        ' The message contains "(NoName)" and the URL that could not be reached.
        Assert.Contains("(NoName)", oIECom.ErrorMessage)
        Assert.Contains(sUrl, oIECom.ErrorMessage)
    End Sub

End Class
