' Handles keyboard, type-ahead search, filtering, export, zoom, column freezing and configuration
' actions for a market-watch grid (MainGrid). Key presses hide rows, open a buy or sell order
' window pre-filled from the active row, or build an incremental search on the contract code
' column that is echoed in lblSearch, while LeaveCell resets that search and keeps
' SelectedSeriesId in step with the active row. The three configuration menus fill one
' frmWMDCConfig through the same four Fill* routines and differ only in the tab they open. The
' export handlers build a list of visible columns from MWDCColArr and a data table from
' tmpDataView, with rows hidden in the grid removed. Throughout, MWDCColArr maps each logical
' column to its current grid position through ColCurrIdx, and entry 0 is used as the ContractId
' column.
Imports FarPoint.Win.Spread
Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches grid keystrokes: Ctrl+F opens a search dialog, F5 opens the BBO view, Delete
    ''' hides the active row, and +/F1 or -/F2 open the order window unless CustodianFlag is set.
    ''' Start.ALOStartTime is stamped first, so every key press counts as activity.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        Dim tmpRow As DataRow
        Dim J As Integer
        Dim I As Integer
        Dim NextRowFlag As Boolean = False
        Dim DelActionFlag As String

        DelActionFlag = ""
        Start.ALOStartTime = Now
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If

        ' Key code 116 is Keys.F5.
        If e.KeyCode = 116 Then
            OpenBBO()
        End If
        If e.KeyCode = Keys.Insert Then

        End If
        ' Key code 46 is Keys.Delete. The row is only hidden, not removed, so its data stays in
        ' the source; the export and series-selection code later treat hidden rows as deselected.
        If e.KeyCode = 46 Then
            MainGrid.ActiveSheet.ActiveRow.Visible = False
            With MainGrid
                ' Scans forward from the hidden row for the next visible row. The hidden row
                ' itself is skipped because it is already invisible at this point.
                If .Sheets(0).Rows.Count - 1 >= .ActiveSheet.ActiveRowIndex Then
                    For I = .ActiveSheet.ActiveRowIndex To .Sheets(0).Rows.Count - 1
                        If .ActiveSheet.Rows(I).Visible = True Then
                            .ActiveSheet.ActiveRowIndex = I
                            NextRowFlag = True
                            Exit For
                        Else
                            NextRowFlag = False
                        End If
                    Next
                End If
                ' If nothing below is visible, scans back from the last row. Example: with 5 rows
                ' and row 4 deleted, the forward scan finds nothing and the backward scan picks
                ' row 3. If every row is hidden, the active index is left unchanged.
                If NextRowFlag = False Then
                    For I = .Sheets(0).Rows.Count - 1 To 0 Step -1
                        If .ActiveSheet.Rows(I).Visible = True Then
                            .ActiveSheet.ActiveRowIndex = I
                            Exit For
                        End If
                    Next
                End If
                ' Scrolls the new active row into view and selects its whole width, so the
                ' highlight follows the cursor.
                .ShowRow(0, .ActiveSheet.ActiveRowIndex, VerticalPosition.Nearest)
                .ActiveSheet.AddSelection(.ActiveSheet.ActiveRowIndex, 0, 1, .ActiveSheet.ColumnCount)
            End With

        End If

        If CustodianFlag = False Then
            ' + or F1 opens a buy order. The quantity and price come from the row's SellQty and
            ' SellPrice, so the buy starts at the opposite side's quote. Nothing opens when
            ' DealerType is 6.
            If e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
                DelActionFlag = "F"
                If DealerType = 6 Then
                Else
                    If DelActionFlag = "S" Then
                    Else
                        ' frmOrderDC is the form's default instance. Closing it first means the
                        ' property sets below go to a freshly created instance rather than a
                        ' window left over from an earlier order.
                        frmOrderDC.Close()
                        frmOrderDC.MdiParent = Start
                        frmOrderDC.frmMWW = Me
                        frmOrderDC.FormType = "B"c
                        ' Val turns cell text into a number and yields 0 for blank or non-numeric
                        ' text. For example, Val("") is 0 and Val("125abc") is 125.
                        frmOrderDC.FillSeriesId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))
                        frmOrderDC.FillFContractId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("FContractId").Index))
                        frmOrderDC.FillQty = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("SellQty").Index))
                        frmOrderDC.FillPrice = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("SellPrice").Index))
                        ' The tick size is looked up from the same ContractId, so price stepping
                        ' in the order form matches the contract.
                        frmOrderDC.TickSize = FindTickSizeDC(Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index)))
                        frmOrderDC.BringToFront()
                        frmOrderDC.Dock = DockStyle.None
                        ' CellClickFlag is passed on and then cleared here, so it affects only the
                        ' one order window opened next.
                        If CellClickFlag = True Then
                            frmOrderDC.CellClickFlag = True
                            CellClickFlag = False
                        End If
                        frmOrderDC.Show()
                        frmOrderDC.WindowState = FormWindowState.Normal
                        frmOrderDC.Select()
                        ' tmpfrmOrd keeps a reference to the order window just shown.
                        tmpfrmOrd = frmOrderDC
                    End If
                End If
            End If

            ' - or F2 mirrors the buy branch with FormType "S", taking BuyQty and BuyPrice as the
            ' opposite-side quote.
            If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then
                DelActionFlag = "F"
                If DealerType = 6 Then
                Else
                    If DelActionFlag = "S" Then
                    Else
                        frmOrderDC.Close()
                        frmOrderDC.MdiParent = Start
                        frmOrderDC.frmMWW = Me
                        frmOrderDC.FormType = "S"c
                        frmOrderDC.FillSeriesId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))
                        frmOrderDC.FillFContractId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("FContractId").Index))
                        frmOrderDC.FillQty = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("BuyQty").Index))
                        frmOrderDC.FillPrice = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("BuyPrice").Index))
                        frmOrderDC.TickSize = FindTickSizeDC(Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index)))
                        frmOrderDC.BringToFront()
                        frmOrderDC.Dock = DockStyle.None
                        If CellClickFlag = True Then
                            frmOrderDC.CellClickFlag = True
                            CellClickFlag = False
                        End If
                        frmOrderDC.Show()
                        frmOrderDC.WindowState = FormWindowState.Normal
                        frmOrderDC.Select()
                        tmpfrmOrd = frmOrderDC
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Implements type-ahead search on the contract code column. Letters and digits extend
    ''' lblSearch and Backspace shortens it; after each change the grid jumps to the first row that
    ''' matches. Other keys are ignored.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim RowIdx As Integer, ColIdx As Integer
        Dim SearchTable As DataRow()
        Dim StrColumnName As String
        Dim ColCurrIdx As Integer
        Dim SearchFlag As Boolean = False

        Start.ALOStartTime = Now
        StrColumnName = "ContractCode"
        ' The search runs on whatever grid column MWDCColArr(1) currently occupies, so it still
        ' works after the columns are reordered.
        ColCurrIdx = MWDCColArr(1).ColCurrIdx

        Select Case e.KeyChar
            Case vbBack
                ' Backspace with an empty search text does nothing.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    ' For a string column, DataTable.Select with a LIKE prefix sorted ascending
                    ' picks the alphabetically first code. That exact value is then located in the
                    ' grid. Example: with "NI" typed and codes NIFTY and NICKEL, NICKEL is chosen.
                    If tmpTable.Columns.Item(StrColumnName).DataType().Name = "String" Then
                        SearchTable = tmpTable.Select(StrColumnName & " LIKE '" & lblSearch.Text & "*' ", StrColumnName & " Asc")
                        If SearchTable.Length > 0 Then
                            ' Searches only column ColCurrIdx from row 0 to the last row and
                            ' returns the hit through RowIdx and ColIdx.
                            MainGrid.Search(0, SearchTable(0).Item(StrColumnName), False, True, False, False, 0, ColCurrIdx, MainGrid.Sheets(0).Rows.Count, ColCurrIdx, RowIdx, ColIdx)
                            MainGrid.Sheets(0).ActiveRowIndex = RowIdx
                            MainGrid.ShowRow(0, RowIdx, VerticalPosition.Top)
                            ' SelectedSeriesId is read from the ContractId column, MWDCColArr(0),
                            ' of the found row.
                            SelectedSeriesId = MainGrid.Sheets(0).Cells(RowIdx, MWDCColArr(0).ColCurrIdx).Value

                            SearchFlag = True
                        End If
                    Else
                        ' For a non-string column, the grid is searched with the typed text
                        ' directly. A RowIdx of -1 means no match, and the selection is left as it
                        ' was.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, ColCurrIdx, MainGrid.Sheets(0).Rows.Count, ColCurrIdx, RowIdx, ColIdx)
                        If RowIdx <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = RowIdx
                            MainGrid.ShowRow(0, RowIdx, VerticalPosition.Top)
                            SelectedSeriesId = MainGrid.Sheets(0).Cells(RowIdx, MWDCColArr(0).ColCurrIdx).Value
                            SearchFlag = True
                        End If
                    End If
                End If
            Case "a" To "z", "A" To "Z", "0" To "9"
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns.Item(StrColumnName).DataType().Name = "String" Then
                    SearchTable = tmpTable.Select(StrColumnName & " LIKE '" & lblSearch.Text & "*' ", StrColumnName & " Asc")
                    If SearchTable.Length > 0 Then
                        MainGrid.Search(0, SearchTable(0).Item(StrColumnName), False, True, False, True, 0, ColCurrIdx, MainGrid.Sheets(0).Rows.Count, ColCurrIdx, RowIdx, ColIdx)
                        MainGrid.Sheets(0).ActiveRowIndex = RowIdx
                        MainGrid.ShowRow(0, RowIdx, VerticalPosition.Top)
                        SelectedSeriesId = MainGrid.Sheets(0).Cells(RowIdx, MWDCColArr(0).ColCurrIdx).Value
                        SearchFlag = True
                    Else
                        ' When the extended text matches nothing, the new character is dropped
                        ' again, so lblSearch only ever holds a prefix that matched. Example: "NI"
                        ' matched and "Z" is typed; "NIZ" fails and the text reverts to "NI".
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, ColCurrIdx, MainGrid.Sheets(0).Rows.Count, ColCurrIdx, RowIdx, ColIdx)
                    If RowIdx <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = RowIdx
                        MainGrid.ShowRow(0, RowIdx, VerticalPosition.Top)
                        SelectedSeriesId = MainGrid.Sheets(0).Cells(RowIdx, MWDCColArr(0).ColCurrIdx).Value
                        SearchFlag = True
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select

        ' The full row is selected only when the search moved the cursor.
        If SearchFlag = True Then
            MainGrid.ActiveSheet.AddSelection(MainGrid.ActiveSheet.ActiveRowIndex, 0, 1, MainGrid.ActiveSheet.ColumnCount)
        End If

    End Sub

    ''' <summary>
    ''' Moving to a different column clears lblSearch so the type-ahead starts over. LastCol
    ''' remembers the column of the previous move.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        Dim ColIdx As Integer
        If LastCol = e.NewColumn Then
        Else
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
        ' ContractId is found here by name rather than by index. A return of -1 means the column
        ' is not in MWDCColArr, and SelectedSeriesId then keeps its old value.
        ColIdx = MWDCArrFindByColName("ContractId")
        If ColIdx <> -1 Then
            SelectedSeriesId = Val(MainGrid.ActiveSheet.Cells(e.NewRow, MWDCColArr(ColIdx).ColCurrIdx).Value)
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text doubles as the filter state. It toggles auto-filter on every column of the
        ' active sheet.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the configuration dialog on its column-selection tab (index 3).
    ''' </summary>
    Private Sub mnuColumnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColumnSel.Click
        Dim tmpPos As Integer
        Dim tmpConf As New frmWMDCConfig
        Dim CapText As String
        Dim CapString As String
        Dim EntryName As String

        CapText = Me.Text
        ' The caption is parsed as an 18-character prefix followed by the entry name and two
        ' trailing characters. Example: prefix + "ABC XY" gives CapString "ABC XY" and EntryName
        ' "ABC". A caption of 18 characters or fewer does nothing.
        If Len(CapText) > 18 Then
            CapString = Trim(Microsoft.VisualBasic.Right(CapText, Len(CapText) - 18))
            EntryName = Trim(Microsoft.VisualBasic.Left(CapString, Len(CapString) - 2))

            ' All four tabs are filled before any of them is shown, so the dialog is complete
            ' whichever tab opens first.
            Call FillWMConfGeneralTab(tmpConf)
            Call FillWMConfSeriesGrid(tmpConf)
            Call FillWMConfColor(tmpConf)
            Call FillWMConfColSel(tmpConf)
            tmpConf.TabControl1.SelectedIndex = 3
            ' The literal default entry cannot be edited; a critical message is shown instead of
            ' the dialog.
            If EntryName <> "IIBX Default" Then
                tmpConf.tmpfrmMW = Me
                tmpConf.ShowDialog()
            Else
                MsgBox(NMCEDfltMsg, MsgBoxStyle.Critical)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the column-selection table (SelFlag, ColName, ColCode) in current display order and
    ''' binds it to the dialog together with font and data information.
    ''' </summary>
    Public Function FillWMConfColSel(ByVal tmpWMConf As frmWMDCConfig)
        Dim I As Integer
        Dim drCol As New DataColumn

        Dim tmpColTable As New DataTable
        Dim drDatarow As DataRow
        Dim ColIdx As Integer

        drCol = New DataColumn
        drCol.ColumnName = "SelFlag"
        drCol.DataType = System.Type.GetType("System.Boolean")
        tmpColTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "ColName"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 50
        tmpColTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "ColCode"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 15
        tmpColTable.Columns.Add(drCol)


        ' Walks display positions 0 to n-1 and maps each one back to its MWDCColArr entry, so the
        ' rows follow on-screen order. Positions with no entry (-1) are skipped.
        For I = 0 To MWDCColArr.Length - 1
            ColIdx = MWDCArrFindByCurrIdx(I)
            If ColIdx <> -1 Then
                drDatarow = tmpColTable.NewRow
                drDatarow("SelFlag") = MWDCColArr(ColIdx).ColVisible
                drDatarow("ColName") = MWDCColArr(ColIdx).ColDesc
                drDatarow("ColCode") = MWDCColArr(ColIdx).ColName
                tmpColTable.Rows.Add(drDatarow)
            End If
        Next

        With tmpWMConf
            .ExpGrid.Sheets(0).DataSource = tmpColTable
            ' When the grid's default style has no font, mwDefaultFont is passed instead, so the
            ' dialog always receives a font.
            If MainGrid.Sheets(0).DefaultStyle.Font Is Nothing Then
                .TmpFont = mwDefaultFont
            Else
                .TmpFont = MainGrid.Sheets(0).DefaultStyle.Font
            End If

            ' Column 0 holds the SelFlag checkboxes and is unlocked so the user can tick them.
            .ExpGrid.Sheets(0).Columns(0).Locked = False
            .PassEntryName = FormName
            ' tmpTable here is the form-level data table, passed both for display and as
            ' tmpPassColTbl.
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .tmpPassColTbl = tmpTable
        End With
    End Function

    ''' <summary>
    ''' Shared handler for all six export menu items. sender is passed to SetExportFlagTrue, which
    ''' receives the clicked item and so can tell the formats apart.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, ExportToXmlToolStripMenuItem.Click, MnuExpToxlswithHD.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim tmpExp As New frmExport
        Dim drCol As New DataColumn
        Dim tmpColTable As New DataTable
        Dim tmpTempTable As New DataTable
        Dim drDatarow As DataRow
        Dim I As Integer, J As Integer
        Dim found As Integer
        Dim K As Integer

        ' The first column has a blank name and no type; in frmExport it serves as the per-column
        ' tick column.
        drCol = New DataColumn
        drCol.ColumnName = " "
        tmpColTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "ColName"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 50
        tmpColTable.Columns.Add(drCol)

        ' Only visible columns are listed, in display order, by their ColName.
        For I = 0 To MWDCColArr.Length - 1
            J = MWDCArrFindByCurrIdx(I)
            If J <> -1 Then
                If MWDCColArr(J).ColVisible = True Then
                    drDatarow = tmpColTable.NewRow
                    drDatarow("ColName") = MWDCColArr(J).ColName
                    tmpColTable.Rows.Add(drDatarow)
                End If
            End If
        Next

        ' The export data starts from tmpDataView, so any view filter or sort is kept.
        tmpTempTable = tmpDataView.ToTable
        With MainGrid.Sheets(0)
            ' For each hidden grid row, the first table row whose ContractId equals that row's
            ' ContractId cell text is removed. The cost is hidden rows × table rows. A hidden row
            ' with no match in the table removes nothing.
            For I = .Rows.Count - 1 To 0 Step -1
                If .Rows(I).Visible = False Then
                    found = -1
                    For K = 0 To tmpTempTable.Rows.Count - 1
                        If .Cells(I, MWDCColArr(0).ColCurrIdx).Text = tmpTempTable.Rows(K).Item("ContractId") Then
                            found = K
                            Exit For
                        End If
                    Next
                    If found <> -1 Then
                        tmpTempTable.Rows.RemoveAt(found)
                    End If
                End If
            Next
        End With

        Call SetExportFlagTrue(sender, FormName, tmpColTable, tmpTempTable)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sets up frmExport directly for XML output: it builds the same column and data tables as
    ''' MnuMark_Click, ticks every column, and sets only XMLFlag among the format flags.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tmpExp As New frmExport
        Dim drCol As New DataColumn
        ' This local tmpTable holds the column list and shadows the form-level data table of the
        ' same name inside this method.
        Dim tmpTable As New DataTable
        Dim tmpTempTable As New DataTable
        Dim drDatarow As DataRow
        Dim I As Integer, J As Integer
        Dim found As Integer
        Dim K As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        drCol = New DataColumn
        drCol.ColumnName = " "
        tmpTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "ColName"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 50
        tmpTable.Columns.Add(drCol)

        For I = 0 To MWDCColArr.Length - 1
            J = MWDCArrFindByCurrIdx(I)
            If J <> -1 Then
                If MWDCColArr(J).ColVisible = True Then
                    drDatarow = tmpTable.NewRow
                    drDatarow("ColName") = MWDCColArr(J).ColName
                    tmpTable.Rows.Add(drDatarow)
                End If
            End If
        Next

        tmpTempTable = tmpDataView.ToTable
        With MainGrid.Sheets(0)
            For I = .Rows.Count - 1 To 0 Step -1
                If .Rows(I).Visible = False Then
                    found = -1
                    For K = 0 To tmpTempTable.Rows.Count - 1
                        If .Cells(I, MWDCColArr(0).ColCurrIdx).Text = tmpTempTable.Rows(K).Item("ContractId") Then
                            found = K
                            Exit For
                        End If
                    Next
                    If found <> -1 Then
                        tmpTempTable.Rows.RemoveAt(found)
                    End If
                End If
            Next
        End With


        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable
            ' Every listed column starts ticked, so the whole visible grid is exported unless the
            ' user unticks columns.
            For K = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(K, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTempTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTempTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' The grid zoom follows the up-down value directly.
    ''' </summary>
    Private Sub udZoomFactor_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udZoomFactor.ValueChanged
        MainGrid.ZoomFactor = udZoomFactor.Value
    End Sub

    Private Sub lblZoom_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblZoom.LinkClicked
        ' Resets zoom to 100%. Setting Value raises ValueChanged, which applies it to the grid.
        udZoomFactor.Value = 1
    End Sub

    ''' <summary>
    ''' SelectedIndex is the number of visible columns to freeze. The loop counts visible columns
    ''' until it reaches that number, so hidden columns in between are frozen too. Example: columns
    ''' 0 visible, 1 hidden, 2 visible, and index 2 gives i = 3, freezing columns 0 to 2.
    ''' </summary>
    Private Sub cmbFrozenColumns_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFrozenColumns.SelectedIndexChanged
        Dim i As Integer, visibleCount As Integer
        i = 0
        visibleCount = 0
        Do While visibleCount < cmbFrozenColumns.SelectedIndex
            With Me.MainGrid.ActiveSheet.Columns(i)
                If .Visible Then
                    visibleCount += 1
                End If
            End With
            i += 1
        Loop
        MainGrid.ActiveSheet.FrozenColumnCount = i
        ' With no frozen columns the sheet uses single-cell selection; with any frozen columns it
        ' switches to row mode.
        If cmbFrozenColumns.SelectedIndex = 0 Then
            MainGrid.ActiveSheet.OperationMode = OperationMode.SingleSelect
        Else
            MainGrid.ActiveSheet.OperationMode = OperationMode.RowMode
        End If
    End Sub

    Private Sub mnuUnfreezeCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnfreezeCols.Click
        ' Clears freezing and restores single-cell selection, matching the index-0 case of the
        ' combo handler.
        MainGrid.ActiveSheet.FrozenColumnCount = 0
        MainGrid.ActiveSheet.OperationMode = OperationMode.SingleSelect
    End Sub

    ''' <summary>
    ''' Opens the configuration dialog on the series-selection tab (index 1), with the same caption
    ''' parsing and default-entry guard as the column menu.
    ''' </summary>
    Private Sub mnuSeriesSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeriesSel.Click
        Dim tmpConf As New frmWMDCConfig
        Dim CapText As String
        Dim CapString As String
        Dim EntryName As String

        CapText = Me.Text
        If Len(CapText) > 18 Then
            CapString = Trim(Microsoft.VisualBasic.Right(CapText, Len(CapText) - 18))
            EntryName = Trim(Microsoft.VisualBasic.Left(CapString, Len(CapString) - 2))

            Call FillWMConfGeneralTab(tmpConf)
            Call FillWMConfSeriesGrid(tmpConf)
            Call FillWMConfColor(tmpConf)
            Call FillWMConfColSel(tmpConf)
            tmpConf.TabControl1.SelectedIndex = 1
            If EntryName <> "IIBX Default" Then
                tmpConf.tmpfrmMW = Me
                tmpConf.ShowDialog()
            Else
                MsgBox(NMCEDfltMsg, MsgBoxStyle.Critical)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per grid row with a blank-named checkbox column, ContractCode, ContractId and
    ''' MastName. These are read from the grid positions of MWDCColArr entries 1, 0 and 13.
    ''' </summary>
    Public Function FillWMConfSeriesGrid(ByVal tmpWMConf As frmWMDCConfig)

        Dim I As Integer
        Dim drCol As New DataColumn
        Dim tmpTable As New DataTable
        Dim drDatarow As DataRow
        drCol = New DataColumn
        drCol.ColumnName = " "
        tmpTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "ContractCode"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 25
        tmpTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "ContractId"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 10
        tmpTable.Columns.Add(drCol)

        drCol = New DataColumn
        drCol.ColumnName = "MastName"
        drCol.DataType = System.Type.GetType("System.String")
        drCol.MaxLength = 50
        tmpTable.Columns.Add(drCol)


        tmpTable.Rows.Clear()
        For I = 0 To MainGrid.Sheets(0).Rows.Count - 1
            drDatarow = tmpTable.NewRow
            drDatarow("ContractCode") = MainGrid.Sheets(0).Cells(I, MWDCColArr(1).ColCurrIdx).Text
            drDatarow("ContractId") = MainGrid.Sheets(0).Cells(I, MWDCColArr(0).ColCurrIdx).Text
            drDatarow("MastName") = MainGrid.Sheets(0).Cells(I, MWDCColArr(13).ColCurrIdx).Text
            tmpTable.Rows.Add(drDatarow)
        Next

        With tmpWMConf
            .SeriesGrid.Sheets(0).DataSource = tmpTable
            For I = 0 To .SeriesGrid.Sheets(0).Rows.Count - 1
                If MainGrid.Sheets(0).Rows(I).Visible = True Then
                    .SeriesGrid.Sheets(0).Cells(I, 0).Value = True
                Else
                    .SeriesGrid.Sheets(0).Cells(I, 0).Value = False
                End If
            Next
            ' TouchActSr simply mirrors TouchLineActFlag.
            If TouchLineActFlag = True Then
                .TouchActSr = True
            Else
                .TouchActSr = False
            End If
            .SeriesGrid.Sheets(0).AutoSortColumn(2)
            .PassEntryName = FormName
            ' The same table object is bound to NewSeriesGrid and passed as tmpPassTbl.
            .NewSeriesGrid.Sheets(0).DataSource = tmpTable
            .tmpPassTbl = tmpTable
        End With

    End Function

    ''' <summary>
    ''' Opens the configuration dialog on the colour tab (index 2). Unlike the other two menus, it
    ''' also passes DefFlag as SetDef.
    ''' </summary>
    Private Sub mnuColorSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColorSel.Click
        Dim tmpConf As New frmWMDCConfig
        Dim CapText As String
        Dim CapString As String
        Dim EntryName As String

        CapText = Me.Text
        If Len(CapText) > 18 Then
            CapString = Trim(Microsoft.VisualBasic.Right(CapText, Len(CapText) - 18))
            EntryName = Trim(Microsoft.VisualBasic.Left(CapString, Len(CapString) - 2))

            Call FillWMConfGeneralTab(tmpConf)
            Call FillWMConfSeriesGrid(tmpConf)
            Call FillWMConfColor(tmpConf)
            Call FillWMConfColSel(tmpConf)
            tmpConf.TabControl1.SelectedIndex = 2
            With tmpConf
                If DefFlag = True Then
                    .SetDef = True
                Else
                    .SetDef = False
                End If
            End With

            If EntryName <> "IIBX Default" Then
                tmpConf.tmpfrmMW = Me
                tmpConf.ShowDialog()
            Else
                MsgBox(NMCEDfltMsg, MsgBoxStyle.Critical)
            End If
        End If
    End Sub

End Class
