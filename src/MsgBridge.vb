' ------------------------------------------------------------------------------------------------
' The messages between the workstation and the trading server, as MsgBridge carries them.
'
' TCP, both directions: each message goes as a 4-byte big-endian length N followed by its N bytes.
' MsgBridge adds and strips that length; windows only see the messages. Numbers in the messages are
' big-endian (Utility.GetInt2ByteArr / GetNumber; signed ones two's complement, GetNumberBoth) and
' text is space padded.
'
' Requests (DispatchMsg(arr, requestId, replyId, form, SingleReply, EncryptFlag)):
'   Utility.GetSendArr      ReqPacketSize (300) bytes: 0 type, 4 tag (cMsgTag, ms since midnight),
'                           8 serial no (cSrNo), 12 group id, 16 clearing member (7), 23 member (7),
'                           30 trader (7); the body starts at cSendArrOffset (70).
'   Utility.GetSendArr_New  300 bytes: 0 type, 4 tag, 8 clearing member (10), 18 member (10),
'                           28 trader (10), 38 spaces (20), 58 "T", 63 "N"; body at
'                           cSendArrOffset_New (70).
'   Own length              a few windows build short requests that start with their own length:
'                           0 length of the rest, 4 type, 8 5000, then the body.
'   With EncryptFlag the first ReqPacketSize bytes are XORed with TheKey in place before sending
'   (Utility.DecryptSendArr undoes it; TheKey is 0 unless a logon sets it).
'
' Replies carry the reply id as their type: at 0, or at 4 after the length of an own-length reply.
' The reply code (0 success, 1 no data found, other codes errors) and text sit at:
'   old (answer to GetSendArr)      0 type, 4 tag, 8 code, 12 text (40), 52 member (7), 59 trader,
'                                   68 row count (2), records from 72. Packets of RepPacketSize
'                                   (512) bytes, padded (GetDLRows, the windows' FldReply enums).
'   new (answer to GetSendArr_New)  0 type, 4 tag, 8 the request's member text up to 58 (never a
'                                   zero byte at 8), 59 code, 63 text (150), 230 row count (2),
'                                   records from 232 (eBroadCastReply). Packets of
'                                   RepPacketSize_New (700) bytes, padded (GetDLRows_New).
'   own length                      0 length, 4 type, 8 tag, 12 code, 16 text (40), 56 member,
'                                   63 trader, 70 row count (2), records from 72; not padded.
'   A reply without rows may be the bare header. Each window's FldReply/FldReplyDet enums give
'   its records; reply ids are the request id + 100 (1458 -> 1558).
' A reply goes to the window that dispatched its reply id: into form.Tag, and when SingleReply is
' False also appended to Init.SocketRcvArr; a reply dispatched without a window goes to the
' UMSRouteRegister routes registered for its id. SingleReply True takes one reply and drops the node;
' otherwise the node stays until RemoveMsgNode, and the server ends the reply with the UMS 1605
' below, sent after the last packet.
'
' Unsolicited messages (UMS) on TCP: RepPacketSize bytes, 0 1600, 4 UMS type, 8 member (7),
' 15 trader (7), body from 24; a trade (1604) is RepPacketSize_New bytes. UMS 1605 carries at 24
' the reply id whose multi-packet reply is complete. They go to every UMSRouteRegister route
' registered for their type, as does any other message whose type no window waits for.
' On accepting a connection the server sends one message first (a UMS 1600 no route registers
' will do): FirstPacketFlag turns True with the first message after ConnectTCP.
'
' Broadcast, UDP multicast: one message per datagram, numbers little-endian, its type in the first
' 4 bytes. compUDP puts the datagram's length (4 bytes, little-endian) ahead of it, and the routes
' of BCastRouteRegister registered for the type get that length and the datagram.
' ------------------------------------------------------------------------------------------------

Imports System.ComponentModel

''' <summary>
''' Connects the windows to the trading server: sends their requests over compTCP, hands each reply
''' to the window that waits for it and every other message, and the broadcasts of compUDP, to the
''' UMSRoute objects registered for its type.
''' </summary>
Public Class MsgBridge
    Inherits System.ComponentModel.Component

    Public UMSRouteRegister As New List(Of UMSRoute)
    Public BCastRouteRegister As New List(Of UMSRoute)
    Public FirstPacketFlag As Boolean

    Private WithEvents TCPObj As compTCP
    Private WithEvents UDPObj As compUDP
    Private TCPConnected As Boolean
    Private UDPConnected As Boolean
    Private RecvQueue As New CirQueue(20000)
    Private MsgNodes As New List(Of MsgNode)

    ''' <summary>
    ''' A window waiting for replies of one reply id.
    ''' </summary>
    Private Class MsgNode
        Public ReplyId As Integer
        Public ReplyForm As Control
        Public SingleReply As Boolean
    End Class

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Container As IContainer)
        MyClass.New()
        Container.Add(Me)
    End Sub

    Public Function ConnectTCP(ByVal ConnIP As String, ByVal ConnPort As Integer) As Boolean
        If TCPConnected Then TCPObj.DisConnect()
        ' Disposing the replaced component closes its socket.
        If TCPObj IsNot Nothing Then TCPObj.Dispose()
        TCPObj = New compTCP
        RecvQueue = New CirQueue(20000)
        FirstPacketFlag = False
        TCPConnected = TCPObj.Connect(ConnIP, ConnPort)
        Return TCPConnected
    End Function

    Public Function ConnectUDP(ByVal GroupIP As String, ByVal MktPicPort As Integer, ByVal SpotPort As Integer, ByVal TickPort As Integer) As Boolean
        If UDPConnected Then UDPObj.DisConnect()
        UDPObj = New compUDP
        UDPConnected = UDPObj.Connect(GroupIP, MktPicPort, SpotPort, TickPort)
        Return UDPConnected
    End Function

    Public Sub StartMsgBridge()
        If TCPConnected Then TCPObj.StartReceive()
        If UDPConnected Then UDPObj.StartReceive()
    End Sub

    Public Sub StopMsgBridge()
        If TCPObj IsNot Nothing Then TCPObj.StopReceive()
        If UDPObj IsNot Nothing Then UDPObj.StopReceive()
    End Sub

    Public Sub DisConnectAll()
        If TCPConnected Then TCPObj.DisConnect()
        If UDPConnected Then UDPObj.DisConnect()
        TCPConnected = False
        UDPConnected = False
        MsgNodes.Clear()
    End Sub

    ''' <summary>
    ''' Sends SendArr and registers ReplyForm for the replies with ReplyId. Returns the number of
    ''' bytes of SendArr sent, 0 when it could not be sent.
    ''' </summary>
    Public Function DispatchMsg(ByVal SendArr() As Byte, ByVal RequestId As Integer, ByVal ReplyId As Integer, ByVal ReplyForm As Control, ByVal SingleReply As Boolean, ByVal EncryptFlag As Boolean) As Integer
        If Not TCPConnected Then Return 0
        If EncryptFlag Then
            For i As Integer = 0 To Math.Min(SendArr.Length, ReqPacketSize) - 1
                SendArr(i) = SendArr(i) Xor TheKey
            Next
        End If
        RemoveMsgNode(ReplyId)
        MsgNodes.Add(New MsgNode With {.ReplyId = ReplyId, .ReplyForm = ReplyForm, .SingleReply = SingleReply})

        Dim FrameArr(SendArr.Length + 3) As Byte
        Array.Copy(Utility.GetInt2ByteArr(SendArr.Length), 0, FrameArr, 0, 4)
        Array.Copy(SendArr, 0, FrameArr, 4, SendArr.Length)
        Debug.Print("From MsgBridge: Request " & RequestId.ToString & ", waiting for " & ReplyId.ToString)
        If TCPObj.SendData(FrameArr) <> FrameArr.Length Then
            RemoveMsgNode(ReplyId)
            Return 0
        End If
        Return SendArr.Length
    End Function

    Public Sub RemoveMsgNode(ByVal ReplyId As Integer)
        MsgNodes.RemoveAll(Function(Node) Node.ReplyId = ReplyId)
    End Sub

    Private Sub TCPObj_OnDataArrival(ByVal NoBytes As Integer, ByVal QLen As Integer) Handles TCPObj.OnDataArrival
        Dim DataArr() As Byte = Nothing
        Dim MsgLen As Integer
        If TCPObj.FetchData(DataArr, 0) = 0 Then Exit Sub
        RecvQueue.CQ_Append(DataArr, DataArr.Length)
        ' One message per pass, once its length and all its bytes are queued.
        Do While RecvQueue.CQ_Length >= 4
            MsgLen = Utility.GetNumber(RecvQueue.CQ_Fetch(4, True), 0, 4)
            If RecvQueue.CQ_Length < MsgLen + 4 Then Exit Do
            RecvQueue.CQ_Fetch(4, False)
            If MsgLen > 0 Then RouteMsg(RecvQueue.CQ_Fetch(MsgLen, False))
        Loop
    End Sub

    Private Sub RouteMsg(ByVal MsgArr() As Byte)
        FirstPacketFlag = True
        If MsgArr.Length < 8 Then Exit Sub
        Dim MsgType As Integer = Utility.GetNumber(MsgArr, 0, 4)
        If MsgType = 1600 Then
            PostToRoutes(UMSRouteRegister, Utility.GetNumber(MsgArr, 4, 4), MsgArr)
            Exit Sub
        End If
        ' A number below 1000 at 0 is the length of an own-length reply, whose type follows.
        If MsgType < 1000 Then MsgType = Utility.GetNumber(MsgArr, 4, 4)

        Dim Node As MsgNode = MsgNodes.Find(Function(N) N.ReplyId = MsgType)
        If Node Is Nothing Then
            PostToRoutes(UMSRouteRegister, MsgType, MsgArr)
            Exit Sub
        End If
        If Node.SingleReply Then
            MsgNodes.Remove(Node)
        Else
            Dim OldLen As Integer = SocketRcvArr.Length
            ReDim Preserve SocketRcvArr(OldLen + MsgArr.Length - 1)
            Array.Copy(MsgArr, 0, SocketRcvArr, OldLen, MsgArr.Length)
        End If
        If Node.ReplyForm IsNot Nothing Then Node.ReplyForm.Tag = MsgArr Else PostToRoutes(UMSRouteRegister, MsgType, MsgArr)
    End Sub

    Private Sub UDPObj_OnDataArrival(ByVal NoBytes As Integer, ByVal QLen As Integer) Handles UDPObj.OnDataArrival
        Dim DataArr() As Byte = Nothing
        Dim RecPos, RecLen As Integer
        If UDPObj.FetchData(DataArr, 0) = 0 Then Exit Sub
        ' The queue holds whole records: a 4-byte little-endian length, then that many bytes.
        Do While RecPos + 8 <= DataArr.Length
            RecLen = Utility.GetNumberLE(DataArr, RecPos, 4) + 4
            If RecLen < 8 Or RecPos + RecLen > DataArr.Length Then Exit Do
            Dim RecArr(RecLen - 1) As Byte
            Array.Copy(DataArr, RecPos, RecArr, 0, RecLen)
            PostToRoutes(BCastRouteRegister, Utility.GetNumberLE(RecArr, 4, 4), RecArr)
            RecPos = RecPos + RecLen
        Loop
    End Sub

    Private Sub PostToRoutes(ByVal RouteList As List(Of UMSRoute), ByVal UMSType As Integer, ByVal MsgArr() As Byte)
        ' A copy of the list, as a handler may add or remove routes.
        For Each Route As UMSRoute In RouteList.ToArray()
            If Route.IsRegistered(UMSType) Then Route.PostMsg(UMSType, MsgArr)
        Next
    End Sub

End Class
