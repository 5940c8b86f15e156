' Downloads returned-order and pending-order lists over the message bridge and writes each list as
' a pipe-delimited text file. Each DL_ routine registers a UMSRoute for type 1605, dispatches a
' request code and waits for its paired reply code. While it waits it pumps the UI and polls
' Me.Tag for byte-array chunks. It then hands SocketRcvArr to the matching save routine. The 3xxx
' routines read fixed-size items packed several per RepPacketSize_New packet, with fields from
' byte 232. The 14xx/15xx routines read 68-byte records, six per RepPacketSize packet, from byte
' 72. UMSRouteObj, CurrReq, ExitFlag, SocketRcvArr and Me.Tag are form fields that each download
' overwrites, so one download must finish before another starts.
Imports System.Collections.Generic

Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

#Region "Returned Order 2009 Format"
    ''' <summary>
    ''' Parses returned-order items of the 3xxx reply, three 121-byte items per packet, into one
    ''' pipe-delimited line each and overwrites the file named by RetOrdFileDCName. It differs from
    ''' saveRetOrd_New in stride, in how tryCount is read, and in an extra 4-byte number at item
    ''' offset 349 that closes each line.
    ''' </summary>
    Private Sub saveRetOrd_DC_New(ByRef ReplyArr() As Byte)
        Dim RecCount As Integer = GetDLRows_New(ReplyArr, 230)
        Dim OffSet As Integer = 72
        Dim i As Integer
        Dim PacketNo As Integer
        Dim SegNo As Integer
        Dim NoOfSegs As Integer
        Dim ItemOffSet As Integer
        Dim SaveStrT As String

        SaveStrT = ""
        For i = 1 To RecCount
            ' Item i lies in packet Int((i-1)/3) at slot i-1-3*PacketNo. For example, i=3 gives
            ' packet 0, slot 2, ItemOffSet 242. i=4 gives packet 1, slot 0, ItemOffSet
            ' RepPacketSize_New. Every field offset below adds a further 232.
            PacketNo = Int((i - 1) / 3)
            ItemOffSet = PacketNo * RepPacketSize_New + ((i - PacketNo * 3) - 1) * 121
            'Extract the Order Details
            SegNo = 0
            NoOfSegs = 0

            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 232, 4).ToString & "|"        'orderDatetime as int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 236, 4).ToString & "|"    'buyingBSECode as Int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 240, 4).ToString & "|"    'sellingBSECode as Int
            ' BitConverter.ToInt32 reads the four bytes in the machine's byte order, whereas the
            ' other parsers read this field with GetNumberBoth.
            SaveStrT = SaveStrT & BitConverter.ToInt32(ReplyArr, ItemOffSet + 244).ToString & "|"    'tryCount as int

            ' Columns are written in this order, not in byte order, so callerID at 325 precedes
            ' exchange at 283 in the output line.
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 325, 4).ToString & "|"    'callerID as int
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 283, 3).Trim()) & "|"    'exchange char(3)
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 286, 4).ToString & "|"    'stockInstClassfier
            ' Each single-byte flag becomes one character through Chr.
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 315))).ToString & "|"   'orderType
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 256))).ToString & "|"   'type
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 257))).ToString & "|"   'callerType
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 258, 25)).Trim & "|"  'broadcastStr
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 290, 25)).Trim & "|"  'callerInfo

            ' Keeps only 8 characters starting at character 12 of GetTimeStr's result for the
            ' 8-byte field at 317.
            SaveStrT = SaveStrT & Mid(CType(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 317, 8), False), [String]), 12, 8) & "|"  'DateTime
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 349, 4).ToString & vbCrLf

        Next i
        ' WriteAllText with append False replaces the file, so only the latest reply's rows
        ' remain. When RecCount is zero the loop is skipped and an empty file is written.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetOrdFileDCName, SaveStrT, False)

    End Sub

    ''' <summary>
    ''' Requests returned orders with code 3002, waits for reply 3502, then saves the reply with
    ''' saveRetOrd_New and shows the outcome on lblRetOrd. The route for type 1605 is added before
    ''' dispatch and removed at the end of the method.
    ''' </summary>
    Private Sub DL_RetOrd_New()
        UMSRouteObj = New UMSRoute()
        CurrReq = 3502
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label8.ForeColor = Color.Gold
        lblRetOrd.BackColor = Color.Yellow
        lblRetOrd.Refresh()

        Dim SendArr() As Byte
        Dim RcvArr() As Byte
        Dim RetVal As Integer
        Dim RcvImg() As Byte
        Dim IsNetDefOK As Boolean

        SendArr = GetSendArr_New(3002)
        'Set Tag to a Button Type Object
        Me.Tag = New Button
        ' Me.Tag holds a Button while no chunk is pending; the loop treats a byte array found in
        ' Tag as a new chunk, takes it and puts a Button back. SocketRcvArr is emptied so that
        ' data left from an earlier request is not read as this reply.
        SocketRcvArr = New Byte() {}
        ' Any return value other than the request's length counts as a send failure, and then only
        ' the error status is shown.
        RetVal = MITAREN_MsgBridge.DispatchMsg(SendArr, 3002, 3502, Me, False, True)
        If RetVal = SendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RcvdMeta As Boolean = False
            ' Within this method the loop ends only when the gathered chunks total exactly 72
            ' bytes. ExitFlag is a field, so other code can also end it. Application.DoEvents
            ' keeps the form responsive and lets Tag change while waiting.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    RcvArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not RcvdMeta Then
                        ' The first chunk sizes RcvImg to itself, and later chunks grow RcvImg and
                        ' are copied onto its end. For example, chunks of 40 then 32 bytes make a
                        ' 72-byte image, which ends the loop.
                        ReDim Preserve RcvImg(RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, 0, RcvArr.GetLength(0))
                    Else
                        ReDim Preserve RcvImg(RcvImg.GetLength(0) + RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, RcvImg.GetLength(0) - RcvArr.GetLength(0), RcvArr.GetLength(0))
                    End If
                    RcvdMeta = True
                    ' Swaps the label between gold and yellow on each chunk as a progress blink.
                    If lblRetOrd.BackColor = Color.Gold Then
                        lblRetOrd.BackColor = Color.Yellow
                        lblRetOrd.Refresh()
                    Else
                        lblRetOrd.BackColor = Color.Gold
                        lblRetOrd.Refresh()
                    End If
                    If RcvImg.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            ' The bytes gathered through Tag are replaced here by SocketRcvArr, which is what gets
            ' checked and parsed. An empty SocketRcvArr means no reply data arrived.
            RcvImg = SocketRcvArr
            IsNetDefOK = CType(IIf((RcvImg.Length = 0), False, True), Boolean)
            ' Removes the bridge's node for reply 3502 once waiting is over, before the result is
            ' handled.
            MITAREN_MsgBridge.RemoveMsgNode(3502)
            If IsNetDefOK Then
                ' UpdateFBStatus shows the reply's status and also returns it. Only a success
                ' status leads to the reply itself being parsed and saved.
                If UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, RcvImg) = eFBStatus.eFBStatus_Success Then
                    If IsNetDefOK Then
                        saveRetOrd_New(RcvImg)
                    End If
                    lblRetOrd.BackColor = Color.GreenYellow
                    lblRetOrd.Text = TickSign
                    lblRetOrd.Refresh()
                Else
                    ' For a non-success reply, a 4-byte value of 1 at byte 59 still marks the
                    ' download done in green, and any other value marks it red. In both cases the
                    ' save routine gets an empty array instead of the reply.
                    If GetNumber(RcvImg, 59, 4) = 1 Then
                        lblRetOrd.BackColor = Color.GreenYellow
                        lblRetOrd.Text = TickSign
                    Else
                        lblRetOrd.BackColor = Color.Red
                    End If
                    lblRetOrd.Refresh()
                    ReDim RcvImg(-1)
                    saveRetOrd_New(RcvImg)
                End If
            Else
                ' An empty reply is shown as a completed download, and the save routine is given
                ' an empty array.
                lblRetOrd.BackColor = Color.GreenYellow
                lblRetOrd.Text = TickSign
                lblRetOrd.Refresh()
                ReDim RcvImg(-1)
                saveRetOrd_New(RcvImg)
            End If
        Else
            ' Send failure: the label turns red and nothing is saved.
            lblRetOrd.BackColor = Color.Red
            lblRetOrd.Refresh()
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Restores the section label colour and unregisters the route on both the sent and the
        ' failed path.
        Label8.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Parses returned-order items of the 3xxx reply, four 117-byte items per packet, into
    ''' pipe-delimited lines and overwrites RetOrdFileName. Field offsets match saveRetOrd_DC_New up
    ''' to the time field, and there is no trailing field at 349.
    ''' </summary>
    Private Sub saveRetOrd_New(ByRef ReplyArr() As Byte)
        Dim RecCount As Integer = GetDLRows_New(ReplyArr, 230)
        Dim OffSet As Integer = 72
        Dim i As Integer
        Dim PacketNo As Integer
        Dim SegNo As Integer
        Dim NoOfSegs As Integer
        Dim ItemOffSet As Integer
        Dim SaveStrT As String

        SaveStrT = ""
        For i = 1 To RecCount
            ' For example, i=4 gives PacketNo Int(3/4)=0 and ItemOffSet 3*117=351. i=5 gives
            ' PacketNo 1 and ItemOffSet RepPacketSize_New.
            PacketNo = Int((i - 1) / 4)
            ItemOffSet = PacketNo * RepPacketSize_New + ((i - PacketNo * 4) - 1) * 117
            'Extract the Order Details
            SegNo = 0
            NoOfSegs = 0

            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 232, 4).ToString & "|"        'orderDatetime as int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 236, 4).ToString & "|"    'buyingBSECode as Int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 240, 4).ToString & "|"    'sellingBSECode as Int
            ' tryCount is read with GetNumberBoth, while the neighbouring integers use GetNumber.
            SaveStrT = SaveStrT & GetNumberBoth(ReplyArr, ItemOffSet + 244, 4).ToString & "|"    'tryCount as int

            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 325, 4).ToString & "|"    'callerID as int
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 283, 3).Trim()) & "|"    'exchange char(3)
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 286, 4).ToString & "|"    'stockInstClassfier
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 315))).ToString & "|"   'orderType
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 256))).ToString & "|"   'type
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 257))).ToString & "|"   'callerType
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 258, 25)).Trim & "|"  'broadcastStr
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 290, 25)).Trim & "|"  'callerInfo

            ' The last column has no trailing pipe; the line break is added next.
            SaveStrT = SaveStrT & Mid(CType(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 317, 8), False), [String]), 12, 8)  'DateTime
            SaveStrT = SaveStrT & vbCrLf

        Next i
        ' saveRetOrd writes the same RetOrdFileName, so the file's contents come from whichever of
        ' DL_RetOrd and DL_RetOrd_New ran last.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetOrdFileName, SaveStrT, False)

    End Sub
    ''' <summary>
    ''' Older-protocol counterpart of DL_RetOrd_New. It uses request 1402 and reply 1502, builds the
    ''' request with GetSendArr, and reports on lblRetOrd1 without blinking. A non-success status
    ''' always turns lblRetOrd1 red, with no check of byte 59.
    ''' </summary>
    Private Sub DL_RetOrd()
        UMSRouteObj = New UMSRoute()
        CurrReq = 1502
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label8.ForeColor = Color.Gold
        lblRetOrd1.BackColor = Color.Yellow
        lblRetOrd1.Refresh()

        Dim SendArr() As Byte
        Dim RcvArr() As Byte
        Dim RetVal As Integer
        Dim RcvImg() As Byte
        Dim IsNetDefOK As Boolean

        SendArr = GetSendArr(1402)
        'Set Tag to a Button Type Object
        Me.Tag = New Button
        SocketRcvArr = New Byte() {}
        RetVal = MITAREN_MsgBridge.DispatchMsg(SendArr, 1402, 1502, Me, False, True)
        If RetVal = SendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RcvdMeta As Boolean = False
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    RcvArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not RcvdMeta Then
                        ReDim Preserve RcvImg(RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, 0, RcvArr.GetLength(0))
                    Else
                        ReDim Preserve RcvImg(RcvImg.GetLength(0) + RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, RcvImg.GetLength(0) - RcvArr.GetLength(0), RcvArr.GetLength(0))
                    End If
                    RcvdMeta = True
                    ' As in the 3xxx routine, the wait ends here once the chunks total exactly 72
                    ' bytes.
                    If RcvImg.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            RcvImg = SocketRcvArr
            IsNetDefOK = CType(IIf((RcvImg.Length = 0), False, True), Boolean)
            MITAREN_MsgBridge.RemoveMsgNode(1502)
            If IsNetDefOK Then
                If UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, RcvImg) = eFBStatus.eFBStatus_Success Then
                    If IsNetDefOK Then
                        saveRetOrd(RcvImg)
                    End If
                    lblRetOrd1.BackColor = Color.GreenYellow
                    lblRetOrd1.Text = TickSign
                    lblRetOrd1.Refresh()
                Else
                    ' A non-success status leaves the label red, and the file is rewritten through
                    ' saveRetOrd with an empty array.
                    lblRetOrd1.BackColor = Color.Red
                    lblRetOrd1.Refresh()
                    ReDim RcvImg(-1)
                    saveRetOrd(RcvImg)
                End If
            Else
                lblRetOrd1.BackColor = Color.GreenYellow
                lblRetOrd1.Text = TickSign
                lblRetOrd1.Refresh()
                ReDim RcvImg(-1)
                saveRetOrd(RcvImg)
            End If
        Else
            lblRetOrd1.BackColor = Color.Red
            lblRetOrd1.Refresh()
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label8.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Parses the older reply, whose 68-byte records start at byte 72 and come six per
    ''' RepPacketSize packet, and overwrites RetOrdFileName. Strings pass through GetTrimmedStr, and
    ''' exchange is a 2-byte number here rather than a 3-character string.
    ''' </summary>
    Private Sub saveRetOrd(ByRef ReplyArr() As Byte)
        Dim RecCount As Integer = GetDLRows(ReplyArr, 68)
        Dim OffSet As Integer = 72
        Dim i As Integer
        Dim PacketNo As Integer
        Dim SegNo As Integer
        Dim NoOfSegs As Integer
        Dim ItemOffSet As Integer
        Dim SaveStrT As String

        SaveStrT = ""
        For i = 1 To RecCount
            'Extract the Order Details
            SegNo = 0
            NoOfSegs = 0

            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 0, 4).ToString & "|"        'orderDatetime as int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 4, 4).ToString & "|"    'buyingBSECode as Int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 8, 4).ToString & "|"    'sellingBSECode as Int
            SaveStrT = SaveStrT & GetNumberBoth(ReplyArr, OffSet + 12, 4).ToString & "|"    'tryCount as int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 16, 4).ToString & "|"    'stockInstClassfier
            ' callerId is a 4-byte string at 41 but is written right after stockInstClassfier,
            ' ahead of the fields at 20 to 25.
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 41, 4)) & "|"     'callerId
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 20, 2).ToString & "|"    'exchange
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 22, 1)) & "|"     'orderType
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 23, 1)) & "|"    'fillOrKill
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 24, 1)) & "|"    'type
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 25, 16)) & "|"   'broadcastStr
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 45, 12)) & "|"   'callerInfo

            SaveStrT = SaveStrT & Mid(CType(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 57, 8), False), [String]), 12, 8)  'DateTime
            SaveStrT = SaveStrT & vbCrLf
            ' Moves 68 bytes per record: the 65 bytes read, ending with the time field at 57 to
            ' 64, plus 3 more.
            OffSet = OffSet + 65 + 3
            ' After every sixth record the offset jumps to the next packet's data, 72 bytes into
            ' it. For example, after i=6 OffSet is RepPacketSize + 72, and after i=12 it is
            ' 2*RepPacketSize + 72. i/6 is exact because i Mod 6 = 0.
            If i Mod 6 = 0 Then
                OffSet = CType((((i / 6) * RepPacketSize) + 72), Integer)
            End If
        Next i
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetOrdFileName, SaveStrT, False)

    End Sub
