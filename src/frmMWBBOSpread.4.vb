' Fills a spread-trading window's two leg depth grids, its spread depth grid and its leg and
' spread price labels. The data comes either from the in-memory arrays in Init or from a reply
' fetched over the message bridge. RefreshMWBBO drives the in-memory path through
' FillGridFromSpreadArr, then restores the selected spread row and chooses which percent columns
' show. QueryMWBBO sends a 16-byte request for one series, waits for the reply to appear in the
' form's Tag, and passes it to ProcessMPReply, which updates one leg per call as SellFlag chooses.
' Both paths end by deriving the spread close, spread last trade price, change and trend from the
' leg labels' text, so the other leg's labels must already hold values.
Partial Public Class frmMWBBOSpread
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True on every path, so callers get no failure signal from it. Leg prices in
    ''' Init.MWArr are held in hundredths and divided by 100 for display, while SpreadSeriesArr
    ''' prices and quantities are written as stored.
    ''' </summary>
    Public Function FillGridFromSpreadArr() As Boolean
        Dim i, j, ClosePriceInd, BuyClosePriceInd As Integer
        Dim lInt2 As Integer
        Dim lDec1, lDec2, lDec3 As Decimal

        Dim SpreadSeriesInd As Integer = GetSpreadSeriesIndex(Me.SeriesId)
        ' Setting RowCount to 0 and back to 5 drops every cell from the previous fill, so a level
        ' whose quantity is now zero comes out blank rather than stale.
        SellGrid.Sheets.Item(0).RowCount = 0
        SellGrid.Sheets.Item(0).RowCount = 5

        BuyGrid.Sheets.Item(0).RowCount = 0
        BuyGrid.Sheets.Item(0).RowCount = 5


        SpreadGrid.Sheets.Item(0).RowCount = 0
        SpreadGrid.Sheets.Item(0).RowCount = 5

        ' The Conf routines run after the rows are recreated, so they act on the five fresh rows.
        ConfSellGrid()
        ConfbuyGrid()
        ConfSpreadGrid()

        ' A level is written only when its quantity is above zero. SellGrid takes FrMthSeriesArr
        ' bids in columns 0-1 and NrMthSeriesArr offers in columns 2-3; BuyGrid below takes the
        ' reverse pairing.
        With SellGrid.Sheets.Item(0)
            For j = 0 To 4
                If Init.SpreadSeriesArr(SpreadSeriesInd).FrMthSeriesArr(j).BidQty > 0 Then
                    .Cells.Item(j, 1).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).FrMthSeriesArr(j).BidPrice, "##,##,##0.00")
                    .Cells.Item(j, 0).Text = Init.SpreadSeriesArr(SpreadSeriesInd).FrMthSeriesArr(j).BidQty
                End If
                If Init.SpreadSeriesArr(SpreadSeriesInd).NrMthSeriesArr(j).OfferQty > 0 Then
                    .Cells.Item(j, 2).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).NrMthSeriesArr(j).OfferPrice, "##,##,##0.00")
                    .Cells.Item(j, 3).Text = Init.SpreadSeriesArr(SpreadSeriesInd).NrMthSeriesArr(j).OfferQty
                End If
            Next
        End With

        ' Linear search for the sell leg's market-watch entry. If none matches, ClosePriceInd
        ' keeps its default of 0 and the first entry is shown.
        For j = 0 To Init.MWArr.Length - 1
            If Init.MWArr(j).SeriesId = Me.SellSeriesId Then
                ClosePriceInd = j
                Exit For
            End If
        Next
        Me.lblFClosePrice.Text = Format(Init.MWArr(ClosePriceInd).ClosePrice / 100, "##,##,##0.00")
        ' The last trade price is left blank when no last trade quantity is recorded, and that
        ' later leaves the spread LTP blank too.
        If Init.MWArr(ClosePriceInd).LastTradeQty <> 0 Then
            Me.lblFLTP.Text = Format(Init.MWArr(ClosePriceInd).LastTradePrice / 100, "##,##,##0.00")
        Else
            Me.lblFLTP.Text = ""
        End If

        ' The trend compares the last trade price with the close only once some volume has traded.
        ' With no volume it shows the equal symbol in blue.
        If Init.MWArr(ClosePriceInd).TotVol > 0 Then
            'TREND
            If Init.MWArr(ClosePriceInd).LastTradePrice > Init.MWArr(ClosePriceInd).ClosePrice Then
                Me.lblFTrend.ForeColor = Color.Lime
                Me.lblFTrend.Text = UpSym
            ElseIf Init.MWArr(ClosePriceInd).LastTradePrice < Init.MWArr(ClosePriceInd).ClosePrice Then
                Me.lblFTrend.ForeColor = Color.Red
                Me.lblFTrend.Text = DownSym
            Else
                Me.lblFTrend.ForeColor = Color.Blue
                Me.lblFTrend.Text = EqualSym
            End If
        Else
            Me.lblFTrend.ForeColor = Color.Blue
            Me.lblFTrend.Text = EqualSym
        End If

        ' CHANGEOVER
        lInt2 = Init.MWArr(ClosePriceInd).LastTradePrice - Init.MWArr(ClosePriceInd).ClosePrice
        ' The change is an Integer in hundredths, e.g. last 10250 and close 10000 give 250, shown
        ' as "2.50". The percent is 250*100/10000 = 2.5, so the label reads "2.50(2.50%)". A zero
        ' close skips the division and shows 0.00%.
        Me.lblFChangeOver.Text = Format(lInt2 / 100, "##,##,##0.00")
        If Init.MWArr(ClosePriceInd).ClosePrice = 0 Then
            Me.lblFChangeOver.Text = Me.lblFChangeOver.Text & "(" & "0.00" & "%)"
        Else
            Me.lblFChangeOver.Text = Me.lblFChangeOver.Text & "(" & Format((lInt2 * 100) / Init.MWArr(ClosePriceInd).ClosePrice, "##,##,##0.00").Trim & "%)"
        End If

        With BuyGrid.Sheets.Item(0)
            For j = 0 To 4
                If Init.SpreadSeriesArr(SpreadSeriesInd).NrMthSeriesArr(j).BidQty > 0 Then
                    .Cells.Item(j, 1).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).NrMthSeriesArr(j).BidPrice, "##,##,##0.00")
                    .Cells.Item(j, 0).Text = Init.SpreadSeriesArr(SpreadSeriesInd).NrMthSeriesArr(j).BidQty
                End If
                If Init.SpreadSeriesArr(SpreadSeriesInd).FrMthSeriesArr(j).OfferQty > 0 Then
                    .Cells.Item(j, 2).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).FrMthSeriesArr(j).OfferPrice, "##,##,##0.00")
                    .Cells.Item(j, 3).Text = Init.SpreadSeriesArr(SpreadSeriesInd).FrMthSeriesArr(j).OfferQty
                End If
            Next
        End With

        ' Same search for the buy leg; no match likewise falls back to entry 0.
        For j = 0 To Init.MWArr.Length - 1
            If Init.MWArr(j).SeriesId = Me.BuySeriesId Then
                BuyClosePriceInd = j
                Exit For
            End If
        Next
        Me.lblNClosePrice.Text = Format(Init.MWArr(BuyClosePriceInd).ClosePrice / 100, "##,##,##0.00")

        If Init.MWArr(BuyClosePriceInd).LastTradeQty <> 0 Then
            Me.lblNLTP.Text = Format(Init.MWArr(BuyClosePriceInd).LastTradePrice / 100, "##,##,##0.00")
        Else
            Me.lblNLTP.Text = ""
        End If

        If Init.MWArr(BuyClosePriceInd).TotVol > 0 Then
            'TREND
            If Init.MWArr(BuyClosePriceInd).LastTradePrice > Init.MWArr(BuyClosePriceInd).ClosePrice Then
                Me.lblNTrend.ForeColor = Color.Lime
                Me.lblNTrend.Text = UpSym
            ElseIf Init.MWArr(BuyClosePriceInd).LastTradePrice < Init.MWArr(BuyClosePriceInd).ClosePrice Then
                Me.lblNTrend.ForeColor = Color.Red
                Me.lblNTrend.Text = DownSym
            Else
                Me.lblNTrend.ForeColor = Color.Blue
                Me.lblNTrend.Text = EqualSym
            End If
        Else
            Me.lblNTrend.ForeColor = Color.Blue
            Me.lblNTrend.Text = EqualSym
        End If
        'CHANGEOVER
        lInt2 = Init.MWArr(BuyClosePriceInd).LastTradePrice - Init.MWArr(BuyClosePriceInd).ClosePrice
        Me.lblNChangeOver.Text = Format(lInt2 / 100, "##,##,##0.00")
        If Init.MWArr(BuyClosePriceInd).ClosePrice = 0 Then
            Me.lblNChangeOver.Text = Me.lblNChangeOver.Text & "(" & "0.00" & "%)"
        Else
            Me.lblNChangeOver.Text = Me.lblNChangeOver.Text & "(" & Format((lInt2 * 100) / Init.MWArr(BuyClosePriceInd).ClosePrice, "##,##,##0.00").Trim & "%)"
        End If

        ' Sell-side spread levels fill columns 0-4 and 10, and buy-side levels fill columns 5-9
        ' and 11. Columns 0 and 8 hold the absolute percent and columns 1 and 9 the same figure
        ' scaled to twelve months; RefreshMWBBO shows only one column of each pair.
        With SpreadGrid.Sheets.Item(0)
            For j = 0 To 4
                If Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BQty > 0 Then
                    .Cells.Item(j, 11).Text = Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BActQty
                    .Cells.Item(j, 7).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BAvgPrice, "##,##,##0.00")
                    .Cells.Item(j, 5).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BPrice, "##,##,##0.00")
                    .Cells.Item(j, 6).Text = Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BQty
                    .Cells.Item(j, 8).Text = Math.Abs(Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BPercent)
                    ' Scales by the month gap: a BPercent of -1.5 with MthDiff 3 gives
                    ' Abs(-1.5*12/3) = 6. A zero MthDiff shows "0.00" instead of dividing.
                    If MthDiff <> 0 Then
                        .Cells.Item(j, 9).Text = Math.Abs((Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).BPercent * 12) / MthDiff)
                    Else
                        .Cells.Item(j, 9).Text = "0.00"
                    End If
                End If
                If Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SQty > 0 Then
                    .Cells.Item(j, 10).Text = Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SActQty
                    .Cells.Item(j, 2).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SAvgPrice, "##,##,##0.00")
                    .Cells.Item(j, 4).Text = Format(Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SPrice, "##,##,##0.00")
                    .Cells.Item(j, 3).Text = Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SQty
                    .Cells.Item(j, 0).Text = Math.Abs(Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SPercent)
                    If MthDiff <> 0 Then
                        .Cells.Item(j, 1).Text = Math.Abs((Init.SpreadSeriesArr(SpreadSeriesInd).SpreadPriceArr(j).SPercent * 12) / MthDiff)
                    Else
                        .Cells.Item(j, 1).Text = "0.00"
                    End If
                End If
            Next
        End With

        ' The spread close is rebuilt from the two leg labels' text. Commas are stripped first
        ' because Val stops at the first non-numeric character, so Val("1,234.50") would give 1. A
        ' leg close that is zero or blank leaves the spread close blank.
        If (Val(Me.lblNClosePrice.Text.Replace(",", "")) <> 0 And Val(Me.lblFClosePrice.Text.Replace(",", "")) <> 0) Then
            Me.lblClosePrice.Text = Format(Val(Me.lblFClosePrice.Text.Replace(",", "")) - Val(Me.lblNClosePrice.Text.Replace(",", "")), "##,##,##0.00")
        Else
            Me.lblClosePrice.Text = ""
        End If

        ' The spread change and trend are worked out only when both legs have a last trade price.
        ' Otherwise the spread LTP is blank and the change and trend reset to zero and equal.
        If (Val(Me.lblNLTP.Text.Replace(",", "")) <> 0 And Val(Me.lblFLTP.Text.Replace(",", "")) <> 0) Then
            Me.lblLTP.Text = Format(Val(Me.lblFLTP.Text.Replace(",", "")) - Val(Me.lblNLTP.Text.Replace(",", "")), "##,##,##0.00")
            lDec1 = CDec(Val(Me.lblLTP.Text.Replace(",", "")))
            ' lblClosePrice may be blank when a leg close was zero; Val then gives 0, and the zero
            ' check below shows 0.00%.
            lDec2 = CDec(Val(Me.lblClosePrice.Text.Replace(",", "")))
            ' The spread change keeps its fraction. An LTP of 12.75 against a close of 10.00 gives
            ' 2.75, shown as "2.75(27.50%)". ProcessMPReply keeps the fraction too.
            lDec3 = lDec1 - lDec2
            Me.lblChangeOver.Text = Format(lDec3, "##,##,##0.00")
            If lDec2 = 0 Then
                Me.lblChangeOver.Text = Me.lblChangeOver.Text & "(" & "0.00" & "%)"
            Else
                Me.lblChangeOver.Text = Me.lblChangeOver.Text & "(" & Format((lDec3 * 100) / lDec2, "##,##,##0.00").Trim & "%)"
            End If


            ' This trend compares the spread's last trade price with the spread close and does not
            ' test volume, unlike the leg trends.
            If lDec1 > lDec2 Then
                Me.lblTrend.ForeColor = Color.Lime
                Me.lblTrend.Text = UpSym
            ElseIf lDec1 < lDec2 Then
                Me.lblTrend.ForeColor = Color.Red
                Me.lblTrend.Text = DownSym
            ElseIf lDec1 = lDec2 Then
                Me.lblTrend.ForeColor = Color.Blue
                Me.lblTrend.Text = EqualSym
            End If

        Else
            Me.lblLTP.Text = ""
            Me.lblChangeOver.Text = "0.00" & "(" & "0.00" & "%)"
            Me.lblTrend.ForeColor = Color.Blue
            Me.lblTrend.Text = EqualSym
        End If
        Return True
    End Function

    ''' <summary>
    ''' The active row index is saved first because FillGridFromSpreadArr resets the spread grid's
    ''' rows.
    ''' </summary>
    Public Sub RefreshMWBBO()
        Dim i As Integer
        Dim SelectedRow As Integer
        SelectedRow = Me.SpreadGrid.Sheets.Item(0).ActiveRowIndex
        Me.QueryFlag = True
        ' The Boolean result is not checked; the fill returns True on every path.
        Call FillGridFromSpreadArr()
        ' After the fill, lblClosePrice is overwritten with the close of the spread series itself
        ' from MWArr, replacing the difference of leg closes. With no matching entry the fill's
        ' value stays.
        For i = 0 To Init.MWArr.Length - 1
            If Init.MWArr(i).SeriesId = Me.SeriesId Then
                Me.lblClosePrice.Text = Format(Init.MWArr(i).ClosePrice / 100, "##,##,##0.00")

                Exit For
            End If
        Next
        Me.SpreadGrid.Sheets.Item(0).ActiveRowIndex = SelectedRow
        ' When gBBO_Spread_Absolute is set, the absolute percent columns 0 and 8 show and the
        ' twelve-month columns 1 and 9 hide; when it is not set, each pair swaps.
        If Init.gBBO_Spread_Absolute Then
            Me.SpreadGrid.Sheets(0).Columns(0).Visible = True
            Me.SpreadGrid.Sheets(0).Columns(1).Visible = False

            Me.SpreadGrid.Sheets(0).Columns(8).Visible = True
            Me.SpreadGrid.Sheets(0).Columns(9).Visible = False
        Else
            Me.SpreadGrid.Sheets(0).Columns(0).Visible = False
            Me.SpreadGrid.Sheets(0).Columns(1).Visible = True

            Me.SpreadGrid.Sheets(0).Columns(8).Visible = False
            Me.SpreadGrid.Sheets(0).Columns(9).Visible = True
        End If
        Me.QueryFlag = False
    End Sub

    ''' <summary>
    ''' SellFlag does not change the request; it only tells ProcessMPReply which leg's grids and
    ''' labels the reply fills.
    ''' </summary>
    Public Sub QueryMWBBO(ByVal tmpSeriesId As Integer, ByVal SellFlag As Boolean)
        Dim SendBuf(15), TmpBuf() As Byte, SendLen, RetLen, i As Integer
        Dim ReplyArr() As Byte
        Me.QueryFlag = True
        Try
            ' The request is four 4-byte integers laid end to end in the 16-byte SendBuf, at
            ' offsets 0, 4, 8 and 12.
            TmpBuf = GetInt2ByteArr(12) 'client Req Size
            System.Array.Copy(TmpBuf, 0, SendBuf, 0, 4)
            TmpBuf = GetInt2ByteArr(1452)  'Mt_ReplyBBO
            System.Array.Copy(TmpBuf, 0, SendBuf, 4, 4)
            TmpBuf = GetInt2ByteArr(5000)  'UserId
            System.Array.Copy(TmpBuf, 0, SendBuf, 8, 4)
            TmpBuf = GetInt2ByteArr(tmpSeriesId)
            System.Array.Copy(TmpBuf, 0, SendBuf, 12, 4)
            ' Tag is primed with a non-array object so the wait loop below can tell when a byte
            ' array has replaced it.
            Me.Tag = New Button
            SendLen = SendBuf.Length
            RetLen = Init.MITAREN_MsgBridge.DispatchMsg(SendBuf, 1452, 1552, Me, True, True)
            ' The reply is awaited only when the dispatch returns the full 16-byte length. Any
            ' other count returns without touching the grids.
            If RetLen = SendLen Then
                ' Application.DoEvents keeps the form processing messages while it waits, and the
                ' loop ends only once Tag holds an array.
                Do Until Me.Tag.GetType.IsArray
                    Application.DoEvents()
                Loop
                ReplyArr = Me.Tag
                ' Tag is cleared so that a later call starts again from a fresh non-array marker.
                Me.Tag = Nothing
                ProcessMPReply(ReplyArr, SellFlag)
            End If
        Catch ex As Exception

        End Try
        ' Any exception in the exchange is caught above and ignored, and QueryFlag is still
        ' cleared here.
        Me.QueryFlag = False

    End Sub
    ''' <summary>
    ''' Reads 4-byte fields at fixed offsets, using GetNumberBoth for prices and GetNumber for
    ''' quantities. Prices arrive in hundredths, so 12345 shows as "123.45".
    ''' </summary>
    Private Sub ProcessMPReply(ByRef ReplyArr() As Byte, ByVal SellFlag As Boolean)
        Dim Offset, ClsPrice As Integer
        Dim i As Integer
        Dim tmpPrevCloseRate As Double
        Dim ChangeOverNChangeOver, ChangeOverFChangeOver As Decimal

        ' A nonzero value at offset 12 skips the leg update, but the spread labels below are still
        ' recomputed from whatever the leg labels already hold.
        If GetNumber(ReplyArr, 12, 4) = 0 Then
            If SellFlag Then


                With Me.SellGrid.Sheets.Item(0)
                    ' Five depth levels of 16 bytes each start at offset 140: bid price at +0, bid
                    ' quantity at +4, offer price at +8 and offer quantity at +12. Level 2
                    ' therefore starts at 140 + 2*16 = 172, and the last level ends at byte 219. A
                    ' zero value shows as a blank cell.
                    Offset = 140
                    For i = 0 To 4
                        .Cells(i, 0).Text = IIf(GetNumber(ReplyArr, Offset + 4, 4) = 0, "", GetNumber(ReplyArr, Offset + 4, 4))
                        .Cells(i, 1).Text = IIf(GetNumberBoth(ReplyArr, Offset + 0, 4) = 0, "", Format(GetNumberBoth(ReplyArr, Offset + 0, 4) / 100, "##,##,##0.00"))
                        ' For the sell leg, bids go to SellGrid columns 0-1 and offers go to
                        ' BuyGrid columns 2-3. This is the same cross-pairing that
                        ' FillGridFromSpreadArr uses for FrMthSeriesArr.
                        Me.BuyGrid.Sheets.Item(0).Cells(i, 2).Text = IIf(GetNumberBoth(ReplyArr, Offset + 8, 4) = 0, "", Format(GetNumberBoth(ReplyArr, Offset + 8, 4) / 100, "##,##,##0.00"))
                        Me.BuyGrid.Sheets.Item(0).Cells(i, 3).Text = IIf(GetNumber(ReplyArr, Offset + 12, 4) = 0, "", GetNumber(ReplyArr, Offset + 12, 4))
                        Offset = Offset + 16
                    Next
                End With
                ' Offset 94 holds the close and offset 74 the last trade price. Offset 78 is
                ' tested the way LastTradeQty is in FillGridFromSpreadArr, and offset 122 gates
                ' the trend as TotVol does there.
                Me.lblFClosePrice.Text = Format(GetNumberBoth(ReplyArr, 94, 4) / 100, "##,##,##0.00")

                If GetNumberBoth(ReplyArr, 78, 4) <> 0 Then
                    Me.lblFLTP.Text = Format(GetNumberBoth(ReplyArr, 74, 4) / 100, "##,##,##0.00")
                Else
                    Me.lblFLTP.Text = ""
                End If

                If GetNumber(ReplyArr, 122, 4) > 0 Then

                    If GetNumberBoth(ReplyArr, 74, 4) > GetNumberBoth(ReplyArr, 94, 4) Then
                        Me.lblFTrend.ForeColor = Color.Lime
                        Me.lblFTrend.Text = UpSym
                    ElseIf GetNumberBoth(ReplyArr, 74, 4) < GetNumberBoth(ReplyArr, 94, 4) Then
                        Me.lblFTrend.ForeColor = Color.Red
                        Me.lblFTrend.Text = DownSym
                    Else
                        Me.lblFTrend.ForeColor = Color.Blue
                        Me.lblFTrend.Text = EqualSym
                    End If
                Else
                    Me.lblFTrend.ForeColor = Color.Blue
                    Me.lblFTrend.Text = EqualSym
                End If

                'CHANGEOVER
                tmpPrevCloseRate = GetNumberBoth(ReplyArr, 74, 4) - GetNumberBoth(ReplyArr, 94, 4)
                ' The change is a Double in hundredths; e.g. 9900 at offset 74 and 10000 at offset
                ' 94 give -100, shown as "-1.00". The percent is -100*100/10000 = -1, so the label
                ' reads "-1.00(-1.00%)".
                Me.lblFChangeOver.Text = Format(tmpPrevCloseRate / 100, "##,##,##0.00")
                If GetNumberBoth(ReplyArr, 94, 4) = 0 Then
                    Me.lblFChangeOver.Text = Me.lblFChangeOver.Text & "(" & "0.00" & "%)"
                Else
                    Me.lblFChangeOver.Text = Me.lblFChangeOver.Text & "(" & Format((tmpPrevCloseRate * 100) / GetNumberBoth(ReplyArr, 94, 4), "##,##,##0.00").Trim & "%)"
                End If
            Else
                ' The buy leg mirrors the sell branch: its bids fill BuyGrid columns 0-1, its
                ' offers fill SellGrid columns 2-3, and it updates the N labels.
                With Me.BuyGrid.Sheets.Item(0)

                    Offset = 140
                    For i = 0 To 4
                        .Cells(i, 0).Text = IIf(GetNumber(ReplyArr, Offset + 4, 4) = 0, "", GetNumber(ReplyArr, Offset + 4, 4))
                        .Cells(i, 1).Text = IIf(GetNumberBoth(ReplyArr, Offset + 0, 4) = 0, "", Format(GetNumberBoth(ReplyArr, Offset + 0, 4) / 100, "##,##,##0.00"))
                        Me.SellGrid.Sheets.Item(0).Cells(i, 2).Text = IIf(GetNumberBoth(ReplyArr, Offset + 8, 4) = 0, "", Format(GetNumberBoth(ReplyArr, Offset + 8, 4) / 100, "##,##,##0.00"))
                        Me.SellGrid.Sheets.Item(0).Cells(i, 3).Text = IIf(GetNumber(ReplyArr, Offset + 12, 4) = 0, "", GetNumber(ReplyArr, Offset + 12, 4))
                        Offset = Offset + 16
                    Next

                End With
                Me.lblNClosePrice.Text = Format(GetNumberBoth(ReplyArr, 94, 4) / 100, "##,##,##0.00")

                If GetNumberBoth(ReplyArr, 78, 4) <> 0 Then
                    Me.lblNLTP.Text = Format(GetNumberBoth(ReplyArr, 74, 4) / 100, "##,##,##0.00")
                Else
                    Me.lblNLTP.Text = ""
                End If
                If GetNumber(ReplyArr, 122, 4) > 0 Then

                    If GetNumberBoth(ReplyArr, 74, 4) > GetNumberBoth(ReplyArr, 94, 4) Then
                        Me.lblNTrend.ForeColor = Color.Lime
                        Me.lblNTrend.Text = UpSym
                    ElseIf GetNumberBoth(ReplyArr, 74, 4) < GetNumberBoth(ReplyArr, 94, 4) Then
                        Me.lblNTrend.ForeColor = Color.Red
                        Me.lblNTrend.Text = DownSym
                    Else
                        Me.lblNTrend.ForeColor = Color.Blue
                        Me.lblNTrend.Text = EqualSym
                    End If
                Else
                    Me.lblNTrend.ForeColor = Color.Blue
                    Me.lblNTrend.Text = EqualSym
                End If

                'Changeover
                tmpPrevCloseRate = GetNumberBoth(ReplyArr, 74, 4) - GetNumberBoth(ReplyArr, 94, 4)
                Me.lblNChangeOver.Text = Format(tmpPrevCloseRate / 100, "##,##,##0.00")

                If GetNumberBoth(ReplyArr, 94, 4) = 0 Then
                    Me.lblNChangeOver.Text = Me.lblNChangeOver.Text & "(" & "0.00" & "%)"
                Else
                    Me.lblNChangeOver.Text = Me.lblNChangeOver.Text & "(" & Format((tmpPrevCloseRate * 100) / GetNumberBoth(ReplyArr, 94, 4), "##,##,##0.00").Trim & "%)"
                End If
            End If


        End If


        ' Each reply changes only one leg's labels, so the spread close, LTP, change and trend
        ' combine the fresh leg with the other leg's earlier label values.
        If Val(Me.lblNClosePrice.Text.Replace(",", "")) <> 0 And Val(Me.lblFClosePrice.Text.Replace(",", "")) <> 0 Then
            Me.lblClosePrice.Text = Format(Val(Me.lblFClosePrice.Text.Replace(",", "")) - Val(Me.lblNClosePrice.Text.Replace(",", "")), "##,##,##0.00")
        Else
            Me.lblClosePrice.Text = ""
        End If
        ' Both legs need a nonzero last trade price. Otherwise the spread LTP is blank and the
        ' change and trend reset to zero and equal.
        If (Val(Me.lblNLTP.Text.Replace(",", "")) <> 0 And Val(Me.lblFLTP.Text.Replace(",", "")) <> 0) Then

            Me.lblLTP.Text = Format(Val(Me.lblFLTP.Text.Replace(",", "")) - Val(Me.lblNLTP.Text.Replace(",", "")), "##,##,##0.00")
            ChangeOverNChangeOver = CDec(Val(Me.lblLTP.Text.Replace(",", "")))
            ChangeOverFChangeOver = CDec(Val(Me.lblClosePrice.Text.Replace(",", "")))
            ' Double keeps the fraction of the spread change, as FillGridFromSpreadArr does.
            tmpPrevCloseRate = Convert.ToDouble(ChangeOverNChangeOver - ChangeOverFChangeOver)
            Me.lblChangeOver.Text = Format(tmpPrevCloseRate, "##,##,##0.00")
            If ChangeOverFChangeOver = 0 Then
                Me.lblChangeOver.Text = Me.lblChangeOver.Text & "(" & "0.00" & "%)"
            Else
                Me.lblChangeOver.Text = Me.lblChangeOver.Text & "(" & Format((tmpPrevCloseRate * 100) / Convert.ToDouble(ChangeOverFChangeOver), "##,##,##0.00").Trim & "%)"
            End If


            If ChangeOverNChangeOver > ChangeOverFChangeOver Then
                Me.lblTrend.ForeColor = Color.Lime
                Me.lblTrend.Text = UpSym
            ElseIf ChangeOverNChangeOver < ChangeOverFChangeOver Then
                Me.lblTrend.ForeColor = Color.Red
                Me.lblTrend.Text = DownSym
            ElseIf ChangeOverNChangeOver = ChangeOverFChangeOver Then
                Me.lblTrend.ForeColor = Color.Blue
                Me.lblTrend.Text = EqualSym
            End If


        Else
            Me.lblLTP.Text = ""
            Me.lblChangeOver.Text = "0.00" & "(" & "0.00" & "%)"
            Me.lblTrend.ForeColor = Color.Blue
            Me.lblTrend.Text = EqualSym
        End If
    End Sub

    Private Sub lblSpreadSeries_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSpreadSeries.Click

    End Sub

End Class
