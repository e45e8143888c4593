' Compiles a snippet of VB.NET source at runtime through the CodeDom VB provider and runs one
' named method of the result, collecting readable error text through the inherited error-message
' members. Run drives the flow: it calls Compile, which prepends Imports lines, gathers references
' from the default list, the caller's list and AddReference comments in the code, resolves each
' through FullReference and compiles. Run then finds the class, invokes the first method whose
' name matches without regard to case, and returns its result as a string. The compiler results,
' assembled source and header line count stay in fields so GetCompilerErrors can map compiler line
' numbers back to the caller's code.
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections.Generic

''' <summary>
''' Inherits SetError, ClearError and HasAnError, so every public operation here reports failure
''' through ErrorMessage rather than by throwing; callers must check HasAnError because Run returns
''' an empty string both on failure and on a Nothing result.
''' </summary>
Public Class VBNetEngine
	Inherits BaseErrorMessage

	''' <summary>
	''' The full source handed to the compiler, Imports header included, kept so GetCompilerErrors
	''' can quote the offending line.
	''' </summary>
	Private m_sAssemblyCode As String = String.Empty
       ''' <summary>
       ''' Reused builder for the assembled source; Compile empties it at the start of every call.
       ''' </summary>
       Private m_oAssemblyCode As New StringBuilder
	''' <summary>
	''' Results of the latest compilation; Nothing before the first compile, after a provider or
	''' parameter failure, or when CompileAssemblyFromSource throws.
	''' </summary>
	Private m_oCompilerResults As CompilerResults = Nothing
	''' <summary>
	''' Number of Imports lines prepended ahead of the caller's code, subtracted from compiler line
	''' numbers to report rows relative to that code.
	''' </summary>
	Private m_lHeaderOffset As Integer = 0
	Private m_oRegExImports As Regex
	Private m_oRegExReferences As Regex
	Private m_oDefaultAssemblyList As List(Of String)
	Private m_oDefaultImportsList As List(Of String)
       ''' <summary>
       ''' Temp files that still existed after a delete attempt, usually because they were locked.
       ''' </summary>
       Private m_oOldTempFiles As New List(Of String)
       'Assembly Name.Class Name; Row Number; Column Number; ErrorMessage
       Private m_oDebugErrors As New List(Of CompilerError)

       ''' <summary>
       ''' Builds the reference-comment regex once and splits the semicolon-separated default
       ''' strings into lists used by every later Compile.
       ''' </summary>
       Sub New()
           Dim sPattern As String

           ' Matches comment lines such as ' AddReference("MyLib"); with ExplicitCapture only the
           ' named Reference group is captured, so for that line GetReferencesFromCode yields
           ' MyLib.
           sPattern = "^(\s*'\s*(AddReference\s*\(\s*(""\s*(?<Reference>[0-9A-Za-z_/]+[^)]*)""\s*\,?)+\))|(.*)\s*)+"

           m_oRegExReferences = New Regex(sPattern, RegexOptions.IgnoreCase Or _
                                           RegexOptions.Multiline Or _
                                           RegexOptions.ExplicitCapture Or _
                                           RegexOptions.Compiled)

           m_oDefaultAssemblyList = ConvertStringToListOfString(Me.DefaultVBReferences)
           m_oDefaultImportsList = ConvertStringToListOfString(Me.DefaultVBImports)

       End Sub


       ''' <summary>
       ''' Returns the same list instance Compile reads, so changes made by a caller alter the
       ''' references used by later compiles.
       ''' </summary>
       Public ReadOnly Property DefaultVBReferenceList() As List(Of String)
           Get
               Return m_oDefaultAssemblyList
           End Get
       End Property

       Public ReadOnly Property DefaultVBReferences() As String
           Get
               ' Seven semicolon-separated assembly names; Compile adds .dll to the names lacking
               ' it, e.g. System.XML becomes System.XML.dll before FullReference resolves it.
               Return "Microsoft.VisualBasic;System;System.Data;System.Deployment;System.Drawing;System.Windows.Forms;System.XML"
           End Get
       End Property

       Public ReadOnly Property DefaultVBImportList() As List(Of String)
           Get
               Return m_oDefaultImportsList
           End Get
       End Property

       Public ReadOnly Property DefaultVBImports() As String
           Get
               ' Eight namespaces; when the default import list is used these become the first
               ' eight header lines and count toward CodeLineOffset.
               Return "Microsoft.VisualBasic;System;System.Collections;System.Collections.Generic;System.Data;System.Drawing;System.Diagnostics;System.Windows.Forms"
           End Get
       End Property

       Public ReadOnly Property AssemblyCode() As String
           Get
               Return m_sAssemblyCode
           End Get
       End Property


       ''' <summary>
       ''' Gives Nothing instead of failing when no compilation has produced results.
       ''' </summary>
       Public ReadOnly Property CompiledAssembly() As Assembly
           Get
               If m_oCompilerResults Is Nothing OrElse m_oCompilerResults.CompiledAssembly Is Nothing Then
                   Return Nothing
               End If
               Return m_oCompilerResults.CompiledAssembly
           End Get
       End Property


       Public ReadOnly Property CompilerResults() As CompilerResults
           Get
               Return m_oCompilerResults
           End Get
       End Property


       Public ReadOnly Property CodeLineOffset() As Integer
           Get
               Return m_lHeaderOffset
           End Get
       End Property

       ''' <summary>
       ''' Holt sich die Liste der alten Temp Files
       ''' </summary>
       Public ReadOnly Property OldTempFiles() As List(Of String)
           Get
               Return m_oOldTempFiles
           End Get
       End Property

       ''' <summary>
       ''' Compiliert den Code und liefert True oder False darauf hin.
       ''' </summary>
       ''' <param name="bUseDefaultReferenceList">Soll die Standartliste benutzt werden</param>
       ''' <param name="AssemblyList">Liste von Assemblys</param>
       ''' <param name="bUseDefaultImportList">Soll die Standartliste benutzt werden</param>
       ''' <param name="ImportList">Liste von Namespace</param>
       ''' <param name="VBCode">Code, der compiliert werden soll</param>
       ''' <param name="MainClassName">Der zu suchende MainClass namen</param>
       ''' <param name="MainMethodName">Der zu suchende MainMethod namen</param>
       ''' <param name="ParameterValues">Die übergebenen Parameter</param>
       ''' <param name="bDontSetCompilerErrors">Sollen Compilerfehler weitergeleitet werden?</param>
       ''' <param name="bCompileInMemory">Soll das Programm im Arbeitsspeicher compiliert werden?</param>
       Public Function Compile(ByVal bUseDefaultReferenceList As Boolean, ByVal AssemblyList As List(Of String), ByVal sRefAssemblyFolder As String, ByVal bUseDefaultImportList As Boolean, ByVal ImportList As List(Of String), ByVal VBCode As String, ByVal MainClassName As String, ByVal MainMethodName As String, ByVal ParameterValues() As Object, ByVal bDontSetCompilerErrors As Boolean, ByVal bCompileInMemory As Boolean) As Boolean
           Dim i As Integer
           Dim oCodeProvider As Microsoft.VisualBasic.VBCodeProvider
           Dim vbNetCompilerParam As CodeDom.Compiler.CompilerParameters
           Dim pvSettings As System.Collections.Generic.Dictionary(Of String, String)
           Dim vbNetEngineCompilerDirectoryPath As String

           ' Clears the previous message first, since SetError appends to any text already stored.
           Call ClearError()

           ' On efface tous les fichiers temporaires du répertoire courant mais uniquement si
           ' ceux-ci ne sont plus utilisés. Sinon leur suppression sera tentée à un appel ultérieur
           ' de la routine.
           Call RemoveTempFiles()

           ' From here on, every early exit leaves the function returning False with an error set.
           Compile = False
           ' Resets the offset before it is counted up again, one per Imports line appended below.
           m_lHeaderOffset = 0

           ' Drops the previous results only after RemoveTempFiles has used them to delete the
           ' files of the last compile.
           m_oCompilerResults = Nothing
           m_oAssemblyCode.Length = 0

           If bUseDefaultImportList Then
               With m_oAssemblyCode
                   For i = 0 To m_oDefaultImportsList.Count - 1
                       .AppendLine(String.Format("Imports {0}", m_oDefaultImportsList(i)))

                       m_lHeaderOffset += 1
                   Next
               End With
           End If

           With m_oAssemblyCode
               For i = 0 To ImportList.Count - 1
                   .AppendLine(String.Format("Imports {0}", ImportList(i)))

                   m_lHeaderOffset += 1
               Next
               ' The caller's code follows the header directly; no line break is added, so each
               ' AppendLine above accounts for exactly one header line.
               .Append(VBCode)
           End With

           ' Snapshot of the complete source, used for compiling and later for quoting error
           ' lines.
           m_sAssemblyCode = m_oAssemblyCode.ToString

           'CompilerDirectoryPath = path of compilers
           vbNetEngineCompilerDirectoryPath = "C:\VBCTest\Microsoft.Net.Compilers.2.10.0\toolsX"

           pvSettings = New System.Collections.Generic.Dictionary(Of String, String)
           ' The provider receives the CompilerDirectoryPath option only when that directory
           ' exists; otherwise the provider is created with an empty settings dictionary.
           If System.IO.Directory.Exists(vbNetEngineCompilerDirectoryPath) Then
               pvSettings.Add("CompilerDirectoryPath", vbNetEngineCompilerDirectoryPath)
           End If

           Try
               oCodeProvider = New Microsoft.VisualBasic.VBCodeProvider(pvSettings)
           Catch ex As Exception
               SetError(ex, VBNetEngineResource.errCantCreateVBCodeProvider)
               Exit Function
           End Try


           Try
               vbNetCompilerParam = New CompilerParameters
           Catch ex As Exception
               SetError(ex, VBNetEngineResource.errCantCreateCompilerParameter)
               Exit Function
           End Try

           ' Debug information is produced only for on-disk builds, which is what gives the stack
           ' frames in Run file and line numbers.
           vbNetCompilerParam.IncludeDebugInformation = Not bCompileInMemory

           'Fügt die Standart Liste der Referenzen hinzu
           If bUseDefaultReferenceList Then
               For i = 0 To m_oDefaultAssemblyList.Count - 1

                   Try
                       ' Entries already ending in .dll are passed as they are; others get the
                       ' extension so FullReference searches for a file name.
                       If m_oDefaultAssemblyList(i).EndsWith(".dll") Then
                           vbNetCompilerParam.ReferencedAssemblies.Add(FullReference(m_oDefaultAssemblyList(i), sRefAssemblyFolder))
                       Else
                           vbNetCompilerParam.ReferencedAssemblies.Add(FullReference(String.Format("{0}.dll", m_oDefaultAssemblyList(i)), sRefAssemblyFolder))
                       End If
                   Catch ex As Exception
                       ' A single unresolvable reference aborts the whole compile, naming the
                       ' failing entry in the message.
                       SetError(ex, VBNetEngineResource.errCantAddAssemblyRefToCompilerPar, m_oDefaultAssemblyList(i))
                       Exit Function
                   End Try
               Next
           End If

           'fügt die Referenzen (welche aus dem Userinput comen) hinzu
           For i = 0 To AssemblyList.Count - 1
               Try
                   If AssemblyList(i).EndsWith(".dll") Then
                       vbNetCompilerParam.ReferencedAssemblies.Add(FullReference(AssemblyList(i), sRefAssemblyFolder))
                   Else
                       vbNetCompilerParam.ReferencedAssemblies.Add(FullReference(String.Format("{0}.dll", AssemblyList(i)), sRefAssemblyFolder))
                   End If
               Catch ex As Exception
                   SetError(ex, VBNetEngineResource.errCantAddAssemblyRefToCompilerPar, AssemblyList(i))
                   Exit Function
               End Try
           Next

           'Fügt eventuell neue Referenzen hinzu
           AssemblyList = GetReferencesFromCode(VBCode)
           ' References found in AddReference comments are passed without adding .dll here;
           ' FullReference appends it when the extension is missing.
           For i = 0 To AssemblyList.Count - 1
               Try
                   vbNetCompilerParam.ReferencedAssemblies.Add(FullReference(AssemblyList(i), sRefAssemblyFolder))
               Catch ex As Exception
                   SetError(ex, VBNetEngineResource.errCantAddAssemblyRefToCompilerPar, AssemblyList(i))
                   Exit Function
               End Try
           Next

           vbNetCompilerParam.GenerateInMemory = bCompileInMemory
           ' Temp files are kept for on-disk builds so the compiled output and its debug files
           ' stay available while the code runs.
           vbNetCompilerParam.TempFiles.KeepFiles = Not bCompileInMemory
           vbNetCompilerParam.MainClass = MainClassName

           Try
               'das new implodiert meistens, wegen der usersettings. Möglichkeit => new handler, dann exception abfangen und usersettings 
               'manuel neu setzen
               m_oCompilerResults = oCodeProvider.CompileAssemblyFromSource(vbNetCompilerParam, m_sAssemblyCode)
           Catch ex As Exception
               SetError(ex.Message)
               RemoveTempFiles()
               Exit Function
           End Try

           ' The Errors collection also holds warnings, so a warning alone makes this return False
           ' unless bDontSetCompilerErrors is True; with that flag set, the function returns True
           ' even after errors and leaves them in CompilerResults.
           If m_oCompilerResults.Errors.Count > 0 And bDontSetCompilerErrors = False Then
               SetError(VBNetEngineResource.errCompilerErrorOccured & vbCrLf & Me.GetCompilerErrors)
               RemoveTempFiles()
           Else
               Compile = True
           End If

       End Function

       ''' <summary>
       ''' Deletes the temp files of the latest compilation, ignoring delete failures; does nothing
       ''' when there are no results or no temp files.
       ''' </summary>
       Public Sub RemoveTempFiles()
           Dim sTmp() As String
           Dim i As Integer

           If m_oCompilerResults Is Nothing Then
               Exit Sub
           End If

           If m_oCompilerResults.TempFiles.Count = 0 Then
               Exit Sub
           End If

           sTmp = Nothing

           ' Copies the collection into an array so the files can be processed by index.
           ReDim sTmp(m_oCompilerResults.TempFiles.Count - 1)
           m_oCompilerResults.TempFiles.CopyTo(sTmp, 0)

           For i = 0 To sTmp.Length - 1
               Try
                   File.Delete(sTmp(i))
               Catch ex As Exception
               End Try
               ' A file that survived the delete, for instance because it is still loaded, is
               ' recorded in OldTempFiles instead.
               If File.Exists(sTmp(i)) Then
                   m_oOldTempFiles.Add(sTmp(i))
               End If
           Next
       End Sub

       ''' <summary>
       ''' Collects every AddReference argument from comment lines in the code, in the order found;
       ''' returns an empty list when there are none.
       ''' </summary>
       Public Function GetReferencesFromCode(ByVal VBCode As String) As List(Of String)
           Dim m As Match
           Dim o As Capture
           Dim i As Integer

           GetReferencesFromCode = New List(Of String)

           For Each m In m_oRegExReferences.Matches(VBCode)
               ' Because of ExplicitCapture there is only group 0 and the Reference group, so the
               ' loop from 1 reads just the reference captures.
               If m.Groups.Count > 1 Then
                   For i = 1 To m.Groups.Count - 1
                       For Each o In m.Groups.Item(i).Captures
                           GetReferencesFromCode.Add(o.Value)
                       Next
                   Next
               End If
           Next
       End Function

       Public Function Run(ByVal bUseDefaultReferenceList As Boolean, ByVal sAssemblyList As String, ByVal sRefAssemblyFolder As String, ByVal bUseDefaultImportsList As Boolean, ByVal sImportsList As String, ByVal VBCode As String, ByVal MainClassName As String, ByVal MainMethodName As String, ByVal ParameterValues() As Object, ByVal DebugVersion As Boolean) As String
           ' Splits both semicolon-separated lists, dropping empty entries, and delegates to the
           ' list overload.
           Return (Run(bUseDefaultReferenceList, ConvertStringToListOfString(sAssemblyList), sRefAssemblyFolder, bUseDefaultImportsList, ConvertStringToListOfString(sImportsList), _
                           VBCode, MainClassName, MainMethodName, ParameterValues, DebugVersion))
	End Function

       ''' <summary>
       ''' Compiles and runs the code; on success returns the invoked method's result via ToString,
       ''' and in every other case returns an empty string with details in ErrorMessage and, after a
       ''' runtime exception, in DebugErrors.
       ''' </summary>
       Public Function Run(ByVal bUseDefaultReferenceList As Boolean, ByVal AssemblyList As List(Of String), ByVal sRefAssemblyFolder As String, ByVal bUseDefaultImportList As Boolean, ByVal ImportList As List(Of String), ByVal VBCode As String, ByVal MainClassName As String, ByVal MainMethodName As String, ByVal ParameterValues() As Object, ByVal DebugVersion As Boolean) As String
           Dim oCompiledObject As Object = Nothing
           Dim oDebugInfo As CompilerError
           Dim oMethodInfoMain As MethodInfo
           Dim oType As Type

           ' Clears earlier errors and debug entries so both describe only this run.
           Call ClearError()

           'Liste der Debug-Informationen löschen
           m_oDebugErrors.Clear()

           'bDontSetCompilerErrors -> Kopie der Compiler-Fehler weiterleiten, die zur Class (aussen) gebraucht werden können
           If Not Compile(bUseDefaultReferenceList, AssemblyList, sRefAssemblyFolder, bUseDefaultImportList, ImportList, VBCode, MainClassName, MainMethodName, ParameterValues, _
                           False, Not DebugVersion) Then

               'Fehler passiert
               'SetError vorher im Compile aufgerufen (Compiler Fehler), sonst im macro

           Else
               Try
                   ' Requires the full type name as it appears in the compiled assembly; an
                   ' unknown name yields Nothing and is reported below.
                   oType = m_oCompilerResults.CompiledAssembly.GetType(MainClassName)
               Catch ex As Exception
                   SetError(ex.Message)
                   Call RemoveTempFiles()
                   Return (String.Empty)
               End Try

               If oType Is Nothing Then
                   SetError(VBNetEngineResource.errCantFindTypeInCompiledAsembly, MainClassName)
               Else
                   ' Scans the type's public methods and takes the first whose name matches
                   ' regardless of case; overloads are not told apart.
                   For Each oMethodInfoMain In oType.GetMethods()
                       If String.Compare(oMethodInfoMain.Name, MainMethodName, True) = 0 Then
                           Try
                               ' Invoked with a Nothing target, so the matched method must be
                               ' Shared; ParameterValues must fit its signature.
                               oCompiledObject = oMethodInfoMain.Invoke(Nothing, ParameterValues)
                           Catch ex As Exception
                               'nur die subexceptions ergeben einen Sinn
                               If ex.InnerException Is Nothing Then
                                   ' Without an inner exception the invocation itself failed, for
                                   ' example through a wrong argument count, so the whole
                                   ' exception text is stored.
                                   SetError(VBNetEngineResource.errErrorOccuredWhileRunningVBNetCode & ControlChars.CrLf & ex.ToString)
                               Else
                                   ' Invoke wraps exceptions thrown inside the called code, so the
                                   ' inner exception carries the script's own error.
                                   SetError(VBNetEngineResource.errErrorOccuredWhileRunningVBNetCode & ControlChars.CrLf & ControlChars.CrLf & _
                                               ex.InnerException.Message & ControlChars.CrLf & ControlChars.CrLf & _
                                               ex.InnerException.ToString)

                                   'Try to extract StackTrace for Source File Debugging

                                   Dim oInnerExceptionStackTrace As StackTrace = New StackTrace(ex.InnerException, True)
                                   If oInnerExceptionStackTrace Is Nothing Then
                                       Call RemoveTempFiles()
                                       Return (String.Empty)
                                   End If

                                   Dim oStackFrame As StackFrame
                                   Dim i As Integer
                                   ' Walks the frames from outermost to innermost, so DebugErrors
                                   ' lists the calling frames first and the throwing frame last.
                                   For i = oInnerExceptionStackTrace.FrameCount - 1 To 0 Step -1
                                       oStackFrame = oInnerExceptionStackTrace.GetFrame(i)
                                       ' Only frames with line information are kept, which
                                       ' requires the debug build produced when DebugVersion is
                                       ' True.
                                       If oStackFrame.GetFileLineNumber > 0 Then
                                           oDebugInfo = New CompilerError(oStackFrame.GetFileName, _
                                                                          oStackFrame.GetFileLineNumber, oStackFrame.GetFileColumnNumber, _
                                                                          String.Format("{0}.{1}", oStackFrame.GetMethod().ReflectedType.ToString, oStackFrame.GetMethod().Name), _
                                                                          ex.InnerException.Message)
                                           m_oDebugErrors.Add(oDebugInfo)
                                       End If
                                   Next
                               End If
                               Call RemoveTempFiles()
                               Return (String.Empty)
                           End Try
                           ' A method returning Nothing is indistinguishable from a failed run by
                           ' the return value alone; HasAnError tells them apart.
                           If Not oCompiledObject Is Nothing Then
                               'CompiledObject in String umwandeln (da zurzeit nur Strings als Codeergebnis akzeptiert werden)
                               Call RemoveTempFiles()
                               Return (oCompiledObject.ToString)
                           Else
                               Call RemoveTempFiles()
                               Return (String.Empty)
                           End If
                       End If
                   Next oMethodInfoMain
                   ' Reached only when no method name matched, since every matching path returns
                   ' above.
                   SetError(VBNetEngineResource.errCantFindMethodInClass, MainMethodName, MainClassName)
               End If
           End If

           ' Common exit for compile failures and missing types or methods.
           Call RemoveTempFiles()
           Return (String.Empty)
       End Function


       ''' <summary>
       ''' Returns the live list, which the next Run clears.
       ''' </summary>
       Public Function DebugErrors() As List(Of CompilerError)
           DebugErrors = m_oDebugErrors
       End Function

       ''' <summary>
       ''' Entweder werden Compiler Fehler gemeldet, dann wird eine Anz. gemeldet.
       ''' oder es werden Warnungen gemeldet, die soll werden als eine Anzahl gemeldet
       ''' </summary>
       Public Function GetCompilerErrors() As String
           Dim lErrorCount As Integer
           Dim lWarningCount As Integer
           Dim oError As CompilerError
           Dim oErrors As CompilerErrorCollection
           Dim sMessage As String
           Dim sFullMessage As String = String.Empty

           sMessage = String.Empty
           lErrorCount = 0
           lWarningCount = 0

           GetCompilerErrors = String.Empty
           If m_oCompilerResults Is Nothing Then
               Exit Function
           End If

           oErrors = m_oCompilerResults.Errors
           For Each oError In oErrors
               If sFullMessage.Length > 0 Then
                   sFullMessage = sFullMessage & vbCrLf
               End If

               If oError.IsWarning Then
                   lWarningCount = lWarningCount + 1
                   sFullMessage = sFullMessage & String.Format(VBNetEngineResource.txtWarning)
               Else
                   lErrorCount = lErrorCount + 1
                   sFullMessage = sFullMessage & String.Format(VBNetEngineResource.txtError)
               End If
               ' Row numbers are corrected by the header offset, whereas the quoted text is
               ' fetched from the full source using the uncorrected compiler line.
               sFullMessage = sFullMessage & String.Format(VBNetEngineResource.txtRowColumn, oError.Line - m_lHeaderOffset, _
                                               oError.Column, _
                                               oError.ErrorNumber, _
                                               oError.ErrorText)


               'Zeile wiedergeben, welche den Fehler hervorruft
               If oError.Line > 0 Then
                   ' Entries without a line number, such as reference problems, get no quoted
                   ' source line.
                   sFullMessage = sFullMessage & vbCrLf & vbCrLf & String.Format(VBNetEngineResource.txtRow, _
                                                   oError.Line - m_lHeaderOffset, _
                                                   GetLineFromString(m_sAssemblyCode, oError.Line)) & vbCrLf
               End If
           Next

           If lErrorCount > 0 Then
               sMessage = String.Format(VBNetEngineResource.txtErrorCount, lErrorCount) & vbCrLf
           End If
           If lWarningCount > 0 Then
               sMessage = sMessage & String.Format(VBNetEngineResource.txtWarningCount, lWarningCount) & vbCrLf
           End If

           ' Totals come first, e.g. a line for two errors and a line for one warning, followed by
           ' the detailed entries.
           GetCompilerErrors = sMessage & sFullMessage
       End Function

       Private Function GetLineFromString(ByVal sText As String, ByVal lLine As Integer) As String
           Dim sLines() As String
           ' CRLF is listed first so a Windows line break counts as one separator rather than
           ' producing an extra empty line.
           sLines = sText.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.None)

           ' Line numbers are one-based; anything out of range yields an empty string.
           If lLine > 0 And lLine <= sLines.Length Then
               Return (sLines(lLine - 1))
           Else
               Return (String.Empty)
           End If
       End Function

       ''' <summary>
       ''' Splits on semicolons and drops empty entries, so "a;;b;" becomes a and b.
       ''' </summary>
       Private Function ConvertStringToListOfString(ByVal sList As String) As List(Of String)
           Dim sLines() As String
           Dim cSeparate As Char = ";"c
           Dim i As Integer

           ConvertStringToListOfString = New List(Of String)

           sLines = sList.Split(New Char() {cSeparate}, StringSplitOptions.RemoveEmptyEntries)
           For i = 0 To sLines.Length - 1
               ConvertStringToListOfString.Add(sLines(i))
           Next

       End Function

       ''' <summary>
       ''' Looks the reference up without a reference folder.
       ''' </summary>
       Public Function FullReference(ByVal relativeReference As String) As String
           Return FullReference(relativeReference, String.Empty)
       End Function

       ''' <summary>
       ''' Resolves a reference to a usable path by trying, in order: an existing rooted .dll path,
       ''' the reference folder, the executing assembly's directory, an assembly already loaded in
       ''' the AppDomain, and Assembly.Load; if all fail the .dll name is returned for the compiler
       ''' to resolve.
       ''' </summary>
       Public Function FullReference(ByVal relativeReference As String, ByVal sRefAssemblyFolder As String) As String
           Dim oPath As String
           Dim oCurrentPath As String
           Dim oCurrentAssembly As Assembly
           Dim oAssembly As Assembly

           ' The extension test is case-insensitive; a name such as System.Data has the extension
           ' .Data, so it becomes System.Data.dll.
           If String.Compare(Path.GetExtension(relativeReference), ".dll", True) = 0 Then
               'Check if Volume is present
               If Not String.IsNullOrEmpty(Path.GetPathRoot(relativeReference)) Then
                   ' A rooted path is returned unchanged only if the file exists; otherwise it
                   ' falls through to the searches below.
                   If File.Exists(relativeReference) Then
                       Return relativeReference
                   End If
               End If
           Else
               relativeReference = relativeReference & ".dll"
           End If

           'look in the reference assembly folder first
           If Not String.IsNullOrEmpty(sRefAssemblyFolder) Then
               oPath = Path.Combine(sRefAssemblyFolder, relativeReference)
               If File.Exists(oPath) Then
                   Return (oPath)
               End If
           End If

           'look in the exe running directory
           oCurrentAssembly = Reflection.Assembly.GetExecutingAssembly
           oCurrentPath = Path.GetDirectoryName(oCurrentAssembly.Location)
           oPath = Path.Combine(oCurrentPath, relativeReference)

           If File.Exists(oPath) Then
               Return (oPath)
           End If

           'versucht eine schon geladene Assembly zu finden
           '.dll von non assembly weg trennen
           If String.Compare(relativeReference.Substring(relativeReference.Length - 4), ".dll", True) = 0 Then
               oPath = relativeReference.Substring(0, relativeReference.Length - 4)
           Else
               oPath = relativeReference
           End If

           For Each oCurrentAssembly In AppDomain.CurrentDomain.GetAssemblies
               ' Names are compared without regard to case against each loaded assembly's simple
               ' name, and the first match's location wins.
               If String.Compare(oCurrentAssembly.GetName.Name, oPath, True) = 0 Then
                   Return (oCurrentAssembly.Location)
               End If
           Next

           'try to load the file through the Assembly object (perhaps from the Global Assembly Cache (GAC)
           'jump back to a concrete assembly object
           oAssembly = Nothing

           ' Load failures are ignored so that the name itself can still be returned below.
           Try
               oAssembly = [Assembly].Load(oPath)
           Catch ex As Exception

           End Try

           If Not oAssembly Is Nothing Then
               Return (oAssembly.Location)
           End If

           Return relativeReference
       End Function
End Class
