' Shows per-series margin figures in a FarPoint grid, fetched from the message bridge on demand.
' On load the form builds tmpTable, binds it through a DataView sorted by Product and SeriesId,
' and registers UMSRouteObj; when shown it runs btnRefresh_Click, which dispatches a request
' packet, waits in a DoEvents loop until ExitFlag is set, then hands the reply bytes to
' FillGridData to decode fixed-size records into rows. ExitFlag is shared by that loop, the UMS
' arrival handler, Cancel and form closing, and each of them can end the wait. Column positions in
' tmpTable, the headers in ConfMainGrid and the cMainGrid enum line up index for index, and the
' key-driven incremental search depends on that. Export, print, filter and grouping actions work
' on the same table or grid.
Partial Public Class frmMarginView

#Region "Form Level Declarations"

    ''' <summary>
    ''' Byte offsets into the reply packet header. TotSize (70) is the header length and the offset
    ''' of the first detail record; SeriesCount (68) is where Utility.GetDLRows reads the record
    ''' count in FillGridData, and PacketRepCount (18) matches the literal 18 records per packet
    ''' used there.
    ''' </summary>
    Public Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        Filler = 66
        SeriesCount = 68
        TotSize = 70
        PacketRepCount = 18
    End Enum

    ''' <summary>
    ''' Byte offsets inside one 24-byte detail record (TotSize). SeriesId and Price are read as
    ''' 4-byte numbers, every other field as a 2-byte number, so the Price field ends at offset 8
    ''' where CalculatedIM begins.
    ''' </summary>
    Public Enum FldReplyDet
        SeriesId = 0
        Price = 4
        CalculatedIM = 8
        OverridingIM = 10
        ELMPerc = 12
        AMPerc = 14
        SMPerc_Long = 16
        SMPerc_Short = 18
        OtherMarginPerc = 20
        DeliveryMarginPerc = 22
        TotSize = 24
    End Enum

    ''' <summary>
    ''' Grid column indices 0 to 16 in the same order as the columns added to tmpTable in the Load
    ''' handler; TotCols (17) is the column count. Adding a column means changing the table, this
    ''' enum and ConfMainGrid together.
    ''' </summary>
    Enum cMainGrid
        Product
        Series
        Price
        OverridingIM
        CalculatedIM
        ELMPerc
        AppliedIM
        AMPer_Long
        AMPer_Short
        SMPerc_Long
        SMPerc_Short
        DeliveryMarginPerc
        OtherMarginPerc
        Total_Long
        Total_Short
        Spread_Margin
        SeriesID
        TotCols
    End Enum

    ''' <summary>
    ''' Receives UMS messages routed by Init.MITAREN_MsgBridge; it is added to UMSRouteRegister on
    ''' load and removed on closing, so each open form gets messages only while it is alive.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' tmpTable holds the decoded rows and is cleared and refilled by each refresh; tmpTableView is
    ''' the sorted view the grid is actually bound to.
    ''' </summary>
    Private tmpTable As New DataTable, tmpTableView As New DataView
    ''' <summary>
    ''' Column that was active when the search text was last reset; MainGrid_LeaveCell compares
    ''' against it to clear lblSearch when the user moves to another column.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim tmpChange As Boolean
    Dim FormName As String = "Margin View"
    ''' <summary>
    ''' Stop signal for the wait loop in btnRefresh_Click. It is written by that loop, by
    ''' UMSRouteObj_UMSArrived, by Cancel and by FormClosing, so any of these can end a pending
    ''' query.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Request id passed to Utility.GetSendArr and DispatchMsg; PacketReplyId is the id the reply
    ''' is bound to, compared in UMSRouteObj_UMSArrived and unbound with RemoveMsgNode after the
    ''' wait.
    ''' </summary>
    Private PacketRequestId As Integer = 2401
    Private PacketReplyId As Integer = 2501

#End Region

#Region "Events"

    ''' <summary>
    ''' ExitFlag is set before Close so that a refresh still spinning in its DoEvents loop stops
    ''' instead of continuing after the form goes away.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the window position, stops any pending wait loop and unregisters the UMS route; the
    ''' removal pairs with the Add in the Load handler so no messages are routed to a closed form.
    ''' </summary>
    Private Sub frmQR_MemberOrders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Utility.getFormPosition(Me)
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub


    ''' <summary>
    ''' Restores position and colours, registers for UMS messages, then builds the 17 columns of
    ''' tmpTable. The column order must match cMainGrid and the header indices in ConfMainGrid,
    ''' because the key search maps the active grid column straight to tmpTable.Columns by index.
    ''' </summary>
    Private Sub frmQR_MemberOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utility.setFormPosition(Me)

        Me.SetColor()

        Dim tmpColumn As New DataColumn

        UMSRouteObj.RegisterUMSType(1605) ' ums type for alert replies
        ' Registration happens before the first refresh (run from the Shown handler), so reply
        ' notifications already have a route when the query is sent.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Product"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 100
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Series"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 20
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Price"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "OverridingIM"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "CalculatedIM"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)
        ' The DataColumn for ELMPerc is created here and configured on the following lines.
        tmpColumn = New DataColumn

        tmpColumn.ColumnName = "ELMPerc"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "AppliedIM"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "AMPerc_Long"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "AMPerc_Short"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "SMPerc_Long"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "SMPerc_Short"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "DeliveryMarginPerc"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "OtherMarginPerc"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Total_Long"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Total_Short"
        tmpColumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        ' Spread_Margin is a String column because FillGridData stores either a formatted number
        ' or the text N/A in it.
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Spread_Margin"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpTable.Columns.Add(tmpColumn)

        ' SeriesId is kept as a hidden sort key (width 0 in ConfMainGrid) and is dropped from
        ' exported copies.
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "SeriesId"
        tmpColumn.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)

        ' The grid binds to the view, not the table, so rows appear ordered by Product and then
        ' SeriesId whatever order FillGridData adds them in.
        tmpTableView = New DataView(tmpTable)
        tmpTableView.Sort = "Product,SeriesId"

        MainGrid.Sheets(0).DataSource = tmpTableView
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ConfMainGrid()
        LastCol = 0

        Dim tmpMainRow As DataRow

    End Sub

    ''' <summary>
    ''' Sets header text, alignment and widths on sheet 0 and disables Tab and Escape inside the
    ''' grid. It is run again after each successful refresh and after grouping is toggled, so the
    ''' headers and widths come back after the data source or layout changes.
    ''' </summary>
    Function ConfMainGrid()

        Dim ckeys As New FarPoint.Win.Spread.InputMap
        ckeys = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' Mapping Tab and Escape to SpreadActions.None while focus is inside the grid stops the
        ' grid from acting on those keys.
        ckeys.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ckeys = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ckeys.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)


        With MainGrid.Sheets(0)

            .DataAutoSizeColumns = False
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, 0).Text = "Product"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 150
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Underlying Code"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 150
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 2).Text = "Price"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).Width = 70
            .Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 3).Text = "Overriding IM"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).Width = 95
            .Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 4).Text = "Calculated IM"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).Width = 95
            .Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 5).Text = "ELM"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).Width = 70
            .Columns(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 6).Text = "Applied IM"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(6).Width = 95
            .Columns(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 7).Text = "Add. Margin Long"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(7).Width = 95
            .Columns(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 8).Text = "Add. Margin Short"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(8).Width = 95
            .Columns(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 9).Text = "Spc. Margin Long"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(9).Width = 95
            .Columns(9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 10).Text = "Spc. Margin Short"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(10).Width = 95
            .Columns(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' Column 12 is configured before column 11 here; each block addresses its column by
            ' index, so the order of the blocks does not change the result.
            .ColumnHeader.Cells(0, 12).Text = "Other Margin"
            .ColumnHeader.Cells(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(12).Width = 95
            .Columns(12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 11).Text = "Delivery Margin"
            .ColumnHeader.Cells(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(11).Width = 95
            .Columns(11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 13).Text = "Total Long"
            .ColumnHeader.Cells(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(13).Width = 95
            .Columns(13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 14).Text = "Total Short"
            .ColumnHeader.Cells(0, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(14).Width = 95
            .Columns(14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 15).Text = "Spread Margin"
            .ColumnHeader.Cells(0, 15).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(15).Width = 95
            .Columns(15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            ' SeriesID stays in the grid for sorting but gets width 0, so the user does not see
            ' it.
            .ColumnHeader.Cells(0, 16).Text = "SeriesID"
            .ColumnHeader.Cells(0, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(16).Width = 0
            .Columns(16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        End With
        ' Widths are applied again after Utility.SetGridRow, so these are the final values; column
        ' 1 ends at 95 instead of the 150 set above.
        Utility.SetGridRow(MainGrid, 0)
        MainGrid.Sheets(0).Columns(1).Width = 95
        MainGrid.Sheets(0).Columns(2).Width = 70
        MainGrid.Sheets(0).Columns(3).Width = 95
        MainGrid.Sheets(0).Columns(4).Width = 95
        MainGrid.Sheets(0).Columns(5).Width = 70
        MainGrid.Sheets(0).Columns(6).Width = 95
        MainGrid.Sheets(0).Columns(7).Width = 95
        MainGrid.Sheets(0).Columns(8).Width = 95
        MainGrid.Sheets(0).Columns(9).Width = 95
        MainGrid.Sheets(0).Columns(10).Width = 95
        MainGrid.Sheets(0).Columns(12).Width = 95
        MainGrid.Sheets(0).Columns(11).Width = 95
        MainGrid.Sheets(0).Columns(13).Width = 95
        MainGrid.Sheets(0).Columns(14).Width = 95
        MainGrid.Sheets(0).Columns(15).Width = 95
        MainGrid.Sheets(0).Columns(16).Width = 0


    End Function

    Private Sub MainGrid_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles MainGrid.CellClick

    End Sub

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown

        If e.Control = True And e.KeyCode = Keys.F Then

            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)

        End If

    End Sub

    ''' <summary>
    ''' Makes typed text match literally inside a DataTable.Select LIKE filter: the wildcard and
    ''' bracket characters are wrapped in brackets and a single quote is doubled so it cannot close
    ''' the quoted literal. Example: a*b's becomes a[*]b''s.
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
    ''' Incremental search on the active column: typed characters build up in lblSearch and the
    ''' grid's active row jumps to the first match. The active grid column index is used directly as
    ''' a tmpTable column index, which holds only while the grid columns stay in table order.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

        Dim ColName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Dim ColIndex As Integer
        Dim dataCol As Integer
        Dim dRow() As DataRow

        Select Case e.KeyChar
            ' Backspace drops the last typed character and repeats the search with the shorter
            ' text. When lblSearch is already empty, nothing happens.
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then

                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    If tmpTable.Columns(ColName).DataType.Name = "String" Then

                        ' For text columns the row is found first in tmpTable with a prefix LIKE
                        ' filter sorted ascending, and that row's full cell value is then searched
                        ' in the grid. For example, typing AB finds the alphabetically first value
                        ' starting with AB, and the grid moves to the row holding that value.
                        dRow = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")

                        If dRow.Length > 0 Then
                            ' Searches only the active column from row 0 to the last row; the row
                            ' found is returned through dataCol.
                            MainGrid.Search(0, dRow(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, dataCol, ColIndex)
                            MainGrid.Sheets(0).ActiveRowIndex = dataCol
                        End If
                    Else
                        ' Non-text columns (decimals and SeriesId) skip the table filter and
                        ' search the grid directly with the typed text; dataCol comes back as -1
                        ' when nothing matches, and the active row is then left as it is.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, dataCol, ColIndex)
                        If Not dataCol = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = dataCol
                        End If
                    End If

                End If
            Case Else
                ' The character is appended before searching. If the search then finds nothing, it
                ' is removed again, so lblSearch always holds the longest prefix that still
                ' matches.
                lblSearch.Text = lblSearch.Text + e.KeyChar
                If tmpTable.Columns(ColName).DataType.Name = "String" Then

                    dRow = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")

                    If dRow.Length > 0 Then
                        MainGrid.Search(0, dRow(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, dataCol, ColIndex)
                        MainGrid.Sheets(0).ActiveRowIndex = dataCol
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, dataCol, ColIndex)
                    If Not dataCol = -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = dataCol
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Clears the search text only when the column actually changes, so moving between rows of the
    ''' same column keeps extending the same prefix.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' Toggles auto-filter on every grid column; the link text itself records the current state, so
    ''' it must stay exactly Apply Filter or Remove Filter for the toggle to work.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for the mark and all export menu items. It builds a list of the 16 exportable
    ''' column names and a copy of tmpTable without SeriesId, which also has 16 columns, then passes
    ''' both with sender to Utility.SetExportFlagTrue so the export form can be set up for the item
    ''' that was clicked.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click

        Dim frmES As New frmExport()
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpLoadTable As New DataTable
        Dim tmpExportTbl As New DataTable

        ' The unnamed first column of tmpLoadTable sits next to ColName in each row of the list
        ' passed to the export form.
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpLoadTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpLoadTable.Columns.Add(tmpColumn)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Product"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Contract"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Price"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "OverridingIM"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "CalculatedIM"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "ELMPerc"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "AppliedIM"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "AMPerc_Long"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "AMPerc_Short"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "SMPerc_Long"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "SMPerc_Short"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "OtherMarginPerc"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Total_Long"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Total_Short"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Spread_Margin"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "DeliveryMarginPerc"
        tmpLoadTable.Rows.Add(tmpRow)

        ' Copy duplicates structure and rows, so removing SeriesId here leaves the bound tmpTable
        ' and the grid untouched.
        tmpExportTbl = tmpTable.Copy()
        tmpExportTbl.Columns.Remove("SeriesId")

        Utility.SetExportFlagTrue(sender, FormName, tmpLoadTable, tmpExportTbl)

        ' The default instance of frmExport is shown modally.
        frmExport.ShowDialog()

    End Sub


    ''' <summary>
    ''' Fills the default frmExport for XML output: its ExpGrid lists the column names with the
    ''' first cell of every row set to True, NewExpGrid and tmpPassTbl receive tmpTable itself
    ''' rather than a copy, and only XMLFlag is True.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmES As New frmExport()
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpLoadTable As New DataTable

        frmExport.lblExpDet.Text = ""

        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpLoadTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpLoadTable.Columns.Add(tmpColumn)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Group ID"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Trader"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Quantity"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Price"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Action"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Time"
        tmpLoadTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpLoadTable

            Dim tmpRowcnt As Integer
            ' Sets the first cell of each listed row to True, so every listed column starts out
            ' selected.
            For tmpRowcnt = 0 To (.ExpGrid.Sheets(0).Rows.Count - 1)
                .ExpGrid.Sheets(0).Cells(tmpRowcnt, 0).Value = True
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
    ''' Same setup as the XML handler, except that the explanatory label text differs and
    ''' ExcelWithHDFlag is the only flag set to True.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmES As New frmExport()
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpLoadTable As New DataTable

        frmExport.lblExpDet.Text = ""

        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpLoadTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpLoadTable.Columns.Add(tmpColumn)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Group ID"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Trader"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Quantity"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Price"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Action"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpLoadTable.Rows.Add(tmpRow)

        tmpRow = tmpLoadTable.NewRow
        tmpRow("ColName") = "Time"
        tmpLoadTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpLoadTable

            Dim RowCnt As Integer

            For RowCnt = 0 To (.ExpGrid.Sheets(0).Rows.Count - 1)
                .ExpGrid.Sheets(0).Cells(RowCnt, 0).Value = True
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
    ''' Sends the margin query and blocks in a DoEvents loop until ExitFlag is set, then decodes the
    ''' reply into the grid. The button is disabled for the whole query because DoEvents lets UI
    ''' events, including another click, run during the wait.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        btnRefresh.Enabled = False

        Dim SendArr() As Byte
        ' A result equal to SendArr.Length from DispatchMsg is taken as a full send; any other
        ' value reports a transmission error and skips the wait.
        SendArr = Utility.GetSendArr(PacketRequestId)

        ' Me.Tag works as a mailbox: it is reset to a non-array placeholder, and the loop below
        ' treats any byte array later found there as a new reply chunk. Init.SocketRcvArr is reset
        ' to empty before sending.
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}

        Dim RetArr As Byte()
        Dim RetVal As Integer
        RetVal = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)

        Dim ReplyArr As Byte()
        If RetVal = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Margin View Query Sent, Waiting for Reply !")

            ExitFlag = False

            Dim IsFirstTODL As Boolean = False
            ' Each pass checks the mailbox and then yields to the message pump; the loop ends only
            ' when ExitFlag is set here, by UMSRouteObj_UMSArrived, by Cancel or by closing the
            ' form.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    RetArr = Me.Tag
                    ' Resetting Tag right after taking the chunk stops the same array from being
                    ' appended twice on the next pass.
                    Me.Tag = New Button
                    If Not IsFirstTODL Then
                        ' The first chunk sizes ReplyArr to its own length; later chunks grow it
                        ' and copy to the old end. Example: a 502-byte chunk followed by a 70-byte
                        ' one gives a 572-byte array with the second chunk copied from offset 502.
                        ReDim Preserve ReplyArr(RetArr.GetLength(0) - 1)
                        System.Array.Copy(RetArr, 0, ReplyArr, 0, RetArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + RetArr.GetLength(0) - 1)
                        System.Array.Copy(RetArr, 0, ReplyArr, ReplyArr.GetLength(0) - RetArr.GetLength(0), RetArr.GetLength(0))
                    End If

                    IsFirstTODL = True

                    ' The test is on the accumulated length, so this branch stops the loop only
                    ' when the total received is exactly one header's size (70 bytes,
                    ' FldReply.TotSize).
                    If Not ReplyArr.GetLength(0) = 70 Then   'Checking for last Packet
                    Else
                        ExitFlag = True   'last packet Received
                    End If

                End If
                Application.DoEvents()
            End While

            ' The bytes decoded from here on come from Init.SocketRcvArr. An empty array leads to
            ' the plain success message and leaves the grid unchanged.
            ReplyArr = Init.SocketRcvArr

            IsFirstTODL = IIf(ReplyArr.Length = 0, False, True)

            'Remove Msg Binding to the Control
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)


            If IsFirstTODL Then
                ' The grid is refilled and reconfigured only when Utility.UpdateFBStatus reports
                ' success for the reply bytes.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                    ConfMainGrid()
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Margin View Query Processed!")
            End If
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' Decodes the reply into tmpTable. The first record starts after the 70-byte header, records
    ''' are 24 bytes each, and after every 18th record the offset jumps to the start of the next
    ''' packet, past its header. Money fields arrive as integers in hundredths, so a raw 12345
    ''' becomes 123.45.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim tmpColumn As New DataColumn, NoofRows As Integer, tmpMainRow As DataRow
        Dim i As Integer, j As Integer

        tmpTable.Rows.Clear()

        ' 502 equals 70 + 18 × 24, one header plus a full packet of records. The record count
        ' actually used comes from Utility.GetDLRows, read at offset 68 (FldReply.SeriesCount).
        Dim SeriesSize As Integer = 502 'Default Size
        NoofRows = Math.Ceiling(ReplyArr.GetLength(0) / SeriesSize)
        Dim DLSize As Integer = ((ReplyArr.GetLength(0) - (NoofRows * 70)) / 24)    'Depedent Table Loop
        NoofRows = Utility.GetDLRows(ReplyArr, FldReply.SeriesCount)

        Dim byteCnt As Integer = FldReply.TotSize
        Dim tmpProdCode As String
        For i = 1 To NoofRows

            tmpMainRow = tmpTable.NewRow
            ' Product and Series names are looked up from the 4-byte series id through Utility
            ' helpers, and that id is read again further down for the hidden SeriesId column.
            tmpMainRow("Product") = Utility.GetProductName(Utility.GetProductIdfromSeriesId(Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.SeriesId, 4)))
            tmpMainRow("Series") = Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.SeriesId, 4))
            tmpMainRow("Price") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.Price, 4) / 100
            tmpMainRow("OverridingIM") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.OverridingIM, 2) / 100
            tmpMainRow("CalculatedIM") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.CalculatedIM, 2) / 100
            tmpMainRow("ELMPerc") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.ELMPerc, 2) / 100
            ' Applied IM is the larger of overriding and calculated IM plus ELM; on a tie the
            ' calculated value is used. Example: overriding 10.00, calculated 12.50, ELM 3.00
            ' gives 15.50.
            If tmpMainRow("OverridingIM") > tmpMainRow("CalculatedIM") Then
                tmpMainRow("AppliedIM") = tmpMainRow("OverridingIM") + tmpMainRow("ELMPerc")
            Else
                tmpMainRow("AppliedIM") = tmpMainRow("CalculatedIM") + tmpMainRow("ELMPerc")
            End If
            ' Long and short additional margin both come from the single AMPerc field, so the two
            ' columns always hold the same value.
            tmpMainRow("AMPerc_Long") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.AMPerc, 2) / 100
            tmpMainRow("AMPerc_Short") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.AMPerc, 2) / 100
            tmpMainRow("SMPerc_Long") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.SMPerc_Long, 2) / 100
            tmpMainRow("SMPerc_Short") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.SMPerc_Short, 2) / 100
            tmpMainRow("OtherMarginPerc") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.OtherMarginPerc, 2) / 100
            tmpMainRow("DeliveryMarginPerc") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.DeliveryMarginPerc, 2) / 100
            ' Totals add the side-specific special margin to applied IM plus additional margin.
            ' Example: 15.50 + 5.00 + 1.00 = 21.50 long.
            tmpMainRow("Total_Long") = tmpMainRow("AppliedIM") + tmpMainRow("AMPerc_Long") + tmpMainRow("SMPerc_Long")
            tmpMainRow("Total_Short") = tmpMainRow("AppliedIM") + tmpMainRow("AMPerc_Short") + tmpMainRow("SMPerc_Short")

            ' Spread margin is a quarter of the larger IM plus ELM. Example: calculated 12.00, ELM
            ' 3.00 gives 6.00; it is stored as text because the column is a String.
            If tmpMainRow("OverridingIM") > tmpMainRow("CalculatedIM") Then
                tmpMainRow("Spread_Margin") = (tmpMainRow("OverridingIM") / 4) + tmpMainRow("ELMPerc")
            Else
                tmpMainRow("Spread_Margin") = (tmpMainRow("CalculatedIM") / 4) + tmpMainRow("ELMPerc")
            End If
            tmpMainRow("SeriesId") = Utility.GetNumber(ReplyArr, byteCnt + FldReplyDet.SeriesId, 4)

            ' With no delivery margin, the spread text is reformatted to two decimals (6 becomes
            ' 6.00). Otherwise the delivery margin is added to both totals and the spread is shown
            ' as N/A.
            If tmpMainRow("DeliveryMarginPerc") = 0 Then
                tmpMainRow("Spread_Margin") = Val(tmpMainRow("Spread_Margin")).ToString("#######0.00")
            Else
                tmpMainRow("Total_Long") = tmpMainRow("Total_Long") + tmpMainRow("DeliveryMarginPerc")
                tmpMainRow("Total_Short") = tmpMainRow("Total_Short") + tmpMainRow("DeliveryMarginPerc")
                tmpMainRow("Spread_Margin") = "N/A"
            End If

            ' Rows whose series lookup returns an empty code are not added, but the byte offset
            ' still advances below, so the records that follow stay aligned.
            If tmpMainRow("Series") <> "" Then
                tmpTable.Rows.Add(tmpMainRow)
            End If

            ' Example: record 1 is read at 70, record 2 at 94 and record 18 at 478. After record
            ' 18 the offset becomes Init.RepPacketSize + 70, the first record of the second
            ' packet.
            byteCnt = byteCnt + FldReplyDet.TotSize
            If i Mod 18 = 0 Then
                byteCnt = ((i / 18) * Init.RepPacketSize) + 70
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fetch is called for every message type, so the route's message is consumed even when it is
    ''' ignored. A type 1605 message carrying PacketReplyId as the 4-byte number at offset 24 ends
    ''' the refresh wait loop.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyArr() As Byte, strMessage As String = ""
        ReplyArr = UMSRouteObj.Fetch()


        If UMSType = 1605 And Utility.GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True

        End If
    End Sub


    ''' <summary>
    ''' Runs one refresh as soon as the form is first displayed, so the grid fills without a click;
    ''' at that point UMSRouteObj is already registered.
    ''' </summary>
    Private Sub frmQR_MemberOrders_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        btnRefresh_Click(sender, e)

    End Sub
