Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Batch Order Entry: the orders frmOrder adds while its Submit to Batch box is checked wait here
''' with their requests until Submit Batch sends them, one after another. Each row then shows its
''' reply code and text, and accepted orders go to the pending books as they do from frmOrder.
''' </summary>
Public Class frmBatchEntry

    ''' <summary>
    ''' Grid columns; TotCols is the column count.
    ''' </summary>
    Enum cMainGrid
        BuySell = 0
        Symbol = 1
        Quantity = 2
        Price = 3
        TriggerPrice = 4
        Retention = 5
        Days = 6
        OrderType = 7
        ClientType = 8
        ClientCode = 9
        ReplyCode = 10
        ReplyText = 11
        ''' <summary>
        ''' TotCols must equal the length of Headers and Widths in ConfMainGrid, which index both
        ''' arrays by these values; a new column goes before TotCols, with TotCols raised by one.
        ''' </summary>
        TotCols = 12
    End Enum

    ''' <summary>
    ''' The add request of each grid row and its client type, in row order.
    ''' </summary>
    Private BatchArr As New List(Of Byte())
    ''' <summary>
    ''' BatchArr, ClientTypeArr and the grid rows are parallel, so index i means the same order in
    ''' all three; AddOrder appends to all three and btnRemove_Click removes the same index from all
    ''' three.
    ''' </summary>
    Private ClientTypeArr As New List(Of String)

    ''' <summary>
    ''' The grid is set up here, as frmOrder may add orders before the window is first shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' ConfMainGrid must follow InitializeComponent, which creates MainGrid.
        ConfMainGrid()
    End Sub

    Private Sub frmBatchEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()
        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        ' The count includes the rows AddOrder put in before the window was loaded.
        lblReplyText.Text = MainGrid.Sheets(0).RowCount & " Order(s) in the Batch."
    End Sub

    Private Sub frmBatchEntry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        getFormPosition(Me)
    End Sub

    Private Sub frmBatchEntry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Delete And btnRemove.Enabled Then
            btnRemove_Click(btnRemove, New EventArgs)
        End If
    End Sub

    Function ConfMainGrid()
        Dim CellPrice As New NumberCellType
        Dim Headers() As String = {"Buy/Sell", "Symbol", "Quantity", "Price", "Trigger Price", "Retention", "Days", "Order Type", "Client Type", "Client Code", "Reply Code", "Reply Text"}
        Dim Widths() As Integer = {60, 150, 70, 90, 90, 70, 50, 80, 70, 110, 70, 250}

        CellPrice.DecimalPlaces = 2
        CellPrice.MaximumValue = 999999999999.99
        With MainGrid.Sheets(0)
            .ColumnCount = cMainGrid.TotCols
            .ColumnHeader.RowCount = 1
            ' Every column is locked, so the grid only displays the orders; they change only
            ' through AddOrder and Remove.
            For i As Integer = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).Text = Headers(i)
                .ColumnHeader.Cells(0, i).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(i).Width = Widths(i)
                .Columns(i).Locked = True
            Next
            .Columns(cMainGrid.Price).CellType = CellPrice
            .Columns(cMainGrid.TriggerPrice).CellType = CellPrice
        End With
        Utility.SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Adds an order frmOrder built (2001, or 2030 for a stop-loss order) as a new row; the row shows
    ''' the fields read back from the request.
    ''' </summary>
    Public Sub AddOrder(ByVal SendArr() As Byte, ByVal ClientType As String)
        ' The first four bytes, read big-endian, are the request type; 2030 picks the eSLOrderReq
        ' offsets for the fields whose position differs, and any other value picks the eOrderReq
        ' offsets.
        Dim SLFlag As Boolean = (GetNumber(SendArr, 0, 4) = 2030)
        Dim SeriesId As Integer = GetNumber(SendArr, frmOrder.eOrderReq.ContractId, 4)
        Dim Denom As Decimal = Init.SeriesArr(FindSeriesArrIndex(SeriesId)).PriceDenom
        ' The new row goes at the end, so its index matches the BatchArr index that the Add below
        ' gives the request.
        Dim RowIdx As Integer = MainGrid.Sheets(0).RowCount
        Dim OrdType As String = Chr(SendArr(IIf(SLFlag, frmOrder.eSLOrderReq.OrdType, frmOrder.eOrderReq.OrdType)))

        BatchArr.Add(SendArr)
        ClientTypeArr.Add(ClientType)
        With MainGrid.Sheets(0)
            .RowCount = RowIdx + 1
            .Cells(RowIdx, cMainGrid.BuySell).Text = IIf(Chr(SendArr(IIf(SLFlag, frmOrder.eSLOrderReq.BSFlag, frmOrder.eOrderReq.BSFlag))) = "B", "Buy", "Sell")
            .Rows(RowIdx).ForeColor = IIf(.Cells(RowIdx, cMainGrid.BuySell).Text = "Sell", Color.Red, Color.Blue)
            .Cells(RowIdx, cMainGrid.Symbol).Text = GetSeriesCode(SeriesId)
            .Cells(RowIdx, cMainGrid.Quantity).Text = GetNumber(SendArr, frmOrder.eOrderReq.OrdQty, 4).ToString
            ' Prices are stored as signed integers scaled by the series PriceDenom; for example,
            ' 125050 with a PriceDenom of 100 shows as 1250.50.
            .Cells(RowIdx, cMainGrid.Price).Value = GetNumberBoth(SendArr, frmOrder.eOrderReq.OrdPrice, 4) / Denom
            .Cells(RowIdx, cMainGrid.TriggerPrice).Value = IIf(SLFlag, GetNumberBoth(SendArr, frmOrder.eSLOrderReq.ProtPrice, 4) / Denom, 0)
            .Cells(RowIdx, cMainGrid.Retention).Text = System.Text.Encoding.UTF8.GetString(SendArr, IIf(SLFlag, frmOrder.eSLOrderReq.OrdRetention, frmOrder.eOrderReq.OrdRetention), 3)
            .Cells(RowIdx, cMainGrid.Days).Text = GetNumber(SendArr, IIf(SLFlag, frmOrder.eSLOrderReq.OrdDays, frmOrder.eOrderReq.OrdDays), 2).ToString
            ' A 2030 request shows as SL; otherwise type P shows as Market and any other type as
            ' Limit.
            .Cells(RowIdx, cMainGrid.OrderType).Text = IIf(SLFlag, "SL", IIf(OrdType = "P", "Market", "Limit"))
            .Cells(RowIdx, cMainGrid.ClientType).Text = ClientType
            .Cells(RowIdx, cMainGrid.ClientCode).Text = System.Text.Encoding.UTF8.GetString(SendArr, IIf(SLFlag, frmOrder.eSLOrderReq.ClientCd, frmOrder.eOrderReq.ClientCd), frmOrder.eOrderReq.ClientCd_Len).Trim
        End With
        lblReplyText.Text = MainGrid.Sheets(0).RowCount & " Order(s) in the Batch."
    End Sub

    ''' <summary>
    ''' Sends every order not sent yet and waits for each reply before the next. A row keeps its
    ''' reply code, so a second Submit sends only what is new; a transmission error stops the batch
    ''' and leaves the rest unsent.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim SendArr(), ReplyArr() As Byte
        Dim RequestId, SentCnt, AcceptCnt As Integer

        ' Both buttons stay disabled while the loop below runs, since Application.DoEvents would
        ' otherwise let a second Submit or a Remove run in the middle of the batch.
        btnSubmit.Enabled = False
        btnRemove.Enabled = False
        For RowIdx As Integer = 0 To MainGrid.Sheets(0).RowCount - 1
            ' A row with any reply code, 0 included, was sent by an earlier Submit and is skipped.
            If MainGrid.Sheets(0).Cells(RowIdx, cMainGrid.ReplyCode).Text <> "" Then Continue For
            SendArr = BatchArr(RowIdx)
            RequestId = GetNumber(SendArr, 0, 4)
            Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))
            ' Tag holds a Button as a non-array placeholder; the wait below ends only when Tag has
            ' been replaced by an array, which is then taken as the reply.
            Me.Tag = New Button
            ' Anything but the full request length counts as a failed send. The third argument is
            ' RequestId + 500, so 2501 for a 2001 request and 2530 for a 2030 one.
            If Init.NIML_MsgBridge.DispatchMsg(SendArr, RequestId, RequestId + 500, Me, True, False) <> SendArr.Length Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                Exit For
            End If
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Batch Order " & (RowIdx + 1).ToString & " Sent, Waiting for Reply ....")
            ' There is no timeout here: without a reply the window stays in this loop, pumping
            ' messages.
            Do Until Me.Tag.GetType.IsArray
                Application.DoEvents()
            Loop
            ReplyArr = Me.Tag
            Me.Tag = Nothing
            Start.PostUMSFetchArr.CQ_Append(ReplyArr, ReplyArr.GetLength(0))
            SentCnt += 1
            ' Only a reply whose code is 0 counts as accepted, and only then does the order go to
            ' frmOrder.SaveToFile with the row's client type.
            If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                AcceptCnt += 1
                frmOrder.SaveToFile(SendArr, ReplyArr, ClientTypeArr(RowIdx))
            End If
            MainGrid.Sheets(0).Cells(RowIdx, cMainGrid.ReplyCode).Text = GetNumber(ReplyArr, eBroadCastReply.RepCode, 4).ToString
            ' The row keeps the text UpdateFBStatus has just shown for this reply.
            MainGrid.Sheets(0).Cells(RowIdx, cMainGrid.ReplyText).Text = lblReplyText.Text
        Next
        If SentCnt > 0 Then
            ' The summary shows success only when every order sent was accepted, so 3 of 3 shows
            ' in green and 2 of 3 in red.
            UpdateFBStatus(lblReplyImage, lblReplyText, IIf(AcceptCnt = SentCnt, eFBStatus.eFBStatus_Success, eFBStatus.eFBStatus_Error), AcceptCnt.ToString & " of " & SentCnt.ToString & " Batch Order(s) Accepted.")
        ElseIf lblReplyText.ForeColor <> Color.Red Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No Order in the Batch to Submit.")
        End If
        btnSubmit.Enabled = True
        btnRemove.Enabled = True
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim RowIdx As Integer = MainGrid.Sheets(0).ActiveRowIndex
        If MainGrid.Sheets(0).RowCount = 0 Or RowIdx < 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select an order to remove.")
            Exit Sub
        End If
        ' The grid row and both lists lose the same index, which keeps them parallel; later rows
        ' shift up by one.
        MainGrid.Sheets(0).Rows.Remove(RowIdx, 1)
        BatchArr.RemoveAt(RowIdx)
        ClientTypeArr.RemoveAt(RowIdx)
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, MainGrid.Sheets(0).RowCount & " Order(s) in the Batch.")
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Function SetColor() As Boolean
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        For Each Btn As Button In New Button() {btnSubmit, btnRemove, btnClose}
            Btn.ForeColor = clsCustColor.ActionButton_ForeColor
            Btn.BackColor = clsCustColor.ActionButton_BackColor
        Next
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
