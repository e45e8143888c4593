Imports DalraRel.SybeVel6.Plugin

Partial Public Class PluginTests

    ''' <summary>
    ''' Settings, XML: importing a file that is not XML shows the reader's error and stops there,
    ''' without the item selection dialog.
    ''' </summary>
    <Fact>
    Public Sub SettingsXmlImportOfAFileThatIsNotXmlStopsAfterTheError()
        Using h As New TestHost()
            h.LogOn()
            h.ActivatePart("_MenuItemManager")
            Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "SybeVel6Items-" & Guid.NewGuid().ToString("N") & ".xml")
            IO.File.WriteAllText(sPath, "Name;Menu" & vbLf & "Kundennummer;Extras" & vbLf)
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                h.Dialogs.Clear()
                oConfig.loadXml(sPath)
            End Using
            Assert.Contains("Data at the root level is invalid", Assert.Single(h.Dialogs))
        End Using
    End Sub

End Class
