' Stand-in for System.Data.OleDb.OleDbCommand over SQLite (see OleDbConnection.vb).
Imports Mono.Data.Sqlite

Public Class OleDbCommand
    Public Property CommandText As String
    Public Property Connection As OleDbConnection
    Public ReadOnly Property Parameters As New List(Of OleDbParameter)

    Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public Function ExecuteNonQuery() As Integer
        Return OleDbConnection.Run(Function() ToSqlite().ExecuteNonQuery())
    End Function

    ''' <summary>
    ''' The Access SQL translated for SQLite, with the parameters in order for its ? placeholders.
    ''' </summary>
    Friend Function ToSqlite() As SqliteCommand
        Dim command As New SqliteCommand(AccessSql.ToSqlite(CommandText), Connection.Inner)
        For Each p As OleDbParameter In Parameters
            command.Parameters.Add(New SqliteParameter With {.Value = p.Value})
        Next
        Return command
    End Function
End Class

Public Class OleDbParameter
    Public Property ParameterName As String
    Public Property Value As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        ParameterName = name
        Me.Value = value
    End Sub
End Class

''' <summary>
''' Unlike the public OleDbException, which is sealed, has no public constructor and carries an
''' Errors collection, this one only wraps a message and an inner exception.
''' </summary>
Public Class OleDbException
    Inherits System.Data.Common.DbException

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
