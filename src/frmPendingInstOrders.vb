Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Inst. Orders (Pending): the trader's pending orders for institutional clients
''' (DL_PEND_INST_ORD.dat). Change opens frmOrderMod, whose Submit sends the modify through
''' SubmitModiOrders; Remove cancels the checked orders; Refresh downloads the book again (1414).
''' </summary>
Public Class frmPendingInstOrders

#Region " private Enums / Constants"
    ''' <summary>
    ''' One order of the 1514 reply: six 68-byte records a 512-byte packet, after its 72-byte
    ''' header with the row count at 68.
    ''' </summary>
    Enum FldReplyDet
        ''' <summary>
        ''' Offsets inside one record, added to the record start that savePendInstOrd computes.
        ''' Numbers are 4 bytes except NoofDays, which is 2. The text fields take their widths from
        ''' savePendInstOrd: Duration 4, TransactionId 16, InstClientCode 12, TimeStamp 8.
        ''' </summary>
        SeriesId = 0
        Quantity = 4
        Price = 12
        Protection = 16
        NoofDays = 20
        Transtype = 22
        BuySellFlag = 23
        RRFlag = 25
        TransactionId = 26
        Duration = 42
        InstClientCode = 46
        TimeStamp = 58
        ''' <summary>
        ''' TotSize, HeaderSize and PacketRepCount are sizes and a count, not field offsets, even
        ''' though they share the enum with the offsets.
        ''' </summary>
        TotSize = 68
        HeaderSize = 72
        ''' <summary>
        ''' Six records of 68 bytes after the 72-byte header fill 72 + 6 * 68 = 480 bytes of each
        ''' packet.
        ''' </summary>
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' Grid columns, in the order Load adds them to tmpTable.
    ''' </summary>
    Enum cMainGrid
        ''' <summary>
        ''' Each value is the column index in both tmpTable and the sheet, since the table is the
        ''' sheet's DataSource. Load must add its columns in exactly this order, or Change, export
        ''' and row colouring read the wrong field.
        ''' </summary>
        SelFlag = 0
        BuySell = 1
        ProductCode = 2
        AssetCode = 3
        Maturity = 4
        CallPut = 5
        StrikePrice = 6
        Quantity = 7
        Price = 8
        Protection = 9
        Retention = 10
        Days = 11
        OrderId = 12
        OrderType = 13
        ClientType = 14
        ClientCode = 15
        Time = 16
        RRFlag = 17
        SeriesId = 18
        OrderTypeInit = 19
        OrderDate = 20
        ''' <summary>
        ''' TotCols is a count, not a column. Loops run 0 to TotCols - 1, and the Headers and Widths
        ''' arrays in ConfMainGrid hold exactly 21 entries.
        ''' </summary>
        TotCols = 21
    End Enum
#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Added to the bridge's register in Load and removed in FormClosing; its 1605 arrivals end the
    ''' refresh wait.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Rebuilt from the file by nFillGridData. Change and Remove edit its rows in place, and
    ''' SaveToFile then writes them back.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Column of the last cell entered; the search label is cleared only when this changes.
    ''' </summary>
    Private LastCol As Integer
    ''' <summary>
    ''' Passed to the export as the report name.
    ''' </summary>
    Private FormName As String = "Pending Institutional Orders"
    ''' <summary>
    ''' Serieswise chooses the print header's wording; when it is False the header reads Clientwise.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    ''' <summary>
    ''' Polled by the refresh wait loop. Both the 1605 handler and FormClosing set it, so closing
    ''' the window also ends a wait still in progress.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Request and reply ids of the download; a 1605 notice must name the reply id to end the wait.
    ''' </summary>
    Private PacketRequestId As Integer = 1414
    Private PacketReplyId As Integer = 1514
    ''' <summary>
    ''' The order being changed in frmOrderMod, and its quantity when the change form opened.
    ''' </summary>
    Private CurrOrderId As String = ""
    ''' <summary>
    ''' Kept so SubmitModiOrders can send the difference, e.g. opened at 100 and changed to 60 sends
    ''' -40.
    ''' </summary>
    Private OrgQty As Integer
    ''' <summary>
    ''' Scratch index into Init.SeriesArr, set for each line by nFillGridData; a negative value
    ''' means the contract is unknown.
    ''' </summary>
    Private IdxSeriesArr As Integer
#End Region

