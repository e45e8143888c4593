' 004's ACTSQL as 014's ACTApplication and ImporterACT use it, on stubs/Data's SqlClient: the database
' is made from a script in a folder of the test (DATASTANDIN_SQLSERVER_DIR).
Public Class ACTSQLTests

    ''' <summary>
    ''' Each call makes its own folder and script, named after the Database value "ActDemo"; the
    ''' environment variable is set for the whole process, and it must be set before Connect.
    ''' </summary>
    Private Function Connected() As DalraRel.ACTRemote.ACTSQL
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "ACTSQLTests-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sDir)
        IO.File.WriteAllText(IO.Path.Combine(sDir, "ActDemo.sql"),
            "CREATE TABLE TBL_CONTACT (CONTACTID GUID, FULLNAME NVARCHAR(64));" & vbLf &
            "INSERT INTO TBL_CONTACT VALUES ('00000000-0000-0000-0000-000000000001', 'Jonas Weber');" & vbLf &
            "INSERT INTO TBL_CONTACT VALUES ('00000000-0000-0000-0000-000000000002', 'Anna Becker');" & vbLf)
        Environment.SetEnvironmentVariable("DATASTANDIN_SQLSERVER_DIR", sDir)
        Dim oSQL As New DalraRel.ACTRemote.ACTSQL With {.Server = "localhost", .Database = "ActDemo"}
        oSQL.Connect()
        Return oSQL
    End Function

    <Fact>
    Public Sub Queries_ReturnTheFirstValueAsTextOrAllRowsAsReader()
        Dim oSQL = Connected()
        Assert.True(oSQL.IsConnected(), oSQL.ErrorMessage)

        ' The first column of the first row comes back as text, so COUNT(*) gives "2".
        Assert.Equal("2", oSQL.GetSQLQueryAsString("SELECT COUNT(*) FROM dbo.TBL_CONTACT"))
        Dim oNames As New List(Of String)
        Using oReader = oSQL.GetSQLQueryAsDataReader("SELECT FULLNAME FROM dbo.TBL_CONTACT ORDER BY FULLNAME")
            While oReader.Read()
                oNames.Add(oReader.GetString(0))
            End While
        End Using
        Assert.Equal({"Anna Becker", "Jonas Weber"}, oNames)

        oSQL.Disconnect()
        Assert.False(oSQL.IsConnected())
    End Sub

    <Fact>
    Public Sub Queries_WithABadStatementOrNoConnection_AreErrors()
        Dim oSQL = Connected()

        ' A statement that fails gives Nothing instead of a reader, and the error message names
        ' the column that was not found.
        Assert.Null(oSQL.GetSQLQueryAsDataReader("SELECT NOSUCHCOLUMN FROM TBL_CONTACT"))
        Assert.Contains("NOSUCHCOLUMN", oSQL.ErrorMessage)
        oSQL.Disconnect()
        ' After Disconnect, a query gives an empty string and this fixed message, not an
        ' exception.
        Assert.Equal(String.Empty, oSQL.GetSQLQueryAsString("SELECT COUNT(*) FROM TBL_CONTACT"))
        Assert.Equal("There is no open connection to the database.", oSQL.ErrorMessage)
    End Sub

End Class
