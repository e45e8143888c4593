Imports DalraRel.SybeVel6.Plugin.UmkreisSuche
Namespace UmkreisSuche
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormUmkreisSuche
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUmkreisSuche))
        Me.lbTitle = New System.Windows.Forms.Label()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.grpLocation = New System.Windows.Forms.GroupBox()
        Me.cbxCountry = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txbZIP = New System.Windows.Forms.TextBox()
        Me.lbZIP = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.grpRadius = New System.Windows.Forms.GroupBox()
        Me.lbMilesValue = New System.Windows.Forms.Label()
        Me.lbMiles = New System.Windows.Forms.Label()
        Me.lbKilometers = New System.Windows.Forms.Label()
        Me.numRadius = New System.Windows.Forms.NumericUpDown()
        Me.lbRadius = New System.Windows.Forms.Label()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLocation.SuspendLayout()
        Me.grpRadius.SuspendLayout()
        CType(Me.numRadius, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbTitle
        '
        resources.ApplyResources(Me.lbTitle, "lbTitle")
        Me.lbTitle.Name = "lbTitle"
        '
        'picLogo
        '
        resources.ApplyResources(Me.picLogo, "picLogo")
        Me.picLogo.Name = "picLogo"
        Me.picLogo.TabStop = False
        '
        'grpLocation
        '
        Me.grpLocation.Controls.Add(Me.cbxCountry)
        Me.grpLocation.Controls.Add(Me.Label2)
        Me.grpLocation.Controls.Add(Me.txbZIP)
        Me.grpLocation.Controls.Add(Me.lbZIP)
        resources.ApplyResources(Me.grpLocation, "grpLocation")
        Me.grpLocation.Name = "grpLocation"
        Me.grpLocation.TabStop = False
        '
        'cbxCountry
        '
        Me.cbxCountry.FormattingEnabled = True
        resources.ApplyResources(Me.cbxCountry, "cbxCountry")
        Me.cbxCountry.Name = "cbxCountry"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txbZIP
        '
        resources.ApplyResources(Me.txbZIP, "txbZIP")
        Me.txbZIP.Name = "txbZIP"
        '
        'lbZIP
        '
        resources.ApplyResources(Me.lbZIP, "lbZIP")
        Me.lbZIP.Name = "lbZIP"
        '
        'cmdOk
        '
        resources.ApplyResources(Me.cmdOk, "cmdOk")
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'grpRadius
        '
        Me.grpRadius.Controls.Add(Me.lbMilesValue)
        Me.grpRadius.Controls.Add(Me.lbMiles)
        Me.grpRadius.Controls.Add(Me.lbKilometers)
        Me.grpRadius.Controls.Add(Me.numRadius)
        Me.grpRadius.Controls.Add(Me.lbRadius)
        resources.ApplyResources(Me.grpRadius, "grpRadius")
        Me.grpRadius.Name = "grpRadius"
        Me.grpRadius.TabStop = False
        '
        'lbMilesValue
        '
        resources.ApplyResources(Me.lbMilesValue, "lbMilesValue")
        Me.lbMilesValue.Name = "lbMilesValue"
        '
        'lbMiles
        '
        resources.ApplyResources(Me.lbMiles, "lbMiles")
        Me.lbMiles.Name = "lbMiles"
        '
        'lbKilometers
        '
        resources.ApplyResources(Me.lbKilometers, "lbKilometers")
        Me.lbKilometers.Name = "lbKilometers"
        '
        'numRadius
        '
        resources.ApplyResources(Me.numRadius, "numRadius")
        Me.numRadius.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numRadius.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.numRadius.Name = "numRadius"
        Me.numRadius.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lbRadius
        '
        resources.ApplyResources(Me.lbRadius, "lbRadius")
        Me.lbRadius.Name = "lbRadius"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'FormUmkreisSuche
        '
        Me.AcceptButton = Me.cmdOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.grpRadius)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.grpLocation)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.lbTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormUmkreisSuche"
        Me.ShowInTaskbar = False
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLocation.ResumeLayout(False)
        Me.grpLocation.PerformLayout()
        Me.grpRadius.ResumeLayout(False)
        Me.grpRadius.PerformLayout()
        CType(Me.numRadius, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbTitle As System.Windows.Forms.Label
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents grpLocation As System.Windows.Forms.GroupBox
    Friend WithEvents txbZIP As System.Windows.Forms.TextBox
    Friend WithEvents lbZIP As System.Windows.Forms.Label
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cbxCountry As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpRadius As System.Windows.Forms.GroupBox
    Friend WithEvents lbRadius As System.Windows.Forms.Label
    Friend WithEvents numRadius As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbMiles As System.Windows.Forms.Label
    Friend WithEvents lbKilometers As System.Windows.Forms.Label
    Friend WithEvents lbMilesValue As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
End Namespace
