' Loads a saved market-watch layout and shows one grid row per series, built from live market
' data. The load handler looks up the settings entry for MarketWatchName. It applies that entry's
' colours, column order, visibility and widths to Init.MWColArr, then builds tmpTable's columns in
' display order. FillGrid then adds the rows, and a sorted DataView over tmpTable is bound to
' MainGrid. ConfMainGrid formats the bound columns by display position, which works because the
' table columns were added in that same order. Rows are then hidden by the saved series list or,
' in touchline mode, when they show no activity.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Collections.Generic

Partial Public Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When no settings entry matches MarketWatchName, the whole layout block is skipped and the
    ''' grid is never bound. The touchline pass and the copy into MyMWColArr still run, using
    ''' whatever TouchLineActFlag already held.
    ''' </summary>
    Private Sub frmMarketwatch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim MyDataColumn As New DataColumn
        Dim MyMWObj As MWClass
        Dim MyMWSetting As New MarketWatchSettings
        Dim strsortfield As String = ""

        MWBBOFormOpenFlag = False

        cmbFrozenColumns.SelectedIndex = 0

        MakeMWColArr()
        LastCol = 0

        Dim ColSplitArr() As String
        Dim ColCrlSplitArr() As String
        Dim ColSplitArr1() As String
        Dim ColSplitArr2() As String
        Dim ColSplitArr3() As String
        Dim ColSplitArr4() As String
        Dim ColSplitArr5() As String
        Dim ColSplitArr6() As String
        Dim ColSplitArr7() As String
        Dim ColSplitArr8() As String
        Dim ColSplitArr9() As String
        Dim ColSplitArr10() As String
        Dim ColSplitArr11() As String
        Dim ColSplitArr12() As String
        Dim ColSplitArr13() As String
        Dim ColSplitArr14() As String
        Dim ColSplitArr15() As String
        Dim ColSplitArr16() As String
        Dim ColSplitArr17() As String
        Dim ColSplitArr18() As String
        Dim ColSplitArr19() As String
        Dim ColSplitArr20() As String
        Dim ColSplitArr21() As String
        Dim ColSplitArr22() As String
        Dim ColSplitArr23() As String
        Dim ColSplitArr24() As String
        Dim ColSplitArr25() As String
        Dim ColSplitArr26() As String
        Dim ColSplitArr27() As String
        Dim ColSplitArr28() As String
        Dim ColSplitArr31() As String
        Dim ColSplitArr32() As String
        Dim ColSplitArr33() As String

        Dim tmpIxCols As Integer
        Dim tmpIxCode As Integer
        Dim tmpIxFields As Integer

        Dim tmpMWName As String = MarketWatchName
        MyMWObj = MyMWSetting.GetElementByName(tmpMWName)

        If Not MyMWObj Is Nothing Then

            ' A SEL_SERIES of exactly "-1" turns on touchline mode, which later hides inactive
            ' rows. Any other value, such as "ABC,XYZ", leaves it off and is treated as a list of
            ' codes to hide.
            TouchLineActFlag = IIf(MyMWObj.SEL_SERIES = "-1", True, False)

            If MyMWObj.IS_DEFAULT = "Y" Then
                SetAsDefToolStripMnuItem.Checked = True
            Else
                SetAsDefToolStripMnuItem.Checked = False
            End If

            Dim ColorSplitArr() As String
            ' The setting holds six comma-separated numbers: foreground R,G,B then background
            ' R,G,B. For example "0,0,0,255,255,255" gives black on white. Val turns a non-numeric
            ' field into 0. Fewer than six fields throws an index error, and a value outside 0-255
            ' makes Color.FromArgb throw.
            ColorSplitArr = MyMWObj.NOR_ROW_FG_BG_ODD.Split(",")
            GridDefFG_ODD = Color.FromArgb(Val(ColorSplitArr(0)), Val(ColorSplitArr(1)), Val(ColorSplitArr(2)))
            GridDefBG_ODD = Color.FromArgb(Val(ColorSplitArr(3)), Val(ColorSplitArr(4)), Val(ColorSplitArr(5)))

            ColorSplitArr = MyMWObj.NOR_ROW_FG_BG_EVEN.Split(",")
            GridDefFG_EVEN = Color.FromArgb(Val(ColorSplitArr(0)), Val(ColorSplitArr(1)), Val(ColorSplitArr(2)))
            GridDefBG_EVEN = Color.FromArgb(Val(ColorSplitArr(3)), Val(ColorSplitArr(4)), Val(ColorSplitArr(5)))

            ' Each entry is a column name followed by two characters, the last of which is the
            ' visibility flag. For example "BuyQty:1" gives the name "BuyQty", shown. The entry's
            ' position in the list becomes that column's ColCurrIdx, which is its display
            ' position. An entry shorter than two characters makes Left throw.
            ColCrlSplitArr = MyMWObj.SEL_COLUMNS.Split(",")

            For MyCount As Integer = 0 To UBound(ColCrlSplitArr)
                tmpIxCols = MWArrFindByColName(Microsoft.VisualBasic.Left(ColCrlSplitArr(MyCount), ColCrlSplitArr(MyCount).Length - 2))
                ' Names not found in the column metadata are skipped, so their ColCurrIdx is not
                ' updated from this list.
                If tmpIxCols = -1 Then Continue For
                Init.MWColArr(tmpIxCols).ColCurrIdx = MyCount
                ' Only a trailing 1 makes the column visible; any other character hides it.
                Init.MWColArr(tmpIxCols).ColVisible = IIf(Val(Microsoft.VisualBasic.Right(ColCrlSplitArr(MyCount), 1)) = 1, True, False)
            Next

            Dim MyMWCurrSheet As SheetView

            MyMWCurrSheet = MainGrid.Sheets(0)

            ' Each per-column setting is comma-separated, and its second-to-last field is the
            ' width. For example a string ending ",120,0" gives width 120. The full string is kept
            ' in ColorArr at the same index as the column. A non-numeric width makes the implicit
            ' conversion to Integer throw, and fewer than two fields gives an index error.
            ColSplitArr = MyMWObj.ContractType.Split(",")
            Dim tmpval As Integer
            tmpval = ColSplitArr(ColSplitArr.Length - 2)
            ColorArr(0) = MyMWObj.ContractType
            Init.MWColArr(0).ColWidth = tmpval

            ColSplitArr1 = MyMWObj.ContractCode.Split(",")
            tmpval = ColSplitArr1(ColSplitArr1.Length - 2)
            ColorArr(1) = MyMWObj.ContractCode
            Init.MWColArr(1).ColWidth = tmpval

            ColSplitArr2 = MyMWObj.ContractId.Split(",")
            tmpval = ColSplitArr2(ColSplitArr2.Length - 2)
            ColorArr(2) = MyMWObj.ContractId
            Init.MWColArr(2).ColWidth = tmpval

            ColSplitArr3 = MyMWObj.ProductCode.Split(",")
            tmpval = ColSplitArr3(ColSplitArr3.Length - 2)
            ColorArr(3) = MyMWObj.ProductCode
            Init.MWColArr(3).ColWidth = tmpval


            ColSplitArr4 = MyMWObj.BuySpread.Split(",")
            tmpval = ColSplitArr4(ColSplitArr4.Length - 2)
            ColorArr(4) = MyMWObj.BuySpread
            Init.MWColArr(4).ColWidth = tmpval


            ColSplitArr5 = MyMWObj.BuyPrice.Split(",")
            tmpval = ColSplitArr5(ColSplitArr5.Length - 2)
            ColorArr(5) = MyMWObj.BuyPrice
            Init.MWColArr(5).ColWidth = tmpval

            ColSplitArr6 = MyMWObj.BuyQty.Split(",")
            tmpval = ColSplitArr6(ColSplitArr6.Length - 2)
            ColorArr(6) = MyMWObj.BuyQty
            Init.MWColArr(6).ColWidth = tmpval

            ColSplitArr7 = MyMWObj.SellSpread.Split(",")
            tmpval = ColSplitArr7(ColSplitArr7.Length - 2)
            ColorArr(7) = MyMWObj.SellSpread
            Init.MWColArr(7).ColWidth = tmpval

            ColSplitArr8 = MyMWObj.SellPrice.Split(",")
            tmpval = ColSplitArr8(ColSplitArr8.Length - 2)
            ColorArr(8) = MyMWObj.SellPrice
            Init.MWColArr(8).ColWidth = tmpval


            ColSplitArr9 = MyMWObj.SellQty.Split(",")
            tmpval = ColSplitArr9(ColSplitArr9.Length - 2)
            ColorArr(9) = MyMWObj.SellQty
            Init.MWColArr(9).ColWidth = tmpval


            ColSplitArr10 = MyMWObj.LastTrdPrice.Split(",")
            tmpval = ColSplitArr10(ColSplitArr10.Length - 2)
            ColorArr(10) = MyMWObj.LastTrdPrice
            Init.MWColArr(10).ColWidth = tmpval

            ColSplitArr11 = MyMWObj.ClosePrice.Split(",")
            tmpval = ColSplitArr11(ColSplitArr11.Length - 2)
            ColorArr(11) = MyMWObj.ClosePrice
            Init.MWColArr(11).ColWidth = tmpval


            ' DeviationPerc uses index 12, between ClosePrice and HighPrice. The literal indices,
            ' not the numbers in the array variable names, decide which Init.MWColArr entry each
            ' setting updates.
            ColSplitArr32 = MyMWObj.DeviationPerc.Split(",")
            tmpval = ColSplitArr32(ColSplitArr32.Length - 2)
            ColorArr(12) = MyMWObj.DeviationPerc
            Init.MWColArr(12).ColWidth = tmpval


            ColSplitArr12 = MyMWObj.HighPrice.Split(",")
            tmpval = ColSplitArr12(ColSplitArr12.Length - 2)
            ColorArr(13) = MyMWObj.HighPrice
            Init.MWColArr(13).ColWidth = tmpval

            ColSplitArr13 = MyMWObj.LowPrice.Split(",")
            tmpval = ColSplitArr13(ColSplitArr13.Length - 2)
            ColorArr(14) = MyMWObj.LowPrice
            Init.MWColArr(14).ColWidth = tmpval

            ColSplitArr14 = MyMWObj.CostOfCarry.Split(",")
            tmpval = ColSplitArr14(ColSplitArr14.Length - 2)
            ColorArr(15) = MyMWObj.CostOfCarry
            Init.MWColArr(15).ColWidth = tmpval


            ColSplitArr15 = MyMWObj.MarketLot.Split(",")
            tmpval = ColSplitArr15(ColSplitArr15.Length - 2)
            ColorArr(16) = MyMWObj.MarketLot
            Init.MWColArr(16).ColWidth = tmpval


            ColSplitArr16 = MyMWObj.ProductType.Split(",")
            tmpval = ColSplitArr16(ColSplitArr16.Length - 2)
            ColorArr(17) = MyMWObj.ProductType
            Init.MWColArr(17).ColWidth = tmpval


            ColSplitArr17 = MyMWObj.Maturity.Split(",")
            tmpval = ColSplitArr17(ColSplitArr17.Length - 2)
            ColorArr(18) = MyMWObj.Maturity
            Init.MWColArr(18).ColWidth = tmpval


            ColSplitArr18 = MyMWObj.UnderlyingCode.Split(",")
            tmpval = ColSplitArr18(ColSplitArr18.Length - 2)
            ColorArr(19) = MyMWObj.UnderlyingCode
            Init.MWColArr(19).ColWidth = tmpval


            ColSplitArr19 = MyMWObj.UnderlyingValue.Split(",")
            tmpval = ColSplitArr19(ColSplitArr19.Length - 2)
            ColorArr(20) = MyMWObj.UnderlyingValue
            Init.MWColArr(20).ColWidth = tmpval


            ColSplitArr20 = MyMWObj.ContractName.Split(",")
            tmpval = ColSplitArr20(ColSplitArr20.Length - 2)
            ColorArr(21) = MyMWObj.ContractName
            Init.MWColArr(21).ColWidth = tmpval


            ColSplitArr21 = MyMWObj.PrevOpenInt.Split(",")
            tmpval = ColSplitArr21(ColSplitArr21.Length - 2)
            ColorArr(22) = MyMWObj.PrevOpenInt
            Init.MWColArr(22).ColWidth = tmpval


            ColSplitArr22 = MyMWObj.OpenInt.Split(",")
            tmpval = ColSplitArr22(ColSplitArr22.Length - 2)
            ColorArr(23) = MyMWObj.OpenInt
            Init.MWColArr(23).ColWidth = tmpval

            ColSplitArr23 = MyMWObj.ChangeInOpenInt.Split(",")
            tmpval = ColSplitArr23(ColSplitArr23.Length - 2)
            ColorArr(24) = MyMWObj.ChangeInOpenInt
            Init.MWColArr(24).ColWidth = tmpval


            ColSplitArr24 = MyMWObj.PQF.Split(",")
            tmpval = ColSplitArr24(ColSplitArr24.Length - 2)
            ColorArr(25) = MyMWObj.PQF
            Init.MWColArr(25).ColWidth = tmpval

            ColSplitArr25 = MyMWObj.TradingUnit.Split(",")
            tmpval = ColSplitArr25(ColSplitArr25.Length - 2)
            ColorArr(26) = MyMWObj.TradingUnit
            Init.MWColArr(26).ColWidth = tmpval


            ColSplitArr26 = MyMWObj.Multiplier.Split(",")
            tmpval = ColSplitArr26(ColSplitArr26.Length - 2)
            ColorArr(27) = MyMWObj.Multiplier
            Init.MWColArr(27).ColWidth = tmpval


            ColSplitArr27 = MyMWObj.VolTraded.Split(",")
            tmpval = ColSplitArr27(ColSplitArr27.Length - 2)
            ColorArr(28) = MyMWObj.VolTraded
            Init.MWColArr(28).ColWidth = tmpval

            ColSplitArr28 = MyMWObj.ValTraded.Split(",")
            tmpval = ColSplitArr28(ColSplitArr28.Length - 2)
            ColorArr(29) = MyMWObj.ValTraded
            Init.MWColArr(29).ColWidth = tmpval


            ColSplitArr33 = MyMWObj.AvgTrdPrice.Split(",")
            tmpval = ColSplitArr33(ColSplitArr33.Length - 2)
            ColorArr(30) = MyMWObj.AvgTrdPrice
            Init.MWColArr(30).ColWidth = tmpval

            ' Val returns 0 for a non-numeric zoom setting.
            tmpZoomLevel = Val(MyMWObj.ZOOMLEVEL)


            MyMWCurrSheet = Nothing

            ' Display positions are walked from 0 upward, and each time the column whose
            ' ColCurrIdx equals that position is added. This makes tmpTable's column order match
            ' the grid's column order. FillGrid writes cells by column name, so every name it
            ' writes must be a column added here, or the row assignment throws.
            For tmpIxFields = 0 To Init.MWColArr.Length - 1
                tmpIxCode = MWArrFindByCurrIdx(tmpIxFields)
                If tmpIxCode = -1 Then Continue For
                MyDataColumn = New DataColumn
                MyDataColumn.ColumnName = Init.MWColArr(tmpIxCode).ColName
                MyDataColumn.DataType = Type.GetType(Init.MWColArr(tmpIxCode).ColDataType)
                ' MaxLength is applied to string columns only; other types ignore ColDataSize.
                If Init.MWColArr(tmpIxCode).ColDataType = "System.String" Then MyDataColumn.MaxLength = Init.MWColArr(tmpIxCode).ColDataSize
                MyDataColumn.AllowDBNull = Init.MWColArr(tmpIxCode).ColAllowDBNull
                tmpTable.Columns.Add(MyDataColumn)
            Next


            UpdateAssetCloseInMWArr()
            FillGrid()
            ' The view is created after the rows are filled. The grid binds to the view, so
            ' sorting reorders the view and leaves tmpTable unchanged.
            tmpDataView = New DataView(tmpTable)

            ' Up to four saved sort fields are joined with commas, and empty ones are skipped. For
            ' example SortStr1 "ContractCode", an empty SortStr2 and SortStr3 "Maturity" give
            ' "ContractCode,Maturity". A field that names no table column makes the Sort
            ' assignment throw.
            If MyMWObj.SortStr1 <> "" Then
                strsortfield = MyMWObj.SortStr1
                ToolStripComboBox1.Text = MyMWObj.SortStr1
            End If
            If MyMWObj.SortStr2 <> "" Then
                If strsortfield <> "" Then strsortfield = strsortfield & ","
                strsortfield = strsortfield & MyMWObj.SortStr2
                ToolStripComboBox2.Text = MyMWObj.SortStr2
            End If
            If MyMWObj.SortStr3 <> "" Then
                If strsortfield <> "" Then strsortfield = strsortfield & ","
                strsortfield = strsortfield & MyMWObj.SortStr3
                ToolStripComboBox3.Text = MyMWObj.SortStr3
            End If
            If MyMWObj.SortStr4 <> "" Then
                If strsortfield <> "" Then strsortfield = strsortfield & ","
                strsortfield = strsortfield & MyMWObj.SortStr4
                ToolStripComboBox4.Text = MyMWObj.SortStr4
            End If

            tmpDataView.Sort = strsortfield
            MainGrid.Sheets(0).DataSource = tmpDataView

            ' This runs after the data source is set, so the header text, widths, visibility and
            ' cell types it sets apply to the bound columns.
            ConfMainGrid()

            Dim tmpddd As Integer
            tmpddd = Me.MainGrid.Sheets(0).Rows.Count() - 1

            ' Every row is made visible first so that the two hiding passes below start from a
            ' clean state.
            For MyCount As Integer = tmpddd To 0 Step -1
                MainGrid.Sheets(0).Rows(MyCount).Visible = True
            Next

            ' Each row whose ContractCode cell text equals any SEL_SERIES entry is hidden. The
            ' cell is addressed by ColCurrIdx because a grid column's index is its display
            ' position. With "-1" only a code that is literally "-1" would match, so in touchline
            ' mode the later pass does the hiding.
            ColSplitArr31 = MyMWObj.SEL_SERIES.Split(",")
            tmpIxCode = MWArrFindByColName("ContractCode")
            If Not tmpIxCode = -1 Then
                tmpIxCode = Init.MWColArr(tmpIxCode).ColCurrIdx
                For MyCount As Integer = MainGrid.Sheets(0).Rows.Count - 1 To 0 Step -1
                    For tmpIxFields = 0 To ColSplitArr31.Length - 1
                        If MainGrid.Sheets(0).Cells(MyCount, tmpIxCode).Text = ColSplitArr31(tmpIxFields) Then
                            MainGrid.Sheets(0).Rows(MyCount).Visible = False
                        End If
                    Next
                Next
            End If

            ' The sort combos list the table's columns in display order. Their Text was set
            ' earlier from the saved sort fields, before these items existed.
            For Each MyCol As DataColumn In tmpTable.Columns
                ToolStripComboBox1.Items.Add(MyCol.ColumnName)
                ToolStripComboBox2.Items.Add(MyCol.ColumnName)
                ToolStripComboBox3.Items.Add(MyCol.ColumnName)
                ToolStripComboBox4.Items.Add(MyCol.ColumnName)
            Next


            ' A value outside the control's Minimum/Maximum makes the Value assignment throw.
            udZoomFactor.Value = Val(MyMWObj.ZOOMLEVEL)


            If MyMWObj.IS_DEFAULT = "Y" Then
                SetAsDefToolStripMnuItem.Checked = True
            Else
                SetAsDefToolStripMnuItem.Checked = False
            End If
        End If


        ' In touchline mode, a row is hidden when its LastTrdPrice, BuyQty and SellQty cells are
        ' all empty and the column at Init.MWColArr(23) reads zero. Per the width mapping above,
        ' that column is OpenInt. For example, a row with no quotes, no trades and OpenInt 0 is
        ' hidden, but the same row with OpenInt 500 stays. If any of the three names is not found,
        ' indexing Init.MWColArr with -1 throws.
        If TouchLineActFlag = True Then

            Dim tmpIxCol_LastTrdPrice As Integer
            Dim tmpIxCol_StrategyQty As Integer
            Dim tmpIxCol_StrategyPrice As Integer

            tmpIxCol_LastTrdPrice = MWArrFindByColName("LastTrdPrice")
            tmpIxCol_StrategyQty = MWArrFindByColName("BuyQty")
            tmpIxCol_StrategyPrice = MWArrFindByColName("SellQty")


            For MyCount As Integer = 0 To Me.MainGrid.Sheets(0).Rows.Count() - 1

                ' And does not short-circuit, so all four cells are read for every row. An empty
                ' OpenInt text gives Val 0 and counts as zero.
                If String.IsNullOrEmpty(MainGrid.Sheets(0).Cells(MyCount, Init.MWColArr(tmpIxCol_LastTrdPrice).ColCurrIdx).Text) And
                     String.IsNullOrEmpty(MainGrid.Sheets(0).Cells(MyCount, Init.MWColArr(tmpIxCol_StrategyQty).ColCurrIdx).Text) And
                     String.IsNullOrEmpty(MainGrid.Sheets(0).Cells(MyCount, Init.MWColArr(tmpIxCol_StrategyPrice).ColCurrIdx).Text) And
                     (Val(MainGrid.Sheets(0).Cells(MyCount, Init.MWColArr(23).ColCurrIdx).Text) = 0) Then
                    MainGrid.Sheets(0).Rows(MyCount).Visible = False

                End If
            Next
        End If

        ' CopyTo needs MyMWColArr to be at least as long as Init.MWColArr, or it throws.
        Init.MWColArr.CopyTo(MyMWColArr, 0)
        SetMarketWatchGridSkin(MainGrid)
    End Sub


    ''' <summary>
    ''' Adds one DataRow to tmpTable for each SeriesArr entry from index 1; index 0 is skipped.
    ''' Prices in Init.MWArr are scaled integers divided by the series' PriceDenom for display. For
    ''' example a BuyPrice of 12345 with PriceDenom 100 shows as 123.45. Cells that are not assigned
    ''' stay DBNull.
    ''' </summary>
    Public Function FillGrid()
        Dim Ix As Integer
        Dim NrIx As Integer
        Dim FbsIx As Integer
        Dim Ss As Integer
        Dim Sp As Integer
        Dim Bs As Integer
        Dim Bp As Integer
        Dim FarSq As Integer
        Dim FarBq As Integer
        Dim Sq As Integer
        Dim Bq As Integer
        Dim FarLtp As Integer
        Dim Ltp As Integer


        For Ix = 1 To SeriesArr.GetLength(0) - 1
            NrIx = FindSeriesId(SeriesArr(Ix).SeriesId)

            Dim MyNewRow As DataRow = tmpTable.NewRow
            MyNewRow("ContractType") = SeriesArr(Ix).SeriesType
            MyNewRow("ContractCode") = SeriesArr(Ix).SeriesCode
            MyNewRow("ContractId") = SeriesArr(Ix).SeriesId
            MyNewRow("ProductCode") = SeriesArr(Ix).ProdCode
            MyNewRow("MarketLot") = SeriesArr(Ix).MarketLot
            MyNewRow("ProductType") = SeriesArr(Ix).ProdType
            MyNewRow("Maturity") = SeriesArr(Ix).SeriesExpDate
            MyNewRow("UnderlyingCode") = GetAssetCode(GetProductIdfromSeriesId(SeriesArr(Ix).SeriesId))
            MyNewRow("ContractName") = SeriesArr(Ix).SeriesName

            MyNewRow("PQF") = GetProductPQF(GetProductIdfromSeriesId(SeriesArr(Ix).SeriesId))
            MyNewRow("TradingUnit") = GetProductTU(GetProductIdfromSeriesId(SeriesArr(Ix).SeriesId))
            MyNewRow("Multiplier") = SeriesArr(Ix).Multiplier
            ' Both volume and value start at 0 so rows with no trades show zero rather than an
            ' empty cell.
            MyNewRow("VolTraded") = 0
            MyNewRow("ValTraded") = 0

            ' AssetValue is written only when positive; otherwise the cell stays null.
            If Init.MWArr(NrIx).AssetValue > 0 Then
                MyNewRow("AssetValue") = Init.MWArr(NrIx).AssetValue / SeriesArr(Ix).PriceDenom
            End If

            ' Quotes and trade fields are filled only for non-spread series that have a non-zero
            ' close price. Spread series ("S") get their own values further down. This condition
            ' also keeps ClosePrice non-zero for the DeviationPerc division.
            If Init.MWArr(NrIx).ClosePrice <> 0 And SeriesArr(Ix).SeriesType <> "S" Then


                ' A side with price 0 leaves both its price and quantity empty.
                If Init.MWArr(NrIx).BuyPrice <> 0 Then
                    MyNewRow("BuyPrice") = Init.MWArr(NrIx).BuyPrice / SeriesArr(Ix).PriceDenom
                    MyNewRow("BuyQty") = Init.MWArr(NrIx).BuyQty
                End If


                If Init.MWArr(NrIx).SellPrice <> 0 Then
                    MyNewRow("SellPrice") = Init.MWArr(NrIx).SellPrice / SeriesArr(Ix).PriceDenom
                    MyNewRow("SellQty") = Init.MWArr(NrIx).SellQty
                End If

                If Init.MWArr(NrIx).LastTradePrice <> 0 Then

                    If Init.MWArr(NrIx).NoOfTrades > 0 Then
                        MyNewRow("LastTrdPrice") = Init.MWArr(NrIx).LastTradePrice / SeriesArr(Ix).PriceDenom
                        ' Both prices share the same scale, so the percentage is taken on the raw
                        ' values. For example close 10000 and last 10250 give 2.5.
                        MyNewRow("DeviationPerc") = ((Init.MWArr(NrIx).LastTradePrice - Init.MWArr(NrIx).ClosePrice) * 100) / Init.MWArr(NrIx).ClosePrice
                        MyNewRow("HighPrice") = Init.MWArr(NrIx).HighPrice / SeriesArr(Ix).PriceDenom
                        MyNewRow("LowPrice") = Init.MWArr(NrIx).LowPrice / SeriesArr(Ix).PriceDenom
                    End If

                    ' Volume and value are written whenever a last trade price exists, even when
                    ' NoOfTrades is 0 and the price columns above stay empty.
                    MyNewRow("VolTraded") = Init.MWArr(NrIx).TotVol

                    MyNewRow("ValTraded") = Init.MWArr(NrIx).TotValue / 100

                    If Init.MWArr(NrIx).TotVol <> 0 Then
                        ' The average is TotValue / (TotVol × 100 × Multiplier), rounded to 2
                        ' decimals. For example TotValue 5,000,000, TotVol 100 and Multiplier 1
                        ' give 500.00. The TotVol check avoids a zero volume, but a zero
                        ' Multiplier would still make the Decimal division throw.
                        MyNewRow("AvgTrdPrice") = Math.Round(CDec((CDec(Init.MWArr(NrIx).TotValue) / CDec(CDec(Init.MWArr(NrIx).TotVol * 100) * Init.MWArr(NrIx).Multiplier))), 2)

                    End If
                End If
            End If

            ' Close price is shown for every series type, spreads included, whenever it is
            ' non-zero.
            If Init.MWArr(NrIx).ClosePrice <> 0 Then
                MyNewRow("ClosePrice") = Init.MWArr(NrIx).ClosePrice / SeriesArr(Ix).PriceDenom
            End If

            MyNewRow("PrevOpenInt") = Init.MWArr(NrIx).PrevOpenInt
            MyNewRow("OpenInt") = Init.MWArr(NrIx).OpenInt
            ' The change is current minus previous, so for example 1200 − 1000 gives 200.
            MyNewRow("ChangeInOpenInt") = Init.MWArr(NrIx).OpenInt - Init.MWArr(NrIx).PrevOpenInt

            ' For a spread series, the quotes of the near and far legs are read. Bs/Bp are the
            ' near leg's sell/buy, and Ss/Sp are the far leg's sell/buy. Each leg's last price
            ' counts only if that leg has trades.
            If SeriesArr(Ix).SeriesType = "S" Then
                FbsIx = NrIx
                NrIx = FindSeriesId(SeriesArr(Ix).NearSeriesId)
                Bs = Init.MWArr(NrIx).SellPrice
                Bp = Init.MWArr(NrIx).BuyPrice

                Bq = Init.MWArr(NrIx).BuyQty
                Sq = Init.MWArr(NrIx).SellQty
                Ltp = IIf(Init.MWArr(NrIx).NoOfTrades > 0, Init.MWArr(NrIx).LastTradePrice, 0)

                NrIx = FindSeriesId(SeriesArr(Ix).FarSeriesId)
                Ss = Init.MWArr(NrIx).SellPrice
                Sp = Init.MWArr(NrIx).BuyPrice

                FarBq = Init.MWArr(NrIx).BuyQty
                FarSq = Init.MWArr(NrIx).SellQty
                FarLtp = IIf(Init.MWArr(NrIx).NoOfTrades > 0, Init.MWArr(NrIx).LastTradePrice, 0)


                ' NrIx is set back to the spread series' own index after being reused for the
                ' legs.
                NrIx = FbsIx

                ' The sell spread is far sell minus near buy, and both must be positive. For
                ' example 10300 and 10100 with PriceDenom 100 give "[2.0000]". Its quantity is the
                ' smaller of the far sell qty and the near buy qty.
                If Ss > 0 And Bp > 0 Then
                    MyNewRow("SellSpread") = "[" & Format(((Ss - Bp) / SeriesArr(Ix).PriceDenom), "####0.0000") & "]"


                    ' With EnableSpreadFlag set, the spread also fills the SellPrice/SellQty cells
                    ' as a four-decimal string. Otherwise those cells stay empty, because the
                    ' quote block above skips "S" rows.
                    If EnableSpreadFlag = True Then
                        MyNewRow("SellPrice") = Format(((Ss - Bp) / SeriesArr(Ix).PriceDenom), "####0.0000")
                        MyNewRow("SellQty") = Math.Min(FarSq, Bq)
                    End If

                Else
                    MyNewRow("SellSpread") = ""

                    If EnableSpreadFlag = True Then
                        MyNewRow("SellPrice") = DBNull.Value
                        MyNewRow("SellQty") = DBNull.Value
                    End If
                End If

                ' The buy spread is far buy minus near sell. Its quantity is the smaller of the
                ' far buy qty and the near sell qty.
                If Sp > 0 And Bs > 0 Then
                    MyNewRow("BuySpread") = "[" & Format(((Sp - Bs) / SeriesArr(Ix).PriceDenom), "####0.0000") & "]"

                    If EnableSpreadFlag = True Then
                        MyNewRow("BuyPrice") = Format(((Sp - Bs) / SeriesArr(Ix).PriceDenom), "####0.0000")
                        MyNewRow("BuyQty") = Math.Min(FarBq, Sq)
                    End If
                Else
                    MyNewRow("BuySpread") = ""

                    If EnableSpreadFlag = True Then
                        MyNewRow("BuyPrice") = DBNull.Value
                        MyNewRow("BuyQty") = DBNull.Value
                    End If
                End If

                ' The last-price spread is far minus near. It needs the flag and both leg prices
                ' above zero; otherwise the cell is set to DBNull.
                If EnableSpreadFlag = True And FarLtp > 0 And Ltp > 0 Then
                    MyNewRow("LastTrdPrice") = Format(((FarLtp - Ltp) / SeriesArr(Ix).PriceDenom), "####0.0000")
                Else
                    MyNewRow("LastTrdPrice") = DBNull.Value
                End If

            End If
            tmpTable.Rows.Add(MyNewRow)
        Next

    End Function

    ''' <summary>
    ''' Formats the bound sheet by display position. Each sheet column tmpIxFields is matched to the
    ''' metadata entry whose ColCurrIdx equals it, then given that entry's header text, alignment,
    ''' width and visibility. Numeric columns are right-aligned and all others left-aligned. Tag
    ''' stores the column name on the grid column.
    ''' </summary>
    Function ConfMainGrid()


        Dim FmtInt As New CellType.NumberCellType
        FmtInt.DecimalPlaces = 0
        FmtInt.MaximumValue = 9999999


        Dim FmtQty As New CellType.NumberCellType
        FmtQty.DecimalPlaces = 2
        FmtQty.MaximumValue = 99999999


        Dim FmtPrice As New CellType.NumberCellType
        FmtPrice.DecimalPlaces = 4
        FmtPrice.MaximumValue = 9999999999.9999


        Dim ColIx As Integer
        Dim tmpIxFields As Integer

        Dim MyMWCurrSheet As SheetView

        MyMWCurrSheet = MainGrid.Sheets(0)
        ' A single header row is used, so header cells are always addressed at row 0.
        MyMWCurrSheet.ColumnHeader.RowCount = 1

        For tmpIxFields = 0 To Init.MWColArr.Length - 1
            ColIx = MWArrFindByCurrIdx(tmpIxFields)
            If ColIx = -1 Then Continue For
            MyMWCurrSheet.ColumnHeader.Cells(0, tmpIxFields).Text = Init.MWColArr(ColIx).ColDesc
            MyMWCurrSheet.ColumnHeader.Cells(0, tmpIxFields).HorizontalAlignment = IIf(Init.MWColArr(ColIx).ColType = eMWColType.NUMERIC, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
            MyMWCurrSheet.ColumnHeader.Cells(0, tmpIxFields).VerticalAlignment = CellVerticalAlignment.Center
            MyMWCurrSheet.Columns(tmpIxFields).Width = Init.MWColArr(ColIx).ColWidth
            MyMWCurrSheet.Columns(tmpIxFields).HorizontalAlignment = IIf(Init.MWColArr(ColIx).ColType = eMWColType.NUMERIC, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
            MyMWCurrSheet.Columns(tmpIxFields).VerticalAlignment = CellVerticalAlignment.Center

            MyMWCurrSheet.Columns(tmpIxFields).Visible = Init.MWColArr(ColIx).ColVisible

            MyMWCurrSheet.Columns(tmpIxFields).Tag = Init.MWColArr(ColIx).ColName

            ' Columns with ColScale 4 get the four-decimal price cell type, capped at
            ' 9999999999.9999. Other columns keep the cell type that data binding gave them.
            If Init.MWColArr(ColIx).ColScale = 4 Then MyMWCurrSheet.Columns(tmpIxFields).CellType = FmtPrice

        Next

        MyMWCurrSheet = Nothing
        SetGridRow(MainGrid, 0)
        SetGridSkin(MainGrid)
        SetMarketWatchGridSkin(MainGrid)

    End Function

    ''' <summary>
    ''' Any cell click refreshes Start.ALOStartTime to the current time.
    ''' </summary>
    Private Sub MainGrid_CellClick(sender As Object, e As CellClickEventArgs) Handles MainGrid.CellClick
        Start.ALOStartTime = Now()
    End Sub

    ''' <summary>
    ''' A double-click refreshes the same time before OpenBBO runs.
    ''' </summary>
    Private Sub MainGrid_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles MainGrid.CellDoubleClick
        Start.ALOStartTime = Now()


        OpenBBO()
    End Sub


End Class
