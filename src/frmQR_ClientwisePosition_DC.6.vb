' Builds the square-off orders, position queries and file records for a clientwise position screen
' that has two grids, MainGrid for net positions and SpreadGrid for spreads. A square-off takes
' the active MainGrid row, prices it from market-watch depth through GetBestPrice, packs a 1201
' request, dispatches it through NIML_MsgBridge and waits for the reply. btnQrySel sends a
' position query for the selected group and client and fills the grid from the reply. Both wait
' loops use Me.Tag as a mailbox: it is set to a Button before dispatch, and the loop spins with
' Application.DoEvents until Me.Tag holds a byte array. The enums at the end give grid column
' indices and the byte offsets of the message layouts.
Imports System.Text
Partial Public Class frmQR_ClientwisePosition_DC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds 13 typed columns to tmpTableSpread, in the same order as the first 13 members of
    ''' cSpreadGrid. It must run once before FillSpreadTbl, because adding an existing column name
    ''' again throws DuplicateNameException. The MaxLength limits make longer strings fail when
    ''' FillSpreadTbl assigns them.
    ''' </summary>
    Public Function CreateSpreadTbl()
        Dim col As DataColumn = New DataColumn
        col = New DataColumn()
        col.ColumnName = "GroupId"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "ClientCode"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 30                          ' Clientcode Length
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "BadlaType"
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 10
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "NearMonthSeries"          ' Near Month Series
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 15
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "FarMonthSeries"           ' Far Month Series
        col.DataType = Type.GetType("System.String")
        col.MaxLength = 15
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "CurrSpreadQty"            ' Current Spread Quantity
        col.DataType = Type.GetType("System.Int32")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "CurrSpreadPrice"          ' Current Spread Price
        col.DataType = Type.GetType("System.Decimal")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "BestPriceQty"             ' Best Price Quantity (till which lot current Spread can be squared off)
        col.DataType = Type.GetType("System.Int32")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "BestPrice"                ' Best Spread Price (till which lot current Spread can be squared off)
        col.DataType = Type.GetType("System.Decimal")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "BestPriceProfit_Unit"     ' Best Spread Unit Price Profit (till which lot current Spread can be squared off)
        col.DataType = Type.GetType("System.Decimal")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "MaxQuantity"              ' Max Qty (till which lot current Spread can be squared off)
        col.DataType = Type.GetType("System.Int32")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "MaxQuantityPrice"         ' Max Qty Price (till which lot current Spread can be squared off)
        col.DataType = Type.GetType("System.Decimal")
        tmpTableSpread.Columns.Add(col)

        col = New DataColumn()
        col.ColumnName = "MaxQuantityProfit_Unit"   ' Max Qty Unit Price Profit (till which lot current Spread can be squared off)
        col.DataType = Type.GetType("System.Decimal")
        tmpTableSpread.Columns.Add(col)
    End Function
    Public Function FillSpreadTbl()
        Dim i As Integer
        Dim DataRow As DataRow
        ' Clear removes rows only, so the columns from CreateSpreadTbl stay and each call rebuilds
        ' the table from the grid.
        tmpTableSpread.Clear()

        With SpreadGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                DataRow = tmpTableSpread.NewRow()
                DataRow.Item("GroupId") = .Cells(i, cSpreadGrid.GroupId).Text
                DataRow.Item("ClientCode") = .Cells(i, cSpreadGrid.ClientCode).Text
                DataRow.Item("BadlaType") = .Cells(i, cSpreadGrid.BadlaType).Text
                DataRow.Item("NearMonthSeries") = .Cells(i, cSpreadGrid.NrMthSeriesCode).Text
                DataRow.Item("FarMonthSeries") = .Cells(i, cSpreadGrid.FrMthSeriesCode).Text
                ' Val reads the leading number of the cell text and gives 0 for empty or
                ' non-numeric text. For example, "" becomes 0 and "12abc" becomes 12, so numeric
                ' columns never receive DBNull.
                DataRow.Item("CurrSpreadQty") = Val(.Cells(i, cSpreadGrid.SpreadQty).Text)
                DataRow.Item("CurrSpreadPrice") = Val(.Cells(i, cSpreadGrid.SpreadPrice).Text)
                DataRow.Item("BestPriceQty") = Val(.Cells(i, cSpreadGrid.AvaQty).Text)
                DataRow.Item("BestPrice") = Val(.Cells(i, cSpreadGrid.AvaPrice).Text)
                DataRow.Item("BestPriceProfit_Unit") = Val(.Cells(i, cSpreadGrid.Profit).Text)
                DataRow.Item("MaxQuantity") = Val(.Cells(i, cSpreadGrid.MaxQty).Text)
                DataRow.Item("MaxQuantityPrice") = Val(.Cells(i, cSpreadGrid.MaxPrice).Text)
                DataRow.Item("MaxQuantityProfit_Unit") = Val(.Cells(i, cSpreadGrid.MaxProfit).Text)
                tmpTableSpread.Rows.Add(DataRow)
            Next
        End With
    End Function
    Private Sub ExportToMSExcelWithHeadersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExportToExcel(2)
    End Sub

    Private Sub ExportToXmlToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExportToExcel(3)
    End Sub
    Public Function SquareOffOrder(ByVal CurrRow As Integer, ByVal BestPriceFlag As Boolean) As Boolean
        Return True
    End Function
    Private Sub SquareOffOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SquareOffOrderToolStripMenuItem.Click
        Dim CurrRow As Integer
        With MainGrid.Sheets(0)
            CurrRow = .ActiveRowIndex
            ' An ActiveRowIndex of -1 means no row is selected, so nothing is squared off.
            If CurrRow = -1 Then Exit Sub
            Call SquareOffOrder(CurrRow, True)
        End With
    End Sub

    Private Sub SquareOffOrderToolStripMenuItem_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim CurrRow As Integer
        With MainGrid.Sheets(0)
            CurrRow = .ActiveRowIndex
            If CurrRow = -1 Then Exit Sub

            ' Only a row with a non-zero net quantity produces an order. A flat position leaves
            ' the handler silently.
            If .Cells(CurrRow, cMainGrid.NetQuantity).Value <> 0 Then
                ' Field offsets below are relative to cSendArrOffset: series id +0, quantity +4,
                ' price +8, disclosed quantity +12, two-byte fields at +16 and +18, 16 spaces at
                ' +20, client code +36 (12 bytes), time code +48 (3 bytes), then single bytes from
                ' +51.
                Dim SenderArr() As Byte = Utility.GetSendArr(1201)
                Dim tmparr() As Byte
                Dim ReplyArr() As Byte
                Dim ReplyLen As Integer
                Dim OrderPrice As Integer
                tmparr = Utility.GetInt2ByteArr(.Cells(CurrRow, cMainGrid.SeriesId).Value)
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 0, 4) ' Series Id

                ' The order quantity is the absolute net quantity, so a net of -5 sends 5. The
                ' direction goes into the byte at +54 instead.
                tmparr = Utility.GetInt2ByteArr(Math.Abs(.Cells(CurrRow, cMainGrid.NetQuantity).Value))
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 4, 4) ' Quantity

                ' GetBestPrice returns a Decimal, which is narrowed here to the Integer
                ' OrderPrice. A result of 0 means no opposite depth and stops the order at the
                ' check further down.
                OrderPrice = GetBestPrice(.Cells(CurrRow, cMainGrid.NetQuantity).Value, .Cells(CurrRow, cMainGrid.SeriesId).Value)
                ' Negative prices are encoded with BitConverter.GetBytes (machine byte order),
                ' while zero and positive prices go through Utility.GetInt2ByteArr. SaveToFile
                ' reads this field back with GetNumberBoth.
                If OrderPrice < 0 Then
                    tmparr = BitConverter.GetBytes(OrderPrice)
                Else
                    tmparr = Utility.GetInt2ByteArr(OrderPrice)
                End If
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 8, 4) ' Order Price

                ' The disclosed quantity is set to the full order quantity, so nothing is hidden.
                tmparr = Utility.GetInt2ByteArr(Math.Abs(.Cells(CurrRow, cMainGrid.NetQuantity).Value))
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 12, 4) ' Disclose Quantity

                tmparr = Utility.GetShort2ByteArrBE(0)
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 16, 2) ' Stop Loss Trigger

                tmparr = Utility.GetShort2ByteArrBE(1)
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 18, 2)  ' Order Sub Type (Order Stop Loss Flag)

                tmparr = System.Text.Encoding.UTF8.GetBytes(Space(16))
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 20, 16)

                ' The comparison ignores case. "OWN" is sent as lowercase "own" plus 9 NUL bytes,
                ' which makes 12 bytes. Any other code is trimmed and right-padded with NULs to
                ' 12, so "C123" becomes 4 characters and 8 NULs. A trimmed code longer than 12
                ' characters makes Space receive a negative count, which throws.
                Select Case .Cells(CurrRow, cMainGrid.ClientCode).Text.ToUpper
                    Case "OWN"
                        tmparr = Encoding.UTF8.GetBytes("own" & Space(9).Replace(" ", Chr(0)))
                    Case Else
                        tmparr = Encoding.UTF8.GetBytes(Trim(.Cells(CurrRow, cMainGrid.ClientCode).Text) & Space(12 - Trim(.Cells(CurrRow, cMainGrid.ClientCode).Text).Length).Replace(" ", Chr(0)))
                End Select
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 36, 12) ' ClientCode

                tmparr = System.Text.Encoding.UTF8.GetBytes("GFD")
                System.Array.Copy(tmparr, 0, SenderArr, cSendArrOffset + 48, 3) ' Time Code

                SenderArr(cSendArrOffset + 51) = 0

                SenderArr(cSendArrOffset + 53) = 80

                ' The sign of the net quantity picks the code at +54. A positive (long) position
                ' gets 83; zero or negative gets 66. This matches GetBestPrice, which prices
                ' positive quantities against the buy side.
                If .Cells(CurrRow, cMainGrid.NetQuantity).Value > 0 Then
                    SenderArr(cSendArrOffset + 54) = 83
                Else
                    SenderArr(cSendArrOffset + 54) = 66
                End If

                SenderArr(cSendArrOffset + 55) = 78
                SenderArr(cSendArrOffset + 56) = 78

                ' A zero price means GetBestPrice found no non-zero price in the opposite depth,
                ' so no request is dispatched.
                If OrderPrice <> 0 Then
                    ' The request is appended to PostUMSFetchArr before dispatch, and the reply is
                    ' appended the same way once it arrives.
                    Start.PostUMSFetchArr.CQ_Append(SenderArr, SenderArr.GetLength(0))

                    ' The Button is only a non-array placeholder. The wait loop below watches for
                    ' Me.Tag to turn into a byte array.
                    Me.Tag = New System.Windows.Forms.Button
                    lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
                    lblReplyText.ForeColor = Color.Blue
                    ' DispatchMsg returns a length. Only a value equal to the request length
                    ' counts as sent; anything else reports a transmission error.
                    ReplyLen = NIML_MsgBridge.DispatchMsg(SenderArr, 1201, 1301, Me, True, True)
                    DecryptSendArr(SenderArr)
                    If ReplyLen = SenderArr.Length Then
                        lblReplyText.Text = "Add PFRC Order Request Sent!, Waiting for Reply ...."
                        ExitFlag = False
                        ' The loop exits only once Me.Tag holds an array. Application.DoEvents
                        ' keeps the form responsive while it spins.
                        While ExitFlag = False
                            ExitFlag = Me.Tag.GetType.IsArray
                            Application.DoEvents()
                        End While
                        ReplyArr = CType(Me.Tag, Byte())
                        Me.Tag = Nothing
                        ' A Nothing reply is neither logged nor used for a status update.
                        If ReplyArr Is Nothing = False Then
                            Start.PostUMSFetchArr.CQ_Append(ReplyArr, ReplyArr.GetLength(0))
                            If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                            End If
                        End If
                    Else
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                Else
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch")
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Appends one pipe-separated line per order and then has Start reread the pending-order file.
    ''' ClientType "I" writes 13 fields to DL_PEND_INST_ORD.dat, and any other value writes 13
    ''' fields to DL_PEND_ORD.dat. Request fields come from the same offsets
    ''' SquareOffOrderToolStripMenuItem_Click1 fills. Reply fields come from fixed positions: order
    ''' number 72 (16 bytes), time 88 (8 bytes) and buy/sell 96 (1 byte), so ReplyArr must be at
    ''' least 97 bytes or GetString throws.
    ''' </summary>
    Public Function SaveToFile(ByVal SenderArr() As Byte, ByRef ReplyArr() As Byte, ByVal ClientType As String, ByVal OrdType As String)
        Dim str As String
        Dim DummyInt As Integer
        If ClientType = "I" Then
            Dim strOutput As String

            DummyInt = 0
            strOutput = GetNumber(SenderArr, cSendArrOffset + 0, 4).ToString & "|"  ' Series Id
            strOutput = strOutput & GetNumber(SenderArr, cSendArrOffset + 4, 4).ToString & "|"  ' Quantity
            strOutput = strOutput & GetNumberBoth(SenderArr, cSendArrOffset + 8, 4).ToString & "|"   ' Order Price
            strOutput = strOutput & "0" & "|"           ' Day Order Filled Quantity
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 48, 3)) & "|"      'Time Code
            strOutput = strOutput & GetNumber(SenderArr, cSendArrOffset + 18, 2).ToString & "|"  ' Order Sub Type
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 54, 1)) & "|"     ' Order Action
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 96, 1)) & "|"  ' Buy Sell indicator
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 72, 16)) & "|"  ' Order Number
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 36, 12)) & "|"   ' Client Code

            ' Mid is 1-based, so characters 12 to 19 of GetTimeStr's text form the order time.
            strOutput = strOutput & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8) & "|" ' Order Time

            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 53, 1)) & "|"   ' OnLine
            ' The last field of the institutional record is characters 1 to 10 of the same time
            ' text.
            strOutput = strOutput & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 1, 10)
            strOutput = strOutput & ControlChars.CrLf

            ' The third argument True appends to the file, so each call adds a line rather than
            ' replacing the file.
            My.Computer.FileSystem.WriteAllText(SELDAREX.Init.PathStr & "\DL_PEND_INST_ORD.dat", strOutput, True)
        Else
            Dim strOutput As String
            strOutput = ""
            strOutput = GetNumber(SenderArr, SELDAREX.cSendArrOffset + 0, 4).ToString & "|"  ' Series Id
            strOutput = strOutput & GetNumber(SenderArr, SELDAREX.cSendArrOffset + 4, 4).ToString & "|"  ' Quantity
            strOutput = strOutput & GetNumber(SenderArr, SELDAREX.cSendArrOffset + 4, 4).ToString & "|"  ' Order Id
            strOutput = strOutput & GetNumberBoth(SenderArr, SELDAREX.cSendArrOffset + 8, 4).ToString & "|"  ' Order Price
            strOutput = strOutput & GetNumber(SenderArr, SELDAREX.cSendArrOffset + 18, 2).ToString & "|"  ' Order Sub Type
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, SELDAREX.cSendArrOffset + 54, 1)) & "|"     ' Order Action
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, SELDAREX.cSendArrOffset + 53, 1)) & "|"     ' Series Type
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 72, 16)) & "|"  ' Order Number

            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, SELDAREX.cSendArrOffset + 48, 3)) & "|"      'Time Code
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, SELDAREX.cSendArrOffset + 36, 12)) & "|"   ' Client Code
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, SELDAREX.cSendArrOffset + 52, 1)) & "|"  'Completed Indicator
            strOutput = strOutput & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 96, 1)) & "|"  'Buy Sell Indicator
            strOutput = strOutput & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8)
            strOutput = strOutput & ControlChars.CrLf

            My.Computer.FileSystem.WriteAllText(SELDAREX.Init.PathStr & "\DL_PEND_ORD.dat", strOutput, True)
        End If

        Start.ReReadPendOrdFile()
    End Function
    Public Function GetBestPrice(ByVal Qty As Integer, ByVal SeriesId As Integer) As Decimal
        Dim PQty As Integer
        Dim MWArrIdx As Integer
        Dim PrIdx As Integer
        GetBestPrice = 0
        PQty = 0

        MWArrIdx = Utility.GetMWArrIdx(SeriesId)

        ' A positive quantity is a long position squared off by selling, so it is priced against
        ' the buy levels.
        If Qty > 0 Then
            'Sell Order
            For PrIdx = 0 To 4
                With MWArr(MWArrIdx)
                    PQty = PQty + .BBOArr(PrIdx).BuyQty
                    If .BBOArr(PrIdx).BuyPrice <> 0 Then GetBestPrice = .BBOArr(PrIdx).BuyPrice
                    If PQty >= Qty Then Exit For
                End With
            Next
        Else
            'Buy Order
            For PrIdx = 0 To 4
                With MWArr(MWArrIdx)
                    PQty = PQty + .BBOArr(PrIdx).SellQty
                    If .BBOArr(PrIdx).SellPrice <> 0 Then GetBestPrice = .BBOArr(PrIdx).SellPrice
                    ' The quantity is negative on this side, so its absolute value is compared. A
                    ' Qty of 0 also lands here and stops at level 0, because PQty >= 0 holds at
                    ' once.
                    If PQty >= Math.Abs(Qty) Then Exit For
                End With
            Next
        End If
    End Function
    Private Sub btnSquareOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSquareOff.Click
        ' The toolbar button reuses the menu handler, so both paths square off the active MainGrid
        ' row with the best-price flag set.
        Call SquareOffOrderToolStripMenuItem_Click(SquareOffOrderToolStripMenuItem, New System.EventArgs)
    End Sub
    Private Sub btnQrySel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQrySel.Click
        ' The expected reply id is recorded in CurrReq before the query is built.
        CurrReq = PacketReplyId

        Dim SenderArr() As Byte
        Dim tmpArr() As Byte
        Dim RcvArr() As Byte
        Dim ReplyStatus As Boolean

        Dim i As Integer

        Dim CurrRow As Integer
        Dim GroupId As String
        Dim ClientCd As String
        Dim GroupType As String

        CurrRow = MainGrid.Sheets(0).ActiveRowIndex

        If MainGrid.Sheets(0).RowCount > 0 Then
            ' Columns 1 and 0 are read by literal index; they equal cMainGrid.ClientCode and
            ' cMainGrid.GroupId.
            ClientCd = MainGrid.Sheets(0).Cells(CurrRow, 1).Text
            GroupId = MainGrid.Sheets(0).Cells(CurrRow, 0).Text
        Else
            Exit Sub
        End If

        If GroupId.Trim.Length = 0 Then Exit Sub

        ' Query, select and close are disabled while waiting and are re-enabled at the end on
        ' every path that reaches this point.
        btnQuery.Enabled = False
        btnQrySel.Enabled = False
        btnClose.Enabled = False

        SenderArr = Utility.GetSendArr(PacketRequestId)

        ' The group "ALL" is sent as four 255 bytes at +0 instead of a group number.
        If GroupId = "ALL" Then
            tmpArr = Utility.GetInt2ByteArr(0)

            tmpArr(0) = 255
            tmpArr(1) = 255
            tmpArr(2) = 255
            tmpArr(3) = 255

            System.Array.Copy(tmpArr, 0, SenderArr, cSendArrOffset + 0, 4)

        Else
            ' IndexOf is 0-based and Mid is 1-based, so "+2" starts just after the first "p". For
            ' example, "Grp12" gives IndexOf 2, then Mid from 4 gives "12", so the group is 12.
            ' Without a "p", IndexOf returns -1 and the whole text is parsed, so a non-numeric id
            ' yields 0.
            tmpArr = Utility.GetInt2ByteArr(CInt(Val(Mid(GroupId, GroupId.IndexOf("p") + 2))))
            System.Array.Copy(tmpArr, 0, SenderArr, cSendArrOffset + 0, 4)
        End If

        ' The client type goes at +4: "O" for the member's own account, "N" for any other client.
        GroupType = IIf(Trim(ClientCd).ToUpper = "OWN", "O", "N")
        SenderArr(cSendArrOffset + 4) = Asc(Trim(GroupType))

        tmpArr = System.Text.Encoding.UTF8.GetBytes(MemberCd)
        ' The member code starts at +5 and has room up to the client code at +12.
        System.Array.Copy(tmpArr, 0, SenderArr, cSendArrOffset + 5, MemberCd.Length)

        ' The client code uses the same trim and NUL-pad to 12 bytes as the order packet,
        ' including the failure for codes longer than 12.
        tmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(ClientCd) & Space(12 - Trim(ClientCd).Length).Replace(" ", Chr(0)))
        System.Array.Copy(tmpArr, 0, SenderArr, cSendArrOffset + 12, 12)              ' Client Code

        Me.Tag = New System.Windows.Forms.Button
        ' SocketRcvArr is emptied before dispatch, because after the wait loop the reply is taken
        ' from it rather than from the chunks gathered in RcvArr.
        SocketRcvArr = New Byte() {}

        i = NIML_MsgBridge.DispatchMsg(SenderArr, PacketRequestId, PacketReplyId, Me, False, True)

        If i = SenderArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            ' Timer1 runs while waiting. It is stopped whenever a chunk arrives and restarted
            ' after the chunk is stored.
            Timer1.Start()

            ExitFlag = False
            ReplyStatus = False

            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    Timer1.Stop()
                    tmpArr = CType(Me.Tag, Byte())
                    Me.Tag = New System.Windows.Forms.Button

                    ' The first chunk sizes RcvArr, and later chunks are appended after the
                    ' existing bytes. For example, chunks of 40 and then 32 bytes give 72.
                    If ReplyStatus = False Then
                        ReDim Preserve RcvArr(tmpArr.GetLength(0) - 1)
                        Array.Copy(tmpArr, 0, RcvArr, 0, tmpArr.GetLength(0))
                    Else
                        ReDim Preserve RcvArr(RcvArr.GetLength(0) + tmpArr.GetLength(0) - 1)
                        Array.Copy(tmpArr, 0, RcvArr, RcvArr.GetLength(0) - tmpArr.GetLength(0), tmpArr.GetLength(0))
                    End If
                    ReplyStatus = True
                    ' Inside this method the loop ends only when exactly 72 bytes
                    ' (FldReply.TotSize) have been gathered.
                    If RcvArr.GetLength(0) = 72 Then ExitFlag = True
                    Timer1.Start()
                End If
                Application.DoEvents()
            End While
            Timer1.Stop()
            RcvArr = SocketRcvArr
            ' An empty SocketRcvArr means no reply data. This is reported as a processed query
            ' rather than as an error.
            ReplyStatus = IIf(RcvArr.Length = 0, False, True)
            ' The reply id is unregistered from the message bridge once waiting is over.
            NIML_MsgBridge.RemoveMsgNode(PacketReplyId)

            If ReplyStatus = True Then
                ' The grid is refilled and reconfigured only when the reply status is success.
                If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then

                    FillGridData(RcvArr)
                    Call ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnQuery.Enabled = True
        btnQrySel.Enabled = True
        btnClose.Enabled = True

    End Sub
    Private Sub SquareOffMaxQuantityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SquareOffMaxQuantityToolStripMenuItem.Click
        Dim CurrRow As Integer
        With MainGrid.Sheets(0)
            CurrRow = .ActiveRowIndex
            If CurrRow = -1 Then Exit Sub
            ' Same as the best-price square-off, but passes False for the best-price flag.
            Call SquareOffOrder(CurrRow, False)
        End With
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' MainGrid takes precedence when both grids are visible. The matching Conf routine
        ' reapplies the grid layout after grouping changes.
        If MainGrid.Visible = True Then
            Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
            ConfMainGrid()
        ElseIf SpreadGrid.Visible = True Then
            Utility.SetGrouping(llGrouping, SpreadGrid, lblGroupingPolicy, cbGroupingPolicy)
            ConfSpreadGrid()
        End If
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        If MainGrid.Visible = True Then
            Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
        ElseIf SpreadGrid.Visible = True Then
            Utility.ApplyGroupingPolicy(SpreadGrid, cbGroupingPolicy)
        End If
    End Sub

    ''' <summary>
    ''' Applies the clsCustColor theme to the panels, labels, link labels, action buttons, reply
    ''' text and both grids. It always returns True.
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
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        llGrouping.ForeColor = clsCustColor.Link_ForeColor
        llGrouping.BackColor = clsCustColor.Link_BackColor
        llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
        llGrouping.LinkColor = clsCustColor.Link_LinkColor
        llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        LinkLabel1.BackColor = clsCustColor.Link_BackColor
        LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnSquareOff.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSquareOff.BackColor = clsCustColor.ActionButton_BackColor
        btnQrySel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnQrySel.BackColor = clsCustColor.ActionButton_BackColor
        btnQuery.ForeColor = clsCustColor.ActionButton_ForeColor
        btnQuery.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Call clsCustColor.SetGridSkin(MainGrid)
        Call clsCustColor.SetGridSkin(SpreadGrid)

        Return True

    End Function

    ''' <summary>
    ''' Column indices of MainGrid. TotCols is last, so it equals the number of columns (11).
    ''' </summary>
    Public Enum cMainGrid
        GroupId
        ClientCode
        Symbol
        AssetCode
        TotBuyQuantity
        BuyQuantity
        TotSellQuantity
        SellQuantity
        NetQuantity
        SeriesId
        RemQty

        TotCols
    End Enum
    ''' <summary>
    ''' Column indices of SpreadGrid (16 columns). FillSpreadTbl copies the first 13; the three
    ''' series-id columns are not copied into tmpTableSpread.
    ''' </summary>
    Public Enum cSpreadGrid
        GroupId
        ClientCode
        BadlaType
        NrMthSeriesCode
        FrMthSeriesCode
        SpreadQty
        SpreadPrice
        AvaQty
        AvaPrice
        Profit
        MaxQty
        MaxPrice
        MaxProfit
        NrMthSeriesId
        FrMthSeriesId
        SpreadSeriesId

        TotCols
    End Enum
    ''' <summary>
    ''' Byte offsets in a reply header. TotSize 72 is the header length that btnQrySel's wait loop
    ''' checks for.
    ''' </summary>
    Public Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        PrCount = 68
        TotSize = 72
        PacketRepCount = 15
    End Enum
    ''' <summary>
    ''' Offsets within one 28-byte position record: four 4-byte fields followed by a 12-byte client
    ''' code (16 + 12 = 28).
    ''' </summary>
    Public Enum FldReplyDet
        SeriesId = 0
        SellQty = 4
        BuyQty = 8
        GroupId = 12
        ClientCode = 16
        TotSize = 28
    End Enum
