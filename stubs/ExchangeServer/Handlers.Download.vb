' Stand-in exchange server: the downloads of frmDownload, each in the packets, rows per packet and
' offsets its save routine reads (frmDownload.3 to .9). Row writers get the packet and the offset
' of the row's slot and write at the reader's offsets. Prices of delivery (DC) contracts go
' little-endian where the DC readers use BitConverter.

Public Class DownloadHandlers

    Private Shared Function Trader(ByVal R As Request) As ExTrader
        Return R.Client.Trader
    End Function

    Private Shared Function Contracts(ByVal Delivery As Boolean) As List(Of ExContract)
        Return Data.Contracts.FindAll(Function(C) C.Delivery = Delivery)
    End Function

    Private Shared Function IsDelivery(ByVal ContractId As Integer) As Boolean
        Return Data.Contract(ContractId).Delivery
    End Function

    ''' <summary>
    ''' The logged-on trader's orders of one status, delivery or not, limit or stop-loss.
    ''' </summary>
    Private Shared Function Orders(ByVal R As Request, ByVal Status As String, ByVal Delivery As Boolean, ByVal StopLoss As Boolean) As List(Of ExOrder)
        Return Data.Orders.FindAll(Function(O) O.Trader = Trader(R).Code And O.Status = Status And IsDelivery(O.ContractId) = Delivery And
                                       (O.OrderType = "S" Or O.OrderType = "N") = StopLoss And O.ClientType <> "I")
    End Function

    ''' <summary>
    ''' The logged-on trader's side of each trade, one row a side.
    ''' </summary>
    Private Shared Function TradeSides(ByVal R As Request, ByVal Delivery As Boolean) As List(Of KeyValuePair(Of ExTrade, String))
        Dim Rows As New List(Of KeyValuePair(Of ExTrade, String))
        For Each T As ExTrade In Data.Trades.Where(Function(X) IsDelivery(X.ContractId) = Delivery)
            If T.Buyer = Trader(R).Code Then Rows.Add(New KeyValuePair(Of ExTrade, String)(T, "B"))
            If T.Seller = Trader(R).Code Then Rows.Add(New KeyValuePair(Of ExTrade, String)(T, "S"))
        Next
        Return Rows
    End Function

