' Downloads several kinds of records from the message bridge and saves each kind as a
' pipe-delimited text file under PathStr. Each DL_ routine registers a UMSRoute, sends one request
' code through MITAREN_MsgBridge.DispatchMsg, then spins in a DoEvents loop until ExitFlag is set.
' It then takes the reply from SocketRcvArr and passes it, or an empty array, to its matching save
' routine. Save routines read one of two layouts: records from offset 72 advancing through
' RepPacketSize packets, or _New records from offset 232 with a fixed count per RepPacketSize_New
' packet. The trade savers also add each trade's quantity and value into the MWArr entry for its
' series.
Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the _New trade layout, in which four 115-byte records share each RepPacketSize_New
    ''' packet and every field offset is counted from 232 past the record start. It emits one
    ''' pipe-delimited line per record and adds buy or sell totals into MWArr.
    ''' </summary>
    Private Sub saveTrades_New(ByRef ReplyArr() As Byte)
        Dim DLRows As Integer
        Dim i, PacketTillOrderNo, RepStartLoc As Integer
        ' The row count comes from GetDLRows_New, given 230. The 72 assigned on the next line is
        ' overwritten on the first pass of the loop.
        DLRows = GetDLRows_New(ReplyArr, 230)
        RepStartLoc = 72
        Dim Pkt2Rt As String = ""
        Dim Token, SeriesId As Integer
        For i = 1 To DLRows
            PacketTillOrderNo = Int((i - 1) / 4)
            ' Packet index times the packet size, plus the slot within the packet times 115. For i
            ' = 6: PacketTillOrderNo = Int(5/4) = 1, and the slot is 6 - 4 - 1 = 1, so RepStartLoc
            ' = RepPacketSize_New + 115.
            RepStartLoc = PacketTillOrderNo * RepPacketSize_New + ((i - (PacketTillOrderNo * 4)) - 1) * 115
            ' This first column, at offset 232, is the same 4-byte number that is read again below
            ' as the Token for the series lookup.
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 232, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 236, 25) & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 261, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumberBoth(ReplyArr, RepStartLoc + 265, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 269, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 273, 25) & "|"
            ' Keeps characters 12 to 19 of the GetTimeStr result, so the line holds only that
            ' slice of each timestamp.
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 298, 8), False), 12, 8) & "|" 'dt1
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 306, 8), False), 12, 8) & "|" 'dt2
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 314, 25) & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 339, 1) & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 340, 1) & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 341, 1) & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 342, 1) & "|"
            ' The last column takes the first 10 characters of the second timestamp (offset 306),
            ' not of the first one.
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 306, 8), False), 1, 10)
            Pkt2Rt = Pkt2Rt & vbCrLf

            'Added on 24-08-2015 to calculate trade buy value for left-upper display
            Token = GetNumber(ReplyArr, RepStartLoc + 232, 4)
            SeriesId = FindSeriesId(Token)
            ' A token with no matching series still gets its line in the file, because the line is
            ' already built; only the MWArr totals are skipped.
            If SeriesId < 0 Then
                Continue For
            End If
            ' Only a side byte of "B" counts as a buy. Any other value, including a blank, is
            ' added to the sell totals.
            If System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 340, 1) = "B" Then
                MWArr(SeriesId).TotBuyQty += GetNumber(ReplyArr, RepStartLoc + 261, 4)
                ' Every factor is converted with CLng first, so the product is computed as a Long.
                ' For example, quantity 10, price 12345 and Multiplier 100 add 12,345,000 to
                ' TotBuyVal.
                MWArr(SeriesId).TotBuyVal += CLng(GetNumber(ReplyArr, RepStartLoc + 261, 4)) * CLng(GetNumberBoth(ReplyArr, RepStartLoc + 265, 4)) * CLng(MWArr(SeriesId).Multiplier)
            Else
                MWArr(SeriesId).TotSellQty += GetNumber(ReplyArr, RepStartLoc + 261, 4)
                MWArr(SeriesId).TotSellVal += CLng(GetNumber(ReplyArr, RepStartLoc + 261, 4)) * CLng(GetNumberBoth(ReplyArr, RepStartLoc + 265, 4)) * CLng(MWArr(SeriesId).Multiplier)
            End If
        Next i
        ' With append set to False, the file is replaced each time and holds only this download's
        ' rows.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & TradeFileName, Pkt2Rt, False) 'Change to New 13-06-2023
    End Sub
    ''' <summary>
    ''' Downloads trades by sending request 1406, waits for reply 1506, and then saves them with
    ''' saveTrades in the older record layout.
    ''' </summary>
    Private Sub DL_Trades()

        UMSRouteObj = New UMSRoute

        ' CurrReq records the reply code this download is waiting for, while the route object is
        ' registered for UMS type 1605. The route is added to the bridge's register before
        ' anything is sent.
        CurrReq = 1506
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Gold header text and a yellow status label show that this download is in progress; both
        ' are restored or recoloured at the end.
        Label3.ForeColor = Color.Gold
        lblTrades.BackColor = Color.Yellow
        lblTrades.Refresh()

        Dim SendArr() As Byte
        SendArr = GetSendArr(1406)
        ' A Button placed in Tag acts as a marker. Once Tag holds an array instead, a reply
        ' segment has arrived.
        Me.Tag = New Button
        Dim ReplyArrSggmt() As Byte

        ' Clearing SocketRcvArr before sending means a reply left over from an earlier download
        ' cannot be read as this one.
        SocketRcvArr = {}
        Dim B As Integer
        ' DispatchMsg returns a count that is compared with the request length below; only a
        ' full-length result is treated as sent.
        B = MITAREN_MsgBridge.DispatchMsg(SendArr, 1406, 1506, Me, False, True)
        Dim ReplyArr() As Byte
        If B = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            ' This loop has no exit of its own. It ends only when ExitFlag becomes True while
            ' DoEvents lets other handlers run.
            While ExitFlag = False

                If Me.Tag.GetType().IsArray Then
                    ReplyArrSggmt = Me.Tag
                    ' Tag is set back to the marker at once, so the same segment is not appended
                    ' again on the next pass.
                    Me.Tag = New Button

                    If FirstTime = False Then
                        ReDim Preserve ReplyArr(ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, 0, ReplyArrSggmt.GetLength(0))
                    Else
                        ' The array grows by the segment length, and the segment is copied to the
                        ' old end. For example, 100 bytes held plus a 50-byte segment gives 150
                        ' bytes, with the copy starting at index 100.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, ReplyArr.GetLength(0) - ReplyArrSggmt.GetLength(0), ReplyArrSggmt.GetLength(0))
                    End If
                    FirstTime = True
                End If
                ' DoEvents keeps the form responsive and lets incoming segments and ExitFlag be
                ' delivered while this loop waits.
                Application.DoEvents()
            End While
            ' From here on, the reply processed is SocketRcvArr, which replaces the segments
            ' gathered in the loop.
            ReplyArr = SocketRcvArr ' Added 20-06-2022
            ' FirstTime is reused here to mean that the reply is not empty.
            FirstTime = IIf(ReplyArr.Length = 0, False, True)
            ' The message node for 1506 is removed before the reply is parsed, whether or not data
            ' came back.
            MITAREN_MsgBridge.RemoveMsgNode(1506)
            If FirstTime = True Then
                ' This overload of UpdateFBStatus shows the reply's status in the feedback labels
                ' and returns it. Only eFBStatus_Success leads to parsing the reply.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveTrades(ReplyArr)
                    End If
                    lblTrades.BackColor = Color.GreenYellow
                    lblTrades.Text = TickSign
                    lblTrades.Refresh()
                Else
                    ' The 4-byte number at offset 8 is checked for 1, which the trailing note
                    ' calls the no-data case; that case is shown in green rather than red.
                    If GetNumber(ReplyArr, 8, 4) = 1 Then '1 = No Data Found : SucRecs = 1, else 6
                        lblTrades.BackColor = Color.GreenYellow
                    Else
                        lblTrades.BackColor = Color.Red
                    End If
                    lblTrades.Refresh()
                    ReplyArr = New Byte(-1) {}
                    ' The save routine is still called with an empty array. With no rows, its loop
                    ' does not run and WriteAllText overwrites the file with an empty string.
                    saveTrades(ReplyArr)

                End If
            Else
                ' An empty reply is treated as success, with a tick, and the trade file is
                ' rewritten empty.
                lblTrades.BackColor = Color.GreenYellow
                lblTrades.Text = TickSign
                lblTrades.Refresh()
                ReplyArr = New Byte(-1) {}
                saveTrades(ReplyArr)

            End If
        Else
            ' A short send goes straight to the red label and an error message, with no wait and
            ' no file write.
            lblTrades.BackColor = Color.Red
            lblTrades.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label3.ForeColor = Color.WhiteSmoke
        ' The route is unregistered on every path through the method, so it does not stay in the
        ' bridge's register after the download.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Reads the older trade layout: 72-byte steps starting at offset 72, with six records per
    ''' RepPacketSize packet, and the same MWArr buy and sell accumulation as saveTrades_New.
    ''' </summary>
    Private Sub saveTrades(ByRef ReplyArr() As Byte)
        Dim DLRows As Integer
        Dim i, RepStartLoc As Integer
        ' Unlike the _New readers, the row count comes from GetDLRows with 68.
        DLRows = GetDLRows(ReplyArr, 68)
        RepStartLoc = 72
        Dim Pkt2Rt As String = ""

        Dim Token, SeriesId As Integer

        For i = 1 To DLRows
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 0, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 4, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 8, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumberBoth(ReplyArr, RepStartLoc + 12, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 16, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 20, 16)) & "|"
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 36, 8), False), 12, 8) & "|" 'dt1
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 44, 8), False), 12, 8) & "|" 'dt2
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 52, 12)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 64, 1)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 65, 1)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 66, 1)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 67, 1)) & "|"
            ' As in saveTrades_New, the date column is the first 10 characters of the second
            ' timestamp, at offset 44.
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 44, 8), False), 1, 10)
            Pkt2Rt = Pkt2Rt & vbCrLf

            'Added on 24-08-2015 to calculate trade buy value for left-upper display
            Token = GetNumber(ReplyArr, RepStartLoc + 0, 4)
            SeriesId = FindSeriesId(Token)
            If Not (SeriesId < 0) Then
                ' The side byte is at offset 65, and the quantity and price at offsets 8 and 12
                ' feed the totals.
                If System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 65, 1) = "B" Then
                    MWArr(SeriesId).TotBuyQty += GetNumber(ReplyArr, RepStartLoc + 8, 4)
                    MWArr(SeriesId).TotBuyVal += CLng(GetNumber(ReplyArr, RepStartLoc + 8, 4)) * CLng(GetNumberBoth(ReplyArr, RepStartLoc + 12, 4)) * CLng(MWArr(SeriesId).Multiplier)
                Else
                    MWArr(SeriesId).TotSellQty += GetNumber(ReplyArr, RepStartLoc + 8, 4)
                    MWArr(SeriesId).TotSellVal += CLng(GetNumber(ReplyArr, RepStartLoc + 8, 4)) * CLng(GetNumberBoth(ReplyArr, RepStartLoc + 12, 4)) * CLng(MWArr(SeriesId).Multiplier)
                End If
            End If

            RepStartLoc = RepStartLoc + 72

            If (i Mod 6) = 0 Then
                ' After every sixth record, the position jumps to the next packet. For i = 6 that
                ' is RepPacketSize + 72, and for i = 12 it is 2 * RepPacketSize + 72. Because i
                ' Mod 6 is 0 here, the division i / 6 is exact.
                RepStartLoc = (i / 6) * RepPacketSize + 72
            End If
        Next i
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & TradeFileName, Pkt2Rt, False) 'Change to New 13-06-2023
    End Sub
    ''' <summary>
    ''' Same send, wait and save sequence as DL_Trades, but for request 3010 and reply 3510. It
    ''' builds the request with GetSendArr_New, writes through saveRetSLOrd, and ends its wait early
    ''' on a 72-byte reply.
    ''' </summary>
    Private Sub DL_RetSLOrd()

        UMSRouteObj = New UMSRoute

        CurrReq = 3510
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label6.ForeColor = Color.Gold
        lblRetSLOrd.BackColor = Color.Yellow
        lblRetSLOrd.Refresh()

        Dim SendArr() As Byte
        SendArr = GetSendArr_New(3010)
        Me.Tag = New Button
        Dim ReplyArrSggmt() As Byte
        SocketRcvArr = {}
        Dim B As Integer
        B = MITAREN_MsgBridge.DispatchMsg(SendArr, 3010, 3510, Me, False, True)
        Dim ReplyArr() As Byte
        If B = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned SL Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False

                If Me.Tag.GetType().IsArray Then
                    ReplyArrSggmt = Me.Tag
                    Me.Tag = New Button

                    If FirstTime = False Then
                        ReDim Preserve ReplyArr(ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, 0, ReplyArrSggmt.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, ReplyArr.GetLength(0) - ReplyArrSggmt.GetLength(0), ReplyArrSggmt.GetLength(0))
                    End If
                    FirstTime = True
                    ' Besides ExitFlag, the wait also ends as soon as the gathered segments total
                    ' exactly 72 bytes.
                    If ReplyArr.GetLength(0) = 72 Then 'Added this line on 26-09-2021 as there is no file create operation in this UMS in future and so it need to be exit out
                        ExitFlag = True
                    End If

                End If
                Application.DoEvents()
            End While
            ReplyArr = SocketRcvArr ' Added 20-06-2022
            FirstTime = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(3510)
            If FirstTime = True Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveRetSLOrd(ReplyArr)
                    End If
                    lblRetSLOrd.BackColor = Color.GreenYellow
                    lblRetSLOrd.Text = TickSign
                    lblRetSLOrd.Refresh()
                Else
                    ' Here the no-data check reads the number at offset 59, not offset 8 as in
                    ' DL_Trades. A value of 1 also sets the tick.
                    If GetNumber(ReplyArr, 59, 4) = 1 Then '1 = No Data Found : SucRecs = 1, else 6
                        lblRetSLOrd.BackColor = Color.GreenYellow
                        lblRetSLOrd.Text = TickSign
                    Else
                        lblRetSLOrd.BackColor = Color.Red
                    End If
                    lblRetSLOrd.Refresh()
                    ReplyArr = New Byte(-1) {}
                    saveRetSLOrd(ReplyArr)

                End If
            Else
                lblRetSLOrd.BackColor = Color.GreenYellow
                lblRetSLOrd.Text = TickSign
                lblRetSLOrd.Refresh()
                ReplyArr = New Byte(-1) {}
                saveRetSLOrd(ReplyArr)
            End If
        Else
            lblRetSLOrd.BackColor = Color.Red
            lblRetSLOrd.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label6.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Parses the _New layout with three 121-byte records per RepPacketSize_New packet and writes
    ''' RetStockLSFileName. No MWArr totals are updated here.
    ''' </summary>
    Private Sub saveRetSLOrd(ByRef ReplyArr() As Byte)
        Dim DLRows As Integer
        Dim MyColumn As New DataColumn
        Dim MyCounter As Integer
        Dim PacketTillOrderNo, RepStartLoc As Integer
        DLRows = GetDLRows_New(ReplyArr, 230)

        Dim Pkt2Rt As String
        Pkt2Rt = ""
        For MyCounter = 1 To DLRows
            PacketTillOrderNo = Int((MyCounter - 1) / 3)
            ' For MyCounter = 3: PacketTillOrderNo = Int(2/3) = 0, so RepStartLoc = 2 * 121 = 242.
            ' For MyCounter = 4 it is RepPacketSize_New + 0.
            RepStartLoc = PacketTillOrderNo * RepPacketSize_New + ((MyCounter - (PacketTillOrderNo * 3)) - 1) * 121
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 232, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 236, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 240, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumberBoth(ReplyArr, RepStartLoc + 244, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumberBoth(ReplyArr, RepStartLoc + 248, 4).ToString & "|"
            ' The columns are not written in byte order: offset 329 comes sixth, before offsets
            ' 287 and 290, which are themselves earlier than the single bytes at 260 and 261.
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 329, 4).ToString & "|" 'Added on 4-12-2017 : Future Interest
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 287, 3).Trim() & "|" 'Added 11-10-2018
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 290, 4).ToString & "|" 'Added 11-10-2018
            ' These single-byte columns go through Chr on the raw byte rather than UTF8 decoding,
            ' and byte 261 is written before byte 260.
            Pkt2Rt = Pkt2Rt & Chr(ReplyArr(RepStartLoc + 261)) & "|" 'changed on 29-11-2019 : Change only in write file
            Pkt2Rt = Pkt2Rt & Chr(ReplyArr(RepStartLoc + 260)) & "|" 'changed on 29-11-2019 : Change only in write file
            Pkt2Rt = Pkt2Rt & Chr(ReplyArr(RepStartLoc + 319)) & "|" 'changed on 29-11-2019 : Change only in write file
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 262, 25).Trim() & "|"
            Pkt2Rt = Pkt2Rt & System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 294, 25).Trim() & "|"
            ' The last column is only the character 12 to 19 slice of the timestamp at offset 321;
            ' no date column is written here.
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 321, 8), False), 12, 8)
            Pkt2Rt = Pkt2Rt & vbCrLf
        Next
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetStockLSFileName, Pkt2Rt, False) 'Change to New 13-06-2023

    End Sub
    ''' <summary>
    ''' Same sequence for request 1419 and reply 1519, using GetSendArr and saveRetInstOrd, and
    ''' ending its wait early on a 72-byte reply.
    ''' </summary>
    Private Sub DL_RetInstOrd()

        UMSRouteObj = New UMSRoute

        CurrReq = 1519
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label7.ForeColor = Color.Gold
        lblRetInstOrd.BackColor = Color.Yellow
        lblRetInstOrd.Refresh()

        Dim SendArr() As Byte
        SendArr = GetSendArr(1419)
        Me.Tag = New Button
        Dim ReplyArrSggmt() As Byte

        SocketRcvArr = {}
        Dim B As Integer
        B = MITAREN_MsgBridge.DispatchMsg(SendArr, 1419, 1519, Me, False, True)
        Dim ReplyArr() As Byte
        If B = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Inst. Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False

                If Me.Tag.GetType().IsArray Then
                    ReplyArrSggmt = Me.Tag
                    Me.Tag = New Button

                    If FirstTime = False Then
                        ReDim Preserve ReplyArr(ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, 0, ReplyArrSggmt.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, ReplyArr.GetLength(0) - ReplyArrSggmt.GetLength(0), ReplyArrSggmt.GetLength(0))
                    End If
                    FirstTime = True
                    If ReplyArr.GetLength(0) = 72 Then 'New Added 9-10-2021 as there is no file needed to be written in this event, only screen update is to be changed
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            ReplyArr = SocketRcvArr ' Added 20-06-2022
            FirstTime = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(1519)
            If FirstTime = True Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveRetInstOrd(ReplyArr)
                    End If
                    lblRetInstOrd.BackColor = Color.GreenYellow
                    lblRetInstOrd.Text = TickSign
                    lblRetInstOrd.Refresh()
                Else
                    ' Any status other than success is shown red here; this method has no no-data
                    ' check. The file is still rewritten from an empty array.
                    lblRetInstOrd.BackColor = Color.Red
                    lblRetInstOrd.Refresh()
                    ReplyArr = New Byte(-1) {}
                    saveRetInstOrd(ReplyArr)
                End If
            Else
                lblRetInstOrd.BackColor = Color.GreenYellow
                lblRetInstOrd.Text = TickSign
                lblRetInstOrd.Refresh()
                ReplyArr = New Byte(-1) {}
                saveRetInstOrd(ReplyArr)
            End If
        Else
            lblRetInstOrd.BackColor = Color.Red
            lblRetInstOrd.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Both Label7 and lblRetOrderH are returned to WhiteSmoke when the download ends.
        Label7.ForeColor = Color.WhiteSmoke
        'Added on 29-5-2015
        lblRetOrderH.ForeColor = Color.WhiteSmoke
        'End of add 29-5-2015
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Writes the returned institutional orders file from the 68-byte records of the reply.
    ''' </summary>
    Private Sub saveRetInstOrd(ByRef ReplyArr() As Byte)
        Dim DLRows As Integer
        Dim MyColumn As New DataColumn
        Dim MyCounter As Integer
        ' The row count uses GetDLRows with 68, the same call as saveTrades.
        DLRows = GetDLRows(ReplyArr, 68)

        Dim Pkt2Rt As String
        Pkt2Rt = ""
        Dim State, CurrSel As Integer
        Dim RepStartLoc As Integer = 72

        For MyCounter = 1 To DLRows
            State = 0 : CurrSel = 0
            'Fetch Order No
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 0, 4).ToString & "|"
            ' The 4 bytes at offset 8 are skipped; the next column is the price read with
            ' GetNumberBoth at offset 12.
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 4, 4).ToString & "|"
            'Fetch Order Price
            Pkt2Rt = Pkt2Rt & GetNumberBoth(ReplyArr, RepStartLoc + 12, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 16, 4).ToString & "|"
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 20, 4).ToString & "|"
            ' This 3-byte field at offset 45 is written before the 2-byte number at offset 24, so
            ' the file's column order differs from the byte order.
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 45, 3)) & "|" 'AccountId
            Pkt2Rt = Pkt2Rt & GetNumber(ReplyArr, RepStartLoc + 24, 2).ToString & "|" 'Prd
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 26, 16)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 42, 1)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 43, 1)) & "|"
            Pkt2Rt = Pkt2Rt & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 48, 12)) & "|"
            Pkt2Rt = Pkt2Rt & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, RepStartLoc + 60, 8), False), 12, 8) 'order process time

            Pkt2Rt = Pkt2Rt & vbCrLf
            ' The stride is the 68-byte record of frmReturnedInstOrders.FldReplyDet.
            RepStartLoc = RepStartLoc + 68
            ' Same packet jump as in saveTrades. Six 68-byte records fill a packet, and the next
            ' record starts 72 bytes into the following packet.
            If (MyCounter Mod 6) = 0 Then
                RepStartLoc = (MyCounter / 6) * RepPacketSize + 72
            End If
        Next
        ' The file is overwritten with only the rows of this reply, or emptied when there are
        ' none.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetInstOrdFileName, Pkt2Rt, False) 'Change to New 13-06-2023

    End Sub
    ''' <summary>
    ''' Same sequence for request 5002 and reply 5502 through GetSendArr_New. It flashes its status
    ''' label on each received segment and hands the reply to saveRetOrd_DC_New.
    ''' </summary>
    Private Sub DL_RetOrd_DC_New()
        UMSRouteObj = New UMSRoute

        CurrReq = 5502
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' This download has no separate Label header; lblRetOrdH_DC is gold during the wait and
        ' returned to WhiteSmoke at the end.
        lblRetOrdH_DC.ForeColor = Color.Gold
        lblRetOrd_DC.BackColor = Color.Yellow
        lblRetOrd_DC.Refresh()

        Dim SendArr() As Byte
        SendArr = GetSendArr_New(5002)
        Me.Tag = New Button
        Dim ReplyArrSggmt() As Byte

        SocketRcvArr = {}
        Dim B As Integer
        B = MITAREN_MsgBridge.DispatchMsg(SendArr, 5002, 5502, Me, False, True)
        Dim ReplyArr() As Byte
        If B = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Order (DC) Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False

                If Me.Tag.GetType().IsArray Then

                    ReplyArrSggmt = Me.Tag
                    Me.Tag = New Button

                    If FirstTime = False Then
                        ReDim Preserve ReplyArr(ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, 0, ReplyArrSggmt.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + ReplyArrSggmt.GetLength(0) - 1)
                        Array.Copy(ReplyArrSggmt, 0, ReplyArr, ReplyArr.GetLength(0) - ReplyArrSggmt.GetLength(0), ReplyArrSggmt.GetLength(0))
                    End If
                    FirstTime = True
                    ' Each received segment toggles the label between gold and yellow, so repeated
                    ' flashing shows that segments are still arriving.
                    If lblRetOrd_DC.BackColor = Color.Gold Then
                        lblRetOrd_DC.BackColor = Color.Yellow
                        lblRetOrd_DC.Refresh()
                    Else
                        lblRetOrd_DC.BackColor = Color.Gold
                        lblRetOrd_DC.Refresh()
                    End If
                    If ReplyArr.GetLength(0) = 72 Then 'Added this line on 26-09-2021 as there is no file create operation in this UMS in future and so it need to be exit out
                        ExitFlag = True
                    End If

                End If
                Application.DoEvents()
            End While
            ReplyArr = SocketRcvArr ' Added 20-06-2022
            FirstTime = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(5502)
            If FirstTime = True Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveRetOrd_DC_New(ReplyArr)
                    End If
                    lblRetOrd_DC.BackColor = Color.GreenYellow
                    lblRetOrd_DC.Text = TickSign
                    lblRetOrd_DC.Refresh()
                Else
                    ' The no-data check reads offset 59, as in DL_RetSLOrd. A value of 1 shows
                    ' green with a tick instead of red.
                    If GetNumber(ReplyArr, 59, 4) = 1 Then '1 = No Data Found : SucRecs = 1, else 6
                        lblRetOrd_DC.BackColor = Color.GreenYellow
                        lblRetOrd_DC.Text = TickSign
                    Else
                        lblRetOrd_DC.BackColor = Color.Red
                    End If
                    lblRetOrd_DC.Refresh()
                    ReplyArr = New Byte(-1) {}
                    saveRetOrd_DC_New(ReplyArr)
                End If
            Else
                lblRetOrd_DC.BackColor = Color.GreenYellow
                lblRetOrd_DC.Text = TickSign
                lblRetOrd_DC.Refresh()
                ReplyArr = New Byte(-1) {}
                saveRetOrd_DC_New(ReplyArr)
            End If
        Else
            lblRetOrd_DC.BackColor = Color.Red
            lblRetOrd_DC.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        'Added on 29-5-2015
        lblRetOrdH_DC.ForeColor = Color.WhiteSmoke
        'End of add on 29-5-2015
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
End Class
