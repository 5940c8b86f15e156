' Queries and squares off client positions on this form, and lays out the byte offsets of the
' messages involved and the columns of its two grids. btnQrySel_Click builds a position request
' from the active MainGrid row, sends it through Init.NIML_MsgBridge and polls Me.Tag with
' Application.DoEvents until reply packets arrive or ExitFlag is set, then hands the reply to
' FillGridData and ConfMainGrid. SquareOffOrder prices an opposite-side order from the Init.MWArr
' depth using GetBestPrice, sends it the same way, and logs an accepted order through SaveToFile.
' Me.Tag, ExitFlag and Timer1 are state that both flows share, so only one request can be awaited
' at a time.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Partial Public Class frmQR_ClientwisePosition
    Inherits System.Windows.Forms.Form

#Region "Defines"

#Region "ClientwiseListEnum's"

    ''' <summary>
    ''' Offset from cSendArrOffset where btnQrySel_Click writes the 4-byte client code of the
    ''' position request.
    ''' </summary>
    Public Enum ClientListDet
        ClientCode = 0
        TotSize = 12
    End Enum

    ''' <summary>
    ''' Byte offsets of the client list request; Filler at 23 takes the last byte of the 24-byte
    ''' TotSize.
    ''' </summary>
    Enum ClientListReqest
        MsgId = 1487
        MsgType = 4
        MsgTag = 8
        GroupId = 12
        MemCode = 16
        Filler = 23
        TotSize = 24
    End Enum

    ''' <summary>
    ''' Offsets in the client list reply header; its TotSize of 72 is the length btnQrySel_Click
    ''' treats as a complete reply with nothing else to append.
    ''' </summary>
    Enum ClientListReply
        MsgId = 1587
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        NoofRec = 70
        TotSize = 72
        PacketRepCount = 36
    End Enum

    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        PrCount = 68
        TotSize = 72
        PacketRepCount = 15
    End Enum
    ''' <summary>
    ''' One 28-byte reply record: four 4-byte fields at 0, 4, 8 and 12, then ClientCode filling
    ''' bytes 16 to 27.
    ''' </summary>
    Enum FldReplyDet
        SeriesId = 0
        SellQty = 4
        BuyQty = 8
        GroupId = 12
        ClientCode = 16
        TotSize = 28
    End Enum
