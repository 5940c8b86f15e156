Option Strict Off
Option Explicit On

''' <summary>
''' Session state, connection settings, master arrays and the market-watch look shared by every
''' window. The protocol half of the module is in Init.2.vb.
''' </summary>
Partial Public Module Init

#Region "Enums"

    ''' <summary>
    ''' Starts at NOT_LOGGED_ON: LogOnStatus is never given an initial value, so it takes the 0
    ''' member until a logon changes it.
    ''' </summary>
    Public Enum eLogOnStatus
        NOT_LOGGED_ON = 0
        LOGGED_ON = 1
        LOGGED_OUT = 2
    End Enum

    ''' <summary>
    ''' ConnStatus likewise starts at NO_STATUS (0).
    ''' </summary>
    Public Enum eConnStatus
        NO_STATUS = 0
        CONNECTING = 1
        CONNECTED = 2
        FAILED = 3
    End Enum

    ''' <summary>
    ''' The server the workstation works against. DefSet.xml keeps it as the number in its
    ''' Environment attribute.
    ''' </summary>
    Public Enum eCurrEvnt
        ''' <summary>
        ''' The enum has no 0 member, so a field of this type left unset would hold a value with no
        ''' name; ServerType is given PRODUCTION_SERVER explicitly for that reason.
        ''' </summary>
        PRODUCTION_SERVER = 1
        TEST_SERVER = 2
    End Enum

    ''' <summary>
    ''' Session numbers as the exchange broadcasts them (see Utility.GetSession).
    ''' </summary>
    Public Enum Enm_CurrentSession
        ''' <summary>
        ''' QUERY_SESSION has the same value (6) as eSessionTypes.eSession_QueryWS, so CurrSess
        ''' matches either one.
        ''' </summary>
        LOGIN_SESSION = 2
        QUERY_SESSION = 6
    End Enum

    Public Enum eSessionTypes
        eSession_QueryWS = 6
    End Enum

    ''' <summary>
    ''' The members take 0, 1 and 2 in order (Series 0, Product 1, InstClient 2), so reordering them
    ''' changes their values.
    ''' </summary>
    Public Enum eMastName
        Series
        Product
        InstClient
    End Enum

    ''' <summary>
    ''' CHARACTER is 0 and STATIC_VAL below is 0 too, so a new eMWColumn starts as a static
    ''' character column.
    ''' </summary>
    Public Enum eMWColType
        CHARACTER
        NUMERIC
    End Enum

    Public Enum eMWColSubType
        STATIC_VAL
        DYNAMIC_VAL
    End Enum

#End Region

