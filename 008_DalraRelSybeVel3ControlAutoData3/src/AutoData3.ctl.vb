' Puts a button on a host form that, when clicked, turns the Source script into a value and writes
' it into fields of the current contact, group or company. The click runs calcSource, which
' replaces each {!field} placeholder with the record's value and runs the script. If Picklist is
' set, selectPicklist and usePicklist then let the user choose among picklist entries keyed by
' that value. displayOutput finally writes, copies or shows the result. Each step signals an abort
' through the shared m_Error flag or a Nothing result, and all steps depend on the application
' objects found on Load.
Option Explicit On 

Imports Act.Interop
Imports Act.Framework
Imports Act.Framework.PickLists
Imports Act.Framework.Database
Imports Act.Shared
Imports Act.Shared.ComponentModel
Imports Act.Framework.MutableEntities
Imports Act.UI
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports DalraRel.SybeVel3.Plugin

<CustomControlAttribute(True), _
Act.Shared.ComponentModel.TabableAttribute(True), _
Act.Shared.ComponentModel.LayoutToolboxItemFriendlyNameAttribute(), _
ToolboxBitmap(GetType(AutoData3))> Partial Public Class AutoData3
  Inherits System.Windows.Forms.UserControl
  Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Filled by getACTOpt from the plugin found on Load. getACTApp sets it to Nothing first, so it
    ''' stays Nothing when no plugin is found, and the button is then disabled.
    ''' </summary>
    Friend WithEvents m_ACTApp As Act.UI.ActApplication
    Friend WithEvents m_ACTFramework As Act.Framework.ActFramework

    ''' <summary>
    ''' Values match the Integer PositionMode property. positionControl places the dialog's top-left
    ''' corner relative to this control for each member. CenterParent is never passed to it, because
    ''' callers center the dialog themselves for 0 or any value of 9 or more.
    ''' </summary>
    Public Enum enmPositionMode
        CenterParent = 0
        UntenNachRechts = 1
        UntenNachLinks = 2
        LinksNachUnten = 3
        LinksNachOben = 4
        ObenNachLinks = 5
        ObenNachRechts = 6
        RechtssNachOben = 7
        RechtsNachUnten = 8
    End Enum

#Region "Members for ICustomTypeDescriptor"
  ''' <summary>
  ''' Every descriptor member except GetProperties and GetPropertyOwner returns the default
  ''' TypeDescriptor answer for this instance. Passing True skips the custom descriptor, so these
  ''' calls do not loop back into this class.
  ''' </summary>
  Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
    Return TypeDescriptor.GetAttributes(Me, True)
  End Function

  Public Overridable Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
    Return TypeDescriptor.GetClassName(Me, True)
  End Function

  Overridable Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
    Return TypeDescriptor.GetComponentName(Me, True)
  End Function

  Public Overridable Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
    Return TypeDescriptor.GetConverter(Me, True)
  End Function

  Public Overridable Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
    Return TypeDescriptor.GetDefaultEvent(Me, True)
  End Function

  Public Overridable Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
    Return TypeDescriptor.GetDefaultProperty(Me, True)
  End Function

  Overridable Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
    Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
  End Function

  Overridable Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
    Return TypeDescriptor.GetEvents(Me, True)
  End Function

  Overridable Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
    Return TypeDescriptor.GetEvents(Me, attributes, True)
  End Function

  ''' <summary>
  ''' Cache shared by both GetProperties overloads: whichever runs first fills it, and every later
  ''' call returns that same collection, whatever attributes it passes.
  ''' </summary>
  Private globalizedProps As PropertyDescriptorCollection = Nothing

  ''' <summary>
  ''' Builds the list the property grid shows, once: each default property that filterProperties
  ''' keeps, wrapped in a GlobalizedPropertyDescriptor.
  ''' </summary>
  Overridable Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
    If (globalizedProps Is Nothing) Then
      Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True)

      globalizedProps = New PropertyDescriptorCollection(Nothing)
      Dim myProp As PropertyDescriptor
      For Each myProp In props
        If Me.filterProperties(myProp) Then
          globalizedProps.Add(New GlobalizedPropertyDescriptor(myProp))
        End If
      Next
    End If
    Return globalizedProps
  End Function

  ''' <summary>
  ''' Works like the overload above, except that the first call filters the base list by attributes.
  ''' Since the cache is shared, attributes given on later calls have no effect.
  ''' </summary>
  Overridable Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
    If (globalizedProps Is Nothing) Then
      Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)

      ' set up the global collection
      globalizedProps = New PropertyDescriptorCollection(Nothing)
      ' iterate through all the base properties
      Dim myProp As PropertyDescriptor
      For Each myProp In baseProps
        If Me.filterProperties(myProp) Then
          globalizedProps.Add(New GlobalizedPropertyDescriptor(myProp)) ' add wrapped property
        End If

      Next
    End If
    Return globalizedProps
  End Function

  ''' <summary>
  ''' The control itself owns every property, wrapped or not, so the grid and its editors read and
  ''' write values on this instance.
  ''' </summary>
  Public Overridable Function GetPropertyOwner(ByVal pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
    Return Me
  End Function

  ''' <summary>
  ''' Returns False for the listed inherited layout, accessibility and binding properties, so
  ''' GetProperties leaves them out of the grid. Any other name is kept, including every property
  ''' declared in this class.
  ''' </summary>
  Function filterProperties(ByVal oProp As PropertyDescriptor) As Boolean
    Select Case oProp.Name
      Case "Anchor" : Return False
      Case "AutoScroll" : Return False
      Case "AutoScrollMargin" : Return False
      Case "AutoScrollMinSize" : Return False
      Case "Dock" : Return False
      Case "DockPadding" : Return False
      Case "AllowDrop" : Return False
      Case "ContextMenu" : Return False
      Case "Enabled" : Return False
      Case "ImeMode" : Return False
      Case "BackgroundImage" : Return False
      Case "Modifiers" : Return False
      Case "CausesValidation" : Return False
      Case "DataBindings" : Return False
      Case "AccessibleDescription" : Return False
      Case "AccessibleName" : Return False
      Case "AccessibleRole" : Return False
    End Select

    Return True
  End Function

#End Region


    ''' <summary>
    ''' The kind of record the current view shows. cmdAutoData_Click picks it from the view name,
    ''' and every field lookup, read and write uses it to choose the Contacts, Groups or Companies
    ''' descriptors and the current entity.
    ''' </summary>
    Enum enmRegion
    Contact = 0
    Group = 1
    Company = 2
    End Enum

    ''' <summary>
    ''' sSeperator1 splits a picklist entry into its key and its shown value, as in key=value.
    ''' sSeperator2 joins several checked values and splits TargetFields.
    ''' </summary>
    Public Const sSeperator1 As String = "="
    Public Const sSeperator2 As String = ";"
    Public Const sSeperator3 As String = ","

  ''' <summary>
  ''' Wrapper around the plugin object found on Load; the registration check in cmdAutoData_Click
  ''' goes through it.
  ''' </summary>
  Friend m_ACTOpt As WrapperACTOpt
  ''' <summary>
  ''' Localized texts for every message box. Stays Nothing if the resource file failed to load in
  ''' the constructor.
  ''' </summary>
  Friend m_Res As clRes
    ''' <summary>
    ''' Set on each click before the steps run. The step functions receive the region as a parameter
    ''' rather than reading this field.
    ''' </summary>
    Public lFormularMode As enmRegion

  ''' <summary>
  ''' VB script text whose {!DisplayName} placeholders finishCode fills in at click time, just
  ''' before the script runs.
  ''' </summary>
  Private m_sSource As String
  ''' <summary>
  ''' Format string whose {0} receives the script result in the description labels of the two
  ''' picklist dialogs.
  ''' </summary>
  Private m_sSourceComment As String
  ''' <summary>
  ''' Display names of the target fields, separated by ';'. The first one also supplies the value
  ''' that usePicklist pre-selects.
  ''' </summary>
  Private m_sTargetFields As String
  ''' <summary>
  ''' Format string for the closing message box; {0} receives the final output.
  ''' </summary>
  Private m_sMsgText As String
  ''' <summary>
  ''' One picklist name, or several separated by ';' among which selectPicklist lets the user
  ''' choose. An empty value skips both picklist steps.
  ''' </summary>
  Private m_sPickList As String
  Private m_bMultiple As Boolean
  Private m_bExpandable As Boolean
  Private m_bOverwriteAlways As Boolean
  Private m_bCopyToClipboard As Boolean
  Private m_bShowMsgBox As Boolean
  ''' <summary>
  ''' Kept as Integer so the designer editor can store any number; see enmPositionMode for the
  ''' meaning of 0 to 8.
  ''' </summary>
  Private m_PositionMode As Integer
    ''' <summary>
    ''' Requested dialog size. getSize raises each side to at least the form's MinimumSize.
    ''' </summary>
    Private m_AutoDataFormSize As Drawing.Size
  Private m_sTooltip As String
  Private m_bRefreshLoadedViews As Boolean
  ''' <summary>
  ''' Abort flag for one click. Each step sets it after showing its own message, and
  ''' cmdAutoData_Click clears it before each step and stops when it is True.
  ''' </summary>
  Private m_Error As Boolean

  Public Sub New()

    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

        ' If the resource file cannot be loaded, m_Res stays Nothing, and the two resource-based
        ' defaults below are skipped and left as Nothing.
        Try
            m_Res = New clRes("locStrings")
        Catch ex As Exception
            MsgBox("Fehler beim Initialisieren der Resourcen-Datei." & vbCrLf & vbCrLf & ex.Message)
        End Try

        ' Defaults are single choice, an editable list, overwriting without asking, no clipboard
        ' copy and no message box. The dialog opens below the button with left edges aligned and
        ' is 160 x 270 in size.
        m_bMultiple = False
        m_bExpandable = True
        m_bOverwriteAlways = True
        m_bCopyToClipboard = False
        m_bShowMsgBox = False
        m_PositionMode = 1
        m_AutoDataFormSize = New Drawing.Size(160, 270)
        If Not m_Res Is Nothing Then
            ' Both defaults are format strings whose {0} is filled later with String.Format.
            m_sSourceComment = m_Res.GetText(clRes.enmResText.AutoDataSourceComment, "{0}")
            m_sMsgText = m_Res.GetText(clRes.enmResText.AutoDataMsgText, "{0}")
        End If
        m_bRefreshLoadedViews = False

    'Add any initialization after the InitializeComponent() call

  End Sub

#Region "Properties for Scripting"

  ' property definitions
  <GlobalizedProperty(True), _
  LocCategory(LocCategoryAttribute.locCategories.CatAutoDataEingabe), _
  Editor(GetType(SourceSelectionEditor), GetType(UITypeEditor))> _
  Public Property Source() As String
    Get
      ' The script is stored as typed. Placeholders are resolved only at click time, so field
      ' values come from the record that is current then.
      Return m_sSource
    End Get
    Set(ByVal Value As String)
            '    'check specific values if necessary
      m_sSource = Value
    End Set
  End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataEingabe), _
    GlobalizedProperty(True)> _
    Public Property SourceComment() As String
        Get
            Return m_sSourceComment
        End Get
        Set(ByVal Value As String)
            '    'check specific values if necessary
            m_sSourceComment = Value
        End Set
    End Property

    <Editor(GetType(TargetFieldSelectionEditor), GetType(UITypeEditor)), _
    LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), _
    GlobalizedProperty(True)> _
    Public Property TargetFields() As String
        Get
            Return m_sTargetFields
        End Get
        Set(ByVal Value As String)
            '    'check specific values if necessary
            m_sTargetFields = Value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), _
    GlobalizedProperty(True)> _
  Public Property MsgText() As String
    Get
            Return m_sMsgText
    End Get
    Set(ByVal Value As String)
            '    'check specific values if necessary
            m_sMsgText = Value
    End Set
  End Property

  <Editor(GetType(PickListSelectionEditor), GetType(UITypeEditor)), _
  LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung), _
  GlobalizedProperty(True)> _
  Public Property Picklist() As String
    Get
      Return m_sPickList
    End Get
    Set(ByVal Value As String)
            '    'check specific values if necessary
            m_sPickList = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung), _
  GlobalizedProperty(True)> _
  Public Property Multiple() As Boolean
    Get
      Return m_bMultiple
    End Get
    Set(ByVal Value As Boolean)
      m_bMultiple = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung), _
  GlobalizedProperty(True)> _
  Public Property Expandable() As Boolean
    Get
      Return m_bExpandable
    End Get
    Set(ByVal Value As Boolean)
      m_bExpandable = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), _
    GlobalizedProperty(True)> _
  Public Property OverwriteAlways() As Boolean
    Get
      Return m_bOverwriteAlways
    End Get
    Set(ByVal Value As Boolean)
      m_bOverwriteAlways = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), _
    GlobalizedProperty(True)> _
  Public Property CopyToClipboard() As Boolean
    Get
      Return m_bCopyToClipboard
    End Get
    Set(ByVal Value As Boolean)
      m_bCopyToClipboard = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), _
    GlobalizedProperty(True)> _
  Public Property ShowMsgBox() As Boolean
    Get
      Return m_bShowMsgBox
    End Get
    Set(ByVal Value As Boolean)
      m_bShowMsgBox = Value
    End Set
  End Property

  <Editor(GetType(PositionModeEditor), GetType(UITypeEditor)), _
   LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
  GlobalizedProperty(True)> _
  Public Property PositionMode() As Integer
    Get
      ' Any Integer is accepted. A value of 0, or 9 and above, centers the dialog on the host
      ' window. Negative values fall into positionControl's Else branch and place the dialog below
      ' the button.
      Return m_PositionMode
    End Get
    Set(ByVal Value As Integer)
      m_PositionMode = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung)> _