#Region "GetPosition_DC_Enums"


    ''' <summary>
    ''' ClientType is derived from ClientCd plus its length, which is 70 + 4 = 74.
    ''' </summary>
    Public Enum eClientOpenPosReq
        ClientCd = 70
        ClientType = ClientCd + ClientCd_Len
        ClientCd_Len = 4
        ClientType_Len = 1
    End Enum
    Public Enum ClientListReqest
        MsgId = 1487
        MsgType = 4
        MsgTag = 8
        GroupId = 12
        MemCode = 16
        Filler = 23
        TotSize = 24
    End Enum
    ''' <summary>
    ''' The reply id 1587 is the request id 1487 plus 100, the same gap as between 1201 and 1301 in
    ''' the order path.
    ''' </summary>
    Public Enum ClientListReply
        MsgId = 1587
        MsgType = FldReply.MsgType
        MsgTag = FldReply.MsgTag
        RepCode = FldReply.RepCode
        RepText = FldReply.RepText
        MemberCode = 52
        TraderCode = 59
        NoofRec = 70
        TotSize = 72
        PacketRepCount = 36
    End Enum
    ''' <summary>
    ''' Each client-list record is just a 12-byte client code.
    ''' </summary>
    Public Enum ClientListDet
        ClientCode = 0
        TotSize = 12
    End Enum


    ''' <summary>
    ''' A 2-byte record count sits at 230, and TotalLen covers only that count.
    ''' </summary>
    Public Enum eClientOpenPos_DCReply
        ClientOpenPosDetCount = 230
        ClientOpenPosDetCount_Len = 2
        TotalLen = ClientOpenPosDetCount_Len
    End Enum
    ''' <summary>
    ''' Offsets of the first record follow the count field: ContractId 232, TotSellQty 236, SellQty
    ''' 240, TotBuyQty 244, BuyQty 248, ClientCd 252 and ClientType 277. TotalLen is 5 × 4 + 25 + 1
    ''' = 46.
    ''' </summary>
    Public Enum eClientOpenPos_DCReplyDet
        ContractId = eClientOpenPos_DCReply.ClientOpenPosDetCount + eClientOpenPos_DCReply.ClientOpenPosDetCount_Len
        TotSellQty = ContractId + ContractId_Len
        SellQty = TotSellQty + TotSellQty_Len
        TotBuyQty = SellQty + SellQty_Len
        BuyQty = TotBuyQty + TotBuyQty_Len
        ClientCd = BuyQty + BuyQty_Len
        ClientType = ClientCd + ClientCd_Len

        ContractId_Len = 4
        TotSellQty_Len = 4
        SellQty_Len = 4
        TotBuyQty_Len = 4
        BuyQty_Len = 4
        ClientCd_Len = 25
        ClientType_Len = 1

        TotalLen = ContractId_Len + TotSellQty_Len + SellQty_Len + TotBuyQty_Len + BuyQty_Len + ClientCd_Len + ClientType_Len
    End Enum

#End Region

End Class
