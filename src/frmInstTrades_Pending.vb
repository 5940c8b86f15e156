' Shows institutional trades in one of three states, chosen by FormMode, and lets the user approve
' or reject pending ones. btnRefresh sends a trade-book request through the message bridge and
' waits in a DoEvents loop for the reply. saveTrades then writes the reply's fixed-size binary
' records as pipe-delimited lines to DL_INSTTRADES.dat. nFillGridData reads that file back, keeps
' only lines whose status field equals FormMode, and fills tmpTable, which is the grid's data
' source. Approve and reject build a fixed-layout request from the active grid row, dispatch it,
' and wait until a byte array appears in Me.Tag. The grid's column order, the cMainGrid enum and
' the column order of tmpTable must stay aligned, and the field order of the file is shared by
' saveTrades and nFillGridData.
Option Explicit On

Public Class frmInstTrades_Pending

    ''' <summary>
    ''' Grid column positions. Each value must equal the ordinal of the matching tmpTable column
    ''' created in Load, because the grid is bound to that table and ConfMainGrid, the approve and
    ''' reject handlers and the row colouring all address cells by these numbers. TotCols, 15, is
    ''' the column count.
    ''' </summary>
    Enum cMainGrid
        MemberCode = 0
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        ''' <summary>
        ''' Position 6 holds the table's BuySell column; the row colouring and the approve/reject
        ''' requests read its text ("Buy" or "Sell").
        ''' </summary>
        BuySale
        Quantity
        Price
        OrderId
        Client
        TradeId
        ''' <summary>
        ''' Position 12 holds the TradeTime text column, which approve and reject convert back into
        ''' an 8-byte date-time field.
        ''' </summary>
        TradeDate
        TradeType
        SeriesId
        TotCols
    End Enum

    ''' <summary>
    ''' Backing table of MainGrid. nFillGridData and FillGridData clear and refill it, the keyboard
    ''' search queries it with Select, and the export handlers pass it on as the data to export.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Column in which the type-ahead search last ran; MainGrid_LeaveCell clears the typed prefix
    ''' when the active column changes.
    ''' </summary>
    Private LastCol As Int32
    Private tmpMastCode As String
    ''' <summary>
    ''' Set by the caller; only BtnPrint reads Clientwise and Serieswise, to choose the wording of
    ''' the report header.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean

    ''' <summary>
    ''' Title chosen in Load from FormMode; it is also passed to the export dialog as the entry
    ''' name.
    ''' </summary>
    Private FormName As String = ""

    ''' <summary>
    ''' Byte offsets within the 72-byte header that starts each reply packet. TotSize is the header
    ''' length. PacketRepCount is 5, the number of trade records per packet, which is why the record
    ''' loops skip past a header after every fifth record.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 5
    End Enum

    ''' <summary>
    ''' Byte offsets inside one 84-byte trade record, counted from the start of the record. TotSize
    ''' is the record length that advances the read offset. saveTrades writes these fields in this
    ''' order, so the index of each field in the file is its position in this list.
    ''' </summary>
    Enum FldReplyDet
        SeriresId = 0
        TradeId = 4
        Quantity = 8
        Price = 12
        GroupId = 16
        RejReason = 20
        TradeStatus = 24
        BuySellFlag = 25
        TransactType = 26
        TransactionId = 27
        ClrMemberCode = 43
        MemberCode = 50
        TraderCode = 57
        OrderTimeStamp = 64
        ClientCode = 72
        TotSize = 84
    End Enum

    ''' <summary>
    ''' ExitFlag ends the btnRefresh wait loop; UMSRouteObj_UMSArrived, btnClose and FormClosing set
    ''' it. FormClosingFlag lets the waiting handlers return without touching the closing form.
    ''' </summary>
    Private tmpChange As Boolean
    Private ExitFlag As Boolean
    Private FormClosingFlag As Boolean
    ''' <summary>
    ''' Request and reply message ids for the trade-book download, passed to DispatchMsg. The reply
    ''' id is also matched in UMSRouteObj_UMSArrived and used to remove the bridge's pending node.
    ''' </summary>
    Private PacketRequestId As Int32 = 1415
    Private PacketReplyId As Int32 = 1515
    ''' <summary>
    ''' Registered with the bridge in Load for message type 1605 and removed from the register in
    ''' FormClosing; its UMSArrived event runs UMSRouteObj_UMSArrived.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' "P", "C" or "R". Load reads it to set the title and buttons, and nFillGridData compares it
    ''' with the status field of each saved line, so it must be set before the form loads. The
    ''' default is "P".
    ''' </summary>
    Public FormMode As String = "P"

    ''' <summary>
    ''' Setting both flags lets any running wait loop in btnRefresh, btnApprove or btnReject stop on
    ''' its next pass. Removing the route object from the bridge's register undoes the Add done in
    ''' Load.
    ''' </summary>
    Private Sub frmInstTrades_Pending_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Utility.getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Escape closes the form; KeyUp also closes it on Escape.
    ''' </summary>
    Private Sub frmInstTrades_Pending_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters here. FormMode is read first, the route object is registered, and tmpTable's
    ''' columns are created in cMainGrid order before the grid is bound and configured. Rows are
    ''' loaded later, in the Shown handler.
    ''' </summary>
    Private Sub frmInstTrades_Pending_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tmpCol As New DataColumn

        Utility.setFormPosition(Me)
        SetColor()

        ' Only "P" shows the approval controls. "C" and "R" hide them. Any other value leaves
        ' FormName empty and the controls as designed.
        Select Case FormMode
            Case "P"
                FormName = "Institutional Trades - Approval"
                btnApprove.Visible = True
                btnReject.Visible = True
                cmbRejReason.Visible = True
            Case "C"
                FormName = "Institutional Trades - Approved"
                btnApprove.Visible = False
                btnReject.Visible = False
                cmbRejReason.Visible = False
            Case "R"
                FormName = "Institutional Trades - Rejected"
                btnApprove.Visible = False
                btnReject.Visible = False
                cmbRejReason.Visible = False
        End Select

        Me.Text = FormName
        ' 1605 is the message type that UMSRouteObj_UMSArrived tests for.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Columns are added in cMainGrid order. nFillGridData, FillGridData and the type-ahead
        ' search use their names. DataTable looks up column names without regard to case, so
        ' nFillGridData's "Tradetype" reaches the TradeType column.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "MemberCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ProductCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 20
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "AssetCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 20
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
        tmpCol.ColumnName = "BuySell"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 4
        tmpTable.Columns.Add(tmpCol)

        ' Quantity (Int32) and Price (Decimal) are not strings, so the type-ahead search uses
        ' plain grid text search on them instead of a LIKE filter.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "Quantity"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Price"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientCode"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "TradeId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        ' TradeTime is stored as text; approve and reject parse it back with
        ' Utility.GetDateTimeArr.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "TradeTime"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 20
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "TradeType"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 1
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "SeriesId"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        ' Binding maps table columns to grid positions by ordinal, which is what ties cMainGrid to
        ' the column order above.
        MainGrid.Sheets(0).DataSource = tmpTable

        'Setting Search Options
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' Every column sorts on header click, and the sheet starts sorted on column 0, the member
        ' code.
        MainGrid.Sheets(0).AutoSortColumn(0)

        ' Runs after binding so the header texts and cell types apply to the bound columns.
        ' LastCol starts at column 0.
        ConfMainGrid()
        LastCol = 0

    End Sub

    ''' <summary>
    ''' Applies header text, width, alignment and cell type per cMainGrid position, then locks
    ''' columns 0 to 11. It is re-run after every reload and grouping change, so each setting here
    ''' must be safe to apply repeatedly.
    ''' </summary>
    Public Function ConfMainGrid()

        Dim Date1 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim Date2 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim Date3 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim Date4 As New FarPoint.Win.Spread.CellType.DateTimeCellType

        Dim CurrencyCell As New FarPoint.Win.Spread.CellType.CurrencyCellType
        Dim IntegerCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim CurrencyCell1 As New FarPoint.Win.Spread.CellType.CurrencyCellType

        Dim tmpInputMap As New FarPoint.Win.Spread.InputMap

        ' Tab is mapped to no action while focus is inside the grid, so it does not move between
        ' cells.
        tmpInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tmpInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        Date1.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        Date1.UserDefinedFormat = "HH:mm:ss"

        Date2.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        Date2.UserDefinedFormat = "HH:mm:ss"

        Date3.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate

        Date4.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        Date4.UserDefinedFormat = "dd MMM"

        ' Price shows four decimals with a blank currency symbol, up to 9999999999.9999. Quantity
        ' and SeriesId use IntegerCell, which shows whole numbers up to 999999.
        CurrencyCell.DecimalPlaces = 4
        CurrencyCell.CurrencySymbol = " "
        CurrencyCell.MaximumValue = 9999999999.9999D

        CurrencyCell1.DecimalPlaces = 4
        CurrencyCell1.CurrencySymbol = " "
        CurrencyCell1.MaximumValue = 9999999999.9999D

        IntegerCell.DecimalPlaces = 0
        IntegerCell.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.MemberCode).Text = "Member Code"
            .ColumnHeader.Cells(0, cMainGrid.MemberCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.MemberCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.MemberCode).Width = 100
            .Columns(cMainGrid.MemberCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 200
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 70
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 80
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).Width = 80
            .Columns(cMainGrid.BuySale).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 80
            .Columns(cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = IntegerCell

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 80
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = CurrencyCell1

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 250
            .Columns(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 250
            .Columns(cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "Trade ID"
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 250
            .Columns(cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeDate).Text = "Trade Time"
            .ColumnHeader.Cells(0, cMainGrid.TradeDate).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeDate).Width = 200
            .Columns(cMainGrid.TradeDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeType).Text = "Trade Type"
            .ColumnHeader.Cells(0, cMainGrid.TradeType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Width 0 hides TradeType and SeriesId while keeping their values; the approve and
            ' reject handlers read both from the cells.
            .Columns(cMainGrid.TradeType).Width = 0
            .Columns(cMainGrid.TradeType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SeriesId).Text = "SeriesId"
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesId).Width = 0
            .Columns(cMainGrid.SeriesId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesId).CellType = IntegerCell

        End With

        Utility.SetGridRow(MainGrid, 0)


        ' Columns 0 to 11 are read-only; 12 to 14 are left unlocked.
        With MainGrid.Sheets(0)
            .Columns(0).Locked = True
            .Columns(6).Locked = True
            .Columns(1).Locked = True
            .Columns(2).Locked = True
            .Columns(3).Locked = True
            .Columns(4).Locked = True
            .Columns(5).Locked = True
            .Columns(7).Locked = True
            .Columns(8).Locked = True
            .Columns(9).Locked = True
            .Columns(10).Locked = True
            .Columns(11).Locked = True
            .Columns(12).Locked = False
            .Columns(13).Locked = False
            .Columns(14).Locked = False
        End With

    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' In VB, "=" binds tighter than And, so this is Ctrl held and the key being F; it opens
        ' the grid's search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search in the active column, with lblSearch holding the typed prefix. String
    ''' columns find the smallest matching value through DataTable.Select and then locate its grid
    ''' row; other columns search the grid text directly. A typed character that finds nothing is
    ''' removed again, so lblSearch only holds a prefix that matched. Example with values ABC and
    ''' ABD: typing A then B selects the ABC row; typing X then finds nothing and the label returns
    ''' to AB.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim iRowIndex As Int32
        Dim iColIndex As Int32

        Dim tmpRow() As DataRow
        Dim tmpColName As String

        ' The grid's active column index is used as a tmpTable column index, which depends on the
        ' aligned column order.
        tmpColName = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            'In Case the user types in BackSpace, checks the previous string and deletes accordingly.
            Case ChrW(Keys.Back)
                ' Backspace on an empty prefix does nothing. After shortening the prefix, the
                ' search repeats, but a failed search does not change the label.
                If lblSearch.Text.Length > 0 Then 'BackSpace pressed
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                        ' Quotes and wildcards are escaped for the filter expression. Matches are
                        ' sorted ascending, so the first is the smallest value with that prefix,
                        ' and the grid is then searched for that exact value.
                        tmpRow = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")

                        If tmpRow.Length > 0 Then
                            MainGrid.Search(0, tmpRow(0).Item(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, iRowIndex, iColIndex)
                            MainGrid.Sheets(0).ActiveRowIndex = iRowIndex
                        End If
                    Else
                        ' For a non-string column, iRowIndex comes back -1 when no cell matches,
                        ' and the active row is then left alone.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, iRowIndex, iColIndex)
                        If iRowIndex <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = iRowIndex
                        End If
                    End If
                End If
                ' Returns so the backspace character is not appended to the prefix.
                Exit Sub

            Case Else
                ' Any other key, including control characters, is appended before searching.
                lblSearch.Text = lblSearch.Text & e.KeyChar

                If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                    ' Example: prefix "AB" becomes the filter "ColName LIKE 'AB*'". Sorting
                    ' ascending makes row 0 the smallest match, ABC before ABD.
                    tmpRow = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")

                    If tmpRow.Length > 0 Then
                        MainGrid.Search(0, tmpRow(0).Item(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, iRowIndex, iColIndex)
                        MainGrid.Sheets(0).ActiveRowIndex = iRowIndex
                    Else
                        ' No value starts with the new prefix, so the last character is dropped
                        ' again.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, iRowIndex, iColIndex)
                    If iRowIndex <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = iRowIndex
                    Else
                        ' Same rollback for non-string columns when the grid search returns -1.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes user text literal inside a DataTable LIKE pattern. The wildcards * and %, and the
    ''' brackets, are wrapped in brackets, and a single quote is doubled so it cannot end the quoted
    ''' string. Example: A*B' becomes A[*]B''. An empty input returns an empty string.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In Value
            Select Case ch
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' Clears the typed prefix only when the column changes, so moving between rows keeps the
        ' search going.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link's own text is the toggle state. "Apply Filter" turns on auto-filter for every
        ' column and relabels the link; any other text turns it off.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            With MainGrid.ActiveSheet
                .Columns(0, .Columns.Count - 1).AllowAutoFilter = True
            End With
        Else
            LinkLabel1.Text = "Apply Filter"
            With MainGrid.ActiveSheet
                .Columns(0, .Columns.Count - 1).AllowAutoFilter = False
            End With
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' ExitFlag is set as well, so a running refresh wait loop stops before the form closes.
        ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shared handler for six export menu items. It builds a list of the 15 grid column captions in
    ''' grid order, with a blank-named first column, and passes that list, the clicked item,
    ''' FormName and tmpTable to Utility.SetExportFlagTrue. It then shows the default frmExport
    ''' instance modally. The caption list must stay in step with the grid's columns.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frmObj As New frmExport
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpTable1 As New DataTable

        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpTable1.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpTable1.Columns.Add(tmpCol)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Member Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Product Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Underlying Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Maturity"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Call/Put"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Strike Price"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Buy/Sell"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Quantity"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Price"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Order ID"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Client"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade ID"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade Time"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade Type"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Series Id"
        tmpTable1.Rows.Add(tmpRow)

        ' The sender is passed so the utility can tell which export item was clicked.
        Utility.SetExportFlagTrue(sender, FormName, tmpTable1, tmpTable)

        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills the export form directly. It lists 12 captions, Product Code through Trade Time, sets
    ''' the first cell of each listed row to True, and hands over FormName and tmpTable. It sets
    ''' XMLFlag and clears both Excel flags before showing the form modally.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmObj As New frmExport
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpTable1 As New DataTable
        Dim cnt As Int32

        ' Writes the prompt on the default frmExport instance, the same instance shown at the end
        ' of this handler.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpTable1.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpTable1.Columns.Add(tmpCol)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Product Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Underlying Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Maturity"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Call/Put"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Strike Price"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Buy/Sell"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Quantity"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Price"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Order ID"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Client"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade ID"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade Time"
        tmpTable1.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable1
            ' The first cell of each caption row is set to True.
            For cnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(cnt, 0).Value = True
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
    ''' Same steps as the XML handler, but ExcelWithHDFlag is the only export flag set.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmObj As New frmExport
        Dim tmpCol As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpTable1 As New DataTable
        Dim cnt As Int32

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpTable1.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpTable1.Columns.Add(tmpCol)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Product Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Underlying Code"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Maturity"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Call/Put"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Strike Price"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Buy/Sell"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Quantity"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Price"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Order ID"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Client"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade ID"
        tmpTable1.Rows.Add(tmpRow)

        tmpRow = tmpTable1.NewRow
        tmpRow.Item("ColName") = "Trade Time"
        tmpTable1.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable1
            For cnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(cnt, 0).Value = True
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
    ''' Decodes a raw reply made of whole packets straight into tmpTable, bypassing the file. Each
    ''' packet is a 72-byte header followed by up to five 84-byte records, and the read offset skips
    ''' each header after every fifth record. Sell rows are then drawn red and Buy rows blue.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)

        Dim RecCnt As Int32
        Dim TotRecCnt As Int32
        Dim TotGrpCnt As Int32

        Dim tmpCol As New DataColumn

        ' Existing rows are dropped first, so the table holds only this reply.
        tmpTable.Rows.Clear()

        Dim tmpRow As DataRow
        Dim tmpStr As String
        Dim tmpstr1 As String


        ' 492 is one full packet: 72 + 5 × 84.
        Dim nRepDetLen As Int32 = 492
        ' The record count comes from the packet count. For a 984-byte reply, Ceiling(984/492) = 2
        ' packets, and (984 − 2 × 72) / 84 = 840 / 84 = 10 records. A partial last packet still
        ' counts one header.
        TotRecCnt = Math.Ceiling(ReplyArr.GetLength(0) / nRepDetLen)
        TotRecCnt = ((ReplyArr.GetLength(0) - (TotRecCnt * 72)) / 84)

        Dim ArrOffSet As Int32
        ArrOffSet = 72

        For RecCnt = 1 To TotRecCnt

            tmpstr = ""

            tmpRow = tmpTable.NewRow

            ' A flag byte of "B" gives "Buy"; any other byte gives "Sell".
            tmpRow!BuySell = IIf(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.BuySellFlag, 1)) = "B", "Buy", "Sell")
            tmpRow!ProductCode = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4)))
            tmpRow!AssetCode = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4)))
            tmpRow!Maturity = Utility.GetSeriesContractMonth(Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4))
            ' Call/Put and strike are filled only for product type "CO" and stay null otherwise.
            ' The strike is stored in hundredths: 150000 becomes "1500.00".
            If Utility.GetProductType(Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4)) = "CO" Then
                tmpRow!CallPut = IIf(Utility.GetSeriesCallPut(Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4)) = "C", "Call", "Put")
                tmpRow!StrikePrice = Format((Utility.GetSeriesStrikePrice(Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4)) / 100), "#0.00")
            End If
            tmpRow!Quantity = Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.Quantity, 4)
            ' The price is read with GetNumberBoth and also scaled by 100: 12345 becomes 123.45.
            tmpRow!Price = Utility.GetNumberBoth(ReplyArr, ArrOffSet + FldReplyDet.Price, 4) / 100
            tmpRow!ClientCode = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.ClientCode, 12))
            tmpRow!TradeId = Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.TradeId, 4)
            ' Mid from position 12 drops the first 11 characters of the formatted time string.
            tmpRow!TradeTime = Microsoft.VisualBasic.Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.OrderTimeStamp, 8), False), 12)
            tmpRow!OrderId = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.TransactionId, 16))
            tmpTable.Rows.Add(tmpRow)

            ' Records are contiguous within a packet. After records 5, 10 and so on, the 72-byte
            ' header of the next packet is skipped, so record 6 starts at 72 + 5 × 84 + 72 = 564.
            ArrOffSet = ArrOffSet + FldReplyDet.TotSize

            If RecCnt Mod 5 = 0 Then ArrOffSet = ArrOffSet + FldReply.TotSize
        Next

        For RecCnt = 0 To MainGrid.Sheets(0).RowCount - 1
            ' Colouring runs over the grid rows after the table is filled, reading each row's own
            ' Buy/Sell cell text.
            MainGrid.Sheets(0).Rows(RecCnt).ForeColor = IIf(MainGrid.Sheets(0).Cells(RecCnt, cMainGrid.BuySale).Text = "Sell", Color.Red, Color.Blue)
        Next


    End Sub

    'Starts accepting response in UMSRouteObj_UMSArrived ()
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        ' Each arrival is fetched from the route object. Only type 1605 whose 4-byte number at
        ' offset 24 equals PacketReplyId sets ExitFlag, which ends btnRefresh's wait loop.
        Dim tmpVal As String = ""
        Dim TmpArr As Byte()

        TmpArr = UMSRouteObj.Fetch
        If UMSType = 1605 And Utility.GetNumber(TmpArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Downloads the trade book. It dispatches the request, waits until UMSRouteObj_UMSArrived or
    ''' closing sets ExitFlag, saves the reply to the file through saveTrades, and then reloads the
    ''' grid from that file through nFillGridData. The file, not the reply array, feeds the grid.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim ReturnCode As Int32
        Dim SendArr() As Byte
        Dim ReplyStatus As Boolean
        Dim tmpReplyArr() As Byte
        Dim ReplyArr() As Byte
        Dim ctrlName As Button

        ' Disabled during the wait so a second request cannot start. It is re-enabled at the end
        ' except on the closing path.
        btnRefresh.Enabled = False

        SendArr = Utility.GetSendArr(PacketRequestId)

        ' A Button placed in Tag serves as a non-array placeholder; the loop below treats an array
        ' in Tag as a received chunk. SocketRcvArr is emptied so a previous reply cannot be taken
        ' as this one.
        ctrlName = New Button
        Me.Tag = ctrlName
        Init.SocketRcvArr = New Byte() {}
        ' A return value equal to the request length counts as a complete send; anything else is
        ' reported as a transmission error.
        ReturnCode = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)

        If ReturnCode = SendArr.Length Then

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Inst. Trade Book Query Sent, Waiting for Reply !")

            ExitFlag = False
            ReplyStatus = False

            ' The loop ends only when ExitFlag is set, either by UMSRouteObj_UMSArrived when the
            ' matching reply id arrives or when the form closes. DoEvents keeps messages pumping so those
            ' handlers can run. There is no timeout.
            While ExitFlag = False
                ' Each array found in Tag is appended to ReplyArr, and Tag is reset to a Button to
                ' wait for the next chunk. Example: chunks of 492 and 492 bytes give a 984-byte
                ' ReplyArr, with the second chunk copied at offset 492.
                If Me.Tag.GetType.IsArray Then
                    tmpReplyArr = CType(Me.Tag, Byte())
                    ctrlName = New Button
                    Me.Tag = ctrlName

                    If ReplyStatus = False Then
                        ReDim Preserve ReplyArr(tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, 0, tmpReplyArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReplyArr.GetLength(0) - 1)
                        Array.Copy(tmpReplyArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReplyArr.GetLength(0), tmpReplyArr.GetLength(0))
                    End If

                    ReplyStatus = True
                End If
                Application.DoEvents()
            End While

            ' On close, only the pending reply node is removed; the form and its controls are not
            ' touched.
            If FormClosingFlag Then
                Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If

            ' The reply used from here on is Init.SocketRcvArr, which was emptied before dispatch.
            ReplyArr = Init.SocketRcvArr

            ReplyStatus = IIf(ReplyArr.Length = 0, False, True)

            ' The pending reply node is removed on every path after the loop.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If ReplyStatus = True Then
                ' A successful status saves the reply. Any other status saves an empty array, so
                ' the saved file is rewritten from an empty reply.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    saveTrades(ReplyArr)
                Else
                    ReplyArr = New Byte() {}
                    saveTrades(ReplyArr)
                End If
            Else
                ' An empty reply is reported as a completed download and is also saved as an empty
                ' array.
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Inst. Trade Book Download Query Completed !")
                ReplyArr = New Byte() {}
                saveTrades(ReplyArr)
            End If

            ' The grid is rebuilt from the file just written, filtered by FormMode.
            nFillGridData()
            ConfMainGrid()

        Else
            ' Nothing is saved or reloaded when the send is incomplete.
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        btnRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' The first display shows whatever the last download saved, without sending a request.
    ''' </summary>
    Private Sub frmInstTrades_Pending_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click

        ' The header carries the member and trader codes and the current date and time. When
        ' neither flag is set, Init.RepHeaderStr keeps its previous value.
        If Serieswise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Serieswise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Clientwise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If

        ' The print range is the current selection, from its anchor cell to its lead cell.
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With
        ' A disposed print-options form is replaced before it is reused.
        If printopts.IsDisposed = True Then printopts = New printopts

        printopts.printingfrm = Me
        printopts.StartPage(Me)

    End Sub

    ''' <summary>
    ''' Converts a reply into DL_INSTTRADES.dat, one line per trade record, with 15 pipe-separated
    ''' fields. By index: 0 series id, 1 trade id, 2 quantity, 3 raw price, 4 group id, 5 rejection
    ''' reason, 6 status, 7 buy/sell flag, 8 transaction type, 9 transaction id, 10 clearing member,
    ''' 11 member, 12 trader, 13 time, 14 client. nFillGridData reads these indexes, so the order
    ''' must not change.
    ''' </summary>
    Private Sub saveTrades(ByRef ReplyArr() As Byte)

        Dim RecCnt As Int32
        Dim TotRecCnt As Int32
        Dim TotGrpCnt As Int32

        Dim FileName As String
        FileName = "DL_INSTTRADES.dat"

        ' The record count comes from the TradeCount field of the reply header, through
        ' Utility.GetDLRows.
        TotRecCnt = Utility.GetDLRows(ReplyArr, FldReply.TradeCount)
        Dim ArrOffSet As Int32
        ArrOffSet = 72
        Dim StrLine As String
        StrLine = ""
        For RecCnt = 1 To TotRecCnt
            ' Every line is built in one string and written once at the end.
            StrLine = StrLine & Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.SeriresId, 4).ToString & "|"
            StrLine = StrLine & Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.TradeId, 4).ToString & "|"
            StrLine = StrLine & Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.Quantity, 4).ToString & "|"
            StrLine = StrLine & Utility.GetNumberBoth(ReplyArr, ArrOffSet + FldReplyDet.Price, 4).ToString & "|"
            StrLine = StrLine & Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.GroupId, 4).ToString & "|"
            StrLine = StrLine & Utility.GetNumber(ReplyArr, ArrOffSet + FldReplyDet.RejReason, 4).ToString & "|"
            StrLine = StrLine & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.TradeStatus, 1)) & "|"
            StrLine = StrLine & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.BuySellFlag, 1)) & "|"
            StrLine = StrLine & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.TransactType, 1)) & "|"
            StrLine = StrLine & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.TransactionId, 16)) & "|"
            StrLine = StrLine & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.ClrMemberCode, 7)) & "|"
            StrLine = StrLine & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.MemberCode, 7)) & "|"
            StrLine = StrLine & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.TraderCode, 7)) & "|"
            StrLine += Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.OrderTimeStamp, 8), False) + "|"
            StrLine = StrLine & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ArrOffSet + FldReplyDet.ClientCode, 12))

            StrLine = StrLine & vbNewLine
            ArrOffSet = ArrOffSet + FldReplyDet.TotSize
            ' After each fifth record, the offset jumps to the first record of the next packet:
            ' (RecCnt / 5) × Init.RepPacketSize + 72. After record 5 it is RepPacketSize + 72,
            ' past one whole packet and the next header.
            If RecCnt Mod 5 = 0 Then ArrOffSet = CInt((RecCnt / 5) * Init.RepPacketSize + 72)
        Next
        ' The file is overwritten, not appended, so it always holds exactly the last reply saved.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & FileName, StrLine, False)
    End Sub

    ''' <summary>
    ''' Reloads tmpTable from DL_INSTTRADES.dat, keeping only lines whose status field (index 6)
    ''' equals FormMode. It then re-applies the grid layout and colours each row. If the file is
    ''' missing, the table keeps its rows and only the colouring runs.
    ''' </summary>
    Function nFillGridData()
        Dim strData As String
        Dim row As DataRow
        Dim FileName As String
        FileName = "DL_INSTTRADES.dat"
        Dim fname As String
        fname = Init.PathStr & "\" & FileName
        Dim m_readFile As System.IO.StreamReader
        Dim m_streamLine As String
        Dim m_ArrListFile As New ArrayList
        Dim tmpStrLine As String
        Dim spltAry() As String

        Dim i As Int32

        Dim cnt As Int32
        cnt = 0

        If System.IO.File.Exists(fname) Then

            m_readFile = New System.IO.StreamReader(fname)
            m_streamLine = m_readFile.ReadLine()

            ' All lines are read and the reader is closed before the table is cleared, so the file
            ' is not held open while the grid rebuilds.
            While Not (m_streamLine Is Nothing)
                m_ArrListFile.Add(m_streamLine)
                m_streamLine = m_readFile.ReadLine()
                cnt += 1
            End While
            m_readFile.Close()
            tmpTable.Rows.Clear()

            For i = 0 To m_ArrListFile.Count - 1
                tmpStrLine = m_ArrListFile(i).ToString()
                ' Each line must carry the fields saveTrades writes; the code reads indexes up to
                ' 14.
                spltAry = tmpStrLine.Split("|")
                ' Status is compared exactly with FormMode, so "P", "C" and "R" pick disjoint sets
                ' of lines.
                If spltAry(6).Equals(FormMode) Then
                    row = tmpTable.NewRow()
                    row("BuySell") = IIf(spltAry(7).ToString() = "B", "Buy", "Sell")
                    row("MemberCode") = spltAry(11).ToString()
                    row("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Val(spltAry(0))))
                    row("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Val(spltAry(0))))
                    row("Maturity") = Utility.GetSeriesContractMonth(Val(spltAry(0)))
                    ' As in FillGridData, Call/Put and strike are set only for product type "CO".
                    ' The strike is stored in hundredths: 150000 becomes "1500.00".
                    If Utility.GetProductType(Val(spltAry(0))) = "CO" Then
                        row("CallPut") = IIf(Utility.GetSeriesCallPut(Val(spltAry(0))) = "C", "Call", "Put")
                        row("StrikePrice") = Format((Utility.GetSeriesStrikePrice(Val(spltAry(0))) / 100), "#0.00")
                    End If
                    row("Quantity") = Val(spltAry(2))
                    ' The file keeps the raw price, so it is scaled here: 12345 becomes 123.45.
                    ' Val of an empty field gives 0.
                    row("Price") = Val(spltAry(3)) / 100
                    row("ClientCode") = spltAry(14).ToString()
                    row("TradeId") = Val(spltAry(1))
                    row("TradeTime") = spltAry(13).ToString()
                    row("OrderId") = spltAry(9).ToString()
                    ' Tradetype and SeriesId go into the hidden columns that approve and reject
                    ' send back.
                    row("Tradetype") = spltAry(8).ToString()
                    row("SeriesId") = Val(spltAry(0))
                    tmpTable.Rows.Add(row)
                End If
            Next

            ' The layout is re-applied after the rows change.
            ConfMainGrid()
        End If
        ' Sell rows are drawn red and Buy rows blue. Grid row i takes its colour from its own
        ' Buy/Sell cell.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            MainGrid.Sheets(0).Rows(i).ForeColor = IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySale).Text = "Sell", Color.Red, Color.Blue)
        Next
    End Function

    Private Sub frmInstTrades_Pending_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape closes the form here as well as in KeyDown.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sends an approval for the active row and waits for the reply. The request carries, after
    ''' Init.cSendArrOffset: series id at 0 (4 bytes), trade id at 4 (4), trade time at 8 (8),
    ''' member code at 16 (7), order id at 23 (16), trade type at 39 (1), and the first letter of
    ''' Buy/Sell at 40.
    ''' </summary>
    Private Sub btnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApprove.Click

        Dim SendArr() As Byte
        Dim ValArr() As Byte
        Dim RowIndex As Int32
        Dim ReturnCode As Int32
        Dim tmpStr As String
        Dim ok As Boolean = False

        With MainGrid.Sheets(0)
            ' An empty grid sends nothing.
            If .RowCount = 0 Then Exit Sub
            RowIndex = .ActiveRowIndex

            SendArr = Utility.GetSendArr(1250)

            ' The hidden SeriesId cell supplies the 4-byte series id.
            ValArr = Utility.GetInt2ByteArr(CInt(.Cells(RowIndex, cMainGrid.SeriesId).Value))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 0, 4)

            ValArr = Utility.GetInt2ByteArr(CInt(.Cells(RowIndex, cMainGrid.TradeId).Value))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 4, 4)

            ValArr = Utility.GetDateTimeArr(.Cells(RowIndex, cMainGrid.TradeDate).Text)
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 8, 8)

            ' Text is padded to the field width and spaces become NUL bytes; only the field width
            ' is copied. Example: "AB1" becomes "AB1" followed by four NULs. Interior spaces also
            ' become NULs, and longer text is cut to 7 bytes.
            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.MemberCode).Text.PadRight(7).Replace(" ", Chr(0)))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 16, 7)

            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.OrderId).Text.PadRight(16).Replace(" ", Chr(0)))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 23, 16)

            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.TradeType).Text.PadRight(1).Replace(" ", Chr(0)))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 39, 1)

            ' "Buy" or "Sell" is sent as its first letter, B or S.
            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.BuySale).Text.Substring(0, 1))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 40, 1)

            ' The outgoing request is appended to Start.PostUMSFetchArr; the reply is appended
            ' after it below.
            Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

            ' A Button placeholder in Tag; the reply is recognised when an array replaces it.
            Me.Tag = New Button
            ReturnCode = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 1250, 1350, Me, True, True)

            ' The buttons stay disabled until a reply arrives, so only one approval or rejection
            ' is outstanding at a time.
            If ReturnCode = SendArr.Length Then
                btnApprove.Enabled = False
                btnReject.Enabled = False
                btnRefresh.Enabled = False
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Inst. Trade Approval Request Sent!, Waiting for Reply ....")
                ' Waits, with no timeout, until a byte array replaces the Button placed in Tag
                ' above, or until the form closes.
                While Me.Tag.GetType.IsArray <> True And Not FormClosingFlag
                    Application.DoEvents()
                End While
                ' On close, the handler returns without restoring the buttons or the status.
                If FormClosingFlag Then Exit Sub
                Dim TmpArr() As Byte
                TmpArr = Me.Tag
                ' Tag is cleared once the reply is taken.
                Me.Tag = Nothing
                Start.PostUMSFetchArr.CQ_Append(TmpArr, TmpArr.GetLength(0))
                btnApprove.Enabled = True
                btnReject.Enabled = True
                btnRefresh.Enabled = True
                ' The status label shows the result from the reply.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, TmpArr) = Init.eFBStatus.eFBStatus_Success Then
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If

        End With

    End Sub

    ''' <summary>
    ''' Sends a rejection for the active row, in the same way as btnApprove_Click but with a
    ''' different layout. Series id at 0, trade id at 4, time at 8, order id at 16 (16 bytes),
    ''' member code at 32 (7), trade type at 39, Buy/Sell letter at 40, and the rejection reason at
    ''' 44 (4 bytes).
    ''' </summary>
    Private Sub btnReject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReject.Click

        Dim SendArr() As Byte
        Dim ValArr() As Byte
        Dim RowIndex As Int32
        Dim ReturnCode As Int32
        Dim tmpStr As String
        Dim ok As Boolean = False

        With MainGrid.Sheets(0)
            ' An empty grid sends nothing.
            If .RowCount = 0 Then Exit Sub
            RowIndex = .ActiveRowIndex

            SendArr = Utility.GetSendArr(1251)

            ValArr = Utility.GetInt2ByteArr(CInt(.Cells(RowIndex, cMainGrid.SeriesId).Value))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 0, 4)

            ValArr = Utility.GetInt2ByteArr(CInt(.Cells(RowIndex, cMainGrid.TradeId).Value))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 4, 4)

            ValArr = Utility.GetDateTimeArr(.Cells(RowIndex, cMainGrid.TradeDate).Text)
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 8, 8)

            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.OrderId).Text.PadRight(16).Replace(" ", Chr(0)))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 16, 16)

            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.MemberCode).Text.PadRight(7).Replace(" ", Chr(0)))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 32, 7)

            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.TradeType).Text.PadRight(1).Replace(" ", Chr(0)))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 39, 1)

            ValArr = System.Text.Encoding.UTF8.GetBytes(.Cells(RowIndex, cMainGrid.BuySale).Text.Substring(0, 1))
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 40, 1)

            ' The reason code is the combo's selected index plus one: the first entry sends 1, and
            ' no selection (−1) sends 0.
            ValArr = Utility.GetInt2ByteArr(cmbRejReason.SelectedIndex + 1)
            Array.Copy(ValArr, 0, SendArr, Init.cSendArrOffset + 44, 4)

            ' As in approval, the request is appended to Start.PostUMSFetchArr before dispatch and
            ' the reply after it.
            Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

            Me.Tag = New Button
            ReturnCode = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 1251, 1351, Me, True, True)

            If ReturnCode = SendArr.Length Then
                btnApprove.Enabled = False
                btnReject.Enabled = False
                btnRefresh.Enabled = False
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Inst. Trade Rejection Request Sent!, Waiting for Reply ....")
                ' Waits with no timeout until a reply array replaces the placeholder in Tag, or
                ' until the form closes.
                While Me.Tag.GetType.IsArray <> True And Not FormClosingFlag
                    Application.DoEvents()
                End While
                ' On close, the handler returns without restoring the buttons.
                If FormClosingFlag Then Exit Sub
                Dim TmpArr() As Byte
                TmpArr = Me.Tag
                Me.Tag = Nothing
                Start.PostUMSFetchArr.CQ_Append(TmpArr, TmpArr.GetLength(0))
                btnApprove.Enabled = True
                btnReject.Enabled = True
                btnRefresh.Enabled = True
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, TmpArr) = Init.eFBStatus.eFBStatus_Success Then
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If

        End With

    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Grouping is toggled through the utility, and the column layout is then re-applied.
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ' Applies the grouping policy selected in the combo to the grid.
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Copies theme colours from clsCustColor onto the panels, labels, links, buttons and the grid
    ''' skin. It is called once from Load and always returns True.
    ''' </summary>
    Public Function SetColor() As Boolean

        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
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

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnReject.ForeColor = clsCustColor.ActionButton_ForeColor
        btnReject.BackColor = clsCustColor.ActionButton_BackColor
        btnApprove.ForeColor = clsCustColor.ActionButton_ForeColor
        btnApprove.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor

        ' The grid's skin is set by clsCustColor rather than colour by colour.
        clsCustColor.SetGridSkin(MainGrid)

        Return True

    End Function
End Class
