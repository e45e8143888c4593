' Stand-in for the WMI query of System.Management (Mono's System.Management is not implemented: every
' query throws NotImplementedException). Answers "select ... from Win32_Process where Name="<file>"" (or
' an `or` list of such conditions) from this machine's processes (/proc): a process whose program file
' (or, for a program run by mono, whose assembly file) or process name (comm) has that name; GetOwner
' gives the owner's user name (/etc/passwd) and the machine name. Called members only. Linked as source
' where the files query WMI, so these types are preferred over System.Management's.
Namespace Global.System.Management

    Public Class ConnectionOptions
    End Class

    Public Class ManagementScope
        Public Sub New(ByVal path As String, ByVal options As ConnectionOptions)
        End Sub
    End Class

    Public Class ObjectQuery
        Friend ReadOnly QueryString As String
        Public Sub New(ByVal query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable
        Private ReadOnly m_Query As ObjectQuery

        Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
            m_Query = query
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(m_Query.QueryString, "^\s*select\s+.+\s+from\s+Win32_Process\s+where\s+Name\s*=\s*""([^""]*)""(\s+or\s+Name\s*=\s*""([^""]*)"")*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New NotSupportedException("Unsupported WMI query: " & m_Query.QueryString)
            Dim oNames = m.Groups(1).Captures.Cast(Of Text.RegularExpressions.Capture).Concat(m.Groups(3).Captures.Cast(Of Text.RegularExpressions.Capture)).Select(Function(c) c.Value).ToArray()
            Dim oFound As New Collections.Generic.List(Of ManagementObject)
            For Each sDir As String In IO.Directory.GetDirectories("/proc")
                Dim lPid As Integer
                If Not Integer.TryParse(IO.Path.GetFileName(sDir), lPid) Then Continue For
                Try
                    Dim sArgs() As String = IO.File.ReadAllText(sDir & "/cmdline").Split(ControlChars.NullChar)
                    Dim sProgram As String = IO.Path.GetFileName(sArgs(0))
                    If sProgram.StartsWith("mono") AndAlso sArgs.Length > 1 Then sProgram = IO.Path.GetFileName(sArgs(1))
                    Dim sComm As String = IO.File.ReadAllText(sDir & "/comm").Trim()
                    Dim sName As String = oNames.FirstOrDefault(Function(n) String.Equals(sProgram, n, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(sComm, n, StringComparison.OrdinalIgnoreCase))
                    If sName Is Nothing Then Continue For
                    Dim sUid As String = IO.File.ReadAllLines(sDir & "/status").First(Function(s) s.StartsWith("Uid:")).Split(New Char() {ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)(1)
                    oFound.Add(New ManagementObject(lPid, sName, sUid))
                Catch ex As IO.IOException
                    ' (the process has ended meanwhile)
                End Try
            Next
            Return New ManagementObjectCollection(oFound)
        End Function
        ''' <summary>Nothing to release here (the real type frees its COM objects).</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Implements Collections.IEnumerable, IDisposable
        Private ReadOnly m_Objects As Collections.Generic.List(Of ManagementObject)
        Friend Sub New(ByVal objects As Collections.Generic.List(Of ManagementObject))
            m_Objects = objects
        End Sub
        Public Function GetEnumerator() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return m_Objects.GetEnumerator()
        End Function
        ''' <summary>Nothing to release here (the real type frees its COM objects).</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A Win32_Process instance: ProcessId, Handle, Name; GetOwner.</summary>
    Public Class ManagementObject
        Implements IDisposable
        Private ReadOnly m_Pid As Integer
        Private ReadOnly m_Name, m_Uid As String

        Friend Sub New(ByVal pid As Integer, ByVal name As String, ByVal uid As String)
            m_Pid = pid : m_Name = name : m_Uid = uid
        End Sub

        Public Function GetPropertyValue(ByVal propertyName As String) As Object
            Select Case propertyName.ToLowerInvariant()
                Case "processid" : Return CUInt(m_Pid)
                Case "handle" : Return m_Pid.ToString()
                Case "name" : Return m_Name
            End Select
            Throw New NotSupportedException("Unsupported Win32_Process property: " & propertyName)
        End Function

        ''' <summary>GetOwner: args(0) the user name, args(1) the domain (this machine); returns 0 (success).</summary>
        Public Function InvokeMethod(ByVal methodName As String, ByVal args() As Object) As Object
            If Not String.Equals(methodName, "GetOwner", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("Unsupported Win32_Process method: " & methodName)
            For Each sLine As String In IO.File.ReadAllLines("/etc/passwd")
                Dim sParts() As String = sLine.Split(":"c)
                If sParts.Length > 2 AndAlso sParts(2) = m_Uid Then args(0) = sParts(0)
            Next
            args(1) = Environment.MachineName
            Return CUInt(0)
        End Function
        ''' <summary>Nothing to release here (the real type frees its COM objects).</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
