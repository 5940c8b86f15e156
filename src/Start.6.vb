' Drains a queue of length-prefixed broadcast frames on a timer and routes each frame by its
' message type. Frames update screen text, the event log and news files, pending-order files,
' per-series data in Init, and two RTF price tickers. Each Tick handles at most one frame. The
' timer stays off while that frame is processed, so the queue is read in order. After the frame,
' the same Tick also rotates the spot-price ticker while logged on and checks the auto-lock
' timeout. The menu handlers open other forms as MDI children of this window.
Imports System.Text

Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each menu handler follows this sequence. MdiParent is set before Show, so the default
    ''' My.Forms instance opens inside this window. Repeated clicks bring back the same instance.
    ''' PictureBox1 is pushed behind so it cannot cover the child. WindowState is set after Show so
    ''' a minimized or maximized child comes back at normal size.
    ''' </summary>
    Private Sub QuerySetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        My.Forms.frmQuerySet.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmQuerySet.BringToFront()
        My.Forms.frmQuerySet.Dock = DockStyle.None
        My.Forms.frmQuerySet.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmQuerySet.Show()
        My.Forms.frmQuerySet.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' This handler and the three below use the same MDI-child sequence for their own forms.
    ''' </summary>
    Private Sub GroupToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupToolStripMenuItem1.Click
        My.Forms.frmGroupLimit.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmGroupLimit.BringToFront()
        My.Forms.frmGroupLimit.Dock = DockStyle.None
        My.Forms.frmGroupLimit.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmGroupLimit.Show()
        My.Forms.frmGroupLimit.WindowState = FormWindowState.Normal
    End Sub

    Private Sub TMLimitsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TMLimitsToolStripMenuItem.Click
        My.Forms.frmTMLimit.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmTMLimit.BringToFront()
        My.Forms.frmTMLimit.Dock = DockStyle.None
        My.Forms.frmTMLimit.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmTMLimit.Show()
        My.Forms.frmTMLimit.WindowState = FormWindowState.Normal
    End Sub

    Private Sub MarginCollectingReportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginCollectingReportToolStripMenuItem.Click
        My.Forms.frmMarginCollRep.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmMarginCollRep.BringToFront()
        My.Forms.frmMarginCollRep.Dock = DockStyle.None
        My.Forms.frmMarginCollRep.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmMarginCollRep.Show()
        My.Forms.frmMarginCollRep.WindowState = FormWindowState.Normal
    End Sub

    Private Sub MemberTurnoverToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemberTurnoverToolStripMenuItem.Click
        My.Forms.frmMemberTurnOver.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmMemberTurnOver.BringToFront()
        My.Forms.frmMemberTurnOver.Dock = DockStyle.None
        My.Forms.frmMemberTurnOver.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmMemberTurnOver.Show()
        My.Forms.frmMemberTurnOver.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Processes one queued broadcast frame per Tick. Every frame starts with a 4-byte
    ''' little-endian length that does not count itself, followed by a 4-byte message type. A frame
    ''' that has not fully arrived is left in the queue for a later Tick.
    ''' </summary>
    Private Sub BCastFetchTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BCastFetchTimer.Tick

        Dim ByteArr() As Byte
        Dim DataLength As Integer
        Dim PriceStr As String

        Dim WhiteList As New StringBuilder()
        Dim SeriesStr As String
        Dim SeriesColor As Color
        Dim FormatStr As String

        Dim MessageStr As String = ""
        Dim TestStr As String = ""

        Dim iIdx As Integer

        Dim LastTickerPrice As Integer

        TestStr = ""

        If PostBCastFetchArr.CQ_Length > 0 Then

            ' Turned off so no other Tick starts on the queue until this frame is handled. It is
            ' turned back on just before the spot-ticker step.
            BCastFetchTimer.Enabled = False

            ' The True flag reads the length prefix without consuming it. The full fetch below
            ' takes DataLength + 4 bytes starting from this same prefix.
            ByteArr = PostBCastFetchArr.CQ_Fetch(4, True)
            DataLength = Utility.GetNumberLE(ByteArr, 0, 4)

            ' A length below 4 cannot hold the type field. A length above Integer.MaxValue - 4
            ' would overflow DataLength + 4. In either case only the 4 prefix bytes are dropped,
            ' and the next Tick reads from the bytes after them.
            If DataLength < 4 OrElse DataLength > Integer.MaxValue - 4 Then
                ByteArr = PostBCastFetchArr.CQ_Fetch(4, False)
            ElseIf PostBCastFetchArr.CQ_Length >= DataLength + 4 Then
                ByteArr = PostBCastFetchArr.CQ_Fetch(DataLength + 4, False)

                Select Case Utility.GetNumberLE(ByteArr, 4, 4)

                    Case 1703
                        'Exchange Message
                        If ByteArr.Length < 134 Then Exit Select
                        Dim NewsID As Integer = Utility.GetNumberLE(ByteArr, 12, 4)
                        Dim priority As Int16 = Utility.GetNumberLE(ByteArr, 16, 2)

                        Dim exchMessage As String = Encoding.UTF8.GetString(ByteArr, 34, 100).Trim()
                        ' New entries are placed in front of the existing text, so the newest
                        ' message is always on top.
                        txtExchMsg.Text = Utility.GetCorrTime() & "|" & "I" & "|" & exchMessage & vbCrLf + txtExchMsg.Text

                        ' Builds one news-file record: id|priority|text|time|time. The times come
                        ' from the two 8-byte fields at 18 and 26.
                        TestStr = NewsID.ToString + "|"
                        TestStr = TestStr + priority.ToString + "|"
                        TestStr = TestStr + exchMessage + "|"
                        TestStr += Utility.GetTimeStr(Encoding.UTF8.GetString(ByteArr, 18, 8), False) + "|"
                        TestStr = TestStr + Utility.GetTimeStr(Encoding.UTF8.GetString(ByteArr, 26, 8), False)
                        TestStr = TestStr + vbCrLf

                        ' The record is appended only for an id not already stored, so a repeated
                        ' broadcast does not duplicate the file entry.
                        If Not IsNewsExist(NewsID) Then
                            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & Init.NEWSHDLNFileName, TestStr, True)
                        End If
                        ' Only priority 1 news also opens a popup. Other priorities are only shown
                        ' in the text box and written to the file.
                        If priority = 1 Then
                            OpenMyMsgBox("Exchange News", exchMessage)

                        End If

                    Case 1705
                        'exchange status changed
                        If ByteArr.Length < 17 Then Exit Select
                        ' The key combines the session number with the status byte at 16. It is
                        ' compared with LastSessionStr so repeats are logged only once. The
                        ' session label in the status bar is updated on every frame regardless.
                        MessageStr = Utility.GetNumberLE(ByteArr, 12, 4).ToString & Encoding.UTF8.GetString(ByteArr, 16, 1)
                        TestStr = "Session Changed to " & Utility.GetSession(Utility.GetNumberLE(ByteArr, 12, 4))
                        Init.CurrSess = Utility.GetNumberLE(ByteArr, 12, 4)
                        tsslSession.Text = Utility.GetSession(Init.CurrSess)
                        If MessageStr <> LastSessionStr Then
                            LastSessionStr = MessageStr
                            txtEventLog.Text = Utility.GetCorrTime() & "|" & "I" & "|" & TestStr & vbCrLf + txtEventLog.Text
                            WriteToEvenLogFile(Utility.GetCorrTime() & "|" & "I" & "|" & TestStr)
                        End If

                    Case 1707
                        'BBO for a given Track/Series
                        If ByteArr.Length < 20 Then Exit Select
                        ' Passes only the 4-byte value at offset 16. The byte-length check above
                        ' makes sure it is present.
                        UpdateBBOWnd(Utility.GetNumberLE(ByteArr, 16, 4))

                    Case 1708
                        'server time updation
                        If ByteArr.Length < 20 Then Exit Select
                        UpdateServerTime(ByteArr)

                        ' Frames that arrive regularly (time, asset, series and spot updates) also
                        ' trigger the auto-lock timeout check.
                        ChkALOTimeOut()

                    Case 1714
                        'asset symbol info
                        Utility.UpdateAssetViewArr(ByteArr, 1714)
                        ChkALOTimeOut()

                    Case 1716
                        'series info
                        Utility.UpdateAssetViewArr(ByteArr, 1716)
                        ChkALOTimeOut()


                    Case 1718
                        'spot price update indication
                        Utility.UpdateSpotPriceArr(ByteArr)
                        ChkALOTimeOut()

                    Case 1723
                        'halt - resume of series
                        TestStr = "Order returned on Market Resumed from Halt"
                        ' Updates the pending orders first, then re-reads both order files so the
                        ' views reflect the change before the popup shows.
                        UpdateAllPendOrders(20)
                        ReReadPendOrdFile()
                        ReReadRetPendOrdFile()
                        txtEventLog.Text = Utility.GetCorrTime() & "|" & "I" & "|" & TestStr.Replace(vbCrLf, " ") & vbCrLf & txtEventLog.Text
                        WriteToEvenLogFile(Utility.GetCorrTime() & "|" & "I" & "|" & TestStr.Replace(vbCrLf, " "))
                        OpenMyMsgBox("Market Resumed from Halt", TestStr)

                    Case 1722
                        'contract status change - suspend and active
                        If ByteArr.Length < 13 Then Exit Select
                        Dim SeriesId As Integer
                        Dim series_status_ind As String
                        Dim SeriesIndex As Integer

                        ' In this message the series id is at offset 8, not 12, and the status
                        ' byte is at 12.
                        SeriesId = Utility.GetNumberLE(ByteArr, 8, 4)
                        series_status_ind = Chr(ByteArr(12))

                        SeriesIndex = Utility.FindSeriesArrIndex(SeriesId)
                        If Not InRange(SeriesIndex, Init.SeriesArr) Then Exit Select
                        ' Only "A" means active. Any other status byte is handled as a suspension.
                        If series_status_ind = "A" Then
                            TestStr = Init.SeriesArr(SeriesIndex).SeriesCode & " is revoked to Active Status."
                        Else
                            TestStr = Init.SeriesArr(SeriesIndex).SeriesCode & " Suspended. All Pending Orders for this contract, if any, are returned."

                            ' Only this series' pending orders are updated, followed by the same
                            ' file re-reads as after a halt-resume.
                            UpdatePendOrder(SeriesId)
                            ReReadPendOrdFile()
                            ReReadRetPendOrdFile()
                        End If
                        txtEventLog.Text = Utility.GetCorrTime() & "|" & "I" & "|" & TestStr.Replace(vbCrLf, " ") & vbCrLf & txtEventLog.Text
                        WriteToEvenLogFile(Utility.GetCorrTime() & "|" & "I" & "|" & TestStr.Replace(vbCrLf, " "))
                        OpenMyMsgBox("Contract Suspension/ Activation", TestStr)

                    Case 1721
                        'circuit hit
                        If ByteArr.Length < 18 Then Exit Select
                        Dim SeriesId As Integer
                        Dim Hilo_Ind, auction_ind As String
                        Dim coolingoff_Period As Integer
                        Dim SeriesIndex As Integer

                        ' Layout: series id at 8, "H" for upper or otherwise lower at 12, auction
                        ' flag at 13, cooling-off minutes at 14 to 17.
                        SeriesId = Utility.GetNumberLE(ByteArr, 8, 4)
                        Hilo_Ind = Chr(ByteArr(12))
                        auction_ind = Chr(ByteArr(13))
                        coolingoff_Period = Utility.GetNumberLE(ByteArr, 14, 4)

                        SeriesIndex = Utility.FindSeriesArrIndex(SeriesId)
                        If Not InRange(SeriesIndex, Init.SeriesArr) Then Exit Select
                        ' The popup keeps the line break. The log copies replace it with a space
                        ' so each event fits on one line.
                        TestStr = (IIf(Hilo_Ind = "H", "Upper ", "Lower ") + "circuit hit in " + Init.SeriesArr(SeriesIndex).SeriesCode + ".") + vbCrLf

                        If auction_ind = "Y" Then
                            ' Example: a cooling-off period of 5 adds " in 5 minutes." A value of
                            ' 0 or less adds the immediate wording.
                            TestStr = TestStr + ("It will be relaxed " + IIf(coolingoff_Period > 0, " in " & coolingoff_Period.ToString & " minutes.", " immediatly."))
                        End If

                        txtEventLog.Text = Utility.GetCorrTime() & "|" & "I" & "|" & TestStr.Replace(vbCrLf, " ") & vbCrLf & txtEventLog.Text
                        WriteToEvenLogFile(Utility.GetCorrTime() & "|" & "I" & "|" & TestStr.Replace(vbCrLf, " "))
                        OpenMyMsgBox("Circuit hit", TestStr)


                    Case 1720
                        'circuit relaxed
                        If ByteArr.Length < 24 Then Exit Select
                        Dim SeriesId As Integer
                        Dim DPR_High, DPR_Low As Integer
                        Dim SeriesIndex As Integer

                        SeriesId = Utility.GetNumberLE(ByteArr, 12, 4)
                        ' Dividing by 100 gives a Double, which is rounded when stored in the
                        ' Integer. For example, a raw 1050 becomes 10.5 and is stored as 10.
                        DPR_High = Utility.GetNumberLE(ByteArr, 16, 4) / 100
                        DPR_Low = Utility.GetNumberLE(ByteArr, 20, 4) / 100

                        SeriesIndex = Utility.FindSeriesArrIndex(SeriesId)
                        If Not InRange(SeriesIndex, Init.SeriesArr) Then Exit Select
                        ' The new limits are written into the shared series array, so later
                        ' readers of SeriesArr see them.
                        Init.SeriesArr(SeriesIndex).DPRPerc_High = DPR_High
                        Init.SeriesArr(SeriesIndex).DPRPerc_Low = DPR_Low

                        TestStr = ("Circuit relaxed in " & Init.SeriesArr(SeriesIndex).SeriesCode & ".")
                        txtEventLog.Text = Utility.GetCorrTime() & "|" & "I" & "|" & TestStr & vbCrLf & txtEventLog.Text
                        WriteToEvenLogFile(Utility.GetCorrTime() & "|" & "I" & "|" & TestStr)
                        OpenMyMsgBox("Circuit relaxed", TestStr)

                    Case 1709
                        'order book update -> BBO

                        If ByteArr.Length < 38 Then Exit Select
                        ' Byte 37 equal to "D" selects the DC arrays and the rtbTicker_SP ticker.
                        ' Any other value selects MWArr, SeriesArr and rtbTicker_F.
                        If ByteArr(37) = Asc("D") Then
                            Dim SeriesId As Integer
                            Dim SeriesIndex As Integer
                            Dim ClosePrice As Integer

                            Dim MWIdx As Integer
                            SeriesId = Utility.GetNumberLE(ByteArr, 12, 4)
                            SeriesIndex = Utility.FindSeriesDCArrIndex(SeriesId)
                            MWIdx = Utility.FindSeriesDCId(Utility.GetNumberLE(ByteArr, 12, 4))
                            ' Both lookups must land inside their arrays. Otherwise the frame is
                            ' dropped without touching either ticker.
                            If Not (InRange(SeriesIndex, Init.SeriesDCArr) AndAlso InRange(MWIdx, Init.MWDCArr)) Then Exit Select
                            ClosePrice = Init.MWDCArr(MWIdx).ClosePrice

                            ' The traded price is compared with the stored close price to choose
                            ' the colour and arrow of the entry.
                            LastTickerPrice = BitConverter.ToInt32(ByteArr, 16)
                            ' Stamps the local clock time, not a time from the frame, as the last
                            ' trade time.
                            Init.MWDCArr(MWIdx).LastTrdTime = Format(Date.Now.Hour, "00") & ":" & Format(Date.Now.Minute, "00") & ":" & Format(Date.Now.Second, "00")

                            SeriesStr = (Init.MWDCArr(MWIdx).SeriesCode).Trim


                            MessageStr = SeriesStr & "     " & Date.Now.TimeOfDay.ToString & vbCrLf

                            ' \cfN is the RTF colour-table switch. Entries 1 to 3 mark lower,
                            ' higher and equal prices, and \cf0 is the default.
                            FormatStr = "\cf0 "
                            PriceStr = System.Text.Encoding.UTF8.GetString(ByteArr, 20, 11).Trim
                            PriceStr = (Init.MWDCArr(MWIdx).SeriesCode).Trim
                            If (LastTickerPrice < ClosePrice) Then    'Lower than the previous rate
                                PriceStr = PriceStr & " " + "\u9660?" & " "
                                SeriesColor = Color.Red
                                FormatStr = "\cf1 "
                            ElseIf (LastTickerPrice > ClosePrice) Then   'Higher than the previous rate
                                PriceStr = PriceStr & "\u9650?" & " "
                                SeriesColor = Color.Green
                                FormatStr = "\cf2 "
                            Else     'equal to the previous rate 
                                PriceStr = PriceStr & "\u9668?\u9658?" & " "
                                SeriesColor = Color.Blue
                                FormatStr = "\cf3 "
                            End If
                            ' Adds the one-byte value at offset 33, then the "@" that marks each
                            ' entry for the length count below.
                            PriceStr = PriceStr & Utility.GetNumberLE(ByteArr, 33, 1).ToString.Trim & " @"

                            ' Example: a raw price of 1234500 with a PriceDenom of 10000 is shown
                            ' as "123.4500".
                            PriceStr = PriceStr & Format(BitConverter.ToInt32(ByteArr, 16) / Init.SeriesDCArr(SeriesIndex).PriceDenom, "#0.0000")

                            ' RtfDetail_DI accumulates entries across ticks. Each entry ends with
                            ' four spaces, which the trimming step uses as its separator.
                            RtfDetail_DI &= FormatStr & PriceStr & "    "

                            'Remove the contents to keep the length is about 30 SeriesCode
                            Dim t() As String = RtfDetail_DI.Split("@".ToCharArray)
                            ' More than 30 split pieces means at least 30 entries, so ten
                            ' separators exist for the backward walk.
                            If t.Length > 30 Then

                                Dim startIndex As Integer = RtfDetail_DI.Length

                                ' Each InStrRev call finds the previous four-space run before the
                                ' last one found. The minus 1 turns its 1-based result into a
                                ' 0-based index.
                                For iIdx = 1 To 10
                                    startIndex = InStrRev(RtfDetail_DI, "    ", startIndex) - 1
                                Next

                                ' Keeps only the text after the tenth-last separator, dropping
                                ' older entries so the string stays bounded.
                                RtfDetail_DI = RtfDetail_DI.Substring(startIndex + 4)

                            End If

                            ' The whole RTF document is rebuilt from header, entries and footer
                            ' each time, then scrolled to the newest entry.
                            rtbTicker_SP.Rtf = RtfMain + RtfDetail_DI + RtfFooter

                            rtbTicker_SP.ScrollToCaret()
                            rtbTicker_SP.Refresh()

                        Else

                            Dim SeriesId As Integer
                            Dim SeriesIndex As Integer
                            Dim ClosePrice As Integer

                            Dim MWIdx As Integer
                            SeriesId = Utility.GetNumberLE(ByteArr, 12, 4)
                            ' Same steps as the DC branch, but using SeriesArr and MWArr. The
                            ' entries go into RtfDetail, which the rtbTicker_F ticker shows.
                            SeriesIndex = Utility.FindSeriesArrIndex(SeriesId)
                            MWIdx = Utility.FindSeriesId(Utility.GetNumberLE(ByteArr, 12, 4))
                            If Not (InRange(SeriesIndex, Init.SeriesArr) AndAlso InRange(MWIdx, Init.MWArr)) Then Exit Select
                            ClosePrice = Init.MWArr(MWIdx).ClosePrice

                            LastTickerPrice = Utility.GetNumberLE(ByteArr, 16, 4)
                            Init.MWArr(MWIdx).LastTrdTime = Format(Date.Now.Hour, "00") & ":" & Format(Date.Now.Minute, "00") & ":" & Format(Date.Now.Second, "00")

                            SeriesStr = (Init.MWArr(MWIdx).SeriesCode).Trim


                            MessageStr = SeriesStr & "     " & Date.Now.TimeOfDay.ToString & vbCrLf

                            ' The filter file is read again for every frame. WhiteList is new on
                            ' each Tick, so it holds only this read.
                            WhiteList.Append(My.Computer.FileSystem.ReadAllText(Init.PathStr & "\Series_Filter.txt"))

                            ' An empty filter file lets every series through.
                            If (WhiteList.Length <> 0) Then
                                ' The check is a plain substring search over the whole file. A
                                ' code also passes when it appears inside a longer entry.
                                If WhiteList.ToString.IndexOf(SeriesStr) = -1 Then

                                    Exit Select
                                End If

                            End If

                            FormatStr = "\cf0 "
                            PriceStr = System.Text.Encoding.UTF8.GetString(ByteArr, 20, 11).Trim
                            PriceStr = (Init.MWArr(MWIdx).SeriesCode).Trim
                            If (LastTickerPrice < ClosePrice) Then    'Lower than the previous rate
                                PriceStr = PriceStr & " " + "\u9660?" & " "
                                SeriesColor = Color.Red
                                FormatStr = "\cf1 "
                            ElseIf (LastTickerPrice > ClosePrice) Then   'Higher than the previous rate
                                PriceStr = PriceStr & "\u9650?" & " "
                                SeriesColor = Color.Green
                                FormatStr = "\cf2 "
                            Else     'equal to the previous rate 
                                PriceStr = PriceStr & "\u9668?\u9658?" & " "
                                SeriesColor = Color.Blue
                                FormatStr = "\cf3 "
                            End If
                            PriceStr = PriceStr & Utility.GetNumberLE(ByteArr, 33, 1).ToString.Trim & " @"

                            PriceStr = PriceStr & Format(Utility.GetNumberLE(ByteArr, 16, 4) / Init.SeriesArr(SeriesIndex).PriceDenom, "#0.0000")

                            RtfDetail &= FormatStr & PriceStr & "    "

                            'Remove the contents to keep the length is about 30 SeriesCode
                            Dim t() As String = RtfDetail.Split("@".ToCharArray)
                            If t.Length > 30 Then

                                Dim startIndex As Integer = RtfDetail.Length

                                For iIdx = 1 To 10
                                    startIndex = InStrRev(RtfDetail, "    ", startIndex) - 1
                                Next

                                RtfDetail = RtfDetail.Substring(startIndex + 4)

                            End If

                            rtbTicker_F.Rtf = RtfMain + RtfDetail + RtfFooter

                            rtbTicker_F.ScrollToCaret()
                            rtbTicker_F.Refresh()

                        End If


                    Case 17092

                        If ByteArr.Length < 29 Then Exit Select
                        ' This message carries the series code as 13 bytes of text at offset 8, so
                        ' no array lookup is needed. It needs 29 bytes to reach the 3-byte field
                        ' at 26.
                        SeriesStr = System.Text.Encoding.UTF8.GetString(ByteArr, 8, 13).Trim
                        MessageStr = SeriesStr & "     " & Date.Now.TimeOfDay.ToString & vbCrLf

                        WhiteList.Append(My.Computer.FileSystem.ReadAllText(Init.PathStr & "\Series_Filter.txt"))

                        If (WhiteList.Length <> 0) Then
                            If WhiteList.ToString.IndexOf(SeriesStr) = -1 Then

                                Exit Select
                            End If

                        End If

                        FormatStr = "\cf0 "
                        PriceStr = System.Text.Encoding.UTF8.GetString(ByteArr, 8, 13).Trim

                        ' Direction comes from the byte at 21 ("D" or "U") instead of a comparison
                        ' with a close price.
                        If (System.Text.Encoding.UTF8.GetString(ByteArr, 21, 1).Trim = "D") Then    'Lower than the previous rate
                            PriceStr = PriceStr & " " + "\u9660?" & " "
                            SeriesColor = Color.Red
                            FormatStr = "\cf1 "
                        ElseIf (System.Text.Encoding.UTF8.GetString(ByteArr, 21, 1).Trim = "U") Then   'Higher than the previous rate
                            PriceStr = PriceStr & "\u9650?" & " "
                            SeriesColor = Color.Green
                            FormatStr = "\cf2 "
                        Else     'equal to the previous rate 
                            PriceStr = PriceStr & "\u9668?\u9658?" & " "
                            SeriesColor = Color.Blue
                            FormatStr = "\cf3 "
                        End If
                        ' The 3-byte value at offset 26 goes before the "@". The 3-byte price at
                        ' 22 is in hundredths, so a raw 12345 shows as "123.45".
                        PriceStr = PriceStr & Utility.GetNumberLE(ByteArr, 26, 3).ToString.Trim & " @"

                        PriceStr = PriceStr & Format(Utility.GetNumberLE(ByteArr, 22, 3) / 100, "#0.00")

                        RtfDetail &= FormatStr & PriceStr & "    "

                        'Remove the contents to keep the length is about 30 SeriesCode
                        Dim t() As String = RtfDetail.Split("@".ToCharArray)
                        If t.Length > 30 Then

                            Dim startIndex As Integer = RtfDetail.Length

                            For iIdx = 1 To 10
                                startIndex = InStrRev(RtfDetail, "    ", startIndex) - 1
                            Next

                            RtfDetail = RtfDetail.Substring(startIndex + 4)

                        End If

                        rtbTicker_F.Rtf = RtfMain + RtfDetail + RtfFooter

                        rtbTicker_F.ScrollToCaret()
                        rtbTicker_F.Refresh()

                    Case 17091
                        If ByteArr.Length < 29 Then Exit Select
                        SeriesStr = System.Text.Encoding.UTF8.GetString(ByteArr, 8, 13).Trim
                        MessageStr = SeriesStr & "     " & Date.Now.TimeOfDay.ToString & vbCrLf

                        WhiteList.Append(My.Computer.FileSystem.ReadAllText(Init.PathStr & "\Series_Filter.txt"))

                        If (WhiteList.Length <> 0) Then
                            If WhiteList.ToString.IndexOf(SeriesStr) = -1 Then

                                Exit Select
                            End If

                        End If

                        PriceStr = System.Text.Encoding.UTF8.GetString(ByteArr, 8, 13).Trim

                        ' This variant appends plain text to the control, coloured through
                        ' SelectionColor, instead of rebuilding the RTF. It shares no entries with
                        ' RtfDetail and is never trimmed.
                        If (System.Text.Encoding.UTF8.GetString(ByteArr, 21, 1).Trim = "D") Then    'Lower than the previous rate
                            PriceStr = PriceStr & " " + "▼" & " "
                            rtbTicker_F.SelectionColor = Color.Red
                        ElseIf (System.Text.Encoding.UTF8.GetString(ByteArr, 21, 1).Trim = "U") Then   'Higher than the previous rate
                            PriceStr = PriceStr & " " + "▲" & " "
                            rtbTicker_F.SelectionColor = Color.Green
                        Else     'equal to the previous rate 
                            PriceStr = PriceStr & " " + "◄►" & " "
                            rtbTicker_F.SelectionColor = Color.Blue
                        End If

                        PriceStr = PriceStr & Utility.GetNumberLE(ByteArr, 26, 3).ToString.Trim & " @"

                        PriceStr = PriceStr & Format(Utility.GetNumberLE(ByteArr, 22, 3) / 100, "#0.00")
                        rtbTicker_F.ScrollToCaret()
                        rtbTicker_F.Refresh()
                        rtbTicker_F.AppendText(PriceStr)
                        ' Right-aligns all text, including earlier entries, after each append.
                        rtbTicker_F.SelectAll()
                        rtbTicker_F.SelectionAlignment = HorizontalAlignment.Right
                        rtbTicker_F.ForeColor = Color.Black
                        rtbTicker_F.AppendText("    ")
                        rtbTicker_F.ScrollToCaret()
                        rtbTicker_F.Refresh()

                    ' These recognised types are consumed from the queue with no action.
                    Case 1704

                    Case 1706

                    Case 1710

                    Case 1711

                    Case 1712

                    Case 1713

                    Case 1715

                    Case 1717

                    Case 1719

                End Select

            End If

            ' Reached after any frame attempt, including an incomplete frame. The timer is turned
            ' back on before the spot step.
            BCastFetchTimer.Enabled = True

        End If

        ' The spot rotation below runs on every Tick while logged on, whether or not a frame was
        ' processed.
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then

            ' SpotUpdtFlag flips on each logged-on Tick. SpotUpdtCount spaces out the spot
            ' entries.
            SpotUpdtFlag = Not SpotUpdtFlag

            SpotUpdtCount += 1
            ' One spot entry is appended every fourth Tick, and only when the ticker is visible
            ' and spot data exists.
            If ((rtbTicker_SP.Visible) And (Init.SpotPriceArr.GetLength(0) > 0) And (SpotUpdtCount >= 4)) Then
                ' Returning to index 0 clears the box, so each pass shows one full cycle. Example
                ' with 3 entries: indices 0, 1, 2, then cleared and back to 0.
                If Init.CurrSpotIndx = 0 Then rtbTicker_SP.Text = ""

                rtbTicker_SP.SelectionColor = Init.SpotPriceArr(Init.CurrSpotIndx).DispColor
                rtbTicker_SP.ScrollToCaret()
                rtbTicker_SP.Refresh()
                rtbTicker_SP.AppendText(Init.SpotPriceArr(Init.CurrSpotIndx).DispStr)
                rtbTicker_SP.SelectAll()
                rtbTicker_SP.SelectionAlignment = HorizontalAlignment.Right
                rtbTicker_SP.AppendText("    ")
                rtbTicker_SP.ScrollToCaret()
                rtbTicker_SP.Refresh()

                ' Wraps the shared Init.CurrSpotIndx after the last entry.
                If Init.CurrSpotIndx = Init.SpotPriceArr.GetLength(0) - 1 Then
                    Init.CurrSpotIndx = 0
                Else
                    Init.CurrSpotIndx += 1
                End If
                SpotUpdtCount = 0
            End If
        Else
            ' When not logged on, both tickers are emptied on every Tick.
            rtbTicker_SP.Text = ""
            rtbTicker_F.Text = ""

        End If

    End Sub



    ''' <summary>
    ''' Locks the workstation once the auto-lock period is over, but only when both ALOFlag and
    ''' ALOFlag_XML are set.
    ''' </summary>
    Private Sub ChkALOTimeOut()
        If ALOFlag And ALOFlag_XML Then
            ' Fires when the current time is at or after the start time plus ALOTimer minutes.
            ' Example: a start of 10:00 with ALOTimer 15 fires at the first check from 10:15 on.
            If Not (Date.Compare(ALOStartTime.AddMinutes(ALOTimer), DateAndTime.Now) > 0) Then
                ' The flag is cleared before the lock handler runs, so the lock is triggered only
                ' once per armed period.
                ALOFlag = False
                LockWorkstatipnToolStripMenuItem_Click(LockWorkstatipnToolStripMenuItem, New System.EventArgs)
            End If
        End If

    End Sub

    Private Sub UpdateServerTime(ByRef ByteArr() As Byte)
        ' Mid is 1-based. It takes 8 characters from position 12 of the converted time string in
        ' bytes 12 to 19.
        Init.ServerTime = Mid(Utility.GetTimeStr(Encoding.UTF8.GetString(ByteArr, 12, 8), True), 12, 8)
        tsslTime.Text = Init.ServerTime

        ' Drops the last three characters for the status bar. For example, a ServerTime of
        ' "14:05:09" is shown as "14:05".
        tsslTime.Text = (Init.ServerTime).Substring(0, Init.ServerTime.Length - 3)
    End Sub

    ''' <summary>
    ''' Checks an index against its array before use and treats Nothing as out of range. A negative
    ''' lookup result from the Find helpers is rejected.
    ''' </summary>
    Private Shared Function InRange(ByVal Idx As Integer, ByVal Arr As Array) As Boolean
        Return Arr IsNot Nothing AndAlso Idx >= 0 AndAlso Idx < Arr.Length
    End Function

End Class
