''' <summary>
''' A terminal action of a matched rule: a prompt, a table choice or an entry to make.
''' </summary>
Public Class ActionInfo
    Public Property ActionArgs As String
    Public Property PriorityPrefix As String
    Public Property RuleName As String
    Public Property TEEntry As String
    Public Property XPath As String
    Public Property OrigXPath As String
    Public Property TableInfo As Dictionary(Of String, String)
    Public Property Secret As Boolean
End Class
