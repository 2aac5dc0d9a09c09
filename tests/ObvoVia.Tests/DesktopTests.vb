Imports System.Reflection
Imports System.Windows.Forms
Imports ObvoVia


''' <summary>
''' Each test runs a modal dialog or form through Drive, which stands in for the user. Tests that
''' change shared settings, such as TableManagement.allTables or the settings file location, put
''' them back in Finally so that later tests start from the same state.
''' </summary>
Public Class DesktopTests
    ''' <summary>
    ''' This is the caption of the input dialog shown by promptForInput and SelectFromTable. Type
    ''' and the cancel steps match on it, so a different caption would make every such step wait
    ''' until the 20 s deadline.
    ''' </summary>
    Const Input As String = "PNRWatcher User Input"

    ' Runs body while a WinForms timer plays the steps on the open forms, the way a user would:
    ' each step acts on a visible form and says whether it did. Past 20 s every form is closed.
    Private Shared Function Drive(Of T)(body As Func(Of T), ParamArray steps As Func(Of Form, Boolean)()) As T
        ' The Tick lambda captures i and deadline. i is the index of the next step to play and
        ' must end equal to steps.Length.
        Dim i As Integer = 0, deadline As Date = Now.AddSeconds(20)
        ' A WinForms timer ticks through the message loop. The modal dialogs that body opens pump
        ' that loop, so the ticks keep arriving while body is blocked.
        Using tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick, Sub()
                                    ' OpenForms is copied to an array first because closing a form
                                    ' while looping over the live collection would change it.
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        ' Past the deadline every open form is closed, so body
                                        ' returns instead of hanging, and the assertion below then
                                        ' fails.
                                        If Now > deadline Then
                                            f.Close()
                                        ElseIf i < steps.Length AndAlso f.Visible AndAlso steps(i)(f) Then
                                            i += 1 : Exit For
                                        End If
                                    Next
                                End Sub
            ' The timer starts before body because body blocks inside its first dialog.
            tm.Start()
            Dim r As T = body()
            Assert.True(Now < deadline, "forms left open")
            ' With three steps, i must reach 3, so a dialog that never appeared also fails the
            ' test.
            Assert.Equal(steps.Length, i)
            Return r
        End Using
    End Function

    ''' <summary>
    ''' Builds a step that acts only on a form whose caption equals title. It returns True only
    ''' after act has run, which is what advances Drive.
    ''' </summary>
    Private Shared Function Dialog(title As String, act As Action(Of Form)) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.Text <> title Then Return False
                   act(f)
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' An empty name clicks the first button of any name, as a message box needs. First throws if
    ''' no button fits.
    ''' </summary>
    Private Shared Sub Press(f As Form, Optional name As String = "okButton")
        f.Controls.OfType(Of Button).First(Function(b) name = "" OrElse b.Name = name).PerformClick()
    End Sub

    ''' <summary>
    ''' Single throws unless the dialog holds exactly one TextBox.
    ''' </summary>
    Private Shared Function Type(text As String) As Func(Of Form, Boolean)
        Return Dialog(Input, Sub(f)
                                 f.Controls.OfType(Of TextBox).Single().Text = text
                                 Press(f)
                             End Sub)
    End Function

    ' A message box: its text is kept, then its button pressed.
    Private Shared Function Message(title As String, Optional seen As List(Of String) = Nothing) As Func(Of Form, Boolean)
        Return Dialog(title, Sub(f)
                                 ' The private msgbox_text field is read by reflection. If the
                                 ' field is absent, ?. gives Nothing, and that is what gets
                                 ' recorded; with no list given, nothing is recorded.
                                 seen?.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f))
                                 Press(f, "")
                             End Sub)
    End Function

    <Fact>
    Public Sub PromptAsksAgainOnWrongFieldCount()
        Dim seen As New List(Of String)
        ' "LON" fills only one of the two placeholders, so an error is shown and the question is
        ' asked again. "LON, PAR" fills {0} and {1}, and the test expects FDLONPAR, with the
        ' separator and space dropped.
        Dim r = Drive(Function() Actions.promptForInput({"Which cities?", "FD{0}{1}"}),
                      Type("LON"), Message("Error Occurred", seen), Type("LON, PAR"))
        Assert.Equal("FDLONPAR", r)
        Assert.Equal({"Incorrect number of fields entered"}, seen)
    End Sub

    <Fact>
    Public Sub PromptPatternMissAsksAgainAndCancelGivesNothing()
        Dim seen As New List(Of String)
        ' The third element is a pattern. "AB" fails ^\d{3}$, and cancelling the second prompt
        ' makes promptForInput return "".
        Dim r = Drive(Function() Actions.promptForInput({"Flight?", "X{0}", "/^\d{3}$/"}),
                      Type("AB"), Message("Error Occurred", seen), Dialog(Input, Sub(f) Press(f, "cancelButton")))
        Assert.Equal("", r)
        Assert.Equal({"Input does not match required format, please try again"}, seen)
    End Sub

    <Fact>
    Public Sub SelectFromTableGivesTheChosenValue()
        Dim ds As New DataSet
        ' The row gives table CLS the data "[Y]Economy,[C]Business". The combo box shows the
        ' names, and the bracketed code is what fills the format.
        ds.Tables.Add("lookUpTables").Columns.AddRange({New DataColumn("LookUpTableName"), New DataColumn("LookUpTableData")})
        ds.Tables(0).Rows.Add("CLS", "[Y]Economy,[C]Business")
        ' allTables is shared state, so it is reset in Finally.
        TableManagement.allTables = ds
        Try
            Dim shown As String = Nothing
            Dim r = Drive(Function() Actions.SelectFromTable({"Class?", "N{0}", "CLS"}),
                          Dialog(Input, Sub(f)
                                            Dim c = f.Controls.OfType(Of ComboBox).Single()
                                            ' Index 1 shows "Business", and its code C fills N{0},
                                            ' giving "NC".
                                            c.SelectedIndex = 1
                                            shown = c.Text
                                            Press(f)
                                        End Sub))
            Assert.Equal("NC", r)
            Assert.Equal("Business", shown)
            Assert.Equal("", Drive(Function() Actions.SelectFromTable({"Class?", "N{0}", "CLS"}), Dialog(Input, Sub(f) Press(f, "cancelButton"))))
        Finally
            TableManagement.allTables = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ShowTriggersListsTheLoadedTriggers()
        ' A booking without a PCC loads no triggers, so the list is the one set here.
        Dim b As New BFRetrievedActions("<B><GenPNRInfo><CurAgncyPCC/></GenPNRInfo><SessionInfo><AreaInfoResp><AAAAreaAry><AAAAreaInfo><AgntID/></AAAAreaInfo></AAAAreaAry></AreaInfoResp></SessionInfo></B>")
        Try
            TriggerManagement.TriggerArray = New ArrayList From {New TriggerMatrix With {.BasicTrigger = "TK*", .RegexTrigger = "(?:^TK\*\b)"}}
            Dim seen As New List(Of String)
            Drive(Function()
                      b.showTriggers()
                      Return 0
                  End Function, Message("PNR Watcher Triggers", seen))
            ' The regex trigger is followed by its basic trigger with * written as [*]. Each entry
            ' ends in a newline.
            Assert.Equal("Triggers Are:" & Environment.NewLine & "(?:^TK\*\b)-TK[*];" & Environment.NewLine, seen.Single())
        Finally
            b.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AltFormRestoresItsLayoutAndSavesItOnClose()
        ' settingsFileLocation is redirected to a temp file, and the old value is put back in
        ' Finally.
        Dim loc = GetType(PelvirioSettings).GetField("settingsFileLocation", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim old = loc.GetValue(Nothing), file = IO.Path.GetTempFileName()
        loc.SetValue(Nothing, file)
        ' The stored layout is 420x400 with a split of 100 and a minimum of 360x300.
        IO.File.WriteAllText(file, "<S><ScreenHeight>400</ScreenHeight><ScreenWidth>420</ScreenWidth><SplitHeight>100</SplitHeight><SplitWidth>300</SplitWidth><ScreenX>30</ScreenX><ScreenY>40</ScreenY><MinWidth>360</MinWidth><MinHeight>300</MinHeight></S>")
        Try
            Dim seen As New List(Of String)
            ' Mono centres the form after Load (CenterScreen), so only the size is checked.
            Dim look = Sub(f As Alt_Form) seen.Add($"{f.Size} {f.gb_actions.Height} {f.MinimumSize}")
            Dim closeButton = Sub(f As Form)
                                  ' The current layout is recorded, then the form is widened to
                                  ' 450 before btn_altForm closes it, so the save on close has a
                                  ' new width to write.
                                  look(f) : f.Width = 450 : Press(f, "btn_altForm")
                              End Sub
            ' With no window manager on Xvfb, Mono has no active window for SendKeys, so Alt+C is
            ' handed to the form as its key preview would.
            Dim altC = Sub(f As Form)
                           look(f) : GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.Alt Or Keys.C)})
                       End Sub
            Drive(Function() New Alt_Form().ShowDialog(), Dialog("PNR Watcher", closeButton))
            Dim saved As New Xml.XmlDocument
            saved.Load(file)
            ' Only the width changed, so the saved values read 450,400,100,360,300.
            Assert.Equal("450,400,100,360,300", String.Join(",", {"ScreenWidth", "ScreenHeight", "SplitHeight", "MinWidth", "MinHeight"}.Select(Function(n) saved.SelectSingleNode("//" & n).InnerText)))
            ' The second run opens with the saved width of 450 and closes on Alt+C.
            Drive(Function() New Alt_Form().ShowDialog(), Dialog("PNR Watcher", altC))
            ' With no file yet, the default size and split are written and applied.
            IO.File.Delete(file)
            Drive(Function() New Alt_Form().ShowDialog(), Dialog("PNR Watcher", altC))
            ' There is one record per run, in order: the file's 420 width, the saved 450, then the
            ' 500x500 size and 150 split that are the defaults when no file exists.
            Assert.Equal({"{Width=420, Height=400} 100 {Width=360, Height=300}", "{Width=450, Height=400} 100 {Width=360, Height=300}", "{Width=500, Height=500} 150 {Width=360, Height=300}"}, seen)
        Finally
            loc.SetValue(Nothing, old)
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub LaunchersStartWhatTheyNameAndReportAFailure()
        ' A Guid-named folder keeps runs apart, and it is deleted with its contents in Finally.
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim script = IO.Path.Combine(dir, "mark.sh"), marks = IO.Path.Combine(dir, "marks")
        ' The script appends "x" followed by its first argument to marks. A run with no argument
        ' writes "x", and a run given "app" writes "xapp".
        IO.File.WriteAllText(script, $"#!/bin/sh{vbLf}echo ""x$1"" >> '{marks}'{vbLf}")
        ' The test waits for chmod to finish so that the script is executable before any launcher
        ' starts it.
        Process.Start("chmod", "+x " & script).WaitForExit()
        Try
            ' launchFile and launchWeb pass no argument to the script, and launchApp passes its
            ' second element, "app".
            Actions.launchFile(script, "Maximised")
            Actions.launchApp({script, "app"})
            Actions.launchWeb({script})
            Dim deadline = Now.AddSeconds(10)
            ' The launched processes run on their own, so marks is polled for up to 10 s until it
            ' holds three lines.
            While Now < deadline AndAlso (Not IO.File.Exists(marks) OrElse IO.File.ReadAllLines(marks).Length < 3)
                Threading.Thread.Sleep(100)
            End While
            ' The lines are sorted because the three processes may finish in any order.
            Assert.Equal({"x", "x", "xapp"}, IO.File.ReadAllLines(marks).OrderBy(Function(l) l))
            ' Launching a file that does not exist must surface as a SystemException whose message
            ' starts with the fixed prefix.
            Dim ex = Assert.Throws(Of SystemException)(Sub() Actions.launchApp({IO.Path.Combine(dir, "missing"), ""}))
            Assert.StartsWith("Error Launching Application : " & Environment.NewLine, ex.Message)
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub
End Class
