' Stand-in for the terminal window of a COM-hosted session (Viewpoint.PartitionManager). The
' terminal that calls the COM class is the active window while it has a session: here, while the
' host stand-in has one (HostXMLAccess.HasSession).
Namespace Viewpoint
    Public Class PartitionManager
        Public ReadOnly Property is_windowActive As Boolean
            Get
                Return PelvirioGalAccess.HostXMLAccess.HasSession()
            End Get
        End Property
    End Class
End Namespace
