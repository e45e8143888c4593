Imports DalraRel.SybeVel6.Plugin

Partial Public Class PluginTests

    ''' <summary>
    ''' Patch settings: with the control patch switched off, the cultures chosen for the active
    ''' culture patch are saved on OK.
    ''' </summary>
    <Fact>
    Public Sub PatchSettings_CulturesSavedWhileTheControlPatchIsOff()
        Dim sPath As String = Patch.Configuration.GetPath()
        ' The saved file is removed first, so the load below can only read what this test's OK
        ' click writes.
        If IO.File.Exists(sPath) Then IO.File.Delete(sPath)
        Try
            Using h As New TestHost()
                h.LogOn()
                ' This is set on the patcher's configuration before the dialog opens, so the form
                ' must show the control-patch box unchecked.
                h.Manager.ACTPatcher.Configuration.ControlPatchIsActive = False
                h.OnDialog = Function(f)
                                 Dim oForm As Patch.PatchConfigurationForm = TryCast(f, Patch.PatchConfigurationForm)
                                 If oForm Is Nothing Then Return True
                                 Assert.True(oForm.cbActivateCulturePatch.Checked)
                                 Assert.False(oForm.cbActivateControlPatch.Checked)
                                 oForm.cbxCurrentCulture.SelectedItem = oForm.cbxCurrentCulture.Items.Cast(Of Patch.ACTUI.CultureItem).Single(Function(c) c.Culture.Name = "de-CH")
                                 oForm.cbxCurrentUICulture.SelectedItem = oForm.cbxCurrentUICulture.Items.Cast(Of Patch.ACTUI.CultureItem).Single(Function(c) c.Culture.Name = "fr-FR")
                                 ' The OK click closes the form. Returning False keeps the closer
                                 ' from adding a Cancel or listing the form in Dialogs.
                                 oForm.OK_Button.PerformClick()
                                 Return False
                             End Function
                ' (the Settings window's "Patches" button)
                h.Manager.ACTPatcher.ShowConfiguration()
            End Using
            ' The file is read back after the host is disposed, from the same path that GetPath
            ' gave at the start.
            Dim oSaved As Patch.Configuration = Patch.Configuration.Load(sPath)
            Assert.False(oSaved.ControlPatchIsActive)
            Assert.Equal("de-CH", oSaved.CurrentCulture)
            Assert.Equal("fr-FR", oSaved.CurrentUICulture)
        Finally
            ' The Finally removes the file even when an assertion fails.
            IO.File.Delete(sPath)
        End Try
    End Sub

End Class
