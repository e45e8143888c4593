' Gives scripts access to the current contact, group or company record of the host application. It
' reads and writes field values by display name, fills {!Field} placeholders in script text, and
' shows selection dialogs for semicolon-separated strings and for picklist entries. Each public
' call first clears the shared error text. Failures set that text, show it in a message box when
' showErrorMessage is on, and return "" or Nothing instead of throwing, so callers check
' hasAnError, ErrorMessage and Canceled after each call. Field access maps the display name to a
' descriptor from the region's descriptor list and then takes the current record from application
' state; region, overwrite, expand, multiple, size and position defaults come from the values
' handed to the constructor.
Imports Act.Framework
Imports DalraRel.SybeVel3.Plugin
Imports Act.Framework.EventSystem
Imports Act.Framework.MutableEntities
Imports Act.Framework.Phones

Public Class AutoDataScript


    ''' <summary>
    ''' Host application object: it supplies the framework, the application state that holds the
    ''' current records, and the owner window for every dialog shown here.
    ''' </summary>
    Private WithEvents m_ACTApp As Act.UI.ActApplication

    ''' <summary>
    ''' Taken from m_ACTApp in the constructor and used for the per-region field descriptor lists
    ''' and for the phone manager.
    ''' </summary>
    Private WithEvents m_ACTFramework As ActFramework
    ''' <summary>
    ''' Control that supplies the defaults OverwriteAlways, Expandable, Multiple, AutoDataFormSize
    ''' and PositionMode; it is also the anchor that positionControl places dialogs next to.
    ''' </summary>
    Private oAutoData3 As AutoData3
    ''' <summary>
    ''' Source of the message texts, looked up by an enmResText key, with arguments such as field
    ''' name and value filled in.
    ''' </summary>
    Private m_Res As clRes


    ''' <summary>
    ''' Region that the public overloads pass on; it decides both which descriptor list is searched
    ''' and which current record (contact, group or company) is read or written.
    ''' </summary>
    Private m_lFormularMode As AutoData3.enmRegion

    ''' <summary>
    ''' When True, setFieldValue still resolves the field but only announces the write in a message
    ''' box and never touches the record.
    ''' </summary>
    Private bTestMode As Boolean


    ''' <summary>
    ''' showErrorMessage starts as True, so every failure pops up a message box until the caller
    ''' turns it off; Canceled starts as False.
    ''' </summary>
    Public Sub New(ByVal oACTApp As Act.UI.ActApplication, ByVal oAutoDataControl As AutoData3, ByVal oRes As clRes, ByVal lFormularMode As AutoData3.enmRegion, ByVal testMode As Boolean)
        clearError()
        m_ACTApp = oACTApp
        m_ACTFramework = m_ACTApp.ActFramework
        oAutoData3 = oAutoDataControl
        m_Res = oRes
        m_lFormularMode = lFormularMode
        bTestMode = testMode
        clearError()
        m_bCanceled = False
        m_bShowErrorMessage = True
    End Sub


    ''' <summary>
    ''' The control (v6) hands over its host region; the texts come from locStrings.
    ''' </summary>
    Public Sub New(ByVal oACTApp As Act.UI.ActApplication, ByVal oAutoDataControl As AutoData3, ByVal oActRegion As SybeVel6.Plugin.ActGlobal.ActRegion, ByVal testMode As Boolean)
        ' CType converts the region by its numeric value, so Contact, Group and Company must have
        ' the same numbers in both enums for the right record to be used.
        Me.New(oACTApp, oAutoDataControl, New clRes("locStrings"), CType(oActRegion, AutoData3.enmRegion), testMode)
    End Sub

    ''' <summary>
    ''' Replaces each {!DisplayName} with the current record's value before the script is compiled.
    ''' Quotes in the value are doubled, and the typographic and full-width quotes that VB also reads
    ''' as quotes are put in as ChrW, so the value cannot end a string literal early and keeps its
    ''' characters. An unknown field leaves the error set and returns Nothing.
    ''' </summary>
    Public Function FillACTFieldPlaceHolders(ByVal sCode As String) As String
        clearError()
        ' A Nothing script comes back unchanged with the error cleared.
        If sCode Is Nothing Then Return sCode
        Dim sBuffer As String = sCode
        Dim iPos1 As Integer = sBuffer.IndexOf("{!")
        Do While iPos1 >= 0
            ' The first "}" after the marker closes the name, and everything between "{!" and "}",
            ' spaces included, is used as the display name.
            Dim iPos2 As Integer = sBuffer.IndexOf("}", iPos1)
            ' Uses the constructor's region; getFieldValue clears the error itself and sets it
            ' again if the field or record cannot be read.
            Dim sValue As String = getFieldValue(sBuffer.Substring(iPos1 + 2, iPos2 - iPos1 - 2))
            ' Stops at the first failing placeholder, and the replacements already made are
            ' dropped with it.
            If hasAnError Then Return Nothing
            ' Straight quotes are doubled first, so the quote characters that the later
            ' replacements add are not doubled again. Example: the value He said "hi" becomes He
            ' said ""hi"", which reads back as single quotes inside a literal. A typographic
            ' opening quote instead closes the literal, appends ChrW(&H201C) and reopens it.
            sValue = sValue.Replace("""", """""").Replace(ChrW(&H201C).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&H201C) & """) _
                .Replace(ChrW(&H201D).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&H201D) & """).Replace(ChrW(&HFF02).ToString, """ & Global.Microsoft.VisualBasic.ChrW(&HFF02) & """)
            ' Splices the escaped value in place of the whole "{!Name}" token, braces included.
            sBuffer = sBuffer.Substring(0, iPos1) & sValue & sBuffer.Substring(iPos2 + 1)
            ' The next search starts after the inserted value, so a value that itself contains
            ' "{!" is never treated as a placeholder. Example: a token at index 10 replaced by a
            ' 5-character value resumes the search at index 15.
            iPos1 = sBuffer.IndexOf("{!", iPos1 + sValue.Length)
        Loop
        Return sBuffer
    End Function

#Region "Error/Cancel"

    Private m_bShowErrorMessage As Boolean
    ''' <summary>
    ''' Governs only the error boxes; the overwrite question and the test-mode notice in
    ''' setFieldValue are shown whatever this is set to.
    ''' </summary>
    Public Property showErrorMessage() As Boolean
        Get
            Return m_bShowErrorMessage
        End Get
        Set(ByVal value As Boolean)
            m_bShowErrorMessage = value
        End Set
    End Property

    Private m_sError As String
    ''' <summary>
    ''' Both Nothing and "" mean no error; clearError stores "".
    ''' </summary>
    Public ReadOnly Property hasAnError() As Boolean
        Get
            If m_sError Is Nothing Then Return False
            If m_sError = "" Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Never returns Nothing, so callers can show or compare it directly.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            If Not m_sError Is Nothing Then Return m_sError
            Return ""
        End Get
    End Property

    Public Sub clearError()
        m_sError = ""
    End Sub

    ''' <summary>
    ''' Set by selectString and usePicklist when their dialog ends with anything but OK, and reset
    ''' to False at the start of each of those calls.
    ''' </summary>
    Private m_bCanceled As Boolean
    Public ReadOnly Property Canceled() As Boolean
        Get
            Return m_bCanceled
        End Get
    End Property

