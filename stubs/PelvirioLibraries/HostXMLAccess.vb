' Stand-in for the terminal host's booking-file access (PelvirioGalAccess.HostXMLAccess). There is
' no host session here: the "current booking file" is the XML file that the environment setting
' HOST_BOOKING_FILE names. With none, it throws, as the host does without a session.
Namespace PelvirioGalAccess
    Public Class HostXMLAccess

        Public Const BookingFileSetting As String = "HOST_BOOKING_FILE"

        ''' <summary>
        ''' The flags choose which parts the host would retrieve; the file holds them all.
        ''' </summary>
        Public Function retrieveCurrentBF(ByVal withSession As Boolean, ByVal withPricing As Boolean, ByVal withFares As Boolean, ByVal withHistory As Boolean, Optional ByVal withGenInfo As Boolean = False) As String
            If Not HasSession() Then
                Throw New InvalidOperationException(String.Format("No host session: {0} names no booking file", BookingFileSetting))
            End If
            Return IO.File.ReadAllText(Environment.GetEnvironmentVariable(BookingFileSetting))
        End Function

        ''' <summary>
        ''' The host has a session while HOST_BOOKING_FILE names an existing file.
        ''' </summary>
        Public Shared Function HasSession() As Boolean
            Dim path As String = Environment.GetEnvironmentVariable(BookingFileSetting)
            Return Not String.IsNullOrEmpty(path) AndAlso IO.File.Exists(path)
        End Function

        Public Sub CloseXML()
        End Sub
    End Class
End Namespace
