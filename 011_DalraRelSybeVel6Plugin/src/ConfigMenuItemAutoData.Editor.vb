Partial Public Class ConfigMenuItemAutoData

    ''' <summary>
    ''' Sets up the script editor: the AutoData wrapper code around the item's source, the
    ''' references and imports (lists separated by ";" or ","), and once the field lists of the
    ''' four regions.
    ''' </summary>
    Private Sub InitEditor(ByVal sSourceCode As String, ByVal sRefAssemblies As String, ByVal sImports As String)
        ' Both ";" and "," act as separators, and RemoveEmptyEntries drops the empty pieces that
        ' two separators in a row leave, so "A;,B" yields just "A" and "B".
        Dim aSeparators() As Char = ";,".ToCharArray()
        ' The item's source is placed between the prefix and suffix wrapper code, and the host
        ' application is handed over as the only element of the object array.
        Me.Editor.SetVBCode(AutoData.ResAutoData.vbMainClassName, AutoData.ResAutoData.vbMainMethodName, AutoData.ResAutoData.vbPrefixCode, sSourceCode,
                            AutoData.ResAutoData.vbSuffixCode, New Object() {m_oActApp}, GetType(Object), AutoData.ResAutoData.constFileExtensionVBAutoDataMenu)
        For Each sRef As String In sRefAssemblies.Split(aSeparators, StringSplitOptions.RemoveEmptyEntries)
            ' Trim removes blanks left around a separator, so the list "A, B" adds "A" and "B"
            ' rather than " B".
            Me.Editor.AddReference(sRef.Trim())
        Next
        For Each sNameSpace As String In sImports.Split(aSeparators, StringSplitOptions.RemoveEmptyEntries)
            Me.Editor.AddNameSpace(sNameSpace.Trim())
        Next
        ' The four dictionaries are built only while the list is still empty, so calling
        ' InitEditor again for another item keeps the existing ones instead of adding duplicates.
        If Me.Editor.ColoredDictionaries.Count = 0 Then
            With m_oActApp.ActFramework
                ' The regions are added in a fixed order: contacts, groups, companies,
                ' opportunities. Each dictionary is built from that region's field descriptors.
                Me.Editor.ColoredDictionaries.Add(GetFieldDictionaryFromMutableEntity(AutoData.ResAutoData.txtContactFields, .Contacts.GetMutableEntityFieldDescriptors(), True, Nothing))
                Me.Editor.ColoredDictionaries.Add(GetFieldDictionaryFromMutableEntity(AutoData.ResAutoData.txtGroupFields, .Groups.GetMutableEntityFieldDescriptors(), True, Nothing))
                Me.Editor.ColoredDictionaries.Add(GetFieldDictionaryFromMutableEntity(AutoData.ResAutoData.txtCompanyFields, .Companies.GetMutableEntityFieldDescriptors(), True, Nothing))
                Me.Editor.ColoredDictionaries.Add(GetFieldDictionaryFromMutableEntity(AutoData.ResAutoData.txtOpportunityFields, .Opportunities.GetMutableEntityFieldDescriptors(), True, Nothing))
            End With
            ' The tabs are refreshed only inside this branch, so only after the dictionaries have
            ' just been added.
            Me.Editor.DoCmdUpdateDictionaryTabs()
        End If
    End Sub

End Class
