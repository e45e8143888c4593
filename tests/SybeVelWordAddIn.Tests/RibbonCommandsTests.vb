Imports Word = Microsoft.Office.Interop.Word

''' <summary>The ribbon's commands, clicked in the stand-in Word as a user clicks them.</summary>
Public Class RibbonCommandsTests

    <Fact>
    Public Sub Print_PrintsTheActiveDocument()
        Using s As New WordSession()
            ' The printer folder sends printing into the session's temp folder. The first new
            ' document is named Document1 (as the info test also shows), so the print lands as
            ' Document1.txt and holds exactly the document's text.
            s.App.PrinterFolder = s.Folder
            s.App.Documents.Add().Content.Text = "Dear Sir"
            s.Click(s.Ribbon.ButtonActPrint)
            Assert.Equal("Dear Sir", IO.File.ReadAllText(IO.Path.Combine(s.Folder, "Document1.txt")))
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Save_WithoutTheHostsAddIn_SavesByWordsOwnSaveCommand()
        ' With hostAddIn:=False the host's add-in is not loaded, so Save falls back to Word's own
        ' save command. SaveAs2 gives the document a path first, so the command has a file to
        ' write to, and the change then makes the document unsaved again.
        Using s As New WordSession(hostAddIn:=False)
            Dim sFile As String = IO.Path.Combine(s.Folder, "Letter.docx")
            Dim oDoc As Word.Document = s.App.Documents.Add()
            oDoc.SaveAs2(sFile)
            oDoc.Content.Text = "changed"
            s.Click(s.Ribbon.ButtonActSave)
            Assert.True(oDoc.Saved)
            Assert.Contains("changed", IO.File.ReadAllText(sFile))
            Assert.Empty(s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAs_WithoutTheHostsAddIn_OpensWordsSaveAsDialog()
        Using s As New WordSession(hostAddIn:=False)
            Dim oDoc As Word.Document = s.App.Documents.Add()
            Dim oDialog As Word.SaveAsDialog = Nothing
            ' The reaction runs on WordSession's user thread, so the folder is set through Invoke
            ' on the dialog's own thread. It then presses accept and returns True, so Click counts
            ' the dialog as handled and does not record it as left open.
            s.Click(s.Ribbon.ButtonActSaveAs,
                    Function(f)
                        oDialog = TryCast(f, Word.SaveAsDialog)
                        f.Invoke(New MethodInvoker(Sub() CType(f, Word.SaveAsDialog).CurrentFolder = s.Folder))
                        WordSession.PressAccept(f)
                        Return True
                    End Function)
            Assert.Equal("Speichern unter", oDialog.Text)
            ' The name box is left untouched, so the file takes the document's default name,
            ' Document1, with the .docx extension.
            Assert.True(IO.File.Exists(IO.Path.Combine(s.Folder, "Document1.docx")))
        End Using
    End Sub

    <Fact>
    Public Sub Info_ShowsProductAddInsAndTheDocumentsVariables()
        Using s As New WordSession()
            s.App.Documents.Add().Variables.Add("ACTTemplate", "42")
            s.Click(s.Ribbon.ButtonInfo)
            ' Single() fails the test unless exactly one message box was shown, and that one box
            ' carries all of the info text checked below.
            Dim sInfo As String = s.Messages.Single()
            Assert.Contains("SybeVel Word Add-In Version 1.0.0.0", sInfo)
            Assert.Contains("Copyright © SybeVel 2026 by SybeVel", sInfo)
            Assert.Contains("COM-AddIns: 1", sInfo)
            Assert.Contains(WordExample.WordExample.HostAddInProgId, sInfo)
            Assert.Contains("ActiveDocument.FullName: Document1", sInfo)
            Assert.Contains("ACTTemplate: 42", sInfo)
        End Using
    End Sub

    <Fact>
    Public Sub Commands_WithoutAnActiveDocument_ShowTheMistake()
        Using s As New WordSession()
            s.Click(s.Ribbon.ButtonActSave)
            s.Click(s.Ribbon.ButtonShowFieldList)
            s.Click(s.Ribbon.ButtonActCreateHistory)
            ' Messages are collected in click order. Save and the field list report the missing
            ' document, while CreateHistory stops earlier with a different message because it
            ' fails while getting the document ID.
            Assert.Equal({"There is no active document.", "There is no active document.", "Error while getting the document ID."}, s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub CreateHistory_WithoutDocumentId_ShowsTheMistake()
        Using s As New WordSession()
            s.App.Documents.Add()
            ' The new document has no variables at all, so CreateHistory finds no document ID and
            ' shows exactly one message.
            s.Click(s.Ribbon.ButtonActCreateHistory)
            Assert.Equal({"The document has no ACT document ID."}, s.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Save_NewHostTemplate_WithoutHostRunning_ShowsTheMistakeAndDoesNotSave()
        ' The host's service runs only while HostCommandsTests run.
        Using s As New WordSession()
            Dim oDoc As Word.Document = s.App.Documents.Add()
            ' The ACTNewTemplate variable sends Save to the host's remoting service for a save
            ' directory. That call fails here, and the empty Path shows the document was never
            ' written to disk.
            oDoc.Variables.Add("ACTNewTemplate", "1")
            s.Click(s.Ribbon.ButtonActSave)
            Assert.StartsWith("Error while executing the remoting method 'GetSaveDirectory'.", s.Messages.Single())
            Assert.Equal(String.Empty, oDoc.Path)
        End Using
    End Sub

    ''' <summary>
    ''' Tags a new document as an existing host template, saves it once as Offer.dotx in the session
    ''' folder, then changes its text so it is unsaved. Callers check that the change reaches the
    ''' file.
    ''' </summary>
    Private Shared Function ExistingHostTemplate(ByVal s As WordSession) As Word.Document
        Dim oDoc As Word.Document = s.App.Documents.Add()
        oDoc.Variables.Add("ACTTemplate", "1")
        oDoc.SaveAs2(IO.Path.Combine(s.Folder, "Offer.dotx"))
        oDoc.Content.Text = "changed"
        Return oDoc
    End Function

    <Fact>
    Public Sub Save_ExistingHostTemplate_TheAddInSavesItThroughTheHostsSaveAsDialog()
        Using s As New WordSession()
            Dim oDoc As Word.Document = ExistingHostTemplate(s)
            ' The user leaves the dialog to the add-in.
            s.Click(s.Ribbon.ButtonActSave, Function(f) False)
            Assert.Empty(s.Messages)
            Assert.True(oDoc.Saved)
            Assert.Contains("changed", IO.File.ReadAllText(oDoc.FullName))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAs_ExistingHostTemplate_TypesFolderAndNameAndLeavesTheSaveToTheUser()
        Using s As New WordSession()
            Dim oDoc As Word.Document = ExistingHostTemplate(s)
            ' iStep follows the add-in's typing in the name box. It stays 0 until a path separator
            ' appears (the folder was typed), becomes 1 there, and becomes 2 once the box is empty
            ' (the name was cleared). For example, "C:\t\p007-x" gives 1, "" gives 2, "Off" still
            ' returns False, and "Offer.dotx" presses accept.
            Dim iStep As Integer = 0
            ' The user watches the add-in type the folder, clear the name box and type the name, then saves.
            s.Click(s.Ribbon.ButtonActSaveAs,
                    Function(f)
                        Dim sText As String = f.Controls("Edit").Text
                        If iStep = 0 AndAlso sText.Contains(IO.Path.DirectorySeparatorChar) Then iStep = 1
                        If iStep = 1 AndAlso sText = String.Empty Then iStep = 2
                        ' Every earlier poll returns False, so the reaction sees the same dialog
                        ' again on Click's next 50 ms pass.
                        If iStep <> 2 OrElse sText <> "Offer.dotx" Then Return False
                        WordSession.PressAccept(f)
                        Return True
                    End Function)
            Assert.Empty(s.Messages)
            Assert.True(oDoc.Saved)
            Assert.Contains("changed", IO.File.ReadAllText(IO.Path.Combine(s.Folder, "Offer.dotx")))
        End Using
    End Sub

End Class