#Region "Masters"

    <Answers(3098, 3598)>
    Public Shared Sub ProductList(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.Products, 4, frmDownload.eProdReplyDet.TotalLen,
                     Sub(P, B, Pr)
                         PutNum(P, B + frmDownload.eProdReplyDet.ProdId, Pr.Id)
                         PutText(P, B + frmDownload.eProdReplyDet.ProdType, Pr.Type, 2)
                         PutText(P, B + frmDownload.eProdReplyDet.ProdCode, Pr.Code, 20)
                         PutNum(P, B + frmDownload.eProdReplyDet.AssetId, Pr.AssetId)
                         PutText(P, B + frmDownload.eProdReplyDet.AssetCode, Data.Assets.Find(Function(A) A.Id = Pr.AssetId).Code, 20)
                         PutText(P, B + frmDownload.eProdReplyDet.AssetType, "C", 1)
                         PutNum(P, B + frmDownload.eProdReplyDet.Multiplier, Pr.Multiplier)
                         PutNum(P, B + frmDownload.eProdReplyDet.MktLot, Pr.Lot)
                         PutText(P, B + frmDownload.eProdReplyDet.SettleType, If(Pr.Type = "DC", "D", "C"), 1)
                         PutNum(P, B + frmDownload.eProdReplyDet.PQF_Qty, 1)
                         PutNum(P, B + frmDownload.eProdReplyDet.TickSize, Pr.TickSize)
                         PutNum(P, B + frmDownload.eProdReplyDet.FPL_Price, 2)
                         PutText(P, B + frmDownload.eProdReplyDet.PQFact, Pr.PQF, 10)
                         PutText(P, B + frmDownload.eProdReplyDet.TUFact, Pr.TradingUnit, 10)
                         PutNum(P, B + frmDownload.eProdReplyDet.FPL_Mult, 1)
                     End Sub)
    End Sub

    <Answers(3099, 3599)>
    Public Shared Sub ContractList(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Contracts(False), 1, frmDownload.eContractReplyDet.TotalLen, Sub(P, B, C) WriteContract(P, C, False))
    End Sub

    <Answers(5099, 5599)>
    Public Shared Sub DCContractList(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Contracts(True), 1, frmDownload.eContractDCReplyDet.TotalLen, Sub(P, B, C) WriteContract(P, C, True))
    End Sub

    ''' <summary>
    ''' One contract a packet (saveContractList), at eContractReplyDet; the DC reader takes the low
    ''' price band little-endian.
    ''' </summary>
    Private Shared Sub WriteContract(ByVal P() As Byte, ByVal C As ExContract, ByVal Delivery As Boolean)
        PutNum(P, frmDownload.eContractReplyDet.ProdId, C.Product.Id)
        PutText(P, frmDownload.eContractReplyDet.ProdType, C.Product.Type, 2)
        PutNum(P, frmDownload.eContractReplyDet.AssetId, C.Product.AssetId)
        PutText(P, frmDownload.eContractReplyDet.ProdCode, C.Product.Code, 20)
        PutText(P, frmDownload.eContractReplyDet.ContractName, C.Name, 100)
        PutText(P, frmDownload.eContractReplyDet.ContractCode, C.Code, 20)
        PutNum(P, frmDownload.eContractReplyDet.ContractId, C.Id)
        PutText(P, frmDownload.eContractReplyDet.ContractType, C.Type, 1)
        PutNum(P, frmDownload.eContractReplyDet.Multiplier, C.Product.Multiplier)
        PutNum(P, frmDownload.eContractReplyDet.PriceDenom, 100)
        PutNum(P, frmDownload.eContractReplyDet.MktLot, C.Product.Lot)
        PutNum(P, frmDownload.eContractReplyDet.C_Depth, 5)
        PutText(P, frmDownload.eContractReplyDet.Call_Put, C.CallPut, 1)
        PutText(P, frmDownload.eContractReplyDet.OptionType, "", 2)
        PutNum(P, frmDownload.eContractReplyDet.StrikePrice, C.Strike)
        PutNum(P, frmDownload.eContractReplyDet.NearContractId, C.NearId)
        PutNum(P, frmDownload.eContractReplyDet.FarContractId, C.FarId)
        PutText(P, frmDownload.eContractReplyDet.StartDate, Format(C.StartDate, "dd/MM/yyyy"), 10)
        PutText(P, frmDownload.eContractReplyDet.ExpDate, Format(C.Expiry, "dd/MM/yyyy"), 10)
        PutText(P, frmDownload.eContractReplyDet.ContractMonth, C.Month, 6)
        PutNum(P, frmDownload.eContractReplyDet.FPL_Mult, 1)
        PutNum(P, frmDownload.eContractReplyDet.DPRPerc_High, C.DPR * 100)
        If Delivery Then
            PutNumLE(P, frmDownload.eContractDCReplyDet.DPRPerc_Low, C.DPR * 100)
        Else
            PutNum(P, frmDownload.eContractReplyDet.DPRPerc_Low, C.DPR * 100)
        End If
        PutNum(P, frmDownload.eContractReplyDet.BasePrice, C.ClosePrice)
        PutNum(P, frmDownload.eContractReplyDet.TickSize, C.Product.TickSize)
        PutNum(P, frmDownload.eContractReplyDet.FractionalPartLen, 2)
    End Sub

    <Answers(3007, 3507)>
    Public Shared Sub NewsHeadlines(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.News, 3, frmDownload.eNewsReplyDet.TotalLen,
                     Sub(P, B, N)
                         PutNum(P, B + frmDownload.eNewsReplyDet.NewsId, N.Id)
                         PutNum(P, B + frmDownload.eNewsReplyDet.Priority, N.Priority, 2)
                         PutText(P, B + frmDownload.eNewsReplyDet.NewsHeadLine, N.Text, 100)
                         PutTime(P, B + frmDownload.eNewsReplyDet.StartTime, N.StartTime)
                         PutTime(P, B + frmDownload.eNewsReplyDet.EndTime, N.EndTime)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Spot prices (saveSpot): 56-byte rows, seven a packet.
    ''' </summary>
    <Answers(1425, 1525)>
    Public Shared Sub SpotPrices(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.Assets, frmDownload.SpotFldReply.PacketRepCount, frmDownload.SpotFldReplyDet.TotSize,
                     Sub(P, B, A)
                         B += 72
                         PutNum(P, B + frmDownload.SpotFldReplyDet.Price, A.SpotPrice)
                         PutText(P, B + frmDownload.SpotFldReplyDet.Trend, A.Trend, 1)
                         ' The date as GetDateStr reads it: year / 100, year Mod 100, month, day.
                         P(B + frmDownload.SpotFldReplyDet.TimeStamp) = CByte(Date.Today.Year \ 100)
                         P(B + frmDownload.SpotFldReplyDet.TimeStamp + 1) = CByte(Date.Today.Year Mod 100)
                         P(B + frmDownload.SpotFldReplyDet.TimeStamp + 2) = CByte(Date.Today.Month)
                         P(B + frmDownload.SpotFldReplyDet.TimeStamp + 3) = CByte(Date.Today.Day)
                         PutText(P, B + frmDownload.SpotFldReplyDet.AssetCode, A.Code, 8)
                         PutText(P, B + frmDownload.SpotFldReplyDet.Place, A.Location, 31)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The trader's group limits by product (saveAdminSett); -1, no limit, goes as all 255.
    ''' </summary>
    <Answers(1480, 1580)>
    Public Shared Sub AdminSettings(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.Limits.FindAll(Function(L) L.GroupId = Trader(R).GroupId), frmDownload.AdminFldReply.PacketRepCount, frmDownload.AdminFldReplyDet.TotSize,
                     Sub(P, B, L)
                         B += frmDownload.AdminFldReply.TotSize
                         PutNum(P, B + frmDownload.AdminFldReplyDet.ProdId, L.ProductId)
                         PutNum(P, B + frmDownload.AdminFldReplyDet.BuyQty, L.BuyQty)
                         PutNum(P, B + frmDownload.AdminFldReplyDet.SellQty, L.SellQty)
                     End Sub, frmDownload.AdminFldReply.RowCount)
    End Sub

    <Answers(1214, 1314)>
    Public Shared Sub Groups(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.Groups, frmDownload.GroupFldReply.PacketRepCount, frmDownload.GroupFldReplyDet.TotSize,
                     Sub(P, B, G)
                         B += frmDownload.GroupFldReply.TotSize
                         PutNum(P, B + frmDownload.GroupFldReplyDet.GroupId, G.Id)
                         PutNum(P, B + frmDownload.GroupFldReplyDet.TradeExpLow, G.ExpLow)
                         PutNum(P, B + frmDownload.GroupFldReplyDet.TradeExpHigh, G.ExpHigh)
                         PutText(P, B + frmDownload.GroupFldReplyDet.AdminFlag, If(G.Admin = Trader(R).Code, "Y", "N"), 1)
                         PutText(P, B + frmDownload.GroupFldReplyDet.TraderCode, G.Admin, 7)
                     End Sub, frmDownload.GroupFldReply.NoofRec)
    End Sub

    ''' <summary>
    ''' Asset details (saveAssetDet): the spot price as the asset's close and its margin percentage
    ''' in hundredths, also in the two bytes ORIMPerc is built from.
    ''' </summary>
    <Answers(1470, 1570)>
    Public Shared Sub AssetDetails(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.Assets, frmDownload.AssetDetFldReply.PacketRepCount, frmDownload.AssetDetFldReplyDet.TotSize,
                     Sub(P, B, A)
                         B += frmDownload.AssetDetFldReply.TotSize
                         PutNum(P, B + frmDownload.AssetDetFldReplyDet.AssetId, A.Id)
                         PutNum(P, B + frmDownload.AssetDetFldReplyDet.AssetClose, A.SpotPrice)
                         PutNum(P, B + frmDownload.AssetDetFldReplyDet.AppliedIMPerc, A.IMPerc * 100)
                         P(B + frmDownload.AssetDetFldReplyDet.ORIMPerc) = 11
                         P(B + frmDownload.AssetDetFldReplyDet.ORIMPerc + 1) = CByte(A.IMPerc)
                     End Sub)
    End Sub

#End Region

#Region "Market pictures"

    <Answers(3055, 3555)>
    Public Shared Sub MarketBBO(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Contracts(False), 1, frmDownload.eMktPicQryReply.BBODetStart + frmDownload.eMktPicQryReply.BBOStructLen,
                     Sub(P, B, C) WritePicture(P, New MarketPicture(Data, C), False))
    End Sub

    <Answers(5055, 5555)>
    Public Shared Sub MarketBBODC(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Contracts(True), 1, frmDownload.eMktPicDCQryReply.BBODetStart + frmDownload.eMktPicDCQryReply.BBOStructLen,
                     Sub(P, B, C) WritePicture(P, New MarketPicture(Data, C), True))
    End Sub

    ''' <summary>
    ''' One contract a packet at eMktPicQryReply (UpdateMktBBO); the DC reader (UpdateMktBBO_DC)
    ''' takes prices and the value little-endian.
    ''' </summary>
    Private Shared Sub WritePicture(ByVal P() As Byte, ByVal M As MarketPicture, ByVal Delivery As Boolean)
        Dim Price As Action(Of Integer, Long) = Sub(Offset, Value) If Delivery Then PutNumLE(P, Offset, Value) Else PutNum(P, Offset, Value)
        PutNum(P, frmDownload.eMktPicQryReply.ContractCount, 1)
        PutNum(P, frmDownload.eMktPicQryReply.ContractId, M.ContractId)
        Price(frmDownload.eMktPicQryReply.LTP, M.LastPrice)
        PutNum(P, frmDownload.eMktPicQryReply.LTQ, M.LastQty)
        Price(frmDownload.eMktPicQryReply.DayHighPrice, M.HighPrice)
        Price(frmDownload.eMktPicQryReply.DayLowPrice, M.LowPrice)
        Price(frmDownload.eMktPicQryReply.OpenPrice, M.OpenPrice)
        Price(frmDownload.eMktPicQryReply.ClosePrice, M.ClosePrice)
        Price(frmDownload.eMktPicQryReply.BasePrice, M.ClosePrice)
        If M.BidLevels.Count > 0 Then
            Price(frmDownload.eMktPicQryReply.BuyPrice, M.BidLevels(0).Key)
            PutNum(P, frmDownload.eMktPicQryReply.BuyQty, M.BidLevels(0).Value)
        End If
        If M.OfferLevels.Count > 0 Then
            Price(frmDownload.eMktPicQryReply.SellPrice, M.OfferLevels(0).Key)
            PutNum(P, frmDownload.eMktPicQryReply.SellQty, M.OfferLevels(0).Value)
        End If
        PutNum(P, frmDownload.eMktPicQryReply.NoOfTrades, M.NoOfTrades)
        PutNum(P, frmDownload.eMktPicQryReply.TotalVol, M.TotVol)
        If Delivery Then PutNumLE(P, frmDownload.eMktPicQryReply.TotalVal, M.TotValue, 8) Else PutNum(P, frmDownload.eMktPicQryReply.TotalVal, M.TotValue, 8)
        PutText(P, frmDownload.eMktPicQryReply.Trend, M.Trend, 1)
        PutText(P, frmDownload.eMktPicQryReply.MultipleOrd_B, If(M.Bids.Count > 1 AndAlso M.Bids(1).Price = M.Bids(0).Price, "Y", "N"), 1)
        PutText(P, frmDownload.eMktPicQryReply.MultipleOrd_S, If(M.Offers.Count > 1 AndAlso M.Offers(1).Price = M.Offers(0).Price, "Y", "N"), 1)
        PutNum(P, frmDownload.eMktPicQryReply.NoOfBBO, Math.Min(5, Math.Max(M.BidLevels.Count, M.OfferLevels.Count)))
        PutNum(P, frmDownload.eMktPicQryReply.NoOfBBO_B, Math.Min(5, M.BidLevels.Count))
        PutNum(P, frmDownload.eMktPicQryReply.NoOfBBO_S, Math.Min(5, M.OfferLevels.Count))
        PutNum(P, frmDownload.eMktPicQryReply.BuyDepth, M.Bids.Sum(Function(O) O.PendQty))
        Price(frmDownload.eMktPicQryReply.BuyAvgPrice, MarketPicture.AvgPrice(M.Bids))
        PutNum(P, frmDownload.eMktPicQryReply.SellDepth, M.Offers.Sum(Function(O) O.PendQty))
        Price(frmDownload.eMktPicQryReply.SellAvgPrice, MarketPicture.AvgPrice(M.Offers))
        If M.NoOfTrades > 0 Then PutTime(P, frmDownload.eMktPicQryReply.LTDtTime, M.LastTime)
        For Level As Integer = 0 To 4
            Dim Row As Integer = frmDownload.eMktPicQryReply.BBODetStart + Level * frmDownload.eMktPicQryReply.BBODetRowLen
            If Level < M.BidLevels.Count Then
                Price(Row + frmDownload.eMktPicQryReply.BBOBuyPrice, M.BidLevels(Level).Key)
                PutNum(P, Row + frmDownload.eMktPicQryReply.BBOBuyQty, M.BidLevels(Level).Value)
            End If
            If Level < M.OfferLevels.Count Then
                Price(Row + frmDownload.eMktPicQryReply.BBOSellPrice, M.OfferLevels(Level).Key)
                PutNum(P, Row + frmDownload.eMktPicQryReply.BBOSellQty, M.OfferLevels(Level).Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The depth of the contract at cSendArrOffset (QueryMarketPicture): five 20-byte levels from
    ''' byte 188, one reply.
    ''' </summary>
    <Answers(1452, 1552)>
    Public Shared Sub DepthPicture(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim C As ExContract = Data.Contract(Utility.GetNumber(R.Msg, Init.cSendArrOffset, 4))
        If C Is Nothing Then
            R.Answer(9, "Invalid Contract")
            Exit Sub
        End If
        Dim M As New MarketPicture(Data, C)
        R.Answer(0, "Market Picture", Sub(P)
                                          PutNum(P, 72, C.Id)
                                          For Level As Integer = 0 To 4
                                              If Level < M.BidLevels.Count Then
                                                  PutNum(P, 188 + Level * 20, M.BidLevels(Level).Key)
                                                  PutNum(P, 192 + Level * 20, M.BidLevels(Level).Value)
                                              End If
                                              If Level < M.OfferLevels.Count Then
                                                  PutNum(P, 196 + Level * 20, M.OfferLevels(Level).Key)
                                                  PutNum(P, 200 + Level * 20, M.OfferLevels(Level).Value)
                                              End If
                                          Next
                                      End Sub)
    End Sub

    ''' <summary>
    ''' Series status (saveSSD): last and close price and the status of each contract.
    ''' </summary>
    <Answers(1466, 1566)>
    Public Shared Sub SeriesStatus(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Contracts(False), frmDownload.SSDFldReply.PacketRepCount, 20,
                     Sub(P, B, C)
                         Dim M As New MarketPicture(Data, C)
                         B += 72
                         PutNum(P, B + frmDownload.SSDFldReplyDet.SeriesId, C.Id)
                         PutNum(P, B + frmDownload.SSDFldReplyDet.LTP, M.LastPrice)
                         PutNum(P, B + frmDownload.SSDFldReplyDet.ClosePrice, C.ClosePrice)
                         PutNum(P, B + frmDownload.SSDFldReplyDet.PCP, C.ClosePrice)
                         PutText(P, B + frmDownload.SSDFldReplyDet.Status, "A", 1)
                     End Sub, frmDownload.SSDFldReply.NoofRec)
    End Sub

#End Region

#Region "Orders and trades"

    ''' <summary>
    ''' An order row of the GetSendArr_New order downloads (savePendOrd_New, saveRetOrd_New and
    ''' their DC forms): 232 contract, 236 quantity, 240 pending (or returned) quantity, 244 price,
    ''' 256 side, 257 order type, 258 order id, 283 duration, 286 days, 290 client, 315 client type,
    ''' 316 RR flag, 317 time, 325 return reason.
    ''' </summary>
    Private Shared Sub WriteOrder(ByVal P() As Byte, ByVal B As Integer, ByVal O As ExOrder, ByVal Delivery As Boolean)
        PutNum(P, B + 232, O.ContractId)
        PutNum(P, B + 236, O.OrgQty)
        PutNum(P, B + 240, O.PendQty)
        If Delivery Then PutNumLE(P, B + 244, O.Price) Else PutNum(P, B + 244, O.Price)
        PutText(P, B + 256, O.Side, 1)
        PutText(P, B + 257, O.OrderType, 1)
        PutText(P, B + 258, O.Id, 25)
        PutText(P, B + 283, O.Duration, 3)
        PutNum(P, B + 286, O.NoOfDays)
        PutText(P, B + 290, O.ClientCode, 25)
        PutText(P, B + 315, O.ClientType, 1)
        PutText(P, B + 316, "N", 1)
        PutTime(P, B + 317, O.Time)
        If O.Status = "R" Then PutNum(P, B + 325, O.ReasonId)
    End Sub

    <Answers(3001, 3501)>
    Public Shared Sub PendingOrders(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Orders(R, "P", False, False), 4, 117, Sub(P, B, O) WriteOrder(P, B, O, False))
    End Sub

    <Answers(5001, 5501)>
    Public Shared Sub PendingOrdersDC(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Orders(R, "P", True, False), 3, 121, Sub(P, B, O) WriteOrder(P, B, O, True))
    End Sub

    <Answers(3002, 3502)>
    Public Shared Sub ReturnedOrders(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Orders(R, "R", False, False), 4, 117, Sub(P, B, O) WriteOrder(P, B, O, False))
    End Sub

    <Answers(5002, 5502)>
    Public Shared Sub ReturnedOrdersDC(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Orders(R, "R", True, False), 3, 121, Sub(P, B, O) WriteOrder(P, B, O, True))
    End Sub

    ''' <summary>
    ''' A stop-loss row (savePendSLOrd, saveRetSLOrd): 232 contract, 236 quantity, 240 pending
    ''' quantity, 244 price, 248 trigger price, 260 side, 261 order type, 262 order id, 287
    ''' duration, 290 days, 294 client, 319 client type, 321 time, 329 return reason.
    ''' </summary>
    Private Shared Sub WriteStopLoss(ByVal P() As Byte, ByVal B As Integer, ByVal O As ExOrder)
        PutNum(P, B + 232, O.ContractId)
        PutNum(P, B + 236, O.OrgQty)
        PutNum(P, B + 240, O.PendQty)
        PutNum(P, B + 244, O.Price)
        PutNum(P, B + 248, O.Trigger)
        PutText(P, B + 260, O.Side, 1)
        PutText(P, B + 261, O.OrderType, 1)
        PutText(P, B + 262, O.Id, 25)
        PutText(P, B + 287, O.Duration, 3)
        PutNum(P, B + 290, O.NoOfDays)
        PutText(P, B + 294, O.ClientCode, 25)
        PutText(P, B + 319, O.ClientType, 1)
        PutTime(P, B + 321, O.Time)
        If O.Status = "R" Then PutNum(P, B + 329, O.ReasonId)
    End Sub

    <Answers(3009, 3509)>
    Public Shared Sub PendingStopLoss(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Orders(R, "P", False, True), 3, 121, Sub(P, B, O) WriteStopLoss(P, B, O))
    End Sub

    <Answers(3010, 3510)>
    Public Shared Sub ReturnedStopLoss(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Orders(R, "R", False, True), 3, 121, Sub(P, B, O) WriteStopLoss(P, B, O))
    End Sub

    ''' <summary>
    ''' A trade row (saveTrades_New, saveTradesDC_New): 232 contract, 236 trade id, 261 quantity,
    ''' 265 price, 269 remark, 273 order id, 298 order time, 306 trade time, 314 client, 339 own or
    ''' client, 340 side, 341 institutional flag, 342 old/new flag.
    ''' </summary>
    Private Shared Sub WriteTrade(ByVal P() As Byte, ByVal B As Integer, ByVal Side As KeyValuePair(Of ExTrade, String), ByVal Delivery As Boolean)
        Dim T As ExTrade = Side.Key
        PutNum(P, B + 232, T.ContractId)
        PutText(P, B + 236, T.Id, 25)
        PutNum(P, B + 261, T.Qty)
        If Delivery Then PutNumLE(P, B + 265, T.Price) Else PutNum(P, B + 265, T.Price)
        PutText(P, B + 273, OrderOf(Side), 25)
        PutTime(P, B + 298, T.Time)
        PutTime(P, B + 306, T.Time)
        Dim Ord As ExOrder = Data.Orders.Find(Function(O) O.Id = OrderOf(Side))
        PutText(P, B + 314, If(Ord Is Nothing, "OWN", Ord.ClientCode), 25)
        PutText(P, B + 339, If(Ord Is Nothing, "O", Ord.ClientType), 1)
        PutText(P, B + 340, Side.Value, 1)
        PutText(P, B + 341, "N", 1)
    End Sub

    <Answers(3006, 3506)>
    Public Shared Sub Trades(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(TradeSides(R, False), 4, 115, Sub(P, B, T) WriteTrade(P, B, T, False))
    End Sub

    <Answers(5006, 5506)>
    Public Shared Sub TradesDC(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(TradeSides(R, True), 3, 119, Sub(P, B, T) WriteTrade(P, B, T, True))
    End Sub

    ''' <summary>
    ''' The trader's pending and returned orders for institutional clients (savePendInstOrd,
    ''' saveRetInstOrd), in the GetSendArr layouts; the query set's own-length requests in its layouts.
    ''' </summary>
    <Answers(1414, 1514)>
    Public Shared Sub PendingInstOrders(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        If R.Kind = Request.Layout.OwnLength Then
            ' The query set's own-length request: its layout, six 63-byte records a packet.
            R.AnswerRows(InstOrders(R, "P"), frmQuerySet.PendInstOrdFldReply.PacketRepCount, frmQuerySet.PendInstOrdFldReplyDet.TotSize,
                         Sub(P, B, O)
                             B += frmQuerySet.PendInstOrdFldReply.TotSize
                             PutNum(P, B + frmQuerySet.PendInstOrdFldReplyDet.SeriesId, O.ContractId)
                             PutNum(P, B + frmQuerySet.PendInstOrdFldReplyDet.Quantity, O.PendQty)
                             PutNum(P, B + frmQuerySet.PendInstOrdFldReplyDet.Price, O.Price)
                             PutNum(P, B + frmQuerySet.PendInstOrdFldReplyDet.Protection, O.Trigger)
                             PutNum(P, B + frmQuerySet.PendInstOrdFldReplyDet.NoofDays, O.NoOfDays, 2)
                             PutText(P, B + frmQuerySet.PendInstOrdFldReplyDet.TransType, O.OrderType, 1)
                             PutText(P, B + frmQuerySet.PendInstOrdFldReplyDet.BuySellFlag, O.Side, 1)
                             PutText(P, B + frmQuerySet.PendInstOrdFldReplyDet.RRFlag, "N", 1)
                             PutText(P, B + frmQuerySet.PendInstOrdFldReplyDet.TransId, O.Id, 16)
                             PutText(P, B + frmQuerySet.PendInstOrdFldReplyDet.Duration, O.Duration, 4)
                             PutText(P, B + frmQuerySet.PendInstOrdFldReplyDet.InstClientCode, O.ClientCode, 12)
                             PutTime(P, B + frmQuerySet.PendInstOrdFldReplyDet.TimeStamp, O.Time)
                         End Sub)
            Exit Sub
        End If
        R.AnswerRows(InstOrders(R, "P"), 6, 68,
                     Sub(P, B, O)
                         B += 72
                         PutNum(P, B + 0, O.ContractId)
                         PutNum(P, B + 4, O.PendQty)
                         PutNum(P, B + 12, O.Price)
                         PutNum(P, B + 16, O.NoOfDays)
                         PutNum(P, B + 20, O.NoOfDays, 2)
                         PutText(P, B + 22, O.Side, 1)
                         PutText(P, B + 23, O.OrderType, 1)
                         PutText(P, B + 25, "N", 1)
                         PutText(P, B + 26, O.Id, 16)
                         PutText(P, B + 42, O.Duration, 4)
                         PutText(P, B + 46, O.ClientCode, 12)
                         PutTime(P, B + 58, O.Time)
                     End Sub)
    End Sub

    <Answers(1419, 1519)>
    Public Shared Sub ReturnedInstOrders(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        If R.Kind = Request.Layout.OwnLength Then
            ' The query set's own-length request: its layout, five 73-byte records a packet.
            R.AnswerRows(InstOrders(R, "R"), frmQuerySet.RetInstOrdFldReply.PacketRepCount, frmQuerySet.RetInstOrdFldReplyDet.TotSize,
                         Sub(P, B, O)
                             B += frmQuerySet.RetInstOrdFldReply.TotSize
                             PutNum(P, B + frmQuerySet.RetInstOrdFldReplyDet.SeriesId, O.ContractId)
                             PutNum(P, B + frmQuerySet.RetInstOrdFldReplyDet.Quantity, O.OrgQty)
                             PutNum(P, B + frmQuerySet.RetInstOrdFldReplyDet.Price, O.Price)
                             PutNum(P, B + frmQuerySet.RetInstOrdFldReplyDet.Protection, O.Trigger)
                             PutNum(P, B + frmQuerySet.RetInstOrdFldReplyDet.ReasonId, O.ReasonId)
                             PutNum(P, B + frmQuerySet.RetInstOrdFldReplyDet.NoofDays, O.NoOfDays, 2)
                             PutText(P, B + frmQuerySet.RetInstOrdFldReplyDet.TransactionId, O.Id, 16)
                             PutText(P, B + frmQuerySet.RetInstOrdFldReplyDet.Transtype, O.OrderType, 1)
                             PutText(P, B + frmQuerySet.RetInstOrdFldReplyDet.BuySellFlag, O.Side, 1)
                             PutText(P, B + frmQuerySet.RetInstOrdFldReplyDet.Duration, O.Duration, 4)
                             PutText(P, B + frmQuerySet.RetInstOrdFldReplyDet.InstClientCode, O.ClientCode, 12)
                             PutTime(P, B + frmQuerySet.RetInstOrdFldReplyDet.TimeStamp, O.Time)
                             PutText(P, B + frmQuerySet.RetInstOrdFldReplyDet.ClientType, O.ClientType, 1)
                         End Sub)
            Exit Sub
        End If
        R.AnswerRows(InstOrders(R, "R"), 6, 68,
                     Sub(P, B, O)
                         B += 72
                         PutNum(P, B + 0, O.ContractId)
                         PutNum(P, B + 4, O.OrgQty)
                         PutNum(P, B + 12, O.Price)
                         PutNum(P, B + 16, O.Trigger)
                         PutNum(P, B + 20, O.ReasonId)
                         PutNum(P, B + 24, O.NoOfDays, 2)
                         PutText(P, B + 26, O.Id, 16)
                         PutText(P, B + 42, O.OrderType, 1)
                         PutText(P, B + 43, O.Side, 1)
                         PutText(P, B + 45, O.Duration, 3)
                         PutText(P, B + 48, O.ClientCode, 12)
                         PutTime(P, B + 60, O.Time)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The order of the trader's side of a trade.
    ''' </summary>
    Private Shared Function OrderOf(ByVal Side As KeyValuePair(Of ExTrade, String)) As String
        Return If(Side.Value = "B", Side.Key.BuyOrder, Side.Key.SellOrder)
    End Function

    Private Shared Function InstOrders(ByVal R As Request, ByVal Status As String) As List(Of ExOrder)
        Return Data.Orders.FindAll(Function(O) O.Trader = Trader(R).Code And O.Status = Status And O.ClientType = "I")
    End Function

#End Region

End Class
