' Shared helpers for a plugin that reads the state of the running Act application and fills
' Windows Forms controls with entity field lists. The current region and view are worked out from
' the name and runtime type of the application's current view. An ActRegion value then selects
' resource strings in the getRegion*Name functions and field descriptors in getFieldArray and the
' fill methods. The class keeps no state: every member is Shared and gets the ActApplication as a
' parameter. Every method except getFieldArray and test catches exceptions, shows a message box
' and returns a neutral value such as UNKNOWN, an empty string, Nothing or 0.
Imports Act.UI
Imports Act.Framework


'Enumerations für definierte Listen
Public Class ActGlobal

    ''' <summary>
    ''' UNKNOWN is the fallback that getCurrentActRegion returns when no name matches, and the name
    ''' functions map it to the quoted placeholder text.
    ''' </summary>
    Public Enum ActRegion
        Contact
        [Group]
        Company
        UNKNOWN
    End Enum

    Public Enum ActMenus
        File
        Edit
        View
        Lookup
        Contacts
        Groups
        Schedule
        Write
        Reports
        Tools
        Window
        Help

        UNKNOWN
    End Enum

    ''' <summary>
    ''' Each member name is compared as text with the runtime type name of the current view in
    ''' getCurrentActView, so a member whose name does not equal a view class name can never be
    ''' returned.
    ''' </summary>
    Public Enum ActView
        ContactDetailView
        ContactListView
        GroupDetailView
        GroupListView
        CompanyDetailView
        CompanyListView
        CalendarView
        TaskView
        OpportunityListView
        DashboardView

        UNKNOWN
    End Enum

    ''' <summary>
    ''' The three members name the scopes current entity, current list and complete list.
    ''' </summary>
    Public Enum ActList
        currentEntity
        currentList
        completeList
    End Enum

    'MethodenListe
    Public Shared Function getCurrentActView(ByVal oActApp As ActApplication) As ActView
        Try
            ' TypeName gives the plain class name without a namespace, and for a CurrentView of
            ' Nothing it gives "Nothing", which falls to Case Else and returns UNKNOWN.
            Select Case TypeName(oActApp.CurrentView)
                Case ActView.ContactDetailView.ToString
                    Return ActView.ContactDetailView
                Case ActView.ContactListView.ToString
                    Return ActView.ContactListView
                Case ActView.GroupDetailView.ToString
                    Return ActView.GroupDetailView
                Case ActView.GroupListView.ToString
                    Return ActView.GroupListView
                Case ActView.CompanyDetailView.ToString
                    Return ActView.CompanyDetailView
                Case ActView.CompanyListView.ToString
                    Return ActView.CompanyListView
                Case ActView.CalendarView.ToString
                    Return ActView.CalendarView
                Case ActView.TaskView.ToString
                    Return ActView.TaskView
                Case ActView.OpportunityListView.ToString
                    Return ActView.OpportunityListView
                Case ActView.DashboardView.ToString
                    Return ActView.DashboardView
                Case Else
                    Return ActView.UNKNOWN
            End Select
        Catch ex As Exception
            ' A Nothing application object ends here, so the caller gets UNKNOWN after the message
            ' box.
            MsgBox("Fehler in ActGlobal.getCurrentActView()" + vbCrLf + vbCrLf + ex.ToString)
            Return ActView.UNKNOWN
        End Try
    End Function

    Public Shared Function getCurrentActRegion(ByVal oActApp As ActApplication) As ActRegion
        Try
            ' The substring tests are case-sensitive and run in this order, so a view name
            ' containing both "Contact" and "Group" resolves to Contact.
            If oActApp.CurrentViewName.IndexOf("Contact") >= 0 Then
                Return ActRegion.Contact
            ElseIf oActApp.CurrentViewName.IndexOf("Group") >= 0 Then
                Return ActRegion.[Group]
            ElseIf oActApp.CurrentViewName.IndexOf("Compan") >= 0 Then
                Return ActRegion.Company
            Else
                Return ActRegion.UNKNOWN
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getCurrentActRegion()" + vbCrLf + vbCrLf + ex.ToString)
            Return ActRegion.UNKNOWN
        End Try
    End Function

    ''' <summary>
    ''' bPlural picks the plural resource string. An unknown region returns a literal placeholder
    ''' wrapped in double quotes, while an exception returns an empty string, so callers can tell
    ''' the two apart.
    ''' </summary>
    Public Shared Function getRegionName(ByVal oActRegion As ActRegion, ByVal bPlural As Boolean) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    If bPlural = False Then
                        Return ResSybeVel.Contact
                    Else
                        Return ResSybeVel.Contacts
                    End If
                Case ActRegion.[Group]
                    If bPlural = False Then
                        Return ResSybeVel.[Group]
                    Else
                        Return ResSybeVel.Groups
                    End If
                Case ActRegion.Company
                    If bPlural = False Then
                        Return ResSybeVel.Company
                    Else
                        Return ResSybeVel.Companies
                    End If
                Case Else
                    ' The tripled quotes put quote characters into the returned text, so the
                    ' result reads "Unbekannte ActRegion" including the quotes.
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionName()" + vbCrLf + vbCrLf + ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Works like getRegionName but returns the resource strings for field labels of the region.
    ''' </summary>
    Public Shared Function getRegionFieldName(ByVal oActRegion As ActRegion, ByVal bPlural As Boolean) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    If bPlural = False Then
                        Return ResSybeVel.ContactField
                    Else
                        Return ResSybeVel.ContactFields
                    End If
                Case ActRegion.[Group]
                    If bPlural = False Then
                        Return ResSybeVel.GroupField
                    Else
                        Return ResSybeVel.GroupFields
                    End If
                Case ActRegion.Company
                    If bPlural = False Then
                        Return ResSybeVel.CompanyField
                    Else
                        Return ResSybeVel.CompanyFields
                    End If
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionFieldName()" + vbCrLf + vbCrLf + ex.ToString)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Gibt eine List-Namen zurück dessen Name für die Region zurückgegeben wird
    ''' welche als Parameter übergeben wird. Die Region gibt an, zu welchem
    ''' Bereich, der Listenname zurückgegeben wird.
    ''' </summary>
    ''' <param name="oActRegion">Enum ActGlobal.ActRegion</param>
    ''' <returns>String zurück</returns>
    Public Shared Function getRegionListName(ByVal oActRegion As ActRegion) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    Return ResSybeVel.ContactList
                Case ActRegion.[Group]
                    Return ResSybeVel.GroupList
                Case ActRegion.Company
                    Return ResSybeVel.CompanyList
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionListName()" + vbCrLf + vbCrLf + ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Maps a region to its view resource string, with the same placeholder and empty-string
    ''' fallbacks as getRegionListName.
    ''' </summary>
    Public Shared Function getRegionViewName(ByVal oActRegion As ActRegion) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    Return ResSybeVel.ContactView
                Case ActRegion.[Group]
                    Return ResSybeVel.GroupView
                Case ActRegion.Company
                    Return ResSybeVel.CompanyView
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionViewName()" + vbCrLf + vbCrLf + ex.ToString)
            Return String.Empty
        End Try
    End Function

    Public Shared Function getACTVersion(ByVal oActApp As ActApplication) As String
        Try
            ' A Nothing application is checked here, so it returns an empty string without showing
            ' a message box.
            If Not oActApp Is Nothing Then
                Return oActApp.ProductVersion
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getACTVersion()" + vbCrLf + vbCrLf + ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Vergleicht die Werte zweier Versionsnummern. Die Versionsnummern müssen im Format 1.2.3.4 sein.
    ''' Rückgabewert 0: Die Versionen sind gleich.
    ''' Rückgabewert +-1: sVersion1 ist zu sVersion2 älter bzw. neuer.
    ''' Rückgabewert -127: sVersion1 oder sVersion2 konnten nicht als Zahlenfolge interpretiert werden.
    ''' </summary>
    Public Shared Function compareVersion(ByVal sVersion1 As String, ByVal sVersion2 As String) As Integer
        Try
            Dim listVersion1() As String = sVersion1.Split("."c)
            Dim listVersion2() As String = sVersion2.Split("."c)
            Dim iMin As Integer
            ' iMin is the last index both arrays share, so the loop only reads parts that exist in
            ' both versions.
            If listVersion1.GetLength(0) < listVersion2.GetLength(0) Then
                iMin = listVersion1.GetLength(0) - 1
            Else
                iMin = listVersion2.GetLength(0) - 1
            End If
            For i As Integer = 0 To iMin
                ' Each shared part must be numeric in both versions. An empty string, or text such
                ' as "1.a", fails IsNumeric and returns -127 at once.
                If IsNumeric(listVersion1(i)) And IsNumeric(listVersion2(i)) Then
                    Dim iDiff As Integer
                    ' The difference is taken as version2 minus version1, which is why a negative
                    ' value means the first version is higher.
                    iDiff = CInt(listVersion2(i)) - CInt(listVersion1(i))
                    If iDiff < 0 Then
                        Return -1
                    ElseIf iDiff > 0 Then
                        Return 1
                    Else
                        'keine Änderung
                    End If
                Else
                    Return -127
                End If
            Next
            Dim iCmp As Integer
            ' Once all shared parts are equal, the longer version counts as higher. For example,
            ' "1.2" against "1.2.0" gives iCmp = 3 - 2 = 1, so the result is 1 even though the
            ' extra part is zero.
            iCmp = listVersion2.GetLength(0) - listVersion1.GetLength(0)
            If iCmp < 0 Then
                Return -1
            ElseIf iCmp > 0 Then
                Return 1
            ElseIf iCmp = 0 Then
                Return 0
            End If
        Catch ex As Exception
            ' A Nothing argument fails at Split and lands here, returning 0 after the message box,
            ' which is the same value that equal versions return.
            MsgBox("Fehler in ActGlobal.compareVersion()" + vbCrLf + vbCrLf + ex.ToString)
            Return 0
        End Try
    End Function

    Public Shared Function getCurrentViewControl(ByVal oActApp As ActApplication) As System.Windows.Forms.Control
        Try
            Dim ActControl As System.Windows.Forms.Control
            ' TryCast yields Nothing instead of throwing when the current view is not a Windows
            ' Forms control, so callers must check the result for Nothing.
            ActControl = TryCast(oActApp.CurrentView, System.Windows.Forms.Control)
            Return ActControl
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getCurrentViewControl()" + vbCrLf + vbCrLf + ex.ToString)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Looks for a context menu on the control, then on its direct children, then on each child's
    ''' children, and stops there after two levels. The first menu found in Controls order wins.
    ''' Control is ByRef but is never reassigned.
    ''' </summary>
    Public Shared Function getContextMenu(ByRef Control As Windows.Forms.Control) As Windows.Forms.ContextMenu
        Try
            If Control.ContextMenu Is Nothing Then
                For Each c As System.Windows.Forms.Control In Control.Controls
                    If Not c.ContextMenu Is Nothing Then
                        Return c.ContextMenu
                    Else
                        ' Grandchildren of a child are searched only when that child itself has no
                        ' context menu.
                        For Each c2 As Windows.Forms.Control In c.Controls
                            If Not c2.ContextMenu Is Nothing Then
                                Return c2.ContextMenu
                            End If
                        Next
                    End If
                Next
            Else
                Return Control.ContextMenu
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getContextMenu()" + vbCrLf + vbCrLf + ex.ToString)
        End Try
        ' This point is reached when no menu was found or after an exception, so in both cases the
        ' result is Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns display names, not internal field names, and keeps only descriptors whose
    ''' ACTFieldType passes the filter below. There is no exception handler here, so errors from the
    ''' framework reach the caller.
    ''' </summary>
    Public Shared Function getFieldArray(ByVal oActApp As ActApplication, ByVal oActRegion As ActRegion) As System.Collections.Generic.List(Of String)
        Dim listFields As New List(Of String)

        '1. Liste der Felder beschaffen
        Dim fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
        Select Case oActRegion
            Case ActRegion.Contact
                fields = oActApp.ActFramework.Contacts.GetMutableEntityFieldDescriptors
            Case ActRegion.[Group]
                fields = oActApp.ActFramework.Groups.GetMutableEntityFieldDescriptors
            Case ActRegion.Company
                fields = oActApp.ActFramework.Companies.GetMutableEntityFieldDescriptors
            Case Else
                ' An unknown region returns Nothing rather than an empty list, so callers have to
                ' handle both a Nothing result and an empty result.
                Return Nothing
        End Select

        For Each currentField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In fields
            With currentField
                ' The accepted values are 0 through 13, 16 and 17. Descriptors with type 14, 15 or
                ' any value above 17 are left out.
                If .ACTFieldType = 0 Or _
                .ACTFieldType = 7 Or _
                .ACTFieldType = 9 Or _
                .ACTFieldType = 8 Or _
                .ACTFieldType = 10 Or _
                .ACTFieldType = 12 Or _
                .ACTFieldType = 11 Or _
                .ACTFieldType = 13 Or _
                .ACTFieldType = 1 Or _
                .ACTFieldType = 16 Or _
                .ACTFieldType = 2 Or _
                .ACTFieldType = 3 Or _
                .ACTFieldType = 5 Or _
                .ACTFieldType = 17 Or _
                .ACTFieldType = 4 Or _
                .ACTFieldType = 6 Then
                    listFields.Add(currentField.DisplayName)
                End If
            End With
        Next
        Return listFields
    End Function

    ''' <summary>
    ''' Befüllt die Liste einer Combobox mit allen Feldbezeichnungen der Region und welche Felder selektiert sind und
    ''' setzt den selektierten Eintrag auf das angegebene Feld.
    ''' </summary>
    ''' <param name="sSelectedField">Feldname des selektierten Eintrags. Es muss der Feldname und nicht die Displayname übergeben werden.</param>
    Public Shared Sub fillFieldComboBox(ByVal oActApp As ActApplication, ByVal oActRegion As ActRegion, ByRef cbField As Windows.Forms.ComboBox, ByVal sSelectedField As String)
        ' Lists only writable fields whose property type is System.String, in descriptor order.
        ' Each entry is a ComboItem built from the field's display name and internal name.
        Try
            Dim bSelectedField As Boolean = False
            Dim fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor

            Select Case oActRegion
                Case ActRegion.Contact
                    fields = oActApp.ActFramework.Contacts.GetContactFieldDescriptors
                Case ActRegion.[Group]
                    fields = oActApp.ActFramework.Groups.GetGroupFieldDescriptors
                Case ActRegion.Company
                    fields = oActApp.ActFramework.Companies.GetCompanyFieldDescriptors
                Case Else
                    MsgBox("Fehler bei fillFieldComboBox(): ActRegion ist unbekannt. Feld-Liste kann nicht gefüllt werden.")
                    ' Exiting before Items.Clear leaves the combo box's earlier items in place
                    ' when the region is unknown.
                    Exit Sub
            End Select

            cbField.Items.Clear()

            For Each currentField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In fields
                If currentField.IsReadOnly = False Then
                    If currentField.PropertyType.ToString = "System.String" Then
                        cbField.Items.Add(New ComboItem(currentField.DisplayName, currentField.Name))
                        ' The selected field is recorded only when it passed both filters, so the
                        ' search below runs only when a matching item was actually added.
                        If currentField.Name = sSelectedField Then
                            bSelectedField = True
                        End If
                    End If
                End If
            Next

            If bSelectedField = True Then
                For i As Integer = 0 To cbField.Items.Count - 1
                    ' Each item is cast back to ComboItem, which holds because every item added
                    ' above is a ComboItem. If no Value matches, SelectedIndex is left unchanged.
                    If CType(cbField.Items(i), DalraRel.SybeVel4.Plugin.ComboItem).Value = sSelectedField Then
                        cbField.SelectedIndex = i
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.fillFieldComboBox()" + vbCrLf + vbCrLf + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Befüllt zwei Liste mit allen Feldbezeichnungen der Region. Dabei werden in eine die selektierten Felder und in die andere die
    ''' nicht selektierten Felder übernommen.
    ''' </summary>
    ''' <param name="listNotSelected">Listbox der nicht selektierten Felder. Diese wird vom Aufrufenden leer übergeben und diese Sub befüllt diese aufgrund der selektierten Felder.</param>
    ''' <param name="listSelected">Listbox der selektierten Felder. Diese wird vom Aufrufenden leer übergeben und diese Sub befüllt diese aufgrund der selektierten Felder.</param>
    ''' <param name="sSelectedFields">String-Array mit allen selektierten Feldern (Feldnamen, nicht Feldbezeichner)</param>
    Public Shared Sub fillFieldListBoxes(ByVal oActApp As ActApplication, _
                                         ByVal oActRegion As ActRegion, _
                                         ByRef listNotSelected As Windows.Forms.ListBox, _
                                         ByRef listSelected As Windows.Forms.ListBox, _
                                         ByVal sSelectedFields() As String)
        ' Every writable String field goes into exactly one of the two list boxes. Both lists
        ' follow the order of the field descriptors, not the order of sSelectedFields.
        Dim bSelectedField As Boolean = False
        Try
            Dim fields() As Act.Framework.MutableEntities.MutableEntityFieldDescriptor

            Select Case oActRegion
                Case ActRegion.Contact
                    fields = oActApp.ActFramework.Contacts.GetContactFieldDescriptors
                Case ActRegion.[Group]
                    fields = oActApp.ActFramework.Groups.GetGroupFieldDescriptors
                Case ActRegion.Company
                    fields = oActApp.ActFramework.Companies.GetCompanyFieldDescriptors
                Case Else
                    MsgBox("Fehler bei fillFieldListBoxes(): ActRegion ist unbekannt. Feld-Liste kann nicht gefüllt werden.")
                    ' As in fillFieldComboBox, an unknown region exits before clearing, so both
                    ' list boxes keep their earlier contents.
                    Exit Sub
            End Select

            listNotSelected.Items.Clear()
            listSelected.Items.Clear()

            For iField As Integer = 0 To fields.Length - 1
                Dim currentField As Act.Framework.MutableEntities.MutableEntityFieldDescriptor = fields(iField)
                If currentField.IsReadOnly = False Then
                    If currentField.PropertyType.ToString = "System.String" Then
                        ' The flag must be reset for each field; otherwise a field after a
                        ' selected one would be kept out of listNotSelected.
                        bSelectedField = False
                        ' A Nothing sSelectedFields array puts every eligible field into
                        ' listNotSelected.
                        If Not sSelectedFields Is Nothing Then
                            For i As Integer = 0 To sSelectedFields.Length - 1
                                If currentField.Name = sSelectedFields(i) Then
                                    bSelectedField = True
                                    listSelected.Items.Add(New ComboItem(currentField.DisplayName, currentField.Name))
                                    ' Leaving the loop after the first match adds a field only
                                    ' once, even when its name appears several times in
                                    ' sSelectedFields. Names that do not belong to a writable
                                    ' String field are simply ignored.
                                    Exit For
                                End If
                            Next
                        End If
                        If bSelectedField = False Then
                            listNotSelected.Items.Add(New ComboItem(currentField.DisplayName, currentField.Name))
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.fillFieldListBoxes()" + vbCrLf + vbCrLf + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only shows a fixed message box; the application argument is not used.
    ''' </summary>
    Public Shared Sub test(ByVal actapp As Act.UI.ActApplication)
        MsgBox("(test)")
    End Sub

End Class