Public Property FlatStyle() As FlatStyle
    Get
      ' FlatStyle, AutoDataText and TextAlign have no field of their own. They read and write the
      ' button directly, so the button holds their values.
      Return cmdAutoData.FlatStyle
    End Get
    Set(ByVal Value As FlatStyle)
      cmdAutoData.FlatStyle = Value
    End Set
  End Property

  <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
  GlobalizedProperty(True)> _
  Public Property AutoDataText() As String
    Get
      Return cmdAutoData.Text
    End Get
    Set(ByVal Value As String)
      cmdAutoData.Text = Value
    End Set
  End Property

  <GlobalizedProperty(True), _
   LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung)> _
  Public Property TextAlign() As ContentAlignment
    Get
      Return cmdAutoData.TextAlign
    End Get
    Set(ByVal Value As ContentAlignment)
      cmdAutoData.TextAlign = Value
    End Set
  End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
  GlobalizedProperty(True), Editor(GetType(AutoDataFormSizeEditor), GetType(UITypeEditor))> _
    Public Property AutoDataFormSize() As Drawing.Size
        Get
            Return m_AutoDataFormSize
        End Get
        Set(ByVal Value As System.Drawing.Size)
            m_AutoDataFormSize = Value
        End Set
  End Property

  <GlobalizedProperty(True), _
    LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung)> _
  Public Property TooltipText() As String
    Get
      Return m_sTooltip
    End Get
    Set(ByVal Value As String)
      m_sTooltip = Value
      ' Applies the text to the button at once, so a change shows without reloading the control.
      ToolTip.SetToolTip(Me.cmdAutoData, m_sTooltip)
    End Set
  End Property

  <GlobalizedProperty(True), _
     LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe)> _
  Public Property RefreshLoadedViews() As Boolean
    Get
      ' When True, displayOutput asks the host to refresh its loaded views after writing the
      ' target fields.
      Return m_bRefreshLoadedViews
    End Get
    Set(ByVal Value As Boolean)
      m_bRefreshLoadedViews = Value
    End Set
  End Property

