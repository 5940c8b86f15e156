''' <summary>
''' Downloads a series of end-of-day query reports through MITAREN_MsgBridge and writes each one as
''' a delimited text file in a per-year EXPORT folder under Init.PathStr. btnQuery_Click calls the
''' DL_ routines one after another. Each DL_ routine sends a request built by GetSendArr, then
''' busy-waits with Application.DoEvents until ExitFlag is set, either by UMSRouteObj_UMSArrived or
''' by a header-only reply. It then hands the bytes in Init.SocketRcvArr to its Save_ routine, which
''' walks fixed-offset records described by the enums and skips the header repeated in every packet.
''' CurrReq, ExitFlag, Me.Tag and Init.SocketRcvArr are shared by all downloads, so only one
''' download can be waiting at a time.
''' </summary>
Public Class frmMELMEVIA
#Region " Variable declaration "
    ''' <summary>
    ''' Ends the wait loop of the running DL_ routine when True. It is set by the matching arrival
    ''' in UMSRouteObj_UMSArrived, by the header-only checks in DL_MemOrders and DL_ErrRect, by
    ''' btnClose while idle, and by form closing. Each DL_ routine resets it to False just before
    ''' its loop.
    ''' </summary>
    Public ExitFlag As Boolean
    ''' <summary>
    ''' Text put on a report's status label once that report has come back and been handled; it is
    ''' assigned in Load, before any download can start.
    ''' </summary>
    Public TickSym As String
    ''' <summary>
    ''' Reply type of the download now waiting. UMSRouteObj_UMSArrived compares the number at offset
    ''' 24 of each arriving message with this value to decide whether that message ends the current
    ''' wait.
    ''' </summary>
    Public CurrReq As Integer
    ''' <summary>
    ''' Subscribed to RESP_Admin_SingleQ messages and added to MITAREN_MsgBridge.UMSRouteRegister in
    ''' both Load and Shown. WithEvents lets UMSRouteObj_UMSArrived receive its UMSArrived event
    ''' while a DL_ loop is pumping messages.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Subfolder of Init.PathStr that receives every file. It is set to EXPORT plus the four-digit
    ''' current year at the start of btnQuery_Click, so the Save_ routines depend on that click
    ''' having run first.
    ''' </summary>
    Private DirName As String
    ''' <summary>
    ''' Field delimiter used inside every data row; it starts as a pipe and is replaced in Shown
    ''' according to the FlatFileDelimiters setting.
    ''' </summary>
    Private SeparatorStr As String = "|"
#End Region

#Region " Declaration for Beep Sound "
    ''' <summary>
    ''' Maps to the Windows Beep function in kernel32, taking a frequency in hertz and a duration in
    ''' milliseconds; it is used once, at the end of a download run.
    ''' </summary>
    Public Declare Unicode Function aBeep Lib "KERNEL32.DLL" Alias _
                       "Beep" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Boolean

#End Region

