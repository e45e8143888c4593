' Stand-in engine for the database engines Mono lacks (Jet/ACE behind OleDb, ADOX, ADODB, JRO, and
' SQL Server behind SqlClient): one SQLite engine (Mono.Data.Sqlite over libsqlite3) with only the
' dialect rewrites the files' SQL needs. A database file that is missing is loaded from the plain
' SQL script of the same name (X.mdb <- X.sql) when one lies beside it.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.DataStandIn

    ''' <summary>
    ''' Runs the OleDb and SqlClient imitations on SQLite. The module turns connection strings into
    ''' file paths and opens a file, creating it from a same-named .sql script when one exists. It
    ''' also rewrites Jet and T-SQL literals. StandInConnection holds one open SQLite connection,
    ''' and StandInCommand rewrites its text and binds parameters by name on that connection, so the
    ''' connection must be opened first. StandInDataReader passes SQLite's reader through.
    ''' </summary>
    Public Module SqliteEngine

        ''' <summary>Reads one key of a connection string ("Data Source", "Initial Catalog", ...).</summary>
        Public Function GetKey(ByVal ConnectionString As String, ByVal ParamArray Keys() As String) As String
            For Each sPart As String In If(ConnectionString, "").Split(";"c)
                Dim i As Integer = sPart.IndexOf("="c)
                If i < 0 Then Continue For
                For Each sKey As String In Keys
                    If String.Compare(sPart.Substring(0, i).Trim(), sKey, True) = 0 Then Return sPart.Substring(i + 1).Trim().Trim(""""c)
                Next
            Next
            Return ""
        End Function

        ''' <summary>The database file of a Jet connection string (Data Source=path).</summary>
        Public Function JetPath(ByVal ConnectionString As String) As String
            Dim sPath As String = GetKey(ConnectionString, "Data Source")
            If sPath.Length = 0 Then Throw New ArgumentException("The connection string names no Data Source.")
            Return sPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' The file of a SQL Server database: DATASTANDIN_SQLSERVER_DIR (else the program's folder)
        ''' holds one file per database, "Initial Catalog".sqlite, loaded from "Initial Catalog".sql.
        ''' </summary>
        Public Function SqlServerPath(ByVal ConnectionString As String) As String
            Dim sDatabase As String = GetKey(ConnectionString, "Initial Catalog", "Database")
            If sDatabase.Length = 0 Then Throw New ArgumentException("The connection string names no database.")
            Dim sDir As String = Environment.GetEnvironmentVariable("DATASTANDIN_SQLSERVER_DIR")
            If String.IsNullOrEmpty(sDir) Then sDir = AppDomain.CurrentDomain.BaseDirectory
            Return IO.Path.Combine(sDir, sDatabase & ".sqlite")
        End Function

        ''' <summary>Opens the file; a missing file is created, from its .sql script where there is one.</summary>
        Public Function OpenFile(ByVal Path As String, ByVal MustExist As Boolean) As SqliteConnection
            Dim sScript As String = IO.Path.ChangeExtension(Path, ".sql")
            Dim bLoad As Boolean = Not IO.File.Exists(Path) AndAlso IO.File.Exists(sScript)
            If MustExist AndAlso Not bLoad AndAlso Not IO.File.Exists(Path) Then
                Throw New IO.FileNotFoundException(String.Format("Could not find file '{0}'.", Path), Path)
            End If
            Dim oConnection As New SqliteConnection("Data Source=" & Path & ";Version=3")
            oConnection.Open()
            If bLoad Then
                Using oCommand As New SqliteCommand(IO.File.ReadAllText(sScript), oConnection)
                    oCommand.ExecuteNonQuery()
                End Using
            End If
            Return oConnection
        End Function

        Public Sub Execute(ByVal Path As String, ByVal Sql As String)
            Using oConnection As SqliteConnection = OpenFile(Path, False)
                Using oCommand As New SqliteCommand(Rewrite(Sql), oConnection)
                    oCommand.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>Jet/T-SQL to SQLite: #date# literals, N'text', the dbo. schema.</summary>
        Public Function Rewrite(ByVal Sql As String) As String
            Sql = Regex.Replace(Sql, "#(\d{4}-\d{2}-\d{2}(?: \d{2}:\d{2}(?::\d{2})?)?)#", "'$1'")
            Sql = Regex.Replace(Sql, "(?<![\w'])N'", "'")
            Return Regex.Replace(Sql, "\b(?:\[dbo\]|dbo)\.", "", RegexOptions.IgnoreCase)
        End Function

    End Module

    ''' <summary>A connection over one SQLite file; the file comes from the connection string.</summary>
    Public MustInherit Class StandInConnection
        Inherits DbConnection

        Private m_sConnectionString As String = ""
        Friend Inner As SqliteConnection

        Protected MustOverride Function ResolvePath(ByVal ConnectionString As String) As String

        Public Overrides Property ConnectionString As String
            Get
                Return m_sConnectionString
            End Get
            Set(ByVal value As String)
                m_sConnectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(ResolvePath(m_sConnectionString))
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                ' Gives the database file's path here, unlike SqlConnection, whose DataSource is
                ' the server name.
                Return ResolvePath(m_sConnectionString)
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' Gives the SQLite version even when closed, unlike SqlConnection and
                ' OleDbConnection, which throw InvalidOperationException on a closed connection.
                Return "SQLite " & SqliteConnection.SQLiteVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Overrides Sub Open()
            If Inner IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Inner = OpenFile(ResolvePath(m_sConnectionString), True)
        End Sub

        Public Overrides Sub Close()
            If Inner Is Nothing Then Exit Sub
            Inner.Dispose()
            Inner = Nothing
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            ' Switching databases is refused here, unlike SqlConnection.ChangeDatabase, which
            ' moves an open connection to the named database.
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' The isolation level is ignored. A closed connection fails here on a null Inner,
            ' where the providers throw InvalidOperationException.
            Return Inner.BeginTransaction()
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A command run on the connection's SQLite file after the dialect rewrites.</summary>
    Public MustInherit Class StandInCommand
        Inherits DbCommand

        Private m_oParameters As New StandInParameterCollection

        Public Overrides Property CommandText As String = ""
        ''' <summary>
        ''' CommandTimeout and CommandType are stored but never used, so every command runs as text
        ''' with no time limit and a stored-procedure type is not honoured as it is in SqlClient.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbConnection As DbConnection
        ''' <summary>
        ''' The transaction set here is not passed to SQLite, so statements join whatever
        ''' transaction is open on the connection, while SqlClient requires the command's
        ''' Transaction to match.
        ''' </summary>
        Protected Overrides Property DbTransaction As DbTransaction

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return m_oParameters
            End Get
        End Property

        Private Function CreateInner() As SqliteCommand
            Dim oConnection As StandInConnection = TryCast(DbConnection, StandInConnection)
            If oConnection Is Nothing OrElse oConnection.Inner Is Nothing Then Throw New InvalidOperationException("The command needs an open connection.")
            Dim oCommand As New SqliteCommand(Rewrite(CommandText), oConnection.Inner)
            For Each oParameter As StandInParameter In m_oParameters
                Dim sName As String = oParameter.ParameterName
                If Not String.IsNullOrEmpty(sName) AndAlso Not "@:$".Contains(sName(0)) Then sName = "@" & sName
                ' Only name and value are bound, so Direction, DbType and Size are ignored and
                ' output parameters get no value back, unlike SqlClient.
                oCommand.Parameters.Add(New SqliteParameter(sName, If(oParameter.Value, DBNull.Value)))
            Next
            Return oCommand
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using oCommand As SqliteCommand = CreateInner()
                Return oCommand.ExecuteNonQuery()
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using oCommand As SqliteCommand = CreateInner()
                Return oCommand.ExecuteScalar()
            End Using
        End Function

        Protected MustOverride Function WrapReader(ByVal Reader As SqliteDataReader) As DbDataReader

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return WrapReader(CreateInner().ExecuteReader(behavior))
        End Function

        ''' <summary>
        ''' Cancel and Prepare do nothing here, so a running statement cannot be stopped.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New StandInParameter
        End Function
    End Class

    ''' <summary>A reader over SQLite's reader.</summary>
    Public Class StandInDataReader
        Inherits DbDataReader

        Private ReadOnly m_oInner As SqliteDataReader

        Public Sub New(ByVal Inner As SqliteDataReader)
            m_oInner = Inner
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return m_oInner.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return m_oInner.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return m_oInner.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return m_oInner.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Sub Close()
            m_oInner.Close()
        End Sub
        Public Overrides Function Read() As Boolean
            Return m_oInner.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return m_oInner.NextResult()
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To m_oInner.FieldCount - 1
                If String.Compare(m_oInner.GetName(i), name, True) = 0 Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function
        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return m_oInner.GetName(ordinal)
        End Function
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return m_oInner.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return m_oInner.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return m_oInner.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function
        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return m_oInner.IsDBNull(ordinal)
        End Function
        ''' <summary>
        ''' Typed getters here convert the stored value with Convert, so text such as "12" reads as
        ''' a number, where SqlClient and OleDb readers throw InvalidCastException for a value of
        ''' another type.
        ''' </summary>
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function
        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function
        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_oInner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function
        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return m_oInner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function
        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function
        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function
        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function
        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Dim oValue As Object = GetValue(ordinal)
            Return If(TypeOf oValue Is Guid, DirectCast(oValue, Guid), New Guid(oValue.ToString()))
        End Function
        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function
        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function
        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function
        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return m_oInner.GetSchemaTable()
        End Function
    End Class

    Public Class StandInParameter
        Inherits DbParameter

        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean = True
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public Class StandInParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly m_oList As New List(Of DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return m_oList.Count
            End Get
        End Property
        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return m_oList
            End Get
        End Property
        Public Overrides Function Add(ByVal value As Object) As Integer
            m_oList.Add(DirectCast(value, DbParameter))
            Return m_oList.Count - 1
        End Function
        Public Overrides Sub AddRange(ByVal values As Array)
            For Each o As Object In values
                Add(o)
            Next
        End Sub
        Public Overrides Sub Clear()
            m_oList.Clear()
        End Sub
        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return m_oList.Contains(TryCast(value, DbParameter))
        End Function
        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function
        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            DirectCast(m_oList, ICollection).CopyTo(array, index)
        End Sub
        Public Overrides Function GetEnumerator() As IEnumerator
            Return m_oList.GetEnumerator()
        End Function
        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return m_oList.IndexOf(TryCast(value, DbParameter))
        End Function
        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return m_oList.FindIndex(Function(p) String.Compare(p.ParameterName, parameterName, True) = 0)
        End Function
        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            m_oList.Insert(index, DirectCast(value, DbParameter))
        End Sub
        Public Overrides Sub Remove(ByVal value As Object)
            m_oList.Remove(DirectCast(value, DbParameter))
        End Sub
        Public Overrides Sub RemoveAt(ByVal index As Integer)
            m_oList.RemoveAt(index)
        End Sub
        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            m_oList.RemoveAt(IndexOf(parameterName))
        End Sub
        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return m_oList(index)
        End Function
        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return m_oList(IndexOf(parameterName))
        End Function
        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            m_oList(index) = value
        End Sub
        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            m_oList(IndexOf(parameterName)) = value
        End Sub
    End Class

End Namespace
