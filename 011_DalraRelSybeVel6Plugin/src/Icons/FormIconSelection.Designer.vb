Namespace Icons
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormIconSelection
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormIconSelection))
        Me.ButtonSelect = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.pbSelectedIcon = New System.Windows.Forms.PictureBox
        Me.ListViewIcons = New System.Windows.Forms.ListView
        Me.lbSelectedIconName = New System.Windows.Forms.Label
        CType(Me.pbSelectedIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonSelect
        '
        resources.ApplyResources(Me.ButtonSelect, "ButtonSelect")
        Me.ButtonSelect.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonSelect.Name = "ButtonSelect"
        Me.ButtonSelect.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'pbSelectedIcon
        '
        resources.ApplyResources(Me.pbSelectedIcon, "pbSelectedIcon")
        Me.pbSelectedIcon.Name = "pbSelectedIcon"
        Me.pbSelectedIcon.TabStop = False
        '
        'ListViewIcons
        '
        resources.ApplyResources(Me.ListViewIcons, "ListViewIcons")
        Me.ListViewIcons.Name = "ListViewIcons"
        Me.ListViewIcons.UseCompatibleStateImageBehavior = False
        '
        'lbSelectedIconName
        '
        resources.ApplyResources(Me.lbSelectedIconName, "lbSelectedIconName")
        Me.lbSelectedIconName.Name = "lbSelectedIconName"
        '
        'FormIconSelection
        '
        Me.AcceptButton = Me.ButtonSelect
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.Controls.Add(Me.lbSelectedIconName)
        Me.Controls.Add(Me.ListViewIcons)
        Me.Controls.Add(Me.pbSelectedIcon)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonSelect)
        Me.Name = "FormIconSelection"
        Me.ShowInTaskbar = False
        CType(Me.pbSelectedIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonSelect As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents pbSelectedIcon As System.Windows.Forms.PictureBox
    Friend WithEvents ListViewIcons As System.Windows.Forms.ListView
    Friend WithEvents lbSelectedIconName As System.Windows.Forms.Label
End Class
End Namespace
