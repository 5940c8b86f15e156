Imports SELDAREX
Imports ExchangeServer

''' <summary>
''' The Query and Report menus' windows against the stand-in exchange: each opened as its menu item
''' does it, showing what the stand-in answers from the orders and trades it holds; export and print.
''' </summary>
Public Class QueryTests

    ''' <summary>
    ''' The stand-in's day gains a trade, the day's last: the buyer's order for its client filled
    ''' by the seller's; a client other than OWN is of the type given.
    ''' </summary>
    Friend Shared Sub AddTrade(ByVal Contract As Integer, ByVal Qty As Integer, ByVal Price As Integer,
                               ByVal Buyer As String, ByVal BuyClient As String, ByVal Seller As String, ByVal SellClient As String,
                               Optional ByVal ClientType As String = "N")
        Dim D As ExchangeData = TradingServer.Data
        SyncLock D
            Dim N As Integer = D.Trades.Count + 1
            Dim Time As Date = D.Trades.Select(Function(T) T.Time).DefaultIfEmpty(Today).Max.AddSeconds(1)
            For Each Side As String In {"B", "S"}
                Dim Client As String = If(Side = "B", BuyClient, SellClient)
                D.Orders.Add(New ExOrder With {.Id = "T" & N & Side, .Trader = If(Side = "B", Buyer, Seller), .ContractId = Contract, .Side = Side,
                             .OrgQty = Qty, .Price = Price, .OrderType = "L", .Duration = "DAY", .ClientCode = Client,
                             .ClientType = If(Client = "OWN", "O", ClientType), .Status = "T", .Time = Time})
            Next
            D.Trades.Add(New ExTrade With {.Id = "TRD9" & N, .ContractId = Contract, .Qty = Qty, .Price = Price, .Time = Time,
                         .Buyer = Buyer, .Seller = Seller, .BuyOrder = "T" & N & "B", .SellOrder = "T" & N & "S"})
        End SyncLock
    End Sub

    ''' <summary>The grid row whose cells in the columns given hold the texts given.</summary>
    Private Shared Function Row(ByVal F As Form, ByVal ParamArray ColText() As Object) As Integer
        Dim Sheet = F.Controls.Find("MainGrid", True).Cast(Of FarPoint.Win.Spread.FpSpread).First.Sheets(0)
        For R As Integer = 0 To Sheet.RowCount - 1
            Dim RowNo As Integer = R
            If Enumerable.Range(0, ColText.Length \ 2).All(Function(I) Sheet.GetText(RowNo, CInt(ColText(2 * I))).Trim = CStr(ColText(2 * I + 1))) Then Return R
        Next
        Return -1
    End Function

    Private Shared Function Cell(ByVal F As Form, ByVal R As Integer, ByVal C As Integer) As Object
        Return F.Controls.Find("MainGrid", True).Cast(Of FarPoint.Win.Spread.FpSpread).First.Sheets(0).Cells(R, C).Value
    End Function

    Private Shared Function Rows(ByVal F As Form) As Integer
        Return F.Controls.Find("MainGrid", True).Cast(Of FarPoint.Win.Spread.FpSpread).First.Sheets(0).RowCount
    End Function

    ''' <summary>
    ''' Client CLI1 of TM01 buys 3 gold at 60010.00 from TM02's own account, then TM02 trades 1 with
    ''' itself at 60050.00, the last price: CLI1 holds 3, marked up 3 x 40.00 x 10 = 1200.00.
    ''' </summary>
    Private Shared Function ClientBuysGold() As Start
        Exchange.Reset()
        AddTrade(1001, 3, 6001000, "TM01", "CLI1", "TM02", "OWN")
        AddTrade(1001, 1, 6005000, "TM02", "OWN", "TM02", "OWN")
        Return Exchange.LogOn()
    End Function

    <Fact>
    Public Sub ClientwisePositionShowsWhatEachClientBoughtAndSold()
        ClientBuysGold().ClientwisePositionToolStripMenuItem.PerformClick()
        Dim F As frmQR_ClientwisePosition = Application.OpenForms.OfType(Of frmQR_ClientwisePosition).First
        F.btnQuery.PerformClick()
        Try
            Dim R As Integer = Row(F, frmQR_ClientwisePosition.cMainGrid.ClientCode, "CLI1")
            Assert.Equal({3, 0, 3}, {Cell(F, R, frmQR_ClientwisePosition.cMainGrid.TotBuyQuantity), Cell(F, R, frmQR_ClientwisePosition.cMainGrid.TotSellQuantity),
                                     Cell(F, R, frmQR_ClientwisePosition.cMainGrid.NetQuantity)}.Select(Function(V) CInt(V)).ToArray)
            ' The member's own account, both traders: 4 bought, 7 sold.
            Assert.Equal(-3, CInt(Cell(F, Row(F, frmQR_ClientwisePosition.cMainGrid.ClientCode, "OWN", frmQR_ClientwisePosition.cMainGrid.SeriesId, "1001"),
                                       frmQR_ClientwisePosition.cMainGrid.NetQuantity)))
        Finally
            F.Close()
        End Try
    End Sub

    ''' <summary>
    ''' CLI1 bought 2 gold of the near month and sold 2 of the far month, a Sidha spread; with TM02
    ''' offering 2 of the far month at 60400.00 against its near bid of 59980.00, the spread grid
    ''' prices closing it at 420.00 against the close's 350.00 (-700.00 a unit at multiplier 10).
    ''' Square Off @Best Price stores the closing Ulta spread, which the Spread Order Book lists,
    ''' and the spread grid's exports (Excel, CSV) hold its rows.
    ''' </summary>
    <Fact>
    Public Sub ClientwisePositionSquaresOffAndExportsAClientsSpread()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        AddTrade(1001, 2, 6001000, "TM01", "CLI1", "TM02", "OWN")
        AddTrade(1002, 2, 6035000, "TM02", "OWN", "TM01", "CLI1")
        Dim Idx As Integer = Utility.GetSpreadSeriesIndex(1001, 1002)
        SyncLock TradingServer.Data
            TradingServer.Data.Orders.Add(New ExOrder With {.Id = "ORD900003", .Trader = "TM02", .Side = "S", .OrderType = "L", .Duration = "GFD", .ClientType = "O",
                                          .ClientCode = "OWN", .Status = "P", .ContractId = 1002, .OrgQty = 2, .PendQty = 2, .Price = 6040000, .Time = Date.Now})
            ' One more on offer than CLI1 holds: the best price quantity stays at the 2 held.
            TradingServer.Data.Orders.Add(New ExOrder With {.Id = "ORD900004", .Trader = "TM02", .Side = "S", .OrderType = "L", .Duration = "GFD", .ClientType = "O",
                                          .ClientCode = "OWN", .Status = "P", .ContractId = 1002, .OrgQty = 1, .PendQty = 1, .Price = 6040000, .Time = Date.Now})
        End SyncLock
        Assert.True(Exchange.WaitFor(Function() Init.SpreadSeriesArr(Idx).SpreadPriceArr(0).BQty > 0), "far month offer")
        Main.ClientwisePositionToolStripMenuItem.PerformClick()
        Dim F As frmQR_ClientwisePosition = Application.OpenForms.OfType(Of frmQR_ClientwisePosition).First
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath, "spreads.xls"), Csv As String = IO.Path.ChangeExtension(File, "csv")
        F.btnQuery.PerformClick()
        Try
            F.FillSpreadGrid()
            Dim Sheet As FarPoint.Win.Spread.SheetView = F.SpreadGrid.Sheets(0)
            Sheet.ActiveRowIndex = Enumerable.Range(0, Sheet.RowCount).First(Function(R) Sheet.Cells(R, frmQR_ClientwisePosition.cSpreadGrid.ClientCode).Text = "CLI1")
            Assert.Equal({"Sidha", "2", "420", "-700"}, {frmQR_ClientwisePosition.cSpreadGrid.BadlaType, frmQR_ClientwisePosition.cSpreadGrid.AvaQty, frmQR_ClientwisePosition.cSpreadGrid.AvaPrice,
                                                         frmQR_ClientwisePosition.cSpreadGrid.Profit}.Select(Function(C) CStr(Sheet.Cells(Sheet.ActiveRowIndex, C).Value)))
            F.tsmiCmsSFBestPrice.PerformClick()
            Assert.StartsWith("Square Off @Best Price order placed", F.lblReplyText.Text)
            Main.SpreadOrderBookPendingToolStripMenuItem.PerformClick()
            Dim Book As frmPendingSpreadOrders = Global.SELDAREX.My.MyProject.Forms.frmPendingSpreadOrders
            With Book.MainGrid.Sheets(0)
                Assert.Contains("Ulta 2 420.00", Enumerable.Range(0, .RowCount).Select(Function(R) String.Join(" ", .Cells(R, frmPendingSpreadOrders.cMainGrid.BadlaType).Text,
                                                                                                            .Cells(R, frmPendingSpreadOrders.cMainGrid.RemQty).Text, .Cells(R, frmPendingSpreadOrders.cMainGrid.Price).Text)))
            End With
            Book.Close()

            Export(F.ExportToMSExcelToolStripMenuItem, "Save Formatted Excel", File)
            Dim Cells = ExcelRows(File)
            Assert.Equal(Sheet.RowCount, Cells.Count)
            Assert.Contains(Cells, Function(C) C(frmQR_ClientwisePosition.cSpreadGrid.ClientCode) = "CLI1" AndAlso C(frmQR_ClientwisePosition.cSpreadGrid.Profit) = "-700")
            ' Export to CSV, named as the export window's flags know it: the header, then the rows.
            Export(F.ToolStripMenuItem3, "Save Formatted CSV With Headers", Csv)
            Assert.Equal(Sheet.RowCount + 1, IO.File.ReadAllLines(Csv).Length)
        Finally
            F.Close()
            IO.File.Delete(File)
            IO.File.Delete(Csv)
        End Try
    End Sub

    <Fact>
    Public Sub MarketSummaryShowsTheDayOfEachContract()
        Exchange.Reset()
        Dim F As frmQR_MarketSummary = BackOfficeTests.Opened(Of frmQR_MarketSummary)(Exchange.LogOn().MarketSummaryToolStripMenuItem)
        Try
            ' The stand-in's day in gold: 2 at 60010.00 and 1 at 60000.00, multiplier 10.
            Dim R As Integer = Row(F, frmQR_MarketSummary.cMainGrid.SeriesCode, Init.SeriesArr(Utility.FindSeriesArrIndex(1001)).SeriesCode)
            Assert.Equal({60010D, 60000D, 60000D, 3D, 2D, 1800200D},
                         {frmQR_MarketSummary.cMainGrid.High, frmQR_MarketSummary.cMainGrid.Low, frmQR_MarketSummary.cMainGrid.Close,
                          frmQR_MarketSummary.cMainGrid.Volume, frmQR_MarketSummary.cMainGrid.Trades, frmQR_MarketSummary.cMainGrid.Value}.Select(Function(C) CDec(Cell(F, R, C))).ToArray)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DeliveryClientwisePositionShowsTheDeliveryContracts()
        Exchange.Reset()
        AddTrade(2001, 2, 6012000, "TM01", "CLI1", "TM02", "OWN")
        Exchange.LogOn().ClientwisePositionToolStripMenuItem1.PerformClick()
        Dim F As frmQR_ClientwisePosition_DC = Application.OpenForms.OfType(Of frmQR_ClientwisePosition_DC).First
        F.btnQuery.PerformClick()
        Try
            Assert.Equal(2, Rows(F))
            Assert.Equal(2, CInt(Cell(F, Row(F, frmQR_ClientwisePosition_DC.cMainGrid.ClientCode, "CLI1"), frmQR_ClientwisePosition_DC.cMainGrid.NetQuantity)))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IntegratedNetPositionMarksEachClientsTradesToTheMarket()
        Dim F As frmMTM = BackOfficeTests.Opened(Of frmMTM)(ClientBuysGold().DailyMTMToolStripMenuItem)
        Try
            Dim R As Integer = Row(F, frmMTM.cMainGrid.TraderCode, "TM01", frmMTM.cMainGrid.ClientCode, "CLI1")
            Assert.Equal({3D, 1800300D, 3D, -1800300D}, {frmMTM.cMainGrid.BuyQty, frmMTM.cMainGrid.BuyValue, frmMTM.cMainGrid.NetQty, frmMTM.cMainGrid.NetValue}.
                         Select(Function(C) CDec(Cell(F, R, C))).ToArray)
            Assert.Equal(-1800300D + 3 * CDec(Cell(F, R, frmMTM.cMainGrid.MktPrice)) * 10, CDec(Cell(F, R, frmMTM.cMainGrid.MTMGL)))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MarginUtilizationShowsEachClientsMarginAndMTM()
        Dim F As frmClientwiseMargin_MTM = BackOfficeTests.Opened(Of frmClientwiseMargin_MTM)(ClientBuysGold().MarginUtilizationMTMToolStripMenuItem)
        Try
            ' Initial margin 5% of 3 x 60050.00 x 10.
            Dim R As Integer = Row(F, frmClientwiseMargin_MTM.cMainGrid.ClientCode, "CLI1")
            Assert.Equal({60050D, 3D, 1200D, 90075D}, {frmClientwiseMargin_MTM.cMainGrid.AppliedClosePrice, frmClientwiseMargin_MTM.cMainGrid.OpenPosition,
                                                       frmClientwiseMargin_MTM.cMainGrid.TotalMTM, frmClientwiseMargin_MTM.cMainGrid.IMAmt}.Select(Function(C) CDec(Cell(F, R, C))).ToArray)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MarginReportFromAdminShowsEachClientsMTMAndInitialMargin()
        Dim F As frmMarginCollRep = BackOfficeTests.Opened(Of frmMarginCollRep)(ClientBuysGold().MarginCollectingReportToolStripMenuItem)
        Try
            Dim R As Integer = Row(F, frmMarginCollRep.cMainGrid.ClientCode, "CLI1")
            Assert.Equal({1200D, -90075D}, {CDec(Cell(F, R, frmMarginCollRep.cMainGrid.MTMmargin)), CDec(Cell(F, R, frmMarginCollRep.cMainGrid.InitialMargin))})
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TMsPendingOrdersListsTheMembersOrders()
        Exchange.Reset()
        Dim F As frmQR_MemberOrders = BackOfficeTests.Opened(Of frmQR_MemberOrders)(Exchange.LogOn().MembersOrdersToolStripMenuItem)
        Try
            ' The stand-in's book holds seven futures orders of the member's two traders.
            Assert.Equal(7, Rows(F))
            Dim R As Integer = Row(F, frmQR_MemberOrders.cMainGrid.OrderID, "ORD000004")
            Assert.Equal({"TM01", "Sell", "2", "60040"}, {Cell(F, R, frmQR_MemberOrders.cMainGrid.Trader), Cell(F, R, frmQR_MemberOrders.cMainGrid.BuySell),
                                                     Cell(F, R, frmQR_MemberOrders.cMainGrid.Quantity), Cell(F, R, frmQR_MemberOrders.cMainGrid.Price)}.Select(Function(V) CStr(V)).ToArray)
            ' The grid is sorted by dealer; each row is drawn in its own side's colour, Sell red.
            Assert.All(Enumerable.Range(0, Rows(F)), Sub(I) Assert.Equal(If(CStr(Cell(F, I, frmQR_MemberOrders.cMainGrid.BuySell)) = "Sell", Color.Red, Color.Blue),
                                                                      F.MainGrid.Sheets(0).Rows(I).ForeColor))
            ' A bracket typed into the search on the dealer column matches no dealer and is dropped.
            F.MainGrid.Sheets(0).SetActiveCell(0, frmQR_MemberOrders.cMainGrid.Trader)
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.MainGrid, {New KeyPressEventArgs("["c)})
            Assert.Equal("", F.lblSearch.Text)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TMsTradesListsBothSidesOfTheMembersTrades()
        Exchange.Reset()
        Dim F As frmQR_TMTrades = BackOfficeTests.Opened(Of frmQR_TMTrades)(Exchange.LogOn().TMsTradesToolStripMenuItem)
        Try
            Assert.Equal(8, Rows(F))
            Dim R As Integer = Row(F, frmQR_TMTrades.cMainGrid.TradeId, "TRD000001", frmQR_TMTrades.cMainGrid.BuySale, "Sell")
            Assert.Equal("TM02", CStr(Cell(F, R, frmQR_TMTrades.cMainGrid.TraderCd)).Trim)
            Assert.Equal(60010D, CDec(Cell(F, R, frmQR_TMTrades.cMainGrid.Price)))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NoTradesShowTheWindowsOwnMessage()
        Exchange.Reset()
        SyncLock TradingServer.Data
            TradingServer.Data.Trades.Clear()
        End SyncLock
        Dim F As frmQR_TMTrades = BackOfficeTests.Opened(Of frmQR_TMTrades)(Exchange.LogOn().TMsTradesToolStripMenuItem)
        Try
            Assert.Equal("Get TM's Trades Query Processed!", BackOfficeTests.StatusLine(F).Text)
            Assert.Equal(0, Rows(F))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MembersTradesListsTheTradesWithTheirTraders()
        Exchange.Reset()
        Dim F As frmQR_MemberTrades = BackOfficeTests.Opened(Of frmQR_MemberTrades)(Exchange.LogOn().MembersTradesToolStripMenuItem)
        Try
            Assert.Equal(8, Rows(F))
            Dim R As Integer = Row(F, frmQR_MemberTrades.cMainGrid.TradeId, "1", frmQR_MemberTrades.cMainGrid.BuySell, "Buy")
            Assert.Equal({"TM01", "2", "60010"}, {Cell(F, R, frmQR_MemberTrades.cMainGrid.Trader), Cell(F, R, frmQR_MemberTrades.cMainGrid.Quantity),
                                               Cell(F, R, frmQR_MemberTrades.cMainGrid.Price)}.Select(Function(V) CStr(V)).ToArray)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GroupTradesListOnlyTheTradesOfTheTradersGroup()
        Exchange.Reset()
        Dim F As frmQR_GroupTrades = BackOfficeTests.Opened(Of frmQR_GroupTrades)(Exchange.LogOn().GroupToolStripMenuItem)
        Try
            ' TM01 is alone in group 1: its side of each of the four trades.
            Assert.Equal(4, Rows(F))
            Assert.Equal(4, Enumerable.Range(0, 4).Count(Function(R) CStr(Cell(F, R, frmQR_GroupTrades.cMainGrid.Trader)) = "TM01"))
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ProductContractAndInstitutionMastersListTheDownloadedMasters()
        Dim Main As Start = Exchange.LogOn()
        Dim Product As frmQR_ProductMaster = BackOfficeTests.Opened(Of frmQR_ProductMaster)(Main.ProductMasterToolStripMenuItem)
        Dim Contract As frmQR_SeriesMaster = BackOfficeTests.Opened(Of frmQR_SeriesMaster)(Main.SeriesMasterToolStripMenuItem)
        Dim Inst As frmQR_InstMaster = BackOfficeTests.Opened(Of frmQR_InstMaster)(Main.InstMasterToolStripMenuItem)
        Try
            Assert.Equal(TradingServer.Data.Products.Count, Rows(Product))
            Assert.Equal(TradingServer.Data.Contracts.FindAll(Function(C) Not C.Delivery).Count, Rows(Contract))
            Assert.Equal("First Institution", CStr(Cell(Inst, Row(Inst, frmQR_InstMaster.cMainGrid.InstCode, "INST01"), frmQR_InstMaster.cMainGrid.InstName)))
        Finally
            Product.Close() : Contract.Close() : Inst.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PendingSessionTimingListsTheSessionsStillToEnd()
        Exchange.Reset()
        Dim F As frmQR_PendingSession = BackOfficeTests.Opened(Of frmQR_PendingSession)(Exchange.LogOn().PendingSessionToolStripMenuItem)
        Try
            Assert.Equal(TradingServer.Data.Sessions.FindAll(Function(S) S.EndTime > Now.TimeOfDay).Count, Rows(F))
            ' End of day runs to midnight: no end time.
            Assert.Equal({"23:50:00", "--"}, {CStr(Cell(F, Row(F, 0, "EoD"), 1)), CStr(Cell(F, Row(F, 0, "EoD"), 2))})
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ExchangeCalendarListsTheHolidays()
        Exchange.Reset()
        Dim F As frmQR_ExchCalendar = BackOfficeTests.Opened(Of frmQR_ExchCalendar)(Exchange.LogOn().ExchangeCalendarToolStripMenuItem)
        Try
            Assert.Equal(3, Rows(F))
            Dim R As Integer = Row(F, frmQR_ExchCalendar.cMainGrid.Occation, "Christmas")
            Assert.Equal("25 Dec, 2025", F.MainGrid.Sheets(0).GetText(R, frmQR_ExchCalendar.cMainGrid.ODate))
            Assert.Equal("No", CStr(Cell(F, R, frmQR_ExchCalendar.cMainGrid.MarketOpen)))
        Finally
            F.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The query set's trade book query, asked twice: each time TM01's four trades are written to the
    ''' trade file. Two more make six, one full packet: all six are written, the price 60010.50
    ''' with its decimals. A seventh starts a second packet: all seven are written, though another
    ''' query button is clicked while the query waits.
    ''' </summary>
    <Fact>
    Public Sub QuerySetTradeBookWritesTheTradeFileEachTime()
        Exchange.Reset()
        Dim Main As Start = Exchange.LogOn()
        Dim F As frmQuerySet = Global.SELDAREX.My.MyProject.Forms.frmQuerySet
        Dim TradeFile As String = IO.Path.Combine(Init.PathStr, Init.TradeFileName)
        ' The download's trade file, which the query replaces in a layout of its own.
        Dim Downloaded() As Byte = IO.File.ReadAllBytes(TradeFile)
        F.MdiParent = Main
        F.Show()
        Try
            For Each Ask As Integer In {1, 2}
                IO.File.Delete(TradeFile)
                F.BtnTrade.PerformClick()
                Assert.Equal(4, IO.File.ReadAllLines(TradeFile).Length)
            Next
            AddTrade(1001, 1, 6001050, "TM01", "CLI1", "TM02", "OWN")
            AddTrade(1001, 1, 6001000, "TM01", "CLI1", "TM02", "OWN")
            IO.File.Delete(TradeFile)
            F.BtnTrade.PerformClick()
            Dim Lines() As String = IO.File.ReadAllLines(TradeFile)
            Assert.Equal(6, Lines.Length)
            Assert.Equal("60010.5", Lines(4).Split("|"c)(3))
            AddTrade(1001, 1, 6001000, "TM01", "CLI1", "TM02", "OWN")
            Dim Click As New Timer With {.Interval = 1}
            AddHandler Click.Tick, Sub()
                                       Click.Dispose()
                                       F.BtnRetOrd.PerformClick()
                                   End Sub
            Click.Start()
            F.BtnTrade.PerformClick()
            Assert.Equal(7, IO.File.ReadAllLines(TradeFile).Length)
        Finally
            F.Close()
            IO.File.WriteAllBytes(TradeFile, Downloaded)
        End Try
    End Sub

    ''' <summary>
    ''' The query set's position transfer and institutional order queries write each record's own
    ''' fields: the transfers' 16-character request ids and prices with decimals, and the protection,
    ''' reason and client type of orders for an institution whose code starts with another letter
    ''' than its type. Four transfers and two orders of each kind, so that each reply comes in a read
    ''' of its own.
    ''' </summary>
    <Fact>
    Public Sub QuerySetTransferAndInstitutionalOrderFilesHoldEachField()
        Exchange.Reset()
        Dim Main As Start = Exchange.LogOn()
        SyncLock TradingServer.Data
            For N As Integer = 1 To 4
                BackOfficeHandlers.BO().PosXfers.Add(New PosXfer With {.Id = "PT0000000000000" & N, .Member = "TM01", .Trader = "TM01", .Client = "INST01",
                                                     .Side = "B", .Confirm = "N", .ContractId = 1001, .Qty = 3, .Price = 600150})
            Next
            For Each Id As String In {"P1", "P2", "R1", "R2"}
                TradingServer.Data.Orders.Add(New ExOrder With {.Id = "INS0000" & Id, .Trader = "TM01", .ContractId = 1005, .Side = "S", .OrgQty = 2,
                                              .PendQty = 2, .Price = 655000, .Trigger = 500, .ReasonId = 7, .OrderType = "L", .Duration = "GFD",
                                              .ClientCode = "FUND01", .ClientType = "I", .Status = Left(Id, 1), .Time = Now})
            Next
        End SyncLock
        Dim F As frmQuerySet = Global.SELDAREX.My.MyProject.Forms.frmQuerySet
        Dim Files() As String = {Init.PositionTrasFileName, Init.RetInstOrdFileName, Init.PendInstOrdFileName}.Select(Function(N) IO.Path.Combine(Init.PathStr, N)).ToArray
        ' The download's files, which the queries replace in layouts of their own.
        Dim Kept()() As Byte = Files.Select(Function(P) If(IO.File.Exists(P), IO.File.ReadAllBytes(P), Nothing)).ToArray
        F.MdiParent = Main
        F.Show()
        Try
            F.BtnPOSXfer.PerformClick()
            F.BtnRetInstOrd.PerformClick()
            F.BtnPendInstOrd.PerformClick()
            Dim Transfers() As String = IO.File.ReadAllLines(Files(0))
            Assert.Equal({"PT00000000000001", "PT00000000000002", "PT00000000000003", "PT00000000000004"}, Transfers.Select(Function(L) L.Split("|"c)(3)))
            ' Price with its decimals; client code (the record's 2 bytes of it), confirmation and side.
            Assert.Equal("6001.5", Transfers(3).Split("|"c)(2))
            Assert.Equal({"IN", "N", "B"}, Transfers(3).Split("|"c).Skip(4))
            Dim Returned() As String = IO.File.ReadAllLines(Files(1))(1).Split("|"c)
            Assert.Equal({"500", "7", "I"}, {Returned(3), Returned(4), Returned(12)})
            Assert.Equal("500", IO.File.ReadAllLines(Files(2))(1).Split("|"c)(3))
        Finally
            F.Close()
            For i As Integer = 0 To Files.Length - 1
                If Kept(i) Is Nothing Then IO.File.Delete(Files(i)) Else IO.File.WriteAllBytes(Files(i), Kept(i))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub SingleQueryWritesTheFlatFilesInTheQuerySession()
        Exchange.Reset()
        Dim Main As Start = Exchange.LogOn()
        Dim Session As Integer = Init.CurrSess
        Dim Counts() As String = Nothing, Done As String = ""
        Exchange.WhenShown(Of frmMELMEVIA)(Function(M) True,
                                          Sub(M)
                                              ' The session the exchange's status broadcast would have set.
                                              Init.CurrSess = Init.eSessionTypes.eSession_QueryWS
                                              M.btnQuery.PerformClick()
                                              Done = M.lblReplyText.Text
                                              Counts = {M.lblTMTrades_NO.Text, M.lblMemberTrades_NO.Text, M.lblGroupTrades_NO.Text, M.lblMemberOrders_NO.Text, M.lblTrades_No.Text}
                                              M.btnClose.PerformClick()
                                          End Sub)
        Try
            Main.SingleQueryForAllFlatFilesToolStripMenuItem.PerformClick()
            Assert.Equal("Download Complete!", Done)
            ' Both sides of the member's four trades, TM01's group's four, the member's seven
            ' futures orders, TM01's own four trades.
            Assert.Equal({"8", "8", "4", "7", "4"}, Counts)
            Assert.True(IO.Directory.GetFiles(IO.Path.Combine(Init.PathStr, "EXPORT" & Now.Year)).Length >= 5)
        Finally
            Init.CurrSess = Session
        End Try
    End Sub

    <Fact>
    Public Sub ReportPendingOrdersListTheTradersOrdersForPrintingOnly()
        Exchange.Reset()
        Exchange.LogOn().MnuRepPendOrd.PerformClick()
        Dim F As frmPendingOrders = Application.OpenForms.OfType(Of frmPendingOrders).First
        Try
            ' TM01's one pending futures order in the stand-in's book.
            F.btnRefresh.PerformClick()
            Assert.Equal(1, Rows(F))
            Assert.True(F.BtnPrint.Visible)
            Assert.False(F.btnChange.Visible Or F.btnRemove.Visible Or F.btnRemoveAll.Visible)
        Finally
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ReportTradeBookListsTheTradersTrades()
        Exchange.Reset()
        Exchange.LogOn().MnuRepTradeBook.PerformClick()
        Dim F As frmTradeBook = Application.OpenForms.OfType(Of frmTradeBook).First
        Try
            ' TM01's side of the stand-in's four trades.
            F.btnRefresh.PerformClick()
            Assert.Equal(4, Rows(F))
            Assert.True(F.BtnPrint.Visible)
        Finally
            F.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Once a visible window with the title is up, runs the action on it from the message loop
    ''' (for the dialogs the program makes on the spot: the file dialog, the print preview).
    ''' </summary>
    Private Shared Sub WhenTitled(ByVal Title As String, ByVal Action As Action(Of Form))
        WhenUp(Function(F) F.Text = Title, Action)
    End Sub

    Private Shared Sub WhenUp(ByVal Which As Func(Of Form, Boolean), ByVal Action As Action(Of Form))
        Dim Poll As New Timer With {.Interval = 50}
        AddHandler Poll.Tick, Sub()
                                  Dim Frm As Form = Application.OpenForms.Cast(Of Form).ToArray.FirstOrDefault(Function(F) F.Visible AndAlso Which(F))
                                  If Frm Is Nothing Then Return
                                  Poll.Dispose()
                                  Action(Frm)
                              End Sub
        Poll.Start()
    End Sub

    Private Shared Function All(Of T As Control)(ByVal Parent As Control) As IEnumerable(Of T)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(C) If(TypeOf C Is T, {CType(C, T)}, All(Of T)(C)))
    End Function

    ''' <summary>
    ''' Exports the window's grid through its context menu item and the export window, saving to
    ''' File in the save dialog titled Title.
    ''' </summary>
    Private Shared Sub Export(ByVal Item As ToolStripMenuItem, ByVal Title As String, ByVal File As String)
        IO.File.Delete(File)
        WhenTitled(Title, Sub(Dlg)
                              All(Of ComboBox)(Dlg).First(Function(C) Not C.Text.Contains("(*.")).Text = File
                              All(Of Button)(Dlg).First(Function(B) B.Text.Replace("&", "") = "Save").PerformClick()
                          End Sub)
        Exchange.WhenShown(Of frmExport)(Function(E) True, Sub(E) E.btnExport.PerformClick())
        Item.PerformClick()
        Assert.True(IO.File.Exists(File), File)
    End Sub

    ''' <summary>The cells' texts of an exported Excel file (SpreadsheetML), row by row.</summary>
    Private Shared Function ExcelRows(ByVal File As String) As List(Of List(Of String))
        Return XElement.Load(File).Descendants.Where(Function(E) E.Name.LocalName = "Row").Select(Function(R) R.Descendants.Where(Function(E) E.Name.LocalName = "Data").Select(Function(D) D.Value).ToList).ToList
    End Function

    <Fact>
    Public Sub ExportWritesTheRowsShownToExcelAndXml()
        Exchange.Reset()
        Dim F As frmQR_MarketSummary = BackOfficeTests.Opened(Of frmQR_MarketSummary)(Exchange.LogOn().MarketSummaryToolStripMenuItem)
        Dim Dir As String = IO.Path.GetTempPath
        Try
            Dim Code As String = Init.SeriesArr(Utility.FindSeriesArrIndex(1001)).SeriesCode
            Export(F.MnuExpToxlswithHD, "Save Formatted Excel with Headers", IO.Path.Combine(Dir, "summary.xls"))
            Dim Cells = ExcelRows(IO.Path.Combine(Dir, "summary.xls"))
            ' The header row (the bound table's columns), then the contracts shown, with their volume.
            Assert.Equal("SeriesCode", Cells(0)(frmQR_MarketSummary.cMainGrid.SeriesCode))
            Assert.Equal(Rows(F) + 1, Cells.Count)
            Assert.Equal("3", Cells.First(Function(C) C(frmQR_MarketSummary.cMainGrid.SeriesCode) = Code)(frmQR_MarketSummary.cMainGrid.Volume))

            ' Cancel in the save dialog writes nothing, neither under the suggested name nor the fallback.
            WhenTitled("Save Formatted Excel with Headers", Sub(Dlg) All(Of Button)(Dlg).First(Function(B) B.Text.Replace("&", "") = "Cancel").PerformClick())
            Exchange.WhenShown(Of frmExport)(Function(E) True, Sub(E) E.btnExport.PerformClick())
            F.MnuExpToxlswithHD.PerformClick()
            Assert.False({"Market Summary", "Market Summary.xls", IO.Path.Combine(Application.StartupPath, "test.xls")}.Any(Function(N) IO.File.Exists(N)))

            Export(F.ExportToXmlToolStripMenuItem, "Save Formatted XML", IO.Path.Combine(Dir, "summary.xml"))
            Dim Xml As XElement = XElement.Load(IO.Path.Combine(Dir, "summary.xml"))
            Assert.Equal(Rows(F), Xml.Elements("fpRow").Count)
            Assert.Equal("60010", Xml.Elements("fpRow").First(Function(R) R.Elements.Any(Function(E) E.Value = Code)).Elements.ElementAt(frmQR_MarketSummary.cMainGrid.High).Value)
        Finally
            F.Close()
            IO.File.Delete(IO.Path.Combine(Dir, "summary.xls"))
            IO.File.Delete(IO.Path.Combine(Dir, "summary.xml"))
        End Try
    End Sub

    <Fact>
    Public Sub PrintShowsAPreviewOfTheGridsPages()
        Exchange.Reset()
        Dim F As frmQR_MemberTrades = BackOfficeTests.Opened(Of frmQR_MemberTrades)(Exchange.LogOn().MembersTradesToolStripMenuItem)
        Dim Pages As Integer = 0
        Try
            F.BtnPrint.PerformClick()
            WhenTitled("Print Preview", Sub(Preview)
                                            Pages = All(Of PictureBox)(Preview).Count(Function(P) P.Image IsNot Nothing)
                                            Preview.Close()
                                        End Sub)
            Global.SELDAREX.My.MyProject.Forms.printopts.btnPreview.PerformClick()
            Assert.Equal(1, Pages)
        Finally
            Global.SELDAREX.My.MyProject.Forms.printopts.Close()
            F.Close()
        End Try
    End Sub

    Private Shared Function ColumnNames(ParamArray names As String()) As DataTable
        Dim t As New DataTable
        t.Columns.Add(" ")
        t.Columns.Add("ColName")
        For Each n As String In names
            t.Rows.Add(Nothing, n)
        Next
        Return t
    End Function

    <Fact>
    Public Sub ExportKeepsOnlyTheTickedColumnsOfTheBoundTable()
        Using f As New frmColumnSel, target As New FarPoint.Win.Spread.FpSpread
            f.ExpGrid.Sheets(0).DataSource = ColumnNames("Occasion", "ODate", "Day")
            f.ConfExpGrid()
            f.ExpGrid.Sheets(0).Cells(0, 0).Value = True
            f.ExpGrid.Sheets(0).Cells(1, 0).Value = False
            f.ExpGrid.Sheets(0).Cells(2, 0).Value = True
            Dim data As New DataTable
            data.Columns.Add("Occasion")
            data.Columns.Add("ODate", GetType(DateTime))
            data.Columns.Add("Day")
            data.Rows.Add("Diwali", #11/1/2024#, "Friday")
            target.Sheets.Add(New FarPoint.Win.Spread.SheetView)
            target.Sheets(0).DataSource = data

            f.ExportGrid(target)

            Assert.Equal({"Occasion", "Day"}, target.Sheets(0).Columns.Select(Function(c) c.DataField).ToArray)
            Assert.Equal("Friday", target.Sheets(0).GetText(0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ClearingTheSelectAllBoxClearsEveryColumn()
        Using f As New frmExport
            f.ExpGrid.Sheets(0).DataSource = ColumnNames("Occasion", "ODate", "Day")
            f.Show()
            Application.DoEvents()
            For i As Integer = 1 To 3
                f.ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next

            ' A click in the select-all row's box, the frozen first row under the hidden header.
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                Invoke(f.ExpGrid, {New MouseEventArgs(MouseButtons.Left, 1, 15, 15, 0)})

            Assert.False(CBool(f.ExpGrid.Sheets(0).Cells(0, 0).Value))
            For i As Integer = 1 To 3
                Assert.False(CBool(f.ExpGrid.Sheets(0).Cells(i, 0).Value))
            Next
        End Using
    End Sub

End Class
