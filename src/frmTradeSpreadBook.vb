' Lists the trader's spread (badla) orders and lets the user switch to the OrderLog history of one
' order, print a selection, or export the grid. nFillGridData drives the main view. It first calls
' FillOrdTable, which loads traded OrderLog rows into tmpOrdTbl and replaces their prices with
' averaged fill prices from DL_TRADES.dat. It then reads SpreadOrders joined to fully traded
' OrderLog groups and asks GetSpreadPrice, which reads tmpOrdTbl, for each row's spread and trade
' time. A timer reruns the fill whenever UpdateFlag is set, and export handlers copy the visible
' grid into tmpTable before opening the export form. Byte-reply parsers and file writers for
' pending and stop-loss order lists share one layout: blocks of a 72-byte header followed by up to
' six fixed-size records.
Option Explicit On

Imports FarPoint.Win.Spread
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType            ''' for cell types
Imports FarPoint.Excel
Imports FarPoint.Win
Imports System.Collections
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data
Imports System.Math
Imports System.Xml


Public Class frmTradeSpreadBook
    ''' <summary>
    ''' Read by RefreshTimer_Tick, which reloads the grid and resets it to False; nothing in this
    ''' form sets it to True, so several sets before one tick cause a single reload.
    ''' </summary>
    Public UpdateFlag As Boolean = False
    ''' <summary>
    ''' Staging table for exports: Load gives it ten columns, and ExportData and MnuMark_Click clear
    ''' it and refill it from the main grid's cell text before passing it to the export form.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' OrderLog rows with TradeQty above zero, filled by FillOrdTable with each Price replaced by
    ''' the average fill price; GetSpreadPrice and GetOrderHistory read it, so FillOrdTable must run
    ''' before either of them.
    ''' </summary>
    Dim tmpOrdTbl As New DataTable
    ''' <summary>
    ''' Column index the main grid's active cell last moved to; MainGrid_LeaveCell uses it to clear
    ''' lblSearch only when the column actually changes.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Trade Spread Book"
    Dim tmpChange As Boolean
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Clientwise and Serieswise choose which report header BtnPrint_Click builds; when both are
    ''' False the header left in Init.RepHeaderStr by an earlier print is reused.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    Dim ModiFlag As Integer = 0
    ''' <summary>
    ''' Row of the main grid that SubmitModiOrders writes back; it starts at -1, so it and the Org
    ''' fields below must be set to the edited row before that call.
    ''' </summary>
    Dim CurrRow As Integer = -1
    ''' <summary>
    ''' Values of the edited row before modification, written back into the grid by SubmitModiOrders
    ''' when the database update throws.
    ''' </summary>
    Dim OrgQty As Integer
    Dim OrgPrice As Decimal
    Dim OrgProPrice As Decimal
    Dim OrgRetation As String
    Dim OrgDays As Integer
    Dim PendOrdModiPackRqstId = 1202
    Dim PendOrdModiPackRplyId = 1302
    Dim PendOrdModiSLPackRqstId = 1231
    Dim PendOrdModiSLPackRplyId = 1331
    Private Sub frmTradeSpreadBook_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Counterpart of the setFormPosition call in Load, made as the form closes.
        Call getFormPosition(Me)
    End Sub
    Private Sub frmTradeSpreadBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, the same as btnCancel.
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F5 And e.Shift
        End Select
    End Sub
#Region "Form Load Event"
    ''' <summary>
    ''' Sets colours and position, builds tmpTable's ten-column schema, enables sorting, hides the
    ''' history panel and configures both grids; data is not loaded here but in the Shown handler.
    ''' </summary>
    Private Sub frmTradeSpreadBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dc As DataColumn
        ''''''''CALLING THE FORM POSITION FUNCTION
        setFormPosition(Me)
        Call SetColor()
        ''/// Add columns to DataTable.
        dc = New DataColumn
        ' The ten columns are added in the same order as the column-name list that ExportData and
        ' MnuMark_Click show in the export picker.
        dc = New DataColumn
        dc.ColumnName = "BadlaType"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 5
        tmpTable.Columns.Add(dc)
        dc = New DataColumn
        dc.ColumnName = "NrMthSeriesCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 15
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "FrMthSeriesCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 15
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "OrderID"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 16
        tmpTable.Columns.Add(dc)

        ' Qty, Price, OrdPrice and TradeDate are typed, so the grid text the export code assigns
        ' to them is converted on assignment and throws if it does not parse.
        dc = New DataColumn
        dc.ColumnName = "Qty"
        dc.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "Price"
        dc.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "OrdPrice"
        dc.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "TradeDate"
        dc.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ClientType"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 5
        tmpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ClientCode"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 12
        tmpTable.Columns.Add(dc)

        ' Auto-sort is switched on and the sheet sorted by column 0, the Badla Type column.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ' Collapsing Panel2 hides the order-history grid; the grouping handlers decide which grid
        ' to act on by testing which panel is collapsed, so this starting state matters.
        Me.SplitContainer1.Panel2Collapsed = True

        Call ConfMainGrid()
        Call ConfOrdLogGrid()

        ' Starts the column tracking used by MainGrid_LeaveCell.
        LastCol = 0
    End Sub
#End Region
#Region "Configure Grid"
    ''' <summary>
    ''' Lays out the main grid's 20 columns by cMainGrid index, setting headers, widths, cell types
    ''' and visibility. It runs at load and again after every grouping change on the main grid, so
    ''' all it sets is reapplied each time; as an untyped Function it returns Nothing.
    ''' </summary>
    Function ConfMainGrid()
        Dim numTradePrice As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim numOrdericeCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim numAvaPriceCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim DateCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim DateCell1 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim numAvaQtyCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ComboCellType1 As New FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim numDaysCell As New FarPoint.Win.Spread.CellType.NumberCellType

        ' Retention choices for the Duration column; MainGrid_EditModeOff unlocks Days only when
        ' GTD is chosen.
        ComboCellType1.Items = {"GFD", "GTD", "GTC"}

        ''''''''''''''''''''''Disable Default Keys''''''''
        Dim inputmap As New FarPoint.Win.Spread.InputMap
        ' Mapping Tab and Escape to SpreadActions.None stops the grid acting on those keys while
        ' it or one of its editors has focus.
        inputmap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        inputmap.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        inputmap = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        inputmap.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        DateCell1.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCell1.UserDefinedFormat = "dd MMM"
        ' Trade Date shows full date and time to the second, since nFillGridData fills it with the
        ' OrderTime returned by GetSpreadPrice.
        DateCell.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCell.UserDefinedFormat = "dd/MM/yyyy HH:mm:ss"
        numTradePrice.DecimalPlaces = 2
        ' Price cells take two decimals up to 999999999999.99; quantity cells take whole numbers
        ' up to 999999 and Days up to 366.
        numTradePrice.MaximumValue = 999999999999.99
        numOrdericeCell.DecimalPlaces = 2
        numOrdericeCell.MaximumValue = 999999999999.99
        numAvaPriceCell.DecimalPlaces = 2
        numAvaPriceCell.MaximumValue = 999999999999.99
        numAvaQtyCell.DecimalPlaces = 0
        numAvaQtyCell.MaximumValue = 999999
        numDaysCell.DecimalPlaces = 0
        numDaysCell.MaximumValue = 366    ''exp
        ComboCellType1.MaxLength = 5

        With MainGrid.Sheets(0)
            ' 20 equals cMainGrid.TotCols; every column this form addresses lies in 0 to 19.
            .ColumnCount = 20
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.BadlaType).Text = "Badla Type"
            .ColumnHeader.Cells(0, cMainGrid.BadlaType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BadlaType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BadlaType).Width = 60
            .Columns(cMainGrid.BadlaType).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesCode).Text = "Near Month Series"
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NrMthSeriesCode).Width = 100
            .Columns(cMainGrid.NrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesCode).Text = "Far Month Series"
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FrMthSeriesCode).Width = 100
            .Columns(cMainGrid.FrMthSeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 100
            .Columns(cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Qty).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Qty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Qty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Qty).Width = 70
            .Columns(cMainGrid.Qty).VerticalAlignment = CellVerticalAlignment.Center
            ' Qty and RemQty are both headed Quantity; with Qty hidden the visible Quantity is
            ' RemQty, which nFillGridData fills from the smallest traded quantity of the OrderLog
            ' group, not from the stored remaining quantity.
            .Columns(cMainGrid.Qty).Visible = False             ' Hide Initially
            .ColumnHeader.Cells(0, cMainGrid.RemQty).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.RemQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.RemQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RemQty).Width = 65
            .Columns(cMainGrid.RemQty).VerticalAlignment = CellVerticalAlignment.Center            '' import number format
            .Columns(cMainGrid.RemQty).CellType = numAvaQtyCell
            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Trade Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 75
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center          '' import number format
            .Columns(cMainGrid.Price).CellType = numOrdericeCell
            .ColumnHeader.Cells(0, cMainGrid.OrdPrice).Text = "Order Price"
            .ColumnHeader.Cells(0, cMainGrid.OrdPrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.OrdPrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdPrice).Width = 75
            .Columns(cMainGrid.OrdPrice).VerticalAlignment = CellVerticalAlignment.Center          '' import number format
            .Columns(cMainGrid.OrdPrice).CellType = numOrdericeCell
            .ColumnHeader.Cells(0, cMainGrid.AvaQty).Text = "Available Qty."
            .ColumnHeader.Cells(0, cMainGrid.AvaQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AvaQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaQty).Width = 70
            .Columns(cMainGrid.AvaQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaQty).CellType = numAvaQtyCell
            ' AvaQty, AvaPrice, Duration, Days and Order Type start hidden, yet nFillGridData
            ' still fills them and PlaceMarketOrderToolStripMenuItem_Click reads AvaPrice.
            .Columns(cMainGrid.AvaQty).Visible = False
            .ColumnHeader.Cells(0, cMainGrid.AvaPrice).Text = "Available Price"
            .ColumnHeader.Cells(0, cMainGrid.AvaPrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AvaPrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AvaPrice).Width = 110
            .Columns(cMainGrid.AvaPrice).VerticalAlignment = CellVerticalAlignment.Center          '' import number format
            .Columns(cMainGrid.AvaPrice).CellType = numOrdericeCell
            .Columns(cMainGrid.AvaPrice).Visible = False
            .ColumnHeader.Cells(0, cMainGrid.Duration).Text = "Retention"
            .ColumnHeader.Cells(0, cMainGrid.Duration).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Duration).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Duration).Width = 80
            .Columns(cMainGrid.Duration).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Duration).CellType = ComboCellType1
            .Columns(cMainGrid.Duration).Visible = False
            .ColumnHeader.Cells(0, cMainGrid.Days).Text = "Days"
            .ColumnHeader.Cells(0, cMainGrid.Days).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Days).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Days).Width = 70
            .Columns(cMainGrid.Days).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Days).CellType = numDaysCell
            .Columns(cMainGrid.Days).Visible = False
            .ColumnHeader.Cells(0, cMainGrid.OrdType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrdType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrdType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdType).Width = 120
            .Columns(cMainGrid.OrdType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdType).Visible = False
            .ColumnHeader.Cells(0, cMainGrid.OrdDate).Text = "Trade Date"
            .ColumnHeader.Cells(0, cMainGrid.OrdDate).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrdDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdDate).Width = 110
            .Columns(cMainGrid.OrdDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrdDate).CellType = DateCell
            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 60
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 100
            .Columns(cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            ' The id columns from NrMthSeriesId to GroupId stay hidden; GetOrderHistory,
            ' SubmitModiOrders and PlaceMarketOrderToolStripMenuItem_Click read their keys back
            ' from the active row.
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesId).Text = "NrMthSeriesId"
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NrMthSeriesId).Visible = False
            .Columns(cMainGrid.NrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesId).Text = "FrMthSeriesId"
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.FrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FrMthSeriesId).Visible = False
            .Columns(cMainGrid.FrMthSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.TranId).Text = "TranId"
            .ColumnHeader.Cells(0, cMainGrid.TranId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.TranId).Visible = False
            .Columns(cMainGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "GroupId"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Visible = False
            .Columns(cMainGrid.GroupId).VerticalAlignment = CellVerticalAlignment.Center
        End With
        '' alternate row color
        Utility.SetGridRow(MainGrid, 0)

        Return Nothing
    End Function
    ''' <summary>
    ''' Lays out the order-history grid by cOrdLogGrid index with the same Tab and Escape
    ''' suppression as the main grid; it reruns after each grouping change made while the history
    ''' view is showing.
    ''' </summary>
    Function ConfOrdLogGrid()
        Dim DateCell As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim numCell As New FarPoint.Win.Spread.CellType.NumberCellType

        ''''''''''''''''''''''Disable Default Keys''''''''
        Dim inputmap As New FarPoint.Win.Spread.InputMap
        inputmap = OrderHistoryGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        inputmap.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        inputmap = OrderHistoryGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        inputmap.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        DateCell.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        DateCell.UserDefinedFormat = "dd/MM/yyyy HH:mm:ss"

        numCell.DecimalPlaces = 2
        numCell.MaximumValue = 999999999999.99
        With OrderHistoryGrid.Sheets(0)
            ' The column count comes from cOrdLogGrid.TotCols, so a member added before TotCols
            ' widens the grid with no change here.
            .ColumnCount = cOrdLogGrid.TotCols
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderTime).Text = "Order Time"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderTime).Width = 130
            .Columns(cOrdLogGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center              '' Date format
            .Columns(cOrdLogGrid.OrderTime).CellType = DateCell

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderType).Text = "Type"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderType).Width = 70
            .Columns(cOrdLogGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.SeriesCode).Text = "Series Code"
            .ColumnHeader.Cells(0, cOrdLogGrid.SeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.SeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.SeriesCode).Width = 100
            .Columns(cOrdLogGrid.SeriesCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.BuyORSell).Text = "Buy/ Sell"
            .ColumnHeader.Cells(0, cOrdLogGrid.BuyORSell).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.BuyORSell).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.BuyORSell).Width = 70
            .Columns(cOrdLogGrid.BuyORSell).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderQty).Text = "Order Quantity"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderQty).Width = 100
            .Columns(cOrdLogGrid.OrderQty).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cOrdLogGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cOrdLogGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.Price).Width = 110
            .Columns(cOrdLogGrid.Price).VerticalAlignment = CellVerticalAlignment.Center '' import number format
            .Columns(cOrdLogGrid.Price).CellType = numCell

            .ColumnHeader.Cells(0, cOrdLogGrid.TradeQty).Text = "Trade Quantity"
            .ColumnHeader.Cells(0, cOrdLogGrid.TradeQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cOrdLogGrid.TradeQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.TradeQty).Width = 100
            .Columns(cOrdLogGrid.TradeQty).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.OrderId).Text = "OrderId"
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.OrderId).Width = 100
            .Columns(cOrdLogGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.TranId).Text = "TranId"
            .ColumnHeader.Cells(0, cOrdLogGrid.TranId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center
            ' TranId and ParTranId are hidden, and GetOrderHistory leaves them empty.
            .Columns(cOrdLogGrid.TranId).Visible = False
            .Columns(cOrdLogGrid.TranId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cOrdLogGrid.ParTranId).Text = "ParTranId"
            .ColumnHeader.Cells(0, cOrdLogGrid.ParTranId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cOrdLogGrid.ParTranId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cOrdLogGrid.ParTranId).Visible = False
            .Columns(cOrdLogGrid.ParTranId).VerticalAlignment = CellVerticalAlignment.Center
        End With
        ''''alternate row color
        Utility.SetGridRow(OrderHistoryGrid, 0)
        Return Nothing
    End Function
