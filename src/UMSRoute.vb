''' <summary>
''' A subscription to messages that arrive without a request of the window waiting for them
''' (unsolicited messages, UMS, and broadcasts). The window registers the message types it wants and
''' adds the route to MsgBridge.UMSRouteRegister or BCastRouteRegister. For each such message the
''' bridge raises UMSArrived with its type, and the handler takes the message with Fetch.
''' </summary>
Public Class UMSRoute

    Private UMSTypes As New List(Of Integer)
    Private MsgQueue As New Queue(Of Byte())

    Public Event UMSArrived(ByVal UMSType As Integer)

    Public Sub RegisterUMSType(ByVal UMSType As Integer)
        If Not UMSTypes.Contains(UMSType) Then UMSTypes.Add(UMSType)
    End Sub

    Public Function IsRegistered(ByVal UMSType As Integer) As Boolean
        Return UMSTypes.Contains(UMSType)
    End Function

    ''' <summary>
    ''' Called by MsgBridge: queues the message and raises UMSArrived for it.
    ''' </summary>
    Public Sub PostMsg(ByVal UMSType As Integer, ByVal MsgArr() As Byte)
        MsgQueue.Enqueue(MsgArr)
        RaiseEvent UMSArrived(UMSType)
    End Sub

    ''' <summary>
    ''' Returns the oldest message not fetched yet, or an empty array when there is none.
    ''' </summary>
    Public Function Fetch() As Byte()
        If MsgQueue.Count = 0 Then Return New Byte(-1) {}
        Return MsgQueue.Dequeue()
    End Function

End Class
