' Handles menu actions and a polling timer for a market-watch grid. Column widths and zoom can be
' restored from saved settings, and multi-key sorts are applied while the current set of visible
' rows is kept. Visible contract codes can be exported to a text file, quantities and prices can
' be looked up for a series, and a selection can be printed. Saved settings are read and written
' through MarketWatchSettings, keyed by the watch name. Grid columns are addressed either by
' cMainGrid ordinals or through MWColArr(...).ColCurrIdx. The Shown handler registers two
' broadcast message types and then starts the timer, whose ticks drain a length-prefixed message
' queue.
Imports FarPoint.Win.Spread
Imports System.Text
Partial Public Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ordinals run from 0 (ContractType) to 30 (AvgTrdPrice), and TotCols equals 31. RestoreDef
    ''' uses these ordinals directly as column indexes. The other methods map an ordinal to the
    ''' column's present position through MWColArr(...).ColCurrIdx.
    ''' </summary>
    Enum cMainGrid
        ContractType
        ContractCode
        ContractId
        ProductCode
        BuySpread
        BuyPrice
        BuyQty
        SellSpread
        SellPrice
        SellQty
        LastTrdPrice
        ClosePrice
        DeviationPerc
        HighPrice
        LowPrice
        CostOfCarry
        MarketLot
        ProductType
        Maturity
        UnderlyingCode
        UnderlyingValue
        ContractName
        PrevOpenInt
        OpenInt
        ChangeInOpenInt
        PQF
        TradingUnit
        Multiplier
        VolTraded
        ValTraded
        AvgTrdPrice
        TotCols
    End Enum

    ''' <summary>
    ''' Restores the saved width of every column and the saved zoom for the watch named in the form
    ''' caption. Each column setting is a comma-separated string, and its second-to-last field is
    ''' taken as the width.
    ''' </summary>
    Private Sub RestoreDefToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreDefToolStripMenuItem.Click
        Dim MWSettingsObj As New MarketWatchSettings
        Dim tmpMWObj As MWClass
        Dim tmpWidthArr1() As String
        Dim tmpWidth1 As Integer
        Dim tmpWidthArr2() As String
        Dim tmpWidth2 As Integer
        Dim tmpWidthArr3() As String
        Dim tmpWidth3 As Integer
        Dim tmpWidthArr4() As String
        Dim tmpWidth4 As Integer
        Dim tmpWidthArr5() As String
        Dim tmpWidth5 As Integer
        Dim tmpWidthArr6() As String
        Dim tmpWidth6 As Integer
        Dim tmpWidthArr7() As String
        Dim tmpWidth7 As Integer
        Dim tmpWidthArr8() As String
        Dim tmpWidth8 As Integer
        Dim tmpWidthArr9() As String
        Dim tmpWidth9 As Integer
        Dim tmpWidthArr10() As String
        Dim tmpWidth10 As Integer
        Dim tmpWidthArr11() As String
        Dim tmpWidth11 As Integer
        Dim tmpWidthArr12() As String
        Dim tmpWidth12 As Integer
        Dim tmpWidthArr13() As String
        Dim tmpWidth13 As Integer
        Dim tmpWidthArr14() As String
        Dim tmpWidth14 As Integer
        Dim tmpWidthArr15() As String
        Dim tmpWidth15 As Integer
        Dim tmpWidthArr16() As String
        Dim tmpWidth16 As Integer
        Dim tmpWidthArr17() As String
        Dim tmpWidth17 As Integer
        Dim tmpWidthArr18() As String
        Dim tmpWidth18 As Integer
        Dim tmpWidthArr19() As String
        Dim tmpWidth19 As Integer
        Dim tmpWidthArr20() As String
        Dim tmpWidth20 As Integer
        Dim tmpWidthArr21() As String
        Dim tmpWidth21 As Integer
        Dim tmpWidthArr22() As String
        Dim tmpWidth22 As Integer
        Dim tmpWidthArr23() As String
        Dim tmpWidth23 As Integer
        Dim tmpWidthArr24() As String
        Dim tmpWidth24 As Integer
        Dim tmpWidthArr25() As String
        Dim tmpWidth25 As Integer
        Dim tmpWidthArr26() As String
        Dim tmpWidth26 As Integer
        Dim tmpWidthArr27() As String
        Dim tmpWidth27 As Integer
        Dim tmpWidthArr28() As String
        Dim tmpWidth28 As Integer
        Dim tmpWidthArr29() As String
        Dim tmpWidth29 As Integer
        Dim tmpWidthArr30() As String
        Dim tmpWidth30 As Integer

        Dim tmpFormName As String = Me.Text

        ' Captions of 14 characters or fewer leave the grid untouched. For longer captions the
        ' first 14 characters are dropped, the rest is trimmed, and its last two characters are
        ' dropped to get the settings name.
        If Len(tmpFormName) > 14 Then
            'Remove Marketwatch word and View string from Text
            Dim tmpName1 = Trim(Microsoft.VisualBasic.Strings.Right(tmpFormName, Len(tmpFormName) - 14))
            Dim tmpName2 As String = Trim(Strings.Left(tmpName1, Len(tmpName1) - 2))


            ' If no settings entry matches the derived name, nothing is changed.
            tmpMWObj = MWSettingsObj.GetElementByName(tmpName2)
            If tmpMWObj Is Nothing = False Then
                Dim tmpView As SheetView = MainGrid.Sheets(0)
                tmpWidthArr1 = tmpMWObj.ContractType.Split(",")
                ' For example, a setting of "a,b,120,x" splits into four fields, and index 2 gives
                ' "120", which is converted implicitly to the Integer 120. A string with fewer
                ' than two fields throws an index exception here.
                tmpWidth1 = tmpWidthArr1(tmpWidthArr1.Length - 2)
                ' The enum ordinal is used as the column index, so widths go to default column
                ' positions rather than to positions found through MWColArr.
                tmpView.Columns(cMainGrid.ContractType).Width = tmpWidth1
                tmpWidthArr2 = tmpMWObj.ContractCode.Split(",")
                tmpWidth2 = tmpWidthArr2(tmpWidthArr2.Length - 2)
                tmpView.Columns(cMainGrid.ContractCode).Width = tmpWidth2
                tmpWidthArr3 = tmpMWObj.ContractId.Split(",")
                tmpWidth3 = tmpWidthArr3(tmpWidthArr3.Length - 2)
                tmpView.Columns(cMainGrid.ContractId).Width = tmpWidth3
                tmpWidthArr4 = tmpMWObj.ProductCode.Split(",")
                tmpWidth4 = tmpWidthArr4(tmpWidthArr4.Length - 2)
                tmpView.Columns(cMainGrid.ProductCode).Width = tmpWidth4
                tmpWidthArr5 = tmpMWObj.BuySpread.Split(",")
                tmpWidth5 = tmpWidthArr5(tmpWidthArr5.Length - 2)
                tmpView.Columns(cMainGrid.BuySpread).Width = tmpWidth5
                tmpWidthArr6 = tmpMWObj.BuyPrice.Split(",")
                tmpWidth6 = tmpWidthArr6(tmpWidthArr6.Length - 2)
                tmpView.Columns(cMainGrid.BuyPrice).Width = tmpWidth6
                tmpWidthArr7 = tmpMWObj.BuyQty.Split(",")
                tmpWidth7 = tmpWidthArr7(tmpWidthArr7.Length - 2)
                tmpView.Columns(cMainGrid.BuyQty).Width = tmpWidth7
                tmpWidthArr8 = tmpMWObj.SellSpread.Split(",")
                tmpWidth8 = tmpWidthArr8(tmpWidthArr8.Length - 2)
                tmpView.Columns(cMainGrid.SellSpread).Width = tmpWidth8
                tmpWidthArr9 = tmpMWObj.SellPrice.Split(",")
                tmpWidth9 = tmpWidthArr9(tmpWidthArr9.Length - 2)
                tmpView.Columns(cMainGrid.SellPrice).Width = tmpWidth9
                tmpWidthArr10 = tmpMWObj.SellQty.Split(",")
                tmpWidth10 = tmpWidthArr10(tmpWidthArr10.Length - 2)
                tmpView.Columns(cMainGrid.SellQty).Width = tmpWidth10
                tmpWidthArr11 = tmpMWObj.LastTrdPrice.Split(",")
                tmpWidth11 = tmpWidthArr11(tmpWidthArr11.Length - 2)
                tmpView.Columns(cMainGrid.LastTrdPrice).Width = tmpWidth11
                tmpWidthArr12 = tmpMWObj.ClosePrice.Split(",")
                tmpWidth12 = tmpWidthArr12(tmpWidthArr12.Length - 2)
                tmpView.Columns(cMainGrid.ClosePrice).Width = tmpWidth12
                ' The 27th array/width pair is reused later for Multiplier. Each pair is read
                ' right after it is assigned, so the values do not mix.
                tmpWidthArr27 = tmpMWObj.DeviationPerc.Split(",")
                tmpWidth27 = tmpWidthArr27(tmpWidthArr27.Length - 2)
                tmpView.Columns(cMainGrid.DeviationPerc).Width = tmpWidth27
                tmpWidthArr13 = tmpMWObj.HighPrice.Split(",")
                tmpWidth13 = tmpWidthArr13(tmpWidthArr13.Length - 2)
                tmpView.Columns(cMainGrid.HighPrice).Width = tmpWidth13
                tmpWidthArr14 = tmpMWObj.LowPrice.Split(",")
                tmpWidth14 = tmpWidthArr14(tmpWidthArr14.Length - 2)
                tmpView.Columns(cMainGrid.LowPrice).Width = tmpWidth14
                tmpWidthArr15 = tmpMWObj.CostOfCarry.Split(",")
                tmpWidth15 = tmpWidthArr15(tmpWidthArr15.Length - 2)
                tmpView.Columns(cMainGrid.CostOfCarry).Width = tmpWidth15
                tmpWidthArr16 = tmpMWObj.MarketLot.Split(",")
                tmpWidth16 = tmpWidthArr16(tmpWidthArr16.Length - 2)
                tmpView.Columns(cMainGrid.MarketLot).Width = tmpWidth16
                tmpWidthArr17 = tmpMWObj.ProductType.Split(",")
                tmpWidth17 = tmpWidthArr17(tmpWidthArr17.Length - 2)
                tmpView.Columns(cMainGrid.ProductType).Width = tmpWidth17
                tmpWidthArr18 = tmpMWObj.Maturity.Split(",")
                tmpWidth18 = tmpWidthArr18(tmpWidthArr18.Length - 2)
                tmpView.Columns(cMainGrid.Maturity).Width = tmpWidth18
                tmpWidthArr19 = tmpMWObj.UnderlyingCode.Split(",")
                tmpWidth19 = tmpWidthArr19(tmpWidthArr19.Length - 2)
                tmpView.Columns(cMainGrid.UnderlyingCode).Width = tmpWidth19
                tmpWidthArr20 = tmpMWObj.UnderlyingValue.Split(",")
                tmpWidth20 = tmpWidthArr20(tmpWidthArr20.Length - 2)
                tmpView.Columns(cMainGrid.UnderlyingValue).Width = tmpWidth20
                tmpWidthArr21 = tmpMWObj.ContractName.Split(",")
                tmpWidth21 = tmpWidthArr21(tmpWidthArr21.Length - 2)
                tmpView.Columns(cMainGrid.ContractName).Width = tmpWidth21
                tmpWidthArr22 = tmpMWObj.PrevOpenInt.Split(",")
                tmpWidth22 = tmpWidthArr22(tmpWidthArr22.Length - 2)
                tmpView.Columns(cMainGrid.PrevOpenInt).Width = tmpWidth22
                tmpWidthArr23 = tmpMWObj.OpenInt.Split(",")
                tmpWidth23 = tmpWidthArr23(tmpWidthArr23.Length - 2)
                tmpView.Columns(cMainGrid.OpenInt).Width = tmpWidth23
                tmpWidthArr24 = tmpMWObj.ChangeInOpenInt.Split(",")
                tmpWidth24 = tmpWidthArr24(tmpWidthArr24.Length - 2)
                tmpView.Columns(cMainGrid.ChangeInOpenInt).Width = tmpWidth24
                tmpWidthArr25 = tmpMWObj.PQF.Split(",")
                tmpWidth25 = tmpWidthArr25(tmpWidthArr25.Length - 2)
                tmpView.Columns(cMainGrid.PQF).Width = tmpWidth25
                tmpWidthArr26 = tmpMWObj.TradingUnit.Split(",")
                tmpWidth26 = tmpWidthArr26(tmpWidthArr26.Length - 2)
                tmpView.Columns(cMainGrid.TradingUnit).Width = tmpWidth26
                tmpWidthArr27 = tmpMWObj.Multiplier.Split(",")
                tmpWidth27 = tmpWidthArr27(tmpWidthArr27.Length - 2)
                tmpView.Columns(cMainGrid.Multiplier).Width = tmpWidth27
                tmpWidthArr28 = tmpMWObj.VolTraded.Split(",")
                tmpWidth28 = tmpWidthArr28(tmpWidthArr28.Length - 2)
                tmpView.Columns(cMainGrid.VolTraded).Width = tmpWidth28
                tmpWidthArr29 = tmpMWObj.ValTraded.Split(",")
                tmpWidth29 = tmpWidthArr29(tmpWidthArr29.Length - 2)
                tmpView.Columns(cMainGrid.ValTraded).Width = tmpWidth29
                tmpWidthArr30 = tmpMWObj.AvgTrdPrice.Split(",")
                tmpWidth30 = tmpWidthArr30(tmpWidthArr30.Length - 2)
                tmpView.Columns(cMainGrid.AvgTrdPrice).Width = tmpWidth30


                ' Val yields the numeric prefix of the saved zoom text, or 0 if it has none.
                ' ZoomFactor, by contrast, is assigned from the raw string through implicit
                ' conversion.
                tmpZoomLevel = Val(tmpMWObj.ZOOMLEVEL)
                tmpView = Nothing
                MainGrid.Sheets(0).ZoomFactor = tmpMWObj.ZOOMLEVEL
            End If
        End If

    End Sub
    Public Function SetMnuCheckSetDefMW(ByVal MnuSetDetFlag As Boolean)
        ' The menu check mark and DefFlag are set together, so they stay in step.
        SetAsDefToolStripMnuItem.Checked = MnuSetDetFlag
        DefFlag = MnuSetDetFlag
    End Function

    ''' <summary>
    ''' The print range is copied from the active sheet's selection. Anchor is where the selection
    ''' started and Lead is where it ended, so a selection dragged backwards gives a start greater
    ''' than the end.
    ''' </summary>
    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        With pi
            .ColStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = Me.MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = Me.MainGrid.ActiveSheet.Models.Selection.LeadRow
        End With
        ' A closed options form is disposed and cannot be shown again, so a new instance is
        ' created before it is given this form and started.
        If printopts.IsDisposed = True Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub frmMarketwatch_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Code for updating the color on the condition that it should be there even if the grid is already made

        If tmpTable.Rows.Count <> 0 Then Call UpdtColorOnLoad()
        ' The grid takes focus after any colour refresh, so keyboard input goes to it right away.
        MainGrid.Focus()

        ' When rows exist, row 0 becomes active and is selected across every column: AddSelection
        ' takes a start row, start column, row count and column count.
        If MainGrid.ActiveSheet.RowCount > 0 Then
            MainGrid.ActiveSheet.ActiveRowIndex = 0
            MainGrid.Sheets(0).AddSelection(0, 0, 1, MainGrid.Sheets(0).ColumnCount)
        End If

        ' MWArrFindByColName returns -1 when the column is absent, and SelectedSeriesId is then
        ' left unchanged. Otherwise the value is read from row 0 of that column.
        Dim tmpContractIdColIndex As Integer = MWArrFindByColName("ContractId")
        If tmpContractIdColIndex <> -1 Then
            SelectedSeriesId = Val(MainGrid.ActiveSheet.Cells(0, tmpContractIdColIndex).Value)
        End If

        'BCast 
        BCastRouteObj.RegisterUMSType(1704)
        ' The two types registered here are the ones BCastFetchTimer_Tick dispatches on. Adding
        ' the route object to the shared registry comes after both registrations.
        BCastRouteObj.RegisterUMSType(1707)
        NIML_MsgBridge.BCastRouteRegister.Add(BCastRouteObj)
        Form1.ResetVar()

        ' The timer is enabled only after registration and reset, so the first tick can already
        ' find routed data.
        BCastFetchTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes the contract code of each visible row to Series_Filter.txt under PathStr, one code
    ''' per CRLF-terminated line. Hidden rows are skipped. The file is overwritten, and a grid with
    ''' no visible rows produces an empty file.
    ''' </summary>
    Private Sub ApplySeriesSelectionToTickerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplySeriesSelectionToTickerToolStripMenuItem.Click
        Dim SeriesNum As String
        Dim FilterStr As New System.Text.StringBuilder
        Dim RowCntr As Integer
        Dim sheet1 As SheetView = MainGrid.Sheets(0)
        For RowCntr = 0 To sheet1.Rows.Count - 1
            If sheet1.Rows(RowCntr).Visible = True Then
                SeriesNum = sheet1.Cells(RowCntr, MWColArr(cMainGrid.ContractCode).ColCurrIdx).Text & vbCrLf
                FilterStr.Append(SeriesNum)
            End If
        Next
        sheet1 = Nothing
        My.Computer.FileSystem.WriteAllText(PathStr & "\Series_Filter.txt", FilterStr.ToString, False)

    End Sub

    ''' <summary>
    ''' Returns results through the ByRef quantity and price arguments. It scans for the first row
    ''' whose ContractId cell equals SeriesId. If no row matches, or a side's quantity cell is
    ''' empty, that side's outputs keep the values the caller passed in.
    ''' </summary>
    Function RequeryOrdPara(ByVal FormType As String, ByVal SeriesId As Integer, ByRef BQty As Integer, ByRef BPrice As Decimal, ByRef SQty As Integer, ByRef SPrice As Decimal)
        Dim rowCntr As Integer

        Dim sheet1 As SheetView = MainGrid.Sheets(0)
        For rowCntr = 0 To sheet1.Rows.Count - 1
            If sheet1.Cells(rowCntr, MWColArr(cMainGrid.ContractId).ColCurrIdx).Value = SeriesId Then
                If sheet1.Cells(rowCntr, MWColArr(cMainGrid.SellQty).ColCurrIdx).Text.Length > 0 Then
                    ' A quantity ending in "#" has that character removed before Val. For example,
                    ' "500#" gives Mid(text, 1, 3) = "500", which yields 500. Any other quantity
                    ' is taken from the cell's Value unchanged.
                    SQty = IIf(Strings.Right(sheet1.Cells(rowCntr, MWColArr(cMainGrid.SellQty).ColCurrIdx).Text, 1) = "#", Val(Strings.Mid(sheet1.Cells(rowCntr, MWColArr(cMainGrid.SellQty).ColCurrIdx).Text, 1, sheet1.Cells(rowCntr, MWColArr(cMainGrid.SellQty).ColCurrIdx).Text.Length - 1)), sheet1.Cells(rowCntr, MWColArr(cMainGrid.SellQty).ColCurrIdx).Value)
                    SPrice = sheet1.Cells(rowCntr, MWColArr(cMainGrid.SellPrice).ColCurrIdx).Value
                End If

                If sheet1.Cells(rowCntr, MWColArr(cMainGrid.BuyQty).ColCurrIdx).Text.Length > 0 Then
                    BQty = IIf(Strings.Right(sheet1.Cells(rowCntr, MWColArr(cMainGrid.BuyQty).ColCurrIdx).Text, 1) = "#", Val(Strings.Mid(sheet1.Cells(rowCntr, MWColArr(cMainGrid.BuyQty).ColCurrIdx).Text, 1, sheet1.Cells(rowCntr, MWColArr(cMainGrid.BuyQty).ColCurrIdx).Text.Length - 1)), sheet1.Cells(rowCntr, MWColArr(cMainGrid.BuyQty).ColCurrIdx).Value)
                    BPrice = sheet1.Cells(rowCntr, MWColArr(cMainGrid.BuyPrice).ColCurrIdx).Value
                End If
                ' Only the first matching row is used.
                Exit For
            End If
        Next
        sheet1 = Nothing
    End Function

    ''' <summary>
    ''' Joins up to four selected sort keys with commas, skipping empty combos. For example, combo 1
    ''' = "A" and combo 3 = "B DESC" give "A,B DESC". The keys are saved to settings, and the grid
    ''' is rebuilt in that order with the same rows left visible.
    ''' </summary>
    Private Sub ApplySortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplySortToolStripMenuItem.Click
        Dim sortstr As String = ""
        ' Added to save the new menu
        Dim MWSettingsObj As New MarketWatchSettings
        Dim tmpMWObj As MWClass

        tmpMWObj = MWSettingsObj.GetElementByName(MarketWatchName)

        ' Each slot is cleared before it is checked, so an unselected combo is saved as empty
        ' rather than keeping an older key.
        tmpMWObj.SortStr1 = ""
        If Not ToolStripComboBox1.SelectedItem Is Nothing Then
            sortstr = ToolStripComboBox1.SelectedItem.ToString
            tmpMWObj.SortStr1 = ToolStripComboBox1.SelectedItem.ToString
        End If

        tmpMWObj.SortStr2 = ""
        If Not ToolStripComboBox2.SelectedItem Is Nothing Then
            If (Trim(sortstr) <> "") Then
                sortstr = sortstr & ","
            End If
            sortstr = sortstr & ToolStripComboBox2.SelectedItem.ToString
            tmpMWObj.SortStr2 = ToolStripComboBox2.SelectedItem.ToString
        End If

        tmpMWObj.SortStr3 = ""
        If Not ToolStripComboBox3.SelectedItem Is Nothing Then
            If (Trim(sortstr) <> "") Then
                sortstr = sortstr & ","
            End If
            sortstr = sortstr & ToolStripComboBox3.SelectedItem.ToString
            tmpMWObj.SortStr3 = ToolStripComboBox3.SelectedItem.ToString
        End If

        tmpMWObj.SortStr4 = ""
        If Not ToolStripComboBox4.SelectedItem Is Nothing Then
            If (Trim(sortstr) <> "") Then
                sortstr = sortstr & ","
            End If
            sortstr = sortstr & ToolStripComboBox4.SelectedItem.ToString
            tmpMWObj.SortStr4 = ToolStripComboBox4.SelectedItem.ToString
        End If

        ' Settings are saved before the grid is rebuilt, so ContextMenuStrip1_Opened shows the new
        ' keys next time.
        MWSettingsObj.SetElement(tmpMWObj)


        Dim FilteredIdStr As String = ""

        Dim rowCntr As Integer
        Dim sheet1 As SheetView = MainGrid.Sheets(0)
        For rowCntr = 0 To sheet1.RowCount - 1
            ' Visible ContractIds are collected as space-separated text such as "101 205 ",
            ' because rebuilding the grid can reorder rows.
            If sheet1.Rows(rowCntr).Visible Then FilteredIdStr &= sheet1.Cells(rowCntr, MWColArr(cMainGrid.ContractId).ColCurrIdx).Text & " "
        Next
        sheet1 = Nothing


        ' Order matters: cell colours are cleared, the DataView sort is set, the grid is rebuilt
        ' from the sorted view, and colours are reapplied.
        Call ResetGridColor()
        tmpDataView.Sort = sortstr
        Call ConfMainGrid()
        Call UpdtColorOnLoad()

        Dim sheet3 As SheetView = MainGrid.Sheets(0)
        For rowCntr = 0 To sheet3.RowCount - 1
            ' Surrounding both the list and the id with spaces stops partial matches. For example,
            ' id 10 searches for " 10 " in " 101 205 " and finds nothing, so its row is hidden.
            If InStr(" " & FilteredIdStr, " " & sheet3.Cells(rowCntr, MWColArr(cMainGrid.ContractId).ColCurrIdx).Text & " ", CompareMethod.Text) <> 0 Then
                sheet3.Rows(rowCntr).Visible = True
            Else
                sheet3.Rows(rowCntr).Visible = False
            End If
        Next
        sheet3 = Nothing
    End Sub

    ''' <summary>
    ''' Every time the menu opens, the four combos are filled from the saved sort keys, and any
    ''' combo without a saved key is blanked.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuStrip1.Opened
        Dim MWSettingsObj As New MarketWatchSettings
        Dim tmpMWObj As MWClass
        tmpMWObj = MWSettingsObj.GetElementByName(MarketWatchName)

        ToolStripComboBox1.Text = ""
        If (tmpMWObj.SortStr1 <> "") Then ToolStripComboBox1.Text = tmpMWObj.SortStr1

        ToolStripComboBox2.Text = ""
        If (tmpMWObj.SortStr2 <> "") Then ToolStripComboBox2.Text = tmpMWObj.SortStr2

        ToolStripComboBox3.Text = ""
        If (tmpMWObj.SortStr3 <> "") Then ToolStripComboBox3.Text = tmpMWObj.SortStr3

        ToolStripComboBox4.Text = ""
        If (tmpMWObj.SortStr4 <> "") Then ToolStripComboBox4.Text = tmpMWObj.SortStr4

    End Sub

    ''' <summary>
    ''' Clears all four selections and then runs the Apply handler. That handler saves four empty
    ''' keys and sets an empty sort expression, while still keeping the visible row set.
    ''' </summary>
    Private Sub RemoveSortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveSortToolStripMenuItem.Click
        ToolStripComboBox1.SelectedIndex = -1
        ToolStripComboBox2.SelectedIndex = -1
        ToolStripComboBox3.SelectedIndex = -1
        ToolStripComboBox4.SelectedIndex = -1

        Call ApplySortToolStripMenuItem_Click(ApplySortToolStripMenuItem, New System.EventArgs)
    End Sub


    ''' <summary>
    ''' Handles at most one queued record per tick. A record is a 4-byte little-endian length prefix
    ''' (held in ThreadId) followed by that many bytes, with the message type in the 4 bytes at
    ''' offset 4.
    ''' </summary>
    Private Sub BCastFetchTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCastFetchTimer.Tick
        Dim MsgType As Integer, MsgLen As Integer
        Dim tmpMsgBuff() As Byte
        Dim StrSplit() As String
        Dim tmpSeriesId As Integer
        Dim StartThreadIdx As Integer
        Dim ArrIdxOfSeriesId As Integer
        Dim sb As New System.Text.StringBuilder
        Dim RowCntr As Integer
        Dim tmpColor As Color
        Dim tmpString As String
        Dim ColCntr As Integer
        Dim RowSeriesId As Integer


        ArrIdxOfSeriesId = -1
        Dim ThreadId As Integer
        Dim ProdType As String = ""

        If PostBCastFetchArr.CQ_Length > 0 Then

            'Stop timer to start proc tmr 
            BCastFetchTimer.Enabled = False

            ' The second fetch takes ThreadId + 4 bytes, meaning the prefix plus the body.
            tmpMsgBuff = PostBCastFetchArr.CQ_Fetch(4, True)
            ThreadId = GetNumberLE(tmpMsgBuff, 0, 4)
            ' If the whole record is not yet queued, nothing more is read and the timer is
            ' re-enabled to try again. For example, a prefix of 300 needs at least 304 queued
            ' bytes.
            If PostBCastFetchArr.CQ_Length >= ThreadId + 4 Then
                tmpMsgBuff = PostBCastFetchArr.CQ_Fetch(ThreadId + 4, False)
                ' A record shorter than 8 bytes has no type field, so MsgType is set to 0, which
                ' matches neither case.
                If tmpMsgBuff Is Nothing OrElse tmpMsgBuff.Length < 8 Then
                    MsgType = 0
                Else
                    MsgType = GetNumberLE(tmpMsgBuff, 4, 4)
                End If


                ' Records are still removed from the queue when MarketWatchName is empty; they are
                ' just not applied.
                If MarketWatchName Is Nothing = False AndAlso MarketWatchName.Trim.Length > 0 Then

                    Select Case MsgType
                        Case 1707
                            ' The record must be longer than 240 bytes, and its byte 240 must not
                            ' equal 68. The series id is read from offset 16, and the temp table
                            ' row is updated first.
                            If tmpMsgBuff.Length > 240 AndAlso tmpMsgBuff(240) <> 68 Then
                                tmpSeriesId = GetNumberLE(tmpMsgBuff, 16, 4)

                                Call UpdtTmpTable(tmpSeriesId)


                                ' A series already present in SeriesIdArr reuses its slot. A new
                                ' series takes the next slot after LastSeriesIdArr.
                                For i = 0 To SeriesIdArr.GetLength(0) - 1
                                    If SeriesIdArr(i, 0, 0) = tmpSeriesId Then
                                        ArrIdxOfSeriesId = i
                                        Exit For
                                    End If
                                Next
                                If ArrIdxOfSeriesId = -1 Then
                                    LastSeriesIdArr += 1
                                    ArrIdxOfSeriesId = LastSeriesIdArr
                                End If
                                SeriesIdArr(ArrIdxOfSeriesId, 0, 0) = tmpSeriesId
                                RowSeriesId = FindSeriesIdRow(tmpSeriesId)
                                ' Takes a snapshot of the colours of the series' grid row. Slot
                                ' column c (starting at 1) holds grid column c-1, with back colour
                                ' at [.,c,0] and fore colour at [.,c,1].
                                For ColCntr = 1 To MainGrid.Sheets(0).ColumnCount
                                    SeriesIdArr(ArrIdxOfSeriesId, ColCntr, 0) = MainGrid.Sheets(0).Cells(RowSeriesId, ColCntr - 1).BackColor
                                    SeriesIdArr(ArrIdxOfSeriesId, ColCntr, 1) = MainGrid.Sheets(0).Cells(RowSeriesId, ColCntr - 1).ForeColor
                                Next
                            End If

                        Case 1704
                            Dim NoOfRecs As Integer
                            Dim SIdCntr As Integer

                            ' The record count is read at offset 12. Series ids follow every 12
                            ' bytes, starting at offset 16.
                            If tmpMsgBuff.Length >= 16 Then
                                NoOfRecs = GetNumberLE(tmpMsgBuff, 12, 4)
                            Else
                                NoOfRecs = 0
                            End If
                            ' The count is capped at (length - 16) \ 12 + 1. For example, a
                            ' 52-byte record allows 4, but the fourth id at offset 52 fails the
                            ' bounds check below, so only three are read.
                            If NoOfRecs > (tmpMsgBuff.Length - 16) \ 12 + 1 Then
                                NoOfRecs = (tmpMsgBuff.Length - 16) \ 12 + 1
                            End If

                            For SIdCntr = 1 To NoOfRecs
                                If 16 + ((SIdCntr - 1) * 12) + 4 > tmpMsgBuff.Length Then Exit For
                                tmpSeriesId = GetNumberLE(tmpMsgBuff, 16 + ((SIdCntr - 1) * 12), 4)
                                Call UpdtTmpTable_CP(tmpSeriesId)
                            Next

                    End Select
                End If
            End If

            ' The timer restarts after every fully fetched record, whether or not it matched a
            ' case.
            BCastFetchTimer.Enabled = True

        End If

        ' Runs on every tick, even with an empty queue, and cycles MWRefreshTimer through 1 to 19.
        ' Reaching 20 resets it to 1.
        MWRefreshTimer += 1
        If MWRefreshTimer >= 20 Then MWRefreshTimer = 1

    End Sub


    Private Sub Level1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Level1ToolStripMenuItem.Click
        ' Only repaints the grid; no data or layout is touched.
        MainGrid.Refresh()
    End Sub

    ''' <summary>
    ''' Commits pending DataTable changes, then repaints the grid and rebuilds its layout from the
    ''' view.
    ''' </summary>
    Public Sub Level2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Level2ToolStripMenuItem.Click
        tmpDataView.Table.AcceptChanges()

        MainGrid.Refresh()
        Call ConfMainGrid()
    End Sub
    ''' <summary>
    ''' Recomputes every row through UpdtTmpTable using each row's ContractId, then commits,
    ''' repaints and rebuilds as Level2 does. The wait cursor is shown for the duration.
    ''' </summary>
    Private Sub Level3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Level3ToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        For Each tmprow As DataRow In tmpDataView.Table.Rows
            Call UpdtTmpTable(tmprow.Item("ContractId"))
        Next
        tmpDataView.Table.AcceptChanges()

        MainGrid.Refresh()
        Call ConfMainGrid()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Clears the back and fore colours of every cell, row by row and column by column, so that
    ''' later colouring starts from defaults. It always returns True.
    ''' </summary>
    Public Function ResetGridColor() As Boolean
        Dim RowCntr As Integer
        Dim ColCntr As Integer
        Dim sheet1 As SheetView = MainGrid.Sheets(0)
        For RowCntr = 0 To sheet1.Rows.Count - 1
            For ColCntr = 0 To sheet1.ColumnCount - 1
                sheet1.Cells(RowCntr, ColCntr).ResetBackColor()
                sheet1.Cells(RowCntr, ColCntr).ResetForeColor()
            Next
        Next
        sheet1 = Nothing
        Return True
    End Function
End Class
