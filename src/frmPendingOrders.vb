Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Order Book (Pending): the trader's pending limit orders (DL_PEND_ORD.dat) and stop-loss orders
''' (DL_PEND_SL_ORD.dat), as the download, the order windows and the order messages keep them.
''' Change opens frmOrderMod, whose Submit sends the modify through SubmitModiOrders; Remove and
''' Remove All cancel orders; Refresh downloads both books again.
''' </summary>
Public Class frmPendingOrders
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Bound to the grid as its DataSource; its columns are added in Load in cMainGrid order.
    ''' </summary>
    Dim tmpTable As New DataTable
    Dim LastCol As Integer
    Dim FormName_Report As String = "Pending Orders"
    Dim ExitFlag As Boolean
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    ''' <summary>
    ''' 1 while a change is open in frmOrderMod.
    ''' </summary>
    Dim ModiFlag As Integer = 0
    ''' <summary>
    ''' The order being changed, and its quantity when the change form opened: the modify request
    ''' sends the difference.
    ''' </summary>
    Dim CurrOrderId As String = ""
    Dim OrgQty As Integer
    ''' <summary>
    ''' The reply id the refresh waits for; the UMS 1605 naming it ends the wait.
    ''' </summary>
    Dim CurrReplyId As Integer
    Dim IdxSeriesArr As Integer

#Region " Enum "
    ''' <summary>
    ''' The modify request (2002 limit, 2031 stop-loss) from GetSendArr_New. The quantity is the
    ''' change from the original; ProtPrice, the trigger price, only in the stop-loss request.
    ''' </summary>
    Public Enum eOrderModReq
        ContractId = 70
        OrdQty = 74
        OrdPrice = 78
        OrdDays = 82
        OrderId = 84
        OrdRetention = 109
        ClientCd = 112
        ClientType = 137
        BSFlag = 138
        OrdType = 139
        ProtPrice = 140

        OrderId_Len = 25
        OrdRetention_Len = 3
        ClientCd_Len = 25
    End Enum
    ''' <summary>
    ''' The delete request (2003 limit, 2032 stop-loss).
    ''' </summary>
    Public Enum eOrderDelReq
        ContractId = 70
        OrderId = 74
        BSFlag = 99
        OrdType = 100

        OrderId_Len = 25
    End Enum
    Public Enum ePendOrdReq
        LastOrderSeqNo = 70
        LastOrderSeqNo_Len = 4
    End Enum
    ''' <summary>
    ''' One pending limit order of the 3501 reply: four 117-byte records a packet, from 232, after
    ''' the row count at 230.
    ''' </summary>
    Public Enum ePendOrdReplyDet
        ContractId = 232
        OrgOrdQty = 236
        PendOrdQty = 240
        OrdPrice = 244
        BSFlag = 256
        OrdType = 257
        OrderId = 258
        OrdRetention = 283
        OrdRetentionDays = 286
        ClientCd = 290
        ClientType = 315
        RRFlag = 316
        TimeStamp_Ent = 317
        TotalLen = 117
        PacketRepCount = 4
    End Enum
    ''' <summary>
    ''' One pending stop-loss order of the 3509 reply: three 121-byte records a packet, from 232.
    ''' </summary>
    Public Enum ePendSLOrdReplyDet
        ContractId = 232
        OrgOrdQty = 236
        PendOrdQty = 240
        OrdPrice = 244
        ProtPrice = 248
        BSFlag = 260
        OrdType = 261
        OrderId = 262
        OrdRetention = 287
        OrdRetentionDays = 290
        ClientCd = 294
        ClientType = 319
        TimeStamp_Ent = 321
        TotalLen = 121
        PacketRepCount = 3
    End Enum
    ''' <summary>
    ''' Grid columns, in the order Load adds them to tmpTable. frmOrderMod and frmOrderDC read the
    ''' active row by these numbers (0 side, 3 asset, 4 maturity, 7 quantity, 8 price, 10 retention,
    ''' 11 days, 14 client type, 15 client).
    ''' </summary>
    Public Enum cMainGrid
        BuySell = 0
        Symbol = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        Quantity = 7
        Price = 8
        Protection = 9
        Retention = 10
        RetentionDays = 11
        OrderId = 12
        OrderType = 13
        ClientType = 14
        Client = 15
        RRFlag = 16
        Time = 17
        SeriesId = 18
        OrderTypeInit = 19
        ReplyCode = 20
        TotCols = 21
    End Enum
#End Region

    Private Sub frmPendingOrders_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        If ModiFlag = 1 Then frmOrderMod.Close()
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so these shortcuts reach the form before the grid.
    ''' </summary>
    Private Sub frmPendingOrders_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf (e.KeyCode = Keys.Delete Or (e.Shift And e.KeyCode = Keys.F1)) And btnRemove.Enabled And btnRemove.Visible Then
            btnRemove_Click(btnRemove, New EventArgs)
        ElseIf e.Shift And e.KeyCode = Keys.F2 And btnChange.Enabled And btnChange.Visible Then
            btnChange_Click(btnChange, New EventArgs)
        ElseIf e.Shift And e.KeyCode = Keys.F3 And btnRemoveAll.Enabled And btnRemoveAll.Visible Then
            btnRemoveAll_Click(btnRemoveAll, New EventArgs)
        End If
    End Sub

    Private Sub frmPendingOrders_Load(sender As Object, e As EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()

        ' Type 1605 ends the refresh wait, so it is registered before any refresh.
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        AddColumn("BuySell", "System.String")
        AddColumn("Symbol", "System.String")
        AddColumn("ProductCode", "System.String")
        AddColumn("AssetCode", "System.String")
        AddColumn("Maturity", "System.String")
        AddColumn("CallPut", "System.String")
        AddColumn("StrikePrice", "System.String")
        AddColumn("Quantity", "System.Int32")
        AddColumn("Price", "System.Decimal")
        AddColumn("Protection", "System.Decimal")
        AddColumn("Retention", "System.String")
        AddColumn("RetentionDays", "System.Int32")
        AddColumn("OrderId", "System.String")
        AddColumn("OrderType", "System.String")
        AddColumn("ClientType", "System.String")
        AddColumn("Client", "System.String")
        AddColumn("RRFlag", "System.String")
        AddColumn("Time", "System.String")
        AddColumn("SeriesId", "System.Int32")
        AddColumn("OrderTypeInit", "System.String")
        AddColumn("ReplyCode", "System.Int32")

        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        LastCol = 0
    End Sub

    Private Sub AddColumn(ByVal ColName As String, ByVal TypeName As String)
        Dim tmpCol As New DataColumn
        tmpCol.ColumnName = ColName
        tmpCol.DataType = Type.GetType(TypeName)
        tmpTable.Columns.Add(tmpCol)
    End Sub

    ''' <summary>
    ''' Headers, widths and cell types by cMainGrid; SeriesId, OrderTypeInit and ReplyCode are
    ''' hidden. Run again after every refill and grouping change.
    ''' </summary>
    Function ConfMainGrid()
        Dim CellPrice As New NumberCellType
        Dim CellInteger As New NumberCellType
        Dim Headers() As String = {"Buy/Sell", "Symbol", "Product", "Asset Code", "Maturity", "Call/Put", "Strike Price", "Quantity", "Price", "Trigger Price", "Retention", "Days", "Order ID", "Order Type", "Client Type", "Client Code", "RR Flag", "Time", "", "", ""}
        Dim Widths() As Integer = {60, 150, 80, 80, 80, 60, 80, 70, 90, 90, 70, 50, 170, 80, 90, 110, 60, 70, 0, 0, 0}
        Dim i As Integer

        'Default : Remove Tab and Esc characterics In InputMap
        Dim im As InputMap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        im.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        im.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        CellPrice.DecimalPlaces = 2
        CellPrice.MaximumValue = 999999999999.99
        CellInteger.DecimalPlaces = 0
        CellInteger.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            For i = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).Text = Headers(i)
                .ColumnHeader.Cells(0, i).HorizontalAlignment = IIf(i >= cMainGrid.Quantity And i <= cMainGrid.Protection, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Width = Widths(i)
                .Columns(i).Visible = (Widths(i) > 0)
                .Columns(i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Locked = True
            Next
            .Columns(cMainGrid.Quantity).CellType = CellInteger
            .Columns(cMainGrid.Price).CellType = CellPrice
            .Columns(cMainGrid.Protection).CellType = CellPrice
        End With
        Call SetGridRow(MainGrid, 0)
    End Function

    Private Sub MainGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub

    Private Sub MainGrid_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol = e.NewColumn Then Exit Sub
        lblSearch.Text = ""
        LastCol = e.NewColumn
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text doubles as the filter state.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Call SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Call ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' The grid fills from the files when the form is shown, without a query.
    ''' </summary>
    Private Sub frmPendingOrders_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Public Sub RefreshPendingOrder()
        btnRefresh_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Downloads the pending limit (3001) and stop-loss (3009) orders again, rewrites both files
    ''' from the replies and reloads the grid from the files.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Dim RcvArr() As Byte
        btnRefresh.Enabled = False
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order Query Sent, Waiting for Reply !")
        RcvArr = QueryPending(3001, 3501)
        If RcvArr IsNot Nothing Then
            savePendOrd(RcvArr)
            RcvArr = QueryPending(3009, 3509)
        End If
        If RcvArr IsNot Nothing Then
            savePendSLOrd(RcvArr)
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Pending Order Query Processed!")
        Else
            ' Nothing is written on a send failure, so the grid shows the files as they were.
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        nFillGridData()
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends a pending-order query and gathers its packets in SocketRcvArr until the UMS 1605 that
    ''' names the reply id. Returns the packets (none when the reply failed or found nothing), or
    ''' Nothing when the query could not be sent.
    ''' </summary>
    Private Function QueryPending(ByVal RequestId As Integer, ByVal ReplyId As Integer) As Byte()
        Dim SendArr() As Byte = GetSendArr_New(RequestId)
        Array.Copy(GetInt2ByteArr(0), 0, SendArr, ePendOrdReq.LastOrderSeqNo, ePendOrdReq.LastOrderSeqNo_Len)
        Me.Tag = New System.Windows.Forms.Button
        ReDim SocketRcvArr(-1)
        CurrReplyId = ReplyId
        ExitFlag = False
        If MITAREN_MsgBridge.DispatchMsg(SendArr, RequestId, ReplyId, Me, False, True) <> SendArr.Length Then Return Nothing
        Do Until ExitFlag = True
            Application.DoEvents()
        Loop
        MITAREN_MsgBridge.RemoveMsgNode(ReplyId)
        If SocketRcvArr.Length = 0 Then Return SocketRcvArr
        If UpdateFBStatus(lblReplyImage, lblReplyText, SocketRcvArr) <> eFBStatus.eFBStatus_Success Then Return New Byte(-1) {}
        Return SocketRcvArr
    End Function

    Private Sub UMSRouteObj_UMSArrived(UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ArrivedArr() As Byte = UMSRouteObj.Fetch
        ' Bytes 24 to 27 of a 1605 name the reply whose packets are complete.
        If UMSType = 1605 And GetNumber(ArrivedArr, 24, 4) = CurrReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the 3501 reply to DL_PEND_ORD.dat in the 13 fields the download writes: contract,
    ''' original and pending quantity, price, days, side, order type, order id, retention, client
    ''' code, client type, RR flag, time.
    ''' </summary>
    Private Sub savePendOrd(ByRef ReplyArr() As Byte)
        Dim Str As String = ""
        Dim Pnt, PacketNo As Integer
        For i As Integer = 1 To GetDLRows_New(ReplyArr, 230)
            PacketNo = Int((i - 1) / ePendOrdReplyDet.PacketRepCount)
            Pnt = PacketNo * RepPacketSize_New + ((i - 1) - PacketNo * ePendOrdReplyDet.PacketRepCount) * ePendOrdReplyDet.TotalLen
            Str += GetNumber(ReplyArr, Pnt + ePendOrdReplyDet.ContractId, 4).ToString & "|"
            Str += GetNumber(ReplyArr, Pnt + ePendOrdReplyDet.OrgOrdQty, 4).ToString & "|"
            Str += GetNumber(ReplyArr, Pnt + ePendOrdReplyDet.PendOrdQty, 4).ToString & "|"
            Str += GetNumberBoth(ReplyArr, Pnt + ePendOrdReplyDet.OrdPrice, 4).ToString & "|"
            Str += GetNumber(ReplyArr, Pnt + ePendOrdReplyDet.OrdRetentionDays, 4).ToString & "|"
            Str += Chr(ReplyArr(Pnt + ePendOrdReplyDet.BSFlag)) & "|" & Chr(ReplyArr(Pnt + ePendOrdReplyDet.OrdType)) & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendOrdReplyDet.OrderId, 25).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendOrdReplyDet.OrdRetention, 3).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendOrdReplyDet.ClientCd, 25).Trim & "|"
            Str += Chr(ReplyArr(Pnt + ePendOrdReplyDet.ClientType)) & "|" & Chr(ReplyArr(Pnt + ePendOrdReplyDet.RRFlag)) & "|"
            Str += Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendOrdReplyDet.TimeStamp_Ent, 8), False), 12, 8) & vbCrLf
        Next
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendOrdFileName, Str, False)
    End Sub

    ''' <summary>
    ''' Writes the 3509 reply to DL_PEND_SL_ORD.dat in the 13 fields the download writes: contract,
    ''' original and pending quantity, price, trigger price, retention, days, order type, side,
    ''' client type, order id, client code, time.
    ''' </summary>
    Private Sub savePendSLOrd(ByRef ReplyArr() As Byte)
        Dim Str As String = ""
        Dim Pnt, PacketNo As Integer
        For i As Integer = 1 To GetDLRows_New(ReplyArr, 230)
            PacketNo = Int((i - 1) / ePendSLOrdReplyDet.PacketRepCount)
            Pnt = PacketNo * RepPacketSize_New + ((i - 1) - PacketNo * ePendSLOrdReplyDet.PacketRepCount) * ePendSLOrdReplyDet.TotalLen
            Str += GetNumber(ReplyArr, Pnt + ePendSLOrdReplyDet.ContractId, 4).ToString & "|"
            Str += GetNumber(ReplyArr, Pnt + ePendSLOrdReplyDet.OrgOrdQty, 4).ToString & "|"
            Str += GetNumber(ReplyArr, Pnt + ePendSLOrdReplyDet.PendOrdQty, 4).ToString & "|"
            Str += GetNumberBoth(ReplyArr, Pnt + ePendSLOrdReplyDet.OrdPrice, 4).ToString & "|"
            Str += GetNumberBoth(ReplyArr, Pnt + ePendSLOrdReplyDet.ProtPrice, 4).ToString & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendSLOrdReplyDet.OrdRetention, 3).Trim & "|"
            Str += GetNumber(ReplyArr, Pnt + ePendSLOrdReplyDet.OrdRetentionDays, 4).ToString & "|"
            Str += Chr(ReplyArr(Pnt + ePendSLOrdReplyDet.OrdType)) & "|" & Chr(ReplyArr(Pnt + ePendSLOrdReplyDet.BSFlag)) & "|" & Chr(ReplyArr(Pnt + ePendSLOrdReplyDet.ClientType)) & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendSLOrdReplyDet.OrderId, 25).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendSLOrdReplyDet.ClientCd, 25).Trim & "|"
            Str += Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + ePendSLOrdReplyDet.TimeStamp_Ent, 8), False), 12, 8) & vbCrLf
        Next
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendStockLSFileName, Str, False)
    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from DL_PEND_ORD.dat and DL_PEND_SL_ORD.dat. Prices in the files are the
    ''' integers sent, in units of the series' PriceDenom.
    ''' </summary>
    Public Function nFillGridData()
        Dim Fld() As String

        tmpTable.Rows.Clear()
        If File.Exists(PathStr & "\" & PendOrdFileName) Then
            For Each Line As String In File.ReadAllLines(PathStr & "\" & PendOrdFileName)
                Fld = Line.Split("|")
                ' A line with fewer fields than the 13 written is left out.
                If Fld.Length > 12 Then AddRow(Val(Fld(0)), Fld(5), Val(Fld(2)), Val(Fld(3)), 0, Fld(8), Val(Fld(4)), Fld(7), Fld(6), Fld(10), Fld(9), Fld(11), Fld(12))
            Next
        End If
        If File.Exists(PathStr & "\" & PendStockLSFileName) Then
            For Each Line As String In File.ReadAllLines(PathStr & "\" & PendStockLSFileName)
                Fld = Line.Split("|")
                If Fld.Length > 12 Then AddRow(Val(Fld(0)), Fld(8), Val(Fld(2)), Val(Fld(3)), Val(Fld(4)), Fld(5), Val(Fld(6)), Fld(10), Fld(7), Fld(9), Fld(11), " ", Fld(12))
            Next
        End If
        ConfMainGrid()
        For i As Integer = 0 To MainGrid.Sheets(0).RowCount - 1
            ' Sell rows are drawn red and buy rows blue.
            MainGrid.Sheets(0).Rows(i).ForeColor = IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySell).Text = "Sell", Color.Red, Color.Blue)
        Next
    End Function

    ''' <summary>
    ''' Adds one pending order to tmpTable; an order of a contract not in SeriesArr is left out.
    ''' </summary>
    Private Sub AddRow(ByVal SeriesId As Integer, ByVal BSFlag As String, ByVal Qty As Integer, ByVal Price As Integer, ByVal ProtPrice As Integer, ByVal Retention As String, ByVal Days As Integer, ByVal OrderId As String, ByVal OrdType As String, ByVal ClientType As String, ByVal Client As String, ByVal RRFlag As String, ByVal TimeStr As String)
        Dim tmpRow As DataRow
        IdxSeriesArr = FindSeriesArrIndex(SeriesId)
        If IdxSeriesArr < 0 Then Exit Sub
        tmpRow = tmpTable.NewRow()
        tmpRow("BuySell") = IIf(BSFlag = "B", "Buy", "Sell")
        tmpRow("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
        tmpRow("ProductCode") = GetProductName(SeriesArr(IdxSeriesArr).ProdId)
        tmpRow("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
        tmpRow("Maturity") = SeriesArr(IdxSeriesArr).ContractMonth
        If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
            tmpRow("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
            tmpRow("StrikePrice") = Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
        End If
        tmpRow("Quantity") = Qty
        tmpRow("Price") = Price / SeriesArr(IdxSeriesArr).PriceDenom
        tmpRow("Protection") = ProtPrice / SeriesArr(IdxSeriesArr).PriceDenom
        tmpRow("Retention") = Retention.Trim
        tmpRow("RetentionDays") = Days
        tmpRow("OrderId") = OrderId.Trim
        tmpRow("OrderType") = GetOrderTypeName(OrdType, False)
        tmpRow("ClientType") = IIf(ClientType = "O", "OWN", IIf(ClientType = "I", "Institutional", "Normal"))
        tmpRow("Client") = Client.Trim
        tmpRow("RRFlag") = RRFlag
        tmpRow("Time") = TimeStr
        tmpRow("SeriesId") = SeriesId
        tmpRow("OrderTypeInit") = OrdType
        ' -1 means no modify reply has been recorded for this row.
        tmpRow("ReplyCode") = -1
        tmpTable.Rows.Add(tmpRow)
    End Sub

    ''' <summary>
    ''' The tmpTable row of an order, found by its id because the grid may be sorted or filtered.
    ''' </summary>
    Private Function FindOrderRow(ByVal OrderId As String) As DataRow
        For Each tmpRow As DataRow In tmpTable.Rows
            If tmpRow("OrderId").ToString = OrderId Then Return tmpRow
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rewrites both files from tmpTable, in the layouts nFillGridData reads: stop-loss orders
    ''' (order type N) to DL_PEND_SL_ORD.dat, all others to DL_PEND_ORD.dat.
    ''' </summary>
    Function SaveToFile()
        Dim OrdBuff As New System.Text.StringBuilder
        Dim SLBuff As New System.Text.StringBuilder
        Dim Denom As Integer
        Dim QtyStr, PriceStr, OrdType, ClientType As String
        For Each tmpRow As DataRow In tmpTable.Rows
            Denom = SeriesArr(FindSeriesArrIndex(tmpRow("SeriesId"))).PriceDenom
            QtyStr = tmpRow("Quantity").ToString
            PriceStr = CInt(tmpRow("Price") * Denom).ToString
            OrdType = tmpRow("OrderTypeInit").ToString
            ClientType = Mid(tmpRow("ClientType").ToString, 1, 1)
            If OrdType = "N" Then
                SLBuff.Append(tmpRow("SeriesId") & "|" & QtyStr & "|" & QtyStr & "|" & PriceStr & "|" & CInt(tmpRow("Protection") * Denom) & "|" & tmpRow("Retention") & "|" & tmpRow("RetentionDays") & "|" & OrdType & "|" & Mid(tmpRow("BuySell"), 1, 1) & "|" & ClientType & "|" & tmpRow("OrderId") & "|" & tmpRow("Client") & "|" & tmpRow("Time") & vbCrLf)
            Else
                OrdBuff.Append(tmpRow("SeriesId") & "|" & QtyStr & "|" & QtyStr & "|" & PriceStr & "|" & tmpRow("RetentionDays") & "|" & Mid(tmpRow("BuySell"), 1, 1) & "|" & OrdType & "|" & tmpRow("OrderId") & "|" & tmpRow("Retention") & "|" & tmpRow("Client") & "|" & ClientType & "|" & tmpRow("RRFlag") & "|" & tmpRow("Time") & vbCrLf)
            End If
        Next
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendOrdFileName, OrdBuff.ToString, False)
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendStockLSFileName, SLBuff.ToString, False)
    End Function

    ''' <summary>
    ''' Opens frmOrderMod filled from the active row; its Submit calls SubmitModiOrders.
    ''' </summary>
    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        Dim CurrRow As Integer = MainGrid.Sheets(0).ActiveRowIndex
        If MainGrid.Sheets(0).RowCount = 0 Or CurrRow < 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select an order to change.")
            Exit Sub
        End If

        btnChange.Enabled = False
        btnRemove.Enabled = False
        btnRemoveAll.Enabled = False
        btnRefresh.Enabled = False
        ModiFlag = 1

        With MainGrid.Sheets(0)
            CurrOrderId = .Cells(CurrRow, cMainGrid.OrderId).Text
            OrgQty = Val(.Cells(CurrRow, cMainGrid.Quantity).Value)
            frmOrderMod.FormType = .Cells(CurrRow, cMainGrid.BuySell).Text.Substring(0, 1)
            frmOrderMod.FillSeriesId = Val(.Cells(CurrRow, cMainGrid.SeriesId).Value)
            frmOrderMod.MdiParent = Start
            frmOrderMod.ModiFormRef = Me
            frmOrderMod.ParentForm = 1
            frmOrderMod.lblProdType.Text = .Cells(CurrRow, cMainGrid.ProductCode).Text
            frmOrderMod.lblAssetCode.Text = .Cells(CurrRow, cMainGrid.AssetCode).Text
            frmOrderMod.lblMaturity.Text = .Cells(CurrRow, cMainGrid.Maturity).Text
            frmOrderMod.lblTranType.Text = .Cells(CurrRow, cMainGrid.OrderType).Text
            frmOrderMod.lblClientType.Text = .Cells(CurrRow, cMainGrid.ClientType).Text.Substring(0, 1)
            frmOrderMod.lblClientCode.Text = .Cells(CurrRow, cMainGrid.Client).Text
            frmOrderMod.ipOrdQty.Value = OrgQty
            frmOrderMod.ipOrdPrice.Value = .Cells(CurrRow, cMainGrid.Price).Value
            frmOrderMod.ipProtPrice.Value = .Cells(CurrRow, cMainGrid.Protection).Value
            ' The trigger price is changed only on a stop-loss order.
            frmOrderMod.ipProtPrice.Enabled = (.Cells(CurrRow, cMainGrid.OrderTypeInit).Text = "N")
            frmOrderMod.cmbRetention.SelectedItem = .Cells(CurrRow, cMainGrid.Retention).Text
            frmOrderMod.ipNoDays.Value = .Cells(CurrRow, cMainGrid.RetentionDays).Value
            frmOrderMod.TickSize = FindTickSize(frmOrderMod.FillSeriesId)
        End With
        frmOrderMod.BringToFront()
        frmOrderMod.Dock = DockStyle.None
        frmOrderMod.StartPosition = FormStartPosition.CenterScreen
        frmOrderMod.Show()
        frmOrderMod.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Enables again the buttons that Change disabled; frmOrderMod calls it when it closes.
    ''' </summary>
    Function OrderFormClosing() As Boolean
        ModiFlag = 0
        btnChange.Enabled = True
        btnRemove.Enabled = True
        btnRemoveAll.Enabled = True
        btnRefresh.Enabled = True
        Return True
    End Function

    ''' <summary>
    ''' Sends the change entered in frmOrderMod for the order Change opened (2002, or 2031 for a
    ''' stop-loss order). On acceptance the row and the files take the new values and frmOrderMod
    ''' closes; otherwise the book stays as it was and the reply shows in both windows.
    ''' </summary>
    Function SubmitModiOrders()
        Dim tmpRow As DataRow = FindOrderRow(CurrOrderId)
        Dim tmpSendArr(), tmpArr(), ReplyArr() As Byte
        Dim RequestId, Denom As Integer
        Dim OrdType As String

        If tmpRow Is Nothing Then
            UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, eFBStatus.eFBStatus_Error, "Order not in the pending book.")
            Exit Function
        End If
        If Val(frmOrderMod.ipOrdQty.Value) <= 0 Then
            UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, eFBStatus.eFBStatus_Error, "Quantity must be more than zero")
            Exit Function
        End If
        OrdType = tmpRow("OrderTypeInit").ToString
        RequestId = IIf(OrdType = "N", 2031, 2002)
        Denom = SeriesArr(FindSeriesArrIndex(tmpRow("SeriesId"))).PriceDenom

        tmpSendArr = GetSendArr_New(RequestId)
        Array.Copy(GetInt2ByteArr(tmpRow("SeriesId")), 0, tmpSendArr, eOrderModReq.ContractId, 4)
        ' The change from the original quantity, big-endian two's complement: 100 to 60 sends -40.
        tmpArr = BitConverter.GetBytes(CInt(frmOrderMod.ipOrdQty.Value) - OrgQty)
        swapl(tmpArr)
        Array.Copy(tmpArr, 0, tmpSendArr, eOrderModReq.OrdQty, 4)
        Array.Copy(GetInt2ByteArr(CInt(frmOrderMod.ipOrdPrice.Value * Denom)), 0, tmpSendArr, eOrderModReq.OrdPrice, 4)
        Array.Copy(GetShort2ByteArrBE(Val(frmOrderMod.ipNoDays.Value)), 0, tmpSendArr, eOrderModReq.OrdDays, 2)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(PadR(CurrOrderId, eOrderModReq.OrderId_Len)), 0, tmpSendArr, eOrderModReq.OrderId, eOrderModReq.OrderId_Len)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(PadR(frmOrderMod.cmbRetention.Text.Trim, eOrderModReq.OrdRetention_Len)), 0, tmpSendArr, eOrderModReq.OrdRetention, eOrderModReq.OrdRetention_Len)
        ' Own-account orders send the client code "own".
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(PadR(IIf(Mid(tmpRow("ClientType"), 1, 1) = "O", "own", tmpRow("Client").ToString), eOrderModReq.ClientCd_Len)), 0, tmpSendArr, eOrderModReq.ClientCd, eOrderModReq.ClientCd_Len)
        tmpSendArr(eOrderModReq.ClientType) = Asc(Mid(tmpRow("ClientType"), 1, 1))
        tmpSendArr(eOrderModReq.BSFlag) = Asc(Mid(tmpRow("BuySell"), 1, 1))
        tmpSendArr(eOrderModReq.OrdType) = Asc(OrdType)
        If OrdType = "N" Then Array.Copy(GetInt2ByteArr(CInt(frmOrderMod.ipProtPrice.Value * Denom)), 0, tmpSendArr, eOrderModReq.ProtPrice, 4)

        Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))
        Me.Tag = New System.Windows.Forms.Button
        If MITAREN_MsgBridge.DispatchMsg(tmpSendArr, RequestId, RequestId + 500, Me, True, True) <> tmpSendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            Exit Function
        End If
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order modify Query Sent, Waiting for Reply !")
        UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order modify Query Sent, Waiting for Reply !")
        ' Waits until the reply array replaces the Tag placeholder.
        Do Until Me.Tag.GetType.IsArray = True
            Application.DoEvents()
        Loop
        ReplyArr = Me.Tag
        Me.Tag = Nothing
        Start.PostUMSFetchArr.CQ_Append(ReplyArr, ReplyArr.GetLength(0))
        UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, ReplyArr)
        ' The row is looked up again, as the book may have been reloaded while waiting.
        tmpRow = FindOrderRow(CurrOrderId)
        If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success And tmpRow IsNot Nothing Then
            tmpRow("ReplyCode") = 0
            tmpRow("Quantity") = CInt(frmOrderMod.ipOrdQty.Value) - SMTPRetQty
            tmpRow("Price") = frmOrderMod.ipOrdPrice.Value
            tmpRow("Protection") = frmOrderMod.ipProtPrice.Value
            tmpRow("Retention") = frmOrderMod.cmbRetention.Text.Trim
            tmpRow("RetentionDays") = Val(frmOrderMod.ipNoDays.Value)
            SMTPRetQty = 0
            SaveToFile()
            frmOrderMod.Close()
        End If
    End Function

    ''' <summary>
    ''' Sends the delete of the active row's order (2003, or 2032 for a stop-loss order) and, on
    ''' success, drops it from tmpTable.
    ''' </summary>
    Function RemoveData()
        Dim OrderId As String = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderId).Text
        Dim tmpRow As DataRow = FindOrderRow(OrderId)
        Dim tmpSendArr(), RcvArr() As Byte
        Dim RequestId As Integer

        If tmpRow Is Nothing Then Exit Function
        RequestId = IIf(tmpRow("OrderTypeInit").ToString = "N", 2032, 2003)
        tmpSendArr = GetSendArr_New(RequestId)
        Array.Copy(GetInt2ByteArr(tmpRow("SeriesId")), 0, tmpSendArr, eOrderDelReq.ContractId, 4)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(PadR(tmpRow("OrderId").ToString, eOrderDelReq.OrderId_Len)), 0, tmpSendArr, eOrderDelReq.OrderId, eOrderDelReq.OrderId_Len)
        tmpSendArr(eOrderDelReq.BSFlag) = Asc(Mid(tmpRow("BuySell"), 1, 1))
        tmpSendArr(eOrderDelReq.OrdType) = Asc(tmpRow("OrderTypeInit").ToString)

        Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))
        Me.Tag = New System.Windows.Forms.Button
        If MITAREN_MsgBridge.DispatchMsg(tmpSendArr, RequestId, RequestId + 500, Me, True, True) = tmpSendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order Delete Query Sent, Waiting for Reply !")
            Do Until Me.Tag.GetType.IsArray = True
                Application.DoEvents()
            Loop
            RcvArr = Me.Tag
            Me.Tag = Nothing
            Start.PostUMSFetchArr.CQ_Append(RcvArr, RcvArr.GetLength(0))
            ' Only a deleted order leaves the book, so a failed one stays listed for a retry. The
            ' row is looked up again, as the book may have been reloaded while waiting.
            If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then
                tmpRow = FindOrderRow(OrderId)
                If tmpRow IsNot Nothing Then tmpTable.Rows.Remove(tmpRow)
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Function

    ''' <summary>
    ''' Asks for confirmation when the first field of the first alert setting's Confirmation is "Y".
    ''' </summary>
    Private Function ConfirmRemove() As Boolean
        Dim AlertSettings As New AlertMainSettingsClass
        AlertSettings.ReadSettings()
        If AlertSettings.AltDet.Count > 0 Then
            If CType(AlertSettings.AltDet(0), AlertMainClass).Confirmation.Split(",")(0) = "Y" Then
                Return MsgBox("This Entry will be removed." & vbNewLine & "Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes
            End If
        End If
        Return True
    End Function

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If MainGrid.Sheets(0).RowCount = 0 Or MainGrid.Sheets(0).ActiveRowIndex < 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select an order to remove.")
        ElseIf ConfirmRemove() Then
            SetButtons(False)
            RemoveData()
            SaveToFile()
            SetButtons(True)
        End If
    End Sub

    ''' <summary>
    ''' Removes every order, from the last row up, as each removal shifts the rows after it.
    ''' </summary>
    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        If MainGrid.Sheets(0).RowCount = 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No. Order(s) to be removed.")
        ElseIf ConfirmRemove() Then
            SetButtons(False)
            For i As Integer = MainGrid.ActiveSheet.RowCount - 1 To 0 Step -1
                MainGrid.ActiveSheet.ActiveRowIndex = i
                RemoveData()
            Next
            SaveToFile()
            SetButtons(True)
        End If
    End Sub

    ''' <summary>
    ''' The action buttons are disabled while a removal pumps messages for its reply.
    ''' </summary>
    Private Sub SetButtons(ByVal EnableFlag As Boolean)
        btnRemove.Enabled = EnableFlag
        btnRemoveAll.Enabled = EnableFlag
        btnChange.Enabled = EnableFlag
        btnRefresh.Enabled = EnableFlag
    End Sub

    ''' <summary>
    ''' One handler serves all six export items; the exported columns are the visible ones.
    ''' </summary>
    Private Sub MnuMark_Click(sender As Object, e As EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim ColTable As New DataTable
        Dim tmpRow As DataRow
        ColTable.Columns.Add(" ")
        ColTable.Columns.Add("ColName", Type.GetType("System.String"))
        For i As Integer = 0 To cMainGrid.TotCols - 1
            If MainGrid.Sheets(0).Columns(i).Visible Then
                tmpRow = ColTable.NewRow()
                tmpRow("ColName") = MainGrid.Sheets(0).ColumnHeader.Cells(0, i).Text
                ColTable.Rows.Add(tmpRow)
            End If
        Next
        Call SetExportFlagTrue(sender, FormName_Report, ColTable, Me.tmpTable)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Prints the selected cells under a Serieswise or Clientwise report header.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Report(" & IIf(Serieswise, "Serieswise", "Clientwise") & ") For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & CStr(TimeOfDay) & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = RepHeaderStr
        End With
        If printopts.IsDisposed = True Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Replaces the designer colours with the shared colour settings.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        For Each Lnk As LinkLabel In New LinkLabel() {LinkLabel1, llGrouping}
            Lnk.ForeColor = clsCustColor.Link_ForeColor
            Lnk.BackColor = clsCustColor.Link_BackColor
            Lnk.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
            Lnk.ActiveLinkColor = clsCustColor.Link_ActiveColor
            Lnk.LinkColor = clsCustColor.Link_LinkColor
            Lnk.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor
        Next
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        For Each Btn As Button In New Button() {btnRemove, btnRemoveAll, btnChange, BtnPrint, btnRefresh, btnCancel}
            Btn.ForeColor = clsCustColor.ActionButton_ForeColor
            Btn.BackColor = clsCustColor.ActionButton_BackColor
        Next
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
