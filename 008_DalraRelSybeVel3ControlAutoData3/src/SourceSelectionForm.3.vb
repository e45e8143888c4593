' Provides a dialog for writing and test-running a VB.NET script snippet against the current
' contact, group or company record. On load it finds one plugin in the host's plugin manager,
' takes the application and framework objects from it, and fills the field and picklist combo
' boxes. The insert buttons build placeholder or AutoData call text from the chosen options and
' put it at the caret in txtCode. The test button replaces each {!DisplayName} placeholder with
' the current record's value, wraps the code in a prefix and suffix, and runs it through the
' script engine. m_ACTApp, m_ACTFramework and m_ACTOpt are set by getACTApp and read by every
' later lookup, so getACTApp must run before any of them.
#Region " Imports "

Imports Act.UI
Imports Act.Framework

Imports Act.Shared

#End Region

Partial Public Class SourceSelectionForm
    Inherits System.Windows.Forms.Form

#Region " Methoden "

#Region " Init "

    ''' <summary>
    ''' Runs getACTApp first because every combo box and picklist fill reads m_ACTApp; if no
    ''' application object was found, the form has already asked to close and nothing else is set
    ''' up.
    ''' </summary>
    Private Sub SourceSelectionForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        getACTApp()
        If m_ACTApp Is Nothing Then Exit Sub
        ' All four field combo boxes are filled from the same region (lFormularMode), so field
        ' names offered for placeholders, get, set and target all come from one entity type.
        fillComboBoxFields(cbFields, lFormularMode)
        fillComboBoxFields(cbFieldsGet, lFormularMode)
        fillComboBoxFields(cbFieldsSet, lFormularMode)
        fillComboBoxFields(cbTargetField, lFormularMode)

        cbPicklist.Items.Clear()
        For Each pl As Act.Framework.PickLists.PickList In m_ACTApp.ActFramework.PickLists.GetPickLists
            ' Only string picklists are offered, so usePicklist calls are only built from
            ' picklists of that type.
            If pl.Type = Act.Framework.PickLists.PickListType.String Then
                cbPicklist.Items.Add(pl.Name)
            End If
        Next
        If cbPicklist.Items.Count > 0 Then cbPicklist.SelectedIndex = 0

        ' Setting the first option of each group also raises its CheckedChanged handler; the
        ' explicit refresh calls below still run so every group's controls match even if an option
        ' was already checked.
        optFunctionGet1.Checked = True
        optFunctionSet1.Checked = True
        optFunctionSelect1.Checked = True
        optFunctionUse1.Checked = True

        refreshFunctionModeGet()
        refreshFunctionModeSet()
        refreshFunctionModeSelect()
        refreshFunctionModeUse()

        ' Value is the script text handed in by the caller; it becomes the editor's starting
        ' content.
        txtCode.Text = Value

        ' The size is set before RefreshMinSize because that method reads Me.Height and
        ' PanelEdit.Height to work out the minimum height.
        Me.Width = 800
        Me.Height = 600
        PanelEdit.Height = 360

        RefreshMinSize()

        refreshZeilenAngabe()
    End Sub

    ''' <summary>
    ''' Walks the plugin manager's enumerator and stops at the first IPlugin whose full type name
    ''' equals the given string, then hands it to getACTOpt; failures are only shown as a message.
    ''' </summary>
    Private Sub getACTApp()
        ' Both references are cleared first so that, when no matching plugin is found, Load's
        ' Nothing check on m_ACTApp stops setup.
        m_ACTApp = Nothing
        m_ACTFramework = Nothing

        Try
            Dim oEnum As System.Collections.IEnumerator
            oEnum = ActApplication.Instance.PluginManager.GetEnumerator
            If Not IsNothing(oEnum) Then
                While oEnum.MoveNext
                    If TypeOf oEnum.Current Is IPlugin Then
                        If oEnum.Current.GetType.FullName.ToString = "DalraRel.SybeVel6.Plugin.SybeVelManager" Then
                            getACTOpt(oEnum.Current)
                            Exit While
                        End If
                    End If
                End While
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' The success test is on m_ACTOpt, which only getACTOpt assigns; when it is missing a
        ' localized message is shown and the form closes.
        If m_ACTOpt Is Nothing Then
            Dim oResManager As New clRes("locStrings")
            MsgBox(oResManager.GetText(clRes.enmResText.ACTOptNichtGefunden))
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Wraps the plugin object and reads the application and framework from it, filling the three
    ''' shared fields that the rest of the form relies on.
    ''' </summary>
    Private Sub getACTOpt(ByVal obj As Object)
        m_ACTOpt = New WrapperACTOpt
        m_ACTOpt.ACTOpt = obj
        m_ACTApp = m_ACTOpt.ACTOpt.ACTApp
        m_ACTFramework = m_ACTApp.ActFramework
    End Sub

    ''' <summary>
    ''' Adds the display names of the region's fields whose data type is one of the listed scalar
    ''' types; other types are skipped. Items are appended, not cleared, so the method expects an
    ''' empty combo box.
    ''' </summary>
    Public Sub fillComboBoxFields(ByVal ComboBox As ComboBox, ByVal View As enmRegion)
        Dim Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Dim Fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor

        ' A View outside Contact, Group and Company matches no case and leaves Fields as Nothing.
        Select Case View
            Case enmRegion.Contact
                Fields = m_ACTApp.ActFramework.Contacts.GetMutableEntityFieldDescriptors
            Case enmRegion.Group
                Fields = m_ACTApp.ActFramework.Groups.GetMutableEntityFieldDescriptors
            Case enmRegion.Company
                Fields = m_ACTApp.ActFramework.Companies.GetMutableEntityFieldDescriptors
        End Select

        For Each Field In Fields
            ' This type list matches the types that convertFieldValue formats explicitly, so every
            ' field offered here has a defined string form when used as a placeholder.
            If Field.ACTFieldType = Database.FieldDataType.Boolean _
              Or Field.ACTFieldType = Database.FieldDataType.Integer _
              Or Field.ACTFieldType = Database.FieldDataType.Number _
              Or Field.ACTFieldType = Database.FieldDataType.CurrencyFormatted _
              Or Field.ACTFieldType = Database.FieldDataType.DateDM _
              Or Field.ACTFieldType = Database.FieldDataType.DateFormatted _
              Or Field.ACTFieldType = Database.FieldDataType.DateYear _
              Or Field.ACTFieldType = Database.FieldDataType.DateYMD _
              Or Field.ACTFieldType = Database.FieldDataType.Text _
              Or Field.ACTFieldType = Database.FieldDataType.FormattedText _
              Or Field.ACTFieldType = Database.FieldDataType.TextField _
              Or Field.ACTFieldType = Database.FieldDataType.Memo _
              Or Field.ACTFieldType = Database.FieldDataType.LongText _
              Or Field.ACTFieldType = Database.FieldDataType.String50 _
              Or Field.ACTFieldType = Database.FieldDataType.Type _
              Or Field.ACTFieldType = Database.FieldDataType.CurrencyRaw _
              Then
                ComboBox.Items.Add(Field.DisplayName)
            End If
        Next
        ' The first matching field is preselected so an insert button has a field name straight
        ' away.
        ComboBox.SelectedIndex = 0
    End Sub

