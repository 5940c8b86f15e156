' Shows a member's turnover report. When the form is shown, and on Refresh, it sends a request
' through Init.MITAREN_MsgBridge, waits in a DoEvents loop for the matching reply, and parses the
' reply bytes into two grids. Records whose one-byte client type is R become SubGrid rows with
' their own fee totals; every other record becomes a row of tmpTable, which MainGrid displays. The
' shared ExitFlag links the parts: btnRefresh_Click clears it and spins, while
' UMSRouteObj_UMSArrived, Cancel and FormClosing set it to end the wait. MainGrid also offers
' type-ahead search on the active column, auto-filter toggling, grouping and export of tmpTable
' through frmExport.
Imports System.Text


Public Class frmMemberTurnOver
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Load registers this route for message type 1605 in the global UMSRouteRegister, and
    ''' FormClosing removes it again. WithEvents lets UMSRouteObj_UMSArrived receive its UMSArrived
    ''' events while the form is open.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute

    ''' <summary>
    ''' Holds the client rows parsed from the reply. Load binds it to MainGrid, FillGridData clears
    ''' and refills it, and the export handlers pass it to frmExport as the data. Its column order
    ''' must match cMainGrid, because the key-press search uses the grid's active column index
    ''' directly as a column index of this table.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Bound to SubGrid in Load. FillGridData clears its rows on each refresh and writes member
    ''' rows straight into SubGrid cells rather than into this table.
    ''' </summary>
    Private tmpSubTable As New DataTable
    ''' <summary>
    ''' Column where the current type-ahead prefix was typed; MainGrid_LeaveCell clears lblSearch
    ''' when the active column differs from it.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    ''' <summary>
    ''' Passed to frmExport as the entry name and used in the export description text.
    ''' </summary>
    Private FormName As String = "Member Turn Over"
    Private tmpChange As Boolean
    ''' <summary>
    ''' Request id given to GetSendArr and DispatchMsg. The reply id goes to DispatchMsg and
    ''' RemoveMsgNode, and is compared with the 4-byte number at offset 24 of an arriving message to
    ''' decide that the reply is complete.
    ''' </summary>
    Private PacketRequestId As Integer = 1472
    Private PacketReplyId As Integer = 1572
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click when True. Only this class writes it:
    ''' btnRefresh_Click clears it right after a successful send, and UMSRouteObj_UMSArrived,
    ''' btnCancel_Click and FormClosing set it.
    ''' </summary>
    Private ExitFlag As Boolean

#Region " -Enums- "

    ''' <summary>
    ''' Byte offsets into the reply header. RepText starts at 12 and is read as 40 bytes, ending at
    ''' 52, where MemberCode begins. MemberCode and TraderCode are 7 bytes each (52 to 58 and 59 to
    ''' 65), and TradeCount is read as 2 bytes at 68. TotSize, 72, is the header length and the
    ''' offset of the first detail record.
    ''' </summary>
    Enum FldReply
        MsgType = 0
        MsgTag = 4
        RepCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        TradeCount = 68
        TotSize = 72
        ''' <summary>
        ''' This is a count, not an offset: the number of detail records per reply packet. It shares
        ''' the value 8 with RepCode, which an enum allows. FillGridData moves to the next packet
        ''' after every eighth record.
        ''' </summary>
        PacketRepCount = 8
    End Enum

    ''' <summary>
    ''' Byte offsets inside one 52-byte detail record. Each numeric field from GroupId to
    ''' ClearingFeeLow is read as 4 bytes. ClientCode covers the 12 bytes from 36 to 47, and
    ''' ClientType is the single byte at 48; bytes 49 to 51 are never read. Each fee arrives as a
    ''' high part and a low part, which FillGridData recombines.
    ''' </summary>
    Enum FldReplyDet
        GroupId = 0
        SeriresId = 4
        ConfQty = 8
        UnConfQty = 12
        CloseQty = 16
        TradeFeehigh = 20
        TradeFeeLow = 24
        ClearingFeeHigh = 28
        ClearingFeeLow = 32
        ClientCode = 36
        ClientType = 48
        TotSize = 52
    End Enum

    ''' <summary>
    ''' Column indexes of MainGrid. They must stay in the same order as the columns Load adds to
    ''' tmpTable, because the grid is bound to that table and ConfMainGrid sets headers, widths and
    ''' cell types by these indexes.
    ''' </summary>
    Enum cMainGrid As Integer
        ClientCode = 0
        ClientType = 1
        GroupId = 2
        ProductCode = 3
        AssetCode = 4
        Maturity = 5
        CallPut = 6
        StrikePrice = 7
        ConfQty = 8
        UnConfQty = 9
        CloseQty = 10
        TradingFees = 11
        ClearingFees = 12
        TotCols = 13
    End Enum

    ''' <summary>
    ''' Column indexes of SubGrid, in the order of the tmpSubTable columns created in Load.
    ''' FillGridData uses them to write member rows cell by cell.
    ''' </summary>
    Enum cSubGrid As Integer
        MemberCode = 0
        ConfirmedQuantity = 1
        UnConfirmedQuantity = 2
        ClosedQuantity = 3
        TradingFees = 4
        ClearingFees = 5
        SubTotCols = 6
    End Enum

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Ends any refresh wait loop still spinning in btnRefresh_Click, then closes the form,
        ' which also runs FormClosing.
        ExitFlag = True
        Me.Close()
    End Sub

    Private Sub frmMemberTurnOver_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the window position that Load restores with setFormPosition. It then sets ExitFlag
        ' so a pending refresh wait stops, and unregisters the route so no more messages reach
        ' this form.
        Call getFormPosition(Me)
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmMemberTurnOver_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' Escape closes the form. Inside MainGrid, ConfMainGrid maps Escape to no grid action.
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub frmMemberTurnOver_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpSubColumn As New DataColumn

        ' Both client fee totals start at 0.00. The format adds no padding on the left, so 0 shows
        ' as 0.00 and 1234.5 as 1234.50.
        lblTotClearFees.Text = Format(0, "###########0.00")
        lblTotTradeFees.Text = Format(0, "###########0.00")

        ' Registers type 1605, the only type UMSRouteObj_UMSArrived acts on, then adds the route
        ' to the shared register that FormClosing removes it from.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)


        tmpColumn = New DataColumn

        ' The thirteen columns below are added in cMainGrid order. Text fields get MaxLength
        ' limits, quantities are Int32 and fees are Decimal.
        tmpColumn.ColumnName = "ClientCode"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 13
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ClientType"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 15
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        ' GroupId is a String column. FillGridData stores a number in it, which the table keeps as
        ' text, so sorting and the type-ahead LIKE search treat it as text.
        tmpColumn.ColumnName = "GroupId"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ProductCode"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 20
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "AssetCode"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 20
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "Maturity"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 20
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "CallPut"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "StrikePrice"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 12
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ConfQty"
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "UnConfQty"
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "CloseQty"
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "TradeFees"
        tmpColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ClearingFees"
        tmpColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(tmpColumn)

        ' Binds first, then ConfMainGrid styles the columns the binding created. The -1 allows
        ' click sorting on every column, and the view starts sorted by ClientCode.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ConfMainGrid()

        tmpSubColumn = New DataColumn

        ' Six columns in cSubGrid order. All quantity and fee columns here are Decimal, unlike the
        ' Int32 quantities of tmpTable.
        tmpSubColumn.ColumnName = "MemberCode"
        tmpSubColumn.DataType = System.Type.GetType("System.String")
        tmpSubColumn.MaxLength = 13
        tmpSubTable.Columns.Add(tmpSubColumn)

        tmpSubColumn = New DataColumn
        tmpSubColumn.ColumnName = "ConfirmedQuantity"
        tmpSubColumn.DataType = System.Type.GetType("System.Decimal")
        tmpSubTable.Columns.Add(tmpSubColumn)

        tmpSubColumn = New DataColumn
        tmpSubColumn.ColumnName = "UnConfirmedQuantity"
        tmpSubColumn.DataType = System.Type.GetType("System.Decimal")
        tmpSubTable.Columns.Add(tmpSubColumn)

        tmpSubColumn = New DataColumn
        tmpSubColumn.ColumnName = "ClosedQuantity"
        tmpSubColumn.DataType = System.Type.GetType("System.Decimal")
        tmpSubTable.Columns.Add(tmpSubColumn)

        tmpSubColumn = New DataColumn
        tmpSubColumn.ColumnName = "TradingFees"
        tmpSubColumn.DataType = System.Type.GetType("System.Decimal")
        tmpSubTable.Columns.Add(tmpSubColumn)

        tmpSubColumn = New DataColumn
        tmpSubColumn.ColumnName = "ClearingFees"
        tmpSubColumn.DataType = System.Type.GetType("System.Decimal")
        tmpSubTable.Columns.Add(tmpSubColumn)

        SubGrid.Sheets(0).DataSource = tmpSubTable
        SubGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        SubGrid.Sheets(0).AutoSortColumn(0)

        ConfSubGrid()
        ' With LastCol at 0, MainGrid_LeaveCell clears the search prefix the first time the user
        ' moves to any other column.
        LastCol = 0


    End Sub

    ''' <summary>
    ''' Applies key mappings, headers, alignment, widths and number and date cell types to MainGrid.
    ''' It runs in Load, after each successful FillGridData and after a grouping change, so these
    ''' settings are reapplied whenever the grid has been refilled or regrouped.
    ''' </summary>
    Function ConfMainGrid()
        Dim tmpQtyType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpFeesType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpClearingFeesType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpExpiryDate As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpEntryDate As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim tmpConfiredQty As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpUnConfiredQty As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpClosedQty As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpim As New FarPoint.Win.Spread.InputMap

#Region "Input Map"

        ' While focus is inside MainGrid, Tab and Escape are mapped to no action, so the grid
        ' neither moves the active cell on Tab nor handles Escape itself.
        tmpim = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tmpim.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        tmpim = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tmpim.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

#End Region

#Region "  Cell Type  "
        ' Maturity cells show the day and abbreviated month, such as 05 Mar.
        tmpEntryDate.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        tmpEntryDate.UserDefinedFormat = "dd MMM"

        tmpExpiryDate.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        tmpExpiryDate.UserDefinedFormat = "HH:mm:ss"

        tmpQtyType.DecimalPlaces = 4
        tmpQtyType.MaximumValue = 9999999999.9999

        ' Fees show two decimals with a ceiling just under one trillion. The three quantity types
        ' below show whole numbers up to 999999.
        tmpFeesType.DecimalPlaces = 2
        tmpFeesType.MaximumValue = 999999999999.99

        tmpClearingFeesType.DecimalPlaces = 2
        tmpClearingFeesType.MaximumValue = 999999999999.99

        tmpConfiredQty.DecimalPlaces = 0
        tmpConfiredQty.MaximumValue = 999999

        tmpUnConfiredQty.DecimalPlaces = 0
        tmpUnConfiredQty.MaximumValue = 999999

        tmpClosedQty.DecimalPlaces = 0
        tmpClosedQty.MaximumValue = 999999

#End Region

        With MainGrid.Sheets(0)
            ' One header row. Each line below sets one column's caption, alignment, width and, for
            ' Maturity, the quantities and the fees, a cell type. Text columns align left and
            ' numeric ones right; StrikePrice is right-aligned but keeps the default cell type.
            .ColumnHeader.RowCount = 1

            '     S.No	Header		  Width type   
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code" : .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ClientCode).Width = 250 : .Columns(cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type" : .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ClientType).Width = 85 : .Columns(cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "Group ID" : .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.GroupId).Width = 100 : .Columns(cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code" : .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ProductCode).Width = 100 : .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code" : .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.AssetCode).Width = 200 : .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity" : .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.Maturity).Width = 80 : .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.Maturity).CellType = tmpEntryDate
            .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put" : .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.CallPut).Width = 50 : .Columns(cMainGrid.CallPut).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price" : .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.StrikePrice).Width = 110 : .Columns(cMainGrid.StrikePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.ConfQty).Text = "Confirmed Quantity" : .ColumnHeader.Cells(0, cMainGrid.ConfQty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cMainGrid.ConfQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ConfQty).Width = 150 : .Columns(cMainGrid.ConfQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ConfQty).CellType = tmpConfiredQty
            .ColumnHeader.Cells(0, cMainGrid.UnConfQty).Text = "UnConfirmed Quantity" : .ColumnHeader.Cells(0, cMainGrid.UnConfQty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cMainGrid.UnConfQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.UnConfQty).Width = 150 : .Columns(cMainGrid.UnConfQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.UnConfQty).CellType = tmpUnConfiredQty
            .ColumnHeader.Cells(0, cMainGrid.CloseQty).Text = "Closed Quantity" : .ColumnHeader.Cells(0, cMainGrid.CloseQty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cMainGrid.CloseQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.CloseQty).Width = 150 : .Columns(cMainGrid.CloseQty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.CloseQty).CellType = tmpClosedQty
            .ColumnHeader.Cells(0, cMainGrid.TradingFees).Text = "Trading Fees" : .ColumnHeader.Cells(0, cMainGrid.TradingFees).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cMainGrid.TradingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.TradingFees).Width = 110 : .Columns(cMainGrid.TradingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.TradingFees).CellType = tmpFeesType
            .ColumnHeader.Cells(0, cMainGrid.ClearingFees).Text = "Clearing Fees" : .ColumnHeader.Cells(0, cMainGrid.ClearingFees).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cMainGrid.ClearingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ClearingFees).Width = 110 : .Columns(cMainGrid.ClearingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cMainGrid.ClearingFees).CellType = tmpClearingFeesType
        End With

        Call SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Styles SubGrid much as ConfMainGrid styles MainGrid, but only Tab is disabled. Every
    ''' quantity and fee column shares the 999999999999.99 ceiling; quantities show as whole numbers
    ''' and fees with two decimals.
    ''' </summary>
    Public Function ConfSubGrid()
        Dim tmpConfirmedQuantity As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpUnConfirmedQuantity As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpClosedQuantity As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpTradingFees As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpClearingFees As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tmpSubyIM As New FarPoint.Win.Spread.InputMap

#Region "Input Map"

        tmpSubyIM = Me.SubGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tmpSubyIM.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

#End Region

        tmpConfirmedQuantity.DecimalPlaces = 0
        tmpConfirmedQuantity.MaximumValue = 999999999999.99

        tmpUnConfirmedQuantity.DecimalPlaces = 0
        tmpUnConfirmedQuantity.MaximumValue = 999999999999.99

        tmpClosedQuantity.DecimalPlaces = 0
        tmpClosedQuantity.MaximumValue = 999999999999.99

        tmpTradingFees.DecimalPlaces = 2
        tmpTradingFees.MaximumValue = 999999999999.99

        tmpClearingFees.DecimalPlaces = 2
        tmpClearingFees.MaximumValue = 999999999999.99

        With SubGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cSubGrid.MemberCode).Text = "Member Code" : .ColumnHeader.Cells(0, cSubGrid.MemberCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left : .ColumnHeader.Cells(0, cSubGrid.MemberCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.MemberCode).Width = 100 : .Columns(cSubGrid.MemberCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cSubGrid.ConfirmedQuantity).Text = "Confirmed Quantity" : .ColumnHeader.Cells(0, cSubGrid.ConfirmedQuantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cSubGrid.ConfirmedQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.ConfirmedQuantity).Width = 100 : .Columns(cSubGrid.ConfirmedQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.ConfirmedQuantity).CellType = tmpConfirmedQuantity
            .ColumnHeader.Cells(0, cSubGrid.UnConfirmedQuantity).Text = "UnConfirmed Quantity" : .ColumnHeader.Cells(0, cSubGrid.UnConfirmedQuantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cSubGrid.UnConfirmedQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.UnConfirmedQuantity).Width = 100 : .Columns(cSubGrid.UnConfirmedQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.UnConfirmedQuantity).CellType = tmpUnConfirmedQuantity
            .ColumnHeader.Cells(0, cSubGrid.ClosedQuantity).Text = "Closed Quantity" : .ColumnHeader.Cells(0, cSubGrid.ClosedQuantity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cSubGrid.ClosedQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.ClosedQuantity).Width = 100 : .Columns(cSubGrid.ClosedQuantity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.ClosedQuantity).CellType = tmpClosedQuantity
            .ColumnHeader.Cells(0, cSubGrid.TradingFees).Text = "Trading Fees" : .ColumnHeader.Cells(0, cSubGrid.TradingFees).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cSubGrid.TradingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.TradingFees).Width = 100 : .Columns(cSubGrid.TradingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.TradingFees).CellType = tmpTradingFees
            .ColumnHeader.Cells(0, cSubGrid.ClearingFees).Text = "Clearing Fees" : .ColumnHeader.Cells(0, cSubGrid.ClearingFees).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right : .ColumnHeader.Cells(0, cSubGrid.ClearingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.ClearingFees).Width = 100 : .Columns(cSubGrid.ClearingFees).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center : .Columns(cSubGrid.ClearingFees).CellType = tmpClearingFees
        End With

        Call SetGridRow(SubGrid, 0)
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the spread's own search dialog on the active sheet with an empty search
        ' string.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Escapes a typed prefix for a DataTable.Select LIKE expression. A single quote is doubled so
    ''' it cannot close the string literal, and wildcard and bracket characters are wrapped in
    ''' brackets so they match literally. For example, O'K*1 becomes O''K[*]1. Only the trailing *
    ''' that the caller appends stays a wildcard.
    ''' </summary>
    Private Function EscapeFilterValue(ByVal value As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "*"c, "%"c, "["c, "]"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Type-ahead search on MainGrid's active column. lblSearch holds the prefix typed so far; each
    ''' key extends or shortens it, and the active row moves to the first match. A character that
    ''' leaves no match is removed again, so the prefix only grows while something still matches.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim tmpStr As String
        Dim tmpRowCount, tmpColCount As Integer
        Dim tmpFRow() As DataRow
        ' The grid's active column index is used directly as a tmpTable column index. This holds
        ' only while the grid columns keep the bound table's order.
        tmpStr = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            ' Backspace shortens the prefix and seeks again; an already empty prefix does nothing.
            ' Once the prefix is empty the LIKE pattern is just *, which matches every row and
            ' selects the first value in ascending order.
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(tmpStr).DataType.Name = "String" Then
                        ' String columns are matched in the table, not the grid. Select returns
                        ' the rows whose value starts with the prefix, sorted ascending, and the
                        ' first row's exact value is then searched for in the active column to
                        ' find its grid row. With prefix AB and values ABX and ABC, the row
                        ' holding ABC becomes active.
                        tmpFRow = tmpTable.Select(tmpStr & " LIKE '" & EscapeFilterValue(lblSearch.Text) & "*' ", tmpStr & " Asc")

                        If tmpFRow.Length > 0 Then
                            MainGrid.Search(0, tmpFRow(0)(tmpStr), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowCount, tmpColCount)
                            MainGrid.Sheets(0).ActiveRowIndex = tmpRowCount
                        End If
                    Else
                        ' Non-string columns, the quantities and fees, are searched in the grid
                        ' with the raw prefix text. tmpRowCount is -1 when nothing is found, and
                        ' the active row then stays unchanged.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowCount, tmpColCount)
                        If tmpRowCount <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = tmpRowCount
                        End If
                    End If
                End If
            Case Else
                ' Every other character, including control characters other than Backspace, is
                ' appended to the prefix before seeking.
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(tmpStr).DataType.Name = "String" Then
                    tmpFRow = tmpTable.Select(tmpStr & " LIKE '" & EscapeFilterValue(lblSearch.Text) & "*' ", tmpStr & " Asc")

                    If tmpFRow.Length > 0 Then
                        MainGrid.Search(0, tmpFRow(0)(tmpStr), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowCount, tmpColCount)
                        MainGrid.Sheets(0).ActiveRowIndex = tmpRowCount
                    Else
                        ' No row starts with the new prefix, so the character just typed is
                        ' dropped and the active row stays where it was.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, tmpRowCount, tmpColCount)
                    If tmpRowCount <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = tmpRowCount
                    Else
                        ' Same rollback for non-string columns when the grid search finds nothing.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' Moving to a different column starts a new search prefix; moving within the same column
        ' keeps it.
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text doubles as the toggle state. Apply Filter turns on auto-filter for every
        ' column of the active sheet and relabels the link; Remove Filter turns it off again.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Shared handler for the mark item and all five export menu items. It builds the list of the
    ''' thirteen column captions in cMainGrid order, preceded by an untyped first column with a
    ''' blank name. It passes that list, the clicked item as sender, FormName and tmpTable to
    ''' SetExportFlagTrue, then shows the default frmExport instance modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frmExp As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        Dim tmpTab As New DataTable

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTab.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTab.Columns.Add(tmpColumn)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Client Code"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Client Type"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Group ID"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Product Code"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Underlying Code"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Maturity"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Call/Put"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Strike Price"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Confirmed Quantity"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "UnConfirmed Quantity"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Closed Quantity"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Trading Fees"
        tmpTab.Rows.Add(tmpRow)

        tmpRow = tmpTab.NewRow
        tmpRow.Item("ColName") = "Clearing Fees"
        tmpTab.Rows.Add(tmpRow)

        Call SetExportFlagTrue(sender, FormName, tmpTab, tmpTable)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills frmExport directly for XML output. The selection grid gets the same thirteen captions,
    ''' all marked for export; the data grid and tmpPassTbl get this form's tmpTable; and only
    ''' XMLFlag is set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmExp As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        ' This local tmpTable shadows the field of the same name, so the export data below has to
        ' be reached as Me.tmpTable.
        Dim tmpTable As New DataTable
        Dim tmpCnt As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable.Columns.Add(tmpColumn)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Client Type"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Group ID"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Product Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Underlying Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Maturity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Call/Put"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Strike Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Confirmed Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "UnConfirmed Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Closed Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Trading Fees"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Clearing Fees"
        tmpTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable
            ' Column 0 is the blank-named checkbox column. Setting it True on every row selects
            ' all thirteen columns by default.
            For tmpCnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(tmpCnt, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False			'For Excel
            .ExcelWithHDFlag = False	'For Excel
            .XMLFlag = True				'For XML
            .tmpPassTbl = Me.tmpTable
        End With

        frmExport.ShowDialog()
    End Sub


    ''' <summary>
    ''' Same setup as the XML export, but for Excel with headers: ExcelWithHDFlag is set and the
    ''' other two flags are cleared.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmExp As New frmExport
        Dim tmpColumn As New DataColumn
        Dim tmpRow As DataRow
        ' Shadows the field as in the XML export; Me.tmpTable below is the form's data.
        Dim tmpTable As New DataTable
        Dim cellRange As FarPoint.Win.Spread.Model.CellRange
        Dim tmpCnt As Integer
        Dim tmpDate As String
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = " "
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New DataColumn
        tmpColumn.ColumnName = "ColName"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 50
        tmpTable.Columns.Add(tmpColumn)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Client Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Client Type"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Group ID"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Product Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Underlying Code"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Maturity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Call/Put"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Strike Price"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Confirmed Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "UnConfirmed Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Closed Quantity"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Trading Fees"
        tmpTable.Rows.Add(tmpRow)

        tmpRow = tmpTable.NewRow
        tmpRow.Item("ColName") = "Clearing Fees"
        tmpTable.Rows.Add(tmpRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpTable
            For tmpCnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(tmpCnt, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = Me.tmpTable
            .ExcelFlag = False 			'For Excel
            .XMLFlag = False			'For XML
            .ExcelWithHDFlag = True		'For Excel
            .tmpPassTbl = Me.tmpTable
        End With

        frmExport.ShowDialog()
    End Sub


    ''' <summary>
    ''' Parses the collected reply into the grids. After clearing both tables and SubGrid's rows, it
    ''' walks g1 detail records of 52 bytes each, starting after the 72-byte header. Records with
    ''' client type R become SubGrid rows and all others become tmpTable rows. It keeps separate fee
    ''' totals for the two groups and writes them to the four total labels at the end. ReplyArr is
    ''' passed ByRef and negative trading-fee bytes are rewritten in place, so the caller's buffer
    ''' changes too.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim cnt As Integer
        Dim pos As Integer
        Dim PrevPos As Integer
        Dim temp As DataColumn = New DataColumn
        Dim tmpRow As DataRow
        Dim g1 As Integer
        Dim tmpStr As String
        Dim tmpStr2 As String
        Dim tmpTradingFeesHigh As Double
        Dim tmpTradingFeesLow As Double
        Dim tmpClearingFeesHigh As Double
        Dim tmpClearingFeesLow As Double
        Dim tmpConfirmedQuantity As Double
        Dim tmpUnConfirmedQuantity As Double
        Dim tmpClosedQuantity As Double

        Dim tmpClearingFees As Double = 0
        Dim tmpTradingFees As Double = 0
        Dim tmpClearingFeesTotal As Double
        Dim tmpTradingFeesTotal As Double = 0

        ' Clearing first means each refresh replaces the previous result instead of adding to it,
        ' even when the reply holds no records.
        tmpTable.Rows.Clear()
        tmpSubTable.Rows.Clear()
        SubGrid.Sheets(0).Rows.Count = 0

        ' g1 is the record count that drives the loop; it comes from GetDLRows applied at the
        ' TradeCount offset.
        g1 = GetDLRows(ReplyArr, FldReply.TradeCount)
        ' pos is the offset of the current detail record; the first record starts right after the
        ' 72-byte header.
        pos = FldReply.TotSize

#Region " Packet Header "
        Dim MsgType As Integer = GetNumber(ReplyArr, FldReply.MsgType, 4)
        Dim MsgTag As Integer = GetNumber(ReplyArr, FldReply.MsgTag, 4)
        Dim RepCode As Integer = GetNumber(ReplyArr, FldReply.RepCode, 4)
        Dim RepText As String = Encoding.UTF8.GetString(ReplyArr, FldReply.RepText, 40) : RepText = GetTrimmedStr(RepText)
        Dim MemberCode As String = Encoding.UTF8.GetString(ReplyArr, FldReply.MemberCode, 7) : MemberCode = GetTrimmedStr(MemberCode)
        Dim TraderCode As String = Encoding.UTF8.GetString(ReplyArr, FldReply.TraderCode, 7) : TraderCode = GetTrimmedStr(TraderCode)
        Dim TradeCount As Integer = GetNumber(ReplyArr, FldReply.TradeCount, 2)
#End Region

        Dim ClientType As String
        Dim tmpNewType As String
        Dim tmpType As String


        For cnt = 1 To g1
            ' The one-byte ClientType at offset 48 decides the grid: R goes to SubGrid, and any
            ' other value goes to MainGrid.
            ClientType = Encoding.UTF8.GetString(ReplyArr, pos + FldReplyDet.ClientType, 1) : ClientType = GetTrimmedStr(ClientType)
            If ClientType <> "R" Then
                ' Per-record values are reset so nothing from the previous record carries over.
                tmpTradingFeesHigh = 0
                tmpTradingFeesLow = 0
                tmpClearingFeesHigh = 0
                tmpClearingFeesLow = 0
                tmpConfirmedQuantity = 0
                tmpUnConfirmedQuantity = 0
                tmpClosedQuantity = 0
                tmpType = ""

                tmpRow = tmpTable.NewRow
                tmpRow.Item("ClientCode") = Encoding.UTF8.GetString(ReplyArr, pos + FldReplyDet.ClientCode, 12) : tmpRow.Item("ClientCode") = GetTrimmedStr(tmpRow.Item("ClientCode"))
                tmpType = Encoding.UTF8.GetString(ReplyArr, pos + FldReplyDet.ClientType, 1) : tmpType = GetTrimmedStr(tmpType)
                If tmpType = "N" Then
                    tmpRow.Item("ClientType") = "Normal"
                ElseIf tmpType = "O" Then
                    tmpRow.Item("ClientType") = "OWN"
                ElseIf tmpType = "I" Then
                    tmpRow.Item("ClientType") = "Institutional"
                End If
                ' GroupId stays empty when AreAll255 returns True for its four bytes. Otherwise
                ' the 4-byte number is stored as text in the String column.
                If Not AreAll255(ReplyArr, pos + FldReplyDet.GroupId, 4) Then
                    tmpRow.Item("GroupId") = GetNumber(ReplyArr, pos + FldReplyDet.GroupId, 4)
                End If
                ' The 4-byte series id is read three times. It is resolved to the product name,
                ' asset code and maturity through GetProductIdfromSeriesId, GetProductName,
                ' GetAssetCode and GetSeriesMaturity.
                tmpRow.Item("ProductCode") = GetProductName(GetProductIdfromSeriesId((GetNumber(ReplyArr, pos + FldReplyDet.SeriresId, 4))))
                tmpRow.Item("AssetCode") = GetAssetCode(GetProductIdfromSeriesId((GetNumber(ReplyArr, pos + FldReplyDet.SeriresId, 4))))
                tmpRow.Item("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, pos + FldReplyDet.SeriresId, 4))
                tmpRow.Item("UnConfQty") = GetNumber(ReplyArr, pos + FldReplyDet.UnConfQty, 4)
                ' ConfQty is filled only for Institutional (I) rows and left empty for other
                ' client rows. SubGrid rows always get it.
                If tmpType = "I" Then tmpRow.Item("ConfQty") = GetNumber(ReplyArr, pos + FldReplyDet.ConfQty, 4)
                tmpRow.Item("CloseQty") = GetNumber(ReplyArr, pos + FldReplyDet.CloseQty, 4)

                ' Fees arrive as two 4-byte parts in hundredths. The high part is divided by 100
                ' here and later scaled by 10,000,000.
                tmpTradingFeesHigh = GetNumber(ReplyArr, pos + FldReplyDet.TradeFeehigh, 4) / 100
                ' A first low-part byte of 255 marks a negative value. Each of the four bytes is
                ' replaced by 255 minus itself, the result n is read, and the fee becomes -(n + 1)
                ' / 100. For example, a complemented value of 99 gives -(99 + 1) / 100 = -1.00.
                ' The bytes change inside ReplyArr itself, and afterwards the first byte is 0.
                If ReplyArr(pos + FldReplyDet.TradeFeeLow + 0) = 255 Then
                    ReplyArr(pos + FldReplyDet.TradeFeeLow + 0) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 0)
                    ReplyArr(pos + FldReplyDet.TradeFeeLow + 1) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 1)
                    ReplyArr(pos + FldReplyDet.TradeFeeLow + 2) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 2)
                    ReplyArr(pos + FldReplyDet.TradeFeeLow + 3) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 3)
                    tmpTradingFeesLow = (-1 * (GetNumber(ReplyArr, pos + FldReplyDet.TradeFeeLow, 4) + 1)) / 100
                Else
                    tmpTradingFeesLow = GetNumber(ReplyArr, pos + FldReplyDet.TradeFeeLow, 4) / 100
                End If
                ' The two parts are recombined as high / 100 * 10,000,000 + low / 100. For
                ' example, high 3 and low 4500 give 0.03 * 10,000,000 + 45 = 300,045.00.
                tmpRow.Item("TradeFees") = Val(tmpTradingFeesHigh) * 10000000 + Val(tmpTradingFeesLow) ' For Cimculating 20 digit no we wrote like that					

                ' Clearing fees use the same recombination, but the low part is taken as GetNumber
                ' returns it, with no 255 check.
                tmpClearingFeesHigh = GetNumber(ReplyArr, pos + FldReplyDet.ClearingFeeHigh, 4) / 100
                tmpClearingFeesLow = GetNumber(ReplyArr, pos + FldReplyDet.ClearingFeeLow, 4) / 100
                tmpRow.Item("ClearingFees") = Val(tmpClearingFeesHigh) * 10000000 + Val(tmpClearingFeesLow) ' For Cimculating 20 digit no we wrote like that

                ' Running totals for client rows only; they feed lblTotClearFees and
                ' lblTotTradeFees.
                tmpClearingFees = tmpClearingFees + Val(tmpRow.Item("ClearingFees"))
                tmpTradingFees = tmpTradingFees + Val(tmpRow.Item("TradeFees"))
                ' The row is added only after all its fields are set, and it appears in MainGrid
                ' through the binding.
                tmpTable.Rows.Add(tmpRow)
            Else
                With SubGrid.Sheets(0)
                    ' Each member record adds one SubGrid row, and every cell write below
                    ' addresses that new last row, Rows.Count - 1.
                    .Rows.Count = .Rows.Count + 1
                    ' The member code shown here is read from the record's 12-byte ClientCode
                    ' field.
                    .Cells(.Rows.Count - 1, cSubGrid.MemberCode).Text = Encoding.UTF8.GetString(ReplyArr, pos + FldReplyDet.ClientCode, 12) : .Cells(.Rows.Count - 1, cSubGrid.MemberCode).Text = GetTrimmedStr(.Cells(.Rows.Count - 1, cSubGrid.MemberCode).Text)
                    .Cells(.Rows.Count - 1, cSubGrid.ConfirmedQuantity).Value = GetNumber(ReplyArr, pos + FldReplyDet.ConfQty, 4)
                    .Cells(.Rows.Count - 1, cSubGrid.UnConfirmedQuantity).Value = GetNumber(ReplyArr, pos + FldReplyDet.UnConfQty, 4)
                    .Cells(.Rows.Count - 1, cSubGrid.ClosedQuantity).Value = GetNumber(ReplyArr, pos + FldReplyDet.CloseQty, 4)

                    tmpTradingFeesHigh = GetNumber(ReplyArr, pos + FldReplyDet.TradeFeehigh, 4) / 100
                    ' The sign handling matches the client rows.
                    If ReplyArr(pos + FldReplyDet.TradeFeeLow + 0) = 255 Then
                        ReplyArr(pos + FldReplyDet.TradeFeeLow + 0) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 0)
                        ReplyArr(pos + FldReplyDet.TradeFeeLow + 1) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 1)
                        ReplyArr(pos + FldReplyDet.TradeFeeLow + 2) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 2)
                        ReplyArr(pos + FldReplyDet.TradeFeeLow + 3) = 255 - ReplyArr(pos + FldReplyDet.TradeFeeLow + 3)
                        tmpTradingFeesLow = (-1 * (GetNumber(ReplyArr, pos + FldReplyDet.TradeFeeLow, 4) + 1)) / 100
                    Else
                        tmpTradingFeesLow = GetNumber(ReplyArr, pos + FldReplyDet.TradeFeeLow, 4) / 100
                    End If
                    ' Same recombination as the client rows. The cell's value is read back below
                    ' for the member totals.
                    .Cells(.Rows.Count - 1, cSubGrid.TradingFees).Value = Val(tmpTradingFeesHigh) * 10000000 + Val(tmpTradingFeesLow)

                    tmpClearingFeesHigh = GetNumber(ReplyArr, pos + FldReplyDet.ClearingFeeHigh, 4) / 100
                    tmpClearingFeesLow = GetNumber(ReplyArr, pos + FldReplyDet.ClearingFeeLow, 4) / 100
                    .Cells(.Rows.Count - 1, cSubGrid.ClearingFees).Value = Val(tmpClearingFeesHigh) * 10000000 + Val(tmpClearingFeesLow)

                    ' Member totals are summed from the cell values just written and feed
                    ' lblTotClearFees1 and lblTotTradeFees1.
                    tmpClearingFeesTotal = tmpClearingFeesTotal + .Cells(.Rows.Count - 1, cSubGrid.ClearingFees).Value
                    tmpTradingFeesTotal = tmpTradingFeesTotal + .Cells(.Rows.Count - 1, cSubGrid.TradingFees).Value
                End With
            End If
            ' Within a packet, records sit back to back, 52 bytes apart.
            pos = pos + (FldReplyDet.TotSize)       'Increment pos by TotSize

            ' After every eighth record, the next one starts in the following packet: pos jumps to
            ' that packet's start plus the 72-byte header. Records 1 to 8 sit at 72, 124, ...,
            ' 436; for cnt = 8, record 9 starts at RepPacketSize + 72, and for cnt = 16, at 2 *
            ' RepPacketSize + 72. The division is exact because it runs only when cnt is a
            ' multiple of 8.
            If cnt Mod FldReply.PacketRepCount = 0 Then pos = cnt / FldReply.PacketRepCount * RepPacketSize + 72
        Next

        ' Client totals go to the first pair of labels and member totals to the second, all with
        ' two decimals.
        lblTotClearFees.Text = Format(tmpClearingFees, "###########0.00")
        lblTotTradeFees.Text = Format(tmpTradingFees, "###########0.00")
        lblTotClearFees1.Text = Format(tmpClearingFeesTotal, "###########0.00")
        lblTotTradeFees1.Text = Format(tmpTradingFeesTotal, "###########0.00")
    End Sub

    ''' <summary>
    ''' Runs for each message delivered to UMSRouteObj. Fetch is called whatever the type, but the
    ''' wait loop in btnRefresh_Click ends only when the type is 1605 and the 4-byte number at
    ''' offset 24 equals PacketReplyId.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim UMSArr() As Byte
        Dim Reply As String = ""

        UMSArr = UMSRouteObj.Fetch
        If UMSType = 1605 And GetNumber(UMSArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    Private Sub btnmemSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmemSummary.Click
        ' Disables itself and sets the heights of TableLayoutPanel1 rows 4 and 5 to 100 and 40.
        ' Nothing in this form re-enables the button, so this happens once per form instance.
        btnmemSummary.Enabled = False
        TableLayoutPanel1.RowStyles(4).Height = 100
        TableLayoutPanel1.RowStyles(5).Height = 40
    End Sub

    Private Sub TableLayoutPanel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TableLayoutPanel1.Paint

    End Sub

    ''' <summary>
    ''' Sends the turnover request, blocks in a DoEvents loop until ExitFlag is set, then parses the
    ''' reply. The button stays disabled during the wait and is re-enabled once the reply has been
    ''' handled or the send has failed. Shown calls this handler directly as well.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False
        Dim SendArr() As Byte
        Dim UArr() As Byte
        Dim Count As Integer
        Dim FinalObj() As Byte
        Dim IsAnyData As Boolean

        SendArr = GetSendArr(PacketRequestId)
        ' Me.Tag is reset to a Button, which is not an array; the loop below treats Tag turning
        ' into a byte array as a chunk of reply data. Init.SocketRcvArr is emptied before sending
        ' because it is read as the reply buffer after the loop.
        Me.Tag = New Button
        ReDim Init.SocketRcvArr(-1)

        ' The send counts as successful only when DispatchMsg reports the full request length. Any
        ' other count shows a transmission error without waiting.
        Count = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        If Count = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Member Turn Over Query Sent, Waiting for Reply !")
            ' Cleared right before the loop, which ends as soon as UMSRouteObj_UMSArrived, Cancel
            ' or FormClosing sets it.
            ExitFlag = False
            IsAnyData = False
            Do While ExitFlag = False
                ' Each time Tag has been replaced by a byte array, that chunk is appended to
                ' FinalObj and Tag goes back to the placeholder. The first chunk sizes FinalObj;
                ' later chunks grow it with ReDim Preserve and are copied to the end. For chunks
                ' of 100 and 60 bytes, FinalObj grows to 160 and the second chunk lands at index
                ' 100.
                If Me.Tag.GetType.IsArray = True Then
                    UArr = Me.Tag
                    Me.Tag = New Button
                    If Not IsAnyData Then
                        ReDim Preserve FinalObj(UArr.GetLength(0) - 1)
                        Array.Copy(UArr, 0, FinalObj, 0, UArr.GetLength(0))
                    Else
                        ReDim Preserve FinalObj(FinalObj.GetLength(0) + UArr.GetLength(0) - 1)
                        Array.Copy(UArr, 0, FinalObj, (FinalObj.GetLength(0) - UArr.GetLength(0)), UArr.GetLength(0))
                    End If
                    IsAnyData = True
                End If
                ' DoEvents keeps the form responsive and lets the events that set ExitFlag run on
                ' this thread while this handler is still active.
                Application.DoEvents()
            Loop
            ' The bytes parsed are those in Init.SocketRcvArr, which replace whatever was gathered
            ' from Tag. An empty buffer is taken to mean the request returned no data.
            FinalObj = Init.SocketRcvArr
            IsAnyData = IIf(FinalObj.Length = 0, False, True)
            ' The pending reply registration for PacketReplyId is removed before any parsing.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If IsAnyData = True Then
                ' The grids are refilled only when UpdateFBStatus, given the reply bytes, reports
                ' success. ConfMainGrid then reapplies the column settings.
                If UpdateFBStatus(lblReplyImage, lblReplyText, FinalObj) = Init.eFBStatus.eFBStatus_Success Then
                    Call FillGridData(FinalObj)
                    Call ConfMainGrid()
                End If
            Else
                ' An empty reply is still reported as processed, and the grids keep their previous
                ' contents.
                UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Member Turn Over Processed!")
            End If
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub

    Private Sub frmMemberTurnOver_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Loads the data automatically once the form is first shown, including the blocking wait
        ' for the reply.
        Call btnRefresh_Click(sender, e)
    End Sub

    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Utility.SetGrouping updates MainGrid's grouping with the link, label and policy box;
        ' ConfMainGrid then restores the headers and cell types.
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the shared clsCustColor theme to panels, labels, links, buttons, the reply text and
    ''' both grids. It always returns True.
    ''' </summary>
    Function SetColor() As Boolean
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
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        Panel4.BackColor = clsCustColor.ActionBar_BackColor

        ' The fee captions and all four total labels use the Label_MTM colours, for the client
        ' totals and the member totals alike.
        Label1.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label1.BackColor = clsCustColor.Label_MTM_BackColor

        Label3.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label3.BackColor = clsCustColor.Label_MTM_BackColor

        lblTotClearFees.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotClearFees.BackColor = clsCustColor.Label_MTM_BackColor
        lblTotTradeFees.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotTradeFees.BackColor = clsCustColor.Label_MTM_BackColor

        Panel5.BackColor = clsCustColor.ActionBar_BackColor

        Label4.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label4.BackColor = clsCustColor.Label_MTM_BackColor
        Label7.ForeColor = clsCustColor.Label_MTM_ForeColor
        Label7.BackColor = clsCustColor.Label_MTM_BackColor

        lblTotClearFees1.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotClearFees1.BackColor = clsCustColor.Label_MTM_BackColor
        lblTotTradeFees1.ForeColor = clsCustColor.Label_MTM_ForeColor
        lblTotTradeFees1.BackColor = clsCustColor.Label_MTM_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnmemSummary.ForeColor = clsCustColor.ActionButton_ForeColor
        btnmemSummary.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Call clsCustColor.SetGridSkin(MainGrid)
        Call clsCustColor.SetGridSkin(SubGrid)
        Return True
    End Function
End Class
