Imports DalraRel.SybeVel6.Plugin
Imports DalraRel.SybeVel6.Plugin.Lookup

' The five menu commands of 011, each started from its menu item in the host stand-in (behind the
' licence check: the tests activate the menu items as a licensed logon would).
Public Class MenuCommandsTests

    ''' <summary>Adds an item of the kind as the Settings window does and returns it.</summary>
    Private Shared Function AddItem(ByVal h As TestHost, ByVal eKind As MenuItemManager.enmMenuFunction, Optional ByVal oDialog As Form = Nothing) As IMenuItemPlugin
        h.ActivateMenuItems()
        Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
            Dim oItem As IMenuItemPlugin = oConfig.addMenuItem(eKind, oDialog)
            If String.IsNullOrEmpty(oItem.Menu) Then
                ' (the menu a user picks in the item's settings dialog)
                oItem.Name = eKind.ToString()
                oItem.CommandBar = h.App.Explorer.CONNECTED_MENUBAR
                oItem.Menu = MenuItems.ResMenuItems.MenuTools
                oItem.refreshActMenuItem()
                oItem.activate()
            End If
            Return oItem
        End Using
    End Function

    Private Shared Sub Click(ByVal h As TestHost, ByVal sURNBase As String, ByVal oItem As IMenuItemPlugin)
        Dim oCommand As Act.UI.Core.CommandBarControl = h.FindCommand(sURNBase & oItem.ID.ToString())
        Assert.True(oCommand IsNot Nothing, String.Format("{0} {1} {2} {3} {4} {5}", oItem.ID, oItem.Name, oItem.Menu, oItem.CommandBar, oItem.Enabled, String.Join("|", h.Dialogs)))
        h.Dialogs.Clear()
        oCommand.PerformClick()
    End Sub

    ''' <summary>What the dialogs closed since the click showed (form type or message text).</summary>
    Private Shared Function Shown(ByVal h As TestHost) As String()
        ' (011's culture patches report on every view change while their patch data is missing: not these commands' dialogs.)
        Return h.Dialogs.Select(Function(s) s.Substring(s.IndexOf(": ") + 2)).Where(Function(s) Not s.StartsWith("Error while executing culture patch")).ToArray()
    End Function

    Private Shared Function Contact(ByVal h As TestHost, ByVal sName As String) As Act.Framework.Contacts.Contact
        Return h.App.ActFramework.Contacts.GetContacts(Nothing).Cast(Of Act.Framework.Contacts.Contact).Single(Function(c) c.FullName = sName)
    End Function

    ''' <summary>An AutoNum item numbering the contacts' User 1 field as K-nnnnn/26.</summary>
    Private Shared Function AddAutoNum(ByVal h As TestHost) As MenuItemAutoNum
        Dim oItem As MenuItemAutoNum = CType(AddItem(h, MenuItemManager.enmMenuFunction.AutoNum), MenuItemAutoNum)
        oItem.ActRegion = ActGlobal.ActRegion.Contact
        oItem.NumField = "TBL_CONTACT.USER1"
        oItem.Prefix = "K-"
        oItem.Suffix = "/26"
        oItem.NumLength = 5
        Return oItem
    End Function

    ''' <summary>Shows the contact and clicks the AutoNum item; returns the field's value.</summary>
    Private Shared Function Number(ByVal h As TestHost, ByVal oItem As MenuItemAutoNum, ByVal sContact As String) As String
        h.App.UIContactManager.ShowContact(Contact(h, sContact))
        Click(h, "ms-ui://DalraRel/SybeVel/AutoNum/", oItem)
        Return CStr(Contact(h, sContact)("TBL_CONTACT.USER1"))
    End Function

    ''' <summary>
    ''' Shows the contact and clicks the radius search item; its dialog gets the postcode (Nothing:
    ''' the contact's) and the radius typed, the status window runs the search.
    ''' </summary>
    Private Shared Sub SearchAround(ByVal h As TestHost, ByVal sContact As String, ByVal sZIP As String, ByVal sRadius As String)
        Dim oItem As MenuItemUmkreisSuche = CType(AddItem(h, MenuItemManager.enmMenuFunction.UmkreisSuche), MenuItemUmkreisSuche)
        oItem.FieldPLZ = "TBL_CONTACT.BUSINESS_POSTALCODE"
        oItem.FieldLand = "TBL_CONTACT.BUSINESS_COUNTRY"
        h.App.UIContactManager.ShowContact(Contact(h, sContact))
        Dim bOK As Boolean = False
        h.OnDialog = Function(f)
                         If TypeOf f Is StatusForm1 Then Return False
                         Dim frm As UmkreisSuche.FormUmkreisSuche = TryCast(f, UmkreisSuche.FormUmkreisSuche)
                         If frm Is Nothing Then Return True
                         ' (still open after OK: the dialog refused it, and the user cancels)
                         If bOK Then
                             frm.DialogResult = DialogResult.Cancel
                             Return True
                         End If
                         If sZIP IsNot Nothing Then frm.txbZIP.Text = sZIP
                         frm.numRadius.Text = sRadius
                         frm.DialogResult = DialogResult.OK
                         bOK = True
                         Return True
                     End Function
        Click(h, "ms-ui://DalraRel/SybeVel/UmkreisSuche/", oItem)
    End Sub

    ''' <summary>
    ''' Clicks the ACTReplace item in the contact view; in its window the field (Nothing: none),
    ''' search and replacement texts (and a separator, if given) are entered over all contacts and
    ''' Replace is pressed. Returns the window's status line.
    ''' </summary>
    Private Shared Function Replace(ByVal h As TestHost, ByVal sField As String, ByVal sFind As String, ByVal sReplace As String, Optional ByVal sSeparator As String = Nothing) As String
        Dim oItem As IMenuItemPlugin = AddItem(h, MenuItemManager.enmMenuFunction.ACTReplace)
        h.App.UIContactManager.ShowContact(Contact(h, "Anna Becker"))
        Dim sStatus As String = Nothing
        h.OnDialog = Function(f)
                         Dim frm As ActReplace.ActReplaceForm = TryCast(f, ActReplace.ActReplaceForm)
                         If frm Is Nothing Then Return True
                         If sStatus IsNot Nothing Then Return sStatus.Length > 0
                         sStatus = ""
                         ' Pressed after this timer tick, so that the closer sees its messages.
                         frm.BeginInvoke(Sub()
                                             If sField IsNot Nothing Then frm.cbField.SelectedItem = frm.cbField.Items.Cast(Of ComboItem).Single(Function(i) i.Value = sField)
                                             frm.cbSuchen.Text = sFind
                                             frm.cbErsetzen.Text = sReplace
                                             If sSeparator IsNot Nothing Then
                                                 frm.chkSeparator.Checked = True
                                                 frm.txtSeparator.Text = sSeparator
                                             End If
                                             frm.optCompleteList.Checked = True
                                             frm.cmdErsetzen.PerformClick()
                                             sStatus = frm.lblStatus.Text & " "
                                         End Sub)
                         Return False
                     End Function
        Click(h, "ms-ui://DalraRel/SybeVel/ActReplace/", oItem)
        Return sStatus.TrimEnd()
    End Function

    Private Shared Function Names(ByVal oList As IEnumerable) As String()
        Return oList.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.FullName).OrderBy(Function(s) s).ToArray()
    End Function

    ''' <summary>
    ''' Quick search: the words typed are looked up in the item's fields; the matching contacts
    ''' become the host's current list and the text heads the kept search history.
    ''' </summary>
    <Fact>
    Public Sub SchnellSuche_FindsWordsInFields_ListAndHistory()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemSchnellSuche = CType(AddItem(h, MenuItemManager.enmMenuFunction.SchnellSuche), MenuItemSchnellSuche)
            oItem.FieldArray = New String() {"TBL_CONTACT.BUSINESS_CITY", "TBL_CONTACT.COMPANYNAME"}
            h.OnDialog = Function(f)
                             Dim frm As SchnellSuche.SchnellSucheForm = TryCast(f, SchnellSuche.SchnellSucheForm)
                             If frm Is Nothing Then Return True
                             frm.cbSuche.Text = "Berlin Wien"
                             frm.optPhraseModusOneWord.Checked = True
                             frm.DialogResult = DialogResult.OK
                             Return True
                         End Function
            Click(h, "ms-ui://DalraRel/SybeVel/SchnellSuche/", oItem)

            Assert.Equal(New String() {"SchnellSucheForm"}, Shown(h))
            Assert.Equal(New String() {"Anna Becker", "Jonas Weber", "Maria Huber"}, Names(h.App.ApplicationState.CurrentContactList))
            Assert.Equal("Berlin Wien", oItem.SearchHistory(0))
            Assert.Equal(LookupManager.PhraseModus.oneWord, CType(oItem.PhraseModus, LookupManager.PhraseModus))
        End Using
    End Sub

    ''' <summary>
    ''' AutoNum: the current contact's field gets prefix, the counter padded to its length and suffix;
    ''' the counter is stored and goes up with each record.
    ''' </summary>
    <Fact>
    Public Sub AutoNum_NumbersCurrentRecord_CounterPaddedAndStored()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemAutoNum = AddAutoNum(h)
            Assert.Equal("K-00001/26", Number(h, oItem, "Peter Schmidt"))
            Assert.Equal("K-00002/26", Number(h, oItem, "Maria Huber"))
            Assert.Empty(Shown(h))
            oItem.NextNumber = 0
            oItem.loadPref(PrefManagerDB.LoadMode.LoadNormal, PrefOptionAttribute.SyncType.HistoryData)
            Assert.Equal(3, oItem.NextNumber)
        End Using
    End Sub

    ''' <summary>
    ''' A field that already holds a value is only overwritten after a Yes; after No value and
    ''' counter stay. The settings dialog's reset makes the counter start at 1 again. A number too
    ''' long for the field is refused.
    ''' </summary>
    <Fact>
    Public Sub AutoNum_FieldWithValueAsked_ResetInSettingsStartsAgain()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemAutoNum = AddAutoNum(h)
            Assert.Equal("K-00001/26", Number(h, oItem, "Peter Schmidt"))
            Dim eAnswer As DialogResult = DialogResult.No
            h.OnDialog = Function(f)
                             f.DialogResult = eAnswer
                             Return True
                         End Function
            Assert.Equal("K-00001/26", Number(h, oItem, "Peter Schmidt"))
            Assert.Single(Shown(h))
            Assert.Equal(2, oItem.NextNumber)
            eAnswer = DialogResult.Yes
            Assert.Equal("K-00002/26", Number(h, oItem, "Peter Schmidt"))

            Using oDialog As New ConfigMenuItemAutoNum With {.ACTApp = h.App, .EditItem = oItem}
                oDialog.Show()
                Dim oPage As Control = oDialog.cmdNextNumberReset
                Do Until TypeOf oPage Is TabPage
                    oPage = oPage.Parent
                Loop
                oDialog.TabControl1.SelectedTab = CType(oPage, TabPage)
                oDialog.cmdNextNumberReset.PerformClick()
            End Using
            Assert.Equal("K-00001/26", Number(h, oItem, "Maria Huber"))

            ' A number longer than the field (User 1 holds 64 characters) is not written.
            oItem.NumLength = 70
            Assert.Equal("", Number(h, oItem, "Anna Becker"))
            Assert.Equal(New String() {String.Format(AutoNum.ResAutoNum.msgValueTooLong, "K-" & New String("0"c, 69) & "2/26", 64)}, Shown(h))
            Assert.Equal(2, oItem.NextNumber)
        End Using
    End Sub

    ''' <summary>
    ''' Radius search: the contacts whose postcode lies within the radius around the current
    ''' contact's postcode become the current list; the count is shown in the status bar.
    ''' </summary>
    <Fact>
    Public Sub UmkreisSuche_ContactsWithinRadius_ListAndStatusBar()
        Using h As New TestHost()
            h.LogOn()
            SearchAround(h, "Anna Becker", Nothing, "10")
            Assert.Equal(New String() {"FormUmkreisSuche"}, Shown(h))
            Assert.Equal(New String() {"Anna Becker", "Jonas Weber"}, Names(h.App.ApplicationState.CurrentContactList))
            Assert.Equal(String.Format(UmkreisSuche.ResUmkreisSuche.MsgFoundContactsInTheAreaOfZIPCode, 2, 10, "10115"), h.App.StatusBar.Panels(1).Text)
        End Using
    End Sub

    ''' <summary>
    ''' A radius typed above the dialog's maximum is searched with the maximum (1000 km): the
    ''' contacts in Hamburg and Vienna (another country code) are found too, Tempe is not.
    ''' </summary>
    <Fact>
    Public Sub UmkreisSuche_RadiusAboveMaximum_SearchesMaximumAcrossCountries()
        Using h As New TestHost()
            h.LogOn()
            SearchAround(h, "Anna Becker", Nothing, "5000")
            Assert.Equal(New String() {"Anna Becker", "Jonas Weber", "Maria Huber", "Peter Schmidt"}, Names(h.App.ApplicationState.CurrentContactList))
        End Using
    End Sub

    ''' <summary>
    ''' An unknown postcode is reported; for a record without postcode the dialog refuses OK until
    ''' one is typed (here the user cancels). The current list stays.
    ''' </summary>
    <Fact>
    Public Sub UmkreisSuche_UnknownOrMissingPostcode_Reported()
        Using h As New TestHost()
            h.LogOn()
            Dim iCount As Integer = h.App.ApplicationState.CurrentContactList.Count
            SearchAround(h, "Anna Becker", "99999", "10")
            Assert.Equal(2, Shown(h).Length)
            Assert.Contains(String.Format(UmkreisSuche.ResMSGeoDat.ErrNoCoordinatesFoundForZIPAndCountryCode, "99999", 49), Shown(h)(1))

            Dim oContact As Act.Framework.Contacts.Contact = Contact(h, "Peter Schmidt")
            oContact("TBL_CONTACT.BUSINESS_POSTALCODE") = ""
            oContact.Update()
            SearchAround(h, "Peter Schmidt", Nothing, "10")
            Assert.All(Shown(h), Sub(s) Assert.Equal("FormUmkreisSuche", s))
            Assert.Equal(iCount, h.App.ApplicationState.CurrentContactList.Count)
        End Using
    End Sub

    ''' <summary>
    ''' AutoData: the item's VB source runs with the host application; here it writes into the
    ''' current contact.
    ''' </summary>
    <Fact>
    Public Sub AutoData_RunsItemsScriptOnCurrentRecord()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemAutoData = CType(AddItem(h, MenuItemManager.enmMenuFunction.AutoData), MenuItemAutoData)
            oItem.SourceCode = "Dim c As Act.Framework.Contacts.Contact = ACTApp.ApplicationState.CurrentContact" & vbLf &
                               "c(""TBL_CONTACT.USER2"") = ""Rückruf "" & c.FullName" & vbLf & "c.Update()"
            h.App.UIContactManager.ShowContact(Contact(h, "Maria Huber"))
            Click(h, "ms-ui://DalraRel/SybeVel/AutoData/", oItem)
            Assert.Empty(Shown(h))
            Assert.Equal("Rückruf Maria Huber", Contact(h, "Maria Huber")("TBL_CONTACT.USER2"))
        End Using
    End Sub

    ''' <summary>
    ''' A script that does not compile is shown with the compiler's error, and changes
    ''' nothing; an item without source says so.
    ''' </summary>
    <Fact>
    Public Sub AutoData_CompileErrorAndMissingSourceShown()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemAutoData = CType(AddItem(h, MenuItemManager.enmMenuFunction.AutoData), MenuItemAutoData)
            oItem.SourceCode = "ACTApp.ApplicationState.CurrentContact(""TBL_CONTACT.USER2"") = 1 +"
            h.App.UIContactManager.ShowContact(Contact(h, "Maria Huber"))
            Click(h, "ms-ui://DalraRel/SybeVel/AutoData/", oItem)
            Dim sShown As String = Shown(h).Single()
            Assert.StartsWith(AutoData.ResAutoData.msgErrorWhileRunningVBCode, sShown)
            Assert.Contains("BC", sShown)
            Assert.Equal("", Contact(h, "Maria Huber")("TBL_CONTACT.USER2"))

            oItem.SourceCode = ""
            Click(h, "ms-ui://DalraRel/SybeVel/AutoData/", oItem)
            Assert.StartsWith(AutoData.ResAutoData.msgMisingVBCode, Shown(h).Single())
        End Using
    End Sub

    ''' <summary>
    ''' ACTReplace: the text found in the chosen field of all contacts is replaced in the host's
    ''' records and the count is reported.
    ''' </summary>
    <Fact>
    Public Sub ActReplace_ReplacesInFieldOfAllRecords_CountReported()
        Using h As New TestHost()
            h.LogOn()
            Dim sStatus As String = Replace(h, "TBL_CONTACT.BUSINESS_CITY", "berlin", "Berlin-Mitte")
            Assert.Equal("6 von 6 geprüft (2 ersetzt).", sStatus)
            Assert.Equal("Berlin-Mitte", Contact(h, "Jonas Weber")("TBL_CONTACT.BUSINESS_CITY"))
            Assert.Equal("Hamburg", Contact(h, "Peter Schmidt")("TBL_CONTACT.BUSINESS_CITY"))
            Assert.Equal(New String() {"ActReplaceForm"}, Shown(h))
        End Using
    End Sub

    ''' <summary>
    ''' ACTReplace with a separator replaces whole items only: a field in which the text appears
    ''' inside an item is left as it is and not counted.
    ''' </summary>
    <Fact>
    Public Sub ActReplace_Separator_ReplacesWholeItemsOnly()
        Using h As New TestHost()
            h.LogOn()
            Dim oContact As Act.Framework.Contacts.Contact = Contact(h, "Jonas Weber")
            oContact("TBL_CONTACT.USER2") = "Rot; Grün"
            oContact.Update()
            Assert.Equal("6 von 6 geprüft (0 ersetzt).", Replace(h, "TBL_CONTACT.USER2", "ot", "X", ";"))
            Assert.Equal("Rot; Grün", Contact(h, "Jonas Weber")("TBL_CONTACT.USER2"))
            Assert.Equal("6 von 6 geprüft (1 ersetzt).", Replace(h, "TBL_CONTACT.USER2", "grün", "Blau", ";"))
            Assert.Equal("Rot;Blau", Contact(h, "Jonas Weber")("TBL_CONTACT.USER2"))
        End Using
    End Sub

    ''' <summary>Without a field, or without a search text, nothing is replaced and the user is told.</summary>
    <Fact>
    Public Sub ActReplace_NoFieldOrEmptyText_Refused()
        Using h As New TestHost()
            h.LogOn()
            Replace(h, Nothing, "Berlin", "X")
            Assert.Equal(New String() {ActReplace.ResActReplace.fehlerFeld, "ActReplaceForm"}, Shown(h))
            Replace(h, "TBL_CONTACT.BUSINESS_CITY", "", "X")
            Assert.Equal(New String() {ActReplace.ResActReplace.fehlerSuchbegriff, "ActReplaceForm"}, Shown(h))
            Assert.Equal("Berlin", Contact(h, "Jonas Weber")("TBL_CONTACT.BUSINESS_CITY"))
        End Using
    End Sub

    ''' <summary>
    ''' Quick search without text, or with an item that names no field, is refused with its message
    ''' and leaves the current list as it was.
    ''' </summary>
    <Fact>
    Public Sub SchnellSuche_EmptyTextOrNoField_Refused()
        Using h As New TestHost()
            h.LogOn()
            Dim iCount As Integer = h.App.ApplicationState.CurrentContactList.Count
            Dim oItem As MenuItemSchnellSuche = CType(AddItem(h, MenuItemManager.enmMenuFunction.SchnellSuche), MenuItemSchnellSuche)
            oItem.FieldArray = New String() {"TBL_CONTACT.BUSINESS_CITY"}
            h.OnDialog = Function(f)
                             If TypeOf f Is SchnellSuche.SchnellSucheForm Then f.DialogResult = DialogResult.OK
                             Return True
                         End Function
            Click(h, "ms-ui://DalraRel/SybeVel/SchnellSuche/", oItem)
            Assert.Equal(New String() {"SchnellSucheForm", SchnellSuche.ResSchnellSuche.msgNoSearchText}, Shown(h))

            oItem.FieldArray = New String() {}
            Click(h, "ms-ui://DalraRel/SybeVel/SchnellSuche/", oItem)
            Assert.Equal(New String() {String.Format(SchnellSuche.ResSchnellSuche.msgNoFields, oItem.Name)}, Shown(h))
            Assert.Equal(iCount, h.App.ApplicationState.CurrentContactList.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The item's settings dialog, opened from the Settings window, shows the item's source; the
    ''' source edited there and the menu icon chosen in the icon selection are saved to the item,
    ''' and the next click runs the new source.
    ''' </summary>
    <Fact>
    Public Sub AutoData_SettingsDialogOpensAndSavesSourceAndIcon()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemAutoData = CType(AddItem(h, MenuItemManager.enmMenuFunction.AutoData), MenuItemAutoData)
            oItem.SourceCode = "' noch leer"
            Dim sOpened As String = Nothing
            Dim bCompiled As Boolean = True
            Dim sErrorRow As String = Nothing ' the editor's line at the error's row
            Dim sOutput As String = Nothing
            h.OnDialog = Function(f)
                             If TypeOf f Is Icons.FormIconSelection Then
                                 CType(f, Icons.FormIconSelection).ListViewIcons.Items("Communication_Phone").Selected = True
                                 f.DialogResult = DialogResult.OK
                                 Return True
                             End If
                             Dim dlg As ConfigMenuItemAutoData = TryCast(f, ConfigMenuItemAutoData)
                             If dlg Is Nothing Then Return True
                             If sOpened IsNot Nothing Then Return False
                             sOpened = dlg.Editor.GetCustomCode()
                             dlg.BeginInvoke(Sub()
                                                 ' A script typed with a mistake shows the error with its row;
                                                 ' mended, it runs and prints its result.
                                                 dlg.Editor.SetCustomCode("Return undeclaredName")
                                                 bCompiled = dlg.Editor.DoCmdCompileScript()
                                                 sErrorRow = dlg.Editor.SyntaxEditor.Text.Split({vbCrLf}, StringSplitOptions.None)(CInt(dlg.Editor.ListViewErrorList.Items(0).SubItems(3).Text) - 1)
                                                 dlg.Editor.SetCustomCode("Return ""user: "" & ACTApp.ActFramework.CurrentUser.Name")
                                                 dlg.Editor.DoCmdRunScript()
                                                 sOutput = dlg.Editor.TextBoxOutput.Text
                                                 dlg.TabControl1.SelectedIndex = 0
                                                 dlg.cmdSelectIcon.PerformClick()
                                                 dlg.TabControl1.SelectedIndex = 1
                                                 dlg.Editor.SetCustomCode("ACTApp.ApplicationState.CurrentContact(""TBL_CONTACT.USER3"") = ""neu""" & vbCrLf & "ACTApp.ApplicationState.CurrentContact.Update()")
                                                 dlg.DialogResult = DialogResult.OK
                                             End Sub)
                             Return False
                         End Function
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                GetType(ConfigForm).GetMethod("editItem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oConfig, New Object() {oItem})
            End Using
            Assert.Equal("' noch leer", sOpened.Trim())
            Assert.False(bCompiled)
            Assert.Equal("Return undeclaredName", sErrorRow)
            Assert.Equal("user: Clara Hummel", sOutput)
            Assert.Equal("Communication_Phone", oItem.IconName)

            h.App.UIContactManager.ShowContact(Contact(h, "Peter Schmidt"))
            Click(h, "ms-ui://DalraRel/SybeVel/AutoData/", oItem)
            Assert.Empty(Shown(h))
            Assert.Equal("neu", Contact(h, "Peter Schmidt")("TBL_CONTACT.USER3"))
        End Using
    End Sub

    ''' <summary>
    ''' The phrase mode and search mode chosen in the dialog: all words must each be found in one of
    ''' the fields; the search narrows the current lookup or adds to it instead of replacing it.
    ''' </summary>
    <Fact>
    Public Sub SchnellSuche_AllWords_NarrowsAndAddsToCurrentLookup()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemSchnellSuche = CType(AddItem(h, MenuItemManager.enmMenuFunction.SchnellSuche), MenuItemSchnellSuche)
            oItem.FieldArray = New String() {"TBL_CONTACT.FULLNAME", "TBL_CONTACT.BUSINESS_CITY"}
            Dim sText As String = Nothing
            Dim bAllWords As Boolean
            Dim eMode As LookupManager.ACTSuchModus
            h.OnDialog = Function(f)
                             Dim frm As SchnellSuche.SchnellSucheForm = TryCast(f, SchnellSuche.SchnellSucheForm)
                             If frm Is Nothing Then Return True
                             frm.cbSuche.Text = sText
                             frm.optPhraseModusAllWords.Checked = bAllWords
                             frm.optPhraseModusExactPhrase.Checked = Not bAllWords
                             frm.optSuchModusErsetzen.Checked = (eMode = LookupManager.ACTSuchModus.Ersetzen)
                             frm.optSuchModusEingrenzen.Checked = (eMode = LookupManager.ACTSuchModus.Eingrenzen)
                             frm.optSuchModusHinzufügen.Checked = (eMode = LookupManager.ACTSuchModus.Hinzufügen)
                             frm.DialogResult = DialogResult.OK
                             Return True
                         End Function
            For Each oStep As Tuple(Of String, Boolean, LookupManager.ACTSuchModus, String()) In {
                    Tuple.Create("Berlin Becker", True, LookupManager.ACTSuchModus.Ersetzen, New String() {"Anna Becker"}),
                    Tuple.Create("Berlin", False, LookupManager.ACTSuchModus.Ersetzen, New String() {"Anna Becker", "Jonas Weber"}),
                    Tuple.Create("Weber", False, LookupManager.ACTSuchModus.Eingrenzen, New String() {"Jonas Weber"}),
                    Tuple.Create("Wien", False, LookupManager.ACTSuchModus.Hinzufügen, New String() {"Jonas Weber", "Maria Huber"})}
                sText = oStep.Item1
                bAllWords = oStep.Item2
                eMode = oStep.Item3
                Click(h, "ms-ui://DalraRel/SybeVel/SchnellSuche/", oItem)
                Assert.Equal(oStep.Item4, Names(h.App.ApplicationState.CurrentContactList))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The default item TipTapCallContact, imported from the plug-in's XML when the menu items are
    ''' activated, compiles in the script wrapper and ends quietly for a contact without number.
    ''' </summary>
    <Fact>
    Public Sub AutoData_DefaultItemTipTapCallContactCompiles()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As MenuItemAutoData = CType(h.ActivateMenuItems().GetMenuItems("TipTapCallContact").Single(), MenuItemAutoData)
            Dim oContact As Act.Framework.Contacts.Contact = Contact(h, "Peter Schmidt")
            oContact("TBL_CONTACT.BUSINESS_NUMBER") = ""
            oContact.Update()
            h.App.UIContactManager.ShowContact(oContact)
            Click(h, "ms-ui://DalraRel/SybeVel/AutoData/", oItem)
            Assert.Empty(Shown(h))
        End Using
    End Sub

End Class
