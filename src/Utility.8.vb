' Shared helpers for a spread-order desk kept in an OleDb database on the module connection Cn.
' They cover a start-of-day rollover, order-log writes, per-series serial numbers, lookups into
' in-memory series arrays, a price-band check, saved form layout and byte-order swaps.
' BeginSession runs first: it purges stale orders and log rows, rebuilds the database file from a
' template and copies the surviving SpreadOrders and GenSrl rows into it. During trading,
' GetOrderId and GetLastGroup hand out rising numbers, AddtoOrderLog records each leg under a
' parent TranId and group, and the UpdateOrderLog methods fill in traded quantity and order id.
' GetSpreadPrice1 then reads a group's two legs back to compute a spread, and the database methods
' expect Cn to be open and use no transactions.
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Data
Imports System.Xml
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Excel
Imports FarPoint.CalcEngine

Partial Module Utility


#Region "Begin/End Functions"


    ''' <summary>
    ''' Start-of-day rollover. With FirstFlag set it only stamps DateToday. Otherwise, unless
    ''' DefSetup already shows today, it deletes expired data and moves Data.SELDAREX aside as
    ''' Data1.SELDAREX. It then copies the template into place and re-inserts the kept SpreadOrders
    ''' and GenSrl rows. Errors are not caught, so a failure partway leaves the files in whatever
    ''' state it reached.
    ''' </summary>
    Public Function BeginSession() As Boolean
        Dim Sql As String
        Dim OCmd, OCmd1, OCmd2 As OleDbCommand
        Dim OAdp As OleDbDataAdapter
        Dim Dt As DataTable = New DataTable
        Dim Cn1 As OleDbConnection = New OleDbConnection
        ' Runs on both paths, so no order stays marked as in process from an earlier run.
        Sql = "UPDATE SpreadOrders SET UnderProcessFlag=False"
        OCmd = New OleDbCommand(Sql, Cn)
        OCmd.ExecuteNonQuery()
        ' The first-run path skips the purge and the file rebuild entirely and only records the
        ' date.
        If FirstFlag Then
            OCmd = New OleDbCommand("UPDATE DefSetup SET DateToday=@DateToday", Cn)
            OCmd.Parameters.Add(New OleDbParameter("@DateToday", OleDbType.Date))
            OCmd.Parameters("@DateToday").Value = ServerDate
            OCmd.ExecuteNonQuery()
        Else
            Sql = "SELECT * FROM DefSetup"
            OCmd1 = New OleDbCommand(Sql, Cn)
            OAdp = New OleDbDataAdapter(OCmd1)
            Dt.Clear()
            OAdp.Fill(Dt)
            If Dt.Rows.Count > 0 Then
                ' The stored date is compared with the local clock's date, not ServerDate. A match
                ' means the rollover already happened today. If DefSetup has no row at all, the
                ' purge is skipped but the file rebuild below still runs.
                If Convert.ToDateTime(Dt.Rows(0).Item("DateToday")).Date = Now.Date Then Return True
                ' The whole log is cleared, so OrderLog only ever holds legs written since the
                ' last rollover.
                Sql = "DELETE * FROM OrderLog"
                OCmd2 = New OleDbCommand(Sql, Cn)
                OCmd2.ExecuteNonQuery()
                Sql = "DELETE * FROM SpreadOrders WHERE DelFlag "
                OCmd2 = New OleDbCommand(Sql, Cn)
                OCmd2.ExecuteNonQuery()
                '-- delete GFD order
                Sql = "DELETE * FROM SpreadOrders WHERE Retention='GFD' OR RemQty = 0 "
                ' RemQty = 0 removes fully filled orders whatever their retention.
                OCmd2 = New OleDbCommand(Sql, Cn)
                OCmd2.ExecuteNonQuery()
                '-- delete GTD order expired
                Sql = "DELETE * FROM SpreadOrders WHERE Retention='GTD' AND dateAdd('d', Days-1, OrdDateTime) < #" & Format(ServerDate, "MM/dd/yyyy") & "#"
                ' A GTD order lives Days calendar days counting its own day. For example, Days = 3
                ' placed on the 10th at 10:00 gives the 12th 10:00. That is not below midnight of
                ' the 12th, so the order is kept, but it is below midnight of the 13th, so it is
                ' deleted then.
                OCmd2 = New OleDbCommand(Sql, Cn)
                OCmd2.ExecuteNonQuery()
                ' --------- delete from genserial which is not present in spread orders
                BODGenSrl()
            End If
            ' Cn must be closed before its file can be renamed below.
            Cn.Close()
            ' Data1.SELDAREX must not exist yet, because RenameFile throws if the name is taken. The
            ' file is deleted only at the end of a completed rollover.
            My.Computer.FileSystem.RenameFile(My.Application.Info.DirectoryPath + "\Data.SELDAREX", "Data1.SELDAREX")
            ' The fresh copy starts from the template's tables, while Data1.SELDAREX keeps the
            ' purged rows to be copied back.
            My.Computer.FileSystem.CopyFile(My.Application.Info.DirectoryPath + "\Template.SELDAREX", My.Application.Info.DirectoryPath + "\Data.SELDAREX")
            ' Cn is reopened with its unchanged connection string. Every INSERT below goes through
            ' Cn, while the reads go through Cn1.
            Cn.Open()
            ' ConnStr is a format string whose {0} receives the file path.
            Cn1.ConnectionString = String.Format(ConnStr, My.Application.Info.DirectoryPath + "\Data1.SELDAREX")
            Cn1.Open()
            Sql = "SELECT * FROM SpreadOrders"
            OCmd1 = New OleDbCommand(Sql, Cn1)
            OAdp = New OleDbDataAdapter(OCmd1)
            Dt.Clear()
            OAdp.Fill(Dt)
            If Dt.Rows.Count > 0 Then
                ' One INSERT per surviving order, building a new command each pass and reading
                ' each column from the row by name.
                For Cnt As Integer = 0 To Dt.Rows.Count - 1
                    Sql = "INSERT INTO SpreadOrders(BadlaType, SpreadSeriesId, NrMthSeriesId, NrMthSeriesPrice, FrMthSeriesId, FrMthSeriesPrice, Qty,RemQty, Price, ClientType, ClientCode,"
                    Sql &= "Retention, Days, OrdType, OrdDateTime,UnderProcessFlag,TraderCode,MemberCode, OrderId, LastGroupNo, DelFlag)"
                    Sql &= " VALUES(@BadlaType, @SpreadSeriesId, @NrMthSeriesId, @NrMthSeriesPrice, @FrMthSeriesId, @FrMthSeriesPrice, @Qty,RemQty, @Price, @ClientType, @ClientCode,"
                    Sql &= "@Retention, @Days, @OrdType, @OrdDateTime, @UnderProcessFlag,@TraderCode,@MemberCode,@OrderId, @LastGroupNo, @DelFlag)"
                    OCmd2 = New OleDbCommand(Sql, Cn)
                    OCmd2.Parameters.Add(New OleDbParameter("@BadlaType", OleDbType.VarChar))
                    OCmd2.Parameters("@BadlaType").Value = Dt.Rows(Cnt).Item("BadlaType")
                    OCmd2.Parameters.Add(New OleDbParameter("@SpreadSeriesId", OleDbType.Integer))
                    OCmd2.Parameters("@SpreadSeriesId").Value = Dt.Rows(Cnt).Item("SpreadSeriesId")
                    OCmd2.Parameters.Add(New OleDbParameter("@NrMthSeriesId", OleDbType.Integer))
                    OCmd2.Parameters("@NrMthSeriesId").Value = Dt.Rows(Cnt).Item("NrMthSeriesId")
                    OCmd2.Parameters.Add(New OleDbParameter("@NrMthSeriesPrice", OleDbType.Decimal))
                    OCmd2.Parameters("@NrMthSeriesPrice").Value = Dt.Rows(Cnt).Item("NrMthSeriesPrice")
                    OCmd2.Parameters.Add(New OleDbParameter("@FrMthSeriesId", OleDbType.Integer))
                    OCmd2.Parameters("@FrMthSeriesId").Value = Dt.Rows(Cnt).Item("FrMthSeriesId")
                    OCmd2.Parameters.Add(New OleDbParameter("@FrMthSeriesPrice", OleDbType.Decimal))
                    OCmd2.Parameters("@FrMthSeriesPrice").Value = Dt.Rows(Cnt).Item("FrMthSeriesPrice")
                    OCmd2.Parameters.Add(New OleDbParameter("@Qty", OleDbType.Integer))
                    OCmd2.Parameters("@Qty").Value = Dt.Rows(Cnt).Item("Qty")
                    OCmd2.Parameters.Add(New OleDbParameter("@RemQty", OleDbType.Integer))
                    OCmd2.Parameters("@RemQty").Value = Dt.Rows(Cnt).Item("RemQty")
                    OCmd2.Parameters.Add(New OleDbParameter("@Price", OleDbType.Decimal))
                    OCmd2.Parameters("@Price").Value = Dt.Rows(Cnt).Item("Price")
                    OCmd2.Parameters.Add(New OleDbParameter("@ClientType", OleDbType.VarChar))
                    OCmd2.Parameters("@ClientType").Value = Dt.Rows(Cnt).Item("ClientType")
                    OCmd2.Parameters.Add(New OleDbParameter("@ClientCode", OleDbType.VarChar))
                    OCmd2.Parameters("@ClientCode").Value = Dt.Rows(Cnt).Item("ClientCode")
                    OCmd2.Parameters.Add(New OleDbParameter("@Retention", OleDbType.VarChar))
                    OCmd2.Parameters("@Retention").Value = Dt.Rows(Cnt).Item("Retention")
                    OCmd2.Parameters.Add(New OleDbParameter("@Days", OleDbType.Integer))
                    OCmd2.Parameters("@Days").Value = Dt.Rows(Cnt).Item("Days")
                    OCmd2.Parameters.Add(New OleDbParameter("@OrdType", OleDbType.VarChar))
                    OCmd2.Parameters("@OrdType").Value = Dt.Rows(Cnt).Item("OrdType")
                    OCmd2.Parameters.Add(New OleDbParameter("@OrdDateTime", OleDbType.Date))
                    OCmd2.Parameters("@OrdDateTime").Value = Dt.Rows(Cnt).Item("OrdDateTime")
                    OCmd2.Parameters.Add(New OleDbParameter("@UnderProcessFlag", OleDbType.Boolean))
                    OCmd2.Parameters("@UnderProcessFlag").Value = Dt.Rows(Cnt).Item("UnderProcessFlag")
                    OCmd2.Parameters.Add(New OleDbParameter("@TraderCode", OleDbType.VarChar))
                    OCmd2.Parameters("@TraderCode").Value = Dt.Rows(Cnt).Item("TraderCode")
                    OCmd2.Parameters.Add(New OleDbParameter("@MemberCode", OleDbType.VarChar))
                    OCmd2.Parameters("@MemberCode").Value = Dt.Rows(Cnt).Item("MemberCode")
                    OCmd2.Parameters.Add(New OleDbParameter("@OrderId", OleDbType.VarChar))
                    OCmd2.Parameters("@OrderId").Value = Dt.Rows(Cnt).Item("OrderId")
                    OCmd2.Parameters.Add(New OleDbParameter("@LastGroupNo", OleDbType.Integer))
                    OCmd2.Parameters("@LastGroupNo").Value = Dt.Rows(Cnt).Item("LastGroupNo")
                    OCmd2.Parameters.Add(New OleDbParameter("@DelFlag", OleDbType.Boolean))
                    OCmd2.Parameters("@DelFlag").Value = Dt.Rows(Cnt).Item("DelFlag")
                    OCmd2.ExecuteNonQuery()
                Next
            End If

            ' Closing Cn1 does not stop the GenSrl read below, because OleDbDataAdapter.Fill opens
            ' a closed connection for the query and closes it again.
            Cn1.Close()
            '----------------- TRANSFER GENSERIAL ------------------------------
            Sql = "SELECT * FROM GenSrl"
            OCmd1 = New OleDbCommand(Sql, Cn1)
            Dt.Clear()
            OAdp = New OleDbDataAdapter(OCmd1)
            OAdp.Fill(Dt)
            If Dt.Rows.Count > 0 Then
                For Cnt As Integer = 0 To Dt.Rows.Count - 1
                    ' Copying LastNo keeps GetOrderId numbering from restarting for series that
                    ' still have orders. BODGenSrl has already dropped the rows for the other
                    ' series.
                    Sql = "INSERT INTO GenSrl( SeriesId, LastNo) VALUES( " & Dt.Rows(Cnt).Item("SeriesId") & "," & Dt.Rows(Cnt).Item("LastNo") & "  ) "
                    OCmd = New OleDbCommand(Sql, Cn)
                    OCmd.ExecuteNonQuery()
                Next
            End If
            ' Stamping DateToday marks the rollover done, so a later call on the same day returns
            ' early.
            OCmd = New OleDbCommand("UPDATE DefSetup SET DateToday=@DateToday", Cn)
            OCmd.Parameters.Add(New OleDbParameter("@DateToday", OleDbType.Date))
            OCmd.Parameters("@DateToday").Value = ServerDate
            OCmd.ExecuteNonQuery()
            ' Removing Data1.SELDAREX here lets the next rollover rename again.
            My.Computer.FileSystem.DeleteFile(My.Application.Info.DirectoryPath + "\Data1.SELDAREX")
        End If

        ' Every path that completes returns True, so failures only show up as exceptions.
        Return True
    End Function
#End Region

#Region "Function for OrderLog & Genserial"
    ''' <summary>
    ''' Writes one leg row with TradeQty 0 and an empty OrderId, and returns its TranId. That id is
    ''' later passed to UpdateOrderLogTradeQty and UpdateOrderLogOrderId. GetSpreadPrice1 reads rows
    ''' back by ParTranId and GroupId.
    ''' </summary>
    Public Function AddtoOrderLog(ByVal ParTranId As Integer, ByVal OrderType As Byte, ByVal SeriesId As Integer, ByVal BuyFlag As Boolean, ByVal Qty As Integer,
                                 ByVal Price As Decimal, ByVal GroupId As Integer) As Integer
        Dim TranId As Integer = 0
        Dim Sql As String = "INSERT INTO OrderLog(ParTranId, OrderTime, OrderType, SeriesId, BuyORSell, OrdQty, Price, TradeQty, OrderId, GroupId) "
        Sql &= " VALUES(@ParTranId,@OrderTime,@OrderType, @SeriesId,@BuyORSell,@OrdQty,@Price,@TradeQty,@OrderId,@GroupId)"
        Dim OCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        ' OleDb binds parameters by position, not by name, so the Add calls must follow the
        ' placeholder order in the SQL.
        OCmd.Parameters.Add(New OleDbParameter("@ParTranId", OleDbType.Integer))
        OCmd.Parameters("@ParTranId").Value = ParTranId
        OCmd.Parameters.Add(New OleDbParameter("@OrderTime", OleDbType.Date))
        OCmd.Parameters("@OrderTime").Value = Now()
        OCmd.Parameters.Add(New OleDbParameter("@OrderType", OleDbType.Integer))
        OCmd.Parameters("@OrderType").Value = OrderType
        OCmd.Parameters.Add(New OleDbParameter("@SeriesId", OleDbType.Integer))
        OCmd.Parameters("@SeriesId").Value = SeriesId
        OCmd.Parameters.Add(New OleDbParameter("@BuyORSell", OleDbType.VarChar))
        ' BuyORSell holds "B" or "S", and GetSpreadPrice1 relies on that order when it sorts.
        OCmd.Parameters("@BuyORSell").Value = IIf(BuyFlag = True, "B", "S")
        OCmd.Parameters.Add(New OleDbParameter("@OrdQty", OleDbType.VarChar))
        OCmd.Parameters("@OrdQty").Value = Qty
        OCmd.Parameters.Add(New OleDbParameter("@Price", OleDbType.Decimal))
        OCmd.Parameters("@Price").Value = Price
        OCmd.Parameters.Add(New OleDbParameter("@TradeQty", OleDbType.Integer))
        ' These two values are placeholders that the two update methods below overwrite later.
        OCmd.Parameters("@TradeQty").Value = 0
        OCmd.Parameters.Add(New OleDbParameter("@OrderId", OleDbType.VarChar))
        OCmd.Parameters("@OrderId").Value = ""
        OCmd.Parameters.Add(New OleDbParameter("@GroupId", OleDbType.Integer))
        OCmd.Parameters("@GroupId").Value = GroupId
        ' On any failure the exception is dropped and 0 is returned: the callers log the legs only
        ' after dispatching them, and must go on to track them.
        Try
            OCmd.ExecuteNonQuery()
            '--------- Select MAx(TranId) to TranId
            Sql = "SELECT MAX(TranId) FROM OrderLog"
            ' The returned id is the highest TranId in the table, which is taken to be the row
            ' just inserted.
            Dim OCmd1 As OleDbCommand = New OleDbCommand(Sql, Cn)
            TranId = Convert.ToInt32(OCmd1.ExecuteScalar)
        Catch ex As Exception
        End Try
        Return TranId
    End Function
    ''' <summary>
    ''' Adds Qty to the running TradeQty rather than replacing it, so fills of 10 and then 15 leave
    ''' 25. A TranId that matches no row affects nothing and still returns True.
    ''' </summary>
    Public Function UpdateOrderLogTradeQty(ByVal TranId As Integer, ByVal Qty As Integer) As Boolean
        Dim Sql As String = "UPDATE OrderLog SET TradeQty=TradeQty+@Qty WHERE TranId=@TranId"
        Dim OCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        OCmd.Parameters.Add(New OleDbParameter("@Qty", OleDbType.Integer))
        OCmd.Parameters("@Qty").Value = Qty
        OCmd.Parameters.Add(New OleDbParameter("@TranId", OleDbType.Integer))
        OCmd.Parameters("@TranId").Value = TranId
        Try
            OCmd.ExecuteNonQuery()
        Catch ex As Exception
            Return False
        End Try
        ' True is returned only when the update succeeds.
        Return True

    End Function
    ''' <summary>
    ''' Overwrites OrderId outright. As with the trade-quantity update, a TranId with no row still
    ''' returns True.
    ''' </summary>
    Public Function UpdateOrderLogOrderId(ByVal TranId As Integer, ByVal OrderId As String) As Boolean
        Dim Sql As String = "UPDATE OrderLog SET OrderId=@OrderId WHERE TranId=@TranId"
        Dim OCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        OCmd.Parameters.Add(New OleDbParameter("@OrderId", OleDbType.VarChar))
        OCmd.Parameters("@OrderId").Value = OrderId
        OCmd.Parameters.Add(New OleDbParameter("@TranId", OleDbType.Integer))
        OCmd.Parameters("@TranId").Value = TranId
        Try
            OCmd.ExecuteNonQuery()
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
#End Region


    ''' <summary>
    ''' Linear search that returns the first matching slot, or -1 when the series is absent.
    ''' SeriesArr must already be allocated, since Length is read on it.
    ''' </summary>
    Public Function FindSeriesArrIndex(ByVal SeriesId As Integer) As Integer
        Dim Ind As Integer = -1
        For Cnt As Integer = 0 To SeriesArr.Length - 1
            If SeriesArr(Cnt).SeriesId = SeriesId Then
                Ind = Cnt
                Exit For
            End If
        Next
        Return Ind
    End Function
    ''' <summary>
    ''' Same first-match, -1-if-absent search over SeriesDCArr.
    ''' </summary>
    Public Function FindSeriesDCArrIndex(ByVal SeriesId As Integer) As Integer
        Dim Ind As Integer = -1
        For Cnt As Integer = 0 To SeriesDCArr.Length - 1
            If SeriesDCArr(Cnt).SeriesId = SeriesId Then
                Ind = Cnt
                Exit For
            End If
        Next
        Return Ind
    End Function
    ''' <summary>
    ''' Same search over ProdArr, keyed on ProdId.
    ''' </summary>
    Public Function FindProductArrIndex(ByVal ProductId As Integer) As Integer
        Dim Ind As Integer = -1
        For Cnt As Integer = 0 To ProdArr.Length - 1
            If ProdArr(Cnt).ProdId = ProductId Then
                Ind = Cnt
                Exit For
            End If
        Next
        Return Ind
    End Function

    ''' <summary>
    ''' Builds a 15-character id: the series as six digits followed by its next serial as nine
    ''' digits. For example, series 42 with a stored LastNo of 6 returns "000042000000007" and
    ''' leaves LastNo at 7.
    ''' </summary>
    Public Function GetOrderId(ByVal SeriesId As Integer) As String
        Dim LastNo As Integer
        Dim Str As String = Format(SeriesId, "000000")
        Dim Sql As String = "SELECT LastNo FROM GenSrl WHERE SeriesId=" & SeriesId
        Dim oCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        Dim Dt As DataTable = New DataTable
        Dt.Clear()
        Dim oDR As OleDbDataAdapter = New OleDbDataAdapter(oCmd)
        oDR.Fill(Dt)
        If Dt.Rows.Count > 0 Then
            ' The next number is computed from the value read here, while the UPDATE increments
            ' the stored value on its own in a separate statement.
            LastNo = Convert.ToInt32(Dt.Rows(0).Item("LastNo")) + 1
            Sql = "UPDATE GenSrl SET LastNo=LastNo + 1 WHERE SeriesId=" & SeriesId
        Else
            ' A series with no GenSrl row starts at 1 and gets its row created.
            LastNo = 1
            Sql = "INSERT INTO GenSrl( SeriesId, LastNo ) VALUES( " & SeriesId & ", 1)"
        End If
        oCmd = New OleDbCommand(Sql, Cn)
        oCmd.ExecuteNonQuery()
        Str &= Format(LastNo, "000000000")
        Return Str
    End Function
    '-------- Call during BOD in BOD process
    Public Function BODGenSrl() As Boolean
        Dim Flag As Boolean = True
        ' Leaves serial counters only for series that still have at least one order. GetOrderId
        ' recreates a deleted counter starting at 1.
        Dim Sql As String = "DELETE * FROM GenSrl WHERE SeriesId NOT IN ( SELECT SpreadSeriesId FROM SpreadOrders )"
        Dim OCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        OCmd.ExecuteNonQuery()
        Return Flag
    End Function

    ''' <summary>
    ''' Returns the order's LastGroupNo plus one and stores that increment, so successive calls give
    ''' 1, 2, 3 for an order starting at 0. An unknown TranId returns 0 and changes nothing.
    ''' </summary>
    Public Function GetLastGroup(ByVal TranId As Integer) As Integer
        Dim SubId As Integer = 0
        Dim Sql As String = "SELECT LastGroupNo FROM SpreadOrders WHERE TranId=" & TranId
        Dim oCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        Dim Dt As DataTable = New DataTable
        Dt.Clear()
        Dim oDR As OleDbDataAdapter = New OleDbDataAdapter(oCmd)
        oDR.Fill(Dt)
        If Dt.Rows.Count > 0 Then
            SubId = Convert.ToInt32(Dt.Rows(0).Item("LastGroupNo")) + 1
            Sql = "UPDATE SpreadOrders SET LastGroupNo=LastGroupNo+1 WHERE TranId=" & TranId
            oCmd = New OleDbCommand(Sql, Cn)
            oCmd.ExecuteNonQuery()
        End If
        Return SubId
    End Function
    ''' <summary>
    ''' Spread of one group of an order, taken as the first leg's price minus the second leg's.
    ''' TradeTime receives the first leg's OrderTime.
    ''' </summary>
    Public Function GetSpreadPrice1(ByVal TranId As Integer, ByVal GroupId As Integer, ByVal BadlaType As String, ByRef TradeTime As Date) As Decimal
        Dim Spd As Decimal = 0
        Dim Sql As String = "SELECT * FROM OrderLog WHERE ParTranId=" & TranId & " AND GroupId=" & GroupId
        Sql &= " ORDER BY "
        ' "B" sorts before "S". Type "U" therefore puts the buy leg first and gives buy minus
        ' sell, and any other type gives sell minus buy.
        If BadlaType = "U" Then
            Sql &= " BuyORSell"
        Else
            Sql &= " BuyORSell DESC"
        End If
        Dim oCmd As OleDbCommand = New OleDbCommand(Sql, Cn)
        Dim oDR As OleDbDataAdapter = New OleDbDataAdapter(oCmd)
        Dim Dt As DataTable = New DataTable
        Dt.Clear()
        oDR.Fill(Dt)
        ' With fewer than two rows the result is 0 and TradeTime keeps its incoming value. Rows
        ' after the second are ignored.
        If Dt.Rows.Count > 1 Then
            TradeTime = Dt.Rows(0).Item("OrderTime")
            Spd = Dt.Rows(0).Item("Price") - Dt.Rows(1).Item("Price")
        End If
        Return Spd
    End Function

    ''' <summary>
    ''' First index in MWArr with this SeriesId, or -1 if there is none.
    ''' </summary>
    Public Function GetMWArrIdx(ByVal SeriesId As Integer) As Integer
        Dim Ind As Integer = -1
        For Cnt As Integer = 0 To MWArr.Length - 1
            If MWArr(Cnt).SeriesId = SeriesId Then
                Ind = Cnt
                Exit For
            End If
        Next
        Return Ind
    End Function
    ''' <summary>
    ''' Same lookup over MWDCArr.
    ''' </summary>
    Public Function GetMWDCArrIdx(ByVal SeriesId As Integer) As Integer
        Dim Ind As Integer = -1
        For Cnt As Integer = 0 To MWDCArr.Length - 1
            If MWDCArr(Cnt).SeriesId = SeriesId Then
                Ind = Cnt
                Exit For
            End If
        Next
        Return Ind
    End Function
    ''' <summary>
    ''' Checks a price against a band of Pband percent around the chosen leg's last traded price.
    ''' SpreadSeriesIdx must be a valid index into SpreadSeriesArr, and the stored Nr/Fr index must
    ''' be valid in MWArr.
    ''' </summary>
    Public Function IsPrice_Within_Pricebend(ByVal SpreadSeriesIdx As Integer, ByVal Price As Decimal, ByVal NrMth As Boolean) As Boolean
        Dim Flag As Boolean = False
        Dim Pband, TSize, LTP As Decimal
        If NrMth Then
            Pband = SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesPriceband
            TSize = SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesTickSize
            LTP = MWArr(SpreadSeriesArr(SpreadSeriesIdx).NrMthSeriesIdx).LastTradePrice
        Else
            Pband = SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesPriceband
            TSize = SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesTickSize
            LTP = MWArr(SpreadSeriesArr(SpreadSeriesIdx).FrMthSeriesIdx).LastTradePrice
        End If

        If Pband > 0 Then
            Dim LowerPrice As Decimal = LTP * (1 - (Pband / 100))
            Dim UpperPrice As Decimal = LTP * (1 + (Pband / 100))
            If TSize <> 0 Then
                ' The lower bound is rounded up and the upper bound down to whole ticks. For
                ' example, LTP 10003, band 10 and tick 5 give 9002.7 → 9005 and 11003.3 → 11000. A
                ' tick of 0 skips the rounding.
                If LowerPrice Mod TSize <> 0 Then LowerPrice = LowerPrice + (TSize - (LowerPrice Mod TSize))
                UpperPrice = UpperPrice - (UpperPrice Mod TSize)
            End If
            ' Price is compared on a scale one hundredth of LTP and TSize, so the example above
            ' accepts 90.05 through 110.00 inclusive.
            LowerPrice /= 100
            UpperPrice /= 100
            If LowerPrice <= Price And Price <= UpperPrice Then Flag = True
        Else
            ' A band of zero or less accepts any price.
            Flag = True
        End If
        Return Flag
    End Function
    ''' <summary>
    ''' Restores a form's saved Top, Left, Height and Width from Forms.xml. This only happens when
    ''' saving layout on exit is ticked in Start. Without a saved entry, frmOrder and frmOrderSpread
    ''' are placed against their frmMWW window instead.
    ''' </summary>
    Public Sub setFormPosition(ByVal frm As Form)
        If Start.SaveLayoutOnExitToolStripMenuItem.Checked = False Then Exit Sub
        If File.Exists(PathStr + "\Forms.xml") Then
            Dim xDoc As XmlDocument = New XmlDocument()
            xDoc.Load(PathStr + "\Forms.xml")
            Dim xNDList As XmlNodeList = xDoc.SelectNodes("/Forms")
            Dim xNode As XmlNode = xDoc.SelectSingleNode("/Forms/" + frm.Name.ToString())
            If xNode IsNot Nothing Then
                ' Entries are "Top,Left,Height,Width", the same order getFormPosition writes. A
                ' malformed entry makes Integer.Parse throw.
                Dim Coordinates As String() = xNode.InnerText.ToString().Split(",")
                frm.Top = Integer.Parse(Coordinates(0).ToString())
                frm.Left = Integer.Parse(Coordinates(1).ToString())
                frm.Height = Integer.Parse(Coordinates(2).ToString())
                frm.Width = Integer.Parse(Coordinates(3).ToString())
            Else
                If frm.Name = "frmOrder" Then
                    If CType(frm, frmOrder).frmMWW IsNot Nothing Then
                        ' The form is centred within frmMWW's width, measured from the screen's
                        ' left edge rather than frmMWW.Left, and its bottom is aligned with
                        ' frmMWW's bottom.
                        frm.Left = (CType(frm, frmOrder).frmMWW.Width - frm.Width) / 2
                        frm.Top = CType(frm, frmOrder).frmMWW.Bottom - frm.Height
                    End If
                ElseIf frm.Name = "frmOrderSpread" Then
                    If CType(frm, frmOrderSpread).frmMWW IsNot Nothing Then
                        frm.Left = (CType(frm, frmOrderSpread).frmMWW.Width - frm.Width) / 2
                        frm.Top = CType(frm, frmOrderSpread).frmMWW.Bottom - frm.Height
                    End If
                End If
            End If
        Else
            If frm.Name = "frmOrder" Then
                If CType(frm, frmOrder).frmMWW IsNot Nothing Then
                    frm.Left = (CType(frm, frmOrder).frmMWW.Width - frm.Width) / 2
                    frm.Top = CType(frm, frmOrder).frmMWW.Bottom - frm.Height
                End If
            End If
            If frm.Name = "frmOrderSpread" Then
                If CType(frm, frmOrderSpread).frmMWW IsNot Nothing Then
                    frm.Left = (CType(frm, frmOrderSpread).frmMWW.Width - frm.Width) / 2
                    frm.Top = CType(frm, frmOrderSpread).frmMWW.Bottom - frm.Height
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the form's current bounds under an element named after the form. It updates an
    ''' existing entry, appends a new one, or creates Forms.xml with a Forms root when the file is
    ''' missing.
    ''' </summary>
    Public Sub getFormPosition(ByVal frm As Form)
        If Start.SaveLayoutOnExitToolStripMenuItem.Checked = False Then Exit Sub
        Dim FormPosition As String = String.Empty
        FormPosition = frm.Top.ToString() + "," + frm.Left.ToString() + "," + frm.Height.ToString() + "," + frm.Width.ToString()
        If System.IO.File.Exists(PathStr + "\Forms.xml") = True Then
            Dim xDoc As XmlDocument = New XmlDocument()
            xDoc.Load(PathStr + "\Forms.xml")
            Dim xNDList As XmlNodeList = xDoc.SelectNodes("/Forms")
            Dim xNode As XmlNode = xDoc.SelectSingleNode("/Forms/" + frm.Name.ToString())
            If xNode Is Nothing Then
                Dim xRoot As XmlNode = xDoc.SelectSingleNode("/Forms")
                Dim xElem As XmlNode = xDoc.CreateNode(XmlNodeType.Element, frm.Name.ToString(), "")
                xElem.InnerText = FormPosition
                xRoot.AppendChild(xElem)
                xDoc.Save(PathStr + "\Forms.xml")
                xDoc = Nothing
            Else
                xNode.InnerText = FormPosition
                xDoc.Save(PathStr + "\Forms.xml")
                xDoc = Nothing
            End If
        Else
            ' A new file holds only this one form, and later forms are appended by the branch
            ' above.
            Dim xtw As XmlTextWriter = New XmlTextWriter(PathStr + "\Forms.xml", System.Text.Encoding.Default)
            xtw.WriteStartDocument()
            xtw.WriteStartElement("Forms", "")
            xtw.WriteElementString(frm.Name.ToString(), FormPosition)
            xtw.WriteFullEndElement()
            xtw.Flush()
            xtw.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the quoted buy price for "B" and the sell price for any other tType, or -1 when that
    ''' quote is 0. The series must be in MWArr, since a -1 index from GetMWArrIdx would throw on
    ''' access.
    ''' </summary>
    Public Function GetBestPrice(ByVal SeriesId As Integer, ByVal tType As String) As Integer
        Dim Price As Integer = -1
        Dim MNo As Integer = GetMWArrIdx(SeriesId)
        If tType = "B" Then
            If MWArr(MNo).BuyPrice <> 0 Then Price = MWArr(MNo).BuyPrice
        Else
            If MWArr(MNo).SellPrice <> 0 Then Price = MWArr(MNo).SellPrice
        End If
        Return Price
    End Function
#Region "For Swapping Low & high bytes for integer"
    ' ------------- 4 bytes --------
    Public Function swapl(ByRef lptr As Integer) As Boolean
        ' Reverses the four bytes of a 32-bit value in place, for example &H12345678 → &H78563412.
        ' It always returns True.
        Dim temp As Integer = lptr
        ' The L suffix makes the top-byte mask a positive Long, so the shifted result stays in 0
        ' to 255 even for negative inputs.
        Dim tmp1 As Integer = ((temp And &HFF000000L) >> 24)
        tmp1 = tmp1 + (((temp And &HFF0000) >> 8))
        tmp1 = tmp1 + (((temp And &HFF00) << 8))
        tmp1 = tmp1 + (((temp And &HFF) << 24))
        lptr = tmp1
        Return True
    End Function
    ''' <summary>
    ''' Reverses the whole array in place, whatever its length.
    ''' </summary>
    Public Function swapl(ByRef lptr As Byte()) As Boolean
        Array.Reverse(lptr)
        Return True
    End Function
    ' ---------------  2 bytes ------------     
    Public Function swaps(ByRef lptr As Short) As Boolean
        ' Swaps the two bytes of a 16-bit value, for example &H1234 → &H3412. Results above 32767
        ' are folded back to negative, so &H00FF gives 65280 − 65536 = −256.
        Dim temp As Short = lptr
        Dim tmp1 As Integer = ((temp And &HFF00) >> 8)
        tmp1 = tmp1 + (((temp And &HFF)) << 8)
        lptr = CShort(If(tmp1 > 32767, tmp1 - 65536, tmp1))
        Return True
    End Function
    ''' <summary>
    ''' Same in-place reversal as the four-byte array overload. The length is not checked against
    ''' two.
    ''' </summary>
    Public Function swaps(ByRef lptr As Byte()) As Boolean
        Array.Reverse(lptr)
        Return True
    End Function
#End Region

End Module