#End Region

#Region " Splitter "

    ''' <summary>
    ''' Moving the splitter changes the panel heights, so the minimum form size is recomputed each
    ''' time.
    ''' </summary>
    Private Sub Splitter_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter.SplitterMoved
        RefreshMinSize()
    End Sub

    ''' <summary>
    ''' Computes the minimum height as the space below PanelBottom plus PanelMain's top offset, the
    ''' fixed 117, the splitter, PanelEdit and PanelBottom heights; the minimum width stays as it
    ''' is.
    ''' </summary>
    Public Sub RefreshMinSize()
        Dim iHeightResizeControls As Integer = 117

        ' Example: Height 600, PanelBottom.Top 500 and Height 60, PanelMain.Top 30, Splitter 4,
        ' PanelEdit 300 gives 600-500-60+30+117+4+300+60 = 551.
        Dim szMinSize As New System.Drawing.Size( _
                    Me.MinimumSize.Width, _
                    Me.Height _
                    - PanelBottom.Top _
                    - PanelBottom.Height _
                    + PanelMain.Top _
                    + iHeightResizeControls _
                    + Splitter.Height _
                    + PanelEdit.Height _
                    + PanelBottom.Height _
                    )

        Me.MinimumSize = szMinSize
    End Sub

#End Region

#Region " Insert-Methods "

    ''' <summary>
    ''' Inserts the selected field either as a placeholder that is resolved on test or as its plain
    ''' display name, optionally wrapped in double quotes.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Dim sBefore As String
        Dim sAfter As String

        ' With placeholder and string checked, field Phone becomes "{!Phone}" (a string literal
        ' after substitution); unchecked gives {!Phone}; in name mode it gives "Phone" or Phone.
        If optFeldplatzhalter.Checked Then
            If chkStr.Checked Then
                sBefore = """{!"
                sAfter = "}"""
            Else
                sBefore = "{!"
                sAfter = "}"
            End If
        Else
            If chkStr.Checked Then
                sBefore = """"
                sAfter = """"
            Else
                sBefore = ""
                sAfter = ""
            End If
        End If

        Dim sText As String = sBefore & cbFields.Text & sAfter
        insertTextToCode(sText)
    End Sub

    ''' <summary>
    ''' Produces text such as AutoData.getFieldValue("Phone"); only the first get option produces
    ''' any text.
    ''' </summary>
    Private Sub cmdInsertGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsertGet.Click
        Dim sAddBefore As String = "AutoData.getFieldValue("""
        Dim sAddAfter As String = """)"

        If optFunctionGet1.Checked Then
            insertTextToCode(sAddBefore & cbFieldsGet.Text & sAddAfter)
        End If
    End Sub

    ''' <summary>
    ''' Option 1 gives AutoData.setFieldValue("Phone", "123"); option 2 adds an unquoted Boolean,
    ''' e.g. AutoData.setFieldValue("Phone", "123", True). The value text is inserted exactly as
    ''' typed between the quotes.
    ''' </summary>
    Private Sub cmdInsertSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsertSet.Click
        Dim sAddBefore As String = "AutoData.setFieldValue("""
        Dim sMiddle1 As String = """, """
        Dim sMiddle2 As String = """, "
        Dim sAddAfter As String = """)"
        Dim sAddAfterNoQ As String = ")"
        Dim OverwriteAlways As String
        Dim sText As String

        If optFunctionSet1.Checked Then
            sText = sAddBefore & cbFieldsSet.Text & sMiddle1 & txtValueSet.Text & sAddAfter
            insertTextToCode(sText)
        ElseIf optFunctionSet2.Checked Then
            If chkOverwriteAlways.Checked Then
                OverwriteAlways = "True"
            Else
                OverwriteAlways = "False"
            End If

            sText = sAddBefore & cbFieldsSet.Text & sMiddle1 & txtValueSet.Text & sMiddle2 & OverwriteAlways & sAddAfterNoQ
            insertTextToCode(sText)
        End If
    End Sub

    ''' <summary>
    ''' Option 1 gives AutoData.selectString("A;B", "Choose"); option 2 adds the preselection as a
    ''' third quoted argument. The string list comes from txtStringList, which cmdSelectPicklists
    ''' fills as a semicolon-separated list.
    ''' </summary>
    Private Sub cmdInsertSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsertSelect.Click
        Dim sAddBefore As String = "AutoData.selectString("""
        Dim sMiddle1 As String = """, """
        Dim sAddAfter As String = """)"
        Dim sText As String

        If optFunctionSelect1.Checked Then
            sText = sAddBefore & txtStringList.Text & sMiddle1 & txtDescriptionSelect.Text & sAddAfter
            insertTextToCode(sText)
        ElseIf optFunctionSelect2.Checked Then
            sText = sAddBefore & txtStringList.Text & sMiddle1 & txtDescriptionSelect.Text & sMiddle1 & txtPreselectionSelect.Text & sAddAfter
            insertTextToCode(sText)
        End If
    End Sub


    ''' <summary>
    ''' Each option adds arguments to the previous one: picklist and search term, then source
    ''' comment, then target field, then two unquoted Booleans.
    ''' </summary>
    Private Sub cmdInsertUse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsertUse.Click
        Dim sAddBefore As String = "AutoData.usePicklist("""
        Dim sMiddle1 As String = """, """
        Dim sMiddle3 As String = """, "
        Dim sMiddle4 As String = ", "
        Dim sAddAfter As String = """)"
        Dim sAddAfterNoQ As String = ")"
        Dim Expandable As String
        Dim Multiselection As String
        Dim sText As String

        If optFunctionUse1.Checked Then
            sText = sAddBefore & cbPicklist.Text & sMiddle1 & txtSearchTermUse.Text & sAddAfter
            insertTextToCode(sText)
        ElseIf optFunctionUse2.Checked Then
            sText = sAddBefore & cbPicklist.Text & sMiddle1 & txtSearchTermUse.Text & sMiddle1 & txtSourceCommentUse.Text & sAddAfter
            insertTextToCode(sText)
        ElseIf optFunctionUse3.Checked Then
            sText = sAddBefore & cbPicklist.Text & sMiddle1 & txtSearchTermUse.Text & sMiddle1 & txtSourceCommentUse.Text & sMiddle1 & cbTargetField.Text & sAddAfter
            insertTextToCode(sText)
        ElseIf optFunctionUse4.Checked Then
            If chkExpendable.Checked Then
                Expandable = "True"
            Else
                Expandable = "False"
            End If
            If chkMultiple.Checked Then
                Multiselection = "True"
            Else
                Multiselection = "False"
            End If

            ' Example for option 4: AutoData.usePicklist("Regions", "North", "note", "City", True,
            ' False), where the Booleans come from chkExpendable and chkMultiple.
            sText = sAddBefore & cbPicklist.Text & sMiddle1 & txtSearchTermUse.Text & sMiddle1 & txtSourceCommentUse.Text & sMiddle1 & cbTargetField.Text & sMiddle3 & Expandable & sMiddle4 & Multiselection & sAddAfterNoQ
            insertTextToCode(sText)
        End If
    End Sub

    ''' <summary>
    ''' Assigning SelectedText replaces any selected text, or inserts at the caret when nothing is
    ''' selected; focus returns to the editor so typing can continue.
    ''' </summary>
    Private Sub insertTextToCode(ByVal sText As String)
        txtCode.SelectedText = sText
        txtCode.Focus()
    End Sub

#End Region

#Region " Testing-Methods "

    ' Reine Helfer-Function
#Region " calcSource / CalcCode "

    ''' <summary>
    ''' Returns Nothing for an empty source or when the engine reports an error, which is shown as a
    ''' message; otherwise returns the script's result.
    ''' </summary>
    Public Function calcSource(ByVal sSource As String, ByVal lFormularMode As enmRegion) As String
        If sSource = "" Then Exit Function

        ' Placeholders are substituted before compiling, so the test run uses the values of the
        ' record that is current at that moment, formatted with the en-US culture.
        Dim sCode As String = Me.finishCode(sSource, lFormularMode)

        Dim AutoData As New AutoData3
        ' Dialogs of the test run are centred on the host window.
        AutoData.PositionMode = AutoData3.enmPositionMode.CenterParent

        Dim oResManager As New clRes("locStrings")

        ' The script gets the application and this AutoDataScript object as the arguments of its
        ' main method, passed in the New Object() array below.
        Dim oAutoDataScript As New AutoDataScript(m_ACTApp, AutoData, oResManager, lFormularMode, True)

        Dim oEngine As New NetScript.VBNetEngine
        ' The source run is the formatted prefix, the user's code and the suffix, each on its own
        ' line, with the main class and method names taken from the same resources used to format
        ' the prefix.
        Dim result As String = oEngine.Run(True, SybeVel6.Plugin.ActGlobal.GetListOfRefAssemblies(ResAutoData.ListOfRefAssemblies), SybeVel6.Plugin.ActGlobal.getRefAssemblyFolder(), True, ResAutoData.ListOfImports, _
                                           String.Format(ResAutoData.vbPrefixCode, ResAutoData.vbMainClassName, ResAutoData.vbMainMethodName, ResAutoData.vbMainMethodParameters, ResAutoData.vbMainMethodReturnType, ResAutoData.vbCommentPleaseEnterCodeHere) & vbCrLf & sCode & vbCrLf & ResAutoData.vbSuffixCode, _
                                           ResAutoData.vbMainClassName, ResAutoData.vbMainMethodName, New Object() {m_ACTApp, oAutoDataScript}, False)

        If oEngine.HasAnError() Then
            MsgBox(oEngine.ErrorMessage)
            Exit Function
        Else
            Return result
        End If
    End Function

#End Region

#Region " Felder "

    ''' <summary>
    ''' Replaces every {!DisplayName} placeholder with the current record's value before the script
    ''' runs. Each pass searches from the end of the last substituted value, so a substituted value
    ''' that itself contains "{!" is not expanded again.
    ''' </summary>
    Private Function finishCode(ByVal sCode As String, ByVal lFormularMode As enmRegion) As String
        'Hier ersetzen wir die Platzhalter durch Text
        If sCode Is Nothing Then Exit Function

        ' Placeholders have the form {!DisplayName}; the closing brace is searched from the
        ' opening position, so the first } after {! ends the name.
        Const sPlatzhalterAnfang As String = "{!"
        Const sPlatzhalterEnde As String = "}"

        Dim sNewCode As String = sCode
        Dim iStart As Integer = 0

        Do While True
            Dim iPos As Integer = sNewCode.IndexOf(sPlatzhalterAnfang, iStart)
            If iPos = -1 Then Exit Do

            ' If no closing brace follows, iEndPos is -1 and the Substring calls below throw,
            ' which cmdTesten_Click catches and shows.
            Dim iEndPos As Integer = sNewCode.IndexOf(sPlatzhalterEnde, iPos)

            Dim sBefore As String = sNewCode.Substring(0, iPos)
            ' Example: in a{!F}b{!G}, iPos is 1 and iEndPos is 4, so sBefore is a, sWithin is F
            ' and sAfter is b{!G}.
            Dim sWithin As String = sNewCode.Substring(iPos + sPlatzhalterAnfang.Length, iEndPos - (iPos + sPlatzhalterAnfang.Length))
            Dim sAfter As String = sNewCode.Substring(iEndPos + sPlatzhalterEnde.Length, sNewCode.Length - (iEndPos + sPlatzhalterEnde.Length))

            Dim sValue As String = Me.getFieldValue(sWithin, lFormularMode, True)
            ' A Nothing value, from a field that was not found, is concatenated as an empty
            ' string, so the placeholder is simply removed.
            If sValue IsNot Nothing Then
                ' Quotes are doubled so the value stays inside a VB string literal, e.g. O"Brien
                ' becomes O""Brien. VB also treats the two curly quotes and the full-width quote
                ' as quote characters, so those are cut out of the literal and appended with ChrW
                ' instead.
                sValue = sValue.Replace("""", """""").Replace(ChrW(&H201C).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&H201C) & """) _
                    .Replace(ChrW(&H201D).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&H201D) & """).Replace(ChrW(&HFF02).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&HFF02) & """)
            End If
            sNewCode = sBefore & sValue & sAfter
            ' Continuing after the substituted value: with F = 12, a{!F}b{!G} becomes a12b{!G} and
            ' the next search starts at index 3.
            iStart = (sBefore & sValue).Length
        Loop

        Return sNewCode
    End Function

    ''' <summary>
    ''' Maps the display name to the field's internal name, fetches its descriptor, reads it from
    ''' the current record of the region and converts it to text; a missing field shows a message
    ''' and returns Nothing.
    ''' </summary>
    Private Function getFieldValue(ByVal sField As String, ByVal lFormularMode As enmRegion, ByVal bCultureEnUS As Boolean) As String
        'Hier ersetzen wir die Platzhalter durch Text
        Dim Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        ' Fields stays Nothing for an unmatched region, and getFieldFullName then returns an empty
        ' name, which getField turns into Nothing.
        Dim Fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Select Case lFormularMode
            Case enmRegion.Contact
                Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors
            Case enmRegion.Group
                Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors
            Case enmRegion.Company
                Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors
        End Select


        Field = Me.getField(m_ACTApp, lFormularMode, Me.getFieldFullName(sField, Fields))

        If Field Is Nothing Then
            MsgBox("Feld """ & sField & """ nicht gefunden!")
            Exit Function
        End If

        ' The value always comes from the record currently selected in the application for that
        ' region.
        Dim oEntity As Act.Framework.MutableEntities.MutableEntity
        Select Case lFormularMode
            Case enmRegion.Contact
                oEntity = m_ACTApp.ApplicationState.CurrentContact
            Case enmRegion.Group
                oEntity = m_ACTApp.ApplicationState.CurrentGroup
            Case enmRegion.Company
                oEntity = m_ACTApp.ApplicationState.CurrentCompany
        End Select

        Dim oVal As Object = Field.GetValue(oEntity)

        Return Me.convertFieldValue(Field, oVal, bCultureEnUS)
    End Function

    ''' <summary>
    ''' Only the integer, number, currency and Boolean branches use the chosen culture; the date
    ''' branches format with the current culture whatever bCultureEnUS says.
    ''' </summary>
    Private Function convertFieldValue(ByVal Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor, ByVal Value As Object, ByVal bCultureEnUS As Boolean) As String
        Dim cult As System.Globalization.CultureInfo
        ' With en-US a Decimal 1234.5 becomes 1234.5, whereas a German current culture would give
        ' 1234,5, which would not be a valid VB number literal.
        If bCultureEnUS Then
            'Amerikanisches Format der Zahlen und Daten; aber ACT formatiert wie deutsch
            cult = New System.Globalization.CultureInfo("en-us")
        Else
            cult = System.Globalization.CultureInfo.CurrentCulture
        End If

        Dim sRet As String = ""

        Select Case Field.ACTFieldType
            Case Act.Framework.Database.FieldDataType.Integer
                ' CType on a Nothing value gives 0 here, just as it gives False in the Boolean
                ' branch below.
                Dim value2 As Int32 = CType(Value, Int32)
                sRet = value2.ToString(cult.NumberFormat)
            Case Act.Framework.Database.FieldDataType.Number
                Dim value2 As Decimal = CType(Value, Decimal)
                sRet = value2.ToString(cult.NumberFormat)
            Case Act.Framework.Database.FieldDataType.CurrencyFormatted
                Dim value2 As Decimal = CType(Value, Decimal)
                sRet = value2.ToString(cult.NumberFormat)
            Case Act.Framework.Database.FieldDataType.Boolean
                Dim value2 As Boolean = CType(Value, Boolean)
                sRet = value2.ToString(cult.NumberFormat)
            Case Act.Framework.Database.FieldDataType.DateDM
                Dim value2 As DateTime = CType(Value, DateTime)
                sRet = value2.ToShortDateString
            Case Act.Framework.Database.FieldDataType.DateFormatted
                Dim value2 As DateTime = CType(Value, DateTime)
                sRet = value2.ToString
            ' Only the year number is kept for this type.
            Case Act.Framework.Database.FieldDataType.DateYear
                Dim value2 As DateTime = CType(Value, DateTime)
                sRet = value2.Year.ToString
            Case Act.Framework.Database.FieldDataType.DateYMD
                Dim value2 As DateTime = CType(Value, DateTime)
                sRet = value2.ToString
            ' Text-like types and all remaining types are passed through CStr, which turns Nothing
            ' into an empty string.
            Case Act.Framework.Database.FieldDataType.Text
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.FormattedText
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.TextField
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.Memo
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.LongText
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.String50
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.Type
                sRet = CStr(Value)
            Case Act.Framework.Database.FieldDataType.CurrencyRaw
                sRet = CStr(Value)
            Case Else
                sRet = CStr(Value)
        End Select

        Return sRet
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no application object, the name is empty or the region is
    ''' unmatched; otherwise asks the region's collection for the descriptor by internal name.
    ''' </summary>
    Public Function getField(ByRef m_ACTApp As Act.UI.ActApplication, ByVal lRegion As enmRegion, ByVal sField As String) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor

        If Not m_ACTApp Is Nothing AndAlso sField <> "" Then

            Select Case lRegion
                Case enmRegion.Contact
                    Return m_ACTApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                Case enmRegion.Group
                    Return m_ACTApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                Case enmRegion.Company
                    Return m_ACTApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
            End Select

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the internal name of the first descriptor whose display name matches exactly
    ''' (ordinal string comparison), or an empty string when the array is Nothing or nothing
    ''' matches.
    ''' </summary>
    Public Function getFieldFullName(ByVal sField As String, ByRef Fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor) As String

        If Not Fields Is Nothing Then
            Dim Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            For Each Field In Fields
                If Field.DisplayName = sField Then
                    Return Field.Name
                End If
            Next
        End If

        Return ""
    End Function

