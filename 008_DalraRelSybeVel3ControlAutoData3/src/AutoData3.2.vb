' Provides a toolbar-style button control that computes a value from a configured snippet of VB
' code and writes it into fields of the current record in the host application. A click runs in a
' fixed order: it checks registration, works out the record region from the current view name, and
' builds and runs the script through calcSource. It may then let the user choose from a picklist,
' and finally hands the output to displayOutput. Each stage sets the shared m_Error flag or
' returns Nothing to stop the chain. The region, the host application and the AutoDataScript
' helper are set up on Load. The ICustomTypeDescriptor members expose a filtered, globalized
' property list to the designer.
Imports System.ComponentModel

Imports Act.UI
Imports Act.Framework
Imports DalraRel.SybeVel6.Plugin
Imports Act.Framework.MutableEntities

<Act.Shared.ComponentModel.CustomControlAttribute(True), _
 System.ComponentModel.Designer(GetType(AutoDataDesigner)), _
 Act.Shared.ComponentModel.LayoutToolboxItemFriendlyName(), _
 Act.Shared.ComponentModel.Tabable(True)> Partial Public Class AutoData3
    Inherits System.Windows.Forms.UserControl
    Implements IAutoData
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Returns the field descriptor for sField from the framework collection that matches lRegion,
    ''' with each collection doing its own lookup. It returns Nothing when the application is
    ''' missing, the name is null or empty, or the region matches none of the four cases, such as
    ''' Unknown. Exceptions are shown in a message box, and the function then also returns Nothing.
    ''' </summary>
    Friend Function getField(ByRef m_ACTApp As Act.UI.ActApplication, ByVal lRegion As ActGlobal.ActRegion, _
                                    ByVal sField As String) As MutableEntityFieldDescriptor
        Try

            ' The ByRef parameter m_ACTApp hides the field of the same name, so only the instance
            ' the caller passes is used here.
            If m_ACTApp IsNot Nothing AndAlso Not String.IsNullOrEmpty(sField) Then
                Select Case lRegion
                    Case ActGlobal.ActRegion.Contact : Return m_ACTApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                    Case ActGlobal.ActRegion.Group : Return m_ACTApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                    Case ActGlobal.ActRegion.Company : Return m_ACTApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
                    Case ActGlobal.ActRegion.Opportunity : Return m_ACTApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptor(sField, True)
                End Select
            End If
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.getField()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches Fields in order and returns the internal Name of the first descriptor whose
    ''' DisplayName equals sField exactly. It returns an empty string when Fields is Nothing, when
    ''' nothing matches, or when an exception is caught. For example, a descriptor with DisplayName
    ''' "City" and Name "CITY_1" turns "City" into "CITY_1".
    ''' </summary>
    Friend Function getFieldFullName(ByVal sField As String, ByRef Fields() As MutableEntityFieldDescriptor) As String
        Try
            If (Fields IsNot Nothing) Then
                For Each oField As MutableEntityFieldDescriptor In Fields
                    If oField.DisplayName = sField Then
                        Return oField.Name
                    End If
                Next

            End If
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.getFieldFullName()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
        Return String.Empty
    End Function