#End Region


    ''' <summary>
    ''' The record count is a 2-byte field at 230, so the first record starts at 230 + 2 = 232,
    ''' where eClientOpenPosReplyDet.ContractId begins.
    ''' </summary>
    Enum eClientOpenPosReply
        ClientOpenPosDetCount = 230
        ClientOpenPosDetCount_Len = 2
        TotalLen = 2
    End Enum

    ''' <summary>
    ''' Each offset is the previous one plus that field's length: 232+4=236, …, 252+25=277,
    ''' 277+1=278, and 278+4=282 ends the record, giving TotalLen 282-232 = 50.
    ''' </summary>
    Enum eClientOpenPosReplyDet
        ContractId = 232
        TotSellQty = 236
        SellQty = 240
        TotBuyQty = 244
        BuyQty = 248
        ClientCd = 252
        ClientType = 277
        BlockedQty = 278

        ContractId_Len = 4
        TotSellQty_Len = 4
        SellQty_Len = 4
        TotBuyQty_Len = 4
        BuyQty_Len = 4
        ClientCd_Len = 25
        ClientType_Len = 1
        BlockedQty_Len = 4
        TotalLen = 50
    End Enum

    ''' <summary>
    ''' The request's 4-byte client field at 70 ends exactly where the 1-byte client type starts, at
    ''' 74.
    ''' </summary>
    Enum eClientOpenPosReq
        ClientCd = 70
        ClientType = 74
        ClientCd_Len = 4
        ClientType_Len = 1
    End Enum

    ''' <summary>
    ''' Column indices of MainGrid; TotCols is 16, the count of the columns above it. SquareOffOrder
    ''' reads NetQuantity, SeriesId and ClientCode from these positions.
    ''' </summary>
    Enum cMainGrid
        GroupId = 0
        ClientCode
        Symbol
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        TotBuyQuantity
        BuyQuantity
        TotSellQuantity
        SellQuantity
        NetQuantity
        BlockedQty
        SeriesId
        RemQty
        TotCols
    End Enum

    ''' <summary>
    ''' Column indices of SpreadGrid; TotCols likewise evaluates to 16.
    ''' </summary>
    Enum cSpreadGrid
        GroupId = 0
        ClientCode
        BadlaType
        NrMthSeriesCode
        FrMthSeriesCode
        SpreadQty
        SpreadPrice
        AvaQty
        AvaPrice
        Profit
        MaxQty
        MaxPrice
        MaxProfit
        NrMthSeriesId
        FrMthSeriesId
        SpreadSeriesId
        TotCols
    End Enum

#End Region

#Region "Supporting functions"

    ''' <summary>
    ''' Appends one pipe-separated line describing a sent order and its reply to a pending-order
    ''' file under Init.PathStr, then has Start reload that file. SenderArr must already be
    ''' decrypted, since fields are read at fixed offsets after cSendArrOffset. The calls in this
    ''' file pass "O" or "N", so they take the second branch.
    ''' </summary>
    Function SaveToFile(ByVal SenderArr() As Byte, ByRef ReplyArr() As Byte, ByVal ClientType As String, ByVal OrdType As String)

        Dim strLine As String


        If ClientType = "I" Then
            Dim i As Integer
            i = 0
            ' The "I" branch writes a literal "0" as its fourth field and ends with the first 10
            ' characters of the reply time string, while the other branch writes the quantity at
            ' +4 twice and adds the client type byte at +52.
            strLine = Utility.GetNumber(SenderArr, Init.cSendArrOffset + 0, 4).ToString + "|"
            strLine &= Utility.GetNumber(SenderArr, Init.cSendArrOffset + 4, 4).ToString + "|"
            strLine &= Utility.GetNumberBoth(SenderArr, Init.cSendArrOffset + 8, 4).ToString + "|"
            strLine &= "0" + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 48, 3)) + "|"
            strLine &= Utility.GetNumber(SenderArr, Init.cSendArrOffset + 18, 2).ToString + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 54, 1)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 96, 1)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 72, 16)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 36, 12)) + "|"
            ' Mid is 1-based, so this takes 8 characters starting at the 12th character of the
            ' formatted reply time.
            strLine &= Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 53, 1)) + "|"
            strLine &= Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 1, 10)
            strLine &= vbCrLf
            My.Computer.FileSystem.WriteAllText(Init.PathStr + "\DL_PEND_INST_ORD.dat", strLine, True)
        Else
            strLine = ""
            strLine = Utility.GetNumber(SenderArr, Init.cSendArrOffset + 0, 4).ToString + "|"
            strLine &= Utility.GetNumber(SenderArr, Init.cSendArrOffset + 4, 4).ToString + "|"
            strLine &= Utility.GetNumber(SenderArr, Init.cSendArrOffset + 4, 4).ToString + "|"
            strLine &= Utility.GetNumberBoth(SenderArr, Init.cSendArrOffset + 8, 4).ToString + "|"
            strLine &= Utility.GetNumber(SenderArr, Init.cSendArrOffset + 18, 2).ToString + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 54, 1)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 53, 1)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 72, 16)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 48, 3)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 36, 12)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(SenderArr, Init.cSendArrOffset + 52, 1)) + "|"
            strLine &= Utility.GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 96, 1)) + "|"
            strLine &= Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, 88, 8), False), 12, 8)
            strLine &= vbCrLf
            My.Computer.FileSystem.WriteAllText(Init.PathStr + "\DL_PEND_ORD.dat", strLine, True)
        End If

        ' Runs after either branch, so the pending-order list is reloaded whichever file received
        ' the line.
        Start.ReReadPendOrdFile()
    End Function

    ''' <summary>
    ''' Walks up to five market-watch levels, adding their quantities until the running total covers
    ''' |Qty|, and returns the last non-zero price seen. A positive Qty uses the bids and a negative
    ''' one the offers. For bids of 100@50 and 200@49 with Qty 250, the total is 100 at 50 and then
    ''' 300 ≥ 250 at 49, so 49 is returned. If all five levels cannot cover the quantity, the
    ''' deepest non-zero price is returned, and 0 if no level has a price.
    ''' </summary>
    Function GetBestPrice(ByVal Qty As Integer, ByVal SeriesId As Integer) As Decimal
        Dim Indx As Integer
        Dim Indx2 As Integer
        Dim TotalQty As Integer
        GetBestPrice = 0
        TotalQty = 0
        ' SeriesId must be in market watch; SquareOffOrder checks for index -1 before calling
        ' here.
        Indx = Utility.GetMWArrIdx(SeriesId)
        If (Qty > 0) Then
            For Indx2 = 0 To 4
                TotalQty += Init.MWArr(Indx).BBOArr(Indx2).BuyQty
                If (Init.MWArr(Indx).BBOArr(Indx2).BuyPrice <> 0) Then GetBestPrice = Init.MWArr(Indx).BBOArr(Indx2).BuyPrice
                If (TotalQty >= Qty) Then Exit For
            Next
        Else
            For Indx2 = 0 To 4
                TotalQty += Init.MWArr(Indx).BBOArr(Indx2).SellQty
                If (Init.MWArr(Indx).BBOArr(Indx2).SellPrice <> 0) Then GetBestPrice = Init.MWArr(Indx).BBOArr(Indx2).SellPrice
                If (TotalQty >= Math.Abs(Qty)) Then Exit For
            Next
        End If
    End Function

