' Keeps the MDI main form's child windows in step with incoming trade reports, polls for a port
' allocation reply, checks a local news headline file, and opens report windows from the menus.
' UMSFetchTimer1_Tick takes fixed-size packets from the PostUMSFetchArr1 queue and shows each
' trade report in the ticker. It adds the fill to the buy or sell totals in MWArr or MWDCArr, then
' calls UpdateOrderWnd, which rebuilds the order-window labels from those same totals.
' TempTCP_OnDataArrival reads a reply that either reports an error or gives an IP and port, which
' it stores in shared fields before closing the socket. The menu handlers attach VB default form
' instances as MDI children, so each menu item reopens the same window.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Net.WebRequestMethods
Imports System.Configuration
Imports FarPoint.Win.Spread.Model
Imports System.Text

Partial Public Class Start
    Inherits System.Windows.Forms.Form

#Region "Member Variables"
#End Region


    ''' <summary>
    ''' Refreshes the fill summary on every open frmOrder child whose FillSeriesId matches. Average
    ''' prices divide value by quantity, 100 and Multiplier, which undoes the raw price times
    ''' Multiplier sum built up in UMSFetchTimer1_Tick. For example, buying 10 at raw price 12345
    ''' with Multiplier 1 gives TotBuyVal 123450 and a buy average of 123450 / (10 * 100 * 1) =
    ''' 123.45. Every frmOrder child has btnLimit disabled and then re-enabled, even when its series
    ''' does not match.
    ''' </summary>
    Public Function UpdateOrderWnd(ByVal tmpSeriesId As Integer)
        For Each FrmChild As Form In Me.MdiChildren
            If FrmChild.Name = "frmOrder" Then
                CType(FrmChild, frmOrder).btnLimit.Enabled = False
                If CType(FrmChild, frmOrder).FillSeriesId = tmpSeriesId Then
                    ' The series is looked up again in MWArr. A negative index means the series is
                    ' not in the market-watch array, and the labels are left as they are.
                    Dim tmpSrchIndex As Integer = Utility.FindSeriesId(CType(FrmChild, frmOrder).FillSeriesId)
                    If Not tmpSrchIndex < 0 Then
                        CType(FrmChild, frmOrder).lblTotBuy.Text = MWArr(tmpSrchIndex).TotBuyQty
                        CType(FrmChild, frmOrder).lblTotSell.Text = MWArr(tmpSrchIndex).TotSellQty

                        ' A zero quantity would divide by zero, so "0.00" is shown instead.
                        If MWArr(tmpSrchIndex).TotBuyQty > 0 Then
                            CType(FrmChild, frmOrder).lblBuyAvg.Text = Format(CDec(MWArr(tmpSrchIndex).TotBuyVal / (MWArr(tmpSrchIndex).TotBuyQty * 100 * MWArr(tmpSrchIndex).Multiplier)), "#####0.00")
                        Else
                            CType(FrmChild, frmOrder).lblBuyAvg.Text = "0.00"
                        End If
                        If MWArr(tmpSrchIndex).TotSellQty > 0 Then
                            CType(FrmChild, frmOrder).lblSellAvg.Text = Format(CDec(MWArr(tmpSrchIndex).TotSellVal / (MWArr(tmpSrchIndex).TotSellQty * 100 * MWArr(tmpSrchIndex).Multiplier)), "#####0.00")
                        Else
                            CType(FrmChild, frmOrder).lblSellAvg.Text = "0.00"
                        End If
                        ' The net position is the absolute quantity difference, the side, and the
                        ' price found from the value difference over the quantity difference.
                        ' Example: buy 10 at 12345, sell 4 at 12000, Multiplier 1 gives (123450 -
                        ' 48000) / (6 * 1 * 100) = 125.75, shown as "6 Buy @ Rs. 125.75". The
                        ' format "#####00.00" pads to at least two integer digits, so 5.5 becomes
                        ' "05.50".
                        If MWArr(tmpSrchIndex).TotBuyQty - MWArr(tmpSrchIndex).TotSellQty <> 0 Then
                            CType(FrmChild, frmOrder).lblNetPos.Text = Math.Abs(MWArr(tmpSrchIndex).TotBuyQty - MWArr(tmpSrchIndex).TotSellQty)
                            CType(FrmChild, frmOrder).lblNetPos.Text += IIf(MWArr(tmpSrchIndex).TotBuyQty - MWArr(tmpSrchIndex).TotSellQty > 0, " Buy", " Sell")
                            CType(FrmChild, frmOrder).lblNetPos.Text += " @ Rs. "
                            CType(FrmChild, frmOrder).lblNetPos.Text += Format(Math.Abs(CDec((MWArr(tmpSrchIndex).TotBuyVal - MWArr(tmpSrchIndex).TotSellVal) / ((MWArr(tmpSrchIndex).TotBuyQty - MWArr(tmpSrchIndex).TotSellQty) * MWArr(tmpSrchIndex).Multiplier * 100))), "#####00.00")
                        Else
                            ' The integer 0 is converted to the text "0" when a flat position is
                            ' shown.
                            CType(FrmChild, frmOrder).lblNetPos.Text = 0
                        End If
                        ' SetSnapQuote runs only after the labels are updated, and only when the
                        ' series was found.
                        CType(FrmChild, frmOrder).SetSnapQuote(tmpSeriesId)
                    End If
                End If
                CType(FrmChild, frmOrder).btnLimit.Enabled = True
            End If
        Next
    End Function
    ''' <summary>
    ''' Sends a series update to each child window that shows that series. A best-bid-offer window
    ''' requeries when its SeriesId matches. A spread window refreshes when either its buy leg or
    ''' its sell leg matches. An order window redraws its series line. Child windows are matched by
    ''' their Name string, so a form renamed at design time would stop getting updates.
    ''' </summary>
    Public Function UpdateBBOWnd(ByVal tmpSeriesId As Integer)
        For Each FrmChild As Form In Me.MdiChildren
            If FrmChild.Name = "frmMWBBO" Then
                If CType(FrmChild, frmMWBBO).SeriesId = tmpSeriesId Then
                    CType(FrmChild, frmMWBBO).QueryMWBBO_New()
                End If
            End If
            If FrmChild.Name = "frmMWBBOSpread" Then
                If CType(FrmChild, frmMWBBOSpread).BuySeriesId = tmpSeriesId Or CType(FrmChild, frmMWBBOSpread).SellSeriesId = tmpSeriesId Then
                    CType(FrmChild, frmMWBBOSpread).RefreshMWBBO()
                End If
            End If
            If FrmChild.Name = "frmOrder" Then
                If CType(FrmChild, frmOrder).FillSeriesId = tmpSeriesId Then
                    CType(FrmChild, frmOrder).RefreshSeriesLine()
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns True when a line in the headline file starts with NewsId, meaning the text before
    ''' the first "|". The file is PathStr joined with NEWSHDLNFileName. With no match the function
    ''' returns the Boolean default, False. Val turns a non-numeric first field into 0, so such a
    ''' line matches NewsId 0.
    ''' </summary>
    Public Function IsNewsExist(ByVal NewsId As Integer) As Boolean
        Dim tmpNewsId As Integer
        Dim tmpHdln As String
        Dim tmpStreamReaderFile As String
        Dim tmpStreamReader As IO.StreamReader

        tmpNewsId = 0
        tmpStreamReaderFile = PathStr & "\" & NEWSHDLNFileName

        ' An empty file is created first so that the StreamReader can always open a path, even
        ' before any headline has been saved.
        If My.Computer.FileSystem.FileExists(tmpStreamReaderFile) = False Then
            My.Computer.FileSystem.WriteAllText(tmpStreamReaderFile, "", False)
        End If
        tmpStreamReader = New IO.StreamReader(tmpStreamReaderFile)
        tmpHdln = tmpStreamReader.ReadLine
