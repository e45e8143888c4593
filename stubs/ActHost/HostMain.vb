' Host start of the CRM host stand-in (stubs/Act): loads the plug-in assemblies given on the command
' line, logs on to the sample database and shows the host window.
'   mono ActHost.exe [--database file.xml] [--user "Clara Hummel"] plugin.dll ...
' Without --database the sample database is copied once to $HOME/.act-standin/ActDemo.xml and used there.

Public Module HostMain
    Private Declare Function prctl Lib "libc" (ByVal [option] As Integer, ByVal name As String, ByVal arg3 As IntPtr, ByVal arg4 As IntPtr, ByVal arg5 As IntPtr) As Integer

    <STAThread>
    Public Function Main(args As String()) As Integer
        ' The process goes by one of the host's program names (PR_SET_NAME), as the clients look for it (TipTap's ACTApplication).
        prctl(15, "act8.exe", IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        Dim database As String = Nothing
        Dim user = "Clara Hummel"
        Dim plugins As New List(Of String)
        Dim i = 0
        Do While i < args.Length
            Select Case args(i)
                Case "--database" : i += 1 : database = args(i)
                Case "--user" : i += 1 : user = args(i)
                Case Else : plugins.Add(args(i))
            End Select
            i += 1
        Loop
        If database Is Nothing Then
            database = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".act-standin", "ActDemo.xml")
            If Not IO.File.Exists(database) Then
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(database))
                IO.File.Copy(Act.Framework.ActFramework.SampleDatabasePath, database)
            End If
        End If

        Application.EnableVisualStyles()
        Dim app As New Act.UI.ActApplication
        For Each p In plugins
            Console.WriteLine("Loaded {0} plug-in(s) from {1}", app.LoadPluginAssembly(p), p)
        Next
        app.LogOn(database, user, "")
        Console.WriteLine("Logged on to {0} as {1}", database, user)
        Act.UI.Remoting.OfficeAddinService.Start()
        Application.Run(app)
        Return 0
    End Function
End Module