#End Region
#Region "GridEvents"
    Private Sub MainGrid_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles MainGrid.ButtonClicked
        MsgBox("X")
        Dim intCnt As Integer
        Dim strExp As String
        Dim OleCom As OleDb.OleDbCommand
    End Sub
    ''' <summary>
    ''' Runs when an edit ends. If the edited cell is in Duration, Days on that row is unlocked with
    ''' the edit background for GTD and locked with white for any other text, so a day count can
    ''' only be typed for GTD orders.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff
        Dim OrderBook As FarPoint.Win.Spread.SheetView
        OrderBook = MainGrid.Sheets(0)
        With OrderBook
            ''''''''''''''''Durtaion'''''''''''''''''
            If .ActiveColumnIndex = cMainGrid.Duration Then
                ' The comparison is exact, so only the GTD item of the combo unlocks Days.
                If .ActiveCell.Text = "GTD" Then
                    .Cells(.ActiveRowIndex, cMainGrid.Days).Locked = False
                    .Cells(.ActiveRowIndex, cMainGrid.Days).BackColor = Init.defBackColorEdit
                    .ActiveColumnIndex = cMainGrid.Duration
                    MainGrid.Focus()
                Else
                    .Cells(.ActiveRowIndex, cMainGrid.Days).Locked = True
                    .Cells(.ActiveRowIndex, cMainGrid.Days).BackColor = Color.White
                    MainGrid.Focus()
                End If
            End If
        End With
    End Sub
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ''''''''CTRL + F
        If e.Control = True And e.KeyCode = Keys.F Then
            ' Ctrl+F opens the grid's own search dialog on the active sheet.
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
    End Sub

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' lblSearch is cleared only when the new cell is in a different column, not on moves
        ' within a column.
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    ''' <summary>
    ''' Toggles auto-filter on every column of the active sheet; the link's own text holds the
    ''' state, so it must stay exactly Apply Filter or Remove Filter for the toggle to work.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            ' The range runs from the first to the last column of the active sheet.
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub
    ''' <summary>
    ''' Public entry point for a reload; it passes Nothing for sender and e, which btnRefresh_Click
    ''' does not read.
    ''' </summary>
    Sub RefreshPendingOrder()
        btnRefresh_Click(Nothing, Nothing)
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the grid and then posts the success message; nFillGridData returns True on every
    ''' path that completes, so the message shows unless the fill throws.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        nFillGridData()
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Spread Trade Book Query Processed!")
    End Sub