#End Region

    ''' <summary>
    ''' The insert tabs for AutoData calls and the start and end labels are enabled only while the
    ''' code has more than one line; empty or single-line text disables them.
    ''' </summary>
    Private Sub txtCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCode.TextChanged
        If txtCode.Lines.Length > 1 Then
            lblFunctionStart.Visible = True
            lblFunctionEnd.Visible = True
            tpGetFieldValue.Enabled = True
            tpSetFieldValue.Enabled = True
            tpSelectString.Enabled = True
            tpUsePicklist.Enabled = True
        Else
            lblFunctionStart.Visible = False
            lblFunctionEnd.Visible = False
            tpGetFieldValue.Enabled = False
            tpSetFieldValue.Enabled = False
            tpSelectString.Enabled = False
            tpUsePicklist.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Any exception thrown during the test, for example from an unclosed placeholder, is shown
    ''' here as a message.
    ''' </summary>
    Private Sub cmdTesten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTesten.Click
        Try
            MsgBox(calcSource(txtCode.Text, lFormularMode))
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub


#End Region

#Region " Commands "

    ''' <summary>
    ''' Opens the picklist chooser prefilled with the current list and, on OK, writes the chosen
    ''' items back joined by semicolons, e.g. A;B;C; Cancel leaves the text unchanged.
    ''' </summary>
    Private Sub cmdSelectPicklists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectPicklists.Click
        Dim OldSelection As String = txtStringList.Text
        Using Dialog As New PickListSelectionForm
        Dialog.Value = OldSelection
        Select Case Dialog.ShowDialog()
            Case DialogResult.OK
                Dim Text As String = ""
                For Each Entry As Object In Dialog.ListSelected.Items
                    Text &= CStr(Entry) & ";"
                Next
                ' TrimEnd removes every trailing semicolon, including any at the end of the last
                ' item itself.
                Text = Text.TrimEnd(";"c)
                txtStringList.Text = Text
            Case DialogResult.Cancel
        End Select
        End Using
    End Sub

