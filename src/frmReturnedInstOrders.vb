' Lists returned institutional orders in a grid, lets the user tick rows and resubmit them, and
' keeps the list in the pipe-delimited log DL_RET_INST_ORD.dat under Init.PathStr. Refresh sends a
' request and pumps the message loop until a reply arrives. It then writes the raw reply records
' to the log with saveRetInstOrd, and nFillGridData rebuilds the bound DataTable tmpTable from
' that log. Resubmit sends one request per ticked row and waits for each reply in Me.Tag. It then
' records the reply code, status and new order details in hidden grid columns. SaveToFile then
' rewrites the log with the rows that were not accepted, hides each accepted row and appends it to
' the pending-orders log. ExitFlag and FormClosingFlag are shared between the event handlers and
' the Refresh wait loop, and Me.Tag is shared between the dispatch calls and the wait loops.
Imports System.IO
Imports FarPoint.Win.Spread
Imports System.Text
Imports FarPoint.Win.Spread.CellType

Public Class frmReturnedInstOrders

#Region " private Enums / Constants"
    ''' <summary>
    ''' Byte offsets of the fields in the 72-byte reply header. RepCode and RepText are read from
    ''' each resubmit reply, and TotSize equals the literal 72 that the parsing code skips before
    ''' the first record of each packet.
    ''' </summary>
    Enum FldReply
        MsgType = 0 'INT2
        MsgTag = 4 'INT2
        RepCode = 8 'INT
        RepText = 12 'CHAR 40
        MemberCode = 52 'CHAR 7
        TraderCode = 59 'CHAR 9
        Count = 68 'INT
        TotSize = 72
        ''' <summary>
        ''' Number of 68-byte records that FillGridData reads before it skips another 72-byte
        ''' header. saveRetInstOrd uses the literal 6 for the same step.
        ''' </summary>
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' Offsets of the fields inside one returned-order record, added to a running offset that
    ''' starts at 72. For example, the second record's SeriesId is read at 72 + 68 = 140, and its
    ''' TransactionId at 140 + 26 = 166.
    ''' </summary>
    Enum FldReplyDet
        SeriesId = 0 ' INT
        Quantity = 4 'INT  4
        Price = 12 ' Double 4  , here the format is 00011000 . Remove the right 2 zeros
        Protection = 16 ' INT 4 
        ReasonId = 20 ' INT 4
        NoofDays = 24 ' INT 2
        TransactionId = 26 ' Char 16
        Transtype = 42 ' Char 1
        BuySellFlag = 43 ' Char 1
        Duration = 45 ' Char 3
        ''' <summary>
        ''' Twelve bytes are read from here, so the client code ends at offset 60, where TimeStamp
        ''' begins.
        ''' </summary>
        InstClientCode = 48 ' char5 + char 7
        TimeStamp = 60 'INT 8
        ''' <summary>
        ''' Record length used to step from one record to the next and to count records in
        ''' FillGridData.
        ''' </summary>
        TotSize = 68
    End Enum
    ''' <summary>
    ''' Grid column indexes, in the same order in which Load adds the DataTable columns. Several
    ''' methods also use the plain numbers (7, 8, 9, 10, 11, 12, 13, 14, 15, 20 to 25) for these
    ''' columns, so changing the order means updating those literals, ConfMainGrid and the column
    ''' list in Load together.
    ''' </summary>
    Enum cMainGrid
        SelFlag = 0
        BuySale = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        PendingQty = 7
        Price = 8
        Protection = 9
        Retention = 10
        Days = 11
        OrderId = 12
        OrderType = 13
        ClientType = 14
        ClientCode = 15
        OrderTime = 16
        ReasonId = 17
        Status = 18
        ReplyCode = 19
        SeriesCode = 20
        ReasonCode = 21
        NOrderId = 22
        RRFlag = 23
        NOrderDate = 24
        NOrderTime = 25
        TotCols = 26
    End Enum
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Registered with the message bridge in Load and removed in FormClosing. Its UMSArrived event
    ''' is what ends the Refresh wait loop.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Data source of the grid. nFillGridData and FillGridData clear and refill it, and the export
    ''' handlers pass it on as the data to export.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Column the incremental search was last typed in. LeaveCell clears the search text when the
    ''' active column changes.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    Private FormName As String = "Returned Institutional Orders"
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click. It is cleared just before the loop and set by
    ''' UMSArrived, by FormClosing or by a header-only reply.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Set when the form closes, so a Refresh loop that is still pumping events stops without
    ''' touching the grid or the log.
    ''' </summary>
    Private FormClosingFlag As Boolean
    ''' <summary>
    ''' Message id sent by Refresh. The reply id below is compared in UMSArrived and is also the
    ''' node removed from the bridge after the wait.
    ''' </summary>
    Private PacketRequestId As Integer = 1419
    Private PacketReplyId As Integer = 1519
#End Region

