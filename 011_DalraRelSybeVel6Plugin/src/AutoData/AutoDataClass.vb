Namespace AutoData
    ''' <summary>
    ''' Runs an AutoData item's VB source with the NetScript engine: the source is wrapped in
    ''' ResAutoData's prefix and suffix code, compiled once and its main method is called with the
    ''' host application.
    ''' </summary>
    Public Class AutoDataClass
        Inherits ErrorHandling.BaseErrorMessage

        Private oActApp As Act.UI.ActApplication
        Private oActOpt As SybeVelManager

        Public Sub New(ByVal actApp As Act.UI.ActApplication, ByVal actOpt As SybeVelManager)
            MyBase.New()
            oActApp = actApp
            oActOpt = actOpt
        End Sub

        ''' <summary>
        ''' The assembly compiled by the last runAutoData(source); Nothing forces a new compile.
        ''' </summary>
        Public Property CompiledAssembly As System.Reflection.Assembly

        ''' <summary>
        ''' Compiles the source and runs it. Compiler errors are kept in ErrorMessage.
        ''' </summary>
        Public Sub runAutoData(ByVal sSourceCode As String)
            ClearError()
            CompiledAssembly = Nothing
            If String.IsNullOrEmpty(sSourceCode) Then
                SetError(ResAutoData.msgMisingVBCode)
                Exit Sub
            End If
            Dim aSeparators() As Char = ";,".ToCharArray()
            Dim lRefs As New List(Of String)(ActGlobal.GetListOfRefAssemblies(ResAutoData.constListOfRefAssemblies).Split(aSeparators, StringSplitOptions.RemoveEmptyEntries))
            Dim lImports As New List(Of String)(ResAutoData.constListOfImports.Split(aSeparators, StringSplitOptions.RemoveEmptyEntries))
            Dim oEngine As New DalraRel.NetScript.VBNetEngine()
            If Not oEngine.Compile(True, lRefs, ActGlobal.getRefAssemblyFolder(), True, lImports, ResAutoData.vbPrefixCode & sSourceCode & ResAutoData.vbSuffixCode,
                                   ResAutoData.vbMainClassName, ResAutoData.vbMainMethodName, New Object() {oActApp}, False, True) Then
                SetError(ResAutoData.msgErrorWhileRunningVBCode & vbNewLine & oEngine.ErrorMessage)
                Exit Sub
            End If
            CompiledAssembly = oEngine.CompiledAssembly
            runAutoData()
        End Sub

        ''' <summary>
        ''' Runs the compiled assembly's main method again.
        ''' </summary>
        Public Sub runAutoData()
            ClearError()
            If CompiledAssembly Is Nothing Then
                SetError(ResAutoData.msgMissingAssembly)
                Exit Sub
            End If
            Dim oType As Type = CompiledAssembly.GetType(ResAutoData.vbMainClassName)
            If oType Is Nothing Then
                SetError(ResAutoData.msgUnableToFindTypeXInCompiledAssembly, ResAutoData.vbMainClassName)
                Exit Sub
            End If
            Dim oMethod As System.Reflection.MethodInfo = oType.GetMethod(ResAutoData.vbMainMethodName, System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.IgnoreCase)
            If oMethod Is Nothing Then
                SetError(ResAutoData.msgUnableToFindMethodXInTypeY, ResAutoData.vbMainMethodName, ResAutoData.vbMainClassName)
                Exit Sub
            End If
            Try
                oMethod.Invoke(Nothing, New Object() {oActApp})
            Catch ex As System.Reflection.TargetInvocationException
                SetError(ex.InnerException, ResAutoData.msgErrorOccoured)
            End Try
        End Sub
    End Class
End Namespace
