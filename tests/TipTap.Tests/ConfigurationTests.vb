Imports TipTap.Configuration

Public Class ConfigurationTests

    <Fact>
    Public Sub SaveAndLoadKeepDataSourcesSpeedDialColumnsAndOptions()
        Dim sFile As String = IO.Path.Combine(AppFolder(NewConfigHome()), "config.xml")
        Dim oConfig As New TipTapConfiguration
        oConfig.Tapi.IncomingCallPrefix = "0;00"
        oConfig.DataSourceList.Add(New Settings.DataSourceItem With {.Name = "ACT!, SRV, Sales", .Type = TipTapDataSourceType.ACT, .Connection = "SRV", .DataQuery = "Sales", .Tag = "Contact=1"})
        oConfig.SpeedDialList.Reset()
        oConfig.SpeedDialList(9).Number = "110"
        oConfig.CheckColumns()
        oConfig.LVCallHistory.Columns(0).Checked = False
        oConfig.Save(sFile)

        Dim oLoaded As TipTapConfiguration = TipTapConfiguration.Load(sFile)
        Assert.Equal(New String() {"0", "00"}, oLoaded.Tapi.IncomingPrefixes)
        Assert.Equal("Sales", oLoaded.DataSourceList("ACT!, SRV, Sales").DataQuery)
        Assert.Equal(oConfig.DataSourceList(0).ID, oLoaded.DataSourceList(0).ID)
        Assert.Equal(oLoaded.SpeedDialList.MaxCount, oLoaded.SpeedDialList.Count)
        Assert.Equal("110", oLoaded.SpeedDialList(9).Number)
        Assert.False(oLoaded.LVCallHistory.Columns.IsChecked(oConfig.LVCallHistory.Columns(0).Name))
    End Sub

    <Fact>
    Public Sub AMissingFileGivesTheDefaultsAndCheckColumnsKeepsOnlyShownProperties()
        Dim oConfig As TipTapConfiguration = TipTapConfiguration.Load(IO.Path.Combine(AppFolder(NewConfigHome()), "config.xml"))
        Assert.Equal(-1, oConfig.FormTipTap.RemoveOldCalls)
        oConfig.LVCallHistory.Columns.Add(New Settings.ColumnItem With {.Name = "NoSuchProperty", .Checked = True})
        oConfig.CheckColumns()
        Assert.False(oConfig.LVCallHistory.Columns.IsChecked("NoSuchProperty"))
        Assert.True(oConfig.LVCallHistory.Columns.IsChecked("CallNumber"))
        Assert.False(oConfig.LVCallHistory.Columns.Any(Function(c) c.Name = "CallID"))
    End Sub

End Class
