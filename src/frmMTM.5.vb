' Decodes a binary trade reply into the in-memory table tmpTable_DGT, with one row per trader,
' client, client type and series, then derives averages, net figures and mark-to-market values for
' each row. The byte layouts it reads come from the FldReply and FldReplyDet enums at the end of
' the class. The caption of btnDaily acts as the mode flag: the grouping link and the grouping
' combo use it to decide whether MainGrid or MainGrid_Expiry receives grouping changes. Typing in
' MainGrid_Expiry builds a search prefix in lblSearch and moves the active row to the first match.
' SetColor applies the shared colour scheme to the form's controls and to both grids.
Partial Public Class frmMTM
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Day and Expiry Wise Grid Column Enum "

    ''' <summary>
    ''' Column indices of the day-wise grid. TotCols is the column count, since indices 0 to 18 are
    ''' used.
    ''' </summary>
    Public Enum cMainGrid
        TraderCode = 0
        ClientCode = 1
        Product = 2
        Series = 3
        BuyQty = 4
        BuyValue = 5
        AvgBuyPrice = 6
        SellQty = 7
        SellValue = 8
        AvgSellPrice = 9
        NetQty = 10
        NetValue = 11
        NetPrice = 12
        MktPrice = 13
        MTMVPos = 14
        MTMGL = 15
        ClientType = 16
        GroupId = 17
        SeriesId = 18
        TotCols = 19
    End Enum

    ''' <summary>
    ''' Column indices of the expiry-wise grid. This layout puts GroupId second and adds the
    ''' PBuyQty, PSellQty, PCP, TDBuyQty and TDSellQty columns, so it has 24 columns against 19 in
    ''' the day-wise grid.
    ''' </summary>
    Public Enum cMainGrid_Expiry
        TraderCode = 0
        GroupId = 1
        ClientCode = 2
        Product = 3
        Series = 4
        BuyQty = 5
        BuyValue = 6
        AvgBuyPrice = 7
        SellQty = 8
        SellValue = 9
        AvgSellPrice = 10
        NetQty = 11
        NetValue = 12
        NetPrice = 13
        MktPrice = 14
        MTMVPos = 15
        MTMGL = 16
        PBuyQty = 17
        PSellQty = 18
        PCP = 19
        TDBuyQty = 20
        TDSellQty = 21
        ClientType = 22
        SeriesId = 23
        TotCols = 24
    End Enum

#End Region

#Region "Fill Grid Data"

    ''' <summary>
    ''' Rebuilds tmpTable_DGT from scratch on every call in two passes. The first pass merges the
    ''' trade records into rows. The second pass derives the computed columns from the accumulated
    ''' buy and sell totals.
    ''' </summary>
    Private Sub DGT_FillGridData(ByRef ReplyArr() As Byte)
        Dim ctr, ctr2 As Integer, TradeCount As Integer, DetailCode, DetailCodeIndex, DetailCodeIndexBase As Integer
        Dim TempStr As String, k As Integer, Ind As Integer
        Dim FoundInd As Boolean, NewRow As DataRow, Col1 As New DataColumn
        Dim SeriesId As Integer
        Dim BuyIndex As Integer
        Dim TraderCode As String, ClientId As String
        Dim Series As String, GroupId As String, ClientType As String
        TradeCount = GetDLRows(ReplyArr, CType(FldReply.TradeCount, Integer))
        tmpTable_DGT.Rows.Clear()
        'Loop through each trade
        For ctr = 1 To TradeCount
            'Get its index & base address from the reply array
            DetailCodeIndex = CType(Int((ctr - 1) / 5), Integer)
            ' Records are packed five to a 512-byte block at a 76-byte stride, and every field
            ' read then adds the 72-byte header. For example, trade 7 has DetailCodeIndex Int(6/5)
            ' = 1 and base 512 + (7 - 5 - 1) * 76 = 588, so its quantity is read at 588 + 72 + 12
            ' = 672.
            DetailCodeIndexBase = (DetailCodeIndex * 512) + (ctr - (DetailCodeIndex * 5) - 1) * 76

            'Geteriving TraderCode , ClientId 
            TempStr = System.Text.Encoding.UTF8.GetString(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.TradeCode, Integer), 7)
            ' Trader code is a 7-byte field, which ends exactly where the trade timestamp starts.
            ' Client code is a 12-byte field read through GetZTString.
            TraderCode = GetTrimmedStr(TempStr)
            TempStr = System.Text.Encoding.UTF8.GetString(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.ClientCode, Integer), 12)
            ClientId = GetZTString(TempStr)
            TempStr = System.Text.Encoding.UTF8.GetString(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.ClientType, Integer), 1)
            ClientType = GetTrimmedStr(TempStr)

            'Get the SeriesId for given trade record from ReplyArray
            SeriesId = GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.SeriresId, Integer), 4)

            'Get the series and GroupId
            Series = GetSeriesCode(SeriesId)
            ' Group number formatted to two digits, so 3 becomes "Group03". GroupId is not part of
            ' the match key below, so a merged row keeps the group of its first trade.
            GroupId = "Group" & Format(GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.GroupId, Integer), 4), "00")

            'Find this particular Group,traderCode,clientcode,clienttype,seriesid combination
            FoundInd = False

            'Build Aggregated Data for given record:
            'Search for given trader,client,series and ClientType combination result
            'If no record available then Add into the temp table and
            'if row not available, then add record into result whereas
            'if already record available then further accumalate the record.

            With tmpTable_DGT

                ' Rows are added only when no match is found, so at most one row can match. The
                ' loop still runs to the end, and VB's non-short-circuit And evaluates all four
                ' comparisons on every row.
                For ctr2 = 0 To .Rows.Count - 1
                    If (.Rows(ctr2).Item("TraderCode") = TraderCode And .Rows(ctr2).Item("ClientCode") = ClientId And .Rows(ctr2).Item("ClientType") = ClientType And .Rows(ctr2).Item("SeriesId") = SeriesId) Then
                        FoundInd = True
                        Ind = GetMWArrIdx(SeriesId)

                        TempStr = System.Text.Encoding.UTF8.GetString(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.ByeSellFlag, Integer), 1)
                        ' Any flag other than "B", including a blank one, is counted as a sell.
                        If GetTrimmedStr(TempStr) = "B" Then
                            .Rows(ctr2).Item("BuyQty") += GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4)
                            ' Value is quantity times price, with price held in hundredths, scaled
                            ' by the series multiplier. For example, 10 at 12550 with multiplier
                            ' 25 gives 10 * 12550 / 100 * 25 = 31375.
                            .Rows(ctr2).Item("BuyValue") += (GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4) * GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Price, Integer), 4)) / 100 * Convert.ToDouble(MWArr(Ind).Multiplier)
                        Else
                            .Rows(ctr2).Item("SellQty") += GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4)
                            .Rows(ctr2).Item("SellValue") += (GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4) * GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Price, Integer), 4)) / 100 * Convert.ToDouble(MWArr(Ind).Multiplier)
                        End If
                    End If
                Next
            End With

            If FoundInd = False Then
                'Record is not aggregated for given traderCode,clientcode,clienttype and series combination
                'Hence if FoundInd = false, add new record into the result and consider the current record.

                Ind = GetMWArrIdx(SeriesId)
                ' Every numeric column is set to 0 here, so the += of later trades and the second
                ' pass work on numbers rather than DBNull. MktPrice is taken once, when the row is
                ' first created.
                NewRow = tmpTable_DGT.NewRow
                NewRow.Item("TraderCode") = TraderCode
                NewRow.Item("MTMGL") = 0
                NewRow.Item("ClientCode") = ClientId
                NewRow.Item("ClientType") = ClientType
                NewRow.Item("GroupId") = GroupId
                NewRow.Item("Product") = GetProductName(GetProductIdfromSeriesId(SeriesId))
                NewRow.Item("Series") = Series
                NewRow.Item("SeriesId") = SeriesId
                NewRow.Item("NetQty") = 0
                NewRow.Item("AvgBuyPrice") = 0
                NewRow.Item("AvgSellPrice") = 0
                NewRow.Item("NetValue") = 0
                NewRow.Item("NetPrice") = 0
                NewRow.Item("MktPrice") = MWArr(Ind).LastTradePrice / 100
                NewRow.Item("MTMVPOS") = 0

                TempStr = System.Text.Encoding.UTF8.GetString(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.ByeSellFlag, Integer), 1)
                If GetTrimmedStr(TempStr) = "B" Then
                    NewRow.Item("BuyQty") = GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4)
                    NewRow.Item("BuyValue") = (GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4) * GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Price, Integer), 4)) / 100 * Convert.ToDouble(MWArr(Ind).Multiplier)
                    NewRow.Item("SellQty") = 0
                    NewRow.Item("SellValue") = 0
                Else
                    NewRow.Item("BuyQty") = 0
                    NewRow.Item("BuyValue") = 0
                    NewRow.Item("SellQty") = GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4)
                    NewRow.Item("SellValue") = (GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Quantity, Integer), 4) * GetNumber(ReplyArr, DetailCodeIndexBase + CType(FldReply.TotSize + FldReplyDet.Price, Integer), 4)) / 100 * Convert.ToDouble(MWArr(Ind).Multiplier)
                End If
                tmpTable_DGT.Rows.Add(NewRow)
            End If
        Next ctr

        'performing various calculation after first level aggregation 
        With tmpTable_DGT
            ' Second pass over the merged rows. Averages divide the multiplier back out to give a
            ' per-unit price, so 31375 / (10 * 25) = 125.5.
            For ctr = 0 To .Rows.Count - 1
                'Get index of MktWatch array from SeriesId
                Ind = GetMWArrIdx(.Rows(ctr).Item("SeriesId"))

                ' A row with no buys keeps the AvgBuyPrice of 0 it was created with, and the same
                ' holds for sells on the next line, which avoids dividing by zero.
                If (.Rows(ctr).Item("BuyQty") <> 0) Then .Rows(ctr).Item("AvgBuyPrice") = .Rows(ctr).Item("BuyValue") / (.Rows(ctr).Item("BuyQty") * MWArr(Ind).Multiplier)

                If (.Rows(ctr).Item("SellQty") <> 0) Then .Rows(ctr).Item("AvgSellPrice") = .Rows(ctr).Item("SellValue") / (.Rows(ctr).Item("SellQty") * MWArr(Ind).Multiplier)

                ' Quantities net as buy minus sell, while values net as sell minus buy, so a long
                ' position carries a negative cash NetValue. For example, buying 10 for 31375 and
                ' selling 4 for 13000 gives NetQty 6 and NetValue -18375.
                .Rows(ctr).Item("NetQty") = .Rows(ctr).Item("BuyQty") - .Rows(ctr).Item("SellQty")

                .Rows(ctr).Item("NetValue") = .Rows(ctr).Item("SellValue") - .Rows(ctr).Item("BuyValue")

                ' Continuing that example, |-18375 / (6 * 25)| = 122.5. A flat position keeps
                ' NetPrice at 0.
                If (.Rows(ctr).Item("NetQty") <> 0) Then .Rows(ctr).Item("NetPrice") = Math.Abs(.Rows(ctr).Item("NetValue") / (.Rows(ctr).Item("NetQty") * MWArr(Ind).Multiplier))

                ' The open quantity is valued at the market price, so 6 at 128 with multiplier 25
                ' gives 19200.
                .Rows(ctr).Item("MTMVPOS") = .Rows(ctr).Item("NetQty") * .Rows(ctr).Item("MktPrice") * MWArr(Ind).Multiplier

                ' The cash flow plus the open value gives the gain or loss, so -18375 + 19200 =
                ' 825 in the example.
                .Rows(ctr).Item("MTMGL") = .Rows(ctr).Item("NetValue") + .Rows(ctr).Item("MTMVPOS")

            Next ctr
        End With

    End Sub

