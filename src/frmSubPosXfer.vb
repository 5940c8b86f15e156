' Queries submitted position transfers and shows them in a Spread grid with type-ahead search,
' filtering, grouping, printing and export. btnRefresh_Click sends a 12-byte request with id 1416
' through MITAREN_MsgBridge. It then pumps the message loop until ExitFlag is set, either by the
' loop itself, by UMSRouteObj_UMSArrived or by the FormClosing handler. The reply bytes left in
' SocketRcvArr are decoded by FillGridData into tmpTable, which is bound to the grid. That table's
' column order must match cMainGrid, because ConfMainGrid, the key-press search and the export
' header lists all address columns by that position.
Imports System.Text
Imports FarPoint.Win.Spread
Public Class frmSubPosXfer

    'PACKET INFO
    'Request #1416
    ' Reply #1516
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Data source bound to sheet 0 of MainGrid. Its columns are added in Load in cMainGrid order.
    ''' FillGridData clears and refills it, and the export menus hand it to frmExport.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column index of the cell last entered. When a cell move lands in a different column,
    ''' MainGrid_LeaveCell clears the type-ahead buffer held in lblSearch.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String

    ''' <summary>
    ''' Clientwise and Serieswise are set from outside this class and only choose the report title
    ''' in BtnPrint_Click. If both are True, the series-wise title is used because it is tested
    ''' first.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    Dim tmpChange As Boolean

    ''' <summary>
    ''' Shown in the export dialog text and passed to frmExport as the entry name and to
    ''' SetExportFlagTrue.
    ''' </summary>
    Dim FormName As String = "Submitted Position Transfer"
    ''' <summary>
    ''' Stop flag for the wait loop in btnRefresh_Click, shared with UMSRouteObj_UMSArrived and the
    ''' FormClosing handler. The loop clears it just before it starts waiting.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Set only when the form is closing. btnRefresh_Click uses it to tell a close apart from a
    ''' normal end of its wait loop, and then returns at once.
    ''' </summary>
    Dim FormClosingFlag As Boolean
    ''' <summary>
    ''' The request id is written into bytes 4 to 7 of the outgoing message and passed to
    ''' DispatchMsg. The reply id is passed alongside it and later used to remove the message node.
    ''' </summary>
    Dim PacketRequestId As Int32 = 1416
    Dim PacketReplyId As Int32 = 1516

    'Message Parameters
    Enum FldReply '(72)
        ''' <summary>
        ''' Byte offsets inside the 72-byte header that starts each reply packet; each trailing
        ''' comment gives the byte range covered. FillGridData skips TotSize bytes before the first
        ''' detail record and again after every ninth record.
        ''' </summary>
        MsgType = 4 ' 4,...,7
        MsgTag = 8 ' 8,...,11
        RepCode = 12 ' 12,...,15
        RepText = 16 ' 16,...,47
        MemberCode = 56 ' 56,...,62
        TraderCode = 63 ' 63,...,69
        Count = 70 ' 70,...,71
        TotSize = 72
        ''' <summary>
        ''' Not an offset but a count: the number of 32-byte detail records in a full reply packet.
        ''' It matches the 9 and the 360 (72 + 9 × 32) used in FillGridData.
        ''' </summary>
        PacketRepCount = 9
    End Enum

    ''' <summary>
    ''' Byte offsets inside each 32-byte detail record, counted from the record start. A field's
    ''' width is the gap to the next offset, so ClientCode is ConfirmFlag − ClientCode = 2 bytes and
    ''' RequestId is 16 bytes.
    ''' </summary>
    Enum FldReplyDet
        SeriesId = 0 ' 0,...,3
        Quantity = 4 ' 4,...,7
        Price = 8 ' 8,...,11
        RequestId = 12 ' 12,...,27
        ClientCode = 28 ' 28,...,29
        ConfirmFlag = 30 ' 30,...,30
        BuySell = 31 ' 31,...,31
        TotSize = 32
    End Enum

    ''' <summary>
    ''' Grid column indexes. They must follow the order in which Load adds columns to tmpTable,
    ''' since the grid is bound to that table. MainGrid_KeyPress also maps the active grid column to
    ''' a table column by index, and the export header lists repeat the same order.
    ''' </summary>
    Enum cMainGrid
        BuySale = 0
        ProductCode = 1
        AssetCode = 2
        Maturity = 3
        CallPut = 4
        StrikePrice = 5
        Quantity = 6
        Price = 7
        ClientCode = 8
        RequestId = 9
        ConfirmFlag = 10    'confirm flag added in the Pos Xfer Grid
        TotCols = 11    ' total columns
    End Enum

    ''' <summary>
    ''' Setting both flags makes a running wait loop in btnRefresh_Click stop and then return early.
    ''' The route object added in Load is taken out of the register again.
    ''' </summary>
    Private Sub frmSubPosXfer_FormClosing(ByVal sender As System.Object, _
                                          ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                          Handles Me.FormClosing
        Call getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmSubPosXfer_KeyDown(ByVal sender As System.Object, _
                                      ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. The route object is registered for message type 1605 before any query
    ''' can be sent. tmpTable gets all eleven columns before it is bound, so ConfMainGrid styles
    ''' columns that already exist.
    ''' </summary>
    Private Sub frmSubPosXfer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        Call SetColor()

        Dim tmpCol As New DataColumn

        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj) ' Attach One GGateway to Listen

        ' Columns are added in cMainGrid order. Index i of the grid and index i of the table name
        ' the same field.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "BuySell"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 3
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ProductCode"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "AssetCode"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Maturity"
        ' Maturity is held as a DateTime, so the dd MMM cell type set in ConfMainGrid can format
        ' it and sorting orders it by date, not by text.
        tmpCol.DataType = Type.GetType("System.DateTime")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "CallPut"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 3
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "StrikePrice"
        tmpCol.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Quantity"
        tmpCol.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Price"
        tmpCol.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientCode"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 13
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "RequestId"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 12
        tmpTable.Columns.Add(tmpCol)

        'confirm flag col
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ConfirmFlag"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 3
        tmpTable.Columns.Add(tmpCol)

        ' Binding makes the grid rows follow tmpTable. Auto sort is then enabled on all columns
        ' (index −1), and the sheet is sorted once by the Buy/Sell column.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        Call ConfMainGrid()

        ' Starts at column 0, the initial active column, so moving between cells of the first
        ' column keeps the search buffer.
        LastCol = 0

    End Sub



    ''' <summary>
    ''' Applies headers, widths, alignment and cell types by cMainGrid index. It runs after Load,
    ''' after each successful refresh and after grouping is toggled, so these settings are reapplied
    ''' whenever the grid content or layout is rebuilt.
    ''' </summary>
    Function ConfMainGrid()
        Dim dtType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim ctPrice As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ctQuantity As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ctTotalPL As New FarPoint.Win.Spread.CellType.NumberCellType

        Dim InputMap As New FarPoint.Win.Spread.InputMap
        ' Tab is mapped to no Spread action while focus is inside the grid, for example in a cell
        ' editor, so the grid does not act on Tab.
        InputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        InputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        ' Maturity cells show the day and the short month name, e.g. 05 Mar; the year is not
        ' shown.
        dtType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        dtType.UserDefinedFormat = "dd MMM"

        ' Strike price and price show two decimals up to 999999999999.99. Quantity shows whole
        ' numbers up to 999999.
        ctPrice.DecimalPlaces = 2
        ctPrice.MaximumValue = 999999999999.99
        ctTotalPL.DecimalPlaces = 2
        ctTotalPL.MaximumValue = 999999999999.99
        ctQuantity.DecimalPlaces = 0
        ctQuantity.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).Width = 68
            .Columns(cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 100
            .Columns(cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Asset Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 90
            .Columns(cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).CellType = dtType

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 68
            .Columns(cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center
            ' Call/Put stays hidden in the grid, but it is still listed in the header tables built
            ' for export.
            .Columns(cMainGrid.CallPut).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).CellType = ctPrice
            .Columns(cMainGrid.CallPut).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 120
            .Columns(cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = ctQuantity

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center

            ' Price uses the same two-decimal format and limit as strike price, through a separate
            ' cell type object.
            .Columns(cMainGrid.Price).CellType = ctTotalPL

            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 100
            .Columns(cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.RequestId).Text = "Request ID"
            .ColumnHeader.Cells(0, cMainGrid.RequestId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.RequestId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RequestId).Width = 100
            .Columns(cMainGrid.RequestId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ConfirmFlag).Text = "Confirm Flag"
            .ColumnHeader.Cells(0, cMainGrid.ConfirmFlag).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ConfirmFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ConfirmFlag).Width = 100
            .Columns(cMainGrid.ConfirmFlag).VerticalAlignment = CellVerticalAlignment.Center


        End With
        Call SetGridRow(MainGrid, 0)
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) _
                        Handles MainGrid.KeyDown
        ' Ctrl+F opens the Spread search dialog on the active sheet. In VB, = binds tighter than
        ' And, so this tests Control And (KeyCode = F).
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Escapes text for a DataTable.Select LIKE pattern. *, %, [ and ] are wrapped in brackets so
    ''' they match literally, and a single quote is doubled so it cannot end the quoted literal. For
    ''' example, A*B becomes A[*]B and O'N becomes O''N. The caller adds its own trailing * wildcard
    ''' after escaping.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In value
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

    ''' <summary>
    ''' Type-ahead search in the active column. lblSearch holds the typed prefix; each key extends
    ''' or shortens it, and the grid jumps to a matching row. String columns are matched by prefix
    ''' through tmpTable.Select, while other columns are found by searching the grid for the typed
    ''' text.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, _
                     ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                     Handles MainGrid.KeyPress
        Dim lCol As Integer
        Dim lRow As Integer

        ' The table column is chosen by the grid's active column index, which relies on cMainGrid
        ' order matching tmpTable.
        Dim ColName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Dim DtRows As DataRow()
        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                '************** BACKSPACE BLOCK STARTS HERE ***************************
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then
                        ' Prefix match: buffer AB gives ColName LIKE 'AB*', sorted ascending, so
                        ' the first row holds the smallest matching value. That value is then
                        ' looked up in the grid to find its row, because grid order can differ
                        ' from table order after sorting.
                        DtRows = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")      'sort on searchcol 22 Nov 2011
                        If DtRows.Length > 0 Then
                            ' The search covers only the active column, from row 0 to the last
                            ' row, and returns the hit in lRow and lCol.
                            MainGrid.Search(0, DtRows(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)
                            MainGrid.Sheets(0).ActiveRowIndex = lRow
                        End If
                    Else
                        ' Non-string columns such as Quantity or Maturity are searched in the grid
                        ' with the raw buffer text. lRow is −1 when nothing matches, and the
                        ' active row then stays where it was.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)
                        If lRow <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = lRow
                        End If
                    End If
                End If
                '************** BACKSPACE BLOCK ENDS HERE ***************************
            Case Else
                '************** OTHER ALPHANUMERIC KEYS BLOCK STARTS HERE ***************************
                lblSearch.Text = lblSearch.Text & e.KeyChar
                ' At this point the new character is already in the buffer. This covers every key
                ' character other than Backspace, including spaces and punctuation.
                If tmpTable.Columns(ColName).DataType.Name = "String" Then
                    DtRows = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc") 'sort on searchcol 22 Nov 2011
                    If DtRows.Length > 0 Then
                        MainGrid.Search(0, DtRows(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)
                        MainGrid.Sheets(0).ActiveRowIndex = lRow
                    Else    '22 Nov 2011 for preventing to enter buffer if no hit
                        ' No row starts with the extended prefix, so the character just added is
                        ' removed again. The buffer therefore only ever holds a prefix that
                        ' matched: with values ABC and ABD, typing A, B, X leaves AB.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol) '22 Nov 2011 add sortcol
                    If lRow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = lRow
                    Else    '22 Nov 2011 for preventing to enter buffer in nohit
                        ' Same rule for non-string columns: a key that finds no row is dropped
                        ' from the buffer, and the active row does not move.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
                '************** OTHER ALPHANUMERIC KEYS BLOCK ENDS HERE ***************************
        End Select

    End Sub

    ''' <summary>
    ''' Clears the buffer when a cell move changes column, so a prefix typed in one column is never
    ''' searched in another. Moves within the same column keep it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text doubles as the filter state. Apply Filter turns auto filter on for every
        ' column, and Remove Filter turns it off again.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the list of exportable column headers, one row per grid column in cMainGrid order,
    ''' with the names in ColName and a first column that has a blank name. It hands this list and
    ''' tmpTable to SetExportFlagTrue, then shows the default frmExport instance.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click
        Dim xls = New frmExport
        Dim tmpColHead As New DataColumn
        Dim tmpHeadRow As DataRow
        Dim TmpHead_datatable As New DataTable

        tmpColHead = New DataColumn
        tmpColHead.ColumnName = " "
        TmpHead_datatable.Columns.Add(tmpColHead)

        tmpColHead = New DataColumn
        tmpColHead.ColumnName = "ColName"
        tmpColHead.DataType = Type.GetType("System.String")
        tmpColHead.MaxLength = 50
        TmpHead_datatable.Columns.Add(tmpColHead)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Buy/Sell"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Product Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Asset Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Maturity"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Call/Put"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Strike Price"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Quantity"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Price"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Client Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Request ID"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        ' confirm flag export
        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Confirm Flag"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        ' The header rows list the columns in the same order as tmpTable, and both tables are
        ' passed together.
        SetExportFlagTrue(sender, FormName, TmpHead_datatable, tmpTable)

        ' ShowDialog is modal, so this handler returns only after the export dialog closes.
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds the same header list as MnuMark_Click but configures frmExport directly. The header
    ''' table drives ExpGrid, tmpTable drives NewExpGrid, and XMLFlag is the one format flag set to
    ''' True.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToXmlToolStripMenuItem.Click
        Dim xls = New frmExport
        Dim tmpColHead As New DataColumn
        Dim tmpHeadRow As DataRow
        Dim TmpHead_datatable As New DataTable

        Dim i As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        tmpColHead = New DataColumn
        tmpColHead.ColumnName = " "
        TmpHead_datatable.Columns.Add(tmpColHead)

        tmpColHead = New DataColumn
        tmpColHead.ColumnName = "ColName"
        tmpColHead.DataType = Type.GetType("System.String")
        tmpColHead.MaxLength = 50
        TmpHead_datatable.Columns.Add(tmpColHead)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Buy/Sell"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Product Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Asset Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Maturity"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Call/Put"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Strike Price"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Quantity"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Price"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Client Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Request ID"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        'confirm flag added for header export

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Confirm Flag"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = TmpHead_datatable
            ' Every header row gets True in its first, unnamed column, so all eleven columns start
            ' out marked for export.
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next

            .PassEntryName = FormName

            .NewExpGrid.Sheets(0).DataSource = tmpTable
            ' The other two format flags are cleared, because the default frmExport instance can
            ' keep values set by an earlier export.
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True

            ' tmpPassTbl refers to the same DataTable the grid shows, so later changes to tmpTable
            ' are visible through it.
            .tmpPassTbl = tmpTable
        End With


        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same steps as the XML export, except for the message text and ExcelWithHDFlag being the one
    ''' format flag set to True.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuExpToxlswithHD.Click

        Dim xls = New frmExport
        Dim tmpColHead As New DataColumn
        Dim tmpHeadRow As DataRow
        Dim TmpHead_datatable As New DataTable
        Dim i As Integer


        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        tmpColHead = New DataColumn
        tmpColHead.ColumnName = " "
        TmpHead_datatable.Columns.Add(tmpColHead)

        tmpColHead = New DataColumn
        tmpColHead.ColumnName = "ColName"
        tmpColHead.DataType = Type.GetType("System.String")
        tmpColHead.MaxLength = 50
        TmpHead_datatable.Columns.Add(tmpColHead)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Buy/Sell"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Product Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Asset Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Maturity"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Call/Put"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Strike Price"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Quantity"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Price"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Client Code"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Request ID"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        'confirm flag added for header export

        tmpHeadRow = TmpHead_datatable.NewRow()
        tmpHeadRow.Item("ColName") = "Confirm Flag"
        TmpHead_datatable.Rows.Add(tmpHeadRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = TmpHead_datatable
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
    ''' Decodes a reply buffer into rows of tmpTable, replacing any earlier rows. The buffer is one
    ''' or more packets, each a 72-byte header followed by up to nine 32-byte detail records. The
    ''' row count formula assumes that every packet except the last is full.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)  'Change from RepArr
        Dim comcntr As Integer
        Dim MainCnt As Integer
        Dim Rowcount As Integer
        Dim temp As Integer
        Dim ReadStr As String

        Dim tmpCol As New DataColumn


        tmpTable.Rows.Clear()
        Dim tmpRow As DataRow

        ' Ceiling(length / 360) counts packets, since a full packet is 72 + 9 × 32 = 360 bytes.
        ' The headers are then subtracted and the rest divided by 32. For 528 bytes: Ceiling(1.47)
        ' = 2 packets, and (528 − 144) / 32 = 12 records. A lone 72-byte header gives 1 packet and
        ' 0 rows.
        Rowcount = Math.Ceiling(ReplyArr.GetLength(0) / 360)
        Rowcount = CInt(((ReplyArr.GetLength(0) - (Rowcount * 72))) / 32)

        ' temp is the byte offset of the current detail record; the first record follows the first
        ' header at byte 72.
        temp = FldReply.TotSize

        For MainCnt = 1 To Rowcount

            tmpRow = tmpTable.NewRow()

            ' Byte 31 of the record: B gives Buy, and any other value gives Sell.
            tmpRow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, temp + FldReplyDet.BuySell, 1)) = "B", "Buy", "Sell")
            ' The 4-byte series id gives the product name and asset code, both through the product
            ' id, and the maturity.
            tmpRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, (temp + FldReplyDet.SeriesId), 4)))
            tmpRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, (temp + FldReplyDet.SeriesId), 4)))
            tmpRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, (temp + FldReplyDet.SeriesId), 4))
            tmpRow("Quantity") = GetNumber(ReplyArr, temp + FldReplyDet.Quantity, 4)
            ' Price arrives as an integer in hundredths, so 12345 becomes 123.45.
            tmpRow("Price") = GetNumber(ReplyArr, temp + FldReplyDet.Price, 4) / 100
            ' Client code is ConfirmFlag − ClientCode = 2 bytes wide. Each text field is decoded
            ' as UTF-8 and then trimmed.
            tmpRow("ClientCode") = GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, temp + FldReplyDet.ClientCode, FldReplyDet.ConfirmFlag - FldReplyDet.ClientCode))   ' added client , code and reauest id
            tmpRow("RequestId") = GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, temp + FldReplyDet.RequestId, 16))
            tmpRow("ConfirmFlag") = GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, temp + FldReplyDet.ConfirmFlag, 1))

            tmpTable.Rows.Add(tmpRow)

            temp = temp + 32
            ' After every ninth record, the next packet's 72-byte header is skipped. Record 10
            ' therefore starts at 72 + 9 × 32 + 72 = 432.
            If MainCnt Mod 9 = 0 Then temp = temp + FldReply.TotSize

        Next MainCnt

    End Sub

    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim strText As String = ""
        Dim ReplyArr As Byte()

        ' Fetch runs before the type check, so it is called on every arrival, whatever the type.
        ReplyArr = UMSRouteObj.Fetch()
        ' Type 1605 is the type registered in Load. Bytes 24 to 27 must match PacketReplyId before
        ' the wait loop in btnRefresh_Click is released.
        If UMSType = 1605 And GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Sends the query, waits in a message-pumping loop, then shows the result. The button stays
    ''' disabled during the wait so a second query cannot start while one is pending. It is
    ''' re-enabled on every path except a close during the wait.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Twelve-byte request built with GetInt2ByteArr: bytes 0–3 hold 8, bytes 4–7 hold request
        ' id 1416, and bytes 8–11 hold 5000.
        Dim WriteArr(11) As Byte
        Dim TempArr() As Byte
        Dim RetVal As Integer
        btnRefresh.Enabled = False

        '--- Set Up Message Header
        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, WriteArr, 0, 4)

        TempArr = GetInt2ByteArr(PacketRequestId)
        Array.Copy(TempArr, 0, WriteArr, 4, 4)

        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, WriteArr, 8, 4)

        ' Tag starts as a non-array placeholder. The wait loop treats a byte array found in Tag as
        ' newly received data and puts a new placeholder back after taking it.
        Me.Tag = New Button
        ' Emptied so that no bytes from an earlier query remain when it is read after the wait.
        SocketRcvArr = New Byte() {}

        ' Success means the returned value equals the 12 bytes of WriteArr; any other value is
        ' reported as a transmission error.
        RetVal = MITAREN_MsgBridge.DispatchMsg(WriteArr, PacketRequestId, PacketReplyId, Me, False, True)

        Dim RcvArr() As Byte
        If RetVal = WriteArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Submitted Position Transfer Query Sent, Waiting for Reply !")

            ExitFlag = False
            Dim RcvArrFlg As Boolean = False
            ' The loop ends only when ExitFlag is set. That happens when exactly one 72-byte
            ' header has been gathered here, when UMSRouteObj_UMSArrived sees the reply id, or
            ' when the form closes.
            ' Application.DoEvents keeps the message pump running so that either can happen.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If RcvArrFlg = False Then
                        ' The first chunk sizes RcvArr to itself, and later chunks grow it and are
                        ' copied onto its end. Chunks of 72 and 32 bytes give 104 bytes.
                        ReDim Preserve RcvArr(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, RcvArr, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve RcvArr(RcvArr.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, RcvArr, RcvArr.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    RcvArrFlg = True
                    ' Only a total of exactly 72 bytes, one header, ends the wait here; a total of
                    ' 104 bytes would not.
                    If RcvArr.GetLength(0) = FldReply.TotSize Then
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            ' A close during the wait also sets ExitFlag. The message node is removed, and the
            ' method returns without touching the closing form's controls.
            If FormClosingFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If

            ' The bytes gathered in the loop only serve to end the wait. The data actually decoded
            ' is the buffer in SocketRcvArr.
            RcvArr = SocketRcvArr
            RcvArrFlg = IIf(RcvArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)            ' Remove Msg Entry from MsgQueue
            If RcvArrFlg Then
                ' The grid is refilled and restyled only when UpdateFBStatus rates the reply as
                ' success. Otherwise the previous rows stay.
                If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then
                    Call FillGridData(RcvArr)
                    Call ConfMainGrid()
                End If
            Else
                ' An empty buffer after the wait is reported as processed, and the grid is left as
                ' it was.
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Submitted Position Transfer Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        btnRefresh.Enabled = True
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        ' Prints the selected grid range under a title chosen by Serieswise or Clientwise. If
        ' neither is True, the shared RepHeaderStr keeps whatever value it last had. The header
        ' embeds slash codes for font, size and style, plus the member and trader codes and the
        ' current date and time.
        If Serieswise = True Then
            Init.RepHeaderStr = "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/lSubmitted Position Transfer Report(Serieswise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/r/p/n"

        ElseIf Clientwise = True Then
            Init.RepHeaderStr = "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/lSubmitted Position Transfer Report(Clientwise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/r/p/n"

        End If
        With pi
            ' The print range runs from the selection's anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With
        ' The print options form is created again if an earlier instance was disposed, for example
        ' by closing it.
        If printopts.IsDisposed Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub


    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Toggles grouping through SetGrouping, then reapplies the column settings, since
        ' ConfMainGrid sets headers and cell types by position.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        Call ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid, and always returns True. Load calls it before the grid is configured.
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

        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        btnRemove.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRemove.BackColor = clsCustColor.ActionButton_BackColor

        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        BtnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnClose.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Call clsCustColor.SetGridSkin(MainGrid)
        Return True

    End Function

End Class
