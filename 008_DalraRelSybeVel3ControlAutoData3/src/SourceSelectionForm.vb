' A dialog form that holds a large set of WinForms controls wired with WithEvents, along with the
' objects and values that calling code in the same assembly hands over or reads back. Callers pass
' the ACT and wrapper references through the Friend fields. They pass the host region through the
' write-only oActRegion property, which stores a converted copy in lFormularMode. The constructor
' runs InitializeComponent so the control fields are filled before any use. Dispose releases the
' components container and then passes disposal on to the base Form.
Partial Public Class SourceSelectionForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Because the controls are declared WithEvents, any Handles clauses attach automatically when
	''' a control is assigned to its field. Assigning a different control to one of these fields
	''' detaches those handlers from the old instance. Every control field stays Nothing until
	''' InitializeComponent assigns it.
	''' </summary>
	Friend WithEvents lblMultiple As System.Windows.Forms.Label
	Friend WithEvents lblExpandable As System.Windows.Forms.Label
	Friend WithEvents lblTargetField As System.Windows.Forms.Label
	Friend WithEvents lblSearchTerm As System.Windows.Forms.Label
	Friend WithEvents lblPicklist As System.Windows.Forms.Label
	Friend WithEvents chkMultiple As System.Windows.Forms.CheckBox
	Friend WithEvents optFunctionUse2 As System.Windows.Forms.RadioButton
	Friend WithEvents chkExpendable As System.Windows.Forms.CheckBox
	Friend WithEvents optFunctionUse3 As System.Windows.Forms.RadioButton
	Friend WithEvents optFunctionUse4 As System.Windows.Forms.RadioButton
	Friend WithEvents gbFunkModeGet As System.Windows.Forms.GroupBox
	Friend WithEvents PanelBottom As System.Windows.Forms.Panel
	Friend WithEvents optFunctionGet1 As System.Windows.Forms.RadioButton
	Friend WithEvents chkOverwriteAlways As System.Windows.Forms.CheckBox
	Friend WithEvents optFunctionSet2 As System.Windows.Forms.RadioButton
	Friend WithEvents optFunctionSet1 As System.Windows.Forms.RadioButton
	Friend WithEvents optFunctionSelect2 As System.Windows.Forms.RadioButton
	Friend WithEvents optFunctionSelect1 As System.Windows.Forms.RadioButton
	Friend WithEvents cbTargetField As System.Windows.Forms.ComboBox
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents gbFunkModeSet As System.Windows.Forms.GroupBox
	Friend WithEvents lblSourceComment As System.Windows.Forms.Label
	Friend WithEvents gbFunkModeSelect As System.Windows.Forms.GroupBox
	Friend WithEvents gbFunkModeUse As System.Windows.Forms.GroupBox
	Friend WithEvents gbParameterGet As System.Windows.Forms.GroupBox
	Friend WithEvents gbParameterSet As System.Windows.Forms.GroupBox
	Friend WithEvents gbParameterSelect As System.Windows.Forms.GroupBox
	Friend WithEvents gbParameterUse As System.Windows.Forms.GroupBox
	Friend WithEvents gbBeschreibungGet As System.Windows.Forms.GroupBox
	Friend WithEvents gbBeschreibungSet As System.Windows.Forms.GroupBox
	Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
	Friend WithEvents gbBeschreibungSelect As System.Windows.Forms.GroupBox
	Friend WithEvents gbBeschreibungUse As System.Windows.Forms.GroupBox
	Friend WithEvents lblBeschreibungGet As System.Windows.Forms.Label
	Friend WithEvents lblBeschreibungSet As System.Windows.Forms.Label
	Friend WithEvents txtSourceCommentUse As System.Windows.Forms.TextBox
	Friend WithEvents lblBeschreibungSelect As System.Windows.Forms.Label
	Friend WithEvents lblBeschreibungUse As System.Windows.Forms.Label
	Friend WithEvents gbBeschreibungFelder As System.Windows.Forms.GroupBox
	Friend WithEvents gbVariantenFelder As System.Windows.Forms.GroupBox
	Friend WithEvents gbOptionenFelder As System.Windows.Forms.GroupBox
	Friend WithEvents lblFeld As System.Windows.Forms.Label
	Friend WithEvents lblAnführungszeichen As System.Windows.Forms.Label
	Friend WithEvents PanelEdit As System.Windows.Forms.Panel
	Friend WithEvents lblBeschreibungFelder1 As System.Windows.Forms.Label
	Friend WithEvents lblBeschreibungFelder2 As System.Windows.Forms.Label
	Friend WithEvents cmdInsertUse As System.Windows.Forms.Button
	Friend WithEvents lblSField2 As System.Windows.Forms.Label
	Friend WithEvents lblSourceComment2 As System.Windows.Forms.Label
	Friend WithEvents txtSearchTermUse As System.Windows.Forms.TextBox
	Friend WithEvents txtCode As System.Windows.Forms.RichTextBox
	Friend WithEvents menuContextMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents menuItemCut As System.Windows.Forms.MenuItem
	Friend WithEvents menuItemCopy As System.Windows.Forms.MenuItem
	Friend WithEvents menuItemUndo As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
	Friend WithEvents PanelForm As System.Windows.Forms.Panel
	Friend WithEvents menuItemSelectAll As System.Windows.Forms.MenuItem
	Friend WithEvents menuItemRedo As System.Windows.Forms.MenuItem
	Friend WithEvents menuItemPaste As System.Windows.Forms.MenuItem
	Friend WithEvents lblZeile As System.Windows.Forms.Label
	Friend WithEvents txtPreselectionSelect As System.Windows.Forms.TextBox
	Friend WithEvents cbPicklist As System.Windows.Forms.ComboBox
	Friend WithEvents txtDescriptionSelect As System.Windows.Forms.TextBox
	Friend WithEvents txtStringList As System.Windows.Forms.TextBox
	Friend WithEvents tpSelectString As System.Windows.Forms.TabPage
	Friend WithEvents cbFields As System.Windows.Forms.ComboBox
	Friend WithEvents cmdInsert As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents gbCode As System.Windows.Forms.GroupBox
	Friend WithEvents chkStr As System.Windows.Forms.CheckBox
	Friend WithEvents lblFunctionEnd As System.Windows.Forms.Label
	Friend WithEvents lblFunctionStart As System.Windows.Forms.Label
	Friend WithEvents cmdTesten As System.Windows.Forms.Button
	Friend WithEvents gbEdit As System.Windows.Forms.GroupBox
	Friend WithEvents cmdInsertSelect As System.Windows.Forms.Button
	Friend WithEvents Splitter As System.Windows.Forms.Splitter
	Friend WithEvents tcEdit As System.Windows.Forms.TabControl
	Friend WithEvents tpACTFelder As System.Windows.Forms.TabPage
	Friend WithEvents tpGetFieldValue As System.Windows.Forms.TabPage
	Friend WithEvents tpSetFieldValue As System.Windows.Forms.TabPage
	Friend WithEvents optFunctionUse1 As System.Windows.Forms.RadioButton
	Friend WithEvents tpUsePicklist As System.Windows.Forms.TabPage
	Friend WithEvents optFeldname As System.Windows.Forms.RadioButton
	Friend WithEvents optFeldplatzhalter As System.Windows.Forms.RadioButton
	Friend WithEvents cmdSelectPicklists As System.Windows.Forms.Button
	Friend WithEvents lblDropdownListen As System.Windows.Forms.Label
	Friend WithEvents cbFieldsGet As System.Windows.Forms.ComboBox
	Friend WithEvents cbFieldsSet As System.Windows.Forms.ComboBox
	Friend WithEvents lblSSearchTerm As System.Windows.Forms.Label
	Friend WithEvents cmdInsertGet As System.Windows.Forms.Button
	Friend WithEvents cmdInsertSet As System.Windows.Forms.Button
	Friend WithEvents txtValueSet As System.Windows.Forms.TextBox
	Friend WithEvents lblSField As System.Windows.Forms.Label
	Friend WithEvents PanelMain As System.Windows.Forms.Panel
	Friend WithEvents lblSValue As System.Windows.Forms.Label
	Friend WithEvents lblBOverwriteAlways As System.Windows.Forms.Label

