Imports System
Imports System.Data
Imports OleDb
Imports System.Configuration
Imports System.Windows.Forms
Imports System.Xml

Public Class dbFunctions

    Dim dbConnection As OleDb.OleDbConnection
    Dim dbAdapter As OleDb.OleDbDataAdapter
    Dim dbDataset As DataSet
    Public Shared ConfigLocation As String = "c:\pelvirio\config.xml"
    Private Shared PCCFolderName As String = "" ' Must be 3 or 4 alphanumeric characters.
    Public Shared RetrieveDelayAmount As Short = 200
    Private Shared intCacheModeTimeSpan As TimeSpan

    Public Sub New()
        Init()
    End Sub

    Public Sub New(ByVal PCC As String)
        ' A 4-character code with a leading zero is cut to 3 characters, so "0ABC" becomes "ABC".
        ' This runs before Init so the folder name is set before the path is resolved.
        If PCC.Length = 4 And PCC.StartsWith("0") Then PCC = PCC.Substring(1)
        PCCFolderName = PCC
        Init()
    End Sub

    Private Sub Init()
        ' Clearing the shared path makes the next read of ConnectionPath reload the config file
        ' and re-resolve it with the current shared PCCFolderName.
        _connectionPath = String.Empty
        dbConnection = New OleDb.OleDbConnection()
        dbConnection.ConnectionString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", ConnectionPath)
    End Sub


    Public Shared Property CacheModeTimeSpan() As TimeSpan
        Get
            Return intCacheModeTimeSpan
        End Get
        Set(ByVal value As TimeSpan)
            intCacheModeTimeSpan = value
        End Set
    End Property


    Private Shared _connectionPath As String 'Only load it once.
    ''' <summary>
    ''' The path to the database, read from the configuration file.
    ''' </summary>
    Public Shared Property ConnectionPath() As String
        Get
            ' Not sure if this is much effective....
            If String.IsNullOrEmpty(_connectionPath) Then
                Dim config As New XmlDocument

                config.Load(dbFunctions.ConfigLocation)
                Dim isCacheMode As XmlNode
                isCacheMode = config.SelectSingleNode("//PNRWatcher/CacheMode")
                ' Cache mode is on only when the text is exactly "true". The minutes come from the
                ' Minutes attribute, so Minutes="15" gives a 15-minute span; without it the span stays.
                If Not isCacheMode Is Nothing AndAlso isCacheMode.InnerText = "true" Then
                    Dim cacheMinutes As String = isCacheMode.SelectSingleNode("@Minutes")?.InnerText
                    If Not String.IsNullOrEmpty(cacheMinutes) Then
                        CacheModeTimeSpan = TimeSpan.FromMinutes(CDbl(cacheMinutes))
                    End If
                End If

                Dim _retrieveDelayNode As XmlNode
                _retrieveDelayNode = config.SelectSingleNode("//PNRWatcher/RetrieveDelay")
                If Not _retrieveDelayNode Is Nothing Then
                    ' The value must be a whole number from -32768 to 32767. Anything else throws
                    ' out of the getter.
                    RetrieveDelayAmount = Short.Parse(_retrieveDelayNode.InnerText)
                End If
                Dim _dbPath As String = config.SelectSingleNode("//PNRWatcher/DBPath").InnerXml

                ' A value ending in .mdb, in any case, is used as the full file path, and the PCC
                ' folder is not checked.
                If _dbPath.ToUpper.EndsWith(".MDB") Then
                    _connectionPath = _dbPath
                Else ' if string.
                    _dbPath = System.IO.Path.Combine(_dbPath, "PNRWatcher.mdb")
                    ' With DBPath "C:\data" and PCC "ABC" this tests "C:\data\ABC\PNRWatcher.mdb",
                    ' falling back to "C:\data\PNRWatcher.mdb". An empty PCC gives the fallback
                    ' path itself.
                    Dim pccFolderPath As String = System.IO.Path.Combine(System.IO.Path.Combine(IO.Path.GetDirectoryName(_dbPath), PCCFolderName), System.IO.Path.GetFileName(_dbPath))
                    If IO.File.Exists(pccFolderPath) Then
                        _connectionPath = pccFolderPath
                    Else
                        _connectionPath = _dbPath
                    End If
                End If
            End If
            Return _connectionPath
        End Get
        Set(ByVal value As String)
            _connectionPath = value
        End Set
    End Property

    Public ReadOnly Property ConnectionPathHQ() As String
        Get
            ' Looks next to the resolved database first, then in its parent folder. Returns an
            ' empty string when neither file exists.
            Dim hqConnectionPath As String = String.Empty
            Dim _hqDbPath As String = System.IO.Path.GetDirectoryName(ConnectionPath) ' Get the PCC database folder.
            Dim testPath As String = System.IO.Path.Combine(_hqDbPath, "HQPNRWatcher.mdb")
            If IO.File.Exists(testPath) Then
                hqConnectionPath = testPath
            Else
                'Moved the HQPNRWatcher.mdb file to the parent folder. In the persistant folder.
                Dim parentPath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(_hqDbPath), "HQPNRWatcher.mdb")
                If IO.File.Exists(parentPath) Then
                    hqConnectionPath = parentPath
                End If
            End If
            Return hqConnectionPath
        End Get
    End Property

    Public Sub UpdateDB(ByVal dbDataSet As DataSet, ByVal tablename As String, ByVal query As String)
        Try
            dbAdapter = New OleDb.OleDbDataAdapter(query, dbConnection)
            ' The builder must exist before Update so the adapter gets insert, update and delete
            ' commands generated from the select query.
            Dim commandBuilder As New OleDb.OleDbCommandBuilder(dbAdapter)
            dbAdapter.Update(dbDataSet, tablename)
        Catch ex As OleDb.OleDbException
            MessageBox.Show(String.Format("ERROR : Error with Database.{0}{1}", Environment.NewLine, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As System.Data.DBConcurrencyException
            MessageBox.Show(String.Format("ERROR : Error with Database.{0}{1}", Environment.NewLine, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Function getDataFromDB(ByVal query As String, ByVal tablename As String, Optional ByVal ParamAry() As OleDbParameter = Nothing, Optional ByVal InAPIMode As Boolean = False) As DataSet

        Try
            ' A PCC of "0" returns an empty set without opening the database.
            If PCCFolderName = "0" Then
                Return New DataSet
            End If

            dbAdapter = New OleDb.OleDbDataAdapter(query, dbConnection)
            If Not ParamAry Is Nothing Then
                For Each p As OleDbParameter In ParamAry
                    ' Parameters are added in array order, which must match the order of the
                    ' placeholders in the query.
                    dbAdapter.SelectCommand.Parameters.Add(p)
                Next
            End If

            dbDataset = New DataSet
            dbAdapter.Fill(dbDataset, tablename)
            Return dbDataset

        Catch ex As OleDb.OleDbException
            If Not InAPIMode Then
                MessageBox.Show(String.Format("ERROR : Could not retrieve data from Database.{0}{1}{0}Query : {2}", Environment.NewLine, ex.Message, query), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' On an OLE DB error the result is Nothing, not an empty set, so callers must handle
            ' both.
            Return Nothing
        End Try

    End Function


    Public Function getDataFromHQDB(ByVal query As String, ByVal tablename As String) As DataSet
        ' The HQ lookup always returns a DataSet, which stays empty when there is no HQ file or
        ' the query fails.
        dbDataset = New DataSet() ' Return empty dataset by default.

        Try
            Dim hqPath As String = ConnectionPathHQ ' have to copy local instead of repeatedly calling Path (Database).
            If Not String.IsNullOrEmpty(hqPath) Then
                Dim dbhqConnection As New OleDb.OleDbConnection
                dbhqConnection.ConnectionString = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", hqPath)

                dbAdapter = New OleDb.OleDbDataAdapter(query, dbhqConnection)
                dbAdapter.Fill(dbDataset, tablename)
            End If
        Catch ex As Exception
        End Try
        Return dbDataset
    End Function

    Public Sub CheckAndUpdateDatabase()
        Try
            ' The local database is checked first. If that throws, the HQ database is skipped.
            CheckAndUpdateDatabaseInternal(ConnectionPath)
            If Not String.IsNullOrEmpty(Me.ConnectionPathHQ) Then
                CheckAndUpdateDatabaseInternal(ConnectionPathHQ)
            End If
        Catch ex As Exception
            ' We can't really do anything but wait for the Database to go away.
        End Try

    End Sub
    ''' <summary>
    ''' Performs a schema check on the PNRWatcher.mdb file to ensure it has all the required information.  Backwards compatibility hack as we can't use a database update system 
    ''' without using 'MySQL' or 'MSSQL' on a server somewhere.
    ''' </summary>
    Public Sub CheckAndUpdateDatabaseInternal(ByVal connectionPath As String)
        Dim pnrWatcherDB As OleDb.OleDbConnection = Nothing
        Try
            Dim allTables As New List(Of String)
            pnrWatcherDB = New OleDb.OleDbConnection(String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0}", connectionPath))
            pnrWatcherDB.Open()

            ' The restrictions are catalog, schema, table name and type. Passing "TABLE" leaves
            ' out system tables and views, and column 2 of each row is the table name.
            Dim schemaTable As DataTable = pnrWatcherDB.GetSchema("Tables", New String() {vbNullString, vbNullString, vbNullString, "TABLE"})

            For Each row As DataRow In schemaTable.Rows
                allTables.Add(row.ItemArray(2).ToString)
            Next
            ' Check for lookUpTables
            If Not allTables.Contains("lookUpTables") Then
                Dim createScript As New OleDbCommand("CREATE TABLE `lookUpTables` (`ID` Long NOT NULL IDENTITY(1,1) PRIMARY KEY, `LookUpTableName` VarChar(254) NOT NULL, `LookUpTableData` LongText NOT NULL)", pnrWatcherDB)
                createScript.ExecuteNonQuery()
            End If

            ' Check how old the database is.  Check for change made v 4.8.3
            Dim ruleSchema As DataTable = pnrWatcherDB.GetSchema("COLUMNS")
            If ruleSchema.Select("TABLE_NAME='rules' AND COLUMN_NAME = 'ruleStart'").Length = 0 Then
                ' 4.8.3
                Dim createScript As New OleDbCommand("ALTER TABLE rules ADD COLUMN ruleStart Date, ruleEnd Date, actionsecret1 bit, actionsecret2 bit, actionsecret3 bit, ruleCreation Date", pnrWatcherDB)
                createScript.ExecuteNonQuery()
            End If

            If ruleSchema.Select("TABLE_NAME='rules' AND COLUMN_NAME = 'ruleModifiedDate'").Length = 0 Then
                'v4.9.1.7
                Dim createScript As New OleDbCommand("ALTER TABLE rules ADD COLUMN ruleCreatedBy VarChar(100), ruleModifiedDate Date, ruleModifiedBy VarChar(100)", pnrWatcherDB)
                createScript.ExecuteNonQuery()
            End If

            ' ***** Place Next Database Updates above this line. *****

            pnrWatcherDB.Close()

        Catch ex As Exception
            ' Do nothing.  Nothing we can do.  They'll get the error on Login anyway...
        Finally
            ' A failed schema command must not leave the database open.
            If pnrWatcherDB IsNot Nothing Then pnrWatcherDB.Close()
        End Try

    End Sub
End Class
