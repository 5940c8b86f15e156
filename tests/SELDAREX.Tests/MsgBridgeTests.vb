Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports SELDAREX

''' <summary>
''' The message bridge against a stand-in server on 127.0.0.1, its queue, and the number and
''' status readers of the replies. Needs a display (Xvfb): compTCP polls with a Windows Forms timer.
''' </summary>
Public Class MsgBridgeTests
    Implements IDisposable

    ' The bridge of a program started by an earlier test, given back when the test ends.
    Private ReadOnly ProgramBridge As MsgBridge = Init.NIML_MsgBridge

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test that replaced the shared bridge must drop its socket, or the connection would
        ' outlive the test; the earlier program's bridge is then put back for later tests.
        If Init.NIML_MsgBridge IsNot ProgramBridge Then Init.NIML_MsgBridge.DisConnectAll()
        Init.NIML_MsgBridge = ProgramBridge
    End Sub

    ''' <summary>
    ''' Accepts one connection on a free port of 127.0.0.1 and runs Serve on it in the background.
    ''' </summary>
    Private Shared Function StartServer(ByVal Serve As Action(Of NetworkStream)) As Integer
        ' Port 0 lets the system pick any free port; the chosen port is readable only after Start,
        ' which is why the return line comes last.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim ServerThread As New Thread(Sub()
                                           Using Client As TcpClient = Listener.AcceptTcpClient()
                                               Serve(Client.GetStream())
                                               ' Holds the connection open after the replies so the
                                               ' client can read them before the socket closes;
                                               ' Listener.Stop runs only after that.
                                               Thread.Sleep(3000)
                                           End Using
                                           Listener.Stop()
                                       End Sub)
        ServerThread.IsBackground = True
        ServerThread.Start()
        Return CType(Listener.LocalEndpoint, IPEndPoint).Port
    End Function

    ''' <summary>
    ''' Reads one framed request: a 4-byte big-endian length, then the message.
    ''' </summary>
    Private Shared Function ReadMsg(ByVal Stream As NetworkStream) As Byte()
        Dim LenArr As Byte() = ReadBytes(Stream, 4)
        ' The 4-byte prefix is decoded with GetNumber, the same reader the number test checks
        ' against GetInt2ByteArr, the encoder WriteMsg uses for its prefix.
        Return ReadBytes(Stream, Utility.GetNumber(LenArr, 0, 4))
    End Function

    Private Shared Function ReadBytes(ByVal Stream As NetworkStream, ByVal Count As Integer) As Byte()
        Dim Arr(Count - 1) As Byte
        Dim Done As Integer = 0
        While Done < Count
            ' A single Read may return fewer bytes than asked, so the loop keeps filling from
            ' offset Done until Count bytes have arrived.
            Done += Stream.Read(Arr, Done, Count - Done)
        End While
        Return Arr
    End Function

    Private Shared Sub WriteMsg(ByVal Stream As NetworkStream, ByVal MsgArr As Byte())
        ' The prefix is the body length alone, without counting its own 4 bytes.
        Stream.Write(Utility.GetInt2ByteArr(MsgArr.Length), 0, 4)
        Stream.Write(MsgArr, 0, MsgArr.Length)
    End Sub

    ''' <summary>
    ''' A message of Size bytes with the 4-byte numbers given from offset 0 on.
    ''' </summary>
    Private Shared Function Msg(ByVal Size As Integer, ByVal ParamArray Numbers As Integer()) As Byte()
        Dim Arr(Size - 1) As Byte
        For i As Integer = 0 To Numbers.Length - 1
            ' Number i lands at offset i*4. For example, Msg(72, 68, 2501) is 72 bytes with 68 at
            ' 0 to 3 and 2501 at 4 to 7, and the rest zero. Size must leave room for every number
            ' given.
            Array.Copy(Utility.GetInt2ByteArr(Numbers(i)), 0, Arr, i * 4, 4)
        Next
        Return Arr
    End Function

    Private Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Limit As Date = Now.AddSeconds(10)
        ' DoEvents pumps the Windows Forms message loop so compTCP's timer can tick; without it
        ' nothing is received. The wait gives up after ten seconds.
        While Not Condition() And Now < Limit
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        ' Condition is checked once more so a timeout fails the test instead of passing silently.
        Assert.True(Condition(), "timed out")
    End Sub

    Private Shared Function Connect(ByVal Port As Integer) As MsgBridge
        Init.NIML_MsgBridge = New MsgBridge
        ' Each test gets a new bridge in the shared slot, which Dispose later disconnects and
        ' replaces.
        Assert.True(Init.NIML_MsgBridge.ConnectTCP("127.0.0.1", Port))
        Init.NIML_MsgBridge.StartMsgBridge()
        Return Init.MITAREN_MsgBridge
    End Function

    <Fact>
    Public Sub Query_ReplyPacketsReachTheWaitingWindowUntilTheEndNotice()
        Dim RequestType As Integer = 0
        Dim Port As Integer = StartServer(Sub(Stream)
                                              ' The request type is the first 4 bytes of the
                                              ' framed request, checked later against 1458.
                                              RequestType = Utility.GetNumber(ReadMsg(Stream), 0, 4)
                                              Dim Packet1 As Byte() = Msg(Init.RepPacketSize, 1558, 0, 0)
                                              ' Byte 69 is the low byte of the 2-byte row count at
                                              ' 68. These two packets carry 5 and 2 rows.
                                              Packet1(69) = 5
                                              Dim Packet2 As Byte() = Msg(Init.RepPacketSize, 1558, 0, 0)
                                              Packet2(69) = 2
                                              WriteMsg(Stream, Packet1)
                                              WriteMsg(Stream, Packet2)
                                              ' The end notice has type 1605 at offset 4 and the
                                              ' awaited reply type 1558 as the seventh number,
                                              ' which sits at offset 24.
                                              WriteMsg(Stream, Msg(Init.RepPacketSize, 1600, 1605, 0, 0, 0, 0, 1558))
                                          End Sub)
        Dim Bridge As MsgBridge = Connect(Port)
        Dim EndRoute As New UMSRoute
        Dim ExitFlag As Boolean = False
        ' The test finishes only when a 1605 notice names 1558 at offset 24.
        AddHandler EndRoute.UMSArrived, Sub(UMSType) ExitFlag = (Utility.GetNumber(EndRoute.Fetch(), 24, 4) = 1558)
        EndRoute.RegisterUMSType(1605)
        Bridge.UMSRouteRegister.Add(EndRoute)

        Dim Window As New Form
        Window.Tag = New Button
        Init.SocketRcvArr = New Byte(-1) {}
        Dim SendArr As Byte() = Utility.GetSendArr(1458)
        ' DispatchMsg returns the number of bytes it sent, here the whole request.
        Assert.Equal(SendArr.Length, Bridge.DispatchMsg(SendArr, 1458, 1558, Window, False, True))
        WaitFor(Function() ExitFlag)

        Assert.Equal(1458, RequestType)
        ' Both data packets are gathered in SocketRcvArr, but the end notice is not.
        Assert.Equal(2 * Init.RepPacketSize, Init.SocketRcvArr.Length)
        ' Row counts add up across packets: 5 + 2 = 7.
        Assert.Equal(7, Utility.GetDLRows(Init.SocketRcvArr, 68))
        ' The window's Tag, which starts as a Button, ends up holding the last packet, whose byte
        ' 69 is 2.
        Assert.Equal(2, CType(Window.Tag, Byte())(69))
        Bridge.DisConnectAll()
    End Sub

    <Fact>
    Public Sub SingleReply_GoesToTheWindowOnceAndTheRequestIsKeyed()
        Dim Received As Byte() = Nothing
        Dim Port As Integer = StartServer(Sub(Stream)
                                              Received = ReadMsg(Stream)
                                              ' The first reply starts with its own length.
                                              WriteMsg(Stream, Msg(72, 68, 2501))
                                              ' This second reply has type 2501 and reaches
                                              ' LateRoute instead of the window, because the
                                              ' window takes a single reply only once.
                                              WriteMsg(Stream, Msg(Init.RepPacketSize_New, 2501))
                                          End Sub)
        Dim Bridge As MsgBridge = Connect(Port)
        Dim LateRoute As New UMSRoute
        LateRoute.RegisterUMSType(2501)
        Bridge.UMSRouteRegister.Add(LateRoute)
        Dim LateCount As Integer = 0
        AddHandler LateRoute.UMSArrived, Sub(UMSType) LateCount += LateRoute.Fetch().Length \ Init.RepPacketSize_New

        Dim Window As New Form
        Window.Tag = New Button
        Init.SocketRcvArr = New Byte(-1) {}
        ' With key &H5A, each byte of the request is XORed with it, so the type arrives as 2001
        ' Xor &H5A5A5A5A. The key is shared state and is reset to 0 below.
        Init.TheKey = &H5A
        Dim SendArr As Byte() = Utility.GetSendArr_New(2001)
        Bridge.DispatchMsg(SendArr, 2001, 2501, Window, True, True)
        ' The Tag becomes a byte array when the single reply arrives, and LateCount reaches 1 when
        ' the second reply reaches LateRoute.
        WaitFor(Function() Window.Tag.GetType().IsArray And LateCount = 1)
        Assert.Equal(72, CType(Window.Tag, Byte()).Length)
        ' The request was encrypted in place, and decrypting it brings back type 2001 at offset 0.
        Utility.DecryptSendArr(SendArr)
        Init.TheKey = 0

        Assert.Equal(2001 Xor &H5A5A5A5A, Utility.GetNumber(Received, 0, 4))
        Assert.Equal(2001, Utility.GetNumber(SendArr, 0, 4))
        ' A single reply goes to the window only, so nothing is gathered in SocketRcvArr.
        Assert.Empty(Init.SocketRcvArr)
        Bridge.DisConnectAll()
    End Sub

    <Fact>
    Public Sub UnsolicitedMessage_ReachesTheRoutesRegisteredForItsType()
        ' The message has type 1604 at offset 4 and 77 at offset 24, and it was sent without any
        ' request.
        Dim Port As Integer = StartServer(Sub(Stream) WriteMsg(Stream, Msg(Init.RepPacketSize_New, 1600, 1604, 0, 0, 0, 0, 77)))
        Dim Bridge As MsgBridge = Connect(Port)
        Dim TradeRoute As New UMSRoute, CancelRoute As New UMSRoute
        Dim TradeMsg As Byte() = Nothing
        TradeRoute.RegisterUMSType(1604)
        CancelRoute.RegisterUMSType(1603)
        AddHandler TradeRoute.UMSArrived, Sub(UMSType) TradeMsg = TradeRoute.Fetch()
        ' The routes are added after connecting. The timer ticks only while WaitFor pumps
        ' messages, so they are in place before the message is handled.
        Bridge.UMSRouteRegister.Add(CancelRoute)
        Bridge.UMSRouteRegister.Add(TradeRoute)
        WaitFor(Function() TradeMsg IsNot Nothing)

        Assert.True(Bridge.FirstPacketFlag)
        Assert.Equal(77, Utility.GetNumber(TradeMsg, 24, 4))
        ' CancelRoute is registered for 1603 only, so it receives nothing.
        Assert.Empty(CancelRoute.Fetch())
        Bridge.DisConnectAll()
    End Sub

    <Fact>
    Public Sub Dispatch_WithoutConnection_SendsNothing()
        ' An unconnected bridge sends nothing and returns 0.
        Assert.Equal(0, (New MsgBridge).DispatchMsg(Utility.GetSendArr(1458), 1458, 1558, New Form, False, True))
    End Sub

    <Fact>
    Public Sub CirQueue_WrapsAroundAndRefusesWhatDoesNotFit()
        Dim Queue As New CirQueue(8)
        Dim FullCount As Integer = 0
        AddHandler Queue.Err_CQ_Full, Sub() FullCount += 1
        Queue.CQ_Append(New Byte() {1, 2, 3, 4, 5, 6}, 6)
        ' Fetch with False removes the bytes. This leaves 5 and 6 at positions 4 and 5 of the
        ' 8-byte buffer.
        Queue.CQ_Fetch(4, False)
        ' These 5 bytes fill positions 6 and 7, then wrap to 0 to 2, for 7 bytes held.
        Queue.CQ_Append(New Byte() {7, 8, 9, 10, 11}, 5)

        ' 7 + 2 = 9 exceeds the capacity of 8, so the append fails and raises Err_CQ_Full once.
        Assert.False(Queue.CQ_Append(New Byte() {12, 13}, 2))
        Assert.Equal(1, FullCount)
        ' Fetch with True only peeks, since the later full fetch still returns all seven bytes.
        Assert.Equal(New Byte() {5, 6, 7}, Queue.CQ_Fetch(3, True))
        ' Asking for more bytes than are held returns Nothing and removes nothing.
        Assert.Null(Queue.CQ_Fetch(8, False))
        ' A count of 0 takes everything, across the wrap point, and empties the queue.
        Assert.Equal(New Byte() {5, 6, 7, 8, 9, 10, 11}, Queue.CQ_Fetch(0, False))
        Assert.Equal(0, Queue.CQ_Length)
    End Sub

    <Fact>
    Public Sub NumberReaders_InvertTheEncoders()
        Assert.Equal(123456789, Utility.GetNumber(Utility.GetInt2ByteArr(123456789), 0, 4))
        ' The LE encoder and reader agree, so 258 goes out low byte first and reads back
        ' unchanged.
        Assert.Equal(258, Utility.GetNumberLE(Utility.GetInt2ByteArrLE(258), 0, 4))
        ' Negative numbers go out through GetSignInt2ByteArr, turned big-endian where read so.
        Dim SignedArr As Byte() = Utility.GetSignInt2ByteArr(-40)
        ' GetSignInt2ByteArr writes low byte first, as GetNumberBothLE reads. Reversing the bytes
        ' gives the big-endian order that GetNumberBoth reads.
        Assert.Equal(-40, Utility.GetNumberBothLE(SignedArr, 0, 4))
        Array.Reverse(SignedArr)
        Assert.Equal(-40, Utility.GetNumberBoth(SignedArr, 0, 4))
        ' A magnitude whose low byte is 0 carries into the next byte, and a negative number sent
        ' through the plain encoder keeps its sign.
        Assert.Equal(-256, Utility.GetNumberBothLE(Utility.GetSignInt2ByteArr(-256), 0, 4))
        Assert.Equal(-70000, Utility.GetNumberBothLE(Utility.GetSignInt2ByteArr(-70000), 0, 4))
        Assert.Equal(-2, Utility.GetNumberBoth(Utility.GetInt2ByteArr(-2), 0, 4))
        Assert.Equal(&H1234, Utility.GetNumberLE(Utility.GetShort2ByteArr(&H1234), 0, 2))
        Assert.Equal(65534, Utility.GetNumber(Utility.GetShort2ByteArrBE(65534), 0, 2))
        ' The same two bytes read 65534 unsigned and -2 signed.
        Assert.Equal(-2, Utility.GetNumberBoth(Utility.GetShort2ByteArrBE(65534), 0, 2))
        Dim LongArr As Byte() = BitConverter.GetBytes(-5000000000L)
        ' BitConverter gives the machine's order, which is low byte first on little-endian
        ' machines. The reversed array is big-endian for GetNumberLongBoth.
        Array.Reverse(LongArr)
        Assert.Equal(-5000000000L, Utility.GetNumberLongBoth(LongArr, 0, 8))
        Assert.True(Utility.AreAll255(Utility.SetAll255(4), 0, 4))
        ' Row counts of a reply in two RepPacketSize_New packets, 2 bytes at 230 of each.
        Dim NewReply(2 * Init.RepPacketSize_New - 1) As Byte
        NewReply(231) = 3
        NewReply(Init.RepPacketSize_New + 231) = 1
        ' Rows are counted in each packet and added: 3 + 1 = 4.
        Assert.Equal(4, Utility.GetDLRows_New(NewReply, 230))
    End Sub

    <Fact>
    Public Sub UpdateFBStatus_ReadsTheCodeOfEachReplyLayout()
        Dim ImageLabel As New Label, TextLabel As New Label
        Dim OldReply As Byte() = Msg(Init.RepPacketSize, 1558, 0, 0)
        ' The old layout has its status text at offset 12.
        System.Text.Encoding.UTF8.GetBytes("Query Processed").CopyTo(OldReply, 12)
        Dim NewReply As Byte() = Utility.GetSendArr_New(3506)
        ' The new layout has a code at offset 59 and text at 63. Code 1 reads as an error, and
        ' trailing spaces are dropped from the label.
        Array.Copy(Utility.GetInt2ByteArr(1), 0, NewReply, 59, 4)
        System.Text.Encoding.UTF8.GetBytes("No Data Found  ").CopyTo(NewReply, 63)
        Dim OwnLenReply As Byte() = Msg(72, 68, 1501, 5000, 3)

        Assert.Equal(Init.eFBStatus.eFBStatus_Success, Utility.UpdateFBStatus(ImageLabel, TextLabel, OldReply))
        Assert.Equal("Query Processed", TextLabel.Text)
        Assert.Equal(Init.eFBStatus.eFBStatus_Error, Utility.UpdateFBStatus(ImageLabel, TextLabel, NewReply))
        Assert.Equal("No Data Found", TextLabel.Text)
        ' A reply that starts with its own length reads as an error with these numbers.
        Assert.Equal(Init.eFBStatus.eFBStatus_Error, Utility.UpdateFBStatus(ImageLabel, TextLabel, OwnLenReply))
    End Sub

End Class
