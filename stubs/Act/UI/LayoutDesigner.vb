' Stand-in for the CRM host's layout designer window (Act.UI.Designer.Layout): a design surface for a
' detail layout on which custom controls are placed, a property grid for the selected control, its
' designer verbs on a right click, and Save, which keeps the layout beside the open database.

Imports System.ComponentModel.Design

Namespace Act.UI.Designer.Layout
    ''' <summary>Loads a detail layout of one kind ("contact", "group", "company", "opportunity"): the custom controls
    ''' placed on it, kept in the file &lt;database&gt;.&lt;kind&gt;.cly beside the database the host has open.</summary>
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

        Private ReadOnly Property FileName As String
            Get
                Return IO.Path.ChangeExtension(ActApplication.Instance.ActFramework.DatabaseFile, "." & currentLayoutType & ".cly")
            End Get
        End Property

        ''' <summary>The layout as the host names it (region, detail view).</summary>
        Friend ReadOnly Property FileInfo As Act.UI.LayoutDesigner.LayoutFileInfo
            Get
                Dim region = Char.ToUpper(currentLayoutType(0)) & currentLayoutType.Substring(1)
                Return New Act.UI.LayoutDesigner.LayoutFileInfo(region, CType([Enum].Parse(GetType(Act.UI.LayoutDesigner.LayoutType), region & "DetailView"), Act.UI.LayoutDesigner.LayoutType))
            End Get
        End Property

        ''' <summary>The saved controls, each made by create(type, name), with their size and own properties.</summary>
        Friend Function Load(create As Func(Of Type, String, System.Windows.Forms.Control)) As List(Of System.Windows.Forms.Control)
            Dim list As New List(Of System.Windows.Forms.Control)
            If Not IO.File.Exists(FileName) Then Return list
            For Each x In XDocument.Load(FileName).Root.Elements("Control")
                Dim typeName = x.Attribute("type").Value
                Dim t = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(typeName)).FirstOrDefault(Function(y) y IsNot Nothing)
                If t Is Nothing Then Continue For
                Dim c = create(t, x.Attribute("name").Value)
                If c.Name <> x.Attribute("name").Value Then c.Name = x.Attribute("name").Value
                c.Size = New System.Drawing.Size(CInt(x.Attribute("width")), CInt(x.Attribute("height")))
                Dim props = System.ComponentModel.TypeDescriptor.GetProperties(c)
                For Each p In x.Elements("Property")
                    Dim d = props(p.Attribute("name").Value)
                    If d IsNot Nothing Then d.SetValue(c, d.Converter.ConvertFromInvariantString(p.Value))
                Next
                list.Add(c)
            Next
            Return list
        End Function

        ''' <summary>Writes the controls: type, name, size and the control's own properties that convert from text.</summary>
        Friend Sub Save(controls As IEnumerable(Of System.Windows.Forms.Control))
            Dim root As New XElement("Layout")
            For Each c In controls
                Dim x As New XElement("Control", New XAttribute("type", c.GetType().FullName), New XAttribute("name", c.Name), New XAttribute("width", c.Width), New XAttribute("height", c.Height))
                For Each d As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(c)
                    Dim v = d.GetValue(c)
                    If d.ComponentType Is c.GetType() AndAlso Not d.IsReadOnly AndAlso v IsNot Nothing AndAlso d.Converter.CanConvertFrom(GetType(String)) Then x.Add(New XElement("Property", New XAttribute("name", d.Name), d.Converter.ConvertToInvariantString(v)))
                Next
                root.Add(x)
            Next
            root.Save(FileName)
        End Sub
    End Class

    ''' <summary>The designer's menu service: a right click on a placed control shows its designer's verbs.</summary>
    Friend Class VerbMenuService
        Inherits MenuCommandService
        Private ReadOnly form As DesignerForm
        Friend Sub New(form As DesignerForm)
            MyBase.New(form.DesignerHost)
            Me.form = form
        End Sub
        Public Overrides Sub ShowContextMenu(menuID As CommandID, x As Integer, y As Integer)
            form.VerbMenu().Show(form, form.PointToClient(New System.Drawing.Point(x, y)))
        End Sub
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
            DirectCast(host, IServiceContainer).AddService(GetType(IMenuCommandService), New VerbMenuService(Me))
            Menu = New System.Windows.Forms.MainMenu({New System.Windows.Forms.MenuItem("&Layout", {New System.Windows.Forms.MenuItem("&Save", Sub() SaveLayout(), System.Windows.Forms.Shortcut.CtrlS), New System.Windows.Forms.MenuItem("&Close", Sub() Close())})})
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
            loader.Load(Function(t, name) AddControl(t, name))
        End Sub

        ''' <summary>Saves the layout and shows it on the host's detail view of its kind.</summary>
        Friend Sub SaveLayout()
            loader.Save(DirectCast(host.RootComponent, System.Windows.Forms.Control).Controls.Cast(Of System.Windows.Forms.Control)())
            ActApplication.Instance.ApplicationState.LoadLayout(loader.FileInfo)
        End Sub

        ''' <summary>The selected control's designer verbs as a menu.</summary>
        Friend Function VerbMenu() As System.Windows.Forms.ContextMenu
            Dim d = host.GetDesigner(TryCast(DirectCast(surface.GetService(GetType(ISelectionService)), ISelectionService).PrimarySelection, System.ComponentModel.IComponent))
            Return New System.Windows.Forms.ContextMenu(If(d Is Nothing OrElse d.Verbs Is Nothing, {}, d.Verbs.Cast(Of DesignerVerb)().Select(Function(v) New System.Windows.Forms.MenuItem(v.Text, Sub() v.Invoke())).ToArray()))
        End Function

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

        ''' <summary>Places a new control of the type on the layout (named, or given a new name) and selects it.</summary>
        Public Function AddControl(t As Type, Optional name As String = Nothing) As System.Windows.Forms.Control
            Dim c = DirectCast(If(name Is Nothing, host.CreateComponent(t), host.CreateComponent(t, name)), System.Windows.Forms.Control)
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
