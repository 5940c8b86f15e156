Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Market Watch Query (Market View menu): asks the trading server for the touchline of one futures
''' contract (1453, reply 1553, as frmDownload.MWQuery sends it) and shows what the server holds,
''' whatever the broadcast has delivered. Opened over a market watch window, it starts on the
''' contract of that window's active row.
''' </summary>
Public Class frmMarketWatchQuery

    ''' <summary>
    ''' Load compares this with the caption of each MDI child window. It must be set before the form
    ''' loads for the contract of that window's active row to be chosen.
    ''' </summary>
    Public ActiveWinName As String = ""                     'Caption of the window active when the query was opened

    ''' <summary>
    ''' The request goes out under PacketRequestId, and DispatchMsg is told to expect PacketReplyId.
    ''' btnQuery_Click then waits until Me.Tag holds the reply array.
    ''' </summary>
    Private PacketRequestId As Integer = 1453
    Private PacketReplyId As Integer = 1553

    ''' <summary>
    ''' Old reply header (see MsgBridge.vb); the records start at TotSize.
    ''' </summary>
    Public Enum FldReply As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        ''' <summary>
        ''' FillMainGrid reads this as a two-byte record count; a count of zero leaves the grid
        ''' empty.
        ''' </summary>
        NoofRec = 68
        ''' <summary>
        ''' Record i starts at 72 + i * 80, so the second record (i = 1) starts at 152.
        ''' </summary>
        TotSize = 72
    End Enum
    ''' <summary>
    ''' One record per contract, 4-byte big-endian fields; prices and the price band (a percentage)
    ''' in hundredths. Each field after SeriesId lies at 4 times its cMainGrid column.
    ''' </summary>
    Public Enum FldReplyDet As Integer
        ''' <summary>
        ''' FillMainGrid turns SeriesId into the contract code and reads every later field at Offset
        ''' + column * 4. For example, LastTrdPrice is column 5, so it sits at offset 20, which in
        ''' the second record is 152 + 20 = 172.
        ''' </summary>
        SeriesId = 0
        BuyQty = 4
        BuyPrice = 8
        SellPrice = 12
        SellQty = 16
        LastTrdPrice = 20
        LastTrdQty = 24
        OpenPrice = 28
        HighPrice = 32
        LowPrice = 36
        ClosePrice = 40
        NoOfTrades = 44
        VolTraded = 48
        TotBuyQty = 52
        TotSellQty = 56
        PrevOpenInt = 60
        OpenInt = 64
        AvgTrdPrice = 68
        UnderlyingValue = 72
        PriceBand = 76
        ''' <summary>
        ''' Twenty fields of four bytes each; this is the step between records, not a field.
        ''' </summary>
        TotSize = 80
    End Enum
    ''' <summary>
    ''' The order here must match FldReplyDet and ColHeads. A column moved or added without them
    ''' would show the wrong field under the wrong heading.
    ''' </summary>
    Public Enum cMainGrid
        ContractCode
        BuyQty
        BuyPrice
        SellPrice
        SellQty
        LastTrdPrice
        LastTrdQty
        OpenPrice
        HighPrice
        LowPrice
        ClosePrice
        NoOfTrades
        VolTraded
        TotBuyQty
        TotSellQty
        PrevOpenInt
        OpenInt
        AvgTrdPrice
        UnderlyingValue
        PriceBand
        TotCols
    End Enum

    ''' <summary>
    ''' There is one heading per cMainGrid column, twenty in all. ConfMainGrid indexes this array up
    ''' to TotCols - 1, so a new column needs a heading here or the loop runs past the end of the
    ''' array.
    ''' </summary>
    Private ColHeads() As String = {"Contract Code", "Buy Qty", "Buy Price", "Sell Price", "Sell Qty", "Last Trd Price", "Last Trd Qty", _
                                    "Open Price", "High Price", "Low Price", "Close Price", "No. of Trades", "Vol. Traded", "Tot. Buy Qty", _
                                    "Tot. Sell Qty", "Prev. Open Int.", "Open Int.", "Avg. Trd Price", "Underlying Value", "Price Band (%)"}
    ''' <summary>
    ''' Columns listed here are divided by 100 and shown with two decimals, so a raw 12345 shows as
    ''' 123.45; all other columns show the raw integer.
    ''' </summary>
    Private PriceCols() As Integer = {cMainGrid.BuyPrice, cMainGrid.SellPrice, cMainGrid.LastTrdPrice, cMainGrid.OpenPrice, cMainGrid.HighPrice, _
                                      cMainGrid.LowPrice, cMainGrid.ClosePrice, cMainGrid.AvgTrdPrice, cMainGrid.UnderlyingValue, cMainGrid.PriceBand}

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmMarketWatchQuery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Integer

        setFormPosition(Me)
        Call SetColor()
        Call ConfMainGrid()
        ' Index 0 of SeriesArr is never a contract.
        For i = 1 To SeriesArr.GetLength(0) - 1
            cmbContract.Items.Add(SeriesArr(i).SeriesCode)
        Next
        ' Over a market watch, the contract of its active row is chosen.
        For Each frm As Form In Start.MdiChildren
            ' A window is used only when its caption equals ActiveWinName and it is a
            ' frmMarketwatch; a later match overrides an earlier one.
            If frm.Text = ActiveWinName And TypeOf frm Is frmMarketwatch Then
                With CType(frm, frmMarketwatch).MainGrid.ActiveSheet
                    ' The combo takes the row's text only when it equals an item in its list;
                    ' otherwise it keeps its current selection.
                    If .ActiveRowIndex >= 0 Then cmbContract.SelectedItem = .Cells(.ActiveRowIndex, MWColArr(1).ColCurrIdx).Text
                End With
            End If
        Next
        ' With no match, or no market watch open, the first contract is selected so Query can be
        ' pressed at once.
        If cmbContract.SelectedIndex = -1 And cmbContract.Items.Count > 0 Then cmbContract.SelectedIndex = 0
    End Sub

    Private Sub frmMarketWatchQuery_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        getFormPosition(Me)
    End Sub

    Private Sub frmMarketWatchQuery_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Public Function ConfMainGrid() As Boolean
        Dim i As Integer

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnCount = cMainGrid.TotCols
            .RowCount = 0
            For i = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).Text = ColHeads(i)
                ' Only the contract code is left-aligned, and each column then takes its header's
                ' alignment, so all the numbers are right-aligned.
                .ColumnHeader.Cells(0, i).HorizontalAlignment = IIf(i = cMainGrid.ContractCode, CellHorizontalAlignment.Left, CellHorizontalAlignment.Right)
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Width = IIf(i = cMainGrid.ContractCode, 150, 80)
                .Columns(i).HorizontalAlignment = .ColumnHeader.Cells(0, i).HorizontalAlignment
                .Columns(i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Locked = True
            Next
        End With
        Utility.SetGridRow(MainGrid, 0)
        Return True
    End Function

    ''' <summary>
    ''' Sends the query for the chosen contract and shows its reply.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Dim SendArr() As Byte
        Dim ReplyArr() As Byte
        ' The lookup uses the combo's text; a result of -1 ends the click before any request is
        ' built.
        Dim tmpSeriesId As Integer = GetSeriesIdFromSeriesCode(cmbContract.Text)

        If tmpSeriesId = -1 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select a Contract !")
            Exit Sub
        End If

        ' One record: the count and serial number take two bytes each, then the series id.
        SendArr = GetSendArr(PacketRequestId)
        ' Copying from index 2 keeps only the last two of the four bytes, so the count of 1 and
        ' the serial number each fill a two-byte field. The series id that follows takes all four
        ' bytes.
        System.Array.Copy(GetInt2ByteArr(1), 2, SendArr, cSendArrOffset + 0, 2)
        System.Array.Copy(GetInt2ByteArr(cSrNo), 2, SendArr, cSendArrOffset + 2, 2)
        System.Array.Copy(GetInt2ByteArr(tmpSeriesId), 0, SendArr, cSendArrOffset + 4, 4)

        ' Any non-array object will do here; the loop below keeps pumping window messages until
        ' the reply array is put into Tag.
        Me.Tag = New Button
        If MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, True, True) = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Market Watch Query Sent, Waiting for Reply !")
            Do Until Me.Tag.GetType.IsArray
                Application.DoEvents()
            Loop
            ReplyArr = Me.Tag
            Me.Tag = Nothing
            ' A reply code of zero means success; any other code is shown from the reply itself
            ' through UpdateFBStatus.
            If GetNumber(ReplyArr, FldReply.RepCode, 4) = 0 Then
                FillMainGrid(ReplyArr)
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Market Watch Query Successful !")
            Else
                ' Rows left from an earlier successful query are removed so they are not taken as
                ' this contract's figures.
                MainGrid.Sheets(0).RowCount = 0
                UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr)
            End If
        Else
            ' If DispatchMsg returns anything other than the full request length, the send counts
            ' as failed and no wait is started.
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

    ''' <summary>
    ''' One grid row per reply record.
    ''' </summary>
    Public Function FillMainGrid(ByVal ReplyArr() As Byte) As Boolean
        Dim i, c, Offset As Integer
        Dim tmpVal As Integer

        With MainGrid.Sheets(0)
            ' Setting RowCount first both sizes the grid and bounds the loop, so a count of zero
            ' simply clears the grid.
            .RowCount = GetNumber(ReplyArr, FldReply.NoofRec, 2)
            For i = 0 To .RowCount - 1
                Offset = FldReply.TotSize + i * FldReplyDet.TotSize
                .Cells(i, cMainGrid.ContractCode).Text = GetSeriesCode(GetNumber(ReplyArr, Offset + FldReplyDet.SeriesId, 4))
                For c = 1 To cMainGrid.TotCols - 1
                    ' Every field, price or not, is read through GetNumberBoth at c * 4 from the
                    ' record start; for PriceBand, column 19, that is offset 76.
                    tmpVal = GetNumberBoth(ReplyArr, Offset + c * 4, 4)
                    If Array.IndexOf(PriceCols, c) >= 0 Then
                        .Cells(i, c).Text = Format(tmpVal / 100, "##,##,##0.00")
                    Else
                        .Cells(i, c).Text = tmpVal
                    End If
                Next
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        Label5.ForeColor = clsCustColor.Label_Heading_ForeColor
        cmbContract.ForeColor = clsCustColor.cmbBox_foreColor
        cmbContract.BackColor = clsCustColor.cmbBox_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnQuery.ForeColor = clsCustColor.ActionButton_ForeColor
        btnQuery.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
