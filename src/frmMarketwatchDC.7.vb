' Shows a market-watch grid of contracts and keeps it working: it restores saved column widths and
' zoom, sorts and re-colours rows, prints the selection, exports the visible contract codes, and
' answers order-entry lookups of best quantities and prices. Broadcast frames arrive in
' PostBCastFetchArr and are drained one per tick of BCastFetchTimer, which only starts in the
' Shown handler after the route object has been registered for two message types. Sort choices
' live in four menu combo boxes and are saved through MarketWatchDCSettings under MarketWatchName.
' MWDCColArr maps each cMainGrid position to the column currently used.
Imports FarPoint.Win.Spread
Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

    'LDPGR_DEPTH_REQ/RESP change - Adding SelectedSeriesId as public variable to retrieve it in NNF

    'BCast changes
    '******************************************************************************
    'ContractId        7          I               Contract Identifier
    'ContractCode        15          AN              Contract Code
    'FContractId        7          I               Far Month Contract Id
    'FContractCode        15          AN              Far Month Contract Code
    'ProductCode        5          AN              Product Code
    'BuyPrice        14         DP2              Buy Price
    'BuyQty        10          N               Buy Quantity
    'SellPrice        14         DP2              Sell Price
    'SellQty       10          N               Sell Quantity
    'LastTrdPrice        14         DP2              Last Traded Price
    'HighPrice        14         DP2              High Price
    'LowPrice        14         DP2              Low Price
    'MarketLot        4          NUM             Market Lot
    'ContractName        150          AN              Contract Name
    'PQF              I               Price Quotation Factor
    'TradingUnit            I               Trading Unit
    'Multiplier            I               Multiplier
    'VolTraded            I               Volume Traded
    'ValTraded            I               Value Traded
    'AvgTrdPrice        14         DP2              Average Traded Price
    'IndPrice        14          N               Indicative Price
    'OpenPrice        14         DP2              Open Price
    'ClosePrice        14         DP2              Close Price
    'NetChangePercent                N               Net Change Percent
    'NetChange                    Net Change
    'CloseOpen                .                Old/New or Closing /Open Status (For U09 Interactive System
    'PreviousClosePrice        14         DP2              Previous Close Price
    'PreviousOpenPrice        14         DP2              Previous Open Price
    'VWAPrice         8             Volume Weighted Average Price
    'OIFlag               .                OI Flag
    'OpenInterest        12          N               Open Interest
    'UnderlyingId        7          I               Underlying Id
    '=======    ===============================================
    'Total        24

    'SortFlag                                .       Sort Flag
    'No Of Orders        9          N (8 data + filler)               No Of Orders
    'High/LowFlag            I                 High/Low flag
    '=======    ==========================================
    'Total        10


    Public Enum cMainGrid
        ''' <summary>
        ''' Positions 0 to 19 of the grid columns, so TotCols is 20, the column count. The restore
        ''' handler uses these values as sheet column indexes directly, while the other handlers
        ''' pass them through MWDCColArr and use its ColCurrIdx.
        ''' </summary>
        ContractId = 0
        ContractCode
        FContractId
        FContractCode
        ProductCode
        BuyPrice
        BuyQty
        SellPrice
        SellQty
        LastTrdPrice
        HighPrice
        LowPrice
        MarketLot
        ContractName
        PQF
        TradingUnit
        Multiplier
        VolTraded
        ValTraded
        AvgTrdPrice
        TotCols
    End Enum

    ''' <summary>
    ''' Re-applies the saved width of each column and the saved zoom for the watch named in the
    ''' form's title. If the title has 18 characters or fewer, or no settings entry has that name,
    ''' nothing changes.
    ''' </summary>
    Private Sub RestoreDefToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreDefToolStripMenuItem.Click
        Dim WidthVal As Integer
        Dim arrID() As String
        Dim arrCode() As String
        Dim arrFarId() As String
        Dim arrFarCode() As String
        Dim arrProductCode() As String

        Dim arrBuyPrice() As String
        Dim arrBuyQty() As String
        Dim arrSellPrice() As String
        Dim arrSellQty() As String
        Dim arrTrdPrice() As String
        Dim arrHighPrice() As String
        Dim arrLowPrice() As String
        Dim arrMarketLot() As String
        Dim arrPQF() As String
        Dim arrTradingUnit() As String
        Dim arrMultiplier() As String
        Dim arrVolTraded() As String
        Dim arrValTraded() As String
        Dim arrAvgTrdPrice() As String
        Dim arrZoomLevel() As String
        Dim MWDCObj As MWDCClass
        Dim MWDCObjSettings As New MarketWatchDCSettings
        Dim str As String = Text

        ' The name is cut out of the title by dropping its first 18 characters and then its last
        ' 2. For example, if the remainder after the prefix is " Alpha 1", trimming gives "Alpha
        ' 1", and dropping two characters and trimming again gives "Alpha".
        If Len(str) > 18 Then
            Dim tmpStr As String = Trim(Strings.Right(str, Len(str) - 18))
            Dim tmpStr_1 As String = Trim(Strings.Left(tmpStr, Len(tmpStr) - 2))

            'Fetch the width of the columns from Settings file and set the grid column width acc
            MWDCObj = MWDCObjSettings.GetElementByName(tmpStr_1)
            If MWDCObj IsNot Nothing Then
                With MainGrid.Sheets(0)
                    ' Each setting is a comma-separated string whose second-to-last field is the
                    ' width. For "a,95,b" the split gives three parts and index 1 gives 95. A
                    ' non-numeric field fails the implicit conversion to Integer.
                    arrID = MWDCObj.ContractId.Split(",")
                    WidthVal = arrID(arrID.Length - 2)
                    .Columns.Item(cMainGrid.ContractId).Width = WidthVal

                    arrCode = MWDCObj.ContractCode.Split(",")
                    WidthVal = arrCode(arrCode.Length - 2)
                    .Columns.Item(cMainGrid.ContractCode).Width = WidthVal

                    arrFarId = MWDCObj.FContractId.Split(",")
                    WidthVal = arrFarId(arrFarId.Length - 2)
                    .Columns.Item(cMainGrid.FContractId).Width = WidthVal

                    arrFarId = MWDCObj.FContractCode.Split(",")
                    WidthVal = arrFarId(arrFarId.Length - 2)
                    .Columns.Item(cMainGrid.FContractCode).Width = WidthVal

                    arrProductCode = MWDCObj.ProductCode.Split(",")
                    WidthVal = arrProductCode(arrProductCode.Length - 2)
                    .Columns.Item(cMainGrid.ProductCode).Width = WidthVal

                    arrBuyPrice = MWDCObj.BuyPrice.Split(",")
                    WidthVal = arrBuyPrice(arrBuyPrice.Length - 2)
                    .Columns.Item(cMainGrid.BuyPrice).Width = WidthVal

                    arrBuyQty = MWDCObj.BuyQty.Split(",")
                    WidthVal = arrBuyQty(arrBuyQty.Length - 2)
                    .Columns.Item(cMainGrid.BuyQty).Width = WidthVal

                    arrSellPrice = MWDCObj.SellPrice.Split(",")
                    WidthVal = arrSellPrice(arrSellPrice.Length - 2)
                    .Columns.Item(cMainGrid.SellPrice).Width = WidthVal

                    arrSellQty = MWDCObj.SellQty.Split(",")
                    WidthVal = arrSellQty(arrSellQty.Length - 2)
                    .Columns.Item(cMainGrid.SellQty).Width = WidthVal

                    arrTrdPrice = MWDCObj.LastTrdPrice.Split(",")
                    WidthVal = arrTrdPrice(arrTrdPrice.Length - 2)
                    .Columns.Item(cMainGrid.LastTrdPrice).Width = WidthVal

                    arrHighPrice = MWDCObj.HighPrice.Split(",")
                    WidthVal = arrHighPrice(arrHighPrice.Length - 2)
                    .Columns.Item(cMainGrid.HighPrice).Width = WidthVal

                    arrLowPrice = MWDCObj.LowPrice.Split(",")
                    WidthVal = arrLowPrice(arrLowPrice.Length - 2)
                    .Columns.Item(cMainGrid.LowPrice).Width = WidthVal

                    arrMarketLot = MWDCObj.MarketLot.Split(",")
                    WidthVal = arrMarketLot(arrMarketLot.Length - 2)
                    .Columns.Item(cMainGrid.MarketLot).Width = WidthVal

                    Dim arrContractName() As String
                    arrContractName = MWDCObj.ContractName.Split(",")
                    WidthVal = arrContractName(arrContractName.Length - 2)
                    .Columns.Item(cMainGrid.ContractName).Width = WidthVal

                    arrPQF = MWDCObj.PQF.Split(",")
                    WidthVal = arrPQF(arrPQF.Length - 2)
                    .Columns.Item(cMainGrid.PQF).Width = WidthVal

                    arrTradingUnit = MWDCObj.TradingUnit.Split(",")
                    WidthVal = arrTradingUnit(arrTradingUnit.Length - 2)
                    .Columns.Item(cMainGrid.TradingUnit).Width = WidthVal

                    arrMultiplier = MWDCObj.Multiplier.Split(",")
                    WidthVal = arrMultiplier(arrMultiplier.Length - 2)
                    .Columns.Item(cMainGrid.Multiplier).Width = WidthVal

                    arrVolTraded = MWDCObj.VolTraded.Split(",")
                    WidthVal = arrVolTraded(arrVolTraded.Length - 2)
                    .Columns.Item(cMainGrid.VolTraded).Width = WidthVal

                    arrValTraded = MWDCObj.ValTraded.Split(",")
                    WidthVal = arrValTraded(arrValTraded.Length - 2)
                    .Columns.Item(cMainGrid.ValTraded).Width = WidthVal

                    arrAvgTrdPrice = MWDCObj.AvgTrdPrice.Split(",")
                    WidthVal = arrAvgTrdPrice(arrAvgTrdPrice.Length - 2)
                    .Columns.Item(cMainGrid.AvgTrdPrice).Width = WidthVal

                    tmpZoomLevel = Val(MWDCObj.ZOOMLEVEL)

                End With
                ' The zoom string is converted implicitly to the sheet's zoom factor. It is also
                ' kept in tmpZoomLevel, through Val, just above.
                MainGrid.Sheets(0).ZoomFactor = MWDCObj.ZOOMLEVEL
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the "set as default" menu tick and DefFlag equal to the same flag.
    ''' </summary>
    Public Function SetMnuCheckSetDefMW(ByVal MnuSetDetFlag As Boolean)
        SetAsDefToolStripMnuItem.Checked = MnuSetDetFlag
        DefFlag = MnuSetDetFlag
    End Function

    Private Sub PrintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintToolStripMenuItem.Click

        ' Copies the anchor and lead cells of the current selection into pi's start and end fields
        ' before printing starts.
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
        End With
        ' A disposed printopts instance is replaced with a new one, so printing still works after
        ' it has been closed.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If

        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub frmMarketwatch_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'If ColorGridOnLoad flag is set true, then everything will be colored on shown as per shift change.
        Dim tmpCol As Integer
        ' Colours are applied only when tmpTable has rows.
        If tmpTable.Rows.Count <> 0 Then
            UpdtColorOnLoad()
        End If
        MainGrid.Focus()

        ' Makes row 0 active and selects every column of it.
        If MainGrid.ActiveSheet.RowCount > 0 Then
            MainGrid.ActiveSheet.ActiveRowIndex = 0
            MainGrid.Sheets(0).AddSelection(0, 0, 1, MainGrid.Sheets(0).ColumnCount)
        End If

        'LDPGR_DEPTH_REQ/RESP change - Needed to get the SeriesId of the selected row from the grid after retrieving it from the disk.
        tmpCol = MWDCArrFindByColName("ContractId")
        ' MWDCArrFindByColName returns -1 when no column has this name. In that case
        ' SelectedSeriesId keeps its earlier value.
        If tmpCol <> -1 Then
            SelectedSeriesId = Val(MainGrid.ActiveSheet.Cells.Item(0, tmpCol).Value)
        End If

        ' Registration comes before the fetch timer is enabled, so this form's route is already
        ' listed in the bridge's register when the first tick drains the queue.
        BCastRouteObj.RegisterUMSType(UMS_Body_Type.NNF_TRDNG_INFO_MSG)
        BCastRouteObj.RegisterUMSType(UMS_Body_Type.NNF_NEW_CONTRACTID_MSG)
        NIML_MsgBridge.BCastRouteRegister.Add(BCastRouteObj)

        Form1.ResetVar()

        BCastFetchTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes the contract code of each visible row, one per CRLF-ended line, to Series_Filter.txt
    ''' under PathStr. Passing False overwrites the file, so no visible rows leaves it empty.
    ''' </summary>
    Private Sub ApplySeriesSelectionToTickerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ApplySeriesSelectionToTickerToolStripMenuItem.Click
        Dim str As String
        Dim strBuilder As New Text.StringBuilder()

        Dim i As Integer   'for grid's rows
        With MainGrid.Sheets(0)

            For i = 0 To .Rows.Count - 1
                If .Rows(i).Visible = True Then
                    str = .Cells(i, MWDCColArr(cMainGrid.ContractCode).ColCurrIdx).Text + vbCrLf
                    strBuilder.Append(str)
                End If
            Next

        End With

        My.Computer.FileSystem.WriteAllText(PathStr + "\Series_Filter.txt", strBuilder.ToString, False)
    End Sub

    ''' <summary>
    ''' Finds the first row whose ContractId cell equals SeriesId and fills the ByRef outputs from
    ''' it. A side whose quantity text is empty is left untouched. If no row matches, all four
    ''' outputs keep the values the caller passed in.
    ''' </summary>
    Public Function RequeryOrdPara(FormType As String, SeriesId As Integer, ByRef BQty As Integer, ByRef BPrice As Decimal, ByRef SQty As Integer, ByRef SPrice As Decimal)
        Dim i As Integer

        With MainGrid.Sheets(0)

            For i = 0 To .Rows.Count - 1
                If .Cells(i, MWDCColArr(cMainGrid.ContractId).ColCurrIdx).Value = SeriesId Then
                    If (.Cells(i, MWDCColArr(cMainGrid.SellQty).ColCurrIdx).Text.Length > 0) Then
                        ' A quantity ending in "#" is parsed without that mark, so "250#" gives
                        ' 250. Otherwise the cell's value is used.
                        SQty = IIf(Strings.Right(.Cells(i, MWDCColArr(cMainGrid.SellQty).ColCurrIdx).Text, 1) = "#", Val(Mid(.Cells(i, MWDCColArr(cMainGrid.SellQty).ColCurrIdx).Text, 1, .Cells(i, MWDCColArr(cMainGrid.SellQty).ColCurrIdx).Text.Length - 1)), .Cells(i, MWDCColArr(cMainGrid.SellQty).ColCurrIdx).Value)
                        SPrice = CDec(.Cells(i, MWDCColArr(cMainGrid.SellPrice).ColCurrIdx).Value)
                    End If
                    If (.Cells(i, MWDCColArr(cMainGrid.BuyQty).ColCurrIdx).Text.Length > 0) Then
                        BQty = IIf(Strings.Right(.Cells(i, MWDCColArr(cMainGrid.BuyQty).ColCurrIdx).Text, 1) = "#", Val(Mid(.Cells(i, MWDCColArr(cMainGrid.BuyQty).ColCurrIdx).Text, 1, .Cells(i, MWDCColArr(cMainGrid.BuyQty).ColCurrIdx).Text.Length - 1)), .Cells(i, MWDCColArr(cMainGrid.BuyQty).ColCurrIdx).Value)
                        BPrice = CDec(.Cells(i, MWDCColArr(cMainGrid.BuyPrice).ColCurrIdx).Value)
                    End If
                    Exit For
                End If
            Next

        End With

    End Function

    ''' <summary>
    ''' Builds the sort expression from the four combo boxes in order and saves each choice, or an
    ''' empty string, under the current watch name. It then re-sorts the view while keeping the same
    ''' rows visible.
    ''' </summary>
    Private Sub ApplySortToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ApplySortToolStripMenuItem.Click
        Dim SortEntryStr As String = ""
        Dim MWDCObj As MWDCClass
        Dim MWDCObjSettings As New MarketWatchDCSettings
        Dim i As Integer
        MWDCObj = MWDCObjSettings.GetElementByName(MarketWatchName)

        MWDCObj.SortStr1 = ""
        If Not ToolStripComboBox1.SelectedItem Is Nothing Then
            SortEntryStr = ToolStripComboBox1.SelectedItem.ToString
            MWDCObj.SortStr1 = ToolStripComboBox1.SelectedItem.ToString
        End If

        MWDCObj.SortStr2 = ""
        If Not ToolStripComboBox2.SelectedItem Is Nothing Then
            ' A comma is added only when something is already collected, so empty slots leave no
            ' stray separators. With only boxes 1 and 3 set to "BuyPrice" and "SellQty", the
            ' result is "BuyPrice,SellQty".
            If Trim(SortEntryStr) <> "" Then SortEntryStr = SortEntryStr + ","
            SortEntryStr = SortEntryStr + ToolStripComboBox2.SelectedItem.ToString
            MWDCObj.SortStr2 = ToolStripComboBox2.SelectedItem.ToString
        End If

        MWDCObj.SortStr3 = ""
        If Not ToolStripComboBox3.SelectedItem Is Nothing Then
            If Trim(SortEntryStr) <> "" Then SortEntryStr = SortEntryStr + ","
            SortEntryStr = SortEntryStr + ToolStripComboBox3.SelectedItem.ToString
            MWDCObj.SortStr3 = ToolStripComboBox3.SelectedItem.ToString
        End If


        MWDCObj.SortStr4 = ""
        If Not ToolStripComboBox4.SelectedItem Is Nothing Then
            If Trim(SortEntryStr) <> "" Then SortEntryStr = SortEntryStr + ","
            SortEntryStr = SortEntryStr + ToolStripComboBox4.SelectedItem.ToString
            MWDCObj.SortStr4 = ToolStripComboBox4.SelectedItem.ToString
        End If

        ' The choices are persisted before the grid is touched. The context-menu handler reloads
        ' them from the same entry.
        MWDCObjSettings.SetElement(MWDCObj)

        Dim strContractId As String = ""
        With MainGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                If .Rows(i).Visible = True Then
                    ' Records the visible ids before the re-sort changes row order. With ids 101
                    ' and 205 visible, the string is "101 205 ". The match below adds a leading
                    ' space, so a row with id 10 is not matched inside "101".
                    strContractId = strContractId + .Cells(i, MWDCColArr(cMainGrid.ContractId).ColCurrIdx).Text + " "
                End If
            Next
        End With

        ' Cell colours are cleared before the sort and reapplied after it, so they are set on the
        ' rows in their new order.
        ResetGridColor()
        tmpDataView.Sort = SortEntryStr
        ConfMainGrid()

        UpdtColorOnLoad()

        With MainGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                ' The match is a case-insensitive test for the whole id, bounded by spaces, in the
                ' recorded list.
                If InStr(" " + strContractId, " " + .Cells(i, MWDCColArr(cMainGrid.ContractId).ColCurrIdx).Text + " ", CompareMethod.Text) Then
                    .Rows(i).Visible = True
                Else
                    .Rows(i).Visible = False
                End If
            Next
        End With


    End Sub

    ''' <summary>
    ''' Puts each saved sort choice back into its combo box so the menu shows the stored sort. A box
    ''' whose stored entry is empty is cleared.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opened(sender As Object, e As EventArgs) Handles ContextMenuStrip1.Opened
        Dim MWDCObj As MWDCClass
        Dim MWDCObjSettings As New MarketWatchDCSettings
        MWDCObj = MWDCObjSettings.GetElementByName(MarketWatchName)

        ToolStripComboBox1.Text = ""
        If MWDCObj.SortStr1 <> "" Then
            ToolStripComboBox1.Text = MWDCObj.SortStr1
        End If

        ToolStripComboBox2.Text = ""
        If MWDCObj.SortStr2 <> "" Then
            ToolStripComboBox2.Text = MWDCObj.SortStr2
        End If

        ToolStripComboBox3.Text = ""
        If MWDCObj.SortStr3 <> "" Then
            ToolStripComboBox3.Text = MWDCObj.SortStr3
        End If

        ToolStripComboBox4.Text = ""
        If MWDCObj.SortStr4 <> "" Then
            ToolStripComboBox4.Text = MWDCObj.SortStr4
        End If

    End Sub

    Private Sub RemoveSortToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveSortToolStripMenuItem.Click
        ' Clears all four choices and reuses the apply handler. That handler then saves empty sort
        ' strings and gives the view an empty sort expression.
        ToolStripComboBox1.SelectedIndex = -1
        ToolStripComboBox2.SelectedIndex = -1
        ToolStripComboBox3.SelectedIndex = -1
        ToolStripComboBox4.SelectedIndex = -1
        ApplySortToolStripMenuItem_Click(ApplySortToolStripMenuItem, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Handles at most one frame per tick. The first four bytes are a little-endian body length,
    ''' and the whole frame is BodyLen + 4 bytes, length included.
    ''' </summary>
    Private Sub BCastFetchTimer_Tick(sender As Object, e As EventArgs) Handles BCastFetchTimer.Tick
        'This function is called after the quotes broadcast message from server
        'It is responsible for handling of messages received during execution of BCast prevailing quotes message

        Dim i As Integer
        Dim MsgType As Integer
        Dim BodyLen As Integer
        Dim RecBuf() As Byte
        Dim tmpBuf() As Byte
        Dim tmprow As Integer
        Dim tmpCol As Integer

        Dim SymIdx_1 As Integer = -1
        Dim tmpStr As String = ""
        Dim ContractId As Integer
        Dim tmpStrBuilder As New Text.StringBuilder()
        If PostBCastFetchArr.CQ_Length > 0 Then
            ' The timer is paused while a frame is handled and re-enabled afterwards, even when
            ' the frame is incomplete or ignored.
            BCastFetchTimer.Enabled = False
            RecBuf = PostBCastFetchArr.CQ_Fetch(4, True)
            BodyLen = GetNumberLE(RecBuf, 0, 4)

            ' A frame that has not fully arrived stays queued and is retried on a later tick.
            If PostBCastFetchArr.CQ_Length >= BodyLen + 4 Then
                RecBuf = PostBCastFetchArr.CQ_Fetch(BodyLen + 4, False)
                If RecBuf IsNot Nothing AndAlso RecBuf.Length >= 8 Then
                    ' The message type is read from bytes 4 to 7 only when the frame holds at
                    ' least 8 bytes. Otherwise MsgType stays 0.
                    MsgType = GetNumberLE(RecBuf, 4, 4)
                End If

                ' Frames are consumed even when no watch name is set, but they are then not
                ' processed.
                If MarketWatchName IsNot Nothing AndAlso MarketWatchName.Trim.Length > 0 Then

                    Select Case MsgType
                        Case UMS_Body_Type.NNF_NEW_CONTRACTID_MSG
                            ' Only frames longer than 240 bytes whose byte 240 is "D" are
                            ' processed. The contract id is read from bytes 16 to 19.
                            If RecBuf.Length > 240 AndAlso RecBuf(240) = Asc("D"c) Then
                                ' UMS_Body_Type.FO_NEW_CONTRACT_NOTIFICATION_MSG
                                ContractId = GetNumberLE(RecBuf, 16, 4)
                                UpdtTmpTable(ContractId)

                                ' Looks for a slot in SeriesIdArr already keyed by this contract.
                                ' If none is found, the next slot after LastSeriesIdArr is taken.
                                For i = 0 To SeriesIdArr.GetLength(0) - 1
                                    If SeriesIdArr(i, 0, 0) = ContractId Then
                                        SymIdx_1 = i
                                        Exit For
                                    End If
                                Next i

                                If SymIdx_1 = -1 Then
                                    LastSeriesIdArr += 1
                                    SymIdx_1 = LastSeriesIdArr
                                End If

                                SeriesIdArr(SymIdx_1, 0, 0) = ContractId
                                tmprow = FindSeriesIdRow(ContractId)

                                ' Index 0 of the second dimension holds the id, so grid column c
                                ' is stored at c + 1. Column 0's back and fore colours go to
                                ' (slot, 1, 0) and (slot, 1, 1).
                                For i = 1 To MainGrid.Sheets(0).ColumnCount
                                    SeriesIdArr(SymIdx_1, i, 0) = MainGrid.Sheets(0).Cells(tmprow, i - 1).BackColor
                                    SeriesIdArr(SymIdx_1, i, 1) = MainGrid.Sheets(0).Cells(tmprow, i - 1).ForeColor
                                Next i
                            End If
                        Case UMS_Body_Type.NNF_TRDNG_INFO_MSG
                            Dim NoOfRecs As Int32
                            If RecBuf.Length >= 16 Then
                                ' The record count is at bytes 12 to 15. Records start at byte 16
                                ' and are 12 bytes each, with the contract id in each record's
                                ' first four bytes.
                                NoOfRecs = GetNumberLE(RecBuf, 12, 4)
                            End If

                            For i = 1 To NoOfRecs
                                ' Stops at the first record whose id would run past the buffer.
                                ' For record 3, the id is at 16 + 2 * 12 = 40 and needs bytes up
                                ' to 44.
                                If 16 + (i - 1) * 12 + 4 > RecBuf.Length Then Exit For
                                ContractId = GetNumberLE(RecBuf, 16 + (i - 1) * 12, 4)
                                UpdtTmpTable_CP(ContractId)
                            Next i
                    End Select
                End If
            End If
            BCastFetchTimer.Enabled = True
        End If
        'This part is introduced due to performance issue
        MWRefreshTimer += 1
        ' Counts ticks and cycles the counter through 1 to 19, wrapping to 1 when it reaches 20.
        If MWRefreshTimer >= 20 Then
            MWRefreshTimer = 1
        End If
    End Sub

    Private Sub Level1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Level1ToolStripMenuItem.Click
        ' Only repaints the grid from its current data.
        MainGrid.Refresh()
    End Sub

    Public Sub Level2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Level2ToolStripMenuItem.Click
        ' Commits pending row changes in the table before repainting and reconfiguring the grid.
        tmpDataView.Table.AcceptChanges()
        MainGrid.Refresh()
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Recomputes every row through UpdtTmpTable by its ContractId, then commits, repaints and
    ''' reconfigures as the level-2 handler does. A wait cursor is shown meanwhile.
    ''' </summary>
    Private Sub Level3ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Level3ToolStripMenuItem.Click
        Me.Cursor = Cursors.WaitCursor
        Dim dataRow As DataRow
        For Each dataRow In tmpDataView.Table.Rows
            UpdtTmpTable(dataRow("ContractId"))
        Next
        tmpDataView.Table.AcceptChanges()
        MainGrid.Refresh()
        ConfMainGrid()
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Returns every cell's back and fore colour to the sheet defaults. It always returns True.
    ''' </summary>
    Public Function ResetGridColor() As Boolean
        Dim i As Integer
        Dim k As Integer
        With MainGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1

                For k = 0 To .ColumnCount - 1
                    .Cells(i, k).ResetBackColor()
                    .Cells(i, k).ResetForeColor()
                Next k

            Next
        End With
        Return True
    End Function


End Class
