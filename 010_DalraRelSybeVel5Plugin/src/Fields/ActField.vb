' Wraps a single field of one record region (contact, group, company or opportunity) in the Act
' framework so that other code can read and write it without knowing which region it is. A caller
' creates the object with the application, then calls loadFieldByName or loadFieldByDisplayName to
' set the region and descriptor. Only after that do getValue, setValue, getCriteriaColumn and
' getLength have a field to work with. Expected failures, such as a missing field or entity, go
' into the ErrorManager for the caller to check. Unexpected exceptions open a message box and give
' back a neutral value (Nothing, an empty string or -1). After each successful setValue, any
' phone-number field has its raw digits resynchronised.
Imports System.Text
Imports Act.Framework
Imports Act.Framework.Lookups
Imports Act.Framework.MutableEntities


Namespace Fields

    Public Class ActField
        Implements IHasErrorManager

        ''' <summary>
        ''' Supplies ActFramework for every lookup below. If it is Nothing, getField returns
        ''' Nothing, and most other methods hit an exception and show a message box.
        ''' </summary>
        Private WithEvents oActApp As Act.UI.ActApplication
        ''' <summary>
        ''' Created once in the constructor and shared by all methods to collect failures that are
        ''' not fatal; callers read it through the ErrorManager property.
        ''' </summary>
        Private oErrorManager As IErrorManager

        ''' <summary>
        ''' Set by loadFieldByName. It is overwritten with Nothing when a lookup fails, so a failed
        ''' reload discards the previously loaded field.
        ''' </summary>
        Private _Field As MutableEntityFieldDescriptor
        ''' <summary>
        ''' Assigned before the lookup, so it can name a region even when _Field is Nothing.
        ''' getLength chooses its branch from this value, not from the descriptor type.
        ''' </summary>
        Private _ActRegion As ActGlobal.ActRegion

        Public ReadOnly Property Name As String
            Get
                Return _Field.Name
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return _Field.DisplayName
            End Get
        End Property

        Public ReadOnly Property Descriptor As MutableEntityFieldDescriptor
            Get
                Return _Field
            End Get
        End Property

        Public ReadOnly Property ActRegion As ActGlobal.ActRegion
            Get
                Return _ActRegion
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property

        ''' <summary>
        ''' actApp is only stored, never reassigned. Errors from creating the ErrorManager are
        ''' swallowed silently by the inner Try. In that case oErrorManager stays Nothing, and later
        ''' SetError calls end in the message-box handlers.
        ''' </summary>
        Public Sub New(ByRef actApp As Act.UI.ActApplication)
            Try
                oActApp = actApp
                Try
                    If (oErrorManager Is Nothing) Then
                        oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                    End If
                Catch ex As Exception
                End Try
            Catch ex2 As Exception
                MsgBox("Fehler in ActField.New()" & ControlChars.NewLine & ControlChars.NewLine & ex2.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Loads a field descriptor (MutableEntityFieldDescriptor) by its name.
        ''' </summary>
        Public Sub loadFieldByName(ByVal region As ActGlobal.ActRegion, ByVal sName As String)
            ' Region is stored first. On a miss, the error text is built from the region's field
            ' name and the requested internal name.
            Try
                _ActRegion = region
                _Field = getField(region, sName)
                If _Field Is Nothing Then
                    oErrorManager.SetError(String.Format(ResFields.FieldNotFoundRealName, ActGlobal.getRegionFieldName(region, False), sName))
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.loadFieldByName()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Resolves the display name to an internal name by scanning every descriptor of the
        ''' region. It then delegates to loadFieldByName, which fetches the descriptor again by that
        ''' name. An unknown region gives a Nothing array and therefore an empty name, which is
        ''' reported here as not found.
        ''' </summary>
        Public Sub loadFieldByDisplayName(ByVal region As ActGlobal.ActRegion, ByVal displayName As String)
            Try
                _ActRegion = region
                Dim fields As MutableEntityFieldDescriptor() = getFields(region)
                Dim fieldName As String = getFieldFullName(displayName, fields)
                If fieldName <> String.Empty Then
                    loadFieldByName(region, fieldName)
                Else
                    oErrorManager.SetError(String.Format(ResFields.FieldNotFoundDisplayName, ActGlobal.getRegionFieldName(region, False), displayName))
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.loadFieldByDisplayName()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Dispatches on the descriptor's runtime type because Lookups.GetCriteriaColumn takes a
        ''' specific descriptor type per region. The stored ActRegion plays no part here.
        ''' </summary>
        Public Function getCriteriaColumn() As CriteriaColumn
            Try
                If _Field IsNot Nothing Then
                    If TypeOf (_Field) Is Act.Framework.Contacts.ContactFieldDescriptor Then
                        Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Contacts.ContactFieldDescriptor))
                    ElseIf TypeOf (_Field) Is Act.Framework.Groups.GroupFieldDescriptor Then
                        Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Groups.GroupFieldDescriptor))
                    ElseIf TypeOf (_Field) Is Act.Framework.Companies.CompanyFieldDescriptor Then
                        Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Companies.CompanyFieldDescriptor))
                    ElseIf TypeOf (_Field) Is Act.Framework.Opportunities.OpportunityFieldDescriptor Then
                        Return oActApp.ActFramework.Lookups.GetCriteriaColumn(CType(_Field, Act.Framework.Opportunities.OpportunityFieldDescriptor))
                    Else
                        ErrorManager.SetError("Fehler in getCriteriaColumn(): Feldtyp unbekannt.")
                        Return Nothing
                    End If
                Else
                    ErrorManager.SetError("Fehler in getCriteriaColumn(): Kein Feld geladen.")
                    Return Nothing
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.getCriteriaColumn()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Opportunity uses the generic mutable-entity getter while the other regions use
        ''' region-specific ones. Any other region yields Nothing.
        ''' </summary>
        Private Function getFields(ByVal region As ActGlobal.ActRegion) As MutableEntityFieldDescriptor()
            Try
                Select Case region
                    Case ActGlobal.ActRegion.Contact
                        Return oActApp.ActFramework.Contacts.GetContactFieldDescriptors
                    Case ActGlobal.ActRegion.Group
                        Return oActApp.ActFramework.Groups.GetGroupFieldDescriptors
                    Case ActGlobal.ActRegion.Company
                        Return oActApp.ActFramework.Companies.GetCompanyFieldDescriptors
                    Case ActGlobal.ActRegion.Opportunity
                        Return oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors
                    Case Else
                        Return Nothing
                End Select
            Catch ex As Exception
                MsgBox("Fehler in ActField.getFields()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The first descriptor whose DisplayName equals sDisplayName wins, so duplicate display
        ''' names resolve to the earliest one in the array. A Nothing array, no match or an
        ''' exception all return an empty string.
        ''' </summary>
        Private Function getFieldFullName(ByVal sDisplayName As String, ByRef allFields As MutableEntityFieldDescriptor()) As String
            Try
                If allFields IsNot Nothing Then
                    Dim field As MutableEntityFieldDescriptor
                    For Each field In allFields
                        If field.DisplayName = sDisplayName Then
                            Return field.Name
                        End If
                    Next
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.getFieldFullName()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Exceptions thrown by the framework getters are recorded in the ErrorManager rather than
        ''' shown. A missing application, an empty name or an unlisted region all fall through to
        ''' Nothing.
        ''' </summary>
        Private Function getField(ByVal region As ActGlobal.ActRegion, ByVal sField As String) As MutableEntityFieldDescriptor
            Try
                If Not oActApp Is Nothing Then
                    If sField <> String.Empty Then
                        Try
                            Select Case region
                                Case ActGlobal.ActRegion.Contact
                                    Return oActApp.ActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                                Case ActGlobal.ActRegion.Group
                                    Return oActApp.ActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                                Case ActGlobal.ActRegion.Company
                                    Return oActApp.ActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
                                Case ActGlobal.ActRegion.Opportunity
                                    Return oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptor(sField, True)
                            End Select
                        Catch comEx As Exception
                            ErrorManager.SetError(comEx.Message)
                        End Try
                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.getField()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' A Nothing result can also be a real field value. Callers must check
        ''' ErrorManager.HasAnError to tell a missing field or entity apart from an empty value.
        ''' </summary>
        Public Function getValue(ByVal entity As MutableEntity) As Object
            Try
                If Not _Field Is Nothing Then
                    If Not entity Is Nothing Then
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
                MsgBox("Fehler in ActField.getValue()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Phone handling runs after every successful write. For fields that are not phone numbers,
        ''' VerifyPhoneNumbers returns at once because no phone descriptor is found.
        ''' </summary>
        Public Sub setValue(ByVal entity As MutableEntity, ByVal value As Object)
            Try
                If Not _Field Is Nothing Then
                    If Not entity Is Nothing Then
                        _Field.SetValue(entity, value)
                        VerifyPhoneNumbers(entity, _Field)
                    Else
                        Me.ErrorManager.SetError("Fehler bei ActField.setValue: Entity ist ""nothing""")
                    End If
                Else
                    Me.ErrorManager.SetError("Fehler bei ActField.setValue: Field ist ""nothing""")
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.setValue()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Finds the database-level FieldDescriptor by the loaded field's column name within the
        ''' region's field collection, because that object carries the length. It returns -1 for an
        ''' unknown region, a missing descriptor or any exception. A field must be loaded first;
        ''' otherwise reading _Field.ColumnName throws and the method shows a message box and
        ''' returns -1.
        ''' </summary>
        Public Function getLength() As Integer
            Try
                Dim descriptor As Act.Framework.Database.FieldDescriptor

                Select Case ActRegion
                    Case ActGlobal.ActRegion.Contact
                        descriptor = oActApp.ActFramework.Fields.GetFields(RecordType.Contact).FindByColumnName(_Field.ColumnName)
                    Case ActGlobal.ActRegion.Group
                        descriptor = oActApp.ActFramework.Fields.GetFields(RecordType.Group).FindByColumnName(_Field.ColumnName)
                    Case ActGlobal.ActRegion.Company
                        descriptor = oActApp.ActFramework.Fields.GetFields(RecordType.Company).FindByColumnName(_Field.ColumnName)
                    Case ActGlobal.ActRegion.Opportunity
                        descriptor = oActApp.ActFramework.Fields.GetFields(RecordType.Opportunity).FindByColumnName(_Field.ColumnName)
                    Case Else
                        Me.ErrorManager.SetError("Fehler bei ActField.getLength: ActRegion unbekannt.")
                        Return -1
                End Select

                If descriptor IsNot Nothing Then
                    Return descriptor.GetLength
                Else
                    Me.ErrorManager.SetError("Fehler bei ActField.getLength: FieldDescriptor nicht gefunden.")
                    Return -1
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActField.getLength()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
                Return -1
            End Try
        End Function

        Private Sub VerifyPhoneNumbers(oItem As Act.Framework.MutableEntities.MutableEntity,
                                oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor)
            Try
                Dim oPhoneNumberFD As Act.Framework.Phones.PhoneNumberFieldDescriptor
                Dim oPhoneNumber As Act.Framework.Phones.PhoneNumber

                Try
                    ' A Nothing result means the field is not a phone number, and the method exits
                    ' without changes.
                    oPhoneNumberFD = oActApp.ActFramework.PhoneManager.GetPhoneNumberFieldDescriptor(oField.Name)
                    If oPhoneNumberFD Is Nothing Then Exit Sub
                    oPhoneNumber = CType(oPhoneNumberFD.GetValue(oItem), Act.Framework.Phones.PhoneNumber)
                    ' PhoneNumber-Feld kann bei der Übertragung von VCARDs leer und daher nothing sein!
                    If (oPhoneNumber IsNot Nothing) Then
                        ' FormattedNumber is reduced to digits and compared with RawNumber. Only
                        ' when they differ is the raw number rewritten, written back and Update
                        ' called on the entity. Example: formatted "+49 (30) 1234" gives
                        ' "49301234"; if RawNumber holds anything else, it becomes "49301234".
                        If String.Compare(oPhoneNumber.RawNumber, FilterPhoneNumbers(oPhoneNumber.FormattedNumber)) <> 0 Then
                            oPhoneNumber.RawNumber = FilterPhoneNumbers(oPhoneNumber.FormattedNumber)
                            oPhoneNumberFD.SetValue(oItem, oPhoneNumber)
                            oItem.Update()
                        End If
                    End If
                Catch ex As Exception
                    ' Failures in the phone check are recorded rather than shown, so setValue's
                    ' write is kept even if this step fails.
                    Me.ErrorManager.SetError("Bei der Funktion VerifyPhoneNumbers ist ein Fehler aufgetreten." & ControlChars.NewLine &
                        ControlChars.NewLine & ex.Message)
                End Try
            Catch ex As Exception
                MsgBox("Fehler in ActField.VerifyPhoneNumbers()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Keeps only the characters '0' through '9' and drops everything else. Example: "(030)
        ''' 12-34" gives "0301234". Nothing gives an empty string, and an exception returns the
        ''' input unchanged.
        ''' </summary>
        Private Function FilterPhoneNumbers(sNumbers As String) As String
            Try
                Dim sResult As StringBuilder
                Dim i As Int32

                sResult = New StringBuilder
                If sNumbers Is Nothing Then Return String.Empty
                For i = 0 To sNumbers.Length - 1
                    If (sNumbers(i) >= "0"c AndAlso sNumbers(i) <= "9"c) Then
                        sResult.Append(sNumbers(i))
                    End If
                Next i
                Return sResult.ToString()
            Catch ex As Exception
                MsgBox("Fehler in ActField.FilterPhoneNumbers()" & ControlChars.NewLine & ControlChars.NewLine & ex.ToString)
                Return sNumbers
            End Try
        End Function

    End Class

End Namespace
