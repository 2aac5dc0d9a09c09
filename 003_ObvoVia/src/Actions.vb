Imports ObvoVia.Actions
Imports System.Text.RegularExpressions

''' <summary>
''' All members are Shared. Launchers rethrow failures as SystemException, while prompts swallow
''' them and return an empty string.
''' </summary>
Public Class Actions

#Region "Launch App/File/Web Code"

    Protected Friend Shared Sub launchFile(ByVal args As String, ByVal windowStyleRequired As String)
        Try
            ' A style containing "Maximised" opens Normal and anything else opens Minimized. A
            ' null style throws and is reported as a launch error.
            Dim windowStyle As ProcessWindowStyle = IIf(windowStyleRequired.Contains("Maximised"), ProcessWindowStyle.Normal, ProcessWindowStyle.Minimized)

            Dim navAppLaunch As New ProcessStartInfo(args) With {
                .WindowStyle = windowStyle,
                .UseShellExecute = True
            }
            Process.Start(navAppLaunch)
        Catch ex As Exception
            ' Only the message of the original exception is kept, not the exception itself.
            Throw New SystemException($"Error Launching File : {System.Environment.NewLine}{ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' args(0) is the program, args(1) its arguments and args(2), if present, the window style
    ''' text. Fewer than two elements throws.
    ''' </summary>
    Protected Friend Shared Sub launchApp(ByVal args As Array)
        '' Check if we want to launch the file maximised or not. Default behavour is to launch un-maximised
        '' 1 Displays a window in its most recent size and position. The active
        ''    window remains active.
        '' 3 Displays the window as a maximized window. The active window remains
        ''     active.
        '' 6 Minimizes the specified window and activates the next top-level window
        ''    in the Z order.
        Try

            Dim windowStyle As ProcessWindowStyle = ProcessWindowStyle.Minimized

            If args.Length > 2 AndAlso (args(2).ToString.Contains("Maximised")) Then
                windowStyle = ProcessWindowStyle.Normal
            End If

            ''For ProcessWindowStyle check : http://msdn.microsoft.com/en-us/library/system.diagnostics.processwindowstyle(v=vs.80).aspx
            ''' Formula Ends up being Hidden --> Maximised --> Minimised --> Normal
            Dim navAppLaunch As New ProcessStartInfo(args(0), args(1)) With {
                .WindowStyle = windowStyle
            }

            System.Threading.Thread.Sleep(500)
            Process.Start(navAppLaunch)
        Catch ex As Exception
            Throw New SystemException($"Error Launching Application : {System.Environment.NewLine}{ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' args(0) is the address or path opened through the shell, and args(1), if present, the window
    ''' style text.
    ''' </summary>
    Protected Friend Shared Sub launchWeb(ByVal args As System.Array)
        ' Check if we want to launch the file maximised or not. Default behavour is to launch un-maximised
        '' 1 Displays a window in its most recent size and position. The active
        ''    window remains active.
        '' 3 Displays the window as a maximized window. The active window remains
        ''     active.
        '' 6 Minimizes the specified window and activates the next top-level window
        ''    in the Z order.
        Try

            Dim windowStyle As ProcessWindowStyle = ProcessWindowStyle.Minimized

            If args.Length > 1 AndAlso (args(1).ToString.Contains("Maximised")) Then
                windowStyle = ProcessWindowStyle.Normal
            End If

            Dim navAppLaunch As New ProcessStartInfo(args(0)) With {
                .WindowStyle = windowStyle
            }

            System.Threading.Thread.Sleep(500)
            Process.Start(navAppLaunch)
        Catch ex As Exception
            Throw New SystemException($"Error Launch Webpage : {System.Environment.NewLine}{ex.Message}")
        End Try
    End Sub
#End Region

#Region "Prompt For Input"
    ''' <summary>
    ''' Implements the action to prompt the user for input.
    ''' Accepts the content of a Main Define field and 
    ''' outputs it to the user. The user may enter a value
    ''' which will be user to formulate the cryptic entry. 
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks>args are as follows.
    ''' 1 The text of the question to display to the user.
    ''' 2 The cryptic entry code to be defined.</remarks>
    Protected Friend Shared Function promptForInput(ByVal args As Object) As String
        Try
            ''' Extract the call arguments
            Dim cArgs As String() = DirectCast(args, String())
            ''' Argument 0 
            Dim rawQuestion As String = cArgs(0)
            ' Date codes must be replaced before String.Format runs, since a non-numeric
            ' placeholder such as {TODAY} makes String.Format throw.
            Dim question As String = SubstituteCrypticEntryCodes(cArgs(1))
            Dim inputPattern As String = String.Empty

            ' The third argument, when present, is a regex the typed text is checked against.
            ' Slashes around it are stripped, so "/^\d{3}$/" is used as "^\d{3}$".
            If cArgs.Count > 2 Then
                inputPattern = cArgs(2).Trim("/")
            End If

            'argument 1
            'we now know what the rest of the question will look like
            'we need to find out how many replace fields are within the question to advise the user
            Dim replaceFieldPattern As String = "(?<!\{)(?>\{\{)*\{\d(.*?)"
            ' The lazy group matches nothing, so each match is just a brace and one digit.
            ' Distinct values are counted, so "AB{0}CD{1}EF{0}" needs 2 fields. Escaped braces
            ' such as {{0}} are not counted, which agrees with String.Format.
            Dim matches As IEnumerable(Of System.Text.RegularExpressions.Match) = Regex.Matches(question, replaceFieldPattern).OfType(Of Match)()
            Dim replaceFieldCount As Integer = matches.Select(Function(m) m.Value).Distinct().Count()

            Dim input As String = ""
            Dim result As DialogResult = ShowInputDialog(input, rawQuestion, replaceFieldCount, inputPattern)
            If result = DialogResult.OK Then
                ' With a single expected field, an empty box passes the count check and ends up
                ' here.
                If String.IsNullOrEmpty(input) Then
                    Return String.Empty
                Else
                    ' now we know the user has provided some input
                    ' we now need to assign each entry to the correct field when entering 
                    ' into te. This is handled by creating another variable 
                    Dim splitInput = input.Split(",")
                    ' Fields are trimmed only here. The count check in the dialog splits the raw
                    ' text, so "LON, PAR" counts as two fields and is formatted as LON and PAR.
                    Dim trimmedFields() = splitInput.Select(Function(str) str.Trim()).ToArray()
                    ' The String array is passed as the whole argument list, so field 0 fills {0},
                    ' field 1 fills {1}, and so on.
                    Return String.Format(question, trimmedFields)
                End If
            Else
                Return String.Empty
            End If
        Catch ex As Exception
            ' Every failure, including a bad argument cast or a formatting error, returns an empty
            ' string, the same as cancelling.
            Return String.Empty
        End Try
    End Function

    Private Shared Function ShowInputDialog(ByRef input As String, question As String, numFields As Integer, inputPattern As String) As DialogResult

        Dim questionLines As List(Of String) = SplitLongAndMultiLineQuestions(question, 85)

        Dim inputBox As New Form()
        inputBox.FormBorderStyle = FormBorderStyle.FixedDialog
        inputBox.StartPosition = FormStartPosition.CenterScreen
        inputBox.Text = "PNRWatcher User Input"
        inputBox.ShowInTaskbar = False
        inputBox.TopMost = True
        inputBox.AutoSizeMode = AutoSizeMode.GrowAndShrink
        inputBox.AutoSize = True

        ' Add the question
        Dim label As New Label()
        label.Left = 10
        label.Top = 5
        label.Width = 420
        label.AutoSize = True
        label.Text = String.Join(vbNewLine, questionLines)
        label.Font = New Font(label.Font, FontStyle.Bold)
        inputBox.Controls.Add(label)

        ' Add the TextBox
        Dim textBox As New TextBox()
        textBox.Left = 10
        ' Each Top is taken from the Bottom of the control above, so these blocks must stay in
        ' this order. AutoSize then grows the form to fit.
        textBox.Top = label.Bottom + 5
        textBox.Width = 420
        textBox.Text = input
        textBox.CharacterCasing = CharacterCasing.Upper
        inputBox.Controls.Add(textBox)

        ' Add a label to give instructions a backup
        Dim instLabel As New Label()
        instLabel.Left = 10
        instLabel.Top = textBox.Bottom + 5
        instLabel.Width = 420
        instLabel.Text = "Please Note: Enter multiple fields seperated by commas e.g. ONE,TWO,THREE"
        inputBox.Controls.Add(instLabel)

        ' Add an OK button
        Dim okButton As New Button()
        ' 420 minus 70 puts OK at 350, near the right end of the 420-wide text box, while Cancel
        ' sits at the left.
        okButton.Left = textBox.Width - 70
        okButton.Top = instLabel.Bottom + 5
        okButton.Text = "&OK"
        okButton.Name = "okButton"
        okButton.DialogResult = DialogResult.OK
        inputBox.Controls.Add(okButton)

        ' Add a Cancel button
        Dim cancelButton As New Button()
        cancelButton.Left = 10
        cancelButton.Top = instLabel.Bottom + 5
        cancelButton.Text = "&Cancel"
        cancelButton.Name = "cancelButton"
        cancelButton.DialogResult = DialogResult.Cancel
        inputBox.Controls.Add(cancelButton)

        ' accept or cancel
        inputBox.AcceptButton = okButton
        inputBox.CancelButton = cancelButton

        ' Validate the input is as expected 
        ' Keep going until we get an empty input or the number of entries is equal to the required number
        Dim inputList() As String = {}
        Dim result As DialogResult
        ' ShowDialog hides the form rather than disposing it, so the same form is shown again with
        ' the typed text kept. This repeats until the field count matches or the user cancels;
        ' closing the window also gives Cancel.
        Do
            result = inputBox.ShowDialog()
            If result = DialogResult.Cancel Then
                Exit Do
            Else
                ' IsMatch is not anchored, so the pattern only has to match part of the text
                ' unless it carries ^ and $ itself.
                If String.IsNullOrEmpty(inputPattern) OrElse Regex.IsMatch(textBox.Text, inputPattern) Then
                    inputList = textBox.Text.Split(",")
                    ' A trailing comma adds an empty field, so "A,B," counts as three.
                    If inputList.Count <> numFields Then
                        MessageBox.Show("Incorrect number of fields entered", "Error Occurred", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        input = textBox.Text
                    End If
                Else
                    MessageBox.Show("Input does not match required format, please try again", "Error Occurred", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Loop While inputList.Count <> numFields
        inputBox.Dispose()
        label.Font.Dispose()

        Return result
    End Function


#Region "CrypticEntry Substitution"
    ''' This function is a bit of a Helper HACK
    ''' It will substitute TODAY in the form of {TODAY:ddMMM} with todays Date and convert to Cryptic Entry format
    ''' In future it's likely that this Substitute function should also handle Clipboard Copy and Paste etc
    ''' 
    ''' Clearly this could be generalised in future to handle all text format Substitutions
    '''   -Start with Date Substitutions
    '''      - {YEAR+1:yy} ' Next year 
    '''      - {TODAY} ' 01SEP
    '''      - {TODAY-3x1-5} ' 3 days ago but exclude Sats and Suns as well as dates between 1 to 5 { Ignore weekend and specific days between 1st-5th }
    '''      - {TODAY:yy}   ' Cryptic Entry Format is Made up of these elements
    '''      - {TODAY+2:yy} ' Two Days into Next Year
    '''      - {+3}      ' Two days into the future with current DateTime Format
    '''                    either as defined in AppSettings.xml or Template settings in the future
    ''' 
    '''   -Continue with other substitutions {Short Code} etc

    Protected Friend Shared Function SubstituteCrypticEntryCodes(teEntry As String) As String

        If teEntry.Contains("{TODAY") Then
            Const RegExTodaySpec As String = "{TODAY(?<AddOrMinus>(\+|-))?(?<NumDays>\d+)?(x(?<ExclInfo>\d+))?:?(?<Format>.+?)?}"
            Dim mSpec As Match = Regex.Match(teEntry, RegExTodaySpec)
            If mSpec.Success Then
                ' Only the first {TODAY...} token is replaced and any later one is left as
                ' written. Prefix and suffix are cut at that token's first closing brace, so the
                ' format part must not contain "}".
                Dim mStart As Short = teEntry.IndexOf("{TODAY")
                Dim mPrefix As String = teEntry.Substring(0, mStart)
                Dim mEnd As Short = teEntry.IndexOf("}", mStart)
                Dim mSuffix As String = teEntry.Substring(mEnd + 1)
                Dim todayPlusDays As Date = DateTime.Now()
                Dim todayFormatString As String = "ddMMM"
                ' Deal with Adding or Subtracting days to today
                If mSpec.Groups("NumDays").Success Then
                    ' A day count above 32767 fails Int16.Parse with an OverflowException.
                    Dim numDaysAddedToToday As Short = Int16.Parse(mSpec.Groups("NumDays").Value)
                    ' Digits with no sign, as in {TODAY3}, add days.
                    If mSpec.Groups("AddOrMinus").Value = "-" Then
                        todayPlusDays = todayPlusDays.AddDays(-numDaysAddedToToday)
                    Else
                        todayPlusDays = todayPlusDays.AddDays(numDaysAddedToToday)
                    End If
                End If
                'Exclude Incremental days from result if Specified
                ' x1  skip monday i.e. if monday step back to the previous day
                ' x5  skip Friday
                ' x6  skip Saturday
                ' x7  skip Sunday
                If mSpec.Groups("ExclInfo").Success Then
                    ' Each digit 1 to 7 names a weekday and is tested with Contains, so order and
                    ' repeats do not matter (x76 equals x67), and 0, 8 and 9 have no effect.
                    Dim exclPattern As String = mSpec.Groups("ExclInfo").Value
                    Dim skipOccurred As Boolean = False
                    ' Stepping back from one excluded day can land on another, so passes repeat
                    ' until one changes nothing. Checks run from Sunday down to Monday, so with
                    ' x67 a Sunday becomes Saturday and then Friday in one pass. Example:
                    ' {TODAY-3x67} on a Wednesday gives the Friday before.
                    Do
                        skipOccurred = False
                        If exclPattern.Contains("7") And todayPlusDays.DayOfWeek = DayOfWeek.Sunday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                        If exclPattern.Contains("6") And todayPlusDays.DayOfWeek = DayOfWeek.Saturday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                        If exclPattern.Contains("5") And todayPlusDays.DayOfWeek = DayOfWeek.Friday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                        If exclPattern.Contains("4") And todayPlusDays.DayOfWeek = DayOfWeek.Thursday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                        If exclPattern.Contains("3") And todayPlusDays.DayOfWeek = DayOfWeek.Wednesday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                        If exclPattern.Contains("2") And todayPlusDays.DayOfWeek = DayOfWeek.Tuesday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                        If exclPattern.Contains("1") And todayPlusDays.DayOfWeek = DayOfWeek.Monday Then
                            todayPlusDays = todayPlusDays.AddDays(-1)
                            skipOccurred = True
                        End If
                    Loop While skipOccurred
                End If

                'Add format Info if specified otherwise use hardcoded default
                If mSpec.Groups("Format").Success Then
                    todayFormatString = mSpec.Groups("Format").Value
                End If

                ' Month names follow the current culture and are upper-cased, so the default ddMMM
                ' gives e.g. "01SEP" on English settings. The time of day from DateTime.Now is
                ' kept but only shows if the format asks for it.
                teEntry = mPrefix & todayPlusDays.ToString(todayFormatString).ToUpper & mSuffix
            End If
        End If
        Return teEntry
    End Function

#End Region


    Private Shared Function ShowInputDialog_Old(ByRef input As String, question As String, numFields As Integer, inputPattern As String) As DialogResult
        ' The label is sized for 85 characters per line and 16 pixels per extra line, so 200
        ' characters give 3 lines and a 55-pixel label.
        Dim lineCount As Short = Math.Ceiling(question.Length / 85)
        Dim labelHeight As Short = 23 + ((lineCount - 1) * 16)
        Dim textBoxPos As Short = labelHeight + 5
        Dim instLabelPos As Short = textBoxPos + 28
        Dim buttonsPos As Short = instLabelPos + 28
        Dim formHeight As Short = buttonsPos + 28

        Dim formSize As New Size(420, formHeight)
        Dim inputBox As New Form()
        inputBox.FormBorderStyle = FormBorderStyle.FixedDialog
        inputBox.StartPosition = FormStartPosition.CenterScreen
        inputBox.ClientSize = formSize
        inputBox.Text = "PNRWatcher User Input"
        inputBox.ShowInTaskbar = False
        inputBox.TopMost = True

        ' Add the question
        Dim label As New Label()
        label.Size = New Size(formSize.Width - 10, labelHeight)
        label.Location = New Point(5, 5)
        label.AutoSize = True
        label.MaximumSize = label.Size ' Auto Size to be confirmed works - set max size to Add or remove extra liens if necessary
        label.Text = question
        label.Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        inputBox.Controls.Add(label)

        ' Add the TextBox
        Dim textBox As New TextBox()
        textBox.Size = New Size(formSize.Width - 10, 23)
        textBox.Location = New Point(5, textBoxPos)
        textBox.Text = input
        textBox.CharacterCasing = CharacterCasing.Upper
        inputBox.Controls.Add(textBox)

        ' Add a label to give instructions a backup
        Dim instLabel As New Label()
        instLabel.Size = New Size(formSize.Width - 10, 23)
        instLabel.Location = New Point(5, instLabelPos)
        instLabel.Text = "Please Note: Enter multiple fields seperated by commas e.g. ONE,TWO,THREE"
        inputBox.Controls.Add(instLabel)

        ' Add an OK button
        Dim okButton As New Button()
        okButton.DialogResult = DialogResult.OK
        okButton.Name = "okButton"
        okButton.Size = New Size(75, 23)
        okButton.Text = "&OK"
        ' OK sits at 260 and Cancel at 340 on the 420-wide form, each 75 wide.
        okButton.Location = New Point(formSize.Width - 80 - 80, buttonsPos)
        inputBox.Controls.Add(okButton)

        ' Add a Cancel button
        Dim cancelButton As New Button()
        cancelButton.DialogResult = DialogResult.Cancel
        cancelButton.Name = "cancelButton"
        cancelButton.Size = New Size(75, 23)
        cancelButton.Text = "&Cancel"
        cancelButton.Location = New Point(formSize.Width - 80, buttonsPos)
        inputBox.Controls.Add(cancelButton)

        ' Assign the buttons assignments
        inputBox.AcceptButton = okButton
        inputBox.CancelButton = cancelButton

        '' Validate the input is as expected 
        '' Keep going until we get an empty input or the number of entries is equal to the required number
        Dim inputList() As String = {}
        Dim result As DialogResult
        Do
            result = inputBox.ShowDialog()

            ' if result equals cancel get out else store result
            If result = DialogResult.Cancel Then
                Exit Do
            Else
                If String.IsNullOrEmpty(inputPattern) OrElse Regex.IsMatch(textBox.Text, inputPattern) Then
                    inputList = textBox.Text.Split(",")
                    If inputList.Count <> numFields Then
                        MessageBox.Show("Incorrect number of fields entered", "Error Occurred", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        input = textBox.Text
                    End If
                Else
                    MessageBox.Show("Input does not match required format, please try again", "Error Occurred", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Loop While inputList.Count <> numFields

        Return result
    End Function
#End Region

#Region "Prompt User to Select an item"
    ''' <summary>
    ''' DisplayMember and ValueMember name these properties as strings, so a rename has to be made
    ''' there too.
    ''' </summary>
    Public Class PNRWatcherTableOptions
        Public Property optionValue As String
        Public Property optionText As String
    End Class
    ''' <summary>
    ''' Implements the action to prompt the user for input.
    ''' Accepts the content of a Main Define field and 
    ''' outputs it to the user. The user may enter a value
    ''' which will be user to formulate the cryptic entry. 
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns></returns>
    ''' <remarks>args are as follows.
    ''' 1 The text of the question to display to the user.
    ''' 2 The cryptic entry code to be defined.
    ''' 3 The name of the lookup table holding the options.</remarks>
    Protected Friend Shared Function SelectFromTable(ByVal args As Object) As String
        Try
            ''' Extract the call arguments
            Dim cArgs As String() = DirectCast(args, String())
            ''' Argument 0 
            Dim userQuestion As String = cArgs(0)
            Dim CrypticEntry As String = SubstituteCrypticEntryCodes(cArgs(1))
            ' Argument 2 is the name of the table to look up in the lookup tables.
            Dim tableIdxName As String = cArgs(2)

            ' Converting the LookupTable data into something which is more usable for our code 
            Dim optionsList As New List(Of PNRWatcherTableOptions)
            ' Column 0 of lookUpTables holds the table name and column 1 its comma-separated
            ' options. Only the first matching row is used.
            Dim tableOptionsEnumerable = From db In TableManagement.allTables.Tables("lookUpTables")
                                         Where db.ItemArray(0) = tableIdxName
                                         Select db.ItemArray(1)
            Dim tableOptions As String = tableOptionsEnumerable.FirstOrDefault
            If Not String.IsNullOrEmpty(tableOptions) Then
                Dim tableOptionsArry() As String = tableOptions.Split(",")
                For i As Integer = 0 To tableOptionsArry.Length - 1
                    ' Brackets give a separate entry value and display text, so "[Y]Economy"
                    ' stores Y and shows Economy. An entry without brackets is used as both. The
                    ' bracket group is greedy, so "[A]B]C" stores "A]B". Spaces after the commas
                    ' are kept.
                    Dim matchPNROptionAndAlias As Match = Regex.Match(tableOptionsArry(i), "^\[(?<PNRValue>.*)\](?<DisplayValue>.*)", RegexOptions.None)
                    If matchPNROptionAndAlias.Success Then
                        optionsList.Add(New PNRWatcherTableOptions With {
                                        .optionValue = matchPNROptionAndAlias.Groups("PNRValue").Value,
                                        .optionText = matchPNROptionAndAlias.Groups("DisplayValue").Value})
                    Else
                        optionsList.Add(New PNRWatcherTableOptions With {
                                        .optionValue = tableOptionsArry(i),
                                        .optionText = tableOptionsArry(i)})
                    End If
                Next

            End If
            ' An unknown or empty table returns an empty string without showing a dialog.
            If optionsList.Count() > 0 Then
                Dim input As String = ""
                Dim result As DialogResult = ShowSelectionDialog(input, userQuestion, optionsList)
                If result = DialogResult.OK Then
                    If String.IsNullOrEmpty(input) Then
                        Return String.Empty
                    Else
                        ' Only {0} in the entry is filled, with the option's value rather than its
                        ' displayed text.
                        Return String.Format(CrypticEntry, input)
                    End If
                Else
                    Return String.Empty
                End If
            End If
            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Shared Function ShowSelectionDialog(ByRef input As String, question As String, optionsList As List(Of PNRWatcherTableOptions)) As DialogResult

        ' Get max width of combobox
        Dim maxControlWidth As Short = Utils.GetMaxControlWidth(optionsList)
        ' Create a combobox (dropDownList)
        Dim inputComboBox As New ComboBox()
        ' Width is kept between 420 and 960 pixels. A wider list only widens the drop-down, so
        ' 1200 gives a 960 box with a 1200 drop-down.
        If maxControlWidth < 420 Then
            maxControlWidth = 420
        End If
        If maxControlWidth > 960 Then
            inputComboBox.DropDownWidth = maxControlWidth
            maxControlWidth = 960
        End If

        ' This allows about five pixels per character, so 420 wraps at 84 characters and 960 at
        ' 192.
        Dim questionLines As List(Of String) = SplitLongAndMultiLineQuestions(question, maxControlWidth / 5)

        ' Create a form
        Dim selectionBox As New Form() With {
            .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterScreen,
            .Text = "PNRWatcher User Input",
            .ShowInTaskbar = False,
            .TopMost = True,
            .AutoSizeMode = AutoSizeMode.GrowAndShrink,
            .AutoSize = True
        }

        ' Add the Label
        Dim label As New Label()
        label.Left = 10
        label.Top = 5
        label.Width = maxControlWidth
        label.AutoSize = True
        label.Text = String.Join(vbNewLine, questionLines)
        label.Font = New Font(label.Font, FontStyle.Bold)
        selectionBox.Controls.Add(label)

        inputComboBox.Left = 10
        inputComboBox.Top = label.Bottom + 5
        inputComboBox.Width = maxControlWidth
        inputComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        inputComboBox.DataSource = optionsList
        inputComboBox.DisplayMember = "optionText"
        inputComboBox.ValueMember = "optionValue"
        inputComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
        inputComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend

        selectionBox.Controls.Add(inputComboBox)


        ' Add an OK button
        Dim okButton As New Button()
        okButton.Left = maxControlWidth - 70
        okButton.Top = inputComboBox.Bottom + 5
        okButton.Text = "&OK"
        okButton.Name = "okButton"
        okButton.DialogResult = DialogResult.OK
        selectionBox.Controls.Add(okButton)

        'Add a Cancel Button
        Dim cancelButton As New Button()
        cancelButton.Left = 10
        cancelButton.Top = inputComboBox.Bottom + 5
        cancelButton.Name = "cancelButton"
        cancelButton.Text = "&Cancel"
        cancelButton.DialogResult = DialogResult.Cancel
        selectionBox.Controls.Add(cancelButton)

        selectionBox.AcceptButton = okButton
        selectionBox.CancelButton = cancelButton
        Dim result As DialogResult = selectionBox.ShowDialog()
        ' This is read whatever the result, and the caller uses it only on OK. SelectedValue is
        ' the optionValue of the chosen entry.
        input = inputComboBox.SelectedValue
        selectionBox.Dispose()
        label.Font.Dispose()
        Return result

    End Function

    ' function that takes a string and splits it up base on the length and number of lines specified
    ' first splits arounf the /r/n tags then works out if any further splits are required

    Private Shared Function SplitLongAndMultiLineQuestions(question As String, maxLineLength As Short) As List(Of String)

        Dim questionLines As New List(Of String)
        ' Line breaks in the question are written as the four literal characters backslash, r,
        ' backslash, n, because VB strings have no escape sequences. Real CR/LF pairs are not
        ' split here.
        Dim multilineQuestions As String() = question.Split(New String() {"\r\n"}, StringSplitOptions.None)

        For Each multilineQuestion As String In multilineQuestions
            Dim inLine As New Text.StringBuilder
            If multilineQuestion.Length <= maxLineLength Then
                ' if we're below the line length then add this to our list
                questionLines.Add(multilineQuestion)
            Else
                ' else we need to break it down further
                Dim wordArray As String() = multilineQuestion.Split(" ")
                For Each word As String In wordArray
                    ' A word joins the line only while the line, the word and one space together
                    ' stay under the limit, so a built line never reaches maxLineLength.
                    If inLine.Length < maxLineLength And word.Length + 1 + inLine.Length < maxLineLength Then
                        inLine.Append(word + " ")
                    Else
                        questionLines.Add(inLine.ToString.Trim())
                        inLine.Clear()
                        inLine.Append(word + " ")
                    End If
                Next
                questionLines.Add(inLine.ToString.Trim())
            End If
        Next

        Return questionLines

    End Function

    Private Shared Function ShowSelectionDialog_Old(ByRef input As String, question As String, optionsList As List(Of PNRWatcherTableOptions)) As DialogResult
        Dim lineCount As Short = Math.Ceiling(question.Length / 85)
        Dim labelHeight As Short = 23 + ((lineCount - 1) * 16)
        Dim textBoxPos As Short = labelHeight + 5
        Dim buttonsPos As Short = textBoxPos + 28
        Dim formHeight As Short = buttonsPos + 28

        Dim formSize As New Size(420, formHeight)
        Dim selectionBox As New Form() With {
            .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterScreen,
            .ClientSize = formSize,
            .AutoSizeMode = AutoSizeMode.GrowOnly,
            .Text = "PNRWatcher User Selection",
            .ShowInTaskbar = False,
            .TopMost = True
        }

        ' Add the question
        Dim label As New Label()
        label.Size = New Size(formSize.Width - 10, labelHeight)
        label.Location = New Point(5, 5)
        label.AutoSize = True
        label.MaximumSize = label.Size ' Auto Size to be confirmed works - set max size to Add or remove extra liens if necessary
        label.Text = question
        label.Font = New Font("Microsoft Sans Serif", 8.25, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        selectionBox.Controls.Add(label)

        ' Add a Combobox

        ' dynamical size combo - width
        Dim inputComboBox As New ComboBox()
        Dim maxControlWidth As Short = Utils.GetMaxControlWidth(optionsList)
        If maxControlWidth < 420 Then
            maxControlWidth = 420
        End If
        If maxControlWidth > 960 Then
            inputComboBox.DropDownWidth = maxControlWidth
            maxControlWidth = 960
        End If
        inputComboBox.Size = New Size(maxControlWidth, 23)
        inputComboBox.Location = New Point(5, textBoxPos)
        inputComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        inputComboBox.DataSource = optionsList
        inputComboBox.DisplayMember = "optionText"
        inputComboBox.ValueMember = "optionValue"
        inputComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
        inputComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        selectionBox.Controls.Add(inputComboBox)


        ' Add an OK button
        Dim okButton As New Button()
        okButton.DialogResult = DialogResult.OK
        okButton.Name = "okButton"
        okButton.Size = New Size(75, 23)
        okButton.Text = "&OK"
        okButton.Location = New Point(formSize.Width - 80 - 80, buttonsPos)
        selectionBox.Controls.Add(okButton)

        ' Add a Cancel button
        Dim cancelButton As New Button()
        cancelButton.DialogResult = DialogResult.Cancel
        cancelButton.Name = "cancelButton"
        cancelButton.Size = New Size(75, 23)
        cancelButton.Text = "&Cancel"
        cancelButton.Location = New Point(formSize.Width - 80, buttonsPos)
        selectionBox.Controls.Add(cancelButton)

        ' Assign the buttons assignments
        selectionBox.AcceptButton = okButton
        selectionBox.CancelButton = cancelButton

        ' AutoSize is set after ClientSize, so with GrowOnly the form can only get larger than its
        ' 420 start width to fit the combo box.
        selectionBox.AutoSize = True

        '' Get user input
        Dim result As DialogResult = selectionBox.ShowDialog()
        input = inputComboBox.SelectedValue

        Return result
    End Function
#End Region


End Class
