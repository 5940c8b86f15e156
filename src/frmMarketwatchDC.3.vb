' Builds and shows a derivatives market-watch grid from the saved settings of the window named
' MarketWatchName. The Load handler applies those settings to the shared column descriptors in
' Init.MWDCColArr (display position, visibility, width, row colours). It then builds tmpTable's
' columns in display order and fills one row per series with FillGrid. Next it binds a sorted
' DataView and styles the columns with ConfMainGrid, then hides the selected series and, in
' touchline mode, rows with no market data. Descriptor indices 0 to 19 are fixed per column, and
' OpenBBO also relies on them when a double-clicked row opens a BBO child form.
#Region " Imports "

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

#End Region


Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region "Window Events"

    ''' <summary>
    ''' The order of steps matters: descriptors are updated before tmpTable gets its columns,
    ''' FillGrid writes by column name so it must follow that, and the row-hiding passes read cells
    ''' only after the grid is bound and configured.
    ''' </summary>
    Private Sub frmMarketwatch_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim col As DataColumn = New DataColumn
        Dim WUCClassRef As Utility.MWDCClass
        Dim MarketwatchWindows As Utility.MarketWatchDCSettings = New Utility.MarketWatchDCSettings
        Dim SortStr As String = ""

        ' With the flag cleared, the first double-click takes the branch in OpenBBO that creates a
        ' new BBO form.
        MWBBOFormOpenFlag = False

        cmbFrozenColumns.SelectedIndex = 0


        '*** New Changes On               08 Jul 2015 ***
        Utility.MakeMWDCColArr()  '*** New Changes On               08 Jul 2015 ***
        LastCol = 0

        ' When no saved settings exist for this name, the whole block is skipped: no columns,
        ' rows, sort or zoom are set, and only the touchline filter and skin below run.
        WUCClassRef = MarketwatchWindows.GetElementByName(MarketWatchName)
        If Not WUCClassRef Is Nothing Then

            ' Touchline mode is on only when SEL_SERIES is exactly "-1"; any other value,
            ' including an empty one, turns it off.
            TouchLineActFlag = IIf(WUCClassRef.SEL_SERIES = "-1", True, False)

            If WUCClassRef.IS_DEFAULT = "Y" Then
                SetAsDefToolStripMnuItem.Checked = True
            Else
                SetAsDefToolStripMnuItem.Checked = False
            End If
            ' Each colour setting must hold at least six comma-separated numbers, foreground RGB
            ' then background RGB; "0,0,0,255,255,255" gives black text on white. Fewer parts
            ' throw IndexOutOfRangeException, and values above 255 make Color.FromArgb throw.
            Dim MWFontColor As String() = WUCClassRef.NOR_ROW_FG_BG_ODD.Split(",")

            GridDefFG_ODD = Color.FromArgb(Val(MWFontColor(0)), Val(MWFontColor(1)), Val(MWFontColor(2)))
            GridDefBG_ODD = Color.FromArgb(Val(MWFontColor(3)), Val(MWFontColor(4)), Val(MWFontColor(5)))

            MWFontColor = WUCClassRef.NOR_ROW_FG_BG_EVEN.Split(",")
            GridDefFG_EVEN = Color.FromArgb(Val(MWFontColor(0)), Val(MWFontColor(1)), Val(MWFontColor(2)))
            GridDefBG_EVEN = Color.FromArgb(Val(MWFontColor(3)), Val(MWFontColor(4)), Val(MWFontColor(5)))

            ' Each SEL_COLUMNS entry is a column name followed by one separator character and a
            ' visibility digit. The last two characters are cut to get the name, and the final
            ' digit 1 makes the column visible. The entry's position n becomes its display index.
            ' Names not found are skipped and keep their earlier index, and an entry shorter than
            ' two characters makes Strings.Left throw.
            Dim cc As String() = WUCClassRef.SEL_COLUMNS.Split(",")
            Dim i, j, k, l, m, n As Integer
            For n = 0 To UBound(cc)
                i = Utility.MWDCArrFindByColName((Strings.Left(cc(n), cc(n).Length - 2)))
                If i = -1 Then Continue For
                Init.MWDCColArr(i).ColCurrIdx = n
                Init.MWDCColArr(i).ColVisible = IIf(Val(Strings.Right(cc(n), 1)) = 1, True, False)
            Next

            ' Descriptors 0 to 19 are filled below in a fixed order, so slot k of DCColorArr and
            ' of Init.MWDCColArr must describe the same column.
            Dim MainGridRef As SheetView = MainGrid.Sheets(0)

            ' The width is the second-to-last comma field: "x,y,z,80,w" gives 80. The whole
            ' setting string is kept in DCColorArr. A non-numeric field makes CInt throw.
            Dim ContractIdArr As String() = WUCClassRef.ContractId.Split(",")
            Dim ColWidth As Integer = CInt(ContractIdArr(ContractIdArr.Length - 2))
            DCColorArr(0) = WUCClassRef.ContractId
            Init.MWDCColArr(0).ColWidth = ColWidth

            Dim ContractCodeArr As String() = WUCClassRef.ContractCode.Split(",")
            ColWidth = CInt(ContractCodeArr(ContractCodeArr.Length - 2))
            DCColorArr(1) = WUCClassRef.ContractCode
            Init.MWDCColArr(1).ColWidth = ColWidth

            Dim FContractIdArr As String() = WUCClassRef.FContractId.Split(",")
            ColWidth = CInt(FContractIdArr(FContractIdArr.Length - 2))
            DCColorArr(2) = WUCClassRef.FContractId
            Init.MWDCColArr(2).ColWidth = ColWidth

            Dim FContractCodeArr As String() = WUCClassRef.FContractCode.Split(",")
            ColWidth = CInt(FContractCodeArr(FContractCodeArr.Length - 2))
            DCColorArr(3) = WUCClassRef.FContractCode
            Init.MWDCColArr(3).ColWidth = ColWidth

            Dim ProductCodeArr As String() = WUCClassRef.ProductCode.Split(",")
            ColWidth = CInt(ProductCodeArr(ProductCodeArr.Length - 2))
            DCColorArr(4) = WUCClassRef.ProductCode
            Init.MWDCColArr(4).ColWidth = ColWidth

            Dim BuyPriceArr As String() = WUCClassRef.BuyPrice.Split(",")
            ColWidth = CInt(BuyPriceArr(BuyPriceArr.Length - 2))
            DCColorArr(5) = WUCClassRef.BuyPrice
            Init.MWDCColArr(5).ColWidth = ColWidth

            Dim BuyQtyArr As String() = WUCClassRef.BuyQty.Split(",")
            ColWidth = CInt(BuyQtyArr(BuyQtyArr.Length - 2))
            DCColorArr(6) = WUCClassRef.BuyQty
            Init.MWDCColArr(6).ColWidth = ColWidth

            Dim SellPriceArr As String() = WUCClassRef.SellPrice.Split(",")
            ColWidth = CInt(SellPriceArr(SellPriceArr.Length - 2))
            DCColorArr(7) = WUCClassRef.SellPrice
            Init.MWDCColArr(7).ColWidth = ColWidth

            Dim SellQtyArr As String() = WUCClassRef.SellQty.Split(",")
            ColWidth = CInt(SellQtyArr(SellQtyArr.Length - 2))
            DCColorArr(8) = WUCClassRef.SellQty
            Init.MWDCColArr(8).ColWidth = ColWidth

            Dim LastTrdPriceArr As String() = WUCClassRef.LastTrdPrice.Split(",")
            ColWidth = CInt(LastTrdPriceArr(LastTrdPriceArr.Length - 2))
            DCColorArr(9) = WUCClassRef.LastTrdPrice
            Init.MWDCColArr(9).ColWidth = ColWidth

            Dim HighPriceArr As String() = WUCClassRef.HighPrice.Split(",")
            ColWidth = CInt(HighPriceArr(HighPriceArr.Length - 2))
            DCColorArr(10) = WUCClassRef.HighPrice
            Init.MWDCColArr(10).ColWidth = ColWidth

            Dim LowPriceArr As String() = WUCClassRef.LowPrice.Split(",")
            ColWidth = CInt(LowPriceArr(LowPriceArr.Length - 2))
            DCColorArr(11) = WUCClassRef.LowPrice
            Init.MWDCColArr(11).ColWidth = ColWidth

            Dim MarektLotArr As String() = WUCClassRef.MarketLot.Split(",")
            ColWidth = CInt(MarektLotArr(MarektLotArr.Length - 2))
            DCColorArr(12) = WUCClassRef.MarketLot
            Init.MWDCColArr(12).ColWidth = ColWidth

            Dim ContractNameArr As String() = WUCClassRef.ContractName.Split(",")
            ColWidth = CInt(ContractNameArr(ContractNameArr.Length - 2))
            DCColorArr(13) = WUCClassRef.ContractName
            Init.MWDCColArr(13).ColWidth = ColWidth

            Dim PQFArr As String() = WUCClassRef.PQF.Split(",")
            ColWidth = CInt(PQFArr(PQFArr.Length - 2))
            DCColorArr(14) = WUCClassRef.PQF
            Init.MWDCColArr(14).ColWidth = ColWidth

            Dim TradingUnitArr As String() = WUCClassRef.TradingUnit.Split(",")
            ColWidth = CInt(TradingUnitArr(TradingUnitArr.Length - 2))
            DCColorArr(15) = WUCClassRef.TradingUnit
            Init.MWDCColArr(15).ColWidth = ColWidth

            Dim MultiplierArr As String() = WUCClassRef.Multiplier.Split(",")
            ColWidth = CInt(MultiplierArr(MultiplierArr.Length - 2))
            DCColorArr(16) = WUCClassRef.Multiplier
            Init.MWDCColArr(16).ColWidth = ColWidth

            Dim VolTradedArr As String() = WUCClassRef.VolTraded.Split(",")
            ColWidth = CInt(VolTradedArr(VolTradedArr.Length - 2))
            DCColorArr(17) = WUCClassRef.VolTraded
            Init.MWDCColArr(17).ColWidth = ColWidth

            Dim ValTradedArr As String() = WUCClassRef.ValTraded.Split(",")
            ColWidth = CInt(ValTradedArr(ValTradedArr.Length - 2))
            DCColorArr(18) = WUCClassRef.ValTraded
            Init.MWDCColArr(18).ColWidth = ColWidth

            Dim AvgTrdPriceArr As String() = WUCClassRef.AvgTrdPrice.Split(",")
            ColWidth = CInt(AvgTrdPriceArr(AvgTrdPriceArr.Length - 2))
            DCColorArr(19) = WUCClassRef.AvgTrdPrice
            Init.MWDCColArr(19).ColWidth = ColWidth

            ' The zoom text goes through Val, so a non-numeric setting yields 0, not an error.
            tmpZoomLevel = Val(WUCClassRef.ZOOMLEVEL)

            Dim SheetViewObj As SheetView = Nothing

            '#### Add Table columns as per MWColArr
            For n = 0 To Init.MWDCColArr.Length - 1
                ' Columns are added by display position, not descriptor order. For position n the
                ' descriptor whose ColCurrIdx is n is looked up, and unused positions are skipped.
                ' This makes tmpTable's column order match the grid order that ConfMainGrid styles
                ' by position.
                i = Utility.MWDCArrFindByCurrIdx(n)
                If i = -1 Then Continue For
                col = New DataColumn
                col.ColumnName = Init.MWDCColArr(i).ColName
                ' ColDataType must be a full type name that Type.GetType resolves. MaxLength is
                ' only meaningful for strings, so it is set only for them.
                col.DataType = Type.GetType(Init.MWDCColArr(i).ColDataType)
                If Init.MWDCColArr(i).ColDataType = "System.String" Then col.MaxLength = Init.MWDCColArr(i).ColDataSize
                col.AllowDBNull = Init.MWDCColArr(i).ColAllowDBNull
                tmpTable.Columns.Add(col)
            Next

            Utility.UpdateAssetCloseInMWArr()
            ' FillGrid runs only after every column exists, because it assigns cells by column
            ' name and an absent name throws.
            FillGrid()

            ' The saved sort keys are joined with commas, and empty keys are skipped so no stray
            ' comma appears. SortStr1 "ContractCode" and SortStr3 "BuyPrice DESC" give
            ' "ContractCode,BuyPrice DESC", while all keys empty leave the view unsorted.
            tmpDataView = New DataView(tmpTable)

            ' New Changes
            If WUCClassRef.SortStr1 <> "" Then
                SortStr = WUCClassRef.SortStr1
                ToolStripComboBox1.Text = WUCClassRef.SortStr1

            End If
            If WUCClassRef.SortStr2 <> "" Then
                If SortStr <> "" Then SortStr = SortStr + ","
                SortStr = SortStr + WUCClassRef.SortStr2
                ToolStripComboBox2.Text = WUCClassRef.SortStr2
            End If
            If WUCClassRef.SortStr3 <> "" Then
                If SortStr <> "" Then SortStr = SortStr + ","
                SortStr = SortStr + WUCClassRef.SortStr3
                ToolStripComboBox3.Text = WUCClassRef.SortStr3
            End If
            If WUCClassRef.SortStr4 <> "" Then
                If SortStr <> "" Then SortStr = SortStr + ","
                SortStr = SortStr + WUCClassRef.SortStr4
                ToolStripComboBox4.Text = WUCClassRef.SortStr4
            End If

            tmpDataView.Sort = SortStr

            ' ConfMainGrid follows the binding so that its headers, widths, visibility and cell
            ' types apply to the columns the data source produced.
            MainGrid.Sheets(0).DataSource = tmpDataView
            ConfMainGrid()

            '#### Show ALL Rows
            For m = MainGrid.Sheets(0).Rows.Count - 1 To 0 Step -1
                ' Every row is made visible first so that the hide pass below starts from a known
                ' state.
                MainGrid.Sheets(0).Rows(m).Visible = True
            Next

            '#### Hide Selected Rows
            Dim ss As String() = WUCClassRef.SEL_SERIES.Split(",")
            ' Here i is reused, first as a descriptor index and then as the ContractCode grid
            ' column. A row is hidden when its cell text exactly equals any SEL_SERIES entry, and
            ' the match is case-sensitive.
            i = Utility.MWDCArrFindByColName("ContractCode")
            If Not i = -1 Then

                i = Init.MWDCColArr(i).ColCurrIdx
                For m = MainGrid.Sheets(0).Rows.Count - 1 To 0 Step -1
                    For n = 0 To ss.Length - 1
                        If MainGrid.Sheets(0).Cells(m, i).Text = ss(n) Then
                            MainGrid.Sheets(0).Rows(m).Visible = False
                        End If
                    Next
                Next
            End If

            Dim dc As DataColumn

            ' The four sort combos offer every table column, so any column can be picked as any of
            ' the four sort keys.
            For Each dc In tmpTable.Columns
                ToolStripComboBox1.Items.Add(dc.ColumnName)
                ToolStripComboBox2.Items.Add(dc.ColumnName)
                ToolStripComboBox3.Items.Add(dc.ColumnName)
                ToolStripComboBox4.Items.Add(dc.ColumnName)
            Next

            udZoomFactor.Value = Val(WUCClassRef.ZOOMLEVEL)


            '#############################    NEW CHANGES On    16   MAR 2015   ################################

            If WUCClassRef.IS_DEFAULT = "Y" Then
                SetAsDefToolStripMnuItem.Checked = True
            Else
                SetAsDefToolStripMnuItem.Checked = False
            End If

            '###################################################################################################
        End If

        '#### Filter Data for TouchLine
        If TouchLineActFlag = True Then

            '#### GET COL IDS
            Dim i, LastIdx, BuyQtyIdx, SellQtyIdx As Integer
            ' A row is hidden only when its last trade price, buy quantity and sell quantity cells
            ' are all empty. FillGrid leaves these cells unset for zero prices or no trades, so
            ' idle series drop out. These lookups are not checked for -1.
            LastIdx = Utility.MWDCArrFindByColName("LastTrdPrice")
            BuyQtyIdx = Utility.MWDCArrFindByColName("BuyQty")
            SellQtyIdx = Utility.MWDCArrFindByColName("SellQty")
            For i = 0 To MainGrid.Sheets(0).Rows.Count - 1
                If String.IsNullOrEmpty(MainGrid.Sheets(0).Cells(i, Init.MWDCColArr(LastIdx).ColCurrIdx).Text) And _
                    String.IsNullOrEmpty(MainGrid.Sheets(0).Cells(i, Init.MWDCColArr(BuyQtyIdx).ColCurrIdx).Text) And _
                    String.IsNullOrEmpty(MainGrid.Sheets(0).Cells(i, Init.MWDCColArr(SellQtyIdx).ColCurrIdx).Text) Then
                    MainGrid.Sheets(0).Rows(i).Visible = False
                End If
            Next
        End If

        ' The adjusted descriptors are copied into MyMWDCColArr, which must be at least as long as
        ' Init.MWDCColArr or CopyTo throws.
        Init.MWDCColArr.CopyTo(MyMWDCColArr, 0)

        SetMarketWatchGridSkin(MainGrid)  '  Added for Skin on 12/04/2018

    End Sub


    ''' <summary>
    ''' Entry 0 of SeriesDCArr is skipped because the loop starts at 1. Each series is matched to
    ''' its market-data slot in MWDCArr (idx) and to its near series in SeriesArr (idx1) to read
    ''' that series' code. The function returns no value.
    ''' </summary>
    Function FillGrid()
        Dim i As Integer
        Dim TempRow As DataRow
        For i = 1 To Init.SeriesDCArr.GetLength(0) - 1

            Dim idx, idx1 As Integer

            'Added for Multi Market on 03 Nov 2014
            idx = FindSeriesDCId(Init.SeriesDCArr(i).SeriesId)
            idx1 = FindSeriesArrIndex(Init.SeriesDCArr(i).NearSeriesId)
            TempRow = tmpTable.NewRow

            TempRow.Item("ContractId") = Init.SeriesDCArr(i).SeriesId
            TempRow.Item("ContractCode") = Init.SeriesDCArr(i).SeriesCode

            TempRow.Item("FContractId") = Init.SeriesDCArr(i).NearSeriesId
            TempRow.Item("FContractCode") = Init.SeriesArr(idx1).SeriesCode

            TempRow.Item("ProductCode") = Init.SeriesDCArr(i).ProdCode
            If Not Init.MWDCArr(idx).BuyPrice = 0 Then
                ' Prices are stored as integers scaled by PriceDenom, so 1234500 with PriceDenom
                ' 10000 shows as 123.45. A zero price leaves both price and quantity cells null,
                ' so those columns must allow nulls.
                TempRow.Item("BuyPrice") = CDbl(Init.MWDCArr(idx).BuyPrice / Init.SeriesDCArr(i).PriceDenom)
                TempRow.Item("BuyQty") = Init.MWDCArr(idx).BuyQty
            End If

            If Not Init.MWDCArr(idx).SellPrice = 0 Then
                TempRow.Item("SellPrice") = CDbl(Init.MWDCArr(idx).SellPrice / Init.SeriesDCArr(i).PriceDenom)
                TempRow.Item("SellQty") = Init.MWDCArr(idx).SellQty
            End If

            TempRow.Item("MarketLot") = Init.SeriesDCArr(i).MarketLot
            TempRow.Item("ContractName") = Init.SeriesDCArr(i).SeriesName
            TempRow.Item("PQF") = GetProductPQF(Init.SeriesDCArr(i).ProdId)
            TempRow.Item("TradingUnit") = GetProductTU(Init.SeriesDCArr(i).ProdId)
            TempRow.Item("Multiplier") = Init.SeriesDCArr(i).Multiplier
            ' Volume and value default to 0, so they are never empty even for series that have not
            ' traded.
            TempRow.Item("VolTraded") = 0
            TempRow.Item("ValTraded") = 0
            ' High, low and last prices are filled only when there is a last price and at least
            ' one trade. Volume and value need only a nonzero last price.
            If Not Init.MWDCArr(idx).LastTradePrice = 0 Then
                If Init.MWDCArr(idx).NoOfTrades > 0 Then

                    TempRow.Item("LastTrdPrice") = CDbl(Init.MWDCArr(idx).LastTradePrice / Init.SeriesDCArr(i).PriceDenom)
                    TempRow.Item("HighPrice") = CDbl(Init.MWDCArr(idx).HighPrice / Init.SeriesDCArr(i).PriceDenom)
                    TempRow.Item("LowPrice") = CDbl(Init.MWDCArr(idx).LowPrice / Init.SeriesDCArr(i).PriceDenom)
                End If

                TempRow.Item("VolTraded") = Init.MWDCArr(idx).TotVol
                ' Traded value is stored in hundredths and divided by 100 here.
                TempRow.Item("ValTraded") = CDbl(Init.MWDCArr(idx).TotValue / 100)

                '*** New Changes On               14 Aug 2014 ***
                If Init.MWDCArr(idx).TotVol <> 0 Then
                    ' The average price is TotValue divided by TotVol times 100 times Multiplier,
                    ' rounded to 2 places. TotValue 5000000, TotVol 100 and Multiplier 5 give
                    ' 5000000 / 50000 = 100.00. The TotVol check prevents a division by zero
                    ' volume.
                    TempRow.Item("AvgTrdPrice") = Math.Round(CDec(Init.MWDCArr(idx).TotValue) / (CDec(Init.MWDCArr(idx).TotVol * 100) * Init.MWDCArr(idx).Multiplier), 2)
                    '*** New Changes On               14 Aug 2014 ***
                End If
            End If

            tmpTable.Rows.Add(TempRow)
        Next
    End Function

    ''' <summary>
    ''' For each display position i, the descriptor placed there (j) supplies the header text,
    ''' alignment, width, visibility and Tag. This works because tmpTable's columns were created in
    ''' this same order.
    ''' </summary>
    Function ConfMainGrid()
        Dim i, j As Integer
        Dim NumberCellType1 As New FarPoint.Win.Spread.CellType.NumberCellType
        With NumberCellType1
            .DecimalPlaces = 0
            .MaximumValue = 9999999
        End With


        Dim NumberCellType5 As New FarPoint.Win.Spread.CellType.NumberCellType
        With NumberCellType5
            .DecimalPlaces = 2
            .MaximumValue = 99999999
        End With

        Dim NumberCellType9 As New FarPoint.Win.Spread.CellType.NumberCellType
        With NumberCellType9
            .DecimalPlaces = 4
            .MaximumValue = 9999999999.9999
        End With

        With MainGrid.Sheets(0)

            .ColumnHeader.RowCount = 1

            For i = 0 To Init.MWDCColArr.Length - 1
                j = Utility.MWDCArrFindByCurrIdx(i)
                If j = -1 Then Continue For
                .ColumnHeader.Cells(0, i).Text = Init.MWDCColArr(j).ColDesc
                ' Numeric columns are right-aligned in both the header and the cells, and every
                ' other type is left-aligned.
                .ColumnHeader.Cells(0, i).HorizontalAlignment = IIf(Init.MWDCColArr(j).ColType = Init.eMWColType.NUMERIC, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center

                .Columns(i).Width = Init.MWDCColArr(j).ColWidth
                .Columns(i).HorizontalAlignment = IIf(Init.MWDCColArr(j).ColType = Init.eMWColType.NUMERIC, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                .Columns(i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Visible = Init.MWDCColArr(j).ColVisible
                ' The Tag keeps the column name, so a grid column can be traced back to its data
                ' column whatever its display position.
                .Columns(i).Tag = Init.MWDCColArr(j).ColName
                ' Only columns with scale 4 get a special cell type, the four-decimal number cell
                ' type. The others keep the type the binding gave them.
                If Init.MWDCColArr(j).ColScale = 4 Then .Columns(i).CellType = NumberCellType9
            Next
        End With

        SetGridRow(MainGrid, 0)
        SetGridSkin(MainGrid)

        SetMarketWatchGridSkin(MainGrid)  '  Added for Skin on 12/04/2018

    End Function


    Private Sub MainGrid_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles MainGrid.CellClick
        ' Each click on the grid stamps Start.ALOStartTime with the current time. The double-click
        ' handler does the same before opening the BBO form.
        Start.ALOStartTime = Now
    End Sub

    Private Sub MainGrid_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles MainGrid.CellDoubleClick
        Start.ALOStartTime = Now
        OpenBBO()
    End Sub

    ''' <summary>
    ''' Series id, near contract id and multiplier come from descriptors 0, 2 and 16 through their
    ''' ColCurrIdx. They are read from the active row wherever SEL_COLUMNS placed those columns, and
    ''' even when the columns are hidden.
    ''' </summary>
    Private Sub OpenBBO()
        ' An open BBO form is closed and the flag is cleared, so the check below falls to the Else
        ' branch and a new form is built for the active row.
        If Not MWBBOFormRef Is Nothing Then
            MWBBOFormRef.Close()
            MWBBOFormOpenFlag = False
        End If
        If MWBBOFormOpenFlag Then
            MWBBOFormRef.SeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, Init.MWDCColArr(0).ColCurrIdx).Value
            MWBBOFormRef.FContractId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, Init.MWDCColArr(2).ColCurrIdx).Value
            MWBBOFormRef.Multiplier = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, Init.MWDCColArr(16).ColCurrIdx).Value
            MWBBOFormRef.MWActiveIdx = MainGrid.ActiveSheet.ActiveRowIndex
            ' The BBO form receives only a text label for the state of BCastFetchTimer, not the
            ' timer itself.
            MWBBOFormRef.TimerStatus = IIf(BCastFetchTimer.Enabled = True, "Timer On", "Timer Off")
            If Not MWBBOFormRef.QueryFlag Then
                MWBBOFormRef.QueryMWBBO_New()
                MWBBOFormRef.Refresh()
                MWBBOFormRef.QueryFlag = False
                MWBBOFormRef.Show()
            End If
            MWBBOFormRef.BringToFront()
            MWBBOFormRef.Show()
        Else
            ' The new form gets a reference back to this window and is shown as an MDI child of
            ' Start. It is undocked and set to a normal window state, which happens after Show.
            MWBBOFormOpenFlag = True
            MWBBOFormRef = New frmMWDCBBO
            MWBBOFormRef.MWFormRef = Me
            MWBBOFormRef.SeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, Init.MWDCColArr(0).ColCurrIdx).Value
            MWBBOFormRef.FContractId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, Init.MWDCColArr(2).ColCurrIdx).Value
            MWBBOFormRef.Multiplier = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, Init.MWDCColArr(16).ColCurrIdx).Value
            MWBBOFormRef.MWActiveIdx = MainGrid.ActiveSheet.ActiveRowIndex
            MWBBOFormRef.TimerStatus = IIf(BCastFetchTimer.Enabled = True, "Timer On", "Timer Off")
            MWBBOFormRef.MdiParent = Start
            MWBBOFormRef.BringToFront()
            MWBBOFormRef.Dock = Windows.Forms.DockStyle.None
            MWBBOFormRef.QueryFlag = False
            MWBBOFormRef.Show()
            MWBBOFormRef.WindowState = FormWindowState.Normal
        End If

    End Sub

#End Region

End Class
