' Shows a member's trades in a grid. A refresh sends a query packet through NIML_MsgBridge and
' pumps messages in a loop until one of three things sets ExitFlag: a matching reply notification,
' Cancel, or closing. It then decodes the binary reply at fixed offsets into tmpTable, which is
' the grid's data source. FldReply and FldReplyDet give byte offsets into the reply. cMainGrid
' gives grid column indices that must follow the order in which Load adds tmpTable's columns.
' Around the grid sit incremental search by typing, auto-filter, grouping, export and print.
Imports System.Text
Public Class frmQR_MemberTrades
    ''' <summary>
    ''' Declared WithEvents so that UMSRouteObj_UMSArrived receives its notifications. Load
    ''' registers it for type 1605 and adds it to the bridge's register, and FormClosing removes it
    ''' again.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' The single table behind the grid. FillGridData clears and refills it, MainGrid_KeyPress
    ''' queries it for prefix searches, and the export handler passes it to the export routine.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Column index recorded at the last column change. MainGrid_LeaveCell compares the new column
    ''' against it to decide whether the typed search text must be cleared.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    ''' <summary>
    ''' Byte offsets in the reply header. The 4-byte trade count sits at TradeCount (68), and the
    ''' first detail record starts at TotSize (72). PacketRepCount is not an offset: it is the
    ''' number of detail records per reply packet, which FillGridData uses to jump to the next
    ''' packet.
    ''' </summary>
    Public Enum FldReply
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
    ''' Byte offsets inside one detail record of TotSize (76) bytes. The widths read by FillGridData
    ''' end exactly at the next field: Orderid takes 16 bytes from 20 up to TradeCode at 36,
    ''' TradeCode takes 7 bytes up to 43, and ClientCode takes 12 bytes from 59 up to ByeSellFlag at
    ''' 71.
    ''' </summary>
    Public Enum FldReplyDet
        GroupId = 0
        SeriresId = 4
        TradeId = 8
        Quantity = 12
        Price = 16
        Orderid = 20
        TradeCode = 36
        TradeTimeStamp = 43
        OrderTimeStamp = 51
        ClientCode = 59
        ByeSellFlag = 71
        ClientType = 72
        TransactType = 73
        TotSize = 76
    End Enum
    ''' <summary>
    ''' Grid column indices used by ConfMainGrid. Each value must equal the position of the same
    ''' column in tmpTable, because the grid is bound to that table and MainGrid_KeyPress maps the
    ''' active grid column straight to tmpTable.Columns.
    ''' </summary>
    Public Enum cMainGrid
        GroupId = 0
        Client = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        Trader = 7
        BuySell = 8
        Quantity = 9
        Price = 10
        TradeId = 11
        OrderId = 12
        OrderType = 13
        Time = 14
        TotCols = 15
    End Enum
    ''' <summary>
    ''' Entry name handed to the export routine together with the data.
    ''' </summary>
    Private FormName As String = "Member's Trades"
    Private tmpChange As Boolean
    ''' <summary>
    ''' Shared signal that ends the wait loop in btnRefresh_Click when it becomes True.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' PacketRequestId builds the request through GetSendArr, and both ids go to DispatchMsg.
    ''' UMSRouteObj_UMSArrived compares the 4-byte number at reply offset 24 with PacketReplyId. The
    ''' bridge entry for PacketReplyId is removed once the wait ends.
    ''' </summary>
    Private PacketRequestId As Integer = &H5B2
    Private PacketReplyId As Integer = &H616
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting ExitFlag before closing lets a refresh wait that is still looping unwind instead
        ' of spinning on a closed form.
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub frmQR_MemberTrades_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Pairs with SetFormPosition in Load.
        GetFormPosition(Me)
        ' Ends a refresh wait that may still be running.
        ExitFlag = True
        ' After this, UMSRouteObj no longer receives message notifications meant for this form.
        NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmQR_MemberTrades_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetFormPosition(Me)
        SetColor()
        ' Columns are added in cMainGrid order. Quantity is Int32 and Price is Decimal; every
        ' other column is a String. That type decides which search path MainGrid_KeyPress takes.
        ' The DataTable refuses string values longer than a column's MaxLength.
        Dim tmpColumn As New DataColumn
        ' Registration happens in Load because Shown starts the first query straight away, and its
        ' reply notification has to reach UMSRouteObj_UMSArrived.
        UMSRouteObj.RegisterUMSType(1605)
        NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "GroupId"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Client"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 13
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "ProductCode"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "AssetCode"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Maturity"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 20
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "CallPut"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "StrikePrice"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 12
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Trader"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "BuySell"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 4
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Quantity"
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Price"
        tmpColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "TradeId"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "OrderId"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 30
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "OrderType"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "Time"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)

        ' Binding makes tmpTable the grid's data. Auto-sort is enabled on every column (-1 selects
        ' all), and the initial sort is on column 0, the group id.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        ' Column 0 is the starting active column, so typed search text is kept until the user
        ' moves to another column.
        LastCol = 0
        Dim tmpGrpRow As DataRow
    End Sub

    ''' <summary>
    ''' Applies headers, widths, alignment and cell types to the bound grid. It runs at load, after
    ''' each successful fill and after grouping is toggled, so any column setting that must survive
    ''' those changes belongs here.
    ''' </summary>
    Function ConfMainGrid()
        Dim tmpCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpNumCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpDateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim TmpTCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpTotalCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim imVer As New FarPoint.Win.Spread.InputMap
        imVer = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' Tab and Escape are mapped to no action while the grid or one of its children has focus,
        ' so the grid does not act on them.
        imVer.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        imVer = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imVer.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Used for Maturity, shown as day and abbreviated month. tmpDateCellType below is the one
        ' used for Time, shown as hours, minutes and seconds.
        TmpTCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        TmpTCellType.UserDefinedFormat = "dd MMM"

        tmpDateCellType.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        tmpDateCellType.UserDefinedFormat = "HH:mm:ss"

        ' Two-decimal number types for Strike Price and Price, capped at 999999999999.99. The
        ' zero-decimal type capped at 999999 is for Quantity.
        tmpCellType.DecimalPlaces = 2
        tmpCellType.MaximumValue = 999999999999.99

        tmpNumCellType.DecimalPlaces = 2
        tmpNumCellType.MaximumValue = 999999999999.99

        tmpTotalCellType.DecimalPlaces = 0
        tmpTotalCellType.MaximumValue = 999999.0

        With MainGrid.Sheets(0)
            ' Each block below configures one column by its cMainGrid index. Headers of numeric
            ' columns and of Trade ID are right-aligned, and all others are left-aligned.
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Group ID"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 100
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
            .Columns(cMainGrid.Maturity).CellType = TmpTCellType

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).CellType = tmpCellType

            .ColumnHeader.Cells(0, cMainGrid.Trader).Text = "Trader"
            .ColumnHeader.Cells(0, cMainGrid.Trader).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Trader).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Trader).Width = 90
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
            .Columns(cMainGrid.Quantity).CellType = tmpTotalCellType

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = tmpNumCellType

            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "Trade ID"
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 100
            .Columns(cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 120
            .Columns(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderType).Width = 80
            .Columns(cMainGrid.OrderType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Time).Text = "Time"
            .ColumnHeader.Cells(0, cMainGrid.Time).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Time).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Time).Width = 60
            .Columns(cMainGrid.Time).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Time).CellType = tmpDateCellType
        End With
        SetGridRow(MainGrid, 0)
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own search dialog on the active sheet. Every other key is left
        ' to the grid.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
            Exit Sub
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Incremental search within the active column. lblSearch holds the typed text; each key
    ''' extends or shortens it, and the active row moves to the first match. A keystroke that finds
    ''' nothing is taken back out of lblSearch, so the label always holds the longest text that
    ''' still matched. Example: with values AB1 and AB2, typing A, B, X leaves AB and stays on the
    ''' row of AB1.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim tmpColName As String
        Dim tmpRow() As DataRow
        Dim tmpLastRow As Integer
        Dim tmpLastCol As Integer
        With MainGrid.Sheets(0)
            ' The active grid column index is used directly as a tmpTable column index, which
            ' relies on both having the same column order.
            tmpColName = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
            Select Case e.KeyChar
                ' Backspace shortens the text and moves to the match for the shorter text; with an
                ' empty label nothing happens. Deleting the last character gives the pattern '*',
                ' which matches every row, so a String column jumps to its smallest value.
                Case Chr(Keys.Back)
                    If lblSearch.Text.Length > 0 Then
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                            ' String columns are prefix-matched on tmpTable with LIKE. The typed
                            ' text is escaped so quotes, wildcards and brackets match literally. The
                            ' smallest matching value in ascending order is then located in the
                            ' grid to find its row.
                            tmpRow = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")
                            If tmpRow.Length > 0 Then
                                MainGrid.Search(0, tmpRow(0)(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpLastRow, tmpLastCol)
                                MainGrid.Sheets(0).ActiveRowIndex = tmpLastRow
                            End If
                        Else
                            ' Numeric columns are searched in the grid directly with the typed
                            ' text. tmpLastRow comes back as -1 when nothing is found, and the
                            ' active row is then left where it is.
                            MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpLastRow, tmpLastCol)
                            If tmpLastRow = -1 Then
                            Else
                                MainGrid.Sheets(0).ActiveRowIndex = tmpLastRow
                            End If
                        End If
                    End If
                    Exit Sub
                Case Else
                    ' The character is appended before searching and removed again below if it
                    ' produced no match.
                    lblSearch.Text = lblSearch.Text & e.KeyChar
                    If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                        ' Same prefix lookup as in the Backspace branch. The first value in
                        ' ascending order that starts with the text is then searched for in the
                        ' grid to get its row index.
                        tmpRow = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName & " Asc")
                        If tmpRow.Length > 0 Then
                            MainGrid.Search(0, tmpRow(0)(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpLastRow, tmpLastCol)
                            MainGrid.Sheets(0).ActiveRowIndex = tmpLastRow
                        Else
                            ' No value in the column starts with the extended text, so the new
                            ' character is dropped.
                            lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpLastRow, tmpLastCol)
                        If tmpLastRow = -1 Then
                            ' Nothing in this numeric column matched the extended text, so the new
                            ' character is dropped.
                            lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        Else
                            MainGrid.Sheets(0).ActiveRowIndex = tmpLastRow
                        End If
                    End If
            End Select
        End With
    End Sub

    ' Doubles single quotes and wraps LIKE wildcard and bracket characters so they match literally.
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        ' Example: 50%'s becomes 50[%]''s. The callers append the trailing * after escaping, so it
        ' stays a wildcard.
        For Each c As Char In value
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' Moving within the same column keeps the typed search text. Only a change of column
        ' clears it, because the text was matched against the old column's values.
        If LastCol = e.NewColumn Then Exit Sub
        lblSearch.Text = ""
        LastCol = e.NewColumn
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link caption doubles as the toggle state, so both caption strings must stay exactly
        ' as written. Each click switches auto-filter on or off for every column of the active
        ' sheet.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all six export menu items. It builds a list of the grid's column
    ''' captions, one row per column in tmpTable order. The list has an extra first column named
    ''' with a single space next to ColName. The list, the clicked item, FormName and tmpTable then
    ''' go to SetExportFlagTrue.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim i As Integer
        Dim frmEx As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpColTable As New DataTable
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = " "
        tmpColTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpColTable.Columns.Add(tmpColumn)
        ' Caption rows are added in the same order as tmpTable's columns and cMainGrid, one row
        ' per column.
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Group ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client"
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
        tmpRow("ColName") = "Trader"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Quantity"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Price"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Trade ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow

        tmpRow("ColName") = "Order Type"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow

        tmpRow("ColName") = "Time"
        tmpColTable.Rows.Add(tmpRow)
        ' sender is the clicked menu item, passed on together with the caption list and the data
        ' table.
        SetExportFlagTrue(sender, FormName, tmpColTable, tmpTable)
        ' Shown modally, so control returns here only after the export form closes.
        frmExport.ShowDialog()
    End Sub

    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim frmEx As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpColTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = " "
        tmpColTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpColTable.Columns.Add(tmpColumn)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Group ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client"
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
        tmpRow("ColName") = "Trader"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Quantity"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Price"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Trade ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Time"
        tmpColTable.Rows.Add(tmpRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpColTable
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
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

    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim frmEx As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpColTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = " "
        tmpColTable.Columns.Add(tmpColumn)
        tmpColumn = New DataColumn()
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpColTable.Columns.Add(tmpColumn)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Group ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Client"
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
        tmpRow("ColName") = "Trader"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Quantity"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Price"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Trade ID"
        tmpColTable.Rows.Add(tmpRow)
        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpColTable.Rows.Add(tmpRow)

        tmpRow = tmpColTable.NewRow
        tmpRow("ColName") = "Time"
        tmpColTable.Rows.Add(tmpRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpColTable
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
    ''' Sends the trade query and blocks in a message-pumping loop until ExitFlag is set. The button
    ''' is disabled for the whole wait, so a second query cannot start on top of the first, and
    ''' every path re-enables it at the end.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim SendArr() As Byte
        Dim ReplyArr() As Byte
        Dim tmpArr() As Byte
        Dim ReplyFlag As Boolean
        Dim sRet As Integer
        btnRefresh.Enabled = False
        SendArr = GetSendArr(PacketRequestId)
        ' A Button serves as a non-array placeholder in Tag. The loop below treats Tag turning
        ' into a Byte array as a received chunk, then resets Tag to a new placeholder after
        ' copying it.
        Me.Tag = New Button
        ' SocketRcvArr is emptied before sending, so anything it holds after the wait arrived
        ' after this send.
        ReDim SocketRcvArr(-1)
        ' DispatchMsg returns the number of bytes sent. Only a full send, equal to SendArr.Length,
        ' starts the wait; any other count reports a transmission error.
        sRet = NIML_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        If sRet = SendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Member's Trade Query Sent, Waiting for Reply !")
            ExitFlag = False
            ReplyFlag = False
            ' ExitFlag is set only by UMSRouteObj_UMSArrived on a matching reply, by
            ' btnCancel_Click or on closing. Application.DoEvents below is what lets those handlers run while
            ' this loop spins.
            While Not ExitFlag
                If Me.Tag.GetType().IsArray Then
                    tmpArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    ' The first chunk sizes ReplyArr to itself. Later chunks grow ReplyArr and are
                    ' copied in at its old end. Example: chunks of 100 and then 40 bytes give a
                    ' 140-byte array, with the second chunk starting at index 100.
                    If Not ReplyFlag Then
                        ReDim Preserve ReplyArr(tmpArr.GetLength(0) - 1)
                        Array.Copy(tmpArr, 0, ReplyArr, 0, tmpArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmpArr.GetLength(0) - 1)
                        Array.Copy(tmpArr, 0, ReplyArr, ReplyArr.GetLength(0) - tmpArr.GetLength(0), tmpArr.GetLength(0))
                    End If
                    ReplyFlag = True
                End If
                Application.DoEvents()
            End While
            ' The data decoded from here on is whatever SocketRcvArr holds. An empty array means
            ' no trade data arrived, and that is reported as processed, not as a failure.
            ReplyArr = SocketRcvArr
            ReplyFlag = IIf(ReplyArr.Length = 0, False, True)
            ' The bridge entry for the reply id is removed whether the wait ended by a reply, by
            ' Cancel or by closing.
            NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If ReplyFlag Then
                ' Only a reply that UpdateFBStatus rates as success is decoded and the grid
                ' reformatted. Otherwise the status labels show its result and the grid keeps its
                ' previous rows.
                If UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Success, "Get Member's Trade Query Processed!")
            End If
        Else
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' Decodes the reply into tmpTable rows, replacing any existing rows. The trade count is read
    ''' from the header, and each record's fields are read at FldReplyDet offsets from StartPkt.
    ''' Product, asset, maturity, call/put and strike come from lookup helpers keyed by the record's
    ''' 4-byte series id, not from the packet itself.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim Counter As Integer
        Dim RowsReceived As Integer
        Dim Loopvar As Integer
        Dim StartPkt As Integer
        Dim tmpColumn As New DataColumn
        tmpTable.Rows.Clear()
        ' RowsReceived is the number of detail records to read. With zero, the loop does not run
        ' and the table stays empty.
        RowsReceived = GetDLRows(ReplyArr, FldReply.TradeCount)
        StartPkt = FldReply.TotSize
        Dim tmpRow As DataRow
        Dim ClientStatus As String
        For Counter = 1 To RowsReceived
            tmpRow = tmpTable.NewRow
            ' The 4-byte group number is prefixed with Group0, so a group number of 3 shows as
            ' Group03.
            tmpRow("GroupId") = "Group0" & GetNumber(ReplyArr, StartPkt + FldReplyDet.GroupId, 4)
            tmpRow("Client") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPkt + FldReplyDet.ClientCode, 12))
            tmpRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, StartPkt + FldReplyDet.SeriresId, 4)))
            tmpRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, StartPkt + FldReplyDet.SeriresId, 4)))
            tmpRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, StartPkt + FldReplyDet.SeriresId, 4))
            ' Call/Put and Strike Price are filled only when the series' product type is CO. For
            ' any other series both stay DBNull.
            If GetProductType(GetNumber(ReplyArr, StartPkt + FldReplyDet.SeriresId, 4)) = "CO" Then
                tmpRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, StartPkt + FldReplyDet.SeriresId, 4)) = "C", "Call", "Put")
                ' The strike arrives as an integer in hundredths: a raw 12345 becomes the text
                ' 123.45.
                tmpRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, StartPkt + FldReplyDet.SeriresId, 4)) / 100, "#0.00")
            End If
            tmpRow("Trader") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPkt + FldReplyDet.TradeCode, 7))
            ' Any flag byte other than B, including a blank one, is shown as Sell.
            tmpRow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPkt + FldReplyDet.ByeSellFlag, 1)) = "B", "Buy", "Sell")
            tmpRow("Quantity") = GetNumber(ReplyArr, StartPkt + FldReplyDet.Quantity, 4)
            ' Price is scaled the same way: a raw 250 is stored as 2.5 in the Decimal column and
            ' shown as 2.50 by its two-decimal cell type.
            tmpRow("Price") = GetNumber(ReplyArr, StartPkt + FldReplyDet.Price, 4) / 100
            ' The trade id is numeric in the packet but is stored as text, because its column is a
            ' String.
            tmpRow("TradeId") = GetNumber(ReplyArr, StartPkt + FldReplyDet.TradeId, 4)
            tmpRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPkt + FldReplyDet.Orderid, 16))
            ' The one-byte transaction type is turned into the Order Type text by
            ' GetOrderTypeName.
            ClientStatus = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPkt + FldReplyDet.TransactType, 1))
            tmpRow("OrderType") = GetOrderTypeName(ClientStatus, False)
            ' Only the part of the formatted trade timestamp from the twelfth character onward
            ' goes into the Time column.
            tmpRow("Time") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, StartPkt + FldReplyDet.TradeTimeStamp, 8), False), 12)
            tmpTable.Rows.Add(tmpRow)

            ' Within a packet, records follow each other every 76 bytes, so the first five start
            ' at 72, 148, 224, 300 and 376.
            StartPkt = StartPkt + FldReplyDet.TotSize
            ' After every fifth record the read position jumps to the next packet: its start,
            ' counted in RepPacketSize steps, plus the 72-byte header. Record 6 therefore starts
            ' at RepPacketSize + 72, and record 11 at 2 × RepPacketSize + 72.
            If Counter Mod FldReply.PacketRepCount = 0 Then StartPkt = (Counter / FldReply.PacketRepCount) * RepPacketSize + FldReply.TotSize
        Next
    End Sub
    ''' <summary>
    ''' Fetches each arrived message and ends the wait in btnRefresh_Click only when the message is
    ''' type 1605 and carries PacketReplyId as the 4-byte number at offset 24. Any other message is
    ''' fetched and left alone. And does not short-circuit here, so the offset-24 read runs for
    ''' every message type.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyArr() As Byte
        Dim sKey As String = ""
        ReplyArr = UMSRouteObj.Fetch()
        If (UMSType = 1605 And GetNumber(ReplyArr, 24, 4) = PacketReplyId) Then
            ExitFlag = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Runs the first query once the form is visible, after Load has registered the message route
    ''' and bound the grid.
    ''' </summary>
    Private Sub frmQR_MemberTrades_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Prints the current grid selection. The selection's anchor and lead cells give the column and
    ''' row range.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The header text carries font markup, the member and trader codes, and the current
            ' date and time of day.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lMember's Trade Report For ( " & MemberCd & " - " & TraderCd & " )" & " To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' A closed default printopts form has been disposed, so a new instance replaces it before
        ' use.
        If printopts.IsDisposed Then
            My.Forms.printopts = New printopts
        End If
        ' The print form is told which form to print before StartPage runs.
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' ConfMainGrid runs after SetGrouping, so headers, widths and cell types are set again
        ' once grouping has changed the grid.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ' Applies the newly chosen grouping policy from the combo box to the grid.
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the clsCustColor theme to the panels, labels, links, buttons and grid skin. It
    ''' always returns True, and Load does not use the result.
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
End Class
