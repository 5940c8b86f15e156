' Fetches several kinds of per-series market snapshot and a group list through
' Init.NIML_MsgBridge, then parses the raw reply bytes into shared state or a text file. Each DL_
' method registers a UMSRoute and dispatches a request built by GetSendArr or GetSendArr_New. It
' then spins on Application.DoEvents until ExitFlag is set, collecting byte arrays that appear in
' Me.Tag and recolouring a status label. After the wait it takes Init.SocketRcvArr as the reply,
' removes the message node, checks the status with Utility.UpdateFBStatus and passes the bytes to
' its save routine. The save routines split the reply into fixed-size records and write fields
' into Init.MWArr or Init.MWDCArr entries found by series id; saveGroups instead writes
' pipe-separated lines to a file. All DL_ methods share UMSRouteObj, CurrReq, ExitFlag and Me.Tag,
' so one must finish before another starts or they overwrite each other's state.
Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends a BBO request with code 1460, collects the reply under code 1560 and parses it with
    ''' saveBBO. The wait loop ends when the running reply total is exactly 72 bytes, or when
    ''' ExitFlag is set outside this method. BBOTimer is stopped while a chunk is handled and
    ''' started again after it, so its interval always counts from the latest chunk.
    ''' </summary>
    Private Sub DL_BBO()
        Dim ReplyArr() As Byte, SendArr As Byte(), BytesRead As Integer, TotalReplyArr() As Byte
        UMSRouteObj = New UMSRoute
        ' CurrReq, the reply code passed to DispatchMsg and the code passed to RemoveMsgNode all
        ' carry 1560; keep the three values in step when changing any of them.
        CurrReq = 1560
        UMSRouteObj.RegisterUMSType(1605)
        ' The route goes into the shared register before dispatch, so it is in place for the
        ' reply. It is taken out again at the end of the method on both the sent and the failed
        ' path.
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label16.ForeColor = Color.Gold
        Me.lblBBO.BackColor = Color.Yellow
        Me.lblBBO.Refresh()

        SendArr = GetSendArr(1460)
        ' Me.Tag acts as a mailbox: any non-array object means nothing has arrived yet, and the
        ' loop below waits until something replaces it with a byte array.
        Me.Tag = New Button()
        SocketRcvArr = New Byte() {}
        BytesRead = Init.NIML_MsgBridge.DispatchMsg(SendArr, 1460, 1560, Me, False, True)
        ' A send that reports fewer bytes than the request holds is treated as a transmission
        ' failure, and no wait takes place.
        If BytesRead = SendArr.Length Then
            'Update Reply Status message
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get BBO Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim bFirstRecieved As Boolean = False
            Me.BBOTimer.Start()
            ' DoEvents at the bottom of the loop keeps the form processing messages, which lets
            ' handlers run that can change Me.Tag or ExitFlag while this loop spins.
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    Me.BBOTimer.Stop()
                    ReplyArr = Me.Tag
                    ' Tag is reset to a fresh Button straight away, so the next chunk is seen as a
                    ' new array rather than this one being read again.
                    Me.Tag = New Button

                    ' The first chunk sizes the buffer exactly. Later chunks grow it by the chunk
                    ' length and copy at the old end; for example, 500 bytes held plus a 300-byte
                    ' chunk gives length 800, with the copy starting at index 500.
                    If bFirstRecieved = False Then
                        ReDim Preserve TotalReplyArr(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, 0, ReplyArr.GetLength(0))
                    Else '2nd reply onwards
                        ReDim Preserve TotalReplyArr(TotalReplyArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, TotalReplyArr.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    bFirstRecieved = True

                    'if header only is recieved implies no data
                    If TotalReplyArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                    Me.BBOTimer.Start()
                End If
                Application.DoEvents()
            End While
            Me.BBOTimer.Stop()
            ' The chunks gathered above are not what gets parsed; the reply handed on is whatever
            ' Init.SocketRcvArr holds, and an empty array there counts as no reply.
            TotalReplyArr = Init.SocketRcvArr
            bFirstRecieved = IIf(TotalReplyArr.Length = 0, False, True)
            'Remove the Message Node 
            Init.NIML_MsgBridge.RemoveMsgNode(1560)
            ' There are three outcomes. A successful status saves the reply and shows a tick. A
            ' failed status turns the label red and saves an empty array. No reply at all still
            ' shows a tick and saves an empty array.
            If bFirstRecieved = True Then
                'Update Reply Status message
                If Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, TotalReplyArr) = eFBStatus.eFBStatus_Success Then
                    If bFirstRecieved = True Then
                        Call saveBBO(TotalReplyArr)
                    End If
                    Me.lblBBO.BackColor = Color.GreenYellow
                    Me.lblBBO.Text = TickSign
                    Me.lblBBO.Refresh()
                Else
                    Me.lblBBO.BackColor = Color.Red
                    Me.lblBBO.Refresh()
                    ' ReDim to -1 gives a zero-length array, so saveBBO's bounds guard stops
                    ' before the first record is read.
                    ReDim TotalReplyArr(-1)
                    Call saveBBO(TotalReplyArr)
                End If
            Else
                Me.lblBBO.BackColor = Color.GreenYellow
                Me.lblBBO.Text = TickSign
                Me.lblBBO.Refresh()
                ReDim TotalReplyArr(-1)
                Call saveBBO(TotalReplyArr)
            End If
        Else
            Me.lblBBO.BackColor = Color.Red
            Me.lblBBO.Refresh()
            'Update Reply Status message 
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Label16 returns to WhiteSmoke on every path, undoing the Gold set at the start.
        Label16.ForeColor = Color.WhiteSmoke
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Reads the record count with GetDLRows at offset 68. It then copies 100-byte records,
    ''' starting after a 72-byte header, into BBOArr and applies each one with UpdateDynamicBBO.
    ''' Each reply packet holds four records, so after every fourth the position jumps to 72 bytes
    ''' into the next packet of Init.RepPacketSize bytes.
    ''' </summary>
    Private Sub saveBBO(ByRef ReplyArr() As Byte)
        Dim NoOfgroups As Integer, BBOCount As Integer, NoOfSeries As Integer
        Dim ReplyStart As Integer
        Dim PacketColumn As New DataColumn
        Dim PacketRow As DataRow
        Dim GrNo As Integer, GrName As String, GrStatus As String, GrChanged As String
        Dim BBOArr(99) As Byte, BBOStr As String

        NoOfSeries = GetDLRows(ReplyArr, 68)
        ReplyStart = 72
        BBOStr = ""
        For BBOCount = 1 To NoOfSeries
            ' Stops early when the count claims more records than the buffer holds, so a short or
            ' zero-length reply never leads to an out-of-range copy.
            If ReplyStart < 0 OrElse ReplyStart + 100 > ReplyArr.Length Then
                Exit For
            End If
            Array.Copy(ReplyArr, ReplyStart, BBOArr, 0, 100)
            Call UpdateDynamicBBO(BBOArr)
            ReplyStart += 100
            ' Example: records 1 to 4 start at 72, 172, 272 and 372. After record 4, ReplyStart
            ' becomes 1*RepPacketSize+72, and after record 8 it becomes 2*RepPacketSize+72.
            ' BBOCount/4 is a floating division, but it is exact here because BBOCount is a
            ' multiple of 4.
            If BBOCount Mod 4 = 0 Then
                'This will move the counter to 72 if 4 series data has been read so that the next series data will now start from the start of the next packet
                ReplyStart = (BBOCount / 4) * Init.RepPacketSize + 72
            End If
        Next
    End Sub

    ''' <summary>
    ''' Decodes one 100-byte record into the Init.MWArr entry whose series matches the id in bytes 0
    ''' to 3; a negative index from FindSeriesId means the record is ignored. Each field set here
    ''' overwrites the entry's previous value rather than merging with it.
    ''' </summary>
    Private Sub UpdateDynamicBBO(ByRef BBODetArr() As Byte)
        Dim Buycount As Integer, SeriesId As Integer, i As Integer
        'Series ID
        Dim BBOSeriesId As Integer = GetNumber(BBODetArr, 0, 4)
        SeriesId = FindSeriesId(BBOSeriesId)
        If SeriesId >= 0 Then
            Init.MWArr(SeriesId).LastTradePrice = GetNumber(BBODetArr, 4, 4)
            Init.MWArr(SeriesId).LastTradeQty = GetNumber(BBODetArr, 8, 4)
            Init.MWArr(SeriesId).HighPrice = GetNumber(BBODetArr, 12, 4)
            Init.MWArr(SeriesId).LowPrice = GetNumber(BBODetArr, 16, 4)
            Init.MWArr(SeriesId).OpenPrice = GetNumber(BBODetArr, 20, 4)
            Init.MWArr(SeriesId).ClosePrice = GetNumber(BBODetArr, 24, 4)
            Init.MWArr(SeriesId).SeriesOpenPrice = GetNumber(BBODetArr, 28, 4)
            Init.MWArr(SeriesId).BuyPrice = GetNumberBoth(BBODetArr, 32, 4)
            Init.MWArr(SeriesId).BuyQty = GetNumber(BBODetArr, 36, 4)
            Init.MWArr(SeriesId).SellPrice = GetNumber(BBODetArr, 40, 4)
            Init.MWArr(SeriesId).SellQty = GetNumber(BBODetArr, 44, 4)
            Init.MWArr(SeriesId).NoOfTrades = GetNumber(BBODetArr, 48, 4)
            Init.MWArr(SeriesId).TotVol = GetNumber(BBODetArr, 52, 4)
            ' The total value spans two 4-byte fields: the one at 56, plus the one at 60 times
            ' 10,000,000, computed as Long. For example, 5 and 3 give 30,000,005.
            Init.MWArr(SeriesId).TotValue = GetNumber(BBODetArr, 56, 4) + (GetNumber(BBODetArr, 60, 4) * 10000000L)
            ' The indicators become "#" only when the single byte at 65 (buy) or 66 (sell) trims
            ' to "Y"; anything else gives an empty string.
            Init.MWArr(SeriesId).BuyInd = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(BBODetArr, 65, 1)) = "Y", "#", "")
            Init.MWArr(SeriesId).SellInd = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(BBODetArr, 66, 1)) = "Y", "#", "")
            ' Open interest arrives as 10-byte text at offsets 80 and 90; Val turns text with no
            ' leading number into 0.
            Init.MWArr(SeriesId).PrevOpenInt = Val(GetZTString(System.Text.Encoding.UTF8.GetString(BBODetArr, 80, 10)))
            Init.MWArr(SeriesId).OpenInt = Val(GetZTString(System.Text.Encoding.UTF8.GetString(BBODetArr, 90, 10)))
        End If
    End Sub

    ''' <summary>
    ''' Follows the same request-and-wait sequence as DL_BBO, using codes 3055 and 3555, a request
    ''' from GetSendArr_New and saveMktBBO as the parser. Its loop has no 72-byte check and no
    ''' timer, so it ends only when ExitFlag is set outside this method. Each chunk flips lblBBO
    ''' between Gold and Yellow.
    ''' </summary>
    Private Sub DL_MktBBO()
        Dim ReplyArr() As Byte, SendArr As Byte(), BytesRead As Integer, TotalReplyArr() As Byte
        UMSRouteObj = New UMSRoute
        CurrReq = 3555
        UMSRouteObj.RegisterUMSType(1605)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label16.ForeColor = Color.Gold
        Me.lblBBO.BackColor = Color.Yellow
        Me.lblBBO.Refresh()

        SendArr = GetSendArr_New(3055)
        Me.Tag = New Button()
        SocketRcvArr = New Byte() {}
        BytesRead = Init.NIML_MsgBridge.DispatchMsg(SendArr, 3055, 3555, Me, False, True)
        If BytesRead = SendArr.Length Then
            'Update Reply Status message
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Market BBO Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim bFirstRecieved As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    ReplyArr = Me.Tag
                    Me.Tag = New Button
                    If bFirstRecieved = False Then
                        ReDim Preserve TotalReplyArr(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, 0, ReplyArr.GetLength(0))
                    Else '2nd reply onwards
                        ReDim Preserve TotalReplyArr(TotalReplyArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, TotalReplyArr.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    bFirstRecieved = True
                    If Me.lblBBO.BackColor = Color.Gold Then
                        Me.lblBBO.BackColor = Color.Yellow
                        Me.lblBBO.Refresh()
                    Else
                        Me.lblBBO.BackColor = Color.Gold
                        Me.lblBBO.Refresh()
                    End If
                End If
                Application.DoEvents()
            End While
            ' As in DL_BBO, the parsed reply is Init.SocketRcvArr, not the chunks collected in the
            ' loop.
            TotalReplyArr = Init.SocketRcvArr
            bFirstRecieved = IIf(TotalReplyArr.Length = 0, False, True)
            'Remove the Message Node 
            Init.NIML_MsgBridge.RemoveMsgNode(3555)
            If bFirstRecieved = True Then
                'Update Reply Status message
                If Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, TotalReplyArr) = eFBStatus.eFBStatus_Success Then
                    If bFirstRecieved = True Then
                        Call saveMktBBO(TotalReplyArr)
                    End If
                    Me.lblBBO.BackColor = Color.GreenYellow
                    Me.lblBBO.Text = TickSign
                    Me.lblBBO.Refresh()
                Else
                    Me.lblBBO.BackColor = Color.Red
                    Me.lblBBO.Refresh()
                    ReDim TotalReplyArr(-1)
                    ' With a zero-length array, saveMktBBO computes zero records and updates
                    ' nothing.
                    Call saveMktBBO(TotalReplyArr)
                End If
            Else
                Me.lblBBO.BackColor = Color.GreenYellow
                Me.lblBBO.Text = TickSign
                Me.lblBBO.Refresh()
                ReDim TotalReplyArr(-1)
                Call saveMktBBO(TotalReplyArr)
            End If
        Else
            Me.lblBBO.BackColor = Color.Red
            Me.lblBBO.Refresh()
            'Update Reply Status message 
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label16.ForeColor = Color.WhiteSmoke

        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Splits the reply into back-to-back records of Init.RepPacketSize_New bytes with no header
    ''' skip; integer division drops any trailing partial record. For example, 2,000 bytes with a
    ''' size of 700 gives two records and 600 unused bytes. Each record is copied into the 701-byte
    ''' BBOArr, so RepPacketSize_New must not exceed 701. UpdateMktBBO reads up to byte 424, so with
    ''' records shorter than 425 bytes those fields read as zero.
    ''' </summary>
    Private Sub saveMktBBO(ByRef ReplyArr() As Byte)
        Dim NoOfgroups As Integer, BBOCount As Integer, NoOfSeries As Integer
        Dim ReplyStart As Integer
        Dim PacketColumn As New DataColumn
        Dim PacketRow As DataRow
        Dim GrNo As Integer, GrName As String, GrStatus As String, GrChanged As String
        Dim BBOArr(700) As Byte, BBOStr As String

        '6/6/2019
        NoOfSeries = (ReplyArr.Length \ Init.RepPacketSize_New)
        BBOStr = ""
        For BBOCount = 0 To NoOfSeries - 1
            Array.Copy(ReplyArr, BBOCount * Init.RepPacketSize_New, BBOArr, 0, Init.RepPacketSize_New)
            Call UpdateMktBBO(BBOArr)
        Next

    End Sub

    ''' <summary>
    ''' Decodes one record into the Init.MWArr entry found by the series id at byte 234, and skips
    ''' the record when FindSeriesId returns a negative index. The counts of depth levels sit at 313
    ''' (buy) and 317 (sell). Up to five 16-byte levels start at 345, each holding buy price, buy
    ''' quantity, sell price and sell quantity.
    ''' </summary>
    Private Sub UpdateMktBBO(ByRef BBODetArr() As Byte)
        Dim BuyCount As Integer, SellCount As Integer, i As Integer
        'Series ID
        Dim BBOSeriesId As Integer = GetNumber(BBODetArr, 234, 4)
        Dim IMobSeriesId As Integer = FindSeriesId(BBOSeriesId)
        If IMobSeriesId >= 0 Then
            Init.MWArr(IMobSeriesId).LastTradePrice = GetNumber(BBODetArr, 238, 4)
            Init.MWArr(IMobSeriesId).LastTradeQty = GetNumber(BBODetArr, 242, 4)
            Init.MWArr(IMobSeriesId).HighPrice = GetNumber(BBODetArr, 246, 4)
            Init.MWArr(IMobSeriesId).LowPrice = GetNumber(BBODetArr, 250, 4)
            Init.MWArr(IMobSeriesId).OpenPrice = GetNumber(BBODetArr, 254, 4)
            Init.MWArr(IMobSeriesId).ClosePrice = GetNumber(BBODetArr, 258, 4)
            ' OpenPrice and SeriesOpenPrice are both read from offset 254, so after this update
            ' they always hold the same value.
            Init.MWArr(IMobSeriesId).SeriesOpenPrice = GetNumber(BBODetArr, 254, 4)
            Init.MWArr(IMobSeriesId).NoOfTrades = GetNumber(BBODetArr, 282, 4)
            Init.MWArr(IMobSeriesId).TotVol = GetNumber(BBODetArr, 286, 4)
            Init.MWArr(IMobSeriesId).TotValue = GetNumberLong(BBODetArr, 290, 8)
            ' The bytes at 299 and 300 are compared as characters with "Y"; a match gives "#",
            ' anything else an empty string.
            Init.MWArr(IMobSeriesId).BuyInd = If(Chr(BBODetArr(299)).Equals("Y"c), "#", "")
            Init.MWArr(IMobSeriesId).SellInd = If(Chr(BBODetArr(300)).Equals("Y"c), "#", "")
            Init.MWArr(IMobSeriesId).PrevOpenInt = GetNumber(BBODetArr, 301, 4)
            Init.MWArr(IMobSeriesId).OpenInt = GetNumber(BBODetArr, 305, 4)
            ' The 8 bytes at 337 pass through Utility.GetTimeStr, and Mid keeps 8 characters of
            ' its result from position 12 (1-based).
            Init.MWArr(IMobSeriesId).LastTrdTime = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(BBODetArr, 337, 8), False), 12, 8)

            Init.MWArr(IMobSeriesId).NoBBO = GetNumber(BBODetArr, 309, 4)
            BuyCount = GetNumber(BBODetArr, 313, 4)
            SellCount = GetNumber(BBODetArr, 317, 4)

            ' The best price and quantity at 266 to 278 are taken only when that side's count is
            ' positive. Otherwise they are zeroed, so a side that has emptied does not keep its
            ' old values.
            If BuyCount > 0 Then
                Init.MWArr(IMobSeriesId).BuyPrice = GetNumber(BBODetArr, 266, 4)
                Init.MWArr(IMobSeriesId).BuyQty = GetNumber(BBODetArr, 270, 4)
            Else
                Init.MWArr(IMobSeriesId).BuyPrice = 0
                Init.MWArr(IMobSeriesId).BuyQty = 0
            End If
            If SellCount > 0 Then
                Init.MWArr(IMobSeriesId).SellPrice = GetNumber(BBODetArr, 274, 4)
                Init.MWArr(IMobSeriesId).SellQty = GetNumber(BBODetArr, 278, 4)
            Else
                Init.MWArr(IMobSeriesId).SellPrice = 0
                Init.MWArr(IMobSeriesId).SellQty = 0
            End If

            i = 345
            ' Levels past each side's count are zeroed, so all five BBOArr entries are rewritten
            ' on every update. For example, BuyCount 2 fills buy levels 0 and 1 from offsets 345
            ' and 361 and clears buy levels 2 to 4. The entry's BBOArr must therefore have at
            ' least five elements.
            For j As Integer = 0 To 4 Step 1
                If (j + 1) > BuyCount Then
                    Init.MWArr(IMobSeriesId).BBOArr(j).BuyPrice = 0
                    Init.MWArr(IMobSeriesId).BBOArr(j).BuyQty = 0
                Else
                    Init.MWArr(IMobSeriesId).BBOArr(j).BuyPrice = GetNumber(BBODetArr, 345 + (j * 16) + 0, 4)
                    Init.MWArr(IMobSeriesId).BBOArr(j).BuyQty = GetNumber(BBODetArr, 345 + (j * 16) + 4, 4)
                End If

                If (j + 1) > SellCount Then
                    Init.MWArr(IMobSeriesId).BBOArr(j).SellPrice = 0
                    Init.MWArr(IMobSeriesId).BBOArr(j).SellQty = 0
                Else
                    Init.MWArr(IMobSeriesId).BBOArr(j).SellPrice = GetNumber(BBODetArr, 345 + (j * 16) + 8, 4)
                    Init.MWArr(IMobSeriesId).BBOArr(j).SellQty = GetNumber(BBODetArr, 345 + (j * 16) + 12, 4)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Follows the same flow as DL_MktBBO, using codes 5055 and 5555, the lblBBOH_DC and lblBBO_DC
    ''' labels and saveMktBBO_DC as the parser. Its loop likewise ends only through ExitFlag.
    ''' </summary>
    Private Sub DL_MktBBO_DC()
        Dim ReplyArr() As Byte, SendArr As Byte(), BytesRead As Integer, TotalReplyArr() As Byte
        UMSRouteObj = New UMSRoute
        CurrReq = 5555
        UMSRouteObj.RegisterUMSType(1605)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Me.lblBBOH_DC.ForeColor = Color.Gold
        Me.lblBBO_DC.BackColor = Color.Yellow
        Me.lblBBO_DC.Refresh()

        SendArr = GetSendArr_New(5055)
        Me.Tag = New Button()
        SocketRcvArr = New Byte() {}

        BytesRead = Init.NIML_MsgBridge.DispatchMsg(SendArr, 5055, 5555, Me, False, True)
        If BytesRead = SendArr.Length Then
            'Update Reply Status message
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Market BBO (DC) Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim bFirstRecieved As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    ReplyArr = Me.Tag
                    Me.Tag = New Button
                    If bFirstRecieved = False Then
                        ReDim Preserve TotalReplyArr(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, 0, ReplyArr.GetLength(0))
                    Else '2nd reply onwards
                        ReDim Preserve TotalReplyArr(TotalReplyArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, TotalReplyArr.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    bFirstRecieved = True
                    If Me.lblBBO_DC.BackColor = Color.Gold Then
                        Me.lblBBO_DC.BackColor = Color.Yellow
                        Me.lblBBO_DC.Refresh()
                    Else
                        Me.lblBBO_DC.BackColor = Color.Gold
                        Me.lblBBO_DC.Refresh()
                    End If
                End If
                Application.DoEvents()
            End While
            ' Parsing uses Init.SocketRcvArr; an empty array here leads to the no-reply branch.
            TotalReplyArr = Init.SocketRcvArr
            bFirstRecieved = IIf(TotalReplyArr.Length = 0, False, True)
            'Remove the Message Node 
            Init.NIML_MsgBridge.RemoveMsgNode(5555)
            If bFirstRecieved = True Then
                'Update Reply Status message
                If Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, TotalReplyArr) = eFBStatus.eFBStatus_Success Then
                    If bFirstRecieved = True Then
                        Call saveMktBBO_DC(TotalReplyArr)
                    End If
                    Me.lblBBO_DC.BackColor = Color.GreenYellow
                    Me.lblBBO_DC.Text = TickSign
                    Me.lblBBO_DC.Refresh()
                Else
                    Me.lblBBO_DC.BackColor = Color.Red
                    Me.lblBBO_DC.Refresh()
                    ReDim TotalReplyArr(-1)
                    Call saveMktBBO_DC(TotalReplyArr)
                End If
            Else
                Me.lblBBO_DC.BackColor = Color.GreenYellow
                Me.lblBBO_DC.Text = TickSign
                Me.lblBBO_DC.Refresh()
                ReDim TotalReplyArr(-1)
                Call saveMktBBO_DC(TotalReplyArr)
            End If
        Else
            Me.lblBBO_DC.BackColor = Color.Red
            Me.lblBBO_DC.Refresh()
            'Update Reply Status message 
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Me.lblBBOH_DC.ForeColor = Color.WhiteSmoke

        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Splits the reply into whole records of Init.RepPacketSize_New bytes exactly as saveMktBBO
    ''' does, but passes each one to UpdateMktBBO_DC; the same 701-byte limit on record size
    ''' applies.
    ''' </summary>
    Private Sub saveMktBBO_DC(ByRef ReplyArr() As Byte)
        Dim NoOfGrs As Integer, BBOCount As Integer, NoOfSeries As Integer
        Dim ReplyStart As Integer
        Dim PacketColumn As New DataColumn
        Dim PacketRow As DataRow
        Dim GrNo As Integer, GrName As String, GrStatus As String, GrChanged As String
        Dim BBOArr(700) As Byte, BBOStr As String

        '6/4/2019
        NoOfSeries = (ReplyArr.Length \ Init.RepPacketSize_New)
        BBOStr = ""
        For BBOCount = 0 To NoOfSeries - 1
            Array.Copy(ReplyArr, BBOCount * Init.RepPacketSize_New, BBOArr, 0, Init.RepPacketSize_New)
            Call UpdateMktBBO_DC(BBOArr)
        Next

    End Sub

    ''' <summary>
    ''' Uses the same record layout as UpdateMktBBO, but looks up the series with FindSeriesDCId and
    ''' writes into Init.MWDCArr. Prices are decoded with BitConverter.ToInt32, which follows the
    ''' machine's byte order, while quantities, counts and the series id go through GetNumber.
    ''' </summary>
    Private Sub UpdateMktBBO_DC(ByRef BBODCDetArr() As Byte)
        Dim BuyCount As Integer, SellCount As Integer, i As Integer
        'Series ID
        Dim BBOSeriesId As Integer = GetNumber(BBODCDetArr, 234, 4)
        Dim IMobSeriesId As Integer = FindSeriesDCId(BBOSeriesId)
        If IMobSeriesId >= 0 Then
            Init.MWDCArr(IMobSeriesId).LastTradePrice = BitConverter.ToInt32(BBODCDetArr, 238)
            Init.MWDCArr(IMobSeriesId).LastTradeQty = GetNumber(BBODCDetArr, 242, 4)
            Init.MWDCArr(IMobSeriesId).HighPrice = BitConverter.ToInt32(BBODCDetArr, 246)
            Init.MWDCArr(IMobSeriesId).LowPrice = BitConverter.ToInt32(BBODCDetArr, 250)
            Init.MWDCArr(IMobSeriesId).OpenPrice = BitConverter.ToInt32(BBODCDetArr, 254)
            Init.MWDCArr(IMobSeriesId).ClosePrice = BitConverter.ToInt32(BBODCDetArr, 258)
            Init.MWDCArr(IMobSeriesId).SeriesOpenPrice = BitConverter.ToInt32(BBODCDetArr, 254)
            Init.MWDCArr(IMobSeriesId).NoOfTrades = GetNumber(BBODCDetArr, 282, 4)
            Init.MWDCArr(IMobSeriesId).TotVol = GetNumber(BBODCDetArr, 286, 4)
            ' The 8-byte total value at 290 is read with BitConverter.ToInt64 and stored as its
            ' decimal string.
            Init.MWDCArr(IMobSeriesId).TotValue = BitConverter.ToInt64(BBODCDetArr, 290).ToString()
            Init.MWDCArr(IMobSeriesId).BuyInd = If(Chr(BBODCDetArr(299)).Equals("Y"c), "#", "")
            Init.MWDCArr(IMobSeriesId).SellInd = If(Chr(BBODCDetArr(300)).Equals("Y"c), "#", "")
            Init.MWDCArr(IMobSeriesId).PrevOpenInt = GetNumber(BBODCDetArr, 301, 4)
            Init.MWDCArr(IMobSeriesId).OpenInt = GetNumber(BBODCDetArr, 305, 4)
            Init.MWDCArr(IMobSeriesId).LastTrdTime = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(BBODCDetArr, 337, 8), False), 12, 8)

            Init.MWDCArr(IMobSeriesId).NoBBO = GetNumber(BBODCDetArr, 309, 4)
            BuyCount = GetNumber(BBODCDetArr, 313, 4)
            SellCount = GetNumber(BBODCDetArr, 317, 4)
            If BuyCount > 0 Then
                Init.MWDCArr(IMobSeriesId).BuyPrice = BitConverter.ToInt32(BBODCDetArr, 266)
                Init.MWDCArr(IMobSeriesId).BuyQty = GetNumber(BBODCDetArr, 270, 4)
            Else
                Init.MWDCArr(IMobSeriesId).BuyPrice = 0
                Init.MWDCArr(IMobSeriesId).BuyQty = 0
            End If
            If SellCount > 0 Then
                Init.MWDCArr(IMobSeriesId).SellPrice = BitConverter.ToInt32(BBODCDetArr, 274)
                Init.MWDCArr(IMobSeriesId).SellQty = GetNumber(BBODCDetArr, 278, 4)
            Else
                Init.MWDCArr(IMobSeriesId).SellPrice = 0
                Init.MWDCArr(IMobSeriesId).SellQty = 0
            End If
            i = 345
            ' As in UpdateMktBBO, all five depth levels are rewritten, and levels beyond BuyCount
            ' or SellCount are set to zero.
            For j As Integer = 0 To 4 Step 1
                If (j + 1) > BuyCount Then
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).BuyPrice = 0
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).BuyQty = 0
                Else
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).BuyPrice = BitConverter.ToInt32(BBODCDetArr, 345 + (j * 16) + 0)
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).BuyQty = GetNumber(BBODCDetArr, 345 + (j * 16) + 4, 4)
                End If

                If (j + 1) > SellCount Then
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).SellPrice = 0
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).SellQty = 0
                Else
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).SellPrice = BitConverter.ToInt32(BBODCDetArr, 345 + (j * 16) + 8)
                    Init.MWDCArr(IMobSeriesId).BBOArr(j).SellQty = GetNumber(BBODCDetArr, 345 + (j * 16) + 12, 4)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Requests the group list with codes 1214 and 1314 and parses it with saveGroups, which
    ''' rewrites the group file. The wait loop ends on a 72-byte running total or through ExitFlag,
    ''' and reuses BBOTimer with the same stop-and-restart pattern as DL_BBO. Unlike DL_BBO, the
    ''' timer is not started before the first chunk.
    ''' </summary>
    Private Sub DL_Groups()
        Dim ReplyArr() As Byte, SendArr As Byte(), BytesRead As Integer, TotalReplyArr() As Byte
        UMSRouteObj = New UMSRoute
        CurrReq = 1314
        Label15.ForeColor = Color.Gold

        UMSRouteObj.RegisterUMSType(1605)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Me.lblGroups.BackColor = Color.Yellow
        Me.lblGroups.Refresh()

        SendArr = GetSendArr(1214)
        Me.Tag = New Button()
        SocketRcvArr = New Byte() {}

        BytesRead = Init.NIML_MsgBridge.DispatchMsg(SendArr, 1214, 1314, Me, False, True)
        If BytesRead = SendArr.Length Then
            'Update Reply Status message
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Group Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim bFirstRecieved As Boolean = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray = True Then
                    Me.BBOTimer.Stop()
                    ReplyArr = Me.Tag
                    Me.Tag = New Button
                    If bFirstRecieved = False Then
                        ReDim Preserve TotalReplyArr(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, 0, ReplyArr.GetLength(0))
                    Else '2nd reply onwards
                        ReDim Preserve TotalReplyArr(TotalReplyArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, TotalReplyArr, TotalReplyArr.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    bFirstRecieved = True

                    'if header only is recieved implies no data
                    If TotalReplyArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                    Me.BBOTimer.Start()
                End If
                Application.DoEvents()
            End While
            Me.BBOTimer.Stop()
            ' The reply parsed is Init.SocketRcvArr; the accumulated chunks only drive the 72-byte
            ' exit test.
            TotalReplyArr = Init.SocketRcvArr
            bFirstRecieved = IIf(TotalReplyArr.Length = 0, False, True)
            'Remove the Message Node 
            Init.NIML_MsgBridge.RemoveMsgNode(1314)
            If bFirstRecieved = True Then
                'Update Reply Status message
                If Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, TotalReplyArr) = eFBStatus.eFBStatus_Success Then
                    If bFirstRecieved = True Then
                        Call saveGroups(TotalReplyArr)
                    End If
                    Me.lblGroups.BackColor = Color.GreenYellow
                    Me.lblGroups.Text = TickSign
                    Me.lblGroups.Refresh()
                Else
                    Me.lblGroups.BackColor = Color.Red
                    Me.lblGroups.Refresh()
                    ReDim TotalReplyArr(-1)
                    ' saveGroups still runs on a failed status, and it overwrites the group file.
                    ' As long as GetDLRows returns normally, no record passes the bounds check of
                    ' an empty array, so the file is left empty.
                    Call saveGroups(TotalReplyArr)
                End If
            Else
                Me.lblGroups.BackColor = Color.GreenYellow
                Me.lblGroups.Text = TickSign
                Me.lblGroups.Refresh()
                ReDim TotalReplyArr(-1)
                Call saveGroups(TotalReplyArr)
            End If
        Else
            Me.lblGroups.BackColor = Color.Red
            Me.lblGroups.Refresh()
            'Update Reply Status message 
            Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label15.ForeColor = Color.WhiteSmoke
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Reads the group count with GetDLRows at offset 70 and walks 20-byte records from byte 72. It
    ''' builds one line per group, with four pipe-separated fields followed by the series text, then
    ''' replaces the file at PathStr\GroupFileName with the result. Each packet holds 21 records, so
    ''' after every 21st the position jumps 72 bytes into the next packet of Init.RepPacketSize
    ''' bytes.
    ''' </summary>
    Private Sub saveGroups(ByRef ReplyArr() As Byte)
        Dim NoOfgroups As Integer, GrCount As Integer, NoOfSeries As Integer
        Dim ReplyStart As Integer
        Dim PacketColumn As New DataColumn
        NoOfgroups = GetDLRows(ReplyArr, 70)
        ReplyStart = 72
        Dim PacketRow As DataRow
        Dim GrNo As Integer, GrName As String, GrStatus As String, GrChanged As String

        Dim StrMsg As String = ""
        For GrCount = 1 To NoOfgroups
            ' A record needs at least 13 bytes for the three numbers and the close flag. The
            ' 7-byte series text at offset 13 is optional and is replaced by a single space when
            ' the buffer ends first.
            If ReplyStart < 0 OrElse ReplyStart + 13 > ReplyArr.GetLength(0) Then
                Exit For
            End If
            StrMsg &= GetNumber(ReplyArr, ReplyStart + 0, 4).ToString & "|" 'Main
            StrMsg &= GetNumber(ReplyArr, ReplyStart + 4, 4).ToString & "|" 'Sub
            StrMsg &= GetNumber(ReplyArr, ReplyStart + 8, 4).ToString & "|" 'Stock
            StrMsg &= GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyStart + 12, 1)) & "|" 'Close
            If ReplyArr.GetLength(0) >= ReplyStart + 13 + 7 Then
                StrMsg &= GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyStart + 13, 7)) 'SeriesID
            Else
                StrMsg &= " " 'SeriesID 
            End If
            StrMsg &= vbCrLf
            ReplyStart += 20
            ' Example: records 1 to 21 start at 72, 92 and onward up to 472. After the 21st,
            ' ReplyStart becomes RepPacketSize+72, and after the 42nd it becomes
            ' 2*RepPacketSize+72.
            If GrCount Mod 21 = 0 Then
                'This will move the counter to 72 if 21 groups have been read so that the next group will now start from the start of the next packet
                ReplyStart = (GrCount / 21) * Init.RepPacketSize + 72
            End If
        Next

        ' The False argument overwrites rather than appends, so the file holds only this
        ' download's groups.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & GroupFileName, StrMsg, False)
    End Sub

End Class