#Region " Methoden zum ein- und ausgeblendeten der nötigen Controls"

    ''' <summary>
    ''' Each refresh method enables exactly the controls whose values the matching insert handler
    ''' reads for the checked option.
    ''' </summary>
    Private Sub refreshFunctionModeGet()
        If optFunctionGet1.Checked Then
            cbFieldsGet.Enabled = True
        End If
    End Sub

    Private Sub refreshFunctionModeSet()
        If optFunctionSet1.Checked Then
            cbFieldsSet.Enabled = True
            txtValueSet.Enabled = True
            chkOverwriteAlways.Enabled = False
        ElseIf optFunctionSet2.Checked Then
            cbFieldsSet.Enabled = True
            txtValueSet.Enabled = True
            chkOverwriteAlways.Enabled = True
        End If
    End Sub

    Private Sub refreshFunctionModeSelect()
        If optFunctionSelect1.Checked Then

            txtStringList.Enabled = True
            txtDescriptionSelect.Enabled = True
            txtPreselectionSelect.Enabled = False
        ElseIf optFunctionSelect2.Checked Then

            txtStringList.Enabled = True
            txtDescriptionSelect.Enabled = True
            txtPreselectionSelect.Enabled = True
        End If

    End Sub

    Private Sub refreshFunctionModeUse()
        If optFunctionUse1.Checked Then

            cbPicklist.Enabled = True
            txtSearchTermUse.Enabled = True
            txtSourceCommentUse.Enabled = False
            cbTargetField.Enabled = False
            chkExpendable.Enabled = False
            chkMultiple.Enabled = False
        ElseIf optFunctionUse2.Checked Then

            cbPicklist.Enabled = True
            txtSearchTermUse.Enabled = True
            txtSourceCommentUse.Enabled = True
            cbTargetField.Enabled = False
            chkExpendable.Enabled = False
            chkMultiple.Enabled = False
        ElseIf optFunctionUse3.Checked Then

            cbPicklist.Enabled = True
            txtSearchTermUse.Enabled = True
            txtSourceCommentUse.Enabled = True
            cbTargetField.Enabled = True
            chkExpendable.Enabled = False
            chkMultiple.Enabled = False
        ElseIf optFunctionUse4.Checked Then

            cbPicklist.Enabled = True
            txtSearchTermUse.Enabled = True
            txtSourceCommentUse.Enabled = True
            cbTargetField.Enabled = True
            chkExpendable.Enabled = True
            chkMultiple.Enabled = True
        End If
    End Sub

    Private Sub optFunctionGet1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFunctionGet1.CheckedChanged
        refreshFunctionModeGet()
    End Sub

    ''' <summary>
    ''' One handler serves every option of a group, because checking one option also unchecks
    ''' another and both raise CheckedChanged.
    ''' </summary>
    Private Sub optFunctionSet1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFunctionSet1.CheckedChanged, optFunctionSet2.CheckedChanged
        refreshFunctionModeSet()
    End Sub

    Private Sub optFunctionSelect1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFunctionSelect1.CheckedChanged, optFunctionSelect2.CheckedChanged
        refreshFunctionModeSelect()
    End Sub

    Private Sub optFunctionUse1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optFunctionUse1.CheckedChanged, optFunctionUse2.CheckedChanged, optFunctionUse3.CheckedChanged, optFunctionUse4.CheckedChanged
        refreshFunctionModeUse()
    End Sub

