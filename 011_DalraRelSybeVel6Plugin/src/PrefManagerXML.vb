Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Xml
Imports Act.Framework.Objects
Imports System.IO
Imports Act.Shared
Imports Act.Framework
Imports System.Windows.Forms.Design
Imports System.Reflection
Imports Act.UI.Core

Public Class PrefManagerXML
    Implements IHasErrorManager

#Region "Types"
    ''' <summary>
    ''' Specifies the Index of an Icon inside the Imagelist of the Preferences View
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum IconIndex
        ''' <summary>
        ''' Values are image indices in the preferences view's ImageList, so changing one
        ''' changes the icon shown. Index 0 is never used by these items.
        ''' </summary>
        SchnellSuche = 1
        ActReplace = 2
        AutoNum = 3
        AutoData = 4
        UmkreisSuche = 5
        BrowserTab = 6
        ActPlus = 7
        ActRemote = 8
    End Enum
#End Region

#Region "Constants"
    ' Keys for XML Attributes
    Public Const CLASSNAME As String = "ClassName"
    ''' <summary>
    ''' These names are stored in saved files. Renaming one means existing files are no longer
    ''' read back.
    ''' </summary>
    Public Const SYBEVEL_ITEMS As String = "SybeVelItems"
    Public Const AUTODATA_ITEMS As String = "AutoDataItems"
    Public Const SYBEVEL_VERSION As String = "SybeVelVersion"
    Public Const PREFCLASS_VERSION As String = "PrefClassVersion"
    Public Const CREATED As String = "Created"

    ' Keys for XML Items
    Public Const ITEM_SchnellSuche As String = "SchnellSuche"
    Public Const ITEM_ActReplace As String = "ACTReplace"
    Public Const ITEM_AutoNum As String = "AutoNum"
    Public Const ITEM_AutoData As String = "AutoDataMenu"
    Public Const ITEM_UmkreisSuche As String = "UmkreisSuche"
    ''' <summary>
    ''' Each browser tab region has its own element name, which loadSybeVelItem maps to an
    ''' ActRegion.
    ''' </summary>
    Public Const ITEM_BrowserTabContact As String = "BrowserTabContact"
    Public Const ITEM_BrowserTabGroup As String = "BrowserTabGroup"
    Public Const ITEM_BrowserTabCompany As String = "BrowserTabCompany"
    Public Const ITEM_BrowserTabOpportunity As String = "BrowserTabOpportunity"
    'keys for AutoData Items
    Public Const ITEM_ActRemote As String = "ACTRemote"
    Public Const AUTODATA_CONTROL As String = "AutoDataControl"
#End Region

#Region "Properties"
    Private oErrorManager As IErrorManager
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property
#End Region

