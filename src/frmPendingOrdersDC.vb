' Shows the trader's pending delivery-contract orders in a Spread grid and lets the user refresh,
' modify, remove, filter, group, print and export them. A refresh sends a query through
' MITAREN_MsgBridge and waits for the reply while pumping events. It then decodes each
' fixed-layout order record into a pipe-separated line of DL_PEND_ORD_DC.dat, and nFillGridData
' rebuilds tmpTable, the grid's data source, from that file. Modify and remove build byte requests
' at the offsets in the enums below and block until a reply byte array appears in Me.Tag; on
' success they update the grid and rewrite the file through SaveToFile. The file is the state
' shared by refresh, load, modify and remove, so its field order must stay the same in
' savePendOrdDC_New, nFillGridData and SaveToFile.
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Excel

Public Class frmPendingOrdersDC
    ''' <summary>
    ''' Receives messages of the type registered in Load. It is added to
    ''' MITAREN_MsgBridge.UMSRouteRegister on load and removed on close, and its UMSArrived event is
    ''' what ends the refresh wait.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Data source of the grid. Load creates its columns in the same order as cMainGrid, so an
    ''' index from that enum addresses the matching field both in the table and in the sheet.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column the grid cursor was last in; LeaveCell compares against it so the search label is
    ''' cleared only when the column actually changes.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Pending Orders (Delivery Contract)"
    Dim FormName_Report As String = "Pending Orders For Delivery Contract"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click; set by UMSRouteObj_UMSArrived when the reply notice
    ''' comes in, and by FormClosing.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Raised once the form starts closing, so a refresh that is still waiting returns without
    ''' touching the file, the grid or the buttons.
    ''' </summary>
    Dim FormClosingFlag As Boolean
    ''' <summary>
    ''' Choose which title BtnPrint puts in the report header; Serieswise is tested first, and when
    ''' neither is set the header string from the previous print is kept.
    ''' </summary>
    Public Clientwise As Boolean
    Public Serieswise As Boolean
    Dim ModiFlag As Integer = 0
    ''' <summary>
    ''' Grid row being modified; set on the first Change click, read by SubmitModiOrders, and reset
    ''' to -1 after the second click.
    ''' </summary>
    Dim CurrRow As Integer = -1
    ''' <summary>
    ''' Snapshot of the row's editable values taken when the modify form opens. SubmitModiOrders
    ''' puts these back if the change is not confirmed, and OrgQty is also the base from which the
    ''' quantity difference is sent.
    ''' </summary>
    Dim OrgQty As Integer
    Dim OrgPrice As Decimal
    Dim OrgProPrice As Decimal
    Dim OrgRetation As String
    Dim OrgRetetionDays As Integer
    ''' <summary>
    ''' Request and reply message codes for a modification; both go to DispatchMsg, and the reply
    ''' code is later removed with RemoveMsgNode.
    ''' </summary>
    Dim PendOrdModiPackRqstId As Object = 4002
    Dim PendOrdModiPackRplyId As Object = 4502
    ''' <summary>
    ''' Index scratch shared by several methods; nFillGridData, SaveToFile, SubmitModiOrders and
    ''' btnChange_Click each reassign it before reading it.
    ''' </summary>
    Dim IdxSeriesDCArr As Integer
    Dim IdxSeriesArr As Integer
#Region " Enum "
    ''' <summary>
    ''' Byte offsets into the modify request, each followed by its length. Every field starts where
    ''' the previous one ends: OrdDays at 82 with length 2 puts OrderId at 84, and OrderId's 25
    ''' bytes put OrdRetention at 109. Changing one length means shifting every later offset.
    ''' </summary>
    Public Enum eOrderDCModReq
        ContractId = 70
        OrdQty = 74
        OrdPrice = 78
        OrdDays = 82
        OrderId = 84
        OrdRetention = 109
        ClientCd = 112
        ClientType = 137
        BSFlag = 138
        OrdType = 139
        FutContractId = 140
        OrderTimeTick = 144

        ContractId_Len = 4
        OrdQty_Len = 4
        OrdPrice_Len = 4
        OrdDays_Len = 2
        OrderId_Len = 25
        OrdRetention_Len = 3
        ClientCd_Len = 25
        ClientType_Len = 1
        BSFlag_Len = 1
        OrdType_Len = 1
        FutContractId_Len = 4
        OrderTimeTick_Len = 8
    End Enum
    Public Enum eOrderDCModReply
        ContractId = 230
        OrderId = 234
        TimeStamp = 259
        NewPendQty = 267
        NewOrdQty = 271
        NewPrice = 275
        NewOrdTimeTick = 279
        OrgOrdTimeTick = 287

        ContractId_Len = 4
        OrderId_Len = 25
        TimeStamp_Len = 8
        NewPendQty_Len = 4
        NewOrdQty_Len = 4
        NewPrice_Len = 4
        NewOrdTimeTick_Len = 8
        OrgOrdTimeTick_Len = 8
    End Enum
    ''' <summary>
    ''' Offsets of the delete request filled by RemoveData; the one-byte flags at 99 and 100 sit
    ''' right after the 25-byte OrderId that starts at 74.
    ''' </summary>
    Public Enum eOrderDCDelReq
        ContractId = 70
        OrderId = 74
        BSFlag = 99
        OrdType = 100
        FutContractId = 101

        ContractId_Len = 4
        OrderId_Len = 25
        BSFlag_Len = 1
        OrdType_Len = 1
        FutContractId_Len = 4
    End Enum
    Public Enum eOrderDCDelReply
        ContractId = 230
        AffectedQty = 234
        OrderId = 238

        ContractId_Len = 4
        AffectedQty_Len = 4
        OrderId_Len = 25
    End Enum
    ''' <summary>
    ''' Offset of the sequence number in the pending-order query; btnRefresh_Click writes 0 there.
    ''' </summary>
    Public Enum ePendOrdDCReq
        LastOrderSeqNo = 70
        LastOrderSeqNo_Len = 4
    End Enum
    ''' <summary>
    ''' OrdDetCount is the offset handed to GetDLRows_New to read the number of order records in the
    ''' reply.
    ''' </summary>
    Public Enum ePendOrdDCReply
        OrdDetCount = 230
        OrdDetCount_Len = 2
        TotalLen = 2
    End Enum
    ''' <summary>
    ''' Layout of one pending-order record. The offsets are for the first record of a reply packet,
    ''' and savePendOrdDC_New adds a per-record offset to them. TotalLen 121 equals FutContractId's
    ''' 349 plus its 4 bytes minus the first offset 232, so it must change with any field.
    ''' </summary>
    Public Enum ePendOrdReplyDCDet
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
        OrdSeqNo = 325
        CTCLTermId = 329
        FutContractId = 349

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
        OrdSeqNo_Len = 4
        CTCLTermId_Len = 20
        FutContractId_Len = 4

        TotalLen = 121
    End Enum
    Public Enum PendOrdModiReply
        MsgType = 4
        MsgTag = 8
        ReplyCode = 12
        ReplyText = 16
        MembCode = 56
        TraderCode = 63
        SeriesId = 70
        OrderId = 74
        TimeStmp = 90
        TotalSize = 98
    End Enum
    Public Enum PendOrdModiRqst
        MsgType = 4
        MsgTag = 8
        SerriesId = 12
        Qty = 16
        Price = 20
        NoDays = 24
        OrderId = 26
        Duration = 42
        ClientCode = 46
        ClientType = 58
        BuySell = 59
        OrdType = 60
        RiskReducing = 61
        TotalSize = 62
    End Enum
    ''' <summary>
    ''' Grid column indexes, which must match the order of the columns added to tmpTable in Load.
    ''' Columns from SeriesId onward are hidden and carry the ids, the order type letter and the
    ''' modify reply code used by change, remove and save.
    ''' </summary>
    Public Enum cMainGrid
        BuySell = 0
        DCSymbol = 1
        FCSymbol = 2
        Quantity = 3
        Price = 4
        Protection = 5
        Retention = 6
        RetentionDays = 7
        OrderId = 8
        OrderType = 9
        ClientType = 10
        Client = 11
        RRFlag = 12
        Time = 13
        SeriesId = 14
        FSeriesId = 15
        OrderTypeInit = 16
        ReplyCode = 17
        TotCols = 18
    End Enum

