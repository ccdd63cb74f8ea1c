''' <summary>
''' Write-through stream that holds writes back so that the average rate since the first write
''' stays at or below the given bytes per second.
''' </summary>
Public Class ThrottledStream : Inherits System.IO.Stream
    ''' <summary>
    ''' The wrapped stream that receives every write; Close closes it as well, so the throttled
    ''' stream owns it once constructed.
    ''' </summary>
    Private _BaseStream As System.IO.Stream
    Private _BytesPerSecond As Long
    Private _BytesWritten As Long = 0
    Private _SW As New Stopwatch

    Public Sub New(ByVal oBaseStream As System.IO.Stream, ByVal iBytesPerSecond As Integer)
        _BaseStream = oBaseStream
        ' Raising the rate to at least 1 keeps the division in Write away from zero, so a zero or
        ' negative rate throttles to 1 byte per second.
        _BytesPerSecond = Math.Max(1, iBytesPerSecond)
    End Sub

    Public Overrides Sub Write(ByVal bBuffer() As Byte, ByVal iOffset As Integer, ByVal iCount As Integer)
        ' The clock starts on the first write, not at construction, so time before that write
        ' earns no allowance toward the rate.
        If Not _SW.IsRunning Then _SW.Start()
        _BaseStream.Write(bBuffer, iOffset, iCount)
        _BytesWritten += iCount
        ' The time these bytes may take at the set rate, less the time already spent.
        Dim iWait As Long = _BytesWritten * 1000 \ _BytesPerSecond - _SW.ElapsedMilliseconds
        ' Bytes go out first and the sleep follows. For example, at 1000 bytes per second with
        ' 5000 bytes written after 2000 ms, the wait is 5000*1000\1000 - 2000 = 3000 ms; when
        ' writing lags behind the rate, the wait is negative and no sleep happens.
        If iWait > 0 Then Threading.Thread.Sleep(CInt(iWait))
    End Sub

    Public Overrides Sub Close()
        _BaseStream.Close()
        MyBase.Close()
    End Sub

    Public Overrides Sub Flush()
        _BaseStream.Flush()
    End Sub

    ''' <summary>
    ''' Only writing is supported, so Read, Seek, Length, Position and SetLength all throw
    ''' NotSupportedException.
    ''' </summary>
    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Throw New NotSupportedException
        End Get
        Set(value As Long)
            Throw New NotSupportedException
        End Set
    End Property

    Public Overrides Function Read(ByVal bBuffer() As Byte, ByVal iOffset As Integer, ByVal iCount As Integer) As Integer
        Throw New NotSupportedException
    End Function

    Public Overrides Function Seek(ByVal lOffset As Long, ByVal oOrigin As System.IO.SeekOrigin) As Long
        Throw New NotSupportedException
    End Function

    Public Overrides Sub SetLength(ByVal lValue As Long)
        Throw New NotSupportedException
    End Sub
End Class
