Option Explicit On
Imports DatabaseHandler
Imports System.Text.RegularExpressions
Imports System.Text

''' <summary>
''' Shared list of trigger patterns, loaded for the current user and PCC, and the matching of typed
''' commands against that list.
''' </summary>
Public Class TriggerManagement

    Protected Friend Shared lastTrigger As String = String.Empty
    Protected Friend Shared intTriggerFound As Boolean = False
    Private Shared alreadyDoingThis As Boolean = False

    Private Shared _triggerArray As ArrayList
    Public Shared Property TriggerArray() As ArrayList
        Get
            If _triggerArray Is Nothing Then
                _triggerArray = New ArrayList
            End If
            Return _triggerArray
        End Get
        Set(value As ArrayList)
            _triggerArray = value
        End Set
    End Property


    ''' <summary>
    ''' Returns False without matching while ProcessingPNRWatcher is set. The command is upper-cased
    ''' into LastCommand before matching. The first matching trigger wins, and its escaped form is
    ''' kept in lastTrigger.
    ''' </summary>
    Protected Friend Shared Function IsTrigger(ByVal Command As String) As Boolean
        If ProcessingPNRWatcher Then Return False
        LastCommand = Command.ToUpper
        ' Reset here so that a miss leaves intTriggerFound False.
        intTriggerFound = False
        For Each trig As TriggerMatrix In TriggerArray
            If Regex.IsMatch(LastCommand, trig.RegexTrigger) Then
                lastTrigger = trig.EscapedTrigger
                intTriggerFound = True
                Return True
            End If
        Next
        Return False
    End Function

    Protected Friend Shared Function GetTriggerList() As String
        Dim sbTriggers As New StringBuilder("Triggers Are:")
        sbTriggers.Append(Environment.NewLine)
        For Each ta As TriggerMatrix In TriggerArray
            sbTriggers.AppendLine(String.Format("{0}-{1}", ta.RegexTrigger, ta.EscapedTrigger))
        Next
        Return sbTriggers.ToString()
    End Function

    ''' <summary>
    ''' alreadyDoingThis stops a second load from starting while one is running. It is cleared on
    ''' the early exit, after the load and when the load fails.
    ''' </summary>
    Protected Friend Shared Sub setUpTriggers(refreshBooking As Boolean, externalBookingFile As String)
        Try

            If Not alreadyDoingThis Then

                ' The flag is set only after the booking has been fetched, so a failed fetch
                ' leaves it clear.
                If BookingFile.getPNRForTriggers(refreshBooking, externalBookingFile) Then
                    alreadyDoingThis = True
                    ' The sign-on in the first agent area of the booking decides whose triggers
                    ' are loaded.
                    UserManagement.validateUser(BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/AAAAreaAry/AAAAreaInfo/AgntID").InnerText) 'get the first agent ID to determine ownership of the file though we should never see this

                    ' An empty PCC or an unregistered sign-on loads nothing, and the current list
                    ' is kept.
                    If String.IsNullOrEmpty(CurrentValidPCC) Or String.IsNullOrEmpty(CurrentUser) Then
                        alreadyDoingThis = False
                        Exit Sub
                    End If
                    PopulateTriggerArray()
                    alreadyDoingThis = False
                End If

            End If

        Catch ex As Exception
            alreadyDoingThis = False
        End Try
    End Sub

    ''' <summary>
    ''' Same as setUpTriggers, but the sign-on is passed in rather than read from the booking.
    ''' </summary>
    Protected Friend Shared Sub setUpTriggersSmartPoint(son As String)
        Try

            If Not alreadyDoingThis Then
                alreadyDoingThis = True
                UserManagement.validateUser(son)

                If String.IsNullOrEmpty(CurrentValidPCC) Or String.IsNullOrEmpty(CurrentUser) Then
                    alreadyDoingThis = False
                    Exit Sub
                End If
                PopulateTriggerArray()
                alreadyDoingThis = False
            End If


        Catch ex As Exception
            alreadyDoingThis = False
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds TriggerArray from local rules, filtered by the user's department, and from
    ''' head-office rules. Each Triggers field holds a ";"-separated list.
    ''' </summary>
    Private Shared Sub PopulateTriggerArray()
        ' Cleared first, so if the local query fails the list holds head-office triggers only.
        TriggerArray.Clear()
        Dim db As New dbFunctions(CurrentValidPCC)
        'get relevant Triggers
        Dim ds As DataSet = db.getDataFromDB("SELECT Triggers FROM Rules, Users WHERE Triggers <> '' AND ([rules]![Enabled]=Yes) AND ([Users]![SON]='" & Replace(CurrentUser, "'", "''") & "') AND ([rules]![department] Like '%'+[Users]![Department]+'%');", "Triggers", Nothing, InAPIMode)
        Dim HQDS As DataSet = db.getDataFromHQDB("SELECT Triggers FROM Rules WHERE Triggers <> '' AND ([rules]![Enabled]=Yes)", "Triggers")

        ' Only a failed local query sets DataBaseCommsError. A failed head-office query just adds
        ' no triggers.
        If ds Is Nothing Then
            DataBaseCommsError = True
        End If

        RulesTimer.TimerMinutes = dbFunctions.CacheModeTimeSpan

        Dim triggers As New ArrayList ' we append trigger particles here
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then 'there will always be at least an ID column for each row?!
            For Each dr As DataRow In ds.Tables("Triggers").Rows
                triggers.AddRange(dr.ItemArray.GetValue(0).Split(";"))
            Next
        End If

        If HQDS IsNot Nothing AndAlso HQDS.Tables.Count > 0 Then 'there will always be at least an ID column for each row?!
            For Each dr As DataRow In HQDS.Tables("Triggers").Rows
                triggers.AddRange(dr.ItemArray.GetValue(0).Split(";"))
            Next
        End If

        'NB merge head office triggers in since it looks like we can want idential triggers across a PCC
        'OK we now have a load of triggers which may be very basic ie TTNPXL or they may be regular experssions
        For Each theString As String In triggers
            Dim basicTrig As String = theString.Trim
            If basicTrig Is String.Empty Then Continue For
            Dim regexTrig As String
            'Loop Through Triggers And replace bracket table with right syntax and / at start /end
            If basicTrig.StartsWith("/") And basicTrig.EndsWith("/") Then
                regexTrig = DecipherTablesInEntryTrigger(basicTrig)
                regexTrig = regexTrig.TrimStart("/").TrimEnd("/")
            ElseIf basicTrig.ToUpper.StartsWith("TKP") Or basicTrig.ToUpper.StartsWith("MCOP") Or basicTrig.ToUpper = "QEB" Then
                regexTrig = "(?:^" + basicTrig.ToUpper + ")"
            Else
                'do we need to massage it to a regex?
                regexTrig = FilterRegExSpecialChars(basicTrig)
                ' Plain triggers are escaped and must match as a whole word at the start or after
                ' "+" or "|". "TTN" matches "TTN" and "X+TTN" but not "TTNX".
                regexTrig = "(?:^" + regexTrig + "\b)|(?:[+|\|]" + regexTrig + "\b)"
            End If

            ' Duplicates are found by EscapedTrigger, which depends only on the basic text, so a
            ' trigger present both locally and at head office is added once.
            Dim trigger As New TriggerMatrix
            trigger.BasicTrigger = basicTrig.Trim
            trigger.RegexTrigger = regexTrig
            Dim blnAdd As Boolean = True
            For Each obj As TriggerMatrix In TriggerArray
                If trigger.CompareTo(obj) = 0 Then
                    blnAdd = False
                    Exit For
                End If
            Next

            If blnAdd Then
                TriggerArray.Add(trigger)
            End If

        Next
        'NB for unique entry triggers should match original trigger here eg TKN/PNRL/ACTV ...  - depends how mathiching is done on the check or on the indexing for later usage (bubbling)

        'set up our timer to reload triggers and rules periodically
        RulesTimer.SetUpRulesTimer()
    End Sub

    ' Some triggers have /($TABLENAME$)/ in them, we want to translate these into a regular expression which can be used for trigger matching
    Public Shared Function DecipherTablesInEntryTrigger(trigger As String) As String
        ' Each ($NAME$) is looked up in lookUpTables, with the name in column 0 and a comma list
        ' in column 1. An unknown name, an empty list or a failed read of the tables leaves the
        ' placeholder as it is. A table holding "AB,C.D" turns ($X$) into (AB|C\.D).
        Dim TableTriggers As MatchCollection = Regex.Matches(trigger, "\(\$(?<TableName>[A-z0-9]*)\$\)") ' Regex magic to extract the tableName from ($TABLENAME$)
        If TableTriggers.Count > 0 Then
            For Each TableTrigger As Match In TableTriggers

                Dim tableName As String = TableTrigger.Groups("TableName").Value
                Dim TableData As String = TableManagement.allTables?.Tables("lookUpTables").AsEnumerable().Where(Function(row) row.ItemArray(0) = tableName).Select(Function(db) db.ItemArray(1)).FirstOrDefault()
                If Not String.IsNullOrEmpty(TableData) Then
                    Dim tableTriggerString As New StringBuilder("(")
                    Dim AllTermsArray() As String = TableData.Split(",")
                    Dim lastIndex As Integer = AllTermsArray.Length - 1
                    For cnt1 As Integer = 0 To lastIndex

                        tableTriggerString.Append(FilterRegExSpecialChars(AllTermsArray(cnt1)))
                        If cnt1 < lastIndex Then
                            tableTriggerString.Append("|")
                        End If
                    Next
                    tableTriggerString.Append(")")
                    trigger = trigger.Replace(TableTrigger.Value, tableTriggerString.ToString)
                End If
            Next
        End If
        Return trigger
    End Function

    ' Makes sure that text doesn't contain any special characters, and if so makes them safe for Regex ?here¡ -> ?here\¡
    Private Shared Function FilterRegExSpecialChars(ByVal textToConvert As String) As String
        ' Need to escape \ first, as other filters use \
        textToConvert = textToConvert.ToUpper
        textToConvert = textToConvert.Replace("\", "\\").Replace("^", "\^").Replace("$", "\$").Replace(".", "\.").Replace("*", "\*").Replace("+", "\+").Replace("?", "\?").Replace("=", "\=").Replace("!", "\!")
        textToConvert = textToConvert.Replace(":", "\:").Replace("|", "\|").Replace("/", "\/").Replace("(", "\(").Replace(")", "\)").Replace("[", "\[").Replace("]", "\]").Replace("{", "\{").Replace("}", "\}")
        Return textToConvert
    End Function

    ''' <summary>
    ''' The TriggerArray getter creates a new empty list on its next use.
    ''' </summary>
    Protected Friend Shared Sub CleanUp()
        alreadyDoingThis = False
        TriggerArray = Nothing
        lastTrigger = Nothing
        intTriggerFound = Nothing
    End Sub
End Class

''' <summary>
''' One trigger: the text as configured and the regex built from it.
''' </summary>
Public Class TriggerMatrix
    Implements IComparable

    Public RegexTrigger As String
    Public BasicTrigger As String
    ''' <summary>
    ''' [, *, ?, #, - and ^ are each wrapped in brackets and ";" is appended, so "TK*" becomes
    ''' "TK[*];".
    ''' </summary>
    Public ReadOnly Property EscapedTrigger() As String
        Get
            Return BasicTrigger.Replace("[", "[[]").Replace("*", "[*]").Replace("?", "[?]").Replace("#", "[#]").Replace("-", "[-]").Replace("^", "[^]") & ";"
        End Get
    End Property

    ''' <summary>
    ''' A trigger with placeholders gives its expanded regex inside slashes; any other gives its
    ''' basic text. Both end in ";".
    ''' </summary>
    Public ReadOnly Property XPathTrigger() As String
        Get
            If BasicTrigger.Contains("($") And BasicTrigger.Contains("$)") Then
                '/^(TKWTKT)$/;
                Return "/" & RegexTrigger & "/;"
            Else
                Return BasicTrigger & ";"
            End If
        End Get
    End Property

    ''' <summary>
    ''' obj must be a TriggerMatrix. A result of 0 is treated as a duplicate.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim currTrig As TriggerMatrix = obj
        Return String.Compare(EscapedTrigger, currTrig.EscapedTrigger)
    End Function
End Class
