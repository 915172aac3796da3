' Stand-in for CeRunApp, the wrapper of the device's run-at-time notifications, through which the
' phone's OS starts a program at a given time. Here the requests are only kept: nothing is started.

''' <summary>
''' The device's pending run-at-time requests: one per program.
''' </summary>
Public Class clsRunApp
    Friend Shared ReadOnly Pending As New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
End Class

Public Class Notify
    ''' <summary>
    ''' Asks the device to start the program at that time, in place of its pending request; a
    ''' default Date clears the request. Writes one line to the console per call.
    ''' </summary>
    Public Shared Function RunAppAtTime(ByVal program As String, ByVal time As Date) As Boolean
        If time = Nothing Then
            clsRunApp.Pending.Remove(program)
            Console.WriteLine("RunAppAtTime: " & program & " cleared")
        Else
            clsRunApp.Pending(program) = time
            Console.WriteLine("RunAppAtTime: " & program & " at " & time.ToString("yyyy-MM-dd HH:mm:ss"))
        End If
        Return True
    End Function
End Class
