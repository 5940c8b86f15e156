' Describes the byte layouts of fixed-width message packets as enums whose members are byte
' offsets into a buffer, mixed with a few widths, counts and total sizes. The header enums
' (…FldReply, MWQueryReply, e…Reply) place the message type, tag, reply code and text, member and
' trader fields and a record count. The matching …Det enums place the fields of one repeated
' detail record. Each offset is the previous offset plus a width, so widening one field moves
' every later member and the TotSize or TotalLen of that enum. The contract, news, product and
' market-picture layouts chain onto eBroadCastReply.TotalLen, so their offsets move with that
' header too.
Option Strict Off
Option Explicit On
Imports FarPoint.Win


Partial Public Class frmDownload
	Inherits System.Windows.Forms.Form
#Region "Fields of class contant"
    ''' <summary>
    ''' Gives detail-record offsets measured from 0, so they are relative to the start of each
    ''' record rather than to the packet. TotSize is the offset just past ClientCode, which makes it
    ''' the width of one record.
    ''' </summary>
    Public Enum InstTradeCMFldReplyDet
        'InstTradeCMFldReplyDet structure
        SeriresId = 0
        TradeId = SeriresId + PacketFieldLen.SeriresId_Len
        Quantity = TradeId + PacketFieldLen.TradeId_Len
        Price = Quantity + PacketFieldLen.Quantity_Len
        GroupId = Price + PacketFieldLen.Price_Len
        RejReason = GroupId + PacketFieldLen.GroupId_Len
        TradeStatus = RejReason + PacketFieldLen.RejReason_Len
        BuySellFlag = TradeStatus + PacketFieldLen.TradeStatus_Len
        TransactType = BuySellFlag + PacketFieldLen.ByeSellFlag_Len
        TransactionId = TransactType + PacketFieldLen.TransactType_Len
        ClrMemberCode = TransactionId + PacketFieldLen.TransactionId_Len
        MemberCode = ClrMemberCode + PacketFieldLen.ClrMemberCode_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        ''' <summary>
        ''' TraderCode takes its width from PacketFieldLen.PartnerTrader_Len rather than a
        ''' TraderCode-specific length. Every header enum that uses a PacketFieldLen width for this
        ''' field does the same.
        ''' </summary>
        OrderTimeStamp = TraderCode + PacketFieldLen.PartnerTrader_Len
        ClientCode = OrderTimeStamp + PacketFieldLen.OrderTimeStamp_Len
        TotSize = ClientCode + PacketFieldLen.ClientCode_Len
    End Enum

    ''' <summary>
    ''' The header starts at offset 4, so offsets count the 4 leading bytes before MsgType. The
    ''' headers that start at 0 measure from MsgType itself, and the two kinds cannot be mixed on
    ''' one buffer without adding 4.
    ''' </summary>
    Public Enum MWQueryReply
		MsgType = 4
		MsgTag = MsgType + PacketFieldLen.MsgType_Len
		ReplyCode = MsgTag + PacketFieldLen.MsgTag_Len
		ReplyText = ReplyCode + PacketFieldLen.RepCode_Len
		MemberCode = ReplyText + PacketFieldLen.RepText_Len
		TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
		SeriesCount = TraderCode + PacketFieldLen.PartnerTrader_Len
		''' <summary>
		''' TotalSize is the offset just past SeriesCount. Because the header starts at 4, it is
		''' also the header's full byte length including the leading 4 bytes.
		''' </summary>
		TotalSize = SeriesCount + PacketFieldLen.Count_Len
		''' <summary>
		''' PacketRepCount is a plain count, not an offset. Code that walks the members of this enum
		''' as offsets has to leave it out.
		''' </summary>
		PacketRepCount = 1
    End Enum

    ''' <summary>
    ''' The offsets restart at 0 for each series record of the market-watch reply, and TotSize is
    ''' one record's width. Every price, quantity and timestamp field takes its own PacketFieldLen
    ''' width.
    ''' </summary>
    Public Enum MWQueryReplyDet
        SeriresId = 0
        LastTradePrice = SeriresId + PacketFieldLen.SeriresId_Len
        LastTradeQty = LastTradePrice + PacketFieldLen.LastTradePrice_Len
        HighPrice = LastTradeQty + PacketFieldLen.LastTradeQty_Len
        LowPrice = HighPrice + PacketFieldLen.HighPrice_Len
        OpenPrice = LowPrice + PacketFieldLen.LowPrice_Len
        ClosePrice = OpenPrice + PacketFieldLen.OpenPrice_Len
        RefPrice = ClosePrice + PacketFieldLen.ClosePrice_Len
        BuyPrice = RefPrice + PacketFieldLen.RefPrice_Len
        BuyQty = BuyPrice + PacketFieldLen.BuyPrice_Len
        SellPrice = BuyQty + PacketFieldLen.BuyQty_Len
        SellQty = SellPrice + PacketFieldLen.SellPrice_Len
        TotNoOfTrades = SellQty + PacketFieldLen.SellQty_Len
        YearSeriesHigh = TotNoOfTrades + PacketFieldLen.TotNoOfTrades_Len
        YearSeriesLow = YearSeriesHigh + PacketFieldLen.YearSeriesHigh_Len
        MaxAllowPrice = YearSeriesLow + PacketFieldLen.YearSeriesLow_Len
        MinAllowPrice = MaxAllowPrice + PacketFieldLen.MaxAllowPrice_Len
        LifeTimeMaxAllowPrice = MinAllowPrice + PacketFieldLen.MinAllowPrice_Len
        LifeTimeMinAllowPrice = LifeTimeMaxAllowPrice + PacketFieldLen.LifeTimeMaxAllowPrice_Len
        PriceBandPer = LifeTimeMinAllowPrice + PacketFieldLen.LifeTimeMinAllowPrice_Len
        LifeHighTimeStamp = PriceBandPer + PacketFieldLen.PriceBandPer_Len
        LifeLowTimeStamp = LifeHighTimeStamp + PacketFieldLen.LifeHighTimeStamp_Len
        TotSize = LifeLowTimeStamp + PacketFieldLen.LifeLowTimeStamp_Len
    End Enum


    ''' <summary>
    ''' The request always reserves six SeriesId slots of SeriesId_Len bytes each, whatever
    ''' SeriesCount holds. TotalSize therefore equals SeriesId1 + 6 × SeriesId_Len.
    ''' </summary>
    Public Enum MWQueryRequest
        MsgType = 4
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        SeriesCount = MsgTag + PacketFieldLen.MsgTag_Len
        SeriesId1 = SeriesCount + PacketFieldLen.SeriesCount_Len
        SeriesId2 = SeriesId1 + PacketFieldLen.SeriesId_Len
        SeriesId3 = SeriesId2 + PacketFieldLen.SeriesId_Len
        SeriesId4 = SeriesId3 + PacketFieldLen.SeriesId_Len
        SeriesId5 = SeriesId4 + PacketFieldLen.SeriesId_Len
        SeriesId6 = SeriesId5 + PacketFieldLen.SeriesId_Len
        ''' <summary>
        ''' TotalSize is the offset just past the sixth slot, so unused slots stay inside the
        ''' request length.
        ''' </summary>
        TotalSize = SeriesId6 + PacketFieldLen.SeriesId_Len
    End Enum



    ''' <summary>
    ''' The header starts at offset 0. Count is placed 9 bytes after TraderCode by a literal width,
    ''' so it does not follow changes to PacketFieldLen.PartnerTrader_Len.
    ''' </summary>
    Public Enum PendInstOrdFldReply
        MsgType = 0
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        Count = TraderCode + 9
        ''' <summary>
        ''' TotSize adds Count_Len from PacketFieldLen, while the other 0-based headers with a
        ''' literal TraderCode width add a literal 4 here.
        ''' </summary>
        TotSize = Count + PacketFieldLen.Count_Len
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Price sits a literal 8 bytes after Quantity, and TotSize adds a literal 10 for TimeStamp.
    ''' Those two widths do not follow PacketFieldLen.
    ''' </summary>
    Public Enum PendInstOrdFldReplyDet
        SeriesId = 0
        Quantity = SeriesId + PacketFieldLen.SeriesId_Len
        Price = Quantity + 8
        Protection = Price + PacketFieldLen.Price_Len
        NoofDays = Protection + PacketFieldLen.Protection_Len
        TransType = NoofDays + PacketFieldLen.NoOfDays_Len
        BuySellFlag = TransType + PacketFieldLen.TransType_Len
        RRFlag = BuySellFlag + PacketFieldLen.BuySellFlag_Len
        TransId = RRFlag + PacketFieldLen.RRFlag_Len
        Duration = TransId + PacketFieldLen.TransId_Len
        InstClientCode = Duration + PacketFieldLen.Duration_Len
        TimeStamp = InstClientCode + PacketFieldLen.InstClientCode_Len
        TotSize = TimeStamp + 10
    End Enum

    ''' <summary>
    ''' The layout is the same as MWQueryReply up to TraderCode, starting at offset 4, with
    ''' OrderCount after it. PacketRepCount is a count and not an offset.
    ''' </summary>
    Public Enum PendOrdFldReply
        MsgType = 4
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        OrderCount = TraderCode + PacketFieldLen.PartnerTrader_Len
        TotSize = OrderCount + PacketFieldLen.Count_Len
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' ByeSellFlag is spelled as in PacketFieldLen.ByeSellFlag_Len. Renaming either side breaks the
    ''' reference to the width constant.
    ''' </summary>
    Public Enum PendOrdFldReplyDet
        SeriesId = 0
        OrgOrdQty = SeriesId + PacketFieldLen.SeriesId_Len
        PendQuantity = OrgOrdQty + PacketFieldLen.OrgOrdQty_Len
        Price = PendQuantity + PacketFieldLen.PendQuantity_Len
        NoOfDays = Price + PacketFieldLen.Price_Len
        ByeSellFlag = NoOfDays + PacketFieldLen.NoOfDays_Len
        TransactType = ByeSellFlag + PacketFieldLen.ByeSellFlag_Len
        OrderId = TransactType + PacketFieldLen.TransactType_Len
        Duration = OrderId + PacketFieldLen.OrderId_Len
        ClientCode = Duration + PacketFieldLen.Duration_Len
        ClientType = ClientCode + PacketFieldLen.ClientCode_Len
        RRFlag = ClientType + PacketFieldLen.ClientType_Len
        TimeStamp = RRFlag + PacketFieldLen.RRFlag_Len
        TotSize = TimeStamp + PacketFieldLen.TimeStamp_Len
    End Enum

    ''' <summary>
    ''' The header starts at 0, and Count and TotSize use the literal widths 9 and 4 instead of
    ''' PacketFieldLen members.
    ''' </summary>
    Public Enum PendSLFldReply
        MsgType = 0
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        Count = TraderCode + 9
        TotSize = Count + 4
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' TotQty takes its width from OrderDecQty_Len and PendQty from PendQuantity_Len. OrderType
    ''' borrows TransactType_Len, and the last field has a literal width of 11.
    ''' </summary>
    Public Enum PendSLFldReplyDet
        SeriesId = 0
        TotQty = SeriesId + PacketFieldLen.SeriesId_Len
        PendQty = TotQty + PacketFieldLen.OrderDecQty_Len
        Price = PendQty + PacketFieldLen.PendQuantity_Len
        Protection = Price + PacketFieldLen.Price_Len
        NoofDays = Protection + PacketFieldLen.Protection_Len
        OrderType = NoofDays + PacketFieldLen.NoOfDays_Len
        BuySellFlag = OrderType + PacketFieldLen.TransactType_Len
        ClientType = BuySellFlag + PacketFieldLen.ByeSellFlag_Len
        OrderId = ClientType + PacketFieldLen.ClientType_Len
        Duration = OrderId + PacketFieldLen.OrderId_Len
        ClientCode = Duration + PacketFieldLen.Duration_Len
        TimeStamp = ClientCode + PacketFieldLen.ClientCode_Len
        TotSize = TimeStamp + 11
    End Enum

    ''' <summary>
    ''' The header starts at offset 4 like PendOrdFldReply. Only PacketRepCount, here 9, differs
    ''' from that layout.
    ''' </summary>
    Public Enum PosXferFldReply
        MsgType = 4
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        Count = TraderCode + PacketFieldLen.PartnerTrader_Len
        TotSize = Count + PacketFieldLen.Count_Len
        PacketRepCount = 9
    End Enum

    ''' <summary>
    ''' ConfirmFlag sits a literal 2 bytes after ClientCode, so ClientCode's width is not
    ''' ClientCode_Len in this record. RequestId uses Trade_RequestId_Len.
    ''' </summary>
    Public Enum PosXferFldReplyDet
        SeriesId = 0
        Quantity = SeriesId + PacketFieldLen.SeriesId_Len
        Price = Quantity + PacketFieldLen.Quantity_Len
        RequestId = Price + PacketFieldLen.Price_Len
        ClientCode = RequestId + PacketFieldLen.Trade_RequestId_Len
        ConfirmFlag = ClientCode + 2
        BuySell = ConfirmFlag + PacketFieldLen.ConfirmFlag_Len
        TotSize = BuySell + PacketFieldLen.BuySell_Len
    End Enum



    ''' <summary>
    ''' This header layout is identical to PendSLFldReply: it starts at 0 and uses the literal
    ''' widths 9 and 4 for TraderCode and Count.
    ''' </summary>
    Public Enum RetInstOrdFldReply
        MsgType = 0
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        Count = TraderCode + 9
        TotSize = Count + 4
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Quantity is 8 bytes wide, BuySellFlag 2 and Duration 3, all as literals. The remaining
    ''' widths come from PacketFieldLen, so only some fields follow changes to it.
    ''' </summary>
    Public Enum RetInstOrdFldReplyDet
        SeriesId = 0
        Quantity = SeriesId + PacketFieldLen.SeriesId_Len
        Price = Quantity + 8
        Protection = Price + PacketFieldLen.Price_Len
        ReasonId = Protection + PacketFieldLen.Protection_Len
        NoofDays = ReasonId + PacketFieldLen.ReasonId_Len
        TransactionId = NoofDays + PacketFieldLen.NoOfDays_Len
        Transtype = TransactionId + PacketFieldLen.TransactionId_Len
        BuySellFlag = Transtype + PacketFieldLen.TransactType_Len
        Duration = BuySellFlag + 2
        InstClientCode = Duration + 3
        TimeStamp = InstClientCode + PacketFieldLen.InstClientCode_Len
        TotSize = TimeStamp + PacketFieldLen.TimeStamp_Len
    End Enum

    ''' <summary>
    ''' OrderCount sits at TraderCode + 9, and TotSize adds a literal 4. This matches the other
    ''' 0-based headers.
    ''' </summary>
    Public Enum RetOrdFldReply
        MsgType = 0
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        OrderCount = TraderCode + 9
        TotSize = OrderCount + 4
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' RetQuantity takes its width from PendQuantity_Len, and ClientType comes before ByeSellFlag
    ''' here. PendOrdFldReplyDet uses the opposite order, so the two records cannot share offsets
    ''' past NoOfDays.
    ''' </summary>
    Public Enum RetOrdFldReplyDet
        SeriresId = 0
        OrgOrdQty = SeriresId + PacketFieldLen.SeriesId_Len
        RetQuantity = OrgOrdQty + PacketFieldLen.OrgOrdQty_Len
        Price = RetQuantity + PacketFieldLen.PendQuantity_Len
        ReasonId = Price + PacketFieldLen.Price_Len
        NoOfDays = ReasonId + PacketFieldLen.ReasonId_Len
        ClientType = NoOfDays + PacketFieldLen.NoOfDays_Len
        ByeSellFlag = ClientType + PacketFieldLen.ClientType_Len
        TransactType = ByeSellFlag + PacketFieldLen.ByeSellFlag_Len
        OrderId = TransactType + PacketFieldLen.TransactType_Len
        Duration = OrderId + PacketFieldLen.OrderId_Len
        ClientCode = Duration + PacketFieldLen.Duration_Len
        TimeStamp = ClientCode + PacketFieldLen.ClientCode_Len
        TotSize = TimeStamp + PacketFieldLen.TimeStamp_Len
    End Enum

    ''' <summary>
    ''' This header layout is identical to RetInstOrdFldReply and PendSLFldReply.
    ''' </summary>
    Public Enum RetSLFldReply
        MsgType = 0
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        Count = TraderCode + 9
        TotSize = Count + 4
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' The record follows PendSLFldReplyDet with a ReasonId field inserted after Protection. Every
    ''' field after Protection is therefore ReasonId_Len bytes further along.
    ''' </summary>
    Public Enum RetSLFldReplyDet
        SeriesId = 0
        TotQty = SeriesId + PacketFieldLen.SeriesId_Len
        PendQty = TotQty + PacketFieldLen.OrderDecQty_Len
        Price = PendQty + PacketFieldLen.PendQuantity_Len
        Protection = Price + PacketFieldLen.Price_Len
        ReasonId = Protection + PacketFieldLen.Protection_Len
        NoofDays = ReasonId + PacketFieldLen.ReasonId_Len
        TransType = NoofDays + PacketFieldLen.NoOfDays_Len
        BuySellFlag = TransType + PacketFieldLen.TransType_Len
        ClientType = BuySellFlag + PacketFieldLen.ByeSellFlag_Len
        TransId = ClientType + PacketFieldLen.ClientType_Len
        Duration = TransId + PacketFieldLen.TransId_Len
        ClientCode = Duration + PacketFieldLen.Duration_Len
        TimeStamp = ClientCode + PacketFieldLen.ClientCode_Len
        TotSize = TimeStamp + PacketFieldLen.TimeStamp_Len
    End Enum

    ''' <summary>
    ''' The header starts at offset 4, and PacketRepCount is 22, the largest count in this file.
    ''' </summary>
    Public Enum SSDFldReply
        MsgType = 4
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        NoofRec = TraderCode + PacketFieldLen.PartnerTrader_Len
        TotSize = NoofRec + PacketFieldLen.Count_Len
        PacketRepCount = 22
    End Enum

    ''' <summary>
    ''' Both ClosePrice and PCP take their width from OpenPrice_Len, and Status uses
    ''' SecurityStatus_Len.
    ''' </summary>
    Public Enum SSDFldReplyDet
        SeriesId = 0
        LTP = SeriesId + PacketFieldLen.SeriesId_Len
        ClosePrice = LTP + PacketFieldLen.LastTradePrice_Len
        PCP = ClosePrice + PacketFieldLen.OpenPrice_Len
        Status = PCP + PacketFieldLen.OpenPrice_Len
        TotSize = Status + PacketFieldLen.SecurityStatus_Len
    End Enum

    ''' <summary>
    ''' This layout is the same as SSDFldReply except that PacketRepCount is 7.
    ''' </summary>
    Public Enum SpotFldReply
        MsgType = 4
        MsgTag = MsgType + PacketFieldLen.MsgType_Len
        RepCode = MsgTag + PacketFieldLen.MsgTag_Len
        RepText = RepCode + PacketFieldLen.RepCode_Len
        MemberCode = RepText + PacketFieldLen.RepText_Len
        TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
        NoofRec = TraderCode + PacketFieldLen.PartnerTrader_Len
        TotSize = NoofRec + PacketFieldLen.Count_Len
        PacketRepCount = 7
    End Enum

    ''' <summary>
    ''' The record begins with a 4-byte filler, so Price is at offset 4. Trend borrows RRFlag_Len as
    ''' its width.
    ''' </summary>
    Public Enum SpotFldReplyDet
        Filler = 0
        Price = Filler + 4
        Trend = Price + PacketFieldLen.Price_Len
        Filler1 = Trend + PacketFieldLen.RRFlag_Len
        ''' <summary>
        ''' The gaps are literal: Filler1 is 3 bytes, TimeStamp 5, AssetCode 8 and Place 31. TotSize
        ''' is therefore Trend's offset plus RRFlag_Len + 3 + 5 + 8 + 31.
        ''' </summary>
        TimeStamp = Filler1 + 3
        AssetCode = TimeStamp + 5
        Place = AssetCode + 8
        TotSize = Place + 31
    End Enum

	''' <summary>
	''' The header starts at 0 and uses the literal widths 9 and 4, like the other 0-based reply
	''' headers.
	''' </summary>
	Public Enum SubERTFldReply
		MsgType = 0
		MsgTag = MsgType + PacketFieldLen.MsgType_Len
		RepCode = MsgTag + PacketFieldLen.MsgTag_Len
		RepText = RepCode + PacketFieldLen.RepCode_Len
		MemberCode = RepText + PacketFieldLen.RepText_Len
		TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
		NoofRec = TraderCode + 9
		TotSize = NoofRec + 4
		PacketRepCount = 6
	End Enum

	''' <summary>
	''' BClientCode and SClientCode each take ClientCode_Len. BClientType has a literal width of 2,
	''' SClientType borrows TransType_Len, BStatus borrows OrdStatus_Len and SStatus borrows
	''' EntryDayTime_Len.
	''' </summary>
	Public Enum SubERTFldReplyDet
		SeriesId = 0
		Qty = SeriesId + PacketFieldLen.SeriesId_Len
		Price = Qty + PacketFieldLen.Quantity_Len
		TradeId = Price + PacketFieldLen.Price_Len
		BClientCode = TradeId + PacketFieldLen.Trade_RequestId_Len
		SClientCode = BClientCode + PacketFieldLen.ClientCode_Len
		TimeStamp = SClientCode + PacketFieldLen.ClientCode_Len
		BClientType = TimeStamp + PacketFieldLen.TimeStamp_Len
		SClientType = BClientType + 2
		BStatus = SClientType + PacketFieldLen.TransType_Len
		SStatus = BStatus + PacketFieldLen.OrdStatus_Len
		TotSize = SStatus + PacketFieldLen.EntryDayTime_Len
	End Enum

	''' <summary>
	''' This header layout is identical to RetOrdFldReply, with TradeCount in place of OrderCount.
	''' </summary>
	Public Enum TradeFldReply
		MsgType = 0
		MsgTag = MsgType + PacketFieldLen.MsgType_Len
		RepCode = MsgTag + PacketFieldLen.MsgTag_Len
		RepText = RepCode + PacketFieldLen.RepCode_Len
		MemberCode = RepText + PacketFieldLen.RepText_Len
		TraderCode = MemberCode + PacketFieldLen.MemberCode_Len
		TradeCount = TraderCode + 9
		TotSize = TradeCount + 4
		PacketRepCount = 6
	End Enum

	''' <summary>
	''' The Status field has a literal width of 5, so TotSize does not follow PacketFieldLen for
	''' that field.
	''' </summary>
	Public Enum TradeFldReplyDet
		SeriresId = 0
		TradeId = SeriresId + PacketFieldLen.SeriesId_Len
		Quantity = TradeId + PacketFieldLen.TradeId_Len
		Price = Quantity + PacketFieldLen.Quantity_Len
		ReasonId = Price + PacketFieldLen.Price_Len
		TransactionId = ReasonId + PacketFieldLen.ReasonId_Len
		TimeStamp = TransactionId + PacketFieldLen.TransactionId_Len
		OrderTimeStamp = TimeStamp + PacketFieldLen.TimeStamp_Len
		ClientCode = OrderTimeStamp + PacketFieldLen.OrderTimeStamp_Len
		ClientType = ClientCode + PacketFieldLen.ClientCode_Len
		ByeSellFlag = ClientType + PacketFieldLen.ClientType_Len
		TransactType = ByeSellFlag + PacketFieldLen.ByeSellFlag_Len
		Status = TransactType + PacketFieldLen.TransactType_Len
		TotSize = Status + 5
	End Enum

