' Runs a booking file (PNR) against XML rules and turns every matching rule into actions. Invoke
' loads the booking file, checks the user and agency authorisation, and calls checkBF. checkBF
' evaluates each rule's XPath against the booking XML and fills an ActionResults object with
' alerts, prompts, table picks, terminal entries, file, app and web launches, and cancel requests.
' The caller later passes that object to ProcessActions, which runs the actions and shows the
' alerts. Shared state lives in Globals and BookingFile.PNRInXML, so Invoke must load the booking
' file before checkBF or ProcessActions use it. In API mode, failures are added to ExceptionArray
' instead of being shown in message boxes.
Imports System.Threading
Imports DatabaseHandler
Imports PelvirioSOASharedModels
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Wmhelp.XPath2
Imports PelvirioGalAccess
Imports System.Web
Imports System.Text
Imports System.Data.SqlClient
Imports System.Linq
Public Class MainProcessing
    ''' <summary>
    ''' Returns the actions for one booking file. The result is empty if the booking file cannot be
    ''' loaded, if the agency or user fails validation, or if an error is caught here.
    ''' Globals.ProcessingPNRWatcher is true while this runs.
    ''' </summary>
    Protected Friend Shared Function Invoke(ByVal externalBookingFile As String) As ActionResults

        ' Created up front so every exit path returns a non-null result that the database-error
        ' check further down can add to.
        Dim actionResults As New ActionResults
        'see if any rules applicable
        Globals.ProcessingPNRWatcher = True
        Try
            ' Waits for a delay read from the database before it retrieves the booking file.
            Thread.Sleep(dbFunctions.RetrieveDelayAmount)
            ' An empty or null response means the booking file was loaded into
            ' BookingFile.PNRInXML. Any other text is the error reported by the GDS.
            Dim responseMessage As String = BookingFile.getBookingFile(externalBookingFile)
            If String.IsNullOrEmpty(responseMessage) Then
                ' Stores the work area whose ActiveInd is 'Y'. If no area is active,
                ' SelectSingleNode returns Nothing and the InnerText access throws, which the
                ' Catch below handles.
                Globals.CurrentAAA = BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/AAAAreaAry/AAAAreaInfo[ActiveInd='Y']/AAAArea").InnerText
                Dim strProcessingPCC As String = BookingFile.PNRInXML.SelectSingleNode("//GenPNRInfo/CurAgncyPCC").InnerText
                ' True when the PCC in this booking file differs from the last PCC that passed
                ' validation. A change forces revalidation and clears the rule cache.
                Dim pccChange As Boolean = Not (Globals.CurrentValidPCC = strProcessingPCC)

                'If the Current Agency is not valid then rules should not execute, auth mishap
                If Not Globals.ValidPCCs.Contains(strProcessingPCC) And Not (Globals.InValidPCCs.Contains(strProcessingPCC)) Or pccChange Then
                    'validate the current user
                UserManagement.validateUser(BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/AAAAreaAry/AAAAreaInfo/AgntID").InnerText)
                    'is the cuurent agency valid?
                    If Globals.InAPIMode Then
                        ' In API mode the booking file reference is passed as well, so
                        ' authorisation can be checked for that request.
                        Validation.validateAuthorisationForAPI(strProcessingPCC, externalBookingFile)
                    Else
                        Validation.validateAuthorisation(strProcessingPCC)
                    End If
                    ' Cached rules belong to the previous PCC, so they are dropped here and
                    ' RulesManagement.getRules must reload them.
                    If pccChange Then
                        'Clear Cache for rules
                        RulesManagement.CachedRules = Nothing
                    End If
                End If
                ' Rules run only once the PCC is in the valid list and a current user is set. An
                ' agency found invalid, or a failed user check, gives an empty result.
                If Globals.ValidPCCs.Contains(strProcessingPCC) And Not String.IsNullOrEmpty(Globals.CurrentUser) Then
                    actionResults = checkBF()
                End If
            Else
                If Not Globals.InAPIMode Then
                    ' A GDS attach failure is shown only interactively. In API mode the caller
                    ' just receives the empty result.
                    MessageBox.Show(String.Format("Please check your GDS connection, unable to attach to GDS session{0}Error returned{0}{1}", Environment.NewLine, responseMessage), "Error Connecting", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            If Not Globals.InAPIMode Then
                ' All exceptions from loading, validation and rule processing end up here. The
                ' result stays as it was built before the failure.
                MessageBox.Show(String.Format("General Error - please report this to Pelvirio Solutions{0}{1}{0}{2}", Environment.NewLine, ex.StackTrace, ex.Message), "General Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
        ' Sits outside the Try, so the processing flag is cleared on both the normal path and the
        ' caught-exception path.
        Globals.ProcessingPNRWatcher = False
        ' Any database communication failure recorded in Globals during this run is added to the
        ' result as an exception entry, even when the other processing succeeded.
        If Globals.DataBaseCommsError Then
            actionResults.ExceptionArray.Add(New AlertActionItem() With {.TableType = "Exception", .Arguments = "DATABASE COMMS ISSUE - UNABLE TO COMMUNICATE WITH PNRWATCHER"})
        End If
        ' The caller normally passes this result to ProcessActions.
        Return actionResults

    End Function
    ''' <summary>
    ''' Evaluates every rule against the loaded booking file and gathers the actions of the rules
    ''' that match. In interactive mode, an XPath error, an action error or a general error shows a
    ''' message box and returns an empty ActionResults, which discards everything gathered so far.
    ''' In API mode the error is recorded and processing carries on.
    ''' </summary>
    Private Shared Function checkBF() As ActionResults
        Dim actionResults As New ActionResults
        ' Cleared once per evaluation. Any "Stop Cryptic Entry" action below can set it, and it
        ' then stays set for the rest of this pass.
        Globals.InternalCancelTransmit = False
        Dim rulesData As String = String.Empty
        Try
            'check to see if rulesData being used is correct version
            rulesData = RulesManagement.getRules()
            ' The sentinel "NoRules" means no rule set applies, so an empty result is returned
            ' before any XML is parsed.
            If rulesData = "NoRules" Then
                Return actionResults
            End If
            'read the rule matched statement that are in effect
            StatementsManagement.readMatchedStatementsDoc()
            'Take copy of the PNR in its current form
            'Process the rules
            Dim rulesInXML As New XmlDocument()
            ' Holds an unmodified copy of the booking file, taken before beautifyBookingFile runs,
            ' so that "XML Handoff" saves the document as it was retrieved.
            Dim PNRInXmlEvaluateCandidate As New XmlDocument()
            PNRInXmlEvaluateCandidate.LoadXml(BookingFile.PNRInXML.OuterXml)

            Dim ruleMatched As String = String.Empty
            Dim rulesXPath As String
            rulesInXML.LoadXml(rulesData)
            'See if the Booking File contains any country information
            Dim bfCountry As Boolean
            ' Checks whether any rule's xpath text mentions 'Country'. The answer tells
            ' beautifyBookingFile whether to prepare country data before the rules are evaluated
            ' against PNRInXML.
            bfCountry = (rulesInXML.SelectNodes("/ruledata/rule[contains(xpath, 'Country')]").Count > 0)
            BookingFile.beautifyBookingFile(bfCountry)

            ' Rules are processed in document order, so actions gather in the order of the rule
            ' file.
            For Each oMatchingNode As XmlNode In rulesInXML.SelectNodes("/ruledata/rule")
                'retrieve name attribute
                ruleMatched = oMatchingNode.SelectSingleNode("rulename").InnerText

                'retrieve xpath attribute
                rulesXPath = oMatchingNode.SelectSingleNode("xpath").InnerText
                ' origXPath and tableInfo are filled only in API mode. In interactive mode they
                ' stay empty but are still attached to every result item.
                Dim origXPath As String = String.Empty
                ' Maps each table name to its data for the current rule. It is created fresh for
                ' each rule.
                Dim tableInfo As New Dictionary(Of String, String)
                'Get the original Xpath and tables in API mode
                If Globals.InAPIMode Then
                    origXPath = oMatchingNode.SelectSingleNode("origxpath").InnerText

                    ' Each tabledata node carries its table name in a name attribute and its data
                    ' as inner text.
                    For Each oTableNode As XmlNode In oMatchingNode.SelectNodes("tablesinfo/tabledata")
                        Dim ruleTableName As String = oTableNode.SelectSingleNode("@name").InnerText
                        ' When the same table name appears twice, the first entry is kept and
                        ' later duplicates are ignored.
                        If Not tableInfo.ContainsKey(ruleTableName) Then
                            tableInfo.Add(oTableNode.SelectSingleNode("@name").InnerText, oTableNode.InnerText)
                        End If
                    Next

                End If

                'see if rule has been matched earlier and not executed
                If StatementsManagement.isNotInMatchedStatementsDoc(rulesXPath, TriggerManagement.lastTrigger, ruleMatched) Then
                    ' Holds the PNRBFRetrieve nodes that satisfy the rule. The rule's XPath is
                    ' used as a predicate, for example "//PNRBFRetrieve[" + rule + "]".
                    Dim oRuleNodesInBF As XmlNodeList
                    ' XPath 2.0 is tried first. A syntax error (XPST0003) from that engine
                    ' triggers a retry with the standard XPath 1.0 SelectNodes, so rules written
                    ' in either dialect can be evaluated.
                    Try
                        'evaluate rule statement
                        oRuleNodesInBF = BookingFile.PNRInXML.XPath2SelectNodes("//PNRBFRetrieve[" & rulesXPath & "]")
                    Catch xp2ex As XPath2Exception When xp2ex.ErrorCode = "XPST0003"
                        ' If the XPath 1.0 attempt also fails, the exception is not caught by the
                        ' handler below; it goes to the method-level Catch.
                        oRuleNodesInBF = BookingFile.PNRInXML.SelectNodes("//PNRBFRetrieve[" & rulesXPath & "]")
                    Catch ex As Exception
                        ' Builds a message that names the rule, the engine error and the XPath
                        ' being checked. It is used in both modes.
                        Dim xpathmsg As New StringBuilder()
                        xpathmsg.AppendFormat("There has been an XPath issue trying to match Rule Name: {0}{1}Please have an administrator check the rule logic{1}", ruleMatched, Environment.NewLine)
                        xpathmsg.AppendFormat("The details are :{0}{1}", ex.Message, Environment.NewLine)
                        xpathmsg.AppendFormat("The XPath being checked is: {0}{1}", rulesXPath, Environment.NewLine)
                        If Not Globals.InAPIMode Then
                            MessageBox.Show(xpathmsg.ToString, "Invalid Rule Logic", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ' In interactive mode, one bad rule stops the whole evaluation and
                            ' drops the actions already gathered.
                            Return New ActionResults
                        Else
                            actionResults.ExceptionArray.Add(New AlertActionItem() With {.TableType = "Exception", .RuleName = ruleMatched, .Arguments = String.Format("Invalid Rule Logic: {0}", xpathmsg.ToString), .XPath = rulesXPath, .OrigXPath = origXPath, .TableInfo = tableInfo})
                            ' In API mode the bad rule is recorded and the remaining rules are
                            ' still evaluated.
                            Continue For
                        End If

                    End Try
                    'evaluate return nodes in booking file for existence
                    If oRuleNodesInBF.Count > 0 Then

                        'add rule has been matched if set to not persistent
                        If oMatchingNode.SelectSingleNode("persistent").InnerText = "false" Then StatementsManagement.addToMatchedStatementsDoc(rulesXPath, TriggerManagement.lastTrigger, ruleMatched)

                        'take the rule's actions
                        Dim rulePriority As String = oMatchingNode.SelectSingleNode("priority").InnerText

                        ' A matched rule can have several action nodes. Each one adds to the
                        ' result lists of its type.
                        For Each oAction As XmlNode In oMatchingNode.SelectNodes("action")
                            ' Parsed outside the per-action Try. A missing or non-boolean secret
                            ' attribute is handled by the method-level Catch, which ends the whole
                            ' evaluation.
                            Dim isSecret As Boolean = Boolean.Parse(oAction.SelectSingleNode("@secret").InnerText)
                            Dim actionType As String = oAction.SelectSingleNode("@type").InnerText
                            ' "Select Action..." is the unselected placeholder value and produces
                            ' no action.
                            If actionType <> "Select Action..." Then
                                ' The inner text carries the action arguments. Several action
                                ' types pack extra parts after "?#?" separators.
                                Dim alertArguments = oAction.InnerText
                                Try
                                    Select Case actionType
                                        Case "Display Alert"
                                            ' Alerts are only gathered here. ProcessActions shows
                                            ' them together with the action results.
                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                            .TableType = "Alert",
                                            .Priority = rulePriority,
                                            .RuleName = ruleMatched,
                                            .Arguments = alertArguments,
                                            .XPath = rulesXPath,
                                            .OrigXPath = origXPath,
                                            .TableInfo = tableInfo
                                        })
                                        Case "Prompt For Input"
                                            ' Prompts are deferred. ProcessActions asks for the
                                            ' input and, if input is given, turns the prompt into
                                            ' a terminal entry.
                                            actionResults.TEPromptArray.Add(New ActionInfo() With {.ActionArgs = alertArguments, .PriorityPrefix = rulePriority, .RuleName = ruleMatched, .XPath = rulesXPath, .OrigXPath = origXPath, .TableInfo = tableInfo})
                                        Case "Select From Table"
                                            actionResults.TETableArray.Add(New ActionInfo() With {.ActionArgs = alertArguments, .PriorityPrefix = rulePriority, .RuleName = ruleMatched, .XPath = rulesXPath, .OrigXPath = origXPath, .TableInfo = tableInfo})
                                        Case "Open Word Document"
                                            ' The full argument string, including any "?#?"
                                            ' window-state suffix, is stored. ProcessActions
                                            ' splits it when it launches the file.
                                            actionResults.LaunchFileArray.Add(alertArguments)
                                            ' Greedy match up to the last ".doc". For
                                            ' "C:\f\brief.doc?#?Maximised" it yields
                                            ' "C:\f\brief.doc", which removes the suffix from the
                                            ' alert text.
                                            Dim wordDoc As New Regex(".*\.doc")
                                            ' Secret actions, and every action in API mode, run
                                            ' without a visible "opened" alert.
                                            If isSecret = False And Not Globals.InAPIMode Then
                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                                .TableType = "Action",
                                                .Priority = rulePriority,
                                                .Arguments = String.Format("Word Doc: {0} opened", wordDoc.Match(alertArguments)),
                                                .RuleName = ruleMatched,
                                                .XPath = rulesXPath,
                                                .OrigXPath = origXPath,
                                                .TableInfo = tableInfo
                                            })
                                            End If
                                        Case "Open Excel Workbook"
                                            actionResults.LaunchFileArray.Add(alertArguments)
                                            ' Same as the Word case, but the match ends at the
                                            ' last ".xls".
                                            Dim ExcelDoc As New Regex(".*\.xls")
                                            If isSecret = False And Not Globals.InAPIMode Then
                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                                .TableType = "Action",
                                                .Priority = rulePriority,
                                                .Arguments = String.Format("Excel Doc: {0} opened", ExcelDoc.Match(alertArguments)),
                                                .RuleName = ruleMatched,
                                                .XPath = rulesXPath,
                                                .OrigXPath = origXPath,
                                                .TableInfo = tableInfo
                                            })
                                            End If
                                        Case "Open Web Page"
                                            Dim webArguments As New ArrayList()
                                            ' Splits on the literal "?#?" (the question marks are
                                            ' escaped). For example, "target?#?Maximised" becomes
                                            ' {"target", "Maximised"}, which is passed on as the
                                            ' launch arguments.
                                            Dim pageDetails() As String = Regex.Split(alertArguments, "\?#\?")
                                            webArguments.AddRange(pageDetails)

                                            ' ProcessActions hands each stored array to
                                            ' Actions.launchWeb on a thread-pool thread.
                                            actionResults.LaunchWebSiteArray.Add(webArguments.ToArray)
                                            If isSecret = False And Not Globals.InAPIMode Then
                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                                .TableType = "Action",
                                                .Priority = rulePriority,
                                                .Arguments = String.Format("Web Page: {0} opened", alertArguments.Replace("?#?Maximised", "")),
                                                .RuleName = ruleMatched,
                                                .XPath = rulesXPath,
                                                .OrigXPath = origXPath,
                                                .TableInfo = tableInfo
                                            })
                                            End If
                                        Case "Open Other File"
                                            ' Stored unsplit, like the Word and Excel cases. The
                                            ' window state is taken from it later in
                                            ' ProcessActions.
                                            actionResults.LaunchFileArray.Add(alertArguments)
                                            If isSecret = False And Not Globals.InAPIMode Then
                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                                .TableType = "Action",
                                                .Priority = rulePriority,
                                                .Arguments = String.Format("File: {0} opened", alertArguments.Replace("?#?Maximised", "")),
                                                .RuleName = ruleMatched,
                                                .XPath = rulesXPath,
                                                .OrigXPath = origXPath,
                                                .TableInfo = tableInfo
                                            })
                                            End If
                                        Case "Launch Application"
                                            ' For example, "app.exe?#?-x?#?Maximised" gives three
                                            ' parts. The alert text below becomes "app.exe -x",
                                            ' because "?#?Maximised" is removed first and each
                                            ' remaining separator is replaced by a space.
                                            Dim appArguments() As String = Regex.Split(alertArguments, "\?#\?")
                                            actionResults.LaunchAppArray.Add(appArguments)

                                            If isSecret = False And Not Globals.InAPIMode Then
                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                                .TableType = "Action",
                                                .Priority = rulePriority,
                                                .Arguments = String.Format("Application: {0} started", alertArguments.Replace("?#?Maximised", "").Replace("?#?", " ")),
                                                .RuleName = ruleMatched,
                                                .XPath = rulesXPath,
                                                .OrigXPath = origXPath,
                                                .TableInfo = tableInfo
                                            })
                                            End If
                                        Case "Make Entry"
                                            ' The first part is the terminal entry. An optional
                                            ' second part, such as "ToScreen", decides in
                                            ' ProcessActions whether the entry is written to the
                                            ' screen or sent.
                                            Dim TEEntryDetails() As String = Regex.Split(alertArguments, "\?#\?")
                                            Dim TEEntryAction As String = String.Empty
                                            If TEEntryDetails.Count > 1 Then
                                                TEEntryAction = TEEntryDetails(1)
                                            End If
                                            ' Cryptic codes are substituted into the entry now, at
                                            ' evaluation time, rather than when the entry is
                                            ' executed.
                                            actionResults.TEEntryArray.Add(New ActionInfo() With {.TEEntry = Actions.SubstituteCrypticEntryCodes(TEEntryDetails(0)), .ActionArgs = TEEntryAction, .PriorityPrefix = rulePriority, .RuleName = ruleMatched, .Secret = isSecret, .XPath = rulesXPath, .OrigXPath = origXPath, .TableInfo = tableInfo})
                                        Case "Stop Cryptic Entry"
                                            ' In either of these two modes, the cancel check runs
                                            ' directly. Otherwise it runs only while the partition
                                            ' manager reports its window as active.
                                            If Globals.InSmartpointMode Or Globals.InAPIMode Then
                                                ' IndexOf is a substring test. "Trigger" anywhere in
                                                ' the arguments always cancels the transmit.
                                                If alertArguments.IndexOf("Trigger") > -1 Then
                                                    Globals.InternalCancelTransmit = True
                                                End If
                                                ' "End" cancels only if one of the last commands
                                                ' starts with E, TKP, HB or RNEX. Because "E" is a
                                                ' prefix, any command beginning with E qualifies.
                                                If alertArguments.IndexOf("End") > -1 And Globals.lastCommandList.Any(Function(lc) lc.StartsWith("E") Or lc.StartsWith("TKP") Or lc.StartsWith("HB") Or lc.StartsWith("RNEX")) Then
                                                    Globals.InternalCancelTransmit = True
                                                End If
                                                ' "TKP" cancels only if one of the last commands
                                                ' starts with TKP, HB or RNEX.
                                                If alertArguments.IndexOf("TKP") > -1 And Globals.lastCommandList.Any(Function(lc) lc.StartsWith("TKP") Or lc.StartsWith("HB") Or lc.StartsWith("RNEX")) Then
                                                    Globals.InternalCancelTransmit = True
                                                End If
                                                ' Tests the shared flag, not just this action's own
                                                ' checks. Once an earlier rule has cancelled, each
                                                ' later Stop Cryptic Entry action reports a cancel
                                                ' too.
                                                If Globals.InternalCancelTransmit Then
                                                    If Globals.InAPIMode Then
                                                        ' API callers receive cancels in their own list,
                                                        ' with CausedCancelled set, instead of as alerts.
                                                        actionResults.StopCrypticArray.Add(New AlertActionItem() With {
                                                        .TableType = "Action",
                                                        .Priority = rulePriority,
                                                        .Arguments = String.Format("Cryptic entries containing {0} cancelled", Globals.LastCommand),
                                                        .RuleName = ruleMatched,
                                                        .XPath = rulesXPath,
                                                        .OrigXPath = origXPath,
                                                        .TableInfo = tableInfo,
                                                        .CausedCancelled = True
                                                    })
                                                    ElseIf isSecret = False Then
                                                        ' Looks for an existing cancel alert for the same
                                                        ' last command. If several rules cancel the same
                                                        ' command, one alert is shown, listing their rule
                                                        ' names on separate lines.
                                                        Dim prevAlert As AlertActionItem = actionResults.AlertArray.Find(Function(item As AlertActionItem) item.Arguments.Contains(String.Format("Cryptic entries containing {0} cancelled", Globals.LastCommand)))
                                                        If prevAlert Is Nothing Then
                                                            actionResults.AlertArray.Add(New AlertActionItem() With {
                                                            .TableType = "Action",
                                                            .Priority = rulePriority,
                                                            .Arguments = String.Format("Cryptic entries containing {0} cancelled", Globals.LastCommand),
                                                            .RuleName = ruleMatched,
                                                            .XPath = rulesXPath
                                                        })
                                                        Else
                                                            prevAlert.RuleName = prevAlert.RuleName + Environment.NewLine + ruleMatched
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' Outside the two modes above, a cancel is
                                                ' considered only when the partition manager reports
                                                ' its window as active. The checks inside then
                                                ' repeat the ones above.
                                                Dim viewpointInterface As New Viewpoint.PartitionManager
                                                If viewpointInterface.is_windowActive Then
                                                    If alertArguments.IndexOf("Trigger") > -1 Then
                                                        Globals.InternalCancelTransmit = True
                                                    End If
                                                    If alertArguments.IndexOf("End") > -1 And Globals.lastCommandList.Any(Function(lc) lc.StartsWith("E") Or lc.StartsWith("TKP") Or lc.StartsWith("HB") Or lc.StartsWith("RNEX")) Then
                                                        Globals.InternalCancelTransmit = True
                                                    End If
                                                    If alertArguments.IndexOf("TKP") > -1 And Globals.lastCommandList.Any(Function(lc) lc.StartsWith("TKP") Or lc.StartsWith("HB") Or lc.StartsWith("RNEX")) Then
                                                        Globals.InternalCancelTransmit = True
                                                    End If
                                                    If Globals.InternalCancelTransmit Then

                                                        If isSecret = False Then
                                                            Dim prevAlert As AlertActionItem = actionResults.AlertArray.Find(Function(item As AlertActionItem) item.Arguments.Contains(String.Format("Cryptic entries containing {0} cancelled", Globals.LastCommand)))
                                                            If prevAlert Is Nothing Then
                                                                ' This branch is never reached in API mode, so the
                                                                ' alert leaves out OrigXPath and TableInfo.
                                                                actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action", .Priority = rulePriority, .Arguments = String.Format("Cryptic entries containing {0} cancelled", Globals.LastCommand), .RuleName = ruleMatched, .XPath = rulesXPath})
                                                            Else
                                                                prevAlert.RuleName = prevAlert.RuleName + Environment.NewLine + ruleMatched
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If


                                        Case "XML Handoff"
                                            Dim currentTime As DateTime = DateTime.Now
                                            ' The arguments give a target folder. The file name is
                                            ' a 13-digit timestamp: a two-digit year, then month,
                                            ' day, hour, minute, second and tenths of a second,
                                            ' followed by ".xml".
                                            PNRInXmlEvaluateCandidate.Save(IO.Path.Combine(alertArguments, String.Format("{0:yyMMddHHmmssf}.xml", currentTime)))

                                        Case "Invoke Viewpoint Action"
                                    End Select
                                Catch ex As Exception
                                    ' Any failure while building one action is handled here.
                                    ' Interactive mode stops with an empty result, while API mode
                                    ' records the failure and moves to the next action.
                                    If Not Globals.InAPIMode Then
                                        MessageBox.Show(String.Format("There has been an Action/Alert issue on Rule Name: {0}{1}Please have the rule checked by an administrator", ruleMatched, Environment.NewLine), "Invalid Action", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Return New ActionResults
                                    Else
                                        actionResults.ExceptionArray.Add(New AlertActionItem() With {.TableType = "Exception", .RuleName = ruleMatched, .Arguments = "Invalid Action: There has been an Action/Alert issue", .XPath = rulesXPath, .OrigXPath = origXPath, .TableInfo = tableInfo})
                                    End If
                                End Try

                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' The report includes the exception, the full booking file XML and the raw rule data,
            ' to help diagnose which rule failed.
            Dim errorDetails = String.Format("Message{0}{1}{0}StackTrace{0}{2}{0}PNR{0}{3}{0}Rules{0}{4}", Environment.NewLine, ex.Message, ex.StackTrace, BookingFile.PNRInXML.OuterXml, rulesData)
            If Not Globals.InAPIMode Then
                MessageBox.Show(errorDetails, "PNRWatcher - Error Processing Rules", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return New ActionResults
            Else
                ' In API mode the actions gathered before the failure are returned along with the
                ' exception entry.
                actionResults.ExceptionArray.Add(New AlertActionItem() With {.TableType = "Exception", .Arguments = String.Format("Error Processing Rules: {0}", errorDetails)})
                Return actionResults
            End If
        End Try
        Return actionResults
    End Function
    ''' <summary>
    ''' Runs the actions gathered by checkBF. It fills prompts and table picks, launches files, apps
    ''' and pages, and sends terminal entries. It then shows the gathered alerts and returns the
    ''' entries that were marked for the screen, which were not sent.
    ''' </summary>
    Protected Friend Shared Function ProcessActions(actionResults As ActionResults) As List(Of String)
        Dim screenEntries As New List(Of String)
        ' Prompts are resolved before the entries are sent. Any prompt that gets input is appended
        ' to TEEntryArray, after the "Make Entry" items gathered earlier.
        If actionResults.TEPromptArray.Count > 0 Then
            For Each alert As ActionInfo In actionResults.TEPromptArray
                ' The failure message reads the second "?#?" part, which is used as the name of
                ' the entry.
                Dim appArguments() As String = Regex.Split(alert.ActionArgs, "\?#\?")
                ' An empty or null answer counts as "not enough or no data". The prompt is then
                ' reported as failed and nothing is sent for it.
                alert.TEEntry = Actions.promptForInput(appArguments)
                If String.IsNullOrEmpty(alert.TEEntry) Then
                    actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action",
                                                             .Priority = alert.PriorityPrefix,
                                                             .Arguments = String.Format("ACTION FAILED - Either not enough, or no data provided for entry {0}", appArguments(1)),
                                                             .RuleName = alert.RuleName
                                                             })
                Else
                    actionResults.TEEntryArray.Add(alert)
                End If
            Next
        End If
        If actionResults.TETableArray.Count > 0 Then
            For Each alert As ActionInfo In actionResults.TETableArray
                ' Works like the prompts above. A pick from the table becomes the entry, and no
                ' pick produces a failure alert.
                Dim appArguments() As String = Regex.Split(alert.ActionArgs, "\?#\?")
                alert.TEEntry = Actions.SelectFromTable(appArguments)
                If String.IsNullOrEmpty(alert.TEEntry) Then
                    actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action",
                                                             .Priority = alert.PriorityPrefix,
                                                             .Arguments = String.Format("ACTION FAILED - No Selection made for entry {0}", appArguments(1)),
                                                             .RuleName = alert.RuleName
                                                             })
                Else
                    actionResults.TEEntryArray.Add(alert)
                End If
            Next
        End If
        ' A second "?#?" part gives the window state, for example "a.xls?#?Maximised". Without
        ' one, the file opens "Minimised".
        For Each ActionFile As String In actionResults.LaunchFileArray
            Dim AppArguments() As String = Regex.Split(ActionFile, "\?#\?")
            If AppArguments.Length > 1 Then
                Actions.launchFile(AppArguments(0), AppArguments(1))
            Else

                Actions.launchFile(ActionFile, "Minimised")
            End If

        Next
        ' Apps and web pages are queued on the thread pool, so launching them does not block the
        ' entries or alerts that follow. Each stored array is passed as the callback state.
        For Each ActionApp As Array In actionResults.LaunchAppArray
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Actions.launchApp), ActionApp)
        Next

        For Each ActionSite As Array In actionResults.LaunchWebSiteArray
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Actions.launchWeb), ActionSite)
        Next
        ' The terminal session is opened only when there are entries, and it is closed after both
        ' loops.
        If actionResults.TEEntryArray.Count > 0 Then
            Dim CryptResults As New List(Of ActionInfo)
            Dim viewpointTE As New HostTEAccess
            For Each Action As ActionInfo In actionResults.TEEntryArray
                ' Exact E, ER, ET, EM, EL, and entries starting with TKP, HB:, RNEX or QEB, are
                ' set aside. They run after every other entry in this pass, whatever their rule
                ' order.
                If Action.TEEntry = "E" Or Action.TEEntry = "ER" Or Action.TEEntry = "ET" Or Action.TEEntry = "EM" Or Action.TEEntry = "EL" Or Action.TEEntry.StartsWith("TKP") Or Action.TEEntry.StartsWith("HB:") Or Action.TEEntry.StartsWith("RNEX") Or Action.TEEntry.StartsWith("QEB") Then
                    CryptResults.Add(Action)
                Else
                    ' "ToScreen" entries are not executed. They are collected for the caller to
                    ' place on the screen.
                    If Action.ActionArgs = "ToScreen" Then
                        screenEntries.Add(Action.TEEntry)
                        If Action.Secret = False Then
                            actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action",
                                                                    .Priority = Action.PriorityPrefix,
                                                                    .Arguments = String.Format("Cryptic Entry: {0} made on Screen", Action.TEEntry),
                                                                    .RuleName = Action.RuleName})
                        End If
                    Else
                        viewpointTE.ExecuteTerminalEntry(Action.TEEntry)
                        If Action.Secret = False Then
                            actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action",
                                                                    .Priority = Action.PriorityPrefix,
                                                                    .Arguments = String.Format("Cryptic Entry: {0} sent", Action.TEEntry),
                                                                    .RuleName = Action.RuleName})
                        End If
                        ' Leaves 200 ms between consecutive sent entries. Screen entries add no
                        ' delay.
                        Thread.Sleep(200)
                    End If
                End If
            Next
            ' Runs the entries held back above, in the order they were gathered, with the same
            ' screen-or-send handling.
            For Each Action As ActionInfo In CryptResults
                If Action.ActionArgs = "ToScreen" Then
                    screenEntries.Add(Action.TEEntry)
                    If Action.Secret = False Then
                        actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action",
                                                                    .Priority = Action.PriorityPrefix,
                                                                    .Arguments = String.Format("Cryptic Entry: {0} made on Screen", Action.TEEntry),
                                                                    .RuleName = Action.RuleName})
                    End If
                Else
                    viewpointTE.ExecuteTerminalEntry(Action.TEEntry)
                    If Action.Secret = False Then
                        actionResults.AlertArray.Add(New AlertActionItem() With {.TableType = "Action",
                                                                    .Priority = Action.PriorityPrefix,
                                                                    .Arguments = String.Format("Cryptic Entry: {0} sent", Action.TEEntry),
                                                                    .RuleName = Action.RuleName})
                    End If
                    Thread.Sleep(200)
                End If
            Next
            ' Closes the terminal session once both groups of entries have been processed.
            viewpointTE.CloseTE()
            viewpointTE = Nothing
        End If
        ' The alert window is checked first. Alerts are shown only if at least one exists,
        ' including the failure and entry alerts added in this method.
        AlertWindowManagement.checkAlertWindow()
        If actionResults.AlertArray.Count > 0 Then AlertWindowManagement.displayAlert(actionResults.AlertArray)

        ' May be empty. The caller places these entries on the screen.
        Return screenEntries
    End Function
End Class
