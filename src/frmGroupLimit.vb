''' <summary>
''' Shows each group's trading limit, the amount used and the amount still free, along with the
''' member's totals, and lets a permitted user change one group's limit. Refresh sends query request
''' 1212 and waits in a DoEvents loop. The loop ends on a timer, a matching UMS notice, Cancel or
''' closing. FillGridData then parses the possibly multi-packet reply into tmpTable, which is bound
''' to the grid, and into the total labels. Pressing Change first stores the old limit in
''' LastTredLimit and unlocks the cell. Leaving edit mode then runs ValidateTMLimit, sends request
''' 1213 through UpdateGRPDet, and recalculates with CalcRow and CalcTotLimit.
''' </summary>
Public Class frmGroupLimit

    ''' <summary>
    ''' Registered for UMS type 1605 in Load and removed on closing. Its UMSArrived event ends the
    ''' refresh wait when the message carries the query reply id.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Data behind the grid. Load adds its five columns in the same order as cMainGrid, so a grid
    ''' column index and a table column name refer to the same data.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column last entered. LeaveCell compares against it so the search label is cleared only when
    ''' the user moves to a different column.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Name handed to the export dialog and shown in its description text.
    ''' </summary>
    Dim FormName As String = "Group Limit"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Ends the refresh wait loop. It is set by the timer tick, by a matching UMS message, by
    ''' Cancel and by closing.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Ends the update wait loop early. Only closing sets it, and UpdateGRPDet clears it right
    ''' before waiting.
    ''' </summary>
    Dim SetExitFlag As Boolean
    Dim OTLHigh As Double
    Dim OTLLow As Double
    ''' <summary>
    ''' Request and reply ids come in pairs: 1212/1312 for the group limit query and 1213/1313 for
    ''' setting one group's limit. Each request is dispatched with its reply id, and the reply node
    ''' is removed by that id once the wait is over.
    ''' </summary>
    Dim SetPacketRequestId As Int32 = 1213
    Dim SetPacketReplyId As Int32 = 1313
    Dim PacketRequestId As Int32 = 1212
    Dim PacketReplyId As Int32 = 1312
    ''' <summary>
    ''' Trading limit of the active row, rounded to a whole number and captured when Change enters
    ''' edit mode. ValidateTMLimit compares the edited value with it and writes it back when the
    ''' change is rejected.
    ''' </summary>
    Dim LastTredLimit As Decimal = 0

#Region "GetReply "
    ''' <summary>
    ''' Byte offsets inside the header of each query reply packet. TotSize (88) is the header
    ''' length, and group records start right after it. PacketRepCount (21) is how many 20-byte
    ''' group records FillGridData reads before jumping to the next packet. Limits and used amounts
    ''' arrive as Low and High 4-byte parts.
    ''' </summary>
    Public Enum FldReply As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        NoofGroup = 68
        MemberTradingLimitLow = 72
        MemberTradingLimithigh = 76
        MemTradeLimitUsedLow = 80
        MemTradeLimitUsedhigh = 84
        TotSize = 88
        PacketRepCount = 21
    End Enum
    ''' <summary>
    ''' Offsets inside one 20-byte group record. A group's amount is rebuilt as (High * 10000000 +
    ''' Low) / 10 in FillGridData.
    ''' </summary>
    Enum FldReplyDet As Integer
        GroupTradeLimitLow = 0
        GroupTradeLimitHigh = 4
        GrpLimitUsedLow = 8
        GrpLimitUsedHigh = 12
        GroupId = 16
        TotSize = 20
    End Enum

#End Region

