' Shows returned delivery-contract orders in a FarPoint grid. The orders are fetched through a
' message bridge and cached in a pipe-delimited text file. A refresh sends a request packet and
' polls with DoEvents until the reply is complete. saveRetOrd then decodes each fixed-size reply
' record into one line of the file, and nFillGridData rebuilds the bound DataTable from that file
' and looks up the series symbols. The Shown event runs only the file-to-grid half, so the last
' saved result appears without a new query. ExitFlag and FormClosingFlag are shared by the polling
' loop, the UMS arrival handler and FormClosing, so closing the form ends a pending wait.
Imports System.IO

Public Class frmReturnedOrdersDC

    ''' <summary>
    ''' Receives UMS messages for this form. Load registers it for type 1605 and adds it to the
    ''' bridge's route list, FormClosing takes it off that list, and its UMSArrived event can end a
    ''' pending refresh.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Bound as the grid's data source in Load. Its 24 columns are added in the same order as
    ''' cMainGrid, so a sheet column index is also a tmpTable column index, and the keyboard search
    ''' depends on that.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column that the incremental search prefix in lblSearch belongs to. When the active cell
    ''' moves to another column, MainGrid_LeaveCell clears the prefix and updates this value.
    ''' </summary>
    Dim LastCol As Integer

    Dim tmpMastCode As String

    Dim FormName As String = "Returned Orders (Delivery Contracts)"
    ''' <summary>
    ''' Report title passed to the export routine together with the column captions and tmpTable.
    ''' </summary>
    Dim FormName_Report As String = "Returned Orders For Delivery Contract"

    ''' <summary>
    ''' These pick which header text BtnPrint_Click builds. Nothing in this class assigns them, and
    ''' Serieswise is checked first if both are True.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean

    ''' <summary>
    ''' Ends the refresh polling loop when True. The loop sets it itself once the gathered reply
    ''' reaches FldReply.TotSize bytes, UMSArrived sets it on a matching reply id, and FormClosing
    ''' sets it.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Set only by FormClosing. After the poll loop ends, it tells btnRefresh_Click to drop the
    ''' pending reply node and return without touching the file, the grid or the Refresh button.
    ''' </summary>
    Dim FormClosingFlag As Boolean
    ''' <summary>
    ''' Id sent with the query. The bridge is told to expect PacketReplyId back, and UMSArrived
    ''' compares the number at reply byte 24 against PacketReplyId.
    ''' </summary>
    Dim PacketRequestId As Integer = 5002
    Dim PacketReplyId As Integer = 5502

    ''' <summary>
    ''' Both flags are set here so that a refresh still waiting in its DoEvents loop stops looping
    ''' and then returns early. The route object is taken off the bridge's list, undoing the Add in
    ''' Load. getFormPosition is the counterpart of setFormPosition in Load.
    ''' </summary>
    Private Sub frmReturnedOrdersDC_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Escape closes the form. frmReturnedOrdersDC_KeyUp handles Escape the same way.
    ''' </summary>
    Private Sub frmReturnedOrdersDC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores the position, applies colours, registers for UMS type 1605 and builds the 24-column
    ''' DataTable the grid is bound to. No rows are loaded here; the Shown event fills them from the
    ''' saved file.
    ''' </summary>
    Private Sub frmReturnedOrdersDC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        Call SetColor()

        Dim tblColumn As DataColumn = New DataColumn

        ' UMSArrived acts only on this same type 1605, so the two numbers must change together.
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' From here the columns are added in cMainGrid order. Position, not name, links them:
        ' DataTable column 4 "ReturnedQuantity" is cMainGrid.PendingQty and column 13 "Time" is
        ' cMainGrid.OrderTime.
        tblColumn = New DataColumn
        tblColumn.ColumnName = "SelFlag"
        tblColumn.DataType = System.Type.GetType("System.Boolean")
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "BuySell"
        tblColumn.DataType = System.Type.GetType("System.String")
        ' MaxLength 4 is enough for the "Buy" and "Sell" strings nFillGridData stores here; a
        ' longer string value would make the row assignment throw.
        tblColumn.MaxLength = 4
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "DCSymbol"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 40
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "FCSymbol"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 40
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "ReturnedQuantity"
        tblColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "Price"
        tblColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "Protection"
        tblColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "Retention"
        tblColumn.DataType = System.Type.GetType("System.String")
        ' Three characters, matching the 3 bytes saveRetOrd reads for this field before trimming.
        tblColumn.MaxLength = 3
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "Days"
        tblColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "OrderId"
        tblColumn.DataType = System.Type.GetType("System.String")
        ' 25 characters, the same width saveRetOrd reads for the order id.
        tblColumn.MaxLength = 25
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "OrderType"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 10
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "ClientType"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 15
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "ClientCode"
        tblColumn.DataType = System.Type.GetType("System.String")
        ' 25 characters, matching the 25-byte client code field saveRetOrd decodes.
        tblColumn.MaxLength = 25
        tmpTable.Columns.Add(tblColumn)
        tblColumn = New DataColumn
        tblColumn.ColumnName = "Time"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 10
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn

        tblColumn.ColumnName = "ReasonId"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 100
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn

        tblColumn.ColumnName = "Status"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 40
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        ' Filled with -1 by nFillGridData and shown in a hidden, zero-width grid column.
        tblColumn.ColumnName = "ReplyCode"
        tblColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "SeriesCode"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 20
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "FSeriesCode"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 20
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "ReasonCode"
        tblColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "NOrderId"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 25
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "RRFlag"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 1
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "NOrderDate"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 10
        tmpTable.Columns.Add(tblColumn)

        tblColumn = New DataColumn
        tblColumn.ColumnName = "NOrderTime"
        tblColumn.DataType = System.Type.GetType("System.String")
        tblColumn.MaxLength = 8
        tmpTable.Columns.Add(tblColumn)

        ' After binding, the sheet's columns follow tmpTable. ConfMainGrid, called below, relies
        ' on this to style them by cMainGrid index.
        MainGrid.Sheets(0).DataSource = tmpTable

        ' Passing -1 enables auto-sort on every column. Because the view can be sorted,
        ' nFillGridData maps each view row to its model row when it colours rows.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' The initial sort is on column 0, the hidden SelFlag checkbox column.
        MainGrid.Sheets(0).AutoSortColumn(0)

        ' Runs after binding so the headers and cell types apply to the bound columns.
        Call ConfMainGrid()
        ' Starts the search prefix tracking at column 0, the same column the view is sorted on.
        LastCol = 0

    End Sub

#Region "Configure Grid"
    ''' <summary>
    ''' Byte offsets in the reply header. Only TotSize is read in this file, as the gathered byte
    ''' count at which the refresh loop stops collecting chunks.
    ''' </summary>
    Enum FldReply As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        OrderCount = 68
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' Per-record offsets with a TotSize of 65. saveRetOrd reads record fields through its own
    ''' literal offsets and its 121-byte stride, not through this enum.
    ''' </summary>
    Enum FldReplyDet As Integer
        SeriresId = 0
        OrgOrdQty = 4
        RetQuantity = 8
        Price = 12
        ReasonId = 16
        NoOfDays = 20
        ClientType = 22
        ByeSellFlag = 23
        TransactType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        TimeStamp = 57
        TotSize = 65

    End Enum
    ''' <summary>
    ''' Sheet column indices, one for each tmpTable column and in the same order. Some names differ
    ''' (BuySale, PendingQty, OrderTime), but the positions must agree.
    ''' </summary>
    Enum cMainGrid As Integer
        SelFlag = 0
        BuySale
        DCSymbol
        FCSymbol
        PendingQty
        Price
        Protection
        Retention
        Days
        OrderId
        OrderType
        ClientType
        ClientCode
        OrderTime
        ReasonId
        Status
        ReplyCode
        SeriesCode
        FSeriesCode
        ReasonCode
        NOrderId
        RRFlag
        NOrderDate
        NOrderTime

        TotCols = 27
    End Enum
    ''' <summary>
    ''' Sets header text, widths, alignment, cell types and visibility on the bound sheet. It is
    ''' called again after every refill, refresh and grouping change, so these settings are
    ''' reapplied whenever the data or layout has been rebuilt.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim celltypedatetime As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim celltypenumber As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim celltypeDecimal As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim celltypeint As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim celltypeprotection As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim celltypedays As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim celltytimestamp As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim celltypechk As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim mymap As New FarPoint.Win.Spread.InputMap()
        ' Within the grid's focus scope, Tab is mapped to no action, so it does not move the
        ' active cell.
        mymap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        mymap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        celltytimestamp.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        celltytimestamp.UserDefinedFormat = "HH:mm:ss"
        celltypedatetime.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        celltypedatetime.UserDefinedFormat = "dd MMM"

        celltypenumber.DecimalPlaces = 2
        celltypenumber.MaximumValue = 999999999999.99
        ' Display limits set below: returned quantity as whole numbers up to 999999, protection as
        ' whole numbers up to 99999, price with four decimals up to 9999999999.9999, and days up
        ' to 999.
        celltypeint.DecimalPlaces = 0
        celltypeint.MaximumValue = 999999
        celltypeprotection.DecimalPlaces = 0
        celltypeprotection.MaximumValue = 99999
        celltypeDecimal.DecimalPlaces = 4
        celltypeDecimal.MaximumValue = 9999999999.9999
        celltypedays.DecimalPlaces = 0
        celltypedays.MaximumValue = 999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            ' The header row is addressed by cMainGrid index throughout, which equals the bound
            ' tmpTable column index.
            .ColumnHeader.Cells.Get(0, cMainGrid.SelFlag).Text = " "
            .ColumnHeader.Cells.Get(0, cMainGrid.SelFlag).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells.Get(0, cMainGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.SelFlag).Width = 30
            .Columns.Get(cMainGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.SelFlag).CellType = celltypechk
            ' The checkbox column is hidden. btnSelectAll_Click still writes to it, and it is
            ' unlocked at the end of this method.
            .Columns.Get(cMainGrid.SelFlag).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.BuySale).Text = "Buy/Sell"
            .ColumnHeader.Cells.Get(0, cMainGrid.BuySale).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.BuySale).Width = 68
            .Columns.Get(cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.DCSymbol).Text = "DC Symbol"
            .ColumnHeader.Cells.Get(0, cMainGrid.DCSymbol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.DCSymbol).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.DCSymbol).Width = 200
            .Columns.Get(cMainGrid.DCSymbol).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.FCSymbol).Text = "FC Symbol"
            .ColumnHeader.Cells.Get(0, cMainGrid.FCSymbol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.FCSymbol).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.FCSymbol).Width = 200
            .Columns.Get(cMainGrid.FCSymbol).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' The header says "Returned Quantity" although the index is named PendingQty. The
            ' export caption list in MnuMark_Click uses the same header texts.
            .ColumnHeader.Cells.Get(0, cMainGrid.PendingQty).Text = "Returned Quantity"
            .ColumnHeader.Cells.Get(0, cMainGrid.PendingQty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, cMainGrid.PendingQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.PendingQty).Width = 120
            .Columns.Get(cMainGrid.PendingQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.PendingQty).CellType = celltypeint

            .ColumnHeader.Cells.Get(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells.Get(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Price).Width = 110
            .Columns.Get(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Price uses the four-decimal type because nFillGridData divides the raw integer by
            ' the series' price denominator.
            .Columns.Get(cMainGrid.Price).CellType = celltypeDecimal

            .ColumnHeader.Cells.Get(0, cMainGrid.Protection).Text = "Protection"
            .ColumnHeader.Cells.Get(0, cMainGrid.Protection).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, cMainGrid.Protection).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Protection).Width = 90
            .Columns.Get(cMainGrid.Protection).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Protection).CellType = celltypeprotection

            .ColumnHeader.Cells.Get(0, cMainGrid.Retention).Text = "Retention"
            .ColumnHeader.Cells.Get(0, cMainGrid.Retention).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.Retention).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Retention).Width = 80
            .Columns.Get(cMainGrid.Retention).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.Days).Text = "Days"
            .ColumnHeader.Cells.Get(0, cMainGrid.Days).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells.Get(0, cMainGrid.Days).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Days).Width = 50
            .Columns.Get(cMainGrid.Days).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Days).CellType = celltypedays

            .ColumnHeader.Cells.Get(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells.Get(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.OrderId).Width = 150
            .Columns.Get(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.OrderType).Text = "Order Type"
            .ColumnHeader.Cells.Get(0, cMainGrid.OrderType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.OrderType).Width = 85
            .Columns.Get(cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells.Get(0, cMainGrid.ClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.ClientType).Width = 85
            .Columns.Get(cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells.Get(0, cMainGrid.ClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.ClientCode).Width = 200
            .Columns.Get(cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.OrderTime).Text = "Time"
            .ColumnHeader.Cells.Get(0, cMainGrid.OrderTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.OrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.OrderTime).Width = 60
            .Columns.Get(cMainGrid.OrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' The bound value is a string from the file, and this date-time cell type formats it
            ' as HH:mm:ss.
            .Columns.Get(cMainGrid.OrderTime).CellType = celltytimestamp

            .ColumnHeader.Cells.Get(0, cMainGrid.ReasonId).Text = "Reason"
            .ColumnHeader.Cells.Get(0, cMainGrid.ReasonId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.ReasonId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.ReasonId).Width = 200
            .Columns.Get(cMainGrid.ReasonId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells.Get(0, cMainGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.Status).Width = 250
            .Columns.Get(cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells.Get(0, cMainGrid.ReplyCode).Text = "Reply  Code"
            .ColumnHeader.Cells.Get(0, cMainGrid.ReplyCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.ReplyCode).Width = 0
            .Columns.Get(cMainGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' ReplyCode is both zero-width and hidden. nFillGridData always stores -1 here.
            .Columns.Get(cMainGrid.ReplyCode).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.SeriesCode).Text = "Series Code"
            .ColumnHeader.Cells.Get(0, cMainGrid.SeriesCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.SeriesCode).Width = 110
            .Columns.Get(cMainGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' The columns from here on hold ids and spare values and are hidden. SeriesCode and
            ' FSeriesCode keep the two series ids nFillGridData used to look up the DC and FC
            ' symbols.
            .Columns.Get(cMainGrid.SeriesCode).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.FSeriesCode).Text = "FSeries Code"
            .ColumnHeader.Cells.Get(0, cMainGrid.FSeriesCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.FSeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.FSeriesCode).Width = 110
            .Columns.Get(cMainGrid.FSeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.FSeriesCode).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.ReasonCode).Text = "Reason Code"
            .ColumnHeader.Cells.Get(0, cMainGrid.ReasonCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.ReasonCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.ReasonCode).Width = 110
            .Columns.Get(cMainGrid.ReasonCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.ReasonCode).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderId).Text = "NOrderId"
            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.NOrderId).Width = 150
            .Columns.Get(cMainGrid.NOrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.NOrderId).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.RRFlag).Text = "RRFlag"
            .ColumnHeader.Cells.Get(0, cMainGrid.RRFlag).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.RRFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.RRFlag).Width = 50
            .Columns.Get(cMainGrid.RRFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.RRFlag).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderDate).Text = "NOrderDate"
            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderDate).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.NOrderDate).Width = 110
            .Columns.Get(cMainGrid.NOrderDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.NOrderDate).Visible = False

            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderTime).Text = "NOrderTime"
            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.NOrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.NOrderTime).Width = 110
            .Columns.Get(cMainGrid.NOrderTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.NOrderTime).Visible = False

        End With
        ' Applied after all column settings and before column 0 is unlocked.
        SetGridRow(MainGrid, 0)

        ' Unlocking column 0 is done last so that no earlier setting in this method overrides it,
        ' which keeps the SelFlag checkboxes editable.
        MainGrid.Sheets(0).Columns.Get(0).Locked = False

    End Function
#End Region

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Typing into the grid builds a prefix in lblSearch and jumps to the first row in the active
    ''' column that matches it. Changing column clears the prefix through MainGrid_LeaveCell.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim ActCellRow As Integer
        Dim ActCellCol As Integer

        ' The column is looked up in tmpTable by the sheet's active column index, which is correct
        ' only because the sheet and tmpTable share column order.
        Dim mycol As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            ' Backspace drops the last prefix character and searches again. A failed search here
            ' keeps the shortened prefix, unlike the typing branch.
            Case Chr(Keys.Back) ' backspace
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    ' For string columns the DataTable finds the alphabetically first value that
                    ' starts with the prefix, and the grid is then searched for that exact value
                    ' in the active column. For example, the prefix NI over NIFTY and NICKEL
                    ' selects NICKEL and moves to its first row.
                    If tmpTable.Columns(mycol).DataType.Name = "String" Then
                        Dim wc As String = mycol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' "
                        Dim dr() As DataRow = tmpTable.Select(wc, mycol & " Asc")
                        If dr.Length > 0 Then
                            MainGrid.Search(0, dr(0).Item(mycol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActCellRow, ActCellCol)
                            MainGrid.Sheets(0).ActiveRowIndex = ActCellRow
                        End If
                    Else
                        ' For other column types the typed text is searched in the active column,
                        ' matching at the start of the cell text. Search sets ActCellRow to -1
                        ' when nothing is found.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActCellRow, ActCellCol)
                        If ActCellRow <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = ActCellRow
                        End If
                    End If
                End If
            Case Else
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(mycol).DataType.Name = "String" Then
                    ' The escaped prefix is followed by the * wildcard so the filter matches
                    ' values that begin with the prefix; sorting ascending makes dr(0) the
                    ' smallest match.
                    Dim wc As String = mycol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' "
                    Dim dr() As DataRow = tmpTable.Select(wc, mycol & " Asc")
                    If dr.Length > 0 Then
                        MainGrid.Search(0, dr(0).Item(mycol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActCellRow, ActCellCol)
                        MainGrid.Sheets(0).ActiveRowIndex = ActCellRow
                    Else
                        ' No value starts with the extended prefix, so the new character is
                        ' removed again. Typing X after AB when no value begins with ABX leaves
                        ' the prefix as AB.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActCellRow, ActCellCol)
                    If ActCellRow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = ActCellRow
                    Else
                        ' Same rollback for non-string columns, so the prefix always ends as the
                        ' last text that found a row.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a DataColumn LIKE pattern. Brackets and the wildcards * and
    ''' % are wrapped in brackets, and a single quote is doubled because the pattern sits between
    ''' quotes. For example, O'K* becomes O''K[*], and the callers then append their own trailing *.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The search prefix is tied to one column: moving within the same column keeps it, and moving
    ''' to a different column clears it and records the new column.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link caption holds the state. "Apply Filter" turns on auto-filter for every column of
    ''' the active sheet, and the other caption turns it off again.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' The state lives in the button caption, including the &amp;l mnemonic, so the compared text
    ''' must match the caption exactly. Each row of the sheet gets the same SelFlag value.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim ctr As Integer
        If btnSelectAll.Text = "Select Al&l" Then
            btnSelectAll.Text = "UnSelect Al&l"
            With MainGrid.Sheets(0)
                For ctr = 0 To .RowCount - 1
                    .Cells(ctr, cMainGrid.SelFlag).Value = True
                Next
            End With
        Else
            btnSelectAll.Text = "Select Al&l"
            With MainGrid.Sheets(0)
                For ctr = 0 To .RowCount - 1
                    .Cells(ctr, cMainGrid.SelFlag).Value = False
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' One handler for six menu items. It builds a table of column captions for the export dialog
    ''' and passes sender, the report title, that table and tmpTable to the export routine.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToPDFToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click

        Dim frmObj As New frmExport

        Dim tmpcol As DataColumn = New DataColumn

        Dim tmprow As DataRow

        ' The caption table has a first column named by a single space, with the default type,
        ' then ColName holding one caption per row.
        Dim tmptable1 As DataTable = New DataTable

        tmpcol = New DataColumn

        tmpcol.ColumnName = " "

        tmptable1.Columns.Add(tmpcol)

        tmpcol = New DataColumn

        tmpcol.ColumnName = "ColName"

        tmpcol.DataType = System.Type.GetType("System.String")
        tmpcol.MaxLength = 50

        tmptable1.Columns.Add(tmpcol)

        ' The captions follow the visible headers ConfMainGrid sets, in grid order from Buy/Sell
        ' to Reason. Status is not listed, and renaming a header may need the matching caption
        ' changed here too.
        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Buy/Sell"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "DC Symbol"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "FC Symbol"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Returned Quantity"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Price"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Protection"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Retention"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Days"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Order ID"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Order Type"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Client Type"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Client Code"

        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Time"
        tmptable1.Rows.Add(tmprow)

        tmprow = tmptable1.NewRow()
        tmprow("ColName") = "Reason"

        tmptable1.Rows.Add(tmprow)

        ' sender is the only value that differs between the six menu items, and it is passed on,
        ' so SetExportFlagTrue receives the item that was clicked.
        Call Utility.SetExportFlagTrue(sender, FormName_Report, tmptable1, tmpTable)
        ' Shown modally through the frmExport default instance after the export settings have been
        ' handed over.
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fetch is called for every arrival, whatever the type or id. Only type 1605 whose 4-byte
    ''' number at offset 24 equals PacketReplyId sets ExitFlag, which ends the wait in
    ''' btnRefresh_Click.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived

        Dim TmpUmsArr() As Byte
        Dim TmpStr As String = ""

        TmpUmsArr = UMSRouteObj.Fetch

        If UMSType = 1605 And CBool(GetNumber(TmpUmsArr, 24, 4) = PacketReplyId) Then
            ExitFlag = True

        End If

    End Sub

    ''' <summary>
    ''' Sends the returned-orders query, waits for the reply, saves the decoded records to the file
    ''' and reloads the grid from it. The button stays disabled for the whole wait.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        Dim TmpSendArr() As Byte

        Dim ReplyArr() As Byte
        Dim TmpSockRcvArr() As Byte

        ' Rows are cleared and the button disabled before sending, so a second click cannot start
        ' another query while this one polls through DoEvents.
        tmpTable.Rows.Clear()
        btnRefresh.Enabled = False

        TmpSendArr = GetSendArr_New(PacketRequestId)


        ' Me.Tag is reset to a non-array and SocketRcvArr to an empty array, so leftovers from an
        ' earlier query are not taken as this reply.
        Me.Tag = New Button
        SocketRcvArr = New Byte() {}

        ' Me is handed to the bridge with both packet ids. The return value is compared with the
        ' request length to tell whether the whole request went out.
        Dim SendSize As Integer = MITAREN_MsgBridge.DispatchMsg(TmpSendArr, PacketRequestId, PacketReplyId, Me, False, True)

        ' Only a full send waits for a reply. A short count goes straight to the transmission
        ' error message, and the grid is still reloaded from the existing file.
        If SendSize = TmpSendArr.Length Then

            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Orders (DC) Query Sent, Waiting for Reply !")

            ExitFlag = False
            Dim TotLen As Boolean = False
            ' Polls until ExitFlag is set, by UMSRouteObj_UMSArrived seeing the reply id, by the
            ' gathered bytes reaching FldReply.TotSize or by the form closing. Me.Tag works as a
            ' mailbox: an array is a newly arrived chunk, and the Button put back after reading is
            ' only a non-array placeholder meaning nothing new.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TmpSockRcvArr = Me.Tag
                    Me.Tag = New Button

                    If TotLen = False Then

                        ' First chunk: ReplyArr is sized to the chunk and filled from it, so a
                        ' 40-byte chunk gives a 40-byte array.
                        ReDim Preserve ReplyArr(TmpSockRcvArr.GetLength(0) - 1)
                        Array.Copy(TmpSockRcvArr, 0, ReplyArr, 0, TmpSockRcvArr.GetLength(0))
                    Else

                        ' Later chunks are appended after the old end. A 32-byte chunk following
                        ' 40 bytes resizes the array to 72 and copies to index 40; 72 equals
                        ' FldReply.TotSize, which ends the loop.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + TmpSockRcvArr.GetLength(0) - 1)
                        Array.Copy(TmpSockRcvArr, 0, ReplyArr, ReplyArr.GetLength(0) - TmpSockRcvArr.GetLength(0), TmpSockRcvArr.GetLength(0))
                    End If
                    TotLen = True

                    If ReplyArr.GetLength(0) = FldReply.TotSize Then
                        ExitFlag = True
                    End If
                End If

                ' Lets UI and bridge events run while waiting, including FormClosing and
                ' UMSArrived, which are the other ways ExitFlag becomes True.
                System.Windows.Forms.Application.DoEvents()
            End While
            ' When the form is closing, the reply node is removed and the method returns. The file
            ' and grid are left unchanged, and the button is not re-enabled.
            If FormClosingFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If

            ' The reply that gets decoded is SocketRcvArr, which was reset to empty before
            ' sending. The chunks gathered in ReplyArr above only decide when the loop exits.
            ReplyArr = SocketRcvArr


            ' An empty array means no reply data arrived. This is reported as processed rather
            ' than as an error.
            Dim ArrivedStatus As Boolean = CBool(IIf(ReplyArr.Length = 0, False, True))

            ' The expected-reply node is removed on every path that reaches here, whether data
            ' arrived or not.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If ArrivedStatus = True Then
                ' UpdateFBStatus shows the reply's status and returns it. Only a success result
                ' has its records decoded; any other result writes the file from an empty reply.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call saveRetOrd(ReplyArr)

                Else
                    ReplyArr = New Byte() {}
                    Call saveRetOrd(ReplyArr)

                End If

            Else

                ' Having no data counts as a processed query. saveRetOrd is still called so the
                ' file is rewritten from an empty reply.
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Returned Order Query (DC) Processed!")
                ReplyArr = New Byte() {}

                Call saveRetOrd(ReplyArr)
            End If

        Else

            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")

        End If

        ' Runs on every path except closing, including a transmission error, so the grid then
        ' shows whatever the file last held.
        nFillGridData()

        ' Column settings are applied again after the rows have been rebuilt.
        Call ConfMainGrid()
        btnRefresh.Enabled = True


    End Sub

    ''' <summary>
    ''' Lookup positions that nFillGridData sets for each line. After a fill they hold the positions
    ''' for the last line read.
    ''' </summary>
    Dim IdxSeriesDCArr As Integer
    Dim IdxSeriesArr As Integer

    ''' <summary>
    ''' Loads the grid from the file saved by the last refresh, so the form opens with that result
    ''' without sending a query.
    ''' </summary>
    Private Sub frmReturnedOrdersDC_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call nFillGridData()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click

        ' Serieswise wins when both flags are set. If neither is set, Init.RepHeaderStr keeps
        ' whatever an earlier report left in it.
        If Serieswise = True Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lReturned Orders Delivery Contract Report(Serieswise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"

        ElseIf Clientwise = True Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lReturned Orders Delivery Contract Report(Clientwise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"

        End If

        ' The anchor and lead of the current selection become the print range, so what prints
        ' depends on what the user has selected.
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn

            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow

            .Header = Init.RepHeaderStr
        End With

        ' printopts is recreated only after it has been disposed. Otherwise the existing instance
        ' is reused and pointed at this form.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If

        printopts.printingfrm = Me

        printopts.StartPage(Me)

    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Decodes each record of the reply into one pipe-separated line and overwrites
    ''' DL_RET_ORD_DC.dat with them. nFillGridData reads the fields back by their position in the
    ''' line.
    ''' </summary>
    Private Sub saveRetOrd(ByRef ReplyArr() As Byte)
        Dim filename As String = "DL_RET_ORD_DC.dat" ' initialising filename
        Dim i As Integer ' temp var

        Dim DLRowNo As Integer
        Dim PacketNo As Integer
        Dim PacketOffset As Integer
        Dim Byteoffset As Integer

        Dim dataToWrite As String = ""
        Dim k As Integer

        ' The record count comes from GetDLRows_New. The loop below writes one line for each
        ' record, starting with l = 1.
        DLRowNo = GetDLRows_New(ReplyArr, 230)

        PacketOffset = FldReply.TotSize

        For l As Integer = 1 To DLRowNo
            ' Records are grouped three to a packet, so (l - 1) / 3 rounded down gives the packet.
            ' Records 1 to 3 are in packet 0 and record 4 is in packet 1.
            PacketNo = Int((l - 1) / 3)

            ' Packets are RepPacketSize_New bytes apart. Record 1 starts at 0, record 3 at 242,
            ' and record 4 at RepPacketSize_New + 0.
            PacketOffset = PacketNo * RepPacketSize_New + ((l - (PacketNo * 3)) - 1) * 121 'hard coded value since single record has 121 bytes

            Byteoffset = 0

            k = 0

            ' The fields are written in the order nFillGridData reads them: 0 series code, 1 order
            ' volume, 2 returned quantity, 3 raw price, 4 reason code, 5 retention, 6 days, 7
            ' client type letter, 8 buy/sell letter, 9 transaction type, 10 order id, 11 client
            ' code, 12 time. The last number is written but not read there.
            dataToWrite = dataToWrite & GetNumber(ReplyArr, PacketOffset + 232, 4).ToString & "|"
            dataToWrite = dataToWrite & GetNumber(ReplyArr, PacketOffset + 236, 4).ToString & "|"
            dataToWrite = dataToWrite & GetNumber(ReplyArr, PacketOffset + 240, 4).ToString & "|"
            ' The price is read with BitConverter.ToInt32, so its byte order follows the machine,
            ' while its neighbours go through GetNumber.
            dataToWrite = dataToWrite & System.BitConverter.ToInt32(ReplyArr, PacketOffset + 244).ToString & "|"
            dataToWrite = dataToWrite & GetNumber(ReplyArr, PacketOffset + 325, 4).ToString & "|"
            ' Retention is taken as three bytes of text and trimmed, and it fits the
            ' three-character Retention column.
            dataToWrite = dataToWrite & System.Text.Encoding.UTF8.GetString(ReplyArr, PacketOffset + 283, 3).Trim & "|"
            dataToWrite = dataToWrite & GetNumber(ReplyArr, PacketOffset + 286, 4).ToString & "|"
            dataToWrite = dataToWrite & Chr(ReplyArr(PacketOffset + 315)) & "|"
            dataToWrite = dataToWrite & Chr(ReplyArr(PacketOffset + 256)) & "|"
            dataToWrite = dataToWrite & Chr(ReplyArr(PacketOffset + 257)) & "|"
            dataToWrite = dataToWrite & System.Text.Encoding.UTF8.GetString(ReplyArr, PacketOffset + 258, 25).Trim & "|"
            dataToWrite = dataToWrite & System.Text.Encoding.UTF8.GetString(ReplyArr, PacketOffset + 290, 25).Trim & "|"

            ' Keeps the 8 characters starting at the 12th character of the string GetTimeStr
            ' builds from the 8 bytes at offset 317.
            dataToWrite = dataToWrite & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, PacketOffset + 317, 8), False), 12, 8) & "|"
            dataToWrite = dataToWrite & GetNumber(ReplyArr, PacketOffset + 349, 4).ToString
            dataToWrite = dataToWrite & vbCrLf
        Next

        ' Append is False, so the file holds only the latest reply. When the loop writes nothing,
        ' the file becomes empty.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & filename, dataToWrite, False)

    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from DL_RET_ORD_DC.dat, one row per line. It resolves symbols and the
    ''' price denominator from the series arrays, then colours each grid row by side.
    ''' </summary>
    Public Function nFillGridData()
        Dim detailrow As DataRow
        Dim filepath As String ' # stores the path where file resides
        Dim reader As StreamReader
        Dim line As String
        Dim lines As ArrayList = New ArrayList ' # array of lines in the file
        Dim linestest As String
        Dim arrSplit() As String
        Dim i As Integer
        Dim j As Integer

        Dim filename As String = "DL_RET_ORD_DC.dat"

        filepath = PathStr & "\" & filename

        Dim SeriesCode As Integer
        Dim OrderVolume As Integer
        Dim OrderRemVol As Integer
        Dim OrderTypeName As String
        Dim TransType As String
        Dim ClientType As String

        Dim TotCount As Integer

        ' If the file does not exist, tmpTable is left as it is and only the colouring loop below
        ' runs.
        If System.IO.File.Exists(filepath) Then
            reader = New StreamReader(filepath)

            ' Read the first line.
            line = reader.ReadLine()
            ' All lines are read into memory first, and the reader is closed before any row is
            ' built.
            While Not line Is Nothing

                ' Add this line to the list.
                lines.Add(line)

                ' Read another line.
                line = reader.ReadLine()

                TotCount = TotCount + 1
            End While
            reader.Close()

            ' The old rows are cleared only once the file has been read, so the table holds
            ' exactly one row per line of the file.
            tmpTable.Rows.Clear()

            For i = 0 To lines.Count - 1
                linestest = lines(i).ToString
                ' A line is split on the pipe separator. A line with fewer than 13 fields throws
                ' when the missing fields are indexed below.
                arrSplit = linestest.Split("|")

                SeriesCode = Val(arrSplit(0))

                ' Field 0 gives the DC series index. Its NearSeriesId then finds the second series
                ' entry, whose symbol fills FCSymbol and whose PriceDenom scales the price.
                IdxSeriesDCArr = FindSeriesDCArrIndex(SeriesCode)
                IdxSeriesArr = FindSeriesArrIndex(SeriesDCArr(IdxSeriesDCArr).NearSeriesId)

                detailrow = tmpTable.NewRow()
                detailrow("SelFlag") = False
                ' Any letter other than B in field 8 shows as Sell, which also turns the row red
                ' below.
                detailrow("BuySell") = IIf(arrSplit(8).ToString = "B", "Buy", "Sell")
                detailrow("SeriesCode") = SeriesCode
                detailrow("FSeriesCode") = SeriesDCArr(IdxSeriesDCArr).NearSeriesId
                detailrow("DCSymbol") = SeriesDCArr(IdxSeriesDCArr).SeriesCode
                detailrow("FCSymbol") = SeriesArr(IdxSeriesArr).SeriesCode
                OrderVolume = Val(arrSplit(1))
                OrderRemVol = Val(arrSplit(2))
                ' Field 2 is stored as the returned quantity; OrderVolume and OrderRemVol are read
                ' but not written to the row.
                detailrow("ReturnedQuantity") = Val(arrSplit(2))

                ' The raw integer price is divided by the series' denominator. For example, 152500
                ' with a PriceDenom of 100 gives 1525.
                detailrow("Price") = Val(arrSplit(3)) / SeriesArr(IdxSeriesArr).PriceDenom

                detailrow("Retention") = arrSplit(5).ToString
                ' Days is filled only when retention is GFD. Other retentions leave it as DBNull.
                If detailrow("Retention") = "GFD" Then detailrow("Days") = Val(arrSplit(6))
                detailrow("OrderId") = arrSplit(10).ToString
                TransType = arrSplit(9).ToString
                OrderTypeName = GetOrderTypeName(TransType, False)
                detailrow("OrderType") = OrderTypeName
                ClientType = arrSplit(7).ToString
                If ClientType = "N" Then
                    detailrow("ClientType") = "Normal"
                ElseIf ClientType = "O" Then
                    detailrow("ClientType") = "OWN"
                ElseIf ClientType = "I" Then
                    detailrow("ClientType") = "Institutional"
                End If
                detailrow("ClientCode") = arrSplit(11).ToString
                detailrow("Time") = arrSplit(12).ToString

                Dim ReasonCode As Integer
                ReasonCode = Val(arrSplit(4))

                ' The reason code is turned into its text for the visible Reason column and also
                ' kept as a number in the hidden ReasonCode column.
                detailrow("ReasonId") = GetReasonForRetOrd(ReasonCode)
                ' The remaining hidden columns get fixed placeholders: -1 for ReplyCode and empty
                ' strings for the rest.
                detailrow("ReplyCode") = -1
                detailrow("Status") = ""
                detailrow("ReasonCode") = ReasonCode
                detailrow("NOrderId") = ""
                detailrow("RRFlag") = ""
                detailrow("NOrderDate") = ""
                detailrow("NOrderTime") = ""

                tmpTable.Rows.Add(detailrow)
            Next i

            ' Column settings are reapplied after the rows have been rebuilt.
            Call ConfMainGrid()

        End If

        ' Runs even when the file is absent, colouring whatever rows the sheet currently shows.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1

            Dim MyRow As FarPoint.Win.Spread.Row
            MyRow = MainGrid.Sheets(0).Rows(i)

            ' Row i of the sheet is coloured from the tmpTable row it shows, whatever the sheet's
            ' sort. Sells are red and every other row is blue.
            MyRow.ForeColor = IIf(tmpTable.Rows(MainGrid.Sheets(0).GetModelRowFromViewRow(i)).Item("BuySell") = "Sell", Color.Red, Color.Blue)

        Next i

    End Function

    ''' <summary>
    ''' Closes the form on Escape, like frmReturnedOrdersDC_KeyDown.
    ''' </summary>
    Private Sub frmReturnedOrdersDC_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' SetGrouping switches the grouping controls on the grid, and ConfMainGrid then restores the
    ''' column headers, widths and visibility.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        Call ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Applies the grouping policy chosen in the combo box to the grid.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Copies colours from clsCustColor onto the panels, labels, links, buttons and reply text,
    ''' then applies the grid skin. It always returns True.
    ''' </summary>
    Function SetColor() As Boolean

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

        btnSelectAll.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSelectAll.BackColor = clsCustColor.ActionButton_BackColor

        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        BtnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnClose.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor


        ' The grid skin is applied last, after every other control has its colours.
        Call clsCustColor.SetGridSkin(MainGrid)

        Return True

    End Function

End Class
