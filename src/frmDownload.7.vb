' Downloads several lists (pending orders, a DC variant of them, products, contracts) and writes
' each one to a text file. Each DL_ method registers a route, builds a request, and dispatches it
' through MITAREN_MsgBridge with a request code and a reply code. It then spins a DoEvents loop
' until ExitFlag turns True, blinking its status label as chunks arrive in Tag. The reply in
' SocketRcvArr is checked by Utility.UpdateFBStatus and handed to a save routine that walks
' fixed-size rows packed several to a packet. CurrReq, UMSRouteObj, Tag, SocketRcvArr and ExitFlag
' are form fields shared by every download, so starting one download while another waits would
' overwrite them.
Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    '########################################################
    Private Sub DL_PendOrdDC_New()
        ' CurrReq holds the same reply code (5501) that DispatchMsg and RemoveMsgNode use below;
        ' each download sets it first because the field is shared.
        CurrReq = 5501
        ' A fresh route for message type 1605 is added to the bridge's route register for the life
        ' of this download and removed at the end of the method on both the success and error
        ' paths.
        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Gold marks the item as in progress; at the end the header returns to WhiteSmoke and the
        ' status label ends GreenYellow with a tick, or Red.
        lblPendOrdH_DC.ForeColor = Color.Gold
        lblPendOrd_DC.BackColor = Color.Gold
        ' Refresh repaints at once, because the UI thread stays busy in this method until the wait
        ' loop starts pumping messages.
        lblPendOrd_DC.Refresh()

        ' - Prepare SendingString
        Dim SndArr As Byte()
        Dim DataArr As Byte()
        ' The request is built for code 5001, the same request code passed to DispatchMsg.
        SndArr = Utility.GetSendArr_New(5001)

        ' A four-byte encoding of 0 is written into bytes 70 to 73 of the request; DL_PendOrd_New
        ' does the same, while the other senders leave the array as built.
        DataArr = Utility.GetInt2ByteArr(0)
        Array.Copy(DataArr, 0, SndArr, 70, 4)

        ' Tag is reset to a Button so the wait loop can tell when a byte array has been stored in
        ' it; anything that is not an array means no new chunk.
        Tag = New Button()

        ' SocketRcvArr is cleared before sending, so an empty buffer after the loop means no reply
        ' data arrived for this request.
        SocketRcvArr = New Byte() {}
        Dim SndSize As Integer

        ' DispatchMsg gets the request code, the reply code and this form. The send counts as good
        ' only if the returned size equals the full request length, so a partial or zero-byte send
        ' takes the error branch.
        SndSize = MITAREN_MsgBridge.DispatchMsg(SndArr, 5001, 5501, Me, False, True)

        If SndSize = SndArr.Length Then
            ' - Trans. Successful
            Dim ReplyArr As Byte()
            Dim flg As Boolean

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order (DC) Query Sent, Waiting for Reply !")

            ' ExitFlag is cleared and the loop spins until it becomes True. Nothing in this method
            ' sets it, so the wait depends on it being set elsewhere, for example by handlers that
            ' run during DoEvents.
            ExitFlag = False
            flg = False
            Do Until ExitFlag = True
                ' Each time Tag holds an array, it is taken as one chunk. Tag is reset to a Button
                ' at once so the same chunk is not appended twice.
                If Tag.GetType.IsArray Then
                    DataArr = Tag
                    Tag = New Button()

                    ' The first chunk sizes ReplyArr to its own length; later chunks grow it and
                    ' are copied at the old end. Example: 100 bytes plus a 40-byte chunk is
                    ' redimensioned to upper bound 139 (140 bytes), and the chunk is copied at 140
                    ' - 40 = 100.
                    If flg = False Then
                        ReDim Preserve ReplyArr(DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, ReplyArr, DataArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, 0, ReplyArr, ReplyArr.GetLength(0) - DataArr.GetLength(0), DataArr.GetLength(0))
                    End If
                    flg = True

                    ' The label alternates Gold and Yellow with each chunk, as a visible progress
                    ' blink.
                    If lblPendOrd_DC.BackColor = Color.Gold Then
                        lblPendOrd_DC.BackColor = Color.Yellow
                        lblPendOrd_DC.Refresh()
                    Else
                        lblPendOrd_DC.BackColor = Color.Gold
                        lblPendOrd_DC.Refresh()
                    End If
                End If
                ' DoEvents keeps the form responsive and lets other event handlers run, which is
                ' how Tag and ExitFlag can change while this loop spins.
                System.Windows.Forms.Application.DoEvents()
            Loop

            ' ReplyArr is replaced by SocketRcvArr here, so what gets checked and saved is that
            ' buffer rather than the chunks gathered in the loop.
            ReplyArr = SocketRcvArr
            ' An empty buffer means no data and leads to the final else branch, which still shows
            ' a tick.
            flg = IIf(ReplyArr.Length = 0, False, True)

            ' The reply code is removed from the bridge once the wait ends, whatever the outcome.
            MITAREN_MsgBridge.RemoveMsgNode(5501)

            If flg Then
                ' UpdateFBStatus shows the reply's status on the feedback labels and also returns
                ' it; only a success result saves the real reply.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If flg = True Then
                        ' Save Data
                        savePendOrdDC_New(ReplyArr)
                    End If

                    lblPendOrd_DC.BackColor = Color.GreenYellow
                    lblPendOrd_DC.Text = TickSign
                    lblPendOrd_DC.Refresh()
                Else
                    ' On a non-success status, a 4-byte value of 1 at offset 59 of the reply is
                    ' still shown as a green tick; any other value turns the label red.
                    If Utility.GetNumber(ReplyArr, 59, 4) = 1 Then
                        lblPendOrd_DC.BackColor = Color.GreenYellow
                        lblPendOrd_DC.Text = TickSign
                    Else
                        lblPendOrd_DC.BackColor = Color.Red
                    End If

                    lblPendOrd_DC.Refresh()

                    ' Save Data
                    ReDim ReplyArr(-1)
                    ' Either way, the save routine runs on a zero-length array, so the output file
                    ' is rewritten from an empty reply; if the row count comes back zero, the file
                    ' ends up empty.
                    savePendOrdDC_New(ReplyArr)
                End If
            Else
                ' With no reply data at all, the item is shown as done, and the file is still
                ' rewritten from an empty array.
                lblPendOrd_DC.BackColor = Color.GreenYellow
                lblPendOrd_DC.Text = TickSign
                lblPendOrd_DC.Refresh()

                ' Save Data
                ReDim ReplyArr(-1)
                savePendOrdDC_New(ReplyArr)
            End If

        Else
            ' - Trans. Error
            lblPendOrd_DC.BackColor = Color.Red
            lblPendOrd_DC.Refresh()

            ' A failed send shows red and an error message, and no save routine runs, so the
            ' previous file is left as it was.
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Cleanup runs on every path: the header is reset, and the route added at the start is
        ' removed from the register.
        lblPendOrdH_DC.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Turns the reply into one pipe-delimited line per row, 14 fields each, and overwrites
    ''' PendOrdDCFileName under PathStr.
    ''' </summary>
    Private Sub savePendOrdDC_New(ByRef ReplyArr As Byte())
        Dim X As Integer, NoOfData As Integer, Pnt As Integer, BasePnt As Integer
        Dim Str As String

        Str = ""

        ' GetDLRows_New reads the row count from the reply header at offset 230; row data starts
        ' at 232.
        NoOfData = Utility.GetDLRows_New(ReplyArr, 230)
        For X = 1 To NoOfData
            ' Rows come three to a packet of RepPacketSize_New bytes, 121 bytes each. Int floors
            ' the floating division, so X = 5 gives BasePnt = Int(4/3) = 1 and Pnt =
            ' RepPacketSize_New + (5 - 3 - 1) * 121 = RepPacketSize_New + 121, the second row of
            ' the second packet.
            BasePnt = Int((X - 1) / 3)
            Pnt = BasePnt * RepPacketSize_New + ((X - BasePnt * 3) - 1) * 121

            ' Offsets are relative to Pnt; the 4-byte numbers at 232, 236 and 240 are decoded by
            ' Utility.GetNumber.
            Str += Utility.GetNumber(ReplyArr, Pnt + 232, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 236, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 240, 4).ToString & "|"
            ' This field is read with BitConverter.ToInt32, which uses the platform's byte order,
            ' while savePendOrd_New reads the same offset with GetNumberBoth.
            Str += (BitConverter.ToInt32(ReplyArr, Pnt + 244)).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 286, 4).ToString & "|"
            ' The single bytes at 256, 257, 315 and 316 are each written as one character through
            ' Chr.
            Str += Chr(ReplyArr(Pnt + 256)) & "|"
            Str += Chr(ReplyArr(Pnt + 257)) & "|"
            ' The fixed-width text fields (25 bytes at 258, 3 at 283, 25 at 290) are decoded as
            ' UTF-8 and trimmed of surrounding whitespace.
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 258, 25).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 283, 3).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 290, 25).Trim & "|"
            Str += Chr(ReplyArr(Pnt + 315)) & "|"
            Str += Chr(ReplyArr(Pnt + 316)) & "|"
            ' The 8 bytes at 317 go through GetTimeStr, and Mid keeps characters 12 to 19 of the
            ' result (Mid is 1-based), so only that 8-character slice is written.
            Str += Mid(CStr(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 317, 8), False)), 12, 8) & "|"
            ' The last field, at 349, has no trailing pipe; each row ends with CRLF.
            Str += Utility.GetNumber(ReplyArr, Pnt + 349, 4).ToString
            Str += vbCrLf
        Next X

        ' WriteAllText with append set to False replaces any earlier content of the file.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendOrdDCFileName, Str, False)
    End Sub

    '########################################################
    Private Sub DL_PendOrd_New()
        ' Same flow as DL_PendOrdDC_New, but with request 3001 and reply 3501; it drives lblHDFG
        ' and lblPendOrd and saves through savePendOrd_New.
        CurrReq = 3501
        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        lblHDFG.ForeColor = Color.Gold
        lblPendOrd.BackColor = Color.Gold
        lblPendOrd.Refresh()

        ' - Prepare SendingString
        Dim SndArr As Byte()
        Dim DataArr As Byte()
        SndArr = Utility.GetSendArr_New(3001)

        DataArr = Utility.GetInt2ByteArr(0)
        Array.Copy(DataArr, 0, SndArr, 70, 4)

        Tag = New Button()

        SocketRcvArr = New Byte() {}
        Dim SndSize As Integer

        ' As before, success requires DispatchMsg to report the full request length.
        SndSize = MITAREN_MsgBridge.DispatchMsg(SndArr, 3001, 3501, Me, False, True)

        If SndSize = SndArr.Length Then
            ' - Trans. Successful
            Dim ReplyArr As Byte()
            Dim flg As Boolean

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order Query Sent, Waiting for Reply !")

            ExitFlag = False
            flg = False
            Do Until ExitFlag = True
                If Tag.GetType.IsArray Then
                    DataArr = Tag
                    Tag = New Button()

                    If flg = False Then
                        ReDim Preserve ReplyArr(DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, ReplyArr, DataArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, 0, ReplyArr, ReplyArr.GetLength(0) - DataArr.GetLength(0), DataArr.GetLength(0))
                    End If
                    flg = True

                    If lblPendOrd.BackColor = Color.Gold Then
                        lblPendOrd.BackColor = Color.Yellow
                        lblPendOrd.Refresh()
                    Else
                        lblPendOrd.BackColor = Color.Gold
                        lblPendOrd.Refresh()
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop

            ReplyArr = SocketRcvArr
            flg = IIf(ReplyArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(3501)

            If flg Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If flg = True Then
                        ' Save Data
                        savePendOrd_New(ReplyArr)
                    End If

                    lblPendOrd.BackColor = Color.GreenYellow
                    lblPendOrd.Text = TickSign
                    lblPendOrd.Refresh()
                Else
                    ' As in the DC download, a value of 1 at offset 59 turns a non-success status
                    ' into a green tick.
                    If Utility.GetNumber(ReplyArr, 59, 4) = 1 Then
                        lblPendOrd.BackColor = Color.GreenYellow
                        lblPendOrd.Text = TickSign
                    Else
                        lblPendOrd.BackColor = Color.Red
                    End If

                    lblPendOrd.Refresh()

                    ' Save Data
                    ReDim ReplyArr(-1)
                    savePendOrd_New(ReplyArr)
                End If
            Else
                lblPendOrd.BackColor = Color.GreenYellow
                lblPendOrd.Text = TickSign
                lblPendOrd.Refresh()

                ' Save Data
                ReDim ReplyArr(-1)
                savePendOrd_New(ReplyArr)
            End If

        Else
            ' - Trans. Error
            lblPendOrd.BackColor = Color.Red
            lblPendOrd.Refresh()

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        lblHDFG.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Writes 13 fields per row to PendOrdFileName. The layout matches the DC routine except for
    ''' four rows of 117 bytes per packet, GetNumberBoth at 244, and no field at 349.
    ''' </summary>
    Private Sub savePendOrd_New(ByRef ReplyArr As Byte())
        Dim X As Integer, NoOfData As Integer, Pnt As Integer, BasePnt As Integer
        Dim Str As String

        Str = ""

        NoOfData = Utility.GetDLRows_New(ReplyArr, 230)
        For X = 1 To NoOfData
            ' Example: X = 6 gives BasePnt = Int(5/4) = 1 and Pnt = RepPacketSize_New + (6 - 4 -
            ' 1) * 117 = RepPacketSize_New + 117.
            BasePnt = Int((X - 1) / 4)
            Pnt = BasePnt * RepPacketSize_New + ((X - BasePnt * 4) - 1) * 117

            Str += Utility.GetNumber(ReplyArr, Pnt + 232, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 236, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 240, 4).ToString & "|"
            Str += Utility.GetNumberBoth(ReplyArr, Pnt + 244, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 286, 4).ToString & "|"
            Str += Chr(ReplyArr(Pnt + 256)) & "|"
            Str += Chr(ReplyArr(Pnt + 257)) & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 258, 25).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 283, 3).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 290, 25).Trim & "|"
            Str += Chr(ReplyArr(Pnt + 315)) & "|"
            Str += Chr(ReplyArr(Pnt + 316)) & "|"
            ' The time slice is the last field here, so no pipe follows it.
            Str += Mid(CStr(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 317, 8), False)), 12, 8)
            Str += vbCrLf
        Next X

        ' This writes the same PendOrdFileName file as savePendOrd, so whichever of the two
        ' downloads ran last decides its contents.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendOrdFileName, Str, False)
    End Sub


    '########################################################
    Private Sub DL_PendOrd()
        ' Older pending-order download: request 1401 is built by GetSendArr with reply 1501,
        ' nothing is written at offset 70, the label does not blink, and any non-success status
        ' turns it red.
        CurrReq = 1501
        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        lblHDFG.ForeColor = Color.Gold
        lblPendOrd.BackColor = Color.Gold
        lblPendOrd.Refresh()

        ' - Prepare SendingString
        Dim SndArr, DataArr, ReplyArr As Byte()

        SndArr = Utility.GetSendArr(1401)
        Tag = New Button()

        SocketRcvArr = New Byte() {}
        Dim SndSize As Integer

        SndSize = MITAREN_MsgBridge.DispatchMsg(SndArr, 1401, 1501, Me, False, True)

        If SndSize = SndArr.Length Then
            ' - Trans. Successful
            Dim flg As Boolean

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order Query Sent, Waiting for Reply !")

            ExitFlag = False
            flg = False
            Do Until ExitFlag = True
                ' Chunks are still appended to ReplyArr, but the label colour is not toggled.
                If Tag.GetType.IsArray Then
                    DataArr = Tag
                    Tag = New Button()

                    If flg = False Then
                        ReDim Preserve ReplyArr(DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, ReplyArr, DataArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, 0, ReplyArr, ReplyArr.GetLength(0) - DataArr.GetLength(0), DataArr.GetLength(0))
                    End If
                    flg = True
                End If

                System.Windows.Forms.Application.DoEvents()
            Loop

            ReplyArr = SocketRcvArr
            flg = IIf(ReplyArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(1501)

            If flg Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If flg = True Then
                        ' Save Data
                        savePendOrd(ReplyArr)
                    End If

                    lblPendOrd.BackColor = Color.GreenYellow
                    lblPendOrd.Text = TickSign
                    lblPendOrd.Refresh()
                Else
                    ' There is no offset-59 check here, so a non-success status is always red
                    ' before the empty save.
                    lblPendOrd.BackColor = Color.Red
                    lblPendOrd.Refresh()

                    ' Save Data
                    ReDim ReplyArr(-1)
                    savePendOrd(ReplyArr)
                End If
            Else
                lblPendOrd.BackColor = Color.GreenYellow
                lblPendOrd.Text = TickSign
                lblPendOrd.Refresh()

                ' Save Data
                ReDim ReplyArr(-1)
                savePendOrd(ReplyArr)
            End If

        Else
            ' - Trans. Error
            lblPendOrd.BackColor = Color.Red
            lblPendOrd.Refresh()

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        lblHDFG.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Older row layout: GetDLRows reads the count at offset 68, and rows are 64 bytes, six to a
    ''' 512-byte packet, starting at 72.
    ''' </summary>
    Private Sub savePendOrd(ByRef ReplyArr As Byte())
        Dim X As Integer, NoOfData As Integer, Pnt As Integer, BasePnt As Integer
        Dim Str As String

        Str = ""

        NoOfData = Utility.GetDLRows(ReplyArr, 68)
        For X = 1 To NoOfData
            ' Example: X = 8 gives BasePnt = Int(7/6) = 1 and Pnt = 512 + (8 - 6 - 1) * 64 = 576.
            BasePnt = Int((X - 1) / 6)
            Pnt = BasePnt * 512 + ((X - BasePnt * 6) - 1) * 64

            Str += Utility.GetNumber(ReplyArr, Pnt + 72, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 76, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 80, 4).ToString & "|"
            ' Offset 84 goes through GetNumberBoth, and offset 88 is a 2-byte number, unlike the
            ' 4-byte fields before it.
            Str += Utility.GetNumberBoth(ReplyArr, Pnt + 84, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 88, 2).ToString & "|"
            ' The text fields (1, 1, 16, 4, 12, 1 and 1 bytes from offset 90) are cleaned by
            ' Utility.GetTrimmedStr instead of String.Trim.
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 90, 1)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 91, 1)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 92, 16)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 108, 4)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 112, 12)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 124, 1)) & "|"
            Str += Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 125, 1)) & "|"
            ' The time comes from the 8 bytes at 126, cut to the same 8-character slice starting
            ' at position 12.
            Str += Mid(CStr(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 126, 8), False)), 12, 8)
            Str += vbCrLf
        Next X

        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendOrdFileName, Str, False)
    End Sub

    ''' <summary>
    ''' Product-list download: request 3098 and reply 3598 via GetSendArr_New, with no offset-70
    ''' field and no blink; it saves through saveProductList.
    ''' </summary>
    Private Sub DL_ProductList()
        CurrReq = 3598
        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        lblProdListH.ForeColor = Color.Gold
        lblProdList.BackColor = Color.Gold
        lblProdList.Refresh()

        ' - Prepare SendingString
        Dim SndArr, DataArr, ReplyArr As Byte()

        SndArr = Utility.GetSendArr_New(3098)
        Tag = New Button()

        SocketRcvArr = New Byte() {}
        Dim SndSize As Integer

        SndSize = MITAREN_MsgBridge.DispatchMsg(SndArr, 3098, 3598, Me, False, True)

        If SndSize = SndArr.Length Then
            ' - Trans. Successful
            Dim flg As Boolean

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Product List Query Sent, Waiting for Reply !")

            ExitFlag = False
            flg = False
            Do Until ExitFlag = True
                If Tag.GetType.IsArray Then
                    DataArr = Tag
                    Tag = New Button()

                    If flg = False Then
                        ReDim Preserve ReplyArr(DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, ReplyArr, DataArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, 0, ReplyArr, ReplyArr.GetLength(0) - DataArr.GetLength(0), DataArr.GetLength(0))
                    End If
                    flg = True
                End If

                System.Windows.Forms.Application.DoEvents()
            Loop

            ReplyArr = SocketRcvArr
            flg = IIf(ReplyArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(3598)
            If flg Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    ' Save Data
                    If flg = True Then
                        saveProductList(ReplyArr)
                    End If
                    lblProdList.BackColor = Color.GreenYellow
                    lblProdList.Text = TickSign
                    lblProdList.Refresh()
                Else
                    ' Any non-success status shows red, then product.mas is rewritten from an
                    ' empty array.
                    lblProdList.BackColor = Color.Red
                    lblProdList.Refresh()

                    ' Save Data
                    ReDim ReplyArr(-1)
                    saveProductList(ReplyArr)
                End If
            Else
                lblProdList.BackColor = Color.GreenYellow
                lblProdList.Text = TickSign
                lblProdList.Refresh()

                ' Save Data
                ReDim ReplyArr(-1)
                saveProductList(ReplyArr)
            End If

        Else
            ' - Trans. Error
            lblProdList.BackColor = Color.Red
            lblProdList.Refresh()

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        lblProdListH.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Parses rows of 100 bytes, four per packet, into 15 pipe-delimited fields and writes them to
    ''' product.mas under PathStr, framed by fixed lines.
    ''' </summary>
    Private Sub saveProductList(ByRef ReplyArr As Byte())
        Dim X As Integer, NoOfData As Integer, Pnt As Integer, BasePnt As Integer
        Dim Str As String

        Str = ""

        NoOfData = Utility.GetDLRows_New(ReplyArr, 230)
        For X = 1 To NoOfData
            ' Example: X = 3 stays in the first packet, since BasePnt = Int(2/4) = 0 and Pnt = (3
            ' - 1) * 100 = 200.
            BasePnt = Int((X - 1) / 4)
            Pnt = BasePnt * RepPacketSize_New + ((X - BasePnt * 4) - 1) * 100

            Str += Utility.GetNumber(ReplyArr, Pnt + 232, 4).ToString & "|"
            ' The short text fields are decoded as UTF-8 and trimmed: 2 bytes at 236, 20 at 238
            ' and 20 at 262.
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 236, 2).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 238, 20).Trim & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 258, 4).ToString & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 262, 20).Trim & "|"
            Str += Chr(ReplyArr(Pnt + 282)) & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 283, 4).ToString & "|"
            ' This field is the number at 287 divided by the number at 328, which lies inside the
            ' same row. The / operator gives a fractional result, so 12345 over 100 is written as
            ' 123.45.
            Str += (Utility.GetNumber(ReplyArr, Pnt + 287, 4) / Utility.GetNumber(ReplyArr, Pnt + 328, 4)).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 291, 4).ToString & "|"
            Str += Chr(ReplyArr(Pnt + 295)) & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 296, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 300, 4).ToString & "|"
            Str += Utility.GetNumber(ReplyArr, Pnt + 304, 4).ToString & "|"
            ' The two 10-byte text fields at 308 and 318 end the row, the last one without a pipe.
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 308, 10).Trim & "|"
            Str += System.Text.Encoding.UTF8.GetString(ReplyArr, Pnt + 318, 10).Trim
            Str += vbCrLf
        Next X

        ' The rows are wrapped between a fixed first line and two fixed closing lines, written
        ' exactly as they stand.
        Str = "8458" + vbCrLf + Str
        Str += "#8458" + vbCrLf
        Str += "58700615" + vbCrLf

        ' The file name is a fixed literal here rather than a field, and the file is overwritten.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & "product.mas", Str, False)
    End Sub

    ''' <summary>
    ''' Contract-list download: request 3099 and reply 3599 via GetSendArr_New, with the Gold/Yellow
    ''' blink and red on any non-success status; it saves through saveContractList.
    ''' </summary>
    Private Sub DL_ContractList()
        CurrReq = 3599
        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        lblContractListH.ForeColor = Color.Gold
        lblContractList.BackColor = Color.Gold
        lblContractList.Refresh()

        ' - Prepare SendingString
        Dim SndArr, DataArr, ReplyArr As Byte()

        SndArr = Utility.GetSendArr_New(3099)
        Tag = New Button()

        SocketRcvArr = New Byte() {}
        Dim SndSize As Integer

        SndSize = MITAREN_MsgBridge.DispatchMsg(SndArr, 3099, 3599, Me, False, True)

        If SndSize = SndArr.Length Then
            ' - Trans. Successful
            Dim flg As Boolean

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Contract List Query Sent, Waiting for Reply !")

            ExitFlag = False
            flg = False
            Do Until ExitFlag = True
                If Tag.GetType.IsArray Then
                    DataArr = Tag
                    Tag = New Button()

                    If flg = False Then
                        ReDim Preserve ReplyArr(DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, ReplyArr, DataArr.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + DataArr.GetLength(0) - 1)
                        Array.Copy(DataArr, 0, ReplyArr, ReplyArr.GetLength(0) - DataArr.GetLength(0), DataArr.GetLength(0))
                    End If
                    flg = True

                    If lblContractList.BackColor = Color.Gold Then
                        lblContractList.BackColor = Color.Yellow
                        lblContractList.Refresh()
                    Else
                        lblContractList.BackColor = Color.Gold
                        lblContractList.Refresh()
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop

            ReplyArr = SocketRcvArr
            flg = IIf(ReplyArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(3599)

            If flg Then
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If flg = True Then
                        ' Save Data
                        saveContractList(ReplyArr)
                    End If

                    lblContractList.BackColor = Color.GreenYellow
                    lblContractList.Text = TickSign
                    lblContractList.Refresh()
                Else
                    lblContractList.BackColor = Color.Red
                    lblContractList.Refresh()

                    ' Save Data
                    ReDim ReplyArr(-1)
                    ' A non-success reply still calls saveContractList, passing a zero-length
                    ' array.
                    saveContractList(ReplyArr)
                End If
            Else
                lblContractList.BackColor = Color.GreenYellow
                lblContractList.Text = TickSign
                lblContractList.Refresh()

                ' Save Data
                ReDim ReplyArr(-1)
                saveContractList(ReplyArr)
            End If

        Else
            ' - Trans. Error
            lblContractList.BackColor = Color.Red
            lblContractList.Refresh()

            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        lblContractListH.ForeColor = Color.WhiteSmoke
        ' The route is removed last on every path, matching the Add at the start.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

End Class
