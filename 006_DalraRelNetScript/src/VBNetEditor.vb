' Hosts a VB.NET script editor as a Windows Forms user control. The edited text has a read-only
' prefix, an editable custom section, a read-only suffix and one trailing read-only line, and
' every method finds the custom section from the prefix and suffix line counts kept in fields.
' Public setters rebuild those areas and register assemblies and namespaces with the parser, while
' toolbar, keyboard and drag-and-drop handlers route into the DoCmd methods. Compiling and running
' join prefix, filtered custom code and suffix and hand them, with the reference and import lists,
' to the VBNetEngine, whose results feed the error list and the custom drawing of gutter icons and
' wavy lines. Dictionaries become tabs whose values can be dragged into code, and string literals
' found in them are underlined while drawing.
Option Strict On
Option Explicit On

Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Text

Imports QWhale
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.TextSource
Imports QWhale.Editor.Dialogs
Imports QWhale.Syntax
Imports QWhale.Syntax.Parsers

Imports System.IO
Imports System.Reflection

Public Class VBNetEditor
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Signature of the optional filter that GetFilteredCode applies to the custom code just before
    ''' compiling or running; it receives the custom text as the editor holds it and returns the
    ''' text handed to the compiler.
    ''' </summary>
    Public Delegate Function StringFilterDelegate(ByVal Value As String) As String

    ''' <summary>
    ''' The three parts of the editor's code: the read-only prefix, the custom code and the
    ''' read-only suffix.
    ''' </summary>
    Public Enum CodeArea
        Prefix
        Custom
        Suffix
    End Enum

#Region "Member "

    ''' <summary>
    ''' Prefix and suffix source as last set; split on CrLf, each piece becomes one read-only editor
    ''' line.
    ''' </summary>
    Private m_sPrefixCode As String
    Private m_sSuffixCode As String
    ''' <summary>
    ''' Number of editor lines the prefix occupies, so custom code starts at zero-based line
    ''' m_lPrefixCodeLines; it must match the editor text, because UpdatePrefixCode deletes exactly
    ''' this many top lines before inserting the new prefix.
    ''' </summary>
    Private m_lPrefixCodeLines As Integer
    ''' <summary>
    ''' Number of suffix lines directly above the trailing line; UpdateSuffixCode deletes exactly
    ''' this many before inserting, and every custom-area range subtracts it.
    ''' </summary>
    Private m_lSuffixCodeLines As Integer
    Private m_sMainClassName As String
    Private m_sMainMethodName As String
    ''' <summary>
    ''' Reference names compiled with every script and shown as default in the reference list;
    ''' AddReference appends to it even when the assembly cannot be found.
    ''' </summary>
    Private m_oAssemblyListDefault As List(Of String)
    ''' <summary>
    ''' Assemblies named in the script text itself, rebuilt from the editor text on each
    ''' UpdateReferenceList; the file drop handler checks against it to refuse duplicates.
    ''' </summary>
    Private m_oAssemblyListCode As List(Of String)
    ''' <summary>
    ''' Namespaces imported on compile and run and registered with the parser; shared with callers
    ''' through the Imports property.
    ''' </summary>
    Private m_oImportList As List(Of String)
    ''' <summary>
    ''' Arguments passed to the main method on every compile and run.
    ''' </summary>
    Private m_aParameterValue() As Object
    ''' <summary>
    ''' Extension inserted into the file filter of the open and save dialogs; vb until SetVBCode
    ''' changes it.
    ''' </summary>
    Private m_sCodeFileExtension As String


    ''' <summary>
    ''' Settings dialog kept for the control's lifetime, so settings loaded from the per-user file
    ''' are reused each time preferences are shown.
    ''' </summary>
    Private m_frmConfiguration As DlgSyntaxSettings

    ' Formatierungsmerkmale für als "ReadOnly" gesetzte Zeilen
    Dim lLineStyleReadOnly As Integer

    ''' <summary>
    ''' Dictionaries shown as tabs and used for literal underlining; callers fill it through
    ''' ColoredDictionaries and then call DoCmdUpdateDictionaryTabs.
    ''' </summary>
    Private m_oColoredDictionaryList As New List(Of ColoredDictionary)
    ''' <summary>
    ''' Besides compiling and running, the engine holds the last CompilerResults, which the error
    ''' list and custom drawing read until the next compile replaces them.
    ''' </summary>
    Private m_oVBNetCompiler As New VBNetEngine
    Private m_sSettingsFile As String

    ''' <summary>
    ''' Declared return type of the main method; DoCmdRunScript uses only whether it is set, to
    ''' choose the message for an empty result.
    ''' </summary>
    Private m_tReturnValue As Type

    ''' <summary>
    ''' Optional code filter; Nothing leaves the custom code unchanged.
    ''' </summary>
    Private m_delCodeFilter As StringFilterDelegate

    ''' <summary>
    ''' Image list shared by all tabs: the three fixed tab icons are added in the constructor and
    ''' each dictionary tab adds one keyed by its tab name.
    ''' </summary>
    Private m_ilTabPages As ImageList

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The order matters: default references and imports are registered with the parser before the
    ''' editor is configured, the settings dialog takes the editor's defaults before the saved file
    ''' overrides them, and the reference list is built only after InitVBCode has put the script in
    ''' place, because it reads references from the editor text.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Both counts start at zero so the first UpdatePrefixCode and UpdateSuffixCode calls in
        ' InitVBCode delete nothing.
        m_lPrefixCodeLines = 0
        m_lSuffixCodeLines = 0
        m_delCodeFilter = Nothing

        m_sCodeFileExtension = "vb"

        ' Liste der Standardreferenzen auslesen
        m_oAssemblyListDefault = m_oVBNetCompiler.DefaultVBReferenceList
        m_oAssemblyListCode = New List(Of String)

        ' Registering each default reference lets the parser resolve types from those assemblies
        ' while the user types.
        For Each sReference As String In m_oAssemblyListDefault
            VbParser.RegisterAssembly(sReference)
        Next

        ' Liste der Standardnamespaces auslesen
        m_oImportList = m_oVBNetCompiler.DefaultVBImportList
        For Each sReference As String In m_oImportList
            VbParser.RegisterNamespace(sReference)
        Next

        ' Editor Eigenschaften setzen
        InitSyntaxEditior()

        ' The dialog is first loaded from the editor so that, if no settings file exists or
        ' loading fails, it still reflects the current editor look.
        m_frmConfiguration = New DlgSyntaxSettings
        m_frmConfiguration.SyntaxSettings.LoadFromEdit(SyntaxEditor)

        ' The settings are kept per user under the roaming application data folder, as
        ' DalraRel\VBNetEditor\Config.xml.
        m_sSettingsFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & _
                    System.IO.Path.DirectorySeparatorChar & _
                    "DalraRel" & _
                    System.IO.Path.DirectorySeparatorChar & _
                    "VBNetEditor" & _
                    System.IO.Path.DirectorySeparatorChar & _
                    "Config.xml"

        ' Unsere eigenen Settings laden
        If File.Exists(m_sSettingsFile) Then
            ' A bad or unreadable settings file only shows a message; the editor keeps the
            ' settings it had and is redrawn anyway.
            Try
                m_frmConfiguration.SyntaxSettings.LoadFile(m_sSettingsFile)
                m_frmConfiguration.SyntaxSettings.ApplyToEdit(SyntaxEditor)
            Catch ex As Exception
                MsgBox(String.Format("Es ist ein Fehler beim Laden der Einstellungen aus der Datei '{0}' aufgetreten.", ex.Message))
            End Try
            SyntaxEditor.UpdateView()
        End If

        ' Images are added under the keys ErrorList, Protocol and Reference, and the tab pages
        ' below refer to them by exactly these keys.
        m_ilTabPages = New ImageList
        m_ilTabPages.ColorDepth = ColorDepth.Depth32Bit
        m_ilTabPages.ImageSize = New Size(16, 16)
        m_ilTabPages.Images.Add("ErrorList", VBNetEditorResource.imgErrorList)
        m_ilTabPages.Images.Add("Protocol", VBNetEditorResource.imgProtocol)
        m_ilTabPages.Images.Add("Reference", VBNetEditorResource.imgReference)

        Me.TabControl.ImageList = m_ilTabPages
        Me.TabPageErrorList.ImageKey = "ErrorList"
        Me.TabPageOutput.ImageKey = "Protocol"
        Me.TabPageReferences.ImageKey = "Reference"

        ' Vorbelegen des  Automatiomsskript
        InitVBCode()

        ' Kommandoleiste initialisieren
        InitCommands()

        ' Errorlist
        InitErrorList()

        'ReferenceList
        InitReferenceList()
        UpdateReferenceList()


    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property PrefixCode() As String
        Get
            Return m_sPrefixCode
        End Get
    End Property

    Public ReadOnly Property SuffixCode() As String
        Get
            Return m_sSuffixCode
        End Get
    End Property

    Public ReadOnly Property MainClassName() As String
        Get
            Return m_sMainClassName
        End Get
    End Property

    Public ReadOnly Property MainMethodName() As String
        Get
            Return m_sMainMethodName
        End Get
    End Property

    ''' <summary>
    ''' Returns the array itself, so changes to its elements reach the next compile or run.
    ''' </summary>
    Public ReadOnly Property MethodParamaterValues() As Object()
        Get
            Return m_aParameterValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the live import list; adding to it directly affects compiling but, unlike
    ''' AddNameSpace, neither checks for duplicates nor registers the namespace with the parser.
    ''' </summary>
    Public ReadOnly Property [Imports]() As List(Of String)
        Get
            Return m_oImportList
        End Get
    End Property

    Public ReadOnly Property Splitter() As System.Windows.Forms.Splitter
        Get
            Return SplitterMain
        End Get
    End Property

    ''' <summary>
    ''' Live list; changes show in the tabs only after DoCmdUpdateDictionaryTabs, while underlining
    ''' reads it on every draw.
    ''' </summary>
    Public ReadOnly Property ColoredDictionaries() As List(Of ColoredDictionary)
        Get
            Return m_oColoredDictionaryList
        End Get
    End Property


    Public ReadOnly Property TypeOfReturnValue() As Type
        Get
            Return m_tReturnValue
        End Get
    End Property


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Replaces the whole script. The prefix is rebuilt before the suffix and both before
    ''' SetCustomCode, because SetCustomCode computes the custom range from the new line counts;
    ''' with stale counts it would delete read-only lines. ResetModified then clears the edit state
    ''' so loading a script does not count as a change.
    ''' </summary>
    Public Sub SetVBCode(ByVal MainClassName As String, ByVal MainMethodName As String, ByVal sPrefixCode As String, ByVal sCustomCode As String, ByVal sSuffixCode As String, ByVal aParameterValue() As Object, ByVal tReturnValue As Type, ByVal sCodeFileExtension As String)

        m_sPrefixCode = sPrefixCode
        m_sSuffixCode = sSuffixCode
        m_sMainClassName = MainClassName
        m_sMainMethodName = MainMethodName
        m_aParameterValue = aParameterValue
        m_tReturnValue = tReturnValue
        m_sCodeFileExtension = sCodeFileExtension

        UpdatePrefixCode()
        UpdateSuffixCode()

        SetCustomCode(sCustomCode)

        SyntaxEditor.ResetModified()
        SyntaxEditor.ShowCaret(0, 0)

        DoCmdMoveToLine(m_lPrefixCodeLines)


    End Sub

    ''' <summary>
    ''' The editor holds prefix, custom lines, suffix and one trailing line, so the custom line
    ''' count is Lines.Count - prefix - suffix - 1. Example: 7 lines with a prefix of 3 and a suffix
    ''' of 2 give one custom line; the loop runs from 0 to 0 and removes it once at index 3.
    ''' </summary>
    Public Sub SetCustomCode(ByVal sCustomCode As String)

        Dim lLine As Integer
        Dim aCodeLines As String()

        ' Nach dem Prefix alles wegmachen bis zum Suffix
        For lLine = 0 To SyntaxEditor.Lines.Count - m_lPrefixCodeLines - m_lSuffixCodeLines - 2
            ' Removing at the same index each time deletes consecutive lines, because each removal
            ' shifts the next custom line up.
            SyntaxEditor.Lines.RemoveAt(m_lPrefixCodeLines)
        Next

        ' Only CrLf separates lines, so text using bare LF stays on one line; an empty string
        ' still yields one empty custom line.
        aCodeLines = sCustomCode.Split(New String() {ControlChars.CrLf}, StringSplitOptions.None)

        For lLine = 0 To aCodeLines.Length - 1
            ' Inserting at prefix count plus index keeps the input order and pushes the suffix
            ' down.
            SyntaxEditor.Lines.Insert(lLine + m_lPrefixCodeLines, aCodeLines(lLine))
        Next

    End Sub

    Public Function GetCustomCode() As String

        Dim sbCode As New StringBuilder
        Dim lLine As Integer

        For lLine = m_lPrefixCodeLines To SyntaxEditor.Lines.Count - m_lSuffixCodeLines - 2
            sbCode.AppendLine(SyntaxEditor.Lines(lLine))
        Next

        Return sbCode.ToString

    End Function


    ''' <summary>
    ''' Duplicates are found by an exact, case-sensitive match in the default list. The name is
    ''' added before the lookup, so it is listed and compiled with even when no file is found; only
    ''' an assembly already loaded, or whose .dll exists at the path FullReference returns, is
    ''' registered with the parser.
    ''' </summary>
    Public Sub AddReference(ByVal AssemblyName As String)
        If m_oAssemblyListDefault.Contains(AssemblyName) Then
            Exit Sub
        End If

        ' Matches an assembly already in the AppDomain by simple name, ignoring case.
        Dim oAssembly As Assembly = GetLoadedAssembly(AssemblyName)
        Dim sFileName As String
        m_oAssemblyListDefault.Add(AssemblyName)

        ' Wenn die Assembly noch nicht geladen wurde, dann den vollen Pfad anzeigen.
        If oAssembly Is Nothing Then
            sFileName = m_oVBNetCompiler.FullReference(AssemblyName & ".dll")

            If File.Exists(sFileName) Then
                oAssembly = Assembly.LoadFile(sFileName)
                VbParser.RegisterAssembly(oAssembly)
            End If
        Else
            VbParser.RegisterAssembly(oAssembly)
        End If

        UpdateReferenceList()

    End Sub

    Public Sub AddNameSpace(ByVal sNameSpace As String)

        ' Wenn der Namespace bereits enthalten ist,
        ' dann  abbrechen
        If m_oImportList.Contains(sNameSpace) Then
            Exit Sub
        End If

        ' Added to the same list passed as imports to Compile and Run, so it takes effect on the
        ' next compile.
        m_oImportList.Add(sNameSpace)

        ' Und im NumehInterface registrieren
        VbParser.RegisterNamespace(sNameSpace)

    End Sub


    ''' <summary>
    ''' Passing Nothing removes the filter; the filter is applied on each compile and run, not when
    ''' text is set or read.
    ''' </summary>
    Public Sub SetCodeFilterFunction(ByVal delCodeFilter As StringFilterDelegate)
        m_delCodeFilter = delCodeFilter
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Indentation uses spaces with a tab stop of 2; these values reach the editor before the
    ''' settings dialog reads them, so they are the defaults saved on first use.
    ''' </summary>
    Private Sub InitSyntaxEditior()

        With SyntaxEditor
            .SyntaxSettings.AllowOutlining = True
            .SyntaxSettings.UseSpaces = True
            .SyntaxSettings.TabStops = New Integer() {2}
            .SyntaxSettings.ApplyToEdit(SyntaxEditor)
            .Gutter.Options = .Gutter.Options Or GutterOptions.PaintLineNumbers
            .SyntaxPaint.SyntaxErrorsHints = True
            .UpdateView()
        End With

    End Sub

    ''' <summary>
    ''' Builds the default script. The editor starts with two lines, a custom line holding two tabs
    ''' and an empty trailing line; the three prefix lines go above it and the two suffix lines
    ''' between it and the trailing line, giving 7 lines with the caret on the custom line.
    ''' </summary>
    Private Sub InitVBCode()

        SyntaxEditor.Text = ControlChars.Tab & ControlChars.Tab & ControlChars.CrLf


        m_sMainClassName = "MyApplication"
        m_sMainMethodName = "Main"

        m_sPrefixCode = "Class MyApplication" & ControlChars.CrLf & ControlChars.Tab & _
            "Public Shared Function Main(sCommand as String) As String" & ControlChars.CrLf & ControlChars.Tab & ControlChars.Tab & _
            "' Ab hier können Sie Ihren Programmcode eingeben."

        m_sSuffixCode = ControlChars.Tab & "End Function" & ControlChars.CrLf & "End Class"

        UpdatePrefixCode()
        UpdateSuffixCode()

        ' One argument for the single String parameter of the default Main.
        m_aParameterValue = New Object() {"Test"}

    End Sub

    ''' <summary>
    ''' Column order matters: UpdateErrorList fills sub-items in this order, and the double-click
    ''' handler reads the line from sub-item 3 and the column from sub-item 4.
    ''' </summary>
    Private Sub InitErrorList()

        With Me.ListViewErrorList
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .MultiSelect = False
            .HideSelection = False
            .Columns.Clear()
            .Columns.Add(VBNetEditorResource.txtType, 60, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtNumber, 60, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtDescription, 300, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtLine, 60, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtColumn, 60, HorizontalAlignment.Left)
        End With

    End Sub

    ''' <summary>
    ''' Columns match the sub-items UpdateReferenceList adds: version, default or custom kind, and
    ''' code base.
    ''' </summary>
    Private Sub InitReferenceList()

        With Me.ListViewReferenceList
            .Clear()
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .MultiSelect = False
            .HideSelection = False
            .Columns.Clear()
            .Columns.Add(VBNetEditorResource.txtAssembly, 200, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtVersion, 50, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtType, 80, HorizontalAlignment.Left)
            .Columns.Add(VBNetEditorResource.txtFile, 350, HorizontalAlignment.Left)
        End With

    End Sub

    ''' <summary>
    ''' Each button's Name is a resource string; ToolStrip_ItemClicked dispatches and UpdateCommands
    ''' enables buttons by comparing with the same strings, so a button added here needs a matching
    ''' case there.
    ''' </summary>
    Private Sub InitCommands()

        Dim oCmd As ToolStripButton
        Dim oSeparator As ToolStripSeparator

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdOpen
        oCmd.Image = VBNetEditorResource.imgOpen
        oCmd.ToolTipText = VBNetEditorResource.ttOpen
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdSave
        oCmd.Image = VBNetEditorResource.imgSave
        oCmd.ToolTipText = VBNetEditorResource.ttSave
        Me.ToolStrip.Items.Add(oCmd)

        oSeparator = New ToolStripSeparator
        Me.ToolStrip.Items.Add(oSeparator)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdCut
        oCmd.Image = VBNetEditorResource.imgCut
        oCmd.ToolTipText = VBNetEditorResource.ttCut
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdCopy
        oCmd.Image = VBNetEditorResource.imgCopy
        oCmd.ToolTipText = VBNetEditorResource.ttCopy
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdPaste
        oCmd.Image = VBNetEditorResource.imgPaste
        oCmd.ToolTipText = VBNetEditorResource.ttPaste
        Me.ToolStrip.Items.Add(oCmd)

        oSeparator = New ToolStripSeparator
        Me.ToolStrip.Items.Add(oSeparator)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdCommentOutLines
        oCmd.Image = VBNetEditorResource.imgCommentOutLines
        oCmd.ToolTipText = VBNetEditorResource.ttCommentOutLines
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdUncommentLines
        oCmd.Image = VBNetEditorResource.imgUncommentLines
        oCmd.ToolTipText = VBNetEditorResource.ttUncommentLines
        Me.ToolStrip.Items.Add(oCmd)

        ' Rückgängig, Rückgängig machen Separator
        oSeparator = New ToolStripSeparator
        Me.ToolStrip.Items.Add(oSeparator)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdUndo
        oCmd.Image = VBNetEditorResource.imgUndo
        oCmd.ToolTipText = VBNetEditorResource.ttUndo
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdRedo
        oCmd.Image = VBNetEditorResource.imgRedo
        oCmd.ToolTipText = VBNetEditorResource.ttRedo
        Me.ToolStrip.Items.Add(oCmd)

        ' Find, Replace Separator
        oSeparator = New ToolStripSeparator
        Me.ToolStrip.Items.Add(oSeparator)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdSearch
        oCmd.Image = VBNetEditorResource.imgSearch
        oCmd.ToolTipText = VBNetEditorResource.ttSearch
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdReplace
        oCmd.Image = VBNetEditorResource.imgReplace
        oCmd.ToolTipText = VBNetEditorResource.ttReplace
        Me.ToolStrip.Items.Add(oCmd)

        ' Run und Preferences Separator
        oSeparator = New ToolStripSeparator
        Me.ToolStrip.Items.Add(oSeparator)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdRunScript
        oCmd.Image = VBNetEditorResource.imgRunScript
        oCmd.ToolTipText = VBNetEditorResource.ttRunScript
        Me.ToolStrip.Items.Add(oCmd)

        oCmd = New ToolStripButton
        oCmd.Name = VBNetEditorResource.cmdShowPreferences
        oCmd.Image = VBNetEditorResource.imgShowPreferences
        oCmd.ToolTipText = VBNetEditorResource.ttShowPreferences
        Me.ToolStrip.Items.Add(oCmd)


    End Sub

    Private Sub UpdatePrefixCode()

        Dim lLine As Integer
        Dim aCodeLines As String()

        ' Den alten PrefixCode löschen
        For lLine = 0 To m_lPrefixCodeLines - 1
            SyntaxEditor.Lines.RemoveAt(0)
        Next

        aCodeLines = m_sPrefixCode.Split(New String() {ControlChars.CrLf}, StringSplitOptions.None)
        m_lPrefixCodeLines = aCodeLines.Length


        For lLine = 0 To aCodeLines.Length - 1
            SyntaxEditor.Lines.Insert(lLine, aCodeLines(lLine))
            SyntaxEditor.SetLineReadonly(lLine, True)
        Next

        Me.SyntaxEditor.Select()
        SyntaxEditor.MoveToLine(m_lPrefixCodeLines)
        SyntaxEditor.MoveLineEnd()


    End Sub

    ''' <summary>
    ''' The suffix sits directly above the trailing line. Removing at Lines.Count - 2 takes the line
    ''' just above the trailing line each time, so repeating it once per old suffix line deletes the
    ''' whole old suffix from the bottom up.
    ''' </summary>
    Private Sub UpdateSuffixCode()

        Dim lLine As Integer
        Dim aCodeLines As String()

        ' Den alten SuffixCode löschen
        For lLine = 0 To m_lSuffixCodeLines - 1
            SyntaxEditor.Lines.RemoveAt(SyntaxEditor.Lines.Count - 2)
        Next

        aCodeLines = m_sSuffixCode.Split(New String() {ControlChars.CrLf}, StringSplitOptions.None)
        m_lSuffixCodeLines = aCodeLines.Length


        For lLine = 0 To aCodeLines.Length - 1
            ' Inserting before the trailing line places each line after the previously inserted
            ' suffix line, keeping the suffix in order; the new line is then at Count - 2 and is
            ' marked read-only there.
            SyntaxEditor.Lines.Insert(SyntaxEditor.Lines.Count - 1, aCodeLines(lLine))
            SyntaxEditor.SetLineReadonly(SyntaxEditor.Lines.Count - 2, True)
        Next

        'Letzte unsichtbare Zeile ebenfalls als readonly setzen
        SyntaxEditor.SetLineReadonly(SyntaxEditor.Lines.Count - 1, True)


        Me.SyntaxEditor.Select()
        ' Moves the caret to the first custom line, as UpdatePrefixCode does, so whichever runs
        ' last leaves it there.
        SyntaxEditor.MoveToLine(m_lPrefixCodeLines)
        SyntaxEditor.MoveLineEnd()


    End Sub

    ''' <summary>
    ''' Errors and warnings are numbered separately, each from 1, and use image 1 for warnings and 2
    ''' for errors; CustomDraw uses the same indices for gutter icons. The listed line is the
    ''' compiler's line minus the engine's CodeLineOffset, which the double-click handler uses to
    ''' jump.
    ''' </summary>
    Private Sub UpdateErrorList()

        Dim oError As CompilerError
        Dim lErrorNumber, lWarningNumber As Integer
        Dim oItem As ListViewItem
        Dim lImage As Integer
        Dim sNumber As String


        lErrorNumber = 0
        lWarningNumber = 0


        Me.ListViewErrorList.Items.Clear()

        If m_oVBNetCompiler.CompilerResults.Errors.Count > 0 Then

            ' The error tab comes forward only when there are messages; a clean compile leaves the
            ' current tab selected.
            Me.TabControl.SelectedTab = TabPageErrorList

            For Each oError In m_oVBNetCompiler.CompilerResults.Errors

                If oError.IsWarning Then
                    lWarningNumber += 1
                    lImage = 1
                    sNumber = lWarningNumber.ToString
                Else
                    lErrorNumber += 1
                    lImage = 2
                    sNumber = lErrorNumber.ToString
                End If

                oItem = Me.ListViewErrorList.Items.Add(sNumber, lImage)
                oItem.SubItems.Add(oError.ErrorNumber)
                oItem.SubItems.Add(oError.ErrorText)
                oItem.SubItems.Add((oError.Line - m_oVBNetCompiler.CodeLineOffset).ToString)
                oItem.SubItems.Add(oError.Column.ToString)

            Next
        End If

        ' Repainting lets gutter icons and wavy lines follow the new results.
        SyntaxEditor.Refresh()

    End Sub

    ''' <summary>
    ''' Rebuilds the list from both sources each time. A default reference gets version, kind and
    ''' code base only if already loaded in the AppDomain; otherwise its row holds just the name.
    ''' In-code references are re-read from the whole editor text, loaded from the path
    ''' FullReference gives when not yet loaded, and registered with the parser.
    ''' </summary>
    Private Sub UpdateReferenceList()

        Dim oAssembly As Assembly
        Dim oItem As ListViewItem
        Dim sAssembly As String
        Dim sFileName As String

        Me.ListViewReferenceList.Items.Clear()

        ' Anzeigen der Standardreferenzen
        For Each sAssembly In m_oAssemblyListDefault
            oItem = Me.ListViewReferenceList.Items.Add(sAssembly)
            oAssembly = GetLoadedAssembly(sAssembly)

            If oAssembly IsNot Nothing Then
                oItem.SubItems.Add(oAssembly.GetName.Version.ToString)
                oItem.SubItems.Add(VBNetEditorResource.txtDefault)
                oItem.SubItems.Add(oAssembly.CodeBase)
            End If
        Next

        ' Anzeigen der im Code referenzierten Assemblies
        m_oAssemblyListCode = m_oVBNetCompiler.GetReferencesFromCode(SyntaxEditor.Text)

        For Each sAssembly In m_oAssemblyListCode
            oItem = Me.ListViewReferenceList.Items.Add(sAssembly)

            oAssembly = GetLoadedAssembly(sAssembly)
            If oAssembly IsNot Nothing Then
                oItem.SubItems.Add(oAssembly.GetName.Version.ToString)
                oItem.SubItems.Add(VBNetEditorResource.txtCustom)
                oItem.SubItems.Add(oAssembly.CodeBase)

                VbParser.RegisterAssembly(oAssembly)
            Else
                ' Unlike AddReference, the name is passed to FullReference as written, without
                ' appending .dll.
                sFileName = m_oVBNetCompiler.FullReference(sAssembly)

                If File.Exists(sFileName) Then
                    oAssembly = Assembly.LoadFile(sFileName)

                    oItem.SubItems.Add(oAssembly.GetName.Version.ToString)
                    oItem.SubItems.Add(VBNetEditorResource.txtCustom)
                    oItem.SubItems.Add(oAssembly.CodeBase)

                    VbParser.RegisterAssembly(oAssembly)
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Only cut, copy, paste, undo and redo change state here; every other button keeps its enabled
    ''' state.
    ''' </summary>
    Private Sub UpdateCommands()

        Dim lIndex As Integer
        Dim sCommand As String

        ' Rückgängig, Rückgängig machen
        For lIndex = 0 To Me.ToolStrip.Items.Count - 1
            sCommand = Me.ToolStrip.Items(lIndex).Name

            If sCommand = VBNetEditorResource.cmdCut Then
                Me.ToolStrip.Items(lIndex).Enabled = SyntaxEditor.Selection.CanCut()
            ElseIf sCommand = VBNetEditorResource.cmdCopy Then
                Me.ToolStrip.Items(lIndex).Enabled = SyntaxEditor.Selection.CanCopy()
            ElseIf sCommand = VBNetEditorResource.cmdPaste Then
                Me.ToolStrip.Items(lIndex).Enabled = SyntaxEditor.Selection.CanPaste()
            ElseIf sCommand = VBNetEditorResource.cmdUndo Then
                ' Undo state belongs to the text source, which is cast to IUndo.
                Me.ToolStrip.Items(lIndex).Enabled = CType(SyntaxEditor.Source, IUndo).CanUndo()
            ElseIf sCommand = VBNetEditorResource.cmdRedo Then
                Me.ToolStrip.Items(lIndex).Enabled = CType(SyntaxEditor.Source, IUndo).CanRedo()
            End If
        Next lIndex

    End Sub

    Private Sub UpdateStatusbar()

        UpdateCommands()

        Me.slCurrentLine.Text = String.Format(VBNetEditorResource.txtLineY, SyntaxEditor.Position.Y + 1)

        If CInt(Me.slCurrentLine.Tag) <> SyntaxEditor.Position.Y Then
            Me.slCurrentLine.Tag = SyntaxEditor.Position.Y
            DoCmdCompileScript()
        End If

        Me.slCurrentColumn.Text = String.Format(VBNetEditorResource.txtColumnX, SyntaxEditor.Position.X + 1)

    End Sub

