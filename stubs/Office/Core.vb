' Stand-in for the Office core library (Microsoft.Office.Core) of the Word stand-in: the COM add-in
' list and the command bar controls that 007 finds by ID and executes.
Namespace Microsoft.Office.Core

    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Class COMAddIn
        Public Property ProgId As String
        Public Property Guid As String
        Public Property Description As String
        Public Property Connect As Boolean = True
    End Class

    ''' <summary>The add-ins Word has loaded, indexed from 1 or by ProgId.</summary>
    Public Class COMAddIns
        Implements IEnumerable
        Private ReadOnly m_oItems As New List(Of COMAddIn)

        Public ReadOnly Property Count As Integer
            Get
                Return m_oItems.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Object) As COMAddIn
            If TypeOf Index Is String Then
                Return m_oItems.First(Function(a) String.Compare(a.ProgId, CStr(Index), True) = 0)
            End If
            Return m_oItems(CInt(Index) - 1)
        End Function

        ''' <summary>Word registers an add-in it loads.</summary>
        Public Function Add(ByVal progId As String, ByVal description As String) As COMAddIn
            Dim oAddIn As New COMAddIn With {.ProgId = progId, .Description = description, .Guid = System.Guid.NewGuid().ToString("B").ToUpper()}
            m_oItems.Add(oAddIn)
            Return oAddIn
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_oItems.GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Public Property Id As Integer
        Public Property Caption As String
        Protected ReadOnly m_oCommand As Action
        Public Sub New(ByVal id As Integer, ByVal caption As String, ByVal command As Action)
            Me.Id = id
            Me.Caption = caption
            m_oCommand = command
        End Sub
        Public Sub Execute()
            m_oCommand()
        End Sub
    End Class

    Public Class CommandBarButton
        Inherits CommandBarControl
        Public Sub New(ByVal id As Integer, ByVal caption As String, ByVal command As Action)
            MyBase.New(id, caption, command)
        End Sub
    End Class

    ''' <summary>Word's built-in commands, found by control type and ID.</summary>
    Public Class CommandBars
        Private ReadOnly m_oControls As New List(Of CommandBarControl)

        Public Sub Add(ByVal control As CommandBarControl)
            m_oControls.Add(control)
        End Sub

        Public Function FindControl(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing) As CommandBarControl
            Return m_oControls.FirstOrDefault(Function(c) (Id Is Nothing OrElse c.Id = CInt(Id)) AndAlso
                (Type Is Nothing OrElse (CInt(Type) = MsoControlType.msoControlButton) = (TypeOf c Is CommandBarButton)))
        End Function
    End Class

End Namespace
