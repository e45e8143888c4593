Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.ComponentModel
Imports DalraRel.SybeVel5.Plugin

<System.ComponentModel.Designer(GetType(AutoDataDesigner))> _
<Act.Shared.ComponentModel.LayoutToolboxItemFriendlyName()> _
<Act.Shared.ComponentModel.Tabable(True)> _
<Act.Shared.ComponentModel.CustomControl(True)> _
Partial Public Class AutoData3
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.ICustomTypeDescriptor
    Implements DalraRel.SybeVel5.Plugin.IAutoData

#Region "Eigenschaft Sichtbarkeit Formular ACT"
    ''' <summary>
    ''' Holds the region that getFormularMode finds on load; cmdAutoData_Click later overwrites it
    ''' from the current view name. It is rgUnbekannt when no known detail view is found among the
    ''' parents.
    ''' </summary>
    Friend ReadOnly Property ActRegion() As DalraRel.SybeVel5.Plugin.ActGlobal.ActRegion
        Get
            Return m_oActRegion
        End Get
    End Property
#End Region

#Region "IAutoData Implementation"
    ''' <summary>
    ''' Gives IAutoData consumers the inner command button. This is the same cmdAutoData whose Click
    ''' runs the whole fill pipeline and whose Enabled state getACTApp sets.
    ''' </summary>
    ReadOnly Property Button() As System.Windows.Forms.Button Implements DalraRel.SybeVel5.Plugin.IAutoData.Button
        Get
            Return Me.cmdAutoData
        End Get
    End Property
    ''' <summary>
    ''' The IAutoData name is the control's own Name, so two instances on one form can be told apart
    ''' only if their designer names differ.
    ''' </summary>
    ReadOnly Property AutoDataName() As String Implements DalraRel.SybeVel5.Plugin.IAutoData.AutoDataName
        Get
            Return Me.Name
        End Get
    End Property
    ''' <summary>
    ''' Passing True as noCustomTypeDesc makes TypeDescriptor read the type's own metadata instead
    ''' of calling back into this ICustomTypeDescriptor implementation, which would recurse into
    ''' this same method. Every passthrough below uses the flag for the same reason.
    ''' </summary>
    Public Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function
    Public Overridable Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Public Overridable Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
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
    Public Overridable Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function
    Public Overridable Overloads Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    Public Overridable Overloads Function GetEvents(ByVal attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function
    ''' <summary>
    ''' Builds the property grid list once and caches it in globalizedProps. Each property reflected
    ''' from the control is passed through filterProperties, and the survivors are wrapped in
    ''' GlobalizedPropertyDescriptor. Later calls return the cached collection unchanged.
    ''' </summary>
    Public Overridable Overloads Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pds As PropertyDescriptorCollection

        Try
            ' Both overloads share this cache, so whichever overload runs first decides its
            ' contents; attributes passed to a later call are not applied.
            If globalizedProps Is Nothing Then
                pds = TypeDescriptor.GetProperties(Me, True)
                globalizedProps = New PropertyDescriptorCollection(Nothing)
                For Each pd As PropertyDescriptor In pds
                    If filterProperties(pd) Then globalizedProps.Add(New GlobalizedPropertyDescriptor(pd))
                Next pd
            End If
        Catch ex As Exception
            ' After the message, globalizedProps is returned as it stands. It can still be Nothing
            ' if the failure came before the collection was created.
            MsgBox("Fehler in AutoData3.GetProperties()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return globalizedProps
    End Function
    Public Overridable Overloads Function GetProperties(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
        Dim pds As PropertyDescriptorCollection

        Try
            If globalizedProps Is Nothing Then
                ' Here the attribute filter does apply, but only when this call is the first to
                ' fill the shared cache.
                pds = TypeDescriptor.GetProperties(Me, attributes, True)
                globalizedProps = New PropertyDescriptorCollection(Nothing)
                For Each pd As PropertyDescriptor In pds
                    If filterProperties(pd) Then globalizedProps.Add(New GlobalizedPropertyDescriptor(pd))
                Next pd
            End If
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.GetProperties()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return globalizedProps
    End Function
    ''' <summary>
    ''' Every descriptor, including the wrapped ones, is resolved against this control, so property
    ''' reads and writes in the grid land on this instance.
    ''' </summary>
    Public Overridable Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
    ''' <summary>
    ''' Decides which inherited UserControl properties the property grid hides. Each listed name
    ''' returns False and is left out of globalizedProps; any other name returns True.
    ''' </summary>
    Public Function filterProperties(ByVal oProp As PropertyDescriptor) As Boolean
        Try
            ' Adding a name to this list only affects instances whose cache has not been filled
            ' yet, because GetProperties never rebuilds the cache.
            Select Case oProp.Name
                Case "Anchor"
                    Return False
                Case "AutoScroll"
                    Return False
                Case "AutoScrollMargin"
                    Return False
                Case "AutoScrollMinSize"
                    Return False
                Case "Dock"
                    Return False
                Case "DockPadding"
                    Return False
                Case "AllowDrop"
                    Return False
                Case "ContextMenu"
                    Return False
                Case "Enabled"
                    Return False
                Case "ImeMode"
                    Return False
                Case "BackgroundImage"
                    Return False
                Case "Modifiers"
                    Return False
                Case "CausesValidation"
                    Return False
                Case "DataBindings"
                    Return False
                Case "AccessibleDescription"
                    Return False
                Case "AccessibleName"
                    Return False
                Case "AccessibleRole"
                    Return False
                Case Else
                    Return True
            End Select
        Catch ex As Exception
            ' If oProp is Nothing, the Name access throws. After the message the function ends
            ' without a Return and yields False, so that entry is skipped.
            MsgBox("Fehler in AutoData3.filterProperties()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function
#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' Source holds the script text that calcSource runs after its {!FieldName} placeholders are
    ''' replaced by field values of the current record. The script result becomes the search term
    ''' for the picklist step or, when no picklist is set, the final output.
    ''' </summary>
    <GlobalizedProperty(True), LocCategory(LocCategoryAttribute.locCategories.CatAutoDataEingabe), System.ComponentModel.Editor(GetType(SourceSelectionEditor), GetType(UITypeEditor))> _
    Public Property Source() As String
        Get
            Return m_sSource
        End Get
        Set(ByVal value As String)
            m_sSource = value
        End Set
    End Property

    ''' <summary>
    ''' SourceComment is a String.Format pattern whose {0} is the calculated source. It is used for
    ''' the picklist chooser's description and for the label above the value list; for example
    ''' "Values for {0}" with source "DE" shows "Values for DE".
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataEingabe), GlobalizedProperty(True)> _
    Public Property SourceComment() As String
        Get
            Return m_sSourceComment
        End Get
        Set(ByVal value As String)
            m_sSourceComment = value
        End Set
    End Property

    ''' <summary>
    ''' TargetFields is a semicolon-separated list of field display names. displayOutput writes the
    ''' output to each name that resolves, while usePicklist reads only the first name to preselect
    ''' the current value.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), System.ComponentModel.Editor(GetType(TargetFieldSelectionEditor), GetType(UITypeEditor)), GlobalizedProperty(True)> _
    Public Property TargetFields() As String
        Get
            Return m_sTargetFields
        End Get
        Set(ByVal value As String)
            m_sTargetFields = value
        End Set
    End Property

    ''' <summary>
    ''' MsgText is a String.Format pattern shown after the output is written when ShowMsgBox is
    ''' True, with {0} replaced by the output. A Nothing value suppresses the box.
    ''' </summary>
    <GlobalizedProperty(True), LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe)> _
    Public Property MsgText() As String
        Get
            Return m_sMsgText
        End Get
        Set(ByVal value As String)
            m_sMsgText = value
        End Set
    End Property

    ''' <summary>
    ''' Picklist is a semicolon-separated list of picklist names. An empty value skips both picklist
    ''' steps and sends the script result straight to the targets; one name is used directly;
    ''' several names make the user choose.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(PickListSelectionEditor), GetType(UITypeEditor)), GlobalizedProperty(True), LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung)> _
    Public Property Picklist() As String
        Get
            Return m_sPickList
        End Get
        Set(ByVal value As String)
            m_sPickList = value
        End Set
    End Property

    ''' <summary>
    ''' Multiple switches the value list to check boxes. The result is then the checked entries
    ''' joined with ";", the same separator used to split a stored target value for preselection.
    ''' </summary>
    <GlobalizedProperty(True), LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung)> _
    Public Property Multiple() As Boolean
        Get
            Return m_bMultiple
        End Get
        Set(ByVal value As Boolean)
            m_bMultiple = value
        End Set
    End Property

    ''' <summary>
    ''' Expandable makes the value form show its edit panel. When True it also forces the form to
    ''' open even if only one entry matches.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung), GlobalizedProperty(True)> _
    Public Property Expandable() As Boolean
        Get
            Return m_bExpandable
        End Get
        Set(ByVal value As Boolean)
            m_bExpandable = value
        End Set
    End Property

    ''' <summary>
    ''' When False, displayOutput asks before replacing a non-empty target value that differs from
    ''' the output; when True it writes without asking.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), GlobalizedProperty(True)> _
    Public Property OverwriteAlways() As Boolean
        Get
            Return m_bOverwriteAlways
        End Get
        Set(ByVal value As Boolean)
            m_bOverwriteAlways = value
        End Set
    End Property

    ''' <summary>
    ''' CopyToClipboard puts the final output on the clipboard after the targets are handled, even
    ''' when no target field is set.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), GlobalizedProperty(True)> _
    Public Property CopyToClipboard() As Boolean
        Get
            Return m_bCopyToClipboard
        End Get
        Set(ByVal value As Boolean)
            m_bCopyToClipboard = value
        End Set
    End Property

    ''' <summary>
    ''' ShowMsgBox only has an effect together with a MsgText that is not Nothing.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), GlobalizedProperty(True)> _
    Public Property ShowMsgBox() As Boolean
        Get
            Return m_bShowMsgBox
        End Get
        Set(ByVal value As Boolean)
            m_bShowMsgBox = value
        End Set
    End Property

    ''' <summary>
    ''' PositionMode is read by selectPicklist and usePicklist. A value of 0, or 9 and above,
    ''' centers the dialog on its parent. Any other value goes to positionControl as an
    ''' enmPositionMode, where a value without its own Case falls back to below-and-right.
    ''' </summary>
    <GlobalizedProperty(True), LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), System.ComponentModel.Editor(GetType(PositionModeEditor), GetType(UITypeEditor))> _
    Public Property PositionMode() As Integer
        Get
            Return m_PositionMode
        End Get
        Set(ByVal value As Integer)
            m_PositionMode = value
        End Set
    End Property

    ''' <summary>
    ''' FlatStyle, AutoDataText and TextAlign have no backing field of their own; they read and
    ''' write the inner button, so their values live on cmdAutoData.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung)> _
    Public Property FlatStyle() As System.Windows.Forms.FlatStyle
        Get
            Return cmdAutoData.FlatStyle
        End Get
        Set(ByVal value As System.Windows.Forms.FlatStyle)
            cmdAutoData.FlatStyle = value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), GlobalizedProperty(True)> _
    Public Property AutoDataText() As String
        Get
            Return cmdAutoData.Text
        End Get
        Set(ByVal value As String)
            cmdAutoData.Text = value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), GlobalizedProperty(True)> _
    Public Property TextAlign() As System.Drawing.ContentAlignment
        Get
            Return cmdAutoData.TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            cmdAutoData.TextAlign = value
        End Set
    End Property

    ''' <summary>
    ''' AutoDataFormSize is the requested size of both dialogs. getSize raises each dimension to the
    ''' form's MinimumSize, so a zero size yields exactly the minimum size.
    ''' </summary>
    <GlobalizedProperty(True), System.ComponentModel.Editor(GetType(AutoDataFormSizeEditor), GetType(UITypeEditor)), LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung)> _
    Public Property AutoDataFormSize() As System.Drawing.Size
        Get
            Return m_AutoDataFormSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            m_AutoDataFormSize = value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), GlobalizedProperty(True)> _
    Public Property TooltipText() As String
        Get
            Return m_sTooltip
        End Get
        Set(ByVal value As String)
            m_sTooltip = value
            ' The setter applies the tooltip to the button immediately, so the stored text and the
            ' displayed tooltip stay in step whenever the property is assigned.
            ToolTip.SetToolTip(cmdAutoData, m_sTooltip)
        End Set
    End Property

    ''' <summary>
    ''' displayOutput reads this flag straight from the field after each written target, so with
    ''' several targets the view refresh runs once per written field.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), GlobalizedProperty(True)> _
    Public Property RefreshLoadedViews() As Boolean
        Get
            Return m_bRefreshLoadedViews
        End Get
        Set(ByVal value As Boolean)
            m_bRefreshLoadedViews = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Resolves the region from the parent chain first, then connects to the plugin manager. The
    ''' click handler relies on m_ACTOpt and m_ACTApp being set here.
    ''' </summary>
    Private Sub AutoData3_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            getFormularMode()
            getACTApp()
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.AutoData3_Load()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks up from the direct parent and stops at the first ancestor whose runtime type name
    ''' matches one of four detail views, so the nearest match wins. If the chain ends without a
    ''' match, or there is no parent yet, the region becomes rgUnbekannt.
    ''' </summary>
    Private Sub getFormularMode()
        'ermitteln, ob sich das AutoData3 im Formular Kontakt, Unternehmen, Verkaufschance oder Firma befindet
        Dim sTyp As String
        Dim oControl As System.Windows.Forms.Control

        oControl = Me.Parent

        Do Until oControl Is Nothing
            ' TypeName gives the short class name without its namespace, so any class bearing one
            ' of these names counts, wherever it is defined.
            sTyp = TypeName(oControl)
            If sTyp = "ContactDetailView" Then
                m_oActRegion = ActGlobal.ActRegion.rgKontakt
                Exit Sub

            ElseIf sTyp = "GroupDetailView" Then
                m_oActRegion = ActGlobal.ActRegion.rgFirma
                Exit Sub

            ElseIf sTyp = "CompanyDetailView" Then
                m_oActRegion = ActGlobal.ActRegion.rgUnternehmen
                Exit Sub

            ElseIf sTyp = "OpportunityDetailView" Then
                m_oActRegion = ActGlobal.ActRegion.rgVerkaufschance
                Exit Sub
            End If
            oControl = oControl.Parent
        Loop

        m_oActRegion = ActGlobal.ActRegion.rgUnbekannt
    End Sub


#Region "ACT-Optimum"
    ''' <summary>
    ''' Finds the first loaded plugin of type SybeVel5Manager in the host's plugin manager and
    ''' passes it to getACTOpt, which fills m_ACTOpt, m_ACTApp and m_ACTFramework. The button ends
    ''' up enabled only if m_ACTOpt is set.
    ''' </summary>
    Private Sub getACTApp()
        'Sub liest m_ACTApp und m_ACTOpt.ACTOpt aus
        Try
            ' Only m_ACTApp is reset here; m_ACTOpt keeps any value it already had from an earlier
            ' call.
            m_ACTApp = Nothing

            Try
                Dim piFoundEnum As System.Collections.IEnumerator = Act.UI.ActApplication.Instance.PluginManager.GetEnumerator()
                If Not piFoundEnum Is Nothing Then
                    While (piFoundEnum.MoveNext())
                        ' Enumeration stops at the first matching plugin, so only that one is
                        ' used.
                        If (TypeOf piFoundEnum.Current Is SybeVel5Manager) Then
                            getACTOpt(piFoundEnum.Current)
                            Exit While
                        End If
                    End While
                End If
            Catch ex As Exception
                ' A failing enumeration is reported with its short message only, and control then
                ' falls through to the m_ACTOpt check below.
                MessageBox.Show(ex.Message)
            End Try

            ' Without the manager the button is disabled, which keeps cmdAutoData_Click from
            ' running against a missing m_ACTOpt.
            If m_ACTOpt Is Nothing Then
                MsgBox(m_Res.GetText(clRes.enmResText.ACTOptNichtGefunden))
                cmdAutoData.Enabled = False
            Else
                cmdAutoData.Enabled = True
            End If

        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.getACTApp()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the found plugin object in a new WrapperACTOpt and registers this control with it
    ''' outside the designer. It then takes the application and that application's framework.
    ''' m_ACTFramework is read from m_ACTApp, so the last two steps must stay in this order.
    ''' </summary>
    Private Sub getACTOpt(ByVal obj As Object)
        'Feld m_ACTOpt.ACTOpt füllen
        'und in m_ACTApp die passende ACT zuordnen

        Try
            m_ACTOpt = New WrapperACTOpt
            m_ACTOpt.ACTOpt = obj

            'def. in m_ACTOpt.ACTOpt
            If Not Me.DesignMode Then
                ' Skipped in design mode, so only controls running outside the designer are
                ' registered with the plugin.
                m_ACTOpt.ACTOpt.addAutoDataControl(Me)
            End If
            m_ACTApp = m_ACTOpt.ACTOpt.ACTApp
            m_ACTFramework = m_ACTApp.ActFramework

        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.getACTOpt()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Funktionen"
    ''' <summary>
    ''' Returns the field descriptor for an internal field name in the given region. It returns
    ''' Nothing when the application is missing, the name is empty, or the region is not one of the
    ''' four handled. Inside this method the parameter named m_ACTApp hides the field of the same
    ''' name; every caller passes the field itself.
    ''' </summary>
    Friend Function getField(ByRef m_ACTApp As Act.UI.ActApplication, ByVal lRegion As ActGlobal.ActRegion, ByVal sField As String) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Try
            If Not m_ACTApp Is Nothing Then
                If Not String.IsNullOrEmpty(sField) Then
                    Select Case lRegion
                        Case ActGlobal.ActRegion.rgKontakt
                            Return m_ACTApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.rgFirma
                            Return m_ACTApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.rgUnternehmen
                            Return m_ACTApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.rgVerkaufschance
                            Return m_ACTApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptor(sField, True)
                    End Select
                End If
            End If
        Catch ex As Exception
            ' After an exception the function ends without a Return and yields Nothing, which
            ' callers treat like an unknown field.
            MsgBox("Fehler in AutoData3.getField()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Translates a display name, as typed in TargetFields or in a {!...} placeholder, into the
    ''' internal Name of the first descriptor whose DisplayName equals it exactly. A Nothing array
    ''' or no match gives an empty string, which getField then turns into Nothing.
    ''' </summary>
    Friend Function getFieldFullName(ByVal sField As String, ByRef Fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor) As String
        'ermittelt aus einem bestimmten Feld seinen vollständigen Namen (inkl Pflegeformat)
        Try
            If Not Fields Is Nothing Then
                For Each oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In Fields
                    If oField.DisplayName = sField Then
                        Return oField.Name
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox("Fehler in AutoData3.getFieldFullName()" & vbCrLf & vbCrLf & ex.ToString)
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Computes a screen position for frmChild next to parentControl according to Mode, clamps it
    ''' so the form stays inside the primary screen's working area, and moves the form there. The
    ''' callers set StartPosition to Manual first, because a centered start position would move the
    ''' form again when it is shown.
    ''' </summary>
    Private Sub positionControl(ByRef frmChild As Form, ByRef parentControl As System.Windows.Forms.Control, ByVal Mode As enmPositionMode)
        'positioniert den Fensterursprung des Form frmChild nach
        'den Vorgaben im Feld Mode
        Dim pt As Point
        Try
            'Abbruchbedingungen
            If frmChild Is Nothing Then Exit Sub
            If parentControl Is Nothing Then Exit Sub

            'Position ermitteln
            Select Case Mode
                Case enmPositionMode.UntenNachRechts
                    ' Each case picks a point relative to the parent control's client area and
                    ' converts it to screen coordinates. With a 100×30 control and a 200×150 form,
                    ' below-right uses (0, 30), so the form's top-left touches the control's
                    ' bottom-left.
                    pt = parentControl.PointToScreen(New Point(0, parentControl.Height))
                Case enmPositionMode.UntenNachLinks
                    ' Below-left uses (100 − 200, 30) = (−100, 30), so the form's right edge lines
                    ' up with the control's right edge.
                    pt = parentControl.PointToScreen(New Point(parentControl.Width - frmChild.Width, parentControl.Height))
                Case enmPositionMode.LinksNachUnten
                    ' Left-downward puts the form's right edge at the control's left edge with the
                    ' tops aligned; left-upward aligns the bottoms instead.
                    pt = parentControl.PointToScreen(New Point(0 - frmChild.Width, 0))
                Case enmPositionMode.LinksNachOben
                    pt = parentControl.PointToScreen(New Point(0 - frmChild.Width, parentControl.Height - frmChild.Height))
                Case enmPositionMode.ObenNachLinks
                    ' The above cases subtract the form height, so the form's bottom touches the
                    ' control's top.
                    pt = parentControl.PointToScreen(New Point(parentControl.Width - frmChild.Width, 0 - frmChild.Height))
                Case enmPositionMode.ObenNachRechts
                    pt = parentControl.PointToScreen(New Point(0, 0 - frmChild.Height))
                Case enmPositionMode.RechtssNachOben
                    ' The right cases start at the control's right edge; upward aligns the
                    ' bottoms, downward aligns the tops.
                    pt = parentControl.PointToScreen(New Point(parentControl.Width, parentControl.Height - frmChild.Height))
                Case enmPositionMode.RechtsNachUnten
                    pt = parentControl.PointToScreen(New Point(parentControl.Width, 0))
                Case Else
                    ' Unknown modes fall back to the same position as below-right.
                    pt = parentControl.PointToScreen(New Point(0, parentControl.Height))
            End Select

            'gefundene Koordinaten so verbiegen, daß das Form nicht über den Bildschirm ragt
            If 0 > pt.Y Then pt.Y = 0
            ' Clamping example: with a working area 1040 high and a form 150 high, a computed Y of
            ' 1000 becomes 890. The limits are 0 and the working area's size, without its offset,
            ' and only the primary screen is considered.
            If Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height < pt.Y Then pt.Y = Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height
            If 0 > pt.X Then pt.X = 0
            If Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width < pt.X Then pt.X = Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width

            'positionieren
            frmChild.SetDesktopLocation(pt.X, pt.Y)

        Catch ex As Exception
            ' frmChild and parentControl are ByRef but never reassigned, so the callers' variables
            ' are not changed.
            MsgBox("Fehler in AutoData3.positionControl()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Click Event cmdAutoData"
    ''' <summary>
    ''' Runs the full pipeline on each click: registration check, region from the current view,
    ''' script evaluation, optional picklist choice and value selection, then output to the target
    ''' fields, clipboard and message box. Each stage reports its own problem and signals a stop
    ''' through m_Error or a Nothing result, which is checked right after the call.
    ''' </summary>
    Private Sub cmdAutoData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAutoData.Click
        Dim sSource As String
        Dim sPicklistItem As String
        Dim sOutput As String

        Try
            'Registrieren
            Try
                ' In demo mode the user is asked to register first. The click is cancelled only if
                ' the mode is still demo afterwards.
                If m_ACTOpt.ACTOpt.Registration.RegistrierungsModus = RegistrationMode.Demo Then
                    m_ACTOpt.ACTOpt.Registration.RegistrierungEingeben()
                    If m_ACTOpt.ACTOpt.Registration.RegistrierungsModus = RegistrationMode.Demo Then
                        'Anmeldung nicht erfolgt
                        MsgBox(m_Res.GetText(clRes.enmResText.DemoAbbruch))
                        Exit Sub
                    End If
                End If
            Catch ex As System.Exception
                ' Any exception here, including one raised because m_ACTOpt is not set, shows the
                ' registration error text and stops the click.
                MsgBox(m_Res.GetText(clRes.enmResText.Registrierungsfehler) & vbCrLf & vbCrLf & ex.Message)
                Exit Sub
            End Try

            ' The region set on load is replaced by one derived from the host's current view name.
            ' The names are checked in this order, so a name containing both "Contact" and "Group"
            ' counts as contact. "Compan" and "Opportunit" match both the singular and the plural
            ' forms.
            If m_ACTApp.CurrentViewName.IndexOf("Contact") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.rgKontakt
            ElseIf m_ACTApp.CurrentViewName.IndexOf("Group") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.rgFirma
            ElseIf m_ACTApp.CurrentViewName.IndexOf("Compan") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.rgUnternehmen
            ElseIf m_ACTApp.CurrentViewName.IndexOf("Opportunit") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.rgVerkaufschance
            Else
                MsgBox(m_Res.GetText(clRes.enmResText.FehlerFormularMode) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                Exit Sub
            End If

            ' m_Error is reset before every stage because each callee here only ever sets it to
            ' True. A leftover True from an earlier stage or click would otherwise abort the next
            ' stage.
            m_Error = False
            Try
                sSource = calcSource(m_sSource, m_oActRegion)
            Catch ex As System.Exception
                MsgBox(m_Res.GetText(clRes.enmResText.FehlerCalcSource) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
                Exit Sub
            End Try

            ' A stage can fail in either of two ways: by setting m_Error and returning Nothing,
            ' or, on some paths, by only returning Nothing. Both checks are therefore needed.
            If m_Error Then Exit Sub
            If sSource Is Nothing Then Exit Sub

            'Picklist auswählen
            If Not String.IsNullOrEmpty(m_sPickList) Then
                m_Error = False
                Try
                    ' When a picklist setting exists, the script result becomes the search term
                    ' that selects the matching entries of the chosen picklist.
                    sPicklistItem = selectPicklist(m_sPickList, sSource)
                Catch ex As System.Exception
                    MsgBox(m_Res.GetText(clRes.enmResText.FehlerSelectPicklist) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
                    Exit Sub
                End Try

                If m_Error Then Exit Sub
                If sPicklistItem Is Nothing Then Exit Sub

                'Picklist abarbeiten
                m_Error = False
                Try
                    sOutput = usePicklist(sPicklistItem, sSource, m_sTargetFields, m_bExpandable, m_bMultiple, m_oActRegion)
                Catch ex As System.Exception
                    MsgBox(m_Res.GetText(clRes.enmResText.FehlerUsePicklist) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
                    Exit Sub
                End Try

                If m_Error Then Exit Sub
                ' An empty string is not Nothing, so an empty result from a multiple-choice list
                ' goes on to displayOutput and is written to the targets.
                If sOutput Is Nothing Then Exit Sub
            Else
                ' Without a picklist, the script result itself is the output.
                sOutput = sSource
            End If

#Region "Ausgabeziel formatieren"
            m_Error = False
            Try
                ' displayOutput's returned number is not used; only m_Error and exceptions decide
                ' whether the click stops.
                displayOutput(sOutput, m_oActRegion, m_sTargetFields, m_bOverwriteAlways, m_bCopyToClipboard, m_bShowMsgBox)
            Catch ex As System.Exception
                MsgBox(m_Res.GetText(clRes.enmResText.FehlerDisplayOutput) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen) & vbCrLf & vbCrLf & ex.Message)
                Exit Sub
            End Try
            If m_Error Then Exit Sub
#End Region

            ' Focus returns to this control only after a completed run; every early exit skips
            ' this step.
            Me.Focus()

        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.cmdAutoData_Click()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region

#Region "Auflösung Script"
    ''' <summary>
    ''' Evaluates the Source script. finishCode first replaces the placeholders, then a VBEngine
    ''' runs the code with an AutoDataScript object built for this control and region, and the
    ''' engine's output string is the result. Any failure shows a message, sets m_Error and returns
    ''' Nothing. The parameters named like fields hide those fields here; the caller passes the
    ''' fields' current values.
    ''' </summary>
    Friend Function calcSource(ByVal sSource As String, ByVal m_oActRegion As ActGlobal.ActRegion) As String
        'wertet das Script-Feld aus wenn keine Picklist dahinter hängt

        Dim sCalced As String

        Try
            If String.IsNullOrEmpty(sSource) Then
                MsgBox(m_Res.GetText(clRes.enmResText.QuelleEinstellen) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                m_Error = True
                Return Nothing
            End If

            Dim sSub As String = String.Empty
            Dim sCode As String
            Dim oScript As AutoDataScript
            Dim oVBEngine As VBEngine
            Dim sOutput As String

#Region "Script vervollständigen"
            sCode = finishCode(sSource, m_oActRegion)
#End Region

            ' finishCode returns Nothing only after showing its own error message, so no second
            ' message is shown here.
            If sCode Is Nothing Then
                m_Error = True
                Return Nothing
            End If

            oScript = New AutoDataScript(m_ACTApp, Me, m_Res, m_oActRegion, False)
            oVBEngine = New VBEngine
            sOutput = oVBEngine.Run(sCode, m_ACTApp, oScript)
            ' Engine errors are shown with the engine's own message text, and the output is
            ' discarded.
            If oVBEngine.HasAnError = True Then
                MsgBox(oVBEngine.ErrorMessage)
                m_Error = True
                Return Nothing
            Else
                sSub = sOutput
            End If

            'Rückgabe
            sCalced = sSub

            Return sCalced

        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.calcSource()" & vbCrLf & vbCrLf & ex.ToString)
            m_Error = True
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces each {!FieldName} in the script with the current record's value of that field,
    ''' formatted in en-US culture so numbers use a period. Example: in "x = {!Name}" the method
    ''' finds "{!" at 4 and "}" at 10, extracts "Name", and with the value Smith yields "x = Smith".
    ''' </summary>
    Private Function finishCode(ByVal sCode As String, ByVal m_oActRegion As ActGlobal.ActRegion) As String
        'finishing des Quell-Codes
        'Ersatz von {!FeldName} durch Feldwert (im amerikanischen Zahlenformat, punkt statt komma)

        Dim iPosA As Integer
        Dim iPosZ As Integer
        Dim sSub As String
        Const cA As String = "{!"
        Const cZ As String = "}"
        Dim sLeft As String
        Dim sField As String
        Dim sRight As String
        Dim sReplaceString As String
        Dim iStart As Integer = 0

        Try
            'Quellcode prüfen
            If sCode Is Nothing Then Return String.Empty

            ' sSub is rebuilt after each replacement, and the positions found below always refer
            ' to the current rebuilt string.
            sSub = sCode

            'solange {!..} ersetzen
            Do
                ' Scanning resumes at iStart, just past the inserted value, so braces or "{!"
                ' inside a field value are never read as new placeholders. In the example, iStart
                ' becomes 4 + 5 = 9.
                iPosA = sSub.IndexOf(cA, iStart)
                If iPosA = -1 Then Exit Do
                ' The closing brace is searched from the opening position. If none follows, the
                ' Substring calls throw and the catch returns Nothing, which calcSource treats as
                ' a failure.
                iPosZ = sSub.IndexOf(cZ, iPosA)
                sLeft = sSub.Substring(0, iPosA)
                sField = sSub.Substring(iPosA + cA.Length, iPosZ - (iPosA + cA.Length))
                sRight = sSub.Substring(iPosZ + cZ.Length, sSub.Length - (iPosZ + cZ.Length))
                ' True requests en-US formatting. When the result is Nothing, which getFieldValue
                ' returns after its own message, the placeholder is replaced by nothing.
                sReplaceString = getFieldValue(sField, m_oActRegion, True)
                ' Escapes the value for use inside a VB string literal in the script. ASCII quotes
                ' are doubled. The two typographic quotes and the fullwidth quote, which VB also
                ' accepts as quote characters, are replaced by code that closes the literal,
                ' concatenates ChrW of the character and reopens the literal. Example: He said
                ' "hi" becomes He said ""hi"".
                If sReplaceString IsNot Nothing Then sReplaceString = sReplaceString.Replace("""", """""").Replace(ChrW(&H201C).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&H201C) & """) _
                    .Replace(ChrW(&H201D).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&H201D) & """).Replace(ChrW(&HFF02).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&HFF02) & """)
                sSub = sLeft & sReplaceString & sRight
                ' Len of Nothing is 0, so after an unresolved field the scan continues at the
                ' former placeholder position.
                iStart = iPosA + Len(sReplaceString)
            Loop

            'Rückgabe
            Return sSub

        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.finishCode()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resolves a display name in the region, reads the field's value from the host's current
    ''' record of that region, and converts it to text through convertFieldValue. It returns Nothing
    ''' for an unhandled region and, after a message naming the field, for an unknown field name.
    ''' </summary>
    Private Function getFieldValue(ByVal sField As String, ByVal m_oActRegion As ActGlobal.ActRegion, ByVal bCultureEnUS As Boolean) As String
        Try
            Dim oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            Dim FieldDescriptors() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            Dim oDaten As Act.Framework.MutableEntities.MutableEntity
            Dim dValue As Object
            Dim sValue As String

            Select Case m_oActRegion
                Case ActGlobal.ActRegion.rgKontakt
                    FieldDescriptors = m_ACTFramework.Contacts.GetContactFieldDescriptors
                Case ActGlobal.ActRegion.rgFirma
                    FieldDescriptors = m_ACTFramework.Groups.GetGroupFieldDescriptors
                Case ActGlobal.ActRegion.rgUnternehmen
                    FieldDescriptors = m_ACTFramework.Companies.GetCompanyFieldDescriptors
                Case ActGlobal.ActRegion.rgVerkaufschance
                    FieldDescriptors = m_ACTFramework.Opportunities.GetMutableEntityFieldDescriptors
                Case Else
                    Return Nothing
            End Select

            ' The full descriptor list is fetched only to map the display name to the internal
            ' name; getField then looks that name up again.
            oField = getField(m_ACTApp, m_oActRegion, getFieldFullName(sField, FieldDescriptors))
            If oField Is Nothing Then
                MsgBox(m_Res.GetText(clRes.enmResText.FeldNameExistiertNicht, sField) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                Return Nothing
            End If

            Select Case m_oActRegion
                Case ActGlobal.ActRegion.rgKontakt
                    oDaten = m_ACTApp.ApplicationState.CurrentContact
                Case ActGlobal.ActRegion.rgFirma
                    oDaten = m_ACTApp.ApplicationState.CurrentGroup
                Case ActGlobal.ActRegion.rgUnternehmen
                    oDaten = m_ACTApp.ApplicationState.CurrentCompany
                Case ActGlobal.ActRegion.rgVerkaufschance
                    oDaten = m_ACTApp.ApplicationState.CurrentOpportunity
                Case Else
                    Return Nothing
            End Select

            ' The record read is the host's current contact, group, company or opportunity at the
            ' time of the click, not a record bound to this control.
            dValue = oField.GetValue(oDaten)
            sValue = convertFieldValue(oField, dValue, bCultureEnUS)
            Return sValue

        Catch ex As Exception
            MsgBox("Fehler in AutoData3.getFieldValue()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns a raw field value into text according to the field type. Integer, currency, float and
    ''' boolean values use the en-US number format when bCultureEnUS is True and the current
    ''' culture's otherwise. Dates and times always use the current culture, and every other type is
    ''' simply cast to String.
    ''' </summary>
    Private Function convertFieldValue(ByVal Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor, ByVal Value As Object, ByVal bCultureEnUS As Boolean) As String
        Dim oCI As System.Globalization.CultureInfo

        Try
            If bCultureEnUS Then
                oCI = New System.Globalization.CultureInfo("en-us")
            Else
                oCI = System.Globalization.CultureInfo.CurrentCulture
            End If

            Dim sResult As String = String.Empty

            Select Case Field.ACTFieldType
                Case Act.Framework.Database.FieldDataType.Integer8
                    Dim i As Integer
                    ' A Nothing value casts to 0 here and in the two decimal cases, so an empty
                    ' numeric field yields "0".
                    i = CType(Value, Integer)
                    ' Example: the Currency value 1234.5 becomes "1234.5" with en-US and "1234,5"
                    ' under a culture that uses a decimal comma.
                    sResult = i.ToString(oCI.NumberFormat)

                Case Act.Framework.Database.FieldDataType.Currency
                    Dim c As Decimal
                    c = CType(Value, Decimal)
                    sResult = c.ToString(oCI.NumberFormat)

                Case Act.Framework.Database.FieldDataType.Float
                    Dim f As Decimal
                    f = CType(Value, Decimal)
                    sResult = f.ToString(oCI.NumberFormat)

                Case Act.Framework.Database.FieldDataType.Boolean
                    Dim b As Boolean
                    b = CType(Value, Boolean)
                    ' The boolean conversion ignores the format provider and gives True or False.
                    sResult = b.ToString(oCI.NumberFormat)

                Case Act.Framework.Database.FieldDataType.Date
                    Dim dt As Date
                    dt = CType(Value, Date)
                    ' Date, DateTime4, Time and DateTime ignore oCI and follow the current
                    ' culture, so bCultureEnUS has no effect on them.
                    sResult = dt.ToShortDateString

                Case Act.Framework.Database.FieldDataType.DateTime4
                    Dim dt As Date
                    dt = CType(Value, Date)
                    sResult = dt.ToString

                Case Act.Framework.Database.FieldDataType.Time
                    Dim t As Date
                    t = CType(Value, Date)
                    sResult = t.ToShortTimeString

                Case Act.Framework.Database.FieldDataType.DateTime
                    Dim t As Date
                    t = CType(Value, Date)
                    sResult = t.ToString

                Case Act.Framework.Database.FieldDataType.String
                    ' For the string-like types a Nothing value stays Nothing, and finishCode then
                    ' inserts nothing for it.
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Memo
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Url
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Picklist
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.PickListMultiple
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Image
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Formatted
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Long
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.Blob
                    sResult = CType(Value, String)

                Case Act.Framework.Database.FieldDataType.RowId
                    sResult = CType(Value, String)

                Case Else
                    sResult = CType(Value, String)

            End Select

            Return sResult
        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.convertFieldValue()" & vbCrLf & vbCrLf & ex.ToString)
            ' On failure the result is an empty string, not Nothing, so the placeholder is
            ' replaced by nothing without going through the field-not-found message.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Writes a text value into a field. The text is converted to the type the field stores with
    ''' VB's CType rules and set on the entity; the entity is then saved unless it is new, and
    ''' matching controls on the current view are refreshed. Text that does not fit the field type
    ''' makes the conversion throw, which is reported below.
    ''' </summary>
    Private Sub setFieldValue(ByRef Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor, ByRef Entity As Act.Framework.MutableEntities.MutableEntity, ByVal sValue As String)
        Try
            Select Case Field.ACTFieldType
                Case Act.Framework.Database.FieldDataType.Integer8
                    Dim i As Integer
                    i = CType(sValue, Integer)
                    Field.SetValue(Entity, i)

                Case Act.Framework.Database.FieldDataType.Currency
                    Dim c As Decimal
                    c = CType(sValue, Decimal)
                    Field.SetValue(Entity, c)

                Case Act.Framework.Database.FieldDataType.Float
                    Dim f As Decimal
                    f = CType(sValue, Decimal)
                    Field.SetValue(Entity, f)

                Case Act.Framework.Database.FieldDataType.Boolean
                    Dim b As Boolean
                    b = CType(sValue, Boolean)
                    Field.SetValue(Entity, b)

                Case Act.Framework.Database.FieldDataType.Date
                    Dim dt As Date
                    dt = CType(sValue, Date)
                    Field.SetValue(Entity, dt)

                Case Act.Framework.Database.FieldDataType.DateTime4
                    Dim dt As Date
                    dt = CType(sValue, Date)
                    Field.SetValue(Entity, dt)

                Case Act.Framework.Database.FieldDataType.Time
                    Dim t As Date
                    t = CType(sValue, Date)
                    Field.SetValue(Entity, t)

                Case Act.Framework.Database.FieldDataType.DateTime
                    Dim dt As Date
                    dt = CType(sValue, Date)
                    Field.SetValue(Entity, dt)

                Case Act.Framework.Database.FieldDataType.String
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Memo
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Url
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Picklist
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.PickListMultiple
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Image
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Formatted
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Long
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.Blob
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Act.Framework.Database.FieldDataType.RowId
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

                Case Else
                    Dim s As String
                    s = CType(sValue, String)
                    Field.SetValue(Entity, s)

            End Select

        Catch ex As System.Exception
            ' The message is shown, but the method goes on, so Update and the refresh below still
            ' run with the field unchanged.
            MsgBox(m_Res.GetText(clRes.enmResText.FehlerSetFieldValue, sValue, Field.DisplayName) & vbCrLf & vbCrLf & ex.Message)
        End Try

        ' New entities are not saved here; only refreshControls runs for them.
        If Entity.IsNew Then
            refreshControls(CType(m_ACTApp.CurrentView, Form), Field.DisplayName)
        Else
            Try
                ' A failed save is reported with the same text as a failed conversion.
                Entity.Update()
            Catch ex As System.Exception
                MsgBox(m_Res.GetText(clRes.enmResText.FehlerSetFieldValue, sValue, Field.DisplayName) & vbCrLf & vbCrLf & ex.Message)
            End Try
            refreshControls(CType(m_ACTApp.CurrentView, Form), Field.DisplayName)
        End If
    End Sub

    ''' <summary>
    ''' Recursively searches the control tree for controls that have a GetValue method and a
    ''' PropertyDescriptor property holding a DBFieldDescriptor whose DisplayName matches
    ''' ColumnDisplayName, ignoring case. For each match, GetValue is invoked, then the control
    ''' flashes light green for 300 ms before its previous BackColor is restored.
    ''' </summary>
    Public Sub refreshControls(ByVal oControl As System.Windows.Forms.Control, ByVal ColumnDisplayName As String)
        Try
            Dim oMethod As System.Reflection.MethodInfo
            Dim oProperty As System.Reflection.PropertyInfo
            Dim oDesriptor As Act.Framework.ComponentModel.DBFieldDescriptor
            Dim bColor As System.Drawing.Color

            For i As Integer = 0 To oControl.Controls.Count - 1
                ' The members are found by reflection on the runtime type, including non-public
                ' members, so any control type that has them takes part.
                oMethod = oControl.Controls(i).GetType.GetMethod("GetValue", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.CreateInstance)
                If Not oMethod Is Nothing Then
                    oProperty = oControl.Controls(i).GetType.GetProperty("PropertyDescriptor", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                    If Not oProperty Is Nothing Then
                        oDesriptor = TryCast(oProperty.GetValue(oControl.Controls(i), Nothing), Act.Framework.ComponentModel.DBFieldDescriptor)
                        If Not oDesriptor Is Nothing Then
                            If String.Compare(oDesriptor.DisplayName, ColumnDisplayName, True) = 0 Then
                                oProperty = oControl.Controls(i).GetType.GetProperty("BackColor", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic)
                                ' GetValue is invoked with no arguments before the flash starts.
                                oMethod.Invoke(oControl.Controls(i), Nothing)
                                ' DoEvents lets the control repaint after GetValue; the second
                                ' DoEvents paints the green before the thread sleeps.
                                Application.DoEvents()
                                If Not oProperty Is Nothing Then
                                    bColor = oProperty.GetValue(oControl.Controls(i), Nothing)
                                    oProperty.SetValue(oControl.Controls(i), System.Drawing.Color.LightGreen, Nothing)
                                    Application.DoEvents()
                                    ' The sleep blocks the UI thread for 300 ms for every matching
                                    ' control.
                                    System.Threading.Thread.Sleep(300)
                                    oProperty.SetValue(oControl.Controls(i), bColor, Nothing)
                                End If
                            End If
                        End If
                    End If
                End If
                ' Children are visited whether or not their parent matched, so nested containers
                ' are searched fully.
                If oControl.Controls(i).Controls.Count > 0 Then
                    refreshControls(oControl.Controls(i), ColumnDisplayName)
                End If
            Next
        Catch
        End Try
    End Sub
#End Region

#Region "Auswahl Picklist"
    ''' <summary>
    ''' Chooses one picklist name from a semicolon-separated list. A single name is returned without
    ''' a dialog; several names are shown in ChosePickListForm and the selected one is returned.
    ''' Empty input, Cancel or a non-string selection sets m_Error and returns Nothing.
    ''' </summary>
    Public Function selectPicklist(ByVal sPicklists As String, ByVal sSearchTerm As String) As String
        Dim aPicklists() As String
        Dim frmChosePicklist As ChosePickListForm = Nothing

        Try
            If String.IsNullOrEmpty(sPicklists) Then
                MsgBox(m_Res.GetText(clRes.enmResText.PicklistEinstellen) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                m_Error = True
                Return Nothing
            End If

            'Liste mit einfachen Kriterien
            aPicklists = sPicklists.Split(";")

            ' "A" yields one element and is returned directly, while "A;" yields two entries, one
            ' of them empty, and opens the dialog.
            If aPicklists.Length = 1 Then
                'kein Auswahlformular einblenden, wenn nur eine Zeile in der Picklist vorhanden ist
                Return aPicklists(0)

            ElseIf aPicklists.Length > 1 Then
                'Auswahlformular einblenden
                frmChosePicklist = New ChosePickListForm

                'Liste ausfüllen
                frmChosePicklist.Liste.Items.Clear()
                frmChosePicklist.Liste.Items.AddRange(aPicklists)

                'Kommentar (lblDescription) "Bitte wählen Sie die Dropdown-Liste für" füllen
                If Not String.IsNullOrEmpty(m_sSourceComment) Then
                    ' The description uses SourceComment as a format pattern with the search term
                    ' as {0}. Without a SourceComment, the form's own label text stays.
                    frmChosePicklist.lblDescription.Text = "Bitte wählen Sie die Dropdown-Liste für " & String.Format(m_sSourceComment, sSearchTerm)
                End If

                'Dynamisches Positionieren
                frmChosePicklist.Size = Me.getSize(New System.Drawing.Size(Me.m_AutoDataFormSize.Width, Me.m_AutoDataFormSize.Height), frmChosePicklist.MinimumSize)
                ' The condition is true for 0 and for 9 and above, which centers the form; any
                ' other value places it next to this control.
                If m_PositionMode = 0 Or m_PositionMode >= 9 Then
                    frmChosePicklist.StartPosition = FormStartPosition.CenterParent
                Else
                    frmChosePicklist.StartPosition = FormStartPosition.Manual
                    positionControl(frmChosePicklist, Me, m_PositionMode)
                End If

                'Modales Anzeigen
                m_ACTApp.AddOwnedForm(frmChosePicklist)
                ' The host application window is the owner, so the dialog is modal to it.
                Select Case frmChosePicklist.ShowDialog(m_ACTApp)
                    ' If OK comes back without a selection, SelectedItem is Nothing and the type
                    ' check throws. The catch then shows the error and returns Nothing without
                    ' setting m_Error, and the caller stops on the Nothing result.
                    Case DialogResult.OK
                        'Picklist auswerten
                        If frmChosePicklist.Liste.SelectedItem.GetType.FullName.ToString = "System.String" Then
                            Return CType(frmChosePicklist.Liste.SelectedItem, String)
                        Else
                            m_Error = True
                            Return Nothing
                        End If
                    Case DialogResult.Cancel
                        m_Error = True
                        Return Nothing
                    Case Else
                        m_Error = True
                        Return Nothing
                End Select
            End If

            Return Nothing

        Catch ex As Exception
            MsgBox("Fehler in AutoData3.selectPicklist()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        Finally
            ' The dialog is disposed on every path, including the returns inside the Select.
            If frmChosePicklist IsNot Nothing Then frmChosePicklist.Dispose()
        End Try
    End Function


#Region "Picklist abarbeiten"
    ''' <summary>
    ''' Shows the entries of a text picklist that belong to the search term and returns the chosen
    ''' value. Only entries starting with the term followed by "=" are listed, and each shows the
    ''' part after its first "=". The current value of the first target field is preselected, and
    ''' the dialog is skipped when exactly one entry matches in plain single-choice mode. Every
    ''' abort sets m_Error.
    ''' </summary>
    Friend Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String, ByVal sTargetFields As String, ByVal bExpandable As Boolean, ByVal bMultiple As Boolean, ByVal m_oActRegion As ActGlobal.ActRegion) As String
        'zeigt das Formular frmPickList an,
        'liest die Einträge der Pickliste sPicklist, gefiltert durch sSearchTerm,
        'stellt die Werte in Liste frmPickList.lvListe dar
        'und markiert den Wert des ersten Zielfelds in dieser Liste
        Dim frmPickList As AutoData3Form = Nothing
        Try
            'PickList
            Dim oPickList As Act.Framework.PickLists.PickList
            oPickList = m_ACTApp.ActFramework.PickLists.GetPickList(sPicklist)
            ' Missing picklists and picklists that are not of text type are rejected before any
            ' form is created.
            If oPickList Is Nothing Then
                MsgBox(m_Res.GetText(clRes.enmResText.PicklistNichtVorhanden, sPicklist) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                m_Error = True
                Return Nothing
            ElseIf oPickList.Type <> Act.Framework.PickLists.PickListType.Text Then
                MsgBox(m_Res.GetText(clRes.enmResText.PicklistFalscherTyp) & vbCrLf & m_Res.GetText(clRes.enmResText.VorgangAbgebrochen))
                m_Error = True
                Return Nothing
            End If

            'AutoData3Form anzeigen (frmPickList)
            frmPickList = New AutoData3Form
            Dim bcounter As Integer

            frmPickList.m_ActApp = m_ACTApp
            frmPickList.m_res = m_Res
            frmPickList.sSuchWort = sSearchTerm
            frmPickList.sPickList = sPicklist
            If Not String.IsNullOrEmpty(m_sSourceComment) Then
                frmPickList.lblQuelle.Text = String.Format(m_sSourceComment, sSearchTerm)
            End If
            frmPickList.lvListe.Columns(0).Text = sPicklist
            frmPickList.lvListe.Items.Clear()
            ' Ascending sorting keeps the list in alphabetical order whatever the picklist's own
            ' order, so the item indexes used below refer to the sorted list.
            frmPickList.lvListe.Sorting = System.Windows.Forms.SortOrder.Ascending
            ' bcounter counts the listed entries and decides below whether the dialog can be
            ' skipped.
            bcounter = 0
            For Each PickListItem As Act.Framework.PickLists.PickListItem In oPickList.Items
                ' Example: the items "DE=Germany", "DE=Deutschland" and "AT=Austria" with search
                ' term "DE" list Deutschland and Germany.
                If PickListItem.Value.ToString.StartsWith(sSearchTerm & "=") Then
                    ' Only the first "=" separates term and value, so "DE=a=b" lists "a=b".
                    frmPickList.lvListe.Items.Add(PickListItem.Value.ToString.Substring(PickListItem.Value.ToString.IndexOf("=") + "=".Length))
                    bcounter = bcounter + 1
                End If
            Next
            If bMultiple Then
                frmPickList.lvListe.CheckBoxes = True
            Else
                frmPickList.lvListe.CheckBoxes = False
            End If

            ' Preselection reads only the first name in TargetFields; the other targets do not
            ' affect the list.
            If Not String.IsNullOrEmpty(sTargetFields) Then
                'dient zum korrekten Verlassen des Formuarls bei Mehrfachauswahl
                'Feldname auslesen
                Dim aTargetFields() As String
                Dim oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
                Dim FieldDescriptors() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
                Dim sTargetField As String
                Dim sValue As String
                Dim oDaten As Act.Framework.MutableEntities.MutableEntity
                Dim aValues() As String

                aTargetFields = sTargetFields.Split(";")
                If Not aTargetFields Is Nothing Then
                    ' The first element always exists, but it may be empty, which skips
                    ' preselection.
                    sTargetField = aTargetFields(0)
                    If Not String.IsNullOrEmpty(sTargetField) Then
                        Select Case m_oActRegion
                            Case ActGlobal.ActRegion.rgKontakt
                                FieldDescriptors = m_ACTFramework.Contacts.GetContactFieldDescriptors
                            Case ActGlobal.ActRegion.rgFirma
                                FieldDescriptors = m_ACTFramework.Groups.GetGroupFieldDescriptors
                            Case ActGlobal.ActRegion.rgUnternehmen
                                FieldDescriptors = m_ACTFramework.Companies.GetCompanyFieldDescriptors
                            Case ActGlobal.ActRegion.rgVerkaufschance
                                FieldDescriptors = m_ACTFramework.Opportunities.GetMutableEntityFieldDescriptors
                            Case Else
                                Return Nothing
                        End Select
                        oField = getField(m_ACTApp, m_oActRegion, getFieldFullName(sTargetField, FieldDescriptors))
                        If oField Is Nothing Then
                            MsgBox(m_Res.GetText(clRes.enmResText.FeldNameExistiertNicht, sTargetField))
                        Else
                            Select Case m_oActRegion
                                Case ActGlobal.ActRegion.rgKontakt
                                    oDaten = m_ACTApp.ApplicationState.CurrentContact
                                Case ActGlobal.ActRegion.rgFirma
                                    oDaten = m_ACTApp.ApplicationState.CurrentGroup
                                Case ActGlobal.ActRegion.rgUnternehmen
                                    oDaten = m_ACTApp.ApplicationState.CurrentCompany
                                Case ActGlobal.ActRegion.rgVerkaufschance
                                    oDaten = m_ACTApp.ApplicationState.CurrentOpportunity
                                Case Else
                                    oDaten = Nothing
                            End Select
                            ' In single mode only a list item equal to the whole stored value is
                            ' selected. In multiple mode the stored value is split at ";" and
                            ' every list item equal to one of the parts is checked. Stored values
                            ' that are not in the list are ignored.
                            sValue = CType(oField.GetValue(oDaten), String)
                            If Not String.IsNullOrEmpty(sValue) Then
                                If bMultiple = False Then
                                    'Picklist setzen
                                    For i As Integer = 0 To frmPickList.lvListe.Items.Count - 1
                                        If frmPickList.lvListe.Items(i).Text = sValue Then
                                            'Wert nur in Liste aufnehmen, wenn er in der Picklist voranden ist
                                            frmPickList.lvListe.Items(i).Selected = True
                                            Exit For
                                        End If
                                    Next
                                Else
                                    aValues = sValue.Split(";")
                                    If Not aValues Is Nothing Then
                                        For i As Integer = 0 To frmPickList.lvListe.Items.Count - 1
                                            For j As Integer = 0 To aValues.Length - 1
                                                If frmPickList.lvListe.Items(i).Text = aValues(j) Then
                                                    'Wert nur in Liste aufnehmen, wenn er in der Picklist voranden ist
                                                    frmPickList.lvListe.Items(i).Checked = True
                                                    ' Exit For leaves only the inner loop over the
                                                    ' stored parts, so the outer loop goes on to check
                                                    ' the remaining list items.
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

            ' Example: one matching entry with Expandable and Multiple both False is returned at
            ' once. Zero matches still open the dialog, with an empty list.
            If bcounter = 1 And bExpandable = False And bMultiple = False Then
                'kein Auswahlformular einblenden, wenn nur eine Zeile in der Picklist vorahnden ist
                'und frmPicklist auf Einfachauswahl geschaltet wurde
                Return frmPickList.lvListe.Items(0).Text
            Else
                'das Formular soll angezeigt werden
                If bExpandable = True Then
                    ' The edit panel is shown only for expandable lists.
                    frmPickList.PanelEdit.Visible = True
                Else
                    frmPickList.PanelEdit.Visible = False
                End If

                'AutoDataFormStyle einstellen
                frmPickList.FormBorderStyle = FormBorderStyle.None

                'Größe des Formulars setzen
                frmPickList.Size = Me.getSize(New System.Drawing.Size(Me.m_AutoDataFormSize.Width, Me.m_AutoDataFormSize.Height), frmPickList.MinimumSize)
                ' The single column is sized to the form width minus 24 pixels.
                frmPickList.lvListe.Columns(0).Width = frmPickList.Width - 4 - 20

                'Dynamisches Positionieren
                If m_PositionMode = 0 Or m_PositionMode >= 9 Then
                    frmPickList.StartPosition = FormStartPosition.CenterParent
                Else
                    frmPickList.StartPosition = FormStartPosition.Manual
                    positionControl(frmPickList, Me, m_PositionMode)
                End If

                'Formular anzeigen
                Dim sResult As String
                m_ACTApp.AddOwnedForm(frmPickList)
                Select Case frmPickList.ShowDialog(m_ACTApp)
                    Case DialogResult.OK
                        If Not bMultiple Then
                            'Picklist werten
                            If frmPickList.lvListe.SelectedItems.Count = 0 Then
                                ' In single mode, OK without a selection counts as an error and
                                ' returns Nothing.
                                m_Error = True
                                Return Nothing
                            Else
                                Return frmPickList.lvListe.SelectedItems(0).Text
                            End If
                        Else
                            'Picklist werten
                            sResult = String.Empty
                            For i As Integer = 0 To frmPickList.lvListe.Items.Count - 1
                                If frmPickList.lvListe.Items(i).Checked Then
                                    ' Checked items are joined in list order with ";" and the
                                    ' trailing separator is removed, so checking Germany and
                                    ' Deutschland gives "Deutschland;Germany". With nothing
                                    ' checked, the result is an empty string.
                                    sResult = sResult & frmPickList.lvListe.Items(i).Text & ";"
                                End If
                            Next
                            If sResult.Length > 0 Then sResult = sResult.Substring(0, sResult.Length - 1)
                            Return sResult
                        End If
                    Case DialogResult.Cancel
                        m_Error = True
                        Return Nothing
                    Case Else
                        m_Error = True
                        Return Nothing
                End Select
            End If

        Catch ex As Exception
            MsgBox("Fehler in AutoData3.usePicklist()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        Finally
            ' The form is disposed on every path, including the early return for a single entry,
            ' where it was never shown.
            If frmPickList IsNot Nothing Then frmPickList.Dispose()
        End Try

    End Function
#End Region
#End Region

#Region "Ausgabe"
    ''' <summary>
    ''' Writes the output into every field named in the semicolon-separated target list, on the
    ''' region's current record. It then optionally copies the output to the clipboard and shows
    ''' MsgText. Unknown field names are reported and skipped, and the remaining targets are still
    ''' written.
    ''' </summary>
    Friend Function displayOutput(ByVal sOutput As String, ByVal m_oActRegion As ActGlobal.ActRegion, ByVal sTargetFields As String, ByVal bOverwriteAlways As Boolean, ByVal bCopyToClipboard As Boolean, ByVal bShowMsgBox As Boolean) As Integer
        Try
            'Target
            Dim oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            Dim FieldDescriptors() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            Dim oDaten As Act.Framework.MutableEntities.MutableEntity
            Dim sTargetField As String
            Dim sTargetFieldValue As String
            Dim aTargetFields() As String

            Select Case m_oActRegion
                Case ActGlobal.ActRegion.rgKontakt
                    FieldDescriptors = m_ACTFramework.Contacts.GetContactFieldDescriptors
                Case ActGlobal.ActRegion.rgFirma
                    FieldDescriptors = m_ACTFramework.Groups.GetGroupFieldDescriptors
                Case ActGlobal.ActRegion.rgUnternehmen
                    FieldDescriptors = m_ACTFramework.Companies.GetCompanyFieldDescriptors
                Case ActGlobal.ActRegion.rgVerkaufschance
                    FieldDescriptors = m_ACTFramework.Opportunities.GetMutableEntityFieldDescriptors
                Case Else
                    Return 0
            End Select

            'Targets verteilen
            If Not sTargetFields Is Nothing AndAlso Not String.IsNullOrEmpty(sTargetFields) Then
                'Feldnamen auslesen
                aTargetFields = sTargetFields.Split(";")
                If Not aTargetFields Is Nothing Then
                    For Each sTargetField In aTargetFields
                        ' Each name is resolved separately and used exactly as written, so spaces
                        ' around ";" become part of the name and the name will not match.
                        oField = getField(m_ACTApp, m_oActRegion, getFieldFullName(sTargetField, FieldDescriptors))
                        If oField Is Nothing Then
                            MsgBox(m_Res.GetText(clRes.enmResText.FeldNameExistiertNicht, sTargetField))
                        Else
                            Select Case m_oActRegion
                                Case ActGlobal.ActRegion.rgKontakt
                                    oDaten = m_ACTApp.ApplicationState.CurrentContact
                                Case ActGlobal.ActRegion.rgFirma
                                    oDaten = m_ACTApp.ApplicationState.CurrentGroup
                                Case ActGlobal.ActRegion.rgUnternehmen
                                    oDaten = m_ACTApp.ApplicationState.CurrentCompany
                                Case ActGlobal.ActRegion.rgVerkaufschance
                                    oDaten = m_ACTApp.ApplicationState.CurrentOpportunity
                                Case Else
                                    oDaten = Nothing
                            End Select
                            'Wert nur überschreiben, wenn er im Zielfeld noch nicht vorhanden ist?
                            If bOverwriteAlways = False Then
                                ' Without OverwriteAlways, an empty target is written and a target
                                ' already equal to the output is left alone. A target with a
                                ' different value is replaced only after the user answers Yes.
                                sTargetFieldValue = CType(oField.GetValue(oDaten), String)
                                If Not String.IsNullOrEmpty(sTargetFieldValue) Then
                                    'Liste wird in der Regel automatisch überschrieben, es sei denn, das Zielfeld besteht schon und enthält etwas
                                    If sTargetFieldValue <> sOutput Then
                                        'Benutzer fragen, ob der bestehende Wert überschrieben werden soll:
                                        Select Case MsgBox(m_Res.GetText(clRes.enmResText.AlterWertImZielfeld, sTargetField, sTargetFieldValue, sOutput), vbYesNo)
                                            Case vbYes
                                                setFieldValue(oField, oDaten, sOutput)
                                                ' After each write, a formatted field goes through
                                                ' VerifyPhoneNumbers so its raw number matches the
                                                ' formatted one, and the view is refreshed if
                                                ' RefreshLoadedViews is set.
                                                If oField.ACTFieldType = Act.Framework.Database.FieldDataType.Formatted Then VerifyPhoneNumbers(oDaten, oField)
                                                If m_bRefreshLoadedViews = True Then RefreshCurrentView()
                                            Case vbNo
                                                'weitermachen
                                        End Select
                                    End If
                                Else
                                    'Überschreiben machen
                                    setFieldValue(oField, oDaten, sOutput)
                                    If oField.ACTFieldType = Act.Framework.Database.FieldDataType.Formatted Then VerifyPhoneNumbers(oDaten, oField)
                                    If m_bRefreshLoadedViews = True Then RefreshCurrentView()
                                End If
                            Else
                                setFieldValue(oField, oDaten, sOutput)
                                If oField.ACTFieldType = Act.Framework.Database.FieldDataType.Formatted Then VerifyPhoneNumbers(oDaten, oField)
                                If m_bRefreshLoadedViews = True Then RefreshCurrentView()
                            End If
                        End If
                    Next
                Else
                    'Feldnamen nicht vergeben
                    MsgBox(m_Res.GetText(clRes.enmResText.TargetEinstellen))
                End If

            End If

            'Ergebnis in die Zwischenablage kopieren
            If bCopyToClipboard = True Then
                Try
                    ' True keeps the data on the clipboard after the application exits. Clipboard
                    ' failures are ignored, so they do not prevent the message box.
                    System.Windows.Forms.Clipboard.SetDataObject(sOutput, True)
                Catch ex As System.Exception
                End Try
            End If

            'MsgBox anzeigen
            If bShowMsgBox = True And m_sMsgText IsNot Nothing Then
                ' Example: MsgText "Set to {0}" with output "Germany" shows "Set to Germany".
                MsgBox(String.Format(m_sMsgText, sOutput))
            End If

        Catch ex As System.Exception
            MsgBox("Fehler in AutoData3.displayOutput()" & vbCrLf & vbCrLf & ex.ToString)
            ' The function returns 0 on these paths and the default 0 on all others.
            Return 0
        End Try

    End Function

    'speziell für Telefonnummern
    Private Sub VerifyPhoneNumbers(ByVal oItem As Act.Framework.MutableEntities.MutableEntity, ByVal oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor)
        'set raw phone number value
        Dim oDescriptor As Act.Framework.Phones.PhoneNumberFieldDescriptor
        Dim oPhoneNumber As Act.Framework.Phones.PhoneNumber
        Try
            ' Looks up the phone descriptor by the field's internal name. If the stored raw number
            ' differs from the digits of the formatted number, the raw number is replaced by those
            ' digits and the entity is saved. Example: the formatted number "(555) 010-2030" gives
            ' the raw number "5550102030".
            oDescriptor = m_ACTFramework.PhoneManager.GetPhoneNumberFieldDescriptor(oField.Name)
            oPhoneNumber = oDescriptor.GetValue(oItem)
            If Not oPhoneNumber Is Nothing AndAlso String.Compare(oPhoneNumber.RawNumber, FilterPhoneNumbers(oPhoneNumber.FormattedNumber)) <> 0 Then
                oPhoneNumber.RawNumber = FilterPhoneNumbers(oPhoneNumber.FormattedNumber)
                oDescriptor.SetValue(oItem, oPhoneNumber)
                ' Update is called here whether or not the entity is new.
                oItem.Update()
            End If
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.VerifyPhoneNumbers()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the ASCII digits 0 to 9 and drops spaces, plus signs, brackets and letters.
    ''' Nothing gives an empty string.
    ''' </summary>
    Private Function FilterPhoneNumbers(ByVal sNumbers As String) As String
        'deletes all non phonemumber characters
        Dim oBuilder As System.Text.StringBuilder
        Try
            oBuilder = New System.Text.StringBuilder
            If sNumbers Is Nothing Then Return String.Empty
            For i As Integer = 0 To sNumbers.Length - 1
                If sNumbers(i) >= "0"c AndAlso sNumbers(i) <= "9"c Then
                    oBuilder.Append(sNumbers(i))
                End If
            Next
            Return oBuilder.ToString
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.FilterPhoneNumbers()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function
#End Region

#Region "AutoRefreshLoadedViews"
    ''' <summary>
    ''' Shows the wait cursor, runs the host's view refresh command and processes pending messages
    ''' so the refreshed view is drawn, then restores the default cursor. A failing command is
    ''' ignored, and the cursor is reset either way.
    ''' </summary>
    Public Sub RefreshCurrentView()
        'macht einen Refresh der bestehenden Ansicht, und stellt sicher,
        'dass nach der Aktion wirklich die Ansicht zu sehen ist

        m_ACTApp.Cursor = Cursors.WaitCursor

        Try
            'Fehler(Bug Fix) "ACT! Standardsymbolleiste ist nicht verfügbar" , verhindern
            m_ACTApp.ExecuteCommand("act-ui://com.act/application/menu/view/refresh")
            Application.DoEvents()
        Catch ex As Exception
        End Try

        m_ACTApp.Cursor = Cursors.Default
    End Sub
#End Region

#Region "Globale Funktionen"
    ''' <summary>
    ''' Returns a size no smaller than minSize in either dimension. With minimum (300, 200), newSize
    ''' (0, 0) gives (300, 200) and (500, 100) gives (500, 200).
    ''' </summary>
    Public Function getSize(ByVal newSize As System.Drawing.Size, ByVal minSize As System.Drawing.Size) As System.Drawing.Size
        Return New System.Drawing.Size(max(newSize.Width, minSize.Width), max(newSize.Height, minSize.Height))
    End Function

    ''' <summary>
    ''' Returns the largest of value and all further arguments; with no further arguments it returns
    ''' value itself.
    ''' </summary>
    Public Function max(ByVal value As Integer, ByVal ParamArray arg() As Integer) As Integer
        Dim iMax As Integer

        iMax = value
        If Not arg Is Nothing Then
            For Each arg1 As Integer In arg
                If arg1 > iMax Then iMax = arg1
            Next
        End If

        Return iMax
    End Function
#End Region

End Class