#Region "Array element types"

    ''' <summary>
    ''' One contract of series.mas or seriesDC.mas.
    ''' </summary>
    Public Structure SeriesDet
        Public SeriesId As Integer
        Public ProdId As Integer
        Public ProdType As String
        Public AssetId As Integer
        Public ProdCode As String
        Public SeriesName As String
        Public SeriesCode As String
        Public SeriesType As String
        ''' <summary>
        ''' Multiplier is an auto-property, not a field, so a SeriesDet held in a temporary copy
        ''' changes only that copy; assign it through the array element itself.
        ''' </summary>
        Public Property Multiplier As Double
        Public PriceDenom As Integer
        Public MarketLot As Integer
        Public Call_Put As String
        Public StrikePrice As Integer
        Public NearSeriesId As Integer
        Public FarSeriesId As Integer
        Public SeriesStartDate As String
        Public SeriesExpDate As String
        Public ContractMonth As String
        Public DPRPerc_High As Decimal
        Public DPRPerc_Low As Decimal
        Public SeriesStatus As String
    End Structure

    ''' <summary>
    ''' One product of product.mas.
    ''' </summary>
    Public Structure ProdDet
        Public ProdId As Integer
        Public ProdCode As String
        Public AssetId As Integer
        Public AssetCode As String
        Public TickSize As Integer
        Public PQFactStr As String
        Public TreadingUnit As String
    End Structure

    Public Structure BBODet
        Public BuyPrice As Integer
        Public BuyQty As Integer
        Public SellPrice As Integer
        Public SellQty As Integer
    End Structure

    ''' <summary>
    ''' One market-watch row; MWArr and MWDCArr keep the indexes of SeriesArr and SeriesDCArr.
    ''' </summary>
    Public Structure MWDet
        ''' <summary>
        ''' MWDet keeps its own copies of series and product fields. Because it is a structure,
        ''' changing a SeriesArr element later does not change an MWDet already filled from it.
        ''' </summary>
        Public SeriesId As Integer
        Public SeriesType As String
        Public SeriesCode As String
        Public SeriesName As String
        Public ProdId As Integer
        Public ProdCode As String
        Public ProdType As String
        Public AssetId As Integer
        Public AssetCode As String
        Public AssetValue As Integer
        Public MarketLot As Integer
        Public Maturity As String
        Public PQF As String
        Public TradingUnit As String
        Public Multiplier As Double
        Public TickSize As Integer
        Public SeriesStartDate As String
        Public SeriesExpDate As String
        Public LastTrdTime As String
        ''' <summary>
        ''' Prices here are Integer, matching the 4-byte price fields of PacketFieldLen. The spread
        ''' structures further down use Decimal instead.
        ''' </summary>
        Public LastTradePrice As Integer
        Public LastTradeQty As Integer
        Public HighPrice As Integer
        Public LowPrice As Integer
        Public OpenPrice As Integer
        Public ClosePrice As Integer
        Public SeriesOpenPrice As Integer
        Public BuyPrice As Integer
        Public BuyQty As Integer
        Public SellPrice As Integer
        Public SellQty As Integer
        Public NoOfTrades As Integer
        ''' <summary>
        ''' The totals and the open interest are Long rather than Integer, so they can hold values
        ''' beyond a 4-byte field.
        ''' </summary>
        Public TotVol As Long
        Public TotValue As Long
        Public Trend As String
        Public BuyInd As String
        Public SellInd As String
        Public PrevOpenInt As Long
        Public OpenInt As Long
        Public NoBBO As Integer
        ''' <summary>
        ''' In a new MWDet this array is Nothing, so it must be ReDim'd before any level is indexed.
        ''' </summary>
        Public BBOArr() As BBODet
        Public BuyDepth As Integer
        Public BuyAvgPrice As Integer
        Public SellDepth As Integer
        Public SellAvgPrice As Integer
        Public TotBuyQty As Long
        Public TotBuyVal As Long
        Public TotSellQty As Long
        Public TotSellVal As Long
    End Structure

    ''' <summary>
    ''' One depth level of a spread leg.
    ''' </summary>
    Public Structure DepthDet
        ''' <summary>
        ''' Depth levels hold Decimal prices, unlike the Integer prices of MWDet and BBODet.
        ''' </summary>
        Public BidPrice As Decimal
        Public BidQty As Integer
        Public RemBidQty As Integer
        Public OfferPrice As Decimal
        Public OfferQty As Integer
        Public RemOfferQty As Integer
    End Structure

    Public Structure SpreadPriceDet
        Public Property BPrice As Decimal
        Public Property BQty As Integer
        Public Property BActQty As Integer
        Public Property BAvgPrice As Decimal
        Public Property BPercent As Decimal
        Public Property SPrice As Decimal
        Public Property SQty As Integer
        Public Property SActQty As Integer
        Public Property SAvgPrice As Decimal
        Public Property SPercent As Decimal
    End Structure

    ''' <summary>
    ''' The three arrays in this structure are Nothing until allocated. The Nr/Fr pairs mirror each
    ''' other field for field, one set per leg.
    ''' </summary>
    Public Structure SpreadSeriesDet
        Public Property SeriesId As Integer
        Public SeriesCode As String
        Public NrMthSeriesId As Integer
        Public NrMthSeriesIdx As Integer
        Public NrMthSeriesTickSize As Integer
        Public NrMthSeriesPriceband As Decimal
        Public NrMthSeriesArr() As DepthDet
        Public FrMthSeriesId As Integer
        Public FrMthSeriesIdx As Integer
        Public FrMthSeriesTickSize As Integer
        Public FrMthSeriesPriceband As Decimal
        Public FrMthSeriesArr() As DepthDet
        Public SpreadPriceArr() As SpreadPriceDet
    End Structure

    Public Structure InstClientDet
        Public ClientCode As String
        Public ClientType As String
        Public ClientName As String
        Public ClrMemberCd As String
        Public ClrMemberName As String
    End Structure

    Public Structure SpotPriceDet
        Public AssetName As String
        Public Location As String
        Public Price As Decimal
        Public Trend As String
        Public DispStr As String
        ''' <summary>
        ''' A new SpotPriceDet has DispColor Color.Empty and empty String fields set to Nothing, not
        ''' "".
        ''' </summary>
        Public DispColor As Color
    End Structure

    Public Structure AssetViewDet
        Public AssetId As Integer
        Public AssetCode As String
        Public AssetValue As Integer
        Public CurrVaRPerc As Integer
        Public DayHighVaRPerc As Integer
        Public DayLowVaRPerc As Integer
        Public DayVol As Integer
        Public AnnVol As Integer
        Public AppliedIMPerc As Integer
        Public ORIMPerc As Integer
    End Structure

    ''' <summary>
    ''' Alert rules of one product. ContArrN(0) is 1 when rule N is on, ContArrN(1) its threshold.
    ''' </summary>
    Public Structure AlertSetDet
        Public ProdCode As String
        Public PopupFlag As Boolean
        ''' <summary>
        ''' Each ContArr starts as Nothing. Given the layout in the summary, each one needs at least
        ''' two elements before index 1 is read.
        ''' </summary>
        Public ContArr1() As Decimal
        Public ContArr2() As Decimal
        Public ContArr3() As Decimal
        Public ContArr4() As Decimal
        Public ContArr5() As Decimal
    End Structure

    ''' <summary>
    ''' One market-watch column; the market-watch windows keep copies of MWColArr and MWDCColArr
    ''' in arrays of this type.
    ''' </summary>
    Public Structure eMWColumn
        Public ColId As Integer
        Public ColName As String
        Public ColDesc As String
        Public ColType As eMWColType
        Public ColSubType As eMWColSubType
        ''' <summary>
        ''' ColWidth is a property while its neighbours are fields, so it too changes only the copy
        ''' it is read from when the value is not an array element.
        ''' </summary>
        Public Property ColWidth As Integer
        Public ColCurrIdx As Integer
        Public ColDataType As String
        Public ColDataSize As Integer
        Public ColVisible As Boolean
        Public ColAllowDBNull As Boolean
        Public ColScale As Integer
    End Structure

    Public Structure INIFileFldDet
        Public FldName As String
    End Structure

#End Region

#Region "Session state"

    ''' <summary>
    ''' The flags in this region start False. The strings start "" or with the letters shown ("N",
    ''' "O", "OWN") rather than Nothing, so they can be compared and concatenated before any logon.
    ''' </summary>
    Public LogOnStatus As eLogOnStatus
    Public ConnStatus As eConnStatus
    Public TraderStatus As String = "N"
    Public ServerType As eCurrEvnt = eCurrEvnt.PRODUCTION_SERVER
    Public MemberCd As String = ""
    Public TraderCd As String = ""
    Public ClrMemberCd As String = ""
    Public GroupId As Integer
    Public DealerType As Integer
    Public GrpAdminFlag As String = "N"
    Public gAdminFlag As Boolean
    Public CustodianFlag As Boolean
    Public TradingRightsFlag As Boolean
    Public PWStr As String = ""
    ''' <summary>
    ''' These three are evaluated once, when the module is first used. They hold the local clock's
    ''' values until code assigns others.
    ''' </summary>
    Public ServerDate As Date = Today
    Public ServerTime As String = "00:00:00"
    Public ServerDateAndTime As DateTime = Now
    ''' <summary>
    ''' A sign followed by hours and minutes; "+00:00" is no correction.
    ''' </summary>
    Public TCorrection As String = "+00:00"
    Public CurrSess As Integer
    Public IsDCDayFlag As Boolean
    Public DownloadFlag As Boolean
    Public DLCompleteFlag As Boolean
    Public VersionId As String = "1.0.0"
    Public BetaStr As String = ""
    Public FirstFlag As Boolean
    Public MsgOftheDay As String = ""

    Public gSquareOffFlag As Boolean
    Public gSpreadAttemptOnce As Boolean
    Public ExceedFlag As Boolean
    ''' <summary>
    ''' Spread contracts are on from the start, as every news download (frmDownload.saveNews) leaves
    ''' them: FillMktWatchArr builds SpreadSeriesArr before the news is downloaded.
    ''' </summary>
    Public EnableSpreadFlag As Boolean = True
    Public EnableSpreadOrdFlag As Boolean
    Public AltSetFlag As String = "N"
    Public InstAlertFlag As Boolean
    Public InstAlertStr As String = "Order is for an institutional client. Submit it ?"
    Public AlertBeepSound As Boolean
    Public RTAFlag As Boolean
    Public SingleEnterOrderSubmission As Boolean
    Public gBBO_Spread_Absolute As Boolean
    Public CPCalcCompFlag As Boolean
    Public OrderInfoString As String = ""
    Public CurrSpotIndx As Integer
    Public SMTPRetQty As Integer
    Public CurrSymbol As String = ""
    Public LPTM_ClientType As String = "O"
    Public LPTM_ClientCode As String = "OWN"

    ''' <summary>
    ''' Print-markup header of the report a window last sent to print.
    ''' </summary>
    Public RepHeaderStr As String = ""

    ''' <summary>
    ''' Nothing until a component is assigned.
    ''' </summary>
    Public SpreadMon As compSpreadMon

