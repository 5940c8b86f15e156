Imports FarPoint.Win.Spread

''' <summary>
''' Query / Report > Market Summary: the day's prices, volume, value, trades and open interest of
''' each contract. Refresh sends the market summary request and waits for the reply by polling,
''' then rebuilds tmpTable, which is the grid's data source.
''' </summary>
Public Class frmQR_MarketSummary

    ''' <summary>
    ''' Holds the rows FillGridData builds from a reply. Load binds it to sheet 0, so its column
    ''' order must match cMainGrid.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Filters incoming messages for this form. Load registers it for type 1605 and adds it to the
    ''' bridge's route register, FormClosing removes it, and each arrival raises UMSArrived.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute

    ''' <summary>
    ''' Byte offsets into the reply header; records start at TotSize, PacketRepCount to a packet.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        SeriesCount = 68
        ''' <summary>
        ''' TotSize is both the length of a packet header and the offset of the first record in that
        ''' packet.
        ''' </summary>
        TotSize = 72
        ''' <summary>
        ''' PacketRepCount is a record count, not an offset, even though it has the same value (8)
        ''' as RepCode.
        ''' </summary>
        PacketRepCount = 8
    End Enum

    ''' <summary>
    ''' Byte offsets inside one 52-byte contract record. Prices are in hundredths; the traded value
    ''' is ValHigh * 10,000,000 + ValLow, unscaled.
    ''' </summary>
    Enum FldReplyDet
        ''' <summary>
        ''' In the first packet, record n (counting from 0) starts at 72 + n * 52. For example, the
        ''' third record's SeriesClose is at 72 + 2 * 52 + 16 = 192.
        ''' </summary>
        SeriesId = 0
        SeriesHigh = 4
        SeriesLow = 8
        SeriesPrevClose = 12
        SeriesClose = 16
        BaseChange = 20
        SeriesValHigh = 24
        SeriesValLow = 28
        SeriesVolume = 32
        SeriesTrade = 36
        PrevOpInt = 40
        OpInterest = 44
        SettPrice = 48
        TotSize = 52
    End Enum

    ''' <summary>
    ''' Grid column indexes, in the order of the tmpTable columns.
    ''' </summary>
    Enum cMainGrid
        ProdCode
        SeriesCode
        PrevClose
        High
        Low
        Close
        Change
        Volume
        Value
        Trades
        PrevOpenInt
        OpenInt
        ''' <summary>
        ''' TotCols equals the column count (12) and bounds every column loop, so a new column must
        ''' go before it.
        ''' </summary>
        TotCols
    End Enum

    ''' <summary>
    ''' Name passed to the export window.
    ''' </summary>
    Dim FormName As String = "Market Summary"
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click. It is cleared just before each wait and set by the
    ''' end-of-reply event, by Cancel and by closing.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Set only while the form is closing. It makes btnRefresh_Click return after the wait without
    ''' reading or showing the reply.
    ''' </summary>
    Dim FormClosingFlag As Boolean
    ''' <summary>
    ''' Passed to DispatchMsg and RemoveMsgNode, and matched against the 1605 packet in UMSArrived.
    ''' </summary>
    Dim PacketRequestId As Integer = eReqType.RQT_MKT_SUMM
    Dim PacketReplyId As Integer = eRepType.RESP_MKT_SUMM

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Ends a wait that is still pending before the form closes.
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub frmQR_MarketSummary_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Both flags are set first. A refresh still inside DoEvents then leaves its loop, sees
        ' FormClosingFlag, removes the reply node and returns without touching the grid.
        ExitFlag = True
        FormClosingFlag = True
        ' Removing the route stops further UMSArrived events for this form.
        NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        Call getFormPosition(Me)
    End Sub

    Private Sub frmQR_MarketSummary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        SetColor()

        ' The end of the reply comes as a 1605 carrying the reply id.
        UMSRouteObj.RegisterUMSType(1605)
        ' Done in Load, so the route is in place before Shown sends the first request.
        NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Columns are added in cMainGrid order, because ConfMainGrid and the export list address
        ' them by those indexes.
        tmpTable.Columns.Add("ProdCode", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("SeriesCode", System.Type.GetType("System.String"))
        For Each ColName As String In New String() {"PrevClose", "High", "Low", "Close", "Change"}
            tmpTable.Columns.Add(ColName, System.Type.GetType("System.Decimal"))
        Next
        tmpTable.Columns.Add("Volume", System.Type.GetType("System.Int32"))
        tmpTable.Columns.Add("Value", System.Type.GetType("System.Decimal"))
        For Each ColName As String In New String() {"Trades", "PrevOpenInt", "OpenInt"}
            tmpTable.Columns.Add(ColName, System.Type.GetType("System.Int32"))
        Next

        ' Bound only after the columns exist. The -1 allows header-click sorting on all columns.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' Called here, after each successful fill and after each grouping change, so the header
        ' texts and cell formats are always re-applied.
        ConfMainGrid()
    End Sub

    Function ConfMainGrid()
        ' One number cell type is shared by the five price columns and the value column.
        Dim PriceCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim imRow As InputMap

        ' Tab and Escape are mapped to no action while the grid or a control inside it has focus.
        imRow = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        imRow.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        imRow.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

        PriceCell.DecimalPlaces = 2
        PriceCell.ShowSeparator = True
        PriceCell.Separator = ","

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).Text = "Product"
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.ProdCode).Width = 90
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).Text = "Contract Code"
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.SeriesCode).Width = 130
            .ColumnHeader.Cells(0, cMainGrid.PrevClose).Text = "Prev. Close"
            .ColumnHeader.Cells(0, cMainGrid.High).Text = "High"
            .ColumnHeader.Cells(0, cMainGrid.Low).Text = "Low"
            .ColumnHeader.Cells(0, cMainGrid.Close).Text = "Close"
            .ColumnHeader.Cells(0, cMainGrid.Change).Text = "Change"
            .ColumnHeader.Cells(0, cMainGrid.Volume).Text = "Volume"
            .ColumnHeader.Cells(0, cMainGrid.Value).Text = "Traded Value"
            .ColumnHeader.Cells(0, cMainGrid.Trades).Text = "No. of Trades"
            .ColumnHeader.Cells(0, cMainGrid.PrevOpenInt).Text = "Prev. Open Int."
            .ColumnHeader.Cells(0, cMainGrid.OpenInt).Text = "Open Int."
            ' Every column after the contract code is a number: right aligned, prices and value
            ' with two decimals.
            For iCol As Integer = cMainGrid.PrevClose To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, iCol).HorizontalAlignment = CellHorizontalAlignment.Right
                ' For example, iCol 8 (Value) gets width 110 and the two-decimal cell, while iCol
                ' 7 (Volume) gets width 85 and keeps the default cell.
                .Columns(iCol).Width = IIf(iCol = cMainGrid.Value, 110, 85)
                If iCol <= cMainGrid.Change Or iCol = cMainGrid.Value Then .Columns(iCol).CellType = PriceCell
            Next
            For iCol As Integer = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, iCol).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(iCol).VerticalAlignment = CellVerticalAlignment.Center
            Next
        End With
        SetGridRow(MainGrid, 0)
    End Function

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Disabled while waiting, so DoEvents in the loop cannot start a second request.
        btnRefresh.Enabled = False
        ' The request packet is built from the request id alone.
        Dim SendPacket() As Byte = GetSendArr(PacketRequestId)
        Dim ReplyArr() As Byte

        ' A Button in Tag marks "nothing received"; the bridge puts each reply packet there and
        ' appends it to SocketRcvArr.
        Me.Tag = New Button
        ' Emptied before sending, so after the wait it holds only this request's packets.
        SocketRcvArr = New Byte(-1) {}

        ' Any return value other than the packet length counts as a failed send and skips the
        ' wait.
        If NIML_MsgBridge.DispatchMsg(SendPacket, PacketRequestId, PacketReplyId, Me, False, True) = SendPacket.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Market Summary Query Sent, Waiting for Reply !")
            ExitFlag = False
            ' DoEvents lets UMSArrived, Cancel and FormClosing run on this thread, and each of
            ' them can set ExitFlag. The loop has no time limit, so it lasts until one of them
            ' does.
            While Not ExitFlag
                ' Each packet the bridge has placed in Tag is replaced by a new marker.
                If Me.Tag.GetType().IsArray Then Me.Tag = New Button
                Application.DoEvents()
            End While
            If FormClosingFlag Then
                NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If
            ' After the end event, SocketRcvArr holds the reply packets joined one after another.
            ReplyArr = SocketRcvArr
            ' The reply id's node is removed on this path as well as on the closing path above.
            NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If ReplyArr.Length > 0 Then
                ' UpdateFBStatus shows the status from the reply and returns it. Rows are rebuilt
                ' only on success; otherwise the grid keeps its previous rows.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    Call FillGridData(ReplyArr)
                    ConfMainGrid()
                End If
            Else
                ' No bytes arrived. The status reads as processed and tmpTable keeps its previous
                ' rows.
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Market Summary Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Reached after a failed send, an empty reply or a received reply. Only the closing path
        ' returns before it.
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Walks the records of the joined reply packets: each packet has its own 72-byte header and up
    ''' to 8 records of 52 bytes, so the position skips to the next packet after every 8th record.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim NewRow As DataRow
        Dim SeriesId As Integer
        ' Starts at the first record of the first packet, just past its header.
        Dim Position As Integer = FldReply.TotSize

        ' Cleared first, so a reply with zero records leaves an empty grid.
        tmpTable.Rows.Clear()
        ' The loop count comes from GetDLRows at the SeriesCount offset. When that count is 0, the
        ' loop does not run.
        For Count As Integer = 1 To GetDLRows(ReplyArr, FldReply.SeriesCount)
            SeriesId = GetNumber(ReplyArr, Position + FldReplyDet.SeriesId, 4)
            NewRow = tmpTable.NewRow
            NewRow("ProdCode") = GetProductName(GetProductIdfromSeriesId(SeriesId))
            NewRow("SeriesCode") = GetSeriesCode(SeriesId)
            ' Prices arrive as integers in hundredths; for example, a raw 10150 becomes 101.5.
            NewRow("PrevClose") = GetNumber(ReplyArr, Position + FldReplyDet.SeriesPrevClose, 4) / 100
            NewRow("High") = GetNumber(ReplyArr, Position + FldReplyDet.SeriesHigh, 4) / 100
            NewRow("Low") = GetNumber(ReplyArr, Position + FldReplyDet.SeriesLow, 4) / 100
            ' With Close 101.50 and PrevClose 100.00, Change is 1.50. A raw Close of 0 gives a
            ' Change of 0 whatever PrevClose is.
            NewRow("Close") = GetNumber(ReplyArr, Position + FldReplyDet.SeriesClose, 4) / 100
            ' A contract not traded today has no close, so it shows no change.
            NewRow("Change") = IIf(NewRow("Close") > 0, NewRow("Close") - NewRow("PrevClose"), 0)
            NewRow("Volume") = GetNumber(ReplyArr, Position + FldReplyDet.SeriesVolume, 4)
            ' CDec makes the product a Decimal, so a ValHigh of 215 or more does not overflow
            ' Int32. For example, ValHigh 3 and ValLow 4,500,000 give 34,500,000.
            NewRow("Value") = CDec(GetNumber(ReplyArr, Position + FldReplyDet.SeriesValHigh, 4)) * 10000000 + GetNumber(ReplyArr, Position + FldReplyDet.SeriesValLow, 4)
            NewRow("Trades") = GetNumber(ReplyArr, Position + FldReplyDet.SeriesTrade, 4)
            NewRow("PrevOpenInt") = GetNumber(ReplyArr, Position + FldReplyDet.PrevOpInt, 4)
            NewRow("OpenInt") = GetNumber(ReplyArr, Position + FldReplyDet.OpInterest, 4)
            tmpTable.Rows.Add(NewRow)

            ' Moves to the next record in the same packet.
            Position += FldReplyDet.TotSize
            ' After records 8, 16 and so on, Count / 8 is a whole number of packets. For example,
            ' after record 8 Position becomes RepPacketSize + 72, the first record of the second
            ' packet.
            If Count Mod FldReply.PacketRepCount = 0 Then
                Position = Count / FldReply.PacketRepCount * RepPacketSize + FldReply.TotSize
            End If
        Next
    End Sub

    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        ' Fetch runs for every arrival, so each message is taken from the route whether or not it
        ' ends this wait. The reply id is read as 4 bytes at offset 24.
        Dim ackPkt() As Byte = UMSRouteObj.Fetch
        ' Only the 1605 that names this reply id ends the wait.
        If UMSType = 1605 And GetNumber(ackPkt, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    Private Sub frmQR_MarketSummary_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The first query runs once the form is visible, after Load has registered the route and
        ' bound the table.
        btnRefresh_Click(sender, e)
    End Sub

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's search dialog on the active sheet.
        If e.Control And (e.KeyCode = Keys.F) Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link's own text holds the filter state, so changing its wording would break this
        ' toggle.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            ' Auto filter is switched for all columns of the active sheet at once.
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' All six export items; the export window takes the format from the item clicked.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click
        ' Builds a list of column names from the grid headers, one row per column, with an empty
        ' first column. It therefore follows ConfMainGrid's header texts.
        Dim ExpTable As New DataTable

        ExpTable.Columns.Add(" ")
        ExpTable.Columns.Add("ColName", System.Type.GetType("System.String"))
        For iCol As Integer = 0 To cMainGrid.TotCols - 1
            ExpTable.Rows.Add(Nothing, MainGrid.Sheets(0).ColumnHeader.Cells(0, iCol).Text)
        Next

        ' tmpTable is handed over as the data to export.
        Call SetExportFlagTrue(sender, FormName, ExpTable, tmpTable)
        frmExport.ShowDialog()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            ' The print range runs from the selection's anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The report header carries the member and trader codes and the current date and time.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lMarket Summary Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' A disposed print options window is replaced by a new one before it is used.
        If (printopts.IsDisposed) = True Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' ConfMainGrid runs after the grouping change so the headers and formats are set again.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Call ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    Public Function SetColor() As Boolean
        ' Colours come from clsCustColor, and the function always returns True.
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        For Each Link As LinkLabel In New LinkLabel() {llGrouping, LinkLabel1}
            Link.ForeColor = clsCustColor.Link_ForeColor
            Link.BackColor = clsCustColor.Link_BackColor
            Link.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
            Link.ActiveLinkColor = clsCustColor.Link_ActiveColor
            Link.LinkColor = clsCustColor.Link_LinkColor
            Link.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor
        Next

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        ' Refresh, Print and Cancel share the action button colours.
        For Each Btn As Button In New Button() {btnRefresh, BtnPrint, btnCancel}
            Btn.ForeColor = clsCustColor.ActionButton_ForeColor
            Btn.BackColor = clsCustColor.ActionButton_BackColor
        Next

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Call clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function

End Class
