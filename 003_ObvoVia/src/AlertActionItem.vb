''' <summary>
''' One alert, action notice or exception of a rules run. Public properties, since the alert
''' window binds lists of them.
''' </summary>
Public Class AlertActionItem
    Public Property TableType As String
    Public Property Priority As String
    Public Property RuleName As String
    Public Property Arguments As String
    Public Property XPath As String
    Public Property OrigXPath As String
    Public Property TableInfo As Dictionary(Of String, String)
    Public Property CausedCancelled As Boolean
End Class
