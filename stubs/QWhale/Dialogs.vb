' Stand-in for the QWhale editor's dialogs used by 006's VBNetEditor: the settings dialog
' (DlgSyntaxSettings, a property grid over SyntaxSettings with OK/Cancel) and the search and
' replace dialog of SyntaxEdit.

Namespace Editor.Dialogs

    Public Class DlgSyntaxSettings
        Inherits Form

        Private m_oSettings As New SyntaxSettings
        Private m_oGrid As New PropertyGrid

        Public Sub New()
            Dim oOk As New Button
            Dim oCancel As New Button
            Dim oButtons As New FlowLayoutPanel
            Text = "Settings"
            Size = New Size(360, 320)
            StartPosition = FormStartPosition.CenterParent
            oOk.Text = "OK"
            oOk.DialogResult = DialogResult.OK
            oCancel.Text = "Cancel"
            oCancel.DialogResult = DialogResult.Cancel
            oButtons.Dock = DockStyle.Bottom
            oButtons.FlowDirection = FlowDirection.RightToLeft
            oButtons.Height = 34
            oButtons.Controls.Add(oCancel)
            oButtons.Controls.Add(oOk)
            m_oGrid.Dock = DockStyle.Fill
            ' The grid offers only outlining, spaces for Tab and a single tab size, while QWhale's
            ' settings dialog also covers fonts, colours and other editor options.
            m_oGrid.SelectedObject = New SettingsView(m_oSettings)
            Controls.Add(m_oGrid)
            Controls.Add(oButtons)
            AcceptButton = oOk
            CancelButton = oCancel
        End Sub

        Public ReadOnly Property SyntaxSettings() As SyntaxSettings
            Get
                Return m_oSettings
            End Get
        End Property

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            m_oGrid.Refresh()
            MyBase.OnShown(e)
        End Sub

        ''' <summary>The settings as the property grid shows them.</summary>
        Private Class SettingsView
            Private m_oSettings As SyntaxSettings

            Public Sub New(ByVal oSettings As SyntaxSettings)
                m_oSettings = oSettings
            End Sub

            Public Property AllowOutlining() As Boolean
                Get
                    Return m_oSettings.AllowOutlining
                End Get
                Set(ByVal value As Boolean)
                    m_oSettings.AllowOutlining = value
                End Set
            End Property

            Public Property UseSpaces() As Boolean
                Get
                    Return m_oSettings.UseSpaces
                End Get
                Set(ByVal value As Boolean)
                    m_oSettings.UseSpaces = value
                End Set
            End Property

            Public Property TabSize() As Integer
                Get
                    Return m_oSettings.TabStops(0)
                End Get
                Set(ByVal value As Integer)
                    m_oSettings.TabStops = New Integer() {Math.Max(1, value)}
                End Set
            End Property
        End Class
    End Class

    ''' <summary>Find (and replace) in a SyntaxEdit; stays open beside it.</summary>
    Friend Class DlgSearch
        Inherits Form

        Private m_oEdit As SyntaxEdit
        Private m_oFind As New TextBox
        Private m_oReplace As New TextBox
        Private m_oReplaceLabel As New Label
        Private m_oReplaceAll As New Button

        Public Sub New(ByVal oEdit As SyntaxEdit)
            Dim oFindLabel As New Label
            Dim oFindNext As New Button
            m_oEdit = oEdit
            Text = "Search"
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ClientSize = New Size(330, 90)
            oFindLabel.Text = "Find:"
            oFindLabel.SetBounds(8, 12, 70, 20)
            m_oFind.SetBounds(80, 8, 150, 22)
            m_oReplaceLabel.Text = "Replace with:"
            m_oReplaceLabel.SetBounds(8, 42, 70, 20)
            m_oReplace.SetBounds(80, 38, 150, 22)
            oFindNext.Text = "Find next"
            oFindNext.SetBounds(240, 7, 82, 24)
            m_oReplaceAll.Text = "Replace all"
            m_oReplaceAll.SetBounds(240, 37, 82, 24)
            AddHandler oFindNext.Click, AddressOf FindNext_Click
            AddHandler m_oReplaceAll.Click, AddressOf ReplaceAll_Click
            Controls.AddRange(New Control() {oFindLabel, m_oFind, m_oReplaceLabel, m_oReplace, oFindNext, m_oReplaceAll})
            AcceptButton = oFindNext
        End Sub

        Public Property ReplaceMode() As Boolean
            Get
                Return m_oReplace.Visible
            End Get
            Set(ByVal value As Boolean)
                m_oReplace.Visible = value
                m_oReplaceLabel.Visible = value
                m_oReplaceAll.Visible = value
                Text = If(value, "Replace", "Search")
            End Set
        End Property

        Public Property FindText() As String
            Get
                Return m_oFind.Text
            End Get
            Set(ByVal value As String)
                m_oFind.Text = value
            End Set
        End Property

        Private Sub FindNext_Click(ByVal sender As Object, ByVal e As EventArgs)
            If Not m_oEdit.FindNext(m_oFind.Text) Then MsgBox(String.Format("'{0}' was not found.", m_oFind.Text))
        End Sub

        Private Sub ReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs)
            MsgBox(String.Format("{0} replaced.", m_oEdit.ReplaceAll(m_oFind.Text, m_oReplace.Text)))
        End Sub
    End Class

End Namespace
