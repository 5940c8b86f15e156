''' <summary>
''' Shows option exercise records fetched through the message bridge in a spreadsheet grid, with
''' type-ahead search, filtering, grouping, printing and export. When the form is first shown,
''' btnRefresh_Click sends a request packet through MITAREN_MsgBridge and spins a DoEvents loop
''' until UMSRouteObj_UMSArrived sees a reply carrying PacketReplyId, or the user closes the form.
''' FillGridData then decodes the reply's 72-byte header and its 36-byte records, using the FldReply
''' and FldReplyDet offsets, into tmpTable. tmpTable is both the grid's data source and the table
''' handed to the export form. UMSRouteObj is registered with the bridge in Load and removed in
''' FormClosing, and ExitFlag is the state shared between that event handler and the waiting loop.
''' </summary>
Public Class frmOptionExercise
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rows decoded from the latest reply; bound to sheet 0 in Load, so its column order must match
    ''' cMainGrid and the header list built for export.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column index the type-ahead search last ran in; MainGrid_LeaveCell compares against it to
    ''' reset lblSearch when the user moves to another column.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    ''' <summary>
    ''' Passed to the export form as the entry name and used in its status text.
    ''' </summary>
    Dim FormName As String = "Option Exercise"
    ''' <summary>
    ''' Index into SeriesArr for the record FillGridData is decoding; it is reassigned for every
    ''' record, so it only holds meaning inside that loop.
    ''' </summary>
    Dim IdxSeriesArr As Integer
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click. It is set by the reply event, by the Close button or when the form closes.
    ''' </summary>
    Dim ExitFlag As Boolean      '7jan08
    ''' <summary>
    ''' Request and reply packet ids given to DispatchMsg; PacketReplyId is also what
    ''' UMSRouteObj_UMSArrived matches and what RemoveMsgNode clears after the wait.
    ''' </summary>
    Dim PacketRequestId As Int32 = 1473
    Dim PacketReplyId As Int32 = 1573


    ''' <summary>
    ''' Byte offsets in the reply header. Records start at TotSize, so the first record is at byte
    ''' 72; TradeCount at 68 holds how many records follow. PacketRepCount shares offset 12 with
    ''' RepText.
    ''' </summary>
    Public Enum FldReply As Int32
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        PacketRepCount = 12
    End Enum

    ''' <summary>
    ''' Byte offsets inside one reply record, relative to its start. TotSize is the record stride:
    ''' record n (counting from 1) begins at 72 + (n - 1) * 36, so the third record starts at 144
    ''' and its settlement price is read at 160. ClientCode spans the 12 bytes from 20 to 31.
    ''' </summary>
    Public Enum FldReplyDet As Int32
        GroupId = 0
        SeriresId = 4
        OpenPos = 8
        ExeQty = 12
        SettPrice = 16
        ClientCode = 20
        ClientType = 32
        TotSize = 36
    End Enum

    ''' <summary>
    ''' Grid column indexes, in the same order as the columns Load adds to tmpTable; TotCols
    ''' evaluates to 10, the column count.
    ''' </summary>
    Public Enum cMainGrid
        GroupId = 0
        Client = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        SettPrice = 7
        PosQty = 8
        ExeQty = 9
        TotCols
    End Enum

    ''' <summary>
    ''' Setting ExitFlag before Close lets a refresh that is still waiting leave its loop;
    ''' FormClosing sets it again, so closing by any route ends the wait.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The route object is unregistered here so the bridge stops raising UMSArrived on a form that
    ''' is going away.
    ''' </summary>
    Private Sub frmOptionExercise_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Registers the route for message type 1605 before any request can be sent, so the reply event
    ''' is already wired when Shown triggers the first refresh. The table schema is built before
    ''' binding: string columns carry a MaxLength, while SettPrice, PosQty and ExeQty are typed
    ''' Decimal and Int32 so that sorting and the grid's number cell types work on numbers, not
    ''' text.
    ''' </summary>
    Private Sub frmOptionExercise_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()
        Dim column As DataColumn = New DataColumn

        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        column = New DataColumn()
        column.ColumnName = "GroupId"
        column.DataType = System.Type.GetType("System.String")
        column.MaxLength = 10
        tmpTable.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "Client"
        column.DataType = System.Type.GetType("System.String")
        column.MaxLength = 25
        tmpTable.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "ProductCode"
        column.DataType = System.Type.GetType("System.String")
        column.MaxLength = 20
        tmpTable.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "AssetCode"
        column.DataType = System.Type.GetType("System.String")
        column.MaxLength = 20
        tmpTable.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "Maturity"
        column.DataType = System.Type.GetType("System.String")
        column.MaxLength = 20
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

        column = New DataColumn()
        column.ColumnName = "SettPrice"
        column.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(column)

        column = New DataColumn()
        column.ColumnName = "PosQty"
        column.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        column = New DataColumn
        column.ColumnName = "ExeQty"
        column.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(column)

        ' Binding creates the grid columns from tmpTable; auto-sort is enabled on every column
        ' (-1) and the grid starts sorted on GroupId.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ' ConfMainGrid needs the bound columns to exist, so it runs after the DataSource is set.
        ConfMainGrid()
        LastCol = 0

    End Sub

    ''' <summary>
    ''' Styles sheet 0 of MainGrid: header texts, widths, alignment and cell types per column. It is
    ''' re-run after grouping is toggled so that the headers and cell types are applied again.
    ''' Header texts here must stay in step with the names MnuMark_Click lists for export.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim CellTypeNumber1 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim CellTypeNumber2 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim CellTypeDateTime1 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim CellTypeDateTime2 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim CellTypeInteger As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim input As New FarPoint.Win.Spread.InputMap

        ' Tab and Escape are mapped to no action while focus is inside the grid, so neither key
        ' moves the cell or cancels anything there.
        input = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        input.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        input = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        input.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Maturity is displayed as day and short month, for example 07 Mar; the 4-decimal number
        ' type caps settlement price display at 9999999999.9999, and the integer type used for
        ' both quantity columns caps at 999999.
        CellTypeDateTime2.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        CellTypeDateTime2.UserDefinedFormat = "dd MMM"
        CellTypeDateTime1.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate

        CellTypeNumber1.DecimalPlaces = 4
        CellTypeNumber1.MaximumValue = 9999999999.9999
        CellTypeNumber2.DecimalPlaces = 4
        CellTypeNumber2.MaximumValue = 9999999999.9999
        CellTypeInteger.DecimalPlaces = 0
        CellTypeInteger.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, 0).Text = "Group ID"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 100
            .Columns(cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Client"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 200
            .Columns(cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 2).Text = "Product Code"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 3).Text = "Underlying Code"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 200
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 4).Text = "Maturity"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).CellType = CellTypeDateTime2

            .ColumnHeader.Cells(0, 5).Text = "Call/Put"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 6).Text = "Strike Price"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 7).Text = "Settlement Price"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SettPrice).Width = 110
            .Columns(cMainGrid.SettPrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SettPrice).CellType = CellTypeNumber2

            .ColumnHeader.Cells(0, 8).Text = "Position Quantity"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.PosQty).Width = 70
            .Columns(cMainGrid.PosQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.PosQty).CellType = CellTypeInteger

            .ColumnHeader.Cells(0, 9).Text = "Exercise Quantity"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ExeQty).Width = 70
            .Columns(cMainGrid.ExeQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ExeQty).CellType = CellTypeInteger

        End With

        SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet, separate from the type-ahead
    ''' search in MainGrid_KeyPress.
    ''' </summary>
    Private Sub MainGrid_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Escapes text for a DataTable.Select LIKE pattern: the brackets and the two wildcard
    ''' characters are each wrapped in brackets so they match literally, and a single quote is
    ''' doubled so it cannot end the quoted literal. For example O'K* becomes O''K[*], and A[1]
    ''' becomes A[[]1[]].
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
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Type-ahead search in the active column, with lblSearch holding the typed prefix. For string
    ''' columns it finds the alphabetically first row whose value starts with the prefix, then asks
    ''' the grid to locate that exact value in the active column and makes it the active row. Other
    ''' column types search the grid directly with the typed text. A keystroke that finds nothing is
    ''' taken off lblSearch again, so the label only ever shows a prefix that matched.
    ''' </summary>
    Private Sub MainGrid_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim RowFound As Integer
        Dim ColFound As Integer
        Dim StrColName As String
        Dim tmpRow() As DataRow

        StrColName = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Select Case e.KeyChar
            ' Backspace shortens the prefix and searches again; when the label becomes empty the
            ' pattern is just *, which matches every row, so the first value in sort order is
            ' selected. Nothing happens if the label is already empty.
            Case Chr(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(StrColName).DataType.Name = "String" Then
                        ' The Select runs on tmpTable, not on the grid, so the match is chosen
                        ' from all rows in ascending order regardless of how the grid is currently
                        ' sorted or filtered; the grid search then maps that value back to a grid
                        ' row.
                        tmpRow = tmpTable.Select(StrColName + " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", StrColName + " Asc")
                        If tmpRow.Length > 0 Then
                            MainGrid.Search(0, tmpRow(0).Item(StrColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowFound, ColFound)
                            MainGrid.Sheets(0).ActiveRowIndex = RowFound
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowFound, ColFound)
                        If RowFound <> -1 Then MainGrid.Sheets(0).ActiveRowIndex = RowFound
                    End If
                End If
            Case Else
                lblSearch.Text = lblSearch.Text + e.KeyChar
                If tmpTable.Columns(StrColName).DataType.Name = "String" Then
                    tmpRow = tmpTable.Select(StrColName + " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", StrColName + " Asc")
                    If tmpRow.Length > 0 Then
                        MainGrid.Search(0, tmpRow(0).Item(StrColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowFound, ColFound)
                        MainGrid.Sheets(0).ActiveRowIndex = RowFound
                    Else
                        ' No row starts with the extended prefix, so the character just added is
                        ' removed again.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    ' The search covers only the active column, from row 0 to the last row; a
                    ' RowFound of -1 means no match.
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RowFound, ColFound)
                    If RowFound <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = RowFound
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Clears the search prefix whenever the active column changes, so a prefix typed in one column
    ''' is never applied to another.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link text doubles as the toggle state: Apply Filter turns auto-filter on for every
    ''' column, and Remove Filter turns it off again.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Handles all six export menu items. It builds a two-column table listing the ten grid headers
    ''' in grid order, with an unnamed first column, and passes it along with the clicked item, the
    ''' form name and tmpTable to SetExportFlagTrue before showing the export dialog modally. The
    ''' header list must change whenever a grid column is added, removed or reordered.
    ''' </summary>
    Private Sub MnuMark_Click(sender As Object, e As EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim tmpCnt As Integer
        Dim frmExp As New frmExport
        Dim col As DataColumn = New DataColumn

        Dim tmprow As DataRow
        Dim colTable As New DataTable

        col = New DataColumn()
        col.ColumnName = " "
        colTable.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        colTable.Columns.Add(col)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Group ID"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Client"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Product Code"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Underlying Code"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Maturity"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Call/Put"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Strike Price"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Settlement Price"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Position Quantity"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Exercise Quantity"
        colTable.Rows.Add(tmprow)

        SetExportFlagTrue(sender, Me.FormName, colTable, tmpTable)
        frmExport.ShowDialog()
    End Sub

    Private Sub ExportToXmlToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim tmpCnt As Integer
        Dim frmExp As New frmExport
        Dim col As DataColumn = New DataColumn

        Dim tmprow As DataRow
        Dim colTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + Me.FormName + " in XML Format......."

        col = New DataColumn()
        col.ColumnName = " "
        colTable.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        colTable.Columns.Add(col)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Group ID"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Client"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Product Code"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Underlying Code"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Maturity"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Call/Put"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Strike Price"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Settlement Price"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Position Quantity"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Exercise Quantity"
        colTable.Rows.Add(tmprow)


        With frmExport
            .ExpGrid.Sheets(0).DataSource = colTable
            For tmpCnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(tmpCnt, 0).Value = True
            Next

            .PassEntryName = Me.FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = Me.tmpTable


        End With
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Sends the option exercise query and waits for its reply on the UI thread. The table is
    ''' cleared and the button disabled first, so stale rows are not shown and a second request
    ''' cannot be started while one is pending. The request only counts as sent when DispatchMsg
    ''' reports the whole buffer; otherwise a transmission error is shown and nothing waits. The
    ''' button is re-enabled on each path that returns normally.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim Idxarrlen As Integer
        Dim GenBuffer() As Byte
        Dim sendbuf() As Byte
        Dim SendCnt As Int32
        Dim Buffer() As Byte
        Dim IsArrPresent As Boolean = False

        tmpTable.Clear() '6dec07
        btnRefresh.Enabled = False
        sendbuf = GetSendArr(PacketRequestId)   '6Jan08

        ' Tag is set to a non-array object so the loop can tell when something assigns a byte
        ' array to it; SocketRcvArr is emptied so the reply read after the loop cannot be left
        ' over from an earlier request.
        Tag = New Button
        ReDim SocketRcvArr(-1)

        SendCnt = MITAREN_MsgBridge.DispatchMsg(sendbuf, PacketRequestId, PacketReplyId, Me, False, True)
        If SendCnt = sendbuf.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Option Exercise Query Sent, Waiting for Reply !")
            ExitFlag = False  '6jan08

            ' Blocks in a DoEvents loop until ExitFlag is set, either by UMSRouteObj_UMSArrived
            ' seeing the reply packet id or by btnCancel_Click or FormClosing. There is no timeout, so a reply
            ' that never arrives keeps the loop running until Close is pressed.
            While Not ExitFlag  '6jan08
                ' Each byte array found in Tag is appended to Buffer and Tag is reset to a
                ' non-array object. For example, chunks of 100 and 40 bytes give a 140-byte Buffer
                ' with the second chunk copied from offset 100.
                If Tag.GetType.IsArray Then
                    GenBuffer = CType(Tag, Byte())
                    Tag = New Button
                    If Not IsArrPresent Then
                        ReDim Preserve Buffer(GenBuffer.GetLength(0) - 1)
                        Array.Copy(GenBuffer, 0, Buffer, 0, GenBuffer.GetLength(0))
                    Else
                        ReDim Preserve Buffer(Buffer.GetLength(0) + (GenBuffer.GetLength(0)) - 1)
                        Array.Copy(GenBuffer, 0, Buffer, ((Buffer.GetLength(0) - GenBuffer.GetLength(0))), GenBuffer.GetLength(0))
                    End If
                    IsArrPresent = True
                End If
                System.Windows.Forms.Application.DoEvents()

            End While '6jan08

            ' The data decoded after the wait is taken from SocketRcvArr, and IsArrPresent is
            ' recomputed from its length. An empty reply is reported as processed with the grid
            ' left empty; a non-empty one fills the grid only when UpdateFBStatus reads a success
            ' status from it.
            Buffer = SocketRcvArr
            IsArrPresent = IIf(Buffer.Length = 0, False, True)
            ' Removes the bridge's pending entry for this reply id once the wait has ended,
            ' whether it ended by a reply or by the user closing the form.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If IsArrPresent Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, Buffer) = eFBStatus.eFBStatus_Success Then
                    FillGridData(Buffer)
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Option Exercise Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from the reply: the record count comes from the header field at
    ''' TradeCount, and packetLoc starts at the header size and advances one record stride per row.
    ''' Every field is read at packetLoc plus its FldReplyDet offset, and the series id at offset 4
    ''' drives the product, asset, maturity and price lookups.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim cnt, i, RecCnt, IdxArrLen As Integer
        Dim column As DataColumn = New DataColumn
        Dim tmpRow As DataRow
        Dim IdxSeriesArray As Integer
        Dim packetLoc As Integer
        tmpTable.Rows.Clear()

        RecCnt = GetDLRows(ReplyArr, FldReply.TradeCount)
        packetLoc = FldReply.TotSize

        For cnt = 1 To RecCnt
            IdxSeriesArray = GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4)
            ' PriceDenom from this SeriesArr entry scales both prices: a raw settlement price of
            ' 125000 with a denominator of 10000 stores 12.5.
            IdxSeriesArr = FindSeriesArrIndex(IdxSeriesArray)

            tmpRow = tmpTable.NewRow()
            ' The group id is shown as Group0 followed by the number, so 7 becomes Group07 and 12
            ' becomes Group012.
            tmpRow("GroupId") = "Group0" & GetNumber(ReplyArr, packetLoc + FldReplyDet.GroupId, 4)
            ' The client code is the 12 UTF-8 bytes at offset 20, trimmed.
            tmpRow("Client") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, packetLoc + FldReplyDet.ClientCode, 12))
            tmpRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4)))
            tmpRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4)))
            tmpRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4))
            ' Only series whose product type is CO get CallPut and StrikePrice; for any other type
            ' those two cells stay empty. The strike is scaled like the settlement price and
            ' formatted to four places, so 125000 over 10000 becomes 12.5000.
            If GetProductType(GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4)) = "CO" Then
                tmpRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4)) = "C", "Call", "Put")
                tmpRow("StrikePrice") = Format((GetSeriesStrikePrice(GetNumber(ReplyArr, packetLoc + FldReplyDet.SeriresId, 4)) / SeriesArr(IdxSeriesArr).PriceDenom), "#0.0000")
            End If
            tmpRow("SettPrice") = (GetNumber(ReplyArr, packetLoc + FldReplyDet.SettPrice, 4) / SeriesArr(IdxSeriesArr).PriceDenom)
            tmpRow("PosQty") = GetNumber(ReplyArr, packetLoc + FldReplyDet.OpenPos, 4)
            tmpRow("ExeQty") = GetNumber(ReplyArr, packetLoc + FldReplyDet.ExeQty, 4)

            tmpTable.Rows.Add(tmpRow)
            packetLoc = packetLoc + FldReplyDet.TotSize
        Next cnt
    End Sub

    ''' <summary>
    ''' Raised by the bridge for each message of a registered type. The wait loop is released only
    ''' when the type is 1605 and the four bytes at offset 24 of the fetched buffer equal
    ''' PacketReplyId, so other messages of that type leave the refresh waiting.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As System.Int32) Handles UMSRouteObj.UMSArrived
        Dim StatusString As String = ""
        Dim FetchBuf() As Byte = UMSRouteObj.Fetch

        If UMSType = 1605 And GetNumber(FetchBuf, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    Private Sub EMnuExpToxlswithHD_Click(sender As Object, e As EventArgs)
        Dim tmpCnt As Integer
        Dim frmExp As New frmExport
        Dim col As DataColumn = New DataColumn

        Dim tmprow As DataRow
        Dim colTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + Me.FormName + " in MS Excel with Header Format......."

        col = New DataColumn()
        col.ColumnName = " "
        colTable.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        colTable.Columns.Add(col)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Group ID"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Client"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Product Code"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Underlying Code"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Maturity"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Call/Put"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Strike Price"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Settlement Price"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Position Quantity"
        colTable.Rows.Add(tmprow)

        tmprow = colTable.NewRow()
        tmprow.Item("ColName") = "Exercise Quantity"
        colTable.Rows.Add(tmprow)


        With frmExport
            .ExpGrid.Sheets(0).DataSource = colTable
            For tmpCnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(tmpCnt, 0).Value = True
            Next

            .PassEntryName = Me.FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = Me.tmpTable


        End With
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Runs the first query automatically once the form is visible; the wait loop therefore runs
    ''' inside the Shown event.
    ''' </summary>
    Private Sub frmOptionExercise_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Prints the current grid selection: the print range runs from the selection's anchor to its
    ''' lead cell, and the header carries the member and trader codes with the current date and
    ''' time. A disposed printopts form is recreated before use.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lGroup Trades Report For ( " _
                + MemberCd + " - " + TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + CStr(TimeOfDay) + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        If printopts.IsDisposed Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Toggles grouping through the shared helper, then reapplies the grid layout with
    ''' ConfMainGrid.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Applies the grouping policy chosen in the combo box to the grid.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid. It always returns True.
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
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
    ''' <summary>
    ''' Created with the form, so the Handles clause on UMSRouteObj_UMSArrived is bound from the
    ''' start; it is registered with the bridge in Load and removed in FormClosing.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute()

End Class
