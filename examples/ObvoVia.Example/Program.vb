' The library's start, as an API caller runs it: the rules database that config.xml names (made
' from schema.sql and sample-rules.sql when missing), then one booking through the rules.
' Usage: ObvoVia.Example [config.xml [booking.xml [trigger]]]; by default the samples beside it, and ER.
Imports System.IO
Imports Mono.Data.Sqlite
Imports ObvoVia
Imports DatabaseHandler

Module Program

    Sub Main(ByVal args As String())
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        ' The full path matters because the working directory changes to this file's folder below,
        ' which would break a relative path given on the command line.
        Dim configFile As String = Path.GetFullPath(If(args.Length > 0, args(0), Path.Combine(here, "config.xml")))
        Dim bookingXml As String = File.ReadAllText(If(args.Length > 1, args(1), Path.Combine(here, "booking.xml")))
        Dim trigger As String = If(args.Length > 2, args(2), "ER")

        ' A relative DBPath is taken from the config's folder.
        Directory.SetCurrentDirectory(Path.GetDirectoryName(configFile))
        ' ConfigLocation is set before ConnectionPath is read and before any dbFunctions is made,
        ' so both use this config.
        dbFunctions.ConfigLocation = configFile
        Dim dbFile As String = dbFunctions.ConnectionPath
        ' Only a missing file gets the schema and sample rules, sent together as one command, so
        ' an existing database is never seeded again.
        If Not File.Exists(dbFile) Then
            Using connection As New SqliteConnection("Data Source=" & dbFile)
                connection.Open()
                Using command As New SqliteCommand(File.ReadAllText(Path.Combine(here, "schema.sql")) & File.ReadAllText(Path.Combine(here, "sample-rules.sql")), connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
        End If
        ' This runs on new and existing files alike; as DbFunctionsTests D5 shows, it adds what an
        ' older database lacks and leaves a current one unchanged.
        Call New dbFunctions().CheckAndUpdateDatabase()

        Dim watcher As New BFRetrievedActions(bookingXml, True)
        Dim results As ActionResults = watcher.invokePNRWatcherFromAPI(trigger, bookingXml)
        Console.WriteLine("{0}: CancelTransmit {1}", trigger, results.CancelTransmit)
        Show("AlertArray", results.AlertArray)
        Show("ExceptionArray", results.ExceptionArray)
        Show("StopCrypticArray", results.StopCrypticArray)
        Show("TEPromptArray", results.TEPromptArray)
        Show("TETableArray", results.TETableArray)
        Show("TEEntryArray", results.TEEntryArray)
        Show("LaunchFileArray", results.LaunchFileArray)
        Show("LaunchAppArray", results.LaunchAppArray)
        Show("LaunchWebSiteArray", results.LaunchWebSiteArray)
        watcher.Close()
    End Sub

    ''' <summary>
    ''' Each result list is passed as a plain IEnumerable. Members are read late-bound on Object,
    ''' and Cast is needed before Count because the sequence is not generic.
    ''' </summary>
    Private Sub Show(ByVal name As String, ByVal items As IEnumerable)
        Console.WriteLine("{0} ({1})", name, items.Cast(Of Object).Count())
        For Each item As Object In items
            If TypeOf item Is AlertActionItem Then
                Console.WriteLine("  {0}: {1}", item.RuleName, item.Arguments)
            ElseIf TypeOf item Is ActionInfo Then
                ' An entry action prints its TEEntry and then its arguments. Other actions print
                ' only ActionArgs: TEEntry "X" with args "a" gives "X a", and no TEEntry gives "a
                ' " with a trailing space.
                Console.WriteLine("  {0}: {1} {2}", item.RuleName, If(item.TEEntry, item.ActionArgs), If(item.TEEntry Is Nothing, "", item.ActionArgs))
            ElseIf TypeOf item Is Array Then
                ' Launch-app and launch-site items are arrays, so their elements are joined with
                ' spaces.
                Console.WriteLine("  {0}", String.Join(" ", CType(item, Array).Cast(Of Object)))
            Else
                Console.WriteLine("  {0}", item)
            End If
        Next
    End Sub
End Module
