' Computes a five-level spread ladder from two five-row order books and passes a chosen level to
' an order-entry window. CalcBadla walks SellGrid and then BuyGrid, pairing each bid row with the
' offer quantity still left, and writes per-step price differences, matched quantities, cumulative
' quantities and running average prices into SpreadGrid. Key presses on SpreadGrid open
' frmOrderSpread as a buy or sell window, seeded from the active row of MWFormRef's main grid and
' given a reference to this form. setOrderProp then copies the active SpreadGrid row, as CalcBadla
' left it, into that window. The menu handlers switch SpreadGrid between percentage and AROI
' columns and record the choice in gBBO_Spread_Absolute.
Partial Public Class frmMWBBOSpread
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column indexes of BuyGrid. TotCols follows the last real column, so its value, 6, is the
    ''' column count. The order and values match cSellGrid exactly, which is why setOrderProp can
    ''' read BuyGrid with cSellGrid members.
    ''' </summary>
    Public Enum cBuyGrid
        BidQty
        BidPrice
        OfferPrice
        OfferQty
        RemBidQty
        RemOfferQty
        TotCols
    End Enum
    Public Enum cSellGrid
        BidQty
        BidPrice
        OfferPrice
        OfferQty
        RemBidQty
        RemOfferQty
        TotCols
    End Enum

    ''' <summary>
    ''' Column indexes of SpreadGrid: the sell-side columns come first, then the buy-side ones, then
    ''' SActQty and BActQty at 10 and 11, with TotCols at 12. SQty and BQty hold running totals,
    ''' while SActQty and BActQty hold only the quantity matched at that step.
    ''' </summary>
    Public Enum cSpreadGrid
        SPercent
        SAROI
        SAvgPrice
        SQty
        SPrice
        BPrice
        BQty
        BAvgPrice
        BPercent
        BAROI
        SActQty
        BActQty
        TotCols
    End Enum

    ''' <summary>
    ''' Fills SpreadGrid rows 0 to 4 with the sell-side ladder from SellGrid and then the buy-side
    ''' ladder from BuyGrid, using the same pairing walk for both. Every path returns True.
    ''' </summary>
    Function CalcBadla() As Boolean

        Dim Ret As Boolean = True
        Dim SellBaseValue As Integer = 0, BuyBaseValue As Integer = 0
        Dim MinQty, Stat, I, HedgeRow, CompareOfferValue, K As Integer
        Dim TotActQty As Integer = 0, TotActAmount As Double = 0
        ' The output cells must be blanked first. Later steps read the previous row's SQty, and
        ' the averaging pass skips rows whose SQty reads as zero, so values from an earlier run
        ' would otherwise leak in. The Rem columns are reset to the full quantities so the walk
        ' below can consume them.
        For I = 0 To 4
            With Me.SpreadGrid.Sheets(0)
                .Cells(I, cSpreadGrid.SPrice).Text = "" : .Cells(I, cSpreadGrid.SActQty).Text = ""
                .Cells(I, cSpreadGrid.SQty).Text = "" : .Cells(I, cSpreadGrid.SAvgPrice).Text = ""
                .Cells(I, cSpreadGrid.BPrice).Text = "" : .Cells(I, cSpreadGrid.BActQty).Text = ""
                .Cells(I, cSpreadGrid.BQty).Text = "" : .Cells(I, cSpreadGrid.BAvgPrice).Text = ""
            End With
            With Me.SellGrid.Sheets(0)
                SellBaseValue = SellBaseValue + .Cells(I, cSellGrid.BidQty).Value
                .Cells(I, cSellGrid.RemBidQty).Value = .Cells(I, cSellGrid.BidQty).Value
                BuyBaseValue = BuyBaseValue + .Cells(I, cSellGrid.OfferQty).Value
                .Cells(I, cSellGrid.RemOfferQty).Value = .Cells(I, cSellGrid.OfferQty).Value
            End With
        Next
        MinQty = Math.Min(SellBaseValue, BuyBaseValue)

        K = 0
        I = 0
        With Me.SellGrid.Sheets(0)
            Do While (I < 5)
                If K > 4 Then Exit Do
                If Val(.Cells(I, cSellGrid.BidQty).Text) <> 0 Then
                    CompareOfferValue = 0
                    ' HedgeRow stops at the first offer row with nonzero remaining quantity.
                    ' CompareOfferValue records whether one was found, because a loop that ends
                    ' without Exit For leaves HedgeRow at 5.
                    For HedgeRow = 0 To 4
                        If Val(.Cells(HedgeRow, cSellGrid.RemOfferQty).Text) <> 0 Then
                            CompareOfferValue = -1
                            Exit For
                        End If
                    Next

                    If CompareOfferValue <> 0 Then
                        ' Worked example: bids are 100 at 50 and 50 at 49, offers are 60 at 48 and
                        ' 200 at 47. Step 1 pairs 50 with 48, giving price 2 and qty 60, with 40
                        ' of the bid left. Step 2 pairs the same bid with 47, giving price 3, qty
                        ' 40 and a cumulative 100, and the bid is done. Step 3 pairs 49 with 47,
                        ' giving price 2, qty 50 and a cumulative 150. The empty third bid row
                        ' then ends the walk.
                        Me.SpreadGrid.Sheets(0).Cells(K, cSpreadGrid.SPrice).Text = .Cells(I, cSellGrid.BidPrice).Value - .Cells(HedgeRow, cSellGrid.OfferPrice).Value
                        MinQty = Math.Min(Val(.Cells(I, cSellGrid.RemBidQty).Text), Val(.Cells(HedgeRow, cSellGrid.RemOfferQty).Text))
                        Me.SpreadGrid.Sheets(0).Cells(K, cSpreadGrid.SActQty).Text = MinQty
                        .Cells(I, cSellGrid.RemBidQty).Value = .Cells(I, cSellGrid.RemBidQty).Value - MinQty
                        .Cells(HedgeRow, cSellGrid.RemOfferQty).Value = .Cells(HedgeRow, cSellGrid.RemOfferQty).Value - MinQty

                        ' SQty is cumulative: the step quantity plus the previous row's SQty.
                        ' SActQty keeps the step quantity alone.
                        If K <> 0 Then MinQty = MinQty + Val(Me.SpreadGrid.Sheets(0).Cells(K - 1, cSpreadGrid.SQty).Text)
                        Me.SpreadGrid.Sheets(0).Cells(K, cSpreadGrid.SQty).Text = MinQty
                        K = K + 1
                        If Val(.Cells(I, cSellGrid.RemBidQty).Text) <= 0 Then I = I + 1
                    Else 'There is no Paired-Offer
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop
        End With

        ' Builds a running volume-weighted average over the steps so far. With the example above,
        ' the averages are 120/60 = 2, 240/100 = 2.4 and 340/150 ≈ 2.27.
        For K = 0 To 4
            With Me.SpreadGrid.Sheets(0)
                If Val(.Cells(K, cSpreadGrid.SQty).Text) > 0 Then
                    'Activity Report
                    TotActQty = TotActQty + Val(.Cells(K, cSpreadGrid.SActQty).Text)
                    TotActAmount = TotActAmount + (Val(.Cells(K, cSpreadGrid.SActQty).Text) * Val(.Cells(K, cSpreadGrid.SPrice).Text))
                    .Cells(K, cSpreadGrid.SAvgPrice).Text = TotActAmount / TotActQty
                End If
            End With
        Next

        ' Counters and totals are reset so the buy-side pass starts from zero. TotActQty and
        ' TotActAmount in particular would otherwise carry the sell-side totals into BAvgPrice.
        SellBaseValue = 0 : BuyBaseValue = 0 : MinQty = 0
        TotActQty = 0 : I = 0 : HedgeRow = 0
        K = 0 : CompareOfferValue = 0 : K = 0
        TotActQty = 0 : TotActAmount = 0
        For I = 0 To 4
            With Me.BuyGrid.Sheets(0)
                SellBaseValue = SellBaseValue + .Cells(I, cBuyGrid.BidQty).Value
                .Cells(I, cBuyGrid.RemBidQty).Value = .Cells(I, cBuyGrid.BidQty).Value
                BuyBaseValue = BuyBaseValue + .Cells(I, cBuyGrid.OfferQty).Value
                .Cells(I, cBuyGrid.RemOfferQty).Value = .Cells(I, cBuyGrid.OfferQty).Value
            End With
        Next
        MinQty = Math.Min(SellBaseValue, BuyBaseValue)

        K = 0
        I = 0
        With Me.BuyGrid.Sheets(0)
            ' This is the same pairing walk as on the sell side, but BPrice is the offer price
            ' minus the bid price, the reverse sign of SPrice.
            Do While (I < 5)
                If K > 4 Then Exit Do
                If Val(.Cells(I, cBuyGrid.BidQty).Text) <> 0 Then
                    CompareOfferValue = 0
                    For HedgeRow = 0 To 4
                        If Val(.Cells(HedgeRow, cBuyGrid.RemOfferQty).Text) <> 0 Then
                            CompareOfferValue = -1
                            Exit For
                        End If
                    Next

                    If CompareOfferValue <> 0 Then
                        Me.SpreadGrid.Sheets(0).Cells(K, cSpreadGrid.BPrice).Text = .Cells(HedgeRow, cBuyGrid.OfferPrice).Value - .Cells(I, cBuyGrid.BidPrice).Value
                        MinQty = Math.Min(Val(.Cells(I, cBuyGrid.RemBidQty).Text), Val(.Cells(HedgeRow, cBuyGrid.RemOfferQty).Text))
                        Me.SpreadGrid.Sheets(0).Cells(K, cSpreadGrid.BActQty).Text = MinQty
                        .Cells(I, cBuyGrid.RemBidQty).Value = .Cells(I, cBuyGrid.RemBidQty).Value - MinQty
                        .Cells(HedgeRow, cBuyGrid.RemOfferQty).Value = .Cells(HedgeRow, cBuyGrid.RemOfferQty).Value - MinQty

                        If K <> 0 Then MinQty = MinQty + Val(Me.SpreadGrid.Sheets(0).Cells(K - 1, cSpreadGrid.BQty).Text)
                        Me.SpreadGrid.Sheets(0).Cells(K, cSpreadGrid.BQty).Text = MinQty
                        K = K + 1
                        If Val(.Cells(I, cBuyGrid.RemBidQty).Text) <= 0 Then I = I + 1
                    Else 'There is no Paired-Offer
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop
        End With

        ' Fills BAvgPrice from BActQty and BPrice the same way SAvgPrice was filled.
        For K = 0 To 4
            With Me.SpreadGrid.Sheets(0)
                If Val(.Cells(K, cSpreadGrid.BQty).Text) > 0 Then
                    'Activity Report
                    TotActQty = TotActQty + Val(.Cells(K, cSpreadGrid.BActQty).Text)
                    TotActAmount = TotActAmount + (Val(.Cells(K, cSpreadGrid.BActQty).Text) * Val(.Cells(K, cSpreadGrid.BPrice).Text))
                    .Cells(K, cSpreadGrid.BAvgPrice).Text = TotActAmount / TotActQty
                End If
            End With
        Next

        Return Ret
    End Function

    Private Sub lblBuyOffers_Click(sender As System.Object, e As System.EventArgs) Handles lblBuyOffers.Click

    End Sub

    Private Sub Label6_Click(sender As System.Object, e As System.EventArgs) Handles Label6.Click

    End Sub

    ''' <summary>
    ''' Add or F1 opens the order window as a buy (FormType B), seeded with the sell quantity and
    ''' sell price of MWFormRef's active main-grid row. Subtract or F2 opens it as a sell (S),
    ''' seeded with the buy side of that row. Both read SeriesId from the same row and derive
    ''' TickSize from it.
    ''' </summary>
    Private Sub SpreadGrid_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SpreadGrid.KeyDown
        If e.KeyCode = Keys.Add Or e.KeyCode = Keys.F1 Then

            ' Closing the window first dismisses any copy already open before its properties are
            ' set and it is shown again under the Start MDI parent.
            frmOrderSpread.Close()
            frmOrderSpread.MdiParent = Start
            'Set the form-level reference to this form
            frmOrderSpread.frmMWW = MWFormRef
            frmOrderSpread.frmBBOSpread = Me
            frmOrderSpread.FormType = "B"c

            frmOrderSpread.FillSeriesId = Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("SeriesId").Index))
            frmOrderSpread.FillQty = Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("SellQty").Index))
            frmOrderSpread.FillPrice = Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("SellPrice").Index))
            frmOrderSpread.TickSize = FindTickSize(Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("SeriesId").Index)))
            frmOrderSpread.BringToFront()
            frmOrderSpread.Dock = DockStyle.None
            frmOrderSpread.Show()
            frmOrderSpread.WindowState = FormWindowState.Normal
            frmOrderSpread.Select()
            tmpfrmOrdSpread = frmOrderSpread
        End If

        If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.F2 Then

            frmOrderSpread.Close()
            frmOrderSpread.MdiParent = Start
            'Set the form-level reference to this form
            frmOrderSpread.frmMWW = MWFormRef
            frmOrderSpread.frmBBOSpread = Me
            frmOrderSpread.FormType = "S"c

            frmOrderSpread.FillSeriesId = Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("SeriesId").Index))
            frmOrderSpread.FillQty = Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("BuyQty").Index))
            frmOrderSpread.FillPrice = Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("BuyPrice").Index))

            frmOrderSpread.TickSize = FindTickSize(Val(MWFormRef.MainGrid.ActiveSheet.GetText(MWFormRef.MainGrid.ActiveSheet.ActiveRowIndex, MWFormRef.MainGrid.ActiveSheet.Columns.Item("SeriesId").Index)))
            frmOrderSpread.BringToFront()
            frmOrderSpread.Dock = DockStyle.None
            frmOrderSpread.Show()
            frmOrderSpread.WindowState = FormWindowState.Normal
            frmOrderSpread.Select()
            tmpfrmOrdSpread = frmOrderSpread
        End If

    End Sub

    ''' <summary>
    ''' Copies the active SpreadGrid row into an order window. It returns an empty string, or a
    ''' message when the chosen side has no quantity. The series labels are appended to rather than
    ''' replaced, so any text already in them stays in front.
    ''' </summary>
    Public Function setOrderProp(ByVal frmOrdSpread As frmOrderSpread) As String
        setOrderProp = ""
        Dim tmpRow As Integer = SpreadGrid.Sheets(0).ActiveRowIndex
        Dim tmpSheetView As FarPoint.Win.Spread.SheetView
        Dim DummyLbl As Label

        tmpSheetView = SpreadGrid.Sheets(0)

        If tmpSheetView.Cells(tmpRow, cSpreadGrid.BQty).Text.Length > 0 Then
            DummyLbl = frmOrdSpread.lblSeriesSell
            DummyLbl.Text += tmpSheetView.Cells(tmpRow, cSpreadGrid.BQty).Text & "@" & Format(tmpSheetView.Cells(tmpRow, cSpreadGrid.BPrice).Value, "#####0.00")
        End If

        If tmpSheetView.Cells(tmpRow, cSpreadGrid.SQty).Text.Length > 0 Then
            DummyLbl = frmOrdSpread.lblSeriesBuy
            DummyLbl.Text += tmpSheetView.Cells(tmpRow, cSpreadGrid.SQty).Text & "@" & Format(tmpSheetView.Cells(tmpRow, cSpreadGrid.SPrice).Value, "#####0.00")
        End If

        ' Inputs and near/far labels are zeroed first, so a missing value shows 0 rather than a
        ' previous order's figures.
        frmOrdSpread.ipOrdQty.Value = 0
        frmOrdSpread.ipOrdPrice.Value = 0
        ' A B window takes the cumulative buy-side quantity and the average price at the active
        ' row. Any other FormType takes the sell-side values.
        If frmOrdSpread.FormType = "B" Then
            frmOrdSpread.ipOrdQty.Value = tmpSheetView.Cells(tmpRow, cSpreadGrid.BQty).Value
            frmOrdSpread.ipOrdPrice.Value = tmpSheetView.Cells(tmpRow, cSpreadGrid.BAvgPrice).Value
        Else
            frmOrdSpread.ipOrdQty.Value = tmpSheetView.Cells(tmpRow, cSpreadGrid.SQty).Value
            frmOrdSpread.ipOrdPrice.Value = tmpSheetView.Cells(tmpRow, cSpreadGrid.SAvgPrice).Value
        End If
        frmOrdSpread.lblOrdPriceNear.Text = Format(0, "#####0.00")
        frmOrdSpread.lblOrderFarPrice.Text = Format(0, "#####0.00")

        Dim J, Qty As Integer

        ' A zero order quantity ends here with the message and leaves the near and far prices at
        ' 0.00.
        If frmOrdSpread.ipOrdQty.Value = 0 Then
            setOrderProp = "No opposit order on BBO Window."
            Exit Function
        End If
        ' For B, the near and far prices come from BuyGrid. The loops add up bid quantities, then
        ' offer quantities, row by row and take the price of the first row where the total reaches
        ' the order quantity. Example: an order of 100 against bid quantities 60 and 50 gives the
        ' bid price of row 1, since 60 < 100 ≤ 110. If five rows never reach the quantity, the
        ' label keeps 0.00.
        If frmOrdSpread.FormType = "B" Then 'Best Sell Prices
            With Me.BuyGrid.Sheets(0)
                Qty = 0
                For J = 0 To 4
                    Qty = Qty + .Cells(J, cSellGrid.BidQty).Value
                    If Qty >= frmOrdSpread.ipOrdQty.Value Then
                        frmOrdSpread.lblOrdPriceNear.Text = Format(.Cells(J, cSellGrid.BidPrice).Value, "#####0.00")
                        Exit For
                    End If
                Next
                Qty = 0
                For J = 0 To 4
                    Qty = Qty + .Cells(J, cSellGrid.OfferQty).Value
                    If Qty >= frmOrdSpread.ipOrdQty.Value Then
                        frmOrdSpread.lblOrderFarPrice.Text = Format(.Cells(J, cSellGrid.OfferPrice).Value, "#####0.00")
                        Exit For
                    End If
                Next
            End With
        Else 'Best Buy Prices
            ' Any other FormType does the same depth walk on SellGrid.
            With Me.SellGrid.Sheets(0)
                Qty = 0
                For J = 0 To 4
                    Qty = Qty + .Cells(J, cSellGrid.BidQty).Value
                    If Qty >= frmOrdSpread.ipOrdQty.Value Then
                        frmOrdSpread.lblOrdPriceNear.Text = Format(.Cells(J, cSellGrid.BidPrice).Value, "#####0.00")
                        Exit For
                    End If
                Next
                Qty = 0
                For J = 0 To 4
                    Qty = Qty + .Cells(J, cSellGrid.OfferQty).Value
                    If Qty >= frmOrdSpread.ipOrdQty.Value Then
                        frmOrdSpread.lblOrderFarPrice.Text = Format(.Cells(J, cSellGrid.OfferPrice).Value, "#####0.00")
                        Exit For
                    End If
                Next
            End With
        End If
    End Function

    ''' <summary>
    ''' Switches SpreadGrid to the percentage columns and records the choice in
    ''' gBBO_Spread_Absolute. The handler acts only when this item is unchecked, which keeps the two
    ''' view items mutually exclusive, so clicking the item that is already checked does nothing.
    ''' </summary>
    Private Sub ViewAbsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewAbsToolStripMenuItem.Click
        If Me.ViewAbsToolStripMenuItem.Checked = False Then
            Me.ViewAROIToolStripMenuItem.Checked = False
            Me.ViewAbsToolStripMenuItem.Checked = True
            gBBO_Spread_Absolute = True
            With Me.SpreadGrid.Sheets(0)
                .Columns(cSpreadGrid.SPercent).Visible = True
                .Columns(cSpreadGrid.SAROI).Visible = False
                .Columns(cSpreadGrid.BPercent).Visible = True
                .Columns(cSpreadGrid.BAROI).Visible = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the handler above: it shows the AROI columns, hides the percentage columns and sets
    ''' gBBO_Spread_Absolute to False.
    ''' </summary>
    Private Sub ViewAROIToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewAROIToolStripMenuItem.Click
        If Me.ViewAROIToolStripMenuItem.Checked = False Then
            Me.ViewAROIToolStripMenuItem.Checked = True
            Me.ViewAbsToolStripMenuItem.Checked = False
            gBBO_Spread_Absolute = False
            With Me.SpreadGrid.Sheets(0)
                .Columns(cSpreadGrid.SPercent).Visible = False
                .Columns(cSpreadGrid.SAROI).Visible = True
                .Columns(cSpreadGrid.BPercent).Visible = False
                .Columns(cSpreadGrid.BAROI).Visible = True
            End With
        End If
    End Sub
End Class
