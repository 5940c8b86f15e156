' Drives the MTM window. On load it builds the daily table from the cMainGrid enum, along with the
' expiry and group trade tables. When the form is shown it either asks the trading server for the
' member's trades or, for any other login, rebuilds the daily rows from DL_TRADES.dat. The server
' path sends a request, then spins with DoEvents until ExitFlag is set, either by UMSRouteObj
' seeing a 1605 that carries the current request code or by the form closing. SplitContainer1's
' Panel1Collapsed flag is shared state: btnDaily flips it between the daily and expiry views, and
' the Excel export reads it to choose which table and which first header to pass on.
Imports System.IO

Partial Public Class frmMTM
    Inherits System.Windows.Forms.Form

#Region " Exports MainGrid"
    ''' <summary>
    ''' Fills the export form with two things and then opens it modally: TempDt, which has one row
    ''' per output column plus a selection cell, and tmpPassTbl, the data whose columns those rows
    ''' name.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuExpToxlswithHD.Click
        Dim frmExpObj As New frmExport()
        Dim DGColumn As New DataColumn()
        Dim DRow As DataRow
        Dim RowIdx As Integer
        Dim TempDt As New DataTable()

        ' The default frmExport instance is used by class name throughout, so the dialog shown at
        ' the end is the one configured here.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        ' The unnamed first column holds the per-row selection value set to True further down;
        ' ColName holds the header text.
        DGColumn = New DataColumn()
        DGColumn.ColumnName = " "
        TempDt.Columns.Add(DGColumn)

        DGColumn = New DataColumn()
        DGColumn.ColumnName = "ColName"
        DGColumn.DataType = System.Type.GetType("System.String")
        DGColumn.MaxLength = 50
        TempDt.Columns.Add(DGColumn)

        DRow = TempDt.NewRow()
        ' The first header follows the visible view: TraderCd for the daily grid, or GroupId when
        ' Panel1 is collapsed and the expiry grid is showing.
        If SplitContainer1.Panel1Collapsed = False Then
            DRow("ColName") = "TraderCd"
        Else
            DRow("ColName") = "GroupId"
        End If
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "ClientCd"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Product"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Contract"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Buy Qty"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Buy Value"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "AvgBPrice"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Sell Qty"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Sell Value"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "AvgSPrice"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Net Qty"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Net Value"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Net Price"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "Mkt Price"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "MTMV POS"
        TempDt.Rows.Add(DRow)

        DRow = TempDt.NewRow()
        DRow("ColName") = "MTM G/L"
        TempDt.Rows.Add(DRow)

        ' Both branches work on a Copy, so removing columns never touches the tables bound to the
        ' grids.
        Dim tmpPassTbl As DataTable
        If SplitContainer1.Panel1Collapsed = False Then
            tmpPassTbl = tmpTable.Copy()
            ' Drops three daily columns that have no header row above; the remaining columns keep
            ' the cMainGrid enum order.
            tmpPassTbl.Columns.Remove("ClientType")
            tmpPassTbl.Columns.Remove("GroupId")
            tmpPassTbl.Columns.Remove("SeriesId")
        Else
            ' Removing these 8 of the 24 expiry columns leaves 16, from GroupId through MTMGL,
            ' which line up one-to-one and in order with the 16 header rows built above.
            tmpPassTbl = tmpTable_Exp.Copy()
            tmpPassTbl.Columns.Remove("PBuyQty")
            tmpPassTbl.Columns.Remove("PSellQty")
            tmpPassTbl.Columns.Remove("PCP")
            tmpPassTbl.Columns.Remove("TDBuyQty")
            tmpPassTbl.Columns.Remove("TDSellQty")
            tmpPassTbl.Columns.Remove("ClientType")
            tmpPassTbl.Columns.Remove("TraderCode")
            tmpPassTbl.Columns.Remove("SeriesId")
        End If
        With frmExport
            .ExpGrid.Sheets(0).DataSource = TempDt
            ' Every row's first cell is set True, so all listed columns start out selected.
            For RowIdx = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(RowIdx, 0).Value = True
            Next RowIdx
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpPassTbl
            ' Of the three format flags, only ExcelWithHDFlag is set to True.
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpPassTbl
        End With

        frmExport.ShowDialog()
    End Sub
#End Region

