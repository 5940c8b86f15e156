' Handles keyboard and menu actions on the market watch grid MainGrid. F5 opens a BBO window for
' the active row, plus/F1 and minus/F2 open buy or sell order forms filled from that row, Delete
' hides a row, and typed letters or digits run a type-ahead search on ContractCode whose text is
' shown in lblSearch. Most row reads go through MWColArr, where each entry's ColCurrIdx gives the
' grid column index to read. Shared values such as SelectedSeriesId, LastCol, CellClickFlag and
' the open-window flags are updated as events arrive. The menu handlers build DataTables of column
' choices and visible rows and pass them to the configuration and export dialogs.
Partial Public Class frmMarketwatch

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text shown in a critical message box when column selection is requested for the reserved
    ''' default layout.
    ''' </summary>
    Dim IXTAVELDfltMsg As String = "Cannot Make changes to default Market Watch"

    '============== market depth ===========



#Region " Menu Utility functions "

#Region " Form Operations "
    ''' <summary>
    ''' Opens the BBO window for the active row. A spread row (contract type "S" while
    ''' EnableSpreadFlag is set) gets a new frmMWBBOSpread, and any other row gets frmMWBBO. Each
    ''' branch first closes an open window of the other kind. Both read the series id from the
    ''' MWColArr(2) column and the multiplier from the MWColArr(27) column of the active row.
    ''' </summary>
    Private Sub OpenBBO()

        Dim tmpContractType As String
        ' The contract type is read from the column that MWColArr(0) points to, using ColCurrIdx
        ' as the grid column index.
        tmpContractType = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(0).ColCurrIdx).Value
        If tmpContractType = "S" And EnableSpreadFlag Then
            ' Any open window of either kind is closed before a new spread window is built, so
            ' repeated F5 presses do not stack spread windows.
            If MWBBOFormOpenFlag Then
                MWBBOFormRef.Close()
            End If
            If MWBBOSpreadFormOpenFlag Then
                MWBBOSpreadFormRef.Close()
            End If
            MWBBOSpreadFormOpenFlag = True
            MWBBOSpreadFormRef = New frmMWBBOSpread()
            MWBBOSpreadFormRef.MWFormRef = Me
            MWBBOSpreadFormRef.SeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(2).ColCurrIdx).Value
            MWBBOSpreadFormRef.Multiplier = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(27).ColCurrIdx).Value
            MWBBOSpreadFormRef.MdiParent = Start
            MWBBOSpreadFormRef.BringToFront()
            MWBBOSpreadFormRef.Dock = DockStyle.None
            ' The spread window is created with QueryFlag True, while the plain window below
            ' starts with QueryFlag False.
            MWBBOSpreadFormRef.QueryFlag = True
            MWBBOSpreadFormRef.StartPosition = FormStartPosition.CenterScreen
            MWBBOSpreadFormRef.Show()
            MWBBOSpreadFormRef.WindowState = Windows.Forms.FormWindowState.Normal
        Else
            If MWBBOSpreadFormOpenFlag Then
                MWBBOSpreadFormRef.Close()
            End If
            ' Closing an existing window and clearing its flag here means a non-null MWBBOFormRef
            ' always leads to the create branch below, so F5 builds a fresh window bound to the
            ' current row.
            If Not (MWBBOFormRef Is Nothing) Then
                MWBBOFormRef.Close()
                MWBBOFormOpenFlag = False
            End If
            If MWBBOFormOpenFlag Then
                MWBBOFormRef.SeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(2).ColCurrIdx).Value
                MWBBOFormRef.Multiplier = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(27).ColCurrIdx).Value
                MWBBOFormRef.MWActiveIdx = MainGrid.ActiveSheet.ActiveRowIndex
                ' TimerStatus carries a text form of whether BCastFetchTimer is currently enabled.
                MWBBOFormRef.TimerStatus = IIf(BCastFetchTimer.Enabled = True, "Timer On", "Timer Off")
                ' The window is re-queried and redrawn only when its QueryFlag is False; in either
                ' case it is then brought to the front.
                If MWBBOFormRef.QueryFlag = False Then
                    MWBBOFormRef.QueryMWBBO_New()
                    MWBBOFormRef.Refresh()
                    MWBBOFormRef.QueryFlag = False
                    MWBBOFormRef.Show()
                End If
                MWBBOFormRef.BringToFront()
                MWBBOFormRef.Show()
            Else
                ' The flag is set before the window is built, so the next F5 press sees a window
                ' as open.
                MWBBOFormOpenFlag = True
                MWBBOFormRef = New frmMWBBO()
                MWBBOFormRef.MWFormRef = Me
                MWBBOFormRef.SeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(2).ColCurrIdx).Value
                MWBBOFormRef.Multiplier = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, MWColArr(27).ColCurrIdx).Value
                MWBBOFormRef.MWActiveIdx = MainGrid.ActiveSheet.ActiveRowIndex
                MWBBOFormRef.TimerStatus = IIf(BCastFetchTimer.Enabled = True, "Timer On", "Timer Off")
                ' Making it a child of Start keeps the window inside that MDI parent; Dock None
                ' lets it float at its own size.
                MWBBOFormRef.MdiParent = Start
                MWBBOFormRef.BringToFront()
                MWBBOFormRef.Dock = DockStyle.None
                MWBBOFormRef.QueryFlag = False
                MWBBOFormRef.Show()
                MWBBOFormRef.WindowState = Windows.Forms.FormWindowState.Normal
            End If
        End If
    End Sub
