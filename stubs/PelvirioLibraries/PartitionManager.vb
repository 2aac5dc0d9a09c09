' Stand-in for the terminal window of a COM-hosted session (Viewpoint.PartitionManager). The
' terminal that calls the COM class is the active window while it has a session: here, while the
' host stand-in has one (HOST_BOOKING_FILE names an existing file, as HostXMLAccess checks).
Namespace Viewpoint
    Public Class PartitionManager
        Public ReadOnly Property is_windowActive As Boolean
            Get
                Dim path As String = Environment.GetEnvironmentVariable(PelvirioGalAccess.HostXMLAccess.BookingFileSetting)
                Return Not String.IsNullOrEmpty(path) AndAlso IO.File.Exists(path)
            End Get
        End Property
    End Class
End Namespace
