' Downloads reference data into the program through request/reply exchanges on MITAREN_MsgBridge:
' contract lists, series status, asset details and market pictures. Each download method sets
' CurrReq, registers a UMSRoute for type 1605 and dispatches a request. It then spins on DoEvents
' while the receive side drops Byte arrays into Me.Tag. The wait ends when UMSRouteObj_UMSArrived
' or BBOTimer_Tick sets the shared ExitFlag. Replies are parsed at fixed byte offsets, either into
' pipe-delimited .mas files under PathStr or into the in-memory arrays MWArr, SeriesArr and
' AssetViewArr. Status labels turn Gold or Yellow while a download waits, GreenYellow when it ends
' and Red on error.
Option Strict Off
Option Explicit On

Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    'Download

    Private Sub saveContractList(ByRef ReplyArr() As Byte)
        Dim lrcnt As Integer
        Dim m As Integer
        Dim tmpIndex As Integer
        Dim offset As Integer
        Dim replystr As String

        replystr = ""
        ' Builds one pipe-delimited text line per contract, in a fixed field order, and then
        ' writes them all to series.mas. The row count is read from the reply at offset 230.
        m = GetDLRows_New(ReplyArr, 230) ' get contract count returned
        For lrcnt = 1 To m
            tmpIndex = Int((lrcnt - 1) / 1) ' get packet count returned
            ' With a divisor of 1, tmpIndex is always lrcnt - 1 and the second term is always 0,
            ' so each contract starts at the beginning of its own packet. For example, lrcnt = 3
            ' gives offset = 2 * RepPacketSize_New, and the fields are then read from offset + 232
            ' onward.
            offset = tmpIndex * RepPacketSize_New + (lrcnt - (tmpIndex * 1) - 1) * 236 'to get data into sringleline repeating
            replystr += GetNumber(ReplyArr, offset + 232, 4).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 236, 2).Trim + "|"
            replystr += GetNumber(ReplyArr, offset + 238, 4).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 242, 20).Trim + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 262, 100).Trim + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 362, 20).Trim + "|"
            replystr += GetNumber(ReplyArr, offset + 382, 4).ToString + "|"
            replystr += Chr(ReplyArr(offset + 386)) + "|"
            ' This field is written as the quotient of the 4-byte value at 387 and the 4-byte
            ' value at 444, not as a raw number.
            replystr += (GetNumber(ReplyArr, offset + 387, 4) / GetNumber(ReplyArr, offset + 444, 4)).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 391, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 395, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 399, 4).ToString + "|"
            replystr += Chr(ReplyArr(offset + 403)) + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 404, 2).Trim + "|"
            replystr += GetNumber(ReplyArr, offset + 406, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 410, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 414, 4).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 418, 10).Trim + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 428, 10).Trim + "|"
            ' Both values at 448 and 452 are scaled down by 100, so a raw 12345 is written as
            ' 123.45.
            replystr += (GetNumber(ReplyArr, offset + 448, 4) / 100).ToString + "|"
            replystr += (GetNumber(ReplyArr, offset + 452, 4) / 100).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 438, 6).Trim
            replystr += vbCrLf
        Next lrcnt
        ' Records are wrapped between fixed header and trailer lines. The file is overwritten
        ' (append is False), so when no rows are parsed it holds only those three lines.
        replystr = "13912" & vbCrLf & replystr
        replystr += "#13912" & vbCrLf
        replystr += "3009447249" & vbCrLf
        My.Computer.FileSystem.WriteAllText(PathStr & "\series.mas", replystr, False)
    End Sub
    ''' <summary>
    ''' Requests the DC contract list (request 5099, reply 5599), waits for the reply and always
    ''' ends by rewriting seriesDC.mas, unless the send itself fails.
    ''' </summary>
    Private Sub DL_DCContractList()
        Dim BBOSendArr() As Byte
        Dim retval As Integer
        Dim ReadArr() As Byte
        Dim ContainsData As Boolean
        Dim RplArr() As Byte

        ' CurrReq must be set before dispatch, because UMSRouteObj_UMSArrived only sets ExitFlag
        ' for a type-1605 message that carries this value at offset 24.
        CurrReq = 5599
        ' Assigning a new route rebinds the Handles clause of UMSRouteObj_UMSArrived to it. Adding
        ' it to UMSRouteRegister is what lets the bridge deliver type-1605 messages to it.
        UMSRouteObj = New UMSRoute
        'MatrixSyncDates+
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        'MatrixSyncDates- 
        lblContractListH_DC.ForeColor = Color.Gold
        lblContractList_DC.BackColor = Color.Gold
        lblContractList_DC.Refresh()

        BBOSendArr = GetSendArr_New(5099)

        ' Any non-array object serves as the "no reply yet" marker. It must be set before dispatch
        ' so that an array left over from an earlier request is not taken as this reply.
        Me.Tag = New Button 'temp object to use in tag property
        ' Cleared so that the length check after the loop reflects only this request.
        SocketRcvArr = New Byte() {}

        retval = MITAREN_MsgBridge.DispatchMsg(BBOSendArr, 5099, 5599, Me, False, True)
        ' DispatchMsg returns a count. Only a value equal to the full request length is treated as
        ' a successful send.
        If retval = BBOSendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Contract List (DC) Query Sent, Waiting for Reply !")
            ExitFlag = False
            ContainsData = False
            ' The loop only ends on ExitFlag, so chunks keep being collected until the matching
            ' type-1605 message arrives.
            Do Until ExitFlag = True
                If CType(Me.Tag, [Object]).GetType().IsArray Then
                    ReadArr = DirectCast(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not ContainsData Then
                        ' On the first chunk the buffer is sized to exactly that chunk.
                        ReDim Preserve RplArr(ReadArr.GetLength(0) - 1)
                        Array.Copy(ReadArr, 0, RplArr, 0, ReadArr.GetLength(0))
                    Else
                        ' Later chunks are appended. For example, a 100-byte buffer plus a 40-byte
                        ' chunk is resized to 140, and the chunk is copied in at index 100.
                        ReDim Preserve RplArr(RplArr.GetLength(0) + ReadArr.GetLength(0) - 1)
                        Array.Copy(ReadArr, 0, RplArr, RplArr.GetLength(0) - ReadArr.GetLength(0), ReadArr.GetLength(0))
                    End If
                    ContainsData = True
                    ' The label toggles between Gold and Yellow on each chunk, which shows
                    ' progress.
                    If lblContractList_DC.BackColor = Color.Gold Then
                        lblContractList_DC.BackColor = Color.Yellow
                        lblContractList_DC.Refresh()
                    Else
                        lblContractList_DC.BackColor = Color.Gold
                        lblContractList_DC.Refresh()
                    End If
                End If
                ' Lets the form process pending messages while it waits, so the arrival handler,
                ' repaints and the Tag updates can happen.
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' The reply parsed from here on is whatever SocketRcvArr holds, and ContainsData is
            ' recomputed from its length.
            RplArr = SocketRcvArr
            ContainsData = IIf(RplArr.Length = 0, False, True)

            ' Drops the bridge's pending entry for reply 5599 so later messages are no longer
            ' routed to this wait.
            MITAREN_MsgBridge.RemoveMsgNode(5599)
            If ContainsData Then
                'Req Sent & Reply Received
                If UpdateFBStatus(lblReplyImage, lblReplyText, RplArr) = eFBStatus.eFBStatus_Success Then
                    If ContainsData Then
                        saveContractDCList(RplArr)
                    End If

                    lblContractList_DC.BackColor = Color.GreenYellow
                    lblContractList_DC.Text = TickSign
                    lblContractList_DC.Refresh()
                Else
                    ' A non-success status still shows the tick, and the file is rewritten from an
                    ' empty array.
                    lblContractList_DC.BackColor = Color.GreenYellow
                    lblContractList_DC.Text = TickSign
                    lblContractList_DC.Refresh()
                    ReDim RplArr(-1)
                    saveContractDCList(RplArr)
                End If
            Else
                'Req Sent & Reply Not Received
                lblContractList_DC.BackColor = Color.GreenYellow
                lblContractList_DC.Text = TickSign
                lblContractList_DC.Refresh()
                ' With no reply data, the file is rewritten from an empty array instead of keeping
                ' the previous contents.
                ReDim RplArr(-1)
                saveContractDCList(RplArr)
            End If
        Else
            ' When the send fails, no file is written and the label turns Red.
            lblContractList_DC.BackColor = Color.Red
            lblContractList_DC.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        lblContractListH_DC.ForeColor = Color.WhiteSmoke
        ' Unregistering here undoes the Add at the start, so each call leaves the register as it
        ' found it.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    'DC Path
    Private Sub saveContractDCList(ByRef ReplyArr() As Byte)
        Dim lrcnt As Integer
        Dim m As Integer
        Dim tmpIndex As Integer
        Dim offset As Integer
        Dim replystr As String

        replystr = ""
        ' Same record layout as saveContractList, with two differences: the output goes to
        ' seriesDC.mas, and the row count also sets IsDCDayFlag.
        m = GetDLRows_New(ReplyArr, 230) ' get contract count returned
        ' IsDCDayFlag is True only when at least one DC contract row came back. The empty-array
        ' paths in DL_DCContractList therefore leave it False.
        If m > 0 Then
            IsDCDayFlag = True
        Else
            IsDCDayFlag = False
        End If
        For lrcnt = 1 To m
            tmpIndex = Int((lrcnt - 1) / 1) ' get packet count returned
            offset = tmpIndex * RepPacketSize_New + (lrcnt - (tmpIndex * 1) - 1) * 236 'to get data into sringleline repeating
            replystr += GetNumber(ReplyArr, offset + 232, 4).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 236, 2).Trim + "|"
            replystr += GetNumber(ReplyArr, offset + 238, 4).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 242, 20).Trim + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 262, 100).Trim + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 362, 20).Trim + "|"
            replystr += GetNumber(ReplyArr, offset + 382, 4).ToString + "|"
            replystr += Chr(ReplyArr(offset + 386)) + "|"
            replystr += (GetNumber(ReplyArr, offset + 387, 4) / GetNumber(ReplyArr, offset + 444, 4)).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 391, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 395, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 399, 4).ToString + "|"
            replystr += Chr(ReplyArr(offset + 403)) + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 404, 2).Trim + "|"
            replystr += GetNumber(ReplyArr, offset + 406, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 410, 4).ToString + "|"
            replystr += GetNumber(ReplyArr, offset + 414, 4).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 418, 10).Trim + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 428, 10).Trim + "|"
            replystr += (GetNumber(ReplyArr, offset + 448, 4) / 100).ToString + "|"
            ' This field is read with BitConverter in platform byte order, while every other
            ' numeric field here goes through GetNumber. It is then scaled by 100 like the field
            ' at 448.
            replystr += (BitConverter.ToInt32(ReplyArr, offset + 452) / 100).ToString + "|"
            replystr += System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 438, 6).Trim
            replystr += vbCrLf
        Next lrcnt
        replystr = "13912" & vbCrLf & replystr
        replystr += "#13912" & vbCrLf
        replystr += "3009447249" & vbCrLf
        My.Computer.FileSystem.WriteAllText(PathStr & "\seriesDC.mas", replystr, False)
    End Sub
    ''' <summary>
    ''' Handles messages delivered to the registered route. It is the signal that ends the
    ''' ExitFlag-driven waits in the download methods.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim UMSPacketArr() As Byte
        Dim msg_str As String
        msg_str = ""
        UMSPacketArr = UMSRouteObj.Fetch
        'MatrixSyncDates+
        If UMSType = 1605 And GetNumber(UMSPacketArr, 24, 4) = CurrReq Then
            ExitFlag = True
        End If
        'MatrixSyncDates-      
    End Sub

    ''' <summary>
    ''' Finishes the download step: reloads the alert settings into a fresh AlertSetArr, closes this
    ''' form, has the Start form reload its event log and layout and enable its menus, and then sets
    ''' DownloadFlag.
    ''' </summary>
    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        ReDim AlertSetArr(-1)
        Call ReadAlertSetToArr()
        Me.Close()
        My.Forms.Start.ReadFromEvenLogFile()
        My.Forms.Start.ReadLayoutSetFromFile()
        My.Forms.Start.SetMenuOption(True)
        DownloadFlag = True
    End Sub
    Private Sub BBOTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BBOTimer.Tick
        ' Timeout path: setting ExitFlag ends the wait in QueryMarketPicture when no reply has
        ' arrived by the time the timer fires.
        ExitFlag = True
    End Sub
    ''' <summary>
    ''' Returns every download status label to blank WhiteSmoke and disables Continue until the
    ''' downloads finish again.
    ''' </summary>
    Public Function Resetlbls()
        lblProdList.Text = ""
        lblProdList.BackColor = Color.WhiteSmoke
        lblContractList.Text = ""
        lblContractList.BackColor = Color.WhiteSmoke
        lblContractList_DC.Text = ""
        lblContractList_DC.BackColor = Color.WhiteSmoke
        lblPendOrd.Text = ""
        lblPendOrd.BackColor = Color.WhiteSmoke
        lblPendOrd_DC.Text = ""
        lblPendOrd_DC.BackColor = Color.WhiteSmoke
        lblPendSLOrd.Text = ""
        lblPendSLOrd.BackColor = Color.WhiteSmoke
        lblTrades.Text = ""
        lblTrades.BackColor = Color.WhiteSmoke
        lblTrades_DC.Text = ""
        lblTrades_DC.BackColor = Color.WhiteSmoke
        lblBBO.Text = ""
        lblBBO.BackColor = Color.WhiteSmoke
        lblBBO_DC.Text = ""
        lblBBO_DC.BackColor = Color.WhiteSmoke
        lblRetOrd.Text = ""
        lblRetOrd.BackColor = Color.WhiteSmoke
        lblRetOrd_DC.Text = ""
        lblRetOrd_DC.BackColor = Color.WhiteSmoke
        lblNews.Text = ""
        lblNews.BackColor = Color.WhiteSmoke
        lblPendInstOrd.Text = ""
        lblPendInstOrd.BackColor = Color.WhiteSmoke
        lblRetInstOrd.Text = ""
        lblRetInstOrd.BackColor = Color.WhiteSmoke
        lblRetSLOrd.Text = ""
        lblRetSLOrd.BackColor = Color.WhiteSmoke
        lblSSD.Text = ""
        lblSSD.BackColor = Color.WhiteSmoke
        lblErrRect.Text = ""
        lblErrRect.BackColor = Color.WhiteSmoke
        lblAdminSett.Text = ""
        lblAdminSett.BackColor = Color.WhiteSmoke
        lblNews.Text = ""
        lblNews.BackColor = Color.WhiteSmoke
        lblGroups.Text = ""
        lblGroups.BackColor = Color.WhiteSmoke
        lblSpot.Text = ""
        lblSpot.BackColor = Color.WhiteSmoke
        ' Restores the caption that DL_MarketPicture changes to "Market Picture" on the same label
        ' pair.
        Label10.Text = "Asset Details"
        lblAsset.Text = ""
        lblAsset.BackColor = Color.WhiteSmoke
        btnContinue.Enabled = False

    End Function
    ''' <summary>
    ''' Series status download (request 1466, reply 1566). It uses the same send, wait and collect
    ''' pattern as DL_DCContractList, but parses the reply into memory through saveSSD instead of
    ''' writing a file.
    ''' </summary>
    Private Sub DL_SSD()
        Dim SSDSendArr() As Byte
        Dim retval As Integer
        Dim ReadArr() As Byte
        Dim ContainsData As Boolean
        Dim RplArr() As Byte
        UMSRouteObj = New UMSRoute
        ' Set before dispatch so the arrival handler can match reply 1566.
        CurrReq = 1566
        'MatrixSyncDates+
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        'MatrixSyncDates- 
        Label4.ForeColor = Color.Gold
        lblSSD.BackColor = Color.Yellow
        lblSSD.Refresh()
        SSDSendArr = GetSendArr(1466)

        Me.Tag = New Button 'temp object to use in tag property
        SocketRcvArr = New Byte() {}

        retval = MITAREN_MsgBridge.DispatchMsg(SSDSendArr, 1466, 1566, Me, False, True)
        If retval = SSDSendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Get Series Status Query Sent, Waiting for Reply !")
            ExitFlag = False
            ContainsData = False
            Do Until ExitFlag = True
                If CType(Me.Tag, [Object]).GetType().IsArray Then
                    ReadArr = DirectCast(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not ContainsData Then
                        ReDim Preserve RplArr(ReadArr.GetLength(0) - 1)
                        Array.Copy(ReadArr, 0, RplArr, 0, ReadArr.GetLength(0))
                    Else
                        ReDim Preserve RplArr(RplArr.GetLength(0) + ReadArr.GetLength(0) - 1)
                        Array.Copy(ReadArr, 0, RplArr, RplArr.GetLength(0) - ReadArr.GetLength(0), ReadArr.GetLength(0))
                    End If
                    ContainsData = True
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop
            RplArr = SocketRcvArr
            ContainsData = IIf(SocketRcvArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(1566)
            If ContainsData Then
                'SSD Req Sent & Reply Received
                If UpdateFBStatus(lblReplyImage, lblReplyText, RplArr) = eFBStatus.eFBStatus_Success Then
                    If ContainsData Then
                        saveSSD(RplArr)
                    End If

                    lblSSD.BackColor = Color.GreenYellow
                    lblSSD.Text = TickSign
                    lblSSD.Refresh()
                Else
                    ' Unlike the DC contract list, a non-success status here turns the label Red.
                    ' saveSSD is still called with an empty array.
                    lblSSD.BackColor = Color.Red
                    lblSSD.Refresh()
                    ReDim RplArr(-1)
                    saveSSD(RplArr)
                End If
            Else
                'SSD Req Sent & Reply Not Received
                lblSSD.BackColor = Color.GreenYellow
                lblSSD.Text = TickSign
                lblSSD.Refresh()
                ReDim RplArr(-1)
                saveSSD(RplArr)
            End If
        Else
            lblSSD.BackColor = Color.Red
            lblSSD.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label4.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' The row count comes from offset 70, and rows start at offset 72. Each row takes 20 bytes, of
    ''' which the first 17 are passed to UpdateSSD, and a packet holds 22 rows.
    ''' </summary>
    Private Sub saveSSD(ByRef ReplyArr() As Byte)
        Dim rowcnt As Integer
        Dim RptCnt As Integer
        Dim offset As Integer
        Dim SingleRow(51) As Byte

        RptCnt = GetDLRows(ReplyArr, 70)
        offset = 72
        For rowcnt = 1 To RptCnt
            ' Only the first 17 bytes of the 52-byte buffer are overwritten on each row. UpdateSSD
            ' reads nothing past byte 16.
            System.Array.Copy(ReplyArr, offset, SingleRow, 0, 17)
            UpdateSSD(SingleRow)
            offset += (17 + 3)
            ' After every 22nd row, the offset jumps to the start of the next packet. For example,
            ' rowcnt = 22 gives RepPacketSize + 72, so row 23 is read from there.
            If rowcnt Mod 22 = 0 Then
                offset = (rowcnt / 22) * RepPacketSize + 72
            End If
        Next rowcnt
    End Sub
    ''' <summary>
    ''' Applies one status row to the matching series: last trade price from bytes 4-7, close price
    ''' from bytes 8-11, and a one-character status from byte 16.
    ''' </summary>
    Private Sub UpdateSSD(ByRef SSDArr() As Byte)
        Dim series_id As Integer
        Dim idx As Integer
        Dim sername As String

        sername = ""
        series_id = GetNumber(SSDArr, 0, 4)
        ' The same idx is used for both MWArr and SeriesArr, so those arrays must stay
        ' index-aligned. A negative result means an unknown series, and the row is skipped.
        idx = FindSeriesId(series_id)
        If idx >= 0 Then
            MWArr(idx).LastTradePrice = GetNumberBoth(SSDArr, 4, 4)
            MWArr(idx).ClosePrice = GetNumberBoth(SSDArr, 8, 4)
            SeriesArr(idx).SeriesStatus = System.Text.Encoding.UTF8.GetString(SSDArr, 16, 1)
            ' For a series of type "S" with status "X", the close price just stored is replaced by
            ' 0.
            If MWArr(idx).SeriesType = "S" And SeriesArr(idx).SeriesStatus = "X" Then
                MWArr(idx).ClosePrice = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asset details download (request 1470, reply 1570). It follows the same pattern as DL_SSD and
    ''' stores its rows into AssetViewArr through saveAssetDet.
    ''' </summary>
    Private Sub DL_AssetDet()
        Dim AssetDetSendArr() As Byte
        Dim retval As Integer
        Dim ReadArr() As Byte
        Dim ContainsData As Boolean
        Dim RplArr() As Byte
        CurrReq = 1570
        'MatrixSyncDates+
        UMSRouteObj = New UMSRoute
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        'MatrixSyncDates- 
        Label10.ForeColor = Color.Gold
        lblAsset.BackColor = Color.Yellow
        lblAsset.Refresh()
        AssetDetSendArr = GetSendArr(1470)

        Me.Tag = New Button 'temp object to use in tag property
        SocketRcvArr = New Byte() {}

        retval = MITAREN_MsgBridge.DispatchMsg(AssetDetSendArr, 1470, 1570, Me, False, True)
        If retval = AssetDetSendArr.Length Then
            UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Asset Details Query Sent, Waiting for Reply !")
            ExitFlag = False
            ContainsData = False
            Do Until ExitFlag = True
                If CType(Me.Tag, [Object]).GetType().IsArray Then
                    ReadArr = DirectCast(Me.Tag, Byte())
                    Me.Tag = New Button
                    If Not ContainsData Then
                        ReDim Preserve RplArr(ReadArr.GetLength(0) - 1)
                        Array.Copy(ReadArr, 0, RplArr, 0, ReadArr.GetLength(0))
                    Else
                        ReDim Preserve RplArr(RplArr.GetLength(0) + ReadArr.GetLength(0) - 1)
                        Array.Copy(ReadArr, 0, RplArr, RplArr.GetLength(0) - ReadArr.GetLength(0), ReadArr.GetLength(0))
                    End If
                    ContainsData = True
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop
            RplArr = SocketRcvArr
            ContainsData = IIf(RplArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(1570)
            If ContainsData Then
                'AssetDet Req Sent & Reply Received
                If UpdateFBStatus(lblReplyImage, lblReplyText, RplArr) = eFBStatus.eFBStatus_Success Then
                    If ContainsData Then
                        saveAssetDet(RplArr)
                    End If

                    lblAsset.BackColor = Color.GreenYellow
                    lblAsset.Text = TickSign
                    lblAsset.Refresh()
                Else
                    lblAsset.BackColor = Color.Red
                    lblAsset.Refresh()
                    ReDim RplArr(-1)
                    saveAssetDet(RplArr)
                End If
            Else
                'AssetDet Req Sent & Reply Not Received
                lblAsset.BackColor = Color.GreenYellow
                lblAsset.Text = TickSign
                lblAsset.Refresh()
                ReDim RplArr(-1)
                saveAssetDet(RplArr)
            End If
        Else
            lblAsset.BackColor = Color.Red
            lblAsset.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label10.ForeColor = Color.WhiteSmoke
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Merges 20-byte asset rows into AssetViewArr, either updating the entry with the same AssetId
    ''' or appending a new one. The row count is read from offset 68, rows start at 72, and a packet
    ''' holds 22 rows.
    ''' </summary>
    Private Sub saveAssetDet(ByRef ReplyArr() As Byte)
        Dim rowcnt As Integer
        Dim RptCnt As Integer
        Dim offset As Integer
        Dim SingleRow(19) As Byte
        Dim AssetId As Integer
        Dim AssetCode As String
        Dim tmpAssetArrId As Integer
        Dim AssetArrCnt As Integer

        AssetCode = ""
        ' GetLength on an unallocated AssetViewArr raises NullReferenceException, which is taken
        ' to mean an empty array.
        Try
            AssetArrCnt = AssetViewArr.GetLength(0)
        Catch ex As NullReferenceException
            AssetArrCnt = 0
        End Try
        RptCnt = GetDLRows(ReplyArr, 68)
        offset = 72
        For rowcnt = 1 To RptCnt
            System.Array.Copy(ReplyArr, offset, SingleRow, 0, 20)
            AssetId = GetNumber(SingleRow, 0, 4)

            If AssetArrCnt > 0 Then
                tmpAssetArrId = FindAssetId(AssetId)
            Else
                ' For an empty array, two slots are created and the first row is written to index
                ' 1, so index 0 stays at its default. AssetArrCnt = 2 sends later rows through
                ' FindAssetId.
                ReDim Preserve AssetViewArr(1)
                tmpAssetArrId = 1
                AssetArrCnt = 2
            End If
            If tmpAssetArrId < 0 Then
                ' An unknown AssetId grows the array by one element, and the row goes into the new
                ' last slot.
                ReDim Preserve AssetViewArr(AssetViewArr.GetLength(0))
                tmpAssetArrId = AssetViewArr.GetLength(0) - 1
            End If
            AssetViewArr(tmpAssetArrId).AssetId = AssetId
            AssetViewArr(tmpAssetArrId).AssetValue = GetNumber(SingleRow, 4, 4)
            AssetViewArr(tmpAssetArrId).AssetCode = GetAssetCdInProdArr(AssetId)
            AssetViewArr(tmpAssetArrId).AppliedIMPerc = GetNumber(SingleRow, 8, 4)
            ' Built from two single bytes. For example, byte 13 = 2 and byte 12 = 15 give 2 * 100
            ' + (15 - 11) * 10 = 240.
            AssetViewArr(tmpAssetArrId).ORIMPerc = (SingleRow(13) * 100) + ((SingleRow(12) - 11) * 10)
            offset += 20
            ' Same packet jump as saveSSD: after rows 22, 44 and so on, the next row starts at 72
            ' bytes into the following packet.
            If rowcnt Mod 22 = 0 Then
                offset = (rowcnt / 22) * RepPacketSize + 72
            End If
        Next rowcnt

    End Sub
    ''' <summary>
    ''' Reuses the Label10/lblAsset pair to show progress, which is why Resetlbls restores its
    ''' caption.
    ''' </summary>
    Public Function DL_MarketPicture() As Boolean
        ' Returns False when any market picture query fails.
        DL_MarketPicture = True
        Label10.Text = "Market Picture"
        lblAsset.Text = ""
        lblAsset.BackColor = Color.WhiteSmoke
        lblAsset.Refresh()
        lblAsset.BackColor = Color.Yellow
        lblAsset.Refresh()
        Dim i As Integer
        Dim j As Integer
        Dim found As Boolean

        ' Collects the distinct near-month series IDs of all spreads, then the far-month ones, in
        ' order of first appearance. For example, spreads (A,B) and (A,C) give [A,B,C].
        ReDim BaseSeriesArr(-1)
        For i = 0 To SpreadSeriesArr.Length - 1
            found = False
            For j = 0 To BaseSeriesArr.Length - 1
                If BaseSeriesArr(j) = SpreadSeriesArr(i).NrMthSeriesId Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                ReDim Preserve BaseSeriesArr(BaseSeriesArr.Length)
                BaseSeriesArr(BaseSeriesArr.Length - 1) = SpreadSeriesArr(i).NrMthSeriesId
            End If
        Next
        For i = 0 To SpreadSeriesArr.Length - 1
            found = False
            For j = 0 To BaseSeriesArr.Length - 1
                If BaseSeriesArr(j) = SpreadSeriesArr(i).FrMthSeriesId Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                ReDim Preserve BaseSeriesArr(BaseSeriesArr.Length)
                BaseSeriesArr(BaseSeriesArr.Length - 1) = SpreadSeriesArr(i).FrMthSeriesId
            End If
        Next
        ' Every base series is queried even after a failure. One failed query only makes the final
        ' result False.
        For i = 0 To BaseSeriesArr.Length - 1
            If Not QueryMarketPicture(BaseSeriesArr(i)) Then
                DL_MarketPicture = False
            End If
        Next i

        ' Spread processing runs for every spread index, whether or not the queries succeeded.
        For i = 0 To SpreadSeriesArr.Length - 1
            Call ProcessSpreadArr(i)
        Next
        If DL_MarketPicture Then
            lblAsset.BackColor = Color.GreenYellow
            lblAsset.Text = TickSign
        Else
            lblAsset.BackColor = Color.Red
        End If
        lblAsset.Refresh()
    End Function
    ''' <summary>
    ''' Sends one market picture query (request 1452, reply 1552) for a single series and hands the
    ''' first reply array to ProcessMPReply.
    ''' </summary>
    Public Function QueryMarketPicture(ByVal SeriesId As Integer) As Boolean

        QueryMarketPicture = True

        ' Any exception or a missing reply makes the function return False.
        Try
            Dim FBSendArr() As Byte
            Dim FBSeriesArr() As Byte
            Dim RetCode As Integer
            Dim ReplyArr() As Byte

            FBSendArr = GetSendArr(1452)
            FBSeriesArr = GetInt2ByteArr(SeriesId)
            ' The series ID is written into the first 4 bytes of the request body, starting at
            ' cSendArrOffset.
            System.Array.Copy(FBSeriesArr, 0, FBSendArr, cSendArrOffset + 0, 4)

            Me.Tag = New Button 'temp object to use in tag property
            RetCode = MITAREN_MsgBridge.DispatchMsg(FBSendArr, 1452, 1552, Me, True, True)
            If RetCode = FBSendArr.Length Then
                ' This wait ends when the receive side stores a Byte array in Tag, or when
                ' ExitFlag is set by the timer.
                ExitFlag = False
                Me.BBOTimer.Start()
                ' Unlike the other downloads, this wait stops at the first Byte array placed in
                ' Tag, without collecting later chunks. It also stops when BBOTimer fires.
                Do Until CType(Me.Tag, [Object]).GetType().IsArray OrElse ExitFlag
                    System.Windows.Forms.Application.DoEvents() 'temp object set in rcv thread
                Loop
                Me.BBOTimer.Stop()
                ' Timeout path: the pending 1552 entry is removed, so a late reply is not
                ' delivered to this form.
                If Not CType(Me.Tag, [Object]).GetType().IsArray Then
                    MITAREN_MsgBridge.RemoveMsgNode(1552)
                    QueryMarketPicture = False
                    Exit Function
                End If
                ReplyArr = DirectCast(Me.Tag, Byte())
                ' Clearing Tag means the reply just read is not picked up again by a later check
                ' on Tag.
                Me.Tag = Nothing
                Call ProcessMPReply(ReplyArr, SeriesId)
            End If
        Catch ex As Exception
            QueryMarketPicture = False
        End Try
    End Function

End Class
