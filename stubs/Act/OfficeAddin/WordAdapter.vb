' Stand-in for the CRM host's Word adapter (assembly Act.Office.Addin): the host's dialog that
' inserts template (merge) fields for contact fields into the active Word document.

Namespace Act.UI.Office.Plugins
    Public Class WordAdapter
        Private ReadOnly _word As Object

        Public Sub New(ByVal wordApplication As Object)
            _word = wordApplication
        End Sub

        ''' <summary>The contact fields: of the running host, else of the sample database.</summary>
        Private Shared Function ContactFields() As String()
            Dim app = Act.UI.ActApplication.Instance
            Dim fw = If(app IsNot Nothing AndAlso app.ActFramework.IsLoggedOn, app.ActFramework, Nothing)
            If fw Is Nothing Then
                Dim doc = Xml.Linq.XDocument.Load(Act.Framework.ActFramework.SampleDatabasePath)
                Return doc.Root.Elements("Region").First(Function(r) r.Attribute("name").Value = "Contact").Elements("Field").Select(Function(f) f.Attribute("display").Value).ToArray()
            End If
            Return fw.Contacts.GetContactFieldDescriptors().Select(Function(f) f.DisplayName).ToArray()
        End Function

        ''' <summary>Shows the "add template fields" dialog modally; Insert puts «Field» into the active document.</summary>
        Public Sub InvokeShowAddTemplateFieldsDialog()
            Using dlg As New System.Windows.Forms.Form With {.Name = "AddTemplateFieldsDialog", .Text = "Add Template Fields", .Size = New System.Drawing.Size(320, 420)}
                Dim list As New System.Windows.Forms.ListBox With {.Dock = System.Windows.Forms.DockStyle.Fill, .Name = "FieldList"}
                list.Items.AddRange(ContactFields())
                Dim buttons As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 36}
                Dim insert As New System.Windows.Forms.Button With {.Text = "Insert", .Name = "InsertButton"}
                Dim close As New System.Windows.Forms.Button With {.Text = "Close", .Name = "CloseButton", .DialogResult = System.Windows.Forms.DialogResult.Cancel}
                AddHandler insert.Click, Sub()
                                             If list.SelectedItem IsNot Nothing Then _word.ActiveDocument.Content.InsertAfter("«" & CStr(list.SelectedItem) & "»")
                                         End Sub
                buttons.Controls.AddRange({insert, close})
                dlg.Controls.Add(list)
                dlg.Controls.Add(buttons)
                dlg.CancelButton = close
                dlg.ShowDialog()
            End Using
        End Sub
    End Class
End Namespace
