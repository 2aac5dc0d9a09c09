Imports System.IO
Imports System.Threading
Imports ObvoVia

''' <summary>
''' One test per job of 003, from its entry.
''' </summary>
Public Class JobTests
    Inherits WatcherTest

    ''' <summary>
    ''' These are the two alert texts, in this order, that the sample rules give for ER on the
    ''' sample booking.
    ''' </summary>
    Private Shared ReadOnly SampleAlerts As String() = {"Travel to the USA: check the ESTA", "Connection under 2 hours"}

    ' Triggers of the signed-on user (Users) and PCC, local and head-office, from each way in.
    <Fact>
    Public Sub LoadsTriggersForTheUserAndPcc()
        ' With the agent ID changed to ZZ99, no trigger loads for ER.
        Dim stranger As New BFRetrievedActions(Booking(Sub(d) d.SelectSingleNode("//AgntID").InnerText = "ZZ99"), True)
        Assert.False(stranger.isTrigger("ER"))
        ' A load that fails (a booking without agents) does not hold back the next one.
        Dim noAgent As String = Booking(Sub(d)
                                            For Each agent As XmlNode In d.SelectNodes("//AgntID")
                                                agent.ParentNode.RemoveChild(agent)
                                            Next
                                        End Sub)
        Assert.False(New BFRetrievedActions(noAgent, True).isTrigger("ER"))

        ' An HQ-only rule on QEB is put in a separate HQPNRWatcher.mdb that has no sample rules.
        AddRule("Queue check", "GenPNRInfo", "QEB;", "Display Alert", "HQ rule", file:=MakeDb(DataDir, "HQPNRWatcher.mdb", sample:=False))
        Dim api As New BFRetrievedActions(Booking(), True)
        Assert.True(api.isTrigger("ER"))
        Assert.False(api.isTrigger("ET"))
        ' Running QEB gives only the HQ rule's alert. The sample rules add none for that entry.
        Assert.Equal({"HQ rule"}, Texts(api.invokePNRWatcherFromAPI("QEB", Booking()).AlertArray))
        ' After a sign-on as CD34 in area B the triggers are reloaded, and ET becomes one, which
        ' it was not for the booking's own agent.
        api.HandleSONOrEmulationSmartpoint("CD34", "B")
        Assert.True(api.isTrigger("ET"))
        ' Likewise for a sign-on while config.xml cannot be read.
        DatabaseHandler.dbFunctions.ConfigLocation = Path.Combine(Dir, "missing.xml")
        api.HandleSONOrEmulationSmartpoint("CD34", "B")
        WriteConfig("")
        api.HandleSONOrEmulationSmartpoint("CD34", "B")
        Assert.True(api.isTrigger("ET"))

        ' The parameterless constructor takes its booking from the file named here.
        Environment.SetEnvironmentVariable("HOST_BOOKING_FILE", Path.Combine(SampleDir, "booking.xml"))
        ' api is closed before com is built, because Close clears the shared state.
        api.Close()
        Dim com As New BFRetrievedActions()
        Assert.True(com.isTrigger("ER"))
        com.Close()
        ' The threaded reload ends with resetAuthentication, which clears TriggerFound.
        TriggerManagement.intTriggerFound = True
        com.HandleSONOrEmulation()
        Assert.True(SpinWait.SpinUntil(Function() Not com.TriggerFound, 5000))
        ' After the reload, QEB is a trigger again through the HQ rule.
        Assert.True(com.isTrigger("QEB"))
    End Sub

    ' A booking of another agency brings that agency's triggers, from its PCC folder's database.
    <Fact>
    Public Sub AnotherAgencysBookingLoadsItsTriggers()
        ' Agency ABC has its own database in DataDir\ABC, with a rule on XI.
        AddRule("Other agency", "AirSeg", "XI;", "Display Alert", "ABC rule", file:=MakeDb(Directory.CreateDirectory(Path.Combine(DataDir, "ABC")).FullName))
        ' ABC must be among the valid PCCs. With the list empty, a run gives no results, as
        ' LicenceRefusalGivesNoResults checks.
        Globals.ValidPCCs.Add("ABC")
        Dim abc As String = Booking(Sub(d) d.SelectSingleNode("//CurAgncyPCC").InnerText = "ABC")
        Dim watcher As New BFRetrievedActions(Booking(), True)
        ' The watcher was built from the home booking, so XI is not yet a trigger.
        Assert.False(watcher.isTrigger("XI"))
        ' ER on ABC's booking still gives the sample alerts.
        Assert.Equal(SampleAlerts, Texts(watcher.invokePNRWatcherFromAPI("ER", abc).AlertArray))
        ' XI on that booking gives only ABC's rule.
        Assert.Equal({"ABC rule"}, Texts(watcher.invokePNRWatcherFromAPI("XI", abc).AlertArray))
    End Sub

    ' The rule cache lives as long as config.xml's CacheMode says, else one run.
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub RuleCacheFollowsCacheMode(ByVal cacheMode As Boolean)
        ' The config sets CacheMode to true with a lifetime of 15 minutes. Without it,
        ' TimerMinutes stays at 0.
        If cacheMode Then WriteConfig("<CacheMode Minutes=""15"">true</CacheMode>")
        Dim bf As String = Booking()
        Dim watcher As New BFRetrievedActions(bf, True)
        Assert.Equal(If(cacheMode, 15, 0), RulesTimer.TimerMinutes.TotalMinutes)
        watcher.invokePNRWatcherFromAPI("ER", bf)
        ' The rule's text is changed in the database after the first run.
        Sql(Db, "UPDATE rules SET actionargs1 = ? WHERE Rulename = ?", "Changed", "Short connection")
        ' With the cache, the second run still gives the old text. Without it, the rules are read
        ' again and "Changed" comes back.
        Assert.Equal(If(cacheMode, SampleAlerts(1), "Changed"), watcher.invokePNRWatcherFromAPI("ER", bf).AlertArray(1).Arguments)
    End Sub

    <Fact>
    Public Sub TriggerFlagsAndCancelTransmit()
        Dim bf As String = Booking()
        Dim watcher As New BFRetrievedActions(bf, True)
        ' While ProcessingPNRWatcher is set, no entry counts as a trigger.
        watcher.ProcessingPNRWatcher = True
        Assert.False(watcher.isTrigger("ER"))
        watcher.ProcessingPNRWatcher = False
        Assert.True(watcher.isTrigger("ER"))
        Assert.True(watcher.TriggerFound)
        ' The run clears ProcessingPNRWatcher when it ends.
        Assert.True(watcher.invokePNRWatcherFromAPI("ER", bf).CancelTransmit)
        Assert.True(watcher.cancelTransmit)
        Assert.False(watcher.ProcessingPNRWatcher)
        ' resetAuthentication clears both cancelTransmit and TriggerFound.
        watcher.resetAuthentication()
        Assert.False(watcher.cancelTransmit)
        Assert.False(watcher.TriggerFound)
        Assert.False(watcher.isTrigger("XI"))
    End Sub

    ' The example's sample rules: alerts, entries, prompt and cancellation.
    <Fact>
    Public Sub ApiRunGivesTheSampleRulesResults()
        Dim r As ActionResults = Run("ER")
        Assert.Equal(SampleAlerts, Texts(r.AlertArray))
        Dim entry As ActionInfo = r.TEEntryArray.Single()
        ' {TODAY} becomes today's date as ddMMM in upper case, for example 05MAR.
        Assert.Equal("NP.ESTA CHECKED " & Date.Now.ToString("ddMMM").ToUpper(), entry.TEEntry)
        Assert.Equal("ToScreen", entry.ActionArgs)
        ' The prompt's arguments are the question and the format, separated by ?#?.
        Assert.Equal("Form of payment?#?F-{0}", r.TEPromptArray.Single().ActionArgs)
        Assert.Equal({"Cryptic entries containing ER cancelled"}, Texts(r.StopCrypticArray))
        Assert.True(r.CancelTransmit)
        Assert.Empty(r.ExceptionArray)
        ' API mode gives each item the rule's xpath as written, as run, and its lookup tables.
        Dim usa As AlertActionItem = r.AlertArray(0)
        Assert.Equal("AirSeg/EndAirp[""$USCITIES$""]", usa.OrigXPath)
        ' $USCITIES$ becomes an or-list of the table's codes. The bracketed codes JFK, LAX and ORD
        ' are used, and an entry without brackets, such as MIA, is taken whole.
        Assert.Equal("AirSeg/EndAirp[. = ""JFK"" or . = ""LAX"" or . = ""ORD"" or . = ""MIA""]", usa.XPath)
        Assert.Equal("[JFK]New York,[LAX]Los Angeles,[ORD]Chicago,MIA", usa.TableInfo("USCITIES"))
        Assert.Equal("AirSeg[@HoursToNextFlight [. <  2 ]]", r.AlertArray(1).XPath)
    End Sub

    ' The Invoke half of invokePNRWatcher (COM form): the terminal's booking, outside
    ' API mode; the terminal's window is active while it has a session, so the entry is cancelled.
    <Fact>
    Public Sub TerminalInvokeReadsTheHostBooking()
        Environment.SetEnvironmentVariable("HOST_BOOKING_FILE", Path.Combine(SampleDir, "booking.xml"))
        Dim watcher As New BFRetrievedActions()
        Assert.True(watcher.isTrigger("ER"))
        ' Outside API mode, the stop text is one more alert, placed after the sample alerts.
        Dim r As ActionResults = MainProcessing.Invoke(String.Empty)
        Assert.Equal(SampleAlerts.Concat({"Cryptic entries containing ER cancelled"}), Texts(r.AlertArray))
        Assert.Equal("Form of payment?#?F-{0}", r.TEPromptArray.Single().ActionArgs)
        Assert.True(watcher.cancelTransmit)
        ' Smartpoint mode tests the recent commands without the terminal window.
        watcher.resetAuthentication()
        ' Smartpoint mode in area A is set after the reset, so the second run starts with clear
        ' flags.
        watcher.SetSmartPointModeOn("A")
        Assert.True(watcher.isTrigger("ER"))
        Assert.Equal("Cryptic entries containing ER cancelled", MainProcessing.Invoke(String.Empty).AlertArray.Last().Arguments)
        Assert.True(watcher.cancelTransmit)
    End Sub

    <Fact>
    Public Sub CloseClearsTheSharedState()
        Dim bf As String = Booking()
        Dim watcher As New BFRetrievedActions(bf, True)
        watcher.invokePNRWatcherFromAPI("ER", bf)
        ' After Close the flags are false and ER is no longer a trigger. A later Run still gives
        ' the sample alerts, so Close leaves new runs working.
        watcher.Close()
        Assert.False(watcher.TriggerFound)
        Assert.False(watcher.cancelTransmit)
        Assert.False(watcher.isTrigger("ER"))
        Assert.Equal(SampleAlerts, Texts(Run("ER").AlertArray))
    End Sub

    ' The stand-in of the licence server refuses, so a user's run gives nothing.
    <Fact>
    Public Sub LicenceRefusalGivesNoResults()
        ' With no valid PCCs, every result array stays empty and CurrentValidPCC is "".
        Globals.ValidPCCs.Clear()
        Dim r As ActionResults = Run("ER")
        Assert.Empty(r.AlertArray)
        Assert.Empty(r.TEEntryArray)
        Assert.Empty(r.TEPromptArray)
        Assert.Empty(r.StopCrypticArray)
        Assert.Empty(r.ExceptionArray)
        Assert.False(r.CancelTransmit)
        Assert.Empty(Globals.ValidPCCs)
        Assert.Equal("", Globals.CurrentValidPCC)
        Dim version As String = "old"
        ' The refusal text names the codes as the expected strings show: one code when both are
        ' the same, a leading 0 dropped, and QSB in place of the first code when it is the third
        ' argument.
        Assert.Equal("Not authorised: K7Q for pnrwatcher3 on 1G", NavWebServices.CheckAuthorisationMultiPCCWebApi(PCC, PCC, "LON", "pnrwatcher3", "1G", version))
        Assert.Equal("Not authorised: ABC-XYZ for pnrwatcher3 on 1G", NavWebServices.CheckAuthorisationMultiPCCWebApi("0ABC", "0XYZ", "LON", "pnrwatcher3", "1G", version))
        Assert.Equal("Not authorised: QSB-XYZ for pnrwatcher3 on 1G", NavWebServices.CheckAuthorisationMultiPCCWebApi("ABC", "XYZ", "QSB", "pnrwatcher3", "1G", version))
        ' version is passed by reference and comes back as "".
        Assert.Equal("", version)
    End Sub

    ' Country codes from IATA codes, and the countries a rule naming Country sees on the airports.
    <Fact>
    Public Sub CountryCodesFromIataCodes()
        Assert.Equal("US", NavWebServices.GetCountryCodeWebApi("JFK"))
        Assert.Equal("", NavWebServices.GetCountryCodeWebApi("QQQ"))
        Assert.Equal("", NavWebServices.GetCountryCodeWebApi(""))
        ' Two callers at once on each code not yet cached both get the answer.
        Dim failures As New Concurrent.ConcurrentQueue(Of Exception)
        ' The barrier makes both threads ask for the same uncached code, from R1 to R2000, at the
        ' same moment each time.
        Using gate As New Barrier(2)
            Dim lookUp As ThreadStart = Sub()
                                            For i As Integer = 1 To 2000
                                                gate.SignalAndWait()
                                                Try
                                                    Assert.Equal("", NavWebServices.GetCountryCodeWebApi("R" & i))
                                                Catch ex As Exception
                                                    ' A failed assertion on a worker thread would not
                                                    ' fail the test, so each one is queued and checked
                                                    ' once the threads are joined.
                                                    failures.Enqueue(ex)
                                                End Try
                                            Next
                                        End Sub
            Dim callers As Thread() = {New Thread(lookUp), New Thread(lookUp)}
            Array.ForEach(callers, Sub(t) t.Start())
            Array.ForEach(callers, Sub(t) t.Join())
        End Using
        Assert.Empty(failures)
        AddRule("Into France", "AirSeg/EndAirp[@Country = ""FR""]", "ER;", "Display Alert", "France")
        AddRule("Into the USA", "AirSeg/EndAirp[@Country = ""US""]", "ER;", "Display Alert", "USA")
        ' The France rule does not fire on the sample booking, so the USA rule's alert is the last
        ' one.
        Assert.Equal("USA", Run("ER").AlertArray.Last().Arguments)
    End Sub

    <Fact>
    Public Sub TimerResultsAppendBesideTheConfig()
        Utils.SaveTimerResults()
        Utils.SaveTimerResults()
        ' Each call appends one <timing line to pnrwatchertimings.xml in Dir, so two calls give
        ' two lines.
        Assert.Equal(2, File.ReadAllLines(Path.Combine(Dir, "pnrwatchertimings.xml")).Count(Function(line) line.StartsWith("<timing ")))
    End Sub

    ' ResultInfoForAPI, filled from a run as an API caller fills it.
    <Fact>
    Public Sub FoundIssuesWhenAlertsOrCommands()
        Dim r As ActionResults = Run("ER")
        ' CancelTransmit alone does not count as an issue.
        Dim info As New ResultInfoForAPI With {.CancelTransmit = r.CancelTransmit}
        Assert.False(info.PNRWatcherFoundIssues)
        info.CommandsToEnterOnScreen.AddRange(r.TEEntryArray.Select(Function(a) a.TEEntry))
        Assert.True(info.PNRWatcherFoundIssues)
        ' Alerts alone also count as an issue.
        Assert.True(New ResultInfoForAPI With {.AllAlertsAndActions = r.AlertArray}.PNRWatcherFoundIssues)
    End Sub

    <Fact>
    Public Sub SubstitutesTodayCodes()
        Dim today As Date = Date.Now
        Assert.Equal("NP." & today.ToString("ddMMM").ToUpper() & " OK", Actions.SubstituteCrypticEntryCodes("NP.{TODAY} OK"))
        Assert.Equal("TAU/" & today.AddDays(2).ToString("ddMMMyy").ToUpper(), Actions.SubstituteCrypticEntryCodes("TAU/{TODAY+2:ddMMMyy}"))
        Dim workday As Date = today.AddDays(-3)
        ' This counts back three days, then moves further back off a weekend. From a Tuesday,
        ' three days back is Saturday, so Friday is expected.
        While workday.DayOfWeek = DayOfWeek.Saturday Or workday.DayOfWeek = DayOfWeek.Sunday
            workday = workday.AddDays(-1)
        End While
        Assert.Equal(workday.ToString("ddMMM").ToUpper(), Actions.SubstituteCrypticEntryCodes("{TODAY-3x67}"))
        ' An entry with no code comes back unchanged.
        Assert.Equal("*R", Actions.SubstituteCrypticEntryCodes("*R"))
    End Sub

    ' XML Handoff: the booking as it came in, saved under the time.
    <Fact>
    Public Sub XmlHandoffSavesTheBooking()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Dir, "handoff")).FullName
        AddRule("Handoff", "AirSeg", "ER;", "XML Handoff", folder)
        Run("ER")
        Dim saved As String = Directory.GetFiles(folder).Single()
        ' The file name is 13 digits followed by .xml.
        Assert.Matches("^\d{13}\.xml$", Path.GetFileName(saved))
        Dim doc As New XmlDocument()
        doc.Load(saved)
        Assert.Equal("K4T2QX", doc.SelectSingleNode("//RecLoc").InnerText)
        ' The saved booking lacks the DaysUntil attribute that the run's booking carries.
        Assert.Null(doc.SelectSingleNode("//AirSeg/@DaysUntil"))
    End Sub
End Class
