' Turns a binary trade reply into per-position rows of tmpTable and sets up the headers and key
' handling of the two Spread grids on the form. ProssTMTrades_old makes two passes. The first
' walks fixed-size trade records across reply packets and sums buy and sell quantity and value
' into one row per trader, client, client type and series. The second pass derives averages, net
' figures, position value and gain or loss from those sums. Both passes take each series'
' multiplier and last price from the shared MWArr entry that GetMWArrIdx finds.
Imports FarPoint.Win.Spread

Partial Public Class frmMTM
    Inherits System.Windows.Forms.Form

#Region "Delegates"
#End Region 'Delegates

#Region "Methods"

    ''' <summary>
    ''' Returns True in every case, with no failure path of its own. Each trade record is 76 bytes,
    ''' and the first starts at byte 72 of ReplyArr. A record's value is qty * (price / 100) *
    ''' multiplier, because prices arrive scaled by 100. For example, qty 10, price field 12550 and
    ''' multiplier 100 give 10 * 125.50 * 100 = 125500. Rows from an earlier call are discarded, so
    ''' results reflect only this reply.
    ''' </summary>
    Public Function ProssTMTrades_old(ByVal ReplyArr() As Byte) As Boolean
        Dim idx As Integer
        Dim i As Integer
        Dim TStartPtr As Integer
        Dim StartPtr As Integer
        Dim TraderCode As String
        Dim ClientCode As String
        Dim ClientType As String
        Dim GroupId As String
        Dim SeriesCode As String
        Dim SeriesId As Integer
        Dim TradeBuySell As String
        Dim MWArrIdx As Integer
        Dim Column As DataColumn = New DataColumn
        Dim dataRow As DataRow
        Dim IsFound As Boolean
        ' These are byte offsets inside one 76-byte record, added to StartPtr. They are not
        ' absolute positions in ReplyArr.
        Const TRADER_CODE As Integer = 36
        Const CLIENT_CODE As Integer = 59
        Const CLIENT_TYPE As Integer = 72

        ' Clearing first stops the matching loop below from adding this reply's trades onto totals
        ' left from a previous reply.
        tmpTable.Rows.Clear()

        ' The number of trade records in the reply is taken from offset 68, and it bounds the
        ' record loop.
        TStartPtr = GetDLRows(ReplyArr, 68)
        StartPtr = 72
        For i = 1 To TStartPtr
            ' Trader code is 7 bytes, client code 12 bytes and client type 1 byte, all read as
            ' UTF-8 at fixed record offsets.
            TraderCode = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPtr + TRADER_CODE, 7))
            ClientCode = Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPtr + CLIENT_CODE, 12))
            ClientType = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPtr + CLIENT_TYPE, 1))
            ' The series id sits at record offset 4 as a 4-byte number. It drives the series code,
            ' the MWArr lookup and the product name.
            SeriesCode = GetSeriesCode(Utility.GetNumber(ReplyArr, StartPtr + 4, 4))
            SeriesId = GetNumber(ReplyArr, StartPtr + 4, 4)
            ' The group number comes from record offset 0 and is padded to two digits, so 3
            ' becomes "Group03".
            GroupId = "Group" & Format(GetNumber(ReplyArr, StartPtr + 0, 4), "00")
            IsFound = False
            'Update the MTM Table for existing TraderCode, ClientType and SeriesCode.
            'As for a particular day, Firm Account can trade only one
            'Product. Hence, we have to Check TraderCode, ClientType and SeriesCode.

            With tmpTable
                ' A new row is added only when no row matched, so each key has at most one row and
                ' at most one row is updated per trade.
                For idx = 0 To .Rows.Count - 1
                    ' The key is trader, client, client type and series. GroupId is not part of
                    ' it, so a trade matching on these four fields adds into the existing row
                    ' whatever its group.
                    If _
                    .Rows(idx)("TraderCode") = TraderCode And .Rows(idx)("ClientCode") = ClientCode And _
                    .Rows(idx)("ClientType") = ClientType And .Rows(idx)("Series") = SeriesCode Then
                        IsFound = True
                        MWArrIdx = GetMWArrIdx(GetNumber(ReplyArr, StartPtr + 4, 4))
                        ' The side is one byte at record offset 71. Only "B" counts as a buy, and
                        ' any other value is summed on the sell side.
                        TradeBuySell = System.Text.Encoding.UTF8.GetString(ReplyArr, StartPtr + 71, 1)
                        TradeBuySell = Utility.GetTrimmedStr(TradeBuySell)
                        If TradeBuySell = "B" Then
                            ' Quantity is read from record offset 12 and price from offset 16.
                            ' Both are 4-byte numbers.
                            .Rows(idx)("BuyQty") += GetNumber(ReplyArr, StartPtr + 12, 4)
                            .Rows(idx)("BuyValue") += (GetNumber(ReplyArr, StartPtr + 12, 4) * GetNumber(ReplyArr, StartPtr + 16, 4)) / 100 * _
                                                        MWArr(MWArrIdx).Multiplier
                        Else
                            .Rows(idx)("SellQty") += GetNumber(ReplyArr, StartPtr + 12, 4)
                            .Rows(idx)("SellValue") += (GetNumber(ReplyArr, StartPtr + 12, 4) * GetNumber(ReplyArr, StartPtr + 16, 4)) / 100 * _
                                                        MWArr(MWArrIdx).Multiplier
                        End If
                    End If
                Next idx
            End With

            ' New Entry for Trade
            If Not IsFound Then
                ' A trade whose key is not yet in the table starts a new row. The derived columns
                ' are set to zero here and filled in by the second pass.
                MWArrIdx = GetMWArrIdx(GetNumber(ReplyArr, StartPtr + 4, 4))
                dataRow = tmpTable.NewRow()
                dataRow("TraderCode") = TraderCode
                dataRow("MTMGL") = 0
                dataRow("ClientCode") = ClientCode
                dataRow("ClientType") = ClientType
                dataRow("GroupId") = GroupId
                ' The product name is reached through the series id: series id gives product id,
                ' and product id gives the name.
                dataRow("Product") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, StartPtr + 4, 4)))
                dataRow("Series") = SeriesCode
                dataRow("SeriesId") = SeriesId
                dataRow("NetQty") = 0
                dataRow("AvgBuyPrice") = 0
                dataRow("AvgSellPrice") = 0
                dataRow("NetValue") = 0
                dataRow("NetPrice") = 0
                ' The market price is the series' last traded price from MWArr, divided by 100 to
                ' match the trade prices.
                dataRow("MktPrice") = MWArr(MWArrIdx).LastTradePrice / 100
                dataRow("MTMVPOS") = 0
                TradeBuySell = System.Text.Encoding.UTF8.GetString(ReplyArr, StartPtr + 71, 1)
                TradeBuySell = Utility.GetTrimmedStr(TradeBuySell)
                If TradeBuySell = "B" Then
                    dataRow("BuyQty") = GetNumber(ReplyArr, StartPtr + 12, 4)
                    dataRow("BuyValue") = (GetNumber(ReplyArr, StartPtr + 12, 4) * GetNumber(ReplyArr, StartPtr + 16, 4)) / 100 * _
                                        MWArr(MWArrIdx).Multiplier
                    dataRow("SellQty") = 0
                    dataRow("SellValue") = 0
                Else
                    dataRow("BuyQty") = 0
                    dataRow("BuyValue") = 0
                    dataRow("SellQty") = GetNumber(ReplyArr, StartPtr + 12, 4)
                    dataRow("SellValue") = (GetNumber(ReplyArr, StartPtr + 12, 4) * GetNumber(ReplyArr, StartPtr + 16, 4)) / 100 * _
                                        MWArr(MWArrIdx).Multiplier
                End If

                tmpTable.Rows.Add(dataRow)
            End If

            ' Moves to the next 76-byte record in the same packet.
            StartPtr += 76
            ' Each packet holds five records after a 72-byte header. After the fifth, tenth and so
            ' on, the pointer jumps to the next packet's first record: i = 5 gives RepPacketSize +
            ' 72. i / 5 is exact here because i is a multiple of 5.
            If (i Mod 5) = 0 Then
                StartPtr = i / 5 * RepPacketSize + 72
            End If

        Next i

        ' Calculate the AvgBuyPrice, AvgSellPrice, NetQty, NetValue, MTMPOS, MTMGL
        ' & Procedure division with PQ to get mutiplier.
        With tmpTable
            ' The second pass runs after all records are summed, so averages and net figures use
            ' complete totals for each row.
            For idx = 0 To .Rows.Count - 1
                ' The series id is recovered from the stored series code to find the MWArr entry
                ' for the multiplier.
                SeriesId = Utility.GetSeriesIdFromSeriesCode(.Rows(idx)("Series"))
                MWArrIdx = GetMWArrIdx(SeriesId)
                If .Rows(idx)("BuyQty") <> 0 Then
                    ' Dividing by the multiplier undoes the scaling added when the value was
                    ' summed. For example, 125500 / (10 * 100) = 125.50. The check on zero
                    ' quantity avoids a division by zero and leaves the average at 0.
                    .Rows(idx)("AvgBuyPrice") = .Rows(idx)("BuyValue") / (.Rows(idx)("BuyQty") * MWArr(MWArrIdx).Multiplier)
                End If

                If .Rows(idx)("SellQty") <> 0 Then
                    .Rows(idx)("AvgSellPrice") = .Rows(idx)("SellValue") / (.Rows(idx)("SellQty") * MWArr(MWArrIdx).Multiplier)
                End If

                ' NetQty is buys minus sells, while NetValue is sells minus buys. A long position
                ' therefore shows a negative NetValue, the cash paid out.
                .Rows(idx)("NetQty") = (.Rows(idx)("BuyQty") - .Rows(idx)("SellQty"))
                .Rows(idx)("NetValue") = (.Rows(idx)("SellValue") - .Rows(idx)("BuyValue"))

                If .Rows(idx)("NetQty") <> 0 Then
                    ' NetPrice is the absolute value, so a long or short position gives a positive
                    ' price. It is left at 0 when the position is flat.
                    .Rows(idx)("NetPrice") = Math.Abs(.Rows(idx)("NetValue") / (.Rows(idx)("NetQty") * MWArr(MWArrIdx).Multiplier))
                End If

                ' The open quantity is valued at the market price times the multiplier. A short
                ' position gives a negative MTMVPOS.
                .Rows(idx)("MTMVPOS") = (.Rows(idx)("NetQty") * .Rows(idx)("MktPrice")) * MWArr(MWArrIdx).Multiplier
                ' Gain or loss is cash flow plus the value of the open position. For example,
                ' buying 10 at 125.50 with multiplier 100 gives NetValue -125500. At a market
                ' price of 127, MTMVPOS is 127000, so MTMGL is 1500.
                .Rows(idx)("MTMGL") = .Rows(idx)("NetValue") + .Rows(idx)("MTMVPOS")
            Next
        End With

        Return True
    End Function

    ''' <summary>
    ''' Sets up MainGrid's first sheet with 19 fixed columns, each with a header, width and
    ''' alignment, and hides the last three. Declared as a Function without a return value, it
    ''' returns Nothing.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim NData As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim InputMapC As New FarPoint.Win.Spread.InputMap

        '------------------ Spread Customizations ---------------------'

        InputMapC = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' Mapping Tab to SpreadActions.None stops the grid from acting on Tab while it or one of
        ' its children has focus.
        InputMapC.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        'Restrict the Escape Key Operation
        InputMapC = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' The same input map is fetched again, and Escape is disabled in the same way.
        InputMapC.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' -- Numeric Cell type for Decimal Formatting & Showin --------
        NData.DecimalPlaces = 2
        NData.MaximumValue = 999999999999.99

        With MainGrid.Sheets(0)
            ' Column indexes 0 to 18 below depend on this count. Setting a column above 18 would
            ' need this count raised first.
            .ColumnCount = 19
            .ColumnHeader.RowCount = 1
            ' Creating Grid Header
            .ColumnHeader.Cells.Get(0, 0).Text = "TraderCD"
            ' Text columns (0 to 3 and 16 to 18) are left-aligned. The numeric columns, 4 to 15,
            ' are right-aligned.
            .ColumnHeader.Cells.Get(0, 0).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 65
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 1).Text = "Client Cd"
            .ColumnHeader.Cells.Get(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 130
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 2).Text = "Product"
            .ColumnHeader.Cells.Get(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 140
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 3).Text = "Contract"
            .ColumnHeader.Cells.Get(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 100
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 4).Text = "Buy Qty."
            .ColumnHeader.Cells.Get(0, 4).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(4).Width = 50
            .Columns(4).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 5).Text = "Buy Value"
            .ColumnHeader.Cells.Get(0, 5).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).Width = 75
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 6).Text = "AvgBPrice"
            .ColumnHeader.Cells.Get(0, 6).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(6).Width = 65
            .Columns(6).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 7).Text = "Sell Qty."
            .ColumnHeader.Cells.Get(0, 7).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(7).Width = 50
            .Columns(7).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 8).Text = "Sell Value"
            .ColumnHeader.Cells.Get(0, 8).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).Width = 75
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 9).Text = "AvgSPrice"
            .ColumnHeader.Cells.Get(0, 9).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).Width = 65
            .Columns(9).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 10).Text = "Net Qty."
            .ColumnHeader.Cells.Get(0, 10).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(10).Width = 50
            .Columns(10).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 11).Text = "Net Value"
            .ColumnHeader.Cells.Get(0, 11).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(11).Width = 75
            .Columns(11).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 12).Text = "Net Price"
            .ColumnHeader.Cells.Get(0, 12).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 12).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(12).Width = 65
            .Columns(12).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 13).Text = "Mkt Price"
            .ColumnHeader.Cells.Get(0, 13).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 13).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(13).Width = 75
            .Columns(13).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 14).Text = "MTMV POS"
            .ColumnHeader.Cells.Get(0, 14).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 14).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(14).Width = 75
            .Columns(14).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 15).Text = "MTM G/L"
            .ColumnHeader.Cells.Get(0, 15).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, 15).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(15).Width = 75
            .Columns(15).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, 16).Text = "ClientType"
            .ColumnHeader.Cells.Get(0, 16).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 16).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(16).Width = 100
            .Columns(16).VerticalAlignment = CellVerticalAlignment.Center
            ' ClientType, GroupId and SeriesId, columns 16 to 18, stay in the sheet so their
            ' values can be stored with each row, but they are hidden from view.
            .Columns(16).Visible = False

            .ColumnHeader.Cells.Get(0, 17).Text = "GroupId"
            .ColumnHeader.Cells.Get(0, 17).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 17).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(17).Width = 100
            .Columns(17).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(17).Visible = False

            .ColumnHeader.Cells.Get(0, 18).Text = "SeriesId"
            .ColumnHeader.Cells.Get(0, 18).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, 18).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(18).Width = 100
            .Columns(18).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(18).Visible = False

        End With

        ' Called only after the columns are configured, with 0 as its second argument.
        SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Key handling and the headers of the expiry grid, in cMainGrid_Expiry order. Only the group
    ''' to MTM G/L columns show, the ones the expiry export keeps.
    ''' </summary>
    Public Function ConfMainGrid_Expiry()
        Dim InputMapC As FarPoint.Win.Spread.InputMap
        ' HeadText and ColWidth are indexed by column position and hold 24 entries each. They must
        ' keep the same order as the cMainGrid_Expiry values and have at least TotCols entries, or
        ' the loop below goes out of range.
        Dim HeadText() As String = {"TraderCD", "GroupId", "Client Cd", "Product", "Contract", "Buy Qty.", "Buy Value", "AvgBPrice", "Sell Qty.", "Sell Value", "AvgSPrice", "Net Qty.", "Net Value", "Net Price", "Mkt Price", "MTMV POS", "MTM G/L", "PBuyQty", "PSellQty", "PCP", "TDBuyQty", "TDSellQty", "ClientType", "SeriesId"}
        Dim ColWidth() As Integer = {65, 80, 130, 140, 100, 50, 75, 65, 50, 75, 65, 50, 75, 65, 75, 75, 75, 50, 50, 65, 50, 50, 100, 100}

        ' Tab and Escape are disabled on this grid, as in ConfMainGrid. One fetched input map
        ' takes both keys.
        InputMapC = MainGrid_Expiry.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        InputMapC.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        InputMapC.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        With MainGrid_Expiry.Sheets(0)
            .ColumnHeader.RowCount = 1
            ' The loop runs up to TotCols, so the column count follows the cMainGrid_Expiry
            ' definition rather than a literal here.
            For iCol As Integer = 0 To cMainGrid_Expiry.TotCols - 1
                .ColumnHeader.Cells(0, iCol).Text = HeadText(iCol)
                ' A column is right-aligned when its index lies between BuyQty and TDSellQty
                ' inclusive. With the header order above, that covers "Buy Qty." through
                ' "TDSellQty"; everything else is left-aligned.
                .ColumnHeader.Cells(0, iCol).HorizontalAlignment = IIf(iCol >= cMainGrid_Expiry.BuyQty And iCol <= cMainGrid_Expiry.TDSellQty, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                .ColumnHeader.Cells(0, iCol).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(iCol).Width = ColWidth(iCol)
                .Columns(iCol).VerticalAlignment = CellVerticalAlignment.Center
                ' Visibility is set on every pass, so columns outside the GroupId to MTMGL range
                ' are hidden even if they were shown before.
                .Columns(iCol).Visible = iCol >= cMainGrid_Expiry.GroupId And iCol <= cMainGrid_Expiry.MTMGL
            Next
        End With

        ' Called once the loop has set up every column, matching the order used for MainGrid.
        SetGridRow(MainGrid_Expiry, 0)
    End Function

#End Region 'Methods

End Class