#Region "Public Functions"
    Public Sub New()
        Try
            If Me.oErrorManager Is Nothing Then
                Me.oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "AutoData"


    Private Function buildXmlItemDesignerProperty(ByVal oDesigner As ControlDesigner, ByVal propertyName As String) As XmlItem
        Dim oXmlItemReturn As New XmlItem
        Try
            ' The indexer returns Nothing for a name the component does not have, and the next
            ' line then throws. The error is shown, and an XmlItem without a name is still
            ' returned and appended by the caller.
            Dim oPropertyDescriptor As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(oDesigner.Component)(propertyName)
            oXmlItemReturn.Name = oPropertyDescriptor.Name

            If oPropertyDescriptor.PropertyType.IsArray = False Then
                Dim oValue = oPropertyDescriptor.GetValue(oDesigner.Component)
                ' PropertyDescriptor.Converter honours a TypeConverterAttribute on the
                ' property and is the same converter writeObject uses to read the value back.
                Dim oConverter As TypeConverter = oPropertyDescriptor.Converter
                ' ConvertToString uses the current culture, so numbers and dates are stored in
                ' the regional format of the saving machine. They are read back with the
                ' current culture of the loading machine.
                oXmlItemReturn.Value = oConverter.ConvertToString(oValue)

            Else
                'handle arrays
                Dim oPropertyValue As Object() = TryCast(oPropertyDescriptor.GetValue(oDesigner.Component), Object())
                ' Only arrays of reference types pass this cast. An Integer() or another
                ' value-type array yields Nothing, and the item gets no children.
                If oPropertyValue IsNot Nothing Then
                    For i = 0 To oPropertyValue.Length - 1
                        Dim oValue = oPropertyValue(i)

                        Dim oConverter As TypeConverter = oPropertyDescriptor.Converter

                        Dim oSubItem As New XmlItem
                        If oValue IsNot Nothing Then
                            oSubItem.Name = oValue.GetType.FullName
                        Else
                            oSubItem.Name = oPropertyDescriptor.PropertyType.FullName.Trim("[]")
                        End If
                        ' Each element is written with the converter of the array property,
                        ' but writeObject reads it back with the converter of the element type
                        ' named in oSubItem.Name.
                        oSubItem.Value = oConverter.ConvertToString(oValue)
                        oXmlItemReturn.Children.Add(oSubItem)
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return oXmlItemReturn
    End Function


    ''' <summary>
    ''' builds a new XmlItem specifically for the sub-control AutoData
    ''' </summary>
    ''' <param name="oDesigner">The parent DesignerControl of the sub-control AutoData</param>
    ''' <remarks></remarks>
    Public Function buildXmlItemAutoData(ByVal oDesigner As ControlDesigner, Optional ByVal oXmlRoot As XmlItem = Nothing) As XmlItem
        Try
            If oXmlRoot Is Nothing Then
                oXmlRoot = New XmlItem
                oXmlRoot.Name = "xml"
            End If

            'check if the root already has an AutoDataItems element
            Dim oItems As List(Of XmlItem) = oXmlRoot.filterChildren(PrefManagerXML.AUTODATA_ITEMS)
            Dim oOutItems As XmlItem
            ' Only the first AutoDataItems element is used. Any further ones stay untouched
            ' until getAutoDataItems merges them.
            If oItems.Count > 0 Then
                oOutItems = oItems(0)
            Else
                'create a new AutoDataItemContainer inside the root
                oOutItems = New XmlItem
                oOutItems.Name = PrefManagerXML.AUTODATA_ITEMS
                ' Version and Created are set only when the container is new. An existing
                ' container keeps its first values.
                oOutItems.Attributes.Add(PrefManagerXML.SYBEVEL_VERSION, Assembly.GetExecutingAssembly().GetName.Version.ToString)
                ' Date.Now.ToString uses the current culture, so the Created text depends on
                ' regional settings. It is shown as-is in the list view's third column.
                oOutItems.Attributes.Add(PrefManagerXML.CREATED, Date.Now.ToString)
                oXmlRoot.Children.Add(oOutItems)
            End If

            'check if a designer is given
            If oDesigner Is Nothing Then
                Return oXmlRoot
            End If
            If oDesigner.Component Is Nothing Then
                Return oXmlRoot
            End If

            'create the xml of the control AutoDataControl:
            Dim oItem As New XmlItem
            oItem.Name = PrefManagerXML.AUTODATA_CONTROL
            oItem.Attributes.Add(PrefManagerXML.CREATED, Date.Now.ToString)
            oItem.Attributes.Add(PrefManagerXML.CLASSNAME, oDesigner.Component.GetType.FullName)
            ' The version is fixed here rather than read from a PrefClassAttribute as in
            ' buildXmlItem.
            oItem.Attributes.Add(PrefManagerXML.PREFCLASS_VERSION, "1.0")
            oItem.Attributes.Add(PrefManagerXML.SYBEVEL_VERSION, Assembly.GetExecutingAssembly().GetName.Version.ToString)

            oOutItems.Children.Add(oItem)

            ' These names must match the component's properties exactly. Each missing one
            ' shows an error box and adds an empty child.
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Source"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "SourceComment"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "TargetFields"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "MsgText"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Picklist"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Multiple"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "Expandable"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "OverwriteAlways"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "CopyToClipboard"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "ShowMsgBox"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "PositionMode"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "FlatStyle"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "AutoDataText"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "TextAlign"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "AutoDataFormSize"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "TooltipText"))
            oItem.Children.Add(buildXmlItemDesignerProperty(oDesigner, "RefreshLoadedViews"))
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return oXmlRoot
    End Function


#End Region


    ''' <summary>
    ''' load the XML data from a XmlFile with the given path
    ''' </summary>
    ''' <param name="XmlFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function loadXML(ByVal XmlFilePath As String) As XmlItem
        Dim oRead As XmlReader = Nothing
        Dim oXmlReaderSettings As New XmlReaderSettings
        oXmlReaderSettings.CheckCharacters = True
        ' The Created and SybeVelVersion comments that writeXML adds are dropped here and
        ' never reach the XmlItem.
        oXmlReaderSettings.IgnoreComments = True
        oXmlReaderSettings.IgnoreWhitespace = True
        oXmlReaderSettings.CloseInput = True
        Try
            oRead = XmlReader.Create(XmlFilePath, oXmlReaderSettings)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        ' If XmlReader.Create failed, oRead is Nothing. The overload below then fails on Read,
        ' reports the error and returns an empty XmlItem.
        Return loadXML(oRead)
    End Function

    ''' <summary>
    ''' load the XML data from a stream
    ''' </summary>
    ''' <param name="oStream"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function loadXML(ByVal oStream As Stream) As XmlItem
        Dim oRead As XmlReader = Nothing
        Dim oXmlReaderSettings As New XmlReaderSettings
        oXmlReaderSettings.CheckCharacters = True
        oXmlReaderSettings.IgnoreComments = True
        oXmlReaderSettings.IgnoreWhitespace = True
        oXmlReaderSettings.CloseInput = True
        Try
            oRead = XmlReader.Create(oStream, oXmlReaderSettings)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return loadXML(oRead)
    End Function

    ''' <summary>
    ''' tries to load the XML data from the specified XmlReader and builds an XmlItem
    ''' </summary>
    ''' <param name="oXMLReader"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function loadXML(ByVal oXMLReader As XmlReader) As XmlItem
        Dim oReturn As New XmlItem
        Try
            ' The Using block disposes the reader passed in. Both overloads above set
            ' CloseInput, so the file or the caller's stream is closed as well.
            Using oReader As XmlReader = oXMLReader
                While oReader.Read
                    Select Case oReader.NodeType
                        Case XmlNodeType.Element
                            ' readXmlElement consumes the element up to and including its end
                            ' tag, so this loop only sees nodes at document level.
                            oReturn.Children.Add(readXmlElement(oReader))
                        Case XmlNodeType.Text
                            oReturn.Value = oReader.ReadString
                        Case XmlNodeType.EndElement

                            Return oReturn
                        Case XmlNodeType.XmlDeclaration
                            ' The declaration node is named "xml", the same name the build
                            ' functions give a new root. Its version, encoding and standalone
                            ' values become the root's attributes.
                            oReturn.Name = oReader.Name
                            Dim sKey As String
                            Dim sValue As String
                            While oReader.MoveToNextAttribute
                                sKey = oReader.Name
                                sValue = oReader.Value
                                oReturn.Attributes.Add(sKey, sValue)
                            End While
                    End Select
                End While
            End Using
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try

        Return oReturn
    End Function

    ''' <summary>
    ''' Writes an xml file into the specified path
    ''' </summary>
    ''' <param name="XmlFilePath"></param>
    ''' <param name="oXmlRoot"></param>
    ''' <remarks></remarks>
    Public Sub writeXML(ByVal XmlFilePath As String, ByVal oXmlRoot As XmlItem)
        Try
            Dim xwSetting As New XmlWriterSettings
            xwSetting.CheckCharacters = True
            xwSetting.CloseOutput = True
            xwSetting.Indent = True
            xwSetting.IndentChars = "    "
            ' Encoding.Unicode writes UTF-16 with a byte order mark.
            xwSetting.Encoding = Encoding.Unicode

            Using oXWriter As XmlWriter = XmlWriter.Create(XmlFilePath, xwSetting)
                ' True adds standalone="yes" to the declaration, which loadXML reads back as a
                ' root attribute.
                oXWriter.WriteStartDocument(True)
                oXWriter.WriteComment("Created: " & Date.Now.ToString)
                oXWriter.WriteComment("SybeVelVersion: " & Assembly.GetExecutingAssembly().GetName.Version.ToString)

                ' Only the root's children are written; the root's own name and attributes are
                ' not. On load, they come back from the XML declaration instead.
                For Each oXmlItem As XmlItem In oXmlRoot.Children
                    oXWriter.WriteStartElement(oXmlItem.Name)
                    For Each sKey As String In oXmlItem.Attributes.Keys
                        oXWriter.WriteAttributeString(sKey, oXmlItem.Attributes(sKey))
                    Next
                    'go through all children of the current element
                    For Each oChild As XmlItem In oXmlItem.Children
                        writeXmlChild(oXWriter, oChild)
                    Next

                    '8.1.10: alway use element values
                    If oXmlItem.Children.Count = 0 Then
                        ' Only leaf items get a text value. A Value set on an item that has
                        ' children is not written.
                        oXWriter.WriteValue(oXmlItem.Value)
                    End If

                    oXWriter.WriteEndElement()
                Next
                oXWriter.WriteEndDocument()
                oXWriter.Close()
            End Using
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' a recursive function that writes an Xml item and all its children into the XmlWriter
    ''' </summary>
    ''' <param name="xw"></param>
    ''' <param name="oXmlItem"></param>
    ''' <remarks></remarks>
    Private Sub writeXmlChild(ByVal xw As XmlWriter, ByVal oXmlItem As XmlItem)
        Try
            xw.WriteStartElement(oXmlItem.Name)
            For Each sKey As String In oXmlItem.Attributes.Keys
                xw.WriteAttributeString(sKey, oXmlItem.Attributes(sKey))
            Next
            For Each oChild As XmlItem In oXmlItem.Children
                writeXmlChild(xw, oChild)
            Next

            '8.1.10: alway use element values
            If oXmlItem.Children.Count = 0 Then
                xw.WriteValue(oXmlItem.Value)
            End If

            xw.WriteEndElement()

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' reads the contents of an xml element into an XmlItem and starts recursion if the end has not been reached yet. If the end of the current element is reached it returns itself to the calling function
    ''' </summary>
    ''' <param name="xr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function readXmlElement(ByVal xr As XmlReader) As XmlItem
        Dim oXmlItemReturn As New XmlItem
        Try
            oXmlItemReturn.Name = xr.Name

            Dim sKey As String
            Dim sValue As String
            ' MoveToNextAttribute leaves the reader on the last attribute; MoveToElement goes
            ' back to the element, so a self-closing one ends here. The Read below moves on to
            ' the element's content.
            While xr.MoveToNextAttribute
                sKey = xr.Name
                sValue = xr.Value
                oXmlItemReturn.Attributes.Add(sKey, sValue)
            End While
            xr.MoveToElement()
            If xr.IsEmptyElement Then Return oXmlItemReturn
            While xr.Read
                Select Case xr.NodeType
                    Case XmlNodeType.Element
                        oXmlItemReturn.Children.Add(readXmlElement(xr))
                    Case XmlNodeType.Text
                        oXmlItemReturn.Value = xr.Value
                    Case XmlNodeType.EndElement
                        Return oXmlItemReturn
                End Select
            End While
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return oXmlItemReturn
    End Function

    ''' <summary>
    ''' creates the xml data of a single property within an XmlItem
    ''' </summary>
    ''' <param name="oPropertyInfo"></param>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function buildXmlItemProperty(ByVal oPropertyInfo As PropertyInfo, ByVal obj As Object) As XmlItem
        Dim oXmlItemReturn As New XmlItem
        Try
            If oPropertyInfo Is Nothing Then Return oXmlItemReturn
            If obj Is Nothing Then Return oXmlItemReturn

            oXmlItemReturn.Name = oPropertyInfo.Name


            If oPropertyInfo.PropertyType.IsArray = False Then
                Dim oValue = oPropertyInfo.GetValue(obj, Nothing)
                ' The converter comes from the property type, so a TypeConverterAttribute on
                ' the property itself is ignored here. writeObject reads the value back with
                ' PropertyDescriptor.Converter, which honours that attribute.
                Dim oConverter As TypeConverter = TypeDescriptor.GetConverter(oPropertyInfo.PropertyType)
                oXmlItemReturn.Value = oConverter.ConvertToString(oValue)
            Else
                'handle arrays
                Dim oPropertyValue As Object() = TryCast(oPropertyInfo.GetValue(obj, Nothing), Object())
                ' As in buildXmlItemDesignerProperty, only reference-type arrays pass this
                ' cast. Value-type arrays are stored without children.
                If oPropertyValue IsNot Nothing Then
                    For i = 0 To oPropertyValue.Length - 1
                        Dim oValue = oPropertyValue(i)

                        Dim oConverter As TypeConverter = TypeDescriptor.GetConverter(oPropertyInfo.PropertyType)

                        Dim oSubItem As New XmlItem
                        If oValue IsNot Nothing Then
                            oSubItem.Name = oValue.GetType.FullName
                        Else
                            oSubItem.Name = oPropertyInfo.PropertyType.FullName.Trim("[]")
                        End If
                        oSubItem.Value = oConverter.ConvertToString(oValue)
                        oXmlItemReturn.Children.Add(oSubItem)
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return oXmlItemReturn
    End Function

    ''' <summary>
    ''' builds a new XmlItem specifically for the specified child of an object
    ''' </summary>
    ''' <param name="TypeName">The Type of the XmlItem, example: "MenuItemSchnellSuche"</param>
    ''' <param name="obj">the object whose preference properties are written into the XmlItem. If its class has no PrefClassAttribute the function simply returns the given XmlRoot as it is.</param>
    ''' <remarks></remarks>
    Public Function buildXmlItem(ByVal TypeName As String, ByVal obj As Object, Optional ByVal oXmlRoot As XmlItem = Nothing) As XmlItem
        Try
            If oXmlRoot Is Nothing Then
                oXmlRoot = New XmlItem
                oXmlRoot.Name = "xml"
            End If

            'check if the root already has an SybeVelItems element
            Dim oItems As List(Of XmlItem) = oXmlRoot.filterChildren(PrefManagerXML.SYBEVEL_ITEMS)
            Dim oOutItems As XmlItem
            If oItems.Count > 0 Then
                oOutItems = oItems(0)
            Else
                'create a new SybeVelItemContainer inside the root
                oOutItems = New XmlItem
                oOutItems.Name = PrefManagerXML.SYBEVEL_ITEMS
                oOutItems.Attributes.Add(PrefManagerXML.SYBEVEL_VERSION, Assembly.GetExecutingAssembly().GetName.Version.ToString)
                oOutItems.Attributes.Add(PrefManagerXML.CREATED, Date.Now.ToString)
                oXmlRoot.Children.Add(oOutItems)
            End If

            'check if a class type is given
            If obj Is Nothing Then
                Return oXmlRoot
            End If

            'create the xml of the child:
            Dim oType As Type = obj.GetType
            ' With inherit set to False, a subclass gets no PrefClassAttribute from its base
            ' class. It is not saved unless it carries its own attribute; the same applies to
            ' PrefOptionAttribute on properties below.
            Dim oAttributes() As Object = oType.GetCustomAttributes(GetType(PrefClassAttribute), False)
            ' The container added above stays in oXmlRoot even when obj is skipped here. The
            ' caller always gets a root with an SybeVelItems element.
            If oAttributes Is Nothing OrElse oAttributes.Length < 1 Then Return oXmlRoot

            Dim oRawClassAttribute As PrefClassAttribute = TryCast(oAttributes(0), PrefClassAttribute)
            If oRawClassAttribute Is Nothing Then Return oXmlRoot


            Dim oItem As New XmlItem
            oItem.Name = TypeName

            oItem.Attributes.Add(PrefManagerXML.CREATED, Date.Now.ToString)
            oItem.Attributes.Add(PrefManagerXML.CLASSNAME, oType.FullName)
            oItem.Attributes.Add(PrefManagerXML.PREFCLASS_VERSION, oRawClassAttribute.PrefClassVersion)
            oItem.Attributes.Add(PrefManagerXML.SYBEVEL_VERSION, Assembly.GetExecutingAssembly().GetName.Version.ToString)

            ' The item is attached before its properties are read. If a getter throws, the
            ' outer catch leaves a partly filled item in the tree.
            oOutItems.Children.Add(oItem)


            'go through all properties and add them as children into the XmlItem 
            Dim oProperties As PropertyInfo() = oType.GetProperties()
            For i As Integer = 0 To oProperties.Length - 1
                oAttributes = oProperties(i).GetCustomAttributes(GetType(PrefOptionAttribute), False)
                If oAttributes Is Nothing OrElse oAttributes.Length < 1 Then Continue For

                Dim oRawOptionAttribute As PrefOptionAttribute = TryCast(oAttributes(0), PrefOptionAttribute)
                ' SyncPriority is tested as a bit set. A property is saved when any of
                ' NormalData, beforeWrite or beforeRead is set, and skipped otherwise.
                If oRawOptionAttribute Is Nothing OrElse (oRawOptionAttribute.SyncPriority And (PrefOptionAttribute.SyncType.NormalData Or PrefOptionAttribute.SyncType.beforeWrite Or PrefOptionAttribute.SyncType.beforeRead)) = 0 Then Continue For

                If oProperties(i).CanRead Then
                    oItem.Children.Add(buildXmlItemProperty(oProperties(i), obj))
                Else
                    ' One message box appears for every unreadable option property.
                    MsgBox(String.Format(ResPreferences.PropertyNotReadable, oProperties(i).Name))
                    Continue For
                End If
            Next

        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return oXmlRoot
    End Function

    ''' <summary>
    ''' use a xml object to load data from an xml file into an object
    ''' </summary>
    ''' <param name="oTarget"></param>
    ''' <param name="oXmlItem"></param>
    ''' <remarks></remarks>
    Public Sub writeObject(ByRef oTarget As Object, ByVal oXmlItem As XmlItem)
        Try
            For Each oProperty As System.ComponentModel.PropertyDescriptor In System.ComponentModel.TypeDescriptor.GetProperties(oTarget)
                ' The lookup key is the lower-cased property name, but the builders store the
                ' property name with its original casing. Whether a stored value is found
                ' therefore depends on how containsChild and firstChild compare names.
                If oXmlItem.containsChild(oProperty.Name.ToLower) Then
                    Dim oItem As XmlItem = oXmlItem.firstChild(oProperty.Name.ToLower)
                    If oProperty.PropertyType.IsArray = False Then
                        Dim oValue = oProperty.Converter.ConvertFromString(oItem.Value)
                        ' A failing conversion, or SetValue on a read-only property, throws
                        ' into the outer catch. Every property after it in the loop is then
                        ' left unset.
                        oProperty.SetValue(oTarget, oValue)
                    Else
                        'handle arrays
                        If oItem.Children.Count > 0 Then
                            ' The new array has one element per stored child, filled by index
                            ' below.
                            Dim oNewArray As Object() = Activator.CreateInstance(oProperty.PropertyType, oItem.Children.Count)
                            Dim oValue
                            Dim oType As Type
                            For i As Integer = 0 To oItem.Children.Count - 1
                                ' A type name that is not assembly-qualified is resolved only
                                ' in the executing assembly or mscorlib. For any other element
                                ' type, Type.GetType returns Nothing and GetConverter throws.
                                ' The outer catch then ends the whole loop, so the remaining
                                ' properties of oTarget stay unset.
                                oType = Type.GetType(oItem.Children(i).Name)
                                Dim oConverter As TypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(oType)
                                oValue = oConverter.ConvertFromString(oItem.Children(i).Value)
                                oNewArray(i) = oValue
                            Next
                            oProperty.SetValue(oTarget, oNewArray)
                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' tries to return a list of all child items with the name SybeVelItems. It will combine all items to a single XmlItem. If this is not possible the function returns an empty XmlItem
    ''' </summary>
    ''' <param name="xmlRoot"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getSybeVelItems(ByVal xmlRoot As XmlItem) As XmlItem
        Return getEntryGroup(PrefManagerXML.SYBEVEL_ITEMS, xmlRoot)
    End Function

    Public Function getAutoDataItems(ByVal xmlRoot As XmlItem) As XmlItem
        Return getEntryGroup(PrefManagerXML.AUTODATA_ITEMS, xmlRoot)
    End Function

    Private Function getEntryGroup(ByVal groupName As String, ByVal xmlRoot As XmlItem) As XmlItem
        If xmlRoot Is Nothing Then
            ' With no root, or no matching group, a new detached XmlItem is returned. Children
            ' added to it do not reach any tree.
            Return New XmlItem
        End If

        Dim oItems As List(Of XmlItem) = xmlRoot.filterChildren(groupName)
        If oItems.Count = 0 Then
            Return New XmlItem
        End If

        ' The first group is returned as the live instance from the tree, so changes made to
        ' it also change xmlRoot.
        Dim oReturn As XmlItem = oItems(0)
        ' Later groups are merged into the first one and removed from xmlRoot. For example,
        ' two SybeVelItems with 2 and 3 children leave a single group with 5. A second call
        ' finds one group and changes nothing.
        For i As Integer = 1 To oItems.Count - 1
            For j As Integer = 0 To oItems(i).Children.Count - 1
                oReturn.Children.Add(oItems(i).Children(j))
            Next
            xmlRoot.Children.Remove(oItems(i))
        Next

        Return oReturn
    End Function

#End Region

#Region "build ACT Optimum Items from Xml"

#Region "AutoData"
    ''' <summary>
    ''' loads the MenuItemAutoData with the specifed values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Function getMenuItemAutoData(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager) As MenuItemAutoData
        Dim oRawItem As MenuItemAutoData = Nothing
        Try
            ' Returns Nothing for any other element name. Unlike loadMenuItemAutoData, the
            ' item is not added to oActOpt.
            If oXmlItem.Name = PrefManagerXML.ITEM_AutoData Then
                oRawItem = New MenuItemAutoData(oActApp, oActOpt)
                Me.writeObject(oRawItem, oXmlItem)

                ' Set after writeObject, overwriting any stored ID.
                oRawItem.ID = -1
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
        Return oRawItem
    End Function
#End Region

    ''' <summary>
    ''' loads the MenuItem with the specified values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadSybeVelItem(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        ' Element names not listed here are skipped without a message. Each loader catches its
        ' own errors, so one bad entry does not stop a caller looping over many.
        Select Case oXmlItem.Name
            Case PrefManagerXML.ITEM_SchnellSuche
                loadMenuItemSchnellSuche(oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_ActReplace
                loadMenuItemACTReplace(oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_AutoNum
                loadMenuItemAutoNum(oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_AutoData
                loadMenuItemAutoData(oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_UmkreisSuche
                loadMenuItemUmkreisSuche(oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_BrowserTabContact
                loadBrowserTabItem(ActGlobal.ActRegion.Contact, oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_BrowserTabGroup
                loadBrowserTabItem(ActGlobal.ActRegion.Group, oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_BrowserTabCompany
                loadBrowserTabItem(ActGlobal.ActRegion.Company, oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_BrowserTabOpportunity
                loadBrowserTabItem(ActGlobal.ActRegion.Opportunity, oXmlItem, oActApp, oActOpt)
            Case PrefManagerXML.ITEM_ActRemote
                loadActRemote(oXmlItem, oActOpt)
        End Select
    End Sub

    ''' <summary>
    ''' loads the MenuItemSchnellSuche with the specified values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadMenuItemSchnellSuche(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        Try
            Dim oRawItem As New MenuItemSchnellSuche(oActApp, oActOpt)
            Me.writeObject(oRawItem, oXmlItem)
            ' ID is set after writeObject, so an ID stored in the XML never survives loading.
            ' Every loader here passes the item to oActOpt with ID -1.
            oRawItem.ID = -1
            oActOpt.addSchnellSuche(oRawItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' loads the MenuItemActReplace with the specified values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadMenuItemACTReplace(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        Try
            Dim oRawItem As New MenuItemActReplace(oActApp, oActOpt)
            Me.writeObject(oRawItem, oXmlItem)
            oRawItem.ID = -1
            oActOpt.addActReplace(oRawItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' loads the AutoNumMenuItem with the specified values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadMenuItemAutoNum(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        Try
            Dim oRawItem As New MenuItemAutoNum(oActApp, oActOpt)
            Me.writeObject(oRawItem, oXmlItem)
            oRawItem.ID = -1
            oActOpt.addAutoNum(oRawItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' loads the AutoDataMenuItem with the specified values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadMenuItemAutoData(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        Try
            Dim oRawItem As New MenuItemAutoData(oActApp, oActOpt)
            Me.writeObject(oRawItem, oXmlItem)
            oRawItem.ID = -1
            oActOpt.addAutoData(oRawItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub


    ''' <summary>
    ''' loads the MenuItemUmkreisSuche with the specified values from the Xml
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadMenuItemUmkreisSuche(ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        Try
            Dim oRawItem As New MenuItemUmkreisSuche(oActApp, oActOpt)
            Me.writeObject(oRawItem, oXmlItem)
            oRawItem.ID = -1
            oActOpt.addUmkreisSuche(oRawItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' loads the BrowserTabMenuItem with the specified values from the Xml to the specified tab in ACT
    ''' </summary>
    ''' <param name="oXmlItem"></param>
    ''' <param name="oActApp"></param>
    ''' <param name="oActOpt"></param>
    ''' <remarks></remarks>
    Public Sub loadBrowserTabItem(ByVal oActRegion As ActGlobal.ActRegion, ByVal oXmlItem As XmlItem, ByVal oActApp As Act.UI.ActApplication, ByVal oActOpt As SybeVelManager)
        Try
            Dim oRawItem As New BrowserTab.BrowserTabItem(oActApp, oActOpt)
            Me.writeObject(oRawItem, oXmlItem)
            ' Set after writeObject, so the region always follows the element name mapped in
            ' loadSybeVelItem, not a value stored in the XML.
            oRawItem.ActRegion = oActRegion
            oRawItem.ID = -1
            oActOpt.addBrowserTab(oRawItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub loadActRemote(ByVal oXmlItem As XmlItem, ByVal oActOpt As SybeVelManager)
        Try
            ' The settings are written into the object held by oActOpt. No new object is
            ' created and no ID is reset, unlike the menu item loaders.
            Dim oRawItem As ActRemote.ActRemoteClass = oActOpt.getActRemote()
            Me.writeObject(oRawItem, oXmlItem)
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub


#End Region

#Region "ListView"

    ''' <summary>
    ''' fills the entries for WXP ListViews
    ''' </summary>
    ''' <param name="oListView">The ListView that has the type ListView</param>
    ''' <param name="oXmlRoot">The root where the entries are stored within XmlItemContainers</param>
    ''' <remarks></remarks>
    Public Sub fillListViewXml(ByVal oListView As System.Windows.Forms.ListView, ByVal oXmlRoot As XmlItem)
        Try
            If oListView IsNot Nothing Then
                Dim oGroup As System.Windows.Forms.ListViewGroup

                ' Groups are added on every call and no items are cleared. Refilling the same
                ' ListView needs its Groups and Items emptied first.
                oGroup = New System.Windows.Forms.ListViewGroup("GroupSchnellSuche", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.SchnellSuche))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_SchnellSuche, oXmlRoot, oListView, PrefManagerXML.IconIndex.SchnellSuche, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupACTReplace", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.ACTReplace))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_ActReplace, oXmlRoot, oListView, PrefManagerXML.IconIndex.ActReplace, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupAutoNum", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoNum))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_AutoNum, oXmlRoot, oListView, PrefManagerXML.IconIndex.AutoNum, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupAutoDataMenu", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.AutoData))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_AutoData, oXmlRoot, oListView, PrefManagerXML.IconIndex.AutoData, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupUmkreisSuche", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.UmkreisSuche))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_UmkreisSuche, oXmlRoot, oListView, PrefManagerXML.IconIndex.UmkreisSuche, oGroup)

                '###############  BrowserTab
                oGroup = New System.Windows.Forms.ListViewGroup("GroupBrowserTabContact", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(ActGlobal.ActRegion.Contact)))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_BrowserTabContact, oXmlRoot, oListView, PrefManagerXML.IconIndex.BrowserTab, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupBrowserTabGroup", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(ActGlobal.ActRegion.Group)))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_BrowserTabGroup, oXmlRoot, oListView, PrefManagerXML.IconIndex.BrowserTab, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupBrowserTabCompany", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(ActGlobal.ActRegion.Company)))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_BrowserTabCompany, oXmlRoot, oListView, PrefManagerXML.IconIndex.BrowserTab, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupBrowserTabOpportunity", String.Format("{0} ({1})", MSGlobal.GetModuleDisplayName(MSGlobal.enmModule.BrowserTab), ActGlobal.getRegionViewName(ActGlobal.ActRegion.Opportunity)))
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_BrowserTabOpportunity, oXmlRoot, oListView, PrefManagerXML.IconIndex.BrowserTab, oGroup)

                oGroup = New System.Windows.Forms.ListViewGroup("GroupACTRemote", ResSybeVel.dnACTRemote)
                oListView.Groups.Add(oGroup)
                fillListViewWithItems(PrefManagerXML.ITEM_ActRemote, oXmlRoot, oListView, PrefManagerXML.IconIndex.ActRemote, oGroup)

                ' Runs after every group is filled, so the widths take all entries into
                ' account.
                autosizeListViewColumns(oListView)
            End If
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' fill the ListView with all items from the specific group in the Xml
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fillListViewWithItems(ByVal TypeName As String, ByVal oXmlRoot As XmlItem, ByVal oListView As System.Windows.Forms.ListView, ByVal icon As PrefManagerXML.IconIndex, ByVal oListViewGroup As System.Windows.Forms.ListViewGroup)
        Try
            'fill the listview with items
            Dim oPrefXML As New PrefManagerXML
            ' Each call merges duplicate SybeVelItems containers in oXmlRoot in place. Only
            ' SybeVelItems is searched: entries under AutoDataItems are never listed, and
            ' ACTRemote entries appear only when stored inside SybeVelItems.
            Dim oSybeVelItems As XmlItem = oPrefXML.getSybeVelItems(oXmlRoot)

            For Each oXmlItem As XmlItem In oSybeVelItems.filterChildren(TypeName)
                Dim oListViewItem As System.Windows.Forms.ListViewItem = createListViewItem(oXmlItem, icon, oListViewGroup)
                If oListViewItem IsNot Nothing Then
                    oListView.Items.Add(oListViewItem)
                End If
            Next
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' creates a new list view item for a ListView
    ''' </summary>
    ''' <param name="oXmlItem">the xml item that shall be viewed inside the listview</param>
    ''' <param name="icon">the icon that shall be viewed for the item</param>
    ''' <param name="oListViewGroup">the ListViewGroup</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createListViewItem(ByVal oXmlItem As XmlItem, ByVal icon As PrefManagerXML.IconIndex, ByVal oListViewGroup As System.Windows.Forms.ListViewGroup) As System.Windows.Forms.ListViewItem
        Try

            Dim oLVI As New System.Windows.Forms.ListViewItem
            If oXmlItem IsNot Nothing Then
                ' Tag keeps the XmlItem, so the entry stays linked to its stored data.
                oLVI.Tag = oXmlItem

                oLVI.Checked = False
                oLVI.Group = oListViewGroup

                'column name
                If oXmlItem.containsChild("Name") Then
                    ' The text is the stored Name value, or the element name when there is
                    ' none. Description and Created fill the second and third columns in that
                    ' order, which autosizeListViewColumns matches by index.
                    oLVI.Text = oXmlItem.firstChild("Name").Value
                Else
                    oLVI.Text = oXmlItem.Name
                End If
                'column Menu Label / Query Name
                If oXmlItem.containsChild("Description") Then
                    oLVI.SubItems.Add(oXmlItem.firstChild("Description").Value)
                Else
                    oLVI.SubItems.Add(String.Empty)
                End If

                '3rd column created
                If oXmlItem.Attributes.ContainsKey(CREATED) Then
                    oLVI.SubItems.Add(oXmlItem.Attributes(CREATED))
                Else
                    oLVI.SubItems.Add(String.Empty)
                End If

                ' The enum value is used directly as the ImageList index.
                oLVI.ImageIndex = icon

                oLVI.Tag = oXmlItem
            End If

            Return oLVI
        Catch ex As Exception
            ErrorMsgBox(ex)
            ' Returns Nothing on error, and fillListViewWithItems skips such entries.
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' autosize all columns to the width of the longest entry inside the column
    ''' </summary>
    ''' <param name="oListView">the corresponding ListView</param>
    ''' <remarks></remarks>
    Private Sub autosizeListViewColumns(ByVal oListView As System.Windows.Forms.ListView)
        Try
            ' Columns are sized only in Details view, the only view that shows them.
            If oListView.View <> System.Windows.Forms.View.Details Then
                Return
            End If

            With oListView
                For i As Integer = 0 To .Columns.Count - 1
                    For j As Integer = 0 To .Items.Count - 1
                        Try
                            ' An item with fewer subitems than columns throws here. The inner
                            ' catch ignores it and the next item is checked. A column whose
                            ' header is longer than every entry keeps its width.
                            If .Items(j).SubItems(i).Text.Length > .Columns(i).Text.Length Then
                                ' Width -1 sizes the column to its longest item, so one longer
                                ' entry is enough and the inner loop stops.
                                .Columns(i).Width = -1
                                Exit For
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next
            End With
        Catch ex As Exception
            ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

End Class