Level1:
        Do While Not tmpHdln Is Nothing
            Dim Pipeparts() As String = tmpHdln.Split("|")
            ' On the first match the GoTo skips the rest of the file but still reaches Close, so
            ' the reader is released on both paths.
            If Val(Pipeparts(0)) = NewsId Then
                IsNewsExist = True
                GoTo ExitProc1
            End If
            tmpHdln = tmpStreamReader.ReadLine
        Loop
ExitProc1:
        tmpStreamReader.Close()
    End Function

    ''' <summary>
    ''' Handles one queued packet per tick. The timer is turned off while the packet is read and
    ''' updated, so a slow UI update cannot let a second tick work on the same queue. It is turned
    ''' back on at the end whenever the queue was not empty. When fewer than RepPacketSize bytes are
    ''' queued, nothing is fetched and the bytes wait for a later tick.
    ''' </summary>
    Private Sub UMSFetchTimer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UMSFetchTimer1.Tick
        Dim ByteArr As Byte()
        Dim tmpByteArr As Byte() = New Byte(-1) {}
        Dim tmpDT As DateTime
        Dim tmpMTIn As Integer
        Dim bytLenPacket As Integer
        Dim tmpsql As String
        Dim strExchMsg As String
        Dim msgTitle As String
        Dim tmpStr As String
        Dim SurvIncrSeq As Integer
        Dim IsRetainedMsg As Boolean
        Dim iMWBBOIndex As Integer
        Dim AltDet As New AlertMainClass
        Dim AltSet As New AlertMainSettingsClass
        Dim AltQty As Long
        Dim AltPrice As Decimal
        Dim AltPer As Decimal
        Dim iAltSeriesId As Decimal
        Dim objAlertSeries As ArrayList
        Dim objAltSet As AlertSeriesClass

        Dim NewsId As Integer
        Dim NewsHdln As String
        Dim tmpStreamWriterFile As String
        Dim tmpStreamWriter As IO.StreamWriter
        Dim tmpMInStr As String
        Dim tmpSCode As String
        Dim iTemp As Integer
        Dim tmptickRecord As String
        Dim tmpSeriesId As Integer

        strExchMsg = ""
        IsRetainedMsg = False

        If PostUMSFetchArr1.CQ_Length > 0 Then
            UMSFetchTimer1.Enabled = False

            bytLenPacket = RepPacketSize

            If PostUMSFetchArr1.CQ_Length >= bytLenPacket Then

                ByteArr = PostUMSFetchArr1.CQ_Fetch(bytLenPacket, False)

                ' Two header layouts are handled. If the first four bytes hold 1600, the message
                ' type is in the next four bytes; otherwise the first four bytes are the type.
                If GetNumber(ByteArr, 0, 4) = 1600 Then
                    tmpMTIn = GetNumber(ByteArr, 4, 4)
                Else
                    tmpMTIn = GetNumber(ByteArr, 0, 4)
                End If

                If tmpMTIn = 1604 Then
                    ' Byte 129 equal to "D" sends the report to the SeriesDCArr and MWDCArr
                    ' lookups; any other value uses SeriesArr and MWArr. Both paths read the same
                    ' offsets: series id at 24, quantity at 32, raw price at 36, and side at 76.
                    If ByteArr(129) = Asc("D"c) Then
                        ' A 1604 report is RepPacketSize_New bytes long, so the remaining bytes
                        ' are taken off the queue here. This keeps the next fetch aligned to the
                        ' start of a packet, even though those extra bytes are not read.
                        tmpByteArr = PostUMSFetchArr1.CQ_Fetch(RepPacketSize_New - RepPacketSize, False)
                        Debug.Print("1604 ByteArr Len: " & ByteArr.Length.ToString)
                        Dim iSeriesDCId As Integer = GetNumber(ByteArr, 24, 4)
                        Dim iSeriesDCIndex As Integer = FindSeriesDCArrIndex(iSeriesDCId)

                        tmptickRecord = GetSeriesDCCode(GetNumber(ByteArr, 24, 4)).Trim + " "
                        tmptickRecord += GetNumber(ByteArr, 32, 4).ToString.Trim + " @"
                        ' The ticker price is the raw price divided by the series PriceDenom and
                        ' shown to four decimals. This scale differs from the divide-by-100 used
                        ' for averages in UpdateOrderWnd.
                        tmptickRecord += Format(CDbl(BitConverter.ToInt32(ByteArr, 36) / SeriesDCArr(iSeriesDCIndex).PriceDenom), "#0.0000")
                        ' Buy reports show in blue and all other sides in red. SelectAll then
                        ' right-aligns the whole ticker, the four spaces separate entries, and
                        ' ScrollToCaret keeps the newest entry in view.
                        rtbTicker_SE.SelectionColor = IIf(Encoding.UTF8.GetString(ByteArr, 76, 1) = "B", Color.Blue, Color.Red)
                        rtbTicker_SE.AppendText(tmptickRecord)
                        rtbTicker_SE.SelectAll()
                        rtbTicker_SE.SelectionAlignment = HorizontalAlignment.Right
                        rtbTicker_SE.AppendText("    ")
                        rtbTicker_SE.ScrollToCaret()
                        rtbTicker_SE.Refresh()

                        iTemp = FindSeriesDCId(GetNumber(ByteArr, 24, 4))
                        If Not iTemp < 0 Then
                            If Encoding.UTF8.GetString(ByteArr, 76, 1) = "B" Then
                                MWDCArr(iTemp).TotBuyQty += GetNumber(ByteArr, 32, 4)
                                ' The product is worked out in Long because quantity times raw
                                ' price times Multiplier can pass the Int32 range. For example,
                                ' 1000 times 5,000,000 is 5,000,000,000.
                                MWDCArr(iTemp).TotBuyVal += CLng(GetNumber(ByteArr, 32, 4)) * CLng(BitConverter.ToInt32(ByteArr, 36)) * Convert.ToInt64(MWDCArr(iTemp).Multiplier)
                            Else
                                MWDCArr(iTemp).TotSellQty += GetNumber(ByteArr, 32, 4)
                                MWDCArr(iTemp).TotSellVal += CLng(GetNumber(ByteArr, 32, 4)) * CLng(BitConverter.ToInt32(ByteArr, 36)) * Convert.ToInt64(MWDCArr(iTemp).Multiplier)
                            End If
                        End If
                        ' The beep plays only when the AlertBeepSound setting is on.
                        If AlertBeepSound = True Then aBeep(900, 250)
                    Else
                        tmpByteArr = PostUMSFetchArr1.CQ_Fetch(RepPacketSize_New - RepPacketSize, False)
                        Debug.Print("1604 ByteArr Len: " & ByteArr.Length.ToString)
                        Dim iSeriesId As Integer = GetNumber(ByteArr, 24, 4)
                        Dim iSeriesIndex As Integer = FindSeriesArrIndex(iSeriesId)

                        tmptickRecord = GetSeriesCode(GetNumber(ByteArr, 24, 4)).Trim + " "
                        tmptickRecord += GetNumber(ByteArr, 32, 4).ToString.Trim + " @"
                        tmptickRecord += Format(CDbl(BitConverter.ToInt32(ByteArr, 36) / SeriesArr(iSeriesIndex).PriceDenom), "#0.0000")
                        rtbTicker_SE.SelectionColor = IIf(Encoding.UTF8.GetString(ByteArr, 76, 1) = "B", Color.Blue, Color.Red)
                        rtbTicker_SE.AppendText(tmptickRecord)
                        rtbTicker_SE.SelectAll()
                        rtbTicker_SE.SelectionAlignment = HorizontalAlignment.Right
                        rtbTicker_SE.AppendText("    ")
                        rtbTicker_SE.ScrollToCaret()
                        rtbTicker_SE.Refresh()

                        ' A negative result means the series is not in MWArr, so no totals are
                        ' changed. UpdateOrderWnd is still called below, but it finds nothing to
                        ' refresh.
                        iTemp = FindSeriesId(GetNumber(ByteArr, 24, 4))
                        If Not iTemp < 0 Then
                            If Encoding.UTF8.GetString(ByteArr, 76, 1) = "B" Then
                                MWArr(iTemp).TotBuyQty += GetNumber(ByteArr, 32, 4)
                                MWArr(iTemp).TotBuyVal += CLng(GetNumber(ByteArr, 32, 4)) * CLng(BitConverter.ToInt32(ByteArr, 36)) * Convert.ToInt64(MWArr(iTemp).Multiplier)
                            Else
                                MWArr(iTemp).TotSellQty += GetNumber(ByteArr, 32, 4)
                                MWArr(iTemp).TotSellVal += CLng(GetNumber(ByteArr, 32, 4)) * CLng(BitConverter.ToInt32(ByteArr, 36)) * Convert.ToInt64(MWArr(iTemp).Multiplier)
                            End If
                        End If

                        ' The order windows are refreshed only after the totals are updated,
                        ' because UpdateOrderWnd reads those totals.
                        UpdateOrderWnd(GetNumber(ByteArr, 24, 4))

                        ' ReadSettings must run before AltDet(0) is read, so that the entry at
                        ' index 0 comes from the settings just loaded.
                        AltSet.ReadSettings()
                        AltDet = CType(AltSet.AltDet(0), AlertMainClass)

                        If AlertBeepSound = True Then aBeep(900, 250)
                    End If
                End If

                'setting message to specific text window and caption variable.
                If strExchMsg.Length > 0 Then
                    ' Retained messages are added at the top of txtExchMsg. Other messages are
                    ' added at the top of txtEventLog and also written to the event log file. Both
                    ' boxes show the newest entry first, as time|title|text.
                    If IsRetainedMsg = True Then
                        txtExchMsg.Text = GetCorrTime() & "|" & msgTitle & "|" & strExchMsg & vbCrLf + txtExchMsg.Text
                    Else
                        txtEventLog.Text = GetCorrTime() & "|" & msgTitle & "|" & strExchMsg & vbCrLf + txtEventLog.Text
                        WriteToEvenLogFile(Utility.GetCorrTime & "|" & msgTitle & "|" & strExchMsg)
                    End If
                End If
            End If
            UMSFetchTimer1.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Loads the alert settings, copies the shared AltSetFlag into the entry at index 0, and saves
    ''' that entry back with SetElement. Other entries are left unchanged.
    ''' </summary>
    Public Function SetAltSettingFlag()
        Dim AltDet As New AlertMainClass
        Dim AltSet As New AlertMainSettingsClass
        AltSet.ReadSettings()
        AltDet = CType(AltSet.AltDet(0), AlertMainClass)
        AltDet.AltSetFlag = AltSetFlag
        AltSet.SetElement(AltDet)
    End Function