#End Region

#Region " Structure for Contract Detail Reply "

    ''' <summary>
    ''' Unlike the …FldReply headers, this header describes only the 2-byte count that follows the
    ''' broadcast header.
    ''' </summary>
    Public Enum eContractDCReply

        ''' <summary>
        ''' ContDetCount is placed at eBroadCastReply.TotalLen, so the count directly follows the
        ''' broadcast header and moves with it.
        ''' </summary>
        ContDetCount = eBroadCastReply.TotalLen
        ContDetCount_Len = 2
        ''' <summary>
        ''' TotalLen equals ContDetCount_Len, which is 2. It is the width of the count field, not an
        ''' offset.
        ''' </summary>
        TotalLen = ContDetCount_Len

    End Enum

    ''' <summary>
    ''' These offsets are measured from the packet start. ProdId is the first byte after the count,
    ''' and later records are not covered by these members.
    ''' </summary>
    Public Enum eContractDCReplyDet

        ProdId = eContractDCReply.ContDetCount + eContractDCReply.ContDetCount_Len
        ''' <summary>
        ''' The offsets add literal widths rather than the _Len members listed below. Changing a
        ''' field width therefore has to be done in both places, or the offsets and the widths will
        ''' disagree.
        ''' </summary>
        ProdType = ProdId + 4
        AssetId = ProdType + 2
        ProdCode = AssetId + 4
        ContractName = ProdCode + 20
        ContractCode = ContractName + 100
        ContractId = ContractCode + 20
        ContractType = ContractId + 4
        Multiplier = ContractType + 1
        PriceDenom = Multiplier + 4
        MktLot = PriceDenom + 4
        C_Depth = MktLot + 4
        Call_Put = C_Depth + 4
        OptionType = Call_Put + 1
        StrikePrice = OptionType + 2
        NearContractId = StrikePrice + 4
        FarContractId = NearContractId + 4
        StartDate = FarContractId + 4
        ExpDate = StartDate + 10
        ContractMonth = ExpDate + 10
        FPL_Mult = ContractMonth + 6
        DPRPerc_High = FPL_Mult + 4
        DPRPerc_Low = DPRPerc_High + 4
        BasePrice = DPRPerc_Low + 4
        TickSize = BasePrice + 4
        FractionalPartLen = TickSize + 4

        ProdId_Len = 4
        ProdType_Len = 2
        AssetId_Len = 4
        ProdCode_Len = 20
        ContractName_Len = 100
        ContractCode_Len = 20
        ContractId_Len = 4
        ContractType_Len = 1
        Multiplier_Len = 4
        PriceDenom_Len = 4
        MktLot_Len = 4
        C_Depth_Len = 4
        Call_Put_Len = 1
        OptionType_Len = 2
        StrikePrice_Len = 4
        NearContractId_Len = 4
        FarContractId_Len = 4
        StartDate_Len = 10
        ExpDate_Len = 10
        ContractMonth_Len = 6
        FPL_Mult_Len = 4
        DPRPerc_High_Len = 4
        DPRPerc_Low_Len = 4
        BasePrice_Len = 4
        TickSize_Len = 4
        FractionalPartLen_Len = 4

        ''' <summary>
        ''' TotalLen subtracts ProdId, so it is one record's width independent of the header. The
        ''' widths are 4+2+4+20+100+20+4+1+4+4+4+4+1+2+4+4+4+10+10+6+4+4+4+4+4+4, which gives 236.
        ''' </summary>
        TotalLen = FractionalPartLen + FractionalPartLen_Len - ProdId

    End Enum

    ''' <summary>
    ''' This is the same 2-byte count header as eContractDCReply, also placed at
    ''' eBroadCastReply.TotalLen.
    ''' </summary>
    Public Enum eContractReply

        ContDetCount = eBroadCastReply.TotalLen
        ContDetCount_Len = 2
        TotalLen = ContDetCount_Len

    End Enum

    ''' <summary>
    ''' The offsets and widths match eContractReplyDet's twin eContractDCReplyDet field for field.
    ''' The only difference is that this one chains onto eContractReply, so a change to one layout
    ''' has to be copied to the other.
    ''' </summary>
    Public Enum eContractReplyDet

        ProdId = eContractReply.ContDetCount + eContractReply.ContDetCount_Len
        ProdType = ProdId + 4
        AssetId = ProdType + 2
        ProdCode = AssetId + 4
        ContractName = ProdCode + 20
        ContractCode = ContractName + 100
        ContractId = ContractCode + 20
        ContractType = ContractId + 4
        Multiplier = ContractType + 1
        PriceDenom = Multiplier + 4
        MktLot = PriceDenom + 4
        C_Depth = MktLot + 4
        Call_Put = C_Depth + 4
        OptionType = Call_Put + 1
        StrikePrice = OptionType + 2
        NearContractId = StrikePrice + 4
        FarContractId = NearContractId + 4
        StartDate = FarContractId + 4
        ExpDate = StartDate + 10
        ContractMonth = ExpDate + 10
        FPL_Mult = ContractMonth + 6
        DPRPerc_High = FPL_Mult + 4
        DPRPerc_Low = DPRPerc_High + 4
        BasePrice = DPRPerc_Low + 4
        TickSize = BasePrice + 4
        FractionalPartLen = TickSize + 4

        ProdId_Len = 4
        ProdType_Len = 2
        AssetId_Len = 4
        ProdCode_Len = 20
        ContractName_Len = 100
        ContractCode_Len = 20
        ContractId_Len = 4
        ContractType_Len = 1
        Multiplier_Len = 4
        PriceDenom_Len = 4
        MktLot_Len = 4
        C_Depth_Len = 4
        Call_Put_Len = 1
        OptionType_Len = 2
        StrikePrice_Len = 4
        NearContractId_Len = 4
        FarContractId_Len = 4
        StartDate_Len = 10
        ExpDate_Len = 10
        ContractMonth_Len = 6
        FPL_Mult_Len = 4
        DPRPerc_High_Len = 4
        DPRPerc_Low_Len = 4
        BasePrice_Len = 4
        TickSize_Len = 4
        FractionalPartLen_Len = 4

        ''' <summary>
        ''' As in the DC variant, the record width comes to 236 bytes: the offset of
        ''' FractionalPartLen plus 4, minus ProdId.
        ''' </summary>
        TotalLen = FractionalPartLen + FractionalPartLen_Len - ProdId

    End Enum