#End Region

#Region "Methoden zum Abrufen des Steuerelementpfades"

  ''' <summary>
  ''' Runs the plugin lookup each time the control loads, which also decides whether the button is
  ''' enabled.
  ''' </summary>
  Private Sub AutoData3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    getACTApp()
  End Sub

  Private Sub getACTApp()

    m_ACTApp = Nothing

    Try
      Dim myEnumerator As System.Collections.IEnumerator

      ' Walks the host's plugin list and takes the first IPlugin whose runtime type has the given
      ' full name; the search stops there. Exceptions while walking are shown and leave m_ACTOpt
      ' unchanged.
      myEnumerator = ActApplication.Instance.PluginManager.GetEnumerator()
      If Not myEnumerator Is Nothing Then
        Do While myEnumerator.MoveNext
          If TypeOf myEnumerator.Current Is IPlugin Then
            If myEnumerator.Current.GetType.FullName.ToString() = "DalraRel.SybeVel3.Plugin.clSybeVel" Then
              getACTOpt(myEnumerator.Current)
              Exit Do
            End If
          End If
        Loop
      End If
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(ex.Message)
    End Try

        ' The button stays usable only when a plugin was found. Without one, none of the click
        ' steps would have m_ACTApp.
        If m_ACTOpt Is Nothing Then
            MsgBox(m_Res.GetText(clRes.enmResText.ACTOptNichtGefunden))
            Me.cmdAutoData.Enabled = False
        Else
            Me.cmdAutoData.Enabled = True
        End If

  End Sub

  Private Sub getACTOpt(ByVal obj As Object)

    ' Wraps the plugin and takes its application object and framework. These become the source of
    ' all field descriptors, current records and picklists here. DirectCast throws if the object
    ' is not a clSybeVel.
    m_ACTOpt = New WrapperACTOpt
    m_ACTOpt.ACTOpt = DirectCast(obj, clSybeVel)
    m_ACTApp = m_ACTOpt.ACTOpt.m_ACTApp
    m_ACTFramework = m_ACTApp.ActFramework

  End Sub

  ''' <summary>
  ''' Looks up a descriptor by internal field name in the area given by lRegion. A missing
  ''' application, an empty name or an unlisted region gives Nothing. The parameter m_ACTApp hides
  ''' the field of the same name, so the caller chooses which application is used.
  ''' </summary>
  Public Function getField(ByRef m_ACTApp As Act.UI.ActApplication, ByVal lRegion As enmRegion, ByVal sField As String) As MutableEntityFieldDescriptor

    If Not m_ACTApp Is Nothing Then
      If Not sField = "" Then
        Select Case lRegion
          Case enmRegion.Contact
            Return m_ACTApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
          Case enmRegion.Group
            Return m_ACTApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
          Case enmRegion.Company
            Return m_ACTApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
        End Select
      End If
    End If

    Return Nothing

  End Function

    ''' <summary>
    ''' Turns a display name, as written in TargetFields or in {!...} placeholders, into the
    ''' internal name that getField needs; the first descriptor with that display name wins. Fields
    ''' being Nothing, or no match, gives "", and getField then returns Nothing.
    ''' </summary>
    Public Function getFieldFullName(ByVal sField As String, ByRef Fields() As MutableEntityFieldDescriptor) As String

        If Not Fields Is Nothing Then
            For Each oField As MutableEntityFieldDescriptor In Fields
                If oField.DisplayName = sField Then
                    Return oField.Name
                End If
            Next
        End If

        Return ""
    End Function

#End Region

