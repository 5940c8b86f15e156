' Stand-in exchange server: the queries of the market view windows, the market watch query
' (frmMarketWatchQuery), the margin view (frmMarginView) and the details of an exchange message
' (frmNewsHeadLines), each in the layout of the window's own enums.

Public Class MarketHandlers

    ''' <summary>
    ''' The touchline of the contracts the request names (frmMarketWatchQuery, frmDownload.MWQuery):
    ''' their count in 2 bytes at cSendArrOffset, the ids from cSendArrOffset + 4; one
    ''' frmMarketWatchQuery.FldReplyDet record each, prices and the price band in hundredths.
    ''' </summary>
    <Answers(1453, 1553)>
    Public Shared Sub MarketWatchQuery(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Rows As New List(Of ExContract)
        For i As Integer = 0 To Math.Min(Utility.GetNumber(R.Msg, Init.cSendArrOffset, 2), 6) - 1
            Dim C As ExContract = Data.Contract(Utility.GetNumber(R.Msg, Init.cSendArrOffset + 4 + i * 4, 4))
            If C IsNot Nothing Then Rows.Add(C)
        Next
        R.AnswerRows(Rows, 5, frmMarketWatchQuery.FldReplyDet.TotSize,
                     Sub(P, B, C)
                         Dim M As New MarketPicture(Data, C)
                         B += frmMarketWatchQuery.FldReply.TotSize
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.SeriesId, C.Id)
                         If M.BidLevels.Count > 0 Then
                             PutNum(P, B + frmMarketWatchQuery.FldReplyDet.BuyQty, M.BidLevels(0).Value)
                             PutNum(P, B + frmMarketWatchQuery.FldReplyDet.BuyPrice, M.BidLevels(0).Key)
                         End If
                         If M.OfferLevels.Count > 0 Then
                             PutNum(P, B + frmMarketWatchQuery.FldReplyDet.SellPrice, M.OfferLevels(0).Key)
                             PutNum(P, B + frmMarketWatchQuery.FldReplyDet.SellQty, M.OfferLevels(0).Value)
                         End If
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.LastTrdPrice, M.LastPrice)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.LastTrdQty, M.LastQty)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.OpenPrice, M.OpenPrice)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.HighPrice, M.HighPrice)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.LowPrice, M.LowPrice)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.ClosePrice, M.ClosePrice)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.NoOfTrades, M.NoOfTrades)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.VolTraded, M.TotVol)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.TotBuyQty, M.Bids.Sum(Function(O) O.PendQty))
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.TotSellQty, M.Offers.Sum(Function(O) O.PendQty))
                         If M.TotVol > 0 Then PutNum(P, B + frmMarketWatchQuery.FldReplyDet.AvgTrdPrice, M.TotValue \ M.TotVol)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.UnderlyingValue, Data.Assets.Find(Function(A) A.Id = C.Product.AssetId).SpotPrice)
                         PutNum(P, B + frmMarketWatchQuery.FldReplyDet.PriceBand, C.DPR * 100)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The margins of the futures contracts (frmMarginView): the price the margin is taken on (the
    ''' last trade, else the close) and the asset's margin percentage as the calculated initial
    ''' margin, in hundredths; 18 records a packet from byte 70, their count at 68.
    ''' </summary>
    <Answers(2401, 2501)>
    Public Shared Sub MarginView(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(Data.Contracts.FindAll(Function(C) Not C.Delivery And C.Type <> "S"), frmMarginView.FldReply.PacketRepCount, frmMarginView.FldReplyDet.TotSize,
                     Sub(P, B, C)
                         Dim M As New MarketPicture(Data, C)
                         B += frmMarginView.FldReply.TotSize
                         PutNum(P, B + frmMarginView.FldReplyDet.SeriesId, C.Id)
                         PutNum(P, B + frmMarginView.FldReplyDet.Price, If(M.NoOfTrades > 0, M.LastPrice, M.ClosePrice))
                         PutNum(P, B + frmMarginView.FldReplyDet.CalculatedIM, Data.Assets.Find(Function(A) A.Id = C.Product.AssetId).IMPerc * 100, 2)
                     End Sub, frmMarginView.FldReply.SeriesCount)
    End Sub

    ''' <summary>
    ''' The text of the exchange message whose id is at cSendArrOffset_New (frmNewsHeadLines): 400
    ''' bytes from 230 of a GetSendArr_New reply.
    ''' </summary>
    <Answers(3051, 3551)>
    Public Shared Sub NewsDetails(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim N As ExNews = Data.News.Find(Function(E) E.Id = Utility.GetNumber(R.Msg, Init.cSendArrOffset_New, 4))
        If N Is Nothing Then
            R.Answer(1, "No Data Found")
        Else
            R.Answer(0, "News Details", Sub(P) PutText(P, eBroadCastReply.TotalLen, N.Text, 400))
        End If
    End Sub

End Class
