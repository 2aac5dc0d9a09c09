Imports Mono.Data.Sqlite
Imports ObvoVia

Public Class SmokeTests
    <Fact>
    Public Sub ApiRun()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim db As String = IO.Path.Combine(dir, "PNRWatcher.mdb")
        Using c As New SqliteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SqliteCommand("CREATE TABLE rules (ID INTEGER PRIMARY KEY, Rulename TEXT, xpath TEXT, priority TEXT, actiontype1 TEXT, actionargs1 TEXT, actiontype2 TEXT, actionargs2 TEXT, actiontype3 TEXT, actionargs3 TEXT, actionsecret1 bit, actionsecret2 bit, actionsecret3 bit, Persistent bit, Triggers TEXT, Enabled bit, department TEXT, ruleStart Date, ruleEnd Date);" &
               "CREATE TABLE Users (SON TEXT, Department TEXT); CREATE TABLE lookUpTables (ID INTEGER PRIMARY KEY, LookUpTableName TEXT, LookUpTableData TEXT);" &
               "INSERT INTO Users VALUES ('ZZ1','SALES');" &
               "INSERT INTO rules (Rulename, xpath, priority, actiontype1, actionargs1, actionsecret1, actiontype2, actionargs2, actionsecret2, Persistent, Triggers, Enabled, department) VALUES ('r1','AirSeg[@DaysUntil [. >  ""3"" ]]','1','Display Alert','Hello',0,'Make Entry','*R',0,1,'ER;',1,'SALES?#?');", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        IO.File.WriteAllText(IO.Path.Combine(dir, "config.xml"), "<PNRWatcher><DBPath>" & dir & "</DBPath><RetrieveDelay>0</RetrieveDelay></PNRWatcher>")
        DatabaseHandler.dbFunctions.ConfigLocation = IO.Path.Combine(dir, "config.xml")
        Dim bf As String = "<PNRBFManagement><PNRBFRetrieve><GenPNRInfo><CurAgncyPCC>ABC</CurAgncyPCC><OwningAgncyPCC>ABC</OwningAgncyPCC></GenPNRInfo><AirSeg><Dt>" & DateTime.Today.AddDays(10).ToString("yyyyMMdd") & "</Dt><StartTm>1000</StartTm><EndTm>1200</EndTm><DayChg>00</DayChg><StartAirp>LHR</StartAirp><EndAirp>JFK</EndAirp></AirSeg></PNRBFRetrieve><SessionInfo><AreaInfoResp><Sys>1G</Sys><AAAAreaAry><AAAAreaInfo><ActiveInd>Y</ActiveInd><AAAArea>A</AAAArea><AgntID>ZZ1</AgntID><SONCity>LON</SONCity><PNRName>SMITH/J</PNRName></AAAAreaInfo></AAAAreaAry></AreaInfoResp></SessionInfo></PNRBFManagement>"
        Globals.ValidPCCs.Add("ABC")
        Dim b As New BFRetrievedActions(bf, True)
        Dim r = b.invokePNRWatcherFromAPI("ER", bf)
        Console.Error.WriteLine(String.Join("|", r.ExceptionArray.Select(Function(x) x.Arguments))) : Assert.Empty(r.ExceptionArray)
        Assert.Equal("Hello", r.AlertArray.Single().Arguments)
        Assert.Equal("*R", r.TEEntryArray.Single().TEEntry)
    End Sub
End Class
