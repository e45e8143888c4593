' Runs a search-and-replace on one field across the records of the Act! contact, group, company or
' opportunity view. Before the form is shown, the caller sets the region, the ActApplication, the
' replace worker and the history and last-settings properties, and Load builds the captions, field
' list and combo boxes from them. The Ersetzen click checks the input, writes history and settings
' back into those same fields and calls ActReplaceClass.doReplace. It passes the form itself as
' IStatus, so the running replace can reach the status label, progress group, progress bar and
' Cancel flag.
Imports System.Windows.Forms
Imports Act.Framework

Namespace ActReplace
Public Class ActReplaceForm
    Implements IStatus
    Dim oActApp As Act.UI.ActApplication
    Private _ActReplaceClass As ActReplaceClass
    Private _ActRegion As ActGlobal.ActRegion
    Private _searchHistory() As String
    Private _replaceHistory() As String
    Private _lastCaseSensitiv As Boolean
    Private _lastUseSeparator As Boolean
    Private _lastSeparator As String
    Private _lastActList As ActGlobal.ActList
    ''' <summary>
    ''' Reset to False at the start of each replace run and set to True only by the Abbrechen
    ''' button. The running replace sees it through IStatus.Cancel.
    ''' </summary>
    Private _Cancel As Boolean

    Public Property Cancel() As Boolean Implements IStatus.Cancel
        Get
            Return _Cancel
        End Get
        Set(ByVal value As Boolean)
            _Cancel = value
        End Set
    End Property

    ''' <summary>
    ''' The IStatus properties hand the designer's status label, progress group box and progress bar
    ''' to whatever receives this form as IStatus.
    ''' </summary>
    Public Property Label1() As System.Windows.Forms.Label Implements IStatus.Label1
        Get
            Return lblStatus
        End Get
        Set(ByVal value As System.Windows.Forms.Label)
            lblStatus = value
        End Set
    End Property

    Public Property GroupBox() As System.Windows.Forms.GroupBox Implements IStatus.GroupBox
        Get
            Return gbProgress
        End Get
        Set(ByVal value As System.Windows.Forms.GroupBox)
            gbProgress = value
        End Set
    End Property

    Public Property ProgressBar() As System.Windows.Forms.ProgressBar Implements IStatus.ProgressBar
        Get
            Return oProgressBar
        End Get
        Set(ByVal value As System.Windows.Forms.ProgressBar)
            oProgressBar = value
        End Set
    End Property

    Public Sub closeForm() Implements IStatus.closeForm
        Me.Close()
    End Sub

    Public Property ActReplaceClass() As ActReplaceClass
        Get
            Return _ActReplaceClass
        End Get
        Set(ByVal value As ActReplaceClass)
            _ActReplaceClass = value
        End Set
    End Property

    Public Property ActApp() As Act.UI.ActApplication
        Get
            Return oActApp
        End Get
        Set(ByVal value As Act.UI.ActApplication)
            oActApp = value
        End Set
    End Property

    Public Property ActRegion() As ActGlobal.ActRegion
        Get
            Return _ActRegion
        End Get
        Set(ByVal value As ActGlobal.ActRegion)
            _ActRegion = value
        End Set
    End Property

    Public Property SearchHistory() As String()
        Get
            Return _searchHistory
        End Get
        Set(ByVal value As String())
            _searchHistory = value
        End Set
    End Property

    Public Property ReplaceHistory() As String()
        Get
            Return _replaceHistory
        End Get
        Set(ByVal value As String())
            _replaceHistory = value
        End Set
    End Property

    Public Property LastCaseSensitiv() As Boolean
        Get
            Return _lastCaseSensitiv
        End Get
        Set(ByVal value As Boolean)
            _lastCaseSensitiv = value
        End Set
    End Property

    Public Property LastUseSeparator() As Boolean
        Get
            Return _lastUseSeparator
        End Get
        Set(ByVal value As Boolean)
            _lastUseSeparator = value
        End Set
    End Property

    Public Property LastSeparator() As String
        Get
            Return _lastSeparator
        End Get
        Set(ByVal value As String)
            _lastSeparator = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the current-or-complete list choice. Load reads it back into the option buttons, and a
    ''' replace run overwrites it.
    ''' </summary>
    Public Property LastActList() As ActGlobal.ActList
        Get
            Return _lastActList
        End Get
        Set(ByVal value As ActGlobal.ActList)
            _lastActList = value
        End Set
    End Property

    Private Sub ActReplaceForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The headline comes from getRegionName for the region the caller set, so ActRegion
            ' must be assigned before the form loads.
            lblHeadline.Text = ActGlobal.getRegionName(_ActRegion, True)
            refreshComboBoxes()

            ' Each supported region gets its own icon index and wording for the two list options.
            ' Any other region shows the message and closes the form.
            Select Case _ActRegion
                Case ActGlobal.ActRegion.Contact
                    lblIcon.ImageIndex = 0
                    optCurrentList.Text = "aktuelle Kontakt&liste"
                    optCompleteList.Text = "all&e Kontakte"
                Case ActGlobal.ActRegion.Group
                    lblIcon.ImageIndex = 1
                    optCurrentList.Text = "aktuelle Gruppen&liste"
                    optCompleteList.Text = "all&en Gruppen (auch Untergruppe)"
                Case ActGlobal.ActRegion.Company
                    lblIcon.ImageIndex = 2
                    optCurrentList.Text = "aktuelle Firmen&liste"
                    optCompleteList.Text = "all&en Firmen (auch Geschäftsbereiche)"
                Case ActGlobal.ActRegion.Opportunity
                    lblIcon.ImageIndex = 3
                    optCurrentList.Text = "aktuelle Verkaufschancen&liste"
                    optCompleteList.Text = "all&en Verkaufschancen"
                Case Else
                    MsgBox("ACTReplace kann nur in der Kontakt-, Gruppen-, Firmen- oder Verkaufschancensicht ausgeführt werden.")
                    Me.Close()
            End Select

            'Bearbeitbare Felder in die ComboBox übertragen:
            ActGlobal.fillFieldComboBox(oActApp, _ActRegion, cbField, String.Empty)
            chkCaseSensitiv.Checked = _lastCaseSensitiv
            chkSeparator.Checked = _lastUseSeparator
            txtSeparator.Text = _lastSeparator
            ' Any value other than completeList falls back to the current list. Exactly one option
            ' is then checked, which the Ersetzen handler relies on when it picks the list to
            ' pass.
            Select Case _lastActList
                Case ActGlobal.ActList.currentList
                    optCurrentList.Checked = True
                Case ActGlobal.ActList.completeList
                    optCompleteList.Checked = True
                Case Else
                    optCurrentList.Checked = True
            End Select

        Catch ex As Exception
            MsgBox("Fehler in ActReplaceForm.ActReplaceForm_Load()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub refreshComboBoxes()
        Try
            'Suchenfeld mit Werten aus Historie füllen:
            cbSuchen.Items.Clear()
            ' Both history arrays must be non-null here. A Nothing array fails on Length, and that
            ' exception lands in the error box, leaving the lists empty.
            For i As Integer = 0 To _searchHistory.Length - 1
                ' Empty or Nothing slots are skipped, so unused history positions never show up as
                ' blank entries.
                If Not String.IsNullOrEmpty(_searchHistory(i)) Then
                    cbSuchen.Items.Add(_searchHistory(i))
                End If
            Next

            'Ersetzfeld mit Werten aus Historie füllen:
            cbErsetzen.Items.Clear()
            For i As Integer = 0 To _replaceHistory.Length - 1
                If Not String.IsNullOrEmpty(_replaceHistory(i)) Then
                    cbErsetzen.Items.Add(_replaceHistory(i))
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler in ActReplaceForm.refreshComboBoxes()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub cmdErsetzen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdErsetzen.Click
        Try
            ' Only an entry picked from the list is a ComboItem. Free text typed into the field
            ' box gives Nothing and is rejected. The item's Value is what doReplace receives as
            ' the field.
            Dim fieldItem As ComboItem = TryCast(cbField.SelectedItem, ComboItem)
            If fieldItem Is Nothing Then
                MsgBox(ResActReplace.fehlerFeld)
                Exit Sub
            End If

            ' Only the search text is required. The replace text may be empty, which lets matches
            ' be replaced by nothing.
            If String.IsNullOrEmpty(cbSuchen.Text) Then
                MsgBox(ResActReplace.fehlerSuchbegriff)
                Exit Sub
            End If

            ' The placeholder "{0}" is allowed only as the whole search text. For example, "{0}"
            ' passes, while "Nr {0}" contains it at index 3 and is refused with the placeholder
            ' message.
            If cbSuchen.Text <> "{0}" AndAlso cbSuchen.Text.IndexOf("{0}") >= 0 Then
                MsgBox(String.Format(ResActReplace.fehlerPlatzhalter, "{0}", cbSuchen.Text))
                Exit Sub
            End If

            ' A separator text is needed only when separator use is checked. Otherwise
            ' txtSeparator is passed as it stands.
            If chkSeparator.Checked = True AndAlso String.IsNullOrEmpty(txtSeparator.Text) Then
                MsgBox(ResActReplace.fehlerSeparator)
                Exit Sub
            End If

            _Cancel = False
            ' Swaps Schliessen for Abbrechen while doReplace runs; the buttons are switched back
            ' only after doReplace has returned or thrown.
            setVisibility(True)

            'Aktuelle Werte in die Historie übernehmen:
            History.AddToHistory(_searchHistory, cbSuchen.Text, 10)
            ' The history is updated before refreshComboBoxes, so the lists already show the terms
            ' of this run while it is running.
            History.AddToHistory(_replaceHistory, cbErsetzen.Text, 10)

            'Anzeige des zuletzt verwendeten Suchwortes und Ersetzungswortes aktualisieren.
            refreshComboBoxes()

            'Einstellungen speichern:
            _lastCaseSensitiv = chkCaseSensitiv.Checked
            ' These settings are stored before doReplace is called. They are therefore kept for
            ' the next load even if the replace throws.
            _lastUseSeparator = chkSeparator.Checked
            _lastSeparator = txtSeparator.Text
            If optCurrentList.Checked Then
                _lastActList = ActGlobal.ActList.currentList
            Else
                _lastActList = ActGlobal.ActList.completeList
            End If

            ' The checked option decides which list doReplace works on. Me is passed last as the
            ' IStatus the replace reports to.
            If optCurrentList.Checked Then
                _ActReplaceClass.doReplace(cbSuchen.Text, cbErsetzen.Text, _ActRegion, fieldItem.Value,
                    chkCaseSensitiv.Checked, chkSeparator.Checked, txtSeparator.Text, ActGlobal.ActList.currentList, Me)
            ElseIf optCompleteList.Checked Then
                _ActReplaceClass.doReplace(cbSuchen.Text, cbErsetzen.Text, _ActRegion, fieldItem.Value,
                    chkCaseSensitiv.Checked, chkSeparator.Checked, txtSeparator.Text, ActGlobal.ActList.completeList, Me)
            End If

            ' Buttons are restored here after a normal return. The Catch block restores them after
            ' an exception, so the form is never left with Ersetzen disabled.
            setVisibility(False)

        Catch ex As Exception
            MsgBox("Fehler in ActReplaceForm.cmdErsetzen_Click()" & vbCrLf & vbCrLf & ex.ToString)
            ' Runs after the error box, so the user gets Schliessen and Ersetzen back once the
            ' message is dismissed.
            setVisibility(False)
        End Try
    End Sub

    Private Sub cmdSchliessen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSchliessen.Click
        Me.Close()
    End Sub

    Private Sub cmdAbbrechen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbrechen.Click
        ' This only raises the flag. It does not stop anything itself; the effect depends on the
        ' running replace checking Cancel.
        _Cancel = True
    End Sub

    Private Sub setVisibility(ByVal replaceActive As Boolean)
        Try
            ' Exactly one of Abbrechen and Schliessen is visible and enabled at a time. Ersetzen
            ' is disabled while active, so a second run cannot start during the first.
            If replaceActive = True Then
                cmdAbbrechen.Visible = True
                cmdAbbrechen.Enabled = True
                cmdSchliessen.Visible = False
                cmdSchliessen.Enabled = False
                cmdErsetzen.Enabled = False
            Else
                cmdAbbrechen.Visible = False
                cmdAbbrechen.Enabled = False
                cmdSchliessen.Visible = True
                cmdSchliessen.Enabled = True
                cmdErsetzen.Enabled = True
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActReplaceForm.setVisibility()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

End Class
End Namespace
