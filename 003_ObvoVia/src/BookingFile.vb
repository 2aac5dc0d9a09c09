''' <summary>
''' Holds the current PNR in one shared XmlDocument, filled either from an XML string passed in by
''' the caller or from the booking file fetched through the host XML access object. Both loading
''' functions write into that same document. beautifyBookingFile then replaces it with
''' FixAndBeautify's output, and other code, such as the alert window title, queries it by XPath.
''' CleanUp drops the document, and the lazy getter supplies an empty one on the next read.
''' </summary>
Public Class BookingFile

    ''' <summary>
    ''' PNR in XML Format
    ''' </summary>
    Private Shared _pnrInXML As Xml.XmlDocument

    ''' <summary>
    ''' Call to get/set pnr XML.
    ''' </summary>
    Protected Friend Shared Property PNRInXML() As Xml.XmlDocument
        Get
            If _pnrInXML Is Nothing Then
                _pnrInXML = New Xml.XmlDocument()
            End If
            Return _pnrInXML
        End Get
        Set(ByVal value As Xml.XmlDocument)
            _pnrInXML = value
        End Set
    End Property

    ''' <summary>
    ''' Retrieve current booking file from Amadeus automation
    ''' </summary>
    Protected Friend Shared Function getBookingFile(ByVal externalBookingFile As String) As String
        ' A caller-supplied string is loaded as is and reported as success without checking for a
        ' CurAgncyPCC node.
        If Not String.IsNullOrEmpty(externalBookingFile) Then
            PNRInXML.LoadXml(externalBookingFile)
            Return ""
        End If

        Dim access As New PelvirioGalAccess.HostXMLAccess()
        Dim PNRString As String = String.Empty

        Try
            PNRString = access.retrieveCurrentBF(True, True, False, False, True)
            PNRInXML.LoadXml(PNRString)

            ' An empty result means success. When CurAgncyPCC is absent the loaded XML itself is
            ' returned, and on an exception the message is returned, so callers can treat any
            ' non-empty text as not usable.
            If PNRInXML.SelectNodes("//GenPNRInfo/CurAgncyPCC").Count = 0 Then
                Return PNRInXML.InnerXml
            End If

            Return ""
        Catch ex As Exception
            Return ex.Message
        Finally
            ' Runs on every path out of the Try, so the host connection is closed after both
            ' success and failure.
            access.CloseXML()
            access = Nothing
        End Try
    End Function


    Protected Friend Shared Function getPNRForTriggers(ByVal ActuallyRefresh As Boolean, ByVal externalBookingFile As String) As Boolean
        ' When ActuallyRefresh is False nothing is loaded and True is returned, leaving the
        ' document and CurrentValidPCC as they were.
        If ActuallyRefresh Then
            If Not String.IsNullOrEmpty(externalBookingFile) Then
                PNRInXML.LoadXml(externalBookingFile)
                ' This branch sits outside any Try, so a missing CurAgncyPCC node raises an
                ' exception to the caller instead of returning False.
                Globals.CurrentValidPCC = PNRInXML.SelectSingleNode("//GenPNRInfo/CurAgncyPCC").InnerText
                Return True
            End If

            Dim access As New PelvirioGalAccess.HostXMLAccess()
            Try
                Dim PNRString As String = access.retrieveCurrentBF(True, False, False, False)
                PNRInXML.LoadXml(PNRString)

                If PNRInXML.SelectNodes("//GenPNRInfo/CurAgncyPCC").Count = 0 Then
                    Return False
                End If
                'need the PCC to determine to add realtime cities
                Globals.CurrentValidPCC = PNRInXML.SelectSingleNode("//GenPNRInfo/CurAgncyPCC").InnerText

                Return True

            Catch ex As Exception
                ' Any load or XPath failure yields False, and CurrentValidPCC keeps its previous
                ' value.
                Return False

            Finally
                access.CloseXML()
                access = Nothing
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Beautify the current PNR XML into what can be used in XPath queries.
    ''' </summary>
    Protected Friend Shared Sub beautifyBookingFile(ByVal DoCountryCodeBeautify As Boolean)
        Dim fixObject As New FixAndBeautify()
        Try
            ' If fixPNRXML throws, the assignment never happens and the exception is swallowed, so
            ' the earlier document stays in place.
            PNRInXML = fixObject.fixPNRXML(PNRInXML, True, DoCountryCodeBeautify)
        Catch ex As Exception
        Finally
            fixObject = Nothing
        End Try
    End Sub

    Protected Friend Shared Sub CleanUp()
        PNRInXML = Nothing
    End Sub

End Class
