Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Trade Book: the trader's trades of the day (DL_TRADES.dat), as the download and the trade
''' messages (1604) write them. Refresh downloads them again (3006).
''' </summary>
Public Class frmTradeBook

    ''' <summary>
    ''' Grid columns, in the order Load adds them to tmpTable.
    ''' </summary>
    Enum cMainGrid
        ''' <summary>
        ''' Each value is a column position in both tmpTable and the grid. The values must match the
        ''' name list in Load and the Headers and Widths arrays in ConfMainGrid.
        ''' </summary>
        BuySell = 0
        Symbol = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        Quantity = 7
        Price = 8
        ClientType = 9
        ClientCode = 10
        TradeId = 11
        TradeTime = 12
        OrderId = 13
        OrderType = 14
        OrderTime = 15
        OrderDate = 16
        Status = 17
        ''' <summary>
        ''' TotCols (18) bounds the column loops in ConfMainGrid and MnuMark_Click.
        ''' </summary>
        TotCols = 18
    End Enum

    ''' <summary>
    ''' One trade of the 3506 reply: four 115-byte records a packet, from 232, after the row count
    ''' at 230.
    ''' </summary>
    Enum eTradeReplyDet
        ''' <summary>
        ''' These are the field offsets of the first record in a packet; saveTrades adds each
        ''' record's start Pnt to them. As read, the fields are a 4-byte contract id, a 25-byte
        ''' trade id, a 4-byte quantity, a 4-byte price, a 25-byte order id, two 8-byte times, a
        ''' 25-byte client code and four single-byte flags.
        ''' </summary>
        ContractId = 232
        TradeId = 236
        TradeQty = 261
        TradePrice = 265
        OrderId = 273
        TradeTime = 298
        OrderTime = 306
        ClientCd = 314
        ClientType = 339
        BSFlag = 340
        OrdType = 341
        Status = 342
        ''' <summary>
        ''' These two members are not offsets: TotalLen is the record length and PacketRepCount is
        ''' the number of records per packet.
        ''' </summary>
        TotalLen = 115
        PacketRepCount = 4
    End Enum

    ''' <summary>
    ''' Registered for type 1605 and added to the route register in Load, then removed in
    ''' FormClosing.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    Private tmpTable As New DataTable
    ''' <summary>
    ''' The column the cursor was last in. MainGrid_LeaveCell uses it to clear lblSearch only when
    ''' the column changes.
    ''' </summary>
    Private LastCol As Integer
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    Dim FormName As String = "Trade Book"
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click. UMSArrived sets it when the completion message
    ''' arrives, and FormClosing sets it too, so a refresh that is still waiting stops if the window
    ''' closes.
    ''' </summary>
    Dim ExitFlag As Boolean
    Dim PacketRequestId As Integer = Init.USPCReq.REQ_TRADES_NEW
    ''' <summary>
    ''' UMSArrived compares this with the 4-byte number at offset 24 of a 1605 message.
    ''' </summary>
    Dim PacketReplyId As Integer = 3506
    Dim IdxSeriesArr As Integer

    Private Sub frmTradeBook_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    Private Sub frmTradeBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview is on, so Escape closes the form even when the grid has focus.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmTradeBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()

        ' The refresh wait ends only when UMSArrived sees type 1605.
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' The names must stay in cMainGrid order. Quantity is Int32 and Price is Decimal, so those
        ' two columns sort by number and not as text.
        For Each ColName As String In New String() {"BuySell", "Symbol", "ProductCode", "AssetCode", "Maturity", "CallPut", "StrikePrice", "Quantity", "Price", "ClientType", "ClientCode", "TradeId", "TradeTime", "OrderId", "OrderType", "OrderTime", "OrderDate", "Status"}
            tmpTable.Columns.Add(ColName, System.Type.GetType(IIf(ColName = "Quantity", "System.Int32", IIf(ColName = "Price", "System.Decimal", "System.String"))))
        Next

        ' The grid is bound once to tmpTable; nFillGridData refills the same table instead of
        ' rebinding.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' The initial sort is on column 0, Buy/Sell.
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        LastCol = 0
    End Sub

    ''' <summary>
    ''' Headers, widths and cell types; run again after each load and grouping change.
    ''' </summary>
    Function ConfMainGrid()
        Dim CellPrice As New NumberCellType
        Dim CellQty As New NumberCellType
        Dim Headers() As String = {"Buy/Sell", "Symbol", "Product", "Asset Code", "Maturity", "Call/Put", "Strike Price", "Quantity", "Price", "Client Type", "Client", "Trade ID", "Trade Time", "Order ID", "Order Type", "Order Time", "Order Date", "Status"}
        Dim Widths() As Integer = {60, 150, 80, 80, 80, 60, 80, 70, 90, 85, 110, 150, 80, 150, 80, 80, 80, 70}

        ' Pressing Tab inside the grid is mapped to no action.
        Dim im As InputMap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        im.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        CellPrice.DecimalPlaces = 2
        ' Price shows 2 decimals up to 999999999999.99; quantity shows whole numbers up to 999999.
        CellPrice.MaximumValue = 999999999999.99
        CellQty.DecimalPlaces = 0
        CellQty.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            For i As Integer = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).Text = Headers(i)
                ' Only the Quantity and Price headers are right-aligned, to sit over their
                ' numbers.
                .ColumnHeader.Cells(0, i).HorizontalAlignment = IIf(i = cMainGrid.Quantity Or i = cMainGrid.Price, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Width = Widths(i)
                .Columns(i).VerticalAlignment = CellVerticalAlignment.Center
                ' Locked columns make every cell read-only.
                .Columns(i).Locked = True
            Next
            .Columns(cMainGrid.Quantity).CellType = CellQty
            .Columns(cMainGrid.Price).CellType = CellPrice
        End With
        Utility.SetGridRow(MainGrid, 0)
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' Moving within the same column keeps the search label; entering another column clears it.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text is the toggle state.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            ' The range Columns(0, Count - 1) turns auto-filter on or off for every column at
            ' once.
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' The grid setup is reapplied after the grouping changes.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves all six export items; every column is exported.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        ' Builds a table with a blank first column plus ColName, holding each grid header in
        ' column order. It is passed with tmpTable to SetExportFlagTrue before frmExport is shown
        ' modally.
        Dim ColHdTable As New DataTable()
        Dim ColHdrow As DataRow
        ColHdTable.Columns.Add(" ")
        ColHdTable.Columns.Add("ColName", System.Type.GetType("System.String"))
        For i As Integer = 0 To cMainGrid.TotCols - 1
            ColHdrow = ColHdTable.NewRow
            ColHdrow("ColName") = MainGrid.Sheets(0).ColumnHeader.Cells(0, i).Text
            ColHdTable.Rows.Add(ColHdrow)
        Next
        SetExportFlagTrue(sender, FormName, ColHdTable, tmpTable)
        frmExport.ShowDialog()
    End Sub

    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        ' Fetch is called on every arrival. Only a 1605 message carrying reply id 3506 at offset
        ' 24 ends the wait; other messages are ignored.
        Dim ReplyArr() As Byte = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Downloads the trades again and reloads the grid from the file the reply is written to; a
    ''' send failure leaves the file as it was.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim SendArr() As Byte = GetSendArr_New(PacketRequestId)
        ' The button stays disabled during the wait so the DoEvents loop cannot start a second
        ' refresh.
        btnRefresh.Enabled = False
        ' Writes 0 as a 4-byte value at offset 70 of the request.
        Array.Copy(GetInt2ByteArr(0), 0, SendArr, 70, 4)
        Me.Tag = New Button
        ' Emptied before sending so that a reply left over from an earlier request cannot be saved
        ' again. A length of 0 after the wait is treated as having no trades.
        SocketRcvArr = New Byte() {}
        ExitFlag = False
        ' A send counts as successful only when DispatchMsg returns the full request length.
        If MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True) = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trades Query Sent, Waiting for Reply !")
            ' This busy wait has no timeout. It pumps window messages so that UMSArrived or
            ' FormClosing can run and set ExitFlag.
            Do Until ExitFlag = True
                Application.DoEvents()
            Loop
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            ' An empty reply is reported as success. Saving an empty array writes an empty file
            ' and zeroes all traded totals.
            If SocketRcvArr.Length = 0 Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Trade Book Download Query Completed !")
                saveTrades(New Byte() {})
            ElseIf UpdateFBStatus(lblReplyImage, lblReplyText, SocketRcvArr) = eFBStatus.eFBStatus_Success Then
                saveTrades(SocketRcvArr)
            Else
                saveTrades(New Byte() {})
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' The grid reloads from the file in every case; after a send failure it shows the file
        ' unchanged.
        nFillGridData()
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the file without sending a request.
    ''' </summary>
    Private Sub frmTradeBook_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        ' The text between the slash codes is the report title, labelled Serieswise when
        ' Serieswise is set and Clientwise otherwise, with the member, trader, date (dd-MM-yyyy)
        ' and time.
        RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(" + IIf(Serieswise, "Serieswise", "Clientwise") + ") For ( " + MemberCd + " - " + TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + CStr(TimeOfDay) + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        With pi
            ' The print range runs from the selection's anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = RepHeaderStr
        End With
        ' A new printopts is created if the previous one has been disposed.
        If printopts.IsDisposed Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Writes the 3506 reply to DL_TRADES.dat, one line a trade in the 14 fields nFillGridData reads,
    ''' and rebuilds the traded totals of MWArr from it.
    ''' </summary>
    Private Sub saveTrades(ByVal ReplyArr() As Byte)
        Dim Str As New StringBuilder
        Dim Pnt, PacketNo, MWIdx, Qty As Integer
        ' All totals are zeroed first, so they reflect only this reply rather than adding to
        ' earlier values.
        For i As Integer = 0 To MWArr.Length - 1
            MWArr(i).TotBuyQty = 0
            MWArr(i).TotBuyVal = 0
            MWArr(i).TotSellQty = 0
            MWArr(i).TotSellVal = 0
        Next
        For i As Integer = 1 To GetDLRows_New(ReplyArr, 230)
            ' For example, i = 6 gives PacketNo = Int(5 / 4) = 1 and Pnt = RepPacketSize_New + (5
            ' - 4) * 115; i = 1 gives Pnt = 0.
            PacketNo = Int((i - 1) / eTradeReplyDet.PacketRepCount)
            Pnt = PacketNo * RepPacketSize_New + ((i - 1) - PacketNo * eTradeReplyDet.PacketRepCount) * eTradeReplyDet.TotalLen
            Qty = GetNumber(ReplyArr, Pnt + eTradeReplyDet.TradeQty, 4)
            Str.Append(GetNumber(ReplyArr, Pnt + eTradeReplyDet.ContractId, 4).ToString & "|")
            Str.Append(Encoding.UTF8.GetString(ReplyArr, Pnt + eTradeReplyDet.TradeId, 25).Trim & "|")
            ' The price is written raw, followed by a literal 0 as field 4, which nFillGridData
            ' does not read.
            Str.Append(Qty.ToString & "|" & GetNumberBoth(ReplyArr, Pnt + eTradeReplyDet.TradePrice, 4).ToString & "|0|")
            Str.Append(Encoding.UTF8.GetString(ReplyArr, Pnt + eTradeReplyDet.OrderId, 25).Trim & "|")
            ' Characters 12 to 19 of GetTimeStr's result are kept as the time. Further down,
            ' characters 1 to 10 of the order time's result become field 13, the order date.
            Str.Append(Mid(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Pnt + eTradeReplyDet.TradeTime, 8), False), 12, 8) & "|")
            Str.Append(Mid(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Pnt + eTradeReplyDet.OrderTime, 8), False), 12, 8) & "|")
            Str.Append(Encoding.UTF8.GetString(ReplyArr, Pnt + eTradeReplyDet.ClientCd, 25).Trim & "|")
            ' The flag bytes are written as single characters with Chr.
            Str.Append(Chr(ReplyArr(Pnt + eTradeReplyDet.ClientType)) & "|" & Chr(ReplyArr(Pnt + eTradeReplyDet.BSFlag)) & "|")
            Str.Append(Chr(ReplyArr(Pnt + eTradeReplyDet.OrdType)) & "|" & Chr(ReplyArr(Pnt + eTradeReplyDet.Status)) & "|")
            Str.Append(Mid(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Pnt + eTradeReplyDet.OrderTime, 8), False), 1, 10) & vbCrLf)

            ' Value is quantity times the raw price times the multiplier, as the trade messages add it.
            MWIdx = FindSeriesId(GetNumber(ReplyArr, Pnt + eTradeReplyDet.ContractId, 4))
            If MWIdx >= 0 Then
                ' Any side flag other than "B" is counted as a sell.
                If Chr(ReplyArr(Pnt + eTradeReplyDet.BSFlag)) = "B" Then
                    MWArr(MWIdx).TotBuyQty += Qty
                    ' Converting with CLng before multiplying keeps the product in Long. For
                    ' example, quantity 10, raw price 12345 and multiplier 100 add 12,345,000 to
                    ' TotBuyVal.
                    MWArr(MWIdx).TotBuyVal += CLng(Qty) * CLng(GetNumberBoth(ReplyArr, Pnt + eTradeReplyDet.TradePrice, 4)) * CLng(MWArr(MWIdx).Multiplier)
                Else
                    MWArr(MWIdx).TotSellQty += Qty
                    MWArr(MWIdx).TotSellVal += CLng(Qty) * CLng(GetNumberBoth(ReplyArr, Pnt + eTradeReplyDet.TradePrice, 4)) * CLng(MWArr(MWIdx).Multiplier)
                End If
            End If
        Next
        ' The file is overwritten, not appended, so it holds only this reply.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & TradeFileName, Str.ToString, False)
    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from DL_TRADES.dat: 0 contract, 1 trade id, 2 quantity, 3 price (in units
    ''' of the series' PriceDenom), 5 order id, 6 trade time, 7 order time, 8 client code, 9 client
    ''' type, 10 side, 11 order type, 12 status, 13 order date.
    ''' </summary>
    Public Function nFillGridData()
        Dim dr As DataRow
        Dim fields() As String
        Dim path As String = PathStr & "\" & TradeFileName

        ' Rows are cleared first so that a reload replaces the grid contents instead of adding to
        ' them.
        tmpTable.Rows.Clear()
        If File.Exists(path) Then
            For Each line As String In File.ReadAllLines(path)
                fields = line.Split("|")
                ' A line with fewer than 14 fields cannot fill a row and is skipped.
                If fields.Length < 14 Then Continue For
                IdxSeriesArr = FindSeriesArrIndex(Val(fields(0)))
                ' Trades whose contract is not in SeriesArr are left out of the grid.
                If IdxSeriesArr < 0 Then Continue For
                dr = tmpTable.NewRow
                dr("BuySell") = IIf(fields(10) = "B", "Buy", "Sell")
                dr("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
                dr("ProductCode") = GetProductName(SeriesArr(IdxSeriesArr).ProdId)
                dr("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
                dr("Maturity") = SeriesArr(IdxSeriesArr).ContractMonth
                ' Only "CO" series fill CallPut and StrikePrice; other rows leave both empty. For
                ' example, a strike of 150000 shows as "1500.00".
                If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    dr("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    dr("StrikePrice") = Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
                End If
                dr("Quantity") = Val(fields(2))
                ' For example, a raw price of 12345 with a PriceDenom of 100 shows as 123.45.
                dr("Price") = Val(fields(3)) / SeriesArr(IdxSeriesArr).PriceDenom
                ' "O" maps to OWN and "I" to Institutional; any other value shows as Normal.
                dr("ClientType") = IIf(fields(9) = "O", "OWN", IIf(fields(9) = "I", "Institutional", "Normal"))
                dr("ClientCode") = fields(8).Trim
                dr("TradeId") = fields(1).Trim
                dr("TradeTime") = fields(6)
                dr("OrderId") = fields(5).Trim
                dr("OrderType") = GetOrderTypeName(fields(11), False)
                dr("OrderTime") = fields(7)
                dr("OrderDate") = Strings.Left(fields(13), 10)
                ' An institutional trade shows the state of its confirmation.
                dr("Status") = IIf(fields(9) = "I", GetStatus(fields(12), True), "")
                tmpTable.Rows.Add(dr)
            Next
        End If
        ConfMainGrid()
        ' Colours each grid row after reconfiguring: rows whose Buy/Sell cell reads "Sell" are
        ' red, all others blue.
        For i As Integer = 0 To MainGrid.Sheets(0).RowCount - 1
            MainGrid.Sheets(0).Rows(i).ForeColor = IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySell).Text = "Sell", Color.Red, Color.Blue)
        Next
    End Function

    ''' <summary>
    ''' Applies the clsCustColor theme to the header and action panels, the labels, both links and
    ''' the three action buttons, then the grid skin.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        For Each Lnk As LinkLabel In New LinkLabel() {LinkLabel1, llGrouping}
            Lnk.ForeColor = clsCustColor.Link_ForeColor
            Lnk.BackColor = clsCustColor.Link_BackColor
            Lnk.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
            Lnk.ActiveLinkColor = clsCustColor.Link_ActiveColor
            Lnk.LinkColor = clsCustColor.Link_LinkColor
            Lnk.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor
        Next
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        For Each Btn As Button In New Button() {btnRefresh, btnClose, BtnPrint}
            Btn.ForeColor = clsCustColor.ActionButton_ForeColor
            Btn.BackColor = clsCustColor.ActionButton_BackColor
        Next
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
