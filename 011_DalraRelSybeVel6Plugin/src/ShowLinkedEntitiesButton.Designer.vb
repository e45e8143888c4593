<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowLinkedEntitiesButton
    Inherits System.ComponentModel.Component

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Erforderlich für die Windows.Forms-Klassenkompositions-Designunterstützung.
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Komponenten-Designer erforderlich.
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

    'Das Component überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Komponentenentwurf benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Komponentenentwurf erforderlich.
    'Das Bearbeiten ist mit dem Komponentenentwurf möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowLinkedEntitiesButton))
        Me.ButtonShowEntities = New System.Windows.Forms.Button()
        Me.ContextMenuStripMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ImageListSmallIcons = New System.Windows.Forms.ImageList(Me.components)
        resources.ApplyResources(Me.ButtonShowEntities, "ButtonShowEntities")
        Me.ButtonShowEntities.Name = "ButtonShowEntities"
        Me.ButtonShowEntities.UseVisualStyleBackColor = True
        '
        'ContextMenuStripMain
        '
        Me.ContextMenuStripMain.Name = "ContextMenuStripMain"
        resources.ApplyResources(Me.ContextMenuStripMain, "ContextMenuStripMain")
        '
        'ImageListSmallIcons
        '
        Me.ImageListSmallIcons.ImageStream = CType(resources.GetObject("ImageListSmallIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSmallIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSmallIcons.Images.SetKeyName(0, "2100_ACT_Contact_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(1, "2102_ACT_Company_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(2, "2103_ACT_Opportunity_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(3, "2101_ACT_Group_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(4, "2104_ACT17_Contact_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(5, "2106_ACT17_Company_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(6, "2107_ACT17_Opportunity_16.png")
        Me.ImageListSmallIcons.Images.SetKeyName(7, "2105_ACT17_Group_16.png")

    End Sub
    Friend WithEvents ButtonShowEntities As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStripMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImageListSmallIcons As System.Windows.Forms.ImageList

End Class
