''' <summary>
''' Shows the trades returned by a trade book query in a grid where only the New Client column can
''' be edited, keeps the client corrections typed there in a daily batch text file, and can send
''' them to the server one at a time. btnRefresh_Click runs on Shown and dispatches request 1469. It
''' waits in a DoEvents loop until UMSRouteObj_UMSArrived sees reply 1569 or a 72-byte buffer
''' arrives. FillGridData then decodes the records into tmpTable, the grid's data source, and merges
''' in corrections already saved in the batch file. btnSubmit_Click rewrites that file from
''' tmpTable, while BtnSubmitAll_Click also sends request 1225 for each pending row, marks accepted
''' rows with StatusId 0, and calls SaveToFile to drop their lines and hide them. SaveFlag tracks
''' unsaved edits, and ExitFlag and FormClosingFlag let a close end any wait in progress.
''' </summary>
Public Class frmErrTradeBook_New
    ''' <summary>
    ''' Load registers this object for message type &amp;H645 and adds it to
    ''' MITAREN_MsgBridge.UMSRouteRegister, and FormClosing removes it again. Its UMSArrived event
    ''' is how the refresh wait learns that reply 1569 has come in.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing store for the grid. Load defines its columns, FillGridData refills its rows on each
    ''' refresh, and btnSubmit_Click and the export menus read from it. Its column order matches
    ''' cMainGrid.
    ''' </summary>
    Dim tmpTable As New DataTable()
    ''' <summary>
    ''' Column the cursor was last in. MainGrid_LeaveCell clears lblSearch only when the new column
    ''' differs from this value.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Shown in the export caption and passed to frmExport as PassEntryName.
    ''' </summary>
    Dim FormName As String = "Error Rectification (Daily) - Prepare & Submit"

    ''' <summary>
    ''' Clientwise and Serieswise are read only by BtnPrint_Click to choose the report header text.
    ''' When both are False, the previous Init.RepHeaderStr stays in place.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean

    Dim tmpChange As Boolean

    ''' <summary>
    ''' Grid column positions. Load creates tmpTable's columns in this same order, so each value
    ''' addresses both the grid column and the bound data column. TotCols equals the count, 21.
    ''' OrderId is position 14, which SaveToFile uses as a literal number, and NewClient is 11,
    ''' which Load uses to place the cursor.
    ''' </summary>
    Enum cMainGrid As Integer
        BuySale = 0
        TraderCd
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        Quantity
        Price
        ClientType
        Client
        NewClient
        TradeId
        TradeTime
        OrderId
        OrderType
        OrderTime
        OrderDate
        Status
        SeriesId
        StatusId
        TotCols
    End Enum

    ''''Reply By Terminal#######################################################
    Enum FldReply As Integer
        ''' <summary>
        ''' Byte offsets into the reply header, with field widths in the trailing comments. TotSize,
        ''' 72, is the same length that ends the refresh wait when the collected buffer is exactly
        ''' that size. TradeCount is the offset FillGridData hands to GetDLRows for the record
        ''' count. RepText at 12 with width 40 is the span BtnSubmitAll_Click copies into the Status
        ''' cell.
        ''' </summary>
        MsgType = 0             '4
        MsgTag = 4              '4
        RepCode = 8             '4
        RepText = 12            '40
        MemberCode = 52         '7
        TraderCode = 59         '6
        TradeCount = 68         '4
        TotSize = 72
        PacketRepCount = 6      '4
    End Enum

    ''' <summary>
    ''' Offsets within one trade record, widths in the trailing comments. FillGridData adds its own
    ''' constants to these rather than using them bare. For example, OrderTimeStamp + 99 and + 100
    ''' land 143 and 144 bytes past the record start, and ClientCode + 79 lands at 131.
    ''' </summary>
    Enum FldReplyDet As Integer
        SeriresId = 0           '4
        TradeId = 4             '4
        Quantity = 8            '4
        Price = 12              '4
        ReasonId = 16           '4
        TransactionId = 20      '16
        TimeStamp = 36          '8
        OrderTimeStamp = 44  '8
        ClientCode = 52      '12
        ClientType = 64      '1
        ByeSellFlag = 65     '1
        TransactType = 66    '1
        Status = 67          '1
        TotSize = 72
    End Enum
    ''' <summary>
    ''' Ends the DoEvents loop in btnRefresh_Click. It is set by UMSRouteObj_UMSArrived on the
    ''' matching reply, by a 72-byte collected buffer, or by FormClosing, so a pending wait does not
    ''' outlive the form.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Checked by the per-row wait in BtnSubmitAll_Click. Once it is True, that loop stops and no
    ''' further rows are sent.
    ''' </summary>
    Dim FormClosingFlag As Boolean
    ''' <summary>
    ''' Message id of the trade book request. Its reply id, PacketReplyId, is compared against bytes
    ''' 24 to 27 of incoming &amp;H645 messages and is removed from the bridge after every wait.
    ''' </summary>
    Dim PacketRequestId As Integer = 1469
    Dim PacketReplyId As Integer = 1569

    ''' <summary>
    ''' Offers to write the batch file when New Client edits are unsaved. It then raises both wait
    ''' flags so a running refresh or submit loop ends, unregisters the route object so no more
    ''' messages are delivered here, and stores the window position. Answering No leaves the file as
    ''' it was last written.
    ''' </summary>
    Private Sub frmErrTradeBook_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If SaveFlag = False Then
            If MsgBox("Error Rectification not submited, Do you want to submit to batch?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' btnSubmit_Click reads neither of its arguments, so Nothing is enough for both.
                btnSubmit_Click(Nothing, Nothing)
            End If
        End If
        ExitFlag = True
        FormClosingFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)

    End Sub

    ''' <summary>
    ''' Escape closes the form, which still passes through the unsaved-changes prompt in
    ''' FormClosing.
    ''' </summary>
    Private Sub frmErrTradeBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds the schema of tmpTable, binds it to the grid and lets ConfMainGrid apply headers,
    ''' widths, cell types and locks. No rows exist yet; they arrive when Shown triggers the first
    ''' refresh.
    ''' </summary>
    Private Sub frmErrTradeBook_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()
        Dim column As DataColumn = New DataColumn
        ' Registration happens here, before Shown runs the first refresh, so the route object is
        ' already in UMSRouteRegister when that query's reply type is handled.
        UMSRouteObj.RegisterUMSType(&H645)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Columns are added in cMainGrid order. Inserting or moving one here shifts every grid
        ' index used by ConfMainGrid, the event handlers, BtnSubmitAll_Click and the literal 14 in
        ' SaveToFile.
        column = New DataColumn
        column.ColumnName = "BuySell"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 4
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Trader"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ProductCode"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 20
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "AssetCode"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 20
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Maturity"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "CallPut"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "StrikePrice"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 12
        tmpTable.Columns.Add(column)

        ' Quantity, SeriesId and StatusId are Int32 and Price is Decimal, so their values sort and
        ' compare as numbers. TradeId is a text column even though FillGridData fills it from a
        ' number.
        column = New DataColumn
        column.ColumnName = "Quantity"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "Price"
        column.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ClientType"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 15
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ClientCode"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 25
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "NewClientCode"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 25
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "TradeId"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 25
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "TradeTime"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "OrderId"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 25
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "OrderType"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "OrderTime"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "OrderDate"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        ' Status receives up to 40 characters of reply text from BtnSubmitAll_Click.
        column = New DataColumn
        column.ColumnName = "Status"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 100
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "SeriesId"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        ' StatusId marks each row's state. FillGridData sets 1 for every row, and
        ' BtnSubmitAll_Click sets 0 once the server accepts that row's correction.
        ' btnSubmit_Click, BtnSubmitAll_Click and SaveToFile all key on that 0.
        column = New DataColumn
        column.ColumnName = "StatusId"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        ' Binding makes the grid show tmpTable directly, so rows added or cleared in FillGridData
        ' appear without copying cell by cell.
        MainGrid.Sheets(0).DataSource = tmpTable

        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)


        ConfMainGrid()
        ' The initial sort on column 0 groups the rows by their Buy/Sell text.
        MainGrid.Sheets(0).AutoSortColumn(0)

        LastCol = 0
        MainGrid.Focus()
        MainGrid.Sheets(0).ActiveRowIndex = 0
        ' Column 11 is cMainGrid.NewClient, the only unlocked column, so the cursor starts where
        ' corrections are typed.
        MainGrid.Sheets(0).SetActiveCell(0, 11)

    End Sub

    ''' <summary>
    ''' Re-applies all header text, widths, cell types and locks. It is called from Load, after each
    ''' successful refresh and after grouping is toggled, so any column setting has to live here to
    ''' survive those calls.
    ''' </summary>
    Function ConfMainGrid()
        Dim DateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim TimeCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim OrderDateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim MaturityDateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType

        Dim QtyCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim PriceCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim TradeIdCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ClientCodeCellType As New FarPoint.Win.Spread.CellType.TextCellType
        Dim imMaturity As New FarPoint.Win.Spread.InputMap
        ' Tab and Escape are mapped to no grid action while focus is inside the grid, so neither
        ' key moves or cancels anything within the sheet.
        imMaturity = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imMaturity.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        imMaturity = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imMaturity.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' DateCellType and TimeCellType both display HH:mm:ss. They go on the trade-time and
        ' order-time columns.
        DateCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DateCellType.UserDefinedFormat = "HH:mm:ss"

        TimeCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        TimeCellType.UserDefinedFormat = "HH:mm:ss"

        OrderDateCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate

        ' Maturity is displayed as the day number followed by the abbreviated month name.
        MaturityDateCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        MaturityDateCellType.UserDefinedFormat = "dd MMM"


        ' PriceCellType allows 4 decimals up to 9999999999.9999. The Quantity column is given
        ' TradeIdCellType, which shows 0 decimals with a maximum of 999999.
        QtyCellType.DecimalPlaces = 4
        QtyCellType.MaximumValue = 9999999999.9999
        PriceCellType.DecimalPlaces = 4
        PriceCellType.MaximumValue = 9999999999.9999
        TradeIdCellType.DecimalPlaces = 0
        TradeIdCellType.MaximumValue = 999999

        ' New client entries are capped at 11 characters and turned to upper case as typed.
        ' Because of this, MainGrid_EditModeOff only needs to accept A-Z and 0-9, and every code
        ' fits the 12-byte request field.
        ClientCodeCellType.MaxLength = 11
        ClientCodeCellType.CharacterCasing = CharacterCasing.Upper

        With MainGrid.Sheets(0)
            ' A single header row. The captions set below are what users see; they are separate
            ' from tmpTable's column names.
            .ColumnHeader.RowCount = 1

            'BuySale
            .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = ("Buy/Sell")
            .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).Width = 68
            .Columns(cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'TrCd
            .ColumnHeader.Cells(0, cMainGrid.TraderCd).Text = ("Trader")
            .ColumnHeader.Cells(0, cMainGrid.TraderCd).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TraderCd).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TraderCd).Width = 100
            .Columns(cMainGrid.TraderCd).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'ProductCode
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = ("Product Code")
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'AssetCode
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = ("Underlying Code")
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 200
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'Maturity
            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = ("Maturity")
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).CellType = MaturityDateCellType

            'CallPut
            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = ("Call/Put")
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'Strike Price
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = ("Strike Price")
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 95
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'Quantity
            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = ("Quantity")
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 75
            .Columns(cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = TradeIdCellType

            'Price
            .ColumnHeader.Cells(0, cMainGrid.Price).Text = ("Price")
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 95
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = PriceCellType

            'Client Type
            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = ("Client Type")
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 70
            .Columns(cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'Client 
            .ColumnHeader.Cells(0, cMainGrid.Client).Text = ("Client")
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 250
            .Columns(cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'New Client 
            .ColumnHeader.Cells(0, cMainGrid.NewClient).Text = ("New Client")
            .ColumnHeader.Cells(0, cMainGrid.NewClient).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NewClient).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewClient).Width = 250
            .Columns(cMainGrid.NewClient).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewClient).CellType = ClientCodeCellType


            'TradeId
            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = ("Trade ID")
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 250
            .Columns(cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'TradeTime
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).Text = ("Trade Time")
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeTime).Width = 100
            .Columns(cMainGrid.TradeTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeTime).CellType = DateCellType

            'OrderId
            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = ("Order ID")
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 250
            .Columns(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'Order Type
            .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = ("Order Type")
            .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderType).Width = 85
            .Columns(cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'OrderTime
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).Text = ("Order Time")
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).Width = 100
            .Columns(cMainGrid.OrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).CellType = TimeCellType

            'OrderDate
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).Text = ("Order Date")
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderDate).Width = 100
            .Columns(cMainGrid.OrderDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderDate).CellType = OrderDateCellType

            'Status
            .ColumnHeader.Cells(0, cMainGrid.Status).Text = ("Status")
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 100
            .Columns(cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'SeriesId
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).Text = ("")
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' SeriesId and StatusId stay in the grid but hidden. BtnSubmitAll_Click reads SeriesId
            ' into the request and StatusId to skip accepted rows, so these columns must not be
            ' removed.
            .Columns(cMainGrid.SeriesId).Width = 0
            .Columns(cMainGrid.SeriesId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesId).Visible = False

            'StatusId
            .ColumnHeader.Cells(0, cMainGrid.StatusId).Text = ("StatusId")
            .ColumnHeader.Cells(0, cMainGrid.StatusId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.StatusId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StatusId).Width = 15
            .Columns(cMainGrid.StatusId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StatusId).Visible = False

        End With

        ' The Status, SeriesId and StatusId columns are not listed in the block below, so their
        ' Locked state is left as it already was.
        SetGridRow(MainGrid, 0)

        With MainGrid.Sheets(0)
            .Columns(cMainGrid.BuySale).Locked = True
            .Columns(cMainGrid.TraderCd).Locked = True
            .Columns(cMainGrid.ProductCode).Locked = True
            .Columns(cMainGrid.AssetCode).Locked = True
            .Columns(cMainGrid.Maturity).Locked = True
            .Columns(cMainGrid.CallPut).Locked = True
            .Columns(cMainGrid.StrikePrice).Locked = True
            .Columns(cMainGrid.Quantity).Locked = True
            .Columns(cMainGrid.Price).Locked = True
            .Columns(cMainGrid.ClientType).Locked = True
            .Columns(cMainGrid.Client).Locked = True
            ' NewClient is the one editable column. Submit and the edit handlers rely on it being
            ' the only unlocked one.
            .Columns(cMainGrid.NewClient).Locked = False
            .Columns(cMainGrid.TradeId).Locked = True
            .Columns(cMainGrid.TradeTime).Locked = True
            .Columns(cMainGrid.OrderId).Locked = True
            .Columns(cMainGrid.OrderType).Locked = True
            .Columns(cMainGrid.OrderTime).Locked = True
            .Columns(cMainGrid.OrderDate).Locked = True

        End With

    End Function

    ''' <summary>
    ''' Any edit marks the work unsaved so that closing prompts. Only edits in NewClient re-enable
    ''' btnSubmit.
    ''' </summary>
    Private Sub MainGrid_EditChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles MainGrid.EditChange
        If e.Column = cMainGrid.NewClient Then
            btnSubmit.Enabled = True
        End If
        SaveFlag = False
    End Sub

    ''' <summary>
    ''' Validates a New Client value when editing ends. The value must be only A-Z and 0-9 and must
    ''' differ from the row's existing Client, and either failure blanks the cell, so an invalid
    ''' code is not written or sent. Example: "AB 12" fails at the space, character code 32, and is
    ''' cleared; "ABC123" passes unless Client is also "ABC123". Empty cells are not checked.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff
        Dim newValue As String = ""
        Dim flag As Boolean = True
        If MainGrid.Sheets(0).ActiveColumnIndex = cMainGrid.NewClient Then
            If Not String.IsNullOrEmpty(MainGrid.Sheets(0).ActiveCell.Value) Then
                newValue = MainGrid.Sheets(0).ActiveCell.Value.ToString()
                Dim i As Integer
                For i = 0 To newValue.Length - 1
                    ' VB's And binds tighter than Or, so this reads as (65 to 90) Or (48 to 57):
                    ' an upper-case letter or a digit.
                    If Asc(newValue.Substring(i, 1)) >= 65 And Asc(newValue.Substring(i, 1)) <= 90 Or Asc(newValue.Substring(i, 1)) >= 48 And Asc(newValue.Substring(i, 1)) <= 57 Then
                    Else
                        flag = False
                        Exit For
                    End If
                Next
                If flag = False Then
                    MainGrid.Sheets(0).ActiveCell.Value = ""
                    MsgBox("Client Code cannnot contain Space or Special Characters !", MsgBoxStyle.OkOnly)
                ElseIf newValue.Equals(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Client).Value) Then
                    MainGrid.Sheets(0).ActiveCell.Value = ""
                    MsgBox("Buy & Sell Client Codes cannot be same !", MsgBoxStyle.Critical)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the active cell is unlocked, which in this grid means the NewClient
    ''' column. Otherwise the function's default of False is returned.
    ''' </summary>
    Function Submit(ByVal PassRow As Integer) As Boolean
        If MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, MainGrid.Sheets(0).ActiveColumnIndex).Locked = False Then
            Submit = True
        End If
    End Function


    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

    End Sub

    ''' <summary>
    ''' Clears the search label only when the cursor crosses into a different column; moves within
    ''' one column leave it alone.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link's text doubles as its state. "Apply Filter" turns auto-filter on for every column
    ''' of the active sheet and relabels the link "Remove Filter", and the other label turns
    ''' filtering off again.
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

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Prepares the export form for plain Excel output. A two-column table lists the 19 column
    ''' captions with a tick column, every tick is set, and tmpTable is passed as the data. The
    ''' hidden SeriesId and StatusId fields have no caption row.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMark.Click
        Dim ExportFrm As New frmExport

        Dim column As DataColumn = New DataColumn
        Dim tmpRow As DataRow
        Dim Temp As Integer
        Dim ColTable As New DataTable()

        ' All settings go onto the default frmExport instance, which is the same one that
        ' ShowDialog opens at the end.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel Format......."

        column = New DataColumn
        column.ColumnName = " "
        ColTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ColName"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 50
        ColTable.Columns.Add(column)
        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trader"
        ColTable.Rows.Add(tmpRow)


        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Product Code"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Maturity"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Call/Put"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Strike Price"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Quantity"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Price"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Client Type"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Client"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "New Client"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trade ID"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trade Time"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order ID"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Type"
        ColTable.Rows.Add(tmpRow)


        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Time"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Date"
        ColTable.Rows.Add(tmpRow)



        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Status"
        ColTable.Rows.Add(tmpRow)

        ' Ticks are set after binding, so each listed column starts out selected for export.
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ColTable
            For Temp = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Temp, 0).Value = True
            Next

            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            ' Exactly one of ExcelFlag, ExcelWithHDFlag and XMLFlag is set to True. Apart from the
            ' caption text, this is the only difference between the three export handlers.
            .ExcelFlag = True
            .ExcelWithHDFlag = False
            .XMLFlag = False
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same preparation as MnuMark_Click, with XMLFlag as the chosen format.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToXmlToolStripMenuItem.Click
        Dim ExportFrm As New frmExport
        Dim column As DataColumn = New DataColumn
        Dim tmpRow As DataRow
        Dim Temp As Integer
        Dim ColTable As New DataTable()

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."

        column = New DataColumn
        column.ColumnName = " "
        ColTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ColName"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 50
        ColTable.Columns.Add(column)
        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trader"
        ColTable.Rows.Add(tmpRow)


        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Product Code"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Maturity"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Call/Put"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Strike Price"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Quantity"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Price"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Client Type"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Client"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "New Client"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trade ID"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trade Time"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order ID"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Type"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Time"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Date"
        ColTable.Rows.Add(tmpRow)


        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Status"
        ColTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ColTable
            For Temp = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Temp, 0).Value = True
            Next

            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same preparation again, with ExcelWithHDFlag as the chosen format.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuExpToxlswithHD.Click
        Dim ExportFrm As New frmExport
        Dim column As DataColumn = New DataColumn
        Dim tmpRow As DataRow
        Dim Temp As Integer
        Dim ColTable As New DataTable()

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."

        column = New DataColumn
        column.ColumnName = " "
        ColTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ColName"
        column.DataType = Type.GetType("System.String")
        column.MaxLength = 50
        ColTable.Columns.Add(column)
        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trader"
        ColTable.Rows.Add(tmpRow)


        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Product Code"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Maturity"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Call/Put"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Strike Price"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Quantity"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Price"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Client Type"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Client"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "New Client"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trade ID"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Trade Time"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order ID"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Type"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Time"
        ColTable.Rows.Add(tmpRow)

        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Order Date"
        ColTable.Rows.Add(tmpRow)


        tmpRow = ColTable.NewRow
        tmpRow("ColName") = "Status"
        ColTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ColTable
            For Temp = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Temp, 0).Value = True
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

    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim Temp As Integer
        Dim RepCnt As Integer
        Dim Cnt As Integer
        Dim Offset As Integer

        Dim column As DataColumn = New DataColumn
        Dim tmpRow As DataRow
        Dim j As Integer

        Dim tmpString As String
        Dim tmpClientType As String
        Dim tmpStrArr() As String
        Dim tmpStrArr2() As String
        Dim RectStr As String

        ' The file name uses an unpadded day and month: day 5 and month 3 give BatchERT_Daily_5_3_
        ' followed by the year. btnSubmit_Click and SaveToFile build the same name, so all three
        ' must change together. A missing file simply means there are no saved corrections.
        If My.Computer.FileSystem.FileExists(PathStr + "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt") = True Then
            RectStr = (My.Computer.FileSystem.ReadAllText(PathStr + "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt").Trim)
        Else
            RectStr = ""
        End If

        ' The file text is split into lines. The fields compared later are trimmed, so leftover
        ' line-break characters around them do not prevent a match.
        tmpStrArr = RectStr.Split(vbCrLf)
        tmpTable.Rows.Clear()

        ' The record count is read from the header at FldReply.TradeCount, byte 68.
        RepCnt = GetDLRows(ReplyArr, FldReply.TradeCount)
        tmpTable.Rows.Clear()
        For Temp = 1 To RepCnt

            ' Records are packed five to each 512-byte block, 76 bytes apiece. Example: for Temp =
            ' 7, Cnt = Int(6 / 5) = 1 and Offset = 512 + (7 - 5 - 1) * 76 = 588.
            Cnt = Int((Temp - 1) / 5)
            Offset = Cnt * 512 + ((Temp - Cnt * 5 - 1) * 76)

            If GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 100, 1)) <> "O" And GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 100, 1)) <> "I" Then
                tmpClientType = ""

                tmpRow = tmpTable.NewRow
                ' The side byte is at Offset + 143. "B" displays as Buy and any other value as
                ' Sell.
                tmpRow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 99, 1)) = "B", "Buy", "Sell")
                tmpRow("Trader") = GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 64, 6))
                ' The series id is the 4 bytes at Offset + 76. Product, underlying, maturity and
                ' option details are all looked up from it.
                tmpRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, Offset + 76, 4)))
                tmpRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, Offset + 76, 4)))
                tmpRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, Offset + 76, 4))
                ' Call/Put and strike are filled only when the product type is CO; other rows
                ' leave both empty. The strike comes in hundredths, so 250000 becomes 2500.00.
                If GetProductType(GetNumber(ReplyArr, Offset + 76, 4)) = "CO" Then
                    tmpRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, Offset + 76, 4)) = "C", "Call", "Put")
                    tmpRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, Offset + 76, 4)) / 100, "#0.00")
                End If
                tmpRow("Quantity") = GetNumber(ReplyArr, Offset + 84, 4) 'Qty
                ' Price also comes in hundredths, so 12345 becomes 123.45. BtnSubmitAll_Click
                ' multiplies it by 100 again when building the request.
                tmpRow("Price") = GetNumber(ReplyArr, Offset + 88, 4) / 100   'Rate
                tmpClientType = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 100, 1))
                If tmpClientType = "N" Then
                    tmpRow("ClientType") = "Normal"
                ElseIf tmpClientType = "O" Then
                    tmpRow("ClientType") = "OWN"
                ElseIf tmpClientType = "I" Then
                    tmpRow("ClientType") = "Institutional"
                End If
                ' The client code is the 12 bytes at Offset + 131, trimmed.
                tmpRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.ClientCode + 79, 12))
                tmpRow("TradeId") = GetNumber(ReplyArr, Offset + 80, 4)
                ' Trade time keeps GetTimeStr's text from the 12th character on, using the stamp
                ' at Offset + 115. Order time slices the same way from the stamp at Offset + 123,
                ' and order date keeps the first 10 characters of that stamp.
                tmpRow("TradeTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 71, 8), False), 12)
                tmpRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 48, 16))
                tmpString = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 101, 1))
                tmpRow("OrderType") = GetOrderTypeName(tmpString, False)
                tmpRow("OrderTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 79, 8), False), 12)
                tmpRow("OrderDate") = Microsoft.VisualBasic.Left(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 79, 8), False), 10)
                If tmpClientType = "I" Then
                    tmpRow("Status") = ""
                Else
                    tmpRow("Status") = ""
                End If
                tmpRow("SeriesId") = GetNumber(ReplyArr, Offset + 76, 4)
                ' A batch line matches when its field 6 equals the OrderId and its field 5 equals
                ' the TradeId. The new code is then taken from field 3 for Buy rows and field 4
                ' for Sell rows, mirroring how btnSubmit_Click writes them. Example:
                ' "501|10|123.45|NEWC|OLDC|77|ORD1|B" on a Buy row with TradeId 77 and OrderId
                ' ORD1 sets NewClientCode to NEWC. If several lines match, the last one wins.
                If Not String.IsNullOrEmpty(RectStr) Then
                    For j = 0 To tmpStrArr.Length - 1
                        tmpStrArr2 = tmpStrArr(j).Split("|")
                        ' Lines with fewer than seven fields, such as blank ones, are ignored.
                        If tmpStrArr2.Length >= 7 Then
                            If tmpStrArr2(6).ToString.Trim.Equals(tmpRow("OrderId").ToString.Trim) AndAlso tmpStrArr2(5).ToString.Trim.Equals(tmpRow("TradeId").ToString.Trim) Then
                                If GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Offset + FldReplyDet.OrderTimeStamp + 99, 1)) = "B" Then
                                    tmpRow("NewClientCode") = tmpStrArr2(3).ToString.Trim
                                Else
                                    tmpRow("NewClientCode") = tmpStrArr2(4).ToString.Trim
                                End If
                            End If
                        End If
                    Next
                End If

                ' StatusId 1 marks every freshly loaded row as pending.
                tmpRow("StatusId") = 1
                tmpTable.Rows.Add(tmpRow)
            End If
        Next

        ' Colours are set by walking the grid rows after the table is filled: rows reading Buy
        ' turn blue and every other row turns red.
        For Temp = 0 To MainGrid.Sheets(0).RowCount - 1
            If MainGrid.Sheets(0).Cells(Temp, 0).Text.Trim = "Buy" Then
                MainGrid.Sheets(0).Rows(Temp).ForeColor = Color.Blue
            Else
                MainGrid.Sheets(0).Rows(Temp).ForeColor = Color.Red
            End If
        Next
    End Sub


    ''' <summary>
    ''' Fetches the pending message from the route object. When it is type &amp;H645 and carries
    ''' PacketReplyId, 1569, in the 4 bytes at offset 24, it releases the refresh wait. The fetched
    ''' bytes are not kept here.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived

        Dim MsgType As String
        Dim RcvArr() As Byte
        MsgType = ""

        RcvArr = UMSRouteObj.Fetch

        If UMSType = &H645 And GetNumber(RcvArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Sends the trade book query and waits for the reply while keeping the UI responsive, then
    ''' decodes a successful reply into the grid. Both action buttons stay disabled for the whole
    ''' wait so that neither can start a second request.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False
        btnSubmit.Enabled = False

        Dim SendArr() As Byte = GetSendArr(PacketRequestId)
        Dim RcvArr() As Byte
        ' A Button in Me.Tag acts as a placeholder. The wait loop treats any array found there as
        ' a received chunk and puts a fresh placeholder back.
        Me.Tag = New Button

        ' SocketRcvArr is emptied before dispatch. After the wait, its contents, not the chunks
        ' collected in the loop, are what gets parsed.
        SocketRcvArr = New Byte() {}
        Dim DispatchedBytes As Integer = MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)

        Dim FetchedArr() As Byte
        ' A send shorter than the request counts as a transmission error, and no wait is started.
        If DispatchedBytes = SendArr.Length Then

            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trade Book Query Sent, Waiting for Reply !")

            ExitFlag = False

            Dim AppendedFirstTime As Boolean = False

            While ExitFlag = False
                If Me.Tag.GetType().IsArray Then
                    FetchedArr = Me.Tag
                    Me.Tag = New Button

                    ' Chunks are concatenated in arrival order. Example: chunks of 512 and 200
                    ' bytes give a 712-byte RcvArr, with the second copied in at index 512.
                    If AppendedFirstTime = False Then
                        ReDim Preserve RcvArr(FetchedArr.GetLength(0) - 1)
                        System.Array.Copy(FetchedArr, 0, RcvArr, 0, FetchedArr.GetLength(0))
                    Else
                        ReDim Preserve RcvArr(RcvArr.GetLength(0) + FetchedArr.GetLength(0) - 1)
                        System.Array.Copy(FetchedArr, 0, RcvArr, RcvArr.GetLength(0) - FetchedArr.GetLength(0), FetchedArr.GetLength(0))
                    End If

                    AppendedFirstTime = True

                    ' A collected length of exactly 72 bytes, the reply header size, also ends the
                    ' wait.
                    If RcvArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                End If
                ' DoEvents keeps the UI and event handlers running during the wait, which is how
                ' UMSArrived and FormClosing get the chance to set ExitFlag.
                Application.DoEvents()
            End While
            ' From here on, RcvArr refers to SocketRcvArr rather than to the chunks gathered
            ' above.
            RcvArr = SocketRcvArr
            ' NoReply is True when SocketRcvArr holds bytes. An empty buffer reports success
            ' without touching the grid.
            Dim NoReply As Boolean = IIf(RcvArr.Length = 0, False, True)
            ' The reply registration is removed after every wait, whatever the outcome.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If NoReply Then
                ' Only a reply that UpdateFBStatus judges successful is decoded, and ConfMainGrid
                ' then reapplies the column setup.
                If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then
                    FillGridData(RcvArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Trade Book Query Successfully Completed !")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Both buttons are re-enabled on every path, including a transmission error.
        btnRefresh.Enabled = True
        btnSubmit.Enabled = True
    End Sub

 
    ''' <summary>
    ''' Builds the report header from the member and trader codes plus the current date and time. It
    ''' then prints the selected block of cells, passing the selection's anchor and lead row and
    ''' column to pi as the range.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        If Serieswise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Serieswise) For ( " + Init.MemberCd + " - " + Init.TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + TimeOfDay + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Clientwise) For ( " + Init.MemberCd + " - " + Init.TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + TimeOfDay + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With

        ' A disposed printopts form is replaced with a new one before use.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' True means nothing is unsaved. MainGrid_EditChange clears it, btnSubmit_Click sets it, and
    ''' FormClosing prompts while it is False.
    ''' </summary>
    Dim SaveFlag As Boolean = True
    ''' <summary>
    ''' Rewrites today's batch file from scratch, one line per pending row that has a New Client.
    ''' The fields are SeriesId|Quantity|Price|buy-side client|sell-side client|TradeId|OrderId|side
    ''' letter. The new code takes the buy-side slot on Buy rows and the sell-side slot on Sell
    ''' rows. Example: a Sell row with Client OLDC and New Client NEWC gives
    ''' "...|OLDC|NEWC|77|ORD1|S".
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        btnSubmit.Enabled = False
        btnSubmit.Enabled = False
        Dim tmpRows As DataRow()

        Dim Temp As Integer
        ' Rows already accepted (StatusId 0) are left out, so the file is rebuilt from the
        ' pending rows that still carry a new client code.
        tmpRows = tmpTable.Select("StatusId <> 0")
        Dim tmpStr As String
        tmpStr = ""
        For Temp = 0 To tmpRows.Length - 1
            ' Rows with an empty New Client are left out, so clearing a code and submitting again
            ' removes its line.
            If Not String.IsNullOrEmpty(tmpRows(Temp)("NewClientCode").ToString.Trim) Then
                tmpStr &= tmpRows(Temp)("SeriesId").ToString & "|"
                tmpStr &= tmpRows(Temp)("Quantity").ToString & "|"
                tmpStr &= tmpRows(Temp)("Price").ToString & "|"
                If Mid(tmpRows(Temp)("BuySell").ToString, 1, 1) = "B" Then
                    tmpStr &= tmpRows(Temp)("NewClientCode").ToString & "|"
                    tmpStr &= tmpRows(Temp)("ClientCode").ToString & "|"
                Else
                    tmpStr &= tmpRows(Temp)("ClientCode").ToString & "|"
                    tmpStr &= tmpRows(Temp)("NewClientCode").ToString & "|"
                End If
                tmpStr &= tmpRows(Temp)("TradeId").ToString & "|"
                tmpStr &= tmpRows(Temp)("OrderId").ToString & "|"
                tmpStr &= Mid(tmpRows(Temp)("BuySell").ToString, 1, 1)
                tmpStr &= vbCrLf
            End If
        Next
        ' With append False, the file is replaced even when tmpStr is empty, which leaves an empty
        ' file.
        My.Computer.FileSystem.WriteAllText(PathStr + "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt", tmpStr, False)
        If Not String.IsNullOrEmpty(tmpStr) Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Submitted to Batch Successfully !")
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "No Error Rectification to submit !")
        End If
        btnSubmit.Enabled = True
        ' The file now matches the grid, so closing will not prompt.
        SaveFlag = True
    End Sub

    ''' <summary>
    ''' The first refresh runs from Shown, not Load, so the form is already visible while it waits.
    ''' </summary>
    Private Sub frmErrTradeBook_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Saves the batch file, then sends one add request, id 1225 with reply 1325, for each visible
    ''' pending row that has a New Client. It waits for each reply before sending the next. Accepted
    ''' rows get StatusId 0 and each reply's text goes into Status. If any row was accepted,
    ''' SaveToFile prunes the file and hides those rows.
    ''' </summary>
    Private Sub BtnSubmitAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubmitAll.Click


        Dim tmpSendArr() As Byte
        Dim SendArr() As Byte
        Dim DispatchedBytes As Integer
        Dim RcvArr() As Byte
        Dim OrgValue As Integer
        Dim tmpRows() As DataRow
        Dim IsUpdated As Boolean = False

        ' Writing the file first puts every pending correction on disk before any is sent, so
        ' SaveToFile has the lines it needs to remove for accepted rows.
        btnSubmit_Click(Nothing, Nothing)

        Dim Cnt As Integer
        With MainGrid.Sheets(0)
            For Cnt = 0 To .Rows.Count - 1
                ' Skips rows already accepted (StatusId 0), rows hidden by SaveToFile, and rows
                ' without a New Client.
                If .Cells(Cnt, cMainGrid.StatusId).Value <> 0 And .Rows(Cnt).Visible And .Cells(Cnt, cMainGrid.NewClient).Text.Trim <> String.Empty Then

                    ' Request layout after cSendArrOffset: series id at 0, quantity at 4, price in
                    ' hundredths at 8, then buy-side client at 12 and sell-side client at 24 (12
                    ' bytes each). Letter flags sit at 36 to 39, the side letter at 40, the trade
                    ' id at 41 and "A" at 45.
                    SendArr = GetSendArr(1225)

                    tmpSendArr = GetInt2ByteArr(.Cells(Cnt, cMainGrid.SeriesId).Value)
                    System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 0, 4)

                    tmpSendArr = GetInt2ByteArr(.Cells(Cnt, cMainGrid.Quantity).Value)
                    System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 4, 4)

                    ' Price is converted back to hundredths, so 123.45 becomes 12345. CInt rounds
                    ' away any further decimals.
                    OrgValue = CInt(.Cells(Cnt, cMainGrid.Price).Value * 100)
                    tmpSendArr = GetInt2ByteArr(OrgValue)
                    System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 8, 4)

                    SendArr(cSendArrOffset + 36) = Asc("N")
                    SendArr(cSendArrOffset + 37) = Asc("N")

                    ' As in the batch file, the new code fills the buy-side field on Buy rows and
                    ' the sell-side field on Sell rows.
                    If .Cells(Cnt, cMainGrid.BuySale).Text.Trim = "Buy" Then
                        ' Codes are padded to 12 characters and every space becomes NUL, so "AB12"
                        ' becomes AB12 followed by 8 NUL bytes. Exactly 12 bytes are copied.
                        tmpSendArr = System.Text.Encoding.UTF8.GetBytes(.Cells(Cnt, cMainGrid.NewClient).Text.PadRight(12).Replace(" ", vbNullChar))
                        System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 12, 12)

                        tmpSendArr = System.Text.Encoding.UTF8.GetBytes(.Cells(Cnt, cMainGrid.Client).Text.PadRight(12).Replace(" ", vbNullChar))
                        System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 24, 12)
                    Else
                        tmpSendArr = System.Text.Encoding.UTF8.GetBytes(.Cells(Cnt, cMainGrid.Client).Text.PadRight(12).Replace(" ", vbNullChar))
                        System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 12, 12)

                        tmpSendArr = System.Text.Encoding.UTF8.GetBytes(.Cells(Cnt, cMainGrid.NewClient).Text.PadRight(12).Replace(" ", vbNullChar))
                        System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 24, 12)
                    End If

                    SendArr(cSendArrOffset + 38) = Asc("n")
                    SendArr(cSendArrOffset + 39) = Asc("n")
                    ' The side letter is the first character of the Buy/Sell text, B or S.
                    SendArr(cSendArrOffset + 40) = Asc(Mid(.Cells(Cnt, cMainGrid.BuySale).Text, 1, 1))


                    tmpSendArr = GetInt2ByteArr(.Cells(Cnt, cMainGrid.TradeId).Value)
                    System.Array.Copy(tmpSendArr, 0, SendArr, cSendArrOffset + 41, 4)

                    SendArr(cSendArrOffset + 45) = Asc("A") 'Uses in add lob.

                    ' The request, and later its reply, are both appended to
                    ' Start.PostUMSFetchArr.
                    Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

                    ' The placeholder is reset before dispatch so that the wait below stops only
                    ' on a reply array.
                    Me.Tag = New Button
                    DispatchedBytes = MITAREN_MsgBridge.DispatchMsg(SendArr, 1225, 1325, Me, True, True)
                    If DispatchedBytes = SendArr.Length Then
                        BtnSubmitAll.Enabled = False
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        ' Waits until Me.Tag holds the reply array, or until the form closes.
                        ' BtnSubmitAll stays disabled during the wait, so it cannot be clicked
                        ' again.
                        While Me.Tag.GetType().IsArray = False And FormClosingFlag = False
                            Application.DoEvents()
                        End While
                        ' When the form is closing, the pending reply registration is dropped and
                        ' no further rows are sent. SaveToFile still runs for rows accepted before
                        ' the close.
                        If FormClosingFlag Then
                            MITAREN_MsgBridge.RemoveMsgNode(1325)
                            Exit For
                        End If
                        RcvArr = Me.Tag
                        Me.Tag = Nothing

                        Start.PostUMSFetchArr.CQ_Append(RcvArr, RcvArr.GetLength(0))

                        BtnSubmitAll.Enabled = True
                        ' Only a successful reply status marks the row as accepted; a rejected row
                        ' stays pending for a later attempt.
                        If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then

                            .Cells(Cnt, cMainGrid.StatusId).Text = 0
                            IsUpdated = True
                        End If
                        ' The reply text, 40 bytes from offset 12, is shown for both accepted and
                        ' rejected rows.
                        .Cells(Cnt, cMainGrid.Status).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(RcvArr, 12, 40))
                    Else
                        ' A failed send leaves this row pending, and the loop moves on to the next
                        ' row.
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If

                End If
            Next
        End With

        ' SaveToFile runs only when at least one row was accepted in this pass.
        If IsUpdated = True Then
            SaveToFile()
        End If
    End Sub

    ''' <summary>
    ''' Copies every batch line whose OrderId (field 6) does not belong to an accepted grid row into
    ''' tmp.seldarex, copies that over the batch file, then hides the accepted rows. Matching is on order
    ''' id and trade id (field 5), so only the accepted trade's line is removed.
    ''' </summary>
    Function SaveToFile()
        Dim MyFileRd As IO.StreamReader
        Dim MyFileSt As IO.StreamWriter
        Dim AllStr As String
        Dim Found As Boolean
        Dim MayTestNoArr() As String
        Dim Cnt As Integer
        Dim FName As String
        Dim MayTestNo As String

        Dim sb As New System.Text.StringBuilder()

        Cnt = 0

        ' Same daily file name as in FillGridData and btnSubmit_Click.
        FName = PathStr + "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
        If System.IO.File.Exists(FName) = True Then
            MyFileRd = New IO.StreamReader(FName)
            MyFileSt = New IO.StreamWriter(PathStr + "\tmp.seldarex", False)
            ' Each line needs at least seven fields, because field 6 is read without checking the
            ' length.
            AllStr = MyFileRd.ReadLine

            While Not AllStr Is Nothing
                MayTestNoArr = AllStr.Split("|")
                Found = False
                MayTestNo = MayTestNoArr(6)
                With MainGrid.Sheets(0)
                    For Cnt = 0 To .Rows.Count - 1
                        ' Column 14 is cMainGrid.OrderId. A line is dropped only when both ids
                        ' match a row whose StatusId is 0; a match on a pending row keeps the
                        ' line.
                        If MayTestNo = .Cells(Cnt, 14).Text AndAlso MayTestNoArr(5).Trim = .Cells(Cnt, cMainGrid.TradeId).Text.Trim Then
                            If Val(.Cells(Cnt, cMainGrid.StatusId).Text) = 0 Then
                                Found = True
                                Exit For
                            End If
                        End If
                    Next
                End With

                If Found = False Then
                    ' ReadLine has already stripped the line ending, and WriteLine adds a new one.
                    AllStr = Replace(AllStr, vbCrLf, "")
                    MyFileSt.WriteLine(AllStr)
                End If

                AllStr = MyFileRd.ReadLine
            End While
            ' Both streams are closed before CopyFile, so the batch file is no longer held open
            ' when it is overwritten.
            MyFileRd.Close()
            MyFileSt.Close()

            ' The batch file is replaced by the filtered copy; tmp.seldarex remains in PathStr
            ' afterwards.
            My.Computer.FileSystem.CopyFile(PathStr + "\tmp.seldarex", FName, True)
        End If

        ' Hiding accepted rows also keeps them out of later BtnSubmitAll_Click passes, which skip
        ' invisible rows.
        With MainGrid.Sheets(0)
            For Cnt = 0 To .RowCount - 1
                If Val(.Cells(Cnt, cMainGrid.StatusId).Text) = 0 Then
                    .Rows(Cnt).Visible = False
                End If
            Next
        End With

    End Function

    ''' <summary>
    ''' Toggles grouping through SetGrouping, then ConfMainGrid re-applies the column settings.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the clsCustColor scheme to the panels, labels, links and action buttons, then the
    ''' grid skin. It always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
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
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnSubmit.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSubmit.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