#Region "Button Click Events"
    ''' <summary>
    ''' Copies the active sheet's selection corners into pi as anchor and lead, not as minimum and
    ''' maximum, so a selection dragged upward or leftward gives a start greater than its end.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
        End With

        ' A closed form is disposed and cannot be shown again, so a fresh instance replaces it
        ' before use.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the daily table in cMainGrid order and binds it, builds the expiry and group trade
    ''' tables, and registers for the 1605 that ends each reply.
    ''' </summary>
    Private Sub frmMTM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call setFormPosition(Me)
        SetColor()

        ' Columns are added in enum value order and named after the members, so renaming a member
        ' renames its column and breaks the string lookups such as "BuyQty" and "MTMGL" used in
        ' this file.
        For Each iCol As cMainGrid In [Enum].GetValues(GetType(cMainGrid))
            Select Case iCol
                ' TotCols is skipped and adds no column.
                Case cMainGrid.TotCols
                Case cMainGrid.TraderCode, cMainGrid.ClientCode, cMainGrid.Product, cMainGrid.Series, cMainGrid.ClientType, cMainGrid.GroupId
                    tmpTable.Columns.Add(iCol.ToString, System.Type.GetType("System.String"))
                Case cMainGrid.BuyQty, cMainGrid.SellQty, cMainGrid.NetQty, cMainGrid.SeriesId
                    ' Quantities and SeriesId are Int32; every member not listed in the string or
                    ' integer cases falls through to Decimal.
                    tmpTable.Columns.Add(iCol.ToString, System.Type.GetType("System.Int32"))
                Case Else
                    tmpTable.Columns.Add(iCol.ToString, System.Type.GetType("System.Decimal"))
            End Select
        Next
        ' Both extra tables are built once here; building them again would fail, because a
        ' DataTable rejects a second column with the same name.
        CreateTmpTable_Exp()
        CreateTmpTable_DGT()

        ' The grid is bound through a DataView over tmpTable, so rows later cleared and added by
        ' ReadTradesFromFile show up without rebinding.
        tmpDataView = New DataView(tmpTable)
        MainGrid.Sheets(0).DataSource = tmpDataView
        ConfMainGrid()

        ' This registration must be in place before any query is sent, since the wait loop in
        ' QueryTMTrades ends only when this route raises UMSArrived for a 1605 or the form closes.
        UMSRouteObj.RegisterUMSType(1605)
        ' Adding the route to the bridge's register is what lets UMSArrived fire; FormClosing
        ' takes it back out.
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
    End Sub

    Private Sub frmMTM_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Ends a wait that is still pending before the form goes, and stops its messages.
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        Call getFormPosition(Me)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The member's own login asks the trading server for the member's trades (1458, answered by
    ''' 1558 in the FldReply / FldReplyDet layout) and works the MTM out of them.
    ''' </summary>
    Public Function QueryTMTrades() As Boolean
        ' CurrReq is set before sending so that a 1605 arriving for this request can be matched in
        ' UMSRouteObj_UMSArrived.
        Dim SendArr() As Byte = GetSendArr(eReqType.RQT_MEMBERTRADES)

        CurrReq = eRepType.RESP_MEMBERTRADES
        Me.Tag = New Button
        ' SocketRcvArr starts empty; if it is still empty after the wait, no reply data came back
        ' and the query is reported as processed with nothing shown.
        SocketRcvArr = New Byte(-1) {}
        ' A send counts as done only when DispatchMsg returns the full array length; any other
        ' count is shown as a transmission error.
        If MITAREN_MsgBridge.DispatchMsg(SendArr, eReqType.RQT_MEMBERTRADES, CurrReq, Me, False, True) = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get TM's Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            ' DoEvents keeps the window and its message handling alive until ExitFlag is set by
            ' the 1605 handler or by FormClosing; while waiting, any array found in Tag is swapped
            ' back to a Button.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then Me.Tag = New Button
                Application.DoEvents()
            End While
            ' The pending node for CurrReq is removed once the wait ends, whatever ended it.
            MITAREN_MsgBridge.RemoveMsgNode(CurrReq)
            If SocketRcvArr.Length = 0 Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get TM's Trades Query Processed!")
            ElseIf UpdateFBStatus(lblReplyImage, lblReplyText, SocketRcvArr) = eFBStatus.eFBStatus_Success Then
                ProssTMTrades_old(SocketRcvArr)
                ConfMainGrid()
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Returns True on every path, including a send error.
        Return True
    End Function

    Private Sub frmMTM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The member's own login asks the server; any other trader reads the local trade file
        ' instead.
        If MemberCd = TraderCd Then
            QueryTMTrades()
        Else
            ReadTradesFromFile()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds tmpTable from the pipe-separated lines of DL_TRADES.dat under PathStr. Lines are
    ''' read into memory first, then each trade is added into one row per client code, client type
    ''' and series. A second pass derives averages, net figures and MTM. If the file is missing, the
    ''' table is left as it was.
    ''' </summary>
    Public Function ReadTradesFromFile() As Boolean
        Dim newrw As DataRow
        Dim FilePath As String
        Dim objReader As StreamReader
        Dim tmpString As String
        Dim TmpRead As New ArrayList
        Dim TmpString1 As String
        Dim TmpSplit() As String
        Dim i, j, ValueFromSELDAREX, SELDAREXIdx As Integer
        Dim MTMFile As String = "DL_TRADES.dat"

        FilePath = PathStr & "\" & MTMFile
        j = 0
        If File.Exists(FilePath) Then
            objReader = New StreamReader(FilePath)
            ' Here j only counts lines read; it is reset to zero before the totals pass.
            tmpString = objReader.ReadLine
            Do Until tmpString Is Nothing
                TmpRead.Add(tmpString)
                tmpString = objReader.ReadLine()
                j = j + 1
            Loop
            objReader.Close()

            Dim tmpClientCode, tmpSeries, tmpClientType As String
            Dim tmpSeriesId As Integer
            Dim ContractExists As Boolean
            ' Clearing first makes each call recompute from the whole file rather than add onto
            ' earlier totals.
            tmpTable.Rows.Clear()

            'Read each record from dl_trades.dat file.
            'Store it into Temp tmpTable data table

            For ValueFromSELDAREX = 0 To TmpRead.Count - 1
                TmpString1 = TmpRead.Item(ValueFromSELDAREX).ToString
                ' Field positions used below are 0 for series id, 2 for quantity, 3 for price in
                ' hundredths, 8 for client code, 9 for client type and 10 for side, where B is buy
                ' and anything else is sell.
                TmpSplit = TmpString1.Split("|".ToCharArray)


                tmpClientCode = TmpSplit(8).ToString
                tmpClientType = TmpSplit(9).ToString
                ' Val of field 0 feeds both the series code lookup and the numeric id stored in
                ' SeriesId.
                tmpSeries = Utility.GetSeriesCode(Val(TmpSplit(0)))
                tmpSeriesId = Val(TmpSplit(0))
                ContractExists = False
                With tmpTable
                    For i = 0 To .Rows.Count - 1
                        ' TraderCode is always TraderCd in rows built here, so the key is in
                        ' effect client code, client type and series; because a row is added only
                        ' when none matches, at most one row can match.
                        If .Rows(i)("TraderCode") = TraderCd And .Rows(i)("ClientCode") = tmpClientCode And .Rows(i)("ClientType") = tmpClientType And .Rows(i)("Series") = tmpSeries Then
                            ContractExists = True
                            SELDAREXIdx = GetMWArrIdx(Val(TmpSplit(0)))
                            If TmpSplit(10).ToString = "B" Then
                                .Rows(i)("BuyQty") += Val(TmpSplit(2))
                                ' Value is quantity times price over 100 times the contract
                                ' multiplier: 10 at 12550 with multiplier 2 adds 10 × 125.5 × 2 =
                                ' 2510.
                                .Rows(i)("BuyValue") += (Val(TmpSplit(2)) * Val(TmpSplit(3)) / 100 * MWArr(SELDAREXIdx).Multiplier)
                            Else
                                .Rows(i)("SellQty") += Val(TmpSplit(2))
                                .Rows(i)("SellValue") += (Val(TmpSplit(2)) * Val(TmpSplit(3)) / 100 * MWArr(SELDAREXIdx).Multiplier)
                            End If
                        End If
                    Next
                End With
                ' A first trade for a key starts a new row with the traded side filled and every
                ' derived field at zero, ready for the totals pass.
                If ContractExists = False Then
                    SELDAREXIdx = GetMWArrIdx(Val(TmpSplit(0)))
                    newrw = tmpTable.NewRow
                    newrw("TraderCode") = TraderCd
                    newrw("MTMGL") = 0
                    newrw("ClientCode") = tmpClientCode
                    newrw("ClientType") = tmpClientType
                    ' A GroupId of 7 gives Group07.
                    newrw("GroupId") = "Group" & Format(GroupId, "00")
                    newrw("Product") = Utility.GetProductName(GetProductIdfromSeriesId(Val(TmpSplit(0))))
                    newrw("Series") = tmpSeries
                    newrw("SeriesId") = tmpSeriesId
                    newrw("NetQty") = 0
                    newrw("AvgBuyPrice") = 0
                    newrw("AvgSellPrice") = 0
                    newrw("NetValue") = 0
                    newrw("NetPrice") = 0
                    ' Market price comes from the last traded price in hundredths, so 12800
                    ' becomes 128.
                    newrw("MktPrice") = MWArr(SELDAREXIdx).LastTradePrice / 100
                    newrw("MTMVPOS") = 0
                    If TmpSplit(10).ToString = "B" Then
                        newrw("BuyQty") = Val(TmpSplit(2))
                        newrw("BuyValue") = Val(TmpSplit(2)) * Val(TmpSplit(3)) / 100 * MWArr(SELDAREXIdx).Multiplier
                        newrw("SellQty") = 0
                        newrw("SellValue") = 0
                    Else
                        newrw("BuyQty") = 0
                        newrw("BuyValue") = 0
                        newrw("SellQty") = Val(TmpSplit(2))
                        newrw("SellValue") = Val(TmpSplit(2)) * Val(TmpSplit(3)) / 100 * MWArr(SELDAREXIdx).Multiplier
                    End If
                    tmpTable.Rows.Add(newrw)
                End If
            Next

            'Sum up Qtys and Values
            With tmpTable
                j = 0
                Do Until j >= .Rows.Count
                    ' SeriesId is looked up again from the row's series code to reach its
                    ' multiplier.
                    tmpSeriesId = GetSeriesIdFromSeriesCode(.Rows(j).Item("Series"))
                    SELDAREXIdx = GetMWArrIdx(tmpSeriesId)
                    ' Averages divide value back by quantity times multiplier, so 2510 over 10 × 2
                    ' gives 125.5; a side with no quantity keeps its 0.
                    If .Rows(j).Item("BuyQty") <> 0 Then
                        .Rows(j).Item("AvgBuyPrice") = .Rows(j).Item("BuyValue") / (.Rows(j).Item("BuyQty") * MWArr(SELDAREXIdx).Multiplier)
                    End If
                    If .Rows(j).Item("SellQty") <> 0 Then
                        .Rows(j).Item("AvgSellPrice") = .Rows(j).Item("SellValue") / (.Rows(j).Item("SellQty") * MWArr(SELDAREXIdx).Multiplier)
                    End If
                    .Rows(j).Item("NetQty") = .Rows(j).Item("BuyQty") - .Rows(j).Item("SellQty")
                    ' NetValue is sell value minus buy value: buying 10 for 2510 and selling 4 at
                    ' 130 with multiplier 2 for 1040 gives net quantity 6 and net value -1470.
                    .Rows(j).Item("NetValue") = .Rows(j).Item("SellValue") - .Rows(j).Item("BuyValue")
                    If .Rows(j).Item("NetQty") <> 0 Then
                        ' NetPrice is the absolute value per open unit: 1470 over 6 × 2 gives
                        ' 122.5, while a flat position keeps 0.
                        .Rows(j).Item("NetPrice") = Math.Abs(.Rows(j).Item("NetValue") / (.Rows(j).Item("NetQty") * MWArr(SELDAREXIdx).Multiplier))
                    End If
                    ' The open quantity is valued at market price, so 6 × 128 × 2 = 1536.
                    .Rows(j).Item("MTMVPOS") = (.Rows(j).Item("NetQty") * .Rows(j).Item("MktPrice")) * MWArr(SELDAREXIdx).Multiplier
                    ' Adding the -1470 net value to the 1536 open value gives an MTM gain of 66.
                    .Rows(j).Item("MTMGL") = .Rows(j).Item("NetValue") + .Rows(j).Item("MTMVPOS")
                    j = j + 1
                Loop
            End With

            ' Grid set-up runs only after every row's totals are final.
            ConfMainGrid()
            objReader.Close()
        End If
        Return True
    End Function
#Region " Trade Reply receipt "

    ''' <summary>
    ''' Every arrival is fetched, so messages not meant for this request are drained too; only a
    ''' 1605 whose four bytes at offset 24 equal CurrReq ends the wait in QueryTMTrades.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmp_ba As Byte()

        tmp_ba = UMSRouteObj.Fetch()
        If UMSType = 1605 And GetNumber(tmp_ba, 24, 4) = CurrReq Then
            ExitFlag = True
        End If
    End Sub


