' Downloads the trading day's reference and order data step by step when the download form is
' shown, marks each step's label as it finishes, then enables Continue. DL_Spot shows the
' request-reply pattern: it registers a UMSRoute, dispatches a request, and polls the form's Tag
' until reply bytes arrive. Chunks are concatenated until the header-sized total is reached. The
' reply in SocketRcvArr is then written by saveSpot to a pipe-delimited SPOTPRICE.TXT, which
' FillSpotPriceArr reads in afterwards.
Imports System.Threading
Imports System.Data.OleDb

Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    Public WithEvents UMSRouteObj As UMSRoute
    Private Sub frmDownload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Each DL_ step blocks in its own DoEvents polling loop, as DL_Spot does, so the steps run
    ''' strictly one after another even though replies arrive through events.
    ''' </summary>
    Private Sub frmDownload_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim AlMClsObj As New Utility.AlertMainClass

        Dim AlMSClsObj As New Utility.AlertMainSettingsClass

        PictureBox1.Visible = True
        TickSign = "ü"

        lblMOD.Text = Init.MsgOftheDay
        Resetlbls()
        DL_ProductList()
        FillProdArr()

        DL_ContractList()
        FillSeriesArr()

        FillInstClientArr()

        FillMktWatchArr()

        DL_PendOrd_New()
        DL_PendSLOrd()
        DL_Trades_New()
        DL_MktBBO()
        DL_MarketPicture_New()
        DL_Spot()
        DL_RetOrd_New()
        DL_RetSLOrd()
        DL_News()
        DL_Groups()
        DL_DCContractList()

        ' On a non-DC day the four DC steps are skipped, but their labels still get the tick so
        ' the form shows every step as finished.
        If IsDCDayFlag Then


            FillSeriesDCArr()

            FillMktWatchDCArr()

            DL_PendOrdDC_New()
            DL_TradesDC_New()

            DL_MktBBO_DC()

            DL_RetOrd_DC_New()
        Else
            lblPendOrdH_DC.ForeColor = Color.WhiteSmoke
            lblPendOrd_DC.BackColor = Color.GreenYellow
            lblPendOrd_DC.Text = TickSign
            lblPendOrd_DC.Refresh()

            lblTradesH_DC.ForeColor = Color.WhiteSmoke
            lblTrades_DC.BackColor = Color.GreenYellow
            lblTrades_DC.Text = TickSign
            lblTrades_DC.Refresh()

            lblBBOH_DC.ForeColor = Color.WhiteSmoke
            lblBBO_DC.BackColor = Color.GreenYellow
            lblBBO_DC.Text = TickSign
            lblBBO_DC.Refresh()

            lblRetOrdH_DC.ForeColor = Color.WhiteSmoke
            lblRetOrd_DC.BackColor = Color.GreenYellow
            lblRetOrd_DC.Text = TickSign
            lblRetOrd_DC.Refresh()
        End If


        'Utility.AlertMainSettingsClass----------------------------
        AlMSClsObj.ReadSettings()
        ' Only the first alert entry is used. gSquareOffFlag becomes True only when the first
        ' comma-separated field of its FailoverAction is exactly "Y"; for "Y,N" it is True, and
        ' for "y,N" it is False.
        AlMClsObj = AlMSClsObj.AltDet(0)
        gSquareOffFlag = IIf(AlMClsObj.FailoverAction.Split(CChar(","))(0) = "Y", True, False)

        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Download Complete!")

        'Play Complete Sound
        aBeep(1500, 500)

        PictureBox1.Visible = False

        btnContinue.Enabled = True
        btnContinue.Focus()

    End Sub

    ''' <summary>
    ''' A new route is created and registered for each call and is removed from UMSRouteRegister at
    ''' the end on every path, so repeated calls do not pile up routes.
    ''' </summary>
    Private Sub DL_Spot()


        UMSRouteObj = New UMSRoute

        CurrReq = eReqID.reqId_WS_DL_Spot_Resp

        UMSRouteObj.RegisterUMSType(eUMSGroupType.UMS_GRP_STRUCT_PROD_SS)
        NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Label12.ForeColor = Color.Gold
        lblSpot.BackColor = Color.Yellow
        lblSpot.Refresh()

        Dim lReqArr() As Byte
        Dim lActLen As Integer
        Dim lRespArr() As Byte
        Dim lConcatRespArr() As Byte
        Dim lConRet As Boolean

        lReqArr = GetSendArr(eReqID.reqID_WS_DL_Spot_Req)

        ' Tag holding a Button means no reply chunk yet; the reply handler replaces it with a byte
        ' array, which the loop detects with GetType.IsArray.
        Tag = New Button
        SocketRcvArr = New Byte(-1) {}

        lActLen = NIML_MsgBridge.DispatchMsg(lReqArr, eReqID.reqID_WS_DL_Spot_Req, eReqID.reqId_WS_DL_Spot_Resp, Me, False, True)

        If lActLen = lReqArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Spot Price Query Sent, Waiting for Reply !")
            'Rec Get Spot Price Query Resp
            ExitFlag = False
            Dim ConFlag As Boolean = False
            While ExitFlag = False

                If Tag.GetType.IsArray Then

                    lRespArr = CType(Tag, Byte())

                    Tag = New Button
                    If Not ConFlag Then
                        ' The first chunk sizes the buffer to its own length; later chunks grow it
                        ' and are copied onto its end.
                        ReDim Preserve lConcatRespArr(lRespArr.GetLength(0) - 1)
                        Array.Copy(lRespArr, 0, lConcatRespArr, 0, lRespArr.GetLength(0))
                    Else
                        ReDim Preserve lConcatRespArr(lConcatRespArr.GetLength(0) + lRespArr.GetLength(0) - 1)
                        Array.Copy(lRespArr, 0, lConcatRespArr, lConcatRespArr.GetLength(0) - lRespArr.GetLength(0), lRespArr.GetLength(0))
                    End If
                    ConFlag = True
                    ' The loop ends only when the concatenated length equals exactly the spot
                    ' reply header size, and DoEvents keeps messages flowing so the handler can
                    ' deliver further chunks.
                    If lConcatRespArr.GetLength(0) = eMsgSize.eMsgSize_WS_DL_Spot_Resp_h Then
                        ExitFlag = True
                    End If
                End If
                System.Windows.Forms.Application.DoEvents()
            End While

            lRespArr = SocketRcvArr
            ' An empty SocketRcvArr is not treated as an error: the label still turns green and
            ' saveSpot is called with an empty array.
            lConRet = IIf(lRespArr.Length = 0, False, True)

            NIML_MsgBridge.RemoveMsgNode(eReqID.reqId_WS_DL_Spot_Resp)

            If lConRet Then

                If UpdateFBStatus(lblReplyImage, lblReplyText, lRespArr) = Init.eFBStatus.eFBStatus_Success Then

                    If lConRet Then
                        saveSpot(lRespArr)
                    End If

                    lblSpot.BackColor = Color.GreenYellow
                    lblSpot.Text = TickSign
                    lblSpot.Refresh()

                Else
                    ' When the reply status is not success, the label turns red and an empty array
                    ' is still passed to saveSpot, so the existing file is overwritten.
                    lblSpot.BackColor = Color.Red
                    lblSpot.Refresh()
                    lRespArr = New Byte(-1) {}
                    saveSpot(lRespArr)
                End If

            Else
                lblSpot.BackColor = Color.GreenYellow
                lblSpot.Text = TickSign
                lblSpot.Refresh()
                lRespArr = New Byte(-1) {}
                saveSpot(lRespArr)
            End If
        Else
            lblSpot.BackColor = Color.Red
            lblSpot.Refresh()

            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Label12.ForeColor = Color.WhiteSmoke
        NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)

        FillSpotPriceArr()

    End Sub
    ''' <summary>
    ''' The row count is read at offset 68 and records start at 72. Each row becomes the fields at
    ''' +17 (8 bytes), +25 (31 bytes), the date at +12 (5 bytes, first 10 characters), an 8-space
    ''' blank column, the 4-byte number at +4, and 1 byte at +8, joined by "|" and ended with CRLF.
    ''' </summary>
    Private Sub saveSpot(ByRef ReplyArr() As Byte)
        Dim TextStr As String = ""
        Dim lrows, RepRowCounter, RecLentPos, ItemOffsetPos As Integer

        RecLentPos = 68
        lrows = GetDLRows(ReplyArr, RecLentPos)
        ItemOffsetPos = 72

        For RepRowCounter = 1 To lrows
            Dim lHighPriceLen As Integer = 0
            Dim lLowPriceLen As Integer = 0

            'Symbol Name
            TextStr = TextStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffsetPos + 17, 8)) & "|"
            TextStr = TextStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffsetPos + 25, 31)) & "|"

            TextStr = TextStr & Mid(GetDateStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffsetPos + 12, 5)), 1, 10) & "|"
            TextStr = TextStr & Space(8) & "|"
            ' saving Current Spot Price
            TextStr = TextStr & GetNumber(ReplyArr, ItemOffsetPos + 4, 4).ToString & "|"
            TextStr = TextStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ItemOffsetPos + 8, 1)) & vbCrLf

            ItemOffsetPos = ItemOffsetPos + eMsgSize.eMsgSize_WS_DL_Spot_Resp_r
            ' Records come in packets of seven, each packet led by a header. After row 7 the
            ' offset jumps to 1 * RepPacketSize + header size, and after row 14 to 2 *
            ' RepPacketSize + header size, skipping the next packet's header.
            If (RepRowCounter Mod 7) = 0 Then
                ItemOffsetPos = CInt((RepRowCounter / 7) * RepPacketSize + eMsgSize.eMsgSize_WS_DL_Spot_Resp_h)
            End If
        Next

        ' With append set to False, the whole file is replaced on every download.
        My.Computer.FileSystem.WriteAllText(PathStr & "\SPOTPRICE.TXT", TextStr, False)
    End Sub


End Class
