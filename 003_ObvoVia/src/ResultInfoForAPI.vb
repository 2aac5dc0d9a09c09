' Carries the outcome of a check back to an API caller: the alerts and actions found, the commands
' to enter on screen, and a flag asking the caller to cancel the transmit.
Imports System.Collections.Generic
Public Class ResultInfoForAPI

    Private _allAlertsAndActions As New List(Of AlertActionItem)
    Private _commandsToEnterOnScreen As New List(Of String)
    Private _cancelTransmit As Boolean

    Public Property AllAlertsAndActions As List(Of AlertActionItem)
        Get
            Return _allAlertsAndActions
        End Get
        Set(value As List(Of AlertActionItem))
            _allAlertsAndActions = value
        End Set
    End Property

    Public Property CommandsToEnterOnScreen As List(Of String)
        Get
            Return _commandsToEnterOnScreen
        End Get
        Set(value As List(Of String))
            _commandsToEnterOnScreen = value
        End Set
    End Property

    Public ReadOnly Property PNRWatcherFoundIssues() As Boolean
        Get
            ' True when either list has an item. Or evaluates both sides, so a list set to Nothing
            ' throws.
            Return AllAlertsAndActions.Any() Or CommandsToEnterOnScreen.Any()
        End Get

    End Property

    Public Property CancelTransmit() As Boolean
        Get
            Return _cancelTransmit
        End Get
        Set(ByVal Value As Boolean)
            _cancelTransmit = Value
        End Set
    End Property
End Class
