' Stand-in for System.Data.OleDb with the Jet/ACE provider (Mono's OleDb is not implemented): the
' .mdb file named by "Data Source=" is a SQLite file, run by stubs/Data's engine (SqliteEngine.vb).
' Linked as source, so these types are preferred over System.Data's.
Imports System.Data
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Imitates OleDb's connection, command and reader over the shared SQLite classes, taking the
    ''' database file from the connection string's Data Source.
    ''' </summary>
    Public Class OleDbConnection
        Inherits Global.DataStandIn.StandInConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

        Protected Overrides Function ResolvePath(ByVal ConnectionString As String) As String
            Return Global.DataStandIn.JetPath(ConnectionString)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function
    End Class

    Public Class OleDbCommand
        Inherits Global.DataStandIn.StandInCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal CommandText As String)
            Me.CommandText = CommandText
        End Sub

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub

        Public Shadows Property Connection As OleDbConnection
            Get
                Return DirectCast(DbConnection, OleDbConnection)
            End Get
            Set(ByVal value As OleDbConnection)
                DbConnection = value
            End Set
        End Property

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return DirectCast(ExecuteDbDataReader(CommandBehavior.Default), OleDbDataReader)
        End Function

        Protected Overrides Function WrapReader(ByVal Reader As SqliteDataReader) As DbDataReader
            Return New OleDbDataReader(Reader)
        End Function
    End Class

    Public Class OleDbDataReader
        Inherits Global.DataStandIn.StandInDataReader

        Friend Sub New(ByVal Reader As SqliteDataReader)
            MyBase.New(Reader)
        End Sub
    End Class

End Namespace
