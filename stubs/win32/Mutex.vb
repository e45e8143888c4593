' Stand-in for the named Mutex where the files use one to let a single instance run: Mono's named
' mutexes are not shared between processes. A named mutex here is an exclusive lock (flock) on a file
' named after it in the temp folder, which the system releases when the owning process ends.
' Linked as source, so it is preferred over mscorlib's type; an unnamed mutex is the framework's.
Imports System.Runtime.InteropServices

Namespace Global.System.Threading

    Public NotInheritable Class Mutex
        Implements IDisposable

        Private ReadOnly m_sPath As String
        Private m_oFile As IO.FileStream
        Private ReadOnly m_oLocal As Object

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function flock(ByVal fd As Integer, ByVal operation As Integer) As Integer
        End Function

        Public Sub New(ByVal initiallyOwned As Boolean, ByVal name As String)
            If String.IsNullOrEmpty(name) Then
                m_oLocal = Activator.CreateInstance(GetType(Object).Assembly.GetType("System.Threading.Mutex"), initiallyOwned)
            Else
                m_sPath = IO.Path.Combine(IO.Path.GetTempPath(), "mutex-" & name.Replace(IO.Path.DirectorySeparatorChar, "_"c))
                If initiallyOwned Then WaitOne(0, False)
            End If
        End Sub

        ''' <summary>True when this mutex got the lock within the time (-1: wait for it).</summary>
        Public Function WaitOne(ByVal millisecondsTimeout As Integer, ByVal exitContext As Boolean) As Boolean
            If m_oLocal IsNot Nothing Then Return CType(m_oLocal, WaitHandle).WaitOne(millisecondsTimeout, exitContext)
            If m_oFile IsNot Nothing Then Return True
            Dim oFile As New IO.FileStream(m_sPath, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            Dim oWatch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            Do
                If flock(oFile.SafeFileHandle.DangerousGetHandle().ToInt32(), 2 Or 4) = 0 Then   ' LOCK_EX Or LOCK_NB
                    m_oFile = oFile
                    Return True
                End If
                If millisecondsTimeout >= 0 AndAlso oWatch.ElapsedMilliseconds >= millisecondsTimeout Then Exit Do
                Thread.Sleep(10)
            Loop
            oFile.Dispose()
            Return False
        End Function

        Public Sub ReleaseMutex()
            If m_oLocal IsNot Nothing Then
                m_oLocal.GetType().GetMethod("ReleaseMutex").Invoke(m_oLocal, Nothing)
            ElseIf m_oFile IsNot Nothing Then
                m_oFile.Dispose()
                m_oFile = Nothing
            End If
        End Sub

        Public Sub Close()
            Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_oLocal IsNot Nothing Then
                CType(m_oLocal, IDisposable).Dispose()
            ElseIf m_oFile IsNot Nothing Then
                m_oFile.Dispose()
                m_oFile = Nothing
            End If
        End Sub

    End Class

End Namespace
