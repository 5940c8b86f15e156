' Runs a series of request/reply downloads over Init.NIML_MsgBridge and writes each reply as
' pipe-delimited text lines to a file under Init.PathStr. Each DL_ routine registers a UMSRoute,
' sends its request with its own request id, then pumps Application.DoEvents until the shared
' ExitFlag is set, collecting byte chunks that arrive in Me.Tag. The reply actually parsed is the
' shared Init.SocketRcvArr, which Utility.UpdateFBStatus checks before the matching save routine
' reads fixed-offset records from it. When the reply is missing or not a success, the save routine
' is still called with an empty array. The routines share form fields (UMSRouteObj, CurrReq,
' ExitFlag, Me.Tag) and Init.SocketRcvArr, so they must run one after another, never overlapping.
Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Downloads the news headlines. The status label turns yellow while waiting, green with
    ''' TickSign on success or on an empty reply, and red when the send or the reply fails.
    ''' </summary>
    Private Sub DL_News()
        ' A fresh route is registered for normal replies for the length of this download and is
        ' removed again at the end of the method, on every path.
        UMSRouteObj = New UMSRoute
        ' 3507 is the same id passed to DispatchMsg and later to RemoveMsgNode, so these three
        ' values must stay in step.
        CurrReq = 3507
        UMSRouteObj.RegisterUMSType(Init.UMSMsg.REP_NML)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label9.ForeColor = Color.Gold
        lblNews.BackColor = Color.Yellow
        lblNews.Refresh()

        Dim SendArr() As Byte, RecvArr() As Byte, Status As Integer
        Dim BufferArr() As Byte
        SendArr = Utility.GetSendArr_New((Init.USPCReq.REQ_NEWS_NEW))
        ' A Button is a non-array placeholder, so the IsArray test in the wait loop fails until a
        ' reply chunk (a byte array) is stored in Tag.
        Me.Tag = New Button
        ' Cleared before sending so that a reply left over from an earlier download cannot be
        ' mistaken for this one.
        Init.SocketRcvArr = New Byte() {}
        ' The send counts as successful only when DispatchMsg returns the full request length. Any
        ' other value takes the red "Transmission Error" branch without waiting.
        Status = Init.NIML_MsgBridge.DispatchMsg(SendArr, Init.USPCReq.REQ_NEWS_NEW, 3507, Me, False, True)
        If Status = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get News Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            ' The loop has no timeout and nothing inside it sets ExitFlag, so it ends only when a
            ' handler run during Application.DoEvents sets the flag.
            While ExitFlag = False
                ' Each time a chunk arrives it is taken out of Tag and Tag is reset to the
                ' placeholder, so the same chunk is never appended twice.
                If Me.Tag.GetType.IsArray = True Then
                    BufferArr = Me.Tag
                    Me.Tag = New Button
                    If FirstTime = False Then

                        ' For the first chunk RecvArr is resized to exactly that chunk's length.
                        ' Inside the loop FirstTime means "at least one chunk already received".
                        ReDim Preserve RecvArr(BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, 0, BufferArr.GetLength(0))
                    Else
                        ' Later chunks are appended at the end. For example, with 100 bytes held
                        ' and a 40-byte chunk, the array grows to 140 and the copy starts at index
                        ' 100, which is the old length.
                        ReDim Preserve RecvArr(RecvArr.GetLength(0) + BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, RecvArr.GetLength(0) - BufferArr.GetLength(0), BufferArr.GetLength(0))
                    End If
                    FirstTime = True
                End If
                ' Lets the form process messages so that reply chunks and the ExitFlag change can
                ' be delivered while this method spins.
                Application.DoEvents()
            End While

            ' From here on the reply comes from the shared Init.SocketRcvArr, not from the chunks
            ' assembled in the loop, and FirstTime is reused to mean "the reply is non-empty".
            RecvArr = Init.SocketRcvArr
            FirstTime = IIf(RecvArr.Length = 0, False, True)
            ' The pending-message entry for this request id is removed before the reply is
            ' processed, whatever the outcome.
            Init.NIML_MsgBridge.RemoveMsgNode(3507)
            If FirstTime = True Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, RecvArr) = Init.eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveNews(RecvArr)
                    End If
                    lblNews.BackColor = Color.GreenYellow
                    lblNews.Text = TickSign
                    lblNews.Refresh()

                Else
                    ' When the reply is not a success, the 4-byte number at offset 59 decides the
                    ' label: a value of 1 still shows the green tick, anything else shows red. In
                    ' both cases the news file is rewritten from an empty array.
                    If Utility.GetNumber(RecvArr, 59, 4) = 1 Then
                        lblNews.BackColor = Color.GreenYellow
                        lblNews.Text = TickSign
                    Else
                        lblNews.BackColor = Color.Red
                    End If
                    lblNews.Refresh()
                    RecvArr = New Byte() {}
                    saveNews(RecvArr)
                End If
            Else
                ' An empty reply is shown as success, and saveNews is given an empty array so the
                ' headline file is overwritten rather than left holding old data.
                lblNews.BackColor = Color.GreenYellow
                lblNews.Text = TickSign
                lblNews.Refresh()
                RecvArr = New Byte() {}
                saveNews(RecvArr)
            End If
        Else
            lblNews.BackColor = Color.Red
            lblNews.Refresh()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label9.ForeColor = Color.WhiteSmoke

        ' Unregisters the route added at the start. This runs on every path through the method,
        ' including a failed send.
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Parses news rows from the reply and overwrites the headline file with one line per row:
    ''' number|number|text|time|time. Rows begin at byte 232 and are 122 bytes each, three to a
    ''' packet of Init.RepPacketSize_New bytes.
    ''' </summary>
    Private Sub saveNews(ByRef ReplyArr() As Byte)
        Dim CountLeft As Integer
        Dim NoOfRows As Integer

        Dim cNewsHdln As New DataColumn
        Dim rNewsHdln As DataRow

        Dim RCCount As Integer, RupCount As Integer, CurrRup As Integer, CurrRpOffset As Integer
        Dim rtsDate As String, rtsTime As String, rtsMsgText As String

        ' Row count is read with the packet layout that uses 230 as its offset. When it is 0 the
        ' loop does nothing and the file is overwritten with an empty string.
        NoOfRows = Utility.GetDLRows_New(ReplyArr, 230)
        Dim ItemStr As String = "", mNewsID As Integer
        Dim IsNewsNotFull As Boolean = False

        For CountLeft = 1 To NoOfRows
            ' Finds the start of a row from its packet and its slot. For row 5: RCCount = Int(4/3)
            ' = 1, RupCount = RepPacketSize_New, CurrRup = (5-3-1)*122 = 122, so the row starts at
            ' RepPacketSize_New + 122 and its first field is 232 bytes further on.
            RCCount = Int((CountLeft - 1) / 3)
            RupCount = RCCount * Init.RepPacketSize_New
            CurrRup = (CountLeft - RCCount * 3 - 1) * 122
            CurrRpOffset = RupCount + CurrRup

            ' VB converts for this string-to-number comparison. A first field of 99999 marks a row
            ' that is left out of the file and sets IsNewsNotFull.
            If Utility.GetNumber(ReplyArr, CurrRpOffset + 232, 4).ToString = 99999 Then
                IsNewsNotFull = True
            Else
                ItemStr = ItemStr & Utility.GetNumber(ReplyArr, CurrRpOffset + 232, 4).ToString & "|"
                ItemStr = ItemStr & Utility.GetNumber(ReplyArr, CurrRpOffset + 236, 2).ToString & "|"
                ' The 100-byte text is decoded as UTF-8 and trimmed. Together with the fields at
                ' +232 (4 bytes), +236 (2), +338 (8) and +346 (8), this covers the 122-byte row.
                ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 238, 100).Trim & "|"
                ItemStr = ItemStr + (Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 338, 8), False) + "|")
                ItemStr = ItemStr + Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 346, 8), False)
                ItemStr = ItemStr + vbCrLf
            End If

        Next CountLeft
        Init.EnableSpreadFlag = True
        ' EnableSpreadOrdFlag ends up True only if at least one 99999 row was seen in this reply.
        Init.EnableSpreadOrdFlag = IsNewsNotFull
        ' Overwrites the file (append = False), so each download replaces the previous contents.
        My.Computer.FileSystem.WriteAllText((Init.PathStr & "\" & Init.NEWSHDLNFileName), ItemStr, False)
    End Sub

    ''' <summary>
    ''' Downloads admin settings using the same register/send/wait/parse sequence as DL_News, with
    ''' request id 1580 and the older GetSendArr request format. Unlike the news and trades
    ''' routines, any non-success reply shows red, with no check of offset 59.
    ''' </summary>
    Private Sub DL_AdminSett()
        UMSRouteObj = New UMSRoute
        CurrReq = 1580
        UMSRouteObj.RegisterUMSType(Init.UMSMsg.REP_NML)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label11.ForeColor = Color.Gold
        lblAdminSett.BackColor = Color.Yellow
        lblAdminSett.Refresh()

        Dim SendArr() As Byte, RecvArr() As Byte, Status As Integer
        Dim BufferArr() As Byte
        SendArr = Utility.GetSendArr((Init.USPCReq.REQ_ADMINSETT))
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        Status = Init.NIML_MsgBridge.DispatchMsg(SendArr, Init.USPCReq.REQ_ADMINSETT, 1580, Me, False, True)
        If Status = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Admin Settings Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    BufferArr = Me.Tag
                    Me.Tag = New Button
                    If FirstTime = False Then
                        ReDim Preserve RecvArr(BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, 0, BufferArr.GetLength(0))
                    Else
                        ReDim Preserve RecvArr(RecvArr.GetLength(0) + BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, RecvArr.GetLength(0) - BufferArr.GetLength(0), BufferArr.GetLength(0))
                    End If
                    FirstTime = True
                End If
                Application.DoEvents()
            End While

            RecvArr = Init.SocketRcvArr
            FirstTime = IIf(RecvArr.Length = 0, False, True)
            Init.NIML_MsgBridge.RemoveMsgNode(1580)
            If FirstTime = True Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, RecvArr) = Init.eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveAdminSett(RecvArr)
                    End If
                    lblAdminSett.BackColor = Color.GreenYellow
                    lblAdminSett.Text = TickSign
                    lblAdminSett.Refresh()
                Else
                    ' A non-success reply still rewrites the settings file, from an empty array.
                    lblAdminSett.BackColor = Color.Red
                    lblAdminSett.Refresh()
                    RecvArr = New Byte() {}
                    saveAdminSett(RecvArr)
                End If
            Else
                lblAdminSett.BackColor = Color.GreenYellow
                lblAdminSett.Text = TickSign
                lblAdminSett.Refresh()
                RecvArr = New Byte() {}
                saveAdminSett(RecvArr)

            End If
        Else
            lblAdminSett.BackColor = Color.Red
            lblAdminSett.Refresh()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label11.ForeColor = Color.WhiteSmoke

        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Writes three numbers per row to the admin settings file. Rows are 12 bytes, start at byte 72
    ''' and hold 36 to a packet, and a 4-byte field whose bytes are all 255 is written as -1.
    ''' </summary>
    Private Sub saveAdminSett(ByRef ReplyArr() As Byte)
        Dim CountLeft As Integer, NoOfRows As Integer
        Dim rAdminSett As DataRow
        Dim cAdminSett As New DataColumn
        Dim FieldOffset As Integer
        ' Uses the older row-count layout at offset 70, unlike the _New parsers, which use 230.
        NoOfRows = Utility.GetDLRows(ReplyArr, 70)
        FieldOffset = 72

        Dim ItemStr As String = ""
        For CountLeft = 1 To NoOfRows
            ' The third field on each line has no trailing "|", so each line has exactly three
            ' values separated by two pipes.
            If Utility.AreAll255(ReplyArr, FieldOffset + 0, 4) Then ItemStr = ItemStr & "-1" & "|" Else ItemStr = ItemStr & Utility.GetNumber(ReplyArr, FieldOffset + 0, 4).ToString & "|"
            If Utility.AreAll255(ReplyArr, FieldOffset + 4, 4) Then ItemStr = ItemStr & "-1" & "|" Else ItemStr = ItemStr & Utility.GetNumber(ReplyArr, FieldOffset + 4, 4).ToString & "|"
            If Utility.AreAll255(ReplyArr, FieldOffset + 8, 4) Then ItemStr = ItemStr & "-1" & "|" Else ItemStr = ItemStr & Utility.GetNumber(ReplyArr, FieldOffset + 8, 4).ToString
            ItemStr = ItemStr & vbCrLf
            FieldOffset = FieldOffset + 12

            ' After every 36th row the offset jumps to the data start of the next packet. For row
            ' 36 it becomes RepPacketSize + 72. The division is exact because it only runs when
            ' CountLeft Mod 36 = 0.
            If CountLeft Mod 36 = 0 Then
                FieldOffset = (CountLeft / 36) * Init.RepPacketSize + 72
            End If
        Next CountLeft
        My.Computer.FileSystem.WriteAllText((Init.PathStr & "\" & Init.AdminSettFileName), ItemStr, False)
    End Sub


    ''' <summary>
    ''' Downloads ErrRect records with request id 1520, following the same sequence as DL_News. Its
    ''' wait loop also stops by itself once the collected chunks reach exactly 72 bytes.
    ''' </summary>
    Private Sub DL_ErrRect()
        UMSRouteObj = New UMSRoute
        CurrReq = 1520
        UMSRouteObj.RegisterUMSType(Init.UMSMsg.REP_NML)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label5.ForeColor = Color.Gold
        lblErrRect.BackColor = Color.Yellow
        lblErrRect.Refresh()

        Dim SendArr() As Byte, RecvArr() As Byte, Status As Integer
        Dim BufferArr() As Byte
        SendArr = Utility.GetSendArr(Init.USPCReq.REQ_ERRRECT)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        Status = Init.NIML_MsgBridge.DispatchMsg(SendArr, Init.USPCReq.REQ_ERRRECT, 1520, Me, False, True)
        If Status = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get ErrRect Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    BufferArr = Me.Tag
                    Me.Tag = New Button
                    If FirstTime = False Then

                        ReDim Preserve RecvArr(BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, 0, BufferArr.GetLength(0))
                    Else
                        ReDim Preserve RecvArr(RecvArr.GetLength(0) + BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, RecvArr.GetLength(0) - BufferArr.GetLength(0), BufferArr.GetLength(0))
                    End If
                    FirstTime = True
                    ' 72 bytes is where saveErrRect's first record begins, so a reply of exactly
                    ' that length carries no records and the loop stops waiting instead of relying
                    ' only on ExitFlag.
                    If RecvArr.GetLength(0) = 72 Then ExitFlag = True
                End If
                Application.DoEvents()
            End While

            ' As in the other downloads, the parsed reply is Init.SocketRcvArr, not the chunks
            ' collected above.
            RecvArr = Init.SocketRcvArr
            FirstTime = IIf(RecvArr.Length = 0, False, True)
            Init.NIML_MsgBridge.RemoveMsgNode(1520)
            If FirstTime = True Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, RecvArr) = Init.eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveErrRect(RecvArr)
                    End If
                    lblErrRect.BackColor = Color.GreenYellow
                    lblErrRect.Text = TickSign
                    lblErrRect.Refresh()
                Else
                    lblErrRect.BackColor = Color.Red
                    lblErrRect.Refresh()
                    RecvArr = New Byte() {}
                    saveErrRect(RecvArr)
                End If
            Else
                lblErrRect.BackColor = Color.GreenYellow
                lblErrRect.Text = TickSign
                lblErrRect.Refresh()
                RecvArr = New Byte() {}
                saveErrRect(RecvArr)
            End If
        Else
            lblErrRect.BackColor = Color.Red
            lblErrRect.Refresh()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label5.ForeColor = Color.WhiteSmoke

        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub


    ''' <summary>
    ''' Writes one pipe-terminated line per 68-byte record, starting at byte 72, with six records to
    ''' a packet of Init.RepPacketSize. Fields are written in a different order from their byte
    ''' order: the 16-byte text at +12 comes second, ahead of the numbers at +4 and +8.
    ''' </summary>
    Private Sub saveErrRect(ByRef ReplyArr() As Byte)
        Dim CountLeft As Integer

        Dim NoOfRows, FieldOffset As Integer
        ' Row count uses the older layout at offset 68.
        NoOfRows = Utility.GetDLRows(ReplyArr, 68)
        FieldOffset = 72

        Dim ItemStr As String = ""
        For CountLeft = 1 To NoOfRows
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, FieldOffset + 0, 4).ToString & "|"
            ' Text fields are decoded as UTF-8 and passed through Utility.GetTrimmedStr before
            ' being written.
            ItemStr = ItemStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOffset + 12, 16)) & "|"
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, FieldOffset + 4, 4).ToString & "|"
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, FieldOffset + 8, 4).ToString & "|"
            ItemStr = ItemStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOffset + 28, 12)) & "|"
            ItemStr = ItemStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOffset + 40, 12)) & "|"
            ' Only characters 12 to 19 of the string returned by GetTimeStr for the 8 bytes at +52
            ' are kept.
            ItemStr = ItemStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOffset + 52, 8), False), 12, 8) & "|"
            ItemStr = ItemStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOffset + 60, 1)) & "|"
            ItemStr = ItemStr & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOffset + 62, 1)) & "|"
            ItemStr = ItemStr & vbCrLf
            ' Moves to the next record, 68 bytes on. After every sixth record the next line resets
            ' the offset to the start of the next packet's data, for example RepPacketSize + 72
            ' after record 6.
            FieldOffset = FieldOffset + 68
            If CountLeft Mod 6 = 0 Then
                FieldOffset = (CountLeft / 6) * Init.RepPacketSize + 72
            End If
        Next CountLeft
        My.Computer.FileSystem.WriteAllText((Init.PathStr & "\" & Init.ErrorRectFileName), ItemStr, False)

    End Sub


    ''' <summary>
    ''' Downloads DC trades with request id 5506, using the _New request format. The label blinks
    ''' between gold and yellow as each chunk arrives, and the trades file and the MWDCArr buy/sell
    ''' totals are updated from the reply.
    ''' </summary>
    Private Sub DL_TradesDC_New()
        UMSRouteObj = New UMSRoute
        CurrReq = 5506
        UMSRouteObj.RegisterUMSType(Init.UMSMsg.REP_NML)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        lblTradesH_DC.ForeColor = Color.Gold
        lblTrades_DC.BackColor = Color.Gold
        lblTrades_DC.Refresh()

        Dim SendArr() As Byte, RecvArr() As Byte, Status As Integer
        Dim BufferArr() As Byte
        SendArr = Utility.GetSendArr_New(Init.USPCReq.REQ_TRADES_DC_NEW)
        Dim FldValue As Int32 = 0
        ' Writes a 4-byte value of 0 into the request at byte 70 before it is sent. It must come
        ' after GetSendArr_New builds the array and before DispatchMsg sends it.
        Dim arr() As Byte = Utility.GetInt2ByteArr(FldValue)
        Array.Copy(arr, 0, SendArr, 70, 4)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        Status = Init.NIML_MsgBridge.DispatchMsg(SendArr, Init.USPCReq.REQ_TRADES_DC_NEW, 5506, Me, False, True)
        If Status = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Trades (DC) Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    BufferArr = Me.Tag
                    Me.Tag = New Button
                    If FirstTime = False Then
                        ReDim Preserve RecvArr(BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, 0, BufferArr.GetLength(0))
                    Else
                        ReDim Preserve RecvArr(RecvArr.GetLength(0) + BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, RecvArr.GetLength(0) - BufferArr.GetLength(0), BufferArr.GetLength(0))
                    End If
                    FirstTime = True
                    ' Swapping between gold and yellow on every chunk gives visible progress
                    ' during a long download. The label starts gold, so the first chunk turns it
                    ' yellow.
                    If lblTrades_DC.BackColor = Color.Gold Then
                        lblTrades_DC.BackColor = Color.Yellow
                        lblTrades_DC.Refresh()
                    Else
                        lblTrades_DC.BackColor = Color.Gold
                        lblTrades_DC.Refresh()
                    End If

                End If
                Application.DoEvents()
            End While

            RecvArr = Init.SocketRcvArr
            FirstTime = IIf(RecvArr.Length = 0, False, True)
            Init.NIML_MsgBridge.RemoveMsgNode(5506)
            If FirstTime = True Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, RecvArr) = Init.eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveTradesDC_New(RecvArr)
                    End If
                    lblTrades_DC.BackColor = Color.GreenYellow
                    lblTrades_DC.Text = TickSign
                    lblTrades_DC.Refresh()
                Else
                    ' As in DL_News, a non-success reply whose 4-byte field at offset 59 equals 1
                    ' still shows the green tick.
                    If Utility.GetNumber(RecvArr, 59, 4) = 1 Then
                        lblTrades_DC.BackColor = Color.GreenYellow
                        lblTrades_DC.Text = TickSign
                    Else
                        lblTrades_DC.BackColor = Color.Red
                    End If
                    lblTrades_DC.Refresh()
                    RecvArr = New Byte() {}
                    saveTradesDC_New(RecvArr)
                End If
            Else
                lblTrades_DC.BackColor = Color.GreenYellow
                lblTrades_DC.Text = TickSign
                lblTrades_DC.Refresh()
                RecvArr = New Byte() {}
                saveTradesDC_New(RecvArr)
            End If
        Else
            lblTrades_DC.BackColor = Color.Red
            lblTrades_DC.Refresh()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        lblTradesH_DC.ForeColor = Color.WhiteSmoke
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Parses DC trade rows, writes them as 15 pipe-separated values per line, and adds each
    ''' trade's quantity and value into the matching Init.MWDCArr entry. Rows are 119 bytes, start
    ''' at byte 232 and hold three to a packet of Init.RepPacketSize_New bytes.
    ''' </summary>
    Private Sub saveTradesDC_New(ByRef ReplyArr() As Byte)
        Dim CountLeft As Integer
        Dim NoOfRows As Integer

        Dim RCCount As Integer, RupCount As Integer, CurrRup As Integer, CurrRpOffset As Integer
        Dim MktID As Integer

        NoOfRows = Utility.GetDLRows_New(ReplyArr, 230)
        Dim ItemStr As String = ""
        For CountLeft = 1 To NoOfRows
            RCCount = Int((CountLeft - 1) / 3)
            RupCount = RCCount * Init.RepPacketSize_New
            ' Same row addressing as saveNews but with 119-byte rows. Row 3, for example, starts
            ' at (3-0-1)*119 = 238 within the first packet.
            CurrRup = (CountLeft - RCCount * 3 - 1) * 119
            CurrRpOffset = RupCount + CurrRup
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, CurrRpOffset + 232, 4).ToString & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 236, 25) & "|"
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, CurrRpOffset + 261, 4).ToString & "|"
            ' The field at +265 goes into the file through BitConverter.ToInt32, which uses
            ' machine byte order. The totals below read the same bytes through
            ' Utility.GetNumberBoth.
            ItemStr = ItemStr & BitConverter.ToInt32(ReplyArr, CurrRpOffset + 265).ToString & "|"
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, CurrRpOffset + 269, 4).ToString & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 273, 25) & "|"
            ' Characters 12 to 19 of the string returned by GetTimeStr are written for the 8-byte
            ' fields at +298 and +306.
            ItemStr = ItemStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 298, 8), False), 12, 8) & "|"
            ItemStr = ItemStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 306, 8), False), 12, 8) & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 314, 25) & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 339, 1) & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 340, 1) & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 341, 1) & "|"
            ItemStr = ItemStr & System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 342, 1) & "|"
            ' The 8 bytes at +306 are formatted again here, this time keeping only the first 10
            ' characters. The row ends with the 4-byte number at +347, so it spans 232 to 351 (119
            ' bytes).
            ItemStr = ItemStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 306, 8), False), 1, 10) & "|"
            ItemStr = ItemStr & Utility.GetNumber(ReplyArr, CurrRpOffset + 347, 4).ToString
            ItemStr = ItemStr & vbCrLf

            ' The 4-byte field at +232 selects the MWDCArr entry. When FindSeriesDCId returns a
            ' negative index, the row is written to the file but not added to any total.
            MktID = Utility.GetNumber(ReplyArr, CurrRpOffset + 232, 4)
            Dim ind As Integer = Utility.FindSeriesDCId(MktID)
            If ind >= 0 Then
                ' The single character at +340 decides the side: "B" adds to the buy totals, and
                ' any other value adds to the sell totals.
                If System.Text.Encoding.UTF8.GetString(ReplyArr, CurrRpOffset + 340, 1) = "B" Then
                    Init.MWDCArr(ind).TotBuyQty += Utility.GetNumber(ReplyArr, CurrRpOffset + 261, 4)
                    ' CLng on the quantity makes the whole product a Long. For example, quantity
                    ' 10, field value 2500 and Multiplier 100 add 2,500,000 to TotBuyVal. Totals
                    ' are only added to here, never reset.
                    Init.MWDCArr(ind).TotBuyVal += (CLng(Utility.GetNumber(ReplyArr, CurrRpOffset + 261, 4)) * Utility.GetNumberBoth(ReplyArr, CurrRpOffset + 265, 4) * Convert.ToInt64(Init.MWDCArr(ind).Multiplier))
                Else
                    Init.MWDCArr(ind).TotSellQty += Utility.GetNumber(ReplyArr, CurrRpOffset + 261, 4)
                    Init.MWDCArr(ind).TotSellVal += (CLng(Utility.GetNumber(ReplyArr, CurrRpOffset + 261, 4)) * Utility.GetNumberBoth(ReplyArr, CurrRpOffset + 265, 4) * Convert.ToInt64(Init.MWDCArr(ind).Multiplier))
                End If
            End If

        Next CountLeft
        ' Overwrites the DC trade file with this reply's rows. With an empty reply array it is
        ' written as empty text.
        My.Computer.FileSystem.WriteAllText((Init.PathStr & "\" & Init.TradeFileDCName), ItemStr, False)

    End Sub

    ''' <summary>
    ''' Downloads regular trades with request id 3506. Like DL_TradesDC_New, it puts 0 at byte 70 of
    ''' the request and blinks the label during the wait, then passes the reply to saveTrades_New.
    ''' </summary>
    Private Sub DL_Trades_New()
        UMSRouteObj = New UMSRoute
        CurrReq = 3506
        UMSRouteObj.RegisterUMSType(Init.UMSMsg.REP_NML)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label3.ForeColor = Color.Gold
        lblTrades.BackColor = Color.Gold
        lblTrades.Refresh()

        Dim SendArr() As Byte, RecvArr() As Byte, Status As Integer
        Dim BufferArr() As Byte
        SendArr = Utility.GetSendArr_New(Init.USPCReq.REQ_TRADES_NEW)
        Dim FldValue As Int32 = 0
        Dim arr() As Byte = Utility.GetInt2ByteArr(FldValue)
        ' Same 4-byte zero field at byte 70 as in the DC trades request. It must be written before
        ' the request is dispatched.
        Array.Copy(arr, 0, SendArr, 70, 4)
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        Status = Init.NIML_MsgBridge.DispatchMsg(SendArr, Init.USPCReq.REQ_TRADES_NEW, 3506, Me, False, True)
        If Status = SendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim FirstTime As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    BufferArr = Me.Tag
                    Me.Tag = New Button
                    If FirstTime = False Then
                        ReDim Preserve RecvArr(BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, 0, BufferArr.GetLength(0))
                    Else
                        ReDim Preserve RecvArr(RecvArr.GetLength(0) + BufferArr.GetLength(0) - 1)
                        Array.Copy(BufferArr, 0, RecvArr, RecvArr.GetLength(0) - BufferArr.GetLength(0), BufferArr.GetLength(0))
                    End If
                    FirstTime = True
                    ' Toggles the label colour once for each chunk received, as in
                    ' DL_TradesDC_New.
                    If lblTrades.BackColor = Color.Gold Then
                        lblTrades.BackColor = Color.Yellow
                        lblTrades.Refresh()
                    Else
                        lblTrades.BackColor = Color.Gold
                        lblTrades.Refresh()
                    End If

                End If
                Application.DoEvents()
            End While

            RecvArr = Init.SocketRcvArr
            FirstTime = IIf(RecvArr.Length = 0, False, True)
            Init.NIML_MsgBridge.RemoveMsgNode(3506)
            If FirstTime = True Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, RecvArr) = Init.eFBStatus.eFBStatus_Success Then
                    If FirstTime = True Then
                        saveTrades_New(RecvArr)
                    End If
                    lblTrades.BackColor = Color.GreenYellow
                    lblTrades.Text = TickSign
                    lblTrades.Refresh()
                Else
                    ' A non-success reply with 1 in the 4-byte field at offset 59 still shows the
                    ' green tick. Either way saveTrades_New then runs with an empty array.
                    If Utility.GetNumber(RecvArr, 59, 4) = 1 Then
                        lblTrades.BackColor = Color.GreenYellow
                        lblTrades.Text = TickSign
                    Else
                        lblTrades.BackColor = Color.Red
                    End If
                    lblTrades.Refresh()
                    RecvArr = New Byte() {}
                    saveTrades_New(RecvArr)
                End If
            Else
                lblTrades.BackColor = Color.GreenYellow
                lblTrades.Text = TickSign
                lblTrades.Refresh()
                RecvArr = New Byte() {}
                saveTrades_New(RecvArr)
            End If
        Else
            lblTrades.BackColor = Color.Red
            lblTrades.Refresh()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label3.ForeColor = Color.WhiteSmoke
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

End Class
