' Works out, for each open position shown on this form, what closing it against the live market
' would earn, and places spread square-off orders from that result. The two DataRow functions
' price a single-series position, either at the top-of-book price or by walking up to five depth
' levels. Each writes the quantity and price into the row and returns the per-unit profit times
' the series multiplier. Their spread counterparts do the same for a near/far month row of
' SpreadGrid, filling columns 7 to 12 and the spread series id in column 15, and RefreshTimer_Tick
' reruns both for every row while UpdateFlag is set. The context-menu handlers check the row's
' group and non-zero profit, then SquareOffBadl inserts the offsetting order into SpreadOrders
' from the quantity, price and series id those functions left in the grid; the export handlers
' hand frmExport a caption table for the thirteen grid columns plus the data from FillSpreadTbl.
Partial Public Class frmQR_ClientwisePosition_DC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prices the row's net position against the top of book only: a long position (NetQuantity
    ''' &gt; 0) uses the buy side, a short one the sell side. BQty is that side's quantity capped at
    ''' the size of the position. For example, NetQuantity 30, BuyQty 50, BuyPrice 10250 and
    ''' ClosePrice 10000 give BQty 30, BPrice 102.50 and a return of (102.50 - 100.00) * multiplier.
    ''' The return is per unit, not per position. It is 0 when the series is not found, the position
    ''' is flat or the side has no quantity.
    ''' </summary>
    Public Function GetAvaQty_AvaPrice(ByVal SeriesId As Integer, ByRef tDataRow As DataRow) As Decimal
        Dim ArrIdx As Integer = -1
        Dim multiplier As Decimal
        Dim TotNetQty As Integer
        Dim ClientProfitLoss As Decimal = 0D
        Dim totQty As Integer
        Dim PosPrice, ClosePrice As Decimal
        ClosePrice = 0D

        ' Market-watch prices are stored as whole hundredths, so each one is divided by 100 before
        ' use; when the series is not found, multiplier and ClosePrice stay 0 and the row is left
        ' untouched.
        ArrIdx = Utility.GetMWArrIdx(SeriesId)
        If ArrIdx <> -1 Then
            multiplier = MWArr(ArrIdx).Multiplier
            ClosePrice = MWArr(ArrIdx).ClosePrice / 100
        End If


        TotNetQty = tDataRow.Item("NetQuantity")
        If ArrIdx <> -1 And TotNetQty <> 0 Then
            If TotNetQty > 0 Then
                totQty = MWArr(ArrIdx).BuyQty
                PosPrice = MWArr(ArrIdx).BuyPrice / 100
            Else
                totQty = MWArr(ArrIdx).SellQty
                PosPrice = MWArr(ArrIdx).SellPrice / 100
            End If
            If totQty <> 0 Then
                ' The position cannot be closed for more than its own size, so the displayed
                ' quantity is the smaller of the book quantity and the absolute net quantity.
                totQty = Math.Min(totQty, Math.Abs(TotNetQty))
                tDataRow("BQty") = Format(totQty, "####0")
            Else
                tDataRow("BQty") = ""
            End If
            If PosPrice <> 0 Then
                tDataRow("BPrice") = Format(PosPrice, "########0.00")
            Else
                tDataRow("BPrice") = ""
            End If
            ' The sign is flipped for a short position, so that in both cases a positive result
            ' means closing now gains against the close price.
            If totQty <> 0 Then
                If TotNetQty > 0 Then
                    ClientProfitLoss = (PosPrice - ClosePrice)
                Else
                    ClientProfitLoss = (ClosePrice - PosPrice)
                End If
                ClientProfitLoss = ClientProfitLoss * multiplier
            End If
        End If
        Return ClientProfitLoss
    End Function
    ''' <summary>
    ''' Prices the row's net position by consuming up to five depth levels of the matching side
    ''' until the position size is covered, and uses the quantity-weighted average of the prices
    ''' taken. For example, a long 30 against levels of 10 @ 100.00, 15 @ 101.00 and 20 @ 102.00
    ''' takes 10, then 15, then the remaining 5: (1000 + 1515 + 510) / 30 = 100.83. If the depth
    ''' runs out first, MQty is only what the book offered and the average is over that amount. The
    ''' return is per-unit profit times the multiplier, as in GetAvaQty_AvaPrice.
    ''' </summary>
    Public Function GetMaxQty_MaxPrice(ByVal SeriesId As Integer, ByRef tDataRow As DataRow) As Decimal
        Dim ArrIdx As Integer = -1
        Dim multiplier As Decimal
        Dim TotNetQty As Integer
        Dim ClientProfitLoss As Decimal = 0D
        Dim tQty As Integer = 0
        Dim WeightedPrice As Decimal = 0.0
        Dim WeightedAmount As Decimal = 0.0
        Dim i, traderCnt As Integer
        Dim ClosePrice As Decimal = 0D

        ArrIdx = Utility.GetMWArrIdx(SeriesId)
        If ArrIdx <> -1 Then
            multiplier = MWArr(ArrIdx).Multiplier
            ClosePrice = MWArr(ArrIdx).ClosePrice / 100
        End If

        TotNetQty = tDataRow.Item("NetQuantity")
        traderCnt = 0
        If ArrIdx <> -1 And TotNetQty <> 0 Then
            If TotNetQty > 0 Then
                For i = 0 To 4
                    If (MWArr(ArrIdx).BBOArr(i).BuyQty > 0) Then
                        traderCnt = traderCnt + 1
                        ' The strict < lets a level that exactly fills the position go to the Else
                        ' branch, which takes only the remainder and stops the walk.
                        If (tQty + MWArr(ArrIdx).BBOArr(i).BuyQty < TotNetQty) Then
                            tQty = tQty + MWArr(ArrIdx).BBOArr(i).BuyQty
                            WeightedAmount = WeightedAmount + (MWArr(ArrIdx).BBOArr(i).BuyQty * (MWArr(ArrIdx).BBOArr(i).BuyPrice / 100))
                        Else
                            WeightedAmount = WeightedAmount + ((TotNetQty - tQty) * (MWArr(ArrIdx).BBOArr(i).BuyPrice / 100))
                            tQty = TotNetQty
                            Exit For
                        End If
                    End If
                Next i
                If tQty <> 0 Then
                    WeightedPrice = WeightedAmount / tQty
                End If
            Else
                ' For a short position, the same walk runs over the sell side, using the absolute
                ' net quantity as the target.
                For i = 0 To 4
                    If (MWArr(ArrIdx).BBOArr(i).SellQty > 0) Then
                        traderCnt = traderCnt + 1
                        If (tQty + MWArr(ArrIdx).BBOArr(i).SellQty < Math.Abs(TotNetQty)) Then
                            tQty = tQty + MWArr(ArrIdx).BBOArr(i).SellQty
                            WeightedAmount = WeightedAmount + (MWArr(ArrIdx).BBOArr(i).SellQty * (MWArr(ArrIdx).BBOArr(i).SellPrice / 100))
                        Else
                            WeightedAmount = WeightedAmount + ((Math.Abs(TotNetQty) - tQty) * (MWArr(ArrIdx).BBOArr(i).SellPrice / 100))
                            tQty = Math.Abs(TotNetQty)
                            Exit For
                        End If
                    End If
                Next i

                If tQty <> 0 Then
                    WeightedPrice = WeightedAmount / tQty
                End If
            End If
            If tQty <> 0 Then
                tDataRow("MQty") = Format(tQty, "####0")
            Else
                tDataRow("MQty") = ""
            End If
            If WeightedPrice <> 0 Then
                tDataRow("MPrice") = Format(WeightedPrice, "########0.00")
            Else
                tDataRow("MPrice") = ""
            End If
            If tQty <> 0 Then
                If TotNetQty > 0 Then
                    ClientProfitLoss = (WeightedPrice - ClosePrice)
                Else
                    ClientProfitLoss = (ClosePrice - WeightedPrice)
                End If
                ClientProfitLoss = ClientProfitLoss * multiplier
            End If
        End If
        Return ClientProfitLoss
    End Function
    ''' <summary>
    ''' Spread-grid counterpart that fills the "Best Price" columns for one row. It looks up the
    ''' spread formed by the near and far month series and takes level 0 of its book: the buy side
    ''' for a Sidha row, the sell side otherwise. It writes the best quantity capped at the row's
    ''' position quantity in column 5, the best price, and the spread series id in column 15, which
    ''' SquareOffBadl later reads. It always returns True, and an unknown spread shows "N.A."
    ''' instead.
    ''' </summary>
    Public Function GetAvaQty_AvaPrice(ByVal NrMthSeriesId As Integer, ByVal FrMthSeriesId As Integer, ByVal CurrRow As Integer, ByVal SidhaFlag As Boolean) As Boolean
        Dim ArrIdx As Integer = -1
        Dim BestAskQty As Integer
        Dim BestAskPrice As Decimal
        Dim multi As Decimal

        ArrIdx = Utility.GetSpreadSeriesIndex(NrMthSeriesId, FrMthSeriesId)
        If ArrIdx <> -1 Then
            ' The multiplier comes from the SeriesArr entry of the spread's own series id, not
            ' from either leg's series.
            multi = SeriesArr(Utility.FindSeriesArrIndex(SpreadSeriesArr(ArrIdx).SeriesId)).Multiplier()
        End If

        If ArrIdx <> -1 Then
            If SidhaFlag = True Then
                BestAskQty = SpreadSeriesArr(ArrIdx).SpreadPriceArr(0).BQty()
                BestAskPrice = SpreadSeriesArr(ArrIdx).SpreadPriceArr(0).BPrice()
            Else
                BestAskQty = SpreadSeriesArr(ArrIdx).SpreadPriceArr(0).SQty()
                BestAskPrice = SpreadSeriesArr(ArrIdx).SpreadPriceArr(0).SPrice()
            End If
        End If

        If ArrIdx <> -1 Then
            ' Column 5 holds the current spread quantity, so the order size shown can never exceed
            ' the position being closed.
            SpreadGrid.Sheets(0).Cells(CurrRow, 7).Value = Math.Min(BestAskQty, CInt(SpreadGrid.Sheets(0).Cells(CurrRow, 5).Value))
            SpreadGrid.Sheets(0).Cells(CurrRow, 8).Value = BestAskPrice
            SpreadGrid.Sheets(0).Cells(CurrRow, 15).Value = SpreadSeriesArr(ArrIdx).SeriesId()
            ' When the book side is empty, column 9 is not recomputed and keeps whatever value and
            ' colour it had before.
            If BestAskQty > 0 Then
                If SidhaFlag = True Then
                    ' A Sidha row gains when the current spread price in column 6 is above the
                    ' best price; the other type gains when it is below. For example, with 5.00 in
                    ' column 6, a best price of 4.50 and a multiplier of 100, a Sidha row gets 50
                    ' and turns green.
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value = SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 8).Value
                Else
                    SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value = SpreadGrid.Sheets(0).Cells(CurrRow, 8).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value
                End If
                SpreadGrid.Sheets(0).Cells(CurrRow, 9).Value *= multi
                ' A result of exactly zero leaves the cell's colours as they were, so a cell that
                ' was green or red earlier keeps that colour.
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
    ''' Spread-grid counterpart that fills the "Max Quantity" columns 10 to 12. It scans up to five
    ''' levels of the spread book on the side chosen by SidhaFlag, keeping the quantity and average
    ''' price of each level that has a positive quantity. It stops at the first level whose quantity
    ''' reaches the position quantity in column 5 and caps the quantity there. If no level reaches
    ''' it, the last non-empty level's quantity and average price are used.
    ''' </summary>
    Public Function GetMaxQty_MaxPrice(ByVal NrMthSeriesId As Integer, ByVal FrMthSeriesId As Integer, ByVal CurrRow As Integer, ByVal SidhaFlag As Boolean) As Boolean
        Dim ArrIdx As Integer = -1
        Dim tmpQty As Integer
        ' Read before the lookup, so a row whose column 5 cannot convert to Integer fails here
        ' even when the spread is unknown.
        Dim PosQty As Integer = SpreadGrid.Sheets(0).Cells(CurrRow, 5).Value
        Dim WeightedAvgPrice As Decimal
        Dim i As Integer
        Dim multi As Decimal

        ArrIdx = Utility.GetSpreadSeriesIndex(NrMthSeriesId, FrMthSeriesId)
        If ArrIdx <> -1 Then
            multi = SeriesArr(Utility.FindSeriesArrIndex(SpreadSeriesArr(ArrIdx).SeriesId)).Multiplier()
        End If


        If ArrIdx <> -1 Then
            If SidhaFlag = True Then
                For i = 0 To 4
                    If SpreadSeriesArr(ArrIdx).SpreadPriceArr(i).BQty > 0 Then
                        tmpQty = SpreadSeriesArr(ArrIdx).SpreadPriceArr(i).BQty()
                        WeightedAvgPrice = SpreadSeriesArr(ArrIdx).SpreadPriceArr(i).BAvgPrice()
                        If tmpQty >= PosQty Then
                            tmpQty = PosQty
                            Exit For
                        End If
                    End If
                Next i
            Else
                For i = 0 To 4
                    If SpreadSeriesArr(ArrIdx).SpreadPriceArr(i).SQty > 0 Then
                        tmpQty = SpreadSeriesArr(ArrIdx).SpreadPriceArr(i).SQty()
                        WeightedAvgPrice = SpreadSeriesArr(ArrIdx).SpreadPriceArr(i).SAvgPrice()
                        If tmpQty >= PosQty Then
                            tmpQty = PosQty
                            Exit For
                        End If
                    End If
                Next i
            End If
        End If

        If ArrIdx <> -1 Then
            SpreadGrid.Sheets(0).Cells(CurrRow, 10).Value = tmpQty
            SpreadGrid.Sheets(0).Cells(CurrRow, 11).Value = WeightedAvgPrice
            ' The profit in column 12 follows the same sign rule, multiplier and colour rule as
            ' column 9 in GetAvaQty_AvaPrice.
            If tmpQty > 0 Then
                If SidhaFlag = True Then
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value = SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 11).Value
                Else
                    SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value = SpreadGrid.Sheets(0).Cells(CurrRow, 11).Value - SpreadGrid.Sheets(0).Cells(CurrRow, 6).Value
                End If
                SpreadGrid.Sheets(0).Cells(CurrRow, 12).Value *= multi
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
    ''' <summary>
    ''' Sets the grouping link's text before calling its click handler directly, then switches the
    ''' view from SpreadGrid to MainGrid.
    ''' </summary>
    Private Sub lnkChgView_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        llGrouping.Text = "Remove Grouping"
        llGrouping_LinkClicked(llGrouping, Nothing)
        SpreadGrid.Visible = False
        MainGrid.Visible = True

    End Sub

    Private Sub SpreadGrid_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles SpreadGrid.ButtonClicked

    End Sub
    ''' <summary>
    ''' Places a best-price square-off for the selected spread row. It does so only when the row's
    ''' group matches the trader's GroupId and the best-price profit in column 9 is non-zero;
    ''' otherwise nothing is placed and no message is shown, except for the other-group case.
    ''' </summary>
    Private Sub tsmiCmsSFBestPrice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiCmsSFBestPrice.Click
        Dim grp_Id As Integer = 0
        Dim CellIdx As Integer
        With SpreadGrid.Sheets(0)
            CellIdx = .ActiveRowIndex
            ' Column 0 names the group as "Group01". The position reply carries no group
            ' (FillGridData leaves it empty), so an empty one is taken as the trader's own.
            grp_Id = If(.Cells(CellIdx, 0).Text = "", GroupId, Val(.Cells(CellIdx, 0).Text.Substring(6)))
            If grp_Id = GroupId Then
                ' Column 9 is only filled by GetAvaQty_AvaPrice, so a row the refresh has not yet
                ' priced has no profit there and is skipped.
                If .Cells(CellIdx, 9).Value <> 0 Then
                    If SquareOffBadl(CellIdx, True) Then
                        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Square Off @Best Price order placed, Please go back and Press 'Refresh' button to see effects !")

                    Else
                        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Error occured while saving Square Off @Best Price order.")

                    End If
                End If

            Else
                MsgBox("Cannot square off position of a client which belongs to other group.", MsgBoxStyle.Information)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Same flow as the best-price handler, but it requires the max-quantity profit in column 12
    ''' and asks SquareOffBadl for the quantity and price in columns 10 and 11.
    ''' </summary>
    Private Sub tsmiCmsSFMaxQty_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiCmsSFMaxQty.Click
        Dim grp_Id As Integer = 0
        Dim CellIdx As Integer
        With SpreadGrid.Sheets(0)
            CellIdx = .ActiveRowIndex
            ' The group is taken from column 0 in the same way as in the best-price handler.
            grp_Id = If(.Cells(CellIdx, 0).Text = "", GroupId, Val(.Cells(CellIdx, 0).Text.Substring(6)))
            If grp_Id = GroupId Then
                If .Cells(CellIdx, 12).Value <> 0 Then
                    If SquareOffBadl(CellIdx, False) Then
                        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Square off-Max Quantity order Saved.")

                    Else
                        Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Error occured while saving Square off-Max Quantity order.")

                    End If
                End If
            Else
                MsgBox("Cannot square off position of a client which belongs to other group.", MsgBoxStyle.Information)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Inserts one spread order that offsets the position in grid row RowPos. It uses the
    ''' best-price columns 7 and 8 when BestPriceFlag is True, or the max-quantity columns 10 and 11
    ''' otherwise. It returns False when the insert throws, and the error itself is not reported. Cn
    ''' must already be open, since ExecuteNonQuery throws on a closed connection and that would
    ''' also surface here only as False.
    ''' </summary>
    Public Function SquareOffBadl(ByVal RowPos As Integer, ByVal BestPriceFlag As Boolean) As Boolean
        Dim OrderQty As Integer
        Dim OrderPrice As Decimal
        Dim Cmd As OleDb.OleDbCommand
        Dim SQLStr, ClientCode As String
        Dim nRetention As Integer = 0
        Dim nDays As Integer

        Dim Success As Boolean = True
        Dim OrderId As String = ""
        With SpreadGrid.Sheets(0)
            If (BestPriceFlag) Then
                OrderQty = .Cells(RowPos, 7).Value
                OrderPrice = .Cells(RowPos, 8).Value
            Else
                OrderQty = .Cells(RowPos, 10).Value
                OrderPrice = .Cells(RowPos, 11).Value
            End If
            SQLStr = "INSERT INTO SpreadOrders(BadlaType, SpreadSeriesId, NrMthSeriesId, NrMthSeriesPrice, FrMthSeriesId, FrMthSeriesPrice, Qty,RemQty, Price, ClientType, ClientCode,Retention, Days, OrdType, OrdDateTime,UnderProcessFlag, TraderCode, MemberCode,OrderId, LastGroupNo, DelFlag)"
            SQLStr = SQLStr & " VALUES(@BadlaType, @SpreadSeriesId, @NrMthSeriesId, @NrMthSeriesPrice, @FrMthSeriesId, @FrMthSeriesPrice, @Qty,RemQty, @Price, @ClientType, @ClientCode,@Retention, @Days, @OrdType, @OrdDateTime,@UnderProcessFlag,@TraderCode,@MemberCode,@OrderId, @LastGroupNo,@DelFlag)"

            ' OleDb binds parameters by their position in the collection, not by their names, so
            ' the order of the Adds below must follow the order of the placeholders in the VALUES
            ' list.
            Cmd = New OleDb.OleDbCommand(SQLStr, Cn)
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@BadlaType", OleDb.OleDbType.VarChar))
            ' The new order takes the opposite badla type to the row: a type in column 2 starting
            ' with "S" becomes "U", and any other type becomes "S".
            Cmd.Parameters("@BadlaType").Value = IIf(.Cells(RowPos, 2).Text.Substring(0, 1) = "S", "U", "S")

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@SpreadSeriesId", OleDb.OleDbType.Integer))
            ' Column 15 is written only by the spread GetAvaQty_AvaPrice, so the row must have
            ' been refreshed before an order can carry the right spread series id.
            Cmd.Parameters("@SpreadSeriesId").Value = .Cells(RowPos, 15).Value

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@NrMthSeriesId", OleDb.OleDbType.Integer))
            Cmd.Parameters("@NrMthSeriesId").Value = .Cells(RowPos, 13).Value

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@NrMthSeriesPrice", OleDb.OleDbType.Decimal))
            Cmd.Parameters("@NrMthSeriesPrice").Value = 0


            Cmd.Parameters.Add(New OleDb.OleDbParameter("@FrMthSeriesId", OleDb.OleDbType.Integer))
            Cmd.Parameters("@FrMthSeriesId").Value = .Cells(RowPos, 14).Value

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@FrMthSeriesPrice", OleDb.OleDbType.Decimal))
            Cmd.Parameters("@FrMthSeriesPrice").Value = 0

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Qty", OleDb.OleDbType.Integer))
            ' Qty and RemQty both start at the full order size, since nothing of a new order has
            ' been filled.
            Cmd.Parameters("@Qty").Value = OrderQty

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@RemQty", OleDb.OleDbType.Integer))
            Cmd.Parameters("@RemQty").Value = OrderQty


            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Price", OleDb.OleDbType.Decimal))
            Cmd.Parameters("@Price").Value = OrderPrice


            ClientCode = Trim(.Cells(RowPos, 1).Text)
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@ClientType", OleDb.OleDbType.VarChar))
            ' A client code of "OWN" in any letter case marks a proprietary order; any other code
            ' is a client order.
            Cmd.Parameters("@ClientType").Value = IIf(ClientCode.ToUpper = "OWN", "O", "N")

            ' The spread monitor sends the code as 12 bytes, as frmOrderSpread stores it.
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@ClientCode", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@ClientCode").Value = PadR(ClientCode, 12)


            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Retention", OleDb.OleDbType.VarChar))
            ' Fixed order attributes: good-for-day retention for one day, order type "P", not yet
            ' under processing, group number 0 and not deleted.
            Cmd.Parameters("@Retention").Value = "GFD"

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@Days", OleDb.OleDbType.Integer))
            Cmd.Parameters("@Days").Value = 1

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@OrdType", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@OrdType").Value = "P"

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@OrdDateTime", OleDb.OleDbType.Date))
            Cmd.Parameters("@OrdDateTime").Value = Now

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@UnderProcessFlag", OleDb.OleDbType.Boolean))
            Cmd.Parameters("@UnderProcessFlag").Value = False

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@TraderCode", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@TraderCode").Value = TraderCd

            Cmd.Parameters.Add(New OleDb.OleDbParameter("@MemberCode", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@MemberCode").Value = MemberCd


            'Get the Order Id....
            OrderId = Utility.GetOrderId(.Cells(RowPos, 15).Value)
            Cmd.Parameters.Add(New OleDb.OleDbParameter("@OrderId", OleDb.OleDbType.VarChar))
            Cmd.Parameters("@OrderId").Value = OrderId


            Cmd.Parameters.Add(New OleDb.OleDbParameter("@LastGroupNo", OleDb.OleDbType.Integer))
            Cmd.Parameters("@LastGroupNo").Value = 0


            Cmd.Parameters.Add(New OleDb.OleDbParameter("@DelFlag", OleDb.OleDbType.Boolean))
            Cmd.Parameters("@DelFlag").Value = False

            Try
                ' Only after a successful insert is the near-month series flagged in SpreadMon's
                ' market-change list; a failed insert skips this step and returns False.
                Cmd.ExecuteNonQuery()
                SpreadMon.UpdateMktChangeArr(.Cells(RowPos, 13).Value)
            Catch ex As Exception
                Success = False
            End Try
        End With
        Return Success
    End Function
    ''' <summary>
    ''' Recomputes the best-price and max-quantity columns of every spread row, but only when
    ''' UpdateFlag has been set and SpreadGrid is on screen. Otherwise a tick does nothing and the
    ''' flag stays set for a later tick.
    ''' </summary>
    Private Sub RefreshTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        If UpdateFlag = True And SpreadGrid.Visible = True Then
            ' The timer is stopped while the rows are recalculated, so no further tick can start
            ' another pass over the grid until this one finishes.
            RefreshTimer.Stop()

            Dim rno As Integer
            Dim SidhaFlag As Boolean
            With SpreadGrid.Sheets(0)
                For rno = 0 To .RowCount - 1
                    ' The side is the row's badla type in column 2, as FillSpreadGrid chose it
                    ' from the sign of the position.
                    SidhaFlag = IIf(.Cells(rno, 2).Text = "Sidha", True, False)
                    ' Columns 13 and 14 hold the near and far month series ids that identify each
                    ' row's spread.
                    Call GetAvaQty_AvaPrice(.Cells(rno, 13).Value, .Cells(rno, 14).Value, rno, SidhaFlag)
                    ' This call uses the same side as the call above.
                    Call GetMaxQty_MaxPrice(.Cells(rno, 13).Value, .Cells(rno, 14).Value, rno, SidhaFlag)
                Next
            End With

            RefreshTimer.Start()
            UpdateFlag = False
        End If

    End Sub

    ''' <summary>
    ''' Runs the same grouping step as lnkChgView_LinkClicked but leaves the visible grid unchanged.
    ''' </summary>
    Private Sub lnkChgPriceCalc_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        llGrouping.Text = "Remove Grouping"
        llGrouping_LinkClicked(llGrouping, Nothing)
    End Sub

    ''' <summary>
    ''' One handler serves all six export menu items, and sender is passed on to SetExportFlagTrue.
    ''' It builds a caption table with an unnamed first column and one row per SpreadGrid column, in
    ''' grid column order 0 to 12. FillSpreadTbl is called before the dialog opens so that the
    ''' export data is current.
    ''' </summary>
    Private Sub ExportToMSExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToMSExcelToolStripMenuItem.Click, ExportToMSExcelWithHeadersToolStripMenuItem.Click, ExportToXmlToolStripMenuItem1.Click, ToolStripMenuItem3.Click, ToolStripMenuItem4.Click, ToolStripMenuItem5.Click
        Dim frmObj As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpTable As New DataTable

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable.Columns.Add(tmpColumn)


        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Group Id"
        tmpTable.Rows.Add(tmpRow)


        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Badla Type"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Near Month Series"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Far Month Series"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Current Spread Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Current Spread Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Best Price Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Best Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Best Price Profit/Unit"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Max Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Max Quantity Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Max Quantity Profit/Unit"
        tmpTable.Rows.Add(tmpRow)

        Call FillSpreadTbl()
        ' The local tmpTable hides the form field of the same name, so Me.tmpTable is needed to
        ' pass the field rather than the caption table.
        Utility.SetExportFlagTrue(sender, FormName, tmpTable, Me.tmpTable)
        ' frmExport here is the form's default instance, the same one SetExportFlagTrue was given
        ' the data for, not the unused frmObj.
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Prepares frmExport's default instance for one export and shows it modally. ExpType 1 gives
    ''' MS Excel, 2 gives MS Excel with headers, and any other value gives XML. The caption table
    ''' lists the thirteen SpreadGrid columns, and the data comes from tmpTableSpread after
    ''' FillSpreadTbl has run.
    ''' </summary>
    Public Function ExportToExcel(ByVal ExpType As Byte)
        Dim frmObj As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpTable As New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""
        If ExpType = 1 Then
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel Format......."
        ElseIf ExpType = 2 Then
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
        Else
            frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."
        End If
        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable.Columns.Add(tmpColumn)


        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Group Id"
        tmpTable.Rows.Add(tmpRow)


        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Badla Type"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Near Month Series"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Far Month Series"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Current Spread Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Current Spread Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Best Price Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Best Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Best Price Profit/Unit"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Max Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Max Quantity Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Max Quantity Profit/Unit"
        tmpTable.Rows.Add(tmpRow)

        Call FillSpreadTbl()
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable
            ' Sets column 0 of every caption row to True, so that every grid column starts out
            ' selected for export.
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next i
            .PassEntryName = FormName
            ' The same tmpTableSpread feeds both the preview grid and tmpPassTbl, so the exported
            ' data matches what the dialog shows.
            .NewExpGrid.Sheets(0).DataSource = tmpTableSpread
            ' Exactly one of the three format flags is set, matching the message chosen at the
            ' start.
            If ExpType = 1 Then
                .ExcelFlag = True
                .ExcelWithHDFlag = False
                .XMLFlag = False
            ElseIf ExpType = 2 Then
                .ExcelFlag = False
                .ExcelWithHDFlag = True
                .XMLFlag = False
            Else
                .ExcelFlag = False
                .ExcelWithHDFlag = False
                .XMLFlag = True
            End If
            .tmpPassTbl = tmpTableSpread
        End With

        frmExport.ShowDialog()
    End Function
End Class
