' Covers four jobs on the client-wise position form: incremental search in combo boxes, a blocking
' client-list query over the message bridge, a spread grid built by pairing opposite positions in
' the main grid, and best-price and max-quantity profit columns computed from market-watch and
' spread-series depth. FillSpreadGrid writes each spread row and then calls the four-argument
' GetAvaQty_AvaPrice and GetMaxQty_MaxPrice for it. RefreshTimer repeats those two calls while
' UpdateFlag is raised. The square-off menu items read the resulting columns and store a closing
' order through SquareOffBadl, and the export rebuilds tmpTableSpread from the same grid. Shared
' form state includes FindStr for searching, and ExitFlag with Me.Tag for waiting on a reply.
Imports FarPoint.Win.Spread

Partial Public Class frmQR_ClientwisePosition
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' FindStr persists across keystrokes, so each key extends or trims one search prefix until
    ''' FindHelp_Enter clears it. ComboBox.FindString matches the first item that starts with the
    ''' text, ignoring case. With items "ABC" and "ABD", typing A then B selects "ABC". A following
    ''' X finds nothing, so the X is dropped and "ABC" stays selected.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Index As Integer
        Dim cbo As ComboBox
        cbo = sender

        '**************************************************
        '* incremental searching for combo box
        '* look for a match as letters are typed
        '* the match is highlighted by Selection
        '*************************************************

        ' Alpha numeric, punctuation or white space key pressed
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            ' The prefix grows only for printable keys. Control keys such as backspace go to the
            ' branch further down.
            FindStr = FindStr & e.KeyChar 'add to the find string
            Index = cbo.FindString(FindStr)
            If Index = -1 Then 'if nothing found
                ' When no item starts with the longer text, the new character is removed again.
                ' FindStr therefore always remains the longest prefix that still matches, and the
                ' selection is left unchanged.
                If Len(FindStr) > 0 Then FindStr = Mid(FindStr, 1, Len(FindStr) - 1) 'remove the last character
            Else
                cbo.SelectedIndex = Index
            End If
            ' Marking the key handled keeps the combo box from inserting the character itself,
            ' which would overwrite the highlighted text.
            e.Handled = True
        End If

        'backspace key pressed or ctrl-h
        If ((Asc(e.KeyChar) = 8)) Then
            If Len(FindStr) > 0 Then FindStr = Mid(FindStr, 1, Len(FindStr) - 1) 'remove last character
            ' A non-zero length converts to True here, so this branch runs while some prefix
            ' remains.
            If FindStr.Length Then 'if more letters
                Index = cbo.FindString(FindStr)
                If Index <> -1 Then cbo.SelectedIndex = Index
                e.Handled = True
            Else
                ' With the prefix emptied, the selection returns to the first item. This expects
                ' the list to hold at least one item.
                cbo.SelectedIndex = 0
                e.Handled = True
            End If
        End If
        ' Highlighting exactly the typed length shows the matched prefix inside the selected
        ' item's text.
        cbo.SelectionLength = FindStr.Length

    End Sub

    ''' <summary>
    ''' Each time the control is entered, the search starts over from an empty prefix.
    ''' </summary>
    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        FindStr = ""
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Raising ExitFlag ends the DoEvents wait loop in GetClientList.
        ExitFlag = True
    End Sub

    Private Sub GetClientList()
        Dim MsgArr() As Byte
        Dim TempArr() As Byte
        Dim FullSocketRcvArr() As Byte
        Dim AppendFlag As Boolean
        Dim L_Integer As Integer
        Dim Ret_Code As Integer
        Dim ScripCode As String

        ' The query is sent only for a code that passes this check and the Select Case below. Any
        ' other code returns before anything is registered or sent.
        If ScripCode = "ALL" Then Return

        Select Case ScripCode
            Case "N"   'Nifty Code
                ' IndexOf is zero-based and Mid is one-based, so adding 2 starts one character
                ' after the "p". For "xp42", IndexOf gives 1, Mid starts at 3 and yields "42", and
                ' Val gives 42.
                L_Integer = Val(Mid(ScripCode, ScripCode.IndexOf("p") + 2))
            Case Else
                Return
        End Select

        ' CurrReq records the reply code that this request expects. The same code is passed to
        ' DispatchMsg and later removed with RemoveMsgNode.
        CurrReq = 1587

        UMSRouteObj = New UMSRoute

        ' The route registered here is removed at the end of the method on every path that gets
        ' past the early returns, so the register does not grow with each query.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' The send layout is: bytes 0 to 3 after cSendArrOffset hold the integer, and bytes 4 to
        ' 10 hold the member code.
        MsgArr = Utility.GetSendArr(1487)

        TempArr = Utility.GetInt2ByteArr(L_Integer)

        Array.Copy(TempArr, 0, MsgArr, Init.cSendArrOffset + 0, 4)
        ' Padding guarantees 7 source bytes for the Array.Copy below. A longer code contributes
        ' only its first 7 encoded bytes.
        If Init.MemberCd.Length < 7 Then 'MemberCd padded to 7 characters
            TempArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd & Space(7 - Init.MemberCd.Length))
        Else
            TempArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)
        End If
        Array.Copy(TempArr, 0, MsgArr, Init.cSendArrOffset + 4, 7)

        ' Me.Tag acts as a mailbox. A non-array placeholder means no chunk is waiting, and the
        ' loop below takes any byte array found there as the next chunk.
        Me.Tag = New Button

        ' Clearing the shared receive buffer before dispatch makes sure an empty buffer after the
        ' wait means no reply arrived.
        Init.SocketRcvArr = New Byte() {}

        Ret_Code = Init.MITAREN_MsgBridge.DispatchMsg(MsgArr, 1487, 1587, Me, False, True)
        ' DispatchMsg reports how many bytes it sent. Anything short of the whole message is
        ' treated as a transmission error.
        If Ret_Code = MsgArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Client List Query Sent, Waiting for Reply !")
            ExitFlag = False
            AppendFlag = False
            ' The loop pumps window messages so that timers and reply handlers can run on this
            ' thread. It ends only when ExitFlag is set, for example by Timer1.
            While Not ExitFlag
                If Me.Tag.GetType().IsArray Then
                    TempArr = Me.Tag
                    Me.Tag = New Button

                    If Not AppendFlag Then
                        ' The first chunk sizes the buffer exactly. ReDim Preserve on an
                        ' unallocated array simply allocates it.
                        ReDim Preserve FullSocketRcvArr(TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, FullSocketRcvArr, 0, TempArr.GetLength(0))
                    Else
                        ' A later chunk is appended after the existing bytes. With 10 bytes held
                        ' and a 6-byte chunk, the buffer grows to 16 and the copy starts at 16 - 6
                        ' = 10.
                        ReDim Preserve FullSocketRcvArr(FullSocketRcvArr.GetLength(0) + TempArr.GetLength(0) - 1)
                        Array.Copy(TempArr, 0, FullSocketRcvArr, FullSocketRcvArr.GetLength(0) - TempArr.GetLength(0), TempArr.GetLength(0))
                    End If
                    AppendFlag = True
                End If
                Application.DoEvents()
            End While
            FullSocketRcvArr = Init.SocketRcvArr
            ' AppendFlag is reused here to mean that a non-empty reply is present.
            AppendFlag = IIf(FullSocketRcvArr.Length = 0, False, True)

            ' The pending reply node is dropped whether or not a reply arrived.
            Init.MITAREN_MsgBridge.RemoveMsgNode(1587)
            If AppendFlag Then
                ' The reply's own status decides the outcome. Only a success status passes the
                ' reply to FillClientCodeList. A failure, or no reply at all, passes an empty
                ' array.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, FullSocketRcvArr) = Init.eFBStatus.eFBStatus_Success Then
                    If AppendFlag Then
                        FillClientCodeList(FullSocketRcvArr)
                    End If
                Else
                    FullSocketRcvArr = New Byte() {}
                    FillClientCodeList(FullSocketRcvArr)
                End If
            Else
                FullSocketRcvArr = New Byte() {}
                FillClientCodeList(FullSocketRcvArr)
            End If
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Walks the record offsets of a paged reply. The record count is read at offset 70 and records
    ''' start at offset 72, 12 bytes apart. After every 36th record, the offset jumps to the start
    ''' of the next packet, at i / 36 * RepPacketSize + 72. At i = 36, for example, k becomes
    ''' RepPacketSize + 72. The function returns True for any input.
    ''' </summary>
    Public Function FillClientCodeList(ByVal ReplyArr() As Byte) As Boolean
        Dim MsgLen As Integer
        Dim i As Integer
        Dim k As Integer
        Dim tDataColumn As DataColumn

        tDataColumn = New DataColumn

        MsgLen = Utility.GetDLRows(ReplyArr, 70)
        k = 72
        For i = 1 To MsgLen 'clientcode
            k = k + 12
            ' The division is exact here because the line only runs when i is a multiple of 36.
            If (i Mod 36 = 0) Then k = i / 36 * Init.RepPacketSize + 72
        Next

        Return True

    End Function

    ''' <summary>
    ''' Pairs positions of the main grid into spread rows. Column 12 is the signed net position,
    ''' column 15 the balance still unpaired, column 14 the series id, and columns 0, 1 and 3 the
    ''' key. The inner loop stops at the first row with a different key, so rows with the same key
    ''' must be adjacent. Example: a row at +50 followed by one at -30 gives a Sidha spread of 30,
    ''' leaving balances of 20 and 0.
    ''' </summary>
    Public Function FillSpreadGrid() As Integer
        Dim RowCtr As Integer
        Dim ScripCtr As Integer
        Dim SidhaFlag As Integer
        Dim CurrQty As Integer
        Dim CurrRow As Integer
        Dim SpreadPrice As Decimal
        Dim CurrSpreadPrice As Decimal
        Dim TempVar As Integer

        RowCtr = 0
        CurrQty = 0

        SpreadGrid.Sheets(0).RowCount = 0
        With MainGrid.Sheets(0)
            'Fill Up Current Spread Price
            For RowCtr = 0 To .RowCount - 1
                ' Each row's unpaired balance starts as the size of its position, whatever its
                ' sign.
                .Cells(RowCtr, 15).Value = Math.Abs(.Cells(RowCtr, 12).Value)
            Next

            If .RowCount > 0 Then

                RowCtr = 0
                ' The last row is never taken as the first leg, because no later row could pair
                ' with it.
                While (RowCtr < (.RowCount - 1))
                    Dim sUser As String = .Cells(RowCtr, 0).Text
                    Dim sReq As String = .Cells(RowCtr, 1).Text
                    Dim sBranch As String = .Cells(RowCtr, 3).Text

                    ' SidhaFlag holds the opposite sign of this row's position. A later row
                    ' qualifies only when its position multiplied by SidhaFlag is positive, that
                    ' is, when it lies on the other side.
                    If .Cells(RowCtr, 12).Value > 0 Then
                        SidhaFlag = -1
                    Else
                        SidhaFlag = 1
                    End If
                    ' A row whose balance is already fully paired starts no new spread.
                    If (.Cells(RowCtr, 15).Value = 0) Then
                        RowCtr = RowCtr + 1
                        Continue While
                    End If
                    ScripCtr = RowCtr + 1

                    ' Scanning continues while the key matches and this row still has balance. The
                    ' scan can therefore pair one row with several later rows in turn.
                    While (ScripCtr < .RowCount AndAlso (((.Cells(ScripCtr, 0).Text = sUser) And
                                                        (.Cells(ScripCtr, 1).Text = sReq) And
                                                        (.Cells(ScripCtr, 3).Text = sBranch)) And
                                                        (.Cells(RowCtr, 15).Value > 0)))

                        If (.Cells(ScripCtr, 15).Value > 0) And
                            (SidhaFlag * .Cells(ScripCtr, 12).Value > 0) Then
                            'Ek hi ghorche tho Balance milkar dono mai se kam kardo
                            TempVar = Math.Min(Math.Abs(.Cells(RowCtr, 15).Value), Math.Abs(.Cells(ScripCtr, 15).Value))

                            ' Both balances drop by the paired quantity, so no quantity is paired
                            ' twice. Using the smaller balance means one of the two rows reaches
                            ' zero.
                            .Cells(RowCtr, 15).Value = .Cells(RowCtr, 15).Value - TempVar
                            .Cells(ScripCtr, 15).Value = .Cells(ScripCtr, 15).Value - TempVar
                            SpreadGrid.Sheets(0).RowCount += 1
                            CurrRow = SpreadGrid.Sheets(0).RowCount - 1

                            SpreadGrid.Sheets(0).Cells(CurrRow, 0).Text = .Cells(RowCtr, 0).Text
                            SpreadGrid.Sheets(0).Cells(CurrRow, 1).Text = .Cells(RowCtr, 1).Text
                            ' When the earlier row is long, the spread is Sidha. Its legs are
                            ' labelled BUY for the earlier series and SELL for the later one; an
                            ' Ulta spread gets the reverse labels.
                            SpreadGrid.Sheets(0).Cells(CurrRow, 2).Text = CStr(IIf(.Cells(RowCtr, 12).Value > 0, "Sidha", "Ulta"))
                            SpreadGrid.Sheets(0).Cells(CurrRow, 3).Text =
                                        CStr(IIf(.Cells(RowCtr, 12).Value > 0, "BUY ", "SELL ") & Utility.GetSeriesCode(CInt(.Cells(RowCtr, 14).Value)))
                            SpreadGrid.Sheets(0).Cells(CurrRow, 4).Text =
                                        CStr(IIf(.Cells(RowCtr, 12).Value > 0, "SELL ", "BUY ") & Utility.GetSeriesCode(CInt(.Cells(ScripCtr, 14).Value)))
                            SpreadGrid.Sheets(0).Cells(CurrRow, 5).Text = TempVar

                            ' Columns 13 and 14 keep the raw series ids. They are later passed on
                            ' as the near and far month, with the earlier row as the near month.
                            SpreadGrid.Sheets(0).Cells(CurrRow, 13).Text = .Cells(RowCtr, 14).Text
                            SpreadGrid.Sheets(0).Cells(CurrRow, 14).Text = .Cells(ScripCtr, 14).Text

                            ' The market close-price spread between the two legs feeds the current
                            ' spread price calculation.
                            SpreadPrice = GetSpreadPrice(CInt(.Cells(RowCtr, 14).Value), CInt(.Cells(ScripCtr, 14).Value), CBool(IIf(.Cells(RowCtr, 12).Value > 0, True, False)))

                            CurrQty = TempVar
                            CurrSpreadPrice =
                            Utility.CalcCurrSpreadPrice(CStr(IIf(.Cells(RowCtr, 12).Value > 0, "S", "U")),
                                                        CInt(SpreadGrid.Sheets(0).Cells(CurrRow, 13).Value),
                                                        CInt(SpreadGrid.Sheets(0).Cells(CurrRow, 14).Value),
                                                        SpreadGrid.Sheets(0).Cells(CurrRow, 1).Text,
                                                        CurrQty, SpreadPrice, DailyFlag)
                            ' With DailyFlag set, the quantity column is rewritten with CurrQty as
                            ' it stands after the CalcCurrSpreadPrice call.
                            If DailyFlag Then _
                            SpreadGrid.Sheets(0).Cells(CurrRow, 5).Text = CurrQty
                            SpreadGrid.Sheets(0).Cells(CurrRow, 6).Text = CStr(CurrSpreadPrice)
                            ' Sidha rows are drawn in red and Ulta rows in blue.
                            SpreadGrid.Sheets(0).Rows(CurrRow).ForeColor = CType(IIf(.Cells(RowCtr, 12).Value > 0, Color.Red, Color.Blue), Color)

                            ' These two calls fill columns 7 to 12 of the new row and read its
                            ' quantity and price from columns 5 and 6. The order of the steps
                            ' above therefore matters.
                            GetAvaQty_AvaPrice(CInt(.Cells(RowCtr, 14).Value), CInt(.Cells(ScripCtr, 14).Value), CurrRow, CBool(IIf(.Cells(RowCtr, 12).Value > 0, True, False)))

                            GetMaxQty_MaxPrice(CInt(.Cells(RowCtr, 14).Value), CInt(.Cells(ScripCtr, 14).Value), CurrRow, CBool(IIf(.Cells(RowCtr, 12).Value > 0, True, False)))

                        End If

                        'Code to Move ScripCtr Rows Down!!
                        ScripCtr = ScripCtr + 1

                    End While
                    RowCtr = RowCtr + 1
                End While
            End If
        End With
    End Function

    ''' <summary>
    ''' Finds the first market-watch entry for each series and returns far close minus near close,
    ''' divided by 100. A near close of 10000 and a far close of 10250 give 250, returned as 2.50.
    ''' If either series is missing, the result is 0.
    ''' </summary>
    Public Function GetSpreadPrice(ByVal NrMonthSeriesId As Integer,
                                   ByVal FrMonthSeriesId As Integer,
                                   ByVal SidhaBadlaFlag As Boolean) As Decimal


        Dim SpreadPrice As Decimal
        Dim NrIdx As Integer
        Dim FrIdx As Integer
        Dim ScripCtr As Integer

        SpreadPrice = 0
        NrIdx = -1
        FrIdx = -1

        For ScripCtr = 0 To Init.MWArr.Length - 1
            If Init.MWArr(ScripCtr).SeriesId = NrMonthSeriesId Then
                NrIdx = ScripCtr
                Exit For
            End If
        Next

        For ScripCtr = 0 To Init.MWArr.Length - 1
            If Init.MWArr(ScripCtr).SeriesId = FrMonthSeriesId Then
                FrIdx = ScripCtr
                Exit For
            End If
        Next

        If NrIdx <> -1 And FrIdx <> -1 Then SpreadPrice = Init.MWArr(FrIdx).ClosePrice - Init.MWArr(NrIdx).ClosePrice

        Return SpreadPrice / 100

    End Function

    ''' <summary>
    ''' Works for a single series on a DataRow. A positive NetQuantity reads the buy side and a
    ''' negative one the sell side. BQty is the smaller of the quoted quantity and the position
    ''' size. The result is (quoted price - close) times the multiplier, negated for a short
    ''' position. Example: NetQuantity 50, BuyQty 30, BuyPrice 10500, close 10000, multiplier 2 give
    ''' BQty 30, BPrice 105.00 and a return of 10. The return is 0 when nothing is quoted.
    ''' </summary>
    Public Function GetAvaQty_AvaPrice(ByVal SeriesId As Integer, ByRef tDataRow As DataRow) As Decimal
        Dim SeriesIdx As Integer
        Dim tMultiplier As Decimal
        Dim CurrStkQty As Integer
        Dim ReqQty As Integer
        Dim PriceDiff As Decimal
        Dim TickSize As Decimal


        SeriesIdx = -1

        tMultiplier = 0
        CurrStkQty = 0
        ReqQty = 0
        PriceDiff = 0.0
        TickSize = 0

        SeriesIdx = Utility.GetMWArrIdx(SeriesId)
        If SeriesIdx <> -1 Then
            tMultiplier = Init.MWArr(SeriesIdx).Multiplier
            ' TickSize actually holds the close price divided by 100. It is the reference from
            ' which the profit is measured.
            TickSize = Init.MWArr(SeriesIdx).ClosePrice / 100
        End If

        ' The row must carry a numeric NetQuantity, because CInt rejects anything else.
        ReqQty = CInt(tDataRow("NetQuantity"))

        If SeriesIdx <> -1 And ReqQty <> 0 Then
            If ReqQty > 0 Then
                CurrStkQty = Init.MWArr(SeriesIdx).BuyQty
                PriceDiff = Init.MWArr(SeriesIdx).BuyPrice / 100
            Else
                CurrStkQty = Init.MWArr(SeriesIdx).SellQty
                PriceDiff = Init.MWArr(SeriesIdx).SellPrice / 100
            End If

            If CurrStkQty <> 0 Then
                CurrStkQty = Math.Min(CurrStkQty, Math.Abs(ReqQty))
                tDataRow("BQty") = Format(CurrStkQty, "####0")
            Else
                ' An empty string, rather than 0, marks a side with no quoted quantity.
                tDataRow("BQty") = ""
            End If
            If PriceDiff <> 0 Then
                tDataRow("BPrice") = Format(PriceDiff, "########0.00")
            Else
                tDataRow("BPrice") = ""
            End If

            If CurrStkQty <> 0 Then
                If (ReqQty > 0) Then
                    GetAvaQty_AvaPrice = PriceDiff - TickSize
                Else
                    GetAvaQty_AvaPrice = TickSize - PriceDiff
                End If

                'Impact of Units and Tick
                GetAvaQty_AvaPrice = GetAvaQty_AvaPrice * tMultiplier
            End If
        End If

    End Function

    ''' <summary>
    ''' Fills the position from up to five depth levels, skipping empty ones, and prices it at the
    ''' volume-weighted average. For a long position of 100 with levels of 60 at 10100 and 80 at
    ''' 10200, the cost is 60 * 101 + 40 * 102 = 10140, giving 101.40. If the depth holds less than
    ''' the position, MQty is whatever the depth holds. The return follows the same sign rule as
    ''' GetAvaQty_AvaPrice.
    ''' </summary>
    Public Function GetMaxQty_MaxPrice(ByVal SeriesId As Integer, ByRef tDataRow As DataRow) As Decimal
        Dim SeriesIdx As Integer
        Dim tMultiplier As Decimal
        Dim ReqQty As Integer
        Dim CurrStkQty As Integer = 0
        Dim PriceDiff As Decimal = 0.0
        Dim VHPrice As Decimal = 0.0
        Dim TickSize As Decimal = 0.0
        Dim ScripCtr As Integer
        Dim StkCtr As Integer

        SeriesIdx = -1

        tMultiplier = 0
        ReqQty = 0

        SeriesIdx = Utility.GetMWArrIdx(SeriesId)
        If SeriesIdx <> -1 Then
            tMultiplier = Init.MWArr(SeriesIdx).Multiplier
            TickSize = Init.MWArr(SeriesIdx).ClosePrice / 100
        End If

        ReqQty = CInt(tDataRow("NetQuantity"))
        StkCtr = 0

        If SeriesIdx <> -1 And ReqQty <> 0 Then
            If ReqQty > 0 Then
                For ScripCtr = 0 To 4
                    If Init.MWArr(SeriesIdx).BBOArr(ScripCtr).BuyQty > 0 Then
                        StkCtr += 1
                        ' Taking only the remaining quantity from the level that completes the
                        ' fill keeps the total at exactly the position size.
                        If CurrStkQty + Init.MWArr(SeriesIdx).BBOArr(ScripCtr).BuyQty >= ReqQty Then
                            PriceDiff += (ReqQty - CurrStkQty) * (Init.MWArr(SeriesIdx).BBOArr(ScripCtr).BuyPrice / 100)
                            CurrStkQty = ReqQty
                            Exit For
                        Else
                            CurrStkQty += Init.MWArr(SeriesIdx).BBOArr(ScripCtr).BuyQty
                            PriceDiff += Init.MWArr(SeriesIdx).BBOArr(ScripCtr).BuyQty * (Init.MWArr(SeriesIdx).BBOArr(ScripCtr).BuyPrice / 100)
                        End If
                    End If
                Next
                If CurrStkQty <> 0 Then
                    VHPrice = PriceDiff / CurrStkQty
                End If
            Else
                For ScripCtr = 0 To 4
                    If Init.MWArr(SeriesIdx).BBOArr(ScripCtr).SellQty > 0 Then
                        StkCtr += 1
                        ' In the sell branch the position is negative, so its absolute value is
                        ' what gets filled.
                        If CurrStkQty + Init.MWArr(SeriesIdx).BBOArr(ScripCtr).SellQty >= Math.Abs(ReqQty) Then
                            PriceDiff += (Math.Abs(ReqQty) - CurrStkQty) * (Init.MWArr(SeriesIdx).BBOArr(ScripCtr).SellPrice / 100)
                            CurrStkQty = Math.Abs(ReqQty)
                            Exit For
                        Else
                            CurrStkQty += Init.MWArr(SeriesIdx).BBOArr(ScripCtr).SellQty
                            PriceDiff += Init.MWArr(SeriesIdx).BBOArr(ScripCtr).SellQty * (Init.MWArr(SeriesIdx).BBOArr(ScripCtr).SellPrice / 100)
                        End If
                    End If
                Next
                If CurrStkQty <> 0 Then
                    VHPrice = PriceDiff / CurrStkQty
                End If
            End If

            If CurrStkQty <> 0 Then
                tDataRow("MQty") = Format(CurrStkQty, "####0")
            Else
                tDataRow("MQty") = ""
            End If
            If VHPrice <> 0 Then
                tDataRow("MPrice") = Format(VHPrice, "########0.00")
            Else
                tDataRow("MPrice") = ""
            End If

            If CurrStkQty <> 0 Then
                If ReqQty > 0 Then
                    GetMaxQty_MaxPrice = VHPrice - TickSize
                Else
                    GetMaxQty_MaxPrice = TickSize - VHPrice
                End If

                'Impact of Units and Tick
                GetMaxQty_MaxPrice = GetMaxQty_MaxPrice * tMultiplier
            End If
        End If

    End Function

    ''' <summary>
    ''' Computes the best-price columns for one spread row. The spread series is found from the two
    ''' legs, Sidha reads the buy side of level 0 and Ulta the sell side. Column 7 is the smaller of
    ''' the quoted quantity and the row's quantity in column 5, and column 9 is the profit times the
    ''' multiplier. Example: Sidha, current price 3.00, best price 2.50, multiplier 50 give 25,
    ''' shown in green. Without a spread series, columns 7 and 8 show N.A.
    ''' </summary>
    Public Function GetAvaQty_AvaPrice(ByVal NrMthSeriesId As Integer,
                                        ByVal FrMthSeriesId As Integer,
                                        ByVal CurrRow As Integer,
                                        ByVal SidhaFlag As Boolean) As Boolean
        Dim SpreadSeriesIdx As Integer
        Dim CurrStkQty As Integer
        Dim PriceDiff As Decimal
        Dim tMultiplier As Decimal
        Dim SeriesIdx As Integer

        SpreadSeriesIdx = -1

        CurrStkQty = 0
        tMultiplier = 0
        SeriesIdx = -1

        SpreadSeriesIdx = Utility.GetSpreadSeriesIndex(NrMthSeriesId, FrMthSeriesId)
        If SpreadSeriesIdx <> -1 Then
            SeriesIdx = Utility.FindSeriesArrIndex(Init.SpreadSeriesArr(SpreadSeriesIdx).SeriesId)
            ' This assumes the spread series' SeriesId is present in SeriesArr, because the index
            ' is used without a check.
            tMultiplier = Init.SeriesArr(SeriesIdx).Multiplier
        End If

        If SpreadSeriesIdx <> -1 Then
            If SidhaFlag Then
                CurrStkQty = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(0).BQty
                PriceDiff = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(0).BPrice
            Else
                CurrStkQty = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(0).SQty
                PriceDiff = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(0).SPrice
            End If
        End If

        If SpreadSeriesIdx <> -1 Then
            SpreadGrid.Sheets(0).Cells(CurrRow, 7).Value = Math.Min(CurrStkQty, CInt(SpreadGrid.Sheets(0).Cells(CurrRow, 5).Value))
            SpreadGrid.Sheets(0).Cells(CurrRow, 8).Value = PriceDiff
            SpreadGrid.Sheets(0).Cells(CurrRow, 15).Value = Init.SpreadSeriesArr(SpreadSeriesIdx).SeriesId
            ' Profit is computed only when something is quoted. Otherwise column 9 keeps whatever
            ' it held before.
            If CurrStkQty > 0 Then
                If SidhaFlag Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value =
                                    SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 8).Value
                Else
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value =
                                    SpreadGrid.Sheets(0).Cells(CurrRow, 8).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value
                End If
                SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value *= tMultiplier
                ' A profit of exactly zero leaves the cell's colours as they were.
                If SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value > 0 Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).BackColor = Color.DarkGreen
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).ForeColor = Color.White
                ElseIf SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value < 0 Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).BackColor = Color.Red
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).ForeColor = Color.White
                End If
            End If
        Else
            SpreadGrid.Sheets(0).Cells(CurrRow, 7).Text = "N.A."
            SpreadGrid.Sheets(0).Cells(CurrRow, 8).Text = "N.A."
        End If
        Return True
    End Function

    ''' <summary>
    ''' Computes the max-quantity columns for one spread row. Each non-empty level among the first
    ''' five replaces the quantity and average price, and the walk stops at the first level whose
    ''' quantity reaches the row's quantity, capping it there. With a row quantity of 100 and levels
    ''' of 40, 90 and 150, it stops at the third level with 100. If no level reaches the row's
    ''' quantity, the last non-empty level's values remain.
    ''' </summary>
    Public Function GetMaxQty_MaxPrice(ByVal NrMthSeriesId As Integer,
                                        ByVal FrMthSeriesId As Integer,
                                        ByVal CurrRow As Integer,
                                        ByVal SidhaFlag As Boolean) As Boolean
        Dim SpreadSeriesIdx As Integer
        Dim CurrStkQty As Integer
        Dim VHPrice As Decimal
        Dim tMultiplier As Decimal
        Dim SeriesIdx As Integer
        Dim ReqQty As Integer
        Dim ScripCtr As Integer

        SpreadSeriesIdx = -1

        CurrStkQty = 0
        tMultiplier = 0
        SeriesIdx = -1

        ' The target quantity is the spread quantity that FillSpreadGrid wrote into column 5.
        ReqQty = CInt(SpreadGrid.Sheets(0).Cells(CurrRow, 5).Value)
        SpreadSeriesIdx = Utility.GetSpreadSeriesIndex(NrMthSeriesId, FrMthSeriesId)
        If SpreadSeriesIdx <> -1 Then
            SeriesIdx = Utility.FindSeriesArrIndex(Init.SpreadSeriesArr(SpreadSeriesIdx).SeriesId)
            tMultiplier = Init.SeriesArr(SeriesIdx).Multiplier
        End If

        If SpreadSeriesIdx <> -1 Then
            If SidhaFlag = True Then
                For ScripCtr = 0 To 4
                    If Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(ScripCtr).BQty > 0 Then
                        CurrStkQty = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(ScripCtr).BQty
                        VHPrice = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(ScripCtr).BAvgPrice
                        If CurrStkQty >= ReqQty Then
                            CurrStkQty = ReqQty
                            Exit For
                        End If
                    End If
                Next
            Else
                For ScripCtr = 0 To 4
                    If Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(ScripCtr).SQty > 0 Then
                        CurrStkQty = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(ScripCtr).SQty
                        VHPrice = Init.SpreadSeriesArr(SpreadSeriesIdx).SpreadPriceArr(ScripCtr).SAvgPrice
                        If CurrStkQty >= ReqQty Then
                            CurrStkQty = ReqQty
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
        If SpreadSeriesIdx <> -1 Then
            SpreadGrid.Sheets(0).Cells(CurrRow, 10).Value = CurrStkQty
            SpreadGrid.Sheets(0).Cells(CurrRow, 11).Value = VHPrice
            If CurrStkQty > 0 Then
                If SidhaFlag = True Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value = SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 11).Value
                Else
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value = SpreadGrid.Sheets(0).Cells(CurrRow, 11).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value
                End If
                ' As in the best-price column, the per-unit difference is scaled by the spread
                ' series' multiplier, and it is coloured only when non-zero.
                SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value *= tMultiplier
                If SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value > 0 Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).BackColor = Color.DarkGreen
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).ForeColor = Color.White
                ElseIf SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value < 0 Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).BackColor = Color.Red
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).ForeColor = Color.White
                End If
            End If
        Else
            SpreadGrid.Sheets(0).Cells(CurrRow, 10).Text = "N.A."
            SpreadGrid.Sheets(0).Cells(CurrRow, 11).Text = "N.A."
        End If
        Return True
    End Function

    Private Sub lnkChgView_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' The grouping handler runs with the link reading "Remove Grouping", and then the main
        ' grid replaces the spread grid on screen.
        llGrouping.Text = "Remove Grouping"
        llGrouping_LinkClicked(llGrouping, Nothing)
        SpreadGrid.Visible = False
        MainGrid.Visible = True
    End Sub

    Private Sub SpreadGrid_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles SpreadGrid.ButtonClicked

    End Sub

    ''' <summary>
    ''' Square Off @Best Price (profit in column 9) and @Max Quantity (profit in column 12) of the
    ''' spread grid's active row. The position query's reply carries no group (FillGridData leaves
    ''' GroupId empty), so only a row that names its group ("Group01") is checked against the
    ''' trader's own. A zero profit places no order and shows no message.
    ''' </summary>
    Private Sub tsmiCmsSFBestPrice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiCmsSFBestPrice.Click, tsmiCmsSFMaxQty.Click
        ' Both menu items share this handler, and the sender's identity decides which pair of
        ' columns and which messages are used.
        Dim BestPriceFlag As Boolean = sender Is tsmiCmsSFBestPrice
        Dim CellIdx As Integer
        Dim GroupText As String
        With SpreadGrid.Sheets(0)
            CellIdx = .ActiveRowIndex
            GroupText = .Cells(CellIdx, cSpreadGrid.GroupId).Text
            ' AndAlso keeps Substring from running on an empty text. A non-empty group text is
            ' expected to have at least six characters.
            If GroupText <> "" AndAlso Val(GroupText.Substring(6)) <> GroupId Then
                MsgBox("Cannot square off position of a client which belongs to other group.", MsgBoxStyle.Information)
            ElseIf .Cells(CellIdx, If(BestPriceFlag, cSpreadGrid.Profit, cSpreadGrid.MaxProfit)).Value <> 0 Then
                If SquareOffBadl(CellIdx, BestPriceFlag) Then
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, IIf(BestPriceFlag, "Square Off @Best Price order placed, Please go back and Press 'Refresh' button to see effects !", "Square off-Max Quantity order Saved."))
                Else
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, IIf(BestPriceFlag, "Error occured while saving Square Off @Best Price order.", "Error occured while saving Square off-Max Quantity order."))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stores the spread order that closes the spread grid's row, for the spread monitor to place:
    ''' the opposite badla type, at the best level (columns 7 and 8) or over the depth (10 and 11).
    ''' Returns False when the store refuses it.
    ''' </summary>
    Public Function SquareOffBadl(ByVal RowPos As Integer, ByVal BestPriceFlag As Boolean) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim SQLStr As String
        Dim ClientCode As String
        Dim OrderQty As Integer
        Dim Success As Boolean = True
        With SpreadGrid.Sheets(0)
            ClientCode = Trim(.Cells(RowPos, cSpreadGrid.ClientCode).Text)
            ' The order quantity comes from the same column pair as the profit checked by the
            ' caller.
            OrderQty = .Cells(RowPos, If(BestPriceFlag, cSpreadGrid.AvaQty, cSpreadGrid.MaxQty)).Value
            SQLStr = "INSERT INTO SpreadOrders(BadlaType, SpreadSeriesId, NrMthSeriesId, NrMthSeriesPrice, FrMthSeriesId, FrMthSeriesPrice, Qty,RemQty, Price, ClientType, ClientCode,Retention, Days, OrdType, OrdDateTime,UnderProcessFlag, TraderCode, MemberCode,OrderId, LastGroupNo, DelFlag)"
            SQLStr = SQLStr & " VALUES(@BadlaType, @SpreadSeriesId, @NrMthSeriesId, @NrMthSeriesPrice, @FrMthSeriesId, @FrMthSeriesPrice, @Qty,@RemQty, @Price, @ClientType, @ClientCode,@Retention, @Days, @OrdType, @OrdDateTime,@UnderProcessFlag,@TraderCode,@MemberCode,@OrderId, @LastGroupNo,@DelFlag)"
            ' OleDb binds parameters by the order they are added, so they follow the placeholders.
            Cmd = New OleDb.OleDbCommand(SQLStr, Cn)
            ' The closing order takes the opposite type: Sidha is closed by Ulta and Ulta by Sidha.
            Cmd.Parameters.AddWithValue("@BadlaType", IIf(.Cells(RowPos, cSpreadGrid.BadlaType).Text.Substring(0, 1) = "S", "U", "S"))
            Cmd.Parameters.AddWithValue("@SpreadSeriesId", CInt(.Cells(RowPos, cSpreadGrid.SpreadSeriesId).Value))
            Cmd.Parameters.AddWithValue("@NrMthSeriesId", CInt(.Cells(RowPos, cSpreadGrid.NrMthSeriesId).Value))
            ' Both leg prices are stored as zero. Only the spread price is given.
            Cmd.Parameters.AddWithValue("@NrMthSeriesPrice", 0D)
            Cmd.Parameters.AddWithValue("@FrMthSeriesId", CInt(.Cells(RowPos, cSpreadGrid.FrMthSeriesId).Value))
            Cmd.Parameters.AddWithValue("@FrMthSeriesPrice", 0D)
            Cmd.Parameters.AddWithValue("@Qty", OrderQty)
            Cmd.Parameters.AddWithValue("@RemQty", OrderQty)
            Cmd.Parameters.AddWithValue("@Price", CDec(.Cells(RowPos, If(BestPriceFlag, cSpreadGrid.AvaPrice, cSpreadGrid.MaxPrice)).Value))
            ' The comparison ignores case, so "own" also counts as an own-account order.
            Cmd.Parameters.AddWithValue("@ClientType", IIf(ClientCode.ToUpper = "OWN", "O", "N"))
            ' The spread monitor sends the code as 12 bytes, as frmOrderSpread stores it.
            Cmd.Parameters.AddWithValue("@ClientCode", PadR(ClientCode, 12))
            Cmd.Parameters.AddWithValue("@Retention", "GFD")
            Cmd.Parameters.AddWithValue("@Days", 1)
            Cmd.Parameters.AddWithValue("@OrdType", "P")
            Cmd.Parameters.AddWithValue("@OrdDateTime", Now)
            Cmd.Parameters.AddWithValue("@UnderProcessFlag", False)
            Cmd.Parameters.AddWithValue("@TraderCode", TraderCd)
            Cmd.Parameters.AddWithValue("@MemberCode", MemberCd)
            ' The order id is drawn from the row's spread series id.
            Cmd.Parameters.AddWithValue("@OrderId", Utility.GetOrderId(.Cells(RowPos, cSpreadGrid.SpreadSeriesId).Value))
            Cmd.Parameters.AddWithValue("@LastGroupNo", 0)
            Cmd.Parameters.AddWithValue("@DelFlag", False)
            Try
                Cmd.ExecuteNonQuery()
                ' The near month's market change is queued only once the order is stored.
                SpreadMon.UpdateMktChangeArr(.Cells(RowPos, cSpreadGrid.NrMthSeriesId).Value)
            Catch ex As Exception
                ' Any failure, whether from the insert or from the queue update, turns into a
                ' False result, and the exception itself is not kept.
                Success = False
            End Try
        End With
        Return Success
    End Function

    ''' <summary>
    ''' Recomputes every spread row's best price and max quantity columns once UpdateFlag is raised
    ''' and the spread grid shows; the flag is cleared after a full pass.
    ''' </summary>
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        If UpdateFlag = True And SpreadGrid.Visible = True Then
            ' The timer stays stopped for the whole pass and restarts afterwards.
            RefreshTimer.Stop()
            Dim rno As Integer
            Dim SidhaFlag As Boolean
            With SpreadGrid.Sheets(0)
                For rno = 0 To .RowCount - 1
                    ' The side is the row's badla type, as FillSpreadGrid chose it from the sign
                    ' of the position; both calls work on that side.
                    SidhaFlag = IIf(.Cells(rno, cSpreadGrid.BadlaType).Text = "Sidha", True, False)
                    Call GetAvaQty_AvaPrice(.Cells(rno, cSpreadGrid.NrMthSeriesId).Value, .Cells(rno, cSpreadGrid.FrMthSeriesId).Value, rno, SidhaFlag)
                    Call GetMaxQty_MaxPrice(.Cells(rno, cSpreadGrid.NrMthSeriesId).Value, .Cells(rno, cSpreadGrid.FrMthSeriesId).Value, rno, SidhaFlag)
                Next
            End With
            RefreshTimer.Start()
            UpdateFlag = False
        End If
    End Sub

    ''' <summary>
    ''' The spread grid's export (Excel, Excel with headers, XML, CSV, PDF, HTML): its columns 0 to
    ''' 12 in the grid's order, and its rows (FillSpreadTbl).
    ''' </summary>
    Private Sub ExportToMSExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToMSExcelToolStripMenuItem.Click, ExportToMSExcelWithHeadersToolStripMenuItem.Click, ExportToXmlToolStripMenuItem1.Click, ToolStripMenuItem3.Click, ToolStripMenuItem4.Click, ToolStripMenuItem5.Click
        ' The first column is left unnamed and the second lists the display names. These follow
        ' tmpTableSpread's column order, which is also the grid's order.
        Dim ColTable As New DataTable
        Dim ColName As String
        ColTable.Columns.Add(" ")
        ColTable.Columns.Add("ColName", GetType(String))
        For Each ColName In {"Group Id", "Client Code", "Badla Type", "Near Month Series", "Far Month Series", "Current Spread Quantity", "Current Spread Price",
                             "Best Price Quantity", "Best Price", "Best Price Profit/Unit", "Max Quantity", "Max Quantity Price", "Max Quantity Profit/Unit"}
            ColTable.Rows.Add(Nothing, ColName)
        Next
        ' The export table is rebuilt from the grid just before export, so it reflects the latest
        ' refresh.
        Call FillSpreadTbl()
        ' The clicked item is passed on together with the form name and both tables, and the
        ' export dialog then opens modally.
        Utility.SetExportFlagTrue(sender, FormName, ColTable, tmpTableSpread)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' The export table's columns, one for each of the spread grid's columns 0 to 12; Load adds
    ''' them once.
    ''' </summary>
    Public Function CreateSpreadTbl()
        ' The column order must match the spread grid's column indices, because FillSpreadTbl
        ' writes each cell to the table column with the same index.
        tmpTableSpread.Columns.Add("GroupId", GetType(String))
        tmpTableSpread.Columns.Add("ClientCode", GetType(String))
        tmpTableSpread.Columns.Add("BadlaType", GetType(String))
        tmpTableSpread.Columns.Add("NearMonthSeries", GetType(String))
        tmpTableSpread.Columns.Add("FarMonthSeries", GetType(String))
        tmpTableSpread.Columns.Add("CurrSpreadQty", GetType(Int32))
        tmpTableSpread.Columns.Add("CurrSpreadPrice", GetType(Decimal))
        tmpTableSpread.Columns.Add("BestPriceQty", GetType(Int32))
        tmpTableSpread.Columns.Add("BestPrice", GetType(Decimal))
        tmpTableSpread.Columns.Add("BestPriceProfit_Unit", GetType(Decimal))
        tmpTableSpread.Columns.Add("MaxQuantity", GetType(Int32))
        tmpTableSpread.Columns.Add("MaxQuantityPrice", GetType(Decimal))
        tmpTableSpread.Columns.Add("MaxQuantityProfit_Unit", GetType(Decimal))
    End Function

    ''' <summary>
    ''' Rebuilds the export table from the spread grid's rows: the texts of columns 0 to 4, the
    ''' values of the numbers after them.
    ''' </summary>
    Public Function FillSpreadTbl()
        Dim i, c As Integer
        Dim DataRow As DataRow
        ' Rows from any earlier export are removed, and the columns are kept.
        tmpTableSpread.Clear()
        With SpreadGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                DataRow = tmpTableSpread.NewRow()
                For c = cSpreadGrid.GroupId To cSpreadGrid.MaxProfit
                    ' Cells up to the far-month series are copied as text. The numeric cells go
                    ' through Val, so a cell holding "N.A." is exported as 0.
                    If c <= cSpreadGrid.FrMthSeriesCode Then DataRow.Item(c) = .Cells(i, c).Text Else DataRow.Item(c) = Val(.Cells(i, c).Value)
                Next
                tmpTableSpread.Rows.Add(DataRow)
            Next
        End With
    End Function

End Class
