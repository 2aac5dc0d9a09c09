' Stand-in for System.Data.OleDb with the Microsoft.Jet.OLEDB.4.0 provider, which Mono does not
' have. It keeps only the members dbFunctions calls and hands the work on to SQLite through
' Mono.Data.Sqlite: the file named by Data Source is an SQLite database.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Public Class OleDbConnection

    Private _connectionString As String
    Friend Inner As SqliteConnection

    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
        Me.ConnectionString = connectionString
    End Sub

    ''' <summary>
    ''' "Provider=...;Data Source=path". A missing file fails on Open, as it does under Jet.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(ByVal value As String)
            _connectionString = value
            Dim parts As New DbConnectionStringBuilder With {.ConnectionString = value}
            Inner = New SqliteConnection(String.Format("Data Source={0};FailIfMissing=True", parts("Data Source")))
        End Set
    End Property

    Public Sub Open()
        Run(Sub() Inner.Open())
    End Sub

    Public Sub Close()
        Inner.Close()
    End Sub

    Public Function GetSchema(ByVal collectionName As String) As DataTable
        Return Run(Function() Inner.GetSchema(collectionName))
    End Function

    Public Function GetSchema(ByVal collectionName As String, ByVal restrictionValues As String()) As DataTable
        Return Run(Function() Inner.GetSchema(collectionName, restrictionValues))
    End Function

    ''' <summary>
    ''' Every database failure comes out as an OleDbException, so the callers' own error branches run.
    ''' </summary>
    Friend Shared Function Run(Of T)(ByVal work As Func(Of T)) As T
        Try
            Return work()
        Catch ex As DbException
            Throw New OleDbException(ex.Message, ex)
        End Try
    End Function

    Friend Shared Sub Run(ByVal work As Action)
        Run(Function()
                work()
                Return True
            End Function)
    End Sub
End Class