#End Region

#Region "Constants"

    ''' <summary>
    ''' Separates the search term from the value inside a picklist entry, as in "term=value".
    ''' </summary>
    Public Const sSeperator1 As String = "="
    ''' <summary>
    ''' Separates the items of the selectString input list and of stored or returned multi-select
    ''' values.
    ''' </summary>
    Public Const sSeperator2 As String = ";"
    Public Const sSeperator3 As String = ","

#End Region

    ''' <summary>
    ''' Returns Nothing for an empty name or for a region other than the three handled, which is how
    ''' an unmatched display name turns into the field-not-found error. The parameter named m_ACTApp
    ''' hides the class field of the same name inside this function, and callers pass that field.
    ''' </summary>
    Private Function getField(ByRef m_ACTApp As Act.UI.ActApplication, ByVal lRegion As AutoData3.enmRegion, ByVal sField As String) As MutableEntityFieldDescriptor

        If Not (m_ACTApp Is Nothing) AndAlso Not sField = "" Then
            Select Case lRegion
                Case AutoData3.enmRegion.Contact
                    Return m_ACTApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                Case AutoData3.enmRegion.Group
                    Return m_ACTApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                Case AutoData3.enmRegion.Company
                    Return m_ACTApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps a display name to the internal field name, and the first descriptor whose DisplayName
    ''' equals sField wins. Returns "" when none match, which makes getField return Nothing, so
    ''' callers report the FeldNichtGefunden text.
    ''' </summary>
    Private Function getFieldFullName(ByVal sField As String, ByRef Fields As MutableEntityFieldDescriptor()) As String
        ' A Nothing descriptor array gives "".
        If Not Fields Is Nothing Then
            For Each oField As MutableEntityFieldDescriptor In Fields
                ' Needs an exact match of the whole display name.
                If oField.DisplayName = sField Then Return oField.Name
            Next
        End If
        Return ""
    End Function



    ''' <summary>
    ''' Run after a successful write to a type-17 field. It sets RawNumber to the digits of
    ''' FormattedNumber and saves only when the two differ, so an already consistent number causes
    ''' no second Update. Example: the formatted number "+49 (30) 123-45" gives the raw number
    ''' "493012345".
    ''' </summary>
    Private Sub VerifyPhoneNumbers(ByVal oItem As MutableEntity, ByVal oField As MutableEntityFieldDescriptor)
        Try

            'Telefonnummern überprüfen
            '----------------------------------------------------------------------
            'Read out phone number of current contact
            Dim PhoneNumber As Phones.PhoneNumberFieldDescriptor
            Dim PhoneNumberStructure As Phones.PhoneNumber
            ' The phone descriptor is looked up by the field's internal Name, not its display
            ' name.
            PhoneNumber = m_ACTFramework.PhoneManager.GetPhoneNumberFieldDescriptor(oField.Name)


            PhoneNumberStructure = CType(PhoneNumber.GetValue(oItem), Act.Framework.Phones.PhoneNumber)
            If PhoneNumberStructure Is Nothing = False Then
                If String.Compare(PhoneNumberStructure.RawNumber, FilterPhoneNumbers(PhoneNumberStructure.FormattedNumber)) = 0 Then

                Else
                    PhoneNumberStructure.RawNumber = FilterPhoneNumbers(PhoneNumberStructure.FormattedNumber)
                    PhoneNumber.SetValue(oItem, PhoneNumberStructure)

                    'Save the phone number structure
                    oItem.Update()
                End If
            End If

        Catch ex As Exception
            ' Errors are stored rather than thrown, so setFieldValue checks hasAnError right after
            ' this call.
            m_sError = "Bei der Funktion VerifyPhoneNumbers ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the ASCII characters 0 to 9, in their original order; other digit characters and
    ''' all separators are dropped, and Nothing gives "".
    ''' </summary>
    Private Function FilterPhoneNumbers(ByVal sNumbers As String) As String
        Dim i As Integer
        Dim b As New System.Text.StringBuilder
        If sNumbers Is Nothing Then Return ""

        'Filter out non numeric characters
        For i = 0 To sNumbers.Length - 1
            If (sNumbers.Chars(i) >= ("0"c)) AndAlso (sNumbers.Chars(i) <= ("9"c)) Then

                b.Append(sNumbers.Chars(i))
            End If
        Next

        Return b.ToString()
    End Function

    ''' <summary>
    ''' Works out a screen point next to the parent control for the chosen mode and then clamps it
    ''' to the primary screen's working area. Example for UntenNachLinks: with a parent 200x30 and a
    ''' child 300 wide, the local point is (-100, 30), so the right edges line up below the parent.
    ''' UntenNachRechts instead puts the child's top-left corner at the parent's bottom-left corner.
    ''' </summary>
    Private Sub positionControl(ByRef frmChild As Windows.Forms.Form, ByRef parentControl As System.Windows.Forms.Control, ByVal Mode As AutoData3.enmPositionMode)

        If frmChild Is Nothing Then Exit Sub
        If parentControl Is Nothing Then Exit Sub
        Dim newLocation As Point

        'Anhand der Werte in Mode die Location aktualisieren
        Select Case Mode

            Case AutoData3.enmPositionMode.UntenNachRechts
                ' Local point (0, Height): below the parent, starting at its left edge.
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(0, parentControl.Height))

            Case AutoData3.enmPositionMode.UntenNachLinks
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(parentControl.Width - frmChild.Width, parentControl.Height))

            Case AutoData3.enmPositionMode.LinksNachUnten
                ' Left of the parent with the top edges aligned.
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(-frmChild.Width, 0))

            Case AutoData3.enmPositionMode.LinksNachOben
                ' Left of the parent with the bottom edges aligned.
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(-frmChild.Width, parentControl.Height - frmChild.Height))

            Case AutoData3.enmPositionMode.ObenNachLinks
                ' Above the parent with the right edges aligned.
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(parentControl.Width - frmChild.Width, -frmChild.Height))

            Case AutoData3.enmPositionMode.ObenNachRechts
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(0, -frmChild.Height))

            Case AutoData3.enmPositionMode.RechtssNachOben
                ' Right of the parent with the bottom edges aligned.
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(parentControl.Width, parentControl.Height - frmChild.Height))

            Case AutoData3.enmPositionMode.RechtsNachUnten
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(parentControl.Width, 0))

            ' Any other mode falls back to the same placement as UntenNachRechts.
            Case Else ' UntenNachRechts
                newLocation = parentControl.PointToScreen(New System.Drawing.Point(0, parentControl.Height))

        End Select

        'Make sure the Form doesn't get out of Screen
        'Obere Kante des Fensters <0
        If 0 > newLocation.Y Then newLocation.Y = 0

        'Untere Kante des Fesnters > Screen
        If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height < newLocation.Y Then
            ' The bottom clamp is checked against the primary screen's working-area height only,
            ' after the top clamp.
            newLocation.Y = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - frmChild.Height
        End If

        'Linke Kante des Fensters <0
        If 0 > newLocation.X Then newLocation.X = 0

        'Rechte Kante des Fenster > Screen
        If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width < newLocation.X Then
            newLocation.X = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - frmChild.Width
        End If

        frmChild.SetDesktopLocation(newLocation.X, newLocation.Y)

    End Sub


#Region "getFieldValue"

    ''' <summary>
    ''' Uses the region given to the constructor.
    ''' </summary>
    Public Function getFieldValue(ByVal sField As String) As String
        Return getFieldValue(sField, m_lFormularMode)
    End Function
    ''' <summary>
    ''' Returns "" both for an empty field and on failure, so callers must check hasAnError to tell
    ''' the two apart. The steps are: pick the descriptor list, map the display name, fetch the
    ''' current record, read the value, then format it.
    ''' </summary>
    Private Function getFieldValue(ByVal sField As String, ByVal lFormularMode As AutoData3.enmRegion) As String

        'ErrorHandler und CancelHandler
        clearError()

        Dim Values As Object
        Dim FieldValue As String

        '------ Current Entity
        Dim oEntity As Act.Framework.MutableEntities.MutableEntity

        '------ Field
        Dim ListField As MutableEntityFieldDescriptor
        Dim Fields As MutableEntityFieldDescriptor()

        Try
            ' The descriptor list depends on the region; getFieldFullName then maps the display
            ' name to the internal name.
            Select Case lFormularMode
                Case AutoData3.enmRegion.Contact
                    Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors()
                Case AutoData3.enmRegion.Group
                    Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors()
                Case AutoData3.enmRegion.Company
                    Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors()
            End Select

            ' An unmatched display name gives "", getField then returns Nothing, and the branch
            ' below reports FeldNichtGefunden.
            ListField = getField(m_ACTApp, lFormularMode, getFieldFullName(sField, Fields))
        Catch ex As Exception
            m_sError = "Beim Finden des FieldDescriptors ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End Try

        If ListField Is Nothing Then
            m_sError = m_Res.GetText(clRes.enmResText.FeldNichtGefunden, sField)
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End If

        Try
            Select Case lFormularMode
                Case AutoData3.enmRegion.Contact
                    oEntity = m_ACTApp.ApplicationState.CurrentContact
                Case AutoData3.enmRegion.Group
                    oEntity = m_ACTApp.ApplicationState.CurrentGroup
                Case AutoData3.enmRegion.Company
                    oEntity = m_ACTApp.ApplicationState.CurrentCompany
            End Select
        Catch ex As Exception
            m_sError = "Beim Bestimmen des aktuellen Datensatzes ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End Try


        'Find the value of the field
        Try
            ' Reads the field from the record that is current in the host application right now.
            Values = ListField.GetValue(oEntity)
        Catch ex As Exception
            m_sError = "Bei Field.GetValue() ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End Try

        ' An unset field gives "" without an error.
        If Values Is Nothing Then
            FieldValue = ""
        Else
            Try
                ' Passing False formats with the current culture.
                FieldValue = convertFieldValue(ListField, Values, False)
            Catch ex As Exception
                m_sError = "Bei der Funktion convertFieldValue ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)

                Return ""
            End Try


        End If

        Return FieldValue
    End Function
#End Region

    ''' <summary>
    ''' Formats a value by its field type code. Codes 7 (Integer) and 8 and 9 (Decimal) use the
    ''' chosen culture's number format without grouping. Example: Decimal 1234.5 gives "1234,5"
    ''' under a German current culture and "1234.5" when bCultureEnUS is True. Codes 10 to 13 are
    ''' cast to Date and formatted with the current culture, whatever the flag says. Every other
    ''' code is converted with CType to String.
    ''' </summary>
    Private Function convertFieldValue(ByVal Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor, ByVal Value As Object, ByVal bCultureEnUS As Boolean) As String
        Dim sReturn As String = ""
        Dim oCultureInfo As System.Globalization.CultureInfo
        If bCultureEnUS = True Then
            oCultureInfo = New System.Globalization.CultureInfo("en-us")
        Else
            oCultureInfo = System.Globalization.CultureInfo.CurrentCulture
        End If


        Select Case Field.ACTFieldType
            Case CType(7, Database.FieldDataType)
                ' CType throws when Value does not convert; getFieldValue catches that and reports
                ' the convertFieldValue error.
                Dim dNumber As Integer = CType(Value, Integer)
                sReturn = dNumber.ToString(oCultureInfo.NumberFormat)

            Case CType(9, Database.FieldDataType)
                Dim dNumber As Decimal = CType(Value, Decimal)
                sReturn = dNumber.ToString(oCultureInfo.NumberFormat)
            Case CType(8, Database.FieldDataType)

                Dim dNumber As Decimal = CType(Value, Decimal)
                sReturn = dNumber.ToString(oCultureInfo.NumberFormat)

            Case CType(0, Database.FieldDataType)

                ' Boolean.ToString ignores the provider and always yields "True" or "False".
                Dim bFlag As Boolean = CType(Value, Boolean)

                'What kind of flag do we have here? Checked/Unchecked?
                sReturn = bFlag.ToString(oCultureInfo.NumberFormat)
            Case CType(10, Database.FieldDataType)
                Dim dValue As Date = CType(Value, Date)
                ' Date part only, in the current culture's short date pattern.
                sReturn = dValue.ToShortDateString
            Case CType(12, Database.FieldDataType)
                Dim dValue As Date = CType(Value, Date)
                ' Full date and time in the current culture's default pattern.
                sReturn = dValue.ToString
            Case CType(11, Database.FieldDataType)
                Dim dValue As Date = CType(Value, Date)
                ' Time only, in the short time pattern.
                sReturn = dValue.ToShortTimeString
            Case CType(13, Database.FieldDataType)
                Dim dValue As Date = CType(Value, Date)
                sReturn = dValue.ToString


            Case CType(1, Database.FieldDataType)
                sReturn = CType(Value, String)
            Case CType(16, Database.FieldDataType)
                sReturn = CType(Value, String)
            Case CType(2, Database.FieldDataType)

                sReturn = CType(Value, String)
            Case CType(3, Database.FieldDataType)

                sReturn = CType(Value, String)
            Case CType(5, Database.FieldDataType)

                sReturn = CType(Value, String)
            Case CType(17, Database.FieldDataType)
                sReturn = CType(Value, String)
            Case CType(4, Database.FieldDataType)
                sReturn = CType(Value, String)
            Case CType(6, Database.FieldDataType)
                sReturn = CType(Value, String)
            Case Else
                ' Unlisted type codes are converted the same way as the text codes.
                sReturn = CType(Value, String)
        End Select

        Return sReturn
    End Function

