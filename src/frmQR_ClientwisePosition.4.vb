' Queries a server for clientwise positions and shows them in a sortable, searchable grid with
' export options. btnQuery_Click sends the request and pumps the message loop, collecting chunks
' that appear in Me.Tag, until ExitFlag is set. It then hands the received bytes to FillGridData,
' which decodes fixed-size records into tmpTable and binds a sorted DataView to MainGrid. tmpTable
' is the shared store: the export handlers copy it or pass it to frmExport, and the key handlers
' run type-ahead searches against it. MnuMark_Click runs CreateExportTable before handing
' tblExport to the export form, so the exported rows match the current grid contents.
Partial Public Class frmQR_ClientwisePosition
    Inherits System.Windows.Forms.Form

    'Event Handlers 
    'UMSRouteObj.UMSArrived

    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        ' Decodes 50-byte position records into tmpTable, taking series details from SeriesArr,
        ' and rebinds the grid.
        Dim Counter As Integer
        Dim TotalRows As Integer
        Dim PacketNo As Integer
        Dim Idx As Integer
        Dim MWStartIdx As Integer
        Dim ColNameVar As New DataColumn
        Dim NewRow As DataRow
        Dim TmpValue As Integer
        Dim LTPPrice As Integer
        Dim tempidx As Integer

        ' Clearing first means each query replaces the previous result rather than adding to it.
        tmpTable.Rows.Clear()

        ' The value returned by GetDLRows_New drives the loop as the number of 50-byte records to
        ' decode.
        TotalRows = GetDLRows_New(ReplyArr, 230)

        Idx = 72

        For Counter = 1 To TotalRows
            ' Records are 50 bytes, nine per packet, and each packet starts RepPacketSize_New
            ' bytes after the previous one. Example: Counter 9 gives PacketNo 0 and Idx 400, the
            ' ninth slot; Counter 10 gives PacketNo 1 and Idx RepPacketSize_New, the first slot of
            ' the second packet.
            PacketNo = Int((Counter - 1) / 9)
            Idx = PacketNo * RepPacketSize_New + ((Counter - PacketNo * 9 - 1) * 50)
            ' The series id is the 4-byte number at offset 232; it is stored in SeriesId and used
            ' to find the series metadata.
            TmpValue = GetNumber(ReplyArr, Idx + 232, 4)
            ' IdxSeriesArr is a form-level field, so after the loop it still holds the index for
            ' the last decoded record; every SeriesArr lookup below uses it.
            IdxSeriesArr = FindSeriesArrIndex(TmpValue)
            NewRow = tmpTable.NewRow
            ' GroupId is always empty for rows built here, so the GroupId sort key has no effect
            ' on their order.
            NewRow("GroupId") = ""
            ' The client code is a 25-byte field at offset 252, trimmed of padding.
            NewRow("ClientCode") = System.Text.Encoding.UTF8.GetString(ReplyArr, (Idx + 252), 25).Trim
            NewRow("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
            NewRow("ProductCode") = Utility.GetProductName(SeriesArr(IdxSeriesArr).ProdId)
            NewRow("AssetCode") = Utility.GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
            NewRow("Maturity") = SeriesArr(IdxSeriesArr).SeriesExpDate
            ' Call/put and strike apply only to product type CO; other rows leave these columns
            ' unset. Strike is held in hundredths, so 12550 is shown as 125.50.
            If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                NewRow("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                NewRow("StrikePrice") = Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
            End If
            ' Quantity fields are 4-byte numbers: 236 total sell, 240 sell, 244 total buy, 248
            ' buy, 278 blocked.
            NewRow("TotBuyQuantity") = GetNumber(ReplyArr, Idx + 244, 4)
            NewRow("TotSellQuantity") = GetNumber(ReplyArr, Idx + 236, 4)
            NewRow("BuyQuantity") = GetNumber(ReplyArr, Idx + 248, 4)
            NewRow("SellQuantity") = GetNumber(ReplyArr, Idx + 240, 4)
            ' Net is total buy minus total sell, and RemQty is its magnitude: total buy 150 and
            ' total sell 200 give NetQuantity -50 and RemQty 50.
            tempidx = Val(NewRow("TotBuyQuantity")) - Val(NewRow("TotSellQuantity"))
            NewRow("NetQuantity") = tempidx
            NewRow("BlockedQty") = GetNumber(ReplyArr, Idx + 278, 4)
            NewRow("RemQty") = Math.Abs(tempidx)
            NewRow("SeriesId") = TmpValue
            'Show rows for which total buy-quantity <> 0 OR total sell-qty <> 0.
            If NewRow("TotBuyQuantity") <> 0 Or NewRow("TotSellQuantity") <> 0 Then
                tmpTable.Rows.Add(NewRow)
            End If
        Next
        Try
            ' A new DataView is built each time, so the grid is rebound to the refreshed table
            ' sorted by GroupId, ClientCode, AssetCode, SeriesId.
            tmpDataView = New DataView(tmpTable)
            tmpDataView.Sort = "GroupId,ClientCode,AssetCode,SeriesId"
            Me.MainGrid.Sheets(0).DataSource = tmpDataView
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FillGridData_old(ByRef ReplyArr() As Byte)
        ' Decodes a different layout: 28-byte records starting at offset 72, fifteen per packet.
        ' Series details are looked up per field through helper functions instead of SeriesArr.
        Dim Counter As Integer
        Dim TotalRows As Integer
        Dim Idx As Integer
        Dim MWStartIdx As Integer
        Dim ColNameVar As New DataColumn
        Dim NewRow As DataRow
        Dim TmpValue As Integer
        Dim LTPPrice As Integer


        tmpTable.Rows.Clear()

        ' The row count comes from GetDLRows, given offset 68 of the reply.
        TotalRows = GetDLRows(ReplyArr, 68)

        Idx = 72

        For Counter = 1 To TotalRows

            LTPPrice = 0

            ' Record layout: +0 series id, +4 sell quantity, +8 buy quantity, +12 group number,
            ' +16 a 12-byte client code.
            TmpValue = GetNumber(ReplyArr, Idx + 0, 4)
            NewRow = tmpTable.NewRow
            ' The group number is zero-padded to two digits, so 5 becomes Group05.
            NewRow("GroupId") = "Group" & Format(GetNumber(ReplyArr, Idx + 12, 4), "00")
            NewRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Idx + 16, 12))
            NewRow("Symbol") = GetSeriesCode(GetNumber(ReplyArr, Idx + 0, 4))
            NewRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, Idx + 0, 4)))
            NewRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, Idx + 0, 4)))
            NewRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, Idx + 0, 4))
            If GetProductType(GetNumber(ReplyArr, Idx + 0, 4)) = "CO" Then
                NewRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, Idx + 0, 4)) = "C", "Call", "Put")
                NewRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, Idx + 0, 4)) / 100, "#0.00")
            End If
            NewRow("BuyQuantity") = GetNumber(ReplyArr, Idx + 8, 4)
            NewRow("SellQuantity") = GetNumber(ReplyArr, Idx + 4, 4)
            ' In this layout, net uses the buy and sell quantities directly, since no totals are
            ' read.
            Dim tempidx As Integer = Val(NewRow("BuyQuantity")) - Val(NewRow("SellQuantity"))
            NewRow("NetQuantity") = tempidx
            NewRow("RemQty") = Math.Abs(tempidx)
            NewRow("SeriesId") = GetNumber(ReplyArr, Idx + 0, 4)

            Dim stkstruct As Integer = GetMWArrIdx(Val(NewRow("SeriesId")))

            'Show rows for which buy-quantity <> 0 OR sell-qty <> 0.
            If NewRow("BuyQuantity") <> 0 Or NewRow("SellQuantity") <> 0 Then
                ' The extra lookups run only for rows that will be kept; each is given the series
                ' id and the row to fill.
                GetAvaQty_AvaPrice(TmpValue, NewRow)
                GetMaxQty_MaxPrice(TmpValue, NewRow)
                tmpTable.Rows.Add(NewRow)
            End If
            ' Moves to the next 28-byte record. After every fifteenth record it jumps to the next
            ' packet, whose data begins 72 bytes in. Example: after Counter 15, Idx becomes
            ' RepPacketSize + 72; after Counter 30, it becomes 2 * RepPacketSize + 72.
            Idx = Idx + 28
            If Counter Mod 15 = 0 Then

                Idx = (Counter / 15) * RepPacketSize + 72
            End If
        Next
        Try
            tmpDataView = New DataView(tmpTable)
            tmpDataView.Sort = "GroupId,ClientCode,AssetCode,SeriesId"
            Me.MainGrid.Sheets(0).DataSource = tmpDataView
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs when UMSRouteObj reports a message. A type 1605 message whose 4-byte value at offset 24
    ''' equals CurrReq sets ExitFlag, which ends the wait loop in btnQuery_Click.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ErrStr As String = ""
        Dim ReceivedArr() As Byte

        ReceivedArr = UMSRouteObj.Fetch

        If UMSType = 1605 And GetNumber(ReceivedArr, 24, 4) = CurrReq Then
            ExitFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Sends the clientwise position request and stays in a DoEvents loop until ExitFlag is set. It
    ''' then fills or clears the grid according to the status of the reply.
    ''' </summary>
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        Dim SendArr() As Byte
        Dim BytesSent As Integer
        Dim ReplyArr() As Byte
        Dim AllReplyArr() As Byte
        Dim MsgReceivedFlag As Boolean
        GridFillFlag = True
        ' UMSRouteObj_UMSArrived compares incoming messages with CurrReq to recognise the end of
        ' this query's reply.
        CurrReq = PacketReplyId
        Dim StrClient As String = ""
        Dim StrGroup As String = ""
        Dim Dummy() As Byte
        Dim OptSelect As String = "N"
        ' The buttons stay disabled while DoEvents runs the message loop, so they cannot be
        ' clicked again in the middle of a request. They are re-enabled at the end on every path.
        btnQuery.Enabled = False
        btnQrySel.Enabled = False
        btnClose.Enabled = False

        SendArr = Utility.GetSendArr_New(PacketRequestId)
        Dummy = System.Text.Encoding.UTF8.GetBytes(Trim(StrClient) & Space(25 - Trim(StrClient).Length))
        Array.Copy(Dummy, 0, SendArr, 70, 4)

        ' Offset 74 of the request carries the option character, here N.
        SendArr(74) = Asc(Trim(OptSelect))

        ' Me.Tag holds a Button as an empty marker, and Me is passed to DispatchMsg. A reply is
        ' detected when Tag is replaced with a byte array.
        Me.Tag = New Button()


        ' Init.SocketRcvArr is emptied before sending because its length after the loop decides
        ' whether any reply arrived.
        Init.SocketRcvArr = New Byte() {}

        ' The send counts as successful only when DispatchMsg returns the full request length;
        ' anything else is reported as a transmission error.
        BytesSent = MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        If BytesSent = SendArr.Length Then
            Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            Me.Timer1.Start()
            ExitFlag = False
            MsgReceivedFlag = False
            ' Each pass handles at most one chunk from Me.Tag, puts the marker back, and pumps
            ' events so the arrival handlers and the timer can run. The timer is stopped while a
            ' chunk is processed and restarted afterwards.
            While ExitFlag = False
                If Me.Tag.GetType().IsArray Then
                    Me.Timer1.Stop()
                    ReplyArr = CType(Me.Tag, System.Byte())
                    Me.Tag = New Button()
                    If Not MsgReceivedFlag Then
                        ' The first chunk sizes the buffer to itself; later chunks grow it and
                        ' append at the end. Example: a 100-byte chunk followed by a 60-byte chunk
                        ' gives a 160-byte buffer, with the second chunk copied from index 100.
                        ReDim Preserve AllReplyArr(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, AllReplyArr, 0, ReplyArr.GetLength(0))
                    Else
                        ReDim Preserve AllReplyArr(AllReplyArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, AllReplyArr, AllReplyArr.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    MsgReceivedFlag = True
                    ' A collected buffer of exactly 72 bytes also ends the wait.
                    If AllReplyArr.GetLength(0) = 72 Then ExitFlag = True
                    Me.Timer1.Start()
                End If
                Application.DoEvents()
            End While
            Me.Timer1.Stop()
            ' From here on the bytes used are those in Init.SocketRcvArr, which replace the buffer
            ' collected in the loop; an empty array means no reply arrived.
            AllReplyArr = Init.SocketRcvArr
            MsgReceivedFlag = CType(IIf(AllReplyArr.Length = 0, False, True), Boolean)
            ' RemoveMsgNode is called for PacketReplyId once waiting ends, whether or not data
            ' came back.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If MsgReceivedFlag Then
                ' UpdateFBStatus derives a status from the reply array and shows it. Only a
                ' success status decodes rows; any other status rebinds the grid to an emptied
                ' table with the same sort.
                If Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, AllReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(AllReplyArr)
                    ConfMainGrid()
                Else
                    tmpTable.Rows.Clear()
                    tmpDataView = New DataView(tmpTable)
                    tmpDataView.Sort = "GroupId,ClientCode,AssetCode,SeriesId"
                    Me.MainGrid.Sheets(0).DataSource = tmpDataView
                    ConfMainGrid()
                End If
            Else
                ' When no reply bytes arrived at all, the query is shown as processed and the grid
                ' is left as it was.
                Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If
        Else
            Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnQuery.Enabled = True
        btnQrySel.Enabled = True
        btnClose.Enabled = True
        ' GridFillFlag covers the whole query and is cleared only after the buttons are restored.
        GridFillFlag = False


    End Sub

    ''' <summary>
    ''' Rebuilds tblExport from scratch with display column names and copies every tmpTable row into
    ''' it; it always returns True. Rows are copied in tmpTable insertion order, not the sorted
    ''' order shown in the grid, and GroupId, RemQty and SeriesId are not exported.
    ''' </summary>
    Function CreateExportTable() As Boolean


        tblExport = New DataTable
        Dim NewRow As DataRow
        Dim ColNameVar As DataColumn

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "ClientCode"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 25
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Symbol"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 40
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Product Code"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 20
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Underlying Code"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 20
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Maturity"
        ' Maturity is typed DateTime, so the value copied in from SeriesExpDate is converted to a
        ' date on assignment.
        ColNameVar.DataType = System.Type.GetType("System.DateTime")
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Call/Put"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 10
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Strike Price"
        ' Strike Price stays a string because FillGridData stores it already formatted to two
        ' decimals.
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 12
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Total Buy Quantity"
        ColNameVar.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Today's Buy Quantity"
        ColNameVar.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Total Sell Quantity"
        ColNameVar.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Today's Sell Quantity"
        ColNameVar.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Net Quantity"
        ColNameVar.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "Blocked Quantity"
        ColNameVar.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(ColNameVar)

        For Each rowtmp As DataRow In tmpTable.Rows
            NewRow = tblExport.NewRow
            NewRow("ClientCode") = rowtmp("ClientCode")
            NewRow("Symbol") = rowtmp("Symbol")
            NewRow("Product Code") = rowtmp("ProductCode")
            NewRow("Underlying Code") = rowtmp("AssetCode")
            NewRow("Maturity") = rowtmp("Maturity")
            NewRow("Call/Put") = rowtmp("CallPut")
            NewRow("Strike Price") = rowtmp("StrikePrice")
            ' The total columns map from TotBuyQuantity and TotSellQuantity, and the today's
            ' columns from BuyQuantity and SellQuantity.
            NewRow("Total Buy Quantity") = rowtmp("TotBuyQuantity")
            NewRow("Today's Buy Quantity") = rowtmp("BuyQuantity")
            NewRow("Total Sell Quantity") = rowtmp("TotSellQuantity")
            NewRow("Today's Sell Quantity") = rowtmp("SellQuantity")
            NewRow("Net Quantity") = rowtmp("NetQuantity")
            NewRow("Blocked Quantity") = rowtmp("BlockedQty")
            tblExport.Rows.Add(NewRow)
        Next
        Return True

    End Function

    ''' <summary>
    ''' Shared handler for all six export menu items. sender is passed on to SetExportFlagTrue
    ''' together with the header and data tables. CreateExportTable runs first, so tblExport holds
    ''' the current rows.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frmExportObj As New frmExport
        Dim ColNameVar As New DataColumn
        Dim NewRow As DataRow
        Dim tblHdr As New DataTable
        Dim tblBody As New DataTable

        CreateExportTable()

        ' The header table has a blank-named first column and a ColName column. Its thirteen rows
        ' repeat tblExport's column names in the same order.
        ColNameVar = New DataColumn
        ColNameVar.ColumnName = " "
        tblHdr.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "ColName"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 50
        tblHdr.Columns.Add(ColNameVar)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "ClientCode"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Symbol"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Product Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Underlying Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Maturity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Call/Put"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Strike Price"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Total Buy Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Today's Buy Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Total Sell Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Today's Sell Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Net Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Blocked Quantity"
        tblHdr.Rows.Add(NewRow)

        SetExportFlagTrue(sender, FormName, tblHdr, tblExport)
        ' ShowDialog is called on the default frmExport instance and blocks until that form
        ' closes.
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Prepares the default frmExport instance for Excel-with-headers export: a fifteen-name header
    ''' list, every header row ticked, tmpTable as the data, and ExcelWithHDFlag as the only format
    ''' flag set.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmExportObj As New frmExport
        Dim ColNameVar As New DataColumn
        Dim NewRow As DataRow
        Dim tblHdr As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = " "
        tblHdr.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "ColName"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 50
        tblHdr.Columns.Add(ColNameVar)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Group Id"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Client Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Symbol"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Product Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Underlying Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Maturity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Call/Put"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Strike Price"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Buy Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Sell Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Net Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Best Price Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Best Price"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Max Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Max Quantity Price"
        tblHdr.Rows.Add(NewRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tblHdr
            Dim iCntr As Integer
            ' The ticks are set after the DataSource assignment because the sheet's rows exist
            ' only once tblHdr is bound. Column 0 is the blank-named column.
            For iCntr = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(iCntr, 0).Value = True
            Next


            .PassEntryName = FormName


            ' The form's own tmpTable object is passed, so the export sees its internal column
            ' names such as GroupId and TotBuyQuantity.
            .NewExpGrid.Sheets(0).DataSource = tmpTable

            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same setup as the Excel-with-headers handler; it differs only in the status text and in
    ''' setting XMLFlag instead of ExcelWithHDFlag.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmExportObj As New frmExport
        Dim ColNameVar As New DataColumn
        Dim NewRow As DataRow
        Dim tblHdr As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = " "
        tblHdr.Columns.Add(ColNameVar)

        ColNameVar = New DataColumn
        ColNameVar.ColumnName = "ColName"
        ColNameVar.DataType = System.Type.GetType("System.String")
        ColNameVar.MaxLength = 50
        tblHdr.Columns.Add(ColNameVar)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Group Id"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Client Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Symbol"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Product Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Underlying Code"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Maturity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Call/Put"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Strike Price"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Buy Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Sell Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Net Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Best Price Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Best Price"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Max Quantity"
        tblHdr.Rows.Add(NewRow)

        NewRow = tblHdr.NewRow
        NewRow("ColName") = "Max Quantity Price"
        tblHdr.Rows.Add(NewRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tblHdr
            Dim iCntr As Integer
            For iCntr = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(iCntr, 0).Value = True
            Next


            .PassEntryName = FormName


            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable

            .ExcelFlag = False

            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = Me.tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet. Because = binds tighter than
    ''' And, this tests Control and KeyCode = F together.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search on the active column. lblSearch holds the typed prefix, which
    ''' MainGrid_LeaveCell clears when the column changes. The active grid column index is used as a
    ''' tmpTable column index, so the grid's column order must match the table's.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim ActRow As Integer
        Dim ActCol As Integer
        Dim dRows() As DataRow
        Dim ColName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            Case ControlChars.Back
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    ' Backspace drops one character and searches again. If that empties the text,
                    ' the pattern becomes '*' and the lowest value in the column is selected.
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then
                        ' Quotes are doubled and wildcards and brackets wrapped in [] so that typed
                        ' text stays a literal prefix. The first match in ascending order is then
                        ' located in the grid.
                        dRows = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")
                        If dRows.Length > 0 Then
                            ' The grid is searched in the active column, from row 0 to the last
                            ' row, for the whole matched value; ActRow receives the row found.
                            Me.MainGrid.Search(0, CStr(dRows(0).Item(ColName)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                            MainGrid.Sheets(0).ActiveRowIndex = ActRow
                        End If
                    Else
                        ' Non-string columns skip the DataTable and search the grid directly with
                        ' the typed text.
                        Me.MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                        If ActRow = -1 Then Exit Sub Else MainGrid.Sheets(0).ActiveRowIndex = ActRow
                    End If
                End If
            Case Else
                ' A new character is kept only if some row still matches; otherwise it is removed
                ' again, so lblSearch never holds a prefix without a match. Example: with codes
                ' AB01 and AC02, typing A then B selects AB01, and a following Z finds nothing and
                ' is dropped.
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(ColName).DataType.Name = "String" Then
                    dRows = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")
                    If dRows.Length > 0 Then
                        Me.MainGrid.Search(0, CStr(dRows(0).Item(ColName)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                        MainGrid.Sheets(0).ActiveRowIndex = ActRow
                    Else
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    Me.MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                    If ActRow <> -1 Then MainGrid.Sheets(0).ActiveRowIndex = ActRow Else lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                End If
        End Select
    End Sub

    ' Doubles single quotes and wraps LIKE wildcard and bracket characters so they match literally.
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        ' Example: 50%'s becomes 50[%]''s, which the LIKE filter then treats as that literal text.
        For Each c As Char In value
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' The prefix belongs to one column, so it resets only when the new cell is in a different
        ' column; moving between rows keeps it.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' The link text doubles as the toggle state, switching auto-filter on or off for every
        ' column of the active sheet.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            Me.MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            Me.MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub
    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Key presses are forwarded to FindItemHelpString with the original sender and arguments.
        FindItemHelpString(sender, e)
    End Sub
End Class
