' Provides the buy/sell order-modification dialog for a pending order. ConfOrder fills the inputs
' either from the Fill* fields or from the active row of the pending-orders grid, and
' SetWindowsPara colours and titles the form by FormType. Key handlers adjust quantity and price
' in steps and route Enter or Alt+L to btnLimit_Click, which hands submission to the parent chosen
' by ParentForm. SaveToFile turns a sent request and its reply into a pipe-delimited line, appends
' it to one of three pending-order files and asks Start to reread them. Closing the form resets
' its flags and tells the same parent.
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports System.Math
Imports System.Text

Partial Public Class frmOrderMod

    ''' <summary>
    ''' "B" makes the form a buy form; SetWindowsPara treats any other value as sell. ConfOrder
    ''' overwrites it from the grid when ModiFlag is set.
    ''' </summary>
    Public FormType As Char
    Public FillSeriesId, FillQty As Integer
    Public FillPrice As Decimal
    Public ModiFormRef As frmPendingOrders
    Public ModiFormRefInstPend As frmPendingInstOrders
    ''' <summary>
    ''' Selects the parent that receives submit and close calls: 1 uses ModiFormRef, 2 uses
    ''' ModiFormRefInstPend, and any other value notifies neither.
    ''' </summary>
    Public ParentForm As Integer
    Public ModiFlag As Boolean
    ''' <summary>
    ''' Quantity read from the grid in ConfOrder; SaveToFile sets it to 0 for client type "I".
    ''' </summary>
    Public OrgQty As Integer
    Public OrderId As String
    Public frmMWW As frmMarketwatch
    Public frmBBO As frmMWBBO
    Public ExitFlag As Boolean
    Public ConfFlag As Boolean = False
    Private FindStr As String = ""
    Private SubmitErrCode As Integer
    ''' <summary>
    ''' Set by the first Enter in two-Enter submit mode, so the second Enter submits; any other key
    ''' clears it.
    ''' </summary>
    Private EnterPressed As Boolean
    ''' <summary>
    ''' Step in hundredths of a price unit, because the price arrow keys compare it with price *
    ''' 100; 0 turns price stepping off.
    ''' </summary>
    Public TickSize As Integer
    Public BlnkPriceStr As String = "0.00"
    Public BlnkQtyStr As String = "0"
    Public CellClickFlag As Boolean
    ''' <summary>
    ''' Values rise with field order and TotSize is the largest in each enum, so they read as
    ''' positions within a record of TotSize bytes.
    ''' </summary>
    Public Enum FldReply As Integer
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    Public Enum FldReplyDet As Integer
        SeriesId = 0
        Quantity = 4
        Price = 8
        Protection = 12
        NoofDays = 16
        TransType = 18
        BuySellFlag = 19
        RRFlag = 20
        TransId = 21
        Duration = 37
        InstClientCode = 41
        TimeStamp = 53
        TotSize = 61
    End Enum
    Public Enum PendSLFldReply As Integer
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    Public Enum PendSLFldReplyDet As Integer
        SeriesId = 0
        TotQty = 4
        PendQty = 8
        Price = 12
        Protection = 16
        NoofDays = 20
        OrderType = 22
        BuySellFlag = 23
        ClientType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        TimeStamp = 57
        TotSize = 65
    End Enum
    Public IdxSeriesArr As Integer

    ''' <summary>
    ''' Closing clears ModiFlag and restores the input enable states ConfOrder changed, so the next
    ''' modification starts clean, then notifies the parent chosen by ParentForm and sets
    ''' Init.RTAFlag.
    ''' </summary>
    Private Sub frmOrderMod_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        ModiFlag = False
        ipNoDays.Enabled = False
        ipProtPrice.Enabled = True

        If ParentForm = 1 Then
            ModiFormRef.OrderFormClosing()
        ElseIf ParentForm = 2 Then
            ModiFormRefInstPend.OrderFormClosing()
        End If
        Init.RTAFlag = True
    End Sub

    Private Sub frmOrderMod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim tmpQty As Integer = 0, tmpPrice As Decimal = Nothing, tmpShortExc As Integer = 0, tmpCPrice As Decimal = Nothing
        Dim SeriesId As Integer = 0, ShortCode As String = ""
        ' A disabled submit button blocks every key, including Escape, so the form cannot be
        ' driven while submission is unavailable.
        If btnLimit.Enabled = False Then
            e.Handled = True
            Exit Sub
        End If
        ' Any key other than Enter cancels a half-finished two-Enter submit and clears the prompt.
        If e.KeyCode <> Keys.Enter And EnterPressed = True Then
            EnterPressed = False
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "")
        End If
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
            Exit Sub
        ElseIf e.KeyCode = Keys.Enter Then
            ' With ALT_L as the submit key, Enter does nothing here; the Alt+L check below handles
            ' it.
            If Init.OrdSubmitKey <> Init.eOrdSubmitKey.ALT_L Then
                If Init.SingleEnterOrderSubmission Then
                    Call btnLimit_Click(btnLimit, Nothing)
                Else
                    If (Init.OrdSubmitKey = Init.eOrdSubmitKey.ENTER_ONLY) Then
                        Call btnLimit_Click(btnLimit, Nothing)
                    Else
                        ' Two-Enter mode: the first Enter only shows the prompt, the second flips
                        ' EnterPressed back to False and submits.
                        EnterPressed = Not EnterPressed
                        If EnterPressed Then
                            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Press ENTER again to Submit Order !")
                        Else
                            If btnLimit.Enabled = True Then
                                Call btnLimit_Click(btnLimit, Nothing)
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
            Exit Sub
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then
            Exit Sub
        End If

        ' Alt+L always submits, whatever OrdSubmitKey says.
        If e.Alt = True And e.KeyCode = Keys.L Then
            btnLimit_Click(btnLimit, New System.EventArgs)
        End If
    End Sub

    Private Sub frmOrderMod_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetWindowsPara() 'To set Windows Forms Parameters
        EnterPressed = False
        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.ForeColor = Color.Blue
        lblReplyText.Text = ""
        ' The alert checkbox mirrors the global flag, ticked only when it is exactly "Y".
        chkAlertSetting.Checked = IIf(Init.AltSetFlag = "Y", True, False)
        Dim BtnIdx As Integer

    End Sub

    ''' <summary>
    ''' Blue with a "Buy" label for FormType "B", red with "Sell" otherwise; the series code goes in
    ''' the title only when FillSeriesId is non-zero.
    ''' </summary>
    Private Function SetWindowsPara() 'To set Windows Forms Parameters


        If FormType = "B" Then
            Me.BackColor = Color.Blue
            Me.Text = "Buy Order Entry Modification"
            If FillSeriesId <> 0 Then
                Me.Text = Me.Text + " ( " + Utility.GetSeriesCode(FillSeriesId) + " ) "
            End If
            lblOrdType.Text = "Buy"
        Else
            Me.BackColor = Color.Red
            Me.Text = "Sell Order Entry Modification"
            If FillSeriesId <> 0 Then
                Me.Text = Me.Text + " ( " + Utility.GetSeriesCode(FillSeriesId) + " ) "
            End If
            lblOrdType.Text = "Sell"
        End If

    End Function

    Private Function FillContractCombo()
    End Function
    Private Function GetSelSeriesId() As Integer

    End Function

    Private Sub ModifyOrder(ByVal sender As System.Object)

    End Sub

    Public Function SaveStopLoss()

    End Function

    ''' <summary>
    ''' Submission is not done here: the parent form chosen by ParentForm sends the modified order.
    ''' With any other ParentForm value the click does nothing.
    ''' </summary>
    Private Sub btnLimit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        If ParentForm = 1 Then
            ModiFormRef.SubmitModiOrders()
        ElseIf ParentForm = 2 Then
            ModiFormRefInstPend.SubmitModiOrders()
        End If

    End Sub
    ''' <summary>
    ''' Retention choices after the first two need a day count, so the days box is enabled and focus
    ''' moves to it; otherwise it is disabled.
    ''' </summary>
    Private Sub cmbRetention_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRetention.LostFocus
        If cmbRetention.SelectedIndex > 1 Then
            ipNoDays.Enabled = True
            Me.ActiveControl = ipNoDays
        Else
            ipNoDays.Enabled = False
        End If
    End Sub

    Private Sub frmOrderMod_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim TmpAssetCode As String = ""
        ' The currency symbol is added to the price labels on Shown, after the form has loaded.
        Label8.Text = "Price (" + Init.CurrSymbol + ")"
        Label13.Text = "Trigger Price (" + Init.CurrSymbol + ")"
    End Sub

    ''' <summary>
    ''' Fills the inputs in two passes. A positive FillSeriesId supplies quantity, price, asset and
    ''' maturity. If ModiFlag is set, the active row of the pending-orders grid then overwrites
    ''' them. The result is always True.
    ''' </summary>
    Public Function ConfOrder() As Boolean
        If FillSeriesId > 0 Then
            ipOrdQty.Value = FillQty
            ipOrdPrice.Value = FillPrice
            ' A zero fill price shows the "no opposite order" error and beeps.
            ShowMsgAndBeep(FillPrice)

            lblAssetCode.Text = Utility.GetAssetCode(GetProductIdfromSeriesId(FillSeriesId))
            FillContractCombo()
            lblMaturity.Text = GetSeriesContractMonth(FillSeriesId)
            ipOrdQty.Focus()
            Dim tmpIdx As Integer = FindSeriesId(FillSeriesId)
            If tmpIdx < 0 Then
            Else
            End If
        End If
        If ModiFlag = True Then
            ' The side comes from the first character of column 0, so the form is re-titled and
            ' recoloured before the other fields are filled.
            FormType = Mid$(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(0).Index).Value.ToString(), 1, 1)
            SetWindowsPara() 'To set Windows Forms Parameters
            lblAssetCode.Text = CStr(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(3).Index).Value)
            FillContractCombo()
            ipOrdQty.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(7).Index).Value
            ' Val returns 0 when the quantity text is not numeric, so OrgQty becomes 0 instead of
            ' raising an error.
            OrgQty = Val(ipOrdQty.Text)
            ipOrdPrice.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(8).Index).Value
            cmbRetention.SelectedItem = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(10).Index).Value
            ipNoDays.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(11).Index).Value
            lblClientType.Text = Mid$(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(14).Index).Value.ToString(), 1, 1)
            lblClientCode.Text = CStr(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(15).Index).Value)
            ' In modify mode the day count can be edited and the protection price cannot;
            ' FormClosing restores both.
            ipNoDays.Enabled = True
            ipProtPrice.Enabled = False
            ' The column 4 value is shown as day and short month in capitals, for example "05
            ' MAR".
            lblMaturity.Text = Format(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(4).Index).Value, "dd MMM").ToUpper
            ipOrdQty.Focus()
        End If


        Return True

    End Function


    Public Function ConfOrder1() As Boolean
        Return True
    End Function

    Public Sub RefreshSeriesLine()
        Dim tmpIdx As Integer = Utility.FindSeriesId(FillSeriesId)
        Call SetSnapQuote(FillSeriesId)
    End Sub

    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        FindStr = ""
    End Sub

    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        FindItemHelpString(sender, e)
    End Sub

    ''' <summary>
    ''' Incremental search: typed characters build FindStr, and the combo jumps to the first item
    ''' that starts with it. A character that gives no match is dropped again, so FindStr always
    ''' keeps the longest matching prefix.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim cboStr As ComboBox = CType(sender, ComboBox), idx As Integer

        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then

            FindStr += e.KeyChar
            idx = cboStr.FindString(FindStr)
            If idx <> -1 Then
                cboStr.SelectedIndex = idx
            Else
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If

            ' The key is consumed, so the combo's own text handling does not also act on it.
            e.Handled = True
        End If
        ' Backspace (character 8) removes the last search character. With nothing left, the combo
        ' goes back to its first item.
        If Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length = 0 Then
                cboStr.SelectedIndex = 0
                e.Handled = True
            Else
                idx = cboStr.FindString(FindStr)
                If idx <> -1 Then
                    cboStr.SelectedIndex = idx
                End If
                e.Handled = True
            End If
        End If
        ' Highlights the typed prefix inside the selected item's text.
        cboStr.SelectionLength = FindStr.Length

    End Sub

    ''' <summary>
    ''' Arrow keys change the selection directly, so the typed search restarts from empty.
    ''' </summary>
    Private Sub FindCboHelp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim cboStr As ComboBox = CType(sender, ComboBox)
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            FindStr = ""
            cboStr.SelectedText = ""
        End If
    End Sub

    ''' <summary>
    ''' Shared by all four inputs. The sender is identified by its type-name string and then by
    ''' control name. After the arrow handling, the key is passed to frmOrderMod_KeyDown so Enter,
    ''' Escape and Alt+L work inside these inputs too.
    ''' </summary>
    Private Sub ipClientCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ipProtPrice.KeyDown, ipNoDays.KeyDown, ipOrdPrice.KeyDown, ipOrdQty.KeyDown
        Dim tmpPrice As Decimal = 0
        If sender.ToString() = "FarPoint.Win.Input.FpInteger" Then
            Dim ctrl As FarPoint.Win.Input.FpInteger = CType(sender, FarPoint.Win.Input.FpInteger)
            If ctrl.Name = ipOrdQty.Name Then
                If e.KeyCode = Keys.Up Then
                    ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) + 1
                ElseIf e.KeyCode = Keys.Down Then
                    ' Down never takes the quantity below zero: at 0 it stays 0.
                    If Convert.ToInt32(ipOrdQty.Text) <> 0 Then ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) - 1
                End If
            End If
        ElseIf sender.ToString.Trim = "FarPoint.Win.Input.FpCurrency" Then
            Dim ctrl As FarPoint.Win.Input.FpCurrency = CType(sender, FarPoint.Win.Input.FpCurrency)
            If (ctrl.Name = ipOrdPrice.Name) Then
                IdxSeriesArr = GetSelSeriesId()
                tmpPrice = ipOrdPrice.Value
                If TickSize <> 0 Then
                    If e.KeyCode = Keys.Up Then
                        ' Up snaps an off-tick price to the next tick and moves an on-tick price
                        ' one full tick. Example with TickSize 5: 10.03 gives 1003 Mod 5 = 3, so
                        ' 10.03 + 2/100 = 10.05; 10.05 goes to 10.10.
                        If tmpPrice * 100 Mod TickSize <> 0 Then
                            tmpPrice = tmpPrice + (TickSize - ((tmpPrice * 100) Mod TickSize)) / 100
                        Else
                            tmpPrice = tmpPrice + (TickSize / 100)
                        End If
                        ipOrdPrice.Value = tmpPrice
                    ElseIf (e.KeyCode = Keys.Down) Then
                        If tmpPrice <> 0 Then
                            ' Down snaps an off-tick price to the tick below and moves an on-tick
                            ' price one tick down. Example with TickSize 5: 10.03 becomes 10.00
                            ' and 10.05 becomes 10.00. A zero price is left alone, and a negative
                            ' result is not applied.
                            If tmpPrice * 100 Mod TickSize <> 0 Then
                                tmpPrice = tmpPrice - ((tmpPrice * 100) Mod TickSize) / 100
                            Else
                                tmpPrice = tmpPrice - (TickSize / 100)
                            End If
                        End If
                        If tmpPrice >= 0 Then ipOrdPrice.Value = tmpPrice
                    End If
                End If
            End If
        End If
        frmOrderMod_KeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Builds one pipe-delimited record and appends it to a file chosen by client type and order
    ''' type: "I" goes to the institutional file; other types go to the limit file for "L" or the
    ''' stop-loss file otherwise. The reread then picks up the new line.
    ''' </summary>
    Public Function SaveToFile(ByVal SenderArr() As Byte, ByRef ReplyArr() As Byte, ByVal ClientType As String, ByVal OrdType As String)
        Dim fileWriter As System.IO.StreamWriter
        Dim ReadStr As String = ""
        Dim StrChar As String = ""
        If ClientType = "I" Then
            OrgQty = 0
            Dim tmpModi As Integer = 0
            If OrdType = "L" Then
                ' Quantity, price and other numbers are read from SenderArr at fixed offsets past
                ' cSendArrOffset. The order id (16 bytes at 72), flag (96) and time (88) come from
                ' ReplyArr.
                ReadStr = GetNumber(SenderArr, cSendArrOffset + 0, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 4, 4).ToString + "|"
                ReadStr = ReadStr + GetNumberBoth(SenderArr, cSendArrOffset + 8, 4).ToString + "|"
                ReadStr = ReadStr + "0" + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 48, 3)) + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 18, 2).ToString + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 54, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, 96, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, 72, 16)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 36, 12)) + "|"
                ' From the GetTimeStr result, characters 12 to 19 are written here and characters
                ' 1 to 10 close the record.
                ReadStr = ReadStr + Mid$(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 53, 1)) + "|"
                ReadStr = ReadStr + Mid$(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 1, 10)
                ReadStr = ReadStr + vbNewLine
            Else
                ReadStr = GetNumber(SenderArr, cSendArrOffset + 0, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 4, 4).ToString + "|"
                ReadStr = ReadStr + GetNumberBoth(SenderArr, cSendArrOffset + 8, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 12, 4).ToString + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 34, 3)) + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 16, 2).ToString + "|"         'Retention
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 19, 1)) + "|"
                ReadStr = ReadStr + "N|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, 72, 16)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 22, 12)) + "|"
                ReadStr = ReadStr + Mid$(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8) + "|"
                ReadStr = ReadStr + "N|"
                ReadStr = ReadStr + Mid$(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 1, 10)
                ReadStr = ReadStr + vbNewLine
            End If
            ' WriteAllText with append set to True adds the record to the end of the file instead
            ' of replacing its contents.
            My.Computer.FileSystem.WriteAllText(Init.PathStr + "\DL_PEND_INST_ORD.dat", ReadStr, True)
        Else
            If OrdType = "L" Then
                ReadStr = ""
                ReadStr = GetNumber(SenderArr, cSendArrOffset + 0, 4).ToString + "|"
                ' Init.SMTPRetQty is taken off the quantity in both quantity columns and then
                ' reset to 0, so it applies to this one record only.
                ReadStr = ReadStr + (GetNumber(SenderArr, cSendArrOffset + 4, 4) - Init.SMTPRetQty).ToString + "|"
                ReadStr = ReadStr + (GetNumber(SenderArr, cSendArrOffset + 4, 4) - Init.SMTPRetQty).ToString + "|"
                ReadStr = ReadStr + GetNumberBoth(SenderArr, cSendArrOffset + 8, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 18, 2).ToString + "|"         'Retention
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 54, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 53, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, 72, 16)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 48, 3)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 36, 12)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 52, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, 96, 1)) + "|"
                ReadStr = ReadStr + Mid$(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8)
                ReadStr = ReadStr + vbNewLine
                Init.SMTPRetQty = 0
                My.Computer.FileSystem.WriteAllText(Init.PathStr + "\DL_PEND_ORD.dat", ReadStr, True)
            Else
                ReadStr = GetNumber(SenderArr, cSendArrOffset + 0, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 4, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 4, 4).ToString + "|"
                ReadStr = ReadStr + GetNumberBoth(SenderArr, cSendArrOffset + 8, 4).ToString + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 12, 4).ToString + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 34, 3)) + "|"
                ReadStr = ReadStr + GetNumber(SenderArr, cSendArrOffset + 16, 2).ToString + "|"         'Retention
                ReadStr = ReadStr + "N|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 19, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 21, 1)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, 72, 16)) + "|"
                ReadStr = ReadStr + GetTrimmedStr(Encoding.UTF8.GetString(SenderArr, cSendArrOffset + 22, 12)) + "|"
                ReadStr = ReadStr + Mid$(GetTimeStr(Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8)
                ReadStr = ReadStr + vbNewLine
                My.Computer.FileSystem.WriteAllText(Init.PathStr + "\DL_PEND_SL_ORD.dat", ReadStr, True)
            End If
        End If
        ' The pending-order file is reread after every write, whatever branch ran.
        Start.ReReadPendOrdFile()
    End Function

    Private Sub chkAlertSetting_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlertSetting.LostFocus
    End Sub

    ''' <summary>
    ''' Resets quantity and price to zero. Because the price is zero, ShowMsgAndBeep also beeps and
    ''' shows the "no opposite order" error.
    ''' </summary>
    Public Function UpdateMe()
        Dim tmpVal As Integer = 0, tmpPrice As Decimal = Nothing


        ipOrdQty.Value = tmpVal
        ipOrdPrice.Value = tmpPrice
        ShowMsgAndBeep(tmpPrice)

    End Function

    ''' <summary>
    ''' A zero price means there was nothing to fill from, so the user hears a beep and sees an
    ''' error. Any other price clears the status to a blank warning.
    ''' </summary>
    Public Function ShowMsgAndBeep(ByVal PassVal As Decimal)
        If PassVal = 0 Then
            Beep()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch.")
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "")
        End If
    End Function

    Private Sub chkSubmit2Batch_CheckedChanged(sender As Object, e As EventArgs) Handles chkSubmit2Batch.CheckedChanged
    End Sub

    ''' <summary>
    ''' Same rule as the LostFocus handler, but focus is not moved, so the user can keep scrolling
    ''' through the choices.
    ''' </summary>
    Private Sub cmbRetention_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRetention.SelectedIndexChanged
        If cmbRetention.SelectedIndex > 1 Then
            ipNoDays.Enabled = True
        Else
            ipNoDays.Enabled = False
        End If

    End Sub

    Private Sub chkAlertSetting_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlertSetting.CheckedChanged
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs) Handles btnInfo.Click
    End Sub

    Public Function SetSnapQuote(ByVal tmpSeriesId As Integer)
    End Function

    ''' <summary>
    ''' Fills from the opposite side of the market-watch row: a buy form takes the sell quantity and
    ''' price, a sell form takes the buy side. Prices are stored in hundredths, so 12345 shows as
    ''' 123.45.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click

        Dim idx As Integer
        idx = Utility.GetMWArrIdx(FillSeriesId)

        If FormType = "B" Then ' For Buy Form
            ipOrdQty.Value = Init.MWArr(idx).SellQty
            ipOrdPrice.Value = Init.MWArr(idx).SellPrice / 100
        Else
            ipOrdQty.Value = Init.MWArr(idx).BuyQty
            ipOrdPrice.Value = Init.MWArr(idx).BuyPrice / 100
        End If
        ipOrdQty.Focus(True)
    End Sub
End Class
