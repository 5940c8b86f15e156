' Stand-in exchange server: the back office and admin windows. Trading limits of the clearing
' member's members and of their groups (frmTMLimit, frmGroupLimit) and the groups' product limits
' (frmAdminSettings); trader groups (frmTraderGroup); position transfers (frmPosXferEntry,
' frmSubPosXfer); error rectifications and institutional client transfers (frmErrTradeBook*,
' frmErrDailySubmit, frmNErr*, frmSubEREntry); the confirmation of institutional trades
' (frmInstTrades_Pending); client code modifications (frmCCM_New, frmCCMSubmitted); member
' turnover, collateral and option positions. What these windows submit is kept in a BackOffice,
' made afresh from the data file each time the data is loaded again.

''' <summary>
''' One side of a trade: its trader, and the order it filled with that order's client (the
''' trader's own when the server holds no order for it).
''' </summary>
Public Class TradeSide
    Public Trade As ExTrade
    Public Side, Trader, Client, ClientType As String
    Public Order As ExOrder

    ''' <summary>The trade's number, the digits of its id, as the GetSendArr layouts carry it.</summary>
    Public ReadOnly Property TradeNo As Integer
        Get
            Return CInt(Val(New String(Trade.Id.Where(AddressOf Char.IsDigit).ToArray)))
        End Get
    End Property
End Class

''' <summary>
''' An error rectification (1225): a trade side given to another client (kind A), or a position
''' moved from one client to another (kind E).
''' </summary>
Public Class ErrRect
    Public Id, Member, Trader, Kind, Side, BuyClient, SellClient, BuyType, SellType, BuyStatus, SellStatus As String
    Public ContractId, Qty, Price, TradeNo As Integer
    Public Time As Date
End Class

Public Class PosXfer
    Public Id, Member, Trader, Client, Side, Confirm As String
    Public ContractId, Qty, Price As Integer
End Class

Public Class ClientCodeModification
    Public TradeId, Side, OldClient, NewClient, Member, Trader, Status As String
    Public ContractId As Integer
    Public Time As Date
End Class

''' <summary>
''' The back office's state: limits from the data file's TradingLimit elements (rupees), and what
''' the windows submitted.
''' </summary>
Public Class BackOffice
    Public Data As ExchangeData
    Public ClearingLimits As New Dictionary(Of String, Double)
    Public MemberLimits As New Dictionary(Of String, Double)
    Public GroupLimits As New Dictionary(Of Integer, Double)
    Public ErrRects As New List(Of ErrRect)
    Public PosXfers As New List(Of PosXfer)
    Public Modifications As New List(Of ClientCodeModification)
    ''' <summary>P pending, C confirmed or R rejected, by trade id and side; pending when absent.</summary>
    Public InstStatus As New Dictionary(Of String, String)
    Public InstReason As New Dictionary(Of String, Integer)
    Public Serial As Integer

    Public Sub New(ByVal D As ExchangeData)
        Data = D
        For Each E In D.Xml.Elements("TradingLimit")
            If E.@ClearingMember IsNot Nothing Then ClearingLimits(E.@ClearingMember) = CDbl(E.@Limit)
            If E.@Member IsNot Nothing Then MemberLimits(E.@Member) = CDbl(E.@Limit)
            If E.@Group IsNot Nothing Then GroupLimits(CInt(E.@Group)) = CDbl(E.@Limit)
        Next
    End Sub

    Public Function NextId(ByVal Prefix As String) As String
        Serial += 1
        Return Prefix & Format(Serial, "000000")
    End Function
End Class