#Region "For Spread Book selection"
    ''' <summary>
    ''' The form is made an MDI child before Show so that it opens inside this window. WindowState
    ''' is set after Show, so a window that was minimized before comes back at normal size.
    ''' </summary>
    Private Sub SpreadOrderBookPendingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpreadOrderBookPendingToolStripMenuItem.Click
        frmPendingSpreadOrders.MdiParent = Me
        frmPendingSpreadOrders.BringToFront()
        frmPendingSpreadOrders.Dock = DockStyle.None
        frmPendingSpreadOrders.StartPosition = FormStartPosition.CenterScreen
        frmPendingSpreadOrders.Show()
        frmPendingSpreadOrders.WindowState = FormWindowState.Normal
    End Sub
    Private Sub SpreadTradeBookToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpreadTradeBookToolStripMenuItem.Click
        frmTradeSpreadBook.MdiParent = Me
        frmTradeSpreadBook.BringToFront()
        frmTradeSpreadBook.Dock = DockStyle.None
        frmTradeSpreadBook.StartPosition = FormStartPosition.CenterScreen
        frmTradeSpreadBook.Show()
        frmTradeSpreadBook.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' The same steps as the other book windows, except that this window opens maximized.
    ''' </summary>
    Private Sub ImportantLinksToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportantLinksToolStripMenuItem.Click
        frmImportantLinks.MdiParent = Me
        frmImportantLinks.BringToFront()
        frmImportantLinks.Dock = DockStyle.None
        frmImportantLinks.StartPosition = FormStartPosition.CenterScreen
        frmImportantLinks.Show()
        frmImportantLinks.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub DailyMTMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DailyMTMToolStripMenuItem_old.Click

    End Sub
    ''' <summary>
    ''' Creates a new MyMsgBox each call instead of using a default instance, so several messages
    ''' can be open at the same time. PictureBox1 is moved to the back so that the background
    ''' picture does not cover the new child.
    ''' </summary>
    Private Sub OpenMyMsgBox(ByVal TitleStr As String, ByVal MsgStr As String)
        Dim MDIChildMsgBox As New MyMsgBox
        MDIChildMsgBox.TitleStr = TitleStr
        MDIChildMsgBox.MsgStr = MsgStr
        MDIChildMsgBox.MdiParent = Me
        PictureBox1.SendToBack()
        MDIChildMsgBox.BringToFront()
        MDIChildMsgBox.Dock = DockStyle.None
        MDIChildMsgBox.StartPosition = FormStartPosition.CenterScreen
        MDIChildMsgBox.TopMost = True
        MDIChildMsgBox.Show()
        MDIChildMsgBox.WindowState = FormWindowState.Normal
    End Sub
