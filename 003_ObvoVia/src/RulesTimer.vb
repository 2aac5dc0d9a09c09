Imports System.Timers

''' <summary>
''' Timer functions for the Rulings
''' </summary>
''' <remarks></remarks>
Public Class RulesTimer
    ' Timer which allows us to get Cached Rulings every Now and again
    Private Shared WithEvents cacheTimer As System.Timers.Timer
    ''' <summary>
    ''' An unset TimeSpan is zero. A zero interval means no refresh timer runs, and getRules then
    ''' drops the cache after every call.
    ''' </summary>
    Private Shared _timerMinutes As System.TimeSpan
    ''' <summary>
    ''' The time between Rule Fetches
    ''' </summary>
    ''' <value>Timespan - number of minutes between Rule Fetches</value>
    Protected Friend Shared Property TimerMinutes As System.TimeSpan
        Get
            ' For a TimeSpan, Nothing is its default value, zero, so this test is true whenever no
            ' positive interval has been set.
            If _timerMinutes = Nothing Then
                _timerMinutes = New System.TimeSpan(0, 0, 0)
            End If
            Return _timerMinutes
        End Get
        Set(ByVal value As System.TimeSpan)
            _timerMinutes = value
        End Set
    End Property

    ''' <summary>
    ''' Setup the Rule Timers
    ''' </summary>
    ''' <remarks>Just sets up the Rulings Cache Timer</remarks>
    Protected Friend Shared Sub SetUpRulesTimer()

        ' Only a positive interval runs a timer. Otherwise any existing timer is stopped and
        ' released, so the cache is never cleared on a schedule.
        If TimerMinutes.TotalMilliseconds > 0 Then
            If cacheTimer Is Nothing Then
                cacheTimer = New System.Timers.Timer With {.AutoReset = True}
                AddHandler cacheTimer.Elapsed, AddressOf TimerHandler
            Else
                ' An existing timer is reused rather than replaced, so the Elapsed handler stays
                ' attached exactly once.
                cacheTimer.Stop()
            End If
            cacheTimer.Interval = TimerMinutes.TotalMilliseconds
            cacheTimer.Start()
        Else
            If cacheTimer IsNot Nothing Then
                cacheTimer.Stop()
                cacheTimer = Nothing
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handler for the Rulings Cache timer
    ''' </summary>
    ''' <remarks>Clears out the Cached Rulings</remarks>
    Private Shared Sub TimerHandler()
        ' Runs on a thread-pool thread at every interval. It only drops the cache, and the next
        ' read of CachedRules rebuilds it from the database.
        RulesManagement.CachedRules = Nothing
    End Sub

    ''' <summary>
    ''' Clean up Timer elements
    ''' </summary>
    ''' <remarks>Clears the Rulings Cache Timer</remarks>
    Protected Friend Shared Sub CleanUp()
        If cacheTimer IsNot Nothing Then cacheTimer.Stop()
        cacheTimer = Nothing
        ' Back at zero, getRules clears the cache after each use until SetUpRulesTimer runs with a
        ' new interval.
        TimerMinutes = System.TimeSpan.Zero
    End Sub
End Class
