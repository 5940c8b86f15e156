Public Class frmQuerySet

    ''' <summary>
    ''' Byte offsets of the fields in the 72-byte header that opens every trade reply packet.
    ''' TotSize is the header length, and PacketRepCount, unlike the other members, is a count
    ''' rather than an offset: the most records one packet carries, the same 6 that FillTradeQuery
    ''' uses when it steps from one packet's records to the next.
    ''' </summary>
    Enum TradeFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        ''' <summary>
        ''' RepText begins at 16 and runs up to MemberCode at 56, so it spans 40 bytes; in these
        ''' layouts a field's width follows from the gap to the next offset.
        ''' </summary>
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        ''' <summary>
        ''' The record count occupies the two bytes at 70 and 71, ending exactly where TotSize says
        ''' the header stops.
        ''' </summary>
        TradeCount = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 68-byte trade record, counted from the record's own start; FillTradeQuery
    ''' adds each one to its running Start. Six such records after a 72-byte header make the
    ''' 480-byte full packet that the parser divides by.
    ''' </summary>
    Enum TradeFldReplyDet
        SeriresId = 0
        TradeId = 4
        Quantity = 8
        Price = 12
        ReasonId = 16
        ''' <summary>
        ''' TransactionId spans 20 to 36, the 16 bytes the fill decodes as text.
        ''' </summary>
        TransactionId = 20
        ''' <summary>
        ''' The two 8-byte time fields at 36 and 44 are handed to GetTimeStr as text, not read as
        ''' numbers.
        ''' </summary>
        TimeStamp = 36
        OrderTimeStamp = 44
        ''' <summary>
        ''' ClientCode takes 12 bytes, 52 to 64, leaving the four single-byte flags at 64 to 67
        ''' before the record ends at 68.
        ''' </summary>
        ClientCode = 52
        ClientType = 64
        ByeSellFlag = 65
        TransactType = 66
        Status = 67
        TotSize = 68
    End Enum

    ''' <summary>
    ''' Header offsets for the pending order reply, the same 72-byte shape as the trade header with
    ''' OrderCount at 70. Six 62-byte records fill a packet: 72 + 6 × 62 = 444, the packet size
    ''' FillPendOrdQuery divides by.
    ''' </summary>
    Enum PendOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        OrderCount = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 62-byte pending order record. NoOfDays is the 2-byte field at 16,
    ''' followed by two one-byte flags at 18 and 19, so OrderId starts at 20 and runs 16 bytes up to
    ''' Duration at 36.
    ''' </summary>
    Enum PendOrdFldReplyDet
        SeriesId = 0
        OrgOrdQty = 4
        PendQuantity = 8
        Price = 12
        NoOfDays = 16
        ByeSellFlag = 18
        TransactType = 19
        OrderId = 20
        Duration = 36
        ClientCode = 40
        ClientType = 52
        RRFlag = 53
        ''' <summary>
        ''' The 8-byte TimeStamp at 54 ends at 62, exactly TotSize, so nothing trails the last
        ''' field.
        ''' </summary>
        TimeStamp = 54
        TotSize = 62
    End Enum

    ''' <summary>
    ''' Header offsets for the returned order reply; with 65-byte records and six per packet, a full
    ''' packet is 72 + 6 × 65 = 462 bytes.
    ''' </summary>
    Enum RetOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        OrderCount = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 65-byte returned order record. NoOfDays here is 2 bytes at 20, and the
    ''' three single-byte flags at 22 to 24 put OrderId at the odd offset 25, running 16 bytes to
    ''' Duration at 41.
    ''' </summary>
    Enum RetOrdFldReplyDet
        SeriresId = 0
        OrgOrdQty = 4
        RetQuantity = 8
        Price = 12
        ReasonId = 16
        NoOfDays = 20
        ClientType = 22
        ByeSellFlag = 23
        TransactType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        ''' <summary>
        ''' TimeStamp at 57 runs its 8 bytes to 65, the record length.
        ''' </summary>
        TimeStamp = 57
        TotSize = 65
    End Enum

    ''' <summary>
    ''' Header offsets for the position transfer reply. PacketRepCount is 9 here, so a full packet
    ''' is 72 + 9 × 32 = 360 bytes and FillPosXferQuery skips a header after every ninth record.
    ''' </summary>
    Enum PosXferFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 9
    End Enum

    ''' <summary>
    ''' Offsets inside one 32-byte position transfer record. ClientCode sits between 28 and
    ''' ConfirmFlag at 30, so it is only 2 bytes wide, which is the length the fill reads.
    ''' </summary>
    Enum PosXferFldReplyDet
        SeriesId = 0
        Quantity = 4
        Price = 8
        RequestId = 12
        ClientCode = 28
        ConfirmFlag = 30
        BuySell = 31
        TotSize = 32
    End Enum
    ''' <summary>
    ''' Header offsets for the error rectification reply; ten 42-byte records per packet make a full
    ''' packet of 72 + 10 × 42 = 492 bytes.
    ''' </summary>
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
    ''' Offsets inside one 42-byte error rectification record, which carries both sides of a trade:
    ''' BuyClientCode at 16, SellClientCode at 28, an 8-byte TimeStamp at 30, then one byte each for
    ''' the two client types and the two statuses at 38 to 41.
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

    ''' <summary>
    ''' Header offsets for the returned institutional order reply. Its PacketRepCount of 5 is the
    ''' smallest in this form: 72 + 5 × 73 = 437 bytes per full packet.
    ''' </summary>
    Enum RetInstOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 5
    End Enum

    ''' <summary>
    ''' Offsets inside one 73-byte returned institutional record. ReasonId at 16 is followed by
    ''' NoofDays at 28, a 12-byte gap of which FillRetInstOrdQuery reads the first 4; ClientType is
    ''' the single last byte, at 72.
    ''' </summary>
    Enum RetInstOrdFldReplyDet
        SeriesId = 0
        Quantity = 4
        Price = 8
        Protection = 12
        ReasonId = 16
        NoofDays = 28
        TransactionId = 30
        Transtype = 46
        BuySellFlag = 47
        Duration = 48
        InstClientCode = 52
        TimeStamp = 64
        ClientType = 72
        TotSize = 73
    End Enum

    ''' <summary>
    ''' Header offsets for the pending stock loss order reply; its 65-byte records give the same
    ''' 462-byte full packet as the returned order reply.
    ''' </summary>
    Enum PendSLFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 65-byte pending stock loss record. Protection at 16 and the 2-byte
    ''' NoofDays at 20 come before three single-byte flags at 22 to 24, so OrderId starts at 25 and
    ''' ClientCode at 45, the same positions as in the returned order record.
    ''' </summary>
    Enum PendSLFldReplyDet
        SeriesId = 0
        TotQty = 4
        PendQty = 8
        Price = 12
        Protection = 16
        NoofDays = 20
        OrderType = 22
        BuySellFlag = 23
        ClientType = 24
        OrderId = 25
        Duration = 41
        ClientCode = 45
        TimeStamp = 57
        TotSize = 65
    End Enum
    ''' <summary>
    ''' Header offsets for the returned stock loss order reply; 72 + 6 × 69 = 486 bytes per full
    ''' packet.
    ''' </summary>
    Enum RetSLFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 69-byte returned stock loss record. It follows the pending stock loss
    ''' record except for the 4-byte ReasonId placed at 20, which moves every later field 4 bytes
    ''' on: NoofDays goes from 20 to 24, the 16-byte id from 25 to 29, TimeStamp from 57 to 61.
    ''' </summary>
    Enum RetSLFldReplyDet
        SeriesId = 0
        TotQty = 4
        PendQty = 8
        Price = 12
        Protection = 16
        ReasonId = 20
        NoofDays = 24
        TransType = 26
        BuySellFlag = 27
        ClientType = 28
        TransId = 29
        Duration = 45
        ClientCode = 49
        TimeStamp = 61
        TotSize = 69
    End Enum

    ''' <summary>
    ''' Header offsets for the pending institutional order reply; 72 + 6 × 63 = 450 bytes per full
    ''' packet.
    ''' </summary>
    Enum PendInstOrdFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        Count = 70
        TotSize = 72
        PacketRepCount = 6
    End Enum
    ''' <summary>
    ''' Offsets inside one 63-byte pending institutional record. TimeStamp at 53 ends at 61, so the
    ''' two bytes from 61 to TotSize 63 travel in each record but FillPendInstOrdQuery does not read
    ''' them; they still count when it steps from record to record.
    ''' </summary>
    Enum PendInstOrdFldReplyDet
        SeriesId = 0
        Quantity = 4
        Price = 8
        Protection = 12
        NoofDays = 16
        TransType = 18
        BuySellFlag = 19
        RRFlag = 20
        TransId = 21
        Duration = 37
        InstClientCode = 41
        TimeStamp = 53
        TotSize = 63
    End Enum
    ''' <summary>
    ''' Header offsets for the news headline reply. Its count field at 70 is 4 bytes wide, so this
    ''' header is 74 bytes, not 72, and a full packet is 74 + 6 × 62 = 446.
    ''' </summary>
    Enum NewsFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        NoofRec = 70
        TotSize = 74
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 62-byte news record: a 4-byte id, a 2-byte priority at 4, a 40-byte
    ''' headline from 6 to 46, and two 8-byte times at 46 and 54.
    ''' </summary>
    Enum NewsFldReplyDet
        NewsId = 0
        NewsPriority = 4
        NewsHeadline = 6
        StartTime = 46
        EndTime = 54
        TotSize = 62
    End Enum
    ''' <summary>
    ''' Header offsets for the admin settings reply. GroupId at 70 and RowCount at 74 make this
    ''' header 78 bytes long; up to 27 rows of 16 bytes follow, so a full packet is 78 + 27 × 16 =
    ''' 510.
    ''' </summary>
    Enum AdminFldReply
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        GroupId = 70
        RowCount = 74
        TotSize = 78
        PacketRepCount = 27
    End Enum
    ''' <summary>
    ''' One admin settings row: four 4-byte numbers, 16 bytes in all.
    ''' </summary>
    Enum AdminFldReplyDet
        ProdId = 0
        GroupId = 4
        BuyQty = 8
        SellQty = 12
        TotSize = 16
    End Enum

    ''' <summary>
    ''' Declared WithEvents so its UMSArrived event reaches UMSRouteObj_UMSArrived. Each query
    ''' assigns a new route here, and assigning a WithEvents field detaches the handler from the old
    ''' object and attaches it to the new one; the Nothing assigned after a query leaves no object
    ''' attached.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' One table per query kind. The matching Make function adds its columns once; the Fill
    ''' function clears its rows and refills them from each successful reply, so each table holds
    ''' the last decoded reply of its kind until the next one of that kind is parsed.
    ''' </summary>
    Dim tmpAdminTable As New DataTable
    Dim tmpPendOrdTable As New DataTable
    Dim tmpPendInstOrdTable As New DataTable
    Dim tmpPendSLTable As New DataTable
    Dim tmpRetOrdTable As New DataTable
    Dim tmpTradeTable As New DataTable
    Dim tmpPosxferTable As New DataTable
    Dim tmpERectTable As New DataTable
    Dim tmpRetInstOrdTable As New DataTable
    Dim tmpRetSLTable As New DataTable
    Dim tmpNewsTable As New DataTable
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Pending Orders"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Ends the wait loop in every query handler. Each handler sets it False before waiting, and
    ''' UMSRouteObj_UMSArrived or the handler's own header-length test sets it True. A single field
    ''' serves all queries, so two waits at once would share it.
    ''' </summary>
    Dim ExitFlag As Boolean
    Public PostUMSFetchArr As New CirQueue(5000)
    ''' <summary>
    ''' Request and reply ids, one pair per query kind; in every pair the reply id is the request id
    ''' plus 100, for example 1401 and 1501, 1478 and 1578. The request id is written into bytes 4
    ''' to 7 of the outgoing packet; the reply id goes to DispatchMsg, RemoveMsgNode and
    ''' PassPacketReplyId.
    ''' </summary>
    Dim PendOrdPacketRequestId As Integer = 1401
    Dim PendOrdPacketReplyId As Integer = 1501
    Dim PendInstOrdPacketRequestId As Integer = 1414
    Dim PendInstOrdPacketReplyId As Integer = 1514
    Dim RetOrdPacketRequestId As Integer = 1402
    Dim RetOrdPacketReplyId As Integer = 1502
    Dim TradePacketRequestId As Integer = 1406
    Dim TradePacketReplyId As Integer = 1506
    Dim PosXferPacketRequestId As Integer = 1416
    Dim PosXferPacketReplyId As Integer = 1516
    Dim ERectPacketRequestId As Integer = 1420
    Dim ERectPacketReplyId As Integer = 1520
    Dim RetInstOrdPacketRequestId As Integer = 1419
    Dim RetInstOrdPacketReplyId As Integer = 1519
    Dim PendSLPacketRequestId As Integer = 1409
    Dim PendSLPacketReplyId As Integer = 1509
    Dim RetSLPacketRequestId As Integer = 1410
    Dim RetSLPacketReplyId As Integer = 1510
    Dim AdminPacketRequestId As Integer = 1478
    Dim AdminPacketReplyId As Integer = 1578
    Dim NewsPacketRequestId As Integer = 1407
    Dim NewsPacketReplyId As Integer = 1507
    ''' <summary>
    ''' Reply id of the query now waiting. Each handler sets it before registering its route, and
    ''' UMSRouteObj_UMSArrived compares it with the number at offset 24 of each 1605 message, so a
    ''' 1605 message naming another reply id does not end the wait.
    ''' </summary>
    Dim PassPacketReplyId As Integer

    ''' <summary>
    ''' Sends the pending order request, waits in a DoEvents loop until the reply is flagged, then
    ''' parses SocketRcvArr. Its loop has no header-length test, so only UMSRouteObj_UMSArrived can
    ''' end the wait. The literals 1401 and 1501 below have the same values as
    ''' PendOrdPacketRequestId and PendOrdPacketReplyId, so changing those fields does not change
    ''' this query.
    ''' </summary>
    Private Sub BtnPendOrd_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles BtnPendOrd.Click

        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim ReadType As Boolean
        Dim i As Integer
        Dim TempCap As String

        ' Panel1, with every query button, stays disabled until the reply is handled, so no query
        ' can start a second wait on top of this one.
        Panel1.Enabled = False
        ' A fresh route is made and registered for type 1605 before the request goes out, so a
        ' 1605 message that follows the send already finds the route and its handler attached.
        UMSRouteObj = New UMSRoute
        ' Set before the route joins the register, so the handler never compares an incoming
        ' message with the id of an earlier query.
        PassPacketReplyId = PendOrdPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' Builds the columns only on the first pending order query; later calls return at the
        ' guard inside MakePendOrdTbl. Its return value is not used.
        Ret = MakePendOrdTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        ' The request is 12 bytes: three 4-byte values at offsets 0, 4 and 8, each taken from the
        ' first four bytes of the array GetInt2ByteArr returns. The middle value is the request
        ' id.
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(1401)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        ' A Button stands for nothing received yet. It is an object, so Me.Tag.GetType in the loop
        ' has something to act on, and it is not an array, so the loop passes over it until an
        ' array takes its place.
        Me.Tag = New Button
        ' Empties the shared reply buffer before sending, so a zero length after the wait means
        ' this query received no reply bytes, not leftovers from an earlier query.
        SocketRcvArr = New Byte(-1) {}
        ' Me is passed along with both ids; the loop below then polls this form's Tag for arriving
        ' arrays.
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, 1401, 1501, Me, False, True)
        ' DispatchMsg's result is compared with the 12 bytes of PacketArr; any other value skips
        ' the wait entirely and reports a transmission error, and the route is still removed at
        ' the end.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order Query Sent, Waiting for Reply !")

            ' A True left over from an earlier query would end this wait before any reply arrived.
            ExitFlag = False

            ' Until the first array is taken, ReadType is False; the first branch below then sizes
            ' TempArr2 to that array, and later arrays are appended to it.
            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    ' Tag goes back to a Button at once, so the same array is never appended twice
                    ' and the next array the form receives is seen as new.
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ' Appending grows TempArr2 by the new array's length and copies into the
                        ' tail. Example: 444 bytes held and 196 arriving give 640 bytes, the copy
                        ' starting at 640 − 196 = 444.
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                End If
                ' DoEvents lets queued window messages run while waiting. The query buttons stay
                ' disabled meanwhile, so none of them starts a query of its own.
                System.Windows.Forms.Application.DoEvents()
            End While
            ' What gets parsed is SocketRcvArr; the bytes gathered in TempArr2 are replaced here.
            TempArr2 = SocketRcvArr
            'Parse Auto Update Packet
            ReadType = IIf(TempArr2.Length = 0, False, True)
            ' RemoveMsgNode is called with the reply id once the wait is over, whether or not
            ' bytes arrived, and before any parsing.
            MITAREN_MsgBridge.RemoveMsgNode(1501)
            If ReadType Then
                ' This UpdateFBStatus form takes the reply bytes and returns a status; only
                ' eFBStatus_Success leads to FillPendOrdQuery, and otherwise the table and the
                ' file keep what an earlier query left.
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillPendOrdQuery(TempArr2)
                End If
            Else
                ' Receiving no bytes at all is reported as a processed query; no table rows change
                ' and no file is written.
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Pending Order Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        Panel1.Enabled = True
        ' The route leaves the bridge's register, and clearing the WithEvents field unhooks
        ' UMSRouteObj_UMSArrived, so 1605 messages that come later no longer reach this form.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
    End Sub
    ''' <summary>
    ''' Adds the columns of tmpPendOrdTable in the order the file line later follows. The guard
    ''' makes repeated calls do nothing once columns exist. The column names are the keys
    ''' FillPendOrdQuery writes and reads by, so a rename here must be matched there. With no
    ''' declared type the function returns Object, and both exits return Nothing.
    ''' </summary>
    Public Function MakePendOrdTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim DatacolNo As Integer
        Dim i As Integer
        Dim TotalAssetValue As Double

        If tmpPendOrdTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrgQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "PendQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        ' Price is Decimal; the fill stores the wire number divided by 100.
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NoOfDays"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        ' MaxLength makes the DataColumn reject a longer string with an exception; the fill stores
        ' a single decoded byte here.
        DCol.MaxLength = 5
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 15
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrderId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Duration"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 4
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "RRFlag"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        ' Holds the 8 characters that Mid cuts from GetTimeStr's text.
        DCol.MaxLength = 8
        tmpPendOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrderTypeInit"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendOrdTable.Columns.Add(DCol)
    End Function
    ''' <summary>
    ''' Turns the pending order reply bytes into rows of tmpPendOrdTable and writes them, one
    ''' pipe-separated line per row, to PendOrdFileName under PathStr. It expects packets of a
    ''' 72-byte header and up to six 62-byte records, where only the last packet may be short;
    ''' ReplyArr is read and not changed.
    ''' </summary>
    Public Function FillPendOrdQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        ' Clearing first means the table reflects only this reply; the schema stays in place.
        tmpPendOrdTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 444
        ' Ceiling counts the headers: one per full 444-byte packet plus one for a shorter last
        ' packet. Example: 8 orders come as 444 + 72 + 2 × 62 = 640 bytes, Ceiling(640 / 444) = 2,
        ' and the next line gives (640 − 2 × 72) / 62 = 8 records. The Double from that division
        ' is rounded when stored in the Integer, so a stray length such as 100 gives (100 − 72) /
        ' 62 ≈ 0.45 and rounds to 0 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 62
        ' Records start right after the first header.
        Start = 72
        Dim QcntRow As Integer

        ' Record k of the first packet starts at 72 + (k − 1) × 62. After the sixth, Start is 444,
        ' and the header skip at the bottom of the loop moves it to 516, the first record of the
        ' second packet.
        For QcntRow = 1 To Total
            DRow = tmpPendOrdTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + PendOrdFldReplyDet.SeriesId, 4)
            DRow("OrgQuantity") = GetNumber(ReplyArr, Start + PendOrdFldReplyDet.OrgOrdQty, 4)
            DRow("PendQuantity") = GetNumber(ReplyArr, Start + PendOrdFldReplyDet.PendQuantity, 4)
            ' The 4-byte wire number is in hundredths: 12345 is stored as 123.45.
            DRow("Price") = GetNumber(ReplyArr, Start + PendOrdFldReplyDet.Price, 4) / 100
            DRow("NoOfDays") = GetNumber(ReplyArr, Start + PendOrdFldReplyDet.NoOfDays, 2)
            ' Each one-byte flag is decoded as UTF-8 text and passed through GetTrimmedStr before
            ' it is stored.
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.ByeSellFlag, 1))
            DRow("TransType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.TransactType, 1))
            DRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.OrderId, 16))
            DRow("Duration") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.Duration, 4))
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.ClientCode, 12))
            DRow("ClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.ClientType, 1))
            DRow("RRFlag") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.RRFlag, 1))
            ' Mid takes 8 characters starting at the 12th of the text GetTimeStr returns, matching
            ' the column's MaxLength of 8.
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendOrdFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpPendOrdTable.Rows.Add(DRow)
            Start += 62
            ' Every sixth record ends a packet, so Start jumps over the 72-byte header of the next
            ' one.
            If QcntRow Mod 6 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        ' Builds the file text: fields joined by a bar in a fixed order, each line ended by
        ' vbNewLine, the last included. Trim turns each column value into text before joining.
        With tmpPendOrdTable
            For QcntRow = 0 To tmpPendOrdTable.Rows.Count - 1
                IStr = Trim(.Rows(QcntRow)("SeriesId")) & "|"
                IStr = IStr & Trim(.Rows(QcntRow)("OrgQuantity")) & "|" & Trim(.Rows(QcntRow)("PendQuantity")) & "|"
                IStr = IStr & Trim(.Rows(QcntRow)("Price")) & "|"
                IStr = IStr & Trim(.Rows(QcntRow)("NoOfDays")) & "|" & Trim(.Rows(QcntRow)("BuySell")) & "|" & Trim(.Rows(QcntRow)("TransType")) & "|"
                IStr = IStr & Trim(.Rows(QcntRow)("OrderId")) & "|" & Trim(.Rows(QcntRow)("Duration")) & "|" & Trim(.Rows(QcntRow)("ClientCode")) & "|"
                IStr = IStr & Trim(.Rows(QcntRow)("ClientType")) & "|" & Trim(.Rows(QcntRow)("RRFlag")) & "|"
                IStr = IStr & Trim(.Rows(QcntRow)("TimeStamp"))
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' The False argument overwrites the file; a reply with a header and no records therefore
        ' leaves it empty.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendOrdFileName, ConsolStr, False)
    End Function
    ''' <summary>
    ''' Applies the color scheme once the form loads.
    ''' </summary>
    Private Sub frmQuerySet_Load(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles MyBase.Load
        Call Me.SetColor()
    End Sub
    ''' <summary>
    ''' Adds the trade table's columns once, in the order the trade file's fields follow; later
    ''' calls return at the guard.
    ''' </summary>
    Public Function MakeTradeTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpTradeTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TradeId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Quantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        ' Price is Decimal because the fill divides the wire number by 100.
        DCol.DataType = Type.GetType("System.Decimal")
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ReasonId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        ' TimeStamp and OrdTimeStamp each hold the 8 characters cut from GetTimeStr's text.
        DCol.MaxLength = 8
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrdTimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpTradeTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Status"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpTradeTable.Columns.Add(DCol)

    End Function

    ''' <summary>
    ''' Sends the trade book query, waits, then parses every reply packet, as the bridge gathers
    ''' them in SocketRcvArr. The flow matches the other query buttons; the wait ends on the arrival
    ''' event or on a header-only reply.
    ''' </summary>
    Private Sub BtnTrade_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles BtnTrade.Click
        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' The arrival handler compares this with offset 24 of each 1605 message, so it must be set
        ' before the route is registered.
        PassPacketReplyId = TradePacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' Columns are added on the first trade query only.
        Ret = MakeTradeTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        ' Bytes 4 to 7 carry TradePacketRequestId; the values at 0 and 8 are the same in every
        ' query this form sends.
        TempArr = GetInt2ByteArr(TradePacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        ' Emptied before sending so that a zero length after the wait means no reply bytes came
        ' for this query.
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, TradePacketRequestId, TradePacketReplyId, Me, False, True)
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trade Book Query Sent, Waiting for Reply !")

            ExitFlag = False

            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' The wait also ends when the gathered bytes total exactly 72, one header and
                    ' no record: a header-only array ends it at once, without the arrival event.
                    ' Once records are included the total exceeds 72, so the event alone ends
                    ' those waits.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' SocketRcvArr replaces the gathered bytes; TempArr2 only fed the length test above.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(TradePacketReplyId)
            ' ReadType is False when no packet came back, SocketRcvArr having been emptied before
            ' dispatch. That case is reported as processed and no file is written.
            If ReadType Then
                ' Parsing happens only when the status read from the reply bytes is
                ' eFBStatus_Success.
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillTradeQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Trade Book Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' The route is cleared before the buttons are enabled again.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub
    ''' <summary>
    ''' Decodes trade reply bytes into tmpTradeTable and writes the trade file. It assumes packets
    ''' of a 72-byte header and up to six 68-byte records, where only the last packet may be short.
    ''' </summary>
    Public Function FillTradeQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpTradeTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 480
        ' Ceiling(length / 480) counts one 72-byte header per packet, the last one full or not.
        ' Example: 8 trades arrive as 480 + 208 = 688 bytes, so Ceiling(688 / 480) = 2 headers and
        ' (688 - 2 × 72) / 68 = 8 records; 6 trades fill one packet of 480 bytes, 1 header and 6
        ' records. A header-only reply of 72 bytes gives (72 - 72) / 68 = 0 records. The division
        ' yields a Double, which is rounded when it is stored in the Integer; whole records divide
        ' exactly.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 68
        ' The first record follows the first header.
        Start = 72
        ' Record k of packet p starts at 72 × p + 68 × (6 × (p − 1) + k − 1); for the seventh
        ' trade, p = 2 and k = 1, that is 144 + 408 = 552, which is what the loop reaches: 72 + 6
        ' × 68 = 480, plus the 72 skipped.
        For QCnt = 1 To Total
            DRow = tmpTradeTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + TradeFldReplyDet.SeriresId, 4)
            DRow("TradeId") = GetNumber(ReplyArr, Start + TradeFldReplyDet.TradeId, 4)
            DRow("Quantity") = GetNumber(ReplyArr, Start + TradeFldReplyDet.Quantity, 4)
            ' Hundredths to units: a wire value of 250 becomes 2.5.
            DRow("Price") = GetNumber(ReplyArr, Start + TradeFldReplyDet.Price, 4) / 100
            DRow("ReasonId") = GetNumber(ReplyArr, Start + TradeFldReplyDet.ReasonId, 4)
            DRow("TransId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.TransactionId, 16))
            ' Both time fields go through GetTimeStr and keep 8 characters from its 12th, so an
            ' order time and a trade time are decoded the same way.
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.TimeStamp, 8), False), 12, 8)
            DRow("OrdTimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.OrderTimeStamp, 8), False), 12, 8)
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.ClientCode, 12))
            DRow("ClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.ClientType, 1))
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.ByeSellFlag, 1))
            DRow("TransType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.TransactType, 1))
            DRow("Status") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + TradeFldReplyDet.Status, 1))
            tmpTradeTable.Rows.Add(DRow)
            Start += 68
            ' After every sixth trade Start steps over the next packet's header.
            If QCnt Mod 6 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""
        With tmpTradeTable
            For QCnt = 0 To tmpTradeTable.Rows.Count - 1
                ' ToString on each value builds the line; the field order follows the table's
                ' columns, with Status last and no bar after it.
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("TradeId").ToString & "|" & .Rows(QCnt)("Quantity").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Price").ToString & "|" & .Rows(QCnt)("ReasonId").ToString & "|" & .Rows(QCnt)("TransId").ToString & "|"
                IStr = IStr & .Rows(QCnt)("TimeStamp").ToString & "|" & .Rows(QCnt)("OrdTimeStamp").ToString & "|" & .Rows(QCnt)("ClientCode").ToString & "|"
                IStr = IStr & .Rows(QCnt)("ClientType").ToString & "|" & .Rows(QCnt)("BuySell").ToString & "|" & .Rows(QCnt)("TransType").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Status").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' Overwrites TradeFileName under PathStr with this reply's lines.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & TradeFileName, ConsolStr, False)

    End Function
    ''' <summary>
    ''' Returned order query, built like the other buttons with RetOrdPacketRequestId and
    ''' RetOrdPacketReplyId. The wait ends on the matching 1605 arrival or when the gathered bytes
    ''' are exactly one 72-byte header, and FillRetOrdQuery runs only for a success status.
    ''' </summary>
    Private Sub BtnRetOrd_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles BtnRetOrd.Click
        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Set before the route exists, so no 1605 message is compared with a stale id.
        PassPacketReplyId = RetOrdPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The returned order schema is built on the first query only.
        Ret = MakeRetOrdTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(RetOrdPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        ' A Button, not Nothing, so Me.Tag.GetType has an object to act on, and not an array, so
        ' the loop keeps waiting for one.
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        ' DispatchMsg gets this form as Me; the loop reads arriving arrays from its Tag.
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, RetOrdPacketRequestId, RetOrdPacketReplyId, Me, False, True)
        ' A send that returns anything but 12 skips the wait and reports a transmission error.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Order Query Sent, Waiting for Reply !")

            ExitFlag = False

            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' A header-only reply of exactly 72 bytes ends the wait without the arrival
                    ' event.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' From here on the parse works on SocketRcvArr.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(RetOrdPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillRetOrdQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Returned Order Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Unregisters and drops the route before Panel1 lets another query start.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub
    ''' <summary>
    ''' Adds the returned order columns once; the names must match those FillRetOrdQuery writes and
    ''' reads.
    ''' </summary>
    Public Function MakeRetOrdTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpRetOrdTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrgQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "RetQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ReasonId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        ' NoOfDays is filled only for GTD orders and otherwise stays DBNull.
        DCol.ColumnName = "NoOfDays"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrderId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Duration"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 4
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpRetOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpRetOrdTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Decodes returned order replies, packets of a 72-byte header and up to six 65-byte records,
    ''' into tmpRetOrdTable and rewrites RetOrdFileName under PathStr.
    ''' </summary>
    Public Function FillRetOrdQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpRetOrdTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim ColStart As Integer
        Dim NoOfCols As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 462
        ' Example: 7 returned orders arrive as 462 + 72 + 65 = 599 bytes. Ceiling(599 / 462) = 2
        ' headers, and (599 - 144) / 65 = 7 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 65
        ' Start is the first record's offset; after the sixth record it is 72 + 6 × 65 = 462, and
        ' the skip at the end of the loop lifts it to 534.
        Start = 72
        For QCnt = 1 To Total
            ColStart = 0
            NoOfCols = 0

            DRow = tmpRetOrdTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + RetOrdFldReplyDet.SeriresId, 4)
            DRow("OrgQuantity") = GetNumber(ReplyArr, Start + RetOrdFldReplyDet.OrgOrdQty, 4)
            DRow("RetQuantity") = GetNumber(ReplyArr, Start + RetOrdFldReplyDet.RetQuantity, 4)
            ' Price arrives in hundredths.
            DRow("Price") = GetNumber(ReplyArr, Start + RetOrdFldReplyDet.Price, 4) / 100
            DRow("ReasonId") = GetNumber(ReplyArr, Start + RetOrdFldReplyDet.ReasonId, 4)
            ' Duration is read before NoOfDays because the next line chooses by it.
            DRow("Duration") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.Duration, 4))
            ' Only a trimmed Duration of exactly GTD causes NoOfDays to be read from its 2 bytes
            ' at offset 20; for any other duration the column stays DBNull, and its field in the
            ' file is left empty between two bars.
            If DRow("Duration") = "GTD" Then DRow("NoOfDays") = GetNumber(ReplyArr, Start + RetOrdFldReplyDet.NoOfDays, 2)
            DRow("ClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.ClientType, 1))
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.ByeSellFlag, 1))
            DRow("TransType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.TransactType, 1))
            DRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.OrderId, 16))
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.ClientCode, 12))
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetOrdFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpRetOrdTable.Rows.Add(DRow)
            Start += 65
            ' Header skip after every sixth record.
            If QCnt Mod 6 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpRetOrdTable
            For QCnt = 0 To tmpRetOrdTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("OrgQuantity").ToString & "|" & .Rows(QCnt)("RetQuantity").ToString & "|"
                ' DBNull.ToString gives an empty string, so a missing NoOfDays leaves an empty
                ' field instead of raising an error.
                IStr = IStr & .Rows(QCnt)("Price").ToString & "|" & .Rows(QCnt)("ReasonId").ToString & "|" & .Rows(QCnt)("NoOfDays").ToString & "|"
                IStr = IStr & .Rows(QCnt)("ClientType").ToString & "|" & .Rows(QCnt)("BuySell").ToString & "|" & .Rows(QCnt)("TransType").ToString & "|"
                IStr = IStr & .Rows(QCnt)("OrderId").ToString & "|" & .Rows(QCnt)("Duration").ToString & "|" & .Rows(QCnt)("ClientCode").ToString & "|"
                IStr = IStr & .Rows(QCnt)("TimeStamp").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' Overwrites RetOrdFileName with this reply's lines.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetOrdFileName, ConsolStr, False)
    End Function
    ''' <summary>
    ''' Adds the position transfer columns once. ClientCode allows 12 characters; the fill stores
    ''' the record's 2-byte code.
    ''' </summary>
    Public Function MakePosxferTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpPosxferTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPosxferTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Quantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPosxferTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpPosxferTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "RequestId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpPosxferTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpPosxferTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ConfirmFlag"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPosxferTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPosxferTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Position transfer query, same flow as the other buttons with PosXferPacketRequestId and
    ''' PosXferPacketReplyId: the wait ends on the matching 1605 arrival or on a 72-byte header-only
    ''' reply, and FillPosXferQuery runs only for a success status.
    ''' </summary>
    Private Sub BtnPOSXfer_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles BtnPOSXfer.Click

        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' The reply id is set for the arrival handler before the route goes live.
        PassPacketReplyId = PosXferPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The position transfer schema is built on the first query only.
        Ret = MakePosxferTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(PosXferPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        ' Cleared so that a zero length afterwards means no bytes came for this query.
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, PosXferPacketRequestId, PosXferPacketReplyId, Me, False, True)
        ' Any send length other than the 12 bytes of the request is reported as a transmission
        ' error, with no wait.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Submitted Position Transfer Query Sent, Waiting for Reply !")
            ExitFlag = False
            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' Exactly 72 gathered bytes, one header and no transfers, ends the wait.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Parsing uses SocketRcvArr, not the bytes gathered in the loop.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(PosXferPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillPosXferQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Submitted Position Transfer Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' The route is unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub
    ''' <summary>
    ''' Decodes position transfer replies, packets of a 72-byte header and up to nine 32-byte
    ''' records, into tmpPosxferTable and rewrites PositionTrasFileName under PathStr.
    ''' </summary>
    Public Function FillPosXferQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpPosxferTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim ColStart As Integer
        Dim NoOfCols As Integer
        Dim tmpFile As String

        'No Of Rec
        Dim DetPacketSize As Integer
        DetPacketSize = 360
        ' Example: 10 transfers arrive as 360 + 72 + 32 = 464 bytes. Ceiling(464 / 360) = 2
        ' headers, and (464 - 144) / 32 = 10 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 32
        ' After nine records Start is 72 + 9 × 32 = 360, and the header skip makes it 432.
        Start = 72
        For QCnt = 1 To Total
            DRow = tmpPosxferTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + PosXferFldReplyDet.SeriesId, 4)
            DRow("Quantity") = GetNumber(ReplyArr, Start + PosXferFldReplyDet.Quantity, 4)
            ' Price in hundredths, as in the other replies.
            DRow("Price") = GetNumber(ReplyArr, Start + PosXferFldReplyDet.Price, 4) / 100
            DRow("RequestId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PosXferFldReplyDet.RequestId, 16))
            ' Two bytes only: the record's client code field ends where ConfirmFlag starts at 30.
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PosXferFldReplyDet.ClientCode, 2))
            DRow("ConfirmFlag") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PosXferFldReplyDet.ConfirmFlag, 1))
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PosXferFldReplyDet.BuySell, 1))
            tmpPosxferTable.Rows.Add(DRow)
            Start += 32
            ' Nine records per packet here, not six.
            If QCnt Mod 9 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpPosxferTable
            For QCnt = 0 To tmpPosxferTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("Quantity").ToString & "|" & .Rows(QCnt)("Price").ToString & "|"
                IStr = IStr & .Rows(QCnt)("RequestId").ToString & "|" & .Rows(QCnt)("ClientCode").ToString & "|" & .Rows(QCnt)("ConfirmFlag").ToString & "|"
                IStr = IStr & .Rows(QCnt)("BuySell").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' Overwrites the file with this reply's lines.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PositionTrasFileName, ConsolStr, False)

    End Function
    ''' <summary>
    ''' Adds the error rectification columns once. TradeId is a Decimal column; the fill stores the
    ''' 4-byte number it reads there.
    ''' </summary>
    Public Function MakeERectTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpERectTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Quantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TradeId"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuyClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "SellClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuyClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "SellClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuyStatus"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpERectTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "SellStatus"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpERectTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Decodes error rectification replies, packets of a 72-byte header and up to ten 42-byte
    ''' records, into tmpERectTable and rewrites ErrorRectFileName. Each record yields one row
    ''' covering both the buy and the sell side.
    ''' </summary>
    Public Function FillERectQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpERectTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 492
        ' Example: 11 rectifications arrive as 492 + 72 + 42 = 606 bytes. Ceiling(606 / 492) = 2
        ' headers, and (606 - 144) / 42 = 11 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 42
        ' After ten records Start is 72 + 420 = 492, and the skip makes it 564.
        Start = 72
        For QCnt = 1 To Total
            DRow = tmpERectTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + ERectFldReplyDet.Series, 4)
            DRow("Quantity") = GetNumber(ReplyArr, Start + ERectFldReplyDet.Quantity, 4)
            DRow("Price") = GetNumber(ReplyArr, Start + ERectFldReplyDet.Price, 4) / 100
            DRow("TradeId") = GetNumber(ReplyArr, Start + ERectFldReplyDet.TradeId, 4)
            ' The client type is read first because it decides how the client code is filled.
            DRow("BuyClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.BuyClienttype, 1))
            ' Type O stores the text own instead of reading the 12 code bytes; any other type
            ' reads them.
            If DRow("BuyClientType") = "O" Then
                DRow("BuyClientCode") = "own"
            Else
                DRow("BuyClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.BuyClientCode, 12))
            End If
            ' The sell side follows the same rule with its own type byte at 39.
            DRow("SellClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.SelClienttype, 1))
            If DRow("SellClientType") = "O" Then
                DRow("SellClientCode") = "own"
            Else
                DRow("SellClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.SellClientCode, 12))
            End If

            ' The time stamp is cut to 8 characters from the 12th of GetTimeStr's text, as
            ' elsewhere.
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.TimeStamp, 8), False), 12, 8)
            DRow("BuyStatus") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.BuyStatus, 1))
            DRow("SellStatus") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + ERectFldReplyDet.SelStatus, 1))
            tmpERectTable.Rows.Add(DRow)
            Start += 42
            ' Ten records per packet before the header skip.
            If QCnt Mod 10 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpERectTable
            For QCnt = 0 To tmpERectTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("Quantity").ToString & "|" & .Rows(QCnt)("Price").ToString & "|"
                ' BuyClientCode and SellClientCode hold own for type O sides, so the file shows
                ' own in those fields.
                IStr = IStr & .Rows(QCnt)("TradeId").ToString & "|" & .Rows(QCnt)("BuyClientCode").ToString & "|" & .Rows(QCnt)("SellClientCode").ToString & "|"
                IStr = IStr & .Rows(QCnt)("TimeStamp").ToString & "|" & .Rows(QCnt)("BuyClientType").ToString & "|" & .Rows(QCnt)("SellClientType").ToString & "|"
                IStr = IStr & .Rows(QCnt)("BuyStatus").ToString & "|" & .Rows(QCnt)("SellStatus").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & ErrorRectFileName, ConsolStr, False)

    End Function
    ''' <summary>
    ''' Error rectification query with ERectPacketRequestId and ERectPacketReplyId; flow and exit
    ''' rules match the other buttons, and FillERectQuery runs only on a success status.
    ''' </summary>
    Private Sub BtnERT_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                             Handles BtnERT.Click

        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' The reply id the arrival handler will look for at offset 24.
        PassPacketReplyId = ERectPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The error rectification schema is built on the first query only.
        Ret = MakeERectTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(ERectPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, ERectPacketRequestId, ERectPacketReplyId, Me, False, True)
        ' Only a send of all 12 bytes leads to the wait.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Submitted Error Rectification Query Sent, Waiting for Reply !")

            ExitFlag = False

            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' A gathered total of exactly 72 bytes means a header-only reply and ends the
                    ' wait.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' The parse reads SocketRcvArr from here on.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(ERectPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillERectQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Submitted Error Rectification Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' The route leaves the register and is released before the buttons come back.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub
    ''' <summary>
    ''' Pending institutional order query with PendInstOrdPacketRequestId and
    ''' PendInstOrdPacketReplyId. It waits for the matching 1605 arrival or a 72-byte header-only
    ''' reply, then hands a successful reply to FillPendInstOrdQuery.
    ''' </summary>
    Private Sub BtnPendInstOrd_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles BtnPendInstOrd.Click
        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Set before registering so the handler compares with this query's reply id.
        PassPacketReplyId = PendInstOrdPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The pending institutional schema is built on the first query only.
        Ret = MakePendInstOrdTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(PendInstOrdPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        ' The form is passed as Me; the loop below reads arriving arrays from its Tag.
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, PendInstOrdPacketRequestId, PendInstOrdPacketReplyId, Me, False, True)
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Pending Institutional Order Query Sent, Waiting for Reply !")

            ExitFlag = False
            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' Header-only reply test: exactly 72 gathered bytes.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' SocketRcvArr, not the gathered bytes, is what gets parsed.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(PendInstOrdPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillPendInstOrdQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Pending Institutional Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Route unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub

    ''' <summary>
    ''' Returned institutional order query with RetInstOrdPacketRequestId and
    ''' RetInstOrdPacketReplyId; same send, wait and parse flow, ending in FillRetInstOrdQuery for a
    ''' success status.
    ''' </summary>
    Private Sub BtnRetInstOrd_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles BtnRetInstOrd.Click
        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Reply id for the arrival handler, set before the route is registered.
        PassPacketReplyId = RetInstOrdPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The returned institutional schema is built on the first query only.
        Ret = MakeRetInstOrdTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(RetInstOrdPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, RetInstOrdPacketRequestId, RetInstOrdPacketReplyId, Me, False, True)
        ' A send length other than 12 is treated as a transmission error.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Institutional Order Query Sent, Waiting for Reply !")

            ExitFlag = False
            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' Exactly 72 gathered bytes, a header with no records, ends the wait.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' From here the bytes in SocketRcvArr are parsed.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(RetInstOrdPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillRetInstOrdQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Returned Institutional Order Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Route unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True

    End Sub
    ''' <summary>
    ''' Adds the returned institutional columns once. ClientType is the last column, and the file
    ''' line keeps that order.
    ''' </summary>
    Public Function MakeRetInstOrdTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpRetInstOrdTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Quantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Protection"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ReasonId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NoOfDays"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Duration"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 4
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpRetInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetInstOrdTable.Columns.Add(DCol)
    End Function
    ''' <summary>
    ''' Decodes returned institutional order replies, packets of a 72-byte header and up to five
    ''' 73-byte records, into tmpRetInstOrdTable and rewrites RetInstOrdFileName under PathStr.
    ''' </summary>
    Public Function FillRetInstOrdQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpRetInstOrdTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim ColStart As Integer
        Dim NoOfCols As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 437
        ' Example: 6 records arrive as 437 + 72 + 73 = 582 bytes. Ceiling(582 / 437) = 2 headers,
        ' and (582 - 144) / 73 = 6 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 73
        ' Five records per packet: after the fifth, Start is 72 + 5 × 73 = 437, and the skip makes
        ' it 509.
        Start = 72
        For QCnt = 1 To Total
            ColStart = 0
            NoOfCols = 0

            DRow = tmpRetInstOrdTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + RetInstOrdFldReplyDet.SeriesId, 4)
            DRow("Quantity") = GetNumber(ReplyArr, Start + RetInstOrdFldReplyDet.Quantity, 4)
            DRow("Price") = GetNumber(ReplyArr, Start + RetInstOrdFldReplyDet.Price, 4) / 100
            ' Protection is stored as read, without the division by 100 applied to Price.
            DRow("Protection") = GetNumber(ReplyArr, Start + RetInstOrdFldReplyDet.Protection, 4)
            DRow("ReasonId") = GetNumber(ReplyArr, Start + RetInstOrdFldReplyDet.ReasonId, 4)
            DRow("Duration") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.Duration, 4))
            ' NoOfDays at 28 is read only when Duration is GTD; otherwise it stays DBNull and its
            ' file field is empty.
            If DRow("Duration") = "GTD" Then DRow("NoOfDays") = GetNumber(ReplyArr, Start + RetInstOrdFldReplyDet.NoofDays, 2)
            DRow("TransId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.TransactionId, 16))
            DRow("TransType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.Transtype, 1))
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.BuySellFlag, 1))
            DRow("ClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.ClientType, 1))
            ' The ClientCode column is filled from the record's InstClientCode bytes.
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.InstClientCode, 12))
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetInstOrdFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpRetInstOrdTable.Rows.Add(DRow)
            Start += 73
            ' Header skip after every fifth record, the packet capacity for this reply.
            If QCnt Mod 5 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpRetInstOrdTable
            For QCnt = 0 To tmpRetInstOrdTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("Quantity").ToString & "|" & .Rows(QCnt)("Price").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Protection").ToString & "|" & .Rows(QCnt)("ReasonId").ToString & "|" & .Rows(QCnt)("NoOfDays").ToString & "|"
                IStr = IStr & .Rows(QCnt)("TransId").ToString & "|" & .Rows(QCnt)("TransType").ToString & "|" & .Rows(QCnt)("BuySell").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Duration").ToString & "|" & .Rows(QCnt)("ClientCode").ToString & "|" & .Rows(QCnt)("TimeStamp").ToString & "|"
                IStr = IStr & .Rows(QCnt)("ClientType").ToString

                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetInstOrdFileName, ConsolStr, False)

    End Function

    ''' <summary>
    ''' Adds the pending stock loss columns once. ClientCode allows 13 characters and TimeStamp 10;
    ''' the fill stores at most 12 and 8.
    ''' </summary>
    Public Function MakePendSLTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpPendSLTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TotQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "PendQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ProtectValue"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NoOfDays"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrderType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "OrderId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Duration"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 4
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 13
        tmpPendSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 10
        tmpPendSLTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Decodes pending stock loss order replies, packets of a 72-byte header and up to six 65-byte
    ''' records, into tmpPendSLTable and rewrites PendStockLSFileName under PathStr.
    ''' </summary>
    Public Function FillPendSLQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpPendSLTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 462
        ' Ceiling counts the headers. Example: 12 orders fill two packets, 2 × 462 = 924 bytes;
        ' Ceiling(924 / 462) = 2 exactly, and (924 − 144) / 65 = 12 records, so an exact multiple
        ' of the packet size gets no extra header.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)
        'No Of Rec

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 65
        ' After six records Start is 72 + 390 = 462, and the skip makes it 534, the seventh
        ' record.
        Start = 72
        For QCnt = 1 To Total
            DRow = tmpPendSLTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + PendSLFldReplyDet.SeriesId, 4)
            DRow("TotQuantity") = GetNumber(ReplyArr, Start + PendSLFldReplyDet.TotQty, 4)
            DRow("PendQuantity") = GetNumber(ReplyArr, Start + PendSLFldReplyDet.PendQty, 4)
            DRow("Price") = GetNumber(ReplyArr, Start + PendSLFldReplyDet.Price, 4) / 100
            ' The protection value is stored as read, not divided like Price.
            DRow("ProtectValue") = GetNumber(ReplyArr, Start + PendSLFldReplyDet.Protection, 4)
            DRow("Duration") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.Duration, 4))
            ' NoOfDays is read from offset 20 only when Duration is GTD; otherwise it stays DBNull
            ' and its file field is empty.
            If DRow("Duration") = "GTD" Then DRow("NoOfDays") = GetNumber(ReplyArr, Start + PendSLFldReplyDet.NoofDays, 2)
            DRow("OrderType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.OrderType, 1))
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.BuySellFlag, 1))
            DRow("ClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.ClientType, 1))
            DRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.OrderId, 16))
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.ClientCode, 12))
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendSLFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpPendSLTable.Rows.Add(DRow)
            Start += 65
            ' Header skip after every sixth record.
            If QCnt Mod 6 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpPendSLTable
            For QCnt = 0 To tmpPendSLTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("TotQuantity").ToString & "|" & .Rows(QCnt)("PendQuantity").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Price").ToString & "|" & .Rows(QCnt)("ProtectValue").ToString & "|" & .Rows(QCnt)("NoOfDays").ToString & "|"
                IStr = IStr & .Rows(QCnt)("OrderType").ToString & "|" & .Rows(QCnt)("BuySell").ToString & "|" & .Rows(QCnt)("ClientType").ToString & "|"
                IStr = IStr & .Rows(QCnt)("OrderId").ToString & "|" & .Rows(QCnt)("Duration").ToString & "|"
                IStr = IStr & .Rows(QCnt)("ClientCode").ToString & "|" & .Rows(QCnt)("TimeStamp").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' Overwrites PendStockLSFileName with this reply's lines.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendStockLSFileName, ConsolStr, False)
    End Function
    ''' <summary>
    ''' Pending stock loss order query with PendSLPacketRequestId and PendSLPacketReplyId; it waits
    ''' for the matching 1605 arrival or a 72-byte header-only reply, then passes a successful reply
    ''' to FillPendSLQuery.
    ''' </summary>
    Private Sub BtnPendStkLsOrd_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles BtnPendStkLsOrd.Click

        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Reply id set before the route is registered.
        PassPacketReplyId = PendSLPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The pending stock loss schema is built on the first query only.
        Ret = MakePendSLTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(PendSLPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, PendSLPacketRequestId, PendSLPacketReplyId, Me, False, True)
        ' Only a full 12-byte send leads to the wait.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Pending Stock Loss Order Query Sent, Waiting for Reply !")

            ExitFlag = False
            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' Exactly 72 gathered bytes means a header with no records and ends the wait.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Parsing uses SocketRcvArr.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(PendSLPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillPendSLQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Pending Stock Loss Order Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Route unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub

    ''' <summary>
    ''' Returned stock loss order query with RetSLPacketRequestId and RetSLPacketReplyId; same flow
    ''' as the other buttons, ending in FillRetSLQuery for a success status.
    ''' </summary>
    Private Sub BtnRetStkLsOrd_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles BtnRetStkLsOrd.Click

        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Reply id set before the route is registered.
        PassPacketReplyId = RetSLPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The returned stock loss schema is built on the first query only.
        Ret = MakeRetSLTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(RetSLPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, RetSLPacketRequestId, RetSLPacketReplyId, Me, False, True)
        ' A send length other than 12 skips the wait and reports an error.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Stock Loss Order Query Sent, Waiting for Reply !")

            ExitFlag = False
            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' Header-only reply: exactly 72 gathered bytes ends the wait.
                    If TempArr2.GetLength(0) = 72 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Parsing uses SocketRcvArr from here.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(RetSLPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillRetSLQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Returned Stock Loss Order Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Route unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub
    ''' <summary>
    ''' Adds the returned stock loss columns once; ProtectVal and ReasonId are Int32 columns holding
    ''' the numbers read as they stand.
    ''' </summary>
    Public Function MakeRetSLTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpRetSLTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TotQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "PendQuantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ProtectVal"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ReasonId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NoOfDays"
        DCol.DataType = Type.GetType("System.Int32")
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpRetSLTable.Columns.Add(DCol)

        DCol = New DataColumn
        DCol.ColumnName = "Duration"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 4
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpRetSLTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpRetSLTable.Columns.Add(DCol)
    End Function
    ''' <summary>
    ''' Decodes returned stock loss order replies, packets of a 72-byte header and up to six 69-byte
    ''' records, into tmpRetSLTable and rewrites RetStockLSFileName under PathStr.
    ''' </summary>
    Public Function FillRetSLQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpRetSLTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 486
        ' Example: 7 orders arrive as 486 + 72 + 69 = 627 bytes. Ceiling(627 / 486) = 2 headers,
        ' and (627 - 144) / 69 = 7 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 69
        ' After six records Start is 72 + 414 = 486, and the skip makes it 558.
        Start = 72
        For QCnt = 1 To Total
            DRow = tmpRetSLTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.SeriesId, 4)
            DRow("TotQuantity") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.TotQty, 4)
            DRow("PendQuantity") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.PendQty, 4)
            DRow("Price") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.Price, 4) / 100
            DRow("ProtectVal") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.Protection, 4)
            DRow("ReasonId") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.ReasonId, 4)
            DRow("Duration") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.Duration, 4))
            ' NoOfDays at 24 is read only when Duration is GTD; other durations leave DBNull and
            ' an empty file field.
            If DRow("Duration") = "GTD" Then DRow("NoOfDays") = GetNumber(ReplyArr, Start + RetSLFldReplyDet.NoofDays, 2)
            DRow("TransType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.TransType, 1))
            DRow("BuySell") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.BuySellFlag, 1))
            DRow("ClientType") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.ClientType, 1))
            DRow("TransId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.TransId, 16))
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.ClientCode, 12))
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + RetSLFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpRetSLTable.Rows.Add(DRow)

            Start += 69
            ' Header skip after every sixth record.
            If QCnt Mod 6 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpRetSLTable
            For QCnt = 0 To tmpRetSLTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("TotQuantity").ToString & "|" & .Rows(QCnt)("PendQuantity").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Price").ToString & "|" & .Rows(QCnt)("ProtectVal").ToString & "|" & .Rows(QCnt)("ReasonId").ToString & "|"
                IStr = IStr & .Rows(QCnt)("NoOfDays").ToString & "|" & .Rows(QCnt)("TransType").ToString & "|" & .Rows(QCnt)("BuySell").ToString & "|"
                IStr = IStr & .Rows(QCnt)("ClientType").ToString & "|" & .Rows(QCnt)("TransId").ToString & "|" & .Rows(QCnt)("Duration").ToString & "|"
                IStr = IStr & .Rows(QCnt)("ClientCode").ToString & "|" & .Rows(QCnt)("TimeStamp").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetStockLSFileName, ConsolStr, False)

    End Function

    ''' <summary>
    ''' Adds the pending institutional columns once. BuySell allows 5 characters because the fill
    ''' stores the word Buy or Sell rather than the flag byte; Protection is a String column, so the
    ''' number stored there becomes text.
    ''' </summary>
    Public Function MakePendInstOrdTbl()

        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpPendInstOrdTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "SeriesId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuySell"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 5
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ProductCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 10
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "AssetCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 10
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Maturity"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 10
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "CallPut"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 3
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "StrikePrice"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Quantity"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Price"
        DCol.DataType = Type.GetType("System.Decimal")
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Protection"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 10
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Duration"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 4
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "Days"
        DCol.DataType = Type.GetType("System.Int32")
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransId"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 16
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "ClientCode"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 12
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TransType"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "TimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 10
        tmpPendInstOrdTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "RRFlag"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 1
        tmpPendInstOrdTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Decodes pending institutional order replies, packets of a 72-byte header and up to six
    ''' 63-byte records, into tmpPendInstOrdTable and rewrites PendInstOrdFileName under PathStr.
    ''' </summary>
    Public Function FillPendInstOrdQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpPendInstOrdTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim ColStart As Integer
        Dim NoOfCols As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 450
        ' Example: 7 orders arrive as 450 + 72 + 63 = 585 bytes. Ceiling(585 / 450) = 2 headers,
        ' and (585 - 144) / 63 = 7 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 72) / 63
        ' The 63-byte stride includes the two unread bytes at the end of each record; after six
        ' records Start is 72 + 378 = 450, and the skip makes it 522.
        Start = 72
        For QCnt = 1 To Total
            ColStart = 0
            NoOfCols = 0

            DRow = tmpPendInstOrdTable.NewRow
            DRow("SeriesId") = GetNumber(ReplyArr, Start + PendInstOrdFldReplyDet.SeriesId, 4)
            DRow("Quantity") = GetNumber(ReplyArr, Start + PendInstOrdFldReplyDet.Quantity, 4)
            DRow("Price") = GetNumber(ReplyArr, Start + PendInstOrdFldReplyDet.Price, 4) / 100
            ' Protection is the record's 4-byte number, kept as its text in the String column.
            DRow("Protection") = GetNumber(ReplyArr, Start + PendInstOrdFldReplyDet.Protection, 4)
            DRow("Duration") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendInstOrdFldReplyDet.Duration, 4))
            ' Days is read from offset 16 only for GTD orders; otherwise it stays DBNull and
            ' prints as an empty field.
            If DRow("Duration") = "GTD" Then DRow("Days") = GetNumber(ReplyArr, Start + PendInstOrdFldReplyDet.NoofDays, 2)
            ' B becomes Buy; any other byte, a blank one included, becomes Sell.
            DRow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendInstOrdFldReplyDet.BuySellFlag, 1)) = "B", "Buy", "Sell")
            DRow("RRFlag") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendInstOrdFldReplyDet.RRFlag, 1))
            DRow("TransId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendInstOrdFldReplyDet.TransId, 16))
            DRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendInstOrdFldReplyDet.InstClientCode, 12))
            DRow("TimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + PendInstOrdFldReplyDet.TimeStamp, 8), False), 12, 8)
            tmpPendInstOrdTable.Rows.Add(DRow)
            Start += 63
            ' Header skip after every sixth record.
            If QCnt Mod 6 = 0 Then Start += 72
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""
        With tmpPendInstOrdTable
            For QCnt = 0 To tmpPendInstOrdTable.Rows.Count - 1
                IStr = .Rows(QCnt)("SeriesId").ToString & "|" & .Rows(QCnt)("Quantity").ToString & "|" & .Rows(QCnt)("Price").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Protection").ToString & "|" & .Rows(QCnt)("Days").ToString & "|" & .Rows(QCnt)("TransType").ToString
                IStr = IStr & .Rows(QCnt)("BuySell").ToString & "|" & .Rows(QCnt)("RRFlag").ToString & "|" & .Rows(QCnt)("TransId").ToString & "|"
                IStr = IStr & .Rows(QCnt)("Duration").ToString & "|"
                ' The doubled bar leaves an empty field between ClientCode and TimeStamp in every
                ' line.
                IStr = IStr & .Rows(QCnt)("ClientCode").ToString & "||" & .Rows(QCnt)("TimeStamp").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' Overwrites PendInstOrdFileName with this reply's lines.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & PendInstOrdFileName, ConsolStr, False)


    End Function
    ''' <summary>
    ''' Admin settings query with AdminPacketRequestId and AdminPacketReplyId. Its header is 78
    ''' bytes, so the header-only test uses 78; a successful reply goes to FillAdminQuery.
    ''' </summary>
    Private Sub BtnAdminSet_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles BtnAdminSet.Click
        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Reply id set before the route is registered.
        PassPacketReplyId = AdminPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The admin schema is built on the first query only.
        Ret = MakeAdminTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(AdminPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, AdminPacketRequestId, AdminPacketReplyId, Me, False, True)
        ' A send length other than 12 is reported as a transmission error.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Admin Settings Query Sent, Waiting for Reply !")

            ExitFlag = False

            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' The admin header is 78 bytes, so a header-only reply is 78 bytes long.
                    If TempArr2.GetLength(0) = 78 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Parsing uses SocketRcvArr.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(AdminPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillAdminQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Admin Settings Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Route unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub
    ''' <summary>
    ''' Adds the four Int32 columns of the admin table once.
    ''' </summary>
    Public Function MakeAdminTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpAdminTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "ProdId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpAdminTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "GroupId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpAdminTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "BuyQty"
        DCol.DataType = Type.GetType("System.Int32")
        tmpAdminTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "SellQty"
        DCol.DataType = Type.GetType("System.Int32")
        tmpAdminTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Decodes admin settings replies, packets of a 78-byte header and up to 27 rows of 16 bytes,
    ''' into tmpAdminTable and rewrites AdminSettFileName under PathStr.
    ''' </summary>
    Public Function FillAdminQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpAdminTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim ColStart As Integer
        Dim NoOfCols As Integer
        Dim tmpFile As String

        Dim DetPacketSize As Integer
        DetPacketSize = 510
        ' Example: 30 rows arrive as 510 + 78 + 3 × 16 = 636 bytes. Ceiling(636 / 510) = 2
        ' headers, and (636 - 2 × 78) / 16 = 30.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 78) / 16
        ' Rows start after the 78-byte header, not 72 as in the other replies.
        Start = 78
        For QCnt = 1 To Total
            DRow = tmpAdminTable.NewRow
            DRow("ProdId") = GetNumber(ReplyArr, Start + AdminFldReplyDet.ProdId, 4)
            DRow("GroupId") = GetNumber(ReplyArr, Start + AdminFldReplyDet.GroupId, 4)
            DRow("BuyQty") = GetNumber(ReplyArr, Start + AdminFldReplyDet.BuyQty, 4)
            DRow("SellQty") = GetNumber(ReplyArr, Start + AdminFldReplyDet.SellQty, 4)
            tmpAdminTable.Rows.Add(DRow)
            Start += 16
            ' 27 rows per packet, and the skip is 78 here: after 27 rows Start is 78 + 432 = 510,
            ' and the skip makes it 588.
            If QCnt Mod 27 = 0 Then Start += 78
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpAdminTable
            For QCnt = 0 To tmpAdminTable.Rows.Count - 1
                IStr = .Rows(QCnt)("ProdId").ToString & "|" & .Rows(QCnt)("GroupId").ToString & "|"
                IStr = IStr & .Rows(QCnt)("BuyQty").ToString & "|" & .Rows(QCnt)("SellQty").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        ' Overwrites AdminSettFileName with this reply's lines.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & AdminSettFileName, ConsolStr, False)

    End Function
    ''' <summary>
    ''' Adds the news columns once; NewsHeadLine allows 40 characters, the full width of the
    ''' headline field.
    ''' </summary>
    Public Function MakeNEWSTbl()
        Dim DCol As New DataColumn
        Dim DRow As DataRow
        Dim Total As Integer

        If tmpNewsTable.Columns.Count > 0 Then Return Nothing

        DCol = New DataColumn
        DCol.ColumnName = "NewsId"
        DCol.DataType = Type.GetType("System.Int32")
        tmpNewsTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NewsPriority"
        DCol.DataType = Type.GetType("System.Int32")
        tmpNewsTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NewsHeadLine"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 40
        tmpNewsTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "StartTimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpNewsTable.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "EndTimeStamp"
        DCol.DataType = Type.GetType("System.String")
        DCol.MaxLength = 8
        tmpNewsTable.Columns.Add(DCol)

    End Function
    ''' <summary>
    ''' Decodes news headline replies, packets of a 74-byte header and up to six 62-byte records,
    ''' into tmpNewsTable and rewrites NEWSHDLNFileName under PathStr.
    ''' </summary>
    Public Function FillNewsQuery(ByRef ReplyArr() As Byte)
        Dim DCol As New DataColumn
        tmpNewsTable.Rows.Clear()
        Dim DRow As DataRow
        Dim Total As Integer
        Dim Start As Integer
        Dim Ret As Object
        Dim PacketLen As Integer
        Dim ContentStart As Integer
        Dim ContentLen As Integer
        Dim tmpStr As String
        Dim i As Integer
        Dim TotalAssetValue As Double
        Dim FinalStr As String
        Dim QCnt As Integer
        Dim ColStart As Integer
        Dim NoOfCols As Integer
        Dim tmpFile As String
        Dim DetPacketSize As Integer
        DetPacketSize = 446
        ' Example: 7 headlines arrive as 446 + 74 + 62 = 582 bytes. Ceiling(582 / 446) = 2
        ' headers, and (582 - 2 × 74) / 62 = 7 records.
        Total = Math.Ceiling(ReplyArr.GetLength(0) / DetPacketSize)

        'Reading Header and Detail Data from Start to End
        Total = (ReplyArr.GetLength(0) - Total * 74) / 62
        ' News records start after a 74-byte header.
        Start = 74
        For QCnt = 1 To Total
            DRow = tmpNewsTable.NewRow
            DRow("NewsId") = GetNumber(ReplyArr, Start + NewsFldReplyDet.NewsId, 4)
            ' Priority is the 2-byte number at offset 4.
            DRow("NewsPriority") = GetNumber(ReplyArr, Start + NewsFldReplyDet.NewsPriority, 2)
            ' The 40-byte headline is decoded as UTF-8 and trimmed before it is stored.
            DRow("NewsHeadLine") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + NewsFldReplyDet.NewsHeadline, 40))
            ' Start and end times are each cut to 8 characters from the 12th of GetTimeStr's text.
            DRow("StartTimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + NewsFldReplyDet.StartTime, 8), False), 12, 8)
            DRow("EndTimeStamp") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, Start + NewsFldReplyDet.EndTime, 8), False), 12, 8)
            tmpNewsTable.Rows.Add(DRow)
            Start += 62
            ' The skip is 74 after every sixth headline: after six, Start is 74 + 372 = 446, and
            ' the skip makes it 520.
            If QCnt Mod 6 = 0 Then Start += 74
        Next
        Dim IStr As String = ""
        Dim ConsolStr As String = ""

        With tmpNewsTable
            For QCnt = 0 To tmpNewsTable.Rows.Count - 1
                IStr = .Rows(QCnt)("NewsId").ToString & "|" & .Rows(QCnt)("NewsPriority").ToString & "|"
                IStr = IStr & .Rows(QCnt)("NewsHeadLine").ToString & "|" & .Rows(QCnt)("StartTimeStamp").ToString & "|"
                IStr = IStr & .Rows(QCnt)("EndTimeStamp").ToString
                ConsolStr = ConsolStr & IStr & vbNewLine
            Next
        End With
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & NEWSHDLNFileName, ConsolStr, False)

    End Function

    ''' <summary>
    ''' News headline query with NewsPacketRequestId and NewsPacketReplyId. Its header is 74 bytes,
    ''' so the header-only test uses 74; a successful reply goes to FillNewsQuery.
    ''' </summary>
    Private Sub BtnNEWSLn_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles BtnNEWSLn.Click

        Dim Ret As Object
        Dim PacketArr(11) As Byte
        Dim TempArr() As Byte
        Dim TempArr2() As Byte
        Dim SendLength As Integer
        Dim ExtraCnt As Integer
        Dim ReadType As Boolean
        Dim LoopCnt As Integer
        Dim RowCnt As Integer
        Dim i As Integer
        Dim TempCap As String

        Panel1.Enabled = False
        UMSRouteObj = New UMSRoute
        ' Reply id set before the route is registered.
        PassPacketReplyId = NewsPacketReplyId
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        ' The news schema is built on the first query only.
        Ret = MakeNEWSTbl()

        'Form the Packet Arr to Be Sent to Server
        'MsgLength

        TempArr = GetInt2ByteArr(8)
        Array.Copy(TempArr, 0, PacketArr, 0, 4)
        TempArr = GetInt2ByteArr(NewsPacketRequestId)
        Array.Copy(TempArr, 0, PacketArr, 4, 4)
        TempArr = GetInt2ByteArr(5000)
        Array.Copy(TempArr, 0, PacketArr, 8, 4)
        Me.Tag = New Button
        SocketRcvArr = New Byte(-1) {}
        SendLength = MITAREN_MsgBridge.DispatchMsg(PacketArr, NewsPacketRequestId, NewsPacketReplyId, Me, False, True)
        ' A send length other than 12 skips the wait and reports an error.
        If SendLength = PacketArr.Length Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get News Headline Query Sent, Waiting for Reply !")

            ExitFlag = False

            ReadType = False
            While ExitFlag = False
                If Me.Tag.GetType.IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button
                    If ReadType = False Then
                        ReDim Preserve TempArr2(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, 0, TempArr.GetLength(0))
                    Else
                        ReDim Preserve TempArr2(TempArr2.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, TempArr2, TempArr2.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    ReadType = True
                    ' 74 bytes, the news header size, means a header-only reply.
                    If TempArr2.GetLength(0) = 74 Then ExitFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Parsing uses SocketRcvArr.
            TempArr2 = SocketRcvArr
            ReadType = IIf(TempArr2.Length = 0, False, True)
            'Parse Auto Update Packet
            MITAREN_MsgBridge.RemoveMsgNode(NewsPacketReplyId)
            If ReadType Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, TempArr2) = eFBStatus.eFBStatus_Success Then
                    Call FillNewsQuery(TempArr2)
                End If
            Else
                Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get News Headline Query Processed!")
            End If
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' Route unregistered and released before Panel1 is enabled.
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        UMSRouteObj = Nothing
        Panel1.Enabled = True
    End Sub


    ''' <summary>
    ''' Runs for each message routed to UMSRouteObj. It ends the wait only when a 1605 message
    ''' carries, at offset 24, the reply id of the query now waiting.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim MsgDetail As String = ""
        Dim ReadArr() As Byte

        ' Fetch is called on every event, before the type and id are tested.
        ReadArr = UMSRouteObj.Fetch
        ' Example: with PassPacketReplyId at 1506 during a trade query, a 1605 message holding
        ' 1501 at offset 24 leaves the wait running, and one holding 1506 ends it.
        If UMSType = 1605 And GetNumber(ReadArr, 24, 4) = PassPacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the shared color values onto Panel1, lblHDFG, Label1 to Label11, the query buttons,
    ''' BtnSPrice and lblReplyText; it returns True on every call.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel1.BackColor = RegularPanel_BackColor
        lblHDFG.ForeColor = Para_Label_ForeColor
        lblHDFG.BackColor = Para_Label_BackColor

        Label1.ForeColor = Para_Label_ForeColor
        Label1.BackColor = Para_Label_BackColor
        Label2.ForeColor = Para_Label_ForeColor
        Label2.BackColor = Para_Label_BackColor
        Label3.ForeColor = Para_Label_ForeColor
        Label3.BackColor = Para_Label_BackColor
        Label4.ForeColor = Para_Label_ForeColor
        Label4.BackColor = Para_Label_BackColor
        Label5.ForeColor = Para_Label_ForeColor
        Label5.BackColor = Para_Label_BackColor
        Label6.ForeColor = Para_Label_ForeColor
        Label6.BackColor = Para_Label_BackColor
        Label7.ForeColor = Para_Label_ForeColor
        Label7.BackColor = Para_Label_BackColor
        Label8.ForeColor = Para_Label_ForeColor
        Label8.BackColor = Para_Label_BackColor
        Label9.ForeColor = Para_Label_ForeColor
        Label9.BackColor = Para_Label_BackColor
        Label10.ForeColor = Para_Label_ForeColor
        Label10.BackColor = Para_Label_BackColor
        Label11.ForeColor = Para_Label_ForeColor
        Label11.BackColor = Para_Label_BackColor
        ' Buttons
        BtnPendOrd.ForeColor = Reg_Button_ForeColor
        BtnPendOrd.BackColor = Reg_Button_BackColor

        BtnPendInstOrd.ForeColor = Reg_Button_ForeColor
        BtnPendInstOrd.BackColor = Reg_Button_BackColor

        BtnPendStkLsOrd.ForeColor = Reg_Button_ForeColor
        BtnPendStkLsOrd.BackColor = Reg_Button_BackColor

        BtnRetOrd.ForeColor = Reg_Button_ForeColor
        BtnRetOrd.BackColor = Reg_Button_BackColor

        BtnRetInstOrd.ForeColor = Reg_Button_ForeColor
        BtnRetInstOrd.BackColor = Reg_Button_BackColor

        BtnRetStkLsOrd.ForeColor = Reg_Button_ForeColor
        BtnRetStkLsOrd.BackColor = Reg_Button_BackColor

        BtnTrade.ForeColor = Reg_Button_ForeColor
        BtnTrade.BackColor = Reg_Button_BackColor

        BtnPOSXfer.ForeColor = Reg_Button_ForeColor
        BtnPOSXfer.BackColor = Reg_Button_BackColor

        BtnERT.ForeColor = Reg_Button_ForeColor
        BtnERT.BackColor = Reg_Button_BackColor

        BtnAdminSet.ForeColor = Reg_Button_ForeColor
        BtnAdminSet.BackColor = Reg_Button_BackColor

        ' BtnSPrice takes the button colors here; no click handler for it appears in this form.
        BtnSPrice.ForeColor = Reg_Button_ForeColor
        BtnSPrice.BackColor = Reg_Button_BackColor
        BtnNEWSLn.ForeColor = Reg_Button_ForeColor
        BtnNEWSLn.BackColor = Reg_Button_BackColor

        lblReplyText.ForeColor = ReplyText_ForeColor
        lblReplyText.BackColor = ReplyText_BackColor

        Return True

    End Function

End Class
