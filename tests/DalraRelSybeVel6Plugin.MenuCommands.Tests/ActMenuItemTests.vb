Imports DalraRel.SybeVel6.Plugin

Partial Public Class MenuCommandsTests

    ''' <summary>
    ''' Menu entries: an item changed in the settings rebuilds only its own entry; the entry of the
    ''' item whose ID begins with the same digit (1 and 10) stays in the menu.
    ''' </summary>
    <Fact>
    Public Sub MenuItem_RebuildingAnEntryKeepsTheEntryWithTheLongerId()
        Using h As New TestHost()
            h.LogOn()
            Dim lItems As New List(Of IMenuItemPlugin)
            For i As Integer = 0 To 10
                lItems.Add(AddItem(h, MenuItemManager.enmMenuFunction.AutoNum))
            Next
            Assert.NotNull(h.FindCommand("ms-ui://DalraRel/SybeVel/AutoNum/10"))
            Dim oItem As IMenuItemPlugin = lItems.Single(Function(o) o.ID = 1)
            oItem.Name = "Rechnungsnummer"
            oItem.refreshActMenuItem()
            Assert.Equal("Rechnungsnummer", h.FindCommand("ms-ui://DalraRel/SybeVel/AutoNum/1").Text)
            Assert.NotNull(h.FindCommand("ms-ui://DalraRel/SybeVel/AutoNum/10"))
        End Using
    End Sub

End Class
