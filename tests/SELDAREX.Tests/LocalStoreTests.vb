Public Class LocalStoreTests
    Implements IDisposable

    ' The program's folder as it sees it (My.Application.Info.DirectoryPath): the folder of its
    ' assembly, which the runner may have shadow-copied away from the build output.
    Private ReadOnly AppDir As String = IO.Path.GetDirectoryName(GetType(Utility).Assembly.Location)

    ' Each test starts on a fresh copy of Template.SELDAREX, opened as Start_Load opens it.
    Public Sub New()
        Dim Template As String = IO.Path.Combine(AppDir, "Template.SELDAREX")
        If Not IO.File.Exists(Template) Then IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Template.SELDAREX"), Template)
        If Init.Cn.State = ConnectionState.Open Then Init.Cn.Close()
        IO.File.Delete(IO.Path.Combine(AppDir, "Data1.SELDAREX"))
        IO.File.Copy(Template, IO.Path.Combine(AppDir, "Data.SELDAREX"), True)
        Init.Cn.ConnectionString = String.Format(Init.ConnStr, AppDir & "\Data.SELDAREX")
        Init.Cn.Open()
        Init.TraderCd = "T0001"
        Init.MemberCd = "M0001"
        ReDim Init.SeriesArr(0)
        ReDim Init.BaseSeriesArr(-1)
        ReDim Init.SpreadSeriesArr(0)
        ReDim Init.SpreadSeriesArr(0).SpreadPriceArr(0)
        If Init.SpreadMon Is Nothing Then Init.SpreadMon = New compSpreadMon
    End Sub

    ' What a program started by an earlier test held, given back when the test ends.
    Private ReadOnly Trader As String = Init.TraderCd, Member As String = Init.MemberCd
    Private ReadOnly Series() As Init.SeriesDet = Init.SeriesArr, BaseSeries() As Integer = Init.BaseSeriesArr
    Private ReadOnly SpreadSeries() As Init.SpreadSeriesDet = Init.SpreadSeriesArr
    Private ReadOnly WasOpen As Boolean = Init.Cn.State = ConnectionState.Open

    Public Sub Dispose() Implements IDisposable.Dispose
        Init.Cn.Close()
        Init.TraderCd = Trader
        Init.MemberCd = Member
        Init.SeriesArr = Series
        Init.BaseSeriesArr = BaseSeries
        Init.SpreadSeriesArr = SpreadSeries
        If WasOpen Then Init.Cn.Open()
    End Sub

    ' Places a spread order the way a trader does in frmOrderSpread and returns its status line.
    Private Function PlaceSpreadOrder(ByVal Qty As Integer, ByVal Price As Decimal, ByVal Retention As String, Optional ByVal Days As Integer = 0) As String
        Using Frm As New frmOrderSpread
            Frm.FormType = "S"
            Frm.Show()
            Frm.ipOrdQty.Value = Qty
            Frm.ipOrdPrice.Value = Price
            Frm.cmbRetention.SelectedItem = Retention
            Frm.ipNoDays.Value = Days
            Frm.btnLimit.PerformClick()
            Return Frm.lblReplyText.Text
        End Using
    End Function

    ' The pending spread order book's rows (OrderId, RemQty, Price, Duration, Days).
    Private Function PendingSpreadOrders() As List(Of String)
        Dim Rows As New List(Of String)
        Using Frm As New frmPendingSpreadOrders
            Frm.Show()
            Frm.nFillGridData()
            With Frm.MainGrid.Sheets(0)
                For R As Integer = 0 To .RowCount - 1
                    Rows.Add(String.Join(" ", .Cells(R, frmPendingSpreadOrders.cMainGrid.OrderId).Text, .Cells(R, frmPendingSpreadOrders.cMainGrid.RemQty).Text,
                                         .Cells(R, frmPendingSpreadOrders.cMainGrid.Price).Text, .Cells(R, frmPendingSpreadOrders.cMainGrid.Duration).Text,
                                         .Cells(R, frmPendingSpreadOrders.cMainGrid.Days).Text))
                Next
            End With
        End Using
        Return Rows
    End Function

    <Fact>
    Public Sub SpreadOrderIsStoredAndShownInThePendingBook()
        Assert.Equal("Accepted OrderId 000000000000001.", PlaceSpreadOrder(5, 2.5D, "GFD"))
        Assert.Equal({"000000000000001 5 2.50 GFD 1"}, PendingSpreadOrders())
    End Sub

    <Fact>
    Public Sub AChangeIsSavedToTheOrderItWasBegunOnWhenAnotherRowIsClickedBeforeSubmit()
        PlaceSpreadOrder(5, 2.5D, "GFD")
        PlaceSpreadOrder(6, 3D, "GTC")
        Using Frm As New frmPendingSpreadOrders
            Frm.Show()
            Frm.nFillGridData()
            Dim Sheet As FarPoint.Win.Spread.SheetView = Frm.MainGrid.Sheets(0)
            Dim First As Integer = If(Sheet.Cells(0, frmPendingSpreadOrders.cMainGrid.OrderId).Text = "000000000000001", 0, 1)
            Sheet.SetActiveCell(First, 0)
            Frm.btnChange.PerformClick()
            Sheet.Cells(First, frmPendingSpreadOrders.cMainGrid.RemQty).Value = 7
            Sheet.SetActiveCell(1 - First, 0)
            Frm.btnChange.PerformClick()
        End Using
        Assert.Equal({"000000000000001 7 2.50 GFD 1", "000000000000002 6 3.00 GTC 0"}, PendingSpreadOrders())
    End Sub

    <Fact>
    Public Sub DayChangeKeepsOnlyLiveOrdersAndTheirCounters()
        PlaceSpreadOrder(5, 2.5D, "GFD")
        PlaceSpreadOrder(6, 3D, "GTC")
        PlaceSpreadOrder(7, 3.5D, "GTD", 1)
        PlaceSpreadOrder(8, 4D, "GTD", 2)
        Utility.AddtoOrderLog(2, 1, 10, True, 6, 100D, 1)
        Utility.AddtoOrderLog(2, 1, 11, False, 6, 103D, 1)
        Assert.Equal(3D, Utility.GetSpreadPrice1(2, 1, "S", Nothing))
        ' The store was last opened yesterday; today's server date is the day after the orders.
        Init.FirstFlag = True
        Init.ServerDate = Now.Date.AddDays(-1)
        Utility.BeginSession()
        Init.FirstFlag = False
        Init.ServerDate = Now.Date.AddDays(1)

        Assert.True(Utility.BeginSession())

        ' The day order and the GTD order of one day are gone, the order log is emptied and the
        ' order numbers go on from the last one given.
        Assert.Equal({"000000000000002 6 3.00 GTC 0", "000000000000004 8 4.00 GTD 2"}, PendingSpreadOrders())
        Assert.Equal(0D, Utility.GetSpreadPrice1(2, 1, "S", Nothing))
        Assert.Equal("000000000000005", Utility.GetOrderId(0))
        Assert.False(IO.File.Exists(IO.Path.Combine(AppDir, "Data1.SELDAREX")))
    End Sub

End Class