#Region " IAutoData "
    ''' <summary>
    ''' Holds the region last worked out by getACTRegion on Load, or by the view-name check in
    ''' cmdAutoData_Click.
    ''' </summary>
    Friend ReadOnly Property ActRegion() As ActGlobal.ActRegion Implements IAutoData.ActRegion
        Get
            Return m_oActRegion
        End Get
    End Property

    ''' <summary>
    ''' Gives callers of the interface the inner button, so they can reach its state, such as
    ''' Enabled, which getACTAppAndACTOpt toggles.
    ''' </summary>
    Public ReadOnly Property Button() As System.Windows.Forms.Button Implements IAutoData.Button
        Get
            Return cmdAutoData
        End Get
    End Property

    ''' <summary>
    ''' Uses the control's designer Name as its identifier.
    ''' </summary>
    Public ReadOnly Property AutoDataName() As String Implements IAutoData.AutoDataName
        Get
            Return Me.Name
        End Get
    End Property
#End Region

#Region " ICustomTypeDescriptor "
    ''' <summary>
    ''' Each ICustomTypeDescriptor member passes True for noCustomTypeDesc, so TypeDescriptor reads
    ''' the class's reflected metadata rather than calling back into this descriptor, which would
    ''' recurse.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Overridable Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Overridable Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Overridable Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Overridable Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Overridable Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Overridable Function GetEditor(ByVal editorBaseType As System.Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Overridable Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Overridable Function GetEvents(ByVal attributes() As System.Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    ''' <summary>
    ''' Builds the property list once. It takes every reflected property, drops those that
    ''' filterProperties rejects and wraps the rest in GlobalizedPropertyDescriptor, then caches the
    ''' result in globalizedProps. Later calls return the cached collection unchanged. If an
    ''' exception occurs during the first build, the partly filled cache is still returned and kept.
    ''' </summary>
    Public Overridable Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim oBaseProps As PropertyDescriptorCollection
        Try
            If globalizedProps Is Nothing Then
                oBaseProps = TypeDescriptor.GetProperties(Me, True)
                globalizedProps = New PropertyDescriptorCollection(Nothing)
                For Each oProp As PropertyDescriptor In oBaseProps
                    If filterProperties(oProp) Then
                        globalizedProps.Add(New GlobalizedPropertyDescriptor(oProp))
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.GetProperties()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
        Return globalizedProps
    End Function

    ''' <summary>
    ''' Shares the globalizedProps cache with the parameterless overload, so whichever overload runs
    ''' first decides the contents. The attributes argument only has an effect on that first call.
    ''' </summary>
    Public Overridable Function GetProperties(ByVal attributes() As System.Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim oBaseProps As PropertyDescriptorCollection
        Try
            If globalizedProps Is Nothing Then
                oBaseProps = TypeDescriptor.GetProperties(Me, attributes, True)
                globalizedProps = New PropertyDescriptorCollection(Nothing)
                For Each oProp As PropertyDescriptor In oBaseProps
                    If filterProperties(oProp) Then
                        globalizedProps.Add(New GlobalizedPropertyDescriptor(oProp))
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in AutoData3.GetProperties()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
        Return globalizedProps
    End Function

    ''' <summary>
    ''' All exposed properties belong to this control itself, so the property grid reads and writes
    ''' them on Me.
    ''' </summary>
    Public Overridable Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
#End Region

#Region " AutoData Script "
    ''' <summary>
    ''' The region the control works in. It is set by getACTRegion on Load and overwritten on each
    ''' click from the current view name.
    ''' </summary>
    Friend m_oActRegion As ActGlobal.ActRegion
    ''' <summary>
    ''' The script helper created in AutoData3_Load. calcSource, selectPicklist, displayOutput and
    ''' the click handler all use it and read its hasAnError, ErrorMessage and Canceled state after
    ''' each call.
    ''' </summary>
    Friend m_oAutoData As AutoDataScript

    ''' <summary>
    ''' Turns the configured Source into a result string in three steps. First AutoDataScript
    ''' replaces the field placeholders. Then the text is wrapped between the resource prefix and
    ''' suffix code, making a compilable class. Finally NetScript.VBNetEngine runs the main method
    ''' with m_ACTApp and m_oAutoData as arguments. On any failure it calls SetError, sets m_Error
    ''' and returns Nothing, and the caller checks both.
    ''' </summary>
    Friend Function calcSource(ByVal sSource As String, ByVal m_oActRegion As ActGlobal.ActRegion) As String
        Try
            ' An empty Source cannot produce a value, so the whole run is cancelled here, before
            ' any script helper is touched.
            If String.IsNullOrEmpty(sSource) Then
                SetError(ResAutoData.msgPleaseConfigureSourceProperty & ControlChars.CrLf & _
                         ResAutoData.msgProcessWillBeCanceled)
                m_Error = True
                Return Nothing
            End If

            Dim sSourceConverted As String = m_oAutoData.FillACTFieldPlaceHolders(sSource)
            If m_oAutoData.hasAnError Then
                SetError(ResAutoData.msgErrorWhileFillingACTFieldPlaceHolders & ControlChars.CrLf & _
                         m_oAutoData.ErrorMessage)
                m_Error = True
                Return Nothing
            End If

            Dim sCode As New Text.StringBuilder
            ' vbPrefixCode is a format string whose placeholders {0} to {4} receive the class
            ' name, method name, parameter list, return type and a comment. The class and method
            ' names must match the ones passed to Run below, or the engine will not find the entry
            ' point.
            sCode.AppendLine(String.Format(ResAutoData.vbPrefixCode, _
                                           ResAutoData.vbMainClassName, _
                                           ResAutoData.vbMainMethodName, _
                                           ResAutoData.vbMainMethodParameters, _
                                           ResAutoData.vbMainMethodReturnType, _
                                           ResAutoData.vbCommentPleaseEnterCodeHere))
            sCode.AppendLine(sSourceConverted)
            sCode.AppendLine(ResAutoData.vbSuffixCode)

            Dim oVBNetEngine As New NetScript.VBNetEngine
            ' The argument array order (application, then script helper) must match the parameter
            ' list inserted into the prefix code through vbMainMethodParameters.
            Dim sResult As String = oVBNetEngine.Run(True, _
                                                     ActGlobal.GetListOfRefAssemblies(ResAutoData.ListOfRefAssemblies), _
                                                     ActGlobal.getRefAssemblyFolder(), _
                                    True, _
                                                     ResAutoData.ListOfImports, _
                                                     sCode.ToString, _
                                                     ResAutoData.vbMainClassName, _
                                                     ResAutoData.vbMainMethodName, _
                                                     New Object() {m_ACTApp, m_oAutoData}, _
                                                     False)

            If oVBNetEngine.HasAnError Then
                SetError(ResAutoData.msgErrorWhileEvaluatingSourceValue & ControlChars.CrLf & _
                         oVBNetEngine.ErrorMessage)
                m_Error = True
                Return Nothing
            End If
            Return sResult
        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
            m_Error = True
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes sOutput to each target field and then optionally refreshes the view, copies the
    ''' output to the clipboard and shows it in a message box. Unlike calcSource, it never sets
    ''' m_Error. The caller ignores the integer it returns.
    ''' </summary>
    Friend Function displayOutput(ByVal sOutput As String, _
                                  ByVal oActRegion As ActGlobal.ActRegion, _
                                  ByVal sTargetFields As String, _
                                  ByVal bOverwriteAlways As Boolean, _
                                  ByVal bCopyToClipboard As Boolean, _
                                  ByVal bShowMsgBox As Boolean) As Integer
        Try
            If Not String.IsNullOrEmpty(sTargetFields) Then
                ' Empty entries are dropped, so "Phone;;Fax;" gives the two fields Phone and Fax.
                ' A field that fails reports its error but does not stop the writes to the
                ' remaining fields.
                Dim sTargetFieldsSplitted As String() = sTargetFields.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                If sTargetFieldsSplitted IsNot Nothing AndAlso sTargetFieldsSplitted.Length > 0 Then
                    Dim sTargetField As String
                    For Each sTargetField In sTargetFieldsSplitted
                        m_oAutoData.setFieldValue(sTargetField, sOutput, bOverwriteAlways, oActRegion)
                        If m_oAutoData.hasAnError Then
                            SetError(ResAutoData.msgPleaseConfigureTargetFields & ControlChars.CrLf & _
                                     m_oAutoData.ErrorMessage)
                        End If
                    Next
                End If
            End If

            ' Runs after every field write, so the refreshed view already shows the new values.
            If m_bRefreshLoadedViews Then RefreshCurrentView()

            If bCopyToClipboard Then
                ' Clipboard failures have their own handler so that the message box step below
                ' still runs. Clipboard.SetText throws for a null or empty string, which ends up
                ' here.
                Try
                    Clipboard.Clear()
                    Clipboard.SetText(sOutput)
                Catch ex As Exception
                    SetError(ex, ResAutoData.msgErrorWhileWritingToClipboard)

                End Try
            End If

            ' MsgText is used as a format string with the output as {0}. For example, "Result:
            ' {0}" with output "42" shows "Result: 42". A MsgText containing any other placeholder
            ' index makes String.Format throw, and the outer handler catches that.
            If bShowMsgBox AndAlso m_sMsgText IsNot Nothing Then
                MsgBox(String.Format(m_sMsgText, sOutput), MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
            Return Nothing
        End Try
    End Function
#End Region

#Region " Error Handling "
    ''' <summary>
    ''' Accumulated error text. The one-argument SetError replaces it, while the exception overload
    ''' appends to it. Nothing and an empty string both count as "no error".
    ''' </summary>
    Dim m_sError As String
    ''' <summary>
    ''' True whenever the error text is non-empty. Only clearError resets it.
    ''' </summary>
    Private ReadOnly Property hasAnError() As Boolean
        Get
            If String.IsNullOrEmpty(m_sError) Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Private ReadOnly Property ErrorMessage() As String
        Get
            If m_sError IsNot Nothing Then
                Return m_sError
            End If
            Return String.Empty
        End Get
    End Property
    Private Sub clearError()
        m_sError = String.Empty
    End Sub
    ''' <summary>
    ''' Replaces any earlier error text with Message. This overload alone shows the text in a
    ''' message box, and only when m_bShowErrorMessage is set. A call with a single string argument
    ''' binds here rather than to the ParamArray overload.
    ''' </summary>
    Private Sub SetError(ByVal Message As String)
        m_sError = Message
        If m_bShowErrorMessage Then
            MsgBox(m_sError, MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Delegates with no exception, so the message is formatted with Args and appended to the
    ''' existing error text.
    ''' </summary>
    Private Sub SetError(ByVal Message As String, ByVal ParamArray Args() As Object)
        SetError(Nothing, Message, Args)
    End Sub
    ''' <summary>
    ''' Appends a readable record to m_sError: a "Class:" header, but only when the text is still
    ''' empty, then "Method:", the message, and the exception's Message if there is one.
    ''' StackFrame(1) is the method that called this overload directly.
    ''' </summary>
    Private Sub SetError(ByVal CurrentException As Exception, _
                         ByVal Message As String, ByVal ParamArray Args() As Object)
        Dim CurrentSF As New Diagnostics.StackFrame(1)

        ' VB string equality treats Nothing as equal to String.Empty, so the class header is also
        ' written when m_sError has never been assigned.
        If m_sError = String.Empty Then
            m_sError = "Class: " & CurrentSF.GetMethod.ReflectedType.FullName
        End If
        m_sError = m_sError & ControlChars.CrLf & _
                   "Method: " & CurrentSF.GetMethod.Name
        If Args IsNot Nothing Then
            ' When no arguments are given, the message is appended without String.Format, so
            ' resource texts containing literal braces do not throw here. For example,
            ' SetError(ex, msg) comes in with an empty Args array.
            If Args.Length = 0 Then
                m_sError = m_sError & ControlChars.CrLf & _
                           Message
            Else
                m_sError = m_sError & ControlChars.CrLf & _
                           String.Format(Message, Args)
            End If
        Else
            m_sError = m_sError & ControlChars.CrLf & _
                       Message
        End If

        If CurrentException IsNot Nothing Then
            m_sError = m_sError & ControlChars.CrLf & _
                       CurrentException.Message
        End If
    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' The script body that calcSource wraps and runs. The placeholders inside it are filled by
    ''' AutoDataScript before compiling.
    ''' </summary>
    <GlobalizedProperty(True), _
     LocCategory(LocCategoryAttribute.locCategories.CatAutoDataEingabe), _
     Editor(GetType(SourceSelectionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Source() As String
        Get
            Return m_sSource
        End Get
        Set(ByVal Value As String)
            m_sSource = Value
        End Set
    End Property

    ''' <summary>
    ''' In selectPicklist this is used as a format string with the computed source as {0}. When it
    ''' is empty, "..." is shown instead.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataEingabe),
     GlobalizedProperty(True)> _
    Public Property SourceComment() As String
        Get
            Return m_sSourceComment
        End Get
        Set(ByVal Value As String)
            m_sSourceComment = Value
        End Set
    End Property

    ''' <summary>
    ''' A semicolon-separated list of field names. displayOutput writes to all of them, while the
    ''' picklist path passes only the first entry to usePicklist.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe), _
     GlobalizedProperty(True), _
     Editor(GetType(TargetFieldSelectionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property TargetFields() As String
        Get
            Return m_sTargetFields
        End Get
        Set(ByVal Value As String)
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
            m_sMsgText = Value
        End Set
    End Property

    ''' <summary>
    ''' When non-empty, this switches the click handler onto the picklist path, which adds the
    ''' picklist selection and usePicklist steps before output.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataVerarbeitung), _
     GlobalizedProperty(True), _
     Editor(GetType(PickListSelectionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Picklist() As String
        Get
            Return m_sPickList
        End Get
        Set(ByVal Value As String)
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

    ''' <summary>
    ''' Stored as an Integer for the designer editor, while positionControl takes an
    ''' enmPositionMode.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
      GlobalizedProperty(True), _
      Editor(GetType(PositionModeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property PositionMode() As Integer
        Get
            PositionMode = m_PositionMode
        End Get
        Set(ByVal Value As Integer)
            m_PositionMode = Value
        End Set
    End Property

    ''' <summary>
    ''' FlatStyle, AutoDataText and TextAlign have no backing field and read and write the inner
    ''' button directly, so they take effect immediately.
    ''' </summary>
    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung)> _
   Public Property FlatStyle() As System.Windows.Forms.FlatStyle
        Get
            FlatStyle = Me.cmdAutoData.FlatStyle
        End Get
        Set(ByVal Value As System.Windows.Forms.FlatStyle)
            Me.cmdAutoData.FlatStyle = Value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
     GlobalizedProperty(True)> _
    Public Property AutoDataText() As String
        Get
            AutoDataText = Me.cmdAutoData.Text
        End Get
        Set(ByVal Value As String)
            Me.cmdAutoData.Text = Value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
     GlobalizedProperty(True)> _
    Public Property TextAlign() As System.Drawing.ContentAlignment
        Get
            TextAlign = Me.cmdAutoData.TextAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            Me.cmdAutoData.TextAlign = Value
        End Set
    End Property

    <LocCategory(LocCategoryAttribute.locCategories.CatAutoDataDarstellung), _
     GlobalizedProperty(True), _
     Editor(GetType(AutoDataFormSizeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property AutoDataFormSize() As Drawing.Size
        Get
            AutoDataFormSize = m_AutoDataFormSize
        End Get
        Set(ByVal Value As Drawing.Size)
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
            ' The tooltip is applied to the button as soon as the value is set, not only when the
            ' control loads.
            Me.ToolTip.SetToolTip(Me.cmdAutoData, m_sTooltip)
        End Set
    End Property

    <GlobalizedProperty(True), _
     LocCategory(LocCategoryAttribute.locCategories.CatAutoDataAusgabe)> _
    Public Property RefreshLoadedViews() As Boolean
        Get
            Return m_bRefreshLoadedViews
        End Get
        Set(ByVal Value As Boolean)
            m_bRefreshLoadedViews = Value
        End Set
    End Property


    ''' <summary>
    ''' Asks the host application to run its view-refresh command while showing a wait cursor.
    ''' Application.DoEvents lets pending messages be processed before the cursor is reset.
    ''' Exceptions are swallowed, so the cursor reset below is still reached.
    ''' </summary>
    Public Sub RefreshCurrentView()

        Me.m_ACTApp.Cursor = Cursors.WaitCursor
        Try
            m_ACTApp.ExecuteCommand("act-ui://com.act/application/menu/view/refresh")
            Application.DoEvents()
        Catch ex As Exception

        End Try
        Me.m_ACTApp.Cursor = Cursors.Default()
    End Sub
#End Region

#Region "public Sub and Function"
    ''' <summary>
    ''' Grows newSize to at least minSize in each dimension separately. For example, (50, 200) with
    ''' a minimum of (120, 100) gives (120, 200).
    ''' </summary>
    Public Function getSize(ByVal newSize As Size, ByVal minSize As Size) As Size
        Return New Size( _
           Me.max(newSize.Width, minSize.Width), _
           Me.max(newSize.Height, minSize.Height))
    End Function
    ''' <summary>
    ''' Returns the largest of value and all values in arg. With no extra values it returns value,
    ''' so max(3) is 3 and max(3, 7, 5) is 7.
    ''' </summary>
    Public Function max(ByVal value As Integer, ByVal ParamArray arg() As Integer) As Integer
        Dim n As Integer = value
        If Not arg Is Nothing Then
            Dim i As Integer
            For Each i In arg
                If i > n Then
                    n = i
                End If
            Next i
        End If
        Return n
    End Function


#End Region

    ''' <summary>
    ''' Lets the user choose one entry from the configured picklists through
    ''' AutoDataScript.selectString, using a dialog title built from SourceComment and the computed
    ''' source. It sets m_Error and returns Nothing on a configuration error, a helper error or a
    ''' user cancel. That lets the click handler treat all three as "stop".
    ''' </summary>
    Private Function selectPicklist(ByVal sPicklists As String, _
                                    ByVal sSearchTerm As String) As String
        Try
            If String.IsNullOrEmpty(sPicklists) Then
                SetError(ResAutoData.msgPleaseConfigurePicklistProperty & ControlChars.CrLf & _
                         ResAutoData.msgProcessWillBeCanceled)
                m_Error = True
                Return Nothing
            End If

            Dim sFormText As String
            If Not String.IsNullOrEmpty(m_sSourceComment) Then
                ' The comment is formatted first, with the search term as {0}, and the result is
                ' then inserted into the title resource. A SourceComment of "Customer {0}" with
                ' the term "Smith" puts "Customer Smith" into the title.
                sFormText = String.Format(ResAutoData.msgPleaseSelectPicklistFor, _
                                          String.Format(m_sSourceComment, sSearchTerm))
            Else
                sFormText = String.Format(ResAutoData.msgPleaseSelectPicklistFor, _
                                          "...")


            End If

            Dim oResult As String = m_oAutoData.selectString(sPicklists, sFormText)
            If m_oAutoData.hasAnError Then
                SetError(ResAutoData.msgErrorWhileSelectingPicklist & ControlChars.CrLf & _
                         m_oAutoData.ErrorMessage)
                m_Error = True
                Return Nothing
            End If

            ' A cancel is not an error, so no message is set, but m_Error still stops the click
            ' handler.
            If m_oAutoData.Canceled Then
                m_Error = True
                Return Nothing
            End If

            Return oResult
        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
            m_Error = True
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Decides which reflected properties appear in the designer grid. The layout, docking,
    ''' accessibility, binding and similar base-control properties listed here are hidden, and
    ''' everything else is kept. If an exception is caught, the function falls through and returns
    ''' False, which hides that property.
    ''' </summary>
    Public Function filterProperties(ByVal oProp As PropertyDescriptor) As Boolean
        Try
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

                Case Else
                    Return True
            End Select

        Catch ex As Exception

            MsgBox("Fehler in AutoData3.filterProperties()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
    End Function
#Region "Form Event-Handler"
    ''' <summary>
    ''' Resolves the region from the parent chain, then finds the plugin and application, and only
    ''' then creates the script helper. The helper needs both m_ACTApp and the region, so these
    ''' steps must stay in this order.
    ''' </summary>
    Private Sub AutoData3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            getACTRegion()
            getACTAppAndACTOpt()
            m_oAutoData = New AutoDataScript(m_ACTApp, _
                                             Me, _
                                             m_oActRegion, False)
        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one full pass: registration check, region, source calculation, optional picklist, and
    ''' output. Each stage is guarded by its own Try and the m_Error flag, and the pass ends at the
    ''' first stage that fails or is cancelled.
    ''' </summary>
    Private Sub cmdAutoData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAutoData.Click
        Try

            Try
                ' A registration mode of 0 triggers the registration prompt. If the mode is still
                ' 0 afterwards, the run ends with the demo notice.
                If m_ACTOpt.ACTOpt.Registration.RegistrierungsModus = 0 Then
                    m_ACTOpt.ACTOpt.Registration.RegistrierungEingeben()
                    If m_ACTOpt.ACTOpt.Registration.RegistrierungsModus = 0 Then
                        MsgBox(ResAutoData.msgDemoCancel, MsgBoxStyle.Information)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                SetError(ex, ResAutoData.msgErrorWhileRegistration)
                Exit Sub
            End Try


            ' The view name is tested by substring in this order, so a name containing both
            ' "Contact" and "Group" resolves to Contact. The partial stems "Compan" and
            ' "Opportunit" match both singular and plural names.
            If m_ACTApp.CurrentViewName.IndexOf("Contact") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.Contact
            ElseIf m_ACTApp.CurrentViewName.IndexOf("Group") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.Group
            ElseIf m_ACTApp.CurrentViewName.IndexOf("Compan") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.Company
            ElseIf m_ACTApp.CurrentViewName.IndexOf("Opportunit") >= 0 Then
                m_oActRegion = ActGlobal.ActRegion.Opportunity
            Else
                SetError(ResAutoData.msgCantHandleCurrentView & ControlChars.CrLf & _
                         ResAutoData.msgProcessWillBeCanceled)
                Exit Sub
            End If

            ' m_Error is reset before each stage so that a flag left over from an earlier stage or
            ' an earlier click does not stop this one.
            m_Error = False
            Dim sSource As String
            Try
                sSource = calcSource(m_sSource, m_oActRegion)
            Catch ex As Exception
                SetError(ex, ResAutoData.msgErrorWhileCalculatingSource & ControlChars.CrLf & _
                         ResAutoData.msgProcessWillBeCanceled)
                Exit Sub
            End Try
            If m_Error Then Exit Sub
            If sSource Is Nothing Then Exit Sub

            Dim sSelectedPicklist As String
            Dim oOutput As String

            If Not String.IsNullOrEmpty(m_sPickList) Then

                m_Error = False
                Try
                    sSelectedPicklist = selectPicklist(m_sPickList, sSource)
                Catch ex As Exception
                    SetError(ex, ResAutoData.msgErrorWhileSelectingPicklist & ControlChars.CrLf & _
                             ResAutoData.msgProcessWillBeCanceled)
                    Exit Sub
                End Try
                If m_Error Then Exit Sub
                If sSelectedPicklist Is Nothing Then Exit Sub


                m_Error = False
                Try
                    ' VB's Split returns one empty element for an empty or Nothing list, so index
                    ' 0 always exists. "Phone;Fax" passes "Phone".
                    oOutput = m_oAutoData.usePicklist(sSelectedPicklist, _
                                                        sSource, _
                                                        m_sSourceComment, _
                                                        Split(m_sTargetFields, ";")(0), _
                                                        m_bExpandable, _
                                                        m_bMultiple)
                    If m_oAutoData.hasAnError Then
                        SetError(ResAutoData.msgErrorWhileUsingPicklist & ControlChars.CrLf & _
                                 m_oAutoData.ErrorMessage)
                        Exit Sub
                    End If

                    If m_oAutoData.Canceled Then
                        Exit Sub
                    End If

                Catch ex As Exception
                    SetError(ex, ResAutoData.msgErrorWhileUsingPicklist & ControlChars.CrLf & _
                             ResAutoData.msgProcessWillBeCanceled)
                    Exit Sub
                End Try
                If m_Error Then Exit Sub
                If oOutput Is Nothing Then Exit Sub
            Else
                ' Without a picklist, the computed source is written out unchanged.
                oOutput = sSource
            End If

            m_Error = False
            Try
                displayOutput(oOutput, _
                                                        m_oActRegion, _
                                                        m_sTargetFields, _
                                                        m_bOverwriteAlways, _
                                                        m_bCopyToClipboard, _
                                                        m_bShowMsgBox)
            Catch ex As Exception
                SetError(ex, ResAutoData.msgErrorWhileDisplayingResult & ControlChars.CrLf & _
                         ResAutoData.msgProcessWillBeCanceled)
                Exit Sub
            End Try
            If m_Error Then Exit Sub

            Me.Focus()
        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
        End Try
    End Sub

#Region "SybeVel"

    ''' <summary>
    ''' Walks up the parent controls and takes the region from the first one whose runtime type name
    ''' matches one of the four detail views. If no ancestor matches, including when there is no
    ''' parent, the region is Unknown.
    ''' </summary>
    Private Sub getACTRegion()

        Dim oParent As System.Windows.Forms.Control = Parent


        Do Until oParent Is Nothing
            Select Case TypeName(oParent)
                Case "ContactDetailView"
                    m_oActRegion = ActGlobal.ActRegion.Contact
                    Exit Sub

                Case "GroupDetailView"
                    m_oActRegion = ActGlobal.ActRegion.Group
                    Exit Sub

                Case "CompanyDetailView"
                    m_oActRegion = ActGlobal.ActRegion.Company
                    Exit Sub

                Case "OpportunityDetailView"
                    m_oActRegion = ActGlobal.ActRegion.Opportunity
                    Exit Sub

            End Select
            oParent = oParent.Parent
        Loop

        m_oActRegion = ActGlobal.ActRegion.Unknown
    End Sub

    ''' <summary>
    ''' Scans the host's plugin manager for the first SybeVelManager and hands it to getACTOpt,
    ''' which sets m_ACTOpt and m_ACTApp. The button is enabled only when m_ACTOpt is set after the
    ''' scan.
    ''' </summary>
    Private Sub getACTAppAndACTOpt()
        Try

            m_ACTApp = Nothing
            Try
                Dim oEnum As System.Collections.IEnumerator = Act.UI.ActApplication.Instance.PluginManager.GetEnumerator()
                If oEnum IsNot Nothing Then
                    Do While (oEnum.MoveNext())
                        If TypeOf oEnum.Current Is SybeVelManager Then
                            getACTOpt(oEnum.Current)
                            Exit Do
                        End If
                    Loop
                End If
            Catch ex As Exception
                SetError(ex, ResAutoData.msgErrorWhileGettingACTÓptimumPlugin)
            End Try
            If m_ACTOpt Is Nothing Then
                SetError(ResAutoData.msgCantFindSybeVelPlugin)
                cmdAutoData.Enabled = False
            Else
                cmdAutoData.Enabled = True
            End If
        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
        End Try
    End Sub


    ''' <summary>
    ''' Wraps the plugin object, registers this control with it outside design mode, and takes the
    ''' application and framework references from the plugin. m_ACTApp stays Nothing if any step
    ''' before its assignment throws.
    ''' </summary>
    Private Sub getACTOpt(ByVal obj As Object)
        Try
            m_ACTOpt = New WrapperACTOpt
            m_ACTOpt.ACTOpt = obj
            If Not DesignMode Then
                m_ACTOpt.ACTOpt.addAutoDataControl(Me)
            End If
            m_ACTApp = m_ACTOpt.ACTOpt.ACTApp


            m_ACTFramework = m_ACTApp.ActFramework

        Catch ex As Exception
            SetError(ex, ResAutoData.msgErrorOccoured)
        End Try
    End Sub

    ''' <summary>
    ''' Places frmChild next to parentControl, with the side and alignment chosen by Mode, then
    ''' clamps it into the primary screen's working area. Unknown modes use the same point as
    ''' UntenNachRechts. For example, with the control at screen (500, 400) sized 100x30 and a
    ''' 200x150 form, UntenNachLinks gives the local point (-100, 30), which is screen point (400,
    ''' 430).
    ''' </summary>
    Private Sub positionControl(ByRef frmChild As Form, ByRef parentControl As System.Windows.Forms.Control, ByVal Mode As enmPositionMode)
        Dim p As Point
        Try
            If (frmChild Is Nothing) Then
                Exit Sub
            End If
            If parentControl Is Nothing Then
                Exit Sub
            End If
            Select Case Mode
                Case enmPositionMode.UntenNachRechts
                    p = parentControl.PointToScreen(New Point(0, parentControl.Height))
                Case enmPositionMode.UntenNachLinks
                    p = parentControl.PointToScreen(New Point(parentControl.Width - frmChild.Width, parentControl.Height))
                Case enmPositionMode.LinksNachUnten
                    p = parentControl.PointToScreen(New Point(-frmChild.Width, 0))
                Case enmPositionMode.LinksNachOben
                    p = parentControl.PointToScreen(New Point(-frmChild.Width, parentControl.Height - frmChild.Height))
                Case enmPositionMode.ObenNachLinks
                    p = parentControl.PointToScreen(New Point(parentControl.Width - frmChild.Width, -frmChild.Height))
                Case enmPositionMode.ObenNachRechts
                    p = parentControl.PointToScreen(New Point(0, -frmChild.Height))
                Case enmPositionMode.RechtssNachOben
                    p = parentControl.PointToScreen(New Point(parentControl.Width, parentControl.Height - frmChild.Height))
                Case enmPositionMode.RechtsNachUnten
                    p = parentControl.PointToScreen(New Point(parentControl.Width, 0))
                Case Else
                    p = parentControl.PointToScreen(New Point(0, parentControl.Height))
            End Select

            ' The top and left edges are clamped first. For a form larger than the working area,
            ' the bottom and right checks that follow win, and they can push the point back below
            ' 0.
            If (0 > p.Y) Then
                p.Y = 0
            End If
            ' This compares against Height and Width from 0, so it treats the working area as
            ' starting at the origin. A form at Y 950 with height 150 on a 1040-high area is moved
            ' up to Y 890.
            If (Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height < p.Y) Then
                p.Y = Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height
            End If
            If (0 > p.X) Then
                p.X = 0
            End If
            If (Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width < p.X) Then
                p.X = Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width
            End If
            frmChild.SetDesktopLocation(p.X, p.Y)
        Catch ex As Exception

            MsgBox("Fehler in AutoData3.positionControl()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString)
        End Try
    End Sub


#End Region
#End Region

End Class