#End Region

#Region "KeyPress Event of Grid Expiry Wise"
    ''' <summary>
    ''' Type-ahead search on the active column of MainGrid_Expiry. The column name is looked up by
    ''' the grid's active column index in tmpTable_Exp, so grid column order must match table column
    ''' order.
    ''' </summary>
    Private Sub MainGrid_Expiry_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid_Expiry.KeyPress
        Dim lRow As Integer, lCol As Integer
        Dim foundRow() As DataRow
        Dim strColName As String
        strColName = tmpTable_Exp.Columns(MainGrid_Expiry.Sheets(0).ActiveColumnIndex).ColumnName

        ' Backspace drops the last character and searches again with the shorter prefix, then
        ' leaves through Exit Sub. Every other key, control characters included, is appended to
        ' the prefix.
        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable_Exp.Columns(strColName).DataType.Name = "String" Then
                        ' For string columns the table is filtered by a LIKE prefix and sorted
                        ' ascending, and the grid is then searched for the first sorted value to
                        ' get its row index. Other column types are searched in the grid with the
                        ' typed text itself.
                        foundRow = tmpTable_Exp.Select(strColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", strColName & " Asc")
                        If foundRow.Length > 0 Then
                            MainGrid_Expiry.Search(0, foundRow(0).Item(strColName), False, True, False, False, 0, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, MainGrid_Expiry.Sheets(0).Rows.Count, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, lRow, lCol)
                            MainGrid_Expiry.Sheets(0).ActiveRowIndex = lRow
                        End If
                    Else
                        MainGrid_Expiry.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, MainGrid_Expiry.Sheets(0).Rows.Count, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, lRow, lCol)
                        If lRow <> -1 Then
                            MainGrid_Expiry.Sheets(0).ActiveRowIndex = lRow
                        End If
                    End If
                End If
                Exit Sub
            Case Else
                ' After a key is added, a prefix with no match has that character removed again,
                ' so lblSearch only ever keeps text that matched.
                lblSearch.Text = lblSearch.Text + CType(e.KeyChar, String)
                If tmpTable_Exp.Columns(strColName).DataType.Name = "String" Then
                    foundRow = tmpTable_Exp.Select(strColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", strColName & " Asc")
                    If foundRow.Length > 0 Then
                        MainGrid_Expiry.Search(0, foundRow(0).Item(strColName), False, True, False, False, 0, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, MainGrid_Expiry.Sheets(0).Rows.Count, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, lRow, lCol)
                        MainGrid_Expiry.Sheets(0).ActiveRowIndex = lRow
                    Else

                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    End If
                Else
                    MainGrid_Expiry.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, MainGrid_Expiry.Sheets(0).Rows.Count, MainGrid_Expiry.Sheets(0).ActiveColumnIndex, lRow, lCol)
                    If lRow <> -1 Then
                        MainGrid_Expiry.Sheets(0).ActiveRowIndex = lRow
                    Else

                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    End If
                End If
        End Select
    End Sub

    'Escapes a value for use inside a quoted LIKE pattern of a DataTable filter
    Private Shared Function EscapeLikeValue(ByVal value As String) As String
        ' LIKE wildcards and brackets are wrapped in brackets so they match literally, and a
        ' single quote is doubled to stay inside the quoted filter. For example, A*B' becomes
        ' A[*]B''.
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In value
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function
#End Region

#Region "Link Label Grouping"
    Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' A caption of "&Expiry" routes grouping to MainGrid, and any other caption routes it to
        ' MainGrid_Expiry. The matching Conf routine is then called so that grid is configured
        ' again after SetGrouping.
        If btnDaily.Text = "&Expiry" Then

            SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
            Call ConfMainGrid()
        Else

            SetGrouping(llGrouping, MainGrid_Expiry, lblGroupingPolicy, cbGroupingPolicy)
            Call ConfMainGrid_Expiry()

        End If

    End Sub

#End Region

#Region "Combo box selected Index Changed"
    ''' <summary>
    ''' Uses the same btnDaily caption test as the grouping link, so the policy goes to whichever
    ''' grid that caption selects.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        If btnDaily.Text = "&Expiry" Then
            ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
        Else
            ApplyGroupingPolicy(MainGrid_Expiry, cbGroupingPolicy)

        End If
    End Sub


    ''' <summary>
    ''' Copies the colours held in clsCustColor to the panels, labels, link labels and buttons, and
    ''' applies the grid skin to both grids. It returns True on every path.
    ''' </summary>
    Public Function SetColor() As Boolean

        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor

        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor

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

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        btnDaily.ForeColor = clsCustColor.ActionButton_ForeColor
        btnDaily.BackColor = clsCustColor.ActionButton_BackColor

        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        clsCustColor.SetGridSkin(MainGrid_Expiry)

        Return True

    End Function

