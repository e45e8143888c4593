Imports DalraRel.SybeVel6.Plugin.Patch.ACTUI

Namespace Patch
    ''' <summary>
    ''' Dialog that edits the configuration held by the PatchManager passed in. Changes reach the
    ''' manager and disk only through OK. Cancel leaves the configuration untouched.
    ''' </summary>
    Public Class PatchConfigurationForm

#Region "Eigenschaften..."


        'Wird dem Konstruktor übergeben und verwaltet die Patches und deren Konfiguration.
        Private m_oACTPatcher As PatchManager


#End Region

#Region "Initialisieren..."


        ''' <summary>
        ''' Konstruktor. Initialisiert die Klasse
        ''' </summary>
        ''' <param name="ACTPatcher"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal ACTPatcher As PatchManager)

            ' Das Formular wird initialisiert.
            InitializeComponent()

            ' Das neue ACTPatch Objekt wird eingestellt.
            m_oACTPatcher = ACTPatcher

        End Sub

#End Region


        ''' <summary>
        ''' Ein OK Button Click event wurde gemacht: Speichere die Einstellungen und mach das Formular zu.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

            ' speicher die CultureActivate Einstellung.
            m_oACTPatcher.Configuration.CulturePatchIsActive = cbActivateCulturePatch.Checked
            m_oACTPatcher.Configuration.ShowCultureInfos = cbShowCultureInfos.Checked

            If m_oACTPatcher.Configuration.CulturePatchIsActive Then
                m_oACTPatcher.Configuration.CurrentCulture = DirectCast(cbxCurrentCulture.SelectedItem, CultureItem).Culture.Name
                m_oACTPatcher.Configuration.CurrentUICulture = DirectCast(cbxCurrentUICulture.SelectedItem, CultureItem).Culture.Name
            End If

            ' The activation flags are copied straight from the check boxes. Nothing is written to
            ' disk until the Save call below.
            m_oACTPatcher.Configuration.ClickBotIsActive = cbActivateClickBot.Checked
            m_oACTPatcher.Configuration.ControlPatchIsActive = cbActivateControlPatch.Checked
            m_oACTPatcher.Configuration.DBPatchIsActive = cbActivateDBPatch.Checked
            m_oACTPatcher.Configuration.AutoDataPatchIsActive = cbActivateAutoDataPatch.Checked

            ' Einstellungen speichern.
            m_oACTPatcher.Configuration.Save(DalraRel.SybeVel6.Plugin.Patch.Configuration.GetPath)

            ' Das Formular zu machen.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        End Sub

        ''' <summary>
        ''' Der Cancel Button wurde geclicked: das Formlar zu machen, ohne die Props zu speichern.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

            ' Das Formular wird zugemacht.
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()

        End Sub

        ''' <summary>
        ''' In dieser Sub wird alles getan, was beim laden des Formulares passieren muss, wie das füllen der Felder.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub PatchConfigurationForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

#Region "Kultur aktivierung..."


            ' Die aktuell verwendete Kulturinfo in der TextBox anzeigen.
            txbCultureInfo.Text = m_oACTPatcher.CulturePatch.CurrentCultureInfo

            ' Status des Patches.
            cbActivateCulturePatch.Checked = m_oACTPatcher.Configuration.CulturePatchIsActive

            ' Die Possible Combo befüllen, und die Standard Combo automatisch befüllen.
            m_oACTPatcher.Configuration.FillComboboxWithCultures(cbxCurrentCulture, m_oACTPatcher.Configuration.CurrentCulture)
            m_oACTPatcher.Configuration.FillComboboxWithCultures(cbxCurrentUICulture, m_oACTPatcher.Configuration.CurrentUICulture)

            ' Die Comboboxen anzeigen und je nach Status des Patches evtl. deaktivieren.
            cbxCurrentCulture.Enabled = cbActivateCulturePatch.Checked
            cbxCurrentUICulture.Enabled = cbActivateCulturePatch.Checked
            lbCurrentCulture.Enabled = cbActivateCulturePatch.Checked
            lbCurrentUICulture.Enabled = cbActivateCulturePatch.Checked

            ' Die Kulturinfos anzeigen.
            cbShowCultureInfos.Checked = m_oACTPatcher.Configuration.ShowCultureInfos
            ' The panel starts hidden. A right-click on the Cancel button toggles it.
            PanelExtraCultureInfos.Visible = False



