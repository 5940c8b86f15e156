Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Best five bids and offers of one futures contract, opened from the market watch (Enter on a
''' row). The depth comes from the market picture query (1452, reply 1552); last price, close and
''' change come from MWArr, which the broadcast keeps up to date. Start.UpdateBBOWnd queries again
''' after each trade of the contract. frmMWDCBBO is the same window for delivery contracts.
''' </summary>
Public Class frmMWBBO

    Public SeriesId As Integer                              'Series id the window shows
    Public Multiplier As Integer                            'Series multiplier
    Public MWActiveIdx As Integer                           'Market watch row the window was opened from
    Public TimerStatus As String = ""                       'Broadcast timer state of the market watch
    Public MWFormRef As frmMarketwatch                      'Market watch that opened this window
    Public QueryFlag As Boolean = False                     'True while a query is waiting for its reply

    Protected EqualSym As String = "◄►"
    Protected UpSym As String = "▲"
    Protected DownSym As String = "▼"

    ''' <summary>
    ''' Fields of the 1552 reply: the old reply header (see MsgBridge.vb), then five depth levels of
    ''' 20 bytes from DepthStart, as frmDownload reads them.
    ''' </summary>
    Public Enum FldReply As Integer
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        DepthStart = 188
        DepthSize = 20
    End Enum
    Public Enum FldReplyDet As Integer
        BidPrice = 0
        BidQty = 4
        OfferPrice = 8
        OfferQty = 12
    End Enum
    Public Enum cBBOGrid
        BidQty
        BidPrice
        OfferPrice
        OfferQty
        TotCols
    End Enum

    ''' <summary>
    ''' Sends the market picture query for SeriesId and shows the five levels of the reply. The
    ''' labels are refreshed from the market watch array whatever the reply.
    ''' </summary>
    Public Sub QueryMWBBO_New()
        Dim SendArr() As Byte
        Dim ReplyArr() As Byte

        Me.QueryFlag = True
        Try
            SendArr = GetSendArr(1452)
            System.Array.Copy(GetInt2ByteArr(SeriesId), 0, SendArr, cSendArrOffset + 0, 4)
            ' A non-array placeholder keeps the wait loop running until the reply replaces it.
            Me.Tag = New Button
            If MITAREN_MsgBridge.DispatchMsg(SendArr, 1452, 1552, Me, True, True) = SendArr.Length Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Market Picture Query Sent, Waiting for Reply !")
                Do Until Me.Tag.GetType.IsArray
                    Application.DoEvents()
                Loop
                ReplyArr = Me.Tag
                Me.Tag = Nothing
                If GetNumber(ReplyArr, FldReply.RepCode, 4) = 0 Then
                    FillBBOGrid(ReplyArr)
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Market Picture Query Successful !")
                Else
                    UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr)
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If
        Catch ex As Exception
        End Try
        FillLabels()
        Me.QueryFlag = False
    End Sub

    ''' <summary>
    ''' Writes the five depth levels of a reply into the grid. Prices are in hundredths; a zero
    ''' field shows blank.
    ''' </summary>
    Public Function FillBBOGrid(ByVal ReplyArr() As Byte) As Boolean
        Dim i, Offset As Integer

        With BBOGrid.Sheets(0)
            Offset = FldReply.DepthStart
            For i = 0 To 4
                .Cells(i, cBBOGrid.BidQty).Text = IIf(GetNumber(ReplyArr, Offset + FldReplyDet.BidQty, 4) = 0, "", GetNumber(ReplyArr, Offset + FldReplyDet.BidQty, 4))
                .Cells(i, cBBOGrid.BidPrice).Text = IIf(GetNumberBoth(ReplyArr, Offset + FldReplyDet.BidPrice, 4) = 0, "", Format(GetNumberBoth(ReplyArr, Offset + FldReplyDet.BidPrice, 4) / 100, "##,##,##0.00"))
                .Cells(i, cBBOGrid.OfferPrice).Text = IIf(GetNumberBoth(ReplyArr, Offset + FldReplyDet.OfferPrice, 4) = 0, "", Format(GetNumberBoth(ReplyArr, Offset + FldReplyDet.OfferPrice, 4) / 100, "##,##,##0.00"))
                .Cells(i, cBBOGrid.OfferQty).Text = IIf(GetNumber(ReplyArr, Offset + FldReplyDet.OfferQty, 4) = 0, "", GetNumber(ReplyArr, Offset + FldReplyDet.OfferQty, 4))
                Offset = Offset + FldReply.DepthSize
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' The contract's entry in the market watch array, and False when it has none.
    ''' </summary>
    Protected Overridable Function GetMWRec(ByRef MWRec As MWDet) As Boolean
        Dim i As Integer = FindSeriesId(SeriesId)
        If i < 0 Then Return False
        MWRec = Init.MWArr(i)
        Return True
    End Function

    Protected Overridable Function GetContractCode() As String
        Return GetSeriesCode(SeriesId)
    End Function

    ''' <summary>
    ''' Close, last traded price, change over close and trend, worked out as frmMWBBOSpread does
    ''' for each leg.
    ''' </summary>
    Public Function FillLabels() As Boolean
        Dim tmpMW As MWDet
        Dim lInt2 As Integer

        lblTimerStatus.Text = TimerStatus
        If Not GetMWRec(tmpMW) Then Return False

        lblClosePrice.Text = Format(tmpMW.ClosePrice / 100, "##,##,##0.00")
        If tmpMW.LastTradeQty <> 0 Then
            lblLTP.Text = Format(tmpMW.LastTradePrice / 100, "##,##,##0.00")
        Else
            lblLTP.Text = ""
        End If
        If tmpMW.TotVol > 0 And tmpMW.LastTradePrice > tmpMW.ClosePrice Then
            lblTrend.ForeColor = Color.Lime
            lblTrend.Text = UpSym
        ElseIf tmpMW.TotVol > 0 And tmpMW.LastTradePrice < tmpMW.ClosePrice Then
            lblTrend.ForeColor = Color.Red
            lblTrend.Text = DownSym
        Else
            lblTrend.ForeColor = Color.Blue
            lblTrend.Text = EqualSym
        End If

        lInt2 = tmpMW.LastTradePrice - tmpMW.ClosePrice
        lblChangeOver.Text = Format(lInt2 / 100, "##,##,##0.00")
        If tmpMW.ClosePrice = 0 Then
            lblChangeOver.Text = lblChangeOver.Text & "(" & "0.00" & "%)"
        Else
            lblChangeOver.Text = lblChangeOver.Text & "(" & Format((lInt2 * 100) / tmpMW.ClosePrice, "##,##,##0.00").Trim & "%)"
        End If
        Return True
    End Function

    ''' <summary>
    ''' Five depth rows: bid quantity and price, then offer price and quantity.
    ''' </summary>
    Public Function ConfBBOGrid()
        Dim txtQty As New NumberCellType
        Dim txtPrice As New NumberCellType
        Dim i As Integer

        txtQty.DecimalPlaces = 0
        txtQty.MaximumValue = 999999
        txtPrice.DecimalPlaces = 2
        txtPrice.ShowSeparator = True
        txtPrice.MaximumValue = 999999999999.99

        With BBOGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnCount = cBBOGrid.TotCols
            .RowCount = 5

            .ColumnHeader.Cells(0, cBBOGrid.BidQty).Text = "Bid Qty"
            .ColumnHeader.Cells(0, cBBOGrid.BidPrice).Text = "Bid Price"
            .ColumnHeader.Cells(0, cBBOGrid.OfferPrice).Text = "Offer Price"
            .ColumnHeader.Cells(0, cBBOGrid.OfferQty).Text = "Offer Qty"
            For i = 0 To cBBOGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).HorizontalAlignment = CellHorizontalAlignment.Right
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Width = IIf(i = cBBOGrid.BidQty Or i = cBBOGrid.OfferQty, 60, 100)
                .Columns(i).CellType = IIf(i = cBBOGrid.BidQty Or i = cBBOGrid.OfferQty, txtQty, txtPrice)
                .Columns(i).Locked = True
            Next

            ' Bids in blue and offers in red, as in the spread depth window.
            For i = 0 To 4
                .Cells(i, cBBOGrid.BidQty).ForeColor = Color.Blue
                .Cells(i, cBBOGrid.BidPrice).ForeColor = Color.Blue
                .Cells(i, cBBOGrid.OfferPrice).ForeColor = Color.Red
                .Cells(i, cBBOGrid.OfferQty).ForeColor = Color.Red
            Next
        End With

        SetGridRow(BBOGrid, 0)
    End Function

    ''' <summary>
    ''' Tells the market watch that its depth window is closed.
    ''' </summary>
    Protected Overridable Sub SetMWClosed()
        If MWFormRef IsNot Nothing Then MWFormRef.MWBBOFormOpenFlag = False
    End Sub

    Private Sub frmMWBBO_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SetMWClosed()
        getFormPosition(Me)
    End Sub

    Private Sub frmMWBBO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the window only while no query is waiting.
        If e.KeyCode = Keys.Escape And Not QueryFlag Then Me.Close()
    End Sub

    Private Sub frmMWBBO_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        Call SetColor()
    End Sub

    Private Sub frmMWBBO_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Text = "Market Picture ( " & GetContractCode() & " )"
        lblSeriesCode.Text = GetContractCode()
        ConfBBOGrid()
        QueryMWBBO_New()
        BBOGrid.Focus()
    End Sub

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblSeriesCode.ForeColor = clsCustColor.Label_Heading_ForeColor
        lblTimerStatus.ForeColor = clsCustColor.Label_Heading_ForeColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(BBOGrid)
        Return True
    End Function
End Class
