' Stand-in exchange server: the exchange's data (members, traders, products, contracts, the book
' of orders and trades), read from ExchangeData.xml beside the program. Handlers read and change it
' under SyncLock Exchange.Data.

Public Class ExTrader
    Public Code, Member, ClearingMember, Password, Status As String
    Public DealerType, GroupId As Integer
    Public GroupAdmin, Custodian, TradingRights, ChangePassword As String
End Class

Public Class ExGroup
    Public Id As Integer
    Public Name, Admin As String
    Public ExpLow, ExpHigh As Integer
End Class

Public Class ExClient
    Public Code, Type, Name, ClearingMember As String
End Class

Public Class ExAsset
    Public Id, SpotPrice, IMPerc As Integer
    Public Code, Location, Trend As String
End Class

Public Class ExProduct
    Public Id, AssetId, Lot, TickSize, Multiplier As Integer
    Public Type, Code, PQF, TradingUnit As String
End Class

Public Class ExContract
    Public Id, NearId, FarId, ClosePrice, DPR As Integer
    Public Product As ExProduct
    Public Type As String
    ''' <summary>An option's C (call) or P (put) and its strike price; empty and 0 for the others.</summary>
    Public CallPut As String
    Public Strike As Integer
    Public Delivery As Boolean
    Public StartDate, Expiry As Date
    Public Code, Name, Month As String
End Class

''' <summary>
''' An order: pending (P) while PendQty is left, returned (R) with its reason.
''' </summary>
Public Class ExOrder
    Public Id, Trader, Side, OrderType, Duration, ClientCode, ClientType, Status As String
    Public ContractId, OrgQty, PendQty, Price, Trigger, NoOfDays, ReasonId As Integer
    Public Time As Date
End Class

Public Class ExTrade
    Public Id, Buyer, Seller, BuyOrder, SellOrder As String
    Public ContractId, Qty, Price As Integer
    Public Time As Date
End Class

Public Class ExNews
    Public Id, Priority As Integer
    Public Text As String
    Public StartTime, EndTime As Date
End Class

Public Class ExLimit
    Public GroupId, ProductId, BuyQty, SellQty As Integer
End Class

Public Class ExSession
    Public Id As Integer
    Public StartTime, EndTime As TimeSpan
End Class

Public Class ExchangeData
    Public MessageOfTheDay, TimeCorrection As String
    Public AllocatorPort, TradingPort As Integer
    Public AllocatorOpen As Boolean
    Public BroadcastGroup As String
    Public MarketPicturePort, SpotPort, TickPort, BroadcastSeconds As Integer
    Public AllocatorMessage, AllocatorRefusal As String
    Public Traders As New List(Of ExTrader)
    Public Groups As New List(Of ExGroup)
    Public Clients As New List(Of ExClient)
    Public Assets As New List(Of ExAsset)
    Public Products As New List(Of ExProduct)
    Public Contracts As New List(Of ExContract)
    Public Orders As New List(Of ExOrder)
    Public Trades As New List(Of ExTrade)
    Public News As New List(Of ExNews)
    Public Limits As New List(Of ExLimit)
    Public Sessions As New List(Of ExSession)
    Public Holidays As New List(Of KeyValuePair(Of Date, String))
    ''' <summary>
    ''' The data file as read, for the elements an area's handlers keep to themselves.
    ''' </summary>
    Public Xml As XElement

    Public Shared Function Load(ByVal FileName As String) As ExchangeData
        Dim X As XElement = XElement.Load(FileName)
        Dim D As New ExchangeData With {.Xml = X}
        Dim Today As Date = Date.Today
        Dim Members = X.Elements("Member").ToDictionary(Function(E) E.@Code, Function(E) E.@ClearingMember)

        D.MessageOfTheDay = X.@MessageOfTheDay
        D.TimeCorrection = X.@TimeCorrection
        With X.Element("Allocator")
            D.AllocatorPort = CInt(.@Port)
            D.AllocatorOpen = (.@Open = "Y")
            D.TradingPort = CInt(.@TradingPort)
            D.AllocatorMessage = .@Message
            D.AllocatorRefusal = .@Refusal
        End With
        With X.Element("Broadcast")
            D.BroadcastGroup = .@Group
            D.MarketPicturePort = CInt(.@MarketPicturePort)
            D.SpotPort = CInt(.@SpotPort)
            D.TickPort = CInt(.@TickPort)
            D.BroadcastSeconds = CInt(.@Seconds)
        End With
        For Each E In X.Elements("Trader")
            D.Traders.Add(New ExTrader With {.Code = E.@Code, .Member = E.@Member, .ClearingMember = Members(E.@Member),
                .Password = E.@Password, .Status = E.@Status, .DealerType = CInt(E.@DealerType), .GroupId = CInt(E.@Group),
                .GroupAdmin = E.@GroupAdmin, .Custodian = E.@Custodian, .TradingRights = E.@TradingRights,
                .ChangePassword = E.@ChangePassword})
        Next
        For Each E In X.Elements("Group")
            D.Groups.Add(New ExGroup With {.Id = CInt(E.@Id), .Name = E.@Name, .Admin = E.@Admin,
                .ExpLow = CInt(E.@ExpLow), .ExpHigh = CInt(E.@ExpHigh)})
        Next
        For Each E In X.Elements("Client")
            D.Clients.Add(New ExClient With {.Code = E.@Code, .Type = E.@Type, .Name = E.@Name, .ClearingMember = E.@ClearingMember})
        Next
        For Each E In X.Elements("Asset")
            D.Assets.Add(New ExAsset With {.Id = CInt(E.@Id), .Code = E.@Code, .Location = E.@Location,
                .SpotPrice = CInt(E.@SpotPrice), .Trend = E.@Trend, .IMPerc = CInt(E.@IMPerc)})
        Next
        For Each E In X.Elements("Product")
            D.Products.Add(New ExProduct With {.Id = CInt(E.@Id), .Type = E.@Type, .Code = E.@Code, .AssetId = CInt(E.@Asset),
                .Lot = CInt(E.@Lot), .TickSize = CInt(E.@TickSize), .PQF = E.@PQF, .TradingUnit = E.@TradingUnit,
                .Multiplier = CInt(E.@Multiplier)})
        Next
        For Each E In X.Elements("Contract")
            Dim C As New ExContract With {.Id = CInt(E.@Id), .Type = E.@Type, .Delivery = (E.@Delivery = "Y"),
                .ClosePrice = CInt(E.@ClosePrice), .DPR = CInt(E.@DPR), .StartDate = Today.AddDays(1 - Today.Day),
                .CallPut = If(E.@CallPut, ""), .Strike = CInt(If(E.@Strike, "0"))}
            C.Product = D.Products.Find(Function(P) P.Id = CInt(E.@Product))
            If C.Type = "S" Then
                Dim Near As ExContract = D.Contract(CInt(E.@Near)), Far As ExContract = D.Contract(CInt(E.@Far))
                C.NearId = Near.Id : C.FarId = Far.Id
                C.Expiry = Near.Expiry : C.Month = Near.Month
                C.Code = Near.Code & "-" & Far.Month
                C.Name = Near.Name & " / " & Far.Month & " spread"
            Else
                ' The last day of the month MonthsAhead after the server's month.
                C.Expiry = C.StartDate.AddMonths(CInt(E.@MonthsAhead) + 1).AddDays(-1)
                C.Month = Format(C.Expiry, "MMMyy").ToUpper
                C.Code = C.Product.Code & C.Month
                C.Name = C.Product.Code & " " & Format(C.Expiry, "MMM yyyy")
                If E.@Near IsNot Nothing Then C.NearId = CInt(E.@Near)
            End If
            D.Contracts.Add(C)
        Next
        For Each E In X.Elements("Order")
            D.Orders.Add(New ExOrder With {.Id = E.@Id, .Trader = E.@Trader, .ContractId = CInt(E.@Contract), .Side = E.@Side,
                .OrgQty = CInt(E.@Qty), .PendQty = CInt(E.@Qty), .Price = CInt(E.@Price), .OrderType = "L", .Duration = "GFD",
                .ClientCode = "OWN", .ClientType = "O", .Status = "P", .Time = Today + TimeSpan.Parse(E.@Time)})
        Next
        For Each E In X.Elements("Trade")
            D.Trades.Add(New ExTrade With {.Id = E.@Id, .ContractId = CInt(E.@Contract), .Qty = CInt(E.@Qty), .Price = CInt(E.@Price),
                .Time = Today + TimeSpan.Parse(E.@Time), .Buyer = E.@Buyer, .Seller = E.@Seller})
        Next
        For Each E In X.Elements("News")
            D.News.Add(New ExNews With {.Id = CInt(E.@Id), .Priority = CInt(E.@Priority), .Text = E.@Text,
                .StartTime = Today + TimeSpan.Parse(E.@Start), .EndTime = Today + TimeSpan.Parse(E.@End)})
        Next
        For Each E In X.Elements("Limit")
            D.Limits.Add(New ExLimit With {.GroupId = CInt(E.@Group), .ProductId = CInt(E.@Product),
                .BuyQty = CInt(E.@BuyQty), .SellQty = CInt(E.@SellQty)})
        Next
        For Each E In X.Elements("Session")
            D.Sessions.Add(New ExSession With {.Id = CInt(E.@Id), .StartTime = ParseHour(E.@Start), .EndTime = ParseHour(E.@End)})
        Next
        For Each E In X.Elements("Holiday")
            D.Holidays.Add(New KeyValuePair(Of Date, String)(Date.Parse(E.@Date, Globalization.CultureInfo.InvariantCulture), E.@Description))
        Next
        Return D
    End Function

    Private Shared Function ParseHour(ByVal Text As String) As TimeSpan
        Dim Parts() As String = Text.Split(":"c)
        Return New TimeSpan(CInt(Parts(0)), CInt(Parts(1)), 0)
    End Function

    Public Function Trader(ByVal Code As String) As ExTrader
        Return Traders.Find(Function(T) T.Code = Code)
    End Function

    Public Function Contract(ByVal Id As Integer) As ExContract
        Return Contracts.Find(Function(C) C.Id = Id)
    End Function

    ''' <summary>
    ''' The session of the timetable the server's clock is in; 0 (none) outside it.
    ''' </summary>
    Public Function CurrentSession() As Integer
        Dim Now As TimeSpan = Date.Now.TimeOfDay
        Dim S As ExSession = Sessions.Find(Function(E) Now >= E.StartTime And Now < E.EndTime)
        Return If(S Is Nothing, 0, S.Id)
    End Function

    ''' <summary>
    ''' The contract's resting orders on one side, best price first, then oldest first; a stop-loss
    ''' order (N) rests out of the book until it is triggered.
    ''' </summary>
    Public Function Book(ByVal ContractId As Integer, ByVal Side As String) As List(Of ExOrder)
        Dim Resting = Orders.Where(Function(O) O.ContractId = ContractId And O.Side = Side And O.Status = "P" And O.PendQty > 0 And O.OrderType <> "N")
        If Side = "B" Then Return Resting.OrderByDescending(Function(O) O.Price).ThenBy(Function(O) O.Time).ToList
        Return Resting.OrderBy(Function(O) O.Price).ThenBy(Function(O) O.Time).ToList
    End Function

End Class