#End Region

#Region "Confirmation Message Field Enum"

    ''' <summary>
    ''' Byte offsets of the position request fields, except MsgId, which is a message number rather
    ''' than an offset. ClientCode starts at 17 and TotSize is 29, so it spans 12 bytes.
    ''' </summary>
    Public Enum CLPOS_Reqest
        MsgId = 1461
        MsgType = 4
        MsgTag = 8
        GroupId = 12
        ClientType = 16
        ClientCode = 17
        TotSize = 29
    End Enum

#End Region

#Region "Reply Field Enum"

    ''' <summary>
    ''' Header offsets of the position reply. MsgId is a message number, and TotSize 72 is the
    ''' header length. Detail records follow CLPOS_FldReplyDet, where each record is 28 bytes and
    ''' ends with a 12-byte client code.
    ''' </summary>
    Public Enum CLPOS_FldReply
        MsgId = 1561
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

    Public Enum CLPOS_FldReplyDet
        SeriesId = 0
        SellQty = 4
        BuyQty = 8
        GroupId = 12
        ClientCode = 16
        TotSize = 28
    End Enum

    ''' <summary>
    ''' Header offsets of the trade reply read by DGT_FillGridData. TradeCount at 68 gives the loop
    ''' count, and TotSize 72 is added to every detail field offset. PacketRepCount equals the five
    ''' records per block assumed in that method.
    ''' </summary>
    Public Enum FldReply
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
    ''' Offsets within each 76-byte trade record. Field widths follow from the next offset: the
    ''' client code runs from 59 to 71, where the buy/sell flag starts, and the trade code runs from
    ''' 36 to 43.
    ''' </summary>
    Public Enum FldReplyDet
        GroupId = 0
        SeriresId = 4
        TradeId = 8
        Quantity = 12
        Price = 16
        Orderid = 20
        TradeCode = 36
        TradeTimeStamp = 43
        OrderTimeStamp = 51
        ClientCode = 59
        ByeSellFlag = 71
        ClientType = 72
        TransactType = 73
        TotSize = 76
    End Enum

#End Region

End Class
