' Stand-in for the CRM host's Word adapter (assembly Act.Office.Addin): the host's dialog that
' inserts template (merge) fields for contact fields into the active Word document.

Namespace Act.UI.Office.Plugins
    Public Class WordAdapter
        Private ReadOnly _word As Object

        Public Sub New(ByVal wordApplication As Object)
            _word = wordApplication
        End Sub

        ''' <summary>The contact fields of the running host, asked over its Office service on 127.0.0.1 (fails when no host runs).</summary>
        Private Shared Function ContactFields() As String()
            Dim uri = "tcp://127.0.0.1:" & New Act.Shared.Utilities.TcpPortNumber("InternetServicesLibraryTab").Number & "/LibraryTab.soap"
            Return DirectCast(Activator.GetObject(GetType(Act.UI.Remoting.Common.IOfficeAddin), uri), Act.UI.Remoting.Common.IOfficeAddin).GetContactFields()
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