#Region "Set Request "
    ''' <summary>
    ''' Layout of the set request: low part, high part, then group number, 4 bytes each.
    ''' UpdateGRPDet writes them at 0, 4 and 8 past Init.cSendArrOffset, which keeps the same
    ''' relative order.
    ''' </summary>
    Enum SetFldReply As Integer
        MsgType = 0
        MsgTag = 4
        TradingLimitLow = 8
        TradingLimithigh = 12
        GroupId = 16
        TotSize = 20
    End Enum
#End Region

#Region "SetGet Reply (Rep) Structure"
    ''' <summary>
    ''' Layout of a 66-byte set reply record. FillUpdateGRPDet reads its two text fields by these
    ''' offsets.
    ''' </summary>
    Enum SetFldReplyDet As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        ReplyText = 12
        MemberCode = 52
        TraderCode = 59
        TotSize = 66
    End Enum

#End Region

#Region "Enum of Main Grid Columns"

    ''' <summary>
    ''' Grid column indexes, which must follow the order of the tmpTable columns built in Load.
    ''' CalcTotLimit relies on 1 and 2 being TradeLimit and LimitUsed.
    ''' </summary>
    Enum cMainGrid As Integer
        GroupId = 0
        TradeLimit
        LimitUsed
        AvailableLimit
        LimitUsedPer
        TotCols
    End Enum


#End Region

    ''' <summary>
    ''' Setting ExitFlag before closing lets a refresh still spinning in DoEvents leave its loop.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ExitFlag = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Both flags are raised so whichever wait loop is running under DoEvents stops. The route is
    ''' unregistered, the counterpart of the Add in Load, so UMS messages stop reaching this form.
    ''' The position is stored for setFormPosition on the next load.
    ''' </summary>
    Private Sub frmGroupLimit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        SetExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        Call Utility.getFormPosition(Me)
    End Sub

    Private Sub frmGroupLimit_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated

    End Sub

    ''' <summary>
    ''' Clears the labels, registers the UMS route, builds and binds the five-column table sorted by
    ''' Group ID, then enables buttons by the user's rights. Timer1 stays stopped until a refresh
    ''' starts it.
    ''' </summary>
    Private Sub frmGroupLimit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Call Utility.setFormPosition(Me)
        SetColor()
        Dim tmpDataColumn As New DataColumn
        TextBox1.Text = ""
        lblTotMTLimit.Text = ""
        lblTotTradeLimit.Text = ""
        lblMemberCode.Text = ""
        lblTotAllowLimit.Text = ""
        lblTotFreeLimit.Text = ""
        ' Registration has to happen here, before Shown triggers the first refresh, or the reply
        ' notice could not end that wait.
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        Timer1.Stop()

        tmpDataColumn = New DataColumn
        tmpDataColumn.ColumnName = "GroupId"
        tmpDataColumn.DataType = System.Type.GetType("System.String")
        tmpDataColumn.MaxLength = 15
        tmpTable.Columns.Add(tmpDataColumn)


        tmpDataColumn = New DataColumn
        tmpDataColumn.ColumnName = "TradeLimit"
        tmpDataColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpDataColumn)

        tmpDataColumn = New DataColumn
        tmpDataColumn.ColumnName = "LimitUsed"
        tmpDataColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpDataColumn)


        tmpDataColumn = New DataColumn
        tmpDataColumn.ColumnName = "AvailableLimit"
        tmpDataColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpDataColumn)


        tmpDataColumn = New DataColumn
        tmpDataColumn.ColumnName = "LimitUsedPer"
        tmpDataColumn.DataType = System.Type.GetType("System.String")
        tmpTable.Columns.Add(tmpDataColumn)

        ' Binding happens after the columns exist, so the sheet gets the five columns that
        ' ConfMainGrid then formats by cMainGrid index.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        Call ConfMainGrid()

        ' A group admin flag of "N" disables Change; any other value enables it.
        If GrpAdminFlag.Equals("N") Then
            btnChange.Enabled = False
        Else
            btnChange.Enabled = True
        End If

        ' Admin settings are available only with trading rights. The refresh handler restores this
        ' same rule after it finishes.
        If TradingRightsFlag Then
            btnAdminSett.Enabled = True
        Else
            btnAdminSett.Enabled = False
        End If

        LastCol = 0

    End Sub
    ''' <summary>
    ''' Sets headers, widths, alignment and number formats on the bound sheet, and is called again
    ''' after each data fill. The three amount columns show whole numbers with thousands separators,
    ''' up to 9999999999.
    ''' </summary>
    Function ConfMainGrid()

        Dim ObjCellTypeLimitInt As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ObjCellTypeTradeInt As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ObjCellTypeUsedInt As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ObjCellTypeLimitPerInt As New FarPoint.Win.Spread.CellType.NumberCellType

        ObjCellTypeLimitInt.DecimalPlaces = 0
        ObjCellTypeLimitInt.Separator = ","
        ObjCellTypeLimitInt.MaximumValue = 9999999999
        ObjCellTypeLimitInt.ShowSeparator = True

        ObjCellTypeTradeInt.DecimalPlaces = 0
        ObjCellTypeTradeInt.MaximumValue = 9999999999
        ObjCellTypeTradeInt.Separator = ","
        ObjCellTypeTradeInt.ShowSeparator = True


        ObjCellTypeUsedInt.DecimalPlaces = 0
        ObjCellTypeUsedInt.MaximumValue = 9999999999
        ObjCellTypeUsedInt.Separator = ","
        ObjCellTypeUsedInt.ShowSeparator = True

        ObjCellTypeLimitPerInt.DecimalPlaces = 3
        ObjCellTypeLimitPerInt.MaximumValue = 9999999999
        ObjCellTypeLimitPerInt.Separator = ","
        ObjCellTypeLimitPerInt.ShowSeparator = True

        With MainGrid.Sheets(0)

            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Group ID"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 100
            .Columns(cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.TradeLimit).Text = "Trading Limit"
            .ColumnHeader.Cells(0, cMainGrid.TradeLimit).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.TradeLimit).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeLimit).Width = 110
            .Columns(cMainGrid.TradeLimit).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeLimit).CellType = ObjCellTypeLimitInt
            .ColumnHeader.Cells(0, cMainGrid.LimitUsed).Text = "Limit Used"
            .ColumnHeader.Cells(0, cMainGrid.LimitUsed).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.LimitUsed).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LimitUsed).Width = 110
            .Columns(cMainGrid.LimitUsed).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LimitUsed).CellType = ObjCellTypeTradeInt
            .ColumnHeader.Cells(0, cMainGrid.AvailableLimit).Text = "Available Limit"
            .ColumnHeader.Cells(0, cMainGrid.AvailableLimit).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AvailableLimit).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AvailableLimit).Width = 110
            .Columns(cMainGrid.AvailableLimit).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AvailableLimit).CellType = ObjCellTypeUsedInt
            .ColumnHeader.Cells(0, cMainGrid.LimitUsedPer).Text = "Limit Used(%)"
            .ColumnHeader.Cells(0, cMainGrid.LimitUsedPer).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.LimitUsedPer).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.LimitUsedPer).Width = 110
            .Columns(cMainGrid.LimitUsedPer).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        End With
        Call Utility.SetGridRow(MainGrid, 0)
        ' When tmpChange is set, every column except TradeLimit is locked.
        If tmpChange = True Then
            With MainGrid.Sheets(0)
                .Columns(cMainGrid.GroupId).Locked = True
                .Columns(cMainGrid.TradeLimit).Locked = False
                .Columns(cMainGrid.LimitUsed).Locked = True
                .Columns(cMainGrid.AvailableLimit).Locked = True
                .Columns(cMainGrid.LimitUsedPer).Locked = True
            End With

        End If

    End Function
    ''' <summary>
    ''' After a cell edit ends, an accepted value is sent for the active row, then that row's
    ''' available and percentage cells and the totals are recalculated. On rejection,
    ''' ValidateTMLimit has already put the old value back, and calling the Change handler while it
    ''' reads Submit relocks the cell and resets the button text.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff

        If ValidateTMLimit() Then
            Call UpdateGRPDet()
            Call CalcRow(MainGrid.Sheets(0).ActiveRowIndex)
            Call CalcTotLimit()
        Else
            Call btnChange_Click(btnChange, New System.EventArgs)
        End If

    End Sub

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown

        ' Ctrl+F opens the grid's search dialog on the active sheet.
        If e.Control = True And e.KeyCode = System.Windows.Forms.Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then

        End If

        ' Escape leaves edit state without sending anything: the button goes back to Change and
        ' the active TradeLimit cell is relocked and repainted white.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            btnChange.Text = "C&hange"
            MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.TradeLimit).Locked = True
            MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.TradeLimit).BackColor = System.Drawing.Color.White
        End If


    End Sub

    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress


    End Sub
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell

        ' Cleared only on a column change, so moving between rows of the same column keeps the
        ' search text.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If


    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' The link text doubles as the state flag: "Apply Filter" means filtering is off. Each
        ' click flips auto filter on or off for every column of the active sheet.
        If (LinkLabel1.Text = "Apply Filter") Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Serves Mark and the five export menu items. It builds a list with one row per grid column (a
    ''' blank first column plus the column name), then passes the clicked item, FormName, that list
    ''' and the data table to Utility.SetExportFlagTrue before showing the export dialog.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim I As Integer
        Dim tmp As New frmExport
        Dim TempColumn As New DataColumn
        Dim tmpNewRow As DataRow
        Dim tmpTableName As New DataTable
        TempColumn = New DataColumn
        TempColumn.ColumnName = " "
        tmpTableName.Columns.Add(TempColumn)

        TempColumn = New DataColumn
        TempColumn.ColumnName = "ColName"
        TempColumn.DataType = System.Type.GetType("System.String")
        TempColumn.MaxLength = 50
        tmpTableName.Columns.Add(TempColumn)

        ' Names are added in the tmpTable column order so the list lines up with the exported
        ' data.
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Group ID"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Trading Limit"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Limit Used"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Available Limit"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Limit Used(%)"
        tmpTableName.Rows.Add(tmpNewRow)

        Call Utility.SetExportFlagTrue(sender, FormName, tmpTableName, tmpTable)

        frmExport.ShowDialog()

    End Sub
    ''' <summary>
    ''' Prepares the export dialog for XML directly. Every listed column is pre-ticked by setting
    ''' its first cell to True, the data table is handed over, and only XMLFlag is raised.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim I As Integer
        Dim tmp As New frmExport
        Dim TempColumn As New DataColumn
        Dim tmpNewRow As DataRow
        Dim tmpTableName As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."
        TempColumn = New DataColumn
        TempColumn.ColumnName = " "
        tmpTableName.Columns.Add(TempColumn)

        TempColumn = New DataColumn
        TempColumn.ColumnName = "ColName"
        TempColumn.DataType = System.Type.GetType("System.String")
        TempColumn.MaxLength = 50
        tmpTableName.Columns.Add(TempColumn)

        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Group ID"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Trading Limit"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Limit Used"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Available Limit"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Limit Used(%)"
        tmpTableName.Rows.Add(tmpNewRow)

        With frmExport

            .ExpGrid.Sheets(0).DataSource = tmpTableName
            For I = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With

        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same setup as the XML export, except only ExcelWithHDFlag is raised.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim StrRange As FarPoint.Win.Spread.Model.CellRange
        Dim I As Integer
        Dim tmp As New frmExport
        Dim TempColumn As New DataColumn
        Dim tmpNewRow As DataRow
        Dim tmpTableName As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."
        TempColumn = New DataColumn
        TempColumn.ColumnName = " "
        tmpTableName.Columns.Add(TempColumn)

        TempColumn = New DataColumn
        TempColumn.ColumnName = "ColName"
        TempColumn.DataType = System.Type.GetType("System.String")
        TempColumn.MaxLength = 50
        tmpTableName.Columns.Add(TempColumn)

        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Group ID"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Trading Limit"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Limit Used"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Available Limit"
        tmpTableName.Rows.Add(tmpNewRow)
        tmpNewRow = tmpTableName.NewRow()
        tmpNewRow("ColName") = "Limit Used(%)"
        tmpTableName.Rows.Add(tmpNewRow)

        With frmExport

            .ExpGrid.Sheets(0).DataSource = tmpTableName
            For I = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(I, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True

            .tmpPassTbl = tmpTable
        End With

        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Sends the group limit query and loops on DoEvents until ExitFlag is set. Timer1 is restarted
    ''' after each chunk that arrives in Tag, so it acts as an idle timeout. Refresh and admin
    ''' buttons are disabled meanwhile so the query cannot be started again mid-wait.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim tmpBuffer() As Byte
        Dim tmpPackLen As Integer
        Dim ReplyBuffer() As Byte
        btnRefresh.Enabled = False
        btnAdminSett.Enabled = False
        Timer1.Start()
        tmpBuffer = Utility.GetSendArr(PacketRequestId)
        ' A Button in Tag is a non-array placeholder; the loop watches for Tag turning into a byte
        ' array.
        Tag = New Button
        ' Emptied before sending, so an empty SocketRcvArr after the wait means no reply data
        ' arrived for this query.
        SocketRcvArr = New Byte(-1) {}
        tmpPackLen = MITAREN_MsgBridge.DispatchMsg(tmpBuffer, PacketRequestId, PacketReplyId, Me, False, True)
        ' DispatchMsg's result is compared with the full buffer length; any other count is
        ' reported as a transmission error.
        If tmpPackLen = tmpBuffer.Length Then

            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Group Limit Query Sent, Waiting for Reply !")

            ExitFlag = False
            Dim TotFlag As Boolean = False
            Do Until ExitFlag

                If (Tag.GetType.IsArray) Then
                    Timer1.Stop()
                    tmpBuffer = CType(Tag, Byte())
                    Tag = New Button
                    If TotFlag = False Then
                        ' The first chunk sizes the buffer. Later chunks grow it and are copied at
                        ' the end: a 100-byte chunk followed by a 60-byte one gives 160 bytes,
                        ' with the second starting at offset 100.
                        ReDim Preserve ReplyBuffer(tmpBuffer.GetLength(0) - 1)
                        Array.Copy(tmpBuffer, 0, ReplyBuffer, 0, tmpBuffer.GetLength(0))
                    Else
                        ReDim Preserve ReplyBuffer(ReplyBuffer.GetLength(0) + tmpBuffer.GetLength(0) - 1)
                        Array.Copy(tmpBuffer, 0, ReplyBuffer, ReplyBuffer.GetLength(0) - tmpBuffer.GetLength(0), tmpBuffer.GetLength(0))
                    End If
                    TotFlag = True
                    Timer1.Start()

                End If
                System.Windows.Forms.Application.DoEvents()
            Loop
            Timer1.Stop()
            ' Parsing works on SocketRcvArr, replacing the chunks gathered from Tag.
            ReplyBuffer = SocketRcvArr
            TotFlag = IIf(ReplyBuffer.Length = 0, False, True)
            ' The reply node is removed whether or not data arrived, so the id is released before
            ' the next query.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If TotFlag Then
                ' The grid is refilled only when the reply status is success; otherwise
                ' UpdateFBStatus has already shown the reply's own status.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyBuffer) = eFBStatus.eFBStatus_Success Then
                    Call FillGridData(ReplyBuffer)
                    Call ConfMainGrid()
                End If
            Else
                ' With no data at all, the query is reported as processed and the grid keeps its
                ' current rows.
                Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Group Limit Query Processed!")

            End If
        Else
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")

        End If

        btnRefresh.Enabled = True
        If TradingRightsFlag Then
            btnAdminSett.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' Turns the query reply, possibly several packets back to back, into tmpTable rows and member
    ''' total labels, then recalculates every row and the totals. Each packet is an 88-byte header
    ''' followed by group records of 20 bytes. J holds the number of groups announced by the headers
    ''' read so far, and records beyond it are skipped.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)

        Dim I As Integer
        Dim J As Integer
        Dim I2 As Integer
        Dim TotNoRecord As Integer
        Dim TotCol As Integer
        Dim NoColCount As Integer
        Dim TempColumn As New DataColumn
        Dim tmpNewRow As DataRow
        Dim Temp_AllowLimit As Double = 0
        Dim tmpAllLimit As Double = 0
        Dim Temp_FreeLimit As Double = 0
        Dim tmpGrpTradeLimitLow As Double
        Dim tmpGrpTradeLimitHigh As Double
        Dim tmpLimitUsedLow As Double
        Dim tmpLimitUsedHigh As Double
        Dim tmpMsgType As Int32
        Dim tmpMsgTag As Int32
        Dim tmpRepCode As Int32
        Dim tmpRepText As String
        Dim tmpMemberCode As String = ""
        Dim tmpTradeCode As String = ""
        Dim tmpNoofGroup As Integer = 0

        Dim TotTradeLimitLow As Double = 0.0
        Dim TotAllowLimit As Double = 0.0
        Dim tmpMemLimitLow As Double = 0.0
        Dim tmpMemLimitHigh As Double = 0.0
        Dim tmpMemUsedLow As Double = 0.0
        Dim tmpMemUsedHigh As Double = 0.0


        tmpTable.Rows.Clear()
        ' TotNoRecord only bounds the loop; a row is added only while I <= J.
        TotNoRecord = Utility.GetDLRows(ReplyArr, 70)
        J = Utility.GetNumber(ReplyArr, FldReply.NoofGroup, 4)
        NoColCount = FldReply.TotSize


        tmpMsgType = Utility.GetNumber(ReplyArr, FldReply.MsgType, 4)
        tmpMsgTag = Utility.GetNumber(ReplyArr, FldReply.MsgTag, 4)
        tmpRepCode = Utility.GetNumber(ReplyArr, FldReply.RepCode, 4)

        tmpRepText = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.RepText, FldReply.MemberCode - FldReply.RepText))
        tmpMemberCode = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.MemberCode, FldReply.TraderCode - FldReply.MemberCode))
        tmpTradeCode = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.TraderCode, 7))

        tmpNoofGroup = Utility.GetNumber(ReplyArr, FldReply.NoofGroup, 4)

        tmpMemLimitLow = Utility.GetNumber(ReplyArr, FldReply.MemberTradingLimitLow, 4)
        tmpMemLimitHigh = Utility.GetNumber(ReplyArr, FldReply.MemberTradingLimithigh, 4)
        ' Amounts arrive as two 4-byte parts in tenths: high 3 and low 2500000 give (30000000 +
        ' 2500000) / 10 = 3250000.
        TotTradeLimitLow = (Val(tmpMemLimitHigh) * 10000000 + Val(tmpMemLimitLow)) / 10
        tmpMemUsedLow = Utility.GetNumber(ReplyArr, FldReply.MemTradeLimitUsedLow, 4)
        tmpMemUsedHigh = Utility.GetNumber(ReplyArr, FldReply.MemTradeLimitUsedhigh, 4)
        ' Used amount is rebuilt the same way, then rounded to a whole number.
        TotAllowLimit = Math.Round((Val(tmpMemUsedHigh) * 10000000 + Val(tmpMemUsedLow)) / 10, 0)

        lblMemberCode.Text = tmpMemberCode.ToString

        lblTotMTLimit.Text = Format$(TotTradeLimitLow, "###,###,###,##0.00")
        lblTotTradeLimit.Text = Format$(TotAllowLimit, "###,###,###,##0.00")

        ' I2 is the current packet size. It starts at Init.RepPacketSize and is replaced by each
        ' following packet's leading 4-byte value plus 4.
        I2 = Init.RepPacketSize

        For I = 1 To TotNoRecord
            If I <= J Then

                tmpGrpTradeLimitLow = 0
                tmpGrpTradeLimitHigh = 0
                tmpLimitUsedLow = 0
                tmpLimitUsedHigh = 0

                tmpNewRow = tmpTable.NewRow()
                ' The group number is shown as "Group" plus three digits, so 7 becomes "Group007".
                ' UpdateGRPDet and btnAdminSett read the number back from the sixth character on.
                tmpNewRow("GroupId") = "Group" & Format$(Utility.GetNumber(ReplyArr, NoColCount + FldReplyDet.GroupId, 4), "000")

                tmpGrpTradeLimitHigh = Utility.GetNumber(ReplyArr, NoColCount + FldReplyDet.GroupTradeLimitHigh, 4)
                tmpGrpTradeLimitLow = Utility.GetNumber(ReplyArr, NoColCount + FldReplyDet.GroupTradeLimitLow, 4)
                tmpLimitUsedHigh = Utility.GetNumber(ReplyArr, NoColCount + FldReplyDet.GrpLimitUsedHigh, 4)
                tmpLimitUsedLow = Utility.GetNumber(ReplyArr, NoColCount + FldReplyDet.GrpLimitUsedLow, 4)


                tmpNewRow("TradeLimit") = (Val(tmpGrpTradeLimitHigh) * 10000000 + Val(tmpGrpTradeLimitLow)) / 10
                tmpNewRow("LimitUsed") = (Val(tmpLimitUsedHigh) * 10000000 + Val(tmpLimitUsedLow)) / 10
                ' This can be negative when used exceeds the limit; CalcRow later shows 0 for such
                ' rows.
                tmpNewRow("AvailableLimit") = Val(tmpNewRow("TradeLimit")) - Val(tmpNewRow("LimitUsed"))
                ' The percentage is left empty for a zero limit, avoiding division by zero;
                ' CalcRow fills it in afterwards.
                If Val(tmpNewRow("TradeLimit")) <> 0 Then
                    tmpNewRow("LimitUsedPer") = Math.Round(Val(tmpNewRow("LimitUsed")) / Val(tmpNewRow("TradeLimit")) * 100, 3)
                End If
                Temp_AllowLimit = Temp_AllowLimit + Val(tmpNewRow("TradeLimit"))
                tmpTable.Rows.Add(tmpNewRow)

                ' The cursor advances by one 20-byte group record.
                NoColCount = NoColCount + 20

                ' After every 21st record the cursor jumps to the next packet by rounding up to
                ' the next multiple of the packet size. With a size of 600, the cursor sits at 88
                ' + 21 * 20 = 508, and (Int(508 / 600) + 1) * 600 = 600. That header supplies the
                ' next size, adds its group count to J, replaces the member totals, and the cursor
                ' skips its 88 bytes.
                If I Mod FldReply.PacketRepCount = 0 Then
                    NoColCount = (Int(NoColCount / I2) + 1) * I2
                    I2 = Utility.GetNumber(ReplyArr, NoColCount, 4) + 4
                    J = J + Utility.GetNumber(ReplyArr, NoColCount + FldReply.NoofGroup, 4)
                    tmpMemLimitLow = Utility.GetNumber(ReplyArr, NoColCount + FldReply.MemberTradingLimitLow, 4)
                    tmpMemLimitHigh = Utility.GetNumber(ReplyArr, NoColCount + FldReply.MemberTradingLimithigh, 4)
                    TotTradeLimitLow = (Val(tmpMemLimitHigh) * 10000000 + Val(tmpMemLimitLow)) / 10
                    tmpMemUsedLow = Utility.GetNumber(ReplyArr, NoColCount + FldReply.MemTradeLimitUsedLow, 4)
                    tmpMemUsedHigh = Utility.GetNumber(ReplyArr, NoColCount + FldReply.MemTradeLimitUsedhigh, 4)
                    TotAllowLimit = Math.Round((Val(tmpMemUsedHigh) * 10000000 + Val(tmpMemUsedLow)) / 10, 0)
                    NoColCount = NoColCount + FldReply.TotSize
                End If

            End If
        Next
        ' The default view is sorted by Group ID, as the grid is in Load.
        tmpTable.DefaultView.Sort = "GroupId Asc"

        ' The totals shown are those from the last header read.
        lblTotMTLimit.Text = Format$(TotTradeLimitLow, "###,###,###,##0.00")
        lblTotTradeLimit.Text = Format$(TotAllowLimit, "###,###,###,##0.00")
        Call ConfMainGrid()

        ' Both labels are recomputed by CalcTotLimit at the end of this method.
        lblTotAllowLimit.Text = Format$(Temp_AllowLimit, "###,###,###,##0.00")
        Temp_FreeLimit = Val(lblTotMTLimit.Text) - Val(lblTotAllowLimit.Text)
        lblTotFreeLimit.Text = Format$(Temp_FreeLimit, "###,###,###,##0.00")

        ' Every row goes through CalcRow so available and percentage cells follow its clamping
        ' rules.
        With MainGrid.Sheets(0)
            For I = 0 To .Rows.Count - 1
                Call CalcRow(I)
            Next
            Call CalcTotLimit()
        End With
    End Sub


    ''' <summary>
    ''' The message is fetched on every event, matching or not. Only type 1605 carrying the query
    ''' reply id as the 4-byte number at offset 24 ends the refresh wait; the update wait does not
    ''' look at this.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Int32) Handles UMSRouteObj.UMSArrived
        Dim SendBuffer() As Byte
        Dim tmpMsg As String = ""

        SendBuffer = UMSRouteObj.Fetch()
        If UMSType = 1605 And _
            Utility.GetNumber(SendBuffer, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Switches on the button text. In Change state it saves the current limit, rounded, into
    ''' LastTredLimit, then unlocks, highlights and focuses the cell for editing. In Submit state it
    ''' relocks the cell and repaints it white. EditModeOff and UpdateGRPDet call it in Submit state
    ''' to leave edit mode. It does nothing on an empty grid.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim RowInd As Integer

        With MainGrid
            If .Sheets(0).RowCount <= 0 Then
                Exit Sub
            End If
            RowInd = .Sheets(0).ActiveRowIndex
            If btnChange.Text = "C&hange" Then
                btnChange.Text = "Submit"
                ' This stored value is what ValidateTMLimit rolls back to, so it has to be
                ' captured before the user edits.
                LastTredLimit = Math.Round(.Sheets(0).Cells(RowInd, cMainGrid.TradeLimit).Value, 0)
                .Sheets(0).Cells(RowInd, cMainGrid.TradeLimit).Locked = False
                .Sheets(0).Cells(RowInd, cMainGrid.TradeLimit).BackColor = defBackColorEdit
                .Sheets(0).SetActiveCell(RowInd, cMainGrid.TradeLimit)
                MainGrid.Focus()

            ElseIf btnChange.Text = "Submit" Then
                btnChange.Text = "C&hange"
                .Sheets(0).Cells(RowInd, cMainGrid.TradeLimit).Locked = True
                .Sheets(0).Cells(RowInd, cMainGrid.TradeLimit).BackColor = System.Drawing.Color.White

            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes to TextBox1 one line per byte offset 0 to 106, showing the 4-byte number and 4-byte
    ''' text at that offset. The array must be at least 110 bytes long. No return value is assigned,
    ''' so it returns Nothing.
    ''' </summary>
    Function ABC2(ByVal tmp As Byte()) As Object
        Dim J As Integer
        Dim tmpVal As Integer
        Dim tmpVal1 As Integer
        Dim tmpVal2 As String
        TextBox1.Text = ""
        For J = 0 To 106
            tmpVal = Utility.GetNumber(tmp, J, 4)
            tmpVal1 = Utility.GetNumber(tmp, J, 4)
            tmpVal2 = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tmp, J, 4))
            TextBox1.Text &= "" & J.ToString & "  Integer " & tmpVal.ToString & "  Integer " & tmpVal1.ToString _
                & "  Integer " & tmpVal2 & vbCrLf

        Next
    End Function
    ''' <summary>
    ''' Sends the active row's new limit as a set request. It splits the value, adds the group
    ''' number, dispatches, and waits until a reply array appears in Tag or the form closes. Then it
    ''' shows the reply status and leaves edit mode. Change is disabled meanwhile so a second submit
    ''' cannot overlap.
    ''' </summary>
    Private Sub UpdateGRPDet()
        Dim tmpSendArr As Byte()
        Dim tmpReplyArr As Byte()
        Dim tmpNewBuffer As Byte()
        Dim tmpPackLen As Integer
        Dim tmpVitem1Int As Double, tmpVItem1 As Long
        Dim tmpVItem2 As Long
        btnChange.Enabled = False
        tmpSendArr = Utility.GetSendArr(SetPacketRequestId)

        ' The value is scaled to tenths and split, reversing FillGridData: 3250000 becomes
        ' 32500000, high = Int(32500000 / 10000000) = 3, and low = 32500000 - 30000000 = 2500000.
        tmpVitem1Int = MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.TradeLimit).Value * 10
        tmpVItem1 = Int(Val(tmpVitem1Int) / 10000000)
        tmpNewBuffer = Utility.GetInt2ByteArr(tmpVItem1)
        Array.Copy(tmpNewBuffer, 0, tmpSendArr, Init.cSendArrOffset + 4, 4)

        tmpVItem2 = Val(tmpVitem1Int) - Int(Val(tmpVitem1Int) / 10000000) * 10000000
        tmpNewBuffer = Utility.GetInt2ByteArr(tmpVItem2)
        Array.Copy(tmpNewBuffer, 0, tmpSendArr, Init.cSendArrOffset + 0, 4)

        ' The number is taken from the sixth character of the group text: "Group007" gives "007",
        ' which CInt turns into 7.
        tmpNewBuffer = Utility.GetInt2ByteArr(CInt(Mid(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.GroupId).Text.Trim, 6)))
        Array.Copy(tmpNewBuffer, 0, tmpSendArr, Init.cSendArrOffset + 8, 4)
        Tag = New Button
        tmpPackLen = MITAREN_MsgBridge.DispatchMsg(tmpSendArr, SetPacketRequestId, SetPacketReplyId, Me, True, True)
        If tmpPackLen = tmpSendArr.Length Then
            ' Unlike the refresh, this wait has no timer. It ends when a reply array is
            ' stored in Tag or when the form is closing.
            SetExitFlag = False
            Do Until Tag.GetType.IsArray OrElse SetExitFlag
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' Reached only when closing ended the wait. The reply node is removed and the method
            ' returns before the button toggle and re-enabling.
            If Not Tag.GetType.IsArray Then
                MITAREN_MsgBridge.RemoveMsgNode(SetPacketReplyId)
                Exit Sub
            End If
            tmpReplyArr = CType(Tag, Byte())
            Tag = Nothing
            MITAREN_MsgBridge.RemoveMsgNode(SetPacketReplyId)
            ' Only the status is shown; the grid keeps the locally edited value and is not
            ' reloaded.
            If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, tmpReplyArr) = eFBStatus.eFBStatus_Success Then
            End If
        Else
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Called while the button reads Submit, which turns it back to Change and relocks the
        ' cell.
        btnChange_Click(btnChange, New System.EventArgs)

        btnChange.Enabled = True

    End Sub
    ''' <summary>
    ''' Clears tmpTable, estimates the count of 66-byte records from the reply length, reads two
    ''' text fields per pass, and writes the last pair to TextBox1. For a 172-byte reply: Int(172 /
    ''' 86) + 1 = 3, then (172 - 60) / 66 ≈ 1.7, which rounds to 2 when stored in the Integer.
    ''' </summary>
    Private Sub FillUpdateGRPDet(ByRef tReplyArr() As Byte)
        Dim I As Integer
        Dim TotNoRecord As Integer
        Dim TotCol As Integer
        Dim I2 As Integer
        Dim TempColumn As New DataColumn
        Dim NoColCount As Integer
        Dim tmpGoupID As String = ""
        Dim tmpGroupLimit As String = ""
        tmpTable.Rows.Clear()
        NoColCount = 86
        TotNoRecord = Int(tReplyArr.GetLength(0) / NoColCount) + 1
        TotNoRecord = (tReplyArr.GetLength(0) - TotNoRecord * 20) / 66
        I2 = 20
        TextBox1.Text = ""
        For I = 1 To TotNoRecord

            tmpGoupID = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tReplyArr, I2 + SetFldReplyDet.TraderCode, SetFldReplyDet.TotSize - SetFldReplyDet.TraderCode))
            tmpGroupLimit = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tReplyArr, I2 + SetFldReplyDet.MemberCode, SetFldReplyDet.TraderCode - SetFldReplyDet.MemberCode))

        Next
        TextBox1.Text &= "" & tmpGoupID & "  String" & tmpGroupLimit
    End Sub

    ''' <summary>
    ''' Opens admin settings for the active row's group. The dialog gets the numeric id through Val
    ''' of the text from the sixth character ("Group012" gives 12), and its title shows the full
    ''' group text.
    ''' </summary>
    Private Sub btnAdminSett_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdminSett.Click

        Dim tmpAdminSetting As New frmAdminSettings
        Dim tmpActRow As Integer
        Dim tmpGoupID As String

        tmpActRow = MainGrid.Sheets(0).ActiveRowIndex
        tmpGoupID = MainGrid.Sheets(0).GetText(tmpActRow, cMainGrid.GroupId).ToString
        With tmpAdminSetting
            .GroupId = Val(Mid(tmpGoupID, 6))
            .Text = Trim("Admin Settings For :- " & tmpGoupID)

            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Ends only the refresh wait. Because refresh restarts the timer after each chunk, a tick
    ''' means no data has come for a full interval.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ExitFlag = True
    End Sub

    ''' <summary>
    ''' Refreshes as soon as the form is first shown, after Load has registered the route and built
    ''' the grid.
    ''' </summary>
    Private Sub frmGroupLimit_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnRefresh_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Checks the edited limit of the active row against LastTredLimit, the used amount and the
    ''' member's total limit. It returns False, after restoring the old value and showing why, when
    ''' the user declines a reduction or the value exceeds the member total.
    ''' </summary>
    Public Function ValidateTMLimit() As Boolean
        Dim LimitUsed As Decimal
        Dim TrdLimit As Decimal
        ValidateTMLimit = True
        TrdLimit = 0
        LimitUsed = 0

        With MainGrid.Sheets(0)
            TrdLimit = .Cells(.ActiveRowIndex, cMainGrid.TradeLimit).Value
            LimitUsed = Math.Round(.Cells(.ActiveRowIndex, cMainGrid.LimitUsed).Value, 0)
            ' A reduction prompts only when it falls below the amount already used. With an old
            ' limit of 1000000, used 800000 and new 600000, the user is asked; Yes keeps 600000
            ' and returns True.
            If TrdLimit < LastTredLimit Then
                If TrdLimit < LimitUsed Then
                    Dim Str As String
                    Str = "Limit Used [" & LimitUsed & "] is > Trading Limit [" & TrdLimit & "]." & vbCrLf
                    Str = Str & "All orders will be returned!!!" & vbCrLf
                    Str = Str & "Do you want to Reduced the Limit?"
                    If MsgBox(Str, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Caution") = MsgBoxResult.No Then
                        .Cells(.ActiveRowIndex, cMainGrid.TradeLimit).Value = LastTredLimit
                        Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Operation cancelled by user.")
                        ValidateTMLimit = False
                    End If
                End If
            ElseIf CDbl(TrdLimit) > Val(Replace(lblTotMTLimit.Text, ",", "")) Then
                ' A raised or unchanged value above the member total, read from lblTotMTLimit with
                ' commas removed, is rolled back. With a total of 4,000,000.00, entering 5000000
                ' is rejected.
                .Cells(.ActiveRowIndex, cMainGrid.TradeLimit).Value = LastTredLimit
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Group limit Higher than TM's limit.")
                ValidateTMLimit = False
            End If
        End With
    End Function
    ''' <summary>
    ''' Recalculates the available and percentage cells of one row from whole-number limit and used
    ''' values. Limit 1000 with used 250 gives 750 and 25; used 1200 gives 0 and the text "&gt;100";
    ''' a zero limit with zero used gives 0 and 0.
    ''' </summary>
    Function CalcRow(ByVal PassRowIndx As Integer)

        Dim TrdLimit As Decimal = 0
        Dim lmtUsed As Decimal = 0
        With MainGrid.Sheets(0)
            TrdLimit = Math.Round(.Cells(PassRowIndx, cMainGrid.TradeLimit).Value, 0)
            lmtUsed = Math.Round(.Cells(PassRowIndx, cMainGrid.LimitUsed).Value, 0)
            If lmtUsed > TrdLimit Then
                .Cells(PassRowIndx, cMainGrid.AvailableLimit).Value = 0
                .Cells(PassRowIndx, cMainGrid.LimitUsedPer).Text = ">100"
            Else
                .Cells(PassRowIndx, cMainGrid.AvailableLimit).Value = (TrdLimit - lmtUsed)
                If (TrdLimit) <> 0 Then
                    .Cells(PassRowIndx, cMainGrid.LimitUsedPer).Value = Math.Round((lmtUsed * 100 / TrdLimit), 3)
                Else
                    .Cells(PassRowIndx, cMainGrid.LimitUsedPer).Value = 0
                End If
            End If

        End With
    End Function
    ''' <summary>
    ''' Total allocated is the sum over rows of the larger of used (column 2) and limit (column 1),
    ''' rounded. Rows (limit 1000, used 250) and (limit 500, used 700) give 1000 + 700 = 1700. Free
    ''' is the member total, read from lblTotMTLimit without commas, minus that sum.
    ''' </summary>
    Function CalcTotLimit()
        Dim LmtLoop As Integer = 0
        Dim ToAllow As Decimal = 0
        With MainGrid.Sheets(0)
            For LmtLoop = 0 To .Rows.Count - 1
                ToAllow = ToAllow + IIf(.Cells(LmtLoop, 2).Value > .Cells(LmtLoop, 1).Value, Math.Round(.Cells(LmtLoop, 2).Value, 0), Math.Round(.Cells(LmtLoop, 1).Value, 0))
            Next
        End With
        lblTotAllowLimit.Text = Format$(ToAllow, "###,###,###,##0.00")
        lblTotFreeLimit.Text = Format$(Val(Replace(lblTotMTLimit.Text, ",", "")) - ToAllow, "###,###,###,##0.00")
    End Function
    Private Sub frmGroupLimit_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

    End Sub
    ''' <summary>
    ''' Applies the theme colors from clsCustColor to panels, labels, buttons and the grid skin, and
    ''' always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor

        LinkLabel1.ForeColor = clsCustColor.Label_ForeColor
        LinkLabel1.BackColor = clsCustColor.Label_BackColor

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        Panel5.BackColor = clsCustColor.MemberLimit_Panel_BackColor

        Label2.ForeColor = clsCustColor.Label_MemLimit_ForeColor
        Label2.BackColor = clsCustColor.Label_MemLimit_BackColor

        Label4.ForeColor = clsCustColor.Label_MemLimit_ForeColor
        Label4.BackColor = clsCustColor.Label_MemLimit_BackColor

        Label7.ForeColor = clsCustColor.Label_MemLimit_ForeColor
        Label7.BackColor = clsCustColor.Label_MemLimit_BackColor

        lblMemberCode.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblMemberCode.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        lblTotTradeLimit.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblTotTradeLimit.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        lblTotMTLimit.ForeColor = clsCustColor.Label_Res_MemLimit_ForeColor
        lblTotMTLimit.BackColor = clsCustColor.Label_Res_MemLimit_BackColor

        Panel4.BackColor = clsCustColor.RegularPanel_BackColor

        Label8.ForeColor = clsCustColor.Label_Heading_ForeColor
        Label8.BackColor = clsCustColor.Label_Heading_BackColor

        Panel6.BackColor = clsCustColor.ActionBar_BackColor

        Label12.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label12.BackColor = clsCustColor.Label_MTM_BackColor

        Label10.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label10.BackColor = clsCustColor.Label_MTM_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        btnAdminSett.ForeColor = clsCustColor.ActionButton_ForeColor
        btnAdminSett.BackColor = clsCustColor.ActionButton_BackColor

        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        btnChange.ForeColor = clsCustColor.ActionButton_ForeColor
        btnChange.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function


End Class