#End Region

#Region "ClickBot aktivierung..."

            ' Status des Patches.
            cbActivateClickBot.Checked = m_oACTPatcher.Configuration.ClickBotIsActive

            ' Die ClickBot Library anzeigen und je nach Status des Patches evtl. deaktivieren
            m_oACTPatcher.ClickBot.ShowInListView(ListViewClickBot)
            ' Set explicitly because assigning Checked raises CheckedChanged only when the value
            ' changes. A patch that stays unchecked would otherwise leave its list enabled.
            ListViewClickBot.Enabled = cbActivateClickBot.Checked

#End Region

#Region "Control Patch aktivierung..."

            ' Status des Patches.
            cbActivateControlPatch.Checked = m_oACTPatcher.Configuration.ControlPatchIsActive

            ' Die Control Patches anzeigen und je nach Status des Patches evtl. deaktivieren
            m_oACTPatcher.ControlPatch.ShowInListView(ListViewControlPatch)
            ListViewControlPatch.Enabled = cbActivateControlPatch.Checked

#End Region

#Region "DBPatch aktivierung..."

            ' Status des Patches.
            cbActivateDBPatch.Checked = m_oACTPatcher.Configuration.DBPatchIsActive

            ' Die DB Patches anzeigen und je nach Status des Patches evtl. deaktivieren
            m_oACTPatcher.DBPatch.ShowInListView(ListViewDBPatch)
            ' Loading the DB patch list can record an error on the manager. It is shown as a
            ' warning and the rest of the form still loads.
            If m_oACTPatcher.HasAnError Then
                m_oACTPatcher.ShowError(MsgBoxStyle.Exclamation, Nothing)
            End If
            ListViewDBPatch.Enabled = cbActivateDBPatch.Checked

#End Region

            ' Status des Patches.
            cbActivateAutoDataPatch.Checked = m_oACTPatcher.Configuration.AutoDataPatchIsActive

            ' Die AutoData Patches anzeigen und je nach Status des Patches evtl. deaktivieren
            m_oACTPatcher.AutoDataPatcher.ShowInListView(ListViewAutoDataPatch)
            ListViewAutoDataPatch.Enabled = cbActivateAutoDataPatch.Checked

        End Sub

#Region "Patch aktivierung Check changed..."

        ''' <summary>
        ''' Keeps the culture combo boxes and their labels in step with the check box, the same way
        ''' the form does on load.
        ''' </summary>
        Private Sub cbActivateCulturePatch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbActivateCulturePatch.CheckedChanged

            ' Die Comboboxen je nach Status des Patches evtl. deaktivieren.
            cbxCurrentCulture.Enabled = cbActivateCulturePatch.Checked
            cbxCurrentUICulture.Enabled = cbActivateCulturePatch.Checked
            lbCurrentCulture.Enabled = cbActivateCulturePatch.Checked
            lbCurrentUICulture.Enabled = cbActivateCulturePatch.Checked

        End Sub

        Private Sub cbActivateControlPatch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbActivateControlPatch.CheckedChanged

            ' Die Eigenschaften anzeigen und je nach Status des Patches evtl. deaktivieren
            ListViewControlPatch.Enabled = cbActivateControlPatch.Checked

        End Sub

        Private Sub cbActivateClickBot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbActivateClickBot.CheckedChanged

            ' Die Eigenschaften anzeigen und je nach Status des Patches evtl. deaktivieren
            ListViewClickBot.Enabled = cbActivateClickBot.Checked

        End Sub

        Private Sub cbActivateDBPatch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbActivateDBPatch.CheckedChanged

            ' Die Eigenschaften anzeigen und je nach Status des Patches evtl. deaktivieren
            ListViewDBPatch.Enabled = cbActivateDBPatch.Checked

        End Sub

        Private Sub cbActivateAutoDataPatch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbActivateAutoDataPatch.CheckedChanged

            ' Die Eigenschaften anzeigen und je nach Status des Patches evtl. deaktivieren
            ListViewAutoDataPatch.Enabled = cbActivateAutoDataPatch.Checked

        End Sub