#Region "Enumeration Structures"
    ''' <summary>
    ''' An enum ending in FldReply gives byte offsets inside the header that begins every reply
    ''' packet. Its TotSize is the header length and its PacketRepCount is the number of records one
    ''' packet carries. The matching FldReplyDet enum gives offsets inside one record, with TotSize
    ''' as the record length. This family begins its fields at 4, keeps a 4-byte count at 70 and is
    ''' 74 bytes long, and up to 22 records follow the header.
    ''' </summary>
    Enum GroupFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        NoofRec = 70
        TotSize = 74
        PacketRepCount = 22
    End Enum
    ''' <summary>
    ''' Each 20-byte record holds a 4-byte group id and two 4-byte words, TradeExpLow and
    ''' TradeExpHigh, then a one-byte admin flag at 12 and a 7-byte trader code from 13 to 20.
    ''' </summary>
    Enum GroupFldReplyDet
        GroupId = 0
        TradeExpLow = 4
        TradeExpHigh = 8
        AdminFlag = 12
        TraderCode = 13
        TotSize = 20
    End Enum
    ''' <summary>
    ''' Same 74-byte header shape as GroupFldReply, with six news records per packet.
    ''' </summary>
    Enum NewsFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        NoofRec = 70
        TotSize = 74
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 62-byte news record: a 4-byte id, a 2-byte priority, a 40-byte headline from 6 to 46, and
    ''' two 8-byte times at 46 and 54.
    ''' </summary>
    Enum NewsFldReplyDet
        NewsId = 0
        NewsPriority = 4
        NewsHeadline = 6
        StartTime = 46
        EndTime = 54
        TotSize = 62
    End Enum
    ''' <summary>
    ''' Header with a 2-byte series count at 70 and a length of 72 bytes; a packet carries four of
    ''' the 52-byte records below.
    ''' </summary>
    Enum DynamicBBOFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        SeriesCount = 70
        TotSize = 72
        PacketRepCount = 4
    End Enum
    ''' <summary>
    ''' Thirteen consecutive 4-byte fields, from the series id at 0 to the trade count at 48, make
    ''' up the 52-byte record.
    ''' </summary>
    Enum DynamicBBOReplyDet
        SeriesId = 0
        LTP = 4
        LTQ = 8
        HighPrice = 12
        LowPrice = 16
        OpenPrice = 20
        ClosePrice = 24
        RefPrice = 28
        BuyPrice = 32
        BuyQty = 36
        SellPrice = 40
        SellQty = 44
        NoOfTrades = 48
        TotSize = 52
    End Enum
    ''' <summary>
    ''' A 74-byte header with a 4-byte row count at 70; one packet can hold up to 36 of the 16-byte
    ''' records below.
    ''' </summary>
    Enum AdminFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        RowCount = 70
        TotSize = 74
        PacketRepCount = 36
    End Enum
    ''' <summary>
    ''' Four 4-byte fields: product id, buy quantity, sell quantity and group id.
    ''' </summary>
    Enum AdminFldReplyDet
        ProdId = 0
        BuyQty = 4
        SellQty = 8
        GroupId = 12
        TotSize = 16
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte order count at 70 and six records per packet.
    ''' </summary>
    Enum PendOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        OrderCount = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 62-byte pending-order record; each width follows from the gap to the next offset. OrderId
    ''' spans 16 bytes (20 to 36), ClientCode 12 bytes (40 to 52), NoOfDays 2 bytes and TimeStamp
    ''' the final 8. The fields at 18, 19, 52 and 53 are single bytes.
    ''' </summary>
    Enum PendOrdFldReplyDet
        SeriesId = 0
        OrgOrdQty = 4
        PendQuantity = 8
        Price = 12
        NoOfDays = 16
        ByeSellFlag = 18
        TransactType = 19
        OrderId = 20
        Duration = 36
        ClientCode = 40
        ClientType = 52
        RRFlag = 53
        TimeStamp = 54
        TotSize = 62
    End Enum
    ''' <summary>
    ''' Same 72-byte header layout as PendOrdFldReply, with a 2-byte count at 70.
    ''' </summary>
    Enum PendInstOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 63-byte record: TransId takes 16 bytes (21 to 37), InstClientCode 12 bytes (41 to 53) and
    ''' TimeStamp the last 10 bytes (53 to 63).
    ''' </summary>
    Enum PendInstOrdFldReplyDet
        SeriesId = 0
        Quantity = 4
        Price = 8
        Protection = 12
        NoofDays = 16
        TransType = 18
        BuySellFlag = 19
        RRFlag = 20
        TransId = 21
        Duration = 37
        InstClientCode = 41
        TimeStamp = 53
        TotSize = 63
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte count at 70 and six records per packet.
    ''' </summary>
    Enum RetOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        OrderCount = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 65-byte record. Compared with PendOrdFldReplyDet it has a 4-byte ReasonId at 16, so the
    ''' later fields sit further on: OrderId at 25 and a 12-byte ClientCode from 45 to 57.
    ''' </summary>
    Enum RetOrdFldReplyDet
        SeriresId = 0
        OrgOrdQty = 4
        RetQuantity = 8
        Price = 12
        ReasonId = 16
        NoOfDays = 20
        ClientType = 22
        ByeSellFlag = 23
        TransactType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        TimeStamp = 57
        TotSize = 65
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte count at 70 and six records per packet.
    ''' </summary>
    Enum RetInstOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 64-byte record: TransactionId spans 16 bytes from 22 to 38, InstClientCode 12 bytes from
    ''' 44 to 56, and an 8-byte TimeStamp closes the record.
    ''' </summary>
    Enum RetInstOrdFldReplyDet
        SeriesId = 0
        Quantity = 4
        Price = 8
        Protection = 12
        ReasonId = 16
        NoofDays = 20
        TransactionId = 22
        Transtype = 38
        BuySellFlag = 39
        Duration = 40
        InstClientCode = 44
        TimeStamp = 56
        TotSize = 64
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte count at 70 and six records per packet.
    ''' </summary>
    Enum PendSLFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 65-byte record. Protection is 4 bytes at 16 and NoofDays 2 bytes at 20, then single-byte
    ''' order type, buy/sell and client type at 22 to 24, before the 16-byte OrderId at 25.
    ''' </summary>
    Enum PendSLFldReplyDet
        SeriesId = 0
        TotQty = 4
        PendQty = 8
        Price = 12
        Protection = 16
        NoofDays = 20
        OrderType = 22
        BuySellFlag = 23
        ClientType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        TimeStamp = 57
        TotSize = 65
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte count at 70 and six records per packet.
    ''' </summary>
    Enum RetSLFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 69-byte record laid out like PendSLFldReplyDet plus a 4-byte ReasonId at 20. That moves
    ''' every later field down by four, for example the 16-byte TransId to 29 and TimeStamp to 61.
    ''' </summary>
    Enum RetSLFldReplyDet
        SeriesId = 0
        TotQty = 4
        PendQty = 8
        Price = 12
        Protection = 16
        ReasonId = 20
        NoofDays = 24
        TransType = 26
        BuySellFlag = 27
        ClientType = 28
        TransId = 29
        Duration = 45
        ClientCode = 49
        TimeStamp = 61
        TotSize = 69
    End Enum
    ''' <summary>
    ''' This header family begins at offset 0: MsgType at 0, a 4-byte count at 68 and a length of
    ''' 72. That matches the GetDLRows(ReplyArr, 68) call and the starting offset of 72 used by
    ''' Save_ErrRect, which reads six 68-byte records per packet.
    ''' </summary>
    Enum SubERTFldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        Count = 68
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' The 68-byte record read by Save_ErrRect. TradeId spans 16 bytes (12 to 28), each client code
    ''' 12 bytes and the timestamp 8 bytes at 52. Save_ErrRect reads one byte each from the two
    ''' client-type and two status positions.
    ''' </summary>
    Enum SubERTFldReplyDet
        SeriesId = 0
        Qty = 4
        Price = 8
        TradeId = 12
        BClientCode = 28
        SClientCode = 40
        TimeStamp = 52
        BClienttype = 60
        SClienttype = 62
        BStatus = 63
        SStatus = 64
        TotSize = 68
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte count at 70 and nine 32-byte records per packet.
    ''' </summary>
    Enum PosXferFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 9
    End Enum
    ''' <summary>
    ''' RequestId spans 16 bytes from 12 to 28, and the record ends with one-byte confirm and
    ''' buy/sell flags at 30 and 31.
    ''' </summary>
    Enum PosXferFldReplyDet
        SeriesId = 0
        Quantity = 4
        Price = 8
        RequestId = 12
        ClientCode = 28
        ConfirmFlag = 30
        BuySell = 31
        TotSize = 32
    End Enum
    ''' <summary>
    ''' A 72-byte header with a 2-byte count at 70 and ten records per packet.
    ''' </summary>
    Enum ERectFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 10
    End Enum
    ''' <summary>
    ''' A 42-byte record: 4-byte series, quantity, price and trade id fields, an 8-byte timestamp
    ''' from 30 to 38, and four single-byte type and status flags at 38 to 41.
    ''' </summary>
    Enum ERectFldReplyDet
        Series = 0
        Quantity = 4
        Price = 8
        TradeId = 12
        BuyClientCode = 16
        SellClientCode = 28
        TimeStamp = 30
        BuyClienttype = 38
        SelClienttype = 39
        BuyStatus = 40
        SelStatus = 41
        TotSize = 42
    End Enum
    ''' <summary>
    ''' Header of the trades reply read by Save_Trades: a 4-byte count at 68, a length of 72 bytes
    ''' and six records per packet.
    ''' </summary>
    Enum TradeFldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 72-byte trade record. Save_Trades reads the 16-byte TransactionId at 20, the two 8-byte
    ''' stamps at 36 and 44, the 12-byte ClientCode at 52, and single bytes at 64 to 67.
    ''' </summary>
    Enum TradeFldReplyDet
        SeriresId = 0
        TradeId = 4
        Quantity = 8
        Price = 12
        ReasonId = 16
        TransactionId = 20
        TimeStamp = 36
        OrderTimeStamp = 44
        ClientCode = 52
        ClientType = 64
        ByeSellFlag = 65
        TransactType = 66
        Status = 67
        TotSize = 72
    End Enum
    ''' <summary>
    ''' Header used by DL_MemOrders and Save_MemOrder: a 4-byte order count at 68, a length of 72
    ''' bytes and four records per packet.
    ''' </summary>
    Enum MemOrders_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        OrderCount = 68
        TotSize = 72
        PacketRepCount = 4
    End Enum
    ''' <summary>
    ''' A 92-byte order record. OrderId is 16 bytes (40 to 56), Duration 4 bytes and ClientCode 12
    ''' bytes (60 to 72). Save_MemOrder reads 2 bytes at NoOfDays, 3 at Duration and 7 at
    ''' TraderCode.
    ''' </summary>
    Enum MemOrders_FldReplyDet
        ProductId = 0
        SeriresId = 4
        OrgQuantity = 8
        PenQuantity = 12
        ExtraQuantity = 16
        Price = 20
        GroupId = 24
        Protection = 28
        NoOfDays = 32
        ByeSellFlag = 37
        TransType = 38
        ActionCd = 39
        OrderId = 40
        Duration = 56
        ClientCode = 60
        TimeStamp = 72
        ClientType = 80
        TraderCode = 81
        TotSize = 92
    End Enum

    ''' <summary>
    ''' Header for member turnover: a 4-byte count at 68, a length of 72 bytes and eight records per
    ''' packet, as Save_MemTO walks it.
    ''' </summary>
    Enum MemTO_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 8
    End Enum
    ''' <summary>
    ''' A 52-byte turnover record. Each fee is split into a high and a low 4-byte word, which
    ''' Save_MemTO recombines as high/100 × 10,000,000 + low/100. ClientCode is 12 bytes from 36 to
    ''' 48.
    ''' </summary>
    Enum MemTO_FldReplyDet
        GroupId = 0
        SeriresId = 4
        ConfQty = 8
        UnConfQty = 12
        CloseQty = 16
        TradeFeehigh = 20
        TradeFeeLow = 24
        ClearingFeeHigh = 28
        ClearingFeeLow = 32
        ClientCode = 36
        ClientType = 48
        TotSize = 52
    End Enum

    ''' <summary>
    ''' Header for collateral status: a 4-byte count at 68, a length of 72 bytes and five records
    ''' per packet.
    ''' </summary>
    Enum CollStatus_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        CallCount = 68
        TotSize = 72
        PacketRepCount = 5
    End Enum
    ''' <summary>
    ''' A 76-byte record. CallValHigh and CallValLow hold one value split over two words. DepType,
    ''' CapType and AccType are single bytes, DeptCode and BankCode 6 bytes each, ScripCode 8 and
    ''' RefNo 17. The two dates span 11 and 13 bytes, of which Save_CollStatus reads the first 10.
    ''' </summary>
    Enum CollStatus_FldReplyDet
        CallValHigh = 0
        CallValLow = 4
        Quantity = 8
        DepType = 12
        CapType = 13
        AccType = 14
        DeptCode = 15
        BankCode = 21
        ScripCode = 27
        RefNo = 35
        ExpDate = 52
        ClaimDate = 63
        TotSize = 76
    End Enum

    ''' <summary>
    ''' Market summary header: a 4-byte series count at 68, a length of 72 bytes and eight records
    ''' per packet.
    ''' </summary>
    Enum MktSumm_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        SeriesCount = 68
        TotSize = 72
        PacketRepCount = 8
    End Enum
    ''' <summary>
    ''' Traded value and open-interest values come as High/Low word pairs. Save_MktSumm rebuilds
    ''' SeriesValHigh and SeriesValLow as high × 10,000,000 + low, and steps from one record to the
    ''' next by this enum's TotSize.
    ''' </summary>
    Enum MktSumm_FldReplyDet
        SeriesId = 0
        SeriesHigh = 4
        SeriesLow = 8
        SeriesPrevClose = 12
        SeriesClose = 16
        BaseChange = 20
        SeriesValHigh = 24
        SeriesValLow = 28
        SeriesVolume = 32
        SeriesTrade = 36
        PrevOpInt = 40
        OpInterest = 44
        SettPrice = 48
        OpIntValHigh = 52
        OpIntValLow = 56
        PrevOpIntValHigh = 60
        PrevOpIntValLow = 64
        TotSize = 52
    End Enum

    ''' <summary>
    ''' Same offsets as TradeFldReply.
    ''' </summary>
    Enum Trades_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' Same offsets as TradeFldReplyDet.
    ''' </summary>
    Enum Trades_FldReplyDet
        SeriresId = 0
        TradeId = 4
        Quantity = 8
        Price = 12
        ReasonId = 16
        TransactionId = 20
        TimeStamp = 36
        OrderTimeStamp = 44
        ClientCode = 52
        ClientType = 64
        ByeSellFlag = 65
        TransactType = 66
        Status = 67
        TotSize = 72
    End Enum
    ''' <summary>
    ''' Header for member trades, also used by Save_GrpTrades: a 4-byte count at 68, a length of 72
    ''' bytes and five records per packet.
    ''' </summary>
    Enum MemTrades_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 5
    End Enum
    ''' <summary>
    ''' A 76-byte trade record. Orderid is 16 bytes (20 to 36), TradeCode 7 bytes (36 to 43), the
    ''' two stamps 8 bytes each, ClientCode 12 bytes (59 to 71), and single-byte flags sit at 71, 72
    ''' and 73.
    ''' </summary>
    Enum MemTrades_FldReplyDet
        GroupId = 0
        SeriresId = 4
        TradeId = 8
        Quantity = 12
        Price = 16
        Orderid = 20
        TradeCode = 36
        TradeTimeStamp = 43
        OrderTimeStamp = 51
        ClientCode = 59
        ByeSellFlag = 71
        ClientType = 72
        TransactType = 73
        TotSize = 76
    End Enum
    ''' <summary>
    ''' Header for TM trades: a 4-byte count at 68, a length of 72 bytes and five records per
    ''' packet.
    ''' </summary>
    Enum TMTrades_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 5
    End Enum
    ''' <summary>
    ''' An 84-byte record laid out like MemTrades_FldReplyDet with a 7-byte TMCode added at 71,
    ''' which moves the three single-byte flags to 78, 79 and 80.
    ''' </summary>
    Enum TMTrades_FldReplyDet
        GroupId = 0
        SeriresId = 4
        TradeId = 8
        Quantity = 12
        Price = 16
        Orderid = 20
        TradeCode = 36
        TradeTimeStamp = 43
        OrderTimeStamp = 51
        ClientCode = 59
        TMCode = 71
        ByeSellFlag = 78
        ClientType = 79
        TransactType = 80
        TotSize = 84
    End Enum
    ''' <summary>
    ''' A larger 96-byte header. After the trader code it carries three bank amounts as High/Low
    ''' word pairs starting at 66, then the record count at 92. This is why Save_MarginCollRep reads
    ''' the count at 92 and starts at 96; each packet carries six records.
    ''' </summary>
    Enum MarginCollRep_FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        IntMargBankHigh = 66
        IntMargBankLow = 70
        MTMmarginBankHigh = 74
        MTMmarginBankLow = 78
        PremBankHigh = 82
        PremBankLow = 86
        Count = 92
        TotSize = 96
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' A 68-byte record of High/Low word pairs for MTM, internal and premium margin and collateral,
    ''' followed by a 12-byte EntityCode at 52 and a one-byte EntityType at 64.
    ''' </summary>
    Enum MarginCollRep_FldReplyDet
        GroupId = 0
        MTMMarginHigh = 4
        MTMMarginLow = 8
        MTMCollHigh = 12
        MTMCollLow = 16
        IntMarginHigh = 20
        IntMarginLow = 24
        IntMarginCollHigh = 28
        IntMarginCollLow = 32
        PremiumHigh = 36
        PremiumLow = 40
        PremiumCollHigh = 44
        PremiumCollLow = 48
        EntityCode = 52
        EntityType = 64
        TotSize = 68
    End Enum
