''' <summary>
''' Shows a grid of a TM's trades requested through Init.MITAREN_MsgBridge. On first show and on
''' each Refresh it sends a request packet with id 3071, then loops with DoEvents until UMSRouteObj
''' reports a type-1605 message carrying reply id 3571, or until Cancel or closing sets ExitFlag.
''' FillGridData cuts the reply into fixed-width 121-byte records, three per reply packet. It
''' completes each record from the contract's SeriesArr entry and adds it as a row of tmpTable, the
''' DataTable bound to MainGrid. tmpTable's column order must match cMainGrid, because ConfMainGrid
''' styles columns by those indices and type-ahead search maps the grid's active column index back
''' to a table column name. Prefix search, auto-filter, grouping, export of a renamed copy of
''' tmpTable, and printing of the selected range all work on that one grid.
''' </summary>
Public Class frmQR_TMTrades
    ''' <summary>
    ''' Grid column indices. They match the order in which frmQR_TMTrades_Load adds columns to
    ''' tmpTable and the header cells set in ConfMainGrid. Client (10) sits over the ClientCode
    ''' table column. TotCols is the count, 18, not a column.
    ''' </summary>
    Public Enum cMainGrid
        BuySale = 0
        ProductCode = 1
        AssetCode = 2
        Maturity = 3
        CallPut = 4
        StrikePrice = 5
        Quantity = 6
        Price = 7
        TraderCd = 8
        ClientType = 9
        Client = 10
        TradeId = 11
        TradeTime = 12
        OrderId = 13
        OrderType = 14
        OrderTime = 15
        OrderDate = 16
        Status = 17
        TotCols = 18
    End Enum
    Public Enum eTMTradeReply
        ''' <summary>
        ''' Reply header: the record count is a 2-byte field at absolute offset 230, which
        ''' FillGridData hands to GetDLRows_New. The record fields start right after it, at 232.
        ''' </summary>
        TMTrdDetCount = 230
        TMTrdDetCount_Len = 2
        TotalLen = TMTrdDetCount_Len
    End Enum
    Public Enum eTMTradeReplyDet
        ''' <summary>
        ''' Byte offsets of each field in the first record of a reply packet; FillGridData adds
        ''' PacketStart to reach later records. Each offset equals the previous one plus that
        ''' field's length: ContractId at 232 plus 4 gives TradeId at 236, and the last field,
        ''' Status at 352, ends at 353.
        ''' </summary>
        ContractId = 232
        TradeId = 236
        Quantity = 261
        Price = 265
        ReasonId = 269
        OrderId = 273
        TimeStamp = 298
        OrderTimeStamp = 306
        TraderCd = 314
        ClientCode = 324
        ClientType = 349
        BuySellFlag = 350
        OrderType = 351
        Status = 352

        ''' <summary>
        ''' Field widths in bytes. Text fields are decoded as UTF-8 at exactly these lengths, and
        ''' numeric fields pass their length to GetNumber or GetNumberBoth.
        ''' </summary>
        ContractId_Len = 4
        TradeId_Len = 25
        Quantity_Len = 4
        Price_Len = 4
        ReasonId_Len = 4
        OrderId_Len = 25
        TimeStamp_Len = 8
        OrderTimeStamp_Len = 8
        TraderCd_Len = 10
        ClientCode_Len = 25
        ClientType_Len = 1
        BuySellFlag_Len = 1
        OrderType_Len = 1
        Status_Len = 1
        ''' <summary>
        ''' Record stride: 4+25+4+4+4+25+8+8+10+25+1+1+1+1 = 121 bytes, which equals 353 minus 232.
        ''' Changing any _Len without shifting the later offsets breaks both the stride and every
        ''' field after it.
        ''' </summary>
        TotalLen = ContractId_Len + TradeId_Len + Quantity_Len + Price_Len + ReasonId_Len + OrderId_Len + TimeStamp_Len + OrderTimeStamp_Len + TraderCd_Len + ClientCode_Len + ClientType_Len + BuySellFlag_Len + OrderType_Len + Status_Len
    End Enum
    ''' <summary>
    ''' Receives routed messages. frmQR_TMTrades_Load registers it for type 1605 and adds it to the
    ''' bridge, and FormClosing removes it so no events reach a closed form. Its UMSArrived event
    ''' ends the wait in btnRefresh_Click.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' tmpTable is the grid's data source, refilled by FillGridData. tblExport is rebuilt from it
    ''' by CreateExportTable with display column names. As New on both names gives each its own
    ''' table.
    ''' </summary>
    Private tmpTable, tblExport As New DataTable
    ''' <summary>
    ''' Grid column that the type-ahead prefix in lblSearch belongs to; MainGrid_LeaveCell clears
    ''' the prefix when the active column changes.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    ''' <summary>
    ''' Report name passed to the export form and shown in its message text.
    ''' </summary>
    Private FormName As String = "TM's Trades"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click. UMSRouteObj_UMSArrived sets it on the matching
    ''' reply. Cancel and FormClosing also set it, so a pending wait stops when the form goes away.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Packet ids for this query: the request is built and sent with 3071, and the reply is
    ''' recognized by 3571 in bytes 24 to 27 of a type-1605 message.
    ''' </summary>
    Private PacketRequestId As Integer = 3071
    Private PacketReplyId As Integer = 3571
    ''' <summary>
    ''' Index into SeriesArr for the record FillGridData is decoding, found from that record's
    ''' ContractId.
    ''' </summary>
    Dim IdxSeriesArr As Integer

    ''' <summary>
    ''' Sets ExitFlag before closing so that a refresh still waiting in its DoEvents loop stops.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the window position, ends any pending wait, and takes the route object out of the
    ''' bridge's register so UMSArrived no longer fires for this form.
    ''' </summary>
    Private Sub frmQR_TMTrades_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Utility.getFormPosition(Me)
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Registers for replies, then builds tmpTable's 18 columns in cMainGrid order and binds the
    ''' table to the grid. The rows themselves come from the refresh that frmQR_TMTrades_Shown
    ''' triggers.
    ''' </summary>
    Private Sub frmQR_TMTrades_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim C1 As DataColumn
        ' The position is restored before colors and columns are set; FormClosing saves it back
        ' through Utility.getFormPosition.
        Utility.setFormPosition(Me)
        SetColor()
        C1 = New DataColumn

        ' 1605 is the message type UMSRouteObj_UMSArrived checks for before it compares the reply
        ' id.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        C1 = New DataColumn
        C1.ColumnName = "BuySell"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 4
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "ProductCode"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 20
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "AssetCode"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 20
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        ' Maturity is the only DateTime column; FillGridData stores SeriesArr's SeriesExpDate in
        ' it directly.
        C1 = New DataColumn
        C1.ColumnName = "Maturity"
        C1.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "CallPut"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        ' StrikePrice is text that FillGridData has already formatted to two decimals. It stays
        ' empty for series whose ProdType is not CO.
        C1 = New DataColumn
        C1.ColumnName = "StrikePrice"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 12
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "Quantity"
        C1.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "Price"
        C1.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "TraderCd"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "ClientType"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 15
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "ClientCode"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 25
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "TradeId"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 25
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        ' Trade time, order time and order date are stored as strings cut from GetTimeStr output,
        ' although ConfMainGrid gives the two time columns a DateTime cell type for display.
        C1 = New DataColumn
        C1.ColumnName = "TradeTime"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "OrderId"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 25
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "OrderType"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "OrderTime"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "OrderDate"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        C1 = New DataColumn
        C1.ColumnName = "Status"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tmpTable.Columns.Add(C1)
        C1 = Nothing

        ' Binding comes after all columns exist, so grid column indices line up with cMainGrid.
        ' Auto-sort is allowed on every column (-1), and column 0, Buy/Sell, is sorted at start.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ' Headers, widths and cell types refer to the bound columns, so they are applied only
        ' after binding.
        ConfMainGrid()
        ' Starts at 0 to match the initial active column, so the first prefix is not cleared until
        ' the user moves to another column.
        LastCol = 0
    End Sub

    ''' <summary>
    ''' Applies header text, widths, alignment and cell types to the 18 bound columns. It is called
    ''' again after each successful refresh and after a grouping toggle, so any layout set here is
    ''' reapplied at those points.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim DateTimeCellType1, DateTimeCellType2, DateTimeCellType3, DateTimeCellType4 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim NumberCellType1, NumberCellType2 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim NumberCellType3 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim im As New FarPoint.Win.Spread.InputMap
        ' Tab and Escape are mapped to no action while the grid or one of its children has focus,
        ' so the grid does nothing on those keys.
        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Trade Time and Order Time display hours, minutes and seconds in 24-hour form.
        DateTimeCellType1.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DateTimeCellType1.UserDefinedFormat = "HH:mm:ss"
        DateTimeCellType2.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DateTimeCellType2.UserDefinedFormat = "HH:mm:ss"
        DateTimeCellType4.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DateTimeCellType4.UserDefinedFormat = "dd MMM"
        DateTimeCellType3.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DateTimeCellType3.UserDefinedFormat = "HH:mm:ss"

        ' Price shows two decimals up to 999999999999.99, and Quantity shows whole numbers up to
        ' 999999.
        NumberCellType1.DecimalPlaces = 2
        NumberCellType1.MaximumValue = 999999999999.99
        NumberCellType2.DecimalPlaces = 2
        NumberCellType2.MaximumValue = 999999999999.99
        NumberCellType3.DecimalPlaces = 0
        NumberCellType3.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            ' Each header text is also the column name used by the export tables and column lists;
            ' for example, Underlying Code sits over the AssetCode column.
            .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).Width = 68
            .Columns(cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 180
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            ' The numeric columns (Strike Price, Quantity and Price) have right-aligned headers;
            ' all the others are left-aligned.
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 100
            .Columns(cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Quantity and Price get number cell types, so their display follows the decimal
            ' places and maximums set above rather than the raw stored value.
            .Columns(cMainGrid.Quantity).CellType = NumberCellType3

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = NumberCellType2

            .ColumnHeader.Cells(0, cMainGrid.TraderCd).Text = "TraderCd"
            .ColumnHeader.Cells(0, cMainGrid.TraderCd).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TraderCd).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TraderCd).Width = 200
            .Columns(cMainGrid.TraderCd).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 85
            .Columns(cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 200
            .Columns(cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "Trade ID"
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 150
            .Columns(cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeTime).Text = "Trade Time"
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeTime).Width = 100
            .Columns(cMainGrid.TradeTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Trade Time and Order Time use the HH:mm:ss cell types. Order Date gets no cell type
            ' here and shows its stored text.
            .Columns(cMainGrid.TradeTime).CellType = DateTimeCellType1

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 150
            .Columns(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderType).Width = 85
            .Columns(cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderTime).Text = "Order Time"
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).Width = 100
            .Columns(cMainGrid.OrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).CellType = DateTimeCellType2

            .ColumnHeader.Cells(0, cMainGrid.OrderDate).Text = "Order Date"
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderDate).Width = 100
            .Columns(cMainGrid.OrderDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center


            .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 100
            .Columns(cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        End With
        ' The row setup call runs after the column loop, once every column has its type.
        Utility.SetGridRow(MainGrid, 0)
    End Function
    
    
    ''' <summary>
    ''' Ctrl+F opens the Spread search dialog on the active sheet with an empty starting text.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Escapes text for a DataTable LIKE pattern inside single quotes. A quote is doubled, and each
    ''' of * % [ ] is wrapped in brackets so it matches literally. For example A*B's becomes
    ''' A[*]B''s, so only the trailing * that MainGrid_KeyPress appends acts as a wildcard.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In Value
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Type-ahead search in the active column. lblSearch holds the typed prefix, each key extends
    ''' or shortens it, and the active row moves to a match. The grid's active column index picks
    ''' the tmpTable column by position, so this only works while the table's column order equals
    ''' the grid's.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim Row, Col As Integer
        Dim F() As DataRow
        Dim SearchCol As String
        Dim ch As Char

        ' For example, a search while grid column 6 is active uses the Quantity table column and
        ' therefore takes the non-text branch below.
        SearchCol = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        ch = e.KeyChar


        Select Case ch
            ' Backspace drops the last character and searches again with the shorter prefix; on an
            ' empty label it does nothing. When the prefix becomes empty, the pattern is just *,
            ' so the first value in ascending order is chosen.
            Case vbBack
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    ' For text columns, the table is queried for values starting with the prefix,
                    ' sorted ascending. The grid is then searched in the active column for the
                    ' first of those values to find its row.
                    If tmpTable.Columns(SearchCol).DataType.Name = "String" Then
                        F = tmpTable.Select(SearchCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", SearchCol & " Asc")
                        If F.Length > 0 Then
                            MainGrid.Search(0, F(0)(SearchCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, Col)
                            MainGrid.Sheets(0).ActiveRowIndex = Row
                        End If
                    Else
                        ' For other column types, the grid's own text in the active column is
                        ' searched for lblSearch. Row comes back -1 when nothing is found, and the
                        ' active row is then left as it was.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, Col)
                        If Row = -1 Then
                            GoTo ExitLine
                        End If
                        MainGrid.Sheets(0).ActiveRowIndex = Row
                    End If
                End If
                ' Backspace never reaches the append below, so it is never added to the prefix.
                Exit Sub


        End Select


        ' Any key other than backspace, control characters included, is appended to the prefix
        ' before searching.
        lblSearch.Text = lblSearch.Text + e.KeyChar

        If tmpTable.Columns(SearchCol).DataType.Name = "String" Then

            F = tmpTable.Select(SearchCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", SearchCol & " Asc")

            ' If no value starts with the extended prefix, the character just added is removed, so
            ' a key with no match leaves the prefix unchanged. For example, with AB shown and no
            ' value starting ABC, typing C leaves AB.
            If F.Length > 0 Then
                MainGrid.Search(0, F(0)(SearchCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, Col)
                MainGrid.Sheets(0).ActiveRowIndex = Row
            Else
                lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
            End If
        Else
            ' The same undo applies to non-text columns when the grid search returns -1.
            MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, Col)
            If Row = -1 Then
                lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
            Else
                MainGrid.Sheets(0).ActiveRowIndex = Row
            End If
        End If
' Target of the jump taken when a backspace search in a non-text column finds nothing.
ExitLine:
    End Sub


    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' A new active column starts a new prefix, because the typed text was matched against the
        ' old column only.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub


    ''' <summary>
    ''' Toggles Spread auto-filter on every column. The link text holds the on/off state and reads
    ''' Remove Filter while filtering is allowed.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds tblExport as a copy of tmpTable, renaming each column to its grid header text
    ''' (BuySell to Buy/Sell, ClientCode to Client and so on). Column order and types stay the same.
    ''' Returns True in every case.
    ''' </summary>
    Function CreateExportTable() As Boolean
        Dim C1 As DataColumn
        Dim R1 As DataRow

        ' A new table is made on every call, so each export reflects the rows loaded at that
        ' moment.
        tblExport = New DataTable

        C1 = New DataColumn
        C1.ColumnName = "Buy/Sell"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 4
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Product Code"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 20
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Underlying Code"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 20
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Maturity"
        C1.DataType = System.Type.GetType("System.DateTime")
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Call/Put"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Strike Price"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 12
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Quantity"
        C1.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Price"
        C1.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "TraderCd"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Client Type"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 15
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Client"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 25
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Trade ID"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 25
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Trade Time"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Order ID"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 25
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Order Type"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Order Time"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Order Date"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        C1 = New DataColumn
        C1.ColumnName = "Status"
        C1.DataType = System.Type.GetType("System.String")
        C1.MaxLength = 10
        tblExport.Columns.Add(C1)

        ' Rows are copied in tmpTable's own order, not in the grid's sorted, grouped or filtered
        ' view.
        For Each tmpRow As DataRow In tmpTable.Rows
            R1 = tblExport.NewRow()
            R1("Buy/Sell") = tmpRow("BuySell")
            R1("Product Code") = tmpRow("ProductCode")
            R1("Underlying Code") = tmpRow("AssetCode")
            R1("Maturity") = tmpRow("Maturity")
            R1("Call/Put") = tmpRow("CallPut")
            R1("Strike Price") = tmpRow("StrikePrice")
            R1("Quantity") = tmpRow("Quantity")
            R1("Price") = tmpRow("Price")
            R1("TraderCd") = tmpRow("TraderCd")
            R1("Client Type") = tmpRow("ClientType")
            R1("Client") = tmpRow("ClientCode")
            R1("Trade ID") = tmpRow("TradeId")
            R1("Trade Time") = tmpRow("TradeTime")
            R1("Order ID") = tmpRow("OrderId")
            R1("Order Type") = tmpRow("OrderType")
            R1("Order Time") = tmpRow("OrderTime")
            R1("Order Date") = tmpRow("OrderDate")
            R1("Status") = tmpRow("Status")
            tblExport.Rows.Add(R1)
        Next tmpRow
        R1 = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Shared handler for the mark item and all the export menu items. It refreshes tblExport and
    ''' lists the 18 column names for selection. It then passes both, with the clicked item as
    ''' sender, to Utility.SetExportFlagTrue and shows frmExport modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click
        Dim i As Integer
        Dim frmExp As New frmExport
        Dim dc As New DataColumn
        Dim tblColNm As New DataTable
        Dim dr As DataRow

        ' tblExport is rebuilt first so that the export works on the rows currently loaded.
        CreateExportTable()

        ' The first column has a single-space name and no set type. ColName holds one row per
        ' exported column, in grid order and spelled exactly like tblExport's column names.
        dc = New DataColumn
        dc.ColumnName = " "
        tblColNm.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tblColNm.Columns.Add(dc)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Buy/Sell"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Product Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Underlying Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Maturity"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Call/Put"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Strike Price"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Quantity"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Price"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "TraderCd"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Client Type"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Client"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Trade ID"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Trade Time"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order ID"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Type"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Time"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Date"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Status"
        tblColNm.Rows.Add(dr)

        ' sender tells the utility which menu item was clicked. ShowDialog is then called on the
        ' default frmExport instance.
        Utility.SetExportFlagTrue(sender, FormName, tblColNm, tblExport)
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Prepares the default frmExport instance for XML output. It sets the message text and fills
    ''' ExpGrid with the 18 column names, ticking the first cell of every row. It binds NewExpGrid
    ''' and tmpPassTbl to tmpTable and sets XMLFlag while clearing ExcelFlag and ExcelWithHDFlag.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim frmExp As New frmExport
        Dim dc As New DataColumn
        Dim tblColNm As New DataTable
        Dim dr As DataRow

        frmExport.lblExpDet.Text = ""
        ' The message names this form's report and the chosen format.
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in " + "XML" + " Format......."

        dc = New DataColumn
        dc.ColumnName = " "
        tblColNm.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tblColNm.Columns.Add(dc)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Buy/Sell"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Product Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Underlying Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Maturity"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Call/Put"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Strike Price"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Quantity"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Price"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "TraderCd"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Client Type"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Client"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Trade ID"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Trade Time"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order ID"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Type"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Time"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Date"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Status"
        tblColNm.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tblColNm
            ' Every listed column starts out selected, because cell 0 of each row is set to True.
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            ' NewExpGrid shows tmpTable itself, with internal column names such as BuySell rather
            ' than the header names listed above.
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same preparation as ExportToXmlToolStripMenuItem_Click, but for Excel with headers; only
    ''' ExcelWithHDFlag is set among the three format flags. Its column list begins with TM Code and
    ''' has no TraderCd entry.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim frmExp As New frmExport
        Dim dc As New DataColumn
        Dim tblColNm As New DataTable
        Dim dr As DataRow

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in " + "MS Excel with Headers" + " Format......."

        dc = New DataColumn
        dc.ColumnName = " "
        tblColNm.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tblColNm.Columns.Add(dc)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "TM Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Buy/Sell"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Product Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Underlying Code"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Maturity"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Call/Put"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Strike Price"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Quantity"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Price"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Client Type"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Client"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Trade ID"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Trade Time"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order ID"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Type"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Time"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Order Date"
        tblColNm.Rows.Add(dr)

        dr = tblColNm.NewRow()
        dr.Item("ColName") = "Status"
        tblColNm.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tblColNm
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sends the query and waits in place for the reply, then fills the grid if the reply holds
    ''' data. The status labels report the sent, processed or error state along the way.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim SendArr() As Byte
        ' The button stays disabled until the end of this method, so it cannot start a second
        ' query while one is waiting.
        btnRefresh.Enabled = False
        SendArr = GetSendArr_New(PacketRequestId)

        ' Tag becomes a Button so that Tag.GetType.IsArray stays False until a byte array is
        ' placed in Tag. SocketRcvArr is emptied so that an empty array after the wait means no
        ' data came back.
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        ' A return equal to SendArr.Length counts as the whole request sent. Any other value
        ' reports a transmission error and skips the wait.
        Dim retCode As Integer = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)

        If retCode = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get TM's Trades Query Sent, Waiting for Reply !")
            Dim ReplyArr() As Byte
            Dim TempArr() As Byte
            Dim readloop As Boolean
            ExitFlag = False
            Dim FirstPkt As Boolean = False
            ' Polls until ExitFlag is set by the matching reply, Cancel or form closing; DoEvents
            ' lets those handlers run on this thread meanwhile. Each byte array found in Tag is
            ' appended to ReplyArr, and Tag is reset to a Button. For example, a first piece of 10
            ' bytes gives length 10, and a next piece of 5 bytes grows it to 15 and is copied in
            ' at 15 - 5 = 10.
            Do Until ExitFlag = True
                If Me.Tag.GetType.IsArray Then
                    TempArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not FirstPkt Then
                        ReDim Preserve ReplyArr(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, ReplyArr, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, ReplyArr, ReplyArr.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    FirstPkt = True
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop

            ' The bytes parsed afterwards come from Init.SocketRcvArr and replace whatever was
            ' gathered from Tag. An empty array is reported as processed with no records, and the
            ' grid is left unchanged.
            ReplyArr = CType(Init.SocketRcvArr, Byte())
            readloop = IIf(ReplyArr.Length = 0, False, True)
            ' The reply node for 3571 is removed whether or not data came back.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If readloop Then
                ' The grid is refilled and re-styled only when UpdateFBStatus reads the reply as a
                ' success.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get TM's Trades Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Re-enabled on every path, including a failed send.
        btnRefresh.Enabled = True
    End Sub


    ''' <summary>
    ''' Decodes every record of a reply into tmpTable, replacing its rows. Each record is completed
    ''' with product details from the SeriesArr entry of its contract, and each grid row is then
    ''' colored by side.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim Idx, Row, Col, NoOfRecs, CurrPos, CurrPacket, PacketStart As Integer
        Dim dr As DataRow
        Dim tmpDC As DataColumn
        tmpDC = New DataColumn

        ' Old rows are dropped first, so a count of 0 leaves the grid empty.
        tmpTable.Rows.Clear()
        ' GetDLRows_New is given the 2-byte count field at offset 230 of the reply.
        NoOfRecs = GetDLRows_New(ReplyArr, eTMTradeReply.TMTrdDetCount)
        For Row = 1 To NoOfRecs
            ' Records are packed three per reply packet of Init.RepPacketSize_New bytes, and the
            ' field offsets, which start at 232, apply within each packet. For Row 5, CurrPacket =
            ' Int(4 / 3) = 1 and PacketStart = RepPacketSize_New + (4 - 3) * 121, the second
            ' record of the second packet.
            CurrPacket = Int((Row - 1) / 3)
            PacketStart = (CurrPacket * Init.RepPacketSize_New) + (((Row - 1) - (CurrPacket * 3)) * eTMTradeReplyDet.TotalLen)

            ' The contract id selects this record's SeriesArr entry, which supplies product,
            ' underlying, maturity, option type, strike and price denominator.
            Dim ContractId = GetNumber(ReplyArr, eTMTradeReplyDet.ContractId + PacketStart, eTMTradeReplyDet.ContractId_Len)
            IdxSeriesArr = FindSeriesArrIndex(ContractId)

            dr = tmpTable.NewRow
            dr("BuySell") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.BuySellFlag, eTMTradeReplyDet.BuySellFlag_Len)
            ' Only B becomes Buy; any other flag value is shown as Sell.
            dr("BuySell") = IIf(dr("BuySell") = "B", "Buy", "Sell")
            dr("ProductCode") = Utility.GetProductName(SeriesArr(IdxSeriesArr).ProdId)
            dr("AssetCode") = Utility.GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
            dr("Maturity") = SeriesArr(IdxSeriesArr).SeriesExpDate
            ' Call/Put and strike are filled only for series with ProdType CO and stay empty
            ' otherwise. The strike is kept in hundredths, so 12550 is stored as 125.50.
            If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                dr("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                dr("StrikePrice") = Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
            End If
            ' Quantity is read as a 4-byte number from the record's Quantity field.
            dr("Quantity") = GetNumber(ReplyArr, eTMTradeReplyDet.Quantity + PacketStart, eTMTradeReplyDet.Quantity_Len)
            ' Price is the signed-capable read of the 4-byte field divided by the series'
            ' PriceDenom; for example, 12345 with PriceDenom 100 gives 123.45.
            dr("Price") = (GetNumberBoth(ReplyArr, eTMTradeReplyDet.Price + PacketStart, eTMTradeReplyDet.Price_Len)) / SeriesArr(IdxSeriesArr).PriceDenom
            ' Text fields are decoded at their full fixed width, from PacketStart plus the field
            ' offset, without trimming.
            dr("TraderCd") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.TraderCd, eTMTradeReplyDet.TraderCd_Len)
            dr("ClientType") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.ClientType, eTMTradeReplyDet.ClientType_Len)
            dr("ClientCode") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.ClientCode, eTMTradeReplyDet.ClientCode_Len)
            dr("TradeId") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.TradeId, eTMTradeReplyDet.TradeId_Len)
            ' Times are characters 12 to 19 of GetTimeStr's output. The order date is characters 1
            ' to 10 of the same output for the order timestamp.
            dr("TradeTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.TimeStamp, eTMTradeReplyDet.TimeStamp_Len), False), 12, 8)
            dr("OrderId") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.OrderId, eTMTradeReplyDet.OrderId_Len)
            dr("OrderType") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.OrderType, eTMTradeReplyDet.OrderType_Len)
            dr("OrderTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.OrderTimeStamp, eTMTradeReplyDet.OrderTimeStamp_Len), False), 12, 8)
            dr("OrderDate") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.OrderTimeStamp, eTMTradeReplyDet.OrderTimeStamp_Len), False), 1, 10)
            dr("Status") = System.Text.Encoding.UTF8.GetString(ReplyArr, PacketStart + eTMTradeReplyDet.Status, eTMTradeReplyDet.Status_Len)
            tmpTable.Rows.Add(dr)
        Next
        ' Rows are colored red for Sell and blue otherwise. Each grid row reads the BuySell value
        ' of the tmpTable row at the same index.
        For Row = 0 To MainGrid.Sheets(0).RowCount - 1
            MainGrid.Sheets(0).Rows(Row).ForeColor = IIf(tmpTable.Rows(Row)("BuySell") = "Sell", System.Drawing.Color.Red, System.Drawing.Color.Blue)
        Next Row
    End Sub

    ''' <summary>
    ''' Every routed message is fetched. Only type 1605 whose 4-byte number at offset 24 equals
    ''' PacketReplyId ends the wait in btnRefresh_Click; any other message is not otherwise used.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmpArr() As Byte
        Dim TmpErrMsg As String = ""
        tmpArr = UMSRouteObj.Fetch()

        ' The id check keeps a type-1605 reply to a different query from ending this form's wait.
        If UMSType = 1605 And GetNumber(tmpArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Runs a refresh as soon as the form is shown, so the grid is filled on open. This handler
    ''' then stays inside the refresh's wait loop until the reply or a close ends it.
    ''' </summary>
    Private Sub frmQR_TMTrades_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Prints the current selection. pi gets the selection's anchor and lead rows and columns as
    ''' its range. The header uses Spread print codes for bold 9-point Arial text on the left, then
    ''' the page number on the right.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        With Module1.pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' RepHeaderStr is rebuilt on each print from MemberCd, TraderCd, today's date as
            ' dd-MM-yyyy and TimeOfDay.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/l" & "TM's Trade Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With

        ' printopts is recreated if the previous print window was disposed, then given this form
        ' to print from.
        If (printopts.IsDisposed) Then
            printopts = New printopts
        End If

        printopts.printingfrm = Me
        printopts.StartPage(Me)

    End Sub
    ''' <summary>
    ''' Toggles grouping through SetGrouping and then reapplies the column layout.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked

        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()

    End Sub

    ''' <summary>
    ''' A change of policy re-applies grouping on MainGrid with the newly selected choice.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared clsCustColor theme to the header bar, labels, links, buttons and grid. It
    ''' is called once from Load and returns True in every case.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        llGrouping.ForeColor = clsCustColor.Link_ForeColor
        llGrouping.BackColor = clsCustColor.Link_BackColor
        llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
        llGrouping.LinkColor = clsCustColor.Link_LinkColor
        llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        LinkLabel1.BackColor = clsCustColor.Link_BackColor
        LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        ' The grid skin is applied last, after the surrounding controls.
        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function

End Class