#Region "setFieldValue"

    ''' <summary>
    ''' Takes the overwrite default from the control.
    ''' </summary>
    Public Sub setFieldValue(ByVal sField As String, ByVal sValue As String)
        setFieldValue(sField, sValue, oAutoData3.OverwriteAlways)
    End Sub

    Public Sub setFieldValue(ByVal sField As String, ByVal sValue As String, ByVal bOverwriteAlways As Boolean)
        setFieldValue(sField, sValue, bOverwriteAlways, m_lFormularMode)
    End Sub

    ''' <summary>
    ''' Resolves the field before the test-mode check, so an unknown field is reported even in test
    ''' mode. In live mode an empty old value is simply overwritten, an equal one is left alone, and
    ''' a different one is overwritten only after a Yes/No question. Example: old "Berlin", new
    ''' "Bonn" asks first; old "Bonn", new "Bonn" writes nothing and sets no error.
    ''' </summary>
    Friend Sub setFieldValue(ByVal sField As String, ByVal sValue As String, ByVal bOverwriteAlways As Boolean, ByVal lFormularMode As AutoData3.enmRegion)
        clearError()

        '------ Current Entity
        Dim oEntity As Act.Framework.MutableEntities.MutableEntity

        '------ Field
        Dim ListField As MutableEntityFieldDescriptor
        Dim Fields As MutableEntityFieldDescriptor()

        Try
            Select Case lFormularMode
                Case AutoData3.enmRegion.Contact
                    Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors()
                Case AutoData3.enmRegion.Group
                    Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors()
                Case AutoData3.enmRegion.Company
                    Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors()
            End Select

            ListField = getField(m_ACTApp, lFormularMode, getFieldFullName(sField, Fields))
        Catch ex As Exception
            m_sError = "Beim Finden des FieldDescriptors ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Exit Sub
        End Try

        If ListField Is Nothing Then
            m_sError = m_Res.GetText(clRes.enmResText.FeldNichtGefunden, sField)
            If showErrorMessage = True Then MsgBox(m_sError)
            Exit Sub
        End If

        ' Test mode skips reading the record altogether.
        If Not bTestMode Then
            'Current Entity
            Try
                Select Case lFormularMode
                    Case AutoData3.enmRegion.Contact
                        oEntity = m_ACTApp.ApplicationState.CurrentContact
                    Case AutoData3.enmRegion.Group
                        oEntity = m_ACTApp.ApplicationState.CurrentGroup
                    Case AutoData3.enmRegion.Company
                        oEntity = m_ACTApp.ApplicationState.CurrentCompany
                End Select
            Catch ex As Exception
                m_sError = "Beim Bestimmen des aktuellen Datensatzes ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)
                Exit Sub
            End Try

            If Not bOverwriteAlways Then

                Dim sValueOld As String
                Try
                    ' An unset field reads as Nothing or "", and VB's string <> treats both as
                    ' empty, so such a field takes the direct-write branch below.
                    sValueOld = CStr(ListField.GetValue(oEntity))
                Catch ex As Exception
                    m_sError = "Beim Bestimmen des aktuellen Feldinhalts ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                    If showErrorMessage = True Then MsgBox(m_sError)
                    Exit Sub
                End Try

                If sValueOld <> "" Then
                    ' Exact text comparison, so a value that differs only in case still triggers
                    ' the question.
                    If sValueOld <> sValue Then
                        'Do you want to overwrite the...?
                        Dim writebackDialogResult As MsgBoxResult
                        writebackDialogResult = MsgBox(m_Res.GetText(clRes.enmResText.FeldUeberschreiben, sField, sValueOld, sValue), MsgBoxStyle.YesNo)
                        ' Answering No leaves the record unchanged with no error and Canceled
                        ' untouched.
                        If writebackDialogResult = MsgBoxResult.No Then

                        Else
                            ' Phone normalization runs only after the write succeeded, and only
                            ' for fields of type code 17.
                            setFieldValue(ListField, oEntity, sValue)
                            If hasAnError Then Exit Sub
                            If ListField.ACTFieldType = CType(17, Act.Framework.Database.FieldDataType) Then
                                VerifyPhoneNumbers(oEntity, ListField)
                                If hasAnError Then Exit Sub
                            End If
                        End If
                    End If
                Else
                    setFieldValue(ListField, oEntity, sValue)
                    If hasAnError Then Exit Sub
                    If ListField.ACTFieldType = CType(17, Act.Framework.Database.FieldDataType) Then
                        VerifyPhoneNumbers(oEntity, ListField)
                        If hasAnError Then Exit Sub
                    End If
                End If
            Else
                ' This path writes without reading or comparing the old value.
                setFieldValue(ListField, oEntity, sValue)
                If hasAnError Then Exit Sub
                If ListField.ACTFieldType = CType(17, Act.Framework.Database.FieldDataType) Then
                    VerifyPhoneNumbers(oEntity, ListField)
                    If hasAnError Then Exit Sub
                End If
            End If
        Else
            ' Nothing is written; the message only names the value and the field.
            MsgBox(m_Res.GetText(clRes.enmResText.MsgWriteTestmode, sValue, sField))
        End If

    End Sub



    ''' <summary>
    ''' Converts sValue with CType for the field's type before SetValue. A string that does not
    ''' convert, such as "abc" for type 7, lands in the catch with the FehlerBeiSetField text and nothing is
    ''' saved.
    ''' </summary>
    Private Sub setFieldValue(ByRef Field As MutableEntityFieldDescriptor, ByRef Entity As MutableEntity, ByVal sValue As String)

        ' String to Integer, Decimal, Date and Boolean conversion with CType follows the current
        ' culture. Example: under a German culture "12,5" becomes 12.5 for type 8 or 9. For type
        ' 0, numeric strings are accepted too, and any nonzero number becomes True.
        Try
            Select Case Field.ACTFieldType
                Case CType(7, Database.FieldDataType)
                    Dim value As Integer = CType(sValue, Integer)
                    Field.SetValue(Entity, value)
                Case CType(9, Database.FieldDataType)
                    Dim value As Decimal = CType(sValue, Decimal)
                    Field.SetValue(Entity, value)
                Case CType(8, Database.FieldDataType)
                    Dim value As Decimal = CType(sValue, Decimal)
                    Field.SetValue(Entity, value)
                Case CType(0, Database.FieldDataType)
                    Dim value As Boolean = CType(sValue, Boolean)
                    Field.SetValue(Entity, value)
                Case CType(10, Database.FieldDataType)
                    Dim value As Date = CType(sValue, Date)
                    Field.SetValue(Entity, value)
                Case CType(12, Database.FieldDataType)
                    Dim value As Date = CType(sValue, Date)
                    Field.SetValue(Entity, value)
                Case CType(11, Database.FieldDataType)
                    Dim value As Date = CType(sValue, Date)
                    Field.SetValue(Entity, value)
                Case CType(13, Database.FieldDataType)
                    Dim value As Date = CType(sValue, Date)
                    Field.SetValue(Entity, value)

                Case CType(1, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(16, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(2, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(3, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(5, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(17, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(4, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case CType(6, Database.FieldDataType)
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
                Case Else
                    Dim value As String = sValue
                    Field.SetValue(Entity, value)
            End Select
        Catch ex As Exception
            m_sError = m_Res.GetText(clRes.enmResText.FehlerBeiSetField, sValue, Field.DisplayName) & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)
            Exit Sub
        End Try

        Try
            ' Saves the record; a failure here is reported with the same FehlerBeiSetField text as
            ' a failed conversion, so the message does not say which step failed.
            Entity.Update()
        Catch ex As Exception
            m_sError = m_Res.GetText(clRes.enmResText.FehlerBeiSetField, sValue, Field.DisplayName) & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)
        End Try


    End Sub

#End Region

#Region "Control Select String"

    ''' <summary>
    ''' Shows the list with no preselection.
    ''' </summary>
    Public Function selectString(ByVal sStringList As String, ByVal sDescription As String) As String
        Return selectString(sStringList, sDescription, "")
    End Function

    ''' <summary>
    ''' Splits the list on ";". A single item is returned at once with no dialog and Canceled stays
    ''' False; two or more items open a dialog. Example: "A" returns "A", while "A;" gives the items
    ''' "A" and "" and shows the dialog. Nothing and "" are reported as errors.
    ''' </summary>
    Public Function selectString(ByVal sStringList As String, ByVal sDescription As String, ByVal sPreselection As String) As String
        Dim oForm As ChosePickListForm

        clearError()
        m_bCanceled = False

        If sStringList Is Nothing Then
            m_sError = "Fehler: sStringList ist Nothing."
            If showErrorMessage = True Then MsgBox(m_sError)
            Return ""
        End If


        If sStringList = "" Then
            m_sError = "Fehler: sStringList ist ein Leerstring"
            If showErrorMessage = True Then MsgBox(m_sError)
            Return ""
        End If

        Dim saList As String()
        ' CType of the one-character string gives ';' as the split character.
        saList = sStringList.Split(CType(AutoDataScript.sSeperator2, Char))


        If saList.Length = 1 Then
            Return saList(0)
        End If


        If saList.Length > 1 Then
            Try
                oForm = New ChosePickListForm()
            Catch ex As Exception
                m_sError = "Beim Erstellen des String-Auswahlfensters ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)

                Return ""
            End Try

            oForm.sPreselection = sPreselection

            oForm.Liste.Items.Clear()
            oForm.Liste.Items.AddRange(saList)

            If Not sDescription Is Nothing AndAlso Not sDescription = "" Then oForm.lblDescription.Text = sDescription

            Try
                ' Size comes from the control's getSize, using the form's MinimumSize as the
                ' floor.
                oForm.Size = oAutoData3.getSize(oAutoData3.AutoDataFormSize, oForm.MinimumSize)

                ' CenterParent and any mode value of 9 or higher center the dialog; other modes
                ' use manual placement next to the control.
                If oAutoData3.PositionMode = AutoData3.enmPositionMode.CenterParent Or oAutoData3.PositionMode >= 9 Then
                    oForm.StartPosition = Windows.Forms.FormStartPosition.CenterParent
                Else
                    oForm.StartPosition = Windows.Forms.FormStartPosition.Manual
                    positionControl(oForm, oAutoData3, oAutoData3.PositionMode)
                End If
            Catch ex As Exception
                m_sError = "Beim Positionieren des String-Auswahlfensters ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)

                Return ""
            End Try

            ' The form is owned by the host window while it is shown, and the Finally below
            ' removes it and disposes it on every exit, including the returns inside the Select.
            m_ACTApp.AddOwnedForm(oForm)
            Try

            Select Case oForm.ShowDialog(m_ACTApp)
                Case System.Windows.Forms.DialogResult.OK
                    'Entweder ist er ausgewählt (Wichtig!!!), oder ein eigener Wert wurde hinzugefügt
                    If oForm.Liste.SelectedItem.GetType.FullName.ToString = GetType(System.String).FullName Then
                        Return CStr(oForm.Liste.SelectedItem)
                    Else
                        m_sError = "Der ausgewählte Eintrag ist kein String."
                        If showErrorMessage = True Then MsgBox(m_sError)
                        Return ""
                    End If

                Case System.Windows.Forms.DialogResult.Cancel
                    ' Cancel and every other non-OK result both count as canceled and give "".
                    m_bCanceled = True
                    Return ""
                Case Else
                    m_bCanceled = True
                    Return ""
            End Select
            Finally
                m_ACTApp.RemoveOwnedForm(oForm)
                oForm.Dispose()
            End Try

        End If

        Return ""
    End Function


#End Region

#Region "Control Picklist"

    ''' <summary>
    ''' The propSourceCommentStandard text is built with a literal "{0}", which the String.Format call for lblQuelle
    ''' later fills with sSearchTerm.
    ''' </summary>
    Public Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String) As String
        ' The surrounding code only shows that this default text is resolved with "{0}" as its
        ' argument.
        Return usePicklist(sPicklist, sSearchTerm, m_Res.GetText(clRes.enmResText.propSourceCommentStandard, "{0}"))
    End Function

    Public Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String, ByVal sSourceComment As String) As String
        ' No target field, so nothing is preselected.
        Return usePicklist(sPicklist, sSearchTerm, sSourceComment, "")
    End Function

    Public Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String, ByVal sSourceComment As String, ByVal sTargetField As String) As String
        ' Expandable and Multiple defaults come from the control.
        Return usePicklist(sPicklist, sSearchTerm, sSourceComment, sTargetField, oAutoData3.Expandable, oAutoData3.Multiple)
    End Function

    Public Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String, ByVal sSourceComment As String, ByVal sTargetField As String, ByVal bExpandable As Boolean, ByVal bMultiple As Boolean) As String
        ' Uses the constructor's region for the target field.
        Return usePicklist(sPicklist, sSearchTerm, sSourceComment, sTargetField, bExpandable, bMultiple, m_lFormularMode)
    End Function

    ''' <summary>
    ''' Lists the picklist entries stored as "term=value" whose text starts with the search term
    ''' followed by "=", showing only the part after the first "=". Example: the entries
    ''' "Bank=North", "Bank=South" and "Bankett=Hall" with the term "Bank" list North and South;
    ''' "Bankett=Hall" is skipped because it does not start with "Bank=". The target field's current
    ''' value preselects items, then the dialog result is returned.
    ''' </summary>
    Private Function usePicklist(ByVal sPicklist As String, ByVal sSearchTerm As String, ByVal sSourceComment As String, ByVal sTargetField As String, ByVal bExpandable As Boolean, ByVal bMultiple As Boolean, ByVal lFormularMode As AutoData3.enmRegion) As String


        clearError()
        m_bCanceled = False

        Dim oPick As Act.Framework.PickLists.PickList
        Dim oPI As Act.Framework.PickLists.PickListItem

        Dim oForm As AutoData3Form

        Dim i As Integer



        'Pick suchen
        oPick = m_ACTApp.ActFramework.PickLists.GetPickList(sPicklist)

        If oPick Is Nothing Then
            m_sError = m_Res.GetText(clRes.enmResText.PicklistNichtGefunden, sPicklist)
            If showErrorMessage = True Then MsgBox(m_sError)
            Return ""
        End If

        ' Only string picklists are accepted, and any other type ends with the
        ' PicklistFalscherTyp text.
        If oPick.Type <> Act.Framework.PickLists.PickListType.String Then
            m_sError = m_Res.GetText(clRes.enmResText.PicklistFalscherTyp)
            If showErrorMessage = True Then MsgBox(m_sError)
            Return ""
        End If

        Try
            oForm = New AutoData3Form()
        Catch ex As Exception
            m_sError = "Beim Erstellen des AutoData3-Auswahlfensters ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End Try

        ' The form receives the application, the texts, the search term and the picklist name.
        oForm.m_ACTApp = m_ACTApp
        oForm.m_res = m_Res
        oForm.sSuchWort = sSearchTerm
        oForm.sPickList = sPicklist


        'Die Quellenangabe einstellen wenn nicht leer
        If Not sSourceComment Is Nothing AndAlso Not sSourceComment = "" Then oForm.lblQuelle.Text = String.Format(sSourceComment, sSearchTerm)

        ' The column header shows the picklist name, and with ascending sorting set before adding,
        ' items are shown in alphabetical order.
        oForm.lvListe.Columns(0).Text = sPicklist
        oForm.lvListe.Items.Clear()
        oForm.lvListe.Sorting = Windows.Forms.SortOrder.Ascending

        'Prüfen ob der richtige Picklist Eintrag in der Liste vorhanden ist
        Dim iMatchCount As Integer = 0
        Try
            For Each oPI In oPick.Items
                If oPI.Value.ToString.StartsWith(sSearchTerm & sSeperator1) Then
                    ' The entry is cut after the first "=", so a value that contains "=" keeps it.
                    oForm.lvListe.Items.Add(oPI.Value.ToString.Substring(oPI.Value.ToString.IndexOf(sSeperator1) + sSeperator1.Length))
                    iMatchCount = iMatchCount + 1
                End If
            Next
        Catch ex As Exception
            m_sError = "Beim Durchsuchen der Dropdown-Liste ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End Try


        'When Multiple then all even if iMatchCount = 1
        If bMultiple = True Then
            ' Multiple mode uses check boxes, and the result is built from checked items rather
            ' than the selection.
            oForm.lvListe.CheckBoxes = True
        Else
            oForm.lvListe.CheckBoxes = False
        End If

        Dim prefilled As String
        Dim rValue As String
        Dim ListField As MutableEntityFieldDescriptor
        Dim Fields As MutableEntityFieldDescriptor()


        'Versuchen, Felder vorzubelegen
        If Not sTargetField Is Nothing AndAlso Not sTargetField = "" Then
            prefilled = sTargetField
        Else
            prefilled = ""
        End If

        If prefilled <> "" Then


            Try

                Select Case lFormularMode
                    Case AutoData3.enmRegion.Contact
                        Fields = m_ACTFramework.Contacts.GetContactFieldDescriptors()
                    Case AutoData3.enmRegion.Group
                        Fields = m_ACTFramework.Groups.GetGroupFieldDescriptors()
                    Case AutoData3.enmRegion.Company
                        Fields = m_ACTFramework.Companies.GetCompanyFieldDescriptors()
                End Select
                ListField = getField(m_ACTApp, lFormularMode, getFieldFullName(prefilled, Fields))


            Catch ex As Exception
                m_sError = "Beim Finden des FieldDescriptors ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)

                Return ""
            End Try


            If ListField Is Nothing Then
                m_sError = m_Res.GetText(clRes.enmResText.FeldNichtGefunden, prefilled)
                If showErrorMessage = True Then MsgBox(m_sError)
                Return ""
            End If

            '------ Current Entity
            Dim oEntity As Act.Framework.MutableEntities.MutableEntity
            Try
                Select Case lFormularMode
                    Case AutoData3.enmRegion.Contact
                        oEntity = m_ACTApp.ApplicationState.CurrentContact
                    Case AutoData3.enmRegion.Group
                        oEntity = m_ACTApp.ApplicationState.CurrentGroup
                    Case AutoData3.enmRegion.Company
                        oEntity = m_ACTApp.ApplicationState.CurrentCompany
                End Select
            Catch ex As Exception
                m_sError = "Beim Bestimmen des aktuellen Datensatzes ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)

                Return ""
            End Try

            'Find the value of the field
            Try
                rValue = CStr(ListField.GetValue(oEntity))
            Catch ex As Exception
                m_sError = "Bei Field.GetValue() ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
                If showErrorMessage = True Then MsgBox(m_sError)

                Return ""
            End Try


            ' An empty stored value preselects nothing.
            If rValue <> "" Then
                If bMultiple = False Then
                    Dim e As Integer
                    'First: handling if only one value is returned, 
                    'Loop through all samples, and select if there is a match
                    For e = 0 To oForm.lvListe.Items.Count - 1
                        ' Single mode selects the first item whose text equals the stored value
                        ' exactly.
                        If oForm.lvListe.Items(e).Text = rValue Then
                            'Select the found entry. Will show when the form is shown
                            oForm.lvListe.Items(e).Selected = True
                            Exit For
                        End If
                    Next
                Else


                    ' Multiple mode splits the stored value on ";" and checks every list item
                    ' equal to one of the parts. Example: the stored value "North;South" checks
                    ' both items.
                    Dim allSelected As String() = rValue.Split(CType(AutoDataScript.sSeperator2, Char))
                    If (allSelected Is Nothing) = False Then
                        Dim k As Integer
                        Dim t As Integer
                        For k = 0 To oForm.lvListe.Items.Count - 1
                            'select all already selected items
                            For t = 0 To allSelected.Length - 1
                                If oForm.lvListe.Items(k).Text = allSelected(t) Then
                                    oForm.lvListe.Items(k).Checked = True
                                    Exit For
                                End If
                            Next
                        Next
                    End If
                End If


            End If
        End If


        'Prüfen, was getan werden soll
        If iMatchCount = 1 And bExpandable = False And bMultiple = False Then
            ' Exactly one match, with neither expand nor multiple, is returned without showing the
            ' dialog and leaves Canceled False. Zero matches still show the dialog, even an empty
            ' one.
            Return oForm.lvListe.Items(0).Text
            'Ende, wenn so 

        End If

        ' The edit panel is shown only when expandable.
        If bExpandable = True Then
            'Ok
            oForm.PanelEdit.Visible = True
        Else
            oForm.PanelEdit.Visible = False
        End If

        Try
            oForm.FormBorderStyle = Windows.Forms.FormBorderStyle.None

            oForm.Size = oAutoData3.getSize(oAutoData3.AutoDataFormSize, oForm.MinimumSize)

            ' Column width is the form width minus 24 pixels. Example: a form 300 wide gives a
            ' column 276 wide.
            oForm.lvListe.Columns(0).Width = oForm.Width - 4 - 20

            If oAutoData3.PositionMode = AutoData3.enmPositionMode.CenterParent Or oAutoData3.PositionMode >= 9 Then
                oForm.StartPosition = Windows.Forms.FormStartPosition.CenterParent
            Else
                oForm.StartPosition = Windows.Forms.FormStartPosition.Manual
                positionControl(oForm, oAutoData3, oAutoData3.PositionMode)
            End If
        Catch ex As Exception
            m_sError = "Beim Positionieren des AutoData3-Auswahlfensters ist ein Fehler aufgetreten." & vbCrLf & vbCrLf & ex.Message
            If showErrorMessage = True Then MsgBox(m_sError)

            Return ""
        End Try


        ' Same owned-form pattern as in selectString; the Finally removes and disposes the form on
        ' every exit from the dialog.
        m_ACTApp.AddOwnedForm(oForm)
        Try

        Select Case oForm.ShowDialog(m_ACTApp)
            Case System.Windows.Forms.DialogResult.OK
                'Entweder ist er ausgewählt (Wichtig!!!), oder ein eigener Wert wurde hinzugefügt

                'Return the selected Item
                If bMultiple = False Then
                    ' OK with nothing selected returns "" without setting Canceled, so it looks
                    ' like an empty choice.
                    If oForm.lvListe.SelectedItems.Count <> 0 Then
                        Return oForm.lvListe.SelectedItems(0).Text
                    Else
                        Return ""
                    End If
                Else
                    ' Checked items are joined with ";" in list order and the trailing separator
                    ' is cut. Example: North and South checked gives "North;South"; nothing
                    ' checked gives "".
                    Dim sComplete As String = ""
                    For i = 0 To oForm.lvListe.Items.Count - 1
                        If oForm.lvListe.Items(i).Checked = True Then
                            sComplete = sComplete & oForm.lvListe.Items(i).Text & sSeperator2
                        End If
                    Next
                    'Cut last separator
                    If sComplete.Length > 0 Then sComplete = sComplete.Substring(0, sComplete.Length - 1)
                    Return sComplete

                End If

            Case System.Windows.Forms.DialogResult.Cancel
                'Return All
                m_bCanceled = True
                Return ""
            Case Else
                'Return All
                m_bCanceled = True
                Return ""
        End Select
        Finally
            m_ACTApp.RemoveOwnedForm(oForm)
            oForm.Dispose()
        End Try

        Return ""
    End Function

#End Region

End Class
'Namespace End
