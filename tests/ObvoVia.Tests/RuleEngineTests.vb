Imports System.IO
Imports ObvoVia

''' <summary>
''' The rule engine's branches, run through the API entry.
''' </summary>
Public Class RuleEngineTests
    Inherits WatcherTest

    ' Plain triggers match whole entries, also after + or |; TKP, MCOP and QEB match the start;
    ' /regex/ triggers take ($TABLE$) lists, in the trigger and in the rule's Triggers.
    <Theory>
    <InlineData("ER", "USA arrival")>
    <InlineData("R.P+ER", "USA arrival")>
    <InlineData("ERX", Nothing)>
    <InlineData("TKPDI", "Ticketing")>
    <InlineData("XTKP", Nothing)>
    <InlineData("QEB/12", "Queue")>
    <InlineData("TKTAU", "Table")>
    <InlineData("TKX", Nothing)>
    Public Sub TriggerForms(ByVal command As String, ByVal rule As String)
        AddTable("TKTYPES", "TL,TAU")
        AddRule("Ticketing", "AirSeg", "TKP;", "Display Alert", "Ticketing")
        AddRule("Queue", "AirSeg", "QEB;", "Display Alert", "Queue")
        AddRule("Table", "AirSeg", "/^TK($TKTYPES$)/;", "Display Alert", "Table")
        Dim watcher As New BFRetrievedActions(Booking(), True)
        Assert.Equal(rule IsNot Nothing, watcher.isTrigger(command))
        Dim names As IEnumerable(Of String) = watcher.invokePNRWatcherFromAPI(command, Booking()).AlertArray.Select(Function(a) a.RuleName)
        If rule Is Nothing Then Assert.Empty(names) Else Assert.Contains(rule, names)
    End Sub

    ' Quoted numbers after count(), @DaysUntil and /pattern/ in matches() are rewritten; what
    ' XPath 2 cannot parse is tried as XPath 1.0; a bad xpath is reported and the next rule runs.
    <Fact>
    Public Sub RewritesAndXPathVersions()
        AddRule("Bad", "AirSeg[nosuch(.)]", "ER;", "Display Alert", "Bad")
        AddRule("Days", "AirSeg[@DaysUntil [. >  ""3"" ]]", "ER;", "Display Alert", "Days")
        AddRule("Soon", "AirSeg[@DaysUntil [. <  ""3"" ]]", "ER;", "Display Alert", "Soon")
        AddRule("Matches", "AirSeg/StartAirp[matches(., ""/^LH/"")]", "ER;", "Display Alert", "Matches")
        AddRule("Count", "count(AirSeg) > ""1""", "ER;", "Display Alert", "Count")
        AddRule("XPath 1", "count(AirSeg) = 2 = true()", "ER;", "Display Alert", "XPath 1")
        Dim inTenDays As String = Booking(Sub(d)
                                              For Each day As XmlNode In d.SelectNodes("//Dt")
                                                  day.InnerText = Date.Today.AddDays(10).ToString("yyyyMMdd")
                                              Next
                                          End Sub)
        Dim r As ActionResults = Run("ER", inTenDays)
        Assert.Equal({"Days", "Matches", "Count", "XPath 1"}, r.AlertArray.Skip(2).Select(Function(a) a.RuleName))
        Dim bad As AlertActionItem = r.ExceptionArray.Single()
        Assert.Equal("Bad", bad.RuleName)
        Assert.StartsWith("Invalid Rule Logic: There has been an XPath issue trying to match Rule Name: Bad", bad.Arguments)
    End Sub

    ' A non-persistent rule fires once per trigger and work area, kept in the statements file;
    ' quotes in its name or xpath, and an area the file lacks, are kept the same way.
    <Fact>
    Public Sub NonPersistentRulesFireOncePerArea()
        AddRule("Once", "AirSeg", "ER;", "Display Alert", "Once", persistent:=False)
        AddRule("Agent's once", "AirSeg[. != ""'""]", "ER;", "Display Alert", "Quoted", persistent:=False)
        Assert.Contains("Once", Texts(Run("ER").AlertArray))
        Dim statements As New XmlDocument()
        statements.Load(StatementsFile)
        Dim kept As XmlElement = statements.SelectSingleNode("/statements/area[@name='A']/matchedstatement")
        Assert.Equal({"AirSeg", "ER;", "Once"}, {kept.InnerText, kept.GetAttribute("triggerUsed"), kept.GetAttribute("ruleName")})
        Dim again As String() = Texts(Run("ER").AlertArray)
        Assert.DoesNotContain("Once", again)
        Assert.DoesNotContain("Quoted", again)
        Assert.Contains("Travel to the USA: check the ESTA", again)
        Dim areaB As String = Booking(Sub(d)
                                          For Each active As XmlNode In d.SelectNodes("//ActiveInd")
                                              active.InnerText = If(active.InnerText = "Y", "N", "Y")
                                          Next
                                      End Sub)
        Assert.Contains("Once", Texts(Run("ER", areaB).AlertArray))
        Dim areaF As String = Booking(Sub(d) d.SelectSingleNode("//AAAAreaInfo[ActiveInd='Y']/AAAArea").InnerText = "F")
        Assert.Contains("Once", Texts(Run("ER", areaF).AlertArray))
        Assert.DoesNotContain("Once", Texts(Run("ER", areaF).AlertArray))
        Assert.DoesNotContain("Once", Texts(Run("ER").AlertArray))
    End Sub

    ' In API mode actions are handed back, not carried out, and give no notices.
    <Fact>
    Public Sub ActionTypesInApiMode()
        Sql(Db, "DELETE FROM rules")
        AddRule("Files", "AirSeg", "ER;", "Open Word Document", "/docs/info.docx?#?Maximised", "Open Excel Workbook", "/docs/fares.xls")
        AddRule("Apps", "AirSeg", "ER;", "Open Other File", "/docs/notes.txt", "Launch Application", "xterm?#?-e top?#?Maximised")
        AddRule("Web", "AirSeg", "ER;", "Open Web Page", "http://localhost/page?#?Maximised", "Select From Table", "Seat?#?S.{0}?#?SEATS")
        AddRule("Entry", "AirSeg", "ER;", "Make Entry", "*R", "Invoke Viewpoint Action", "x")
        AddRule("Alert", "AirSeg", "ER;", "Select Action...", "y", "Display Alert", "Only alert")
        Dim r As ActionResults = Run("ER")
        Assert.Equal({"/docs/info.docx?#?Maximised", "/docs/fares.xls", "/docs/notes.txt"}, r.LaunchFileArray)
        Assert.Equal({"xterm", "-e top", "Maximised"}, r.LaunchAppArray.Single().Cast(Of String))
        Assert.Equal({"http://localhost/page", "Maximised"}, r.LaunchWebSiteArray.Single().Cast(Of String))
        Assert.Equal("Seat?#?S.{0}?#?SEATS", r.TETableArray.Single().ActionArgs)
        Assert.Equal({"*R", ""}, {r.TEEntryArray.Single().TEEntry, r.TEEntryArray.Single().ActionArgs})
        Assert.Equal({"Only alert"}, Texts(r.AlertArray))
        Assert.Empty(r.ExceptionArray)
    End Sub

    ' "Trigger" always stops the entry, "End" when an entry starts E, TKP, HB or RNEX, "TKP" when
    ' one starts TKP, HB or RNEX.
    <Theory>
    <InlineData("Trigger", "XI", True)>
    <InlineData("End", "XI", False)>
    <InlineData("End", "XI+EM", True)>
    <InlineData("TKP", "EM", False)>
    <InlineData("TKP", "HB", True)>
    Public Sub StopCrypticEntryConditions(ByVal condition As String, ByVal command As String, ByVal cancels As Boolean)
        Sql(Db, "DELETE FROM rules")
        AddRule("Stop", "AirSeg", "XI;EM;HB;", "Stop Cryptic Entry", condition)
        Dim r As ActionResults = Run(command)
        Assert.Equal(cancels, r.CancelTransmit)
        Assert.Equal(If(cancels, {"Cryptic entries containing " & command & " cancelled"}, {}), Texts(r.StopCrypticArray))
    End Sub

    ' Lookup tables that cannot be read leave ($TABLE$) as it is; the other triggers still load.
    <Fact>
    Public Sub UnreadableLookupTablesLeaveThePlaceholders()
        Sql(Db, "DROP TABLE lookUpTables")
        AddRule("Table", "AirSeg", "/^TK($TKTYPES$)/;XI;", "Display Alert", "Table")
        Assert.Equal({"Table"}, Texts(Run("XI").AlertArray))
    End Sub

    ' An entry that none of the triggers loaded for the booking's agency fits runs no rule.
    <Fact>
    Public Sub EntryNoLoadedTriggerFitsRunsNoRule()
        Sql(MakeDb(Directory.CreateDirectory(Path.Combine(DataDir, "ABC")).FullName), "DELETE FROM rules")
        Globals.ValidPCCs.Add("ABC")
        Dim watcher As New BFRetrievedActions(Booking(), True)
        Dim r As ActionResults = watcher.invokePNRWatcherFromAPI("ER", Booking(Sub(d) d.SelectSingleNode("//CurAgncyPCC").InnerText = "ABC"))
        Assert.Empty(r.AlertArray)
        Assert.Empty(r.ExceptionArray)
    End Sub

    <Fact>
    Public Sub UnreadableDatabaseGivesCommsIssue()
        Const Issue As String = "DATABASE COMMS ISSUE - UNABLE TO COMMUNICATE WITH PNRWATCHER"
        Dim bf As String = Booking()
        Dim watcher As New BFRetrievedActions(bf, True)
        File.WriteAllText(Db, "not a database")
        Dim r As ActionResults = watcher.invokePNRWatcherFromAPI("ER", bf)
        Assert.Empty(r.AlertArray)
        Assert.Equal({Issue}, Texts(r.ExceptionArray))
        Assert.Equal({Issue}, Texts(watcher.invokePNRWatcherFromAPI("XI", bf).ExceptionArray))
    End Sub
End Class
