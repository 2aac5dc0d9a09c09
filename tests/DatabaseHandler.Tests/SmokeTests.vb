Imports DatabaseHandler
Imports Mono.Data.Sqlite

Public Class SmokeTests
    <Fact>
    Public Sub ReadsRules()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim db As String = IO.Path.Combine(dir, "PNRWatcher.mdb")
        Using c As New SqliteConnection("Data Source=" & db)
            c.Open()
            Using cmd As New SqliteCommand("CREATE TABLE rules (ID INTEGER PRIMARY KEY, Rulename TEXT, Enabled bit, ruleStart Date); INSERT INTO rules VALUES (1,'r1',1,'2020-01-01 10:00:00');", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        IO.File.WriteAllText(IO.Path.Combine(dir, "config.xml"), "<PNRWatcher><DBPath>" & dir & "</DBPath></PNRWatcher>")
        dbFunctions.ConfigLocation = IO.Path.Combine(dir, "config.xml")
        Dim ds = New dbFunctions("ABC").getDataFromDB("SELECT * FROM rules WHERE ([rules]![Enabled]=Yes) AND (([rules]![ruleStart]) <= #2020-01-01#)", "rules", Nothing, True)
        Assert.Equal(1, ds.Tables("rules").Rows.Count)
    End Sub
End Class
