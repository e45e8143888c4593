Imports System.IO
Imports DalraRel.NetScript

' The script editor's jobs, each through VBNetEditor's own code. Compiling and running need
' stubs/vbnc on PATH (Mono's VBCodeProvider runs `vbnc`). One class: the tests share the
' settings folder, so they run one after another.
Public Class VBNetEditorTests

    ''' <summary>
    ''' The prefix opens the class and Main with its parameter sName; the custom code goes between
    ''' it and Suffix.
    ''' </summary>
    Private Const Prefix As String = "Class Script" & vbCrLf & "    Public Shared Function Main(sName As String) As String"
    Private Const Suffix As String = "    End Function" & vbCrLf & "End Class"

    ''' <summary>
    ''' One folder for the whole class; the save/open and preferences tests write under it.
    ''' </summary>
    Private Shared ReadOnly s_sConfigHome As String = CreateConfigHome()

    ' The editor keeps its settings under the user's application data folder; on Mono that is
    ' XDG_CONFIG_HOME, pointed here at a folder of the test.
    Private Shared Function CreateConfigHome() As String
        ' A new GUID per run keeps runs from reading each other's settings.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "VBNetEditorTests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        ' The variable is set for the whole process, so every editor created afterwards uses this
        ' folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sFolder)
        Return sFolder
    End Function

    Private Shared Function NewEditor(ByVal sCustomCode As String) As VBNetEditor
        Dim oEditor As New VBNetEditor
        ' Every editor gets the same class, method and frame, the single argument "World" for
        ' sName and a String result, which is why the outputs end in "World".
        oEditor.SetVBCode("Script", "Main", Prefix, sCustomCode, Suffix, New Object() {"World"}, GetType(String), "vb")
        Return oEditor
    End Function

    ' Closes the next modal window that opens, after doAction has seen it.
    Private Shared Sub WhenDialogOpens(ByVal doAction As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread inside the message loop that a modal dialog
        ' runs, so it reaches the dialog while the command that opened it still waits.
        Dim oTimer As New Timer
        ' Polls every 200 ms until a modal form is open.
        oTimer.Interval = 200
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms
                                        If oForm.Modal Then
                                            ' Stopped before doAction so the next tick can't enter
                                            ' a slow or nested action a second time.
                                            oTimer.Stop()
                                            doAction(oForm)
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    ' Types the file name into the open file dialog and presses its Save/Open button.
    Private Shared Sub AnswerFileDialog(ByVal sFile As String)
        WhenDialogOpens(Sub(oForm)
                            For Each oControl As Control In oForm.Controls
                                ' Only an editable combo box takes the name; DropDownList combos,
                                ' such as a file type choice, are skipped.
                                If TypeOf oControl Is ComboBox AndAlso CType(oControl, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then oControl.Text = sFile
                            Next
                            ' The dialog's AcceptButton is its Save or Open button.
                            CType(oForm.AcceptButton, Button).PerformClick()
                        End Sub)
    End Sub

    ' A key released in the code window, as the editor control reports it.
    Private Shared Sub KeyUp(ByVal oEditor As VBNetEditor, ByVal eKey As Keys)
        ' OnKeyUp is protected, so reflection raises KeyUp on the code window as if a key had been
        ' released, without a real keyboard.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oEditor.SyntaxEditor, New Object() {New KeyEventArgs(eKey)})
    End Sub

    Private Shared Sub ClickCommand(ByVal oEditor As VBNetEditor, ByVal sCommand As String)
        ' Items(sCommand) finds the tool strip item by its Name, so the resource strings must
        ' match the item names; OnItemClicked raises the click as a real one would.
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oEditor.ToolStrip, New Object() {New ToolStripItemClickedEventArgs(oEditor.ToolStrip.Items(sCommand))})
    End Sub

    <Fact>
    Public Sub SetCustomCode_KeepsPrefixAndSuffix_GetCustomCodeGivesTheLinesBetween()
        Dim oEditor As VBNetEditor = NewEditor("Dim a = 1" & vbCrLf & "Return a.ToString")

        ' GetCustomCode gives only the lines between prefix and suffix, each ending in
        ' Environment.NewLine, while the editor text joins them with vbCrLf.
        Assert.Equal("Dim a = 1" & Environment.NewLine & "Return a.ToString" & Environment.NewLine, oEditor.GetCustomCode())
        Assert.Equal(Prefix & vbCrLf & "Dim a = 1" & vbCrLf & "Return a.ToString" & vbCrLf & Suffix & vbCrLf, oEditor.SyntaxEditor.Text)

        ' Given back, the code keeps its lines and gains the empty line after the last one.
        oEditor.SetCustomCode(oEditor.GetCustomCode())
        ' The trailing newline from GetCustomCode plus the line break SetCustomCode adds before
        ' Suffix make the empty line.
        Assert.Equal(Prefix & vbCrLf & "Dim a = 1" & vbCrLf & "Return a.ToString" & vbCrLf & vbCrLf & Suffix & vbCrLf, oEditor.SyntaxEditor.Text)
    End Sub

    <Fact>
    Public Sub CompileScript_WithAMistake_ListsTheErrorWithItsEditorRow_DoubleClickGoesThere()
        Using oForm As New Form
            Dim oEditor As VBNetEditor = NewEditor("Dim a As Integer = 1" & vbCrLf & "Return undeclaredName")
            oForm.Controls.Add(oEditor)
            oForm.Show()

            Assert.False(oEditor.DoCmdCompileScript())

            Dim oItem As ListViewItem = oEditor.ListViewErrorList.Items(0)
            Assert.Equal("BC30451", oItem.SubItems(1).Text)
            Assert.Contains("undeclaredName", oItem.SubItems(2).Text)
            ' Row 4 counts the whole editor text: two prefix lines, then "Dim a ..." on row 3 and
            ' "Return undeclaredName" on row 4.
            Assert.Equal("4", oItem.SubItems(3).Text)

            oItem.Selected = True
            ' Reflection raises the list's double-click while the error item is selected.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oEditor.ListViewErrorList, New Object() {EventArgs.Empty})
            ' Position.Y is zero-based, so 3 is editor row 4, and the whole line is selected.
            Assert.Equal(3, oEditor.SyntaxEditor.Position.Y)
            Assert.Equal("Return undeclaredName", oEditor.SyntaxEditor.Selection.SelectedText)

            oEditor.SetCustomCode("Return sName")
            Assert.True(oEditor.DoCmdCompileScript())
            ' A clean compile clears the earlier error from the list.
            Assert.Equal(0, oEditor.ListViewErrorList.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RunScript_PrintsTheResultToTheOutput()
        Dim oEditor As VBNetEditor = NewEditor("Return ""Hello "" & sName")

        oEditor.DoCmdRunScript()

        Assert.Equal("Hello World", oEditor.TextBoxOutput.Text)
        ' Running also brings the output tab to the front.
        Assert.Same(oEditor.TabPageOutput, oEditor.TabControl.SelectedTab)
    End Sub

    <Fact>
    Public Sub RunScript_ThatThrows_PrintsTheError()
        Dim oEditor As VBNetEditor = NewEditor("Throw New InvalidOperationException(""no customer"")")

        oEditor.DoCmdRunScript()

        ' The script's exception message goes to the output in place of a result.
        Assert.Contains("no customer", oEditor.TextBoxOutput.Text)
    End Sub

    <Fact>
    Public Sub MovingToAnotherLine_CompilesAndF5Runs()
        Dim oEditor As VBNetEditor = NewEditor("Dim s As String = sName" & vbCrLf & "Return s & undeclaredName")

        oEditor.SyntaxEditor.MoveToLine(2)
        ' Leaving the line compiles the script; its error lands in the error list, whose tab is
        ' then selected.
        KeyUp(oEditor, Keys.Down)
        Assert.Equal("BC30451", oEditor.ListViewErrorList.Items(0).SubItems(1).Text)
        Assert.Same(oEditor.TabPageErrorList, oEditor.TabControl.SelectedTab)

        oEditor.SetCustomCode("Return sName & ""!""")
        ' Releasing F5 runs the script, with "World" for sName.
        KeyUp(oEditor, Keys.F5)
        Assert.Equal("World!", oEditor.TextBoxOutput.Text)
    End Sub

    <Fact>
    Public Sub CtrlA_ThenCommentAndUncommentCommands_ChangeOnlyTheCustomLines()
        Dim oEditor As VBNetEditor = NewEditor("Dim s = sName" & vbCrLf & "Return s")

        ' Ctrl+A selects everything, yet the comment command marks only the custom lines; prefix,
        ' suffix and the empty line before Suffix stay unmarked.
        KeyUp(oEditor, Keys.Control Or Keys.A)
        ClickCommand(oEditor, VBNetEditorResource.cmdCommentOutLines)
        Assert.Equal(Prefix & vbCrLf & "'Dim s = sName" & vbCrLf & "'Return s" & vbCrLf & vbCrLf & Suffix & vbCrLf, oEditor.SyntaxEditor.Text)

        KeyUp(oEditor, Keys.Control Or Keys.A)
        ClickCommand(oEditor, VBNetEditorResource.cmdUncommentLines)
        Assert.Equal(Prefix & vbCrLf & "Dim s = sName" & vbCrLf & "Return s" & vbCrLf & vbCrLf & Suffix & vbCrLf, oEditor.SyntaxEditor.Text)

        ' One undo reverses only the uncomment, so the comment marks come back.
        ClickCommand(oEditor, VBNetEditorResource.cmdUndo)
        Assert.Contains("'Return s", oEditor.SyntaxEditor.Text)
    End Sub

    <Fact>
    Public Sub SaveAndOpenCommands_WriteAndReadTheScriptFile()
        Dim sFile As String = Path.Combine(s_sConfigHome, "script.vb")
        Dim oEditor As VBNetEditor = NewEditor("Return ""saved""")

        ' The answer must be armed before the click, since the click blocks in the modal dialog.
        AnswerFileDialog(sFile)
        ClickCommand(oEditor, VBNetEditorResource.cmdSave)
        ' The file holds the whole editor text, prefix and suffix included.
        Assert.Equal(oEditor.SyntaxEditor.Text, File.ReadAllText(sFile))

        oEditor.SetCustomCode("Return ""changed""")
        AnswerFileDialog(sFile)
        ClickCommand(oEditor, VBNetEditorResource.cmdOpen)
        ' Opening replaces the changed code; the custom part is taken back from between prefix and
        ' suffix.
        Assert.Equal("Return ""saved""" & Environment.NewLine, oEditor.GetCustomCode())
    End Sub

    <Fact>
    Public Sub Preferences_AreSavedAndLoadedByTheNextEditor()
        Dim oEditor As VBNetEditor = NewEditor("Return sName")

        ' The preferences dialog is answered with spaces off and a single tab stop of 6.
        WhenDialogOpens(Sub(oForm)
                            Dim oDialog = CType(oForm, QWhale.Editor.Dialogs.DlgSyntaxSettings)
                            oDialog.SyntaxSettings.UseSpaces = False
                            oDialog.SyntaxSettings.TabStops = New Integer() {6}
                            oForm.DialogResult = DialogResult.OK
                        End Sub)
        ClickCommand(oEditor, VBNetEditorResource.cmdShowPreferences)

        ' Confirming writes Config.xml under XDG_CONFIG_HOME, in DalraRel/VBNetEditor.
        Assert.True(File.Exists(Path.Combine(s_sConfigHome, "DalraRel", "VBNetEditor", "Config.xml")))
        ' A new editor picks up the saved settings when it is created.
        Dim oNext As New VBNetEditor
        Assert.False(oNext.SyntaxEditor.SyntaxSettings.UseSpaces)
        Assert.Equal(6, oNext.SyntaxEditor.SyntaxSettings.TabStops(0))
    End Sub

    <Fact>
    Public Sub DroppedDll_AddsAReferenceLineThatTheScriptCompilesWith()
        ' System.Web.dll is taken from the folder of the assembly that holds Object.
        Dim sDll As String = Path.Combine(Path.GetDirectoryName(GetType(Object).Assembly.Location), "System.Web.dll")
        Dim oEditor As VBNetEditor = NewEditor("Return System.Web.HttpUtility.HtmlEncode(""<"" & sName & "">"")")
        Dim oDrop As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {sDll}), 0, 0, 0, DragDropEffects.All, DragDropEffects.Move)

        ' The drop goes to the reference list the way a dragged file would arrive.
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oEditor.ListViewReferenceList, New Object() {oDrop})

        ' The dropped path becomes an AddReference comment at the top of the custom code.
        Assert.StartsWith(String.Format("' AddReference(""{0}"")", sDll), oEditor.GetCustomCode())
        oEditor.DoCmdRunScript()
        ' With that reference the script compiles, and HtmlEncode turns "<World>" into
        ' "&lt;World&gt;".
        Assert.Equal("&lt;World&gt;", oEditor.TextBoxOutput.Text)
    End Sub

    <Fact>
    Public Sub UpdateDictionaryTabs_RebuildsOneTabPerDictionary()
        Dim oEditor As VBNetEditor = NewEditor("Return sName")
        Dim oFields As New ColoredDictionary("Contact", Color.Green, New Bitmap(16, 16))
        ' Keys are the quoted field names, values their descriptions.
        oFields.Add("""Phone""", "Phone (String 32)")
        oFields.Add("""Company""", "Company (String 128)")
        oEditor.ColoredDictionaries.Add(oFields)

        oEditor.DoCmdUpdateDictionaryTabs()
        ' Called twice to show the tabs are rebuilt, not added again.
        oEditor.DoCmdUpdateDictionaryTabs()

        ' Three other tabs plus one for the single dictionary, at index 3.
        Assert.Equal(4, oEditor.TabControl.TabPages.Count)
        Assert.Equal("Contact", oEditor.TabControl.TabPages(3).Text)
        Dim oList = CType(oEditor.TabControl.TabPages(3).Controls(0), ListView)
        Assert.Equal(2, oList.Items.Count)
        ' The key is the item text, the description its second column.
        Assert.Equal("Phone (String 32)", oList.FindItemWithText("""Phone""").SubItems(1).Text)
    End Sub

End Class
