''' <summary>
''' Shows and edits per-product buy and sell market-lot limits for the group in GroupId, exchanging
''' request and reply packets through Init.MITAREN_MsgBridge. When the form is shown, QuerySettings
''' sends a query and pumps DoEvents until reply bytes arrive or ExitFlag is set; FillGridData then
''' decodes the rows into tmpTable, which is bound to MainGrid. Add, Update and Delete each stage a
''' record in tProdId, tProdCode, tBuyLot and tSellLot and set ModiFlag to 1, 2 or 3.
''' SetAdminSettings packs that record with an 'A', 'U' or 'D' flag byte and, on a zero reply code,
''' calls QuerySettings again to refresh the grid. Four bytes of 255 stand for the "ALL" product or
''' an "Unlimited" lot, both when sending and when decoding.
''' </summary>
Public Class frmAdminSettings

    ''' <summary>
    ''' Byte offsets in the query reply header. Detail rows start at TotSize (76), the row count
    ''' sits at offset 74, and each reply packet holds up to PacketRepCount (27) rows.
    ''' </summary>
    Enum FldReply As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        GroupId = 66
        RowCount = 74
        TotSize = 76
        PacketRepCount = 27
    End Enum
    ''' <summary>
    ''' Offsets inside one detail row, with TotSize (16) as the row stride. For example, the second
    ''' row's BuyQty is at 76 + 16 + 8 = 100.
    ''' </summary>
    Enum FldReplyDet As Integer
        ProductId = 0
        GroupId = 4
        BuyQty = 8
        SellQty = 12
        TotSize = 16
    End Enum
    Enum FldSetQuertyReply As Integer
        MsgType = 4
        MsgTag = 8
        ReplyCode = 12
        ReplyText = 16
        MemberCode = 56
        TraderCode = 63
        TotalSize = 70
    End Enum
    Enum FldSetQueryRqst As Integer
        MsgType = 4
        MsgTag = 8
        GroupId = 12
        ProductId = 16
        BuyQty = 20
        SellQty = 24
        Flag = 28
        TotalSize = 25
    End Enum

    Enum UFldReply As Integer
        MsgType = 4
        MsgTag = 8
        GroupId = 12
        ProductId = 16
        BuyQty = 20
        SellQty = 24
        Flag = 28
        RowCount = 29
        TotSize = 78
        PacketRepCount = 27
    End Enum
    Enum UFldReplyDet As Integer
        ProductId = 0
        GroupId = 4
        BuyQty = 8
        SellQty = 12
        TotSize = 16
    End Enum

    ''' <summary>
    ''' Column indexes of MainGrid. They must keep the same order as the tmpTable columns built in
    ''' Load, because the grid is bound to that table and is addressed by index.
    ''' </summary>
    Enum cMainGrid As Integer
        ProdCode = 0
        BuyMktLot
        SellMktLot
        ProductId
        TotCols
    End Enum

    ''' <summary>
    ''' Registered for message type 1605 in Load and removed in FormClosing. Its handler ends the
    ''' QuerySettings wait.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Second route for the same message type. Its handler reacts only to SetAdminQueryReply and
    ''' ends the SetAdminSettings wait.
    ''' </summary>
    Public WithEvents SetUMSRouteObj As New UMSRoute

    ''' <summary>
    ''' GroupId is written into the first four payload bytes of both the query and the set request.
    ''' </summary>
    Public QueryGroup, GroupId As Integer

    ''' <summary>
    ''' Data source of MainGrid. FillGridData rebuilds its rows, the incremental search filters on
    ''' it, and the export menu passes it along.
    ''' </summary>
    Private tmpTable As DataTable
    ''' <summary>
    ''' Column that the incremental search prefix in lblSearch belongs to. A move to another column
    ''' clears the prefix.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    Private FormName As String = "Admin Settings"
    Private tmpChange As Boolean
    ''' <summary>
    ''' Shared stop signal. Both wait loops poll it, both route handlers set it, and closing the
    ''' form sets it so that a pending wait can end.
    ''' </summary>
    Private ExitFlag As Boolean


    ''' <summary>
    ''' Staged record for SetAdminSettings. A product id of 255 means ALL, and a lot of "U" means
    ''' unlimited.
    ''' </summary>
    Private tProdId As Integer
    Private tProdCode, tBuyLot, tSellLot As String
    ''' <summary>
    ''' Data source of cmbProdCode, refilled in place by FillcmbProd.
    ''' </summary>
    Private ProdTbl As DataTable
    ''' <summary>
    ''' Type-ahead prefix for cmbProdCode, reset whenever the combo gains focus.
    ''' </summary>
    Private FindStr As String = ""
    Private PassPacketReplyId As Integer
    ''' <summary>
    ''' Request and reply ids passed to DispatchMsg. The route handlers compare the reply ids with
    ''' bytes 24 to 27 of each incoming message.
    ''' </summary>
    Private PacketRequestId As Integer = 1478
    Private PacketReplyId As Integer = 1578
    Private SetAdminQueryRequest As Integer = 1479
    Private SetAdminQueryReply As Integer = 1579
    ''' <summary>
    ''' Edit state: 0 idle, 1 add, 2 update, 3 delete. SetAdminSettings uses it to choose the flag
    ''' byte and the button to lock while it waits.
    ''' </summary>
    Private ModiFlag As Byte = 0
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmAdminSettings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Set before unregistering so that a QuerySettings or SetAdminSettings loop still pumping
        ' DoEvents falls out instead of waiting on.
        ExitFlag = True
        ' Undoes the two registrations made in Load.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(SetUMSRouteObj)
    End Sub


    Private Sub frmAdminSettings_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case (e.KeyCode)
			' In idle state, Escape closes the form. During an add or update it abandons the edit
			' without sending anything and restores the idle buttons. Typed values stay in the
			' boxes until Empty runs next.
			Case Keys.Escape
				If ModiFlag = 0 Then
					btnCancel_Click(sender, New System.EventArgs)
				Else
					btnAdd.Text = "&Add"
					btnAdd.Enabled = True
					BtnUpdate.Text = "&Update"
					BtnUpdate.Enabled = True
					btnDel.Enabled = True
					btnCancel.Enabled = True
					cmbProdCode.Enabled = False
					txtBuyMktLot.Enabled = False
					txtSellMktLot.Enabled = False
					GrpAllow.Enabled = False
					ModiFlag = 0
					MainGrid.Focus()
				End If
			' Insert calls btnAdd_Click. While the button reads "Submit", that call submits the
			' pending add rather than starting a new one.
			Case Keys.Insert
				If btnAdd.Enabled Then
					btnAdd_Click(sender, New System.EventArgs)
				End If
			Case Else
				Exit Sub
		End Select
    End Sub

    ''' <summary>
    ''' Builds tmpTable and ProdTbl, binds the grid and sets the buttons. The route objects are
    ''' registered here so they are in place before the Shown handler sends the first query.
    ''' </summary>
    Private Sub frmAdminSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DtCol As New DataColumn
        SetColor()

        ' Both routes listen for the same type. The id in the reply tells them apart.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        SetUMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(SetUMSRouteObj)

        ' The columns are added in cMainGrid order, so grid column n and table column n match.
        ' MainGrid_KeyPress relies on this.
        tmpTable = New DataTable

        DtCol = New DataColumn
        DtCol.ColumnName = "ProdCode"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 30
        tmpTable.Columns.Add(DtCol)

        ' The lot columns are strings, so one column can hold both numbers and "Unlimited".
        ' ProductId is Int32 and holds 255 for the ALL row.
        DtCol = New DataColumn
        DtCol.ColumnName = "BuyMktLot"
        DtCol.DataType = System.Type.GetType("System.String")
        tmpTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "SellMktLot"
        DtCol.DataType = System.Type.GetType("System.String")
        tmpTable.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ProductId"
        DtCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(DtCol)

        MainGrid.Sheets(0).DataSource = tmpTable
        ' Turns on auto-sort for every column and sorts by product code.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ' Runs after binding so the columns it styles exist.
        ConfMainGrid()
        LastCol = 0

        ProdTbl = New DataTable

        DtCol = New DataColumn
        DtCol.ColumnName = "ProdCode"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 30
        ProdTbl.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ProdId"
        DtCol.DataType = System.Type.GetType("System.Int32")
        ProdTbl.Columns.Add(DtCol)

        Dim NewRow As DataRow
        Empty()

        btnAdd.Text = "&Add"
        ' If Init.GrpAdminFlag is "N", Add, Update and Delete stay disabled; Close is enabled
        ' either way.
        btnAdd.Enabled = IIf(Init.GrpAdminFlag.Equals("N"), False, True)

        BtnUpdate.Text = "&Update"
        BtnUpdate.Enabled = IIf(Init.GrpAdminFlag.Equals("N"), False, True)

        btnDel.Text = "&Delete"
        btnDel.Enabled = IIf(Init.GrpAdminFlag.Equals("N"), False, True)

        btnCancel.Text = "&Close"
        btnCancel.Enabled = True
    End Sub
    ''' <summary>
    ''' Resets the editor to "Both" with blank lots and disables the inputs. Checking OptBoth can
    ''' fire its handler, which enables both text boxes, so the disabling lines must come after it.
    ''' </summary>
    Public Function Empty()
        OptBoth.Checked = True
        OptBuy.Checked = False
        OptSell.Checked = False
        txtBuyMktLot.Text = ""
        txtSellMktLot.Text = ""
        cmbProdCode.Text = " "
        cmbProdCode.Enabled = False
        txtBuyMktLot.Enabled = False
        txtSellMktLot.Enabled = False
        GrpAllow.Enabled = False
    End Function

    ''' <summary>
    ''' Builds the product list for the combo. An "ALL" entry (id 255) is added only when the grid
    ''' has no "ALL" row yet, followed by every Init.ProdArr entry whose code is not blank. For
    ''' example, grid rows "ALL" and "X" leave "ALL" out of the list.
    ''' </summary>
    Public Function FillcmbProd()
        Dim I As Integer
        Dim TmpProdTbl As New DataTable
        Dim ProdRow As DataRow
        Dim foundRows() As DataRow
        Dim AllFlag As Boolean = True

        With MainGrid.Sheets(0)
            For I = 0 To .Rows.Count - 1
                If .Cells(I, 0).Text = "ALL" Then
                    AllFlag = False
                    Exit For
                End If
            Next I
        End With

        ' Clone copies only the schema, so TmpProdTbl starts empty.
        TmpProdTbl = ProdTbl.Clone()
        TmpProdTbl.Rows.Clear()

        If AllFlag Then
            ProdRow = TmpProdTbl.NewRow
            ProdRow.Item("ProdCode") = "ALL"
            ProdRow.Item("ProdId") = 255
            TmpProdTbl.Rows.Add(ProdRow)
        End If
        For I = 0 To Init.ProdArr.Length - 1
            If Not Trim(Init.ProdArr(I).ProdCode) = "" Then
                ProdRow = TmpProdTbl.NewRow
                ProdRow.Item("ProdCode") = Init.ProdArr(I).ProdCode
                ProdRow.Item("ProdId") = Init.ProdArr(I).ProdId
                TmpProdTbl.Rows.Add(ProdRow)
            End If

        Next

        ' ProdTbl is cleared and refilled rather than replaced, then bound again below.
        ProdTbl.Rows.Clear()
        ' An empty filter with sort "ProdCode" returns every row ordered by code, so "ALL" is
        ' placed alphabetically among the products.
        foundRows = TmpProdTbl.Select("", "ProdCode")

        For I = 0 To foundRows.Length - 1
            ProdRow = ProdTbl.NewRow
            ProdRow.Item("ProdCode") = foundRows(I).Item("ProdCode")
            ProdRow.Item("ProdId") = foundRows(I).Item("ProdId")
            ProdTbl.Rows.Add(ProdRow)
        Next I

        ' ValueMember makes SelectedValue return ProdId, which the add Submit step reads into
        ' tProdId.
        cmbProdCode.DataSource = ProdTbl
        cmbProdCode.DisplayMember = "ProdCode"
        cmbProdCode.ValueMember = "ProdId"
    End Function
    ''' <summary>
    ''' Sets the header texts, alignment and widths, hides ProductId and locks the visible columns
    ''' so the grid is read-only. It is re-applied after each refill and after grouping changes.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim NumCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim NumCellBQty As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim MyMap As New FarPoint.Win.Spread.InputMap
        MyMap = Me.MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' Mapping Tab to no action stops the grid from handling Tab while it or a child has focus.
        MyMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        NumCell.DecimalPlaces = 2
        NumCellBQty.DecimalPlaces = 2

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.ProdCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProdCode).Width = 100
            .Columns(cMainGrid.ProdCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.BuyMktLot).Text = "Buy Market Lot"
            .ColumnHeader.Cells(0, cMainGrid.BuyMktLot).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.BuyMktLot).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyMktLot).Width = 100
            .Columns(cMainGrid.BuyMktLot).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SellMktLot).Text = "Sell Market Lot"
            .ColumnHeader.Cells(0, cMainGrid.SellMktLot).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.SellMktLot).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellMktLot).Width = 100
            .Columns(cMainGrid.SellMktLot).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductId).Text = "ProductId"
            .ColumnHeader.Cells(0, cMainGrid.ProductId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductId).Width = 100
            .Columns(cMainGrid.ProductId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Hidden but kept: Update and Delete read the product id from this column on the
            ' active row.
            .Columns(cMainGrid.ProductId).Visible = False
        End With

        Utility.SetGridRow(Me.MainGrid, 0)

        Me.MainGrid.Sheets(0).Columns(0).Locked = True
        Me.MainGrid.Sheets(0).Columns(1).Locked = True
        Me.MainGrid.Sheets(0).Columns(2).Locked = True
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub

    ''' <summary>
    ''' Makes typed text match literally inside a DataTable.Select LIKE pattern. [, ], * and % are
    ''' wrapped in brackets and a quote is doubled. For example, A*B' becomes A[*]B''.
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

    ''' <summary>
    ''' Incremental search in the active column, with lblSearch as the typed prefix. For a string
    ''' column, the first row in ascending order that matches prefix* gives the exact value to find
    ''' in the grid. Other columns are searched for the prefix text directly. A key that matches
    ''' nothing is removed again, so the label keeps only a matching prefix.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim ToRow, ToCol As Integer

        ' The grid's active column index is used on tmpTable, which holds because both share the
        ' cMainGrid order.
        Dim FilterCol As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Dim foundRows As DataRow()

        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(FilterCol).DataType.Name = "String" Then
                        ' After Backspace, an empty label gives the pattern "*", which matches
                        ' every row and jumps to the first one in sort order.
                        foundRows = tmpTable.Select(FilterCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", FilterCol & " Asc")
                        If foundRows.Length > 0 Then
                            ' The search covers rows 0 to the last row, within the active column
                            ' only, and returns the found row in ToRow.
                            MainGrid.Search(0, foundRows(0).Item(FilterCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ToRow, ToCol)
                            MainGrid.Sheets(0).ActiveRowIndex = ToRow
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ToRow, ToCol)
                        ' A ToRow of -1 means no cell matched, so the active row stays as it is.
                        If Not ToRow = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = ToRow
                        End If
                    End If
                End If
                Exit Sub
            Case Else
                lblSearch.Text = lblSearch.Text & CStr(e.KeyChar)
                If tmpTable.Columns(FilterCol).DataType.Name = "String" Then
                    ' Example: with rows "ABC" and "ABD", typing "AB" selects the "ABC" row.
                    ' Typing "Z" next finds nothing, and the label goes back to "AB".
                    foundRows = tmpTable.Select(FilterCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", FilterCol & " Asc")
                    If foundRows.Length > 0 Then
                        MainGrid.Search(0, foundRows(0).Item(FilterCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ToRow, ToCol)
                        MainGrid.Sheets(0).ActiveRowIndex = ToRow
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ToRow, ToCol)
                    If Not ToRow = -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = ToRow
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' The prefix belongs to one column, so moving to a different column starts a new search.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text holds the filter state. Each click flips both the text and auto-filter on
        ' every column.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub


    ''' <summary>
    ''' Handles all six export menu items. It builds a two-column list of column names, with the
    ''' first column left empty. The clicked item is passed as sender, together with FormName, that
    ''' list and tmpTable, to Utility.SetExportFlagTrue, and then the default frmExport instance is
    ''' shown.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, _
            ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frmobj As New frmExport
        Dim DtCol As New DataColumn
        Dim NewRow As DataRow
        Dim ExpTbl As New DataTable

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        ExpTbl.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        ExpTbl.Columns.Add(DtCol)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "Session"
        ExpTbl.Rows.Add(NewRow)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "Start Time"
        ExpTbl.Rows.Add(NewRow)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "End Time"
        ExpTbl.Rows.Add(NewRow)

        Utility.SetExportFlagTrue(sender, FormName, ExpTbl, tmpTable)
        frmExport.ShowDialog()
    End Sub
    ''' <summary>
    ''' Fills the default frmExport directly: every ExpGrid row is ticked through column 0, tmpTable
    ''' is the data, and only XMLFlag is set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmobj As New frmExport
        Dim DtCol As New DataColumn
        Dim NewRow As DataRow
        Dim ExpTbl As New DataTable
        Dim I As Integer
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        ExpTbl.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        ExpTbl.Columns.Add(DtCol)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "Session"
        ExpTbl.Rows.Add(NewRow)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "Start Time"
        ExpTbl.Rows.Add(NewRow)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "End Time"
        ExpTbl.Rows.Add(NewRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTbl
            For I = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next I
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
    ''' Same setup as the XML variant, with ExcelWithHDFlag as the only format flag set.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmobj As New frmExport
        Dim DtCol As New DataColumn
        Dim NewRow As DataRow
        Dim ExpTbl As New DataTable
        Dim I As Integer
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        DtCol = New DataColumn
        DtCol.ColumnName = " "
        ExpTbl.Columns.Add(DtCol)

        DtCol = New DataColumn
        DtCol.ColumnName = "ColName"
        DtCol.DataType = System.Type.GetType("System.String")
        DtCol.MaxLength = 50
        ExpTbl.Columns.Add(DtCol)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "Session"
        ExpTbl.Rows.Add(NewRow)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "Start Time"
        ExpTbl.Rows.Add(NewRow)

        NewRow = ExpTbl.NewRow
        NewRow("ColName") = "End Time"
        ExpTbl.Rows.Add(NewRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTbl
            For I = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next I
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
    ''' Two-state button. While it reads "&amp;Add", a click opens an empty editor with a fresh
    ''' product list. While it reads "Submit", a click stages the record and sends it. Staging is
    ''' cleared on every click so values from an earlier operation are not sent.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        tProdId = 0
        tProdCode = ""
        tBuyLot = ""
        tSellLot = ""

        If btnAdd.Text = "&Add" Then
            ModiFlag = 1
            btnAdd.Text = "Submit"
            BtnUpdate.Enabled = False
            btnDel.Enabled = False
            Empty()
            FillcmbProd()
            cmbProdCode.Enabled = True
            txtBuyMktLot.Enabled = True
            txtSellMktLot.Enabled = True
            GrpAllow.Enabled = True
            cmbProdCode.Focus()
        ElseIf btnAdd.Text = "Submit" Then
            tProdCode = cmbProdCode.Text
            ' SelectedValue is the ProdId. With nothing selected it converts to 0, which the check
            ' below rejects.
            tProdId = cmbProdCode.SelectedValue

            If tProdCode = "" Or tProdId = 0 Then
                MsgBox("Please Select Product.")
                cmbProdCode.Focus()
                Exit Sub
            End If
            Dim newRow As DataRow = tmpTable.NewRow()

            newRow("ProdCode") = cmbProdCode.Text

            ' A blank box means unlimited and is staged as "U". Otherwise Val keeps the leading
            ' number, so "10abc" is staged as "10".
            If txtBuyMktLot.Text = "" Then
                newRow("BuyMktLot") = "Unlimited"
                tBuyLot = "U"
            Else
                newRow("BuyMktLot") = txtBuyMktLot.Text
                tBuyLot = Val(txtBuyMktLot.Text)
            End If

            If txtSellMktLot.Text = "" Then
                newRow("SellMktLot") = "Unlimited"
                tSellLot = "U"
            Else
                newRow("SellMktLot") = txtSellMktLot.Text
                tSellLot = Val(txtSellMktLot.Text)
            End If

            ' ModiFlag is still 1 here, which makes SetAdminSettings send 'A'. It is reset only
            ' after the call returns.
            Call SetAdminSettings()
            ' The form returns to idle whether or not the request succeeded. On success the grid
            ' is refreshed by the QuerySettings call inside SetAdminSettings.
            btnAdd.Text = "&Add"
            BtnUpdate.Enabled = True
            btnDel.Enabled = True
            Call Empty()

            ModiFlag = 0
        End If
    End Sub
    ''' <summary>
    ''' Sends the group query, then gathers the reply. It needs UMSRouteObj registered and Me.Tag
    ''' free for its marker.
    ''' </summary>
    Private Sub QuerySettings()

		Dim SndArr(-1) As Byte
		Dim TmpSndArr(-1) As Byte
		Dim TmpArr(-1) As Byte
		Dim ReplyArr(-1) As Byte

        PassPacketReplyId = PacketReplyId
		SndArr = Utility.GetSendArr(PacketRequestId)
        TmpArr = Utility.GetInt2ByteArr(GroupId)

        ' GroupId fills the first four payload bytes after Init.cSendArrOffset.
        System.Array.Copy(TmpArr, 0, SndArr, Init.cSendArrOffset + 0, 4)

        ' A Button in Tag marks "nothing received". The loop below waits for Tag to be replaced by
        ' a byte array.
        Dim tBtn As New Button
        Me.Tag = tBtn
        ' Cleared before dispatch so that, after the wait, Init.SocketRcvArr holds only this
        ' query's data. An empty array means no rows.
        Init.SocketRcvArr = New Byte(-1) {}
        ' A return value equal to the packet length counts as sent. Anything else is reported as a
        ' transmission error and there is no wait.
        If Init.MITAREN_MsgBridge.DispatchMsg(SndArr, PacketRequestId, PacketReplyId, Me, False, True) = SndArr.Length Then
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Admin Settings Query Sent, Waiting for Reply !")
            Dim NextPktFlag As Boolean = False
            ExitFlag = False

            ' Each byte array found in Tag is appended to ReplyArr, and Tag is reset to a Button
            ' to catch the next one. The loop ends when ReplyArr reaches 76 bytes (one 40-byte
            ' chunk and one 36-byte chunk, for example) or when ExitFlag is set.
            While Not ExitFlag
                If Me.Tag.GetType().IsArray Then
                    TmpArr = Me.Tag
                    Me.Tag = New Button
                    If Not NextPktFlag Then
                        ReDim Preserve ReplyArr(TmpArr.GetLength(0) - 1)
                        Array.Copy(TmpArr, 0, ReplyArr, 0, TmpArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + TmpArr.GetLength(0) - 1)
                        Array.Copy(TmpArr, 0, ReplyArr, (ReplyArr.GetLength(0) - TmpArr.GetLength(0)), TmpArr.GetLength(0))
                    End If
                    NextPktFlag = True
                    If ReplyArr.GetLength(0) = FldReply.TotSize Then
                        ExitFlag = True
                    End If
                End If
                ' DoEvents keeps the form responsive and lets the handlers that change Tag or
                ' ExitFlag run. Other controls can also fire during the wait.
                Application.DoEvents()
            End While
            ' Rows are decoded from Init.SocketRcvArr, not from the bytes gathered in the loop.
            TmpSndArr = Init.SocketRcvArr
            Dim rowsReceived As Boolean = IIf(TmpSndArr.Length = 0, False, True)

            ' Drops the pending reply id now that the wait is over.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If rowsReceived Then
                ' The grid is refilled only when the reply status is Success. Otherwise the
                ' previous rows stay on screen.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, TmpSndArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(TmpSndArr)
                    ConfMainGrid()
                End If
            Else
                ' No data means the group has no settings, so the grid is emptied and the query
                ' reported as processed.
                tmpTable.Rows.Clear()
                Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Admin Settings Query Processed!")
            End If
        Else
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

	''' <summary>
	''' Decodes the reply into tmpTable rows. The row count is read at offset 74, and rows start at
	''' byte 76 with a 16-byte stride.
	''' </summary>
	Private Sub FillGridData(ByRef ReplyArr() As Byte)
		Dim I, DLRows, J, K As Integer
		Dim LastRow As Integer
		Dim DtCol As DataColumn
		Dim NewRow As DataRow
		Dim tmpProdId As Integer

		DtCol = New DataColumn
		tmpTable.Rows.Clear()

		DLRows = Utility.GetDLRows(ReplyArr, FldReply.RowCount)

		K = FldReply.TotSize
		For I = 1 To DLRows
			NewRow = tmpTable.NewRow
			' Four 255 bytes in the product field mean the ALL row, stored with product id 255.
			If Utility.AreAll255(ReplyArr, K + FldReplyDet.ProductId, 4) Then
				NewRow.Item("ProdCode") = "ALL"
				NewRow.Item("ProductId") = 255
			Else
                ' Other ids are shown by name through GetProductName, and the numeric id is kept
                ' in the hidden column.
                NewRow.Item("ProdCode") = Utility.GetProductName(Utility.GetNumber(ReplyArr, K + FldReplyDet.ProductId, 4))
                NewRow.Item("ProductId") = Utility.GetNumber(ReplyArr, K + FldReplyDet.ProductId, 4)
            End If
			' Four 255 bytes in a lot field mean "Unlimited". Any other value is stored as its
			' number in the string column.
			If Utility.AreAll255(ReplyArr, K + FldReplyDet.BuyQty, 4) Then
				NewRow.Item("BuyMktLot") = "Unlimited"
			Else
                NewRow.Item("BuyMktLot") = Utility.GetNumber(ReplyArr, K + FldReplyDet.BuyQty, 4)
            End If
			If Utility.AreAll255(ReplyArr, K + FldReplyDet.SellQty, 4) Then
				NewRow.Item("SellMktLot") = "Unlimited"
			Else
                NewRow.Item("SellMktLot") = Utility.GetNumber(ReplyArr, K + FldReplyDet.SellQty, 4)
            End If
			tmpTable.Rows.Add(NewRow)
			K = K + FldReplyDet.TotSize
			If I Mod FldReply.PacketRepCount = 0 Then
				K = CInt(I / FldReply.PacketRepCount * Init.RepPacketSize + FldReply.TotSize)
			End If
		Next I

	End Sub
    ''' <summary>
    ''' Ends the QuerySettings wait when the message carries PacketReplyId at bytes 24 to 27.
    ''' ExitFlag is also read by the SetAdminSettings wait.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyArr(-1) As Byte
        Dim ReplyStr As String = ""

		ReplyArr = UMSRouteObj.Fetch
		If UMSType = 1605 And Utility.GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
			ExitFlag = True

		End If
	End Sub
    ''' <summary>
    ''' Copies the grid selection bounds into Module1.pi and sets a report header containing the
    ''' member code, trader code and current date and time. It then prints through printopts,
    ''' creating a new instance if the old one was disposed.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        With Module1.pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
			Init.RepHeaderStr = "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/lPending Session Report For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn" & Chr(34) & "Arial" & Chr(34) & "/fz" & Chr(34) & "9" & Chr(34) & "/fb1/fi0/fu0/fk0/r/p/n"
			.Header = Init.RepHeaderStr
		End With
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Deletes the active row after a Yes answer. It stages the row's values and sends them with
    ''' ModiFlag 3 ('D').
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim Resp As MsgBoxResult

        Dim I As Integer = MainGrid.Sheets(0).ActiveRowIndex

        If MainGrid.Sheets(0).RowCount > 0 Then

            Resp = MsgBox("Do you want to delete this Record ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "SELDAREX 2011")

            If Resp = MsgBoxResult.Yes Then

                With MainGrid.Sheets(0)
                    ModiFlag = 3

                    tProdCode = .Cells(I, cMainGrid.ProdCode).Text
                    ' Read from the hidden column. The ALL row yields 255, which SetAdminSettings
                    ' sends as four 255 bytes.
                    tProdId = .Cells(I, cMainGrid.ProductId).Value

                    ' An "Unlimited" cell goes back to "U", so the sent lot matches what the
                    ' decoder read.
                    If .Cells(I, cMainGrid.BuyMktLot).Text = "Unlimited" Then
                        tBuyLot = "U"
                    Else
                        tBuyLot = .Cells(I, cMainGrid.BuyMktLot).Value
                    End If
                    If .Cells(I, cMainGrid.SellMktLot).Text = "Unlimited" Then
                        tSellLot = "U"
                    Else
                        tSellLot = .Cells(I, cMainGrid.SellMktLot).Value
                    End If

                    Call SetAdminSettings()

                    ModiFlag = 0

                End With

            End If

        Else
            MsgBox("No records to delete !", MsgBoxStyle.Exclamation, "SELDAREX 2011")
        End If

    End Sub

    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbProdCode.KeyPress
        FindItemHelpString(sender, e)
    End Sub

    ''' <summary>
    ''' Type-ahead for cmbProdCode. A letter, digit, punctuation or space key extends FindStr, and
    ''' FindString selects the first item starting with it (case-insensitive). If no item matches,
    ''' the character is dropped. Example: with items "ABC" and "ABD", typing A, B, D selects "ABD".
    ''' Typing X afterwards leaves FindStr as "ABD".
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim foundFlag As Integer
        Dim w_cbobox As ComboBox = sender

        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            FindStr = FindStr & e.KeyChar
            foundFlag = w_cbobox.FindString(FindStr)

            If foundFlag <> -1 Then
                w_cbobox.SelectedIndex = foundFlag
            Else 'didn't find the string, delete character appended to FindStr
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If

            ' Marking the key handled stops the combo's own key handling from changing the
            ' selection.
            e.Handled = True
        End If

        ' Backspace shortens FindStr and reselects. Once FindStr is empty, the first item is
        ' selected.
        If Asc(e.KeyChar) = Keys.Back Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length <> 0 Then
                foundFlag = w_cbobox.FindString(FindStr)
                If foundFlag <> -1 Then
                    w_cbobox.SelectedIndex = foundFlag
                End If
                e.Handled = True
            Else
                w_cbobox.SelectedIndex = 0
                e.Handled = True
            End If
        End If
        ' Highlights the matched prefix in the combo text.
        w_cbobox.SelectionLength = FindStr.Length

    End Sub

    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProdCode.Enter
        FindStr = ""
    End Sub

    ''' <summary>
    ''' Two-state button like Add. The first click loads the active row into the editor. The product
    ''' combo stays disabled, so only the lots can change. The Submit click stages and sends the
    ''' record with ModiFlag 2 ('U').
    ''' </summary>
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click
        tProdId = 0
        tProdCode = ""
        tBuyLot = ""
        tSellLot = ""

        If BtnUpdate.Text = "&Update" Then

            If MainGrid.Sheets(0).RowCount > 0 Then

                ModiFlag = 2

                FillcmbProd()
                BtnUpdate.Text = "Submit"

                btnAdd.Enabled = False
                btnDel.Enabled = False

                txtBuyMktLot.Enabled = True
                txtSellMktLot.Enabled = True
                GrpAllow.Enabled = True

                With MainGrid.Sheets(0)

                    ' FillcmbProd leaves "ALL" out of the list while the grid has an ALL row, so
                    ' the text is set instead. Submit then maps the text "ALL" to id 255.
                    If .Cells(.ActiveRowIndex, 0).Text = "ALL" Then
                        cmbProdCode.Text = "ALL"
                    Else
                        cmbProdCode.SelectedValue = .Cells(.ActiveRowIndex, cMainGrid.ProductId).Text
                    End If

                    ' "Unlimited" is shown as a blank box, which Submit turns back into "U".
                    If .Cells(.ActiveRowIndex, cMainGrid.BuyMktLot).Text = "Unlimited" Then
                        txtBuyMktLot.Text = ""
                    Else
                        txtBuyMktLot.Text = .Cells(.ActiveRowIndex, cMainGrid.BuyMktLot).Value
                    End If

                    If .Cells(.ActiveRowIndex, cMainGrid.SellMktLot).Text = "Unlimited" Then
                        txtSellMktLot.Text = ""
                    Else
                        txtSellMktLot.Text = .Cells(.ActiveRowIndex, cMainGrid.SellMktLot).Value
                    End If

                    ' A lot of numeric zero marks a one-sided setting. Buy 0 checks Sell-only, and
                    ' Sell 0 checks Buy-only. When both are 0, Buy-only is checked last and wins.
                    ' Blank boxes are excluded by the length test because blank means unlimited.
                    OptBoth.Checked = True

                    If txtBuyMktLot.Text.Trim.Length > 0 And Val(txtBuyMktLot.Text) = 0 Then OptSell.Checked = True
                    If txtSellMktLot.Text.Trim.Length > 0 And Val(txtSellMktLot.Text) = 0 Then OptBuy.Checked = True

                End With

                txtBuyMktLot.Focus()
            Else
                MsgBox("No records to update !", MsgBoxStyle.Exclamation, "SELDAREX 2011")

            End If

        ElseIf BtnUpdate.Text = "Submit" Then
            ' The button stays disabled while the request is out and is enabled again after the
            ' send completes.
            BtnUpdate.Enabled = False
            tProdCode = cmbProdCode.Text

            If tProdCode = "ALL" Then
                tProdId = 255
            Else
                tProdId = cmbProdCode.SelectedValue
            End If

            If txtBuyMktLot.Text = "" Then
                tBuyLot = "U"
            Else
                tBuyLot = Val(txtBuyMktLot.Text)
            End If

            If txtSellMktLot.Text = "" Then
                tSellLot = "U"
            Else
                tSellLot = Val(txtSellMktLot.Text)
            End If
            Call SetAdminSettings()

            BtnUpdate.Text = "&Update"
            btnAdd.Enabled = True
            btnDel.Enabled = True
            txtBuyMktLot.Enabled = False
            txtSellMktLot.Enabled = False
            GrpAllow.Enabled = False
            BtnUpdate.Enabled = True

            ModiFlag = 0
        End If
    End Sub

    Private Sub frmAdminSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs on Shown rather than Load, so the form is on screen while the query waits with
        ' DoEvents.
        Call QuerySettings()
    End Sub
    ''' <summary>
    ''' Matches only SetAdminQueryReply. It sets ExitFlag, which ends the SetAdminSettings wait.
    ''' </summary>
    Private Sub SetUMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles SetUMSRouteObj.UMSArrived
        Dim ReplyArr(-1) As Byte
        Dim ReplyStr As String = ""

        ReplyArr = SetUMSRouteObj.Fetch
        If UMSType = 1605 And Utility.GetNumber(ReplyArr, 24, 4) = SetAdminQueryReply Then
            ExitFlag = True

        End If
    End Sub


    ''' <summary>
    ''' "Both" unlocks both lot boxes. The texts are left as they were.
    ''' </summary>
    Private Sub OptBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptBoth.CheckedChanged
        txtBuyMktLot.Enabled = True
        txtSellMktLot.Enabled = True
    End Sub

    ''' <summary>
    ''' Buy-only sets the sell lot to "0", not blank, so it is sent as 0 rather than unlimited.
    ''' </summary>
    Private Sub OptBuy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptBuy.CheckedChanged
        txtBuyMktLot.Enabled = True
        txtSellMktLot.Text = "0"
        txtSellMktLot.Enabled = False
    End Sub

    Private Sub OptSell_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptSell.CheckedChanged
        txtSellMktLot.Enabled = True
        txtBuyMktLot.Text = "0"
        txtBuyMktLot.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds the set request from the staged fields. Payload layout after Init.cSendArrOffset: +0
    ''' GroupId, +4 product id, +8 buy lot, +12 sell lot, +16 flag byte. Example: updating ALL with
    ''' a blank buy lot and a sell lot of 20 sends four 255 bytes at +4, four 255 bytes at +8, 20 at
    ''' +12 and 'U' at +16.
    ''' </summary>
    Public Function SetAdminSettings()
        Dim SndArr(-1) As Byte
        Dim TmpArr(-1) As Byte
        Dim ReplyArr(-1) As Byte
        Dim FirstTime As Boolean

        PassPacketReplyId = PacketReplyId
        SndArr = Utility.GetSendArr(SetAdminQueryRequest)
        TmpArr = Utility.GetInt2ByteArr(GroupId)

        System.Array.Copy(TmpArr, 0, SndArr, Init.cSendArrOffset + 0, 4)

        If tProdId = 255 Then
            TmpArr = Utility.SetAll255(4)
        Else
            TmpArr = Utility.GetInt2ByteArr(tProdId)
        End If
        System.Array.Copy(TmpArr, 0, SndArr, Init.cSendArrOffset + 4, 4)

        If tBuyLot = "U" Then
            TmpArr = Utility.SetAll255(4)
        Else
            TmpArr = Utility.GetInt2ByteArr(Val(tBuyLot))
        End If
        System.Array.Copy(TmpArr, 0, SndArr, Init.cSendArrOffset + 8, 4)

        If tSellLot = "U" Then
            TmpArr = Utility.SetAll255(4)
        Else
            TmpArr = Utility.GetInt2ByteArr(Val(tSellLot))
        End If
        System.Array.Copy(TmpArr, 0, SndArr, Init.cSendArrOffset + 12, 4)

        If ModiFlag = 1 Then
            SndArr(Init.cSendArrOffset + 16) = CByte(Asc("A"))
        ElseIf ModiFlag = 2 Then
            SndArr(Init.cSendArrOffset + 16) = CByte(Asc("U"))
        ElseIf ModiFlag = 3 Then
            SndArr(Init.cSendArrOffset + 16) = CByte(Asc("D"))
        End If

        ' The Tag marker and the ExitFlag reset must come before dispatch, or a value left over
        ' from an earlier wait would end this one at once.
        Dim tBtn As New Button
        Me.Tag = tBtn
        ExitFlag = False
        If Init.MITAREN_MsgBridge.DispatchMsg(SndArr, SetAdminQueryRequest, SetAdminQueryReply, Me, False, True) = SndArr.Length Then
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Set Admin Query Request, Waiting for Reply !")
            ' Locks the button for the operation in progress while waiting. The Else branch covers
            ' delete.
            If ModiFlag = 1 Then
                btnAdd.Enabled = False
            ElseIf ModiFlag = 2 Then
                BtnUpdate.Enabled = False
            Else
                btnDel.Enabled = False
            End If
            ' Waits for the reply array in Tag, or until SetUMSRouteObj_UMSArrived sets
            ' ExitFlag.
            Do Until Me.Tag.GetType().IsArray Or ExitFlag
                Application.DoEvents()
            Loop
            ' If only ExitFlag ended the wait, ReplyArr stays empty, and the status and grid are
            ' left unchanged.
            If Me.Tag.GetType().IsArray Then
                ReplyArr = Me.Tag
            End If
            Me.Tag = Nothing
            If ReplyArr.Length > 0 AndAlso Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                ' The reply code is at bytes 8 to 11, and zero triggers a fresh query. Otherwise
                ' the 40 bytes from offset 12 (up to the member code at 52) are shown as UTF-8
                ' text.
                If Utility.GetNumber(ReplyArr, 8, 4) = 0 Then
                    Call QuerySettings()
                Else
                    MsgBox(Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 12, 40)))
                End If
            End If
            ' Unlocks the same button that was locked before the wait.
            If ModiFlag = 1 Then
                btnAdd.Enabled = True
            ElseIf ModiFlag = 2 Then
                BtnUpdate.Enabled = True
            Else
                btnDel.Enabled = True
            End If
        Else
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Function

    ''' <summary>
    ''' Grouping can change the grid layout, so headers, hidden columns and locks are applied again
    ''' afterwards.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

	''' <summary>
	''' Applies the clsCustColor theme to the panels, labels, links, group box, option buttons,
	''' action buttons and grid skin. It returns True and is called first in Load.
	''' </summary>
	Public Function SetColor() As Boolean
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

		Label1.ForeColor = clsCustColor.Para_Label_ForeColor
		Label1.BackColor = clsCustColor.Para_Label_BackColor
		Label2.ForeColor = clsCustColor.Para_Label_ForeColor
		Label2.BackColor = clsCustColor.Para_Label_BackColor
		Label20.ForeColor = clsCustColor.Para_Label_ForeColor
		Label20.BackColor = clsCustColor.Para_Label_BackColor

		GrpAllow.ForeColor = clsCustColor.GroupBox_ForeColor
		GrpAllow.BackColor = clsCustColor.GroupBox_BackColor

		OptBoth.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
		OptBoth.BackColor = clsCustColor.RadioButton_GroupBox_BackColor
		OptBuy.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
		OptBuy.BackColor = clsCustColor.RadioButton_GroupBox_BackColor
		OptSell.ForeColor = clsCustColor.RadioButton_GroupBox_ForeColor
		OptSell.BackColor = clsCustColor.RadioButton_GroupBox_BackColor

		Panel3.BackColor = clsCustColor.ActionBar_BackColor

		btnAdd.ForeColor = clsCustColor.ActionButton_ForeColor
		btnAdd.BackColor = clsCustColor.ActionButton_BackColor
		btnDel.ForeColor = clsCustColor.ActionButton_ForeColor
		btnDel.BackColor = clsCustColor.ActionButton_BackColor
		BtnUpdate.ForeColor = clsCustColor.ActionButton_ForeColor
		BtnUpdate.BackColor = clsCustColor.ActionButton_BackColor
		btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
		btnCancel.BackColor = clsCustColor.ActionButton_BackColor

		clsCustColor.SetGridSkin(MainGrid)
		Return True
	End Function

End Class
