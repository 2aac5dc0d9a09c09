Imports System.IO
Imports System.Reflection
Imports DatabaseHandler
Imports Mono.Data.Sqlite
Imports ObvoVia

' The code under test keeps its state in shared fields, so no two tests may run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a temp folder holding config.xml, the statements file and, in data/, the example's
''' sample database (schema.sql, then sample-rules.sql), which config.xml names; shared state is reset
''' before and after. The sample booking's PCC starts in Globals.ValidPCCs, behind the licence check.
''' </summary>
Public MustInherit Class WatcherTest
    Implements IDisposable

    Protected Const PCC As String = "K7Q"
    Protected Shared ReadOnly SampleDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample")
    Protected ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "obvo-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly DataDir As String
    Protected ReadOnly Db As String
    Protected ReadOnly StatementsFile As String

    Protected Sub New()
        Directory.CreateDirectory(Dir)
        Reset()
        ' The matched-statements file lives in the user's Documents; each test has its own.
        StatementsFile = Path.Combine(Dir, "statements.xml")
        GetType(StatementsManagement).GetField("StatementsPath", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, StatementsFile)
        DataDir = Directory.CreateDirectory(Path.Combine(Dir, "data")).FullName
        Db = MakeDb(DataDir)
        WriteConfig("")
        Globals.ValidPCCs.Add(PCC)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Reset()
        Directory.Delete(Dir, True)
    End Sub

    Private Shared Sub Reset()
        RulesTimer.TimerMinutes = TimeSpan.Zero
        RulesTimer.SetUpRulesTimer()
        Globals.CleanUp() : RulesTimer.CleanUp() : StatementsManagement.CleanUp() : TriggerManagement.CleanUp() : RulesManagement.CleanUp()
        BookingFile.CleanUp()
        TableManagement.allTables = Nothing
        Globals.CurrentAAA = "A" : Globals.InAPIMode = False : Globals.InSmartpointMode = False : Globals.DataBaseCommsError = False
        Globals.ValidPCCs.Clear() : Globals.InValidPCCs.Clear()
        dbFunctions.ConnectionPath = String.Empty
        dbFunctions.CacheModeTimeSpan = TimeSpan.Zero
        Environment.SetEnvironmentVariable("HOST_BOOKING_FILE", Nothing)
    End Sub

    ''' <summary>A rules database at folder/name, holding the sample rules when sample is set.</summary>
    Protected Shared Function MakeDb(ByVal folder As String, Optional ByVal name As String = "PNRWatcher.mdb", Optional ByVal sample As Boolean = True) As String
        Dim file As String = Path.Combine(folder, name)
        Sql(file, IO.File.ReadAllText(Path.Combine(SampleDir, "schema.sql")) & If(sample, IO.File.ReadAllText(Path.Combine(SampleDir, "sample-rules.sql")), ""))
        Return file
    End Function

    Protected Shared Sub Sql(ByVal file As String, ByVal text As String, ParamArray values() As Object)
        Using connection As New SqliteConnection("Data Source=" & file)
            connection.Open()
            Using command As New SqliteCommand(text, connection)
                For Each value As Object In values
                    command.Parameters.Add(New SqliteParameter With {.Value = value})
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>An enabled SALES rule with up to two actions (types and arguments).</summary>
    Protected Sub AddRule(ByVal name As String, ByVal xpath As String, ByVal triggers As String, ByVal type1 As String, ByVal args1 As String,
                          Optional ByVal type2 As String = Nothing, Optional ByVal args2 As String = Nothing, Optional ByVal persistent As Boolean = True, Optional ByVal file As String = Nothing)
        Sql(If(file, Db), "INSERT INTO rules (Rulename, xpath, priority, actiontype1, actionargs1, actionsecret1, actiontype2, actionargs2, actionsecret2, Persistent, Triggers, Enabled, department) VALUES (?, ?, '1', ?, ?, 0, ?, ?, 0, ?, ?, 1, 'SALES?#?')",
            name, xpath, type1, args1, type2, args2, persistent, triggers)
    End Sub

    Protected Sub AddTable(ByVal name As String, ByVal data As String)
        Sql(Db, "INSERT INTO lookUpTables (LookUpTableName, LookUpTableData) VALUES (?, ?)", name, data)
    End Sub

    Protected Sub WriteConfig(ByVal extra As String)
        Dim config As String = Path.Combine(Dir, "config.xml")
        IO.File.WriteAllText(config, String.Format("<PNRWatcher><DBPath>{0}</DBPath><RetrieveDelay>0</RetrieveDelay>{1}</PNRWatcher>", DataDir, extra))
        dbFunctions.ConfigLocation = config
    End Sub

    ''' <summary>The sample booking, changed by edit when given.</summary>
    Protected Shared Function Booking(Optional ByVal edit As Action(Of XmlDocument) = Nothing) As String
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(SampleDir, "booking.xml"))
        If edit IsNot Nothing Then edit(doc)
        Return doc.OuterXml
    End Function

    ''' <summary>What an API caller gets for the command on the booking.</summary>
    Protected Shared Function Run(ByVal command As String, Optional ByVal bookingXml As String = Nothing) As ActionResults
        bookingXml = If(bookingXml, Booking())
        Return New BFRetrievedActions(bookingXml, True).invokePNRWatcherFromAPI(command, bookingXml)
    End Function

    Protected Shared Function Texts(ByVal items As IEnumerable(Of AlertActionItem)) As String()
        Return items.Select(Function(item) item.Arguments).ToArray()
    End Function
End Class
