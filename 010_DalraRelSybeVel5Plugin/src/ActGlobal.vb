' Shared helpers for a plugin hosted in the Act application. They classify the host's current view
' and record region, turn a region into localized labels, compare dotted version strings, search a
' view's control tree for a tab control or a grid with a context menu, fill field pickers, and
' open a list of records in the matching view. Everything is Shared and stateless, and each call
' receives the ActApplication or control it works on. Most methods catch every exception, show it
' in a message box and return a fallback such as UNKNOWN, an empty string or Nothing.
' getFieldArray and the show*List methods have no handler, so their exceptions reach the caller.
Imports System.Windows.Forms

Public Class ActGlobal

    ''' <summary>
    ''' Member names double as the class names that getCurrentActView and getActView match through
    ''' TypeName, so each name must be spelled exactly like the host view type it stands for;
    ''' renaming a member silently breaks its match.
    ''' </summary>
    Public Enum ActView

#Region "ActView Enums"
        ContactDetailView
        ContactListView
        GroupDetailView
        GroupListView
        CompanyDetailView
        CompanyListView
        OpportunityDetailView
        OpportunityListView
        CalendarView
        TaskView
        DashboardView
        ''' <summary>
        ''' Returned for a null view, for any view type not named above, and after an exception.
        ''' </summary>
        UNKNOWN
#End Region

    End Enum

    ''' <summary>
    ''' Contact to Opportunity take the values 0 to 3, while UNKNOWN is pinned to 10, so code that
    ''' stores or casts the numeric value sees 10 rather than 4 for it.
    ''' </summary>
    Public Enum ActRegion

#Region "ActRegion Enums"
        Contact
        Group
        Company
        Opportunity
        UNKNOWN = 10
#End Region

    End Enum

    Public Enum ActList

#Region "ActList Enums"
        currentEntity
        currentList
        completeList
#End Region

    End Enum

    Public Enum ActMenus

