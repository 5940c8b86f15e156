''' <summary>
''' Fixed-size circular byte queue. CQ_Append adds bytes at the tail and CQ_Fetch takes them from the
''' head, wrapping around the end of the buffer. Bytes that do not fit are refused as a whole and
''' Err_CQ_Full is raised.
''' </summary>
Public Class CirQueue

    Private QueueArr() As Byte
    Private HeadPos As Integer
    Private QueueLen As Integer

    Public Event Err_CQ_Full()

    Public Sub New(ByVal QueueSize As Integer)
        QueueArr = New Byte(QueueSize - 1) {}
    End Sub

    ''' <summary>
    ''' Number of bytes queued.
    ''' </summary>
    Public ReadOnly Property CQ_Length() As Integer
        Get
            Return QueueLen
        End Get
    End Property

    ''' <summary>
    ''' Appends the first NoBytes bytes of ByteArr. Returns False, with nothing appended, when they do
    ''' not fit in the free space.
    ''' </summary>
    Public Function CQ_Append(ByVal ByteArr() As Byte, ByVal NoBytes As Integer) As Boolean
        If NoBytes > QueueArr.Length - QueueLen Then
            RaiseEvent Err_CQ_Full()
            Return False
        End If
        Dim TailPos As Integer = (HeadPos + QueueLen) Mod QueueArr.Length
        Dim FirstPart As Integer = Math.Min(NoBytes, QueueArr.Length - TailPos)
        Array.Copy(ByteArr, 0, QueueArr, TailPos, FirstPart)
        Array.Copy(ByteArr, FirstPart, QueueArr, 0, NoBytes - FirstPart)
        QueueLen = QueueLen + NoBytes
        Return True
    End Function

    ''' <summary>
    ''' Returns the first NoBytes queued bytes, or all of them when NoBytes is 0. Returns Nothing when
    ''' fewer bytes are queued. With PeekFlag the bytes stay queued.
    ''' </summary>
    Public Function CQ_Fetch(ByVal NoBytes As Integer, ByVal PeekFlag As Boolean) As Byte()
        If NoBytes = 0 Then NoBytes = QueueLen
        If NoBytes <= 0 Or NoBytes > QueueLen Then Return Nothing
        Dim FetchArr(NoBytes - 1) As Byte
        Dim FirstPart As Integer = Math.Min(NoBytes, QueueArr.Length - HeadPos)
        Array.Copy(QueueArr, HeadPos, FetchArr, 0, FirstPart)
        Array.Copy(QueueArr, 0, FetchArr, FirstPart, NoBytes - FirstPart)
        If Not PeekFlag Then
            HeadPos = (HeadPos + NoBytes) Mod QueueArr.Length
            QueueLen = QueueLen - NoBytes
        End If
        Return FetchArr
    End Function

End Class
