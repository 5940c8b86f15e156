' Order-entry window for a two-leg spread order. It resolves a spread series into its near and far
' leg series, prefills quantity and price from the market watch form (frmMWW) or from
' frmBBOSpread, and on submission writes one row into the SpreadOrders table through the shared
' OleDb connection. ConfOrder must run before submission because it sets BuySeriesId and
' SellSeriesId, which btnLimit_Click reads to choose the leg ids. FormType ("B" or "S") drives the
' colour, the title, the leg assignment and the badla type. Submission starts from the button,
' from Alt+L, or from one to three Enter presses, depending on Init settings and on whether the
' price is zero.
Imports FarPoint.Win

Public Class frmOrderSpread

    ''' <summary>
    ''' Side of the order, "B" or "S"; every branch treats anything other than "B" as the sell side.
    ''' </summary>
    Public FormType As Char
    ''' <summary>
    ''' FillSeriesId is the spread series the form was opened for; ConfOrder does nothing while it
    ''' is zero or negative. FillQty and FillPrice prefill the inputs only when there is no
    ''' frmBBOSpread.
    ''' </summary>
    Public FillSeriesId, FillQty As Integer
    Public FillPrice As Decimal
    Public ModiFormRef As frmPendingOrders
    Public ModiFlag As Boolean
    Public OrgQty As Integer
    Public OrderId As String
    Public frmMWW As frmMarketwatch
    Public frmBBOSpread As frmMWBBOSpread
    Public ExitFlag As Boolean
    ''' <summary>
    ''' Incremental search buffer for cmbClientCode. It is emptied on Enter and on the Up/Down
    ''' arrows.
    ''' </summary>
    Private FindStr As String = ""
    Private SubmitErrCode As Integer
    ''' <summary>
    ''' Leg ids filled by ConfOrder from SeriesArr. If the spread series is not found they keep
    ''' their previous values.
    ''' </summary>
    Private BuySeriesId As Integer
    Private BuySeiresName As String
    Private SellSeriesId As Integer
    Private SellSeriesName As String
    Private SpreadSeriesName As String
    ''' <summary>
    ''' Price captured when the price box gains focus or after a refill. ipOrdPrice_LostFocus
    ''' compares against it to tell whether the user edited the price.
    ''' </summary>
    Private OrgPrice As Decimal
    ''' <summary>
    ''' Toggle for the two-press Enter confirmation used when the price is non-zero.
    ''' </summary>
    Private EnterPressed As Boolean
    ''' <summary>
    ''' Step counter for the three-press Enter confirmation used for a zero (market) price. It runs
    ''' 1, 2, 3 and goes back to 1 after submitting or after any other key.
    ''' </summary>
    Private EnterPressedCntr As Byte = 1
    ''' <summary>
    ''' Price step in hundredths of a price unit, as the Up/Down arithmetic in ipClientCode_KeyDown
    ''' multiplies the price by 100 before taking the modulus; zero disables arrow stepping.
    ''' </summary>
    Public TickSize As Integer

    Public CellClickFlag As Boolean

    ''' <summary>
    ''' Resets the input enablement so the controls start unlocked on the next opening, and raises
    ''' ExitFlag while clearing ModiFlag.
    ''' </summary>
    Private Sub frmOrder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ExitFlag = True
        ModiFlag = False

        cmbClientType.Enabled = True
        ipClientCode.Enabled = True
        ipNoDays.Enabled = False
        cmbOrdType.Enabled = True

    End Sub

    ''' <summary>
    ''' Central key handler. It is also reached from the input boxes through ipClientCode_KeyDown,
    ''' so Enter, Escape and side switching work from inside those controls too.
    ''' </summary>
    Private Sub frmOrder_KeyDown(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles MyBase.KeyDown
        Dim BestSellQty, BestBuyQty As Integer
        Dim BestSellPrice, BestBuyPrice As Decimal

        BestSellQty = 0
        BestSellPrice = 0
        BestBuyQty = 0
        BestBuyPrice = 0
        Dim UnitID As Integer = 0
        Dim TmpFb As String = ""
        Dim TmpTicketNo As String = ""

        ' While the submit button is disabled, every key is swallowed, including Escape.
        If btnLimit.Enabled = False Then
            e.Handled = True
            Exit Sub
        End If

        ' Any key other than Enter abandons a half-finished confirmation and clears the feedback
        ' text, so a stray key cannot leave the next Enter submitting.
        If e.KeyCode <> Keys.Enter And (EnterPressed = True Or EnterPressedCntr > 1) Then
            EnterPressed = False
            EnterPressedCntr = 1
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "")
        End If

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then

            ' With Alt+L as the submit key, Enter does nothing; the Alt+L check at the end of this
            ' method handles submission instead.
            If Init.OrdSubmitKey = Init.eOrdSubmitKey.ALT_L Then
                Exit Sub
            End If
            ' Single-Enter mode and ENTER_ONLY both submit on the first press without any
            ' confirmation.
            If Init.SingleEnterOrderSubmission Then
                btnLimit_Click(btnLimit, Nothing)
                Exit Sub
            End If

            If Init.OrdSubmitKey = Init.eOrdSubmitKey.ENTER_ONLY Then
                btnLimit_Click(btnLimit, Nothing)
                Exit Sub
            End If

            ' A zero price needs three presses: the 1st shows a warning and the 2nd a prompt, and
            ' the 3rd submits. Example: counter 1 → warning, counter becomes 2; 2 → prompt,
            ' becomes 3; 3 → reset to 1 and btnLimit_Click.
            If ipOrdPrice.Value = 0 Then
                If EnterPressedCntr = 3 Then
                    EnterPressedCntr = 1
                    btnLimit_Click(btnLimit, Nothing)
                Else
                    If EnterPressedCntr = 1 Then
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Press ENTER to confirm Market price order!")
                    End If

                    If EnterPressedCntr = 2 Then
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Press ENTER again to Submit Order !")
                    End If

                    EnterPressedCntr += 1
                End If
            Else
                ' A non-zero price needs two presses: the first sets EnterPressed and prompts, the
                ' second clears it and submits.
                EnterPressed = Not (EnterPressed)
                If EnterPressed Then
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Press ENTER again to Submit Order !")
                Else
                    btnLimit_Click(btnLimit, Nothing)
                End If

            End If

        ElseIf e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
            ' Add/F1 switches only from sell to buy; on a buy form it does nothing. ConfOrder
            ' reruns so the legs are reassigned for the new side.
            If FormType = "S" Then
                FormType = "B"
                ConfOrder()
                ' Setting the index raises cmbOrdType_SelectedIndexChanged, which re-reads
                ' FormType from the first character of the selected text and recolours the form.
                cmbOrdType.SelectedIndex = 0
                ' Without a BBO form, the four best values are passed to frmMWW.RequeryOrdPara and
                ' read back. They start at zero, so if they come back unchanged the price is 0 and
                ' ShowMsgAndBeep reports no opposite order.
                If frmBBOSpread Is Nothing Then
                    frmMWW.RequeryOrdPara(FormType, FillSeriesId, BestSellQty, BestSellPrice, BestBuyQty, BestBuyPrice)
                    If FormType = "B" Then
                        ipOrdQty.Value = BestBuyQty
                        ipOrdPrice.Value = BestBuyPrice
                        ShowMsgAndBeep(BestBuyPrice)
                    Else
                        ipOrdQty.Value = BestSellQty
                        ipOrdPrice.Value = BestSellPrice
                        ShowMsgAndBeep(BestSellPrice)
                    End If
                Else

                    ' The string returned by setOrderProp is not used here; only the price it
                    ' leaves in ipOrdPrice is checked.
                    TmpFb = frmBBOSpread.setOrderProp(Me)
                    Me.ShowMsgAndBeep(Me.ipOrdPrice.Value)
                End If


                ' Re-baselining OrgPrice after the refill keeps the next price LostFocus from
                ' marking the leg prices "N.A.".
                OrgPrice = Me.ipOrdPrice.Value
                ' Alert defaults are reapplied last so their client and quantity override the
                ' refilled values.
                chkAlertSetting.Checked = IIf(Init.AltSetFlag = "Y", True, False)
                If chkAlertSetting.Checked Then
                    chkAlertSetting_LostFocus(chkAlertSetting, New System.EventArgs)
                End If
            End If
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then
            ' Mirror of the Add/F1 branch: switches only from buy to sell and selects order-type
            ' index 1.
            If FormType = "B" Then
                FormType = "S"
                ConfOrder()
                cmbOrdType.SelectedIndex = 1
                If frmBBOSpread Is Nothing Then
                    frmMWW.RequeryOrdPara(FormType, FillSeriesId, BestSellQty, BestSellPrice, BestBuyQty, BestBuyPrice)
                    If FormType = "B" Then
                        ipOrdQty.Value = BestBuyQty
                        ipOrdPrice.Value = BestBuyPrice
                        ShowMsgAndBeep(BestBuyPrice)
                    Else
                        ipOrdQty.Value = BestSellQty
                        ipOrdPrice.Value = BestSellPrice
                        ShowMsgAndBeep(BestSellPrice)
                    End If
                Else

                    TmpFb = frmBBOSpread.setOrderProp(Me)
                    Me.ShowMsgAndBeep(Me.ipOrdPrice.Value)
                End If


                OrgPrice = Me.ipOrdPrice.Value

                chkAlertSetting.Checked = IIf(Init.AltSetFlag = "Y", True, False)
                If chkAlertSetting.Checked Then
                    chkAlertSetting_LostFocus(chkAlertSetting, New System.EventArgs)
                End If
            End If
        End If

        ' Alt+L submits whatever the Enter settings are, and also after an Enter branch above has
        ' already run for the same key.
        If e.Alt And e.KeyCode = Keys.L Then
            btnLimit_Click(btnLimit, New System.EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' Places the form horizontally centred by frmMWW's width, with its bottom edge at frmMWW's
    ''' bottom. It then sets colours, resets the Enter state and selects the first entry in the
    ''' retention, client-type and transaction-type boxes.
    ''' </summary>
    Private Sub frmOrder_Load(ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles MyBase.Load
        If Not frmMWW Is Nothing Then
            Me.Left = CInt((frmMWW.Width - Me.Width) / 2)
            Me.Top = frmMWW.Bottom - Me.Height
        End If

        SetWindowsPara()

        EnterPressed = False
        EnterPressedCntr = 1


        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.ForeColor = System.Drawing.Color.Blue
        lblReplyText.Text = ""
        cmbRetention.SelectedIndex = 0
        cmbClientType.SelectedIndex = 0
        cmbTranType.SelectedIndex = 0

        ' Restores the checkbox from Init.AltSetFlag. Changing it to True raises
        ' chkAlertSetting_CheckedChanged, which applies the stored defaults immediately.
        chkAlertSetting.Checked = IIf(Init.AltSetFlag = "Y", True, False)

    End Sub

    ''' <summary>
    ''' Colours and titles the form by FormType and keeps cmbOrdType in step with it: index 0 for
    ''' buy, 1 for sell.
    ''' </summary>
    Private Function SetWindowsPara()
        If FormType = "B" Then
            Me.BackColor = Color.Blue
            Me.Text = "Buy Order Entry ( Ulta Badla )"
            ' When called from cmbOrdType_SelectedIndexChanged the index is already this value, so
            ' no further change event fires and the handlers do not loop.
            cmbOrdType.SelectedIndex = 0
        Else
            Me.BackColor = Color.Red
            Me.Text = "Sell Order Entry ( Sidha Badla )"
            cmbOrdType.SelectedIndex = 1
        End If
    End Function

    Private Function GetSelSeriesId() As Integer
        Return FillSeriesId
    End Function

    ''' <summary>
    ''' Index 0 fixes the client code to "own" and locks it, index 1 takes a typed code, and any
    ''' other index switches to the dropdown of institutional codes. Focus then moves to the next
    ''' relevant control.
    ''' </summary>
    Private Sub cmbClientType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles cmbClientType.LostFocus
        If cmbClientType.SelectedIndex = 0 Then
            ipClientCode.Enabled = True
            ipClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = "own"
            ipClientCode.Enabled = False
            cmbRetention.Focus()
        ElseIf cmbClientType.SelectedIndex = 1 Then
            ipClientCode.Enabled = True
            ipClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = ""
            ipClientCode.Focus()
        Else
            ipClientCode.Enabled = False
            ipClientCode.Visible = False
            cmbClientCode.Enabled = True
            cmbClientCode.Visible = True
            cmbClientCode.Focus()
        End If

        Dim i As Integer
        If cmbClientType.SelectedIndex = 2 Then
            cmbClientCode.Items.Clear()
            ' The list is rebuilt from InstClientArr starting at element 1 and stopping three
            ' short of its length, so element 0 and the last two elements are never offered.
            For i = 1 To InstClientArr.GetLength(0) - 3
                cmbClientCode.Items.Add(InstClientArr(i).ClientCode)
            Next
        Else
            cmbClientCode.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Only a zero quantity fails; price, client code and retention are not checked here.
    ''' </summary>
    Public Function ValidateOk() As Boolean
        Dim Ret As Boolean = True

        If ipOrdQty.Value = 0 Then
            Ret = False
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Builds and runs one INSERT into SpreadOrders. Any failure, from validation, conversion or
    ''' the database, ends in the catch block and is shown in the feedback label, leaving the inputs
    ''' as they were.
    ''' </summary>
    Private Sub btnLimit_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) _
                Handles btnLimit.Click
        Dim SqlStr As String
        Dim Cmd As OleDb.OleDbCommand
        Dim ClCode As String
        Dim Days As Integer = 0
        Dim OrdId As String

        OrdId = ""

        Try

            If ValidateOk() = False Then
                Throw New Exception("Quantity less than Floor Depth(1).")
            End If

            SqlStr = "INSERT INTO SpreadOrders(BadlaType, SpreadSeriesId, NrMthSeriesId, NrMthSeriesPrice, FrMthSeriesId, FrMthSeriesPrice, Qty,RemQty, Price, ClientType, ClientCode," _
                            & "Retention, Days, OrdType, OrdDateTime,UnderProcessFlag,TraderCode,MemberCode, OrderId, LastGroupNo, DelFlag)"
            SqlStr = SqlStr & " VALUES(@BadlaType, @SpreadSeriesId, @NrMthSeriesId, @NrMthSeriesPrice, @FrMthSeriesId, @FrMthSeriesPrice, @Qty,RemQty, @Price, @ClientType, @ClientCode," _
                            & "@Retention, @Days, @OrdType, @OrdDateTime, @UnderProcessFlag,@TraderCode,@MemberCode,@OrderId, @LastGroupNo, @DelFlag)"

            ' OleDb matches parameters by their order in the command rather than by name, so the
            ' order of the Parameters.Add calls below matters.
            Cmd = New OleDb.OleDbCommand(SqlStr, Cn)

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@BadlaType", OleDb.OleDbType.VarChar))
            ' Buy forms are stored as badla type "U", everything else as "S".
            Cmd.Parameters("@BadlaType").Value = IIf(FormType = "B", "U", "S")
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@SpreadSeriesId", OleDb.OleDbType.Integer))
            Cmd.Parameters("@SpreadSeriesId").Value = FillSeriesId
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@NrMthSeriesId", OleDb.OleDbType.Integer))
            ' In both cases this picks the leg that ConfOrder took from NearSeriesId: BuySeriesId
            ' on a buy form, SellSeriesId on a sell form. The far-month id below picks the other
            ' leg.
            Cmd.Parameters("@NrMthSeriesId").Value = IIf(FormType = "S", SellSeriesId, BuySeriesId)

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@NrMthSeriesPrice", OleDb.OleDbType.Decimal))
            ' Leg prices are read back from the labels with Val. After the user edits the price,
            ' the labels read "N.A.", which Val turns into 0.
            Cmd.Parameters("@NrMthSeriesPrice").Value = IIf(FormType = "S", Val(lblOrdPriceNear.Text), Val(lblOrderFarPrice.Text))
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@FrMthSeriesId", OleDb.OleDbType.Integer))
            Cmd.Parameters("@FrMthSeriesId").Value = IIf(FormType = "B", SellSeriesId, BuySeriesId)

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@FrMthSeriesPrice", OleDb.OleDbType.Decimal))
            Cmd.Parameters("@FrMthSeriesPrice").Value = IIf(FormType = "B", Val(lblOrdPriceNear.Text), Val(lblOrderFarPrice.Text))

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Qty", OleDb.OleDbType.Integer))
            Cmd.Parameters("@Qty").Value = ipOrdQty.Value
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@RemQty", OleDb.OleDbType.Integer))
            Cmd.Parameters("@RemQty").Value = ipOrdQty.Value
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Price", OleDb.OleDbType.Decimal))
            Cmd.Parameters("@Price").Value = ipOrdPrice.Value
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@ClientType", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@ClientType").Value = cmbClientType.Text

            ' Own-account and typed codes are padded to 12 characters through PadR; a code chosen
            ' from the dropdown is stored as is.
            If cmbClientType.Text = "O" Then
                ClCode = PadR("OWN", 12)
            ElseIf cmbClientType.Text = "N" Then
                ClCode = PadR(ipClientCode.Text, 12)
            Else
                ClCode = cmbClientCode.Text
            End If

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@ClientCode", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@ClientCode").Value = ClCode

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Retention", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@Retention").Value = cmbRetention.Text

            ' GTD takes the day count from ipNoDays, GFD counts as 1 day, and any other retention
            ' stores 0.
            If cmbRetention.Text = "GTD" Then
                Days = ipNoDays.Value
            ElseIf cmbRetention.Text = "GFD" Then
                Days = 1
            End If

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Days", OleDb.OleDbType.Integer))
            Cmd.Parameters("@Days").Value = Days

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@OrdType", OleDb.OleDbType.VarChar))
            ' Only the first character of the transaction type is stored. An empty text makes
            ' Substring throw, which the catch block reports.
            Cmd.Parameters("@OrdType").Value = cmbTranType.Text.Substring(0, 1)

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@OrdDateTime", OleDb.OleDbType.Date))
            Cmd.Parameters("@OrdDateTime").Value = Now
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@UnderProcessFlag", OleDb.OleDbType.Boolean))
            Cmd.Parameters("@UnderProcessFlag").Value = False
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@TraderCode", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@TraderCode").Value = Init.TraderCd
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@MemberCode", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@MemberCode").Value = Init.MemberCd


            ' The order id is obtained just before execution so it is shown in the success
            ' message.
            OrdId = GetOrderId(FillSeriesId)
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@OrderId", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@OrderId").Value = OrdId

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@LastGroupNo", OleDb.OleDbType.Integer))
            Cmd.Parameters("@LastGroupNo").Value = 0

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@DelFlag", OleDb.OleDbType.Boolean))
            Cmd.Parameters("@DelFlag").Value = False

            ' The record starts with remaining quantity equal to quantity, not under process and
            ' not deleted.
            Cmd.ExecuteNonQuery()


            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Accepted OrderId " & OrdId & ".")


            ' The near leg is passed (SellSeriesId for sell, BuySeriesId for buy, as assigned in
            ' ConfOrder) so the spread monitor refreshes that series.
            SpreadMon.UpdateMktChangeArr(IIf(FormType = "S", SellSeriesId, BuySeriesId))

            ' With alert settings on, the stored defaults are reapplied for the next order.
            ' Otherwise the client resets to own and the quantity to 0, while the price is kept.
            If chkAlertSetting.Checked Then
                chkAlertSetting_LostFocus(chkAlertSetting, New System.EventArgs)
            Else
                cmbClientType.SelectedIndex = 0
                ipOrdQty.Value = 0
                ipClientCode.Enabled = False
                ipClientCode.Text = "OWN"
                ipClientCode.Visible = True
                cmbClientCode.Visible = False
            End If

            ipOrdQty.Focus()

        Catch ex As Exception
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, ex.Message.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Re-derives FormType from the order-type text when the box loses focus, in case it was typed
    ''' rather than selected.
    ''' </summary>
    Private Sub cmbOrdType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles cmbOrdType.LostFocus
        Dim best_sell_qty As Integer = 0
        Dim best_sell_price As Decimal = 0
        FormType = Mid(cmbOrdType.Text, 1, 1)
        SetWindowsPara()
    End Sub

    ''' <summary>
    ''' The first two retention entries take no day count; later entries enable ipNoDays and move
    ''' focus to it.
    ''' </summary>
    Private Sub cmbRetention_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles cmbRetention.LostFocus
        If cmbRetention.SelectedIndex <= 1 Then
            ipNoDays.Enabled = False
        Else
            ipNoDays.Enabled = True
            Me.ActiveControl = ipNoDays
        End If
    End Sub

    Private Sub frmOrder_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles MyBase.Scroll

    End Sub


    ''' <summary>
    ''' Resolves the spread series into its legs and fills the header, leg labels and, without a BBO
    ''' form, the quantity and price. It does nothing when FillSeriesId is not positive and returns
    ''' True in every case.
    ''' </summary>
    Public Function ConfOrder() As Boolean
        Dim i, j As Integer
        Dim BqId, SqId As Integer
        Dim BuyPrice As Decimal
        Dim SellPrice As Decimal
        If FillSeriesId > 0 Then
            lblSeriesName.Text = GetAssetCode(GetProductIdfromSeriesId(GetSelSeriesId())) & "-" & _
                                GetSeriesContractMonth(GetSelSeriesId())
            lblSeriesBuy.Text = "Buy: "
            lblSeriesSell.Text = "Sell: "


            ' Despite their names, BqId and SqId hold the best quantities; each side is appended
            ' only when its quantity is positive.
            If frmBBOSpread Is Nothing Then
                frmMWW.RequeryOrdPara("", FillSeriesId, BqId, BuyPrice, SqId, SellPrice)
                If BqId > 0 Then
                    lblSeriesBuy.Text = lblSeriesBuy.Text & CStr(BqId) & "@" & Format((BuyPrice), "#####0.00")
                End If
                If SqId > 0 Then
                    lblSeriesSell.Text = lblSeriesSell.Text & CStr(SqId) & "@" & Format((SellPrice), "#####0.00")
                End If
            End If

            ' Linear search of SeriesArr for the spread series. A buy takes the near leg as
            ' BuySeriesId and the far leg as SellSeriesId; a sell swaps them.
            For j = 0 To SeriesArr.Length - 1
                If SeriesArr(j).SeriesId = FillSeriesId Then
                    If FormType = "B" Then
                        BuySeriesId = SeriesArr(j).NearSeriesId
                        SellSeriesId = SeriesArr(j).FarSeriesId
                    Else
                        SellSeriesId = SeriesArr(j).NearSeriesId
                        BuySeriesId = SeriesArr(j).FarSeriesId
                    End If
                    Exit For
                End If
            Next

            lblNearMonth.Text = "SELL " & GetSeriesCode(BuySeriesId)
            lblSellAssetCode.Text = GetAssetCode(GetProductIdfromSeriesId(BuySeriesId))
            lblSellProdType.Text = SeriesArr(FindSeriesId(BuySeriesId)).ProdType
            lblSellMaturity.Text = GetSeriesContractMonth(BuySeriesId)

            lblFarMonth.Text = "BUY " & GetSeriesCode(SellSeriesId)
            lblBuyAssestCode.Text = GetAssetCode(GetProductIdfromSeriesId(SellSeriesId))
            lblBuyProdType.Text = SeriesArr(FindSeriesId(SellSeriesId)).ProdType
            lblBuyMaturity.Text = GetSeriesContractMonth(SellSeriesId)

            ' With a BBO form, leg prices, quantity and price are left for
            ' frmBBOSpread.setOrderProp, called from the Shown and key handlers.
            If frmBBOSpread Is Nothing Then
                lblOrdPriceNear.Text = Format(GetSeriesPrice(BuySeriesId, "B"), "#####0.00")
                lblOrderFarPrice.Text = Format(GetSeriesPrice(SellSeriesId, "S"), "#####0.00")

                ipOrdQty.Value = FillQty
                ipOrdPrice.Value = FillPrice
                ShowMsgAndBeep(FillPrice)
            End If

            ipOrdQty.Focus()

            i = FindSeriesId(FillSeriesId)

        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs after the form is visible so ConfOrder can set focus. It then lets frmBBOSpread fill
    ''' the order and applies alert defaults last.
    ''' </summary>
    Private Sub frmOrder_Shown(ByVal sender As Object, _
                ByVal e As System.EventArgs) _
                Handles MyBase.Shown

        Dim TmpFb As String = ""
        ' Must precede setOrderProp so the leg ids and labels are in place before the BBO form
        ' fills the order.
        Me.ConfOrder()


        If Not frmBBOSpread Is Nothing Then
            TmpFb = frmBBOSpread.setOrderProp(Me)
            Me.ShowMsgAndBeep(Me.ipOrdPrice.Value)
        End If

        ' Alert defaults run after any prefill so their quantity and client take precedence.
        If chkAlertSetting.Checked Then
            chkAlertSetting_LostFocus(chkAlertSetting, New System.EventArgs)
            ipOrdQty.Focus()
        End If
    End Sub


    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cmbClientCode.Enter
        FindStr = ""
    End Sub

    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles cmbClientCode.KeyPress
        FindItemHelpString(sender, e)
    End Sub

    ''' <summary>
    ''' Type-ahead search for the client-code dropdown. Example with items "AB12" and "AC34": typing
    ''' A selects AB12, C extends the buffer to "AC" and selects AC34, and X finds no "ACX" and is
    ''' dropped from the buffer.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim comboBox1 As System.Windows.Forms.ComboBox = _
            DirectCast(sender, System.Windows.Forms.ComboBox)

        ' Printable keys are always marked handled so the combo's own typing does not replace the
        ' search result.
        If Char.IsLetterOrDigit(e.KeyChar) <> 0 Or Char.IsPunctuation(e.KeyChar) <> 0 _
        Or Char.IsWhiteSpace(e.KeyChar) <> 0 Then
            FindStr &= e.KeyChar
            Dim index As Integer = comboBox1.FindString(FindStr)
            If index <> -1 Then
                comboBox1.SelectedIndex = index
            Else
                ' A character that matches nothing is removed again, so the buffer always holds a
                ' prefix that was found.
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If
            e.Handled = True

        End If

        ' Backspace (code 8) shortens the buffer and searches again. Once the buffer is empty the
        ' first item is selected.
        If Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If ((FindStr.Length) <> 0) Then
                Dim index As Integer = comboBox1.FindString(FindStr)
                If index <> -1 Then
                    comboBox1.SelectedIndex = index
                End If
                e.Handled = True
            Else
                comboBox1.SelectedIndex = 0
                e.Handled = True
            End If
        End If
        ' Highlights the matched prefix length in the selected text.
        comboBox1.SelectionLength = FindStr.Length

    End Sub

    ''' <summary>
    ''' Arrow navigation starts a fresh search, so the next typed character is matched from the
    ''' beginning.
    ''' </summary>
    Private Sub FindCboHelp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
            Handles cmbClientCode.KeyDown
        Dim cbo As System.Windows.Forms.ComboBox
        cbo = sender

        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            FindStr = ""
            cbo.SelectedText = ""
        End If

    End Sub

    ''' <summary>
    ''' Snapshot taken on entry so ipOrdPrice_LostFocus can tell whether the user changed the price.
    ''' </summary>
    Private Sub ipOrdPrice_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles ipOrdPrice.GotFocus
        OrgPrice = ipOrdPrice.Value
    End Sub

    ''' <summary>
    ''' Shared key handler for the quantity, price, days and client-code inputs. It tells the
    ''' controls apart by the type name returned by ToString, adds arrow stepping, and always
    ''' forwards the key to frmOrder_KeyDown.
    ''' </summary>
    Private Sub ipClientCode_KeyDown(ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.KeyEventArgs) _
                    Handles ipOrdQty.KeyDown, ipOrdPrice.KeyDown, ipNoDays.KeyDown, ipClientCode.KeyDown
        Dim TmpPrice As Decimal = 0

        If sender.ToString = "FarPoint.Win.Input.FpInteger" Then
            Dim TxtBox As FarPoint.Win.Input.FpInteger = sender
            If TxtBox.Name = ipOrdQty.Name Then
                ' Quantity steps by 1 and never goes below 0 with the Down arrow.
                If e.KeyCode = Keys.Up Then
                    ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) + 1
                ElseIf e.KeyCode = Keys.Down Then
                    If Convert.ToInt32(ipOrdQty.Text) <> 0 Then
                        ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) - 1
                    End If
                End If
            End If

        ElseIf sender.ToString.Trim = "FarPoint.Win.Input.FpCurrency" Then
            Dim TxtBox As FarPoint.Win.Input.FpCurrency = sender
            If TxtBox.Name = ipOrdPrice.Name Then

                TmpPrice = ipOrdPrice.Value
                ' Up/Down move the price to the next tick boundary. The price is scaled by 100 so
                ' the remainder is taken in hundredths.
                If TickSize <> 0 Then
                    If e.KeyCode = Keys.Up Then
                        ' Example with TickSize 5 and price 100.03: 10003 Mod 5 = 3, so Up adds
                        ' (5-3)/100 and gives 100.05. From an aligned 100.05 it adds 0.05 and
                        ' gives 100.10.
                        If ((TmpPrice * 100) Mod TickSize) <> 0 Then
                            TmpPrice = TmpPrice + ((TickSize - ((TmpPrice * 100) Mod TickSize)) / 100)
                        Else
                            TmpPrice = TmpPrice + ((TickSize / 100))
                        End If
                        ipOrdPrice.Value = TmpPrice
                    ElseIf e.KeyCode = Keys.Down Then
                        ' Down first snaps to the lower boundary. Example: 100.03 loses 3/100 and
                        ' becomes 100.00; an aligned 100.05 loses a full tick and becomes 100.00.
                        If ((TmpPrice * 100) Mod TickSize) <> 0 Then
                            TmpPrice = TmpPrice - (((TmpPrice * 100) Mod TickSize) / 100)
                        Else
                            TmpPrice = TmpPrice - ((TickSize / 100))
                        End If
                        ipOrdPrice.Value = TmpPrice
                    End If
                End If
            End If
        End If
        ' Forwarding lets Enter, Escape, Add/Subtract and Alt+L act while one of these inputs has
        ' focus.
        frmOrder_KeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Reapplies the first stored alert setting when the box is checked. It exits quietly if no
    ''' settings are stored.
    ''' </summary>
    Private Sub chkAlertSetting_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlertSetting.LostFocus
        If chkAlertSetting.Checked = False Then Exit Sub
        Dim AltClass As AlertMainSettingsClass = New AlertMainSettingsClass()
        Dim AltClasRead As AlertMainClass

        AltClass.ReadSettings()
        If AltClass.AltDet.Count = 0 Then
            Exit Sub
        End If
        AltClasRead = AltClass.AltDet(0)
        ' Both comma lists must have at least three entries. DefaultValue index 1 is the client
        ' type letter and index 2 the client code; Quantity index 2 is the default quantity.
        Dim defaultvalue = AltClasRead.DefaultValue.Split(",")
        Dim Qty = AltClasRead.Quantity.Split(",")
        ' The stored quantity replaces the current one only when positive.
        ' chkAlertSetting_CheckedChanged applies it even when zero.
        If Val(Qty(2)) > 0 Then
            ipOrdQty.Value = Val(Qty(2))
        End If
        Select Case defaultvalue(1)
            Case "O"
                cmbClientType.SelectedIndex = 0
                ipClientCode.Visible = True
                ipClientCode.Enabled = False
                cmbClientCode.Visible = False
                ipClientCode.Text = "OWN"
            Case "N"
                cmbClientType.SelectedIndex = 1
                ipClientCode.Visible = True
                ipClientCode.Enabled = True
                cmbClientCode.Visible = False
                ipClientCode.Text = defaultvalue(2)
            Case "I"
                cmbClientType.SelectedIndex = 2
                ipClientCode.Visible = False
                cmbClientCode.Visible = True
                cmbClientCode.Text = defaultvalue(2)
        End Select
    End Sub

    ''' <summary>
    ''' Runs on every order-type change, including the ones SetWindowsPara and the side-switch keys
    ''' make, keeping FormType, colour and title in step with the box.
    ''' </summary>
    Private Sub cmbOrdType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrdType.SelectedIndexChanged
        Dim best_sell_qty As Integer = 0
        Dim best_sell_price As Decimal = 0
        FormType = Mid(cmbOrdType.Text, 1, 1)
        SetWindowsPara()
    End Sub

    ''' <summary>
    ''' Clears quantity and price to zero. Because the price passed on is zero, this always beeps
    ''' and shows the no-opposite-order message.
    ''' </summary>
    Public Function UpdateMe()
        Dim BestSellQty As Integer = 0
        Dim BestSellPrice As Decimal = 0

        ipOrdQty.Value = BestSellQty
        ipOrdPrice.Value = BestSellPrice
        ShowMsgAndBeep(BestSellPrice)
    End Function

    ''' <summary>
    ''' A zero price beeps and shows an error. Any other price shows an empty warning, which clears
    ''' the previous message.
    ''' </summary>
    Public Function ShowMsgAndBeep(ByVal PassVal As Decimal)

        If PassVal = 0 Then
            Beep()
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch.")
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "")
        End If

    End Function

    ''' <summary>
    ''' Same enablement rule as cmbRetention_LostFocus but without moving focus, so it can run
    ''' during programmatic changes.
    ''' </summary>
    Private Sub cmbRetention_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRetention.SelectedIndexChanged
        If cmbRetention.SelectedIndex <= 1 Then
            ipNoDays.Enabled = False
        Else
            ipNoDays.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same layout rules as cmbClientType_LostFocus but without moving focus, so setting
    ''' SelectedIndex from code does not jump the cursor.
    ''' </summary>
    Private Sub cmbClientType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
               Handles cmbClientType.SelectedIndexChanged
        If cmbClientType.SelectedIndex = 0 Then
            ipClientCode.Enabled = True
            ipClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = "own"
            ipClientCode.Enabled = False
        ElseIf cmbClientType.SelectedIndex = 1 Then
            ipClientCode.Enabled = True
            ipClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = ""
        Else
            ipClientCode.Enabled = False
            ipClientCode.Visible = False
            cmbClientCode.Enabled = True
            cmbClientCode.Visible = True
        End If

        Dim i As Integer
        If cmbClientType.SelectedIndex = 2 Then
            cmbClientCode.Items.Clear()
            For i = 1 To InstClientArr.GetLength(0) - 3
                cmbClientCode.Items.Add(InstClientArr(i).ClientCode)
            Next
        Else
            cmbClientCode.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Persists the checkbox state in Init.AltSetFlag, which later forms read on load. Checking
    ''' applies the stored defaults; unchecking restores own-account and the market-watch best
    ''' values.
    ''' </summary>
    Private Sub chkAlertSetting_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlertSetting.CheckedChanged
        Dim AltClass As AlertMainSettingsClass = New AlertMainSettingsClass()
        Dim AltClasRead As AlertMainClass
        Dim StrArr, QtyArr As String()
        Dim BestBuyQty As Integer = 0
        Dim BestBuyPrice As Decimal = 0
        Dim BestSellQty As Integer = 0
        Dim BestSellPrice As Decimal = 0
        Dim SelectSeriesId As Integer = 0

        ' Written before the settings are read, so the flag is stored even when no settings exist.
        Init.AltSetFlag = IIf(chkAlertSetting.Checked, "Y", "N")
        If chkAlertSetting.Checked Then
            AltClass.ReadSettings()
            If AltClass.AltDet.Count = 0 Then
                Exit Sub
            End If
            AltClasRead = AltClass.AltDet(0)
            StrArr = AltClasRead.DefaultValue.Split(",")
            QtyArr = AltClasRead.Quantity.Split(",")
            ' Unlike chkAlertSetting_LostFocus, the stored quantity is applied even when it is
            ' zero.
            ipOrdQty.Value = Val(QtyArr(2))
            Select Case StrArr(1)
                Case "O"
                    cmbClientType.SelectedIndex = 0
                    ipClientCode.Visible = True
                    ipClientCode.Enabled = False
                    cmbClientCode.Visible = False
                    ipClientCode.Text = "OWN"
                Case "N"
                    cmbClientType.SelectedIndex = 1
                    ipClientCode.Visible = True
                    ipClientCode.Enabled = True
                    cmbClientCode.Visible = False
                    ipClientCode.Text = StrArr(2)
                Case "I"
                    cmbClientType.SelectedIndex = 2
                    ipClientCode.Visible = False
                    cmbClientCode.Visible = True
                    cmbClientCode.Text = StrArr(2)
            End Select
        Else
            ' Unchecking refills from frmMWW without checking frmBBOSpread, so frmMWW must be set
            ' whenever this can run.
            cmbClientType.SelectedIndex = 0
            ipClientCode.Visible = True
            ipClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = "OWN"
            FormType = Mid(cmbOrdType.Text, 1, 1)
            SelectSeriesId = GetSelSeriesId()
            ' FormType was just re-read from the order-type box, so the refilled side follows that
            ' box.
            frmMWW.RequeryOrdPara(FormType, SelectSeriesId, BestSellQty, BestSellPrice, BestBuyQty, BestBuyPrice)

            If FormType = "B" Then
                ipOrdQty.Value = BestBuyQty
                ipOrdPrice.Value = BestBuyPrice
                ShowMsgAndBeep(BestBuyPrice)
            Else
                ipOrdQty.Value = BestSellQty
                ipOrdPrice.Value = BestSellPrice
                ShowMsgAndBeep(BestSellPrice)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Client codes accept only digits, upper-case letters and backspace; all other characters are
    ''' dropped.
    ''' </summary>
    Private Sub ipClientCode_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ipClientCode.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsUpper(e.KeyChar)) And Not (e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up a leg's best buy or sell price in MWArr by series id with a linear scan. BorS "B"
    ''' means buy; anything else means sell.
    ''' </summary>
    Function GetSeriesPrice(ByVal SeriesId As Integer, ByVal BorS As String) As Decimal
        Dim i As Integer
        For i = 0 To MWArr.Length - 1
            If MWArr(i).SeriesId = SeriesId Then
                If BorS = "B" Then
                    GetSeriesPrice = MWArr(i).BuyPrice
                Else
                    GetSeriesPrice = MWArr(i).SellPrice
                End If

                Exit For
            End If
        Next
        ' The matched value is divided by 100, so 12345 becomes 123.45. With no match the result
        ' stays 0.
        GetSeriesPrice = GetSeriesPrice / 100
    End Function


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    End Sub

    ''' <summary>
    ''' An edited price no longer matches the leg prices, so both legs are shown as "N.A.";
    ''' btnLimit_Click then stores 0 for them through Val.
    ''' </summary>
    Private Sub ipOrdPrice_LostFocus(sender As Object, e As EventArgs) Handles ipOrdPrice.LostFocus
        If OrgPrice <> ipOrdPrice.Value Then
            lblOrdPriceNear.Text = "N.A."
            lblOrderFarPrice.Text = "N.A."
        End If
    End Sub

    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

End Class