#End Region
#Region " Show Expiry & Daily "
    ''' <summary>
    ''' Toggles between the daily and expiry views; the button text names the view it will switch
    ''' to, so &amp;Expiry means the daily view is currently showing.
    ''' </summary>
    Private Sub btnDaily_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDaily.Click
        llGrouping.Text = "Remove Grouping"
        ' Grouping is removed through the link's own handler before either view is switched, with
        ' the label text set first and no event args passed.
        llGrouping_LinkClicked(llGrouping, Nothing)
        If btnDaily.Text = "&Expiry" Then
            btnDaily.Text = "&Daily"
            ' Collapsing Panel1 shows Panel2 with the expiry grid; this same flag is what the
            ' Excel export checks.
            SplitContainer1.Panel1Collapsed = True
            ' The expiry grid is emptied, then set up and filled from scratch on every switch to
            ' it.
            MainGrid_Expiry.Sheets(0).RowCount = 0

            ' The button stays disabled while the expiry grid fills, so it cannot be clicked again
            ' mid-fill.
            btnDaily.Enabled = False
            ConfMainGrid_Expiry()
            FillMainGrid_Expiry()
            btnDaily.Enabled = True
            MainGrid_Expiry.Focus()
            MainGrid_Expiry.Sheets(0).ActiveColumnIndex = 2
        Else
            btnDaily.Text = "&Expiry"
            ' A SplitContainer collapses one panel at a time, so collapsing Panel2 brings Panel1
            ' back.
            SplitContainer1.Panel2Collapsed = True
        End If
    End Sub
