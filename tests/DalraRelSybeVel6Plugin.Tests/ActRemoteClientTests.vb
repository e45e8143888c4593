' 011's ActRemote with a client in an application domain of its own, which reads Mono's file registry
' with its own cache as another process does: 003's ACTApp, as a web page uses it.
Public Class ActRemoteClientTests

    Public Class Client
        Inherits MarshalByRefObject
        Private ReadOnly m_oIECom As New DalraRel.ACTRemote.IECom.ACTApp()

        ''' <summary>Empty when the client reaches the logged-on host, else its error.</summary>
        Public Function LoggedOn() As String
            Return If(m_oIECom.IsLoggedOn, "", m_oIECom.ErrorMessage)
        End Function
    End Class

    ''' <summary>Asks from another thread, while the host's window answers.</summary>
    Private Shared Function Ask(ByVal oClient As Client) As String
        Dim sAnswer As String = Nothing
        Dim oThread As New Threading.Thread(Sub() sAnswer = oClient.LoggedOn())
        oThread.Start()
        While oThread.IsAlive
            Application.DoEvents()
        End While
        Return sAnswer
    End Function

    ''' <summary>
    ''' A client started right after the host's logon reaches the host; after the host is
    ''' restarted (on a new port), the same client reaches it again once its old connection has
    ''' failed.
    ''' </summary>
    <Fact>
    Public Sub ClientReachesTheHostAtOnceAndAfterTheHostsRestart()
        Dim oDomain As AppDomain = AppDomain.CreateDomain("Client", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Using h As New TestHost()
                h.LogOn()
                h.ActivatePart("_ActRemote")
                Dim oClient As Client = CType(oDomain.CreateInstanceAndUnwrap(GetType(Client).Assembly.FullName, GetType(Client).FullName), Client)
                Assert.Equal("", Ask(oClient))

                h.Quit()
                h.Start()
                h.LogOn()
                h.ActivatePart("_ActRemote")
                Assert.Contains("Connection refused", Ask(oClient))
                Assert.Equal("", Ask(oClient))
            End Using
        Finally
            AppDomain.Unload(oDomain)
        End Try
    End Sub

    ''' <summary>
    ''' A custom port that another program already holds: the host can't start, and activate
    ''' reports it (the registry check that follows keeps the host's error).
    ''' </summary>
    <Fact>
    Public Sub PortInUseIsReported()
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oListener.Start()
        Try
            Using h As New TestHost()
                h.LogOn()
                Dim oRemote As DalraRel.SybeVel6.Plugin.ActRemote.ActRemoteClass = CType(GetType(DalraRel.SybeVel6.Plugin.SybeVelManager).GetField("_ActRemote", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(h.Manager), DalraRel.SybeVel6.Plugin.ActRemote.ActRemoteClass)
                oRemote.HasCustomPort = True
                oRemote.CustomPortNumber = CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
                oRemote.activate()
                Assert.Contains(DalraRel.SybeVel6.Plugin.ActRemote.ResActRemote.KeineRemoteInitialisierung, oRemote.ErrorManager.ErrorText)
            End Using
        Finally
            oListener.Stop()
        End Try
    End Sub

End Class
