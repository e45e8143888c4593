<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataView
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
        Me.LabelInfo = New System.Windows.Forms.Label
        Me.DataGridViewSQLQuery = New System.Windows.Forms.DataGridView
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.LabelRowsCount = New System.Windows.Forms.ToolStripStatusLabel
        Me.LabelColumnsCount = New System.Windows.Forms.ToolStripStatusLabel
        CType(Me.DataGridViewSQLQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelInfo
        '
        Me.LabelInfo.AutoSize = True
        Me.LabelInfo.Location = New System.Drawing.Point(12, 9)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(25, 13)
        Me.LabelInfo.TabIndex = 0
        Me.LabelInfo.Text = "Info"
        '
        'DataGridViewSQLQuery
        '
        Me.DataGridViewSQLQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewSQLQuery.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewSQLQuery.Location = New System.Drawing.Point(12, 25)
        Me.DataGridViewSQLQuery.Name = "DataGridViewSQLQuery"
        Me.DataGridViewSQLQuery.Size = New System.Drawing.Size(480, 243)
        Me.DataGridViewSQLQuery.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(200, 274)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(128, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LabelRowsCount, Me.LabelColumnsCount})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 300)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(504, 22)
        Me.StatusStrip.TabIndex = 3
        '
        'LabelRowsCount
        '
        Me.LabelRowsCount.Name = "LabelRowsCount"
        Me.LabelRowsCount.Size = New System.Drawing.Size(13, 17)
        Me.LabelRowsCount.Text = "0"
        '
        'LabelColumnsCount
        '
        Me.LabelColumnsCount.Name = "LabelColumnsCount"
        Me.LabelColumnsCount.Size = New System.Drawing.Size(13, 17)
        Me.LabelColumnsCount.Text = "0"
        '
        'DataView
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(504, 322)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.DataGridViewSQLQuery)
        Me.Controls.Add(Me.LabelInfo)
        Me.MinimumSize = New System.Drawing.Size(320, 240)
        Me.Name = "DataView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Datenansicht"
        CType(Me.DataGridViewSQLQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents DataGridViewSQLQuery As System.Windows.Forms.DataGridView
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents LabelRowsCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LabelColumnsCount As System.Windows.Forms.ToolStripStatusLabel
End Class
