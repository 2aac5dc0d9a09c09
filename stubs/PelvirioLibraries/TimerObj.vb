' Stand-in for the COM timing library (TIMERLib): a timer that reports, as XML, the time since it
' was made.
Namespace TIMERLib
    Public Interface TimerObj
        Function GetResults() As String
    End Interface

    Public Class TimerObjClass
        Implements TimerObj

        Private ReadOnly started As DateTime = DateTime.Now

        Public Function GetResults() As String Implements TimerObj.GetResults
            Return String.Format("<timing started=""{0:s}"" elapsedMs=""{1}"" />{2}", started, CLng((DateTime.Now - started).TotalMilliseconds), Environment.NewLine)
        End Function
    End Class
End Namespace