#End Region

#Region "Connection settings (DefSet.xml)"

    ''' <summary>
    ''' Settings read from DefSet.xml; the block below repeats each one with a leading T.
    ''' </summary>
    Public IXTAVEL_Central_Trading_Server_IP As String = ""
    Public IXTAVEL_Central_Trading_Server_URL As String = ""
    Public Port_Allocator_Port_No As Integer
    Public LAN_IP As String = ""
    Public LAN_IP_Port As String = ""
    Public IXTAVEL_Multicast_Group As String = ""
    Public Mkt_Pic_Mlt_Rec_IXTAVEL_Port As Integer
    Public Spot_Tick_Mlt_Rec_IXTAVEL_Port As Integer
    Public Fut_Tick_Mlt_Rec_IXTAVEL_Port As Integer
    Public Def_Trade_Id As String = ""
    Public Def_Trad_Mem_Id As String = ""
    Public Def_Clr_Mem_Id As String = ""

    Public TNMCE_Central_Trading_Server_IP As String = ""
    Public TNMCE_Central_Trading_Server_URL As String = ""
    Public TPort_Allocator_Port_No As Integer
    Public TLAN_IP As String = ""
    Public TLAN_IP_Port As String = ""
    Public TNMCE_Multicast_Group As String = ""
    Public TMkt_Pic_Mlt_Rec_IXTAVEL_Port As Integer
    Public TSpot_Tick_Mlt_Rec_IXTAVEL_Port As Integer
    Public TFut_Tick_Mlt_Rec_IXTAVEL_Port As Integer
    Public TDef_Trade_Id As String = ""
    Public TDef_Trad_Mem_Id As String = ""
    Public TDef_Clr_Mem_Id As String = ""

    ''' <summary>
    ''' Trading-server ports handed out by the port allocator.
    ''' </summary>
    Public PortArr(2) As Integer
    Public gURL As String = ""

