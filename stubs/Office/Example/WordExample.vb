' The example for 007 (the Word ribbon add-in): it does Word's part with the stand-in Word of
' stubs/Office. It opens a document, loads the add-in and its ribbon as the VSTO run-time does, and
' shows Word's window with the ribbon's buttons for the user to click.
'   WordExample <add-in.dll> [--host-addin] [--new | <document file>] [--var Name=Value]...
'   --host-addin  Word has the host's Word add-in loaded (its ProgId in COMAddIns, its Save-As dialog)
'   --new         a new, never saved document (the default)
'   --var         adds a document variable to the document, as the host does for its templates
Public Module WordExample

    Public Const HostAddInProgId As String = "Act.Office.Addin.Word23"
    Public Const HostTemplateVariable As String = "ACTTemplate"

    <STAThread()>
    Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: WordExample <add-in.dll> [--host-addin] [--new | <document file>] [--var Name=Value]...")
            Environment.Exit(2)
        End If
        Dim sAddIn As String = IO.Path.GetFullPath(args(0))
        Dim oApp As New Microsoft.Office.Interop.Word.Application

        ' An add-in's own files are found beside it, as Office does for the add-ins it loads.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim sFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(sAddIn), New Reflection.AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(sFile), Reflection.Assembly.LoadFrom(sFile), Nothing)
            End Function

        Dim i As Integer = 1
        While i < args.Length
            Select Case args(i)
                Case "--host-addin"
                    LoadHostAddIn(oApp)
                Case "--new"
                    oApp.Documents.Add()
                Case "--var"
                    i += 1
                    If oApp.ActiveDocument Is Nothing Then oApp.Documents.Add()
                    Dim sPair() As String = args(i).Split({"="c}, 2)
                    oApp.ActiveDocument.Variables.Add(sPair(0), If(sPair.Length > 1, sPair(1), String.Empty))
                Case Else
                    oApp.Documents.Open(args(i))
            End Select
            i += 1
        End While
        If oApp.ActiveDocument Is Nothing Then oApp.Documents.Add()

        ' Load the add-in: create its add-in class with the factory and Application, show its ribbons.
        Dim oAssembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(sAddIn)
        Dim oType As Type = oAssembly.GetTypes().First(Function(t) GetType(Microsoft.Office.Tools.AddInBase).IsAssignableFrom(t))
        Dim oAddIn As Microsoft.Office.Tools.AddInBase = CType(Activator.CreateInstance(oType, New Microsoft.Office.Tools.Word.Factory, oApp), Microsoft.Office.Tools.AddInBase)
        oApp.COMAddIns.Add(oAssembly.GetName().Name, oType.FullName)
        Dim oRibbons() As Microsoft.Office.Tools.Ribbon.RibbonBase = oAddIn.GetRibbons()
        For Each oRibbon As Microsoft.Office.Tools.Ribbon.RibbonBase In oRibbons
            oApp.ShowRibbon(oRibbon)
            oRibbon.PerformLoad()
        Next

        Application.Run(oApp.Window)

        For Each oRibbon As Microsoft.Office.Tools.Ribbon.RibbonBase In oRibbons
            oRibbon.PerformClose()
        Next
    End Sub

    ''' <summary>The host's Word add-in (stand-in): listed in COMAddIns, and it saves the host's
    ''' documents (those with its template variable) through its own Save-As dialog.</summary>
    Public Sub LoadHostAddIn(ByVal oApp As Microsoft.Office.Interop.Word.Application)
        oApp.COMAddIns.Add(HostAddInProgId, "The host's Word add-in")
        oApp.SaveAsDialogCaption = "Act! - Speichern unter"
        AddHandler oApp.DocumentBeforeSave,
            Sub(ByVal oDoc As Microsoft.Office.Interop.Word.Document, ByRef bSaveAsUI As Boolean, ByRef bCancel As Boolean)
                If oDoc.Variables.Cast(Of Microsoft.Office.Interop.Word.Variable)().Any(Function(v) v.Name = HostTemplateVariable) Then bSaveAsUI = True
            End Sub
    End Sub

End Module
