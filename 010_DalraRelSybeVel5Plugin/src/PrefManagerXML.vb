' Turns preference objects and designer components into an in-memory tree of XmlItem nodes, writes
' that tree to an indented UTF-16 XML file and reads it back, then applies the stored values to
' new objects and lists them in a ListView. buildXmlItem and buildXmlItemAutoData add one entry
' per call under a SybeVelItems or AutoDataItems group below a root named "xml". writeXML writes
' the root's children as elements. loadXML rebuilds a root whose children are the file's top-level
' elements. getSybeVelItems merges duplicate groups in place, loadSybeVelItem dispatches each
' entry by element name to a loader that fills an object through writeObject, and fillListViewXml
' shows the entries grouped by type. Each method catches its own exceptions and shows them in a
' message box, so a failure returns a partial result instead of propagating.
Imports Act.Shared.Utilities
Imports Act.Shared.Config
Imports System.Web
Imports Act.UI.Calendar.Views.DayView
Imports System.Xml
Imports System.Collections.Generic
Imports System.Windows.Forms


''' <summary>
''' Holds no state apart from the error manager, so any instance can read, write or convert any
''' tree, and fillListViewWithItems creates a fresh one for its lookups.
''' </summary>
Public Class PrefManagerXML
    Implements Act.Shared.Diagnostics.IHasErrorManager

    ''' <summary>
    ''' These strings become attribute and group element names in the written file, and the same
    ''' strings are looked up when reading. Changing a value means files written before no longer
    ''' match.
    ''' </summary>
    Public Const CLASSNAME As String = "ClassName"
    Public Const SYBEVEL_ITEMS As String = "SybeVelItems"
    Public Const AUTODATA_ITEMS As String = "AutoDataItems"
    Public Const SYBEVEL_VERSION As String = "SybeVelVersion"
    Public Const PREFCLASS_VERSION As String = "PrefClassVersion"
    Public Const CREATED As String = "Created"

    ''' <summary>
    ''' Entry element names, passed as TypeName to buildXmlItem and matched again by loadSybeVelItem
    ''' and fillListViewWithItems. ITEM_AutoData ("AutoDataMenu") names a menu entry inside
    ''' SybeVelItems and is distinct from the AUTODATA_ITEMS group built by buildXmlItemAutoData.
    ''' </summary>
    Public Const ITEM_SchnellSuche As String = "SchnellSuche"
    Public Const ITEM_ActReplace As String = "ACTReplace"
    Public Const ITEM_AutoNum As String = "AutoNum"
    Public Const ITEM_AutoData As String = "AutoDataMenu"
    Public Const ITEM_UmkreisSuche As String = "UmkreisSuche"
    Public Const ITEM_BrowserTabContact As String = "BrowserTabContact"
    Public Const ITEM_BrowserTabGroup As String = "BrowserTabGroup"
    Public Const ITEM_BrowserTabCompany As String = "BrowserTabCompany"
    Public Const ITEM_BrowserTabOpportunity As String = "BrowserTabOpportunity"
    Public Const ITEM_ActRemote As String = "ACTRemote"
    Public Const AUTODATA_CONTROL As String = "AutoDataControl"

    Private oErrorManager As Act.Shared.Diagnostics.IErrorManager
    Public ReadOnly Property ErrorManager() As Act.Shared.Diagnostics.IErrorManager Implements Act.Shared.Diagnostics.IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ''' <summary>
    ''' Values are assigned directly to ListViewItem.ImageIndex in createListViewItem, so they must
    ''' match positions in the list view's image list. Index 0 is not used here, and all four
    ''' browser tab types share BrowserTab (6).
    ''' </summary>
    Public Enum IconIndex As Integer
        SchnellSuche = 1
        ActReplace = 2
        AutoNum = 3
        AutoData = 4
        UmkreisSuche = 5
        BrowserTab = 6
        ActPlus = 7
        ActRemote = 8
    End Enum

#Region "Initialization"

    Public Sub New()
        Try
            Try
                If oErrorManager Is Nothing Then
                    ' The manager is labelled "Class: " followed by the runtime type's full name,
                    ' so a subclass would be labelled with its own name.
                    oErrorManager = New Act.Shared.ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Build XmlItems"

    ''' <summary>
    ''' Reads one named property of the designed component through TypeDescriptor and returns it as
    ''' an item named after the property. If the component has no property of that name, the lookup
    ''' yields Nothing and the access throws. The error is shown and an unnamed, empty item is
    ''' returned, which buildXmlItemAutoData still appends.
    ''' </summary>
    Private Function buildXmlItemDesignerProperty( _
    ByVal oDesigner As System.Windows.Forms.Design.ControlDesigner, _
    ByVal propertyName As String) As XmlItem
        Dim xmlItem_DesignerSetting As New XmlItem
        Try
            Dim propDescriptor As System.ComponentModel.PropertyDescriptor
            propDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(oDesigner.Component).Item(propertyName)

            xmlItem_DesignerSetting.Name = propDescriptor.Name
            ' A scalar becomes the item's Value as text from the property's converter. An array
            ' becomes one child per element and leaves the parent's Value unset, which matters
            ' because writeXML writes a Value only for items without children.
            If Not propDescriptor.PropertyType.IsArray Then
                'Single Value
                Dim oValue As Object = propDescriptor.GetValue(oDesigner.Component)
                Dim oConverter As System.ComponentModel.TypeConverter = propDescriptor.Converter
                xmlItem_DesignerSetting.Value = oConverter.ConvertToString(oValue)
            Else
                'Array with Single Values
                Dim oValueArray As Object() = TryCast(propDescriptor.GetValue(oDesigner.Component), Object())
                ' A non-array value, or a value that cannot be cast to Object(), yields no
                ' children, so the property is stored as an empty element.
                If oValueArray IsNot Nothing Then
                    For i As Integer = 0 To oValueArray.Length - 1
                        Dim iValue As Object = oValueArray(i)
                        Dim oConverter As System.ComponentModel.TypeConverter = propDescriptor.Converter
                        Dim xlmItem As New XmlItem 'ChildNode
                        If iValue IsNot Nothing Then
                            xlmItem.Name = iValue.GetType.FullName
                        Else
                            ' A null element has no runtime type, so the array type's own name is
                            ' used with brackets trimmed from both ends: "System.String[]" becomes
                            ' "System.String". This keeps every child name a type name that
                            ' writeObject can resolve.
                            xlmItem.Name = propDescriptor.PropertyType.FullName.Trim(New Char() {"["c, "]"c})
                        End If
                        xlmItem.Value = oConverter.ConvertToString(iValue)
                        xmlItem_DesignerSetting.Children.Add(xlmItem)
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.buildXmlItemDesignerProperty()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return xmlItem_DesignerSetting
    End Function

    ''' <summary>
    ''' Ensures the root has an AutoDataItems group and appends one AutoDataControl entry for the
    ''' designer's component. Passing no root starts a new tree named "xml", matching the name
    ''' loadXML gives a root read from a file. Each call appends a new entry even for the same
    ''' component.
    ''' </summary>
    Public Function buildXmlItemAutoData( _
    ByVal oDesigner As System.Windows.Forms.Design.ControlDesigner, _
    Optional ByVal oXmlRoot As XmlItem = Nothing) _
    As XmlItem
        Try
            If oXmlRoot Is Nothing Then
                oXmlRoot = New XmlItem
                oXmlRoot.Name = "xml"
            End If

            'Group AutoDataItems:
            Dim oAutoDataItemsList As List(Of XmlItem) = oXmlRoot.filterChildren(AUTODATA_ITEMS)
            Dim oAutoDataItems As XmlItem
            ' Only the first existing group is reused, and extra groups are left as they are. The
            ' version and Created attributes are stamped only when the group is first created
            ' here.
            If oAutoDataItemsList.Count > 0 Then
                oAutoDataItems = oAutoDataItemsList.Item(0)
            Else
                oAutoDataItems = New XmlItem
                oAutoDataItems.Name = AUTODATA_ITEMS
                oAutoDataItems.Attributes.Add(SYBEVEL_VERSION, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString) 'Attribut added
                oAutoDataItems.Attributes.Add(CREATED, Date.Now.ToString) 'Attribut added
                oXmlRoot.Children.Add(oAutoDataItems)
            End If
            ' Returning before an entry is built lets a call with no designer, or with a
            ' component-less designer, serve only to create the group.
            If oDesigner Is Nothing Then Return oXmlRoot Else If oDesigner.Component Is Nothing Then Return oXmlRoot

            ' The entry records the component's class and a fixed PrefClassVersion of "1.0",
            ' unlike buildXmlItem, which takes that version from the class attribute.
            Dim xlmItemRoot As New XmlItem 'ChildNode
            xlmItemRoot.Name = AUTODATA_CONTROL
            xlmItemRoot.Attributes.Add(CREATED, Date.Now.ToString) 'Attribut added
            xlmItemRoot.Attributes.Add(CLASSNAME, oDesigner.Component.GetType.FullName) 'Attribut added
            xlmItemRoot.Attributes.Add(PREFCLASS_VERSION, "1.0") 'Attribut added
            xlmItemRoot.Attributes.Add(SYBEVEL_VERSION, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString) 'Attribut added
            ' The entry is attached before its properties are read. buildXmlItemDesignerProperty
            ' catches its own errors, so one failing property still leaves the entry with the
            ' other children.
            oAutoDataItems.Children.Add(xlmItemRoot) 'Eintrag zu allen Einträgen hinzufügen

            ' Seventeen property names are read in this fixed order. A name that the component
            ' does not expose produces an empty, unnamed child instead of stopping the list.
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Source"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "SourceComment"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "TargetFields"))

            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "MsgText"))

            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Picklist"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Multiple"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Expandable"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "OverwriteAlways"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "CopyToClipboard"))

            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "ShowMsgBox"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "PositionMode"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "FlatStyle"))

            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "AutoDataText"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "TextAlign"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "AutoDataFormSize"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "TooltipText"))
            xlmItemRoot.Children.Add(buildXmlItemDesignerProperty(oDesigner, "RefreshLoadedViews"))
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.buildXmlItemAutoData()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return oXmlRoot
    End Function

#End Region

#Region "Writing XML"

    ''' <summary>
    ''' Writes each child of oXmlRoot as a top-level element. The root item itself, with its name,
    ''' attributes and value, is not written, because loadXML rebuilds it from the XML declaration.
    ''' </summary>
    Public Sub writeXML(ByVal XmlFilePath As String, ByVal oXmlRoot As XmlItem)
        Try
            'Save as XML:
            Dim xwSettings As New XmlWriterSettings
            ' With CheckCharacters, a name or value containing a character not allowed in XML
            ' throws. The message box reports it and the file is left partly written.
            xwSettings.CheckCharacters = True
            xwSettings.CloseOutput = True
            xwSettings.Indent = True
            xwSettings.IndentChars = "    "
            ' Encoding.Unicode writes UTF-16 with a byte order mark, and the declaration then
            ' states encoding="utf-16".
            xwSettings.Encoding = System.Text.Encoding.Unicode

            ' CloseOutput lets the writer close the file stream it opened, so disposing the writer
            ' releases the file.
            Using xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(XmlFilePath, xwSettings)

                ' Passing True writes standalone="yes". When the file is read back, loadXML stores
                ' version, encoding and standalone as the root's attributes.
                xw.WriteStartDocument(True)
                xw.WriteComment("Created: " & Date.Now.ToString)
                xw.WriteComment("SybeVelVersion: " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)

                'Alle Einträge ausgeben
                For Each xmlItem_AList As XmlItem In oXmlRoot.Children
                    ' Attributes are written before child elements because an XmlWriter accepts
                    ' attributes only while the start tag is still open.
                    xw.WriteStartElement(xmlItem_AList.Name)
                    'Elementattribute:
                    For Each key As String In xmlItem_AList.Attributes.Keys
                        xw.WriteAttributeString(key, xmlItem_AList.Attributes.Item(key))
                    Next
                    For Each xmlItem_BChild As XmlItem In xmlItem_AList.Children
                        writeXmlChild(xw, xmlItem_BChild)
                    Next
                    ' Text is written only for leaf items, so an item holding both children and a
                    ' Value loses the Value on save.
                    If xmlItem_AList.Children.Count = 0 Then
                        xw.WriteValue(xmlItem_AList.Value)
                    End If
                    xw.WriteEndElement()
                Next

                xw.WriteEndDocument()
                xw.Close()
            End Using

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.writeXML()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Recursive form of the loop in writeXML, applied to every level below the top. Attributes
    ''' come first, then children depth first, then text only for a leaf. An exception is caught at
    ''' the level where it happens, and the caller continues with the next sibling.
    ''' </summary>
    Private Sub writeXmlChild(ByVal xw As System.Xml.XmlWriter, ByVal oXmlItem As XmlItem)
        Try
            xw.WriteStartElement(oXmlItem.Name)
            'Elementattribute:
            For Each key As String In oXmlItem.Attributes.Keys
                xw.WriteAttributeString(key, oXmlItem.Attributes.Item(key))
            Next
            For Each oXmlItemChild As XmlItem In oXmlItem.Children
                writeXmlChild(xw, oXmlItemChild)
            Next
            If oXmlItem.Children.Count = 0 Then
                xw.WriteValue(oXmlItem.Value)
            End If
            xw.WriteEndElement()
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.writeXmlChild()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the element the reader is positioned on, including all of its descendants, and leaves
    ''' the reader on that element's end tag. The caller's loop then continues with the next
    ''' sibling.
    ''' </summary>
    Private Function readXmlElement(ByVal xr As System.Xml.XmlReader) As XmlItem
        Dim oXmlItem As New XmlItem
        Try
            oXmlItem.Name = xr.Name
            ' The flag is captured first because moving onto attributes makes the reader report
            ' the attribute node, for which IsEmptyElement is False.
            Dim isEmptyElement As Boolean = xr.IsEmptyElement
            'Attribute:
            While xr.MoveToNextAttribute()
                Dim attName As String = xr.Name
                Dim attValue As String = xr.Value
                oXmlItem.Attributes.Add(attName, attValue)
            End While
            ' A self-closing element such as <Multiple/> has no end tag, so reading further would
            ' consume the parent's content.
            If isEmptyElement Then Return oXmlItem

            ' Read moves from the last attribute to the element's first content node.
            While xr.Read
                Select Case xr.NodeType
                    Case XmlNodeType.Element
                        ' Each child call consumes its own end tag, so the EndElement case below
                        ' is reached only for this element's end tag.
                        oXmlItem.Children.Add(readXmlElement(xr))
                    Case XmlNodeType.Text
                        ' For <Name>Foo</Name> this sets Value to "Foo". If several text nodes
                        ' appear, the last one wins.
                        oXmlItem.Value = xr.Value
                    Case XmlNodeType.EndElement
                        Return oXmlItem
                End Select
            End While
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.readXmlElement()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return oXmlItem
    End Function

#End Region

#Region "Reading & Writing Preference File"

    ''' <summary>
    ''' Rebuilds the tree written by writeXML. The root's name and attributes come from the XML
    ''' declaration, and each top-level element becomes a child built by readXmlElement. If the file
    ''' is missing or malformed, the error is shown and whatever was read up to that point is
    ''' returned.
    ''' </summary>
    Public Function loadXML(ByVal XmlFilePath As String) As XmlItem
        Dim xrsSettings As New XmlReaderSettings
        xrsSettings.CheckCharacters = True
        ' Skipping comments drops the Created and version comments that writeXML puts at the top.
        ' Skipping whitespace removes the indentation, so text nodes contain only real values.
        xrsSettings.IgnoreComments = True
        xrsSettings.IgnoreWhitespace = True
        xrsSettings.CloseInput = True

        Dim xmlRoot As New XmlItem
        Try
            Using xr As XmlReader = XmlReader.Create(XmlFilePath, xrsSettings)
                While xr.Read
                    Select Case xr.NodeType
                        Case XmlNodeType.Element
                            ' readXmlElement consumes the element through its matching end tag, so
                            ' this loop next sees the following top-level node.
                            xmlRoot.Children.Add(readXmlElement(xr))
                        Case XmlNodeType.Text
                            xmlRoot.Value = xr.ReadString
                        Case XmlNodeType.EndElement
                            Return xmlRoot
                        ' The declaration node's Name is "xml", so a loaded root carries the same
                        ' name that buildXmlItem and buildXmlItemAutoData give a new root. Its
                        ' version, encoding and standalone values become attributes.
                        Case XmlNodeType.XmlDeclaration
                            xmlRoot.Name = xr.Name
                            While xr.MoveToNextAttribute()
                                Dim attName As String = xr.Name
                                Dim attValue As String = xr.Value
                                xmlRoot.Attributes.Add(attName, attValue)
                            End While
                    End Select
                End While
            End Using
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadXML()" & vbCrLf & vbCrLf & ex.ToString)
        End Try

        Return xmlRoot
    End Function

#End Region

#Region "Build XmlItem from Property"

    ''' <summary>
    ''' Build XmlItem from the value of a property
    ''' </summary>
    ''' <returns>XmlItem with the property value</returns>
    Private Function buildXmlItemProperty( _
    ByVal oPropertyInfo As System.Reflection.PropertyInfo, _
    ByVal obj As Object) As XmlItem

        ' Reflection counterpart of buildXmlItemDesignerProperty, used by buildXmlItem. It reads
        ' the property through PropertyInfo.GetValue instead of a designer component.
        Dim xmlItem_ControlProperties As New XmlItem
        Try
            ' A null property or object yields an unnamed, empty item, which buildXmlItem still
            ' appends to the entry.
            If oPropertyInfo Is Nothing Then Return xmlItem_ControlProperties
            If obj Is Nothing Then Return xmlItem_ControlProperties

            xmlItem_ControlProperties.Name = oPropertyInfo.Name

            ' The converter comes from the property's declared type, not the runtime value's type.
            ' That same type's converter must parse the text again in writeObject.
            If Not oPropertyInfo.PropertyType.IsArray Then
                'Single Value
                Dim oValue As Object = oPropertyInfo.GetValue(obj, Nothing)
                Dim oConverter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(oPropertyInfo.PropertyType)
                xmlItem_ControlProperties.Value = oConverter.ConvertToString(oValue)
            Else
                'Array with Single Values
                Dim oValueArray As Object() = TryCast(oPropertyInfo.GetValue(obj, Nothing), Object())
                If oValueArray IsNot Nothing Then
                    For i As Integer = 0 To oValueArray.Length - 1
                        Dim iValue As Object = oValueArray(i)
                        Dim oConverter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(oPropertyInfo.PropertyType)
                        Dim xlmItem As New XmlItem 'ChildNode
                        If iValue IsNot Nothing Then
                            xlmItem.Name = iValue.GetType.FullName 'Objekt type Name
                        Else
                            ' Same naming rule as in buildXmlItemDesignerProperty:
                            ' "System.Int32[]" becomes "System.Int32" for a null element.
                            xlmItem.Name = oPropertyInfo.PropertyType.FullName.Trim(New Char() {"["c, "]"c}) 'Array type Name
                        End If
                        xlmItem.Value = oConverter.ConvertToString(iValue)
                        xmlItem_ControlProperties.Children.Add(xlmItem)
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.buildXmlItemProperty()" & vbCrLf & vbCrLf & ex.ToString)
        End Try

        Return xmlItem_ControlProperties
    End Function

    ''' <summary>
    ''' Ensures a SybeVelItems group under the root and, for an object whose class carries a
    ''' PrefClassAttribute, appends an entry holding its marked properties. The entry is named
    ''' TypeName and carries the class name and version. Without that attribute only the group is
    ''' ensured, and with a null obj the call only creates the group.
    ''' </summary>
    Public Function buildXmlItem( _
    ByVal TypeName As String, _
    ByVal obj As Object, _
    Optional ByVal oXmlRoot As XmlItem = Nothing) _
    As XmlItem

        Try
            If oXmlRoot Is Nothing Then
                oXmlRoot = New XmlItem
                oXmlRoot.Name = "xml"
            End If

            'Group SybeVelItems:
            Dim oSybeVelItemsList As List(Of XmlItem) = oXmlRoot.filterChildren(SYBEVEL_ITEMS)
            Dim oSybeVelItems As XmlItem
            ' The first existing group is reused. Any later duplicates are merged by getEntryGroup
            ' when the tree is read.
            If oSybeVelItemsList.Count > 0 Then
                oSybeVelItems = oSybeVelItemsList.Item(0)
            Else
                oSybeVelItems = New XmlItem
                oSybeVelItems.Name = SYBEVEL_ITEMS
                oSybeVelItems.Attributes.Add(SYBEVEL_VERSION, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString) 'Attribut added
                oSybeVelItems.Attributes.Add(CREATED, Date.Now.ToString) 'Attribut added
                oXmlRoot.Children.Add(oSybeVelItems)
            End If
            ' A null obj stops after the group step, so a call can be used only to create or find
            ' the group.
            If obj Is Nothing Then Return oXmlRoot

            'Process Attributes for ObjectClass:
            Dim oObjectType As Type = obj.GetType

            'Process list of Preference Groups for ObjectClass:
            Dim allPfItemsAttributes As Object() = oObjectType.GetCustomAttributes(GetType(PrefClassAttribute), False)
            ' GetCustomAttributes is called with inherit False, so the attribute must sit on the
            ' object's own class, and only the first match is used.
            If allPfItemsAttributes IsNot Nothing Then
                If allPfItemsAttributes.Length >= 1 Then
                    Dim oPrefClassAttr As PrefClassAttribute = TryCast(allPfItemsAttributes(0), PrefClassAttribute)
                    If oPrefClassAttr IsNot Nothing Then

                        Dim xlmItemClass As New XmlItem 'ChildNode
                        ' TypeName becomes the element name that loadSybeVelItem and
                        ' fillListViewXml dispatch on, e.g. ITEM_SchnellSuche.
                        xlmItemClass.Name = TypeName
                        xlmItemClass.Attributes.Add(CREATED, Date.Now.ToString) 'Attribut added
                        xlmItemClass.Attributes.Add(CLASSNAME, oObjectType.FullName) 'Attribut added
                        xlmItemClass.Attributes.Add(PREFCLASS_VERSION, oPrefClassAttr.PrefClassVersion) 'Attribut added
                        xlmItemClass.Attributes.Add(SYBEVEL_VERSION, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString) 'Attribut added
                        oSybeVelItems.Children.Add(xlmItemClass) 'Eintrag zu allen Einträgen hinzufügen

                        ' GetProperties lists public properties. Only those carrying a
                        ' PrefOptionAttribute whose SyncPriority passes the flag test below are
                        ' saved, in the order reflection returns them.
                        For Each propertyInfo As System.Reflection.PropertyInfo In oObjectType.GetProperties
                            'PrefOptions erstellen
                            Dim allPfAttributes As Object() = propertyInfo.GetCustomAttributes(GetType(PrefOptionAttribute), False)
                            If allPfAttributes IsNot Nothing Then
                                If allPfAttributes.Length >= 1 Then
                                    Dim oPrefOptionAttribute As PrefOptionAttribute = TryCast(allPfAttributes(0), PrefOptionAttribute)
                                    If oPrefOptionAttribute IsNot Nothing Then
                                        ' A property is saved if its SyncPriority shares any bit
                                        ' with NormalData, beforeWrite or beforeRead. For example,
                                        ' a priority of beforeWrite gives a non-zero AND and is
                                        ' written, while a priority with none of the three bits
                                        ' gives 0 and is skipped.
                                        If (oPrefOptionAttribute.SyncPriority And (PrefOptionAttribute.SyncType.NormalData Or PrefOptionAttribute.SyncType.beforeWrite Or PrefOptionAttribute.SyncType.beforeRead)) <> 0 Then
                                            'NormalData (LocalData after where before), Write MetaData Before, Read MetaData after
                                            If propertyInfo.CanRead Then
                                                xlmItemClass.Children.Add(buildXmlItemProperty(propertyInfo, obj))
                                            Else
                                                ' A property without a getter is reported and
                                                ' skipped, and the remaining properties are still
                                                ' processed.
                                                MsgBox(String.Format(ResPreferences.PropertyNotReadable, propertyInfo.Name))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.buildXmlItem()" & vbCrLf & vbCrLf & ex.ToString)
        End Try

        Return oXmlRoot
    End Function

#End Region

#Region "Write XmlItem to Properties"

    ''' <summary>
    ''' Write Node to Preference Object (sync back)
    ''' </summary>
    ''' <param name="oTarget">target object</param>
    ''' <param name="oXmlItem">Current XmlItem</param>
    Public Sub writeObject(ByRef oTarget As Object, ByVal oXmlItem As XmlItem)
        ' Copies stored values into the target's properties by matching child names to property
        ' names. Properties without a stored child keep their current values. One Try wraps the
        ' whole loop, so the first property that fails to convert or set stops all later
        ' properties.
        Try
            For Each oProperty As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(oTarget)
                ' The name is lowercased before lookup, while buildXmlItemProperty stores names in
                ' their original case, so matching depends on how containsChild and firstChild
                ' compare names.
                If oXmlItem.containsChild(oProperty.Name.ToLower) Then

                    Dim oXmlItemReaded As XmlItem = oXmlItem.firstChild(oProperty.Name.ToLower)
                    ' Scalars are parsed back with the property's converter. For an array
                    ' property, an entry with no children leaves the current array untouched.
                    If Not oProperty.PropertyType.IsArray Then
                        'Single Value
                        Dim oValue As Object = oProperty.Converter.ConvertFromString(oXmlItemReaded.Value)
                        oProperty.SetValue(oTarget, oValue)

                    ElseIf oXmlItemReaded.Children.Count > 0 Then
                        'Array with Single Values
                        Dim oTargetArray As Object() = CType(Activator.CreateInstance(oProperty.PropertyType, oXmlItemReaded.Children.Count), Object())
                        ' Activator.CreateInstance with an array type and a length builds an empty
                        ' array of that size. For example, three children named "System.String"
                        ' with values a, b and c produce a String array holding a, b and c.
                        For i As Integer = 0 To oXmlItemReaded.Children.Count - 1
                            ' The element type is resolved from the child name written when
                            ' saving. Type.GetType with a name that is not assembly-qualified
                            ' finds only types in the core library or the calling assembly.
                            Dim oArrayItemType As Type = Type.GetType(oXmlItemReaded.Children(i).Name)
                            Dim oConverter As System.ComponentModel.TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(oArrayItemType)
                            Dim oArrayValue As Object = oConverter.ConvertFromString(oXmlItemReaded.Children(i).Value)
                            oTargetArray(i) = oArrayValue
                        Next
                        ' The whole array is replaced in one set, so the property receives the new
                        ' array object and no existing array is modified in place.
                        oProperty.SetValue(oTarget, oTargetArray)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.writeObject()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Get Xml Item of certain Type"

    ''' <summary>
    ''' Returns the merged SybeVelItems group of the tree, or a detached empty item if none exists.
    ''' </summary>
    Public Function getSybeVelItems(xmlRoot As XmlItem) As XmlItem
        Return Me.getEntryGroup(SYBEVEL_ITEMS, xmlRoot)
    End Function

    ''' <summary>
    ''' Returns the merged AutoDataItems group, with the same merging and detached-item behaviour as
    ''' getSybeVelItems.
    ''' </summary>
    Public Function getAutoDataItems(xmlRoot As XmlItem) As XmlItem
        Return Me.getEntryGroup(AUTODATA_ITEMS, xmlRoot)
    End Function

    ''' <summary>
    ''' Merges every group named groupName into the first one and removes the extra groups from
    ''' xmlRoot, so the caller's tree is changed. For example, two SybeVelItems groups holding 3
    ''' and 2 entries leave one group with 5. If no group exists, the returned empty item is not
    ''' attached to xmlRoot, so anything added to it is not kept in the tree.
    ''' </summary>
    Private Function getEntryGroup(groupName As String, xmlRoot As XmlItem) As XmlItem
        If xmlRoot Is Nothing Then Return New XmlItem()
        Dim listItems As List(Of XmlItem) = xmlRoot.filterChildren(groupName)
        If listItems.Count = 0 Then Return New XmlItem()
        Dim xmlItemRoot As XmlItem = listItems(0)
        ' Starting at index 1 keeps the first group as the target that collects the children of
        ' the later groups.
        For i As Integer = 1 To listItems.Count - 1
            For c As Integer = 0 To listItems(i).Children.Count - 1
                xmlItemRoot.Children.Add(listItems(i).Children(c))
            Next
            xmlRoot.Children.Remove(listItems(i))
        Next
        Return xmlItemRoot
    End Function

#End Region

#Region "Load Item to ContextMenu"

    ''' <summary>
    ''' Routes one entry from the SybeVelItems group to its loader by the element name given when it
    ''' was saved. An entry with an unknown name is ignored without a message.
    ''' </summary>
    Public Sub loadSybeVelItem(oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Select Case oXmlItem.Name
            Case ITEM_SchnellSuche
                Me.loadMenuItemSchnellSuche(oXmlItem, oActApp, oActOpt)
            Case ITEM_ActReplace
                Me.loadMenuItemACTReplace(oXmlItem, oActApp, oActOpt)
            Case ITEM_AutoNum
                Me.loadMenuItemAutoNum(oXmlItem, oActApp, oActOpt)
            Case ITEM_AutoData
                Me.loadMenuItemAutoData(oXmlItem, oActApp, oActOpt)
            Case ITEM_UmkreisSuche
                Me.loadMenuItemUmkreisSuche(oXmlItem, oActApp, oActOpt)
            ' The four browser tab names share one loader. The region comes from the element name,
            ' not from stored data.
            Case ITEM_BrowserTabContact
                Me.loadBrowserTabItem(ActGlobal.ActRegion.Contact, oXmlItem, oActApp, oActOpt)
            Case ITEM_BrowserTabGroup
                Me.loadBrowserTabItem(ActGlobal.ActRegion.Group, oXmlItem, oActApp, oActOpt)
            Case ITEM_BrowserTabCompany
                Me.loadBrowserTabItem(ActGlobal.ActRegion.Company, oXmlItem, oActApp, oActOpt)
            Case ITEM_BrowserTabOpportunity
                Me.loadBrowserTabItem(ActGlobal.ActRegion.Opportunity, oXmlItem, oActApp, oActOpt)
            ' Unlike the other cases, this one does not create an object. It fills the one the
            ' manager already holds.
            Case ITEM_ActRemote
                Me.loadActRemote(oXmlItem, oActOpt)
            Case Else
                'Do nothing
        End Select
    End Sub

    ''' <summary>
    ''' Each menu loader follows the same order: create an object bound to the application and the
    ''' manager, apply the stored values, reset ID, then register it with the manager. Any failure
    ''' is shown and nothing is registered.
    ''' </summary>
    Public Sub loadMenuItemSchnellSuche(oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Try
            Dim oSchnellSuche As New MenuItemSchnellSuche(oActApp, oActOpt)
            Me.writeObject(oSchnellSuche, oXmlItem)
            ' ID is set after writeObject, so an ID stored in the file never reaches the
            ' registered item.
            oSchnellSuche.ID = -1
            oActOpt.addSchnellSuche(oSchnellSuche)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadMenuItemSchnellSuche()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub loadMenuItemACTReplace(oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Try
            Dim oActReplace As New MenuItemActReplace(oActApp, oActOpt)
            Me.writeObject(oActReplace, oXmlItem)
            oActReplace.ID = -1
            oActOpt.addActReplace(oActReplace)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadMenuItemACTReplace()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub loadMenuItemAutoNum(oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Try
            Dim oAutoNum As New MenuItemAutoNum(oActApp, oActOpt)
            Me.writeObject(oAutoNum, oXmlItem)
            oAutoNum.ID = -1
            oActOpt.addAutoNum(oAutoNum)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadMenuItemAutoNum()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub loadMenuItemAutoData(oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Try
            Dim oAutoData As New MenuItemAutoData(oActApp, oActOpt)
            Me.writeObject(oAutoData, oXmlItem)
            oAutoData.ID = -1
            oActOpt.addAutoData(oAutoData)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadMenuItemAutoData()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub loadMenuItemUmkreisSuche(oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Try
            Dim oUmkreisSuche As New MenuItemUmkreisSuche(oActApp, oActOpt)
            Me.writeObject(oUmkreisSuche, oXmlItem)
            oUmkreisSuche.ID = -1
            oActOpt.addUmkreisSuche(oUmkreisSuche)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadMenuItemUmkreisSuche()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub loadBrowserTabItem(ByVal oActRegion As ActGlobal.ActRegion, oXmlItem As XmlItem, oActApp As Act.UI.ActApplication, oActOpt As SybeVel5Manager)
        Try
            Dim oBrowserTab As New BrowserTab.BrowserTabItem(oActApp, oActOpt)
            Me.writeObject(oBrowserTab, oXmlItem)
            ' Region and ID are set after writeObject, so they override any stored values. The
            ' region is always the one chosen by loadSybeVelItem from the element name.
            oBrowserTab.ActRegion = oActRegion
            oBrowserTab.ID = -1
            oActOpt.addBrowserTab(oBrowserTab)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadBrowserTabItem()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Applies stored values to the manager's existing remote object instead of creating and
    ''' registering a new one. Loading several such entries therefore overwrites the same object,
    ''' and the last entry wins.
    ''' </summary>
    Public Sub loadActRemote(oXmlItem As XmlItem, oActOpt As SybeVel5Manager)
        Try
            Dim oActRemote As ActRemote.ActRemoteClass
            ' writeObject receives the object returned by getActRemote, so values are applied only
            ' if that call returns the live instance.
            oActRemote = oActOpt.getActRemote()
            Me.writeObject(oActRemote, oXmlItem)
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.loadActRemote()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Fill ListView"

    ''' <summary>
    ''' Adds one ListView group per entry type in a fixed order and fills each group from the
    ''' SybeVelItems group of oXmlRoot. Nothing happens when the list view is Nothing. Every call
    ''' adds a new set of groups, and columns are auto-sized after all items are in.
    ''' </summary>
    Public Sub fillListViewXml(ByVal oListView As System.Windows.Forms.ListView, oXmlRoot As XmlItem)
        Try
            If oListView IsNot Nothing Then

                'Define Catrogoryfinder Groups:
                Dim groupSchnellSuche As New ListViewGroup("GroupSchnellSuche", ITEM_SchnellSuche)
                ' A group must be in the ListView's Groups collection before items can be assigned
                ' to it, so each group is added before it is filled.
                oListView.Groups.Add(groupSchnellSuche)
                fillListViewWithItems(ITEM_SchnellSuche, oXmlRoot, oListView, IconIndex.SchnellSuche, groupSchnellSuche)

                Dim groupACTReplace As New ListViewGroup("GroupACTReplace", ITEM_ActReplace)
                oListView.Groups.Add(groupACTReplace)
                fillListViewWithItems(ITEM_ActReplace, oXmlRoot, oListView, IconIndex.ActReplace, groupACTReplace)

                Dim groupAutoNum As New ListViewGroup("GroupAutoNum", ITEM_AutoNum)
                oListView.Groups.Add(groupAutoNum)
                fillListViewWithItems(ITEM_AutoNum, oXmlRoot, oListView, IconIndex.AutoNum, groupAutoNum)

                ' This header reads "AutoData" rather than the element name "AutoDataMenu" that is
                ' used for filtering.
                Dim groupACTAutoDataMenu As New ListViewGroup("GroupAutoDataMenu", "AutoData")
                oListView.Groups.Add(groupACTAutoDataMenu)
                fillListViewWithItems(ITEM_AutoData, oXmlRoot, oListView, IconIndex.AutoData, groupACTAutoDataMenu)

                Dim groupUmkreisSuche As New ListViewGroup("GroupUmkreisSuche", ITEM_UmkreisSuche)
                oListView.Groups.Add(groupUmkreisSuche)
                fillListViewWithItems(ITEM_UmkreisSuche, oXmlRoot, oListView, IconIndex.UmkreisSuche, groupUmkreisSuche)

                ' The browser tab headers combine a fixed prefix with the region's view name from
                ' ActGlobal, giving four separately headed groups that share one icon.
                Dim groupBrowserTab_Contact As New ListViewGroup("GroupBrowserTabContact", String.Format("BrowserTab ({0})", ActGlobal.getRegionViewName(ActGlobal.ActRegion.Contact)))
                oListView.Groups.Add(groupBrowserTab_Contact)
                fillListViewWithItems(ITEM_BrowserTabContact, oXmlRoot, oListView, IconIndex.BrowserTab, groupBrowserTab_Contact)

                Dim groupBrowserTab_Group As New ListViewGroup("GroupBrowserTabGroup", String.Format("BrowserTab ({0})", ActGlobal.getRegionViewName(ActGlobal.ActRegion.Group)))
                oListView.Groups.Add(groupBrowserTab_Group)
                fillListViewWithItems(ITEM_BrowserTabGroup, oXmlRoot, oListView, IconIndex.BrowserTab, groupBrowserTab_Group)

                Dim groupBrowserTab_Company As New ListViewGroup("GroupBrowserTabCompany", String.Format("BrowserTab ({0})", ActGlobal.getRegionViewName(ActGlobal.ActRegion.Company)))
                oListView.Groups.Add(groupBrowserTab_Company)
                fillListViewWithItems(ITEM_BrowserTabCompany, oXmlRoot, oListView, IconIndex.BrowserTab, groupBrowserTab_Company)

                Dim groupBrowserTab_Opportunity As New ListViewGroup("GroupBrowserTabOpportunity", String.Format("BrowserTab ({0})", ActGlobal.getRegionViewName(ActGlobal.ActRegion.Opportunity)))
                oListView.Groups.Add(groupBrowserTab_Opportunity)
                fillListViewWithItems(ITEM_BrowserTabOpportunity, oXmlRoot, oListView, IconIndex.BrowserTab, groupBrowserTab_Opportunity)

                Dim groupActRemote As New ListViewGroup("GroupACTRemote", ITEM_ActRemote)
                oListView.Groups.Add(groupActRemote)
                fillListViewWithItems(ITEM_ActRemote, oXmlRoot, oListView, IconIndex.ActRemote, groupActRemote)

                'Autosize Columns:
                Me.autosizeListViewColumns(oListView)

            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.fillListViewXml()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a row for every entry under SybeVelItems whose element name equals TypeName. Entries
    ''' with other names, and anything in AutoDataItems, are not listed here.
    ''' </summary>
    Private Sub fillListViewWithItems(ByVal TypeName As String, ByVal oXmlRoot As XmlItem, ByVal oListView As System.Windows.Forms.ListView, ByVal icon As IconIndex, ByVal oListViewGroup As ListViewGroup)
        Try
            ' The fresh manager is used only for getSybeVelItems. That call merges duplicate
            ' groups in oXmlRoot, so the first group pass changes the caller's tree.
            Dim oPrefManager As New PrefManagerXML
            Dim xmlItemGroup As XmlItem = oPrefManager.getSybeVelItems(oXmlRoot)

            ' filterChildren selects entries by exact element name, so a TypeName with no entries
            ' adds no rows, while the group still exists.
            For Each xmlItemClass As XmlItem In xmlItemGroup.filterChildren(TypeName)
                Dim oListViewItem As System.Windows.Forms.ListViewItem = _
                    createListViewItem(xmlItemClass, icon, oListViewGroup)
                ' createListViewItem returns Nothing only after it has shown an error, so a
                ' failing entry is skipped and the remaining rows are still added.
                If oListViewItem IsNot Nothing Then
                    oListView.Items.Add(oListViewItem)
                End If
            Next

        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.fillListViewWithItems()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Create ListViewItem from XmlItem
    ''' </summary>
    ''' <returns>ListView Item</returns>
    Private Function createListViewItem(ByVal oXmlItem As XmlItem, ByVal icon As IconIndex, ByVal oListViewGroup As ListViewGroup) As ListViewItem
        ' The row always has exactly three cells, text, description and created date, so the
        ' columns line up even when an entry lacks Name, Description or the Created attribute.
        Try
            Dim oListViewItem As New ListViewItem
            If oXmlItem IsNot Nothing Then
                ' Tag keeps the source XmlItem, so a row can be mapped back to the entry it was
                ' built from.
                oListViewItem.Tag = oXmlItem
                oListViewItem.Checked = False
                oListViewItem.Group = oListViewGroup
                ' A stored Name property gives the display text. Otherwise the element name, such
                ' as "SchnellSuche", is used.
                If oXmlItem.containsChild("Name") Then
                    oListViewItem.Text = oXmlItem.firstChild("Name").Value
                Else
                    oListViewItem.Text = oXmlItem.Name 'Text (position 0)
                End If
                If oXmlItem.containsChild("Description") Then
                    oListViewItem.SubItems.Add(oXmlItem.firstChild("Description").Value)
                Else
                    oListViewItem.SubItems.Add(String.Empty)
                End If
                ' Created is the attribute stamped by buildXmlItem when the entry was built, shown
                ' as stored text without being parsed.
                If oXmlItem.Attributes.ContainsKey(CREATED) Then
                    oListViewItem.SubItems.Add(oXmlItem.Attributes.Item(CREATED))
                Else
                    oListViewItem.SubItems.Add(String.Empty)
                End If
                ' IconIndex values 1 to 8 are used as positions in the list view's image list.
                oListViewItem.ImageIndex = icon
                oListViewItem.Tag = oXmlItem
            End If
            Return oListViewItem
        Catch ex As System.Exception
            MsgBox("Fehler in ConfigItemLoadSelection.createListViewItem()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only Details view shows columns, so other views are left unchanged.
    ''' </summary>
    Private Sub autosizeListViewColumns(oListView As ListView)
        Try
            If oListView.View = View.Details Then
                With oListView
                    ' A column is resized when any row's text in that column is longer, in
                    ' characters, than its header. For example, the header "Name" (4) against a
                    ' row text "Umkreis 1" (9) triggers it.
                    For c As Integer = 0 To .Columns.Count - 1
                        For i As Integer = 0 To .Items.Count - 1
                            Try
                                If .Items(i).SubItems(c).Text.Length > .Columns(c).Text.Length Then
                                    ' A width of -1 makes the ListView fit the column to its
                                    ' longest item. Exit For stops after the first longer item
                                    ' because one resize already covers all rows.
                                    .Columns(c).Width = -1
                                    ' A row with fewer cells than there are columns throws on the
                                    ' SubItems lookup. The inner catch skips that row, and the
                                    ' scan of the column continues.
                                    Exit For
                                End If
                            Catch ex As Exception
                                'Do nothing
                            End Try
                        Next
                    Next
                End With
            End If
        Catch ex As Exception
            MsgBox("Fehler in PrefManagerXML.autosizeListViewColumns()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region


End Class
