''' <summary>
''' frmMWBBO for a delivery contract, opened from frmMarketwatchDC. F1 (or +) and F2 (or -) open
''' the delivery order window on this contract; frmOrderDC then takes its quantity and price from
''' the depth row chosen here through setOrderProp.
''' </summary>
Public Class frmMWDCBBO
    Inherits frmMWBBO

    Public Shadows MWFormRef As frmMarketwatchDC            'Delivery market watch that opened this window
    Public FContractId As Integer                           'Futures contract of the delivery contract

    Public Sub New()
        MyBase.New()
        Me.Name = "frmMWDCBBO"
    End Sub

    Protected Overrides Function GetMWRec(ByRef MWRec As MWDet) As Boolean
        Dim i As Integer = FindSeriesDCId(SeriesId)
        If i < 0 Then Return False
        MWRec = Init.MWDCArr(i)
        Return True
    End Function

    Protected Overrides Function GetContractCode() As String
        Return GetSeriesDCCode(SeriesId)
    End Function

    Protected Overrides Sub SetMWClosed()
        If MWFormRef IsNot Nothing Then MWFormRef.MWBBOFormOpenFlag = False
    End Sub

    Private Sub BBOGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BBOGrid.KeyDown
        Dim tmpType As Char

        ' The same keys and the same dealer rights as the delivery market watch.
        If CustodianFlag Or DealerType = 6 Then Exit Sub
        If e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then
            tmpType = "B"c
        ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then
            tmpType = "S"c
        Else
            Exit Sub
        End If

        frmOrderDC.Close()
        frmOrderDC.MdiParent = Start
        frmOrderDC.frmMWW = MWFormRef
        frmOrderDC.frmBBO = Me
        frmOrderDC.FormType = tmpType
        frmOrderDC.FillSeriesId = SeriesId
        frmOrderDC.FillFContractId = FContractId
        frmOrderDC.TickSize = FindTickSizeDC(SeriesId)
        frmOrderDC.BringToFront()
        frmOrderDC.Dock = DockStyle.None
        frmOrderDC.Show()
        frmOrderDC.WindowState = FormWindowState.Normal
        frmOrderDC.Select()
    End Sub

    ''' <summary>
    ''' Puts into the order window the quantity of the opposite side down to the active depth row
    ''' and that row's price: a buy takes the offers, a sell the bids. Returns an empty string, or a
    ''' message when there is no quantity on that side.
    ''' </summary>
    Public Function setOrderProp(ByVal frmOrdDC As frmOrderDC) As String
        Dim i, QtyCol, PriceCol As Integer
        Dim Qty As Integer = 0
        Dim tmpRow As Integer = BBOGrid.Sheets(0).ActiveRowIndex

        setOrderProp = ""
        If frmOrdDC.FormType = "B"c Then
            QtyCol = cBBOGrid.OfferQty
            PriceCol = cBBOGrid.OfferPrice
        Else
            QtyCol = cBBOGrid.BidQty
            PriceCol = cBBOGrid.BidPrice
        End If
        With BBOGrid.Sheets(0)
            For i = 0 To tmpRow
                Qty = Qty + Val(.Cells(i, QtyCol).Text.Replace(",", ""))
            Next
            If Qty = 0 Then Return "No opposit order on BBO Window."
            frmOrdDC.ipOrdQty.Value = Qty
            frmOrdDC.ipOrdPrice.Value = Val(.Cells(tmpRow, PriceCol).Text.Replace(",", ""))
        End With
    End Function
End Class