#Region "Windows Event Handlers"
    Private Sub frmPendingInstOrders_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Lets a refresh that is still pumping messages in btnRefresh_Click leave its loop when
        ' the window closes.
        ExitFlag = True
        ' Change is disabled while frmOrderMod is open from this window, so the modify form closes
        ' along with it.
        If BtnChange.Enabled = False Then frmOrderMod.Close()
        ' Once unregistered, the route object gets no further 1605 notices for the closed form.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        ' Pairs with setFormPosition in Load.
        Utility.getFormPosition(Me)
    End Sub

    Private Sub frmPendingInstOrders_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frmPendingInstOrders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Utility.setFormPosition(Me)
        SetColor()

        ' Only messages of type 1605 reach UMSRouteObj_UMSArrived through this route object.
        UMSRouteObj.RegisterUMSType(1605)
        ' Adds the route object to the shared register so the bridge can deliver 1605 messages
        ' here; FormClosing removes it.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Each entry is name:type. The type part is prefixed with "System." and resolved by
        ' Type.GetType, so only core types such as Boolean, String, Int32 and Decimal resolve. The
        ' entries must stay in cMainGrid order.
        For Each ColDef As String In New String() {"SelFlag:Boolean", "BuySell:String", "ProductCode:String", "AssetCode:String", "Maturity:String", "CallPut:String", "StrikePrice:String", "Quantity:Int32", "Price:Decimal", "Protection:Decimal", "Retention:String", "Days:Int32", "OrderId:String", "OrderType:String", "ClientType:String", "ClientCode:String", "Time:String", "RRFlag:String", "SeriesId:Int32", "OrderTypeInit:String", "OrderDate:String"}
            tmpTable.Columns.Add(ColDef.Split(":")(0), System.Type.GetType("System." & ColDef.Split(":")(1)))
        Next

        ' Binding makes the grid follow tmpTable, so DataRow edits from Select All, Change and
        ' Remove show without a refill.
        MainGrid.Sheets(0).DataSource = tmpTable
        ' Every column sorts when its header is clicked; the sheet starts sorted on column 0, the
        ' check box.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        ' Formatting comes after the DataSource is set, because the sheet's columns come from the
        ' bound table.
        ConfMainGrid()
        LastCol = 0
    End Sub

    Private Sub frmPendingInstOrders_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Fills from the file as it stands when the window appears; no download is sent until
        ' Refresh.
        nFillGridData()
    End Sub

    ''' <summary>
    ''' Rerun after each refill and grouping change. Headers, widths and cell types follow
    ''' cMainGrid, and a width of 0 hides RRFlag, SeriesId, OrderTypeInit and OrderDate.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim tmpPriceCell As New NumberCellType
        Dim tmpQtyCell As New NumberCellType
        Dim tmpCheckCell As New CheckBoxCellType
        Dim Headers() As String = {"", "Buy/Sell", "Product", "Asset Code", "Maturity", "Call/Put", "Strike Price", "Quantity", "Price", "Trigger Price", "Retention", "Days", "Order ID", "Order Type", "Client Type", "Client Code", "Time", "", "", "", ""}
        Dim Widths() As Integer = {25, 60, 80, 80, 80, 60, 80, 70, 90, 90, 70, 50, 150, 80, 90, 110, 70, 0, 0, 0, 0}
        Dim tmpInputMap As InputMap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        ' Tab is mapped to no action, so it does not move between grid cells.
        tmpInputMap.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)

        ' Price and trigger price show 2 decimals; quantity shows whole numbers up to 999999.
        tmpPriceCell.DecimalPlaces = 2
        tmpPriceCell.MaximumValue = 999999999999.99
        tmpQtyCell.DecimalPlaces = 0
        tmpQtyCell.MaximumValue = 999999

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            For i As Integer = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).Text = Headers(i)
                ' Column headers 7 to 9 (Quantity, Price, Trigger Price) are right-aligned, all
                ' others left-aligned.
                .ColumnHeader.Cells(0, i).HorizontalAlignment = IIf(i >= cMainGrid.Quantity And i <= cMainGrid.Protection, CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Width = Widths(i)
                .Columns(i).Visible = (Widths(i) > 0)
                .Columns(i).VerticalAlignment = CellVerticalAlignment.Center
            Next
            .Columns(cMainGrid.SelFlag).CellType = tmpCheckCell
            .Columns(cMainGrid.Quantity).CellType = tmpQtyCell
            .Columns(cMainGrid.Price).CellType = tmpPriceCell
            ' The price and trigger price columns share one cell type object.
            .Columns(cMainGrid.Protection).CellType = tmpPriceCell
        End With
        ' Only the check boxes stay editable after the shared row setup.
        Utility.SetGridRow(MainGrid, 0)
        For i As Integer = 1 To cMainGrid.TotCols - 1
            MainGrid.Sheets(0).Columns(i).Locked = True
        Next
        ' Column 0 is unlocked last so its check box can be toggled. That writes SelFlag into the
        ' bound row, which Remove selects on.
        MainGrid.Sheets(0).Columns(0).Locked = False
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control = True And e.KeyCode = Keys.F Then
            ' Ctrl+F opens the Spread search dialog on the active sheet.
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    Private Sub MainGrid_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
#End Region

#Region " Context Menu Events"
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text itself is the filter state.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            ' Columns(0, Count - 1) covers every column of the active sheet, so the filter is
            ' switched on or off for all of them at once.
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ' Run again after the grouping change so headers, widths, hidden columns and cell types
        ' are set once more.
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' The button text is the state, so the literal must match the designer text.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' True while the button still reads "Select Al&l", so one click checks every row and the
        ' next click unchecks them all. The ampersand only marks the access key.
        Dim SelFlag As Boolean = (btnSelectAll.Text = "Select Al&l")
        btnSelectAll.Text = IIf(SelFlag, "UnSelect", "Select Al&l")
        ' Every row of tmpTable is set, including any that the grid filter hides.
        For Each tmpRow As DataRow In tmpTable.Rows
            tmpRow("SelFlag") = SelFlag
        Next
    End Sub

    ''' <summary>
    ''' One handler serves all six export items; the exported columns are the visible ones after
    ''' the check boxes.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim ColTable As New DataTable
        Dim tmpRow As DataRow
        ColTable.Columns.Add(" ")
        ColTable.Columns.Add("ColName", System.Type.GetType("System.String"))
        ' Starts at 1 to leave out the check box column; hidden columns (width 0) are not offered
        ' for export.
        For i As Integer = 1 To cMainGrid.TotCols - 1
            If MainGrid.Sheets(0).Columns(i).Visible Then
                tmpRow = ColTable.NewRow()
                tmpRow("ColName") = MainGrid.Sheets(0).ColumnHeader.Cells(0, i).Text
                ColTable.Rows.Add(tmpRow)
            End If
        Next
        ' The sender is passed on so the shared export can tell which of the menu items was
        ' clicked.
        Utility.SetExportFlagTrue(sender, FormName, ColTable, tmpTable)
        frmExport.ShowDialog()
    End Sub
