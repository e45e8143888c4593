Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports Microsoft.Win32

' The host stand-in logged on to a copy of its sample database, with its ACTApp published over TCP
' remoting on 127.0.0.1 and the URL written where 003 and 014 look for it (as 011's RemotingHost does).
Public Class HostFixture
    Implements IDisposable

    ''' <summary>
    ''' IEComTests delete and rewrite this key, so it is public.
    ''' </summary>
    Public Const RegistryKey As String = "SOFTWARE\DalraRel\Remoting\SybeVel.ACTRemote"
    Public ReadOnly Host As New Act.UI.ActApplication
    Public ReadOnly Remote As DalraRel.ACTRemote.Remote.ACTApp
    Public ReadOnly Url As String
    Private ReadOnly m_oChannel As TcpServerChannel

    Public Sub New()
        ' The host logs on to a temporary copy, so that histories added by the tests never change
        ' SampleDatabase.xml.
        Dim sDatabase As String = IO.Path.Combine(IO.Path.GetTempPath(), "ACTRemoteTests-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleDatabase.xml"), sDatabase)
        Host.LogOn(sDatabase, "Clara Hummel", "")
        Remote = New DalraRel.ACTRemote.Remote.ACTApp(Host)
        Dim oProperties As New Hashtable From {{"name", "ACTRemoteTests"}, {"port", 0}, {"rejectRemoteRequests", True}, {"machineName", "127.0.0.1"}}
        m_oChannel = New TcpServerChannel(oProperties, New BinaryServerFormatterSinkProvider())
        ChannelServices.RegisterChannel(m_oChannel, False)
        RemotingServices.Marshal(Remote, "SybeVel.ACTRemote_Tests")
        ' The URL comes from the channel itself, so it carries the port the system chose.
        Url = m_oChannel.GetChannelUri() & "/SybeVel.ACTRemote_Tests"
        PublishUrl()
    End Sub

    ''' <summary>
    ''' This method is public so that each IEComTests instance can put the value back after a test
    ''' deleted or overwrote it.
    ''' </summary>
    Public Sub PublishUrl()
        Registry.CurrentUser.CreateSubKey(RegistryKey).SetValue("RemotingURL", Url)
    End Sub

    ''' <summary>
    ''' The object is disconnected before its channel is removed, and the published URL is deleted
    ''' last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemotingServices.Disconnect(Remote)
        ChannelServices.UnregisterChannel(m_oChannel)
        Registry.CurrentUser.DeleteSubKeyTree(RegistryKey, False)
    End Sub
End Class

''' <summary>
''' xUnit makes one HostFixture for every class in the "Host" collection and disposes of it after
''' the last of their tests.
''' </summary>
<CollectionDefinition("Host")>
Public Class HostCollection
    Implements ICollectionFixture(Of HostFixture)
End Class