#Region "Members"

	'Auch frmSourceSelection soll sein eigenes, lokales SybeVel- bzw. ACT-Objekt haben, damit es
	'autark vom Hauptformular arbeiten kann. Dazu nimmt es die Objekt-Referenz des Hauptformulars
	'entgegen.
	Friend m_ACTOpt As WrapperACTOpt	  'frmAutoData3.m_ACTOpt
	''' <summary>
	''' The ACT application and framework references have no initializer, so they are Nothing until
	''' the opening code assigns them. Any member that reaches into ACT before then fails with a
	''' null reference.
	''' </summary>
	Friend m_ACTApp As Act.UI.ActApplication
	Friend m_ACTFramework As Act.Framework.ActFramework

	''' <summary>
	''' Value starts as Nothing and holds only what other code last assigned to it, so readers must
	''' treat Nothing as a possible result.
	''' </summary>
	Friend Value As String
	''' <summary>
	''' Because it is declared without bounds, sFieldListArray is Nothing rather than an empty array
	''' until it is assigned. Any loop over it needs a Nothing check first.
	''' </summary>
	Friend sFieldListArray() As String
	''' <summary>
	''' lFormularMode starts at the enmRegion value whose underlying number is zero. Within this
	''' class it changes only when oActRegion is set, though other code in the assembly can also
	''' write it directly.
	''' </summary>
	Friend lFormularMode As AutoData3.enmRegion
	''' <summary>
	''' The host region that AutoDataDesigner hands over, kept as lFormularMode.
	''' </summary>
	Friend WriteOnly Property oActRegion() As SybeVel6.Plugin.ActGlobal.ActRegion
		Set(ByVal value As SybeVel6.Plugin.ActGlobal.ActRegion)
			' CType converts the incoming region to enmRegion. If both are enumerations, the value
			' carries over by its underlying number with no check that a matching member exists.
			' The two enumerations must therefore keep the same numbers for the stored mode to
			' mean the same region. Since the property is write-only, readers use lFormularMode
			' instead.
			lFormularMode = CType(value, AutoData3.enmRegion)
		End Set
	End Property

#End Region

	''' <summary>
	''' This container holds the components that need disposal. It can remain Nothing, which is why
	''' Dispose tests it before use.
	''' </summary>
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' InitializeComponent must run first, because every control field above is Nothing until it
	''' does and any earlier access to them throws.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' disposing is True when the form is disposed explicitly and False during finalization. The
	''' components container is released only in the first case, when touching other managed objects
	''' is still valid. MyBase.Dispose runs in both cases so the Form's own disposal always
	''' completes.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
End Class
