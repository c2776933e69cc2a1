'Stand-in for the Roton engine's timer: raises Tick when its interval has passed since the last one.
Public Class Timer
    Public Event Tick(ByVal e As EventArgs)

    Private Interval As Long
    Private Watch As Stopwatch = Stopwatch.StartNew()

    Public Sub New(ByVal IntervalMicroseconds As Integer)
        Interval = IntervalMicroseconds
    End Sub

    Public Sub Proc()
        If Watch.Elapsed.Ticks \ 10 >= Interval Then
            Watch.Restart()
            RaiseEvent Tick(EventArgs.Empty)
        End If
    End Sub
End Class
