Imports System.ComponentModel
Imports DalraRel.SybeVel6.Plugin

''' <summary>
''' The jobs of the AutoData3 layout control, run through the control's own code on the host
''' stand-in's contact detail view (behind the licence check, as the click runs them).
''' </summary>
Public Class AutoData3Tests

    <Fact>
    Public Sub RunAutoData_JoinsTwoFieldsIntoTargetOfEachContact()
        ' Both are disposed at the end of each test; the DialogCloser's Texts is where the tests
        ' look for messages that were shown.
        Using h As New TestHost, d As New DialogCloser
            ' Each "{!name}" placeholder stands for a field of the current record.
            h.Control.Source = "Return ""{!First Name} {!Last Name}"""
            h.Control.TargetFields = "User 1"
            ' Two contacts in turn, each shown before its run, so the placeholders take the values
            ' of the record on view.
            For i As Integer = 0 To 1
                h.Show(h.Contact(i))
                Dim sExpected As String = h.Value("First Name") & " " & h.Value("Last Name")
                Assert.Equal(sExpected, h.Run())
                Assert.Equal(sExpected, h.Value("User 1"))
            Next
            ' A good run records no message at all.
            Assert.Empty(d.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub InvokeAutoData_ClicksRegisteredControlWhichStopsAtRefusedLicence()
        Using h As New TestHost, d As New DialogCloser
            h.Control.Source = "Return ""x"""
            h.Control.TargetFields = "User 1"
            h.SetValue("User 1", "before")
            ' The plugin clicks the control registered under this name; the licence check refuses,
            ' so nothing is written and exactly one text mentions "Demoversion".
            h.Plugin.InvokeAutoData("adTest")
            Assert.Equal("before", h.Value("User 1"))
            Assert.Contains("Demoversion", d.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub SourceEditor_TestRunsScriptOnCurrentRecordWithoutWriting()
        Using h As New TestHost, d As New DialogCloser
            ' The editor is set to the contact region, matching the record the TestHost shows.
            Dim f As New SourceSelectionForm With {.oActRegion = ActGlobal.ActRegion.Contact}
            f.Show()
            h.SetValue("User 2", "old")
            ' A test run executes the script on the current record, but setFieldValue only reports
            ' the value: User 2 keeps "old" and the single text contains "new".
            Dim sResult As String = f.calcSource("AutoData.setFieldValue(""User 2"", ""new"")" & vbCrLf & "Return ""{!First Name}""", f.lFormularMode)
            Assert.Equal(h.Value("First Name"), sResult)
            Assert.Equal("old", h.Value("User 2"))
            Assert.Contains("new", d.Texts.Single())
            f.DialogResult = DialogResult.OK
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SourceEditor_TestRunTakesFieldValueAsTextAndReportsUnclosedPlaceholder()
        Using h As New TestHost, d As New DialogCloser
            Dim f As New SourceSelectionForm With {.oActRegion = ActGlobal.ActRegion.Contact}
            f.Show()
            h.SetValue("User 3", "say ""hi"" to {!First Name}")
            ' The field value goes in as text: its quotes survive and its "{!First Name}" is not
            ' filled in.
            Assert.Equal("<say ""hi"" to {!First Name}>", f.calcSource("Return ""<{!User 3}>""", f.lFormularMode))
            h.SetValue("User 3", ChrW(&HFF02) & "hi" & ChrW(&H201C))
            ' Full-width and typographic quotes also come back unchanged, with no message.
            Assert.Equal("<" & ChrW(&HFF02) & "hi" & ChrW(&H201C) & ">", f.calcSource("Return ""<{!User 3}>""", f.lFormularMode))
            Assert.Empty(d.Texts)
            f.txtCode.Text = "Return ""{!First Name"""
            ' The Test button on an unclosed placeholder reports it in exactly one text.
            f.cmdTesten.PerformClick()
            Assert.Single(d.Texts)
            f.DialogResult = DialogResult.OK
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LayoutDesigner_EditSourceVerbWritesEditorTextIntoSource()
        ' This closer's action answers only the source editor: it types code with a trailing line
        ' break and confirms.
        Using h As New TestHost, d As New DialogCloser(Sub(f)
                                                           Dim sf = TryCast(f, SourceSelectionForm)
                                                           If sf Is Nothing Then Return
                                                           sf.txtCode.Text = "Return ""x""" & vbCrLf
                                                           sf.DialogResult = DialogResult.OK
                                                       End Sub)
            Dim df As New Act.UI.Designer.Layout.DesignerForm("contact")
            df.Show()
            Dim c As System.Windows.Forms.Control = df.AddControl(GetType(AutoData3))
            ' Lets pending window messages run before the designer is asked for the control.
            Application.DoEvents()
            Dim verbs = df.DesignerHost.GetDesigner(c).Verbs
            ' The verb is found by its displayed text.
            verbs.Cast(Of System.ComponentModel.Design.DesignerVerb)().Single(Function(v) v.Text = "Quelle bearbeiten ...").Invoke()
            ' The trailing line break typed in the editor is gone from Source.
            Assert.Equal("Return ""x""", DirectCast(c, AutoData3).Source)
            df.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Output_ToPhoneFieldRepairsRawNumberAndShowsMessage()
        Using h As New TestHost, d As New DialogCloser
            Dim oPhone = h.App.ActFramework.PhoneManager.GetPhoneNumberFieldDescriptor("Phone")
            ' The phone field starts at "1", so a changed raw number proves the write.
            oPhone.SetValue(h.App.ApplicationState.CurrentContact, New Act.Framework.Phones.PhoneNumber With {.FormattedNumber = "1", .RawNumber = "1"})
            h.Control.MsgText = "Neu: {0}"
            ' The raw number keeps only the digits of "+49 (30) 12345", giving "493012345"; the
            ' {0} in MsgText receives the output as written.
            h.Control.displayOutput("+49 (30) 12345", ActGlobal.ActRegion.Contact, "Phone", True, False, True)
            Assert.Equal("493012345", oPhone.GetValue(h.App.ApplicationState.CurrentContact).RawNumber)
            Assert.Contains("Neu: +49 (30) 12345", d.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub Output_MissingTargetFieldBeforePhoneField_PhoneStillGetsRawNumberAndNoError()
        Using h As New TestHost, d As New DialogCloser
            Dim oPhone = h.App.ActFramework.PhoneManager.GetPhoneNumberFieldDescriptor("Phone")
            oPhone.SetValue(h.App.ApplicationState.CurrentContact, New Act.Framework.Phones.PhoneNumber With {.FormattedNumber = "1", .RawNumber = "1"})
            ' Targets are separated by ";"; a missing first target neither stops the write to
            ' Phone nor sets hasAnError.
            h.Control.displayOutput("+49 (30) 12345", ActGlobal.ActRegion.Contact, "No Such Field;Phone", True, False, False)
            Assert.Equal("493012345", oPhone.GetValue(h.App.ApplicationState.CurrentContact).RawNumber)
            Assert.False(h.Control.m_oAutoData.hasAnError)
        End Using
    End Sub

    <Fact>
    Public Sub Output_FailedSaveOfRecordIsReported()
        Using h As New TestHost, d As New DialogCloser
            ' A folder where the database writes its file first makes the save fail.
            Dim sBlocker As String = h.App.ActFramework.DatabaseFile & ".tmp"
            IO.Directory.CreateDirectory(sBlocker)
            h.Control.displayOutput("new", ActGlobal.ActRegion.Contact, "User 2", True, False, False)
            ' The folder goes before the assertions, so a failing one can't leave it behind.
            IO.Directory.Delete(sBlocker)
            Assert.True(h.Control.m_oAutoData.hasAnError)
            ' The first text quotes both the value and the field name.
            Assert.Contains("""new"" kann nicht in das Feld ""User 2""", d.Texts.First())
        End Using
    End Sub

    <Fact>
    Public Sub ScriptWithCompileError_StopsWithoutWriting()
        Using h As New TestHost, d As New DialogCloser
            h.Control.Source = "Return undefinedName("
            h.Control.TargetFields = "User 1"
            h.SetValue("User 1", "before")
            ' A compile error makes Run give Nothing before anything is written.
            Assert.Null(h.Run())
            Assert.Equal("before", h.Value("User 1"))
            Assert.Contains("Fehler beim Auswerten des Quellcodes", d.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub MissingPlaceholderField_StopsBeforeCompiling()
        Using h As New TestHost, d As New DialogCloser
            h.Control.Source = "Return ""{!No Such Field}"""
            h.Control.TargetFields = "User 1"
            h.SetValue("User 1", "before")
            ' The missing field is found while placeholders are replaced, before compiling; the
            ' last text names that step and the field.
            Assert.Null(h.Run())
            Assert.Equal("before", h.Value("User 1"))
            Assert.Contains("Fehler beim Ersetzen der Feldplatzhalter", d.Texts.Last())
            Assert.Contains("No Such Field", d.Texts.Last())
        End Using
    End Sub

    <Fact>
    Public Sub UnclosedPlaceholder_StopsWithoutWriting()
        ' No DialogCloser here; the run must still stop with Nothing and leave the field as it
        ' was.
        Using h As New TestHost
            h.Control.Source = "Return ""{!First Name"""
            h.Control.TargetFields = "User 1"
            h.SetValue("User 1", "before")
            Assert.Null(h.Run())
            Assert.Equal("before", h.Value("User 1"))
        End Using
    End Sub

    <Fact>
    Public Sub MissingTargetField_IsSkippedAndOthersWritten()
        Using h As New TestHost, d As New DialogCloser
            h.Control.Source = "Return ""x"""
            ' The missing first target is skipped; the result still goes to User 2 and the last
            ' text names the missing field.
            h.Control.TargetFields = "No Such Field;User 2"
            Assert.Equal("x", h.Run())
            Assert.Equal("x", h.Value("User 2"))
            Assert.Contains("No Such Field", d.Texts.Last())
        End Using
    End Sub

    <Fact>
    Public Sub PlaceholderQuotes_AreKeptAsTextInsideTheScript()
        Using h As New TestHost, d As New DialogCloser
            h.SetValue("User 3", "say ""hi""")
            h.Control.Source = "Return ""<{!User 3}>"""
            ' Though the placeholder sits inside a VB string literal, the value's double quotes
            ' come out as text and don't end the literal.
            Assert.Equal("<say ""hi"">", h.Control.calcSource(h.Control.Source, ActGlobal.ActRegion.Contact))
            ' Typographic and full-width quotes (which VB also reads as quotes) stay as they are.
            Dim sQuoted As String = ChrW(&H201E) & "Nord" & ChrW(&H201C) & " " & ChrW(&H201D) & "Süd" & ChrW(&H201D) & " " & ChrW(&HFF02) & "West" & ChrW(&HFF02)
            h.SetValue("User 3", sQuoted)
            Assert.Equal("<" & sQuoted & ">", h.Control.calcSource(h.Control.Source, ActGlobal.ActRegion.Contact))
            ' None of these values leads to a message.
            Assert.Empty(d.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub PlaceholderInFieldValue_IsKeptAsText()
        Using h As New TestHost
            h.SetValue("User 3", "to {!First Name}")
            h.Control.Source = "Return ""<{!User 3}>"""
            ' The inserted value is not scanned for placeholders again.
            Assert.Equal("<to {!First Name}>", h.Control.calcSource(h.Control.Source, ActGlobal.ActRegion.Contact))
        End Using
    End Sub

    <Fact>
    Public Sub ScriptApi_GetAndSetFieldValue()
        Using h As New TestHost
            ' Inside the script AutoData reads and writes fields by name; calcSource on the
            ' control does write, unlike the source editor's test run.
            h.Control.Source = "AutoData.setFieldValue(""User 2"", AutoData.getFieldValue(""City"") & ""!"")" & vbCrLf & "Return ""ok"""
            Assert.Equal("ok", h.Control.calcSource(h.Control.Source, ActGlobal.ActRegion.Contact))
            Assert.Equal(h.Value("City") & "!", h.Value("User 2"))
        End Using
    End Sub

    <Fact>
    Public Sub SetFieldValue_WithoutOverwriteAlways_AsksBeforeReplacing()
        ' Press("No") answers the overwrite question with No.
        Using h As New TestHost, d As New DialogCloser(DialogCloser.Press("No"))
            h.Control.OverwriteAlways = False
            h.SetValue("User 2", "old")
            h.Control.m_oAutoData.setFieldValue("User 2", "new")
            ' A filled field is asked about first, and No keeps "old".
            Assert.Equal("old", h.Value("User 2"))
            h.SetValue("User 2", "")
            h.Control.m_oAutoData.setFieldValue("User 2", "new")
            ' An empty field is written without asking, so only one question was shown in all.
            Assert.Equal("new", h.Value("User 2"))
            Assert.Single(d.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub UsePicklist_SingleEntryOfKeyIsTakenWithoutForm()
        Using h As New TestHost
            ' Entries are "key=value", and only those whose key matches the search key take part.
            h.AddPicklist("Branches", "DE=Berlin", "AT=Wien")
            ' With one "DE" entry its value comes back directly; no DialogCloser is set up here
            ' for a form.
            Assert.Equal("Berlin", h.Control.m_oAutoData.usePicklist("Branches", "DE", "", "", False, False))
        End Using
    End Sub

    <Fact>
    Public Sub Click_WithPicklist_PreselectsFirstTargetFieldAndWritesChoiceIntoEach()
        Using h As New TestHost
            h.AddPicklist("Branches", "DE=Berlin", "DE=Hamburg", "AT=Wien")
            h.Control.Source = "Return ""DE"""
            h.Control.Picklist = "Branches"
            h.Control.TargetFields = "User 1;User 2"
            h.Control.Expandable = False
            ' User 1 is the first target, and its "Hamburg" is what the form preselects.
            h.SetValue("User 1", "Hamburg")
            Dim asShown As New List(Of String)
            Dim sPreselected As String = Nothing
            Using d As New DialogCloser(Sub(f)
                                            Dim lv = DirectCast(f, AutoData3Form).lvListe
                                            ' Only the values of the "DE" entries appear, without
                                            ' their key.
                                            asShown.AddRange(lv.Items.Cast(Of ListViewItem).Select(Function(x) x.Text))
                                            sPreselected = lv.SelectedItems(0).Text
                                            ' Hamburg, the preselected item, is deselected and
                                            ' Berlin chosen instead.
                                            lv.Items(1).Selected = False
                                            lv.Items(0).Selected = True
                                            f.DialogResult = DialogResult.OK
                                        End Sub)
                Assert.Equal("Berlin", h.Run())
                ' No more than one text is recorded.
                Assert.Empty(d.Texts.Skip(1))
            End Using
            Assert.Equal({"Berlin", "Hamburg"}, asShown.ToArray())
            Assert.Equal("Hamburg", sPreselected)
            ' The choice goes into every target field, replacing "Hamburg".
            Assert.Equal("Berlin", h.Value("User 1"))
            Assert.Equal("Berlin", h.Value("User 2"))
        End Using
    End Sub

    <Fact>
    Public Sub UsePicklist_MissingPicklistIsAnError()
        Using h As New TestHost, d As New DialogCloser
            ' A missing picklist gives "" and sets hasAnError, with one text naming the list.
            Assert.Equal("", h.Control.m_oAutoData.usePicklist("No Such List", "DE", "", "", False, False))
            Assert.True(h.Control.m_oAutoData.hasAnError)
            Assert.Contains("No Such List", d.Texts.Single())
        End Using
    End Sub

    <Fact>
    Public Sub SelectString_SingleEntryIsReturnedAndCancelIsReported()
        Using h As New TestHost
            ' A single entry comes back without a form.
            Assert.Equal("A", h.Control.m_oAutoData.selectString("A", ""))
            Using d As New DialogCloser(Sub(f) f.DialogResult = DialogResult.Cancel)
                ' Two entries open the form; Cancel gives "" and sets Canceled.
                Assert.Equal("", h.Control.m_oAutoData.selectString("A;B", ""))
            End Using
            Assert.True(h.Control.m_oAutoData.Canceled)
        End Using
    End Sub

    <Fact>
    Public Sub AutoData3Form_AddsAndRemovesKeyedEntriesAndRejectsTooLong()
        Using h As New TestHost, d As New DialogCloser
            h.AddPicklist("Branches", "DE=Berlin", "DE=Hamburg")
            ' The form works on the picklist and key directly, without usePicklist.
            Dim f As New AutoData3Form With {.m_ACTApp = h.App, .m_res = New clRes("locStrings"), .sSuchWort = "DE", .sPickList = "Branches"}
            ' Added entries get the key: "Köln" is stored as "DE=Köln" at the end.
            f.addTolist("Köln")
            ' A 62-character value is refused, giving the single recorded text.
            f.addTolist(New String("x"c, 62))
            ' Removal matches "berlin" to "DE=Berlin" despite the different case.
            f.removeFromList(f.lvListe.Items.Add("berlin"))
            Dim items = h.App.ActFramework.PickLists.GetPickList("Branches").Items.Select(Function(i) i.Value.ToString()).ToArray()
            Assert.Equal({"DE=Hamburg", "DE=Köln"}, items)
            Assert.Single(d.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub UsePicklist_ExpandableFormShowsEditFieldAndButtonsWhichAddAndDelete()
        Using h As New TestHost
            h.AddPicklist("Branches", "DE=Berlin")
            Dim Entries = Function() h.App.ActFramework.PickLists.GetPickList("Branches").Items.Select(Function(i) i.Value.ToString()).ToArray()
            Dim asHidden As New List(Of String)
            Dim asAdded As String() = Nothing
            Using d As New DialogCloser(Sub(f)
                                            Dim frm = DirectCast(f, AutoData3Form)
                                            ' Bounds are converted to the form's client
                                            ' coordinates so the panel and each control can be
                                            ' compared.
                                            Dim rPanel As Drawing.Rectangle = frm.RectangleToClient(frm.PanelEdit.RectangleToScreen(frm.PanelEdit.ClientRectangle))
                                            For Each c As System.Windows.Forms.Control In {frm.txtEdit, frm.cmdEditDel, frm.cmdEditEdit, frm.cmdEditAdd}
                                                ' A control counts as hidden if it leaves the panel
                                                ' or overlaps another visible control of the panel.
                                                If Not rPanel.Contains(frm.RectangleToClient(c.RectangleToScreen(c.ClientRectangle))) OrElse
                                                   frm.PanelEdit.Controls.Cast(Of System.Windows.Forms.Control).Any(Function(o) o IsNot c AndAlso o.Visible AndAlso o.Bounds.IntersectsWith(c.Bounds)) Then asHidden.Add(c.Name)
                                            Next
                                            ' Add, typed text and OK put "DE=Köln" into the
                                            ' picklist while the form is still open.
                                            frm.cmdEditAdd.PerformClick()
                                            frm.txtEdit.Text = "Köln"
                                            frm.cmdEditOK.PerformClick()
                                            asAdded = Entries()
                                            ' The nested closer answers the delete confirmation
                                            ' with Yes.
                                            Using New DialogCloser(DialogCloser.Press("Yes"))
                                                frm.cmdEditDel.PerformClick()
                                            End Using
                                            f.DialogResult = DialogResult.Cancel
                                        End Sub)
                ' The fifth argument True asks for the expandable form with its edit panel.
                h.Control.m_oAutoData.usePicklist("Branches", "DE", "", "", True, False)
            End Using
            Assert.Empty(asHidden)
            Assert.Equal({"DE=Berlin", "DE=Köln"}, asAdded)
            ' The delete removed Köln again, leaving only Berlin.
            Assert.Equal({"DE=Berlin"}, Entries())
        End Using
    End Sub

    <Fact>
    Public Sub LayoutDesigner_SaveAndLoadAutoDataVerbsCarryTheProperties()
        Dim sFile As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Using h As New TestHost, d As New DialogCloser(Sub(f)
                                                           ' The file name goes into the plain combo box whose
                                                           ' text is no filter pattern with "*."; derived combo
                                                           ' types are passed over.
                                                           f.Controls.OfType(Of ComboBox)().First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso Not x.Text.Contains("*.")).Text = sFile
                                                           ' Save and load dialogs differ in their button, so
                                                           ' whichever one exists is pressed.
                                                           Dim b = If(DialogCloser.FindButton(f, "Save"), DialogCloser.FindButton(f, "Open"))
                                                           b.PerformClick()
                                                       End Sub)
            Dim df As New Act.UI.Designer.Layout.DesignerForm("contact")
            Dim c1 = DirectCast(df.AddControl(GetType(AutoData3)), AutoData3)
            c1.Source = "Return 1"
            c1.TargetFields = "User 1"
            Dim c2 = DirectCast(df.AddControl(GetType(AutoData3)), AutoData3)
            Dim Verb = Function(c As AutoData3, sText As String) df.DesignerHost.GetDesigner(c).Verbs.Cast(Of System.ComponentModel.Design.DesignerVerb)().Single(Function(v) v.Text = sText)
            ' Saving c1 and loading into c2 carries Source and TargetFields through the file.
            Verb(c1, "AutoData speichern ...").Invoke()
            Verb(c2, "AutoData laden ...").Invoke()
            Assert.Equal("Return 1", c2.Source)
            Assert.Equal("User 1", c2.TargetFields)
            ' One recorded text for each of the two file dialogs.
            Assert.Equal(2, d.Texts.Count)
        End Using
        ' Deleted after the Using, once both dialogs are closed.
        IO.File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub LayoutDesigner_SavedAutoDataIsOnDetailViewAfterNewLogonAndRegistered()
        Using h As New TestHost, d As New DialogCloser
            Dim df As New Act.UI.Designer.Layout.DesignerForm("contact")
            Dim c = DirectCast(df.AddControl(GetType(AutoData3)), AutoData3)
            c.TargetFields = "User 1;User 2"
            ' Values that must survive the layout save.
            c.PositionMode = 3
            ' The first item of the first menu saves the layout.
            df.Menu.MenuItems(0).MenuItems(0).PerformClick() ' Layout > Save
            df.Close()
            Dim sDatabase As String = h.App.ActFramework.DatabaseFile
            h.App.LogOff()
            ' Logging on again loads the saved layout on the contact detail view.
            h.App.LogOn(sDatabase, "Clara Hummel", "")
            Try
                ' The placed control is found by the name the designer gave it.
                Dim oPlaced = DirectCast(h.App.CurrentView, System.Windows.Forms.Control).Controls.Find(c.Name, True).OfType(Of AutoData3)().Single()
                Assert.Equal("User 1;User 2", oPlaced.TargetFields)
                Assert.Equal(3, oPlaced.PositionMode)
                ' Invoking by the same name reaches the licence check, which shows the control was
                ' registered at logon.
                h.Plugin.InvokeAutoData(c.Name)
                Assert.Contains("Demoversion", d.Texts.Single())
            Finally
                ' The saved layout file sits next to the database and is removed even when an
                ' assertion fails.
                IO.File.Delete(IO.Path.ChangeExtension(sDatabase, ".contact.cly"))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PropertyEditors_EditSourceTargetFieldsAndPositionMode()
        ' The action fills in whichever form an editor opens and confirms each with OK.
        Using h As New TestHost, d As New DialogCloser(Sub(f)
                                                           If TypeOf f Is RegionSelectionForm Then DirectCast(f, RegionSelectionForm).optContact.Checked = True
                                                           If TypeOf f Is SourceSelectionForm Then DirectCast(f, SourceSelectionForm).txtCode.Text = "Return 1" & vbCrLf
                                                           If TypeOf f Is TargetFieldSelectionForm Then DirectCast(f, TargetFieldSelectionForm).ListSelected.Items.Add("User 1")
                                                           If TypeOf f Is PositionModeForm Then DirectCast(f, PositionModeForm).opt7.Checked = True
                                                           f.DialogResult = DialogResult.OK
                                                       End Sub)
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(h.Control)
            Dim oSource = DirectCast(props("Source").GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
            ' The source editor returns the typed code without its trailing line break.
            Assert.Equal("Return 1", oSource.EditValue(Nothing, New EditorService, "old"))
            Dim oTargets = DirectCast(props("TargetFields").GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
            ' The chosen field is appended to the existing "User 2", joined with ";".
            Assert.Equal("User 2;User 1", oTargets.EditValue(Nothing, New EditorService, "User 2"))
            Dim oPosition = DirectCast(props("PositionMode").GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
            ' With opt7 checked the editor returns 7 in place of the 1.
            Assert.Equal(Of Object)(7, oPosition.EditValue(Nothing, New EditorService, 1)) ' an Integer, as the property grid sets it
            ' Five recorded texts across the three editors, the region form among them.
            Assert.Equal(5, d.Texts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PositionModeEditor_OkWithNoButtonCheckedKeepsValue()
        ' No TestHost here; the editor works on a bare control.
        Using c As New AutoData3, d As New DialogCloser(Sub(f) f.DialogResult = DialogResult.OK)
            Dim oPosition = DirectCast(TypeDescriptor.GetProperties(c)("PositionMode").GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
            ' OK with no option checked returns the old 9.
            Assert.Equal(Of Object)(9, oPosition.EditValue(Nothing, New EditorService, 9))
        End Using
    End Sub

    <Fact>
    Public Sub Properties_AreLocalizedAndContainerPropertiesHidden()
        Using c As New AutoData3
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(c)
            ' Display name and category come in German.
            Assert.Equal("Quelle", props("Source").DisplayName)
            Assert.Equal("AutoData - Eingabe", props("Source").Category)
            ' Anchor is not offered at all.
            Assert.Null(props("Anchor"))
        End Using
    End Sub
End Class
