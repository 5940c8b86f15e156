''' <summary>
''' Lets the user change a pending delivery-contract order in a window that is blue for a buy
''' (FormType "B") and red for any other FormType. When ParentForm is 1, submitting and closing are
''' handed back to the pending-orders form held in ModiFormRef, so that reference must be set before
''' the window is used. Key presses in the quantity, price and days inputs are stepped first and
''' then passed to the form-level key handler. That handler uses the global submit-key settings to
''' decide whether Enter submits at once or needs a second press. The refresh button fills quantity
''' and price from the opposite side of the market-watch row for FillSeriesId.
''' </summary>
Public Class frmOrderDCMod
    'Order Modification Reply Fields
    Public Enum FldReply
        MsgType = 4                                       'Fields of Record Header
        MsgTag = MsgType + 4
        RepCode = MsgTag + 4                                       'RepCode
        RepText = RepCode + 4                                       'Ack Text
        MemberCode = RepText + 40                                       'Member Code 
        TraderCode = MemberCode + 7                                       'Trader Code
        Count = TraderCode + 7                                       'No of records
        TotSize = Count + 2                                       'Total length of Records
        PacketRepCount = 6                                        'Size of lenghth

    End Enum

    ''' <summary>
    ''' Offsets within one detail record of the reply. Each field runs up to the next offset, so
    ''' TransId covers 16 bytes, and a whole record is TotSize (61) bytes.
    ''' </summary>
    Public Enum FldReplyDet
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


    'Modification Form related variables
    Public FormType As Char
    Public FillSeriesId As Integer
    Public FillQty As Integer
    Public FillPrice As Decimal
    Public ModiFormRef As frmPendingOrdersDC
    Public ParentForm As Integer
    Public ModiFlag As Boolean
    Public OrgQty As Integer
    Public OrderId As String
    Public frmMWW As frmMarketwatch
    Public frmBBO As frmMWBBO
    Public ExitFlag As Boolean
    Public ConfFlag As Boolean = False
    ''' <summary>
    ''' Prefix typed so far for the incremental combo search. It is cleared when the box is entered
    ''' or when Up or Down is pressed.
    ''' </summary>
    Dim FindStr As String = ""
    Private SubmitErrCode As Integer
    ''' <summary>
    ''' True between the first and second Enter in two-press submit mode. Any other key resets it.
    ''' </summary>
    Private EnterPressed As Boolean
    ''' <summary>
    ''' Price step in hundredths of a price unit, so 5 means 0.05. When it is zero, the arrow keys
    ''' do not step the price.
    ''' </summary>
    Public TickSize As Int32
    Public BlnkPriceStr As String = "0.00"
    Public BlnkQtyStr As String = "0"
    Public CellClickFlag As Boolean

    Public IdxSeriesArr As Integer
    Public IdxSeriesDCArr As Integer

    ''' <summary>
    ''' Clears ModiFlag and sets ExitFlag, then tells the pending-orders form when that form opened
    ''' this one.
    ''' </summary>
    Private Sub frmOrderDCMod_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        ModiFlag = False
        ipNoDays.Enabled = False
        If ParentForm = 1 Then
            ModiFormRef.OrderFormClosing()
        ElseIf ParentForm = 2 Then

        End If
        RTAFlag = True
    End Sub

    Private Sub frmOrderDCMod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim ArrIndex As Int32 = 0
        Dim N1 As Decimal = 0.0
        Dim CurrQty As Int32 = 0
        Dim CurrPrice As Decimal = 0.0
        Dim SeriesId As Int32 = 0
        Dim Filter As String = ""


        ' While the submit button is disabled every key is swallowed, so neither Escape nor Enter
        ' has any effect.
        If btnLimit.Enabled = False Then
            e.Handled = True
            Exit Sub
        End If

        'If Continous Enter Key pressed is released then
        If (e.KeyCode <> Keys.Enter) And EnterPressed Then
            ' Any key other than Enter between the two presses cancels the pending confirmation
            ' and clears the prompt.
            EnterPressed = False
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "")
        End If

        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        ElseIf e.KeyCode = Keys.Enter Then

            ' When Alt+L is the submit key, Enter does nothing.
            If OrdSubmitKey = eOrdSubmitKey.ALT_L Then Exit Sub
            If SingleEnterOrderSubmission Then
                btnLimit_Click(btnLimit, Nothing)
                Exit Sub
            End If

            If OrdSubmitKey = eOrdSubmitKey.ENTER_ONLY Then
                btnLimit_Click(btnLimit, Nothing)
                Exit Sub
            End If


            ' In two-press mode the first Enter only arms submission and shows a prompt. The
            ' second flips the flag back to False and submits.
            EnterPressed = Not (EnterPressed)

            If EnterPressed Then
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Press ENTER again to Submit Order !")
                Exit Sub
            Else


                If btnLimit.Enabled = True Then
                    btnLimit_Click(btnLimit, Nothing)
                End If
            End If


        ElseIf e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
            Exit Sub
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then

            Exit Sub

        End If

        ' Alt+L submits whatever the submit-key setting is, since only the Enter branch exits
        ' before this check.
        If e.Alt = True And e.KeyCode = Keys.L Then
            btnLimit_Click(btnLimit, New System.EventArgs())
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' EnterPressed is reset here, so a new window never starts with submission already armed.
    ''' </summary>
    Private Sub frmOrderDCMod_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetWindowsPara()
        EnterPressed = False 'Flag To Check Continous Enter Keypress
        lblReplyImage.Image = My.Resources.Resources.FBWarning.ToBitmap()
        lblReplyText.ForeColor = System.Drawing.Color.Blue
        lblReplyText.Text = ""

    End Sub

    ''' <summary>
    ''' Any FormType other than "B" is treated as sell. The series code is added to the caption only
    ''' for a non-zero FillSeriesId, so FormType and FillSeriesId must be set before Load.
    ''' </summary>
    Private Function SetWindowsPara()

        If FormType = "B" Then
            Me.BackColor = System.Drawing.Color.Blue
            Me.Text = "Buy Order Delivery Contract Entry Modification"
            If FillSeriesId <> 0 Then
                Me.Text = Me.Text & " ( " & GetSeriesDCCode(FillSeriesId) & " ) "
            End If
            lblOrdType.Text = "Buy"

        Else
            Me.BackColor = System.Drawing.Color.Red
            Me.Text = "Sell Order Delivery Contract Entry Modification"
            If FillSeriesId <> 0 Then
                Me.Text = Me.Text & " ( " & GetSeriesDCCode(FillSeriesId) & " ) "
            End If
            lblOrdType.Text = "Sell"
        End If

    End Function

    Private Function FillContractCombo()

    End Function

    Private Function GetSelSeriesId() As Integer
    End Function

    Private Sub ModifyOrder(ByVal sender As Object)


    End Sub

    Public Function SaveStopLoss()

    End Function

    ''' <summary>
    ''' Submission is delegated to SubmitModiOrders on the pending-orders form when ParentForm is 1.
    ''' </summary>
    Private Sub btnLimit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        If ParentForm = 1 Then
            ModiFormRef.SubmitModiOrders()
        ElseIf ParentForm = 2 Then
        End If
    End Sub
    Private Sub cmbRetention_LostFocus(sender As Object, e As EventArgs) Handles cmbRetention.LostFocus
        ' Retention choices at index 2 and above need a day count, so the days input is enabled
        ' and focused. The first two choices disable it.
        If cmbRetention.SelectedIndex > 1 Then
            ipNoDays.Enabled = True
            Me.ActiveControl = ipNoDays
        Else
            ipNoDays.Enabled = False

        End If
    End Sub
    Private Sub frmOrderDCMod_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim ErrMsg As String = ""

    End Sub
    Public Sub RefreshSeriesLine()
        Dim I As Integer

        I = FindSeriesId(FillSeriesId)

        SetSnapQuote(FillSeriesId)
    End Sub
    Private Sub FindHelp_Enter(sender As Object, e As EventArgs)
        FindStr = ""
    End Sub
    Private Sub FindHelp_KeyPress(sender As Object, e As KeyPressEventArgs)
        FindItemHelpString(sender, e)
    End Sub
    ''' <summary>
    ''' Incremental search: each printable key extends FindStr and selects the first item that
    ''' starts with it. A key that leaves no match is dropped again, so with items ABC and ABD,
    ''' typing A, B, D, X leaves ABD selected.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim SearchCombo As ComboBox
        Dim ComboIndex As Integer
        SearchCombo = CType(sender, System.Windows.Forms.ComboBox)

        If Char.IsLetterOrDigit(e.KeyChar) = True Or Char.IsPunctuation(e.KeyChar) = True Or Char.IsWhiteSpace(e.KeyChar) = True Then
            FindStr = FindStr & e.KeyChar
            ComboIndex = SearchCombo.FindString(FindStr)
            If (ComboIndex <> -1) Then
                SearchCombo.SelectedIndex = ComboIndex
            Else
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If
            ' Marking the key handled keeps the combo's own one-letter search from overriding the
            ' selection.
            e.Handled = True
        End If

        ' Backspace (code 8) shortens the prefix. An empty prefix selects the first item.
        If Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length = 0 Then
                ComboIndex = 0
            Else
                ComboIndex = SearchCombo.FindString(FindStr)
            End If
            If (ComboIndex <> -1) Then
                SearchCombo.SelectedIndex = ComboIndex
            End If
            If FindStr.Length = 0 Then
                SearchCombo.SelectedIndex = 0
            End If
            e.Handled = True
        End If
        ' Highlights as many characters as the prefix is long.
        SearchCombo.SelectionLength = FindStr.Length
    End Sub
    Private Sub FindCboHelp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim SearchCombo As ComboBox
        SearchCombo = CType(sender, System.Windows.Forms.ComboBox)
        ' Arrow keys start a fresh search, so the next typed letter is not appended to an old
        ' prefix.
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            FindStr = ""
            SearchCombo.SelectedText = ""
        End If
    End Sub

    ''' <summary>
    ''' Up and Down step the quantity by one, never below zero, and the price by one tick. The
    ''' control kind is recognised from its type name. Every key is then passed to
    ''' frmOrderDCMod_KeyDown, so Enter and Escape also work inside these inputs.
    ''' </summary>
    Private Sub ipClientCode_KeyDown(ByVal sender As Object, ByVal e As Windows.Forms.KeyEventArgs) Handles ipNoDays.KeyDown, ipOrdPrice.KeyDown, ipOrdQty.KeyDown
        Dim PassVal As Decimal

        PassVal = 0
        If sender.ToString = "FarPoint.Win.Input.FpInteger" Then
            Dim MyFpControl2 As FarPoint.Win.Input.FpInteger
            MyFpControl2 = CType(sender, FarPoint.Win.Input.FpInteger)
            If CStr(MyFpControl2.Name) = CStr(ipOrdQty.Name) Then 'Quantity

                If e.KeyCode = Keys.Up Then
                    ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) + 1
                Else
                    If e.KeyCode = Keys.Down Then
                        If Convert.ToInt32(ipOrdQty.Text) <> 0 Then ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) - 1
                    End If
                End If
            End If
        ElseIf sender.ToString.Trim = "FarPoint.Win.Input.FpCurrency" Then
            Dim MyFpControl2 As FarPoint.Win.Input.FpCurrency
            MyFpControl2 = CType(sender, FarPoint.Win.Input.FpCurrency)
            If CStr(MyFpControl2.Name) = CStr(ipOrdPrice.Name) Then 'Price
                PassVal = ipOrdPrice.Value
                If TickSize <> 0 Then
                    If e.KeyCode = Keys.Up Then
                        ' An off-tick price is rounded up to the next tick. With TickSize 5, 10.02
                        ' gives 1002 Mod 5 = 2, and adding (5-2)/100 gives 10.05. An on-tick price
                        ' moves up a full tick.
                        If (((PassVal * 100) Mod TickSize) <> 0) Then
                            PassVal = PassVal + (TickSize - ((PassVal * 100) Mod TickSize)) / 100
                        Else
                            PassVal = PassVal + CDbl(TickSize) / 100
                        End If
                        ipOrdPrice.Value = PassVal
                    ElseIf e.KeyCode = Keys.Down Then
                        ' A zero price is not lowered. An off-tick price drops to the tick below,
                        ' so 10.02 becomes 10.00, and an on-tick price drops by a full tick, so
                        ' 0.05 becomes 0.00.
                        If PassVal <> 0 Then
                            If (((PassVal * 100) Mod TickSize) <> 0) Then
                                PassVal = PassVal - ((PassVal * 100) Mod TickSize) / 100
                            Else
                                PassVal = PassVal - CDbl(TickSize) / 100
                            End If
                            ipOrdPrice.Value = PassVal
                        End If
                    End If
                End If

            End If
        End If
        frmOrderDCMod_KeyDown(sender, e)
    End Sub
    Private Sub chkAlertSetting_LostFocus(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Clears quantity and price. Because the price passed on is zero, the call below takes the
    ''' beep-and-error branch.
    ''' </summary>
    Function UpdateMe()
        Dim PassVal As Int32 = 0
        Dim PassPrice As Decimal = 0.0


        ipOrdQty.Value = PassVal
        ipOrdPrice.Value = PassPrice
        ShowMsgAndBeep(PassPrice)
    End Function
    ''' <summary>
    ''' A zero price is read as no opposite order, so it beeps and shows an error. Any other price
    ''' clears the status text.
    ''' </summary>
    Function ShowMsgAndBeep(ByVal PassVal As Decimal)
        If PassVal = 0.0 Then
            Beep()
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch.")
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "")
            Exit Function
        End If
    End Function
    Private Sub chkSubmit2Batch_CheckedChanged(sender As Object, e As EventArgs)

        Exit Sub
    End Sub


    Private Sub cmbRetention_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRetention.SelectedIndexChanged
        ' Same rule as on LostFocus, but focus is not moved.
        If cmbRetention.SelectedIndex > 1 Then
            ipNoDays.Enabled = True

        Else
            ipNoDays.Enabled = False
        End If
    End Sub

    Private Sub chkAlertSetting_CheckedChanged(sender As Object, e As EventArgs)
        Exit Sub
    End Sub

    Private Sub btnInfo_Click(sender As Object, e As EventArgs)

    End Sub

    Public Function SetSnapQuote(ByVal tmpSeriesId As Integer)
        Return Nothing
    End Function

    ''' <summary>
    ''' A buy modification is filled from the sell side and a sell modification from the buy side.
    ''' Prices are held in hundredths, so a stored 10050 shows as 100.50. Focus then goes back to
    ''' the quantity input.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Dim intIdx As Integer

        intIdx = GetMWDCArrIdx(FillSeriesId)
        If FormType = "B" Then
            ipOrdQty.Value = MWDCArr(intIdx).SellQty
            ipOrdPrice.Value = MWDCArr(intIdx).SellPrice / 100

        Else
            ipOrdQty.Value = MWDCArr(intIdx).BuyQty
            ipOrdPrice.Value = MWDCArr(intIdx).BuyPrice / 100

        End If
        ipOrdQty.Focus(True)
    End Sub
End Class
