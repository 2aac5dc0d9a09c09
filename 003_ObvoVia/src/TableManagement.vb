Imports System.Data.OleDb
Imports PelvirioGalAccess
Imports PelvirioSOASharedModels

''' <summary>
''' Lookup tables are loaded on first use and kept. RulesManagement sets them to Nothing at the
''' start of each rule rebuild so they are fetched again.
''' </summary>
Public Class TableManagement

    ''' <summary>
    ''' Get / Sets the currently stored lookup tables - loads them from the DB when not yet stored
    ''' </summary>
    ''' <value>DatSet</value>
    ''' <returns>The lookup tables</returns>
    Protected Friend Shared Property allTables As DataSet
        Get
            If _allTables Is Nothing Then
                _allTables = New DataSet
                Dim Db As New DatabaseHandler.dbFunctions(Globals.CurrentValidPCC)
                Const QUERY_PART = "SELECT LookUpTableName, LookUpTableData FROM lookupTables"

                ' If the query returns Nothing, the next read runs it again.
                _allTables = Db.getDataFromDB(QUERY_PART, "lookupTables", Nothing, Globals.InAPIMode)
            End If
            Return _allTables
        End Get
        Set(value As DataSet)
            _allTables = value
        End Set
    End Property
    Private Shared _allTables As DataSet

End Class
