Imports System.IO
Imports DatabaseHandler
Imports Mono.Data.Sqlite
Imports OleDb

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The jobs of dbFunctions on databases made from 001_DatabaseHandler/schema.sql in a temp folder,
''' with the queries 003_ObvoVia sends, copied as they stand.
''' </summary>
Public Class DbFunctionsTests
    Implements IDisposable

    ' RulesManagement.CachedRules: {0} the SON, {1} today.
    Const RulesQuery = "SELECT rules.Rulename, rules.xpath, rules.priority, rules.actiontype1, rules.actionargs1, " &
        "rules.actiontype2, rules.actionargs2, rules.actiontype3, rules.actionargs3, rules.Persistent, rules.Triggers, " &
        "rules.actionsecret1, rules.actionsecret2, rules.actionsecret3 " &
        "FROM rules " &
        "WHERE rules.ID in (SELECT DISTINCT rules.ID from rules, Users " &
        "WHERE ([rules]![Enabled]=Yes) AND " &
        "(([rules]![ruleStart]) <= #{1}# or [rules]![ruleStart] is null) AND " &
        "(([rules]![ruleEnd]) >= #{1}# or [rules]![ruleEnd] is null) AND " &
        "([Users]![SON]='{0}') AND " &
        "([rules]![department] Like '%?#?'+[Users]![Department]+'?#?%' or " &
        "[rules]![department] Like [Users]![Department]+'?#?%'))"
    ' RulesManagement.CachedRules, head-office rules: {0} today.
    Const GlobalQuery = "SELECT rules.Rulename, rules.xpath, rules.priority, rules.actiontype1, rules.actionargs1, " &
        "rules.actiontype2, rules.actionargs2, rules.actiontype3, rules.actionargs3, rules.Persistent, rules.Triggers, " &
        "rules.actionsecret1, rules.actionsecret2, rules.actionsecret3 " &
        "FROM rules " &
        "WHERE ([rules]![Enabled]=Yes) AND " &
        "(([rules]![ruleStart]) <= #{0}# or [rules]![ruleStart] is null) AND " &
        "(([rules]![ruleEnd]) >= #{0}# or [rules]![ruleEnd] is null)"
    ' TriggerManagement.PopulateTriggerArray for the user AGENT1.
    Const TriggersQuery = "SELECT Triggers FROM Rules, Users WHERE Triggers <> '' AND ([rules]![Enabled]=Yes) AND ([Users]![SON]='AGENT1') AND ([rules]![department] Like '%'+[Users]![Department]+'%');"
    ''' <summary>
    ''' The test rows are added as VALUES tuples after this prefix. Department lists are stored with
    ''' ?#? after each name, in the form the Like patterns of RulesQuery and TriggersQuery are
    ''' written for.
    ''' </summary>
    Const AddRule = "INSERT INTO rules (Rulename, Enabled, department, ruleStart, ruleEnd, Triggers) VALUES "

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temp folder, which
    ''' Dispose removes.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This yyyy-MM-dd form is what the #date# translation in AccessSql matches.
    ''' </summary>
    Private ReadOnly Today As String = Date.Today.ToString("yyyy-MM-dd")

    Public Sub New()
        Directory.CreateDirectory(Root)
        ' These are Shared, so each test starts from the same values. Tests run one at a time
        ' because of the assembly attribute above. The 0 minutes and 200 expected in
        ' D1_ReadsCacheModeAndRetrieveDelay equal these values, so those cases pass whether
        ' dbFunctions resets the settings or leaves them alone.
        dbFunctions.CacheModeTimeSpan = TimeSpan.Zero
        dbFunctions.RetrieveDelayAmount = 200
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The path is Shared, so clearing it keeps the next test from starting with this test's
        ' database.
        dbFunctions.ConnectionPath = String.Empty
        Directory.Delete(Root, True)
    End Sub

    Private Sub Config(ByVal dbPath As String, Optional ByVal extra As String = "")
        dbFunctions.ConfigLocation = Path.Combine(Root, "config.xml")
        ' Any extra settings go inside the PNRWatcher element, after DBPath.
        File.WriteAllText(dbFunctions.ConfigLocation, "<PNRWatcher><DBPath>" & dbPath & "</DBPath>" & extra & "</PNRWatcher>")
    End Sub

    ''' <summary>Runs SQL on a database file (made when missing) and gives the first value.</summary>
    Private Function Sql(ByVal dbFile As String, ByVal text As String, ByVal ParamArray values() As Object) As Object
        ' SQLite makes a missing database file but not its folder.
        Directory.CreateDirectory(Path.GetDirectoryName(dbFile))
        Using c As New SqliteConnection("Data Source=" & dbFile), cmd As New SqliteCommand(text, c)
            c.Open()
            For Each v As Object In values
                cmd.Parameters.Add(New SqliteParameter With {.Value = v})
            Next
            ' The whole script runs, and the result is the first value of the first result set, or
            ' Nothing when no statement returns rows.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Function MakeDb(ByVal dbFile As String, Optional ByVal text As String = "", Optional ByVal values() As Object = Nothing) As String
        ' The extra SQL runs after the schema in the same command, and its ? placeholders take the
        ' values in order.
        Sql(dbFile, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")) & text, If(values, {}))
        Return dbFile
    End Function

    Private Shared Function Column(ByVal ds As DataSet, ByVal table As String) As String()
        ' The values are sorted, so the asserts do not depend on row order.
        Return ds.Tables(table).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString()).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub D1_FindsDatabaseInPccFolderOrFallsBack()
        Dim pccDb As String = MakeDb(Path.Combine(Root, "ABC", "PNRWatcher.mdb"), "INSERT INTO Users VALUES ('AGENT1', 'SALES');")
        MakeDb(Path.Combine(Root, "PNRWatcher.mdb"))
        Config(Root)
        ' The PCC "0ABC" still finds the ABC folder, as the next assert shows.
        Dim users As DataSet = New dbFunctions("0ABC").getDataFromDB("Select * from Users WHERE Users.SON='AGENT1';", "Users", Nothing, True)
        Assert.Equal(pccDb, dbFunctions.ConnectionPath)
        Assert.Equal(1, users.Tables("Users").Rows.Count)

        ' There is no XYZ folder, so the root database is used, and it has no users.
        Dim fallBack As New dbFunctions("XYZ")
        Assert.Equal(Path.Combine(Root, "PNRWatcher.mdb"), dbFunctions.ConnectionPath)
        Assert.Equal(0, fallBack.getDataFromDB("Select * from Users WHERE Users.SON='AGENT1';", "Users", Nothing, True).Tables("Users").Rows.Count)

        ' A .mdb path is taken as it stands, without looking for the PCC folder.
        Config(Path.Combine(Root, "Other.MDB"))
        ' Constructing alone sets the Shared ConnectionPath. A DBPath ending in .MDB, in any case,
        ' is used directly.
        Dim named As New dbFunctions("ABC")
        Assert.Equal(Path.Combine(Root, "Other.MDB"), dbFunctions.ConnectionPath)
    End Sub

    ''' <summary>
    ''' Only lowercase "true" with Minutes turns the cache on. "True" and a missing element both
    ''' leave 0 minutes, and the delay is read only when RetrieveDelay is present.
    ''' </summary>
    <Theory>
    <InlineData("<CacheMode Minutes=""15"">true</CacheMode><RetrieveDelay>350</RetrieveDelay>", 15, 350)>
    <InlineData("<CacheMode Minutes=""15"">True</CacheMode>", 0, 200)>
    <InlineData("", 0, 200)>
    Public Sub D1_ReadsCacheModeAndRetrieveDelay(ByVal settings As String, ByVal minutes As Integer, ByVal delay As Short)
        Config(Root, settings)
        Dim db As New dbFunctions("ABC")
        Assert.Equal(TimeSpan.FromMinutes(minutes), dbFunctions.CacheModeTimeSpan)
        Assert.Equal(delay, dbFunctions.RetrieveDelayAmount)
    End Sub

    <Fact>
    Public Sub D2_RunsTheQueriesOf003()
        ' storedByMono's dates are bound as DateTime parameters rather than written as text. Its
        ' start is midnight today and its end 10:00 today, so the date comparisons must handle
        ' that stored form too.
        Dim db As String = MakeDb(Path.Combine(Root, "ABC", "PNRWatcher.mdb"),
            "INSERT INTO Users VALUES ('AGENT1', 'SALES'), ('AGENT2', 'HR');" &
            "INSERT INTO lookUpTables (LookUpTableName, LookUpTableData) VALUES ('Cities', 'LON;PAR');" &
            AddRule & "('open', 1, 'SALES?#?', NULL, NULL, 'TRG1'), " &
            $"('inDates', 1, 'HR?#?SALES?#?', '{Today}', '{Today}T23:00:00', 'TRG2;TRG3'), " &
            "('storedByMono', 1, 'SALES?#?', ?, ?, ''), " &
            $"('startsLaterToday', 1, 'SALES?#?', '{Today} 10:00:00', NULL, 'TRG4'), " &
            $"('ended', 1, 'SALES?#?', NULL, '{Date.Today.AddDays(-1):yyyy-MM-dd} 23:59:59', 'TRG5'), " &
            $"('notYet', 1, 'SALES?#?', '{Date.Today.AddDays(1):yyyy-MM-dd}', NULL, NULL), " &
            "('off', 0, 'SALES?#?', NULL, NULL, 'TRG6'), " &
            "('otherDepartments', 1, 'XSALES?#?SALESX?#?', NULL, NULL, 'TRG7');",
            {Date.Today, Date.Today.AddHours(10)})
        Config(Root)
        Dim dbf As New dbFunctions("ABC")

        ' As Jet, a #date# is midnight: a rule that starts later today is not yet on.
        Dim rules As DataSet = dbf.getDataFromDB(String.Format(RulesQuery, "AGENT1", Today), "rules", Nothing, True)
        ' inDates passes because its start is today and its end, 23:00, is at or after midnight.
        ' startsLaterToday starts at 10:00, after midnight, so it fails. ended, notYet and off
        ' fail on date or Enabled. In otherDepartments neither pattern meets SALES followed by
        ' ?#?, so it fails too.
        Assert.Equal({"inDates", "open", "storedByMono"}, Column(rules, "rules"))
        ' This column is never set in the insert, yet it reads False, from the NOT NULL DEFAULT 0
        ' that bit columns get.
        Assert.Equal(False, rules.Tables("rules").Rows(0)("actionsecret1"))
        ' The trigger query checks no dates and uses a plain '%SALES%' match. So TRG4, TRG5 and
        ' TRG7 come back. off is disabled, notYet's NULL fails <> '', and storedByMono's '' is
        ' filtered out.
        Assert.Equal({"TRG1", "TRG2;TRG3", "TRG4", "TRG5", "TRG7"}, Column(dbf.getDataFromDB(TriggersQuery, "Triggers", Nothing, True), "Triggers"))
        Assert.Equal(1, dbf.getDataFromDB("Select * from Users WHERE Users.SON='AGENT2';", "Users", Nothing, True).Tables("Users").Rows.Count)
        Assert.Equal({"Cities"}, Column(dbf.getDataFromDB("SELECT LookUpTableName, LookUpTableData FROM lookupTables", "lookupTables", Nothing, True), "lookupTables"))
    End Sub

    <Fact>
    Public Sub D2_ParametersInOrderPccZeroAndFailures()
        MakeDb(Path.Combine(Root, "PNRWatcher.mdb"), "INSERT INTO rules (Rulename, priority) VALUES ('a', 1), ('b', 2);")
        Config(Root)
        Dim db As New dbFunctions("ABC")
        ' Parameters bind by position, not name, so the swapped order below matches no row.
        Const ByNameAndPriority = "SELECT Rulename FROM rules WHERE Rulename = ? AND priority = ?"
        Assert.Equal({"b"}, Column(db.getDataFromDB(ByNameAndPriority, "rules", {New OleDbParameter("name", "b"), New OleDbParameter("priority", 2)}, True), "rules"))
        Assert.Empty(Column(db.getDataFromDB(ByNameAndPriority, "rules", {New OleDbParameter("priority", 2), New OleDbParameter("name", "b")}, True), "rules"))
        ' A failing query gives Nothing, not an exception.
        Assert.Null(db.getDataFromDB("SELECT * FROM noSuchTable", "rules", Nothing, True))

        ' A missing file is an error, not a new database.
        Dim missing As String = Path.Combine(Root, "missing.mdb")
        Config(missing)
        ' With FailIfMissing, the missing file is neither opened nor made.
        Assert.Null(New dbFunctions("ABC").getDataFromDB("SELECT * FROM rules", "rules", Nothing, True))
        Assert.False(File.Exists(missing))
        ' The PCC "0" gives an empty DataSet instead of Nothing.
        Assert.Empty(New dbFunctions("0").getDataFromDB("SELECT * FROM rules", "rules", Nothing, True).Tables)
    End Sub

    <Fact>
    Public Sub D3_ReadsHQRulesBesideOrAboveTheDatabase()
        MakeDb(Path.Combine(Root, "ABC", "PNRWatcher.mdb"))
        Config(Root)
        Dim db As New dbFunctions("ABC")
        Dim query As String = String.Format(GlobalQuery, Today)
        ' With no HQ file, the path is empty and reads give an empty DataSet.
        Assert.Equal("", db.ConnectionPathHQ)
        Assert.Empty(db.getDataFromHQDB(query, "rules").Tables)

        Dim above As String = MakeDb(Path.Combine(Root, "HQPNRWatcher.mdb"), AddRule & "('above', 1, '', NULL, NULL, '');")
        ' The same instance sees each new file, so the HQ path is looked up again on each read. A
        ' file in the folder above the database is found, but one beside the database, made next,
        ' takes its place.
        Assert.Equal(above, db.ConnectionPathHQ)
        Dim beside As String = MakeDb(Path.Combine(Root, "ABC", "HQPNRWatcher.mdb"),
            AddRule & $"('beside', 1, '', '{Today}', NULL, ''), ('off', 0, '', NULL, NULL, ''), ('ended', 1, '', NULL, '2000-01-01', '');")
        Assert.Equal(beside, db.ConnectionPathHQ)
        ' off is disabled and ended ended in 2000, so only beside is left.
        Assert.Equal({"beside"}, Column(db.getDataFromHQDB(query, "rules"), "rules"))
        ' A failing HQ query gives an empty DataSet, not the Nothing that getDataFromDB returns.
        Assert.Empty(db.getDataFromHQDB("SELECT * FROM noSuchTable", "rules").Tables)
    End Sub

    <Fact>
    Public Sub D4_WritesChangesBack()
        Dim dbFile As String = MakeDb(Path.Combine(Root, "ABC", "PNRWatcher.mdb"), "INSERT INTO Users VALUES ('AGENT1', 'SALES'), ('AGENT2', 'HR');")
        Config(Root)
        Dim db As New dbFunctions("ABC")
        Dim ds As DataSet = db.getDataFromDB("SELECT * FROM Users", "Users", Nothing, True)
        ds.Tables("Users").Rows(0)("Department") = "GROUPS"
        ds.Tables("Users").Rows(1).Delete()
        ds.Tables("Users").Rows.Add("AGENT3", "SALES")
        ' The change, the deletion and the new row are all written back: AGENT2 is gone, AGENT1 is
        ' now GROUPS, and AGENT3 is added.
        db.UpdateDB(ds, "Users", "SELECT * FROM Users")
        Assert.Equal("AGENT1 GROUPS;AGENT3 SALES", Sql(dbFile, "SELECT group_concat(SON || ' ' || Department, ';') FROM (SELECT * FROM Users ORDER BY SON)"))
    End Sub

    <Fact>
    Public Sub D5_UpgradesOldDatabasesAndLeavesCurrentOnes()
        ' This older form lacks lookUpTables, the rule date, author and modification columns, and
        ' the secret flags.
        Const OldSchema = "CREATE TABLE rules (ID INTEGER PRIMARY KEY, Rulename TEXT, xpath TEXT, priority INTEGER, actiontype1 TEXT, actionargs1 TEXT, " &
            "actiontype2 TEXT, actionargs2 TEXT, actiontype3 TEXT, actionargs3 TEXT, Persistent bit, Triggers TEXT, Enabled bit, department TEXT);" &
            "CREATE TABLE Users (SON TEXT, Department TEXT); INSERT INTO Users VALUES ('AGENT1', 'SALES');" &
            "INSERT INTO rules (Rulename, Persistent, Enabled, department) VALUES ('old', 0, 1, 'SALES?#?');"
        Dim local As String = Path.Combine(Root, "ABC", "PNRWatcher.mdb")
        Dim hq As String = Path.Combine(Root, "HQPNRWatcher.mdb")
        Sql(local, OldSchema)
        Sql(hq, OldSchema)
        Config(Root)
        Dim db As New dbFunctions("ABC")
        ' One call upgrades both the local database and the HQ database found above it.
        db.CheckAndUpdateDatabase()
        For Each dbFile As String In {local, hq}
            Assert.Equal(0L, Sql(dbFile, "SELECT count(*) FROM lookUpTables"))
            ' Added columns are NULL for the existing rule, and the secret flags are 0 from their
            ' NOT NULL DEFAULT 0.
            Assert.Equal(1L, Sql(dbFile, "SELECT count(*) FROM rules WHERE ruleStart IS NULL AND ruleEnd IS NULL AND ruleCreation IS NULL AND " &
                "actionsecret1 = 0 AND actionsecret2 = 0 AND actionsecret3 = 0 AND ruleCreatedBy IS NULL AND ruleModifiedDate IS NULL AND ruleModifiedBy IS NULL"))
        Next
        ' After the upgrade, the old rule passes the current queries from both databases.
        Assert.Equal({"old"}, Column(db.getDataFromDB(String.Format(RulesQuery, "AGENT1", Today), "rules", Nothing, True), "rules"))
        Assert.Equal(False, db.getDataFromHQDB(String.Format(GlobalQuery, Today), "rules").Tables("rules").Rows(0)("actionsecret3"))

        Dim current As String = MakeDb(Path.Combine(Root, "current", "PNRWatcher.mdb"))
        Const Schema = "SELECT group_concat(sql, ';') FROM sqlite_master"
        ' The full schema text is compared before and after, so any change to a current database
        ' fails the test.
        Dim before As Object = Sql(current, Schema)
        Config(current)
        Call New dbFunctions("ABC").CheckAndUpdateDatabase()
        Assert.Equal(before, Sql(current, Schema))
    End Sub
End Class
