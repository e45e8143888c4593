Namespace SchnellSuche
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchnellSucheForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchnellSucheForm))
        Me.gbSuchart = New System.Windows.Forms.GroupBox()
        Me.optPhraseModusAllWords = New System.Windows.Forms.RadioButton()
        Me.optPhraseModusOneWord = New System.Windows.Forms.RadioButton()
        Me.optPhraseModusExactPhrase = New System.Windows.Forms.RadioButton()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.gbSuchOptionen = New System.Windows.Forms.GroupBox()
        Me.optSuchModusEingrenzen = New System.Windows.Forms.RadioButton()
        Me.optSuchModusHinzufügen = New System.Windows.Forms.RadioButton()
        Me.optSuchModusErsetzen = New System.Windows.Forms.RadioButton()
        Me.gbSuche = New System.Windows.Forms.GroupBox()
        Me.cbSuche = New System.Windows.Forms.ComboBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblHeadline = New System.Windows.Forms.Label()
        Me.lblIcon = New System.Windows.Forms.Label()
        Me.ilIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.gbSuchart.SuspendLayout()
        Me.gbSuchOptionen.SuspendLayout()
        Me.gbSuche.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbSuchart
        '
        Me.gbSuchart.Controls.Add(Me.optPhraseModusAllWords)
        Me.gbSuchart.Controls.Add(Me.optPhraseModusOneWord)
        Me.gbSuchart.Controls.Add(Me.optPhraseModusExactPhrase)
        resources.ApplyResources(Me.gbSuchart, "gbSuchart")
        Me.gbSuchart.Name = "gbSuchart"
        Me.gbSuchart.TabStop = False
        '
        'optPhraseModusAllWords
        '
        resources.ApplyResources(Me.optPhraseModusAllWords, "optPhraseModusAllWords")
        Me.optPhraseModusAllWords.Name = "optPhraseModusAllWords"
        '
        'optPhraseModusOneWord
        '
        resources.ApplyResources(Me.optPhraseModusOneWord, "optPhraseModusOneWord")
        Me.optPhraseModusOneWord.Name = "optPhraseModusOneWord"
        '
        'optPhraseModusExactPhrase
        '
        resources.ApplyResources(Me.optPhraseModusExactPhrase, "optPhraseModusExactPhrase")
        Me.optPhraseModusExactPhrase.Name = "optPhraseModusExactPhrase"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'gbSuchOptionen
        '
        Me.gbSuchOptionen.Controls.Add(Me.optSuchModusEingrenzen)
        Me.gbSuchOptionen.Controls.Add(Me.optSuchModusHinzufügen)
        Me.gbSuchOptionen.Controls.Add(Me.optSuchModusErsetzen)
        resources.ApplyResources(Me.gbSuchOptionen, "gbSuchOptionen")
        Me.gbSuchOptionen.Name = "gbSuchOptionen"
        Me.gbSuchOptionen.TabStop = False
        '
        'optSuchModusEingrenzen
        '
        resources.ApplyResources(Me.optSuchModusEingrenzen, "optSuchModusEingrenzen")
        Me.optSuchModusEingrenzen.Name = "optSuchModusEingrenzen"
        '
        'optSuchModusHinzufügen
        '
        resources.ApplyResources(Me.optSuchModusHinzufügen, "optSuchModusHinzufügen")
        Me.optSuchModusHinzufügen.Name = "optSuchModusHinzufügen"
        '
        'optSuchModusErsetzen
        '
        resources.ApplyResources(Me.optSuchModusErsetzen, "optSuchModusErsetzen")
        Me.optSuchModusErsetzen.Name = "optSuchModusErsetzen"
        '
        'gbSuche
        '
        Me.gbSuche.Controls.Add(Me.cbSuche)
        resources.ApplyResources(Me.gbSuche, "gbSuche")
        Me.gbSuche.Name = "gbSuche"
        Me.gbSuche.TabStop = False
        '
        'cbSuche
        '
        Me.cbSuche.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbSuche.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        resources.ApplyResources(Me.cbSuche, "cbSuche")
        Me.cbSuche.Name = "cbSuche"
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
        Me.ilIcons.Images.SetKeyName(4, "2104_ACT17_Contact_16.png")
        Me.ilIcons.Images.SetKeyName(5, "2105_ACT17_Group_16.png")
        Me.ilIcons.Images.SetKeyName(6, "2106_ACT17_Company_16.png")
        Me.ilIcons.Images.SetKeyName(7, "2107_ACT17_Opportunity_16.png")
        '
        'SchnellSucheForm
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblHeadline)
        Me.Controls.Add(Me.lblIcon)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.gbSuchart)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.gbSuchOptionen)
        Me.Controls.Add(Me.gbSuche)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SchnellSucheForm"
        Me.ShowInTaskbar = False
        Me.gbSuchart.ResumeLayout(False)
        Me.gbSuchOptionen.ResumeLayout(False)
        Me.gbSuche.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbSuchart As System.Windows.Forms.GroupBox
    Friend WithEvents optPhraseModusAllWords As System.Windows.Forms.RadioButton
    Friend WithEvents optPhraseModusOneWord As System.Windows.Forms.RadioButton
    Friend WithEvents optPhraseModusExactPhrase As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents gbSuchOptionen As System.Windows.Forms.GroupBox
    Friend WithEvents optSuchModusEingrenzen As System.Windows.Forms.RadioButton
    Friend WithEvents optSuchModusHinzufügen As System.Windows.Forms.RadioButton
    Friend WithEvents optSuchModusErsetzen As System.Windows.Forms.RadioButton
    Friend WithEvents gbSuche As System.Windows.Forms.GroupBox
    Friend WithEvents cbSuche As System.Windows.Forms.ComboBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeadline As System.Windows.Forms.Label
    Friend WithEvents lblIcon As System.Windows.Forms.Label
    Friend WithEvents ilIcons As System.Windows.Forms.ImageList

End Class
End Namespace