#End Region

#Region "Master and window arrays"

    ''' <summary>
    ''' The arrays given {} start with Length 0, so loops over them run zero times before the
    ''' masters load. ProdArr, AssetViewArr, MWArr and MWDCArr have no initializer and are Nothing,
    ''' so reading their Length before they are filled throws.
    ''' </summary>
    Public SeriesArr() As SeriesDet = {}
    Public SeriesDCArr() As SeriesDet = {}
    Public BaseSeriesArr() As Integer = {}
    Public SpreadSeriesArr() As SpreadSeriesDet = {}
    Public ProdArr() As ProdDet
    Public InstClientArr() As InstClientDet = {}
    Public SpotPriceArr() As SpotPriceDet = {}
    Public AssetViewArr() As AssetViewDet
    Public AlertSetArr() As AlertSetDet = {}
    ''' <summary>
    ''' Since MWArr(i) and SeriesArr(i) describe the same contract, resizing one without the other
    ''' breaks the pairing, and the same holds for MWDCArr and SeriesDCArr.
    ''' </summary>
    Public MWArr() As MWDet
    Public MWDCArr() As MWDet
    ''' <summary>
    ''' The bounds are the last index: MWColArr has 31 columns, MWDCColArr 21 and INIFileFldArr 44
    ''' entries. All start with default element values.
    ''' </summary>
    Public MWColArr(30) As eMWColumn
    Public MWDCColArr(20) As eMWColumn
    Public INIFileFldArr(43) As INIFileFldDet

#End Region

#Region "Files"

    Public PathStr As String = ""
    ''' <summary>
    ''' Names only, with no folder. The DC names pair with the plain ones, one set for each of the
    ''' two kinds of series.
    ''' </summary>
    Public TradeFileName As String = "DL_TRADES.dat"
    Public TradeFileDCName As String = "DL_TRADES_DC.dat"
    Public PendOrdFileName As String = "DL_PEND_ORD.dat"
    Public PendOrdDCFileName As String = "DL_PEND_ORD_DC.dat"
    Public RetOrdFileName As String = "DL_RET_ORD.dat"
    Public RetOrdFileDCName As String = "DL_RET_ORD_DC.dat"
    Public PendStockLSFileName As String = "DL_PEND_SL_ORD.dat"
    Public RetStockLSFileName As String = "DL_RET_SL_ORD.dat"
    Public PendInstOrdFileName As String = "DL_PEND_INST_ORD.dat"
    Public RetInstOrdFileName As String = "DL_RET_INST_ORD.dat"
    Public NEWSHDLNFileName As String = "DL_NEWS.dat"
    Public ErrorRectFileName As String = "DL_ERT.dat"
    Public GroupFileName As String = "DL_GROUPS.dat"
    Public InstTradeCMFileName As String = "DL_INSTTRADES.dat"
    Public AdminSettFileName As String = "DL_ADMIN_SETT.dat"
    Public PositionTrasFileName As String = "DL_POS_XFER.dat"
    Public ELFolderName As String = "EventLog"
    Public ELFileName As String = "EventLog.txt"

    ''' <summary>
    ''' The local store; {0} takes the full path of the data file.
    ''' </summary>
    Public ConnStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};"
    ''' <summary>
    ''' Created with an empty connection string; opening it before ConnectionString is set throws
    ''' InvalidOperationException.
    ''' </summary>
    Public Cn As New OleDb.OleDbConnection

