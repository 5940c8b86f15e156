' Shows the delivery-contract trade book in a Spread grid bound to a DataTable; the data is
' fetched on demand and cached in a pipe-delimited file. A refresh sends a request through
' MITAREN_MsgBridge and spins with DoEvents until UMSRouteObj_UMSArrived, or closing the form,
' sets ExitFlag. saveTrades then decodes the reply's fixed-width records into DL_TRADES_DC.dat and
' rebuilds the buy and sell totals in MWDCArr. nFillGridData reads that file back into tmpTable,
' resolving series codes through SeriesDCArr and SeriesArr, so the form also shows the last saved
' trades when it first opens. The cMainGrid indices, the tmpTable column order and the export
' headings all follow one sequence, and ConfMainGrid is reapplied after each reload or grouping
' change.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Public Class frmTradeBookDC

    ''' <summary>
    ''' Sheet column indices used by ConfMainGrid and the row colouring. They must stay in the same
    ''' order as the columns Load adds to tmpTable, because the grid is bound to that table and
    ''' MainGrid_KeyPress maps ActiveColumnIndex straight onto tmpTable.Columns. TotCols is one past
    ''' the last column.
    ''' </summary>
    Enum cMainGrid
        BuySale = 0
        DCSymbol = 1
        FCSymbol = 2
        Quantity = 3
        Price = 4
        ClientType = 5
        Client = 6
        TradeId = 7
        TradeTime = 8
        OrderId = 9
        OrderTime = 10
        OrderDate = 11
        Status = 12
        TotCols = 13
    End Enum

    ''' <summary>
    ''' Registered for UMS type 1605 in Load and removed from UMSRouteRegister in FormClosing; its
    ''' UMSArrived event is what ends the refresh wait loop.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing store for sheet 0. nFillGridData clears and refills it, the incremental search
    ''' queries it with Select, and the export handler passes it on as the data to write.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Column index of the last cell entered; MainGrid_LeaveCell compares it with the new column to
    ''' decide when the typed search prefix must be discarded.
    ''' </summary>
    Private LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Set by the caller; BtnPrint_Click picks the report title from these, checking Serieswise
    ''' first.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    Dim FormName As String = "Trade Book"
    Dim FormName_Report As String = "Trade Book For Delivery Contract"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Loop guard for the wait in btnRefresh_Click. The button sets it False just before waiting;
    ''' the matching reply, btnClose or FormClosing sets it True.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Set only in FormClosing, so after the wait ends btnRefresh_Click can tell a closed form from
    ''' a received reply and skip touching the grid.
    ''' </summary>
    Dim FormClosingFlag As Boolean

    ''' <summary>
    ''' Request id put into the outgoing packet. The reply id is both compared with the 4-byte
    ''' number at offset 24 of incoming messages and passed to RemoveMsgNode once the wait is over.
    ''' </summary>
    Dim PacketRequestId As Integer = 5006
    Dim PacketReplyId As Integer = 5506

    ''' <summary>
    ''' Working indexes shared across loop iterations in nFillGridData: the position in SeriesDCArr
    ''' for the record's DC id, and the position in SeriesArr of that entry's near series.
    ''' </summary>
    Dim IdxSeriesArr As Integer
    Dim IdxSeriesDCArr As Integer

    ''' <summary>
    ''' Saves the window position, then sets both flags so a refresh still waiting in its DoEvents
    ''' loop exits and returns early instead of filling a form that is going away.
    ''' </summary>
    Private Sub frmTradeBook_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        ' Undoes the Add done in Load, so the bridge stops routing messages to this closed form.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Escape closes the form here and again in KeyUp, so either key event is enough.
    ''' </summary>
    Private Sub frmTradeBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Restores position and colours, registers for UMS type 1605, then builds tmpTable's schema
    ''' and binds it. The grid is filled later, in Shown, not here.
    ''' </summary>
    Private Sub frmTradeBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()

        Dim tmpCol As New DataColumn
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Columns are added in cMainGrid order; inserting or moving one here needs the same change
        ' in the enum, ConfMainGrid, the export headings and the field mapping in nFillGridData.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "BuySell"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 4
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "DCSymbol"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 40
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "FCSymbol"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 40
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Quantity"
        tmpCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Price"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)


        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientType"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 15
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

        tmpCol = New DataColumn
        tmpCol.ColumnName = "TradeTime"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderId"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderTime"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderDate"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Status"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        ' Binding creates one sheet column per DataColumn, which is why ConfMainGrid can address
        ' them by cMainGrid index.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' Every column may be sorted by the user; the initial sort is on column 0, Buy/Sell.
        MainGrid.Sheets(0).AutoSortColumn(0)
        ' Header text, widths and cell types are applied after binding, since binding sets up the
        ' columns from the DataTable.
        ConfMainGrid()

        LastCol = 0
    End Sub

    ''' <summary>
    ''' Applies header text, alignment, widths, display cell types and locking to sheet 0. It only
    ''' assigns fixed values, so calling it repeatedly (after each fill, refresh and grouping
    ''' toggle) gives the same result each time.
    ''' </summary>
    Function ConfMainGrid()
        Dim DateTimeCellType1 As New DateTimeCellType
        Dim DateTimeCellType2 As New DateTimeCellType
        Dim DateTimeCellType3 As New DateTimeCellType
        Dim DateTimeCellType4 As New DateTimeCellType

        Dim NumberCellType2 As New NumberCellType
        Dim NumberCellType3 As New NumberCellType
        Dim NumberCellType1 As New NumberCellType

        Dim im As New InputMap
        im = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        ' In the grid's WhenAncestorOfFocused input map Tab is bound to SpreadActions.None, so
        ' pressing Tab inside the grid does nothing.
        im.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        DateTimeCellType1.DateTimeFormat = DateTimeFormat.UserDefined
        DateTimeCellType1.UserDefinedFormat = "HH:mm:ss"

        DateTimeCellType2.DateTimeFormat = DateTimeFormat.UserDefined
        DateTimeCellType2.UserDefinedFormat = "HH:mm:ss"

        DateTimeCellType3.DateTimeFormat = DateTimeFormat.ShortDate

        DateTimeCellType4.DateTimeFormat = DateTimeFormat.UserDefined
        DateTimeCellType4.UserDefinedFormat = "dd MMM"

        NumberCellType2.DecimalPlaces = 2
        NumberCellType2.MaximumValue = 999999999999.99

        ' Used for Price: four decimals to show the value after nFillGridData divides by
        ' PriceDenom.
        NumberCellType1.DecimalPlaces = 4
        NumberCellType1.MaximumValue = 9999999999.9999

        ' Used for Quantity: whole numbers only, capped at 999999 for display.
        NumberCellType3.DecimalPlaces = 0
        NumberCellType3.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).Width = 68.0F
            .Columns(cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.DCSymbol).Text = "DC Symbol"
            .ColumnHeader.Cells(0, cMainGrid.DCSymbol).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.DCSymbol).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.DCSymbol).Width = 200.0F
            .Columns(cMainGrid.DCSymbol).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.FCSymbol).Text = "FC Symbol"
            .ColumnHeader.Cells(0, cMainGrid.FCSymbol).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.FCSymbol).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FCSymbol).Width = 200.0F
            .Columns(cMainGrid.FCSymbol).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 100.0F
            .Columns(cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = NumberCellType3

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110.0F
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            ' Price keeps four decimals; for example, a stored 152550 with a PriceDenom of 100
            ' shows as 1525.5000.
            .Columns(cMainGrid.Price).CellType = NumberCellType1

            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 85.0F
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 200.0F
            .Columns(cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "Trade ID"
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 150.0F
            .Columns(cMainGrid.TradeId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.TradeTime).Text = "Trade Time"
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeTime).Width = 100.0F
            .Columns(cMainGrid.TradeTime).VerticalAlignment = CellVerticalAlignment.Center
            ' TradeTime and OrderTime are stored as strings ("HH:mm:ss" taken from saveTrades) and
            ' shown through a date-time cell type with the same pattern.
            .Columns(cMainGrid.TradeTime).CellType = DateTimeCellType1

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 150.0F
            .Columns(cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderTime).Text = "Order Time"
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).Width = 100.0F
            .Columns(cMainGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).CellType = DateTimeCellType2

            .ColumnHeader.Cells(0, cMainGrid.OrderDate).Text = "Order Date"
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderDate).Width = 100.0F
            .Columns(cMainGrid.OrderDate).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 100.0F
            .Columns(cMainGrid.Status).VerticalAlignment = CellVerticalAlignment.Center
        End With
        Utility.SetGridRow(MainGrid, 0)
        ' Every listed column is read-only except TradeTime and OrderTime, which are explicitly
        ' left unlocked.
        With MainGrid.Sheets(0)
            .Columns(cMainGrid.BuySale).Locked = True
            .Columns(cMainGrid.DCSymbol).Locked = True
            .Columns(cMainGrid.FCSymbol).Locked = True
            .Columns(cMainGrid.Quantity).Locked = True
            .Columns(cMainGrid.Price).Locked = True
            .Columns(cMainGrid.ClientType).Locked = True
            .Columns(cMainGrid.Client).Locked = True
            .Columns(cMainGrid.TradeId).Locked = True
            .Columns(cMainGrid.TradeTime).Locked = False
            .Columns(cMainGrid.OrderId).Locked = True
            .Columns(cMainGrid.OrderTime).Locked = False
            .Columns(cMainGrid.OrderDate).Locked = True
        End With

    End Function

    ''' <summary>
    ''' Ctrl+F opens Spread's built-in search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search in the active column. lblSearch holds the prefix typed so far; each key
    ''' changes it and moves the active row to the first match, and a character that finds nothing
    ''' is removed again, so the label only ever shows a prefix that matched.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        ' Relies on sheet column N being tmpTable column N, which holds because the sheet is bound
        ' to tmpTable.
        Dim ColName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Dim tmpRowIndex As Integer
        Dim tmpColumnIndex As Integer
        Dim SearchRow() As DataRow
        Select Case e.KeyChar
            ' Backspace shortens the prefix and searches again. It never reverts, and an empty
            ' label does nothing.
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then
                        ' For string columns the DataTable is queried rather than the grid: all
                        ' rows whose value starts with the prefix, sorted ascending. With "AB" and
                        ' values "ABX" and "ABC", SearchRow(0) holds "ABC". Once backspace empties
                        ' the prefix, the pattern is '*', which matches every row, so the smallest
                        ' value wins.
                        SearchRow = tmpTable.Select(ColName + " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", ColName + " Asc")
                        If SearchRow.Length > 0 Then
                            ' The grid is then searched in the active column for that exact value,
                            ' and its row becomes active; this maps the DataTable hit to its sheet
                            ' row regardless of the sheet's current sort.
                            MainGrid.Search(0, SearchRow(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowIndex, tmpColumnIndex)
                            MainGrid.Sheets(0).ActiveRowIndex = tmpRowIndex
                        End If
                    Else
                        ' Non-string columns (Quantity, Price) use the grid's own Search on the
                        ' typed text; tmpRowIndex of -1 means no row was found.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowIndex, tmpColumnIndex)
                        If tmpRowIndex <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = tmpRowIndex
                        End If
                    End If
                End If
            Case Else
                ' Any character other than backspace, including digits and spaces, is appended
                ' before searching.
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(ColName).DataType.Name = "String" Then
                    SearchRow = tmpTable.Select(ColName + " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", ColName + " Asc")
                    If SearchRow.Length > 0 Then
                        MainGrid.Search(0, SearchRow(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowIndex, tmpColumnIndex)
                        MainGrid.Sheets(0).ActiveRowIndex = tmpRowIndex
                    Else
                        ' No row starts with the extended prefix, so the character just typed is
                        ' dropped and the active row stays where it was.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowIndex, tmpColumnIndex)
                    If tmpRowIndex <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = tmpRowIndex
                    Else
                        ' Same rollback for numeric columns when the grid search returns -1.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes the typed text literal inside a DataTable.Select LIKE pattern. A single quote is
    ''' doubled so it does not end the string literal, and the wildcard and bracket characters are
    ''' wrapped in brackets; for example, "A*B'" becomes "A[*]B''".
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Clears the search prefix only when the cell change crosses into a different column, so a
    ''' prefix built in one column is never applied to another; moving within a column keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link's own text holds the state: "Apply Filter" turns auto-filter on for every column
    ''' and relabels the link, and any other text turns it off again.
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
    ''' Setting ExitFlag first also releases a refresh that is still waiting for its reply.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves the mark menu and every export format item. It builds a
    ''' one-row-per-column heading table in the same order as tmpTable's columns and hands both
    ''' tables, with the clicked item as sender, to SetExportFlagTrue before showing the export
    ''' dialog.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim objExprtDlg As New frmExport
        Dim ColHead As New DataColumn
        Dim ColHdTable As New DataTable()
        Dim ColHdrow As DataRow

        ' The first heading column is named with a single space and has no type set, so it takes
        ' the DataColumn default of String.
        ColHead = New DataColumn()
        ColHead.ColumnName = " "
        ColHdTable.Columns.Add(ColHead)

        ColHead = New DataColumn()
        ColHead.ColumnName = "ColName"
        ColHead.DataType = System.Type.GetType("System.String")
        ColHead.MaxLength = 50
        ColHdTable.Columns.Add(ColHead)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Buy/Sell"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "DC Symbol"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "FC Symbol"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Quantity"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Price"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Client Type"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Client"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Trade ID"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Trade Time"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Order ID"
        ColHdTable.Rows.Add(ColHdrow)

        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Order Time"
        ColHdTable.Rows.Add(ColHdrow)


        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Order Date"
        ColHdTable.Rows.Add(ColHdrow)


        ColHdrow = ColHdTable.NewRow
        ColHdrow("ColName") = "Status"
        ColHdTable.Rows.Add(ColHdrow)


        ' FormName_Report, not FormName, is passed, so exports carry the delivery-contract title.
        Call SetExportFlagTrue(sender, FormName_Report, ColHdTable, tmpTable)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs for each UMS message routed to this form. It only sets ExitFlag when the message is
    ''' type 1605 and its 4-byte number at offset 24 equals PacketReplyId; the reply bytes
    ''' themselves are read later from SocketRcvArr.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived

        Dim ReplyArr() As Byte
        Dim temp As String = ""
        ReplyArr = UMSRouteObj.Fetch()

        If UMSType = 1605 And Utility.GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Requests the trade book, waits for the reply while keeping the UI responsive, saves it
    ''' through saveTrades, then reloads the grid from the saved file. The button is disabled for
    ''' the duration so a second request cannot start a nested wait loop.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False

        Dim TempSendByteArr() As Byte = Utility.GetSendArr_New(PacketRequestId)
        Dim TempByteArr() As Byte
        Dim ReplyArr() As Byte

        ' A 4-byte zero is written at offset 70 of the request built for PacketRequestId.
        TempByteArr = Utility.GetInt2ByteArr(0)
        Array.Copy(TempByteArr, 0, TempSendByteArr, 70, 4)

        ' Me.Tag is used as a mailbox: a Button means "nothing pending", and a byte array found
        ' there is treated as a received chunk. SocketRcvArr is emptied so the length test after
        ' the wait cannot pick up a previous reply.
        Me.Tag = New Button()
        SocketRcvArr = New Byte() {}

        ' DispatchMsg's return value is compared with the packet length; anything other than the
        ' full length is handled as a transmission error in the Else branch.
        Dim retVal As Integer = MITAREN_MsgBridge.DispatchMsg(TempSendByteArr, PacketRequestId, PacketReplyId, Me, False, True)

        If retVal = TempSendByteArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trade Book (DC) Query Sent, Waiting for Reply !")
            ' ExitFlag is set by UMSRouteObj_UMSArrived when the matching reply arrives, or when
            ' the form closes. Until then the loop spins with DoEvents.
            ExitFlag = False
            Dim tmpFlag1 As Boolean = False
            While Not ExitFlag
                ' A byte array in Tag is consumed and replaced with a new Button, so the same
                ' chunk is never appended twice.
                If Me.Tag.GetType().IsArray = True Then
                    TempByteArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button()
                    If tmpFlag1 = False Then
                        ' First chunk: ReplyArr is sized to it and the chunk is copied in.
                        ReDim Preserve ReplyArr(TempByteArr.GetLength(0) - 1)
                        Array.Copy(TempByteArr, 0, ReplyArr, 0, TempByteArr.GetLength(0))
                    Else
                        ' Later chunks: the array grows by the chunk length and the chunk is
                        ' copied to the tail. For example, 100 bytes then 60 bytes gives a
                        ' 160-byte array with the second chunk at index 100.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + TempByteArr.GetLength(0) - 1)
                        Array.Copy(TempByteArr, 0, ReplyArr, ReplyArr.GetLength(0) - TempByteArr.GetLength(0), TempByteArr.GetLength(0))
                    End If
                    tmpFlag1 = True
                End If
                ' DoEvents lets the UMSArrived handler, button clicks and FormClosing run while
                ' this handler is still on the stack; they are what set ExitFlag.
                System.Windows.Forms.Application.DoEvents()
            End While
            ' The form closed during the wait; only the reply registration is removed, with no
            ' grid, label or file update.
            If FormClosingFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If
            ' The reply used from here on is SocketRcvArr; an empty array means no data came back.
            ReplyArr = SocketRcvArr
            tmpFlag1 = IIf(ReplyArr.Length = 0, False, True)

            ' The pending reply registration is removed whether or not data arrived.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If tmpFlag1 = True Then
                ' If the status in the reply is not Success, an empty array is saved instead, so
                ' the cache file and MWDCArr totals are cleared rather than left from an earlier
                ' refresh.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    saveTrades(ReplyArr)
                Else
                    ReplyArr = New Byte() {}
                    saveTrades(ReplyArr)
                End If
            Else
                ' An empty reply is reported as a completed download with no trades and likewise
                ' clears the saved file and totals.
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Trade Book (DC) Download Query Completed !")
                ReplyArr = New Byte() {}
                saveTrades(ReplyArr)
            End If

            ' The grid is always rebuilt from the file just written, never straight from the reply
            ' bytes.
            nFillGridData()
            ConfMainGrid()
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills the grid from whatever DL_TRADES_DC.dat already holds, so opening the form shows the
    ''' last downloaded trades without sending a request.
    ''' </summary>
    Private Sub frmTradeBook_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub

    ''' <summary>
    ''' Prints the current selection of the active sheet (anchor to lead cell) with a header naming
    ''' MemberCd, TraderCd and the current date and time. When neither Serieswise nor Clientwise is
    ''' set, RepHeaderStr keeps its previous value.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        If Serieswise Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Delivery Contract Report(Serieswise) For ( " + MemberCd + " - " + TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + TimeOfDay + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Delivery Contract Report(Clientwise) For ( " + MemberCd + " - " + TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + TimeOfDay + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = RepHeaderStr
        End With

        ' The shared printopts form is recreated if it has already been disposed, then told which
        ' form it prints.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Decodes the reply records into one pipe-delimited line each, overwrites DL_TRADES_DC.dat
    ''' with them, and rebuilds per-series buy and sell quantity and value totals in MWDCArr from
    ''' the same records.
    ''' </summary>
    Private Sub saveTrades(ByRef ReplyArr() As Byte)

        Dim filename As String = "DL_TRADES_DC.dat"
        Dim StructLen As Integer
        Dim BulkSendStr As String
        Dim i, j As Integer
        Dim NextPacket As Integer
        Dim NextPacketGap As Integer

        Dim SeriesId As Integer
        Dim SeriesDCId As Integer

        ' All totals are zeroed first, so each call replaces the previous figures rather than
        ' adding to them, and series with no trades in this reply end at zero.
        For i = 0 To MWDCArr.Length - 1
            MWDCArr(i).TotBuyQty = 0
            MWDCArr(i).TotBuyVal = 0
            MWDCArr(i).TotSellQty = 0
            MWDCArr(i).TotSellVal = 0
        Next

        ' The record count comes from the reply itself; the loop runs that many times and not at
        ' all when it is zero.
        StructLen = Utility.GetDLRows_New(ReplyArr, 230)
        BulkSendStr = ""

        For i = 1 To StructLen
            ' Records are 119 bytes, three per packet, starting 232 bytes into each packet. For i
            ' = 5: NextPacket = Int(4/3) = 1, NextPacketGap = RepPacketSize_New, j = (5 - 3 - 1) *
            ' 119 = 119, so record 5 is the second record of the second packet.
            NextPacket = Int((i - 1) / 3)
            NextPacketGap = NextPacket * RepPacketSize_New

            j = ((i - (NextPacket * 3)) - 1) * 119
            ' Fields are written in a fixed order that nFillGridData reads by index: 0 DC series
            ' id, 1 trade id, 2 quantity, 3 price, 4 a number, 5 order id, 6 trade time, 7 order
            ' time, 8 client code, 9 client type, 10 buy/sell, 11 and 12 single characters, 13
            ' order date, 14 a number.
            BulkSendStr = BulkSendStr + Utility.GetNumber(ReplyArr, NextPacketGap + 0 + 232 + j, 4).ToString + "|" 'SeriesDCId
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 4 + 232 + j, 25).ToString + "|"
            BulkSendStr = BulkSendStr + Utility.GetNumber(ReplyArr, NextPacketGap + 29 + 232 + j, 4).ToString + "|" 'quantity
            BulkSendStr = BulkSendStr + BitConverter.ToInt32(ReplyArr, NextPacketGap + 33 + 232 + j).ToString + "|" 'price
            BulkSendStr = BulkSendStr + Utility.GetNumber(ReplyArr, NextPacketGap + 37 + 232 + j, 4).ToString + "|"
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 41 + 232 + j, 25).ToString + "|"
            ' The 8-byte time field is expanded by GetTimeStr, and characters 12 to 19 of the
            ' result are kept as the time of day.
            BulkSendStr = BulkSendStr + Mid(Utility.GetTimeStr(Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 66 + 232 + j, 8), False), 12, 8) + "|" 'tradetime
            BulkSendStr = BulkSendStr + Mid(Utility.GetTimeStr(Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 74 + 232 + j, 8), False), 12, 8) + "|" 'order sys time
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 82 + 232 + j, 25).ToString + "|"
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 107 + 232 + j, 1).ToString + "|"
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 108 + 232 + j, 1).ToString + "|"
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 109 + 232 + j, 1).ToString + "|"
            BulkSendStr = BulkSendStr + Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 110 + 232 + j, 1).ToString + "|"
            ' The same order-time field as field 7, but keeping characters 1 to 10 of the
            ' formatted result, which nFillGridData shows as the order date.
            BulkSendStr = BulkSendStr + Mid(Utility.GetTimeStr(Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 74 + 232 + j, 8), False), 1, 10) + "|"
            BulkSendStr = BulkSendStr + Utility.GetNumber(ReplyArr, NextPacketGap + 115 + 232 + j, 4).ToString
            BulkSendStr = BulkSendStr + ControlChars.CrLf

            ' The DC series id is read again for the totals; records whose id FindSeriesDCId
            ' cannot resolve (a negative result) are written to the file but not counted.
            SeriesId = Utility.GetNumber(ReplyArr, NextPacketGap + 0 + 232 + j, 4)
            SeriesDCId = FindSeriesDCId(SeriesId)

            If SeriesDCId >= 0 Then
                ' A "B" in the buy/sell byte adds to the buy totals; any other value, including a
                ' blank, counts as a sell.
                If Encoding.UTF8.GetString(ReplyArr, NextPacketGap + 108 + 232 + j, 1) = "B" Then
                    MWDCArr(SeriesDCId).TotBuyQty = MWDCArr(SeriesDCId).TotBuyQty + Utility.GetNumber(ReplyArr, NextPacketGap + 29 + 232 + j, 4)
                    ' Value is quantity x price x the series Multiplier, each converted to Long
                    ' before multiplying, so the product is computed in 64 bits. For example, 10 x
                    ' 152550 x 1 adds 1525500 to TotBuyVal.
                    MWDCArr(SeriesDCId).TotBuyVal = MWDCArr(SeriesDCId).TotBuyVal + (CLng(Utility.GetNumber(ReplyArr, NextPacketGap + 29 + 232 + j, 4)) * CLng(Utility.GetNumberBoth(ReplyArr, NextPacketGap + 33 + 232 + j, 4)) * CLng(MWDCArr(SeriesDCId).Multiplier))
                Else
                    MWDCArr(SeriesDCId).TotSellQty = MWDCArr(SeriesDCId).TotSellQty + Utility.GetNumber(ReplyArr, NextPacketGap + 29 + 232 + j, 4)
                    MWDCArr(SeriesDCId).TotSellVal = MWDCArr(SeriesDCId).TotSellVal + (CLng(Utility.GetNumber(ReplyArr, NextPacketGap + 29 + 232 + j, 4)) * CLng(Utility.GetNumberBoth(ReplyArr, NextPacketGap + 33 + 232 + j, 4)) * CLng(MWDCArr(SeriesDCId).Multiplier))
                End If
            End If

        Next

        ' WriteAllText with append False replaces the whole cache file; with no records the file
        ' is left empty.
        My.Computer.FileSystem.WriteAllText(PathStr + "\" + filename, BulkSendStr, False)
    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from DL_TRADES_DC.dat and then colours every sheet row. With no file, the
    ''' table is left unchanged and only the colouring runs.
    ''' </summary>
    Function nFillGridData()
        Dim dr As DataRow

        Dim tmpDTTable As String
        Dim line As String
        Dim fields() As String
        Dim exists As Integer
        Dim idx As Integer
        Dim filename As String = "DL_TRADES_DC.dat"
        Dim path As String = PathStr & "\" + filename
        Dim listOfLines As New ArrayList()
        Dim sr As StreamReader
        Dim i, FileRows As Integer
        Dim orderid As String
        Dim orderlastmodified As String

        Dim SeriesDCId As Integer


        FileRows = 0
        ' All lines are read into memory and the reader is closed before the table is touched.
        If File.Exists(path) Then

            sr = New StreamReader(path)
            line = sr.ReadLine
            Do While (Not line Is Nothing)
                listOfLines.Add(line)
                line = sr.ReadLine
                FileRows += 1
            Loop
            sr.Close()
            ' Rows are cleared only after the file was read successfully, so a missing file keeps
            ' the current grid contents.
            tmpTable.Rows.Clear()

            For idx = 0 To listOfLines.Count - 1

                line = listOfLines.Item(idx).ToString()
                fields = line.Split("|")
                ' Field 0 holds the DC series id written by saveTrades; Val yields 0 for a blank
                ' or non-numeric line.
                SeriesDCId = Val(fields(0))
                IdxSeriesDCArr = FindSeriesDCArrIndex(SeriesDCId)
                ' Trades whose DC series is not found in SeriesDCArr are skipped silently and do
                ' not appear in the grid.
                If IdxSeriesDCArr < 0 Then Continue For
                ' The futures symbol and the price denominator come from the DC series'
                ' NearSeriesId entry in SeriesArr.
                IdxSeriesArr = FindSeriesArrIndex(SeriesDCArr(IdxSeriesDCArr).NearSeriesId)

                dr = tmpTable.NewRow
                ' Field 10 is the buy/sell byte; anything other than "B" is shown as "Sell",
                ' matching how saveTrades counts totals.
                dr("BuySell") = IIf(fields(10).ToString = "B", "Buy", "Sell")
                dr("DCSymbol") = SeriesDCArr(IdxSeriesDCArr).SeriesCode
                dr("FCSymbol") = SeriesArr(IdxSeriesArr).SeriesCode
                dr("Quantity") = Val(fields(2))
                ' The stored integer price is scaled by the near series' PriceDenom; for example,
                ' 152550 with a denominator of 100 gives 1525.5.
                dr("Price") = Val(fields(3)) / SeriesArr(IdxSeriesArr).PriceDenom
                tmpDTTable = fields(9).ToString
                If tmpDTTable = "N" Then
                    dr("ClientType") = "Normal"
                ElseIf tmpDTTable = "O" Then
                    dr("ClientType") = "OWN"
                ElseIf tmpDTTable = "I" Then
                    dr("ClientType") = "Institutional"
                End If
                dr("ClientCode") = fields(8).ToString
                dr("TradeId") = fields(1)
                dr("TradeTime") = fields(6).ToString
                dr("OrderId") = fields(5).ToString
                orderlastmodified = fields(11).ToString
                dr("OrderTime") = fields(7).ToString
                ' Field 13 is cut to its first 10 characters for the date column.
                dr("OrderDate") = Strings.Left(fields(13).ToString, 10)
                ' Status is looked up only for Institutional trades, using field 12; all other
                ' rows get an empty status.
                If tmpDTTable = "I" Then
                    orderid = fields(12).ToString
                    dr("Status") = GetStatus(orderid, True)
                Else
                    dr("Status") = ""
                End If
                tmpTable.Rows.Add(dr)
            Next
            ' Formatting is reapplied after the rows are reloaded.
            ConfMainGrid()
        End If

        ' Row i of the sheet is coloured from its own Buy/Sell cell: sells red, everything else blue.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            With MainGrid.Sheets(0).Rows(i)
                .ForeColor = IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySale).Text = "Sell", Color.Red, Color.Blue)
            End With
        Next


    End Function

    ''' <summary>
    ''' Duplicates the KeyDown Escape handling; whichever event reaches the form first closes it.
    ''' </summary>
    Private Sub frmTradeBook_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Toggles grouping on the grid through the shared helper, then reapplies ConfMainGrid so
    ''' headers, widths and cell types are set again afterwards.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Applies the newly chosen grouping policy to the grid through the shared helper.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the application colour scheme from clsCustColor to panels, labels, links, buttons
    ''' and the grid skin; it always returns True.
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

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function
End Class
