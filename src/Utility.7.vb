' Helpers for trade alerts, lookups over the shared Init arrays, spread-price matching across five
' depth levels, and pricing of spread positions from the SpreadOrders table. None of the routines
' keeps state of its own. They read and write what Init holds: alert settings, series and
' spread-series arrays, the OleDb connection, and the trader and member codes. ProcessSpreadArr
' needs the near- and far-month depth arrays of a spread series to be filled first. It resets the
' remaining quantities itself and calls GetAvgPrice at each level to turn averages into
' percentages. CalcCurrSpreadPrice nets a requested quantity against open SpreadOrders rows for
' the same series pair, client, trader and member, and returns a volume-weighted price.
Imports System.Security.Cryptography
Imports System.IO.Ports
Imports FarPoint.Win.Spread
Partial Module Utility

    ''' <summary>
    ''' Builds one alert line for each enabled condition that the trade crosses. It checks only the
    ''' first alert setting whose ProdCode matches the trade's product. Each ContArrN pairs an on
    ''' flag in element 0 (1 means on) with a threshold in element 1. MsgFlag is set from the
    ''' matched PopupFlag, but it comes back True only when at least one alert line was produced.
    ''' </summary>
    Public Function CheckAlertSetting(ByVal SeriesId As Integer, ByVal TrdPrice As Decimal, ByVal TrdQty As Decimal, ByVal PriceMore As Decimal, ByVal TrdVal As Decimal, ByRef MsgFlag As Boolean) As String
        Dim TrdPrStr As String = ""
        Dim ProdCode As String
        Dim AlertStr As String = ""
        Dim TrdPrStrMore As String = ""
        Dim PriceMoreMore As String = ""
        Dim TrdQtyMore As String = ""
        Dim TrdValMore As String = ""
        Dim i As Integer

        ' Price, average price and value arrive scaled by 100, so 12345 becomes 123.45 before
        ' being compared with the thresholds. Quantity is not rescaled.
        TrdPrice = TrdPrice / 100
        PriceMore = PriceMore / 100
        TrdVal = TrdVal / 100
        ' The series id is mapped to a product id and then to a product name, so that it can be
        ' compared with the ProdCode of each alert setting.
        ProdCode = GetProductName(GetProductIdfromSeriesId(SeriesId))

        If Init.AlertSetArr.Length = 0 Then
        Else
            For i = 0 To Init.AlertSetArr.Length - 1
                If Init.AlertSetArr(i).ProdCode = ProdCode Then
                    MsgFlag = Init.AlertSetArr(i).PopupFlag
                    ProdCode = Init.AlertSetArr(i).ProdCode

                    If Init.AlertSetArr(i).ContArr1(0) = 1 Then 'Last Trade Price Less Than
                        If TrdPrice < Init.AlertSetArr(i).ContArr1(1) Then
                            TrdPrStr = "Last Trade Price " & Format(TrdPrice, "###########0.00") & " Less Than " & Format(Init.AlertSetArr(i).ContArr1(1), "###########0.00")
                        End If
                    End If
                    If Init.AlertSetArr(i).ContArr2(0) = 1 Then 'Last Trade Price More Than
                        If TrdPrice > Init.AlertSetArr(i).ContArr2(1) Then
                            TrdPrStrMore = "Last Trade Price " & Format(TrdPrice, "###########0.00") & " More Than " & Format(Init.AlertSetArr(i).ContArr2(1), "###########0.00")
                        End If
                    End If
                    If Init.AlertSetArr(i).ContArr3(0) = 1 Then 'Avg. Trade Price More Than
                        If PriceMore > Init.AlertSetArr(i).ContArr3(1) Then
                            PriceMoreMore = "Avg. Trade Price " & Format(PriceMore, "###########0.00") & " More Than " & Format(Init.AlertSetArr(i).ContArr3(1), "###########0.00")
                        End If
                    End If
                    If Init.AlertSetArr(i).ContArr4(0) = 1 Then
                        If TrdQty > Init.AlertSetArr(i).ContArr4(1) Then 'Total Volume more than
                            TrdQtyMore = "Total Volume " & CStr(TrdQty) & " More Than " & CStr(Init.AlertSetArr(i).ContArr4(1))
                        End If
                    End If
                    If Init.AlertSetArr(i).ContArr5(0) = 1 Then
                        If TrdVal > Init.AlertSetArr(i).ContArr5(1) Then 'Total Value more than
                            TrdValMore = "Total Value " & Format(TrdVal, "###########0.00") & " More Than " & Format(Init.AlertSetArr(i).ContArr5(1), "###########0.00")
                        End If
                    End If
                    ' Only the first matching setting is used. Later settings for the same product
                    ' are never examined.
                    Exit For
                End If
            Next i
        End If

        ' Each triggered condition becomes its own line, stamped with GetCorrTime and the product
        ' code and ended with CR/LF. The lines keep the fixed order less-than, more-than, average,
        ' volume, value.
        If TrdPrStr <> "" Or TrdPrStrMore <> "" Or PriceMoreMore <> "" Or TrdQtyMore <> "" Or TrdValMore <> "" Then
            If TrdPrStr <> "" Then AlertStr = GetCorrTime() & " " & ProdCode & " " & TrdPrStr & vbCrLf
            If TrdPrStrMore <> "" Then AlertStr = AlertStr & GetCorrTime() & " " & ProdCode & " " & TrdPrStrMore & vbCrLf
            If PriceMoreMore <> "" Then AlertStr = AlertStr & GetCorrTime() & " " & ProdCode & " " & PriceMoreMore & vbCrLf
            If TrdQtyMore <> "" Then AlertStr = AlertStr & GetCorrTime() & " " & ProdCode & " " & TrdQtyMore & vbCrLf
            If TrdValMore <> "" Then AlertStr = AlertStr & GetCorrTime() & " " & ProdCode & " " & TrdValMore & vbCrLf
        End If

        ' An empty result forces MsgFlag to False. This also covers the case where no setting
        ' matched and MsgFlag was never assigned.
        If Trim(AlertStr) = "" Then MsgFlag = False
        CheckAlertSetting = AlertStr
    End Function
    ''' <summary>
    ''' Returns the SeriesId of the first SeriesArr entry whose ProdCode matches, or -1 if none
    ''' does. The scan starts at index 1, so element 0 is never compared.
    ''' </summary>
    Public Function GetSeriesIdFromProdCode(ByVal ProdCode As String) As Integer
        Dim i As Integer

        GetSeriesIdFromProdCode = -1
        For i = 1 To Init.SeriesArr.GetLength(0) - 1
            If Init.SeriesArr(i).ProdCode = ProdCode Then
                GetSeriesIdFromProdCode = Init.SeriesArr(i).SeriesId
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Enables or disables both the logon menu item and the logon toolbar button on the Start form,
    ''' keeping the two in step.
    ''' </summary>
    Public Sub ChangeLogOnStat(ByVal EnableFlag As Boolean)
        Start.LogOnToolStripMenuItem.Enabled = EnableFlag
        Start.tsbLogon.Enabled = EnableFlag
    End Sub

    ''' <summary>
    ''' Reverses, in place, the NoBytes bytes that begin at ByteArrIndex. A temporary copy is needed
    ''' because writing directly would overwrite bytes not yet moved. Example: 01 02 03 04 becomes
    ''' 04 03 02 01. The rest of ByteArr is left untouched.
    ''' </summary>
    Public Function ReverseArr(ByVal ByteArr() As Byte, ByVal ByteArrIndex As Integer, ByVal NoBytes As Integer) As Integer
        Dim InitArr(NoBytes - 1) As Byte
        Dim i As Integer

        For i = 0 To NoBytes - 1
            InitArr(i) = ByteArr(ByteArrIndex + i)
        Next i
        For i = 0 To NoBytes - 1
            ByteArr(ByteArrIndex + i) = InitArr(NoBytes - i - 1)
        Next i
    End Function

    ''' <summary>
    ''' Maps a status letter, in either case, to a percentage suffix for display. E and V both give
    ''' " &gt; 100%". N and any unrecognised letter give an empty string.
    ''' </summary>
    Public Function GetAlertFlag(ByVal PassChar As String) As String
        GetAlertFlag = ""
        Select Case UCase(PassChar)
            Case "F" : GetAlertFlag = " > 70%"
            Case "S" : GetAlertFlag = " > 90%"
            Case "E" : GetAlertFlag = " > 100%"
            Case "V" : GetAlertFlag = " > 100%"
            Case "N" : GetAlertFlag = ""
        End Select
    End Function

    ''' <summary>
    ''' Linear search by the spread's own SeriesId. It returns the first matching index, or -1 when
    ''' nothing matches.
    ''' </summary>
    Public Function GetSpreadSeriesIndex(ByVal SpreadSeriesId As Integer) As Integer
        Dim i As Integer

        GetSpreadSeriesIndex = -1
        For i = 0 To Init.SpreadSeriesArr.Length - 1
            If Init.SpreadSeriesArr(i).SeriesId = SpreadSeriesId Then
                GetSpreadSeriesIndex = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Overload that finds a spread by its near-month and far-month series pair. Both ids must
    ''' match, and the result is -1 when no pair matches.
    ''' </summary>
    Public Function GetSpreadSeriesIndex(ByVal NrMthSeriesId As Integer, ByVal FrMthSeriesId As Integer) As Integer
        Dim i As Integer

        GetSpreadSeriesIndex = -1
        For i = 0 To Init.SpreadSeriesArr.Length - 1
            If Init.SpreadSeriesArr(i).NrMthSeriesId = NrMthSeriesId And Init.SpreadSeriesArr(i).FrMthSeriesId = FrMthSeriesId Then
                GetSpreadSeriesIndex = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Fills SpreadPriceArr for one spread series by walking the five depth levels of each leg.
    ''' Sell spreads match far-month bids against near-month offers; buy spreads match near-month
    ''' bids against far-month offers. It returns True on every path, including when Idx is out of
    ''' range and nothing is computed.
    ''' </summary>
    Public Function ProcessSpreadArr(ByVal Idx As Integer) As Boolean
        Dim Tmp1BuyQty As Integer = 0
        Dim Tmp1SellQty As Integer = 0
        Dim TmpMinQty As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim TmpSub1 As Integer
        Dim NumerSum As Integer = 0
        Dim DenomSum As Double = 0

        ProcessSpreadArr = True
        If Idx >= Init.SpreadSeriesArr.Length Then Exit Function

        'Sell Price Initialize and Rem Quantity Assignment
        For j = 0 To 4
            ' The Rem quantities are working copies that the matching loops consume. Resetting
            ' them here lets the routine be rerun on fresh depth without the previous pass's
            ' leftovers.
            Init.SpreadSeriesArr(Idx).NrMthSeriesArr(j).RemBidQty = Init.SpreadSeriesArr(Idx).NrMthSeriesArr(j).BidQty
            Init.SpreadSeriesArr(Idx).NrMthSeriesArr(j).RemOfferQty = Init.SpreadSeriesArr(Idx).NrMthSeriesArr(j).OfferQty
            Init.SpreadSeriesArr(Idx).FrMthSeriesArr(j).RemBidQty = Init.SpreadSeriesArr(Idx).FrMthSeriesArr(j).BidQty
            Init.SpreadSeriesArr(Idx).FrMthSeriesArr(j).RemOfferQty = Init.SpreadSeriesArr(Idx).FrMthSeriesArr(j).OfferQty
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).BActQty = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).BAvgPrice = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).BPrice = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).BQty = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).BPercent = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).SActQty = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).SAvgPrice = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).SPrice = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).SQty = 0
            Init.SpreadSeriesArr(Idx).SpreadPriceArr(j).SPercent = 0
        Next j

        'Fing Out Total Quantity to be calculated for Buy and Sell Badla Price
        For k = 0 To 4
            With Init.SpreadSeriesArr(Idx)
                Tmp1BuyQty = Tmp1BuyQty + .FrMthSeriesArr(k).BidQty
                Tmp1SellQty = Tmp1SellQty + .NrMthSeriesArr(k).OfferQty
            End With
        Next k
        TmpMinQty = Math.Min(Tmp1BuyQty, Tmp1SellQty)

        '------Process Sell Price Calculation-----'

        TmpSub1 = 0
        k = 0
        With Init.SpreadSeriesArr(Idx)
            ' The loop ends after five spread rows, when a far-month bid level has zero quantity,
            ' or when every near-month offer level is used up. k moves to the next bid level only
            ' once its remaining quantity is fully matched.
            Do While k < 5
                If TmpSub1 > 4 Then Exit Do
                If .FrMthSeriesArr(k).BidQty = 0 Then Exit Do
                Dim iFlag As Integer = 0
                ' After this loop j is the first near-month level that still has offer quantity.
                ' If none is left, j ends at 5, and the iFlag test below exits before that index
                ' is used.
                For j = 0 To 4
                    If .NrMthSeriesArr(j).RemOfferQty <> 0 Then iFlag = -1 : Exit For
                Next j
                If iFlag = 0 Then Exit Do

                ' Worked example: a far bid of 30@105 meets near offers of 20@100 and 50@101. Row
                ' 0 is priced 5 for 20 units, leaving 10 on the bid. Row 1 is priced 4 for 10
                ' units, cumulative 30, and k then moves to the next bid level.
                .SpreadPriceArr(TmpSub1).SPrice = .FrMthSeriesArr(k).BidPrice - .NrMthSeriesArr(j).OfferPrice
                TmpMinQty = Math.Min(.FrMthSeriesArr(k).RemBidQty, .NrMthSeriesArr(j).RemOfferQty)
                .SpreadPriceArr(TmpSub1).SActQty = TmpMinQty
                .FrMthSeriesArr(k).RemBidQty -= TmpMinQty 'Deduct the Matched Quantity from Input Volume
                .NrMthSeriesArr(j).RemOfferQty -= TmpMinQty 'Deduct the Matched Quantity from Sell Quantity
                ' SActQty keeps the quantity matched at this row alone, while SQty keeps the
                ' running total up to and including this row.
                If TmpSub1 <> 0 Then TmpMinQty += .SpreadPriceArr(TmpSub1 - 1).SQty
                .SpreadPriceArr(TmpSub1).SQty = TmpMinQty
                TmpSub1 = TmpSub1 + 1
                If .FrMthSeriesArr(k).RemBidQty <= 0 Then k += 1
            Loop
        End With

        ' Works out a running volume-weighted average spread for each filled row. Despite the
        ' names, NumerSum holds the total quantity and DenomSum the total of quantity times price.
        ' In the example, row 0 averages 5 and row 1 averages (100+40)/30, about 4.67.
        For j = 0 To 4
            With Init.SpreadSeriesArr(Idx)
                If .SpreadPriceArr(j).SQty <= 0 Then
                Else
                    NumerSum += .SpreadPriceArr(j).SActQty
                    DenomSum += .SpreadPriceArr(j).SActQty * .SpreadPriceArr(j).SPrice
                    .SpreadPriceArr(j).SAvgPrice = CType(DenomSum / NumerSum, Decimal)
                End If
            End With
        Next j

        Dim tmpQty1 As Decimal

        With Init.SpreadSeriesArr(Idx)
            For j = 0 To 4
                ' Compares the average spread with the near-month average offer price over enough
                ' depth to cover the cumulative quantity. A zero average skips the division and
                ' leaves the percentage at 0.
                tmpQty1 = GetAvgPrice("S", Idx, .SpreadPriceArr(j).SQty)
                If tmpQty1 <> 0 Then
                    .SpreadPriceArr(j).SPercent = (.SpreadPriceArr(j).SAvgPrice * 100 / tmpQty1)
                End If
            Next j
        End With

        '---------------------------------------------------------------------------------------------'

        '-----------------------------Process Buy Price Calculation-----------------------------------'
        Tmp1BuyQty = 0
        Tmp1SellQty = 0
        TmpMinQty = 0
        NumerSum = 0
        k = 0
        j = 0
        TmpSub1 = 0
        i = 0
        TmpSub1 = 0
        NumerSum = 0
        DenomSum = 0
        k = 0
        With Init.SpreadSeriesArr(Idx)
            ' Buy side: totals near-month bids and far-month offers the same way the sell side did
            ' before its matching loop.
            Do While k < 5
                Tmp1BuyQty = Tmp1BuyQty + .NrMthSeriesArr(k).BidQty
                Tmp1SellQty = Tmp1SellQty + .FrMthSeriesArr(k).OfferQty
                k = k + 1
            Loop
        End With
        TmpMinQty = Math.Min(Tmp1BuyQty, Tmp1SellQty)
        With Init.SpreadSeriesArr(Idx)
            TmpSub1 = 0
            k = 0
            Do While k < 5
                If TmpSub1 > 4 Then Exit Do
                If .NrMthSeriesArr(k).BidQty = 0 Then Exit Do
                Dim iFlag As Integer = 0
                ' j becomes the first far-month offer level with quantity left. Exiting when none
                ' remains again keeps j from being used at 5.
                For j = 0 To 4
                    If .FrMthSeriesArr(j).RemOfferQty <> 0 Then iFlag = -1 : Exit For
                Next j
                If iFlag = 0 Then Exit Do


                ' The buy spread is the far-month offer minus the near-month bid. It is the mirror
                ' of the sell spread, using the other side of each leg.
                .SpreadPriceArr(TmpSub1).BPrice = (.FrMthSeriesArr(j).OfferPrice - .NrMthSeriesArr(k).BidPrice)
                TmpMinQty = Math.Min(.NrMthSeriesArr(k).RemBidQty, .FrMthSeriesArr(j).RemOfferQty)
                .SpreadPriceArr(TmpSub1).BActQty = TmpMinQty
                .NrMthSeriesArr(k).RemBidQty -= TmpMinQty 'Deduct the Matched Quantity from Input Volume

                .FrMthSeriesArr(j).RemOfferQty -= TmpMinQty 'Deduct the Matched Quantity from Sell Quantity

                If TmpSub1 <> 0 Then TmpMinQty += .SpreadPriceArr(TmpSub1 - 1).BQty
                .SpreadPriceArr(TmpSub1).BQty = TmpMinQty
                TmpSub1 = TmpSub1 + 1

                If .NrMthSeriesArr(k).RemBidQty <= 0 Then k += 1
            Loop

            ' The buy rows get the same running weighted average as the sell side. NumerSum and
            ' DenomSum were reset to zero above, so the sell totals do not carry over.
            For j = 0 To 4
                If .SpreadPriceArr(j).BQty <= 0 Then
                Else
                    NumerSum += .SpreadPriceArr(j).BActQty
                    DenomSum += .SpreadPriceArr(j).BActQty * .SpreadPriceArr(j).BPrice
                    .SpreadPriceArr(j).BAvgPrice = CType(DenomSum / NumerSum, Decimal)
                End If
            Next j

            For j = 0 To 4
                ' Passing "U" makes GetAvgPrice average near-month bid prices, since any type
                ' other than "S" takes the bid branch.
                tmpQty1 = GetAvgPrice("U", Idx, .SpreadPriceArr(j).BQty)
                If tmpQty1 <> 0 Then
                    .SpreadPriceArr(j).BPercent = (.SpreadPriceArr(j).BAvgPrice * 100 / tmpQty1)
                End If
            Next j


        End With
    End Function

    ''' <summary>
    ''' Returns the volume-weighted average near-month price: offers for type "S", bids for any
    ''' other type. It adds depth levels until the total quantity reaches Qty or all five are used.
    ''' Example: offers of 20@100 and 50@101 with Qty 30 give 7050/70, about 100.71. A Qty of 0
    ''' stops after level 0, and zero total quantity returns 0.
    ''' </summary>
    Public Function GetAvgPrice(ByVal BadlType As String, ByVal SprdArrIdx As Integer, ByVal Qty As Integer) As Decimal
        GetAvgPrice = 0
        Dim NumerSum As Decimal = 0
        Dim DenomSum As Integer = 0
        Dim j As Integer = 0
        With Init.SpreadSeriesArr(SprdArrIdx)
            For j = 0 To 4
                If BadlType = "S" Then
                    NumerSum = NumerSum + (.NrMthSeriesArr(j).OfferQty * .NrMthSeriesArr(j).OfferPrice)
                    DenomSum = DenomSum + .NrMthSeriesArr(j).OfferQty
                Else
                    NumerSum = NumerSum + (.NrMthSeriesArr(j).BidQty * .NrMthSeriesArr(j).BidPrice)
                    DenomSum = DenomSum + .NrMthSeriesArr(j).BidQty
                End If
                If DenomSum >= Qty Then Exit For
            Next j
            If DenomSum <> 0 Then GetAvgPrice = NumerSum / DenomSum
        End With
    End Function

    ''' <summary>
    ''' True when SeriesId appears anywhere in BaseSeriesArr. An empty array gives False.
    ''' </summary>
    Public Function IsBaseSeries(ByVal SeriesId As Integer) As Boolean
        Dim i As Integer

        IsBaseSeries = False
        If Init.BaseSeriesArr.Length > 0 Then
            For i = 0 To Init.BaseSeriesArr.Length - 1
                If Init.BaseSeriesArr(i) = SeriesId Then IsBaseSeries = True : Exit For
            Next i
        End If
    End Function

    ''' <summary>
    ''' Sets UnderProcessFlag on the SpreadOrders row with the given TranId. It returns False if the
    ''' command throws and True otherwise, including when no row matches.
    ''' </summary>
    Public Function UpdateUnderProcessFlag(ByVal TranId As Long, ByVal Flag As Boolean) As Boolean
        Dim SelQuery As String
        Dim Cmd As OleDb.OleDbCommand

        SelQuery = "UPDATE SpreadOrders SET UnderProcessFlag=@UnderProcessFlag WHERE TranId=@TranId"
        Cmd = New OleDb.OleDbCommand(SelQuery, Init.Cn)
        ' OleDb binds parameters by position, so the flag must be added before TranId to match the
        ' order in the statement.
        Cmd.Parameters.Add(New OleDb.OleDbParameter("@UnderProcessFlag", OleDb.OleDbType.Boolean))
        Cmd.Parameters("@UnderProcessFlag").Value = Flag
        Cmd.Parameters.Add(New OleDb.OleDbParameter("@TranId", OleDb.OleDbType.Integer))
        Cmd.Parameters("@TranId").Value = TranId
        Try
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the average price of the client's net position in the given near/far spread pair,
    ''' seen from BadlaType. Qty is passed by reference: on return it holds the net quantity, or 0
    ''' (with a 0 price) when the position nets out. A Qty of zero or less returns 0 at once and
    ''' leaves Qty unchanged.
    ''' </summary>
    Public Function CalcCurrSpreadPrice(ByVal BadlaType As String, ByVal NrMonthSeriesId As Integer, ByVal FarMonthSeriesId As Integer, ByVal ClientCode As String, ByRef Qty As Integer, ByVal ClPrice As Decimal, ByVal DailyFlag As Boolean) As Decimal
        Dim TmpSelect As String
        Dim TmpSpCmd As OleDb.OleDbCommand
        Dim TmpAdp As OleDb.OleDbDataAdapter
        Dim Tmpdt As New DataTable
        Dim TmpPrice As Decimal
        Dim TmpQty As Integer
        Dim i As Integer
        Dim PrQty As Integer = 0

        CalcCurrSpreadPrice = 0
        If Qty <= 0 Then Exit Function
        ' Only when DailyFlag is False is the part of Qty not yet covered by existing trades
        ' priced at ClPrice. When it is True, PrQty stays 0 and only stored trades count.
        If DailyFlag = False Then 'Return if it is daily update
            ' Net traded quantity across matching orders, with S orders counted positive and all
            ' others negative. IIF is evaluated by the database, not by VB.
            TmpSelect = "SELECT SUM( (QTY - RemQty ) * IIF( BadlaType='S', 1, -1 ) ) AS TrdQty " & _
                        " FROM SpreadOrders "
            TmpSelect = TmpSelect & " WHERE NrMthSeriesId=" & NrMonthSeriesId.ToString
            TmpSelect = TmpSelect & " AND FrMthSeriesId=" & FarMonthSeriesId.ToString & _
                        " AND ClientCode=?"
            TmpSelect = TmpSelect & " AND QTY > RemQty "
            TmpSelect = TmpSelect & " AND TraderCode=? AND MemberCode=?"
            TmpSelect = TmpSelect & " AND NOT DelFlag "

            TmpSpCmd = New OleDb.OleDbCommand(TmpSelect, Init.Cn)
            ' The three ? markers are filled in order: client, trader, member. Nothing values
            ' become empty strings so the comparison still runs.
            TmpSpCmd.Parameters.AddWithValue("@ClientCode", If(ClientCode, ""))
            TmpSpCmd.Parameters.AddWithValue("@TraderCode", If(Init.TraderCd, ""))
            TmpSpCmd.Parameters.AddWithValue("@MemberCode", If(Init.MemberCd, ""))
            TmpAdp = New OleDb.OleDbDataAdapter(TmpSpCmd)
            Tmpdt.Clear()
            TmpAdp.Fill(Tmpdt)

            With Tmpdt
                If .Rows.Count > 0 Then
                    ' SUM yields NULL when no row matches, and that is treated as 0. The net is
                    ' then flipped to BadlaType's side and taken from Qty. Example: Qty 100
                    ' against a net 60 already traded gives PrQty 40.
                    PrQty = IIf(IsDBNull(Tmpdt.Rows(0)("TrdQty")) = True, 0, Tmpdt.Rows(0)("TrdQty"))
                    PrQty = PrQty * IIf(BadlaType = "S", 1, -1)
                    PrQty = Qty - PrQty
                End If
            End With
        End If

        TmpPrice = PrQty * ClPrice
        TmpQty = PrQty
        TmpSelect = "SELECT (Qty - RemQty) AS TrdQty, Price, BadlaType FROM SpreadOrders "
        TmpSelect = TmpSelect & " WHERE NrMthSeriesId=" & NrMonthSeriesId.ToString
        TmpSelect = TmpSelect & " AND FrMthSeriesId=" & FarMonthSeriesId.ToString & _
                    " AND ClientCode=?"
        TmpSelect = TmpSelect & " AND QTY > RemQty "
        TmpSelect = TmpSelect & " AND TraderCode=? AND MemberCode=?"
        TmpSelect = TmpSelect & " AND NOT DelFlag "
        TmpSelect = TmpSelect & " ORDER BY OrdDateTime,BadlaType  "

        TmpSpCmd = New OleDb.OleDbCommand(TmpSelect, Init.Cn)
        TmpSpCmd.Parameters.AddWithValue("@ClientCode", If(ClientCode, ""))
        TmpSpCmd.Parameters.AddWithValue("@TraderCode", If(Init.TraderCd, ""))
        TmpSpCmd.Parameters.AddWithValue("@MemberCode", If(Init.MemberCd, ""))
        TmpAdp = New OleDb.OleDbDataAdapter(TmpSpCmd)
        Tmpdt.Clear()
        TmpAdp.Fill(Tmpdt)
        With Tmpdt
            If .Rows.Count > 0 Then
                For i = 0 To .Rows.Count - 1
                    If Tmpdt.Rows(i)("BadlaType") = BadlaType Then
                        TmpPrice = TmpPrice + Val(Tmpdt.Rows(i)("TrdQty")) * Val(Tmpdt.Rows(i)("Price"))
                        TmpQty = TmpQty + Val(Tmpdt.Rows(i)("TrdQty"))
                    Else
                        TmpPrice = TmpPrice - (Val(Tmpdt.Rows(i)("Price")) * Val(Tmpdt.Rows(i)("TrdQty")))
                        TmpQty = TmpQty - Val(Tmpdt.Rows(i)("TrdQty"))
                    End If
                Next i
            End If
        End With

        If TmpQty <> 0 Then
            CalcCurrSpreadPrice = TmpPrice / TmpQty
            Qty = TmpQty
        Else
            Qty = 0
        End If
    End Function
    ''' <summary>
    ''' Prices exactly Qty units. It takes same-type trades in order-time order until Qty is
    ''' reached, splitting the last one if needed, and fills any shortfall at ClPrice. Qty is passed
    ''' by value here, so the caller's quantity is not changed. A Qty of zero or less returns 0
    ''' before any query.
    ''' </summary>
    Public Function CalcCurrSpreadPrice_old(ByVal BadlaType As String, ByVal NrMonthSeriesId As Integer, ByVal FarMonthSeriesId As Integer, ByVal ClientCode As String, ByVal Qty As Integer, ByVal ClPrice As Decimal) As Decimal
        Dim TmpSelect As String
        Dim TmpSpCmd As OleDb.OleDbCommand
        Dim TmpAdp As OleDb.OleDbDataAdapter
        Dim Tmpdt As New DataTable
        Dim TmpPrice As Decimal
        Dim TmpQty As Integer
        Dim i As Integer
        Dim TmpAvgPrice As Decimal

        CalcCurrSpreadPrice_old = 0
        If Qty <= 0 Then Exit Function

        TmpSelect = "SELECT (Qty - RemQty) AS TrdQty, Price, BadlaType FROM SpreadOrders "
        TmpSelect = TmpSelect & " WHERE NrMthSeriesId=" & NrMonthSeriesId.ToString
        TmpSelect = TmpSelect & " AND FrMthSeriesId=" & FarMonthSeriesId.ToString & _
                    " AND ClientCode=?"
        TmpSelect = TmpSelect & " AND QTY > RemQty "
        TmpSelect = TmpSelect & " AND TraderCode=? AND MemberCode=?"
        TmpSelect = TmpSelect & " AND NOT DelFlag "
        TmpSelect = TmpSelect & " ORDER BY OrdDateTime,BadlaType  "

        TmpSpCmd = New OleDb.OleDbCommand(TmpSelect, Init.Cn)
        TmpSpCmd.Parameters.AddWithValue("@ClientCode", If(ClientCode, ""))
        TmpSpCmd.Parameters.AddWithValue("@TraderCode", If(Init.TraderCd, ""))
        TmpSpCmd.Parameters.AddWithValue("@MemberCode", If(Init.MemberCd, ""))
        TmpAdp = New OleDb.OleDbDataAdapter(TmpSpCmd)
        Tmpdt.Clear()
        TmpAdp.Fill(Tmpdt)
        With Tmpdt
            If .Rows.Count > 0 Then
                For i = 0 To .Rows.Count - 1
                    If Tmpdt.Rows(i)("BadlaType") = BadlaType Then
                        ' A trade that would take the total past Qty is counted only for the
                        ' missing part, and the scan stops there. Later rows are not read.
                        If TmpQty + Val(Tmpdt.Rows(i)("TrdQty")) >= Qty Then
                            TmpPrice = TmpPrice + ((Qty - TmpQty) * Val(Tmpdt.Rows(i)("Price")))
                            TmpQty = Qty
                            Exit For
                        Else
                            TmpPrice = TmpPrice + (Val(Tmpdt.Rows(i)("TrdQty")) * Val(Tmpdt.Rows(i)("Price")))
                            TmpQty = TmpQty + Val(Tmpdt.Rows(i)("TrdQty"))
                        End If
                    Else
                        ' An opposite-type trade reduces the quantity held, revaluing the
                        ' remainder at the current average; its own price is not used. The
                        ' quantity never falls below zero. If TmpQty is already 0, the previous
                        ' average is kept.
                        If TmpQty <> 0 Then TmpAvgPrice = (TmpPrice / TmpQty)
                        TmpQty = TmpQty - Val(Tmpdt.Rows(i)("TrdQty"))
                        If TmpQty < 0 Then TmpQty = 0
                        TmpPrice = TmpQty * TmpAvgPrice
                    End If
                Next i
            End If
        End With

        TmpPrice = TmpPrice + ((Qty - TmpQty) * ClPrice)
        TmpQty = TmpQty + (Qty - TmpQty)
        CalcCurrSpreadPrice_old = (TmpPrice / TmpQty)


    End Function

End Module
