' Wraps one Act field descriptor from the contact, group, company or opportunity region, so other
' code can find it by internal or display name. Callers can then read it, write it, build a lookup
' criteria column from it or get its stored length. A load method must run first, because it
' records the region and descriptor that getValue, setValue, getCriteriaColumn and getLength
' depend on. Expected failures go to the object's own error manager and leave a neutral result,
' Nothing or -1. Exceptions are shown through MSGlobal.ErrorMsgBox. Writing a phone-number field
' also brings its raw digits in line with the formatted number and updates the entity.
Option Explicit On
Option Strict On

Imports System.Text
Imports Act.Framework

Imports DalraRel.SybeVel6.Plugin.Fields.ResFields

Namespace Fields
Public Class ActField
    Implements IHasErrorManager

#Region "Properties and Attributes"
#Region "Members"
    ''' <summary>
    ''' Supplies the field lookups, criteria columns, database field lists and phone manager; it is
    ''' set once in the constructor.
    ''' </summary>
    Private oActFramework As ActFramework
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Replaced on every load, including with Nothing when the lookup fails.
    ''' </summary>
    Private _Field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
    ''' <summary>
    ''' Kept even when the field lookup fails; getLength picks the record type from it.
    ''' </summary>
    Private _ActRegion As ActGlobal.ActRegion
#End Region

#Region "Properties"
    Public ReadOnly Property [Name]() As String
        Get
            Return _Field.Name
        End Get
    End Property

    Public ReadOnly Property [DisplayName]() As String
        Get
            Return _Field.DisplayName
        End Get
    End Property

    Public ReadOnly Property [Descriptor]() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Get
            Return _Field
        End Get
    End Property

    Public ReadOnly Property [ActRegion]() As ActGlobal.ActRegion
        Get
            Return _ActRegion
        End Get
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#End Region

#End Region

#Region "Constructor"
    ''' <summary>
    ''' The error manager header uses the runtime type name, so messages raised from a subclass name
    ''' the subclass.
    ''' </summary>
    Public Sub New(ByVal oFramework As Act.Framework.ActFramework)
        Try
            oActFramework = oFramework

            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " + Me.GetType().FullName)
                End If
            Catch ex1 As Exception
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "LoadField"
    ''' <summary>
    ''' The region is recorded before the lookup, so it changes even if no field is found. A failed
    ''' lookup leaves _Field as Nothing and adds a FieldNotFoundRealName message built from the
    ''' region's field name and the requested name.
    ''' </summary>
    Public Sub [loadFieldByName]([region] As ActGlobal.ActRegion, sName As [String])
        Try
            _ActRegion = [region]
            _Field = Me.getField([region], sName)
            If _Field Is Nothing Then
                Me.oErrorManager.SetError(String.Format(FieldNotFoundRealName,
                                                        ActGlobal.getRegionFieldName([region], False), sName))
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the display name to an internal name by scanning every descriptor of the region,
    ''' then reuses loadFieldByName. A found field is therefore looked up twice: once in the list
    ''' and once by name.
    ''' </summary>
    Public Sub [loadFieldByDisplayName]([region] As ActGlobal.ActRegion, sDisplayName As [String])
        Try
            _ActRegion = [region]

            Dim descriptors As Act.Framework.MutableEntities.MutableEntityFieldDescriptor() = Me.getFields([region])
            Dim fullName As String = Me.getFieldFullName(sDisplayName, descriptors)
            ' When the display name is not found, _ActRegion has already changed and _Field is
            ' cleared, as in loadFieldByName.
            If fullName <> String.Empty Then
                Me.loadFieldByName([region], fullName)
            Else
                _Field = Nothing
                Me.oErrorManager.SetError(String.Format(FieldNotFoundDisplayName,
                                                        ActGlobal.getRegionFieldName([region], False), sDisplayName))
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

