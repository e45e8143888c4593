Partial Class FormDataSource

      Inherits System.Windows.Forms.Form

      'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
      Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                  If Not (components Is Nothing) Then
                        components.Dispose()
                  End If
            End If
            MyBase.Dispose(disposing)
      End Sub

      'Wird vom Windows Form-Designer benötigt.
      Private components As System.ComponentModel.IContainer

      'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
      'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
      'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
      Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
      Friend WithEvents cmdSetCurrentACTDatabase As System.Windows.Forms.Button
      Friend WithEvents cmdOK As System.Windows.Forms.Button
      Friend WithEvents cmdCancel As System.Windows.Forms.Button
      Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
      Friend WithEvents txbACTDatabaseName As System.Windows.Forms.TextBox
      Friend WithEvents lbACTDatabaseName As System.Windows.Forms.Label
      Friend WithEvents txbACTServerName As System.Windows.Forms.TextBox
      Friend WithEvents lbACTServerName As System.Windows.Forms.Label
      Friend WithEvents txbOptions As System.Windows.Forms.TextBox
      Friend WithEvents lbOptionRemark As System.Windows.Forms.Label
      Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
      Friend WithEvents lbOptions As System.Windows.Forms.Label
      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDataSource))
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.lbOptionRemark = New System.Windows.Forms.Label
            Me.txbOptions = New System.Windows.Forms.TextBox
            Me.lbOptions = New System.Windows.Forms.Label
            Me.cmdSetCurrentACTDatabase = New System.Windows.Forms.Button
            Me.txbACTDatabaseName = New System.Windows.Forms.TextBox
            Me.lbACTDatabaseName = New System.Windows.Forms.Label
            Me.txbACTServerName = New System.Windows.Forms.TextBox
            Me.lbACTServerName = New System.Windows.Forms.Label
            Me.cmdOK = New System.Windows.Forms.Button
            Me.cmdCancel = New System.Windows.Forms.Button
            Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
            Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.GroupBox1.SuspendLayout()
            CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.lbOptionRemark)
            Me.GroupBox1.Controls.Add(Me.txbOptions)
            Me.GroupBox1.Controls.Add(Me.lbOptions)
            Me.GroupBox1.Controls.Add(Me.cmdSetCurrentACTDatabase)
            Me.GroupBox1.Controls.Add(Me.txbACTDatabaseName)
            Me.GroupBox1.Controls.Add(Me.lbACTDatabaseName)
            Me.GroupBox1.Controls.Add(Me.txbACTServerName)
            Me.GroupBox1.Controls.Add(Me.lbACTServerName)
            Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
            resources.ApplyResources(Me.GroupBox1, "GroupBox1")
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.TabStop = False
            '
            'lbOptionRemark
            '
            Me.lbOptionRemark.FlatStyle = System.Windows.Forms.FlatStyle.System
            resources.ApplyResources(Me.lbOptionRemark, "lbOptionRemark")
            Me.lbOptionRemark.Name = "lbOptionRemark"
            '
            'txbOptions
            '
            Me.txbOptions.CausesValidation = False
            resources.ApplyResources(Me.txbOptions, "txbOptions")
            Me.txbOptions.Name = "txbOptions"
            Me.ToolTip.SetToolTip(Me.txbOptions, resources.GetString("txbOptions.ToolTip"))
            '
            'lbOptions
            '
            Me.lbOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
            resources.ApplyResources(Me.lbOptions, "lbOptions")
            Me.lbOptions.Name = "lbOptions"
            Me.ToolTip.SetToolTip(Me.lbOptions, resources.GetString("lbOptions.ToolTip"))
            '
            'cmdSetCurrentACTDatabase
            '
            Me.cmdSetCurrentACTDatabase.CausesValidation = False
            resources.ApplyResources(Me.cmdSetCurrentACTDatabase, "cmdSetCurrentACTDatabase")
            Me.cmdSetCurrentACTDatabase.Name = "cmdSetCurrentACTDatabase"
            '
            'txbACTDatabaseName
            '
            resources.ApplyResources(Me.txbACTDatabaseName, "txbACTDatabaseName")
            Me.txbACTDatabaseName.Name = "txbACTDatabaseName"
            Me.ToolTip.SetToolTip(Me.txbACTDatabaseName, resources.GetString("txbACTDatabaseName.ToolTip"))
            '
            'lbACTDatabaseName
            '
            Me.lbACTDatabaseName.FlatStyle = System.Windows.Forms.FlatStyle.System
            resources.ApplyResources(Me.lbACTDatabaseName, "lbACTDatabaseName")
            Me.lbACTDatabaseName.Name = "lbACTDatabaseName"
            Me.ToolTip.SetToolTip(Me.lbACTDatabaseName, resources.GetString("lbACTDatabaseName.ToolTip"))
            '
            'txbACTServerName
            '
            resources.ApplyResources(Me.txbACTServerName, "txbACTServerName")
            Me.txbACTServerName.Name = "txbACTServerName"
            Me.ToolTip.SetToolTip(Me.txbACTServerName, resources.GetString("txbACTServerName.ToolTip"))
            '
            'lbACTServerName
            '
            Me.lbACTServerName.FlatStyle = System.Windows.Forms.FlatStyle.System
            resources.ApplyResources(Me.lbACTServerName, "lbACTServerName")
            Me.lbACTServerName.Name = "lbACTServerName"
            Me.ToolTip.SetToolTip(Me.lbACTServerName, resources.GetString("lbACTServerName.ToolTip"))
            '
            'cmdOK
            '
            Me.cmdOK.CausesValidation = False
            Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
            resources.ApplyResources(Me.cmdOK, "cmdOK")
            Me.cmdOK.Name = "cmdOK"
            '
            'cmdCancel
            '
            Me.cmdCancel.CausesValidation = False
            Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            resources.ApplyResources(Me.cmdCancel, "cmdCancel")
            Me.cmdCancel.Name = "cmdCancel"
            '
            'ErrorProvider
            '
            Me.ErrorProvider.ContainerControl = Me
            resources.ApplyResources(Me.ErrorProvider, "ErrorProvider")
            '
            'FormDataSource
            '
            Me.AcceptButton = Me.cmdOK
            resources.ApplyResources(Me, "$this")
            Me.CancelButton = Me.cmdCancel
            Me.Controls.Add(Me.cmdCancel)
            Me.Controls.Add(Me.cmdOK)
            Me.Controls.Add(Me.GroupBox1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "FormDataSource"
            Me.ShowInTaskbar = False
            Me.GroupBox1.ResumeLayout(False)
            Me.GroupBox1.PerformLayout()
            CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

      End Sub

End Class
