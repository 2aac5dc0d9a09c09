' Stand-in for the terminal window of a COM-hosted session (Viewpoint.PartitionManager). No such
' terminal runs here, so its window is never the active one.
Namespace Viewpoint
    Public Class PartitionManager
        Public ReadOnly Property is_windowActive As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Namespace
