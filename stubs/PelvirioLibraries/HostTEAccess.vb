' Stand-in for the terminal host's entry access (PelvirioGalAccess.HostTEAccess): each entry is
' written where a user sees it, the console.
Namespace PelvirioGalAccess
    Public Class HostTEAccess

        Public Sub ExecuteTerminalEntry(ByVal entry As String)
            Console.WriteLine(">{0}", entry)
        End Sub

        Public Sub CloseTE()
        End Sub
    End Class
End Namespace
