Imports FarPoint.Win

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOrder

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False on a call from the finalizer, when other managed objects may already
        ' be finalized, so the component container is released only on an explicit Dispose. The
        ' Nothing check covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths so the form's own window resources are released even
        ' when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Handles clauses bind to these WithEvents fields, so assigning a new control to one moves its
    ''' handlers to the new instance and detaches them from the old one.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panTradeHist As System.Windows.Forms.Panel
    Friend WithEvents lblNetPos As System.Windows.Forms.Label
    Friend WithEvents lblSellAvg As System.Windows.Forms.Label
    Friend WithEvents lblBuyAvg As System.Windows.Forms.Label
    Friend WithEvents lblTotSell As System.Windows.Forms.Label
    Friend WithEvents lblTotBuy As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTranType As System.Windows.Forms.ComboBox
    Friend WithEvents ipClientCode As FarPoint.Win.Input.FpText
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents chkAlertSetting As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOrdType As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents chkSubmit2Batch As System.Windows.Forms.CheckBox
    Friend WithEvents ipProtPrice As FarPoint.Win.Input.FpDouble
    Friend WithEvents lblTriggerPrice As System.Windows.Forms.Label
    Friend WithEvents ipNoDays As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbRetention As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientType As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpDouble
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbMaturity As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProdType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAssetCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSeriesName As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents sqSellPrice As System.Windows.Forms.Label
    Friend WithEvents sqBuyPrice As System.Windows.Forms.Label
    Friend WithEvents sqLTPrice As System.Windows.Forms.Label
    Friend WithEvents sqBuyQty As System.Windows.Forms.Label
    Friend WithEvents sqBPDiff As System.Windows.Forms.Label
    Friend WithEvents sqSellQty As System.Windows.Forms.Label
    Friend WithEvents sqSPDiff As System.Windows.Forms.Label
    Friend WithEvents sqBPTrend As System.Windows.Forms.Label
    Friend WithEvents sqSPTrend As System.Windows.Forms.Label
    Friend WithEvents sqLTPDiff As System.Windows.Forms.Label
    Friend WithEvents sqLTTrend As System.Windows.Forms.Label
    Friend WithEvents TLP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents sqLTQty As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbOptionType As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmbStrikePrice As System.Windows.Forms.ComboBox

#Region "Common Declarations"
    Public FormType As Char
    Public FillSeriesId As Integer
    Public FillQty As Integer
    Public FillPrice As Decimal

    Public ModiFormRef As frmPendingOrders      'used to refer the FormRef object of main form
    Public ModiFlag As Boolean                'used to tell wether the function called is for modification

    Public OrgQty As Integer
    Public OrderId As String

    Public frmMWW As frmMarketwatch
    Public frmBBO As frmMWBBO

    Public ExitFlag As Boolean
    Public ConfFlag As Boolean = False
    Private FindStr As String = ""

    Private SubmitErrCode As Integer

    Private EnterPressed As Boolean

    Public TickSize As Integer      'Used for MKT / MKTP Order entry form for Order Price Control
    Public BlnkPriceStr As String = "0.00"
    Public BlnkQtyStr As String = "0"
    Public CellClickFlag As Boolean
    Public IdxSeriesArr As Integer      'Display scrip in Window Title instead of Symbol and Stock Option Code
#End Region

    ''' <summary>
    ''' WithEvents fields stay Nothing until they are assigned, so any code added here that touches
    ''' the controls must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting ExitFlag ends the wait for a reply if the form closes while it is pumping messages.
    ''' </summary>
    Private Sub frmOrder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        ModiFlag = False
        Init.RTAFlag = True
    End Sub

    ''' <summary>
    ''' Key handler for the whole form; KeyPreview is on, so it sees the keys of every input first.
    ''' F1 or + turns the window to a buy, F2 or - to a sell.
    ''' </summary>
    Private Sub frmOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' btnLimit is disabled while a submit waits for its reply, so no key starts a second one.
        If btnLimit.Enabled = False Then
            e.Handled = True
            Exit Sub
        End If
        ' Any key other than Enter cancels a pending "press ENTER again" prompt.
        If e.KeyCode <> Keys.Enter And EnterPressed = True Then
            EnterPressed = False
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "")
        End If
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Enter Then
            ' With the Alt+L setting, Enter alone never submits.
            If Init.OrdSubmitKey <> eOrdSubmitKey.ALT_L Then
                If Init.SingleEnterOrderSubmission = True Or Init.OrdSubmitKey = eOrdSubmitKey.ENTER_ONLY Then
                    btnLimit_Click(btnLimit, Nothing)
                Else
                    ' Two-step confirmation: the first Enter arms, the second submits.
                    EnterPressed = Not (EnterPressed)
                    If EnterPressed = True Then
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Press ENTER again to Submit Order !")
                    Else
                        btnLimit_Click(btnLimit, Nothing)
                    End If
                End If
            End If
        ElseIf e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
            cmbOrdType.SelectedIndex = 0
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then
            cmbOrdType.SelectedIndex = 1
            e.SuppressKeyPress = True
        End If
        ' Alt+L submits in every submit-key mode.
        If e.Alt = True And e.KeyCode = Keys.L Then
            btnLimit_Click(btnLimit, New EventArgs)
        End If
    End Sub

    Private Sub frmOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The quote and position panel stays hidden until Show Information is pressed.
        Me.Height = 145
        TLP.RowStyles(0).Height = 0
        Panel4.Visible = False

        If frmMWW IsNot Nothing Then
            ' Centred across the market watch and bottom-aligned with it.
            Me.Left = frmMWW.Left + (frmMWW.Width - Me.Width) / 2
            Me.Top = frmMWW.Bottom - Me.Height
        End If

        SetWindowsPara()

        EnterPressed = False
        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.ForeColor = Color.Blue
        lblReplyText.Text = ""

        cmbProdType.SelectedIndex = 0
        FillAssetCombo()
        cmbRetention.SelectedIndex = eRetentionType.GFD
        cmbTranType.SelectedIndex = eOrderType.Limit
        ' GroupId 1 defaults to "O"; every other group defaults to "N".
        cmbClientType.SelectedIndex = IIf(Init.GroupId = 1, 0, 1)

        chkAlertSetting.Checked = IIf(Init.AltSetFlag = "Y", True, False)
    End Sub

    ''' <summary>
    ''' FormType "B" is a buy; any other value is a sell.
    ''' </summary>
    Private Function SetWindowsPara()
        If FormType = "B" Then
            Me.BackColor = Color.Blue
            Me.Text = "Buy Order Entry"
            cmbOrdType.SelectedIndex = 0
        Else
            Me.BackColor = Color.Red
            Me.Text = "Sell Order Entry"
            cmbOrdType.SelectedIndex = 1
        End If
        If FillSeriesId <> 0 Then
            Me.Text = Me.Text + " ( " + GetSeriesCode(FillSeriesId) + " ) "
        End If
    End Function

    ''' <summary>
    ''' Lists the asset codes of the selected product type; spread series are left out.
    ''' </summary>
    Private Function FillAssetCombo()
        Dim tmpCnt As Integer
        Dim tmpStr As String

        cmbAssetCode.Items.Clear()
        For tmpCnt = 1 To Init.SeriesArr.GetLength(0) - 1
            If Init.SeriesArr(tmpCnt).SeriesType <> "S" And Init.SeriesArr(tmpCnt).ProdType = cmbProdType.Text Then
                tmpStr = GetAssetCode(Init.SeriesArr(tmpCnt).ProdId)
                If Not cmbAssetCode.Items.Contains(tmpStr) Then cmbAssetCode.Items.Add(tmpStr)
            End If
        Next
        If cmbAssetCode.Items.Count > 0 Then cmbAssetCode.SelectedIndex = 0
        FillContractCombo()
    End Function

    ''' <summary>
    ''' Lists the maturities of the selected asset and, for options (CO), its strike prices and
    ''' option types.
    ''' </summary>
    Private Function FillContractCombo()
        Dim tmpCnt As Integer

        cmbMaturity.Items.Clear()
        cmbStrikePrice.Items.Clear()
        cmbOptionType.Items.Clear()
        For tmpCnt = 1 To Init.SeriesArr.GetLength(0) - 1
            With Init.SeriesArr(tmpCnt)
                If .SeriesType <> "S" And .ProdType = cmbProdType.Text And GetAssetCode(.ProdId) = cmbAssetCode.Text Then
                    If Not cmbMaturity.Items.Contains(.ContractMonth) Then cmbMaturity.Items.Add(.ContractMonth)
                    If .ProdType = "CO" Then
                        If Not cmbStrikePrice.Items.Contains(Format(.StrikePrice / 100, "#0.00")) Then cmbStrikePrice.Items.Add(Format(.StrikePrice / 100, "#0.00"))
                        If Not cmbOptionType.Items.Contains(.Call_Put) Then cmbOptionType.Items.Add(.Call_Put)
                    End If
                End If
            End With
        Next
        If cmbMaturity.Items.Count > 0 Then cmbMaturity.SelectedIndex = 0
        If cmbStrikePrice.Items.Count > 0 Then cmbStrikePrice.SelectedIndex = 0
        If cmbOptionType.Items.Count > 0 Then cmbOptionType.SelectedIndex = 0
        cmbStrikePrice.Enabled = (cmbProdType.Text = "CO")
        cmbOptionType.Enabled = (cmbProdType.Text = "CO")
    End Function

    ''' <summary>
    ''' The SeriesArr index of the contract the combos select, or -1 when none matches.
    ''' </summary>
    Private Function GetSelSeriesIdx() As Integer
        Dim tmpCnt As Integer

        GetSelSeriesIdx = -1
        For tmpCnt = 1 To Init.SeriesArr.GetLength(0) - 1
            With Init.SeriesArr(tmpCnt)
                If .SeriesType <> "S" And .ProdType = cmbProdType.Text And GetAssetCode(.ProdId) = cmbAssetCode.Text And .ContractMonth = cmbMaturity.Text Then
                    If .ProdType <> "CO" Or (.Call_Put = cmbOptionType.Text And Format(.StrikePrice / 100, "#0.00") = cmbStrikePrice.Text) Then
                        Return tmpCnt
                    End If
                End If
            End With
        Next
    End Function

    Private Sub cmbProdType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProdType.LostFocus
        If ConfFlag = True Then FillAssetCombo()
    End Sub

    ''' <summary>
    ''' ConfFlag is set only at the end of ConfOrder, so focus changes during setup change nothing.
    ''' </summary>
    Private Sub cmbAssetCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAssetCode.LostFocus
        If ConfFlag = True Then
            FillContractCombo()
            TickSize = Utility.FindTickSizeByAssetCode(cmbAssetCode.Text)
            cmbMaturity_LostFocus(cmbMaturity, e)
        End If
    End Sub

    Private Sub cmbMaturity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMaturity.LostFocus
        If ConfFlag = True Then
            IdxSeriesArr = GetSelSeriesIdx()
            If IdxSeriesArr < 0 Then Exit Sub
            FillSeriesId = Init.SeriesArr(IdxSeriesArr).SeriesId
            SetWindowsPara()
            RefreshSeriesLine()
        End If
    End Sub

    ''' <summary>
    ''' Prefills the form from FillSeriesId, FillQty and FillPrice, and ends by setting ConfFlag.
    ''' Without a series, the contract the combos show is taken.
    ''' </summary>
    Function ConfOrder() As Boolean
        If FillSeriesId > 0 Then
            IdxSeriesArr = Utility.FindSeriesArrIndex(FillSeriesId)
            If IdxSeriesArr > 0 Then
                cmbProdType.SelectedItem = Init.SeriesArr(IdxSeriesArr).ProdType
                FillAssetCombo()
                cmbAssetCode.SelectedItem = GetAssetCode(Init.SeriesArr(IdxSeriesArr).ProdId)
                FillContractCombo()
                cmbMaturity.SelectedItem = Init.SeriesArr(IdxSeriesArr).ContractMonth
                cmbStrikePrice.SelectedItem = Format(Init.SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
                cmbOptionType.SelectedItem = Init.SeriesArr(IdxSeriesArr).Call_Put
            End If
            ipOrdQty.Value = FillQty
            ipOrdPrice.Value = FillPrice
            ShowMsgAndBeep(FillPrice)
        Else
            IdxSeriesArr = GetSelSeriesIdx()
            If IdxSeriesArr > 0 Then FillSeriesId = Init.SeriesArr(IdxSeriesArr).SeriesId
        End If
        If FillSeriesId > 0 Then
            If TickSize <= 0 Then TickSize = Utility.FindTickSize(FillSeriesId)
            SetWindowsPara()
            RefreshSeriesLine()
            ' The position labels and the snap quote come from the market-watch row.
            Start.UpdateOrderWnd(FillSeriesId)
        End If
        ipOrdQty.Focus()
        ConfFlag = True
        Return True
    End Function

    Private Sub frmOrder_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ConfOrder()
        If chkAlertSetting.Checked = True Then
            chkAlertSetting_LostFocus(chkAlertSetting, New EventArgs)
            ipOrdQty.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the series line and the snap quote from the current market-watch data.
    ''' </summary>
    Public Sub RefreshSeriesLine()
        Dim i As Integer
        IdxSeriesArr = Utility.FindSeriesArrIndex(FillSeriesId)
        i = Utility.GetMWArrIdx(FillSeriesId)
        If IdxSeriesArr < 0 Or i < 0 Then Exit Sub
        lblSeriesName.Text = GetAssetCode(Init.SeriesArr(IdxSeriesArr).ProdId) + "-" + Init.SeriesArr(IdxSeriesArr).ContractMonth & Space(5) & "  Buy: "
        If Init.MWArr(i).BuyQty > 0 Then
            lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWArr(i).BuyQty) & "@" & Format(Init.MWArr(i).BuyPrice / Init.SeriesArr(IdxSeriesArr).PriceDenom, "#####0.00")
        Else
            lblSeriesName.Text = lblSeriesName.Text + "                    "
        End If
        lblSeriesName.Text = lblSeriesName.Text + Space(5) & " Sell: "
        If Init.MWArr(i).SellQty > 0 Then
            lblSeriesName.Text = lblSeriesName.Text + CStr(Init.MWArr(i).SellQty) + "@" & Format(Init.MWArr(i).SellPrice / Init.SeriesArr(IdxSeriesArr).PriceDenom, "#####0.00")
        End If
        SetSnapQuote(FillSeriesId)
    End Sub

    ''' <summary>
    ''' Updates the snap quote only where a value changed. The labels' text is the previous state,
    ''' and the trend arrows compare the new price with it. MWArr keeps the indexes of SeriesArr.
    ''' </summary>
    Function SetSnapQuote(ByVal tmpSeriesId As Integer)
        Dim i As Integer = Utility.GetMWArrIdx(tmpSeriesId)
        If i < 0 Then Exit Function
        Dim tmpDenom As Decimal = Init.SeriesArr(i).PriceDenom
        Dim tmpBuyPrice As Decimal = Init.MWArr(i).BuyPrice / tmpDenom
        Dim tmpSellPrice As Decimal = Init.MWArr(i).SellPrice / tmpDenom
        Dim tmpLTPrice As Decimal = Init.MWArr(i).LastTradePrice / tmpDenom
        Dim tmpBuyPrices As Decimal = CDec(Val(sqBuyPrice.Text))
        Dim tmpSellPrices As Decimal = CDec(Val(sqSellPrice.Text))
        Dim tmpLTPrices As Decimal = CDec(Val(sqLTPrice.Text))

        If tmpBuyPrice <> tmpBuyPrices Or Init.MWArr(i).BuyQty <> CInt(Val(sqBuyQty.Text)) Then
            sqBuyPrice.Text = IIf(tmpBuyPrice <> 0, Format(tmpBuyPrice, "####0.00"), BlnkPriceStr)
            sqBuyQty.Text = IIf(Init.MWArr(i).BuyQty <> 0, Format(Init.MWArr(i).BuyQty, "####0"), BlnkQtyStr)
            sqBPDiff.Text = IIf(tmpBuyPrices <> 0, Format(tmpBuyPrice - tmpBuyPrices, "####0.00"), BlnkPriceStr)
            sqBPTrend.Image = GetTrendImage(tmpBuyPrice, tmpBuyPrices, False)
        End If

        If tmpSellPrice <> tmpSellPrices Or Init.MWArr(i).SellQty <> CInt(Val(sqSellQty.Text)) Then
            sqSellPrice.Text = IIf(tmpSellPrice <> 0, Format(tmpSellPrice, "####0.00"), BlnkPriceStr)
            sqSellQty.Text = IIf(Init.MWArr(i).SellQty <> 0, Format(Init.MWArr(i).SellQty, "####0"), BlnkQtyStr)
            sqSPDiff.Text = IIf(tmpSellPrices <> 0, Format(tmpSellPrice - tmpSellPrices, "####0.00"), BlnkPriceStr)
            sqSPTrend.Image = GetTrendImage(tmpSellPrice, tmpSellPrices, False)
        End If

        If tmpLTPrice <> tmpLTPrices Or Init.MWArr(i).LastTradeQty <> CInt(Val(sqLTQty.Text)) Then
            ' "12.34/5": Val stops at "/", so the next call reads 12.34 back as the last price.
            sqLTPrice.Text = IIf(tmpLTPrice <> 0, Format(tmpLTPrice, "####0.00") + "/" + Format(Init.MWArr(i).LastTradeQty, "####0"), BlnkPriceStr)
            sqLTPDiff.Text = IIf(tmpLTPrices <> 0, Format(tmpLTPrice - tmpLTPrices, "####0.00"), BlnkPriceStr)
            sqLTTrend.Image = GetTrendImage(tmpLTPrice, tmpLTPrices, True)
            sqLTQty.Text = Format(Init.MWArr(i).LastTradeQty, "####0")
        End If
    End Function

    ''' <summary>
    ''' The up or down arrow for a price that rose or fell; none without an earlier price.
    ''' </summary>
    Private Function GetTrendImage(ByVal NewPrice As Decimal, ByVal OldPrice As Decimal, ByVal BigFlag As Boolean) As Image
        If NewPrice = 0 Or OldPrice = 0 Or NewPrice = OldPrice Then Return Nothing
        If NewPrice > OldPrice Then Return IIf(BigFlag, My.Resources.UpArrowBIG, My.Resources.UpArrow)
        Return IIf(BigFlag, My.Resources.DnArrowBIG, My.Resources.DnArrow)
    End Function

    ''' <summary>
    ''' Builds the add request of the entered order: 2001 (eOrderReq) for limit and market orders,
    ''' 2030 (eSLOrderReq, with a 4-byte trigger price) for stop-loss orders. Prices go as integers
    ''' scaled by the series' PriceDenom.
    ''' </summary>
    Function GetOrderArr(ByVal PassVal As Integer, ByVal ProtPrice As Integer) As Byte()
        Dim SendArr() As Byte
        Dim ByteArr() As Byte
        Dim ClientCd As String
        Dim SLFlag As Boolean = (cmbTranType.SelectedIndex = eOrderType.SL)

        SendArr = Utility.GetSendArr_New(IIf(SLFlag, 2030, eMsgType.ORDER_REQ))

        ByteArr = Utility.GetInt2ByteArr(Init.SeriesArr(IdxSeriesArr).SeriesId)
        Array.Copy(ByteArr, 0, SendArr, eOrderReq.ContractId, eOrderReq.ContractId_Len)
        ByteArr = Utility.GetInt2ByteArr(CInt(ipOrdQty.Value))
        Array.Copy(ByteArr, 0, SendArr, eOrderReq.OrdQty, eOrderReq.OrdQty_Len)
        ByteArr = Utility.GetInt2ByteArr(PassVal)
        Array.Copy(ByteArr, 0, SendArr, eOrderReq.OrdPrice, eOrderReq.OrdPrice_Len)

        If Trim(cmbClientType.Text) = "O" Then
            ClientCd = "own"
        ElseIf Trim(cmbClientType.Text) = "N" Then
            ClientCd = Trim(ipClientCode.Text)
        Else
            ClientCd = Trim(cmbClientCode.Text)
        End If
        ' The client code is space padded to its 25 bytes.
        ClientCd = PadR(ClientCd, eOrderReq.ClientCd_Len)

        If SLFlag Then
            ByteArr = Utility.GetInt2ByteArr(ProtPrice)
            Array.Copy(ByteArr, 0, SendArr, eSLOrderReq.ProtPrice, eSLOrderReq.ProtPrice_Len)
            ByteArr = Utility.GetShort2ByteArrBE(IIf(CInt(ipNoDays.Value) = 0, 1, CInt(ipNoDays.Value)))
            Array.Copy(ByteArr, 0, SendArr, eSLOrderReq.OrdDays, eSLOrderReq.OrdDays_Len)
            ByteArr = System.Text.Encoding.UTF8.GetBytes(ClientCd)
            Array.Copy(ByteArr, 0, SendArr, eSLOrderReq.ClientCd, eSLOrderReq.ClientCd_Len)
            ByteArr = System.Text.Encoding.UTF8.GetBytes(Trim(cmbRetention.Text))
            Array.Copy(ByteArr, 0, SendArr, eSLOrderReq.OrdRetention, eSLOrderReq.OrdRetention_Len)
            SendArr(eSLOrderReq.ClientType) = Asc(Trim(cmbClientType.Text))
            SendArr(eSLOrderReq.OrdType) = Asc("N")
            SendArr(eSLOrderReq.BSFlag) = Asc(Mid(cmbOrdType.Text, 1, 1))
        Else
            ByteArr = Utility.GetShort2ByteArrBE(0)
            Array.Copy(ByteArr, 0, SendArr, eOrderReq.ProtPrice, eOrderReq.ProtPrice_Len)
            ByteArr = Utility.GetShort2ByteArrBE(IIf(CInt(ipNoDays.Value) = 0, 1, CInt(ipNoDays.Value)))
            Array.Copy(ByteArr, 0, SendArr, eOrderReq.OrdDays, eOrderReq.OrdDays_Len)
            ByteArr = System.Text.Encoding.UTF8.GetBytes(ClientCd)
            Array.Copy(ByteArr, 0, SendArr, eOrderReq.ClientCd, eOrderReq.ClientCd_Len)
            ' A market order is sent as IOC, whatever the retention shown.
            ByteArr = System.Text.Encoding.UTF8.GetBytes(IIf(cmbTranType.SelectedIndex = eOrderType.Market, "IOC", Trim(cmbRetention.Text)))
            Array.Copy(ByteArr, 0, SendArr, eOrderReq.OrdRetention, eOrderReq.OrdRetention_Len)
            SendArr(eOrderReq.ClientType) = Asc(Trim(cmbClientType.Text))
            SendArr(eOrderReq.OrdType) = Asc(IIf(cmbTranType.SelectedIndex = eOrderType.Market, "P", "L"))
            SendArr(eOrderReq.BSFlag) = Asc(Mid(cmbOrdType.Text, 1, 1))
        End If
        Return SendArr
    End Function

    ''' <summary>
    ''' Checks the entry, then sends it, or adds it to the batch when Submit to Batch is checked.
    ''' The button is disabled first so a repeated click or key cannot re-enter; every exit below
    ''' enables it again.
    ''' </summary>
    Private Sub btnLimit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        Dim PassVal As Integer
        Dim ProtPrice As Integer
        Dim SendArr() As Byte
        Dim UMSArr() As Byte
        Dim ReqId As Integer
        Dim OrdDuration As String

        SubmitErrCode = 0
        btnLimit.Enabled = False
        IdxSeriesArr = GetSelSeriesIdx()

        If IdxSeriesArr < 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Invalid Contract.")
            btnLimit.Enabled = True
            Exit Sub
        End If
        If cmbClientType.Text = "N" And Trim(ipClientCode.Text) = "" Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Invalid Client Code.")
            btnLimit.Enabled = True
            Exit Sub
        End If
        If CInt(ipOrdQty.Value) <= 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Quantity must be more than zero")
            btnLimit.Enabled = True
            Exit Sub
        End If

        PassVal = CInt(ipOrdPrice.Value * Init.SeriesArr(IdxSeriesArr).PriceDenom)
        ProtPrice = CInt(ipProtPrice.Value * Init.SeriesArr(IdxSeriesArr).PriceDenom)
        Select Case cmbTranType.SelectedIndex
            Case eOrderType.Limit
                OrdDuration = "Limit"
                If PassVal = 0 Then
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Limit Order cannot have zero price!!")
                    btnLimit.Enabled = True
                    Exit Sub
                End If
            Case eOrderType.SL
                OrdDuration = "Stoploss"
                If ProtPrice = 0 Then
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Stoploss Order cannot have zero trigger price!!")
                    btnLimit.Enabled = True
                    Exit Sub
                End If
            Case Else
                OrdDuration = "Market"
                PassVal = 0
        End Select

        SendArr = GetOrderArr(PassVal, ProtPrice)
        Init.OrderInfoString = GetSeriesCode(Init.SeriesArr(IdxSeriesArr).SeriesId) & " " & cmbOrdType.Text & " " & ipOrdQty.Text & "@" & ipOrdPrice.Text & " " & IIf(cmbClientType.Text = "O", "OWN", ipClientCode.Text) & "-" & cmbClientType.Text

        If chkSubmit2Batch.Checked = True Then
            frmBatchEntry.AddOrder(SendArr, Trim(cmbClientType.Text))
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, OrdDuration & " Order added to Batch !")
        Else
            ReqId = Utility.GetNumber(SendArr, 0, 4)
            Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))
            Me.Tag = New Button
            lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
            lblReplyText.ForeColor = Color.Blue

            If Init.NIML_MsgBridge.DispatchMsg(SendArr, ReqId, ReqId + 500, Me, True, False) = SendArr.Length Then
                lblReplyText.Text = "Add " & OrdDuration & " Order Request Sent!, Waiting for Reply ...."
                ExitFlag = False
                ' Ends when Tag becomes the reply, or when FormClosing sets ExitFlag. No message is
                ' handled after the reply, so the order is in the pending file before the UMS timer
                ' takes the trade messages that follow it.
                While ExitFlag = False
                    Application.DoEvents()
                    ExitFlag = ExitFlag Or Me.Tag.GetType.IsArray
                End While
                UMSArr = TryCast(Me.Tag, Byte())
                Me.Tag = Nothing
                If UMSArr IsNot Nothing Then
                    Start.PostUMSFetchArr.CQ_Append(UMSArr, UMSArr.GetLength(0))
                    ' Only an accepted order goes into the pending files; after any other reply
                    ' the entered fields are kept for a retry.
                    If UpdateFBStatus(lblReplyImage, lblReplyText, UMSArr) = eFBStatus.eFBStatus_Success Then
                        SaveToFile(SendArr, UMSArr, Trim(cmbClientType.Text))
                    Else
                        SubmitErrCode = 1
                    End If
                End If
            Else
                SubmitErrCode = 1
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If
        End If

        ' After success the quantity and client are reset, or the alert defaults applied again.
        If SubmitErrCode = 0 Then
            If chkAlertSetting.Checked Then
                chkAlertSetting_LostFocus(chkAlertSetting, New EventArgs)
            Else
                cmbClientType.SelectedIndex = IIf(Init.GroupId = 1, 0, 1)
                ipOrdQty.Value = 0
            End If
        End If
        ipOrdQty.Focus()
        btnLimit.Enabled = True
    End Sub

    ''' <summary>
    ''' Appends an accepted order to its pending file and reloads the pending books: stop-loss
    ''' orders (2030) to DL_PEND_SL_ORD.dat, institutional limit orders to DL_PEND_INST_ORD.dat and
    ''' the other limit orders to DL_PEND_ORD.dat, each in the field order its readers use. A market
    ''' order is immediate or cancel and stays out. Prices are kept as the integers sent.
    ''' </summary>
    Public Function SaveToFile(ByVal SenderArr() As Byte, ByVal ReplyArr() As Byte, ByVal ClientType As String)
        Dim tmpDesc As String
        Dim tmpTime As String = Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, eOrderReply.TimeStamp, eOrderReply.TimeStamp_Len), False)
        Dim tmpOrderId As String = System.Text.Encoding.UTF8.GetString(ReplyArr, eOrderReply.OrderId, eOrderReply.OrderId_Len).Trim
        Dim tmpRRFlag As String = Chr(ReplyArr(eOrderReply.RRFlag))

        If Utility.GetNumber(SenderArr, 0, 4) = 2030 Then
            tmpDesc = Utility.GetNumber(SenderArr, eSLOrderReq.ContractId, 4).ToString + "|"
            tmpDesc += Utility.GetNumber(SenderArr, eSLOrderReq.OrdQty, 4).ToString + "|"
            tmpDesc += Utility.GetNumber(SenderArr, eSLOrderReq.OrdQty, 4).ToString + "|"
            tmpDesc += Utility.GetNumberBoth(SenderArr, eSLOrderReq.OrdPrice, 4).ToString + "|"
            tmpDesc += Utility.GetNumberBoth(SenderArr, eSLOrderReq.ProtPrice, 4).ToString + "|"
            tmpDesc += System.Text.Encoding.UTF8.GetString(SenderArr, eSLOrderReq.OrdRetention, 3) + "|"
            tmpDesc += Utility.GetNumber(SenderArr, eSLOrderReq.OrdDays, 2).ToString + "|"
            tmpDesc += Chr(SenderArr(eSLOrderReq.OrdType)) + "|" + Chr(SenderArr(eSLOrderReq.BSFlag)) + "|" + ClientType + "|"
            tmpDesc += tmpOrderId + "|"
            tmpDesc += System.Text.Encoding.UTF8.GetString(SenderArr, eSLOrderReq.ClientCd, eSLOrderReq.ClientCd_Len).Trim + "|"
            tmpDesc += Mid(tmpTime, 12, 8) + vbCrLf
            My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_PEND_SL_ORD.dat", tmpDesc, True)
        ElseIf Chr(SenderArr(eOrderReq.OrdType)) = "L" Then
            If ClientType = "I" Then
                tmpDesc = Utility.GetNumber(SenderArr, eOrderReq.ContractId, 4).ToString + "|"
                tmpDesc += Utility.GetNumber(ReplyArr, eOrderReply.OrdQty, 4).ToString + "|"
                tmpDesc += Utility.GetNumberBoth(SenderArr, eOrderReq.OrdPrice, 4).ToString + "|0|"
                tmpDesc += System.Text.Encoding.UTF8.GetString(SenderArr, eOrderReq.OrdRetention, 3) + "|"
                tmpDesc += Utility.GetNumber(SenderArr, eOrderReq.OrdDays, 2).ToString + "|"
                tmpDesc += Chr(SenderArr(eOrderReq.BSFlag)) + "|" + tmpRRFlag + "|" + tmpOrderId + "|"
                tmpDesc += System.Text.Encoding.UTF8.GetString(SenderArr, eOrderReq.ClientCd, eOrderReq.ClientCd_Len).Trim + "|"
                tmpDesc += Mid(tmpTime, 12, 8) + "|" + Chr(SenderArr(eOrderReq.OrdType)) + "|" + Mid(tmpTime, 1, 10) + vbCrLf
                My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_PEND_INST_ORD.dat", tmpDesc, True)
            Else
                ' Both quantities are reduced by SMTPRetQty, the part a self-match prevention
                ' already returned; it counts for this one record only.
                tmpDesc = Utility.GetNumber(SenderArr, eOrderReq.ContractId, 4).ToString + "|"
                tmpDesc += (Utility.GetNumber(SenderArr, eOrderReq.OrdQty, 4) - Init.SMTPRetQty).ToString + "|"
                tmpDesc += (Utility.GetNumber(ReplyArr, eOrderReply.OrdQty, 4) - Init.SMTPRetQty).ToString + "|"
                tmpDesc += Utility.GetNumberBoth(SenderArr, eOrderReq.OrdPrice, 4).ToString + "|"
                tmpDesc += Utility.GetNumber(SenderArr, eOrderReq.OrdDays, 2).ToString + "|"
                tmpDesc += Chr(SenderArr(eOrderReq.BSFlag)) + "|" + Chr(SenderArr(eOrderReq.OrdType)) + "|" + tmpOrderId + "|"
                tmpDesc += System.Text.Encoding.UTF8.GetString(SenderArr, eOrderReq.OrdRetention, 3) + "|"
                tmpDesc += System.Text.Encoding.UTF8.GetString(SenderArr, eOrderReq.ClientCd, eOrderReq.ClientCd_Len).Trim + "|"
                tmpDesc += ClientType + "|" + tmpRRFlag + "|" + Mid(tmpTime, 12, 8) + vbCrLf
                Init.SMTPRetQty = 0
                My.Computer.FileSystem.WriteAllText(Init.PathStr & "\DL_PEND_ORD.dat", tmpDesc, True)
            End If
        End If
        Start.ReReadPendOrdFile()
    End Function

    ''' <summary>
    ''' Applies the first alert-settings entry: field 2 of Quantity is the quantity (when above 0),
    ''' fields 1 and 2 of DefaultValue the client type and code.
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
                If Val(tmpQty(2)) > 0 Then ipOrdQty.Value = Val(tmpQty(2))
                Select Case WinSettings(1)
                    Case "O"
                        cmbClientType.SelectedIndex = 0
                        ipClientCode.Text = "OWN"
                    Case "N"
                        cmbClientType.SelectedIndex = 1
                        ipClientCode.Text = WinSettings(2)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' The state is kept in Init.AltSetFlag for the next window. Unchecked, the client goes back to
    ''' the default and the quantity and price to the best opposite quote of the market watch.
    ''' </summary>
    Private Sub chkAlertSetting_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlertSetting.CheckedChanged
        Dim BuyQty As Integer = 0
        Dim BuyPrice As Decimal = 0
        Dim SellQty As Integer = 0
        Dim SellPrice As Decimal = 0

        Init.AltSetFlag = IIf(chkAlertSetting.Checked = True, "Y", "N")
        If chkAlertSetting.Checked = True Then
            chkAlertSetting_LostFocus(chkAlertSetting, e)
        Else
            cmbClientType.SelectedIndex = IIf(Init.GroupId = 1, 0, 1)
            If frmMWW IsNot Nothing Then
                frmMWW.RequeryOrdPara(CStr(FormType), FillSeriesId, BuyQty, BuyPrice, SellQty, SellPrice)
                ipOrdQty.Value = IIf(FormType = "B", SellQty, BuyQty)
                ipOrdPrice.Value = IIf(FormType = "B", SellPrice, BuyPrice)
                ShowMsgAndBeep(CDec(ipOrdPrice.Value))
            End If
        End If
    End Sub

    Private Sub chkSubmit2Batch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSubmit2Batch.CheckedChanged
        btnLimit.Text = IIf(chkSubmit2Batch.Checked, "Add to &Batch", "&Submit")
    End Sub

    ''' <summary>
    ''' Shows or hides the snap quote and position panel above the entry row.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        Panel4.Visible = Not Panel4.Visible
        TLP.RowStyles(0).Height = IIf(Panel4.Visible, TLP.RowStyles(1).Height, 0)
        Me.Height = IIf(Panel4.Visible, Me.Height + TLP.RowStyles(1).Height, Me.Height - TLP.RowStyles(1).Height)
        btnInfo.Text = IIf(Panel4.Visible, "Hide &Information", "Show &Information")
        If Panel4.Visible Then RefreshSeriesLine()
    End Sub

    ''' <summary>
    ''' Fills from the opposite side: a buy takes the best sell, a sell the best buy.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim tmpArrIdx As Integer = Utility.GetMWArrIdx(FillSeriesId)
        If tmpArrIdx < 0 Then Exit Sub
        If FormType = "B" Then
            ipOrdQty.Value = Init.MWArr(tmpArrIdx).SellQty
            ipOrdPrice.Value = Init.MWArr(tmpArrIdx).SellPrice / Init.SeriesArr(tmpArrIdx).PriceDenom
        Else
            ipOrdQty.Value = Init.MWArr(tmpArrIdx).BuyQty
            ipOrdPrice.Value = Init.MWArr(tmpArrIdx).BuyPrice / Init.SeriesArr(tmpArrIdx).PriceDenom
        End If
        ShowMsgAndBeep(CDec(ipOrdPrice.Value))
        ipOrdQty.Focus(True)
    End Sub

    ''' <summary>
    ''' A zero price means the opposite side had no order: a beep and an error line.
    ''' </summary>
    Function ShowMsgAndBeep(ByVal PassVal As Decimal)
        If PassVal = 0 Then
            Beep()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch.")
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "")
        End If
    End Function

    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAssetCode.Enter, cmbClientCode.Enter, cmbMaturity.Enter
        FindStr = ""
    End Sub

    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbAssetCode.KeyPress, cmbClientCode.KeyPress, cmbMaturity.KeyPress
        FindItemHelpString(sender, e)
    End Sub

    ''' <summary>
    ''' Type-ahead search in a combo. A character that breaks the match is dropped, so FindStr stays
    ''' the longest matching prefix; Backspace shortens it, and an empty prefix selects the first
    ''' item.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim cbo As ComboBox = CType(sender, ComboBox)
        Dim transFind As Integer

        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            FindStr += e.KeyChar
            transFind = cbo.FindString(FindStr)
            If transFind <> -1 Then
                cbo.SelectedIndex = transFind
            Else
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            e.Handled = True
        ElseIf Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            transFind = IIf(FindStr.Length = 0, 0, cbo.FindString(FindStr))
            If transFind <> -1 And cbo.Items.Count > 0 Then cbo.SelectedIndex = transFind
            e.Handled = True
        End If
        cbo.SelectionLength = FindStr.Length
    End Sub

    Private Sub FindCboHelp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbAssetCode.KeyDown, cmbClientCode.KeyDown, cmbMaturity.KeyDown
        ' Arrow keys move through the list, so the typed search starts again.
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            FindStr = ""
            CType(sender, ComboBox).SelectedText = ""
        End If
    End Sub

    ''' <summary>
    ''' Up and Down step the quantity by one (not below 0) and the prices by one tick. TickSize is
    ''' in PriceDenom units: an off-tick price moves to the next tick, an on-tick price one tick.
    ''' The form's own KeyDown has already seen the key (KeyPreview).
    ''' </summary>
    Private Sub ipClientCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ipClientCode.KeyDown, ipNoDays.KeyDown, ipOrdPrice.KeyDown, ipOrdQty.KeyDown, ipProtPrice.KeyDown
        Dim CurrPrice, Denom As Decimal
        Dim PriceBox As FarPoint.Win.Input.FpDouble

        If e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Down Then Exit Sub
        If sender Is ipOrdQty Then
            If e.KeyCode = Keys.Up Then
                ipOrdQty.Value = CInt(ipOrdQty.Value) + 1
            ElseIf CInt(ipOrdQty.Value) > 0 Then
                ipOrdQty.Value = CInt(ipOrdQty.Value) - 1
            End If
            e.Handled = True
        ElseIf (sender Is ipOrdPrice Or sender Is ipProtPrice) And TickSize > 0 Then
            IdxSeriesArr = Utility.FindSeriesArrIndex(FillSeriesId)
            If IdxSeriesArr < 0 Then Exit Sub
            PriceBox = CType(sender, FarPoint.Win.Input.FpDouble)
            Denom = Init.SeriesArr(IdxSeriesArr).PriceDenom
            CurrPrice = CDec(PriceBox.Value) * Denom
            If e.KeyCode = Keys.Up Then
                CurrPrice = CurrPrice + TickSize - (CurrPrice Mod TickSize)
            ElseIf CurrPrice > 0 Then
                CurrPrice = CurrPrice - IIf(CurrPrice Mod TickSize = 0, TickSize, CurrPrice Mod TickSize)
            End If
            PriceBox.Value = CurrPrice / Denom
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only digits, upper-case letters and Backspace are taken into a client code.
    ''' </summary>
    Private Sub ipClientCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ipClientCode.KeyPress
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsUpper(e.KeyChar) Or e.KeyChar = ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub

    Private Sub cmbClientType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientType.SelectedIndexChanged
        ' "O" trades the member's own account; "N" takes a typed client code.
        If cmbClientType.SelectedIndex = 0 Then
            ipClientCode.Text = "OWN"
            ipClientCode.Enabled = False
        Else
            ipClientCode.Text = ""
            ipClientCode.Enabled = True
        End If
        ' For dealer types 5, 7, 8 and 9 the client comes from the LPTM settings and stays locked.
        If Init.DealerType = 5 Or Init.DealerType = 7 Or Init.DealerType = 8 Or Init.DealerType = 9 Then
            cmbClientType.SelectedIndex = IIf(Init.LPTM_ClientType = "O", 0, 1)
            cmbClientType.Enabled = False
            ipClientCode.Text = Init.LPTM_ClientCode
            ipClientCode.Enabled = False
        End If
    End Sub

    Private Sub cmbClientType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientType.LostFocus
        If ipClientCode.Enabled Then ipClientCode.Focus()
    End Sub

    Private Sub cmbOrdType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOrdType.SelectedIndexChanged, cmbOrdType.LostFocus
        FormType = CChar(Mid(cmbOrdType.Text, 1, 1))
        SetWindowsPara()
    End Sub

    ''' <summary>
    ''' Days are entered only for GTD.
    ''' </summary>
    Private Sub cmbRetention_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRetention.SelectedIndexChanged
        ipNoDays.Enabled = (cmbRetention.SelectedIndex = eRetentionType.GTD)
    End Sub

    Private Sub cmbRetention_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRetention.LostFocus
        If ipNoDays.Enabled Then ActiveControl = ipNoDays
    End Sub

    ''' <summary>
    ''' A stop-loss order takes a trigger price; a market order has no price and is immediate or
    ''' cancel.
    ''' </summary>
    Private Sub cmbTranType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTranType.SelectedIndexChanged
        ipProtPrice.Enabled = (cmbTranType.SelectedIndex = eOrderType.SL)
        If ipProtPrice.Enabled = False Then ipProtPrice.Value = 0
        ipOrdPrice.Enabled = (cmbTranType.SelectedIndex <> eOrderType.Market)
        If cmbTranType.SelectedIndex = eOrderType.Market Then
            ipOrdPrice.Value = 0
            cmbRetention.SelectedIndex = eRetentionType.IOC
        End If
    End Sub

End Class