#End Region

#Region " DataGrid Operations "

    ''' <summary>
    ''' Keyboard dispatcher for the grid. Each key test is separate: Ctrl+F opens the grid's search
    ''' dialog, F5 the BBO window, and Delete hides the active row. Unless CustodianFlag is set,
    ''' plus/F1 and minus/F2 open buy and sell order forms.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Every key press in the grid records the current time in Start.ALOStartTime.
        Start.ALOStartTime = Now()
        Dim RowSelected As Boolean = False
        Dim tmpContractType As String = ""
        Dim i As Integer
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
        If e.KeyCode = Keys.F5 Then
            OpenBBO()
        End If

        If e.KeyCode = Keys.Insert Then
        End If
        ' Delete only hides the grid row, and the underlying data is kept. The export handler
        ' later drops hidden rows from its copy by matching ContractId.
        If e.KeyCode = Keys.Delete Then
            MainGrid.ActiveSheet.ActiveRow.Visible = False
            With MainGrid
                ' Scans forward from the hidden row for the next visible one. For example, with
                ' rows 0 to 4 and row 2 just hidden, the scan starts at row 2 and makes row 3
                ' active.
                If .Sheets(0).Rows.Count - 1 >= .ActiveSheet.ActiveRowIndex Then
                    For i = .ActiveSheet.ActiveRowIndex To .Sheets(0).Rows.Count - 1
                        If .ActiveSheet.Rows(i).Visible = True Then
                            .ActiveSheet.ActiveRowIndex = i
                            RowSelected = True
                            Exit For
                        Else
                            RowSelected = False
                        End If
                    Next
                End If
                ' When no visible row follows, the scan runs back from the end. For example,
                ' hiding row 4 of 5 makes row 3 active. If every row is hidden, the active index
                ' stays on the hidden row.
                If RowSelected = False Then
                    For i = .Sheets(0).Rows.Count - 1 To 0 Step -1
                        If .ActiveSheet.Rows(i).Visible = True Then
                            .ActiveSheet.ActiveRowIndex = i
                            Exit For
                        End If
                    Next
                End If
                ' Scrolls the new active row into view and highlights the whole row across all
                ' columns.
                .ShowRow(0, .ActiveSheet.ActiveRowIndex, FarPoint.Win.Spread.VerticalPosition.Nearest)
                .ActiveSheet.AddSelection(.ActiveSheet.ActiveRowIndex, 0, 1, .ActiveSheet.ColumnCount)
            End With
        End If
        ' No order form opens while CustodianFlag is True, and none opens for DealerType 6.
        If CustodianFlag = False Then
            ' Plus or F1 opens a buy order (FormType "B") filled from the row's SellQty and
            ' SellPrice columns.
            If e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
                ' Here the contract type is read by column name through Columns("ContractType"),
                ' unlike OpenBBO, which goes through MWColArr.
                tmpContractType = MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractType").Index)
                If DealerType <> 6 Then
                    If tmpContractType = "S" Then
                        If EnableSpreadOrdFlag Then
                            ' frmOrderSpread is the Visual Basic default form instance. Closing it
                            ' first means the next reference gets a new form, which is then filled
                            ' with this row's values.
                            frmOrderSpread.Close()
                            frmOrderSpread.MdiParent = Start
                            frmOrderSpread.frmMWW = Me
                            frmOrderSpread.FormType = "B"
                            ' Val turns the cell text into a number, and empty or non-numeric text
                            ' gives 0. The tick size is then looked up from the same contract id.
                            frmOrderSpread.FillSeriesId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))
                            frmOrderSpread.FillQty = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("SellQty").Index))
                            frmOrderSpread.FillPrice = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("SellPrice").Index))
                            frmOrderSpread.TickSize = FindTickSize(Val((MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))))
                            frmOrderSpread.BringToFront()
                            frmOrderSpread.Dock = DockStyle.None
                            ' CellClickFlag is passed on once and then cleared, so only the order
                            ' form opened right after it was set receives True.
                            If CellClickFlag Then
                                frmOrderSpread.CellClickFlag = True
                                CellClickFlag = False
                            End If
                            frmOrderSpread.Show()
                            frmOrderSpread.WindowState = Windows.Forms.FormWindowState.Normal
                            frmOrderSpread.Select()
                            ' The opened spread order form is kept in tmpfrmOrdSpread, just as
                            ' plain order forms are kept in tmpfrmOrd.
                            tmpfrmOrdSpread = frmOrderSpread
                        Else
                            ' Spread rows can still be viewed when EnableSpreadOrdFlag is off, but
                            ' pressing an order key only shows this message.
                            MsgBox("SPREAD SERIES IS ONLY FOR MARKET VIEW." & vbCrLf & "NO  SPREAD ORDERS ALLOWED.", vbInformation)
                        End If
                    Else
                        ' A non-spread row uses the plain frmOrder default instance, set up the
                        ' same way as the spread form.
                        frmOrder.Close()
                        frmOrder.MdiParent = Start
                        frmOrder.frmMWW = Me
                        frmOrder.FormType = "B"
                        frmOrder.FillSeriesId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))
                        frmOrder.FillQty = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("SellQty").Index))
                        frmOrder.FillPrice = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("SellPrice").Index))
                        frmOrder.TickSize = FindTickSize(Val((MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))))
                        frmOrder.BringToFront()
                        frmOrder.Dock = DockStyle.None
                        If CellClickFlag Then
                            frmOrder.CellClickFlag = True
                            CellClickFlag = False
                        End If
                        frmOrder.Show()
                        frmOrder.WindowState = Windows.Forms.FormWindowState.Normal
                        frmOrder.Select()
                        tmpfrmOrd = frmOrder
                    End If
                End If
            End If
            ' Minus or F2 mirrors the buy block as a sell order (FormType "S"), filled from the
            ' BuyQty and BuyPrice columns instead.
            If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then
                tmpContractType = MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractType").Index)
                If DealerType <> 6 Then
                    If tmpContractType = "S" Then
                        If EnableSpreadOrdFlag Then
                            frmOrderSpread.Close()
                            frmOrderSpread.MdiParent = Start
                            frmOrderSpread.frmMWW = Me
                            frmOrderSpread.FormType = "S"
                            frmOrderSpread.FillSeriesId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))
                            frmOrderSpread.FillQty = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("BuyQty").Index))
                            frmOrderSpread.FillPrice = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("BuyPrice").Index))
                            frmOrderSpread.TickSize = FindTickSize(Val((MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))))
                            frmOrderSpread.BringToFront()
                            frmOrderSpread.Dock = DockStyle.None
                            If CellClickFlag Then
                                frmOrderSpread.CellClickFlag = True
                                CellClickFlag = False
                            End If
                            frmOrderSpread.Show()
                            frmOrderSpread.WindowState = Windows.Forms.FormWindowState.Normal
                            frmOrderSpread.Select()
                            tmpfrmOrdSpread = frmOrderSpread
                        Else
                            MsgBox("SPREAD SERIES IS ONLY FOR MARKET VIEW." & vbCrLf & "NO  SPREAD ORDERS ALLOWED.", vbInformation)
                        End If
                    Else
                        frmOrder.Close()
                        frmOrder.MdiParent = Start
                        frmOrder.frmMWW = Me
                        frmOrder.FormType = "S"
                        frmOrder.FillSeriesId = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))
                        frmOrder.FillQty = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("BuyQty").Index))
                        frmOrder.FillPrice = Val(MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("BuyPrice").Index))
                        frmOrder.TickSize = FindTickSize(Val((MainGrid.ActiveSheet.GetText(MainGrid.ActiveSheet.ActiveRowIndex, MainGrid.ActiveSheet.Columns("ContractId").Index))))
                        frmOrder.BringToFront()
                        frmOrder.Dock = DockStyle.None
                        If CellClickFlag Then
                            frmOrder.CellClickFlag = True
                            CellClickFlag = False
                        End If
                        frmOrder.Show()
                        frmOrder.WindowState = Windows.Forms.FormWindowState.Normal
                        frmOrder.Select()
                        tmpfrmOrd = frmOrder
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search on ContractCode, with the typed text kept in lblSearch. Backspace drops
    ''' the last character and searches again. A letter or digit is appended, and if no row then
    ''' matches, that character is removed again. Any other key is ignored here.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim xRowIdx, xColIdx As Integer
        Dim m_search_str As String
        Dim l_search_col As Integer
        Dim l_rowArr() As DataRow
        Dim RowSelected As Boolean = False
        Start.ALOStartTime = Now()
        m_search_str = "ContractCode"
        ' The search column is both the start and end column of each grid search, so only the
        ' column that MWColArr(1) points to is searched.
        l_search_col = MWColArr(1).ColCurrIdx
        Select Case e.KeyChar
            Case Chr(8)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    ' For a String ContractCode, tmpTable is filtered with LIKE 'prefix*' sorted
                    ' ascending, and the first code found is then located in the grid. For
                    ' example, typing "AB" with codes ABC and ABA selects ABA.
                    If tmpTable.Columns(m_search_str).DataType.Name = "String" Then
                        l_rowArr = tmpTable.Select(m_search_str & " LIKE '" & lblSearch.Text & "*' ", m_search_str & " Asc")
                        If l_rowArr.Length > 0 Then
                            MainGrid.Search(0, l_rowArr(0)(m_search_str), False, True, False, False, 0, l_search_col, MainGrid.Sheets(0).Rows.Count, l_search_col, xRowIdx, xColIdx)
                            MainGrid.Sheets(0).ActiveRowIndex = xRowIdx
                            MainGrid.ShowRow(0, xRowIdx, FarPoint.Win.Spread.VerticalPosition.Top)
                            SelectedSeriesId = MainGrid.Sheets(0).Cells(xRowIdx, MWColArr(2).ColCurrIdx).Value
                            RowSelected = True
                        End If
                    Else
                        ' For a non-String ContractCode, the typed text is searched in the grid
                        ' directly, and a row index of -1 means nothing was found.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, l_search_col, MainGrid.Sheets(0).Rows.Count, l_search_col, xRowIdx, xColIdx)
                        If xRowIdx <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = xRowIdx
                            MainGrid.ShowRow(0, xRowIdx, FarPoint.Win.Spread.VerticalPosition.Top)
                            SelectedSeriesId = MainGrid.Sheets(0).Cells(xRowIdx, MWColArr(2).ColCurrIdx).Value
                            RowSelected = True
                        End If
                    End If
                End If
            ' Char ranges are compared as strings here, so only ASCII letters and digits extend
            ' the search text.
            Case "a" To "z", "A" To "Z", "0" To "9"
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(m_search_str).DataType.Name = "String" Then
                    l_rowArr = tmpTable.Select(m_search_str & " LIKE '" & lblSearch.Text & "*' ", m_search_str & " Asc")
                    If l_rowArr.Length > 0 Then
                        MainGrid.Search(0, l_rowArr(0)(m_search_str), False, True, False, True, 0, l_search_col, MainGrid.Sheets(0).Rows.Count, l_search_col, xRowIdx, xColIdx)
                        MainGrid.Sheets(0).ActiveRowIndex = xRowIdx
                        MainGrid.ShowRow(0, xRowIdx, FarPoint.Win.Spread.VerticalPosition.Top)
                        SelectedSeriesId = MainGrid.Sheets(0).Cells(xRowIdx, MWColArr(2).ColCurrIdx).Value
                        RowSelected = True
                    Else
                        ' Undoes the character just appended, so an unmatched key does not change
                        ' the search text.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, l_search_col, MainGrid.Sheets(0).Rows.Count, l_search_col, xRowIdx, xColIdx)
                    If xRowIdx <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = xRowIdx
                        MainGrid.ShowRow(0, xRowIdx, FarPoint.Win.Spread.VerticalPosition.Top)
                        SelectedSeriesId = MainGrid.Sheets(0).Cells(xRowIdx, MWColArr(2).ColCurrIdx).Value
                        RowSelected = True
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
        ' After a match, the whole active row is highlighted to match the Delete behavior.
        If RowSelected Then
            MainGrid.ActiveSheet.AddSelection(MainGrid.ActiveSheet.ActiveRowIndex, 0, 1, MainGrid.ActiveSheet.ColumnCount)
        End If

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Moving to a different column clears the search text, so type-ahead starts again. On every
    ''' cell change, SelectedSeriesId is set from the new row's ContractId column.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
        Dim tmpArrIdx As Integer
        tmpArrIdx = MWArrFindByColName("ContractId")
        ' When no ContractId column is registered, SelectedSeriesId keeps its previous value.
        If tmpArrIdx <> -1 Then
            SelectedSeriesId = Val(MainGrid.ActiveSheet.Cells(e.NewRow, MWColArr(tmpArrIdx).ColCurrIdx).Value)
        End If
    End Sub

    ''' <summary>
    ''' The link text itself holds the filter state and toggles auto-filter on every column at once.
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
    ''' Opens the configuration dialog on its fourth tab (index 3) after filling all its sections.
    ''' The layout name is taken from the window title by dropping the first 14 characters and the
    ''' last 2, trimming after each step. A title of 14 characters or fewer does nothing.
    ''' </summary>
    Private Sub mnuColumnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColumnSel.Click
        Dim i As Integer

        Dim tmpfrmWMConfig As New frmWMConfig
        Dim frmNameMyform As String

        frmNameMyform = Me.Text

        If Len(frmNameMyform) > 14 Then
            ' Example: a title made of a 14-character prefix followed by " Main A1" gives " Main
            ' A1", then "Main A1" after trimming, then "Main " after dropping 2 characters, and
            ' finally "Main".
            frmNameMyform = Microsoft.VisualBasic.Right(frmNameMyform, Len(frmNameMyform) - 14)
            frmNameMyform = Microsoft.VisualBasic.Trim(frmNameMyform)
            frmNameMyform = Microsoft.VisualBasic.Left(frmNameMyform, Len(frmNameMyform) - 2)
            frmNameMyform = Microsoft.VisualBasic.Trim(frmNameMyform)
            FillWMConfGeneralTab(tmpfrmWMConfig)
            FillWMConfSeriesGrid(tmpfrmWMConfig)
            FillWMConfColor(tmpfrmWMConfig)
            FillWMConfColSel(tmpfrmWMConfig)
            tmpfrmWMConfig.TabControl1.SelectedIndex = 3

            ' The layout named "WELLAFEN Default" cannot be configured. The dialog is filled before
            ' this check but never shown for it.
            If frmNameMyform <> "WELLAFEN Default" Then
                ' The dialog receives a reference to this form and is shown modally.
                tmpfrmWMConfig.tmpfrmMW = Me
                tmpfrmWMConfig.ShowDialog()
            Else
                MsgBox(IXTAVELDfltMsg, vbCritical)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a three-column table (SelFlag, ColName, ColCode) listing grid columns in their
    ''' current grid order. Each position from 0 to MWColArr.Length - 1 is mapped to its entry by
    ''' MWArrFindByCurrIdx, and positions with no entry are skipped.
    ''' </summary>
    Public Function FillWMConfColSel(ByVal tmpWMConf As frmWMConfig)
        Dim xIdx As Integer
        Dim xColumn As New DataColumn
        Dim xRow As DataRow
        Dim xTable As New DataTable
        Dim tmpArrIdx As Integer
        xColumn = New DataColumn
        xColumn.ColumnName = "SelFlag"
        xColumn.DataType = System.Type.GetType("System.Boolean")
        xTable.Columns.Add(xColumn)

        xColumn = New DataColumn
        xColumn.ColumnName = "ColName"
        xColumn.DataType = System.Type.GetType("System.String")
        ' ColName values are limited to 50 characters and ColCode values to 15.
        xColumn.MaxLength = 50
        xTable.Columns.Add(xColumn)

        xColumn = New DataColumn
        xColumn.ColumnName = "ColCode"
        xColumn.DataType = System.Type.GetType("System.String")
        xColumn.MaxLength = 15
        xTable.Columns.Add(xColumn)

        For xIdx = 0 To MWColArr.Length - 1
            tmpArrIdx = MWArrFindByCurrIdx(xIdx)
            If tmpArrIdx <> -1 Then
                xRow = xTable.NewRow
                xRow.Item("SelFlag") = MWColArr(tmpArrIdx).ColVisible
                xRow.Item("ColName") = MWColArr(tmpArrIdx).ColDesc
                xRow.Item("ColCode") = MWColArr(tmpArrIdx).ColName
                xTable.Rows.Add(xRow)
            End If
        Next

        With tmpWMConf
            .ExpGrid.Sheets(0).DataSource = xTable

            ' Falls back to mwDefaultFont when the grid sheet has no default font set.
            If MainGrid.Sheets(0).DefaultStyle.Font Is Nothing Then
                .TmpFont = mwDefaultFont
            Else
                .TmpFont = MainGrid.Sheets(0).DefaultStyle.Font
            End If

            ' Column 0 holds SelFlag, the first column added, and it is left unlocked so it can be
            ' changed in the dialog.
            .ExpGrid.Sheets(0).Columns(0).Locked = False

            .PassEntryName = FormName


            ' tmpTable is passed twice: as the data source of NewExpGrid and as tmpPassColTbl.
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .tmpPassColTbl = tmpTable

        End With

    End Function

    ''' <summary>
    ''' Shared by six export menu items. sender is passed on to SetExportFlagTrue, together with a
    ''' table of visible column names and a copy of the current rows without the rows hidden in the
    ''' grid.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, ExportToXmlToolStripMenuItem.Click, MnuExpToxlswithHD.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim xRowIdx As Integer
        Dim tmpfrmExport As New frmExport

        Dim xColumn As New DataColumn
        Dim xRow As DataRow
        Dim xNewTable As New DataTable

        Dim i As Integer
        Dim tmpArrIdx As Integer
        Dim xTable As New DataTable
        Dim tmpRowIdx As Integer

        ' This first column has a single-space name and no type set, so it defaults to String. No
        ' value is ever written to it here.
        xColumn = New DataColumn
        xColumn.ColumnName = " "
        xNewTable.Columns.Add(xColumn)

        xColumn = New DataColumn
        xColumn.ColumnName = "ColName"
        xColumn.DataType = System.Type.GetType("System.String")
        xColumn.MaxLength = 50
        xNewTable.Columns.Add(xColumn)

        ' Only visible columns are listed, in current grid order, by their ColName codes.
        For i = 0 To MWColArr.Length - 1
            tmpArrIdx = MWArrFindByCurrIdx(i)
            If tmpArrIdx <> -1 Then
                If MWColArr(tmpArrIdx).ColVisible Then
                    xRow = xNewTable.NewRow
                    xRow.Item("ColName") = MWColArr(tmpArrIdx).ColName
                    xNewTable.Rows.Add(xRow)
                End If
            End If
        Next

        'This is to take care of Sort functionality on the DataGrid Fields
        xTable = tmpDataView.ToTable

        ' Walks grid rows from the bottom. For each hidden row, it removes the first table row
        ' whose ContractId equals the text of the column MWColArr(2) points to. For example, a
        ' hidden row showing 101 removes the first row with ContractId 101. xTable is a new table
        ' from ToTable, so tmpDataView is not changed.
        With MainGrid.Sheets(0)
            For xRowIdx = .Rows.Count - 1 To 0 Step -1
                If .Rows(xRowIdx).Visible = False Then
                    'Remove all the rows from Data Table which become Visible=False since
                    'user has made it as invisible from the DataGrid in Sub MainGrid_Keydown()
                    tmpRowIdx = -1
                    For i = 0 To xTable.Rows.Count - 1
                        If .Cells(xRowIdx, MWColArr(2).ColCurrIdx).Text = xTable.Rows(i).Item("ContractId") Then
                            tmpRowIdx = i
                            Exit For
                        End If
                    Next
                    If Not (tmpRowIdx = -1) Then
                        xTable.Rows.RemoveAt(tmpRowIdx)
                    End If
                End If

            Next xRowIdx

        End With

        ' Passes the column list and filtered rows on, then shows the frmExport default instance
        ' modally.
        SetExportFlagTrue(sender, FormName, xNewTable, xTable)
        frmExport.ShowDialog()

    End Sub
End Class