#End Region

#Region "Refresh, change and remove"
    ''' <summary>
    ''' Downloads the pending institutional orders (1414) and reloads the grid from the file the
    ''' reply is written to; a send failure leaves the file as it was.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim SendArr() As Byte = Utility.GetSendArr(PacketRequestId)
        ' Stays disabled so no second download starts while this one pumps messages.
        btnRefresh.Enabled = False
        ' Tag is reset to a non-array placeholder, the same one SendAndWait polls on.
        Me.Tag = New System.Windows.Forms.Button
        ' Emptied so that only this reply's packets gather in the buffer; if it is still empty
        ' after the notice, the reply carried no rows.
        Init.SocketRcvArr = New Byte() {}
        ' Cleared before the dispatch so that a 1605 arriving during the send is not overwritten
        ' afterwards.
        ExitFlag = False
        ' DispatchMsg returns the bytes sent; anything short of the full length counts as a
        ' transmission error.
        If Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True) = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Pending Institutional Order Query Sent, Waiting for Reply !")
            ' Ends with the UMS 1605 that names PacketReplyId.
            Do Until ExitFlag = True
                ' DoEvents keeps the UI and message routing running so the 1605 handler can set
                ' ExitFlag; closing the window sets it too.
                Application.DoEvents()
            Loop
            ' Drops the bridge's entry for the reply id once the wait is over.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            ' No packets is treated as success with an empty book, so an empty file is written.
            If Init.SocketRcvArr.Length = 0 Then
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Pending Institutional Order Query Processed!")
                savePendInstOrd(New Byte() {})
            ElseIf Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.SocketRcvArr) = Init.eFBStatus.eFBStatus_Success Then
                savePendInstOrd(Init.SocketRcvArr)
            Else
                savePendInstOrd(New Byte() {})
            End If
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Runs on every path so the grid always matches the file after a refresh attempt.
        nFillGridData()
        btnRefresh.Enabled = True
    End Sub

    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        ' The message is fetched before the check; a 1605 that names another reply id leaves
        ' ExitFlag unchanged.
        Dim ReplyArr() As Byte = UMSRouteObj.Fetch
        If UMSType = 1605 And Utility.GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the 1514 reply to DL_PEND_INST_ORD.dat in the 13 fields the other writers use:
    ''' contract, quantity, price, trigger price, retention, days, side, RR flag, order id, client
    ''' code, time, order type, date.
    ''' </summary>
    Private Sub savePendInstOrd(ByVal ReplyArr() As Byte)
        Dim Str As String = ""
        Dim OffSet, PacketNo As Integer
        Dim TimeStr As String
        ' One pass per row, using the row count that GetDLRows reads from offset 68 of the reply.
        For i As Integer = 1 To Utility.GetDLRows(ReplyArr, 68)
            ' Rows count from 1 and six records fit in a packet, so rows 1 to 6 are packet 0 and
            ' rows 7 to 12 are packet 1.
            PacketNo = Int((i - 1) / FldReplyDet.PacketRepCount)
            ' Example: row 8 gives PacketNo 1 and OffSet = RepPacketSize + 72 + (7 - 6) * 68 =
            ' RepPacketSize + 140, the second record of the second packet.
            OffSet = PacketNo * Init.RepPacketSize + FldReplyDet.HeaderSize + ((i - 1) - PacketNo * FldReplyDet.PacketRepCount) * FldReplyDet.TotSize
            ' The 8-byte timestamp is converted once. Characters 12 to 19 are stored as the time
            ' and 1 to 10 as the date, at the end of the line.
            TimeStr = Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + FldReplyDet.TimeStamp, 8), False)
            Str += Utility.GetNumber(ReplyArr, OffSet + FldReplyDet.SeriesId, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, OffSet + FldReplyDet.Quantity, 4).ToString & "|"
            ' The price is read with GetNumberBoth, unlike the other numbers, and stored as the
            ' raw integer; nFillGridData divides it by PriceDenom.
            Str += Utility.GetNumberBoth(ReplyArr, OffSet + FldReplyDet.Price, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, OffSet + FldReplyDet.Protection, 4).ToString & "|"
            ' Retention is written before days, although the record holds days first; this matches
            ' the field order nFillGridData reads.
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + FldReplyDet.Duration, 4)) & "|"
            Str += Utility.GetNumber(ReplyArr, OffSet + FldReplyDet.NoofDays, 2).ToString & "|"
            ' Side and RR flag are single bytes, each written as one character.
            Str += Chr(ReplyArr(OffSet + FldReplyDet.BuySellFlag)) & "|" & Chr(ReplyArr(OffSet + FldReplyDet.RRFlag)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + FldReplyDet.TransactionId, 16)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + FldReplyDet.InstClientCode, 12)) & "|"
            ' The transaction type byte is kept as the order type code, between the time and the
            ' date.
            Str += Mid(TimeStr, 12, 8) & "|" & Chr(ReplyArr(OffSet + FldReplyDet.Transtype)) & "|" & Mid(TimeStr, 1, 10) & vbCrLf
        Next
        ' With append False, the whole file is replaced.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & Init.PendInstOrdFileName, Str, False)
    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from DL_PEND_INST_ORD.dat; prices there are the integers sent, in units
    ''' of the series' PriceDenom. Lines of a contract not in SeriesArr are left out.
    ''' </summary>
    Public Function nFillGridData()
        Dim Fld() As String
        Dim tmpRow As DataRow
        Dim FileName As String = Init.PathStr & "\" & Init.PendInstOrdFileName

        ' Cleared first, so the grid shows exactly the file's lines; with no file the grid is
        ' empty.
        tmpTable.Rows.Clear()
        If File.Exists(FileName) Then
            For Each Line As String In File.ReadAllLines(FileName)
                Fld = Line.Split("|")
                ' Blank or short lines are skipped rather than read out of range.
                If Fld.Length < 13 Then Continue For
                ' Val of field 0 gives the series id; a negative index means the contract is not
                ' in SeriesArr.
                IdxSeriesArr = Utility.FindSeriesArrIndex(Val(Fld(0)))
                If IdxSeriesArr < 0 Then Continue For
                tmpRow = tmpTable.NewRow
                tmpRow("SelFlag") = False
                ' Any side code other than B is shown as Sell.
                tmpRow("BuySell") = IIf(Fld(6) = "B", "Buy", "Sell")
                tmpRow("ProductCode") = Utility.GetProductName(Init.SeriesArr(IdxSeriesArr).ProdId)
                tmpRow("AssetCode") = Utility.GetAssetCode(Init.SeriesArr(IdxSeriesArr).ProdId)
                tmpRow("Maturity") = Init.SeriesArr(IdxSeriesArr).ContractMonth
                ' Call/put and strike are filled only for product type CO. The strike is held in
                ' hundredths, so 15050 shows as 150.50.
                If Init.SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    tmpRow("CallPut") = IIf(Init.SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    tmpRow("StrikePrice") = Format(Init.SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
                End If
                tmpRow("Quantity") = Val(Fld(1))
                ' Example: a stored price of 10250 with PriceDenom 100 becomes 102.5.
                tmpRow("Price") = Val(Fld(2)) / Init.SeriesArr(IdxSeriesArr).PriceDenom
                tmpRow("Protection") = Val(Fld(3)) / Init.SeriesArr(IdxSeriesArr).PriceDenom
                tmpRow("Retention") = Fld(4).Trim
                tmpRow("Days") = Val(Fld(5))
                tmpRow("RRFlag") = Fld(7)
                tmpRow("OrderId") = Fld(8).Trim
                tmpRow("ClientCode") = Fld(9).Trim
                tmpRow("Time") = Fld(10)
                ' The display name is for the grid; OrderTypeInit keeps the code that requests and
                ' SaveToFile send back.
                tmpRow("OrderType") = Utility.GetOrderTypeName(Fld(11), False)
                tmpRow("OrderTypeInit") = Fld(11)
                tmpRow("OrderDate") = Fld(12)
                ' Every line of this file is an institutional order, so the client type is fixed.
                tmpRow("ClientType") = "Institutional"
                tmpRow("SeriesId") = Val(Fld(0))
                tmpTable.Rows.Add(tmpRow)
            Next
        End If
        ConfMainGrid()
        For i As Integer = 0 To MainGrid.Sheets(0).RowCount - 1
            ' Reads the sheet's own cell text, so the colouring follows the displayed row order
            ' even when the grid is sorted.
            MainGrid.Sheets(0).Rows(i).ForeColor = IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySell).Text = "Sell", Color.Red, Color.Blue)
        Next
    End Function

    ''' <summary>
    ''' Rewrites DL_PEND_INST_ORD.dat from tmpTable in the layout nFillGridData reads.
    ''' </summary>
    Function SaveToFile()
        Dim sb As New System.Text.StringBuilder
        Dim Denom As Integer
        For Each tmpRow As DataRow In tmpTable.Rows
            ' PriceDenom is looked up for each row to turn the decimal back into the stored
            ' integer, the reverse of nFillGridData: 102.5 * 100 gives 10250. CInt rounds halves
            ' to even.
            Denom = Init.SeriesArr(Utility.FindSeriesArrIndex(tmpRow("SeriesId"))).PriceDenom
            ' Writes 13 fields in the order nFillGridData reads them; the side is cut to its first
            ' letter, B or S.
            sb.Append(tmpRow("SeriesId") & "|" & tmpRow("Quantity") & "|" & CInt(tmpRow("Price") * Denom) & "|" & CInt(tmpRow("Protection") * Denom) & "|" & tmpRow("Retention") & "|" & tmpRow("Days") & "|" & Mid(tmpRow("BuySell"), 1, 1) & "|" & tmpRow("RRFlag") & "|" & tmpRow("OrderId") & "|" & tmpRow("ClientCode") & "|" & tmpRow("Time") & "|" & tmpRow("OrderTypeInit") & "|" & tmpRow("OrderDate") & vbCrLf)
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & Init.PendInstOrdFileName, sb.ToString, False)
    End Function

    ''' <summary>
    ''' Finds a row by order id rather than grid position, since the grid may be sorted or filtered.
    ''' Returns Nothing when the id is absent, e.g. after a reload dropped the order.
    ''' </summary>
    Private Function FindOrderRow(ByVal OrderId As String) As DataRow
        For Each tmpRow As DataRow In tmpTable.Rows
            If tmpRow("OrderId").ToString = OrderId Then Return tmpRow
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends a request built from GetSendArr_New and waits for its single reply; Nothing when it
    ''' could not be sent.
    ''' </summary>
    Private Function SendAndWait(ByVal SendArr() As Byte) As Byte()
        ' The request id is read back from the first 4 bytes the builder wrote. The awaited reply
        ' id is 500 higher, so 2002 waits for 2502.
        Dim RequestId As Integer = Utility.GetNumber(SendArr, 0, 4)
        Dim ReplyArr() As Byte
        ' The request is appended to Start.PostUMSFetchArr before sending, and the reply is
        ' appended after it arrives.
        Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))
        ' A Button in Tag marks "not yet answered"; the wait ends only when Tag holds an array.
        Me.Tag = New System.Windows.Forms.Button
        If Init.MITAREN_MsgBridge.DispatchMsg(SendArr, RequestId, RequestId + 500, Me, True, True) <> SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            ' Returning Nothing tells callers nothing was sent; the error has already been shown
            ' in this window.
            Return Nothing
        End If
        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Pending Institutional Order Query Sent, Waiting for Reply !")
        ' DoEvents keeps messages flowing while polling. The bridge was handed Me for this reply
        ' id.
        Do Until Me.Tag.GetType.IsArray = True
            Application.DoEvents()
        Loop
        ReplyArr = Me.Tag
        ' Cleared so the next wait starts only after its own placeholder is set.
        Me.Tag = Nothing
        Start.PostUMSFetchArr.CQ_Append(ReplyArr, ReplyArr.GetLength(0))
        Return ReplyArr
    End Function

    ''' <summary>
    ''' Opens frmOrderMod filled from the active row; its Submit calls SubmitModiOrders.
    ''' </summary>
    Private Sub BtnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnChange.Click
        Dim CurrRow As Integer = MainGrid.Sheets(0).ActiveRowIndex
        If MainGrid.Sheets(0).RowCount = 0 Or CurrRow < 0 Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Select an order to change.")
            Exit Sub
        End If
        ' These stay off until OrderFormClosing turns them on again; FormClosing relies on Change
        ' being off to close frmOrderMod.
        BtnChange.Enabled = False
        btnResubmit.Enabled = False
        btnRefresh.Enabled = False
        With MainGrid.Sheets(0)
            ' The id and quantity are captured now because the row may move or disappear while the
            ' modify form is open; SubmitModiOrders finds the row again by this id.
            CurrOrderId = .Cells(CurrRow, cMainGrid.OrderId).Text
            OrgQty = Val(.Cells(CurrRow, cMainGrid.Quantity).Value)
            ' First letter of Buy or Sell, so B or S.
            frmOrderMod.FormType = .Cells(CurrRow, cMainGrid.BuySell).Text.Substring(0, 1)
            frmOrderMod.FillSeriesId = Val(.Cells(CurrRow, cMainGrid.SeriesId).Value)
            frmOrderMod.MdiParent = Start
            ' frmPendingOrders sets ModiFormRef and ParentForm 1; this window sets
            ' ModiFormRefInstPend and ParentForm 2, so frmOrderMod can call back here.
            frmOrderMod.ModiFormRefInstPend = Me
            frmOrderMod.ParentForm = 2
            frmOrderMod.lblProdType.Text = .Cells(CurrRow, cMainGrid.ProductCode).Text
            frmOrderMod.lblAssetCode.Text = .Cells(CurrRow, cMainGrid.AssetCode).Text
            frmOrderMod.lblMaturity.Text = .Cells(CurrRow, cMainGrid.Maturity).Text
            frmOrderMod.lblTranType.Text = .Cells(CurrRow, cMainGrid.OrderType).Text
            ' Fixed I, since every order in this book is institutional.
            frmOrderMod.lblClientType.Text = "I"
            frmOrderMod.lblClientCode.Text = .Cells(CurrRow, cMainGrid.ClientCode).Text
            frmOrderMod.ipOrdQty.Value = OrgQty
            frmOrderMod.ipOrdPrice.Value = .Cells(CurrRow, cMainGrid.Price).Value
            frmOrderMod.ipProtPrice.Value = .Cells(CurrRow, cMainGrid.Protection).Value
            ' The trigger price is shown but cannot be edited here, and SubmitModiOrders sends
            ' none.
            frmOrderMod.ipProtPrice.Enabled = False
            frmOrderMod.cmbRetention.SelectedItem = .Cells(CurrRow, cMainGrid.Retention).Text
            frmOrderMod.ipNoDays.Value = .Cells(CurrRow, cMainGrid.Days).Value
            frmOrderMod.TickSize = Utility.FindTickSize(frmOrderMod.FillSeriesId)
        End With
        frmOrderMod.BringToFront()
        frmOrderMod.StartPosition = FormStartPosition.CenterScreen
        ' Shown modelessly as an MDI child, so this window stays usable while the change is open.
        frmOrderMod.Show()
        frmOrderMod.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Enables again the buttons that Change disabled; frmOrderMod calls it when it closes.
    ''' </summary>
    Function OrderFormClosing() As Boolean
        BtnChange.Enabled = True
        btnResubmit.Enabled = True
        btnRefresh.Enabled = True
        Return True
    End Function

    ''' <summary>
    ''' Sends the change entered in frmOrderMod (2002, the layout of frmPendingOrders.eOrderModReq).
    ''' On acceptance the row and the file take the new values and frmOrderMod closes.
    ''' </summary>
    Function SubmitModiOrders()
        Dim tmpRow As DataRow = FindOrderRow(CurrOrderId)
        Dim SendArr(), tmpArr(), ReplyArr() As Byte
        Dim Denom As Integer

        ' If the order has left the book since Change, nothing is sent and no message is shown.
        If tmpRow Is Nothing Then Exit Function
        If Val(frmOrderMod.ipOrdQty.Value) <= 0 Then
            Utility.UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, Init.eFBStatus.eFBStatus_Error, "Quantity must be more than zero")
            Exit Function
        End If
        ' The series' PriceDenom scales the entered decimal price to the integer sent.
        Denom = Init.SeriesArr(Utility.FindSeriesArrIndex(tmpRow("SeriesId"))).PriceDenom
        SendArr = Utility.GetSendArr_New(2002)
        ' Field offsets come from frmPendingOrders.eOrderModReq; the contract id fills 4 bytes
        ' from offset 70.
        Array.Copy(Utility.GetInt2ByteArr(tmpRow("SeriesId")), 0, SendArr, frmPendingOrders.eOrderModReq.ContractId, 4)
        ' The change from the original quantity, big-endian two's complement.
        tmpArr = BitConverter.GetBytes(CInt(frmOrderMod.ipOrdQty.Value) - OrgQty)
        Utility.swapl(tmpArr)
        Array.Copy(tmpArr, 0, SendArr, frmPendingOrders.eOrderModReq.OrdQty, 4)
        ' Example: 102.5 with PriceDenom 100 sends 10250.
        Array.Copy(Utility.GetInt2ByteArr(CInt(frmOrderMod.ipOrdPrice.Value * Denom)), 0, SendArr, frmPendingOrders.eOrderModReq.OrdPrice, 4)
        ' Days go out as a 2-byte big-endian number.
        Array.Copy(Utility.GetShort2ByteArrBE(Val(frmOrderMod.ipNoDays.Value)), 0, SendArr, frmPendingOrders.eOrderModReq.OrdDays, 2)
        ' Order id, retention and client code are padded by PadR to 25, 3 and 25 bytes, and
        ' exactly that many bytes are copied.
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(Utility.PadR(CurrOrderId, 25)), 0, SendArr, frmPendingOrders.eOrderModReq.OrderId, 25)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(Utility.PadR(frmOrderMod.cmbRetention.Text.Trim, 3)), 0, SendArr, frmPendingOrders.eOrderModReq.OrdRetention, 3)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(Utility.PadR(tmpRow("ClientCode").ToString, 25)), 0, SendArr, frmPendingOrders.eOrderModReq.ClientCd, 25)
        SendArr(frmPendingOrders.eOrderModReq.ClientType) = Asc("I")
        SendArr(frmPendingOrders.eOrderModReq.BSFlag) = Asc(Mid(tmpRow("BuySell"), 1, 1))
        ' A line without an order type is a limit order (L).
        SendArr(frmPendingOrders.eOrderModReq.OrdType) = Asc(tmpRow("OrderTypeInit").ToString & "L")

        ' SendAndWait has already shown the send error in this window, so this only leaves.
        ReplyArr = SendAndWait(SendArr)
        If ReplyArr Is Nothing Then Exit Function
        ' The reply status shows first in frmOrderMod, then in this window through the test below.
        Utility.UpdateFBStatus(frmOrderMod.lblReplyImage, frmOrderMod.lblReplyText, ReplyArr)
        ' The row is looked up again, as the book may have been reloaded while waiting.
        tmpRow = FindOrderRow(CurrOrderId)
        If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success And tmpRow IsNot Nothing Then
            ' Quantity becomes the new total, not the difference that was sent.
            tmpRow("Quantity") = CInt(frmOrderMod.ipOrdQty.Value)
            tmpRow("Price") = frmOrderMod.ipOrdPrice.Value
            tmpRow("Retention") = frmOrderMod.cmbRetention.Text.Trim
            tmpRow("Days") = Val(frmOrderMod.ipNoDays.Value)
            ' The file is kept in step, so the next nFillGridData shows the change.
            SaveToFile()
            ' On a failed reply, frmOrderMod stays open for another try and the row keeps its old
            ' values.
            frmOrderMod.Close()
        End If
    End Function

    ''' <summary>
    ''' Cancels every checked order (2003, the layout of frmPendingOrders.eOrderDelReq); cancelled
    ''' orders leave the book, the others stay checked for a retry.
    ''' </summary>
    Private Sub btnResubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResubmit.Click
        Dim SendArr(), ReplyArr() As Byte
        ' Collects the ids of accepted cancels; their rows are removed after the loop, by id.
        Dim Done As New List(Of String)
        Dim tmpRow As DataRow

        ' Select on the bound table counts the checked rows.
        If tmpTable.Select("SelFlag = True").Length = 0 Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Select the order(s) to remove.")
            Exit Sub
        End If
        btnResubmit.Enabled = False
        BtnChange.Enabled = False
        btnRefresh.Enabled = False
        ' A copy of the checked rows, as the book may be reloaded while a reply is awaited.
        For Each tmpRow In tmpTable.Select("SelFlag = True")
            ' Each checked order gets its own 2003 request and its own wait, one after another.
            SendArr = Utility.GetSendArr_New(2003)
            Array.Copy(Utility.GetInt2ByteArr(tmpRow("SeriesId")), 0, SendArr, frmPendingOrders.eOrderDelReq.ContractId, 4)
            Array.Copy(System.Text.Encoding.UTF8.GetBytes(Utility.PadR(tmpRow("OrderId").ToString, 25)), 0, SendArr, frmPendingOrders.eOrderDelReq.OrderId, 25)
            SendArr(frmPendingOrders.eOrderDelReq.BSFlag) = Asc(Mid(tmpRow("BuySell"), 1, 1))
            ' Same L fallback for an empty order type as in SubmitModiOrders.
            SendArr(frmPendingOrders.eOrderDelReq.OrdType) = Asc(tmpRow("OrderTypeInit").ToString & "L")
            ReplyArr = SendAndWait(SendArr)
            If ReplyArr IsNot Nothing Then
                ' Only a success reply marks the order for removal; orders whose cancel failed
                ' keep SelFlag True.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then Done.Add(tmpRow("OrderId").ToString)
            End If
        Next
        For Each OrderId As String In Done
            ' Found again by id, since the table may have changed during the waits.
            tmpRow = FindOrderRow(OrderId)
            If tmpRow IsNot Nothing Then tmpTable.Rows.Remove(tmpRow)
        Next
        ' The file is rewritten even when no cancel succeeded.
        SaveToFile()
        btnResubmit.Enabled = True
        BtnChange.Enabled = True
        btnRefresh.Enabled = True
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        ' Serieswise chooses the title wording. The member and trader codes and the current date
        ' and time are added to the header.
        Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Institutional Orders Report(" & IIf(Serieswise, "Serieswise", "Clientwise") & ") For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & CStr(TimeOfDay) & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        With pi
            ' Only the current selection is printed, from its anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With
        ' A new print options window is made when the previous one has been disposed.
        If printopts.IsDisposed = True Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "set color"
    ''' <summary>
    ''' Applies the shared colour settings to the panels, labels, links, buttons and grid; it
    ''' returns True in every case.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        ' Both link labels get the same link colour set.
        For Each Lnk As LinkLabel In New LinkLabel() {LinkLabel1, llGrouping}
            Lnk.ForeColor = clsCustColor.Link_ForeColor
            Lnk.BackColor = clsCustColor.Link_BackColor
            Lnk.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
            Lnk.ActiveLinkColor = clsCustColor.Link_ActiveColor
            Lnk.LinkColor = clsCustColor.Link_LinkColor
            Lnk.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor
        Next
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        For Each Btn As Button In New Button() {BtnChange, btnResubmit, btnSelectAll, BtnPrint, btnRefresh, BtnClose}
            Btn.ForeColor = clsCustColor.ActionButton_ForeColor
            Btn.BackColor = clsCustColor.ActionButton_BackColor
        Next
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        ' The grid's look comes from the shared skin, not from individual cell colours.
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
#End Region
End Class