#Region "ActMenu Enums"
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
#End Region
    End Enum

    ''' <summary>
    ''' Classifies the application's current view by its runtime class name and maps it to the enum
    ''' member with the same name.
    ''' </summary>
    Public Shared Function getCurrentActView(ByVal oActApp As Act.UI.ActApplication) As ActView
        Try
            ' A null oActApp throws here and ends in the handler, which also gives UNKNOWN after
            ' the message box.
            If oActApp.CurrentView Is Nothing Then
                Return ActView.UNKNOWN
            End If
            ' TypeName yields the class name without its namespace; for example, an instance of a
            ' class named ContactDetailView in any namespace gives "ContactDetailView", which
            ' equals ActView.ContactDetailView.ToString.
            Dim sCurrentView As String = TypeName(oActApp.CurrentView)
            Select Case sCurrentView
                ' Each Case compares against an enum member's name, so adding a view means adding
                ' the enum member and a Case here and in getActView.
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
                Case ActView.OpportunityDetailView.ToString
                    Return ActView.OpportunityDetailView
                Case ActView.OpportunityListView.ToString
                    Return ActView.OpportunityListView
                Case ActView.CalendarView.ToString
                    Return ActView.CalendarView
                Case ActView.TaskView.ToString
                    Return ActView.TaskView
                Case ActView.DashboardView.ToString
                    Return ActView.DashboardView
                Case Else
                    Return ActView.UNKNOWN
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getCurrentActView()" & vbCrLf & vbCrLf & ex.ToString)
            Return ActView.UNKNOWN
        End Try
    End Function

    ''' <summary>
    ''' Same name-based mapping as getCurrentActView, but for any IView passed in rather than the
    ''' application's current one; both Select blocks must be kept in step.
    ''' </summary>
    Public Shared Function getActView(View As Act.UI.IView) As ActView
        Try
            If View Is Nothing Then
                Return ActView.UNKNOWN
            End If
            Dim sCurrentView As String = TypeName(View)
            Select Case sCurrentView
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
                Case ActView.OpportunityDetailView.ToString
                    Return ActView.OpportunityDetailView
                Case ActView.OpportunityListView.ToString
                    Return ActView.OpportunityListView
                Case ActView.CalendarView.ToString
                    Return ActView.CalendarView
                Case ActView.TaskView.ToString
                    Return ActView.TaskView
                Case ActView.DashboardView.ToString
                    Return ActView.DashboardView
                Case Else
                    Return ActView.UNKNOWN
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getActView()" & vbCrLf & vbCrLf & ex.ToString)
            Return ActView.UNKNOWN
        End Try
    End Function

    ''' <summary>
    ''' Derives the region from the text of the current view name rather than its type, so a list
    ''' view and a detail view of the same entity give the same region.
    ''' </summary>
    Public Shared Function getCurrentActRegion(ByVal oActApp As Act.UI.ActApplication) As ActRegion
        Try
            If String.IsNullOrEmpty(oActApp.CurrentViewName) Then
                Return ActRegion.UNKNOWN
            End If
            ' Tests run in a fixed order and the first hit wins: a name containing both "Contact"
            ' and "Opportunit" yields Contact. The stems "Compan" and "Opportunit" match singular
            ' and plural spellings alike, such as Company and Companies. IndexOf with a string
            ' argument is case-sensitive, so a lowercase "contact" is not found.
            If oActApp.CurrentViewName.IndexOf("Contact") >= 0 Then
                Return ActRegion.Contact
            ElseIf oActApp.CurrentViewName.IndexOf("Group") >= 0 Then
                Return ActRegion.Group
            ElseIf oActApp.CurrentViewName.IndexOf("Compan") >= 0 Then
                Return ActRegion.Company
            ElseIf oActApp.CurrentViewName.IndexOf("Opportunit") >= 0 Then
                Return ActRegion.Opportunity
            End If
            ' Reached when the name is non-empty but contains none of the four stems.
            Return ActRegion.UNKNOWN
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getCurrentActRegion()" & vbCrLf & vbCrLf & ex.ToString)
            Return ActRegion.UNKNOWN
        End Try
    End Function

    ''' <summary>
    ''' Picks the singular or plural label from the ResSybeVel resources. UNKNOWN and any other
    ''' value give a fixed text wrapped in double quotes, while an exception gives an empty string,
    ''' so callers see two different failure values.
    ''' </summary>
    Public Shared Function getRegionName(ByVal oActRegion As ActRegion, ByVal bPlural As Boolean) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    If bPlural = False Then Return ResSybeVel.Contact Else Return ResSybeVel.Contacts
                Case ActRegion.Group
                    If bPlural = False Then Return ResSybeVel.Group Else Return ResSybeVel.Groups
                Case ActRegion.Company
                    If bPlural = False Then Return ResSybeVel.Company Else Return ResSybeVel.Companies
                Case ActRegion.Opportunity
                    If bPlural = False Then Return ResSybeVel.Opportunity Else Return ResSybeVel.Opportunities
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionName()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as getRegionName, but returns the field label of the region in singular or
    ''' plural form.
    ''' </summary>
    Public Shared Function getRegionFieldName(ByVal oActRegion As ActRegion, ByVal bPlural As Boolean) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    If bPlural = False Then Return ResSybeVel.ContactField Else Return ResSybeVel.ContactFields
                Case ActRegion.Group
                    If bPlural = False Then Return ResSybeVel.GroupField Else Return ResSybeVel.GroupFields
                Case ActRegion.Company
                    If bPlural = False Then Return ResSybeVel.CompanyField Else Return ResSybeVel.CompanyFields
                Case ActRegion.Opportunity
                    If bPlural = False Then Return ResSybeVel.OpportunityField Else Return ResSybeVel.OpportunityFields
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionFieldName()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, returning the label of the region's list; there is no plural variant.
    ''' </summary>
    Public Shared Function getRegionListName(ByVal oActRegion As ActRegion) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    Return ResSybeVel.ContactList
                Case ActRegion.Group
                    Return ResSybeVel.GroupList
                Case ActRegion.Company
                    Return ResSybeVel.CompanyList
                Case ActRegion.Opportunity
                    Return ResSybeVel.OpportunityList
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionListName()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, returning the label of the region's view.
    ''' </summary>
    Public Shared Function getRegionViewName(ByVal oActRegion As ActRegion) As String
        Try
            Select Case oActRegion
                Case ActRegion.Contact
                    Return ResSybeVel.ContactView
                Case ActRegion.Group
                    Return ResSybeVel.GroupView
                Case ActRegion.Company
                    Return ResSybeVel.CompanyView
                Case ActRegion.Opportunity
                    Return ResSybeVel.OpportunityView
                Case Else
                    Return """Unbekannte ActRegion"""
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getRegionViewName()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' A null application gives an empty string without a message box; the text returned is in the
    ''' form compareVersion expects.
    ''' </summary>
    Public Shared Function getACTVersion(ByVal oActApp As Act.UI.ActApplication) As String
        Try
            If oActApp IsNot Nothing Then
                Return oActApp.ProductVersion
            End If
            Return String.Empty
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getACTVersion()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Compares dotted numeric versions segment by segment as integers. It returns 1 when sVersion2
    ''' is higher, -1 when sVersion1 is higher, 0 when they are equal, and -127 when a compared
    ''' segment is not numeric. Because the segments are compared as integers, 5.10 counts as higher
    ''' than 5.9.
    ''' </summary>
    Public Shared Function compareVersion(ByVal sVersion1 As String, ByVal sVersion2 As String) As Integer
        Try
            Dim sVersionString1() As String = sVersion1.Split("."c)
            Dim sVersionString2() As String = sVersion2.Split("."c)
            Dim i, iLen As Integer
            ' iLen is the index of the last segment present in both strings, so the loop never
            ' reads past the shorter array.
            If sVersionString1.GetLength(0) < sVersionString2.GetLength(0) Then
                iLen = sVersionString1.GetLength(0) - 1
            Else
                iLen = sVersionString2.GetLength(0) - 1
            End If
            For i = 0 To iLen
                If IsNumeric(sVersionString1(i)) And IsNumeric(sVersionString2(i)) Then
                    ' Worked example: for sVersion1 "5.2" and sVersion2 "5.10", segment 0 gives
                    ' Diff 0, and segment 1 gives 10 - 2 = 8, which is greater than 0, so the
                    ' method returns 1.
                    Dim Diff As Integer = CInt(sVersionString2(i)) - CInt(sVersionString1(i))
                    If Diff < 0 Then
                        Return -1
                    End If
                    If Diff > 0 Then
                        Return 1
                    End If
                Else
                    ' Only segments within the common length are checked. "5.x" against "5.1"
                    ' gives -127, and so does an empty string, which splits into one empty
                    ' segment. "5.2" against "5.2.beta", however, reaches the length comparison
                    ' below and gives 1.
                    Return -127
                End If
            Next
            ' When all common segments are equal, the version with more segments counts as higher.
            ' For example, "5.2" against "5.2.0" gives iL = 1 and returns 1, even though the extra
            ' segment is zero.
            Dim iL As Integer = sVersionString2.GetLength(0) - sVersionString1.GetLength(0)
            If iL < 0 Then
                Return -1
            End If
            If iL > 0 Then
                Return 1
            End If
            If iL = 0 Then
                Return 0
            End If
        Catch ex As Exception
            ' A null input, or a segment too large for Integer in CInt, ends here and returns 0,
            ' the same value as equal versions.
            MsgBox("Fehler in ActGlobal.compareVersion()" & vbCrLf & vbCrLf & ex.ToString)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' TryCast returns Nothing when the current view is not a WinForms Control; a null oActApp
    ''' throws and also yields Nothing after the message box.
    ''' </summary>
    Public Shared Function getCurrentViewControl(ByVal oActApp As Act.UI.ActApplication) As Control
        Try
            Dim oCurrentView As Control = TryCast(oActApp.CurrentView, Control)
            Return oCurrentView
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getCurrentViewControl()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Searches depth-first up to four levels below Control and returns the first match; Control
    ''' itself is not tested, and deeper tab controls are never found. The match is made on the full
    ''' type name as text, so no compile-time reference to that type is needed. TryCast then
    ''' confirms the control derives from TabControl; if it does not, the search continues.
    ''' </summary>
    Public Shared Function getTabControl(ByRef Control As Control) As TabControl
        Try
            Dim X As TabControl
            For Each C1 As Control In Control.Controls
                If C1.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                    X = TryCast(C1, TabControl)
                    If Not X Is Nothing Then Return X
                End If
                For Each C2 As Control In C1.Controls
                    If C2.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                        X = TryCast(C2, TabControl)
                        If Not X Is Nothing Then Return X
                    End If
                    For Each C3 As Control In C2.Controls
                        If C3.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                            X = TryCast(C3, TabControl)
                            If Not X Is Nothing Then Return X
                        End If
                        For Each C4 As Control In C3.Controls
                            If C4.GetType.FullName = "Act.UI.TabPage.ActTabControl" Then
                                X = TryCast(C4, TabControl)
                                If Not X Is Nothing Then Return X
                            End If
                        Next
                    Next
                Next
            Next
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getTabControl()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        ' Reached both when nothing matches and after an exception.
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like getTabControl, except that Control itself is tested first. A match also needs a
    ''' non-null ContextMenu (the classic ContextMenu property, not ContextMenuStrip). A grid
    ''' without one is passed over, and its children are still searched.
    ''' </summary>
    Public Shared Function getContextMenuControl(ByRef Control As Control) As Control
        Try
            If Control.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                If Not Control.ContextMenu Is Nothing Then Return Control
            End If
            For Each C1 As Control In Control.Controls
                If C1.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                    If Not C1.ContextMenu Is Nothing Then Return C1
                End If
                For Each C2 As Control In C1.Controls
                    If C2.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                        If Not C2.ContextMenu Is Nothing Then Return C2
                    End If
                    For Each C3 As Control In C2.Controls
                        If C3.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                            If Not C3.ContextMenu Is Nothing Then Return C3
                        End If
                        For Each C4 As Control In C3.Controls
                            If C4.GetType.FullName = "Act.Shared.Windows.Forms.ActFlexGrid" Then
                                If Not C4.ContextMenu Is Nothing Then Return C4
                            End If
                        Next
                    Next
                Next
            Next
        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.getContextMenu()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists the display names of the region's fields whose data type is in a fixed set. There is
    ''' no handler here, so exceptions from the framework reach the caller.
    ''' </summary>
    Public Shared Function getFieldArray(ByVal oActApp As Act.UI.ActApplication, ByVal oActRegion As ActRegion) As List(Of String)