#Region "Eigentliche Scripting Methoden"

    ''' <summary>
    ''' Computes the dialog's top-left corner in screen coordinates from parentControl's client
    ''' area, then limits it to the primary screen's working area. Example: control at screen (100,
    ''' 200), 25 high, dialog 160 x 270, mode UntenNachRechts: PointToScreen(0, 25) gives (100,
    ''' 225), which is kept if the working area is at least 495 high.
    ''' </summary>
    Private Sub positionControl(ByRef frmChild As Form, ByRef parentControl As System.Windows.Forms.Control, ByVal Mode As enmPositionMode)

        Dim OriginPoint As Point

        If frmChild Is Nothing Then
            Exit Sub
        End If

        If parentControl Is Nothing Then
            Exit Sub
        End If

        ' UntenNachRechts and UntenNachLinks place the dialog below the control, left or right
        ' edges aligned. LinksNachUnten and LinksNachOben place it to the left, top or bottom
        ' edges aligned. ObenNachLinks and ObenNachRechts place it above, right or left edges
        ' aligned. RechtssNachOben and RechtsNachUnten place it to the right, bottom or top edges
        ' aligned. The Else branch repeats UntenNachRechts.
        Select Case Mode
            Case enmPositionMode.UntenNachRechts
                OriginPoint = parentControl.PointToScreen(New Point(0, parentControl.Height))
            Case enmPositionMode.UntenNachLinks
                OriginPoint = parentControl.PointToScreen(New Point(parentControl.Width - frmChild.Width, parentControl.Height))
            Case enmPositionMode.LinksNachUnten
                OriginPoint = parentControl.PointToScreen(New Point(-frmChild.Width, 0))
            Case enmPositionMode.LinksNachOben
                OriginPoint = parentControl.PointToScreen(New Point(-frmChild.Width, parentControl.Height - frmChild.Height))
            Case enmPositionMode.ObenNachLinks
                OriginPoint = parentControl.PointToScreen(New Point(parentControl.Width - frmChild.Width, -frmChild.Height))
            Case enmPositionMode.ObenNachRechts
                OriginPoint = parentControl.PointToScreen(New Point(0, -frmChild.Height))
            Case enmPositionMode.RechtssNachOben
                OriginPoint = parentControl.PointToScreen(New Point(parentControl.Width, parentControl.Height - frmChild.Height))
            Case enmPositionMode.RechtsNachUnten
                OriginPoint = parentControl.PointToScreen(New Point(parentControl.Width, 0))
            Case Else ' enmPositionMode.UntenNachRechts
                OriginPoint = parentControl.PointToScreen(New Point(0, parentControl.Height))
        End Select

        ' Y is limited to the range 0 to WorkingArea.Height minus the dialog height, and X
        ' likewise with widths. Only the size of the primary screen's working area is used.
        If OriginPoint.Y < 0 Then OriginPoint.Y = 0
        If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height < OriginPoint.Y Then OriginPoint.Y = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height
        If OriginPoint.X < 0 Then OriginPoint.X = 0
        If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width < OriginPoint.X Then OriginPoint.X = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width

        'Formular positionieren
        frmChild.SetDesktopLocation(OriginPoint.X, OriginPoint.Y)
    End Sub

  Private Sub cmdAutoData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoData.Click
    Dim sSourceValue As String
    Dim sPickValue As String
    Dim sTargetValue As String
    Try
      ' In demo mode the user is asked once to register. If the mode is still demo afterwards, or
      ' if the check throws, the click ends with a message.
      If m_ACTOpt.ACTOpt.m_Registration.RegistrierungsModus = Plugin.RegistrationMode.Demo Then
        m_ACTOpt.ACTOpt.m_Registration.RegistrierungEingeben()
        If m_ACTOpt.ACTOpt.m_Registration.RegistrierungsModus = Plugin.RegistrationMode.Demo Then
          MsgBox(m_Res.GetText(clRes.enmResText.DemoAbbruch))
          Exit Sub
        End If
      End If
    Catch ex As Exception
      MsgBox(m_Res.GetText(clRes.enmResText.Registrierungsfehler) & vbCrLf & vbCrLf & ex.Message)
      Exit Sub
    End Try

    'Kontext definieren
    If m_ACTApp.CurrentViewName.IndexOf("Contact") >= 0 Then
      ' The region is chosen by substring of the view name, tested in the order Contact, Group,
      ' Compan. A name containing both "Contact" and "Group" therefore counts as Contact. Any
      ' other view stops the click with a message.
      lFormularMode = enmRegion.Contact
    ElseIf m_ACTApp.CurrentViewName.IndexOf("Group") >= 0 Then
      lFormularMode = enmRegion.Group
    ElseIf m_ACTApp.CurrentViewName.IndexOf("Compan") >= 0 Then
      lFormularMode = enmRegion.Company
    Else
      MsgBox(m_Res.GetText(clRes.enmResText.FehlerFormularMode) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
      Exit Sub
    End If

    ' Each step follows one pattern: clear m_Error, call the step inside Try, then stop on an
    ' exception (shown here), on m_Error (the step has already shown its message) or, without a
    ' message, on a Nothing result.
    m_Error = False
    Try
      sSourceValue = calcSource(m_sSource, lFormularMode)
    Catch ex As Exception
      MsgBox(m_Res.GetText(clRes.enmResText.FehlerCalcSource) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
      Exit Sub
    End Try

    If m_Error = True Then Exit Sub

    If sSourceValue Is Nothing Then Exit Sub

    ' Without a picklist, the script result is written directly. With one, the result is the key
    ' whose entries the user chooses from, and the chosen text becomes the output.
    If Not m_sPickList = "" Then
      '    Picklist auswählen-wenn Multiple True, dann Haken setzen bei den Vorgabe-Werten
      m_Error = False
      Try
        sPickValue = selectPicklist(m_sPickList, sSourceValue)
      Catch ex As Exception
        MsgBox(m_Res.GetText(clRes.enmResText.FehlerSelectPicklist) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
        Exit Sub
      End Try

      If m_Error = True Then Exit Sub

      If sPickValue Is Nothing Then Exit Sub

      m_Error = False
      Try
        sTargetValue = usePicklist(sPickValue, sSourceValue, m_sTargetFields, m_bExpandable, m_bMultiple, lFormularMode)
      Catch ex As Exception
        MsgBox(m_Res.GetText(clRes.enmResText.FehlerUsePicklist) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
        Exit Sub
      End Try

      If m_Error = True Then Exit Sub

      If sTargetValue Is Nothing Then Exit Sub
    Else
      sTargetValue = sSourceValue
    End If

    m_Error = False
    Try
      displayOutput(sTargetValue, lFormularMode, m_sTargetFields, m_bOverwriteAlways, m_bCopyToClipboard, m_bShowMsgBox)
    Catch ex As Exception
      MsgBox(m_Res.GetText(clRes.enmResText.FehlerDisplayOutput) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
      Exit Sub
    End Try

    If m_Error = True Then Exit Sub

        'Focus wiederherstellen
        Me.Focus()

  End Sub

  ''' <summary>
  ''' Fills the placeholders through finishCode, then runs the script in VBEngine with the
  ''' application and an AutoDataScript for this control and region, and returns the engine's result
  ''' as is. An empty Source or a script error shows a message, sets m_Error and returns Nothing,
  ''' because the function then ends without a Return.
  ''' </summary>
  Public Function calcSource(ByVal sSource As String, ByVal lFormularMode As enmRegion) As String

    If sSource = "" Then
      MsgBox(m_Res.GetText(clRes.enmResText.QuelleEinstellen) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
      m_Error = True
    Else
      Dim sCurrentValue As String = ""
      ' CODE ... mit VB.NET-Auswertung ...
      Dim sCode As String = finishCode(sSource, lFormularMode)
      Dim oScript As New AutoDataScript(m_ACTApp, Me, m_Res, lFormularMode, False)
      Dim oVBEngine As New VBEngine
      Dim sResult As String

      sResult = oVBEngine.Run(sCode, m_ACTApp, oScript)
      If oVBEngine.HasAnError Then
        MsgBox(oVBEngine.ErrorMessage)
        m_Error = True
      Else
        sCurrentValue = sResult
        Return sCurrentValue
      End If
    End If

  End Function

  ''' <summary>
  ''' Returns Nothing for a Nothing script. Example: Return "{!Product} in {!City}" with Product =
  ''' Widget and City = Berlin: the first pass finds "{!" at 8 and "}" at 17, reads the name
  ''' "Product", and restarts at 14, just after "Widget". The second pass then yields Return "Widget
  ''' in Berlin".
  ''' </summary>
  Private Function finishCode(ByVal sCode As String, ByVal lFormularMode As enmRegion) As String
    Dim sBuffer, sOpener, sCloser As String
    Dim iPos1, iPos2 As Integer
    Dim iOpenerLnth, iCloserLnth As Integer

    'Feldnames müssen im Skript in der Form {!<Feld>} übergeben werden
    '--> Feldnamen durch Werte ersetzen

    If Not (sCode Is Nothing) Then
      sBuffer = sCode
      sOpener = "{!"
      sCloser = "}"
      iOpenerLnth = sOpener.Length
      iCloserLnth = sCloser.Length

      Do While 1
        iPos1 = sBuffer.IndexOf(sOpener, iPos1)
        If iPos1 = -1 Then Exit Do
        ' The closer is searched from the opener onward, so the first "}" after "{!" ends the
        ' field name.
        iPos2 = sBuffer.IndexOf(sCloser, iPos1)

        Dim sLeft As String = sBuffer.Substring(0, iPos1)
        Dim sRight As String
        Dim sField As String = sBuffer.Substring(iPos1 + iOpenerLnth, iPos2 - (iPos1 + iOpenerLnth))

        ' Each pass replaces the leftmost "{!...}" with the current record's value and then
        ' searches on after the inserted value. The loop ends once no "{!" follows. The value is
        ' formatted in en-US and has its quotes escaped. Placeholders name a field by its display
        ' name, not its internal name.
        sRight = sBuffer.Substring(iPos2 + iCloserLnth, sBuffer.Length - (iPos2 + iCloserLnth))

        'Wenn hier ein Skript ausgewertet wird, dann soll der Wert des Feldes mit Culture EnUS zurück gegeben werden (4.10.2007)
        sBuffer = sLeft & escapeScriptValue(getFieldValue(sField, lFormularMode, True)) & sRight
        ' Restarting the search after the inserted text means a value that itself contains "{!" is
        ' not expanded a second time.
        iPos1 = sBuffer.Length - sRight.Length

      Loop

      Return sBuffer
    End If

  End Function

  ''' <summary>
  ''' Every quote is doubled so that a field value placed inside a VB string literal in the script
  ''' cannot end that literal early. Example: He said "hi" becomes He said ""hi"". VB also treats
  ''' the typographic quotes U+201C and U+201D and the full-width quote U+FF02 as string
  ''' delimiters, and a doubled one reads as a plain quote, so each of them closes the literal, is
  ''' added as ChrW of its code and opens the literal again. Nothing is returned unchanged.
  ''' </summary>
  Private Function escapeScriptValue(ByVal sValue As String) As String
    If sValue Is Nothing Then Return sValue
    Dim s As New System.Text.StringBuilder(sValue.Length)
    For Each c As Char In sValue
      If c = ChrW(&H201C) OrElse c = ChrW(&H201D) OrElse c = ChrW(&HFF02) Then
        ' Example: the value a, then U+201C, then b, becomes a" &
        ' Global.Microsoft.VisualBasic.ChrW(8220) & "b, which produces the same three characters
        ' inside the surrounding literal.
        s.Append(""" & Global.Microsoft.VisualBasic.ChrW(" & AscW(c) & ") & """)
      Else
        s.Append(c)
        If c = """"c Then s.Append(c)
      End If
    Next
    Return s.ToString()
  End Function

  ''' <summary>
  ''' Resolves a placeholder's display name to a descriptor of the current region, reads its value
  ''' from the current record and turns it into text through convertFieldValue. An unknown field
  ''' shows a message and returns Nothing without setting m_Error. finishCode then goes on, and the
  ''' &amp; concatenation there drops the placeholder.
  ''' </summary>
  Private Function getFieldValue(ByVal sField As String, ByVal lFormularMode As enmRegion, ByVal bCultureEnUS As Boolean) As String

    Dim Fields() As MutableEntityFieldDescriptor

    Select Case lFormularMode
      Case enmRegion.Contact
        Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors
      Case enmRegion.Group
        Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors
      Case enmRegion.Company
        Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors
    End Select

    Dim oField As MutableEntityFieldDescriptor = getField(m_ACTApp, lFormularMode, getFieldFullName(sField, Fields))
    If oField Is Nothing Then
      MsgBox(m_Res.GetText(clRes.enmResText.FehlerGetField, sField) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
      Exit Function
    End If

    Dim oCurrentItem As MutableEntity

    ' The entity is the one the host shows now, so values come from the record on screen at click
    ' time.
    Select Case lFormularMode
      Case enmRegion.Contact
        oCurrentItem = m_ACTApp.ApplicationState.CurrentContact
      Case enmRegion.Group
        oCurrentItem = m_ACTApp.ApplicationState.CurrentGroup
      Case enmRegion.Company
        oCurrentItem = m_ACTApp.ApplicationState.CurrentCompany
    End Select

    'Hier ist der "Wert" das Ergebnis (Basisdatentyp (Date, Integer, String, ...))
    Dim oValue As Object = oField.GetValue(oCurrentItem)
    'Zur Übergabe an VB.NET-Skript als String konvertieren
    Dim sValue As String = convertFieldValue(oField, oValue, bCultureEnUS)

    Return sValue

  End Function

  ''' <summary>
  ''' Formats a field value as text according to the field's type. Integer8 goes through CInt,
  ''' Number64 and Currency through CDec, and every other type through CStr. With bCultureEnUS,
  ''' numbers use en-US, so 1234.5 becomes "1234.5". The date and time branches call
  ''' ToShortDateString, ToShortTimeString or ToString without a provider, so they follow the
  ''' thread's current culture.
  ''' </summary>
  Private Function convertFieldValue(ByVal Field As MutableEntityFieldDescriptor, ByVal Value As Object, ByVal bCultureEnUS As Boolean) As String
    Dim lValueInteger As Integer
    Dim dValueDecimal As Decimal
    Dim dtValueDatetime As Date
    Dim bValueBoolean As Boolean
    Dim sValueString As String

    Dim sValue As String = ""

    Dim CultureProvider As Globalization.CultureInfo

    'Wenn bCultureEnUS = True, dann Zahlen und Datumswerte unabhängig von der 
    'tatsächlich eingestellten Culture formatieren mit us-Culture
    If bCultureEnUS Then
      CultureProvider = New System.Globalization.CultureInfo("en-us")
    Else
      CultureProvider = System.Globalization.CultureInfo.CurrentCulture
    End If

    Select Case Field.ACTFieldType
      Case FieldDataType.Integer8
        '
        ' Ganze Zahlen (Integer)
        '
        lValueInteger = CInt(Value)
        sValue = lValueInteger.ToString(CultureProvider.NumberFormat)

      Case FieldDataType.Number64
        dValueDecimal = CDec(Value)
        sValue = dValueDecimal.ToString(CultureProvider.NumberFormat)

      Case FieldDataType.Currency
        '
        ' Zahlen (Decimal)
        '
        dValueDecimal = CDec(Value)
        sValue = dValueDecimal.ToString(CultureProvider.NumberFormat)

      Case FieldDataType.Boolean
        '
        ' Wahr/Falsch (Boolean)
        bValueBoolean = CBool(Value)
        ' Boolean.ToString ignores the provider and yields "True" or "False".
        sValue = bValueBoolean.ToString(CultureProvider.NumberFormat)

      Case FieldDataType.Date
        '
        ' Datum (Date)
        dtValueDatetime = CDate(Value)
        sValue = dtValueDatetime.ToShortDateString()

      Case FieldDataType.DateTime
        dtValueDatetime = CDate(Value)
        sValue = dtValueDatetime.ToString()

      Case FieldDataType.Time
        '
        ' Uhrzeit (Date)
        dtValueDatetime = CDate(Value)
        sValue = dtValueDatetime.ToShortTimeString()

      Case FieldDataType.TimeStamp
        dtValueDatetime = CDate(Value)
        sValue = dtValueDatetime.ToString()

      Case FieldDataType.UnicodeString
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.Picklist
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.String
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.EmailAddress
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.FaxNumber
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.PhoneNumber
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.HyperLink
        sValueString = CStr(Value)
        sValue = sValueString

      Case FieldDataType.MultiLineString
        sValueString = CStr(Value)
        sValue = sValueString

      Case Else
        sValueString = CStr(Value)
        sValue = sValueString
    End Select

    Return sValue

  End Function

  ''' <summary>
  ''' Converts the text back to the field's type by implicit VB conversion, which parses with the
  ''' current culture, and stores it on the entity. Example: "12" becomes 12 for Integer8, while
  ''' "abc" throws. Any conversion or write failure is shown with the value and the field's display
  ''' name and then swallowed, so displayOutput goes on with its next field.
  ''' </summary>
  Private Sub setFieldValue(ByRef Field As MutableEntityFieldDescriptor, ByRef Entity As MutableEntity, ByVal sValue As String)

    Try
      Select Case Field.ACTFieldType
        Case FieldDataType.Integer8
          '
          ' Ganze Zahlen (Integer)
          '
          Dim lValueInteger As Integer = sValue
          Field.SetValue(Entity, lValueInteger)

        Case FieldDataType.Number64
          Dim dValueDecimal As Decimal = sValue
          Field.SetValue(Entity, dValueDecimal)

        Case FieldDataType.Currency
          '
          ' Zahlen (Decimal)
          '
          Dim dValueDecimal As Decimal = sValue
          Field.SetValue(Entity, dValueDecimal)

        Case FieldDataType.Boolean
          '
          ' Wahr/Falsch (Boolean)
          '
          Dim bValueBoolean As Boolean = sValue
          Field.SetValue(Entity, bValueBoolean)

        Case FieldDataType.Date
          '
          ' Datum (Date)
          '
          Dim dtValueDatetime As Date
          dtValueDatetime = sValue
          Field.SetValue(Entity, dtValueDatetime)

        Case FieldDataType.DateTime
          '
          ' Datum und Uhrzeit (Date)
          Dim dtValueDatetime As Date
          dtValueDatetime = sValue
          Field.SetValue(Entity, dtValueDatetime)

        Case FieldDataType.Time
          '
          ' Uhrzeit (Date)
          Dim dtValueDatetime As Date
          dtValueDatetime = sValue
          Field.SetValue(Entity, dtValueDatetime)

        Case FieldDataType.TimeStamp
          '
          ' Datum und Uhrzeit (Date)
          Dim dtValueDatetime As Date
          dtValueDatetime = sValue
          Field.SetValue(Entity, dtValueDatetime)

        Case FieldDataType.UnicodeString

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.Picklist

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.String

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.EmailAddress

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.FaxNumber

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.PhoneNumber

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.HyperLink

          Field.SetValue(Entity, CStr(sValue))

        Case FieldDataType.MultiLineString

          Field.SetValue(Entity, CStr(sValue))

        Case Else

          Field.SetValue(Entity, CStr(sValue))

          Exit Sub
      End Select

    Catch ex As Exception
      MsgBox(m_Res.GetText(clRes.enmResText.FehlerSetValue, sValue, Field.DisplayName) & vbCrLf & vbCrLf & ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Picks one picklist name from the ';'-separated list. Nothing or "" shows a message and sets
  ''' m_Error. A single name such as "Cities" is returned at once without a dialog, while
  ''' "Cities;Streets" opens ChosePickListForm with both names. A trailing ';' adds an empty second
  ''' name and so also opens the dialog. Cancel, any other result or a non-string selection sets
  ''' m_Error and returns Nothing.
  ''' </summary>
  Public Function selectPicklist(ByVal sPicklists As String, ByVal sSearchTerm As String) As String
    'Picklist auswählen
    If sPicklists Is Nothing Then
      MsgBox(m_Res.GetText(clRes.enmResText.PicklistEinstellen) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
      m_Error = True
    ElseIf sPicklists = "" Then
      MsgBox(m_Res.GetText(clRes.enmResText.PicklistEinstellen) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
      m_Error = True
    Else
      Dim oPicklists() As String = sPicklists.Split(CChar(";"))

      If oPicklists.Length = 1 Then
        Return oPicklists(0)
      Else

        If oPicklists.Length > 1 Then
          '"Select Picklist Form"
          Dim frmSelectPicklist As New ChosePickListForm
          'NEU: Liste leeren .... 
          frmSelectPicklist.Liste.Items.Clear()
          frmSelectPicklist.Liste.Items.AddRange(DirectCast(oPicklists, System.Array))

          'Ausgangstext ausgeben, falls vorhanden
          If Not (m_sSourceComment Is Nothing) Then
            If Not m_sSourceComment = "" Then
              frmSelectPicklist.lblDescription.Text = "Bitte wählen Sie die Dropdown-Liste für " & String.Format(m_sSourceComment, sSearchTerm)
            End If
            End If
            ' getSize raises the configured size to at least the form's MinimumSize in each
            ' direction.
            frmSelectPicklist.Size = getSize(m_AutoDataFormSize, frmSelectPicklist.MinimumSize)

            ' A value of 0, or 9 and above, centers the dialog on the host. Any other value,
            ' negative ones included, is placed by positionControl.
            If m_PositionMode = enmPositionMode.CenterParent Or m_PositionMode >= 9 Then
                frmSelectPicklist.StartPosition = FormStartPosition.CenterParent
            Else
                frmSelectPicklist.StartPosition = FormStartPosition.Manual
                positionControl(frmSelectPicklist, Me, m_PositionMode)
            End If

            ' The host window owns the form while it is shown. The Finally block releases and
            ' disposes it on every exit, including the Return inside the Select.
            m_ACTApp.AddOwnedForm(frmSelectPicklist)
            Try

            Select Case frmSelectPicklist.ShowDialog(m_ACTApp)
                Case System.Windows.Forms.DialogResult.OK
                    If frmSelectPicklist.Liste.SelectedItem.GetType.FullName.ToString() = "System.String" Then
                        Return CStr(frmSelectPicklist.Liste.SelectedItem)
                    Else
                        m_Error = True
                    End If
                Case System.Windows.Forms.DialogResult.Cancel
                    m_Error = True
                Case Else
                    m_Error = True
            End Select
            Finally
                m_ACTApp.RemoveOwnedForm(frmSelectPicklist)
                frmSelectPicklist.Dispose()
            End Try
        End If

      End If
    End If

  End Function

    ''' <summary>
    ''' Shows AutoData3Form with those entries of one string picklist that start with the search
    ''' term followed by '=', each shown without that prefix. Example: search term "Berlin" and
    ''' entries "Berlin=Mitte", "Berlin=Pankow", "Hamburg=Altona" list Mitte and Pankow, and
    ''' iCounter becomes 2. A missing or non-string picklist shows a message and sets m_Error.
    ''' </summary>
    Public Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String, ByVal sTargetFields As String, ByVal bExpandable As Boolean, ByVal bMultiple As Boolean, ByVal lFormularMode As enmRegion) As String

        Dim SELECTED_VALUES As String
        Dim iPicklist As Integer

        Dim oPicklist As PickList = m_ACTApp.ActFramework.PickLists.GetPickList(sPicklist)

        If oPicklist Is Nothing Then
            MsgBox(m_Res.GetText(clRes.enmResText.FehlerGetPicklist, sPicklist) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
            m_Error = True
        Else
            If Not oPicklist.Type = PickListType.String Then
                MsgBox(m_Res.GetText(clRes.enmResText.PicklistFalscherTyp) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                m_Error = True
            Else

                Dim frmUsePicklist As New AutoData3Form
                'ACTApp ÜBERGEBEN !!!!!!
                frmUsePicklist.m_ACTApp = m_ACTApp
                frmUsePicklist.m_res = m_Res
                frmUsePicklist.sSuchWort = sSearchTerm
                frmUsePicklist.sPickList = sPicklist

                If Not m_sSourceComment Is Nothing Then
                    If Not m_sSourceComment = "" Then
                        frmUsePicklist.lblQuelle.Text = String.Format(m_sSourceComment, sSearchTerm)
                    End If
                End If
                frmUsePicklist.lvListe.Columns(0).Text = sPicklist
                frmUsePicklist.lvListe.Items.Clear()
                'Sortieren
                frmUsePicklist.lvListe.Sorting = System.Windows.Forms.SortOrder.Ascending
                ' Counts the matching entries; with exactly one, the dialog can be skipped below.
                Dim iCounter As Integer = 0
                For Each oPickList2 As PickListItem In oPicklist.Items
                    ' Appending '=' to the term keeps "Berlin=..." but excludes "Berliner=...".
                    ' The shown text starts after the first '=' in the entry.
                    If (oPickList2.Value.ToString().StartsWith(sSearchTerm & sSeperator1)) Then
                        frmUsePicklist.lvListe.Items.Add(oPickList2.Value.ToString().Substring(oPickList2.Value.ToString().IndexOf(sSeperator1) + sSeperator1.Length))
                        iCounter = iCounter + 1
                    End If
                Next

                'Haken anzeigen ?
                If bMultiple Then
                    frmUsePicklist.lvListe.CheckBoxes = True
                Else
                    'Haken nicht anzeigen
                    frmUsePicklist.lvListe.CheckBoxes = False
                End If

                'Ausgangswerte von den Feldern lesen und in der Liste anhaken
                'Aus dem Zielfeld (1. Feld) auslesen
                If (Not sTargetFields Is Nothing) AndAlso Not sTargetFields = "" Then
                    ' Pre-selection reads the first target field of the current record. In single
                    ' mode, the first item whose text equals the whole value is selected. In
                    ' multiple mode the value is split at ';' and each item equal to one part is
                    ' checked, so "Mitte;Pankow" checks both. An unknown field only shows a
                    ' message, and the dialog still opens.
                    Dim aFields As String() = sTargetFields.Split(CChar(";"))
                    If Not aFields Is Nothing Then
                        Dim sField As String = aFields(0)
                        If Not sField = "" Then
                            Dim Fields() As MutableEntityFieldDescriptor

                            Select Case lFormularMode
                                Case enmRegion.Contact
                                    Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors
                                Case enmRegion.Group
                                    Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors
                                Case enmRegion.Company
                                    Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors
                            End Select

                            Dim oField As MutableEntityFieldDescriptor = getField(m_ACTApp, lFormularMode, getFieldFullName(sField, Fields))
                            If oField Is Nothing Then
                                MsgBox(m_Res.GetText(clRes.enmResText.FehlerGetField, sField))
                            Else
                                Dim oCurrentItem As MutableEntity
                                Select Case lFormularMode
                                    Case enmRegion.Contact
                                        oCurrentItem = m_ACTApp.ApplicationState.CurrentContact
                                    Case enmRegion.Group
                                        oCurrentItem = m_ACTApp.ApplicationState.CurrentGroup
                                    Case enmRegion.Company
                                        oCurrentItem = m_ACTApp.ApplicationState.CurrentCompany
                                End Select

                                Dim sValue As String = CStr(oField.GetValue(oCurrentItem))
                                If Not sValue = "" Then

                                    If Not bMultiple Then
                                        For iPicklist = 0 To frmUsePicklist.lvListe.Items.Count - 1
                                            If frmUsePicklist.lvListe.Items(iPicklist).Text = sValue Then
                                                frmUsePicklist.lvListe.Items(iPicklist).Selected = True
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Dim aTargetValues As String() = sValue.Split(CChar(";"))
                                        If Not aTargetValues Is Nothing Then
                                            Dim x As Integer
                                            For iPicklist = 0 To frmUsePicklist.lvListe.Items.Count - 1
                                                For x = 0 To aTargetValues.Length - 1
                                                    If frmUsePicklist.lvListe.Items(iPicklist).Text = aTargetValues(x) Then
                                                        frmUsePicklist.lvListe.Items(iPicklist).Checked = True
                                                        Exit For
                                                    End If
                                                Next
                                            Next
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If

                ' With exactly one match, no free entry and single choice, that entry is returned
                ' without showing the dialog; Items(0) is that entry.
                If iCounter = 1 And Not bExpandable And Not bMultiple Then
                    'Nur ein Wert ist vorhanden --> nichts anzeigen, sondern gleich direkt übernehmen
                    Return frmUsePicklist.lvListe.Items(0).Text
                Else
                    If bExpandable Then
                        frmUsePicklist.PanelEdit.Visible = True
                    Else
                        frmUsePicklist.PanelEdit.Visible = False
                    End If

                    frmUsePicklist.FormBorderStyle = FormBorderStyle.None

                    frmUsePicklist.Size = getSize(m_AutoDataFormSize, frmUsePicklist.MinimumSize)
                    ' The single column is sized from the dialog width, so it follows the size set
                    ' just above.
                    frmUsePicklist.lvListe.Columns(0).Width = frmUsePicklist.Width - 4 - 20

                    If m_PositionMode = enmPositionMode.CenterParent Or m_PositionMode >= 9 Then
                        frmUsePicklist.StartPosition = FormStartPosition.CenterParent
                    Else
                        frmUsePicklist.StartPosition = FormStartPosition.Manual
                        positionControl(frmUsePicklist, Me, m_PositionMode)
                    End If

                    m_ACTApp.AddOwnedForm(frmUsePicklist)
                    Try
                    Select Case frmUsePicklist.ShowDialog(m_ACTApp)
                        Case System.Windows.Forms.DialogResult.OK
                            ' Single mode returns the text of the first selected item. OK with
                            ' nothing selected sets m_Error.
                            If Not bMultiple Then
                                If frmUsePicklist.lvListe.SelectedItems.Count Then
                                    'Sonst: Eigentlich Fehler .... (!)
                                    Return frmUsePicklist.lvListe.SelectedItems(0).Text
                                Else
                                    m_Error = True
                                End If
                            Else
                                'Multiple
                                SELECTED_VALUES = ""
                                ' Multiple mode joins the checked items in list order with ';' and
                                ' drops the final separator: checking Mitte and Pankow gives
                                ' "Mitte;Pankow;" and then "Mitte;Pankow". OK with nothing checked
                                ' returns "", which the caller still writes because it tests only
                                ' for Nothing.
                                For iPicklist = 0 To frmUsePicklist.lvListe.Items.Count - 1
                                    If frmUsePicklist.lvListe.Items(iPicklist).Checked Then
                                        SELECTED_VALUES = SELECTED_VALUES & frmUsePicklist.lvListe.Items(iPicklist).Text & sSeperator2
                                    End If
                                Next
                                If SELECTED_VALUES.Length > 0 Then
                                    SELECTED_VALUES = SELECTED_VALUES.Substring(0, SELECTED_VALUES.Length - 1)
                                End If
                                Return SELECTED_VALUES
                            End If
                        Case System.Windows.Forms.DialogResult.Cancel
                            m_Error = True
                        Case Else
                            m_Error = True
                    End Select
                    Finally
                        ' As in selectPicklist, the dialog is released and disposed on every exit
                        ' from the Try.
                        m_ACTApp.RemoveOwnedForm(frmUsePicklist)
                        frmUsePicklist.Dispose()
                    End Try

                End If

            End If

        End If

    End Function

  ''' <summary>
  ''' Writes sOutput into every target field of the current record, then optionally copies it to the
  ''' clipboard and shows it. Field names in sTargetFields are display names separated by ';', and
  ''' each unknown one shows a message and is skipped. The Integer result is never assigned, so it
  ''' is always 0.
  ''' </summary>
  Public Function displayOutput(ByVal sOutput As String, ByVal lFormularMode As enmRegion, ByVal sTargetFields As String, ByVal bOverwriteAlways As Boolean, ByVal bCopyToClipboard As Boolean, ByVal bShowMsgBox As Boolean) As Integer
    'Ausgabe vornehmen
    Dim Fields() As MutableEntityFieldDescriptor

    Select Case lFormularMode
      Case enmRegion.Contact
        Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors
      Case enmRegion.Group
        Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors
      Case enmRegion.Company
        Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors
    End Select

    'Aus der Tabelle anzuzeigenden Wert auslesen und evtl. in Pick-Liste auswählen lassen
    If Not (sTargetFields Is Nothing) AndAlso Not sTargetFields = "" Then
      Dim aFields As String() = sTargetFields.Split(CChar(sSeperator2))
      If Not aFields Is Nothing Then
        Dim sField As String
        Dim oField As MutableEntityFieldDescriptor
        Dim sCurrentValue As String
        For Each sField In aFields
          oField = getField(m_ACTApp, lFormularMode, getFieldFullName(sField, Fields))
          If oField Is Nothing Then
            MsgBox(m_Res.GetText(clRes.enmResText.FehlerGetField, sField))
          Else

            Dim oCurrentItem As MutableEntity
            Select Case lFormularMode
              Case enmRegion.Contact
                oCurrentItem = m_ACTApp.ApplicationState.CurrentContact
              Case enmRegion.Group
                oCurrentItem = m_ACTApp.ApplicationState.CurrentGroup
              Case enmRegion.Company
                oCurrentItem = m_ACTApp.ApplicationState.CurrentCompany
            End Select

            ' Without OverwriteAlways, a filled field changes only if the user answers Yes. A
            ' field that already holds exactly sOutput is left alone without asking, and an empty
            ' field is written directly. Example: a field holding "Mitte" with output "Pankow"
            ' prompts the user, while one holding "Pankow" is skipped.
            If Not bOverwriteAlways Then
              'Prüfen, ob Feld leer ist
              sCurrentValue = CStr(oField.GetValue(oCurrentItem))
              If Not sCurrentValue = "" Then
                'Wenn nicht leer, dann fragen, ob überschrieben werden soll

                If Not sCurrentValue = sOutput Then
                  Select Case MsgBox(m_Res.GetText(clRes.enmResText.FehlerFeldLeer, sField, sCurrentValue, sOutput), MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                      'Value in Field setzen
                      setFieldValue(oField, oCurrentItem, sOutput)
                      ' After a phone field is written, VerifyPhoneNumbers brings its raw digits
                      ' into line with the formatted number.
                      If oField.ACTFieldType = FieldDataType.PhoneNumber Then
                        VerifyPhoneNumbers(oCurrentItem, oField)
                      End If
                    Case MsgBoxResult.No
                  End Select
                End If
              Else
                'Value in Field setzen
                setFieldValue(oField, oCurrentItem, sOutput)
                If oField.ACTFieldType = FieldDataType.PhoneNumber Then
                  VerifyPhoneNumbers(oCurrentItem, oField)
                End If
              End If
            Else
              'Value in Field setzen
              setFieldValue(oField, oCurrentItem, sOutput)
              If oField.ACTFieldType = FieldDataType.PhoneNumber Then
                VerifyPhoneNumbers(oCurrentItem, oField)
              End If
            End If
          End If
        Next

        ' The refresh runs once after all fields are processed, and only when target fields were
        ' given.
        If m_bRefreshLoadedViews Then
          m_ACTApp.RefreshLoadedViews()
        End If
      Else
        MsgBox(m_Res.GetText(clRes.enmResText.TargetEinstellen))
      End If
    End If

    'In Zwischenablage kopieren
    If bCopyToClipboard = True Then
      ' The True argument keeps the text on the clipboard after the application exits. Clipboard
      ' failures are ignored, so the message box step still runs.
      Try
        System.Windows.Forms.Clipboard.SetDataObject(sOutput, True)
      Catch ex As Exception
      End Try
    End If

    If bShowMsgBox Then
      If Not m_sMsgText Is Nothing Then
        ' m_sMsgText is a format string whose {0} receives the output.
        MsgBox(String.Format(m_sMsgText, sOutput))
      End If
    End If


  End Function

  ''' <summary>
  ''' Looks up the phone descriptor under the field's internal name and reads its PhoneNumber
  ''' object. When its RawNumber differs from the digits of its FormattedNumber, it stores those
  ''' digits as RawNumber, writes the object back and calls Update on the entity. Example: formatted
  ''' "+49 (30) 1234-56" gives "4930123456"; if RawNumber already equals that, nothing is written.
  ''' </summary>
  Private Sub VerifyPhoneNumbers(ByVal oItem As MutableEntity, ByVal oField As MutableEntityFieldDescriptor)

    Dim oPhoneField As Phones.PhoneNumberFieldDescriptor = m_ACTFramework.PhoneManager.GetPhoneNumberFieldDescriptor(oField.Name)
    Dim PhoneNumberObject As Phones.PhoneNumber = DirectCast(oPhoneField.GetValue(oItem), Phones.PhoneNumber)

    If Not PhoneNumberObject Is Nothing AndAlso String.Compare(PhoneNumberObject.RawNumber, FilterPhoneNumbers(PhoneNumberObject.FormattedNumber)) <> 0 Then
      PhoneNumberObject.RawNumber = FilterPhoneNumbers(PhoneNumberObject.FormattedNumber)
      oPhoneField.SetValue(oItem, PhoneNumberObject)
      oItem.Update()
    End If

  End Sub

  ''' <summary>
  ''' Keeps only the ASCII digits 0 to 9, in order. Nothing, or a string without digits, gives "".
  ''' </summary>
  Private Function FilterPhoneNumbers(ByVal sNumbers As String) As String
    Dim s As New System.Text.StringBuilder(), i As Integer

    If sNumbers Is Nothing Then
      Return ""
    End If

    For i = 0 To sNumbers.Length - 1

      If (sNumbers.Chars(i) >= "0"c And sNumbers.Chars(i) <= "9"c) Then
        s.Append(sNumbers.Chars(i))
      End If

    Next

    Return s.ToString
  End Function


  ''' <summary>
  ''' Each side is the larger of the requested and the minimum size: a request of 160 x 270 with a
  ''' minimum of 200 x 150 gives 200 x 270.
  ''' </summary>
  Public Function getSize(ByVal newSize As Size, ByVal minSize As Size) As Size
    getSize = New Size(max(newSize.Width, minSize.Width), max(newSize.Height, minSize.Height))
  End Function

  ''' <summary>
  ''' Returns the largest of value and all further arguments, or value when there are none. The
  ''' function name serves as the running maximum, so max(160, 200) starts at 160 and ends at 200.
  ''' </summary>
  Public Function max(ByVal value As Integer, ByVal ParamArray arg() As Integer) As Integer
    max = value
    If arg IsNot Nothing Then
      Dim i As Integer, iMax As Integer
      For i = 0 To arg.Length - 1
        iMax = arg(i)
        If iMax > max Then max = iMax
      Next i
    End If
  End Function

#End Region

End Class
