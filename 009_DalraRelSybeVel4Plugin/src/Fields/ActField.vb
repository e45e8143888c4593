Namespace Fields
''' <summary>
''' Repräsentiert ein ACT-Feld.
''' Enthält Funktionen, um Feldwerte abzufragen oder zu setzen.
''' </summary>
Public Class ActField
    Implements IHasErrorManager

    ''' <summary>
    ''' Every framework lookup in this class goes through this application object. getField returns
    ''' Nothing when it is missing, while the other lookups rely on it being set.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication

    ''' <summary>
    ''' Failures are recorded here per instance instead of being thrown; only unexpected exceptions
    ''' are shown in a message box.
    ''' </summary>
    Private oErrorManager As IErrorManager

    Private _Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor

    Public ReadOnly Property Name() As String
        Get
            Return _Field.Name
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            Return _Field.DisplayName
        End Get
    End Property


    Public ReadOnly Property Descriptor() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Get
            Return _Field
        End Get
    End Property

    ''' <summary>
    ''' The region is derived from the runtime type of the loaded descriptor. With no field loaded
    ''' it is UNKNOWN.
    ''' </summary>
    Public ReadOnly Property ActRegion() As ActGlobal.ActRegion
        Get
            If Not (_Field Is Nothing) Then
                If TypeOf (_Field) Is Act.Framework.Contacts.ContactFieldDescriptor Then
                    Return ActGlobal.ActRegion.Contact
                ElseIf TypeOf (_Field) Is Act.Framework.Groups.GroupFieldDescriptor Then
                    Return ActGlobal.ActRegion.Group
                ElseIf TypeOf (_Field) Is Act.Framework.Companies.CompanyFieldDescriptor Then
                    Return ActGlobal.ActRegion.Company
                End If
            Else
                Return ActGlobal.ActRegion.UNKNOWN
            End If
        End Get
    End Property


    Public ReadOnly Property ErrorManager() As IErrorManager Implements DalraRel.SybeVel4.Plugin.IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    Public Sub New(ByRef actApp As Act.UI.ActApplication)
        Try
            oActApp = actApp
            Try
                If oErrorManager Is Nothing Then
                    ' The header carries the full type name, so collected messages identify this
                    ' class.
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If
            Catch ex As Exception
                'Keinen Fehler auslösen, hier gibt es keinen Grund zur Panik,
                'falls der Error Manager nicht instanziiert werden konnte...'
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActField.New()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Lädt das ACT-Feld mit dem Namen (nicht dem Anzeigenamen).
    ''' </summary>
    ''' <param name="region"> Die Grundlage, auf welcher das Feld gesucht werden soll. </param>
    ''' <param name="sName"> Der Name des Feldes, welches geladen werden soll. </param>
    Public Sub loadFieldByName(ByVal region As ActGlobal.ActRegion, ByVal sName As String)
        Try
            ' A failed lookup overwrites any previously loaded field with Nothing, so the object
            ' then has no field.
            _Field = getField(region, sName)
            If _Field Is Nothing Then
                oErrorManager.SetError(String.Format(ResFields.FieldNotFoundRealName, ActGlobal.getRegionFieldName(region, False), sName))
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActField.loadFieldByName()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Lädt das ACT-Feld mit dem DisplayName.
    ''' </summary>
    ''' <param name="region"> Die Grundlage, auf welcher das Feld gesucht werden soll. </param>
    ''' <param name="displayName"> Der Name des Feldes, welches geladen werden soll. </param>
    Public Sub loadFieldByDisplayName(ByVal region As ActGlobal.ActRegion, ByVal displayName As String)
        Try
            ' An unsupported region yields Nothing here, which getFieldFullName treats as an empty
            ' list and answers with String.Empty.
            Dim allFields As Act.Framework.MutableEntities.MutableEntityFieldDescriptor() = Me.getFields(region)
            Dim sFullName As String = Me.getFieldFullName(displayName, allFields)
            If sFullName <> String.Empty Then
                ' Exit Sub keeps the display-name error from being recorded as well. If the name
                ' lookup fails, loadFieldByName records its own error.
                loadFieldByName(region, sFullName)
                Exit Sub
            End If
            oErrorManager.SetError(String.Format(ResFields.FieldNotFoundDisplayName, ActGlobal.getRegionFieldName(region, False), displayName))
        Catch ex As Exception
            MsgBox("Fehler in ActField.loadFieldByDisplayName()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' These overloads only replace the loaded field and record no error; passing Nothing clears
    ''' it. The return value is never set, so callers always get 0.
    ''' </summary>
    Public Function loadFieldByDescriptor(ByVal descriptor As Act.Framework.Contacts.ContactFieldDescriptor) As Integer
        _Field = descriptor
    End Function

    Public Function loadFieldByDescriptor(ByVal descriptor As Act.Framework.Groups.GroupFieldDescriptor) As Integer
        _Field = descriptor
    End Function

    Public Function loadFieldByDescriptor(ByVal descriptor As Act.Framework.Companies.CompanyFieldDescriptor) As Integer
        _Field = descriptor
    End Function

    Public Function loadFieldByDescriptor(ByVal descriptor As Act.Framework.MutableEntities.MutableEntityFieldDescriptor) As Integer
        _Field = descriptor
    End Function

    ''' <summary>
    ''' Gibt eine Instanz von CriteriaColumn aus, die für die Abfage von Entitäten des aktuell geladenen Feldtyps verwendet werden kann. 
    ''' </summary>
    ''' <returns> 
    ''' Gibt ein ACT-Criteria zurück, welches von Act.GetEntities() akzeptiert wird.
    ''' </returns>
    ''' <remarks>
    ''' Die Rückgabe kann für die Abfrage mit Act.GetEntities() verwendet werden.
    ''' </remarks>
    Public Function getCriteriaColumn() As Act.Framework.Lookups.CriteriaColumn
        Try
            If Not (_Field Is Nothing) Then
                ' Each descriptor type has its own GetCriteriaColumn overload, so the cast selects
                ' the matching one. A field loaded through the base-type overload that matches
                ' none of the three types ends as "unknown type".
                If TypeOf (_Field) Is Act.Framework.Contacts.ContactFieldDescriptor Then
                    Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Contacts.ContactFieldDescriptor))
                ElseIf TypeOf (_Field) Is Act.Framework.Groups.GroupFieldDescriptor Then
                    Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Groups.GroupFieldDescriptor))
                ElseIf TypeOf (_Field) Is Act.Framework.Companies.CompanyFieldDescriptor Then
                    Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Companies.CompanyFieldDescriptor))
                End If
                Me.ErrorManager.SetError("Fehler in getCriteriaColumn(): Feldtyp unbekannt.")
                Return Nothing
            End If
            Me.ErrorManager.SetError("Fehler in getCriteriaColumn(): Kein Feld geladen.")
            Return Nothing
        Catch ex As Exception
            MsgBox("Fehler in ActField.getCriteriaColumn()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gibt alle Felder einer Region zurück.
    ''' </summary>
    ''' <param name="region"> Die Region, deren Felder zurückgegeben werden sollen. </param>
    ''' <returns> Eine Liste von Descriptoren, welche alle Felder der Region enthält. </returns>
    Private Function getFields(ByVal region As ActGlobal.ActRegion) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()
        Try
            ' Regions other than Contact, Group and Company return Nothing without recording an
            ' error.
            Select Case region
                Case ActGlobal.ActRegion.Contact
                    Return oActApp.ActFramework.Contacts.GetContactFieldDescriptors()
                Case ActGlobal.ActRegion.Group
                    Return oActApp.ActFramework.Groups.GetGroupFieldDescriptors()
                Case ActGlobal.ActRegion.Company
                    Return oActApp.ActFramework.Companies.GetCompanyFieldDescriptors()
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActField.getFields()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gibt den Namen (intern) zu einem im ACT-Anzeigenamen angezeigten Namen aus.
    ''' </summary>
    ''' <param name="sDisplayName"> Der angezeigte Name. </param>
    ''' <param name="allFields"> Alle Feldnamen, die durchsucht werden sollen. </param>
    ''' <returns> Den Namen (intern) des Feldes zurück, dessen Anzeigename mit sDisplayName übereinstimmt. </returns>
    Private Function getFieldFullName(ByVal sDisplayName As String, ByRef allFields As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()) As String
        Try
            If Not (allFields Is Nothing) Then
                ' The first field whose display name matches wins; later fields with the same
                ' display name are never reached.
                For Each field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In allFields
                    If field.DisplayName = sDisplayName Then
                        Return field.Name
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActField.getFieldFullName()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
        ' String.Empty means "not found" both for no match and for a Nothing list.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Gibt den dem Akteneintrag zugehörigen Descriptor basierend auf dem internen Namen zurück.
    ''' Notwendig, wenn das Feld des Benutzers verwendet werden soll.
    ''' </summary>
    ''' <param name="region"> Der Akteneintrag des Descriptors. </param>
    ''' <param name="sField"> Der Name des Descriptors. </param>
    ''' <returns> Descriptor mit dem Namen sField, welcher zu dem Akteneintrag gehört. </returns>
    Private Function getField(ByVal region As ActGlobal.ActRegion, ByVal sField As String) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Try
            Try
                ' An empty name or a missing application returns Nothing without recording any
                ' error.
                If Not (oActApp Is Nothing) AndAlso sField <> String.Empty Then
                    Select Case region
                        Case ActGlobal.ActRegion.Contact
                            Return oActApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.Group
                            Return oActApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.Company
                            Return oActApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
                    End Select
                End If
            Catch ex As Exception
                ' Lookup failures are recorded as an error instead of a message box, so the caller
                ' sees Nothing plus an entry in the error manager.
                Me.ErrorManager.SetError(ex.Message)
                'Ergebnis ist dann leer.'
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActField.getField()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Liest den Wert des Feldes aus einem Akten-Eintrag aus.
    ''' </summary>
    ''' <param name="entity"> Der Akten-Eintrag mit dem auszulesenden Wert. </param>
    ''' <returns> Den Wert des Feldes. Nothing, wenn ein Fehler aufgetreten ist. </returns>
    Public Function getValue(ByVal entity As Act.Framework.MutableEntities.MutableEntity) As Object
        Try
            If Not (_Field Is Nothing) Then
                If Not (entity Is Nothing) Then

                    ' Nothing is returned both for errors and for an empty field value. Check
                    ' ErrorManager.HasAnError to tell the two apart.
                    Return _Field.GetValue(entity)

                Else
                    Me.ErrorManager.SetError("Fehler bei ActField.getValue: Entity ist ""nothing""")
                    Return Nothing
                End If
            Else
                Me.ErrorManager.SetError("Fehler bei ActField.getValue: Field ist ""nothing""")
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActField.getValue()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Schreibt einen Wert in einen ACT-Entity.
    ''' </summary>
    ''' <param name="entity"> Der Akten-Eintrag mit dem auszulesenden Wert. </param>
    ''' <param name="value"> Den Wert. Typsicherheit liegt bei Aufrufer. </param>
    Public Sub setValue(ByVal entity As Act.Framework.MutableEntities.MutableEntity, ByVal value As Object)
        Try
            If Not (_Field Is Nothing) Then
                If Not (entity Is Nothing) Then

                    _Field.SetValue(entity, value)
                    ' The phone check runs after the write so it reads the newly stored formatted
                    ' number. Any exception inside it is recorded, not shown, so setValue itself
                    ' does not fail because of it.
                    VerifyPhoneNumbers(entity, _Field)

                Else
                    Me.ErrorManager.SetError("Fehler bei ActField.setValue: Entity ist ""nothing""")
                End If
            Else
                Me.ErrorManager.SetError("Fehler bei ActField.setValue: Field ist ""nothing""")
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActField.setValue()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Gibt die Länge des Feldes zurück.
    ''' </summary>
    ''' <returns> Die Länge des Feldes. -1 bei einem Fehler.</returns> 
    Public Function getLength() As Integer
        Try
            Dim actFieldDescriptor As Act.Framework.Database.FieldDescriptor

            ' The region comes from the loaded field. With no field loaded it is UNKNOWN, so the
            ' result is -1.
            Select Case ActRegion
                Case ActGlobal.ActRegion.Contact
                    actFieldDescriptor = oActApp.ActFramework.Fields.GetFields(Act.Framework.RecordType.Contact).FindByColumnName(_Field.ColumnName)
                Case ActGlobal.ActRegion.Group
                    actFieldDescriptor = oActApp.ActFramework.Fields.GetFields(Act.Framework.RecordType.Group).FindByColumnName(_Field.ColumnName)
                Case ActGlobal.ActRegion.Company
                    actFieldDescriptor = oActApp.ActFramework.Fields.GetFields(Act.Framework.RecordType.Company).FindByColumnName(_Field.ColumnName)
                Case Else
                    Me.ErrorManager.SetError("Fehler bei ActField.getLength: ActRegion unbekannt.")
                    Return -1
            End Select

            ' -1 marks "not found" here and for an unknown region; check the error manager for the
            ' reason.
            If Not (actFieldDescriptor Is Nothing) Then
                Return actFieldDescriptor.GetLength()
            Else
                Me.ErrorManager.SetError("Fehler bei ActField.getLength: FieldDescriptor nicht gefunden.")
                Return -1
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActField.getLength()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Überprüft, ob der Wert einer Telefonnummer in ACT gemäß Norm angegeben ist.
    ''' </summary>
    ''' <param name="oItem"> Der Entity, in dem sich die Telefonnummer befindet. </param>
    ''' <param name="oField"> Der MutableEntityFieldDescriptor, dessen Wert validiert werden soll. </param>
    Private Sub VerifyPhoneNumbers(ByVal oItem As Act.Framework.MutableEntities.MutableEntity, ByVal oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor)
        Try
            Try
                Dim oPhoneNumber As Act.Framework.Phones.PhoneNumber
                ' The phone descriptor is looked up by the internal name of the field that was
                ' just written.
                Dim oPhoneNumberField As Act.Framework.Phones.PhoneNumberFieldDescriptor = oActApp.ActFramework.PhoneManager.GetPhoneNumberFieldDescriptor(oField.Name)
                If oPhoneNumberField Is Nothing Then Exit Sub
                oPhoneNumber = CType(oPhoneNumberField.GetValue(oItem), Act.Framework.Phones.PhoneNumber)
                If Not oPhoneNumber Is Nothing Then
                    ' The raw number must equal the digits of the formatted number. Nothing is
                    ' written when they already match, so unchanged entities are not saved again.
                    If (String.Compare(oPhoneNumber.RawNumber, FilterPhoneNumbers(oPhoneNumber.FormattedNumber)) <> 0) Then
                        oPhoneNumber.RawNumber = FilterPhoneNumbers(oPhoneNumber.FormattedNumber)
                        oPhoneNumberField.SetValue(oItem, oPhoneNumber)
                        ' Update is called only on this path. A write through setValue is
                        ' therefore saved at once only when the raw phone number had to be
                        ' rewritten.
                        oItem.Update()
                    End If
                End If
            Catch ex As Exception
                ' Exit Sub keeps this failure inside the inner handler, so no message box is shown
                ' for it.
                Me.ErrorManager.SetError("Bei der Funktion VerifyPhoneNumbers ist ein Fehler aufgetreten." + ControlChars.CrLf + ControlChars.CrLf + ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActField.VerifyPhoneNumbers()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Wandelt eine formatierte Telefonnumer in eine Rohform um.
    ''' </summary>
    ''' <param name="sNumbers"> Die formatierte Telefonnummer. </param>
    ''' <returns>  Die Telefonnummer in Rohform. </returns>
    Private Function FilterPhoneNumbers(ByVal sNumbers As String) As String
        ' Only the ASCII digits 0 to 9 are kept, in their original order. For example "(555)
        ' 123-4567" becomes "5551234567". A string with no digits gives String.Empty.
        Try
            Dim oString As New System.Text.StringBuilder
            ' Nothing gives String.Empty, so the caller's comparison and assignment never see
            ' Nothing from here.
            If sNumbers Is Nothing Then Return String.Empty
            For i As Integer = 0 To sNumbers.Length - 1
                If Not ((sNumbers.Chars(i) < "0"c) OrElse (sNumbers.Chars(i) > "9"c)) Then
                    oString.Append(sNumbers.Chars(i))
                End If
            Next
            Return oString.ToString()
        Catch ex As Exception
            MsgBox("Fehler in ActField.FilterPhoneNumbers()" & ControlChars.CrLf & ControlChars.CrLf & ex.ToString())
            ' On an exception the input is returned unchanged rather than a partial result.
            Return sNumbers
        End Try
    End Function

End Class

End Namespace
