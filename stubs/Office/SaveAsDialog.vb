' Stand-in for Word's Save-As dialog: a folder, a file name box (named "Edit" after the Win32 class
' of Windows' file name box), Save and Cancel. Enter on a folder's path opens that folder and keeps
' the dialog up; Enter on a file name saves there.
Namespace Microsoft.Office.Interop.Word

    Public Class SaveAsDialog
        Inherits Form

        Private ReadOnly m_sDefaultName As String
        Private ReadOnly m_oFolder As New Label With {.Name = "Folder", .AutoSize = True, .Location = New Point(8, 8)}
        Private ReadOnly m_oEdit As New TextBox With {.Name = "Edit", .Location = New Point(8, 32), .Width = 400}
        Private ReadOnly m_oSave As New Button With {.Name = "Save", .Text = "Save", .Location = New Point(248, 64)}
        Private ReadOnly m_oCancel As New Button With {.Name = "Cancel", .Text = "Cancel", .Location = New Point(332, 64), .DialogResult = DialogResult.Cancel}

        Public Sub New(ByVal app As Application, ByVal doc As Document)
            Text = app.SaveAsDialogCaption
            FormBorderStyle = FormBorderStyle.FixedDialog
            ClientSize = New Size(420, 100)
            Controls.AddRange(New Control() {m_oFolder, m_oEdit, m_oSave, m_oCancel})
            AcceptButton = m_oSave
            CancelButton = m_oCancel
            m_sDefaultName = IO.Path.GetFileNameWithoutExtension(doc.Name) & If(doc.Path = String.Empty, ".docx", IO.Path.GetExtension(doc.Name))
            CurrentFolder = If(doc.Path <> String.Empty, doc.Path, Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
            m_oEdit.Text = m_sDefaultName
            AddHandler m_oSave.Click, AddressOf OnSave
        End Sub

        Public Property CurrentFolder As String
            Get
                Return m_oFolder.Text
            End Get
            Set(ByVal value As String)
                m_oFolder.Text = value
            End Set
        End Property

        ''' <summary>The chosen file, once the dialog closed with OK.</summary>
        Public Property FileName As String

        Private Sub OnSave(ByVal sender As Object, ByVal e As EventArgs)
            Dim sName As String = m_oEdit.Text.Trim()
            If sName = String.Empty Then Return
            Dim sPath As String = IO.Path.Combine(CurrentFolder, sName)
            If IO.Directory.Exists(sPath) Then
                CurrentFolder = IO.Path.GetFullPath(sPath)
                m_oEdit.Text = m_sDefaultName
                Return
            End If
            If IO.Path.GetExtension(sPath) = String.Empty Then sPath &= ".docx"
            If Not IO.Directory.Exists(IO.Path.GetDirectoryName(sPath)) Then
                MsgBox(String.Format("The folder '{0}' does not exist.", IO.Path.GetDirectoryName(sPath)), MsgBoxStyle.Exclamation, Text)
                Return
            End If
            FileName = sPath
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
