' Stand-in for the framework's Marshal where the files release COM objects: the COM libraries
' (ADOX, ADODB, JRO, TAPIEx, ...) are plain .NET stand-ins here, on which the framework's
' ReleaseComObject throws. Releasing a stand-in leaves no reference (0); a real COM object is handed
' on to the framework's Marshal. Linked as source so that it is preferred over mscorlib's type.
Namespace Global.System.Runtime.InteropServices
    Public NotInheritable Class Marshal
        Private Shared ReadOnly s_Framework As Type = GetType(Object).Assembly.GetType("System.Runtime.InteropServices.Marshal")

        Private Sub New()
        End Sub

        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            If o Is Nothing Then Throw New NullReferenceException()
            If Not o.GetType().IsCOMObject Then Return 0
            Return CInt(s_Framework.GetMethod("ReleaseComObject").Invoke(Nothing, New Object() {o}))
        End Function
    End Class
End Namespace
