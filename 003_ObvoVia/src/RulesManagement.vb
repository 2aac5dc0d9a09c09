Imports System.Data.OleDb
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Builds the combined rule set as one XML document, keeps it cached, and picks the rules whose
''' triggers fit the last command.
''' </summary>
Public Class RulesManagement

    Private Shared intCachedRules As Xml.XmlDocument

    ''' <summary>
    ''' Get Rulngs Cache information from the DB
    ''' </summary>
    ''' <value>The Rulings XML document</value>
    ''' <returns>Rulings XML document</returns>
    ''' <remarks></remarks>
    Protected Friend Shared Property CachedRules() As Xml.XmlDocument
        Get

            ' Check to see if we already getting the Rules from the DB
            If intCachedRules Is Nothing Then

                ' Reset the Tables so they have to be received for this next round of rulings
                TableManagement.allTables = Nothing

                intCachedRules = New Xml.XmlDocument

                ' Connect to the database for the current PCC
                Dim dbHandler As New DatabaseHandler.dbFunctions(Globals.CurrentValidPCC)
                ' {0} is the user's SON and {1} is the date inside Access # delimiters. A null
                ' ruleStart or ruleEnd leaves that side of the date range open. A rule qualifies
                ' when the user's department appears in the rule's department field, either at its
                ' start or further in.
                Const QUERY_PART = "SELECT rules.Rulename, rules.xpath, rules.priority, rules.actiontype1, rules.actionargs1, " &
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

                ' Query for getting all rules where the user is, or the global department
                Dim currentUser As String = Globals.CurrentUser
                ' Doubled quotes stop a name with an apostrophe from ending the SQL literal early.
                ' Nothing is passed through and formats as an empty string.
                If currentUser IsNot Nothing Then
                    currentUser = currentUser.Replace("'", "''")
                End If
                ' Only the date part is compared, so a rule is active for the whole of its start
                ' and end days.
                Dim strQuery As String = String.Format(QUERY_PART, currentUser, DateTime.Now.ToString("yyyy-MM-dd"))

                Dim rulesOnly As DataSet = dbHandler.getDataFromDB(strQuery, "rules", Nothing, Globals.InAPIMode)
                ' A failed query counts as no local rules, so the head-office rules still run.
                If rulesOnly Is Nothing Then
                    Globals.DataBaseCommsError = True
                    rulesOnly = New DataSet
                End If

                ' Find all Global rules where there is no owner
                Dim GlobalQuery As String = String.Format("SELECT rules.Rulename, rules.xpath, rules.priority, rules.actiontype1, rules.actionargs1, " &
                         "rules.actiontype2, rules.actionargs2, rules.actiontype3, rules.actionargs3, rules.Persistent, rules.Triggers, " &
                         "rules.actionsecret1, rules.actionsecret2, rules.actionsecret3 " &
                         "FROM rules " &
                         "WHERE ([rules]![Enabled]=Yes) AND " &
                         "(([rules]![ruleStart]) <= #{0}# or [rules]![ruleStart] is null) AND " &
                         "(([rules]![ruleEnd]) >= #{0}# or [rules]![ruleEnd] is null)", DateTime.Now.ToString("yyyy-MM-dd"))

                ' Query the Global rules
                Dim GlobalRules As DataSet = dbHandler.getDataFromHQDB(GlobalQuery, "rules")

                ' Combine the global rules with the user rules and then place in an XMLdoc for future use
                rulesOnly.Merge(GlobalRules)
                ' The global query has no user or department filter, so every enabled, in-date
                ' global rule is added. After the merge each row becomes a rules element, and the
                ' //rules/... selections below depend on that.
                intCachedRules = New Xml.XmlDocument
                intCachedRules.LoadXml(rulesOnly.GetXml())

                ' This copy must be made before the rewrites below, so origxpath keeps the xpath
                ' exactly as the rule defines it.
                If Globals.InAPIMode Then

                    ' In API mode Put the Original XPath in a node within the Rule at the same level
                    For Each xpathNode As Xml.XmlNode In intCachedRules.SelectNodes("//rules/xpath")
                        Dim newNode As Xml.XmlElement = intCachedRules.CreateElement("origxpath")
                        newNode.InnerText = xpathNode.InnerText
                        xpathNode.ParentNode.AppendChild(newNode)
                    Next
                End If

                Dim CountVariables As Xml.XmlNodeList = intCachedRules.SelectNodes("//rules/xpath[contains(., 'count(')]")
                If CountVariables.Count > 0 Then
                    ' Removes the quotes from a number compared against count(), so it compares as
                    ' a number. For example, count(//a) > "3" becomes count(//a) > 3.
                    Const NumericPattern As String = "(?<=count\(.*\)\x20(=|>|<|!=|>=|<=)\x20*)\""(?<Number>(\d(\.\d+)?)*)\"""
                    Const NumericReplaceWith As String = "${Number}"
                    For Each countNode As Xml.XmlNode In CountVariables
                        countNode.InnerText = Regex.Replace(countNode.InnerText, NumericPattern, NumericReplaceWith)
                    Next
                End If

                ' Get all the matches that start or finish with Match 
                Dim MatchVariables As Xml.XmlNodeList = intCachedRules.SelectNodes("//rules/xpath[contains(., 'matches(')]")
                If MatchVariables.Count > 0 Then
                    Const RegexPattern As String = "(?<=matches\(\.,\x20*"")/(?<Pattern>.*)/(?="")"
                    Const ReplaceWith As String = "${Pattern}"
                    For Each matchNode As Xml.XmlNode In MatchVariables
                        matchNode.InnerText = Regex.Replace(matchNode.InnerText, RegexPattern, ReplaceWith)
                    Next
                End If

                ' Change the @DaysUntil, @HoursToNextFlight and @HoursToPreviousFlight into the proper 
                ' Xpath when it includes a value.
                ' Have to change Hours to Minutes as the watcher is only at the Minute intervals up until Now - Minute
                ' So if its 6.5 hours even, then have to make it 6 hours 30 minutes, otherwise it won't get picked up
                ' correctly when doing the Watcher Matches. Just like when Days are involved
                Dim HourNodeList As Xml.XmlNodeList = intCachedRules.SelectNodes("//rules/xpath[contains(., '@DaysUntil') or contains(., '@HoursToNextFlight') or contains(., '@HoursToPreviousFlight')]")
                If HourNodeList.Count > 0 Then
                    ' Only the quotes around the number are removed. For example, @DaysUntil [. >
                    ' "3" ] becomes @DaysUntil [. >  3 ]. The two spaces before the quote and the
                    ' space before ] must be present, or the text is left unchanged.
                    Const RegexPattern As String = "(?<Start>\@(HoursToNextFlight|HoursToPreviousFlight|DaysUntil)\x20\[\..*?\x20\x20)\""(?<Number>(\d(\.\d+)?)*)\""(?<End>\x20\])"
                    Const ReplaceWith As String = "${Start}${Number}${End}"
                    For Each HourNode As Xml.XmlNode In HourNodeList
                        HourNode.InnerText = Regex.Replace(HourNode.InnerText, RegexPattern, ReplaceWith)
                    Next
                End If

                ' Replace the Table elements with the table data from the tables
                ' Only need to do this once per rule set
                Try
                    ' Each "$Name$" is replaced by an or-list built from that lookup table. For
                    ' example, data [AB]Alpha,CD gives . = "AB" or . = "CD". Any exception ends
                    ' expansion for all remaining rules, and the text already replaced stays as it
                    ' is.
                    For Each tableNode As Xml.XmlNode In intCachedRules.SelectNodes("//rules/xpath[contains(., '[""$')]")
                        Dim tableData As Xml.XmlElement = intCachedRules.CreateElement("tablesinfo")
                        ' For evertime a table pattern appears, create sub nodes with the information from that table
                        For Each tableMatch As Match In Regex.Matches(tableNode.InnerText, "\""\$(?<Name>.*?)\$\""")
                            ' Get the table needed for this statement
                            Dim NameOfTable As String = tableMatch.Groups("Name").Value

                            ' allTables was cleared when this rebuild began, so the lookup tables
                            ' are read once per rebuild. An unknown table name, or a failed read of
                            ' the tables, yields Nothing, and the reference is left in the xpath.
                            Dim expressionInTable As String = TableManagement.allTables?.Tables("lookUpTables").AsEnumerable().Where(Function(db) db.ItemArray(0) = NameOfTable).Select(Function(db) db.ItemArray(1)).FirstOrDefault()
                            If Not String.IsNullOrEmpty(expressionInTable) Then
                                Dim newXpath As New StringBuilder
                                ' Entries are split on every comma, so a single value cannot
                                ' contain one.
                                Dim expressions As String() = expressionInTable.Split(","c)
                                Dim lastExpression As Integer = expressions.Length - 1
                                For expressionIndex As Integer = 0 To lastExpression
                                    ' if its in the format [A specific thing]Other thing then only check for [A specific thing]
                                    ' otherwise just check for anything that has Other thing in 
                                    Dim originalAndPNRValue As Match = Regex.Match(expressions(expressionIndex), "^\[(?<PNRValue>.*)\](?<DisplayValue>.*)", RegexOptions.None)
                                    ' With a [value] prefix, only the bracketed value is compared,
                                    ' and the text after it is not searched.
                                    If originalAndPNRValue.Success Then
                                        newXpath.AppendFormat(". = ""{0}""", EscapeForXPath(originalAndPNRValue.Groups("PNRValue").Value))
                                    Else
                                        newXpath.AppendFormat(". = ""{0}""", EscapeForXPath(expressions(expressionIndex)))
                                    End If
                                    If expressionIndex < lastExpression Then
                                        newXpath.Append(" or ")
                                    End If
                                Next
                                ' Replace the Table name with the XPATH for text searching
                                tableNode.InnerText = tableNode.InnerText.Replace(tableMatch.Value, newXpath.ToString)

                                ' Keeps the raw lookup text alongside the rule so the display can
                                ' show the table contents.
                                If Globals.InAPIMode Then
                                    'To give main display the xpath data of table for display purpose
                                    Dim xmlElem As Xml.XmlElement = intCachedRules.CreateElement("tabledata")
                                    Dim xmlAtt As Xml.XmlAttribute = intCachedRules.CreateAttribute("name")
                                    xmlAtt.InnerText = NameOfTable
                                    xmlElem.Attributes.Append(xmlAtt)
                                    xmlElem.InnerText = expressionInTable
                                    tableData.AppendChild(xmlElem)
                                End If
                            End If

                        Next
                        If Globals.InAPIMode Then
                            ' Appended for every rule with a table reference, even when no table
                            ' data was added.
                            tableNode.ParentNode.AppendChild(tableData)
                        End If
                    Next
                Catch ex As Exception
                End Try

                Dim TriggerList As Xml.XmlNodeList
                Try
                    ' Triggers holding ($...$) entry-trigger references are expanded. An exception
                    ' leaves this and every later trigger unchanged.
                    TriggerList = intCachedRules.SelectNodes("//rules/Triggers[contains(., '($') and contains(., '$)')]")

                    ' Replace any entry triggers with the data from the Entry Trigger, but as they are defined by a ()
                    ' the content within is only replaced with OR elements
                    ' as it caused problems when trying to import, especially with severals lines of data in an Export
                    ' into HTML view
                    For Each entryTriggerNode As Xml.XmlNode In TriggerList
                        Dim newTrigger As String = TriggerManagement.DecipherTablesInEntryTrigger(entryTriggerNode.InnerText)

                        entryTriggerNode.InnerText = newTrigger
                    Next
                Catch ex As Exception
                End Try

                ' Set the current PCC for the title/footer area of the main window
                Globals.DBLocationForDisplay = DatabaseHandler.dbFunctions.ConnectionPath()

                rulesOnly = Nothing
            End If

            ' The built document stays in use until the timer, CleanUp or getRules sets
            ' CachedRules to Nothing.
            Return intCachedRules

        End Get
        Set(ByVal value As Xml.XmlDocument)
            ' setter
            intCachedRules = value
        End Set
    End Property

    ''' <summary>
    ''' Create the required XML for the XPaths used for finding XML statements
    ''' </summary>
    ''' <returns>Rulings</returns>
    Protected Friend Shared Function getRules() As String

        ' Returns "NoRules" when there is no PCC or nothing matches, an empty string on any
        ' exception, and otherwise the transformed rule data.
        Try
            ' Get out easily if no PCC
            If Globals.CurrentValidPCC = "0" Or String.IsNullOrEmpty(Globals.CurrentValidPCC) Then
                ' A PCC of "0" is handled the same as no PCC.
                Return "NoRules"
            End If
            ' The XPath to retrieve the Rulings for this Trigger

            ' Join them togher into the proper XPath Query
            Dim RulingsXPath As New StringBuilder("rules[")
            ' Get only the rules for this trigger
            For Each Trigger As TriggerMatrix In TriggerManagement.TriggerArray
                ' Use the REgex pattern to check if its a match
                If Regex.IsMatch(Globals.LastCommand, Trigger.RegexTrigger) Then
                    ' Each trigger that fits adds one clause. Two fitting triggers give
                    ' rules[contains(Triggers, "X") or contains(Triggers, "Y")] once the trailing
                    ' " or " is cut below.
                    RulingsXPath.AppendFormat("contains(Triggers, ""{0}"") or ", Trigger.XPathTrigger)
                End If
            Next

            ' No trigger fits the last command, so no rule applies.
            If RulingsXPath.ToString = "rules[" Then Return "NoRules"
            ' get rid of and last dangling " or "
            RulingsXPath.Remove(RulingsXPath.Length - 4, 4)
            ' Close off the query section with a ]
            RulingsXPath.Append("]")

            ' Get the rule details 
            Dim ReturnString As String = Utils.TransformXML(RulingsXPath.ToString)
            ' An empty ruledata root, in either of its two serialized forms, means no rule
            ' applies.
            If ReturnString = "<ruledata/>" Or ReturnString = "<ruledata></ruledata>" Then
                MessageBox.Show("No PNR Watcher rules exist/enabled for your department", "Pelvirio PNR Watcher", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ReturnString = "NoRules"
            End If

            ' If the Timer is inactive then set the Cached Rulings to Nothing
            If RulesTimer.TimerMinutes.TotalMilliseconds = 0 Then
                ' With no timer, the next call reloads every rule from the database.
                CachedRules = Nothing
            End If

            Return ReturnString
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    Protected Friend Shared Sub CleanUp()
        intCachedRules = Nothing
    End Sub

    ''' <summary>
    ''' &amp; is replaced first, so the &amp; of the entities added afterwards is not escaped again.
    ''' For example, a"b&amp;c becomes a&amp;quot;b&amp;amp;c. Null or empty input is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function EscapeForXPath(item As String) As String

        Dim outString As String = item

        If Not String.IsNullOrEmpty(outString) Then
            outString = outString.Replace("&", "&amp;")
            outString = outString.Replace("'", "&apos;")
            outString = outString.Replace("""", "&quot;")
        End If

        Return outString

    End Function

End Class
