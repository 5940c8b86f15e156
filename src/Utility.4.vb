' Matches stored spread orders against the in-memory spread order book for a series that has just
' changed, and on a match sends the two leg orders through the message bridge. MatchSpreadOrder
' reads eligible SpreadOrders rows oldest first and looks for a fillable quantity in the spread
' depth. It then prices each leg from the near and far month depth, checks both prices with the
' price bend test, builds and dispatches a buy leg and a sell leg, logs them, and fills the
' caller's OrdDet. The row is then flagged under process so the query skips it until
' UpdateOrderData lowers RemQty and clears the flag. Both functions share the open connection Cn;
' matching also reads SpreadSeriesArr and the global gOrdMsgTag.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Net.Sockets

Partial Module Utility

#Region "Spread Order"

#Region "Spread Order Functions"

    '************************************************************************************************
    'Routine Name   -   MatchSpreadOrder
    'Purpose        -   This function will try to find the matching spread order
    '                   If a matching spread order is found, then the corresponding 
    '                   buy order and sell order will sent immediately.             
    'Date           -   21/09/2015
    '************************************************************************************************
    Public Function MatchSpreadOrder(ByVal BaseSeriesId As Integer, ByRef OrdDet As compSpreadMon.structSpreadOrd) As Boolean

        ' The result stays True whether or not a match is found and orders are sent; it becomes
        ' False only when an exception reaches the Catch, so callers cannot tell "no match" from
        ' "sent" by the return value alone.
        MatchSpreadOrder = True
        Dim iSeriesId As Integer                                                'Spread Series Index
        Dim spSOQuery As String                                                 'Spread Order Query
        Dim spSOCommand As OleDb.OleDbCommand                                   'Spread Order Command
        Dim spSOAdapter As OleDb.OleDbDataAdapter                               'Spread Order Adapter
        Dim spSOTable As New DataTable                                          'Spread Order Table        
        Dim iSpOrdIndex As Integer                                              'Spread Order Index
        Dim dMOrdBSPrice As Decimal                                             'Outstanding Spread Order Buy/Sell Price
        Dim iMOrdBSQty As Integer                                               'Outstanding Spread Order Buy/Sell Quantity
        Dim sOSOrdType As String                                                'Outstanding Spread Order Buy/Sell Series Order Type
        Dim iSOSellLimit As Integer                                             'No of stack levels to check
        Dim dMSellPrice As Decimal                                              'Matching Sell Price
        Dim iMSellQty As Integer                                                'Matching Sell Quantity
        Dim iCumQty As Integer                                                  'Cumulative Market Depth Quantity
        Dim iBuySeriesId As Integer                                             'Buy Leg Series Id
        Dim dBuyPrice As Decimal                                                'Buy Leg Price
        Dim iSellSeriesId As Integer                                            'Sell Leg Series Id
        Dim dSellPrice As Decimal                                               'Sell Leg Price

        Dim bTempArr(68) As Byte                                                'Send Command Array
        Dim bTempClientCode() As Byte
        Dim iOrgPrice As Integer                                                'Order Price in paise
        Dim iRetMsgBridge As Integer                                            'TCP/IP API Message Bridge
        Dim bNrMthInBend As Boolean                                             'Near Month Price within Price Bend
        Dim bFrMthInBend As Boolean                                             'Far Month Price within Price Bend
        Try

            '******************************************* Spread Order Start *************************************************************    

            spSOQuery = "SELECT * FROM SpreadOrders WHERE ( NrMthSeriesId=" + BaseSeriesId.ToString()
            ' BaseSeriesId may be either leg, so a price change in the near or the far month both
            ' bring a spread order up for matching. UnderProcessFlag rows are left out so that an
            ' order already sent is not sent again before its acknowledgement clears the flag.
            spSOQuery = spSOQuery + " OR FrMthSeriesId=" + BaseSeriesId.ToString() _
                + " ) AND RemQty > 0 AND (NOT UnderProcessFlag) "

            '***************************** SELDAREX 1.0.9 ***************************************
            spSOQuery = spSOQuery + " AND TraderCode=? AND MemberCode=?"
            '***************************** SELDAREX 1.0.9 ***************************************

            '**************** SELDAREX 1.0.4 *******************
            spSOQuery = spSOQuery + " AND NOT DelFlag "
            ' Oldest orders come first, and the loop below sends at most one match per call, so
            ' time priority decides which order is filled.
            spSOQuery = spSOQuery + " ORDER BY OrdDateTime"
            '**************** SELDAREX 1.0.4 *******************

            spSOCommand = New OleDb.OleDbCommand(spSOQuery, Cn)
            ' OleDb binds "?" placeholders by position, not by name, so these two AddWithValue
            ' calls must stay in the same order as TraderCode=? and MemberCode=? in the query. The
            ' & "" turns a Nothing code into an empty string.
            spSOCommand.Parameters.AddWithValue("@TraderCode", TraderCd & "")
            spSOCommand.Parameters.AddWithValue("@MemberCode", MemberCd & "")
            spSOTable.Clear()
            spSOAdapter = New OleDb.OleDbDataAdapter(spSOCommand)
            spSOAdapter.Fill(spSOTable)


            With spSOTable
                If .Rows.Count > 0 Then
                    ' Each candidate row is tried in turn; the first row that finds a quantity and
                    ' passes the price bend check is sent, and the loop then ends.
                    For iSpOrdIndex = 0 To .Rows.Count - 1
                        '************************************** Spread Matching Qty *********************************************************

                        iSeriesId = GetSpreadSeriesIndex(Convert.ToInt32(.Rows(iSpOrdIndex)("SpreadSeriesId")))
                        dMOrdBSPrice = .Rows(iSpOrdIndex)("Price")
                        iMOrdBSQty = .Rows(iSpOrdIndex)("RemQty")
                        ' BadlaType "S" marks a sell spread order, which is matched against the S
                        ' side of the spread depth; any other value takes the buy path.
                        sOSOrdType = .Rows(iSpOrdIndex)("BadlaType")

                        ' These are reset for each row, so a quantity from an earlier row cannot
                        ' leak into this row's match test.
                        dMSellPrice = 0
                        iMSellQty = 0
                        If sOSOrdType = "S" Then                            'Spread Order Sell                        
                            'Outstanding Order is Sell. So Check with Buy
                            For iSOSellLimit = 0 To 4
                                ' A level qualifies when its rounded average is at or above the
                                ' order price, or when the order price is 0, which accepts any
                                ' price, and the level has quantity. Levels replace the quantity
                                ' rather than add to it. Example: order 5.00 for 25, with levels
                                ' 5.25 x 10 and 5.10 x 40; level 0 qualifies but 10 < 25, so the
                                ' loop moves on, and level 1 gives 40, which is clamped to 25.
                                If ((Math.Round(SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).SAvgPrice, 2) >= dMOrdBSPrice _
                                    Or dMOrdBSPrice = 0) _
                                    And SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).SQty > 0) Then       'Sell Order Price is Higher than Buy
                                    dMSellPrice = Math.Round(SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).SAvgPrice, 2)
                                    iMSellQty = SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).SQty
                                    ' When a level holds less than the remaining quantity, the
                                    ' loop goes on to the next level. If no deeper level
                                    ' qualifies, the last qualifying level's price and quantity
                                    ' are kept as a partial match.
                                    If iMSellQty < iMOrdBSQty Then
                                        Continue For
                                    Else
                                        iMSellQty = iMOrdBSQty
                                        Exit For
                                    End If
                                Else
                                    ' The first level that fails the price or quantity test stops
                                    ' the scan, because deeper levels of the book will not be
                                    ' better priced.
                                    Exit For
                                End If
                            Next
                        Else                                                'Spread Order Buy
                            'Outstanding Order is Buy. So Check with Sell
                            For iSOSellLimit = 0 To 4
                                ' This mirrors the sell side: a buy spread order accepts B levels
                                ' whose rounded average is at or below its price, or any level
                                ' when its price is 0.
                                If ((Math.Round(SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).BAvgPrice, 2) <= dMOrdBSPrice _
                                    Or dMOrdBSPrice = 0) _
                                    And SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).BQty > 0) Then       'Buy Order Price is Lessthan than Sell
                                    dMSellPrice = Math.Round(SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).BAvgPrice, 2)
                                    iMSellQty = SpreadSeriesArr(iSeriesId).SpreadPriceArr(iSOSellLimit).BQty
                                    If iMSellQty < iMOrdBSQty Then
                                        Continue For
                                    Else
                                        iMSellQty = iMOrdBSQty
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If
                            Next
                        End If

                        '************************************** Spread Matching Qty *********************************************************

                        If iMSellQty > 0 Then                               '************************** Found Matching Price *******************************

                            '************************** Leg Prices from Market Depth ********************************
                            If sOSOrdType = "S" Then                         'Sell Outstanding Order
                                ' A sell spread order buys the near month and sells the far month.
                                iBuySeriesId = SpreadSeriesArr(iSeriesId).NrMthSeriesId
                                iSellSeriesId = SpreadSeriesArr(iSeriesId).FrMthSeriesId

                                iCumQty = 0
                                ' Depth quantities are added level by level until they cover the
                                ' matched quantity, and the price of the last level reached is
                                ' kept. Example: matched 30 against offers of 10 @ 100, 15 @ 100.5
                                ' and 20 @ 101 gives totals of 10, 25 and 45, so the price is 101.
                                ' If the depth is too thin, the deepest level's price is used.
                                ' This side scans six levels.
                                For iSOSellLimit = 0 To 5
                                    iCumQty = iCumQty + SpreadSeriesArr(iSeriesId).NrMthSeriesArr(iSOSellLimit).OfferQty
                                    dBuyPrice = SpreadSeriesArr(iSeriesId).NrMthSeriesArr(iSOSellLimit).OfferPrice
                                    If iCumQty >= iMSellQty Then
                                        Exit For
                                    End If
                                Next

                                iCumQty = 0
                                For iSOSellLimit = 0 To 5
                                    iCumQty = iCumQty + SpreadSeriesArr(iSeriesId).FrMthSeriesArr(iSOSellLimit).BidQty
                                    dSellPrice = SpreadSeriesArr(iSeriesId).FrMthSeriesArr(iSOSellLimit).BidPrice
                                    If iCumQty >= iMSellQty Then
                                        Exit For
                                    End If
                                Next
                            Else                                            'Buy Outstanding Order
                                ' A buy spread order sells the near month and buys the far month,
                                ' the reverse of the sell case. Its depth scans cover five levels.
                                iSellSeriesId = SpreadSeriesArr(iSeriesId).NrMthSeriesId
                                iBuySeriesId = SpreadSeriesArr(iSeriesId).FrMthSeriesId

                                iCumQty = 0
                                For iSOSellLimit = 0 To 4
                                    iCumQty = iCumQty + SpreadSeriesArr(iSeriesId).NrMthSeriesArr(iSOSellLimit).BidQty
                                    dSellPrice = SpreadSeriesArr(iSeriesId).NrMthSeriesArr(iSOSellLimit).BidPrice
                                    If iCumQty >= iMSellQty Then
                                        Exit For
                                    End If
                                Next

                                iCumQty = 0
                                For iSOSellLimit = 0 To 4
                                    iCumQty = iCumQty + SpreadSeriesArr(iSeriesId).FrMthSeriesArr(iSOSellLimit).OfferQty
                                    dBuyPrice = SpreadSeriesArr(iSeriesId).FrMthSeriesArr(iSOSellLimit).OfferPrice
                                    If iCumQty >= iMSellQty Then
                                        Exit For
                                    End If
                                Next
                            End If

                            '************************** Price Bend Check ********************************************
                            If sOSOrdType = "S" Then
                                ' The Boolean selects the leg: True tests the near month price and
                                ' False the far month price. Which of dBuyPrice and dSellPrice
                                ' belongs to which month depends on the spread side chosen above.
                                bNrMthInBend = IsPrice_Within_Pricebend(iSeriesId, dBuyPrice, True)
                                bFrMthInBend = IsPrice_Within_Pricebend(iSeriesId, dSellPrice, False)
                            Else
                                bNrMthInBend = IsPrice_Within_Pricebend(iSeriesId, dSellPrice, True)
                                bFrMthInBend = IsPrice_Within_Pricebend(iSeriesId, dBuyPrice, False)
                            End If

                            ' Both legs must be inside the price bend, or nothing is sent and the
                            ' loop goes on to the next spread order.
                            If bNrMthInBend And bFrMthInBend Then

                                '************************** Build Buy Leg Order ***************************************** 
                                bTempArr = GetSendArr(1201)
                                OrdDet.SQFInfo.MsgTag = cMsgTag
                                ' Payload layout after cSendArrOffset: series id (4 bytes),
                                ' quantity (4), price in paise (4), quantity again (4), disclosed
                                ' quantity (2), minimum fill (2), 16 spaces, client code (12),
                                ' "GFD" (3), then single-byte flags at 51 to 56.
                                Array.Copy(GetInt2ByteArr(iBuySeriesId), 0, bTempArr, cSendArrOffset + 0, 4)
                                Array.Copy(GetInt2ByteArr(iMSellQty), 0, bTempArr, cSendArrOffset + 4, 4)
                                ' The price goes from rupees to integer paise; Convert.ToInt32
                                ' rounds a Decimal to the nearest whole number, ties to even.
                                ' Example: 101.25 becomes 10125.
                                iOrgPrice = Convert.ToInt32(dBuyPrice * 100)
                                Array.Copy(GetInt2ByteArr(Convert.ToInt32(iOrgPrice)), 0, bTempArr, cSendArrOffset + 8, 4)
                                Array.Copy(GetInt2ByteArr(iMSellQty), 0, bTempArr, cSendArrOffset + 12, 4)
                                Array.Copy(GetShort2ByteArr(0), 0, bTempArr, cSendArrOffset + 16, 2) 'Disclosed Quantity
                                Array.Copy(GetShort2ByteArr(1), 0, bTempArr, cSendArrOffset + 18, 2) 'Minimum Fill
                                Array.Copy(System.Text.Encoding.UTF8.GetBytes(Space(16)), 0, bTempArr, cSendArrOffset + 20, 16)
                                ' Own-account orders send "own" padded with 9 null characters to
                                ' 12 bytes. Other clients send the trimmed code padded with nulls
                                ' to 12. A code longer than 12 characters gives Space a negative
                                ' count, which raises an exception that the Catch turns into
                                ' False.
                                If Trim(spSOTable.Rows(iSpOrdIndex)("ClientType")) = "O" Then
                                    bTempClientCode = System.Text.Encoding.UTF8.GetBytes("own" + Space(9).Replace(" ", vbNullChar))
                                Else
                                    bTempClientCode = System.Text.Encoding.UTF8.GetBytes(Trim(spSOTable.Rows(iSpOrdIndex)("ClientCode")) + Space(12 - Trim(spSOTable.Rows(iSpOrdIndex)("ClientCode")).Length).Replace(" ", vbNullChar))
                                End If

                                Array.Copy(bTempClientCode, 0, bTempArr, cSendArrOffset + 36, 12)
                                Array.Copy(System.Text.Encoding.UTF8.GetBytes("GFD"), 0, bTempArr, cSendArrOffset + 48, 3)
                                'Account type
                                bTempArr(cSendArrOffset + 51) = 0
                                ' Byte 52 carries the first character of the trimmed ClientType;
                                ' byte 54 is B for this buy leg and S for the sell leg below.
                                bTempArr(cSendArrOffset + 52) = Asc(Trim(spSOTable.Rows(iSpOrdIndex)("ClientType")))
                                '***** Position type
                                bTempArr(cSendArrOffset + 53) = Asc("P")
                                bTempArr(cSendArrOffset + 54) = Asc("B")
                                bTempArr(cSendArrOffset + 55) = Asc("N")
                                bTempArr(cSendArrOffset + 56) = Asc("N")

                                ' The leg is sent to the bridge with message codes 1201 and 1301.
                                iRetMsgBridge = NIML_MsgBridge.DispatchMsg(bTempArr, 1201, 1301, Nothing, True, True)

                                ' The group id must be fetched before either AddtoOrderLog call,
                                ' because both legs are logged under it.
                                OrdDet.GroupId = GetLastGroup(.Rows(iSpOrdIndex)("TranId"))
                                Debug.Print("Buy Leg: " & gOrdMsgTag.ToString)
                                ' The buy leg is the near month for a sell spread order and the
                                ' far month for a buy spread order. OrdDet keeps the price in
                                ' paise, while AddtoOrderLog gets the rupee price.
                                If sOSOrdType = "S" Then
                                    OrdDet.NrMth.MsgTag = gOrdMsgTag
                                    OrdDet.NrMth.Price = iOrgPrice
                                    OrdDet.NrMth.OrdType = "B"
                                    ' gOrdMsgTag is read after each dispatch and stored per leg.
                                    ' Because the same global is read again after the sell leg,
                                    ' each leg's value must be copied here before the next
                                    ' dispatch.
                                    OrdDet.NrMth.TranId = AddtoOrderLog(.Rows(iSpOrdIndex)("TranId"), 1, iBuySeriesId, True, iMSellQty, dBuyPrice, OrdDet.GroupId)
                                Else
                                    OrdDet.FrMth.MsgTag = gOrdMsgTag
                                    OrdDet.FrMth.Price = iOrgPrice
                                    OrdDet.FrMth.OrdType = "B"
                                    OrdDet.FrMth.TranId = AddtoOrderLog(.Rows(iSpOrdIndex)("TranId"), 1, iBuySeriesId, True, iMSellQty, dBuyPrice, OrdDet.GroupId)
                                End If

                                '************************* Put delay of 10 milli second *********************************
                                System.Threading.Thread.Sleep(10)

                                ' From here the buy leg's fields are rebuilt for the sell leg with
                                ' the sell series and sell price. An exception raised from this
                                ' point on leaves only the buy leg sent and the row not flagged
                                ' under process.
                                iOrgPrice = 0
                                '************************** Build Sell Leg Order ***************************************** 
                                bTempArr = GetSendArr(1201)
                                OrdDet.SQFInfo.MsgTag = cMsgTag
                                Array.Copy(GetInt2ByteArr(iSellSeriesId), 0, bTempArr, cSendArrOffset + 0, 4)
                                Array.Copy(GetInt2ByteArr(iMSellQty), 0, bTempArr, cSendArrOffset + 4, 4)
                                iOrgPrice = Convert.ToInt32(dSellPrice * 100)
                                Array.Copy(GetInt2ByteArr(Convert.ToInt32(iOrgPrice)), 0, bTempArr, cSendArrOffset + 8, 4)
                                Array.Copy(GetInt2ByteArr(iMSellQty), 0, bTempArr, cSendArrOffset + 12, 4)
                                Array.Copy(GetShort2ByteArr(0), 0, bTempArr, cSendArrOffset + 16, 2) 'Disclosed Quantity
                                Array.Copy(GetShort2ByteArr(1), 0, bTempArr, cSendArrOffset + 18, 2) 'Minimum Fill
                                Array.Copy(System.Text.Encoding.UTF8.GetBytes(Space(16)), 0, bTempArr, cSendArrOffset + 20, 16)
                                If Trim(spSOTable.Rows(iSpOrdIndex)("ClientType")) = "O" Then
                                    bTempClientCode = System.Text.Encoding.UTF8.GetBytes("own" + Space(9).Replace(" ", vbNullChar))
                                Else
                                    bTempClientCode = System.Text.Encoding.UTF8.GetBytes(Trim(spSOTable.Rows(iSpOrdIndex)("ClientCode")) + Space(12 - Trim(spSOTable.Rows(iSpOrdIndex)("ClientCode")).Length).Replace(" ", vbNullChar))
                                End If

                                Array.Copy(bTempClientCode, 0, bTempArr, cSendArrOffset + 36, 12)
                                Array.Copy(System.Text.Encoding.UTF8.GetBytes("GFD"), 0, bTempArr, cSendArrOffset + 48, 3)
                                'Account type
                                bTempArr(cSendArrOffset + 51) = 0
                                bTempArr(cSendArrOffset + 52) = Asc(Trim(spSOTable.Rows(iSpOrdIndex)("ClientType")))
                                '***** Position type
                                bTempArr(cSendArrOffset + 53) = Asc("P")
                                bTempArr(cSendArrOffset + 54) = Asc("S")
                                bTempArr(cSendArrOffset + 55) = Asc("N")
                                bTempArr(cSendArrOffset + 56) = Asc("N")

                                iRetMsgBridge = NIML_MsgBridge.DispatchMsg(bTempArr, 1201, 1301, Nothing, True, True)

                                ' This leg's tag is the gOrdMsgTag value read after the second
                                ' dispatch.
                                Debug.Print("Sell Leg: " & gOrdMsgTag.ToString)

                                ' The sell leg is the far month for a sell spread order and the
                                ' near month for a buy spread order, the opposite of the buy leg's
                                ' month.
                                If sOSOrdType = "S" Then
                                    OrdDet.FrMth.MsgTag = gOrdMsgTag
                                    OrdDet.FrMth.Price = iOrgPrice
                                    OrdDet.FrMth.OrdType = "S"
                                    OrdDet.FrMth.TranId = AddtoOrderLog(.Rows(iSpOrdIndex)("TranId"), 1, iSellSeriesId, False, iMSellQty, dSellPrice, OrdDet.GroupId)
                                Else
                                    OrdDet.NrMth.MsgTag = gOrdMsgTag
                                    OrdDet.NrMth.Price = iOrgPrice
                                    OrdDet.NrMth.OrdType = "S"
                                    OrdDet.NrMth.TranId = AddtoOrderLog(.Rows(iSpOrdIndex)("TranId"), 1, iSellSeriesId, False, iMSellQty, dSellPrice, OrdDet.GroupId)
                                End If

                                OrdDet.TranId = .Rows(iSpOrdIndex)("TranId")
                                OrdDet.OrdType = .Rows(iSpOrdIndex)("OrdType")
                                OrdDet.SpreadSeriesId = .Rows(iSpOrdIndex)("SpreadSeriesId")
                                OrdDet.SpreadType = .Rows(iSpOrdIndex)("BadlaType")
                                ' OrdDet.Qty holds the row's full remaining quantity, not the
                                ' matched quantity that was sent on each leg.
                                OrdDet.Qty = .Rows(iSpOrdIndex)("RemQty")
                                OrdDet.ProcessedFlag = False
                                OrdDet.NrMth.SeriesId = .Rows(iSpOrdIndex)("NrMthSeriesId")
                                OrdDet.NrMth.OrderId = ""
                                ' Both legs start with no exchange order id, a RepCode of -1 and
                                ' zero traded quantity until acknowledgements arrive.
                                OrdDet.NrMth.RepCode = -1
                                OrdDet.NrMth.TradQty = 0
                                OrdDet.FrMth.SeriesId = .Rows(iSpOrdIndex)("FrMthSeriesId")
                                OrdDet.FrMth.OrderId = ""
                                OrdDet.FrMth.RepCode = -1
                                OrdDet.FrMth.TradQty = 0
                                OrdDet.ClientType = Trim(spSOTable.Rows(iSpOrdIndex)("ClientType"))
                                If Trim(spSOTable.Rows(iSpOrdIndex)("ClientType")) = "O" Then
                                    OrdDet.ClientCode = "own" + Space(9).Replace(" ", vbNullChar)
                                Else
                                    ' OrdDet.ClientCode pads a client code with spaces, while the
                                    ' bytes sent above pad it with null characters.
                                    OrdDet.ClientCode = Trim(spSOTable.Rows(iSpOrdIndex)("ClientCode")) + Space(12 - Trim(spSOTable.Rows(iSpOrdIndex)("ClientCode")).Length)
                                End If

                                OrdDet.SQFFlag = False

                                '****************************************** No need of Updating Qty because Exchange will acknowledge **********************************************

                                UpdateUnderProcessFlag(.Rows(iSpOrdIndex)("TranId"), True)

                                ' The row was flagged under process just above, so later queries
                                ' skip it. Leaving the loop here limits each call to one matched
                                ' spread order.
                                Exit For
                            End If
                        End If
                    Next
                End If
            End With

        Catch ex As Exception
            ' Any failure, including a failed query, a depth index out of range, or a string too
            ' long for the client code, ends matching for this call and returns False.
            MatchSpreadOrder = False
        End Try

    End Function

    ''' <summary>
    ''' Reduces a spread order's remaining quantity by Qty and clears its under-process flag in one
    ''' update, making it eligible for matching again. Returns False if the update fails. A Qty of 0
    ''' only clears the flag.
    ''' </summary>
    Public Function UpdateOrderData(ByVal TranId As Long, ByVal Qty As Integer) As Boolean

        Dim spCancelQuery As String                  'Cancel Query
        Dim bRetValue As Boolean                                    'Return Value
        Dim spCancelCommand As OleDb.OleDbCommand                   'Cancel Command

        ' RemQty is decreased by Qty; a Qty of 0 only clears the flag, and a negative Qty would
        ' raise RemQty. Both values are numeric, so the concatenation produces plain numeric
        ' literals.
        spCancelQuery = "UPDATE SpreadOrders SET RemQty = RemQty - " & Qty & _
            ", UnderProcessFlag=False WHERE TranId=" & TranId

        spCancelCommand = New OleDb.OleDbCommand(spCancelQuery, Cn)

        Try
            ' ExecuteNonQuery needs Cn to be open. Its row count is not checked, so a TranId that
            ' matches no row still returns True.
            spCancelCommand.ExecuteNonQuery()
            bRetValue = True
        Catch ex As Exception
            ' Any database error returns False; the row then keeps its UnderProcessFlag and stays
            ' out of matching.
            bRetValue = False
        End Try

        Return bRetValue                                        'Return Retval
    End Function


#End Region

#End Region

End Module
