' Shows the signed-in trader's pending spread orders from the SpreadOrders table in MainGrid. From
' that grid the user can remove one order or all of them, change quantity, price, retention and
' days in place, reprice an order at the available price, print, export, and view one order's
' OrderLog history in a second grid. nFillGridData is the one reload path: it stops RefreshTimer,
' queries rows for Init.TraderCd and Init.MemberCd with RemQty above zero and DelFlag false,
' rewrites every grid row and restarts the timer, and the timer reloads again only when UpdateFlag
' is set and no edit is open. Editing is a two-step cycle driven by btnChange's caption, with
' CurrRow, ModiFlag and the Org fields carrying the row and its saved values between the first
' click, Escape and SubmitModiOrders. A separate group of routines reads fixed-layout binary reply
' packets made of a 72-byte header and six records, and writes or reads the same records as
' pipe-separated lines in two .dat files under Init.PathStr.
Imports System.IO
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports System.Globalization

Public Class frmPendingSpreadOrders

#Region "struct definition"
    ''' <summary>
    ''' Byte offsets into a modify-order reply. Each member is where a field starts, so a field's
    ''' width is the gap to the next member: ReplyText runs from 16 to 56 for 40 bytes, and TimeStmp
    ''' from 90 to TotalSize 98 for 8 bytes. Bytes 0 to 3 have no member.
    ''' </summary>
    Public Enum PendOrdModiReply As Integer
        MsgType = 4
        MsgTag = 8
        ReplyCode = 12
        ReplyText = 16
        MembCode = 56
        TraderCode = 63
        SeriesId = 70
        OrderId = 74
        TimeStmp = 90
        TotalSize = 98
    End Enum
    ''' <summary>
    ''' Same offsets as PendOrdModiReply, member for member, so either reply can be read with one
    ''' set of positions.
    ''' </summary>
    Public Enum PendOrdModiReplySL As Integer
        MsgType = 4
        MsgTag = 8
        ReplyCode = 12
        ReplyText = 16
        MembCode = 56
        TraderCode = 63
        SeriesId = 70
        OrderId = 74
        TimeStmp = 90
        TotalSize = 98
    End Enum
    ''' <summary>
    ''' Offsets into a modify-order request, read the same way as the reply enums: NoDays takes 2
    ''' bytes (24 to 26), OrderId 16 bytes (26 to 42), ClientCode 12 bytes (46 to 58), and
    ''' ClientType, BuySell, OrdType and RiskReducing one byte each up to TotalSize 62. SerriesId is
    ''' spelled as it stands and must be referenced that way.
    ''' </summary>
    Public Enum PendOrdModiRqst As Integer
        MsgType = 4
        MsgTag = 8
        SerriesId = 12
        Qty = 16
        Price = 20
        NoDays = 24
        OrderId = 26
        Duration = 42
        ClientCode = 46
        ClientType = 58
        BuySell = 59
        OrdType = 60
        RiskReducing = 61
        TotalSize = 62
    End Enum
    ''' <summary>
    ''' The SL request inserts a 4-byte ProtectVal at 24, which pushes NoDays to 28, and places the
    ''' one-byte fields before OrderId, so no offset after Price matches PendOrdModiRqst; OrderId is
    ''' at 33 here against 26 there, and TotalSize is 65 against 62.
    ''' </summary>
    Public Enum PendOrdModiRqstSL As Integer
        MsgType = 4
        MsgTag = 8
        SerriesId = 12
        Qty = 16
        Price = 20
        ProtectVal = 24
        NoDays = 28
        ClientType = 30
        BuySell = 31
        Reserved = 32
        OrderId = 33
        ClientCode = 49
        Duration = 61
        TotalSize = 65
    End Enum

    ''' <summary>
    ''' Header of a pending-SL reply packet, with Count as a 2-byte field at 70 ending at the
    ''' 72-byte header size TotSize. PacketRepCount is not an offset but the number of detail
    ''' records per packet, the same 6 that savePendSLOrd uses when it skips a header after every
    ''' sixth record.
    ''' </summary>
    Public Enum PendSLFldReply As Integer
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' Offsets within one 65-byte detail record, relative to the record's own start; savePendSLOrd
    ''' adds them to a running offset. Widths follow from the gaps: OrderId 25 to 41 is 16 bytes,
    ''' Duration 41 to 45 is 4, ClientCode 45 to 57 is 12 and TimeStamp 57 to 65 is 8. A full packet
    ''' is therefore 72 + 6 x 65 = 462 bytes, the literal used as packet size elsewhere.
    ''' </summary>
    Public Enum PendSLFldReplyDet As Integer
        SeriesId = 0
        TotQty = 4
        PendQty = 8
        Price = 12
        Protection = 16
        NoofDays = 20
        OrderType = 22
        BuySellFlag = 23
        ClientType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        TimeStamp = 57
        TotSize = 65
    End Enum

#End Region
#Region " MainGrid "

    ''' <summary>
    ''' Column indices of MainGrid; TotCols (18) is the column count set in ConfMainGrid. The edit
    ''' code in KeyDown, btnChange_Click and SubmitModiOrders uses the literals 5, 6, 9 and 10,
    ''' which are RemQty, Price, Duration and Days here. Inserting or moving a member before Days
    ''' shifts those columns away from the code that locks, reads and restores them.
    ''' </summary>
    Enum cMainGrid As Integer
        BadlaType = 0
        NrMthSeriesCode
        FrMthSeriesCode
        OrderId
        Qty
        RemQty
        Price
        AvaQty
        AvaPrice
        Duration
        Days
        OrdType
        OrdDate
        ClientType
        ClientCode
        NrMthSeriesId
        FrMthSeriesId
        TranId
        TotCols
    End Enum
#End Region
#Region " OrderLog Grid"
    ''' <summary>
    ''' Column indices of OrderHistoryGrid; TotCols (10) is its column count. GetOrderHistory writes
    ''' cells by the literals 0 to 7, which match OrderTime through OrderId in this order.
    ''' </summary>
    Enum cOrdLogGrid As Integer
        OrderTime = 0
        OrderType
        SeriesCode
        BuyORSell
        OrderQty
        Price
        TradeQty
        OrderId
        TranId
        ParTranId
        TotCols
    End Enum
