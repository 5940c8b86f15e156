' Defines byte offsets and field widths for reading and writing order request and reply messages,
' their stop-loss variants and pending stop-loss reply records, plus numeric codes for retention
' and order type. Each offset equals the previous field's offset plus its width, so widening one
' field means shifting every later offset.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.Drawing.Color
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Public Class frmOrder
    Inherits System.Windows.Forms.Form

#Region "Enumerations"
    ''' <summary>
    ''' Offsets and widths share one enum: OrderId at 234 is ContractId at 230 plus 4 bytes, and
    ''' OrdQty at 268 is RRFlag at 267 plus 1.
    ''' </summary>
    Enum eOrderReply
        ContractId = 230
        OrderId = 234
        TimeStamp = 259
        RRFlag = 267
        OrdQty = 268

        ContractId_Len = 4
        OrderId_Len = 25
        TimeStamp_Len = 8
        RRFlag_Len = 1
        OrdQty_Len = 4
    End Enum
    ''' <summary>
    ''' ProtPrice is 2 bytes here, so OrdDays starts at 84; ClientCd then runs 25 bytes from 86 to
    ''' 110.
    ''' </summary>
    Enum eOrderReq
        ContractId = 70
        OrdQty = 74
        OrdPrice = 78
        ProtPrice = 82
        OrdDays = 84
        ClientCd = 86
        OrdRetention = 111
        ClientType = 114
        OrdType = 115
        BSFlag = 116
        OrderTimeTick = 117

        ContractId_Len = 4
        OrdQty_Len = 4
        OrdPrice_Len = 4
        ProtPrice_Len = 2
        OrdDays_Len = 2
        ClientCd_Len = 25
        OrdRetention_Len = 3
        ClientType_Len = 1
        OrdType_Len = 1
        BSFlag_Len = 1
        OrderTimeTick_Len = 8
    End Enum
    ''' <summary>
    ''' Members take implicit values 0 to 3 in declaration order, so reordering them changes the
    ''' codes.
    ''' </summary>
    Enum eRetentionType
        GFD
        GTC
        GTD
        IOC
    End Enum
    Enum eOrderType
        Limit = 0
        SL = 1
        Market = 2
    End Enum
    Enum eSLOrderReply
        ContractId = 230
        OrderId = 234
        TimeStamp = 259
        RRFlag = 267

        ContractId_Len = 4
        OrderId_Len = 25
        TimeStamp_Len = 8
        RRFlag_Len = 1
    End Enum
    ''' <summary>
    ''' ProtPrice is 4 bytes wide instead of 2, so every field from OrdDays on sits 2 bytes later
    ''' than in eOrderReq, for example OrdDays at 86 instead of 84.
    ''' </summary>
    Enum eSLOrderReq
        ContractId = 70
        OrdQty = 74
        OrdPrice = 78
        ProtPrice = 82
        OrdDays = 86
        ClientCd = 88
        OrdRetention = 113
        ClientType = 116
        OrdType = 117
        BSFlag = 118
        OrderTimeTick = 119

        ContractId_Len = 4
        OrdQty_Len = 4
        OrdPrice_Len = 4
        ProtPrice_Len = 4
        OrdDays_Len = 2
        ClientCd_Len = 25
        OrdRetention_Len = 3
        ClientType_Len = 1
        OrdType_Len = 1
        BSFlag_Len = 1
        OrderTimeTick_Len = 8
    End Enum

    ''' <summary>
    ''' RepText fills bytes 16 to 55 before MemberCode at 56, and Count takes 2 bytes before TotSize
    ''' at 72.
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
    ''' Offsets within each detail record; TotSize at 65 is TimeStamp at 57 plus 8 bytes.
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
#End Region


End Class
