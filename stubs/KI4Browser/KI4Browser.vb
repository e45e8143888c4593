' Stand-in for the KundenInfo browser (KI4Browser.exe), a program of its own that 011's kundeninfo:
' browser tabs start and that is not here: a small window that lists the command line of each start
' (-b <url> <view> shows, -r <url> <view> refreshes). The first start opens the window; a later start
' hands its command line to it and ends; -q closes it. With KI4BROWSER_STANDIN_LOG set, each command
' line shown is also appended to that file.
Public Class KI4Browser
    Inherits WindowsFormsApplicationBase

    Private ReadOnly m_oCommands As New ListBox With {.Dock = DockStyle.Fill}

    Public Shared Sub Main(ByVal args As String())
        Call New KI4Browser().Run(args)
    End Sub

    Public Sub New()
        IsSingleInstance = True
    End Sub

    Protected Overrides Function OnStartup(ByVal e As StartupEventArgs) As Boolean
        Return e.CommandLine.FirstOrDefault() <> "-q" ' (none runs that could quit)
    End Function

    Protected Overrides Sub OnCreateMainForm()
        MainForm = New Form With {.Text = "KI4Browser (stand-in)", .Width = 640, .Height = 240}
        MainForm.Controls.Add(m_oCommands)
        ShowCommand(CommandLineArgs)
    End Sub

    Protected Overrides Sub OnStartupNextInstance(ByVal e As StartupNextInstanceEventArgs)
        ShowCommand(e.CommandLine)
    End Sub

    Private Sub ShowCommand(ByVal args As IList(Of String))
        Dim sLog As String = Environment.GetEnvironmentVariable("KI4BROWSER_STANDIN_LOG")
        If Not String.IsNullOrEmpty(sLog) Then IO.File.AppendAllText(sLog, String.Join(" ", args) & vbLf)
        If args.FirstOrDefault() = "-q" Then MainForm.Close() Else m_oCommands.Items.Add(String.Join(" ", args))
    End Sub
End Class