#End Region

#Region "Market-watch look"

    Public mwSource As String = ""
    Public mwFrozenColumnCount As Integer
    ''' <summary>
    ''' mwZoomFactor starts at 0, while ZoomLevel below starts at 1.
    ''' </summary>
    Public mwZoomFactor As Single
    ''' <summary>
    ''' One Font instance shared by every window that assigns it. Disposing it in one window would
    ''' leave the others holding a disposed font.
    ''' </summary>
    Public mwDefaultFont As Font = New Font("Arial", 9)
    Public mwHeaderRowFG As Color = Color.White
    Public mwHeaderRowBG As Color = Color.Navy
    Public mwNormalOddFG As Color = Color.Black
    Public mwNormalOddBG As Color = Color.White
    Public mwNormalEvenFG As Color = Color.Black
    Public mwNormalEvenBG As Color = Color.WhiteSmoke
    Public mwSelectedRFG As Color = Color.White
    Public mwSelectedRBG As Color = Color.SteelBlue
    Public HeaderRowFG As Color = Color.White
    Public HeaderRowBG As Color = Color.Navy
    Public DefFont As Font = New Font("Arial", 9)
    Public defBackColorEdit As Color = Color.LightYellow
    ''' <summary>
    ''' Empty until a market watch is named.
    ''' </summary>
    Public MWName As String = ""
    Public FrozenCl As Integer
    Public ZoomLevel As Double = 1

#End Region

End Module