#End Region

#Region "Square Off"

    Private Sub btnSquareOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSquareOff.Click

        ' The button is the best-price square-off, the same as the menu item.
        SquareOffOrderToolStripMenuItem_Click(SquareOffOrderToolStripMenuItem, New System.EventArgs)

    End Sub

    Private Sub SquareOffOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SquareOffOrderToolStripMenuItem.Click
        If MainGrid.Sheets(0).ActiveRowIndex <> -1 Then SquareOffOrder(MainGrid.Sheets(0).ActiveRowIndex, True)
    End Sub

    ''' <summary>
    ''' Sends the order (1201, answered by 1301) that closes the open position of a MainGrid row: a
    ''' long position is sold to the bids and a short one bought from the offers. At best price the
    ''' quantity is what the best level holds; otherwise it is the whole position, priced at the
    ''' deepest level it needs (GetBestPrice). An accepted order is added to the pending orders.
    ''' </summary>
    Private Sub SquareOffOrder(ByVal CurrRow As Integer, ByVal BestPriceFlag As Boolean)
        Dim SenderArr() As Byte = Utility.GetSendArr(1201)
        Dim ReplyArr() As Byte
        Dim NetQty As Integer = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.NetQuantity).Value
        Dim SeriesId As Integer = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.SeriesId).Value
        Dim ClientCode As String = Trim(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ClientCode).Text)
        ' "OWN" in any case marks the member's own account ("O"); every other code is sent as "N".
        Dim ClientType As String = If(ClientCode.ToUpper = "OWN", "O", "N")
        Dim OrderQty As Integer = Math.Abs(NetQty)
        Dim OrderPrice As Integer
        Dim MWIdx As Integer = Utility.GetMWArrIdx(SeriesId)

        If NetQty = 0 Or MWIdx = -1 Then Exit Sub
        ' At best price the order is capped at the quantity of level 0 on the opposite side. For
        ' NetQty -300 with 100 offered at the best level, 100 is bought.
        If BestPriceFlag Then OrderQty = Math.Min(OrderQty, If(NetQty > 0, Init.MWArr(MWIdx).BBOArr(0).BuyQty, Init.MWArr(MWIdx).BBOArr(0).SellQty))
        ' When the best level is empty, OrderQty is 0, the price stays 0, and the error below is
        ' shown instead of sending a zero-priced order.
        If OrderQty > 0 Then OrderPrice = GetBestPrice(Math.Sign(NetQty) * OrderQty, SeriesId)
        If OrderPrice = 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No opposit order on Marketwatch")
            Exit Sub
        End If

        ' The order layout after cSendArrOffset, as SaveToFile reads it back.
        Array.Copy(Utility.GetInt2ByteArr(SeriesId), 0, SenderArr, cSendArrOffset + 0, 4)
        Array.Copy(Utility.GetInt2ByteArr(OrderQty), 0, SenderArr, cSendArrOffset + 4, 4)
        Array.Copy(Utility.GetInt2ByteArr(OrderPrice), 0, SenderArr, cSendArrOffset + 8, 4)
        Array.Copy(Utility.GetInt2ByteArr(OrderQty), 0, SenderArr, cSendArrOffset + 12, 4)     ' Disclosed Quantity
        Array.Copy(Utility.GetShort2ByteArrBE(0), 0, SenderArr, cSendArrOffset + 16, 2)
        Array.Copy(Utility.GetShort2ByteArrBE(1), 0, SenderArr, cSendArrOffset + 18, 2)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(Space(16)), 0, SenderArr, cSendArrOffset + 20, 16)
        ' The own account is sent as "own"; the code is NUL-padded to 12 bytes, and only the first
        ' 12 bytes are copied, so a longer code is cut off.
        Array.Copy(System.Text.Encoding.UTF8.GetBytes(If(ClientType = "O", "own", ClientCode).PadRight(12, Chr(0))), 0, SenderArr, cSendArrOffset + 36, 12)
        Array.Copy(System.Text.Encoding.UTF8.GetBytes("GFD"), 0, SenderArr, cSendArrOffset + 48, 3)
        SenderArr(cSendArrOffset + 52) = Asc(ClientType)
        SenderArr(cSendArrOffset + 53) = Asc("P")
        ' A long position (NetQty > 0) is closed with a sell, a short one with a buy.
        SenderArr(cSendArrOffset + 54) = Asc(If(NetQty > 0, "S", "B"))
        SenderArr(cSendArrOffset + 55) = Asc("N")
        SenderArr(cSendArrOffset + 56) = Asc("N")

        ' A Button in Tag means that no reply has arrived yet; the reply path is expected to
        ' replace it with the reply bytes, which the loop below detects through IsArray.
        Me.Tag = New Button
        ' The send succeeded only if the bridge reports the whole array length as sent.
        If Init.NIML_MsgBridge.DispatchMsg(SenderArr, 1201, 1301, Me, True, True) = SenderArr.Length Then
            ' The bridge encrypted the request in place; SaveToFile reads it in the clear.
            DecryptSendArr(SenderArr)
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Square Off Order Sent, Waiting for Reply !")
            ExitFlag = False
            ' DoEvents keeps the form responsive and lets the reply be delivered while this
            ' handler waits; the wait also ends when ExitFlag becomes true.
            While Not (Me.Tag.GetType.IsArray Or ExitFlag)
                Application.DoEvents()
            End While
            If Me.Tag.GetType.IsArray Then
                ReplyArr = Me.Tag
                ' Only a reply that UpdateFBStatus judges successful is logged as a pending order.
                If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then SaveToFile(SenderArr, ReplyArr, ClientType, "L")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
    End Sub

