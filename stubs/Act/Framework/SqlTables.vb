' Stand-in for the CRM host's SQL database: the host's tables (TBL_CONTACT, TBL_PHONE, TBL_SYSTABLE,
' TBL_SYSCOLUMN, ...) written as a plain SQL script from the same in-memory data, for the SQL
' stand-in (stubs/Data) that builds its database file from <database name>.sql.

Imports Act.Framework.MutableEntities

Namespace Act.Framework
    Friend Class SqlTables
        Private Shared Function Q(v As Object) As String
            If v Is Nothing Then Return "NULL"
            If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
            If TypeOf v Is Integer OrElse TypeOf v Is Decimal Then Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
            If TypeOf v Is DateTime Then Return "'" & CDate(v).ToString("yyyy-MM-dd HH:mm:ss") & "'"
            Return "'" & v.ToString().Replace("'", "''") & "'"
        End Function

        Private Shared Function SqlType(f As MutableEntityFieldDescriptor) As String
            Dim t = f.PropertyType
            If t Is GetType(Boolean) Then Return "BIT"
            If t Is GetType(Integer) Then Return "INT"
            If t Is GetType(Nullable(Of DateTime)) Then Return "DATETIME"
            If t Is GetType(Decimal) Then Return "REAL"
            Return "NVARCHAR(" & If(f.Length > 0, f.Length, 255) & ")"
        End Function

        ''' <summary>The script: one table per region (id column <REGION>ID), the phone numbers, and the table/column catalogue.</summary>
        Friend Shared Function Script(fw As ActFramework) As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine("CREATE TABLE TBL_SYSTABLE (TABLEID INT, TABLENAME NVARCHAR(64));")
            sb.AppendLine("CREATE TABLE TBL_SYSCOLUMN (COLUMNID INT, TABLEID INT, COLUMNNAME NVARCHAR(64), DISPLAYNAME NVARCHAR(64), DATATYPEID INT, REF_TYPEID INT, LENGTH INT);")
            sb.AppendLine("CREATE TABLE TBL_PHONE (PHONEID INT, TYPEID INT, CONTACTID GUID, COMPANYID GUID, GROUPID GUID, OPPORTUNITYID GUID, NUMBERDISPLAY NVARCHAR(64), COUNTRYCODE NVARCHAR(8));")
            sb.AppendLine("CREATE TABLE TBL_SECONDARY (CONTACTID GUID, SECONDARYID GUID);")
            Dim tableId = 0, columnId = 0, phoneId = 0
            For Each m In fw.Managers()
                tableId += 1
                Dim table = "TBL_" & m.RegionName.ToUpperInvariant()
                Dim idColumn = m.RegionName.ToUpperInvariant() & "ID"
                sb.AppendLine(String.Format("INSERT INTO TBL_SYSTABLE VALUES ({0}, '{1}');", tableId, table))
                Dim cols As New List(Of String) From {idColumn & " GUID"}
                Dim phoneTypes As New Dictionary(Of String, Integer)
                For Each f In m.Fields
                    columnId += 1
                    cols.Add(f.ColumnName & " " & SqlType(f))
                    If f.IsPhoneField Then phoneTypes(f.Name) = columnId
                    sb.AppendLine(String.Format("INSERT INTO TBL_SYSCOLUMN VALUES ({0}, {1}, {2}, {3}, {4}, {5}, {6});", columnId, tableId, Q(f.ColumnName), Q(f.DisplayName), CInt(f.ACTFieldType), If(f.IsPhoneField, columnId.ToString(), "NULL"), f.Length))
                Next
                If m.RegionName = "Contact" Then cols.AddRange({"TYPENUM INT", "ISPRIVATE BIT", "MANAGEUSERID GUID"})
                sb.AppendLine("CREATE TABLE " & table & " (" & String.Join(", ", cols) & ");")
                For Each e In m.Records
                    Dim vals As New List(Of String) From {Q(e.ID.ToString())}
                    vals.AddRange(m.Fields.Select(Function(f) Q(f.GetValue(e))))
                    If m.RegionName = "Contact" Then vals.AddRange({"0", "0", Q(If(fw.CurrentUser Is Nothing, Nothing, fw.CurrentUser.ID.ToString()))})
                    sb.AppendLine("INSERT INTO " & table & " VALUES (" & String.Join(", ", vals) & ");")
                    For Each kv In phoneTypes
                        Dim number = CStr(m.GetMutableEntityFieldDescriptor(kv.Key, False).GetValue(e))
                        If String.IsNullOrWhiteSpace(number) Then Continue For
                        phoneId += 1
                        Dim cc = If(number.StartsWith("+"), New String(number.Substring(1).TakeWhile(Function(c) Char.IsDigit(c)).ToArray()), "")
                        Dim owner = {"Contact", "Company", "Group", "Opportunity"}.Select(Function(r) If(r = m.RegionName, Q(e.ID.ToString()), "NULL")).ToArray()
                        sb.AppendLine(String.Format("INSERT INTO TBL_PHONE VALUES ({0}, {1}, {2}, {3}, {4}, {5}, {6}, {7});", phoneId, kv.Value, owner(0), owner(1), owner(2), owner(3), Q(number), Q(cc)))
                    Next
                Next
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Writes <dir>/<database name>.sql for the SQL stand-in when DATASTANDIN_SQLSERVER_DIR names its folder;
        ''' the old database file there is removed so that the next connection builds it from the script.</summary>
        Friend Shared Sub Publish(fw As ActFramework)
            Dim dir = Environment.GetEnvironmentVariable("DATASTANDIN_SQLSERVER_DIR")
            If String.IsNullOrEmpty(dir) OrElse String.IsNullOrEmpty(fw.DatabaseName) Then Return
            IO.Directory.CreateDirectory(dir)
            IO.File.WriteAllText(IO.Path.Combine(dir, fw.DatabaseName & ".sql"), Script(fw))
            Dim db = IO.Path.Combine(dir, fw.DatabaseName & ".sqlite")
            If IO.File.Exists(db) Then IO.File.Delete(db)
        End Sub
    End Class
End Namespace
