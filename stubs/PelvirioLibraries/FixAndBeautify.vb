' Stand-in for the maker's booking-file tidier (PelvirioGalAccess.FixAndBeautify), as a small
' working replacement. It adds to each AirSeg what the rules compare as numbers: DaysUntil (whole
' days from today to its Dt), HoursToNextFlight and HoursToPreviousFlight (hours between its
' arrival and the next segment's departure, or the previous segment's arrival and its
' departure); and with countries on, a Country attribute on StartAirp and EndAirp.
Imports System.Globalization
Imports System.Xml
Imports Pelvirio.ApplicationFramework.Shared.WebApiServices

Namespace PelvirioGalAccess
    Public Class FixAndBeautify

        Public Function fixPNRXML(ByVal pnr As XmlDocument, ByVal beautify As Boolean, ByVal doCountryCodes As Boolean) As XmlDocument
            Dim segments As List(Of XmlElement) = pnr.SelectNodes("//AirSeg").Cast(Of XmlElement).ToList()
            For i As Integer = 0 To segments.Count - 1
                Dim segment As XmlElement = segments(i)
                SetNumber(segment, "DaysUntil", (Departure(segment).Date - DateTime.Today).TotalDays)
                If i < segments.Count - 1 Then
                    SetNumber(segment, "HoursToNextFlight", (Departure(segments(i + 1)) - Arrival(segment)).TotalHours)
                End If
                If i > 0 Then
                    SetNumber(segment, "HoursToPreviousFlight", (Departure(segment) - Arrival(segments(i - 1))).TotalHours)
                End If
                If doCountryCodes Then
                    For Each airport As XmlElement In segment.SelectNodes("StartAirp|EndAirp")
                        airport.SetAttribute("Country", Decoders.GetIATAInfoFromIATACode(airport.InnerText).CountryCodeTwoLetter)
                    Next
                End If
            Next
            Return pnr
        End Function

        Private Shared Sub SetNumber(ByVal segment As XmlElement, ByVal name As String, ByVal value As Double)
            segment.SetAttribute(name, Math.Round(value, 2).ToString(CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>
        ''' Dt is yyyyMMdd and StartTm HHmm.
        ''' </summary>
        Private Shared Function Departure(ByVal segment As XmlElement) As DateTime
            Return DateTime.ParseExact(segment("Dt").InnerText, "yyyyMMdd", CultureInfo.InvariantCulture).Add(Time(segment("StartTm")))
        End Function

        ''' <summary>
        ''' EndTm on the departure day moved on by DayChg days.
        ''' </summary>
        Private Shared Function Arrival(ByVal segment As XmlElement) As DateTime
            Dim dayChange As Integer = If(segment("DayChg") Is Nothing, 0, Integer.Parse(segment("DayChg").InnerText))
            Return Departure(segment).Date.AddDays(dayChange).Add(Time(segment("EndTm")))
        End Function

        Private Shared Function Time(ByVal hhmm As XmlElement) As TimeSpan
            Dim text As String = hhmm.InnerText.PadLeft(4, "0"c)
            Return New TimeSpan(Integer.Parse(text.Substring(0, 2)), Integer.Parse(text.Substring(2, 2)), 0)
        End Function
    End Class
End Namespace