#End Region

#End Region

#Region " Closing "

    ''' <summary>
    ''' Asks for confirmation only when the editor has something to undo and the dialog is not
    ''' closing with OK; answering No cancels the close.
    ''' </summary>
    Private Sub SourceSelectionForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Me.txtCode.CanUndo = True AndAlso Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            Select Case MsgBox("Wollen Sie ihre Änderungen wirklich verwerfen?", MsgBoxStyle.YesNo)
                Case MsgBoxResult.Yes
                    e.Cancel = False
                Case MsgBoxResult.No
                    e.Cancel = True
            End Select
        End If
    End Sub

#End Region

#Region " Bearbeiten "

    Private Sub menuItemCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemCut.Click
        txtCode.Cut()
    End Sub

    Private Sub menuItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemCopy.Click
        txtCode.Copy()
    End Sub

    Private Sub menuItemInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemPaste.Click
        ' Pasting in the UnicodeText format inserts plain text only, without rich-text formatting
        ' from the clipboard.
        txtCode.Paste(DataFormats.GetFormat("UnicodeText"))
    End Sub

    ''' <summary>
    ''' Before the context menu opens, the undo, redo and paste items are enabled according to the
    ''' editor's state and their captions name the pending action.
    ''' </summary>
    Private Sub menuContextMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuContextMenu.Popup
        If txtCode.CanUndo Then
            menuItemUndo.Enabled = True
        Else
            menuItemUndo.Enabled = False
        End If

        Select Case txtCode.UndoActionName
            Case ""
                menuItemUndo.Text = "Rückgängig"
            ' An undo action named Unbekannt is captioned as inserting a function; an empty name
            ' gives the plain caption.
            Case "Unbekannt"
                menuItemUndo.Text = "Rückgängig - Funktion einfügen"
            Case Else
                menuItemUndo.Text = "Rückgängig - " & txtCode.UndoActionName
        End Select

        If txtCode.CanRedo Then
            menuItemRedo.Enabled = True
        Else
            menuItemRedo.Enabled = False
        End If

        Select Case txtCode.RedoActionName
            Case ""
                menuItemRedo.Text = "Wiederholen"
            Case "Unbekannt"
                menuItemRedo.Text = "Wiederholen - Funktion einfügen"
            Case Else
                menuItemRedo.Text = "Wiederholen - " & txtCode.RedoActionName
        End Select

        ' Paste is offered only when the clipboard holds data the editor can paste as Unicode
        ' text.
        If txtCode.CanPaste(DataFormats.GetFormat("UnicodeText")) Then
            menuItemPaste.Enabled = True
        Else
            menuItemPaste.Enabled = False
        End If
    End Sub

    Private Sub menuItemSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemSelectAll.Click
        txtCode.SelectAll()
    End Sub

    Private Sub menuItemUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemUndo.Click
        txtCode.Undo()
    End Sub

    Private Sub menuItemRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuItemRedo.Click
        txtCode.Redo()
    End Sub

#End Region

#Region " Zeilen-Angabe "

    Private Sub txtCode_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCode.SelectionChanged
        refreshZeilenAngabe()
    End Sub

    ''' <summary>
    ''' Shows the 1-based line of the caret, or the first and last line of a selection, e.g. a
    ''' selection from line index 0 to line index 2 gives Zeile: 1 - 3.
    ''' </summary>
    Private Sub refreshZeilenAngabe()
        Try
            Dim NumFirstLine As Integer = txtCode.GetLineFromCharIndex(txtCode.SelectionStart) + 1
            ' The end line is taken at SelectionStart + SelectionLength, the position just after
            ' the selection.
            Dim NumLastLine As Integer = txtCode.GetLineFromCharIndex(txtCode.SelectionStart + txtCode.SelectionLength) + 1
            If NumFirstLine = NumLastLine Then
                lblZeile.Text = "Zeile: " & NumFirstLine.ToString
            Else
                lblZeile.Text = "Zeile: " & NumFirstLine.ToString & " - " & NumLastLine.ToString
            End If
        Catch ex As Exception
            ' If the line lookup fails, the label is cleared instead of showing a wrong line.
            lblZeile.Text = ""
        End Try
    End Sub


#End Region

#End Region

End Class
