' Stand-in for the CRM host's SQL database: the host's tables (TBL_CONTACT, TBL_PHONE, TBL_SYSTABLE,
' TBL_SYSCOLUMN, ...) filled from the same in-memory data into the database file that the SQL
' stand-in (stubs/Data) opens for the host's database name.

Imports Act.Framework.MutableEntities
Imports Mono.Data.Sqlite

Namespace Act.Framework
    Friend Class SqlTables
        Private Shared Function SqlType(f As MutableEntityFieldDescriptor) As String
            Dim t = f.PropertyType
            If t Is GetType(Boolean) Then Return "BIT"
            If t Is GetType(Integer) Then Return "INT"
            If t Is GetType(Nullable(Of DateTime)) Then Return "DATETIME"
            If t Is GetType(Decimal) Then Return "REAL"
            ' SQLite ignores the length in NVARCHAR(n), so a longer string is stored whole here,
            ' whereas SQL Server rejects such an insert.
            Return "NVARCHAR(" & If(f.Length > 0, f.Length, 255) & ")"
        End Function

        ''' <summary>A value as the SQL stand-in stores it (guids and dates as text).</summary>
        Private Shared Function Db(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            ' Guid.ToString gives lowercase text, and SQLite compares text case-sensitively by
            ' default. A lookup by guid string in this stub therefore matches only the lowercase
            ' form, unlike a SQL Server uniqueidentifier, which matches either case.
            If TypeOf v Is Guid Then Return v.ToString()
            ' Fractional seconds are dropped here, unlike a SQL Server datetime, which keeps time
            ' to about a three-hundredth of a second.
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss")
            Return v
        End Function

        Private Shared Sub Insert(cn As SqliteConnection, table As String, values As IList(Of Object))
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "INSERT INTO " & table & " VALUES (" & String.Join(", ", Enumerable.Range(0, values.Count).Select(Function(i) "@p" & i)) & ")"
                For i = 0 To values.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, Db(values(i)))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Sub Execute(cn As SqliteConnection, sql As String)
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>One table per region (id column <REGION>ID), the phone numbers, and the table/column catalogue.</summary>
        Friend Shared Sub Fill(fw As ActFramework, cn As SqliteConnection)
            Execute(cn, "CREATE TABLE TBL_SYSTABLE (TABLEID INT, TABLENAME NVARCHAR(64))")
            Execute(cn, "CREATE TABLE TBL_SYSCOLUMN (COLUMNID INT, TABLEID INT, COLUMNNAME NVARCHAR(64), DISPLAYNAME NVARCHAR(64), DATATYPEID INT, REF_TYPEID INT, LENGTH INT)")
            Execute(cn, "CREATE TABLE TBL_PHONE (PHONEID INT, TYPEID INT, CONTACTID GUID, COMPANYID GUID, GROUPID GUID, OPPORTUNITYID GUID, NUMBERDISPLAY NVARCHAR(64), COUNTRYCODE NVARCHAR(8))")
            Execute(cn, "CREATE TABLE TBL_SECONDARY (CONTACTID GUID, SECONDARYID GUID)")
            Dim tableId = 0, columnId = 0, phoneId = 0
            For Each m In fw.Managers()
                tableId += 1
                Dim table = "TBL_" & m.RegionName.ToUpperInvariant()
                Insert(cn, "TBL_SYSTABLE", {tableId, table})
                Dim cols As New List(Of String) From {m.RegionName.ToUpperInvariant() & "ID GUID"}
                Dim phoneTypes As New Dictionary(Of MutableEntityFieldDescriptor, Integer)
                For Each f In m.Fields
                    columnId += 1
                    cols.Add(f.ColumnName & " " & SqlType(f))
                    If f.IsPhoneField Then phoneTypes(f) = columnId
                    Insert(cn, "TBL_SYSCOLUMN", {columnId, tableId, f.ColumnName, f.DisplayName, CInt(f.ACTFieldType), If(f.IsPhoneField, CObj(columnId), Nothing), f.Length})
                Next
                If m.RegionName = "Contact" Then cols.AddRange({"TYPENUM INT", "ISPRIVATE BIT", "MANAGEUSERID GUID"})
                Execute(cn, "CREATE TABLE " & table & " (" & String.Join(", ", cols) & ")")
                For Each e In m.Records
                    Dim vals As New List(Of Object) From {e.ID}
                    vals.AddRange(m.Fields.Select(Function(f) f.GetValue(e)))
                    If m.RegionName = "Contact" Then vals.AddRange({0, False, If(fw.CurrentUser Is Nothing, Nothing, CObj(fw.CurrentUser.ID))})
                    Insert(cn, table, vals)
                    For Each kv In phoneTypes
                        Dim number = CStr(kv.Key.GetValue(e))
                        If String.IsNullOrWhiteSpace(number) Then Continue For
                        phoneId += 1
                        Dim cc = If(number.StartsWith("+"), New String(number.Substring(1).TakeWhile(Function(c) Char.IsDigit(c)).ToArray()), "")
                        Dim owners = {"Contact", "Company", "Group", "Opportunity"}.Select(Function(r) If(r = m.RegionName, CObj(e.ID), Nothing))
                        Insert(cn, "TBL_PHONE", New Object() {phoneId, kv.Value}.Concat(owners).Concat({number, cc}).ToList())
                    Next
                Next
            Next
        End Sub

        ''' <summary>Writes <dir>/<database name>.sqlite, the file the SQL stand-in opens for that database, when
        ''' DATASTANDIN_SQLSERVER_DIR names its folder.</summary>
        Friend Shared Sub Publish(fw As ActFramework)
            Dim dir = Environment.GetEnvironmentVariable("DATASTANDIN_SQLSERVER_DIR")
            If String.IsNullOrEmpty(dir) OrElse String.IsNullOrEmpty(fw.DatabaseName) Then Return
            IO.Directory.CreateDirectory(dir)
            Dim file = IO.Path.Combine(dir, fw.DatabaseName & ".sqlite")
            Dim tmp = file & ".new"
            If IO.File.Exists(tmp) Then IO.File.Delete(tmp)
            Using cn As New SqliteConnection("Data Source=" & tmp)
                cn.Open()
                Using tx = cn.BeginTransaction()
                    Fill(fw, cn)
                    tx.Commit()
                End Using
            End Using
            ' Replaced by rename: a reader that has the old file open keeps reading it.
            If IO.File.Exists(file) Then IO.File.Delete(file)
            IO.File.Move(tmp, file)
        End Sub
    End Class
End Namespace