#End Region

#Region "Query Selected Button"

    Private Sub btnQrySel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQrySel.Click

        Dim SenderArr() As Byte
        Dim SendLen As Integer
        Dim ReplyArr() As Byte
        Dim Indx As Integer
        Dim Series As String
        Dim ClientCode As String
        Dim ClientType As String
        Dim FulReplyArr() As Byte
        Dim ReplyData As Boolean

        ' Records which reply id this form is now waiting for.
        CurrReq = PacketReplyId

        Indx = MainGrid.Sheets(0).ActiveRowIndex
        If (MainGrid.Sheets(0).RowCount > 0) Then
            ' Series is taken from the ClientCode column and ClientCode from the GroupId column of
            ' the active row.
            Series = MainGrid.Sheets(0).Cells(Indx, cMainGrid.ClientCode).Text
            ClientCode = MainGrid.Sheets(0).Cells(Indx, cMainGrid.GroupId).Text
        Else
            Exit Sub
        End If
        If (ClientCode.Trim.Length = 0) Then Exit Sub

        btnQuery.Enabled = False
        btnQrySel.Enabled = False
        btnClose.Enabled = False

        SenderArr = Utility.GetSendArr(PacketRequestId)
        Dim tempArr() As Byte

        ' "ALL" is sent as four 0xFF bytes in the client field instead of a number.
        If (ClientCode = "ALL") Then

            tempArr = Utility.GetInt2ByteArr(0)
            tempArr(0) = 255
            tempArr(1) = 255
            tempArr(2) = 255
            tempArr(3) = 255

            Array.Copy(Sourcearray:=tempArr, Sourceindex:=0, destinationArray:=SenderArr, destinationindex:=Init.cSendArrOffset + ClientListDet.ClientCode, length:=4)
        Else
            ' IndexOf is 0-based and Mid is 1-based, so +2 starts just after the first "p". For
            ' "Grp7", IndexOf gives 2, Mid from 4 yields "7", and 7 is sent. Without a "p", the
            ' whole text goes to Val, which yields 0 if it starts with a letter.
            tempArr = Utility.GetInt2ByteArr(CInt(Val(Mid(ClientCode, (ClientCode.IndexOf("p") + 2)))))

            Array.Copy(Sourcearray:=tempArr, Sourceindex:=0, destinationArray:=SenderArr, destinationindex:=Init.cSendArrOffset + ClientListDet.ClientCode, length:=4)
        End If


        ' The client type goes at +4: "O" for the member's own account, "N" for any other client.
        ClientType = IIf(Trim(Series).ToUpper = "OWN", "O", "N")
        SenderArr(Init.cSendArrOffset + 4) = Asc(Trim(ClientType))

        tempArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)


        ' The member code fills the bytes from +5 up to the series field at +12.
        Array.Copy(Sourcearray:=tempArr, _
                            sourceindex:=0, _
                            destinationArray:=SenderArr, _
                            destinationindex:=Init.cSendArrOffset + 5, _
                            length:=Init.MemberCd.Length)

        ' The series text is NUL-padded to 12 bytes before it is copied to +12.
        tempArr = System.Text.Encoding.UTF8.GetBytes(Trim(Series) + Space(12 - Trim(Series).Length).Replace(" ", Chr(0)))

        Array.Copy(Sourcearray:=tempArr, _
                            sourceindex:=0, _
                            destinationArray:=SenderArr, _
                            destinationindex:=Init.cSendArrOffset + 12, _
                            length:=12)

        Me.Tag = New Button
        ' Emptied before sending, so after the wait an empty Init.SocketRcvArr means that no reply
        ' data came.
        Init.SocketRcvArr = New Byte() {}

        SendLen = Init.NIML_MsgBridge.DispatchMsg(SenderArr, PacketRequestId, PacketReplyId, Me, False, True)
        If (SendLen = SenderArr.Length) Then
            Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            Timer1.Start()
            ExitFlag = False
            ReplyData = False
            ' Each reply packet found in Tag is appended to FulReplyArr, and Tag is reset so the
            ' next packet can be seen. Timer1 is stopped while a packet is handled and restarted
            ' after it.
            Do While ExitFlag = False

                If (Me.Tag.GetType.IsArray) Then
                    Timer1.Stop()

                    ReplyArr = Me.Tag
                    Me.Tag = New Button
                    If (ReplyData = False) Then
                        ReDim Preserve FulReplyArr(0 To ReplyArr.GetLength(0) - 1)
                        Array.Copy(Sourcearray:=ReplyArr, Sourceindex:=0, destinationArray:=FulReplyArr, destinationindex:=0, length:=ReplyArr.GetLength(0))
                    Else
                        ReDim Preserve FulReplyArr(0 To FulReplyArr.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(Sourcearray:=ReplyArr, Sourceindex:=0, destinationArray:=FulReplyArr, destinationindex:=FulReplyArr.GetLength(0) - ReplyArr.GetLength(0), length:=ReplyArr.GetLength(0))
                    End If
                    ReplyData = True
                    ' An accumulated length of exactly 72 bytes, the reply header size, ends the
                    ' wait at once; otherwise the loop runs until ExitFlag is set.
                    If (FulReplyArr.GetLength(0) = 72) Then
                        ExitFlag = True
                    End If
                    Timer1.Start()
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop
            Timer1.Stop()
            ' The reply that is judged and filled into the grid is Init.SocketRcvArr, not the
            ' packets accumulated above.
            FulReplyArr = Init.SocketRcvArr

            ReplyData = IIf(FulReplyArr.Length = 0, False, True)

            ' Unregisters the reply id with the bridge before the reply is processed.
            Init.NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If (ReplyData = True) Then
                If (Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, FulReplyArr) = Init.eFBStatus.eFBStatus_Success) Then
                    FillGridData(FulReplyArr)
                    ConfMainGrid()
                End If
            Else
                ' No data is reported as a processed query rather than an error.
                Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If
        Else
            Utility.UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' The buttons disabled before sending are enabled again on both the sent and the failed
        ' path; the early exits above return before they are disabled.
        btnQuery.Enabled = True
        btnQrySel.Enabled = True
        btnClose.Enabled = True
    End Sub


    Private Sub SquareOffMaxQuantityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SquareOffMaxQuantityToolStripMenuItem.Click


        Dim SheetMain As SheetView
        Dim iRow As Integer

        SheetMain = MainGrid.Sheets(0)

        iRow = SheetMain.ActiveRowIndex

        If (iRow = -1) Then
            GoTo Line_exit
        End If

        ' False sends the whole open position, priced as deep in the book as needed, instead of
        ' only the best level's quantity.
        SquareOffOrder(iRow, False)

