' Stand-in for System.Data.SqlClient (no SQL Server here): the database named by "Initial Catalog"
' is a SQLite file run by stubs/Data's engine (SqliteEngine.vb, SqlServerPath: one file per database
' in DATASTANDIN_SQLSERVER_DIR, loaded from its .sql script when missing). Linked as source, so these
' types are preferred over System.Data's.
Imports System.Data
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Inherits Global.DataStandIn.StandInConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Protected Overrides Function ResolvePath(ByVal ConnectionString As String) As String
            Return Global.DataStandIn.SqlServerPath(ConnectionString)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCommand("", Me)
        End Function
    End Class

    Public Class SqlCommand
        Inherits Global.DataStandIn.StandInCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String)
            Me.CommandText = CommandText
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As SqlConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        Public Shadows Property Connection As SqlConnection
            Get
                Return DirectCast(DbConnection, SqlConnection)
            End Get
            Set(ByVal value As SqlConnection)
                DbConnection = value
            End Set
        End Property

        Public Shadows Function ExecuteReader() As SqlDataReader
            Return DirectCast(ExecuteDbDataReader(CommandBehavior.Default), SqlDataReader)
        End Function

        Protected Overrides Function WrapReader(ByVal Reader As SqliteDataReader) As DbDataReader
            Return New SqlDataReader(Reader)
        End Function
    End Class

    Public Class SqlDataReader
        Inherits Global.DataStandIn.StandInDataReader

        Friend Sub New(ByVal Reader As SqliteDataReader)
            MyBase.New(Reader)
        End Sub
    End Class

End Namespace
