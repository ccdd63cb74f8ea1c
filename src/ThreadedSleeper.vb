''' <summary>
''' Blocks the calling thread for a set number of milliseconds, 500 when a negative value is given,
''' and writes a console marker first.
''' </summary>
Friend Class ThreadedSleeper
    Private _iSleeper As Integer = 500
    Public Sub New(ByVal iSleeper As Integer)
        _iSleeper = 500
        If iSleeper >= 0 Then
            _iSleeper = iSleeper
        End If
    End Sub
    Public Sub DoSleep()
        Console.WriteLine("SLEEPING")
        Threading.Thread.Sleep(_iSleeper)
    End Sub
End Class
