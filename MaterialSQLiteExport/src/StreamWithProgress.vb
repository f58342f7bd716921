''' <summary>
''' Wraps a stream for reading and raises ProgressChanged after each read with the bytes read so far.
''' </summary>
Public Class StreamWithProgress
    Inherits IO.Stream

    ''' <summary>
    ''' Carries the running total and the inner stream's Length. A listener can compute a share from
    ''' these, for example 250000 of 1000000 bytes gives 25%.
    ''' </summary>
    Public Class ProgressChangedEventArgs
        Inherits EventArgs
        Public Property BytesRead As Long
        Public Property Length As Long

        Public Sub New(ByVal _BytesRead As Long, ByVal _Length As Long)
            BytesRead = _BytesRead
            Length = _Length
        End Sub
    End Class

    ''' <summary>
    ''' Raised synchronously on the reading thread once per Read call, so handlers slow down the
    ''' read itself.
    ''' </summary>
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

    ''' <summary>
    ''' There is no Dispose override, so disposing the wrapper leaves _Stream open. The caller still
    ''' owns the inner stream and must close it.
    ''' </summary>
    Private ReadOnly _Stream As IO.Stream
    ''' <summary>
    ''' Counts only bytes that passed through this wrapper, starting at 0 whatever the inner
    ''' stream's position was.
    ''' </summary>
    Private _BytesRead As Long = 0

    Public Sub New(ByVal stream As IO.Stream)
        _Stream = stream
    End Sub

    ''' <summary>
    ''' Adds the count actually returned, not the count requested. If 4096 bytes are asked for and
    ''' 1000 come back, the total grows by 1000. At end of stream Read returns 0, and the event
    ''' still fires with an unchanged total.
    ''' </summary>
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Dim iRead As Integer = _Stream.Read(buffer, offset, count)
        _BytesRead += iRead
        ' _Stream.Length is queried on every read, so the inner stream must support Length or each
        ' Read throws NotSupportedException.
        RaiseEvent ProgressChanged(Me, New ProgressChangedEventArgs(_BytesRead, _Stream.Length))
        Return iRead
    End Function

    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Return _Stream.Length
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            ' Reports the bytes read through this wrapper rather than the inner stream's own
            ' position.
            Return _BytesRead
        End Get
        Set(value As Long)
            Throw New NotSupportedException
        End Set
    End Property

    ''' <summary>
    ''' Nothing is buffered and writing is refused, so Flush has nothing to do.
    ''' </summary>
    Public Overrides Sub Flush()
    End Sub

    ''' <summary>
    ''' CanSeek is False, so the wrapper only moves forward and rejects seeking.
    ''' </summary>
    Public Overrides Function Seek(offset As Long, origin As IO.SeekOrigin) As Long
        Throw New NotSupportedException
    End Function

    Public Overrides Sub SetLength(value As Long)
        Throw New NotSupportedException
    End Sub

    Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
        Throw New NotSupportedException
    End Sub
End Class
