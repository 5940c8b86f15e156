' Stand-in exchange server: the market broadcast. UDP multicast to the data's group and ports with
' TTL 0, which Linux delivers to this machine's sockets only; numbers little-endian, the message
' type in the first 4 bytes. Each datagram goes out on the loopback interface (IP_MULTICAST_IF
' 127.0.0.1) and on each interface of the machine's host name, the one compUDP joins the group on:
' a socket gets only the copy of the interface it joined on. compUDP puts the
' datagram's length ahead of it, so the workstation's offsets (Utility.UpdateMWArr,
' UpdateSpotPriceArr, Start.BCastFetchTimer_Tick) are 4 more than the ones written here.

Imports System.Net
Imports System.Net.Sockets

Public Module Broadcast

    Private Sock As Socket
    Private Group As IPAddress
    Private Interfaces As New List(Of IPAddress) From {IPAddress.Loopback}
    Private TickerNext As Integer
    Private LastSent As New Dictionary(Of Integer, Byte())
    ''' <summary>
    ''' The messages of a round, sent one every TakenEvery milliseconds: the workstation takes one
    ''' broadcast each 500 ms tick of Start.BCastFetchTimer, whichever port it came on, so a faster
    ''' pace would only grow its queue; the margin covers a late tick.
    ''' </summary>
    Private Round As New List(Of KeyValuePair(Of Integer, Byte()))
    Private Const TakenEvery As Integer = 600

    Public Sub Start()
        Sock = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastTimeToLive, 0)
        Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastLoopback, True)
        Group = IPAddress.Parse(Data.BroadcastGroup)
        For Each A As IPAddress In Dns.GetHostEntry(Environment.MachineName).AddressList
            If A.AddressFamily = AddressFamily.InterNetwork AndAlso Not Interfaces.Contains(A) Then Interfaces.Add(A)
        Next
        Console.WriteLine("Broadcast to {0}, ports {1} {2} {3}, every {4} s, on {5}", Group, Data.MarketPicturePort, Data.SpotPort, Data.TickPort, Data.BroadcastSeconds, String.Join(" ", Interfaces))
        Dim T As New Threading.Thread(Sub()
                                         Do
                                             Dim Started As Date = Date.Now
                                             Dim Taken As List(Of KeyValuePair(Of Integer, Byte()))
                                             ' The round is taken under the lock, as a trade's tick joins it from a request's thread.
                                             SyncLock Data
                                                 Cycle()
                                                 Taken = New List(Of KeyValuePair(Of Integer, Byte()))(Round)
                                                 Round.Clear()
                                             End SyncLock
                                             For Each M As KeyValuePair(Of Integer, Byte()) In Taken
                                                 SendNow(M.Key, M.Value)
                                                 Threading.Thread.Sleep(TakenEvery)
                                             Next
                                             Threading.Thread.Sleep(CInt(Math.Max(0, Data.BroadcastSeconds * 1000 - (Date.Now - Started).TotalMilliseconds)))
                                         Loop
                                     End Sub) With {.IsBackground = True}
        T.Start()
    End Sub

    ''' <summary>Puts a message in the round, sent after the ones ahead of it.</summary>
    Private Sub Send(ByVal Port As Integer, ByVal Msg() As Byte)
        Round.Add(New KeyValuePair(Of Integer, Byte())(Port, Msg))
    End Sub

    ''' <summary>Sends a message at once, out of the round (the tests' bursts too).</summary>
    Public Sub SendNow(ByVal Port As Integer, ByVal Msg() As Byte)
        ' Locked, as the interface set is the socket's until its send.
        SyncLock Sock
            For Each A As IPAddress In Interfaces
                Sock.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, A.GetAddressBytes)
                Sock.SendTo(Msg, New IPEndPoint(Group, Port))
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' One round: the server's time (1708); the session (1705) and each contract's market picture
    ''' (1707) when they changed since they were last sent (what the workstation shows at logon
    ''' comes from the downloads); the spot prices (1718); the asset values (1716); and, on the
    ''' ticker, the last trade of the next contract that has one (1709).
    ''' </summary>
    Private Sub Cycle()
        Dim TimeMsg(15) As Byte
        PutNumLE(TimeMsg, 0, 1708)
        PutTime(TimeMsg, 8, Date.Now)
        Send(Data.MarketPicturePort, TimeMsg)

        Dim SessionMsg(12) As Byte
        PutNumLE(SessionMsg, 0, 1705)
        PutNumLE(SessionMsg, 8, Data.CurrentSession)
        PutText(SessionMsg, 12, "A", 1)
        SendChanged(Data.MarketPicturePort, 0, SessionMsg)

        For Each C As ExContract In Data.Contracts
            SendChanged(Data.MarketPicturePort, C.Id, Picture(C))
        Next
        Send(Data.SpotPort, SpotPrices())
        Send(Data.MarketPicturePort, AssetValues())

        Dim Traded = Data.Contracts.FindAll(Function(C) Data.Trades.Exists(Function(T) T.ContractId = C.Id))
        If Traded.Count > 0 Then
            TickerNext = (TickerNext + 1) Mod Traded.Count
            Tick(Data.Trades.FindLast(Function(T) T.ContractId = Traded(TickerNext).Id))
        End If
    End Sub

    ''' <summary>
    ''' Sends the message of a contract (the session under 0) unless it is the one last sent.
    ''' </summary>
    Private Sub SendChanged(ByVal Port As Integer, ByVal Key As Integer, ByVal Msg() As Byte)
        Dim Last() As Byte = Nothing
        If LastSent.TryGetValue(Key, Last) AndAlso Last.SequenceEqual(Msg) Then Exit Sub
        LastSent(Key) = Msg
        Send(Port, Msg)
    End Sub

    ''' <summary>
    ''' The market picture of a contract (1707), as Utility.UpdateMWArr and UpdateMWDCArr read it;
    ''' a "D" at 236 marks a delivery contract.
    ''' </summary>
    Public Function Picture(ByVal C As ExContract) As Byte()
        Dim M As New MarketPicture(Data, C)
        Dim Msg(247) As Byte
        PutNumLE(Msg, 0, 1707)
        PutNumLE(Msg, 12, C.Id)
        PutNumLE(Msg, 16, M.LastPrice)
        PutNumLE(Msg, 20, M.LastQty)
        PutNumLE(Msg, 24, M.HighPrice)
        PutNumLE(Msg, 28, M.LowPrice)
        PutNumLE(Msg, 32, M.OpenPrice)
        PutNumLE(Msg, 36, M.ClosePrice)
        PutNumLE(Msg, 40, M.OpenPrice)
        If M.BidLevels.Count > 0 Then
            PutNumLE(Msg, 44, M.BidLevels(0).Key)
            PutNumLE(Msg, 48, M.BidLevels(0).Value)
        End If
        If M.OfferLevels.Count > 0 Then
            PutNumLE(Msg, 52, M.OfferLevels(0).Key)
            PutNumLE(Msg, 56, M.OfferLevels(0).Value)
        End If
        PutNumLE(Msg, 60, M.NoOfTrades)
        PutNumLE(Msg, 64, M.TotVol)
        PutNumLE(Msg, 68, M.TotValue Mod 10000000)
        PutNumLE(Msg, 72, M.TotValue \ 10000000)
        PutText(Msg, 76, M.Trend, 1)
        PutText(Msg, 77, If(M.Bids.Count > 1 AndAlso M.Bids(1).Price = M.Bids(0).Price, "Y", "N"), 1)
        PutText(Msg, 78, If(M.Offers.Count > 1 AndAlso M.Offers(1).Price = M.Offers(0).Price, "Y", "N"), 1)
        PutText(Msg, 79, If(M.NoOfTrades > 0, M.LastTime.ToString("HH:mm:ss"), ""), 13)
        PutText(Msg, 92, "0", 10)
        PutText(Msg, 102, "0", 10)
        PutNumLE(Msg, 128, Math.Min(5, Math.Max(M.BidLevels.Count, M.OfferLevels.Count)))
        For Level As Integer = 0 To 4
            If Level < M.BidLevels.Count Then
                PutNumLE(Msg, 132 + Level * 20, M.BidLevels(Level).Key)
                PutNumLE(Msg, 136 + Level * 20, M.BidLevels(Level).Value)
            End If
            If Level < M.OfferLevels.Count Then
                PutNumLE(Msg, 140 + Level * 20, M.OfferLevels(Level).Key)
                PutNumLE(Msg, 144 + Level * 20, M.OfferLevels(Level).Value)
            End If
        Next
        PutNumLE(Msg, 232, M.Bids.Sum(Function(O) O.PendQty))
        PutNumLE(Msg, 236, MarketPicture.AvgPrice(M.Bids))
        PutNumLE(Msg, 240, M.Offers.Sum(Function(O) O.PendQty))
        PutNumLE(Msg, 244, MarketPicture.AvgPrice(M.Offers))
        If C.Delivery Then Msg(236) = AscW("D"c)
        Return Msg
    End Function

    ''' <summary>
    ''' The spot prices (1718), as Utility.UpdateSpotPriceArr reads them: the count at 8, then
    ''' 44-byte assets from 16 with 20 more bytes after every tenth.
    ''' </summary>
    Public Function SpotPrices() As Byte()
        Dim Msg(16 + Data.Assets.Count * 44 + (Data.Assets.Count \ 10) * 20 - 1) As Byte
        Dim Offset As Integer = 16
        PutNumLE(Msg, 0, 1718)
        PutNumLE(Msg, 8, Data.Assets.Count)
        For i As Integer = 0 To Data.Assets.Count - 1
            With Data.Assets(i)
                PutNumLE(Msg, Offset, .SpotPrice)
                PutText(Msg, Offset + 4, .Trend, 1)
                PutText(Msg, Offset + 5, .Location, 31)
                PutText(Msg, Offset + 36, .Code, 8)
            End With
            Offset += 44
            If (i + 1) Mod 10 = 0 Then Offset += 20
        Next
        Return Msg
    End Function

    ''' <summary>
    ''' The assets' values (1716), as Utility.UpdateAssetViewArr reads them: the count at 8, then
    ''' 16-byte records from 12, the asset id, its spot price and its code.
    ''' </summary>
    Public Function AssetValues() As Byte()
        Dim Msg(12 + Data.Assets.Count * 16 - 1) As Byte
        PutNumLE(Msg, 0, 1716)
        PutNumLE(Msg, 8, Data.Assets.Count)
        For i As Integer = 0 To Data.Assets.Count - 1
            PutNumLE(Msg, 12 + i * 16, Data.Assets(i).Id)
            PutNumLE(Msg, 16 + i * 16, Data.Assets(i).SpotPrice)
            PutText(Msg, 20 + i * 16, Data.Assets(i).Code, 8)
        Next
        Return Msg
    End Function

    ''' <summary>
    ''' A trade on the ticker (1709), as Start.BCastFetchTimer_Tick reads it: the contract at 8, the
    ''' price at 12, the quantity in one byte at 29, "D" at 33 for a delivery contract.
    ''' </summary>
    Public Sub Tick(ByVal T As ExTrade)
        Dim Msg(39) As Byte
        PutNumLE(Msg, 0, 1709)
        PutNumLE(Msg, 8, T.ContractId)
        PutNumLE(Msg, 12, T.Price)
        PutText(Msg, 16, Format(T.Price / 100, "0.00"), 11)
        Msg(29) = CByte(Math.Min(T.Qty, 255))
        PutText(Msg, 33, If(Data.Contract(T.ContractId).Delivery, "D", " "), 1)
        Send(Data.TickPort, Msg)
    End Sub

End Module
