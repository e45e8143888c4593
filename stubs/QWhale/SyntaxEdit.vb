' Stand-in for the QWhale syntax editor control (QWhale.Editor.SyntaxEdit) used by 006's
' VBNetEditor: a RichTextBox with a line-number gutter. The text is kept as a list of lines
' (Text gives and takes them joined by CR+LF), lines can be read-only, and edits can be undone.
' CustomDraw is raised for each line of the gutter and for each piece (word, string literal,
' sign) of the text, so the owner can mark them.
Imports QWhale.Common
Imports QWhale.Editor.TextSource

Namespace Editor

    Public Class SyntaxEdit
        Inherits UserControl

        Public Event CustomDraw(ByVal sender As Object, ByVal e As CustomDrawEventArgs)
        ''' <summary>
        ''' This stub never raises NeedCodeCompletion or WordSpell, so their handlers do not run,
        ''' whereas QWhale's editor raises them for code completion and spell checking.
        ''' </summary>
        Public Event NeedCodeCompletion(ByVal sender As Object, ByVal e As Syntax.CodeCompletionArgs)
        Public Event SourceStateChanged(ByVal sender As Object, ByVal e As NotifyEventArgs)
        Public Event WordSpell(ByVal sender As Object, ByVal e As WordSpellEventArgs)

        Private WithEvents m_oText As RichTextBox
        Private WithEvents m_oGutterPanel As Panel
        Private m_oLines As New List(Of String)
        Private m_oReadOnly As New List(Of Boolean)
        Private m_lUpdating As Integer
        Private m_bDirty As Boolean
        Private m_oUndo As New Stack(Of Object())
        Private m_oRedo As New Stack(Of Object())
        Private m_oSource As EditSource
        Private m_oSelection As Selection
        Private m_oGutter As New Gutter
        Private m_oSyntaxPaint As New SyntaxPaint
        Private m_oSettings As New SyntaxSettings
        Private m_oDisplayLines As New DisplayLines
        Private m_oStringList As StringList
        Private m_oSearchDialog As Dialogs.DlgSearch
        ''' <summary>
        ''' This stub never reads Lexer, so no colouring comes from it, and the pieces handed to
        ''' CustomDraw come from a fixed pattern in FormatText. QWhale's editor parses the text with
        ''' its lexer for highlighting.
        ''' </summary>
        Public Lexer As Syntax.Parsers.VbParser
        Public Modified As Boolean

        Public Sub New()
            m_oText = New RichTextBox
            m_oText.Dock = DockStyle.Fill
            m_oText.WordWrap = False
            m_oText.AcceptsTab = True
            m_oText.HideSelection = False
            m_oText.Font = New Font(FontFamily.GenericMonospace, 9)
            m_oGutterPanel = New Panel
            m_oGutterPanel.Dock = DockStyle.Left
            m_oGutterPanel.Width = 48
            m_oGutterPanel.BackColor = SystemColors.Control
            Controls.Add(m_oText)
            Controls.Add(m_oGutterPanel)
            m_oLines.Add(String.Empty)
            m_oReadOnly.Add(False)
            m_oSource = New EditSource(Me)
            m_oSelection = New Selection(Me)
            m_oStringList = New StringList(Me)
            m_oGutter.m_oOwner = Me
        End Sub

        Public Sub New(ByVal oContainer As System.ComponentModel.IContainer)
            Me.New()
            oContainer.Add(Me)
        End Sub

#Region "Properties"

        Public Overrides Property Text() As String
            Get
                Return String.Join(ControlChars.CrLf, m_oLines.ToArray)
            End Get
            Set(ByVal value As String)
                If m_oText Is Nothing Then Exit Property
                SetLines(SplitLines(value), True)
            End Set
        End Property

        Public Shadows ReadOnly Property Lines() As StringList
            Get
                Return m_oStringList
            End Get
        End Property

        Public ReadOnly Property Source() As ITextSource
            Get
                Return m_oSource
            End Get
        End Property

        Public ReadOnly Property Selection() As Selection
            Get
                Return m_oSelection
            End Get
        End Property

        Public ReadOnly Property Gutter() As Gutter
            Get
                Return m_oGutter
            End Get
        End Property

        Public ReadOnly Property SyntaxPaint() As SyntaxPaint
            Get
                Return m_oSyntaxPaint
            End Get
        End Property

        Public ReadOnly Property SyntaxSettings() As SyntaxSettings
            Get
                Return m_oSettings
            End Get
        End Property

        Public ReadOnly Property DisplayLines() As DisplayLines
            Get
                Return m_oDisplayLines
            End Get
        End Property

        ''' <summary>The caret: X is the column, Y the line, both zero-based.</summary>
        Public ReadOnly Property Position() As Point
            Get
                Return IndexToPoint(m_oText.SelectionStart)
            End Get
        End Property

        ''' <summary>The text box itself (for the search dialog).</summary>
        Friend ReadOnly Property TextBox() As RichTextBox
            Get
                Return m_oText
            End Get
        End Property

#End Region

#Region "Methods"

        Public Sub SetLineReadonly(ByVal Line As Integer, ByVal bReadOnly As Boolean)
            m_oReadOnly(Line) = bReadOnly
            FormatText()
        End Sub

        Public Function IsLineReadonly(ByVal Line As Integer) As Boolean
            Return m_oReadOnly(Line)
        End Function

        Public Sub MoveToLine(ByVal Line As Integer)
            SetCaret(0, Line)
        End Sub

        Public Sub MoveLineEnd()
            Dim oPos As Point = Position
            SetCaret(m_oLines(oPos.Y).Length, oPos.Y)
        End Sub

        Public Sub ShowCaret(ByVal X As Integer, ByVal Y As Integer)
            SetCaret(X, Y)
        End Sub

        Public Sub ResetModified()
            Modified = False
        End Sub

        Public Sub UpdateView()
            m_oText.TabStop = True
            FormatText()
        End Sub

        Public Overrides Sub Refresh()
            FormatText()
            MyBase.Refresh()
        End Sub

        Public Shadows Sub [Select]()
            m_oText.Select()
        End Sub

        ''' <summary>Loads a text file; lines equal to the present ones at the start and the end keep their read-only mark.</summary>
        Public Sub LoadFile(ByVal FileName As String)
            SetLines(SplitLines(IO.File.ReadAllText(FileName)), True)
        End Sub

        Public Sub SaveFile(ByVal FileName As String)
            IO.File.WriteAllText(FileName, Text)
            Modified = False
        End Sub

        Public Sub DisplaySearchDialog(ByVal oOwner As Control)
            ShowSearchDialog(False)
        End Sub

        Public Sub DisplayReplaceDialog()
            ShowSearchDialog(True)
        End Sub

        Private Sub ShowSearchDialog(ByVal bReplace As Boolean)
            If m_oSearchDialog Is Nothing OrElse m_oSearchDialog.IsDisposed Then m_oSearchDialog = New Dialogs.DlgSearch(Me)
            m_oSearchDialog.ReplaceMode = bReplace
            If SelectionLength > 0 Then m_oSearchDialog.FindText = Selection.SelectedText
            m_oSearchDialog.Show(FindForm())
            m_oSearchDialog.Activate()
        End Sub

        ''' <summary>Selects the next occurrence after the caret (from the start when none follows).</summary>
        Friend Function FindNext(ByVal sFind As String) As Boolean
            Dim sText As String = Text
            Dim oPos As Point = IndexToPoint(m_oText.SelectionStart + SelectionLength)
            Dim lFrom As Integer = PointToOffset(oPos)
            Dim lFound As Integer
            If sFind = String.Empty Then Return False
            lFound = sText.IndexOf(sFind, lFrom, StringComparison.CurrentCultureIgnoreCase)
            If lFound < 0 Then lFound = sText.IndexOf(sFind, StringComparison.CurrentCultureIgnoreCase)
            If lFound < 0 Then Return False
            SelectOffsets(lFound, lFound + sFind.Length)
            Return True
        End Function

        ''' <summary>Replaces every occurrence outside the read-only lines; returns the count.</summary>
        Friend Function ReplaceAll(ByVal sFind As String, ByVal sReplace As String) As Integer
            Dim lCount As Integer
            Dim oLines As New List(Of String)(m_oLines)
            Dim lIndex As Integer
            If sFind = String.Empty Then Return 0
            For lLine As Integer = 0 To oLines.Count - 1
                If Not m_oReadOnly(lLine) Then
                    lIndex = oLines(lLine).IndexOf(sFind, StringComparison.CurrentCultureIgnoreCase)
                    Do While lIndex >= 0
                        oLines(lLine) = oLines(lLine).Substring(0, lIndex) & sReplace & oLines(lLine).Substring(lIndex + sFind.Length)
                        lCount += 1
                        lIndex = oLines(lLine).IndexOf(sFind, lIndex + sReplace.Length, StringComparison.CurrentCultureIgnoreCase)
                    Loop
                End If
            Next
            If lCount > 0 Then SetLines(oLines, True)
            Return lCount
        End Function