Line_exit:

        SheetMain = Nothing

    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Grouping applies to whichever grid is visible, with MainGrid checked first; the matching
        ' Conf routine then reconfigures that grid.
        If (MainGrid.Visible = True) Then
            Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
            ConfMainGrid()
        ElseIf (SpreadGrid.Visible = True) Then
            Utility.SetGrouping(llGrouping, SpreadGrid, lblGroupingPolicy, cbGroupingPolicy)
            ConfSpreadGrid()
        End If
    End Sub
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        If (MainGrid.Visible = True) Then
            Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
        ElseIf (SpreadGrid.Visible = True) Then
            Utility.ApplyGroupingPolicy(SpreadGrid, cbGroupingPolicy)
        End If
    End Sub

#End Region



    ''' <summary>
    ''' Applies the clsCustColor theme to the header, labels, combo box, link labels, buttons and
    ''' both grids; the result is always True.
    ''' </summary>
    Function SetColor() As Boolean
        'Header
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        'Label Set Color()
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor

        'Combo Box Color
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        'Link Label Color
        llGrouping.ForeColor = clsCustColor.Link_ForeColor
        llGrouping.BackColor = clsCustColor.Link_BackColor
        llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
        llGrouping.LinkColor = clsCustColor.Link_LinkColor
        llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        LinkLabel1.BackColor = clsCustColor.Link_BackColor
        LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        'Button Panel Color
        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        'Button
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        btnSquareOff.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSquareOff.BackColor = clsCustColor.ActionButton_BackColor

        btnQrySel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnQrySel.BackColor = clsCustColor.ActionButton_BackColor

        btnQuery.ForeColor = clsCustColor.ActionButton_ForeColor
        btnQuery.BackColor = clsCustColor.ActionButton_BackColor

        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor

        'Label ReplyText
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        'Grid
        clsCustColor.SetGridSkin(MainGrid)
        clsCustColor.SetGridSkin(SpreadGrid)

        Return True
    End Function
End Class
