' Stand-in for the CRM host's layout designer window (Act.UI.Designer.Layout): a design surface for a
' detail layout on which custom controls are placed, and a property grid for the selected control.

Imports System.ComponentModel.Design

Namespace Act.UI.Designer.Layout
    ''' <summary>Loads a detail layout of one kind ("contact", "group", "company", "opportunity").</summary>
    Public Class LayoutLoader
        Private ReadOnly currentLayoutType As String
        Public Sub New(layoutType As String)
            currentLayoutType = layoutType
        End Sub
        Public ReadOnly Property LayoutType As String
            Get
                Return currentLayoutType
            End Get
        End Property
    End Class

    Public Class DesignerForm
        Inherits System.Windows.Forms.Form
        Private ReadOnly loader As LayoutLoader
        Private ReadOnly surface As New DesignSurface
        Private ReadOnly grid As New System.Windows.Forms.PropertyGrid With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 300}
        Private ReadOnly host As IDesignerHost

        Public Sub New(layoutType As String)
            loader = New LayoutLoader(layoutType)
            Text = "Layout Designer - " & layoutType
            Size = New System.Drawing.Size(900, 600)
            surface.BeginLoad(GetType(System.Windows.Forms.UserControl))
            host = DirectCast(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
            Dim view = DirectCast(surface.View, System.Windows.Forms.Control)
            view.Dock = System.Windows.Forms.DockStyle.Fill
            Controls.Add(view)
            Controls.Add(grid)
            Dim toolbox As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Left, .Width = 180, .Name = "toolbox"}
            For Each asm In AppDomain.CurrentDomain.GetAssemblies()
                If asm.IsDynamic Then Continue For
                Try
                    For Each t In asm.GetExportedTypes().Where(Function(x) x.GetCustomAttributes(GetType(Act.Shared.ComponentModel.CustomControlAttribute), True).Cast(Of Act.Shared.ComponentModel.CustomControlAttribute)().Any(Function(a) a.IsCustomControl))
                        toolbox.Items.Add(t)
                    Next
                Catch ex As Exception
                End Try
            Next
            AddHandler toolbox.DoubleClick, Sub() If toolbox.SelectedItem IsNot Nothing Then AddControl(DirectCast(toolbox.SelectedItem, Type))
            Controls.Add(toolbox)
            Dim sel = DirectCast(surface.GetService(GetType(ISelectionService)), ISelectionService)
            AddHandler sel.SelectionChanged, Sub() grid.SelectedObject = sel.PrimarySelection
        End Sub

        Public ReadOnly Property DesignerHost As IDesignerHost
            Get
                Return host
            End Get
        End Property

        Public ReadOnly Property PropertyGrid As System.Windows.Forms.PropertyGrid
            Get
                Return grid
            End Get
        End Property

        ''' <summary>Places a new control of the type on the layout and selects it.</summary>
        Public Function AddControl(t As Type) As System.Windows.Forms.Control
            Dim c = DirectCast(host.CreateComponent(t), System.Windows.Forms.Control)
            DirectCast(host.RootComponent, System.Windows.Forms.Control).Controls.Add(c)
            DirectCast(surface.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents(New Object() {c})
            grid.SelectedObject = c
            Return c
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then surface.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