#End Region

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    ''' <summary>
    ''' The second menu entry reuses the handler of the first, so both open the same default form in
    ''' the same way.
    ''' </summary>
    Private Sub SpreadOrderBookPendingToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpreadOrderBookPendingToolStripMenuItem1.Click
        SpreadOrderBookPendingToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub TradeBookToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TradeBookToolStripMenuItem.Click
        TradeToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub SpreadTradeBookToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpreadTradeBookToolStripMenuItem1.Click
        SpreadTradeBookToolStripMenuItem_Click(sender, e)
    End Sub

    Private Sub TempTCP_OnDataArrival(ByVal NoBytes As Integer, ByVal QLen As Integer) Handles TempTCP.OnDataArrival
        Dim TempArr As Byte() = New Byte(-1) {}
        ' Fewer than 131 queued bytes do not hold the whole reply (the port ends at offset 131).
        ' The handler returns and waits for the next arrival.
        If QLen < 131 Then Exit Sub
        Dim TempFetch As Integer
        Dim ErrCode As Integer
        Dim ErrMsg As String
        TempFetch = TempTCP.FetchData(TempArr, 0)
        ' The error code is read little-endian from offset 8. The message is the 100 bytes at
        ' offset 12, with NUL padding changed to spaces and trimmed.
        ErrCode = Utility.GetNumberLE(TempArr, 8, 4)
        ErrMsg = Encoding.UTF8.GetString(TempArr, 12, 100).Replace(Chr(0), " "c).Trim
        If ErrCode <> 0 Then
            ' MsgBox with only an OK button returns Ok when closed, so a failure always ends with
            ' frmDefaultTagSet opened. The socket is left open on this path.
            If MsgBox("Connection to CTS Failed...." & ErrMsg & vbCrLf, MsgBoxStyle.Critical) = MsgBoxResult.Ok Then
                frmDefaultTagSet.MdiParent = Me
                PictureBox1.SendToBack()
                frmDefaultTagSet.BringToFront()
                frmDefaultTagSet.Dock = DockStyle.None
                frmDefaultTagSet.StartPosition = FormStartPosition.CenterScreen
                frmDefaultTagSet.Show()
                frmDefaultTagSet.WindowState = FormWindowState.Normal
            End If
            Exit Sub
        Else
            ' The single port is copied into all three PortArr slots. The 15-byte IP at offset 112
            ' goes into the production fields or the test fields, depending on ServerType.
            PortArr(0) = Utility.GetNumberLE(TempArr, 127, 4)
            PortArr(1) = PortArr(0)
            PortArr(2) = PortArr(0)
            If ServerType = eCurrEvnt.PRODUCTION_SERVER Then
                LAN_IP = Encoding.UTF8.GetString(TempArr, 112, 15).Replace(Chr(0), " "c).Trim
                LAN_IP_Port = PortArr(0).ToString
            Else
                TLAN_IP = Encoding.UTF8.GetString(TempArr, 112, 15).Replace(Chr(0), " "c).Trim
                TLAN_IP_Port = PortArr(0).ToString
            End If
            ' The socket is stopped, disconnected and disposed before PortAllocationFlag is set,
            ' so the flag is only seen as True once the socket is closed.
            TempTCP.StopReceive()
            TempTCP.DisConnect()
            TempTCP.Dispose()

            PortAllocationFlag = True
        End If
    End Sub


    Private Sub OptExeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptExeToolStripMenuItem.Click
        frmOptionExercise.MdiParent = Me
        PictureBox1.SendToBack()
        frmOptionExercise.BringToFront()
        frmOptionExercise.Dock = DockStyle.None
        frmOptionExercise.StartPosition = FormStartPosition.CenterScreen
        frmOptionExercise.Show()
        frmOptionExercise.WindowState = FormWindowState.Normal
    End Sub

    Private Sub AssOptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssOptToolStripMenuItem.Click
        frmAssignedOptions.MdiParent = Me
        PictureBox1.SendToBack()
        frmAssignedOptions.BringToFront()
        frmAssignedOptions.Dock = DockStyle.None
        frmAssignedOptions.StartPosition = FormStartPosition.CenterScreen
        frmAssignedOptions.Show()
        frmAssignedOptions.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Opens the pending orders report for viewing only. The change and remove buttons are hidden,
    ''' and Print is shown and moved to the top-left corner. The Clientwise and Serieswise flags are
    ''' set before Show, so the form already has them when it loads.
    ''' </summary>
    Private Sub MnuRepPendOrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepPendOrd.Click
        frmPendingOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmPendingOrders.BringToFront()
        frmPendingOrders.Dock = DockStyle.None
        frmPendingOrders.btnChange.Visible = False
        frmPendingOrders.btnRemove.Visible = False
        frmPendingOrders.btnRemoveAll.Visible = False
        frmPendingOrders.BtnPrint.Visible = True
        frmPendingOrders.BtnPrint.Location = New Point(7, 6)
        frmPendingOrders.Serieswise = False
        frmPendingOrders.Clientwise = True
        frmPendingOrders.StartPosition = FormStartPosition.CenterScreen
        frmPendingOrders.Show()
        frmPendingOrders.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' The same view-only setup as the pending orders report: the change, resubmit and select-all
    ''' buttons are hidden, Print is shown at the top-left, and the client-wise view is selected.
    ''' </summary>
    Private Sub MnuRepPendInstOrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepPendInstOrd.Click
        frmPendingInstOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmPendingInstOrders.BringToFront()
        frmPendingInstOrders.Dock = DockStyle.None
        frmPendingInstOrders.BtnChange.Visible = False
        frmPendingInstOrders.btnResubmit.Visible = False
        frmPendingInstOrders.btnSelectAll.Visible = False
        frmPendingInstOrders.BtnPrint.Visible = True
        frmPendingInstOrders.BtnPrint.Location = New Point(7, 6)
        frmPendingInstOrders.Serieswise = False
        frmPendingInstOrders.Clientwise = True
        frmPendingInstOrders.StartPosition = FormStartPosition.CenterScreen
        frmPendingInstOrders.Show()
        frmPendingInstOrders.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' For returned orders, resubmit and select-all are hidden, so the window can only be viewed
    ''' and printed.
    ''' </summary>
    Private Sub MnuRepRetOrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepRetOrd.Click
        frmReturnedOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmReturnedOrders.BringToFront()
        frmReturnedOrders.Dock = DockStyle.None
        frmReturnedOrders.btnResubmit.Visible = False
        frmReturnedOrders.btnSelectAll.Visible = False
        frmReturnedOrders.Serieswise = False
        frmReturnedOrders.Clientwise = True
        frmReturnedOrders.BtnPrint.Visible = True
        frmReturnedOrders.BtnPrint.Location = New Point(7, 6)
        frmReturnedOrders.StartPosition = FormStartPosition.CenterScreen
        frmReturnedOrders.Show()
        frmReturnedOrders.WindowState = FormWindowState.Normal
    End Sub

    Private Sub MnuRepRetInstOrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepRetInstOrd.Click
        frmReturnedInstOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmReturnedInstOrders.BringToFront()
        frmReturnedInstOrders.Dock = DockStyle.None
        frmReturnedInstOrders.btnResubmit.Visible = False
        frmReturnedInstOrders.btnSelectAll.Visible = False
        frmReturnedInstOrders.BtnPrint.Visible = True
        frmReturnedInstOrders.BtnPrint.Location = New Point(7, 6)
        frmReturnedInstOrders.Clientwise = True
        frmReturnedInstOrders.Serieswise = False
        frmReturnedInstOrders.StartPosition = FormStartPosition.CenterScreen
        frmReturnedInstOrders.Show()
        frmReturnedInstOrders.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Unlike the other reports, this one shows Print but does not move it, so the button keeps its
    ''' designer position.
    ''' </summary>
    Private Sub MnuRepTradeBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepTradeBook.Click

        frmTradeBook.MdiParent = Me
        PictureBox1.SendToBack()
        frmTradeBook.BringToFront()
        frmTradeBook.Dock = DockStyle.None
        frmTradeBook.Serieswise = False
        frmTradeBook.Clientwise = True
        frmTradeBook.BtnPrint.Visible = True
        frmTradeBook.StartPosition = FormStartPosition.CenterScreen
        frmTradeBook.Show()
        frmTradeBook.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' The position transfer report hides Remove and shows Print at the top-left, and the
    ''' client-wise view is selected.
    ''' </summary>
    Private Sub MnuRepPositionTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepPositionTransfer.Click
        frmSubPosXfer.MdiParent = Me
        PictureBox1.SendToBack()
        frmSubPosXfer.BringToFront()
        frmSubPosXfer.Dock = DockStyle.None
        frmSubPosXfer.Clientwise = True
        frmSubPosXfer.Serieswise = False
        frmSubPosXfer.btnRemove.Visible = False
        frmSubPosXfer.BtnPrint.Visible = True
        frmSubPosXfer.BtnPrint.Location = New Point(7, 6)
        frmSubPosXfer.StartPosition = FormStartPosition.CenterScreen
        frmSubPosXfer.Show()
        frmSubPosXfer.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Both view flags are False and Print is hidden here, unlike the client-wise reports above.
    ''' </summary>
    Private Sub PrepareSubmitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrepareSubmitToolStripMenuItem.Click
        frmErrTradeBook_New.MdiParent = Me
        PictureBox1.SendToBack()
        frmErrTradeBook_New.BringToFront()
        frmErrTradeBook_New.Dock = DockStyle.None
        frmErrTradeBook_New.Serieswise = False
        frmErrTradeBook_New.Clientwise = False
        frmErrTradeBook_New.BtnPrint.Visible = False
        frmErrTradeBook_New.StartPosition = FormStartPosition.CenterScreen
        frmErrTradeBook_New.Show()
        frmErrTradeBook_New.WindowState = FormWindowState.Normal

    End Sub
    ''' <summary>
    ''' Only the Print button is changed here; the view flags of this form are left as they were.
    ''' </summary>
    Private Sub PrepareSubmitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrepareSubmitToolStripMenuItem1.Click
        frmNErrClientwisePosition_New.MdiParent = Me
        PictureBox1.SendToBack()
        frmNErrClientwisePosition_New.BringToFront()
        frmNErrClientwisePosition_New.Dock = DockStyle.None
        frmNErrClientwisePosition_New.BtnPrint.Visible = False
        frmNErrClientwisePosition_New.StartPosition = FormStartPosition.CenterScreen
        frmNErrClientwisePosition_New.Show()
        frmNErrClientwisePosition_New.WindowState = FormWindowState.Normal
    End Sub

End Class
