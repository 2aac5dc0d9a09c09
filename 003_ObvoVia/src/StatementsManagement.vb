Imports System.IO
Imports System.Xml

''' <summary>
''' Records, per work area, which statements have already been matched, in an XML file under the
''' user's Documents folder.
''' </summary>
Public Class StatementsManagement

    ''' <summary>
    ''' The subfolder is created by createNewStatementsDoc when it does not exist.
    ''' </summary>
    Private Shared StatementsPath As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Pelvirio", "statements.xml")
    Private Shared Property StatementsXML As XmlDocument
        Get
            ' After CleanUp this gives an empty document, not the file's contents, until
            ' readMatchedStatementsDoc loads it again.
            If _statementsXML Is Nothing Then
                _statementsXML = New XmlDocument
            End If
            Return _statementsXML
        End Get
        Set(value As XmlDocument)
            _statementsXML = value
        End Set
    End Property
    Private Shared _statementsXML As XmlDocument

    ''' <summary>
    ''' Load the XML from the Alert File
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Shared Sub readMatchedStatementsDoc()
        Try
            If Not File.Exists(StatementsPath) Then
                createNewStatementsDoc()
            End If
            ' A file that fails to load is deleted and recreated, which discards every recorded
            ' statement in every area.
            StatementsXML.Load(StatementsPath)
        Catch f As Exception
            ' When the file is missing, the in-memory document is left as it was and only the
            ' message is shown.
            If File.Exists(StatementsPath) Then
                File.Delete(StatementsPath)
                createNewStatementsDoc()
                StatementsXML.Load(StatementsPath)
            End If
            If Not Globals.InAPIMode Then
                MessageBox.Show(String.Format("Error trying to read the Statements doc{0}{1} - it was automatically recreated", Environment.NewLine, f.Message), "Statements Doc Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Function to add the required watching criteria used by the XPATH to find XML statements to the Alert Window to monitor these statements if they exist
    ''' </summary>
    ''' <returns>True or False if it is in the Alert text file already</returns>
    ''' <remarks></remarks>
    Protected Friend Shared Function isNotInMatchedStatementsDoc(xpath As String, triggerUsed As String, ruleName As String) As Boolean

        Dim existingNodeList As XmlNodeList

        Try
            ' A statement counts as present only when area, trigger, rule name and the full text
            ' all match. The same text under another rule or trigger counts as new.
            Dim strXpath As String = String.Format("/statements/area[@name='{0}']/matchedstatement[@triggerUsed={1} and @ruleName={2} and .={3}]", Globals.CurrentAAA, XPathLiteral(triggerUsed), XPathLiteral(ruleName), XPathLiteral(xpath))
            existingNodeList = StatementsXML.SelectNodes(strXpath)
            If existingNodeList.Count = 0 Then
                Return True
            Else
                Return False
            End If
        Catch
            ' Any XPath error is treated as not present.
            Return True
        End Try

    End Function

    ''' <summary>
    ''' The value as an XPath string literal, quoted with whichever quote it lacks, or joined with
    ''' concat() when it holds both.
    ''' </summary>
    Private Shared Function XPathLiteral(value As String) As String
        value = If(value, String.Empty)
        If Not value.Contains("'") Then Return String.Format("'{0}'", value)
        If Not value.Contains("""") Then Return String.Format("""{0}""", value)
        Return String.Format("concat('{0}')", value.Replace("'", "',""'"",'"))
    End Function

    ''' <summary>
    ''' Function to add the required watching criteria used by the XPATH to find XML statements to the Alert Window to monitor these statements if they exist
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Shared Sub addToMatchedStatementsDoc(xpath As String, triggerUsed As String, ruleName As String, Optional retry As Boolean = True)
        Try

            Dim newNode As XmlElement = StatementsXML.CreateElement("matchedstatement")
            newNode.InnerText = xpath
            Dim newCriteriaAttrib As XmlAttribute = StatementsXML.CreateAttribute("triggerUsed")
            newCriteriaAttrib.InnerText = triggerUsed
            Dim newrulenameAttrib As XmlAttribute = StatementsXML.CreateAttribute("ruleName")
            newrulenameAttrib.InnerText = ruleName
            newNode.Attributes.Append(newCriteriaAttrib)
            newNode.Attributes.Append(newrulenameAttrib)
            ' A work area that the document lacks is added to it.
            Dim areaNode As XmlElement = StatementsXML.SelectSingleNode(String.Format("//area[@name='{0}']", Globals.CurrentAAA))
            If areaNode Is Nothing Then
                areaNode = StatementsXML.DocumentElement.AppendChild(StatementsXML.CreateElement("area"))
                areaNode.SetAttribute("name", Globals.CurrentAAA)
            End If
            areaNode.AppendChild(newNode)
            StatementsXML.Save(StatementsPath)

        Catch
            'If the Document is badly Badly Formed then we will delete it and re create it!
            ' It is tried once more; a second failure leaves the statement unrecorded.
            If retry Then
                createNewStatementsDoc()
                ' The rebuilt document has lost all earlier entries, so only this statement remains.
                addToMatchedStatementsDoc(xpath, triggerUsed, ruleName, False)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clear out all decided statements as the PNR has been logged off
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend Shared Sub clearMatchedStatementsDoc(Optional ClearAlertBox As Boolean = True)

        Try

            ' Reset the Bookingfile so everything reverts back to defaults
            BookingFile.PNRInXML = New XmlDocument
            If File.Exists(StatementsPath) Then
                ' StatementsXML itself is loaded from disk and cleared, so a later save keeps the
                ' clearing.
                Dim StatementDoc As XmlDocument = StatementsXML
                StatementDoc.Load(StatementsPath)

                ' Remove all previously listed Statements from the existing Alert Doc
                Try
                    Dim currentNodes As XmlNode
                    currentNodes = StatementDoc.SelectSingleNode(String.Format("//area[@name='{0}']", Globals.CurrentAAA))
                    ' Removes from the last child backwards so removals do not shift the positions
                    ' still to visit.
                    For XmlNodePosition As Short = CShort(currentNodes.ChildNodes.Count - 1) To 0 Step -1
                        currentNodes.RemoveChild(currentNodes.ChildNodes(XmlNodePosition))
                    Next
                    ' A missing area makes this block fail silently, nothing is saved, and the
                    ' alert window is still reset.
                    StatementDoc.Save(StatementsPath)
                Catch d As Exception
                End Try
                StatementDoc = Nothing
            Else
                ' A missing file is recreated with default areas, which also replaces
                ' StatementsXML.
                createNewStatementsDoc()
            End If

            ' Reset the Alert Box window, so it is ready for the next set of statements and remove previous alert notification
            If ClearAlertBox Then
                AlertWindowManagement.checkAlertWindow()
            End If

        Catch ex As Exception
            If Not Globals.InAPIMode Then
                MessageBox.Show(String.Format("Error Clearing Statements{0}{1}", Environment.NewLine, ex.Message), "Statements Doc Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Create a new statements doc 
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub createNewStatementsDoc()
        Try
            ' Only areas A to E are created. Loading replaces anything StatementsXML held before.
            StatementsXML.LoadXml("<statements><area name='A'/><area name='B'/><area name='C'/><area name='D'/><area name='E'/></statements>")
            Dim statementsFolder As String = IO.Path.GetDirectoryName(StatementsPath)
            If Not Directory.Exists(statementsFolder) Then
                Directory.CreateDirectory(statementsFolder)
            End If
            ' If the save fails, the in-memory document still holds the default areas.
            StatementsXML.Save(StatementsPath)
        Catch SaveDocError As Exception
            If Not Globals.InAPIMode Then
                MessageBox.Show(String.Format("Error creating new Statements document{0}{1}", Environment.NewLine, SaveDocError.Message), "Statements Doc Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub


    Protected Friend Shared Sub CleanUp()
        StatementsXML = Nothing
    End Sub

End Class
