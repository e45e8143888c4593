Imports System.Collections.Generic
Imports DalraRel.NetScript

' VBNetEngine's jobs: Run (both overloads) returns the named Shared method's result as text;
' Compile + GetCompilerErrors report each error's row (counted in the caller's script), column,
' number, text and source line; errors while running land in ErrorMessage.
Public Class VBNetEngineTests

    ''' <summary>
    ''' The comment line is what gives the script System.Xml.Linq; the reference arguments of Run
    ''' stay empty.
    ''' </summary>
    Private Const sScript As String =
        "' AddReference(""System.Xml.Linq"")" & vbCrLf &
        "Public Class Script" & vbCrLf &
        "    Public Shared Function Main(ByVal a As String, ByVal b As String) As String" & vbCrLf &
        "        Return New System.Xml.Linq.XElement(""sum"", CInt(a) + CInt(b)).ToString()" & vbCrLf &
        "    End Function" & vbCrLf &
        "End Class"

    <Fact>
    Public Sub Run_ReturnsTheResultOfTheNamedMethod()
        Dim oEngine As New VBNetEngine
        ' "main" finds Main, so the method lookup ignores case; CInt("2") + CInt("3") gives the 5
        ' inside the element.
        Assert.Equal("<sum>5</sum>", oEngine.Run(True, "", "", True, "", sScript, "Script", "main", New Object() {"2", "3"}, False))
        ' ErrorMessage is the assertion message, so a failed run shows its reason.
        Assert.False(oEngine.HasAnError, oEngine.ErrorMessage)
        ' The list overload with an import of its own, the script using it unqualified.
        Dim sCode As String = "Public Class S" & vbCrLf & "    Public Shared Function Go() As String" & vbCrLf &
                              "        Return Path.GetExtension(""a.vb"")" & vbCrLf & "    End Function" & vbCrLf & "End Class"
        ' The list overload takes references and imports as lists; the "System.IO" import lets
        ' Path resolve unqualified, and Nothing passes no arguments to Go.
        Assert.Equal(".vb", oEngine.Run(True, New List(Of String), "", True, New List(Of String) From {"System.IO"}, sCode, "S", "Go", Nothing, False))
    End Sub

    <Fact>
    Public Sub Compile_ReportsErrorsWithRowColumnNumberAndLine()
        Dim oEngine As New VBNetEngine
        Dim sCode As String = "Public Class Script" & vbCrLf & "    Public Shared Function Main() As String" & vbCrLf &
                              "        Return undeclaredName" & vbCrLf & "    End Function" & vbCrLf & "End Class"
        Assert.False(oEngine.Compile(True, New List(Of String), "", True, New List(Of String), sCode, "Script", "Main", Nothing, False, True))
        Assert.True(oEngine.HasAnError)
        Dim sErrors As String = oEngine.GetCompilerErrors()
        Assert.Contains("1 error(s)", sErrors)
        ' Row 3 is the script's own third line; column 16 is 1-based, as eight spaces and "Return
        ' " take 15 characters before the name.
        Assert.Contains("(row 3, column 16) BC30451", sErrors)
        Assert.Contains("undeclaredName", sErrors)
        ' The report also quotes the failing source line after its row.
        Assert.Contains("Row 3:         Return undeclaredName", sErrors)
        ' Run gives an empty result and the same report.
        Assert.Equal("", oEngine.Run(True, "", "", True, "", sCode, "Script", "Main", Nothing, False))
        Assert.Contains("BC30451", oEngine.ErrorMessage)
    End Sub

    <Fact>
    Public Sub Compile_ReportsTheCharacterColumnOnATabIndentedLine()
        Dim oEngine As New VBNetEngine
        Dim sCode As String = "Public Class Script" & vbCrLf & vbTab & "Public Shared Function Main() As Integer" & vbCrLf &
                              vbTab & vbTab & "Return 1 +* 2" & vbCrLf & vbTab & "End Function" & vbCrLf & "End Class"
        Assert.False(oEngine.Compile(True, New List(Of String), "", True, New List(Of String), sCode, "Script", "Main", Nothing, False, True))
        ' The column counts characters with each tab as one: two tabs and "Return 1 +" make 12, so
        ' 13 points at the "*".
        Assert.Contains("(row 3, column 13) BC30201", oEngine.GetCompilerErrors())
    End Sub

    <Fact>
    Public Sub Run_ReportsWhatTheScriptThrowsAndAMissingMethod()
        Dim oEngine As New VBNetEngine
        Dim sCode As String = "Public Class Script" & vbCrLf & "    Public Shared Function Main() As String" & vbCrLf &
                              "        Throw New InvalidOperationException(""no customer"")" & vbCrLf & "    End Function" & vbCrLf & "End Class"
        ' An exception thrown by the script is caught: Run returns "" and the message goes to
        ' ErrorMessage.
        Assert.Equal("", oEngine.Run(True, "", "", True, "", sCode, "Script", "Main", Nothing, False))
        Assert.Contains("no customer", oEngine.ErrorMessage)
        ' The same engine is reused; a wrong method name and then a wrong class name each give
        ' their own message.
        Assert.Equal("", oEngine.Run(True, "", "", True, "", sCode, "Script", "Other", Nothing, False))
        Assert.Contains("The method 'Other' can't be found in the class 'Script'", oEngine.ErrorMessage)
        Assert.Equal("", oEngine.Run(True, "", "", True, "", sCode, "NoClass", "Main", Nothing, False))
        Assert.Contains("The type 'NoClass' can't be found", oEngine.ErrorMessage)
    End Sub

End Class
