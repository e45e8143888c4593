' Stand-in for the Office ribbon of the VSTO run-time (Microsoft.Office.Tools.Ribbon): the members
' 007's RibbonAddIns calls, plus PerformLoad/PerformClick, through which the stand-in Word (its window
' in Word.vb) raises the events that Office raises.
Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public Sub New(ByVal control As RibbonControl)
            Me.Control = control
        End Sub
        Public ReadOnly Property Control As RibbonControl
    End Class

    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function
        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function
        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
    End Class

    Public Class RibbonControl
        Public Property Name As String
        Public Property Label As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Sub SuspendLayout()
        End Sub
        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub
        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonControl
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public Event Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)
        ''' <summary>What Office does when the user clicks the button.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonBase
        Inherits System.ComponentModel.Component

        Public Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Property Name As String
        Public Property RibbonType As String

        Public Event Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs)
        Public Event Close As EventHandler

        ''' <summary>Office raises Load once the ribbon is shown, Close when Word ends.</summary>
        Public Sub PerformLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
        Public Sub PerformClose()
            RaiseEvent Close(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Word
    ''' <summary>The factory the VSTO run-time hands to a Word add-in.</summary>
    Public Class Factory
        Private ReadOnly m_oRibbonFactory As New Ribbon.RibbonFactory
        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return m_oRibbonFactory
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Tools
    ''' <summary>Base of an Office add-in: the run-time asks it for its ribbons.</summary>
    Public MustInherit Class AddInBase
        Protected MustOverride Function CreateRibbonObjects() As Ribbon.RibbonBase()
        Public Function GetRibbons() As Ribbon.RibbonBase()
            Return CreateRibbonObjects()
        End Function
    End Class
End Namespace
