' Stand-in exchange server: the trading server's side of the protocol written at the top of the
' workstation's MsgBridge.vb. Each message goes as a 4-byte big-endian length and its bytes; a
' request is handed to the handler whose <Answers(request, reply)> names its type, and replies are
' built here in the layouts the workstation reads.

Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' Marks a Shared Sub(Request) of any Handlers.*.vb file as the answer to one request type.
''' </summary>
<AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
Public Class AnswersAttribute
    Inherits Attribute
    Public RequestId, ReplyId As Integer
    Public Sub New(ByVal RequestId As Integer, ByVal ReplyId As Integer)
        Me.RequestId = RequestId
        Me.ReplyId = ReplyId
    End Sub
End Class

Public Module TradingServer

    Public Data As ExchangeData
    Public Clients As New List(Of Client)
    Private Handlers As New Dictionary(Of Integer, KeyValuePair(Of AnswersAttribute, MethodInfo))

    Public Sub Start(ByVal Port As Integer)
        For Each T As Type In Assembly.GetExecutingAssembly.GetTypes
            For Each M As MethodInfo In T.GetMethods(BindingFlags.Public Or BindingFlags.Static)
                For Each A As AnswersAttribute In M.GetCustomAttributes(GetType(AnswersAttribute), False)
                    Handlers.Add(A.RequestId, New KeyValuePair(Of AnswersAttribute, MethodInfo)(A, M))
                Next
            Next
        Next
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("Trading server on 127.0.0.1:{0}, answering {1} request types", Port, Handlers.Count)
        Dim Acceptor As New Threading.Thread(Sub()
                                                Do
                                                    Dim C As New Client(Listener.AcceptTcpClient)
                                                    SyncLock Clients
                                                        Clients.Add(C)
                                                    End SyncLock
                                                    Dim Reader As New Threading.Thread(AddressOf C.Run) With {.IsBackground = True}
                                                    Reader.Start()
                                                Loop
                                            End Sub) With {.IsBackground = True}
        Acceptor.Start()
    End Sub

    ''' <summary>
    ''' Hands a request to its handler under the data lock; a type no handler answers gets code 99
    ''' and the end of its reply, so a window waiting for that end stops waiting.
    ''' </summary>
    Public Sub Dispatch(ByVal C As Client, ByVal Msg() As Byte)
        Dim R As New Request(C, Msg)
        Dim Handler As KeyValuePair(Of AnswersAttribute, MethodInfo) = Nothing
        Console.WriteLine("{0:HH:mm:ss} {1}: request {2}", Date.Now, If(C.Trader Is Nothing, "-", C.Trader.Code), R.Id)
        If Not Handlers.TryGetValue(R.Id, Handler) Then
            R.Answer(99, "Request " & R.Id & " is not served")
            R.EndReply()
            Exit Sub
        End If
        R.ReplyId = Handler.Key.ReplyId
        SyncLock Data
            Try
                Handler.Value.Invoke(Nothing, New Object() {R})
            Catch ex As TargetInvocationException
                Console.WriteLine("request {0} failed: {1}", R.Id, ex.InnerException)
            End Try
        End SyncLock
    End Sub

End Module

''' <summary>
''' One workstation connection.
''' </summary>
Public Class Client
    Private Tcp As TcpClient
    Private Stream As NetworkStream
    ''' <summary>
    ''' The trader logged on over this connection, Nothing before the logon and after the logoff.
    ''' </summary>
    Public Trader As ExTrader

    Public Sub New(ByVal Tcp As TcpClient)
        Me.Tcp = Tcp
        Stream = Tcp.GetStream
    End Sub

    Public Sub Run()
        Try
            ' The first message of a connection: a UMS no window registers, which tells the
            ' workstation the server is there.
            SendUMS(1600, Nothing)
            Do
                Dim Len As Integer = Utility.GetNumber(ReadBytes(4), 0, 4)
                Dispatch(Me, ReadBytes(Len))
            Loop
        Catch ex As IO.IOException
        Catch ex As ObjectDisposedException
        End Try
        Console.WriteLine("{0:HH:mm:ss} connection of {1} closed", Date.Now, If(Trader Is Nothing, "-", Trader.Code))
        SyncLock TradingServer.Data
            Trader = Nothing
        End SyncLock
        SyncLock Clients
            Clients.Remove(Me)
        End SyncLock
        Tcp.Close()
    End Sub

    Private Function ReadBytes(ByVal Count As Integer) As Byte()
        Dim Buf(Count - 1) As Byte
        Dim Got As Integer = 0
        Do While Got < Count
            Dim N As Integer = Stream.Read(Buf, Got, Count - Got)
            If N = 0 Then Throw New IO.IOException("closed")
            Got += N
        Loop
        Return Buf
    End Function

    Public Sub Send(ByVal Msg() As Byte)
        Dim Frame(Msg.Length + 3) As Byte
        PutNum(Frame, 0, Msg.Length)
        Array.Copy(Msg, 0, Frame, 4, Msg.Length)
        SyncLock Stream
            Stream.Write(Frame, 0, Frame.Length)
        End SyncLock
    End Sub

    ''' <summary>
    ''' An unsolicited message: RepPacketSize bytes, 1600, its type, the member and trader, and the
    ''' body Fill writes from offset 24.
    ''' </summary>
    Public Sub SendUMS(ByVal UMSType As Integer, ByVal Fill As Action(Of Byte()), Optional ByVal Size As Integer = Init.RepPacketSize)
        Dim Msg(Size - 1) As Byte
        PutNum(Msg, 0, 1600)
        PutNum(Msg, 4, UMSType)
        PutText(Msg, 8, If(Trader Is Nothing, "", Trader.Member), 7)
        PutText(Msg, 15, If(Trader Is Nothing, "", Trader.Code), 7)
        If Fill IsNot Nothing Then Fill(Msg)
        Send(Msg)
    End Sub
End Class

''' <summary>
''' A request as its handler sees it, with the replies built in the layout the request asks for
''' (see MsgBridge.vb): packets of RepPacketSize_New bytes for a GetSendArr_New request, of
''' RepPacketSize bytes for a GetSendArr one, and as long as their header and rows for a request
''' that starts with its own length.
''' </summary>
Public Class Request
    Public Enum Layout
        Old
        [New]
        OwnLength
    End Enum

    Public Client As Client
    Public Msg() As Byte
    Public Kind As Layout
    Public Id As Integer
    Public ReplyId As Integer

    Public Sub New(ByVal Client As Client, ByVal Msg() As Byte)
        Me.Client = Client
        Me.Msg = Msg
        Id = Utility.GetNumber(Msg, 0, 4)
        ReplyId = Id + 100
        If Id < 1000 Then
            ' A number below 1000 at 0 is the length of the rest; the type follows.
            Kind = Layout.OwnLength
            Id = Utility.GetNumber(Msg, 4, 4)
            ReplyId = Id + 100
        ElseIf Msg.Length >= Init.ReqPacketSize AndAlso Msg(58) = AscW("T"c) AndAlso Msg(63) = AscW("N"c) Then
            ' GetSendArr_New puts "T" at 58 and "N" at 63; GetSendArr leaves spaces there.
            Kind = Layout.New
        End If
    End Sub

    Public ReadOnly Property TraderCode As String
        Get
            If Kind = Layout.OwnLength Then Return If(Client.Trader Is Nothing, "", Client.Trader.Code)
            Return If(Kind = Layout.New, GetText(Msg, 28, 10), GetText(Msg, 30, 7))
        End Get
    End Property

    Public ReadOnly Property MemberCode As String
        Get
            If Kind = Layout.OwnLength Then Return If(Client.Trader Is Nothing, "", Client.Trader.Member)
            Return If(Kind = Layout.New, GetText(Msg, 18, 10), GetText(Msg, 23, 7))
        End Get
    End Property

    ''' <summary>
    ''' A reply packet with its header: the reply id, the request's tag, the code and the text, and
    ''' room for BodyLen bytes of rows after the header of an own-length reply.
    ''' </summary>
    Public Function Packet(ByVal Code As Integer, ByVal Text As String, Optional ByVal BodyLen As Integer = 0) As Byte()
        Dim P() As Byte
        Select Case Kind
            Case Layout.New
                ReDim P(Init.RepPacketSize_New - 1)
                PutNum(P, 0, ReplyId)
                Array.Copy(Msg, 4, P, 4, 4)
                Array.Copy(Msg, eBroadCastReply.ClrMemberCode, P, eBroadCastReply.ClrMemberCode, eBroadCastReply.RepCode - eBroadCastReply.ClrMemberCode)
                PutNum(P, eBroadCastReply.RepCode, Code)
                PutText(P, eBroadCastReply.RepText, Text, 150)
                Return P
            Case Layout.Old
                ReDim P(Init.RepPacketSize - 1)
            Case Else
                ReDim P(72 + BodyLen - 1)
        End Select
        ' The old header; an own-length reply has it 4 bytes on, after its length.
        Dim L As Integer = If(Kind = Layout.OwnLength, 4, 0)
        If L > 0 Then PutNum(P, 0, P.Length - 4)
        PutNum(P, L, ReplyId)
        Array.Copy(Msg, 4 + L, P, 4 + L, 4)
        PutNum(P, 8 + L, Code)
        PutText(P, 12 + L, Text, 40)
        PutText(P, 52 + L, MemberCode, 7)
        PutText(P, 59 + L, TraderCode, 7)
        Return P
    End Function

    ''' <summary>
    ''' A one-packet reply; Fill writes its body, BodyLen bytes of it in an own-length reply.
    ''' </summary>
    Public Sub Answer(ByVal Code As Integer, ByVal Text As String, Optional ByVal Fill As Action(Of Byte()) = Nothing, Optional ByVal BodyLen As Integer = 0)
        Dim P() As Byte = Packet(Code, Text, BodyLen)
        If Fill IsNot Nothing Then Fill(P)
        Client.Send(P)
    End Sub

    ''' <summary>
    ''' A download: the rows PerPacket to a packet, each RecSize bytes, written by Write(packet,
    ''' offset of the row's slot, row) at the offsets the window's reader uses (records start at 232
    ''' in a GetSendArr_New reply, at 72 in the others); the packet's row count (2 bytes) at
    ''' CountPos, by default 230, 68 or 70. No rows give the code 1 "no data" the readers know. The
    ''' UMS 1605 naming the reply id ends it.
    ''' </summary>
    Public Sub AnswerRows(Of T)(ByVal Rows As IList(Of T), ByVal PerPacket As Integer, ByVal RecSize As Integer,
                               ByVal Write As Action(Of Byte(), Integer, T), Optional ByVal CountPos As Integer = -1)
        If CountPos < 0 Then CountPos = {68, eBroadCastReply.TotalLen, 70}(Kind)
        If Rows.Count = 0 Then
            Client.Send(Packet(1, "No Data Found"))
        End If
        For First As Integer = 0 To Rows.Count - 1 Step PerPacket
            Dim InPacket As Integer = Math.Min(PerPacket, Rows.Count - First)
            Dim P() As Byte = Packet(0, Rows.Count & " record(s)", InPacket * RecSize)
            PutNum(P, CountPos, InPacket, 2)
            For Slot As Integer = 0 To InPacket - 1
                Write(P, Slot * RecSize, Rows(First + Slot))
            Next
            Client.Send(P)
        Next
        EndReply()
    End Sub

    ''' <summary>
    ''' The UMS 1605 that tells the waiting window its reply is complete.
    ''' </summary>
    Public Sub EndReply()
        Client.SendUMS(UMSMsg.REP_NML, Sub(U) PutNum(U, 24, ReplyId))
    End Sub

    ''' <summary>
    ''' Refuses, and ends the reply, when no trader is logged on over this connection.
    ''' </summary>
    Public Function NotLoggedOn() As Boolean
        If Client.Trader IsNot Nothing Then Return False
        Answer(6, "Trader is not logged on")
        EndReply()
        Return True
    End Function

End Class
