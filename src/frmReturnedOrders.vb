' Shows returned regular and stop-loss orders in a FarPoint grid, lets the user resubmit chosen
' ones and keeps the results on disk. A refresh sends two queries through MITAREN_MsgBridge and
' waits for each reply while pumping messages. Each reply is written as pipe-delimited lines to
' DL_RET_ORD.dat or DL_RET_SL_ORD.dat, and both files are then loaded back into tmpTable, the
' grid's data source. Resubmission builds one order message per checked row and stores the reply
' in hidden grid columns. SaveToFile then rewrites the returned-order files and appends accepted
' rows to pending-order files. Replies reach the form through its Tag property and the shared
' ExitFlag.
#Region " Imports "
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System
Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Collections
Imports Microsoft.VisualBasic
#End Region

Public Class frmReturnedOrders

#Region " Enum's declaration "

    ''' <summary>
    ''' Header of a reply packet in the older layout, as byte offsets: a 72-byte header with the
    ''' record count at offset 68. PacketRepCount gives 6 records per packet.
    ''' </summary>
    Enum FldReply As Integer ' Reply packet
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        OrderCount = 68
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Byte offsets inside one 65-byte returned-order record of the older layout, counted from the
    ''' record's own start. TotSize is the record length, so within a packet each record starts 65
    ''' bytes after the one before it.
    ''' </summary>
    Enum FldReplyDet As Integer ' Fields in a Reply Data packet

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

        TimeStamp = 57
        TotSize = 65
    End Enum

    ''' <summary>
    ''' Header of the older stop-loss reply. It has the same 72-byte shape as FldReply, with the
    ''' record count at offset 68.
    ''' </summary>
    Enum RetSLFldReply As Integer ' Reply packet
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        Count = 68
        TotSize = 72
        PacketRepCount = 6
    End Enum

    ''' <summary>
    ''' Offsets inside one 69-byte stop-loss record of the older layout. Compared with FldReplyDet,
    ''' a 4-byte Protection field at 16 pushes the reason id to 20 and the day count to 24, so most
    ''' later fields move.
    ''' </summary>
    Enum RetSLFldReplyDet As Integer ' Fields in a Reply Data packet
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
    ''' Grid column positions. The grid is bound to tmpTable, so this order must stay exactly the
    ''' order in which frmReturnedOrders_Load adds columns. SaveToFile, SaveToPendOrder and
    ''' SaveToSLPendOrder also address several columns by bare number, for example 14 for OrderType
    ''' and 21 for SeriesCode, so inserting a member shifts those too. TotCols equals the column
    ''' count, 27.
    ''' </summary>
    Enum cMainGrid As Integer
        SelFlag
        BuySale
        Symbol
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        PendingQty
        Price
        Protection
        Retention
        Days
        OrderId
        OrderType
        ClientType
        ClientCode
        OrderTime
        ReasonId
        Status
        ''' <summary>
        ''' From ReplyCode onward the columns hold resubmission results and lookup values: the reply
        ''' code, the series id, the numeric reason, the new order id, the reply flag and the new
        ''' order's date and time. ConfMainGrid hides all of them.
        ''' </summary>
        ReplyCode
        SeriesCode
        ReasonCode
        NOrderId
        RRFlag
        NOrderDate
        NOrderTime
        TotCols
    End Enum

    ''' <summary>
    ''' Fixed part of a returned-order reply in the current layout: a 2-byte record count at offset
    ''' 230, so the records begin right after it at 232.
    ''' </summary>
    Enum eRetOrdReply As Integer
        OrdDetCount = 230
        OrdDetCount_Len = 2
        TotalLen = 2
    End Enum

    ''' <summary>
    ''' Byte offsets of one returned-order record in the current layout, each paired with its _Len
    ''' width and measured from the start of a reply packet. The widths add up to TotalLen, 117. For
    ''' example, the order id runs from 258 for 25 bytes to 282, and retention follows at 283.
    ''' saveRetOrd adds 117 for each earlier record in the same packet.
    ''' </summary>
    Enum eRetOrdReplyDet As Integer
        ContractId = 232
        OrgOrdQty = 236
        PendOrdQty = 240
        OrdPrice = 244
        TimeStamp_Exp = 248
        BSFlag = 256
        OrdType = 257
        OrderId = 258
        OrdRetention = 283
        OrdRetentionDays = 286
        ClientCd = 290
        ClientType = 315
        RRFlag = 316
        TimeStamp_Ent = 317
        ReasonId = 325
        CTCLTermId = 329

        ContractId_Len = 4
        OrgOrdQty_Len = 4
        PendOrdQty_Len = 4
        OrdPrice_Len = 4
        TimeStamp_Exp_Len = 8
        BSFlag_Len = 1
        OrdType_Len = 1
        OrderId_Len = 25
        OrdRetention_Len = 3
        OrdRetentionDays_Len = 4
        ClientCd_Len = 25
        ClientType_Len = 1
        RRFlag_Len = 1
        TimeStamp_Ent_Len = 8
        ReasonId_Len = 4
        CTCLTermId_Len = 20


        ''' <summary>
        ''' Must stay the sum of the widths above. saveRetOrd steps by the literal 117 rather than
        ''' by this member, so both change together.
        ''' </summary>
        TotalLen = 117
    End Enum

    ''' <summary>
    ''' Same fixed part as eRetOrdReply. saveRetSLOrd reads the count through
    ''' eRetOrdReply.OrdDetCount, which has the same value, 230.
    ''' </summary>
    Enum eRetSLOrdReply As Integer
        OrdDetCount = 230
        OrdDetCount_Len = 2
        TotalLen = 2
    End Enum

    ''' <summary>
    ''' Stop-loss record offsets from the packet start. A 4-byte ProtPrice at 248 moves every later
    ''' field 4 bytes on compared with eRetOrdReplyDet, and NoofDays takes the place of
    ''' OrdRetentionDays. The record is therefore 117 plus 4, which is 121 bytes.
    ''' </summary>
    Enum eRetSLOrdReplyDet As Integer
        ContractId = 232
        OrgOrdQty = 236
        PendOrdQty = 240
        OrdPrice = 244
        ProtPrice = 248
        TimeStamp_Exp = 252
        BSFlag = 260
        OrdType = 261
        OrderId = 262
        OrdRetention = 287
        NoofDays = 290
        ClientCd = 294
        ClientType = 319
        RRFlag = 320
        TimeStamp_Ent = 321
        ReasonId = 329
        CTCLTermId = 333

        ContractId_Len = 4
        OrgOrdQty_Len = 4
        PendOrdQty_Len = 4
        OrdPrice_Len = 4
        ProtPrice_Len = 4
        TimeStamp_Exp_Len = 8
        BSFlag_Len = 1
        OrdType_Len = 1
        OrderId_Len = 25
        OrdRetention_Len = 3
        NoofDays_Len = 4
        ClientCd_Len = 25
        ClientType_Len = 1
        RRFlag_Len = 1
        TimeStamp_Ent_Len = 8
        ReasonId_Len = 4
        CTCLTermId_Len = 20

        ''' <summary>
        ''' saveRetSLOrd steps by the literal 121, so this total and that constant must agree.
        ''' </summary>
        TotalLen = 121
    End Enum

#End Region

#Region "Local variable"
    ''' <summary>
    ''' Receives bridge messages for this form. Load registers type 1605 for it and adds it to
    ''' UMSRouteRegister, and FormClosing removes it. Its UMSArrived event ends the refresh waits.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute

    ''' <summary>
    ''' Rows shown in the grid. It is MainGrid's data source, so every row added here appears there,
    ''' and its column order must follow cMainGrid.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Copy of tmpTable with readable headers and without the helper columns. CreateExportTable
    ''' rebuilds it on each export.
    ''' </summary>
    Private tblExport As New DataTable
    ''' <summary>
    ''' Grid column where type-ahead search was last used. Moving to another column clears the
    ''' search text.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    Private FormName As String = "Returned Orders"
    ''' <summary>
    ''' Clientwise and Serieswise only choose the title that BtnPrint puts on the printed report.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    ''' <summary>
    ''' Ends the wait loops in btnRefresh_Click. It is set by UMSRouteObj_UMSArrived on a matching
    ''' reply, by FormClosing, and inside the loop when exactly 72 bytes have arrived.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Set on close. A refresh still waiting can then tell, after its loop ends, that it must drop
    ''' its reply node and return without touching any control.
    ''' </summary>
    Private FormClosingFlag As Boolean
    ''' <summary>
    ''' Request and reply ids, in pairs: 3002 with 3502 for returned orders, and 3010 with 3510 for
    ''' returned stop-loss orders. UMSRouteObj_UMSArrived compares incoming messages with both reply
    ''' ids.
    ''' </summary>
    Private PacketRequestId As Integer = 3002
    Private PacketReplyId As Integer = 3502
    Private SLPacketRequestId As Integer = 3010
    Private SLPacketReplyId As Integer = 3510
    ''' <summary>
    ''' Scratch result of FindSeriesArrIndex, shared by every method and overwritten by each lookup.
    ''' Each use sets it just before reading SeriesArr.
    ''' </summary>
    Private IdxSeriesArr As Integer

#End Region

