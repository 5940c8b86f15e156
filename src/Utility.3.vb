Imports System.Math
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Reflection

Partial Module Utility

#Region "Market By Order"

    ''' <summary>
    ''' Decodes one market-watch record whose fields start at byte 16 of ByteArr and copies it into
    ''' the matching MWArr entry. It also refreshes any spread pair that uses the same series. It
    ''' returns True only when the record carries a higher trade count than the stored one. RetIndx
    ''' receives the MWArr index, or -1 when the series is unknown; in that case the result stays
    ''' False.
    ''' </summary>
    Public Function UpdateMWArr(ByRef ByteArr() As Byte, ByRef RetIndx As Integer) As Boolean
        Dim Cnt, Var2, Var1, Indx, Fld1 As Integer
        Dim SprdChanged As Boolean
        Fld1 = 16
        Var1 = GetNumberLE(ByteArr, Fld1, 4)
        Indx = FindSeriesId(Var1)
        If Indx >= 0 Then
            ' The stored trade count must be compared here, before it is overwritten further down,
            ' or the result could never be True.
            If MWArr(Indx).NoOfTrades < GetNumberLE(ByteArr, Fld1 + 48, 4) Then
                UpdateMWArr = True
            Else
                UpdateMWArr = False
            End If
            ' Price fields go through GetNumberBothLE, while quantity and count fields go through
            ' GetNumberLE. Offsets are relative to Fld1, so LastTradePrice sits at byte 20.
            MWArr(Indx).LastTradePrice = GetNumberBothLE(ByteArr, Fld1 + 4, 4)
            MWArr(Indx).LastTradeQty = GetNumberLE(ByteArr, Fld1 + 8, 4)
            MWArr(Indx).HighPrice = GetNumberBothLE(ByteArr, Fld1 + 12, 4)
            MWArr(Indx).LowPrice = GetNumberBothLE(ByteArr, Fld1 + 16, 4)
            MWArr(Indx).OpenPrice = GetNumberBothLE(ByteArr, Fld1 + 20, 4)
            MWArr(Indx).ClosePrice = GetNumberBothLE(ByteArr, Fld1 + 24, 4)
            MWArr(Indx).SeriesOpenPrice = GetNumberBothLE(ByteArr, Fld1 + 28, 4)
            MWArr(Indx).BuyPrice = GetNumberBothLE(ByteArr, Fld1 + 32, 4)
            MWArr(Indx).BuyQty = GetNumberLE(ByteArr, Fld1 + 36, 4)
            MWArr(Indx).SellPrice = GetNumberBothLE(ByteArr, Fld1 + 40, 4)
            MWArr(Indx).SellQty = GetNumberLE(ByteArr, Fld1 + 44, 4)
            MWArr(Indx).NoOfTrades = GetNumberLE(ByteArr, Fld1 + 48, 4)
            MWArr(Indx).TotVol = GetNumberLE(ByteArr, Fld1 + 52, 4)
            ' Total value is split into a low and a high 4-byte part, and the high part is scaled
            ' by 10,000,000. For example, low 5 and high 2 give 20000005. The Long literal keeps
            ' the product out of Integer overflow.
            MWArr(Indx).TotValue = GetNumberLE(ByteArr, Fld1 + 56, 4) + (GetNumberLE(ByteArr, Fld1 + 60, 4) * 10000000L)
            MWArr(Indx).Trend = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 64, 1))
            ' A single flag byte of "Y" becomes the display marker "#"; any other byte becomes an
            ' empty string.
            MWArr(Indx).BuyInd = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 65, 1)) = "Y", "#", "")
            MWArr(Indx).SellInd = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 66, 1)) = "Y", "#", "")
            MWArr(Indx).LastTrdTime = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 67, 13))
            ' Open interest arrives as 10-byte zero-terminated text. Val turns non-numeric text
            ' into 0.
            MWArr(Indx).PrevOpenInt = Val(GetZTString(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 80, 10)))
            MWArr(Indx).OpenInt = Val(GetZTString(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 90, 10)))

            MWArr(Indx).NoBBO = GetNumberLE(ByteArr, Fld1 + 116, 4)

            ' Exactly five depth slots are always written, however large NoBBO is. Slots past
            ' NoBBO are zeroed so levels from an earlier, deeper update do not linger.
            For Cnt = 0 To 4
                If Cnt + 1 <= MWArr(Indx).NoBBO Then
                    ' Each level has a 20-byte stride starting at Fld1+120, of which 16 bytes are
                    ' read. For Cnt=2 the buy price is read at byte 16+160=176.
                    MWArr(Indx).BBOArr(Cnt).BuyPrice = GetNumberBothLE(ByteArr, Fld1 + 120 + (Cnt * 20), 4)
                    MWArr(Indx).BBOArr(Cnt).BuyQty = GetNumberLE(ByteArr, Fld1 + 124 + (Cnt * 20), 4)
                    MWArr(Indx).BBOArr(Cnt).SellPrice = GetNumberBothLE(ByteArr, Fld1 + 128 + (Cnt * 20), 4)
                    MWArr(Indx).BBOArr(Cnt).SellQty = GetNumberLE(ByteArr, Fld1 + 132 + (Cnt * 20), 4)
                Else
                    MWArr(Indx).BBOArr(Cnt).BuyPrice = 0
                    MWArr(Indx).BBOArr(Cnt).BuyQty = 0
                    MWArr(Indx).BBOArr(Cnt).SellPrice = 0
                    MWArr(Indx).BBOArr(Cnt).SellQty = 0
                End If
            Next Cnt

            ' The aggregate depth fields follow the five-level block, which ends at Fld1+216.
            MWArr(Indx).BuyDepth = GetNumberLE(ByteArr, Fld1 + 220, 4)
            MWArr(Indx).BuyAvgPrice = GetNumberBothLE(ByteArr, Fld1 + 224, 4)
            MWArr(Indx).SellDepth = GetNumberLE(ByteArr, Fld1 + 228, 4)
            MWArr(Indx).SellAvgPrice = GetNumberBothLE(ByteArr, Fld1 + 232, 4)

            Start.Var2 = Start.Var2 + 1
        End If

        ' This part reads straight from the byte buffer rather than from MWArr, so it runs even
        ' when the series is not in MWArr.
        If Not IsNothing(SpreadMon) Then
            For Cnt = 0 To SpreadSeriesArr.Length - 1
                With SpreadSeriesArr(Cnt)
                    SprdChanged = False
                    ' A series can be the near leg, the far leg, or both of a spread entry.
                    ' SprdChanged makes ProcessSpreadArr run once per entry either way.
                    If .NrMthSeriesId = Var1 Then
                        SprdChanged = True
                        For Var2 = 0 To 4
                            If Var2 + 1 <= GetNumberLE(ByteArr, Fld1 + 116, 4) Then
                                ' Spread legs hold prices divided by 100, unlike MWArr. For
                                ' example, a raw 12345 becomes 123.45.
                                .NrMthSeriesArr(Var2).BidPrice = GetNumberBothLE(ByteArr, Fld1 + 120 + (Var2 * 20), 4) / 100
                                .NrMthSeriesArr(Var2).BidQty = GetNumberLE(ByteArr, Fld1 + 124 + (Var2 * 20), 4)
                                ' The remaining bid quantity restarts at the full level quantity
                                ' on every update.
                                .NrMthSeriesArr(Var2).RemBidQty = .NrMthSeriesArr(Var2).BidQty
                                .NrMthSeriesArr(Var2).OfferPrice = GetNumberBothLE(ByteArr, Fld1 + 128 + (Var2 * 20), 4) / 100
                                .NrMthSeriesArr(Var2).OfferQty = GetNumberLE(ByteArr, Fld1 + 132 + (Var2 * 20), 4)
                                .NrMthSeriesArr(Var2).RemOfferQty = .NrMthSeriesArr(Var2).OfferQty
                            Else
                                .NrMthSeriesArr(Var2).BidPrice = 0
                                .NrMthSeriesArr(Var2).BidQty = 0
                                .NrMthSeriesArr(Var2).RemBidQty = 0
                                .NrMthSeriesArr(Var2).OfferPrice = 0
                                .NrMthSeriesArr(Var2).OfferQty = 0
                                .NrMthSeriesArr(Var2).RemOfferQty = 0
                            End If
                        Next Var2
                    End If
                    If .FrMthSeriesId = Var1 Then
                        SprdChanged = True
                        For Var2 = 0 To 4
                            If Var2 + 1 <= GetNumberLE(ByteArr, Fld1 + 116, 4) Then
                                .FrMthSeriesArr(Var2).BidPrice = GetNumberBothLE(ByteArr, Fld1 + 120 + (Var2 * 20), 4) / 100
                                .FrMthSeriesArr(Var2).BidQty = GetNumberLE(ByteArr, Fld1 + 124 + (Var2 * 20), 4)
                                .FrMthSeriesArr(Var2).RemBidQty = .FrMthSeriesArr(Var2).BidQty
                                .FrMthSeriesArr(Var2).OfferPrice = GetNumberBothLE(ByteArr, Fld1 + 128 + (Var2 * 20), 4) / 100
                                .FrMthSeriesArr(Var2).OfferQty = GetNumberLE(ByteArr, Fld1 + 132 + (Var2 * 20), 4)
                                .FrMthSeriesArr(Var2).RemOfferQty = .FrMthSeriesArr(Var2).OfferQty
                            Else
                                .FrMthSeriesArr(Var2).BidPrice = 0
                                .FrMthSeriesArr(Var2).BidQty = 0
                                .FrMthSeriesArr(Var2).RemBidQty = 0
                                .FrMthSeriesArr(Var2).OfferPrice = 0
                                .FrMthSeriesArr(Var2).OfferQty = 0
                                .FrMthSeriesArr(Var2).RemOfferQty = 0
                            End If
                        Next Var2
                    End If
                    ' The spread entry is recalculated only after both legs have been refreshed
                    ' from this record.
                    If SprdChanged = True Then ProcessSpreadArr(Cnt)
                End With
            Next Cnt
        End If

        ' SpreadMon is told about the series on every call whenever it exists, even if no spread
        ' entry matched.
        If Not IsNothing(SpreadMon) Then SpreadMon.UpdateMktChangeArr(Var1)

        RetIndx = Indx

    End Function

    ''' <summary>
    ''' Does the same record decoding as UpdateMWArr, but into MWDCArr, with series looked up
    ''' through FindSeriesDCId. It neither divides prices nor touches spread monitoring. The return
    ''' value and RetIndx follow the same rules.
    ''' </summary>
    Public Function UpdateMWDCArr(ByRef ByteArr() As Byte, ByRef RetIndx As Integer) As Boolean
        Dim Var1, Indx, Fld1 As Integer
        Fld1 = 16
        Var1 = GetNumberLE(ByteArr, Fld1, 4)
        Indx = FindSeriesDCId(Var1)

        If Indx >= 0 Then
            If MWDCArr(Indx).NoOfTrades < GetNumberLE(ByteArr, Fld1 + 48, 4) Then
                UpdateMWDCArr = True
            Else
                UpdateMWDCArr = False
            End If
            ' Signed price fields are read with BitConverter.ToInt32, which uses the machine's
            ' byte order. Quantities still go through GetNumberLE.
            MWDCArr(Indx).LastTradePrice = BitConverter.ToInt32(ByteArr, Fld1 + 4)
            MWDCArr(Indx).LastTradeQty = GetNumberLE(ByteArr, Fld1 + 8, 4)
            MWDCArr(Indx).HighPrice = BitConverter.ToInt32(ByteArr, Fld1 + 12)
            MWDCArr(Indx).LowPrice = BitConverter.ToInt32(ByteArr, Fld1 + 16)
            MWDCArr(Indx).OpenPrice = BitConverter.ToInt32(ByteArr, Fld1 + 20)
            MWDCArr(Indx).ClosePrice = BitConverter.ToInt32(ByteArr, Fld1 + 24)
            MWDCArr(Indx).SeriesOpenPrice = BitConverter.ToInt32(ByteArr, Fld1 + 28)
            MWDCArr(Indx).BuyPrice = BitConverter.ToInt32(ByteArr, Fld1 + 32)
            MWDCArr(Indx).BuyQty = GetNumberLE(ByteArr, Fld1 + 36, 4)
            MWDCArr(Indx).SellPrice = BitConverter.ToInt32(ByteArr, Fld1 + 40)
            MWDCArr(Indx).SellQty = GetNumberLE(ByteArr, Fld1 + 44, 4)
            MWDCArr(Indx).NoOfTrades = GetNumberLE(ByteArr, Fld1 + 48, 4)
            MWDCArr(Indx).TotVol = GetNumberLE(ByteArr, Fld1 + 52, 4)
            ' This combines the low and high parts the same way as UpdateMWArr, with the Long
            ' scale keeping the sum in 64 bits.
            MWDCArr(Indx).TotValue = BitConverter.ToInt32(ByteArr, Fld1 + 56) + (BitConverter.ToInt32(ByteArr, Fld1 + 60) * 10000000L)
            MWDCArr(Indx).Trend = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 64, 1))
            MWDCArr(Indx).BuyInd = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 65, 1)) = "Y", "#", "")
            MWDCArr(Indx).SellInd = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 66, 1)) = "Y", "#", "")
            MWDCArr(Indx).LastTrdTime = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 67, 13))
            MWDCArr(Indx).PrevOpenInt = Val(GetZTString(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 80, 10)))
            MWDCArr(Indx).OpenInt = Val(GetZTString(System.Text.Encoding.UTF8.GetString(ByteArr, Fld1 + 90, 10)))

            MWDCArr(Indx).NoBBO = GetNumberLE(ByteArr, Fld1 + 116, 4)

            ' Var1 is reused as the depth-level counter; the series id is no longer needed once
            ' Indx has been found.
            For Var1 = 0 To 4
                If Var1 + 1 <= MWDCArr(Indx).NoBBO Then
                    MWDCArr(Indx).BBOArr(Var1).BuyPrice = BitConverter.ToInt32(ByteArr, Fld1 + 120 + (Var1 * 20))
                    MWDCArr(Indx).BBOArr(Var1).BuyQty = GetNumberLE(ByteArr, Fld1 + 124 + (Var1 * 20), 4)
                    MWDCArr(Indx).BBOArr(Var1).SellPrice = BitConverter.ToInt32(ByteArr, Fld1 + 128 + (Var1 * 20))
                    MWDCArr(Indx).BBOArr(Var1).SellQty = GetNumberLE(ByteArr, Fld1 + 132 + (Var1 * 20), 4)
                Else
                    MWDCArr(Indx).BBOArr(Var1).BuyPrice = 0
                    MWDCArr(Indx).BBOArr(Var1).BuyQty = 0
                    MWDCArr(Indx).BBOArr(Var1).SellPrice = 0
                    MWDCArr(Indx).BBOArr(Var1).SellQty = 0
                End If
            Next Var1

            MWDCArr(Indx).BuyDepth = GetNumberLE(ByteArr, Fld1 + 220, 4)
            MWDCArr(Indx).BuyAvgPrice = BitConverter.ToInt32(ByteArr, Fld1 + 224)
            MWDCArr(Indx).SellDepth = GetNumberLE(ByteArr, Fld1 + 228, 4)
            MWDCArr(Indx).SellAvgPrice = BitConverter.ToInt32(ByteArr, Fld1 + 232)

            ' Start.Var2 is bumped only when a known series was updated, the same as in
            ' UpdateMWArr.
            Start.Var2 = Start.Var2 + 1
        End If

        RetIndx = Indx

    End Function

    ''' <summary>
    ''' Applies a batch of close prices to MWArr. The count sits at byte 12, followed by 12-byte
    ''' records starting at byte 16. Each record holds a series id at +0 and a price at +4; the last
    ''' 4 bytes are not read. Unknown series are skipped.
    ''' </summary>
    Public Function UpdateCP(ByRef ByteArr() As Byte)
        Dim Var1, Var2, NoRecs, Indx As Integer

        NoRecs = GetNumberLE(ByteArr, 12, 4)
        Dim MaxRecs As Integer = 0
        ' This caps the count at what the buffer holds. Record k ends its price at byte
        ' 24+(k-1)*12, so a 48-byte buffer allows (48-24)\12+1 = 3 records. Buffers shorter than
        ' 24 bytes allow none.
        If ByteArr.Length >= 24 Then MaxRecs = (ByteArr.Length - 24) \ 12 + 1
        If NoRecs > MaxRecs Then NoRecs = MaxRecs
        For Var1 = 1 To NoRecs
            Var2 = GetNumberLE(ByteArr, 16 + ((Var1 - 1) * 12), 4)
            Indx = FindSeriesId(Var2)

            If Indx >= 0 Then
                MWArr(Indx).ClosePrice = GetNumberBothLE(ByteArr, 20 + ((Var1 - 1) * 12), 4)
            End If
        Next
    End Function

    ''' <summary>
    ''' Linear search of MWArr for a series id that returns the first matching index. Index 0 is
    ''' never examined, so a match can only be 1 or higher. It returns -1 when nothing matches.
    ''' </summary>
    Public Function FindSeriesId(ByVal PassSeriesId As Integer) As Integer
        Dim Var1 As Integer

        FindSeriesId = -1
        For Var1 = 1 To MWArr.GetLength(0) - 1
            If MWArr(Var1).SeriesId = PassSeriesId Then
                FindSeriesId = Var1
                Exit For
            End If
        Next Var1

    End Function

    ''' <summary>
    ''' Same search as FindSeriesId, run over MWDCArr. Index 0 is skipped and -1 means not found.
    ''' </summary>
    Public Function FindSeriesDCId(ByVal PassSeriesDCId As Integer) As Integer
        Dim Var1 As Integer

        FindSeriesDCId = -1
        For Var1 = 1 To MWDCArr.GetLength(0) - 1
            If MWDCArr(Var1).SeriesId = PassSeriesDCId Then
                FindSeriesDCId = Var1
                Exit For
            End If
        Next Var1

    End Function

    ''' <summary>
    ''' Finds the series, then looks up its product in ProdArr to return the tick size. The inner
    ''' loop does not stop early, so the last ProdArr entry with a matching ProdId wins. It returns
    ''' -1 when the series is missing or its product is not found.
    ''' </summary>
    Public Function FindTickSize(ByVal PassSeriesId As Integer) As Integer
        Dim Var1, Var2 As Integer
        FindTickSize = -1

        For Var1 = 1 To SeriesArr.GetLength(0) - 1
            If SeriesArr(Var1).SeriesId = PassSeriesId Then
                For Var2 = 1 To ProdArr.GetLength(0) - 1
                    If SeriesArr(Var1).ProdId = ProdArr(Var2).ProdId Then
                        FindTickSize = ProdArr(Var2).TickSize
                    End If
                Next
                ' The search stops at the first matching series even if no product matched, which
                ' leaves -1.
                Exit For
            End If
        Next Var1
    End Function

    ''' <summary>
    ''' Same two-step lookup as FindTickSize, but the series comes from SeriesDCArr. Products still
    ''' come from the shared ProdArr.
    ''' </summary>
    Public Function FindTickSizeDC(ByVal PassSeriesId As Integer) As Integer
        Dim Var1, Var2 As Integer
        FindTickSizeDC = -1

        For Var1 = 1 To SeriesDCArr.GetLength(0) - 1
            If SeriesDCArr(Var1).SeriesId = PassSeriesId Then
                For Var2 = 1 To ProdArr.GetLength(0) - 1
                    If SeriesDCArr(Var1).ProdId = ProdArr(Var2).ProdId Then
                        FindTickSizeDC = ProdArr(Var2).TickSize
                    End If
                Next
                Exit For
            End If
        Next Var1
    End Function

    ''' <summary>
    ''' Returns the tick size of the first ProdArr entry, from index 1 on, whose AssetCode equals
    ''' the argument exactly. It returns -1 if none does.
    ''' </summary>
    Public Function FindTickSizeByAssetCode(ByVal AssetCode As String) As Integer
        Dim Var1 As Integer

        FindTickSizeByAssetCode = -1

        For Var1 = 1 To ProdArr.GetLength(0) - 1
            If ProdArr(Var1).AssetCode = AssetCode Then
                FindTickSizeByAssetCode = ProdArr(Var1).TickSize
                Exit For
            End If
        Next

    End Function

#End Region

End Module