#End Region

#Region "Command"

    ''' <summary>
    ''' Loads the editor's current settings into the dialog first, so it opens with what is shown.
    ''' On OK they are applied at once; if the folder cannot be created the method returns after a
    ''' message, and the settings stay in effect for this session without being saved.
    ''' </summary>
    Public Sub DoCmdShowPreferences()

        m_frmConfiguration.SyntaxSettings.LoadFromEdit(SyntaxEditor)

        If m_frmConfiguration.ShowDialog() = DialogResult.OK Then
            m_frmConfiguration.SyntaxSettings.ApplyToEdit(SyntaxEditor)

            ' Verzeichnis bestimmen
            Dim sDirectory As String = System.IO.Path.GetDirectoryName(m_sSettingsFile)

            'Pfad erzeugen
            If Not System.IO.Directory.Exists(sDirectory) Then
                Try
                    System.IO.Directory.CreateDirectory(sDirectory)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
            End If

            Try
                m_frmConfiguration.SyntaxSettings.SaveFile(m_sSettingsFile)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Each clipboard command checks its Can method first and refreshes the status bar after
    ''' acting, which also updates button states.
    ''' </summary>
    Public Sub DoCmdCut()

        If SyntaxEditor.Selection.CanCut() Then
            SyntaxEditor.Selection.Cut()
            UpdateStatusbar()
        End If

    End Sub


    Public Sub DoCmdCopy()

        If SyntaxEditor.Selection.CanCopy() Then
            SyntaxEditor.Selection.Copy()
            UpdateStatusbar()
        End If

    End Sub


    Public Sub DoCmdPaste()

        If SyntaxEditor.Selection.CanPaste() Then
            SyntaxEditor.Selection.Paste()
            UpdateStatusbar()
        End If

    End Sub


    Public Sub DoCmdUndo()
        Dim oSyntaxUndo As IUndo

        ' The same source object provides undo and redo, so both commands and UpdateCommands cast
        ' it to IUndo.
        oSyntaxUndo = CType(SyntaxEditor.Source, IUndo)

        If oSyntaxUndo.CanUndo() Then
            oSyntaxUndo.Undo()
            UpdateStatusbar()
        End If

    End Sub

    Public Sub DoCmdRedo()
        Dim oSyntaxUndo As IUndo

        oSyntaxUndo = CType(SyntaxEditor.Source, IUndo)

        If oSyntaxUndo.CanRedo() Then
            oSyntaxUndo.Redo()
            UpdateStatusbar()
        End If

    End Sub

    Public Sub DoCmdSearch()

        SyntaxEditor.DisplaySearchDialog(Me)

    End Sub

    Public Sub DoCmdReplace()

        SyntaxEditor.DisplayReplaceDialog()
        ' Refreshing after the call updates button states and recompiles if the caret ended on
        ' another line.
        UpdateStatusbar()

    End Sub


    Public Sub DoCmdOpen()

        With Me.OpenFileDialog
            ' The filter joins the code-file entry formatted with m_sCodeFileExtension and an
            ' all-files entry; load errors only show a message.
            .Filter = String.Format(VBNetEditorResource.txtFileTypeCodeFiles, m_sCodeFileExtension) & "|" & VBNetEditorResource.txtFileTypeAllFiles

            If .ShowDialog(Me) = DialogResult.OK Then
                Try
                    Me.SyntaxEditor.LoadFile(.FileName)
                    UpdateStatusbar()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End With

    End Sub

    Public Sub DoCmdSave()

        With Me.SaveFileDialog
            .Filter = String.Format(VBNetEditorResource.txtFileTypeCodeFiles, m_sCodeFileExtension) & "|" & VBNetEditorResource.txtFileTypeAllFiles

            If .ShowDialog(Me) = DialogResult.OK Then
                Try
                    Me.SyntaxEditor.SaveFile(.FileName)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End With

    End Sub

    ''' <summary>
    ''' Compiles prefix, filtered custom code and suffix with the default and in-code references
    ''' and imports, and shows the compiler's messages in the error list. True when it compiled
    ''' without messages.
    ''' </summary>
    Public Function DoCmdCompileScript() As Boolean

        ' GetScriptCode is evaluated on every compile, so the current editor text and the current
        ' filter are always used.
        m_oVBNetCompiler.Compile(False, m_oAssemblyListDefault, String.Empty, False, m_oImportList, GetScriptCode(), _
                                 m_sMainClassName, m_sMainMethodName, m_aParameterValue, True, True)

        ' No results means the engine failed before producing messages; its message goes to the
        ' output and the error list keeps its previous content.
        If m_oVBNetCompiler.CompilerResults Is Nothing Then
            DoCmdPrintNewLine("{0}", m_oVBNetCompiler.ErrorMessage)
            Return False
        End If

        UpdateErrorList()
        ' Warnings are in the same Errors collection, so a script with only warnings also returns
        ' False.
        Return m_oVBNetCompiler.CompilerResults.Errors.Count = 0

    End Function

    ''' <summary>
    ''' Compiles and runs the main method with the parameter values, and prints its result, or
    ''' the error, to the Output tab. Compiler messages go to the error list.
    ''' </summary>
    Public Sub DoCmdRunScript()

        Dim sResult As String

        ' Without both names there is nothing to invoke, so the engine is not called.
        If String.IsNullOrEmpty(m_sMainClassName) OrElse String.IsNullOrEmpty(m_sMainMethodName) Then
            DoCmdPrintNewLine(VBNetEditorResource.txtInvokeMethodFromClass)
            Exit Sub
        End If

        sResult = m_oVBNetCompiler.Run(False, m_oAssemblyListDefault, String.Empty, False, m_oImportList, GetScriptCode(), _
                                       m_sMainClassName, m_sMainMethodName, m_aParameterValue, False)

        ' The error list is refreshed only when the engine produced compiler results.
        If m_oVBNetCompiler.CompilerResults IsNot Nothing Then
            UpdateErrorList()
        End If

        ' An engine error wins, then a non-empty result, then a message chosen only by whether a
        ' return type was given through SetVBCode; the default script leaves that type Nothing.
        If m_oVBNetCompiler.HasAnError Then
            DoCmdPrintNewLine("{0}", m_oVBNetCompiler.ErrorMessage)
        ElseIf sResult <> String.Empty Then
            DoCmdPrintNewLine("{0}", sResult)
        ElseIf m_tReturnValue IsNot Nothing Then
            DoCmdPrintNewLine(VBNetEditorResource.txtMethodReturnedValue)
        Else
            DoCmdPrintNewLine(VBNetEditorResource.txtMethodReturnedWithoutValue)
        End If

    End Sub

    ''' <summary>
    ''' Removes every tab tagged with a ColoredDictionary, then adds one tab per dictionary. A
    ''' removal shifts the following tabs, so the scan restarts from the first tab after each one;
    ''' when a full pass finds none, the For loop leaves lIndex equal to the tab count and the Do
    ''' loop ends. Example: tabs Errors, Output, References, D1, D2 take three passes.
    ''' </summary>
    Public Sub DoCmdUpdateDictionaryTabs()

        Dim oTabPage As TabPage
        Dim oListView As ListView
        Dim lIndex As Integer

        Do
            For lIndex = 0 To Me.TabControl.TabPages.Count - 1
                If Not Me.TabControl.TabPages(lIndex).Tag Is Nothing AndAlso TypeOf Me.TabControl.TabPages(lIndex).Tag Is ColoredDictionary Then
                    Me.TabControl.TabPages.RemoveAt(lIndex)
                    Exit For
                End If
            Next lIndex

            If lIndex > Me.TabControl.TabPages.Count - 1 Then
                Exit Do
            End If
        Loop

        For lIndex = 0 To m_oColoredDictionaryList.Count - 1
            oTabPage = New TabPage
            oTabPage.Name = "tab" & m_oColoredDictionaryList(lIndex).Name

            ' An image is added once per tab name and only if the dictionary has one; if adding it
            ' fails, a built-in table image is added under the same key.
            If Not m_ilTabPages.Images.ContainsKey(oTabPage.Name) AndAlso m_oColoredDictionaryList(lIndex).Image IsNot Nothing Then
                Try
                    m_ilTabPages.Images.Add(oTabPage.Name, m_oColoredDictionaryList(lIndex).Image)
                Catch ex As Exception
                    MsgBox(String.Format("Es ist ein Fehler beim Hinzufügen des TabPageImage '{0}' aufgetreten. Das Bild liegt im '{1}' Format vor.", oTabPage.Name, m_oColoredDictionaryList(lIndex).Image.PixelFormat.ToString) & ControlChars.CrLf & ex.ToString, MsgBoxStyle.Exclamation)
                    Try
                        m_ilTabPages.Images.Add(oTabPage.Name, VBNetEditorResource.imgTable)
                    Catch exx As Exception
                        MsgBox(exx.ToString)
                    End Try
                End Try
            End If


            oTabPage.SuspendLayout()
            ' The Tag marks the page as a dictionary tab, which the removal loop above relies on.
            oTabPage.Tag = m_oColoredDictionaryList(lIndex)
            oTabPage.Text = m_oColoredDictionaryList(lIndex).Name
            oTabPage.ToolTipText = "Ziehen Sie einen Wert mit gedrückter linken Maustaste in den Code."

            oListView = New ListView
            ' The list view is the page's first control, which the copy menu handlers rely on by
            ' reading Controls(0) of the selected tab.
            oTabPage.Controls.Add(oListView)
            oListView.SuspendLayout()
            oListView.Dock = DockStyle.Fill
            oListView.Location = New Point(3, 3)
            oListView.Name = "lv" & m_oColoredDictionaryList(lIndex).Name
            oListView.View = View.Details
            oListView.MultiSelect = False
            oListView.GridLines = True
            oListView.Columns.Clear()
            oListView.Columns.Add("Wert", 120, HorizontalAlignment.Left)
            oListView.Columns.Add("Beschreibung", 240, HorizontalAlignment.Left)
            oListView.AllowColumnReorder = False
            oListView.ForeColor = m_oColoredDictionaryList(lIndex).Color
            ' Dragging a selected entry with the left button starts a drag of its value text.
            AddHandler oListView.MouseMove, AddressOf Dictionary_MouseMove
            oListView.ContextMenuStrip = Me.ContextMenuStripDictionary
            oListView.ResumeLayout()

            FillListviewWithDictionary(oListView, m_oColoredDictionaryList(lIndex))

            ' Columns are sized after filling, so they fit the longest value and description.
            oListView.AutoResizeColumn(0, ColumnHeaderAutoResizeStyle.ColumnContent)
            oListView.AutoResizeColumn(1, ColumnHeaderAutoResizeStyle.ColumnContent)

            oTabPage.ResumeLayout(True)

            Me.TabControl.TabPages.Add(oTabPage)
            Me.TabControl.ImageList = m_ilTabPages

            oTabPage.ImageKey = oTabPage.Name
        Next lIndex

    End Sub

    ''' <summary>
    ''' Uses String.Format, so literal braces in sText must be doubled; callers pass arbitrary text
    ''' as the argument to "{0}". Brings the output tab forward.
    ''' </summary>
    Public Sub DoCmdPrint(ByVal sText As String, ByVal ParamArray args() As Object)

        Me.TextBoxOutput.AppendText(String.Format(sText, args))
        Me.TextBoxOutput.ScrollToCaret()
        Me.TabControl.SelectedTab = TabPageOutput

    End Sub

    ''' <summary>
    ''' A line break goes before the text only when the box already has content, so the output never
    ''' starts with an empty line.
    ''' </summary>
    Public Sub DoCmdPrintNewLine(ByVal sText As String, ByVal ParamArray args() As Object)

        If Me.TextBoxOutput.Text <> String.Empty Then
            Me.TextBoxOutput.AppendText(ControlChars.CrLf)
        End If


        Me.TextBoxOutput.AppendText(String.Format(sText, args))
        Me.TextBoxOutput.ScrollToCaret()
        Me.TabControl.SelectedTab = TabPageOutput

    End Sub

    ''' <summary>
    ''' The move runs between BeginUpdate and EndUpdate on the source, after an extra state flag is
    ''' set on it; Finally makes sure EndUpdate runs even if the move throws. lRow is zero-based.
    ''' </summary>
    Public Sub DoCmdMoveToLine(ByVal lRow As Integer)

        Dim lOldRow As Integer

        lOldRow = SyntaxEditor.Position.Y

        SyntaxEditor.Source.BeginUpdate()
        Try
            Dim oSource As ITextSource = SyntaxEditor.Source

            oSource.State = oSource.State Or CType(&H40000, NotifyState)
            SyntaxEditor.MoveToLine(lRow)
        Finally
            SyntaxEditor.Source.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Splits the selection on CrLf dropping empty entries, prefixes each line with an apostrophe
    ''' and writes every line back followed by a line break. Example: a, a blank line and b become
    ''' 'a and 'b plus a trailing line break, so blank lines in the selection disappear. A selection
    ''' not starting at column 0 gets the apostrophe at the selection start.
    ''' </summary>
    Public Sub DoCmdCommentOutLines()

        ' Alle Zeilen auswählen, die zum Kommentieren anstehen
        Dim aLines As String()
        Dim lLine As Integer
        Dim sbLines As New StringBuilder
        Dim sLine As String

        aLines = SyntaxEditor.Selection.SelectedText.Split(New String() {ControlChars.CrLf}, StringSplitOptions.RemoveEmptyEntries)

        ' Alle selektierten Zeilen durchlaufen
        For lLine = 0 To aLines.Length - 1
            sLine = "'" & aLines(lLine)

            If lLine = aLines.Length - 1 Then
                sbLines.AppendLine(sLine)
            Else
                sbLines.AppendLine(sLine)
            End If
        Next

        ' With nothing selected the built text is empty.
        SyntaxEditor.Selection.SelectedText = sbLines.ToString

    End Sub

    ''' <summary>
    ''' For each non-empty line whose trimmed start is an apostrophe, leading whitespace and that
    ''' one apostrophe are removed; other lines stay as they were. Example: two spaces then 'x = 1
    ''' become x = 1, losing the indent, while x = 1 is kept. Whitespace-only lines become empty,
    ''' and empty lines are dropped by the split.
    ''' </summary>
    Public Sub DoCmdUnCommentLines()

        Dim sbLines As New StringBuilder
        Dim sLine As String

        Dim lLine As Integer
        Dim aLines As String()

        sLine = String.Empty

        aLines = SyntaxEditor.Selection.SelectedText.Split(New String() {ControlChars.CrLf}, StringSplitOptions.RemoveEmptyEntries)

        ' Alle selektierten Zeilen durchlaufen
        For lLine = 0 To aLines.Length - 1

            If aLines(lLine).TrimStart.Length > 0 Then
                If aLines(lLine).TrimStart().Chars(0) = "'"c Then
                    sLine = aLines(lLine).TrimStart.Substring(1)
                Else
                    sLine = aLines(lLine)
                End If
            Else
                sLine = String.Empty
            End If

            If lLine = aLines.Length - 1 Then
                sbLines.AppendLine(sLine)
            Else
                sbLines.AppendLine(sLine)
            End If
        Next

        SyntaxEditor.Selection.SelectedText = sbLines.ToString

    End Sub

