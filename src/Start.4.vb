' Drains a queue of raw bytes received from the exchange one packet per timer tick and reacts to
' each packet by its command code. The handler reads the 8-byte header, works out how long the
' whole packet is, and waits for a later tick until that many bytes are queued. It then decodes
' fixed-offset fields and, depending on the code, updates trader or series status, appends lines
' to the trade and news files, returns pending orders and re-reads the order files, or shows a
' message box. Any text built along the way is finally prepended to the exchange-message box
' (news) or to the event log box and event log file. The timer is switched off while a packet is
' handled and switched back on afterwards.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Excel
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Excel.ExcelImporter
Imports System.IO.Compression

Partial Public Class Start
    Inherits Form

    Private Sub UMSFetchTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UMSFetchTimer.Tick
        Dim CmdCode, ReplyLen As Integer
        Dim ReplyArr() As Byte
        Dim PrnStr, RowMsgType, IndexStr As String
        Dim IsNews As Boolean
        Dim FileStr As String
        Dim ArrElement As Integer

        Dim Alert As New Utility.AlertMainClass
        Dim AlertSettings As New Utility.AlertMainSettingsClass

        ' Starting from an empty string makes the cases that append to PrnStr begin cleanly, and
        ' leaves codes with no matching case with nothing to log at the end.
        PrnStr = ""
        IsNews = False

        ' An empty queue does nothing, and the timer stays enabled.
        If PostUMSFetchArr.CQ_Length > 0 Then
            ' The timer is disabled while a packet is handled. MsgBox and the message boxes below
            ' stay open until dismissed, and this keeps a further tick from starting a second
            ' packet meanwhile.
            UMSFetchTimer.Enabled = False
            ' Only the 8-byte header is read here, with True as the second argument. The full
            ' packet is fetched again below with False and parsed from offset 0 again, so this
            ' read is relied on to leave the bytes in the queue.
            ReplyArr = PostUMSFetchArr.CQ_Fetch(8, True)
            ' The first 4-byte number of the header decides the expected packet length below.
            CmdCode = Utility.GetNumber(ReplyArr, 0, 4)
            ' The ranges are tested in order, so 1600–1800 must stay ahead of 1500–1999. If it
            ' moved below, those broadcasts would be sized at 700 instead of 512. For example,
            ' 1604 gives 512 (then replaced below), 1501 and 4501 give 700, and the requests
            ' (2001, 1001, 4001), all built by GetSendArr or GetSendArr_New, give ReqPacketSize.
            If ((CmdCode >= 1600 And CmdCode <= 1800) Or (CmdCode >= 1100 And CmdCode <= 1199) Or (CmdCode >= 1300 And CmdCode <= 1399)) Then 'For broadcast area by cashier
                ReplyLen = 512
            ElseIf ((CmdCode >= 1500 And CmdCode <= 1999) Or (CmdCode >= 2500 And CmdCode <= 2999) Or (CmdCode >= 3500 And CmdCode <= 3999) Or (CmdCode >= 4500 And CmdCode <= 4999)) Then 'For user response packets
                ReplyLen = 700
            ElseIf ((CmdCode >= 2001 And CmdCode <= 2003) Or (CmdCode >= 2030 And CmdCode <= 2032)) Then 'Limit Order
                ' Limit and stop-loss order requests (2001–2003, 2030–2032) are sized at 300
                ' bytes. For example, 2002 gives 300.
                ReplyLen = 300
            ElseIf CmdCode < 1000 Then
                ' A message that starts with its own length, as compSpreadMon posts them.
                ReplyLen = CmdCode + 4
            Else
                ' Codes in none of the ranges, such as 1001 or 3000, use ReqPacketSize.
                ReplyLen = ReqPacketSize
            End If

            ' If the second 4-byte field is 1604, the length is replaced whatever the first branch
            ' chose. For example, a header of 1600 followed by 1604 first gets 512 and then
            ' RepPacketSize_New.
            If (CmdCode >= 1600) And (Utility.GetNumber(ReplyArr, 4, 4) = 1604) Then
                ReplyLen = RepPacketSize_New
            End If

            ' If fewer bytes are queued than the expected length, nothing is consumed and the
            ' packet is tried again on a later tick.
            If PostUMSFetchArr.CQ_Length >= ReplyLen Then
                ReplyArr = PostUMSFetchArr.CQ_Fetch(ReplyLen, False)
                ' A leading 1600 wraps another message, so the code to dispatch on is the second
                ' 4-byte field (e.g. 1601, 1604). Other packets carry their code at offset 0.
                If Utility.GetNumber(ReplyArr, 0, 4) = 1600 Then
                    CmdCode = Utility.GetNumber(ReplyArr, 4, 4)
                Else
                    CmdCode = Utility.GetNumber(ReplyArr, 0, 4)
                End If

                ' Codes with no case here leave PrnStr empty, so the packet is consumed with no
                ' effect. Requests sent by this program are tagged "O" and exchange replies "I" in
                ' the log line.
                Select Case CmdCode
                    Case 1001
                        RowMsgType = "O"
                        PrnStr = "Logon Request Sent !"
                    Case 1501
                        RowMsgType = "I"
                        ' Reply text is the 150 bytes starting at offset 63, trimmed of
                        ' surrounding blanks.
                        PrnStr = "LogOn Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim
                    Case 1002
                        RowMsgType = "O"
                        PrnStr = "Logoff Request Sent !"
                    Case 1502
                        RowMsgType = "I"
                        PrnStr = "LogOff Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim
                    Case 1003
                        RowMsgType = "O"
                        PrnStr = "Change Password Request Sent !"
                    Case 1103
                        RowMsgType = "I"
                        ' This reply keeps its text in 40 bytes at offset 12, not at 63 like the
                        ' other replies.
                        PrnStr = "Change Password Request Reply: " & Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 12, 40))
                    Case 2001
                        RowMsgType = "O"
                        PrnStr = "Add Limit Order Request Sent !"
                    Case 2501
                        RowMsgType = "I"
                        ' OrderInfoString is a shared field appended as it stands when the reply
                        ' is handled.
                        PrnStr = "Add Limit Order Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim & " " & OrderInfoString
                    Case 2002
                        RowMsgType = "O"
                        PrnStr = "Modify Limit Order Request Sent !"
                    Case 2502
                        RowMsgType = "I"
                        ' The modify replies read the order id at offset 234, while the delete
                        ' replies use 238.
                        PrnStr = "Modify Limit Order Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim & " OrderId: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 234, 25).Trim
                    Case 2003
                        RowMsgType = "O"
                        PrnStr = "Delete Limit Order Request Sent !"
                    Case 2503
                        RowMsgType = "I"
                        ' The order id here is read at offset 238, unlike the modify reply at 234.
                        PrnStr = "Delete Limit Order Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim & " OrderId: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 238, 25).Trim
                    Case 2030
                        RowMsgType = "O"
                        PrnStr = "Add Stoploss Order Request Sent !"
                    Case 2530
                        RowMsgType = "I"
                        PrnStr = "Add Stoploss Order Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim & " " & OrderInfoString
                    Case 2031
                        RowMsgType = "O"
                        PrnStr = "Modify Stoploss Order Request Sent !"
                    Case 2531
                        RowMsgType = "I"
                        PrnStr = "Modify Stoploss Order Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim & " OrderId: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 234, 25).Trim
                    Case 2032
                        RowMsgType = "O"
                        PrnStr = "Delete Stoploss Order Request Sent !"
                    Case 2532
                        RowMsgType = "I"
                        PrnStr = "Delete Stoploss Order Request Reply: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 63, 150).Trim & " OrderId: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 238, 25).Trim

                    ' A forced logout tears the session down in a set order. First the status and
                    ' title are reset and the layout is saved while the child windows are still
                    ' open. Then the children are closed, menus disabled, the message bridge
                    ' stopped and disconnected, and the status strip reset.
                    Case 1601
                        RowMsgType = "I"
                        IsNews = False
                        PrnStr = "You have been logged out from the System"
                        ' MsgBox blocks until the user dismisses it, so the session is torn down
                        ' only after that.
                        MsgBox(PrnStr, MsgBoxStyle.Critical, "Forced Logout")
                        LogOnStatus = eLogOnStatus.LOGGED_OUT
                        TraderStatus = "N"
                        UpdtTraderStatus()
                        Me.Text = "Trader Workstation ver. " & VersionId & BetaStr
                        Utility.ChangeLogOnStat(True)
                        SaveLayoutToFile()
                        For Each ChildForm As Form In Me.MdiChildren
                            ChildForm.Close()
                        Next
                        SetMenuOption(False)
                        DownloadFlag = False
                        TheKey = 0
                        NIML_MsgBridge.StopMsgBridge()
                        NIML_MsgBridge.DisConnectAll()
                        ConnStatus = eConnStatus.NO_STATUS
                        UpdtConnStatus()
                        tsslSession.Text = "N/A"
                        tsslTime.Text = "00:00"
                        DefaultSToolStripMenuItem.Enabled = True

                    Case 1602
                        ' Series id is at 24, killed quantity at 28 and order id in the 25 bytes
                        ' at 32. Byte 57 equal to "L" picks the limit wording; any other byte
                        ' gives the market wording. RowMsgType is not set in this case, so the log
                        ' line gets an empty type field.
                        Dim PrnQty As Integer = Utility.GetNumber(ReplyArr, 28, 4)
                        Dim PrnOrderId As String = System.Text.Encoding.UTF8.GetString(ReplyArr, 32, 25).Trim
                        Dim SeriesCode As String = Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, 24, 4))
                        If Chr(ReplyArr(57)).Equals("L"c) Then
                            PrnStr = "IOC (Limit) Order " & PrnOrderId & " of " & SeriesCode & " for : " & vbCrLf & _
                            "Qty of " & PrnQty.ToString() & " got killed !"
                        Else
                            PrnStr = "IOC (Market) Order " & PrnOrderId & " of " & SeriesCode & " for : " & vbCrLf & _
                            "Qty of " & PrnQty.ToString() & " got killed !"
                        End If
                        OpenMyMsgBox("SELDAREX", PrnStr)

                    Case 1603
                        Dim PrnQty As Integer = Utility.GetNumber(ReplyArr, 32, 4)
                        Dim PrnPrice As Integer = Utility.GetNumber(ReplyArr, 28, 4)
                        Dim PrnOrderId As String = Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 16))
                        ' The price is an integer in hundredths. For example, 12345 is shown as
                        ' 123.45.
                        PrnStr = "Market Order for : " & vbCrLf & "Qty of " & PrnQty.ToString() & " got converted to Limit Order @ " & Format(PrnPrice / 100, "#######0.00") & vbCrLf
                        PrnStr = PrnStr & "OrderId : " & PrnOrderId
                        OpenMyMsgBox("SELDAREX", PrnStr)

                    Case 1604
                        ' Byte 129 equal to "D" takes the DC branch. That branch uses DC series
                        ' codes, a fixed divisor of 100 for the price, the DC trade file with an
                        ' extra participant code field, and the DC pending-order file. Any other
                        ' byte takes the base branch below.
                        If ReplyArr(129) = &H44 Then 'D or else B for Base msg, new packet
                            RowMsgType = "I"
                            Dim Buy_Sell_Flag As String
                            Buy_Sell_Flag = System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) 'O-Own, C-Client

                            PrnStr = PrnStr & "TRADE EXECUTED: " 'SELDAREX:04-10-2010
                            PrnStr = PrnStr & Utility.GetSeriesDCCode(Utility.GetNumber(ReplyArr, 24, 4)).Trim & ", " 'SELDAREX:04-10-2010
                            ' Quantity is read with Utility.GetNumber but the price with
                            ' BitConverter.ToInt32, which uses the machine's byte order. For
                            ' example, a raw price of 250075 prints as 2500.75.
                            PrnStr = PrnStr & Utility.GetNumber(ReplyArr, 32, 4).ToString & " @" & Format(BitConverter.ToInt32(ReplyArr, 36) / 100, "#0.00") & ", " 'SELDAREX:04-10-2010
                            ' A flag of "O" at offset 78 shows OWN. Otherwise the zero-terminated
                            ' client code in the 12 bytes at 56 is shown. Offset 76 equal to "B"
                            ' gives BOUGHT; anything else gives SOLD.
                            PrnStr = PrnStr & IIf(Buy_Sell_Flag = "O", "OWN", Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 56, 12))) & "-" & System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) & ", " & _
                            IIf(System.Text.Encoding.UTF8.GetString(ReplyArr, 76, 1) = "B", "BOUGHT", "SOLD") 'SELDAREX:04-10-2010

                            ' One pipe-delimited trade line is built, ending in CRLF. The price is
                            ' written as the raw integer, not divided.
                            FileStr = Utility.GetNumber(ReplyArr, 24, 4).ToString.Trim & "|" 'Series Id
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 79, 25).ToString.Trim & "|" 'OrderId
                            FileStr = FileStr & Utility.GetNumber(ReplyArr, 32, 4).ToString.Trim & "|" 'Traded Qty
                            FileStr = FileStr & BitConverter.ToInt32(ReplyArr, 36).ToString.Trim & "|0|"  'CPRemark in TradeFile
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 104, 25).ToString.Trim & "|" 'Broker Number in TradeFile
                            ' Mid takes characters 12 to 19 for the time fields and characters 1
                            ' to 10 for the date field. Both positions depend on the layout of the
                            ' string GetTimeStr returns.
                            FileStr = FileStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False), 12, 8) & "|" 'Order Time
                            FileStr = FileStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False), 12, 8) & "|" 'Time Stamp
                            FileStr = FileStr & IIf(Buy_Sell_Flag = "O", "OWN", Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 56, 12))) & "|" 'Client Id in TradeFile
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) & "|" 'Buy Sell Flag
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 76, 1) & "|" 'Open Close Flag
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 77, 1) & "||" 'InstFlag, OldNewFlag
                            FileStr = FileStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False), 1, 10) & "|" 'Last Date
                            ' Only the DC line has this last field, the 4-byte number at offset
                            ' 130.
                            FileStr = FileStr & Utility.GetNumber(ReplyArr, 130, 4).ToString.Trim 'Participant Code
                            FileStr = FileStr & vbCrLf
                            ' WriteAllText with append True adds the line to the end of the file
                            ' and creates the file if it is absent.
                            My.Computer.FileSystem.WriteAllText(PathStr & "\" & TradeFileDCName, FileStr, True)

                            ' The 25-byte field at 104 and the traded quantity are passed so the
                            ' matching pending DC order is reduced or removed.
                            DelPendDCOrdFromFile(System.Text.Encoding.UTF8.GetString(ReplyArr, 104, 25).Trim, Val(Utility.GetNumber(ReplyArr, 32, 4)))

                            ' The trade slip is printed only while ToolStripButton1 is checked.
                            ' The print form receives the whole packet.
                            If ToolStripButton1.Checked Then '32 2009-Sep-25
                                frmTradePrint.ReplyArr = ReplyArr
                                frmTradePrint.PrintTrade()
                            End If
                            ' The files are re-read after the append and the pending-order update,
                            ' so the views show the new trade and the changed pending orders.
                            ReReadTradeDCFile()
                            ReReadPendDCOrdFile()
                        Else
                            RowMsgType = "I"
                            Dim SeriesId As Integer = Utility.GetNumber(ReplyArr, 24, 4)
                            ' The series index is needed for its PriceDenom, which scales the
                            ' price in the base branch.
                            Dim SeriesIdx As Integer = Utility.FindSeriesArrIndex(SeriesId) 'SELDAREX:17-10-2010
                            Dim Buy_Sell_Flag As String
                            Buy_Sell_Flag = System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) 'O-Own, C-Client

                            PrnStr = PrnStr & "TRADE EXECUTED: " 'SELDAREX:04-10-2010
                            PrnStr = PrnStr & Utility.GetSeriesCode(Utility.GetNumber(ReplyArr, 24, 4)).Trim & ", " 'SELDAREX:04-10-2010
                            ' The price is divided by the series' PriceDenom and shown with four
                            ' decimals. For example, raw 12345 with PriceDenom 10000 prints as
                            ' 1.2345.
                            PrnStr = PrnStr & Utility.GetNumber(ReplyArr, 32, 4).ToString & " @" & Format(BitConverter.ToInt32(ReplyArr, 36) / CDbl(SeriesArr(SeriesIdx).PriceDenom), "#0.0000") & ", " 'SELDAREX:04-10-2010 ,SELDAREX:17-10-2010
                            PrnStr = PrnStr & IIf(Buy_Sell_Flag = "O", "OWN", Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 56, 12))) & "-" & System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) & ", " & _
                            IIf(System.Text.Encoding.UTF8.GetString(ReplyArr, 76, 1) = "B", "BOUGHT", "SOLD") 'SELDAREX:04-10-2010

                            FileStr = Utility.GetNumber(ReplyArr, 24, 4).ToString.Trim & "|" 'Series Id
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 79, 25).ToString.Trim & "|" 'OrderId
                            FileStr = FileStr & Utility.GetNumber(ReplyArr, 32, 4).ToString.Trim & "|" 'Traded Qty
                            FileStr = FileStr & BitConverter.ToInt32(ReplyArr, 36).ToString.Trim & "|0|"  'CPRemark in TradeFile
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 104, 25).ToString.Trim & "|" 'Broker Number in TradeFile
                            FileStr = FileStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False), 12, 8) & "|" 'Order Time
                            FileStr = FileStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False), 12, 8) & "|" 'Time Stamp
                            FileStr = FileStr & IIf(Buy_Sell_Flag = "O", "OWN", Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 56, 12))) & "|" 'Client Id in TradeFile
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 1) & "|" 'Buy Sell Flag
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 76, 1) & "|" 'Open Close Flag
                            FileStr = FileStr & System.Text.Encoding.UTF8.GetString(ReplyArr, 77, 1) & "||" 'InstFlag, OldNewFlag
                            ' The base trade line ends with the date and has no participant code
                            ' field.
                            FileStr = FileStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False), 1, 10) & vbCrLf 'Last Date
                            My.Computer.FileSystem.WriteAllText(PathStr & "\" & TradeFileName, FileStr, True)

                            ' This uses the base pending-order file, unlike DelPendDCOrdFromFile
                            ' in the DC branch.
                            DelPendOrdFromFile(System.Text.Encoding.UTF8.GetString(ReplyArr, 104, 25).Trim, Val(Utility.GetNumber(ReplyArr, 32, 4)))

                            If ToolStripButton1.Checked Then '32 2009-Sep-25
                                frmTradePrint.ReplyArr = ReplyArr
                                frmTradePrint.PrintTrade()
                            End If
                            ReReadTradeFile()
                            ReReadPendOrdFile()
                        End If
                    ' A value of 2 at offset 24 means suspension ("S"); any other value means
                    ' square-off mode ("Q"). In both cases every pending order is returned with
                    ' reason Traderstatus. Both order files are re-read before the message is
                    ' shown.
                    Case 1607
                        RowMsgType = "I"
                        If Utility.GetNumber(ReplyArr, 24, 4) = 2 Then
                            TraderStatus = "S"
                            UpdtTraderStatus()
                            PrnStr = "Your TM is put under suspension - "
                            PrnStr = PrnStr & "Your Orders, if any, have been returned."
                        Else
                            TraderStatus = "Q"
                            UpdtTraderStatus()
                            PrnStr = "Your TM is put under square off mode - "
                            PrnStr = PrnStr & "Your Orders, if any, have been returned."
                        End If
                        UpdateAllPendOrders(eReturnReason.Traderstatus)
                        ReReadPendOrdFile()
                        ReReadRetPendOrdFile()
                        OpenMyMsgBox("Member Action....", PrnStr)

                        '************ PVCS No - 10 *************
                    Case 1608
                        Dim TmpMemberCd, TmpClientCd As String
                        ' The packet applies to this user only when both the 7-byte trader code at
                        ' 15 and the member code at 8 match. A different trader of the same member
                        ' is only logged. A different member leaves PrnStr empty, so nothing is
                        ' logged. RowMsgType is not set here.
                        TmpMemberCd = Utility.GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, 8, 7)) 'Member code of member who is suspending
                        TmpClientCd = Utility.GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, 15, 7)) 'TM code who is suspended

                        If ((TmpClientCd.Trim = TraderCd) And (TmpMemberCd.Trim = MemberCd)) Then
                            TraderStatus = "S"
                            UpdtTraderStatus()
                            UpdateAllPendOrders(eReturnReason.Traderstatus)
                            ReReadPendOrdFile()
                            ReReadRetPendOrdFile()
                            PrnStr = "Your Status changed to Suspended - "
                            ' The suspension reason is the zero-terminated text in the 40 bytes at
                            ' offset 24.
                            PrnStr = PrnStr & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 24, 40)) & vbCrLf
                            PrnStr = PrnStr & "Your Orders, if any, have been returned."
                            OpenMyMsgBox("Trader Suspension....", PrnStr)
                        ElseIf ((TmpClientCd.Trim <> TraderCd) And (TmpMemberCd.Trim = MemberCd)) Then
                            PrnStr = "Trader " & TmpClientCd.Trim & " is Suspended since " & Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 64, 8), False)
                            PrnStr = PrnStr & " Reason: " & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 24, 40))
                        End If

                    Case 1618
                        RowMsgType = "I"
                        TraderStatus = "A"
                        UpdtTraderStatus()
                        PrnStr = "You TM is revoked to Active Status"
                        ' Reactivation only changes the status; no orders are touched.
                        OpenMyMsgBox("Member Revocation....", PrnStr)

                        '************ PVCS No - 10 *************
                    Case 1619
                        ' This uses the same trader and member matching as 1608, but reads an
                        ' 8-byte time at offset 24 instead of a reason.
                        Dim TmpMemberCd, TmpClientCd As String
                        TmpMemberCd = Utility.GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, 8, 7)) 'Member code of member who is suspending
                        TmpClientCd = Utility.GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, 15, 7)) 'TM code who is suspended

                        If ((TmpClientCd.Trim = TraderCd) And (TmpMemberCd.Trim = MemberCd)) Then
                            TraderStatus = "A"
                            UpdtTraderStatus()
                            PrnStr = "You are revoked to Active since - "
                            PrnStr = PrnStr & Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 24, 8), False)
                            OpenMyMsgBox("Trader Revocation....", PrnStr)
                        ElseIf ((TmpClientCd.Trim <> TraderCd) And (TmpMemberCd.Trim = MemberCd)) Then
                            PrnStr = "Trader " & TmpClientCd.Trim & " revoked to Active since - "
                            PrnStr = PrnStr & Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 24, 8), False)
                        End If

                    Case 1610
                        Dim MaxDecPart, MaxNumPart, UsedDecPart, UsedNumPart As Decimal
                        Dim AlertFlag As String
                        ' Each amount comes in two 4-byte parts, combined as whole part ×
                        ' 10,000,000 plus the other part. For example, 3 and 2500000 give
                        ' 32500000.
                        MaxDecPart = Utility.GetNumber(ReplyArr, 28, 4)
                        MaxNumPart = Utility.GetNumber(ReplyArr, 32, 4)
                        Dim TmpMax As Decimal = (MaxNumPart * 10000000) + MaxDecPart

                        UsedDecPart = Utility.GetNumber(ReplyArr, 36, 4)
                        UsedNumPart = Utility.GetNumber(ReplyArr, 40, 4)
                        Dim TmpUsed As Decimal = (UsedNumPart * 10000000) + UsedDecPart

                        ' The one-byte flag at offset 52 is turned into display text by
                        ' Utility.GetAlertFlag.
                        AlertFlag = System.Text.Encoding.UTF8.GetString(ReplyArr, 52, 1)
                        Dim PosAlertFlag As String = Utility.GetAlertFlag(AlertFlag)
                        PrnStr = "Your group's limit used(" & TmpUsed.ToString & ")" & PosAlertFlag & " of the limit (" & TmpMax.ToString & ")"

                        OpenMyMsgBox("Position Alert....", PrnStr)

                    Case 1606
                        RowMsgType = "I"
                        ' Byte 76 equal to "X" means a whole product expired; only a message is
                        ' shown here. Any other value refers to a single series, which must be
                        ' found first.
                        If (System.Text.Encoding.UTF8.GetString(ReplyArr, 76, 1) = "X") Then
                            Dim ExpiryTime As String = Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 8), False)
                            ' Mid from character 11 keeps only the part of the time string after
                            ' the date.
                            ExpiryTime = Mid(ExpiryTime, 11)
                            PrnStr = Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 28, 40)) & " "
                            PrnStr = PrnStr & "Contracts for " & Utility.GetProductName(Utility.GetNumber(ReplyArr, 24, 4)) & " Product have Expired, At " & ExpiryTime & vbCrLf
                            PrnStr = PrnStr & "All Pending Orders and Position Transfer requests for these Contracts, if any, are removed from the system."
                            OpenMyMsgBox("Series Expiration....", PrnStr)
                        Else
                            Dim SeriesIdx As Integer = Utility.FindSeriesId(Utility.GetNumber(ReplyArr, 24, 4))
                            ' An index of 0 or less counts as not found, and then no text is
                            ' produced.
                            If SeriesIdx > 0 Then
                                ' For "A" only the activation message is built. Any other value
                                ' suspends the series, marks it "S", returns its pending orders
                                ' and re-reads both order files.
                                If (System.Text.Encoding.UTF8.GetString(ReplyArr, 76, 1) = "A") Then 'SELDAREX: 23-09-2010
                                    PrnStr = SeriesArr(SeriesIdx).SeriesCode
                                    PrnStr = PrnStr & " has been activated !"
                                Else 'SELDAREX: 23-09-2010
                                    PrnStr = "Series "
                                    PrnStr = PrnStr & SeriesArr(SeriesIdx).SeriesCode
                                    PrnStr = PrnStr & " and its Spreads of Product, "
                                    PrnStr = PrnStr & SeriesArr(SeriesIdx).ProdCode
                                    PrnStr = PrnStr & " Suspended At " & Utility.GetCorrTime & " - "
                                    PrnStr = PrnStr & Utility.GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, 28, 40)) & vbCrLf
                                    PrnStr = PrnStr & "All Pending Orders for this series and its spreads, if any, are returned"
                                    SeriesArr(SeriesIdx).SeriesStatus = "S"
                                    OpenMyMsgBox("Series Suspension....", PrnStr)
                                    UpdatePendOrder(SeriesArr(SeriesIdx).SeriesId)
                                    ReReadPendOrdFile()
                                    ReReadRetPendOrdFile()
                                End If
                            End If
                        End If

                    Case 1615
                        RowMsgType = "I"
                        ' The prefix is set before the lookup, so an unknown series still logs
                        ' "SERIES REVOKED: " alone.
                        PrnStr = "SERIES REVOKED: " 'SELDAREX:04-10-2010
                        Dim SeriesIdx As Integer = Utility.FindSeriesId(Utility.GetNumber(ReplyArr, 24, 4))
                        If SeriesIdx > 0 Then
                            PrnStr = PrnStr & SeriesArr(SeriesIdx).SeriesCode
                            PrnStr = PrnStr & " has been Revoked at "
                            PrnStr = PrnStr & Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 28, 8), False), 12, 8)
                            ' The series is marked active again, reversing the "S" set by 1606.
                            SeriesArr(SeriesIdx).SeriesStatus = "A"
                        End If

                    Case 1616
                        RowMsgType = "I"


                        Dim SeriesId, Qty As Integer, Status As String, OrderId As String, Reason As String, SeriesIdx As Integer
                        SeriesId = Utility.GetNumber(ReplyArr, 24, 4)
                        Qty = Utility.GetNumber(ReplyArr, 28, 4)
                        ' Byte 34 equal to "Y" means the stop-loss order was converted; any other
                        ' byte means it was rejected. The order id is 25 bytes at 35 and the
                        ' rejection text 100 bytes at 68.
                        Status = Chr(ReplyArr(34))
                        OrderId = System.Text.Encoding.UTF8.GetString(ReplyArr, 35, 25).Trim()
                        Reason = System.Text.Encoding.UTF8.GetString(ReplyArr, 68, 100).Trim()
                        Dim ReasonNo As Integer = Utility.GetNumber(ReplyArr, 172, 4)

                        If Status = "Y" Then
                            Dim OrgQty, ConvQty As Integer
                            OrgQty = Utility.GetNumber(ReplyArr, 168, 4) '--First Order Qty in the MT92 packet
                            ConvQty = Utility.GetNumber(ReplyArr, 176, 4) '--Second Order Qty in the MT92 packet

                            PrnStr = "Stop Loss Order for " & OrgQty.ToString & " Qty of "
                            SeriesIdx = Utility.FindSeriesId(SeriesId)
                            If SeriesIdx > 0 Then
                                'Order converted to Normal Order
                                PrnStr = PrnStr & SeriesArr(SeriesIdx).SeriesCode
                                PrnStr = PrnStr & " (Order ID: "
                                PrnStr = PrnStr & OrderId
                                ' A converted quantity above the original means only part was
                                ' converted. For example, ConvQty 100 and OrgQty 60 give
                                ' "Remaining 40". Qty from offset 28 is then returned with reason
                                ' number 14.
                                If ConvQty > OrgQty Then
                                    PrnStr = PrnStr & ") partially converted." & vbCrLf
                                    PrnStr = PrnStr & "Remaining " & (ConvQty - OrgQty).ToString & " Qty returned due to Self Match Trade Prevention"
                                    UpdateSLRetOrder(OrderId, Qty, 14) 'Self Match Trade Prevention
                                Else
                                    PrnStr = PrnStr & ") converted."
                                    ' On a full conversion, the pending stop-loss order is updated
                                    ' with both the packet quantity and the original quantity.
                                    UpdateSLOrder(OrderId, Qty, OrgQty)
                                End If
                                ReReadPendOrdFile()
                            End If
                            ' The message box appears even when the series is not found, showing
                            ' only the partial text.
                            OpenMyMsgBox("Stop loss Conversion....", PrnStr)
                        Else
                            PrnStr = "Stop Loss Order for "
                            SeriesIdx = Utility.FindSeriesId(SeriesId)
                            If SeriesIdx > 0 Then
                                'Order Rejected
                                PrnStr = PrnStr & SeriesArr(SeriesIdx).SeriesCode
                                PrnStr = PrnStr & " Order ID "
                                PrnStr = PrnStr & OrderId
                                PrnStr = PrnStr & " rejected." & vbCrLf
                                PrnStr = PrnStr & "Reason : " & Reason

                                ' The rejection reason number from offset 172 is stored with the
                                ' returned order.
                                UpdateSLRetOrder(OrderId, Qty, ReasonNo)
                                ReReadPendOrdFile()
                            End If
                            OpenMyMsgBox("Stop loss rejection....", PrnStr)
                        End If

                    Case 1630
                        RowMsgType = "I"
                        ' IsNews sends the text to the exchange-message box instead of the event
                        ' log.
                        IsNews = True
                        PrnStr = Utility.GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, 30, 40))

                        ' IndexStr starts as Nothing, which string concatenation treats as empty.
                        ' The line holds series id, a 2-byte priority, headline, two times and
                        ' CRLF.
                        IndexStr = IndexStr & Utility.GetNumber(ReplyArr, 24, 4).ToString & "|" 'SeriesId --XX2008Oct030
                        IndexStr = IndexStr & Utility.GetNumber(ReplyArr, 28, 2).ToString & "|" 'Priority flag --XX2008Oct030
                        IndexStr = IndexStr & Utility.GetTrimmedStr32(System.Text.Encoding.UTF8.GetString(ReplyArr, 30, 40)) & "|" 'headline --XX2008Oct030
                        IndexStr = IndexStr & Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 70, 8), False) & "|" 'point of life of news --XX2008Oct030
                        IndexStr = IndexStr & Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 78, 8), False) 'server time --XX2008Oct030
                        IndexStr = IndexStr & vbCrLf
                        ' The news line is appended only if IsNewsExist finds no entry for this
                        ' id, so repeated broadcasts are not written twice.
                        If Not IsNewsExist(Utility.GetNumber(ReplyArr, 24, 4)) Then
                            My.Computer.FileSystem.WriteAllText(PathStr & "\" & NEWSHDLNFileName, IndexStr, True)
                        End If
                        ' Priority 1 also pops up the headline. The popup uses the raw 40 bytes,
                        ' not the trimmed text.
                        If Utility.GetNumber(ReplyArr, 28, 2) = 1 Then
                            OpenMyMsgBox("Exchange Message", System.Text.Encoding.UTF8.GetString(ReplyArr, 30, 40))
                        End If

                    Case 1631
                        Dim MaxDecPart, MaxNumPart, TmpMax As Decimal
                        Dim TempAlert As String
                        RowMsgType = "I"
                        MaxDecPart = Utility.GetNumberBoth(ReplyArr, 40, 4) / 10
                        MaxNumPart = Utility.GetNumber(ReplyArr, 36, 4)
                        TmpMax = ((MaxNumPart * 10000000) / 10) + MaxDecPart
                        TmpMax = TmpMax
                        PrnStr = ""
                        ' Byte 45 picks the header and the name used in the percentage text: "G"
                        ' for group, "T" for TM, "M" for CM. Any other byte leaves both empty.
                        If UCase(Chr(ReplyArr(45))).ToString = "G" Then
                            PrnStr = "Your Group's Limit has Changed !" & vbCrLf
                            TempAlert = "Group's"
                        ElseIf UCase(Chr(ReplyArr(45))).ToString = "T" Then
                            PrnStr = "Your TM's Limit has Changed !" & vbCrLf
                            TempAlert = "TM's"
                        ElseIf UCase(Chr(ReplyArr(45))).ToString = "M" Then
                            PrnStr = "Your CM's Limit has Changed !" & vbCrLf
                            TempAlert = "CM's"
                        End If
                        ' Byte 46 equal to "Y" means pending orders were returned. Each branch
                        ' below then returns them with reason "20" and re-reads both order files.
                        If UCase(Chr(ReplyArr(46))) = "Y" Then
                            PrnStr = PrnStr & "Pending Orders, if any, have been returned." & vbCrLf
                        End If
                        ' Byte 44 gives the usage level: "F" 70%, "S" 90%, "E" 100%, "V" over
                        ' 100%, "N" no percentage text. ExceedFlag becomes True only for "E" and
                        ' "V". Any other byte leaves ExceedFlag unchanged and returns no orders,
                        ' even when byte 46 is "Y".
                        Select Case UCase(Chr(ReplyArr(44)))
                            Case "F"c
                                PrnStr = PrnStr & "You have exceed 70% of your " & TempAlert & " limit."
                                If UCase(Chr(ReplyArr(46))) = "Y" Then
                                    UpdatePendOrder1631("20")
                                    ReReadPendOrdFile()
                                    ReReadRetPendOrdFile()
                                End If
                                ExceedFlag = False
                            Case "S"c
                                PrnStr = PrnStr & "You have exceed 90% of your " & TempAlert & " limit."
                                If UCase(Chr(ReplyArr(46))) = "Y" Then
                                    UpdatePendOrder1631("20")
                                    ReReadPendOrdFile()
                                    ReReadRetPendOrdFile()
                                End If
                                ExceedFlag = False
                            Case "E"c
                                PrnStr = PrnStr & "You have Used 100% of your " & TempAlert & " limit."
                                If UCase(Chr(ReplyArr(46))) = "Y" Then
                                    UpdatePendOrder1631("20")
                                    ReReadPendOrdFile()
                                    ReReadRetPendOrdFile()
                                End If
                                ExceedFlag = True
                            Case "V"c
                                PrnStr = PrnStr & "You have Used over 100% of your " & TempAlert & " limit."
                                If UCase(Chr(ReplyArr(46))) = "Y" Then
                                    UpdatePendOrder1631("20")
                                    ReReadPendOrdFile()
                                    ReReadRetPendOrdFile()
                                End If
                                ExceedFlag = True
                            Case "N"c
                                If UCase(Chr(ReplyArr(46))) = "Y" Then
                                    UpdatePendOrder1631("20")
                                    ReReadPendOrdFile()
                                    ReReadRetPendOrdFile()
                                End If
                                ExceedFlag = False
                        End Select
                        ' The message box is shown even when PrnStr ended up empty.
                        OpenMyMsgBox("SELDAREX", PrnStr)

                    Case 1633
                        ' AlertType at offset 42 picks the message and return reason for values 1
                        ' to 4. For any other value, PrnStr stays empty and returnReason keeps its
                        ' default 0, which is still passed to UpdateAllPendOrders.
                        Dim AlertType As Integer = Utility.GetNumber(ReplyArr, 42, 4)
                        RowMsgType = "I"
                        Dim returnReason As Integer
                        Select Case AlertType
                            Case 1
                                PrnStr = "Your Clearing Member has been put under Risk Reduction Mode" & vbCrLf
                                PrnStr = PrnStr & "All Your Pending Orders, if any, have been returned."
                                returnReason = eReturnReason.CMRiskReduction
                            Case 2
                                PrnStr = "Your Clearing Member has Violated 100% Trading Limit." & vbCrLf
                                PrnStr = PrnStr & "All Your Pending Orders, if any, have been returned."
                                returnReason = eReturnReason.CMTradingLimit
                            Case 3
                                PrnStr = "Your Trading Member has been put under Risk Reduction Mode" & vbCrLf
                                PrnStr = PrnStr & "All Your Pending Orders, if any, have been returned."
                                returnReason = eReturnReason.TMRiskReduction
                            Case 4
                                PrnStr = "Your Trading Member has Violated 100% Trading Limit." & vbCrLf
                                PrnStr = PrnStr & "All Your Pending Orders, if any, have been returned."
                                returnReason = eReturnReason.TMTradingLimit
                        End Select
                        OpenMyMsgBox("Limit Violation...", PrnStr)
                        ' Every pending order is returned with the chosen reason, and both order
                        ' files are re-read so the views match.
                        UpdateAllPendOrders(returnReason)
                        ReReadPendOrdFile()
                        ReReadRetPendOrdFile()


                    Case 1640
                        RowMsgType = "I"

                        ' Order quantity at 28 is compared with returned quantity at 32. For
                        ' example, 100 and 40 count as partially returned; 40 and 40 count as
                        ' fully returned. The same test picks the return reason passed below.
                        If (Utility.GetNumber(ReplyArr, 28, 4) > Utility.GetNumber(ReplyArr, 32, 4)) Then
                            PrnStr = "Your Limit Order {" & System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 25).Trim & "} has been partially returned due to Self Match Trade Prevention" & vbCrLf
                            PrnStr = PrnStr & "Order Qty: " & Utility.GetNumber(ReplyArr, 28, 4).ToString() & ", Returned Qty: " & Utility.GetNumber(ReplyArr, 32, 4).ToString()
                        Else
                            PrnStr = "Your Limit Order {" & System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 25).Trim & "} has been fully returned due to Self Match Trade Prevention" & vbCrLf
                            PrnStr = PrnStr & "Order Qty: " & Utility.GetNumber(ReplyArr, 28, 4).ToString()
                        End If

                        OpenMyMsgBox("Self Match Trade Prevention...", PrnStr)
                        UpdatePendOrder_SMTP(System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 25).Trim, IIf(Utility.GetNumber(ReplyArr, 28, 4) > Utility.GetNumber(ReplyArr, 32, 4), eReturnReason.SMTP_PartiallyReturned, eReturnReason.SMTP_FullyReturned))

                    Case 1641
                        RowMsgType = "I"
                        PrnStr = "Your Order {" & System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 25).Trim & "} has been returned due to Blocked Qty Violation" & vbCrLf
                        OpenMyMsgBox("Blocked Quantity Violation...", PrnStr)

                        ' Byte 57 equal to "D" updates the DC pending orders; any other byte
                        ' updates the base ones.
                        If (ReplyArr(57) = Asc("D")) Then '--DC
                            UpdatePendOrderDC_SMTP(System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 25).Trim, eReturnReason.BlockedQtyViolation)
                        Else
                            UpdatePendOrder_SMTP(System.Text.Encoding.UTF8.GetString(ReplyArr, 36, 25).Trim, eReturnReason.BlockedQtyViolation)
                        End If

                    Case 1642
                        RowMsgType = "I"
                        ' Only the orders of the client named in the 25 bytes at offset 28 are
                        ' returned. A value of 2 at offset 24 means suspension (ClientStatus); any
                        ' other value means square-off (SqOffReason). The orders are returned
                        ' before the message is shown.
                        UpdateAllPendOrders(System.Text.Encoding.UTF8.GetString(ReplyArr, 28, 25).Trim, IIf(Utility.GetNumber(ReplyArr, 24, 4) = 2, eReturnReason.ClientStatus, eReturnReason.SqOffReason))
                        ReReadPendOrdFile()
                        ReReadRetPendOrdFile()
                        If (Utility.GetNumber(ReplyArr, 24, 4) = 2) Then
                            PrnStr = "Client: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 28, 25).Trim & " is put under suspension - "
                            PrnStr = PrnStr & "Orders, if any, have been returned."
                        Else
                            PrnStr = "Client: " & System.Text.Encoding.UTF8.GetString(ReplyArr, 28, 25).Trim & " is put under square off mode - "
                            PrnStr = PrnStr & "Orders, if any, have been returned."
                        End If
                        OpenMyMsgBox("Client Action....", PrnStr)

                End Select

                ' Only a non-empty PrnStr is logged, and each entry is put in front so the newest
                ' appears first. News keeps its line breaks. Event log entries have CRLF replaced
                ' by spaces so each stays on one line, and they are also written to the event log
                ' file.
                If PrnStr.Length > 0 Then
                    If IsNews Then
                        txtExchMsg.Text = Utility.GetCorrTime & "|" & RowMsgType & "|" & PrnStr & vbCrLf & txtExchMsg.Text
                    Else 'SELDAREX:04-10-2010
                        txtEventLog.Text = Utility.GetCorrTime & "|" & RowMsgType & "|" & PrnStr.Replace(vbCrLf, " ") & vbCrLf & txtEventLog.Text
                        Call WriteToEvenLogFile(Utility.GetCorrTime & "|" & RowMsgType & "|" & PrnStr.Replace(vbCrLf, " "))
                    End If
                End If
            End If
            ' The timer is turned back on whether or not a full packet was available, so the next
            ' tick looks at the queue again.
            UMSFetchTimer.Enabled = True
        End If

    End Sub

End Class