#Region "Membercode Login"
    ''' <summary>
    ''' Parses a binary reply into tmpTable rows. The reply is a run of blocks, each a 72-byte
    ''' header and up to six records; OrdType L selects 62-byte records and any other value 65-byte
    ''' records laid out as in PendSLFldReplyDet. For a 578-byte L reply: Ceiling(578/444)=2
    ''' headers, (578-144)/62=7 records, and record 7 gives k=1 and GetPackVal=444, so its fields
    ''' start at 444+72=516. Each row sets columns such as SeriesId, ProductCode and RRFlag, which
    ''' tmpTable must contain.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte, ByRef OrdType As String)
        Dim i, j, k, GetPackVal As Integer
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim strTemp As String
        '''L -122byte len, 62byte is pending orders length
        If OrdType = "L" Then
            ' Counts blocks as one per started 444 bytes, takes their 72-byte headers off the
            ' length, then divides by the record size to get the record count.
            i = Math.Ceiling(ReplyArr.GetLength(0) / 444)
            i = (ReplyArr.GetLength(0) - (i * 72)) / 62
            For j = 1 To i
                ' k is the block the j-th record falls in; GetPackVal is that block's start plus
                ' the record's place inside it, and every field offset below adds the 72-byte
                ' header on top.
                k = Int((j - 1) / 6)
                GetPackVal = (k * 444) + ((j - (k * 6) - 1) * 62)
                strTemp = "" : dr = tmpTable.NewRow

                ' Offsets from the record start: series id 0, quantity 8, price 12, retention days
                ' 16, buy/sell 18, order type 19, order id 20, retention 36, client 40, client
                ' type 52, RR flag 53, time 54.
                dr("SeriesId") = GetNumber(ReplyArr, GetPackVal + 72, 4)
                dr("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, GetPackVal + 72, 4)))
                dr("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, GetPackVal + 72, 4)))
                dr("Maturity") = GetSeriesContractMonth(GetNumber(ReplyArr, GetPackVal + 72, 4))
                dr("Quantity") = GetNumber(ReplyArr, GetPackVal + 80, 4)
                ' Price arrives in hundredths, so 12345 becomes 123.45.
                dr("Price") = GetNumberBoth(ReplyArr, GetPackVal + 84, 4) / 100
                ' The 62-byte records carry no protection value, so Protection is 0.
                dr("Protection") = 0
                dr("RetentionDays") = GetNumber(ReplyArr, GetPackVal + 88, 2)
                ' Any buy/sell byte other than B is stored as Sell.
                dr("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 90, 1)) = "B", "Buy", "Sell")

                dr("OrderType") = GetOrderTypeName(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 91, 1)), False)
                ' The raw order type letter is kept in OrderTypeInit next to the display name from
                ' GetOrderTypeName.
                dr("OrderTypeInit") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 91, 1))

                ' Text fields are decoded as UTF-8 and passed through GetTrimmedStr.
                dr("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 92, 16))
                dr("Retention") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 108, 4))
                dr("Client") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 112, 12))
                strTemp = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 124, 1))

                If strTemp = "N" Then
                    dr("ClientType") = "Normal"
                ElseIf strTemp = "O" Then
                    dr("ClientType") = "OWN"
                ElseIf strTemp = "I" Then
                    dr("ClientType") = "Institutional"
                End If
                dr("RRFlag") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 125, 1))
                ' GetTimeStr's result is cut to the eight characters that start at position 12.
                dr("Time") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 126, 8), False), 12, 8)
                dr("ReplyCode") = -1
                ''''BadlaPrice
                tmpTable.Rows.Add(dr)         ''' add Data
            Next

            ''''pending order
        Else
            ' Stop-loss replies: 462-byte blocks, a 72-byte header plus six 65-byte records.
            i = Math.Ceiling(ReplyArr.GetLength(0) / 462)
            i = (ReplyArr.GetLength(0) - (i * 72)) / 65
            For j = 1 To i
                k = Int((j - 1) / 6)
                GetPackVal = (k * 462) + ((j - (k * 6) - 1) * 65)
                strTemp = "" : dr = tmpTable.NewRow

                ' Offsets follow PendSLFldReplyDet: pending quantity 8, price 12, protection 16,
                ' days 20, order type 22, buy/sell 23, client type 24, order id 25, duration 41,
                ' client code 45, time 57.
                dr("SeriesId") = GetNumber(ReplyArr, GetPackVal + 72, 4)
                dr("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, GetPackVal + 72, 4)))
                dr("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, GetPackVal + 72, 4)))
                dr("Maturity") = GetSeriesContractMonth(GetNumber(ReplyArr, GetPackVal + 72, 4))
                dr("Quantity") = GetNumber(ReplyArr, GetPackVal + 80, 4)
                dr("Price") = GetNumberBoth(ReplyArr, GetPackVal + 84, 4) / 100
                ' Protection is also in hundredths.
                dr("Protection") = GetNumber(ReplyArr, GetPackVal + 88, 4) / 100
                dr("RetentionDays") = GetNumber(ReplyArr, GetPackVal + 92, 2)
                dr("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 95, 1)) = "B", "Buy", "Sell")

                dr("OrderType") = GetOrderTypeName(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 94, 1)), False)
                dr("OrderTypeInit") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 94, 1))

                dr("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 97, 16))
                dr("Retention") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 113, 4))
                dr("Client") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 117, 12))
                strTemp = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 96, 1))

                If strTemp = "N" Then
                    dr("ClientType") = "Normal"
                ElseIf strTemp = "O" Then
                    dr("ClientType") = "OWN"
                ElseIf strTemp = "I" Then
                    dr("ClientType") = "Institutional"
                End If
                ' This record kind has no RR flag, so a single space is stored.
                dr("RRFlag") = " "
                dr("Time") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 129, 8), False), 12, 8)
                dr("ReplyCode") = -1
                ''''BadlaPrice
                tmpTable.Rows.Add(dr)         ''' add Data
            Next
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the export form's column picker with fifteen column names, ticks them all, and passes
    ''' tmpTable as it currently stands, with ExcelFlag as the only format flag set; it does not
    ''' rebuild tmpTable from the grid first.
    ''' </summary>
    Private Sub MnuMark1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i As Integer
        Dim DestfrmExport As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim NewExpTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in Excel Format......."
        ''' Add columns to DataTable.
        dc = New DataColumn
        ' The blank-named first column is set to True in every row below, which ticks each column
        ' name in the picker.
        dc.ColumnName = " "
        NewExpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        NewExpTable.Columns.Add(dc)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Buy/Sell"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Product Code"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Asset Code"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Maturity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Quantity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Protection"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Retention"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Days"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order ID"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Code"
        NewExpTable.Rows.Add(dr)

        dr = NewExpTable.NewRow()
        dr("ColName") = "RR Flag"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Time"
        NewExpTable.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = NewExpTable
            ' Rows.Count here is the number of names just added to NewExpTable.
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            ' tmpTable goes to the export form both as the preview grid's data source and as
            ' tmpPassTbl.
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = True
            .ExcelWithHDFlag = False
            .XMLFlag = False
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same steps as MnuMark1_Click apart from the label text and ExcelWithHDFlag being the only
    ''' flag set.
    ''' </summary>
    Private Sub EMnuExpToxlswithHD1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim SelRange As FarPoint.Win.Spread.Model.CellRange
        Dim i As Integer
        Dim ErrStr As String
        Dim DestfrmExport As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim NewExpTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."

        ''' Add columns to DataTable.
        dc = New DataColumn
        dc.ColumnName = " "
        NewExpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        NewExpTable.Columns.Add(dc)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Buy/Sell"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Product Code"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Asset Code"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Maturity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Quantity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Protection"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Retention"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Days"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order ID"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Code"
        NewExpTable.Rows.Add(dr)

        dr = NewExpTable.NewRow()
        dr("ColName") = "RR Flag"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Time"
        NewExpTable.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = NewExpTable
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub
    ''' <summary>
    ''' Same steps as MnuMark1_Click apart from the label text and XMLFlag being the only flag set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim i As Integer
        Dim DestfrmExport As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim NewExpTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."
        ''' Add columns to DataTable.
        dc = New DataColumn
        dc.ColumnName = " "
        NewExpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        NewExpTable.Columns.Add(dc)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Buy/Sell"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Product Code"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Asset Code"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Maturity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Quantity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Protection"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Retention"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Days"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order ID"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Code"
        NewExpTable.Rows.Add(dr)

        dr = NewExpTable.NewRow()
        dr("ColName") = "RR Flag"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Time"
        NewExpTable.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = NewExpTable
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub
#End Region
    Private Sub frmTradeSpreadBook_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The grid is filled only when Init.EnableSpreadFlag is True; otherwise the form closes as
        ' soon as it is shown.
        If Init.EnableSpreadFlag = True Then
            Call nFillGridData()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Spread Trade Book Query Processed!")
        Else
            Me.Close()
        End If
    End Sub

#Region "Print"

    ''' <summary>
    ''' Print click event
    ''' </summary>
    ''' Print
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click

        ' The header holds embedded formatting codes around the member and trader codes with the
        ' current date and time; with neither Serieswise nor Clientwise set, Init.RepHeaderStr
        ' keeps what an earlier print left in it.
        If (Serieswise) Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Report(Serieswise) For ( " + Init.MemberCd + " - " + Init.TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + CStr(TimeOfDay) + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf (Clientwise) Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Report(Clientwise) For ( " + Init.MemberCd + " - " + Init.TraderCd + " ) To " + Format(Now, "dd-MM-yyyy") + ", " + CStr(TimeOfDay) + "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If

        ' The print range is the anchor and lead of the current selection, so the user selects the
        ' cells to print before pressing Print.
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With

        ' printopts is a shared form instance; a new one is made only when the previous one has
        ' been disposed, and it is then pointed at this form and started.
        If printopts.IsDisposed = True Then
            printopts = New printopts
        End If

        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

   
#End Region
#Region "Fill Grid Data"
    ''' <summary>
    ''' Rebuilds the main grid from the database. FillOrdTable runs first because GetSpreadPrice
    ''' reads tmpOrdTbl for every row. The query yields one row per SpreadOrders row and fully
    ''' traded OrderLog group, each written cell by cell, and the grid is then sorted by trade date.
    ''' It returns True; database errors are not caught here.
    ''' </summary>
    Public Function nFillGridData() As Boolean
        Dim QStr As String
        Dim No1Date As Date
        Dim sCmd As OleDbCommand
        Dim sAdapt As OleDbDataAdapter
        Dim sTable As New DataTable
        Dim dr As DataRow
        Dim cnt As Integer
        Dim SortBy(1) As FarPoint.Win.Spread.SortInfo
        Dim rowIndex As Integer, IndexSpreadArr As Integer

        ' Sort key 13 is cMainGrid.OrdDate, ascending; only the first SortInfo slot is filled.
        SortBy(0) = New SortInfo(13, True, Comparer.Default)
        FillOrdTable()
        ' The timer is stopped during the rebuild and restarted at the end, so RefreshTimer_Tick
        ' is not handled part way through and its interval counts again from the end of the fill.
        RefreshTimer.Stop()

        QStr = "SELECT SpreadOrders.*, OrdLog.GroupId, OrdLog.Qty1  FROM SpreadOrders "
        ' The derived table groups OrderLog by ParTranId and GroupId and keeps groups whose
        ' smallest TradeQty is above zero, so a group appears only when every leg has traded; Qty1
        ' is that smallest traded quantity. A spread order with two such groups yields two grid
        ' rows.
        QStr += " INNER JOIN ( SELECT ParTranId, GroupId, MIN( TradeQty ) AS Qty1 FROM OrderLog GROUP BY ParTranId, GroupId HAVING MIN( TradeQty ) > 0 ) AS OrdLog ON " & _
                " SpreadOrders.TranId = OrdLog.ParTranId "
        ' The placeholders are positional, so the trader code must be added before the member
        ' code; appending an empty string turns a Nothing code into an empty string.
        QStr += " WHERE SpreadOrders.TraderCode=? AND SpreadOrders.MemberCode=?"
        QStr += " AND OrdLog.Qty1 > 0 "
        QStr += " AND NOT DelFlag "
        ' This database order (filled quantity, then order time) is replaced by the trade-date
        ' sort after the loop.
        QStr += " ORDER BY (SpreadOrders.Qty-SpreadOrders.RemQty), SpreadOrders.OrdDateTime"


        sCmd = New OleDbCommand(QStr, Init.Cn)
        sCmd.Parameters.AddWithValue("@TraderCode", Init.TraderCd & "")
        sCmd.Parameters.AddWithValue("@MemberCode", Init.MemberCd & "")
        sAdapt = New OleDbDataAdapter(sCmd)
        sTable.Clear()
        ' Fill opens and closes Init.Cn itself when the connection is closed.
        sAdapt.Fill(sTable)

        ' Setting RowCount to the result size grows or trims the grid, dropping rows beyond it
        ' from an earlier fill; every cell of the kept rows is overwritten below.
        MainGrid.Sheets(0).RowCount = sTable.Rows.Count
        rowIndex = 0
        If sTable.Rows.Count > 0 Then
            For Each dr In sTable.Rows
                With MainGrid.Sheets(0)
                    ' Index into SpreadSeriesArr for this order's spread series, used for the
                    ' available quantity and price.
                    IndexSpreadArr = Utility.GetSpreadSeriesIndex(dr("SpreadSeriesId"))
                    ' BadlaType S shows as Sidha in red with a BUY near leg and SELL far leg; any
                    ' other value shows as Ulta in blue with the legs the other way round.
                    .Cells(rowIndex, cMainGrid.BadlaType).Text = IIf(dr("BadlaType") = "S", "Sidha", "Ulta")
                    .Rows(rowIndex).ForeColor = IIf(dr("BadlaType").ToString = "S", Color.Red, Color.Blue)
                    .Cells(rowIndex, cMainGrid.NrMthSeriesCode).Text = IIf(dr("BadlaType") = "S", "BUY ", "SELL ") + GetSeriesCode(CType(dr("NrMthSeriesId"), Integer))
                    .Cells(rowIndex, cMainGrid.FrMthSeriesCode).Text = IIf(dr("BadlaType") = "S", "SELL ", "BUY ") + GetSeriesCode(CType(dr("FrMthSeriesId"), Integer))
                    .Cells(rowIndex, cMainGrid.OrderId).Text = dr("OrderId")
                    .Cells(rowIndex, cMainGrid.Qty).Text = dr("Qty")

                    .Cells(rowIndex, cMainGrid.RemQty).Text = dr("Qty1")
                    ' GetSpreadPrice also writes the matched leg's OrderTime into No1Date, which
                    ' becomes this row's Trade Date a few lines below.
                    .Cells(rowIndex, cMainGrid.Price).Text = GetSpreadPrice(CType(dr("TranId"), Integer), CType(dr("GroupId"), Integer), CType(dr("BadlaType"), String), No1Date)
                    .Cells(rowIndex, cMainGrid.OrdPrice).Text = dr("Price")
                    ' The two available columns are shown in bold Arial 8.25.
                    .Cells(rowIndex, cMainGrid.AvaQty).Font = New Font("Arial", 8.25, FontStyle.Bold)
                    .Cells(rowIndex, cMainGrid.AvaPrice).Font = New Font("Arial", 8.25, FontStyle.Bold)

                    ' A Sidha order shows the SQty and SPrice of element 0 of SpreadPriceArr; an
                    ' Ulta order shows BQty and BPrice.
                    If dr("BadlaType") = "S" Then
                        .Cells(rowIndex, cMainGrid.AvaQty).Text = SpreadSeriesArr(IndexSpreadArr).SpreadPriceArr(0).SQty
                        .Cells(rowIndex, cMainGrid.AvaPrice).Text = SpreadSeriesArr(IndexSpreadArr).SpreadPriceArr(0).SPrice
                    Else
                        .Cells(rowIndex, cMainGrid.AvaQty).Text = SpreadSeriesArr(IndexSpreadArr).SpreadPriceArr(0).BQty
                        .Cells(rowIndex, cMainGrid.AvaPrice).Text = SpreadSeriesArr(IndexSpreadArr).SpreadPriceArr(0).BPrice
                    End If
                    .Cells(rowIndex, cMainGrid.Duration).Text = dr("Retention")
                    .Cells(rowIndex, cMainGrid.Days).Text = dr("Days")
                    ' Order type L shows as Limit and any other value as PFRK.
                    .Cells(rowIndex, cMainGrid.OrdType).Text = IIf(dr("OrdType") = "L", "Limit", "PFRK")
                    .Cells(rowIndex, cMainGrid.OrdDate).Value = No1Date
                    .Cells(rowIndex, cMainGrid.ClientType).Text = dr("ClientType").ToString
                    .Cells(rowIndex, cMainGrid.ClientCode).Text = Convert.ToString(dr("ClientCode"))
                    .Cells(rowIndex, cMainGrid.NrMthSeriesId).Text = dr("NrMthSeriesId")
                    .Cells(rowIndex, cMainGrid.FrMthSeriesId).Text = dr("FrMthSeriesId")
                    .Cells(rowIndex, cMainGrid.TranId).Text = dr("TranId")
                    .Cells(rowIndex, cMainGrid.GroupId).Text = dr("GroupId")
                    rowIndex = rowIndex + 1
                End With
            Next
        End If
        ' Sorts all rows across all 20 columns by the trade-date key.
        MainGrid.Sheets(0).SortRange(0, 0, MainGrid.Sheets(0).RowCount, 20, True, SortBy)
        ' Colours are reapplied from the first letter of the Badla Type text so each row's colour
        ' matches the text now in it after sorting.
        For rowIndex = 0 To MainGrid.Sheets(0).RowCount - 1
            MainGrid.Sheets(0).Rows(rowIndex).ForeColor = IIf(MainGrid.Sheets(0).Cells(rowIndex, 0).Text.Substring(0, 1) = "S", Color.Red, Color.Blue)
        Next

        RefreshTimer.Start()
        Return True
    End Function

    ''' <summary>
    ''' Loads pending orders and then pending stop-loss orders from the pipe-separated files written
    ''' by savePendOrd and savePendSLOrd into tmpTable, reconfiguring the main grid after each file;
    ''' it returns Nothing. Ordinary orders come first and stop-loss rows are appended after them.
    ''' </summary>
    Public Function nFillGridData1()
        Dim dr As DataRow
        Dim PendClientType As String
        Dim PendFilePath As String
        Dim sReader As IO.StreamReader
        Dim tStr As String
        Dim TmpList As New ArrayList
        Dim DataStr As String
        Dim Temp As String()
        Dim i, j, k As Integer

        ''''dd/MM/YYYY
        Dim culture As New System.Globalization.CultureInfo("en-US", False)
        culture.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"

        Dim PendFileName As String = "DL_PEND_ORD.dat"
        PendFilePath = Init.PathStr & "\" & PendFileName

        k = 0

        ' The whole file is read line by line into TmpList before any parsing starts.
        If IO.File.Exists(PendFilePath) Then
            sReader = New IO.StreamReader(PendFilePath)
            tStr = sReader.ReadLine()
            Do Until tStr Is Nothing
                TmpList.Add(tStr)
                tStr = sReader.ReadLine()
                k = k + 1
            Loop

            ' Rows are cleared only when the pending-order file exists; when it is missing, the
            ' stop-loss rows are added to whatever tmpTable already holds.
            tmpTable.Rows.Clear()
            For j = 0 To TmpList.Count - 1
                DataStr = TmpList(j).ToString
                Temp = DataStr.Split("|")

                ' Lines with eight or fewer fields are skipped. Positions follow savePendOrd: 0
                ' series id, 2 pending quantity, 3 price in hundredths, 4 days, 5 buy/sell, 6
                ' order type, 7 order id, 8 retention, 9 client, 10 client type, 11 RR flag, 12
                ' time.
                If Temp.Length > 7 Then
                    dr = tmpTable.NewRow

                    dr("BuySell") = IIf(Temp(5).ToString = "B", "Buy", "Sell")

                    ' Val returns 0 for text that does not begin with a number, so a malformed
                    ' series id looks up series 0.
                    dr("ProductCode") = GetProductName(GetProductIdfromSeriesId(Val(Temp(0))))
                    dr("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(Val(Temp(0))))
                    dr("Maturity") = GetSeriesContractMonth(Val(Temp(0)))
                    dr("Quantity") = Val(Temp(2))
                    dr("Price") = Val(Temp(3)) / 100
                    dr("Protection") = 0
                    dr("Retention") = Temp(8).ToString
                    dr("RetentionDays") = Val(Temp(4))
                    dr("OrderId") = Temp(7).ToString

                    dr("OrderType") = GetOrderTypeName(Temp(6).ToString, False)
                    PendClientType = Temp(10).ToString

                    If PendClientType = "N" Then
                        dr("ClientType") = "Normal"
                    ElseIf PendClientType = "O" Then
                        dr("ClientType") = "OWN"
                    ElseIf PendClientType = "I" Then
                        dr("ClientType") = "Institutional"
                    End If
                    dr("Client") = Temp(9).ToString
                    dr("RRFlag") = Temp(11).ToString
                    dr("Time") = Temp(12).ToString
                    dr("SeriesId") = Val(Temp(0))
                    dr("OrderTypeInit") = Temp(6).ToString
                    dr("ReplyCode") = -1

                    tmpTable.Rows.Add(dr)         ''' add Data
                End If
            Next
            ' The main grid configuration is reapplied after each file is loaded.
            Call ConfMainGrid()
            sReader.Close()

        End If
        '' Again For PendSL again
        PendFileName = "DL_PEND_SL_ORD.dat"
        PendFilePath = Init.PathStr & "\" & PendFileName

        k = 0
        ' TmpList is replaced so lines from the first file are not parsed a second time.
        TmpList = New ArrayList
        If IO.File.Exists(PendFilePath) Then
            sReader = New IO.StreamReader(PendFilePath)
            tStr = sReader.ReadLine()
            Do Until tStr Is Nothing
                TmpList.Add(tStr)
                tStr = sReader.ReadLine()
                k = k + 1
            Loop

            ' Positions follow savePendSLOrd: 2 pending quantity, 3 price, 4 protection, 5
            ' retention, 6 days, 7 order type, 8 buy/sell, 9 client type, 10 order id, 11 client,
            ' 12 time.
            For j = 0 To TmpList.Count - 1
                DataStr = TmpList(j).ToString
                Temp = DataStr.Split("|")

                dr = tmpTable.NewRow

                dr("BuySell") = IIf(Temp(8).ToString = "B", "Buy", "Sell")

                dr("ProductCode") = GetProductName(GetProductIdfromSeriesId(Val(Temp(0))))
                dr("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(Val(Temp(0))))
                dr("Maturity") = GetSeriesContractMonth(Val(Temp(0)))
                dr("Quantity") = Val(Temp(2))
                dr("Price") = Val(Temp(3)) / 100
                dr("Protection") = Val(Temp(4)) / 100
                dr("Retention") = Temp(5).ToString
                dr("RetentionDays") = Val(Temp(6))
                dr("OrderId") = Temp(10).ToString

                dr("OrderType") = GetOrderTypeName(Temp(7).ToString, False)
                PendClientType = Temp(9).ToString

                If PendClientType = "N" Then
                    dr("ClientType") = "Normal"
                ElseIf PendClientType = "O" Then
                    dr("ClientType") = "OWN"
                ElseIf PendClientType = "I" Then
                    dr("ClientType") = "Institutional"
                End If
                dr("Client") = Temp(11).ToString
                dr("RRFlag") = " "
                dr("Time") = Temp(12).ToString
                dr("SeriesId") = Val(Temp(0))
                dr("OrderTypeInit") = Temp(7).ToString
                dr("ReplyCode") = -1

                tmpTable.Rows.Add(dr)         ''' add Data
            Next
            Call ConfMainGrid()
            sReader.Close()
        End If


    End Function
    ''' <summary>
    ''' Writes each 65-byte stop-loss record of a binary reply as one pipe-separated line in
    ''' DL_PEND_SL_ORD.dat under Init.PathStr, replacing the file. nFillGridData1 reads the fields
    ''' back by position, so the order written here must match it. The record count uses the same
    ''' block arithmetic as FillGridData with 462-byte blocks.
    ''' </summary>
    Private Sub savePendSLOrd(ByRef ReplyArr() As Byte)
        Dim i, j, GetPackVal, PackLen, TotRec As Integer
        Dim tmpStr As String
        Dim PendFileName As String = "DL_PEND_SL_ORD.dat"
        PackLen = 462
        TotRec = Math.Ceiling(ReplyArr.GetLength(0) / PackLen)
        TotRec = (ReplyArr.GetLength(0) - (TotRec * 72)) / 65
        ' Offsets move sequentially: start after the first 72-byte header, step 65 bytes per
        ' record, and skip another header after every sixth record. Record 7 starts at
        ' 72+6*65+72=534, the same place FillGridData's block formula gives (462+72).
        GetPackVal = 72
        tmpStr = ""

        For i = 1 To TotRec
            ' Fields written: series id, total quantity, pending quantity, price in hundredths,
            ' protection, duration, days, order type, buy/sell, client type, order id, client
            ' code, time.
            tmpStr += GetNumber(ReplyArr, GetPackVal + 0, 4).ToString & "|"
            tmpStr += GetNumber(ReplyArr, GetPackVal + 4, 4).ToString & "|"
            tmpStr += GetNumber(ReplyArr, GetPackVal + 8, 4).ToString & "|"
            tmpStr += GetNumberBoth(ReplyArr, GetPackVal + 12, 4).ToString & "|"
            tmpStr += GetNumber(ReplyArr, GetPackVal + 16, 4).ToString & "|"
            ' Duration at offset 41 is written before days at 20 because the reader expects
            ' retention at position 5 and days at 6.
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 41, 4)) & "|" 'Retention
            tmpStr += GetNumber(ReplyArr, GetPackVal + 20, 2).ToString & "|"
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 22, 1)) & "|" 'OrderType
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 23, 1)) & "|" 'BuySell
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 24, 1)) & "|" 'ClientType
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 25, 16)) & "|"
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 45, 12)) & "|"
            tmpStr += Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 57, 8), False), 12, 8)
            ' Each line ends with CR LF, which ReadLine strips when nFillGridData1 reads the file
            ' back.
            tmpStr += vbCrLf
            GetPackVal = GetPackVal + 65
            If i Mod 6 = 0 Then
                GetPackVal = GetPackVal + 72
            End If
        Next
        ' False for append overwrites the file, so it holds only the latest reply; a reply with no
        ' records leaves an empty file.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & PendFileName, tmpStr, False)
    End Sub
    ''' <summary>
    ''' Writes each 62-byte pending-order record as one pipe-separated line in DL_PEND_ORD.dat,
    ''' replacing the file; nFillGridData1 reads the thirteen fields back by position.
    ''' </summary>
    Private Sub savePendOrd(ByRef ReplyArr() As Byte)
        Dim i, j, k, GetPackVal As Integer
        Dim tmpStr As String
        Dim PendFileName As String = "DL_PEND_ORD.dat"
        tmpStr = ""
        ' Rounds the block count up by hand: 888 bytes give exactly two blocks and (888-144)/62 =
        ' 12 records, while one more byte counts a third block.
        If Int(ReplyArr.GetLength(0) / 444) = ReplyArr.GetLength(0) / 444 Then
            i = Int(ReplyArr.GetLength(0) / 444)
        Else
            i = Int(ReplyArr.GetLength(0) / 444) + 1
        End If
        i = (ReplyArr.GetLength(0) - (i * 72)) / 62

        For j = 1 To i
            k = Int((j - 1) / 6)
            ' Same block arithmetic as FillGridData: record j lies in block k, and the +72 on each
            ' field skips that block's header.
            GetPackVal = (k * 444) + ((j - (k * 6) - 1) * 62)
            tmpStr += GetNumber(ReplyArr, GetPackVal + 72, 4).ToString & "|"
            tmpStr += GetNumber(ReplyArr, GetPackVal + 76, 4).ToString & "|"
            tmpStr += GetNumber(ReplyArr, GetPackVal + 80, 4).ToString & "|"
            tmpStr += GetNumberBoth(ReplyArr, GetPackVal + 84, 4).ToString & "|"
            tmpStr += GetNumber(ReplyArr, GetPackVal + 88, 2).ToString & "|"
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 90, 1)) & "|" 'BuySell
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 91, 1)) & "|" 'OrderType
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 92, 16)) & "|"
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 108, 4)) & "|" 'Retention
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 112, 12)) & "|"
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 124, 1)) & "|" 'ClientType
            tmpStr += GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 125, 1)) & "|"
            tmpStr += Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, GetPackVal + 126, 8), False), 12, 8)
            tmpStr += vbCrLf
        Next
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & PendFileName, tmpStr, False)
    End Sub
#End Region
    ''' <summary>
    ''' Writes the edited quantity, price, retention and days of row CurrRow to SpreadOrders and
    ''' queues the row's near-month series id in Init.SpreadMon.MktChangeArr. Quantity is applied as
    ''' a difference so Qty and RemQty move together: with OrgQty 50 and 80 now in the Quantity
    ''' cell, DiffQty is 30 and both columns rise by 30. If the update throws, the grid cells get
    ''' their original values back and nothing is queued.
    ''' </summary>
    Public Function SubmitModiOrders()
        Dim sCmd As OleDbCommand
        Dim QStr As String
        Dim DiffQty As Integer

        ' Column numbers here are cMainGrid positions: 5 RemQty, 6 Price, 10 Duration, 11 Days, 16
        ' NrMthSeriesId, 18 TranId.
        DiffQty = CType(MainGrid.Sheets(0).Cells(CurrRow, 5).Value - OrgQty, Integer)
        QStr = "UPDATE SpreadOrders SET Qty=Qty + @Qty, RemQty=RemQty + @RemQty, Price=@Price, Retention=@Retention, Days=@Days" & _
                " WHERE TranId =@TranId"

        sCmd = New OleDbCommand(QStr, Init.Cn)
        ' OLE DB binds parameters by position, not by name, so they are added in the order their
        ' markers appear in the statement.
        sCmd.Parameters.Add(New OleDbParameter("@Qty", OleDbType.Integer))
        sCmd.Parameters("@Qty").Value = DiffQty
        sCmd.Parameters.Add(New OleDbParameter("@RemQty", OleDbType.Integer))
        sCmd.Parameters("@RemQty").Value = DiffQty
        sCmd.Parameters.Add(New OleDbParameter("@Price", OleDbType.Decimal))
        sCmd.Parameters("@Price").Value = MainGrid.Sheets(0).Cells(CurrRow, 6).Value
        sCmd.Parameters.Add(New OleDbParameter("@Retention", OleDbType.VarChar))
        sCmd.Parameters("@Retention").Value = MainGrid.Sheets(0).Cells(CurrRow, 10).Value
        sCmd.Parameters.Add(New OleDbParameter("@Days", OleDbType.Integer))
        sCmd.Parameters("@Days").Value = MainGrid.Sheets(0).Cells(CurrRow, 11).Value
        sCmd.Parameters.Add(New OleDbParameter("@TranId", OleDbType.Integer))
        sCmd.Parameters("@TranId").Value = MainGrid.Sheets(0).Cells(CurrRow, 18).Value

        Try
            ' ExecuteNonQuery needs Init.Cn to be open; an exception here, from a closed
            ' connection or a failed update, leads to the restore in the Catch.
            sCmd.ExecuteNonQuery()
            ' Reached only when the update succeeds.
            Init.SpreadMon.MktChangeArr.Add(MainGrid.Sheets(0).Cells(CurrRow, 16).Value)
        Catch ex As Exception
            ''''Assign old Value
            MainGrid.Sheets(0).Cells(CurrRow, 5).Text = OrgQty
            MainGrid.Sheets(0).Cells(CurrRow, 6).Text = OrgPrice
            MainGrid.Sheets(0).Cells(CurrRow, 10).Text = OrgRetation
            MainGrid.Sheets(0).Cells(CurrRow, 11).Text = OrgDays
        End Try
    End Function
    Public Function RemoveData()
    End Function
    Public Function SaveToFile()
    End Function


    Private Sub RefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        ' Reloads only when UpdateFlag has been set since the last tick, then clears it so the
        ' next tick does nothing until it is set again.
        If UpdateFlag = True Then
            nFillGridData()
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Spread Trade Book Query Processed!")
            UpdateFlag = False
        End If
    End Sub

    ''' <summary>
    ''' For the active row, when both the available price and remaining quantity are above zero,
    ''' copies the available price into the Trade Price cell, stores it as the order's Price in
    ''' SpreadOrders, and passes the near-month series id to Init.SpreadMon.UpdateMktChangeArr;
    ''' otherwise nothing changes.
    ''' </summary>
    Private Sub PlaceMarketOrderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim TradeId As Integer
        Dim CmdStr As String
        Dim OleCom As OleDbCommand
        Dim CurrRowIndex As Integer

        CurrRowIndex = MainGrid.Sheets(0).ActiveRowIndex

        If ((MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.AvaPrice).Value > 0) And (MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.RemQty).Value > 0)) Then
            TradeId = MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.TranId).Value
            ''''''Update execution Price in same Series Id
            MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.Price).Value = MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.AvaPrice).Value
            ''''''Update Database
            CmdStr = "UPDATE SpreadOrders SET Price=? WHERE Tranid = ?"
            OleCom = New OleDb.OleDbCommand(CmdStr, Init.Cn)
            OleCom.Parameters.AddWithValue("@Price", MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.Price).Value)
            OleCom.Parameters.AddWithValue("@TranId", TradeId)
            OleCom.ExecuteNonQuery()
            Init.SpreadMon.UpdateMktChangeArr(MainGrid.Sheets(0).Cells(CurrRowIndex, cMainGrid.NrMthSeriesId).Value)
        End If
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Loads the active row's OrderLog history and, when some is found, fills the three header
    ''' labels from cells 15 (client code), 1 and 2 (near and far series), hides Print and Refresh,
    ''' switches to the history panel and shows the button that switches back.
    ''' </summary>
    Private Sub ViewHistoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewHistoryToolStripMenuItem.Click
        Dim CurrRowIndex As Integer

        CurrRowIndex = MainGrid.Sheets(0).ActiveRowIndex
        If MainGrid.Sheets(0).RowCount > 0 Then
            If GetOrderHistory(CurrRowIndex) = True Then
                lblSpreadName.Text = "Client : " + MainGrid.Sheets(0).Cells(CurrRowIndex, 15).Text
                lblNrSeriesName.Text = "Near Month Sries : " + MainGrid.Sheets(0).Cells(CurrRowIndex, 1).Text
                lblFarSeriesName.Text = "Far Month Sries : " + MainGrid.Sheets(0).Cells(CurrRowIndex, 2).Text

                BtnPrint.Visible = False
                btnRefresh.Visible = False
                ' Called while the main panel is still showing, so the grouping handler acts on
                ' MainGrid and reruns ConfMainGrid before that panel is collapsed.
                llGrouping.Text = "Remove Grouping"
                Call llGrouping_LinkClicked(llGrouping, Nothing)

                ' Collapsing Panel1 leaves the history panel showing, and the grouping handlers
                ' then act on OrderHistoryGrid.
                SplitContainer1.Panel1Collapsed = True
                btnChgView.Visible = True

            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the history grid with every OrderLog row of the given row's TranId and GroupId,
    ''' ordered by time, and returns True. It returns False with a message when there are none and
    ''' False without a message when anything throws. The parameter CurrRow hides the form field of
    ''' the same name inside this function.
    ''' </summary>
    Function GetOrderHistory(ByVal CurrRow As Integer) As Boolean
        Dim QStr As String
        Dim cmd As OleDbCommand
        Dim ParTranId As Integer = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.TranId).Value
        Dim GroupId As Integer = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.GroupId).Value
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable
        Dim ErrFlag As Boolean = True
        Dim i As Integer
        Dim dr As DataRow
        ' Both ids are Integers taken from hidden cells and concatenated into the SQL text.
        QStr = "SELECT * FROM OrderLog WHERE ParTranId = " + CStr(ParTranId) + " AND GroupId=" + CStr(GroupId)
        QStr += " ORDER BY OrderTime"
        cmd = New OleDbCommand(QStr, Init.Cn)
        Try
            da = New OleDbDataAdapter(cmd)
            dt.Clear()
            da.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' Setting RowCount to 0 first drops rows left from an earlier order before the
                ' grid is sized for this one.
                OrderHistoryGrid.Sheets(0).RowCount = 0
                OrderHistoryGrid.Sheets(0).RowCount = dt.Rows.Count

                With OrderHistoryGrid.Sheets(0)

                    For i = 0 To dt.Rows.Count - 1
                        .Cells(i, cOrdLogGrid.OrderTime).Text = dt.Rows(i)("OrderTime")
                        ' OrderType 1 shows as N and any other value as SO; B rows are blue BUY
                        ' and all others red SELL.
                        .Cells(i, cOrdLogGrid.OrderType).Text = IIf(dt.Rows(i)("OrderType") = 1, "N", "SO")
                        .Cells(i, cOrdLogGrid.SeriesCode).Text = GetSeriesCode(CType(dt.Rows(i)("SeriesId"), Integer))
                        .Cells(i, cOrdLogGrid.BuyORSell).Text = IIf(dt.Rows(i)("BuyORSell") = "B", "BUY", "SELL")
                        .Cells(i, cOrdLogGrid.OrderQty).Value = dt.Rows(i)("OrdQty")
                        .Cells(i, cOrdLogGrid.Price).Value = dt.Rows(i)("Price")
                        .Cells(i, cOrdLogGrid.TradeQty).Value = dt.Rows(i)("TradeQty")
                        .Cells(i, cOrdLogGrid.OrderId).Text = dt.Rows(i)("OrderId")
                        If dt.Rows(i)("BuyORSell") = "B" Then
                            .Rows(i).ForeColor = Color.Blue
                        Else
                            .Rows(i).ForeColor = Color.Red
                        End If
                        ''''Change Order Price
                        For Each dr In tmpOrdTbl.Rows
                            If dt.Rows(i)("OrderId") = dr("OrderId") Then
                                .Cells(i, cOrdLogGrid.Price).Value = dr("Price")
                                Exit For
                            End If
                        Next
                    Next
                End With
            Else
                MsgBox("No History found!", vbInformation)
                ErrFlag = False
            End If
        Catch ex As Exception
            ' Any exception, including a failed query, ends in False with no message shown.
            ErrFlag = False
        End Try
        Return ErrFlag
    End Function

    Private Sub MainGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.DoubleClick
    End Sub
#Region "Export Grid To Text/Excel Format"

    ''' <summary>
    ''' Sub: To Export Grid Data, After Create New Instance of DataGrid, a new Table Instance for Grid, New Instance of Tabel for Expporting
    '''       Copy elements to New Table, Assign DataSource of Passed DataGrid to New Instance Of Grid                
    ''' </summary>
    ''' <param name="PrintType">1: MS Excel, 2: MS Excel with Headers, 3: XML</param>
    ''' <remarks></remarks>
    Public Function ExportData(ByVal PrintType As Byte) As Boolean
        Dim dr As DataRow
        Dim i As Integer
        Dim DestfrmExport As New frmExport
        Dim dc As New DataColumn
        Dim NewExpTable As New DataTable
        Dim sheet As SheetView

        ' True is the only value this function returns.
        ExportData = True

        '''tblRecords is Original Data Table whose data has to Export
        tmpTable.Clear()

        sheet = MainGrid.Sheets(0)

        '''Copy Datas to Class Variable DestTable from Table
        For i = 0 To sheet.RowCount - 1
            dr = tmpTable.NewRow

            dr("BadlaType") = sheet.Cells(i, cMainGrid.BadlaType).Text
            dr("NrMthSeriesCode") = sheet.Cells(i, cMainGrid.NrMthSeriesCode).Text
            dr("FrMthSeriesCode") = sheet.Cells(i, cMainGrid.FrMthSeriesCode).Text
            dr("OrderId") = sheet.Cells(i, cMainGrid.OrderId).Text
            dr("Qty") = sheet.Cells(i, cMainGrid.RemQty).Text
            dr("Price") = sheet.Cells(i, cMainGrid.Price).Text
            dr("OrdPrice") = sheet.Cells(i, cMainGrid.OrdPrice).Text
            dr("TradeDate") = sheet.Cells(i, cMainGrid.OrdDate).Text
            dr("ClientType") = sheet.Cells(i, cMainGrid.ClientType).Text
            dr("ClientCode") = sheet.Cells(i, cMainGrid.ClientCode).Text
            
            tmpTable.Rows.Add(dr)         ''' add Data

        Next i '''''''Loop

        sheet = Nothing

        frmExport.lblExpDet.Text = ""
        Select Case PrintType
            Case 1
                frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in Excel Format......."
            Case 2
                frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."
            Case 3
                frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."
        End Select

        ''' Add columns to DataTable.
        dc = New DataColumn
        dc.ColumnName = " "
        NewExpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        NewExpTable.Columns.Add(dc)
        ' Ten column names in the same order as tmpTable's columns, one picker row each.
        dr = NewExpTable.NewRow()
        dr("ColName") = "Badla Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Near Month Series"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Far Month Series"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order ID"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Quantity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Trade Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "TradeDate"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Code"
        NewExpTable.Rows.Add(dr)

        With frmExport

            .ExpGrid.Sheets(0).DataSource = NewExpTable
            ''''''''Select all fields

            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next

            .PassEntryName = FormName

            .NewExpGrid.Sheets(0).DataSource = tmpTable

            ''''''''Default Flags
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = False

            ''''Add One more Parameter and Assign the corresponding flag to True
            Select Case PrintType
                Case 1
                    .ExcelFlag = True
                Case 2
                    .ExcelWithHDFlag = True
                Case 3
                    .XMLFlag = True
            End Select

            .tmpPassTbl = tmpTable

        End With

        ' ShowDialog blocks until the export form closes; the default frmExport instance is shown,
        ' so the settings made on it above are what the dialog uses.
        frmExport.ShowDialog()

    End Function
    ''' <summary>
    ''' Handles all six export menu items. tmpTable and the column list are rebuilt as in
    ''' ExportData, then SetExportFlagTrue receives the clicked item as sender together with the
    ''' form name and both tables before the export form opens.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, EMnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, _
                                                ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim ExpFlag As Boolean = True
        Dim dr As DataRow
        Dim i As Integer
        Dim DestfrmExport As New frmExport
        Dim dc As New DataColumn
        Dim NewExpTable As New DataTable
        Dim sheet As SheetView

        '''tblRecords is Original Data Table whose data has to Export
        tmpTable.Clear()

        sheet = MainGrid.Sheets(0)

        '''Copy Datas to Class Variable DestTable from Table
        For i = 0 To sheet.RowCount - 1
            ' Same row copy as ExportData: grid text, with RemQty exported as Qty.
            dr = tmpTable.NewRow

            dr("BadlaType") = sheet.Cells(i, cMainGrid.BadlaType).Text
            dr("NrMthSeriesCode") = sheet.Cells(i, cMainGrid.NrMthSeriesCode).Text
            dr("FrMthSeriesCode") = sheet.Cells(i, cMainGrid.FrMthSeriesCode).Text
            dr("OrderId") = sheet.Cells(i, cMainGrid.OrderId).Text
            dr("Qty") = sheet.Cells(i, cMainGrid.RemQty).Text
            dr("Price") = sheet.Cells(i, cMainGrid.Price).Text
            dr("OrdPrice") = sheet.Cells(i, cMainGrid.OrdPrice).Text
            dr("TradeDate") = sheet.Cells(i, cMainGrid.OrdDate).Text
            dr("ClientType") = sheet.Cells(i, cMainGrid.ClientType).Text
            dr("ClientCode") = sheet.Cells(i, cMainGrid.ClientCode).Text

            tmpTable.Rows.Add(dr)         ''' add Data

        Next i '''''''Loop

        sheet = Nothing

        ''''Datatable which has to selcted
        dc = New DataColumn
        dc.ColumnName = " "
        NewExpTable.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        NewExpTable.Columns.Add(dc)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Badla Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Near Month Series"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Far Month Series"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order ID"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Quantity"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Trade Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Order Price"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "TradeDate"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Type"
        NewExpTable.Rows.Add(dr)
        dr = NewExpTable.NewRow()
        dr("ColName") = "Client Code"
        NewExpTable.Rows.Add(dr)

        SetExportFlagTrue(sender, FormName, NewExpTable, tmpTable)

        frmExport.ShowDialog()
    End Sub
    Private Sub EMnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExportData(2)
    End Sub
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExportData(3)
    End Sub
