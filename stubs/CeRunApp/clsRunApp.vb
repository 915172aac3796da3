' Stand-in for CeRunApp, the wrapper of the device's run-at-time notifications, through which the
' phone's OS starts a program at a given time. Here each request is only written to the console:
' nothing is started.

''' <summary>
''' Imported by FrmMain; it holds nothing that the program calls.
''' </summary>
Public Class clsRunApp
End Class

Public Class Notify
    ''' <summary>
    ''' Asks the device to start the program at that time, in place of its pending request; a
    ''' default Date clears the request. Writes one line to the console per call.
    ''' </summary>
    Public Shared Function RunAppAtTime(ByVal program As String, ByVal time As Date) As Boolean
        If time = Nothing Then
            Console.WriteLine("RunAppAtTime: " & program & " cleared")
        Else
            Console.WriteLine("RunAppAtTime: " & program & " at " & time.ToString("yyyy-MM-dd HH:mm:ss"))
        End If
        Return True
    End Function
End Class
