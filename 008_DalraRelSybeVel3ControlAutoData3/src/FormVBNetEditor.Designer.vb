<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVBNetEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVBNetEditor))
        Me.Editor = New DalraRel.NetScript.VBNetEditor
        Me.SuspendLayout()
        '
        'Editor
        '
        resources.ApplyResources(Me.Editor, "Editor")
        Me.Editor.MinimumSize = New System.Drawing.Size(280, 160)
        Me.Editor.Name = "Editor"
        '
        'FormVBNetEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Editor)
        Me.Name = "FormVBNetEditor"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Editor As DalraRel.NetScript.VBNetEditor

End Class
