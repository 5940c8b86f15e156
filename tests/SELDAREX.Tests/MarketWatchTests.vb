Imports SELDAREX
Imports FarPoint.Win.Spread

''' <summary>
''' Market View and Alerts: the futures and delivery market watches with their create, delete,
''' close-all, column and depth windows, the market watch query, the asset, margin and spot price
''' views, the exchange messages, the information window, broadcast testing and the alerts, from
''' Start's menus against the stand-in's data and broadcast.
''' </summary>
Public Class MarketWatchTests
    Implements IDisposable, IClassFixture(Of MarketWatchTests.LoggedOff)

    ''' <summary>The program's files these jobs write, put back after each test.</summary>
    Private Shared ReadOnly Files() As String = {"MWConfig.xml", "MWDCConfig.xml", "AlertMainSet.xml", "AlertGridSet.xml"}
    ''' <summary>
    ''' Maps each file name to its text from before the test. Nothing stands for a file that did not
    ''' exist, and Dispose deletes such a file.
    ''' </summary>
    Private Saved As New Dictionary(Of String, String)

    Public Sub New()
        ' xUnit makes a new instance per test, so the files are read again before each test.
        For Each F As String In Files
            Saved(F) = If(IO.File.Exists(InBin(F)), IO.File.ReadAllText(InBin(F)), Nothing)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Main As Start = Exchange.MainWindow()
        ' Market watch windows and other child windows are closed before the files are written
        ' back.
        For Each Frm As Form In Main.MdiChildren
            Frm.Close()
        Next
        For Each F As String In Files
            If Saved(F) Is Nothing Then IO.File.Delete(InBin(F)) Else IO.File.WriteAllText(InBin(F), Saved(F))
        Next
        ' The tool menus list the saved market watches ahead of their four fixed items.
        For Each Menu As ToolStripDropDownButton In {Main.ToolStripDropDownButton1, Main.ToolStripDropDownButtonDC}
            ' Items are removed from the end, so a removal never shifts the items still to be
            ' removed. All but the last four go: with 6 items, indices 1 and then 0 are removed.
            ' With four items or fewer, the loop does not run.
            For i As Integer = Menu.DropDownItems.Count - 5 To 0 Step -1
                Menu.DropDownItems.RemoveAt(i)
            Next
        Next
        ' The saved market watches are listed again, read from the restored files.
        Utility.AddMenuItem()
        Utility.AddMenuItemDC()
        ' The alert rules in memory are cleared too, matching the restored alert files.
        ReDim Init.AlertSetArr(-1)
    End Sub

    ''' <summary>Leaves the program logged off after these tests.</summary>
    Public Class LoggedOff
        Implements IDisposable
        ''' <summary>
        ''' As an xUnit class fixture, this runs once, after the last test of the class.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
        End Sub
    End Class

    Private Shared Function InBin(ByVal Name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name)
    End Function

    ''' <summary>The first visible window of type T (and caption), once it is shown.</summary>
    Private Shared Function Shown(Of T As Form)(Optional ByVal Caption As String = Nothing) As T
        ' Frm is set inside the lambda each time WaitFor polls, so after success it holds the
        ' window that was found. A failed wait fails the test with the type name.
        Dim Frm As T = Nothing
        Assert.True(Exchange.WaitFor(Function()
                                         Frm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(F) F.Visible AndAlso (Caption Is Nothing OrElse F.Text = Caption))
                                         Return Frm IsNot Nothing
                                     End Function), GetType(T).Name & " shown")
        Return Frm
    End Function

    ''' <summary>A key pressed on a grid, as its KeyDown handler gets it.</summary>
    Private Shared Sub Press(ByVal Grid As FpSpread, ByVal Key As Keys)
        ' OnKeyDown is protected, so it is reached through reflection. The call dispatches to the
        ' grid's override and raises KeyDown as a real key press would.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, {New KeyEventArgs(Key)})
    End Sub

    ''' <summary>The stand-in trades a contract at a price after the day's other trades.</summary>
    Private Shared Sub Trade(ByVal ContractId As Integer, ByVal Price As Integer)
        ' The exchange's data is also used by its server threads, so the trade is added under its
        ' lock. The id is built from the price, so trades at different prices get distinct ids.
        SyncLock ExchangeServer.TradingServer.Data
            ExchangeServer.TradingServer.Data.Trades.Add(New ExchangeServer.ExTrade With {.Id = "TRD" & Price, .ContractId = ContractId, .Qty = 1,
                .Price = Price, .Time = Date.Today.AddHours(23), .Buyer = "TM02", .Seller = "TM02"})
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the index of the first row whose cell in Column holds the text, or -1 when no row
    ''' does.
    ''' </summary>
    Private Shared Function Row(ByVal Sheet As SheetView, ByVal Column As Integer, ByVal Text As String) As Integer
        For i As Integer = 0 To Sheet.RowCount - 1
            If Sheet.Cells(i, Column).Text = Text Then Return i
        Next
        Return -1
    End Function

    Private Shared Function Col(ByVal Name As String) As Integer
        ' ColCurrIdx is the column's current position in the grid, found by the column's name.
        Return Init.MWColArr(Utility.MWArrFindByColName(Name)).ColCurrIdx
    End Function

    Private Shared Function DCCol(ByVal Name As String) As Integer
        ' Same as Col, but through the delivery column array.
        Return Init.MWDCColArr(Utility.MWDCArrFindByColName(Name)).ColCurrIdx
    End Function

    Private Shared Function Items(ByVal Menu As ToolStripDropDownButton) As List(Of String)
        ' Returns the texts of a tool menu's items, in menu order.
        Return Menu.DropDownItems.Cast(Of ToolStripItem).Select(Function(I) I.Text).ToList
    End Function

    ''' <summary>The default futures market watch, as Market View > Market Watch opens it.</summary>
    Private Shared Function OpenMarketWatch(ByVal Main As Start) As frmMarketwatch
        Main.TouchlineToolStripMenuItem.PerformClick()
        ' The caption names the default layout, so Shown waits for that window and not for another
        ' market watch.
        Return Shown(Of frmMarketwatch)("Market Watch [ IIBX Default ]")
    End Function

    ''' <summary>The default delivery market watch, from the Mkt Watch (Delivery) tool menu.</summary>
    Private Shared Function OpenDeliveryWatch(ByVal Main As Start) As frmMarketwatchDC
        ' The delivery default is opened from its tool menu item, which is found by its text.
        Main.ToolStripDropDownButtonDC.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "IIBX Default").PerformClick()
        Return Shown(Of frmMarketwatchDC)("Market Watch (DC)[ IIBX Default ]")
    End Function

    ''' <summary>
    ''' Mkt Watch (Futures) > Create Market Watch with the name given, the GOLDM contracts ticked and
    ''' the contract name column not, and Configure's changes on the dialog.
    ''' </summary>
    Private Shared Sub CreateMarketWatch(ByVal Main As Start, ByVal Name As String, Optional ByVal Configure As Action(Of frmWMConfig) = Nothing)
        ' The condition waits until the contract grid is filled. Then each contract code starting
        ' with GOLDM is ticked and every other one is unticked, and the contract name column is
        ' unticked.
        Exchange.WhenShown(Of frmWMConfig)(Function(F) F.SeriesGrid.Sheets(0).RowCount > 0,
                                           Sub(F)
                                               F.txtMWName.Text = Name
                                               With F.SeriesGrid.Sheets(0)
                                                   For i As Integer = 0 To .RowCount - 1
                                                       .Cells(i, frmWMConfig.cSeriesGrid.SelFlag).Value = .Cells(i, frmWMConfig.cSeriesGrid.ContractCode).Text.StartsWith("GOLDM")
                                                   Next
                                               End With
                                               With F.ExpGrid.Sheets(0)
                                                   .Cells(Row(F.ExpGrid.Sheets(0), frmWMConfig.cExpGrid.ColCode, "ContractName"), frmWMConfig.cExpGrid.SelFlag).Value = False
                                               End With
                                               ' Configure runs last, so it can change anything set
                                               ' above just before the confirm.
                                               If Configure IsNot Nothing Then Configure(F)
                                               F.btnConfirm.PerformClick()
                                               ' If the confirm is refused, the dialog stays open,
                                               ' so it is closed here and the handler does not
                                               ' leave it up.
                                               If F.Visible Then F.Close()
                                           End Sub)
        Main.CreateTouchlineToolStripMenuItem.PerformClick()
    End Sub

    <Fact>
    Public Sub MarketWatchShowsTheContractsAndFollowsTheBroadcast()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Dim Sheet As SheetView = OpenMarketWatch(Main).MainGrid.Sheets(0)
        ' Rows are found by contract code, because the test does not rely on row order.
        Dim Gold As Integer = Row(Sheet, Col("ContractCode"), "GOLDMJAN27")

        Assert.Equal(8, Sheet.RowCount)
        Assert.Equal("GOLDM", Sheet.Cells(Gold, Col("ProductCode")).Text)
        ' Prices go to the exchange in hundredths, so 6050000 shows as 60500.0000 once the
        ' broadcast arrives. WaitFor covers the broadcast delay.
        Trade(1001, 6050000)
        Assert.True(Exchange.WaitFor(Function() Sheet.Cells(Gold, Col("LastTrdPrice")).Text = "60500.0000"), "last price from the broadcast")
        ' The deviation and the up trend follow from the same trade. The trend is read from MWArr
        ' at the index that FindSeriesId gives for contract 1001.
        Assert.Equal("0.83", Sheet.Cells(Gold, Col("DeviationPerc")).Text)
        Assert.Equal("U", Init.MWArr(Utility.FindSeriesId(1001)).Trend)
    End Sub

    <Fact>
    Public Sub CreatedMarketWatchIsSavedListedAndReopensWithItsContractsAndColumns()
        Dim Main As Start = Exchange.LogOn()
        ' The font is set on the dialog so the test can check that it is saved with the layout.
        CreateMarketWatch(Main, "Gold", Sub(F) F.TmpFont = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic))

        ' The unticked column is saved in SEL_COLUMNS with the suffix _0.
        Assert.Contains("ContractName_0", New Utility.MarketWatchSettings().GetElementByName("Gold").SEL_COLUMNS)
        Main.ToolStripDropDownButton1.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "Gold").PerformClick()
        Dim Sheet As SheetView = Shown(Of frmMarketwatch)("Market Watch [ Gold ]").MainGrid.Sheets(0)
        ' Only visible rows count here. Contracts that were not ticked stay in the sheet but are
        ' hidden, which leaves the two GOLDM futures and their spread.
        Dim Shows As List(Of String) = Enumerable.Range(0, Sheet.RowCount).Where(Function(i) Sheet.Rows(i).Visible).Select(Function(i) Sheet.Cells(i, Col("ContractCode")).Text).ToList
        Assert.Equal({"GOLDMJAN27", "GOLDMFEB27", "GOLDMJAN27-FEB27"}, Shows)
        Assert.False(Sheet.Columns(Col("ContractName")).Visible)
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, Sheet.DefaultStyle.Font.Style)
    End Sub

    <Fact>
    Public Sub CreateRefusesANameAlreadySaved()
        Dim Main As Start = Exchange.LogOn()
        Dim Said As String = ""
        ' The answer is registered before the create runs, so the refusal box is answered and its
        ' text kept.
        Exchange.AnswerMessageBox(DialogResult.OK, Sub(Text) Said = Text)
        CreateMarketWatch(Main, "WELLAFEN Default")

        Assert.Equal("Setting Name Alredy Exists.", Said)
        Dim Settings As New Utility.MarketWatchSettings
        Settings.ReadSettings()
        ' After the refused create, the file still holds exactly one layout with that name.
        Assert.Equal(1, Settings.MWDet.Cast(Of Utility.MWClass).Count(Function(M) M.Name = "WELLAFEN Default"))
    End Sub

    <Fact>
    Public Sub TouchlineMarketWatchHidesTheContractsWithoutMarketData()
        Dim Main As Start = Exchange.LogOn()
        ' With touchline on, only contracts with market data are shown. GOLDMJAN27 has data from
        ' the exchange and GOLDMFEB27 has none.
        CreateMarketWatch(Main, "Gold Touchline", Sub(F) F.ChkTouchLine.Checked = True)

        Main.ToolStripDropDownButton1.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "Gold Touchline").PerformClick()
        Dim Sheet As SheetView = Shown(Of frmMarketwatch)("Market Watch [ Gold Touchline ]").MainGrid.Sheets(0)
        Assert.True(Sheet.Rows(Row(Sheet, Col("ContractCode"), "GOLDMJAN27")).Visible)
        Assert.False(Sheet.Rows(Row(Sheet, Col("ContractCode"), "GOLDMFEB27")).Visible)
    End Sub

    <Fact>
    Public Sub DeletedMarketWatchIsGoneFromTheFileAndTheMenu()
        Dim Main As Start = Exchange.LogOn()
        Dim Settings As New Utility.MarketWatchSettings
        ' The default layout is saved again under a new name. A menu item with that name is put
        ' first, the same place where the tool menu lists saved watches ahead of its fixed items.
        Dim Copy As Utility.MWClass = Settings.GetElementByName("WELLAFEN Default")
        Copy.Name = "Gold"
        Settings.AddElement(Copy)
        Main.ToolStripDropDownButton1.DropDownItems.Insert(0, New ToolStripMenuItem(Copy.Name))
        Exchange.WhenShown(Of frmMWDel)(Function(F) True,
                                        Sub(F)
                                            ' In the deletion window, the row named Gold is ticked
                                            ' and then confirmed.
                                            F.ExpGrid.Sheets(0).Cells(Row(F.ExpGrid.Sheets(0), frmMWDel.cExpGrid.MWName, "Gold"), frmMWDel.cExpGrid.SelFlag).Value = True
                                            F.btnConfirm.PerformClick()
                                        End Sub)
        Main.DeleteMarketWatchToolStripMenuItem.PerformClick()

        ' A new settings object reads the file again, so Nothing shows that the layout is gone
        ' from it.
        Assert.Null(New Utility.MarketWatchSettings().GetElementByName("Gold"))
        Assert.DoesNotContain("Gold", Items(Main.ToolStripDropDownButton1))
    End Sub

    <Fact>
    Public Sub CloseAllClosesTheFuturesMarketWatches()
        Dim Main As Start = Exchange.LogOn()
        OpenMarketWatch(Main)
        OpenDeliveryWatch(Main)
        ' Close All acts on futures watches only, so the delivery window opened above stays open.
        Main.CloseAllToolStripMenuItem.PerformClick()

        Assert.True(Exchange.WaitFor(Function() Not Application.OpenForms.OfType(Of frmMarketwatch).Any))
        Assert.Single(Application.OpenForms.OfType(Of frmMarketwatchDC))
        ' The first item is the default layout opened above, and it is unchecked once its window
        ' closes.
        Assert.False(CType(Main.ToolStripDropDownButton1.DropDownItems(0), ToolStripMenuItem).Checked)
    End Sub

    <Fact>
    Public Sub ColumnChoiceKeepsTheColumnsChosen()
        Dim Main As Start = Exchange.LogOn()
        Dim Mw As frmMarketwatch = OpenMarketWatch(Main)
        ' The column window opens from the market watch's own menu. The message box that follows
        ' the confirm is answered from inside the handler, right before the click that shows it.
        Exchange.WhenShown(Of frmWMConfig)(Function(F) F.ExpGrid.Sheets(0).RowCount > 0,
                                           Sub(F)
                                               F.ExpGrid.Sheets(0).Cells(Row(F.ExpGrid.Sheets(0), frmWMConfig.cExpGrid.ColCode, "ContractName"), frmWMConfig.cExpGrid.SelFlag).Value = False
                                               Exchange.AnswerMessageBox(DialogResult.OK)
                                               F.btnConfirm.PerformClick()
                                           End Sub)
        Mw.mnuColumnSel.PerformClick()
        ' Closing and reopening the window shows that the column choice was saved, not only
        ' applied to the open window.
        Mw.Close()

        Dim Sheet As SheetView = OpenMarketWatch(Main).MainGrid.Sheets(0)
        Assert.False(Sheet.Columns(Col("ContractName")).Visible)
        Assert.True(Sheet.Columns(Col("ContractCode")).Visible)
    End Sub

    <Fact>
    Public Sub BestBuySellWindowShowsTheDepthOfTheRow()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Dim Mw As frmMarketwatch = OpenMarketWatch(Main)
        ' F5 on the active row opens the depth window for that row's contract.
        Mw.MainGrid.Sheets(0).ActiveRowIndex = Row(Mw.MainGrid.Sheets(0), Col("ContractCode"), "GOLDMJAN27")
        Press(Mw.MainGrid, Keys.F5)
        Dim Depth As SheetView = Shown(Of frmMWBBO)().BBOGrid.Sheets(0)

        ' Waiting for the second level's bid price means both levels have arrived before they are
        ' read.
        Assert.True(Exchange.WaitFor(Function() Depth.Cells(1, frmMWBBO.cBBOGrid.BidPrice).Text <> ""))
        ' Cells 0 to 3 of each level are read by position, and the prices are shown with thousands
        ' separators and two decimals.
        Assert.Equal({"5", "59,980.00", "60,020.00", "4"}, Enumerable.Range(0, 4).Select(Function(c) Depth.Cells(0, c).Text))
        Assert.Equal({"3", "59,970.00", "60,040.00", "2"}, Enumerable.Range(0, 4).Select(Function(c) Depth.Cells(1, c).Text))
    End Sub

    <Fact>
    Public Sub SpreadBestBuySellWindowShowsItsLegsAsTheyChange()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Dim Mw As frmMarketwatch = OpenMarketWatch(Main)
        ' F5 on the spread row opens the spread depth window, not the plain one.
        Mw.MainGrid.Sheets(0).ActiveRowIndex = Row(Mw.MainGrid.Sheets(0), Col("ContractCode"), "GOLDMJAN27-FEB27")
        Press(Mw.MainGrid, Keys.F5)
        Dim Spread As frmMWBBOSpread = Shown(Of frmMWBBOSpread)()
        ' A bid in the stand-in's book of the far leg, which had none.
        SyncLock ExchangeServer.TradingServer.Data
            ' The order price 6030000 in hundredths is the 60,300.00 expected below. The order is
            ' added under the data lock, as in Trade.
            ExchangeServer.TradingServer.Data.Orders.Add(New ExchangeServer.ExOrder With {.Id = "ORD9", .Trader = "TM02", .ContractId = 1002,
                .Side = "B", .OrgQty = 2, .PendQty = 2, .Price = 6030000, .OrderType = "L", .Duration = "DAY", .ClientCode = "OWN",
                .ClientType = "O", .Status = "P", .Time = Date.Today.AddHours(23)})
        End SyncLock

        ' The new far-leg bid reaches the window while it is open. Its price appears in cell 1 of
        ' the sell grid and its quantity 2 in cell 0.
        Assert.True(Exchange.WaitFor(Function() Spread.SellGrid.Sheets(0).Cells(0, 1).Text = "60,300.00"), "far leg bid")
        Assert.Equal("2", Spread.SellGrid.Sheets(0).Cells(0, 0).Text)
        Assert.Equal("350.00", Spread.lblClosePrice.Text)
    End Sub

    <Fact>
    Public Sub ExportLeavesOutTheRowsDeletedFromEitherMarketWatch()
        Dim Main As Start = Exchange.LogOn()
        ' The helper opens the export window from a menu item, records the contract code of every
        ' row handed to it and then cancels the export.
        Dim ExportedContracts As Func(Of ToolStripMenuItem, List(Of String)) =
            Function(Item)
                Dim Exported As New List(Of String)
                Exchange.WhenShown(Of frmExport)(Function(E) True,
                                                 Sub(E)
                                                     Exported.AddRange(E.tmpPassTbl.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("ContractCode"))))
                                                     E.btnCancel.PerformClick()
                                                 End Sub)
                Item.PerformClick()
                Return Exported
            End Function
        Dim Mw As frmMarketwatch = OpenMarketWatch(Main)
        Mw.MainGrid.Sheets(0).ActiveRowIndex = Row(Mw.MainGrid.Sheets(0), Col("ContractCode"), "GOLDMFEB27")
        ' Delete on the active row removes it from the market watch, and the export leaves it out:
        ' 8 rows less 1 gives 7.
        Press(Mw.MainGrid, Keys.Delete)
        Dim Futures As List(Of String) = ExportedContracts(Mw.ExportToCSVToolStripMenuItem)
        Assert.Equal(7, Futures.Count)
        Assert.DoesNotContain("GOLDMFEB27", Futures)

        Dim Dc As frmMarketwatchDC = OpenDeliveryWatch(Main)
        Dc.MainGrid.Sheets(0).ActiveRowIndex = Row(Dc.MainGrid.Sheets(0), DCCol("ContractCode"), "GOLDDLVJAN27")
        ' The delivery watch behaves the same way: 2 rows less the deleted one leaves 1.
        Press(Dc.MainGrid, Keys.Delete)
        Dim Delivery As List(Of String) = ExportedContracts(Dc.ExportToCSVToolStripMenuItem)
        Assert.Equal(1, Delivery.Count)
        Assert.DoesNotContain("GOLDDLVJAN27", Delivery)
    End Sub

    <Fact>
    Public Sub DeliveryMarketWatchShowsTheDeliveryContractsAndFollowsTheBroadcast()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Dim Sheet As SheetView = OpenDeliveryWatch(Main).MainGrid.Sheets(0)
        ' Delivery columns are found through the delivery column array.
        Dim Gold As Integer = Row(Sheet, DCCol("ContractCode"), "GOLDDLVJAN27")

        Assert.Equal(2, Sheet.RowCount)
        ' Each delivery contract shows the futures contract it is linked to.
        Assert.Equal("GOLDMJAN27", Sheet.Cells(Gold, DCCol("FContractCode")).Text)
        ' 6025000 in hundredths shows as 60250.0000, and the row's trend turns up.
        Trade(2001, 6025000)
        Assert.True(Exchange.WaitFor(Function() Sheet.Cells(Gold, DCCol("LastTrdPrice")).Text = "60250.0000"), "last price from the broadcast")
        Assert.Equal("U", Init.MWDCArr(Utility.FindSeriesDCId(2001)).Trend)
    End Sub

    <Fact>
    Public Sub DeliveryBestBuySellWindowShowsTheDepthOfTheRow()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Dim Dc As frmMarketwatchDC = OpenDeliveryWatch(Main)
        Dc.MainGrid.Sheets(0).ActiveRowIndex = Row(Dc.MainGrid.Sheets(0), DCCol("ContractCode"), "GOLDDLVJAN27")
        Press(Dc.MainGrid, Keys.F5)
        Dim Depth As SheetView = Shown(Of frmMWDCBBO)().BBOGrid.Sheets(0)

        ' The delivery depth grid is read with frmMWBBO's column enumeration, which means both
        ' grids put the bid price at the same position.
        Assert.True(Exchange.WaitFor(Function() Depth.Cells(0, frmMWBBO.cBBOGrid.BidPrice).Text <> ""))
        Assert.Equal({"1", "60,050.00", "60,150.00", "1"}, Enumerable.Range(0, 4).Select(Function(c) Depth.Cells(0, c).Text))
    End Sub

    <Fact>
    Public Sub DeliveryCreateSavesAndListsTheMarketWatch()
        Dim Main As Start = Exchange.LogOn()
        ' ToolStripMenuItem2 opens the delivery create dialog. The message box after the confirm
        ' is answered inside the handler, and the font is set so that its saving can be checked.
        Exchange.WhenShown(Of frmWMDCConfig)(Function(F) F.SeriesGrid.Sheets(0).RowCount > 0,
                                             Sub(F)
                                                 F.txtMWName.Text = "Delivery Gold"
                                                 F.TmpFont = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic)
                                                 Exchange.AnswerMessageBox(DialogResult.OK)
                                                 F.btnConfirm.PerformClick()
                                             End Sub)
        Main.ToolStripMenuItem2.PerformClick()

        Assert.NotNull(New Utility.MarketWatchDCSettings().GetElementByName("Delivery Gold"))
        Assert.Contains("Delivery Gold", Items(Main.ToolStripDropDownButtonDC))
        Main.ToolStripDropDownButtonDC.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "Delivery Gold").PerformClick()
        ' The saved font style is applied when the delivery watch opens.
        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, Shown(Of frmMarketwatchDC)("Market Watch (DC)[ Delivery Gold ]").MainGrid.Sheets(0).DefaultStyle.Font.Style)
    End Sub

    <Fact>
    Public Sub DeliveryDeleteRemovesTheMarketWatch()
        Dim Main As Start = Exchange.LogOn()
        Dim Settings As New Utility.MarketWatchDCSettings
        ' This follows the futures delete. The default delivery layout is saved under a new name
        ' and listed first in the tool menu, then removed through ToolStripMenuItem3.
        Dim Copy As Utility.MWDCClass = Settings.GetElementByName("WELLAFEN Default")
        Copy.Name = "Delivery Gold"
        Settings.AddElement(Copy)
        Main.ToolStripDropDownButtonDC.DropDownItems.Insert(0, New ToolStripMenuItem(Copy.Name))
        Exchange.WhenShown(Of frmMWDCDel)(Function(F) True,
                                          Sub(F)
                                              ' The deletion grid's row is found with frmMWDel's
                                              ' column enumeration.
                                              F.ExpGrid.Sheets(0).Cells(Row(F.ExpGrid.Sheets(0), frmMWDel.cExpGrid.MWName, "Delivery Gold"), frmMWDel.cExpGrid.SelFlag).Value = True
                                              F.btnConfirm.PerformClick()
                                          End Sub)
        Main.ToolStripMenuItem3.PerformClick()

        Assert.Null(New Utility.MarketWatchDCSettings().GetElementByName("Delivery Gold"))
        Assert.DoesNotContain("Delivery Gold", Items(Main.ToolStripDropDownButtonDC))
    End Sub

    <Fact>
    Public Sub DeliveryCloseAllClosesTheDeliveryMarketWatches()
        Dim Main As Start = Exchange.LogOn()
        OpenDeliveryWatch(Main)
        ' ToolStripMenuItem1 closes the delivery watches.
        Main.ToolStripMenuItem1.PerformClick()

        Assert.True(Exchange.WaitFor(Function() Not Application.OpenForms.OfType(Of frmMarketwatchDC).Any))
        ' The default's menu item loses its check mark once its window is closed.
        Assert.False(CType(Main.ToolStripDropDownButtonDC.DropDownItems(0), ToolStripMenuItem).Checked)
    End Sub

    <Fact>
    Public Sub MarketWatchQueryShowsTheServersTouchline()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Main.TouchlineQueryToolStripMenuItem.PerformClick()
        Dim Query As frmMarketWatchQuery = Shown(Of frmMarketWatchQuery)()
        ' The query asks the server for one contract's touchline, chosen by its code from the
        ' contract list.
        Query.cmbContract.SelectedItem = "SILVERMJAN27"
        Query.btnQuery.PerformClick()

        Assert.Equal("Market Watch Query Successful !", Query.lblReplyText.Text)
        With Query.MainGrid.Sheets(0)
            Assert.Equal("SILVERMJAN27", .Cells(0, frmMarketWatchQuery.cMainGrid.ContractCode).Text)
            ' The grid shows the server's buy price and last price with thousands separators, and
            ' the price band.
            Assert.Equal("71,900.00", .Cells(0, frmMarketWatchQuery.cMainGrid.BuyPrice).Text)
            Assert.Equal("72,050.00", .Cells(0, frmMarketWatchQuery.cMainGrid.LastTrdPrice).Text)
            Assert.Equal("5.00", .Cells(0, frmMarketWatchQuery.cMainGrid.PriceBand).Text)
        End With
    End Sub

    <Fact>
    Public Sub AssetViewShowsTheAssetsValues()
        Dim Main As Start = Exchange.LogOn()
        Main.AssetViewToolStripMenuItem.PerformClick()
        Dim View As frmAssetView = Shown(Of frmAssetView)()
        Dim Sheet As SheetView = View.MainGrid.Sheets(0)

        ' The values come with the broadcast; Refresh shows the ones received.
        Assert.True(Exchange.WaitFor(Function()
                                         ' Refresh is clicked on every poll, because the view
                                         ' shows only the values received by the time of the
                                         ' click. The wait ends at three assets.
                                         View.btnRefresh.PerformClick()
                                         Return Sheet.RowCount = 3
                                     End Function))
        Dim Gold As Integer = Row(Sheet, frmAssetView.cMainGrid.AssetViewCode, "GOLD")
        Assert.Equal("59900.00", Sheet.Cells(Gold, frmAssetView.cMainGrid.CurrentAssetValue).Text)
    End Sub

    <Fact>
    Public Sub MarginViewShowsTheMarginsOfTheContracts()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Main.MarginViewToolStripMenuItem.PerformClick()
        Dim View As frmMarginView = Shown(Of frmMarginView)()
        Dim Sheet As SheetView = View.MainGrid.Sheets(0)

        ' The margin view fills from the server's reply, and the reply label's text is passed as
        ' the failure message.
        Assert.True(Exchange.WaitFor(Function() Sheet.RowCount = 7), View.lblReplyText.Text)
        Dim Silver As Integer = Row(Sheet, frmMarginView.cMainGrid.Series, "SILVERMJAN27")
        ' The price is shown as a whole number, and the applied initial margin as 6.
        Assert.Equal("72050", Sheet.Cells(Silver, frmMarginView.cMainGrid.Price).Text)
        Assert.Equal("6", Sheet.Cells(Silver, frmMarginView.cMainGrid.AppliedIM).Text)
    End Sub

    <Fact>
    Public Sub SpotPriceWindowShowsTheSpotPrices()
        Dim Main As Start = Exchange.LogOn()
        Main.SpotPriceToolStripMenuItem.PerformClick()
        Dim Sheet As SheetView = Shown(Of frmSpotPriceWindow)().MainGrid.Sheets(0)

        ' Three spot prices are expected, each row holding asset, location and price.
        Assert.True(Exchange.WaitFor(Function() Sheet.RowCount = 3))
        Dim Crude As Integer = Row(Sheet, frmSpotPriceWindow.cMainGrid.AssetName, "CRUDE")
        Assert.Equal("HOUSTON", Sheet.Cells(Crude, frmSpotPriceWindow.cMainGrid.Location).Text)
        Assert.Equal("6480.00", Sheet.Cells(Crude, frmSpotPriceWindow.cMainGrid.SpotPrice).Text)
    End Sub

    <Fact>
    Public Sub ExchangeMessageDetailsShowTheFullMessage()
        Dim Main As Start = Exchange.LogOn()
        Main.ExchangeMessagesToolStripMenuItem.PerformClick()
        Dim News As frmNewsHeadLines = Shown(Of frmNewsHeadLines)()
        Dim Sheet As SheetView = News.MainGrid.Sheets(0)
        Dim Details As String = ""
        ' The details handler keeps the message text and then closes the window.
        Exchange.WhenShown(Of frmNewsDetails)(Function(F) True,
                                              Sub(F)
                                                  Details = F.TxtNewsDet.Text
                                                  F.Close()
                                              End Sub)
        Sheet.ActiveRowIndex = Row(Sheet, frmNewsHeadLines.cMainGrid.NewsId, "2")
        ' OnMouseDoubleClick is protected, so it is called through reflection with two left clicks
        ' at point (5, 30) on the grid. This opens the details of the active row, news 2.
        Dim DoubleClick As Action = Sub() GetType(FpSpread).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(News.MainGrid, {New MouseEventArgs(MouseButtons.Left, 2, 5, 30, 0)})
        DoubleClick()

        Assert.Equal("Delivery contracts of gold are open for trading this week.", Details)
        ' Closed while it waits for the details, the window waits no longer (details that come too
        ' late are closed).
        Dim Late As New Timer With {.Interval = 50}
        ' During the second double-click, the timer closes any details window that is open, every
        ' 50 ms.
        AddHandler Late.Tick, Sub() Application.OpenForms.OfType(Of frmNewsDetails)().ToList().ForEach(Sub(F) F.Close())
        Late.Start()
        ' BackOfficeTests.EndsOnClose is given the news window and the double-click, and its
        ' result must be True.
        Dim Ended As Boolean = BackOfficeTests.EndsOnClose(News, DoubleClick)
        Late.Dispose()
        Assert.True(Ended)
    End Sub

    <Fact>
    Public Sub InformationWindowHidesAndShowsTheEventLog()
        Dim Main As Start = Exchange.LogOn()
        ' The menu item toggles the event log panel: the first click hides it and the second shows
        ' it again.
        Main.EventsLogToolStripMenuItem.PerformClick()
        Assert.False(Main.TableLayoutPanel1.Visible)
        Main.EventsLogToolStripMenuItem.PerformClick()

        Assert.True(Main.TableLayoutPanel1.Visible)
        ' The log still holds the logon request sent at the start of the session.
        Assert.Contains("Logon Request Sent", Main.txtEventLog.Text)
    End Sub

    <Fact>
    Public Sub BroadcastTestingListsTheServerTimes()
        Dim Main As Start = Exchange.LogOn()
        Main.BroadcastTestingToolStripMenuItem.PerformClick()
        Dim Sheet As SheetView = Shown(Of frmBroadcastTest)().MainGrid.Sheets(0)

        Assert.True(Exchange.WaitFor(Function() Sheet.RowCount >= 2))
        ' Each row's message is a time in hh:mm:ss form.
        Assert.Matches("^\d\d:\d\d:\d\d$", Sheet.Cells(0, frmBroadcastTest.cMainGrid.Message).Text)

        ' A burst of 20 server times sent at once is listed within a second, not one a 100 ms tick.
        Dim Burst(15) As Byte
        ' Burst(15) declares 16 bytes, indices 0 to 15. A number is written little-endian at
        ' offset 0 and the time 01:02:03 at offset 8.
        ExchangeServer.PutNumLE(Burst, 0, 1708)
        ExchangeServer.PutTime(Burst, 8, Date.Today.Add(New TimeSpan(1, 2, 3)))
        For i As Integer = 1 To 20
            ' The same packet goes to the market picture port 20 times in a row, with no pause.
            ExchangeServer.Broadcast.SendNow(ExchangeServer.TradingServer.Data.MarketPicturePort, Burst)
        Next
        ' The count of rows reading 01:02:03 must reach 20 within the wait of 1 passed to WaitFor.
        Assert.True(Exchange.WaitFor(Function() Enumerable.Range(0, Sheet.RowCount).Count(Function(i) Sheet.Cells(i, frmBroadcastTest.cMainGrid.Message).Text = "01:02:03") >= 20, 1), "burst listed")
    End Sub

    <Fact>
    Public Sub AlertSetOnAPriceFiresAndIsListed()
        Dim Main As Start = Exchange.LogOn()
        Exchange.Reset()
        Dim Failure As Exception = Nothing
        ' The handler waits until the alert grid has rows, one per product.
        Exchange.WhenShown(Of frmAlert)(Function(F) F.MainGrid.Sheets(0).RowCount > 0,
                                        Sub(F)
                                            ' Client type I for a member without institutional clients (inst.mas holds
                                            ' only its version line and the two closing ones), then back to O.
                                            Dim Held As Init.InstClientDet() = Init.InstClientArr
                                            ' The held array is put back in Finally. The
                                            ' three-slot array, with no client between its ends,
                                            ' therefore lasts only for the two choices of client
                                            ' type.
                                            Try
                                                ReDim Init.InstClientArr(2)
                                                For Each Type As Integer In {2, 0}
                                                    ' Client type index 2 and then index 0 are chosen.
                                                    ' OnLostFocus is protected and is invoked by
                                                    ' reflection, so the list's checks run as they would
                                                    ' when focus leaves it.
                                                    F.cmbClientType.SelectedIndex = Type
                                                    GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F.cmbClientType, {EventArgs.Empty})
                                                Next
                                            Catch Ex As Exception
                                                ' An exception inside the handler is kept and
                                                ' asserted on the test's own thread after the menu
                                                ' click, instead of being lost in the handler.
                                                Failure = Ex
                                            Finally
                                                Init.InstClientArr = Held
                                            End Try
                                            Dim Gold As Integer = Row(F.MainGrid.Sheets(0), frmAlert.cMainGrid.ProductName, "GOLDM")
                                            ' GOLDM gets a more-than rule on the last trade price,
                                            ' at 60100.
                                            F.MainGrid.Sheets(0).Cells(Gold, frmAlert.cMainGrid.chkLTPM).Value = True
                                            F.MainGrid.Sheets(0).Cells(Gold, frmAlert.cMainGrid.LTPM).Text = "60100"
                                            F.btnConfirm.PerformClick()
                                        End Sub)
        Main.SettingsToolStripMenuItem.PerformClick()
        Assert.Null(Failure)
        ' A trade at 6020000, that is 60200.00, is above 60100, so the alert fires and its line is
        ' written to FiredAlert.txt.
        Trade(1001, 6020000)
        Assert.True(Exchange.WaitFor(Function() IO.File.Exists(InBin("FiredAlert.txt")) AndAlso IO.File.ReadAllText(InBin("FiredAlert.txt")).Contains("GOLDM Last Trade Price 60200.00")))

        Dim Listed As String = ""
        Exchange.WhenShown(Of frmReadFiredAlerts)(Function(F) True,
                                                  Sub(F)
                                                      Listed = F.txtFiredAlerts.Text
                                                      F.Close()
                                                  End Sub)
        ' The fired alerts window lists the line with both the trade price and the rule price.
        Main.FiredAlertsToolStripMenuItem.PerformClick()
        Assert.Contains("GOLDM Last Trade Price 60200.00 More Than 60100.00", Listed)
    End Sub

    <Fact>
    Public Sub AlertFiresOnlyBeyondItsPrice()
        Exchange.LogOn()
        ' There is one rule, for GOLDM. ContArr1, flag 1 with 59900, is the less-than limit, and
        ' ContArr2 with 60100 is the more-than limit. The other three are off with flag 0.
        Init.AlertSetArr = {New Init.AlertSetDet With {.ProdCode = "GOLDM", .ContArr1 = {1, 59900}, .ContArr2 = {1, 60100},
                                                      .ContArr3 = {0, 0}, .ContArr4 = {0, 0}, .ContArr5 = {0, 0}}}
        Dim Popup As Boolean

        ' Both limits are strict. 6010000 is 60100.00, which is not more than 60100, and 5990000
        ' is 59900.00, which is not less than 59900.
        Assert.Equal("", Utility.CheckAlertSetting(1001, 6010000, 1, 0, 0, Popup))
        Assert.Equal("", Utility.CheckAlertSetting(1001, 5990000, 1, 0, 0, Popup))
        ' 5989900 is 59899.00, below 59900, so the less-than line comes back, ending in CRLF.
        Assert.EndsWith("GOLDM Last Trade Price 59899.00 Less Than 59900.00" & vbCrLf, Utility.CheckAlertSetting(1001, 5989900, 1, 0, 0, Popup))
        ' Contract 1003 at the same price returns an empty string, so this rule gives no alert for
        ' it.
        Assert.Equal("", Utility.CheckAlertSetting(1003, 5989900, 1, 0, 0, Popup))
    End Sub

End Class