#Region "getCriteriaColumn"
    ''' <summary>
    ''' Returns the column for an criteria of the given datafield
    ''' </summary>
    Public Function getCriteriaColumn() As Act.Framework.Lookups.CriteriaColumn
        ' Tests the descriptor against the four concrete descriptor types in turn and passes it to
        ' Lookups.GetCriteriaColumn cast to the matching type. Any other type records an error and
        ' yields Nothing, as does a field that was never loaded.
        Try
            If Not (_Field Is Nothing) Then
                If TypeOf (_Field) Is Act.Framework.Contacts.ContactFieldDescriptor Then
                    Return Me.oActFramework.Lookups.GetCriteriaColumn(DirectCast(_Field, Act.Framework.Contacts.ContactFieldDescriptor))
                ElseIf TypeOf (_Field) Is Act.Framework.Groups.GroupFieldDescriptor Then
                    Return Me.oActFramework.Lookups.GetCriteriaColumn(DirectCast(_Field, Act.Framework.Groups.GroupFieldDescriptor))
                ElseIf TypeOf (_Field) Is Act.Framework.Companies.CompanyFieldDescriptor Then
                    Return Me.oActFramework.Lookups.GetCriteriaColumn(DirectCast(_Field, Act.Framework.Companies.CompanyFieldDescriptor))
                ElseIf TypeOf (_Field) Is Act.Framework.Opportunities.OpportunityFieldDescriptor Then
                    Return Me.oActFramework.Lookups.GetCriteriaColumn(DirectCast(_Field, Act.Framework.Opportunities.OpportunityFieldDescriptor))
                Else
                    Me.ErrorManager.SetError("Fehler in getCriteriaColumn(): Feldtyp unbekannt.")
                    Return Nothing
                End If
            Else
                Me.ErrorManager.SetError("Fehler in getCriteriaColumn(): Kein Feld geladen.")
                Return Nothing
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function
#End Region

#Region "getField"
    ''' <summary>
    ''' Return the List of fields of the specified region
    ''' </summary>
    Private Function getFields([region] As ActGlobal.ActRegion) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()
        ' Returns Nothing for an unknown region or on an exception; getFieldFullName treats
        ' Nothing as no match.
        Try
            Select [region]
                Case ActGlobal.ActRegion.Contact
                    Return oActFramework.Contacts.GetContactFieldDescriptors()
                Case ActGlobal.ActRegion.Group
                    Return oActFramework.Groups.GetGroupFieldDescriptors()
                Case ActGlobal.ActRegion.Company
                    Return oActFramework.Companies.GetCompanyFieldDescriptors()
                Case ActGlobal.ActRegion.Opportunity
                    Return oActFramework.Opportunities.GetMutableEntityFieldDescriptors()
                Case Else
                    Return Nothing
            End Select
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Retrieves the full name of a field with the specified displayName
    ''' </summary>
    Private Function getFieldFullName(sDisplayName As [String], ByRef allFields As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()) As [String]
        ' Linear scan, so with duplicate display names the first descriptor in the returned order
        ' wins. No match, a Nothing list or an exception all yield String.Empty, which the caller
        ' reads as not found.
        Try
            If allFields IsNot Nothing Then

                For Each field As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In allFields
                    If field.DisplayName = sDisplayName Then
                        Return field.Name
                    End If
                Next

            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
        Return [String].Empty
    End Function

    Private Function getField([region] As ActGlobal.ActRegion, sField As String) As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Try
            Try
                ' In Visual Basic a Nothing string equals String.Empty, so a Nothing name is
                ' skipped just like an empty one. An unknown region falls through the Select Case
                ' to the final Return Nothing.
                If oActFramework IsNot Nothing AndAlso sField <> String.Empty Then
                    Select Case [region]
                        Case ActGlobal.ActRegion.Contact
                            Return oActFramework.Contacts.GetContactFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.Group
                            Return oActFramework.Groups.GetGroupFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.Company
                            Return oActFramework.Companies.GetCompanyFieldDescriptor(sField, True)
                        Case ActGlobal.ActRegion.Opportunity
                            Return oActFramework.Opportunities.GetMutableEntityFieldDescriptor(sField, True)
                    End Select
                End If
            Catch funcEx As Exception
                ' Exceptions from the framework lookup are recorded as text rather than shown. The
                ' caller then sees Nothing and adds its own not-found message after this one.
                Me.ErrorManager.SetError(funcEx.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
        Return Nothing
    End Function

#End Region

#Region "Value set / get"
    Public Function getValue(oEntity As Act.Framework.MutableEntities.MutableEntity) As Object
        Try
            ' Needs both a loaded field and an entity, and each missing piece records its own
            ' resource message and yields Nothing. Check HasAnError to tell a failure apart from a
            ' field whose value is Nothing.
            If Me._Field IsNot Nothing Then
                If oEntity IsNot Nothing Then
                    Return Me._Field.GetValue(oEntity)
                Else
                    Me.ErrorManager.SetError(String.Format(ResFields.UnableToGetFieldValueBecauseEntitytIsNothing, _
                                                           Me._Field.Name))
                    Return Nothing
                End If
            Else
                Me.ErrorManager.SetError(ResFields.UnableToGetFieldValueBecauseFieldtIsNothing)
                Return Nothing
            End If
        Catch ex As Exception
            ' After the shown exception, execution falls through to the final Return Nothing.
            MSGlobal.ErrorMsgBox(ex)
        End Try
        Return Nothing
    End Function

    Public Sub setValue(oEntity As Act.Framework.MutableEntities.MutableEntity, value As Object)
        Try
            If Me._Field IsNot Nothing Then
                If Not (oEntity Is Nothing) Then
                    ' For a phone field, VerifyPhoneNumbers may call Update on the entity right
                    ' after this write; for other fields nothing further happens here.
                    Me._Field.SetValue(oEntity, value)

                    ' Werte von Telefonnummern werden nach dem Setzen geformt ==> Format überprüfen
                    VerifyPhoneNumbers(oEntity, Me._Field)
                Else
                    Me.ErrorManager.SetError(String.Format(ResFields.UnableToSetFieldValueBecauseEntitytIsNothing, _
                                                           Me._Field.Name))
                End If
            Else
                Me.ErrorManager.SetError(ResFields.UnableToSetFieldValueBecauseFieldIsNothing)
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
#End Region

#Region "Length"
    Public Function getLength() As Integer
        Try
            Dim f As Act.Framework.Database.FieldDescriptor

            ' Maps the region to the matching record type and finds the database field with the
            ' same column name, whose length is returned.
            Select Case Me.ActRegion
                Case ActGlobal.ActRegion.Contact
                    ' Requires a loaded field. If an exception is caught below, the function
                    ' yields -1, as do known failures.
                    f = Me.oActFramework.Fields.GetFields(Act.Framework.RecordType.Contact).FindByColumnName(Me._Field.ColumnName)
                Case ActGlobal.ActRegion.Group
                    f = Me.oActFramework.Fields.GetFields(Act.Framework.RecordType.Group).FindByColumnName(Me._Field.ColumnName)
                Case ActGlobal.ActRegion.Company
                    f = Me.oActFramework.Fields.GetFields(Act.Framework.RecordType.Company).FindByColumnName(Me._Field.ColumnName)
                Case ActGlobal.ActRegion.Opportunity
                    f = Me.oActFramework.Fields.GetFields(Act.Framework.RecordType.Opportunity).FindByColumnName(Me._Field.ColumnName)
                Case Else
                    Me.ErrorManager.SetError("Fehler bei ActField.getLength: ActRegion unbekannt.")
                    Return -1
            End Select

            ' A column name with no database field in that record type gives -1 plus an error.
            ' This is the same sentinel as for an unknown region or a caught exception.
            If f IsNot Nothing Then
                Return f.GetLength()
            Else
                Me.ErrorManager.SetError("Fehler bei ActField.getLength: FieldDescriptor nicht gefunden.")
                Return -1
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            Return -1
        End Try
    End Function
#End Region

#Region "PhoneNumberFormat"
    ''' <summary>
    ''' Überprüft und korrigiert das Format der Telefonnummer des angegebenen Feldes
    ''' </summary>
    Private Sub VerifyPhoneNumbers(ByVal oItem As Act.Framework.MutableEntities.MutableEntity, ByVal oField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor)
        Try
            Try
                Dim ppn As Act.Framework.Phones.PhoneNumber
                Dim fPhone As Act.Framework.Phones.PhoneNumberFieldDescriptor
                Dim diff As Integer

                ' A name with no phone-number descriptor returns at once without any change.
                fPhone = oActFramework.PhoneManager.GetPhoneNumberFieldDescriptor(oField.Name)
                If fPhone Is Nothing Then
                    Return
                End If
                ppn = CType(fPhone.GetValue(oItem), Act.Framework.Phones.PhoneNumber)

                If Not (ppn Is Nothing) Then
                    ' RawNumber is compared with the digits of FormattedNumber. For example,
                    ' formatted "(555) 010-2030" filters to "5550102030"; a raw value that differs
                    ' is replaced by it, written back, and the entity is updated. Equal values
                    ' cause no write.
                    diff = String.Compare(ppn.RawNumber, FilterPhoneNumbers(ppn.FormattedNumber))
                    If diff <> 0 Then
                        ppn.RawNumber = FilterPhoneNumbers(ppn.FormattedNumber)
                        fPhone.SetValue(oItem, ppn)
                        oItem.Update()
                    End If
                End If
            Catch ex1 As Exception
                Me.ErrorManager.SetError("Bei der Funktion VerifyPhoneNumbers ist ein Fehler aufgetreten." + vbNewLine + vbNewLine + ex1.Message)
            End Try
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Extrahiert aus einer Telefonnummer alle Ziffern und ignoriert alle anderen Zeichen
    ''' </summary>
    Private Function FilterPhoneNumbers(ByVal sNumbers As String) As String
        Try
            Dim sb As New StringBuilder
            Dim idx As Integer

            If Not (sNumbers Is Nothing) Then
                ' Keeps only the characters 0 to 9 in the range "0"c to "9"c. Letters, spaces,
                ' signs and digits from other scripts are dropped.
                For idx = 0 To sNumbers.Length - 1
                    If sNumbers.Chars(idx) >= "0"c AndAlso sNumbers.Chars(idx) <= "9"c Then
                        sb.Append(sNumbers.Chars(idx))
                    End If
                Next
                Return sb.ToString
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
            ' On an exception the unfiltered input is returned, so VerifyPhoneNumbers then
            ' compares against the formatted text itself.
            Return sNumbers
        End Try
    End Function
#End Region

End Class
End Namespace
