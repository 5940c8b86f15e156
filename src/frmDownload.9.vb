' Fetches start-up data over MITAREN_MsgBridge and stores it in shared state: market picture depth
' for each near and far month series used in Init.SpreadSeriesArr, price bands for those series,
' and a pipe-delimited file of institutional trades. Each request is built with GetSendArr and
' dispatched with this form as the receiver. The reply is awaited by pumping DoEvents until Me.Tag
' changes from a Button placeholder to a byte array. DL_MarketPicture_New must run before
' DL_MWQuery, because it fills Init.BaseSeriesArr, which DL_MWQuery iterates. Progress shows by
' recolouring lblAsset and lblTrades yellow, then green, or red on failure.
Option Strict Off
Option Explicit On

Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Imports VB = Microsoft.VisualBasic
Imports System.Text

Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

#Region "Enum"
    ''' <summary>
    ''' Byte offsets in the institutional trade reply header. TradeCount 68 and TotSize 72 are the
    ''' same literals saveInstTradesCM passes to GetDLRows and starts reading from, and
    ''' PacketRepCount 5 matches its five records per packet.
    ''' </summary>
    Enum InstTradeCMFldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12

        MemberCode = 52
        TraderCode = 59

        TradeCount = 68
        TotSize = 72
        PacketRepCount = 5
    End Enum
    ''' <summary>
    ''' MsgType starts at 4 here, and at 0 in InstTradeCMFldReply, GroupFldReply and AdminFldReply,
    ''' so the later fields are shifted by 4 (MemberCode 56 here, 52 there). The count field sits at
    ''' 70 in every header except InstTradeCMFldReply, where it is at 68.
    ''' </summary>
    Enum AssetDetFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16

        MemberCode = 56
        TraderCode = 63

        AssetCount = 70
        TotSize = 72
        PacketRepCount = 22
    End Enum
    Enum AssetDetFldReplyDet
        AssetId = 0
        AssetClose = 4
        AppliedIMPerc = 8
        ORIMPerc = 12

        TotSize = 20
    End Enum
    Enum DynamicBBOFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63

        SeriesCount = 70
        TotSize = 72

        PacketRepCount = 4
    End Enum

    ''' <summary>
    ''' NoOfTrades at 48 is the last named field, yet TotSize is 100, so a detail record spans bytes
    ''' past the named fields.
    ''' </summary>
    Enum DynamicBBOReplyDet
        SeriesId = 0
        LTP = 4
        LTQ = 8
        HighPrice = 12
        LowPrice = 16
        OpenPrice = 20
        ClosePrice = 24
        RefPrice = 28
        BuyPrice = 32
        BuyQty = 36
        SellPrice = 40
        SellQty = 44
        NoOfTrades = 48
        TotSize = 100
    End Enum
    Enum ERectFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 10
    End Enum
    ''' <summary>
    ''' Field widths follow from the gaps between offsets: BuyClientCode 12 bytes (16 to 28),
    ''' SellClientCode 2 bytes (28 to 30), TimeStamp 8 bytes, and the four type and status flags one
    ''' byte each, ending at TotSize 42.
    ''' </summary>
    Enum ERectFldReplyDet
        Series = 0
        Quantity = 4
        Price = 8
        TradeId = 12
        BuyClientCode = 16
        SellClientCode = 28
        TimeStamp = 30
        BuyClienttype = 38
        SelClienttype = 39
        BuyStatus = 40
        SelStatus = 41

        TotSize = 42
    End Enum

    Enum GroupFldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12

        MemberCode = 52
        TraderCode = 59

        NoofRec = 70
        TotSize = 72

        PacketRepCount = 21
    End Enum
    Enum GroupFldReplyDet
        GroupId = 0
        TradeExpLow = 4
        TradeExpHigh = 8
        AdminFlag = 12
        TraderCode = 13
        TotSize = 20
    End Enum
    Enum AdminFldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12

        MemberCode = 52
        TraderCode = 59

        RowCount = 70
        TotSize = 72

        PacketRepCount = 36
    End Enum
    Enum AdminFldReplyDet
        ProdId = 0
        BuyQty = 4
        SellQty = 8
        TotSize = 12
    End Enum
#End Region

    ''' <summary>
    ''' Decodes five depth levels from a market picture reply into every spread whose near or far
    ''' leg is SeriesId, then into the market watch entry of the last matching leg. It returns True
    ''' in all cases, including when nothing matches.
    ''' </summary>
    Public Function ProcessMPReply(ByVal ReplyArr() As Byte, ByVal SeriesId As Integer) As Boolean
        ProcessMPReply = True

        Dim i As Integer
        Dim j As Integer
        Dim t0 As Integer
        Dim tmpmwidx As Integer = -1

        For i = 0 To Init.SpreadSeriesArr.Length - 1
            If Init.SpreadSeriesArr(i).NrMthSeriesId = SeriesId Then
                ' When several spreads share this series, each later match overwrites tmpmwidx, so
                ' only the last matching leg's MWArr index is updated below.
                tmpmwidx = Init.SpreadSeriesArr(i).NrMthSeriesIdx

                ' Depth starts at byte 188, and each level takes 20 bytes: bid price +0, bid
                ' quantity +4, offer price +8, offer quantity +12. Level 2 therefore starts at 188
                ' + 40 = 228.
                t0 = 188
                For j = 0 To 4
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).BidQty = GetNumber(ReplyArr, t0 + 4, 4)
                    ' Spread legs keep prices divided by 100, so a raw 12345 becomes 123.45. The
                    ' MWArr copy below keeps the raw value.
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).BidPrice = GetNumberBoth(ReplyArr, t0 + 0, 4) / 100
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).RemBidQty = 0

                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).OfferQty = GetNumber(ReplyArr, t0 + 12, 4)
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).OfferPrice = GetNumberBoth(ReplyArr, t0 + 8, 4) / 100
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).RemOfferQty = 0

                    t0 = t0 + 20
                Next

            End If

            If Init.SpreadSeriesArr(i).FrMthSeriesId = SeriesId Then
                tmpmwidx = Init.SpreadSeriesArr(i).FrMthSeriesIdx

                t0 = 188
                For j = 0 To 4
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).BidQty = GetNumber(ReplyArr, t0 + 4, 4)
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).BidPrice = GetNumberBoth(ReplyArr, t0 + 0, 4) / 100
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).RemBidQty = 0

                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).OfferQty = GetNumber(ReplyArr, t0 + 12, 4)
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).OfferPrice = GetNumberBoth(ReplyArr, t0 + 8, 4) / 100
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).RemOfferQty = 0

                    t0 = t0 + 20
                Next

            End If

        Next

        ' If no spread uses this series, MWArr is left untouched and the function still returns
        ' True.
        If tmpmwidx = -1 Then Exit Function
        t0 = 188

        For j = 0 To 4
            Init.MWArr(tmpmwidx).BBOArr(j).BuyQty = GetNumber(ReplyArr, t0 + 4, 4)
            Init.MWArr(tmpmwidx).BBOArr(j).BuyPrice = GetNumberBoth(ReplyArr, t0 + 0, 4)
            Init.MWArr(tmpmwidx).BBOArr(j).SellQty = GetNumber(ReplyArr, t0 + 12, 4)
            Init.MWArr(tmpmwidx).BBOArr(j).SellPrice = GetNumberBoth(ReplyArr, t0 + 8, 4)

            t0 = t0 + 20
        Next

    End Function

