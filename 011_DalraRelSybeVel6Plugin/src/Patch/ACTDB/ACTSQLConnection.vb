Namespace Patch.ACTDB
    ''' <summary>
    ''' A connection to a database on the host's SQL server. Connect reports failure through
    ''' HasAnError instead of throwing.
    ''' </summary>
    Public Class ACTSQLConnection
        Inherits ErrorHandling.BaseErrorMessage

        Private m_oACTApp As Act.UI.ActApplication
        ''' <summary>
        ''' This stays Nothing until a Connect succeeds, and a failing Connect leaves whatever it
        ''' held before untouched.
        ''' </summary>
        Private m_oSQLConnection As System.Data.SqlClient.SqlConnection

        Public Sub New(ByVal ACTApp As Act.UI.ActApplication)
            MyBase.New()
            m_oACTApp = ACTApp
        End Sub

        Public ReadOnly Property SQLConnection() As System.Data.SqlClient.SqlConnection
            Get
                Return m_oSQLConnection
            End Get
        End Property

        Public Sub Connect(ByVal sServer As String, ByVal sDatabase As String)
            ' Clearing first means the error state afterwards describes only this call.
            ClearError()
            Try
                ' The connection uses Windows authentication with the current user's account, and
                ' the server and database names are inserted exactly as given.
                Dim oConnection As New System.Data.SqlClient.SqlConnection(String.Format("Data Source={0};Initial Catalog={1};Integrated Security=SSPI", sServer, sDatabase))
                oConnection.Open()
                ' The field is assigned only after Open returns, so a connection whose Open threw
                ' is never stored.
                m_oSQLConnection = oConnection
            Catch ex As Exception
                ' The error is recorded with "server/database" as context and is not rethrown.
                SetError(ex, "{0}/{1}", sServer, sDatabase)
            End Try
        End Sub
    End Class
End Namespace
