' Order-entry form that turns the values in its controls into a binary order request, sends it
' through Init.NIML_MsgBridge, and waits for the reply by pumping messages until a byte array
' appears in Me.Tag. The caller sets the public fields (FormType, FillSeriesId, FillQty,
' FillPrice, ModiFlag, frmMWW or frmBBO) before showing the form. Load fills the combos, then
' Shown calls ConfOrder, which copies in either the fill values or the active pending-order grid
' row. btnLimit_Click validates the input and either calls ModifyOrder or builds an add request
' laid out by eOrderDCReq. A successful add is appended by SaveToFile as one pipe-delimited line,
' and SetSnapQuote refreshes the quote panel by comparing Init.MWDCArr with the values the labels
' already show.
Imports FarPoint.Win.Spread

Public Class frmOrderDC

    ''' <summary>
    ''' "B" selects the buy title, blue background and cmbOrdType index 0 in SetWindowsPara, and any
    ''' other character is treated as sell. It is rewritten from the first character of cmbOrdType's
    ''' text whenever that combo changes.
    ''' </summary>
    Public FormType As Char
    ''' <summary>
    ''' Series to prefill. A value above zero makes ConfOrder look up the series and fill the
    ''' controls. SetSnapQuote, btnRefresh_Click and price arrow-stepping all key on this id rather
    ''' than on the combo selection.
    ''' </summary>
    Public FillSeriesId As Int32

    ''' <summary>
    ''' Copied unchanged into the FutContractId field of every add request.
    ''' </summary>
    Public FillFContractId As Int32

    ''' <summary>
    ''' FillQty and FillPrice reach the controls only through ConfOrder, and only when FillSeriesId
    ''' is above zero.
    ''' </summary>
    Public FillQty As Int32
    Public FillPrice As Decimal
    Public ModiFormRef As frmPendingOrdersDC
    ''' <summary>
    ''' When True, ConfOrder loads the active row of frmPendingOrders.MainGrid and locks the
    ''' identifying controls, and btnLimit_Click routes to ModifyOrder instead of building an add
    ''' request. FormClosing clears it.
    ''' </summary>
    Public ModiFlag As Boolean
    ''' <summary>
    ''' Quantity taken from the grid row when a modify is loaded. ModifyOrder sends the difference
    ''' from it: an original of 10 and a new entry of 7 send -3.
    ''' </summary>
    Public OrgQty As Int32
    ''' <summary>
    ''' Trimmed and padded to 16 bytes at offset 26 of the modify request, so it must be at most 16
    ''' characters after trimming.
    ''' </summary>
    Public OrderId As String
    Public frmMWW As frmMarketwatchDC
    Public frmBBO As frmMWDCBBO
    ''' <summary>
    ''' Stops the reply wait loops. It is set by FormClosing, and by the add loop itself once Tag
    ''' holds an array.
    ''' </summary>
    Public ExitFlag As Boolean
    ''' <summary>
    ''' Set at the end of ConfOrder, so cmbAssetCode_LostFocus ignores focus changes made while the
    ''' form is still being filled.
    ''' </summary>
    Public ConfFlag As Boolean = False
    ''' <summary>
    ''' Prefix typed so far for the incremental search in cmbAssetCode and cmbClientCode. It is
    ''' reset on Enter and on the Up and Down keys.
    ''' </summary>
    Private FindStr As String = ""
    ''' <summary>
    ''' 0 lets btnLimit_Click run its post-submit reset. 1 marks a failed transmission or a
    ''' non-success reply, which keeps the entered values on screen.
    ''' </summary>
    Private SubmitErrCode As Int32
    ''' <summary>
    ''' Armed by the first Enter in two-Enter mode, so the second Enter submits.
    ''' </summary>
    Private EnterPressed As Boolean
    ''' <summary>
    ''' Tick in scaled price units, that is the price multiplied by PriceDenom. Zero disables
    ''' arrow-key price stepping, because the check compares with Nothing, which is 0 for a number.
    ''' </summary>
    Public TickSize As Int32
    ''' <summary>
    ''' Shown by SetSnapQuote for a zero value. Val reads "0.00" and "0" back as zero, so the next
    ''' refresh treats that field as having no previous value.
    ''' </summary>
    Public BlnkPriceStr As String = "0.00"
    Public BlnkQtyStr As String = "0"
    Public CellClickFlag As Boolean
    ''' <summary>
    ''' Index into Init.SeriesDCArr. Most methods recompute it from the cmbAssetCode selection just
    ''' before they use it.
    ''' </summary>
    Public IdxSeriesDCArr As Int32


    Public Enum eOrderType
        Limit = 0
    End Enum

    Public Enum eRetentionType
        GFD = 0
    End Enum

    ''' <summary>
    ''' Byte offsets (plain names) and byte counts (_Len names) of the add request. The offsets are
    ''' passed as the Array.Copy destination index and the counts as the length. The fields are
    ''' contiguous: ContractId 70 plus 4 gives OrdQty 74, and ClientCd 86 plus 25 gives OrdRetention
    ''' 111.
    ''' </summary>
    Public Enum eOrderDCReq
        ContractId = 70
        OrdQty = 74
        OrdPrice = 78
        ProtPrice = 82
        OrdDays = 84
        ClientCd = 86
        OrdRetention = 111
        ClientType = 114
        OrdType = 115
        BSFlag = 116
        FutContractId = 117
        OrderTimeTick = 121
        ContractId_Len = 4
        OrdQty_Len = 4
        OrdPrice_Len = 4
        ProtPrice_Len = 2
        OrdDays_Len = 2
        ClientCd_Len = 25
        OrdRetention_Len = 3
        ClientType_Len = 1
        OrdType_Len = 1
        BSFlag_Len = 1
        FutContractId_Len = 4
        OrderTimeTick_Len = 8
    End Enum


    ''' <summary>
    ''' Offsets read from the add reply by SaveToFile. OrderId at 234 plus 25 bytes ends where
    ''' TimeStamp begins at 259, the same offset SaveToFile passes as a literal.
    ''' </summary>
    Public Enum eOrderDCReply
        ContractId = 230
        OrderId = 234
        TimeStamp = 259
        RRFlag = 267
        OrdQty = 268
        FutContractId = 272
        ContractId_Len = 4
        OrderId_Len = 25
        TimeStamp_Len = 8
        RRFlag_Len = 1
        OrdQty_Len = 4
        FutContractId_Len = 4
    End Enum


    ''' <summary>
    ''' Delete-request layout, contiguous from ContractId at 70 through OrderId (25 bytes) to BSFlag
    ''' at 99, OrdType at 100 and FutContractId at 101.
    ''' </summary>
    Public Enum eOrderDCDelReq
        ContractId = 70
        OrderId = 74
        BSFlag = 99
        OrdType = 100
        FutContractId = 101
        ContractId_Len = 4
        OrderId_Len = 25
        BSFlag_Len = 1
        OrdType_Len = 1
        FutContractId_Len = 4
    End Enum

#Region "Reply Fields"

    Public Enum FldReply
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

#End Region

    ''' <summary>
    ''' Setting ExitFlag ends the add-order and modify wait loops if the form closes while one is
    ''' pumping messages. The enabled states restored here are the ones ConfOrder locks in modify mode.
    ''' </summary>
    Private Sub frmOrderDC_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any add or modify loop that is still running exits on its next check and skips reply
        ' handling, because Tag then still holds the placeholder Button.
        ExitFlag = True
        ModiFlag = False
        cmbClientType.Enabled = True
        ipClientCode.Enabled = True
        ' Restores the default of a retention index of 0 or 1, which keeps the days input
        ' disabled. ConfOrder enables it in modify mode.
        ipNoDays.Enabled = False
        cmbOrdType.Enabled = True
        Init.RTAFlag = True
    End Sub

    ''' <summary>
    ''' Also called directly by ipClientCode_KeyDown, so the input controls share these shortcuts.
    ''' Submission has three modes: ALT_L ignores Enter, SingleEnterOrderSubmission or ENTER_ONLY
    ''' submits on the first Enter, and otherwise the first Enter arms a prompt and the second
    ''' submits.
    ''' </summary>
    Private Sub frmOrderDC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim PassVal As Integer = 0
        Dim ProtPrice As Integer = 0
        Dim tmpNoDes As Integer = 0
        Dim MsgFlag As String = ""
        ' A disabled btnLimit means a request is waiting for its reply, so every key is swallowed
        ' rather than allowed to start a second submit during DoEvents.
        If btnLimit.Enabled = False Then
            e.Handled = True
            Exit Sub
        End If
        ' Any key other than Enter disarms a pending first Enter and clears its prompt, so the
        ' next Enter starts the two-step cycle again.
        If e.KeyCode <> Keys.Enter And EnterPressed = True Then
            EnterPressed = False
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "")
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            ' With ALT_L, Enter does nothing and only the Alt+L check below can submit.
            If Init.OrdSubmitKey = eOrdSubmitKey.ALT_L Then
                GoTo AltLblk
            End If

            If Init.SingleEnterOrderSubmission = True Then
                btnLimit_Click(btnLimit, Nothing)
            Else

                If Init.OrdSubmitKey = eOrdSubmitKey.ENTER_ONLY Then
                    btnLimit_Click(btnLimit, Nothing)
                Else

                    ' Toggling means every second Enter submits. The btnLimit check guards against
                    ' a click already under way.
                    EnterPressed = Not (EnterPressed)
                    If EnterPressed = True Then
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Press ENTER again to Submit Order !")
                    Else
                        If btnLimit.Enabled = True Then btnLimit_Click(btnLimit, Nothing)
                    End If
                End If

            End If
        End If
AltLblk:
        ' Reached by every key that gets past the disabled-button check, so Alt+L submits in any
        ' OrdSubmitKey mode.
        If e.Alt = True Then
            If e.KeyCode = Keys.L Then
                btnLimit_Click(btnLimit, New EventArgs)
            End If
        End If
    End Sub


    Private Sub frmOrderDC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim j As Integer

        ' The compact height, together with a zero-height first layout row and a hidden Panel4,
        ' gives the collapsed layout.
        Me.Height = 145
        TLP.RowStyles(0).Height = 0
        Panel4.Visible = False

        If frmMWW IsNot Nothing Then
            ' Centres the form horizontally on the market watch window and aligns their bottom
            ' edges. A watch window at Left 100 and Width 800 with this form 400 wide gives Left =
            ' 300.
            Me.Left = frmMWW.Left + (frmMWW.Width - Me.Width) / 2
            Me.Top = frmMWW.Bottom - Me.Height
        End If

        SetWindowsPara()

        EnterPressed = False
        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.ForeColor = Color.Blue
        lblReplyText.Text = ""

        ' Element 0 of SeriesDCArr is never listed, so combo item k is series k + 1.
        ' GetSelSeriesIdx matches on the code text rather than the position.
        For j = 1 To Init.SeriesDCArr.GetLength(0) - 1
            cmbAssetCode.Items.Add(Init.SeriesDCArr(j).SeriesCode)
        Next

        ' At least one series must exist, because SelectedIndex = 0 on an empty combo throws.
        cmbAssetCode.SelectedIndex = 0
        cmbRetention.SelectedIndex = 0
        ' GroupId 1 defaults to the first client type and any other value to the second. Setting
        ' the index raises cmbClientType_SelectedIndexChanged, which configures the client-code
        ' controls.
        cmbClientType.SelectedIndex = IIf(Init.GroupId = 1, 0, 1)
        cmbTranType.SelectedIndex = 0

        ' For dealer types 5, 7, 8 and 9, the client type and code come from Init.LPTM_ClientType
        ' and Init.LPTM_ClientCode and are locked.
        If Init.DealerType = 5 Or Init.DealerType = 7 Or Init.DealerType = 8 Or Init.DealerType = 9 Then
            cmbClientType.SelectedIndex = IIf(Init.LPTM_ClientType = "O", 0, 1)
            cmbClientType.Enabled = False
            ipClientCode.Text = Init.LPTM_ClientCode
            ipClientCode.Enabled = False
        Else
            cmbClientType.Enabled = True
        End If

        ' Setting Checked raises chkAlertSetting_CheckedChanged, which writes the flag back and
        ' may load the alert defaults or requery prices.
        chkAlertSetting.Checked = IIf(Init.AltSetFlag = "Y", True, False)
    End Sub


    Private Function SetWindowsPara()
        ' Setting cmbOrdType.SelectedIndex raises cmbOrdType_SelectedIndexChanged when the index
        ' changes, and that handler calls this method again. The second call sets the same index,
        ' so the chain stops there.
        If FormType = "B" Then
            Me.BackColor = Color.Blue
            Me.Text = "Buy Order Delivery Contract Entry"
            ' Comparing with Nothing is comparing with 0, so only a nonzero series id adds its
            ' code to the title.
            If FillSeriesId <> Nothing Then
                Me.Text = Me.Text + " ( " + GetSeriesDCCode(FillSeriesId) + " ) "
            End If
            cmbOrdType.SelectedIndex = 0
        Else
            Me.BackColor = Color.Red
            Me.Text = "Sell Order Delivery Contract Entry"
            If FillSeriesId <> Nothing Then
                Me.Text = Me.Text + " ( " + GetSeriesDCCode(FillSeriesId) + " ) "
            End If
            cmbOrdType.SelectedIndex = 1
        End If
    End Function

    Private Sub cmbProdType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Function FillContractCombo()
    End Function

    ''' <summary>
    ''' Linear scan from index 1. It returns the last entry whose SeriesCode equals the selected
    ''' text, or 0 when none matches. It throws if nothing is selected, because
    ''' SelectedItem.ToString is called on Nothing.
    ''' </summary>
    Private Function GetSelSeriesIdx() As Int32
        Dim tmpCnt As Int32
        Dim tmpStr As String

        For tmpCnt = 1 To Init.SeriesDCArr.GetLength(0) - 1
            If Init.SeriesDCArr(tmpCnt).SeriesCode = cmbAssetCode.SelectedItem.ToString Then
                GetSelSeriesIdx = tmpCnt
            End If
        Next

    End Function


    Private Sub cmbAssetCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAssetCode.LostFocus

        If ConfFlag = True Then

            FillContractCombo()
            ' After the user changes the asset, this recomputes the tick size, the array index,
            ' FillSeriesId and the window title, so arrow-stepping and the snapshot follow the new
            ' series.
            TickSize = Utility.FindTickSizeByAssetCode(cmbAssetCode.Text)
            IdxSeriesDCArr = GetSelSeriesIdx()
            FillSeriesId = Init.SeriesDCArr(IdxSeriesDCArr).SeriesId
            SetWindowsPara()

        End If
    End Sub


    Private Sub cmbClientType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientType.LostFocus

    End Sub

    Private Sub cmbMaturity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Builds the same series line as ConfOrder, but appends the quote prices as stored in
        ' MWDCArr, without dividing by PriceDenom.
        IdxSeriesDCArr = GetSelSeriesIdx()

        FillSeriesId = Init.SeriesDCArr(IdxSeriesDCArr).SeriesId
        SetWindowsPara()

        If ModiFlag = False Then
            ' The watch row index comes from Utility.FindSeriesId and is used without a range
            ' check.
            Dim i As Integer = Utility.FindSeriesId(Init.SeriesDCArr(IdxSeriesDCArr).SeriesId)
            If FillSeriesId > 0 Then

                lblSeriesName.Text = GetAssetCode(Init.SeriesDCArr(IdxSeriesDCArr).ProdId) + "-" + Init.SeriesDCArr(IdxSeriesDCArr).SeriesExpDate & Space(5) & "  Buy: "
                If Init.MWDCArr(i).BuyQty > 0 Then
                    lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWDCArr(i).BuyQty) & "@" & Init.MWDCArr(i).BuyPrice
                Else
                    ' Twenty spaces stand in for a missing buy quote, so "Sell:" stays in roughly
                    ' the same column.
                    lblSeriesName.Text = lblSeriesName.Text + "                    "
                End If
                lblSeriesName.Text = lblSeriesName.Text + Space(5) & " Sell: "
                If Init.MWDCArr(i).SellQty > 0 Then
                    lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWDCArr(i).SellQty) + "@" & Init.MWDCArr(i).SellPrice
                End If
            End If

        End If

    End Sub

    Private Sub ModifyOrder(ByVal sender As Object)
        ' Fixed 62-byte buffer, indexes 0 to 61. Three 4-byte integers at 0, 4 and 8 come first,
        ' then series id at 12, quantity change at 16, price at 20, days at 24 (2 bytes), order id
        ' at 26 (16), retention at 42 (3), client code at 46 (12), then single bytes at 58 to 61.
        Dim SendArr(61) As Byte
        Dim ByteArr() As Byte
        Dim i As Integer
        Dim OrdDuration As String = ""

        ByteArr = Utility.GetInt2ByteArr(58)
        Array.Copy(ByteArr, 0, SendArr, 0, 4)

        ByteArr = Utility.GetInt2ByteArr(1202)
        Array.Copy(ByteArr, 0, SendArr, 4, 4)

        ByteArr = Utility.GetInt2ByteArr(5000)
        Array.Copy(ByteArr, 0, SendArr, 8, 4)

        IdxSeriesDCArr = GetSelSeriesIdx()
        ByteArr = Utility.GetInt2ByteArr(Init.SeriesDCArr(IdxSeriesDCArr).SeriesId)
        Array.Copy(ByteArr, 0, SendArr, 12, 4)

        ' Sends the change from OrgQty, not the new total. 10 to 15 sends 5 through
        ' GetInt2ByteArr, while 10 to 7 sends -3 through GetSignInt2ByteArr.
        i = CInt(Val(ipOrdQty.Text) - OrgQty)
        If Not i < 0 Then
            ByteArr = Utility.GetInt2ByteArr(i)
        Else
            ByteArr = Utility.GetSignInt2ByteArr(i)
        End If
        Array.Copy(ByteArr, 0, SendArr, 16, 4)

        ' The price is scaled to an integer by PriceDenom: 12.5 with PriceDenom 100 gives 1250. A
        ' negative result is written with BitConverter.GetBytes, which uses the machine's byte
        ' order.
        i = CInt(ipOrdPrice.Text * Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom)
        If Not i < 0 Then
            ByteArr = Utility.GetInt2ByteArr(i)
        Else
            ByteArr = System.BitConverter.GetBytes(i)
        End If
        Array.Copy(ByteArr, 0, SendArr, 20, 4)

        ' A blank or zero days value is sent as 1.
        ByteArr = Utility.GetShort2ByteArr(IIf(Val(ipNoDays.Text) = 0, 1, Val(ipNoDays.Text)))
        Array.Copy(ByteArr, 0, SendArr, 24, 2)

        ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(OrderId) & Space(16 - Len(Trim(OrderId))))
        Array.Copy(ByteArr, 0, SendArr, 26, 16)

        ' Array.Copy reads 3 bytes, so the retention text must encode to at least 3 bytes or the
        ' copy throws.
        ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(cmbRetention.Text))
        Array.Copy(ByteArr, 0, SendArr, 42, 3)

        If Trim(cmbClientType.Text) = "O" Then
            ' "own" plus nine NUL characters fills the 12-byte field exactly. The other client
            ' types are padded with spaces, and a code longer than 12 characters makes Space
            ' receive a negative count and throw.
            ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes("own" & Space(9).Replace(" ", Chr(0)))
        ElseIf Trim(cmbClientType.Text) = "N" Then
            ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(ipClientCode.Text) & Space(12 - Len(Trim(ipClientCode.Text))))
        Else
            ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(cmbClientCode.Text) & Space(12 - Len(Trim(cmbClientCode.Text))))
        End If
        Array.Copy(ByteArr, 0, SendArr, 46, 12)


        ' Asc of the client type's first character, which throws on an empty string.
        SendArr(58) = Asc(Trim(cmbClientType.Text))

        SendArr(59) = Asc(Mid(cmbOrdType.Text, 1, 1))

        ' Transaction index 0, 1 or 2 writes "L", "N" or "P" and sets the status wording. Any
        ' other index leaves byte 60 at zero and the wording empty.
        Select Case cmbTranType.SelectedIndex
            Case 0
                SendArr(60) = Asc("L")
                OrdDuration = "Limit"
            Case 1
                SendArr(60) = Asc("N")
                OrdDuration = "SL"
            Case 2
                SendArr(60) = Asc("P")
                OrdDuration = "Market"
        End Select

        SendArr(61) = Asc("N")

        Init.OrderInfoString = cmbAssetCode.Text & " " & cmbOrdType.Text & " " & ipOrdQty.Text & "@" & ipOrdPrice.Text & " OrderId = " & Trim(OrderId)
        ' The outgoing request is appended to Start.PostUMSFetchArr before dispatch, and the reply
        ' is appended to it after arrival.
        Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

        ' A non-array placeholder, so the wait loop's Tag.GetType.IsArray test starts False
        ' without a null reference. The reply arrives by replacing Tag with a byte array.
        Me.Tag = New Button
        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.ForeColor = Color.Blue

        ' A return value equal to the buffer length counts as sent. Anything else shows a
        ' transmission error and skips the wait.
        i = Init.NIML_MsgBridge.DispatchMsg(SendArr, 1202, 1302, Me, True, True)
        If i = SendArr.Length Then
            btnLimit.Enabled = False
            lblReplyText.Text = "Modify " & OrdDuration & " Order Request Sent!, Waiting for Reply ...."
            ExitFlag = False
            ' Returns once Tag holds a byte array, or when FormClosing sets ExitFlag. DoEvents lets
            ' other handlers run in the meantime. The disabled btnLimit keeps those handlers from
            ' submitting again.
            While ExitFlag = False AndAlso Me.Tag.GetType.IsArray = False
                Application.DoEvents()
            End While
            Dim UMSArr() As Byte
            ' TryCast yields Nothing when the loop ended through ExitFlag while Tag still held the
            ' Button. Tag is cleared so the next request starts fresh.
            UMSArr = TryCast(Me.Tag, Byte())
            Me.Tag = Nothing
            If UMSArr IsNot Nothing Then
                Start.PostUMSFetchArr.CQ_Append(UMSArr, UMSArr.GetLength(0))
                btnLimit.Enabled = True
                UpdateFBStatus(lblReplyImage, lblReplyText, UMSArr)
                ' The pending-order grid is refreshed after any reply, whatever its status.
                frmPendingOrders.RefreshPendingOrder()
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ipOrdQty.Focus()
    End Sub

    ''' <summary>
    ''' Serves both add and modify. btnLimit is disabled at once, which makes KeyDown swallow keys
    ''' and blocks re-entry through DoEvents, and every exit path below enables it again.
    ''' </summary>
    Private Sub btnLimit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        SubmitErrCode = 0
        btnLimit.Enabled = False

        ' A "N" client type needs a typed client code.
        If cmbClientType.Text = "N" Then
            If Trim(ipClientCode.Text) = "" Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Invalid Client Code.")
                btnLimit.Enabled = True
                Exit Sub
            End If
        End If

        If Init.InstAlertFlag = True Then
            ' Only the third client type asks for the InstAlertStr confirmation, and answering No
            ' abandons the submit.
            If cmbClientType.SelectedIndex = 2 Then
                If MsgBox(Init.InstAlertStr, MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                    btnLimit.Enabled = True
                    Exit Sub
                End If
            End If
        End If
        If cmbTranType.SelectedIndex = 0 Then
            ' For a Limit order, any days value above 1 is rejected: entering 3 shows "Failed - 1
            ' days to expiry of the contract."
            Dim Days As Integer = 1
            If ipNoDays.Value > Days Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Failed - " & Days.ToString & " days to expiry of the contract.")
                btnLimit.Enabled = True
                Exit Sub
            End If
        End If

        ' A modify skips the quantity and price checks below, and it returns before the
        ' post-submit reset, so the fields keep their values.
        If ModiFlag = True Then
            ModifyOrder(sender)
            btnLimit.Enabled = True
            Exit Sub
        End If

        ' When the transaction index is 1, nothing is built or sent, and control falls to the
        ' reset block with SubmitErrCode still 0.
        If cmbTranType.SelectedIndex <> 1 Then
            If Val(ipOrdQty.Text) <= 0 Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Quantity must be more than zero")
                btnLimit.Enabled = True
                Exit Sub
            End If
            IdxSeriesDCArr = GetSelSeriesIdx()

            Dim PassVal As Integer
            Dim ProtPrice As Integer
            ' Only the Limit branch sets PassVal, so for index 2 the price and protection are sent
            ' as 0. Limit needs a nonzero price, scaled by PriceDenom with CInt rounding: 101.25
            ' with PriceDenom 100 gives 10125.
            If cmbTranType.SelectedIndex = 1 Then   ' SL Order
            ElseIf cmbTranType.SelectedIndex = 2 Then   ' Market Order
            Else    ' Limit Order
                If ipOrdPrice.Value <> 0 Then
                    PassVal = CInt(ipOrdPrice.Value * Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom)
                    ProtPrice = 0
                Else
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Limit Order cannot have zero price!!")
                    btnLimit.Enabled = True
                    Exit Sub
                End If
            End If
            Dim OrdDuration As String = ""

            Dim SendArr() As Byte
            Dim ByteArr() As Byte

            ' GetSendArr_New(4001) supplies the buffer, and each field below is copied in at its
            ' eOrderDCReq offset.
            SendArr = Utility.GetSendArr_New(4001)

            ByteArr = Utility.GetInt2ByteArr(Init.SeriesDCArr(IdxSeriesDCArr).SeriesId)
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.ContractId, eOrderDCReq.ContractId_Len)

            ByteArr = Utility.GetInt2ByteArr(CInt(Val(ipOrdQty.Text)))
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.OrdQty, eOrderDCReq.OrdQty_Len)

            ' The price bytes pass through Utility.swapl. SaveToFile later reverses these four
            ' bytes in place before reading them back with BitConverter.ToInt32.
            ByteArr = System.BitConverter.GetBytes(PassVal)
            Utility.swapl(ByteArr)
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.OrdPrice, eOrderDCReq.OrdPrice_Len)

            ByteArr = Utility.GetShort2ByteArrBE(ProtPrice)
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.ProtPrice, eOrderDCReq.ProtPrice_Len)

            ' Protection and days use the big-endian 2-byte writer. A days value of 0 is sent as
            ' 1.
            ByteArr = Utility.GetShort2ByteArrBE(IIf(Val(ipNoDays.Text) = 0, 1, Val(ipNoDays.Text)))
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.OrdDays, eOrderDCReq.OrdDays_Len)

            ' The client code field is 25 bytes, "own" plus 22 spaces or the code padded to 25. A
            ' code longer than 25 characters makes Space receive a negative count and throw.
            If Trim(cmbClientType.Text) = "O" Then
                ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes("own" & Space(25 - 3).Replace(" ", " "))
            ElseIf Trim(cmbClientType.Text) = "N" Then
                ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(ipClientCode.Text) & Space(25 - Len(Trim(ipClientCode.Text))).Replace(" ", " "))
            Else
                ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(cmbClientCode.Text) & Space(25 - Len(Trim(cmbClientCode.Text))).Replace(" ", " "))
            End If
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.ClientCd, eOrderDCReq.ClientCd_Len)

            ' Transaction index 2 sends the fixed retention text "IOC" in place of the retention
            ' combo's text.
            If cmbTranType.SelectedIndex = 2 Then
                ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes("IOC")
            Else
                ByteArr = System.Text.UTF8Encoding.UTF8.GetBytes(Trim(cmbRetention.Text))
            End If
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.OrdRetention, eOrderDCReq.OrdRetention_Len)

            SendArr(eOrderDCReq.ClientType) = Asc(Trim(cmbClientType.Text))

            ' Only index 0 writes the order-type byte. For index 2, that byte keeps whatever
            ' GetSendArr_New put there, and OrdDuration stays empty.
            Select Case cmbTranType.SelectedIndex
                Case 0  ' Limit
                    SendArr(eOrderDCReq.OrdType) = Asc("L")
                    OrdDuration = "Limit"
            End Select

            ' The side byte is the first character of cmbOrdType's text, the same character
            ' FormType is taken from.
            SendArr(eOrderDCReq.BSFlag) = Asc(Mid(cmbOrdType.Text, 1, 1))
            ByteArr = Utility.GetInt2ByteArr(FillFContractId)
            Array.Copy(ByteArr, 0, SendArr, eOrderDCReq.FutContractId, eOrderDCReq.FutContractId_Len)

            Init.OrderInfoString = cmbAssetCode.Text & " " & cmbOrdType.Text & " " & ipOrdQty.Text & "@" & ipOrdPrice.Text & " " & IIf(cmbClientType.Text = "I", cmbClientCode.Text, IIf(cmbClientType.Text = "O", "OWN", ipClientCode.Text)) & "-" & cmbClientType.Text
            Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

            Me.Tag = New Button
            lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
            lblReplyText.ForeColor = Color.Blue

            Dim i As Integer = Init.NIML_MsgBridge.DispatchMsg(SendArr, 4001, 4501, Me, True, False)
            If i = SendArr.Length Then
                btnLimit.Enabled = False
                lblReplyText.Text = "Add " & OrdDuration & " Limit Order Request Sent!, Waiting for Reply ...."
                ExitFlag = False
                ' The flag is reassigned from the Tag type on every pass. The loop ends when a
                ' reply array arrives or when FormClosing sets ExitFlag during DoEvents, before
                ' the next check.
                While ExitFlag = False
                    ExitFlag = Me.Tag.GetType.IsArray
                    Application.DoEvents()
                End While
                Dim UMSArr() As Byte
                UMSArr = TryCast(Me.Tag, Byte())
                Me.Tag = Nothing
                If UMSArr IsNot Nothing Then
                    Start.PostUMSFetchArr.CQ_Append(UMSArr, UMSArr.GetLength(0))
                    btnLimit.Enabled = True
                    ' Only a success status is written to the pending-order file. Any other status
                    ' sets SubmitErrCode so the entered values stay for correction.
                    If UpdateFBStatus(lblReplyImage, lblReplyText, UMSArr) = eFBStatus.eFBStatus_Success Then
                        SaveToFile(SendArr, UMSArr, Trim(cmbClientType.Text), "L")
                    Else
                        SubmitErrCode = 1
                    End If
                End If
            Else
                ' A transmission failure also sets the error code, so the quantity and client
                ' fields are not reset.
                SubmitErrCode = 1
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If
        End If

        ' After a success, or after a close during the wait, the alert defaults are reapplied if
        ' the box is checked. Otherwise the client type returns to its default and the quantity to
        ' 0, while the price stays.
        If SubmitErrCode = 0 Then
            If chkAlertSetting.Checked Then
                chkAlertSetting_LostFocus(chkAlertSetting, New EventArgs)
            Else
                cmbClientType.SelectedIndex = IIf(Init.GroupId = 1, 0, 1)
                ipOrdQty.Value = 0
                cmbClientCode.Visible = False
            End If
        End If
        ipOrdQty.Focus()
        btnLimit.Enabled = True
    End Sub

    Private Sub cmbOrdType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrdType.LostFocus
        Dim PassVal As Integer = 0
        Dim ProtPrice As Decimal = 0

        ' Same effect as cmbOrdType_SelectedIndexChanged. FormType follows the side chosen in the
        ' combo, and the colours and title follow.
        FormType = CChar(Mid(cmbOrdType.Text, 1, 1))
        SetWindowsPara()
    End Sub

    Private Sub cmbRetention_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRetention.LostFocus
        ' Retention indexes 0 and 1 disable the days input. Higher indexes enable it and move
        ' focus there, unlike the SelectedIndexChanged handler, which leaves focus alone.
        If cmbRetention.SelectedIndex <= 1 Then
            ipNoDays.Enabled = False
        Else
            ipNoDays.Enabled = True
            ActiveControl = ipNoDays
        End If
    End Sub

    Private Sub frmOrder_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim BBOOrdType As String = ""

        ' Runs on Shown rather than Load, so the combos are already populated when ConfOrder
        ' selects items in them.
        ConfOrder()

        If frmBBO IsNot Nothing Then
            ' frmBBO.setOrderProp receives this form. ShowMsgAndBeep then reports on whatever
            ' price the control holds afterwards.
            BBOOrdType = frmBBO.setOrderProp(Me)
            ShowMsgAndBeep(CDec(ipOrdPrice.Value))

        End If

        ' With alerts enabled, the alert defaults overwrite the quantity and client fields that
        ' ConfOrder filled.
        If chkAlertSetting.Checked = True Then
            chkAlertSetting_LostFocus(chkAlertSetting, New EventArgs)
            ipOrdQty.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Runs in two optional phases, a fill from FillSeriesId and then a modify load from the grid.
    ''' It ends by setting ConfFlag and always returns True.
    ''' </summary>
    Function ConfOrder() As Boolean
        Dim i As Integer

        If FillSeriesId > 0 Then
            IdxSeriesDCArr = Utility.FindSeriesDCArrIndex(FillSeriesId)

            ipOrdQty.Value = CInt(FillQty)
            ipOrdPrice.Value = FillPrice
            ' A zero fill price beeps and shows the "no opposite order" message.
            ShowMsgAndBeep(FillPrice)
            cmbAssetCode.SelectedItem = Init.SeriesDCArr(IdxSeriesDCArr).SeriesCode
            ' lblFCCode shows the code of the series in Init.SeriesArr whose id is this series'
            ' NearSeriesId.
            Dim tmpSeriesNearIdx As Integer = Utility.FindSeriesArrIndex(Init.SeriesDCArr(IdxSeriesDCArr).NearSeriesId)
            lblFCCode.Text = Init.SeriesArr(tmpSeriesNearIdx).SeriesCode

            ipOrdQty.Focus()

            i = Utility.FindSeriesDCId(FillSeriesId)

            ' A negative index means the series has no watch row, so the totals and the snapshot
            ' are skipped.
            If Not i < 0 Then
                lblTotBuy.Text = Init.MWDCArr(i).TotBuyQty
                lblTotSell.Text = Init.MWDCArr(i).TotSellQty

                If Init.MWDCArr(i).TotBuyQty > 0 Then
                    ' Average = value / (quantity × 100 × Multiplier). TotBuyVal 1000000,
                    ' TotBuyQty 10 and Multiplier 10 give 1000000 / 10000 = "1000.0000". A zero
                    ' quantity shows "0.00" instead of dividing.
                    lblBuyAvg.Text = Format(Init.MWDCArr(i).TotBuyVal / (Init.MWDCArr(i).TotBuyQty * 100 * Init.MWDCArr(i).Multiplier), "#####0.0000")
                Else
                    lblBuyAvg.Text = "0.00"

                End If

                If Init.MWDCArr(i).TotSellQty > 0 Then
                    lblSellAvg.Text = Format(Init.MWDCArr(i).TotSellVal / (Init.MWDCArr(i).TotSellQty * 100 * Init.MWDCArr(i).Multiplier), "#####0.0000")
                Else
                    lblSellAvg.Text = "0.00"

                End If

                ' The net quantity is buy minus sell, shown as a magnitude with its side, and its
                ' price is |value difference / (net × Multiplier × 100)|. Buy 15 worth 1500000 and
                ' sell 5 worth 520000 with Multiplier 10 give "10 Buy @ Rs. 98.00". The "00"
                ' pattern forces two integer digits, so 5 prints as "05.00".
                If Init.MWDCArr(i).TotBuyQty - Init.MWDCArr(i).TotSellQty <> 0 Then
                    lblNetPos.Text = CStr(Math.Abs(Init.MWDCArr(i).TotBuyQty - Init.MWDCArr(i).TotSellQty))
                    lblNetPos.Text += IIf(Init.MWDCArr(i).TotBuyQty - Init.MWDCArr(i).TotSellQty > 0, " Buy", " Sell")
                    lblNetPos.Text += " @ Rs. "
                    lblNetPos.Text += Format(Math.Abs((Init.MWDCArr(i).TotBuyVal - Init.MWDCArr(i).TotSellVal) / ((Init.MWDCArr(i).TotBuyQty - Init.MWDCArr(i).TotSellQty) * Init.MWDCArr(i).Multiplier * 100)), "#####00.00")
                Else
                    lblNetPos.Text = 0
                End If
                SetSnapQuote(FillSeriesId)
            End If

            ' Recomputed from the combo, which was set to this series' code above, so it matches
            ' FillSeriesId when that code is listed.
            IdxSeriesDCArr = GetSelSeriesIdx()

            lblSeriesName.Text = GetAssetCode(Init.SeriesDCArr(IdxSeriesDCArr).ProdId) + "-" + Init.SeriesDCArr(IdxSeriesDCArr).SeriesExpDate & Space(5) & "  Buy: "
            ' Quote prices here are divided by PriceDenom. The i < 0 guard keeps a missing watch
            ' row from being indexed.
            If Not i < 0 AndAlso Init.MWDCArr(i).BuyQty > 0 Then
                lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWDCArr(i).BuyQty) & "@" & Format(Init.MWDCArr(i).BuyPrice / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom, "#####0.0000")
            Else
                lblSeriesName.Text = lblSeriesName.Text + "                    "
            End If
            lblSeriesName.Text = lblSeriesName.Text + Space(5) & " Sell: "
            If Not i < 0 AndAlso Init.MWDCArr(i).SellQty > 0 Then
                lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWDCArr(i).SellQty) + "@" & Format(Init.MWDCArr(i).SellPrice / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom, "#####0.0000")
            End If

        End If


        If ModiFlag = True Then
            ' Reads the active grid row: column 0 gives the side character, 3 the asset, 7 the
            ' quantity, 8 the price, 10 the retention, 11 the days, 14 the client type's first
            ' character and 15 the client code. The grid must have an active row, or the ToString
            ' calls fail on Nothing.
            FormType = CChar(Mid(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(0).Index).Value.ToString, 1, 1))
            SetWindowsPara()
            cmbAssetCode.SelectedItem = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(3).Index).Value
            FillContractCombo()
            ipOrdQty.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(7).Index).Value
            ' The quantity is captured before editing so ModifyOrder can send the difference.
            OrgQty = CInt(Val(ipOrdQty.Text))
            ipOrdPrice.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(8).Index).Value
            cmbRetention.SelectedItem = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(10).Index).Value
            ipNoDays.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(11).Index).Value
            cmbClientType.SelectedItem = Mid(frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(14).Index).Value.ToString, 1, 1)
            ipClientCode.Text = frmPendingOrders.MainGrid.ActiveSheet.Cells(frmPendingOrders.MainGrid.ActiveSheet.ActiveRowIndex, frmPendingOrders.MainGrid.ActiveSheet.Columns(15).Index).Value
            ' The asset, client and side are locked so that a modify changes only quantity, price,
            ' retention and days.
            cmbAssetCode.Enabled = False
            cmbClientType.Enabled = False
            ipClientCode.Enabled = False
            ipNoDays.Enabled = True
            cmbOrdType.Enabled = False
            IdxSeriesDCArr = GetSelSeriesIdx()
            lblSeriesName.Text = GetAssetCode(Init.SeriesDCArr(IdxSeriesDCArr).ProdId) + "-" + Init.SeriesDCArr(IdxSeriesDCArr).SeriesExpDate
            ipOrdQty.Focus()
        End If
        ConfFlag = True
        Return True
    End Function

    ''' <summary>
    ''' Public refresh of the series line and the quote panel. The watch row comes from
    ''' Utility.FindSeriesId and must exist, because a negative index is not guarded.
    ''' </summary>
    Public Sub RefreshSeriesLine()
        Dim i As Integer
        IdxSeriesDCArr = GetSelSeriesIdx()
        i = Utility.FindSeriesId(Init.SeriesDCArr(IdxSeriesDCArr).SeriesId)
        lblSeriesName.Text = GetAssetCode(Init.SeriesDCArr(IdxSeriesDCArr).ProdId) + "-" + Init.SeriesDCArr(IdxSeriesDCArr).SeriesExpDate & Space(5) & "  Buy: "
        If Init.MWDCArr(i).BuyQty > 0 Then
            lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWDCArr(i).BuyQty) & "@" & Format(Init.MWDCArr(i).BuyPrice / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom, "#####0.0000")
        Else
            lblSeriesName.Text = lblSeriesName.Text + "                    "
        End If
        lblSeriesName.Text = lblSeriesName.Text + Space(5) & " Sell: "
        If Init.MWDCArr(i).SellQty > 0 Then
            lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWDCArr(i).SellQty) + "@" & Format(Init.MWDCArr(i).SellPrice / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom, "#####0.0000")
        End If

        ' The snapshot uses FillSeriesId rather than the combo. The two agree once
        ' cmbAssetCode_LostFocus has copied the selection into FillSeriesId.
        SetSnapQuote(FillSeriesId)

    End Sub

    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientCode.Enter, cmbAssetCode.Enter
        ' Entering either combo starts a new type-ahead search.
        FindStr = ""
    End Sub

    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbClientCode.KeyPress, cmbAssetCode.KeyPress
        FindItemHelpString(sender, e)
    End Sub

    ''' <summary>
    ''' Type-ahead search: letters, digits, punctuation and spaces extend FindStr, and
    ''' ComboBox.FindString selects the first item that starts with it, ignoring case. A character
    ''' that matches nothing is dropped, so with items "ABC" and "ABD" typing A, B, X leaves "AB"
    ''' selected.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim transFind As Integer
        Dim strAdd As String
        Dim cbo As ComboBox
        Dim BkSpPrs As Boolean
        cbo = CType(sender, ComboBox)
        strAdd = e.KeyChar
        BkSpPrs = False
        If (Char.IsLetterOrDigit(e.KeyChar) = True) Or (Char.IsPunctuation(e.KeyChar) = True) Or (Char.IsWhiteSpace(e.KeyChar) = True) Then
            FindStr += e.KeyChar
            transFind = cbo.FindString(FindStr)
            If transFind <> -1 Then
                cbo.SelectedIndex = transFind
            Else
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If
            ' Handled keeps the combo's own text editing from fighting the selection made here.
            e.Handled = True
        End If
        ' Backspace shortens the prefix and searches again. An empty prefix selects the first
        ' item.
        If Asc(e.KeyChar) = 8 Then  'BackSpace
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length <> 0 Then
                transFind = cbo.FindString(FindStr)
                If transFind <> -1 Then
                    cbo.SelectedIndex = transFind
                End If
                e.Handled = True
            Else
                cbo.SelectedIndex = 0
                e.Handled = True
            End If
        End If
        ' Highlights the matched prefix within the selected item's text.
        cbo.SelectionLength = FindStr.Length
    End Sub

    Private Sub FindCboHelp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbAssetCode.KeyDown, cmbClientCode.KeyDown
        Dim cbo As ComboBox
        cbo = CType(sender, ComboBox)
        ' Arrow navigation abandons the typed prefix, so the next character starts a new search.
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            FindStr = ""
            cbo.SelectedText = ""
        End If
    End Sub

    ''' <summary>
    ''' Shared by the four input controls. The control kind is told apart by its ToString type name,
    ''' and every key is then passed on to frmOrderDC_KeyDown so Enter, Escape and Alt+L work from
    ''' inside the inputs.
    ''' </summary>
    Private Sub ipClientCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ipClientCode.KeyDown, ipOrdQty.KeyDown, ipOrdPrice.KeyDown, ipNoDays.KeyDown
        Dim CurrTPrice As Decimal = 0

        If sender.ToString = "FarPoint.Win.Input.FpInteger" Then
            Dim EditCtrl As FarPoint.Win.Input.FpInteger = CType(sender, FarPoint.Win.Input.FpInteger)
            If EditCtrl.Name = ipOrdQty.Name Then
                If e.KeyCode = Keys.Up Then
                    ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) + 1
                ElseIf e.KeyCode = Keys.Down Then
                    ' Down stops at exactly 0, so the quantity does not go below zero through the
                    ' arrow keys.
                    If Convert.ToInt32(ipOrdQty.Text) <> 0 Then
                        ipOrdQty.Text = Convert.ToInt32(ipOrdQty.Text) - 1
                    End If
                End If
            End If

        ElseIf sender.ToString.Trim = "FarPoint.Win.Input.FpCurrency" Then
            Dim EditCtrl As FarPoint.Win.Input.FpCurrency = CType(sender, FarPoint.Win.Input.FpCurrency)
            If EditCtrl.Name = ipOrdPrice.Name Then
                CurrTPrice = CDec(ipOrdPrice.Value)
                ' Arrow keys step the price onto the tick grid. With PriceDenom 100 and TickSize
                ' 5, Up from 10.02 (1002 mod 5 = 2) adds 3/100 to give 10.05, and Up from 10.05
                ' gives 10.10.
                IdxSeriesDCArr = Utility.FindSeriesDCArrIndex(FillSeriesId)
                If Not TickSize = Nothing Then
                    If e.KeyCode = Keys.Up Then
                        If (CurrTPrice * Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom) Mod CInt(TickSize) <> 0 Then
                            CurrTPrice = CurrTPrice + (CInt(TickSize) - ((CurrTPrice * Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom) Mod CInt(TickSize))) / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom
                        Else
                            CurrTPrice = CurrTPrice + CInt(TickSize) / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom
                        End If
                        ipOrdPrice.Value = CurrTPrice
                    ElseIf e.KeyCode = Keys.Down Then
                        ' A zero price is not stepped down. Down from 10.07 (1007 mod 5 = 2) drops
                        ' to 10.05, and Down from 10.05 gives 10.00.
                        If CurrTPrice <> Nothing Then
                            If (CurrTPrice * Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom) Mod CInt(TickSize) <> 0 Then
                                CurrTPrice = CurrTPrice - (((CurrTPrice * Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom) Mod CInt(TickSize)) / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom)
                            Else
                                CurrTPrice = CurrTPrice - (CInt(TickSize) / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom)
                            End If
                            ipOrdPrice.Value = CurrTPrice
                        End If
                    End If
                End If
            End If
        End If
        frmOrderDC_KeyDown(sender, e)
    End Sub

    ''' <summary>
    ''' Writes one pipe-delimited line per accepted add: contract id, sent and replied quantities,
    ''' scaled price, days, side, type, order id, retention, client code, client type, the reply's
    ''' RRFlag, time text and FutContractId. The line is appended to DL_PEND_ORD_DC.dat under
    ''' Init.PathStr, then Start.ReReadPendDCOrdFile is called.
    ''' </summary>
    Public Function SaveToFile(ByVal SenderArr() As Byte, ByRef ReplyArr() As Byte, ByVal ClientType As String, ByVal OrdType As String)
        Dim tmpDesc As String = ""
        Dim tmptDate As String
        ' Reverses the price bytes in place, which also changes the caller's SendArr, because
        ' arrays are passed by reference even ByVal.
        Array.Reverse(SenderArr, eOrderDCReq.OrdPrice, eOrderDCReq.OrdPrice_Len)
        tmpDesc = Utility.GetNumber(SenderArr, eOrderDCReq.ContractId, eOrderDCReq.ContractId_Len).ToString + "|"
        ' Init.SMTPRetQty is subtracted from both quantities and reset to 0 below, so it affects
        ' only this one line.
        tmpDesc = tmpDesc + CStr(Utility.GetNumber(SenderArr, eOrderDCReq.OrdQty, eOrderDCReq.OrdQty_Len) - Init.SMTPRetQty).ToString + "|"
        tmpDesc = tmpDesc + CStr(Utility.GetNumber(ReplyArr, eOrderDCReply.OrdQty, eOrderDCReply.OrdQty_Len) - Init.SMTPRetQty).ToString + "|"
        tmpDesc = tmpDesc + System.BitConverter.ToInt32(SenderArr, eOrderDCReq.OrdPrice).ToString + "|"
        tmpDesc = tmpDesc + Utility.GetNumber(SenderArr, eOrderDCReq.OrdDays, eOrderDCReq.OrdDays_Len).ToString + "|"
        tmpDesc = tmpDesc + Chr(SenderArr(eOrderDCReq.BSFlag)) & "|"
        tmpDesc = tmpDesc + Chr(SenderArr(eOrderDCReq.OrdType)) & "|"
        tmpDesc = tmpDesc + System.Text.Encoding.UTF8.GetString(ReplyArr, eOrderDCReply.OrderId, eOrderDCReply.OrderId_Len).Trim + "|"
        tmpDesc = tmpDesc + System.Text.Encoding.UTF8.GetString(SenderArr, eOrderDCReq.OrdRetention, eOrderDCReq.OrdRetention_Len) + "|"
        tmpDesc = tmpDesc + System.Text.Encoding.UTF8.GetString(SenderArr, eOrderDCReq.ClientCd, eOrderDCReq.ClientCd_Len).Trim + "|"

        tmpDesc = tmpDesc + Chr(SenderArr(eOrderDCReq.ClientType)) & "|"
        tmpDesc = tmpDesc + Chr(ReplyArr(eOrderDCReply.RRFlag)) & "|"
        ' Takes 8 characters starting at position 12 of the text GetTimeStr returns for the
        ' reply's 8 timestamp bytes.
        tmptDate = Mid(CStr(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 259, 8), False)), 12, 8) + "|"
        tmpDesc = tmpDesc + tmptDate
        tmpDesc += Utility.GetNumber(SenderArr, eOrderDCReq.FutContractId, eOrderDCReq.FutContractId_Len).ToString

        tmpDesc += vbCrLf
        Init.SMTPRetQty = 0
        ' Appending creates the file if it does not exist.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_PEND_ORD_DC.dat", tmpDesc, True)
        Start.ReReadPendDCOrdFile()
    End Function

    ''' <summary>
    ''' Also called directly after a successful submit and on Shown. It applies the first alert
    ''' entry: the third comma field of Quantity, only when above zero, and the client type from the
    ''' second DefaultValue field with the code from the third. Each split needs at least three
    ''' fields, or the indexing throws.
    ''' </summary>
    Private Sub chkAlertSetting_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlertSetting.LostFocus
        Dim AltSettings As New AlertMainSettingsClass
        Dim AltCls As AlertMainClass
        If chkAlertSetting.Checked = True Then
            AltSettings.ReadSettings()
            If AltSettings.AltDet.Count Then
                AltCls = CType(AltSettings.AltDet.Item(0), AlertMainClass)
                Dim WinSettings() As String = AltCls.DefaultValue.Split(",")
                Dim tmpQty() As String = AltCls.Quantity.Split(",")
                If Val(tmpQty(2)) > 0 Then
                    ipOrdQty.Value = Val(tmpQty(2))
                End If
                Select Case WinSettings(1)
                    Case "O"
                        cmbClientType.SelectedIndex = 0       'Own
                        ipClientCode.Visible = True
                        ipClientCode.Enabled = False
                        cmbClientCode.Visible = False
                        ipClientCode.Text = "OWN"

                    Case "N"
                        cmbClientType.SelectedIndex = 1       'New
                        ipClientCode.Visible = True
                        ipClientCode.Enabled = True
                        cmbClientCode.Visible = False
                        ipClientCode.Text = WinSettings(2)

                    Case "I"
                        cmbClientType.SelectedIndex = 2       'Inst
                        ipClientCode.Visible = False
                        cmbClientCode.Visible = True
                        cmbClientCode.Text = WinSettings(2)
                End Select
            End If
        End If
    End Sub

    Private Sub cmbOrdType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrdType.SelectedIndexChanged
        Dim PassVal As Integer = 0
        Dim ProtPrice As Decimal = 0

        ' Both the user and SetWindowsPara can change the index. Each time, FormType is taken
        ' again from the combo text.
        FormType = CChar(Mid(cmbOrdType.Text, 1, 1))
        SetWindowsPara()
    End Sub

    ''' <summary>
    ''' Clearing the price to zero also triggers the beep and the "no opposite order" message.
    ''' </summary>
    Function UpdateMe()
        Dim tmpQty As Integer = 0
        Dim tmpPrice As Decimal = 0
        ipOrdQty.Value = tmpQty
        ipOrdPrice.Value = tmpPrice
        ShowMsgAndBeep(tmpPrice)

    End Function

    ''' <summary>
    ''' A zero price is taken to mean there is no opposite quote, so the user hears a beep. Any
    ''' other price clears the message line.
    ''' </summary>
    Function ShowMsgAndBeep(ByVal PassVal As Decimal)
        If PassVal = 0 Then
            Beep()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch.")
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "")
        End If
    End Function

    Private Sub cmbRetention_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRetention.SelectedIndexChanged
        If cmbRetention.SelectedIndex <= 1 Then
            ipNoDays.Enabled = False
        Else
            ipNoDays.Enabled = True
        End If
    End Sub

    Private Sub cmbClientType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientType.SelectedIndexChanged
        Dim Clientcnt As Integer

        ' Index 0 shows a fixed, disabled "own" code, index 1 shows an empty editable code, and
        ' index 2 swaps in the client-code combo.
        If cmbClientType.SelectedIndex = 0 Then       'Own
            ipClientCode.Enabled = True
            ipClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = "own"
            ipClientCode.Enabled = False
        ElseIf cmbClientType.SelectedIndex = 1 Then       'New
            ipClientCode.Enabled = True
            ipClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = ""
        Else                                            'Inst
            ipClientCode.Enabled = False
            ipClientCode.Visible = False
            cmbClientCode.Enabled = True
            cmbClientCode.Visible = True
        End If
        ' Setting SelectedIndex here raises this handler again when the value changes. The nested
        ' run forces the same index, so it ends there.
        If Init.DealerType = 5 Or Init.DealerType = 7 Or Init.DealerType = 8 Or Init.DealerType = 9 Then
            cmbClientType.SelectedIndex = IIf(Init.LPTM_ClientType = "O", 0, 1)
            cmbClientType.Enabled = False
            ipClientCode.Text = Init.LPTM_ClientCode
            ipClientCode.Enabled = False
        Else
            cmbClientType.Enabled = True
        End If

        If cmbClientType.SelectedIndex = 2 Then
            cmbClientCode.Items.Clear()
            ' Lists InstClientArr from index 1 to Length - 3, leaving out element 0 and the last
            ' two. An array of length 10 gives entries 1 to 7.
            For Clientcnt = 1 To Init.InstClientArr.GetLength(0) - 3
                cmbClientCode.Items.Add(Init.InstClientArr(Clientcnt).ClientCode)
            Next
        Else
            cmbClientCode.Items.Clear()
        End If
    End Sub

    Private Sub chkAlertSetting_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlertSetting.CheckedChanged
        Dim AltSettings As New AlertMainSettingsClass
        Dim AltCls As AlertMainClass
        Dim BuyQty As Integer = 0
        Dim BuyPrice As Decimal = 0
        Dim SellQty As Integer = 0
        Dim SellPrice As Decimal = 0
        Dim CurrSeriesId As Integer = 0
        Dim WinSettings() As String
        Dim tmpQty() As String

        ' Persists the choice in Init.AltSetFlag as "Y" or "N", which Load reads back into the
        ' checkbox.
        Init.AltSetFlag = IIf(chkAlertSetting.Checked = True, "Y", "N")

        If chkAlertSetting.Checked = True Then
            AltSettings.ReadSettings()
            If AltSettings.AltDet.Count Then
                AltCls = CType(AltSettings.AltDet.Item(0), AlertMainClass)
                WinSettings = AltCls.DefaultValue.Split(",")
                tmpQty = AltCls.Quantity.Split(",")
                ' Unlike the LostFocus version, the alert quantity is applied even when it is
                ' zero.
                ipOrdQty.Value = Val(tmpQty(2))
                Select Case WinSettings(1)
                    Case "O"
                        cmbClientType.SelectedIndex = 0       'Own
                        ipClientCode.Visible = True
                        ipClientCode.Enabled = False
                        cmbClientCode.Visible = False
                        ipClientCode.Text = "OWN"

                    Case "N"
                        cmbClientType.SelectedIndex = 1       'New
                        ipClientCode.Visible = True
                        ipClientCode.Enabled = True
                        cmbClientCode.Visible = False
                        ipClientCode.Text = WinSettings(2)

                    Case "I"
                        cmbClientType.SelectedIndex = 2       'Inst
                        ipClientCode.Visible = False
                        cmbClientCode.Visible = True
                        cmbClientCode.Text = WinSettings(2)
                End Select
            End If
        Else
            ' Unchecking restores the default client type, applies the dealer-type override, then
            ' reloads the quantity and price from the market watch.
            cmbClientType.SelectedIndex = IIf(Init.GroupId = 1, 0, 1)
            ipClientCode.Visible = True
            ipClientCode.Enabled = False
            cmbClientCode.Visible = False
            ipClientCode.Text = "OWN"
            If Init.DealerType = 5 Or Init.DealerType = 7 Or Init.DealerType = 8 Or Init.DealerType = 9 Then
                cmbClientType.SelectedIndex = IIf(Init.LPTM_ClientType = "O", 0, 1)
                cmbClientType.Enabled = False
                ipClientCode.Text = Init.LPTM_ClientCode
                ipClientCode.Enabled = False
            Else
                cmbClientType.Enabled = True
                ipClientCode.Enabled = True
            End If

            FormType = CChar(Mid(cmbOrdType.Text, 1, 1))
            IdxSeriesDCArr = GetSelSeriesIdx()
            CurrSeriesId = Init.SeriesDCArr(IdxSeriesDCArr).SeriesId

            If frmMWW IsNot Nothing Then
                ' RequeryOrdPara receives the side and the series. A buy takes the returned sell
                ' quantity and price, a sell takes the buy side, and a zero price beeps.
                frmMWW.RequeryOrdPara(CStr(FormType), CurrSeriesId, BuyQty, BuyPrice, SellQty, SellPrice)

                If FormType = "B" Then
                    ipOrdQty.Value = SellQty
                    ipOrdPrice.Value = SellPrice
                    ShowMsgAndBeep(SellPrice)
                Else
                    ipOrdQty.Value = BuyQty
                    ipOrdPrice.Value = BuyPrice
                    ShowMsgAndBeep(BuyPrice)
                End If
            End If

        End If
    End Sub

    Private Sub ipClientCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ipClientCode.KeyPress
        ' Only digits, uppercase letters and backspace reach the client code. Lowercase and every
        ' other key are discarded.
        If Char.IsDigit(e.KeyChar) = True Or Char.IsUpper(e.KeyChar) = True Or CStr(e.KeyChar) = Chr(8) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Compares live MWDCArr values with the values the labels show now, read back with Val, and
    ''' rewrites a side only when its price or quantity changed. The same index i is used for both
    ''' MWDCArr and SeriesDCArr.
    ''' </summary>
    Function SetSnapQuote(ByVal tmpSeriesId As Int32)
        Dim tmpBuyQty As Integer
        Dim tmpBuyPrice As Decimal
        Dim tmpLTQty As Integer
        Dim tmpLTPrice As Decimal
        Dim tmpSellPrice As Decimal
        Dim tmpSellQty As Integer
        Dim tmpBuyQtys As Integer
        Dim tmpBuyPrices As Decimal
        Dim tmpLTQtys As Integer
        Dim tmpLTPrices As Decimal
        Dim tmpSellPrices As Decimal
        Dim tmpSellQtys As Integer
        Dim i As Int32
        Dim tmpClPrice As Decimal

        i = Utility.GetMWDCArrIdx(tmpSeriesId)

        tmpBuyQty = Init.MWDCArr(i).BuyQty
        tmpBuyPrice = Init.MWDCArr(i).BuyPrice / Init.SeriesDCArr(i).PriceDenom

        tmpBuyQtys = CInt(Val(sqBuyQty.Text))
        tmpBuyPrices = CDec(Val(sqBuyPrice.Text))

        tmpLTQty = Init.MWDCArr(i).LastTradeQty
        tmpLTPrice = Init.MWDCArr(i).LastTradePrice / Init.SeriesDCArr(i).PriceDenom

        tmpLTQtys = CInt(Val(sqLTQty.Text))
        ' sqLTPrice shows "price/qty", and Val stops at "/", so "101.2500/50" reads back as
        ' 101.25.
        tmpLTPrices = CDec(Val(sqLTPrice.Text))

        tmpSellQty = Init.MWDCArr(i).SellQty
        tmpSellPrice = Init.MWDCArr(i).SellPrice / Init.SeriesDCArr(i).PriceDenom

        tmpSellQtys = CInt(Val(sqSellQty.Text))
        tmpSellPrices = CDec(Val(sqSellPrice.Text))

        tmpClPrice = Init.MWDCArr(i).ClosePrice / Init.SeriesDCArr(i).PriceDenom

        ' Moving from 100.0000 to 100.5 shows the up arrow and a difference of "0.5000". When the
        ' previous label read zero, the arrow is cleared and the difference shows BlnkPriceStr.
        If tmpBuyPrice <> tmpBuyPrices Or tmpBuyQty <> tmpBuyQtys Then
            If tmpBuyPrice <> 0 Then
                If tmpBuyPrices <> 0 Then
                    sqBuyPrice.Text = Format(tmpBuyPrice, "####0.0000")
                    If tmpBuyPrice > tmpBuyPrices Then
                        sqBPTrend.Image = My.Resources.UpArrow
                    ElseIf tmpBuyPrice < tmpBuyPrices Then
                        sqBPTrend.Image = My.Resources.DnArrow
                    Else
                        sqBPTrend.Image = Nothing
                    End If
                Else
                    sqBuyPrice.Text = Format(tmpBuyPrice, "####0.0000")
                    sqBPTrend.Image = Nothing
                End If
            Else
                sqBuyPrice.Text = BlnkPriceStr
                sqBPTrend.Image = Nothing
            End If
            If Not tmpBuyQty = 0 Then
                sqBuyQty.Text = Format(tmpBuyQty, "####0")
            Else
                sqBuyQty.Text = BlnkQtyStr
            End If
            If tmpBuyPrices <> 0 Then
                sqBPDiff.Text = Format((tmpBuyPrice - tmpBuyPrices), "####0.0000")
            Else
                sqBPDiff.Text = BlnkPriceStr
            End If
        End If

        If tmpSellPrice <> tmpSellPrices Or tmpSellQty <> tmpSellQtys Then
            If tmpSellPrice <> 0 Then
                If tmpSellPrices <> 0 Then
                    sqSellPrice.Text = Format(tmpSellPrice, "####0.0000")
                    If tmpSellPrice > tmpSellPrices Then
                        sqSPTrend.Image = My.Resources.UpArrow
                    ElseIf tmpSellPrice < tmpSellPrices Then
                        sqSPTrend.Image = My.Resources.DnArrow
                    Else
                        sqSPTrend.Image = Nothing
                    End If
                Else
                    sqSellPrice.Text = Format(tmpSellPrice, "####0.0000")
                    sqSPTrend.Image = Nothing
                End If
            Else
                sqSellPrice.Text = BlnkPriceStr
                sqSPTrend.Image = Nothing
            End If
            If Not tmpSellQty = 0 Then
                sqSellQty.Text = Format(tmpSellQty, "####0")
            Else
                sqSellQty.Text = BlnkQtyStr
            End If
            If tmpSellPrices <> 0 Then
                sqSPDiff.Text = Format((tmpSellPrice - tmpSellPrices), "####0.0000")
            Else
                sqSPDiff.Text = BlnkPriceStr
            End If
        End If

        If tmpLTPrice <> tmpLTPrices Or tmpLTQty <> tmpLTQtys Then
            ' A zero last-trade price shows BlnkPriceStr instead of "price/qty".
            If Not Init.MWDCArr(i).LastTradePrice = Nothing Then
                sqLTPrice.Text = Format(Init.MWDCArr(i).LastTradePrice / Init.SeriesDCArr(i).PriceDenom, "####0.0000") + "/" + Format(tmpLTQty, "####0")
            Else
                sqLTPrice.Text = BlnkPriceStr
            End If
            If tmpLTPrices <> 0 Then
                sqLTPDiff.Text = Format((tmpLTPrice - tmpLTPrices), "####0.0000")
            Else
                sqLTPDiff.Text = BlnkPriceStr
            End If

            If tmpLTPrice <> 0 Then
                If tmpLTPrices <> 0 Then
                    If tmpLTPrice > tmpLTPrices Then
                        sqLTTrend.Image = My.Resources.UpArrowBIG
                    ElseIf tmpLTPrice < tmpLTPrices Then
                        sqLTTrend.Image = My.Resources.DnArrowBIG
                    Else
                        sqLTTrend.Image = Nothing
                    End If
                Else
                    sqLTTrend.Image = Nothing
                End If
            Else
                sqLTTrend.Image = Nothing
            End If
            ' Rewritten on every change, so the next call's comparison uses this quantity.
            sqLTQty.Text = Format(tmpLTQty, "####0")
        End If
    End Function

    Private Sub cmbTranType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTranType.SelectedIndexChanged
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim tmpArrIdx As Integer
        ' Reloads quantity and price from the opposite side of the watch row, so a buy takes the
        ' best sell. The same index is used for both MWDCArr and SeriesDCArr.
        tmpArrIdx = GetMWArrIdx(FillSeriesId)
        If FormType = "B" Then
            ipOrdQty.Value = Init.MWDCArr(tmpArrIdx).SellQty
            ipOrdPrice.Value = Init.MWDCArr(tmpArrIdx).SellPrice / Init.SeriesDCArr(tmpArrIdx).PriceDenom
        Else
            ipOrdQty.Value = Init.MWDCArr(tmpArrIdx).BuyQty
            ipOrdPrice.Value = Init.MWDCArr(tmpArrIdx).BuyPrice / Init.SeriesDCArr(tmpArrIdx).PriceDenom
        End If
        ipOrdQty.Focus(True)
    End Sub


End Class