#End Region

        Private Sub Cancel_Button_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Cancel_Button.MouseUp
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' Each right-click flips the panel between shown and hidden.
                PanelExtraCultureInfos.Visible = Not PanelExtraCultureInfos.Visible
            End If
        End Sub

        ''' <summary>
        ''' Keeps the context menu state in step with the selection.
        ''' </summary>
        Private Sub ListViewAutoDataPatch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewAutoDataPatch.SelectedIndexChanged
            ValidateContextMenuItems()
        End Sub

        Private Sub mnuPatchAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPatchAdd.Click
            Dim oFormAutoDataPatch As FormAutoDataPatch
            Dim oAutoCopy As New AutoDataPatchItem()

            ' Marked as customized so the edit and remove menu items are enabled for it once it is
            ' listed.
            oAutoCopy.IsCustomized = True
            oFormAutoDataPatch = New FormAutoDataPatch(m_oACTPatcher, oAutoCopy)

            ' The dialog reopens after each failed TrySave, and the loop ends on the first
            ' successful save or when the user cancels. A location other than the two folders
            ' saves nothing and goes straight to the reload.
            While oFormAutoDataPatch.ShowDialog() = Windows.Forms.DialogResult.OK

                Select Case oAutoCopy.Location
                    Case PatchLocation.FileAllUsers
                        If Not oAutoCopy.TrySave(m_oACTPatcher.FolderAllUsers) Then
                            Continue While
                        End If
                    Case PatchLocation.FileDatabaseTemplates
                        If Not oAutoCopy.TrySave(m_oACTPatcher.FolderDatabaseTemplates) Then
                            Continue While
                        End If
                End Select

                ' Reset before ShowInListView so the list is rebuilt from the saved files,
                ' including the new one.
                m_oACTPatcher.AutoDataPatcher.Reset()
                m_oACTPatcher.AutoDataPatcher.ShowInListView(ListViewAutoDataPatch)

                Exit While

            End While
        End Sub

        ''' <summary>
        ''' Edits the selected AutoData patch in place and saves it to the folder that matches its
        ''' location.
        ''' </summary>
        Private Sub mnuPatchEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPatchEdit.Click
            Dim oBasePatch As PatchItemBase
            Dim oAutoCopy As AutoDataPatchItem

            oBasePatch = GetCurrentPatch()
            If oBasePatch Is Nothing Then Exit Sub

            oAutoCopy = oBasePatch
            ' The location and file name are captured before the dialog opens, so a move to
            ' another folder or a rename can be spotted afterwards.
            Dim eLocation = oAutoCopy.Location
            Dim sOldFilename = oAutoCopy.GetFileName()
            Dim sFolder As String
            Select Case eLocation
                Case PatchLocation.FileAllUsers
                    sFolder = m_oACTPatcher.FolderAllUsers
                Case PatchLocation.FileDatabaseTemplates
                    sFolder = m_oACTPatcher.FolderDatabaseTemplates
                Case Else
                    sFolder = ""
            End Select

            Dim oFormAutoDataPatch = New FormAutoDataPatch(m_oACTPatcher, oAutoCopy)

            oFormAutoDataPatch.PropertyGrid.SelectedObject = oAutoCopy


            While oFormAutoDataPatch.ShowDialog() = Windows.Forms.DialogResult.OK

                Select Case oAutoCopy.Location
                    Case PatchLocation.FileAllUsers
                        If Not oAutoCopy.TrySave(m_oACTPatcher.FolderAllUsers) Then
                            Continue While
                        End If
                    Case PatchLocation.FileDatabaseTemplates
                        If Not oAutoCopy.TrySave(m_oACTPatcher.FolderDatabaseTemplates) Then
                            Continue While
                        End If
                End Select

                ' The old file is deleted only after the new one is saved. If the save fails, the
                ' dialog reopens with the old file still in place. A name that changed only in case
                ' is the file just saved, so it is kept.
                If oAutoCopy.Location <> eLocation Or _
                    String.Compare(oAutoCopy.GetFileName(), sOldFilename, True) <> 0 Then
                    Try
                        System.IO.File.Delete(sFolder & "\" & sOldFilename)
                    Catch ex As System.Exception
                        MsgBox(ex.Message)
                    End Try
                End If

                m_oACTPatcher.AutoDataPatcher.Reset()
                m_oACTPatcher.AutoDataPatcher.ShowInListView(ListViewAutoDataPatch)

                Exit While

            End While

        End Sub

        ''' <summary>
        ''' Deletes the selected patch's file after a confirmation, then reloads the AutoData list.
        ''' </summary>
        Private Sub mnuPatchRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPatchRemove.Click
            Dim sFileName As String = String.Empty
            Dim oBasePatch As PatchItemBase
            Dim oAutoPatch As AutoDataPatchItem

            oBasePatch = GetCurrentPatch()
            If oBasePatch Is Nothing Then Exit Sub

            oAutoPatch = oBasePatch
            Select Case oAutoPatch.Location
                Case PatchLocation.FileAllUsers
                    sFileName = m_oACTPatcher.FolderAllUsers & "\" & oAutoPatch.GetFileName()
                Case PatchLocation.FileDatabaseTemplates
                    sFileName = m_oACTPatcher.FolderDatabaseTemplates & "\" & oAutoPatch.GetFileName()
            End Select

            ' For any other location, or when the file is missing, no prompt is shown and nothing
            ' is deleted.
            If System.IO.File.Exists(sFileName) Then
                If MsgBox(String.Format(ResAutoDataPatch.msgAreYouSureToDeleteTheAutoDataPatch, oAutoPatch.Name), _
                          MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Try
                        System.IO.File.Delete(sFileName)
                    Catch ex As System.Exception
                        MsgBox(ex.Message)
                    End Try

                    ' The list is reloaded even when the delete threw, so it shows what is really
                    ' on disk.
                    m_oACTPatcher.AutoDataPatcher.Reset()
                    m_oACTPatcher.AutoDataPatcher.ShowInListView(ListViewAutoDataPatch)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the Tag of the first selected item in the current tab's list, or Nothing when
        ''' there is no list, no selection or no Tag.
        ''' </summary>
        Private Function GetCurrentPatch() As PatchItemBase
            Dim oListView As ListView = Nothing

            oListView = GetCurrentListView()
            ' Nothing means the current tab has no patch list.
            If oListView Is Nothing Then Return Nothing

            Try
                If oListView.SelectedItems Is Nothing OrElse _
                    oListView.SelectedItems.Count = 0 OrElse _
                    oListView.SelectedItems(0).Tag Is Nothing Then Return Nothing
            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
            Return oListView.SelectedItems(0).Tag
        End Function

        Private Function GetCurrentListView() As ListView
            Dim oListView As ListView = Nothing

            ' Only the ClickBot, control patch and AutoData tabs map to a list. The culture and DB
            ' tabs give Nothing, so no patch can be picked there.
            If TabPatches.SelectedTab Is TabPageClickBot Then oListView = ListViewClickBot
            If TabPatches.SelectedTab Is TabPageControlPatcher Then oListView = ListViewControlPatch
            If TabPatches.SelectedTab Is TabPageAutoDataPatch Then oListView = ListViewAutoDataPatch

            Return oListView
        End Function

        Private Sub cmnuAutoDataPatch_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuAutoDataPatch.Opening
            ValidateContextMenuItems()


            ' Holding Shift alone while opening the menu enables edit and remove even for patches
            ' that are not customized. Shift together with another modifier does not count.
            If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Shift Then
                mnuPatchEdit.Enabled = True
                mnuPatchRemove.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Edit and remove are offered only for patches the user created, which are marked as
        ''' customized.
        ''' </summary>
        Private Sub ValidateContextMenuItems()
            Dim oPatch As PatchItemBase = GetCurrentPatch()
            ' With no selection, the menu items keep whatever enabled state they had before. Add
            ' is never disabled here.
            If oPatch Is Nothing Then Exit Sub

            mnuPatchAdd.Enabled = True
            mnuPatchEdit.Enabled = oPatch.IsCustomized
            mnuPatchRemove.Enabled = oPatch.IsCustomized
        End Sub
    End Class
End Namespace