#End Region

#Region "Privater Eventhandler"

    ''' <summary>
    ''' Sorting is off while filling so rows are not re-sorted on each add, then switched to
    ''' ascending, which orders rows by the value column. Each row holds a key with its description
    ''' as sub-item.
    ''' </summary>
    Private Sub FillListviewWithDictionary(ByVal oListview As ListView, ByVal oDictionary As ColoredDictionary)

        oListview.Sorting = SortOrder.None
        oListview.Items.Clear()

        For Each oPair As KeyValuePair(Of String, String) In oDictionary.Dictionary
            oListview.Items.Add(oPair.Key).SubItems.Add(oPair.Value)
        Next


        oListview.Sorting = SortOrder.Ascending

    End Sub


    ''' <summary>
    ''' Dispatches on the button Name set in InitCommands; separators and other names fall through
    ''' without action.
    ''' </summary>
    Private Sub ToolStrip_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip.ItemClicked

        Select Case e.ClickedItem.Name

            Case VBNetEditorResource.cmdOpen
                DoCmdOpen()
            Case VBNetEditorResource.cmdSave
                DoCmdSave()
            Case VBNetEditorResource.cmdRunScript
                DoCmdRunScript()
            Case VBNetEditorResource.cmdShowPreferences
                DoCmdShowPreferences()
            Case VBNetEditorResource.cmdCut
                DoCmdCut()
            Case VBNetEditorResource.cmdCopy
                DoCmdCopy()
            Case VBNetEditorResource.cmdPaste
                DoCmdPaste()
            Case VBNetEditorResource.cmdUndo
                DoCmdUndo()
            Case VBNetEditorResource.cmdRedo
                DoCmdRedo()
            Case VBNetEditorResource.cmdSearch
                DoCmdSearch()
            Case VBNetEditorResource.cmdReplace
                DoCmdReplace()
            Case VBNetEditorResource.cmdCommentOutLines
                DoCmdCommentOutLines()
            Case VBNetEditorResource.cmdUncommentLines
                DoCmdUnCommentLines()

        End Select

    End Sub

    ''' <summary>
    ''' A missing or non-numeric line sub-item ends the handler. The listed line is one-based, hence
    ''' the -1 for MoveToLine, and the whole line is selected.
    ''' </summary>
    Private Sub ListViewErrorList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewErrorList.DoubleClick

        Dim oSelectedItem As ListViewItem
        Dim lLine, lColumn As Integer

        If Me.ListViewErrorList.SelectedItems.Count = 0 Then Exit Sub

        oSelectedItem = Me.ListViewErrorList.SelectedItems.Item(0)
        If oSelectedItem Is Nothing Then Exit Sub

        If Not Integer.TryParse(oSelectedItem.SubItems(3).Text, lLine) Then Exit Sub

        If Not Integer.TryParse(oSelectedItem.SubItems(4).Text, lColumn) Then lColumn = -1

        ' Zur entsprechenden Stelle scrollen und die Zeile selektieren
        Me.SyntaxEditor.Select()

        SyntaxEditor.MoveToLine(lLine - 1)
        SyntaxEditor.Selection.SelectLine()

    End Sub

    ''' <summary>
    ''' A click can move the caret to another line, which through UpdateStatusbar triggers a
    ''' compile.
    ''' </summary>
    Private Sub SyntaxEditor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditor.Click
        UpdateStatusbar()
    End Sub

    ''' <summary>
    ''' State carried between CustomDraw calls for a string literal whose quotes fall in different
    ''' drawn pieces: whether a closing quote is awaited, the line being scanned, the text gathered
    ''' so far and the combined rectangle to underline.
    ''' </summary>
    Private m_bundSeekingExit As Boolean
    Private m_lundLineIndex As Integer
    Private m_sundText As String
    Private m_oundRecordBounds As Rectangle

    ''' <summary>
    ''' Called for each drawn piece of a line before and after drawing. After drawing, it searches
    ''' the piece for double-quoted literals and underlines those found in a dictionary, and draws
    ''' wavy lines and gutter icons from the last compile results. Before drawing, it shades prefix,
    ''' suffix and trailing lines.
    ''' </summary>
    Private Sub SyntaxEditor_CustomDraw(ByVal sender As System.Object, ByVal e As QWhale.Editor.CustomDrawEventArgs) Handles SyntaxEditor.CustomDraw

        Dim lErrorIndex As Integer
        ' DisplayPointToPoint turns the display line into a source line; +1 makes it one-based
        ' like the error list and compiler lines minus CodeLineOffset.
        Dim lGutterLine As Integer = Me.SyntaxEditor.DisplayLines.DisplayPointToPoint(0, e.DrawInfo.Line).Y + 1

        ' While no rectangle has been recorded yet, the literal state is reset on every call.
        If m_oundRecordBounds = Rectangle.Empty Then
            m_bundSeekingExit = False
            m_lundLineIndex = -1
            m_sundText = String.Empty
        End If

        Dim lImage As Integer
        Dim lStartTextIndex As Integer = -1
        Dim lEndTextIndex As Integer = -1

        ' Namen und Bezeichnungen aus den Dictionaries müssen im Code unterstrichen werden
        If e.DrawStage = DrawStage.After Then
            ' A new line cancels any open literal, so a literal is never joined across lines.
            If Me.m_lundLineIndex <> e.DrawInfo.Line Then
                If m_lundLineIndex >= 0 Then
                    ' Wurde eine zu zeichnende Zeile verlassen, dann den Status wieder für die nächste Zeile bereinigen
                    ' Spätestens jetzt muss eine ggf. zu zeichnende Rechteckbegrenzung zum Zeichnen ausgelöst werden
                    m_bundSeekingExit = False
                    m_sundText = String.Empty
                End If

                m_lundLineIndex = e.DrawInfo.Line
            End If

            If Not String.IsNullOrEmpty(e.DrawInfo.Text) Then

                Do
                    ' Each pass searches after the previous closing quote; both indices start at
                    ' -1, so the first search begins at 0.
                    lStartTextIndex = e.DrawInfo.Text.IndexOf(ControlChars.Quote, lEndTextIndex + 1)
                    lEndTextIndex = e.DrawInfo.Text.IndexOf(ControlChars.Quote, lStartTextIndex + 1)

                    If lStartTextIndex >= 0 Then
                        ' Doubled quotes inside a literal are skipped: when a quote is followed by
                        ' another, the search moves past the pair. Example: in "a""b" the end
                        ' first lands on the quote after a, sees the next quote, and moves on to
                        ' the final quote at index 5.
                        Do
                            If lEndTextIndex < 0 Then Exit Do ' Nichts gefunden

                            If lEndTextIndex >= e.DrawInfo.Text.Length - 1 Then
                                Exit Do
                            End If

                            If e.DrawInfo.Text.Chars(lEndTextIndex + 1) <> ControlChars.Quote Then
                                Exit Do
                            End If

                            lEndTextIndex += 1
                            lEndTextIndex = e.DrawInfo.Text.IndexOf(ControlChars.Quote, lEndTextIndex + 1)
                        Loop

                        ' No closing quote in this piece: either the literal opens here and the
                        ' text from the quote on is kept while its end is awaited, or a literal
                        ' opened in an earlier piece closes at this quote, so the text up to it is
                        ' appended, the rectangle widened by this piece and the whole literal
                        ' tested.
                        If lEndTextIndex < 0 Then
                            If Not m_bundSeekingExit Then
                                m_sundText = e.DrawInfo.Text.Substring(lStartTextIndex)
                                m_oundRecordBounds = e.Rect
                                m_bundSeekingExit = True
                            Else
                                m_sundText &= e.DrawInfo.Text.Substring(0, lStartTextIndex + 1)
                                m_oundRecordBounds.Width += e.Rect.Width
                                e.Rect.Width = m_oundRecordBounds.Width

                                UnderlineIfExistsInDictionaries(e.Painter, m_oundRecordBounds, m_sundText)

                                m_sundText = String.Empty
                                m_bundSeekingExit = False
                            End If

                        ElseIf lEndTextIndex >= e.DrawInfo.Text.Length - 1 Then
                            ' Literal ends on the piece's last character: a complete literal is
                            ' tested with the piece's rectangle, while one continuing from an
                            ' earlier piece is only appended and widened. Setting both indices to
                            ' -1 ends the scan of this piece.
                            If Not m_bundSeekingExit Then
                                m_sundText = e.DrawInfo.Text.Substring(lStartTextIndex, lEndTextIndex - lStartTextIndex + 1)
                                m_oundRecordBounds = e.Rect

                                UnderlineIfExistsInDictionaries(e.Painter, m_oundRecordBounds, m_sundText)

                                m_sundText = String.Empty
                                m_bundSeekingExit = False

                                lStartTextIndex = -1
                                lEndTextIndex = -1
                            Else
                                m_sundText &= e.DrawInfo.Text.Substring(lStartTextIndex, lEndTextIndex - lStartTextIndex + 1)

                                m_oundRecordBounds.Width += e.Rect.Width

                                lStartTextIndex = -1
                                lEndTextIndex = -1

                            End If

                        Else
                            ' Closing quote inside the piece: the literal is tested at once, with
                            ' the rectangle of the whole piece, and the scan continues after it.
                            m_sundText = e.DrawInfo.Text.Substring(lStartTextIndex, lEndTextIndex - lStartTextIndex + 1)
                            m_oundRecordBounds = e.Rect

                            UnderlineIfExistsInDictionaries(e.Painter, m_oundRecordBounds, m_sundText)

                            m_sundText = String.Empty
                            m_bundSeekingExit = False
                        End If

                    Else
                        ' A piece without quotes inside an open literal becomes part of it.
                        If m_bundSeekingExit Then
                            m_sundText &= e.DrawInfo.Text
                            m_oundRecordBounds.Width += e.Rect.Width
                        End If
                    End If

                Loop Until lStartTextIndex = -1 Or lEndTextIndex = -1
            End If
        End If

        Select Case e.DrawStage

            Case DrawStage.Before
                If lGutterLine <= m_lPrefixCodeLines Or lGutterLine > SyntaxEditor.Source.Lines.Count - m_lSuffixCodeLines - 1 Then
                    If (CInt(e.DrawState) And 256) <> 0 Or (CInt(e.DrawState) And 2) <> 0 Then
                        e.Painter.BackColor = Color.WhiteSmoke
                    End If
                End If

            Case DrawStage.After

                ' For compiler messages on this line with either handled error number, the piece
                ' is compared, ignoring case, with the third space-separated word of the error
                ' text, and a blue wave is drawn along its bottom on a match.
                If (CInt(e.DrawState) And 2) <> 0 AndAlso e.DrawInfo.Text.Trim() <> String.Empty Then
                    If m_oVBNetCompiler.CompilerResults IsNot Nothing AndAlso m_oVBNetCompiler.CompilerResults.Errors.Count > 0 Then
                        For lErrorNumber As Integer = 0 To m_oVBNetCompiler.CompilerResults.Errors.Count - 1
                            If lGutterLine = m_oVBNetCompiler.CompilerResults.Errors(lErrorNumber).Line - m_oVBNetCompiler.CodeLineOffset Then

                                Select Case m_oVBNetCompiler.CompilerResults.Errors(lErrorNumber).ErrorNumber
                                    ' Wenn ein Bezeichner fehlt, dann im eigenen geparsten Code das Wort suchen und mit einer welligen Linie unterlegen 
                                    Case "BC30451", "BC30002"
                                        If String.Compare(e.DrawInfo.Text, m_oVBNetCompiler.CompilerResults.Errors(lErrorNumber).ErrorText.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)(2), True) = 0 Then
                                            e.Painter.DrawWave(New Rectangle(e.Rect.X, e.Rect.Y + e.Rect.Height - 3, e.Rect.Width, 2), Color.Blue)
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If

                'draw error
                If (CInt(e.DrawState) And 256) <> 0 Then
                    ' Anstelle des Punktes nun das Icon an den entsprechenden Stellen einsetzen
                    If m_oVBNetCompiler.CompilerResults IsNot Nothing AndAlso m_oVBNetCompiler.CompilerResults.Errors.Count > 0 Then

                        ' Several messages on one line are drawn side by side, 16 pixels apart:
                        ' the second icon starts at X + 16.
                        lErrorIndex = 0

                        For lErrorNumber As Integer = 0 To m_oVBNetCompiler.CompilerResults.Errors.Count - 1
                            If lGutterLine = m_oVBNetCompiler.CompilerResults.Errors(lErrorNumber).Line - m_oVBNetCompiler.CodeLineOffset Then
                                If m_oVBNetCompiler.CompilerResults.Errors(lErrorNumber).IsWarning Then
                                    lImage = 1
                                Else
                                    lImage = 2
                                End If

                                ' Same image indices as the error list: 1 for a warning, 2 for an
                                ' error.
                                e.Painter.DrawImage(Me.ImageListErrorList, lImage, New Rectangle(e.Rect.X + lErrorIndex * 16, e.Rect.Y, 16, 16))
                                lErrorIndex += 1
                            End If
                        Next
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' The literal text passed here includes its quote characters; the first dictionary containing
    ''' it supplies the colour.
    ''' </summary>
    Private Sub UnderlineIfExistsInDictionaries(ByVal oPaint As IPainter, ByVal oRect As Rectangle, ByVal Value As String)
        Dim oColor As Color
        Dim sDictionaryName As String = String.Empty
        Dim sDescription As String = String.Empty

        If ExistsInDictionaries(Value, sDictionaryName, sDescription, oColor) Then
            DrawUnderLine(oPaint, oRect, oColor)
        End If

    End Sub

    ''' <summary>
    ''' Starts dragging the selected entry's value whenever the mouse moves with the left button
    ''' down; the drop target decides what to do with the text.
    ''' </summary>
    Private Sub Dictionary_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            With CType(sender, ListView)
                If .SelectedItems.Count > 0 Then
                    .DoDragDrop(.SelectedItems(0).Text, DragDropEffects.All)
                End If
            End With
        End If

    End Sub

    Private Sub SyntaxEditor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SyntaxEditor.KeyUp

        UpdateStatusbar()

        ' F5 kompiliert und startet den Editor
        If e.KeyCode = Keys.F5 Then
            DoCmdRunScript()
        End If

        ' Strg + A wählt alles aus
        If e.Control And e.KeyCode = Keys.A Then
            e.SuppressKeyPress = False

            Me.SyntaxEditor.MoveToLine(Me.SyntaxEditor.Lines.Count - m_lSuffixCodeLines - 2)
            Me.SyntaxEditor.MoveLineEnd()
            Me.SyntaxEditor.Selection.SelectLineBegin()

            ' Count - suffix - prefix - 3 equals the custom line count minus 2, so the loop runs
            ' one time fewer than there are custom lines.
            For lIndex As Integer = 0 To SyntaxEditor.Lines.Count - m_lSuffixCodeLines - m_lPrefixCodeLines - 3
                Me.SyntaxEditor.Selection.SelectLineUp()
            Next
        End If

    End Sub

    Private Sub SyntaxEditor_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SyntaxEditor.MouseMove
    End Sub


    Private Sub SyntaxEditor_NeedCodeCompletion(ByVal sender As Object, ByVal e As QWhale.Syntax.CodeCompletionArgs) Handles SyntaxEditor.NeedCodeCompletion
    End Sub

    Private Sub SyntaxEditor_SourceStateChanged(ByVal sender As Object, ByVal e As QWhale.Editor.NotifyEventArgs) Handles SyntaxEditor.SourceStateChanged

    End Sub

    Private Sub SyntaxEditor_WordSpell(ByVal sender As Object, ByVal e As QWhale.Editor.TextSource.WordSpellEventArgs) Handles SyntaxEditor.WordSpell
    End Sub

    ''' <summary>
    ''' Dropped text, such as a dictionary value, is inserted at the caret. Dropped files already in
    ''' either reference list are refused with a message, comparing the full dropped path with the
    ''' stored names; each other file is written as a commented AddReference line holding its path.
    ''' </summary>
    Private Sub ListViewReferenceList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewReferenceList.DragDrop

        Dim sFiles As String()
        Dim sFile As String
        Dim lIndex As Integer


        If e.Data.GetDataPresent(DataFormats.Text) Then
            ' Namespace verwenden
            CType(SyntaxEditor.Source, IEdit).Insert(e.Data.GetData(DataFormats.Text).ToString)
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Assembly-Import verwendens

            sFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())

            For lIndex = 0 To sFiles.Length - 1

                If m_oAssemblyListCode.Contains(sFiles(lIndex)) Then
                    MsgBox(String.Format("Assembly '{0}' wird bereits im Code referenziert.", sFiles(lIndex)))
                ElseIf m_oAssemblyListDefault.Contains(sFiles(lIndex)) Then
                    MsgBox(String.Format("Assembly '{0}' wird bereits standardmäßig referenziert.", sFiles(lIndex)))
                Else

                    ' Referenzzeile in die Zeile 1 hinter PrefixCode schieben
                    sFile = String.Format("' AddReference(""{0}"")", sFiles(lIndex))

                    ' Moving to the last prefix line and starting a new line puts the inserted
                    ' text at the top of the custom area.
                    Me.SyntaxEditor.Source.MoveToLine(m_lPrefixCodeLines - 1)
                    Me.SyntaxEditor.Source.NewLine()


                    Me.SyntaxEditor.Source.Insert(sFile & ControlChars.CrLf)
                    Me.SyntaxEditor.Source.NewLine()
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Files and text are both accepted as a move; the status bar shows the data object's type
    ''' name.
    ''' </summary>
    Private Sub ListViewReferenceList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListViewReferenceList.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Or e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If

        Me.slStatus.Text = e.Data.ToString

    End Sub

    ''' <summary>
    ''' Copies the selected entry's value; relies on the selected tab's first control being a
    ''' dictionary list view, as the context menu is attached only to those.
    ''' </summary>
    Private Sub MenuCopyValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCopyValue.Click

        Dim oListView As ListView

        oListView = CType(Me.TabControl.SelectedTab.Controls(0), ListView)

        If oListView.SelectedItems IsNot Nothing AndAlso oListView.SelectedItems.Count > 0 Then
            Try
                Clipboard.Clear()
                Clipboard.SetText(oListView.SelectedItems(0).Text)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Like copying the value, but takes the description sub-item.
    ''' </summary>
    Private Sub MenuCopyDescription_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCopyDescription.Click

        Dim oListView As ListView

        oListView = CType(Me.TabControl.SelectedTab.Controls(0), ListView)

        If oListView.SelectedItems IsNot Nothing AndAlso oListView.SelectedItems.Count > 0 Then

            Try
                Clipboard.Clear()
                Clipboard.SetText(oListView.SelectedItems(0).SubItems(1).Text)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Dictionaries are checked in list order and the first one containing the value wins; the
    ''' ByRef outputs are written only on a match.
    ''' </summary>
    Private Function ExistsInDictionaries(ByVal Value As String, ByRef DictionaryName As String, ByRef Description As String, ByRef oDictionaryColor As Color) As Boolean

        Dim lIndex As Integer

        For lIndex = 0 To m_oColoredDictionaryList.Count - 1
            If m_oColoredDictionaryList(lIndex).Contains(Value) Then
                DictionaryName = m_oColoredDictionaryList(lIndex).Name
                Description = m_oColoredDictionaryList(lIndex).Item(Value)
                oDictionaryColor = m_oColoredDictionaryList(lIndex).Color

                Return True

            End If
        Next lIndex

        Return False

    End Function

    ''' <summary>
    ''' The whole script: prefix, filtered custom code and suffix, so its lines are the editor's.
    ''' </summary>
    Private Function GetScriptCode() As String

        Return m_sPrefixCode & ControlChars.CrLf & GetFilteredCode(GetCustomCode()) & m_sSuffixCode

    End Function

    Private Function GetFilteredCode(ByVal sCode As String) As String

        If m_delCodeFilter Is Nothing Then
            Return sCode
        End If

        Return m_delCodeFilter(sCode)

    End Function

    ''' <summary>
    ''' Returns the first assembly loaded in the current AppDomain whose simple name equals
    ''' AssemblyName ignoring case, or Nothing; it never loads anything.
    ''' </summary>
    Private Function GetLoadedAssembly(ByVal AssemblyName As String) As Assembly

        Dim lIndex As Integer
        Dim oAssembly As Assembly

        For lIndex = 0 To AppDomain.CurrentDomain.GetAssemblies.Length - 1
            oAssembly = AppDomain.CurrentDomain.GetAssemblies()(lIndex)

            If String.Compare(AssemblyName, oAssembly.GetName.Name, True) = 0 Then
                Return oAssembly
            End If
        Next lIndex

        Return Nothing

    End Function

    Private Sub DrawUnderLine(ByVal e As QWhale.Editor.CustomDrawEventArgs, ByVal oColor As Color)
        DrawUnderLine(e.Painter, e.Rect, oColor)
    End Sub

    ''' <summary>
    ''' Draws an underline with short upturned ends: a slanted tick at each end rising 4 pixels from
    ''' the rectangle's bottom, and a line between them one pixel above the bottom. Example: X 10, Y
    ''' 20, width 50, height 16 give ticks from (12,36) to (11,32) and from (58,36) to (59,32) and a
    ''' line from (12,35) to (58,35).
    ''' </summary>
    Private Sub DrawUnderLine(ByVal oPaint As IPainter, ByVal oRect As Rectangle, ByVal oColor As Color)

        oPaint.DrawLine(oRect.X + 2, oRect.Y + oRect.Height, _
                        oRect.X + 1, oRect.Y + oRect.Height - 4, _
                        oColor, 1, Drawing2D.DashStyle.Solid)

        oPaint.DrawLine(oRect.X + 2, oRect.Y + oRect.Height - 1, _
                        oRect.X + oRect.Width - 2, oRect.Y + oRect.Height - 1, _
                        oColor, 1, Drawing2D.DashStyle.Solid)

        oPaint.DrawLine(oRect.X + oRect.Width - 2, oRect.Y + oRect.Height, _
                        oRect.X + oRect.Width - 1, oRect.Y + oRect.Height - 4, _
                        oColor, 1, Drawing2D.DashStyle.Solid)

    End Sub

#End Region

End Class
