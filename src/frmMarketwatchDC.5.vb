' Builds and fills the configuration dialog for this market watch, and keeps its grid rows current
' from broadcast data. The menu handler fills a frmWMDCConfig through the Fill methods, which copy
' sort choices, grid styling, flags and the twenty colour rules kept in DCColorArr, then shows the
' dialog modally. Incoming broadcast bytes are queued. UpdtTmpTable writes a series' latest prices
' and volumes into its tmpTable row, saving the old values in LastValArr so the colour rules can
' compare new values against previous ones before painting the matching cells. ResetUpdtTmpTable
' clears or restores per-row cell colours saved in SeriesIdArr.
Imports FarPoint
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports System.Drawing.Printing


Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the colour-rule grid (sheet 0 of ColorGrid) from DCColorArr, but only when
    ''' MarketModiFlag is set; otherwise the grid is left as the dialog built it. Each of the twenty
    ''' entries is a comma list: fields 0 and 1 are column names, 2–4, 5–7 and 8–10 are RGB fore
    ''' colours shown in grid columns 4, 7 and 10, 11–19 are the matching back colours, and field 21
    ''' drives the checkbox in column 11. Always returns Nothing.
    ''' </summary>
    Public Function FillWMConfColor(ByVal tmpWMConf As frmWMDCConfig)
        Dim ctlowColor As New ButtonCellType
        Dim lowtextColor As New ButtonCellType
        Dim ctMidColor As New ButtonCellType
        Dim MidtextColor As New ButtonCellType
        Dim ctHighColor As New ButtonCellType
        Dim HightextColor As New ButtonCellType


        With tmpWMConf
            .PassEntryName = FormName
            Dim ColorView As SheetView = .ColorGrid.Sheets(0)
            If MarketModiFlag = True Then
                'v1.5.6
                Dim obj() As String
                Dim tmnRow As Integer
                For tmnRow = 0 To 19
                    ' Each entry must split into at least 22 fields, since field 21 is read even
                    ' when the names are blank.
                    obj = DCColorArr(tmnRow).Split(",")
                    ColorView.Cells(tmnRow, 0).Text = obj(0).ToString()
                    ColorView.Cells(tmnRow, 1).Text = obj(1).ToString()
                    ' Colours are only shown for rules that name both columns; a rule with a blank
                    ' name still sets its checkbox.
                    If ColorView.Cells(tmnRow, 0).Text <> "" And ColorView.Cells(tmnRow, 1).Text <> "" Then
                        ' Val of each field gives one RGB part. In UpdtTmpTable the column 7
                        ' colours are used when a value rises and the column 10 colours when it
                        ' falls.
                        ColorView.Cells(tmnRow, 4).ForeColor = Color.FromArgb(Val(obj(2)), Val(obj(3)), Val(obj(4)))
                        ColorView.Cells(tmnRow, 7).ForeColor = Color.FromArgb(Val(obj(5)), Val(obj(6)), Val(obj(7)))
                        ColorView.Cells(tmnRow, 10).ForeColor = Color.FromArgb(Val(obj(8)), Val(obj(9)), Val(obj(10)))

                        ColorView.Cells(tmnRow, 4).BackColor = Color.FromArgb(Val(obj(11)), Val(obj(12)), Val(obj(13)))
                        ColorView.Cells(tmnRow, 7).BackColor = Color.FromArgb(Val(obj(14)), Val(obj(15)), Val(obj(16)))
                        ColorView.Cells(tmnRow, 10).BackColor = Color.FromArgb(Val(obj(17)), Val(obj(18)), Val(obj(19)))
                    End If
                    ' Field 21 "Y" ticks the box and any other value clears it; UpdtTmpTable reads
                    ' "Y" as repainting this rule only when traded volume changed.
                    If obj(21).ToString() = "Y" Then ColorView.Cells(tmnRow, 11).Value = True Else ColorView.Cells(tmnRow, 11).Value = False
                Next
            End If
        End With
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens the configuration dialog for this watch. The title must be longer than 18 characters:
    ''' the first 18 are dropped, the rest is trimmed, and its last two characters are removed to
    ''' get the watch name; e.g. an 18-character prefix followed by "ABC12" yields "ABC". A shorter
    ''' title shows nothing.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim tmpForm As New frmWMDCConfig
        Dim TmpStr = Me.Text
        Dim TmpStr1 As String
        Dim TmpStr2 As String
        If Len(TmpStr) > 18 Then
            TmpStr1 = Trim$(Strings.Right(TmpStr, Len(TmpStr) - 18))
            TmpStr2 = Trim$(Strings.Left(TmpStr1, Len(TmpStr1) - 2))

            ' All four tabs are filled before the name check, in this order, and the first tab is
            ' selected so the dialog opens on the general settings.
            FillWMConfGeneralTab(tmpForm)
            FillWMConfSeriesGrid(tmpForm)
            FillWMConfColor(tmpForm)
            FillWMConfColSel(tmpForm)
            tmpForm.TabControl1.SelectedIndex = 0
            ' The dialog is filled first, but the "WELLAFEN Default" watch only gets NMCEDfltMsg
            ' and is never opened for editing.
            If TmpStr2 <> "WELLAFEN Default" Then
                ' The dialog gets a reference to this form before ShowDialog so it can act on this
                ' watch while open.
                tmpForm.tmpfrmMW = Me
                tmpForm.ShowDialog()
            Else
                MsgBox(NMCEDfltMsg, MsgBoxStyle.Critical)
            End If
        End If
        ' Disposed on every path, since the form was created whether or not it was shown.
        tmpForm.Dispose()

    End Sub
    ''' <summary>
    ''' Copies this watch's current view settings into the dialog's general tab: the four sort
    ''' selections, the modify flag, the name, the header, selection and alternating-row colours,
    ''' the frozen column count, the zoom, the font text and the default and blank-line flags.
    ''' Always returns Nothing.
    ''' </summary>
    Public Function FillWMConfGeneralTab(ByVal tmpWMConf As frmWMDCConfig)
        Dim dfff As System.Drawing.Font
        Dim nf As String
        Dim ns As String
        Dim nz As String

        With tmpWMConf
            ' Sort strings are cleared first so that a combo with no selection passes an empty
            ' sort instead of a value from an earlier fill.
            .SortStr1 = ""
            .SortStr2 = ""
            .SortStr3 = ""
            .SortStr4 = ""
            If ToolStripComboBox1.SelectedItem IsNot Nothing Then
                .SortStr1 = ToolStripComboBox1.SelectedItem.ToString
            End If
            If ToolStripComboBox2.SelectedItem IsNot Nothing Then
                .SortStr2 = ToolStripComboBox2.SelectedItem.ToString
            End If
            If ToolStripComboBox3.SelectedItem IsNot Nothing Then
                .SortStr3 = ToolStripComboBox3.SelectedItem.ToString
            End If
            If ToolStripComboBox4.SelectedItem IsNot Nothing Then
                .SortStr4 = ToolStripComboBox4.SelectedItem.ToString
            End If
            If MarketModiFlag = True Then
                .ModiFlag = True

            Else
                .ModiFlag = False

            End If
            .PassEntryName = FormName
            .txtMWName.Text = MarketWatchName
            .lblHBG.BackColor = MainGrid.Sheets(0).ColumnHeader.DefaultStyle.BackColor
            .lblHDFG.BackColor = MainGrid.Sheets(0).ColumnHeader.DefaultStyle.ForeColor
            .lblSRowFG.BackColor = MainGrid.Sheets(0).SelectionForeColor
            .lblSRowBG.BackColor = MainGrid.Sheets(0).SelectionBackColor
            ' Alternating row style 0 feeds the plain fore/back labels and style 1 feeds the other
            ' pair; each label carries its colour through BackColor only.
            .lblForeColor.BackColor = MainGrid.Sheets(0).AlternatingRows(0).ForeColor
            .lblBackColor.BackColor = MainGrid.Sheets(0).AlternatingRows(0).BackColor
            .lblERowFG.BackColor = MainGrid.Sheets(0).AlternatingRows(1).ForeColor
            .lblERBG.BackColor = MainGrid.Sheets(0).AlternatingRows(1).BackColor
            .udFrozenCl.Value = MainGrid.Sheets(0).FrozenColumnCount
            .udZoomFactor.Value = MainGrid.ZoomFactor
            ' When sheet 0 has no default font, the label describes Init.mwDefaultFont instead;
            ' either way it reads name, style, size, e.g. "Arial, Regular, 8.25".
            If MainGrid.Sheets(0).DefaultStyle.Font Is Nothing Then
                dfff = New System.Drawing.Font("Arial", 8.25, FontStyle.Regular)
                nf = Init.mwDefaultFont.Name.ToString()
                ns = Init.mwDefaultFont.Style.ToString()
                nz = Init.mwDefaultFont.Size.ToString()
            Else
                nf = MainGrid.Sheets(0).DefaultStyle.Font.Name
                ns = MainGrid.Sheets(0).DefaultStyle.Font.Style.ToString()
                nz = MainGrid.Sheets(0).DefaultStyle.Font.Size.ToString()
            End If
            .lblFont.Text = nf & ", " & ns & ", " & nz
            If DefFlag = True Then
                .SetDef = True
            Else
                .SetDef = False
            End If
            If BlankLineFlag = True Then
                .Bline = True
            Else
                .Bline = False
            End If
        End With

        Return Nothing
    End Function
    ''' <summary>
    ''' Pulls the pending bytes from BCastRouteObj and appends them, with their length, to the
    ''' PostBCastFetchArr queue, so the handler itself does no parsing. Messages of type 1707 also
    ''' increment Start.Var3.
    ''' </summary>
    Private Sub BCastRouteObj_UMSArrived(ByVal UMSType As Integer) Handles BCastRouteObj.UMSArrived
        Dim SerIdLbound As Integer
        SerIdLbound = -1
        Dim NewArr As Byte()
        NewArr = BCastRouteObj.Fetch()
        PostBCastFetchArr.CQ_Append(NewArr, NewArr.GetLength(0))
        If UMSType = 1707 Then
            Start.Var3 += 1
        End If
    End Sub

    ''' <summary>
    ''' Clears or restores per-cell colours for every tracked series row. LastSeriesIdArr is the
    ''' last used index of SeriesIdArr, with -1 meaning none. SeriesIdArr(i,0,0) holds the series
    ''' id, and rows not found in the grid (-1) are skipped. With BeforeFlag true every cell in the
    ''' row reverts to the sheet style and the grid is refreshed; with it false the saved colours
    ''' are written back.
    ''' </summary>
    Public Function ResetUpdtTmpTable(ByVal BeforeFlag)
        Dim NMCERow As Integer
        Dim GridColFind As Integer
        Dim MwRowIndx As Integer

        Dim tmpSetColor As New Utility.MarketWatchDCSettings

        Dim TmpStr As String
        Dim tmpStr2() As String ' 23Jun05
        Dim Var1, Var2, Var3, Var4 As Byte ' 23Jun05
        Dim ColorCfg() As String

        Dim color1, color2, color3 As String ' 23Jun05
        Dim Var5, Var6, Var7, Var8, Var9, Var10 As Byte ' 23Jun05

        Dim DRs() As DataRow
        Dim NewRow As DataRow
        Dim RowLoop As Integer
        Dim QuoteMsgFlag As Boolean
        Dim SerColArrLen As Integer
        Dim ColLoop As Integer
        Dim foundrow As Integer 'v1.2.3
        Dim i As Integer

        If BeforeFlag Then
            If LastSeriesIdArr <> -1 Then
                For i = 0 To LastSeriesIdArr
                    foundrow = FindSeriesIdRow(SeriesIdArr(i, 0, 0))

                    With MainGrid.Sheets(0)
                        If foundrow <> -1 Then
                            For j As Integer = 0 To .ColumnCount - 1
                                .Cells(foundrow, j).ResetForeColor()
                                .Cells(foundrow, j).ResetBackColor()
                            Next
                        End If
                    End With
                Next
            End If
            MainGrid.Refresh()
        Else
            If LastSeriesIdArr <> -1 Then
                For i = 0 To LastSeriesIdArr

                    foundrow = FindSeriesIdRow(SeriesIdArr(i, 0, 0))

                    With MainGrid.Sheets(0)
                        If foundrow <> -1 Then
                            ' Slot j of SeriesIdArr maps to grid column j-1, with [.,j,0] the back
                            ' colour and [.,j,1] the fore colour. The last slot is not written, so
                            ' a length of 12 restores columns 0–9.
                            For j As Integer = 1 To SeriesIdArr.GetLength(1) - 2
                                .Cells(foundrow, j - 1).BackColor = SeriesIdArr(i, j, 0)
                                .Cells(foundrow, j - 1).ForeColor = SeriesIdArr(i, j, 1)

                            Next
                        End If
                    End With

                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the close price for one series into its tmpTable row, dividing the raw price by the
    ''' series' PriceDenom; e.g. 12345 with a denominator of 100 stores 123.45. The index comes from
    ''' FindSeriesId, and only results above 0 are used. A row with that ContractId must already
    ''' exist in tmpTable. Always returns Nothing.
    ''' </summary>
    Public Function UpdtTmpTable_CP(ByVal PassSeriesId As Integer) 'v1.2.1
        Dim SerDCId As Integer
        Dim MwRowIndx As Integer
        Dim DRs() As DataRow

        SerDCId = FindSeriesId(PassSeriesId)
        MwRowIndx = FindSeriesIdRow(PassSeriesId)
        If SerDCId > 0 Then
            DRs = tmpTable.Select("ContractId=" & PassSeriesId.ToString)
            DRs(0).Item("ClosePrice") = (MWDCArr(SerDCId).ClosePrice / SeriesDCArr(SerDCId).PriceDenom)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Refreshes one series' tmpTable row from MWDCArr and then repaints its colour-ruled cells.
    ''' Before each field is overwritten, its old value (0 for DBNull) is stored in LastValArr under
    ''' the column name, so a rule comparing a column with itself can tell a rise from a fall. Both
    ''' value lists are cleared first so each call starts with no old values. Always returns
    ''' Nothing.
    ''' </summary>
    Public Function UpdtTmpTable(ByVal PassSeriesId As Integer)
        Dim SerDCId As Integer
        Dim MwRowIndx As Integer
        Dim DRs() As DataRow


        Dim TmpStr As String = ""
        Dim TmpStr2() As String
        Dim ColorCfg() As String
        Dim ColorLoop As Integer
        Dim TmpBool As Boolean
        Dim QuoteMsgFlag, TotValFlag As Boolean 'v1.2.1
        Dim TmpDec, TmpDec1 As Decimal 'v1.2.1
        Dim LastTrdPrice As Integer 'v1.2.1
        Dim TmpDec2 As Decimal
        Dim BuyOrd, SellOrd, TotOrd, TotTrd, VolTrd, AvgTrdPrc As Integer
        Dim TotExp() As Integer

        LastValArr.Clear()
        LastSprValArr.Clear()

        SerDCId = FindSeriesDCId(PassSeriesId)
        MwRowIndx = FindSeriesIdRow(PassSeriesId)
        ' Only indexes above 0 are treated as a found series.
        If SerDCId > 0 Then

            DRs = tmpTable.Select("ContractId=" & PassSeriesId.ToString)
            ' Series of type "S" skip the buy, sell and last trade fields; only high/low, volume,
            ' value and average price are updated for them.
            If MWDCArr(SerDCId).SeriesType <> "S" Then 'v1.6.3
                LastValArr.Add("BuyPrice", IIf(IsDBNull(DRs(0).Item("BuyPrice")), 0, DRs(0).Item("BuyPrice")))
                ' A zero price is stored as DBNull so the cell shows blank; any other price is
                ' divided by PriceDenom.
                DRs(0).Item("BuyPrice") = IIf(MWDCArr(SerDCId).BuyPrice = 0, DBNull.Value, (MWDCArr(SerDCId).BuyPrice / SeriesDCArr(SerDCId).PriceDenom))
                If IsDBNull(DRs(0).Item("BuyQty")) Then
                    LastValArr.Add("BuyQty", 0)
                Else
                    ' The "#" is stripped before Val so the old quantity parses as a number.
                    LastValArr.Add("BuyQty", Val(Replace(DRs(0).Item("BuyQty").ToString, "#", ""))) 'v1.5.4
                End If
                ' The quantity is stored as text with BuyInd appended, so a zero quantity leaves
                ' only BuyInd.
                DRs(0).Item("BuyQty") = IIf(MWDCArr(SerDCId).BuyQty = 0, DBNull.Value.ToString, MWDCArr(SerDCId).BuyQty.ToString) + MWDCArr(SerDCId).BuyInd ' v1.0.0
                LastValArr.Add("SellPrice", IIf(IsDBNull(DRs(0).Item("SellPrice")), 0, DRs(0).Item("SellPrice")))
                DRs(0).Item("SellPrice") = IIf(MWDCArr(SerDCId).SellPrice = 0, DBNull.Value, (MWDCArr(SerDCId).SellPrice / SeriesDCArr(SerDCId).PriceDenom))
                If IsDBNull(DRs(0).Item("SellQty")) Then
                    LastValArr.Add("SellQty", 0)
                Else
                    LastValArr.Add("SellQty", Val(Replace(DRs(0).Item("SellQty").ToString, "#", ""))) 'v1.5.4
                End If
                DRs(0).Item("SellQty") = IIf(MWDCArr(SerDCId).SellQty = 0, DBNull.Value.ToString, MWDCArr(SerDCId).SellQty.ToString) + MWDCArr(SerDCId).SellInd ' v1.0.0
                ' Last trade price is only updated once some volume has traded; otherwise the
                ' earlier value stays.
                If MWDCArr(SerDCId).TotVol > 0 Then
                    LastValArr.Add("LastTrdPrice", (IIf(DRs(0).Item("LastTrdPrice").GetType().Equals(System.Type.GetType("System.DBNull")), 0, DRs(0).Item("LastTrdPrice"))))
                    DRs(0).Item("LastTrdPrice") = (MWDCArr(SerDCId).LastTradePrice / SeriesDCArr(SerDCId).PriceDenom)
                End If
            End If 'v1.6.3
            ' High and low are only touched once a trade has occurred; otherwise their LastValArr
            ' entries are not added.
            If MWDCArr(SerDCId).NoOfTrades > 0 Then
                LastValArr.Add("HighPrice", IIf(IsDBNull(DRs(0).Item("HighPrice")), 0, DRs(0).Item("HighPrice"))) ' v1.0.0
                DRs(0).Item("HighPrice") = (MWDCArr(SerDCId).HighPrice / SeriesDCArr(SerDCId).PriceDenom)
                LastValArr.Add("LowPrice", IIf(IsDBNull(DRs(0).Item("LowPrice")), 0, DRs(0).Item("LowPrice"))) ' v1.0.0
                DRs(0).Item("LowPrice") = (MWDCArr(SerDCId).LowPrice / SeriesDCArr(SerDCId).PriceDenom)
            End If
            'v1.5.5
            If Val(DRs(0).Item("VolTraded")) <> MWDCArr(SerDCId).TotVol Then TotValFlag = True
            ' TotValFlag, set just above when the stored volume differs from TotVol, lets rules
            ' flagged "Y" repaint only when volume moved. It must be computed before VolTraded is
            ' overwritten here.
            LastValArr.Add("VolTraded", IIf(IsDBNull(DRs(0).Item("VolTraded")), 0, DRs(0).Item("VolTraded")))
            DRs(0).Item("VolTraded") = MWDCArr(SerDCId).TotVol
            LastValArr.Add("ValTraded", IIf(IsDBNull(DRs(0).Item("ValTraded")), 0, DRs(0).Item("ValTraded")))
            ' TotValue is held in hundredths, so 123456 is stored as 1234.56.
            DRs(0).Item("ValTraded") = MWDCArr(SerDCId).TotValue / 100 'v1.7.1
            If MWDCArr(SerDCId).TotVol > 0 Then
                LastValArr.Add("AvgTrdPrice", IIf(IsDBNull(DRs(0).Item("AvgTrdPrice")), 0, DRs(0).Item("AvgTrdPrice")))
                ' Average price is total value over volume, scaled by 100 and the multiplier and
                ' rounded to two places; e.g. TotValue 5,000,000, TotVol 200 and Multiplier 1 give
                ' 5,000,000 / 20,000 = 250.00. The TotVol > 0 guard keeps the divisor nonzero.
                DRs(0).Item("AvgTrdPrice") = Math.Round(MWDCArr(SerDCId).TotValue / (MWDCArr(SerDCId).TotVol * 100 * MWDCArr(SerDCId).Multiplier), 2) 'v1.7.2
            End If

            ' Commits the edits so the row no longer reports pending changes.
            DRs(0).AcceptChanges()
            Start.Var4 += 1
            If TouchLineActFlag = True Then
                ' With TouchLineActFlag set, an updated row is made visible.
                MainGrid.ActiveSheet.Rows(MwRowIndx).Visible = True
            End If
            ' Rule i in DCColorArr paints the column named by MWDCColArr(i).ColName, so both
            ' arrays must keep the same order. Rules with a blank first name are skipped.
            For ColorLoop = 0 To 19
                ColorCfg = DCColorArr(ColorLoop).Split(",") '5.14
                If Not String.IsNullOrEmpty(ColorCfg(0).Trim) Then
                    ' If either named field is DBNull, the target cell reverts to its default
                    ' colours.
                    If Not (DRs(0).Item(ColorCfg(0)).GetType().Equals(System.Type.GetType("System.DBNull")) Or DRs(0).Item(ColorCfg(1)).GetType().Equals(System.Type.GetType("System.DBNull"))) Then
                        ' When both names match, the new value is compared with its previous value
                        ' from LastValArr; otherwise the two fields of the row are compared with
                        ' each other.
                        If ColorCfg(0).Equals(ColorCfg(1)) Then
                            ' Field 21 "N" repaints on every update; "Y" repaints only when traded
                            ' volume changed.
                            If ColorCfg(21) = "N" Or (ColorCfg(21) = "Y" And TotValFlag) Then 'v1.5.5
                                'v1.5.4
                                If (Val(DRs(0).Item(ColorCfg(0))) = 0) Then 'v1.7.9
                                    ' A zero value resets the cell's colours instead of painting a
                                    ' rise or fall.
                                    MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ResetForeColor()
                                    MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ResetBackColor()
                                Else
                                    ' A rise uses RGB fields 5–7 and 14–16, and a fall uses fields
                                    ' 8–10 and 17–19.
                                    If Val(DRs(0).Item(ColorCfg(0))) > Val(LastValArr(ColorCfg(1))) Then
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ForeColor = Color.FromArgb(Val(ColorCfg(5)), Val(ColorCfg(6)), Val(ColorCfg(7)))
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).BackColor = Color.FromArgb(Val(ColorCfg(14)), Val(ColorCfg(15)), Val(ColorCfg(16)))
                                    ElseIf Val(DRs(0).Item(ColorCfg(0))) < Val(LastValArr(ColorCfg(1))) Then
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ForeColor = Color.FromArgb(Val(ColorCfg(8)), Val(ColorCfg(9)), Val(ColorCfg(10)))
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).BackColor = Color.FromArgb(Val(ColorCfg(17)), Val(ColorCfg(18)), Val(ColorCfg(19)))
                                    Else
                                        ' An unchanged value falls back to the default row colours
                                        ' by parity: row 4 gives 2 = 2 and counts as even, while
                                        ' row 5 gives 2.5 against CInt's 2 (banker's rounding) and
                                        ' counts as odd.
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ForeColor = IIf(MwRowIndx / 2 = CInt(MwRowIndx / 2), GridDefFG_EVEN, GridDefFG_ODD)
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).BackColor = IIf(MwRowIndx / 2 = CInt(MwRowIndx / 2), GridDefBG_EVEN, GridDefBG_ODD)
                                    End If
                                End If
                            End If
                        Else
                            If ColorCfg(21) = "N" Or (ColorCfg(21) = "Y" And TotValFlag) Then 'v1.5.5
                                'v1.5.4
                                If (Val(DRs(0).Item(ColorCfg(0))) = 0) Then 'v1.7.9
                                    MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ResetForeColor()
                                    MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ResetBackColor()
                                Else
                                    ' Here two different columns of the same row are compared,
                                    ' using the same colour fields as the single-column case.
                                    If Val(DRs(0).Item(ColorCfg(0))) > Val(DRs(0).Item(ColorCfg(1))) Then
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ForeColor = Color.FromArgb(Val(ColorCfg(5)), Val(ColorCfg(6)), Val(ColorCfg(7)))
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).BackColor = Color.FromArgb(Val(ColorCfg(14)), Val(ColorCfg(15)), Val(ColorCfg(16)))
                                    ElseIf Val(DRs(0).Item(ColorCfg(0))) < Val(DRs(0).Item(ColorCfg(1))) Then
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ForeColor = Color.FromArgb(Val(ColorCfg(8)), Val(ColorCfg(9)), Val(ColorCfg(10)))
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).BackColor = Color.FromArgb(Val(ColorCfg(17)), Val(ColorCfg(18)), Val(ColorCfg(19)))
                                    Else
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ForeColor = IIf(MwRowIndx / 2 = CInt(MwRowIndx / 2), GridDefFG_EVEN, GridDefFG_ODD)
                                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).BackColor = IIf(MwRowIndx / 2 = CInt(MwRowIndx / 2), GridDefBG_EVEN, GridDefBG_ODD)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Reached when either compared field is DBNull.
                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ResetForeColor()
                        MainGrid.ActiveSheet.Cells(MwRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(ColorLoop).ColName).Index).ResetBackColor()
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Removes every square bracket from the string, e.g. "[Buy Price]" becomes "Buy Price".
    ''' </summary>
    Private Function RemoveBraces(ByVal PassStr As String) As String
        Dim TmpStr As String
        TmpStr = PassStr
        TmpStr = TmpStr.Replace("[", "")
        TmpStr = TmpStr.Replace("]", "")
        Return TmpStr
    End Function

End Class
