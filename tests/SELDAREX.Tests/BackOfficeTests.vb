Imports SELDAREX

''' <summary>
''' The back office and admin windows, opened from the main window's menus after logging on, against
''' the stand-in exchange (its back office is in stubs/ExchangeServer/Handlers.BackOffice.vb).
''' </summary>
Public Class BackOfficeTests

    ''' <summary>
    ''' Logs on afresh to the stand-in's data as the data file holds it, with the member code the
    ''' logon window starts from (the next logon starts from it too).
    ''' </summary>
    Private Shared Function LogOnAfresh(Optional ByVal Trader As String = "TM01", Optional ByVal Password As String = "tm01", Optional ByVal Member As String = "TM01") As Start
        ' Any session still logged on is ended before Reset clears the exchange's data, so each
        ' caller starts from the same data whatever the previous test left.
        Exchange.MainWindow()
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
        Exchange.Reset()
        ' Both default member-id fields take Member and keep it after the logon. This is why
        ' MemberLimitSetByTheClearingMemberIsReadBack calls LogOnAfresh again in its Finally: that
        ' puts TM01 back for the tests that follow.
        Init.Def_Trad_Mem_Id = Member
        Init.TDef_Trad_Mem_Id = Member
        Return Exchange.LogOn(Trader, Password)
    End Function

    ''' <summary>
    ''' Logs on afresh; TM01 then trades for its clients (TRD95 to 97): C001 (normal) buys 2 gold,
    ''' INST01 sells 1 gold and INST02 1 silver (institutional).
    ''' </summary>
    Private Shared Function LogOnWithClientTrades() As Start
        Dim Main As Start = LogOnAfresh()
        ' Going by the summary above, the buying member and client come before the selling ones.
        ' Prices are in hundredths, so 6001000 reaches the Daily batch lines below as 60010.
        QueryTests.AddTrade(1001, 2, 6001000, "TM01", "C001", "TM02", "OWN")
        QueryTests.AddTrade(1001, 1, 6000000, "TM02", "OWN", "TM01", "INST01", "I")
        QueryTests.AddTrade(1003, 1, 7205000, "TM02", "OWN", "TM01", "INST02", "I")
        Return Main
    End Function

    ''' <summary>The window the menu item opened, once its status line shows the answer.</summary>
    Friend Shared Function Opened(Of T As Form)(ByVal Item As ToolStripMenuItem) As T
        ' The click can show the window before its answer. So each poll looks the window up again
        ' in Application.OpenForms and accepts it only once Answered holds, which lets callers
        ' read a filled grid. A timeout fails the assertion with the form type's name.
        Item.PerformClick()
        Dim F As T = Nothing
        Assert.True(Exchange.WaitFor(Function()
                                         F = Application.OpenForms.OfType(Of T)().FirstOrDefault
                                         Return F IsNot Nothing AndAlso Answered(F)
                                     End Function), GetType(T).Name & " answered")
        Return F
    End Function

    ''' <summary>A window's status line, once it holds an answer rather than the wait.</summary>
    Private Shared Function Answered(ByVal F As Form) As Boolean
        ' Empty text means nothing has come yet, and text containing Waiting is still the wait
        ' message. Any other text counts, a refusal included, so tests can assert on error replies
        ' through NextAnswer as well.
        Dim Status As Label = StatusLine(F)
        Return Status.Text <> "" AndAlso Not Status.Text.Contains("Waiting")
    End Function

    Friend Shared Function StatusLine(ByVal F As Form) As Label
        ' The label is found by name anywhere in the window's control tree; First throws when a
        ' window has no such label.
        Return F.Controls.Find("lblReplyText", True).OfType(Of Label).First
    End Function

    ''' <summary>Waits for the status line to change from what it says now, and returns it.</summary>
    Private Shared Function NextAnswer(ByVal F As Form, ByVal Action As Action) As String
        ' Clearing the line first keeps an answer still shown from the last request from ending
        ' the wait at once. The text returned is therefore the reply to Action, for example to a
        ' Refresh that follows a Change.
        StatusLine(F).Text = ""
        Action()
        Assert.True(Exchange.WaitFor(Function() Answered(F)), F.Name & " answered")
        Return StatusLine(F).Text
    End Function

    ''' <summary>
    ''' Runs the action while the stand-in holds back its answers, and closes the window once the
    ''' action waits; True when the action ended before the stand-in answered again.
    ''' </summary>
    Friend Shared Function EndsOnClose(ByVal F As Form, ByVal Action As Action) As Boolean
        ' Only Release's tick sets this. True means the lock was given back there, so the exchange
        ' could answer only after five seconds.
        Dim Answered As Boolean = False
        ' Both timers raise Tick, so they are Windows Forms timers: they fire on this thread and
        ' only while Action keeps the message loop running. Firing on this thread is what lets
        ' Release call Monitor.Exit, which must come from the thread that entered.
        Dim Closer As New Timer With {.Interval = 200}
        Dim Release As New Timer With {.Interval = 5000}
        AddHandler Closer.Tick, Sub()
                                    Closer.Stop()
                                    F.Close()
                                End Sub
        AddHandler Release.Tick, Sub()
                                     Release.Stop()
                                     Answered = True
                                     Threading.Monitor.Exit(ExchangeServer.TradingServer.Data)
                                 End Sub
        ' The lock is taken before the timers start, so Closer closes F after 200 ms while the
        ' exchange cannot answer. Release gives the lock back after 5 s, so a window that never
        ' stops waiting still lets the test go on.
        Threading.Monitor.Enter(ExchangeServer.TradingServer.Data)
        Closer.Start()
        Release.Start()
        Action()
        Release.Stop()
        ' If Action returned within the five seconds, Release never fired and the lock is still
        ' held here. When Release has already exited it, a second Exit would throw
        ' SynchronizationLockException, hence the check.
        If Not Answered Then Threading.Monitor.Exit(ExchangeServer.TradingServer.Data)
        Closer.Dispose()
        Release.Dispose()
        Return Not Answered
    End Function

    ''' <summary>Types into the grid's active cell and presses Enter, as the trader does.</summary>
    Private Shared Sub TypeIn(ByVal Grid As FarPoint.Win.Spread.FpSpread, ByVal Text As String)
        ' OnKeyPress and OnKeyDown are protected members of Control, so they are invoked on the
        ' grid by reflection, as if the keys came from the keyboard.
        Dim Raise As Action(Of String, EventArgs) =
            Sub(Name, Args) GetType(Control).GetMethod(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Grid, {Args})
        ' Only the first character is pressed. The next line then expects an editing TextBox among
        ' the grid's controls and sets the whole text on it, replacing whatever the key press put
        ' there. An empty Text throws here.
        Raise("OnKeyPress", New KeyPressEventArgs(Text(0)))
        Grid.Controls.OfType(Of TextBox).First.Text = Text
        ' The tests wrap TypeIn in NextAnswer because they expect Enter to make the window send
        ' the edited value.
        Raise("OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Gives one text per row of the first sheet, from top to bottom. Tests sort the result where
    ''' row order is not fixed, and use Array.IndexOf on it to find a row.
    ''' </summary>
    Private Shared Function Column(ByVal Grid As FarPoint.Win.Spread.FpSpread, ByVal Col As Integer) As String()
        Return Enumerable.Range(0, Grid.Sheets(0).RowCount).Select(Function(R) Grid.Sheets(0).GetText(R, Col)).ToArray
    End Function

    ''' <summary>
    ''' Opens a modal window and, once it has answered, works it and closes it; what failed in it
    ''' fails here, after it closed.
    ''' </summary>
    Private Shared Sub InDialog(Of T As Form)(ByVal Open As Action, ByVal Work As Action(Of T))
        ' Open blocks while the modal window is shown, so the work runs inside the WhenShown
        ' callback once the window has answered. A failure is caught there so that F.Close still
        ' runs and Open returns; it is rethrown below, wrapped with the window's type name.
        Dim Failure As Exception = Nothing
        Exchange.WhenShown(Of T)(AddressOf Answered,
            Sub(F)
                Try
                    Work(F)
                Catch ex As Exception
                    Failure = ex
                End Try
                F.Close()
            End Sub)
        Open()
        If Failure IsNot Nothing Then Throw New Exception(GetType(T).Name, Failure)
    End Sub

    Private Shared Sub Close(ByVal F As Form)
        F.Close()
        ' DoEvents runs the messages queued by the close before the test goes on to open another
        ' window and look it up in Application.OpenForms.
        Application.DoEvents()
    End Sub

#Region "Limits and admin"

    <Fact>
    Public Sub GroupLimitSetIsReadBack()
        Dim F As frmGroupLimit = Opened(Of frmGroupLimit)(LogOnAfresh().GroupToolStripMenuItem1)
        Assert.Equal({"Group001", "Group002"}, Column(F.MainGrid, frmGroupLimit.cMainGrid.GroupId))
        Assert.Equal(300000000D, CDec(F.MainGrid.Sheets(0).Cells(0, frmGroupLimit.cMainGrid.TradeLimit).Value))
        ' Change acts on the active row. The new value is then typed into that row's cell and
        ' committed with Enter; here Group001 goes from 300000000 to 250000000.
        F.MainGrid.Sheets(0).SetActiveCell(0, 0)
        F.btnChange.PerformClick()
        Assert.Equal("Group Limit Modified Successfully", NextAnswer(F, Sub() TypeIn(F.MainGrid, "250000000")))
        ' The Refresh reply is awaited but not checked. Only the reloaded grid is checked, so the
        ' asserted value comes back from the exchange rather than from the edited cell.
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        Assert.Equal(250000000D, CDec(F.MainGrid.Sheets(0).Cells(0, frmGroupLimit.cMainGrid.TradeLimit).Value))
        Close(F)
    End Sub

    <Fact>
    Public Sub GroupLimitAboveTheMembersLimitIsRefusedByTheWindow()
        Dim F As frmGroupLimit = Opened(Of frmGroupLimit)(LogOnAfresh().GroupToolStripMenuItem1)
        F.MainGrid.Sheets(0).SetActiveCell(0, 0)
        F.btnChange.PerformClick()
        ' TM01's limit is 50,00,00,000.
        Assert.Equal("Group limit Higher than TM's limit.", NextAnswer(F, Sub() TypeIn(F.MainGrid, "600000000")))
        ' The refused 600000000 is not left in the cell, and the Refresh below still reads
        ' 300000000, so nothing was stored.
        Assert.Equal(300000000D, CDec(F.MainGrid.Sheets(0).Cells(0, frmGroupLimit.cMainGrid.TradeLimit).Value))
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        Assert.Equal(300000000D, CDec(F.MainGrid.Sheets(0).Cells(0, frmGroupLimit.cMainGrid.TradeLimit).Value))
        Close(F)
    End Sub

    <Fact>
    Public Sub MemberLimitSetByTheClearingMemberIsReadBack()
        Try
            ' This logs on as clearing member CM01. The Finally logs back on as TM01, because
            ' LogOnAfresh left CM01 as the default member code.
            MemberLimitIsSet(Opened(Of frmTMLimit)(LogOnAfresh("CM01", "cm01", "CM01").TMLimitsToolStripMenuItem))
        Finally
            LogOnAfresh()
        End Try
    End Sub

    Private Shared Sub MemberLimitIsSet(ByVal F As frmTMLimit)
        ' Rows are sorted before they are compared, because their order is not fixed.
        Assert.Equal({"CM01", "TM01"}, Column(F.MainGrid, frmTMLimit.cMainGrid.GroupId).OrderBy(Function(C) C).ToArray)
        Dim Row As Integer = Array.IndexOf(Column(F.MainGrid, frmTMLimit.cMainGrid.GroupId), "TM01")
        Assert.Equal(500000000D, CDec(F.MainGrid.Sheets(0).Cells(Row, frmTMLimit.cMainGrid.TradeLimit).Value))
        F.MainGrid.Sheets(0).SetActiveCell(Row, 0)
        F.btnChange.PerformClick()
        Assert.Equal("Member Limit Modified Successfully", NextAnswer(F, Sub() TypeIn(F.MainGrid, "600000000")))
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        ' The reloaded grid may list TM01 in another row, so its index is looked up again.
        Row = Array.IndexOf(Column(F.MainGrid, frmTMLimit.cMainGrid.GroupId), "TM01")
        Assert.Equal(600000000D, CDec(F.MainGrid.Sheets(0).Cells(Row, frmTMLimit.cMainGrid.TradeLimit).Value))
        Close(F)
    End Sub

    <Fact>
    Public Sub AdminSettingAddedIsReadBack()
        Dim F As frmGroupLimit = Opened(Of frmGroupLimit)(LogOnAfresh().GroupToolStripMenuItem1)
        F.MainGrid.Sheets(0).SetActiveCell(0, 0)
        Dim Products() As String = Nothing, Buy() As String = Nothing
        ' btnAdminSett shows frmAdminSettings modally, so the window is worked through InDialog.
        ' Its columns are copied out inside the callback, because the window is closed before the
        ' asserts run.
        InDialog(Of frmAdminSettings)(Sub() F.btnAdminSett.PerformClick(),
            Sub(A)
                ' Add is clicked twice: once before the product and lot fields are filled, and
                ' again to send them. The reply to the second click is awaited before the grid is
                ' read.
                A.btnAdd.PerformClick()
                A.cmbProdCode.SelectedValue = 4
                A.txtBuyMktLot.Text = "10"
                A.txtSellMktLot.Text = ""
                NextAnswer(A, Sub() A.btnAdd.PerformClick())
                Products = Column(A.MainGrid, frmAdminSettings.cMainGrid.ProdCode)
                Buy = Column(A.MainGrid, frmAdminSettings.cMainGrid.BuyMktLot)
            End Sub)
        ' Buy is indexed by GOLDDLV's position in Products, so both columns must be read from the
        ' same grid state, as they are above.
        Assert.Contains("GOLDDLV", Products)
        Assert.Equal("10", Buy(Array.IndexOf(Products, "GOLDDLV")))
        Close(F)
    End Sub

    <Fact>
    Public Sub TraderMovedToAnotherGroupIsKept()
        ' The window works in the login session only: the stand-in's timetable is put in it.
        Exchange.MainWindow()
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
        Exchange.Reset()
        ' One login session spans the whole day, 0 to 24 hours, so whenever the test runs, the
        ' exchange's current session is the login session the window needs.
        ExchangeServer.TradingServer.Data.Sessions = New List(Of ExchangeServer.ExSession) From {
            New ExchangeServer.ExSession With {.Id = Init.Enm_CurrentSession.LOGIN_SESSION, .StartTime = TimeSpan.Zero, .EndTime = TimeSpan.FromHours(24)}}
        ' A broadcast of the session before goes out before the logon listens.
        Threading.Thread.Sleep(ExchangeServer.TradingServer.Data.BroadcastSeconds * 1000 + 500)
        Dim Main As Start = Exchange.LogOn()
        Dim Reply As String = ""
        Try
            ' The wait above is what lets this hold: it makes the login session the last one the
            ' client has heard of before the window is used.
            Assert.Equal(Init.Enm_CurrentSession.LOGIN_SESSION, CType(Init.CurrSess, Init.Enm_CurrentSession))
            InDialog(Of frmTraderGroup)(Sub() Main.TraderToolStripMenuItem.PerformClick(),
                Sub(G)
                    ' TM02's row is found by trader code, since row order is not fixed. Modify is
                    ' clicked once to take the row and once more to send the new group.
                    G.MainGrid.Sheets(0).SetActiveCell(Array.IndexOf(Column(G.MainGrid, frmTraderGroup.cMainGrid.TraderCode), "TM02"), 0)
                    G.BtnModify.PerformClick()
                    G.CmbGroupId.Text = "Group01"
                    G.ChkAdminFlag.Checked = False
                    Reply = NextAnswer(G, Sub() G.BtnModify.PerformClick())
                End Sub)
            Assert.Equal("Trader Group Modified Successfully", Reply)
            ' The exchange's data is read directly: Group01 is kept there as group id 1.
            Assert.Equal(1, ExchangeServer.TradingServer.Data.Trader("TM02").GroupId)
        Finally
            ' Logging off and resetting keeps the one-session timetable from carrying over to
            ' later tests.
            Exchange.LogOff()
            Exchange.Reset()
        End Try
    End Sub

    <Fact>
    Public Sub CollateralStatusListsTheMembersDeposits()
        Dim F As frmCollStatus = Opened(Of frmCollStatus)(LogOnAfresh().CollateralToolStripMenuItem)
        Assert.Equal({"CASH/0001", "DP/33021", "FD/7781"}, Column(F.MainGrid, frmCollStatus.cMainGrid.RefAcNo))
        Assert.Equal({"Cash", "Securities", "Fixed Deposite"}, Column(F.MainGrid, frmCollStatus.cMainGrid.Description))
        Assert.Equal(25000000D, CDec(F.MainGrid.Sheets(0).Cells(0, frmCollStatus.cMainGrid.Amount).Value))
        Close(F)
    End Sub

    <Fact>
    Public Sub MemberTurnoverGivesTheClientsQuantitiesAndFees()
        Dim F As frmMemberTurnOver = Opened(Of frmMemberTurnOver)(LogOnWithClientTrades().MemberTurnoverToolStripMenuItem)
        ' Own, normal and institutional clients by contract and group, and the member's totals below.
        Assert.Equal(9, F.MainGrid.Sheets(0).RowCount)
        Assert.Equal("TM01", F.SubGrid.Sheets(0).GetText(0, frmMemberTurnOver.cSubGrid.MemberCode))
        ' INST01 sold 1 gold at 60000.00, 6,00,000 rupees: unconfirmed, fees of 250 and 100 a crore.
        Dim R As Integer = Array.IndexOf(Column(F.MainGrid, frmMemberTurnOver.cMainGrid.ClientCode), "INST01")
        ' The fees are per crore: 6,00,000 × 250 / 1,00,00,000 = 15.00 and 6,00,000 × 100 /
        ' 1,00,00,000 = 6.00. They are compared as grid text with two decimals.
        Assert.Equal({"1", "15.00", "6.00"}, {frmMemberTurnOver.cMainGrid.UnConfQty, frmMemberTurnOver.cMainGrid.TradingFees, frmMemberTurnOver.cMainGrid.ClearingFees}.
                     Select(Function(C) F.MainGrid.Sheets(0).GetText(R, C)).ToArray)
        ' Refreshed, the member's totals are listed once.
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        ' After the Refresh, the sub-grid holds a single TM01 row; the reload replaces the totals
        ' rather than adding a second set.
        Assert.Equal({"TM01"}, Column(F.SubGrid, frmMemberTurnOver.cSubGrid.MemberCode))
        Close(F)
    End Sub

    ''' <summary>The option rows a window lists: group, client, call or put and the position quantity.</summary>
    Private Shared Function OptionRows(ByVal Grid As FarPoint.Win.Spread.FpSpread) As String()
        ' Columns 0, 1, 5 and 8 are joined with spaces, so a whole row such as "Group01 OWN Call
        ' 3" is compared in one string.
        Return Enumerable.Range(0, Grid.Sheets(0).RowCount).Select(Function(R) String.Join(" ", {0, 1, 5, 8}.Select(Function(C) Grid.Sheets(0).GetText(R, C)))).ToArray
    End Function

    <Fact>
    Public Sub OptionExerciseListsTheLongOptionPositions()
        ' TM01 (group 1) bought the 3 gold calls of the stand-in's data, struck at 60000.00.
        Dim F As frmOptionExercise = Opened(Of frmOptionExercise)(LogOnAfresh().OptExeToolStripMenuItem)
        Assert.Equal({"Group01 OWN Call 3"}, OptionRows(F.MainGrid))
        Assert.Equal("60000.0000", F.MainGrid.Sheets(0).GetText(0, frmOptionExercise.cMainGrid.StrikePrice))
        Close(F)
    End Sub

    <Fact>
    Public Sub AssignedOptionsListTheShortOptionPositions()
        ' TM02 (group 2) wrote them; TM01 then sells 1 more for its client C001, bought by TM02.
        Dim Main As Start = LogOnAfresh()
        ' TM02 buys 1 call from TM01's client C001. TM02, short 3 as the writer, nets to short 2,
        ' and C001 becomes short 1; these are the two rows asserted below.
        QueryTests.AddTrade(3001, 1, 86000, "TM02", "OWN", "TM01", "C001")
        Dim F As frmAssignedOptions = Opened(Of frmAssignedOptions)(Main.AssOptToolStripMenuItem)
        ' The rows are sorted because their order is not fixed.
        Assert.Equal({"Group01 C001 Call 1", "Group02 OWN Call 2"}, OptionRows(F.MainGrid).OrderBy(Function(R) R).ToArray)
        Close(F)
    End Sub

#End Region

#Region "Position transfer"

    Private Shared Function EnterTransfer(ByVal Main As Start, ByVal Client As String) As frmPosXferEntry
        Main.PositionTransferEntryToolStripMenuItem.PerformClick()
        ' The entry window is taken from Application.OpenForms straight after the click, with no
        ' wait for an answer.
        Dim F As frmPosXferEntry = Application.OpenForms.OfType(Of frmPosXferEntry).First
        F.cmbSeriesCode.SelectedIndex = 0
        F.ipOrdQty.Value = 3
        F.ipOrdPrice.Value = 6001.5
        F.cmbClientCode.Text = Client
        ' Buy submits the transfer. Callers read the reply from Label2 right after this returns,
        ' not from the status line, and without a wait.
        F.btnBuy.PerformClick()
        Return F
    End Function

    <Fact>
    Public Sub PositionTransferEnteredIsListedAsSubmitted()
        Dim Main As Start = LogOnAfresh()
        Dim E As frmPosXferEntry = EnterTransfer(Main, "INST01")
        ' PT000001 is the first request id after Reset.
        Assert.Equal("Position Transfer PT000001 Accepted", E.Label2.Text)
        Close(E)
        Main.SubmittedPositionTransferEntriesToolStripMenuItem.PerformClick()
        Dim F As frmSubPosXfer = Application.OpenForms.OfType(Of frmSubPosXfer).First
        ' The submitted list is refreshed, and its answer awaited, before its rows are read.
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        Assert.Equal({"PT000001"}, Column(F.MainGrid, frmSubPosXfer.cMainGrid.RequestId))
        Assert.Equal("Buy", F.MainGrid.Sheets(0).GetText(0, frmSubPosXfer.cMainGrid.BuySale))
        Assert.Equal(3, CInt(F.MainGrid.Sheets(0).Cells(0, frmSubPosXfer.cMainGrid.Quantity).Value))
        Close(F)
    End Sub

    <Fact>
    Public Sub PositionTransferWithoutClientIsRefusedByTheWindow()
        Dim E As frmPosXferEntry = EnterTransfer(LogOnAfresh(), "")
        Assert.Equal("Please Enter Client Code", E.Label2.Text)
        ' The back office holds no transfer, so the empty client stopped the request before
        ' anything reached the exchange.
        Assert.Empty(ExchangeServer.BackOfficeHandlers.BO().PosXfers)
        Close(E)
    End Sub

#End Region

#Region "Error rectification"

    Private Shared Function BatchFile(ByVal Name As String) As String
        ' There is one file per kind and day under Init.PathStr. Day and month are not
        ' zero-padded, and Now is read again on each call.
        Return IO.Path.Combine(Init.PathStr, "BatchERT_" & Name & "_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt")
    End Function

    ''' <summary>Logs on afresh with the client trades and no batch of the day prepared.</summary>
    Private Shared Function LogOnWithoutBatches() As Start
        ' File.Delete raises no error for a missing file, so no check is needed when no batch
        ' exists yet.
        IO.File.Delete(BatchFile("Daily"))
        IO.File.Delete(BatchFile("Deli"))
        Return LogOnWithClientTrades()
    End Function

    <Fact>
    Public Sub ErrorRectificationPrepareWritesTheNewClientToTheBatch()
        Dim F As frmErrTradeBook = Opened(Of frmErrTradeBook)(LogOnWithoutBatches().PrepareToolStripMenuItem)
        ' The trades of TM01's group for normal clients: it bought 2 gold for C001 (TRD95).
        Assert.Equal({"C001"}, Column(F.MainGrid, frmErrTradeBook.cMainGrid.Client))
        ' NewClient in C001's row, the only row, is made the active cell so that TypeIn edits it.
        F.MainGrid.Sheets(0).SetActiveCell(0, frmErrTradeBook.cMainGrid.NewClient)
        TypeIn(F.MainGrid, "C009")
        Assert.Equal("Err. Rect. Submitted to Batch Successfully !", NextAnswer(F, Sub() F.btnSubmit.PerformClick()))
        ' The batch line holds contract 1001, quantity 2, price 60010 (from the 6001000 of the
        ' trade), new client C009, old client C001 and trade 95.
        Assert.Equal("1001|2|60010|C009|C001|95|T5B|B", IO.File.ReadAllText(BatchFile("Daily")).Trim)
        Close(F)
    End Sub

    <Fact>
    Public Sub ErrorRectificationSubmitSendsTheDaysBatch()
        Dim Main As Start = LogOnWithoutBatches()
        ' The batch line is written directly, so Submit works on a known line without running
        ' Prepare first.
        IO.File.WriteAllText(BatchFile("Daily"), "1001|2|60010|C009|C001|95|T5B|B" & vbCrLf)
        ' Submit opens the daily submit window, sends the whole batch, closes the window and
        ' returns its reply; it is run twice below.
        Dim Submit = Function()
                         Main.SubmitToolStripMenuItem.PerformClick()
                         Dim F As frmErrDailySubmit = Application.OpenForms.OfType(Of frmErrDailySubmit).First
                         Dim Reply As String = NextAnswer(F, Sub() F.BtnSubmitAll.PerformClick())
                         Close(F)
                         Return Reply
                     End Function
        Assert.Equal("Error Rectification ER000001 Accepted", Submit())
        ' The accepted line is removed, leaving the file empty rather than deleted.
        Assert.Equal("", IO.File.ReadAllText(BatchFile("Daily")))
        ' Sent again, the same trade side is refused and stays in the batch.
        IO.File.WriteAllText(BatchFile("Daily"), "1001|2|60010|C008|C001|95|T5B|B" & vbCrLf)
        ' The line differs from the accepted one only in its new client, C008, yet it is refused.
        Assert.Equal("Already submitted for this trade", Submit())
        Assert.StartsWith("1001|2|60010|C008|", IO.File.ReadAllText(BatchFile("Daily")))
    End Sub

    <Fact>
    Public Sub ErrorRectificationPreparedAndSubmittedIsListedAsSubmitted()
        Dim Main As Start = LogOnWithoutBatches()
        Dim F As frmErrTradeBook_New = Opened(Of frmErrTradeBook_New)(Main.PrepareSubmitToolStripMenuItem)
        F.MainGrid.Sheets(0).SetActiveCell(0, frmErrTradeBook_New.cMainGrid.NewClient)
        TypeIn(F.MainGrid, "C009")
        ' Submit All sends the correction to the exchange directly, without going through the
        ' Daily batch; the accepted one is numbered ER000001.
        Assert.Equal("Error Rectification ER000001 Accepted", NextAnswer(F, Sub() F.BtnSubmitAll.PerformClick()))
        ' Submitted to the batch afterwards, the accepted correction is not put back for sending again.
        F.btnSubmit.PerformClick()
        ' Trim allows a line ending left in the file, but no batch line may remain.
        Assert.Equal("", IO.File.ReadAllText(BatchFile("Daily")).Trim)
        Close(F)
        Main.SubmittedErrorRectificationToolStripMenuItem.PerformClick()
        Dim S As frmSubEREntry = Application.OpenForms.OfType(Of frmSubEREntry).First
        NextAnswer(S, Sub() S.btnRefresh.PerformClick())
        Assert.Equal({"ER000001"}, Column(S.MainGrid, frmSubEREntry.cMainGrid.RectificationId))
        Assert.Equal("C009", S.MainGrid.Sheets(0).GetText(0, frmSubEREntry.cMainGrid.BuyClient))
        ' Closed while a refresh waits, the window keeps the list it had for its next opening.
        Assert.True(EndsOnClose(S, Sub() S.btnRefresh.PerformClick()))
        ' The window is reopened without a refresh, so the list it shows is the one loaded before
        ' it was closed.
        Main.SubmittedErrorRectificationToolStripMenuItem.PerformClick()
        S = Application.OpenForms.OfType(Of frmSubEREntry).First
        Assert.Equal({"ER000001"}, Column(S.MainGrid, frmSubEREntry.cMainGrid.RectificationId))
        Close(S)
        ' Closed while Submit All waits for the exchange, the window waits no longer; the
        ' correction stays in the batch.
        F = Opened(Of frmErrTradeBook_New)(Main.PrepareSubmitToolStripMenuItem)
        F.MainGrid.Sheets(0).SetActiveCell(0, frmErrTradeBook_New.cMainGrid.NewClient)
        TypeIn(F.MainGrid, "C008")
        ' True means Submit All returned once the window closed, before the exchange could answer.
        Assert.True(EndsOnClose(F, Sub() F.BtnSubmitAll.PerformClick()))
        ' The C008 line went into the batch and, with no acceptance, is still there.
        Assert.StartsWith("1001|2|60010|C008|", IO.File.ReadAllText(BatchFile("Daily")))
    End Sub

    ''' <summary>Gives C001's position a new institutional client in the Modify panel and accepts it.</summary>
    Private Shared Sub TransferTo(ByVal F As frmNErrClientwisePosition_New, ByVal Client As String, ByVal Qty As Integer)
        F.MainGrid.Sheets(0).SetActiveCell(Array.IndexOf(Column(F.MainGrid, frmNErrClientwisePosition_New.cMainGrid.ClientCode), "C001"), 0)
        ' The first Modify click opens the panel for the active row; the second accepts the client
        ' and quantity entered into it.
        F.btnModify.PerformClick()
        F.cmbClientCode.Text = Client
        ' The assignment turns Qty into its text.
        F.txtQty.Text = Qty
        F.btnModify.PerformClick()
    End Sub

    <Fact>
    Public Sub InstitutionalClientTransferPrepareWritesTheBatch()
        Dim F As frmNErrClientwisePosition = Opened(Of frmNErrClientwisePosition)(LogOnWithoutBatches().PrepareToolStripMenuItem1)
        ' C001 (normal) is long 2 gold, INST01 and INST02 (institutional) short 1 gold and 1 silver.
        Dim Clients() As String = Column(F.MainGrid, frmNErrClientwisePosition_New.cMainGrid.ClientCode)
        ' OWN rows are dropped and the rest sorted, so only the set of clients is checked, not
        ' their order.
        Assert.Equal({"C001", "INST01", "INST02"}, Clients.Where(Function(C) C <> "OWN").OrderBy(Function(C) C).ToArray)
        TransferTo(F, "INST02", 2)
        Assert.Equal("Err. Rect. Submitted to Batch Successfully !", NextAnswer(F, Sub() F.btnSubToBatch.PerformClick()))
        ' The quantity 2 comes from TransferTo. INST02 is the new client, and C001 the client the
        ' position came from.
        Assert.Equal("1001|2|60000|INST02|I|C001|N|C001|N|01", IO.File.ReadAllText(BatchFile("Deli")).Trim)
        Close(F)
    End Sub

    <Fact>
    Public Sub InstitutionalClientTransferSubmitSendsTheDaysBatch()
        Dim Main As Start = LogOnWithoutBatches()
        IO.File.WriteAllText(BatchFile("Deli"), "1001|2|60000|INST02|I|C001|N|C001|N|01" & vbCrLf)
        Main.SubmitToolStripMenuItem1.PerformClick()
        Dim F As frmNErrDeliverySubmit = Application.OpenForms.OfType(Of frmNErrDeliverySubmit).First
        ' The batch keeps only what the stand-in did not accept.
        Assert.Equal("Err. Rect. Submitted to Batch Successfully !", NextAnswer(F, Sub() F.BtnSubmitAll.PerformClick()))
        ' The file is empty: its only line was accepted.
        Assert.Equal("", IO.File.ReadAllText(BatchFile("Deli")))
        Close(F)
    End Sub

    <Fact>
    Public Sub InstitutionalClientTransferPreparedAndSubmittedIsAccepted()
        Dim F As frmNErrClientwisePosition_New = Opened(Of frmNErrClientwisePosition_New)(LogOnWithoutBatches().PrepareSubmitToolStripMenuItem1)
        TransferTo(F, "INST01", 1)
        F.btnSubToBatch.PerformClick()
        Assert.Equal("Err. Rect. Submitted to Batch Successfully !", NextAnswer(F, Sub() F.BtnSubmitAll.PerformClick()))
        ' Single fails unless exactly one error rectification reached the back office.
        Dim E As ExchangeServer.ErrRect = ExchangeServer.BackOfficeHandlers.BO().ErrRects.Single
        Assert.Equal({"INST01", "C001", "E"}, {E.BuyClient, E.SellClient, E.Kind})
        ' Closed while Submit All waits for the exchange, the window waits no longer; the transfer
        ' stays in the batch.
        TransferTo(F, "INST02", 1)
        F.btnSubToBatch.PerformClick()
        ' The second transfer is sent while answers are held back. Closing the window ends the
        ' wait, and its line stays in the Deli batch.
        Assert.True(EndsOnClose(F, Sub() F.BtnSubmitAll.PerformClick()))
        Assert.StartsWith("1001|1|60000|INST02|", IO.File.ReadAllText(BatchFile("Deli")))
    End Sub

#End Region

#Region "Institutional trades and client code modification"

    Private Shared Function InstTrades(ByVal Item As ToolStripMenuItem) As frmInstTrades_Pending
        ' The pending, approved and rejected lists all open as frmInstTrades_Pending. This helper
        ' clicks the given item and waits for a Refresh's answer before the list is read.
        Item.PerformClick()
        Dim F As frmInstTrades_Pending = Application.OpenForms.OfType(Of frmInstTrades_Pending).First
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        Return F
    End Function

    <Fact>
    Public Sub InstitutionalTradeApprovedMovesFromPendingToApproved()
        Dim Main As Start = LogOnWithClientTrades()
        Dim F As frmInstTrades_Pending = InstTrades(Main.InstitutionalTradesConfirmationPendingToolStripMenuItem)
        Assert.Equal({"INST01", "INST02"}, Column(F.MainGrid, frmInstTrades_Pending.cMainGrid.Client).OrderBy(Function(C) C).ToArray)
        F.MainGrid.Sheets(0).SetActiveCell(Array.IndexOf(Column(F.MainGrid, frmInstTrades_Pending.cMainGrid.Client), "INST01"), 0)
        ' Approving INST01 takes it off the pending list; after a refresh that list holds only
        ' INST02.
        Assert.Equal("Trade Approved", NextAnswer(F, Sub() F.btnApprove.PerformClick()))
        NextAnswer(F, Sub() F.btnRefresh.PerformClick())
        Assert.Equal({"INST02"}, Column(F.MainGrid, frmInstTrades_Pending.cMainGrid.Client))
        Close(F)
        F = InstTrades(Main.InstitutionalTradesConfirmationApprovedToolStripMenuItem)
        Assert.Equal({"INST01"}, Column(F.MainGrid, frmInstTrades_Pending.cMainGrid.Client))
        Close(F)
    End Sub

    <Fact>
    Public Sub InstitutionalTradeRejectedNeedsItsReason()
        Dim Main As Start = LogOnWithClientTrades()
        Dim F As frmInstTrades_Pending = InstTrades(Main.InstitutionalTradesConfirmationPendingToolStripMenuItem)
        F.MainGrid.Sheets(0).SetActiveCell(Array.IndexOf(Column(F.MainGrid, frmInstTrades_Pending.cMainGrid.Client), "INST02"), 0)
        ' SelectedIndex -1 clears the reason, so the window refuses the rejection. Index 2 then
        ' picks a reason and the rejection goes through.
        F.cmbRejReason.SelectedIndex = -1
        Assert.Equal("Select the reason for the rejection", NextAnswer(F, Sub() F.btnReject.PerformClick()))
        F.cmbRejReason.SelectedIndex = 2
        Assert.Equal("Trade Rejected", NextAnswer(F, Sub() F.btnReject.PerformClick()))
        Close(F)
        F = InstTrades(Main.InstitutionalTradesConfirmationRejectedToolStripMenuItem)
        Assert.Equal({"INST02"}, Column(F.MainGrid, frmInstTrades_Pending.cMainGrid.Client))
        Close(F)
    End Sub

    <Fact>
    Public Sub ClientCodeModificationIsListedAsSubmitted()
        Dim Main As Start = LogOnWithoutBatches()
        Dim F As frmCCM_New = Opened(Of frmCCM_New)(Main.NewToolStripMenuItem)
        ' Only C001, the normal client, is listed; the institutional clients' trades are not
        ' offered for modification here.
        Assert.Equal({"C001"}, Column(F.MainGrid, frmCCM_New.cMainGrid.Client))
        F.MainGrid.Sheets(0).SetActiveCell(0, frmCCM_New.cMainGrid.NewClient)
        TypeIn(F.MainGrid, "C009")
        Assert.Equal("Client Code Modification Accepted", NextAnswer(F, Sub() F.BtnSubmitAll.PerformClick()))
        Close(F)
        Dim S As frmCCMSubmitted = Opened(Of frmCCMSubmitted)(Main.SubToolStripMenuItem)
        Assert.Equal({"C009"}, Column(S.MainGrid, frmCCMSubmitted.cMainGrid.NewClient))
        Assert.Equal({"P"}, Column(S.MainGrid, frmCCMSubmitted.cMainGrid.Status))
        Close(S)
    End Sub

#End Region

End Class