#End Region

    ''' <summary>
    ''' Passes the current selection's anchor and lead cells as the print range and builds a report
    ''' header from the member and trader codes and the current date and time. The header is stored
    ''' in Init.RepHeaderStr and the print options form is recreated if it has been disposed.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal Sender As Object, ByVal E As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadRow
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lMargin View Report For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = Init.RepHeaderStr
        End With
        If printopts.IsDisposed = True Then printopts = New printopts

        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Writes a text dump of RepArr for inspection: each line gives the 1-based position, the
    ''' single character at that byte, and the 2-byte and 4-byte numbers starting there. The dump
    ''' replaces any existing MemOrd.txt under Init.PathStr.
    ''' </summary>
    Function GetInfo1(ByVal RepArr() As Byte)
        Dim tmpi As Integer
        Dim tmpstr As String
        Dim tmpstr1 As New System.Text.StringBuilder
        On Error GoTo L0
        ' Stopping at Length - 5 keeps the 4-byte read starting at tmpi inside the array.
        For tmpi = 0 To RepArr.Length - 5
            tmpstr = (tmpi + 1).ToString & "-" & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(RepArr, tmpi, 1)) & "-" & Utility.GetNumber(RepArr, tmpi, 2).ToString & "-" & Utility.GetNumber(RepArr, tmpi, 4).ToString & vbCrLf
            tmpstr1.Append(tmpstr)
        Next

L0:
        Resume Next

        My.Computer.FileSystem.WriteAllText(Init.PathStr + "\MemOrd.txt", tmpstr1.ToString, False)
    End Function

    ''' <summary>
    ''' Grouping changes the grid layout, so ConfMainGrid runs afterwards to restore the header text
    ''' and column widths.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        Me.ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Reapplies the chosen grouping policy to the grid whenever the selection in the combo box
    ''' changes.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared clsCustColor theme to the panels, labels, links, buttons and grid skin;
    ''' it always returns True.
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
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function

End Class
