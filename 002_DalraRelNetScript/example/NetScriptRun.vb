' The NetScript library's example: runs one script file through VBNetEngine and prints its
' result, or the engine's error text (compiler errors with row, column and number).
' Usage: NetScriptRun <script.vb> <MainClass> <MainMethod> [parameter ...]
Module NetScriptRun

    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 3 Then
            Console.Error.WriteLine("Usage: NetScriptRun <script.vb> <MainClass> <MainMethod> [parameter ...]")
            Return 2
        End If

        Dim oEngine As New DalraRel.NetScript.VBNetEngine
        Dim oParameters() As Object = Args.Skip(3).Cast(Of Object)().ToArray()
        Dim sResult As String = oEngine.Run(True, String.Empty, String.Empty, True, String.Empty,
                                            IO.File.ReadAllText(Args(0)), Args(1), Args(2), oParameters, False)
        If oEngine.HasAnError Then
            Console.Error.WriteLine(oEngine.ErrorMessage)
            Return 1
        End If
        Console.WriteLine(sResult)
        Return 0
    End Function

End Module
