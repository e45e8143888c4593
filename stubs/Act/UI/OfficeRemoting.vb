' Stand-in for the CRM host's API: the tcp port store (Act.Shared.Utilities) and the host's Office
' service (Act.UI.Remoting), served over .NET remoting on 127.0.0.1 for the Word add-in.

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels

Namespace Act.Shared.Utilities
    ''' <summary>The port recorded under a name ($HOME/.act-standin/ports.txt); a free port is picked and recorded the first time.</summary>
    Public Class TcpPortNumber
        Private ReadOnly _number As Integer

        Public Sub New(ByVal name As String)
            Dim file = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".act-standin", "ports.txt")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
            Using lockFile As New IO.FileStream(file & ".lock", IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.None, 1, IO.FileOptions.DeleteOnClose)
                Dim lines = If(IO.File.Exists(file), IO.File.ReadAllLines(file).ToList(), New List(Of String))
                Dim line = lines.FirstOrDefault(Function(l) l.StartsWith(name & "="))
                If line IsNot Nothing Then
                    _number = CInt(line.Substring(name.Length + 1))
                Else
                    Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                    l.Start()
                    _number = CType(l.LocalEndpoint, Net.IPEndPoint).Port
                    l.Stop()
                    lines.Add(name & "=" & _number)
                    IO.File.WriteAllLines(file, lines)
                End If
            End Using
        End Sub

        Public ReadOnly Property Number As Integer
            Get
                Return _number
            End Get
        End Property
    End Class
End Namespace

Namespace Act.UI.Remoting.Common
    ''' <summary>The host's service for its Office add-ins.</summary>
    Public Interface IOfficeAddin
        Function GetSaveDirectory(ByVal isTemplate As Boolean) As String
        Sub CreateContactHistory(ByVal documentId As String)
        Function GetContactFields() As String()
    End Interface
End Namespace

Namespace Act.UI.Remoting
    ''' <summary>The host's Office service: template and document folders, letter histories, the contact fields.</summary>
    Public Class OfficeAddinService
        Inherits MarshalByRefObject
        Implements Act.UI.Remoting.Common.IOfficeAddin

        Private Shared _channel As IChannel

        ''' <summary>Publishes the service (tcp://127.0.0.1:port/LibraryTab.soap, port from TcpPortNumber "InternetServicesLibraryTab").</summary>
        Public Shared Sub Start()
            If _channel IsNot Nothing Then Return
            Dim props As New Hashtable From {{"port", New Act.Shared.Utilities.TcpPortNumber("InternetServicesLibraryTab").Number}, {"bindTo", "127.0.0.1"}, {"name", "ActOfficeAddin"}}
            _channel = New Tcp.TcpChannel(props, Nothing, New BinaryServerFormatterSinkProvider With {.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full})
            ChannelServices.RegisterChannel(_channel, False)
            RemotingConfiguration.RegisterWellKnownServiceType(GetType(OfficeAddinService), "LibraryTab.soap", WellKnownObjectMode.Singleton)
        End Sub

        Public Shared Sub [Stop]()
            If _channel Is Nothing Then Return
            ChannelServices.UnregisterChannel(_channel)
            _channel = Nothing
        End Sub

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        ''' <summary>Runs on the host window's thread (remote calls arrive on pool threads).</summary>
        Private Shared Function OnHost(Of T)(f As Func(Of ActApplication, T)) As T
            Dim app = ActApplication.Instance
            If app Is Nothing OrElse Not app.ActFramework.IsLoggedOn Then Throw New InvalidOperationException("The host is not logged on to a database.")
            Try
                If app.IsHandleCreated AndAlso app.InvokeRequired Then Return DirectCast(app.Invoke(f, app), T)
            Catch ex As Reflection.TargetInvocationException
                Throw ex.InnerException
            End Try
            Return f(app)
        End Function

        ''' <summary>The letter template folder (isTemplate) or the documents folder, beside the database; ACT_TEMPLATE_FOLDER overrides the first.</summary>
        Public Function GetSaveDirectory(ByVal isTemplate As Boolean) As String Implements Act.UI.Remoting.Common.IOfficeAddin.GetSaveDirectory
            Return OnHost(Function(app)
                              Dim folder = If(isTemplate, Environment.GetEnvironmentVariable("ACT_TEMPLATE_FOLDER"), Nothing)
                              If String.IsNullOrEmpty(folder) Then folder = IO.Path.Combine(IO.Path.GetDirectoryName(app.ActFramework.DatabaseFile), If(isTemplate, "Templates", "Documents"))
                              IO.Directory.CreateDirectory(folder)
                              Return folder
                          End Function)
        End Function

        ''' <summary>Adds a "Letter Sent" history to the contact whose id the document carries.</summary>
        Public Sub CreateContactHistory(ByVal documentId As String) Implements Act.UI.Remoting.Common.IOfficeAddin.CreateContactHistory
            OnHost(Function(app)
                       Dim id As Guid
                       If Not Guid.TryParse(documentId, id) Then Throw New ArgumentException("No contact has the document id " & documentId)
                       app.ActFramework.Histories.CreateHistory(id, 20, DateTime.Now, DateTime.Now, "Letter", String.Empty)
                       app.RefreshLoadedViews()
                       Return True
                   End Function)
        End Sub

        ''' <summary>The display names of the open database's contact fields (for the Word adapter's field list).</summary>
        Public Function GetContactFields() As String() Implements Act.UI.Remoting.Common.IOfficeAddin.GetContactFields
            Return OnHost(Function(app) app.ActFramework.Contacts.GetContactFieldDescriptors().Select(Function(f) f.DisplayName).ToArray())
        End Function
    End Class
End Namespace