#End Region

    ''' <summary>
    ''' Read only by RefreshTimer_Tick, which reloads the grid while this is True and no edit is
    ''' open, then clears it; nothing in this class sets it to True.
    ''' </summary>
    Public UpdateFlag As Boolean = False
    ''' <summary>
    ''' Export copy of the grid. Its fourteen columns are created once in Load, and ExportData and
    ''' MnuMark_Click clear its rows and refill them from the grid's cell text before handing it to
    ''' frmExport as the data to export.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column that was active after the last LeaveCell; when the new column differs, the search
    ''' label is cleared.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Caption used in the export dialog text and passed to frmExport as the entry name.
    ''' </summary>
    Dim FormName As String = "Pending Spread Orders"
    Dim tmpChange As Boolean
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Choose which header BtnPrint_Click writes into Init.RepHeaderStr. Serieswise wins if both
    ''' are set, and if neither is set, whatever header earlier code left there is printed.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean

    'Pending order Change/Modification variables
    Dim ModiFlag As Integer = 0
    ''' <summary>
    ''' Row being edited, or -1 when no edit is open; it is set on the first Change click and reset
    ''' after Submit or Escape.
    ''' </summary>
    Dim CurrRow As Integer = -1
    ''' <summary>
    ''' Snapshot of the edited row's quantity, price, retention and days, taken on the first Change
    ''' click. Escape writes these back into the cells, and SubmitModiOrders subtracts OrgQty from
    ''' the new quantity to get the change it applies.
    ''' </summary>
    Dim OrgQty As Integer
    Dim OrgPrice As Decimal
    Dim OrgProPrice As Decimal
    Dim OrgRetation As String
    Dim OrgDays As Integer

    Dim PendOrdModiPackRqstId As Object = 1202
    Dim PendOrdModiPackRplyId As Object = 1302
    Dim PendOrdModiSLPackRqstId As Object = 1231
    Dim PendOrdModiSLPackRplyId As Object = 1331

    ''' <summary>
    ''' Stores the form's position through Utility so that setFormPosition in Load can restore it
    ''' next time.
    ''' </summary>
    Private Sub frmPendingSpreadOrders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Call Utility.getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Form-level shortcuts. Escape cancels an open edit or, with none open, closes the form.
    ''' Shift+F1 and Delete remove the active order, Shift+F2 toggles Change, and Shift+F3 removes
    ''' all.
    ''' </summary>
    Private Sub frmPendingSpreadOrders_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' An open edit is undone here without touching the database, because nothing has
                ' been written yet; in this class SubmitModiOrders is called only from the Submit
                ' click.
                If ModiFlag = 1 Then
                    btnChange.Text = "C&hange"
                    btnRemove.Enabled = True
                    btnRemoveAll.Enabled = True
                    BtnPrint.Enabled = True
                    btnRefresh.Enabled = True
                    MainGrid.ContextMenuStrip = ContextMenuStrip1
                    ModiFlag = 0
                    If CurrRow = -1 Then
                        Me.Close()
                    End If
                    ' Columns 5, 6, 9 and 10 are RemQty, Price, Duration and Days in cMainGrid;
                    ' relocking them with a white background ends the row's edit state.
                    MainGrid.Sheets(0).Cells(CurrRow, 5).Locked = True
                    MainGrid.Sheets(0).Cells(CurrRow, 5).BackColor = System.Drawing.Color.White
                    MainGrid.Sheets(0).Cells(CurrRow, 6).Locked = True
                    MainGrid.Sheets(0).Cells(CurrRow, 6).BackColor = System.Drawing.Color.White
                    MainGrid.Sheets(0).Cells(CurrRow, 9).Locked = True
                    MainGrid.Sheets(0).Cells(CurrRow, 9).BackColor = System.Drawing.Color.White
                    MainGrid.Sheets(0).Cells(CurrRow, 10).Locked = True
                    MainGrid.Sheets(0).Cells(CurrRow, 10).BackColor = System.Drawing.Color.White
                    ' The quantity, price, retention and days text are restored to the values
                    ' saved when editing began.
                    MainGrid.Sheets(0).Cells(CurrRow, 5).Text = OrgQty
                    MainGrid.Sheets(0).Cells(CurrRow, 6).Text = OrgPrice
                    MainGrid.Sheets(0).Cells(CurrRow, 9).Text = OrgRetation
                    MainGrid.Sheets(0).Cells(CurrRow, 10).Text = OrgDays
                    CurrRow = -1
                Else
                    Me.Close()
                End If
            ' Each Case value is computed with bitwise And after the Booleans convert to integers,
            ' True being -1 with all bits set. With Shift down and btnRemove enabled, Keys.F1 And
            ' -1 And -1 stays Keys.F1 (112) and matches the pressed key. If either condition is
            ' False the value becomes 0, which a pressed F1 cannot match, so the case is skipped.
            ' The other cases work the same way, and the Delete case tests only the enabled
            ' button.
            Case Keys.F1 And e.Shift And btnRemove.Enabled = True
                Call btnRemove_Click(btnRemove, New System.EventArgs)
            Case Keys.Delete And btnRemove.Enabled = True
                Call btnRemove_Click(btnRemove, New System.EventArgs)
            Case Keys.F2 And e.Shift
                ' btnChange_Click ignores its arguments, so Nothing is passed for both.
                Call btnChange_Click(Nothing, Nothing)
            Case Keys.F3 And e.Shift And btnRemoveAll.Enabled = True
                Call btnRemoveAll_Click(btnRemoveAll, New System.EventArgs)
        End Select
    End Sub
    ''' <summary>
    ''' Restores the saved position and colours, then defines tmpTable's fourteen export columns in
    ''' the same order as the column names listed by ExportData and MnuMark_Click. It then
    ''' configures both grids and shows only the main one. Adding a column whose name already exists
    ''' to a DataTable throws, so the schema is built here once and other code only clears rows.
    ''' </summary>
    Private Sub frmPendingSpreadOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call Utility.setFormPosition(Me)
        Call SetColor()

        Dim dc As New DataColumn
        dc = New DataColumn
        dc.ColumnName = "BadlaType"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 5
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "NrMthSeriesCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 15
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "FrMthSeriesCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 15
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "OrderId"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 15
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Qty"
        dc.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Price"
        dc.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "AvaQty"
        dc.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "AvaPrice"
        dc.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Duration"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 3
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Days"
        dc.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "OrdType"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 5
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "OrdDate"
        dc.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ClientType"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 5
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ClientCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 12
        tmpTable.Columns.Add(dc)

        ' Lets every column sort by header click and starts the sheet sorted on the Badla Type
        ' column.
        Call MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(cMainGrid.BadlaType)

        ' Panel2 holds the history grid and starts hidden. The grouping handlers pick their grid
        ' from which panel is collapsed, so one of the two must be collapsed for them to act.
        SplitContainer1.Panel2Collapsed = True

        ConfMainGrid()
        ConfOrdLogGrid()

        ' Starts the LeaveCell comparison at the sort column.
        LastCol = cMainGrid.BadlaType

    End Sub

    ''' <summary>
    ''' Sets the column count, headers, widths, alignment and cell types of MainGrid. It runs at
    ''' load, again after each grouping change and after nFillGridData1, so a layout change made
    ''' elsewhere is overwritten on those calls. Being a Function with no Return, it returns
    ''' Nothing.
    ''' </summary>
    Public Function ConfMainGrid()

        Dim NumCell1 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim NumCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim NumProtCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim DateCell1 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim DateCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim NumDaysCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ComboCell As New FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim NumRetCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim KeyMap As New FarPoint.Win.Spread.InputMap

        ' Retention choices for the Duration column; only "GTD" unlocks Days, both when editing
        ' starts and in EditModeOff.
        ComboCell.Items = New String() {"GFD", "GTD", "GTC"}

        ' Maps Tab and Escape to no Spread action in the WhenAncestorOfFocused input map, so the
        ' grid does not act on these keys itself while it or a child holds focus.
        KeyMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        KeyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        KeyMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        KeyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        DateCell1.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCell1.UserDefinedFormat = "dd MMM"

        DateCell.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCell.UserDefinedFormat = "dd/MM/yyyy HH:mm:ss"

        NumCell1.DecimalPlaces = 2
        NumCell1.MaximumValue = 999999999999.99
        NumCell.DecimalPlaces = 2
        NumCell.MaximumValue = 999999999999.99
        NumProtCell.DecimalPlaces = 2
        NumProtCell.MaximumValue = 999999999999.99
        ' NumDaysCell allows whole numbers up to 999999 and is the cell type for RemQty and
        ' AvaQty. NumRetCell allows whole numbers up to 366 and is used for Days. NumCell gives
        ' Price and AvaPrice two decimal places.
        NumDaysCell.DecimalPlaces = 0
        NumDaysCell.MaximumValue = 999999
        NumRetCell.DecimalPlaces = 0
        NumRetCell.MaximumValue = 366

        ComboCell.MaxLength = 5

        Dim grd As SheetView = MainGrid.Sheets(0)
        With grd
            .ColumnCount = cMainGrid.TotCols
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.BadlaType).Text = "Badla Type"
            .ColumnHeader.Cells(0, cMainGrid.BadlaType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BadlaType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BadlaType).Width = 70
            .Columns(cMainGrid.BadlaType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesCode).Text = "Near Month Series"
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NrMthSeriesCode).Width = 100
            .Columns(cMainGrid.NrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesCode).Text = "Far Month Series"
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FrMthSeriesCode).Width = 100
            .Columns(cMainGrid.FrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 100
            .Columns(cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Qty).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Qty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Qty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Qty).Width = 70
            .Columns(cMainGrid.Qty).VerticalAlignment = CellVerticalAlignment.Center
            ' Qty stays hidden; the visible column titled Quantity is RemQty. Remove falls back on
            ' the hidden Qty cell, and the history view subtracts RemQty from it.
            .Columns(cMainGrid.Qty).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.RemQty).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.RemQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.RemQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RemQty).Width = 70
            .Columns(cMainGrid.RemQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RemQty).CellType = NumDaysCell

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = NumCell

            .ColumnHeader.Cells(0, cMainGrid.AvaQty).Text = "Available Qty."
            .ColumnHeader.Cells(0, cMainGrid.AvaQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AvaQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaQty).Width = 70
            .Columns(cMainGrid.AvaQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaQty).CellType = NumDaysCell

            .ColumnHeader.Cells(0, cMainGrid.AvaPrice).Text = "Available Price"
            .ColumnHeader.Cells(0, cMainGrid.AvaPrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AvaPrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaPrice).Width = 110
            .Columns(cMainGrid.AvaPrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaPrice).CellType = NumCell

            .ColumnHeader.Cells(0, cMainGrid.Duration).Text = "Retention"
            .ColumnHeader.Cells(0, cMainGrid.Duration).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Duration).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Duration).Width = 80
            .Columns(cMainGrid.Duration).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Duration).CellType = ComboCell

            .ColumnHeader.Cells(0, cMainGrid.Days).Text = "Days"
            .ColumnHeader.Cells(0, cMainGrid.Days).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Days).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Days).Width = 70
            .Columns(cMainGrid.Days).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Days).CellType = NumRetCell

            .ColumnHeader.Cells(0, cMainGrid.OrdType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrdType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrdType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdType).Width = 120
            .Columns(cMainGrid.OrdType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrdDate).Text = "Date"
            .ColumnHeader.Cells(0, cMainGrid.OrdDate).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrdDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdDate).Width = 130
            .Columns(cMainGrid.OrdDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdDate).CellType = DateCell

            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 70
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 120
            .Columns(cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center

            ' The hidden id columns carry the keys the actions need. NrMthSeriesId goes to
            ' SpreadMon after a change or reprice, FrMthSeriesId is stored alongside it, and
            ' TranId identifies the SpreadOrders row for remove, change, reprice and history.
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesId).Text = "NrMthSeriesId"
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NrMthSeriesId).Visible = False
            .Columns(cMainGrid.NrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesId).Text = "FrMthSeriesId"
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FrMthSeriesId).Visible = False
            .Columns(cMainGrid.FrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TranId).Text = "TranId"
            .ColumnHeader.Cells(0, cMainGrid.TranId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.TranId).Visible = False
            .Columns(cMainGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center
        End With

        Call Utility.SetGridRow(MainGrid, 0)

    End Function
    ''' <summary>
    ''' Lays out OrderHistoryGrid the way ConfMainGrid lays out MainGrid. It runs at load and again
    ''' when grouping is changed while the history view is showing.
    ''' </summary>
    Public Function ConfOrdLogGrid()

        Dim NumCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim DateCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim KeyMap As New FarPoint.Win.Spread.InputMap

        KeyMap = OrderHistoryGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        KeyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        KeyMap = OrderHistoryGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        KeyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        DateCell.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCell.UserDefinedFormat = "dd/MM/yyyy HH:mm:ss"

        NumCell.DecimalPlaces = 2
        NumCell.MaximumValue = 999999999999.99

        Dim grd As SheetView = OrderHistoryGrid.Sheets(0)
        With grd
            .ColumnCount = cOrdLogGrid.TotCols
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderTime).Text = "Order Time"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderTime).Width = 130
            .Columns(cOrdLogGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderTime).CellType = DateCell

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderType).Text = "Type"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderType).Width = 70
            .Columns(cOrdLogGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.SeriesCode).Text = "Series Code"
            .ColumnHeader.Cells(0, cOrdLogGrid.SeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.SeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.SeriesCode).Width = 100
            .Columns(cOrdLogGrid.SeriesCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.BuyORSell).Text = "Buy/ Sell"
            .ColumnHeader.Cells(0, cOrdLogGrid.BuyORSell).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.BuyORSell).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.BuyORSell).Width = 70
            .Columns(cOrdLogGrid.BuyORSell).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderQty).Text = "Order Quantity"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderQty).Width = 100
            .Columns(cOrdLogGrid.OrderQty).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cOrdLogGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cOrdLogGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.Price).Width = 110
            .Columns(cOrdLogGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.Price).CellType = NumCell

            .ColumnHeader.Cells(0, cOrdLogGrid.TradeQty).Text = "Trade Quantity"
            .ColumnHeader.Cells(0, cOrdLogGrid.TradeQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cOrdLogGrid.TradeQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.TradeQty).Width = 100
            .Columns(cOrdLogGrid.TradeQty).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderId).Text = "OrderId"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderId).Width = 100
            .Columns(cOrdLogGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.TranId).Text = "TranId"
            .ColumnHeader.Cells(0, cOrdLogGrid.TranId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.TranId).Visible = False
            .Columns(cOrdLogGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.ParTranId).Text = "ParTranId"
            .ColumnHeader.Cells(0, cOrdLogGrid.ParTranId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.ParTranId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.ParTranId).Visible = False
            .Columns(cOrdLogGrid.ParTranId).VerticalAlignment = CellVerticalAlignment.Center

        End With

        Call Utility.SetGridRow(OrderHistoryGrid, 0)

    End Function
    Private Sub MainGrid_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles MainGrid.ButtonClicked

        Dim RowCount As Integer
        Dim ExpCode As String
        Dim ExpCmd As OleDbCommand

    End Sub

    ''' <summary>
    ''' When editing leaves the Retention column (index 9), the Days column (10) on the same row is
    ''' unlocked and shaded only if the new text is "GTD". Otherwise it is locked and whitened, so
    ''' switching from GTD to GTC closes the Days cell again. Focus returns to the grid in both
    ''' cases.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff
        With MainGrid.Sheets(0)
            If .ActiveColumnIndex = 9 Then
                If .ActiveCell.Text = "GTD" Then
                    .Cells(.ActiveRowIndex, 10).Locked = False
                    .Cells(.ActiveRowIndex, 10).BackColor = Init.defBackColorEdit
                    .ActiveColumnIndex = 9
                    MainGrid.Focus()
                Else
                    .Cells(.ActiveRowIndex, 10).Locked = True
                    .Cells(.ActiveRowIndex, 10).BackColor = System.Drawing.Color.White
                    MainGrid.Focus()
                End If
            End If
        End With
    End Sub

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens Spread's search dialog on the active sheet; the comparison binds before
        ' And, so this is a Boolean And of the two tests.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

    End Sub

    ''' <summary>
    ''' Clears the search label only when the column actually changes; moving between rows in one
    ''' column leaves it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link caption holds the state: "Apply Filter" turns auto filter on across every column
    ''' and flips the caption, and any other caption turns it off.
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
    ''' Public entry for other code to reload the grid exactly as the Refresh button does.
    ''' </summary>
    Public Sub RefreshPendingOrder()
        Call btnRefresh_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' nFillGridData has no Try and returns True whenever it completes, so the success message
    ''' appears only after a finished reload. A database error escapes this handler before the
    ''' message is set.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Call nFillGridData()
        Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Pending Spread Order Query Processed!")
    End Sub

    ''' <summary>
    ''' Decodes a binary pending-order reply into rows of tmpTable. OrdType "L" selects 62-byte
    ''' records packed six to a 444-byte packet (72 + 6 x 62); any other value selects 65-byte
    ''' records in 462-byte packets. The record count removes one 72-byte header per packet: for 664
    ''' bytes of SL data, Ceiling(664 / 462) = 2 packets, and (664 - 2 x 72) / 65 = 8 records. Price
    ''' arrives as an integer scaled by 100, so a raw 12345 becomes 123.45.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte, ByRef OrdType As String)

        Dim i As Integer
        Dim TotRec As Integer
        Dim PLRec As Integer
        Dim OffSet As Integer
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpData As String

        If OrdType = "L" Then

            TotRec = Math.Ceiling(ReplyArr.GetLength(0) / 444)
            TotRec = Math.Round((ReplyArr.GetLength(0) - (TotRec * 72)) / 62)

            For i = 1 To TotRec
                ' PLRec is the zero-based packet holding record i, and the second term is the
                ' record's place within that packet. For i = 7, Int(6 / 6) = 1, so OffSet = 1 x
                ' 444 + (7 - 6 - 1) x 62 = 444. The record's fields then begin 72 bytes further
                ' on, at 516, just past the second packet's header.
                PLRec = Int((i - 1) / 6)
                OffSet = (PLRec * 444) + ((i - (PLRec * 6) - 1) * 62)
                tmpData = ""

                tmpRow = tmpTable.NewRow
                tmpRow("SeriesId") = Utility.GetNumber(ReplyArr, OffSet + 72, 4)
                tmpRow("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, OffSet + 72, 4)))
                tmpRow("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, OffSet + 72, 4)))
                tmpRow("Maturity") = Utility.GetSeriesContractMonth(Utility.GetNumber(ReplyArr, OffSet + 72, 4))
                tmpRow("Quantity") = Utility.GetNumber(ReplyArr, OffSet + 80, 4)
                tmpRow("Price") = Utility.GetNumberBoth(ReplyArr, OffSet + 84, 4) / 100
                tmpRow("Protection") = 0
                tmpRow("RetentionDays") = Utility.GetNumber(ReplyArr, OffSet + 88, 2)
                ' Any byte other than "B" is shown as Sell.
                tmpRow("BuySell") = IIf(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 90, 1)) = "B", "Buy", "Sell")
                tmpRow("OrderType") = Utility.GetOrderTypeName(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 91, 1)), False)
                tmpRow("OrderTypeInit") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 91, 1))
                tmpRow("OrderId") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 92, 16))
                tmpRow("Retention") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 108, 4))
                tmpRow("Client") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 112, 12))

                tmpData = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 124, 1))
                If tmpData = "N" Then
                    tmpRow("ClientType") = "Normal"
                ElseIf tmpData = "O" Then
                    tmpRow("ClientType") = "OWN"
                ElseIf tmpData = "I" Then
                    tmpRow("ClientType") = "Institutional"
                End If

                tmpRow("RRFlag") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 125, 1))
                ' Mid keeps 8 characters starting at the 12th (1-based) of GetTimeStr's result.
                tmpRow("Time") = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 126, 8), False), 12, 8)
                tmpRow("ReplyCode") = -1
                tmpTable.Rows.Add(tmpRow)
            Next
        Else

            ' The SL layout matches PendSLFldReplyDet shifted by 72. Quantity at 80 is the PendQty
            ' slot, Protection is read at 88, and the one-byte fields come as order type (94),
            ' buy/sell (95), client type (96), whereas in the limit layout buy/sell (90) precedes
            ' order type (91).
            TotRec = Math.Ceiling(ReplyArr.GetLength(0) / 462)
            TotRec = Math.Round((ReplyArr.GetLength(0) - (TotRec * 72)) / 65)

            For i = 1 To TotRec
                PLRec = Int((i - 1) / 6)
                OffSet = (PLRec * 462) + ((i - (PLRec * 6) - 1) * 65)
                tmpData = ""

                tmpRow = tmpTable.NewRow
                tmpRow("SeriesId") = Utility.GetNumber(ReplyArr, OffSet + 72, 4)
                tmpRow("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, OffSet + 72, 4)))
                tmpRow("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, OffSet + 72, 4)))
                tmpRow("Maturity") = Utility.GetSeriesContractMonth(Utility.GetNumber(ReplyArr, OffSet + 72, 4))
                tmpRow("Quantity") = Utility.GetNumber(ReplyArr, OffSet + 80, 4)
                tmpRow("Price") = Utility.GetNumberBoth(ReplyArr, OffSet + 84, 4) / 100
                tmpRow("Protection") = Utility.GetNumber(ReplyArr, OffSet + 88, 4) / 100
                tmpRow("RetentionDays") = Utility.GetNumber(ReplyArr, OffSet + 92, 2)
                tmpRow("BuySell") = IIf(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 95, 1)) = "B", "Buy", "Sell")
                tmpRow("OrderType") = Utility.GetOrderTypeName(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 94, 1)), False)
                tmpRow("OrderTypeInit") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 94, 1))
                tmpRow("OrderId") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 97, 16))
                tmpRow("Retention") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 113, 4))
                tmpRow("Client") = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 117, 12))

                tmpData = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 96, 1))
                If tmpData = "N" Then
                    tmpRow("ClientType") = "Normal"
                ElseIf tmpData = "O" Then
                    tmpRow("ClientType") = "OWN"
                ElseIf tmpData = "I" Then
                    tmpRow("ClientType") = "Institutional"
                End If

                ' The SL record has no byte for this flag, so RRFlag gets a blank.
                tmpRow("RRFlag") = " "
                tmpRow("Time") = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 129, 8), False), 12, 8)
                tmpRow("ReplyCode") = -1
                tmpTable.Rows.Add(tmpRow)
            Next
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Removes every pending order of the current trader and member in two statements, after the
    ''' optional confirmation. Orders with nothing filled (Qty = RemQty) are flagged DelFlag. Orders
    ''' with a fill keep their row with the unfilled part taken off: Qty 10 and RemQty 4 become Qty
    ''' 6 and RemQty 0. Either way the order drops out of nFillGridData, which lists only rows with
    ''' RemQty above zero and DelFlag false. Rows with UnderProcessFlag set are left untouched by
    ''' both statements.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click

        Dim ExpCode As String
        Dim ExpCmd As OleDbCommand
        Dim ConfirmFlag As Integer
        Dim AltDet As New Utility.AlertMainClass
        Dim AltMain As New Utility.AlertMainSettingsClass
        Dim tmpTable As New DataTable

        AltMain.ReadSettings()
        AltDet = CType(AltMain.AltDet(0), Utility.AlertMainClass)
        ' The first comma-separated field of the alert settings' Confirmation value decides
        ' whether a Yes/No prompt appears; with any value other than "Y" the removal runs without
        ' asking.
        If AltDet.Confirmation.Split(",")(0) = "Y" Then
            ConfirmFlag = MsgBox("ALL Entries will be removed." + vbCrLf + "Are you Sure ?", vbYesNo + vbQuestion)
            If ConfirmFlag = vbNo Then Exit Sub
        End If

        ' The two updates are not wrapped in a transaction, so if the second fails, the deletions
        ' made by the first stay and the error text goes to the status line.
        Try
            ExpCode = "UPDATE SpreadOrders SET DelFlag=True WHERE TraderCode=? AND MemberCode=?"
            ExpCode = ExpCode & " AND Qty = RemQty AND NOT UnderProcessFlag AND NOT DelFlag "

            ExpCmd = New OleDbCommand(ExpCode, Init.Cn)
            ' OLE DB binds "?" placeholders by position, so the parameters must be added in the
            ' order TraderCode and MemberCode appear in the SQL. If(x, "") passes an empty string
            ' when the code is Nothing.
            ExpCmd.Parameters.AddWithValue("@TraderCode", If(Init.TraderCd, ""))
            ExpCmd.Parameters.AddWithValue("@MemberCode", If(Init.MemberCd, ""))
            ExpCmd.ExecuteNonQuery()

            ' Rows flagged by the first statement are excluded here by NOT DelFlag, and they also
            ' fail Qty <> RemQty, so no row is changed by both statements.
            ExpCode = "UPDATE SpreadOrders SET Qty=Qty-RemQty, RemQty=0 WHERE TraderCode=? AND MemberCode=?"
            ExpCode = ExpCode & " AND Qty <> RemQty AND NOT UnderProcessFlag AND NOT DelFlag "

            ExpCmd = New OleDbCommand(ExpCode, Init.Cn)
            ExpCmd.Parameters.AddWithValue("@TraderCode", If(Init.TraderCd, ""))
            ExpCmd.Parameters.AddWithValue("@MemberCode", If(Init.MemberCd, ""))

            ExpCmd.ExecuteNonQuery()
            Call nFillGridData()
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Order removed.")
        Catch ex As Exception
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the active order. It reads the SpreadOrders row by the hidden TranId and stops if
    ''' that row is under process, then asks for confirmation if configured. It then either flags
    ''' the row deleted when nothing is filled or trims it to its filled quantity, by the same rule
    ''' as Remove All: Qty 10 with RemQty 10 sets DelFlag, and Qty 10 with RemQty 3 becomes Qty 7
    ''' with RemQty 0.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim ExpCode As String
        Dim ExpCmd As OleDbCommand
        Dim ConfirmFlag As Integer
        Dim AltDet As New Utility.AlertMainClass
        Dim AltMain As New Utility.AlertMainSettingsClass
        Dim Qty, RemQty As Integer
        Dim DT As New DataTable
        Dim DA As OleDbDataAdapter

        If MainGrid.Sheets(0).RowCount = 0 Then
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Select an order to remove.")
            Exit Sub
        End If

        ExpCode = "SELECT * FROM SpreadOrders WHERE TranId = ?"

        ExpCmd = New OleDbCommand(ExpCode, Init.Cn)
        ' Val reads the leading number from the cell text and CInt makes it the integer key; text
        ' without a number becomes 0, which the SELECT then matches against TranId 0.
        ExpCmd.Parameters.AddWithValue("@TranId", CInt(Val(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.TranId).Text)))

        DT.Clear()
        DA = New OleDbDataAdapter(ExpCmd)
        DA.Fill(DT)
        If DT.Rows.Count > 0 Then
            If DT.Rows(0)("UnderProcessFlag") Then
                MsgBox("Order is under process.")
                Exit Sub
            End If
        End If

        AltMain.ReadSettings()
        AltDet = CType(AltMain.AltDet(0), Utility.AlertMainClass)
        If AltDet.Confirmation.Split(",")(0) = "Y" Then
            ConfirmFlag = MsgBox("This Entry will be removed." + vbCrLf + "Are you Sure ?", vbYesNo + vbQuestion)
            If ConfirmFlag = vbNo Then Exit Sub
        End If
        With MainGrid.Sheets(0)
            ' Quantities come from the database row when one was found, since the grid shows
            ' values from its last reload; only when no row matched are the hidden Qty and visible
            ' RemQty cells used.
            If DT.Rows.Count > 0 Then
                Qty = DT.Rows(0)("Qty")
                RemQty = DT.Rows(0)("RemQty")
            Else
                Qty = .Cells(.ActiveRowIndex, cMainGrid.Qty).Value
                RemQty = .Cells(.ActiveRowIndex, cMainGrid.RemQty).Value
            End If
        End With
        If Qty = RemQty Then
            ExpCode = "UPDATE SpreadOrders SET DelFlag = True WHERE TranId = ?"
        Else
            ExpCode = "UPDATE SpreadOrders SET Qty=Qty-RemQty, RemQty=0 WHERE TranId = ?"
        End If

        ExpCmd = New OleDbCommand(ExpCode, Init.Cn)
        ExpCmd.Parameters.AddWithValue("@TranId", CInt(Val(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.TranId).Text)))
        ' Only the update is inside Try. On success the grid is reloaded; on failure the error
        ' text is shown and the grid is left as it was.
        Try
            ExpCmd.ExecuteNonQuery()
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Order removed.")
            Call nFillGridData()
        Catch ex As Exception
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Prepares frmExport for an Excel export and shows it modally. It builds a checklist table of
    ''' fifteen column names, ticks each by setting column 0 to True, and passes tmpTable as the
    ''' data, with ExcelFlag set and the other two format flags cleared. All of this works on the
    ''' form's default instance, frmExport.
    ''' </summary>
    Private Sub MnuMark1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MaxRow As Integer
        Dim I As Integer
        Dim frmX As New frmExport
        Dim DtCol As New DataColumn
        Dim dtRow As DataRow

        Dim dtTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in Excel Format......."

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        dtTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        dtTable.Columns.Add(DtCol)


        dtRow = dtTable.NewRow
        dtRow("ColName") = "Buy/Sell"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Product Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Asset Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Maturity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Quantity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Protection"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Retention"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Days"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order ID"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "RR Flag"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Time"
        dtTable.Rows.Add(dtRow)


        With frmExport
            .ExpGrid.Sheets(0).DataSource = dtTable
            MaxRow = .ExpGrid.Sheets(0).Rows.Count - 1
            For I = 0 To MaxRow
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = True
            .ExcelWithHDFlag = False
            .XMLFlag = False

            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same preparation as MnuMark1_Click, differing only in the caption and in setting
    ''' ExcelWithHDFlag instead of ExcelFlag.
    ''' </summary>
    Private Sub EMnuExpToxlswithHD1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Range As Model.CellRange
        Dim MaxRow As Integer
        Dim I As Integer
        Dim ExpStr As String

        Dim frmX As New frmExport
        Dim DtCol As New DataColumn
        Dim dtRow As DataRow

        Dim dtTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        dtTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        dtTable.Columns.Add(DtCol)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Buy/Sell"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Product Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Asset Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Maturity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Quantity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Protection"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Retention"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Days"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order ID"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "RR Flag"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Time"
        dtTable.Rows.Add(dtRow)


        With frmExport
            .ExpGrid.Sheets(0).DataSource = dtTable
            MaxRow = .ExpGrid.Sheets(0).Rows.Count - 1
            For I = 0 To MaxRow
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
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
    ''' Same preparation again, with the XML caption and XMLFlag set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MaxRow As Integer
        Dim I As Integer
        Dim frmX As New frmExport
        Dim DtCol As New DataColumn
        Dim dtRow As DataRow

        Dim dtTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        dtTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        dtTable.Columns.Add(DtCol)


        dtRow = dtTable.NewRow
        dtRow("ColName") = "Buy/Sell"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Product Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Asset Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Maturity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Quantity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Protection"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Retention"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Days"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order ID"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Code"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "RR Flag"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Time"
        dtTable.Rows.Add(dtRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = dtTable
            MaxRow = .ExpGrid.Sheets(0).Rows.Count - 1
            For I = 0 To MaxRow
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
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
    ''' Shown runs after Load, so the grids are already configured when the first reload fills them.
    ''' When Init.EnableSpreadFlag is False the form closes at once and no query is made.
    ''' </summary>
    Private Sub frmPendingSpreadOrders_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If Not Init.EnableSpreadFlag Then Me.Close() : Exit Sub
        Call nFillGridData()
        Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Pending Spread Order Query Processed!")
    End Sub

    ''' <summary>
    ''' Toggles between starting an edit and submitting it, using the button caption as the state.
    ''' The first click records CurrRow, unlocks and shades RemQty, Price and Duration (and Days
    ''' only when the retention is "GTD"), and saves the current values into the Org fields. The
    ''' second click relocks the four cells and restores the buttons and context menu. It then calls
    ''' SubmitModiOrders while CurrRow still names the row, and only afterwards clears CurrRow.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChange.Click
        ' With no active row there is nothing to edit; an empty grid gets a status message
        ' instead.
        If MainGrid.Sheets(0).ActiveRowIndex = -1 Then Exit Sub
        If MainGrid.Sheets(0).RowCount = 0 Then
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Select an order to change.")
            Exit Sub
        End If
        If btnChange.Text = "C&hange" Then
            CurrRow = MainGrid.Sheets(0).ActiveRowIndex
            btnChange.Text = "&Submit"
            ' While editing, the other buttons and the context menu are unavailable. The second
            ' click and Escape both restore all of them.
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
            BtnPrint.Enabled = False
            btnRefresh.Enabled = False
            MainGrid.ContextMenuStrip = Nothing
            ModiFlag = 1
            MainGrid.Sheets(0).Cells(CurrRow, 5).Locked = False ' qty
            MainGrid.Sheets(0).Cells(CurrRow, 5).BackColor = Init.defBackColorEdit
            MainGrid.Sheets(0).Cells(CurrRow, 6).Locked = False 'price
            MainGrid.Sheets(0).Cells(CurrRow, 6).BackColor = Init.defBackColorEdit
            MainGrid.Sheets(0).Cells(CurrRow, 9).Locked = False 'ret
            MainGrid.Sheets(0).Cells(CurrRow, 9).BackColor = Init.defBackColorEdit
            If MainGrid.Sheets(0).Cells(CurrRow, 9).Text = "GTD" Then
                MainGrid.Sheets(0).Cells(CurrRow, 10).Locked = False 'days
                MainGrid.Sheets(0).Cells(CurrRow, 10).BackColor = Init.defBackColorEdit
            End If
            MainGrid.Sheets(0).SetActiveCell(CurrRow, 5)
            MainGrid.Focus()
            ' The originals are read after the cells are unlocked but before any typing, so they
            ' hold the values on screen at that moment. OrgPrice and OrgDays go through Val, which
            ' turns empty text into 0.
            OrgQty = MainGrid.Sheets(0).Cells(CurrRow, 5).Text
            OrgPrice = Val(MainGrid.Sheets(0).Cells(CurrRow, 6).Text)
            OrgRetation = MainGrid.Sheets(0).Cells(CurrRow, 9).Text
            OrgDays = Val(MainGrid.Sheets(0).Cells(CurrRow, 10).Text)
        Else
            btnChange.Text = "C&hange"
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            BtnPrint.Enabled = True
            btnRefresh.Enabled = True
            MainGrid.ContextMenuStrip = ContextMenuStrip1
            ModiFlag = 0
            ' Relocking happens before the submit, so a failure inside SubmitModiOrders still
            ' leaves the row read-only; that method reads the cell values, not their lock state.
            MainGrid.Sheets(0).Cells(CurrRow, 5).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, 5).BackColor = System.Drawing.Color.White
            MainGrid.Sheets(0).Cells(CurrRow, 6).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, 6).BackColor = System.Drawing.Color.White
            MainGrid.Sheets(0).Cells(CurrRow, 9).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, 9).BackColor = System.Drawing.Color.White
            MainGrid.Sheets(0).Cells(CurrRow, 10).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, 10).BackColor = System.Drawing.Color.White
            Call SubmitModiOrders()
            MainGrid.Focus()
            CurrRow = -1
        End If
    End Sub

    ''' <summary>
    ''' Builds the report header from the member and trader codes and the current date and time,
    ''' wrapped in the formatting codes the print routine reads. It then passes the selected cell
    ''' block as the print range and starts printing through printopts.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        If Serieswise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Report(Serieswise) For ( " + Init.MemberCd + " - " + Init.TraderCd + " ) To " + Format(Now(), "dd-MM-yyyy") + ", " + TimeOfDay + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Report(Clientwise) For ( " + Init.MemberCd + " - " + Init.TraderCd + " ) To " + Format(Now(), "dd-MM-yyyy") + ", " + TimeOfDay + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        With Module1.pi
            ' The range is copied from the selection's anchor and lead cells, so the printed block
            ' is the one the user selected.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With
        ' A closed printopts default instance is disposed, so a new one is assigned before use.
        If My.Forms.printopts.IsDisposed Then
            My.Forms.printopts = New printopts
        End If

        printopts.printingfrm = Me
        printopts.StartPage(Me)

    End Sub

    ''' <summary>
    ''' Reloads MainGrid from the database. RefreshTimer is stopped first, so a tick cannot start a
    ''' second reload while this one writes rows, and it is started again at the end; if the query
    ''' throws, the timer stays stopped. Setting RowCount to the result count drops rows left from
    ''' the previous load. Every cell of each row is rewritten, so a reload replaces any values
    ''' typed into an open edit.
    ''' </summary>
    Public Function nFillGridData() As Boolean
        Dim Cmd As OleDbCommand
        Dim CmdStr As String
        Dim Da As OleDbDataAdapter
        Dim Dt As New DataTable
        Dim dr As DataRow
        Dim RowIx As Integer = 0
        Dim ndx As Integer
        Dim SrdIx As Integer

        RefreshTimer.Stop()
        CmdStr = "SELECT * FROM SpreadOrders "
        CmdStr = CmdStr & " WHERE TraderCode=? AND MemberCode=?"
        CmdStr = CmdStr & " AND RemQty > 0 "
        CmdStr = CmdStr & " AND NOT DelFlag "
        ' Rows are ordered by filled quantity (Qty - RemQty) ascending, then by order time, so
        ' untouched orders come first; an order with 0 filled precedes one with 4 filled even if
        ' it was placed later.
        CmdStr = CmdStr & " ORDER BY (Qty-RemQty), OrdDateTime"

        Cmd = New OleDbCommand(CmdStr, Init.Cn)
        Cmd.Parameters.AddWithValue("@TraderCode", If(Init.TraderCd, ""))
        Cmd.Parameters.AddWithValue("@MemberCode", If(Init.MemberCd, ""))

        Da = New OleDbDataAdapter(Cmd)
        Dt.Clear()
        Da.Fill(Dt)
        MainGrid.Sheets(0).RowCount = Dt.Rows.Count
        If Dt.Rows.Count > 0 Then
            For Each dr In Dt.Rows

                With MainGrid.Sheets(0)
                    ' SrdIx picks the spread series entry whose first price level supplies the
                    ' row's available quantity and price.
                    SrdIx = Utility.GetSpreadSeriesIndex(dr("SpreadSeriesId"))
                    ' BadlaType "S" is shown as Sidha in red, with the near-month leg bought and
                    ' the far-month leg sold. Any other value is shown as Ulta in blue with the
                    ' legs reversed.
                    .Cells(RowIx, cMainGrid.BadlaType).Text = IIf(dr("BadlaType") = "S", "Sidha", "Ulta")
                    .Rows(RowIx).ForeColor = IIf(dr("BadlaType") = "S", Color.Red, Color.Blue)
                    .Cells(RowIx, cMainGrid.NrMthSeriesCode).Text = IIf(dr("BadlaType") = "S", "BUY ", "SELL ") + Utility.GetSeriesCode(dr("NrMthSeriesId"))
                    .Cells(RowIx, cMainGrid.FrMthSeriesCode).Text = IIf(dr("BadlaType") = "S", "SELL ", "BUY ") + Utility.GetSeriesCode(dr("FrMthSeriesId"))
                    .Cells(RowIx, cMainGrid.OrderId).Text = dr("OrderId")
                    .Cells(RowIx, cMainGrid.Qty).Text = dr("Qty")
                    .Cells(RowIx, cMainGrid.RemQty).Text = dr("RemQty")
                    .Cells(RowIx, cMainGrid.Price).Text = dr("Price")
                    .Cells(RowIx, cMainGrid.AvaQty).Font = New Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
                    .Cells(RowIx, cMainGrid.AvaPrice).Font = New Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
                    ' An "S" row shows the entry's SQty and SPrice, and any other row its BQty and
                    ' BPrice, both from level 0 of SpreadPriceArr.
                    If dr("BadlaType") = "S" Then
                        .Cells(RowIx, cMainGrid.AvaQty).Text = Init.SpreadSeriesArr(SrdIx).SpreadPriceArr(0).SQty
                        .Cells(RowIx, cMainGrid.AvaPrice).Text = Init.SpreadSeriesArr(SrdIx).SpreadPriceArr(0).SPrice
                    Else
                        .Cells(RowIx, cMainGrid.AvaQty).Text = Init.SpreadSeriesArr(SrdIx).SpreadPriceArr(0).BQty
                        .Cells(RowIx, cMainGrid.AvaPrice).Text = Init.SpreadSeriesArr(SrdIx).SpreadPriceArr(0).BPrice
                    End If
                    .Cells(RowIx, cMainGrid.Duration).Text = dr("Retention")
                    .Cells(RowIx, cMainGrid.Days).Text = dr("Days")
                    ' OrdType "L" shows as Limit and every other value as PFRK.
                    .Cells(RowIx, cMainGrid.OrdType).Text = IIf(dr("OrdType") = "L", "Limit", "PFRK")
                    .Cells(RowIx, cMainGrid.OrdDate).Value = dr("OrdDateTime")
                    .Cells(RowIx, cMainGrid.ClientType).Text = dr("ClientType").ToString
                    .Cells(RowIx, cMainGrid.ClientCode).Text = dr("ClientCode").ToString
                    .Cells(RowIx, cMainGrid.NrMthSeriesId).Text = dr("NrMthSeriesId")
                    .Cells(RowIx, cMainGrid.FrMthSeriesId).Text = dr("FrMthSeriesId")
                    .Cells(RowIx, cMainGrid.TranId).Text = dr("TranId")
                    RowIx = RowIx + 1
                End With
            Next
        End If
        RefreshTimer.Start()
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds tmpTable rows from the two pipe-separated files that savePendOrd and savePendSLOrd
    ''' write under Init.PathStr. Field positions follow the order those writers use, so any change
    ''' to a writer's field order must be mirrored here. Lines are read into a list first, and the
    ''' reader is closed before parsing.
    ''' </summary>
    Public Function nFillGridData1()
        Dim dr As DataRow
        Dim TmpLine As String
        Dim tmpRow As String
        Dim FileName As String
        Dim FilePath As String
        Dim tmpSr As System.IO.StreamReader
        Dim tmpAL As New ArrayList
        Dim ArrayInx As Integer
        Dim parts() As String
        Dim i As Integer

        Dim cinfo As CultureInfo
        Dim curDTfmt As DateTimeFormatInfo
        Dim nTimeStr As String


        cinfo = New CultureInfo("en-US", False)
        curDTfmt = cinfo.DateTimeFormat
        curDTfmt.ShortDatePattern = "dd/MM/yyyy"

        FileName = "DL_PEND_ORD.dat"
        FilePath = Init.PathStr + "\" + FileName

        ArrayInx = 0
        If IO.File.Exists(FilePath) Then
            tmpSr = New System.IO.StreamReader(FilePath)
            'Read the first line.
            TmpLine = tmpSr.ReadLine

            Do While Not TmpLine Is Nothing
                tmpAL.Add(TmpLine)
                TmpLine = tmpSr.ReadLine
                ArrayInx = ArrayInx + 1
            Loop
            tmpSr.Close()
            ' Existing rows are cleared only when the limit-order file exists, and rows from the
            ' SL file are then appended. A missing limit file therefore leaves earlier rows in
            ' place ahead of the SL rows.
            tmpTable.Rows.Clear()
            For i = 0 To tmpAL.Count - 1
                tmpRow = tmpAL.Item(i).ToString
                parts = tmpRow.Split("|")
                ' Limit lines with seven or fewer fields are skipped. Positions are: 0 series id,
                ' 2 quantity, 3 price times 100, 4 days, 5 buy/sell letter, 6 order type, 7 order
                ' id, 8 retention, 9 client, 10 client type, 11 RR flag and 12 time; field 1 is
                ' written but not read.
                If parts.Length > 7 Then
                    dr = tmpTable.NewRow
                    dr("BuySell") = IIf(parts(5).ToString = "B", "Buy", "Sell")
                    dr("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Val(parts(0))))
                    dr("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Val(parts(0))))
                    dr("Maturity") = Utility.GetSeriesContractMonth(Val(parts(0)))
                    dr("Quantity") = Val(parts(2))
                    dr("Price") = Val(parts(3)) / 100
                    dr("Protection") = 0
                    dr("Retention") = parts(8).ToString
                    dr("RetentionDays") = Val(parts(4))
                    dr("OrderId") = parts(7).ToString
                    dr("OrderType") = Utility.GetOrderTypeName(parts(6).ToString, False)
                    nTimeStr = parts(10).ToString
                    If nTimeStr = "N" Then
                        dr("ClientType") = "Normal"
                    ElseIf nTimeStr = "O" Then
                        dr("ClientType") = "OWN"
                    ElseIf nTimeStr = "I" Then
                        dr("ClientType") = "Institutional"
                    End If
                    dr("Client") = parts(9).ToString
                    dr("RRFlag") = parts(11).ToString
                    dr("Time") = parts(12).ToString
                    dr("SeriesId") = Val(parts(0))
                    dr("OrderTypeInit") = parts(6).ToString
                    dr("ReplyCode") = -1
                    tmpTable.Rows.Add(dr)
                End If
            Next
            Call ConfMainGrid()
        End If


        FileName = "DL_PEND_SL_ORD.dat"
        FilePath = Init.PathStr + "\" + FileName

        ArrayInx = 0
        tmpAL = New ArrayList
        If IO.File.Exists(FilePath) Then
            tmpSr = New System.IO.StreamReader(FilePath)
            'Read the first line.
            TmpLine = tmpSr.ReadLine

            Do While Not TmpLine Is Nothing
                tmpAL.Add(TmpLine)
                TmpLine = tmpSr.ReadLine
                ArrayInx = ArrayInx + 1
            Loop
            tmpSr.Close()
            For i = 0 To tmpAL.Count - 1
                tmpRow = tmpAL.Item(i).ToString
                parts = tmpRow.Split("|")
                ' SL lines are parsed without a field-count check, in savePendSLOrd's order: 2
                ' pending quantity, 4 protection, 5 retention, 6 days, 7 order type, 8 buy/sell, 9
                ' client type, 10 order id, 11 client and 12 time.
                dr = tmpTable.NewRow
                dr("BuySell") = IIf(parts(8).ToString = "B", "Buy", "Sell")
                dr("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Val(parts(0))))
                dr("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Val(parts(0))))
                dr("Maturity") = Utility.GetSeriesContractMonth(Val(parts(0)))
                dr("Quantity") = Val(parts(2))
                dr("Price") = Val(parts(3)) / 100
                dr("Protection") = Val(parts(4)) / 100
                dr("Retention") = parts(5).ToString
                dr("RetentionDays") = Val(parts(6))
                dr("OrderId") = parts(10).ToString
                dr("OrderType") = Utility.GetOrderTypeName(parts(7).ToString, False)
                nTimeStr = parts(9).ToString
                If nTimeStr = "N" Then
                    dr("ClientType") = "Normal"
                ElseIf nTimeStr = "O" Then
                    dr("ClientType") = "OWN"
                ElseIf nTimeStr = "I" Then
                    dr("ClientType") = "Institutional"
                End If
                dr("Client") = parts(11).ToString
                dr("RRFlag") = " "
                dr("Time") = parts(12).ToString
                dr("SeriesId") = Val(parts(0))
                dr("OrderTypeInit") = parts(7).ToString
                dr("ReplyCode") = -1
                tmpTable.Rows.Add(dr)
            Next
            Call ConfMainGrid()
        End If
    End Function

    ''' <summary>
    ''' Writes each record of a pending-SL reply as one pipe-separated line to DL_PEND_SL_ORD.dat,
    ''' replacing the file. The offset starts past the first 72-byte header, moves 65 bytes per
    ''' record and skips another 72 after every sixth record. Record 7 therefore starts at 72 + 6 x
    ''' 65 + 72 = 534, which is 462 + 72.
    ''' </summary>
    Private Sub savePendSLOrd(ByRef ReplyArr() As Byte)
        Dim i As Integer
        Dim TotRec As Integer
        Dim PLRec As Integer
        Dim OffSet As Integer
        Dim tmpStr As String
        Dim Header As String
        Dim DataLen As Integer

        Header = "DL_PEND_SL_ORD.dat"
        DataLen = 462
        TotRec = Math.Ceiling(ReplyArr.GetLength(0) / DataLen)
        ' Same count rule as FillGridData: packets from Ceiling(length / 462), one 72-byte header
        ' removed per packet, and the rest divided by the 65-byte record size.
        TotRec = Math.Round((ReplyArr.GetLength(0) - (TotRec * 72)) / PendSLFldReplyDet.TotSize)

        OffSet = 72
        tmpStr = ""
        For i = 1 To TotRec

            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + PendSLFldReplyDet.SeriesId, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + PendSLFldReplyDet.TotQty, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + PendSLFldReplyDet.PendQty, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumberBoth(ReplyArr, OffSet + PendSLFldReplyDet.Price, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + PendSLFldReplyDet.Protection, 4).ToString + "|"
            ' Duration is written before NoofDays, the reverse of their byte order; nFillGridData1
            ' reads positions 5 and 6 in this written order.
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.Duration, 4)) + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + PendSLFldReplyDet.NoofDays, 2).ToString + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.OrderType, 1)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.BuySellFlag, 1)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.ClientType, 1)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.OrderId, 16)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.ClientCode, 12)) + "|"
            tmpStr = tmpStr + Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + PendSLFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpStr = tmpStr + vbCrLf

            OffSet = OffSet + PendSLFldReplyDet.TotSize
            If (i Mod 6 = 0) Then
                OffSet = OffSet + 72
            End If
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr + "\" + Header, tmpStr, False)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes each record of a pending limit-order reply as one pipe-separated line to
    ''' DL_PEND_ORD.dat, replacing the file. Fields appear in byte order, and records are located by
    ''' the same packet arithmetic as FillGridData.
    ''' </summary>
    Private Sub savePendOrd(ByRef ReplyArr() As Byte)
        Dim i As Integer
        Dim TotRec As Integer
        Dim PLRec As Integer
        Dim OffSet As Integer
        Dim tmpStr As String
        Dim Header As String

        Header = "DL_PEND_ORD.dat"
        tmpStr = ""
        ' Rounds the packet count up without Math.Ceiling: 444 bytes give exactly 1 packet, and
        ' 445 give Int(1.002) + 1 = 2. A 444-byte reply then yields (444 - 72) / 62 = 6 records.
        If Int(ReplyArr.GetLength(0) / 444) = (ReplyArr.GetLength(0) / 444) Then
            TotRec = Int(ReplyArr.GetLength(0) / 444)
        Else
            TotRec = Int(ReplyArr.GetLength(0) / 444) + 1
        End If

        TotRec = Math.Round((ReplyArr.GetLength(0) - (TotRec * 72)) / 62)
        For i = 1 To TotRec
            PLRec = Int((i - 1) / 6)
            OffSet = (PLRec * 444) + ((i - (PLRec * 6) - 1) * 62)

            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + 72, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + 76, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + 80, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumberBoth(ReplyArr, OffSet + 84, 4).ToString + "|"
            tmpStr = tmpStr + Utility.GetNumber(ReplyArr, OffSet + 88, 2).ToString + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 90, 1)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 91, 1)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 92, 16)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 108, 4)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 112, 12)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 124, 1)) + "|"
            tmpStr = tmpStr + Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 125, 1)) + "|"
            tmpStr = tmpStr + Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 126, 8), False), 12, 8)

            tmpStr = tmpStr + vbCrLf

        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr + "\" + Header, tmpStr, False)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes the edited row at CurrRow back to SpreadOrders, so it must run while CurrRow still
    ''' names that row. The quantity change is the new RemQty cell value minus OrgQty, added to both
    ''' Qty and RemQty so the filled part (Qty - RemQty) is unchanged. For example, Qty 10 with
    ''' RemQty 6 edited to 8 gives a change of 2, so Qty becomes 12 and RemQty 8, still 4 filled.
    ''' Price, retention and days are replaced outright.
    ''' </summary>
    Public Function SubmitModiOrders()
        Dim ModiQty As Integer
        Dim ModiCmdStr As String
        Dim ModiCmd As OleDbCommand
        Dim Saved As Boolean = False

        ModiQty = MainGrid.Sheets(0).Cells(CurrRow, 5).Value - OrgQty

        ModiCmdStr = "UPDATE SpreadOrders SET Qty=Qty + @Qty, RemQty=RemQty + @RemQty, Price=@Price, Retention=@Retention, Days=@Days WHERE TranId =@TranId"

        ModiCmd = New OleDbCommand(ModiCmdStr, Init.Cn)

        ' OLE DB ignores parameter names and binds by position, so these must be added in the
        ' order the placeholders appear in the SQL: Qty, RemQty, Price, Retention, Days, TranId.
        ModiCmd.Parameters.Add(New OleDbParameter("@Qty", OleDbType.Integer))
        ModiCmd.Parameters("@Qty").Value = ModiQty
        ModiCmd.Parameters.Add(New OleDbParameter("@RemQty", OleDbType.Integer))
        ModiCmd.Parameters("@RemQty").Value = ModiQty
        ModiCmd.Parameters.Add(New OleDbParameter("@Price", OleDbType.Decimal))
        ModiCmd.Parameters("@Price").Value = MainGrid.Sheets(0).Cells(CurrRow, 6).Value
        ModiCmd.Parameters.Add(New OleDbParameter("@Retention", OleDbType.VarChar))
        ModiCmd.Parameters("@Retention").Value = MainGrid.Sheets(0).Cells(CurrRow, 9).Value
        ModiCmd.Parameters.Add(New OleDbParameter("@Days", OleDbType.Integer))
        ModiCmd.Parameters("@Days").Value = MainGrid.Sheets(0).Cells(CurrRow, 10).Value
        ModiCmd.Parameters.Add(New OleDbParameter("@TranId", OleDbType.Integer))
        ModiCmd.Parameters("@TranId").Value = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.TranId).Value

        Try
            ModiCmd.ExecuteNonQuery()
            Saved = True

            ' After a successful update, the row's near-month series id is added to
            ' Init.SpreadMon.MktChangeArr.
            Init.SpreadMon.MktChangeArr.Add(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.NrMthSeriesId).Value)
        Catch ex As Exception
            ' Any exception lands here, including one from the SpreadMon call after a successful
            ' update. The error text goes to the status bar, and the grid text is put back to the
            ' values saved when editing began only when the update itself did not complete.
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, ex.Message)
            If Not Saved Then
                MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RemQty).Text = OrgQty
                MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).Text = OrgPrice
                MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Duration).Text = OrgRetation
                MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Days).Text = OrgDays
            End If
        End Try
    End Function

    Public Function RemoveData()
    End Function

    Public Function SaveToFile()
    End Function

    ''' <summary>
    ''' Reloads on a tick only when UpdateFlag is set and no edit is open, so the timer never
    ''' overwrites an edit in progress; the flag is cleared after the reload.
    ''' </summary>
    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        If UpdateFlag = True And ModiFlag = 0 Then
            Call nFillGridData()
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Pending Spread Order Query Processed!")
            UpdateFlag = False
        End If
    End Sub

    ''' <summary>
    ''' When AvaPrice is non-zero and RemQty is above zero, sets the active order's price to the
    ''' available price in both the grid and SpreadOrders. It then passes the near-month series id
    ''' to Init.SpreadMon.UpdateMktChangeArr. The grid's other columns are not reloaded, which is
    ''' why the status line asks for Refresh. The update runs outside any Try, so a database error
    ''' escapes the handler.
    ''' </summary>
    Private Sub PlaceMarketOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaceMarketOrderToolStripMenuItem.Click
        Dim curRow As Integer
        Dim tmpID As Integer
        Dim UpdateStr As String
        Dim UpdateCmd As OleDbCommand

        curRow = MainGrid.Sheets(0).ActiveRowIndex
        If MainGrid.Sheets(0).RowCount > 0 Then
            If MainGrid.Sheets(0).Cells(curRow, cMainGrid.AvaPrice).Value <> 0 And MainGrid.Sheets(0).Cells(curRow, cMainGrid.RemQty).Value > 0 Then
                tmpID = MainGrid.Sheets(0).Cells(curRow, cMainGrid.TranId).Value
                MainGrid.Sheets(0).Cells(curRow, cMainGrid.Price).Value = MainGrid.Sheets(0).Cells(curRow, cMainGrid.AvaPrice).Value
                UpdateStr = "UPDATE SpreadOrders SET Price=? WHERE Tranid = ?"
                UpdateCmd = New OleDbCommand(UpdateStr, Init.Cn)
                UpdateCmd.Parameters.AddWithValue("@Price", MainGrid.Sheets(0).Cells(curRow, cMainGrid.Price).Value)
                UpdateCmd.Parameters.AddWithValue("@Tranid", tmpID)
                UpdateCmd.ExecuteNonQuery()
                Init.SpreadMon.UpdateMktChangeArr(MainGrid.Sheets(0).Cells(curRow, cMainGrid.NrMthSeriesId).Value)
                Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Order Placed, Please press 'Refresh' button to see effects !")
            End If
        End If
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' Opens the history view for the active order. Only if GetOrderHistory found rows are the
    ''' labels filled, the action buttons hidden, grouping reset and the main panel collapsed; with
    ''' no history or an error the main view stays as it is.
    ''' </summary>
    Private Sub ViewHistoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewHistoryToolStripMenuItem.Click
        Dim curRow As Integer

        curRow = MainGrid.Sheets(0).ActiveRowIndex

        If MainGrid.Sheets(0).RowCount > 0 Then
            If GetOrderHistory(curRow) = True Then

                lblSpreadName.Text = "Client : " + MainGrid.Sheets(0).Cells(curRow, cMainGrid.ClientCode).Text
                lblNrSeriesName.Text = "Near Month Sries : " + MainGrid.Sheets(0).Cells(curRow, cMainGrid.NrMthSeriesCode).Text
                lblFarSeriesName.Text = "Far Month Sries : " + MainGrid.Sheets(0).Cells(curRow, cMainGrid.FrMthSeriesCode).Text
                ' The total label shows the filled quantity, hidden Qty minus RemQty; Qty 10 and
                ' RemQty 4 show 6.
                lblTotSpreadQty.Text = MainGrid.Sheets(0).Cells(curRow, cMainGrid.Qty).Value - MainGrid.Sheets(0).Cells(curRow, cMainGrid.RemQty).Text

                btnRemove.Visible = False
                btnRemoveAll.Visible = False
                btnChange.Visible = False
                BtnPrint.Visible = False
                btnRefresh.Visible = False
                llGrouping.Text = "Remove Grouping"
                ' Panel2 is still collapsed at this point, so llGrouping_LinkClicked acts on
                ' MainGrid with the caption set to "Remove Grouping". Collapsing Panel1 next
                ' expands Panel2, since a SplitContainer never keeps both panels collapsed, and
                ' that swaps the two views.
                Call llGrouping_LinkClicked(llGrouping, Nothing)
                SplitContainer1.Panel1Collapsed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns from the history view. The buttons come back, and grouping is reset on
    ''' OrderHistoryGrid because Panel1 is still collapsed when llGrouping_LinkClicked runs.
    ''' Collapsing Panel2 then expands Panel1 again.
    ''' </summary>
    Private Sub lnkChgView_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkChgView.LinkClicked
        btnRemove.Visible = True
        btnRemoveAll.Visible = True
        btnChange.Visible = True
        BtnPrint.Visible = True
        btnRefresh.Visible = True
        llGrouping.Text = "Remove Grouping"
        Call llGrouping_LinkClicked(llGrouping, Nothing)
        SplitContainer1.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Fills OrderHistoryGrid with the OrderLog rows whose ParTranId is the row's TranId, oldest
    ''' first, and returns False when there are none or the query fails. TranId is an Integer, so
    ''' the text concatenated into the SQL is only digits with an optional minus sign. Resetting
    ''' RowCount to 0 before setting the new count drops all earlier rows and their colours.
    ''' </summary>
    Function GetOrderHistory(ByVal CurrRow As Integer) As Boolean

        Dim CmdStr As String
        Dim Cmd As OleDbCommand
        Dim Da As OleDbDataAdapter
        Dim Dt As New DataTable

        Dim I As Integer

        Dim TranId As Integer
        Dim ret As Boolean = True

        TranId = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.TranId).Value
        CmdStr = "SELECT * FROM OrderLog WHERE ParTranId = " & TranId
        CmdStr = CmdStr & " ORDER BY OrderTime"
        Cmd = New OleDbCommand(CmdStr, Init.Cn)
        Try
            Da = New OleDbDataAdapter(Cmd)
            Dt.Clear()
            Da.Fill(Dt)
            If Dt.Rows.Count > 0 Then
                OrderHistoryGrid.Sheets(0).RowCount = 0
                OrderHistoryGrid.Sheets(0).RowCount = Dt.Rows.Count
                With OrderHistoryGrid.Sheets(0)
                    For I = 0 To Dt.Rows.Count - 1
                        .Cells(I, 0).Text = Dt.Rows(I)("OrderTime")
                        ' OrderType 1 is shown as "N" and any other value as "SO"; buy rows are
                        ' blue and all others red.
                        .Cells(I, 1).Text = IIf(Dt.Rows(I)("OrderType") = 1, "N", "SO")
                        .Cells(I, 2).Text = Utility.GetSeriesCode(Dt.Rows(I)("SeriesId"))
                        .Cells(I, 3).Text = IIf(Dt.Rows(I)("BuyORSell") = "B", "BUY", "SELL")
                        .Cells(I, 4).Value = Dt.Rows(I)("OrdQty")
                        .Cells(I, 5).Value = Dt.Rows(I)("Price")
                        .Cells(I, 6).Value = Dt.Rows(I)("TradeQty")
                        .Cells(I, 7).Text = Dt.Rows(I)("OrderId")
                        If Dt.Rows(I)("BuyORSell") = "B" Then
                            .Rows(I).ForeColor = Color.Blue
                        Else
                            .Rows(I).ForeColor = Color.Red
                        End If
                    Next
                End With
            Else
                MsgBox("No History found!", vbInformation)
                ret = False
            End If
        Catch ex As Exception
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, ex.Message)
            ret = False
        End Try
        Return ret
    End Function

    Private Sub lblNrSeriesName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNrSeriesName.Click
    End Sub

    ''' <summary>
    ''' Exports the grid in the format chosen by PrintType: 1 Excel, 2 Excel with headers, 3 XML;
    ''' any other value sets no format flag and no caption. tmpTable is refilled from cell text,
    ''' with the visible RemQty written into its Qty column, and a ticked checklist of the fourteen
    ''' column names goes to frmExport's ExpGrid. It always returns True.
    ''' </summary>
    Public Function ExportData(ByVal PrintType As Byte) As Boolean
        Dim tmpVisible As Boolean = True
        Dim I As Integer
        Dim MaxRow As Integer
        Dim dr As DataRow
        Dim frmX As New frmExport
        Dim DtCol As New DataColumn
        Dim dtRow As DataRow

        Dim dtTable As New DataTable

        ' Clear removes the rows but keeps the columns built in Load.
        tmpTable.Clear()

        With MainGrid.Sheets(0)

            For I = 0 To .RowCount - 1
                dr = tmpTable.NewRow
                dr("BadlaType") = .Cells(I, cMainGrid.BadlaType).Text
                dr("NrMthSeriesCode") = .Cells(I, cMainGrid.NrMthSeriesCode).Text
                dr("FrMthSeriesCode") = .Cells(I, cMainGrid.FrMthSeriesCode).Text
                dr("OrderId") = .Cells(I, cMainGrid.OrderId).Text
                dr("Qty") = .Cells(I, cMainGrid.RemQty).Text
                dr("Price") = .Cells(I, cMainGrid.Price).Text
                dr("AvaQty") = .Cells(I, cMainGrid.AvaQty).Text
                dr("AvaPrice") = .Cells(I, cMainGrid.AvaPrice).Text
                dr("Duration") = .Cells(I, cMainGrid.Duration).Text
                dr("Days") = .Cells(I, cMainGrid.Days).Text
                dr("OrdType") = .Cells(I, cMainGrid.OrdType).Text
                dr("OrdDate") = .Cells(I, cMainGrid.OrdDate).Text
                dr("ClientType") = .Cells(I, cMainGrid.ClientType).Text
                dr("ClientCode") = .Cells(I, cMainGrid.ClientCode).Text
                tmpTable.Rows.Add(dr)
            Next
        End With

        frmExport.lblExpDet.Text = ""
        Select Case PrintType
            Case 1
                frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in Excel Format......."
            Case 2
                frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."
            Case 3
                frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."
        End Select

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        dtTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        dtTable.Columns.Add(DtCol)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Badla Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Near Month Series"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Far Month Series"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order ID"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Quantity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Available Qty."
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Available Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Retention"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Days"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Date"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Code"
        dtTable.Rows.Add(dtRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = dtTable
            MaxRow = .ExpGrid.Sheets(0).Rows.Count - 1
            For I = 0 To MaxRow
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = False

            Select Case PrintType
                Case 1
                    .ExcelFlag = True
                Case 2
                    .ExcelWithHDFlag = True
                Case 3
                    .XMLFlag = True
            End Select

            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
        Return tmpVisible
    End Function

    ''' <summary>
    ''' Shared handler for all six export menu items. It refills tmpTable from the grid and builds
    ''' the same ticked column list as ExportData. It then hands the clicked item as sender, plus
    ''' both tables, to Utility.SetExportFlagTrue before showing frmExport modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, EMnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click
        Dim tmpVisible As Boolean = True
        Dim I As Integer
        Dim dr As DataRow
        Dim frmX As New frmExport
        Dim DtCol As New DataColumn
        Dim dtRow As DataRow

        Dim dtTable As New DataTable
        tmpTable.Clear()
        With MainGrid.Sheets(0)
            For I = 0 To .RowCount - 1
                dr = tmpTable.NewRow
                dr("BadlaType") = .Cells(I, cMainGrid.BadlaType).Text
                dr("NrMthSeriesCode") = .Cells(I, cMainGrid.NrMthSeriesCode).Text
                dr("FrMthSeriesCode") = .Cells(I, cMainGrid.FrMthSeriesCode).Text
                dr("OrderId") = .Cells(I, cMainGrid.OrderId).Text
                dr("Qty") = .Cells(I, cMainGrid.RemQty).Text
                dr("Price") = .Cells(I, cMainGrid.Price).Text
                dr("AvaQty") = .Cells(I, cMainGrid.AvaQty).Text
                dr("AvaPrice") = .Cells(I, cMainGrid.AvaPrice).Text
                dr("Duration") = .Cells(I, cMainGrid.Duration).Text
                dr("Days") = .Cells(I, cMainGrid.Days).Text
                dr("OrdType") = .Cells(I, cMainGrid.OrdType).Text
                dr("OrdDate") = .Cells(I, cMainGrid.OrdDate).Text
                dr("ClientType") = .Cells(I, cMainGrid.ClientType).Text
                dr("ClientCode") = .Cells(I, cMainGrid.ClientCode).Text
                tmpTable.Rows.Add(dr)
            Next
        End With

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        dtTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        dtTable.Columns.Add(DtCol)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Badla Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Near Month Series"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Far Month Series"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order ID"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Quantity"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Available Qty."
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Available Price"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Retention"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Days"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Order Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Date"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Type"
        dtTable.Rows.Add(dtRow)

        dtRow = dtTable.NewRow
        dtRow("ColName") = "Client Code"
        dtTable.Rows.Add(dtRow)

        Call Utility.SetExportFlagTrue(sender, FormName, dtTable, tmpTable)

        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Routes to ExportData with 2, the Excel-with-headers format.
    ''' </summary>
    Private Sub EMnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExportData(2)
    End Sub

    ''' <summary>
    ''' Routes to ExportData with 3, the XML format.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExportData(3)
    End Sub

    ''' <summary>
    ''' Applies the grouping link to whichever grid is showing, judged by which SplitContainer panel
    ''' is collapsed. It then reruns that grid's layout routine, so headers, widths and cell types
    ''' are set again afterwards. With neither panel collapsed nothing happens.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked

        If SplitContainer1.Panel1Collapsed Then
            Call Utility.SetGrouping(llGrouping, OrderHistoryGrid, lblGroupingPolicy, cbGroupingPolicy)
            Call ConfOrdLogGrid()
        ElseIf SplitContainer1.Panel2Collapsed Then
            Call Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
            Call ConfMainGrid()
        End If

    End Sub

    ''' <summary>
    ''' Applies the chosen grouping policy to the grid that is showing, chosen the same way as in
    ''' llGrouping_LinkClicked.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        If SplitContainer1.Panel1Collapsed Then
            Call Utility.ApplyGroupingPolicy(OrderHistoryGrid, cbGroupingPolicy)
        ElseIf SplitContainer1.Panel2Collapsed Then
            Call Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
        End If

    End Sub
    ''' <summary>
    ''' Applies the clsCustColor theme to the panels, labels, links, buttons and both grids. It is
    ''' called once from Load, before the grids are configured, and always returns True.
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

        Panel4.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblSpreadName.ForeColor = clsCustColor.Label_ForeColor
        lblSpreadName.BackColor = clsCustColor.Label_BackColor
        lblFarSeriesName.ForeColor = clsCustColor.Label_ForeColor
        lblFarSeriesName.BackColor = clsCustColor.Label_BackColor
        lblNrSeriesName.ForeColor = clsCustColor.Label_ForeColor
        lblNrSeriesName.BackColor = clsCustColor.Label_BackColor
        lnkChgView.ForeColor = clsCustColor.Link_ForeColor
        lnkChgView.BackColor = clsCustColor.Link_BackColor
        lnkChgView.ActiveLinkColor = clsCustColor.Link_ActiveColor

        Panel6.BackColor = clsCustColor.ActionBar_BackColor
        Label1.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label1.BackColor = clsCustColor.Label_MTM_BackColor
        lblTotSpreadQty.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotSpreadQty.BackColor = clsCustColor.Label_MTM_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRemove.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRemove.BackColor = clsCustColor.ActionButton_BackColor
        btnRemoveAll.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRemoveAll.BackColor = clsCustColor.ActionButton_BackColor
        btnChange.ForeColor = clsCustColor.ActionButton_ForeColor
        btnChange.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        clsCustColor.SetGridSkin(OrderHistoryGrid)
        Return True
    End Function

End Class