#End Region
    ''' <summary>
    ''' Double-clicking a cell opens the history view for the active row when the grid has any rows.
    ''' </summary>
    Private Sub MainGrid_DoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles MainGrid.CellDoubleClick
        If MainGrid.Sheets(0).RowCount > 0 Then
            ViewHistoryToolStripMenuItem_Click(ViewHistoryToolStripMenuItem, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Returns to the main view. The grouping handler runs while the history panel still shows, so
    ''' it acts on OrderHistoryGrid and reruns ConfOrdLogGrid; then Print and Refresh reappear and
    ''' the history panel is collapsed.
    ''' </summary>
    Private Sub btnChgView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChgView.Click
        llGrouping.Text = "Remove Grouping"
        Call llGrouping_LinkClicked(llGrouping, Nothing)

        BtnPrint.Visible = True
        btnRefresh.Visible = True
        SplitContainer1.Panel2Collapsed = True
        btnChgView.Visible = False
    End Sub
    ''' <summary>
    ''' Reloads tmpOrdTbl with every OrderLog row that has traded quantity and replaces each Price,
    ''' in memory only, with the quantity-weighted average of that order's fills in DL_TRADES.dat.
    ''' Trade lines are split on |, with field 5 the order id, 2 the quantity and 3 the price in
    ''' hundredths. Fills of 10 at 10050 and 30 at 10100 give TotAmt 403500 and TotQty 40, so Price
    ''' = 403500 / 4000 = 100.875. It returns True.
    ''' </summary>
    Function FillOrdTable() As Boolean
        Dim sCmd As OleDbCommand
        Dim Str As String
        Dim dr As DataRow
        Dim sAdapt As OleDbDataAdapter
        Dim AvgPrice As Decimal
        Dim TotQty As Integer
        Dim TotAmt As Decimal
        Dim OrdNo As String
        Dim i As Integer
        Dim Temp As String()
        Dim TradePath As String = Init.PathStr + "\DL_TRADES.dat"
        Dim DataStr As String
        Dim sReader As IO.StreamReader
        Dim TmpList As New ArrayList
        Dim tStr As String

        FillOrdTable = True
        If IO.File.Exists(TradePath) Then
            sReader = New IO.StreamReader(TradePath)
            tStr = sReader.ReadLine()
            Do Until tStr Is Nothing
                TmpList.Add(tStr)
                tStr = sReader.ReadLine()
            Loop
            ' A missing trades file leaves TmpList empty, so every price becomes 0.
            sReader.Close()
        End If

        ' Sorting by ParTranId, GroupId and BuyORSell puts each group's B leg before its other
        ' legs; GetSpreadPrice keeps the last match for each side.
        Str = "SELECT * FROM OrderLog WHERE TradeQty > 0 ORDER BY ParTranId, GroupId, BuyORSell "
        sCmd = New OleDbCommand(Str, Init.Cn)
        sAdapt = New OleDbDataAdapter(sCmd)
        tmpOrdTbl.Clear()
        sAdapt.Fill(tmpOrdTbl)

        For Each dr In tmpOrdTbl.Rows
            OrdNo = dr("OrderId")
            TotQty = 0
            TotAmt = 0
            For i = 0 To TmpList.Count - 1
                DataStr = TmpList(i).ToString
                Temp = DataStr.Split("|")
                ' The order id from the file is trimmed before the comparison; the OrderLog id is
                ' compared as stored.
                If OrdNo = Temp(5).ToString.Trim Then
                    ' A non-numeric quantity or price field makes these conversions throw, which
                    ' ends the whole fill.
                    TotAmt = TotAmt + (CType(Temp(3), Double) * Temp(2))
                    TotQty = TotQty + Temp(2)
                End If
            Next
            ' An order with no fills gets 0 instead of a division by zero.
            If TotQty <> 0 Then
                dr("Price") = TotAmt / (TotQty * 100)
            Else
                dr("Price") = 0
            End If
        Next

    End Function

    ''' <summary>
    ''' Finds a spread's legs in tmpOrdTbl by ParTranId and GroupId, taking the B leg's price as
    ''' near and any other leg's as far. It returns near minus far for U and far minus near
    ''' otherwise: near 100.50 and far 102.00 give 1.50 for Sidha and -1.50 for Ulta. TradeTime gets
    ''' the OrderTime of the last matching row; with no match both prices are 0, the result is 0 and
    ''' TradeTime keeps its incoming value.
    ''' </summary>
    Function GetSpreadPrice(ByVal TranId As Integer, ByVal GroupId As Integer, ByVal BadlaType As String, ByRef TradeTime As Date) As Decimal
        Dim NrPrice, FrPrice, SrdPrice As Decimal
        Dim I As Integer

        SrdPrice = 0

        For I = 0 To tmpOrdTbl.Rows.Count - 1
            ' Every row is scanned even after both legs are found; if a side matches more than
            ' once, the later row wins.
            If ((tmpOrdTbl.Rows(I)("ParTranid") = TranId) And (tmpOrdTbl.Rows(I)("GroupId") = GroupId)) Then
                If tmpOrdTbl.Rows(I)("BuyORSell") = "B" Then
                    NrPrice = tmpOrdTbl.Rows(I)("Price")
                    TradeTime = tmpOrdTbl.Rows(I)("OrderTime")
                Else
                    FrPrice = tmpOrdTbl.Rows(I)("Price")
                    TradeTime = tmpOrdTbl.Rows(I)("OrderTime")
                End If

            End If
        Next
        If BadlaType = "U" Then
            SrdPrice = NrPrice - FrPrice
        Else
            SrdPrice = FrPrice - NrPrice
        End If
        Return SrdPrice
    End Function

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        If SplitContainer1.Panel1Collapsed = True Then
            ' The grid that is showing is chosen by which split panel is collapsed, and its
            ' configuration is rerun after grouping.
            Call Utility.SetGrouping(llGrouping, OrderHistoryGrid, lblGroupingPolicy, cbGroupingPolicy)
            ' To set grid col attribs after grouping
            Call ConfOrdLogGrid()
        ElseIf SplitContainer1.Panel2Collapsed = True Then
            Call Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
            ' To set grid col attribs after grouping
            Call ConfMainGrid()
        End If
    End Sub
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged

        ' The chosen policy goes to the grid that is showing, by the same panel test as
        ' llGrouping_LinkClicked.
        If SplitContainer1.Panel1Collapsed = True Then
            Call Utility.ApplyGroupingPolicy(OrderHistoryGrid, cbGroupingPolicy)

        ElseIf SplitContainer1.Panel2Collapsed = True Then
            Call Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
        End If

    End Sub

    ''' <summary>
    ''' Applies the shared colours from clsCustColor to the header panels, labels, links, buttons
    ''' and both grids; Load calls it before the grids are configured, and it returns True.
    ''' </summary>
    Public Function SetColor() As Boolean
        '''''''''''''''''''''''HEADER''''''''''''''''''''''
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        ''''''''AccMessage bar '''''''''''
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        '''''''''''''''''Grid'''''''
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        ''COMBO BOX'''''
        Me.cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        Me.cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        LinkLabel1.BackColor = clsCustColor.Link_BackColor
        LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        llGrouping.ForeColor = clsCustColor.Link_ForeColor
        llGrouping.BackColor = clsCustColor.Link_BackColor
        llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
        llGrouping.LinkColor = clsCustColor.Link_LinkColor
        llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor


        ''' TradeDetails Grid
        Panel4.BackColor = clsCustColor.ActionHeaderBar_BackColor

        lblSpreadName.ForeColor = clsCustColor.Label_ForeColor
        lblSpreadName.BackColor = clsCustColor.Label_BackColor

        lblNrSeriesName.ForeColor = clsCustColor.Label_ForeColor
        lblNrSeriesName.BackColor = clsCustColor.Label_BackColor

        lblFarSeriesName.ForeColor = clsCustColor.Label_ForeColor
        lblFarSeriesName.BackColor = clsCustColor.Label_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        btnChgView.ForeColor = clsCustColor.ActionButton_ForeColor
        btnChgView.BackColor = clsCustColor.ActionButton_BackColor

        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        clsCustColor.SetGridSkin(OrderHistoryGrid)

        Return True

    End Function
    ' '' TO modify the orders in grid
    Public Enum PendOrdModiReply As Integer
        ''' <summary>
        ''' Byte offsets into a modification reply; the 40-byte ReplyText from 16 ends at 56, where
        ''' MembCode starts.
        ''' </summary>
        MsgType = 4
        MsgTag = 8
        ReplyCode = 12      ''' 4
        ReplyText = 16     ''' 40 bytes
        MembCode = 56      ''' 6
        TraderCode = 63     ''' 10
        SeriesId = 70        ''' 4
        OrderId = 74         ''' 16 bytes
        TimeStmp = 90       ''' 16 bytes
        TotalSize = 98
    End Enum

    ' '' TO modify the orders in grid
    Public Enum PendOrdModiReplySL As Integer
        MsgType = 4
        MsgTag = 8
        ReplyCode = 12      ''' 4
        ReplyText = 16     ''' 40 bytes
        MembCode = 56      ''' 6
        TraderCode = 63     ''' 10
        SeriesId = 70        ''' 4
        OrderId = 74         ''' 16 bytes
        TimeStmp = 90       ''' 16 bytes
        TotalSize = 98
    End Enum

    '' To Pending orders request
    Public Enum PendOrdModiRqst As Integer
        ''' <summary>
        ''' Byte offsets for a pending-order modification request: series id, quantity and price
        ''' from 12, 2-byte days at 24, 16-byte order id at 26, and one-byte flags from 58 to 61,
        ''' for 62 bytes in all.
        ''' </summary>
        MsgType = 4
        MsgTag = 8
        SerriesId = 12       '' 4bytes
        Qty = 16      ''4
        Price = 20     ''4
        NoDays = 24          ''2
        OrderId = 26        ''16
        Duration = 42         ''4
        ClientCode = 46    '12      
        ClientType = 58     '1
        BuySell = 59 '1
        OrdType = 60        '1
        RiskReducing = 61          ''1 
        TotalSize = 62
    End Enum

    Public Enum PendOrdModiRqstSL As Integer
        ''' <summary>
        ''' The stop-loss request adds a 4-byte protection value at 24, which moves the later fields
        ''' along to a 65-byte total.
        ''' </summary>
        MsgType = 4
        MsgTag = 8
        SerriesId = 12       '' 4bytes
        Qty = 16      ''4
        Price = 20     ''4
        ProtectVal = 24          ''4
        NoDays = 28 ''2
        ClientType = 30   'S-1byte
        BuySell = 31  'S-1byte
        Reserved = 32   'S-1byte
        OrderId = 33        ''16
        ClientCode = 49           '12 
        Duration = 61           '4    
        TotalSize = 65
    End Enum

    Public Enum PendSLFldReply As Integer
        ''' <summary>
        ''' Header of a pending stop-loss list reply: 72 bytes, with the record count at 70.
        ''' PacketRepCount 6 matches the six records per block in the parsers, giving the 462-byte
        ''' block (72 + 6 * 65) used by FillGridData and savePendSLOrd.
        ''' </summary>
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16        ''''40 bytes
        MemberCode = 56       ''''6 bytes
        TraderCode = 63      ''''10 bytes
        Count = 70      ''''4 bytes
        TotSize = 72
        PacketRepCount = 6 '''packet broadcast for 6 times
    End Enum

    Public Enum PendSLFldReplyDet As Integer
        ''' <summary>
        ''' Offsets within one 65-byte stop-loss record, counted from its start; the parsers add the
        ''' record's position in the reply and the 72-byte header to each.
        ''' </summary>
        SeriesId = 0      ''''4 bytes
        TotQty = 4      ''''4 bytes
        PendQty = 8      ''''4 bytes
        Price = 12       '''4 bytes
        Protection = 16       ''''4 bytes
        NoofDays = 20       ''''2 bytes
        OrderType = 22      ''' 1 bytes
        BuySellFlag = 23      ''' 1 byte
        ClientType = 24      ''' 1 byte
        OrderId = 25       ' 16 bytes
        Duration = 41     ''' 4 bytes
        ClientCode = 45     ''' 12 bytes
        TimeStamp = 57      ''16 bytes
        TotSize = 65
    End Enum
    ''' <summary>
    ''' Main grid column positions. Several methods use the raw numbers instead (5, 6, 10, 11, 15,
    ''' 16, 18 and the sort key 13), so reordering these members also means updating those literals.
    ''' </summary>
    Public Enum cMainGrid As Integer
        BadlaType = 0
        NrMthSeriesCode = 1
        FrMthSeriesCode = 2
        OrderId = 3
        Qty = 4
        RemQty = 5
        Price = 6
        OrdPrice = 7
        AvaQty = 8
        AvaPrice = 9
        Duration = 10
        Days = 11
        OrdType = 12
        OrdDate = 13
        ClientType = 14
        ClientCode = 15
        NrMthSeriesId = 16
        FrMthSeriesId = 17
        TranId = 18
        GroupId = 19
        TotCols = 20
    End Enum

    ''' <summary>
    ''' History grid column positions; TotCols gives the column count set in ConfOrdLogGrid.
    ''' </summary>
    Public Enum cOrdLogGrid As Integer
        OrderTime = 0
        OrderType = 1
        SeriesCode = 2
        BuyORSell = 3
        OrderQty = 4
        Price = 5
        TradeQty = 6
        OrderId = 7
        TranId = 8
        ParTranId = 9
        TotCols = 10
    End Enum

End Class
