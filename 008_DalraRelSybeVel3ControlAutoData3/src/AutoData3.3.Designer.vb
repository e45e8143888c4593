Partial Public Class AutoData3
Inherits System.Windows.Forms.UserControl

#Region " Component Designer generierter Code  "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.Dispose()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Try
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoData3))
            Me.cmdAutoData = New System.Windows.Forms.Button()
            Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.SuspendLayout()
            '
            'cmdAutoData
            '
            resources.ApplyResources(Me.cmdAutoData, "cmdAutoData")
            Me.cmdAutoData.ForeColor = System.Drawing.SystemColors.ControlText
            Me.cmdAutoData.Name = "cmdAutoData"
            '
            'AutoData3
            '
            Me.Controls.Add(Me.cmdAutoData)
            Me.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
            Me.Name = "AutoData3"
            resources.ApplyResources(Me, "$this")
            Me.ResumeLayout(False)

        Catch ex As Exception
            MsgBox("Fehler in AutoData3.InitializeComponent()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
    End Sub

#End Region

End Class