Public Class BackOfficeHandlers

    Private Shared State As BackOffice

    ''' <summary>The back office of the data now loaded.</summary>
    Public Shared Function BO() As BackOffice
        If State Is Nothing OrElse State.Data IsNot Data Then State = New BackOffice(Data)
        Return State
    End Function

#Region "Trade sides, clients and values"

    Private Shared Function Side(ByVal T As ExTrade, ByVal BS As String) As TradeSide
        Dim S As New TradeSide With {.Trade = T, .Side = BS, .Trader = If(BS = "B", T.Buyer, T.Seller), .Client = "OWN", .ClientType = "O"}
        Dim OrderId As String = If(BS = "B", T.BuyOrder, T.SellOrder)
        S.Order = Data.Orders.Find(Function(O) OrderId IsNot Nothing AndAlso O.Id = OrderId)
        If S.Order IsNot Nothing Then
            S.Client = S.Order.ClientCode
            S.ClientType = S.Order.ClientType
        End If
        Return S
    End Function

    ''' <summary>Both sides of every trade of the day.</summary>
    Private Shared Function Sides() As List(Of TradeSide)
        Return Data.Trades.SelectMany(Function(T) {Side(T, "B"), Side(T, "S")}).ToList
    End Function

    ''' <summary>The sides traded by the traders of a member.</summary>
    Private Shared Function MemberSides(ByVal Member As String) As List(Of TradeSide)
        Return Sides().FindAll(Function(S) Data.Trader(S.Trader) IsNot Nothing AndAlso Data.Trader(S.Trader).Member = Member)
    End Function

    ''' <summary>Rupees: the quantity at the price (in hundredths) times the contract's multiplier.</summary>
    Private Shared Function Value(ByVal ContractId As Integer, ByVal Qty As Integer, ByVal Price As Integer) As Double
        Return CDbl(Qty) * Price / 100 * Data.Contract(ContractId).Product.Multiplier
    End Function

    ''' <summary>What traders have used of a limit: the value of their trades and of their pending orders.</summary>
    Private Shared Function Used(ByVal Traders As IEnumerable(Of String)) As Double
        Return Sides().Where(Function(S) Traders.Contains(S.Trader)).Sum(Function(S) Value(S.Trade.ContractId, S.Trade.Qty, S.Trade.Price)) +
            Data.Orders.Where(Function(O) O.Status = "P" And Traders.Contains(O.Trader)).Sum(Function(O) Value(O.ContractId, O.PendQty, O.Price))
    End Function

    Private Shared Function TradersOf(ByVal Member As String, Optional ByVal GroupId As Integer = -1) As List(Of String)
        Return Data.Traders.Where(Function(T) T.Member = Member And (GroupId = -1 Or T.GroupId = GroupId)).Select(Function(T) T.Code).ToList
    End Function

    ''' <summary>The groups a member's traders administer.</summary>
    Private Shared Function GroupsOf(ByVal Member As String) As List(Of ExGroup)
        Return Data.Groups.FindAll(Function(G) Data.Trader(G.Admin) IsNot Nothing AndAlso Data.Trader(G.Admin).Member = Member)
    End Function

    ''' <summary>
    ''' An amount as two 4-byte numbers, high and low part of Scale times it split at 10^7, as the
    ''' limit, collateral and fee readers put it back together.
    ''' </summary>
    Private Shared Sub PutSplit(ByVal P() As Byte, ByVal HighAt As Integer, ByVal LowAt As Integer, ByVal Amount As Double, ByVal Scale As Integer)
        Dim Units As Long = CLng(Math.Round(Amount * Scale))
        PutNum(P, HighAt, Units \ 10000000)
        PutNum(P, LowAt, Units Mod 10000000)
    End Sub

    Private Shared Function GetSplit(ByVal Msg() As Byte, ByVal HighAt As Integer, ByVal LowAt As Integer, ByVal Scale As Integer) As Double
        Return (CDbl(Utility.GetNumber(Msg, HighAt, 4)) * 10000000 + Utility.GetNumber(Msg, LowAt, 4)) / Scale
    End Function

    Private Shared Function Num(ByVal R As Request, ByVal Offset As Integer) As Integer
        Return Utility.GetNumber(R.Msg, Offset, 4)
    End Function

    Private Shared Function Letter(ByVal R As Request, ByVal Offset As Integer) As String
        Return GetText(R.Msg, Offset, 1)
    End Function

    ''' <summary>Refuses a query with the code and text, and ends its reply.</summary>
    Private Shared Sub Refuse(ByVal R As Request, ByVal Code As Integer, ByVal Text As String)
        R.Answer(Code, Text)
        R.EndReply()
    End Sub

#End Region

#Region "Trading limits and admin settings"

    <Answers(1212, 1312)>
    Public Shared Sub GroupLimits(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Member As String = R.Client.Trader.Member
        Dim MemberLimit As Double = 0
        BO().MemberLimits.TryGetValue(Member, MemberLimit)
        Dim MemberUsed As Double = Used(TradersOf(Member))
        R.AnswerRows(GroupsOf(Member), frmGroupLimit.FldReply.PacketRepCount, frmGroupLimit.FldReplyDet.TotSize,
                     Sub(P, Slot, G)
                         PutSplit(P, frmGroupLimit.FldReply.MemberTradingLimithigh, frmGroupLimit.FldReply.MemberTradingLimitLow, MemberLimit, 10)
                         PutSplit(P, frmGroupLimit.FldReply.MemTradeLimitUsedhigh, frmGroupLimit.FldReply.MemTradeLimitUsedLow, MemberUsed, 10)
                         Dim At As Integer = frmGroupLimit.FldReply.TotSize + Slot
                         Dim Limit As Double = 0
                         BO().GroupLimits.TryGetValue(G.Id, Limit)
                         PutSplit(P, At + frmGroupLimit.FldReplyDet.GroupTradeLimitHigh, At + frmGroupLimit.FldReplyDet.GroupTradeLimitLow, Limit, 10)
                         PutSplit(P, At + frmGroupLimit.FldReplyDet.GrpLimitUsedHigh, At + frmGroupLimit.FldReplyDet.GrpLimitUsedLow, Used(TradersOf(Member, G.Id)), 10)
                         PutNum(P, At + frmGroupLimit.FldReplyDet.GroupId, G.Id)
                     End Sub, frmGroupLimit.FldReply.NoofGroup + 2)
    End Sub

    ''' <summary>
    ''' A group administrator sets a group's limit (cSendArrOffset +0 low, +4 high part in tenths,
    ''' +8 group), within the member's own limit.
    ''' </summary>
    <Answers(1213, 1313)>
    Public Shared Sub SetGroupLimit(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Limit As Double = GetSplit(R.Msg, Init.cSendArrOffset + 4, Init.cSendArrOffset, 10)
        Dim GroupId As Integer = Num(R, Init.cSendArrOffset + 8)
        Dim MemberLimit As Double = 0
        BO().MemberLimits.TryGetValue(R.Client.Trader.Member, MemberLimit)
        If R.Client.Trader.GroupAdmin <> "Y" Then
            R.Answer(16, "Only a group administrator may do this")
        ElseIf Not GroupsOf(R.Client.Trader.Member).Exists(Function(G) G.Id = GroupId) Then
            R.Answer(17, "Invalid Group")
        ElseIf Limit < 0 Or Limit > MemberLimit Then
            R.Answer(11, "Group limit exceeds the member's limit")
        Else
            BO().GroupLimits(GroupId) = Limit
            R.Answer(0, "Group Limit Modified Successfully")
        End If
    End Sub

    ''' <summary>A clearing member's limit and what it gave each of its members.</summary>
    <Answers(1210, 1310)>
    Public Shared Sub MemberLimits(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Cm As String = R.Client.Trader.Member
        If Cm <> R.Client.Trader.ClearingMember Then
            Refuse(R, 20, "Only a clearing member may do this")
            Exit Sub
        End If
        Dim Members = Data.Traders.Where(Function(T) T.ClearingMember = Cm).Select(Function(T) T.Member).Distinct.ToList
        Dim CmLimit As Double = 0
        BO().ClearingLimits.TryGetValue(Cm, CmLimit)
        Dim CmUsed As Double = Members.Sum(Function(M) Used(TradersOf(M)))
        ' Records lie one byte more than frmTMLimit.FldReplyDet.TotSize apart, as FillGridData steps.
        R.AnswerRows(Members, frmTMLimit.FldReply.PacketRepCount, frmTMLimit.FldReplyDet.TotSize + 1,
                     Sub(P, Slot, M)
                         PutSplit(P, frmTMLimit.FldReply.MemberTradingLimithigh, frmTMLimit.FldReply.MemberTradingLimitLow, CmLimit, 10)
                         PutSplit(P, frmTMLimit.FldReply.MemTradeLimitUsedhigh, frmTMLimit.FldReply.MemTradeLimitUsedLow, CmUsed, 10)
                         Dim At As Integer = frmTMLimit.FldReply.TotSize + Slot
                         Dim Limit As Double = 0
                         BO().MemberLimits.TryGetValue(M, Limit)
                         PutSplit(P, At + frmTMLimit.FldReplyDet.TMLimitHigh, At + frmTMLimit.FldReplyDet.TMLimitLow, Limit, 10)
                         PutSplit(P, At + frmTMLimit.FldReplyDet.TMUsedHigh, At + frmTMLimit.FldReplyDet.TMUsedLow, Used(TradersOf(M)), 10)
                         PutText(P, At + frmTMLimit.FldReplyDet.TMCode, M, 7)
                     End Sub, frmTMLimit.FldReply.NoofGroup + 2)
    End Sub

    ''' <summary>
    ''' A clearing member sets one of its members' limit (cSendArrOffset +0 low, +4 high part in
    ''' tenths, +8 member), within its own limit.
    ''' </summary>
    <Answers(1211, 1311)>
    Public Shared Sub SetMemberLimit(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Cm As String = R.Client.Trader.Member
        Dim Limit As Double = GetSplit(R.Msg, Init.cSendArrOffset + 4, Init.cSendArrOffset, 10)
        Dim Member As String = GetText(R.Msg, Init.cSendArrOffset + 8, 7)
        Dim CmLimit As Double = 0
        BO().ClearingLimits.TryGetValue(Cm, CmLimit)
        If Cm <> R.Client.Trader.ClearingMember Then
            R.Answer(20, "Only a clearing member may do this")
        ElseIf Not Data.Traders.Exists(Function(T) T.Member = Member And T.ClearingMember = Cm) Then
            R.Answer(2, "Invalid Member Code")
        ElseIf Limit < 0 Or Limit > CmLimit Then
            R.Answer(11, "Member limit exceeds the clearing limit")
        Else
            BO().MemberLimits(Member) = Limit
            R.Answer(0, "Member Limit Modified Successfully",
                     Sub(P) PutSplit(P, frmTMLimit.SetFldReplyDet.TradingLimithigh, frmTMLimit.SetFldReplyDet.TradingLimitLow, Limit, 10))
        End If
    End Sub

    ''' <summary>A group's buy and sell limits by product (cSendArrOffset +0 group); ALL and no limit go as -1.</summary>
    <Answers(1478, 1578)>
    Public Shared Sub AdminSettings(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim GroupId As Integer = Num(R, Init.cSendArrOffset)
        If Not GroupsOf(R.Client.Trader.Member).Exists(Function(G) G.Id = GroupId) Then
            Refuse(R, 17, "Invalid Group")
            Exit Sub
        End If
        R.AnswerRows(Data.Limits.FindAll(Function(L) L.GroupId = GroupId), frmAdminSettings.FldReply.PacketRepCount, frmAdminSettings.FldReplyDet.TotSize,
                     Sub(P, Slot, L)
                         PutNum(P, frmAdminSettings.FldReply.GroupId, GroupId)
                         Dim At As Integer = frmAdminSettings.FldReply.TotSize + Slot
                         PutNum(P, At + frmAdminSettings.FldReplyDet.ProductId, L.ProductId)
                         PutNum(P, At + frmAdminSettings.FldReplyDet.GroupId, L.GroupId)
                         PutNum(P, At + frmAdminSettings.FldReplyDet.BuyQty, L.BuyQty)
                         PutNum(P, At + frmAdminSettings.FldReplyDet.SellQty, L.SellQty)
                     End Sub, frmAdminSettings.FldReply.RowCount)
    End Sub

    ''' <summary>
    ''' A group administrator adds (A), updates (U) or deletes (D) a product's limits: cSendArrOffset
    ''' +0 group, +4 product, +8 buy, +12 sell quantity, +16 the flag.
    ''' </summary>
    <Answers(1479, 1579)>
    Public Shared Sub SetAdminSettings(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim GroupId As Integer = Num(R, Init.cSendArrOffset)
        Dim ProductId As Integer = Num(R, Init.cSendArrOffset + 4)
        Dim L As ExLimit = Data.Limits.Find(Function(X) X.GroupId = GroupId And X.ProductId = ProductId)
        Dim Flag As String = Letter(R, Init.cSendArrOffset + 16)
        If R.Client.Trader.GroupAdmin <> "Y" Then
            R.Answer(16, "Only a group administrator may do this")
        ElseIf Not GroupsOf(R.Client.Trader.Member).Exists(Function(G) G.Id = GroupId) Then
            R.Answer(17, "Invalid Group")
        ElseIf ProductId <> -1 And Not Data.Products.Exists(Function(P) P.Id = ProductId) Then
            R.Answer(18, "Invalid Product")
        ElseIf Flag = "A" And L IsNot Nothing Then
            R.Answer(12, "Limits of this product are already set")
        ElseIf (Flag = "U" Or Flag = "D") And L Is Nothing Then
            R.Answer(13, "No limits are set for this product")
        ElseIf Flag = "D" Then
            Data.Limits.Remove(L)
            R.Answer(0, "Admin Setting Deleted Successfully")
        ElseIf Flag = "A" Or Flag = "U" Then
            If L Is Nothing Then
                L = New ExLimit With {.GroupId = GroupId, .ProductId = ProductId}
                Data.Limits.Add(L)
            End If
            L.BuyQty = Num(R, Init.cSendArrOffset + 8)
            L.SellQty = Num(R, Init.cSendArrOffset + 12)
            R.Answer(0, If(Flag = "A", "Admin Setting Added Successfully", "Admin Setting Modified Successfully"))
        Else
            R.Answer(19, "Invalid Request")
        End If
    End Sub

    ''' <summary>
    ''' The trading member moves its traders between its groups (own-length request: 12 the count,
    ''' records of 12 bytes from 20: group, admin flag, trader code).
    ''' </summary>
    <Answers(1215, 1315)>
    Public Shared Sub SetTraderGroup(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Member As String = R.Client.Trader.Member
        If R.Client.Trader.Code <> Member Then
            R.Answer(21, "Only the trading member may do this")
            Exit Sub
        End If
        For i As Integer = 0 To Num(R, frmTraderGroup.SetGroupRqst.NoGrps) - 1
            Dim At As Integer = frmTraderGroup.SetGroupRqst.TotSize + 4 + i * frmTraderGroup.SetGroupRqstDet.TotSize
            Dim T As ExTrader = Data.Trader(GetText(R.Msg, At + frmTraderGroup.SetGroupRqstDet.TraderCode, 7))
            Dim G As ExGroup = GroupsOf(Member).Find(Function(X) X.Id = Num(R, At + frmTraderGroup.SetGroupRqstDet.GroupId))
            If T Is Nothing OrElse T.Member <> Member Then
                R.Answer(2, "Invalid Trader Code")
                Exit Sub
            ElseIf G Is Nothing Then
                R.Answer(17, "Invalid Group")
                Exit Sub
            End If
            T.GroupId = G.Id
            T.GroupAdmin = Letter(R, At + frmTraderGroup.SetGroupRqstDet.AdminFlag)
            If T.GroupAdmin = "Y" Then G.Admin = T.Code
        Next
        R.Answer(0, "Trader Group Modified Successfully")
    End Sub

#End Region

#Region "Position transfers"

    ''' <summary>
    ''' A position transfer (frmPosXferEntry): cSendArrOffset +0 contract, +4 quantity, +8 price,
    ''' +12 client (12), +24 B or S.
    ''' </summary>
    <Answers(1216, 1316)>
    Public Shared Sub PositionTransfer(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim X As New PosXfer With {.Member = R.Client.Trader.Member, .Trader = R.Client.Trader.Code, .Confirm = "N",
            .ContractId = Num(R, Init.cSendArrOffset), .Qty = Num(R, Init.cSendArrOffset + 4), .Price = Num(R, Init.cSendArrOffset + 8),
            .Client = GetText(R.Msg, Init.cSendArrOffset + 12, 12), .Side = Letter(R, Init.cSendArrOffset + 24)}
        If Data.Contract(X.ContractId) Is Nothing Then
            R.Answer(9, "Invalid Contract")
        ElseIf X.Qty <= 0 Then
            R.Answer(22, "Invalid Quantity")
        ElseIf X.Price <= 0 Then
            R.Answer(23, "Invalid Price")
        ElseIf X.Client = "" Then
            R.Answer(24, "Client Code cannot be empty")
        ElseIf X.Side <> "B" And X.Side <> "S" Then
            R.Answer(25, "Invalid Buy/Sell")
        Else
            X.Id = BO().NextId("PT")
            BO().PosXfers.Add(X)
            R.Answer(0, "Position Transfer " & X.Id & " Accepted")
        End If
    End Sub

    ''' <summary>The member's position transfers, in 32-byte records nine to a packet (frmSubPosXfer).</summary>
    <Answers(1416, 1516)>
    Public Shared Sub SubmittedPositionTransfers(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(BO().PosXfers.FindAll(Function(X) X.Member = R.Client.Trader.Member), frmSubPosXfer.FldReply.PacketRepCount, frmSubPosXfer.FldReplyDet.TotSize,
                     Sub(P, Slot, X)
                         Dim At As Integer = frmSubPosXfer.FldReply.TotSize + Slot
                         PutNum(P, At + frmSubPosXfer.FldReplyDet.SeriesId, X.ContractId)
                         PutNum(P, At + frmSubPosXfer.FldReplyDet.Quantity, X.Qty)
                         PutNum(P, At + frmSubPosXfer.FldReplyDet.Price, X.Price)
                         PutText(P, At + frmSubPosXfer.FldReplyDet.RequestId, X.Id, frmSubPosXfer.FldReplyDet.ClientCode - frmSubPosXfer.FldReplyDet.RequestId)
                         PutText(P, At + frmSubPosXfer.FldReplyDet.ClientCode, X.Client, frmSubPosXfer.FldReplyDet.ConfirmFlag - frmSubPosXfer.FldReplyDet.ClientCode)
                         PutText(P, At + frmSubPosXfer.FldReplyDet.ConfirmFlag, X.Confirm, 1)
                         PutText(P, At + frmSubPosXfer.FldReplyDet.BuySell, X.Side, 1)
                     End Sub)
    End Sub

#End Region

#Region "Error rectification"

    ''' <summary>
    ''' An error rectification, cSendArrOffset +0 contract, +4 quantity, +8 price, +12 buy and +24
    ''' sell client (12 each), +36 and +37 their types, +38 and +39 their statuses, +40 the side,
    ''' +41 the trade number, +45 the kind: A gives the trade's side the client in that side's slot
    ''' (the other slot holds the side's client now); E moves a position between the two clients.
    ''' </summary>
    <Answers(1225, 1325)>
    Public Shared Sub AddErrorRectification(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim O As Integer = Init.cSendArrOffset
        Dim E As New ErrRect With {.Member = R.Client.Trader.Member, .Trader = R.Client.Trader.Code, .Time = Date.Now,
            .ContractId = Num(R, O), .Qty = Num(R, O + 4), .Price = Num(R, O + 8),
            .BuyClient = GetText(R.Msg, O + 12, 12), .SellClient = GetText(R.Msg, O + 24, 12),
            .BuyType = Letter(R, O + 36), .SellType = Letter(R, O + 37), .BuyStatus = Letter(R, O + 38), .SellStatus = Letter(R, O + 39),
            .Side = Letter(R, O + 40), .TradeNo = Num(R, O + 41), .Kind = Letter(R, O + 45)}
        Dim S As TradeSide = MemberSides(E.Member).Find(Function(X) X.TradeNo = E.TradeNo And X.Side = E.Side And X.Trade.ContractId = E.ContractId)
        If Data.Contract(E.ContractId) Is Nothing Then
            R.Answer(9, "Invalid Contract")
        ElseIf E.Qty <= 0 Then
            R.Answer(22, "Invalid Quantity")
        ElseIf E.Price <= 0 Then
            R.Answer(23, "Invalid Price")
        ElseIf E.BuyClient = "" Or E.SellClient = "" Then
            R.Answer(24, "Client Code cannot be empty")
        ElseIf E.BuyClient = E.SellClient Then
            R.Answer(26, "Buy & Sell Client Codes cannot be same")
        ElseIf E.Kind = "A" AndAlso S Is Nothing Then
            R.Answer(27, "Trade not found")
        ElseIf E.Kind = "A" AndAlso If(E.Side = "B", E.SellClient, E.BuyClient) <> S.Client Then
            R.Answer(28, "Client Code does not match the trade")
        ElseIf E.Kind = "A" AndAlso BO().ErrRects.Exists(Function(X) X.Kind = "A" And X.TradeNo = E.TradeNo And X.Side = E.Side) Then
            R.Answer(14, "Already submitted for this trade")
        ElseIf E.Kind <> "A" And E.Kind <> "E" Then
            R.Answer(19, "Invalid Request")
        Else
            E.Id = BO().NextId("ER")
            BO().ErrRects.Add(E)
            R.Answer(0, "Error Rectification " & E.Id & " Accepted")
        End If
    End Sub

    ''' <summary>The member's error rectifications, in 68-byte records six to a packet (frmSubEREntry, saveErrRect).</summary>
    <Answers(1420, 1520)>
    Public Shared Sub ErrorRectifications(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(BO().ErrRects.FindAll(Function(E) E.Member = R.Client.Trader.Member), frmSubEREntry.FldReply.PacketRepCount, frmSubEREntry.FldReplyDet.TotSize,
                     Sub(P, Slot, E)
                         Dim At As Integer = frmSubEREntry.FldReply.TotSize + Slot
                         PutNum(P, At + frmSubEREntry.FldReplyDet.Series, E.ContractId)
                         PutNum(P, At + frmSubEREntry.FldReplyDet.Quantity, E.Qty)
                         PutNum(P, At + frmSubEREntry.FldReplyDet.Price, E.Price)
                         PutText(P, At + frmSubEREntry.FldReplyDet.TradeId, E.Id, 16)
                         PutText(P, At + frmSubEREntry.FldReplyDet.BuyClientCode, E.BuyClient, 12)
                         PutText(P, At + frmSubEREntry.FldReplyDet.SellClientCode, E.SellClient, 12)
                         PutTime(P, At + frmSubEREntry.FldReplyDet.TimeStamp, E.Time)
                         PutText(P, At + frmSubEREntry.FldReplyDet.BuyClienttype, E.BuyType, 1)
                         PutText(P, At + frmSubEREntry.FldReplyDet.SelClienttype, E.SellType, 1)
                         PutText(P, At + frmSubEREntry.FldReplyDet.BuyStatus, E.BuyStatus, 1)
                         PutText(P, At + frmSubEREntry.FldReplyDet.SelStatus, E.SellStatus, 1)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The member's positions by client and contract (frmNErrClientwisePosition*): group (-1 all),
    ''' client type and client (ALL for every one) at cSendArrOffset +0, +4 and +12, or at 12, 16 and
    ''' 17 of the own-length form the institutional query takes. The answer is in the old layout,
    ''' which the window reads for all three queries: 28-byte records fifteen to a packet, +0
    ''' contract, +4 sold, +8 bought, +12 group, +16 client.
    ''' </summary>
    <Answers(1461, 1561)>
    Public Shared Sub ClientwisePositions(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Own As Boolean = (R.Kind = Request.Layout.OwnLength)
        Dim O As Integer = If(Own, 12, Init.cSendArrOffset)
        Dim GroupId As Integer = Num(R, O)
        Dim Type As String = Letter(R, O + 4)
        Dim Client As String = GetText(R.Msg, O + If(Own, 5, 12), 12)
        Dim Member As String = R.Client.Trader.Member
        R.Kind = Request.Layout.Old
        Dim Rows = MemberSides(Member).Where(Function(S) S.ClientType = Type And (Client = "ALL" Or S.Client.ToUpper = Client.ToUpper) And
                                                 (GroupId = -1 Or Data.Trader(S.Trader).GroupId = GroupId)).
            GroupBy(Function(S) New With {Key S.Client, Key S.Trade.ContractId, Key Data.Trader(S.Trader).GroupId}).ToList
        R.AnswerRows(Rows, 15, 28,
                     Sub(P, Slot, G)
                         Dim At As Integer = 72 + Slot
                         PutNum(P, At + 0, G.Key.ContractId)
                         PutNum(P, At + 4, G.Where(Function(S) S.Side = "S").Sum(Function(S) S.Trade.Qty))
                         PutNum(P, At + 8, G.Where(Function(S) S.Side = "B").Sum(Function(S) S.Trade.Qty))
                         PutNum(P, At + 12, G.Key.GroupId)
                         PutText(P, At + 16, G.Key.Client, 12)
                     End Sub)
    End Sub

#End Region

#Region "Institutional trades"

    Private Shared Function InstStatus(ByVal S As TradeSide) As String
        Dim Status As String = Nothing
        Return If(BO().InstStatus.TryGetValue(S.Trade.Id & S.Side, Status), Status, "P")
    End Function

    ''' <summary>
    ''' The member's trades for institutional clients with their confirmation, in 84-byte records five
    ''' to a packet (frmInstTrades_Pending and the download's saveInstTradesCM); all are normal (N)
    ''' trades of the market.
    ''' </summary>
    <Answers(1415, 1515)>
    Public Shared Sub InstTrades(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(MemberSides(R.Client.Trader.Member).FindAll(Function(S) S.ClientType = "I"), frmInstTrades_Pending.FldReply.PacketRepCount, frmInstTrades_Pending.FldReplyDet.TotSize,
                     Sub(P, Slot, S)
                         Dim At As Integer = frmInstTrades_Pending.FldReply.TotSize + Slot
                         Dim T As ExTrader = Data.Trader(S.Trader)
                         Dim Reason As Integer = 0
                         BO().InstReason.TryGetValue(S.Trade.Id & S.Side, Reason)
                         PutNum(P, At + frmInstTrades_Pending.FldReplyDet.SeriresId, S.Trade.ContractId)
                         PutNum(P, At + frmInstTrades_Pending.FldReplyDet.TradeId, S.TradeNo)
                         PutNum(P, At + frmInstTrades_Pending.FldReplyDet.Quantity, S.Trade.Qty)
                         PutNum(P, At + frmInstTrades_Pending.FldReplyDet.Price, S.Trade.Price)
                         PutNum(P, At + frmInstTrades_Pending.FldReplyDet.GroupId, T.GroupId)
                         PutNum(P, At + frmInstTrades_Pending.FldReplyDet.RejReason, Reason)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.TradeStatus, InstStatus(S), 1)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.BuySellFlag, S.Side, 1)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.TransactType, "N", 1)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.TransactionId, If(S.Order Is Nothing, "", S.Order.Id), 16)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.ClrMemberCode, T.ClearingMember, 7)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.MemberCode, T.Member, 7)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.TraderCode, T.Code, 7)
                         PutTime(P, At + frmInstTrades_Pending.FldReplyDet.OrderTimeStamp, S.Trade.Time)
                         PutText(P, At + frmInstTrades_Pending.FldReplyDet.ClientCode, S.Client, 12)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Confirms (1250) or rejects (1251, with its reason at cSendArrOffset +44) the pending side of
    ''' an institutional trade: +0 contract, +4 trade number, +40 the side.
    ''' </summary>
    <Answers(1250, 1350)>
    <Answers(1251, 1351)>
    Public Shared Sub ConfirmInstTrade(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim O As Integer = Init.cSendArrOffset
        Dim S As TradeSide = MemberSides(R.Client.Trader.Member).Find(Function(X) X.ClientType = "I" And X.Trade.ContractId = Num(R, O) And
                                                                          X.TradeNo = Num(R, O + 4) And X.Side = Letter(R, O + 40))
        Dim Reject As Boolean = (R.Id = 1251)
        If S Is Nothing Then
            R.Answer(27, "Trade not found")
        ElseIf InstStatus(S) <> "P" Then
            R.Answer(15, "Trade is not pending")
        ElseIf Reject AndAlso Num(R, O + 44) < 1 Then
            R.Answer(29, "Select the reason for the rejection")
        Else
            BO().InstStatus(S.Trade.Id & S.Side) = If(Reject, "R", "C")
            If Reject Then BO().InstReason(S.Trade.Id & S.Side) = Num(R, O + 44)
            R.Answer(0, If(Reject, "Trade Rejected", "Trade Approved"))
        End If
    End Sub

#End Region

#Region "Client code modification"

    ''' <summary>
    ''' A client code modification of one of the trader's trade sides (GetSendArr_New): 70 contract,
    ''' 74 trade id, 99 side, 100 the side's client, 125 the new client.
    ''' </summary>
    <Answers(2025, 2525)>
    Public Shared Sub ModifyClientCode(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim M As New ClientCodeModification With {.Member = R.Client.Trader.Member, .Trader = R.Client.Trader.Code, .Time = Date.Now, .Status = "P",
            .ContractId = Num(R, 70), .TradeId = GetText(R.Msg, 74, 25), .Side = Letter(R, 99),
            .OldClient = GetText(R.Msg, 100, 25), .NewClient = GetText(R.Msg, 125, 25)}
        Dim S As TradeSide = Sides().Find(Function(X) X.Trade.Id = M.TradeId And X.Side = M.Side And X.Trader = M.Trader And X.Trade.ContractId = M.ContractId)
        If S Is Nothing Then
            R.Answer(27, "Trade not found")
        ElseIf M.NewClient = "" Then
            R.Answer(24, "Client Code cannot be empty")
        ElseIf M.NewClient = M.OldClient Then
            R.Answer(26, "New Client Code must differ from the Client Code")
        ElseIf M.OldClient <> S.Client Then
            R.Answer(28, "Client Code does not match the trade")
        ElseIf BO().Modifications.Exists(Function(X) X.TradeId = M.TradeId And X.Side = M.Side) Then
            R.Answer(14, "Already submitted for this trade")
        Else
            BO().Modifications.Add(M)
            R.Answer(0, "Client Code Modification Accepted")
        End If
    End Sub

    ''' <summary>The trader's client code modifications, 89-byte records five to a packet (frmCCMSubmitted).</summary>
    <Answers(3025, 3525)>
    Public Shared Sub ClientCodeModifications(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        R.AnswerRows(BO().Modifications.FindAll(Function(M) M.Trader = R.Client.Trader.Code), frmCCMSubmitted.eCCMReplyDet.PacketRepCount, frmCCMSubmitted.eCCMReplyDet.TotalLen,
                     Sub(P, Slot, M)
                         PutNum(P, Slot + frmCCMSubmitted.eCCMReplyDet.ContractId, M.ContractId)
                         PutText(P, Slot + frmCCMSubmitted.eCCMReplyDet.TradeId, M.TradeId, frmCCMSubmitted.eCCMReplyDet.TradeId_Len)
                         PutText(P, Slot + frmCCMSubmitted.eCCMReplyDet.BSFlag, M.Side, 1)
                         PutText(P, Slot + frmCCMSubmitted.eCCMReplyDet.OldClientCode, M.OldClient, frmCCMSubmitted.eCCMReplyDet.ClientCode_Len)
                         PutText(P, Slot + frmCCMSubmitted.eCCMReplyDet.NewClientCode, M.NewClient, frmCCMSubmitted.eCCMReplyDet.ClientCode_Len)
                         PutTime(P, Slot + frmCCMSubmitted.eCCMReplyDet.TimeStamp, M.Time)
                         PutText(P, Slot + frmCCMSubmitted.eCCMReplyDet.Status, M.Status, 1)
                     End Sub)
    End Sub

#End Region

#Region "Turnover, collateral and options"

    ''' <summary>
    ''' The member's turnover by client and contract: quantities (confirmed and not, for
    ''' institutional clients) and the fees of the data's Fees element (rupees a crore traded) in
    ''' hundredths split at 10^7; then a row of type R with the member's totals. 52-byte records,
    ''' eight to a packet.
    ''' </summary>
    <Answers(1472, 1572)>
    Public Shared Sub MemberTurnover(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Member As String = R.Client.Trader.Member
        Dim Fees As XElement = Data.Xml.Element("Fees")
        Dim Rows = MemberSides(Member).GroupBy(Function(S) New With {Key S.Client, Key S.ClientType, Key S.Trade.ContractId, Key Data.Trader(S.Trader).GroupId}).
            Select(Function(G) New With {G.Key.Client, G.Key.ClientType, G.Key.ContractId, G.Key.GroupId,
                .Conf = G.Where(Function(S) InstStatus(S) = "C").Sum(Function(S) S.Trade.Qty),
                .Qty = G.Sum(Function(S) S.Trade.Qty),
                .Closed = Math.Min(G.Where(Function(S) S.Side = "B").Sum(Function(S) S.Trade.Qty), G.Where(Function(S) S.Side = "S").Sum(Function(S) S.Trade.Qty)),
                .Turnover = G.Sum(Function(S) Value(S.Trade.ContractId, S.Trade.Qty, S.Trade.Price))}).ToList
        If Rows.Count > 0 Then
            Rows.Add(New With {.Client = Member, .ClientType = "R", .ContractId = 0, .GroupId = -1, .Conf = Rows.Sum(Function(X) X.Conf),
                               .Qty = Rows.Sum(Function(X) X.Qty), .Closed = Rows.Sum(Function(X) X.Closed), .Turnover = Rows.Sum(Function(X) X.Turnover)})
        End If
        R.AnswerRows(Rows, frmMemberTurnOver.FldReply.PacketRepCount, frmMemberTurnOver.FldReplyDet.TotSize,
                     Sub(P, Slot, X)
                         Dim At As Integer = frmMemberTurnOver.FldReply.TotSize + Slot
                         Dim Inst As Boolean = (X.ClientType = "I" Or X.ClientType = "R")
                         PutNum(P, At + frmMemberTurnOver.FldReplyDet.GroupId, X.GroupId)
                         PutNum(P, At + frmMemberTurnOver.FldReplyDet.SeriresId, X.ContractId)
                         PutNum(P, At + frmMemberTurnOver.FldReplyDet.ConfQty, If(Inst, X.Conf, 0))
                         PutNum(P, At + frmMemberTurnOver.FldReplyDet.UnConfQty, If(Inst, X.Qty - X.Conf, X.Qty))
                         PutNum(P, At + frmMemberTurnOver.FldReplyDet.CloseQty, X.Closed)
                         PutSplit(P, At + frmMemberTurnOver.FldReplyDet.TradeFeehigh, At + frmMemberTurnOver.FldReplyDet.TradeFeeLow, X.Turnover * CDbl(Fees.@Trading) / 10000000, 100)
                         PutSplit(P, At + frmMemberTurnOver.FldReplyDet.ClearingFeeHigh, At + frmMemberTurnOver.FldReplyDet.ClearingFeeLow, X.Turnover * CDbl(Fees.@Clearing) / 10000000, 100)
                         PutText(P, At + frmMemberTurnOver.FldReplyDet.ClientCode, X.Client, 12)
                         PutText(P, At + frmMemberTurnOver.FldReplyDet.ClientType, X.ClientType, 1)
                     End Sub)
    End Sub

    ''' <summary>The member's collateral (the data's Collateral elements), 76-byte records five to a packet.</summary>
    <Answers(1462, 1562)>
    Public Shared Sub CollateralStatus(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Rows = Data.Xml.Elements("Collateral").Where(Function(E) E.@Member = R.Client.Trader.Member).ToList
        R.AnswerRows(Rows, frmCollStatus.FldReply.PacketRepCount, frmCollStatus.FldReplyDet.TotSize,
                     Sub(P, Slot, E)
                         Dim At As Integer = frmCollStatus.FldReply.TotSize + Slot
                         PutSplit(P, At + frmCollStatus.FldReplyDet.CallValHigh, At + frmCollStatus.FldReplyDet.CallValLow, CDbl(E.@Amount), 10)
                         PutNum(P, At + frmCollStatus.FldReplyDet.Quantity, CInt(If(E.@Quantity, "0")))
                         PutText(P, At + frmCollStatus.FldReplyDet.DepType, E.@Type, 1)
                         PutText(P, At + frmCollStatus.FldReplyDet.DeptCode, E.@Depository, 6)
                         ' A bank's code, or a security's, in the field after the depository's.
                         PutText(P, At + frmCollStatus.FldReplyDet.BankCode, If(E.@Bank, E.@Scrip), 8)
                         PutText(P, At + frmCollStatus.FldReplyDet.RefNo, E.@Ref, 17)
                         PutText(P, At + frmCollStatus.FldReplyDet.ExpDate, E.@Expiry, 10)
                         PutText(P, At + frmCollStatus.FldReplyDet.ClaimDate, E.@Claim, 10)
                     End Sub)
    End Sub

    ''' <summary>
    ''' The member's open positions by client in option contracts (product type CO), long ones to
    ''' exercise (1473) or short ones assigned (1475), in 36-byte records twelve to a packet.
    ''' </summary>
    <Answers(1473, 1573)>
    <Answers(1475, 1575)>
    Public Shared Sub OptionPositions(ByVal R As Request)
        If R.NotLoggedOn Then Exit Sub
        Dim Sign As Integer = If(R.Id = 1473, 1, -1)
        Dim Rows = MemberSides(R.Client.Trader.Member).Where(Function(S) Data.Contract(S.Trade.ContractId).Product.Type = "CO").
            GroupBy(Function(S) New With {Key S.Client, Key S.ClientType, Key S.Trade.ContractId, Key Data.Trader(S.Trader).GroupId}).
            Select(Function(G) New With {G.Key.Client, G.Key.ClientType, G.Key.ContractId, G.Key.GroupId,
                .Net = Sign * G.Sum(Function(S) If(S.Side = "B", S.Trade.Qty, -S.Trade.Qty))}).Where(Function(X) X.Net > 0).ToList
        R.AnswerRows(Rows, frmOptionExercise.FldReply.PacketRepCount, frmOptionExercise.FldReplyDet.TotSize,
                     Sub(P, Slot, X)
                         Dim At As Integer = frmOptionExercise.FldReply.TotSize + Slot
                         PutNum(P, At + frmOptionExercise.FldReplyDet.GroupId, X.GroupId)
                         PutNum(P, At + frmOptionExercise.FldReplyDet.SeriresId, X.ContractId)
                         PutNum(P, At + frmOptionExercise.FldReplyDet.OpenPos, X.Net)
                         PutNum(P, At + frmOptionExercise.FldReplyDet.SettPrice, Data.Contract(X.ContractId).ClosePrice)
                         PutText(P, At + frmOptionExercise.FldReplyDet.ClientCode, X.Client, 12)
                         PutText(P, At + frmOptionExercise.FldReplyDet.ClientType, X.ClientType, 1)
                     End Sub)
    End Sub

#End Region

End Class