#End Region


#Region "Pending Order Processing"
    ''' <summary>
    ''' Requests pending stop-loss orders with code 3009 and reply 3509, saves them via
    ''' savePendSLOrd and reports on lblPendSLOrd. Its wait loop never sets ExitFlag itself, so it
    ''' ends only when ExitFlag is set outside this method.
    ''' </summary>
    Private Sub DL_PendSLOrd()
        UMSRouteObj = New UMSRoute()
        CurrReq = 3509
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label2.ForeColor = Color.Gold
        lblPendSLOrd.BackColor = Color.Yellow
        lblPendSLOrd.Refresh()

        Dim SendArr() As Byte
        Dim RcvArr() As Byte
        Dim RetVal As Integer
        Dim RcvImg() As Byte
        Dim IsNetDefOK As Boolean

        SendArr = GetSendArr_New(3009)
        ' Overwrites bytes 70 to 73 of the request with the 4-byte form of 0 from
        ' Utility.GetInt2ByteArr. SendArr must hold at least 74 bytes or Array.Copy throws.
        Dim TmpArr() As Byte = Utility.GetInt2ByteArr(0)
        Array.Copy(TmpArr, 0, SendArr, 70, 4)
        'Set Tag to a Button Type Object
        Me.Tag = New Button
        SocketRcvArr = New Byte() {}
        RetVal = MITAREN_MsgBridge.DispatchMsg(SendArr, 3009, 3509, Me, False, True)
        If RetVal = SendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Pending StopLoss Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RcvdMeta As Boolean = False
            ' There is no 72-byte exit test in this loop, unlike the other downloads.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    RcvArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not RcvdMeta Then
                        ReDim Preserve RcvImg(RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, 0, RcvArr.GetLength(0))
                    Else
                        ReDim Preserve RcvImg(RcvImg.GetLength(0) + RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, RcvImg.GetLength(0) - RcvArr.GetLength(0), RcvArr.GetLength(0))
                    End If
                    RcvdMeta = True
                End If
                Application.DoEvents()
            End While
            RcvImg = SocketRcvArr
            IsNetDefOK = CType(IIf((RcvImg.Length = 0), False, True), Boolean)
            MITAREN_MsgBridge.RemoveMsgNode(3509)
            If IsNetDefOK Then
                If UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, RcvImg) = eFBStatus.eFBStatus_Success Then
                    If IsNetDefOK Then
                        savePendSLOrd(RcvImg)
                    End If
                    lblPendSLOrd.BackColor = Color.GreenYellow
                    lblPendSLOrd.Text = TickSign
                    lblPendSLOrd.Refresh()
                Else
                    ' A value of 1 at byte 59 of a non-success reply still counts as done, and the
                    ' file is rewritten from an empty array either way.
                    If GetNumber(RcvImg, 59, 4) = 1 Then
                        lblPendSLOrd.BackColor = Color.GreenYellow
                        lblPendSLOrd.Text = TickSign
                    Else
                        lblPendSLOrd.BackColor = Color.Red
                    End If
                    lblPendSLOrd.Refresh()
                    ReDim RcvImg(-1)
                    savePendSLOrd(RcvImg)
                End If
            Else
                lblPendSLOrd.BackColor = Color.GreenYellow
                lblPendSLOrd.Text = TickSign
                lblPendSLOrd.Refresh()
                ReDim RcvImg(-1)
                savePendSLOrd(RcvImg)
            End If
        Else
            lblPendSLOrd.BackColor = Color.Red
            lblPendSLOrd.Refresh()
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label2.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Uses the same packing as saveRetOrd_DC_New, three 121-byte items per packet, but with its
    ''' own offsets and output to PendStockLSFileName. There is a second try count at 248 and no
    ''' callerID column. broadcastStr, exchange, stockInstClassfier, callerInfo and the time field
    ''' each sit 4 bytes later than in saveRetOrd_DC_New.
    ''' </summary>
    Private Sub savePendSLOrd(ByRef ReplyArr() As Byte)
        Dim RecCount As Integer = GetDLRows_New(ReplyArr, 230)
        Dim i As Integer
        Dim PacketNo As Integer
        Dim ItemOffSet As Integer
        Dim SaveStrT As String

        SaveStrT = ""
        For i = 1 To RecCount
            ' For example, i=2 gives packet 0 and ItemOffSet 121, and i=4 gives packet 1 and
            ' ItemOffSet RepPacketSize_New.
            PacketNo = Int((i - 1) / 3)
            ItemOffSet = PacketNo * RepPacketSize_New + ((i - PacketNo * 3) - 1) * 121
            'Extract the Order Details

            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 232, 4).ToString & "|"        'orderDatetime as int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 236, 4).ToString & "|"    'buyingBSECode as Int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 240, 4).ToString & "|"    'sellingBSECode as Int
            SaveStrT = SaveStrT & GetNumberBoth(ReplyArr, ItemOffSet + 244, 4).ToString & "|"    'tryCount as int
            SaveStrT = SaveStrT & GetNumberBoth(ReplyArr, ItemOffSet + 248, 4).ToString & "|"  'tryCountSL
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 287, 3).Trim()) & "|"    'exchange char(3)
            SaveStrT = SaveStrT & GetNumber(ReplyArr, ItemOffSet + 290, 4).ToString & "|"    'stockInstClassfier
            ' orderType at 261 and type at 260 are adjacent bytes, written with orderType first as
            ' in the other parsers.
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 261))).ToString & "|"   'orderType
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 260))).ToString & "|"   'type
            SaveStrT = SaveStrT & (Chr(ReplyArr(ItemOffSet + 319))).ToString & "|"   'callerType
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 262, 25)).Trim & "|"  'broadcastStr
            SaveStrT = SaveStrT & (System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 294, 25)).Trim & "|"  'callerInfo

            SaveStrT = SaveStrT & Mid(CType(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffSet + 321, 8), False), [String]), 12, 8)  'DateTime
            SaveStrT = SaveStrT & vbCrLf

        Next i
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendStockLSFileName, SaveStrT, False)

    End Sub

    ''' <summary>
    ''' Older-protocol download of pending institutional orders: request 1414, reply 1514, saved by
    ''' savePendInstOrd into PendInstOrdFileName. A non-success status always marks lblPendInstOrd
    ''' red.
    ''' </summary>
    Private Sub DL_PendInstOrd()
        UMSRouteObj = New UMSRoute()
        CurrReq = 1514
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label1.ForeColor = Color.Gold
        lblPendInstOrd.BackColor = Color.Yellow
        lblPendInstOrd.Refresh()

        Dim SendArr() As Byte
        Dim RcvArr() As Byte
        Dim RetVal As Integer
        Dim RcvImg() As Byte
        Dim IsNetDefOK As Boolean

        SendArr = GetSendArr(1414)
        'Set Tag to a Button Type Object
        Me.Tag = New Button
        SocketRcvArr = New Byte() {}
        RetVal = MITAREN_MsgBridge.DispatchMsg(SendArr, 1414, 1514, Me, False, True)
        If RetVal = SendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Pending Institutional Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim RcvdMeta As Boolean = False
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    RcvArr = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not RcvdMeta Then
                        ReDim Preserve RcvImg(RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, 0, RcvArr.GetLength(0))
                    Else
                        ReDim Preserve RcvImg(RcvImg.GetLength(0) + RcvArr.GetLength(0) - 1)
                        Array.Copy(RcvArr, 0, RcvImg, RcvImg.GetLength(0) - RcvArr.GetLength(0), RcvArr.GetLength(0))
                    End If
                    RcvdMeta = True
                    ' Stops waiting once the gathered chunks total exactly 72 bytes.
                    If RcvImg.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                End If
                Application.DoEvents()
            End While
            RcvImg = SocketRcvArr
            IsNetDefOK = CType(IIf((RcvImg.Length = 0), False, True), Boolean)
            MITAREN_MsgBridge.RemoveMsgNode(1514)
            If IsNetDefOK Then
                If UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, RcvImg) = eFBStatus.eFBStatus_Success Then
                    If IsNetDefOK Then
                        savePendInstOrd(RcvImg)
                    End If
                    lblPendInstOrd.BackColor = Color.GreenYellow
                    lblPendInstOrd.Text = TickSign
                    lblPendInstOrd.Refresh()
                Else
                    lblPendInstOrd.BackColor = Color.Red
                    lblPendInstOrd.Refresh()
                    ReDim RcvImg(-1)
                    savePendInstOrd(RcvImg)
                End If
            Else
                lblPendInstOrd.BackColor = Color.GreenYellow
                lblPendInstOrd.Text = TickSign
                lblPendInstOrd.Refresh()
                ReDim RcvImg(-1)
                savePendInstOrd(RcvImg)
            End If
        Else
            lblPendInstOrd.BackColor = Color.Red
            lblPendInstOrd.Refresh()
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label1.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Parses the older 68-byte records, six per packet, into PendInstOrdFileName. Compared with
    ''' saveRetOrd, the fields from caller id onward sit one byte later (42, 46, 58), and the number
    ''' at 8 is not read. Each line also ends with the buy/sell flag at 22 and a second slice of the
    ''' same time string.
    ''' </summary>
    Private Sub savePendInstOrd(ByRef ReplyArr() As Byte)
        Dim i As Integer, RecCount As Integer, OffSet As Integer
        Dim SaveStrT As String
        SaveStrT = ""
        RecCount = GetDLRows(ReplyArr, 68)
        OffSet = 72
        For i = 1 To RecCount
            Dim SegNo As Integer = 0
            Dim NoOfSegs As Integer = 0

            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet, 4).ToString & "|"         'orderDatetime as int
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 4, 4).ToString & "|"     'buyingBSECode as Int
            SaveStrT = SaveStrT & GetNumberBoth(ReplyArr, OffSet + 12, 4).ToString & "|" 'Try Count
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 16, 4).ToString & "|"    'Institutional Class
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 42, 4)) & "|"     'Caller Id
            SaveStrT = SaveStrT & GetNumber(ReplyArr, OffSet + 20, 2).ToString & "|"  'Exchange
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 23, 1)) & "|"     'orderType
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 25, 1)) & "|"     'type
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 26, 16)) & "|"   'broadcastStr
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 46, 12)) & "|"   'callerInfo
            ' Takes 8 characters from character 12 of GetTimeStr's result. The last column takes
            ' the first 10 characters of that same result, so both come from the one 8-byte field
            ' at 58.
            SaveStrT = SaveStrT & Mid(CType(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 58, 8), False), [String]), 12, 8) & "|" 'DateTime
            SaveStrT = SaveStrT & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 22, 1)) & "|"     'Buy Sell
            SaveStrT = SaveStrT & Mid(CType(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, OffSet + 58, 8), False), [String]), 1, 10)
            SaveStrT = SaveStrT & vbCrLf
            ' Moves 68 bytes per record.
            OffSet = OffSet + 68
            ' After every sixth record the offset resets to (i/6)*RepPacketSize + 70 + 2, the same
            ' 72-byte packet start that saveRetOrd uses. For example, i=6 gives RepPacketSize +
            ' 72.
            If i Mod 6 = 0 Then
                OffSet = CType((((i / 6) * RepPacketSize) + 70) + 2, Integer)
            End If
        Next i

        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendInstOrdFileName, SaveStrT, False)

    End Sub
#End Region

End Class
