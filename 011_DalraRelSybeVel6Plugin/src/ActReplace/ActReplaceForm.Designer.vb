Namespace ActReplace
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActReplaceForm
    Inherits System.Windows.Forms.Form
#Region "Vom Windows Form-Designer generierter Code"

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActReplaceForm))
        Me.cmdSchliessen = New System.Windows.Forms.Button
        Me.gbOptionen = New System.Windows.Forms.GroupBox
        Me.txtSeparator = New System.Windows.Forms.TextBox
        Me.chkCaseSensitiv = New System.Windows.Forms.CheckBox
        Me.lblAktuellesSeparator = New System.Windows.Forms.Label
        Me.chkSeparator = New System.Windows.Forms.CheckBox
        Me.gbSuchbereich = New System.Windows.Forms.GroupBox
        Me.optCompleteList = New System.Windows.Forms.RadioButton
        Me.optCurrentList = New System.Windows.Forms.RadioButton
        Me.gbField = New System.Windows.Forms.GroupBox
        Me.cbField = New System.Windows.Forms.ComboBox
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.gbProgress = New System.Windows.Forms.GroupBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.oProgressBar = New System.Windows.Forms.ProgressBar
        Me.cmdErsetzen = New System.Windows.Forms.Button
        Me.gbErsetzen = New System.Windows.Forms.GroupBox
        Me.cbErsetzen = New System.Windows.Forms.ComboBox
        Me.cbSuchen = New System.Windows.Forms.ComboBox
        Me.lblErsetzen = New System.Windows.Forms.Label
        Me.lblSuche = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblHeadline = New System.Windows.Forms.Label
        Me.lblIcon = New System.Windows.Forms.Label
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.lblInfo = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.gbOptionen.SuspendLayout()
        Me.gbSuchbereich.SuspendLayout()
        Me.gbField.SuspendLayout()
        Me.gbProgress.SuspendLayout()
        Me.gbErsetzen.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSchliessen
        '
        resources.ApplyResources(Me.cmdSchliessen, "cmdSchliessen")
        Me.cmdSchliessen.Name = "cmdSchliessen"
        '
        'gbOptionen
        '
        Me.gbOptionen.Controls.Add(Me.txtSeparator)
        Me.gbOptionen.Controls.Add(Me.chkCaseSensitiv)
        Me.gbOptionen.Controls.Add(Me.lblAktuellesSeparator)
        Me.gbOptionen.Controls.Add(Me.chkSeparator)
        resources.ApplyResources(Me.gbOptionen, "gbOptionen")
        Me.gbOptionen.Name = "gbOptionen"
        Me.gbOptionen.TabStop = False
        '
        'txtSeparator
        '
        resources.ApplyResources(Me.txtSeparator, "txtSeparator")
        Me.txtSeparator.Name = "txtSeparator"
        '
        'chkCaseSensitiv
        '
        resources.ApplyResources(Me.chkCaseSensitiv, "chkCaseSensitiv")
        Me.chkCaseSensitiv.Name = "chkCaseSensitiv"
        '
        'lblAktuellesSeparator
        '
        resources.ApplyResources(Me.lblAktuellesSeparator, "lblAktuellesSeparator")
        Me.lblAktuellesSeparator.Name = "lblAktuellesSeparator"
        '
        'chkSeparator
        '
        resources.ApplyResources(Me.chkSeparator, "chkSeparator")
        Me.chkSeparator.Name = "chkSeparator"
        '
        'gbSuchbereich
        '
        Me.gbSuchbereich.Controls.Add(Me.optCompleteList)
        Me.gbSuchbereich.Controls.Add(Me.optCurrentList)
        resources.ApplyResources(Me.gbSuchbereich, "gbSuchbereich")
        Me.gbSuchbereich.Name = "gbSuchbereich"
        Me.gbSuchbereich.TabStop = False
        '
        'optCompleteList
        '
        resources.ApplyResources(Me.optCompleteList, "optCompleteList")
        Me.optCompleteList.Name = "optCompleteList"
        '
        'optCurrentList
        '
        resources.ApplyResources(Me.optCurrentList, "optCurrentList")
        Me.optCurrentList.Name = "optCurrentList"
        '
        'gbField
        '
        Me.gbField.Controls.Add(Me.cbField)
        resources.ApplyResources(Me.gbField, "gbField")
        Me.gbField.Name = "gbField"
        Me.gbField.TabStop = False
        '
        'cbField
        '
        Me.cbField.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbField.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbField, "cbField")
        Me.cbField.Name = "cbField"
        Me.cbField.Sorted = True
        '
        'cmdAbbrechen
        '
        resources.ApplyResources(Me.cmdAbbrechen, "cmdAbbrechen")
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        '
        'gbProgress
        '
        Me.gbProgress.Controls.Add(Me.lblStatus)
        Me.gbProgress.Controls.Add(Me.oProgressBar)
        resources.ApplyResources(Me.gbProgress, "gbProgress")
        Me.gbProgress.Name = "gbProgress"
        Me.gbProgress.TabStop = False
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'oProgressBar
        '
        resources.ApplyResources(Me.oProgressBar, "oProgressBar")
        Me.oProgressBar.Name = "oProgressBar"
        '
        'cmdErsetzen
        '
        resources.ApplyResources(Me.cmdErsetzen, "cmdErsetzen")
        Me.cmdErsetzen.Name = "cmdErsetzen"
        '
        'gbErsetzen
        '
        Me.gbErsetzen.Controls.Add(Me.cbErsetzen)
        Me.gbErsetzen.Controls.Add(Me.cbSuchen)
        Me.gbErsetzen.Controls.Add(Me.lblErsetzen)
        Me.gbErsetzen.Controls.Add(Me.lblSuche)
        resources.ApplyResources(Me.gbErsetzen, "gbErsetzen")
        Me.gbErsetzen.Name = "gbErsetzen"
        Me.gbErsetzen.TabStop = False
        '
        'cbErsetzen
        '
        Me.cbErsetzen.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbErsetzen.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.cbErsetzen, "cbErsetzen")
        Me.cbErsetzen.Name = "cbErsetzen"
        '
        'cbSuchen
        '
        Me.cbSuchen.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbSuchen.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.cbSuchen, "cbSuchen")
        Me.cbSuchen.Name = "cbSuchen"
        '
        'lblErsetzen
        '
        resources.ApplyResources(Me.lblErsetzen, "lblErsetzen")
        Me.lblErsetzen.Name = "lblErsetzen"
        '
        'lblSuche
        '
        resources.ApplyResources(Me.lblSuche, "lblSuche")
        Me.lblSuche.Name = "lblSuche"
        '
        'lblHeadline
        '
        resources.ApplyResources(Me.lblHeadline, "lblHeadline")
        Me.lblHeadline.Name = "lblHeadline"
        '
        'lblIcon
        '
        resources.ApplyResources(Me.lblIcon, "lblIcon")
        Me.lblIcon.ImageList = Me.ilIcons
        Me.lblIcon.Name = "lblIcon"
        '
        'ilIcons
        '
        Me.ilIcons.ImageStream = CType(resources.GetObject("ilIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilIcons.Images.SetKeyName(0, "2300_ACT_Contact_32.png")
        Me.ilIcons.Images.SetKeyName(1, "2301_ACT_Group_32.png")
        Me.ilIcons.Images.SetKeyName(2, "2302_ACT_Company_32.png")
        Me.ilIcons.Images.SetKeyName(3, "2303_ACT_Opportunity_32.png")
        '
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ActReplaceForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblHeadline)
        Me.Controls.Add(Me.lblIcon)
        Me.Controls.Add(Me.cmdSchliessen)
        Me.Controls.Add(Me.gbOptionen)
        Me.Controls.Add(Me.gbSuchbereich)
        Me.Controls.Add(Me.gbField)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.gbProgress)
        Me.Controls.Add(Me.cmdErsetzen)
        Me.Controls.Add(Me.gbErsetzen)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ActReplaceForm"
        Me.ShowInTaskbar = False
        Me.gbOptionen.ResumeLayout(False)
        Me.gbOptionen.PerformLayout()
        Me.gbSuchbereich.ResumeLayout(False)
        Me.gbField.ResumeLayout(False)
        Me.gbProgress.ResumeLayout(False)
        Me.gbErsetzen.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdSchliessen As System.Windows.Forms.Button
    Friend WithEvents gbOptionen As System.Windows.Forms.GroupBox
    Friend WithEvents txtSeparator As System.Windows.Forms.TextBox
    Friend WithEvents chkCaseSensitiv As System.Windows.Forms.CheckBox
    Friend WithEvents lblAktuellesSeparator As System.Windows.Forms.Label
    Friend WithEvents chkSeparator As System.Windows.Forms.CheckBox
    Friend WithEvents gbSuchbereich As System.Windows.Forms.GroupBox
    Friend WithEvents optCompleteList As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrentList As System.Windows.Forms.RadioButton
    Friend WithEvents gbField As System.Windows.Forms.GroupBox
    Friend WithEvents cbField As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Friend WithEvents gbProgress As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents oProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdErsetzen As System.Windows.Forms.Button
    Friend WithEvents gbErsetzen As System.Windows.Forms.GroupBox
    Friend WithEvents cbErsetzen As System.Windows.Forms.ComboBox
    Friend WithEvents cbSuchen As System.Windows.Forms.ComboBox
    Friend WithEvents lblErsetzen As System.Windows.Forms.Label
    Friend WithEvents lblSuche As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
#End Region
End Class
End Namespace
