''' <summary>
''' The protocol half of Init: packet sizes, offsets, message ids and the message bridge. The layout
''' they describe is written down at the top of MsgBridge.vb.
''' </summary>
Partial Public Module Init

    Public Const ReqPacketSize As Integer = 300
    Public Const RepPacketSize As Integer = 512
    Public Const RepPacketSize_New As Integer = 700
    ''' <summary>
    ''' Where the body of a GetSendArr / GetSendArr_New request starts.
    ''' </summary>
    Public Const cSendArrOffset As Integer = 70
    Public Const cSendArrOffset_New As Integer = 70

    ''' <summary>
    ''' The reply bytes gathered for the window waiting for a multi-packet reply.
    ''' </summary>
    Public SocketRcvArr() As Byte = New Byte(-1) {}
    ''' <summary>
    ''' Message tag of the last request built, and the serial number of the next GetSendArr request.
    ''' </summary>
    Public cMsgTag As Integer
    Public gOrdMsgTag As Integer
    Public cSrNo As Integer
    ''' <summary>
    ''' Session key XORed over requests sent with DispatchMsg's EncryptFlag; 0 when logged off.
    ''' </summary>
    Public TheKey As Byte
    Public OrdSubmitKey As eOrdSubmitKey

    ''' <summary>
    ''' The bridge Start_Load creates. MITAREN_MsgBridge is the name other windows use for it.
    ''' </summary>
    Public NIML_MsgBridge As MsgBridge
    Public ReadOnly Property MITAREN_MsgBridge() As MsgBridge
        Get
            Return NIML_MsgBridge
        End Get
    End Property

    Public Enum eFBStatus
        eFBStatus_Success = 0
        eFBStatus_Warning = 1
        eFBStatus_Error = 2
    End Enum

    Public Enum eOrdSubmitKey
        ENTER_ONLY = 0
        ENTER_ENTER = 1
        ALT_L = 2
    End Enum

    Public Enum eSocketType
        NoName = 0
    End Enum

    ''' <summary>
    ''' Return reason ids, as Utility.GetReasonForRetOrd names them.
    ''' </summary>
    Public Enum eReturnReason
        Traderstatus = 2
        TMTradingLimit = 4
        CMTradingLimit = 5
        TMRiskReduction = 7
        CMRiskReduction = 8
        ClientStatus = 9
        SMTP_FullyReturned = 13
        SMTP_PartiallyReturned = 14
        BlockedQtyViolation = 15
        SqOffReason = 18
    End Enum

    ''' <summary>
    ''' Unsolicited message types on TCP. 1605 ends a multi-packet reply.
    ''' </summary>
    Public Enum UMSMsg
        REP_NML = 1605
    End Enum

    Public Enum eUMSType
        RESP_Admin_SingleQ = 1605
    End Enum

    Public Enum eUMSGroupType
        UMS_GRP_STRUCT_PROD_SS = 1605
    End Enum

    ''' <summary>
    ''' Broadcast types: 1704 closing prices, 1707 market picture, 1714 asset information.
    ''' </summary>
    Public Enum UMS_Body_Type
        NNF_TRDNG_INFO_MSG = 1704
        NNF_NEW_CONTRACTID_MSG = 1707
    End Enum

    Public Enum UMSMessages
        BCastMsgAssetMaint = 1714
    End Enum

    Public Enum eMsgType
        ORDER_REQ = 2001
        ORDER_REP = 2501
    End Enum

    Public Enum eReqID
        reqID_WS_DL_Spot_Req = 1425
        reqId_WS_DL_Spot_Resp = 1525
    End Enum

    ''' <summary>
    ''' Spot price reply: header and record sizes.
    ''' </summary>
    Public Enum eMsgSize
        eMsgSize_WS_DL_Spot_Resp_h = 72
        eMsgSize_WS_DL_Spot_Resp_r = 56
    End Enum

    Public Enum USPCReq
        REQ_TRADES_NEW = 3006
        REQ_NEWS_NEW = 3007
        REQ_ERRRECT = 1420
        REQ_ADMINSETT = 1480
        REQ_TRADES_DC_NEW = 5006
    End Enum

    Public Enum eReqType
        RQT_TRADE_REQ = 1406
        RQT_ERROR_RECTIFICATION = 1420
        RQT_MEMBERTRADES = 1458
        RQT_COLL_RPT = 1462
        RQT_MARGIN_COLLECT_REP = 1463
        RQT_GROUP_TRADES = 1469
        RQT_TMTRADES = 1471
        RQT_MEMBER_TUR_OVER = 1472
        RQT_MKT_SUMM = 1474
        RQT_MEMBER_ORDERS = 1476
    End Enum

    Public Enum eRepType
        RESP_TRADE_REQ = 1506
        RESP_ERROR_RECTIFICATION = 1520
        RESP_MEMBERTRADES = 1558
        RESP_COLL_RPT = 1562
        RESP_MARGIN_COLLECT_REP = 1563
        RESP_GROUP_TRADES = 1569
        RESP_TMTRADES = 1571
        RESP_MEMBER_TUR_OVER = 1572
        RESP_MKT_SUMM = 1574
        RESP_MEMBER_ORDERS = 1576
    End Enum

    ''' <summary>
    ''' Header of a reply to a GetSendArr_New request; TotalLen is where its row count starts.
    ''' </summary>
    Public Enum eBroadCastReply
        MsgType = 0
        MsgTag = 4
        ClrMemberCode = 8
        MemberCode = 18
        TraderCode = 28
        RepCode = 59
        RepText = 63
        TotalLen = 230
    End Enum

    ''' <summary>
    ''' Market picture enquiry: the contract id follows the GetSendArr_New header.
    ''' </summary>
    Public Enum eMktPic_Enq
        Token = cSendArrOffset_New
    End Enum

    ''' <summary>
    ''' Field widths of the reply headers and records (frmDownload's chained layouts).
    ''' </summary>
    Public Enum PacketFieldLen
        MsgType_Len = 4
        MsgTag_Len = 4
        RepCode_Len = 4
        RepText_Len = 40
        MemberCode_Len = 7
        ClrMemberCode_Len = 7
        PartnerTrader_Len = 7
        Count_Len = 2
        SeriesCount_Len = 4
        SeriesId_Len = 4
        SeriresId_Len = 4
        GroupId_Len = 4
        TradeId_Len = 4
        Quantity_Len = 4
        OrgOrdQty_Len = 4
        PendQuantity_Len = 4
        OrderDecQty_Len = 4
        Price_Len = 4
        Protection_Len = 4
        ReasonId_Len = 4
        RejReason_Len = 4
        NoOfDays_Len = 2
        ByeSellFlag_Len = 1
        BuySellFlag_Len = 1
        BuySell_Len = 1
        TransactType_Len = 1
        TransType_Len = 1
        TradeStatus_Len = 1
        OrdStatus_Len = 1
        ConfirmFlag_Len = 1
        ClientType_Len = 1
        RRFlag_Len = 1
        TransactionId_Len = 16
        TransId_Len = 16
        Trade_RequestId_Len = 16
        OrderId_Len = 16
        Duration_Len = 4
        ClientCode_Len = 12
        InstClientCode_Len = 12
        TimeStamp_Len = 8
        OrderTimeStamp_Len = 8
        EntryDayTime_Len = 4
        LastTradePrice_Len = 4
        LastTradeQty_Len = 4
        HighPrice_Len = 4
        LowPrice_Len = 4
        OpenPrice_Len = 4
        ClosePrice_Len = 4
        RefPrice_Len = 4
        BuyPrice_Len = 4
        BuyQty_Len = 4
        SellPrice_Len = 4
        SellQty_Len = 4
        TotNoOfTrades_Len = 4
        YearSeriesHigh_Len = 4
        YearSeriesLow_Len = 4
        MaxAllowPrice_Len = 4
        MinAllowPrice_Len = 4
        LifeTimeMaxAllowPrice_Len = 4
        LifeTimeMinAllowPrice_Len = 4
        PriceBandPer_Len = 4
        LifeHighTimeStamp_Len = 8
        LifeLowTimeStamp_Len = 8
        SecurityStatus_Len = 4
    End Enum

End Module
