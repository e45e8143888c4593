Imports TipTap.Configuration

Public Class ConfigurationTests

    <Fact>
    Public Sub AMissingFileGivesTheDefaultsAndCheckColumnsKeepsOnlyShownProperties()
        ' A fresh config home has no config.xml, so Load returns the defaults, where
        ' RemoveOldCalls is -1. CheckColumns then leaves the unknown column unchecked, keeps
        ' CallNumber checked and has no CallID column at all.
        Dim oConfig As TipTapConfiguration = TipTapConfiguration.Load(IO.Path.Combine(AppFolder(NewConfigHome()), "config.xml"))
        Assert.Equal(-1, oConfig.FormTipTap.RemoveOldCalls)
        oConfig.LVCallHistory.Columns.Add(New Settings.ColumnItem With {.Name = "NoSuchProperty", .Checked = True})
        oConfig.CheckColumns()
        Assert.False(oConfig.LVCallHistory.Columns.IsChecked("NoSuchProperty"))
        Assert.True(oConfig.LVCallHistory.Columns.IsChecked("CallNumber"))
        Assert.False(oConfig.LVCallHistory.Columns.Any(Function(c) c.Name = "CallID"))
    End Sub

End Class
