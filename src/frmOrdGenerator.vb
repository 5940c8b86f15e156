' Generates a grid of random test orders and pushes them one at a time as binary order-request
' messages, writing each reply into the same row. btnGen_Click fills every row through the Get*
' helpers, all drawing from one Random. Contracts come from Init.SeriesArr, prices from the close
' price in Init.MWArr kept within the series' DPR percentages, and clients from the
' comma-separated list built at load. btnPushOrder_Click starts a timer whose ticks call SendOrder
' for OrdIdx. SendOrder packs that row at the eOrderReq offsets, dispatches it and waits on Me.Tag
' for the reply. SendOrder reads its values, including the hidden ContractId column, from rows
' that generation filled.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Public Class frmOrdGenerator
    ''' <summary>
    ''' Client codes split from txtClientList on each generation. GetClientCode draws an index
    ''' within this array's length for each row.
    ''' </summary>
    Private ClientArr() As String

    ''' <summary>
    ''' Index into Init.SeriesArr of the contract in the row SendOrder last packed, found again from
    ''' that row's hidden ContractId column.
    ''' </summary>
    Public IdxSeriesArr As Integer

    ''' <summary>
    ''' Timer of the current push. Each Push Orders click disposes it and makes a new one, and ticks
    ''' compare their sender with it to ignore an earlier push.
    ''' </summary>
    Public Order_Push_Timer As System.Timers.Timer

    ''' <summary>
    ''' Row index of the next order to send. It is reset to 0 when a push starts and advanced after
    ''' each send.
    ''' </summary>
    Private OrdIdx As Integer

    ''' <summary>
    ''' Column indexes of the main grid. TotCols follows the last column, so its value 14 is the
    ''' column count that ConfMainGrid sets.
    ''' </summary>
    Public Enum cMainGrid
        PushTime
        ReplyCode
        ReplyText
        BuySell
        ContractSymbol
        Quantity
        Price
        Protection
        Retention
        RetentionDays
        OrderType
        ClientType
        Client
        ContractId
        TotCols
    End Enum

    ''' <summary>
    ''' Byte offsets and lengths of the fields SendOrder writes into the ORDER_REQ buffer. Each
    ''' offset plus its length gives the next offset, e.g. ContractId 70 + 4 = OrdQty 74 and
    ''' ClientCd 86 + 25 = OrdRetention 111, so the fields run back to back from byte 70 to byte
    ''' 124.
    ''' </summary>
    Private Enum eOrderReq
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
    ''' Offsets and lengths of fields in an ORDER_REP message, laid out back to back like eOrderReq
    ''' (230 + 4 = 234, 234 + 25 = 259, 259 + 8 = 267). SendOrder reads the reply code and text at
    ''' the fixed offsets 59 and 63.
    ''' </summary>
    Public Enum eOrderReply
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
    ''' Sets defaults, fills the client list from the member code and lays out the grid.
    ''' ConfMainGrid leaves the grid with no rows until Generate is pressed.
    ''' </summary>
    Private Sub frmOrdGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ipOrdQty.Value = 10
        ' Index 2 in both combo boxes makes btnGen_Click draw order type and side at random for
        ' each row; indexes 0 and 1 fix them.
        cmbOrdType.SelectedIndex = 2
        cmbBuySell.SelectedIndex = 2
        ipOrdInt.Value = 10
        ipNoOrd.Value = 100

        ' client list
        If Init.MemberCd <> "" Then
            Dim ClientIdx As Integer = 0
            Dim ClientstrBase As String
            Dim ClientstrFull As String
            Dim ClientStr As String = ""

            ClientIdx = 1
            Do
                ' The base is the first two and last two characters of the member code, so
                ' MemberCd needs at least two characters. For member code ABCDEF the ten codes run
                ' from ABEFCL01 to ABEFCL10, joined with commas.
                ClientstrBase = Init.MemberCd.Substring(0, 2) + Init.MemberCd.Substring(Init.MemberCd.Length - 2, 2)
                ClientstrFull = ClientstrBase + "CL" + Format(ClientIdx, "00")
                If ClientStr <> "" Then ClientStr = ClientStr + ","
                ClientStr = ClientStr + ClientstrFull
                ClientIdx += 1
            Loop While ClientIdx <= 10

            txtClientList.Text = ClientStr
        End If

        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Resizes the grid to the requested order count and rewrites every row. Push time and reply
    ''' cells are cleared so results of an earlier push do not stay beside new orders.
    ''' </summary>
    Private Sub btnGen_Click(sender As Object, e As EventArgs) Handles btnGen.Click
        ' One generator for every draw: Random objects made in the same tick share their seed,
        ' so separate ones would draw the same numbers.
        Dim rGen As New Random
        Dim rBuySell As Random = rGen
        Dim rOrdType As Random = rGen
        Dim rClient As Random = rGen
        Dim r_Price As Random = rGen
        Dim r_Qty As Random = rGen
        Dim r_Ctrct As Random = rGen

        If txtClientList.Text = "" Then
            MsgBox("Please enter client code.")
            txtClientList.Focus()
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' Split keeps empty entries, so a trailing comma adds an empty client code that rows can
        ' draw.
        ClientArr = txtClientList.Text.Split(","c)

        MainGrid.Sheets(0).Rows.Count = ipNoOrd.Value

        For i As Integer = 0 To (ipNoOrd.Value - 1)
            With MainGrid.Sheets(0)
                Dim idxSeries, buySell, ordType, r_ClientInd As Integer

                .Cells(i, cMainGrid.PushTime).Text = ""
                .Cells(i, cMainGrid.ReplyCode).Text = ""
                .Cells(i, cMainGrid.ReplyText).Text = ""

                ' Combo index 2 draws the side for each row through GetBuySell, where 0 means B.
                ' Index 0 fixes B and any other index fixes S.
                If cmbBuySell.SelectedIndex = 2 Then
                    buySell = GetBuySell(rBuySell)
                    .Cells(i, cMainGrid.BuySell).Text = IIf(buySell = 0, "B", "S")
                Else
                    .Cells(i, cMainGrid.BuySell).Text = IIf(cmbBuySell.SelectedIndex = 0, "B", "S")
                End If

                ' Symbol and SeriesId come from the same series. SendOrder later maps the ID in
                ' the hidden column back to this series index.
                idxSeries = GetContractInd(rGen)
                .Cells(i, cMainGrid.ContractSymbol).Text = Init.SeriesArr(idxSeries).SeriesCode
                .Cells(i, cMainGrid.ContractId).Text = Init.SeriesArr(idxSeries).SeriesId
                .Cells(i, cMainGrid.Quantity).Text = GetQty(r_Qty)
                ' The price depends on the series just drawn, so GetContractInd must run before
                ' GetPrice.
                .Cells(i, cMainGrid.Price).Text = GetPrice(idxSeries, r_Price)
                .Cells(i, cMainGrid.Protection).Text = "0"

                If cmbOrdType.SelectedIndex = 2 Then
                    ordType = GetOrdType(rOrdType)
                    .Cells(i, cMainGrid.OrderType).Text = IIf(ordType = 0, "Limit", "Market")
                Else
                    ' A fixed choice uses the combo index directly: 0 is Limit and any other index
                    ' is Market, the same mapping as the random draw.
                    ordType = cmbOrdType.SelectedIndex
                    .Cells(i, cMainGrid.OrderType).Text = IIf(ordType = 0, "Limit", "Market")
                End If

                ' Limit orders get GFD and Market orders get IOC. SendOrder copies exactly three
                ' bytes of this text, and both codes fill them.
                .Cells(i, cMainGrid.Retention).Text = IIf(ordType = 0, "GFD", "IOC")
                .Cells(i, cMainGrid.RetentionDays).Text = "1"

                ' With client type N, SendOrder sends the row's client code padded to 25
                ' characters rather than own.
                .Cells(i, cMainGrid.ClientType).Text = "N"

                r_ClientInd = GetClientCode(rClient, ClientArr.Length)
                .Cells(i, cMainGrid.Client).Text = ClientArr(r_ClientInd)
            End With
        Next

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns 0 or 1. Next(1, 3) excludes 3 and so yields 1 or 2, and subtracting 1 gives the
    ''' index. Callers treat 0 as buy.
    ''' </summary>
    Public Function GetBuySell(r As Random) As Integer
        Dim ret As Integer = 0
        Dim r_temp As Integer = r.Next(1, 3)

        If r_temp = 3 Then r_temp = 2
        r_temp = r_temp - 1

        ret = r_temp
        Return ret
    End Function

    ''' <summary>
    ''' Next excludes its upper bound, so the index runs from 1 to Length - 2; with five series,
    ''' only 1 to 3 are drawn. With two entries it always returns 1, and with fewer entries Next
    ''' throws because the upper bound falls below the lower.
    ''' </summary>
    Public Function GetContractInd(r As Random) As Integer
        Dim ret As Integer = 0
        Dim r_temp As Integer = r.Next(1, Init.SeriesArr.Length - 1)

        ret = r_temp
        Return ret
    End Function

    ''' <summary>
    ''' Next excludes the upper bound, so quantities run from 1 to ipOrdQty.Value - 1; the default
    ''' 10 gives 1 to 9. A value of 1 always returns 1, and a value of 0 or less throws.
    ''' </summary>
    Public Function GetQty(r As Random) As Integer
        Dim ret As Integer = 0
        Dim r_temp As Integer = r.Next(1, ipOrdQty.Value)

        ret = r_temp
        Return ret
    End Function

    ''' <summary>
    ''' Draws an integer price between the series' close price less DPRPerc_Low percent and plus
    ''' DPRPerc_High percent, then divides it by PriceDenom.
    ''' </summary>
    Public Function GetPrice(idxSeriesArr As Integer, r As Random) As Decimal
        Dim ret As Decimal = 0

        Dim i As Integer
        Dim currPrice As Decimal
        Dim upperPC As Decimal = Init.SeriesArr(idxSeriesArr).DPRPerc_High
        Dim lowerPC As Decimal = Init.SeriesArr(idxSeriesArr).DPRPerc_Low

        ' Uses the close price of the first market-watch entry with this series ID. When none
        ' matches, currPrice stays 0, both bounds become 0 and Next(0, 0) returns 0.
        For i = 0 To Init.MWArr.Length - 1
            If Init.MWArr(i).SeriesId = Init.SeriesArr(idxSeriesArr).SeriesId Then
                currPrice = Init.MWArr(i).ClosePrice
                Exit For
            End If
        Next

        ' Works in hundredths: the close times 100, plus or minus the floored percentage of it,
        ' divided by 100 and rounded to an integer. For close 100 and both percentages 10, 10000 +
        ' 1000 gives 110 and 10000 - 1000 gives 90.
        Dim upperPrice As Integer = Convert.ToInt32((((currPrice * 100) + Convert.ToInt32(Math.Floor((((currPrice * 100) * Init.SeriesArr(idxSeriesArr).DPRPerc_High) / 100)))) / 100))
        Dim lowerPrice As Integer = Convert.ToInt32((((currPrice * 100) - Convert.ToInt32(Math.Floor((((currPrice * 100) * Init.SeriesArr(idxSeriesArr).DPRPerc_Low) / 100)))) / 100))

        ' Next excludes upperPrice, so the example draws 90 to 109 and never reaches the upper
        ' limit itself.
        Dim r_temp As Integer = r.Next(lowerPrice, upperPrice)

        ' Convert to decimal 2 place
        ret = Math.Round(r_temp / Init.SeriesArr(idxSeriesArr).PriceDenom, 2)

        ' SendOrder multiplies the grid value back by PriceDenom, so a draw of 9550 with
        ' PriceDenom 100 shows as 95.5 and is sent as 9550.
        Return ret
    End Function

    ''' <summary>
    ''' Same draw as GetBuySell: returns 0 or 1, where 0 means Limit.
    ''' </summary>
    Public Function GetOrdType(r As Random) As Integer
        Dim ret As Integer = 0
        Dim r_temp As Integer = r.Next(1, 3)

        If r_temp = 3 Then r_temp = 2
        r_temp = r_temp - 1

        ret = r_temp
        Return ret
    End Function

    ''' <summary>
    ''' Next(1, ArrLen + 1) gives 1 to ArrLen, and subtracting 1 maps it onto 0 to ArrLen - 1, so
    ''' every client can be picked. For three clients the result is 0, 1 or 2.
    ''' </summary>
    Public Function GetClientCode(r As Random, ArrLen As Integer) As Integer
        Dim ret As Integer = 0
        Dim r_temp As Integer = r.Next(1, ArrLen + 1)

        r_temp = r_temp - 1

        ret = r_temp
        Return ret
    End Function

    ''' <summary>
    ''' Sets titles, widths, alignments and cell types for each cMainGrid column and hides
    ''' ContractId. It leaves the sheet with TotCols columns and no rows, and always returns True.
    ''' </summary>
    Public Function ConfMainGrid() As Boolean
        Dim ncell_price As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType()
        Dim ncell_PC As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType()
        Dim ncell_Money As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType()
        Dim dcell_timeStamp As FarPoint.Win.Spread.CellType.DateTimeCellType = New FarPoint.Win.Spread.CellType.DateTimeCellType()
        Dim dcell_orderDt As FarPoint.Win.Spread.CellType.DateTimeCellType = New FarPoint.Win.Spread.CellType.DateTimeCellType()
        Dim ncell_qty As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType()
        Dim cmcell_RetentionType As FarPoint.Win.Spread.CellType.ComboBoxCellType = New FarPoint.Win.Spread.CellType.ComboBoxCellType()
        Dim ncell_RetDays As FarPoint.Win.Spread.CellType.NumberCellType = New FarPoint.Win.Spread.CellType.NumberCellType()

        cmcell_RetentionType.Items = New String() {"GFD", "GTD", "GTC"}

        Dim keyMap As FarPoint.Win.Spread.InputMap = New FarPoint.Win.Spread.InputMap()

        ' Mapping Tab and Escape to SpreadActions.None means the grid performs no action for these
        ' keys while it or a child has focus.
        keyMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)

        '  Assign Tab key to spread actions
        keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        keyMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)

        '  Assign Escape key to spread actions
        keyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        dcell_orderDt.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        dcell_orderDt.UserDefinedFormat = "dd MMM"

        dcell_timeStamp.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.TimeOfDay

        ncell_price.DecimalPlaces = 2
        ncell_price.MaximumValue = 999999999999.99
        ncell_PC.DecimalPlaces = 4
        ncell_PC.MaximumValue = 9999999999.9999
        ncell_Money.DecimalPlaces = 4
        ncell_Money.MaximumValue = 9999999999.9999

        ncell_qty.DecimalPlaces = 0
        ncell_qty.MaximumValue = 999999

        ncell_RetDays.DecimalPlaces = 0
        ncell_RetDays.MaximumValue = 366

        cmcell_RetentionType.MaxLength = 5

        ' Add Columns
        With MainGrid.Sheets(0)
            ' Time
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.PushTime).Text = "Push Time"
            .ColumnHeader.Cells(0, cMainGrid.PushTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.PushTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PushTime).Width = 100
            .Columns(cMainGrid.PushTime).VerticalAlignment = CellVerticalAlignment.Center

            ' Reply Code
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).Text = "Reply Code"
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyCode).Width = 200
            .Columns(cMainGrid.ReplyCode).VerticalAlignment = CellVerticalAlignment.Center

            ' Reply Text
            .ColumnHeader.Cells(0, cMainGrid.ReplyText).Text = "Reply Text"
            .ColumnHeader.Cells(0, cMainGrid.ReplyText).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReplyText).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyText).Width = 200
            .Columns(cMainGrid.ReplyText).VerticalAlignment = CellVerticalAlignment.Center

            ' BuySell
            .ColumnHeader.Cells(0, cMainGrid.BuySell).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySell).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySell).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySell).Width = 70
            .Columns(cMainGrid.BuySell).VerticalAlignment = CellVerticalAlignment.Center

            ' Contract Symbol
            .ColumnHeader.Cells(0, cMainGrid.ContractSymbol).Text = "Contract"
            .ColumnHeader.Cells(0, cMainGrid.ContractSymbol).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ContractSymbol).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ContractSymbol).Width = 200
            .Columns(cMainGrid.ContractSymbol).VerticalAlignment = CellVerticalAlignment.Center

            ' Quantity
            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 70
            .Columns(cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = ncell_qty

            ' Price
            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            ' Price cells use the four-decimal number type, while GetPrice rounds to two places.
            .Columns(cMainGrid.Price).CellType = ncell_PC

            ' Protection
            .ColumnHeader.Cells(0, cMainGrid.Protection).Text = "Protection"
            .ColumnHeader.Cells(0, cMainGrid.Protection).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Protection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Protection).Width = 110
            .Columns(cMainGrid.Protection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Protection).CellType = ncell_Money

            ' Retention type 
            .ColumnHeader.Cells(0, cMainGrid.Retention).Text = "Retention"
            .ColumnHeader.Cells(0, cMainGrid.Retention).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Retention).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Retention).Width = 80
            .Columns(cMainGrid.Retention).VerticalAlignment = CellVerticalAlignment.Center

            ' Retention days
            .ColumnHeader.Cells(0, cMainGrid.RetentionDays).Text = "Days"
            .ColumnHeader.Cells(0, cMainGrid.RetentionDays).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.RetentionDays).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RetentionDays).Width = 70
            .Columns(cMainGrid.RetentionDays).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RetentionDays).CellType = ncell_RetDays

            ' Order Type
            .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderType).Width = 120
            .Columns(cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center

            ' Client Type
            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 80
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

            ' Client Code
            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 200
            .Columns(cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center

            ' hidden - this for updating store data
            .ColumnHeader.Cells(0, cMainGrid.ContractId).Text = ""
            .ColumnHeader.Cells(0, cMainGrid.ContractId).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.ContractId).VerticalAlignment = CellVerticalAlignment.Center
            ' Zero width and hidden, yet SendOrder still reads the series ID from this column.
            .Columns(cMainGrid.ContractId).Width = 0
            .Columns(cMainGrid.ContractId).Visible = False
            .Columns(cMainGrid.ContractId).VerticalAlignment = CellVerticalAlignment.Center
        End With

        Utility.SetGridRow(MainGrid, 0)

        'Formating
        MainGrid.Sheets(0).Columns.Count = cMainGrid.TotCols
        MainGrid.Sheets(0).Rows.Count = 0
        MainGrid.Sheets(0).RowHeaderVisible = True

        Return True
    End Function

    Private Sub btnPushOrder_Click(sender As Object, e As EventArgs) Handles btnPushOrder.Click
        Me.Cursor = Cursors.WaitCursor
        ' A push still running stops here, so that only this push's timer advances OrdIdx.
        If Order_Push_Timer IsNot Nothing Then Order_Push_Timer.Dispose()
        OrdIdx = 0
        ' The push stops after this many sends, counted from row 0. The count is read from the
        ' count box when Push Orders is pressed.
        NoOrders = ipNoOrd.Value

        ' The interval is in milliseconds. Elapsed is raised on this window's thread, as the
        ' orders are read from its grid and their replies written back to it.
        Order_Push_Timer = New System.Timers.Timer(ipOrdInt.Value)
        Order_Push_Timer.SynchronizingObject = Me
        ' Start runs only after the handler is attached, so the first tick comes one interval
        ' after the click with the handler in place.
        Order_Push_Timer.Stop()
        AddHandler Order_Push_Timer.Elapsed, AddressOf Order_Push_Timer_Tick
        Order_Push_Timer.Start()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shared, so every instance of this form reads and writes the same order count.
    ''' </summary>
    Public Shared NoOrders As Integer
    Private Sub Order_Push_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The timer is stopped before sending and restarted only after SendOrder returns. The
        ' interval is therefore the gap between one finished send and the next, not a fixed rate.
        ' After the last order the timer stays stopped. A tick of a push since restarted, or one
        ' that comes while an order still awaits its reply, sends nothing.
        If sender IsNot Order_Push_Timer OrElse Me.Tag IsNot Nothing Then Exit Sub
        Order_Push_Timer.Stop()

        ' Push order
        SendOrder(OrdIdx)

        ' Pressed during the send, Push Orders has started again from the first order.
        If sender Is Order_Push_Timer Then OrdIdx += 1
        ' Checked after the increment: with 100 orders, the 100th send makes OrdIdx 100 and ends
        ' the push without restarting the timer.
        If OrdIdx = NoOrders Then
            MsgBox("Order Pushing Completed.")
            Exit Sub
        End If

        Order_Push_Timer.Start()
    End Sub

    ''' <summary>
    ''' Packs row idx into an ORDER_REQ buffer, dispatches it and pumps messages until a reply
    ''' arrives in Me.Tag. It then writes push time, reply code and reply text into the row. A short
    ''' dispatch writes code 1 and an error text instead, and True is returned in both cases.
    ''' </summary>
    Public Function SendOrder(idx As Integer) As Boolean
        Dim tx_msgBuf() As Byte = Utility.GetSendArr_New(eMsgType.ORDER_REQ)

        ' The row's hidden ContractId text is converted to an integer series ID and looked up, so
        ' the series data below comes from SeriesArr and not from the visible symbol.
        IdxSeriesArr = Utility.FindSeriesArrIndex(Convert.ToInt32(MainGrid.Sheets(0).Cells(idx, cMainGrid.ContractId).Text))

        ' Each field is converted to bytes by Utility and copied to its eOrderReq offset, taking
        ' exactly the field length from the start of the converted array.
        Dim tmpByteArr() As Byte = Utility.GetInt2ByteArr(Init.SeriesArr(IdxSeriesArr).SeriesId)
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.ContractId, eOrderReq.ContractId_Len)

        tmpByteArr = Utility.GetInt2ByteArr(Convert.ToInt32(MainGrid.Sheets(0).Cells(idx, cMainGrid.Quantity).Text))
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.OrdQty, eOrderReq.OrdQty_Len)

        ' Price
        Dim tmpPrice As Integer = Convert.ToInt32(MainGrid.Sheets(0).Cells(idx, cMainGrid.Price).Value * Init.SeriesArr(IdxSeriesArr).PriceDenom)
        ' The grid price times PriceDenom gives the integer that is sent. Negative values go
        ' through BitConverter and swapl, and others through GetInt2ByteArr.
        If tmpPrice < 0 Then
            tmpByteArr = BitConverter.GetBytes(tmpPrice)
            Utility.swapl(tmpByteArr)
        Else
            tmpByteArr = Utility.GetInt2ByteArr(tmpPrice)
        End If
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.OrdPrice, eOrderReq.OrdPrice_Len)

        ' Protection
        tmpByteArr = Utility.GetShort2ByteArrBE(0)
        ' Protection is always sent as 0 and validity days as 1, whatever the grid's Protection
        ' and Days cells hold.
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.ProtPrice, eOrderReq.ProtPrice_Len)

        ' Validity Days
        tmpByteArr = Utility.GetShort2ByteArrBE(1)
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.OrdDays, eOrderReq.OrdDays_Len)

        ' The client code field is 25 bytes. Type O sends own plus 22 spaces, and any other type
        ' sends the trimmed client code padded with spaces to 25. A code longer than 25 characters
        ' makes the Space count negative, which raises an ArgumentException.
        If Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.ClientType).Text) = "O" Then
            tmpByteArr = System.Text.Encoding.UTF8.GetBytes("own" + Space(22).Replace(" ", " "))
        ElseIf Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.ClientType).Text) = "N" Then
            tmpByteArr = System.Text.Encoding.UTF8.GetBytes((Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.Client).Text) + Space(25 - (Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.Client).Text).Length)).Replace(" ", " ")))
        Else
            tmpByteArr = System.Text.Encoding.UTF8.GetBytes((Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.Client).Text) + Space(25 - (Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.Client).Text).Length)).Replace(" ", " ")))
        End If

        ' Only the first 25 bytes are copied, so a padded code containing multibyte UTF-8
        ' characters is cut at 25 bytes.
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.ClientCd, eOrderReq.ClientCd_Len)

        ' Validity / Retention
        tmpByteArr = System.Text.Encoding.UTF8.GetBytes(MainGrid.Sheets(0).Cells(idx, cMainGrid.Retention).Text)
        ' GFD and IOC each give three bytes. Shorter text would make Array.Copy throw, because it
        ' copies three bytes.
        Array.Copy(tmpByteArr, 0, tx_msgBuf, eOrderReq.OrdRetention, eOrderReq.OrdRetention_Len)

        ' Client type
        tx_msgBuf(eOrderReq.ClientType) = Asc(Trim(MainGrid.Sheets(0).Cells(idx, cMainGrid.ClientType).Text))

        'Order Type
        Dim tmp_type As String
        ' Limit is sent as L, and every other text, including Market, as P.
        If MainGrid.Sheets(0).Cells(idx, cMainGrid.OrderType).Text.Trim().Equals("Limit") Then
            tx_msgBuf(eOrderReq.OrdType) = Asc("L")
            tmp_type = "Limit"
        Else
            tx_msgBuf(eOrderReq.OrdType) = Asc("P")
            tmp_type = "Market"
        End If

        ' Buy Sell
        tx_msgBuf(eOrderReq.BSFlag) = Asc(Mid(MainGrid.Sheets(0).Cells(idx, cMainGrid.BuySell).Text, 1, 1))

        ' The request is appended to the Start form's PostUMSFetchArr before dispatch, and any
        ' reply is appended after it, each with its full length.
        My.Forms.Start.PostUMSFetchArr.CQ_Append(tx_msgBuf, tx_msgBuf.GetLength(0))

        ' A non-array placeholder in Tag marks an order that awaits its reply.
        ' Order_Push_Timer_Tick sends nothing while Tag is set, and the wait loop below ends only
        ' once Tag holds an array.
        Me.Tag = New Button

        ' The form itself is passed to DispatchMsg together with the reply type ORDER_REP. A
        ' return equal to the buffer length counts as a full send.
        Dim msgLen As Integer = Init.NIML_MsgBridge.DispatchMsg(tx_msgBuf, eMsgType.ORDER_REQ, eMsgType.ORDER_REP, Me, True, False)

        ' Push time is stamped after DispatchMsg returns and before the reply is awaited.
        MainGrid.Sheets(0).Cells(idx, cMainGrid.PushTime).Text = Utility.GetTick()

        If msgLen = tx_msgBuf.Length Then
            ' DoEvents keeps the window responsive during the wait, which also lets timer ticks
            ' and button clicks run inside this loop. The guards in Order_Push_Timer_Tick handle
            ' these cases.
            Do Until Me.Tag.GetType().IsArray
                Application.DoEvents()
            Loop

            Dim rx_MsgBuf() As Byte = Me.Tag

            ' Tag is cleared before the reply is used, so the next tick can send.
            Me.Tag = Nothing

            If Not rx_MsgBuf Is Nothing Then
                My.Forms.Start.PostUMSFetchArr.CQ_Append(rx_MsgBuf, rx_MsgBuf.GetLength(0))
                ' The reply code is read as a number from four bytes at offset 59. The reply text
                ' is 150 bytes from offset 63, decoded whole, padding included.
                MainGrid.Sheets(0).Cells(idx, cMainGrid.ReplyCode).Text = Utility.GetNumber(rx_MsgBuf, 59, 4)
                MainGrid.Sheets(0).Cells(idx, cMainGrid.ReplyText).Text = System.Text.Encoding.UTF8.GetString(rx_MsgBuf, 63, 150)
            End If
        Else
            ' After a short send no reply is awaited. Tag is cleared and the row shows reply code
            ' 1 with an error text.
            Me.Tag = Nothing
            MainGrid.Sheets(0).Cells(idx, cMainGrid.ReplyCode).Text = 1
            MainGrid.Sheets(0).Cells(idx, cMainGrid.ReplyText).Text = "Transmission Error, Try Again !"
        End If

        Return True

    End Function

End Class
