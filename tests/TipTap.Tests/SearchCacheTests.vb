Imports TipTap.Configuration

''' <summary>
''' Runs TipTap jobs against host data held as SQL scripts and checks what a caller's number is
''' matched to and what the popup of an incoming call does.
''' </summary>
Public Class SearchCacheTests

    ''' <summary>The host's tables as its SQL database holds them: one contact and one company with phone numbers.</summary>
    Private Const cHostData As String =
        "CREATE TABLE TBL_SYSTABLE (TABLEID INT, TABLENAME NVARCHAR(50));" &
        "CREATE TABLE TBL_SYSCOLUMN (COLUMNID INT, TABLEID INT, COLUMNNAME NVARCHAR(50), DISPLAYNAME NVARCHAR(50), DATATYPEID INT, REF_TYPEID INT);" &
        "CREATE TABLE TBL_PHONE (PHONEID INT, TYPEID INT, CONTACTID GUID, COMPANYID GUID, GROUPID GUID, NUMBERDISPLAY NVARCHAR(50), COUNTRYCODE NVARCHAR(10));" &
        "CREATE TABLE TBL_CONTACT (CONTACTID GUID, FULLNAME NVARCHAR(100), COMPANYNAME NVARCHAR(100), TYPENUM INT, ISPRIVATE BIT, MANAGEUSERID GUID);" &
        "CREATE TABLE TBL_SECONDARY (CONTACTID GUID, SECONDARYID GUID);" &
        "CREATE TABLE TBL_COMPANY (COMPANYID GUID, NAME NVARCHAR(100), REGION NVARCHAR(100));" &
        "CREATE TABLE TBL_GROUP (GROUPID GUID, NAME NVARCHAR(100), DESCRIPTION NVARCHAR(100));" &
        "INSERT INTO TBL_SYSTABLE VALUES (1, 'TBL_CONTACT'), (2, 'TBL_COMPANY');" &
        "INSERT INTO TBL_SYSCOLUMN VALUES (10, 1, 'PHONE', 'Phone', 17, 100), (20, 2, 'PHONE', 'Phone', 17, 200);" &
        "INSERT INTO TBL_CONTACT VALUES ('{11111111-1111-1111-1111-111111111111}', 'Anna Berger', 'Berger GmbH', 0, 0, NULL), ('{33333333-3333-3333-3333-333333333333}', 'Paul Privat', '', 0, 1, NULL);" &
        "INSERT INTO TBL_COMPANY VALUES ('{22222222-2222-2222-2222-222222222222}', 'Berger GmbH', 'Hamburg');" &
        "INSERT INTO TBL_PHONE VALUES (1, 100, '{11111111-1111-1111-1111-111111111111}', NULL, NULL, '040 1234567', '49'), " &
        "(2, 200, NULL, '{22222222-2222-2222-2222-222222222222}', NULL, '040 1234500', '49'), (3, 100, '{33333333-3333-3333-3333-333333333333}', NULL, NULL, '040 7654321', '49');"

    ''' <summary>A caller whose number a data source holds gets the contact's name; similar numbers are listed.</summary>
    <Fact>
    Public Sub AnIncomingCallIsNamedFromTheDataSourcesAndPrivateContactsStayHidden()
        Dim sHome As String = NewConfigHome()
        Dim sSqlDir As String = IO.Path.Combine(sHome, "sqlserver")
        IO.Directory.CreateDirectory(sSqlDir)
        ' The script is named after the DataQuery of the data source configured below, ActDemo,
        ' and is written to the folder that RunJobWithHostData is given.
        IO.File.WriteAllText(IO.Path.Combine(sSqlDir, "ActDemo.sql"), cHostData)
        Dim oConfig As New TipTapConfiguration
        oConfig.Tapi.DeviceName = "TAPIEx Simulated Line 1"
        ' The Name given here is what the match is expected to report as the RecordSource of the
        ' found record.
        oConfig.DataSourceList.Add(New Settings.DataSourceItem With {.Name = "ACT, SRV, ActDemo", .Type = TipTapDataSourceType.ACT, .Connection = "SRV", .DataQuery = "ActDemo"})
        oConfig.Save(IO.Path.Combine(AppFolder(sHome), "config.xml"))

        ' cHostData holds this number only as "040 1234567" with country code 49, so the match
        ' must find it despite the different spacing.
        Dim oSeen = RunJobWithHostData(sHome, sSqlDir, "match", "0401234567")
        Assert.Equal("Anna Berger", oSeen("RecordName"))
        Assert.Equal(CallHistoryItemTypes.ACTContact.ToString, oSeen("RecordType"))
        Assert.Equal("ACT, SRV, ActDemo", oSeen("RecordSource"))
        ' Two search rows are expected out of the three phone rows in cHostData.
        Assert.Equal("2", oSeen("SearchRows"))
        ' The popup shows all the lines it builds for the caller (direction, number, name, place).
        Assert.Equal("True", oSeen("PopupLinesFit"))

        ' This number belongs to Paul Privat, whose ISPRIVATE is 1, so no name is expected even
        ' though the host data holds the number.
        oSeen = RunJobWithHostData(sHome, sSqlDir, "match", "0407654321")
        Assert.Equal("", oSeen("RecordName"))
    End Sub

    ''' <summary>With speech on the popup, the popup of an incoming call is spoken (espeak-ng writes it to a wave file here).</summary>
    <Fact>
    Public Sub ThePopupOfAnIncomingCallIsSpoken()
        Dim sHome As String = NewConfigHome()
        ' No data source is configured here; the test turns on speech for the popup and needs only
        ' the simulated line.
        Dim oConfig As New TipTapConfiguration
        oConfig.Tapi.DeviceName = "TAPIEx Simulated Line 1"
        oConfig.SpeechSynthesizer.SpeakCallInfoOnPopup = True
        oConfig.Save(IO.Path.Combine(AppFolder(sHome), "config.xml"))
        Dim sWave As String = IO.Path.Combine(sHome, "speech.wav")
        ' Set before RunJob and cleared in Finally, so that tests run after this one do not see
        ' the variable even if the job fails.
        Environment.SetEnvironmentVariable("SPEECH_STANDIN_WAV", sWave)
        Try
            RunJob(sHome, "match", "0401234567")
        Finally
            Environment.SetEnvironmentVariable("SPEECH_STANDIN_WAV", Nothing)
        End Try
        ' The wave file can still be growing after the job returns, so this polls up to 50 times
        ' at 200 ms, about 10 seconds. A length above 1000 bytes is taken as spoken audio rather
        ' than an empty or barely started file.
        For i As Integer = 1 To 50
            If IO.File.Exists(sWave) AndAlso New IO.FileInfo(sWave).Length > 1000 Then Exit For
            Threading.Thread.Sleep(200)
        Next
        ' If the file never appeared, FileInfo.Length throws FileNotFoundException, which fails
        ' the test as well.
        Assert.True(New IO.FileInfo(sWave).Length > 1000)
    End Sub

End Class