#Region "Download MP"

    Public Function DL_MarketPicture_New() As Boolean
        DL_MarketPicture_New = True

        Label10.Text = "Market Picture"
        lblAsset.Text = ""
        lblAsset.BackColor = System.Drawing.Color.WhiteSmoke
        lblAsset.Refresh()

        lblAsset.BackColor = System.Drawing.Color.Yellow
        lblAsset.Refresh()

        ' Rebuilt from scratch on each call, so repeated downloads do not accumulate stale ids.
        Init.BaseSeriesArr = New Integer() {}

        'Here calling MP for Spread Series also
        Dim i As Integer
        Dim j As Integer
        Dim bIsExists As Boolean

        ' Collects the distinct near-month ids, then the far-month ids, in order of first
        ' appearance. For spreads (A,B) and (A,C) the near pass gives [A] and the far pass gives
        ' [A,B,C].
        For i = 0 To Init.SpreadSeriesArr.Length - 1
            bIsExists = False
            For j = 0 To Init.BaseSeriesArr.Length - 1
                If Init.BaseSeriesArr(j) = Init.SpreadSeriesArr(i).NrMthSeriesId Then
                    bIsExists = True
                    Exit For
                End If
            Next
            If bIsExists = False Then
                ' ReDim with the current length as upper bound grows the array by one element, and
                ' the new last slot receives the id.
                ReDim Preserve Init.BaseSeriesArr(Init.BaseSeriesArr.Length)
                Init.BaseSeriesArr(Init.BaseSeriesArr.Length - 1) = Init.SpreadSeriesArr(i).NrMthSeriesId
            End If
        Next

        'FOR FAR MONTH
        For i = 0 To Init.SpreadSeriesArr.Length - 1
            bIsExists = False
            For j = 0 To Init.BaseSeriesArr.Length - 1
                If Init.BaseSeriesArr(j) = Init.SpreadSeriesArr(i).FrMthSeriesId Then
                    bIsExists = True
                    Exit For
                End If
            Next
            If bIsExists = False Then
                ReDim Preserve Init.BaseSeriesArr(Init.BaseSeriesArr.Length)
                Init.BaseSeriesArr(Init.BaseSeriesArr.Length - 1) = Init.SpreadSeriesArr(i).FrMthSeriesId
            End If
        Next

        ' A failed query marks the whole download False, but the remaining series are still
        ' queried.
        For j = 0 To Init.BaseSeriesArr.Length - 1
            If Not QueryMarketPicture_New(Init.BaseSeriesArr(j)) Then DL_MarketPicture_New = False
        Next


        ' Runs only after every base series is queried, so both legs of each spread hold fresh
        ' depth before ProcessSpreadArr uses them.
        For j = 0 To Init.SpreadSeriesArr.Length - 1
            Call ProcessSpreadArr(j)
        Next

        ' Turns green with the tick even when some query failed; only the return value reports
        ' that.
        lblAsset.BackColor = System.Drawing.Color.GreenYellow
        lblAsset.Text = TickSign
        lblAsset.Refresh()
    End Function

    Public Function QueryMarketPicture_New(ByVal SeriesId As Integer) As Boolean
        QueryMarketPicture_New = True

        Try
            Dim SendArr As Byte()
            Dim tmpArr As Byte()
            Dim l As Integer

            ' The request carries only the 4-byte series id at Init.cSendArrOffset.
            SendArr = GetSendArr(1452)

            tmpArr = GetInt2ByteArr(SeriesId)
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 0, 4)

            Me.Tag = New System.Windows.Forms.Button
            Dim ReplyArr As Byte()

            ' A return equal to the request length is the only case that waits for a reply. Any
            ' other value leaves the function returning True without decoding anything.
            l = MITAREN_MsgBridge.DispatchMsg(SendArr, 1452, 1552, Me, True, True)
            If (l = SendArr.Length) Then
                ' The reply arrives while DoEvents pumps messages. The loop exits once Tag holds a
                ' byte array, and that array is the reply, or when BBOTimer sets ExitFlag with no
                ' reply, which returns False. Tag starts as a Button so that the type test fails
                ' until then.
                ExitFlag = False
                Me.BBOTimer.Start()
                While Not (Me.Tag.GetType.IsArray) AndAlso Not ExitFlag
                    System.Windows.Forms.Application.DoEvents()
                End While
                Me.BBOTimer.Stop()
                If Not Me.Tag.GetType.IsArray Then
                    ' Removes the pending entry for reply code 1552, so a reply arriving after the
                    ' timeout is not routed to this form.
                    MITAREN_MsgBridge.RemoveMsgNode(1552)
                    Return False
                End If
                ReplyArr = Me.Tag
                Me.Tag = Nothing

                ' Any exception makes the function return False.
                ProcessMPReply_New(ReplyArr, SeriesId)
            End If
        Catch ex As Exception
            ' Covers failures while building, sending or decoding.
            QueryMarketPicture_New = False
        End Try
    End Function

    ''' <summary>
    ''' Same decoding as ProcessMPReply, so both must change together if the depth layout changes.
    ''' SpreadSeriesArr legs get prices divided by 100, and MWArr gets raw prices at the last
    ''' matching leg's index.
    ''' </summary>
    Public Function ProcessMPReply_New(ByVal ReplyArr() As Byte, ByVal SeriesId As Integer) As Boolean
        ProcessMPReply_New = True

        Dim i As Integer
        Dim j As Integer
        Dim t0 As Integer
        Dim tmpmwidx As Integer = -1

        For i = 0 To Init.SpreadSeriesArr.Length - 1
            If Init.SpreadSeriesArr(i).NrMthSeriesId = SeriesId Then
                tmpmwidx = Init.SpreadSeriesArr(i).NrMthSeriesIdx

                ' Levels sit at 188, 208, 228, 248 and 268, each with price/quantity pairs for bid
                ' at +0/+4 and offer at +8/+12.
                t0 = 188
                For j = 0 To 4
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).BidQty = GetNumber(ReplyArr, t0 + 4, 4)
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).BidPrice = GetNumberBoth(ReplyArr, t0 + 0, 4) / 100
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).RemBidQty = 0

                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).OfferQty = GetNumber(ReplyArr, t0 + 12, 4)
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).OfferPrice = GetNumberBoth(ReplyArr, t0 + 8, 4) / 100
                    Init.SpreadSeriesArr(i).NrMthSeriesArr(j).RemOfferQty = 0

                    t0 = t0 + 20
                Next

            End If

            If Init.SpreadSeriesArr(i).FrMthSeriesId = SeriesId Then
                tmpmwidx = Init.SpreadSeriesArr(i).FrMthSeriesIdx

                t0 = 188
                For j = 0 To 4
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).BidQty = GetNumber(ReplyArr, t0 + 4, 4)
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).BidPrice = GetNumberBoth(ReplyArr, t0 + 0, 4) / 100
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).RemBidQty = 0

                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).OfferQty = GetNumber(ReplyArr, t0 + 12, 4)
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).OfferPrice = GetNumberBoth(ReplyArr, t0 + 8, 4) / 100
                    Init.SpreadSeriesArr(i).FrMthSeriesArr(j).RemOfferQty = 0

                    t0 = t0 + 20
                Next

            End If

        Next

        ' Returns True without touching MWArr when SeriesId belongs to no spread.
        If tmpmwidx = -1 Then Exit Function
        t0 = 188

        For i = 0 To 4
            Init.MWArr(tmpmwidx).BBOArr(i).BuyQty = GetNumber(ReplyArr, t0 + 4, 4)
            Init.MWArr(tmpmwidx).BBOArr(i).BuyPrice = GetNumberBoth(ReplyArr, t0 + 0, 4)
            Init.MWArr(tmpmwidx).BBOArr(i).SellQty = GetNumber(ReplyArr, t0 + 12, 4)
            Init.MWArr(tmpmwidx).BBOArr(i).SellPrice = GetNumberBoth(ReplyArr, t0 + 8, 4)

            t0 = t0 + 20
        Next

    End Function

#End Region

    ''' <summary>
    ''' Requests price bands for each id collected in Init.BaseSeriesArr by DL_MarketPicture_New.
    ''' With an empty array, nothing is sent and the label still turns green.
    ''' </summary>
    Public Function DL_MWQuery() As Boolean
        DL_MWQuery = True

        Label10.Text = "Priceband Information "
        lblAsset.Text = ""
        lblAsset.BackColor = System.Drawing.Color.WhiteSmoke
        lblAsset.Refresh()

        lblAsset.BackColor = System.Drawing.Color.Yellow
        lblAsset.Refresh()

        Dim tmpSeriesId As Integer()

        Dim i As Integer
        For i = 0 To Init.BaseSeriesArr.Length - 1
            ' Six slots are allocated, but only index 0 is set, and MWQuery reads only index 0.
            ReDim tmpSeriesId(5)
            tmpSeriesId(0) = Init.BaseSeriesArr(i)
            If Not MWQuery(tmpSeriesId) Then DL_MWQuery = False
        Next


        lblAsset.BackColor = System.Drawing.Color.GreenYellow
        lblAsset.Text = TickSign
        lblAsset.Refresh()

    End Function

    ''' <summary>
    ''' Sends one price band request for tmpSeriesId(0) and stores the first record of the reply as
    ''' the near or far price band on matching spreads. While waiting, a UMSRoute for type 1605 is
    ''' registered with the bridge, and the Finally block removes it on every exit path.
    ''' </summary>
    Public Function MWQuery(ByVal tmpSeriesId() As Integer) As Boolean
        MWQuery = True

        Dim RecCount As Integer = 1
        UMSRouteObj = New UMSRoute
        CurrReq = 1553
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        Try
            Dim SendArr As Byte()
            Dim tmpArr As Byte()
            Dim l As Integer

            SendArr = GetSendArr(1453)

            tmpArr = GetInt2ByteArr(RecCount)
            ' Two-byte fields take the last two of the four bytes returned by GetInt2ByteArr. The
            ' record count is always 1 here.
            System.Array.Copy(tmpArr, 2, SendArr, Init.cSendArrOffset + 0, 2)

            tmpArr = GetInt2ByteArr(Init.cSrNo)
            System.Array.Copy(tmpArr, 2, SendArr, Init.cSendArrOffset + 2, 2)

            ' The same series id is written into all six 4-byte slots from offset 4 to 24.
            tmpArr = GetInt2ByteArr(tmpSeriesId(0))
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 4, 4)

            tmpArr = GetInt2ByteArr(tmpSeriesId(0))
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 8, 4)

            tmpArr = GetInt2ByteArr(tmpSeriesId(0))
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 12, 4)

            tmpArr = GetInt2ByteArr(tmpSeriesId(0))
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 16, 4)

            tmpArr = GetInt2ByteArr(tmpSeriesId(0))
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 20, 4)

            tmpArr = GetInt2ByteArr(tmpSeriesId(0))
            System.Array.Copy(tmpArr, 0, SendArr, Init.cSendArrOffset + 24, 4)

            ' The Button placeholder makes the IsArray test below fail until the reply handler
            ' stores a byte array in Tag.
            Me.Tag = New System.Windows.Forms.Button
            Dim ReplyArr As Byte()

            SocketRcvArr = New Byte() {}
            l = MITAREN_MsgBridge.DispatchMsg(SendArr, 1453, 1553, Me, False, True)
            If (l = SendArr.Length) Then
                ' No timer or ExitFlag ends this wait, so it continues until a byte array arrives
                ' in Tag.
                While Not (Me.Tag.GetType.IsArray)
                    System.Windows.Forms.Application.DoEvents()
                End While
                ReplyArr = Me.Tag
                Me.Tag = Nothing
                'To handle Fragmented reply
                MITAREN_MsgBridge.RemoveMsgNode(1553)
                MWReply(ReplyArr, tmpSeriesId)
            End If
            ' This assignment is overwritten on no later path. The node for reply code 1553 is
            ' removed a second time here, on both the waited and the unwaited path.
            ReplyArr = SocketRcvArr
            'To handle Fragmented reply
            MITAREN_MsgBridge.RemoveMsgNode(1553)
        Catch ex As Exception
            MWQuery = False
        Finally
            MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        End Try
    End Function

    ''' <summary>
    ''' Reads only record 0: the series id at byte 72 and the price band at 72 + 76 = 148. A raw
    ''' band of 5025 becomes 50.25. Every spread whose near or far id equals that series gets the
    ''' band, and the function always returns True.
    ''' </summary>
    Public Function MWReply(ByVal ReplyArr() As Byte, ByVal tmpSeriesId() As Integer) As Boolean
        MWReply = True
        Dim tmpmwidx As Integer = -1
        Dim t0 As Integer = 0
        Dim i As Integer
        Dim tmpSeriesIdAdd As Integer = 0
        Dim tmpPrice As Decimal = 0


        tmpSeriesIdAdd = GetNumber(ReplyArr, t0 + 72 + (0 * 76) + 0, 4)
        tmpPrice = (GetNumber(ReplyArr, t0 + 72 + (0 * 76) + 76, 4)) / 100

        For i = 0 To Init.SpreadSeriesArr.Length - 1
            If Init.SpreadSeriesArr(i).NrMthSeriesId = tmpSeriesIdAdd Then
                Init.SpreadSeriesArr(i).NrMthSeriesPriceband = tmpPrice
            End If
        Next


        For i = 0 To Init.SpreadSeriesArr.Length - 1
            If Init.SpreadSeriesArr(i).FrMthSeriesId = tmpSeriesIdAdd Then
                Init.SpreadSeriesArr(i).FrMthSeriesPriceband = tmpPrice
            End If
        Next

    End Function

    ''' <summary>
    ''' Downloads institutional trades and always rewrites the trades file unless the send itself
    ''' fails. A reply that UpdateFBStatus rejects, or an empty reply, writes an empty record set
    ''' instead.
    ''' </summary>
    Private Sub DL_InstTradesCM()
        Dim SendArr As Byte()
        Dim l As Integer
        Dim ReplyArr() As Byte
        Dim IsError As Boolean = True

        ' CurrReq and the UMSRoute for type 1605 are set before dispatch so that an error reply of
        ' that type can reach this form during the wait. The route is removed again after the
        ' wait.
        UMSRouteObj = New UMSRoute
        CurrReq = 1515
        UMSRouteObj.RegisterUMSType(1605) 'UMS Error Reply Type
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        lblTrades.BackColor = System.Drawing.Color.Yellow
        lblTrades.Refresh()

        SendArr = GetSendArr(1415)
        Me.Tag = New System.Windows.Forms.Button
        ' Cleared before dispatch, so after the loop an empty Init.SocketRcvArr means no reply
        ' data was collected.
        Init.SocketRcvArr = New Byte() {}
        l = MITAREN_MsgBridge.DispatchMsg(SendArr, 1415, 1515, Me, False, True)
        Dim rcvArr() As Byte
        If (l = SendArr.Length) Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Inst. Trades Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim IsFirstPacket As Boolean = False
            ' Loops until ExitFlag is set outside this method. Each array found in Tag is one
            ' fragment.
            While Not ExitFlag
                If (Me.Tag.GetType.IsArray) Then

                    rcvArr = Me.Tag

                    ' Resetting Tag to a Button lets the next fragment be detected as a new array
                    ' rather than reread.
                    Me.Tag = New System.Windows.Forms.Button
                    If IsFirstPacket = False Then
                        ReDim Preserve ReplyArr(rcvArr.GetLength(0) - 1)
                        System.Array.Copy(rcvArr, 0, ReplyArr, 0, rcvArr.GetLength(0))
                    Else
                        ' Grows ReplyArr by the fragment length and copies the fragment to the
                        ' tail. Fragments of 100 and 60 bytes give 160 bytes, with the second at
                        ' offset 100.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + rcvArr.GetLength(0) - 1)
                        System.Array.Copy(rcvArr, 0, ReplyArr, ReplyArr.GetLength(0) - rcvArr.GetLength(0), rcvArr.GetLength(0))
                    End If
                    IsFirstPacket = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' The data decoded from here on comes from Init.SocketRcvArr, not from the fragments
            ' joined above.
            ReplyArr = Init.SocketRcvArr
            ' IsError is True when reply bytes exist, and that is the case that gets decoded and
            ' saved.
            IsError = IIf(ReplyArr.Length = 0, False, True)
            'To handle Fragmented reply
            MITAREN_MsgBridge.RemoveMsgNode(1515)
            If (IsError = True) Then

                ' Only a reply that UpdateFBStatus reports as success is written out. A rejected
                ' reply turns the label red and writes an empty record set.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    If (IsError = True) Then

                        saveInstTradesCM(ReplyArr)
                    End If
                    lblTrades.BackColor = System.Drawing.Color.GreenYellow
                    lblTrades.Text = TickSign
                    lblTrades.Refresh()
                Else
                    lblTrades.BackColor = System.Drawing.Color.Red
                    lblTrades.Refresh()
                    ReDim ReplyArr(-1)
                    saveInstTradesCM(ReplyArr)
                End If
            Else
                ' An empty reply counts as a download with no trades: green tick and empty record
                ' set.
                lblTrades.BackColor = System.Drawing.Color.GreenYellow
                lblTrades.Text = TickSign
                lblTrades.Refresh()
                ReDim ReplyArr(-1)
                saveInstTradesCM(ReplyArr)
            End If

        Else
            ' A send length mismatch leaves the existing trades file unchanged.
            lblTrades.BackColor = System.Drawing.Color.Red
            lblTrades.Refresh()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Writes one pipe-delimited line per trade to Init.PathStr\Init.InstTradeCMFileName, replacing
    ''' any earlier content. The row count comes from GetDLRows at header offset 68.
    ''' </summary>
    Private Sub saveInstTradesCM(ByRef ReplyArr() As Byte)
        Dim i As Integer
        Dim tempStr As String

        Dim tempRowCnt As Integer
        tempRowCnt = GetDLRows(ReplyArr, 68)

        Dim offset As Integer
        offset = 72

        tempStr = ""
        ' Each record is 84 bytes, starting after the 72-byte header of its packet, with fields in
        ' the order of the trailing comments. Numeric fields are 4 bytes, and the text fields are
        ' decoded as UTF-8 and trimmed.
        For i = 1 To tempRowCnt
            tempStr = tempStr & GetNumber(ReplyArr, offset + 0, 4).ToString & "|"    'SeriesId
            tempStr = tempStr & GetNumber(ReplyArr, offset + 4, 4).ToString & "|"    'Quantity
            tempStr = tempStr & GetNumber(ReplyArr, offset + 8, 4).ToString & "|"    'Price
            tempStr = tempStr & GetNumberBoth(ReplyArr, offset + 12, 4).ToString & "|"    'TradeId
            tempStr = tempStr & GetNumber(ReplyArr, offset + 16, 4).ToString & "|"    'Conversion
            tempStr = tempStr & GetNumber(ReplyArr, offset + 20, 4).ToString & "|"    'Last Time Stamp
            tempStr = tempStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 24, 1)) & "|"   'Buy/Sell Ind. Type
            tempStr = tempStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 25, 1)) & "|"   'Trade Result Type
            tempStr = tempStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 26, 1)) & "|"    'Trade Type
            tempStr = tempStr & GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 27, 16)) & "|"    'Buy Broker
            tempStr = tempStr & GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 43, 7)) & "|"    'NSEMkt Buy Broker
            tempStr = tempStr & GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 50, 7)) & "|"    'OTCEI Buy Broker
            tempStr = tempStr & GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 57, 7)) & "|"    'CSE Buy Broker
            ' The 8-byte time at record offset 64 is formatted by GetTimeStr with False as its
            ' second argument.
            tempStr += GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 64, 8), False) + "|"         'Trade Time
            tempStr = tempStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, offset + 72, 12))    'Trade Id
            tempStr = tempStr & vbCrLf

            ' Five records fill a packet, and the next packet repeats the 72-byte header. After
            ' record 5 the offset moves to RepPacketSize + 72, and after record 10 to 2 *
            ' RepPacketSize + 72. Since i is a multiple of 5 here, i / 5 is exact.
            offset = offset + 84
            If (i Mod 5 = 0) Then
                offset = ((i / 5) * Init.RepPacketSize) + 72
            End If
        Next

        ' Passing False overwrites the file. With zero rows, the file is left empty.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & Init.InstTradeCMFileName, tempStr, False)
    End Sub

    ''' <summary>
    ''' Applies the clsCustColor palette. Caption labels use the Label colours, status labels use
    ''' the Download colours, and the reply text uses its own pair. It always returns True.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel1.BackColor = clsCustColor.ActionHeaderBar_BackColor
        Label28.ForeColor = clsCustColor.Label_ForeColor
        Label28.BackColor = clsCustColor.Label_BackColor
        lblMOD.ForeColor = clsCustColor.Label_Download_ForeColor
        lblMOD.BackColor = clsCustColor.Label_Download_BackColor
        PictureBox1.BackColor = clsCustColor.Download_PictureBox_BackColor
        lblHDFG.ForeColor = clsCustColor.Label_ForeColor
        lblHDFG.BackColor = clsCustColor.Label_BackColor
        lblPendOrdH_DC.ForeColor = clsCustColor.Label_ForeColor
        lblPendOrdH_DC.BackColor = clsCustColor.Label_BackColor
        Label1.ForeColor = clsCustColor.Label_ForeColor
        Label1.BackColor = clsCustColor.Label_BackColor
        Label2.ForeColor = clsCustColor.Label_ForeColor
        Label2.BackColor = clsCustColor.Label_BackColor
        Label8.ForeColor = clsCustColor.Label_ForeColor
        Label8.BackColor = clsCustColor.Label_BackColor
        Label7.ForeColor = clsCustColor.Label_ForeColor
        Label7.BackColor = clsCustColor.Label_BackColor
        Label6.ForeColor = clsCustColor.Label_ForeColor
        Label6.BackColor = clsCustColor.Label_BackColor
        Label3.ForeColor = clsCustColor.Label_ForeColor
        Label3.BackColor = clsCustColor.Label_BackColor

        lblTradesH_DC.ForeColor = clsCustColor.Label_ForeColor
        lblTradesH_DC.BackColor = clsCustColor.Label_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        Label11.ForeColor = clsCustColor.Label_ForeColor
        Label11.BackColor = clsCustColor.Label_BackColor

        Label9.ForeColor = clsCustColor.Label_ForeColor
        Label9.BackColor = clsCustColor.Label_BackColor

        Label15.ForeColor = clsCustColor.Label_ForeColor
        Label15.BackColor = clsCustColor.Label_BackColor

        Label16.ForeColor = clsCustColor.Label_ForeColor
        Label16.BackColor = clsCustColor.Label_BackColor

        lblBBOH_DC.ForeColor = clsCustColor.Label_ForeColor
        lblBBOH_DC.BackColor = clsCustColor.Label_BackColor
        Label4.ForeColor = clsCustColor.Label_ForeColor
        Label4.BackColor = clsCustColor.Label_BackColor
        Label12.ForeColor = clsCustColor.Label_ForeColor
        Label12.BackColor = clsCustColor.Label_BackColor
        Label10.ForeColor = clsCustColor.Label_ForeColor
        Label10.BackColor = clsCustColor.Label_BackColor

        ' These status labels are recoloured again during downloads. For example, lblTrades and
        ' lblAsset change to yellow, green or red as each step runs.
        lblPendOrd.ForeColor = clsCustColor.Label_Download_ForeColor
        lblPendOrd.BackColor = clsCustColor.Label_Download_BackColor
        lblPendOrd_DC.ForeColor = clsCustColor.Label_Download_ForeColor
        lblPendOrd_DC.BackColor = clsCustColor.Label_Download_BackColor
        lblPendInstOrd.ForeColor = clsCustColor.Label_Download_ForeColor
        lblPendInstOrd.BackColor = clsCustColor.Label_Download_BackColor

        lblPendSLOrd.ForeColor = clsCustColor.Label_Download_ForeColor
        lblPendSLOrd.BackColor = clsCustColor.Label_Download_BackColor
        lblRetOrd1.ForeColor = clsCustColor.Label_Download_ForeColor
        lblRetOrd1.BackColor = clsCustColor.Label_Download_BackColor
        lblRetInstOrd.ForeColor = clsCustColor.Label_Download_ForeColor
        lblRetInstOrd.BackColor = clsCustColor.Label_Download_BackColor
        lblRetSLOrd.ForeColor = clsCustColor.Label_Download_ForeColor
        lblRetSLOrd.BackColor = clsCustColor.Label_Download_BackColor
        lblTrades.ForeColor = clsCustColor.Label_Download_ForeColor
        lblTrades.BackColor = clsCustColor.Label_Download_BackColor
        lblTrades_DC.ForeColor = clsCustColor.Label_Download_ForeColor
        lblTrades_DC.BackColor = clsCustColor.Label_Download_BackColor
        lblErrRect.ForeColor = clsCustColor.Label_Download_ForeColor
        lblErrRect.BackColor = clsCustColor.Label_Download_BackColor
        lblAdminSett.ForeColor = clsCustColor.Label_Download_ForeColor
        lblAdminSett.BackColor = clsCustColor.Label_Download_BackColor
        lblNews.ForeColor = clsCustColor.Label_Download_ForeColor
        lblNews.BackColor = clsCustColor.Label_Download_BackColor
        lblGroups.ForeColor = clsCustColor.Label_Download_ForeColor
        lblGroups.BackColor = clsCustColor.Label_Download_BackColor
        lblBBO.ForeColor = clsCustColor.Label_Download_ForeColor
        lblBBO.BackColor = clsCustColor.Label_Download_BackColor
        lblBBO_DC.ForeColor = clsCustColor.Label_Download_ForeColor
        lblBBO_DC.BackColor = clsCustColor.Label_Download_BackColor
        lblSSD.ForeColor = clsCustColor.Label_Download_ForeColor
        lblSSD.BackColor = clsCustColor.Label_Download_BackColor
        lblSpot.ForeColor = clsCustColor.Label_Download_ForeColor
        lblSpot.BackColor = clsCustColor.Label_Download_BackColor
        lblAsset.ForeColor = clsCustColor.Label_Download_ForeColor
        lblAsset.BackColor = clsCustColor.Label_Download_BackColor
        btnContinue.ForeColor = clsCustColor.DownloadButton_ForeColor
        btnContinue.BackColor = clsCustColor.DownloadButton_BackColor

        'Reply Text Color Change
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Return True
    End Function

End Class