#End Region

#Region " Structure for NEWS Reply "

    ''' <summary>
    ''' The news count is 2 bytes wide and sits directly after the broadcast header.
    ''' </summary>
    Public Enum eNewsReply

        NewsDetCount = eBroadCastReply.TotalLen
        NewsDetCount_Len = 2
        TotalLen = NewsDetCount_Len

    End Enum

    ''' <summary>
    ''' The record width is 4 + 2 + 100 + 8 + 8 = 122 bytes, with a 100-byte headline between
    ''' Priority and StartTime.
    ''' </summary>
    Public Enum eNewsReplyDet

        NewsId = eNewsReply.NewsDetCount + eNewsReply.NewsDetCount_Len
        Priority = NewsId + 4
        NewsHeadLine = Priority + 2
        StartTime = NewsHeadLine + 100
        EndTime = StartTime + 8

        NewsId_Len = 4
        Priority_Len = 2
        NewsHeadLine_Len = 100
        StartTime_Len = 8
        EndTime_Len = 8

        ''' <summary>
        ''' Subtracting NewsId turns the absolute end offset into the record width of 122.
        ''' </summary>
        TotalLen = EndTime + EndTime_Len - NewsId

    End Enum

#End Region

#Region " Broacast Reply Structure "

    ''' <summary>
    ''' The product count is 2 bytes wide and sits at eBroadCastReply.TotalLen, like the contract
    ''' and news counts.
    ''' </summary>
    Public Enum eProdReply

        ProdDetCount = eBroadCastReply.TotalLen
        ProdDetCount_Len = 2
        TotalLen = ProdDetCount_Len

    End Enum

    ''' <summary>
    ''' Here ProdCode comes before AssetId, the reverse of the contract records, so their offsets
    ''' differ after ProdType. Reserved1 is a 4-byte gap that must still be counted.
    ''' </summary>
    Public Enum eProdReplyDet

        ProdId = eProdReply.ProdDetCount + eProdReply.ProdDetCount_Len
        ProdType = ProdId + 4
        ProdCode = ProdType + 2
        AssetId = ProdCode + 20
        AssetCode = AssetId + 4
        AssetType = AssetCode + 20
        Reserved1 = AssetType + 1
        Multiplier = Reserved1 + 4
        MktLot = Multiplier + 4
        SettleType = MktLot + 4
        PQF_Qty = SettleType + 1
        TickSize = PQF_Qty + 4
        FPL_Price = TickSize + 4
        PQFact = FPL_Price + 4
        TUFact = PQFact + 10
        FPL_Mult = TUFact + 10
        
        ProdId_Len = 4
        ProdType_Len = 2
        ProdCode_Len = 20
        AssetId_Len = 4
        AssetCode_Len = 20
        AssetType_Len = 1
        Reserved1_Len = 4
        Multiplier_Len = 4
        MktLot_Len = 4
        SettleType_Len = 1
        PQF_Qty_Len = 4
        TickSize_Len = 4
        FPL_Price_Len = 4
        PQFact_Len = 10
        TUFact_Len = 10
        FPL_Mult_Len = 4
        ''' <summary>
        ''' The widths 4+2+20+4+20+1+4+4+4+1+4+4+4+10+10+4 add up to a record width of 100 bytes.
        ''' </summary>
        TotalLen = FPL_Mult + FPL_Mult_Len - ProdId

    End Enum

    ''' <summary>
    ''' The request's ContractId is placed at eMktPic_Enq.Token, so it reuses that layout's Token
    ''' offset and takes a 4-byte width.
    ''' </summary>
    Public Enum eMktPicDCQryReq

        ContractId = eMktPic_Enq.Token
        ContractId_Len = 4

    End Enum

    ''' <summary>
    ''' The offsets start at the 4-byte ContractCount after the broadcast header. Every field is 4
    ''' bytes wide except TotalVal, which is 8, the 1-byte Trend and MultipleOrd flags, and
    ''' LTDtTime, which is 8.
    ''' </summary>
    Public Enum eMktPicDCQryReply

        ContractCount = eBroadCastReply.TotalLen
        ContractId = ContractCount + 4
        LTP = ContractId + 4
        LTQ = LTP + 4
        DayHighPrice = LTQ + 4
        DayLowPrice = DayHighPrice + 4
        OpenPrice = DayLowPrice + 4
        ClosePrice = OpenPrice + 4
        BasePrice = ClosePrice + 4
        BuyPrice = BasePrice + 4
        BuyQty = BuyPrice + 4
        SellPrice = BuyQty + 4
        SellQty = SellPrice + 4
        NoOfTrades = SellQty + 4
        TotalVol = NoOfTrades + 4
        TotalVal = TotalVol + 4
        ''' <summary>
        ''' Trend follows TotalVal by 8 bytes, because TotalVal_Len is 8 where the other numeric
        ''' fields are 4.
        ''' </summary>
        Trend = TotalVal + 8
        MultipleOrd_B = Trend + 1
        MultipleOrd_S = MultipleOrd_B + 1
        ''' <summary>
        ''' After the three 1-byte fields, PrevOpenInt lands at ContractCount + 71. From here on the
        ''' offsets are no longer multiples of 4.
        ''' </summary>
        PrevOpenInt = MultipleOrd_S + 1
        OpenInt = PrevOpenInt + 4
        NoOfBBO = OpenInt + 4
        NoOfBBO_B = NoOfBBO + 4
        NoOfBBO_S = NoOfBBO_B + 4
        BuyDepth = NoOfBBO_S + 4
        BuyAvgPrice = BuyDepth + 4
        SellDepth = BuyAvgPrice + 4
        SellAvgPrice = SellDepth + 4
        LTDtTime = SellAvgPrice + 4

        ContractCount_Len = 4
        ContractId_Len = 4
        LTP_len = 4
        LTQ_Len = 4
        DayHighPrice_Len = 4
        DayLowPrice_Len = 4
        OpenPrice_Len = 4
        ClosePrice_Len = 4
        BasePrice_Len = 4
        BuyPrice_Len = 4
        BuyQty_Len = 4
        SellPrice_Len = 4
        SellQty_Len = 4
        NoOfTrades_Len = 4
        TotalVol_Len = 4
        TotalVal_Len = 8
        Trend_Len = 1
        MultipleOrd_B_Len = 1
        MultipleOrd_S_Len = 1
        PrevOpenInt_Len = 4
        OpenInt_Len = 4
        NoOfBBO_Len = 4
        NoOfBBO_B_Len = 4
        NoOfBBO_S_Len = 4
        BuyDepth_Len = 4
        BuyAvgPrice_Len = 4
        SellDepth_Len = 4
        SellAvgPrice_Len = 4
        LTDtTime_Len = 8
        ''' <summary>
        ''' BBODetStart is the offset just past LTDtTime, which is ContractCount + 115. It is where
        ''' the best-bid/offer rows begin.
        ''' </summary>
        BBODetStart = LTDtTime + LTDtTime_Len

        ''' <summary>
        ''' Each row holds four 4-byte fields, which exactly fill BBODetRowLen = 16. Five rows take
        ''' BBOStructLen = 80 bytes.
        ''' </summary>
        BBODetRowLen = 16
        BBORowCount = 5
        BBOStructLen = BBODetRowLen * BBORowCount

        ''' <summary>
        ''' The BBO field offsets are relative to a row. For example, row 2 (counting from 0) has
        ''' BBOSellPrice at BBODetStart + 2 × 16 + 8, which is ContractCount + 155.
        ''' </summary>
        BBOBuyPrice = 0
        BBOBuyQty = BBOBuyPrice + 4
        BBOSellPrice = BBOBuyQty + 4
        BBOSellQty = BBOSellPrice + 4

        BBOBuyPrice_Len = 4
        BBOBuyQty_Len = 4
        BBOSellPrice_Len = 4
        BBOSellQty_Len = 4

    End Enum

    ''' <summary>
    ''' The request layout is the same as eMktPicDCQryReq: a 4-byte ContractId at eMktPic_Enq.Token.
    ''' </summary>
    Public Enum eMktPicQryReq

        ContractId = eMktPic_Enq.Token
        ContractId_Len = 4

    End Enum

    ''' <summary>
    ''' The field order and widths copy eMktPicDCQryReply exactly, so BBODetStart is again
    ''' ContractCount + 115. Both enums have to be edited together to stay in step.
    ''' </summary>
    Public Enum eMktPicQryReply

        ContractCount = eBroadCastReply.TotalLen
        ContractId = ContractCount + 4
        LTP = ContractId + 4
        LTQ = LTP + 4
        DayHighPrice = LTQ + 4
        DayLowPrice = DayHighPrice + 4
        OpenPrice = DayLowPrice + 4
        ClosePrice = OpenPrice + 4
        BasePrice = ClosePrice + 4
        BuyPrice = BasePrice + 4
        BuyQty = BuyPrice + 4
        SellPrice = BuyQty + 4
        SellQty = SellPrice + 4
        NoOfTrades = SellQty + 4
        TotalVol = NoOfTrades + 4
        TotalVal = TotalVol + 4
        Trend = TotalVal + 8
        MultipleOrd_B = Trend + 1
        MultipleOrd_S = MultipleOrd_B + 1
        PrevOpenInt = MultipleOrd_S + 1
        OpenInt = PrevOpenInt + 4
        NoOfBBO = OpenInt + 4
        NoOfBBO_B = NoOfBBO + 4
        NoOfBBO_S = NoOfBBO_B + 4
        BuyDepth = NoOfBBO_S + 4
        BuyAvgPrice = BuyDepth + 4
        SellDepth = BuyAvgPrice + 4
        SellAvgPrice = SellDepth + 4
        LTDtTime = SellAvgPrice + 4

        ContractCount_Len = 4
        ContractId_Len = 4
        LTP_len = 4
        LTQ_Len = 4
        DayHighPrice_Len = 4
        DayLowPrice_Len = 4
        OpenPrice_Len = 4
        ClosePrice_Len = 4
        BasePrice_Len = 4
        BuyPrice_Len = 4
        BuyQty_Len = 4
        SellPrice_Len = 4
        SellQty_Len = 4
        NoOfTrades_Len = 4
        TotalVol_Len = 4
        TotalVal_Len = 8
        Trend_Len = 1
        MultipleOrd_B_Len = 1
        MultipleOrd_S_Len = 1
        PrevOpenInt_Len = 4
        OpenInt_Len = 4
        NoOfBBO_Len = 4
        NoOfBBO_B_Len = 4
        NoOfBBO_S_Len = 4
        BuyDepth_Len = 4
        BuyAvgPrice_Len = 4
        SellDepth_Len = 4
        SellAvgPrice_Len = 4
        LTDtTime_Len = 8
        BBODetStart = LTDtTime + LTDtTime_Len

        ''' <summary>
        ''' The same rule holds here: a row's field sits at BBODetStart + row × 16 + its BBO offset,
        ''' and five rows span 80 bytes.
        ''' </summary>
        BBODetRowLen = 16
        BBORowCount = 5
        BBOStructLen = BBODetRowLen * BBORowCount

        BBOBuyPrice = 0
        BBOBuyQty = BBOBuyPrice + 4
        BBOSellPrice = BBOBuyQty + 4
        BBOSellQty = BBOSellPrice + 4

        BBOBuyPrice_Len = 4
        BBOBuyQty_Len = 4
        BBOSellPrice_Len = 4
        BBOSellQty_Len = 4

    End Enum

#End Region

End Class
