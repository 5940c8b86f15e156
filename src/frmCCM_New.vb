' Loads the trader's trade book from the message bridge into a grid and lets the user type a new
' client code for each trade. Those changes are submitted two ways: as a daily pipe-delimited
' batch file, and as one client-code-modification request per trade. Refresh, which also runs when
' the form is first shown, sends request 3006 and spins in a DoEvents loop until the UMSArrived
' handler or form closing sets ExitFlag. FillGridData then decodes Init.SocketRcvArr into
' tmpTable, which is the grid's data source. The cMainGrid indices, the tmpTable column order
' built in Load and the byte-offset enums must stay in step, because grid cells are read by index
' and packets by fixed offset. Submit All writes the batch file, sends request 2025 for each
' eligible row and waits on Me.Tag for each reply; SaveToFile then strips the lines of accepted
' rows (StatusId 0) from the file and hides those rows.
Imports System.Text

Public Class frmCCM_New

    ''' <summary>
    ''' Grid column indices; each value equals the position of the matching column added to tmpTable
    ''' in Load, and TotCols (21) is the column count. Cells are addressed through these numbers, so
    ''' a column added or reordered in Load must be mirrored here and in ConfMainGrid's literal
    ''' indices.
    ''' </summary>
    Public Enum cMainGrid
        BuySale = 0
        TraderCd = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        Quantity = 7
        Price = 8
        ClientType = 9
        Client = 10
        NewClient = 11
        TradeId = 12
        TradeTime = 13
        OrderId = 14
        OrderType = 15
        OrderTime = 16
        OrderDate = 17
        Status = 18
        SeriesId = 19
        StatusId = 20
        TotCols = 21
    End Enum

    ''' <summary>
    ''' Route object registered for message type 1605 in Load and removed again on closing; its
    ''' UMSArrived event is what ends the refresh wait.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing table for the grid. FillGridData refills it, and both the batch file and the export
    ''' read from it rather than from the grid, so rows hidden in the grid are still included there.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Rebuilt from scratch by each CreateExportTable call, so it always reflects tmpTable at the
    ''' moment of export.
    ''' </summary>
    Dim tblExport As New DataTable
    ''' <summary>
    ''' Column index of the last cell entered; MainGrid_LeaveCell compares against it so lblSearch
    ''' is cleared only when the user moves to a different column, not to another row of the same
    ''' one.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Passed to SetExportFlagTrue to identify this form's export.
    ''' </summary>
    Dim FormName As String = "Client Code Modification - New"
    ''' <summary>
    ''' Clientwise and Serieswise choose the print header text in BtnPrint_Click; Serieswise wins
    ''' when both are set.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Loop guard for btnRefresh_Click: cleared just before the wait, then set either by the
    ''' matching 1605 arrival or by form closing.
    ''' </summary>
    Dim ExitFlag As Boolean

    ''' <summary>
    ''' Request and reply identifiers for the trade book query. The reply id is also the value
    ''' UMSRouteObj_UMSArrived matches at offset 24 and the node removed from the bridge after the
    ''' wait.
    ''' </summary>
    Dim PacketRequestId As Integer = 3006
    Dim PacketReplyId As Integer = 3506
    ''' <summary>
    ''' True means there are no unsubmitted New Client edits. MainGrid_EditChange clears it,
    ''' btnSubmit_Click sets it again, and closing prompts while it is False.
    ''' </summary>
    Dim SaveFlag As Boolean = True
    ''' <summary>
    ''' Index into SeriesArr for the record being decoded, set once per record in FillGridData.
    ''' </summary>
    Dim IdxSeriesArr As Integer

    ''' <summary>
    ''' Offset and width of the record count in the trade book reply; the first record's fields
    ''' begin right after it, at 230 + 2 = 232.
    ''' </summary>
    Public Enum eTradeReply
        TrdDetCount = 230
        TrdDetCount_Len = 2
        TotalLen = 2
    End Enum

    ''' <summary>
    ''' Field offsets for the first of four trade records in a reply packet. Each offset is the
    ''' previous one plus its width: TradeId 236 = ContractId 232 + 4, and OrderId 273 = ReasonId
    ''' 269 + 4. The last field ends at TrdSeqNo 343 + 4 = 347, giving 347 - 232 = 115 = TotalLen,
    ''' the record stride FillGridData uses.
    ''' </summary>
    Public Enum eTradeReplyDet
        ContractId = 232
        TradeId = 236
        Quantity = 261
        Price = 265
        ReasonId = 269
        OrderId = 273
        TimeStamp = 298
        OrderTimeStamp = 306
        ClientCode = 314
        ClientType = 339
        BuySellFlag = 340
        OrderType = 341
        Status = 342
        TrdSeqNo = 343
        ContractId_Len = 4
        TradeId_Len = 25
        Quantity_Len = 4
        Price_Len = 4
        ReasonId_Len = 4
        OrderId_Len = 25
        TimeStamp_Len = 8
        OrderTimeStamp_Len = 8
        ClientCode_Len = 25
        ClientType_Len = 1
        BuySellFlag_Len = 1
        OrderType_Len = 1
        Status_Len = 1
        TrdSeqNo_Len = 4
        TotalLen = 115
    End Enum

    ''' <summary>
    ''' Layout of the client code modification request (2025) built in BtnSubmitAll_Click. The
    ''' offsets chain the same way: 70 + 4 = 74, 74 + 25 = 99, 99 + 1 = 100, 100 + 25 = 125 and 125
    ''' + 25 = 150. CCMTimeTick is not written in this file.
    ''' </summary>
    Private Enum eCCMReq
        ContractId = 70
        TradeId = 74
        BSFlag = 99
        OldClientCode = 100
        NewClientCode = 125
        CCMTimeTick = 150
        ContractId_Len = 4
        TradeId_Len = 25
        BSFlag_Len = 1
        OldClientCode_Len = 25
        NewClientCode_Len = 25
        CCMTimeTick_Len = 8
    End Enum

    ''' <summary>
    ''' Layout of the trade book request (3006); btnRefresh_Click writes the four-byte value 0 at
    ''' offset 70, the same start offset the modification request uses for its ContractId.
    ''' </summary>
    Public Enum eTradeReq
        LastTrdSeqNo = 70
        LastTrdSeqNo_Len = 4
    End Enum
    ''' <summary>
    ''' Offers to write the batch file if New Client edits are pending, then ends any refresh wait
    ''' and unregisters the route added in Load. Setting ExitFlag here lets a btnRefresh_Click loop
    ''' still spinning under DoEvents fall through when the form goes away.
    ''' </summary>
    Private Sub frmErrTradeBook_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If SaveFlag = False Then
            Dim res As DialogResult
            res = MsgBox("Error Rectification not submited, Do you want to submit to batch?", MsgBoxStyle.YesNo)
            If res = MsgBoxResult.Yes Then
                ' Passes Nothing for sender and e; btnSubmit_Click reads neither, so the file is
                ' written exactly as from Submit All.
                btnSubmit_Click(Nothing, Nothing)
            End If
        End If
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    Private Sub frmErrTradeBook_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Key code 27 is Escape, which closes the form and so runs the pending-edit prompt in the
        ' closing handler.
        If e.KeyCode = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds tmpTable's 21 columns in cMainGrid order, binds it to the grid and registers the
    ''' route for type 1605. The data itself arrives only when the Shown handler runs the refresh.
    ''' </summary>
    Private Sub frmErrTradeBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()
        Dim col As DataColumn = New DataColumn
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        col = New DataColumn
        col.ColumnName = "BuySell"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 4
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Trader"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ProductCode"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "AssetCode"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        ' Maturity is the only DateTime column; the grid shows it through the dd MMM cell type set
        ' in ConfMainGrid.
        col = New DataColumn
        col.ColumnName = "Maturity"
        col.DataType = Type.GetType("System.DateTime")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "CallPut"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "StrikePrice"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 12
        tmpTable.Columns.Add(col)

        ' Quantity is Int32 and Price is Decimal; FillGridData stores the number read from the
        ' packet and the price already divided by the series' PriceDenom.
        col = New DataColumn
        col.ColumnName = "Quantity"
        col.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Price"
        col.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ClientType"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 15
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ClientCode"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "NewClientCode"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "TradeId"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "TradeTime"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrderId"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrderType"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrderTime"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrderDate"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Status"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 100
        tmpTable.Columns.Add(col)

        ' SeriesId holds the record's ContractId, and StatusId holds the submission state: 1 after
        ' loading, 0 once a modification is accepted. Both columns are hidden in the grid but
        ' still read from its cells.
        col = New DataColumn
        col.ColumnName = "SeriesId"
        col.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "StatusId"
        col.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        ' Binding comes before ConfMainGrid so the grid columns exist when the header, width,
        ' cell-type and lock settings are applied to them.
        MainGrid.Sheets(0).DataSource = tmpTable
        ' Allows auto-sort on every column; -1 stands for all columns.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)

        ConfMainGrid()
        ' Sorts on column 0, Buy/Sell.
        MainGrid.Sheets(0).AutoSortColumn(0)
        LastCol = 0
        MainGrid.Focus()
        MainGrid.Sheets(0).ActiveRowIndex = 0
        ' Puts the cursor on column 11, New Client, the only column ConfMainGrid leaves editable.
        MainGrid.Sheets(0).SetActiveCell(0, 11)
        Dim dr As DataRow
    End Sub
    ''' <summary>
    ''' Applies keyboard mapping, cell types, headers, widths and locks to sheet 0 by literal column
    ''' index. It runs again after each successful refresh and after each grouping change, so all
    ''' column setup belongs here.
    ''' </summary>
    Function ConfMainGrid()
        Dim DTComtadateCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim DTC1Cell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim DTC2Cell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim DTComtaTimeCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim QuantityCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim PriceCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim SPCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim Cell As New FarPoint.Win.Spread.CellType.TextCellType
        Dim Imap As New FarPoint.Win.Spread.InputMap
        ' Tab and Escape are mapped to no grid action while the grid or its editor has focus.
        Imap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        Imap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        Imap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        Imap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        DTComtadateCell.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DTComtadateCell.UserDefinedFormat = "HH:mm:ss"

        DTC1Cell.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DTC1Cell.UserDefinedFormat = "HH:mm:ss"

        DTC2Cell.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate

        DTComtaTimeCell.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        DTComtaTimeCell.UserDefinedFormat = "dd MMM"

        QuantityCell.DecimalPlaces = 4
        QuantityCell.MaximumValue = 9999999999.9999

        ' Column 7 (Quantity) gets PriceCell and column 8 (Price) gets SPCell. Quantities
        ' therefore show with 0 decimals up to 999999, and prices with 4 decimals up to
        ' 9999999999.9999.
        SPCell.DecimalPlaces = 4
        SPCell.MaximumValue = 9999999999.9999

        PriceCell.DecimalPlaces = 0
        PriceCell.MaximumValue = 999999

        ' New Client entries are limited to 11 characters and forced to upper case, which lets
        ' typed lowercase letters pass the A-Z/0-9 check in MainGrid_EditModeOff.
        Cell.MaxLength = 11
        Cell.CharacterCasing = CharacterCasing.Upper

        With MainGrid.Sheets(0)
            ' Buy Sell
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 68
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Trader Cd
            .ColumnHeader.Cells(0, 1).Text = "Trader"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 100
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Product Code
            .ColumnHeader.Cells(0, 2).Text = "Product Code"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).Width = 200
            .Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Underlying
            .ColumnHeader.Cells(0, 3).Text = "Underlying Code"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).Width = 200
            .Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Maturity
            .ColumnHeader.Cells(0, 4).Text = "Maturity"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).Width = 80
            .Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).CellType = DTComtaTimeCell

            ' Call Put
            .ColumnHeader.Cells(0, 5).Text = "Call/Put"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).Width = 50
            .Columns(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Strike Price
            .ColumnHeader.Cells(0, 6).Text = "Strike Price"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(6).Width = 95
            .Columns(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Quantity
            .ColumnHeader.Cells(0, 7).Text = "Quantity"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(7).Width = 75
            .Columns(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(7).CellType = PriceCell

            ' Price
            .ColumnHeader.Cells(0, 8).Text = "Price"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(8).Width = 95
            .Columns(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(8).CellType = SPCell

            ' Client Type
            .ColumnHeader.Cells(0, 9).Text = "Client Type"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(9).Width = 70
            .Columns(9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Client Code
            .ColumnHeader.Cells(0, 10).Text = "Client"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(10).Width = 250
            .Columns(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' New Client Code
            .ColumnHeader.Cells(0, 11).Text = "New Client"
            .ColumnHeader.Cells(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(11).Width = 250
            .Columns(11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(11).CellType = Cell

            'TradeId
            .ColumnHeader.Cells(0, 12).Text = "Trade ID"
            .ColumnHeader.Cells(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(12).Width = 250
            .Columns(12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Trade Time
            .ColumnHeader.Cells(0, 13).Text = "Trade Time"
            .ColumnHeader.Cells(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(13).Width = 100
            .Columns(13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Trade Time here and Order Time in column 16 show HH:mm:ss, while Order Date in
            ' column 17 uses the short date format.
            .Columns(13).CellType = DTComtadateCell

            'Order ID
            .ColumnHeader.Cells(0, 14).Text = "Order ID"
            .ColumnHeader.Cells(0, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(14).Width = 250
            .Columns(14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            'OrderType
            .ColumnHeader.Cells(0, 15).Text = "Order Type"
            .ColumnHeader.Cells(0, 15).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(15).Width = 85
            .Columns(15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center


            ' Order Time
            .ColumnHeader.Cells(0, 16).Text = "Order Time"
            .ColumnHeader.Cells(0, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(16).Width = 100
            .Columns(16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(16).CellType = DTC1Cell

            ' Order Date
            .ColumnHeader.Cells(0, 17).Text = "Order Date"
            .ColumnHeader.Cells(0, 17).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 17).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(17).Width = 100
            .Columns(17).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(17).CellType = DTC2Cell

            ' Status
            .ColumnHeader.Cells(0, 18).Text = "Status"
            .ColumnHeader.Cells(0, 18).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 18).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(18).Width = 100
            .Columns(18).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Series Id
            .ColumnHeader.Cells(0, 19).Text = ""
            .ColumnHeader.Cells(0, 19).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 19).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' SeriesId and StatusId stay in the data but are hidden. BtnSubmitAll_Click and
            ' SaveToFile still read them from the grid cells.
            .Columns(19).Width = 0
            .Columns(19).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(19).Visible = False

            'StatusId
            .ColumnHeader.Cells(0, 20).Text = "StatusId"
            .ColumnHeader.Cells(0, 20).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 20).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(20).Width = 15
            .Columns(20).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(20).Visible = False
        End With
        SetGridRow(MainGrid, 0)
        With MainGrid.Sheets(0)
            ' Columns 0 to 17 are locked except 11; Submit relies on this to recognise the
            ' editable New Client cell.
            .Columns(0).Locked = True
            .Columns(1).Locked = True
            .Columns(2).Locked = True
            .Columns(3).Locked = True
            .Columns(4).Locked = True
            .Columns(5).Locked = True
            .Columns(6).Locked = True
            .Columns(7).Locked = True
            .Columns(8).Locked = True
            .Columns(9).Locked = True
            .Columns(10).Locked = True
            .Columns(11).Locked = False
            .Columns(12).Locked = True
            .Columns(13).Locked = True
            .Columns(14).Locked = True
            .Columns(15).Locked = True
            .Columns(16).Locked = True
            .Columns(17).Locked = True
        End With
    End Function
    ''' <summary>
    ''' Any edit, in any column, marks the form as having unsubmitted changes.
    ''' </summary>
    Private Sub MainGrid_EditChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles MainGrid.EditChange
        If e.Column = 11 Then

        End If
        SaveFlag = False
    End Sub

    ''' <summary>
    ''' Validates a New Client value when editing ends in column 11. Anything other than ASCII A-Z
    ''' (65-90) or 0-9 (48-57) clears the cell, and so does a value equal to the row's current
    ''' client code. Example: "AB12" passes, while "AB 12" fails on the space (code 32). A cleared
    ''' cell is empty, which both btnSubmit_Click and BtnSubmitAll_Click skip.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff
        Dim NewClient As String = ""
        Dim bolval As Boolean = True

        If MainGrid.Sheets(0).ActiveColumnIndex = 11 Then
            'check enter value is only (Alphabet and number) , can't allow space and special characters 
            If Not String.IsNullOrEmpty(MainGrid.Sheets(0).ActiveCell.Value) Then
                NewClient = MainGrid.Sheets(0).ActiveCell.Value.ToString
                Dim ii As Integer
                For ii = 0 To NewClient.Length - 1
                    If Not ((Asc(NewClient.Substring(ii, 1)) >= 65 And Asc(NewClient.Substring(ii, 1)) <= 90) Or (Asc(NewClient.Substring(ii, 1)) >= 48 And Asc(NewClient.Substring(ii, 1)) <= 57)) Then
                        bolval = False
                        Exit For
                    End If
                Next
                If Not bolval Then
                    MainGrid.Sheets(0).ActiveCell.Value = ""
                    MsgBox("Client Code cannnot contain Space or Special Characters !")
                    Exit Sub
                End If
                '  check Client Code is not equal new client code
                If NewClient.Equals(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Client).Value) = True Then
                    MainGrid.Sheets(0).ActiveCell.Value = ""
                    MsgBox("Buy & Sell Client Codes cannot be same !", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the active cell is unlocked, which with ConfMainGrid's locks means
    ''' the New Client column; otherwise it returns the default False.
    ''' </summary>
    Function Submit(ByVal PassRow As Integer) As Boolean
        If MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, MainGrid.Sheets(0).ActiveColumnIndex).Locked = False Then
            Submit = True
        Else
            Exit Function
        End If


    End Function

    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
    End Sub
    ''' <summary>
    ''' Clears the search label only on a column change, so moving up or down within one column
    ''' keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link's own text holds the filter state: "Apply Filter" turns auto-filter on for every
    ''' column and relabels the link, and any other text turns it off.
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
    ''' Closing goes through the FormClosing handler, so pending edits still prompt.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds tblExport with 19 display-named columns and copies every tmpTable row into it,
    ''' leaving out SeriesId and StatusId. The column names here must equal the ColName rows in
    ''' MnuMark_Click. Always returns True.
    ''' </summary>
    Function CreateExportTable() As Boolean
        tblExport = New DataTable

        Dim col As DataColumn = New DataColumn
        col.ColumnName = "Buy/Sell"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 4
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Trader"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Product Code"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 20
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Underlying Code"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 20
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Maturity"
        col.DataType = Type.GetType("System.DateTime")
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Call/Put"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Strike Price"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 12
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Quantity"
        col.DataType = Type.GetType("System.Int32")
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Price"
        col.DataType = Type.GetType("System.Decimal")
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Client Type"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 15
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Client"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "New Client"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Trade ID"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Trade Time"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Order ID"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 25
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Order Type"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Order Time"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Order Date"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Status"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 100
        tblExport.Columns.Add(col)

        Dim dr As DataRow
        ' Copies from tmpTable, not the grid, so rows hidden after acceptance or by a grid filter
        ' are still exported.
        For Each tmpdr As DataRow In tmpTable.Rows
            dr = tblExport.NewRow

            dr("Buy/Sell") = tmpdr("BuySell")
            dr("Trader") = tmpdr("Trader")
            dr("Product Code") = tmpdr("ProductCode")
            dr("Underlying Code") = tmpdr("AssetCode")
            dr("Maturity") = tmpdr("Maturity")
            dr("Call/Put") = tmpdr("CallPut")
            dr("Strike Price") = tmpdr("StrikePrice")
            dr("Quantity") = tmpdr("Quantity")
            dr("Price") = tmpdr("Price")
            dr("Client Type") = tmpdr("ClientType")
            dr("Client") = tmpdr("ClientCode")
            dr("New Client") = tmpdr("NewClientCode")
            dr("Trade ID") = tmpdr("TradeId")
            dr("Trade Time") = tmpdr("TradeTime")
            dr("Order ID") = tmpdr("OrderId")
            dr("Order Type") = tmpdr("OrderType")
            dr("Order Time") = tmpdr("OrderTime")
            dr("Order Date") = tmpdr("OrderDate")
            dr("Status") = tmpdr("Status")
            tblExport.Rows.Add(dr)
        Next
        Return True
    End Function


    ''' <summary>
    ''' Shared handler for six export menu items; sender is forwarded so SetExportFlagTrue receives
    ''' the clicked item. It first refreshes tblExport, then builds tblHeader: a blank-named column
    ''' plus one ColName row per export column, in the same order as CreateExportTable.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim i As Integer
        Dim frm As New frmExport
        Dim col As DataColumn = New DataColumn
        Dim dr As DataRow
        Dim tblHeader As New DataTable

        CreateExportTable()

        col = New DataColumn
        col.ColumnName = " "
        tblHeader.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 50
        tblHeader.Columns.Add(col)

        dr = tblHeader.NewRow
        dr("ColName") = "Buy/Sell"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Trader"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Product Code"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Underlying Code"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Maturity"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Call/Put"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Strike Price"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Quantity"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Price"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Client Type"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Client"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "New Client"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Trade ID"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Trade Time"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Order ID"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Order Type"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Order Time"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Order Date"
        tblHeader.Rows.Add(dr)

        dr = tblHeader.NewRow
        dr("ColName") = "Status"
        tblHeader.Rows.Add(dr)

        '   Export to xl only checked columns
        Call SetExportFlagTrue(sender, FormName, tblHeader, tblExport)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Decodes the concatenated reply packets into tmpTable rows. Records are packed four per
    ''' packet at 115 bytes each, so record i (counting from 1) sits in packet Row = Int((i - 1) /
    ''' 4) at slot i - Row * 4 - 1. A field is then at Row * RepPacketSize_New + slot * 115 + field
    ''' offset. Example: i = 6 gives Row 1 and slot 1, so its ContractId is at RepPacketSize_New +
    ''' 115 + 232.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim i, cnt, Row, LastTrdSeqNo As Integer
        Dim col As DataColumn = New DataColumn
        Dim dr As DataRow
        Dim tmpistr As String
        tmpTable.Rows.Clear()
        ' cnt is the record count GetDLRows_New returns for the count field at offset 230; the
        ' loop spreads it across as many packets as it needs.
        cnt = GetDLRows_New(ReplyArr, eTradeReply.TrdDetCount)
        tmpTable.Rows.Clear()
        For i = 1 To cnt
            Row = Int((i - 1) / 4)
            tmpistr = ""
            If Not (((Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.ClientType, eTradeReplyDet.ClientType_Len) = "O") Or (Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.ClientType, eTradeReplyDet.ClientType_Len) = "I"))) Then

                ' The record's ContractId, held in LastTrdSeqNo, picks the SeriesArr entry that
                ' supplies product, asset, expiry, option fields and the price denominator.
                LastTrdSeqNo = CInt(GetNumber(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.ContractId, eTradeReplyDet.ContractId_Len).ToString)
                IdxSeriesArr = FindSeriesArrIndex(LastTrdSeqNo)
                Dim tmpStr = ""

                dr = tmpTable.NewRow

                ' Any flag other than B is shown as Sell.
                dr("BuySell") = IIf(Encoding.UTF8.GetString(ReplyArr, (Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.BuySellFlag), eTradeReplyDet.BuySellFlag_Len) = "B", "Buy", "Sell")
                ' Trader comes from TraderCd, not from the record.
                dr("Trader") = TraderCd
                dr("ProductCode") = SeriesArr(IdxSeriesArr).ProdCode
                dr("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
                dr("Maturity") = SeriesArr(IdxSeriesArr).SeriesExpDate
                ' Call/Put and strike are filled only for ProdType CO; the strike is divided by
                ' 100 and shown with two decimals, e.g. 12350 becomes "123.50".
                If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    dr("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    dr("StrikePrice") = Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
                End If
                dr("Quantity") = GetNumber(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.Quantity, eTradeReplyDet.Quantity_Len)
                ' Price is the raw number divided by the series' PriceDenom, e.g. 24575 with a
                ' denominator of 100 gives 245.75.
                dr("Price") = GetNumberBoth(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.Price, eTradeReplyDet.Price_Len) / SeriesArr(IdxSeriesArr).PriceDenom
                tmpistr = Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.ClientType, eTradeReplyDet.ClientType_Len)
                If tmpistr = "N" Then
                    dr("ClientType") = "Normal"
                ElseIf tmpistr = "O" Then
                    dr("ClientType") = "OWN"
                ElseIf tmpistr = "I" Then
                    dr("ClientType") = "Institutional"
                End If
                dr("ClientCode") = Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.ClientCode, eTradeReplyDet.ClientCode_Len).Trim
                dr("TradeId") = Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.TradeId, eTradeReplyDet.TradeId_Len).Trim
                ' TradeTime keeps characters 12 to 19 of GetTimeStr's text. OrderTime keeps the
                ' same span of the order stamp, and OrderDate keeps its first 10 characters.
                dr("TradeTime") = Mid(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.TimeStamp, eTradeReplyDet.TimeStamp_Len), False), 12, 8)
                dr("OrderId") = Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.OrderId, eTradeReplyDet.OrderId_Len).Trim
                tmpStr = Encoding.UTF8.GetString(ReplyArr, (Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.OrderType), eTradeReplyDet.OrderType_Len)
                dr("OrderType") = GetOrderTypeName(tmpStr, False)
                dr("OrderTime") = Mid(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.OrderTimeStamp, eTradeReplyDet.OrderTimeStamp_Len), False), 12, 8)
                dr("OrderDate") = Mid(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.OrderTimeStamp, eTradeReplyDet.OrderTimeStamp_Len), False), 1, 10)
                If tmpistr = "I" Then
                    dr("Status") = ""
                Else
                    dr("Status") = ""
                End If

                ' SeriesId stores the ContractId, which BtnSubmitAll_Click sends back as the
                ' request's ContractId and btnSubmit_Click writes as the batch line's first field.
                ' StatusId 1 marks the row as eligible for submission.
                dr("SeriesId") = GetNumber(ReplyArr, Row * Init.RepPacketSize_New + ((i - (Row * 4) - 1) * 115) + eTradeReplyDet.ContractId, eTradeReplyDet.ContractId_Len).ToString
                dr("StatusId") = 1

                tmpTable.Rows.Add(dr)
            End If
        Next
        ' Colours rows after binding by the text in column 0: Buy rows blue, every other row red.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            If MainGrid.Sheets(0).Cells(i, 0).Text.Trim = "Buy" Then
                MainGrid.Sheets(0).Rows(i).ForeColor = Color.Blue
            Else
                MainGrid.Sheets(0).Rows(i).ForeColor = Color.Red
            End If
        Next
    End Sub


    ''' <summary>
    ''' Every arrival is fetched, but only type 1605 whose four-byte number at offset 24 equals
    ''' PacketReplyId (3506) ends the refresh wait.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmpReplyArr() As Byte
        Dim sImsg As String = ""
        tmpReplyArr = UMSRouteObj.Fetch()

        If UMSType = 1605 And GetNumber(tmpReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Sends the trade book query, blocks in a DoEvents loop until ExitFlag is set, then decodes
    ''' the reply. The button is disabled for the duration so a second click cannot re-enter the
    ''' loop.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False
        Dim SendArr() As Byte = GetSendArr_New(PacketRequestId)
        Dim ArrInt2Byte As Byte() = GetInt2ByteArr(0)

        Array.Copy(ArrInt2Byte, 0, SendArr, eTradeReq.LastTrdSeqNo, eTradeReq.LastTrdSeqNo_Len)

        ' Me.Tag holds a Button as a sentinel. The loop treats Tag becoming an array as a reply
        ' chunk and resets Tag to a new Button to await the next one.
        Dim TmpBtn As New Button
        Me.Tag = TmpBtn
        ' Init.SocketRcvArr is emptied before dispatch, so an empty buffer after the wait means no
        ' reply data arrived.
        ReDim Init.SocketRcvArr(-1)
        Dim intsentData As Integer = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        Dim RcvArr() As Byte
        ' DispatchMsg's return is compared with the request length; any other count is reported as
        ' a transmission error and no wait happens.
        If intsentData = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trade Book Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RepCompFlag As Boolean = False
            ' The loop ends only through ExitFlag. Chunks are appended in arrival order: the first
            ' sizes RcvArr to itself, and each later chunk grows it and is copied to its end.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    ArrInt2Byte = CType(Me.Tag, Array)
                    Me.Tag = New Button
                    If RepCompFlag = False Then
                        ReDim Preserve RcvArr(ArrInt2Byte.GetLength(0) - 1)
                        Array.Copy(ArrInt2Byte, 0, RcvArr, 0, ArrInt2Byte.GetLength(0))
                    Else
                        ' Example: a first chunk of 300 bytes sizes RcvArr to 300, then a second
                        ' of 200 grows it to 500 and fills offsets 300 to 499.
                        ReDim Preserve RcvArr(RcvArr.GetLength(0) + ArrInt2Byte.GetLength(0) - 1)
                        Array.Copy(ArrInt2Byte, 0, RcvArr, RcvArr.GetLength(0) - ArrInt2Byte.GetLength(0), ArrInt2Byte.GetLength(0))
                    End If
                    RepCompFlag = True
                End If
                Application.DoEvents()
            End While
            RcvArr = Init.SocketRcvArr

            ' An empty buffer is reported as a completed query and leaves the grid as it was. With
            ' data, the grid is refilled only when the reply status reports success, and
            ' ConfMainGrid then reapplies the column setup.
            RepCompFlag = IIf(RcvArr.Length = 0, False, True)
            ' The pending reply node for 3506 is removed from the bridge whether or not data
            ' arrived.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If RepCompFlag Then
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
        btnRefresh.Enabled = True
    End Sub



    ''' <summary>
    ''' Builds the report header from the Serieswise or Clientwise flag, the member and trader codes
    ''' and the current date and time, then prints the current selection of the active sheet. If
    ''' neither flag is set, the previous RepHeaderStr is reused. The /fn, /fz and similar sequences
    ''' are FarPoint header codes for font and layout.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If Serieswise = True Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Serieswise) For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise = True Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Clientwise) For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        ' Anchor and lead of the selection set the printed column and row range.
        pi.ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
        pi.ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
        pi.RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
        pi.RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow

        pi.Header = RepHeaderStr

        ' A disposed options form is replaced before use.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)

    End Sub

    ''' <summary>
    ''' Writes one pipe-delimited line per tmpTable row that has a New Client code into
    ''' BatchERT_Daily_&lt;day&gt;_&lt;month&gt;_&lt;year&gt;.txt under PathStr, replacing the
    ''' file's contents; day and month carry no zero padding. The fields are SeriesId, Quantity,
    ''' Price, two client codes, TradeId, OrderId and the B/S letter, so OrderId lands at index 6,
    ''' where SaveToFile matches.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim drs() As DataRow
        Dim strline, Passbackup As String
        Dim i As Integer
        Passbackup = ""

        drs = tmpTable.Select()

        Passbackup = ""
        For i = 0 To drs.Length - 1
            If Not String.IsNullOrEmpty(drs(i)("NewClientCode").ToString.Trim) Then
                strline = ""
                strline = strline & drs(i)("SeriesId").ToString & "|"
                strline = strline & drs(i)("Quantity").ToString & "|"
                strline = strline & drs(i)("Price").ToString & "|"

                ' For a buy the new code goes in the fourth field and the old one in the fifth; a
                ' sell reverses them. Example: a buy of 50 on series 101 at 12.5 moved from XYZ9
                ' to ABC1, trade T1, order O1, gives 101|50|12.5|ABC1|XYZ9|T1|O1|B.
                If Mid(drs(i)("BuySell").ToString, 1, 1) = "B" Then
                    strline = strline & drs(i)("NewClientCode").ToString & "|"
                    strline = strline & drs(i)("ClientCode").ToString & "|"
                Else
                    strline = strline & drs(i)("ClientCode").ToString & "|"
                    strline = strline & drs(i)("NewClientCode").ToString & "|"
                End If
                strline = strline & drs(i)("TradeId").ToString & "|"
                strline = strline & drs(i)("OrderId").ToString & "|"
                strline = strline & Mid(drs(i)("BuySell").ToString, 1, 1)
                strline = strline & vbCrLf
                Passbackup = Passbackup & strline
            End If
        Next

        ' The file is written even when no row qualifies, leaving it empty. BtnSubmitAll_Click
        ' runs this write before its requests so SaveToFile has a current file to prune.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & "BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt", Passbackup, False)

        If Not String.IsNullOrEmpty(Passbackup) Then
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Err. Rect. Submitted to Batch Successfully !")
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "No Error Rectification to submit !")
        End If
        ' Clears the pending-edit state so closing no longer prompts.
        SaveFlag = True
    End Sub

    ''' <summary>
    ''' Loads the trade book as soon as the form first appears.
    ''' </summary>
    Private Sub frmErrTradeBook_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Writes the batch file, then sends one modification request (2025) per eligible grid row,
    ''' waiting for each reply before the next. A row qualifies when it is visible, its StatusId is
    ''' 1, and its New Client is non-blank and not OWN. Accepted rows get StatusId 0, and if any
    ''' were accepted SaveToFile prunes their batch lines and hides them.
    ''' </summary>
    Private Sub BtnSubmitAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubmitAll.Click

        Dim SendArr() As Byte
        Dim ArrInt2Byte As Byte()
        Dim i, intsentData As Integer
        Dim tmpArr() As Byte
        Dim Cnt As Integer
        Dim updatedt As DataRow()
        ' Set when any reply succeeds; decides whether SaveToFile runs at the end.
        Dim btnok As Boolean = False
        ' Runs first so that every row with a New Client code has its line in the batch file
        ' before any acceptance removes some of them.
        btnSubmit_Click(Nothing, Nothing)
        Dim StatusId As Integer
        With MainGrid.Sheets(0)

            For i = 0 To .Rows.Count - 1

                ' Hidden rows are passed over, so rows already accepted and hidden by SaveToFile,
                ' or filtered out, are not resent.
                If .Cells(i, cMainGrid.StatusId).Value <> 0 And .Rows(i).Visible = True And .Cells(i, cMainGrid.NewClient).Text.Trim <> String.Empty And .Cells(i, cMainGrid.NewClient).Text.Trim.ToUpper <> "OWN" And Val(.Cells(i, cMainGrid.StatusId).Text) = 1 Then


                    SendArr = GetSendArr_New(2025)
                    ' The hidden SeriesId cell, holding the record's ContractId, fills the
                    ' four-byte ContractId field.
                    ArrInt2Byte = GetInt2ByteArr(CInt(.Cells(i, cMainGrid.SeriesId).Value))

                    Array.Copy(ArrInt2Byte, 0, SendArr, eCCMReq.ContractId, eCCMReq.ContractId_Len)

                    ' Text fields are copied at their own byte length, without padding: trade id
                    ' at 74, old client at 100 and new client at 125.
                    ArrInt2Byte = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cMainGrid.TradeId).Text.Trim())
                    Array.Copy(ArrInt2Byte, 0, SendArr, eCCMReq.TradeId, ArrInt2Byte.Length)

                    ' BSFlag is the ASCII code of the first letter of Buy or Sell: 66 for B, 83
                    ' for S.
                    SendArr(eCCMReq.BSFlag) = Asc(Mid(.Cells(i, cMainGrid.BuySale).Text, 1, 1))

                    ArrInt2Byte = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cMainGrid.Client).Text.Trim)
                    Array.Copy(ArrInt2Byte, 0, SendArr, eCCMReq.OldClientCode, ArrInt2Byte.Length)

                    ArrInt2Byte = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cMainGrid.NewClient).Text.Trim)
                    Array.Copy(ArrInt2Byte, 0, SendArr, eCCMReq.NewClientCode, ArrInt2Byte.Length)

                    ' The request is appended to My.Forms.Start.PostUMSFetchArr before dispatch,
                    ' and the reply is appended the same way once it arrives.
                    My.Forms.Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

                    ' Me.Tag again holds a Button sentinel. Only an array appearing in Tag ends
                    ' the wait below; ExitFlag plays no part here.
                    Dim TmpBtn As New Button
                    Me.Tag = TmpBtn
                    intsentData = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 2025, 2525, Me, True, True)

                    If intsentData = SendArr.Length Then
                        ' The button stays disabled while this row's reply is awaited, so a second
                        ' click cannot start another pass.
                        BtnSubmitAll.Enabled = False
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Client Code Modification Request Sent!, Waiting for Reply ....")
                        While Me.Tag.GetType.IsArray = False
                            Application.DoEvents()
                        End While

                        tmpArr = CType(Me.Tag, Array)
                        Me.Tag = Nothing
                        My.Forms.Start.PostUMSFetchArr.CQ_Append(tmpArr, tmpArr.GetLength(0))
                        BtnSubmitAll.Enabled = True

                        ' Only a reply that UpdateFBStatus reports as success changes StatusId and
                        ' sets btnok.
                        If UpdateFBStatus(lblReplyImage, lblReplyText, tmpArr) = eFBStatus.eFBStatus_Success Then
                            ' StatusId 0 marks the row as accepted: SaveToFile drops its batch
                            ' line and hides it, and later passes skip it.
                            .Cells(i, cMainGrid.StatusId).Text = 0
                            btnok = True

                        End If
                        ' The Status column shows the reply text (150 bytes from offset 63, less
                        ' their padding), whatever the reply result.
                        .Cells(i, cMainGrid.Status).Text = System.Text.Encoding.UTF8.GetString(tmpArr, 63, 150).Trim
                    Else
                        ' A failed send leaves the row's StatusId at 1, so the next Submit All
                        ' tries it again.
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                End If

            Next

        End With
        ' Pruning runs once after all rows have been sent, not after each reply.
        If btnok Then SaveToFile()
    End Sub
    ''' <summary>
    ''' This rewrites the daily batch file through tmp.seldarex. A line is dropped when its seventh field
    ''' (index 6, the OrderId position in the batch line) matches a grid row whose StatusId is 0. A
    ''' line with fewer than seven fields raises an error at the split index.
    ''' </summary>
    Function SaveToFile()
        Dim sr As System.IO.StreamReader
        Dim sw As System.IO.StreamWriter
        Dim InputTradeNo As String
        Dim i As Integer = 0
        Dim foundflg As Boolean
        Dim sb As New System.Text.StringBuilder

        ' Uses the same file name btnSubmit_Click builds, so the two must change together. When
        ' today's file is missing no file is touched, but accepted rows are still hidden below.
        Dim filename As String = PathStr & "\" & "BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
        If IO.File.Exists(filename) Then
            sr = New IO.StreamReader(filename)
            ' The rewrite goes to tmp.seldarex under PathStr and is copied back over the batch
            ' file only after both streams close.
            sw = New IO.StreamWriter(PathStr & "\" & "tmp.seldarex", False)
            Dim line As String = sr.ReadLine
            Dim temparr As String()
            While Not line Is Nothing
                temparr = line.Split("|"c)
                foundflg = False

                InputTradeNo = temparr(6)
                With MainGrid.Sheets(0)

                    For i = 0 To .Rows.Count - 1
                        ' Matching is by exact text against every grid row's OrderId. When several
                        ' rows share an OrderId and one is accepted, every line carrying that
                        ' OrderId is dropped.
                        If InputTradeNo = .Cells(i, cMainGrid.OrderId).Text Then
                            If Val(.Cells(i, cMainGrid.StatusId).Text) = 0 Then
                                foundflg = True
                                Exit For
                            End If
                        End If
                    Next
                    If foundflg = False Then
                        line = Replace(line, vbCrLf, "")
                        sw.WriteLine(line)
                    End If
                End With

                line = sr.ReadLine

            End While

            ' Both streams are closed before the copy, so the temp file is complete when it
            ' overwrites the batch file; the temp file stays in place afterwards.
            sr.Close()
            sw.Close()

            My.Computer.FileSystem.CopyFile(PathStr & "\" & "tmp.seldarex", filename, True)

        End If

        ' Hides every row whose StatusId text evaluates to 0 under Val; rows loaded by
        ' FillGridData start at 1.
        With MainGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                If Val(.Cells(i, cMainGrid.StatusId).Text) = 0 Then
                    .Rows(i).Visible = False
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Grouping changes the grid layout, so ConfMainGrid reapplies the column setup afterwards.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        Call ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Reapplies the chosen grouping policy to the grid whenever the selection changes.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the clsCustColor theme to the form's panels, labels, links, buttons and grid; always
    ''' returns True.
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
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function

End Class
