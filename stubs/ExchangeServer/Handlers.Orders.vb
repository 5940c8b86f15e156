' Stand-in exchange server: orders and trades. An order is checked against the data (contract, the
' market lot, the tick size and the daily price range, the client), kept in Data.Orders, and
' matched against the resting orders of the other side at the resting order's price, best price
' first and oldest first. Each trade goes to both traders as the trade message 1604 and on the
' broadcast's ticker. An order crossing its own trader's order is returned (self-match
' prevention, 1640); what an immediate-or-cancel or market order leaves is killed (1602).
' Stop-loss orders (type N) wait out of the book until a trade reaches their trigger price.

Public Class OrderHandlers

    ''' <summary>
    ''' Reply codes of a refused request; 0 is accepted.
    ''' </summary>
    Private Enum Refusal
        PriceBand = 12
        Contract = 21
        Quantity = 22
        Price = 23
        Client = 24
        NoOrder = 25
    End Enum

#Region "Requests"

    ''' <summary>
    ''' A new order of frmOrder and frmOrdGenerator (frmOrder.eOrderReq), or a stop-loss order with
    ''' its 4-byte trigger price (eSLOrderReq, 2 bytes on from OrdDays).
    ''' </summary>
    <Answers(2001, 2501)>
    <Answers(2030, 2530)>
    Public Shared Sub AddOrder(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim SL As Boolean = (R.Id = 2030)
        Dim Shift As Integer = If(SL, 2, 0)
        Dim O As ExOrder = NewOrder(R, GetNum(R.Msg, frmOrder.eOrderReq.ContractId), GetNum(R.Msg, frmOrder.eOrderReq.OrdQty),
                                    GetSigned(R.Msg, frmOrder.eOrderReq.OrdPrice),
                                    R.Msg(frmOrder.eOrderReq.BSFlag + Shift), R.Msg(frmOrder.eOrderReq.OrdType + Shift),
                                    GetText(R.Msg, frmOrder.eOrderReq.OrdRetention + Shift, 3), GetNum(R.Msg, frmOrder.eOrderReq.OrdDays + Shift, 2),
                                    R.Msg(frmOrder.eOrderReq.ClientType + Shift), GetText(R.Msg, frmOrder.eOrderReq.ClientCd + Shift, 25))
        If SL Then O.Trigger = GetSigned(R.Msg, frmOrder.eSLOrderReq.ProtPrice)
        Place(R, O, False, Sub(P)
                               PutNum(P, frmOrder.eOrderReply.ContractId, O.ContractId)
                               PutText(P, frmOrder.eOrderReply.OrderId, O.Id, 25)
                               PutTime(P, frmOrder.eOrderReply.TimeStamp, O.Time)
                               PutText(P, frmOrder.eOrderReply.RRFlag, "N", 1)
                               PutNum(P, frmOrder.eOrderReply.OrdQty, O.OrgQty)
                           End Sub)
    End Sub

    ''' <summary>
    ''' A new delivery order of frmOrderDC (eOrderDCReq); the reply names the future it is tied to.
    ''' </summary>
    <Answers(4001, 4501)>
    Public Shared Sub AddOrderDC(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim O As ExOrder = NewOrder(R, GetNum(R.Msg, frmOrderDC.eOrderDCReq.ContractId), GetNum(R.Msg, frmOrderDC.eOrderDCReq.OrdQty),
                                    GetSigned(R.Msg, frmOrderDC.eOrderDCReq.OrdPrice), R.Msg(frmOrderDC.eOrderDCReq.BSFlag),
                                    R.Msg(frmOrderDC.eOrderDCReq.OrdType), GetText(R.Msg, frmOrderDC.eOrderDCReq.OrdRetention, 3),
                                    GetNum(R.Msg, frmOrderDC.eOrderDCReq.OrdDays, 2), R.Msg(frmOrderDC.eOrderDCReq.ClientType),
                                    GetText(R.Msg, frmOrderDC.eOrderDCReq.ClientCd, 25))
        Place(R, O, True, Sub(P)
                              PutNum(P, frmOrderDC.eOrderDCReply.ContractId, O.ContractId)
                              PutText(P, frmOrderDC.eOrderDCReply.OrderId, O.Id, 25)
                              PutTime(P, frmOrderDC.eOrderDCReply.TimeStamp, O.Time)
                              PutText(P, frmOrderDC.eOrderDCReply.RRFlag, "N", 1)
                              PutNum(P, frmOrderDC.eOrderDCReply.OrdQty, O.OrgQty)
                              Array.Copy(R.Msg, frmOrderDC.eOrderDCReq.FutContractId, P, frmOrderDC.eOrderDCReply.FutContractId, 4)
                          End Sub)
    End Sub

    ''' <summary>
    ''' A new order in the GetSendArr layout (the returned books' Resubmit, the spread monitor's leg
    ''' orders, square-off): from 70, 0 contract, 4 quantity, 8 price, 12 trigger (1230 only), 18
    ''' days, 36 client (12), 48 retention, 52 client type, 53 order type, 54 side. The reply has the
    ''' order id at 72 (16), its time at 88 and the RR flag at 96.
    ''' </summary>
    <Answers(1201, 1301)>
    <Answers(1230, 1330)>
    Public Shared Sub AddOrderOld(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Const B As Integer = Init.cSendArrOffset
        Dim O As ExOrder = NewOrder(R, GetNum(R.Msg, B), GetNum(R.Msg, B + 4), GetSigned(R.Msg, B + 8), R.Msg(B + 54), R.Msg(B + 53),
                                    GetText(R.Msg, B + 48, 3), GetNum(R.Msg, B + 18, 2), R.Msg(B + 52), GetText(R.Msg, B + 36, 12))
        If R.Id = 1230 Then
            O.Trigger = GetSigned(R.Msg, B + 12)
            O.OrderType = "N"
        ElseIf O.OrderType <> "P" Then
            O.OrderType = "L"
        End If
        Place(R, O, Data.Contract(O.ContractId) IsNot Nothing AndAlso Data.Contract(O.ContractId).Delivery,
              Sub(P)
                  PutText(P, 72, O.Id, 16)
                  PutTime(P, 88, O.Time)
                  PutText(P, 96, "N", 1)
              End Sub)
    End Sub

    ''' <summary>
    ''' A change of a pending order (frmPendingOrders.eOrderModReq; the delivery one,
    ''' frmPendingOrdersDC.eOrderDCModReq, has the price little-endian): the quantity comes as the
    ''' change of the pending quantity. The changed order loses its time priority.
    ''' </summary>
    <Answers(2002, 2502)>
    <Answers(2031, 2531)>
    <Answers(4002, 4502)>
    Public Shared Sub ModifyOrder(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim O As ExOrder = Pending(R, GetText(R.Msg, frmPendingOrders.eOrderModReq.OrderId, 25))
        If O Is Nothing Then
            R.Answer(Refusal.NoOrder, "Order not found in the pending book")
            Exit Sub
        End If
        Dim C As ExContract = Data.Contract(O.ContractId)
        Dim Qty As Integer = O.PendQty + GetSigned(R.Msg, frmPendingOrders.eOrderModReq.OrdQty)
        Dim Price As Integer = If(R.Id = 4002, BitConverter.ToInt32(R.Msg, frmPendingOrders.eOrderModReq.OrdPrice), GetSigned(R.Msg, frmPendingOrders.eOrderModReq.OrdPrice))
        Dim Trigger As Integer = If(R.Id = 2031, GetSigned(R.Msg, frmPendingOrders.eOrderModReq.ProtPrice), O.Trigger)
        Dim Code As Refusal = Check(C, Qty, O.OrderType, Price, Trigger)
        If Code = 0 AndAlso Not InBand(C, Price) Then Code = Refusal.PriceBand
        If Code <> 0 Then
            R.Answer(Code, RefusalText(Code, C))
            Exit Sub
        End If
        O.OrgQty += Qty - O.PendQty
        O.PendQty = Qty
        O.Price = Price
        O.Trigger = Trigger
        O.Duration = GetText(R.Msg, frmPendingOrders.eOrderModReq.OrdRetention, 3)
        O.NoOfDays = GetNum(R.Msg, frmPendingOrders.eOrderModReq.OrdDays, 2)
        O.Time = Date.Now
        R.Answer(0, "Order " & O.Id & " Modified", Sub(P) PutText(P, 234, O.Id, 25))
        If O.OrderType <> "N" Then Match(O)
    End Sub

    ''' <summary>
    ''' The cancellation of a pending order (frmPendingOrders.eOrderDelReq and its delivery twin).
    ''' </summary>
    <Answers(2003, 2503)>
    <Answers(2032, 2532)>
    <Answers(4003, 4503)>
    Public Shared Sub DeleteOrder(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim O As ExOrder = Pending(R, GetText(R.Msg, frmPendingOrders.eOrderDelReq.OrderId, 25))
        If O Is Nothing Then
            R.Answer(Refusal.NoOrder, "Order not found in the pending book")
            Exit Sub
        End If
        O.Status = "C"
        R.Answer(0, "Order " & O.Id & " Deleted", Sub(P) PutText(P, 238, O.Id, 25))
    End Sub

#End Region

#Region "Checks"

    ''' <summary>
    ''' The order a request describes, from the logged-on trader, time-stamped now and not yet
    ''' numbered.
    ''' </summary>
    Private Shared Function NewOrder(ByVal R As Request, ByVal ContractId As Integer, ByVal Qty As Integer, ByVal Price As Integer,
                                     ByVal Side As Byte, ByVal OrdType As Byte, ByVal Duration As String, ByVal Days As Integer,
                                     ByVal ClientType As Byte, ByVal ClientCode As String) As ExOrder
        Return New ExOrder With {.Trader = R.Client.Trader.Code, .ContractId = ContractId, .OrgQty = Qty, .PendQty = Qty,
            .Price = Price, .Side = ChrW(Side), .OrderType = ChrW(OrdType), .Duration = Duration, .NoOfDays = Days,
            .ClientType = ChrW(ClientType), .ClientCode = If(ChrW(ClientType) = "O", "OWN", ClientCode), .Status = "P", .Time = Date.Now}
    End Function

    ''' <summary>
    ''' Checks a new order, answers the request and, when it is accepted, books and matches it. An
    ''' order outside the daily price range is kept as returned, with its reason.
    ''' </summary>
    Private Shared Sub Place(ByVal R As Request, ByVal O As ExOrder, ByVal Delivery As Boolean, ByVal Fill As Action(Of Byte()))
        Dim C As ExContract = Data.Contract(O.ContractId)
        Dim Code As Refusal = 0
        If C Is Nothing OrElse C.Delivery <> Delivery Then
            Code = Refusal.Contract
        Else
            Code = Check(C, O.OrgQty, O.OrderType, O.Price, O.Trigger)
        End If
        If Code = 0 And O.ClientType <> "O" Then
            If O.ClientCode = "" OrElse (O.ClientType = "I" And Not Data.Clients.Exists(Function(X) X.Code = O.ClientCode And X.Type = "I")) Then Code = Refusal.Client
        End If
        If Code = 0 AndAlso O.OrderType <> "P" AndAlso Not InBand(C, O.Price) Then
            O.Id = NextId("ORD", Data.Orders.Select(Function(X) X.Id))
            O.Status = "R"
            O.ReasonId = Refusal.PriceBand
            Data.Orders.Add(O)
            Code = Refusal.PriceBand
        End If
        If Code <> 0 Then
            R.Answer(Code, RefusalText(Code, C))
            Exit Sub
        End If
        O.Id = NextId("ORD", Data.Orders.Select(Function(X) X.Id))
        Data.Orders.Add(O)
        R.Answer(0, "Order " & O.Id & " Accepted", Fill)
        If O.OrderType <> "N" Then Match(O)
    End Sub

    ''' <summary>
    ''' The quantity in whole market lots; a price and a trigger price above 0 on the tick, except
    ''' for a market order, which has no price.
    ''' </summary>
    Private Shared Function Check(ByVal C As ExContract, ByVal Qty As Integer, ByVal OrdType As String, ByVal Price As Integer, ByVal Trigger As Integer) As Refusal
        If Qty <= 0 OrElse Qty Mod C.Product.Lot <> 0 Then Return Refusal.Quantity
        If OrdType <> "P" AndAlso (Price <= 0 OrElse Price Mod C.Product.TickSize <> 0) Then Return Refusal.Price
        If OrdType = "N" AndAlso (Trigger <= 0 OrElse Trigger Mod C.Product.TickSize <> 0) Then Return Refusal.Price
        Return 0
    End Function

    ''' <summary>
    ''' Within the daily price range: the close price plus or minus DPR percent.
    ''' </summary>
    Private Shared Function InBand(ByVal C As ExContract, ByVal Price As Integer) As Boolean
        Return Math.Abs(CLng(Price) - C.ClosePrice) * 100 <= CLng(C.ClosePrice) * C.DPR
    End Function

    Private Shared Function RefusalText(ByVal Code As Refusal, ByVal C As ExContract) As String
        Select Case Code
            Case Refusal.PriceBand
                Return Utility.GetReasonForRetOrd(Refusal.PriceBand)
            Case Refusal.Contract
                Return "Invalid Contract"
            Case Refusal.Quantity
                Return "Quantity must be a multiple of the market lot of " & C.Product.Lot
            Case Refusal.Price
                Return "Price must be a multiple of the tick size of " & Format(C.Product.TickSize / 100, "0.00")
            Case Else
                Return "Invalid Client Code"
        End Select
    End Function

    ''' <summary>
    ''' The logged-on trader's pending order with this id.
    ''' </summary>
    Private Shared Function Pending(ByVal R As Request, ByVal Id As String) As ExOrder
        Return Data.Orders.Find(Function(O) O.Id = Id And O.Trader = R.Client.Trader.Code And O.Status = "P")
    End Function

    ''' <summary>
    ''' The next id after the highest of its kind: ORD000010 after ORD000009.
    ''' </summary>
    Private Shared Function NextId(ByVal Prefix As String, ByVal Ids As IEnumerable(Of String)) As String
        Return Prefix & Format(Ids.Select(Function(Id) CInt(Val(Mid(Id, Prefix.Length + 1)))).DefaultIfEmpty(0).Max + 1, "000000")
    End Function

    Private Shared Function GetNum(ByVal Msg() As Byte, ByVal Offset As Integer, Optional ByVal Len As Integer = 4) As Integer
        Return Utility.GetNumber(Msg, Offset, Len)
    End Function

    ''' <summary>
    ''' A signed big-endian number, as GetInt2ByteArr and swapl write it.
    ''' </summary>
    Private Shared Function GetSigned(ByVal Msg() As Byte, ByVal Offset As Integer) As Integer
        Return (CInt(Msg(Offset)) << 24) Or (CInt(Msg(Offset + 1)) << 16) Or (CInt(Msg(Offset + 2)) << 8) Or Msg(Offset + 3)
    End Function

#End Region

#Region "Matching"

    ''' <summary>
    ''' Trades the order against the best resting orders it crosses, at their prices, until it is
    ''' filled or none crosses; a market order crosses every price.
    ''' </summary>
    Private Shared Sub Match(ByVal O As ExOrder)
        Do While O.Status = "P"
            Dim Best As ExOrder = Data.Book(O.ContractId, If(O.Side = "B", "S", "B")).FirstOrDefault
            If Best Is Nothing OrElse Not (O.OrderType = "P" OrElse If(O.Side = "B", O.Price >= Best.Price, O.Price <= Best.Price)) Then Exit Do
            If Best.Trader = O.Trader Then
                ' Self-match prevention: what is left of the incoming order is returned.
                O.Status = "R"
                O.ReasonId = If(O.PendQty < O.OrgQty, Init.eReturnReason.SMTP_PartiallyReturned, Init.eReturnReason.SMTP_FullyReturned)
                Notify(O.Trader, 1640, Sub(U)
                                           PutNum(U, 28, O.OrgQty)
                                           PutNum(U, 32, O.PendQty)
                                           PutText(U, 36, O.Id, 25)
                                       End Sub)
                Exit Do
            End If
            Trade(O, Best, Math.Min(O.PendQty, Best.PendQty), Best.Price)
        Loop
        If O.Status = "P" AndAlso (O.OrderType = "P" OrElse O.Duration = "IOC") Then
            ' Immediate or cancel: the rest is killed.
            O.Status = "C"
            Notify(O.Trader, 1602, Sub(U)
                                       PutNum(U, 24, O.ContractId)
                                       PutNum(U, 28, O.PendQty)
                                       PutText(U, 32, O.Id, 25)
                                       PutText(U, 57, O.OrderType, 1)
                                   End Sub)
        End If
    End Sub

    ''' <summary>
    ''' A trade between the incoming and a resting order: both lose the quantity (a filled order
    ''' leaves the book as T), both traders get the trade message and the ticker shows it. Stop-loss
    ''' orders it triggers join the book.
    ''' </summary>
    Private Shared Sub Trade(ByVal O As ExOrder, ByVal Resting As ExOrder, ByVal Qty As Integer, ByVal Price As Integer)
        Dim Buy As ExOrder = If(O.Side = "B", O, Resting), Sell As ExOrder = If(O.Side = "B", Resting, O)
        Dim T As New ExTrade With {.Id = NextId("TRD", Data.Trades.Select(Function(X) X.Id)), .ContractId = O.ContractId, .Qty = Qty,
            .Price = Price, .Time = Date.Now, .Buyer = Buy.Trader, .Seller = Sell.Trader, .BuyOrder = Buy.Id, .SellOrder = Sell.Id}
        Data.Trades.Add(T)
        For Each Side As ExOrder In {Buy, Sell}
            Side.PendQty -= Qty
            If Side.PendQty = 0 Then Side.Status = "T"
            TradeMessage(T, Side)
        Next
        Broadcast.Tick(T)
        Trigger(T)
    End Sub

    ''' <summary>
    ''' The trade message 1604 (RepPacketSize_New bytes) of one side, as Start.UMSFetchTimer_Tick
    ''' reads it: 24 contract, 32 quantity, 36 price (little-endian), 56 client, 68 time, 76 side,
    ''' 77 order type, 78 client type, 79 trade id, 104 order id, 129 "D" for a delivery contract.
    ''' </summary>
    Private Shared Sub TradeMessage(ByVal T As ExTrade, ByVal O As ExOrder)
        Notify(O.Trader, 1604, Sub(U)
                                   PutNum(U, 24, T.ContractId)
                                   PutNum(U, 32, T.Qty)
                                   PutNumLE(U, 36, T.Price)
                                   PutText(U, 56, O.ClientCode, 12)
                                   PutTime(U, 68, T.Time)
                                   PutText(U, 76, O.Side, 1)
                                   PutText(U, 77, O.OrderType, 1)
                                   PutText(U, 78, O.ClientType, 1)
                                   PutText(U, 79, T.Id, 25)
                                   PutText(U, 104, O.Id, 25)
                                   PutText(U, 129, If(Data.Contract(T.ContractId).Delivery, "D", "B"), 1)
                               End Sub, Init.RepPacketSize_New)
    End Sub

    ''' <summary>
    ''' Stop-loss orders of the contract whose trigger the trade price reached (a buy at or above
    ''' it, a sell at or below) become limit orders (S) and are matched; their traders get 1616.
    ''' </summary>
    Private Shared Sub Trigger(ByVal T As ExTrade)
        For Each O As ExOrder In Data.Orders.FindAll(Function(X) X.ContractId = T.ContractId And X.Status = "P" And X.OrderType = "N" And
                                                          If(X.Side = "B", T.Price >= X.Trigger, T.Price <= X.Trigger))
            O.OrderType = "S"
            O.Time = Date.Now
            Notify(O.Trader, 1616, Sub(U)
                                       PutNum(U, 24, O.ContractId)
                                       PutNum(U, 28, O.Price)
                                       PutText(U, 34, "Y", 1)
                                       PutText(U, 35, O.Id, 25)
                                       PutNum(U, 168, O.PendQty)
                                       PutNum(U, 176, O.PendQty)
                                   End Sub)
            Match(O)
        Next
    End Sub

    ''' <summary>
    ''' An unsolicited message to every connection the trader is logged on over.
    ''' </summary>
    Private Shared Sub Notify(ByVal Trader As String, ByVal UMSType As Integer, ByVal Fill As Action(Of Byte()), Optional ByVal Size As Integer = Init.RepPacketSize)
        SyncLock Clients
            For Each C As Client In Clients.FindAll(Function(X) X.Trader IsNot Nothing AndAlso X.Trader.Code = Trader)
                C.SendUMS(UMSType, Fill, Size)
            Next
        End SyncLock
    End Sub

#End Region

End Class
