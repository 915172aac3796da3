''' <summary>
''' Times the day-change slide: GetElapsedTime returns the seconds since its previous call, or
''' since Reset.
''' </summary>
Module HiResTimer
    Private Chrono As New Stopwatch
    Private Previous As Double

    Public Sub Start()
        Chrono.Start()
    End Sub

    Public Sub Reset()
        Previous = Chrono.Elapsed.TotalSeconds
    End Sub

    Public Function GetElapsedTime() As Double
        Dim Current As Double = Chrono.Elapsed.TotalSeconds
        GetElapsedTime = Current - Previous
        Previous = Current
    End Function
End Module