#End Region
#Region " when double clicked on MainGrid_DayGrouptotal"
    ''' <summary>
    ''' Defines the 24 expiry columns. The Excel export drops eight of them by name and relies on
    ''' the rest staying in this order, so renaming or reordering columns here changes what it
    ''' writes.
    ''' </summary>
    Public Function CreateTmpTable_Exp() As Boolean

        Dim ColName As New DataColumn()
        ColName = New DataColumn()
        ColName.ColumnName = "TraderCode"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 10
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "GroupId"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 12
        tmpTable_Exp.Columns.Add(ColName)


        ColName = New DataColumn()
        ColName.ColumnName = "ClientCode"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 25
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "Product"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 100
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "Series"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 20
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "BuyQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "BuyValue"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "AvgBuyPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "SellQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "SellValue"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "AvgSellPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "NetQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "NetValue"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "NetPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "MktPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "MTMVPOS"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "MTMGL"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "PBuyQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "PSellQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "PCP"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "TDBuyQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "TDSellQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "ClientType"
        ColName.DataType = System.Type.GetType("System.String")
        ' With MaxLength 1, assigning a longer client type to this column raises an error.
        ColName.MaxLength = 1
        tmpTable_Exp.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "SeriesId"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_Exp.Columns.Add(ColName)

        Return True
    End Function
    ''' <summary>
    ''' Defines the group trade table with the same 24 columns as the expiry table, except that
    ''' GroupId sits just before SeriesId at the end rather than second, so any code reading it by
    ''' position must follow this order.
    ''' </summary>
    Public Function CreateTmpTable_DGT() As Boolean

        Dim ColName As New DataColumn()
        ColName = New DataColumn()
        ColName.ColumnName = "TraderCode"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 10
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "ClientCode"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 25
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "Product"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 100
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "Series"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 20
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "BuyQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "BuyValue"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "AvgBuyPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "SellQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "SellValue"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "AvgSellPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "NetQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "NetValue"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "NetPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "MktPrice"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "MTMVPOS"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "MTMGL"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "PBuyQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "PSellQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "PCP"
        ColName.DataType = System.Type.GetType("System.Decimal")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "TDBuyQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "TDSellQty"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "ClientType"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 1
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "GroupId"
        ColName.DataType = System.Type.GetType("System.String")
        ColName.MaxLength = 12
        tmpTable_DGT.Columns.Add(ColName)

        ColName = New DataColumn()
        ColName.ColumnName = "SeriesId"
        ColName.DataType = System.Type.GetType("System.Int32")
        tmpTable_DGT.Columns.Add(ColName)

        Return True
    End Function

#End Region

End Class
