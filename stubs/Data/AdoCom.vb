' Stand-in for the ADOX, ADODB and JRO COM libraries (Jet's catalog, connection and compaction)
' over stubs/Data's SQLite engine (SqliteEngine.vb): called members only. A Jet type is kept as the
' declared SQL type of its column, so a table read back reports the ADOX types it was made with.
Imports System.Collections.Generic
Imports Mono.Data.Sqlite

Namespace Global.ADOX

    ''' <summary>
    ''' Imitates ADOX, ADODB and JRO over SQLite files. A Catalog takes its file from a Jet
    ''' connection string. Tables reads the table list, columns and primary-key columns from
    ''' SQLite's schema each time it is asked for. Tables.Append runs the CREATE TABLE statement
    ''' built from a Table. Jet types map to SQL type names through one table in both directions.
    ''' </summary>
    Public Enum DataTypeEnum As Integer
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adUnsignedInt = 19
        adBigInt = 20
        adUnsignedBigInt = 21
        adGUID = 72
        adChar = 129
        adWChar = 130
        adVarChar = 200
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum

    Public Enum ColumnAttributesEnum As Integer
        adColFixed = 1
        adColNullable = 2
    End Enum

    Public Enum KeyTypeEnum As Integer
        adKeyPrimary = 1
        adKeyForeign = 2
        adKeyUnique = 3
    End Enum

    Public Class Catalog
        Private m_sPath As String
        Private m_oConnection As Object

        ''' <summary>Creates the database file of a Jet connection string; it must not exist yet.</summary>
        Public Function Create(ByVal ConnectString As String) As Object
            Dim sPath As String = Global.DataStandIn.JetPath(ConnectString)
            If IO.File.Exists(sPath) Then Throw New IO.IOException(String.Format("Database '{0}' already exists.", sPath))
            Global.DataStandIn.OpenFile(sPath, False).Dispose()
            m_sPath = sPath
            ' Returns Nothing and leaves ActiveConnection unset, unlike ADOX, whose Create returns
            ' the new database's open connection as ActiveConnection.
            Return Nothing
        End Function

        ''' <summary>An open ADODB.Connection or a Jet connection string.</summary>
        Public Property ActiveConnection As Object
            Get
                Return m_oConnection
            End Get
            Set(ByVal value As Object)
                Dim oConnection As Global.ADODB.Connection = TryCast(value, Global.ADODB.Connection)
                m_sPath = Global.DataStandIn.JetPath(If(oConnection Is Nothing, CStr(value), oConnection.ConnectionString))
                m_oConnection = value
            End Set
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                If m_sPath Is Nothing Then Throw New InvalidOperationException("The catalog has no active connection.")
                Return New Tables(m_sPath)
            End Get
        End Property
    End Class

    Public Class CatalogClass
        Inherits Catalog
    End Class

    ''' <summary>The tables of the database file, read when the catalog is asked for them.</summary>
    Public Class Tables
        Inherits System.Collections.ObjectModel.Collection(Of Table)

        Private ReadOnly m_sPath As String

        Friend Sub New(ByVal Path As String)
            m_sPath = Path
            Using oConnection As SqliteConnection = Global.DataStandIn.OpenFile(Path, True)
                Dim sNames As New List(Of String)
                Using oCommand As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name", oConnection)
                    Using r As SqliteDataReader = oCommand.ExecuteReader()
                        While r.Read()
                            sNames.Add(r.GetString(0))
                        End While
                    End Using
                End Using
                For Each sName As String In sNames
                    Dim oTable As New Table With {.Name = sName}
                    Using oCommand As New SqliteCommand("PRAGMA table_info([" & sName.Replace("]", "]]") & "])", oConnection)
                        Using r As SqliteDataReader = oCommand.ExecuteReader()
                            While r.Read()
                                oTable.Columns.Append(Column.FromDeclaration(CStr(r("name")), CStr(r("type")), CLng(r("notnull")) = 0))
                                If CLng(r("pk")) > 0 Then oTable.Keys.Append("PK_" & CStr(r("name")), KeyTypeEnum.adKeyPrimary, CStr(r("name")))
                            End While
                        End Using
                    End Using
                    MyBase.InsertItem(Count, oTable)
                Next
            End Using
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal Index As Object) As Table
            Get
                If TypeOf Index Is String Then
                    For Each oTable As Table In Me
                        If String.Compare(oTable.Name, CStr(Index), True) = 0 Then Return oTable
                    Next
                    Throw New ArgumentException(String.Format("Table '{0}' not found.", Index))
                End If
                Return MyBase.Item(CInt(Index))
            End Get
        End Property

        ''' <summary>Creates the table in the database file.</summary>
        Public Sub Append(ByVal Item As Object)
            Dim oTable As Table = DirectCast(Item, Table)
            Global.DataStandIn.Execute(m_sPath, oTable.ToCreateStatement())
            MyBase.InsertItem(Count, oTable)
        End Sub
    End Class

    Public Class Table
        Public Property Name As String = ""
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property Keys As New Keys

        Friend Function ToCreateStatement() As String
            Dim sParts As New List(Of String)
            For Each oColumn As Column In Columns
                sParts.Add(String.Format("[{0}] {1}{2}", oColumn.Name, oColumn.Declaration,
                    If((oColumn.Attributes And ColumnAttributesEnum.adColNullable) <> 0, "", " NOT NULL")))
            Next
            For Each oKey As Key In Keys
                ' Any key that is not primary becomes UNIQUE on one column, so adKeyForeign adds
                ' no foreign key here, unlike ADOX, whose keys hold several columns and a related
                ' table.
                sParts.Add(String.Format("{0} ([{1}])", If(oKey.Type = KeyTypeEnum.adKeyPrimary, "PRIMARY KEY", "UNIQUE"), oKey.Column))
            Next
            Return String.Format("CREATE TABLE [{0}] ({1})", Name, String.Join(", ", sParts))
        End Function
    End Class

    Public Class Columns
        Inherits System.Collections.ObjectModel.Collection(Of Column)

        Public Sub Append(ByVal Item As Object, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            If TypeOf Item Is String Then Item = New Column With {.Name = CStr(Item), .Type = Type, .DefinedSize = DefinedSize}
            Add(DirectCast(Item, Column))
        End Sub
    End Class

    Public Class Column
        ' The declared SQL type of each Jet type; SQLite keeps it, Mono.Data.Sqlite reads values by it.
        Private Shared ReadOnly s_Declarations As New Dictionary(Of DataTypeEnum, String) From {
            {DataTypeEnum.adSmallInt, "SMALLINT"}, {DataTypeEnum.adInteger, "INT"}, {DataTypeEnum.adSingle, "SINGLE"},
            {DataTypeEnum.adDouble, "DOUBLE"}, {DataTypeEnum.adCurrency, "CURRENCY"}, {DataTypeEnum.adDate, "DATETIME"},
            {DataTypeEnum.adBoolean, "BIT"}, {DataTypeEnum.adUnsignedInt, "UNSIGNEDINT"}, {DataTypeEnum.adBigInt, "BIGINT"},
            {DataTypeEnum.adUnsignedBigInt, "UNSIGNEDBIGINT"}, {DataTypeEnum.adGUID, "GUID"}, {DataTypeEnum.adChar, "CHAR"},
            {DataTypeEnum.adWChar, "NCHAR"}, {DataTypeEnum.adVarChar, "VARCHAR"}, {DataTypeEnum.adVarWChar, "NVARCHAR"},
            {DataTypeEnum.adLongVarWChar, "NTEXT"}}

        Public Property Name As String = ""
        Public Property Type As DataTypeEnum = DataTypeEnum.adVarWChar
        Public Property DefinedSize As Integer
        Public Property Attributes As ColumnAttributesEnum

        Friend ReadOnly Property Declaration As String
            Get
                Dim sType As String = s_Declarations(Type)
                If DefinedSize > 0 AndAlso sType.EndsWith("CHAR") Then sType &= "(" & DefinedSize & ")"
                Return sType
            End Get
        End Property

        Friend Shared Function FromDeclaration(ByVal Name As String, ByVal Declaration As String, ByVal Nullable As Boolean) As Column
            Dim oColumn As New Column With {.Name = Name, .Attributes = If(Nullable, ColumnAttributesEnum.adColNullable, 0)}
            Dim i As Integer = Declaration.IndexOf("("c)
            If i > 0 Then
                oColumn.DefinedSize = CInt(Declaration.Substring(i + 1).TrimEnd(")"c))
                Declaration = Declaration.Substring(0, i)
            End If
            For Each oPair In s_Declarations
                If String.Compare(oPair.Value, Declaration.Trim(), True) = 0 Then oColumn.Type = oPair.Key
            Next
            Return oColumn
        End Function
    End Class

    Public Class Keys
        Inherits System.Collections.ObjectModel.Collection(Of Key)

        Public Sub Append(ByVal Item As Object, Optional ByVal Type As KeyTypeEnum = KeyTypeEnum.adKeyPrimary, Optional ByVal Column As Object = Nothing)
            Add(New Key With {.Name = CStr(Item), .Type = Type, .Column = CStr(Column)})
        End Sub
    End Class

    Public Class Key
        Public Property Name As String = ""
        Public Property Type As KeyTypeEnum
        Public Property Column As String = ""
    End Class

End Namespace

Namespace Global.ADODB

    Public Enum CommandTypeEnum As Integer
        adCmdText = 1
    End Enum

    Public Enum ObjectStateEnum As Integer
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class Connection
        Friend Inner As System.Data.OleDb.OleDbConnection

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Inner Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>
        ''' A second Open replaces Inner without error, unlike ADODB, which raises an error on an
        ''' already open connection.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "")
            If ConnectionString.Length > 0 Then Me.ConnectionString = ConnectionString
            Dim oConnection As New System.Data.OleDb.OleDbConnection(Me.ConnectionString)
            oConnection.Open()
            Inner = oConnection
        End Sub

        Public Sub Close()
            If Inner Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Inner.Close()
            Inner = Nothing
        End Sub
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText

        ''' <summary>
        ''' Runs as a non-query whatever CommandType says and returns Nothing, unlike ADODB, whose
        ''' Execute returns a Recordset.
        ''' </summary>
        Public Function Execute() As Object
            If ActiveConnection Is Nothing OrElse ActiveConnection.Inner Is Nothing Then Throw New InvalidOperationException("The command has no open connection.")
            Using oCommand As New System.Data.OleDb.OleDbCommand(CommandText, ActiveConnection.Inner)
                oCommand.ExecuteNonQuery()
            End Using
            Return Nothing
        End Function
    End Class

End Namespace

Namespace Global.JRO

    Public Class JetEngine
        ''' <summary>Writes a compacted copy of the source database to the destination, which must not exist.</summary>
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
            ' Only Data Source is read, so other keys such as the Jet engine type are ignored,
            ' unlike JRO, which can change the file format while compacting.
            Dim sSource As String = Global.DataStandIn.JetPath(SourceConnection)
            Dim sDestination As String = Global.DataStandIn.JetPath(Destconnection)
            If Not IO.File.Exists(sSource) Then Throw New IO.FileNotFoundException(String.Format("Could not find file '{0}'.", sSource), sSource)
            If IO.File.Exists(sDestination) Then Throw New IO.IOException(String.Format("Database '{0}' already exists.", sDestination))
            IO.File.Copy(sSource, sDestination)
            Global.DataStandIn.Execute(sDestination, "VACUUM")
        End Sub
    End Class

End Namespace
