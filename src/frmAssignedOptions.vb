' Shows the assigned option positions in a sortable, filterable grid, filled from a request and
' reply over the shared message bridge. On load the form builds a DataTable, binds it to the grid
' and registers a route for incoming message type 1605. When the form is first shown it runs the
' refresh, which sends the request and waits in a DoEvents loop. The shared ExitFlag ends that
' wait and is set by the route handler, the cancel button or closing the form. The reply bytes are
' then decoded into table rows, one fixed-size record per row. Keyboard search, auto-filter,
' grouping, export and print all work on the same bound table and grid.
Imports FarPoint.Win.Spread.CellType
Imports System.Runtime.InteropServices
Imports System.Math
Imports FarPoint.Win
Imports FarPoint.Win.Spread

Public Class frmAssignedOptions
    ''' <summary>
    ''' Byte offsets into the reply header. TradeCount is where the record count is read, and
    ''' TotSize is the header length, so the first detail record starts at byte 72.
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

        PacketRepCount = 12
    End Enum
    ''' <summary>
    ''' Route object that receives incoming messages. Load registers it and FormClosing removes it,
    ''' so UMSArrived fires only while the form is open.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Byte offsets inside one 36-byte detail record. ClientCode spans 12 bytes, from 20 up to
    ''' ClientType at 32. Record n (counting from 1) starts at 72 + (n - 1) * 36, so record 3 starts
    ''' at 144 and its SettPrice is at 160.
    ''' </summary>
    Public Enum FldReplyDet
        GroupId = 0
        SeriresId = 4
        ShortPos = 8
        AllocPos = 12
        SettPrice = 16
        ClientCode = 20
        ClientType = 32
        TotSize = 36
    End Enum
    ''' <summary>
    ''' Holds the rows that are bound to the grid. Clearing or filling it changes the grid directly,
    ''' and the export handlers hand the same table to the export form.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Grid column index seen at the last cell change. The search text is kept only while the
    ''' active column stays the same.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    Dim FormName As String = "Assigned Options"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Grid column positions. They must keep the same order as the columns added to tmpTable in
    ''' Load, because the grid takes its columns from the table in table order.
    ''' </summary>
    Public Enum cMainGrid
        GroupId = 0
        Client
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        SettPrice
        PosQty
        ExeQty
        TotCols
    End Enum

#Region "Create reply grid to show network status..."
    ''' <summary>
    ''' Wait flag for the refresh loop. The loop polls it, and it is set to True by UMSArrived, the
    ''' cancel button and FormClosing.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Request id sent in the query and reply id used both to pair the reply in the message bridge
    ''' and to recognise the ending message in UMSArrived.
    ''' </summary>
    Dim PacketRequestId As Integer = 1475, PacketReplyId As Integer = 1575
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting the flag before Close ends any refresh loop that is still pumping messages, so
        ' that loop does not keep running against a closing form.
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub frmAssignedOptions_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        ' Unregistering the route stops further UMSArrived calls after the form is gone.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        Call getFormPosition(Me)
    End Sub

    Private Sub frmAssignedOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        Call SetColor()
        Dim colst As DataColumn = New DataColumn()

        ' The route must be registered for type 1605 before any request is sent, or the message
        ' that ends the refresh wait would never reach UMSArrived.
        UMSRouteObj.RegisterUMSType(1605)
        Call Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        '-------- Creating column structure for table--------------------------
        '--created fields in table 
        colst = New DataColumn()
        colst.ColumnName = "GroupId"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 10
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "Client"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 25
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "ProductCode"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 20
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "AssetCode"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 20
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "Maturity"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 20
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "CallPut"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 10
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "StrikePrice"
        colst.DataType = System.Type.GetType("System.String")
        colst.MaxLength = 12
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "SettPrice"
        colst.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "PosQty"
        colst.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(colst)

        colst = New DataColumn()
        colst.ColumnName = "ExeQty"
        colst.DataType = System.Type.GetType("System.Int32")

        tmpTable.Columns.Add(colst)


        ' Binding comes before ConfMainGrid because the grid creates its columns from the table.
        ' Only then can headers, widths and cell types be set on them. The sheet starts sorted on
        ' the Group ID column.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        Call ConfMainGrid()
        LastCol = 0
        Dim newrow As DataRow


    End Sub
    ''' <summary>
    ''' Formats the bound grid: it sets header text, alignment, width and cell type for each
    ''' cMainGrid column. It is called after binding in Load and again after the grouping link is
    ''' clicked.
    ''' </summary>
    Function ConfMainGrid()

        Dim Qcell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim QDcell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim YMD As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim dateCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim numberic4 As New FarPoint.Win.Spread.CellType.NumberCellType

        Dim im As New FarPoint.Win.Spread.InputMap

        ' Tab and Escape are mapped to no action while the grid has focus, so those keys do not
        ' move or cancel within the sheet.
        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Maturity is shown as day and short month, for example "05 Mar".
        dateCellType.DateTimeFormat = DateTimeFormat.UserDefined
        dateCellType.UserDefinedFormat = ("dd MMM")

        YMD.DateTimeFormat = DateTimeFormat.ShortDate

        Qcell.DecimalPlaces = 4
        Qcell.MaximumValue = 9999999999.9999

        QDcell.DecimalPlaces = 4
        QDcell.MaximumValue = 9999999999.9999
        ' The two quantity columns use whole numbers up to 999999. Settlement price uses QDcell,
        ' which shows 4 decimal places.
        numberic4.DecimalPlaces = 0
        numberic4.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Group ID"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 100
            .Columns(cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center


            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 250
            .Columns(cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center


            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200
            .Columns(cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 200
            .Columns(cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).CellType = dateCellType

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SettPrice).Text = "Settlement Price"
            .ColumnHeader.Cells(0, cMainGrid.SettPrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.SettPrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SettPrice).Width = 110
            .Columns(cMainGrid.SettPrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SettPrice).CellType = QDcell

            .ColumnHeader.Cells(0, cMainGrid.PosQty).Text = "Position Quantity"
            .ColumnHeader.Cells(0, cMainGrid.PosQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.PosQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PosQty).Width = 70
            .Columns(cMainGrid.PosQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PosQty).CellType = numberic4

            .ColumnHeader.Cells(0, cMainGrid.ExeQty).Text = "Exercise Quantity"
            .ColumnHeader.Cells(0, cMainGrid.ExeQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.ExeQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ExeQty).Width = 70
            .Columns(cMainGrid.ExeQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ExeQty).CellType = numberic4

        End With
        SetGridRow(MainGrid, 0)


    End Function
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' Type-ahead search in the active column. Each typed character is added to lblSearch, and the
    ''' grid jumps to the first row that matches. For a string column, a character that yields no
    ''' match is removed again, so the label only holds text that has a hit. Backspace shortens the
    ''' text and searches again. The column name is looked up in tmpTable by the grid's column
    ''' index, which relies on the grid and table keeping the same column order.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

        Dim tmpcol As String
        tmpcol = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Dim dr As DataRow()
        Dim ActRow As Integer, ActCol As Integer
        Select Case e.KeyChar
            Case ControlChars.Back
                If Me.lblSearch.Text.Length > 0 Then
                    Me.lblSearch.Text = Strings.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)
                    If tmpTable.Columns(tmpcol).DataType.Name = "String" Then
                        ' For string columns the typed text is a prefix filter, escaped so an
                        ' apostrophe or wildcard does not break the Select expression. The first
                        ' match in ascending order supplies the exact cell text to search for in
                        ' the active column.
                        dr = tmpTable.Select(tmpcol & " LIKE '" & EscapeLikeValue(Me.lblSearch.Text) & "*' ", tmpcol & " Asc")
                        If dr.Length > 0 Then
                            MainGrid.Search(0, CStr(dr(0).Item(tmpcol)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                            MainGrid.Sheets(0).ActiveRowIndex = ActRow
                        End If

                    Else
                        ' Non-string columns (settlement price and quantities) are searched in the
                        ' grid with the raw typed text, limited to the active column. ActRow is
                        ' only used when it is not -1.
                        MainGrid.Search(0, Me.lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                        If ActRow <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = ActRow
                        End If

                    End If
                End If
            Case Else
                Me.lblSearch.Text = Me.lblSearch.Text & e.KeyChar
                If tmpTable.Columns(tmpcol).DataType.Name = "String" Then
                    ' Example: after typing A then B in Client, the filter is Client LIKE 'AB*'
                    ' sorted ascending. If the first hit is "ABC LTD", that exact text is searched
                    ' in the grid from row 0 and its row becomes active.
                    dr = tmpTable.Select(tmpcol & " LIKE '" & EscapeLikeValue(Me.lblSearch.Text) & "*' ", tmpcol & " Asc")
                    If dr.Length > 0 Then
                        MainGrid.Search(0, CStr(dr(0).Item(tmpcol)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                        MainGrid.Sheets(0).ActiveRowIndex = ActRow
                    Else
                        ' No row starts with the new text, so the character just typed is dropped
                        ' and the previous match stays selected.
                        Me.lblSearch.Text = Strings.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)

                    End If
                Else
                    MainGrid.Search(0, Me.lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                    If ActRow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = ActRow
                    Else
                        ' The grid found nothing for the new text, so the last character is
                        ' removed to keep the label in step with the current selection.
                        Me.lblSearch.Text = Strings.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)

                    End If


                End If
        End Select

    End Sub

    ''' <summary>
    ''' Escapes typed text for a DataTable LIKE pattern: wildcard and bracket characters are wrapped
    ''' in brackets and a single quote is doubled, so A*B' becomes A[*]B''.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal Value As String) As String
        Dim Result As New System.Text.StringBuilder
        For Each Ch As Char In Value
            Select Case Ch
                Case "["c, "]"c, "*"c, "%"c
                    Result.Append("[").Append(Ch).Append("]")
                Case "'"c
                    Result.Append("''")
                Case Else
                    Result.Append(Ch)
            End Select
        Next
        Return Result.ToString
    End Function
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' The search text is cleared only when the column changes, so the prefix keeps building
        ' while moving between rows of one column.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text also holds the toggle state: "Apply Filter" turns auto-filter on for every
        ' column and "Remove Filter" turns it off again.
        If LinkLabel1.Text = "Apply Filter" Then

            LinkLabel1.Text = "Remove Filter"

            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If

    End Sub
    ''' <summary>
    ''' Shared handler for the mark and all export menu items. It builds a list of the ten display
    ''' column names with a blank first column and passes the sender, form name, that list and the
    ''' data table to SetExportFlagTrue. It then shows the default frmExport instance. The list must
    ''' keep the same order and count as the grid columns.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click

        Dim exportfrm As New frmExport

        Dim coldsides As New DataColumn
        Dim newrow As DataRow
        Dim tmpTable As New DataTable

        coldsides = New DataColumn()
        coldsides.ColumnName = " "
        tmpTable.Columns.Add(coldsides)

        coldsides = New DataColumn()
        coldsides.ColumnName = "ColName"
        coldsides.DataType = System.Type.GetType("System.String")
        coldsides.MaxLength = 50
        tmpTable.Columns.Add(coldsides)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Group ID"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Client"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Product Code"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Underlying Code"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Maturity"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Call/Put"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Strike Price"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Settlement Price"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Position Quantity"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Exercise Quantity"
        tmpTable.Rows.Add(newrow)

        Call SetExportFlagTrue(sender, FormName, tmpTable, Me.tmpTable)

        frmExport.ShowDialog()

    End Sub
    ''' <summary>
    ''' Sets up the default frmExport instance for XML export. The column-name list goes into
    ''' ExpGrid with the first cell of each row set to True, so every column starts selected. The
    ''' live data table goes to NewExpGrid and tmpPassTbl, and only XMLFlag is set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Dim exportfrm As New frmExport
        Dim newrow As DataRow
        Dim tmpTable As New DataTable
        Dim I As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        Dim coldsides As New DataColumn

        coldsides = New DataColumn()
        coldsides.ColumnName = " "
        tmpTable.Columns.Add(coldsides)

        coldsides = New DataColumn()
        coldsides.ColumnName = "ColName"
        coldsides.DataType = System.Type.GetType("System.String")
        coldsides.MaxLength = 50
        tmpTable.Columns.Add(coldsides)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Group ID"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Client"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Product Code"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Underlying Code"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Maturity"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Call/Put"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Strike Price"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Settlement Price"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Position Quantity"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Exercise Quantity"
        tmpTable.Rows.Add(newrow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable
            ' Each row's first column is the blank " " column, and writing True there selects that
            ' column name for export.
            For I = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = Me.tmpTable
        End With

        frmExport.ShowDialog()

    End Sub
    ''' <summary>
    ''' Sends the exercise query and blocks in a DoEvents loop until the reply is complete, then
    ''' decodes the reply into the grid. The button stays disabled for the whole wait so a second
    ''' request cannot start while one is pending.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        Dim SendArr() As Byte
        Dim ReplyArr() As Byte, ReplyDet() As Byte, StartFlag As Boolean
        Dim Ret As Integer

        ' Old rows are cleared at once, so a failed or empty reply leaves an empty grid instead of
        ' stale data.
        tmpTable.Clear()

        btnRefresh.Enabled = False
        SendArr = GetSendArr(PacketRequestId)
        ' Tag is reset to a Button so Tag.GetType.IsArray is False until a byte array is stored in
        ' Tag during the wait. SocketRcvArr is emptied so an empty reply can be told apart
        ' afterwards.
        Tag = New Button
        SocketRcvArr = New Byte() {}
        Ret = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        ' DispatchMsg returns a count that is compared with the request length. Only a full match
        ' counts as sent, and anything else goes to the transmission error branch.
        If Ret = SendArr.Length Then


            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Option Exercise Query Sent, Waiting for Reply !")
            ExitFlag = False

            ' The loop ends only when ExitFlag becomes True. Application.DoEvents keeps the form
            ' and the message route running meanwhile. Each byte array found in Tag is appended to
            ' ReplyArr, and Tag is reset so the same chunk is not taken twice.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    ReplyDet = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not StartFlag Then
                        ReDim Preserve ReplyArr(0 To (ReplyDet.GetLength(0) - 1))
                        Array.Copy(ReplyDet, 0, ReplyArr, 0, ReplyDet.GetLength(0))
                    Else
                        ' Later chunks grow the array and copy to its old end. Example: after 100
                        ' bytes, a 36-byte chunk makes ReplyArr 136 long and is copied from offset
                        ' 100.
                        ReDim Preserve ReplyArr(0 To (ReplyArr.GetLength(0) + ReplyDet.GetLength(0) - 1))
                        Array.Copy(ReplyDet, 0, ReplyArr, ReplyArr.GetLength(0) - ReplyDet.GetLength(0), ReplyDet.GetLength(0))
                    End If
                    StartFlag = True
                End If
                Application.DoEvents()
            End While
            ' After the wait, the reply actually decoded is whatever is in SocketRcvArr. An empty
            ' array means no data came back, which is reported as processed without filling the
            ' grid.
            ReplyArr = SocketRcvArr

            StartFlag = CBool(IIf(ReplyArr.Length = 0, False, True))


            ' The reply node is removed before decoding, so later messages with this reply id are
            ' no longer collected for this request.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If StartFlag Then
                ' The status update reads the reply header and returns its result, and only a
                ' success result leads to rows being added.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Option Exercise Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' Decodes each detail record of the reply into a table row. The record count is read at header
    ''' offset 68 and decoding starts at byte 72. Product, underlying, maturity, call/put and strike
    ''' come from lookups on the 4-byte series id in the record. The other fields are read straight
    ''' from their record offsets.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr As Byte())

        Dim I As Integer, DLRows As Integer, NewRow As DataRow, coldsides As New DataColumn
        Dim Pos As Integer
        tmpTable.Rows.Clear()
        DLRows = GetDLRows(ReplyArr, FldReply.TradeCount)
        Pos = FldReply.TotSize
        For I = 1 To DLRows
            NewRow = tmpTable.NewRow
            ' The group number is prefixed with "Group0", so a value of 7 is shown as "Group07".
            NewRow.Item("GroupId") = "Group0" & GetNumber(ReplyArr, Pos + FldReplyDet.GroupId, 4)
            NewRow.Item("Client") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pos + FldReplyDet.ClientCode, 12))
            NewRow.Item("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, Pos + FldReplyDet.SeriresId, 4)))
            NewRow.Item("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, Pos + FldReplyDet.SeriresId, 4)))
            NewRow.Item("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, Pos + FldReplyDet.SeriresId, 4))
            ' Call/Put and Strike Price are only filled when the product type is "CO". For other
            ' products those cells stay empty.
            If GetProductType(GetNumber(ReplyArr, Pos + FldReplyDet.SeriresId, 4)) = "CO" Then
                NewRow.Item("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, Pos + FldReplyDet.SeriresId, 4)) = "C", "Call", "Put")
                ' The strike is divided by 100 and formatted as text with two decimals, so 50000
                ' becomes "500.00". It stays a string because the column is typed String.
                NewRow.Item("StrikePrice") = Format((GetSeriesStrikePrice(GetNumber(ReplyArr, Pos + FldReplyDet.SeriresId, 4)) / 100), "#0.00")
            End If
            ' The settlement price is stored as a whole number and scaled by 100 into the Decimal
            ' column, so 12345 becomes 123.45.
            NewRow.Item("SettPrice") = (GetNumber(ReplyArr, Pos + FldReplyDet.SettPrice, 4) / 100)
            ' Position quantity comes from the ShortPos field and exercise quantity from AllocPos.
            NewRow.Item("PosQty") = GetNumber(ReplyArr, Pos + FldReplyDet.ShortPos, 4)
            NewRow.Item("ExeQty") = GetNumber(ReplyArr, Pos + FldReplyDet.AllocPos, 4)

            tmpTable.Rows.Add(NewRow)
            ' Moves to the next 36-byte record. If the count in the header is larger than the
            ' records present, reading would run past the end of ReplyArr.
            Pos += FldReplyDet.TotSize
        Next
    End Sub
    ''' <summary>
    ''' Ends the refresh wait. Each arriving message is fetched from the route, and the flag is set
    ''' only when its type is 1605 and the 4-byte number at offset 24 equals this form's reply id.
    ''' Other messages are fetched and ignored.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim UMSArr() As Byte
        Dim Str As String
        Str = ""
        UMSArr = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(UMSArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Same setup as the XML export, but with only ExcelWithHDFlag set, for an Excel export that
    ''' includes headers. It also works on the default frmExport instance.
    ''' </summary>
    Private Sub EMnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim exportfrm As New frmExport
        Dim newrow As DataRow
        Dim tmpTable As New DataTable
        Dim I As Integer
        Dim RowRng As FarPoint.Win.Spread.Model.CellRange, ExcelFileName As String

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Header Format......."

        Dim coldsides As New DataColumn

        coldsides = New DataColumn()
        coldsides.ColumnName = " "
        tmpTable.Columns.Add(coldsides)

        coldsides = New DataColumn()
        coldsides.ColumnName = "ColName"
        coldsides.DataType = System.Type.GetType("System.String")
        coldsides.MaxLength = 50
        tmpTable.Columns.Add(coldsides)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Group ID"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Client"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Product Code"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Underlying Code"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Maturity"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Call/Put"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Strike Price"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Settlement Price"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Position Quantity"
        tmpTable.Rows.Add(newrow)

        newrow = tmpTable.NewRow
        newrow.Item("ColName") = "Exercise Quantity"
        tmpTable.Rows.Add(newrow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable
            For I = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = Me.tmpTable
        End With

        frmExport.ShowDialog()


    End Sub

    ''' <summary>
    ''' Runs the refresh automatically once the form is visible. By then Load has bound the grid and
    ''' registered the route that ends the wait.
    ''' </summary>
    Private Sub frmAssignedOptions_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Call btnRefresh_Click(sender, e)
    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        ' The print range comes from the current selection, from its anchor to its lead cell. The
        ' header uses Spread print header codes for font and alignment and shows the member and
        ' trader codes with the current date and time.
        With pi
            .ColStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadRow
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lGroup Trades Report For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' The default printopts form is recreated if a previous print closed and disposed it.
        ' Using the disposed instance would throw.
        If printopts.IsDisposed Then
            My.Forms.printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    ''' <summary>
    ''' After the grouping toggle, ConfMainGrid runs again so headers, widths and cell types are set
    ''' afresh on the grid.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub
    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub


    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid skin. It always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Me.Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        Me.lblSearch.ForeColor = clsCustColor.Label_ForeColor
        Me.lblSearch.BackColor = clsCustColor.Label_BackColor

        Me.lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        Me.lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor

        Me.llGrouping.ForeColor = clsCustColor.Link_ForeColor
        Me.llGrouping.BackColor = clsCustColor.Link_BackColor
        Me.llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        Me.llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
        Me.llGrouping.LinkColor = clsCustColor.Link_LinkColor
        Me.llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        Me.LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        Me.LinkLabel1.BackColor = clsCustColor.Link_BackColor
        Me.LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        Me.LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        Me.LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        Me.LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        Me.Label5.ForeColor = clsCustColor.Label_ForeColor
        Me.Label5.BackColor = clsCustColor.Label_BackColor

        Me.FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        Me.FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        Me.lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        Me.lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Me.Panel3.BackColor = clsCustColor.ActionBar_BackColor
        Me.btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        Me.btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        Me.BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(Me.MainGrid)
        Return True
    End Function
#End Region

End Class
