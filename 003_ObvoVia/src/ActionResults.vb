''' <summary>
''' What one rules run found: the alerts and the actions still to be carried out. Every list
''' starts empty, so callers add to them without checks.
''' </summary>
Public Class ActionResults
    Public Property CancelTransmit As Boolean
    Public Property AlertArray As New List(Of AlertActionItem)
    Public Property ExceptionArray As New List(Of AlertActionItem)
    Public Property StopCrypticArray As New List(Of AlertActionItem)
    Public Property TEPromptArray As New List(Of ActionInfo)
    Public Property TETableArray As New List(Of ActionInfo)
    Public Property TEEntryArray As New List(Of ActionInfo)
    Public Property LaunchFileArray As New List(Of String)
    Public Property LaunchAppArray As New List(Of Array)
    Public Property LaunchWebSiteArray As New List(Of Array)
End Class
