' Shows a grid of group trades fetched from a message bridge on demand, with incremental search,
' filtering, grouping, export and print. The Shown event triggers the first refresh. A refresh
' sends one query and then pumps the message loop until ExitFlag is set by the matching
' notification, by Cancel or by closing the form. FillGridData then decodes the fixed-layout
' binary reply into tmpTable, which the grid uses as its data source. The enum cMainGrid, the
' tmpTable column order and the export caption lists all share one column order and must change
' together.
Imports System.Text

Public Class frmQR_GroupTrades

    ''' <summary>
    ''' Receives routed messages through UMSArrived. Load registers it with the bridge and
    ''' FormClosing unregisters it, so a closed form gets no more notifications.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Holds all rows shown in MainGrid. The same instance is handed to the export form, so
    ''' whatever the grid currently holds is what gets exported.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Index of the grid column the search text in lblSearch belongs to. When the active column
    ''' changes, the typed search text is cleared.
    ''' </summary>
    Private LastCol As Integer
    ''' <summary>
    ''' Grid column indexes in display order. Load adds tmpTable columns in exactly this order, and
    ''' ConfMainGrid and the keyboard search index grid columns and tmpTable columns
    ''' interchangeably. TotCols equals the column count, 14.
    ''' </summary>
    Public Enum cMainGrid
        GroupId
        Client
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        Trader
        BuySell
        Quantity
        Price
        TradeId
        OrderId
        Time
        TotCols
    End Enum

    Private tmpMastCode As String
    Private FormName As String = "Group Trades"
    Private tmpChange As Boolean
    ''' <summary>
    ''' Stop signal for the wait loop in btnRefresh_Click. Cancel, FormClosing and a matching
    ''' UMSArrived set it to True, and only btnRefresh_Click sets it to False.
    ''' </summary>
    Private ExitFlag As Boolean

    ''' <summary>
    ''' ExitFlag is set before Close so that a refresh still waiting for its reply leaves its loop
    ''' instead of spinning on a closing form.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ends any pending refresh wait, detaches the message route and calls getFormPosition, the
    ''' counterpart of setFormPosition in Load.
    ''' </summary>
    Private Sub frmQR_GroupTrades_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Builds the table schema, binds it to the grid and registers for messages. Data is loaded
    ''' later by the Shown handler, so the table starts empty.
    ''' </summary>
    Private Sub frmQR_GroupTrades_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()
        Dim dc As New DataColumn

        ' Only messages of type 1605 are routed to this form. UMSArrived also checks for this
        ' value before ending the wait loop.
        Me.UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)         'Add this object to receive the msgs.

        ' Columns are added in cMainGrid order. Inserting or reordering one here without updating
        ' the enum and the export caption lists misaligns headers, cell types and search.
        dc = New DataColumn
        dc.ColumnName = "GroupId"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Client"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 13
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ProductCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "AssetCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Maturity"
        ' Typed as DateTime so the date cell type assigned in ConfMainGrid can format it and
        ' sorting is chronological.
        dc.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "CallPut"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "StrikePrice"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 12
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Trader"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "BuySell"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 5
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Quantity"
        ' Int32 and Decimal columns make the keyboard search take its non-string branch, searching
        ' the typed text directly instead of using a LIKE query.
        dc.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Price"
        dc.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "TradeId"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "OrderId"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 20
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Time"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 10
        tmpTable.Columns.Add(dc)

        ' The grid shows tmpTable directly, so clearing or adding rows in tmpTable is all a
        ' refresh needs to update the display.
        MainGrid.Sheets(0).DataSource = tmpTable
        ' Turns on header-click sorting with column index -1, then sorts by column 0 (Group ID)
        ' initially.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        ' Resets the search column to the first column, matching the initial sort column.
        LastCol = 0

    End Sub

    ''' <summary>
    ''' Applies captions, alignment, widths and cell types to every grid column, addressing each one
    ''' by its cMainGrid index. It is called on load and again after grouping is toggled, so it must
    ''' be safe to repeat. It returns no value.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim tmpPlainFloatCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpPlainDoubleCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpMatDateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpTimeCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpPlainIntegerCellType As New FarPoint.Win.Spread.CellType.NumberCellType

        Dim im As New FarPoint.Win.Spread.InputMap
        ' Binds Tab and Escape to no action while focus is inside the grid, so these keys do not
        ' move the cell cursor or cancel an edit there.
        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None) 'to disable TAB key
        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' This "dd MMM" date format is applied to the Maturity column, e.g. a maturity on the
        ' fifth of March shows as "05 Mar".
        tmpTimeCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        tmpTimeCellType.UserDefinedFormat = "dd MMM"

        ' This time-only format is applied to the Time column further down.
        tmpMatDateCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.TimeOnly

        tmpPlainFloatCellType.DecimalPlaces = 2
        tmpPlainFloatCellType.MaximumValue = 999999999999.99

        tmpPlainDoubleCellType.DecimalPlaces = 2
        tmpPlainDoubleCellType.MaximumValue = 999999999999.99

        ' Whole numbers up to 999999, used for Quantity. Price uses the two-decimal type with a
        ' maximum of 999999999999.99.
        tmpPlainIntegerCellType.DecimalPlaces = 0
        tmpPlainIntegerCellType.MaximumValue = 999999

        With Me.MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells.Get(0, cMainGrid.GroupId).Text = "Group ID"
            .ColumnHeader.Cells.Get(0, cMainGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells.Get(0, cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns.Get(cMainGrid.GroupId).Width = 100
            .Columns(cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 100
            .Columns(cMainGrid.Client).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 100
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Asset Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 100
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Maturity gets the "dd MMM" type, not the time-only one.
            .Columns(cMainGrid.Maturity).CellType = tmpTimeCellType

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Strike Price keeps the default cell type because FillGridData already stores it as
            ' preformatted text with two decimals.
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Trader).Text = "Trader"
            .ColumnHeader.Cells(0, cMainGrid.Trader).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Trader).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Trader).Width = 80
            .Columns(cMainGrid.Trader).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.BuySell).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySell).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySell).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySell).Width = 70
            .Columns(cMainGrid.BuySell).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 70
            .Columns(cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = tmpPlainIntegerCellType

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = tmpPlainDoubleCellType

            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "Trade ID"
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 100
            .Columns(cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 120
            .Columns(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Time).Text = "Time"
            .ColumnHeader.Cells(0, cMainGrid.Time).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Time).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Time).Width = 80
            .Columns(cMainGrid.Time).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Time).CellType = tmpMatDateCellType

        End With

        ' Called once after all columns are configured, with the grid and 0 as arguments.
        SetGridRow(Me.MainGrid, 0)
    End Function

    ''' <summary>
    ''' Ctrl+F opens the grid's built-in search dialog on the active sheet. The '=' comparison binds
    ''' before 'And', so this is Control combined with KeyCode equal to F.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search within the active column. Characters accumulate in lblSearch, and the
    ''' active row jumps to the first match. On failure the last character is dropped, so the label
    ''' always keeps the longest prefix that matched. Example: "AB" matches, typing "X" finds
    ''' nothing, and the label goes back to "AB".
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim tmpColName As String
        Dim longR, longC As Integer
        Dim rowfound() As DataRow

        'Performs incremental char search in sorted data.
        tmpColName = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        ' The active grid column index is used as the tmpTable column index, which holds only
        ' while both follow cMainGrid order.
        Select Case e.KeyChar
            ' Backspace shortens the search text by one character and searches again. With an
            ' empty label it does nothing.
            Case Chr(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                        ' For text columns, the first value in ascending order that starts with
                        ' the typed text is found in tmpTable. EscapeLikeValue keeps typed
                        ' wildcards and quotes literal.
                        rowfound = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")
                        If rowfound.Length > 0 Then
                            ' The value found in tmpTable is then located with an exact-match
                            ' search down the active column, and the grid jumps to that row.
                            MainGrid.Search(0, rowfound(0).Item(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, longR, longC)
                            MainGrid.Sheets(0).ActiveRowIndex = longR
                        End If
                    Else
                        ' Number and date columns are searched with the typed text itself. longR
                        ' comes back -1 when nothing is found, and the active row is then left
                        ' unchanged.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, longR, longC)
                        If longR <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = longR
                        End If
                    End If
                End If
            Case Else
                ' Appends the typed character first; the branches below remove it again if nothing
                ' matches.
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                    rowfound = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")
                    If rowfound.Length > 0 Then
                        MainGrid.Search(0, rowfound(0).Item(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, longR, longC)
                        MainGrid.Sheets(0).ActiveRowIndex = longR
                    Else
                        ' No row starts with the extended text, so the new character is removed
                        ' from the label.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, longR, longC)
                    If longR <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = longR
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes user text literal inside a DataTable.Select LIKE pattern. Example: a*b' becomes
    ''' a[*]b'' so that the '*' appended by the caller stays the only wildcard.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New StringBuilder
        For Each c As Char In value
            Select Case c
                ' Brackets and both wildcard characters are wrapped in brackets so that the
                ' expression parser reads them as plain characters.
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                ' A single quote is doubled because the pattern sits inside a quoted string
                ' literal in the filter expression.
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Moving to a different column clears the search text, because the typed prefix belongs only
    ''' to the column it was typed in.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link caption is the only record of the filter state, so the captions compared here must
    ''' match the ones assigned. Each click toggles auto-filter on all columns of the active sheet.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for all export menu items. It builds the list of column captions the user can
    ''' pick from and hands it, the clicked menu item and the live data table to SetExportFlagTrue
    ''' before showing the export dialog.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, _
                ExportToCSVToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, MnuMark.Click, MnuExpToxlswithHD.Click
        Dim i As Integer
        Dim tmpExpFrm As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim tbl As DataTable = New DataTable

        ' The first column has a blank name and no data. Elsewhere, export setup fills column 0
        ' with True to mark every caption as selected.
        dc = New DataColumn
        dc.ColumnName = " "
        tbl.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tbl.Columns.Add(dc)

        ' Captions are added in grid column order, one row per column, so that row n describes
        ' column n of tmpTable.
        dr = tbl.NewRow()
        dr("ColName") = "Group ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Client"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Product Code"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Asset Code"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Maturity"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Call/Put"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Strike Price"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Trader"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Buy/Sell"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Quantity"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Price"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Trade ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Order ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Time"
        tbl.Rows.Add(dr)


        'Calling the function below for setting the export form flag
        SetExportFlagTrue(sender, FormName, tbl, tmpTable)

        ' Shows the default frmExport instance, which is the one SetExportFlagTrue is given the
        ' data for.
        frmExport.ShowDialog()
    End Sub

    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim idx As Integer
        Dim tmpExpFrm As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim tbl As DataTable = New DataTable


        'Export export form text field
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen to export " & FormName & " in XML Format......."

        dc = New DataColumn
        dc.ColumnName = " "
        tbl.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tbl.Columns.Add(dc)

        dr = tbl.NewRow()
        dr("ColName") = "Group ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Client"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Product Code"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Asset Code"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Maturity"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Call/Put"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Strike Price"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Trader"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Buy/Sell"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Quantity"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Price"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Trade ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Order ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Time"
        tbl.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tbl    'Populate the left grid in the export format screen
            'By default all the rows in the left grid are checked
            For idx = 0 To (.ExpGrid.Sheets(0).Rows.Count - 1)
                .ExpGrid.Sheets(0).Cells(idx, 0).Value = True
            Next idx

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
    ''' Sends the group trades query and then blocks in a DoEvents loop until ExitFlag is set.
    ''' Afterwards it reports the outcome and fills the grid from the reply. Every path that returns
    ''' normally re-enables the button.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim ReplyArr() As Byte
        Dim SendArr() As Byte
        Dim Numread As Integer
        Dim isReply As Boolean

        ' Empties the grid before the query, so a failed or empty reply leaves no stale rows.
        tmpTable.Clear()
        ' Disabled while waiting, so the button cannot start a second query from inside the
        ' DoEvents loop.
        Me.btnRefresh.Enabled = False
        SendArr = Utility.GetSendArr(1469)

        ' A Button object is placed in Tag as an "empty" marker. The loop below treats Tag turning
        ' into a byte array as a newly arrived chunk and resets the marker after taking it.
        Me.Tag = New System.Windows.Forms.Button

        ' Starts from an empty buffer, so a reply of length zero after the wait means nothing was
        ' stored.
        Init.SocketRcvArr = New Byte() {}
        ' Sends message 1469, passing 1569 and this form to the bridge. The return value is the
        ' number of bytes sent.
        Numread = MITAREN_MsgBridge.DispatchMsg(SendArr, 1469, 1569, Me, False, True)

        ' Sending counts as successful only when every byte of SendArr was written.
        If Numread = SendArr.Length Then               'Message correctly sent.
            Call UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Group Trades Query Sent, Waiting for Reply !")

            ' The loop runs until UMSArrived, Cancel or closing the form sets ExitFlag. There is
            ' no timeout in this loop itself.
            ExitFlag = False
            Dim ReadAll As Boolean = False
            Do While ExitFlag = False
                ' Each byte array found in Tag is appended to ReplyArr, and Tag is reset so the
                ' same chunk is not appended twice.
                If Me.Tag.GetType().IsArray() Then
                    Dim tmpReply() As Byte
                    tmpReply = CType(Me.Tag, Byte())
                    Me.Tag = New System.Windows.Forms.Button
                    If Not (ReadAll) Then
                        ' First chunk: ReplyArr is sized to the chunk length and the chunk is
                        ' copied to offset 0.
                        ReDim Preserve ReplyArr(tmpReply.GetLength(0) - 1)
                        Array.Copy(tmpReply, 0, ReplyArr, 0, tmpReply.GetLength(0))
                    Else
                        ' Later chunks extend the array. Example: 100 bytes held plus a 50-byte
                        ' chunk gives length 150, with the chunk copied to offset 100.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpReply.GetLength(0) - 1)
                        Array.Copy(tmpReply, 0, ReplyArr, ReplyArr.GetLength(0) - tmpReply.GetLength(0), tmpReply.GetLength(0))
                    End If
                    ReadAll = True
                End If
                ' Keeps the form responsive and lets message handlers run. Without it, ExitFlag
                ' could never change and the loop would never end.
                Application.DoEvents()
            Loop
            ' The reply processed from here on is the content of Init.SocketRcvArr, and an empty
            ' array is read as "no reply".
            ReplyArr = Init.SocketRcvArr
            isReply = IIf(ReplyArr.Length = 0, False, True)

            ' Removes the bridge entry for 1569 once waiting is over, whichever way the loop
            ' ended.
            MITAREN_MsgBridge.RemoveMsgNode(1569)
            If (isReply) Then          'If no errors.
                ' UpdateFBStatus shows the status carried in the reply and returns it. Only a
                ' success status fills the grid.
                If (UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success) Then
                    FillGridData(ReplyArr)
                End If
            Else                        'Reply not found
                'Treat as Success Timed out wait for Query Response
                Call UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Group Trades Query Processed!")
            End If

        Else                        'Send message failed
            ' Reached when fewer bytes were sent than SendArr holds. No wait takes place.
            Call UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Re-enabled on every normal exit path.
        Me.btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Decodes RecNum fixed-layout records from the reply into tmpTable rows. Numbers are read with
    ''' Utility.GetNumber at fixed offsets, text fields as UTF-8 slices trimmed by GetTrimmedStr,
    ''' and product details are looked up from the series number.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim i As Integer, RecNum As Integer, RecIdx As Integer, ArrIdx As Integer
        Dim dc As New DataColumn

        ' Record count read with GetDLRows at offset 68. Zero leaves the table empty.
        RecNum = Utility.GetDLRows(ReplyArr, 68)
        tmpTable.Rows.Clear()

        ' Records are laid out in blocks of 512 bytes holding five records each, with consecutive
        ' records in a block starting 76 bytes apart.
        For i = 1 To RecNum
            ' Example for i = 7: RecIdx = Int(6 / 5) = 1, so ArrIdx = 1 * 512 + (7 - 5 - 1) * 76 =
            ' 588. For i = 1 to 5, RecIdx is 0 and ArrIdx is 0, 76, 152, 228, 304.
            RecIdx = Int((i - 1) / 5)                 'Integer value Index for getting y axis
            ArrIdx = RecIdx * 512 + (i - (RecIdx * 5) - 1) * 76        'Integer value Index for getting x axis
            Dim DR As DataRow = tmpTable.NewRow
            ' Builds the group label by prefixing the number with "Group0", e.g. 17 gives
            ' "Group017".
            DR("GroupId") = ("Group" & "0" & Utility.GetNumber(ReplyArr, ArrIdx + 72, 4))
            DR("Client") = Utility.GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, ArrIdx + 131, 12))

            ' The four-byte value at +76 is the series number. Product name, asset code, maturity
            ' and product type are all derived from it.
            DR("ProductCode") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, ArrIdx + 76, 4)))

            DR("AssetCode") = Utility.GetAssetCode(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, ArrIdx + 76, 4)))

            DR("Maturity") = Utility.GetSeriesMaturity(Utility.GetNumber(ReplyArr, ArrIdx + 76, 4))

            ' Only product type "CO" gets Call/Put and Strike Price. For other rows both cells
            ' stay empty.
            If Utility.GetProductType(Utility.GetNumber(ReplyArr, ArrIdx + 76, 4)) = "CO" Then
                DR("CallPut") = IIf(Utility.GetSeriesCallPut(Utility.GetNumber(ReplyArr, ArrIdx + 76, 4)) = "C", "Call", "Put")
                ' Strike is stored in hundredths: 12345 becomes "123.45". It is kept as text with
                ' two decimals.
                DR("StrikePrice") = Format(Utility.GetSeriesStrikePrice(Utility.GetNumber(ReplyArr, ArrIdx + 76, 4)) / 100, "#0.00")
            End If

            DR("Trader") = Utility.GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, ArrIdx + 108, 7))

            ' "B" maps to Buy, and any other byte, including blank, maps to Sell.
            DR("BuySell") = IIf(Utility.GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, ArrIdx + 143, 1)) = "B", "Buy", "Sell")

            DR("Quantity") = Utility.GetNumber(ReplyArr, ArrIdx + 84, 4)
            ' Price is also in hundredths: 9950 becomes 99.5 in the Decimal column.
            DR("Price") = Utility.GetNumber(ReplyArr, ArrIdx + 88, 4) / 100
            ' The numeric trade id is converted to text when stored, since the TradeId column is a
            ' string.
            DR("TradeId") = Utility.GetNumber(ReplyArr, ArrIdx + 80, 4)
            DR("OrderId") = Utility.GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, ArrIdx + 92, 16))

            ' Keeps the text from the twelfth character of GetTimeStr's result onward.
            DR("Time") = Mid(Utility.GetTimeStr(Encoding.UTF8.GetString(ReplyArr, ArrIdx + 115, 8), False), 12)

            tmpTable.Rows.Add(DR)

        Next
    End Sub

    ''' <summary>
    ''' Fetches the routed message. When it is type 1605 and the four-byte number at offset 24
    ''' equals 1569, the value passed to DispatchMsg, the refresh wait loop is released.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim UMSArr() As Byte
        Dim TokenStr As String = ""

        UMSArr = UMSRouteObj.Fetch()
        ' Both conditions must hold; other messages of this type leave the wait running.
        If (UMSType = 1605) And (GetNumber(UMSArr, 24, 4) = 1569) Then
            ExitFlag = True
        End If
    End Sub

    Private Sub EMnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i As Integer
        Dim tmpExpFrm As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim tbl As DataTable = New DataTable


        'Export export form text field
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Header Format......."


        dc = New DataColumn
        dc.ColumnName = " "
        tbl.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tbl.Columns.Add(dc)

        dr = tbl.NewRow()
        dr("ColName") = "Group ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Client"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Product Code"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Asset Code"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Maturity"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Call/Put"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Strike Price"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Trader"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Buy/Sell"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Quantity"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Price"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Trade ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Order ID"
        tbl.Rows.Add(dr)

        dr = tbl.NewRow()
        dr("ColName") = "Time"
        tbl.Rows.Add(dr)


        With frmExport
            .ExpGrid.Sheets(0).DataSource = tbl    'Populate the left grid in the export format screen
            'By default all the rows in the left grid are checked
            For i = 0 To (.ExpGrid.Sheets(0).Rows.Count - 1)
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next i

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
    ''' Runs a refresh as soon as the form is first displayed, so the grid is filled without a
    ''' click.
    ''' </summary>
    Private Sub frmQR_GroupTrades_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Call btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Prints the current selection: the anchor and lead of the selection set the row and column
    ''' range, and the header carries the member and trader codes with the current date and time.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The slash sequences are formatting directives passed through unchanged in the report
            ' header text.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/l" & "Group Trades Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr  'Put Text Aligned Left,Center & Right

        End With
        ' Reuses the print options window while it is still open and creates a new one only after
        ' it has been disposed, so only one instance exists.
        If printopts.IsDisposed Then    'Display it again only if it was closed. DO NOT OPEN MULTIPLE INSTANCES OF THE SAME WINDOW
            printopts = New printopts
        End If
        printopts.printingfrm = Me      'Pass the calling form to the print dialogue
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Toggles grouping through Utility, then re-runs ConfMainGrid so captions, widths and cell
    ''' types are applied to the grid again.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, Me.MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Re-applies the selected grouping policy to the grid whenever the selection changes.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared colour theme from clsCustColor to panels, labels, links, buttons and the
    ''' grid. It always returns True.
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
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        ' The grid's own colours come from the shared skin routine, not from individual properties
        ' set here.
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
