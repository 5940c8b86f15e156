' Queries clientwise positions over the message bridge for three client types in turn (N, O and
' I). It decodes the packed binary replies into tmpTable, which is bound to MainGrid, and lets the
' user move part of a row's net quantity to another client. Accepted edits are written as
' pipe-separated lines to a file named after the current day under Init.PathStr. That file is laid
' back over MainGrid after each query and also feeds SubmitGrid. Submitting sends each pending
' SubmitGrid row as its own request and then rewrites the file, keeping rows whose reply code is
' non-zero.
Imports System.IO
Imports System.Text

''' <summary>
''' Load must run before Shown: Load registers the route object, builds and binds both tables and
''' fills SubmitGrid, and Shown then runs the first query against the already bound tmpTable.
''' </summary>
Public Class frmNErrClientwisePosition_New
    ''' <summary>
    ''' Load registers it with Init.NIML_MsgBridge.UMSRouteRegister and FormClosing removes it; its
    ''' UMSArrived event can end a query wait loop by setting ExitFlag.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backs SubmitGrid. GetBatchData replaces it with a new table on every refresh, so a reference
    ''' kept to an older instance no longer reflects the grid.
    ''' </summary>
    Private tmpSubmitTable As New DataTable
    ''' <summary>
    ''' Backs MainGrid. Load adds its 18 columns in the same order as cMainGrid, because the grid
    ''' code addresses cells by those indices while btnSubToBatch_Click reads the same values by
    ''' column name.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' The last column the MainGrid cursor moved to; MainGrid_LeaveCell compares against it so that
    ''' lblSearch is cleared only when the column actually changes.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    ''' <summary>
    ''' Grows with each matched keystroke in FindItemHelpString, and is reset whenever the combo is
    ''' entered and whenever Up or Down is pressed.
    ''' </summary>
    Private FindStr As String = ""           'Item Search String
    ''' <summary>
    ''' Index into SeriesArr for the record being decoded; FillGridData sets it for each record and
    ''' reads that entry's PriceDenom to scale the strike price.
    ''' </summary>
    Private IdxSeriesArr As Integer
    ''' <summary>
    ''' In the query wait loops it is False until the first reply chunk has been copied into
    ''' cRcvArr, which decides between starting the buffer and appending to it; after the loop it is
    ''' reused to mean that Init.SocketRcvArr is non-empty.
    ''' </summary>
    Private FirstFlag As Boolean
    ''' <summary>
    ''' Passed to the export form as the entry name and used in the export captions.
    ''' </summary>
    Private FormName As String = "Clientwise Position"
    Private tmpChange As Boolean
    ''' <summary>
    ''' When True it ends the query wait loops in btnQuery_Click. Timer1_Tick,
    ''' UMSRouteObj_UMSArrived, btnClose and FormClosing set it, and each query clears it before
    ''' waiting.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Set only in FormClosing; it lets the submit wait loops, which have no timer, stop when the
    ''' form closes while a reply is still outstanding.
    ''' </summary>
    Private FormClosingFlag As Boolean
    ''' <summary>
    ''' Request and reply identifiers passed to DispatchMsg for the position query. The reply id is
    ''' also compared with bytes 24 to 27 of each arriving 1605 message, and it is given to
    ''' RemoveMsgNode after every wait.
    ''' </summary>
    Private PacketRequestId As Integer = 1461
    Private PacketReplyId As Integer = 1561
    ''' <summary>
    ''' The row being edited. It is captured when Modify starts, so Accept writes to the same row.
    ''' </summary>
    Dim ModiRowIndex As Integer
    ''' <summary>
    ''' Absolute net quantity of the row being edited, and the upper bound Accept enforces on the
    ''' new quantity. For a net of -50 it is 50, so 60 is refused and 50 is accepted.
    ''' </summary>
    Dim tNetQty As Integer
    ''' <summary>
    ''' The client type (N, O or I) stamped on every row that FillGridData adds; btnQuery_Click sets
    ''' it before each of its three queries.
    ''' </summary>
    Dim QueryClientType As String
    ''' <summary>
    ''' Path of today's batch file, built once when the form is created. Day and month are not
    ''' zero-padded, so day 5 of month 3 gives BatchERT_Deli_5_3_ followed by the year.
    ''' btnSubToBatch_Click, FillSubmintGridData and SaveFile each build the same name again from
    ''' Now.
    ''' </summary>
    Dim tempPath As String = Init.PathStr & "\BatchERT_Deli_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
    ''' <summary>
    ''' False from the moment Accept is pressed until the edits are written to the batch file; when
    ''' it is still False, FormClosing offers to write them.
    ''' </summary>
    Dim SaveFlag As Boolean = True
    ''' <summary>
    ''' Byte offsets in a reply header. Three 4-byte integers run up to RepText at 12, which holds
    ''' 40 bytes of text (12 to 51). Then come 7 bytes from 52 and 9 bytes from 59, so the record
    ''' count sits at 68 and the header totals 72 bytes. PacketRepCount is not an offset: it is the
    ''' number of records per packet that FillGridData uses.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = MsgType + 4
        RepCode = MsgTag + 4
        RepText = RepCode + 4
        MemberCode = RepText + 40
        TraderCode = MemberCode + 7
        PrCount = TraderCode + 9
        TotSize = PrCount + 4
        PacketRepCount = 15
    End Enum

    'Offsets into incoming Position Reply Structure
    Enum FldReplyDet
        ''' <summary>
        ''' Each position record is 28 bytes: series id at 0, sell quantity at 4, buy quantity at 8,
        ''' group id at 12 and a 12-byte client code at 16. Sell comes before buy.
        ''' </summary>
        SeriesId = 0
        SellQty = SeriesId + 4
        BuyQty = SellQty + 4
        GroupId = BuyQty + 4
        ClientCode = GroupId + 4
        TotSize = ClientCode + 12
    End Enum

    'Columns in the Main Grid
    Enum cMainGrid
        ''' <summary>
        ''' Grid column indices. They must stay in the order Load adds columns to tmpTable, because
        ''' the grid is bound to that table. ReadFile and btnModify_Click use the raw numbers 2 and
        ''' 10 to 15 for ClientCode, NetQuantity, NewClientType, NewClientCode, Quantity, Price and
        ''' seriesId, so any reordering here means changing those numbers too.
        ''' </summary>
        GroupId = 0
        ClientType = GroupId + 1
        ClientCode = ClientType + 1
        ProductCode = ClientCode + 1
        AssetCode = ProductCode + 1
        Maturity = AssetCode + 1
        CallPut = Maturity + 1
        StrikePrice = CallPut + 1
        BuyQuantity = StrikePrice + 1
        SellQuantity = BuyQuantity + 1
        NetQuantity = SellQuantity + 1
        NewClientType = NetQuantity + 1
        NewClientCode = NewClientType + 1
        Quantity = NewClientCode + 1
        Price = Quantity + 1
        seriesId = Price + 1
        Status = seriesId + 1
        ReplyCode = Status + 1
        TotCols = ReplyCode + 1
    End Enum

    'Columns in the Submit Grid
    Enum cSubmitGrid
        ''' <summary>
        ''' SubmitGrid column indices. They match the order in which GetBatchData adds columns to
        ''' tmpSubmitTable, and FillSubmintGridData and SaveFile address the same columns by name.
        ''' </summary>
        SelFlag = 0
        SeriesCode = SelFlag + 1
        Qty = SeriesCode + 1
        Price = Qty + 1
        BuyClientType = Price + 1
        BuyClientCode = BuyClientType + 1
        SellClientType = BuyClientCode + 1
        SellClientCode = SellClientType + 1
        Status = SellClientCode + 1
        SeriesID = Status + 1
        ReplyCode = SeriesID + 1
        OrgClientType = ReplyCode + 1
        OrgClientCode = OrgClientType + 1
        GroupId = OrgClientCode + 1
        TotCols = GroupId + 1
    End Enum

    ''' <summary>
    ''' ExitFlag is raised before closing so that a query wait loop still running under
    ''' Application.DoEvents ends as well.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ExitFlag = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hands the current MainGrid selection, from anchor cell to lead cell, to the shared print
    ''' options form, recreating that form if an earlier one has been disposed.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        pi.ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
        pi.ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
        pi.RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
        pi.RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Runs on every close. It offers to write pending edits, stops any wait loop in progress,
    ''' unregisters the route object that Load registered, and stores the window position.
    ''' </summary>
    Private Sub frmNErrClientwisePosition_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If SaveFlag = False Then
            If MsgBox("Error Rectification Not Submited. Do You Want to Submit To Batch?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Passing Nothing is enough, because btnSubToBatch_Click does not use its
                ' arguments.
                btnSubToBatch_Click(Nothing, Nothing)
            End If
        End If
        ExitFlag = True
        FormClosingFlag = True
        Init.NIML_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Order matters here. The route is registered for UMS type 1605 before any query can be sent,
    ''' and tmpTable gets all its columns before the grid is bound and ConfMainGrid formats it.
    ''' GetBatchData then fills SubmitGrid from today's file last.
    ''' </summary>
    Private Sub frmNErrClientwisePosition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()
        Dim tmpCol As New DataColumn
        UMSRouteObj.RegisterUMSType(1605)
        Init.NIML_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "GroupId"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 12
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "ClientType"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "ClientCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 25
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "ProductCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 20
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "AssetCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 20
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Maturity"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "CallPut"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "StrikePrice"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 12
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "BuyQuantity"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SellQuantity"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "NetQuantity"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "NewClientType"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "NewClientCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 25
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Quantity"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Price"
            .DataType = System.Type.GetType("System.Decimal")
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SeriesId"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Status"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 150
        End With
        tmpTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "ReplyCode"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpTable.Columns.Add(tmpCol)
        ' Binding happens only after every column has been added; the grid's columns then follow
        ' tmpTable's order, which is why cMainGrid must match it.
        Me.MainGrid.Sheets(0).DataSource = tmpTable
        Me.MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' Rows are kept sorted on the group column.
        Me.MainGrid.Sheets(0).AutoSortColumn(cMainGrid.GroupId)
        ConfMainGrid()
        LastCol = 0
        GetBatchData()
    End Sub
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Restores saved edits onto MainGrid after a query. It reads every batch-file line, then for
    ''' each grid row looks for a line whose group (field 9), original client code (field 7) and
    ''' series id (field 0) match Init.GroupId, the row's client code and its series id. Quantity
    ''' and price come from fields 1 and 2. When several lines match one row, the last one wins,
    ''' because each match overwrites the cells.
    ''' </summary>
    Public Function ReadFile(ByVal tmpFileName As String)
        Dim tmpProcessLineText As String
        Dim tmpProcessArrayList As New ArrayList
        Dim tmpLineText As String
        Dim tmpLineTextArr() As String
        Dim chk As Integer
        chk = 0
        ' The lines are collected first, so the file is read once rather than once per grid row;
        ' the reader is closed only after the grid has been updated.
        Dim objReader As New StreamReader(tmpFileName)
        tmpProcessLineText = objReader.ReadLine()
        Do While Not tmpProcessLineText Is Nothing
            tmpProcessArrayList.Add(tmpProcessLineText)
            tmpProcessLineText = objReader.ReadLine()
            chk += 1
        Loop
        Dim i As Integer
        For j As Integer = 0 To MainGrid.Sheets(0).Rows.Count - 1
            ' Columns 2 and 15 are cMainGrid.ClientCode and cMainGrid.seriesId.
            Dim tClientCode As String = MainGrid.Sheets(0).Cells(j, 2).Text
            Dim tSeriesCode As String = MainGrid.Sheets(0).Cells(j, 15).Text
            For i = 0 To tmpProcessArrayList.Count - 1
                tmpLineText = tmpProcessArrayList(i).ToString
                tmpLineTextArr = tmpLineText.Split("|")
                ' Val turns a saved group field such as 03 into 3 for the comparison with
                ' Init.GroupId. Each line needs at least ten fields, or indexing field 9 fails.
                If Val(tmpLineTextArr(9).ToString) = Init.GroupId And tmpLineTextArr(7).ToString = tClientCode And tmpLineTextArr(0).ToString = tSeriesCode Then
                    MainGrid.Sheets(0).Cells(j, 12).Text = IIf(tmpLineTextArr(7).ToString = tmpLineTextArr(3).ToString, tmpLineTextArr(5).ToString, tmpLineTextArr(3).ToString)
                    MainGrid.Sheets(0).Cells(j, 11).Text = IIf(tmpLineTextArr(7).ToString = tmpLineTextArr(3).ToString, tmpLineTextArr(6).ToString, tmpLineTextArr(4).ToString)
                    ' Columns 13 and 14 are Quantity and Price.
                    MainGrid.Sheets(0).Cells(j, 13).Text = tmpLineTextArr(1).ToString
                    MainGrid.Sheets(0).Cells(j, 14).Text = tmpLineTextArr(2).ToString
                End If
            Next
        Next
        ' Formats and locks are applied again after the cell writes.
        ConfMainGrid()
        objReader.Close()
    End Function
    Public Function GetData()

    End Function
    ''' <summary>
    ''' Applies layout, formats and locks to MainGrid. It is called after every refill and after
    ''' grouping changes, so any per-column setting belongs here rather than in Load. Tab and Escape
    ''' are mapped to no action in the grid.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim tmpDateTimeCellType As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpCurrencyCellType As New FarPoint.Win.Spread.CellType.CurrencyCellType
        Dim tmpNumberCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpNumberCellType1 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpNumberCellType2 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpNumberCellType3 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpCurrencyCellType2 As New FarPoint.Win.Spread.CellType.CurrencyCellType
        Dim tmpTextCellType As New FarPoint.Win.Spread.CellType.TextCellType
        Dim im As New FarPoint.Win.Spread.InputMap
        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        im = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Maturity shows a two-digit day and an abbreviated month name.
        With tmpDateTimeCellType
            .DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
            .UserDefinedFormat = "dd MMM"
        End With
        With tmpCurrencyCellType
            .DecimalPlaces = 4
            .CurrencySymbol = " "
            .MaximumValue = 9999999999.9999D
        End With
        ' Whole-number formats capped at 999999, one instance per quantity column.
        With tmpNumberCellType
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With
        With tmpNumberCellType1
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With
        With tmpNumberCellType2
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With
        With tmpNumberCellType3
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With
        ' Format for the Price column: four decimals, a blank currency symbol and a maximum of
        ' 9999999999.9999.
        With tmpCurrencyCellType2
            .DecimalPlaces = 4
            .CurrencySymbol = " "
            .MaximumValue = 9999999999.9999D
        End With
        ' NewClientCode cells take at most 12 upper-case characters, the same 12 bytes the
        ' outgoing messages give a client code.
        With tmpTextCellType
            .MaxLength = 12
            .CharacterCasing = Windows.Forms.CharacterCasing.Upper
        End With
        With Me.MainGrid.Sheets(0)
            .Columns.Count = cMainGrid.TotCols
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Group Id"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 70
            .Columns(cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 60
            .Columns(cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 200
            .Columns(cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 160
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 160
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 70
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).CellType = tmpDateTimeCellType

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 80
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.BuyQuantity).Text = "Buy Quantity"
            .ColumnHeader.Cells(0, cMainGrid.BuyQuantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.BuyQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyQuantity).Width = 100
            .Columns(cMainGrid.BuyQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyQuantity).CellType = tmpNumberCellType
            ' Buy and sell quantities stay in the table but are hidden; only their difference is
            ' shown.
            .Columns(cMainGrid.BuyQuantity).Visible = False


            .ColumnHeader.Cells(0, cMainGrid.SellQuantity).Text = "Sell Quantity"
            .ColumnHeader.Cells(0, cMainGrid.SellQuantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.SellQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellQuantity).Width = 100
            .Columns(cMainGrid.SellQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellQuantity).CellType = tmpNumberCellType1
            .Columns(cMainGrid.SellQuantity).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.NetQuantity).Text = "Net Qty."
            .ColumnHeader.Cells(0, cMainGrid.NetQuantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.NetQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NetQuantity).Width = 50
            .Columns(cMainGrid.NetQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NetQuantity).CellType = tmpNumberCellType2


            .ColumnHeader.Cells(0, cMainGrid.NewClientType).Text = "New Clnt Type"
            .ColumnHeader.Cells(0, cMainGrid.NewClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NewClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewClientType).Width = 80
            .Columns(cMainGrid.NewClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.NewClientCode).Text = "New Client Code"
            .ColumnHeader.Cells(0, cMainGrid.NewClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NewClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewClientCode).Width = 200
            .Columns(cMainGrid.NewClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewClientCode).CellType = tmpTextCellType


            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 75
            .Columns(cMainGrid.Quantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = tmpNumberCellType3

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = tmpCurrencyCellType2

            .ColumnHeader.Cells(0, cMainGrid.seriesId).Text = "seriesid"
            .ColumnHeader.Cells(0, cMainGrid.seriesId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.seriesId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' seriesId is hidden, yet ReadFile and btnModify_Click still read it through its
            ' cells.
            .Columns(cMainGrid.seriesId).Width = 0
            .Columns(cMainGrid.seriesId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.seriesId).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).Text = "Reply  Code"
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyCode).Width = 0
            .Columns(cMainGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyCode).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 250
            .Columns(cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        End With
        SetGridRow(MainGrid, 0)
        ' ClientType, NewClientType, seriesId, Status and ReplyCode stay editable. New client
        ' code, quantity and price can change only through btnModify_Click, btnClear_Click and
        ' ReadFile.
        With MainGrid.Sheets(0)
            .Columns(cMainGrid.GroupId).Locked = True
            .Columns(cMainGrid.NewClientCode).Locked = True
            .Columns(cMainGrid.ProductCode).Locked = True
            .Columns(cMainGrid.AssetCode).Locked = True
            .Columns(cMainGrid.Maturity).Locked = True
            .Columns(cMainGrid.CallPut).Locked = True
            .Columns(cMainGrid.StrikePrice).Locked = True
            .Columns(cMainGrid.BuyQuantity).Locked = True
            .Columns(cMainGrid.SellQuantity).Locked = True
            .Columns(cMainGrid.NetQuantity).Locked = True
            .Columns(cMainGrid.ClientCode).Locked = True
            .Columns(cMainGrid.Quantity).Locked = True
            .Columns(cMainGrid.Price).Locked = True
        End With
    End Function


    ''' <summary>
    ''' Decodes one query reply into tmpTable. The record count comes from the header at byte 68,
    ''' and records start at byte 72, 28 bytes each. After every 15th record, though, the offset
    ''' jumps to the start of the next packet plus its 72-byte header. Example: after record 15 the
    ''' offset becomes 1 × Init.RepPacketSize + 72, and after record 30 it becomes 2 ×
    ''' Init.RepPacketSize + 72.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim tmpCol As New DataColumn
        Dim NumRecs As Integer = GetDLRows(ReplyArr, FldReply.PrCount)
        Dim RowCount As Integer
        Dim RepOffset As Integer = FldReply.TotSize

        Dim NewRow As DataRow
        Dim msgLen As Integer
        Dim NetQty As Integer
        Dim tmpSeriesId As Integer
        For RowCount = 1 To NumRecs
            tmpSeriesId = GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4)
            ' IdxSeriesArr must point at this series before its PriceDenom is used for the strike
            ' below.
            IdxSeriesArr = FindSeriesArrIndex(tmpSeriesId)
            NetQty = 0
            NewRow = tmpTable.NewRow()

            ' The group id is rendered as Group plus two digits, for example Group03 for 3;
            ' btnSubToBatch_Click later cuts off the first five characters to get back 03.
            NewRow("GroupId") = "Group" & Format(GetNumber(ReplyArr, RepOffset + FldReplyDet.GroupId, 4), "00")
            NewRow("ClientType") = QueryClientType
            ' The 12-byte client code is decoded as UTF-8 and passed through GetTrimmedStr.
            NewRow("ClientCode") = GetTrimmedStr(Encoding.UTF8.GetString(ReplyArr, RepOffset + FldReplyDet.ClientCode, 12))
            NewRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4)))
            NewRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4)))
            NewRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4))
            ' Call/put and strike are filled only for product type CO; for any other product those
            ' two columns stay empty.
            If GetProductType(GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4)) = "CO" Then
                NewRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4)) = "C", "Call", "Put")
                ' The raw strike is divided by the series' price denominator and formatted with
                ' two decimals.
                NewRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, RepOffset + FldReplyDet.SeriesId, 4)) / SeriesArr(IdxSeriesArr).PriceDenom, "#0.00")
            End If
            NewRow("BuyQuantity") = GetNumber(ReplyArr, RepOffset + FldReplyDet.BuyQty, 4)
            NewRow("SellQuantity") = GetNumber(ReplyArr, RepOffset + FldReplyDet.SellQty, 4)
            NewRow("SeriesId") = tmpSeriesId

            ' Net is buy minus sell: buy 100 and sell 40 give 60, while buy 40 and sell 100 give
            ' -60. Rows with a net of 0 are decoded but never added, so every row in tmpTable has
            ' a non-zero net, which btnSubToBatch_Click relies on to choose a side.
            NetQty = Val(NewRow("BuyQuantity")) - Val(NewRow("SellQuantity"))
            NewRow("NetQuantity") = NetQty
            ' Each decoded row starts with ReplyCode 1 and an empty status.
            NewRow("ReplyCode") = 1
            NewRow("Status") = ""
            If NetQty <> 0 Then
                tmpTable.Rows.Add(NewRow)
            End If
            ' Steps past this record; at a packet boundary the jump below overrides it.
            RepOffset += FldReplyDet.TotSize
            If RowCount Mod FldReply.PacketRepCount = 0 Then
                ' RowCount is a multiple of 15 here, so the division is exact.
                RepOffset = (RowCount / FldReply.PacketRepCount) * Init.RepPacketSize + FldReply.TotSize

            End If
        Next RowCount
    End Sub
    ''' <summary>
    ''' Ends the current query wait when a 1605 message arrives whose bytes 24 to 27 hold
    ''' PacketReplyId. Fetch is called for every arriving message, whatever its type.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim MsgType As String = ""
        Dim ReplyArr() As Byte = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(ReplyArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub
    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        ' The rows of an earlier query are cleared, and each of the three queries appends to
        ' tmpTable. QueryClientType is the ClientType stamped on the rows each query adds.
        tmpTable.Rows.Clear()
        QueryClientType = "N"
        Dim subClientCode As String = "ALL"
        Dim subGroupId As String = Init.GroupId.ToString
        Dim subClientType As String = "N"
        btnQuery.Enabled = False
        Dim SendArr() As Byte = GetSendArr(PacketRequestId)
        Dim tempSendArr() As Byte

        Dim RetVal As Integer
        Dim cRcvArr() As Byte

        ' For ALL, the group field is four 0xFF bytes. Otherwise the number after the letter p is
        ' taken, or the whole string if there is no p. Example: Group03 gives IndexOf = 4, Mid
        ' from 6 = 03, Val = 3, while a plain 3 gives IndexOf = -1, Mid from 1 = 3.
        If subGroupId = "ALL" Then
            tempSendArr = GetInt2ByteArr(0)
            tempSendArr(0) = &HFF
            tempSendArr(1) = &HFF
            tempSendArr(2) = &HFF
            tempSendArr(3) = &HFF
            Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 0, 4)
        Else
            tempSendArr = GetInt2ByteArr(Val(Mid(subGroupId, subGroupId.IndexOf("p") + 2)))
            Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 0, 4)
        End If
        ' The client type goes as one ASCII byte right after the 4-byte group.
        SendArr(cSendArrOffset + 4) = Asc(Trim(subClientType))

        tempSendArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)
        ' The member code starts at offset 5 and takes as many bytes as it has characters; the
        ' client code follows at 12.
        Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 5, Init.MemberCd.Length)
        ' The client code is right-padded with NUL bytes to exactly 12 bytes, for example ALL
        ' followed by nine NULs. It must be at most 12 characters long, since Space rejects a
        ' negative count.
        tempSendArr = System.Text.Encoding.UTF8.GetBytes(Trim(subClientCode) & Space(12 - Trim(subClientCode).Length).Replace(" ", Chr(0)))
        Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 12, 12)

        ' A Button in Me.Tag marks the mailbox as empty: the loop below treats Tag turning into a
        ' byte array as a reply chunk. Init.SocketRcvArr is emptied so that afterwards only this
        ' query's bytes are read from it.
        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        RetVal = Init.NIML_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        ' DispatchMsg returns the number of bytes it sent. Anything less than the full length is
        ' reported as a transmission error, and nothing is waited for.
        If RetVal = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            ' Timer1 works as an inactivity timeout. It is stopped while a chunk is copied and
            ' started again afterwards, so Timer1_Tick ends the wait only when no chunk arrives
            ' for a whole interval.
            Timer1.Start()
            ExitFlag = False
            FirstFlag = False
            Do While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    Timer1.Stop()
                    tempSendArr = Me.Tag
                    Me.Tag = New Button
                    If Not FirstFlag Then
                        ' The first chunk sizes the buffer to itself. Later chunks grow the buffer
                        ' and are copied to its end, so chunks of 500 and 300 bytes give an
                        ' 800-byte buffer with the second chunk starting at 500.
                        ReDim Preserve cRcvArr(tempSendArr.GetLength(0) - 1)
                        Array.Copy(tempSendArr, 0, cRcvArr, 0, tempSendArr.GetLength(0))
                    Else
                        ReDim Preserve cRcvArr(cRcvArr.GetLength(0) + tempSendArr.GetLength(0) - 1)
                        Array.Copy(tempSendArr, 0, cRcvArr, cRcvArr.GetLength(0) - tempSendArr.GetLength(0), tempSendArr.GetLength(0))
                    End If

                    FirstFlag = True
                    ' 72 equals FldReply.TotSize, so the wait also ends when the accumulated reply
                    ' is exactly one header long.
                    If cRcvArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                    Timer1.Start()
                End If
                Application.DoEvents()
            Loop
            Timer1.Stop()
            ' The data decoded below comes from Init.SocketRcvArr, not from the cRcvArr assembled
            ' above. An empty array is reported as processed rather than as an error.
            cRcvArr = Init.SocketRcvArr
            FirstFlag = IIf(cRcvArr.Length = 0, False, True)
            ' The reply registration is removed after every wait, whether or not data arrived,
            ' before the next query dispatches with the same reply id.
            Init.NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If FirstFlag Then
                ' Rows are added only when UpdateFBStatus rates the reply as a success.
                If UpdateFBStatus(lblReplyImage, lblReplyText, cRcvArr) = eFBStatus.eFBStatus_Success Then
                    FirstFlag = True
                    FillGridData(cRcvArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        '################################################################
        'OWN
        '################################################################
        QueryClientType = "O"
        ' The same steps as the first query, with client code own and group 1; GetSendArr provides
        ' a fresh request array.
        subClientCode = "own"
        ' subGroupId becomes the string 1, which the parse below turns into group 1.
        subGroupId = 1
        subClientType = "O"
        btnQuery.Enabled = False
        SendArr = GetSendArr(PacketRequestId)
        If subGroupId = "ALL" Then
            tempSendArr = GetInt2ByteArr(0)
            tempSendArr(0) = &HFF
            tempSendArr(1) = &HFF
            tempSendArr(2) = &HFF
            tempSendArr(3) = &HFF
            Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 0, 4)
        Else
            tempSendArr = GetInt2ByteArr(Val(Mid(subGroupId, subGroupId.IndexOf("p") + 2)))
            Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 0, 4)
        End If
        SendArr(cSendArrOffset + 4) = Asc(Trim(subClientType))

        tempSendArr = System.Text.Encoding.UTF8.GetBytes(Init.MemberCd)
        Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 5, Init.MemberCd.Length)
        tempSendArr = System.Text.Encoding.UTF8.GetBytes(Trim(subClientCode) & Space(12 - Trim(subClientCode).Length).Replace(" ", Chr(0)))
        Array.Copy(tempSendArr, 0, SendArr, cSendArrOffset + 12, 12)

        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        RetVal = Init.NIML_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        If RetVal = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            Timer1.Start()
            ExitFlag = False
            FirstFlag = False
            Do While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    Timer1.Stop()
                    tempSendArr = Me.Tag
                    Me.Tag = New Button
                    If Not FirstFlag Then
                        ReDim Preserve cRcvArr(tempSendArr.GetLength(0) - 1)
                        Array.Copy(tempSendArr, 0, cRcvArr, 0, tempSendArr.GetLength(0))
                    Else
                        ReDim Preserve cRcvArr(cRcvArr.GetLength(0) + tempSendArr.GetLength(0) - 1)
                        Array.Copy(tempSendArr, 0, cRcvArr, cRcvArr.GetLength(0) - tempSendArr.GetLength(0), tempSendArr.GetLength(0))
                    End If

                    FirstFlag = True
                    If cRcvArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                    Timer1.Start()
                End If
                Application.DoEvents()
            Loop
            Timer1.Stop()
            cRcvArr = Init.SocketRcvArr
            FirstFlag = IIf(cRcvArr.Length = 0, False, True)
            Init.NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If FirstFlag Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, cRcvArr) = eFBStatus.eFBStatus_Success Then
                    FirstFlag = True
                    FillGridData(cRcvArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        '################################################################
        'INSTITUTIONAL
        '################################################################
        QueryClientType = "I"
        subClientCode = "ALL"
        ' Init.GroupId is converted to its string form for the ALL test and the parse below.
        subGroupId = Init.GroupId
        subClientType = "I"
        btnQuery.Enabled = False
        ' This query does not call GetSendArr. It writes 25, the request id and 5000 as 4-byte
        ' integers into bytes 0 to 11 of the array left by the second query, then puts the group
        ' at 12, the type at 16 and the client code at 17 to 28. It writes no member code.
        tempSendArr = GetInt2ByteArr(25)
        Array.Copy(tempSendArr, 0, SendArr, 0, 4)
        tempSendArr = GetInt2ByteArr(PacketRequestId)
        Array.Copy(tempSendArr, 0, SendArr, 4, 4)
        tempSendArr = GetInt2ByteArr(5000)
        Array.Copy(tempSendArr, 0, SendArr, 8, 4)
        If subGroupId = "ALL" Then
            tempSendArr = GetInt2ByteArr(0)
            tempSendArr(0) = &HFF
            tempSendArr(1) = &HFF
            tempSendArr(2) = &HFF
            tempSendArr(3) = &HFF
            Array.Copy(tempSendArr, 0, SendArr, 12, 4)
        Else
            tempSendArr = GetInt2ByteArr(Val(Mid(subGroupId, subGroupId.IndexOf("p") + 2)))
            Array.Copy(tempSendArr, 0, SendArr, 12, 4)
        End If
        SendArr(16) = Asc(Trim(subClientType))

        tempSendArr = System.Text.Encoding.UTF8.GetBytes(Trim(subClientCode) & Space(12 - Trim(subClientCode).Length).Replace(" ", Chr(0)))
        Array.Copy(tempSendArr, 0, SendArr, 17, 12)

        Me.Tag = New Button
        Init.SocketRcvArr = New Byte() {}
        RetVal = Init.NIML_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        If RetVal = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Clientwise Position Query Sent, Waiting for Reply !")
            Timer1.Start()
            ExitFlag = False
            FirstFlag = False
            Do While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    Timer1.Stop()
                    tempSendArr = Me.Tag
                    Me.Tag = New Button
                    If Not FirstFlag Then
                        ReDim Preserve cRcvArr(tempSendArr.GetLength(0) - 1)
                        Array.Copy(tempSendArr, 0, cRcvArr, 0, tempSendArr.GetLength(0))
                    Else
                        ReDim Preserve cRcvArr(cRcvArr.GetLength(0) + tempSendArr.GetLength(0) - 1)
                        Array.Copy(tempSendArr, 0, cRcvArr, cRcvArr.GetLength(0) - tempSendArr.GetLength(0), tempSendArr.GetLength(0))
                    End If

                    FirstFlag = True
                    If cRcvArr.GetLength(0) = 72 Then
                        ExitFlag = True
                    End If
                    Timer1.Start()
                End If
                Application.DoEvents()
            Loop
            Timer1.Stop()
            cRcvArr = Init.SocketRcvArr
            FirstFlag = IIf(cRcvArr.Length = 0, False, True)
            Init.NIML_MsgBridge.RemoveMsgNode(PacketReplyId)
            If FirstFlag Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, cRcvArr) = eFBStatus.eFBStatus_Success Then
                    FirstFlag = False
                    FillGridData(cRcvArr)
                    ConfMainGrid()
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Clientwise Position Query Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' The rows are new, so today's saved corrections are laid over them again.
        If IO.File.Exists(tempPath) Then ReadFile(tempPath)

        ' Re-enabled only after all three queries and the batch-file overlay have finished.
        btnQuery.Enabled = True
    End Sub

    ''' <summary>
    ''' Shared handler for the mark and export menu items. It builds a list with one row for each of
    ''' tmpTable's 18 columns, in the same order, and passes the clicked item, that list and
    ''' tmpTable to SetExportFlagTrue before showing the export form.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim tmpfrmExport As New frmExport
        Dim tmpDataColumn As New DataColumn
        Dim ExportTable As New DataTable
        Dim tmpDataRow As DataRow
        Dim i As Integer
        tmpDataColumn = New DataColumn
        With tmpDataColumn
            ' The blank-named first column has no declared type; the other export routines set
            ' column 0 to True for each row, so it serves as the tick column.
            .ColumnName = " "
        End With
        ExportTable.Columns.Add(tmpDataColumn)
        tmpDataColumn = New DataColumn
        With tmpDataColumn
            .ColumnName = "ColName"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 50
        End With
        ExportTable.Columns.Add(tmpDataColumn)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Group Id"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Client Type"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "ClientCode"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Product Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Underlying Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Maturity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Call/Put"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Strike Price"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Buy Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Sell Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Net Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "New Clnt Type"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "New Client Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Price"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "SeriesId"
        ExportTable.Rows.Add(tmpDataRow)

        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Status"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Reply Code"
        ExportTable.Rows.Add(tmpDataRow)
        SetExportFlagTrue(sender, FormName, ExportTable, tmpTable)
        frmExport.ShowDialog()
    End Sub
    ''' <summary>
    ''' Prepares the export form for Excel with headers: a list of ten column names, all of them
    ''' ticked, tmpTable as the data, and only ExcelWithHDFlag set among the format flags.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tmpfrmExport As New frmExport
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
        Dim tmpDataColumn As New DataColumn
        Dim ExportTable As New DataTable
        Dim tmpDataRow As DataRow
        Dim i As Integer
        tmpDataColumn = New DataColumn
        With tmpDataColumn
            .ColumnName = " "
        End With
        ExportTable.Columns.Add(tmpDataColumn)
        tmpDataColumn = New DataColumn
        With tmpDataColumn
            .ColumnName = "ColName"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 50
        End With
        ExportTable.Columns.Add(tmpDataColumn)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Group Id"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Client Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Product Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Underlying Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Maturity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Call/Put"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Strike Price"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Buy Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Sell Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Net Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExportTable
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
    ''' The same preparation as MnuExpToxlswithHD_Click, but with only XMLFlag set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tmpfrmExport As New frmExport
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."
        Dim tmpDataColumn As New DataColumn
        Dim ExportTable As New DataTable
        Dim tmpDataRow As DataRow
        Dim i As Integer
        tmpDataColumn = New DataColumn
        With tmpDataColumn
            .ColumnName = " "
        End With
        ExportTable.Columns.Add(tmpDataColumn)
        tmpDataColumn = New DataColumn
        With tmpDataColumn
            .ColumnName = "ColName"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 50
        End With
        ExportTable.Columns.Add(tmpDataColumn)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Group Id"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Client Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Product Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Underlying Code"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Maturity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Call/Put"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Strike Price"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Buy Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Sell Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        tmpDataRow = ExportTable.NewRow()
        tmpDataRow("ColName") = "Net Quantity"
        ExportTable.Rows.Add(tmpDataRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExportTable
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
    ''' <summary>
    ''' Ctrl+F (key code 70 is Keys.F) opens the grid's search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = 70 Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

    End Sub
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    ''' <summary>
    ''' The link text doubles as the state: Apply Filter means filtering is currently off.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub
    ''' <summary>
    ''' Keystrokes in the client-code combo go through the incremental search in FindItemHelpString.
    ''' </summary>
    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbClientCode.KeyPress
        FindItemHelpString(sender, e)
    End Sub
    ''' <summary>
    ''' Fires only if no reply chunk has restarted the timer within its interval; it ends the wait
    ''' in btnQuery_Click.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ExitFlag = True
    End Sub
    ''' <summary>
    ''' A two-state button. In Modify state it loads the active row into the edit controls and
    ''' disables MainGrid, so the selection cannot move. In Accept state it validates the entry and,
    ''' if it is valid, writes the new client type, client code, quantity and price into that row
    ''' and returns to Modify state. Nothing reaches the batch file here; SaveFlag records that
    ''' edits are pending until btnSubToBatch_Click runs.
    ''' </summary>
    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        Dim tmpErrClientCode As String
        If btnModify.Text = "&Modify" Then
            If MainGrid.Sheets(0).RowCount = 0 Then
                Exit Sub
            End If
            btnModify.Text = "&Accept"
            btnClear.Text = "&Cancel"
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "")
            txtQty.Text = 0
            txtPrice.Text = 0

            cmbClientType.Enabled = True
            txtQty.Enabled = True
            MainGrid.Enabled = False
            With MainGrid.Sheets(0)
                ' Captured here because Accept writes to this row.
                ModiRowIndex = .ActiveRowIndex
                ' The type is forced to index 1, and the LostFocus handler is called directly to
                ' show and fill the client-code combo before the type box is disabled. With index
                ' 1, the Else branch below fills the combo text.
                cmbClientType.SelectedIndex = 1
                cmbClientType_LostFocus(Nothing, Nothing)
                cmbClientType.Enabled = False
                cmbClientCode.Enabled = True
                If cmbClientType.SelectedIndex = 0 Then
                    ' Column 12 is NewClientCode, 10 is NetQuantity, 13 is Quantity and 15 is
                    ' seriesId, so an earlier edit of the row is loaded back for changing.
                    txtClientCode.Text = .Cells(.ActiveRowIndex, 12).Text
                Else
                    cmbClientCode.Text = .Cells(.ActiveRowIndex, 12).Text
                End If
                tNetQty = Math.Abs(Val(.Cells(.ActiveRowIndex, 10).Text))
                txtQty.Text = .Cells(.ActiveRowIndex, 13).Text
                Dim tmpSeriesIndex As Integer
                Dim tmpClosePrice As Integer
                ' If the series is not found, tmpClosePrice stays 0 and the price shown is 0,
                ' which Accept then refuses. A close price of 2550 shows as 25.5.
                tmpSeriesIndex = FindSeriesId(.Cells(.ActiveRowIndex, 15).Value)
                If Not tmpSeriesIndex < 0 Then
                    tmpClosePrice = MWArr(tmpSeriesIndex).ClosePrice
                End If
                txtPrice.Text = tmpClosePrice / 100
            End With

        ElseIf btnModify.Text = "&Accept" Then
            ' Set before validation, so even a refused entry marks the form as having pending
            ' edits.
            SaveFlag = False
            If cmbClientType.SelectedIndex = 0 Then
                tmpErrClientCode = txtClientCode.Text
            Else
                tmpErrClientCode = cmbClientCode.Text
            End If
            ' The checks run in order and stop at the first failure: empty code, same code as the
            ' row's original client, negative quantity, zero quantity, quantity above tNetQty, and
            ' zero price. With a net of -50, quantities 1 to 50 pass.
            If Trim(tmpErrClientCode) = "" Then
                MsgBox("Please Enter Client Code")
                If cmbClientType.SelectedIndex = 0 Then
                    txtClientCode.Focus()
                Else
                    cmbClientCode.Focus()
                End If
            ElseIf tmpErrClientCode.Equals(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.ClientCode).Text) Then
                ' The new client must differ from the row's original client, since the two become
                ' the buy and sell sides of one line.
                MsgBox("Buy & Sell Client Codes cannot be same !", MsgBoxStyle.Critical)
                If cmbClientType.SelectedIndex = 0 Then
                    txtClientCode.Focus()
                Else
                    cmbClientCode.Focus()
                End If
            ElseIf Val(txtQty.Text) < 0 Then
                MsgBox("Quantity cannot be Negative.")
                txtQty.Focus()
            ElseIf Val(txtQty.Text) = 0 Then
                MsgBox("Quantity cannot be zero.")
                txtQty.Focus()
            ElseIf Val(txtQty.Text) > tNetQty Then
                MsgBox("Quantity cannot be more than Net Quantity.")
                txtQty.Focus()
            ElseIf Val(txtPrice.Text) = 0 Then
                MsgBox("Price cannot be zero.")
                txtPrice.Focus()
            Else
                btnModify.Text = "&Modify"
                btnClear.Text = "&Clear"
                cmbClientType.Enabled = False
                txtClientCode.Enabled = False
                cmbClientCode.Enabled = False
                txtQty.Enabled = False
                txtPrice.Enabled = False
                MainGrid.Enabled = True
                With MainGrid.Sheets(0)
                    ' Only the first character of the type text is stored, the one-character form
                    ' used by the batch file and the submit messages.
                    .Cells(ModiRowIndex, cMainGrid.NewClientType).Text = Microsoft.VisualBasic.Left(cmbClientType.Text, 1)
                    If cmbClientType.SelectedIndex = 0 Then
                        .Cells(ModiRowIndex, cMainGrid.NewClientCode).Text = txtClientCode.Text
                    Else
                        .Cells(ModiRowIndex, cMainGrid.NewClientCode).Text = cmbClientCode.Text
                    End If
                    .Cells(ModiRowIndex, cMainGrid.Quantity).Text = txtQty.Text
                    .Cells(ModiRowIndex, cMainGrid.Price).Text = txtPrice.Text
                End With
                MainGrid.Sheets(0).SetActiveCell(ModiRowIndex, cMainGrid.NewClientType)
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Request Accepted !")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Also called directly from btnModify_Click. Index 0 switches to free-text entry, and index 1
    ''' switches to the combo filled from InstClientArr. Any other index leaves the visible control
    ''' unchanged but still empties the combo.
    ''' </summary>
    Private Sub cmbClientType_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientType.LostFocus
        If cmbClientType.SelectedIndex = 0 Then
            txtClientCode.Enabled = True
            txtClientCode.Visible = True
            cmbClientCode.Enabled = False
            cmbClientCode.Visible = False
            txtClientCode.Focus()
        ElseIf cmbClientType.SelectedIndex = 1 Then
            txtClientCode.Enabled = False
            txtClientCode.Visible = False
            cmbClientCode.Enabled = True
            cmbClientCode.Visible = True
            cmbClientCode.Focus()
        End If
        If cmbClientType.SelectedIndex = 1 Then
            cmbClientCode.Items.Clear()
            ' Takes elements 1 through length minus 3, so element 0 and the last two elements are
            ' not listed.
            For i As Integer = 1 To InstClientArr.GetLength(0) - 3
                cmbClientCode.Items.Add(InstClientArr(i).ClientCode)
            Next
        Else
            cmbClientCode.Items.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Rewrites today's batch file from scratch with every tmpTable row that has a new client code,
    ''' then reloads SubmitGrid from it, so rows whose edit was cleared drop out of the file. Each
    ''' line reads SeriesId|Quantity|Price|buy code|buy type|sell code|sell type|original
    ''' code|original type|group.
    ''' </summary>
    Private Sub btnSubToBatch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubToBatch.Click
        btnSubToBatch.Enabled = False
        Dim dRow() As DataRow = tmpTable.Select()
        Dim tmpStr As String = ""
        For i As Integer = 0 To dRow.Length - 1
            ' Only rows with a new client code are written; a cleared row has an empty code and is
            ' skipped.
            If Not String.IsNullOrEmpty(dRow(i)("NewClientCode").ToString) Then
                tmpStr += dRow(i)("SeriesId").ToString & "|"
                tmpStr += dRow(i)("Quantity").ToString & "|"
                tmpStr += dRow(i)("Price").ToString & "|"
                ' A negative net makes the original client the buyer and the new client the
                ' seller, and a positive net does the reverse. The original client is repeated in
                ' fields 7 and 8 so that ReadFile can match the line back to its row. Example: net
                ' -10, client C1 type N, new client C2 type I, group Group03 gives
                ' 1234|10|25.5|C1|N|C2|I|C1|N|03.
                If dRow(i)("NetQuantity") < 0 Then
                    tmpStr += dRow(i)("ClientCode").ToString & "|"
                    tmpStr += dRow(i)("ClientType").ToString & "|"
                    tmpStr += dRow(i)("NewClientCode").ToString & "|"
                    tmpStr += dRow(i)("NewClientType").ToString & "|"
                    tmpStr += dRow(i)("ClientCode").ToString & "|"
                    tmpStr += dRow(i)("ClientType").ToString & "|"
                ElseIf dRow(i)("NetQuantity") > 0 Then
                    tmpStr += dRow(i)("NewClientCode").ToString & "|"
                    tmpStr += dRow(i)("NewClientType").ToString & "|"
                    tmpStr += dRow(i)("ClientCode").ToString & "|"
                    tmpStr += dRow(i)("ClientType").ToString & "|"
                    tmpStr += dRow(i)("ClientCode").ToString & "|"
                    tmpStr += dRow(i)("ClientType").ToString & "|"
                End If
                Dim tGrpId As String = dRow(i)("GroupId").ToString
                ' Mid from character 6 drops the five letters of Group, leaving 03 for Group03.
                tmpStr += Mid(tGrpId, 6)
                tmpStr += vbNewLine
            End If
        Next
        ' The third argument, False, overwrites the file. An empty string leaves an empty file,
        ' which FillSubmintGridData then loads as no rows.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\BatchERT_Deli_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt", tmpStr, False)
        ' The status shown depends on whether any line was written.
        If Not String.IsNullOrEmpty(tmpStr) Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Submitted to Batch Successfully !")
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "No Error Rectification to submit !")
        End If
        btnSubToBatch.Enabled = True
        ' SaveFlag is set even when nothing was written, because the file now matches the grid.
        SaveFlag = True
        GetBatchData()
    End Sub
    Private Sub frmNErrClientwisePosition_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The query lays today's batch file over its rows once they are in the grid.
        GetData()
        ' The query runs by calling its click handler directly; the status set next replaces
        ' whatever the query left.
        btnQuery_Click(btnQuery, New System.EventArgs())
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Query Processed Successfully !")
    End Sub

    ''' <summary>
    ''' Two-state, like btnModify. As Clear, it asks for confirmation, blanks the edit columns of
    ''' the active row and rewrites the batch file at once, so that row drops out. As Cancel, it
    ''' leaves edit mode without touching the row.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If btnClear.Text.Equals("&Clear") Then
            If MainGrid.Sheets(0).RowCount > 0 Then
                If MsgBox("Are you sure?" & vbNewLine & "You want to clear this data.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
                With MainGrid.Sheets(0)
                    ModiRowIndex = .ActiveRowIndex
                    ' ActiveRowIndex can be -1 when no row is active; then no row is cleared, but
                    ' the file is still rewritten below.
                    If ModiRowIndex > -1 Then
                        .Cells(ModiRowIndex, cMainGrid.NewClientType).Text = ""
                        ' Both branches blank the same column.
                        If cmbClientType.SelectedIndex = 0 Then
                            .Cells(ModiRowIndex, cMainGrid.NewClientCode).Text = ""
                        Else
                            .Cells(ModiRowIndex, cMainGrid.NewClientCode).Text = ""
                        End If
                        .Cells(ModiRowIndex, cMainGrid.Quantity).Text = ""
                        .Cells(ModiRowIndex, cMainGrid.Price).Text = ""
                    End If
                End With
                ' btnSubToBatch_Click rebuilds the file from tmpTable, which no longer holds the
                ' cleared edit, and then reloads SubmitGrid.
                btnSubToBatch_Click(Nothing, Nothing)
            End If
        Else
            ' Cancel returns the buttons and inputs to their idle state; the row keeps whatever it
            ' held before Modify.
            btnModify.Text = "&Modify"
            btnClear.Text = "&Clear"
            cmbClientType.Enabled = False
            txtClientCode.Enabled = False
            cmbClientCode.Enabled = False
            txtQty.Enabled = False
            txtPrice.Enabled = False
            MainGrid.Enabled = True


        End If
    End Sub
    ''' <summary>
    ''' Up and Down move through the list normally, so the typed prefix is discarded and the
    ''' selected text is emptied.
    ''' </summary>
    Private Sub FindCboHelp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbClientCode.KeyDown
        Dim cbo As ComboBox = CType(sender, ComboBox)
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            FindStr = ""
            cbo.SelectedText = ""
        End If
    End Sub
    ''' <summary>
    ''' Incremental search for the client-code combo. Letters, digits, punctuation and spaces are
    ''' appended to FindStr, and the first item starting with it is selected; a character that
    ''' matches nothing is dropped again. Example: with items AB1 and AC2, typing A selects AB1, C
    ''' selects AC2, and X finds nothing, so FindStr returns to AC. The matched prefix is then
    ''' highlighted through SelectionLength.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim itm As Integer
        Dim cbo As ComboBox = CType(sender, ComboBox)
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            FindStr &= e.KeyChar
            itm = cbo.FindString(FindStr)
            If itm <> -1 Then
                cbo.SelectedIndex = itm
            Else
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If
            e.Handled = True
        End If
        ' Backspace (code 8) is neither a letter, digit, punctuation nor whitespace, so only this
        ' block sees it. It removes the last character and searches again, or selects item 0 once
        ' FindStr is empty.
        If Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length <> 0 Then
                itm = cbo.FindString(FindStr)
                If itm <> -1 Then
                    cbo.SelectedIndex = itm
                End If
                e.Handled = True
            Else
                cbo.SelectedIndex = 0
                e.Handled = True
            End If
        End If
        cbo.SelectionLength = FindStr.Length
    End Sub
    ''' <summary>
    ''' Each entry into the combo starts a new search.
    ''' </summary>
    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClientCode.Enter
        FindStr = ""
    End Sub
    ''' <summary>
    ''' Only digits, upper-case letters and backspace get through; lower-case letters are rejected,
    ''' not converted.
    ''' </summary>
    Private Sub txtClientCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtClientCode.KeyPress
        If Char.IsDigit(e.KeyChar) Or Char.IsUpper(e.KeyChar) Or e.KeyChar = Chr(8) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds SubmitGrid from today's batch file. A fresh table with its columns in cSubmitGrid
    ''' order is bound, the grid is formatted, the file is loaded, and the rows are sorted on the
    ''' second column, the contract code.
    ''' </summary>
    Private Sub GetBatchData()
        tmpSubmitTable = New DataTable
        Dim tmpCol As New DataColumn
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SelFlag"
            .DataType = System.Type.GetType("System.Boolean")
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SeriesCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 20
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Quantity"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Price"
            .DataType = System.Type.GetType("System.Decimal")
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "BuyClientType"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "BuyClientCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 13
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SellClientType"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SellClientCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 13
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "Status"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 50
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "SeriesId"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "ReplyCode"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "OrgClientType"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 10
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "OrgClientCode"
            .DataType = System.Type.GetType("System.String")
            .MaxLength = 25
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        tmpCol = New DataColumn
        With tmpCol
            .ColumnName = "GroupId"
            .DataType = System.Type.GetType("System.Int32")
        End With
        tmpSubmitTable.Columns.Add(tmpCol)
        Me.SubmitGrid.Sheets(0).DataSource = tmpSubmitTable
        Me.SubmitGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ConfSubmitGrid()
        LastCol = 0
        ' Filled before sorting, so the sort applies to the loaded rows.
        FillSubmintGridData()
        Me.SubmitGrid.Sheets(0).AutoSortColumn(1)
    End Sub
    ''' <summary>
    ''' Formats SubmitGrid. Only the tick column SelFlag is unlocked. The series id, reply code,
    ''' original client and group columns are hidden, and the submit handlers still read series id
    ''' and reply code from those hidden cells.
    ''' </summary>
    Public Function ConfSubmitGrid()
        Dim tmpNumberCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpCurrencyCellType As New FarPoint.Win.Spread.CellType.CurrencyCellType
        Dim tmpCheckBoxCellType As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim tmpTextCellType As New FarPoint.Win.Spread.CellType.TextCellType
        tmpTextCellType.MaxLength = 50
        Dim im As New FarPoint.Win.Spread.InputMap
        im = SubmitGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        im = SubmitGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        With tmpCurrencyCellType
            .DecimalPlaces = 4
            .CurrencySymbol = " "
            .MaximumValue = 9999999999.9999D
        End With
        With tmpNumberCellType
            .DecimalPlaces = 0
            .MaximumValue = 999999
        End With
        With Me.SubmitGrid.Sheets(0)
            .Columns.Count = cSubmitGrid.TotCols
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cSubmitGrid.SelFlag).Text = " "
            .ColumnHeader.Cells(0, cSubmitGrid.SelFlag).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cSubmitGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.SelFlag).Width = 30
            .Columns(cSubmitGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.SeriesCode).Text = "Contract Code"
            .ColumnHeader.Cells(0, cSubmitGrid.SeriesCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.SeriesCode).Width = 200
            .Columns(cSubmitGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.Qty).Text = "Quantity"
            .ColumnHeader.Cells(0, cSubmitGrid.Qty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cSubmitGrid.Qty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.Qty).Width = 100
            .Columns(cSubmitGrid.Qty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.Qty).CellType = tmpNumberCellType

            .ColumnHeader.Cells(0, cSubmitGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cSubmitGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cSubmitGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.Price).Width = 110
            .Columns(cSubmitGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.Price).CellType = tmpCurrencyCellType

            .ColumnHeader.Cells(0, cSubmitGrid.BuyClientType).Text = "Buy Client Type"
            .ColumnHeader.Cells(0, cSubmitGrid.BuyClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.BuyClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.BuyClientType).Width = 85
            .Columns(cSubmitGrid.BuyClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.BuyClientCode).Text = "Buy Client Code"
            .ColumnHeader.Cells(0, cSubmitGrid.BuyClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.BuyClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.BuyClientCode).Width = 200
            .Columns(cSubmitGrid.BuyClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.SellClientType).Text = "Sell Client Type"
            .ColumnHeader.Cells(0, cSubmitGrid.SellClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.SellClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.SellClientType).Width = 85
            .Columns(cSubmitGrid.SellClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.SellClientCode).Text = "Sell Client Code"
            .ColumnHeader.Cells(0, cSubmitGrid.SellClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.SellClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.SellClientCode).Width = 200
            .Columns(cSubmitGrid.SellClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cSubmitGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.Status).Width = 250
            .Columns(cSubmitGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cSubmitGrid.SeriesID).Text = "Series ID"
            .ColumnHeader.Cells(0, cSubmitGrid.SeriesID).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.SeriesID).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.SeriesID).Width = 0
            .Columns(cSubmitGrid.SeriesID).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.SeriesID).Visible = False

            .ColumnHeader.Cells(0, cSubmitGrid.ReplyCode).Text = "Reply  Code"
            .ColumnHeader.Cells(0, cSubmitGrid.ReplyCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.ReplyCode).Width = 0
            .Columns(cSubmitGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.ReplyCode).Visible = False

            .ColumnHeader.Cells(0, cSubmitGrid.OrgClientType).Text = "Org Client Type"
            .ColumnHeader.Cells(0, cSubmitGrid.OrgClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.OrgClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.OrgClientType).Width = 0
            .Columns(cSubmitGrid.OrgClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.OrgClientType).Visible = False

            .ColumnHeader.Cells(0, cSubmitGrid.OrgClientCode).Text = "Org Client Code"
            .ColumnHeader.Cells(0, cSubmitGrid.OrgClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.OrgClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.OrgClientCode).Width = 0
            .Columns(cSubmitGrid.OrgClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.OrgClientCode).Visible = False

            .ColumnHeader.Cells(0, cSubmitGrid.GroupId).Text = "GroupId"
            .ColumnHeader.Cells(0, cSubmitGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cSubmitGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.GroupId).Width = 0
            .Columns(cSubmitGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cSubmitGrid.GroupId).Visible = False
        End With
        SetGridRow(SubmitGrid, 0)
        With SubmitGrid.Sheets(0)
            .Columns(cSubmitGrid.SelFlag).Locked = False
            .Columns(cSubmitGrid.SelFlag).CellType = tmpCheckBoxCellType
            .Columns(cSubmitGrid.SeriesCode).Locked = True
            .Columns(cSubmitGrid.Qty).Locked = True
            .Columns(cSubmitGrid.Price).Locked = True
            .Columns(cSubmitGrid.BuyClientType).Locked = True
            .Columns(cSubmitGrid.BuyClientCode).Locked = True
            .Columns(cSubmitGrid.SellClientType).Locked = True
            .Columns(cSubmitGrid.SellClientCode).Locked = True
            .Columns(cSubmitGrid.Status).Locked = True
            .Columns(cSubmitGrid.Status).CellType = tmpTextCellType
            .Columns(cSubmitGrid.SeriesID).Locked = True
        End With
    End Function
    ''' <summary>
    ''' Loads today's batch file, if it exists, into tmpSubmitTable with one row per line, reading
    ''' the fields in the order btnSubToBatch_Click and SaveFile write them. Each row starts
    ''' unticked with ReplyCode 1, so the submit handlers will send it. A line with fewer than ten
    ''' fields stops the load when field 9 is indexed.
    ''' </summary>
    Public Function FillSubmintGridData()
        Dim NewRow As DataRow
        Dim fpath As String = Init.PathStr & "\BatchERT_Deli_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
        Dim tmpLineText As String
        Dim tmpLineTextArr() As String
        Dim tmpLineArr As New ArrayList
        Dim tmpLineNo As Integer = 0
        Dim tmpRowCount As Integer
        Dim tmpCount As Integer
        If IO.File.Exists(fpath) Then
            Dim tmpStreamReader As New StreamReader(fpath)
            tmpLineText = tmpStreamReader.ReadLine
            While Not tmpLineText Is Nothing
                tmpLineArr.Add(tmpLineText)
                tmpLineText = tmpStreamReader.ReadLine
                tmpLineNo += 1
            End While
            tmpRowCount = tmpLineNo
            ' The sheet's row count is set from the line count before the table is cleared and
            ' refilled.
            Me.SubmitGrid.Sheets(0).Rows.Count = tmpRowCount
            Me.tmpSubmitTable.Rows.Clear()
            For tmpCount = 0 To tmpLineArr.Count - 1
                tmpLineText = tmpLineArr(tmpCount).ToString
                tmpLineTextArr = tmpLineText.Split("|")
                NewRow = tmpSubmitTable.NewRow()
                NewRow("SelFlag") = False
                ' Field 0, the series id, is shown as its series code and is also kept as-is in
                ' SeriesId for the requests.
                NewRow("SeriesCode") = GetSeriesCode(Val(tmpLineTextArr(0).ToString))
                NewRow("Quantity") = tmpLineTextArr(1).ToString
                NewRow("Price") = tmpLineTextArr(2).ToString
                NewRow("BuyClientCode") = tmpLineTextArr(3).ToString
                NewRow("BuyClientType") = tmpLineTextArr(4).ToString
                NewRow("SellClientCode") = tmpLineTextArr(5).ToString
                NewRow("SellClientType") = tmpLineTextArr(6).ToString
                NewRow("OrgClientCode") = tmpLineTextArr(7).ToString
                NewRow("OrgClientType") = tmpLineTextArr(8).ToString
                NewRow("GroupId") = tmpLineTextArr(9).ToString
                NewRow("ReplyCode") = 1
                NewRow("Status") = ""
                NewRow("SeriesId") = tmpLineTextArr(0).ToString
                tmpSubmitTable.Rows.Add(NewRow)
            Next
            Me.ConfSubmitGrid()
            tmpStreamReader.Close()
        End If
    End Function

    ''' <summary>
    ''' Sends every visible row whose ReplyCode is non-zero as request 1225, one at a time, waiting
    ''' for each reply before the next. The body holds series id at 0, quantity at 4, price × 100 at
    ''' 8, buy client code at 12 and sell client code at 24 (12 bytes each, NUL-padded), buy type at
    ''' 36 and sell type at 37, then fixed bytes. If any reply succeeds, SaveFile rewrites the batch
    ''' file.
    ''' </summary>
    Private Sub BtnSubmitAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubmitAll.Click
        Dim tmpSendArr() As Byte
        Dim tmpByteArr() As Byte
        Dim i As Integer
        Dim tmpRetVal As Integer
        Dim tmpRcvArr() As Byte
        Dim tmpPrice As Integer

        Dim tmpReplySuccess As Boolean = False
        With SubmitGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                ' A row whose reply set ReplyCode to 0 is skipped, and so is any row SaveFile has
                ' hidden.
                If (.Cells(i, cSubmitGrid.ReplyCode).Value <> 0) And .Rows(i).Visible = True Then
                    tmpSendArr = GetSendArr(1225)
                    tmpByteArr = GetInt2ByteArr(.Cells(i, cSubmitGrid.SeriesID).Value)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 0, 4)
                    tmpByteArr = GetInt2ByteArr(.Cells(i, cSubmitGrid.Qty).Value)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 4, 4)
                    ' The price is scaled to an integer count of hundredths, so 25.5 becomes 2550,
                    ' the reverse of the /100 used when the close price is first shown.
                    tmpPrice = .Cells(i, cSubmitGrid.Price).Value * 100
                    tmpByteArr = GetInt2ByteArr(tmpPrice)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 8, 4)
                    'AccountType
                    tmpSendArr(cSendArrOffset + 36) = Asc(Mid(.Cells(i, cSubmitGrid.BuyClientType).Text, 1, 1))
                    ' PadRight(12) followed by swapping spaces for NUL gives exactly 12 bytes for
                    ' a code of up to 12 single-byte characters; any space inside the code also
                    ' becomes NUL.
                    tmpByteArr = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cSubmitGrid.BuyClientCode).Text.PadRight(12).Replace(" ", Chr(0)))
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 12, 12)
                    tmpSendArr(cSendArrOffset + 37) = Asc(Mid(.Cells(i, cSubmitGrid.SellClientType).Text, 1, 1))
                    tmpByteArr = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cSubmitGrid.SellClientCode).Text.PadRight(12).Replace(" ", Chr(0)))
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 24, 12)
                    ' Bytes 38 to 45 hold the same fixed values for every row: n, n, a space,
                    ' 99999 as a 4-byte integer, and E.
                    tmpSendArr(cSendArrOffset + 38) = Asc("n")
                    tmpSendArr(cSendArrOffset + 39) = Asc("n")
                    tmpSendArr(cSendArrOffset + 40) = Asc(" ")
                    tmpByteArr = GetInt2ByteArr(99999)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 41, 4)
                    tmpSendArr(cSendArrOffset + 45) = Asc("E")

                    ' Both the request and its reply are appended to Start.PostUMSFetchArr.
                    Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))
                    Me.Tag = New Button
                    tmpRetVal = Init.NIML_MsgBridge.DispatchMsg(tmpSendArr, 1225, 1325, Me, True, True)
                    If tmpRetVal = tmpSendArr.Length Then
                        BtnSubmitAll.Enabled = False
                        btnSubmit.Enabled = False
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        ' The wait lasts until a byte array is placed in Me.Tag, or until the
                        ' form closes.
                        Do While Not (Me.Tag.GetType.IsArray) And Not FormClosingFlag    ' make sure tag has been set otherwise looping will happen 
                            Application.DoEvents()
                        Loop
                        ' On close, the pending reply registration is removed and the loop stops;
                        ' any successes before it are still saved below.
                        If FormClosingFlag Then
                            Init.NIML_MsgBridge.RemoveMsgNode(1325)
                            Exit For
                        End If
                        tmpRcvArr = Me.Tag
                        ' Tag is cleared once the reply has been taken; the next row puts a new
                        ' Button there before dispatching.
                        Me.Tag = Nothing
                        Start.PostUMSFetchArr.CQ_Append(tmpRcvArr, tmpRcvArr.GetLength(0))
                        BtnSubmitAll.Enabled = True
                        btnSubmit.Enabled = True
                        If UpdateFBStatus(lblReplyImage, lblReplyText, tmpRcvArr) = eFBStatus.eFBStatus_Success Then
                            ' Bytes 8 to 11 are FldReply.RepCode. This value replaces the row's
                            ' ReplyCode, and SaveFile drops and hides rows where it is 0. The
                            ' status text is taken from the 40-byte RepText whatever the outcome.
                            .Cells(i, cSubmitGrid.ReplyCode).Text = GetNumber(tmpRcvArr, 8, 4)
                            tmpReplySuccess = True
                        End If
                        .Cells(i, cSubmitGrid.Status).Text = GetTrimmedStr(Encoding.UTF8.GetString(tmpRcvArr, FldReply.RepText, 40))
                    Else
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If

                End If
            Next
        End With
        ' The file is rewritten only if at least one reply succeeded, so a run of failures leaves
        ' it as it was.
        If tmpReplySuccess Then
            SaveFile()
        End If
    End Sub
    ''' <summary>
    ''' Rewrites today's batch file from tmpSubmitTable, keeping only rows whose ReplyCode is
    ''' non-zero, in the same ten-field layout FillSubmintGridData reads. It also hides the grid
    ''' rows whose ReplyCode is 0. The file is overwritten even when no row remains.
    ''' </summary>
    Public Function SaveFile()
        Dim tmpCount As Integer
        Dim tmpDRSubmitTable() As DataRow = tmpSubmitTable.Select()
        Dim tmpStr As String = ""
        For tmpCount = 0 To tmpDRSubmitTable.Length - 1
            ' A row whose reply set ReplyCode to 0 is left out; rows never sent keep the 1 they
            ' were loaded with, so they stay in the file.
            If Not tmpDRSubmitTable(tmpCount)("ReplyCode") = 0 Then
                tmpStr += tmpDRSubmitTable(tmpCount)("SeriesId").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("Quantity").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("Price").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("BuyClientCode").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("BuyClientType").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("SellClientCode").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("SellClientType").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("OrgClientCode").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("OrgClientType").ToString & "|"
                tmpStr += tmpDRSubmitTable(tmpCount)("GroupId").ToString
                tmpStr += vbNewLine
            End If

        Next
        With SubmitGrid.Sheets(0)
            For i As Integer = 0 To .RowCount - 1
                ' Rows are hidden rather than removed, and both submit handlers skip hidden rows.
                If Val(.Cells(i, cSubmitGrid.ReplyCode).Text) = 0 Then
                    .Rows(i).Visible = False
                End If
            Next
        End With
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\BatchERT_Deli_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt", tmpStr, False)
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Submitted to Batch Successfully !")
    End Function

    ''' <summary>
    ''' The same request, wait and save steps as BtnSubmitAll_Click, limited to ticked rows.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim tmpSendArr() As Byte
        Dim tmpByteArr() As Byte
        Dim i As Integer
        Dim tmpRetVal As Integer
        Dim tmpRcvArr() As Byte
        Dim tmpPrice As Integer

        Dim tmpReplySuccess As Boolean = False
        With SubmitGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                ' A row is sent only if it is ticked, still pending (ReplyCode non-zero) and
                ' visible.
                If (.Cells(i, cSubmitGrid.SelFlag).Value = True) And (.Cells(i, cSubmitGrid.ReplyCode).Value <> 0) And .Rows(i).Visible = True Then
                    tmpSendArr = GetSendArr(1225)
                    tmpByteArr = GetInt2ByteArr(.Cells(i, cSubmitGrid.SeriesID).Value)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 0, 4)
                    tmpByteArr = GetInt2ByteArr(.Cells(i, cSubmitGrid.Qty).Value)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 4, 4)
                    tmpPrice = .Cells(i, cSubmitGrid.Price).Value * 100
                    tmpByteArr = GetInt2ByteArr(tmpPrice)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 8, 4)
                    'AccountType
                    tmpSendArr(cSendArrOffset + 36) = Asc(Mid(.Cells(i, cSubmitGrid.BuyClientType).Text, 1, 1))
                    tmpByteArr = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cSubmitGrid.BuyClientCode).Text.PadRight(12).Replace(" ", Chr(0)))
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 12, 12)
                    tmpSendArr(cSendArrOffset + 37) = Asc(Mid(.Cells(i, cSubmitGrid.SellClientType).Text, 1, 1))
                    tmpByteArr = System.Text.Encoding.UTF8.GetBytes(.Cells(i, cSubmitGrid.SellClientCode).Text.PadRight(12).Replace(" ", Chr(0)))
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 24, 12)
                    tmpSendArr(cSendArrOffset + 38) = Asc("n")
                    tmpSendArr(cSendArrOffset + 39) = Asc("n")
                    tmpSendArr(cSendArrOffset + 40) = Asc(" ")
                    tmpByteArr = GetInt2ByteArr(99999)
                    Array.Copy(tmpByteArr, 0, tmpSendArr, cSendArrOffset + 41, 4)
                    tmpSendArr(cSendArrOffset + 45) = Asc("E")

                    Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))
                    Me.Tag = New Button
                    tmpRetVal = Init.NIML_MsgBridge.DispatchMsg(tmpSendArr, 1225, 1325, Me, True, True)
                    If tmpRetVal = tmpSendArr.Length Then
                        BtnSubmitAll.Enabled = False
                        btnSubmit.Enabled = False
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        Do While Not (Me.Tag.GetType.IsArray) And Not FormClosingFlag    ' make sure tag has been set otherwise looping will happen 
                            Application.DoEvents()
                        Loop
                        If FormClosingFlag Then
                            Init.NIML_MsgBridge.RemoveMsgNode(1325)
                            Exit For
                        End If
                        tmpRcvArr = Me.Tag
                        Me.Tag = Nothing
                        Start.PostUMSFetchArr.CQ_Append(tmpRcvArr, tmpRcvArr.GetLength(0))
                        BtnSubmitAll.Enabled = True
                        btnSubmit.Enabled = True
                        If UpdateFBStatus(lblReplyImage, lblReplyText, tmpRcvArr) = eFBStatus.eFBStatus_Success Then
                            .Cells(i, cSubmitGrid.ReplyCode).Text = GetNumber(tmpRcvArr, 8, 4)
                            tmpReplySuccess = True
                        End If
                        .Cells(i, cSubmitGrid.Status).Text = GetTrimmedStr(Encoding.UTF8.GetString(tmpRcvArr, FldReply.RepText, 40))
                    Else
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If

                End If
            Next
        End With
        If tmpReplySuccess Then
            SaveFile()
        End If
    End Sub

    ''' <summary>
    ''' ConfMainGrid runs again after the grouping link is handled, so the column formats and locks
    ''' are applied once more.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ' Applies the policy chosen in the combo to MainGrid.
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the shared clsCustColor theme to labels, links, inputs, action buttons and both
    ''' grids; it always returns True.
    ''' </summary>
    Function SetColor() As Boolean

        ''UPDATE FORM'S ALL CONTROLS COLOR''
        'HEADER
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor
        '==================================================
        'GROUPING FORECOLOR AND BACKCOLOR
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor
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

        Panel4.BackColor = clsCustColor.RegularPanel_BackColor


        'SELECT PANEL 
        Label20.ForeColor = clsCustColor.Label_Heading_ForeColor
        Label20.BackColor = clsCustColor.Label_Heading_BackColor
        cmbClientType.ForeColor = clsCustColor.cmbBox_foreColor
        cmbClientType.BackColor = clsCustColor.cmbBox_BackColor

        Label1.ForeColor = clsCustColor.Label_Heading_ForeColor
        Label1.BackColor = clsCustColor.Label_Heading_BackColor
        cmbClientCode.ForeColor = clsCustColor.cmbBox_foreColor
        cmbClientCode.BackColor = clsCustColor.cmbBox_BackColor
        txtClientCode.ForeColor = clsCustColor.Text_ForeColor
        txtClientCode.BackColor = clsCustColor.Text_BackColor

        Label3.ForeColor = clsCustColor.Label_Heading_ForeColor
        Label3.BackColor = clsCustColor.Label_Heading_BackColor
        txtQty.ForeColor = clsCustColor.Text_ForeColor
        txtQty.BackColor = clsCustColor.Text_BackColor

        Label2.ForeColor = clsCustColor.Label_Heading_ForeColor
        Label2.BackColor = clsCustColor.Label_Heading_BackColor
        txtPrice.ForeColor = clsCustColor.Text_ForeColor
        txtPrice.BackColor = clsCustColor.Text_BackColor

        'ACTION PANEL COLOR
        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        btnModify.ForeColor = clsCustColor.ActionButton_ForeColor
        btnModify.BackColor = clsCustColor.ActionButton_BackColor

        btnClear.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClear.BackColor = clsCustColor.ActionButton_BackColor

        btnSubToBatch.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSubToBatch.BackColor = clsCustColor.ActionButton_BackColor

        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        btnSubmit.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSubmit.BackColor = clsCustColor.ActionButton_BackColor

        BtnSubmitAll.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnSubmitAll.BackColor = clsCustColor.ActionButton_BackColor

        btnQuery.ForeColor = clsCustColor.ActionButton_ForeColor
        btnQuery.BackColor = clsCustColor.ActionButton_BackColor

        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor

        ''''''!!!!! STATUS MESSAGE!!!!!!''''''
        '===============================
        'MESSAGE
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        ' Both grids take their skin from clsCustColor.
        clsCustColor.SetGridSkin(MainGrid)
        clsCustColor.SetGridSkin(SubmitGrid)
        Return True
    End Function

End Class
