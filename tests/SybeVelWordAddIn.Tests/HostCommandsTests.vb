Imports Word = Microsoft.Office.Interop.Word

''' <summary>The host stand-in, logged on to a copy of its sample database, serving its Office service.</summary>
Public Class HostFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets its own temp folder, so its database copy and the Templates folder the
    ''' saves use stay apart from other runs. Dispose deletes the folder with everything in it.
    ''' </summary>
    Public ReadOnly Folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "p007-host-" & Guid.NewGuid().ToString("N"))).FullName
    ''' <summary>
    ''' There is one host for all tests in the class, shared through IClassFixture. Histories one
    ''' test adds stay there for the others.
    ''' </summary>
    Public ReadOnly Host As New Act.UI.ActApplication

    Public Sub New()
        Dim sDatabase As String = IO.Path.Combine(Folder, "ActDemo.xml")
        IO.File.Copy(Act.Framework.ActFramework.SampleDatabasePath, sDatabase)
        Host.LogOn(sDatabase, "Clara Hummel", "")
        Act.UI.Remoting.OfficeAddinService.Start()
    End Sub

    Public ReadOnly Property TemplateFolder As String
        Get
            Return IO.Path.Combine(Folder, "Templates")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The service is stopped before the folder with the database copy is deleted.
        Act.UI.Remoting.OfficeAddinService.Stop()
        IO.Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>The commands that work with the host over its Office service.</summary>
Public Class HostCommandsTests
    Implements IClassFixture(Of HostFixture)

    ''' <summary>
    ''' This contact ID is stored as the document's ACTTemplate variable, and the history test reads
    ''' that contact's histories by the same GUID.
    ''' </summary>
    Private Const AnnaBecker As String = "00000000-0000-0000-0000-000000000003"
    Private ReadOnly m_oHost As HostFixture

    Public Sub New(ByVal host As HostFixture)
        m_oHost = host
    End Sub

    ' The user waits until the add-in has typed the host's folder into the Save-As dialog, may type a
    ' name, then clicks Save.
    Private Function SaveInHostFolder(ByVal sName As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Dim oDialog As Word.SaveAsDialog = CType(f, Word.SaveAsDialog)
                   ' The handler does nothing and returns False until the dialog shows the host's
                   ' template folder, which the add-in types in.
                   If oDialog.CurrentFolder <> m_oHost.TemplateFolder Then Return False
                   ' With Nothing, the name the dialog proposes stays. Otherwise the name box is
                   ' set on the form's own thread through Invoke.
                   If sName IsNot Nothing Then f.Invoke(New MethodInvoker(Sub() f.Controls("Edit").Text = sName))
                   WordSession.PressAccept(f)
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub Save_NewHostTemplate_LandsInTheHostsTemplateFolder()
        Using s As New WordSession()
            Dim oDoc As Word.Document = s.App.Documents.Add()
            ' The ACTNewTemplate variable is set in both save tests; they differ only in the
            ' ribbon button and in whether a name is typed.
            oDoc.Variables.Add("ACTNewTemplate", "1")
            s.Click(s.Ribbon.ButtonActSave, SaveInHostFolder(Nothing))
            Assert.Empty(s.Messages)
            ' The default name with .docx in the host's folder shows that Save used the host's
            ' folder and the proposed name.
            Assert.Equal(IO.Path.Combine(m_oHost.TemplateFolder, "Document1.docx"), oDoc.FullName)
            Assert.True(IO.File.Exists(oDoc.FullName))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAs_NewHostTemplate_OpensTheHostsTemplateFolderForTheUsersName()
        Using s As New WordSession()
            Dim oDoc As Word.Document = s.App.Documents.Add()
            oDoc.Variables.Add("ACTNewTemplate", "1")
            s.Click(s.Ribbon.ButtonActSaveAs, SaveInHostFolder("Offer.dotx"))
            Assert.Empty(s.Messages)
            Assert.True(IO.File.Exists(IO.Path.Combine(m_oHost.TemplateFolder, "Offer.dotx")))
        End Using
    End Sub

    <Fact>
    Public Sub CreateHistory_AddsALetterHistoryToTheDocumentsContact()
        Using s As New WordSession()
            s.App.Documents.Add().Variables.Add("ACTTemplate", AnnaBecker)
            ' The count is taken before the click because the shared host keeps histories from
            ' earlier tests. The assert then expects exactly one more, for example 2 before and 3
            ' after.
            Dim iBefore As Integer = m_oHost.Host.ActFramework.Histories.GetHistories(New Guid(AnnaBecker)).Length
            s.Click(s.Ribbon.ButtonActCreateHistory)
            Assert.Empty(s.Messages)
            Dim oHistories = m_oHost.Host.ActFramework.Histories.GetHistories(New Guid(AnnaBecker))
            Assert.Equal(iBefore + 1, oHistories.Length)
            Assert.Contains(oHistories, Function(h) h.HistoryTypeID = 20 AndAlso h.Regarding = "Letter")
        End Using
    End Sub

    <Fact>
    Public Sub CreateHistory_ForAnUnknownContact_ShowsTheHostsRefusal()
        Using s As New WordSession()
            ' The value is no GUID and names no contact, so the host refuses. Its remoting error
            ' must reach the user as the add-in's single message.
            s.App.Documents.Add().Variables.Add("ACTTemplate", "no contact")
            s.Click(s.Ribbon.ButtonActCreateHistory)
            Assert.StartsWith("Error while executing the remoting method 'CreateContactHistory'.", s.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ShowFieldList_InsertsTheChosenHostFieldIntoTheDocument()
        Using s As New WordSession()
            Dim oDoc As Word.Document = s.App.Documents.Add()
            s.Click(s.Ribbon.ButtonShowFieldList,
                    Function(f)
                        ' The list and buttons are worked through Invoke on the dialog's own
                        ' thread. Insert puts the selected field into the document, and Close ends
                        ' the dialog.
                        f.Invoke(New MethodInvoker(
                            Sub()
                                Dim oList As ListBox = CType(f.Controls.Find("FieldList", True).Single(), ListBox)
                                oList.SelectedItem = "Company"
                                CType(f.Controls.Find("InsertButton", True).Single(), Button).PerformClick()
                                CType(f.Controls.Find("CloseButton", True).Single(), Button).PerformClick()
                            End Sub))
                        Return True
                    End Function)
            Assert.Empty(s.Messages)
            ' The document was empty, so the inserted field name in guillemets is its whole
            ' content.
            Assert.Equal("«Company»", oDoc.Content.Text)
        End Using
    End Sub

End Class
