' Refreshes one contract's row in the in-memory table tmpTable from the live arrays Init.MWArr and
' Init.SeriesArr, saving each column's old value in LastValArr just before overwriting it. When
' the contract is linked to spread series, it rebuilds each spread row's buy and sell spread
' columns from its near and far legs and colours them through UpdateSpreadColor. It then restores
' the contract's own saved values. Last, it colours the contract's cells in MainGrid by comparing
' new values with the saved ones or with another column. RemoveBraces strips the square brackets
' that the spread columns are stored with.
Option Strict Off
Option Explicit On
Imports FarPoint.Win.Spread.CellType
Partial Public Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the contract whose series id is passed. Nothing is touched unless
    ''' Utility.FindSeriesId gives an index above zero. LocalSeriesIndex indexes the Init arrays,
    ''' and Loc is the contract's row in MainGrid.
    ''' </summary>
    Public Function UpdtTmpTable(ByVal PassSeriesId As Integer)
        Dim LocalSeriesIndex, Loc, j As Integer
        Dim SprRows(), SpreadRows() As DataRow
        Dim KVal As String = ""
        Dim ColorEleArr() As String
        Dim i As Integer
        Dim Flag As Boolean
        Dim k As Integer
        ' Hold the contract's own previous buy, sell and last-trade values across the spread loop,
        ' which overwrites those LastValArr keys, so they can be put back afterwards.
        Dim TmpDbl65 As Decimal
        Dim TmpInt3, TmpInt4 As Integer
        Dim TmpDbl66, TmpDbl67 As Decimal

        ' Raw legs' values before division by PriceDenom. For the near leg, 124, 122, 120, 117 and
        ' 119 hold sell price, buy price, buy qty, sell qty and last trade. For the far leg, 126,
        ' 125, 127, 129 and 130 hold the same five.
        Dim SrTmpVar124, SrTmpVar126 As Integer
        Dim SrTmpVar122, SrTmpVar125 As Integer
        Dim SrTmpVar120, SrTmpVar127 As Integer
        Dim SrTmpVar117, SrTmpVar129 As Integer
        Dim SrTmpVar119, SrTmpVar130 As Integer

        Dim IntArr() As Integer

        ' Both are emptied first, so the Adds below start from no keys. The LastValArr keys are
        ' column names, which the colour loop at the end looks up.
        LastValArr.Clear()

        LastSprValArr.Clear()

        LocalSeriesIndex = Utility.FindSeriesId(PassSeriesId)

        Loc = FindSeriesIdRow(PassSeriesId)

        If LocalSeriesIndex > 0 Then

            ' Only the first matching row is used, so a tmpTable row must already exist for the
            ' contract.
            SprRows = tmpTable.Select("ContractId=" & PassSeriesId.ToString)

            ' For series of type "S", the bid, ask, last and close columns are not refreshed here.
            ' Every other type has them rewritten.
            If Not Init.MWArr((LocalSeriesIndex)).SeriesType = "S" Then
                ' The old value is saved (blank counts as 0). The new price is the raw price
                ' divided by PriceDenom, and a zero raw price becomes DBNull so the cell shows
                ' blank. For example, a raw 123450 with PriceDenom 100 stores 1234.5.
                LastValArr.Add("BuyPrice", IIf(IsDBNull(SprRows(0).Item("BuyPrice")) = True, 0, SprRows(0)("BuyPrice")))
                SprRows(0).Item("BuyPrice") = IIf(Init.MWArr((LocalSeriesIndex)).BuyPrice = 0, System.DBNull.Value, Init.MWArr((LocalSeriesIndex)).BuyPrice / Init.SeriesArr((LocalSeriesIndex)).PriceDenom)

                If IsDBNull(SprRows(0).Item("BuyQty")) = True Then
                    LastValArr.Add("BuyQty", 0)
                Else
                    ' The quantity cell holds text with an indicator appended. Removing "#" before
                    ' Val lets the number be read, so "500#" is saved as 500.
                    LastValArr.Add("BuyQty", Val(Replace(SprRows((0)).Item("BuyQty").ToString, "#", "")))
                End If

                ' Stores the quantity as text followed by BuyInd. A zero quantity adds no digits,
                ' because DBNull.Value.ToString gives an empty string, so only the indicator is
                ' left.
                SprRows(0).Item("BuyQty") = IIf(Init.MWArr((LocalSeriesIndex)).BuyQty = 0, System.DBNull.Value.ToString, Init.MWArr((LocalSeriesIndex)).BuyQty.ToString) + _
                                        Init.MWArr((LocalSeriesIndex)).BuyInd

                LastValArr.Add("SellPrice", IIf(IsDBNull(SprRows(0).Item("SellPrice")) = True, 0, SprRows(0)("SellPrice")))
                SprRows(0).Item("SellPrice") = IIf(Init.MWArr((LocalSeriesIndex)).SellPrice = 0, System.DBNull.Value, Init.MWArr((LocalSeriesIndex)).SellPrice / Init.SeriesArr((LocalSeriesIndex)).PriceDenom)

                If IsDBNull(SprRows(0).Item("SellQty")) = True Then
                    LastValArr.Add("SellQty", 0)
                Else
                    LastValArr.Add("SellQty", Val(Replace(SprRows((0)).Item("SellQty").ToString, "#", "")))
                End If

                SprRows(0).Item("SellQty") = IIf(Init.MWArr((LocalSeriesIndex)).SellQty = 0, System.DBNull.Value.ToString, Init.MWArr((LocalSeriesIndex)).SellQty.ToString) + _
                            Init.MWArr((LocalSeriesIndex)).SellInd

                ' The last trade price is written only once some volume has traded. Until then the
                ' column keeps its previous content.
                If Init.MWArr((LocalSeriesIndex)).TotVol > 0 Then
                    LastValArr.Add("LastTrdPrice", IIf(SprRows(0).Item("LastTrdPrice").GetType.Equals(System.Type.GetType("System.DBNull")), 0, SprRows(0)("LastTrdPrice")))
                    SprRows(0).Item("LastTrdPrice") = Init.MWArr((LocalSeriesIndex)).LastTradePrice / Init.SeriesArr((LocalSeriesIndex)).PriceDenom
                End If

                LastValArr.Add("ClosePrice", IIf(IsDBNull(SprRows(0).Item("ClosePrice")) = True, 0, SprRows(0)("ClosePrice")))
                SprRows(0).Item("ClosePrice") = Init.MWArr((LocalSeriesIndex)).ClosePrice / Init.SeriesArr((LocalSeriesIndex)).PriceDenom
            End If

            ' DeviationPerc, HighPrice and LowPrice change only after at least one trade.
            If Init.MWArr((LocalSeriesIndex)).NoOfTrades > 0 Then

                LastValArr.Add("DeviationPerc", IIf(IsDBNull(SprRows(0).Item("DeviationPerc")) = True, 0, SprRows(0)("DeviationPerc")))

                If Init.MWArr((LocalSeriesIndex)).ClosePrice <> 0 Then
                    ' This uses raw prices, so PriceDenom cancels out. For last 10500 and close
                    ' 10000, (500 × 100) / 10000 gives 5.00. A zero close stores 0 instead of
                    ' dividing.
                    SprRows(0).Item("DeviationPerc") = System.Math.Round(((Init.MWArr((LocalSeriesIndex)).LastTradePrice - Init.MWArr((LocalSeriesIndex)).ClosePrice) * 100) / Init.MWArr((LocalSeriesIndex)).ClosePrice, 2)
                Else
                    SprRows(0).Item("DeviationPerc") = 0
                End If

                LastValArr.Add("HighPrice", IIf(IsDBNull(SprRows(0).Item("HighPrice")) = True, 0, SprRows(0)("HighPrice")))
                SprRows(0).Item("HighPrice") = Init.MWArr((LocalSeriesIndex)).HighPrice / Init.SeriesArr((LocalSeriesIndex)).PriceDenom

                LastValArr.Add("LowPrice", IIf(IsDBNull(SprRows(0).Item("LowPrice")) = True, 0, SprRows(0)("LowPrice")))
                SprRows(0).Item("LowPrice") = Init.MWArr((LocalSeriesIndex)).LowPrice / Init.SeriesArr((LocalSeriesIndex)).PriceDenom
            End If

            ' The open interest columns are refreshed on every call, whatever the series type or
            ' trade count.
            LastValArr.Add("PrevOpenInt", IIf(IsDBNull(SprRows(0).Item("PrevOpenInt")) = True, 0, SprRows(0)("PrevOpenInt")))
            SprRows(0).Item("PrevOpenInt") = Init.MWArr((LocalSeriesIndex)).PrevOpenInt

            LastValArr.Add("OpenInt", IIf(IsDBNull(SprRows(0).Item("OpenInt")) = True, 0, SprRows(0)("OpenInt")))
            SprRows(0).Item("OpenInt") = Init.MWArr((LocalSeriesIndex)).OpenInt

            LastValArr.Add("ChangeInOpenInt", IIf(IsDBNull(SprRows(0).Item("ChangeInOpenInt")) = True, 0, SprRows(0)("ChangeInOpenInt")))
            ' For example, OpenInt 1200 with PrevOpenInt 1000 stores 200.
            SprRows(0).Item("ChangeInOpenInt") = Init.MWArr((LocalSeriesIndex)).OpenInt - Init.MWArr((LocalSeriesIndex)).PrevOpenInt

            ' Flag starts False and turns True only when the total volume differs from what the
            ' row held. It gates the "Y" colour rules below and is passed to UpdateSpreadColor.
            If Not Val(IIf(IsDBNull(SprRows(0).Item("VolTraded")) = True, 0, SprRows(0)("VolTraded"))) = Init.MWArr((LocalSeriesIndex)).TotVol Then
                Flag = True
            End If
            LastValArr.Add("VolTraded", IIf(IsDBNull(SprRows(0).Item("VolTraded")) = True, 0, SprRows(0)("VolTraded")))
            SprRows(0).Item("VolTraded") = Init.MWArr((LocalSeriesIndex)).TotVol

            LastValArr.Add("ValTraded", IIf(IsDBNull(SprRows(0).Item("ValTraded")) = True, 0, SprRows(0)("ValTraded")))
            ' TotValue is stored divided by 100.
            SprRows(0).Item("ValTraded") = Init.MWArr((LocalSeriesIndex)).TotValue / 100

            If Init.MWArr((LocalSeriesIndex)).TotVol > 0 Then
                LastValArr.Add("AvgTrdPrice", IIf(IsDBNull(SprRows(0).Item("AvgTrdPrice")) = True, 0, SprRows(0)("AvgTrdPrice")))
                ' The average is TotValue / (TotVol × 100 × Multiplier), rounded to 2 places. For
                ' TotValue 5,000,000, TotVol 100 and Multiplier 5, that is 5,000,000 / 50,000 =
                ' 100.00. The TotVol > 0 guard keeps the divisor nonzero.
                SprRows(0).Item("AvgTrdPrice") = Math.Round(Init.MWArr((LocalSeriesIndex)).TotValue / (Init.MWArr((LocalSeriesIndex)).TotVol * 100 * Init.MWArr((LocalSeriesIndex)).Multiplier), 2)
            End If

            ' Commits the edits so the row carries no pending changes.
            SprRows(0).AcceptChanges()

            Start.Var4 = Start.Var4 + 1

            ' The returned values are used as Init.SeriesArr indices of spread series, each with a
            ' NearSeriesId and a FarSeriesId.
            IntArr = FindSpreadSeriesArr(Init.SeriesArr(LocalSeriesIndex).SeriesId)
            If IntArr.GetLength(0) > 0 Then
                ' The contract's index, row and previous bid/ask/last values are saved here. The
                ' loop reuses LocalSeriesIndex, Loc and those LastValArr keys for each spread row.
                j = LocalSeriesIndex
                k = Loc
                TmpInt3 = Val(LastValArr("BuyQty"))
                TmpDbl65 = Val(LastValArr("BuyPrice"))
                TmpInt4 = Val(LastValArr("SellQty"))
                TmpDbl67 = Val(LastValArr("SellPrice"))
                TmpDbl66 = Val(LastValArr("LastTrdPrice"))

                For i = 0 To IntArr.GetLength(0) - 1

                    ' Each key is removed before the loop re-adds it. The leg price keys are
                    ' removed only when EnableSpreadFlag is set, because only then are they added
                    ' again below.
                    LastValArr.Remove("BuySpread")

                    If EnableSpreadFlag = True Then
                        LastValArr.Remove("BuyPrice")
                        LastValArr.Remove("BuyQty")
                        LastValArr.Remove("SellPrice")
                        LastValArr.Remove("SellQty")
                        LastValArr.Remove("LastTrdPrice")
                    End If

                    LastValArr.Remove("SellSpread")

                    ' Reads the near leg. Its last trade counts only if it has trades, otherwise
                    ' it is taken as 0.
                    LocalSeriesIndex = Utility.FindSeriesId(Init.SeriesArr(IntArr(i)).NearSeriesId)
                    SrTmpVar124 = Init.MWArr((LocalSeriesIndex)).SellPrice
                    SrTmpVar122 = Init.MWArr((LocalSeriesIndex)).BuyPrice
                    SrTmpVar120 = Init.MWArr((LocalSeriesIndex)).BuyQty
                    SrTmpVar117 = Init.MWArr((LocalSeriesIndex)).SellQty
                    SrTmpVar119 = IIf(Init.MWArr((LocalSeriesIndex)).NoOfTrades > 0, Init.MWArr((LocalSeriesIndex)).LastTradePrice, 0)
                    LocalSeriesIndex = Utility.FindSeriesId(Init.SeriesArr(IntArr(i)).FarSeriesId)
                    SrTmpVar126 = Init.MWArr((LocalSeriesIndex)).SellPrice
                    SrTmpVar125 = Init.MWArr((LocalSeriesIndex)).BuyPrice
                    SrTmpVar127 = Init.MWArr((LocalSeriesIndex)).BuyQty
                    SrTmpVar129 = Init.MWArr((LocalSeriesIndex)).SellQty
                    SrTmpVar130 = IIf(Init.MWArr((LocalSeriesIndex)).NoOfTrades > 0, Init.MWArr((LocalSeriesIndex)).LastTradePrice, 0)

                    ' Switches to the spread series itself. From here, PriceDenom and the row
                    ' passed to UpdateSpreadColor are the spread's.
                    LocalSeriesIndex = Utility.FindSeriesId(Init.SeriesArr(IntArr(i)).SeriesId)
                    Loc = FindSeriesIdRow(Init.SeriesArr(IntArr(i)).SeriesId)

                    SpreadRows = tmpTable.Select("ContractId=" & Init.SeriesArr(IntArr(i)).SeriesId.ToString)

                    ' The old spread is stored with brackets, so RemoveBraces leaves only the
                    ' number to be saved.
                    LastValArr.Add("SellSpread", IIf(IsDBNull(SpreadRows(0).Item("SellSpread")) = True, 0, RemoveBraces(SpreadRows(0).Item("SellSpread"))))

                    If EnableSpreadFlag = True Then
                        If IsDBNull(SpreadRows(0).Item("SellPrice")) = True Then
                            LastValArr.Add("SellPrice", 0)
                        Else
                            LastValArr.Add("SellPrice", RemoveBraces(SpreadRows(0).Item("SellPrice")))
                        End If

                        If IsDBNull(SpreadRows(0).Item("SellQty")) = True Then
                            LastValArr.Add("SellQty", 0)
                        Else
                            LastValArr.Add("SellQty", RemoveBraces(SpreadRows(0).Item("SellQty")))
                        End If

                    End If

                    ' The sell spread is far sell minus near buy and needs both prices above zero.
                    ' For far sell 10250, near buy 10100 and PriceDenom 100, SellSpread becomes
                    ' "[1.5000]".
                    If SrTmpVar126 > 0 And SrTmpVar122 > 0 Then
                        SpreadRows(0).Item("SellSpread") = "[" + Format((SrTmpVar126 - SrTmpVar122) / Init.SeriesArr((LocalSeriesIndex)).PriceDenom, "####0.0000") + "]"

                        If EnableSpreadFlag = True Then
                            SpreadRows(0).Item("SellPrice") = Format((SrTmpVar126 - SrTmpVar122) / Init.SeriesArr((LocalSeriesIndex)).PriceDenom, "####0.0000")
                            ' Without brackets, the same value goes into SellPrice. The quantity
                            ' is the smaller of far sell qty and near buy qty, so min(300, 500)
                            ' gives 300.
                            SpreadRows(0).Item("SellQty") = Math.Min(SrTmpVar129, SrTmpVar120)
                        End If

                    Else
                        ' If either leg price is missing, the spread is cleared, and the price and
                        ' qty columns are cleared too when EnableSpreadFlag is set.
                        SpreadRows(0).Item("SellSpread") = ""

                        If EnableSpreadFlag = True Then
                            SpreadRows(0).Item("SellPrice") = System.DBNull.Value
                            SpreadRows(0).Item("SellQty") = System.DBNull.Value
                        End If

                    End If

                    LastValArr.Add("BuySpread", IIf(IsDBNull(SpreadRows(0).Item("BuySpread")) = True, 0, RemoveBraces(SpreadRows(0).Item("BuySpread"))))

                    If EnableSpreadFlag = True Then
                        If IsDBNull(SpreadRows(0).Item("BuyPrice")) = True Then
                            LastValArr.Add("BuyPrice", 0)
                        Else
                            LastValArr.Add("BuyPrice", RemoveBraces(SpreadRows(0).Item("BuyPrice")))
                        End If

                        If IsDBNull(SpreadRows(0).Item("BuyQty")) = True Then
                            LastValArr.Add("BuyQty", 0)
                        Else
                            LastValArr.Add("BuyQty", RemoveBraces(SpreadRows(0).Item("BuyQty")))
                        End If

                    End If

                    ' The buy spread is far buy minus near sell. Its quantity is the smaller of
                    ' far buy qty and near sell qty. It follows the same bracket and blank rules
                    ' as the sell side.
                    If SrTmpVar125 > 0 And SrTmpVar124 > 0 Then
                        SpreadRows(0).Item("BuySpread") = "[" + Format((SrTmpVar125 - SrTmpVar124) / Init.SeriesArr((LocalSeriesIndex)).PriceDenom, "####0.0000") + "]"
                        If EnableSpreadFlag = True Then
                            SpreadRows(0).Item("BuyPrice") = Format((SrTmpVar125 - SrTmpVar124) / Init.SeriesArr((LocalSeriesIndex)).PriceDenom, "####0.0000")
                            SpreadRows(0).Item("BuyQty") = Math.Min(SrTmpVar127, SrTmpVar117)
                        End If
                    Else
                        SpreadRows(0).Item("BuySpread") = ""

                        If EnableSpreadFlag = True Then
                            SpreadRows(0).Item("BuyPrice") = System.DBNull.Value
                            SpreadRows(0).Item("BuyQty") = System.DBNull.Value
                        End If

                    End If

                    SpreadRows(0).AcceptChanges()

                    ' Colouring is requested with 4 and 7 on every pass, and with 5, 6, 8, 9 and
                    ' 10 only when EnableSpreadFlag is set. Flag here is the contract's own
                    ' volume-change flag.
                    UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 4)

                    If EnableSpreadFlag = True Then
                        UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 5)
                        UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 6)
                    End If

                    UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 7)

                    If EnableSpreadFlag = True Then
                        UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 8)
                        UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 9)
                        UpdateSpreadColor(SpreadRows, LocalSeriesIndex, Loc, Flag, 10)
                    End If

                Next

                ' The contract's own previous values are put back, so the colour loop compares
                ' against them rather than against the last spread row's values.
                LastValArr.Remove("BuyPrice")
                LastValArr.Remove("BuyQty")
                LastValArr.Remove("SellPrice")
                LastValArr.Remove("SellQty")
                LastValArr.Remove("LastTrdPrice")

                LastValArr.Add("BuyPrice", TmpDbl65)
                LastValArr.Add("BuyQty", TmpInt3)
                LastValArr.Add("SellPrice", TmpDbl67)
                LastValArr.Add("SellQty", TmpInt4)
                LastValArr.Add("LastTrdPrice", TmpDbl66)

                ' Restores the contract's index and grid row, which the spread loop overwrote.
                LocalSeriesIndex = j
                Loc = k
            End If

            If TouchLineActFlag = True Then
                MainGrid.ActiveSheet.Rows.Item(Loc).Visible = True
            End If

            ' Reads the 31 entries of ColorArr, each a comma-separated rule. Fields 0 and 1 are
            ' column names. Fields 5–7 and 14–16 give the fore and back RGB for a higher value,
            ' and 8–10 and 17–19 give them for a lower one. Field 21 is "N" or "Y". The same i
            ' selects the grid column through Init.MWColArr.
            For i = 0 To 30

                ColorEleArr = ColorArr(i).Split(",")

                ' A rule with an empty first field is skipped.
                If String.IsNullOrEmpty(ColorEleArr(0).Trim) Then
                    Continue For
                End If

                ' If either compared column is DBNull, the cell's custom colours are reset.
                If SprRows(0).Item(ColorEleArr(0)).GetType.Equals(System.Type.GetType("System.DBNull")) Or _
                    SprRows(0).Item(ColorEleArr(1)).GetType.Equals(System.Type.GetType("System.DBNull")) Then
                    MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ResetForeColor()
                    MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ResetBackColor()
                    Continue For
                End If

                ' When both names match, the column is compared with its own saved value in
                ' LastValArr. Otherwise two columns of the current row are compared.
                If ColorEleArr(0).Equals(ColorEleArr(1)) Then

                    ' "N" rules always apply, while "Y" rules apply only when volume changed. Any
                    ' other value leaves the cell as it was.
                    If ColorEleArr(21) = "N" Or (ColorEleArr(21) = "Y" And Flag = True) Then

                        ' A zero value resets the colours instead of comparing.
                        If Val(SprRows(0).Item(ColorEleArr(0))) = 0 Then
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ResetForeColor()
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ResetBackColor()
                        ElseIf Val(SprRows(0).Item(ColorEleArr(0))) > Val(LastValArr(ColorEleArr(1))) Then
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ForeColor = Drawing.Color.FromArgb(Val(ColorEleArr(5)), Val(ColorEleArr(6)), Val(ColorEleArr(7)))
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).BackColor = Drawing.Color.FromArgb(Val(ColorEleArr(14)), Val(ColorEleArr(15)), Val(ColorEleArr(16)))
                        ElseIf Val(SprRows(0).Item(ColorEleArr(0))) < Val(LastValArr(ColorEleArr(1))) Then
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ForeColor = Drawing.Color.FromArgb(Val(ColorEleArr(8)), Val(ColorEleArr(9)), Val(ColorEleArr(10)))
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).BackColor = Drawing.Color.FromArgb(Val(ColorEleArr(17)), Val(ColorEleArr(18)), Val(ColorEleArr(19)))
                        Else
                            ' An equal value gets the default colours for the row's parity. Loc/2
                            ' = CInt(Loc/2) is true for even rows: Loc 4 gives 2 = 2, while Loc 5
                            ' gives 2.5 against 2.
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ForeColor = IIf(Loc / 2 = CInt(Loc / 2), GridDefFG_EVEN, GridDefFG_ODD)
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).BackColor = IIf(Loc / 2 = CInt(Loc / 2), GridDefBG_EVEN, GridDefBG_ODD)
                        End If
                    End If
                Else

                    ' Same visibility rule and colour choices, but the comparison is against the
                    ' second column of the current row.
                    If ColorEleArr(21) = "N" Or (ColorEleArr(21) = "Y" And Flag = True) Then

                        If Val(SprRows(0).Item(ColorEleArr(0))) = 0 Then
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ResetForeColor()
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ResetBackColor()
                        ElseIf Val(SprRows(0).Item(ColorEleArr(0))) > Val(SprRows(0).Item(ColorEleArr(1))) Then
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ForeColor = Drawing.Color.FromArgb(Val(ColorEleArr(5)), Val(ColorEleArr(6)), Val(ColorEleArr(7)))
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).BackColor = Drawing.Color.FromArgb(Val(ColorEleArr(14)), Val(ColorEleArr(15)), Val(ColorEleArr(16)))
                        ElseIf Val(SprRows(0).Item(ColorEleArr(0))) < Val(SprRows(0).Item(ColorEleArr(1))) Then
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ForeColor = Drawing.Color.FromArgb(Val(ColorEleArr(8)), Val(ColorEleArr(9)), Val(ColorEleArr(10)))
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).BackColor = Drawing.Color.FromArgb(Val(ColorEleArr(17)), Val(ColorEleArr(18)), Val(ColorEleArr(19)))
                        Else
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).ForeColor = IIf(Loc / 2 = CInt(Loc / 2), GridDefFG_EVEN, GridDefFG_ODD)
                            MainGrid.ActiveSheet.Cells(Loc, MainGrid.ActiveSheet.Columns.Item(Init.MWColArr(i).ColName).Index).BackColor = IIf(Loc / 2 = CInt(Loc / 2), GridDefBG_EVEN, GridDefBG_ODD)
                        End If
                    End If
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Returns the text with every "[" and "]" removed, so "[1.5000]" becomes "1.5000". Callers
    ''' test for DBNull before calling it.
    ''' </summary>
    Private Function RemoveBraces(ByVal PassStr As String) As String

        RemoveBraces = PassStr

        RemoveBraces = RemoveBraces.Replace("[", "")
        RemoveBraces = RemoveBraces.Replace("]", "")

        Return RemoveBraces

    End Function

End Class