#End Region

    ''' <summary>
    ''' Closes the modify form first, then raises both flags so a refresh still looping in DoEvents
    ''' exits. Finally it unregisters the route so UMSArrived no longer fires for this form.
    ''' </summary>
    Private Sub frmPendingOrders_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        frmOrderDCMod.Close()
        getFormPosition(Me)
        FormClosingFlag = True
        ExitFlag = True
        MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub
    ''' <summary>
    ''' Escape closes the form. The other cases call the same handlers the buttons use, so their row
    ''' checks and confirmations still apply.
    ''' </summary>
    Private Sub frmPendingOrders_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.F1 And e.Shift And Me.btnRemove.Enabled = True
                Call btnRemove_Click(Me.btnRemove, New System.EventArgs)
            Case Keys.Delete And Me.btnRemove.Enabled = True
                Call btnRemove_Click(Me.btnRemove, New System.EventArgs)
            Case Keys.F2 And e.Shift
                Call btnChange_Click(Nothing, Nothing)
            Case Keys.F3 And e.Shift And btnRemoveAll.Enabled = True
                Call btnRemoveAll_Click(Me.btnRemoveAll, New System.EventArgs)
        End Select
    End Sub
    ''' <summary>
    ''' Registers for message type 1605 before anything else so a refresh reply notice can reach
    ''' UMSRouteObj_UMSArrived, then creates the table columns in cMainGrid order.
    ''' </summary>
    Private Sub frmPendingOrders_Load(sender As Object, e As EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()

        Dim tmpCol As New DataColumn
        UMSRouteObj.RegisterUMSType(1605)
        MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Each block adds one column. Text columns get a MaxLength, and the numeric ones are typed
        ' Int32 or Decimal, so values read back through a cell's Value are numbers.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "BuySell"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 5
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "DCSymbol"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 40
        tmpTable.Columns.Add(tmpCol)


        tmpCol = New DataColumn
        tmpCol.ColumnName = "FCSymbol"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 40
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Quantity"
        tmpCol.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Price"
        tmpCol.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Protection"
        tmpCol.DataType = Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Retention"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 5
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "RetentionDays"
        tmpCol.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderId"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderType"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 15
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ClientType"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 15
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Client"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 25
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "RRFlag"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 1
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "Time"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 8
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "SeriesId"
        tmpCol.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "FSeriesId"
        tmpCol.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "OrderTypeInit"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 1
        tmpTable.Columns.Add(tmpCol)

        ' ReplyCode holds the modify reply code; nFillGridData fills it with -1 to mean no reply
        ' yet.
        tmpCol = New DataColumn
        tmpCol.ColumnName = "ReplyCode"
        tmpCol.DataType = Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpCol)


        ' The table is bound only after all its columns exist; the sheet then allows sorting on
        ' every column and sorts on Buy/Sell at first.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ' ConfMainGrid runs after binding because it formats the bound columns by index.
        ConfMainGrid()
        LastCol = 0

    End Sub
    ''' <summary>
    ''' Applies headers, widths, alignment, cell types and hidden columns to the sheet. It is run
    ''' again after every reload and grouping change so that this formatting is put back on the
    ''' rebuilt columns.
    ''' </summary>
    Function ConfMainGrid()
        Dim CellNumFour As New NumberCellType
        Dim CellNumSix As New NumberCellType
        Dim CellNumRate As New NumberCellType
        Dim CellDateDay As New DateTimeCellType
        Dim CellTimeHrMin As New DateTimeCellType
        Dim CellInteger As New NumberCellType
        Dim CellCombo As New ComboBoxCellType
        Dim CellBool As New NumberCellType

        ' Choices of the Retention column; the modify form's retention box is set by index, with
        ' GFD at 0.
        CellCombo.Items = New String() {"GFD", "IOC"}

        'Default : Remove Tab and Esc characterics In InputMap ......... 
        Dim im As New InputMap
        ' Tab and Escape are mapped to no action while the grid has focus, so the grid does not
        ' use up Escape and the form's KeyDown can close the window.
        im = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        im.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        im = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        im.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        CellTimeHrMin.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        CellTimeHrMin.UserDefinedFormat = "dd MMM"
        CellDateDay.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.TimeOnly

        ' Price and trigger price both show four decimals through their own cell types, and
        ' Quantity uses whole numbers up to 999999.
        CellNumFour.DecimalPlaces = 2
        CellNumFour.MaximumValue = 999999999999.99
        CellNumSix.DecimalPlaces = 4
        CellNumSix.MaximumValue = 9999999999.9999
        CellNumRate.DecimalPlaces = 4
        CellNumRate.MaximumValue = 9999999999.9999

        CellInteger.DecimalPlaces = 0
        CellInteger.MaximumValue = 999999

        CellBool.DecimalPlaces = 0
        CellBool.MaximumValue = 1

        CellCombo.MaxLength = 5

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1

            'Buy/Sell
            .ColumnHeader.Cells(0, cMainGrid.BuySell).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, cMainGrid.BuySell).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuySell).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.BuySell).Width = 70
            .Columns(cMainGrid.BuySell).VerticalAlignment = CellVerticalAlignment.Center

            'DC Symbol
            .ColumnHeader.Cells(0, cMainGrid.DCSymbol).Text = "DC Symbol"
            .ColumnHeader.Cells(0, cMainGrid.DCSymbol).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.DCSymbol).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.DCSymbol).Width = 200
            .Columns(cMainGrid.DCSymbol).VerticalAlignment = CellVerticalAlignment.Center

            'Fut Symbol
            .ColumnHeader.Cells(0, cMainGrid.FCSymbol).Text = "FC Symbol"
            .ColumnHeader.Cells(0, cMainGrid.FCSymbol).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.FCSymbol).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FCSymbol).Width = 200
            .Columns(cMainGrid.FCSymbol).VerticalAlignment = CellVerticalAlignment.Center

            'Quantity
            .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).Width = 70
            .Columns(cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Quantity).CellType = CellInteger

            'Price
            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = CellNumSix

            'Trigger Price
            .ColumnHeader.Cells(0, cMainGrid.Protection).Text = "Trigger Price"
            .ColumnHeader.Cells(0, cMainGrid.Protection).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Protection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Protection).Width = 110
            .Columns(cMainGrid.Protection).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Protection).CellType = CellNumRate

            'Retention
            .ColumnHeader.Cells(0, cMainGrid.Retention).Text = "Retention"
            .ColumnHeader.Cells(0, cMainGrid.Retention).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Retention).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Retention).Width = 80
            .Columns(cMainGrid.Retention).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Retention).CellType = CellCombo

            'No Days
            .ColumnHeader.Cells(0, cMainGrid.RetentionDays).Text = "Days"
            .ColumnHeader.Cells(0, cMainGrid.RetentionDays).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.RetentionDays).VerticalAlignment = CellVerticalAlignment.Center
            ' Days is hidden, but its value is still copied to the modify form for GFD orders and
            ' written back to the file.
            .Columns(cMainGrid.RetentionDays).Width = 0
            .Columns(cMainGrid.RetentionDays).Visible = False
            .Columns(cMainGrid.RetentionDays).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RetentionDays).CellType = CellBool

            'Order ID
            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 200
            .Columns(cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

            'OrderType
            .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = "Order Type"
            .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderType).Width = 120
            .Columns(cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center

            'Client Type
            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 80
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

            'Client Code
            .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Client).Width = 200
            .Columns(cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center

            'RRFlag
            .ColumnHeader.Cells(0, cMainGrid.RRFlag).Text = "RR Flag"
            .ColumnHeader.Cells(0, cMainGrid.RRFlag).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.RRFlag).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.RRFlag).Width = 70
            .Columns(cMainGrid.RRFlag).VerticalAlignment = CellVerticalAlignment.Center

            'Time
            .ColumnHeader.Cells(0, cMainGrid.Time).Text = "Time"
            .ColumnHeader.Cells(0, cMainGrid.Time).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Time).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.Time).Width = 130
            .Columns(cMainGrid.Time).VerticalAlignment = CellVerticalAlignment.Center


            'Hidden Column
            'Contract Id
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).Text = ""
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).VerticalAlignment = CellVerticalAlignment.Center
            ' Hidden columns get width 0 as well as Visible False; btnChange_Click, RemoveData and
            ' SaveToFile read them by index.
            .Columns(cMainGrid.SeriesId).Width = 0
            .Columns(cMainGrid.SeriesId).Visible = False
            .Columns(cMainGrid.SeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesId).CellType = CellInteger

            'Future Contract Id
            .ColumnHeader.Cells(0, cMainGrid.FSeriesId).Text = ""
            .ColumnHeader.Cells(0, cMainGrid.FSeriesId).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.FSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FSeriesId).Width = 0
            .Columns(cMainGrid.FSeriesId).Visible = False
            .Columns(cMainGrid.FSeriesId).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.FSeriesId).CellType = CellInteger

            'Order Type Initials
            .ColumnHeader.Cells(0, cMainGrid.OrderTypeInit).Text = ""
            .ColumnHeader.Cells(0, cMainGrid.OrderTypeInit).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderTypeInit).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderTypeInit).Width = 0
            .Columns(cMainGrid.OrderTypeInit).Visible = False
            .Columns(cMainGrid.OrderTypeInit).VerticalAlignment = CellVerticalAlignment.Center

            'ReplyCode
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).Text = "ReplyCode"
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).VerticalAlignment = CellVerticalAlignment.Center
            ' ReplyCode stays hidden; SubmitModiOrders writes the reply code into this cell and
            ' reads it back to decide whether to keep the edit.
            .Columns(cMainGrid.ReplyCode).Width = 0
            .Columns(cMainGrid.ReplyCode).Visible = False
            .Columns(cMainGrid.ReplyCode).VerticalAlignment = CellVerticalAlignment.Center

        End With
        Call SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' When editing leaves the Retention cell, the Days cell of that row is locked with a white
    ''' background and focus returns to the grid.
    ''' </summary>
    Private Sub MainGrid_EditModeOff(sender As Object, e As EventArgs) Handles MainGrid.EditModeOff
        With MainGrid.Sheets(0)
            If .ActiveColumnIndex = cMainGrid.Retention Then
                .Cells(.ActiveRowIndex, cMainGrid.RetentionDays).Locked = True
                .Cells(.ActiveRowIndex, cMainGrid.RetentionDays).BackColor = Color.White
                MainGrid.Focus()
            End If
        End With
    End Sub
    Private Sub MainGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the Spread search dialog on the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub
    Private Sub MainGrid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MainGrid.KeyPress

    End Sub
    ''' <summary>
    ''' Only a change of column clears the search label; moving between rows in the same column
    ''' keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol = e.NewColumn Then Exit Sub
        lblSearch.Text = ""
        LastCol = e.NewColumn
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text doubles as the filter state: "Apply Filter" means filtering is off, and
        ' clicking it turns auto filter on for every column from the first to the last.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Public entry so that other forms can start the same refresh as the button.
    ''' </summary>
    Public Sub RefreshPendingOrder()
        btnRefresh_Click(Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Queries the pending orders, rewrites DL_PEND_ORD_DC.dat from the reply and reloads the grid.
    ''' The button stays disabled for the whole wait, so a second query cannot start while DoEvents
    ''' is pumping. tmpTable is emptied first so that old rows are not shown during the wait.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Dim ClickFlag As Boolean
        tmpTable.Rows.Clear()
        btnRefresh.Enabled = False
        Dim SendArr() As Byte = GetSendArr_New(5001)
        Dim tmpArr() As Byte = GetInt2ByteArr(0)
        ' The sequence field of the request built for code 5001 is set to 0.
        Array.Copy(tmpArr, 0, SendArr, ePendOrdDCReq.LastOrderSeqNo, ePendOrdDCReq.LastOrderSeqNo_Len)
        ' Tag is reset to a non-array placeholder and the shared SocketRcvArr is emptied, so only
        ' data arriving after this send is seen. The form itself is passed to DispatchMsg, with
        ' 5501 as the reply code.
        Me.Tag = New System.Windows.Forms.Button
        ReDim SocketRcvArr(-1)
        Dim SentFlag As Integer = MITAREN_MsgBridge.DispatchMsg(SendArr, 5001, 5501, Me, False, True)
        Dim tmpByteArr() As Byte
        Dim RcvArr() As Byte
        ' DispatchMsg returning the full request length counts as sent; anything else is reported
        ' as a transmission error, and the existing file is reloaded unchanged.
        If SentFlag = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order (DC) Query Sent, Waiting for Reply !")
            ExitFlag = False
            ClickFlag = False
            ' The loop ends when UMSRouteObj_UMSArrived sees message 5501 and sets ExitFlag, or
            ' when the form closes. DoEvents keeps that handler and the UI running meanwhile.
            Do Until ExitFlag = True
                ' Each time Tag becomes a byte array, it is added to RcvArr and Tag is reset.
                ' ClickFlag tells the first chunk, which is copied into a fresh array, from later
                ' ones, which are appended.
                If Me.Tag.GetType.IsArray = True Then
                    tmpByteArr = Me.Tag
                    Me.Tag = New System.Windows.Forms.Button
                    If ClickFlag = False Then
                        ReDim Preserve RcvArr(tmpByteArr.GetLength(0) - 1)
                        Array.Copy(tmpByteArr, 0, RcvArr, 0, tmpByteArr.GetLength(0))
                    Else
                        ' For example, a 400-byte chunk arriving after 600 bytes grows RcvArr to
                        ' 1000 and is copied in starting at index 600.
                        ReDim Preserve RcvArr(RcvArr.GetLength(0) + tmpByteArr.GetLength(0) - 1)
                        Array.Copy(tmpByteArr, 0, RcvArr, RcvArr.GetLength(0) - tmpByteArr.GetLength(0), tmpByteArr.GetLength(0))
                    End If
                    ClickFlag = True
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop
            ' If the form closed during the wait, the reply node is removed and the method returns
            ' before touching the file or the controls.
            If FormClosingFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(5501)
                Exit Sub
            End If
            ' The records parsed are the ones in SocketRcvArr, and ClickFlag is reused to record
            ' whether that buffer holds any bytes.
            RcvArr = SocketRcvArr
            ClickFlag = IIf(SocketRcvArr.Length = 0, False, True)
            MITAREN_MsgBridge.RemoveMsgNode(5501)
            If ClickFlag = True Then
                ' A success status saves the reply's records. A failure status or an empty buffer
                ' passes an empty array instead, so in those cases the file is rewritten from no
                ' reply bytes.
                If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then
                    savePendOrdDC_New(RcvArr)
                Else
                    ReDim RcvArr(-1)
                    savePendOrdDC_New(RcvArr)
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Pending Order (DC) Query Processed!")
                ReDim RcvArr(-1)
                savePendOrdDC_New(RcvArr)
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' Runs on every path that did not return early, including a transmission error, so after a
        ' refresh attempt the grid shows what the file holds.
        nFillGridData()
        ConfMainGrid()
        btnRefresh.Enabled = True
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fetch takes the arrived message. Only type 1605 carrying code 5501 in the four bytes at
    ''' offset 24 ends the refresh wait; other messages are fetched and dropped here.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ArrivedArr() As Byte
        Dim Cmd As String = ""
        ArrivedArr = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(ArrivedArr, 24, 4) = 5501 Then
            ExitFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Sends a delete for every row, one request at a time, then rewrites the file once from the
    ''' rows that remain.
    ''' </summary>
    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        Dim i As Integer
        Dim AlertMain As New AlertMainClass
        Dim AlertSettings As New AlertMainSettingsClass
        If MainGrid.Sheets(0).RowCount = 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "No. Order(s) to be removed.")
        Else
            ' Confirmation is asked only when the first comma-separated entry of the first alert
            ' setting's Confirmation is "Y".
            AlertSettings.ReadSettings()
            AlertMain = AlertSettings.AltDet(0)
            If AlertMain.Confirmation.Split(",")(0) = "Y" Then
                If MsgBox("This Entry will be removed." & vbNewLine & "Are you sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then Exit Sub
            End If
            ' All action buttons stay disabled while the requests wait, since each RemoveData
            ' pumps events and a click could otherwise start another request.
            btnRemoveAll.Enabled = False
            btnRemove.Enabled = False
            btnChange.Enabled = False
            btnRefresh.Enabled = False
            ' Rows are visited from last to first, and each one is made active because RemoveData
            ' works on the active row. A successful delete removes the row from tmpTable, and
            ' going backwards keeps the indexes still to be visited valid.
            For i = MainGrid.ActiveSheet.RowCount - 1 To 0 Step -1
                MainGrid.ActiveSheet.ActiveRowIndex = i
                RemoveData()
            Next
            ' Rows whose delete failed are still in tmpTable and are written back to the file.
            SaveToFile()
            btnRemoveAll.Enabled = True
            btnRemove.Enabled = True
            btnChange.Enabled = True
            btnRefresh.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Removes only the active row, with the same optional confirmation and button locking as
    ''' Remove All.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim AlertMain As New AlertMainClass
        Dim AlertSettings As New AlertMainSettingsClass
        If MainGrid.Sheets(0).RowCount = 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select an order to remove.")
        Else
            AlertSettings.ReadSettings()
            AlertMain = AlertSettings.AltDet(0)
            If AlertMain.Confirmation.Split(",")(0) = "Y" Then
                If MsgBox("This Entry will be removed." & vbNewLine & "Are you Sure ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then Exit Sub
            End If
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
            btnChange.Enabled = False
            btnRefresh.Enabled = False
            RemoveData()
            SaveToFile()
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            btnChange.Enabled = True
            btnRefresh.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Shared by the mark and export menu items. It builds a list of the grid's column names with
    ''' an empty first column, then passes it to SetExportFlagTrue along with the form's own
    ''' tmpTable and the clicked item, before showing frmExport.
    ''' </summary>
    Private Sub MnuMark_Click(sender As Object, e As EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click

        Dim Export As New frmExport
        Dim tmpCol As New DataColumn
        ' This local table hides the field of the same name; Me.tmpTable below refers to the grid
        ' data.
        Dim tmpTable As New DataTable
        Dim tmpRow As DataRow

        tmpCol = New DataColumn
        tmpCol.ColumnName = " "
        tmpTable.Columns.Add(tmpCol)

        tmpCol = New DataColumn
        tmpCol.ColumnName = "ColName"
        tmpCol.DataType = Type.GetType("System.String")
        tmpCol.MaxLength = 50
        tmpTable.Columns.Add(tmpCol)

        'Buy/Sell
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Buy/Sell"
        tmpTable.Rows.Add(tmpRow)

        'DC Symbol
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "DC Symbol"
        tmpTable.Rows.Add(tmpRow)

        'FC Symbol
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "FC Symbol"
        tmpTable.Rows.Add(tmpRow)

        'Quantity
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Quantity"
        tmpTable.Rows.Add(tmpRow)

        'Price
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Price"
        tmpTable.Rows.Add(tmpRow)

        'Protection
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Protection"
        tmpTable.Rows.Add(tmpRow)

        'Retention
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Retention"
        tmpTable.Rows.Add(tmpRow)

        'Days
        tmpRow = tmpTable.NewRow()
        ' Days is listed even though the grid hides that column.
        tmpRow("ColName") = "Days"
        tmpTable.Rows.Add(tmpRow)

        'OrderID
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Order ID"
        tmpTable.Rows.Add(tmpRow)

        'OrderType
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Order Type"
        tmpTable.Rows.Add(tmpRow)

        'ClientType
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Client Type"
        tmpTable.Rows.Add(tmpRow)

        'Client
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)

        'RRFlag
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "RR Flag"
        tmpTable.Rows.Add(tmpRow)

        'Time
        tmpRow = tmpTable.NewRow()
        tmpRow("ColName") = "Time"
        tmpTable.Rows.Add(tmpRow)

        ' sender tells SetExportFlagTrue which of the six menu items was used.
        Call SetExportFlagTrue(sender, FormName_Report, tmpTable, Me.tmpTable)
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Loads the grid from the file left by the last refresh, without sending a query.
    ''' </summary>
    Private Sub frmPendingOrders_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub
    ''' <summary>
    ''' Two-step modify. While the caption is "C&amp;hange", a click opens frmOrderDCMod filled from
    ''' the active row and snapshots that row's values. Otherwise the click locks the row, calls
    ''' SubmitModiOrders and resets CurrRow. The row's contract and future-contract indexes are
    ''' resolved first, for both branches.
    ''' </summary>
    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        If MainGrid.Sheets(0).ActiveRowIndex = -1 Then Exit Sub

        Dim tmpStr As String
        Dim tmpMwRowIdx As Integer
        Dim OrdState As Integer
        Dim tmpSeriesId As Integer
        Dim tmpFSeriesId As Integer
        If MainGrid.Sheets(0).RowCount = 0 Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select an order to change.")
            Exit Sub
        End If

        CurrRow = MainGrid.Sheets(0).ActiveRowIndex

        tmpSeriesId = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.SeriesId).Value
        IdxSeriesDCArr = Utility.FindSeriesDCArrIndex(tmpSeriesId)
        tmpFSeriesId = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.FSeriesId).Value
        IdxSeriesArr = Utility.FindSeriesArrIndex(tmpFSeriesId)

        If btnChange.Text = "C&hange" Then 'First Click Entry
            ' These buttons stay disabled until OrderFormClosing or the second branch turns them
            ' back on.
            btnChange.Enabled = False
            btnRemove.Enabled = False
            btnRemoveAll.Enabled = False
            BtnPrint.Enabled = False
            btnRefresh.Enabled = False

            ModiFlag = 1
            tmpMwRowIdx = GetMWDCArrIdx(tmpSeriesId)
            ' FormType gets the first letter of the Buy/Sell text, B or S.
            frmOrderDCMod.FormType = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.BuySell).Text.Substring(0, 1)
            frmOrderDCMod.FillSeriesId = tmpSeriesId
            tmpStr = Init.SeriesDCArr(IdxSeriesDCArr).SeriesCode
            If Init.MWDCArr(tmpMwRowIdx).BuyQty > 0 Then
                tmpStr = tmpStr & Space(5) & " Buy: " & Init.MWDCArr(tmpMwRowIdx).BuyQty.ToString & "@" & Format(Init.MWDCArr(tmpMwRowIdx).BuyPrice / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom, "#####0.0000")
            Else
                tmpStr = tmpStr & Space(5) & " Buy:                     "
            End If
            If Init.MWDCArr(tmpMwRowIdx).SellQty > 0 Then
                tmpStr = tmpStr & Space(5) & " Sell: " & Init.MWDCArr(tmpMwRowIdx).SellQty.ToString & "@" & Format(Init.MWDCArr(tmpMwRowIdx).SellPrice / Init.SeriesDCArr(IdxSeriesDCArr).PriceDenom, "#####0.0000")
            Else
                tmpStr = tmpStr & Space(5) & " Sell:                     "
            End If
            frmOrderDCMod.MdiParent = Start
            ' ModiFormRef gives the modify form a reference back to this form.
            frmOrderDCMod.ModiFormRef = Me

            frmOrderDCMod.ParentForm = 1
            frmOrderDCMod.lblDCCode.Text = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.DCSymbol).Text
            frmOrderDCMod.lblFCCode.Text = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.FCSymbol).Text
            frmOrderDCMod.ipOrdQty.Value = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Quantity).Value
            frmOrderDCMod.ipOrdPrice.Value = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).Value
            ' The client type text is cut to its first letter, for example "Institutional" to I,
            ' matching the letters stored in the data file.
            frmOrderDCMod.lblClientType.Text = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ClientType).Text.Substring(0, 1)
            frmOrderDCMod.lblClientCode.Text = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Client).Text
            tmpStr = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Retention).Text
            ' Only GFD selects a retention entry and copies Days; any other retention leaves the
            ' modify form's retention and days as they were.
            Select Case tmpStr
                Case "GFD"
                    frmOrderDCMod.cmbRetention.SelectedIndex = 0
                    frmOrderDCMod.ipNoDays.Value = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RetentionDays).Text
                Case Else
            End Select
            frmOrderDCMod.lblTranType.Text = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.OrderType).Text
            ' The tick size comes from the row's hidden SeriesId column.
            frmOrderDCMod.TickSize = FindTickSizeDC(CInt(Val(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.SeriesId).Text)))
            frmOrderDCMod.BringToFront()
            frmOrderDCMod.Dock = DockStyle.None
            frmOrderDCMod.StartPosition = FormStartPosition.CenterScreen
            frmOrderDCMod.Show()
            frmOrderDCMod.WindowState = FormWindowState.Normal

            ' Snapshot taken after the form is shown. SubmitModiOrders restores these values when
            ' the change fails, and subtracts OrgQty from the new quantity to build the request.
            OrgQty = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Quantity).Text
            OrgPrice = Val(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).Text)
            OrgProPrice = Val(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Protection).Text)
            OrgRetation = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Retention).Text
            OrgRetetionDays = Val(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RetentionDays).Text)
        Else 'Second One
            btnChange.Text = "C&hange"
            btnRemove.Enabled = True
            btnRemoveAll.Enabled = True
            BtnPrint.Enabled = True
            btnRefresh.Enabled = True

            ModiFlag = 0
            ' The row's edited cells are locked again before submitting, so they cannot be changed
            ' while the reply is awaited.
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Quantity).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Quantity).BackColor = Color.White
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).BackColor = Color.White
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Protection).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Protection).BackColor = Color.White
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Retention).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Retention).BackColor = Color.White
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RetentionDays).Locked = True
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RetentionDays).BackColor = Color.White
            SubmitModiOrders()
            MainGrid.Focus()
            CurrRow = -1
        End If
    End Sub
    ''' <summary>
    ''' Turns back on the buttons that the first Change click disabled; it returns True on every
    ''' call.
    ''' </summary>
    Function OrderFormClosing() As Boolean
        btnChange.Enabled = True
        btnRemove.Enabled = True
        btnRemoveAll.Enabled = True
        BtnPrint.Enabled = True
        btnRefresh.Enabled = True
        OrderFormClosing = True
    End Function
    ''' <summary>
    ''' Prints the current selection, from its anchor cell to its lead cell, with a header chosen by
    ''' Serieswise or Clientwise.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        If Serieswise = True Then
            ' The header places the member and trader codes and the current date and time between
            ' inline formatting codes.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Delivery Contract Report(Serieswise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & CStr(TimeOfDay) & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise = True Then
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lPending Orders Delivery Contract Report(Clientwise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & CStr(TimeOfDay) & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = RepHeaderStr
        End With
        ' A disposed options form is replaced before use, so printing still works after that form
        ' has been closed once.
        If printopts.IsDisposed = True Then printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds tmpTable from DL_PEND_ORD_DC.dat and colours the rows. Each line holds, separated
    ''' by pipes: contract id, two quantities, raw price, days, B/S, order type letter, order id,
    ''' retention, client code, client type letter, RR flag, time and future contract id. If the
    ''' file is missing, the table is left as it is and only the colouring runs.
    ''' </summary>
    Function nFillGridData()
        Dim SeriesId As Integer
        Dim tmpRow As DataRow
        Dim FName As String
        Dim sr As StreamReader
        Dim tmpStrL As String
        Dim LineArray As New ArrayList
        Dim tmpStr1 As String
        Dim tmpStr2() As String
        Dim FileName As String = "DL_PEND_ORD_DC.dat"
        Dim i As Integer
        Dim StrClientType As String
        Dim StrCultInfo As New System.Globalization.CultureInfo("en-US", False)
        StrCultInfo.DateTimeFormat.ShortDatePattern = "dd/MM/yyyy"
        FName = PathStr & "\" & FileName
        Dim LineCount As Integer = 0
        If File.Exists(FName) Then
            sr = New StreamReader(FName)
            tmpStrL = sr.ReadLine()

            ' All lines are read before the table is cleared, so the reader is closed before any
            ' row is built.
            Do Until tmpStrL Is Nothing
                LineArray.Add(tmpStrL)
                tmpStrL = sr.ReadLine()
                LineCount = LineCount + 1
            Loop
            sr.Close()

            tmpTable.Rows.Clear()
            For i = 0 To LineArray.Count - 1

                tmpStr1 = LineArray(i).ToString
                tmpStr2 = tmpStr1.Split("|")
                ' Lines with eight fields or fewer, such as an empty trailing line, are skipped.
                If tmpStr2.Length > 7 Then
                    SeriesId = Val(tmpStr2(0))
                    IdxSeriesDCArr = FindSeriesDCArrIndex(SeriesId)
                    ' The future symbol and FSeriesId come from the DC series' NearSeriesId, not
                    ' from the last field of the line.
                    IdxSeriesArr = FindSeriesArrIndex(SeriesDCArr(IdxSeriesDCArr).NearSeriesId)
                    tmpRow = tmpTable.NewRow()
                    tmpRow("BuySell") = IIf(tmpStr2(5).ToString = "B", "Buy", "Sell")
                    tmpRow("DCSymbol") = SeriesDCArr(IdxSeriesDCArr).SeriesCode
                    tmpRow("FCSymbol") = SeriesArr(IdxSeriesArr).SeriesCode
                    ' Quantity is field 2, the pending quantity; field 1 is not read.
                    tmpRow("Quantity") = Val(tmpStr2(2))
                    ' The file stores the price as a whole number scaled by PriceDenom; for
                    ' example, 125000 with a PriceDenom of 10000 shows as 12.5.
                    tmpRow("Price") = (Val(tmpStr2(3))) / (SeriesDCArr(IdxSeriesDCArr).PriceDenom)
                    ' The trigger price is 0 for every row loaded from the file.
                    tmpRow("Protection") = 0
                    tmpRow("Retention") = tmpStr2(8).ToString
                    tmpRow("RetentionDays") = Val(tmpStr2(4))
                    tmpRow("OrderId") = tmpStr2(7).ToString
                    tmpRow("OrderType") = GetOrderTypeName(tmpStr2(6).ToString, False)
                    StrClientType = tmpStr2(10).ToString()
                    If StrClientType = "N" Then
                        tmpRow("ClientType") = "Normal"
                    ElseIf StrClientType = "O" Then
                        tmpRow("ClientType") = "OWN"
                    ElseIf StrClientType = "I" Then
                        tmpRow("ClientType") = "Institutional"
                    End If
                    tmpRow("Client") = tmpStr2(9).ToString.Trim
                    tmpRow("RRFlag") = tmpStr2(11).ToString
                    tmpRow("Time") = tmpStr2(12).ToString
                    tmpRow("SeriesId") = SeriesId
                    tmpRow("FSeriesId") = SeriesDCArr(IdxSeriesDCArr).NearSeriesId
                    tmpRow("OrderTypeInit") = tmpStr2(6).ToString
                    ' -1 marks that no modify reply has been received for the row yet.
                    tmpRow("ReplyCode") = -1
                    tmpTable.Rows.Add(tmpRow)
                End If
            Next
            ' The formatting is applied again only when the file was read.
            ConfMainGrid()
        End If
        ' Sell rows are red and all others blue; this runs even when no file exists.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            Dim row As FarPoint.Win.Spread.Row = MainGrid.Sheets(0).Rows(i)
            row.ForeColor = IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySell).Text = "Sell", Color.Red, Color.Blue)
        Next
    End Function
    ''' <summary>
    ''' Decodes the order records of a pending-order reply into pipe-separated lines and overwrites
    ''' DL_PEND_ORD_DC.dat with them. Records come three to a reply packet. For record i, ReptNum =
    ''' Int((i - 1) / 3) picks the packet and (i - 1) - 3 * ReptNum picks its slot, so the offset is
    ''' ReptNum * RepPacketSize_New + slot * 121.
    ''' </summary>
    Private Sub savePendOrdDC_New(ByRef ReplyArr() As Byte)
        Dim DLRows As Integer
        Dim FileName As String = "DL_PEND_ORD_DC.dat"
        Dim Dataline As String
        Dataline = ""
        DLRows = GetDLRows_New(ReplyArr, ePendOrdDCReply.OrdDetCount)
        For i As Integer = 1 To DLRows
            Dim ReptNum As Integer = Int((i - 1) / 3)
            ' For example, i = 5 gives ReptNum 1 and slot 1, so the offset is RepPacketSize_New +
            ' 121; i = 3 gives packet 0 and slot 2, so the offset is 242.
            Dim OffSet As Integer = ReptNum * RepPacketSize_New + ((((i - 1) - ReptNum * 3)) * ePendOrdReplyDCDet.TotalLen)
            Dataline = Dataline & GetNumber(ReplyArr, ePendOrdReplyDCDet.ContractId + OffSet, ePendOrdReplyDCDet.ContractId_Len).ToString & "|"
            Dataline = Dataline & GetNumber(ReplyArr, ePendOrdReplyDCDet.OrgOrdQty + OffSet, ePendOrdReplyDCDet.OrgOrdQty_Len).ToString & "|"
            Dataline = Dataline & GetNumber(ReplyArr, ePendOrdReplyDCDet.PendOrdQty + OffSet, ePendOrdReplyDCDet.PendOrdQty_Len).ToString & "|"
            ' The price is read with BitConverter, the same class SubmitModiOrders uses to write
            ' prices, while the other numbers go through GetNumber.
            Dataline = Dataline & BitConverter.ToInt32(ReplyArr, ePendOrdReplyDCDet.OrdPrice + OffSet).ToString & "|"
            Dataline = Dataline & GetNumber(ReplyArr, ePendOrdReplyDCDet.OrdRetentionDays + OffSet, ePendOrdReplyDCDet.OrdRetentionDays_Len).ToString & "|"
            ' One-byte flags are turned straight into characters.
            Dataline = Dataline & Chr(ReplyArr(ePendOrdReplyDCDet.BSFlag + OffSet)) & "|"
            Dataline = Dataline & Chr(ReplyArr(ePendOrdReplyDCDet.OrdType + OffSet)) & "|"
            ' Text fields are fixed width and padded, so they are trimmed before saving; a pipe
            ' inside one would shift every later field when nFillGridData splits the line.
            Dataline = Dataline & System.Text.Encoding.UTF8.GetString(ReplyArr, ePendOrdReplyDCDet.OrderId + OffSet, ePendOrdReplyDCDet.OrderId_Len).Trim & "|"
            Dataline = Dataline & System.Text.Encoding.UTF8.GetString(ReplyArr, ePendOrdReplyDCDet.OrdRetention + OffSet, ePendOrdReplyDCDet.OrdRetention_Len).Trim & "|"
            Dataline = Dataline & System.Text.Encoding.UTF8.GetString(ReplyArr, ePendOrdReplyDCDet.ClientCd + OffSet, ePendOrdReplyDCDet.ClientCd_Len).Trim & "|"
            Dataline = Dataline & Chr(ReplyArr(ePendOrdReplyDCDet.ClientType + OffSet)) & "|"
            Dataline = Dataline & Chr(ReplyArr(ePendOrdReplyDCDet.RRFlag + OffSet)) & "|"
            ' Only the eight characters starting at position 12 of the formatted entry time are
            ' kept for the Time column.
            Dataline = Dataline & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ePendOrdReplyDCDet.TimeStamp_Ent + OffSet, ePendOrdReplyDCDet.TimeStamp_Ent_Len), False), 12, 8) & "|"
            Dataline = Dataline & GetNumber(ReplyArr, ePendOrdReplyDCDet.FutContractId + OffSet, ePendOrdReplyDCDet.FutContractId_Len).ToString
            Dataline = Dataline & vbNewLine
        Next
        ' The file is overwritten, not appended to, so a reply with no records leaves it empty.
        My.Computer.FileSystem.WriteAllText(PathStr & "\" & FileName, Dataline, False)
    End Sub

    ''' <summary>
    ''' Sends a modify request for the row at CurrRow with the values entered in frmOrderDCMod and
    ''' waits for the reply. It then either keeps the new values in the grid and file or restores
    ''' the snapshot. Only order types L and S are sent; other types go straight to the restore.
    ''' </summary>
    Function SubmitModiOrders()
        Dim tmpSendArr() As Byte
        Dim tmpArr() As Byte
        Dim i, j As Integer
        Dim tmpStr As String
        Dim ReplyArr() As Byte
        Dim ReplyFlag As Integer
        Dim ReplyCode As String
        Dim TermId As String
        Dim SeriesId As Integer
        Dim FSeriesId As Integer
        Dim OrdType As String
        Dim ModifiedOrders As New System.Text.StringBuilder
        Dim tmpLine As String
        Dim UnModifyOrders As New System.Text.StringBuilder
        Dim SaveRetCode As Integer = -1

        FSeriesId = MainGrid.ActiveSheet.Cells(CurrRow, cMainGrid.FSeriesId).Value
        SeriesId = MainGrid.ActiveSheet.Cells(CurrRow, cMainGrid.SeriesId).Value
        IdxSeriesDCArr = FindSeriesDCArrIndex(SeriesId)
        ' GetOrderType turns the displayed order type name back into its letter.
        OrdType = GetOrderType(MainGrid.ActiveSheet.Cells(CurrRow, cMainGrid.OrderType).Text.Trim)

        Select Case OrdType
            Case "L", "S"
                tmpSendArr = GetSendArr_New(PendOrdModiPackRqstId)
                tmpArr = GetInt2ByteArr(SeriesId) ' ContractId
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.ContractId, 4)
                j = Val(frmOrderDCMod.ipOrdQty.Value) ' Quantity
                ' The quantity is sent as the change from the original. For example, 100 reduced
                ' to 60 sends -40, and 100 raised to 150 sends 50. Negative values use the signed
                ' conversion followed by swapl.
                If j - OrgQty < 0 Then
                    tmpArr = GetSignInt2ByteArr(j - OrgQty)
                    swapl(tmpArr)
                Else
                    tmpArr = GetInt2ByteArr(j - OrgQty)
                End If
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.OrdQty, 4)
                ' The entered price is scaled by PriceDenom and stored in an Integer, so it is
                ' written as a whole number.
                j = Val(frmOrderDCMod.ipOrdPrice.Value) * SeriesDCArr(IdxSeriesDCArr).PriceDenom ' Price
                tmpArr = BitConverter.GetBytes(j)
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.OrdPrice, 4)
                j = Val(frmOrderDCMod.ipNoDays.Value) ' NoOfDays
                ' Days fill the two-byte OrdDays field.
                tmpArr = GetShort2ByteArrBE(j)
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.OrdDays, 2)
                tmpStr = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.OrderId).Text ' OrderId
                ' OrderId is padded on the right with spaces to exactly 25 bytes, the field
                ' length.
                tmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(tmpStr) & Space(25 - Trim(tmpStr).Length))
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.OrderId, 25)
                tmpStr = frmOrderDCMod.cmbRetention.Text.Trim
                tmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(tmpStr))
                ' Retention, like the client code below, is copied at its own trimmed length
                ' without padding.
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.OrdRetention, tmpArr.Length)
                tmpStr = MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Client).Value
                ' Own orders send the literal client code "own"; normal and all other client types
                ' send the grid's client code.
                If Trim(Mid(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ClientType).Text, 1, 1)) = "O" Then ' Own Deals
                    tmpArr = System.Text.Encoding.UTF8.GetBytes("own")
                ElseIf Trim(Mid(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ClientType).Text, 1, 1)) = "N" Then
                    tmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(tmpStr))
                Else
                    tmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(tmpStr))
                End If
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.ClientCd, tmpArr.Length)
                ' Client type, buy/sell and order type each go in as the ASCII code of a single
                ' letter; for example, "Sell" gives S.
                tmpSendArr(eOrderDCModReq.ClientType) = Asc(Mid(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ClientType).Text, 1, 1)) ' Own / Normal
                tmpSendArr(eOrderDCModReq.BSFlag) = Asc(Mid(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.BuySell).Text, 1, 1)) 'Buy Sell
                tmpSendArr(eOrderDCModReq.OrdType) = Asc(OrdType) 'OrdType
                tmpArr = GetInt2ByteArr(FSeriesId)
                Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCModReq.FutContractId, 4)

                ' The request, and later the reply, are appended to Start.PostUMSFetchArr.
                Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))
                Me.Tag = New System.Windows.Forms.Button
                ' Tag is reset to a placeholder right before sending; the loop below waits until a
                ' byte array takes its place.
                ReplyFlag = MITAREN_MsgBridge.DispatchMsg(tmpSendArr, PendOrdModiPackRqstId, PendOrdModiPackRplyId, Me, True, True)
                If ReplyFlag = tmpSendArr.Length Then

                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order (DC) modify Query Sent, Waiting for Reply !")
                    UpdateFBStatus(frmOrderDCMod.lblReplyImage, frmOrderDCMod.lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order (DC) modify Query Sent, Waiting for Reply !")
                    ' The loop exits only once Tag holds a byte array; DoEvents keeps this form
                    ' and the modify form responsive in the meantime.
                    Do Until Me.Tag.GetType.IsArray = True
                        Application.DoEvents()
                    Loop
                    ReplyArr = Me.Tag
                    Me.Tag = Nothing
                    Start.PostUMSFetchArr.CQ_Append(ReplyArr, ReplyArr.GetLength(0))
                    MITAREN_MsgBridge.RemoveMsgNode(PendOrdModiPackRplyId)
                    If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                        UpdateFBStatus(frmOrderDCMod.lblReplyImage, frmOrderDCMod.lblReplyText, ReplyArr)

                        ' On a success status, the four bytes at offset 59 are stored in the
                        ' hidden ReplyCode cell and read back as SaveRetCode; only 0 keeps the
                        ' change.
                        MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ReplyCode).Text = GetNumber(ReplyArr, 59, 4)
                        SaveRetCode = Val(MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.ReplyCode).Text)
                    Else
                        UpdateFBStatus(frmOrderDCMod.lblReplyImage, frmOrderDCMod.lblReplyText, ReplyArr)
                    End If

                Else
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    UpdateFBStatus(frmOrderDCMod.lblReplyImage, frmOrderDCMod.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                End If
            Case Else
        End Select

        ' On 0 the row takes the new values, with the quantity reduced by SMTPRetQty, then the
        ' file is saved and the modify form closed. Any other code, including the initial -1 left
        ' by a failed send or status, restores the snapshot without rewriting the file.
        If SaveRetCode = 0 Then
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Quantity).Text = CInt(frmOrderDCMod.ipOrdQty.Value) - SMTPRetQty
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).Text = frmOrderDCMod.ipOrdPrice.Value
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Protection).Text = "0"
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Retention).Text = frmOrderDCMod.cmbRetention.Text.Trim()
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RetentionDays).Text = frmOrderDCMod.ipNoDays.Value
            SaveToFile()
            Call frmOrderDCMod.Close()
        Else
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Quantity).Text = OrgQty
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Price).Text = OrgPrice
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Protection).Text = OrgProPrice
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.Retention).Text = OrgRetation
            MainGrid.Sheets(0).Cells(CurrRow, cMainGrid.RetentionDays).Text = OrgRetetionDays
        End If

    End Function
    ''' <summary>
    ''' Sends a delete request for the active grid row and, on a success status, removes the
    ''' tmpTable row that has the same OrderId. The caller saves the file afterwards.
    ''' </summary>
    Function RemoveData()
        Dim tmpStr As String
        Dim OrdId As String

        Dim RcvArr() As Byte
        Dim tmpArr() As Byte
        Dim tmpSendArr() As Byte

        Dim Removecode As Integer
        Dim SeriesId As Integer
        Dim FSeriesId As Integer
        Dim BuySell As String
        Dim ReplyCode As Integer
        Dim i As Integer
        SeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.SeriesId).Value
        FSeriesId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.FSeriesId).Value
        ' BuySell here holds the order type letter from the hidden OrderTypeInit column, not the
        ' Buy/Sell text.
        BuySell = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderTypeInit).Text
        OrdId = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderId).Text
        i = -1

        ' The table row is looked up by OrderId, so the row removed is the one whose order was
        ' deleted, whatever the grid's display order.
        For i1 As Integer = 0 To tmpTable.Rows.Count - 1
            If tmpTable.Rows(i1)("OrderId").ToString = OrdId Then
                i = i1
                Exit For
            End If
        Next

        ' Types L and S use request 4003 with reply 4503.
        If BuySell = "L" Or BuySell = "S" Then
            Removecode = 4003
            ReplyCode = 4503
        End If

        tmpSendArr = GetSendArr_New(Removecode)

        tmpArr = GetInt2ByteArr(SeriesId) ' ContractId
        Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCDelReq.ContractId, eOrderDCDelReq.ContractId_Len)
        tmpStr = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderId).Value
        tmpArr = System.Text.Encoding.UTF8.GetBytes(Trim(tmpStr))
        ' OrderId is copied at its trimmed length.
        Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCDelReq.OrderId, tmpArr.Length)

        tmpStr = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.BuySell).Value
        ' BSFlag is the first letter of the Buy/Sell text.
        tmpArr = System.Text.Encoding.UTF8.GetBytes((tmpStr.Substring(0, 1)))
        Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCDelReq.BSFlag, eOrderDCDelReq.BSFlag_Len)

        tmpSendArr(eOrderDCDelReq.OrdType) = Asc(BuySell)

        tmpArr = GetInt2ByteArr(FSeriesId)
        Array.Copy(tmpArr, 0, tmpSendArr, eOrderDCDelReq.FutContractId, eOrderDCDelReq.FutContractId_Len)

        Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))

        Me.Tag = New System.Windows.Forms.Button
        Dim SentFlag As Integer = MITAREN_MsgBridge.DispatchMsg(tmpSendArr, Removecode, ReplyCode, Me, True, True)
        If SentFlag = tmpSendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order (DC) Delete Query Sent, Waiting for Reply !")
            ' Waits, pumping events, until the reply array arrives in Tag.
            Do Until Me.Tag.GetType.IsArray = True
                Application.DoEvents()
            Loop
            RcvArr = Me.Tag
            Me.Tag = Nothing
            Start.PostUMSFetchArr.CQ_Append(RcvArr, RcvArr.GetLength(0))

            MITAREN_MsgBridge.RemoveMsgNode(ReplyCode)
            ' Only a success status removes the row; on failure the row stays and SaveToFile
            ' writes it back.
            If UpdateFBStatus(lblReplyImage, lblReplyText, RcvArr) = eFBStatus.eFBStatus_Success Then
                tmpTable.Rows.RemoveAt(i)
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

    End Function
    ''' <summary>
    ''' Rewrites DL_PEND_ORD_DC.dat from the grid's current rows in the layout nFillGridData reads,
    ''' so changes and removals survive a reload. Rows whose order type is not L or S are left out
    ''' of the file.
    ''' </summary>
    Function SaveToFile()
        Dim OrdType As String
        Dim DataLine As String
        Dim i As Integer
        Dim tmpStr As String
        Dim iAsc As Integer
        Dim SenderBuff As New System.Text.StringBuilder
        Dim SenderBuff1 As New System.Text.StringBuilder
        Dim tmpSeriesId As Integer
        With MainGrid.Sheets(0)
            For i = 0 To .RowCount - 1

                OrdType = GetOrderType(MainGrid.ActiveSheet.Cells(i, cMainGrid.OrderType).Text.Trim)
                tmpSeriesId = Val(MainGrid.Sheets(0).Cells(i, cMainGrid.SeriesId).Text)
                IdxSeriesDCArr = FindSeriesDCArrIndex(tmpSeriesId)
                Select Case OrdType
                    Case "L", "S"
                        DataLine = Val(MainGrid.Sheets(0).Cells(i, cMainGrid.SeriesId).Text).ToString & "|" ' SeriesId
                        ' The quantity is written twice, filling both the original and the pending
                        ' quantity fields.
                        DataLine = DataLine & Val(MainGrid.Sheets(0).Cells(i, cMainGrid.Quantity).Text).ToString & "|"
                        DataLine = DataLine & Val(MainGrid.Sheets(0).Cells(i, cMainGrid.Quantity).Text).ToString & "|"
                        ' The price is scaled back by PriceDenom, the inverse of nFillGridData;
                        ' for example, 12.5 with a PriceDenom of 10000 becomes 125000.
                        DataLine = DataLine & ((Val(MainGrid.Sheets(0).Cells(i, cMainGrid.Price).Text)) * (SeriesDCArr(IdxSeriesDCArr).PriceDenom)).ToString & "|"
                        DataLine = DataLine & Val(MainGrid.Sheets(0).Cells(i, cMainGrid.RetentionDays).Text).ToString & "|"
                        ' Buy/Sell, client type and RR flag are cut to their first letter,
                        ' matching the letters the reply decoder writes.
                        DataLine = DataLine & Mid(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySell).Text, 1, 1) & "|"
                        DataLine = DataLine & MainGrid.Sheets(0).Cells(i, cMainGrid.OrderTypeInit).Text & "|"
                        DataLine = DataLine & MainGrid.Sheets(0).Cells(i, cMainGrid.OrderId).Text & "|"
                        DataLine = DataLine & MainGrid.Sheets(0).Cells(i, cMainGrid.Retention).Text & "|"
                        DataLine = DataLine & MainGrid.Sheets(0).Cells(i, cMainGrid.Client).Text & "|"
                        DataLine = DataLine & Mid(MainGrid.Sheets(0).Cells(i, cMainGrid.ClientType).Text, 1, 1) & "|"
                        DataLine = DataLine & Mid(MainGrid.Sheets(0).Cells(i, cMainGrid.RRFlag).Text, 1, 1) & "|"
                        DataLine = DataLine & MainGrid.Sheets(0).Cells(i, cMainGrid.Time).Text & "|"
                        DataLine = DataLine & Val(MainGrid.Sheets(0).Cells(i, cMainGrid.FSeriesId).Text).ToString
                        DataLine = DataLine & vbNewLine
                        SenderBuff.Append(DataLine)
                    Case Else
                End Select
            Next
        End With
        ' The file is overwritten with all the lines at once.
        My.Computer.FileSystem.WriteAllText(Init.PathStr + "\DL_PEND_ORD_DC.dat", SenderBuff.ToString, False)
    End Function
    Private Sub Panel3_Paint(sender As Object, e As PaintEventArgs) Handles Panel3.Paint

    End Sub
    ''' <summary>
    ''' SetGrouping changes the grid layout, so ConfMainGrid formats the columns again afterwards.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Call SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub
    ''' <summary>
    ''' Applies the grouping policy chosen in the combo box to the grid.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Call ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the shared clsCustColor colours to the panels, labels, links and buttons, then the
    ''' grid skin; it returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor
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

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRemove.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRemove.BackColor = clsCustColor.ActionButton_BackColor
        btnRemoveAll.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRemoveAll.BackColor = clsCustColor.ActionButton_BackColor
        btnChange.ForeColor = clsCustColor.ActionButton_ForeColor
        btnChange.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function

    Private Sub btnRemove_DragOver(sender As Object, e As DragEventArgs) Handles btnRemove.DragOver

    End Sub
End Class