#Region "Feld-Liste füllen"
        Dim aFieldList As New List(Of String)
        Dim oFlds As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()
        Select Case oActRegion
            Case ActRegion.Contact
                oFlds = oActApp.ActFramework.Contacts.GetMutableEntityFieldDescriptors
            Case ActRegion.Group
                oFlds = oActApp.ActFramework.Groups.GetMutableEntityFieldDescriptors
            Case ActRegion.Company
                oFlds = oActApp.ActFramework.Companies.GetMutableEntityFieldDescriptors
            Case ActRegion.Opportunity
                oFlds = oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors
            Case Else
                ' For an unknown region the method returns Nothing, whereas a region with no
                ' matching fields gives an empty list, so callers must check for both.
                Return Nothing
        End Select
        For Each oFld As Act.Framework.MutableEntities.MutableEntityFieldDescriptor In oFlds
            ' A field is kept when ACTFieldType equals one of the sixteen listed codes, 0 through
            ' 13, 16 and 17; codes 14, 15 and any others are skipped. Because Or is used, every
            ' comparison is evaluated.
            If oFld.ACTFieldType = CType(0, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(7, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(9, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(8, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(10, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(12, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(11, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(13, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(1, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(16, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(2, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(3, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(5, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(17, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(4, Act.Framework.Database.FieldDataType) Or _
                    oFld.ACTFieldType = CType(6, Act.Framework.Database.FieldDataType) Then
                ' The list holds display labels, not the internal field names that
                ' fillFieldComboBox stores as item values.
                aFieldList.Add(oFld.DisplayName)
            End If
        Next
        Return aFieldList
#End Region

    End Function

    ''' <summary>
    ''' Fills cbField with the region's writable string fields and selects the one whose internal
    ''' name equals sSelectedField.
    ''' </summary>
    Public Shared Sub fillFieldComboBox(ByVal oActApp As Act.UI.ActApplication, _
                                        ByVal oActRegion As ActRegion, _
                                        ByRef cbField As ComboBox, _
                                        ByVal sSelectedField As String)
        Try
            Dim bSelectedFieldFound As Boolean = False
            Dim oFld As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            Dim oFields As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()

            ' Contact, Group and Company use their type-specific descriptor getters, while
            ' Opportunity uses the generic one, as getFieldArray does for every region.
            Select Case oActRegion
                Case ActRegion.Contact
                    oFields = oActApp.ActFramework.Contacts.GetContactFieldDescriptors
                Case ActRegion.Group
                    oFields = oActApp.ActFramework.Groups.GetGroupFieldDescriptors
                Case ActRegion.Company
                    oFields = oActApp.ActFramework.Companies.GetCompanyFieldDescriptors
                Case ActRegion.Opportunity
                    oFields = oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors
                Case Else
                    MsgBox("Fehler bei fillFieldComboBox(): ActRegion ist unbekannt. Feld-Liste kann nicht gefüllt werden.")
                    ' Exits before the combo box is cleared, so its previous items stay in place.
                    Exit Sub
            End Select

            cbField.Items.Clear()

            For Each oFld In oFields
                ' Only fields that are not read-only and whose property type is System.String
                ' qualify. Each ComboItem carries DisplayName for showing and Name as Value, which
                ' is what the selection is matched against.
                If oFld.IsReadOnly = False AndAlso _
                        oFld.PropertyType.ToString = "System.String" Then
                    cbField.Items.Add(New ComboItem(oFld.DisplayName, oFld.Name))
                    If oFld.Name = sSelectedField Then
                        bSelectedFieldFound = True
                    End If
                End If
            Next

            ' The index is found in a second pass over Items. If no item matches, the selection
            ' stays as Clear left it, with nothing selected.
            If bSelectedFieldFound = True Then
                For I As Integer = 0 To cbField.Items.Count - 1
                    If CType(cbField.Items(I), ComboItem).Value = sSelectedField Then
                        cbField.SelectedIndex = I
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.fillFieldComboBox()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the region's writable string fields into listSelected and listNotSelected according
    ''' to whether their internal name appears in sSelectedFields.
    ''' </summary>
    Public Shared Sub fillFieldListBoxes(ByVal oActApp As Act.UI.ActApplication, _
                                         ByVal oActRegion As ActRegion, _
                                         ByRef listNotSelected As ListBox, _
                                         ByRef listSelected As ListBox, _
                                         ByVal sSelectedFields() As String)
        Try
            Dim bSelectedFound As Boolean = False

            Dim oFld As Act.Framework.MutableEntities.MutableEntityFieldDescriptor
            Dim oFields As Act.Framework.MutableEntities.MutableEntityFieldDescriptor()

            Select Case oActRegion
                Case ActRegion.Contact
                    oFields = oActApp.ActFramework.Contacts.GetContactFieldDescriptors
                Case ActRegion.Group
                    oFields = oActApp.ActFramework.Groups.GetGroupFieldDescriptors
                Case ActRegion.Company
                    oFields = oActApp.ActFramework.Companies.GetCompanyFieldDescriptors
                Case ActRegion.Opportunity
                    oFields = oActApp.ActFramework.Opportunities.GetMutableEntityFieldDescriptors
                Case Else
                    MsgBox("Fehler bei fillFieldListBoxes(): ActRegion ist unbekannt. Feld-Liste kann nicht gefüllt werden.")
                    Exit Sub
            End Select

            ' Both lists are cleared so that repeated calls do not accumulate items; an unknown
            ' region exits above, before this point, and leaves them untouched.
            listNotSelected.Items.Clear()
            listSelected.Items.Clear()

            For i As Integer = 0 To oFields.Length - 1
                oFld = oFields(i)
                If oFld.IsReadOnly = False AndAlso _
                        oFld.PropertyType.ToString = "System.String" Then
                    bSelectedFound = False
                    ' When sSelectedFields is Nothing, every qualifying field goes to
                    ' listNotSelected. Both lists follow the descriptor order, not the order of
                    ' sSelectedFields. A name listed twice is added once because of Exit For, and
                    ' names that are not qualifying fields are dropped without notice.
                    If sSelectedFields IsNot Nothing Then
                        For j As Integer = 0 To sSelectedFields.Length - 1
                            If oFld.Name = sSelectedFields(j) Then
                                bSelectedFound = True
                                listSelected.Items.Add(New ComboItem(oFld.DisplayName, oFld.Name))
                                Exit For
                            End If
                        Next
                    End If
                    If bSelectedFound = False Then
                        listNotSelected.Items.Add(New ComboItem(oFld.DisplayName, oFld.Name))
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox("Fehler in ActGlobal.fillFieldListBoxes()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the contacts in the host. The wait cursor is set at the start and reset only after the
    ''' normal path completes; there is no handler, so exceptions reach the caller.
    ''' </summary>
    Public Shared Sub showContactList(ByVal actapp As Act.UI.ActApplication, _
                                      ByVal oContactList As Act.Framework.Contacts.ContactList)
        actapp.Cursor = Cursors.WaitCursor
        ' With exactly one contact, the lookup runs first and then that record is opened in
        ' detail. Any other count, including zero, opens the list view first and then fills it
        ' with the lookup.
        If oContactList.Count = 1 Then
            actapp.UILookupManager.LookupContacts(oContactList)
            actapp.UIContactManager.ShowContact(oContactList(0))
        Else
            actapp.UIContactManager.ShowListView()
            actapp.UILookupManager.LookupContacts(oContactList)
        End If
        actapp.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same flow as showContactList, using the group lookup and group manager.
    ''' </summary>
    Public Shared Sub showGroupList(ByVal actapp As Act.UI.ActApplication, _
                                    ByVal oGroupList As Act.Framework.Groups.GroupList)
        actapp.Cursor = Cursors.WaitCursor
        If oGroupList.Count = 1 Then
            actapp.UILookupManager.LookupGroups(oGroupList)
            actapp.UIGroupManager.ShowGroup(oGroupList(0))
        Else
            actapp.UIGroupManager.ShowListView()
            actapp.UILookupManager.LookupGroups(oGroupList)
        End If
        actapp.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same flow, but the company list is put in place by assigning
    ''' ApplicationState.CurrentCompanyList rather than by a lookup call.
    ''' </summary>
    Public Shared Sub showCompanyList(ByVal actapp As Act.UI.ActApplication, _
                                      ByVal oCompanyList As Act.Framework.Companies.CompanyList)
        actapp.Cursor = Cursors.WaitCursor
        If oCompanyList.Count = 1 Then
            actapp.ApplicationState.CurrentCompanyList = oCompanyList
            actapp.UICompanyManager.ShowCompany(oCompanyList(0))
        Else
            actapp.UICompanyManager.ShowListView()
            actapp.ApplicationState.CurrentCompanyList = oCompanyList
        End If
        actapp.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the opportunities in the host, with the same one-record versus many-records split as
    ''' the other show methods.
    ''' </summary>
    Public Shared Sub showOpportunityList(ByVal actapp As Act.UI.ActApplication, _
                                          ByVal oOpportunityList As Act.Framework.Opportunities.OpportunityList)
        actapp.Cursor = Cursors.WaitCursor
        If oOpportunityList.Count = 1 Then
            ' The list view is opened first only when the application has no current opportunities
            ' set.
            If actapp.ApplicationState.CurrentOpportunities Is Nothing Then
                actapp.UIOpportunityManager.ShowListView()
            End If
            ' Every key in the list is tagged before LookupOpportunitiesSelected receives the
            ' list, with Nothing as its first argument. AddRangeUnique keeps keys that are already
            ' tagged from being added twice.
            oOpportunityList.TaggedItems.AddRangeUnique(oOpportunityList.Keys)
            actapp.UILookupManager.LookupOpportunitiesSelected(Nothing, oOpportunityList)
            actapp.UIOpportunityManager.ShowOpportunity(oOpportunityList(0))
        Else
            actapp.UIOpportunityManager.ShowListView()
            oOpportunityList.TaggedItems.AddRangeUnique(oOpportunityList.Keys)
            actapp.UILookupManager.LookupOpportunitiesSelected(Nothing, oOpportunityList)
        End If
        actapp.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a fresh map on each call from menu URIs to German captions. Sub-menus such as
    ''' group/company sit under their parent's path, and "ParentShortcut" maps to an empty string.
    ''' Dictionary.Add throws on a duplicate key, so adding a key that is already present makes the
    ''' method show a message and return Nothing.
    ''' </summary>
    Public Shared Function getMenuDictionary() As Dictionary(Of String, String)
        Try
            Dim Dict As New Dictionary(Of String, String)
            Dict.Add("act-ui://com.act/application/menu/file", "Datei")
            Dict.Add("act-ui://com.act/application/menu/edit", "Bearbeiten")
            Dict.Add("act-ui://com.act/application/menu/view", "Ansicht")
            Dict.Add("act-ui://com.act/application/menu/lookup", "Suche (Kontaktansicht)")
            Dict.Add("act-ui://com.act/application/menu/grouplookup", "Suche (Gruppenansicht)")
            Dict.Add("act-ui://com.act/application/menu/companylookup", "Suche (Firmenansicht)")
            Dict.Add("act-ui://com.act/application/menu/opportunitylookup", "Suche (Verkaufschancenansicht)")
            Dict.Add("act-ui://com.act/application/menu/contact", "Kontakte")
            Dict.Add("act-ui://com.act/application/menu/group", "Gruppen")
            Dict.Add("act-ui://com.act/application/menu/group/company", "Firmen")
            Dict.Add("act-ui://com.act/application/menu/contact/opportunity", "Verkaufschancen")
            Dict.Add("act-ui://com.act/application/menu/schedule", "Planen")
            Dict.Add("act-ui://com.act/application/menu/write", "Text")
            Dict.Add("act-ui://com.act/application/menu/report", "Berichte")
            Dict.Add("act-ui://com.act/application/menu/tools", "Extras")
            Dict.Add("act-ui://com.act/application/menu/window", "Fenster")
            Dict.Add("act-ui://com.act/application/menu/help", "?")
            Dict.Add("ParentShortcut", String.Empty)
            Return Dict
        Catch ex As Exception
            MsgBox("Fehler in ConfigMenuItemSchnellSuche.getMenuDictionary()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

End Class