#End Region

#Region " Form Procedures "
    ''' <summary>
    ''' Saves the window position and sets ExitFlag, so a DL_ wait loop that is still pumping
    ''' messages stops on its next pass instead of spinning after the form goes.
    ''' </summary>
    Private Sub frmMELMEVIA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
        ExitFlag = True
        ' The route object is added to the register in both Load and Shown, so both entries are taken out.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)

    End Sub

    ''' <summary>
    ''' Restores the saved position, subscribes the route object to RESP_Admin_SingleQ replies and
    ''' clears every status label before the form first appears.
    ''' </summary>
    Private Sub frmMELMEVIA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call setFormPosition(Me)
        UMSRouteObj.RegisterUMSType(Init.eUMSType.RESP_Admin_SingleQ)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        Call ResetLbls()
        ' TickSym has to hold its text before any download runs, because each DL_ routine copies
        ' it onto a label once its report is done.
        TickSym = "ü"
    End Sub

    ''' <summary>
    ''' Runs after Load. It registers the route object a second time, shows the idle image, then
    ''' reads the alert settings to choose the field delimiter and the global square-off flag.
    ''' </summary>
    Private Sub frmDownload_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim MyAlterMainDet As New Utility.AlertMainClass
        Dim MyAlterMainSett As New Utility.AlertMainSettingsClass

        PictureBox1.Image = My.Resources.MELMEVIA_Image1
        UMSRouteObj.RegisterUMSType(Init.eUMSType.RESP_Admin_SingleQ)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' ReadSettings must run before AltDet(0) is read, and only that first entry is used.
        MyAlterMainSett.ReadSettings()
        MyAlterMainDet = MyAlterMainSett.AltDet(0)
        ' Only the first comma-separated item counts: a value starting with Y, such as "Y,N",
        ' gives pipe-separated rows, and any other first item, such as "N,Y", gives commas.
        SeparatorStr = IIf(MyAlterMainDet.FlatFileDelimiters.Split(",")(0) = "Y", "|", ",")
        ' Same first-item rule for the failover setting: "Y" first sets gSquareOffFlag to True,
        ' anything else to False.
        gSquareOffFlag = IIf(MyAlterMainDet.FailoverAction.Split(",")(0) = "Y", True, False)
    End Sub

    ''' <summary>
    ''' Downloads the TMs' trades report and blocks until it is complete. Save_TMTrades runs on
    ''' every path except a failed send. It is given an empty array when no data came back or the
    ''' reply status is not success, so the day's file is still rewritten in those cases.
    ''' </summary>
    Private Sub DL_TMTrades()
        Dim SendArr() As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_TMTRADES
        Dim GetProdRep As Integer = eRepType.RESP_TMTRADES
        ' CurrReq must hold the expected reply type before dispatch, so that the arrival handler
        ' can recognise the message that ends this wait.
        CurrReq = GetProdRep
        lblTMTrades.BackColor = Color.Yellow
        lblTMTrades.Refresh()
        SendArr = GetSendArr(GetProdId)
        ' A Button serves only as a non-array marker. The loop treats Me.Tag turning into a byte
        ' array as a newly delivered packet, so Tag is set to this marker before sending and again
        ' after each packet is taken.
        Me.Tag = New Button
        ' Empties the shared receive buffer, so bytes left over from the previous report cannot be
        ' saved with this one.
        Init.SocketRcvArr = New Byte() {}

        ' The form itself is passed with the request and reply types. The result is compared with
        ' the request length, and any other value is treated as a transmission error.
        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get TM's Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Busy-wait with no timeout: each pass appends any packet found in Me.Tag and calls
            ' DoEvents, so that UI and message events, including UMSRouteObj_UMSArrived, can run
            ' and set ExitFlag.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ' First packet: ReDim Preserve on the still-unset array just creates one
                        ' of the packet's length, and the packet is copied in from index 0.
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ' Later packets grow the array by the packet length and are copied to its
                        ' end. For example, with 512 bytes held and a 512-byte packet, the array
                        ' becomes 1024 long and the copy starts at 1024 - 512 = 512.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' The bytes handed on are those in Init.SocketRcvArr, which replace the locally
            ' gathered buffer at this point.
            ReplyArr = SocketRcvArr
            ' An empty receive buffer is the no-data case. It is reported as processed and still
            ' produces a file.
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            ' Called once the wait ends, before the result is judged, on every path that reached
            ' the loop.
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                ' UpdateFBStatus displays the reply's status and also returns it; only a success
                ' result lets the received bytes reach the save.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblTMTrades.BackColor = Color.GreenYellow
                    lblTMTrades.Text = TickSym
                    lblTMTrades.Refresh()
                    Call Save_TMTrades(ReplyArr)
                Else
                    lblTMTrades.BackColor = Color.Red
                    lblTMTrades.Refresh()
                    ' ReDim with -1 leaves a zero-length array, so the save gets no record bytes
                    ' but still rewrites today's file.
                    ReDim ReplyArr(-1)
                    Call Save_TMTrades(ReplyArr)
                End If
            Else
                lblTMTrades.BackColor = Color.GreenYellow
                lblTMTrades.Text = TickSym
                lblTMTrades.Refresh()
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get TM's Trades Query Processed!")
                ReDim ReplyArr(-1)
                Call Save_TMTrades(ReplyArr)
            End If
        Else
            ' Fewer bytes were sent than requested: the label turns red, and both the wait and the
            ' save are skipped, so any earlier file for the day is left as it was.
            lblTMTrades.BackColor = Color.Red
            lblTMTrades.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Builds today's TM trades file: seven header lines, then one delimited line per 84-byte
    ''' record read after the 72-byte header, then the count of lines written is shown.
    ''' </summary>
    Private Sub Save_TMTrades(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Dim ReptType As String

        ' The file name is TM, then the trade id for the current server, the two-digit day, a dot
        ' and the first three letters of the month name. Trade id 123 on day 5 of March gives
        ' TM12305.Mar under English month names, and a second run on the same day overwrites that
        ' file.
        Filename = "TM" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        ' Header lines: a marker line, the report title, the current date and time, the member and
        ' trader ids, then the fixed Query and 99999 lines and a dashed line, after which the data
        ' rows start.
        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///TMs' Trades" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        ' Uses the Def_ ids on the production server and the TDef_ ids on any other server type.
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        ' GetDLRows reads the row count from offset 68 of the first header. BytesProcessed then
        ' points at the first record, just past the 72-byte header.
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        ' Each pass formats one record. The columns are TM code, group id, trade code, product
        ' name, the fixed CF, series id, series code, buy/sell, quantity, price, client code,
        ' client type, trade id, trade date and time, order date and time, order id and
        ' transaction type.
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            str = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TMCode, 7)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.GroupId, 4).ToString & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TradeCode, 7)) & SeparatorStr

            ' The product name is found through the series: series id, then product id, then name.
            str = str & GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.SeriresId, 4))) & SeparatorStr

            str = str & "CF" & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.SeriresId, 4).ToString & SeparatorStr

            str = str & GetSeriesCode(GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.SeriresId, 4)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.ByeSellFlag, 1)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.Quantity, 4).ToString & SeparatorStr
            ' Price arrives in hundredths and is always printed with two decimals, so 12345
            ' becomes 123.45 and 100 becomes 1.00.
            str = str & Format(((GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.Price, 4)) / 100), "###########0.00") & SeparatorStr  'Price
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.ClientCode, 12)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.ClientType, 1)).ToString & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TradeId, 4).ToString & SeparatorStr
            ' The decoded stamp is split at a fixed position: characters 1 to 11 are the date and
            ' character 12 onward the time. A trimmed date of 00-00-0000 is replaced by today's
            ' date as DD-MM-YYYY, so day 7 of month 3 gives 07-03 followed by the four-digit year.
            ReptType = Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TradeTimeStamp, 8), False), 1, 11)
            If ReptType.Trim.Equals("00-00-0000") Then
                str = str & Format(Now.Day, "00") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Year, "0000") & SeparatorStr 'Date - DD-MM-YYYY
            Else
                str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TradeTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            End If
            ' The time part is taken from the same stamp, decoded again, from character 12 onward.
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TradeTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS

            ' The order stamp gets the same zero-date substitution as the trade stamp above.
            ReptType = Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.OrderTimeStamp, 8), False), 1, 11)
            If ReptType.Trim.Equals("00-00-0000") Then
                str = str & Format(Now.Day, "00") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Year, "0000") & SeparatorStr 'Date - DD-MM-YYYY
            Else
                str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.OrderTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            End If
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.OrderTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.Orderid, 16)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TMTrades_FldReplyDet.TransactType, 1)).ToString & vbCrLf
            sb.Append(str)
            ' Moves to the next record, 84 bytes further on.
            BytesProcessed = BytesProcessed + TMTrades_FldReplyDet.TotSize    'TotSize = 84 (for TMTrades)  
            ' Every fifth record ends a packet, and the next packet starts with the 72-byte header
            ' again. The offset therefore jumps to (rows / 5) × RepPacketSize + 72, which is one
            ' packet plus 72 after row 5 and two packets plus 72 after row 10. The division is
            ' exact because the Mod test has just found no remainder.
            If rowsProcessed Mod TMTrades_FldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / TMTrades_FldReply.PacketRepCount) * Init.RepPacketSize) + TMTrades_FldReply.TotSize
            End If
            TotalLinesAdded = TotalLinesAdded + 1
        Next

        ' Overwrites the file (append is False) in the EXPORT folder that btnQuery_Click created.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        ' No record is skipped here, so the line count equals the row count.
        lblTMTrades_NO.Text = TotalLinesAdded.ToString
    End Sub
    ''' <summary>
    ''' Downloads the member trades report with the same send, wait and save sequence as
    ''' DL_TMTrades, driving lblMemberTrades and Save_MemTrades.
    ''' </summary>
    Private Sub DL_MemTrades()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_MEMBERTRADES
        Dim GetProdRep As Integer = eRepType.RESP_MEMBERTRADES
        ' The reply type is stored before sending, so that only the message carrying this number
        ' at offset 24 ends the wait.
        CurrReq = GetProdRep
        lblMemberTrades.BackColor = Color.Yellow
        lblMemberTrades.Refresh()
        SendArr = GetSendArr(GetProdId)
        ' Resets the non-array marker and the shared buffer, so the loop below sees only packets
        ' for this request.
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Member's Trade Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Stays in this loop until ExitFlag is set; DoEvents keeps the form responsive and
            ' lets the arrival event fire.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' From here on the data comes from the shared receive buffer, and its length alone
            ' decides whether anything arrived.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblMemberTrades.BackColor = Color.GreenYellow
                    lblMemberTrades.Text = TickSym
                    lblMemberTrades.Refresh()
                    Call Save_MemTrades(ReplyArr)
                Else
                    lblMemberTrades.BackColor = Color.Red
                    lblMemberTrades.Refresh()
                    ' Status other than success: an empty array is saved, so today's member-trades
                    ' file is still rewritten.
                    ReDim ReplyArr(-1)
                    Call Save_MemTrades(ReplyArr)
                End If
            Else
                lblMemberTrades.BackColor = Color.GreenYellow
                lblMemberTrades.Text = TickSym
                lblMemberTrades.Refresh()
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Member's Trade Query Processed!")
                ReDim ReplyArr(-1)
                Call Save_MemTrades(ReplyArr)
            End If
        Else
            lblMemberTrades.BackColor = Color.Red
            lblMemberTrades.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the member trades file (prefix M): the header block, then one line per 76-byte
    ''' record, five records per packet.
    ''' </summary>
    Private Sub Save_MemTrades(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Dim ReptType As String

        ' Same naming rule as the other reports with prefix M, for example M12305.Mar for trade id
        ' 123 on day 5 of March.
        Filename = "M" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Member's Trades" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        ' The columns are group id, trade code, product name, CF, series id, series code,
        ' buy/sell, quantity, price, client code, client type, trade id, trade date, trade time,
        ' order date, order time, order id and transaction type.
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            str = GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.GroupId, 4).ToString & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.TradeCode, 7)) & SeparatorStr

            str = str & GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.SeriresId, 4))) & SeparatorStr
            str = str & "CF" & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.SeriresId, 4).ToString & SeparatorStr

            str = str & GetSeriesCode(GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.SeriresId, 4)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.ByeSellFlag, 1)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.Quantity, 4).ToString & SeparatorStr
            ' Price in hundredths is printed with no fixed decimal count: 12345 gives 123.45 but
            ' 12300 gives 123.
            str = str & (GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.Price, 4) / 100).ToString & SeparatorStr  'Price
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.ClientCode, 12)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.ClientType, 1)) & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.TradeId, 4).ToString & SeparatorStr

            ' Unlike the order stamp below, the trade date is written as decoded, with no
            ' 00-00-0000 substitution.
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.TradeTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.TradeTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS

            ReptType = Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.OrderTimeStamp, 8), False), 1, 11)
            If ReptType.Trim.Equals("00-00-0000") Then
                str = str & Format(Now.Day, "00") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Year, "0000") & SeparatorStr 'Date - DD-MM-YYYY
            Else
                str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.OrderTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            End If
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.OrderTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.Orderid, 16)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTrades_FldReplyDet.TransactType, 1)) & vbCrLf

            sb.Append(str)
            TotalLinesAdded = TotalLinesAdded + 1
            ' Moves 76 bytes to the next record within the packet.
            BytesProcessed = BytesProcessed + MemTrades_FldReplyDet.TotSize   'TotSize = 76 (for MemTrades)  

            ' After rows 5, 10 and so on, the offset becomes (rows / 5) × RepPacketSize + 72,
            ' which skips the next packet's header.
            If rowsProcessed Mod MemTrades_FldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / MemTrades_FldReply.PacketRepCount) * Init.RepPacketSize) + MemTrades_FldReply.TotSize
            End If
        Next

        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)


        lblMemberTrades_NO.Text = TotalLinesAdded.ToString
    End Sub
    ''' <summary>
    ''' Downloads group trades. btnQuery_Click calls it only when Init.GrpAdminFlag is Y. When no
    ''' data arrives, the success message is shown before the label turns green.
    ''' </summary>
    Private Sub DL_GrpTrades()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_GROUP_TRADES
        Dim GetProdRep As Integer = eRepType.RESP_GROUP_TRADES
        ' The reply type is stored for the arrival handler before the request goes out.
        CurrReq = GetProdRep
        lblGroupTrades.BackColor = Color.Yellow
        lblGroupTrades.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Group Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Waits until ExitFlag is set, appending any packet placed in Me.Tag on each pass.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' The saved bytes come from Init.SocketRcvArr, and an empty buffer counts as no data.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblGroupTrades.BackColor = Color.GreenYellow
                    lblGroupTrades.Text = TickSym
                    lblGroupTrades.Refresh()
                    Call Save_GrpTrades(ReplyArr)
                Else
                    lblGroupTrades.BackColor = Color.Red
                    lblGroupTrades.Refresh()
                    ' Status other than success: the group file is rewritten from an empty array.
                    ReDim ReplyArr(-1)
                    Call Save_GrpTrades(ReplyArr)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Group Trades Query Processed!")

                lblGroupTrades.BackColor = Color.GreenYellow
                lblGroupTrades.Text = TickSym
                lblGroupTrades.Refresh()
                ReDim ReplyArr(-1)
                Call Save_GrpTrades(ReplyArr)
            End If
        Else
            lblGroupTrades.BackColor = Color.Red
            lblGroupTrades.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the group trades file (prefix G) using the member-trades record layout. Unlike the
    ''' other Save_ routines, it computes each record's offset from the row number instead of
    ''' stepping it.
    ''' </summary>
    Private Sub Save_GrpTrades(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Dim BytesProcessed, BlockNo, BlockStartBytes As Integer
        Filename = "G" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Group Trades" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            BlockNo = Int((rowsProcessed - 1) / MemTrades_FldReply.PacketRepCount) '5 is the max no. of recs
            ' Offset = block × 512 + position within the block × 76 + the 72 header bytes. Row 3
            ' gives 0 + 2 × 76 + 72 = 224 and row 6 gives 512 + 0 + 72 = 584. The packet size is
            ' written here as the literal 512.
            BlockStartBytes = (BlockNo * 512) + (((rowsProcessed - 1) - (BlockNo * MemTrades_FldReply.PacketRepCount)) * MemTrades_FldReplyDet.TotSize) + MemTrades_FldReply.TotSize

            str = GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.GroupId, 4).ToString & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.TradeCode, 7)) & SeparatorStr

            str = str & GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.SeriresId, 4))) & SeparatorStr
            str = str & "CF" & SeparatorStr
            str = str & GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.SeriresId, 4).ToString & SeparatorStr

            str = str & GetSeriesCode(GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.SeriresId, 4)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.ByeSellFlag, 1)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.Quantity, 4).ToString & SeparatorStr
            ' Price is divided by 100 and printed without fixed decimals, so 12300 gives 123.
            str = str & (GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.Price, 4) / 100).ToString & SeparatorStr  'Price
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.ClientCode, 12)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.ClientType, 1)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.TradeId, 4).ToString & SeparatorStr

            ' Trade date and time are split at character 12 of the decoded stamp, with no
            ' zero-date substitution.
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.TradeTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.TradeTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS

            ' An order date of 00-00-0000 is replaced by today's date in DD-MM-YYYY.
            Dim ReptType As String = Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.OrderTimeStamp, 8), False), 1, 11)
            If ReptType.Trim.Equals("00-00-0000") Then
                str = str & Format(Now.Day, "00") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Year, "0000") & SeparatorStr 'Date - DD-MM-YYYY
            Else
                str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.OrderTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            End If
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.OrderTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.Orderid, 16)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BlockStartBytes + MemTrades_FldReplyDet.TransactType, 1)) & vbCrLf

            sb.Append(str)
            ' Every row is written, so this count matches the row count.
            TotalLinesAdded = TotalLinesAdded + 1
        Next

        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblGroupTrades_NO.Text = TotalLinesAdded.ToString
    End Sub
    ''' <summary>
    ''' Downloads member orders for group 1 only. Besides the arrival handler, it also stops waiting
    ''' by itself when the reply gathered so far is a bare header with a zero count.
    ''' </summary>
    Private Sub DL_MemOrders()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_MEMBER_ORDERS
        Dim GetProdRep As Integer = eRepType.RESP_MEMBER_ORDERS
        ' Stored before dispatch so that the arrival handler can match the closing message to this
        ' request.
        CurrReq = GetProdRep
        lblMemberOrders.BackColor = Color.Yellow
        lblMemberOrders.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Member's Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Waits for packets in Me.Tag until ExitFlag is set by the handler, by the empty-reply
            ' check below, or by closing.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                    ' A reply of exactly 72 bytes is one header with no records. If the 2-byte
                    ' value at offset 68 is 0, the wait ends here at once.
                    If ReplyArr.GetLength(0) = 72 Then
                        If GetNumber(ReplyArr, 68, 2) = 0 Then
                            ExitFlag = True
                        End If
                    End If
                End If
                Application.DoEvents()
            End While
            ' The saved data is the shared buffer, and its length decides between the data and
            ' no-data branches.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblMemberOrders.BackColor = Color.GreenYellow
                    lblMemberOrders.Text = TickSym
                    lblMemberOrders.Refresh()
                    Call Save_MemOrder(ReplyArr)
                Else
                    lblMemberOrders.BackColor = Color.Red
                    lblMemberOrders.Refresh()
                    ' Status other than success: Save_MemOrder gets an empty array and still
                    ' rewrites the day's MO file.
                    ReDim ReplyArr(-1)
                    Call Save_MemOrder(ReplyArr)
                End If
            Else
                lblMemberOrders.BackColor = Color.GreenYellow
                lblMemberOrders.Text = TickSym
                lblMemberOrders.Refresh()
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Member's Order Query Processed!")
                ReDim ReplyArr(-1)
                Call Save_MemOrder(ReplyArr)
            End If
        Else
            lblMemberOrders.BackColor = Color.Red
            lblMemberOrders.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the member orders file (prefix MO): one line per 92-byte record, four records per
    ''' packet.
    ''' </summary>
    Private Sub Save_MemOrder(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Filename = "MO" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Member's Orders" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72

        ' The columns are group id, trader code, product name, CF, series id, series code,
        ' buy/sell, original quantity, price, protection, duration, number of days, action code,
        ' client code, client type, order date and time, order id and transaction type.
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            str = GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.GroupId, 4).ToString & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.TraderCode, 7)) & SeparatorStr

            ' Here the product name comes from the record's own ProductId, not from the series as
            ' in the trade files.
            str = str & GetProductName(GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.ProductId, 4)) & SeparatorStr

            str = str & "CF" & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.SeriresId, 4).ToString & SeparatorStr

            str = str & GetSeriesCode(GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.SeriresId, 4)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.ByeSellFlag, 1)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.OrgQuantity, 4).ToString & SeparatorStr
            str = str & (GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.Price, 4) / 100).ToString & SeparatorStr  'Price

            ' Protection is also in hundredths, so 250 prints as 2.5.
            str = str & (GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.Protection, 4) / 100).ToString & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.Duration, 3)) & SeparatorStr
            ' NoOfDays is read as a 2-byte number.
            str = str & GetNumber(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.NoOfDays, 2).ToString & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.ActionCd, 1)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.ClientCode, 12)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.ClientType, 1)) & SeparatorStr

            ' An order date of 00-00-0000 is replaced by today's date in DD-MM-YYYY.
            Dim ReptType As String = Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.TimeStamp, 8), False), 1, 11)
            If ReptType.Trim.Equals("00-00-0000") Then
                str = str & Format(Now.Day, "00") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Year, "0000") & SeparatorStr 'Date - DD-MM-YYYY
            Else
                str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.TimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            End If
            str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.TimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.OrderId, 16)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemOrders_FldReplyDet.TransType, 1)) & vbCrLf

            sb.Append(str)
            TotalLinesAdded = TotalLinesAdded + 1
            BytesProcessed = BytesProcessed + MemOrders_FldReplyDet.TotSize    'TotSize = 92 (for MemOrders)  
            ' After every fourth record the offset moves to (rows / 4) × RepPacketSize + 72; after
            ' row 4 that is one packet plus the 72-byte header.
            If rowsProcessed Mod MemOrders_FldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / MemOrders_FldReply.PacketRepCount) * Init.RepPacketSize) + MemOrders_FldReply.TotSize    'PacketRepCount = 4 / TotSize = 72
            End If
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblMemberOrders_NO.Text = TotalLinesAdded.ToString
    End Sub
    ''' <summary>
    ''' Downloads the market summary, which runs for every group, using the same send, wait and save
    ''' flow.
    ''' </summary>
    Private Sub DL_MktSumm()
        Dim SendArr() As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_MKT_SUMM
        Dim GetProdRep As Integer = eRepType.RESP_MKT_SUMM
        ' The reply type is stored for the arrival handler before the request is dispatched.
        CurrReq = GetProdRep
        lblMarketSummary.BackColor = Color.Yellow
        lblMarketSummary.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Market Summary Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Packets are appended from Me.Tag until ExitFlag is set; DoEvents lets the arrival
            ' event run.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' The data comes from the shared receive buffer, and an empty buffer is the no-data
            ' case.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblMarketSummary.BackColor = Color.GreenYellow
                    lblMarketSummary.Text = TickSym
                    lblMarketSummary.Refresh()
                    Call Save_MktSumm(ReplyArr)
                Else
                    lblMarketSummary.BackColor = Color.Red
                    lblMarketSummary.Refresh()
                    ' Status other than success: the MKT file is rewritten from an empty array.
                    ReDim ReplyArr(-1)
                    Call Save_MktSumm(ReplyArr)
                End If
            Else
                lblMarketSummary.BackColor = Color.GreenYellow
                lblMarketSummary.Text = TickSym
                lblMarketSummary.Refresh()
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Market Summary Query Processed!")
                ReDim ReplyArr(-1)
                Call Save_MktSumm(ReplyArr)
            End If
        Else
            lblMarketSummary.BackColor = Color.Red
            lblMarketSummary.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the market summary file: one line per record, eight records per packet, stepping 52
    ''' bytes between records.
    ''' </summary>
    Private Sub Save_MktSumm(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        ' The name is MKT plus the day and month with no trade id, for example MKT05.Mar on day 5
        ' of March.
        Filename = "MKT" & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Market Summary" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            Dim lExecTme, lExecTmeD, lExecTmeDecimal As Double
            ' Traded value arrives split across two words and is rebuilt as high × 10,000,000 +
            ' low, so high 3 and low 4,500,000 give 34,500,000.
            lExecTme = GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesValHigh, 4)
            lExecTmeD = GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesValLow, 4)
            lExecTmeDecimal = (lExecTme * 10000000) + lExecTmeD

            ' ProdId holds the series id read from SeriesId; the product id is then derived from
            ' it with GetProductIdfromSeriesId.
            Dim ProdId As Integer = GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesId, 4)
            Dim prodType As Integer = GetProductIdfromSeriesId(ProdId)
            str = GetProductName(prodType) & SeparatorStr
            str = str & "CF" & SeparatorStr
            str = str & ProdId.ToString & SeparatorStr
            str = str & GetSeriesCode(ProdId) & SeparatorStr
            ' lLTP is loaded from SeriesPrevClose, and lLTQ below from SeriesClose, both in
            ' hundredths.
            Dim lLTP As Decimal = GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesPrevClose, 4) / 100
            str = str & lLTP.ToString & SeparatorStr
            str = str & (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesHigh, 4) / 100).ToString & SeparatorStr
            str = str & (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesLow, 4) / 100).ToString & SeparatorStr
            Dim tradeno As Integer = GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesTrade, 4)
            Dim lLTQ As Decimal = GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesClose, 4) / 100
            str = str & lLTQ.ToString & SeparatorStr
            ' A zero settlement price prints as "-"; a non-zero one is written as read, not
            ' divided by 100.
            If GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SettPrice, 4) = 0 Then
                str = str & "-" & SeparatorStr
            Else
                str = str & (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SettPrice, 4)).ToString & SeparatorStr
            End If

            str = str & GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesVolume, 4).ToString & SeparatorStr

            str = str & lExecTmeDecimal.ToString & SeparatorStr 'Traded Value
            str = str & (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.SeriesTrade, 4)).ToString & SeparatorStr

            ' Change column: when the close is positive it is close minus previous close, so 102.5
            ' - 100 gives 2.5. Otherwise the close itself, for example 0, is written.
            If lLTQ > 0 Then
                str = str & (lLTQ - lLTP).ToString & SeparatorStr 'Advace / Decline.
            Else
                str = str & lLTQ.ToString & SeparatorStr 'Advace / Decline.
            End If

            str = str & (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.PrevOpInt, 4)).ToString & SeparatorStr 'PREV OPEN INTEREST.
            str = str & (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.OpInterest, 4)).ToString & SeparatorStr 'CURR OPEN INTEREST.

            ' Open-interest change = current minus previous, so 1200 - 1000 gives 200. It is the
            ' last column and ends the line.
            str = str & Val((GetNumber(ReplyArr, BytesProcessed + (MktSumm_FldReplyDet.OpInterest), 4) - (GetNumber(ReplyArr, BytesProcessed + MktSumm_FldReplyDet.PrevOpInt, 4)))).ToString & vbCrLf

            sb.Append(str)
            TotalLinesAdded = TotalLinesAdded + 1
            BytesProcessed = BytesProcessed + MktSumm_FldReplyDet.TotSize    'TotSize = 52 (for MktSumm)  
            ' After every eighth record the offset jumps to (rows / 8) × RepPacketSize + 72, the
            ' first record of the next packet.
            If rowsProcessed Mod MktSumm_FldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / MktSumm_FldReply.PacketRepCount) * Init.RepPacketSize) + MktSumm_FldReply.TotSize
            End If

        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblMarketSummary_NO.Text = TotalLinesAdded.ToString
    End Sub

    ''' <summary>
    ''' Downloads the margin collection report for group 1. It uses the same flow, but its reply
    ''' header is 96 bytes, which Save_MarginCollRep accounts for.
    ''' </summary>
    Private Sub DL_MarginCollRep()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_MARGIN_COLLECT_REP
        Dim GetProdRep As Integer = eRepType.RESP_MARGIN_COLLECT_REP
        ' The reply type is stored before sending, so the arrival handler can match it.
        CurrReq = GetProdRep
        lblMarginColl.BackColor = Color.Yellow
        lblMarginColl.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Margin Collection Reporting Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False

            ' Packets are appended from Me.Tag until ExitFlag is set by the matching arrival or by
            ' closing.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' The data comes from the shared receive buffer, and its length decides between the
            ' data and no-data paths.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblMarginColl.BackColor = Color.GreenYellow
                    lblMarginColl.Text = TickSym
                    lblMarginColl.Refresh()
                    Call Save_MarginCollRep(ReplyArr)
                Else
                    lblMarginColl.BackColor = Color.Red
                    lblMarginColl.Refresh()
                    ' Status other than success: an empty array is saved, so the L file is still
                    ' rewritten.
                    ReDim ReplyArr(-1)
                    Call Save_MarginCollRep(ReplyArr)
                End If
            Else
                lblMarginColl.BackColor = Color.GreenYellow
                lblMarginColl.Text = TickSym
                lblMarginColl.Refresh()
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Margin Collection Reporting Query Processed!")
                ReDim ReplyArr(-1)
                Call Save_MarginCollRep(ReplyArr)
            End If
        Else
            lblMarginColl.BackColor = Color.Red
            lblMarginColl.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the margin collection file (prefix L) from 68-byte records, six per packet, after a
    ''' 96-byte header. Reading a negative MTM low word inverts bytes in ReplyArr, which is passed
    ''' ByRef, so the caller's array changes too.
    ''' </summary>
    Private Sub Save_MarginCollRep(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Filename = "L" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Margin Collection Reporting" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        ' The count is read at 92 and the first record starts at 96, following
        ' MarginCollRep_FldReply instead of the 68/72 pair used by the other reports.
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 92)
        Dim BytesProcessed As Integer = 96
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            If AreAll255(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.GroupId, 3) = False Then
                ' The columns are entity code, entity type, group id, MTM value, 0.00, MTM
                ' shortfall, internal margin negated, internal margin, 0.00, premium, 0.00, 0.00
                ' and the member code.
                str = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.EntityCode, 12)) & SeparatorStr
                str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.EntityType, 1)) & SeparatorStr

                str = str & GetNumber(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.GroupId, 4).ToString & SeparatorStr
                ' High word of the MTM amount, read with GetNumberBoth and scaled by 1/10.
                Dim lareaIss As Double = GetNumberBoth(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginHigh, 4) / 10
                Dim lTime As Double
                ' A first low-word byte of 255 is handled as a negative two's-complement value.
                ' All four bytes are inverted in place and the value becomes -(n + 1) / 10, so an
                ' inverted reading of 9 gives -1.0.
                If ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 0) = 255 Then
                    ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 0) = 255 - ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 0)
                    ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 1) = 255 - ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 1)
                    ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 2) = 255 - ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 2)
                    ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 3) = 255 - ReplyArr(BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow + 3)
                    lTime = (-1 * (GetNumber(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow, 4) + 1)) / 10
                Else
                    lTime = GetNumber(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.MTMMarginLow, 4) / 10
                End If
                Dim lValue As Double
                ' Combined as high × 10,000,000 plus the low part. For a negative high the low
                ' part is subtracted, which adds to the magnitude: high -2 with low 3 gives
                ' -20,000,003.
                If lareaIss = 0 Then
                    lValue = Val(lareaIss) * 10000000 + Val(lTime)
                Else
                    If lareaIss > 0 Then
                        lValue = Val(lareaIss) * 10000000 + Val(lTime)
                    Else
                        lValue = Val(lareaIss) * 10000000 - Val(lTime)
                    End If
                End If
                ' Printed with two decimals, for example -20000003.00.
                str = str & Format(lValue, "#0.00") & SeparatorStr
                str = str & "0.00" & SeparatorStr
                ' The third column shows the absolute value only when MTM is negative, for example
                ' 20000003.00 for the value above, and 0.00 otherwise.
                str = str & IIf(lValue < 0, Format(Math.Abs(lValue), "#0.00"), "0.00") & SeparatorStr

                '''' INTERNAL MARGIN
                Dim lareaArea As Double = GetNumber(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.IntMarginCollHigh, 4) / 10
                ' Internal margin collateral is rebuilt from its two words, each scaled by 1/10,
                ' with no sign check on the low word. It is then written once negated and once as
                ' it is.
                Dim lTimeArea As Double = GetNumber(ReplyArr, BytesProcessed + MarginCollRep_FldReplyDet.IntMarginCollLow, 4) / 10
                lValue = Val(Val(lareaArea) * 10000000 + Val(lTimeArea))
                str = str & Format((lValue * (-1)), "#0.00") & SeparatorStr
                str = str & Format(lValue, "#0.00") & SeparatorStr
                str = str & "0.00" & SeparatorStr

                'PREMIUM MARGIN
                Dim lareaMark As Double = 0
                ' Both premium parts are fixed at zero, so the premium column always prints 0.00.
                Dim lTimeMark As Double = 0

                str = str & Format(Val(Val(lareaMark) * 10000000 + Val(lTimeMark)), "#0.00") & SeparatorStr
                str = str & "0.00" & SeparatorStr
                str = str & "0.00" & SeparatorStr

                ' Each line ends with Init.MemberCd instead of a separator.
                str = str & Init.MemberCd & vbCrLf

                sb.Append(str)
                TotalLinesAdded = TotalLinesAdded + 1
            End If

            ' Records are 68 bytes apart, and the offset advances whether or not a line was
            ' written.
            BytesProcessed = BytesProcessed + 68  'totsize = 68 (for Margin) 
            If rowsProcessed Mod MarginCollRep_FldReply.PacketRepCount = 0 Then
                BytesProcessed = BytesProcessed + 96
                ' After every sixth record the offset is set to (rows / 6) × RepPacketSize + 96,
                ' the first record after the next 96-byte header.
                BytesProcessed = ((rowsProcessed / MarginCollRep_FldReply.PacketRepCount) * Init.RepPacketSize) + 96 '96 is the size of header

            End If

        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblMarginColl_NO.Text = TotalLinesAdded.ToString
    End Sub

    ''' <summary>
    ''' Downloads member turnover for group 1, using the same send, wait and save flow with
    ''' Save_MemTO.
    ''' </summary>
    Private Sub DL_MemTO()
        Dim SendArr() As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_MEMBER_TUR_OVER
        Dim GetProdRep As Integer = eRepType.RESP_MEMBER_TUR_OVER
        ' Stored for the arrival handler before the request goes out.
        CurrReq = GetProdRep
        lblMemberTO.BackColor = Color.Yellow
        lblMemberTO.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Member Turn Over Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Waits for packets in Me.Tag until ExitFlag is set, pumping events with DoEvents.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' Data is taken from the shared buffer, and an empty buffer means nothing came back.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblMemberTO.BackColor = Color.GreenYellow
                    lblMemberTO.Text = TickSym
                    lblMemberTO.Refresh()
                    Call Save_MemTO(ReplyArr)
                Else
                    lblMemberTO.BackColor = Color.Red
                    lblMemberTO.Refresh()
                    ' Status other than success: the TO file is rewritten from an empty array.
                    ReDim ReplyArr(-1)
                    Call Save_MemTO(ReplyArr)
                End If
            Else
                lblMemberTO.BackColor = Color.GreenYellow
                lblMemberTO.Text = TickSym
                lblMemberTO.Refresh()
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Member Turn Over Processed!")
                ReDim ReplyArr(-1)
                Call Save_MemTO(ReplyArr)
            End If
        Else
            lblMemberTO.BackColor = Color.Red
            lblMemberTO.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the turnover file (prefix TO): one line per 52-byte record, eight records per packet.
    ''' The trade fee's low word is sign-checked and may be inverted in place in ReplyArr, which is
    ''' passed ByRef.
    ''' </summary>
    Private Sub Save_MemTO(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Dim ClntType As String
        Filename = "TO" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Member Turnover" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            ClntType = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClientType, 1))
            If ClntType <> "R" Then
                str = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClientCode, 12)) & SeparatorStr
                str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClientType, 1)) & SeparatorStr

                ClntType = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClientType, 1))
                ' Group id is written only when AreAll255 returns False for the record's first
                ' four bytes, the GroupId word; otherwise the column is blank.
                If AreAll255(ReplyArr, BytesProcessed, 4) = False Then
                    str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.GroupId, 4).ToString & SeparatorStr
                Else
                    str = str & " " & SeparatorStr
                End If

                str = str & GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.SeriresId, 4))) & SeparatorStr
                str = str & "CF" & SeparatorStr
                str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.SeriresId, 4).ToString & SeparatorStr

                str = str & GetSeriesCode(GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.SeriresId, 4)).ToString & SeparatorStr

                ' Confirmed quantity appears only for client type I; every other type shows 0.
                If ClntType = "I" Then
                    str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ConfQty, 4).ToString & SeparatorStr
                Else
                    str = str & "0" & SeparatorStr
                End If
                str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.UnConfQty, 4).ToString & SeparatorStr
                str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.CloseQty, 4).ToString & SeparatorStr

                ' High word of the trade fee, in hundredths.
                Dim lareatrade As Double = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.TradeFeehigh, 4) / 100
                Dim lTimetrade As Double
                ' Here the last byte of the low word is the one tested for 255. If it matches, the
                ' four bytes are inverted in place and the part becomes -(n + 1) / 100, so an
                ' inverted reading of 99 gives -1.00.
                If ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 3) = 255 Then
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 0) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 0)
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 1) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 1)
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 2) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 2)
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 3) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 3)
                    lTimetrade = (-1 * (GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.TradeFeeLow, 4) + 1)) / 100
                Else
                    lTimetrade = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.TradeFeeLow, 4) / 100
                End If
                ' Trade fee = high × 10,000,000 + low, so 1.5 and 25 give 15,000,025.
                str = str & Val(((Val(lareatrade) * 10000000) + Val(lTimetrade))).ToString & SeparatorStr
                Dim lareaclear As Double = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClearingFeeHigh, 4) / 100
                ' The clearing fee's low word is used as read, with no sign check.
                Dim lTimeclear As Double = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClearingFeeLow, 4) / 100


                str = str & Val(((Val(lareaclear) * 10000000) + Val(lTimeclear))).ToString & vbCrLf

                sb.Append(str)
                TotalLinesAdded = TotalLinesAdded + 1
            Else
                ' R rows: client code and type, then five blank columns, then the same quantity
                ' and fee columns as other rows.
                str = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClientCode, 12)) & SeparatorStr
                str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClientType, 1)) & SeparatorStr
                str = str & " " & SeparatorStr
                str = str & " " & SeparatorStr
                str = str & " " & SeparatorStr
                str = str & " " & SeparatorStr
                str = str & " " & SeparatorStr
                If ClntType = "I" Then
                    str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ConfQty, 4).ToString & SeparatorStr
                Else
                    str = str & "0" & SeparatorStr
                End If
                str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.UnConfQty, 4).ToString & SeparatorStr
                str = str & GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.CloseQty, 4).ToString & SeparatorStr

                Dim lareatrade As Double = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.TradeFeehigh, 4) / 100
                Dim lTimetrade As Double
                If ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 3) = 255 Then
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 0) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 0)
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 1) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 1)
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 2) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 2)
                    ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 3) = 255 - ReplyArr(BytesProcessed + MemTO_FldReplyDet.TradeFeeLow + 3)
                    lTimetrade = (-1 * (GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.TradeFeeLow, 4) + 1)) / 100
                Else
                    lTimetrade = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.TradeFeeLow, 4) / 100
                End If
                str = str & Val(((Val(lareatrade) * 10000000) + Val(lTimetrade))).ToString & SeparatorStr
                Dim lareaclear As Double = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClearingFeeHigh, 4) / 100
                Dim lTimeclear As Double = GetNumber(ReplyArr, BytesProcessed + MemTO_FldReplyDet.ClearingFeeLow, 4) / 100
                str = str & Val(((Val(lareaclear) * 10000000) + Val(lTimeclear))).ToString & vbCrLf

                sb.Append(str)
                TotalLinesAdded = TotalLinesAdded + 1
            End If
            ' Records are 52 bytes apart; after every eighth record the offset jumps to (rows / 8)
            ' × RepPacketSize + 72.
            BytesProcessed = BytesProcessed + 52
            If rowsProcessed Mod MemTO_FldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / MemTO_FldReply.PacketRepCount) * Init.RepPacketSize) + 72
            End If
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblMemberTO_NO.Text = TotalLinesAdded.ToString
    End Sub

    ''' <summary>
    ''' Downloads collateral status for group 1. Unlike most of the downloads, it writes the file
    ''' before turning the label green, so an exception while saving leaves the label yellow.
    ''' </summary>
    Private Sub DL_CollStatus()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_COLL_RPT
        Dim GetProdRep As Integer = eRepType.RESP_COLL_RPT
        ' The reply type is stored before dispatch, so that the arrival handler can end this wait.
        CurrReq = GetProdRep
        lblCollStatus.BackColor = Color.Yellow
        lblCollStatus.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Collateral Status Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Appends packets from Me.Tag until ExitFlag is set.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' The data comes from the shared receive buffer, and its length picks the branch
            ' below.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call Save_CollStatus(ReplyArr)
                    lblCollStatus.BackColor = Color.GreenYellow
                    lblCollStatus.Text = TickSym
                    lblCollStatus.Refresh()
                Else
                    lblCollStatus.BackColor = Color.Red
                    lblCollStatus.Refresh()
                    ' Status other than success: the CS file is rewritten from an empty array.
                    ReDim ReplyArr(-1)
                    Call Save_CollStatus(ReplyArr)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Collateral Status Query Processed!")
                ReDim ReplyArr(-1)
                Call Save_CollStatus(ReplyArr)
                lblCollStatus.BackColor = Color.GreenYellow
                lblCollStatus.Text = TickSym
                lblCollStatus.Refresh()
            End If
        Else
            lblCollStatus.BackColor = Color.Red
            lblCollStatus.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the collateral status file (prefix CS): one line per 76-byte record, five records per
    ''' packet, with some columns filled according to the deposit type.
    ''' </summary>
    Private Sub Save_CollStatus(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Dim areaallocated, areaK As Double
        Dim CollType As String
        Filename = "CS" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Collateral Status Report" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            areaallocated = 0
            areaK = 0

            ' DepType decides the optional fields. S adds scrip code, dept code and quantity; F
            ' adds the bank code; any other type leaves those columns empty and writes 0 for
            ' quantity.
            CollType = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.DepType, 1))
            str = CollType & SeparatorStr
            If CollType = "S" Then
                str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.ScripCode, 8)) & SeparatorStr
            Else
                str = str & SeparatorStr
            End If
            If CollType = "S" Then
                str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.DeptCode, 6)) & SeparatorStr
            Else
                str = str & SeparatorStr
            End If
            ' Reference number as 17 characters, then claim and expiry dates as 10-character text,
            ' written as stored.
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.RefNo, 17)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.ClaimDate, 10)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.ExpDate, 10)) & SeparatorStr
            If CollType = "F" Then
                str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.BankCode, 6)) & SeparatorStr
            Else
                str = str & SeparatorStr
            End If

            If CollType = "S" Then
                str = str & GetNumber(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.Quantity, 4).ToString & SeparatorStr
            Else
                str = str & "0" & SeparatorStr
            End If

            ' Call value = (high/100 × 10,000,000 + low/100) × 10, so high 2 and low 500 give
            ' (200,000 + 5) × 10 = 2,000,050.
            areaallocated = GetNumber(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.CallValHigh, 4) / 100
            areaK = GetNumber(ReplyArr, BytesProcessed + CollStatus_FldReplyDet.CallValLow, 4) / 100
            str = str & (Val((Val(areaallocated) * 10000000 + Val(areaK)) * 10).ToString & vbCrLf)
            sb.Append(str)
            TotalLinesAdded = TotalLinesAdded + 1
            ' Records are 76 bytes apart; after every fifth record the offset jumps to (rows / 5)
            ' × RepPacketSize + 72.
            BytesProcessed = BytesProcessed + 76  'totsize = 76 (for collstatus) 
            If rowsProcessed Mod CollStatus_FldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / CollStatus_FldReply.PacketRepCount) * Init.RepPacketSize) + 72    'PacketRepCount = 5/TotSize = 72
            End If
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblCollStatus_NO.Text = TotalLinesAdded.ToString
    End Sub

    ''' <summary>
    ''' Downloads error rectifications for every group. A gathered reply of exactly 72 bytes ends
    ''' the wait, and no status message is set when no data arrives.
    ''' </summary>
    Private Sub DL_ErrRect()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean

        Dim GetProdId As Integer = eReqType.RQT_ERROR_RECTIFICATION
        Dim GetProdRep As Integer = eRepType.RESP_ERROR_RECTIFICATION
        ' The reply type is stored before sending, so the matching arrival can end the wait.
        CurrReq = GetProdRep
        lblErrorRect.BackColor = Color.Yellow
        lblErrorRect.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, GetProdId, GetProdRep, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get ErrRect Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                    ' Any gathered reply of exactly 72 bytes, a header with no records, ends the
                    ' wait without looking at the count.
                    If ReplyArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            ' The saved data is the shared buffer, and an empty one takes the no-data path.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(GetProdRep)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call Save_ErrRect(ReplyArr)
                    lblErrorRect.BackColor = Color.GreenYellow
                    lblErrorRect.Text = TickSym
                    lblErrorRect.Refresh()

                Else
                    lblErrorRect.BackColor = Color.Red
                    lblErrorRect.Refresh()
                    ' Status other than success: the E file is rewritten from an empty array.
                    ReDim ReplyArr(-1)
                    Call Save_ErrRect(ReplyArr)
                End If
            Else
                ReDim ReplyArr(-1)
                Call Save_ErrRect(ReplyArr)
                lblErrorRect.BackColor = Color.GreenYellow
                lblErrorRect.Text = TickSym
                lblErrorRect.Refresh()
            End If
        Else
            lblErrorRect.BackColor = Color.Red
            lblErrorRect.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the error rectifications file (prefix E) from 68-byte records laid out by
    ''' SubERTFldReplyDet, six per packet.
    ''' </summary>
    Private Sub Save_ErrRect(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Filename = "E" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Error Rectifications" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            str = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, BytesProcessed + SubERTFldReplyDet.SeriesId, 4))) & SeparatorStr
            str = str & "CF" & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + SubERTFldReplyDet.SeriesId, 4).ToString & SeparatorStr
            str = str & GetSeriesCode(GetNumber(ReplyArr, BytesProcessed + SubERTFldReplyDet.SeriesId, 4)) & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + SubERTFldReplyDet.Qty, 4).ToString & SeparatorStr
            str = str & Val(GetNumber(ReplyArr, BytesProcessed + SubERTFldReplyDet.Price, 4) / 100).ToString & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.BClienttype, 1)) & SeparatorStr


            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.BClientCode, 12)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.SClienttype, 1)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.SClientCode, 12)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.BStatus, 1)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.SStatus, 1)) & SeparatorStr

            ' Trade id is written as 16 characters of text, not as a number.
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.TradeId, 16)) & SeparatorStr


            ' The date takes the first 10 characters and the time 8 characters from position 12 of
            ' the decoded stamp, with no zero-date substitution.
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.TimeStamp, 8), False), 1, 10) & SeparatorStr
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + SubERTFldReplyDet.TimeStamp, 8), False), 12, 8) & vbCrLf

            sb.Append(str)
            TotalLinesAdded = TotalLinesAdded + 1
            ' Records are 68 bytes apart; after every sixth record the offset jumps to (rows / 6)
            ' × RepPacketSize + 72.
            BytesProcessed = BytesProcessed + 68  'totsize = 68 (for Errect) 
            If rowsProcessed Mod SubERTFldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / SubERTFldReply.PacketRepCount) * Init.RepPacketSize) + 72   'PacketRepCount = 6/TotSize = 72
            End If
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblErrorRect_No.Text = TotalLinesAdded.ToString
    End Sub

    ''' <summary>
    ''' Downloads trades for every group. It dispatches and removes the node with the enum values
    ''' directly, which are the same values held in GetProdId and GetProdRep.
    ''' </summary>
    Private Sub DL_Trades()
        Dim SendArr(11) As Byte
        Dim ReplyArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim result As Integer
        Dim NotFirstPkt As Boolean
        Dim DataRcvd As Boolean
        Dim GetProdId As Integer = eReqType.RQT_TRADE_REQ
        Dim GetProdRep As Integer = eRepType.RESP_TRADE_REQ
        ' The reply type is stored for the arrival handler before dispatch.
        CurrReq = GetProdRep
        lblTrades.BackColor = Color.Yellow
        lblTrades.Refresh()
        SendArr = GetSendArr(GetProdId)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        result = MITAREN_MsgBridge.DispatchMsg(SendArr, eReqType.RQT_TRADE_REQ, eRepType.RESP_TRADE_REQ, Me, False, True)

        If result = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            NotFirstPkt = False
            ' Waits for packets until ExitFlag is set; DoEvents keeps messages and events flowing.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = Me.Tag
                    Me.Tag = New Button
                    If NotFirstPkt = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If
                    NotFirstPkt = True
                End If
                Application.DoEvents()
            End While
            ' The data comes from the shared buffer, and an empty buffer leads to an empty save.
            ReplyArr = SocketRcvArr
            DataRcvd = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(eRepType.RESP_TRADE_REQ)
            If DataRcvd Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    lblTrades.BackColor = Color.GreenYellow
                    lblTrades.Text = TickSym
                    lblTrades.Refresh()
                    Call Save_Trades(ReplyArr)
                Else
                    lblTrades.BackColor = Color.Red
                    lblTrades.Refresh()
                    ' Status other than success: the T file is rewritten from an empty array.
                    ReDim ReplyArr(-1)
                    Call Save_Trades(ReplyArr)
                End If
            Else
                lblTrades.BackColor = Color.GreenYellow
                lblTrades.Text = TickSym
                lblTrades.Refresh()
                ReDim ReplyArr(-1)
                Call Save_Trades(ReplyArr)
            End If
        Else
            lblTrades.BackColor = Color.Red
            lblTrades.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' Writes the trades file (prefix T): one line per 72-byte record, six records per packet, each
    ''' line ending with Init.MemberCd.
    ''' </summary>
    Private Sub Save_Trades(ByRef ReplyArr() As Byte)
        Dim MyBourseRootPath As String
        Dim i As Integer
        Dim rowsProcessed As Integer
        Dim DColumn As New System.Data.DataColumn
        Dim drow As System.Data.DataRow
        Dim z As Integer
        Dim Filename As String
        Dim str As String
        Dim sb As New System.Text.StringBuilder
        Dim TotalLinesAdded As Integer = 0
        Filename = "T" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id) _
            & Format(Now.Day, "00") & "." & Microsoft.VisualBasic.Left(MonthName(Now.Month), 3)

        str = "///This is SELDAREX generated file. Not to be edited" & vbCrLf
        sb.Append(str)
        str = "///Trades" & vbCrLf
        sb.Append(str)
        str = "///" & Now.ToShortDateString & " " & Now.ToShortTimeString & vbCrLf
        sb.Append(str)
        str = "///" & ClrMemberCd & "-" & IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id & "-" & Def_Trade_Id, TDef_Trad_Mem_Id & "-" & TDef_Trade_Id) & vbCrLf
        sb.Append(str)
        str = "///Query" & vbCrLf
        sb.Append(str)
        str = "99999" & vbCrLf
        sb.Append(str)
        str = "-------------------------------------------------------------------------" & vbCrLf
        sb.Append(str)
        Dim intRowCount As Integer = GetDLRows(ReplyArr, 68)
        Dim BytesProcessed As Integer = 72
        For rowsProcessed = 1 To intRowCount
            '================ Detail Block ===================
            str = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, BytesProcessed + TradeFldReplyDet.SeriresId, 4))) & SeparatorStr
            str = str & "CF" & SeparatorStr

            str = str & GetNumber(ReplyArr, BytesProcessed + TradeFldReplyDet.SeriresId, 4).ToString & SeparatorStr
            str = str & GetSeriesCode(GetNumber(ReplyArr, BytesProcessed + TradeFldReplyDet.SeriresId, 4)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.ByeSellFlag, 1)) & SeparatorStr
            str = str & GetNumber(ReplyArr, BytesProcessed + TradeFldReplyDet.Quantity, 4).ToString & SeparatorStr
            str = str & Val((GetNumber(ReplyArr, BytesProcessed + TradeFldReplyDet.Price, 4) / 100)).ToString & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.ClientCode, 12)) & SeparatorStr

            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.ClientType, 1)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.Status, 1)) & SeparatorStr

            str = str & GetNumber(ReplyArr, BytesProcessed + TradeFldReplyDet.TradeId, 4).ToString & SeparatorStr
            ' The trade date takes the first 10 characters of the decoded stamp and the time runs
            ' from character 12, with no zero-date substitution.
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.TimeStamp, 8), False), 1, 10) & SeparatorStr 'Date - DD-MM-YYYY
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.TimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS
            ' An order date of 00-00-0000 is replaced by today's date in DD-MM-YYYY.
            Dim ReptType As String = Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.OrderTimeStamp, 8), False), 1, 11)
            If ReptType.Trim.Equals("00-00-0000") Then
                str = str & Format(Now.Day, "00") & "-" & Format(Now.Month, "00") & "-" & Format(Now.Year, "0000") & SeparatorStr 'Date - DD-MM-YYYY
            Else
                str = str & Mid$(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.OrderTimeStamp, 8), False), 1, 11) & SeparatorStr 'Date - DD-MM-YYYY
            End If
            str = str & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.OrderTimeStamp, 8), False), 12) & SeparatorStr 'Time- HH:MM:SS
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.TransactionId, 16)) & SeparatorStr
            str = str & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, BytesProcessed + TradeFldReplyDet.TransactType, 1)) & SeparatorStr

            str = str & Init.MemberCd & vbCrLf
            sb.Append(str)
            TotalLinesAdded = TotalLinesAdded + 1
            ' Records are 72 bytes apart; after every sixth record the offset jumps to (rows / 6)
            ' × RepPacketSize + 72.
            BytesProcessed = BytesProcessed + 72  'totsize = 72 (for Trades) 
            If rowsProcessed Mod TradeFldReply.PacketRepCount = 0 Then
                BytesProcessed = ((rowsProcessed / TradeFldReply.PacketRepCount) * Init.RepPacketSize) + 72   'PacketRepCount = 6/TotSize = 72
            End If
        Next

        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DirName & "\" & Filename, sb.ToString, False)

        lblTrades_No.Text = TotalLinesAdded.ToString
    End Sub

#End Region

#Region " Object Procedures "

    ''' <summary>
    ''' Ends the current DL_ wait. The message is taken from the route object, and the wait stops
    ''' only for a RESP_Admin_SingleQ message whose number at offset 24 equals CurrReq, so replies
    ''' to other requests leave it running.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyArr() As Byte
        Dim Internal_FIlename As String = ""
        ' Fetch is called on every event, so each arrival is taken from the route object even when
        ' it does not match.
        ReplyArr = UMSRouteObj.Fetch()

        ' And does not short-circuit, so offset 24 is read from every fetched message whatever its
        ' type.
        If UMSType = eUMSType.RESP_Admin_SingleQ And GetNumber(ReplyArr, 24, 4) = CurrReq Then ExitFlag = True
    End Sub

    ''' <summary>
    ''' Handles btnClose. Closing is refused while btnQuery is disabled, which is the whole time a
    ''' download run is in progress.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If btnQuery.Enabled = True Then
            ExitFlag = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs every report in a fixed order, one at a time. Each DL_ call returns only after its own
    ''' wait ends, which the shared CurrReq, ExitFlag, Me.Tag and receive buffer require.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        ' Set before any save, to EXPORT followed by the four-digit current year.
        DirName = "EXPORT" & Format(Now.Year, "0000")
        ' Downloads are only allowed in the query session; otherwise nothing runs and the button
        ' stays enabled.
        If Not CurrSess = eSessionTypes.eSession_QueryWS Then
            MsgBox("This Query is allowed in Query session.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        PictureBox1.Image = My.Resources.SQFFdownload
        ' Disabled for the whole run, so a second click cannot start overlapping downloads and
        ' btnClose is ignored.
        btnQuery.Enabled = False

        ' Creates the export folder on first use, so that every WriteAllText call has a target.
        If My.Computer.FileSystem.DirectoryExists(Init.PathStr & "\" & DirName) = False Then
            My.Computer.FileSystem.CreateDirectory(Init.PathStr & "\" & DirName)
        End If

        ' Group 1 gets TM and member trades; for any other group those labels turn red and show
        ' N/A.
        If Init.GroupId = 1 Then
            Call DL_TMTrades()
            Call DL_MemTrades()
        Else
            lblTMTrades.BackColor = Color.Red
            lblTMTrades_NO.Text = "N/A"
            lblMemberTrades.BackColor = Color.Red
            lblMemberTrades_NO.Text = "N/A"
        End If

        ' Group trades depend only on the group admin flag, not on the group id.
        If Init.GrpAdminFlag.Equals("Y") Then
            Call DL_GrpTrades()
        Else
            lblGroupTrades.BackColor = Color.Red
            lblGroupTrades_NO.Text = "N/A"
        End If

        ' Member orders are for group 1 only.
        If Init.GroupId = 1 Then
            Call DL_MemOrders()
        Else
            lblMemberOrders.BackColor = Color.Red
            lblMemberOrders_NO.Text = "N/A"
        End If

        ' Market summary, error rectifications and trades run for every group.
        Call DL_MktSumm()

        ' Margin, turnover and collateral reports are for group 1 only.
        If Init.GroupId = 1 Then
            Call DL_MarginCollRep()
            Call DL_MemTO()
            Call DL_CollStatus()
        Else
            lblMarginColl.BackColor = Color.Red
            lblMarginColl_NO.Text = "N/A"
            lblMemberTO.BackColor = Color.Red
            lblMemberTO_NO.Text = "N/A"
            lblCollStatus.BackColor = Color.Red
            lblCollStatus_NO.Text = "N/A"
        End If

        Call DL_ErrRect()
        Call DL_Trades()

        ' Reported as complete whatever each report's outcome; each report's own label shows its
        ' result.
        Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Download Complete!")

        'beep
        Call aBeep(1500, 500)
        ' After the beep (1500 Hz for 500 ms), the finished image is shown and the query button is
        ' enabled again, which also lets btnClose close the form.
        PictureBox1.Image = My.Resources.MELMEVIA_Image2
        btnQuery.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns every status and count label to blank text on white and clears the status line. It
    ''' is declared as a Function with no return value, so it returns Nothing and is called only for
    ''' its effects.
    ''' </summary>
    Function ResetLbls()
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "")
        lblTMTrades.Text = ""
        lblTMTrades.BackColor = Color.White
        lblTMTrades_NO.Text = ""
        lblMemberTrades.Text = ""
        lblMemberTrades.BackColor = Color.White
        lblMemberTrades_NO.Text = ""
        lblGroupTrades.Text = ""
        lblGroupTrades.BackColor = Color.White
        lblGroupTrades_NO.Text = ""
        lblMemberOrders.Text = ""
        lblMemberOrders.BackColor = Color.White
        lblMemberOrders_NO.Text = ""
        lblMarketSummary.Text = ""
        lblMarketSummary.BackColor = Color.White
        lblMarketSummary_NO.Text = ""
        lblMarginColl.Text = ""
        lblMarginColl.BackColor = Color.White
        lblMarginColl_NO.Text = ""
        lblMemberTO.Text = ""
        lblMemberTO.BackColor = Color.White
        lblMemberTO_NO.Text = ""
        lblCollStatus.Text = ""
        lblCollStatus.BackColor = Color.White
        lblCollStatus_NO.Text = ""
        lblErrorRect.Text = ""
        lblErrorRect.BackColor = Color.White
        lblErrorRect_No.Text = ""
        lblTrades.Text = ""
        lblTrades.BackColor = Color.White
        lblTrades_No.Text = ""
    End Function

#End Region
End Class