#End Region

#Region "Text model"

        Friend Shared Function SplitLines(ByVal sText As String) As List(Of String)
            Return New List(Of String)(sText.Split(New String() {ControlChars.CrLf, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.None))
        End Function

        Friend ReadOnly Property LineList() As List(Of String)
            Get
                Return m_oLines
            End Get
        End Property

        ''' <summary>A value holding line breaks (as StringBuilder.AppendLine gives here, LF alone) becomes several lines.</summary>
        Friend Sub InsertLine(ByVal Line As Integer, ByVal sText As String)
            Dim oNew As List(Of String) = SplitLines(sText)
            PushUndo()
            m_oLines.InsertRange(Line, oNew)
            For lIndex As Integer = 1 To oNew.Count
                m_oReadOnly.Insert(Line, False)
            Next
            WriteView()
        End Sub

        Friend Sub RemoveLine(ByVal Line As Integer)
            PushUndo()
            m_oLines.RemoveAt(Line)
            m_oReadOnly.RemoveAt(Line)
            If m_oLines.Count = 0 Then
                m_oLines.Add(String.Empty)
                m_oReadOnly.Add(False)
            End If
            WriteView()
        End Sub

        ''' <summary>
        ''' Replaces all lines. Lines equal to the old ones at the start and at the
        ''' end keep their read-only marks, the others are editable.
        ''' </summary>
        Friend Sub SetLines(ByVal oNew As List(Of String), ByVal bUndoable As Boolean)
            Dim lHead, lTail As Integer
            Dim oMarks As New List(Of Boolean)
            If bUndoable Then PushUndo()
            Do While lHead < oNew.Count AndAlso lHead < m_oLines.Count AndAlso oNew(lHead) = m_oLines(lHead)
                lHead += 1
            Loop
            Do While lTail < oNew.Count - lHead AndAlso lTail < m_oLines.Count - lHead AndAlso oNew(oNew.Count - 1 - lTail) = m_oLines(m_oLines.Count - 1 - lTail)
                lTail += 1
            Loop
            For lLine As Integer = 0 To oNew.Count - 1
                If lLine < lHead Then
                    oMarks.Add(m_oReadOnly(lLine))
                ElseIf lLine >= oNew.Count - lTail Then
                    oMarks.Add(m_oReadOnly(m_oLines.Count - (oNew.Count - lLine)))
                Else
                    oMarks.Add(False)
                End If
            Next
            m_oLines = oNew
            m_oReadOnly = oMarks
            WriteView()
        End Sub

        ''' <summary>Replaces the text between two caret points by sText (CR+LF starts new lines); the caret goes after it.</summary>
        Friend Sub ReplaceRange(ByVal oFrom As Point, ByVal oTo As Point, ByVal sText As String)
            Dim sAll As String = Text
            Dim lFrom As Integer = PointToOffset(oFrom)
            Dim lTo As Integer = PointToOffset(oTo)
            sAll = sAll.Substring(0, lFrom) & sText.Replace(ControlChars.CrLf, ControlChars.Lf).Replace(ControlChars.Lf, ControlChars.CrLf) & sAll.Substring(lTo)
            Dim lEnd As Integer = sAll.Length - (Text.Length - lTo)
            SetLines(SplitLines(sAll), True)
            SelectOffsets(lEnd, lEnd)
        End Sub

        ''' <summary>Offset of a caret point in Text (lines joined by CR+LF).</summary>
        Friend Function PointToOffset(ByVal oPoint As Point) As Integer
            Dim lOffset As Integer
            For lLine As Integer = 0 To oPoint.Y - 1
                lOffset += m_oLines(lLine).Length + 2
            Next
            Return lOffset + Math.Min(oPoint.X, m_oLines(oPoint.Y).Length)
        End Function

        Friend Function OffsetToPoint(ByVal lOffset As Integer) As Point
            Dim lLine As Integer
            Do While lLine < m_oLines.Count - 1 AndAlso lOffset > m_oLines(lLine).Length
                lOffset -= m_oLines(lLine).Length + 2
                lLine += 1
            Loop
            Return New Point(Math.Max(0, Math.Min(lOffset, m_oLines(lLine).Length)), lLine)
        End Function

        Friend Sub SelectOffsets(ByVal lFrom As Integer, ByVal lTo As Integer)
            Dim lStart As Integer = PointToIndex(OffsetToPoint(lFrom))
            m_oText.Select(lStart, PointToIndex(OffsetToPoint(lTo)) - lStart)
        End Sub

        ''' <summary>True when one of the lines from..to is read-only.</summary>
        Friend Function TouchesReadonly(ByVal lFrom As Integer, ByVal lTo As Integer) As Boolean
            For lLine As Integer = Math.Max(0, lFrom) To Math.Min(lTo, m_oLines.Count - 1)
                If m_oReadOnly(lLine) Then Return True
            Next
            Return False
        End Function

        Friend Sub BeginUpdate()
            m_lUpdating += 1
        End Sub

        Friend Sub EndUpdate()
            m_lUpdating -= 1
            If m_lUpdating = 0 AndAlso m_bDirty Then WriteView()
        End Sub

        ''' <summary>Shows the lines in the text box, keeping the caret line and column.</summary>
        Private Sub WriteView()
            Modified = True
            If m_lUpdating > 0 Then
                m_bDirty = True
                Exit Sub
            End If
            m_bDirty = False
            Dim oCaret As Point = Position
            m_lUpdating += 1
            Try
                m_oText.Text = String.Join(ControlChars.Lf, m_oLines.ToArray)
                SetCaret(oCaret.X, oCaret.Y)
            Finally
                m_lUpdating -= 1
            End Try
            FormatText()
        End Sub

        ''' <summary>An edit typed into the text box: take its lines over.</summary>
        Private Sub m_oText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_oText.TextChanged
            If m_lUpdating > 0 Then Exit Sub
            Dim oCaret As Point = Position
            m_lUpdating += 1
            Try
                SetLines(SplitLines(m_oText.Text), True)
            Finally
                m_lUpdating -= 1
            End Try
            m_bDirty = False
            FormatText()
            SetCaret(oCaret.X, oCaret.Y)
        End Sub

        Private Sub PushUndo()
            m_oUndo.Push(New Object() {New List(Of String)(m_oLines), New List(Of Boolean)(m_oReadOnly)})
            m_oRedo.Clear()
        End Sub

        Friend Function CanUndo() As Boolean
            Return m_oUndo.Count > 0
        End Function

        Friend Function CanRedo() As Boolean
            Return m_oRedo.Count > 0
        End Function

        Friend Sub Undo()
            If m_oUndo.Count = 0 Then Exit Sub
            m_oRedo.Push(New Object() {m_oLines, m_oReadOnly})
            Restore(m_oUndo.Pop)
        End Sub

        Friend Sub Redo()
            If m_oRedo.Count = 0 Then Exit Sub
            m_oUndo.Push(New Object() {m_oLines, m_oReadOnly})
            Restore(m_oRedo.Pop)
        End Sub

        Private Sub Restore(ByVal aState As Object())
            m_oLines = CType(aState(0), List(Of String))
            m_oReadOnly = CType(aState(1), List(Of Boolean))
            WriteView()
        End Sub

#End Region

#Region "Caret"

        Private Function IndexToPoint(ByVal lIndex As Integer) As Point
            Dim lLine As Integer = Math.Max(0, Math.Min(m_oText.GetLineFromCharIndex(lIndex), m_oLines.Count - 1))
            Return New Point(Math.Max(0, lIndex - m_oText.GetFirstCharIndexFromLine(lLine)), lLine)
        End Function

        Friend Function PointToIndex(ByVal oPoint As Point) As Integer
            Dim lLine As Integer = Math.Max(0, Math.Min(oPoint.Y, m_oLines.Count - 1))
            Return m_oText.GetFirstCharIndexFromLine(lLine) + Math.Max(0, Math.Min(oPoint.X, m_oLines(lLine).Length))
        End Function

        Friend Sub SetCaret(ByVal X As Integer, ByVal Y As Integer)
            m_oText.Select(PointToIndex(New Point(X, Y)), 0)
            m_oText.ScrollToCaret()
            m_oGutterPanel.Invalidate()
        End Sub

        ''' <summary>Mono's RichTextBox counts each line break of the selection twice in SelectionLength; its selected text is right.</summary>
        Friend Function SelectionLength() As Integer
            Return m_oText.SelectedText.Replace(ControlChars.CrLf, ControlChars.Lf).Length
        End Function

        Friend Function SelectionStartPoint() As Point
            Return IndexToPoint(m_oText.SelectionStart)
        End Function

        Friend Function SelectionEndPoint() As Point
            Return IndexToPoint(m_oText.SelectionStart + SelectionLength)
        End Function

#End Region

#Region "Keys"

        ''' <summary>Keeps typing out of read-only lines; Tab gives spaces when set so; Ctrl+Z/Y undo and redo.</summary>
        Private Sub m_oText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_oText.KeyDown
            Dim oFrom As Point = SelectionStartPoint()
            Dim oTo As Point = SelectionEndPoint()
            Dim bChanges As Boolean

            If e.Control AndAlso (e.KeyCode = Keys.Z OrElse e.KeyCode = Keys.Y) Then
                If e.KeyCode = Keys.Z Then Undo() Else Redo()
                e.SuppressKeyPress = True
            ElseIf e.Control AndAlso (e.KeyCode = Keys.X OrElse e.KeyCode = Keys.V) Then
                If e.KeyCode = Keys.X AndAlso m_oSelection.CanCut Then m_oSelection.Cut()
                If e.KeyCode = Keys.V AndAlso m_oSelection.CanPaste Then m_oSelection.Paste()
                e.SuppressKeyPress = True
            ElseIf Not e.Control AndAlso Not e.Alt Then
                Select Case e.KeyCode
                    Case Keys.Back
                        If SelectionLength = 0 AndAlso oFrom.X = 0 Then oFrom.Y -= 1
                        bChanges = True
                    Case Keys.Delete
                        If SelectionLength = 0 AndAlso oTo.X >= m_oLines(oTo.Y).Length Then oTo.Y += 1
                        bChanges = True
                    Case Keys.Enter, Keys.Tab, Keys.Space, Keys.Oemtilde, Keys.OemQuotes
                        bChanges = True
                    Case Else
                        bChanges = (e.KeyValue >= Keys.D0 AndAlso e.KeyValue <= Keys.Z) OrElse (e.KeyValue >= Keys.NumPad0 AndAlso e.KeyValue <= Keys.Divide) OrElse e.KeyValue >= Keys.OemSemicolon
                End Select
                If bChanges AndAlso TouchesReadonly(oFrom.Y, oTo.Y) Then
                    e.SuppressKeyPress = True
                ElseIf e.KeyCode = Keys.Tab AndAlso m_oSettings.UseSpaces AndAlso Not e.Shift Then
                    ReplaceRange(oFrom, oTo, New String(" "c, If(m_oSettings.TabStops IsNot Nothing AndAlso m_oSettings.TabStops.Length > 0, m_oSettings.TabStops(0), 4)))
                    e.SuppressKeyPress = True
                End If
            End If
            OnKeyDown(e)
        End Sub

        Private Sub m_oText_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_oText.KeyUp
            m_oGutterPanel.Invalidate()
            OnKeyUp(e)
        End Sub

        Private Sub m_oText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_oText.Click
            m_oGutterPanel.Invalidate()
            OnClick(e)
        End Sub

        Private Sub m_oText_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_oText.MouseMove
            OnMouseMove(e)
        End Sub

        Private Sub m_oText_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles m_oText.VScroll
            m_oGutterPanel.Invalidate()
        End Sub

#End Region

#Region "Drawing"

        Friend Sub InvalidateGutter()
            If m_oGutterPanel IsNot Nothing Then m_oGutterPanel.Invalidate()
        End Sub

        Friend Sub OnSourceStateChanged(ByVal eState As NotifyState)
            Dim e As New NotifyEventArgs
            e.State = eState
            RaiseEvent SourceStateChanged(Me, e)
        End Sub

        Private Function LineHeight() As Integer
            Return m_oText.Font.Height
        End Function

        ''' <summary>
        ''' Draws the gutter of each visible line: its number (when PaintLineNumbers is set) and what
        ''' the owner paints in CustomDraw.
        ''' </summary>
        Private Sub m_oGutterPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles m_oGutterPanel.Paint
            Dim oPainter As New GraphicsPainter(e.Graphics)
            Dim lTop As Integer
            Dim oInfo As DrawInfo
            Dim oRect As Rectangle
            For lLine As Integer = 0 To m_oLines.Count - 1
                lTop = m_oText.GetPositionFromCharIndex(m_oText.GetFirstCharIndexFromLine(lLine)).Y
                If lTop > m_oGutterPanel.Height Then Exit For
                If lTop + LineHeight() >= 0 Then
                    oInfo = New DrawInfo
                    oInfo.Line = lLine
                    oInfo.Text = String.Empty
                    oRect = New Rectangle(0, lTop, m_oGutterPanel.Width, LineHeight())
                    oPainter.Rect = oRect
                    RaiseEvent CustomDraw(Me, New CustomDrawEventArgs(oPainter, oRect, oInfo, DrawStage.Before, DrawState.Gutter))
                    If (m_oGutter.Options And GutterOptions.PaintLineNumbers) <> 0 Then
                        TextRenderer.DrawText(e.Graphics, (lLine + 1).ToString, m_oText.Font, oRect, SystemColors.GrayText, TextFormatFlags.Right)
                    End If
                    RaiseEvent CustomDraw(Me, New CustomDrawEventArgs(oPainter, oRect, oInfo, DrawStage.After, DrawState.Gutter))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Formats the text: each piece of each line (a word, a string literal or a sign) goes
        ''' through CustomDraw, and what the owner paints becomes the piece's background, color
        ''' and underline. Read-only lines are grey.
        ''' </summary>
        Private Sub FormatText()
            If m_oText Is Nothing OrElse m_lUpdating > 0 Then Exit Sub
            Dim lSelStart As Integer = m_oText.SelectionStart
            Dim lSelLength As Integer = SelectionLength
            Dim oPainter As New TextPainter(Me)
            Dim oInfo As DrawInfo
            Dim oRect As Rectangle
            Dim lStart As Integer
            m_lUpdating += 1
            Try
                m_oText.SelectAll()
                m_oText.SelectionFont = m_oText.Font
                m_oText.SelectionColor = m_oText.ForeColor
                m_oText.SelectionBackColor = m_oText.BackColor
                For lLine As Integer = 0 To m_oLines.Count - 1
                    lStart = m_oText.GetFirstCharIndexFromLine(lLine)
                    If m_oReadOnly(lLine) Then
                        m_oText.Select(lStart, m_oLines(lLine).Length)
                        m_oText.SelectionColor = SystemColors.GrayText
                    End If
                    For Each oPiece As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(m_oLines(lLine), """([^""]|"""")*""?|\w+|\S")
                        oInfo = New DrawInfo
                        oInfo.Line = lLine
                        oInfo.Text = oPiece.Value
                        Dim oLeft As Point = m_oText.GetPositionFromCharIndex(lStart + oPiece.Index)
                        Dim oRight As Point = m_oText.GetPositionFromCharIndex(lStart + oPiece.Index + oPiece.Length - 1)
                        oRect = New Rectangle(oLeft.X, oLeft.Y, Math.Max(1, oRight.X - oLeft.X + 7), LineHeight())
                        oPainter.SetPiece(lStart + oPiece.Index, oPiece.Length)
                        RaiseEvent CustomDraw(Me, New CustomDrawEventArgs(oPainter, oRect, oInfo, DrawStage.Before, DrawState.Text))
                        RaiseEvent CustomDraw(Me, New CustomDrawEventArgs(oPainter, oRect, oInfo, DrawStage.After, DrawState.Text))
                    Next
                Next
                m_oText.Select(lSelStart, lSelLength)
            Finally
                m_lUpdating -= 1
            End Try
            m_oGutterPanel.Invalidate()
        End Sub

        ''' <summary>Paints on the gutter.</summary>
        Private Class GraphicsPainter
            Implements IPainter
            Private m_oGraphics As Graphics
            Private m_oBackColor As Color
            Public Rect As Rectangle

            Public Sub New(ByVal oGraphics As Graphics)
                m_oGraphics = oGraphics
            End Sub

            Public Property BackColor() As Color Implements IPainter.BackColor
                Get
                    Return m_oBackColor
                End Get
                Set(ByVal value As Color)
                    m_oBackColor = value
                    Using oBrush As New SolidBrush(value)
                        m_oGraphics.FillRectangle(oBrush, Rect)
                    End Using
                End Set
            End Property

            Public Sub DrawImage(ByVal oImages As ImageList, ByVal Index As Integer, ByVal oRect As Rectangle) Implements IPainter.DrawImage
                If Index >= 0 AndAlso Index < oImages.Images.Count Then oImages.Draw(m_oGraphics, oRect.X, oRect.Y, oRect.Width, oRect.Height, Index)
            End Sub

            Public Sub DrawLine(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal oColor As Color, ByVal Width As Integer, ByVal Style As Drawing2D.DashStyle) Implements IPainter.DrawLine
                Using oPen As New Pen(oColor, Width)
                    oPen.DashStyle = Style
                    m_oGraphics.DrawLine(oPen, X1, Y1, X2, Y2)
                End Using
            End Sub

            ''' <summary>
            ''' Draws a straight dotted line along the bottom of the rectangle, where QWhale's
            ''' painter draws a wavy line.
            ''' </summary>
            Public Sub DrawWave(ByVal oRect As Rectangle, ByVal oColor As Color) Implements IPainter.DrawWave
                DrawLine(oRect.Left, oRect.Bottom, oRect.Right, oRect.Bottom, oColor, 1, Drawing2D.DashStyle.Dot)
            End Sub
        End Class

        ''' <summary>Paints on a piece of text by formatting it: background, underline in a color.</summary>
        Private Class TextPainter
            Implements IPainter
            Private m_oOwner As SyntaxEdit
            Private m_lStart, m_lLength As Integer
            Private m_oBackColor As Color

            Public Sub New(ByVal oOwner As SyntaxEdit)
                m_oOwner = oOwner
            End Sub

            Public Sub SetPiece(ByVal lStart As Integer, ByVal lLength As Integer)
                m_lStart = lStart
                m_lLength = lLength
            End Sub

            Public Property BackColor() As Color Implements IPainter.BackColor
                Get
                    Return m_oBackColor
                End Get
                Set(ByVal value As Color)
                    m_oBackColor = value
                    m_oOwner.m_oText.Select(m_lStart, m_lLength)
                    m_oOwner.m_oText.SelectionBackColor = value
                End Set
            End Property

            ''' <summary>
            ''' Images given for a piece of text are dropped in this stub, so CustomDraw images
            ''' appear only in the gutter, whereas QWhale's editor draws them over the text too.
            ''' </summary>
            Public Sub DrawImage(ByVal oImages As ImageList, ByVal Index As Integer, ByVal oRect As Rectangle) Implements IPainter.DrawImage
            End Sub

            ''' <summary>
            ''' The coordinates, width and dash style are ignored, and any line drawn on a piece of
            ''' text underlines the whole piece in the given colour, where QWhale draws the line as
            ''' asked.
            ''' </summary>
            Public Sub DrawLine(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal oColor As Color, ByVal Width As Integer, ByVal Style As Drawing2D.DashStyle) Implements IPainter.DrawLine
                DrawWave(Rectangle.Empty, oColor)
            End Sub

            ''' <summary>
            ''' A rich text box has no wavy underline, so the piece gets a plain underline, and the
            ''' colour is applied to its letters as well, unlike QWhale, which colours only the
            ''' wave.
            ''' </summary>
            Public Sub DrawWave(ByVal oRect As Rectangle, ByVal oColor As Color) Implements IPainter.DrawWave
                With m_oOwner.m_oText
                    .Select(m_lStart, m_lLength)
                    .SelectionFont = New Font(.Font, FontStyle.Underline)
                    .SelectionColor = oColor
                End With
            End Sub
        End Class

#End Region

    End Class

    ''' <summary>The selection of a SyntaxEdit; its text has CR+LF line breaks.</summary>
    Public Class Selection
        Private m_oOwner As SyntaxEdit
        Private m_oAnchor As Point

        Friend Sub New(ByVal oOwner As SyntaxEdit)
            m_oOwner = oOwner
        End Sub

        Public Property SelectedText() As String
            Get
                Dim lFrom As Integer = m_oOwner.PointToOffset(m_oOwner.SelectionStartPoint)
                Return m_oOwner.Text.Substring(lFrom, m_oOwner.PointToOffset(m_oOwner.SelectionEndPoint) - lFrom)
            End Get
            Set(ByVal value As String)
                m_oOwner.ReplaceRange(m_oOwner.SelectionStartPoint, m_oOwner.SelectionEndPoint, value)
            End Set
        End Property

        Private ReadOnly Property InEditableLines() As Boolean
            Get
                Return Not m_oOwner.TouchesReadonly(m_oOwner.SelectionStartPoint.Y, m_oOwner.SelectionEndPoint.Y)
            End Get
        End Property

        Public Function CanCut() As Boolean
            Return m_oOwner.SelectionLength > 0 AndAlso InEditableLines
        End Function

        Public Function CanCopy() As Boolean
            Return m_oOwner.SelectionLength > 0
        End Function

        Public Function CanPaste() As Boolean
            Return Clipboard.ContainsText AndAlso InEditableLines
        End Function

        Public Sub Cut()
            Copy()
            SelectedText = String.Empty
        End Sub

        Public Sub Copy()
            Clipboard.SetText(SelectedText)
        End Sub

        Public Sub Paste()
            SelectedText = Clipboard.GetText
        End Sub

        ''' <summary>Selects from the caret to the start of its line.</summary>
        Public Sub SelectLineBegin()
            m_oAnchor = m_oOwner.SelectionEndPoint
            SelectTo(New Point(0, m_oAnchor.Y))
        End Sub

        ''' <summary>Moves the start of the selection one line up.</summary>
        Public Sub SelectLineUp()
            Dim oStart As Point = m_oOwner.SelectionStartPoint
            If m_oOwner.SelectionLength = 0 Then m_oAnchor = oStart
            SelectTo(New Point(oStart.X, Math.Max(0, oStart.Y - 1)))
        End Sub

        Public Sub SelectLine()
            Dim lLine As Integer = m_oOwner.Position.Y
            m_oAnchor = New Point(m_oOwner.LineList(lLine).Length, lLine)
            SelectTo(New Point(0, lLine))
        End Sub

        Private Sub SelectTo(ByVal oStart As Point)
            Dim lStart As Integer = m_oOwner.PointToIndex(oStart)
            m_oOwner.TextBox.Select(lStart, m_oOwner.PointToIndex(m_oAnchor) - lStart)
        End Sub
    End Class

    ''' <summary>Editor settings; saved to and loaded from an XML file.</summary>
    Public Class SyntaxSettings
        ''' <summary>
        ''' AllowOutlining is only stored and copied in this stub, which draws no outlining, whereas
        ''' QWhale's editor shows collapsible sections when it is set.
        ''' </summary>
        Public AllowOutlining As Boolean
        Public UseSpaces As Boolean
        Public TabStops As Integer() = New Integer() {4}

        Public Sub LoadFromEdit(ByVal oEdit As SyntaxEdit)
            CopyFrom(oEdit.SyntaxSettings)
        End Sub

        Public Sub ApplyToEdit(ByVal oEdit As SyntaxEdit)
            oEdit.SyntaxSettings.CopyFrom(Me)
        End Sub

        Public Sub SaveFile(ByVal FileName As String)
            Using oStream As New IO.FileStream(FileName, IO.FileMode.Create)
                Dim oSerializer As New Xml.Serialization.XmlSerializer(GetType(SyntaxSettings))
                oSerializer.Serialize(oStream, Me)
            End Using
        End Sub

        Public Sub LoadFile(ByVal FileName As String)
            Using oStream As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
                Dim oSerializer As New Xml.Serialization.XmlSerializer(GetType(SyntaxSettings))
                CopyFrom(CType(oSerializer.Deserialize(oStream), SyntaxSettings))
            End Using
        End Sub

        ''' <summary>
        ''' Only these three settings are copied, so LoadFromEdit, ApplyToEdit and the XML file
        ''' carry no fonts, colours or other options, which QWhale's SyntaxSettings also holds.
        ''' </summary>
        Private Sub CopyFrom(ByVal oOther As SyntaxSettings)
            AllowOutlining = oOther.AllowOutlining
            UseSpaces = oOther.UseSpaces
            TabStops = CType(oOther.TabStops.Clone, Integer())
        End Sub
    End Class

End Namespace

Namespace Editor.TextSource

    ''' <summary>The lines of a SyntaxEdit.</summary>
    Public Class StringList
        Private m_oOwner As SyntaxEdit

        Friend Sub New(ByVal oOwner As SyntaxEdit)
            m_oOwner = oOwner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_oOwner.LineList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As String
            Get
                Return m_oOwner.LineList(Index)
            End Get
        End Property

        Public Sub Insert(ByVal Index As Integer, ByVal Value As String)
            m_oOwner.InsertLine(Index, Value)
        End Sub

        Public Sub RemoveAt(ByVal Index As Integer)
            m_oOwner.RemoveLine(Index)
        End Sub
    End Class

    ''' <summary>The text source of a SyntaxEdit: edits at the caret, update brackets, undo.</summary>
    Friend Class EditSource
        Implements ITextSource, IEdit, IUndo

        Private m_oOwner As SyntaxEdit
        Private m_eState As NotifyState

        Public Sub New(ByVal oOwner As SyntaxEdit)
            m_oOwner = oOwner
        End Sub

        Public ReadOnly Property Lines() As StringList Implements ITextSource.Lines
            Get
                Return m_oOwner.Lines
            End Get
        End Property

        Public Property State() As NotifyState Implements ITextSource.State
            Get
                Return m_eState
            End Get
            Set(ByVal value As NotifyState)
                m_eState = value
                m_oOwner.OnSourceStateChanged(value)
            End Set
        End Property

        Public Sub BeginUpdate() Implements ITextSource.BeginUpdate
            m_oOwner.BeginUpdate()
        End Sub

        Public Sub EndUpdate() Implements ITextSource.EndUpdate
            m_oOwner.EndUpdate()
        End Sub

        Public Sub MoveToLine(ByVal Line As Integer) Implements ITextSource.MoveToLine
            m_oOwner.SetCaret(m_oOwner.LineList(Line).Length, Line)
        End Sub

        Public Sub NewLine() Implements ITextSource.NewLine
            Insert(ControlChars.CrLf)
        End Sub

        Public Sub Insert(ByVal Text As String) Implements ITextSource.Insert, IEdit.Insert
            m_oOwner.ReplaceRange(m_oOwner.Position, m_oOwner.Position, Text)
        End Sub

        Public Function CanUndo() As Boolean Implements IUndo.CanUndo
            Return m_oOwner.CanUndo
        End Function

        Public Function CanRedo() As Boolean Implements IUndo.CanRedo
            Return m_oOwner.CanRedo
        End Function

        Public Sub Undo() Implements IUndo.Undo
            m_oOwner.Undo()
        End Sub

        Public Sub Redo() Implements IUndo.Redo
            m_oOwner.Redo()
        End Sub
    End Class

End Namespace
