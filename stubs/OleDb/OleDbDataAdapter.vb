' Stand-in for System.Data.OleDb.OleDbDataAdapter and OleDbCommandBuilder over SQLite (see
' OleDbConnection.vb).
Imports Mono.Data.Sqlite

Public Class OleDbDataAdapter
    Public ReadOnly Property SelectCommand As OleDbCommand
    Friend BuildCommands As Boolean

    Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
        SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
    End Sub

    Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
        Return OleDbConnection.Run(Function() Inner().Fill(dataSet, srcTable))
    End Function

    Public Function Update(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
        Return OleDbConnection.Run(Function() Inner().Update(dataSet, srcTable))
    End Function

    ''' <summary>
    ''' Built at each call, so parameters added after construction are sent too.
    ''' </summary>
    Private Function Inner() As SqliteDataAdapter
        Dim adapter As New SqliteDataAdapter(SelectCommand.ToSqlite())
        If BuildCommands Then
            Dim builder As New SqliteCommandBuilder(adapter)
        End If
        Return adapter
    End Function
End Class

''' <summary>
''' Gives the adapter insert, update and delete commands made from its select query.
''' </summary>
Public Class OleDbCommandBuilder
    Public Sub New(ByVal adapter As OleDbDataAdapter)
        adapter.BuildCommands = True
    End Sub
End Class
