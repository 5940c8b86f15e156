Imports SELDAREX
Imports System.Text.RegularExpressions

''' <summary>
''' An xUnit test class: xUnit builds a new instance for each test, so the constructor runs before
''' each test and Dispose runs after it, whether the test passes or fails.
''' </summary>
Public Class OrderTests
    Implements IDisposable

    ''' <summary>
    ''' Each test starts from the stand-in's data file with TM01 logged on afresh, so the
    ''' workstation's books are downloaded from it; the data is loaded again at the end.
    ''' </summary>
    Public Sub New()
        Exchange.Reset()
        ' LogOnStatus is shared state that outlives each test instance, so it is checked rather
        ' than assumed; a session left over from the previous test is ended before the new logon.
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
        Exchange.LogOn()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Resetting again after the test means orders, news and trades that a test added straight
        ' into the server's data do not carry into the next test's books.
        Exchange.Reset()
    End Sub

    ''' <summary>
    ''' Places an order of the contract the order window offers first (crude oil of the next month,
    ''' close 6500.00, 6 percent price range, one resting sell of TM02 at 6510.00) through Place
    ''' Buy (or Sell) Orders and returns the window's status line once the reply is in.
    ''' </summary>
    Private Function PlaceOrder(ByVal Buy As Boolean, ByVal Qty As Integer, ByVal Price As Decimal, Optional ByVal ToBatch As Boolean = False, Optional ByVal Trigger As Decimal = 0) As String
        ' Start is the main window; every order, book and ticker in these tests is reached through
        ' its menus, as a user would reach them.
        Dim Main As Start = Exchange.MainWindow()
        ' The side is decided only by which menu item opens the window; both items open the same
        ' frmOrder default instance that the next line fetches.
        If Buy Then Main.PlaceBuyOrdersToolStripMenuItem.PerformClick() Else Main.PlaceSellOrdersToolStripMenuItem.PerformClick()
        Dim Frm As frmOrder = Global.SELDAREX.My.MyProject.Forms.frmOrder
        ' Fields are filled only after ConfFlag is set, because values set before the window has
        ' finished loading could be overwritten; a failed wait fails the test at this point.
        Assert.True(Exchange.WaitFor(Function() Frm.ConfFlag), "order window ready")
        ' Every order placed here is for client type "O"; the institutional tests add their "I"
        ' orders straight into the server's data instead.
        Frm.cmbClientType.SelectedItem = "O"
        Frm.chkSubmit2Batch.Checked = ToBatch
        ' A Trigger of 0 (the default) leaves an ordinary limit order; any positive value turns it
        ' into a stop-loss order, with the trigger set as the protection price.
        If Trigger > 0 Then
            ' The enum value is used as a combo index, so this depends on the combo's items being
            ' in the same order as eOrderType.
            Frm.cmbTranType.SelectedIndex = frmOrder.eOrderType.SL
            Frm.ipProtPrice.Value = Trigger
        End If
        Frm.ipOrdQty.Value = Qty
        Frm.ipOrdPrice.Value = Price
        ' The reply is read right after the click, with no wait, so the submit has to fill
        ' lblReplyText before PerformClick returns; validation messages such as the zero-quantity
        ' one also land there.
        Frm.btnLimit.PerformClick()
        Dim Reply As String = Frm.lblReplyText.Text
        ' The window is closed each time, so the next PlaceOrder opens it again through the menu
        ' and waits for ConfFlag afresh.
        Frm.Close()
        Return Reply
    End Function

    ''' <summary>
    ''' The cells of one column of a book window's grid, row by row.
    ''' </summary>
    Private Function Column(ByVal Grid As FarPoint.Win.Spread.FpSpread, ByVal Col As Integer) As List(Of String)
        ' Cell Text is used, so the values come back formatted as the grid shows them (for example
        ' "6490.00", not 6490); callers compare them with such strings, and IndexOf gives -1 when
        ' an id is absent, which the tests check as Row >= 0.
        Dim Cells As New List(Of String)
        ' Only the first sheet is read; every book window used here keeps its rows there.
        For i As Integer = 0 To Grid.Sheets(0).RowCount - 1
            Cells.Add(Grid.Sheets(0).Cells(i, Col).Text)
        Next
        Return Cells
    End Function

    ''' <summary>
    ''' Answers the next message box the program shows (MsgBox) with Yes.
    ''' </summary>
    Private Sub AnswerMessageBox()
        ' The box is modal and blocks the click that shows it, so this must be called before that
        ' click; the timer's ticks still run inside the modal box's message loop and find it
        ' there.
        Dim Poll As New Timer With {.Interval = 50}
        AddHandler Poll.Tick, Sub()
                                  ' A box is recognised by a type name containing "MessageBox" and
                                  ' by being visible; the first such form found is the one
                                  ' answered.
                                  Dim Box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(F) F.Visible AndAlso F.GetType.Name.Contains("MessageBox"))
                                  If Box Is Nothing Then Return
                                  ' The timer stops at the first box it finds, so each call
                                  ' answers exactly one box, and a later box needs another call.
                                  Poll.Stop()
                                  Poll.Dispose()
                                  ' Setting DialogResult on a form shown modally closes it, and
                                  ' the code that showed it gets Yes back.
                                  Box.DialogResult = DialogResult.Yes
                              End Sub
        Poll.Start()
    End Sub

    ''' <summary>
    ''' Logs on as the trader with the password the stand-in holds; a trader asked for a new
    ''' password at the first logon gives one in the change password window.
    ''' </summary>
    Private Sub LogOnAs(ByVal Trader As String)
        ' The trader's record is read from the server's own data, so the password used is the one
        ' the server checks.
        Dim T As ExchangeServer.ExTrader = ExchangeServer.TradingServer.Data.Trader(Trader)
        ' The password dialog is handled only when the trader actually changes and the server
        ' marks the trader with ChangePassword "Y"; logging on again as the same trader skips it.
        If Init.TraderCd <> Trader And T.ChangePassword = "Y" Then
            ' The password is copied into a local, so the handler below does not read T again when
            ' the dialog shows during the logon.
            Dim OldPW As String = T.Password
            ' The handler is registered before the logon that shows the dialog; the predicate
            ' accepts any frmChangePW instance.
            Exchange.WhenShown(Of frmChangePW)(Function(F) True,
                                                Sub(F)
                                                    ' Armed before OK is pressed, so the message box
                                                    ' that OK raises is answered with Yes.
                                                    AnswerMessageBox()
                                                    F.txtOldPW.Text = OldPW
                                                    ' The new password is the old one with "x" appended,
                                                    ' and it is typed twice, so the confirmation field
                                                    ' matches.
                                                    F.txtNewPW.Text = OldPW & "x"
                                                    F.txtReNewPW.Text = OldPW & "x"
                                                    F.OK.PerformClick()
                                                End Sub)
        End If
        ' T.Password is read here, before the dialog runs, so the logon is sent with the password
        ' the server held at that moment.
        Exchange.LogOn(Trader, T.Password)
        ' The dialog is disposed here, on the window's thread, rather than by the finalizer.
        Global.SELDAREX.My.MyProject.Forms.frmChangePW = Nothing
    End Sub

    ''' <summary>
    ''' Closes the message windows (MyMsgBox) the order messages opened.
    ''' </summary>
    Private Sub CloseMessageBoxes()
        ' ToList takes a copy first, because closing a form changes Application.OpenForms while it
        ' is being looped over.
        For Each Box As MyMsgBox In Application.OpenForms.OfType(Of MyMsgBox)().ToList
            Box.Close()
        Next
    End Sub

    Private Function OrderIdOf(ByVal Reply As String) As String
        ' Returns the first "ORD" followed by digits in the reply, for example "ORD000012" from
        ' "Order ORD000012 Accepted", or an empty string when there is no match; callers use that
        ' empty string to detect a reply without an id.
        Return Regex.Match(Reply, "ORD\d+").Value
    End Function

    Private Function PendingBook() As frmPendingOrders
        ' Opened through the main menu; the book fills itself, with no refresh click needed.
        Exchange.MainWindow().PendingOrderToolStripMenuItem.PerformClick()
        Dim Frm As frmPendingOrders = Global.SELDAREX.My.MyProject.Forms.frmPendingOrders
        ' The result of this wait is not asserted, so a book that never shows fails later, at the
        ' row lookup, rather than here.
        Exchange.WaitFor(Function() Frm.Visible)
        Return Frm
    End Function

    Private Function TradeBook() As frmTradeBook
        ' Same pattern as PendingBook: open through the menu, then wait until the window is
        ' visible.
        Exchange.MainWindow().TradeToolStripMenuItem.PerformClick()
        Dim Frm As frmTradeBook = Global.SELDAREX.My.MyProject.Forms.frmTradeBook
        Exchange.WaitFor(Function() Frm.Visible)
        Return Frm
    End Function

    <Fact>
    Public Sub AnOrderPlacedShowsInThePendingBook()
        ' At 6490 the buy stays below TM02's resting sell at 6510, so it does not trade and stays
        ' pending.
        Dim Reply As String = PlaceOrder(True, 2, 6490D)
        Assert.Matches("Order ORD\d+ Accepted", Reply)
        Dim Book As frmPendingOrders = PendingBook()
        ' The row is found by order id rather than position, so other pending orders in the data
        ' file do not matter.
        Dim Row As Integer = Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId).IndexOf(OrderIdOf(Reply))
        Assert.True(Row >= 0, "order in the book")
        ' Prices show with two decimals in this book, so 6490D is expected as "6490.00".
        Assert.Equal("6490.00", Book.MainGrid.Sheets(0).Cells(Row, frmPendingOrders.cMainGrid.Price).Text)
        Book.Close()
    End Sub

    <Fact>
    Public Sub CrossingOrdersTradeIntoBothTradeBooks()
        ' The buy at 6500 stays below TM02's sell at 6510, so it rests in the book until TM02's
        ' own sell arrives.
        Dim Bought As String = OrderIdOf(PlaceOrder(True, 1, 6500D))
        ' From here on the workstation is TM02's; the trade of its sell shows only in its own
        ' trade book.
        LogOnAs("TM02")
        ' The sell at 6495 is at or below TM01's resting buy at 6500, so it crosses that buy.
        Dim Sold As String = OrderIdOf(PlaceOrder(False, 1, 6495D))
        Assert.NotEqual("", Sold)
        Dim Book As frmTradeBook = TradeBook()
        ' The trade reaches the book some time after the reply, so the test polls the book instead
        ' of reading it once.
        Assert.True(Exchange.WaitFor(Function() Column(Book.MainGrid, frmTradeBook.cMainGrid.OrderId).Contains(Sold)), "trade of TM02")
        Book.Close()
        ' LogOn with no arguments returns to TM01, whose trade book then has to show the buy
        ' traded.
        Exchange.LogOn()
        Book = TradeBook()
        Dim Row As Integer = Column(Book.MainGrid, frmTradeBook.cMainGrid.OrderId).IndexOf(Bought)
        Assert.True(Row >= 0, "trade of TM01")
        ' The trade is expected at 6500.00, the price of TM01's resting buy, not at TM02's 6495.
        Assert.Equal("6500.00", Book.MainGrid.Sheets(0).Cells(Row, frmTradeBook.cMainGrid.Price).Text)
        Book.Close()
    End Sub

    <Fact>
    Public Sub AnOrderOutsideThePriceRangeShowsInTheReturnedBookWithItsReason()
        ' With a close of 6500.00 and a 6 percent range, the highest accepted price is 6500 × 1.06
        ' = 6890, so 7000 is refused.
        Dim Reply As String = PlaceOrder(True, 1, 7000D)
        Assert.Equal("Order Price is out of Daily Price Range", Reply)
        Exchange.MainWindow().RetToolStripMenuItem.PerformClick()
        Dim Book As frmReturnedOrders = Global.SELDAREX.My.MyProject.Forms.frmReturnedOrders
        ' The returned book is refreshed before reading, so the order just refused is fetched into
        ' it.
        Book.btnRefresh.PerformClick()
        Dim Reasons As List(Of String) = Column(Book.MainGrid, frmReturnedOrders.cMainGrid.ReasonId)
        Assert.Contains("Order Price is out of Daily Price Range", Reasons)
        Book.Close()
    End Sub

    <Fact>
    Public Sub AChangeAndACancelChangeThePendingBook()
        ' A sell at 6550 has no buy at or above it to meet, so it rests as pending.
        Dim Id As String = OrderIdOf(PlaceOrder(False, 3, 6550D))
        Dim Book As frmPendingOrders = PendingBook()
        ' Change and Remove act on the grid's active row, so the order's row is made active first.
        Book.MainGrid.Sheets(0).ActiveRowIndex = Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId).IndexOf(Id)
        Book.btnChange.PerformClick()
        Dim Change As frmOrderMod = Global.SELDAREX.My.MyProject.Forms.frmOrderMod
        ' The new price of 6560 is still within the 6890 upper limit, so the change should be
        ' accepted.
        Change.ipOrdQty.Value = 5
        Change.ipOrdPrice.Value = 6560D
        Change.btnLimit.PerformClick()
        ' After the refresh the row can move, so it is found again by id before checking the
        ' changed quantity and price.
        Book.btnRefresh.PerformClick()
        Dim Row As Integer = Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId).IndexOf(Id)
        Assert.Equal("5", Book.MainGrid.Sheets(0).Cells(Row, frmPendingOrders.cMainGrid.Quantity).Text)
        Assert.Equal("6560.00", Book.MainGrid.Sheets(0).Cells(Row, frmPendingOrders.cMainGrid.Price).Text)

        ' The refresh may have reset the active row, so it is set again before Remove.
        Book.MainGrid.Sheets(0).ActiveRowIndex = Row
        ' Remove asks for confirmation in a message box, so the Yes answer is armed before the
        ' click.
        AnswerMessageBox()
        Book.btnRemove.PerformClick()
        Book.btnRefresh.PerformClick()
        ' Once the order is cancelled and the book refreshed, its id must be gone from the id
        ' column.
        Assert.DoesNotContain(Id, Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId))
        Book.Close()
    End Sub

    <Fact>
    Public Sub AZeroQuantityOrPriceIsRefusedWithTheWindowsOwnMessage()
        ' Both replies are the order window's own validation text, returned by PlaceOrder like any
        ' exchange reply.
        Assert.Equal("Quantity must be more than zero", PlaceOrder(True, 0, 6490D))
        Assert.Equal("Limit Order cannot have zero price!!", PlaceOrder(True, 1, 0D))
    End Sub

    <Fact>
    Public Sub AnOrderCrossingTheTradersOwnOrderIsReturnedBySelfMatchPrevention()
        ' TM01's buy at 6490 rests, because TM02's only resting sell is at 6510.
        PlaceOrder(True, 1, 6490D)
        ' The sell at 6480 is at or below TM01's own buy at 6490, so it would trade with itself,
        ' and self-match prevention returns it.
        Dim Id As String = OrderIdOf(PlaceOrder(False, 1, 6480D))
        ' The self-match notice arrives as a MyMsgBox with this title; the test waits up to 30 for
        ' it, longer than the other waits.
        Assert.True(Exchange.WaitFor(Function() Application.OpenForms.OfType(Of MyMsgBox)().Any(Function(M) M.TitleStr = "Self Match Trade Prevention..."), 30), "self-match message")
        Exchange.MainWindow().RetToolStripMenuItem.PerformClick()
        Dim Book As frmReturnedOrders = Global.SELDAREX.My.MyProject.Forms.frmReturnedOrders
        ' The returned book here is read without a refresh, so it relies on showing the returned
        ' order when it opens.
        Dim Row As Integer = Column(Book.MainGrid, frmReturnedOrders.cMainGrid.OrderId).IndexOf(Id)
        Assert.True(Row >= 0, "order in the returned book")
        Assert.Equal("Order Fully rejected due to Self Match Trade Prevention", Book.MainGrid.Sheets(0).Cells(Row, frmReturnedOrders.cMainGrid.ReasonId).Text)
        Book.Close()
        ' The self-match message windows stay open, so they are closed before the next test.
        CloseMessageBoxes()
    End Sub

    <Fact>
    Public Sub BatchOrdersAreSubmittedTogetherIntoThePendingBook()
        ' With ToBatch set, PlaceOrder only queues the order in the batch and the reply confirms
        ' the queueing; nothing reaches the exchange yet.
        Assert.Equal("Limit Order added to Batch !", PlaceOrder(True, 1, 6480D, True))
        ' Both prices, 6480 and 6470, are below the 6510 sell, so after submission both orders
        ' should rest as pending.
        Assert.Equal("Limit Order added to Batch !", PlaceOrder(True, 2, 6470D, True))
        Exchange.MainWindow().BatchEntryToolStripMenuItem.PerformClick()
        Dim Batch As frmBatchEntry = Global.SELDAREX.My.MyProject.Forms.frmBatchEntry
        ' Submit sends every queued batch order; the summary line counts the accepted orders out
        ' of those sent.
        Batch.btnSubmit.PerformClick()
        Assert.Equal("2 of 2 Batch Order(s) Accepted.", Batch.lblReplyText.Text)
        ' Each batch row's reply text carries its order id, and these ids are then looked for in
        ' the pending book.
        Dim Ids As List(Of String) = Column(Batch.MainGrid, frmBatchEntry.cMainGrid.ReplyText).Select(Function(T) OrderIdOf(T)).ToList
        Batch.Close()
        Dim Book As frmPendingOrders = PendingBook()
        ' Assert.All checks each id in turn, so any one batch order missing from the pending book
        ' fails the test.
        Assert.All(Ids, Sub(Id) Assert.Contains(Id, Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId)))
        Book.Close()
    End Sub

    <Fact>
    Public Sub TheOrderGeneratorPushesItsOrdersAndShowsEachReply()
        ' The order generator window is opened through the main menu.
        Exchange.MainWindow().OrderGenratorToolStripMenuItem.PerformClick()
        Dim Gen As frmOrdGenerator = Global.SELDAREX.My.MyProject.Forms.frmOrdGenerator
        ' Three orders are generated; the type and side indices pick combo items by position.
        Gen.ipNoOrd.Value = 3
        Gen.cmbOrdType.SelectedIndex = 1
        Gen.cmbBuySell.SelectedIndex = 0
        ' Generate fills the grid rows that Push Orders then sends.
        Gen.btnGen.PerformClick()
        ' Push Orders asks for confirmation, so the answer is armed before the click.
        AnswerMessageBox()
        Gen.btnPushOrder.PerformClick()
        ' Each row's reply cell is filled as its reply comes in, and the wait lasts until all
        ' three contain "Accepted".
        Assert.True(Exchange.WaitFor(Function() Column(Gen.MainGrid, frmOrdGenerator.cMainGrid.ReplyText).All(Function(T) T.Contains("Accepted"))), "replies")

        ' Pressed again between two sends, Push Orders stops the push before: 2 orders of the 3
        ' rows, the first push waiting a second between its orders.
        Dim Sent As Integer = ExchangeServer.TradingServer.Data.Orders.Count
        ' Only 2 orders are pushed now, against the 3 generated rows.
        Gen.ipNoOrd.Value = 2
        ' A 1000 interval between orders leaves time to press again after the first send and
        ' before the second.
        Gen.ipOrdInt.Value = 1000
        Gen.btnPushOrder.PerformClick()
        ' Counting exactly one new order on the server marks the moment between the first and
        ' second send.
        Assert.True(Exchange.WaitFor(Function() ExchangeServer.TradingServer.Data.Orders.Count = Sent + 1), "first push")
        ' The shorter interval is for the second push, which should send its 2 orders quickly.
        Gen.ipOrdInt.Value = 10
        ' The second press also asks for confirmation.
        AnswerMessageBox()
        Gen.btnPushOrder.PerformClick()
        ' The first push sent 1 order and the second push sends 2, so the total is Sent + 3; if
        ' the first push were still running, the count would pass Sent + 3 within the 3 waited.
        Assert.False(Exchange.WaitFor(Function() ExchangeServer.TradingServer.Data.Orders.Count > Sent + 3, 3), "orders past the push")
        ' Exactly 3 new orders: none lost and none extra.
        Assert.Equal(Sent + 3, ExchangeServer.TradingServer.Data.Orders.Count)

        ' Pressed again while an order awaits its reply, Push Orders pushes every order afresh,
        ' the first one too.
        Gen.btnGen.PerformClick()
        ' The count is taken after regenerating, so Skip below starts at this third push.
        Sent = ExchangeServer.TradingServer.Data.Orders.Count
        ' A 1 interval polls as often as the timer allows, to catch the short moment while an
        ' order waits for its reply.
        Dim Poll As New Timer With {.Interval = 1}
        Dim Pushed As Integer
        Dim Pressed As Boolean
        AddHandler Poll.Tick, Sub()
                                  ' The test reads a Button in Gen.Tag as the sign that a send is
                                  ' waiting for its reply; until then the tick does nothing.
                                  If Not TypeOf Gen.Tag Is Button Then Return
                                  Poll.Stop()
                                  Poll.Dispose()
                                  ' Pushed counts the rows already stamped with a push time, which
                                  ' are the orders sent before the second press.
                                  Pushed = Column(Gen.MainGrid, frmOrdGenerator.cMainGrid.PushTime).FindAll(Function(T) T <> "").Count
                                  ' The push times are blanked, so the final wait can only pass
                                  ' once every row has been stamped by the second press.
                                  For i As Integer = 0 To Gen.MainGrid.Sheets(0).RowCount - 1
                                      Gen.MainGrid.Sheets(0).Cells(i, frmOrdGenerator.cMainGrid.PushTime).Text = ""
                                  Next
                                  ' The second press raises another confirmation, so it is armed
                                  ' here, inside the tick, before the click.
                                  AnswerMessageBox()
                                  ' Pressed is set before the click so that the final wait cannot
                                  ' pass on the first press's stamps alone.
                                  Pressed = True
                                  Gen.btnPushOrder.PerformClick()
                              End Sub
        Poll.Start()
        ' The first press starts the push; the timer above presses a second time while this push
        ' is in progress.
        Gen.btnPushOrder.PerformClick()
        ' Waiting on both Pressed and every row stamped means the second press happened and then
        ' pushed every row, the first one included.
        Assert.True(Exchange.WaitFor(Function() Pressed AndAlso Column(Gen.MainGrid, frmOrdGenerator.cMainGrid.PushTime).All(Function(T) T <> "")), "every order pushed again")
        ' The orders placed since the press are the two rows', each row showing its own reply.
        Assert.Equal(ExchangeServer.TradingServer.Data.Orders.Skip(Sent + Pushed).Select(Function(O) O.Id), Column(Gen.MainGrid, frmOrdGenerator.cMainGrid.ReplyText).Select(AddressOf OrderIdOf))
        ' The generator window is closed before the wait for the main window's log queue.
        Gen.Close()
        ' The main window logs each order and reply, one a second: the next test starts after them.
        Exchange.WaitFor(Function() Exchange.MainWindow().PostUMSFetchArr.CQ_Length = 0, 60)
    End Sub

    <Fact>
    Public Sub ATradeShowsOnTheMarketTradesAndSelfTickers()
        Dim Main As Start = Exchange.MainWindow()
        ' Clicking the menu item toggles the ticker, so it is clicked only when unchecked;
        ' clicking a checked item would hide the ticker.
        If Not Main.MarketTradesTickerToolStripMenuItem.Checked Then Main.MarketTradesTickerToolStripMenuItem.PerformClick()
        If Not Main.SelfTickerToolStripMenuItem.Checked Then Main.SelfTickerToolStripMenuItem.PerformClick()
        ' And, not AndAlso, evaluates both checks; the assert needs both ticker panels visible.
        Assert.True(Main.panTicker_F.Visible And Main.panTicker_SE.Visible)
        ' The buy at 6520 is at or above TM02's sell at 6510, so it trades 1 at 6510, which the
        ' self ticker shows as "1 @6510.0000".
        PlaceOrder(True, 1, 6520D)
        ' The self ticker must show both the contract and the trade's quantity and price; the text
        ' arrives asynchronously.
        Assert.True(Exchange.WaitFor(Function() Main.rtbTicker_SE.Text.Contains("CRUDEOIL") And Main.rtbTicker_SE.Text.Contains("1 @6510.0000")), "self ticker")
        Assert.True(Exchange.WaitFor(Function() Main.rtbTicker_F.Text.Contains("CRUDEOIL")), "market trades ticker")
    End Sub

    <Fact>
    Public Sub TheSpotTickerShowsTheSpotPrices()
        Dim Main As Start = Exchange.MainWindow()
        ' Same toggle rule as the other tickers: click only when unchecked.
        If Not Main.SpotTickerToolStripMenuItem.Checked Then Main.SpotTickerToolStripMenuItem.PerformClick()
        Assert.True(Main.panTicker_SP.Visible)
        ' The spot ticker fills asynchronously, so the test waits for a known spot contract to
        ' appear in its text.
        Assert.True(Exchange.WaitFor(Function() Main.rtbTicker_SP.Text.Contains("GOLD")), "spot ticker")
    End Sub

    <Fact>
    Public Sub AStopLossOrderWaitsForItsTriggerAndIsChanged()
        ' A buy stop-loss with limit 6520 and trigger 6515; the trigger is passed by name because
        ' ToBatch stays at its default.
        Dim Id As String = OrderIdOf(PlaceOrder(True, 1, 6520D, Trigger:=6515D))
        Dim Book As frmPendingOrders = PendingBook()
        Dim Row As Integer = Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId).IndexOf(Id)
        ' Stop-loss orders show type "SL-N" and keep the trigger in the Protection column, with
        ' two decimals.
        Assert.Equal({"SL-N", "6515.00"}, {Book.MainGrid.Sheets(0).Cells(Row, frmPendingOrders.cMainGrid.OrderType).Text, Book.MainGrid.Sheets(0).Cells(Row, frmPendingOrders.cMainGrid.Protection).Text})
        ' The change window works on the active row, so the stop-loss order's row is made active
        ' first.
        Book.MainGrid.Sheets(0).ActiveRowIndex = Row
        Book.btnChange.PerformClick()
        Dim Change As frmOrderMod = Global.SELDAREX.My.MyProject.Forms.frmOrderMod
        ' Only the trigger is changed, to 6505; quantity and limit price stay as they were.
        Change.ipProtPrice.Value = 6505D
        Change.btnLimit.PerformClick()
        ' Refreshed so the changed trigger is fetched; the row is looked up again by id
        ' afterwards.
        Book.btnRefresh.PerformClick()
        Row = Column(Book.MainGrid, frmPendingOrders.cMainGrid.OrderId).IndexOf(Id)
        Assert.Equal("6505.00", Book.MainGrid.Sheets(0).Cells(Row, frmPendingOrders.cMainGrid.Protection).Text)
        Book.Close()

        ' A trade at 6510.00 reaches the trigger: the order joins the book and buys at 6510.00.
        PlaceOrder(True, 1, 6510D)
        ' The trade book is opened after the triggering buy and polled, because the stop-loss
        ' trades only after the trigger is reached.
        Dim Trades As frmTradeBook = TradeBook()
        ' Up to 30 is allowed here, because the stop-loss has to be triggered first and then
        ' traded.
        Assert.True(Exchange.WaitFor(Function() Column(Trades.MainGrid, frmTradeBook.cMainGrid.OrderId).Contains(Id), 30), "stop-loss trade")
        Trades.Close()
        ' The closing step here matches the other tests that raise order message windows.
        CloseMessageBoxes()
    End Sub

    ''' <summary>
    ''' A pending order of TM01 for the institutional client INST01: crude oil, sell 2 at 6550.00.
    ''' </summary>
    Private Function AddInstitutionalOrder() As String
        ' The order is written straight into the server's data instead of being sent from a
        ' window.
        Dim D As ExchangeServer.ExchangeData = ExchangeServer.TradingServer.Data
        ' The lock is held while adding, because the server works on the same Orders list from its
        ' own threads.
        SyncLock D
            ' Prices in the server data are in hundredths: 655000 is 6550.00; PendQty equals
            ' OrgQty and Status is "P", so the order counts as fully pending.
            D.Orders.Add(New ExchangeServer.ExOrder With {.Id = "INS000001", .Trader = "TM01", .ContractId = 1005, .Side = "S", .OrgQty = 2, .PendQty = 2,
                         .Price = 655000, .OrderType = "L", .Duration = "GFD", .ClientCode = "INST01", .ClientType = "I", .Status = "P", .Time = Now})
        End SyncLock
        ' The fixed id returned here is what the tests look up in the institutional books.
        Return "INS000001"
    End Function

    Private Function InstitutionalBook() As frmPendingInstOrders
        ' The institutional pending book is opened from the main window's tool strip.
        Exchange.MainWindow().tsPendInstOrd.PerformClick()
        Dim Book As frmPendingInstOrders = Global.SELDAREX.My.MyProject.Forms.frmPendingInstOrders
        ' The order was added on the server side only, so a refresh is needed before the book
        ' shows it.
        Book.btnRefresh.PerformClick()
        Return Book
    End Function

    <Fact>
    Public Sub AnInstitutionalOrderShowsInItsBookAndIsChanged()
        Dim Id As String = AddInstitutionalOrder()
        Dim Book As frmPendingInstOrders = InstitutionalBook()
        ' The active row picks the order that BtnChange changes.
        Book.MainGrid.Sheets(0).ActiveRowIndex = Column(Book.MainGrid, frmPendingInstOrders.cMainGrid.OrderId).IndexOf(Id)
        Book.BtnChange.PerformClick()
        Dim Change As frmOrderMod = Global.SELDAREX.My.MyProject.Forms.frmOrderMod
        ' Both quantity (2 to 3) and price (6550 to 6540) are changed in one go.
        Change.ipOrdQty.Value = 3
        Change.ipOrdPrice.Value = 6540D
        Change.btnLimit.PerformClick()
        ' Refreshed to read the changed order back from the server.
        Book.btnRefresh.PerformClick()
        Dim Row As Integer = Column(Book.MainGrid, frmPendingInstOrders.cMainGrid.OrderId).IndexOf(Id)
        ' The client code is checked too, so the change has to keep the order's INST01 client.
        Assert.Equal({"3", "6540.00", "INST01"}, {Book.MainGrid.Sheets(0).Cells(Row, frmPendingInstOrders.cMainGrid.Quantity).Text,
                     Book.MainGrid.Sheets(0).Cells(Row, frmPendingInstOrders.cMainGrid.Price).Text, Book.MainGrid.Sheets(0).Cells(Row, frmPendingInstOrders.cMainGrid.ClientCode).Text})
        Book.Close()
    End Sub

    <Fact>
    Public Sub AnInstitutionalOrderChangedToCrossTheTradersOwnOrderShowsInTheReturnedInstitutionalBook()
        Dim Id As String = AddInstitutionalOrder()
        ' TM01's own buy at 6490 rests, because it stays below the 6510 sell.
        PlaceOrder(True, 1, 6490D)
        Dim Book As frmPendingInstOrders = InstitutionalBook()
        Book.MainGrid.Sheets(0).ActiveRowIndex = Column(Book.MainGrid, frmPendingInstOrders.cMainGrid.OrderId).IndexOf(Id)
        Book.BtnChange.PerformClick()
        Dim Change As frmOrderMod = Global.SELDAREX.My.MyProject.Forms.frmOrderMod
        ' Moving the institutional sell down to 6490 makes it meet TM01's own buy at 6490, so
        ' self-match prevention returns it.
        Change.ipOrdPrice.Value = 6490D
        Change.btnLimit.PerformClick()
        Book.btnRefresh.PerformClick()
        ' The returned order leaves the pending institutional book.
        Assert.DoesNotContain(Id, Column(Book.MainGrid, frmPendingInstOrders.cMainGrid.OrderId))
        Book.Close()
        ' A second returned order of INST02, so that the reply carries two records.
        SyncLock ExchangeServer.TradingServer.Data
            ' Status "R" with an SMTP reason puts this order straight among the returned ones;
            ' 650000 is 6500.00 in hundredths.
            ExchangeServer.TradingServer.Data.Orders.Add(New ExchangeServer.ExOrder With {.Id = "INS000002", .Trader = "TM01", .ContractId = 1005, .Side = "B", .OrgQty = 1,
                         .Price = 650000, .OrderType = "L", .Duration = "GFD", .ClientCode = "INST02", .ClientType = "I", .Status = "R", .ReasonId = Init.eReturnReason.SMTP_FullyReturned, .Time = Now})
        End SyncLock
        ' The returned institutional book is opened from its tool strip item and refreshed so both
        ' returned orders are fetched.
        Exchange.MainWindow().tsRetInstOrd.PerformClick()
        Dim Returned As frmReturnedInstOrders = Global.SELDAREX.My.MyProject.Forms.frmReturnedInstOrders
        Returned.btnRefresh.PerformClick()
        Dim Row As Integer = Column(Returned.MainGrid, frmReturnedInstOrders.cMainGrid.OrderId).IndexOf(Id)
        Assert.True(Row >= 0, "order in the returned book")
        ' The second order is looked up by its fixed id and has to show its own client, INST02.
        Dim Second As Integer = Column(Returned.MainGrid, frmReturnedInstOrders.cMainGrid.OrderId).IndexOf("INS000002")
        Assert.True(Second >= 0, "second order in the returned book")
        Assert.Equal("INST02", Returned.MainGrid.Sheets(0).Cells(Second, frmReturnedInstOrders.cMainGrid.ClientCode).Text)
        ' The window cuts the reason to the 40 characters its column holds.
        Assert.Equal("Order Fully rejected due to Self Match T", Returned.MainGrid.Sheets(0).Cells(Row, frmReturnedInstOrders.cMainGrid.ReasonId).Text)
        Returned.Close()
        CloseMessageBoxes()
    End Sub

    ''' <summary>
    ''' Order Book (Pending) of the delivery contracts with the order as its active row.
    ''' </summary>
    Private Function DeliveryBook(ByVal Id As String) As frmPendingOrdersDC
        ' The delivery pending book is opened from the main window's menu.
        Exchange.MainWindow().DCOrderBookPendingToolStripMenuItem.PerformClick()
        Dim Book As frmPendingOrdersDC = Global.SELDAREX.My.MyProject.Forms.frmPendingOrdersDC
        ' The wait both fills the book and proves the order is in it; on timeout the assert fails
        ' the test.
        Assert.True(Exchange.WaitFor(Function() Column(Book.MainGrid, frmPendingOrdersDC.cMainGrid.OrderId).Contains(Id)), "order in the delivery book")
        ' Change acts on the active row, so callers get the book already pointed at the order.
        Book.MainGrid.Sheets(0).ActiveRowIndex = Column(Book.MainGrid, frmPendingOrdersDC.cMainGrid.OrderId).IndexOf(Id)
        Return Book
    End Function

    ''' <summary>
    ''' Places TM01's buy of 2 gold for delivery at Price from the delivery market watch (F2) and
    ''' returns the window's reply text.
    ''' </summary>
    Private Function PlaceDeliveryOrder(ByVal Price As Decimal) As String
        Dim Main As Start = Exchange.MainWindow()
        ' The delivery market watch is opened through the profile item whose text matches, found
        ' among the delivery drop-down's items.
        Main.ToolStripDropDownButtonDC.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "IIBX Default").PerformClick()
        Dim Watch As frmMarketwatchDC = Nothing
        ' The watch window is found among the open forms rather than through My.Forms, and the
        ' wait lasts until it has rows to select.
        Assert.True(Exchange.WaitFor(Function()
                                         Watch = Application.OpenForms.OfType(Of frmMarketwatchDC).FirstOrDefault(Function(F) F.Visible)
                                         Return Watch IsNot Nothing AndAlso Watch.MainGrid.Sheets(0).RowCount > 0
                                     End Function), "delivery market watch")
        ' The contract code column is looked up through the column layout array's current index,
        ' so the lookup still works if the columns are reordered.
        Dim Code As Integer = Init.MWDCColArr(Utility.MWDCArrFindByColName("ContractCode")).ColCurrIdx
        Watch.MainGrid.Sheets(0).ActiveRowIndex = Column(Watch.MainGrid, Code).IndexOf("GOLDDLVJAN27")
        ' OnKeyDown is protected, so it is called through reflection on the grid, as if F2 were
        ' pressed on the selected row; that opens the delivery order window.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Watch.MainGrid, {New KeyEventArgs(Keys.F2)})
        Dim Frm As frmOrderDC = Global.SELDAREX.My.MyProject.Forms.frmOrderDC
        Assert.True(Exchange.WaitFor(Function() Frm.ConfFlag), "delivery order window ready")
        Frm.cmbClientType.SelectedItem = "O"
        Frm.ipOrdQty.Value = 2
        Frm.ipOrdPrice.Value = Price
        Frm.btnLimit.PerformClick()
        ' The reply is stored in the function's return variable before both windows close, since
        ' the label is not read after Close.
        PlaceDeliveryOrder = Frm.lblReplyText.Text
        Frm.Close()
        Watch.Close()
    End Function

    <Fact>
    Public Sub ADeliveryOrderPlacedFromTheDeliveryMarketWatchShowsInItsPendingBook()
        ' An order id parsed from the reply shows that the order was accepted; a rejected order's
        ' reply would give an empty string.
        Dim Id As String = OrderIdOf(PlaceDeliveryOrder(60200D))
        Assert.NotEqual("", Id)
        Dim Book As frmPendingOrdersDC = DeliveryBook(Id)
        ' Delivery prices show with four decimals, so 60200D is expected as "60200.0000".
        Assert.Equal("60200.0000", Book.MainGrid.Sheets(0).Cells(Book.MainGrid.Sheets(0).ActiveRowIndex, frmPendingOrdersDC.cMainGrid.Price).Text)
        Book.Close()
    End Sub

    ''' <summary>
    ''' TM01's buy of gold for delivery (ORD000008, 1 at 60050.00) changed to 60100.00, and then to
    ''' the price of TM02's sell (1 at 60150.00).
    ''' </summary>
    <Fact>
    Public Sub ADeliveryOrderChangedToCrossAnotherTradersShowsInTheDeliveryTradeBook()
        ' ORD000008 is already pending in the data file, so no order is placed first.
        Dim Book As frmPendingOrdersDC = DeliveryBook("ORD000008")
        Book.btnChange.PerformClick()
        Dim Change As frmOrderDCMod = Global.SELDAREX.My.MyProject.Forms.frmOrderDCMod
        Change.ipOrdPrice.Value = 60100D
        Change.btnLimit.PerformClick()
        ' The accepted change stays in the book, and its window closes.
        Assert.Equal(60100.0, Val(Book.MainGrid.Sheets(0).Cells(Book.MainGrid.Sheets(0).ActiveRowIndex, frmPendingOrdersDC.cMainGrid.Price).Text))
        ' After an accepted change the change window hides itself.
        Assert.False(Change.Visible)
        Book.btnChange.PerformClick()
        ' The form reference is fetched again, because the window from the first change has closed
        ' and the second Change click opens it anew.
        Change = Global.SELDAREX.My.MyProject.Forms.frmOrderDCMod
        Change.ipOrdPrice.Value = 60150D
        ' At 60150 the buy meets TM02's sell at the same price and trades.
        Change.btnLimit.PerformClick()
        Book.Close()
        Exchange.MainWindow().DCTradeBookToolStripMenuItem1.PerformClick()
        Dim Trades As frmTradeBookDC = Global.SELDAREX.My.MyProject.Forms.frmTradeBookDC
        ' The delivery trade shows asynchronously, so the book is polled for the order id.
        Assert.True(Exchange.WaitFor(Function() Column(Trades.MainGrid, frmTradeBookDC.cMainGrid.OrderId).Contains("ORD000008")), "delivery trade")
        ' The trade price is read as a number with Val and must equal 60150, the price the order
        ' was changed to.
        Assert.Equal(60150.0, Val(Trades.MainGrid.Sheets(0).Cells(Column(Trades.MainGrid, frmTradeBookDC.cMainGrid.OrderId).IndexOf("ORD000008"), frmTradeBookDC.cMainGrid.Price).Text))
        Trades.Close()
        CloseMessageBoxes()
    End Sub

    <Fact>
    Public Sub ADeliveryOrderOutsideThePriceRangeShowsInTheReturnedDeliveryBookWithItsReason()
        ' The delivery window returns the same out-of-range text as the ordinary order window.
        Assert.Equal("Order Price is out of Daily Price Range", PlaceDeliveryOrder(65000D))
        Exchange.MainWindow().DCOrderBookReturnedToolStripMenuItem.PerformClick()
        Dim Book As frmReturnedOrdersDC = Global.SELDAREX.My.MyProject.Forms.frmReturnedOrdersDC
        ' Refreshed so the refused order is fetched before the reason column is read.
        Book.btnRefresh.PerformClick()
        Assert.Contains("Order Price is out of Daily Price Range", Column(Book.MainGrid, frmReturnedOrdersDC.cMainGrid.ReasonId))
        Book.Close()
    End Sub

    ''' <summary>
    ''' A sell spread (Sidha Badla) on gold's near and far month, placed from the market watch: once
    ''' TM02 bids for the far month (2 at 60400.00 against its near offers of 4 at 60020.00, a spread
    ''' of 380.00) and offers 1 more of the near month (the stand-in broadcasts a market picture
    ''' only when it changes), the spread monitor buys the near and sells the far month, and both
    ''' legs' trades show the spread in the spread trade book.
    ''' </summary>
    <Fact>
    Public Sub ASpreadOrderTheMarketReachesIsTradedAndShowsInTheSpreadTradeBook()
        ' The exchange allows spread orders by a news item numbered 99999 (frmDownload.saveNews).
        ExchangeServer.TradingServer.Data.News.Add(New ExchangeServer.ExNews With {.Id = 99999, .Priority = 1, .Text = "",
                                                    .StartTime = Date.Today, .EndTime = Date.Today.AddDays(1).AddSeconds(-1)})
        ' Logging off and on again downloads the news just added, which is what enables spread
        ' orders.
        Exchange.LogOff()
        Exchange.LogOn()
        Dim Main As Start = Exchange.MainWindow()
        ' The normal market watch is opened through its profile item, matched by text as in
        ' PlaceDeliveryOrder.
        Main.ToolStripDropDownButton1.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "IIBX Default").PerformClick()
        Dim Watch As frmMarketwatch = Nothing
        Assert.True(Exchange.WaitFor(Function()
                                         Watch = Application.OpenForms.OfType(Of frmMarketwatch).FirstOrDefault(Function(F) F.Visible)
                                         Return Watch IsNot Nothing AndAlso Watch.MainGrid.Sheets(0).RowCount > 0
                                     End Function), "market watch")
        ' The row is found by a column key, not a fixed index, and the contract id is compared as
        ' text.
        Watch.MainGrid.ActiveSheet.ActiveRowIndex = Column(Watch.MainGrid, Watch.MainGrid.ActiveSheet.Columns("ContractId").Index).IndexOf("1101")
        ' F2 on this row opens the spread order window instead of the ordinary one.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Watch.MainGrid, {New KeyEventArgs(Keys.F2)})
        Dim Frm As frmOrderSpread = Global.SELDAREX.My.MyProject.Forms.frmOrderSpread
        Assert.True(Exchange.WaitFor(Function() Frm.Visible), "spread order window")
        Frm.cmbClientType.SelectedItem = "O"
        Frm.ipOrdQty.Value = 2
        ' The spread is sold at 300: the monitor trades once the far-minus-near gap reaches it,
        ' here 60400 − 60020 = 380.
        Frm.ipOrdPrice.Value = 300D
        Frm.btnLimit.PerformClick()
        ' Accepted spread replies start with "Accepted OrderId", not with the single-order
        ' wording.
        Assert.StartsWith("Accepted OrderId", Frm.lblReplyText.Text)
        Frm.Close()
        Watch.Close()
        SyncLock ExchangeServer.TradingServer.Data
            ' TM02's far-month bid: 6040000 in hundredths is 60400.00, for 2, matching the
            ' spread's quantity.
            ExchangeServer.TradingServer.Data.Orders.Add(New ExchangeServer.ExOrder With {.Id = "ORD900001", .Trader = "TM02", .Side = "B", .OrderType = "L", .Duration = "GFD",
                .ClientType = "O", .ClientCode = "OWN", .Status = "P", .ContractId = 1002, .OrgQty = 2, .PendQty = 2, .Price = 6040000, .Time = Date.Now})
            ' TM02's extra near-month offer changes the near market picture, so the server
            ' broadcasts it and the monitor sees both sides.
            ExchangeServer.TradingServer.Data.Orders.Add(New ExchangeServer.ExOrder With {.Id = "ORD900002", .Trader = "TM02", .Side = "S", .OrderType = "L", .Duration = "GFD",
                .ClientType = "O", .ClientCode = "OWN", .Status = "P", .ContractId = 1001, .OrgQty = 1, .PendQty = 1, .Price = 6003000, .Time = Date.Now})
        End SyncLock
        ' The spread trade book is opened once here and reused for the rest of the test.
        Main.SpreadTradeBookToolStripMenuItem.PerformClick()
        Dim Book As frmTradeSpreadBook = Global.SELDAREX.My.MyProject.Forms.frmTradeSpreadBook
        ' Both legs traded 2, the spread's traded quantity (the oldest pending spread of TM01 is sent
        ' first).
        Assert.True(Exchange.WaitFor(Function()
                                         ' The book is reloaded on each poll, since the test does
                                         ' not rely on it updating on its own.
                                         Book.nFillGridData()
                                         ' "2" in RemQty marks the spread as traded, with both
                                         ' legs at the spread's quantity of 2.
                                         Return Column(Book.MainGrid, frmTradeSpreadBook.cMainGrid.RemQty).Contains("2")
                                     End Function), "spread trade")
        ' Refreshed, the traded legs of the order log are held once.
        Dim OrdTbl As DataTable = GetType(frmTradeSpreadBook).GetField("tmpOrdTbl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Book)
        ' The leg count is taken after one fill, so the second fill must leave it unchanged
        ' instead of adding the same legs again.
        Dim Legs As Integer = OrdTbl.Rows.Count
        Book.nFillGridData()
        Assert.Equal(Legs, OrdTbl.Rows.Count)
        ' The spread trades again later as a second group of both legs: a double-click on that
        ' row (the latest, below the first group's) shows that group's legs in the history.
        Dim Sheet As FarPoint.Win.Spread.SheetView = Book.MainGrid.Sheets(0)
        ' The last row belongs to the latest trade group; its TranId and GroupId select that
        ' group's legs.
        Dim TranId As Integer = CInt(Sheet.Cells(Sheet.RowCount - 1, frmTradeSpreadBook.cMainGrid.TranId).Text)
        Dim GroupId As Integer = CInt(Sheet.Cells(Sheet.RowCount - 1, frmTradeSpreadBook.cMainGrid.GroupId).Text)
        ' DataTable.Select filters the order log to that spread's legs of that group.
        For Each Leg As DataRow In OrdTbl.Select("ParTranId = " & TranId & " AND GroupId = " & GroupId)
            ' Each leg is copied into the order log under GroupId + 1, so the log gains a second
            ' traded group with the same legs.
            Dim LegId As Integer = Utility.AddtoOrderLog(TranId, Leg("OrderType"), Leg("SeriesId"), Leg("BuyORSell") = "B", Leg("OrdQty"), Leg("Price"), GroupId + 1)
            ' The new leg carries the original leg's traded quantity.
            Utility.UpdateOrderLogTradeQty(LegId, Leg("TradeQty"))
            ' The ids become "ORD90001B" and "ORD90001S", from each leg's side, so the history
            ' check below can tell them apart.
            Utility.UpdateOrderLogOrderId(LegId, "ORD90001" & Leg("BuyORSell"))
        Next
        ' Reloaded so the new group shows as the last row.
        Book.nFillGridData()
        Dim Row As Integer = Sheet.RowCount - 1
        ' The new group comes last, after the first group's rows.
        Assert.Equal(CStr(GroupId + 1), Sheet.Cells(Row, frmTradeSpreadBook.cMainGrid.GroupId).Text)
        ' CellRect is not public, so it is called by reflection to get the order id cell's pixel
        ' rectangle for the click.
        Dim Cell As Rectangle = GetType(FarPoint.Win.Spread.FpSpread).GetMethod("CellRect", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Book.MainGrid, {Sheet, Row, frmTradeSpreadBook.cMainGrid.OrderId})
        ' A click count of 2 makes it a double-click, placed 2 pixels inside the cell's corner.
        Dim Click As New MouseEventArgs(MouseButtons.Left, 2, Cell.X + 2, Cell.Y + 2, 0)
        ' The mouse-down comes first, so the grid takes the click on that cell before the
        ' double-click event.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Book.MainGrid, {Click})
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Book.MainGrid, {Click})
        ' The ids are sorted before comparing, so the order the history grid lists the legs in
        ' does not matter.
        Assert.Equal({"ORD90001B", "ORD90001S"}, Column(Book.OrderHistoryGrid, frmTradeSpreadBook.cOrdLogGrid.OrderId).OrderBy(Function(Id) Id))
        Book.Close()
        CloseMessageBoxes()
    End Sub

End Class
