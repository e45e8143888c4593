' Own code of the ACTRemote family: SQL access to the host's database, used by 013's KundenInfo page
' and 014's TipTap (ACTApplication, ImporterACT). It talks to SQL Server through
' System.Data.SqlClient; on this machine the build links stubs/Data's SqlClient over SQLite instead.
Namespace Global.DalraRel.ACTRemote

    ''' <summary>
    ''' Set Server and Database, call Connect, then query. Failures do not throw: they are kept in
    ''' ErrorMessage until the next call.
    ''' </summary>
    Public Class ACTSQL

        Private m_oConnection As System.Data.SqlClient.SqlConnection
        Private m_sErrorMessage As String = String.Empty

        Public Property Server As String = String.Empty
        Public Property Database As String = String.Empty

        Public ReadOnly Property Connection As System.Data.SqlClient.SqlConnection
            Get
                Return m_oConnection
            End Get
        End Property

        Public ReadOnly Property HasAnError As Boolean
            Get
                Return m_sErrorMessage.Length <> 0
            End Get
        End Property

        Public ReadOnly Property ErrorMessage As String
            Get
                Return m_sErrorMessage
            End Get
        End Property

        ''' <summary>
        ''' Opens a connection to Database on Server with the Windows login of the current user. An
        ''' open connection is closed first.
        ''' </summary>
        Public Sub Connect()
            m_sErrorMessage = String.Empty
            Disconnect()
            Try
                m_oConnection = New System.Data.SqlClient.SqlConnection(String.Format("Data Source={0};Initial Catalog={1};Integrated Security=SSPI", Server, Database))
                m_oConnection.Open()
            Catch ex As Exception
                m_sErrorMessage = String.Format("Unable to connect to the database '{0}' on the server '{1}'.", Database, Server) & vbNewLine & ex.Message
                m_oConnection = Nothing
            End Try
        End Sub

        Public Function IsConnected() As Boolean
            Return m_oConnection IsNot Nothing AndAlso m_oConnection.State = ConnectionState.Open
        End Function

        ''' <summary>
        ''' The caller reads and closes the reader; the connection stays open. Nothing on failure.
        ''' </summary>
        Public Function GetSQLQueryAsDataReader(ByVal Query As String) As IDataReader
            m_sErrorMessage = String.Empty
            If Not IsConnected() Then
                m_sErrorMessage = "There is no open connection to the database."
                Return Nothing
            End If
            Try
                Using oCommand As New System.Data.SqlClient.SqlCommand(Query, m_oConnection)
                    Return oCommand.ExecuteReader()
                End Using
            Catch ex As Exception
                m_sErrorMessage = String.Format("Unable to run the query '{0}'.", Query) & vbNewLine & ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The first column of the first row as text; empty when the query returns no row or NULL.
        ''' </summary>
        Public Function GetSQLQueryAsString(ByVal Query As String) As String
            Dim oReader As IDataReader = GetSQLQueryAsDataReader(Query)
            If oReader Is Nothing Then Return String.Empty
            Try
                If oReader.Read() AndAlso Not oReader.IsDBNull(0) Then Return oReader.GetValue(0).ToString()
                Return String.Empty
            Catch ex As Exception
                m_sErrorMessage = String.Format("Unable to read the result of the query '{0}'.", Query) & vbNewLine & ex.Message
                Return String.Empty
            Finally
                oReader.Close()
            End Try
        End Function

        Public Sub Disconnect()
            If m_oConnection Is Nothing Then Exit Sub
            Try
                m_oConnection.Close()
            Catch ex As Exception
                m_sErrorMessage = ex.Message
            End Try
            m_oConnection = Nothing
        End Sub

    End Class

End Namespace