#Region "Windows Event Handlers"
    ''' <summary>
    ''' Sets both flags before unregistering the route. The Refresh loop runs under
    ''' Application.DoEvents, so the form can close while that loop is still waiting, and the flags
    ''' let it stop.
    ''' </summary>
    Private Sub frmReturnedInstOrders_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Utility.getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    Private Sub frmReturnedInstOrders_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Order matters: the route is registered before any request can be sent, and the columns are
    ''' added in cMainGrid order before the table is bound. Binding must happen before ConfMainGrid,
    ''' which addresses the grid columns by index.
    ''' </summary>
    Private Sub frmReturnedInstOrders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utility.setFormPosition(Me)
        SetColor()

        Dim tmpCol As New DataColumn

        ' UMSArrived checks the same type value before it looks for the reply id.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ''------------------------------------------------------
        'Create Columns For Main Table
        tmpCol = New DataColumn
        ' Boolean tick column, shown as a check box and read by Resubmit to pick rows.
        tmpCol.ColumnName = "SelFlag"
        tmpCol.DataType = System.Type.GetType("System.Boolean")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "BuySell"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 4
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ProductCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "AssetCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Maturity"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "CallPut"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "StrikePrice"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 12
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        ' PendingQuantity, Protection, Days, ReplyCode and ReasonCode are Int32 and Price is
        ' Decimal. Every other column is a string with a MaxLength, which the DataTable enforces
        ' when a value is assigned.
        tmpCol.ColumnName = "PendingQuantity"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)


        tmpCol = New DataColumn
        tmpCol.ColumnName = "Price"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)


        tmpCol = New DataColumn
        tmpCol.ColumnName = "Protection"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Retention"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 3
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Days"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 20
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderType"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientType"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 15
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 13
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Time"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ReasonId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 40
        tmpTable.Columns.Add(tmpCol)


        tmpCol = New DataColumn
        tmpCol.ColumnName = "Status"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 40
        tmpTable.Columns.Add(tmpCol)

        ' The hidden columns from ReplyCode onwards hold resubmit results. ReplyCode is -1 after
        ' loading, and the NOrder columns stay empty until a resubmit is accepted.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ReplyCode"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "SeriesCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 11
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ReasonCode"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "NOrderId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 16
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "RRFlag"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 1
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "NOrderDate"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "NOrderTime"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 8
        tmpTable.Columns.Add(tmpCol)

        Dim tmpRow As DataRow

        ' Once bound, the grid shows tmpTable directly, and later row edits in the grid go back
        ' into tmpTable.
        MainGrid.Sheets(0).DataSource = tmpTable

        ' Passing -1 enables sorting on every column. The grid is then sorted on the tick column
        ' at startup.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        LastCol = 0

    End Sub

    ''' <summary>
    ''' Applies header text, alignment, widths and cell types by column index. It is called again
    ''' after every reload and after grouping changes, so the look of the grid survives each change
    ''' of content.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim tmpDateCell As New DateTimeCellType
        Dim tmpAmountCell As New NumberCellType
        Dim tmpQtyCell As New NumberCellType
        Dim tmpPriceCell As New NumberCellType
        Dim tmpProtectionCell As New NumberCellType
        Dim tmpDaysCell As New NumberCellType
        Dim tmpTimeCell As New DateTimeCellType
        Dim tmpCheckCell As New CheckBoxCellType
        Dim tmpInputMap As New InputMap
        ' Tab is mapped to no action while focus is inside the grid, so pressing it does not move
        ' the active cell.
        tmpInputMap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        tmpInputMap.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        tmpTimeCell.DateTimeFormat = DateTimeFormat.UserDefined
        tmpTimeCell.UserDefinedFormat = "HH:mm:ss"
        tmpDateCell.DateTimeFormat = DateTimeFormat.UserDefined
        tmpDateCell.UserDefinedFormat = "dd MMM"
        tmpAmountCell.DecimalPlaces = 2
        tmpAmountCell.MaximumValue = 999999999999.99
        tmpQtyCell.DecimalPlaces = 0
        tmpQtyCell.MaximumValue = 999999
        tmpProtectionCell.DecimalPlaces = 0
        tmpProtectionCell.MaximumValue = 99999
        tmpPriceCell.DecimalPlaces = 2
        tmpPriceCell.MaximumValue = 999999999999.99
        tmpDaysCell.DecimalPlaces = 0
        tmpDaysCell.MaximumValue = 999
        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            ' Column 0 is the only check-box column. Resubmit and Select All both work through it.
            .Columns(0).CellType = tmpCheckCell

            .ColumnHeader.Cells(0, 1).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 68
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 2).Text = "Product Code"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 100
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 3).Text = "Asset Code"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 90
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 4).Text = "Maturity"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(4).Width = 80
            .Columns(4).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 5).Text = "Call/Put"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).Width = 50
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 6).Text = "Strike Price"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(6).Width = 110
            .Columns(6).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 7).Text = "Pending Quantity"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(7).Width = 120
            .Columns(7).VerticalAlignment = CellVerticalAlignment.Center
            ' Number cell types limit decimals and the maximum value that can be shown, for
            ' example two decimals for Price and whole numbers for quantity, protection and days.
            .Columns(7).CellType = tmpQtyCell

            .ColumnHeader.Cells(0, 8).Text = "Price"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).Width = 110
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).CellType = tmpPriceCell

            .ColumnHeader.Cells(0, 9).Text = "Protection"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).Width = 90
            .Columns(9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).CellType = tmpProtectionCell

            .ColumnHeader.Cells(0, 10).Text = "Retention"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(10).Width = 80
            .Columns(10).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 11).Text = "Days"
            .ColumnHeader.Cells(0, 11).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(11).Width = 50
            .Columns(11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(11).CellType = tmpDaysCell

            .ColumnHeader.Cells(0, 12).Text = "Order ID"
            .ColumnHeader.Cells(0, 12).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 12).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(12).Width = 150
            .Columns(12).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 13).Text = "Order Type"
            .ColumnHeader.Cells(0, 13).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 13).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(13).Width = 85
            .Columns(13).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 14).Text = "Client Type"
            .ColumnHeader.Cells(0, 14).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 14).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(14).Width = 85
            .Columns(14).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 15).Text = "Client Code"
            .ColumnHeader.Cells(0, 15).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 15).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(15).Width = 100
            .Columns(15).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 16).Text = "Time"
            .ColumnHeader.Cells(0, 16).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 16).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(16).Width = 60
            .Columns(16).VerticalAlignment = CellVerticalAlignment.Center
            ' The Time column gets an HH:mm:ss format. The loaders fill it with time text cut from
            ' the longer timestamp string.
            .Columns(16).CellType = tmpTimeCell

            .ColumnHeader.Cells(0, 17).Text = "Reason Id"
            .ColumnHeader.Cells(0, 17).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 17).VerticalAlignment = CellVerticalAlignment.Center
            ' Columns 17 and 19 to 25 are hidden but still hold values. Resubmit, SaveToFile and
            ' SaveToPendInst read them by index.
            .Columns(17).Width = 0
            .Columns(17).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(17).Visible = False

            .ColumnHeader.Cells(0, 18).Text = "Status"
            .ColumnHeader.Cells(0, 18).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 18).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(18).Width = 250
            .Columns(18).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 19).Text = "Reply  Code"
            .ColumnHeader.Cells(0, 19).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 19).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(19).Width = 0
            .Columns(19).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(19).Visible = False

            .ColumnHeader.Cells(0, 20).Text = "Series Code"
            .ColumnHeader.Cells(0, 20).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 20).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(20).Width = 110
            .Columns(20).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(20).Visible = False

            .ColumnHeader.Cells(0, 21).Text = "Reason Code"
            .ColumnHeader.Cells(0, 21).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 21).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(21).Width = 110
            .Columns(21).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(21).Visible = False

            .ColumnHeader.Cells(0, 22).Text = "NOrderId"
            .ColumnHeader.Cells(0, 22).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 22).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(22).Width = 110
            .Columns(22).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(22).Visible = False

            .ColumnHeader.Cells(0, 23).Text = "RRFlag"
            .ColumnHeader.Cells(0, 23).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 23).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(23).Width = 110
            .Columns(23).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(23).Visible = False

            .ColumnHeader.Cells(0, 24).Text = "NOrderDate"
            .ColumnHeader.Cells(0, 24).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 24).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(24).Width = 110
            .Columns(24).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(24).Visible = False

            .ColumnHeader.Cells(0, 25).Text = "NOrderTime"
            .ColumnHeader.Cells(0, 25).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 25).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(25).Width = 110
            .Columns(25).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(25).Visible = False
        End With
        ' The tick column is unlocked after SetGridRow runs, so it stays editable whatever locking
        ' that call applies.
        Utility.SetGridRow(MainGrid, 0)
        MainGrid.Sheets(0).Columns(0).Locked = False
    End Function

    ''' <summary>
    ''' Ctrl+F opens the grid's search dialog on the active sheet. Plain typing goes to the
    ''' incremental search in KeyPress instead.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' Incremental search in the active column. Typed characters build up in lblSearch, and each
    ''' key moves the active row to the first match. For string columns the DataTable finds the
    ''' smallest value that starts with the typed text, and the grid then searches for that exact
    ''' value. Other columns use the grid's text search directly.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim tmpRowId, tmpColID As Integer
        Dim foundRows() As DataRow
        Dim tmpColName As String = tmpTable.Columns(CInt(MainGrid.Sheets(0).ActiveColumnIndex)).ColumnName
        Select Case e.KeyChar
            ' Backspace removes the last typed character and searches again with the shorter text.
            ' If lblSearch is already empty, nothing happens.
            Case Chr(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                        ' Single quotes are doubled and wildcards bracketed so typed text stays a
                        ' literal in the DataTable filter. The trailing * makes this a prefix
                        ' match, and sorting ascending makes the first hit the smallest matching
                        ' value.
                        foundRows = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")
                        If foundRows.Length > 0 Then
                            MainGrid.Search(0, foundRows(0)(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowId, tmpColID)
                            MainGrid.Sheets(0).ActiveRowIndex = tmpRowId
                        End If
                    Else
                        ' The search covers the active column from row 0 to the last row. tmpRowId
                        ' comes back as -1 when nothing matched.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowId, tmpColID)
                        If tmpRowId <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = tmpRowId
                        End If
                    End If
                End If
                Exit Sub
        End Select
        ' The key is appended before searching. If there is no match, it is removed again, so
        ' lblSearch only ever holds text that matched. For example, typing A then B in ClientCode
        ' filters on ClientCode LIKE 'AB*'.
        Me.lblSearch.Text = Me.lblSearch.Text + e.KeyChar
        If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
            foundRows = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")
            If foundRows.Length > 0 Then
                MainGrid.Search(0, foundRows(0)(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowId, tmpColID)
                MainGrid.Sheets(0).ActiveRowIndex = tmpRowId
            Else
                ' No row starts with the extended text, so the last character is dropped and the
                ' active row stays where it was.
                Me.lblSearch.Text = Microsoft.VisualBasic.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)
            End If
        Else
            MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowId, tmpColID)
            If tmpRowId <> -1 Then
                MainGrid.Sheets(0).ActiveRowIndex = tmpRowId
            Else
                Me.lblSearch.Text = Microsoft.VisualBasic.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)
            End If
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Makes user text literal inside a DataTable LIKE pattern. The characters [, ], * and % are
    ''' wrapped in brackets, and a single quote is doubled. For example, O'B* becomes O''B[*].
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
    ''' Clears the search text whenever the user moves to a different column, so each column starts
    ''' a fresh prefix.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

#End Region

#Region " Context Menu Events"

    ''' <summary>
    ''' The link text doubles as the on/off state. Auto-filter is switched for every column of the
    ''' active sheet at once.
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
    ''' The button caption holds the state ("&amp;l" gives the mnemonic). Every row is ticked or
    ''' unticked, including rows that SaveToFile has already hidden.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim sheet As SheetView = MainGrid.Sheets(0)

        If btnSelectAll.Text = "Select Al&l" Then
            btnSelectAll.Text = "UnSelect"


            For irow As Integer = 0 To sheet.Rows.Count - 1
                sheet.Cells(irow, cMainGrid.SelFlag).Value = True
            Next
        Else
            btnSelectAll.Text = "Select Al&l"

            For irow As Integer = 0 To sheet.Rows.Count - 1
                sheet.Cells(irow, cMainGrid.SelFlag).Value = False
            Next
        End If
        sheet = Nothing
    End Sub

    ''' <summary>
    ''' Shared handler for the export menu items. It builds a one-column list of the 16 visible grid
    ''' headings in grid order, leaving out the tick column and the hidden columns. It passes the
    ''' sender, form name, list and tmpTable to Utility.SetExportFlagTrue and then shows the export
    ''' dialog.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim tmpfrmExp As New frmExport
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpColTable As New DataTable
        ' The first column is left untyped and named with a single space. It serves as the tick
        ' column of the list in the export dialog.
        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpColTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpColTable.Columns.Add(tmpCol)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Asset Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Pending Quantity"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Price"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Days"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Time"
        tmpColTable.Rows.Add(tmpRow)

        ' Which export format is used is decided inside SetExportFlagTrue from the sender.
        Utility.SetExportFlagTrue(sender, FormName, tmpColTable, tmpTable)

        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Builds the same heading list as MnuMark_Click but sets the export form itself: the list is
    ''' bound to ExpGrid with every entry ticked, tmpTable is bound to NewExpGrid, and XML is the
    ''' only format flag set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tmpfrmExp As New frmExport
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpColTable As New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""

        frmExport.lblExpDet.Text = "You have chosen  to export " & Me.FormName & " in XML Format......."

        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpColTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpColTable.Columns.Add(tmpCol)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Asset Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Pending Quantity"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Price"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Days"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Time"
        tmpColTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpColTable
            'Check All the Rows
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            ' Exactly one of the three format flags is True, and that selects the format the
            ' export dialog writes.
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With

        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same as the XML export, but with only the Excel-with-headers flag set and matching label
    ''' text.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tmpfrmExp As New frmExport
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpColTable As New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""

        frmExport.lblExpDet.Text = "You have chosen  to export " & Me.FormName & " in MS Excel with Headers Format......."

        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpColTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpColTable.Columns.Add(tmpCol)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Asset Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Pending Quantity"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Price"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Days"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Time"
        tmpColTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpColTable
            'Check All the Rows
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
    ''' Parses a raw reply straight into tmpTable. The reply is a run of packets, each a 72-byte
    ''' header followed by up to six 68-byte records, so a full packet is 480 bytes. For 7 records
    ''' sent as 480 + 140 = 620 bytes, BaseRow = ceiling(620 / 480) = 2, and TotRows = (620 - 2 *
    ''' 72) / 68 = 7.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim irow As Integer
        Dim tmpRow As DataRow
        Dim tmpCol As New DataColumn
        Dim BaseRow As Integer
        Dim TotRows As Integer
        ' This local LastCol hides the form field of the same name, so parsing here does not
        ' disturb the search column state.
        Dim LastCol, tmpRowId As Integer
        Dim tmpRRFlag As String
        tmpTable.Rows.Clear()
        Dim PacketLen As Integer = 480
        BaseRow = CInt(Math.Ceiling(ReplyArr.GetLength(0) / PacketLen))
        TotRows = CInt((ReplyArr.GetLength(0) - (BaseRow * 72)) / frmReturnedInstOrders.FldReplyDet.TotSize)
        LastCol = 72                          'Set then Start Position
        Dim reasonId, reasonCode As Integer
        Dim BuySell As String
        For irow = 1 To TotRows
            reasonId = 0
            reasonCode = 0
            tmpRRFlag = ""
            tmpRow = tmpTable.NewRow

            tmpRow!selFlag = False
            ' A "B" byte becomes Buy, and any other value becomes Sell.
            tmpRow!BuySell = IIf(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.BuySellFlag, 1)) = "B", "Buy", "Sell")
            ' Product, asset and maturity are all looked up from the 4-byte SeriesId of the
            ' record.
            tmpRow!ProductCode = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4)))
            tmpRow!AssetCode = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4)))
            tmpRow!Maturity = Utility.GetSeriesContractMonth(Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4))
            ' Call/Put and strike price are filled only when the product type is "CO". Otherwise
            ' both cells stay DBNull.
            If Utility.GetProductType(Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4)) = "CO" Then
                tmpRow!CallPut = IIf(Utility.GetSeriesCallPut(Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4)) = "C", "Call", "Put")
                tmpRow!StrikePrice = Format(Utility.GetSeriesStrikePrice(Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4)) / 100, "#0.00")
                'the price is devided by 100 because in the database it is in a different format
            End If
            tmpRow!PendingQuantity = Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Quantity, 4)
            ' The Decimal Price column takes the raw number divided by 100, so a raw 12345 shows
            ' as 123.45. Resubmit multiplies by 100 again before sending.
            tmpRow!Price = Utility.GetNumberBoth(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Price, 4) / 100
            tmpRow!Retention = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Duration, 3))
            ' Days is filled only for GTD retention. For other retention codes the cell stays
            ' DBNull, and Resubmit then sends 1 day.
            If tmpRow!Retention = "GTD" Then
                tmpRow!Days = Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.NoofDays, 2)
            End If
            tmpRow!OrderId = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.TransactionId, 16))
            ' The variable BuySell holds the Transtype byte here, which becomes the order type
            ' name, not the buy/sell flag.
            BuySell = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Transtype, 1))
            tmpRow!OrderType = Utility.GetOrderTypeName(BuySell, False)
            tmpRow!ClientType = "Institutional"
            tmpRow!ClientCode = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.InstClientCode, 12))
            ' Keeps the text from character 12 onwards of the timestamp string. The resubmit code
            ' reads characters 1-10 of such a string as the date and 12-19 as the time.
            tmpRow!Time = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.TimeStamp, 8), False), 12)
            reasonCode = Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.ReasonId, 4)
            ' The reason text is cut to 40 characters, the MaxLength of the ReasonId column, which
            ' the DataTable enforces.
            tmpRow!ReasonId = Microsoft.VisualBasic.Left(Utility.GetReasonForRetOrd(reasonCode), 40)
            tmpRow!Status = ""
            ' -1 marks a row that has not been resubmitted. SaveToFile keeps every row whose reply
            ' code is not 0, so such rows stay in the log.
            tmpRow!ReplyCode = -1
            tmpRow!SeriesCode = Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4)
            tmpRow!ReasonCode = reasonCode
            tmpRow!NOrderId = ""
            tmpRow!RRFlag = ""
            tmpRow!NOrderDate = ""
            tmpRow!NOrderTime = ""
            tmpTable.Rows.Add(tmpRow)
            ' After each sixth record the offset skips the next 72-byte header. For example,
            ' record 7 starts at 72 + 6 * 68 + 72 = 552, which is 480 + 72.
            LastCol = LastCol + frmReturnedInstOrders.FldReplyDet.TotSize
            If irow Mod frmReturnedInstOrders.FldReply.PacketRepCount = 0 Then LastCol = LastCol + 72
        Next
        ' Colours grid row i from the BuySell value of table row i: Sell in red, anything else in
        ' blue.
        For irow = 0 To MainGrid.Sheets(0).RowCount - 1
            Dim row As Row = MainGrid.Sheets(0).Rows(irow)
            row.ForeColor = IIf(tmpTable.Rows(irow)("BuySell") = "Sell", Color.Red, Color.Blue)
        Next
    End Sub

    ''' <summary>
    ''' Every arrival is fetched from the route. Only a message of the registered type whose 4-byte
    ''' number at offset 24 equals PacketReplyId sets ExitFlag, and that ends the Refresh wait loop.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyArr() As Byte
        Dim tmpStr As String
        tmpStr = ""
        ReplyArr = UMSRouteObj.Fetch
        If UMSType = 1605 And Utility.GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' For each ticked row, builds a request from the grid cells and sends it. The UI keeps pumping
    ''' events until the reply arrives, then stores the reply code, status and, on success, the new
    ''' order details in the hidden columns. After all rows are done, SaveToFile splits the rows
    ''' into accepted ones and ones kept in the log.
    ''' </summary>
    Private Sub btnResubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResubmit.Click
        Dim irow As Integer
        Dim SendArr() As Byte
        Dim TmpArr() As Byte
        Dim LenInt As Integer
        Dim ReplyArr() As Byte
        Dim price As Integer
        Dim qty As Integer
        Dim sheet As SheetView
        Dim suceessCnt As Integer = 0
        sheet = MainGrid.Sheets(0)
        For irow = 0 To sheet.Rows.Count - 1
            If CBool(sheet.Cells(irow, cMainGrid.SelFlag).Value) Then

                ' Rows whose order type text starts with "L" use the 1201 layout. All other rows
                ' use the 1230 layout in the second branch.
                If Mid(Trim(sheet.Cells(irow, cMainGrid.OrderType).Text), 1, 1) = "L" Then
                    SendArr = Utility.GetSendArr(1201)            ' New Instructional Order Request Packet 

                    ' Fields are written at fixed offsets after Init.cSendArrOffset. Series ID is
                    ' taken from the hidden SeriesCode column, and quantity from column 7.
                    TmpArr = Utility.GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(irow, cMainGrid.SeriesCode).Text))
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 0, 4)                         'Series ID
                    TmpArr = Utility.GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(irow, 7).Text))
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 4, 4)                         'Quantity
                    ' The displayed price goes back to its raw form. Val gives a Double, which is
                    ' converted to Integer on assignment, so 123.45 becomes 12345.
                    price = Val(MainGrid.Sheets(0).Cells(irow, 8).Text) * 100
                    ' Negative prices take a separate path: BitConverter gives the bytes of the
                    ' Integer, and Utility.swapl then processes them before they are copied.
                    If price >= 0 Then
                        TmpArr = Utility.GetInt2ByteArr(price)
                        'write here for the negative values
                    Else
                        TmpArr = BitConverter.GetBytes(price)
                        Utility.swapl(TmpArr)
                    End If

                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 8, 4)                      'Price, 4 bytes of packet for INT2
                    ' The quantity from column 7 is written a second time, at offset 12.
                    TmpArr = Utility.GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(irow, 7).Text))
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 12, 4)
                    TmpArr = Utility.GetShort2ByteArrBE(0)                                  'Protection 
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 16, 2)
                    ' qty holds the Days cell here. A value of 0, which an empty cell also gives
                    ' through Val, is sent as 1.
                    qty = Val(MainGrid.Sheets(0).Cells(irow, 11).Text)
                    TmpArr = Utility.GetShort2ByteArrBE(IIf(qty = 0, 1, qty))               'No of Days
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 18, 2)

                    ' The order id is padded with spaces to exactly 16 bytes. Space would fail on
                    ' a negative count if the id were longer, but ids loaded here come from
                    ' 16-byte fields.
                    TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 12).Text) & Space(16 - Trim(sheet.Cells(irow, 12).Text).Length))  'OrderId 
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 20, 16)

                    ' The whole ClientType text is compared with "O" and "N". Rows loaded by this
                    ' form carry "Institutional", so they take the last branch. The "own" code is
                    ' 3 letters plus 9 NULs, which is 12 bytes.
                    If Trim(sheet.Cells(irow, 14).Text) = "O" Then                                  'ClientType
                        TmpArr = System.Text.Encoding.UTF8.GetBytes("own" & (Space(9).Replace(" ", vbNullChar)))                                                     'ClientCode If own its blank
                    ElseIf Trim(sheet.Cells(irow, 14).Text) = "N" Then
                        ' The client code is padded to 12 bytes with NUL characters, not spaces.
                        TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 15).Text) & (Space(12 - Trim(sheet.Cells(irow, 15).Text).Length).Replace(" ", vbNullChar)))                           'ClientCode
                    Else
                        TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 15).Text) & (Space(12 - Trim(sheet.Cells(irow, 15).Text).Length).Replace(" ", vbNullChar)))
                    End If
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 36, 12)
                    ' Exactly three bytes are copied, so the Retention text must be at least three
                    ' characters long, as codes such as GTD are.
                    TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 10).Text))   'Retention uknown what format is to be send. So sending as dafault
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 48, 3)
                    ' The single-byte flags follow in order: a zero byte, the client type initial,
                    ' the order type initial, the Buy/Sell initial B or S, R, and N.
                    SendArr(Init.cSendArrOffset + 51) = 0          'Account Number
                    SendArr(Init.cSendArrOffset + 52) = Asc(Mid(Trim(sheet.Cells(irow, 14).Text), 1, 1))
                    SendArr(Init.cSendArrOffset + 53) = Asc(Mid(Trim(sheet.Cells(irow, 13).Text), 1, 1))
                    SendArr(Init.cSendArrOffset + 54) = Asc(Mid(sheet.Cells(irow, 1).Text, 1, 1))    'buy sell flag
                    SendArr(Init.cSendArrOffset + 55) = Asc("R")                  'Override Flag R for Resubmited
                    SendArr(Init.cSendArrOffset + 56) = Asc("N")
                    ' A non-array placeholder goes into Tag, so the wait below can tell when the
                    ' reply byte array has replaced it.
                    Me.Tag = New Button
                    lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
                    lblReplyText.ForeColor = Color.Blue
                    ' DispatchMsg returns the number of bytes sent. Only a full send goes on to
                    ' wait for the reply. Otherwise this branch leaves the row unchanged.
                    LenInt = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 1201, 1301, Me, True, True)
                    If LenInt = SendArr.Length Then
                        ' Keeps pumping window messages until Tag holds an array, which is then
                        ' read as the reply and cleared.
                        While Not Me.Tag.GetType.IsArray
                            Application.DoEvents()
                        End While
                        ReplyArr = Me.Tag
                        Me.Tag = Nothing
                        ' The reply code is the 4-byte value at header offset 8, and the status is
                        ' the 40-byte text at offset 12. Both are written into the grid cells and
                        ' so into tmpTable.
                        sheet.Cells(irow, cMainGrid.ReplyCode).Text = Utility.GetNumber(ReplyArr, frmReturnedInstOrders.FldReply.RepCode, 4)
                        sheet.Cells(irow, cMainGrid.Status).Text = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, frmReturnedInstOrders.FldReply.RepText, 40))

                        ' On reply code 0, the reply carries the new order id in bytes 72-87, an
                        ' 8-byte timestamp at 88 and the RR flag at 97. The formatted timestamp is
                        ' split into the date (characters 1-10) and the time (characters 12-19).
                        If Val(sheet.Cells(irow, cMainGrid.ReplyCode).Text) = 0 Then
                            sheet.Cells(irow, cMainGrid.NOrderId).Text = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 72, 16))
                            sheet.Cells(irow, cMainGrid.RRFlag).Text = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 97, 1))
                            sheet.Cells(irow, cMainGrid.NOrderDate).Text = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 1, 10)
                            sheet.Cells(irow, cMainGrid.NOrderTime).Text = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8)
                        End If
                        If Val(sheet.Cells(irow, cMainGrid.ReplyCode).Text) = 0 Then
                            suceessCnt += 1
                        End If
                    End If
                Else
                    ' Second request layout. It adds protection (column 9, times 100) at offset 12
                    ' and uses a 2-byte days field at 16. Fixed N bytes go at 18 and 20, the order
                    ' type initial at 19, the client type initial at 21, the client code at 22-33
                    ' and the retention at 34-36.
                    SendArr = Utility.GetSendArr(1230)      ' New Instructional Order Request Packet 
                    TmpArr = Utility.GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(irow, 20).Text))
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 0, 4)                         'Series ID
                    TmpArr = Utility.GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(irow, 7).Text))
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 4, 4)                         'Quantity
                    price = Val(MainGrid.Sheets(0).Cells(irow, 8).Text) * 100
                    If price >= 0 Then
                        TmpArr = Utility.GetInt2ByteArr(price)
                        'write here for the negative values
                    Else
                        TmpArr = BitConverter.GetBytes(price)
                        Utility.swapl(TmpArr)
                    End If

                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 8, 4)                      'Price, 4 bytes of packet for INT2

                    price = Val(MainGrid.Sheets(0).Cells(irow, 9).Text) * 100
                    TmpArr = Utility.GetInt2ByteArr(price)
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 12, 4)                     'Protection
                    TmpArr = Utility.GetShort2ByteArr(IIf(Val(MainGrid.Sheets(0).Cells(irow, 11).Text) = 0, 1, Val(MainGrid.Sheets(0).Cells(irow, 11).Text)))               'No of Days
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 16, 2)
                    SendArr(Init.cSendArrOffset + 18) = Asc("N")                  'Duration

                    SendArr(Init.cSendArrOffset + 19) = Asc(Mid(Trim(sheet.Cells(irow, 13).Text), 1, 1))
                    SendArr(Init.cSendArrOffset + 20) = Asc("N")
                    SendArr(Init.cSendArrOffset + 21) = Asc(Mid(Trim(sheet.Cells(irow, 14).Text), 1, 1))
                    ' Here only the first letter of ClientType is compared, so "Institutional"
                    ' gives "I" and takes the last branch. Client codes in this layout are padded
                    ' with spaces.
                    If Trim(Mid(Trim(sheet.Cells(irow, 14).Text), 1, 1)) = "O" Then                                  'ClientType
                        TmpArr = System.Text.Encoding.UTF8.GetBytes("own" & (Space(9).Replace(" ", vbNullChar)))                                                     'ClientCode If own its blank
                    ElseIf Trim(Mid(Trim(sheet.Cells(irow, 14).Text), 1, 1)) = "N" Then
                        TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 15).Text) & (Space(12 - Trim(sheet.Cells(irow, 15).Text).Length)))                           'ClientCode        
                    Else
                        TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 15).Text) & (Space(12 - Trim(sheet.Cells(irow, 15).Text).Length)))
                    End If
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 22, 12)
                    TmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(sheet.Cells(irow, 10).Text))   'Retention uknown what format is to be send. So sending as dafault
                    Array.Copy(TmpArr, 0, SendArr, Init.cSendArrOffset + 34, 3)
                    SendArr(Init.cSendArrOffset + 37) = 0          'Account Number
                    Me.Tag = New Button
                    lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
                    lblReplyText.ForeColor = Color.Blue

                    LenInt = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 1230, 1330, Me, True, True)
                    If LenInt = SendArr.Length Then
                        While Not Me.Tag.GetType.IsArray
                            Application.DoEvents()
                        End While
                        ReplyArr = Me.Tag
                        Me.Tag = Nothing
                        sheet.Cells(irow, cMainGrid.ReplyCode).Text = Utility.GetNumber(ReplyArr, frmReturnedInstOrders.FldReply.RepCode, 4)
                        sheet.Cells(irow, cMainGrid.Status).Text = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, frmReturnedInstOrders.FldReply.RepText, 40))

                        If Val(sheet.Cells(irow, cMainGrid.ReplyCode).Text) = 0 Then
                            sheet.Cells(irow, cMainGrid.NOrderId).Text = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 72, 16))
                            ' RRFlag is set to "N" here, not read from the reply as in the first
                            ' layout.
                            sheet.Cells(irow, cMainGrid.RRFlag).Text = "N"
                            sheet.Cells(irow, cMainGrid.NOrderDate).Text = Mid(Utility.GetTimeStr(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8)), False), 1, 10)
                            sheet.Cells(irow, cMainGrid.NOrderTime).Text = Mid(Utility.GetTimeStr(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8)), False), 12, 8)
                        End If
                        If Val(sheet.Cells(irow, cMainGrid.ReplyCode).Text) = 0 Then
                            suceessCnt += 1
                        End If
                        ' Only this layout updates the status label after each row, using the
                        ' reply or a transmission-error message.
                        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr)
                    Else
                        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                End If
            End If
        Next
        ' Runs once after every ticked row has been tried, so the log and the pending-orders file
        ' reflect all replies.
        SaveToFile()
        sheet = Nothing
    End Sub
    ''' <summary>
    ''' The button stays disabled for the whole wait, because Application.DoEvents in the loop would
    ''' otherwise let a second click start another request inside the first.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False
        Dim SendArr() As Byte
        Dim ReplyArr() As Byte
        Dim LenInt As Integer
        Dim ReplyByteArr() As Byte
        SendArr = Utility.GetSendArr(PacketRequestId)

        ' Placeholder non-array Tag, replaced by each incoming reply chunk.
        Me.Tag = New Button

        ' The shared receive buffer is emptied before sending. After the wait, the whole reply is
        ' read from it.
        Init.SocketRcvArr = New Byte(-1) {}
        LenInt = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        If LenInt = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Returned Institutional Orders Query Sent, Waiting for Reply !")
            ExitFlag = False
            ' False until the first chunk arrives. After the loop it is reused to mean that reply
            ' bytes were received.
            Dim First As Boolean = False
            ' The loop ends when UMSArrived sets ExitFlag, when the form closes, or when the bytes
            ' gathered so far are exactly one 72-byte header with no records.
            While Not ExitFlag

                If Me.Tag.GetType.IsArray Then
                    ReplyArr = Me.Tag
                    Me.Tag = New Button
                    If Not First Then
                        ' The first chunk sizes the buffer, and later chunks are appended at its
                        ' end. For example, a 480-byte chunk followed by a 140-byte one gives 620
                        ' bytes, with the second copied from index 480.
                        ReDim Preserve ReplyByteArr(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, ReplyByteArr, 0, ReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyByteArr(ReplyByteArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, ReplyByteArr, ReplyByteArr.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    First = True
                    ' Only a buffer of exactly 72 bytes, one header and no records, ends the loop
                    ' here. Longer replies wait for UMSArrived.
                    If ReplyByteArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            ' When the form closed during the wait, only the reply node is removed. The grid and
            ' the log are left untouched.
            If FormClosingFlag Then
                Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If
            ' The chunks gathered in the loop serve only the header-only check. The data that gets
            ' logged comes from Init.SocketRcvArr.
            ReplyByteArr = Init.SocketRcvArr
            First = IIf(ReplyByteArr.Length = 0, False, True)
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If First = True Then
                ' Records are logged only when the header reports success. Otherwise an empty
                ' array is logged, so the log is rewritten without reply records.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyByteArr) = Init.eFBStatus.eFBStatus_Success Then
                    saveRetInstOrd(ReplyByteArr)
                Else
                    ReplyByteArr = New Byte(-1) {}
                    saveRetInstOrd(ReplyByteArr)
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Returned Institutional Orders Query Processed!")
                ReplyByteArr = New Byte(-1) {}
                saveRetInstOrd(ReplyByteArr)
            End If
            ' The grid is always rebuilt from the log file just written, not from the reply bytes,
            ' so the screen matches the log.
            nFillGridData()
            ConfMainGrid()
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the last saved log when the form first appears, without sending any request.
    ''' </summary>
    Private Sub frmReturnedInstOrders_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        nFillGridData()
    End Sub

    ''' <summary>
    ''' The header text is chosen by Serieswise first and then Clientwise. If neither is set,
    ''' Init.RepHeaderStr keeps whatever value it already had. The print range is the anchor-to-lead
    ''' cell range of the current selection.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        If Serieswise = True Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/l" & "Returned Inst. Orders Report(Serieswise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r" & "/p" & "/n"
        ElseIf Clientwise = True Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/l" & "Returned Inst. Orders Report(Clientwise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r" & "/p" & "/n"
        End If
        With Module1.pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With
        ' A disposed print options form is replaced with a new instance before it is used again.
        If printopts.IsDisposed Then
            printopts = New printopts()
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "DataLogging"
    ''' <summary>
    ''' Writes each reply record as one pipe-separated line of 12 fields: series, quantity, raw
    ''' price, protection, reason id, retention, days, order id, transtype, buy/sell flag, client
    ''' code and time. The price stays unscaled. nFillGridData reads the fields back by these
    ''' indexes and divides the price by 100.
    ''' </summary>
    Private Sub saveRetInstOrd(ByRef ReplyArr() As Byte)
        Dim irow As Integer
        Dim tmpRow As DataRow
        Dim tmpCol As New DataColumn
        Dim TotRows As Integer
        Dim LastCol, tmpRowId As Integer
        Dim DLFileName As String = "DL_RET_INST_ORD.dat"
        ' The record count comes from Utility.GetDLRows, given the 68-byte record size. Offsets
        ' start after the first 72-byte header.
        TotRows = Utility.GetDLRows(ReplyArr, frmReturnedInstOrders.FldReplyDet.TotSize)
        LastCol = 72                          'Set then Start Position
        Dim reasonId, reasonCode As Integer
        Dim TempStr As String = ""
        For irow = 1 To TotRows
            reasonId = 0
            reasonCode = 0
            TempStr = TempStr & Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.SeriesId, 4).ToString & "|"        'SeriesId
            TempStr = TempStr & Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Quantity, 4).ToString & "|"          '"Quantity"
            TempStr = TempStr & Utility.GetNumberBoth(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Price, 4).ToString & "|"         '"Price"
            TempStr = TempStr & Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Protection, 4).ToString & "|"        '"Protection"
            TempStr = TempStr & Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.ReasonId, 4).ToString & "|"          '"ReasonId"
            TempStr = TempStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Duration, 3)) & "|"      '"Retention"
            TempStr = TempStr & Utility.GetNumber(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.NoofDays, 2).ToString & "|"          '"Days
            TempStr = TempStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.TransactionId, 16)) & "|"   '"OrderId
            TempStr = TempStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.Transtype, 1)) & "|"   '"Transtype" 'buy-sale field
            TempStr = TempStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.BuySellFlag, 1)) & "|"   '"BuySellFlag" 'whether buy or sale, saved again because there is no other field for the flag
            TempStr = TempStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.InstClientCode, 12)) & "|"   '"InstClientCode" 'client details
            ' Only characters 12-19 of the formatted timestamp are kept, the same time part that
            ' Resubmit stores.
            TempStr = TempStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, LastCol + frmReturnedInstOrders.FldReplyDet.TimeStamp, 8), False), 12, 8)  '"TimeStamp" 'Time
            TempStr = TempStr & vbNewLine

            ' Records are stepped 68 bytes apart. After each sixth record the offset jumps to the
            ' first record of the next packet: irow / 6 * Init.RepPacketSize + 72.
            ' For example, irow 6 gives RepPacketSize + 72.
            LastCol = LastCol + frmReturnedInstOrders.FldReplyDet.TotSize
            If irow Mod 6 = 0 Then LastCol = irow / 6 * Init.RepPacketSize + 72
        Next
        ' The log is overwritten, not appended, so it always holds just the latest reply or the
        ' latest SaveToFile result.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & DLFileName, TempStr, False)
    End Sub
    ''' <summary>
    ''' Rebuilds tmpTable from the log. Each line is split on "|" and must have at least 12 fields,
    ''' indexed as saveRetInstOrd and SaveToFile write them. If the file is missing, the table keeps
    ''' its current rows and only the row colouring runs.
    ''' </summary>
    Public Function nFillGridData()
        Dim TempStr As String
        Dim DLFileName As String = "DL_RET_INST_ORD.dat"
        TempStr = Init.PathStr & "\" & DLFileName
        Dim objReader As StreamReader
        Dim Line As String
        Dim tmpArray As New ArrayList
        Dim BuySell As String
        Dim i, tmpCount, tmpRowId As Integer
        Dim splitValArr() As String
        Dim tmpRow As DataRow
        Dim tmpStr, nStr, nTimeDate As String
        Dim tmpReasonCode As Integer
        tmpCount = 0
        If System.IO.File.Exists(TempStr) Then
            objReader = New StreamReader(TempStr)
            ' All lines are read first. The table is cleared only after reading, just before it is
            ' refilled.
            Line = objReader.ReadLine()
            Do Until Line Is Nothing
                tmpArray.Add(Line)
                Line = objReader.ReadLine()
                tmpCount = tmpCount + 1
            Loop
            tmpTable.Rows.Clear()
            For i = 0 To tmpArray.Count - 1
                BuySell = tmpArray(i).ToString
                splitValArr = BuySell.Split("|")
                tmpRow = tmpTable.NewRow
                tmpRow("selFlag") = False
                ' Field 9 holds the buy/sell initial, and B gives Buy.
                tmpRow("BuySell") = IIf(splitValArr(9).ToString = "B", "Buy", "Sell")
                tmpRow("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Val(splitValArr(0))))
                tmpRow("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Val(splitValArr(0))))
                tmpRow("Maturity") = Utility.GetSeriesContractMonth(Val(splitValArr(0)))
                If Utility.GetProductType(Val(splitValArr(0))) = "CO" Then
                    tmpRow("CallPut") = IIf(Utility.GetSeriesCallPut(Val(splitValArr(0))) = "C", "Call", "Put")
                    tmpRow("StrikePrice") = Format(Utility.GetSeriesStrikePrice(Val(splitValArr(0))) / 100, "#0.00")
                End If

                ' Val turns missing or non-numeric text into 0 instead of raising an error.
                tmpRow("PendingQuantity") = Val(splitValArr(1))
                tmpRow("Price") = Val(splitValArr(2)) / 100              'the price is devided by 100 because in the database it is in a different format
                tmpRow("Retention") = splitValArr(5).ToString
                ' As in FillGridData, Days is set only for GTD retention.
                If tmpRow("Retention") = "GTD" Then
                    tmpRow("Days") = Val(splitValArr(6))
                End If
                tmpRow("OrderId") = splitValArr(7).ToString
                ' Field 8 is the transaction type initial, which GetOrderTypeName turns into the
                ' shown order type.
                nStr = splitValArr(8).ToString
                tmpRow("OrderType") = Utility.GetOrderTypeName(nStr, False)
                tmpRow("ClientType") = "Institutional"
                tmpRow("ClientCode") = splitValArr(10).ToString
                tmpRow("Time") = splitValArr(11).ToString
                tmpReasonCode = Val(splitValArr(4))
                tmpRow("ReasonId") = Microsoft.VisualBasic.Left(Utility.GetReasonForRetOrd(tmpReasonCode), 40)
                tmpRow("Status") = ""
                ' A freshly loaded row counts as not yet resubmitted, so SaveToFile will write it
                ' back to the log.
                tmpRow("ReplyCode") = -1
                tmpRow("SeriesCode") = Val(splitValArr(0))
                tmpRow("ReasonCode") = tmpReasonCode
                tmpRow("NOrderId") = ""
                tmpRow("RRFlag") = ""
                tmpRow("NOrderDate") = ""
                tmpRow("NOrderTime") = ""
                tmpTable.Rows.Add(tmpRow)
            Next
            ConfMainGrid()
            objReader.Close()
        End If
        ' Colours rows by index, with Sell in red and everything else in blue. It runs whether or
        ' not the file existed.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            Dim row As Row = MainGrid.Sheets(0).Rows(i)
            row.ForeColor = IIf(tmpTable.Rows(i)("BuySell") = "Sell", Color.Red, Color.Blue)
        Next
    End Function
    ''' <summary>
    ''' Rows with a nonzero reply code are written back to the log in the 12-field format. This
    ''' covers -1 for rows never sent and any failure code. Rows with code 0 were accepted: each is
    ''' hidden, appended to the pending-orders log and followed by a re-read of that log.
    ''' </summary>
    Function SaveToFile()
        Dim irow As Integer
        Dim tmpStr As String
        Dim sb As New StringBuilder
        Dim sb2 As New StringBuilder
        Dim sheet As FarPoint.Win.Spread.SheetView
        sheet = MainGrid.Sheets(0)
        For irow = 0 To sheet.RowCount - 1
            ' Column 19 is ReplyCode. An empty cell also gives 0 through Val and is handled as
            ' accepted.
            If Val(sheet.Cells(irow, 19).Text) <> 0 Then
                tmpStr = Trim(sheet.Cells(irow, 20).Text) & "|"                 'Series ID
                tmpStr = tmpStr & Trim(sheet.Cells(irow, 7).Text) & "|"          'Quantity
                ' Price and protection are multiplied back by 100 into the raw form the loader
                ' divides again. For example, 123.45 is written as 12345.
                tmpStr = tmpStr & (Val(sheet.Cells(irow, 8).Text) * 100).ToString & "|"  'Price 
                tmpStr = tmpStr & (Val(sheet.Cells(irow, 9).Text) * 100).ToString & "|"  'Protection
                tmpStr = tmpStr & Trim(sheet.Cells(irow, 21).Text) & "|"  'ReasonId
                tmpStr = tmpStr & sheet.Cells(irow, 10).Text & "|"          'Retention
                tmpStr = tmpStr & Trim(sheet.Cells(irow, 11).Text) & "|"  'Days
                tmpStr = tmpStr & sheet.Cells(irow, 12).Text & "|"          'OrderID
                ' Only the first letter of the order type name is stored. On reload,
                ' GetOrderTypeName receives this letter.
                tmpStr = tmpStr & Mid(sheet.Cells(irow, 13).Text, 1, 1) & "|"  'transactiontype
                tmpStr = tmpStr & Mid(sheet.Cells(irow, 1).Text, 1, 1) & "|"  'BuySellFlag
                tmpStr = tmpStr & sheet.Cells(irow, 15).Text & "|"          'InstclientCode
                tmpStr = tmpStr & sheet.Cells(irow, 16).Text                    'Timestamp
                tmpStr = tmpStr & vbNewLine
                sb.Append(tmpStr)
            Else
                ' Hiding the row first stops a later SaveToFile from appending the same accepted
                ' order to the pending log again.
                If sheet.Rows(irow).Visible = True Then
                    sheet.Rows(irow).Visible = False
                    SaveToPendInst(irow)
                    Start.ReReadPendOrdFile()
                End If
            End If
        Next
        sheet = Nothing
        ' The log is overwritten with the rows that were not accepted. Accepted rows disappear
        ' from it.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_RET_INST_ORD.dat", sb.ToString, False)
    End Function

    ''' <summary>
    ''' Appends one accepted order to the pending-orders log. The field order is SeriesCode,
    ''' Quantity, Price, Protection, Retention, Days, Buy/Sell initial, RR flag initial, new order
    ''' id, ClientCode, new order time, order type code, new order date. Price and Protection are
    ''' multiplied back by 100 into the raw form the other writers of the log use.
    ''' </summary>
    Function SaveToPendInst(ByVal tmpRowId As Integer)
        Dim tmpStr As String = ""
        tmpStr = Init.PathStr & "\DL_PEND_INST_ORD.dat"
        Dim sheet2 As FarPoint.Win.Spread.SheetView = MainGrid.Sheets(0)
        Dim inStr As String = ""
        ' Columns 22 to 25 hold the new order id, RR flag, date and time written by Resubmit when
        ' the reply code is 0.
        inStr = inStr & sheet2.Cells(tmpRowId, 20).Text & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 7).Text & "|"
        inStr = inStr & (Val(sheet2.Cells(tmpRowId, 8).Text) * 100).ToString & "|"
        inStr = inStr & (Val(sheet2.Cells(tmpRowId, 9).Text) * 100).ToString & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 10).Text & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 11).Text & "|"
        inStr = inStr & Mid(sheet2.Cells(tmpRowId, 1).Text, 1, 1) & "|"
        inStr = inStr & Mid(sheet2.Cells(tmpRowId, 23).Text, 1, 1) & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 22).Text & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 15).Text & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 25).Text & "|"
        ' The order type name shown in the grid is converted back to a code through
        ' Utility.GetOrderType.
        inStr = inStr & Utility.GetOrderType(sheet2.Cells(tmpRowId, 13).Text) & "|"
        inStr = inStr & sheet2.Cells(tmpRowId, 24).Text
        inStr = inStr & vbNewLine
        sheet2 = Nothing
        ' Append mode adds one line per accepted order after whatever the pending log already
        ' holds.
        My.Computer.FileSystem.WriteAllText(tmpStr, inStr, True)
    End Function
#End Region

#Region "property and functions"

    ''' <summary>
    ''' Only the designer setup runs here. Grid columns and message routing are set up in Load.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region " Keyup Key down events"
    ''' <summary>
    ''' Escape closes the form on key up as well as on key down.
    ''' </summary>
    Private Sub frmReturnedInstOrders_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Toggles grouping through Utility.SetGrouping, then reapplies the column layout, header text
    ''' and cell types.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Applies the grouping policy picked in the combo box to the grid.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
#Region "set color"
    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid skin. Load calls it before any grid setup, and it returns True on every path.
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
        btnResubmit.ForeColor = clsCustColor.ActionButton_ForeColor
        btnResubmit.BackColor = clsCustColor.ActionButton_BackColor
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
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
#End Region
End Class