#Region "Events"

    ''' <summary>
    ''' Saves the window position, then sets both flags so that a refresh waiting in
    ''' btnRefresh_Click leaves its loop and returns early. Finally it unregisters UMSRouteObj so
    ''' that no more messages are routed to this form.
    ''' </summary>
    Private Sub frmReturnedOrders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Call getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    ''' <summary>
    ''' Escape closes the form. frmReturnedOrders_KeyUp does the same on key release.
    ''' </summary>
    Private Sub frmReturnedOrders_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Restores position and colours, registers for bridge messages, builds the 27-column schema of
    ''' tmpTable, binds it to the grid and formats the grid. Rows are not loaded here;
    ''' frmReturnedOrders_Shown does that.
    ''' </summary>
    Private Sub frmReturnedOrders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        setFormPosition(Me)
        SetColor()

        Dim newcolumn As New DataColumn()

        ' UMSRouteObj_UMSArrived tests for the same type 1605, so the two values must change
        ' together.
        UMSRouteObj.RegisterUMSType(1605)

        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        'create columns
        newcolumn = New DataColumn()
        ' Columns are added in cMainGrid order. SelFlag, at position 0, is the check column that
        ' btnSelectAll_Click writes and btnResubmit_Click reads.
        newcolumn.ColumnName = "SelFlag"
        newcolumn.DataType = Type.GetType("System.Boolean")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "BuySell"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 4
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Symbol"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 40
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ProductCode"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 20
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "AssetCode"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 20
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Maturity"
        newcolumn.DataType = Type.GetType("System.DateTime")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "CallPut"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "StrikePrice"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 12
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        ' ReturnedQuantity sits at cMainGrid.PendingQty, position 8, which SaveToFile reads as
        ' cell 8.
        newcolumn.ColumnName = "ReturnedQuantity"
        newcolumn.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Price"
        newcolumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        ' Protection is filled only for stop-loss rows; for other rows it stays DBNull.
        newcolumn.ColumnName = "Protection"
        newcolumn.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Retention"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 3
        tmpTable.Columns.Add(newcolumn)

        ' Days is filled only when Retention is GFD.
        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Days"
        newcolumn.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "OrderId"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 25
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "OrderType"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ClientType"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 15
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ClientCode"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 25
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        ' Time holds text, although ConfMainGrid gives this grid column a time cell type formatted
        ' as HH:mm:ss.
        newcolumn.ColumnName = "Time"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ReasonId"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 100
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Status"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 40
        tmpTable.Columns.Add(newcolumn)

        ' Loaded rows start with ReplyCode -1, meaning not resubmitted. btnResubmit_Click writes
        ' the server's reply code here, and SaveToFile treats 0 as accepted.
        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ReplyCode"
        newcolumn.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        ' SeriesCode holds the numeric series id. Resubmission and saving use it to find the
        ' series in SeriesArr again.
        newcolumn.ColumnName = "SeriesCode"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 20
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ReasonCode"
        newcolumn.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "NOrderId"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 25
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "RRFlag"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 1
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "NOrderDate"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tmpTable.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "NOrderTime"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 8
        tmpTable.Columns.Add(newcolumn)

        ' Binding makes each grid column index equal to the tmpTable column index.
        ' MainGrid_KeyPress relies on this when it takes a column name from the active grid
        ' column.
        MainGrid.Sheets(0).DataSource = tmpTable
        ' Every column can be sorted by clicking its header. The grid starts sorted on column 0,
        ' SelFlag.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ConfMainGrid()

        LastCol = 0

        Dim tmpRow As DataRow
    End Sub
    ''' <summary>
    ''' Formats the grid column by column, using cMainGrid positions: header text, alignment, width,
    ''' number and time cell types, and which helper columns are hidden. It is called again after
    ''' each reload and each grouping change, so the layout is applied afresh each time.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim fDateTime As New CellType.DateTimeCellType()
        Dim fValue1 As New CellType.NumberCellType
        Dim fValue2 As New CellType.NumberCellType
        Dim fValue3 As New CellType.NumberCellType
        Dim fValue4 As New CellType.NumberCellType
        Dim fValue5 As New CellType.NumberCellType
        Dim inputmap1 As InputMap
        Dim fDateTimeDate As New CellType.DateTimeCellType()
        Dim fCheckbox As New CellType.CheckBoxCellType()

        inputmap1 = New InputMap
        ' The input map is taken from the grid itself, so the mapping below changes the grid: Tab
        ' then does nothing while focus is inside it.
        inputmap1 = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)

        inputmap1.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)

        fDateTimeDate.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        fDateTimeDate.UserDefinedFormat = "HH:mm:ss"

        fDateTime.DateTimeFormat = CellType.DateTimeFormat.UserDefined
        fDateTime.UserDefinedFormat = "dd MMM"

        fValue1.DecimalPlaces = 2
        fValue1.MaximumValue = 999999999999
        ' Quantities show no decimals, up to 999999; prices show 4 decimals; protection shows no
        ' decimals, up to 99999; days go up to 999.
        fValue2.DecimalPlaces = 0
        fValue2.MaximumValue = 999999
        fValue4.DecimalPlaces = 0
        fValue4.MaximumValue = 99999

        fValue3.DecimalPlaces = 4
        fValue3.MaximumValue = 9999999999
        fValue5.DecimalPlaces = 0
        fValue5.MaximumValue = 999

        With MainGrid.Sheets(0)

            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.SelFlag).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SelFlag).Width = 30
            .Columns(cMainGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SelFlag).CellType = fCheckbox
            ' The selection column is a checkbox but is hidden. Its values are still set by
            ' btnSelectAll_Click and read by btnResubmit_Click.
            .Columns(cMainGrid.SelFlag).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySale).Width = 68
            .Columns(cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Symbol).Text = "Symbol"
            .ColumnHeader.Cells(0, cMainGrid.Symbol).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Symbol).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Symbol).Width = 200
            .Columns(cMainGrid.Symbol).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200
            .Columns(cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 180
            .Columns(cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80
            .Columns(cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
            .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CallPut).Width = 50
            .Columns(cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.StrikePrice).Width = 110
            .Columns(cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.PendingQty).Text = "Returned Quantity"
            .ColumnHeader.Cells(0, cMainGrid.PendingQty).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.PendingQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PendingQty).Width = 120
            .Columns(cMainGrid.PendingQty).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.PendingQty).CellType = fValue2

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            ' Prices show 4 decimal places, so the quotient of a raw price and PriceDenom is not
            ' cut short on screen.
            .Columns(cMainGrid.Price).CellType = fValue3

            .ColumnHeader.Cells(0, cMainGrid.Protection).Text = "Protection"
            .ColumnHeader.Cells(0, cMainGrid.Protection).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Protection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Protection).Width = 90
            .Columns(cMainGrid.Protection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Protection).CellType = fValue4

            .ColumnHeader.Cells(0, cMainGrid.Retention).Text = "Retention"
            .ColumnHeader.Cells(0, cMainGrid.Retention).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Retention).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Retention).Width = 80
            .Columns(cMainGrid.Retention).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Days).Text = "Days"
            .ColumnHeader.Cells(0, cMainGrid.Days).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Days).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Days).Width = 50
            .Columns(cMainGrid.Days).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Days).CellType = fValue5

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 150
            .Columns(cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderType).Width = 85
            .Columns(cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 85
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 200
            .Columns(cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.OrderTime).Text = "Time"
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).Width = 60
            .Columns(cMainGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTime).CellType = fDateTimeDate

            .ColumnHeader.Cells(0, cMainGrid.ReasonId).Text = "Reason"
            .ColumnHeader.Cells(0, cMainGrid.ReasonId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReasonId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ReasonId).Width = 200
            .Columns(cMainGrid.ReasonId).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 250
            .Columns(cMainGrid.Status).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).Text = "Reply  Code"
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).VerticalAlignment = CellVerticalAlignment.Center
            ' Width 0 and Visible False both hide the reply code. SaveToFile still reads it as
            ' cell 20.
            .Columns(cMainGrid.ReplyCode).Width = 0
            .Columns(cMainGrid.ReplyCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyCode).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).Text = "Series Code"
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesCode).Width = 110
            .Columns(cMainGrid.SeriesCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesCode).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.ReasonCode).Text = "Reason Code"
            .ColumnHeader.Cells(0, cMainGrid.ReasonCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReasonCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ReasonCode).Width = 110
            .Columns(cMainGrid.ReasonCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ReasonCode).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.NOrderId).Text = "NOrderId"
            .ColumnHeader.Cells(0, cMainGrid.NOrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NOrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NOrderId).Width = 150
            .Columns(cMainGrid.NOrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NOrderId).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.RRFlag).Text = "RRFlag"
            .ColumnHeader.Cells(0, cMainGrid.RRFlag).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.RRFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RRFlag).Width = 50
            .Columns(cMainGrid.RRFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RRFlag).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.NOrderDate).Text = "NOrderDate"
            .ColumnHeader.Cells(0, cMainGrid.NOrderDate).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NOrderDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NOrderDate).Width = 110
            .Columns(cMainGrid.NOrderDate).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NOrderDate).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.NOrderTime).Text = "NOrderTime"
            .ColumnHeader.Cells(0, cMainGrid.NOrderTime).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.NOrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NOrderTime).Width = 110
            .Columns(cMainGrid.NOrderTime).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.NOrderTime).Visible = False

        End With

        ' Row height comes from SetGridRow. Column 0 is unlocked so its checkbox stays editable.
        SetGridRow(MainGrid, 0) 'height in the grid
        MainGrid.Sheets(0).Columns(0).Locked = False

    End Function

#End Region

#Region "Grid Events"

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search on the active column. Each key adds a character to the text in lblSearch,
    ''' the data is searched for that text, and the active row moves to the match. Backspace
    ''' shortens the text and searches again.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

        Dim lRow As Integer
        Dim lCol As Integer

        Dim sSearchCol As String
        Dim foundRows() As DataRow
        ' The active grid column index is used directly as a tmpTable column index; this holds
        ' because the grid is bound to tmpTable in the same order.
        sSearchCol = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                ' Backspace on empty search text does nothing.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    ' String columns are matched by a prefix filter on the DataTable. Other column
                    ' types fall back to the grid's own search on the typed text.
                    If tmpTable.Columns(sSearchCol).DataType.Name = "String" Then

                        ' Quotes are doubled and wildcards bracketed so the typed text stays a
                        ' literal inside the filter. The filter finds the first value, in
                        ' ascending order, that starts with the typed text, and the grid then
                        ' moves to that value.
                        foundRows = tmpTable.Select(sSearchCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", sSearchCol & " Asc")

                        If foundRows.Length > 0 Then
                            ' Searches the active column from the first row for the value the
                            ' filter found, then makes that row active.
                            MainGrid.Search(0, foundRows(0)(sSearchCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)
                            MainGrid.Sheets(0).ActiveRowIndex = lRow
                        End If
                    Else
                        ' lRow stays -1 when the grid search finds nothing, and the active row is
                        ' then left as it is.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)
                        If lRow <> -1 Then MainGrid.Sheets(0).ActiveRowIndex = lRow
                    End If
                End If
            Case Else
                ' Any other character is appended to the search text before searching.
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(sSearchCol).DataType.Name = "String" Then

                    foundRows = tmpTable.Select(sSearchCol & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", sSearchCol & " Asc")

                    If foundRows.Length > 0 Then
                        MainGrid.Search(0, foundRows(0)(sSearchCol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)
                        MainGrid.Sheets(0).ActiveRowIndex = lRow
                    Else
                        ' No value starts with the new text, so the last character is taken off
                        ' again. Typing ABX where only ABC exists leaves AB in lblSearch, so the
                        ' label only ever shows text that matches something.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If

                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, lRow, lCol)

                    If lRow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = lRow
                    Else
                        ' Same rollback for non-string columns when the grid search finds nothing.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Turns typed text into a literal for a DataTable LIKE filter. Each of the characters [, ], *
    ''' and % is wrapped in brackets so it matches itself, and a single quote is doubled so it does
    ''' not end the string literal. Example: 50% becomes 50[%], and it's becomes it''s.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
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
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Clears the search text when the active column changes, so type-ahead starts afresh in each
    ''' new column.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            Me.lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link text doubles as the filter state. Apply Filter turns on auto-filter for every
    ''' column of the active sheet and relabels the link; the other text turns auto-filter off
    ''' again.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If

    End Sub

    ''' <summary>
    ''' Toggles the check in column 0 for every row, using the button caption as the current state.
    ''' The loop runs over the sheet's full row count, so rows hidden by SaveToFile are included.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim lCnt As Integer
        If btnSelectAll.Text = "Select Al&l" Then
            btnSelectAll.Text = "UnSelect Al&l"
            With MainGrid.Sheets(0)
                For lCnt = 0 To .RowCount - 1
                    .Cells(lCnt, 0).Value = True
                Next
            End With
        Else
            btnSelectAll.Text = "Select Al&l"
            With MainGrid.Sheets(0)
                For lCnt = 0 To .RowCount - 1
                    .Cells(lCnt, 0).Value = False
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds tblExport from scratch with readable headers and copies every tmpTable row into it,
    ''' leaving out SelFlag and the hidden helper columns. It always returns True.
    ''' </summary>
    Function CreateExportTable() As Boolean
        tblExport = New DataTable
        Dim newcolumn As New DataColumn()

        newcolumn.ColumnName = "Buy/Sell"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 4
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Symbol"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 40
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Product Code"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 20
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Underlying Code"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 20
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Maturity"
        newcolumn.DataType = Type.GetType("System.DateTime")
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Call/Put"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Strike Price"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 12
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Returned Quantity"
        newcolumn.DataType = Type.GetType("System.Int32")
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Price"
        newcolumn.DataType = Type.GetType("System.Decimal")
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Protection"
        newcolumn.DataType = Type.GetType("System.Decimal")
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Retention"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 3
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Days"
        newcolumn.DataType = Type.GetType("System.Int32")
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Order ID"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 25
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Order Type"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Client Type"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 15
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Client Code"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 25
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Time"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 10
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Reason"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 100
        tblExport.Columns.Add(newcolumn)

        newcolumn = New DataColumn()
        newcolumn.ColumnName = "Status"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 40
        tblExport.Columns.Add(newcolumn)

        Dim tmpRow As DataRow

        ' Every tmpTable row is copied in table order. Grid sorting, filtering and rows hidden in
        ' the grid are not taken into account.
        For Each tmpGrdRow As DataRow In tmpTable.Rows
            tmpRow = tblExport.NewRow
            tmpRow("Buy/Sell") = tmpGrdRow("BuySell")
            tmpRow("Symbol") = tmpGrdRow("Symbol")
            tmpRow("Product Code") = tmpGrdRow("ProductCode")
            tmpRow("Underlying Code") = tmpGrdRow("AssetCode")
            tmpRow("Maturity") = tmpGrdRow("Maturity")
            tmpRow("Call/Put") = tmpGrdRow("CallPut")
            tmpRow("Strike Price") = tmpGrdRow("StrikePrice")
            tmpRow("Returned Quantity") = tmpGrdRow("ReturnedQuantity")
            tmpRow("Price") = tmpGrdRow("Price")
            tmpRow("Protection") = tmpGrdRow("Protection")
            tmpRow("Retention") = tmpGrdRow("Retention")
            tmpRow("Days") = tmpGrdRow("Days")
            tmpRow("Order ID") = tmpGrdRow("OrderId")
            tmpRow("Order Type") = tmpGrdRow("OrderType")
            tmpRow("Client Type") = tmpGrdRow("ClientType")
            tmpRow("Client Code") = tmpGrdRow("ClientCode")
            tmpRow("Time") = tmpGrdRow("Time")
            tmpRow("Reason") = tmpGrdRow("ReasonId")
            tmpRow("Status") = tmpGrdRow("Status")
            tblExport.Rows.Add(tmpRow)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Handles all six export menu items. It refreshes tblExport and builds a two-column list of
    ''' the exportable column names. It then hands both tables and the clicked item to
    ''' SetExportFlagTrue and shows frmExport modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim objfrmExport As New frmExport
        Dim newcolumn As New DataColumn()
        Dim tmpRow As DataRow
        ' This local tmpTable hides the form field of the same name for the rest of the method; it
        ' only lists column names.
        Dim tmpTable As New DataTable

        CreateExportTable()

        newcolumn = New DataColumn()
        ' A blank-named first column comes first, then ColName, with one row per export column.
        ' The 19 names match tblExport's headers and must stay in step with CreateExportTable.
        newcolumn.ColumnName = " "
        tmpTable.Columns.Add(newcolumn)
        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ColName"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 50
        tmpTable.Columns.Add(newcolumn)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Symbol"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Returned Quantity"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Price"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Days"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Client Type"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Time"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Reason"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Status"
        tmpTable.Rows.Add(tmpRow)

        ' sender is passed on so the chosen menu item reaches SetExportFlagTrue together with the
        ' tables.
        SetExportFlagTrue(sender, FormName, tmpTable, tblExport)

        ' Shows the default frmExport instance as a dialog.
        frmExport.ShowDialog()

    End Sub

    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objfrmExport As New frmExport
        Dim newcolumn As New DataColumn()
        Dim tmpRow As DataRow
        Dim tmpTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        newcolumn = New DataColumn()
        newcolumn.ColumnName = " "
        tmpTable.Columns.Add(newcolumn)
        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ColName"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 50
        tmpTable.Columns.Add(newcolumn)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Symbol"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Returned Quantity"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Price"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Days"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Client Type"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Time"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Reason"
        tmpTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable

            Dim i As Integer
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = Me.tmpTable
        End With

        frmExport.ShowDialog()

    End Sub

    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objfrmExport As New frmExport
        Dim newcolumn As New DataColumn()
        Dim tmpRow As DataRow
        Dim tmpTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        newcolumn = New DataColumn()
        newcolumn.ColumnName = " "
        tmpTable.Columns.Add(newcolumn)
        newcolumn = New DataColumn()
        newcolumn.ColumnName = "ColName"
        newcolumn.DataType = Type.GetType("System.String")
        newcolumn.MaxLength = 50
        tmpTable.Columns.Add(newcolumn)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Buy/Sell"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Symbol"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Product Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Underlying Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Maturity"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Call/Put"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Strike Price"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Returned Quantity"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Price"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Protection"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Retention"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Days"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Order ID"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Order Type"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Client Type"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Time"
        tmpTable.Rows.Add(tmpRow)
        tmpRow = tmpTable.NewRow
        tmpRow("ColName") = "Reason"
        tmpTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable

            Dim i As Integer
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = Me.tmpTable
        End With

        frmExport.ShowDialog()
    End Sub

#End Region

#Region "Functions"
    Private Sub FillGridData(ByRef ReplyArr() As Byte, ByRef OrdType As String)
        Dim lCnt1 As Integer
        Dim lRowCnt As Integer
        Dim lOffsetPos As Integer
        Dim newcolumn As New DataColumn()
        Dim newrow As DataRow

        Dim lSeriesCode As Integer
        Dim lTmpStr As String
        Dim lOrderDetailCount As Integer

        Dim lClosingQty As Integer
        Dim lExCountQty As Integer

        Dim lTrnsCode As String
        Dim lReasonCode As Integer

        If OrdType = "L" Then
            lRowCnt = 462

            lOrderDetailCount = (Math.Ceiling(ReplyArr.GetLength(0) / lRowCnt))
            lOrderDetailCount = (ReplyArr.GetLength(0) - (lOrderDetailCount * 72)) / 65
            lOffsetPos = 72

            For lCnt1 = 1 To lOrderDetailCount

                lExCountQty = 0
                lClosingQty = 0
                lTmpStr = ""

                lSeriesCode = GetNumber(ReplyArr, lOffsetPos + FldReplyDet.SeriresId, 4)
                IdxSeriesArr = FindSeriesArrIndex(lSeriesCode)

                newrow = tmpTable.NewRow

                newrow("SelFlag") = False
                newrow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.ByeSellFlag, 1)) = "B", "Buy", "Sell")
                newrow("SeriesCode") = lSeriesCode
                newrow("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
                newrow("ProductCode") = GetProductName(SeriesArr(IdxSeriesArr).ProdId)
                newrow("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
                newrow("Maturity") = SeriesArr(IdxSeriesArr).ContractMonth

                If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    newrow("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    newrow("StrikePrice") = CStr(Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00"))
                End If

                lExCountQty = GetNumber(ReplyArr, lOffsetPos + FldReplyDet.OrgOrdQty, 4)
                lClosingQty = GetNumber(ReplyArr, lOffsetPos + FldReplyDet.RetQuantity, 4)

                newrow("ReturnedQuantity") = GetNumber(ReplyArr, lOffsetPos + FldReplyDet.RetQuantity, 4)
                newrow("Price") = GetNumberBoth(ReplyArr, lOffsetPos + FldReplyDet.Price, 4) / SeriesArr(IdxSeriesArr).PriceDenom

                newrow("Retention") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.Duration, 3))
                If newrow("Retention") = "GFD" Then newrow("Days") = GetNumber(ReplyArr, lOffsetPos + FldReplyDet.NoOfDays, 2)

                newrow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.OrderId, 16))

                lTrnsCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.TransactType, 1))
                newrow("OrderType") = GetOrderTypeName(lTrnsCode, False)

                lTmpStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.ClientType, 1))
                If lTmpStr = "N" Then
                    newrow("ClientType") = "Normal"
                ElseIf lTmpStr = "O" Then
                    newrow("ClientType") = "OWN"
                ElseIf lTmpStr = "I" Then
                    newrow("ClientType") = "Institutional"
                End If

                newrow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.ClientCode, 12))
                newrow("Time") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.TimeStamp, 8), False), 12)

                lReasonCode = GetNumber(ReplyArr, lOffsetPos + FldReplyDet.ReasonId, 4)
                newrow("ReasonId") = GetReasonForRetOrd(lReasonCode)

                newrow("ReplyCode") = -1
                newrow("Status") = ""
                newrow("ReasonCode") = lReasonCode
                newrow("NOrderId") = ""
                newrow("RRFlag") = ""
                newrow("NOrderDate") = ""
                newrow("NOrderTime") = ""

                tmpTable.Rows.Add(newrow)

                lOffsetPos = lOffsetPos + 65

                If lCnt1 Mod 6 = 0 Then
                    lOffsetPos = lOffsetPos + 72
                End If
            Next
        Else
            lRowCnt = 486

            lOrderDetailCount = (Math.Ceiling(ReplyArr.GetLength(0) / lRowCnt))
            lOrderDetailCount = (ReplyArr.GetLength(0) - (lOrderDetailCount * 72)) / 69
            lOffsetPos = 72

            For lCnt1 = 1 To lOrderDetailCount

                lExCountQty = 0
                lClosingQty = 0
                lTmpStr = ""

                lSeriesCode = GetNumber(ReplyArr, lOffsetPos + RetSLFldReplyDet.SeriesId, 4)
                IdxSeriesArr = FindSeriesArrIndex(lSeriesCode)

                newrow = tmpTable.NewRow

                newrow("SelFlag") = False
                newrow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.BuySellFlag, 1)) = "B", "Buy", "Sell")
                newrow("SeriesCode") = lSeriesCode

                newrow("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
                newrow("ProductCode") = GetProductName(SeriesArr(IdxSeriesArr).ProdId)
                newrow("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
                newrow("Maturity") = SeriesArr(IdxSeriesArr).ContractMonth

                If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    newrow("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    newrow("StrikePrice") = CStr(Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00"))
                End If

                lExCountQty = GetNumber(ReplyArr, lOffsetPos + RetSLFldReplyDet.TotQty, 4)
                lClosingQty = GetNumber(ReplyArr, lOffsetPos + RetSLFldReplyDet.PendQty, 4)

                newrow("ReturnedQuantity") = GetNumber(ReplyArr, lOffsetPos + RetSLFldReplyDet.PendQty, 4)
                newrow("Price") = GetNumberBoth(ReplyArr, lOffsetPos + RetSLFldReplyDet.Price, 4) / SeriesArr(IdxSeriesArr).PriceDenom

                newrow("Retention") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.Duration, 3))
                If newrow("Retention") = "GFD" Then newrow("Days") = GetNumber(ReplyArr, lOffsetPos + RetSLFldReplyDet.NoofDays, 2)

                newrow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.TransId, 16))

                lTrnsCode = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.TransType, 1))
                newrow("OrderType") = GetOrderTypeName(lTrnsCode, False)

                lTmpStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.ClientType, 1))
                If lTmpStr = "N" Then
                    newrow("ClientType") = "Normal"
                ElseIf lTmpStr = "O" Then
                    newrow("ClientType") = "OWN"
                ElseIf lTmpStr = "I" Then
                    newrow("ClientType") = "Institutional"
                End If

                newrow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.ClientCode, 12))
                newrow("Time") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + RetSLFldReplyDet.TimeStamp, 8), False), 12)

                lReasonCode = GetNumber(ReplyArr, lOffsetPos + RetSLFldReplyDet.ReasonId, 4)
                newrow("ReasonId") = GetReasonForRetOrd(lReasonCode)

                newrow("ReplyCode") = -1
                newrow("Status") = ""
                newrow("ReasonCode") = lReasonCode
                newrow("NOrderId") = ""
                newrow("RRFlag") = ""
                newrow("NOrderDate") = ""
                newrow("NOrderTime") = ""

                tmpTable.Rows.Add(newrow)

                lOffsetPos = lOffsetPos + 69

                If lCnt1 Mod 6 = 0 Then
                    lOffsetPos = lOffsetPos + 72
                End If
            Next
        End If

        For lRowCnt = 0 To MainGrid.Sheets(0).RowCount - 1
            ' Each grid row is coloured from its own Buy/Sell cell, whatever the sort.
            MainGrid.Sheets(0).Rows(lRowCnt).ForeColor = IIf(MainGrid.Sheets(0).Cells(lRowCnt, cMainGrid.BuySale).Text = ("Sell"), Color.Red, Color.Blue)
        Next

    End Sub

    ''' <summary>
    ''' Fetches each routed message. When the type is 1605 and the 4-byte number at offset 24 equals
    ''' either reply id, it sets ExitFlag so the current refresh wait ends. The message is fetched
    ''' whether it matches or not.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim tmpToken As String = ""
        Dim tmpUMSData() As Byte
        tmpUMSData = UMSRouteObj.Fetch
        If UMSType = 1605 And (GetNumber(tmpUMSData, 24, 4) = PacketReplyId Or GetNumber(tmpUMSData, 24, 4) = SLPacketReplyId) Then
            ExitFlag = True
        End If

    End Sub

    ''' <summary>
    ''' Sends each checked row again as a fresh order, one message at a time, and records each reply
    ''' in that row. Rows whose order type starts with L go out as message 1201 with reply 1301; all
    ''' other rows go out as message 1230 with reply 1330. After the last row, SaveToFile rewrites
    ''' the files from the grid.
    ''' </summary>
    Private Sub btnResubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResubmit.Click

        Dim lCnt As Integer
        Dim lMainArr() As Byte
        Dim lTmpArr() As Byte
        Dim lRetArr() As Byte

        Dim lRetVal As Integer
        Dim lResubCount As Integer = 0
        Dim lSeriesId As Integer
        Dim lSeriesCount As Integer
        Dim lDays As Integer

        With MainGrid.Sheets(0)
            For lCnt = 0 To .Rows.Count - 1

                ' Column 0 is SelFlag; cell 14 is the order type text.
                If .Cells(lCnt, 0).Value Then
                    If Mid(Trim(.Cells(lCnt, 14).Text), 1, 1) = "L" Then

                        ' GetSendArr supplies the message buffer. Every field below is written at
                        ' a fixed offset from cSendArrOffset.
                        lMainArr = GetSendArr(1201) 'New order

                        ' The hidden SeriesCode cell gives the series id. That id is sent as the
                        ' product code and also selects the SeriesArr entry whose PriceDenom
                        ' scales the price.
                        lSeriesId = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.SeriesCode).Text)
                        IdxSeriesArr = FindSeriesArrIndex(CInt(lSeriesId))
                        lTmpArr = GetInt2ByteArr(lSeriesId)
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset, 4) 'Product code

                        lTmpArr = GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.PendingQty).Text))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 4, 4) 'Quantity

                        ' The displayed price is scaled back to an integer: 12.5 with a PriceDenom
                        ' of 100 gives 1250. Assigning the product to an Integer rounds it.
                        ' Negative prices are converted through BitConverter.GetBytes and swapl
                        ' instead of GetInt2ByteArr.
                        lSeriesCount = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.Price).Text) * SeriesArr(IdxSeriesArr).PriceDenom
                        If lSeriesCount >= 0 Then
                            lTmpArr = GetInt2ByteArr(lSeriesCount)
                        Else
                            lTmpArr = System.BitConverter.GetBytes(lSeriesCount)
                            swapl(lTmpArr)
                        End If
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 8, 4) 'Order price

                        ' The disclosed quantity gets the same value as the quantity at +4.
                        lTmpArr = GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.PendingQty).Text))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 12, 4) 'Disclosed quantity

                        ' Two zero bytes fill the field at +16.
                        lTmpArr = GetShort2ByteArrBE(0)
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 16, 2) 'Stop price

                        ' Days is blank for non-GFD rows, so Val gives 0 and 1 is sent instead; a
                        ' GFD row with 5 days sends 5.
                        lDays = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.Days).Text)
                        lTmpArr = GetShort2ByteArrBE(IIf(lDays = 0, 1, lDays))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 18, 2) 'No of days

                        ' The original order id is padded with spaces to 16 bytes. It must be 16
                        ' characters or fewer, since Space raises an error when given a negative
                        ' count.
                        lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.OrderId).Text) & Space(16 - Trim(.Cells(lCnt, cMainGrid.OrderId).Text).Length))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 20, 16) 'Order no

                        ' Client id field, 12 bytes. Rows whose client type starts with O send the
                        ' text own followed by 9 NUL bytes; other rows send the client code padded
                        ' with NUL bytes. That code must be 12 characters or fewer, for the same
                        ' reason as the order id.
                        If Mid(Trim(.Cells(lCnt, cMainGrid.ClientType).Text), 1, 1) = "O" Then
                            lTmpArr = System.Text.Encoding.UTF8.GetBytes("own" & Space(9).Replace(" ", Chr(0)))
                        ElseIf Mid(Trim(.Cells(lCnt, cMainGrid.ClientType).Text), 1, 1) = "N" Then
                            lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.ClientCode).Text) & Space(12 - Trim(.Cells(lCnt, cMainGrid.ClientCode).Text).Length).Replace(" ", Chr(0)))
                        Else
                            lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.ClientCode).Text) & Space(12 - Trim(.Cells(lCnt, cMainGrid.ClientCode).Text).Length).Replace(" ", Chr(0)))
                        End If
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 36, 12) 'Client id

                        ' Retention text such as GFD is copied as exactly 3 bytes, so Array.Copy
                        ' needs at least 3 characters in the source.
                        lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.Retention).Text))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 48, 3) 'Validity

                        ' One zero byte, then single-character codes taken from the first letters
                        ' of the client type, order type and Buy/Sell cells. A Sell row, for
                        ' example, writes the code of S at +54.
                        lMainArr(cSendArrOffset + 51) = 0
                        lMainArr(cSendArrOffset + 52) = Asc(Mid(Trim(.Cells(lCnt, cMainGrid.ClientType).Text), 1, 1))
                        lMainArr(cSendArrOffset + 53) = Asc(Mid(Trim(.Cells(lCnt, cMainGrid.OrderType).Text), 1, 1))
                        lMainArr(cSendArrOffset + 54) = Asc(Mid(.Cells(lCnt, cMainGrid.BuySale).Text, 1, 1))

                        ' Two fixed characters, R and N, end the message body.
                        lMainArr(cSendArrOffset + 55) = Asc("R")
                        lMainArr(cSendArrOffset + 56) = Asc("N")

                        ' Tag is reset to a Button placeholder; the loop below takes the moment
                        ' Tag becomes a byte array as the reply's arrival.
                        Tag = New Button 'BeingUsed to hold the retun reply array
                        ' The warning image and blue text show the row as sent and waiting.
                        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
                        lblReplyText.ForeColor = Color.Blue

                        ' DispatchMsg returns a count that is compared with the buffer length.
                        ' Only when all bytes went out does the method wait for a reply.
                        lRetVal = MITAREN_MsgBridge.DispatchMsg(lMainArr, 1201, 1301, Me, True, True)

                        If lRetVal = lMainArr.Length Then
                            ' Waits with no time limit, pumping messages so the reply can be
                            ' delivered into Tag. The form stays responsive meanwhile, so other
                            ' handlers can run inside this loop.
                            While Not Tag.GetType.IsArray
                                Application.DoEvents()
                            End While

                            lRetArr = Tag
                            Tag = Nothing

                            ' Reply code from offset 8 and status text from offset 16, 40 bytes
                            ' long. A code of 0 counts as accepted; the new order's id, flag, date
                            ' and time are then kept in hidden columns for the pending-order file.
                            .Cells(lCnt, cMainGrid.ReplyCode).Text = GetNumber(lRetArr, 8, 4)
                            .Cells(lCnt, cMainGrid.Status).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(lRetArr, 16, 40))

                            If Val(.Cells(lCnt, cMainGrid.ReplyCode).Text) = 0 Then

                                .Cells(lCnt, cMainGrid.NOrderId).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(lRetArr, 72, 16))
                                .Cells(lCnt, cMainGrid.RRFlag).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(lRetArr, 97, 1))
                                ' The GetTimeStr result is split by position: its first 10
                                ' characters become the date, and the 8 characters from position
                                ' 12 become the time.
                                .Cells(lCnt, cMainGrid.NOrderDate).Text = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(lRetArr, 88, 8), False), 1, 10)
                                .Cells(lCnt, cMainGrid.NOrderTime).Text = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(lRetArr, 88, 8), False), 12, 8)

                            End If
                            If Val(.Cells(lCnt, cMainGrid.ReplyCode).Text) = 0 Then lResubCount = lResubCount + 1
                        End If
                    Else
                        ' Stop-loss message 1230 has its own layout: the trigger price sits at
                        ' +12, the day count at +16 and the client id at +22.
                        lMainArr = GetSendArr(1230) 'Stop loss order

                        lSeriesId = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.SeriesCode).Text)
                        IdxSeriesArr = FindSeriesArrIndex(CInt(lSeriesId))
                        lTmpArr = GetInt2ByteArr(lSeriesId)
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset, 4) 'Product code

                        lTmpArr = GetInt2ByteArr(Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.PendingQty).Text))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 4, 4) 'Quantity

                        lSeriesCount = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.Price).Text) * SeriesArr(IdxSeriesArr).PriceDenom
                        If lSeriesCount >= 0 Then
                            lTmpArr = GetInt2ByteArr(lSeriesCount)
                        Else
                            lTmpArr = System.BitConverter.GetBytes(lSeriesCount)
                            swapl(lTmpArr)
                        End If

                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 8, 4) 'Order price

                        ' Protection is scaled by PriceDenom like the price and sent as the
                        ' trigger price.
                        lSeriesCount = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.Protection).Text) * SeriesArr(IdxSeriesArr).PriceDenom
                        lTmpArr = GetInt2ByteArr(lSeriesCount)
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 12, 4) 'Trigger price

                        ' Same rule as for new orders: 0 days becomes 1.
                        lTmpArr = GetShort2ByteArrBE(IIf((Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.Days).Text) = 0), 1, Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.Days).Text)))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 16, 2) 'No of days


                        ' Four single-byte codes at +18 to +21: a fixed N, the first letter of the
                        ' order type, another fixed N and the first letter of the client type.
                        lMainArr(cSendArrOffset + 18) = Asc("N")
                        lMainArr(cSendArrOffset + 19) = Asc(Mid(Trim(.Cells(lCnt, cMainGrid.OrderType).Text), 1, 1))
                        lMainArr(cSendArrOffset + 20) = Asc("N")
                        lMainArr(cSendArrOffset + 21) = Asc(Mid(Trim(.Cells(lCnt, cMainGrid.ClientType).Text), 1, 1))
                        ' Client id as in the other branch, except that a client code is padded
                        ' with spaces rather than NUL bytes.
                        If Trim(Mid(Trim(.Cells(lCnt, cMainGrid.ClientType).Text), 1, 1)) = "O" Then
                            lTmpArr = System.Text.Encoding.UTF8.GetBytes("own" & Space(9).Replace(" ", Chr(0)))
                        ElseIf Trim(Mid(Trim(.Cells(lCnt, cMainGrid.ClientType).Text), 1, 1)) = "N" Then
                            lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.ClientCode).Text) & Space(12 - Trim(.Cells(lCnt, cMainGrid.ClientCode).Text).Length))
                        Else
                            lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.ClientCode).Text) & Space(12 - Trim(.Cells(lCnt, cMainGrid.ClientCode).Text).Length))
                        End If
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 22, 12) 'Client id

                        lTmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(.Cells(lCnt, cMainGrid.Retention).Text))
                        Array.Copy(lTmpArr, 0, lMainArr, cSendArrOffset + 34, 3) 'Validity

                        lMainArr(cSendArrOffset + 37) = 0

                        Tag = New Button 'BeingUsed to hold the retun reply array
                        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
                        lblReplyText.ForeColor = Color.Blue

                        lRetVal = MITAREN_MsgBridge.DispatchMsg(lMainArr, 1230, 1330, Me, True, True)

                        If lRetVal = lMainArr.Length Then
                            While Not Tag.GetType.IsArray
                                Application.DoEvents()
                            End While

                            lRetArr = Tag
                            Tag = Nothing

                            ' Here the status text is read from offset 12, not 16 as in the
                            ' new-order branch. RRFlag is set to N rather than read from the
                            ' reply.
                            .Cells(lCnt, cMainGrid.ReplyCode).Text = GetNumber(lRetArr, 8, 4)

                            .Cells(lCnt, cMainGrid.Status).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(lRetArr, 12, 40))

                            If Val(.Cells(lCnt, cMainGrid.ReplyCode).Text) = 0 Then
                                .Cells(lCnt, cMainGrid.NOrderId).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(lRetArr, 72, 16))
                                .Cells(lCnt, cMainGrid.RRFlag).Text = "N"

                                .Cells(lCnt, cMainGrid.NOrderDate).Text = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(lRetArr, 88, 8), False), 1, 10)
                                .Cells(lCnt, cMainGrid.NOrderTime).Text = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(lRetArr, 88, 8), False), 12, 8)

                            End If
                            If Val(.Cells(lCnt, cMainGrid.ReplyCode).Text) = 0 Then lResubCount = lResubCount + 1

                            ' In this branch the status label is updated from the reply, and a
                            ' short send reports a transmission error.
                            UpdateFBStatus(lblReplyImage, lblReplyText, lRetArr)

                        Else 'Add this Status message after reply matching
                            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                        End If
                    End If
                End If

            Next
            ' Runs once after all rows, so the files and pending orders reflect every reply code
            ' just written.
            SaveToFile()
        End With

    End Sub

    ''' <summary>
    ''' Reloads the returned orders from the server. It clears the table, sends the returned-order
    ''' query and then the stop-loss query, waits for each reply and writes each reply to its file.
    ''' Finally it rebuilds the grid from both files. The button stays disabled for the whole run
    ''' unless the form closes mid-wait.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        ' Clearing first leaves the grid empty while the queries run.
        tmpTable.Rows.Clear()

        btnRefresh.Enabled = False

        Dim lMainArr() As Byte
        Dim lCheckStatus As Boolean
        Dim FinalArr() As Byte
        Dim lRetVal As Integer

        lMainArr = GetSendArr_New(PacketRequestId)

        Tag = New Button 'BeingUsed to hold the retun reply array
        ' SocketRcvArr is emptied before sending, because after the wait the saved reply is taken
        ' from it.
        SocketRcvArr = New Byte(-1) {}

        lRetVal = MITAREN_MsgBridge.DispatchMsg(lMainArr, PacketRequestId, PacketReplyId, Me, False, True)

        ' A short send skips the wait and only shows a transmission error; the stop-loss query
        ' below is still sent.
        If lRetVal = lMainArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned Orders Query Sent, Waiting for Reply !")

            Dim tmpSocketRcvArr() As Byte

            ExitFlag = False
            Dim lPacketReceiveFlag As Boolean = False

            ' Waits for the returned-orders reply while pumping messages. Each incoming chunk is
            ' placed in Tag as a byte array, and Tag is then reset to a Button placeholder, so a
            ' non-array Tag means nothing new has arrived. The loop ends only when
            ' UMSRouteObj_UMSArrived sets ExitFlag, the form closes or the gathered bytes total
            ' exactly 72, which is a header with no order records. The wait has no time limit.
            While Not ExitFlag
                If Tag.GetType.IsArray Then
                    tmpSocketRcvArr = Tag
                    Tag = New Button 'reset the Tag

                    If lPacketReceiveFlag = False Then
                        ' The first chunk sizes FinalArr; each later chunk is appended by growing
                        ' the array and copying to its end. Chunks of 72 and 700 bytes give a
                        ' 772-byte array, with the second chunk starting at offset 72.
                        ReDim Preserve FinalArr(0 To tmpSocketRcvArr.GetLength(0) - 1)
                        Array.Copy(tmpSocketRcvArr, 0, FinalArr, 0, tmpSocketRcvArr.GetLength(0))
                    Else
                        ReDim Preserve FinalArr(0 To FinalArr.GetLength(0) + tmpSocketRcvArr.GetLength(0) - 1)
                        Array.Copy(tmpSocketRcvArr, 0, FinalArr, FinalArr.GetLength(0) - tmpSocketRcvArr.GetLength(0), tmpSocketRcvArr.GetLength(0))
                    End If
                    lPacketReceiveFlag = True

                    'copied all the response messages from the array to the FinalArr
                    If FinalArr.GetLength(0) = 72 Then ExitFlag = True

                End If

                Application.DoEvents()
            End While
            ' If the form closed during the wait, the reply node is removed and the method returns
            ' before touching any control. The stop-loss query is then not sent.
            If FormClosingFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If

            ' FinalArr is replaced by SocketRcvArr. The bytes gathered from Tag above serve only
            ' the 72-byte end test.
            FinalArr = SocketRcvArr

            ' An empty SocketRcvArr means no reply data came back.
            lCheckStatus = IIf(FinalArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            If lCheckStatus = True Then
                ' When UpdateFBStatus reports success, the reply is saved. Otherwise an empty
                ' array is saved, so DL_RET_ORD.dat is still rewritten.
                If UpdateFBStatus(lblReplyImage, lblReplyText, FinalArr) = eFBStatus.eFBStatus_Success Then
                    saveRetOrd(FinalArr)
                Else
                    ReDim FinalArr(-1)
                    saveRetOrd(FinalArr)
                End If
            Else
                ' No bytes at all is reported as processed, and the file is rewritten from an
                ' empty array.
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Returned Order Query Processed!")
                ReDim FinalArr(-1)
                saveRetOrd(FinalArr)
            End If
        Else 'Add this Status message after reply matching
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' The stop-loss query repeats the same steps with ids 3010 and 3510, writing
        ' DL_RET_SL_ORD.dat through saveRetSLOrd. Tag and SocketRcvArr are reset first because the
        ' first query used them.
        lMainArr = GetSendArr_New(SLPacketRequestId)

        Tag = New Button 'BeingUsed to hold the retun reply array
        SocketRcvArr = New Byte(-1) {}

        lRetVal = MITAREN_MsgBridge.DispatchMsg(lMainArr, SLPacketRequestId, SLPacketReplyId, Me, False, True)

        If lRetVal = lMainArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Returned SL Orders Query Sent, Waiting for Reply !")

            Dim tmpSocketRcvArr() As Byte

            ' ExitFlag must be cleared again, since the first wait left it True.
            ExitFlag = False
            Dim lPacketReceiveFlag As Boolean = False

            While Not ExitFlag
                If Tag.GetType.IsArray Then
                    tmpSocketRcvArr = Tag
                    Tag = New Button 'reset the Tag

                    If lPacketReceiveFlag = False Then
                        ReDim Preserve FinalArr(0 To tmpSocketRcvArr.GetLength(0) - 1)
                        Array.Copy(tmpSocketRcvArr, 0, FinalArr, 0, tmpSocketRcvArr.GetLength(0))
                    Else
                        ReDim Preserve FinalArr(0 To FinalArr.GetLength(0) + tmpSocketRcvArr.GetLength(0) - 1)
                        Array.Copy(tmpSocketRcvArr, 0, FinalArr, FinalArr.GetLength(0) - tmpSocketRcvArr.GetLength(0), tmpSocketRcvArr.GetLength(0))
                    End If
                    lPacketReceiveFlag = True

                    'copied all the response messages from the array to the FinalArr
                    If FinalArr.GetLength(0) = 72 Then ExitFlag = True

                End If

                Application.DoEvents()
            End While
            ' As above, a close during the wait makes the method return at once.
            If FormClosingFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(SLPacketReplyId)
                Exit Sub
            End If

            FinalArr = SocketRcvArr

            lCheckStatus = IIf(FinalArr.Length = 0, False, True)

            MITAREN_MsgBridge.RemoveMsgNode(SLPacketReplyId)

            If lCheckStatus = True Then
                If UpdateFBStatus(lblReplyImage, lblReplyText, FinalArr) = eFBStatus.eFBStatus_Success Then
                    saveRetSLOrd(FinalArr)
                Else
                    ReDim FinalArr(-1)
                    saveRetSLOrd(FinalArr)
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Returned SL Order Query Processed!")
                ReDim FinalArr(-1)
                saveRetSLOrd(FinalArr)
            End If
        Else 'Add this Status message after reply matching
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        ' The grid is rebuilt from the two files just written, not from the reply arrays, so the
        ' rows shown are the rows saved.
        nFillGridData()

        ' Layout is applied again and the button re-enabled. A close during either wait returns
        ' earlier and skips this.
        ConfMainGrid()
        btnRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' On first display the grid is filled from the files left by the last refresh or resubmission,
    ''' without querying the server.
    ''' </summary>
    Private Sub frmReturnedOrders_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub

    ''' <summary>
    ''' Prints the selected range of the grid. The header string uses the print-header codes of the
    ''' spread control for font and alignment, and titles the report serieswise or clientwise with
    ''' member, trader, date and time. When neither flag is set, RepHeaderStr keeps whatever value
    ''' it already had.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        If Serieswise Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lReturned Orders Report(Serieswise) For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lReturned Orders Report(Clientwise) For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        With pi
            ' The print range is the current selection, from its anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow

            .Header = RepHeaderStr
        End With

        ' A disposed printopts form is replaced with a new one before use.
        If (printopts.IsDisposed) Then
            My.Forms.printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)

    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes one pipe-delimited line per returned order to DL_RET_ORD.dat, replacing the file.
    ''' Each line holds 13 fields: contract id, original quantity, pending quantity, raw integer
    ''' price, reason id, retention, retention days, client type, buy/sell, order type, order id,
    ''' client code and entry time. nFillGridData reads them back by these positions.
    ''' </summary>
    Private Sub saveRetOrd(ByRef ReplyArr() As Byte)

        Dim FileName As String = "DL_RET_ORD.dat"
        Dim lCnt1 As Integer
        Dim lRows As Integer
        Dim lOffsetPos As Integer
        Dim lPacketNo As Integer
        Dim lPacketPos As Integer
        Dim tmpStr As String = ""
        Dim lExCountQty As Integer
        Dim lClosingQtt As Integer

        ' The record count is read from offset 230 of the reply.
        lRows = GetDLRows_New(ReplyArr, eRetOrdReply.OrdDetCount)

        lOffsetPos = 72
        For lCnt1 = 1 To lRows
            ' Four records per packet. Record n lies in packet Int((n-1)/4), in slot n-1-4×packet.
            ' Record 6 is packet 1, slot 1, so its base is RepPacketSize_New plus 117, and its
            ' contract id lies 232 bytes further on.
            lPacketNo = Int((lCnt1 - 1) / 4)
            lPacketPos = ((lPacketNo * RepPacketSize_New) + ((lCnt1 - (lPacketNo * 4) - 1) * 117))

            lExCountQty = 0
            lClosingQtt = 0

            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetOrdReplyDet.ContractId, eRetOrdReplyDet.ContractId_Len).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetOrdReplyDet.OrgOrdQty, eRetOrdReplyDet.OrgOrdQty_Len).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetOrdReplyDet.PendOrdQty, eRetOrdReplyDet.PendOrdQty_Len).ToString & "|"
            ' The price is kept as the raw integer from the packet; nFillGridData divides it by
            ' PriceDenom.
            tmpStr = tmpStr & GetNumberBoth(ReplyArr, lPacketPos + eRetOrdReplyDet.OrdPrice, eRetOrdReplyDet.OrdPrice_Len).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetOrdReplyDet.ReasonId, eRetOrdReplyDet.ReasonId_Len).ToString & "|"
            tmpStr = tmpStr & System.Text.Encoding.UTF8.GetString(ReplyArr, lPacketPos + eRetOrdReplyDet.OrdRetention, eRetOrdReplyDet.OrdRetention_Len).Trim & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetOrdReplyDet.OrdRetentionDays, eRetOrdReplyDet.OrdRetentionDays_Len).ToString & "|"
            ' Single-byte codes are written as the characters they hold.
            tmpStr = tmpStr & Chr(ReplyArr(lPacketPos + eRetOrdReplyDet.ClientType)) & "|"
            tmpStr = tmpStr & Chr(ReplyArr(lPacketPos + eRetOrdReplyDet.BSFlag)) & "|"
            tmpStr = tmpStr & Chr(ReplyArr(lPacketPos + eRetOrdReplyDet.OrdType)) & "|"
            tmpStr = tmpStr & System.Text.Encoding.UTF8.GetString(ReplyArr, (lPacketPos + eRetOrdReplyDet.OrderId), eRetOrdReplyDet.OrderId_Len).Trim & "|"
            tmpStr = tmpStr & System.Text.Encoding.UTF8.GetString(ReplyArr, (lPacketPos + eRetOrdReplyDet.ClientCd), eRetOrdReplyDet.ClientCd_Len).Trim & "|"
            ' Only the time part is kept: the 8 characters from position 12 of the GetTimeStr
            ' result.
            tmpStr = tmpStr & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, (lPacketPos + eRetOrdReplyDet.TimeStamp_Ent), eRetOrdReplyDet.TimeStamp_Ent_Len), False), 12, 8)

            tmpStr = tmpStr & vbCrLf
        Next

        ' False overwrites the file, so a reply with no records leaves an empty file.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & FileName, tmpStr, False)

    End Sub

    Private Sub saveRetOrd_old(ByRef ReplyArr() As Byte)

        Dim FileName As String = "DL_RET_ORD.dat"
        Dim lCnt1 As Integer
        Dim lRows As Integer
        Dim lOffsetPos As Integer
        Dim tmpStr As String = ""
        Dim lExCountQty As Integer
        Dim lClosingQtt As Integer

        lRows = GetDLRows(ReplyArr, FldReply.OrderCount)

        lOffsetPos = 72
        For lCnt1 = 1 To lRows

            lExCountQty = 0
            lClosingQtt = 0

            tmpStr = tmpStr & GetNumber(ReplyArr, lOffsetPos + FldReplyDet.SeriresId, 4).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lOffsetPos + FldReplyDet.OrgOrdQty, 4).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lOffsetPos + FldReplyDet.RetQuantity, 4).ToString & "|"
            tmpStr = tmpStr & GetNumberBoth(ReplyArr, lOffsetPos + FldReplyDet.Price, 4).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lOffsetPos + FldReplyDet.ReasonId, 4).ToString & "|"
            tmpStr = tmpStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.Duration, 4)) & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lOffsetPos + FldReplyDet.NoOfDays, 2).ToString & "|"
            tmpStr = tmpStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.ClientType, 1)) & "|"
            tmpStr = tmpStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.ByeSellFlag, 1)) & "|"
            tmpStr = tmpStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, lOffsetPos + FldReplyDet.TransactType, 1)) & "|"
            tmpStr = tmpStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, (lOffsetPos + FldReplyDet.OrderId), 16)) & "|"
            tmpStr = tmpStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, (lOffsetPos + FldReplyDet.ClientCode), 12)) & "|"
            tmpStr = tmpStr & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, (lOffsetPos + FldReplyDet.TimeStamp), 8), False), 12, 8)


            tmpStr = tmpStr & vbCrLf
            lOffsetPos = lOffsetPos + 65 + 3
            If lCnt1 Mod 6 = 0 Then lOffsetPos = (lCnt1 / 6) * RepPacketSize + 72

        Next

        My.Computer.FileSystem.WriteAllText(PathStr & "\" & FileName, tmpStr, False)


    End Sub

    ''' <summary>
    ''' Does the same as saveRetOrd for stop-loss replies, writing DL_RET_SL_ORD.dat with 14 fields
    ''' per line. It adds the raw protection price after the price, and writes order type, buy/sell
    ''' and client type in that order.
    ''' </summary>
    Private Sub saveRetSLOrd(ByRef ReplyArr() As Byte)

        Dim FileName As String = "DL_RET_SL_ORD.dat"
        Dim lCnt1 As Integer
        Dim lRows As Integer
        Dim lOffsetPos As Integer
        Dim lPacketNo As Integer
        Dim lPacketPos As Integer
        Dim tmpStr As String = ""

        lRows = GetDLRows_New(ReplyArr, eRetOrdReply.OrdDetCount)

        For lCnt1 = 1 To lRows
            ' Three 121-byte records per packet. Record 5 is packet 1, slot 1, based at
            ' RepPacketSize_New plus 121.
            lPacketNo = Int((lCnt1 - 1) / 3)
            lPacketPos = ((lPacketNo * RepPacketSize_New) + ((lCnt1 - (lPacketNo * 3) - 1) * 121))

            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetSLOrdReplyDet.ContractId, eRetSLOrdReplyDet.ContractId_Len).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetSLOrdReplyDet.OrgOrdQty, eRetSLOrdReplyDet.OrgOrdQty_Len).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetSLOrdReplyDet.PendOrdQty, eRetSLOrdReplyDet.PendOrdQty_Len).ToString & "|"
            tmpStr = tmpStr & GetNumberBoth(ReplyArr, lPacketPos + eRetSLOrdReplyDet.OrdPrice, eRetSLOrdReplyDet.OrdPrice_Len).ToString & "|"
            tmpStr = tmpStr & GetNumberBoth(ReplyArr, lPacketPos + eRetSLOrdReplyDet.ProtPrice, eRetSLOrdReplyDet.ProtPrice_Len).ToString & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetSLOrdReplyDet.ReasonId, eRetSLOrdReplyDet.ReasonId_Len).ToString & "|"
            tmpStr = tmpStr & System.Text.Encoding.UTF8.GetString(ReplyArr, lPacketPos + eRetSLOrdReplyDet.OrdRetention, eRetSLOrdReplyDet.OrdRetention_Len).Trim & "|"
            tmpStr = tmpStr & GetNumber(ReplyArr, lPacketPos + eRetSLOrdReplyDet.NoofDays, eRetSLOrdReplyDet.NoofDays_Len).ToString & "|"
            tmpStr = tmpStr & Chr(ReplyArr(lPacketPos + eRetSLOrdReplyDet.OrdType)) & "|"
            tmpStr = tmpStr & Chr(ReplyArr(lPacketPos + eRetSLOrdReplyDet.BSFlag)) & "|"
            tmpStr = tmpStr & Chr(ReplyArr(lPacketPos + eRetSLOrdReplyDet.ClientType)) & "|"
            tmpStr = tmpStr & System.Text.Encoding.UTF8.GetString(ReplyArr, (lPacketPos + eRetSLOrdReplyDet.OrderId), eRetSLOrdReplyDet.OrderId_Len).Trim & "|"
            tmpStr = tmpStr & System.Text.Encoding.UTF8.GetString(ReplyArr, (lPacketPos + eRetSLOrdReplyDet.ClientCd), eRetSLOrdReplyDet.ClientCd_Len).Trim & "|"
            tmpStr = tmpStr & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, (lPacketPos + eRetSLOrdReplyDet.TimeStamp_Ent), eRetSLOrdReplyDet.TimeStamp_Ent_Len), False), 12, 8)

            tmpStr = tmpStr & vbCrLf
        Next

        My.Computer.FileSystem.WriteAllText(PathStr & "\" & FileName, tmpStr, False)

    End Sub


    ''' <summary>
    ''' Loads the two saved files into tmpTable: DL_RET_ORD.dat first, replacing any rows, then
    ''' DL_RET_SL_ORD.dat, whose rows are appended. Each line is split on the pipe and each field is
    ''' placed by its position. Series details come from SeriesArr, and raw prices are divided by
    ''' the series PriceDenom.
    ''' </summary>
    Public Function nFillGridData()
        Dim FileName As String = "DL_RET_ORD.dat"
        Dim filepath As String
        Dim newrow As DataRow
        Dim myreader As StreamReader
        Dim tempstring As String
        Dim linecount As Integer
        Dim mainlinearray As New ArrayList
        Dim SumStr As String
        Dim StrArr() As String

        ' Field positions in a DL_RET_ORD.dat line, matching the order written by saveRetOrd and
        ' SaveToFile.
        Const SeriesCode As Integer = 0
        Const ReturnQty As Integer = 1
        Const TotQqty As Integer = 2
        Const Price As Integer = 3
        Const Reason As Integer = 4
        Const Retention As Integer = 5
        Const Days As Integer = 6
        Const ClientType As Integer = 7
        Const BSFlag As Integer = 8
        Const TransType As Integer = 9
        Const OrderId As Integer = 10
        Const ClientId As Integer = 11
        Const Time As Integer = 12

        Dim SeriesId, RetQty, TotQty, ReasonId As Integer
        Dim lTransCode, lClientType As String

        filepath = PathStr & "\" & FileName

        linecount = 0

        ' A file that does not exist is skipped without error.
        If File.Exists(filepath) Then
            myreader = New StreamReader(filepath)

            tempstring = myreader.ReadLine()

            While tempstring IsNot Nothing
                mainlinearray.Add(tempstring)
                tempstring = myreader.ReadLine()
                linecount = linecount + 1
            End While
            myreader.Close()

            ' The clear sits inside this block, so existing rows are dropped only when
            ' DL_RET_ORD.dat exists.
            tmpTable.Rows.Clear()
            For linecount = 0 To mainlinearray.Count - 1
                SumStr = mainlinearray(linecount).ToString
                StrArr = SumStr.Split("|")
                SeriesId = Val(StrArr(SeriesCode))
                ' Each row uses the index from FindSeriesArrIndex directly, so the series id from
                ' the file is expected to be present in SeriesArr.
                IdxSeriesArr = FindSeriesArrIndex(SeriesId)

                newrow = tmpTable.NewRow
                newrow("SelFlag") = False
                ' Any code other than B is shown as Sell.
                newrow("BuySell") = IIf(StrArr(BSFlag).ToString = "B", "Buy", "Sell")
                newrow("SeriesCode") = SeriesId
                newrow("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
                newrow("ProductCode") = GetProductName(SeriesArr(IdxSeriesArr).ProdId)
                newrow("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
                ' Maturity comes from the series expiry date.
                newrow("Maturity") = SeriesArr(IdxSeriesArr).SeriesExpDate

                ' Only series of product type CO get Call/Put and a strike price. The strike is
                ' held in hundredths, so 1250 shows as 12.50.
                If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    newrow("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    newrow("StrikePrice") = CStr(Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00"))
                End If

                RetQty = Val(StrArr(ReturnQty))
                TotQty = Val(StrArr(TotQqty))
                ' The grid quantity is field 2, the pending quantity written by saveRetOrd.
                newrow("ReturnedQuantity") = Val(StrArr(TotQqty))
                ' Example: a stored price of 12550 with a PriceDenom of 100 becomes 125.5.
                newrow("Price") = Val(StrArr(Price)) / SeriesArr(IdxSeriesArr).PriceDenom

                newrow("Retention") = StrArr(Retention).ToString
                If newrow("Retention") = "GFD" Then newrow("Days") = Val(StrArr(Days))

                newrow("OrderId") = StrArr(OrderId).ToString
                lTransCode = StrArr(TransType).ToString
                newrow("OrderType") = GetOrderTypeName(lTransCode, False)
                lClientType = StrArr(ClientType).ToString
                If lClientType = "N" Then
                    newrow("ClientType") = "Normal"
                ElseIf lClientType = "O" Then
                    newrow("ClientType") = "OWN"
                ElseIf lClientType = "I" Then
                    newrow("ClientType") = "Institutional"
                End If
                newrow("ClientCode") = StrArr(ClientId).ToString
                newrow("Time") = StrArr(Time).ToString
                ReasonId = Val(StrArr(Reason))
                ' The reason code is turned into text for display, and the number is also kept in
                ' the hidden ReasonCode column.
                newrow("ReasonId") = GetReasonForRetOrd(ReasonId)
                ' Loaded rows start with ReplyCode -1 and empty result fields. SaveToFile
                ' therefore keeps them in the returned-order file until a resubmission returns 0.
                newrow("ReplyCode") = -1
                newrow("Status") = ""
                newrow("ReasonCode") = ReasonId
                newrow("NOrderId") = ""
                newrow("RRFlag") = ""
                newrow("NOrderDate") = ""
                newrow("NOrderTime") = ""

                tmpTable.Rows.Add(newrow)
            Next
            ConfMainGrid()
        End If

        ' The stop-loss file is appended to the same table without clearing it first.
        FileName = "DL_RET_SL_ORD.dat"
        filepath = PathStr & "\" & FileName

        linecount = 0
        mainlinearray = New ArrayList
        If File.Exists(filepath) Then
            myreader = New StreamReader(filepath)

            tempstring = myreader.ReadLine()

            While tempstring IsNot Nothing
                mainlinearray.Add(tempstring)
                tempstring = myreader.ReadLine()
                linecount = linecount + 1
            End While
            myreader.Close()

            For linecount = 0 To mainlinearray.Count - 1
                SumStr = mainlinearray(linecount).ToString
                StrArr = SumStr.Split("|")
                ' Positions follow saveRetSLOrd: 0 series, 1 and 2 quantities, 3 price, 4
                ' protection, 5 reason, 6 retention, 7 days, 8 order type, 9 buy/sell, 10 client
                ' type, 11 order id, 12 client code, 13 time.
                SeriesId = Val(StrArr(0))
                IdxSeriesArr = FindSeriesArrIndex(SeriesId)

                newrow = tmpTable.NewRow
                newrow("SelFlag") = False
                newrow("BuySell") = IIf(StrArr(9).ToString = "B", "Buy", "Sell")
                newrow("SeriesCode") = SeriesId
                newrow("Symbol") = SeriesArr(IdxSeriesArr).SeriesCode
                newrow("ProductCode") = GetProductName(SeriesArr(IdxSeriesArr).ProdId)
                newrow("AssetCode") = GetAssetCode(SeriesArr(IdxSeriesArr).ProdId)
                newrow("Maturity") = SeriesArr(IdxSeriesArr).SeriesExpDate

                If SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    newrow("CallPut") = IIf(SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    newrow("StrikePrice") = CStr(Format(SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00"))
                End If

                ' Protection is filled only for these stop-loss rows, scaled the same way as the
                ' price.
                newrow("Protection") = Val(StrArr(4)) / SeriesArr(IdxSeriesArr).PriceDenom

                RetQty = Val(StrArr(1))
                TotQty = Val(StrArr(2))
                newrow("ReturnedQuantity") = Val(StrArr(2))
                newrow("Price") = Val(StrArr(3)) / SeriesArr(IdxSeriesArr).PriceDenom

                newrow("Retention") = StrArr(6).ToString
                If newrow("Retention") = "GFD" Then newrow("Days") = Val(StrArr(7))

                newrow("OrderId") = StrArr(11).ToString
                lTransCode = StrArr(8).ToString
                newrow("OrderType") = GetOrderTypeName(lTransCode, False)
                lClientType = StrArr(10).ToString
                If lClientType = "N" Then
                    newrow("ClientType") = "Normal"
                ElseIf lClientType = "O" Then
                    newrow("ClientType") = "OWN"
                ElseIf lClientType = "I" Then
                    newrow("ClientType") = "Institutional"
                End If
                newrow("ClientCode") = StrArr(12).ToString
                newrow("Time") = StrArr(13).ToString
                ReasonId = Val(StrArr(5))
                newrow("ReasonId") = GetReasonForRetOrd(ReasonId)
                newrow("ReplyCode") = -1
                newrow("Status") = ""
                newrow("ReasonCode") = ReasonId
                newrow("NOrderId") = ""
                newrow("RRFlag") = ""
                newrow("NOrderDate") = ""
                newrow("NOrderTime") = ""

                tmpTable.Rows.Add(newrow)
            Next
            ConfMainGrid()
        End If

        ' As in FillGridData, each grid row is coloured from its own Buy/Sell cell.
        For linecount = 0 To MainGrid.Sheets(0).RowCount - 1
            MainGrid.Sheets(0).Rows(linecount).ForeColor = IIf(MainGrid.Sheets(0).Cells(linecount, cMainGrid.BuySale).Text = ("Sell"), Color.Red, Color.Blue)
        Next

    End Function

    ''' <summary>
    ''' Rewrites the returned-order files from the grid after a resubmission and moves accepted rows
    ''' to the pending-order files. A row whose hidden reply code, cell 20, is not 0 is written back
    ''' as a returned order; this includes the -1 of rows never resubmitted. A row with reply 0 is
    ''' hidden and appended to a pending-order file. Cells are addressed by number: 1 Buy/Sell, 8
    ''' quantity, 9 price, 10 protection, 11 retention, 12 days, 13 order id, 14 order type, 15
    ''' client type, 16 client code, 17 time, 21 series id, 22 reason code.
    ''' </summary>
    Function SaveToFile()
        Dim lCnt As Integer
        Dim lStr As String
        Dim lSLStr As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim slsb As StringBuilder = New StringBuilder()
        Dim lSeriesCount As Integer

        With MainGrid.Sheets(0)
            For lCnt = 0 To .RowCount - 1
                If Not Val(.Cells(lCnt, 20).Text) = 0 Then

                    lSeriesCount = Val(MainGrid.Sheets(0).Cells(lCnt, cMainGrid.SeriesCode).Text)
                    IdxSeriesArr = FindSeriesArrIndex(CInt(lSeriesCount))

                    ' Rows whose order type text starts with SL-N use the 14-field stop-loss
                    ' layout; all others use the 13-field layout.
                    If Not Mid(.Cells(lCnt, 14).Text, 1, 4) = "SL-N" Then
                        ' The line layout matches saveRetOrd, so nFillGridData can read it back.
                        ' The quantity is written twice, in the original and pending positions.
                        ' The price is turned back into its raw integer: 12.5 with a PriceDenom of
                        ' 100 gives 1250.
                        lStr = Trim(.Cells(lCnt, 21).Text) & "|" 'Order Book Token is SeriesId
                        lStr = lStr & Trim(.Cells(lCnt, 8).Text) & "|" 'Orginal Qty here Return Qty
                        lStr = lStr & Trim(.Cells(lCnt, 8).Text) & "|" 'Last Traded Qty here Return Qty
                        lStr = lStr & (Val(.Cells(lCnt, 9).Text) * SeriesArr(IdxSeriesArr).PriceDenom).ToString & "|" 'Price entered
                        lStr = lStr & Trim(.Cells(lCnt, 22).Text) & "|" 'Reason Id
                        lStr = lStr & .Cells(lCnt, 11).Text & "|" 'Retention

                        lStr = lStr & Trim(.Cells(lCnt, 12).Text) & "|" 'Display Qty here NoOfDays
                        lStr = lStr & Mid(.Cells(lCnt, 15).Text, 1, 1) & "|" 'ClientType
                        lStr = lStr & Mid(.Cells(lCnt, 1).Text, 1, 1) & "|" 'Buy/Sell
                        ' GetOrderType turns the displayed order type back into its code for the
                        ' file.
                        lStr = lStr & GetOrderType(.Cells(lCnt, 14).Text) & "|" 'Transaction No 

                        lStr = lStr & .Cells(lCnt, 13).Text & "|" 'Order Id
                        lStr = lStr & .Cells(lCnt, 16).Text & "|" 'Client ID
                        lStr = lStr & .Cells(lCnt, 17).Text 'Time

                        lStr = lStr & vbCrLf
                        sb.Append(lStr)

                    Else
                        ' Stop-loss layout matching saveRetSLOrd, with the protection price scaled
                        ' back the same way as the price.
                        lSLStr = Trim(.Cells(lCnt, 21).Text) & "|" 'Order Book Token is SeriesId
                        lSLStr = lSLStr & Trim(.Cells(lCnt, 8).Text) & "|" 'Orginal Qty here Return Qty
                        lSLStr = lSLStr & Trim(.Cells(lCnt, 8).Text) & "|" 'Last Traded Qty here Return Qty
                        lSLStr = lSLStr & (Val(.Cells(lCnt, 9).Text) * SeriesArr(IdxSeriesArr).PriceDenom).ToString & "|" 'Price
                        lSLStr = lSLStr & (Val(.Cells(lCnt, 10).Text) * SeriesArr(IdxSeriesArr).PriceDenom).ToString & "|" 'Protect Stock Price
                        lSLStr = lSLStr & Trim(.Cells(lCnt, 22).Text) & "|" 'Reason Id
                        lSLStr = lSLStr & .Cells(lCnt, 11).Text & "|" 'Retention
                        lSLStr = lSLStr & Trim(.Cells(lCnt, 12).Text) & "|" 'NoofDays
                        lSLStr = lSLStr & GetOrderType(.Cells(lCnt, 14).Text) & "|" 'Transaction No
                        lSLStr = lSLStr & Mid(.Cells(lCnt, 1).Text, 1, 1) & "|" 'Buy/Sell
                        lSLStr = lSLStr & Mid(.Cells(lCnt, 15).Text, 1, 1) & "|" 'ClientType
                        lSLStr = lSLStr & .Cells(lCnt, 13).Text & "|" 'Order Id
                        lSLStr = lSLStr & .Cells(lCnt, 16).Text & "|" 'Client ID
                        lSLStr = lSLStr & .Cells(lCnt, 17).Text 'Time 


                        lSLStr = lSLStr & vbCrLf
                        slsb.Append(lSLStr)

                    End If
                Else
                    ' The Visible check moves an accepted row only once; after it is hidden, later
                    ' calls skip it.
                    If .Rows(lCnt).Visible = True Then
                        .Rows(lCnt).Visible = False
                        If Not Mid(.Cells(lCnt, 14).Text, 1, 4) = "SL-N" Then
                            SaveToPendOrder(lCnt)
                        Else
                            SaveToSLPendOrder(lCnt)
                        End If
                        ' After each move the pending-order file is read again through
                        ' Start.ReReadPendOrdFile.
                        Start.ReReadPendOrdFile()
                    End If
                End If
            Next

            ' Both files are overwritten with the rows kept, and become empty when none are kept.
            ' The stop-loss lines go to the file named by RetStockLSFileName.
            My.Computer.FileSystem.WriteAllText(PathStr & "\" & "DL_RET_ORD.dat", sb.ToString, False)

            My.Computer.FileSystem.WriteAllText(PathStr & "\" & RetStockLSFileName, slsb.ToString, False)
        End With

    End Function
    ''' <summary>
    ''' Appends one accepted new-order row to DL_PEND_ORD.dat. It takes the new order id (cell 23),
    ''' the reply flag (24) and the new order time (26) from the resubmission reply. These join the
    ''' series id, the quantity twice, the raw price, days, buy/sell, the order type code,
    ''' retention, client code and client type.
    ''' </summary>
    Function SaveToPendOrder(ByVal tmpRowId As Integer)

        Dim FileName As String = PathStr & "\" & "DL_PEND_ORD.dat"
        Dim lStr As String = ""
        Dim lSeriesCount As Integer

        With MainGrid.Sheets(0)

            lSeriesCount = Val(.Cells(tmpRowId, 21).Text)
            IdxSeriesArr = FindSeriesArrIndex(CInt(lSeriesCount))
            lStr = lStr & .Cells(tmpRowId, 21).Text & "|" 'Order Book Token is SeriesId
            lStr = lStr & .Cells(tmpRowId, 8).Text & "|" 'Orginal Qty here Return Qty
            lStr = lStr & .Cells(tmpRowId, 8).Text & "|" 'Last Traded Qty here Return Qty
            ' The price is taken from the cell's Value rather than its text before being scaled by
            ' PriceDenom.
            lStr = lStr & (.Cells(tmpRowId, 9).Value * SeriesArr(IdxSeriesArr).PriceDenom).ToString & "|" 'Price entered
            lStr = lStr & .Cells(tmpRowId, 12).Text & "|" 'Display Qty here NoOfDays
            lStr = lStr & Mid(.Cells(tmpRowId, 1).Text, 1, 1) & "|" 'Buy/Sell
            lStr = lStr & GetOrderType(.Cells(tmpRowId, 14).Text) & "|" 'Transaction No
            lStr = lStr & .Cells(tmpRowId, 23).Text & "|" 'Order Id
            lStr = lStr & .Cells(tmpRowId, 11).Text & "|" 'Retention
            lStr = lStr & .Cells(tmpRowId, 16).Text & "|" 'Client ID
            lStr = lStr & Mid(.Cells(tmpRowId, 15).Text, 1, 1) & "|" 'ClientType
            lStr = lStr & Mid(.Cells(tmpRowId, 24).Text, 1, 1) & "|"
            lStr = lStr & .Cells(tmpRowId, 26).Text 'Trading Time

            lStr = lStr & vbCrLf
        End With
        ' True appends, so pending orders already in the file are kept.
        My.Computer.FileSystem.WriteAllText(FileName, lStr, True)

    End Function
    ''' <summary>
    ''' Appends one accepted stop-loss row to DL_PEND_SL_ORD.dat. The line holds the series id, the
    ''' quantity twice, the raw price and stop-loss price, retention, days, the order type code,
    ''' buy/sell, client type, the new order id and the new order time.
    ''' </summary>
    Function SaveToSLPendOrder(ByVal tmpRowId As Integer)

        Dim FileName As String = PathStr & "\" & "DL_PEND_SL_ORD.dat"
        Dim lStr As String = ""
        Dim lSeriesCount As Integer

        With MainGrid.Sheets(0)

            lSeriesCount = Val(.Cells(tmpRowId, 21).Text)
            IdxSeriesArr = FindSeriesArrIndex(CInt(lSeriesCount))
            lStr = lStr & .Cells(tmpRowId, 21).Text & "|" 'Order Book Token is SeriesId
            lStr = lStr & .Cells(tmpRowId, 8).Text & "|" 'Orginal Qty here Return Qty
            lStr = lStr & .Cells(tmpRowId, 8).Text & "|" 'Last Traded Qty here Return Qty
            lStr = lStr & (.Cells(tmpRowId, 9).Value * SeriesArr(IdxSeriesArr).PriceDenom).ToString & "|" 'Price entered
            lStr = lStr & (.Cells(tmpRowId, 10).Value * SeriesArr(IdxSeriesArr).PriceDenom).ToString & "|" 'Stop Loss price
            lStr = lStr & .Cells(tmpRowId, 11).Text & "|" 'Retention
            lStr = lStr & .Cells(tmpRowId, 12).Text & "|" 'NoofDays
            lStr = lStr & GetOrderType(.Cells(tmpRowId, 14).Text) & "|" 'Transaction No
            lStr = lStr & Mid(.Cells(tmpRowId, 1).Text, 1, 1) & "|" 'Buy/Sell
            lStr = lStr & Mid(.Cells(tmpRowId, 15).Text, 1, 1) & "|" 'ClientType
            lStr = lStr & .Cells(tmpRowId, 23).Text & "|" 'Order ID
            lStr = lStr & .Cells(tmpRowId, 16).Text & "|" 'ClientID
            lStr = lStr & .Cells(tmpRowId, 26).Text 'Trading Time

            lStr = lStr & vbCrLf
        End With
        ' True appends to the file, as in SaveToPendOrder.
        My.Computer.FileSystem.WriteAllText(FileName, lStr, True)

    End Function
#End Region

    ''' <summary>
    ''' Escape on key release also closes the form.
    ''' </summary>
    Private Sub frmReturnedOrders_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Switches grouping on or off through Utility.SetGrouping, then applies the grid layout again.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Applies the policy chosen in the combo box to the current grouping.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid skin. It always returns True.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor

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

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnResubmit.ForeColor = clsCustColor.ActionButton_ForeColor
        btnResubmit.BackColor = clsCustColor.ActionButton_BackColor
        btnSelectAll.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSelectAll.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        BtnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnClose.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
