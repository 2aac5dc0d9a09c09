Imports System.Text

Public Class ExceptionProcessor
    ''' <summary>
    ''' This provides a method of formatting an exception and its Inner Exceptions more efficiently as performing string concatenations
    ''' on ex.Message repeatedly is expensive from a performance perspective.
    ''' </summary>
    Protected Friend Shared Function GetInnerExceptionDetails(ByRef ex As Exception) As String
        Dim sbErrorDetail As New StringBuilder
        sbErrorDetail.Append(ex.Message)

        ' Follows the chain down to the innermost exception. For example, outer "A" with inner
        ' "B" gives "A", a newline, "Inner Exception: ", a newline, then "B".
        Dim innerException As Exception = ex.InnerException
        While Not innerException Is Nothing
            sbErrorDetail.AppendFormat("{0}Inner Exception: {0}{1}", Environment.NewLine, innerException.Message)
            innerException = innerException.InnerException
        End While

        Return sbErrorDetail.ToString
    End Function
End Class
