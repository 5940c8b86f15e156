''' <summary>
''' Shows a read-only grid of spot prices fetched on demand over the message bridge. On first
''' display and on each Refresh, btnRefresh_Click sends query 1425 and spins a DoEvents loop until
''' ExitFlag is set, either by UMSRouteObj_UMSArrived (the route Load registers for type 1605) or by
''' the form closing. The shared Init.SocketRcvArr buffer is then parsed by FillGridData into
''' tmpTable, the DataTable bound to the grid, and ConfMainGrid re-applies the column layout after
''' every refresh and grouping toggle. Typing in the grid runs an incremental prefix search in the
''' active column, held in lblSearch and reset through LastCol, while the menu items hand tmpTable
''' and a column list to frmExport.
''' </summary>
Public Class frmSpotPriceWindow
    ''' <summary>
    ''' Backing table for the grid; its column order (AssetName, Location, Date, Time, SpotPrice,
    ''' Type) matches the column indexes ConfMainGrid styles and the cMainGrid enum.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column the type-ahead prefix in lblSearch belongs to; moving to another column clears the
    ''' prefix.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Receives bridge messages of type 1605 once Load registers it; FormClosing removes it from
    ''' the register again.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click when True; it is cleared before each wait and set by
    ''' the end-of-reply message or by closing the form.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Name handed to the export form for the data being exported.
    ''' </summary>
    Dim FormName As String = "Spot Price Window"

    ''' <summary>
    ''' Byte offsets into the 72-byte header that starts each reply packet; NoofRec is where the
    ''' record count sits, and PacketRepCount is not an offset but the number of 56-byte records one
    ''' packet carries.
    ''' </summary>
    Public Enum SpotFldReply As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        NoofRec = 68
        TotSize = 72
        PacketRepCount = 7
    End Enum

    ''' <summary>
    ''' Byte offsets of the fields inside one 56-byte spot-price record, counted from the record's
    ''' start.
    ''' </summary>
    Public Enum SpotFldReplyDet As Integer
        Filler = 0
        Price = 4
        Trend = 8
        Filler1 = 9
        TimeStamp = 12
        AssetCode = 17
        Place = 25
        TotSize = 56
    End Enum

    ''' <summary>
    ''' Grid column indexes, in the same order as the columns Load adds to tmpTable; TotCols equals
    ''' the column count, 6.
    ''' </summary>
    Public Enum cMainGrid As Integer
        AssetName
        Location
        tDate
        Time
        SpotPrice
        Type
        TotCols
    End Enum

    Private Sub frmSpotPriceWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
        ' The route is removed, so the end of a reply still awaited can no longer stop the wait
        ' in btnRefresh_Click; it stops here.
        ExitFlag = True
        ' Pairs with the Add in Load, so each opening of the form adds the route once and each
        ' closing removes it.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmSpotPriceWindow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form; ConfMainGrid maps Escape inside the grid to no action.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the route is registered and tmpTable's columns exist before the grid is
    ''' bound, and both are in place before the refresh that Shown triggers.
    ''' </summary>
    Private Sub frmSpotPriceWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Call setFormPosition(Me)

        Call SetColor()

        Dim tmpCol As New DataColumn
        ' 1605 is the message type UMSArrived checks to detect the end of a reply.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)


        tmpCol = New DataColumn
        tmpCol.ColumnName = "AssetName"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 17
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Location"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 30
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Date"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 10
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Time"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 8
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "SpotPrice"
        tmpCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        ' Type receives the one-byte trend field in FillGridData; the grid shows it under the
        ' header Trend.
        tmpCol.ColumnName = "Type"
        tmpCol.DataType = System.Type.GetType("System.String")
        tmpCol.MaxLength = 1
        tmpTable.Columns.Add(tmpCol)

        ' Auto-sort is enabled for every column (-1), and the first column is sorted.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        Call ConfMainGrid()
        LastCol = 0

    End Sub

    ''' <summary>
    ''' Sets formats, headers, widths and read-only state on the six bound columns; it only re-sets
    ''' the same properties, so Load, each refresh and each grouping toggle can all call it.
    ''' </summary>
    Function ConfMainGrid()

        Dim DateCT As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim TimeCT As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim NumberCT As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim objIMap As New FarPoint.Win.Spread.InputMap

        ' Tab and Escape are mapped to no action, so the grid itself does nothing on either key.
        objIMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        objIMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        objIMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        objIMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' The time column shows 24-hour time, for example 14:05:09; the date column uses the short
        ' date format of the current culture.
        TimeCT.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        TimeCT.UserDefinedFormat = "HH:mm:ss"

        DateCT.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate

        ' Spot prices show two decimals, up to 999999999999.99.
        NumberCT.DecimalPlaces = 2
        NumberCT.MaximumValue = 999999999999.99

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, 0).Text = "AssetName"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 100
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Location"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 120
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 2).Text = "Date"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).Width = 90
            .Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).CellType = DateCT

            .ColumnHeader.Cells(0, 3).Text = "Time"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).Width = 80
            .Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).CellType = TimeCT
            ' Time stays hidden; only the date part of a record's timestamp is shown.
            .Columns(3).Visible = False

            .ColumnHeader.Cells(0, 4).Text = "Spot Price"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).Width = 110
            .Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).CellType = NumberCT

            ' Column 5 is bound to tmpTable's Type column, which holds the trend code.
            .ColumnHeader.Cells(0, 5).Text = "Trend"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).Width = 55
            .Columns(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        End With

        Call SetGridRow(MainGrid, 0)

        With MainGrid.Sheets(0)
            ' Every column is locked, so cells cannot be edited.
            .Columns(0).Locked = True
            .Columns(1).Locked = True
            .Columns(2).Locked = True
            .Columns(3).Locked = True
            .Columns(4).Locked = True
            .Columns(5).Locked = True
        End With

    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            Me.MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a DataTable LIKE expression: single quotes are doubled
    ''' because they delimit the string, and wildcard and bracket characters are wrapped in
    ''' brackets. Example: O'K* becomes O''K[*].
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Type-ahead search: each typed character extends the prefix in lblSearch and moves the active
    ''' row to the first match in the active column, and a character that yields no match is dropped
    ''' again, so the label keeps the last prefix that matched. Example: with rows GOLD and GUAR,
    ''' typing G then O selects GOLD; a following X finds nothing and the prefix returns to GO.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

        Dim RetRow, RetCol As Integer
        Dim DRow() As DataRow
        Dim tmpColName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            ' Backspace shortens the prefix and re-runs the search, does nothing on an empty
            ' prefix, and never reaches the append below.
            Case "" & ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
                        ' For string columns, the table returns rows starting with the prefix in
                        ' ascending order, and the grid is searched for the exact value of the
                        ' first of them in the active column, so the alphabetically first match is
                        ' selected.
                        DRow = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName + " Asc")
                        If DRow.Length > 0 Then
                            MainGrid.Search(0, DRow(0)(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RetRow, RetCol)
                            MainGrid.Sheets(0).ActiveRowIndex = RetRow
                        End If
                    Else
                        ' Other columns, such as the Decimal SpotPrice, search the grid for the
                        ' typed text directly; -1 means no match, and the active row stays where
                        ' it is.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RetRow, RetCol)
                        If Not RetRow = -1 Then MainGrid.Sheets(0).ActiveRowIndex = RetRow
                    End If
                End If
                Exit Sub
            Case Else
        End Select

        ' Any other character, control characters included, is appended before searching.
        lblSearch.Text = lblSearch.Text & e.KeyChar

        If tmpTable.Columns(tmpColName).DataType.Name = "String" Then
            DRow = tmpTable.Select(tmpColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", tmpColName + " Asc")
            If DRow.Length > 0 Then
                MainGrid.Search(0, DRow(0)(tmpColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RetRow, RetCol)
                MainGrid.Sheets(0).ActiveRowIndex = RetRow
            Else
                lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
            End If
        Else
            MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, RetRow, RetCol)
            If Not RetRow = -1 Then
                MainGrid.Sheets(0).ActiveRowIndex = RetRow
            Else
                lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
            End If
        End If

    End Sub

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell

        ' The prefix is cleared only when the new cell is in another column, so moving up or down
        ' keeps the search going.
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' The link's text doubles as the filter state, so both texts here must stay in step with
        ' each other.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves the mark item and all five export items, and the sender is passed on so
    ''' SetExportFlagTrue receives the chosen item.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frm As New frmExport
        Dim col1 As New DataColumn
        Dim row1 As DataRow
        Dim tbl1 As New DataTable

        ' Builds the column list: an unnamed first column plus one ColName row per grid column,
        ' using the grid headers (Spot Price, Trend) rather than tmpTable's column names.
        col1 = New DataColumn
        col1.ColumnName = " "
        tbl1.Columns.Add(col1)

        col1 = New DataColumn
        col1.ColumnName = "ColName"
        col1.DataType = System.Type.GetType("System.String")
        col1.MaxLength = 50
        tbl1.Columns.Add(col1)

        row1 = tbl1.NewRow()
        row1("ColName") = "AssetName"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Location"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Date"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Time"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Spot Price"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Trend"
        tbl1.Rows.Add(row1)

        Call SetExportFlagTrue(sender, FormName, tbl1, tmpTable)

        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Prepares the default frmExport instance for XML export directly: it fills the column list,
    ''' ticks every column, passes tmpTable, and sets XMLFlag while clearing the other two format
    ''' flags.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim j As Integer
        Dim frm As New frmExport
        Dim col1 As New DataColumn
        Dim row1 As DataRow
        Dim tbl1 As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        col1 = New DataColumn
        col1.ColumnName = " "
        tbl1.Columns.Add(col1)

        col1 = New DataColumn
        col1.ColumnName = "ColName"
        col1.DataType = System.Type.GetType("System.String")
        col1.MaxLength = 50
        tbl1.Columns.Add(col1)

        row1 = tbl1.NewRow()
        row1("ColName") = "AssetName"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Location"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Date"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Time"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Spot Price"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Trend"
        tbl1.Rows.Add(row1)

        With frmExport

            .ExpGrid.Sheets(0).DataSource = tbl1
            ' Ticks the first cell of every row, so all columns start out selected for export.
            For j = 0 To (.ExpGrid.Sheets(0).Rows.Count - 1)
                .ExpGrid.Sheets(0).Cells(j, 0).Value = True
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
    ''' Same preparation as ExportToXmlToolStripMenuItem_Click, but with ExcelWithHDFlag set and
    ''' XMLFlag and ExcelFlag cleared.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim j As Integer
        Dim frm As New frmExport
        Dim col1 As New DataColumn
        Dim row1 As DataRow
        Dim tbl1 As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        col1 = New DataColumn
        col1.ColumnName = " "
        tbl1.Columns.Add(col1)

        col1 = New DataColumn
        col1.ColumnName = "ColName"
        col1.DataType = System.Type.GetType("System.String")
        col1.MaxLength = 50
        tbl1.Columns.Add(col1)

        row1 = tbl1.NewRow()
        row1("ColName") = "AssetName"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Location"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Date"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Time"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Spot Price"
        tbl1.Rows.Add(row1)
        row1 = tbl1.NewRow()
        row1("ColName") = "Trend"
        tbl1.Rows.Add(row1)

        With frmExport

            .ExpGrid.Sheets(0).DataSource = tbl1
            For j = 0 To (.ExpGrid.Sheets(0).Rows.Count - 1)
                .ExpGrid.Sheets(0).Cells(j, 0).Value = True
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
    ''' Loads data as soon as the window first appears; Shown runs after Load, so the route and grid
    ''' columns exist by then.
    ''' </summary>
    Private Sub frmSpotPriceWindow_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call btnRefresh_Click(btnRefresh, New EventArgs)
    End Sub

    ''' <summary>
    ''' Sends the spot-price query and waits for its reply while keeping the UI alive: DoEvents lets
    ''' UMSArrived and FormClosing run and set ExitFlag, and the disabled button keeps a second
    ''' click from starting another refresh inside that loop.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim SendArr() As Byte
        Dim ReplyArr() As Byte
        Dim TmpArr() As Byte
        Dim ackRet As Integer
        Dim ExpandFlag As Boolean

        ' Old rows are cleared first, so a failed query leaves an empty grid.
        tmpTable.Rows.Clear()
        btnRefresh.Enabled = False
        SendArr = GetSendArr(1425)
        ' A non-array Tag means no chunk is pending; the loop treats any array placed in Tag as a
        ' reply chunk.
        Me.Tag = New Button
        ' Empties the shared receive buffer that is parsed after the wait.
        ReDim Init.SocketRcvArr(-1)
        ' Sends query code 1425 with 1525 as the reply code; the return value is compared with the
        ' message length to tell whether the whole message went out.
        ackRet = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, 1425, 1525, Me, False, True)

        If ackRet = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Spot Price Query Sent, Waiting for Reply !")
            ExitFlag = False
            ExpandFlag = False
            ' Stops only when ExitFlag turns True, through the 1605 message carrying 1525 or
            ' through the form closing.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TmpArr = Me.Tag
                    Me.Tag = New Button
                    If ExpandFlag = False Then
                        ' Chunks are appended: a first 100-byte chunk sizes ReplyArr to 100 bytes,
                        ' and a following 50-byte chunk grows it to 150 and is copied in at offset
                        ' 100.
                        ReDim Preserve ReplyArr(0 To (TmpArr.GetLength(0) - 1))
                        Array.Copy(TmpArr, 0, ReplyArr, 0, TmpArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(0 To ReplyArr.GetLength(0) + TmpArr.GetLength(0) - 1)
                        Array.Copy(TmpArr, 0, ReplyArr, ReplyArr.GetLength(0) - TmpArr.GetLength(0), TmpArr.GetLength(0))
                    End If
                    ExpandFlag = True
                End If
                Application.DoEvents()
            End While

            ' What gets parsed is the shared Init.SocketRcvArr, which replaces the chunks gathered
            ' above; ExpandFlag is reused here to mean that buffer is non-empty.
            ReplyArr = Init.SocketRcvArr
            ExpandFlag = IIf(Init.SocketRcvArr.Length = 0, False, True)

            Init.MITAREN_MsgBridge.RemoveMsgNode(1525)
            ' An empty buffer counts as success with no rows; a non-empty one is filled into the
            ' grid only when its reply status reads as success.
            If Not ExpandFlag Then
                UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Spot Price Query Processed!")
                ReDim ReplyArr(-1)
            Else
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                Else
                    ReDim ReplyArr(-1)
                End If
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Runs on every path, so the layout is re-applied and the button enabled again even after
        ' an error.
        Call ConfMainGrid()
        btnRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' Walks the reply records into tmpTable. The record count comes from the first header, and
    ''' records follow it at 56-byte steps; after every seventh record the offset jumps to the next
    ''' packet, which begins with its own 72-byte header.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)

        Dim col1 As New DataColumn
        Dim ReplyCount As Integer = GetDLRows(ReplyArr, SpotFldReply.NoofRec)
        Dim RowOffset As Integer = SpotFldReply.TotSize
        Dim j As Integer
        Dim row1 As DataRow
        Dim tstr As String

        For j = 1 To ReplyCount
            tstr = ""
            row1 = tmpTable.NewRow
            ' The asset code is 8 bytes at offset 17 and the location 31 bytes at offset 25, both
            ' decoded as UTF-8 and trimmed.
            row1("AssetName") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RowOffset + SpotFldReplyDet.AssetCode, 8))
            row1("Location") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RowOffset + SpotFldReplyDet.Place, 31))
            ' The 5-byte timestamp becomes a date string cut to 10 characters, the Date column's
            ' MaxLength.
            row1("Date") = Mid(GetDateStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RowOffset + SpotFldReplyDet.TimeStamp, 5)), 1, 10)
            ' The 4-byte price is in hundredths: a raw 12345 is stored as 123.45.
            row1("SpotPrice") = (GetNumber(ReplyArr, RowOffset + SpotFldReplyDet.Price, 4) / 100)
            row1("Type") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RowOffset + SpotFldReplyDet.Trend, 1))
            tmpTable.Rows.Add(row1)
            RowOffset += SpotFldReplyDet.TotSize
            ' Example: records 1 to 7 start at 72, 128, 184 and so on up to 408; after j = 7 the
            ' next record starts at 1 × RepPacketSize + 72, the first record of packet two. j is a
            ' multiple of 7 here, so the division is exact.
            If j Mod SpotFldReply.PacketRepCount = 0 Then RowOffset = (j / SpotFldReply.PacketRepCount * Init.RepPacketSize) + SpotFldReply.TotSize
        Next

    End Sub

    ''' <summary>
    ''' Every arriving message is fetched, but only a 1605 message whose 4-byte number at offset 24
    ''' equals 1525, the reply code given to DispatchMsg, ends the wait in btnRefresh_Click.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim TmpStr As String = ""
        Dim TmpArr() As Byte = UMSRouteObj.Fetch

        If UMSType = 1605 And GetNumber(TmpArr, 24, 4) = 1525 Then
            ExitFlag = True
        End If
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Toggles grouping through SetGrouping, then re-applies the column layout.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        Call ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme to the panels, labels, links, buttons and grid, and always
    ''' returns True.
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
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Call clsCustColor.SetGridSkin(MainGrid)

        Return True

    End Function

End Class
