Imports System.Text

''' <summary>
''' Client Code Modification - Submitted. Lists the modifications frmCCM_New sent (request 2025)
''' that the server holds for this trader, each with the status the server gave it. The query is
''' 3025 and its reply 3525, in the new layout: the count at 230, records from 232.
''' </summary>
Public Class frmCCMSubmitted

    ''' <summary>
    ''' These indexes must match the column order built into tmpTable in Load.
    ''' </summary>
    Public Enum cMainGrid
        BuySale = 0
        ProductCode = 1
        AssetCode = 2
        Maturity = 3
        CallPut = 4
        StrikePrice = 5
        Client = 6
        NewClient = 7
        TradeId = 8
        CCMTime = 9
        Status = 10
        TotCols = 11
    End Enum

    Public WithEvents UMSRouteObj As New UMSRoute
    Dim tmpTable As New DataTable
    Dim ExitFlag As Boolean
    Dim IdxSeriesArr As Integer
    Dim PacketRequestId As Integer = 3025
    Dim PacketReplyId As Integer = 3525

    ''' <summary>
    ''' The count of modifications is a 2-byte number at offset 230 of each reply packet.
    ''' </summary>
    Public Enum eCCMReply
        CCMDetCount = 230
    End Enum

    ''' <summary>
    ''' Offsets are for the first record of a packet. A record holds the fields of the 2025 request
    ''' (contract, trade id, buy/sell flag, old and new client code), then the time the server took
    ''' it (GetTimeStr's 8 bytes) and its status letter. Records are 89 bytes, 5 to a packet.
    ''' </summary>
    Public Enum eCCMReplyDet
        ContractId = 232
        TradeId = 236
        BSFlag = 261
        OldClientCode = 262
        NewClientCode = 287
        TimeStamp = 312
        Status = 320
        TradeId_Len = 25
        ClientCode_Len = 25
        TimeStamp_Len = 8
        TotalLen = 89
        PacketRepCount = 5
    End Enum

    Private Sub frmCCMSubmitted_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    Private Sub frmCCMSubmitted_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' The 1605 registration lets UMSRouteObj_UMSArrived see the end of the reply.
    ''' </summary>
    Private Sub frmCCMSubmitted_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        For Each ColName As String In New String() {"BuySell", "ProductCode", "AssetCode", "Maturity", "CallPut", "StrikePrice", "ClientCode", "NewClientCode", "TradeId", "CCMTime", "Status"}
            tmpTable.Columns.Add(ColName, Type.GetType("System.String"))
        Next
        tmpTable.Columns("Maturity").DataType = Type.GetType("System.DateTime")
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ConfMainGrid()
    End Sub

    Private Sub frmCCMSubmitted_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnRefresh_Click(sender, e)
    End Sub

    Function ConfMainGrid()
        Dim MaturityCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        MaturityCell.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        MaturityCell.UserDefinedFormat = "dd MMM"
        Dim Headers() As String = {"Buy/Sell", "Product Code", "Underlying Code", "Maturity", "Call/Put", "Strike Price", "Client", "New Client", "Trade ID", "Time", "Status"}
        Dim Widths() As Integer = {68, 150, 150, 80, 50, 95, 150, 150, 200, 130, 60}
        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            For i As Integer = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, i).Text = Headers(i)
                .ColumnHeader.Cells(0, i).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                .ColumnHeader.Cells(0, i).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                .Columns(i).Width = Widths(i)
                .Columns(i).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                .Columns(i).Locked = True
            Next
            .Columns(cMainGrid.Maturity).CellType = MaturityCell
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .Columns(cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        End With
        SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Record i sits in packet Row = (i - 1) \ 5, at slot i - Row * 5 - 1 of that packet.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim i, Row, Pos As Integer
        Dim dr As DataRow
        tmpTable.Rows.Clear()
        For i = 1 To GetDLRows_New(ReplyArr, eCCMReply.CCMDetCount)
            Row = (i - 1) \ eCCMReplyDet.PacketRepCount
            Pos = Row * Init.RepPacketSize_New + (i - Row * eCCMReplyDet.PacketRepCount - 1) * eCCMReplyDet.TotalLen
            IdxSeriesArr = FindSeriesArrIndex(GetNumber(ReplyArr, Pos + eCCMReplyDet.ContractId, 4))
            dr = tmpTable.NewRow
            dr("BuySell") = IIf(Encoding.UTF8.GetString(ReplyArr, Pos + eCCMReplyDet.BSFlag, 1) = "B", "Buy", "Sell")
            dr("ProductCode") = SeriesArr(IdxSeriesArr).ProdCode
            dr("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
            dr("Maturity") = SeriesArr(IdxSeriesArr).SeriesExpDate
            If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                dr("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                dr("StrikePrice") = Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
            End If
            dr("ClientCode") = Encoding.UTF8.GetString(ReplyArr, Pos + eCCMReplyDet.OldClientCode, eCCMReplyDet.ClientCode_Len).Trim
            dr("NewClientCode") = Encoding.UTF8.GetString(ReplyArr, Pos + eCCMReplyDet.NewClientCode, eCCMReplyDet.ClientCode_Len).Trim
            dr("TradeId") = Encoding.UTF8.GetString(ReplyArr, Pos + eCCMReplyDet.TradeId, eCCMReplyDet.TradeId_Len).Trim
            dr("CCMTime") = GetTimeStr(Encoding.UTF8.GetString(ReplyArr, Pos + eCCMReplyDet.TimeStamp, eCCMReplyDet.TimeStamp_Len), False)
            dr("Status") = GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, Pos + eCCMReplyDet.Status, 1))
            tmpTable.Rows.Add(dr)
        Next
    End Sub

    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        ' A 1605 carrying 3525 at offset 24 ends the wait in btnRefresh_Click.
        If UMSType = 1605 And GetNumber(UMSRouteObj.Fetch(), 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' The reply packets gather in Init.SocketRcvArr until the 1605 notice ends the wait.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False
        Dim SendArr() As Byte = GetSendArr_New(PacketRequestId)
        Dim RcvArr() As Byte
        Me.Tag = New Button
        ReDim Init.SocketRcvArr(-1)
        If Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True) = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Submitted Client Code Modification Query Sent, Waiting for Reply !")
            ExitFlag = False
            While Not ExitFlag
                Application.DoEvents()
            End While
            RcvArr = Init.SocketRcvArr
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If RcvArr.Length = 0 Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Submitted Client Code Modification Query Processed!")
            ElseIf UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then
                FillGridData(RcvArr)
                ConfMainGrid()
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Function SetColor() As Boolean
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor
        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function

End Class
