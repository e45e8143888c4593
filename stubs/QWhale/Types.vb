' Stand-in for the QWhale editor's small types (enums, event arguments, interfaces) that 006's
' VBNetEditor uses: only the members it calls.

Namespace Common

    ''' <summary>Undo and redo of the editor's text (SyntaxEdit.Source implements it).</summary>
    Public Interface IUndo
        Function CanUndo() As Boolean
        Function CanRedo() As Boolean
        Sub Undo()
        Sub Redo()
    End Interface

End Namespace

Namespace Editor

    <Flags()> Public Enum GutterOptions
        None = 0
        PaintLineNumbers = 1
    End Enum

    Public Enum DrawStage
        Before
        After
    End Enum

    ''' <summary>What is being drawn: a piece of a text line, or the gutter beside a line.</summary>
    <Flags()> Public Enum DrawState
        None = 0
        Text = 2
        Gutter = 256
    End Enum

    <Flags()> Public Enum NotifyState
        None = 0
    End Enum

    ''' <summary>The line (zero-based) and text of the piece being drawn.</summary>
    Public Class DrawInfo
        Public Line As Integer
        Public Text As String
    End Class

    ''' <summary>Draws over a piece of the editor (the gutter or a piece of a text line).</summary>
    Public Interface IPainter
        Property BackColor() As Color
        Sub DrawWave(ByVal Rect As Rectangle, ByVal oColor As Color)
        Sub DrawImage(ByVal oImages As ImageList, ByVal Index As Integer, ByVal Rect As Rectangle)
        Sub DrawLine(ByVal X1 As Integer, ByVal Y1 As Integer, ByVal X2 As Integer, ByVal Y2 As Integer, ByVal oColor As Color, ByVal Width As Integer, ByVal Style As Drawing2D.DashStyle)
    End Interface

    Public Class CustomDrawEventArgs
        Inherits EventArgs

        Public Rect As Rectangle
        Private m_oPainter As IPainter
        Private m_oDrawInfo As DrawInfo
        Private m_eStage As DrawStage
        Private m_eState As DrawState

        Public Sub New(ByVal oPainter As IPainter, ByVal oRect As Rectangle, ByVal oInfo As DrawInfo, ByVal eStage As DrawStage, ByVal eState As DrawState)
            m_oPainter = oPainter
            Rect = oRect
            m_oDrawInfo = oInfo
            m_eStage = eStage
            m_eState = eState
        End Sub

        Public ReadOnly Property Painter() As IPainter
            Get
                Return m_oPainter
            End Get
        End Property

        Public ReadOnly Property DrawInfo() As DrawInfo
            Get
                Return m_oDrawInfo
            End Get
        End Property

        Public ReadOnly Property DrawStage() As DrawStage
            Get
                Return m_eStage
            End Get
        End Property

        Public ReadOnly Property DrawState() As DrawState
            Get
                Return m_eState
            End Get
        End Property
    End Class

    Public Class NotifyEventArgs
        Inherits EventArgs
        Public State As NotifyState
    End Class

    ''' <summary>The gutter left of the text.</summary>
    Public Class Gutter
        Friend m_oOwner As SyntaxEdit
        Private m_eOptions As GutterOptions

        Public Property Options() As GutterOptions
            Get
                Return m_eOptions
            End Get
            Set(ByVal value As GutterOptions)
                m_eOptions = value
                If m_oOwner IsNot Nothing Then m_oOwner.InvalidateGutter()
            End Set
        End Property
    End Class

    Public Class SyntaxPaint
        Public SyntaxErrorsHints As Boolean
    End Class

    ''' <summary>Without word wrap and outlining a display line is a text line.</summary>
    Public Class DisplayLines
        Public Function DisplayPointToPoint(ByVal X As Integer, ByVal Y As Integer) As Point
            Return New Point(X, Y)
        End Function
    End Class

End Namespace

Namespace Editor.TextSource

    Public Interface IEdit
        ''' <summary>Inserts the text at the caret; CR+LF in it starts new lines.</summary>
        Sub Insert(ByVal Text As String)
    End Interface

    Public Interface ITextSource
        ReadOnly Property Lines() As StringList
        Property State() As NotifyState
        Sub BeginUpdate()
        Sub EndUpdate()
        ''' <summary>Moves the caret to the end of the line.</summary>
        Sub MoveToLine(ByVal Line As Integer)
        ''' <summary>Breaks the line at the caret.</summary>
        Sub NewLine()
        Sub Insert(ByVal Text As String)
    End Interface

    Public Class WordSpellEventArgs
        Inherits EventArgs
        Public Text As String
    End Class

End Namespace

Namespace Syntax

    <Flags()> Public Enum SyntaxOptions
        None = 0
    End Enum

    Public Class CodeCompletionArgs
        Inherits EventArgs
        Public Handled As Boolean
    End Class

End Namespace

Namespace Syntax.Parsers

    ''' <summary>
    ''' The VB parser behind the editor. The stand-in keeps the registered assemblies and
    ''' namespaces (the names the script may use); it has no code completion.
    ''' </summary>
    Public Class VbParser
        Inherits System.ComponentModel.Component

        Public DefaultState As Integer
        Public Options As SyntaxOptions
        Public XmlScheme As String
        Private m_oAssemblies As New List(Of System.Reflection.Assembly)
        Private m_oNamespaces As New List(Of String)

        Public Sub RegisterAssembly(ByVal AssemblyName As String)
            Try
                RegisterAssembly(System.Reflection.Assembly.LoadWithPartialName(AssemblyName))
            Catch ex As Exception
            End Try
        End Sub

        Public Sub RegisterAssembly(ByVal oAssembly As System.Reflection.Assembly)
            If oAssembly IsNot Nothing AndAlso Not m_oAssemblies.Contains(oAssembly) Then m_oAssemblies.Add(oAssembly)
        End Sub

        Public Sub RegisterNamespace(ByVal sNamespace As String)
            If Not m_oNamespaces.Contains(sNamespace) Then m_oNamespaces.Add(sNamespace)
        End Sub
    End Class

End Namespace
