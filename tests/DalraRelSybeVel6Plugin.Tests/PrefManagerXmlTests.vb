Imports DalraRel.SybeVel6.Plugin

Partial Public Class PluginTests

    ''' <summary>
    ''' Settings, XML: an empty value written as a self-closing element (&lt;Tooltip /&gt;) is
    ''' read as empty, and the item's values after it are imported too.
    ''' </summary>
    <Fact>
    Public Sub SettingsXmlImportReadsTheValuesAfterAnEmptyElement()
        Using h As New TestHost()
            h.LogOn()
            ' This activates the menu item manager as a licensed logon does, so the import and
            ' fillConfigListView run behind the licence check.
            h.ActivatePart("_MenuItemManager")
            Dim sPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "SybeVel6Items-" & Guid.NewGuid().ToString("N") & ".xml")
            ' The one AutoNum item has a self-closing Tooltip between Name and Prefix. Prefix and
            ' NumLength come after it, so their asserted values "K-" and 5 show that the reader
            ' went on past the empty element.
            IO.File.WriteAllText(sPath, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf &
                                        "<SybeVelItems SybeVelVersion=""6.0.0.0"">" & vbLf &
                                        "  <AutoNum ClassName=""DalraRel.SybeVel6.Plugin.MenuItemAutoNum"" SybeVelVersion=""6.0.0.0"">" & vbLf &
                                        "    <Name>Kundennummer vergeben</Name>" & vbLf &
                                        "    <Tooltip />" & vbLf &
                                        "    <Prefix>K-</Prefix>" & vbLf &
                                        "    <NumLength>5</NumLength>" & vbLf &
                                        "  </AutoNum>" & vbLf &
                                        "</SybeVelItems>" & vbLf)
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                ' Every entry in the selection dialog is checked before Load is clicked. Returning
                ' False leaves the closing to the Load click rather than to the closer's Cancel.
                h.OnDialog = Function(f)
                                 Dim oSelection As ConfigItemLoadSelection = TryCast(f, ConfigItemLoadSelection)
                                 If oSelection Is Nothing Then Return True
                                 For Each oEntry As ListViewItem In oSelection.lvXmlItems.Items
                                     oEntry.Checked = True
                                 Next
                                 oSelection.cmdLoad.PerformClick()
                                 Return False
                             End Function
                oConfig.loadXml(sPath)
            End Using
            ' A fresh ListView filled by the manager shows what the import stored, after the
            ' ConfigForm is already disposed.
            Using lv As New ListView
                h.Manager.fillConfigListView(lv)
                ' Single fails if the import added no AutoNum item or more than one.
                Dim oItem As MenuItemAutoNum = lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Tag).OfType(Of MenuItemAutoNum).Single()
                Assert.Equal("Kundennummer vergeben", oItem.Name)
                ' The empty element must come back as an empty string; Assert.Equal tells "" apart
                ' from Nothing.
                Assert.Equal("", oItem.Tooltip)
                Assert.Equal("K-", oItem.Prefix)
                Assert.Equal(5, oItem.NumLength)
            End Using
        End Using
    End Sub

End Class
