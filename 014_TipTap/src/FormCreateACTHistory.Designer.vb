<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCreateACTHistory
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components) Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpHistory As System.Windows.Forms.GroupBox
    Friend WithEvents txbDetails As System.Windows.Forms.TextBox
    Friend WithEvents lbDetails As System.Windows.Forms.Label
    Friend WithEvents lbBetreff As System.Windows.Forms.Label
    Friend WithEvents lbActivityType As System.Windows.Forms.Label
    Friend WithEvents cbxActivityType As System.Windows.Forms.ComboBox
    Friend WithEvents lbHistoryType As System.Windows.Forms.Label
    Friend WithEvents cbxHistoryType As System.Windows.Forms.ComboBox
    Friend WithEvents cbxRegarding As System.Windows.Forms.ComboBox
    Friend WithEvents lbBanner As System.Windows.Forms.Label
    Friend WithEvents lbDate As System.Windows.Forms.Label
    Friend WithEvents lbDuration As System.Windows.Forms.Label
    Friend WithEvents txbDuration As System.Windows.Forms.TextBox
    Friend WithEvents txbDate As System.Windows.Forms.TextBox
    Friend WithEvents grpACTContact As System.Windows.Forms.GroupBox

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCreateACTHistory))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.grpHistory = New System.Windows.Forms.GroupBox
        Me.txbDate = New System.Windows.Forms.TextBox
        Me.txbDuration = New System.Windows.Forms.TextBox
        Me.lbDuration = New System.Windows.Forms.Label
        Me.lbDate = New System.Windows.Forms.Label
        Me.cbxRegarding = New System.Windows.Forms.ComboBox
        Me.cbxHistoryType = New System.Windows.Forms.ComboBox
        Me.lbHistoryType = New System.Windows.Forms.Label
        Me.cbxActivityType = New System.Windows.Forms.ComboBox
        Me.lbActivityType = New System.Windows.Forms.Label
        Me.txbDetails = New System.Windows.Forms.TextBox
        Me.lbDetails = New System.Windows.Forms.Label
        Me.lbBetreff = New System.Windows.Forms.Label
        Me.grpACTContact = New System.Windows.Forms.GroupBox
        Me.lbBanner = New System.Windows.Forms.Label
        Me.grpHistory.SuspendLayout()
        Me.grpACTContact.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'grpHistory
        '
        resources.ApplyResources(Me.grpHistory, "grpHistory")
        Me.grpHistory.Controls.Add(Me.txbDate)
        Me.grpHistory.Controls.Add(Me.txbDuration)
        Me.grpHistory.Controls.Add(Me.lbDuration)
        Me.grpHistory.Controls.Add(Me.lbDate)
        Me.grpHistory.Controls.Add(Me.cbxRegarding)
        Me.grpHistory.Controls.Add(Me.cbxHistoryType)
        Me.grpHistory.Controls.Add(Me.lbHistoryType)
        Me.grpHistory.Controls.Add(Me.cbxActivityType)
        Me.grpHistory.Controls.Add(Me.lbActivityType)
        Me.grpHistory.Controls.Add(Me.txbDetails)
        Me.grpHistory.Controls.Add(Me.lbDetails)
        Me.grpHistory.Controls.Add(Me.lbBetreff)
        Me.grpHistory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHistory.Name = "grpHistory"
        Me.grpHistory.TabStop = False
        '
        'txbDate
        '
        resources.ApplyResources(Me.txbDate, "txbDate")
        Me.txbDate.Name = "txbDate"
        Me.txbDate.ReadOnly = True
        '
        'txbDuration
        '
        resources.ApplyResources(Me.txbDuration, "txbDuration")
        Me.txbDuration.Name = "txbDuration"
        Me.txbDuration.ReadOnly = True
        '
        'lbDuration
        '
        Me.lbDuration.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbDuration, "lbDuration")
        Me.lbDuration.Name = "lbDuration"
        '
        'lbDate
        '
        Me.lbDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbDate, "lbDate")
        Me.lbDate.Name = "lbDate"
        '
        'cbxRegarding
        '
        resources.ApplyResources(Me.cbxRegarding, "cbxRegarding")
        Me.cbxRegarding.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbxRegarding.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxRegarding.Name = "cbxRegarding"
        Me.cbxRegarding.Sorted = True
        '
        'cbxHistoryType
        '
        Me.cbxHistoryType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxHistoryType, "cbxHistoryType")
        Me.cbxHistoryType.Name = "cbxHistoryType"
        Me.cbxHistoryType.Sorted = True
        '
        'lbHistoryType
        '
        Me.lbHistoryType.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbHistoryType, "lbHistoryType")
        Me.lbHistoryType.Name = "lbHistoryType"
        '
        'cbxActivityType
        '
        Me.cbxActivityType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbxActivityType, "cbxActivityType")
        Me.cbxActivityType.Name = "cbxActivityType"
        Me.cbxActivityType.Sorted = True
        '
        'lbActivityType
        '
        Me.lbActivityType.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbActivityType, "lbActivityType")
        Me.lbActivityType.Name = "lbActivityType"
        '
        'txbDetails
        '
        Me.txbDetails.AcceptsReturn = True
        resources.ApplyResources(Me.txbDetails, "txbDetails")
        Me.txbDetails.Name = "txbDetails"
        '
        'lbDetails
        '
        Me.lbDetails.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbDetails, "lbDetails")
        Me.lbDetails.Name = "lbDetails"
        '
        'lbBetreff
        '
        Me.lbBetreff.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lbBetreff, "lbBetreff")
        Me.lbBetreff.Name = "lbBetreff"
        '
        'grpACTContact
        '
        resources.ApplyResources(Me.grpACTContact, "grpACTContact")
        Me.grpACTContact.Controls.Add(Me.lbBanner)
        Me.grpACTContact.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpACTContact.Name = "grpACTContact"
        Me.grpACTContact.TabStop = False
        '
        'lbBanner
        '
        resources.ApplyResources(Me.lbBanner, "lbBanner")
        Me.lbBanner.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbBanner.Name = "lbBanner"
        '
        'FormCreateACTHistory
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.grpACTContact)
        Me.Controls.Add(Me.grpHistory)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormCreateACTHistory"
        Me.ShowInTaskbar = False
        Me.grpHistory.ResumeLayout(False)
        Me.grpHistory.PerformLayout()
        Me.grpACTContact.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
