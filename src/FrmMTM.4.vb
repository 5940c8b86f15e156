' Builds the expiry mark-to-market view by combining previous positions from the server with the
' current trades, then binds the result to MainGrid_Expiry. FillMainGrid_Expiry clears
' tmpTable_Exp and calls DownloadClntPos twice. Each call sends query 1461, waits for reply 1561,
' and hands the reply to FillGridData, which adds rows carrying previous quantities and close
' prices. Trades are then summed into those rows, either from the MainGrid sheet or from
' tmpTable_DGT after DownloadGroupTrade runs query 1469. Both downloads share Me.Tag,
' SocketRcvArr, ExitFlag and Timer1, so only one wait can run at a time.
Partial Public Class frmMTM
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True on every path; download results are shown only through the reply label. Rows in
    ''' tmpTable_Exp are keyed by GroupId, ClientType, ClientCode and SeriesId, and each merge stops
    ''' at the first matching row.
    ''' </summary>
    Function FillMainGrid_Expiry() As Boolean
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' This routine initially calls functions to get Client,
        ' Group Trades position for All clients. This routine
        ' then updates the Grid with these trades quantity, value, avg price
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim I As Integer
        Dim CRow As DataRow
        Dim NRow As DataRow
        Dim FoundIt As Boolean
        Dim MWArrIdx As Integer

        Dim TmpTrader As String
        Dim TmpTradMem As String


        ' The trader and trading member ids come from the test pair or the live pair, depending on
        ' ServerType. When the two ids are equal, trades are read from MainGrid; otherwise they
        ' come from the group trade download.
        TmpTrader = IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trade_Id, Def_Trade_Id)
        TmpTradMem = IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trad_Mem_Id, Def_Trad_Mem_Id)

        ' Clearing first matters because the downloads and the merge only add rows; without it, a
        ' second call would double every quantity.
        tmpTable_Exp.Rows.Clear()

        ' The OWN query runs before the ALL query. Each call appends rows tagged with the client
        ' type letter passed here.
        DownloadClntPos("OWN", "O")
        DownloadClntPos("ALL", "N")

        If TmpTrader = TmpTradMem Then
            Dim Sh As FarPoint.Win.Spread.SheetView

            Sh = MainGrid.Sheets(0)
            For I = 0 To Sh.RowCount - 1
                FoundIt = False
                ' Position rows start with trade quantities and values of zero, so adding the
                ' sheet's figures here puts today's trades onto the matching position row.
                For Each CRow In tmpTable_Exp.Rows
                    If (Sh.Cells(I, 17).Text = CRow("GroupId")) And _
                        (Sh.Cells(I, 16).Text = CRow("ClientType")) And _
                        (Sh.Cells(I, 1).Text = CRow("ClientCode")) And _
                        (Sh.Cells(I, 18).Text = CRow("SeriesId")) Then
                        FoundIt = True
                        ' Sheet columns 4, 5, 7 and 8 supply buy quantity, buy value, sell
                        ' quantity and sell value; columns 17, 16, 1 and 18 supply the key fields.
                        CRow("BuyQty") = CRow("BuyQty") + Sh.Cells(I, 4).Value
                        CRow("BuyValue") = CRow("BuyValue") + Sh.Cells(I, 5).Value
                        CRow("SellQty") = CRow("SellQty") + Sh.Cells(I, 7).Value
                        CRow("SellValue") = CRow("SellValue") + Sh.Cells(I, 8).Value
                        Exit For
                    End If
                Next

                ' A trade with no matching position gets a new row whose previous quantities and
                ' close price are zero. Its NetQty stays DBNull, so the calculation loop below
                ' still processes it.
                If Not FoundIt Then
                    NRow = tmpTable_Exp.NewRow
                    NRow("TraderCode") = Sh.Cells(I, 0).Text
                    NRow("GroupId") = Sh.Cells(I, 17).Text
                    NRow("ClientCode") = Sh.Cells(I, 1).Text
                    NRow("ClientType") = Sh.Cells(I, 16).Text
                    NRow("Product") = Sh.Cells(I, 2).Text
                    NRow("Series") = Sh.Cells(I, 3).Text
                    NRow("SeriesId") = Sh.Cells(I, 18).Text
                    NRow("BuyQty") = Sh.Cells(I, 4).Value
                    NRow("BuyValue") = Sh.Cells(I, 5).Value
                    NRow("SellQty") = Sh.Cells(I, 7).Value
                    NRow("SellValue") = Sh.Cells(I, 8).Value
                    NRow("PBuyQty") = 0
                    NRow("PSellQty") = 0
                    NRow("PCP") = 0
                    tmpTable_Exp.Rows.Add(NRow)
                End If
            Next
            Sh = Nothing
        Else
            ' DownloadGroupTrade clears and refills tmpTable_DGT, which is read right after it
            ' returns; the same key comparison and summing apply to its rows.
            DownloadGroupTrade()
            With tmpTable_DGT
                For I = 0 To .Rows.Count - 1
                    FoundIt = False
                    For Each CRow In tmpTable_Exp.Rows
                        If (.Rows(I)("GroupId") = CRow("GroupId")) And _
                            (.Rows(I)("ClientType") = CRow("ClientType")) And _
                            (.Rows(I)("ClientCode") = CRow("ClientCode")) And _
                            (.Rows(I)("SeriesId") = CRow("SeriesId")) Then
                            FoundIt = True
                            CRow("BuyQty") = CRow("BuyQty") + .Rows(I)("BuyQty")
                            CRow("BuyValue") = CRow("BuyValue") + .Rows(I)("BuyValue")
                            CRow("SellQty") = CRow("SellQty") + .Rows(I)("SellQty")
                            CRow("SellValue") = CRow("SellValue") + .Rows(I)("SellValue")
                            Exit For
                        End If
                    Next

                    If Not FoundIt Then
                        NRow = tmpTable_Exp.NewRow
                        NRow("TraderCode") = .Rows(I)("TraderCode")
                        NRow("GroupId") = .Rows(I)("GroupId")
                        NRow("ClientCode") = .Rows(I)("ClientCode")
                        NRow("ClientType") = .Rows(I)("ClientType")
                        NRow("Product") = .Rows(I)("Product")
                        NRow("Series") = .Rows(I)("Series")
                        NRow("SeriesId") = .Rows(I)("SeriesId")
                        NRow("BuyQty") = .Rows(I)("BuyQty")
                        NRow("BuyValue") = .Rows(I)("BuyValue")
                        NRow("SellQty") = .Rows(I)("SellQty")
                        NRow("SellValue") = .Rows(I)("SellValue")
                        NRow("PBuyQty") = 0
                        NRow("PSellQty") = 0
                        NRow("PCP") = 0
                        tmpTable_Exp.Rows.Add(NRow)
                    End If

                Next
            End With
        End If

        ' Only rows whose NetQty is still DBNull are computed. A row whose series has no market
        ' watch entry (index -1) keeps its raw sums. For each computed row, quantities switch to
        ' the previous quantities, and values are shifted by the difference priced at the close.
        For Each CRow In tmpTable_Exp.Rows
            If IsDBNull(CRow("NetQty")) Then
                MWArrIdx = GetMWArrIdx(Val(CRow("SeriesId")))
                If Not MWArrIdx = -1 Then
                    ' Market watch prices are stored in hundredths, hence the division by 100;
                    ' FillGridData uses the same scale for PCP.
                    CRow("MktPrice") = Init.MWArr(MWArrIdx).LastTradePrice / 100
                    I = CRow("BuyQty")
                    CRow("BuyQty") = CRow("PBuyQty")
                    CRow("BuyValue") = CRow("BuyValue") + ((CRow("PBuyQty") - I) * CRow("PCP") * Init.MWArr(MWArrIdx).Multiplier)
                    ' The average falls back to 0 when either the quantity or the multiplier is
                    ' zero, which avoids dividing by zero.
                    If (CRow("BuyQty") <> 0) And (Init.MWArr(MWArrIdx).Multiplier <> 0) Then
                        CRow("AvgBuyPrice") = CRow("BuyValue") / (CRow("BuyQty") * Init.MWArr(MWArrIdx).Multiplier)
                    Else
                        CRow("AvgBuyPrice") = 0
                    End If

                    I = CRow("SellQty")
                    CRow("SellQty") = CRow("PSellQty")
                    CRow("SellValue") = CRow("SellValue") + ((CRow("PSellQty") - I) * CRow("PCP") * Init.MWArr(MWArrIdx).Multiplier)
                    If (CRow("SellQty") <> 0) And (Init.MWArr(MWArrIdx).Multiplier <> 0) Then
                        CRow("AvgSellPrice") = CRow("SellValue") / (CRow("SellQty") * Init.MWArr(MWArrIdx).Multiplier)
                    Else
                        CRow("AvgSellPrice") = 0
                    End If

                    ' NetValue is sells minus buys, the cash flow of the position; adding the
                    ' marked value of the net quantity gives the gain or loss. Example: NetQty 4,
                    ' NetValue -4400, MktPrice 1150 and Multiplier 1 give MTMVPOS 4600 and MTMGL
                    ' 200.
                    CRow("NetQty") = CRow("BuyQty") - CRow("SellQty")
                    CRow("NetValue") = CRow("SellValue") - CRow("BuyValue")
                    If (CRow("NetQty") <> 0) And (Init.MWArr(MWArrIdx).Multiplier <> 0) Then
                        CRow("NetPrice") = Math.Abs(CRow("NetValue") / (CRow("NetQty") * Init.MWArr(MWArrIdx).Multiplier))
                    Else
                        CRow("NetPrice") = 0
                    End If

                    CRow("MTMVPOS") = CRow("MktPrice") * CRow("NetQty") * Init.MWArr(MWArrIdx).Multiplier
                    CRow("MTMGL") = CRow("NetValue") + CRow("MTMVPOS")
                End If
            End If
        Next

        ' A fresh DataView is bound on each call, ordered by group, client type, client, product
        ' and series id.
        tmpDataView_Exp = New DataView(tmpTable_Exp)
        tmpDataView_Exp.Sort = "GroupId,ClientType,ClientCode,Product,SeriesId"
        MainGrid_Expiry.Sheets(0).DataSource = tmpDataView_Exp

        MainGrid_Expiry.Sheets(0).SetColumnAllowAutoSort(-1, True)

        ConfMainGrid_Expiry()

        Return True
    End Function

    ''' <summary>
    ''' Sends query 1461 for one client code and client type, then blocks while pumping UI messages
    ''' until the 1561 reply wait ends; it returns True whatever happens.
    ''' </summary>
    Function DownloadClntPos(ByVal tClientCode As String, ByVal tClientType As String) As Boolean
        '''''''''''''''''''''''''''''''''''''''''''''
        ' Input: GrpId, ClientType, ClientCode, 
        '        TraderCode, TMCode
        ' Output: Clientwise positions for a ClientType/  
        '         GrpId / ClientCode
        ' Query Message - 1461
        '''''''''''''''''''''''''''''''''''''''''''''
        Dim RetResp() As Byte
        Dim tempBytes() As Byte

        Dim NumBytes As Integer
        Dim ReplyArr() As Byte
        Dim ArrInitialized As Boolean
        Dim tClientCodeS As String
        Dim tGroupS As String
        Dim tClientTypeS As String

        Dim TmpTrader As String
        Dim TmpTradMem As String


        TmpTrader = IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trade_Id, Def_Trade_Id)
        TmpTradMem = IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trad_Mem_Id, Def_Trad_Mem_Id)

        ' CurrReq ends up as 1561, the reply id this query waits for.
        CurrReq = PacketReplyId
        tClientCodeS = tClientCode

        ' The payload after cSendArrOffset is laid out as: bytes 0-3 group, byte 4 client type,
        ' bytes 5-11 member code, bytes 12-23 client code. The group bytes are all 255 when trader
        ' and trading member match; otherwise they hold GroupId.
        If TmpTrader = TmpTradMem Then
            tGroupS = "ALL"
        Else
            tGroupS = ""
        End If
        tClientTypeS = tClientType

        CurrReq = 1561
        RetResp = Utility.GetSendArr(1461)
        If tGroupS = "ALL" Then
            tempBytes = GetInt2ByteArr(0)
            tempBytes(0) = 255
            tempBytes(1) = 255
            tempBytes(2) = 255
            tempBytes(3) = 255
            Array.Copy(tempBytes, 0, RetResp, cSendArrOffset + 0, 4)
        Else
            tempBytes = GetInt2ByteArr(GroupId)

            Array.Copy(tempBytes, 0, RetResp, cSendArrOffset + 0, 4)
        End If


        ' Only the first character of the trimmed client type is sent, for example O or N.
        RetResp(cSendArrOffset + 4) = Asc(Trim(tClientTypeS))

        tempBytes = System.Text.Encoding.UTF8.GetBytes(MemberCd)
        ' MemberCd.Length bytes are copied from offset 5, and the client code starts at offset 12,
        ' so the member code fits only up to 7 bytes.
        Array.Copy(tempBytes, 0, RetResp, cSendArrOffset + 5, MemberCd.Length)

        ' The client code is right-padded with NUL characters to 12 bytes; ALL, for example,
        ' becomes ALL followed by nine NULs. The trimmed code must be at most 12 characters for
        ' the Space count to be valid.
        tempBytes = System.Text.Encoding.UTF8.GetBytes(Trim(tClientCodeS) & Space(12 - Trim(tClientCodeS).Length).Replace(" ", Chr(0)))
        Array.Copy(tempBytes, 0, RetResp, cSendArrOffset + 12, 12)
        ' A Button in Tag serves as a non-array placeholder, because the wait loop treats any
        ' array appearing in Tag as a reply chunk. SocketRcvArr is emptied so that the bytes read
        ' after the loop belong to this query.
        Me.Tag = New Button

        SocketRcvArr = New Byte(-1) {}

        ' The form is passed to DispatchMsg, and its Tag is polled below. The send counts as
        ' successful only when the returned byte count equals the request length.
        NumBytes = MITAREN_MsgBridge.DispatchMsg(RetResp, 1461, 1561, Me, False, True)

        If NumBytes = RetResp.Length Then
            ' Message has been sent
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            ' Timer1 works as an idle timeout: it restarts after each chunk, and its tick sets
            ' ExitFlag. The loop therefore ends when no chunk arrives within one interval, or
            ' earlier once the gathered chunks total exactly 72 bytes.
            Timer1.Start()
            ExitFlag = False
            ArrInitialized = False
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then

                    Timer1.Stop()
                    tempBytes = Me.Tag
                    Me.Tag = New Button
                    If Not ArrInitialized Then
                        ReDim Preserve ReplyArr(0 To tempBytes.GetLength(0) - 1)
                        Array.Copy(tempBytes, 0, ReplyArr, 0, tempBytes.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(0 To ReplyArr.GetLength(0) + tempBytes.GetLength(0) - 1)
                        Array.Copy(tempBytes, 0, ReplyArr, ReplyArr.GetLength(0) - tempBytes.GetLength(0), tempBytes.GetLength(0))
                    End If
                    ArrInitialized = True

                    If ReplyArr.GetLength(0) = 72 Then ExitFlag = True

                    Timer1.Start()
                End If
                ' DoEvents lets the timer tick and the reply delivery run while this loop spins on
                ' the UI thread.
                Application.DoEvents()
            End While
            Timer1.Stop()
            ' The reply is taken from SocketRcvArr. An empty array means no data, which is
            ' reported as processed without touching the table.
            ReplyArr = SocketRcvArr
            ArrInitialized = IIf(ReplyArr.Length = 0, False, True)

            ' The 1561 reply registration is removed once waiting ends, whether or not data
            ' arrived.
            MITAREN_MsgBridge.RemoveMsgNode(1561)
            ' Update the Flash Report
            If ArrInitialized Then
                ' UpdateFBStatus judges the reply bytes; rows are added through FillGridData only
                ' when it reports success.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr, tClientType)
                Else
                    ' Error in downloading data
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If

        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        Return True

    End Function

    ''' <summary>
    ''' The record count comes from GetDLRows at offset 68. Records are 28 bytes long, start at
    ''' offset 72, and each reply packet of RepPacketSize bytes holds at most 15 of them.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr As Byte(), ByVal tClientType As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Fill in the Gid with the net position 
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim RCount As Integer, I As Integer, j As Integer, SidIdx As Integer
        Dim SeriesId As Integer
        Dim Resp As DataRow
        Dim TotalCount As Integer
        Dim TraderCode As String


        Dim MyNewCol As New DataColumn
        TotalCount = GetDLRows(ReplyArr, 68)
        SidIdx = 72
        For RCount = 1 To TotalCount
            I = 0
            ' Record fields are: series id at +0, previous sell quantity at +4, previous buy
            ' quantity at +8, group number at +12 and a 12-byte zero-terminated client code at
            ' +16.
            SeriesId = GetNumber(ReplyArr, SidIdx + 0, 4)
            Resp = tmpTable_Exp.NewRow
            ' The trader code is read from the 7 bytes starting 9 bytes before the record, but
            ' only when SidIdx is a multiple of 72, as it is for the first record at 72. Other
            ' records reuse the last value read.
            If SidIdx Mod 72 = 0 Then
                TraderCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, SidIdx - 9, 7))
            End If
            Resp("TraderCode") = TraderCode
            ' The group number is formatted to two digits, so 3 becomes Group03.
            Resp("GroupId") = "Group" & Format(GetNumber(ReplyArr, SidIdx + 12, 4), "00")
            Resp("ClientCode") = GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, SidIdx + 16, 12))
            Resp("ClientType") = tClientType
            Resp("Product") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, SidIdx + 0, 4)))
            Resp("PBuyQty") = GetNumber(ReplyArr, SidIdx + 8, 4)
            Resp("PSellQty") = GetNumber(ReplyArr, SidIdx + 4, 4)
            Resp("Series") = GetSeriesCode(GetNumber(ReplyArr, SidIdx + 0, 4))
            Resp("SeriesId") = GetNumber(ReplyArr, SidIdx + 0, 4)
            j = GetMWArrIdx(GetNumber(ReplyArr, SidIdx + 0, 4))
            ' PCP and MktPrice stay unset when the series has no market watch entry.
            If Not j = -1 Then
                Resp("PCP") = Init.MWArr(j).ClosePrice / 100
                Resp("MktPrice") = Init.MWArr(j).LastTradePrice / 100
            End If

            ' Trade quantities and values start at zero so that the merge in FillMainGrid_Expiry
            ' can add trades onto them.
            Resp("BuyQty") = 0
            Resp("SellQty") = 0
            Resp("BuyValue") = 0
            Resp("SellValue") = 0
            ' Series whose previous buy and sell quantities are both zero are dropped.
            If Resp("PBuyQty") <> 0 Or Resp("PSellQty") <> 0 Then
                tmpTable_Exp.Rows.Add(Resp)
            End If
            ' After every 15th record, the index jumps to the next packet: RCount 15 gives
            ' RepPacketSize + 72, and RCount 30 gives 2 * RepPacketSize + 72. The division is
            ' exact because it runs only at multiples of 15.
            SidIdx = SidIdx + 28
            If RCount Mod 15 = 0 Then
                SidIdx = ((RCount / 15) * RepPacketSize) + 72
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both wait loops share this timer; its tick ends whichever loop is running.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ExitFlag = True
    End Sub

    ''' <summary>
    ''' Sends 1469 using only the base array from GetSendArr, waits for 1569 the same way
    ''' DownloadClntPos does, and returns True whatever happens.
    ''' </summary>
    Function DownloadGroupTrade() As Boolean
        '''''''''''''''''''''''''''''''''''''''''''''
        ' Input: GrpId, ClientType, ClientCode, 
        '        TraderCode, TMCode
        ' Output: Group trades for a ClientType/  
        '         GrpId / ClientCode
        ' Query Message - 1469
        '''''''''''''''''''''''''''''''''''''''''''''
        Dim RetResp() As Byte
        Dim TempReply() As Byte
        Dim NumBytes As Integer
        Dim ReplyArr() As Byte
        Dim ArrInitialized As Boolean
        ' Clearing first means an empty or failed reply leaves no rows from an earlier call for
        ' FillMainGrid_Expiry to read.
        tmpTable_DGT.Clear()
        CurrReq = 1569
        RetResp = Utility.GetSendArr(1469)


        Me.Tag = New Button

        SocketRcvArr = New Byte(-1) {}

        NumBytes = MITAREN_MsgBridge.DispatchMsg(RetResp, 1469, 1569, Me, False, True)

        If NumBytes = RetResp.Length Then
            ' Message has been sent
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Group Trades Query Sent, Waiting for Reply !")
            Timer1.Start()
            ExitFlag = False
            ArrInitialized = False
            While Not ExitFlag
                ' Chunks are appended to TempReply, but there is no length-based early exit here,
                ' so the wait ends only on Timer1's idle tick.
                If Me.Tag.GetType.IsArray Then
                    Timer1.Stop()
                    ReplyArr = Me.Tag
                    Me.Tag = New Button
                    If Not ArrInitialized Then
                        ReDim Preserve TempReply(0 To ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TempReply, 0, ReplyArr.GetLength(0))
                    Else
                        ReDim Preserve TempReply(0 To TempReply.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TempReply, TempReply.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    ArrInitialized = True
                    Timer1.Start()
                End If
                Application.DoEvents()
            End While
            Timer1.Stop()
            ' As in DownloadClntPos, the bytes passed on come from SocketRcvArr, and an empty
            ' array is reported as processed.
            TempReply = SocketRcvArr
            ArrInitialized = IIf(TempReply.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(1569)
            ' Update the Flash Report
            If ArrInitialized Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempReply) = eFBStatus.eFBStatus_Success Then
                    DGT_FillGridData(TempReply)
                Else
                    ' Error in downloading data
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Group Trades Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        Return True
    End Function

End Class
