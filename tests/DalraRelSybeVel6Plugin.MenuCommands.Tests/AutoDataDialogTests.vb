Imports DalraRel.SybeVel6.Plugin

' The AutoData item dialog of the Settings window (the other AutoData tests are in MenuCommandsTests.vb).
Partial Public Class MenuCommandsTests

    ''' <summary>
    ''' The script editor fills the item dialog's code box inside its tab: its code area shows between
    ''' the tool bar and the tabs, and grows with the dialog.
    ''' </summary>
    <Fact>
    Public Sub AutoData_ItemDialogEditorShowsCodeAreaAndGrowsWithDialog()
        Using h As New TestHost()
            h.LogOn()
            Dim oItem As IMenuItemPlugin = AddItem(h, MenuItemManager.enmMenuFunction.AutoData)
            Dim aHeights As New List(Of Integer)
            Dim bShown As Boolean
            h.OnDialog = Function(f)
                             Dim dlg As ConfigMenuItemAutoData = TryCast(f, ConfigMenuItemAutoData)
                             If dlg Is Nothing Then Return True
                             dlg.TabControl1.SelectedTab = dlg.tpSourceCode
                             Dim oCode As Control = dlg.Editor.SyntaxEditor
                             bShown = oCode.Top >= dlg.Editor.ToolStrip.Bottom AndAlso oCode.Bottom <= dlg.Editor.TabControl.Top AndAlso
                                        dlg.tpSourceCode.RectangleToScreen(dlg.tpSourceCode.ClientRectangle).Contains(dlg.Editor.RectangleToScreen(dlg.Editor.ClientRectangle))
                             aHeights.Add(oCode.Height)
                             dlg.Height += 100
                             aHeights.Add(oCode.Height)
                             dlg.TabControl1.SelectedIndex = 0 ' (Cancel is refused on the code tab)
                             dlg.DialogResult = DialogResult.Cancel
                             Return True
                         End Function
            Using oConfig As New ConfigForm With {.ACTApp = h.App, .ActOpt = h.Manager}
                GetType(ConfigForm).GetMethod("editItem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oConfig, New Object() {oItem})
            End Using
            Assert.True(bShown)
            Assert.True(aHeights(0) >= 100, aHeights(0).ToString())
            Assert.Equal(aHeights(0) + 100, aHeights(1))
        End Using
    End Sub

End Class
