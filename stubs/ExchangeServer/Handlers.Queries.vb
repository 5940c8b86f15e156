' Stand-in exchange server: the queries of the Query and Report menus, answered from the orders,
' trades and data the server holds, each in the packets, rows per packet and offsets its window
' reads (the window's FldReply / FldReplyDet enums and FillGridData).

''' <summary>
''' One side of a trade: the trader, the side, the order it filled and that order's client (OWN
''' when the server holds no order for it).
''' </summary>
Public Class TradeSide
    Public Trade As ExTrade
    Public Side, Trader, ClientCode, ClientType, OrderId As String
    Public OrderTime As Date

    Public Function Value(ByVal C As ExContract) As Long
        Return CLng(Trade.Qty) * Trade.Price * C.Product.Multiplier
    End Function

    ''' <summary>The trade's number, as the replies that carry ids as numbers give it.</summary>
    Public ReadOnly Property TradeNo As Integer
        Get
            Return QueryHandlers.Num(Trade.Id)
        End Get
    End Property
End Class

Public Class QueryHandlers

    ''' <summary>Both sides of every trade of the day.</summary>
    Public Shared Function Sides() As List(Of TradeSide)
        Dim Rows As New List(Of TradeSide)
        For Each T As ExTrade In Data.Trades
            For Each S As String In {"B", "S"}
                Dim OrdId As String = If(S = "B", T.BuyOrder, T.SellOrder)
                Dim Ord As ExOrder = Data.Orders.Find(Function(O) O.Id = OrdId)
                Rows.Add(New TradeSide With {.Trade = T, .Side = S, .Trader = If(S = "B", T.Buyer, T.Seller), .OrderId = If(OrdId, ""),
                         .ClientCode = If(Ord Is Nothing, "OWN", Ord.ClientCode), .ClientType = If(Ord Is Nothing, "O", Ord.ClientType),
                         .OrderTime = If(Ord Is Nothing, T.Time, Ord.Time)})
            Next
        Next
        Return Rows
    End Function

    ''' <summary>The sides traded by the traders of a member.</summary>
    Public Shared Function MemberSides(ByVal Member As String) As List(Of TradeSide)
        Return Sides().FindAll(Function(S) Data.Trader(S.Trader) IsNot Nothing AndAlso Data.Trader(S.Trader).Member = Member)
    End Function

    ''' <summary>
    ''' The sides of the day's trades made by traders of the requesting trader's member, in the
    ''' delivery contracts or in the others.
    ''' </summary>
    Public Shared Function MemberSides(ByVal R As Request, Optional ByVal Delivery As Boolean = False) As List(Of TradeSide)
        Return MemberSides(R.Client.Trader.Member).FindAll(Function(S) Data.Contract(S.Trade.ContractId).Delivery = Delivery)
    End Function

    ''' <summary>
    ''' The number in an id such as TRD000012, for the replies that carry ids as numbers.
    ''' </summary>
    Friend Shared Function Num(ByVal Id As String) As Integer
        Dim Digits As String = New String(If(Id, "").Where(Function(Ch) Char.IsDigit(Ch)).ToArray)
        Return If(Digits = "", 0, CInt(Right(Digits, 9)))
    End Function

    ''' <summary>
    ''' A client's position in one contract: the day's bought and sold quantities and values
    ''' (quantity x price in hundredths x multiplier).
    ''' </summary>
    Public Class Position
        Public Contract As ExContract
        Public ClientCode, ClientType As String
        Public GroupId As Integer
        Public BuyQty, SellQty As Integer
        Public BuyValue, SellValue As Long

        Public ReadOnly Property NetQty As Integer
            Get
                Return BuyQty - SellQty
            End Get
        End Property

        ''' <summary>The day's last traded price, or the previous close before any trade.</summary>
        Public ReadOnly Property MarketPrice As Integer
            Get
                Dim M As New MarketPicture(Data, Contract)
                Return If(M.NoOfTrades > 0, M.LastPrice, Contract.ClosePrice)
            End Get
        End Property

        ''' <summary>Sold value less bought value plus the open quantity at the market price.</summary>
        Public ReadOnly Property MTM As Long
            Get
                Return SellValue - BuyValue + CLng(NetQty) * MarketPrice * Contract.Product.Multiplier
            End Get
        End Property

        ''' <summary>The initial margin of the open quantity: its value at the market price times the asset's IM percentage.</summary>
        Public ReadOnly Property InitialMargin As Long
            Get
                Dim Asset As ExAsset = Data.Assets.Find(Function(A) A.Id = Contract.Product.AssetId)
                Return Math.Abs(CLng(NetQty) * MarketPrice * Contract.Product.Multiplier) * Asset.IMPerc \ 100
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The member's positions by client and contract, delivery contracts or the others; the group
    ''' is that of the trader who traded first for the client.
    ''' </summary>
    Public Shared Function Positions(ByVal R As Request, ByVal Delivery As Boolean) As List(Of Position)
        Dim List As New List(Of Position)
        For Each S As TradeSide In MemberSides(R, Delivery)
            Dim C As ExContract = Data.Contract(S.Trade.ContractId)
            Dim P As Position = List.Find(Function(X) X.Contract Is C And X.ClientCode = S.ClientCode And X.ClientType = S.ClientType)
            If P Is Nothing Then
                P = New Position With {.Contract = C, .ClientCode = S.ClientCode, .ClientType = S.ClientType, .GroupId = Data.Trader(S.Trader).GroupId}
                List.Add(P)
            End If
            If S.Side = "B" Then
                P.BuyQty += S.Trade.Qty : P.BuyValue += S.Value(C)
            Else
                P.SellQty += S.Trade.Qty : P.SellValue += S.Value(C)
            End If
        Next
        Return List
    End Function

    ''' <summary>
    ''' The rows of a query as AnswerRows sends them; a query with no rows gets only the end of its
    ''' reply, on which the window shows its own message.
    ''' </summary>
    Private Shared Sub Answer(Of T)(ByVal R As Request, ByVal Rows As IList(Of T), ByVal PerPacket As Integer, ByVal RecSize As Integer,
                                   ByVal Write As Action(Of Byte(), Integer, T), Optional ByVal CountPos As Integer = -1)
        If Rows.Count = 0 Then R.EndReply() Else R.AnswerRows(Rows, PerPacket, RecSize, Write, CountPos)
    End Sub

#Region "Orders and trades"

    ''' <summary>
    ''' The pending orders of the member's traders in the contracts that are not for delivery.
    ''' </summary>
    Private Shared Function MemberOrders(ByVal R As Request) As List(Of ExOrder)
        Return Data.Orders.FindAll(Function(O) O.Status = "P" And O.PendQty > 0 AndAlso Data.Trader(O.Trader).Member = R.Client.Trader.Member AndAlso
                                       Not Data.Contract(O.ContractId).Delivery)
    End Function

    ''' <summary>
    ''' TM's Pending Orders (frmQR_MemberOrders): the member's pending orders, four 104-byte rows to
    ''' a packet at eTMPendOrdReplyDet.
    ''' </summary>
    <Answers(2060, 2560)>
    Public Shared Sub TMPendingOrders(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, MemberOrders(R), 4, frmQR_MemberOrders.eTMPendOrdReplyDet.TotalLen,
                     Sub(P, B, O)
                         PutNum(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.ContractId, O.ContractId)
                         PutNum(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrgOrdQty, O.OrgQty)
                         PutNum(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.PendOrdQty, O.PendQty)
                         PutNum(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrdPrice, O.Price)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.BSFlag, O.Side, 1)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrdType, O.OrderType, 1)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrderId, O.Id, 25)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrdRetention, O.Duration, 3)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.ClientCd, O.ClientCode, 25)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.ClientType, O.ClientType, 1)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.RRFlag, "N", 1)
                         PutTime(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.TimeStamp_Ent, O.Time)
                         PutNum(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrdSeqNo, Num(O.Id))
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.TraderCd, O.Trader, 10)
                         PutText(P, B + frmQR_MemberOrders.eTMPendOrdReplyDet.OrderStatus, O.Status, 1)
                     End Sub)
    End Sub

    ''' <summary>
    ''' TM's Trades (frmQR_TMTrades): every side of the member's trades, three 121-byte rows to a
    ''' packet at eTMTradeReplyDet.
    ''' </summary>
    <Answers(3071, 3571)>
    Public Shared Sub TMTrades(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, MemberSides(R), 3, frmQR_TMTrades.eTMTradeReplyDet.TotalLen,
                     Sub(P, B, S)
                         PutNum(P, B + frmQR_TMTrades.eTMTradeReplyDet.ContractId, S.Trade.ContractId)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.TradeId, S.Trade.Id, 25)
                         PutNum(P, B + frmQR_TMTrades.eTMTradeReplyDet.Quantity, S.Trade.Qty)
                         PutNum(P, B + frmQR_TMTrades.eTMTradeReplyDet.Price, S.Trade.Price)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.OrderId, S.OrderId, 25)
                         PutTime(P, B + frmQR_TMTrades.eTMTradeReplyDet.TimeStamp, S.Trade.Time)
                         PutTime(P, B + frmQR_TMTrades.eTMTradeReplyDet.OrderTimeStamp, S.OrderTime)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.TraderCd, S.Trader, 10)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.ClientCode, S.ClientCode, 25)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.ClientType, S.ClientType, 1)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.BuySellFlag, S.Side, 1)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.OrderType, "L", 1)
                         PutText(P, B + frmQR_TMTrades.eTMTradeReplyDet.Status, "A", 1)
                     End Sub)
    End Sub

    ''' <summary>
    ''' A 76-byte trade row of the member's and group trade replies (frmQR_MemberTrades.FldReplyDet,
    ''' frmMTM.ProssTMTrades_old, frmQR_GroupTrades), five to a packet from byte 72.
    ''' </summary>
    Private Shared Sub WriteTradeRow(ByVal P() As Byte, ByVal B As Integer, ByVal S As TradeSide)
        B += frmQR_MemberTrades.FldReply.TotSize
        PutNum(P, B + frmQR_MemberTrades.FldReplyDet.GroupId, Data.Trader(S.Trader).GroupId)
        PutNum(P, B + frmQR_MemberTrades.FldReplyDet.SeriresId, S.Trade.ContractId)
        PutNum(P, B + frmQR_MemberTrades.FldReplyDet.TradeId, Num(S.Trade.Id))
        PutNum(P, B + frmQR_MemberTrades.FldReplyDet.Quantity, S.Trade.Qty)
        PutNum(P, B + frmQR_MemberTrades.FldReplyDet.Price, S.Trade.Price)
        PutText(P, B + frmQR_MemberTrades.FldReplyDet.Orderid, S.OrderId, 16)
        PutText(P, B + frmQR_MemberTrades.FldReplyDet.TradeCode, S.Trader, 7)
        PutTime(P, B + frmQR_MemberTrades.FldReplyDet.TradeTimeStamp, S.Trade.Time)
        PutTime(P, B + frmQR_MemberTrades.FldReplyDet.OrderTimeStamp, S.OrderTime)
        PutText(P, B + frmQR_MemberTrades.FldReplyDet.ClientCode, S.ClientCode, 12)
        PutText(P, B + frmQR_MemberTrades.FldReplyDet.ByeSellFlag, S.Side, 1)
        PutText(P, B + frmQR_MemberTrades.FldReplyDet.ClientType, S.ClientType, 1)
        PutText(P, B + frmQR_MemberTrades.FldReplyDet.TransactType, "L", 1)
    End Sub

    ''' <summary>
    ''' Member's Trades and Integrated Net Position (frmQR_MemberTrades, frmMTM): the member's trades.
    ''' </summary>
    <Answers(1458, 1558)>
    Public Shared Sub MemberTrades(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, MemberSides(R), frmQR_MemberTrades.FldReply.PacketRepCount, frmQR_MemberTrades.FldReplyDet.TotSize, AddressOf WriteTradeRow)
    End Sub

    ''' <summary>
    ''' Group Trades (frmQR_GroupTrades, and the trade books of frmMTM and error rectification that
    ''' read the same rows): the trades of the traders in the requesting trader's group.
    ''' </summary>
    <Answers(1469, 1569)>
    Public Shared Sub GroupTrades(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Rows = MemberSides(R).FindAll(Function(S) Data.Trader(S.Trader).GroupId = R.Client.Trader.GroupId)
        Answer(R, Rows, frmQR_MemberTrades.FldReply.PacketRepCount, frmQR_MemberTrades.FldReplyDet.TotSize, AddressOf WriteTradeRow)
    End Sub

    ''' <summary>
    ''' TM's trades for the single query of flat files (frmMELMEVIA): the member's trade row with
    ''' the member at 71 and side, client type and order type moved to 78, five 84-byte rows.
    ''' </summary>
    <Answers(1471, 1571)>
    Public Shared Sub TMTradesFile(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, MemberSides(R), frmMELMEVIA.TMTrades_FldReply.PacketRepCount, frmMELMEVIA.TMTrades_FldReplyDet.TotSize,
               Sub(P, B, S)
                   WriteTradeRow(P, B, S)
                   B += frmMELMEVIA.TMTrades_FldReply.TotSize
                   PutText(P, B + frmMELMEVIA.TMTrades_FldReplyDet.TMCode, R.Client.Trader.Member, 7)
                   PutText(P, B + frmMELMEVIA.TMTrades_FldReplyDet.ByeSellFlag, S.Side, 1)
                   PutText(P, B + frmMELMEVIA.TMTrades_FldReplyDet.ClientType, S.ClientType, 1)
                   PutText(P, B + frmMELMEVIA.TMTrades_FldReplyDet.TransactType, "L", 1)
               End Sub)
    End Sub

    ''' <summary>
    ''' Member's orders for the single query of flat files: the member's pending orders, four
    ''' 92-byte rows.
    ''' </summary>
    <Answers(1476, 1576)>
    Public Shared Sub MemberOrdersFile(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, MemberOrders(R), frmMELMEVIA.MemOrders_FldReply.PacketRepCount, frmMELMEVIA.MemOrders_FldReplyDet.TotSize,
               Sub(P, B, O)
                   B += frmMELMEVIA.MemOrders_FldReply.TotSize
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.ProductId, Data.Contract(O.ContractId).Product.Id)
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.SeriresId, O.ContractId)
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.OrgQuantity, O.OrgQty)
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.PenQuantity, O.PendQty)
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.Price, O.Price)
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.GroupId, Data.Trader(O.Trader).GroupId)
                   PutNum(P, B + frmMELMEVIA.MemOrders_FldReplyDet.NoOfDays, O.NoOfDays, 2)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.ByeSellFlag, O.Side, 1)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.TransType, O.OrderType, 1)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.ActionCd, "A", 1)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.OrderId, O.Id, 16)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.Duration, O.Duration, 3)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.ClientCode, O.ClientCode, 12)
                   PutTime(P, B + frmMELMEVIA.MemOrders_FldReplyDet.TimeStamp, O.Time)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.ClientType, O.ClientType, 1)
                   PutText(P, B + frmMELMEVIA.MemOrders_FldReplyDet.TraderCode, O.Trader, 7)
               End Sub)
    End Sub

    ''' <summary>
    ''' The trader's own trades for the single query of flat files, six 72-byte rows; for the query
    ''' set's own-length request, six 68-byte rows (frmQuerySet.TradeFldReplyDet).
    ''' </summary>
    <Answers(1406, 1506)>
    Public Shared Sub TradesFile(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, MemberSides(R).FindAll(Function(S) S.Trader = R.Client.Trader.Code), frmMELMEVIA.TradeFldReply.PacketRepCount,
               If(R.Kind = Request.Layout.OwnLength, frmQuerySet.TradeFldReplyDet.TotSize, frmMELMEVIA.TradeFldReplyDet.TotSize),
               Sub(P, B, S)
                   B += frmMELMEVIA.TradeFldReply.TotSize
                   PutNum(P, B + frmMELMEVIA.TradeFldReplyDet.SeriresId, S.Trade.ContractId)
                   PutNum(P, B + frmMELMEVIA.TradeFldReplyDet.TradeId, Num(S.Trade.Id))
                   PutNum(P, B + frmMELMEVIA.TradeFldReplyDet.Quantity, S.Trade.Qty)
                   PutNum(P, B + frmMELMEVIA.TradeFldReplyDet.Price, S.Trade.Price)
                   PutText(P, B + frmMELMEVIA.TradeFldReplyDet.TransactionId, S.OrderId, 16)
                   PutTime(P, B + frmMELMEVIA.TradeFldReplyDet.TimeStamp, S.Trade.Time)
                   PutTime(P, B + frmMELMEVIA.TradeFldReplyDet.OrderTimeStamp, S.OrderTime)
                   PutText(P, B + frmMELMEVIA.TradeFldReplyDet.ClientCode, S.ClientCode, 12)
                   PutText(P, B + frmMELMEVIA.TradeFldReplyDet.ClientType, S.ClientType, 1)
                   PutText(P, B + frmMELMEVIA.TradeFldReplyDet.ByeSellFlag, S.Side, 1)
                   PutText(P, B + frmMELMEVIA.TradeFldReplyDet.TransactType, "L", 1)
                   PutText(P, B + frmMELMEVIA.TradeFldReplyDet.Status, "A", 1)
               End Sub)
    End Sub

#End Region

#Region "Positions, margin and MTM"

    ''' <summary>
    ''' A clientwise position row (frmQR_ClientwisePosition and its delivery twin): 232 contract,
    ''' 236 total sold, 240 sold, 244 total bought, 248 bought, 252 client, 278 the quantity held in
    ''' the client's pending orders in the contract.
    ''' </summary>
    Private Shared Sub WritePosition(ByVal P() As Byte, ByVal B As Integer, ByVal Pos As Position)
        PutNum(P, B + 232, Pos.Contract.Id)
        PutNum(P, B + 236, Pos.SellQty)
        PutNum(P, B + 240, Pos.SellQty)
        PutNum(P, B + 244, Pos.BuyQty)
        PutNum(P, B + 248, Pos.BuyQty)
        PutText(P, B + 252, Pos.ClientCode, 25)
    End Sub

    ''' <summary>
    ''' Clientwise Position: nine 50-byte rows to a packet.
    ''' </summary>
    <Answers(3061, 3561)>
    Public Shared Sub ClientwisePosition(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, Positions(R, False), 9, 50,
                     Sub(P, B, Pos)
                         WritePosition(P, B, Pos)
                         PutNum(P, B + 278, Data.Orders.Where(Function(O) O.Status = "P" And O.ContractId = Pos.Contract.Id And O.ClientCode = Pos.ClientCode AndAlso
                                                                  Data.Trader(O.Trader).Member = R.Client.Trader.Member).Sum(Function(O) O.PendQty))
                     End Sub)
    End Sub

    ''' <summary>
    ''' Delivery > Clientwise Position: the delivery contracts, ten 46-byte rows to a packet.
    ''' </summary>
    <Answers(5061, 5561)>
    Public Shared Sub ClientwisePositionDC(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, Positions(R, True), 10, 46, AddressOf WritePosition)
    End Sub

    ''' <summary>
    ''' Margin Utilization / MTM (frmClientwiseMargin_MTM): per client and contract the price
    ''' applied, the open position (little-endian, as the window reads it), its value, the initial
    ''' margin and the MTM, split into what the open position and the closed quantity make; four
    ''' 106-byte rows to a packet. Amounts in hundredths.
    ''' </summary>
    <Answers(3097, 3597)>
    Public Shared Sub ClientwiseMarginMTM(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, Positions(R, False), 4, frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.TotalLen,
                     Sub(P, B, Pos)
                         Dim Closed As Integer = Math.Min(Pos.BuyQty, Pos.SellQty)
                         Dim Crystallized As Long = 0
                         If Closed > 0 Then Crystallized = (Pos.SellValue \ Pos.SellQty - Pos.BuyValue \ Pos.BuyQty) * Closed
                         PutText(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.ClientCode, Pos.ClientCode, 25)
                         PutText(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.ClientType, Pos.ClientType, 1)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.ContractId, Pos.Contract.Id)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.AppliedClosePrice, Pos.MarketPrice)
                         PutNumLE(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.OpenPosition, Pos.NetQty)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.OpenPositionVal, CLng(Pos.NetQty) * Pos.MarketPrice * Pos.Contract.Product.Multiplier, 8)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.TotalMargin, Pos.InitialMargin, 8)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.TotalMTM, Pos.MTM, 8)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.IMAmt, Pos.InitialMargin)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.NotionalMTM, Pos.MTM - Crystallized, 8)
                         PutNum(P, B + frmClientwiseMargin_MTM.eClientWiseMarginMTMReplyDet.CrystallizedMTM, Crystallized, 8)
                     End Sub)
    End Sub

    ''' <summary>
    ''' An amount in tenths as the margin report splits it: tens of millions in the high part and
    ''' the rest in the low part, the low part negative only when the high part is zero.
    ''' </summary>
    Private Shared Sub PutSplit(ByVal P() As Byte, ByVal Offset As Integer, ByVal Tenths As Long)
        Dim High As Long = Math.Abs(Tenths) \ 10000000, Low As Long = Math.Abs(Tenths) Mod 10000000
        PutNum(P, Offset, Math.Sign(Tenths) * High)
        PutNum(P, Offset + 4, If(High = 0, Math.Sign(Tenths), 1) * Low)
    End Sub

    ''' <summary>
    ''' Margin Utilization / MTM reporting (frmMarginCollRep): per group, client and client type
    ''' the MTM and the initial margin of its positions, six 68-byte rows to a packet from byte 96,
    ''' the count at 92; amounts in tenths of the currency.
    ''' </summary>
    <Answers(1463, 1563)>
    Public Shared Sub MarginCollection(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Clients = Positions(R, False).GroupBy(Function(Pos) New With {Key Pos.GroupId, Key Pos.ClientCode, Key Pos.ClientType}).ToList
        Answer(R, Clients, frmMarginCollRep.FldReply.PacketRepCount, frmMarginCollRep.FldReplyDet.TotSize,
                     Sub(P, B, G)
                         B += frmMarginCollRep.FldReply.TotSize
                         PutNum(P, B + frmMarginCollRep.FldReplyDet.GroupId, G.Key.GroupId)
                         PutSplit(P, B + frmMarginCollRep.FldReplyDet.MTMMarginHigh, G.Sum(Function(Pos) Pos.MTM) \ 10)
                         PutSplit(P, B + frmMarginCollRep.FldReplyDet.IntMarginCollHigh, G.Sum(Function(Pos) Pos.InitialMargin) \ 10)
                         PutText(P, B + frmMarginCollRep.FldReplyDet.EntityCode, G.Key.ClientCode, 12)
                         PutText(P, B + frmMarginCollRep.FldReplyDet.EntityType, G.Key.ClientType, 1)
                     End Sub, frmMarginCollRep.FldReply.Count)
    End Sub

#End Region

#Region "Market and exchange"

    ''' <summary>
    ''' Market Summary (frmQR_MarketSummary): the day of each contract, eight 52-byte rows to a
    ''' packet; open interest is what the day's buyers still hold.
    ''' </summary>
    <Answers(1474, 1574)>
    Public Shared Sub MarketSummary(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, Data.Contracts.FindAll(Function(C) Not C.Delivery), frmQR_MarketSummary.FldReply.PacketRepCount, frmQR_MarketSummary.FldReplyDet.TotSize,
                     Sub(P, B, C)
                         Dim M As New MarketPicture(Data, C)
                         Dim Value As Long = M.TotValue * C.Product.Multiplier \ 100
                         Dim Net = Data.Trades.Where(Function(T) T.ContractId = C.Id).SelectMany(Function(T) {New KeyValuePair(Of String, Integer)(T.Buyer, T.Qty), New KeyValuePair(Of String, Integer)(T.Seller, -T.Qty)})
                         B += frmQR_MarketSummary.FldReply.TotSize
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesId, C.Id)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesHigh, M.HighPrice)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesLow, M.LowPrice)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesPrevClose, C.ClosePrice)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesClose, M.LastPrice)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.BaseChange, If(M.NoOfTrades > 0, M.LastPrice - C.ClosePrice, 0))
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesValHigh, Value \ 10000000)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesValLow, Value Mod 10000000)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesVolume, M.TotVol)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SeriesTrade, M.NoOfTrades)
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.OpInterest, Net.GroupBy(Function(X) X.Key).Sum(Function(X) Math.Max(0, X.Sum(Function(Y) Y.Value))))
                         PutNum(P, B + frmQR_MarketSummary.FldReplyDet.SettPrice, If(M.NoOfTrades > 0, M.LastPrice, C.ClosePrice))
                     End Sub)
    End Sub

    ''' <summary>
    ''' Exchange Calendar (frmQR_ExchCalendar): the holidays, 13 rows of 32 bytes to a packet, the
    ''' count at 70; the date as dd/MMM/yyyy, which reads the same in any culture.
    ''' </summary>
    <Answers(1456, 1556)>
    Public Shared Sub ExchangeCalendar(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Answer(R, Data.Holidays, frmQR_ExchCalendar.FldReply.PacketRepCount, frmQR_ExchCalendar.FldReplyDet.TotSize,
                     Sub(P, B, H)
                         B += frmQR_ExchCalendar.FldReply.TotSize
                         PutText(P, B + frmQR_ExchCalendar.FldReplyDet.RDate, H.Key.ToString("dd/MMM/yyyy", Globalization.CultureInfo.InvariantCulture), 11)
                         PutText(P, B + frmQR_ExchCalendar.FldReplyDet.Reason, H.Value, 20)
                         PutText(P, B + frmQR_ExchCalendar.FldReplyDet.WokingDays, "N", 1)
                     End Sub, frmQR_ExchCalendar.FldReply.NoOfDt)
    End Sub

    ''' <summary>
    ''' Pending Session Timing (frmQR_PendingSession): the sessions of the timetable not yet over,
    ''' 18 rows 24 bytes apart to a packet; an end at midnight is sent as "--", no time.
    ''' </summary>
    <Answers(1219, 1319)>
    Public Shared Sub PendingSessions(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Now As TimeSpan = Date.Now.TimeOfDay
        Dim Clock As Func(Of TimeSpan, String) = Function(T) If(T.TotalHours >= 24, "--", T.ToString("hh\:mm\:ss"))
        Answer(R, Data.Sessions.FindAll(Function(S) S.EndTime > Now), frmQR_PendingSession.FldReply.PacketRepCount, frmQR_PendingSession.FldReplyDet.TotSize + 2,
                     Sub(P, B, S)
                         B += frmQR_PendingSession.FldReply.TotSize
                         PutNum(P, B + frmQR_PendingSession.FldReplyDet.SessionId, S.Id)
                         PutText(P, B + frmQR_PendingSession.FldReplyDet.StartTime, Clock(S.StartTime), 9)
                         PutText(P, B + frmQR_PendingSession.FldReplyDet.EndTime, Clock(S.EndTime), 9)
                     End Sub)
    End Sub

#End Region

End Class
