''' <summary>
''' Shows client-wise margin and mark-to-market figures per contract in a Spread grid, fetched
''' through a request/reply exchange over Init.MITAREN_MsgBridge. Load builds tmpTable with columns
''' in cMainGrid order and binds it to MainGrid. Shown then runs btnRefresh_Click. That method sends
''' request id 3097 and spins a DoEvents loop until ExitFlag is set, either by the reply-id match in
''' UMSRouteObj_UMSArrived or by closing, then hands the reply bytes to FillGridData. FillGridData
''' decodes fixed-width records at the offsets in eClientWiseMarginMTMReplyDet and completes each
''' row from Init.SeriesArr. Key, link and menu handlers add incremental search, filtering,
''' grouping, export through tblExport and printing of the current selection.
''' </summary>
Public Class frmClientwiseMargin_MTM
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Receives routed messages. Load registers it for message type 1605 and adds it to the
    ''' bridge's route register, and FormClosing removes it, so UMSArrived is wired up for the
    ''' form's open lifetime.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing table for MainGrid. Its column order must match cMainGrid because ConfMainGrid and
    ''' the search code address grid columns by enum index. FillGridData clears and refills it on
    ''' each successful refresh.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Rebuilt from scratch by CreateExportTable before each export. Its columns carry display
    ''' names instead of tmpTable's internal names.
    ''' </summary>
    Dim tblExport As New DataTable
    ''' <summary>
    ''' Column index the current search text belongs to; MainGrid_LeaveCell clears lblSearch when
    ''' the active column moves away from it.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Set by the caller before printing. BtnPrint_Click picks its report header from these flags,
    ''' checking Serieswise first.
    ''' </summary>
    Public Clientwise, Serieswise As Boolean
    ''' <summary>
    ''' Used as the export entry name; MnuMark_Click replaces '/' with '_', giving 'Client wise
    ''' Margin_ MTM'.
    ''' </summary>
    Dim FormName As String = "Client wise Margin/ MTM"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Ends the wait loop in btnRefresh_Click when True. It is set by the reply handler, the Close
    ''' button and FormClosing, and reset to False just before each wait starts.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Request and reply ids passed together to DispatchMsg. The reply id is also compared with the
    ''' 4-byte number at offset 24 of each arriving message, and is used to drop the pending message
    ''' node after the wait.
    ''' </summary>
    Private PacketRequestId As Integer = 3097
    Private PacketReplyId As Integer = 3597
    ''' <summary>
    ''' Index into Init.SeriesArr for the record being decoded, shared by FillGridData and
    ''' nFillGridData and overwritten for each record.
    ''' </summary>
    Dim IdxSeriesArr As Integer
    ''' <summary>
    ''' Grid column indices. Members 0 to 19 match tmpTable's columns in the order Load adds them,
    ''' and TotCols equals 20, the column count.
    ''' </summary>
    Public Enum cMainGrid
        ClientCode
        ClientType
        Symbol
        ProductCode
        AssetCode
        Maturity
        AppliedClosePrice
        OpenPosition
        OpenPositionVal
        TotalMargin
        TotalMTM
        IMAmt
        ELMAmt
        AMAmt
        SMAmt
        DMAmt
        CMAmt
        OMAmt
        NotionalMTM
        CrystallizedMTM
        TotCols
    End Enum
    ''' <summary>
    ''' Reply header layout: the record count is a 2-byte field at byte 230, so the first detail
    ''' record starts at byte 232. TotalLen shares the value 2 with CMMDetCount_Len, which VB allows
    ''' in an enum.
    ''' </summary>
    Public Enum eClientWiseMarginMTMReply
        CMMDetCount = 230
        CMMDetCount_Len = 2
        TotalLen = 2
    End Enum
    ''' <summary>
    ''' Absolute byte offsets of a detail record's fields inside a reply packet, counting the
    ''' 232-byte header, followed by the field widths. Fields are contiguous: ClientCode 232+25 =
    ''' 257, ClientType 257+1 = 258, and so on up to CrystallizedMTM 330+8 = 338. One record
    ''' therefore spans 338 − 232 = 106 bytes, which is TotalLen. Changing any width means shifting
    ''' every later offset and TotalLen with it.
    ''' </summary>
    Public Enum eClientWiseMarginMTMReplyDet
        ClientCode = 232
        ClientType = 257
        ContractId = 258
        AppliedClosePrice = 262
        OpenPosition = 266
        OpenPositionVal = 270
        TotalMargin = 278
        TotalMTM = 286
        IMAmt = 294
        ELMAmt = 298
        AMAmt = 302
        SMAmt = 306
        DMAmt = 310
        CMAmt = 314
        OMAmt = 318
        NotionalMTM = 322
        CrystallizedMTM = 330

        ClientCode_Len = 25
        ClientType_Len = 1
        ContractId_Len = 4
        AppliedClosePrice_Len = 4
        OpenPosition_Len = 4
        OpenPositionVal_Len = 8
        TotalMargin_Len = 8
        TotalMTM_Len = 8
        IMAmt_Len = 4
        ELMAmt_Len = 4
        AMAmt_Len = 4
        SMAmt_Len = 4
        DMAmt_Len = 4
        CMAmt_Len = 4
        OMAmt_Len = 4
        NotionalMTM_Len = 8
        CrystallizedMTM_Len = 8
        TotalLen = 106
    End Enum
    Public Enum eTradeReq
        LastTrdSeqNo = 70
        LastTrdSeqNo_Len = 4
    End Enum

    ''' <summary>
    ''' Setting ExitFlag releases a refresh still waiting in its DoEvents loop. Removing UMSRouteObj
    ''' from the register stops further reply events reaching a closing form.
    ''' </summary>
    Private Sub frmClientwiseMargin_MTM_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Utility.getFormPosition(Me)
        ExitFlag = True
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmClientwiseMargin_MTM_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. The route object is registered for type 1605 before any refresh can run.
    ''' tmpTable gets all its columns before it is bound as MainGrid's DataSource, so ConfMainGrid
    ''' can address them by cMainGrid index.
    ''' </summary>
    Private Sub frmClientwiseMargin_MTM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Utility.setFormPosition(Me)
        SetColor()
        Dim NewCol As New DataColumn
        ' The message type is registered on the route object before it joins the bridge's
        ' register.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add((UMSRouteObj))

        ' Columns are added in cMainGrid order. Inserting or moving a column here needs the same
        ' change in cMainGrid, ConfMainGrid, CreateExportTable and the export name list.
        NewCol = New DataColumn

        NewCol.ColumnName = "ClientCode"
        NewCol.DataType = System.Type.GetType("System.String")
        ' MaxLength 25 matches ClientCode_Len, the width of the field in the reply.
        NewCol.MaxLength = 25
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "ClientType"
        NewCol.DataType = System.Type.GetType("System.String")
        ' ClientType holds a display name (Normal, OWN, Institutional) rather than the 1-byte
        ' code, so it needs more than one character.
        NewCol.MaxLength = 15
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Symbol"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 40
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "ProductCode"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 20
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "AssetCode"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 20
        tmpTable.Columns.Add(NewCol)

        ' Maturity is filled from the series entry's expiry date, not from the reply bytes.
        NewCol = New DataColumn
        NewCol.ColumnName = "Maturity"
        NewCol.DataType = System.Type.GetType("System.DateTime")
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "AppliedClosePrice"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)


        ' Int32 holds the 4-byte open position count. The money columns are Decimal because their
        ' raw integers are divided by 100.
        NewCol = New DataColumn
        NewCol.ColumnName = "OpenPosition"
        NewCol.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "OpenPositionVal"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "TotalMargin"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "TotalMTM"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)


        NewCol = New DataColumn
        NewCol.ColumnName = "IMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "ELMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "AMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "SMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "DMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "CMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "OMAmt"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "NotionalMTM"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "CrystallizedMTM"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(NewCol)

        ' Binding makes the grid follow tmpTable, so FillGridData only needs to clear and add
        ' DataRows. Passing -1 enables click-to-sort on every column, and the sheet starts sorted
        ' on ClientCode.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ConfMainGrid()
        ' Column 0 is the baseline that MainGrid_LeaveCell compares the next active column
        ' against.
        LastCol = 0


    End Sub

    ''' <summary>
    ''' Applies header captions, widths, alignment and number formats to each grid column by
    ''' cMainGrid index. It runs at load, after each completed refresh wait and after each grouping
    ''' toggle.
    ''' </summary>
    Function ConfMainGrid()

        Dim cellTime As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim cellHM As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim cellDate As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim cellDM As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim cellNum As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim cellLot As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim cellPrice As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim imap As New FarPoint.Win.Spread.InputMap
        ' Mapping Tab to no action in the grid's focused input map keeps the grid from acting on
        ' Tab.
        imap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        cellTime.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.LongTime
        cellTime.UserDefinedFormat = "HH:mm:ss"
        cellHM.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.LongTime
        cellHM.UserDefinedFormat = "HH:mm:ss"
        cellDate.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate
        cellDM.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.LongTime
        cellDM.UserDefinedFormat = "dd MMM"
        cellNum.DecimalPlaces = 2
        cellNum.MaximumValue = 999999999999.99
        ' Price format has 4 decimals and a cap of 9999999999.9999. It is used for every money
        ' column, so 1234.5 shows as 1234.5000.
        cellPrice.DecimalPlaces = 4
        cellPrice.MaximumValue = 9999999999.9999
        ' Lot format is whole numbers up to 999999. In this layout it is assigned to OpenPosition
        ' alone.
        cellLot.DecimalPlaces = 0
        cellLot.MaximumValue = 999999


        With MainGrid.Sheets(0)
            ' A single header row, so every caption below goes in header row 0.
            .ColumnHeader.RowCount = 1

            ' Text columns are left-aligned and numeric columns right-aligned. Every column is
            ' vertically centred.
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 200 * 1
            .Columns(cMainGrid.ClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 85 * 1
            .Columns(cMainGrid.ClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Symbol).Text = "Symbol"
            .ColumnHeader.Cells(0, cMainGrid.Symbol).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Symbol).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Symbol).Width = 200 * 1
            .Columns(cMainGrid.Symbol).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ProductCode).Width = 200 * 1
            .Columns(cMainGrid.ProductCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AssetCode).Width = 180 * 1
            .Columns(cMainGrid.AssetCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
            .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Maturity).Width = 80 * 1
            .Columns(cMainGrid.Maturity).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.AppliedClosePrice).Text = "Applied Close Price"
            .ColumnHeader.Cells(0, cMainGrid.AppliedClosePrice).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AppliedClosePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AppliedClosePrice).Width = 110 * 1
            .Columns(cMainGrid.AppliedClosePrice).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' From AppliedClosePrice onward each column gets a number cell type. The five text
            ' columns and Maturity keep their default cell type.
            .Columns(cMainGrid.AppliedClosePrice).CellType = cellPrice

            .ColumnHeader.Cells(0, cMainGrid.OpenPosition).Text = "Open Position"
            .ColumnHeader.Cells(0, cMainGrid.OpenPosition).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.OpenPosition).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OpenPosition).Width = 100 * 1
            .Columns(cMainGrid.OpenPosition).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OpenPosition).CellType = cellLot

            .ColumnHeader.Cells(0, cMainGrid.OpenPositionVal).Text = "Open Position Value"
            .ColumnHeader.Cells(0, cMainGrid.OpenPositionVal).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.OpenPositionVal).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OpenPositionVal).Width = 110 * 1
            .Columns(cMainGrid.OpenPositionVal).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' OpenPositionVal uses the 4-decimal price format, although its values carry two
            ' decimals after the divide by 100.
            .Columns(cMainGrid.OpenPositionVal).CellType = cellPrice

            .ColumnHeader.Cells(0, cMainGrid.TotalMargin).Text = "Total Margin"
            .ColumnHeader.Cells(0, cMainGrid.TotalMargin).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.TotalMargin).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TotalMargin).Width = 110 * 1
            .Columns(cMainGrid.TotalMargin).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TotalMargin).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.TotalMTM).Text = "Total MTM"
            .ColumnHeader.Cells(0, cMainGrid.TotalMTM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.TotalMTM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TotalMTM).Width = 110 * 1
            .Columns(cMainGrid.TotalMTM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TotalMTM).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.IMAmt).Text = "IM Amount"
            .ColumnHeader.Cells(0, cMainGrid.IMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.IMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.IMAmt).Width = 110 * 1
            .Columns(cMainGrid.IMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.IMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.ELMAmt).Text = "ELM Amount"
            .ColumnHeader.Cells(0, cMainGrid.ELMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.ELMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ELMAmt).Width = 110 * 1
            .Columns(cMainGrid.ELMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ELMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.AMAmt).Text = "AM Amount"
            .ColumnHeader.Cells(0, cMainGrid.AMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.AMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AMAmt).Width = 110 * 1
            .Columns(cMainGrid.AMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.AMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.SMAmt).Text = "SM Amount"
            .ColumnHeader.Cells(0, cMainGrid.SMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.SMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SMAmt).Width = 110 * 1
            .Columns(cMainGrid.SMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.DMAmt).Text = "DM Amount"
            .ColumnHeader.Cells(0, cMainGrid.DMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.DMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.DMAmt).Width = 110 * 1
            .Columns(cMainGrid.DMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.DMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.CMAmt).Text = "CM Amount"
            .ColumnHeader.Cells(0, cMainGrid.CMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.CMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CMAmt).Width = 110 * 1
            .Columns(cMainGrid.CMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.OMAmt).Text = "OM Amount"
            .ColumnHeader.Cells(0, cMainGrid.OMAmt).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.OMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OMAmt).Width = 110 * 1
            .Columns(cMainGrid.OMAmt).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OMAmt).CellType = cellPrice


            .ColumnHeader.Cells(0, cMainGrid.NotionalMTM).Text = "Notional MTM"
            .ColumnHeader.Cells(0, cMainGrid.NotionalMTM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.NotionalMTM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NotionalMTM).Width = 110 * 1
            .Columns(cMainGrid.NotionalMTM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NotionalMTM).CellType = cellPrice


            ' CrystallizedMTM is captioned 'MTM Loss', the same name CreateExportTable uses for
            ' it.
            .ColumnHeader.Cells(0, cMainGrid.CrystallizedMTM).Text = "MTM Loss"
            .ColumnHeader.Cells(0, cMainGrid.CrystallizedMTM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.CrystallizedMTM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CrystallizedMTM).Width = 110 * 1
            .Columns(cMainGrid.CrystallizedMTM).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.CrystallizedMTM).CellType = cellPrice

        End With
        Utility.SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Ctrl+F opens Spread's search dialog on the active sheet with an empty starting text.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' Escapes text for a DataTable.Select LIKE pattern. A single quote is doubled so the string
    ''' literal stays closed, and [, ], * and % are wrapped in brackets so they match literally. For
    ''' example, O'[1] becomes O''[[]1[]]. The caller appends the trailing * wildcard after
    ''' escaping.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "'"c
                    sb.Append("''")
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Incremental search on the active column: printable keys append to lblSearch, Backspace
    ''' removes its last character, and the grid then jumps to a matching row. String columns use a
    ''' prefix LIKE query on tmpTable, while other columns search the grid text directly.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim recIndex As Integer
        Dim colIndex As Integer
        Dim res() As DataRow
        ' The active grid column index is reused as a tmpTable column index, which relies on both
        ' sharing cMainGrid order.
        Dim Str1 As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                ' Backspace on an empty search text does nothing. Shortening the text to empty
                ' makes the pattern '*', which selects every row and jumps to the smallest value
                ' in the column.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(Str1).DataType.Name = "String" Then
                        ' Rows are sorted ascending, so res(0) is the smallest value with the
                        ' typed prefix. Its exact value is then searched in the grid to find the
                        ' displayed row, which can differ from the table row once the grid is
                        ' sorted.
                        res = tmpTable.Select(Str1 & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", Str1 & " Asc")
                        If res.Length > 0 Then
                            MainGrid.Search(0, res(0).Item(Str1), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, _
                                            MainGrid.Sheets(0).ActiveColumnIndex, recIndex, colIndex)
                            ' recIndex is filled by the grid search as an out parameter holding
                            ' the displayed row of the hit.
                            MainGrid.Sheets(0).ActiveRowIndex = recIndex
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, _
                                                                    MainGrid.Sheets(0).ActiveColumnIndex, recIndex, colIndex)
                        If recIndex <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = recIndex
                        End If
                    End If

                End If
            Case Else
                ' The character is appended first and removed again below when nothing matches, so
                ' lblSearch keeps only a prefix that exists. Example: with codes ABC and ABD,
                ' typing A then B selects ABC. Typing Z next finds no 'ABZ*' row, and the text
                ' reverts to AB.
                lblSearch.Text = lblSearch.Text + e.KeyChar
                If tmpTable.Columns(Str1).DataType.Name = "String" Then
                    res = tmpTable.Select(Str1 & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", Str1 & " Asc")
                    If res.Length > 0 Then
                        MainGrid.Search(0, res(0).Item(Str1), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, _
                                        MainGrid.Sheets(0).ActiveColumnIndex, recIndex, colIndex)
                        MainGrid.Sheets(0).ActiveRowIndex = recIndex
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    ' Non-string columns, such as numbers and dates, are searched by the typed
                    ' text within the active column. A recIndex of -1 means no hit, so the row
                    ' stays put and the last character is dropped.
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, _
                                                                    MainGrid.Sheets(0).ActiveColumnIndex, recIndex, colIndex)
                    If recIndex <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = recIndex
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Moving to another column clears the search text, since a prefix typed for one column does
    ''' not apply to another. Moving between rows in the same column keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    ''' <summary>
    ''' The link text doubles as the toggle state. 'Apply Filter' turns on auto-filter for every
    ''' column and relabels the link; any other text turns it off.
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
    ''' ExitFlag is set before Close so a refresh waiting in its DoEvents loop stops.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ExitFlag = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies each tmpTable row into a fresh tblExport whose columns carry display names. Column
    ''' order matches the grid and the name list in MnuMark_Click. Returns True once all rows are
    ''' copied.
    ''' </summary>
    Function CreateExportTable() As Boolean
        Dim NewCol As DataColumn
        Dim NewRow As DataRow
        tblExport = New DataTable

        NewCol = New DataColumn
        NewCol.ColumnName = "ClientCode"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 25
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Client Type"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 15
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Symbol"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 40
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Product Code"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 20
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Underlying Code"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 20
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Maturity"
        NewCol.DataType = System.Type.GetType("System.DateTime")
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Applied Close Price"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)


        NewCol = New DataColumn
        NewCol.ColumnName = "Open Position"
        NewCol.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Open Position Value"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Total Margin"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Total MTM"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)


        NewCol = New DataColumn
        NewCol.ColumnName = "IM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "ELM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "AM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "SM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "DM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "CM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)
        NewCol = New DataColumn
        NewCol.ColumnName = "OM Amount"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "Notional MTM"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "MTM Loss"
        NewCol.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(NewCol)

        ' Values are looked up by internal name and stored under the matching display name, so
        ' renaming a tmpTable column means updating the lookups here.
        For Each tmpRow As DataRow In tmpTable.Rows
            NewRow = tblExport.NewRow()

            NewRow.Item("ClientCode") = tmpRow("ClientCode")
            NewRow.Item("Client Type") = tmpRow("ClientType")
            NewRow.Item("Symbol") = tmpRow("Symbol")
            NewRow.Item("Product Code") = tmpRow("ProductCode")
            NewRow.Item("Underlying Code") = tmpRow("AssetCode")
            NewRow.Item("Maturity") = tmpRow("Maturity")
            NewRow.Item("Applied Close Price") = tmpRow("AppliedClosePrice")
            NewRow.Item("Open Position") = tmpRow("OpenPosition")
            NewRow.Item("Open Position Value") = tmpRow("OpenPositionVal")
            NewRow.Item("Total Margin") = tmpRow("TotalMargin")
            NewRow.Item("Total MTM") = tmpRow("TotalMTM")
            NewRow.Item("IM Amount") = tmpRow("IMAmt")
            NewRow.Item("ELM Amount") = tmpRow("ELMAmt")
            NewRow.Item("AM Amount") = tmpRow("AMAmt")
            NewRow.Item("SM Amount") = tmpRow("SMAmt")
            NewRow.Item("DM Amount") = tmpRow("DMAmt")
            NewRow.Item("CM Amount") = tmpRow("CMAmt")
            NewRow.Item("OM Amount") = tmpRow("OMAmt")
            NewRow.Item("Notional MTM") = tmpRow("NotionalMTM")
            ' CrystallizedMTM is exported under 'MTM Loss', matching its grid caption.
            NewRow.Item("MTM Loss") = tmpRow("CrystallizedMTM")

            tblExport.Rows.Add(NewRow)
        Next
        Return True
    End Function
    ''' <summary>
    ''' One handler serves six export menu items, and sender is passed on to
    ''' Utility.SetExportFlagTrue. TmpNewCol lists the exported column names, one row each, after an
    ''' untyped blank first column.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click
        Dim ExpForm As New frmExport
        Dim NewCol As New DataColumn
        Dim NewRow As DataRow
        Dim TmpNewCol As New DataTable
        ' tblExport is rebuilt before SetExportFlagTrue receives it, so the export reflects the
        ' current contents of tmpTable.
        CreateExportTable()

        NewCol = New DataColumn
        NewCol.ColumnName = " "
        TmpNewCol.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "ColName"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 50
        TmpNewCol.Columns.Add(NewCol)

        ' One row per grid column, in cMainGrid order, using the grid caption texts.
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Client"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Client Type"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Symbol"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Product Code"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Underlying Code"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Maturity"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Applied Close Price"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Open Position"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Open Position Value"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Total Margin"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Total MTM"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "IM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "ELM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "AM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "SM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "DM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "CM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "OM Amount"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Notional MTM"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "MTM Loss"
        TmpNewCol.Rows.Add(NewRow)

        ' The export name has '/' replaced with '_', and the shared frmExport instance is then
        ' shown modally.
        Utility.SetExportFlagTrue(sender, FormName.Replace("/", "_"), TmpNewCol, tblExport)
        frmExport.ShowDialog()

    End Sub
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ExpForm As New frmExport
        Dim NewCol As New DataColumn
        Dim NewRow As DataRow
        Dim TmpNewCol As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        NewCol = New DataColumn
        NewCol.ColumnName = " "
        TmpNewCol.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "ColName"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 50
        TmpNewCol.Columns.Add(NewCol)

        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Buy/Sell"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Symbol"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Product Code"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Underlying Code"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Maturity"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Call/Put"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Strike Price"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Quantity"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Price"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Client Type"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Client"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Trade ID"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Trade Time"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order ID"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order Type"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order Time"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order Date"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Status"
        TmpNewCol.Rows.Add(NewRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = TmpNewCol
            Dim i As Integer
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

    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ExpForm As New frmExport
        Dim NewCol As New DataColumn
        Dim NewRow As DataRow
        Dim TmpNewCol As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        NewCol = New DataColumn
        NewCol.ColumnName = " "
        TmpNewCol.Columns.Add(NewCol)

        NewCol = New DataColumn
        NewCol.ColumnName = "ColName"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 50
        TmpNewCol.Columns.Add(NewCol)

        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Buy/Sell"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Symbol"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Product Code"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Underlying Code"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Maturity"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Call/Put"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Strike Price"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Quantity"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Price"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Client Type"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Client"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Trade ID"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Trade Time"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order ID"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order Type"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order Time"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Order Date"
        TmpNewCol.Rows.Add(NewRow)
        NewRow = TmpNewCol.NewRow()
        NewRow.Item("ColName") = "Status"
        TmpNewCol.Rows.Add(NewRow)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = TmpNewCol
            Dim i As Integer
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
    ''' Decodes each detail record in ReplyArr into a new tmpTable row, replacing the previous
    ''' contents. Reply packets are expected end to end, each Init.RepPacketSize_New bytes long and
    ''' holding up to four records.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim NewCol As DataColumn
        Dim NewRow As DataRow
        Dim NoRows As Integer
        Dim RepCount As Integer
        Dim NRCount As Integer
        Dim k As Integer
        Dim RepTot As Integer
        Dim tmptype As String
        Dim TmpReclen As Integer
        Dim tmpSeriesIdx As Integer

        NewCol = New DataColumn

        ' Clearing first makes a refresh replace rows rather than add to them; the bound grid
        ' follows the table.
        tmpTable.Rows.Clear()
        ' The record count is read through Utility.GetDLRows_New, given the count field's offset
        ' of 230.
        NRCount = Utility.GetDLRows_New(ReplyArr, eClientWiseMarginMTMReply.CMMDetCount)

        For loopCount As Integer = 1 To NRCount
            tmptype = ""
            ' Record loopCount lives in packet (loopCount − 1) \ 4, at slot loopCount − 4·RepCount
            ' within it. Example: loopCount 3 gives RepCount 0 and TmpReclen 2·106 = 212.
            ' loopCount 6 gives RepCount 1 and TmpReclen = RepPacketSize_New + 106. Each field
            ' offset is then added to TmpReclen.
            RepCount = CInt(Int((loopCount - 1) / 4))
            'i am not using + PacketReplyHeaderSize_New because it is already included in the eClientWiseMarginMTMReplyDet.TotalLen
            TmpReclen = RepCount * Init.RepPacketSize_New + ((loopCount - RepCount * 4) - 1) * eClientWiseMarginMTMReplyDet.TotalLen
            ' The 4-byte contract id links the record to its series entry, which supplies symbol,
            ' product, underlying and maturity instead of the reply.
            k = Utility.GetNumber(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.ContractId), eClientWiseMarginMTMReplyDet.ContractId_Len)
            IdxSeriesArr = Utility.FindSeriesArrIndex(k)
            NewRow = tmpTable.NewRow()

            ' All 25 bytes are decoded, so any padding after a shorter code stays in the string.
            NewRow("ClientCode") = System.Text.Encoding.UTF8.GetString(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.ClientCode), eClientWiseMarginMTMReplyDet.ClientCode_Len)
            tmptype = System.Text.Encoding.UTF8.GetString(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.ClientType), eClientWiseMarginMTMReplyDet.ClientType_Len)
            If tmptype = "N" Then
                NewRow("ClientType") = "Normal"
            ElseIf tmptype = "O" Then
                NewRow("ClientType") = "OWN"
            ElseIf tmptype = "I" Then
                NewRow("ClientType") = "Institutional"
            End If
            ' Symbol, product, underlying and maturity all come from the IdxSeriesArr found from
            ' this record's contract id.
            NewRow("Symbol") = Init.SeriesArr(IdxSeriesArr).SeriesCode

            NewRow("ProductCode") = Utility.GetProductName(Init.SeriesArr(IdxSeriesArr).ProdId)
            NewRow("AssetCode") = Utility.GetAssetCode(Init.SeriesArr(IdxSeriesArr).ProdId)
            NewRow("Maturity") = Init.SeriesArr(IdxSeriesArr).SeriesExpDate
            ' Prices and amounts arrive as integers in hundredths and are divided by 100, so a raw
            ' 12345 becomes 123.45. 4-byte fields are read with GetNumberBoth and 8-byte fields
            ' with GetNumberLongBoth.
            NewRow("AppliedClosePrice") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.AppliedClosePrice), eClientWiseMarginMTMReplyDet.AppliedClosePrice_Len) / 100
            ' The open position is a plain count, sent little-endian, and is not divided by 100.
            NewRow("OpenPosition") = Utility.GetNumberBothLE(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.OpenPosition), eClientWiseMarginMTMReplyDet.OpenPosition_Len)

            NewRow("OpenPositionVal") = Utility.GetNumberLongBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.OpenPositionVal), eClientWiseMarginMTMReplyDet.OpenPositionVal_Len) / 100
            NewRow("TotalMargin") = Utility.GetNumberLongBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.TotalMargin), eClientWiseMarginMTMReplyDet.TotalMargin_Len) / 100
            NewRow("TotalMTM") = Utility.GetNumberLongBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.TotalMTM), eClientWiseMarginMTMReplyDet.TotalMTM_Len) / 100
            NewRow("IMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.IMAmt), eClientWiseMarginMTMReplyDet.IMAmt_Len) / 100
            NewRow("ELMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.ELMAmt), eClientWiseMarginMTMReplyDet.ELMAmt_Len) / 100
            NewRow("AMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.AMAmt), eClientWiseMarginMTMReplyDet.AMAmt_Len) / 100
            NewRow("SMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.SMAmt), eClientWiseMarginMTMReplyDet.SMAmt_Len) / 100
            NewRow("DMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.DMAmt), eClientWiseMarginMTMReplyDet.DMAmt_Len) / 100
            NewRow("CMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.CMAmt), eClientWiseMarginMTMReplyDet.CMAmt_Len) / 100
            NewRow("OMAmt") = Utility.GetNumberBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.OMAmt), eClientWiseMarginMTMReplyDet.OMAmt_Len) / 100
            NewRow("NotionalMTM") = Utility.GetNumberLongBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.NotionalMTM), eClientWiseMarginMTMReplyDet.NotionalMTM_Len) / 100
            NewRow("CrystallizedMTM") = Utility.GetNumberLongBoth(ReplyArr, (TmpReclen + eClientWiseMarginMTMReplyDet.CrystallizedMTM), eClientWiseMarginMTMReplyDet.CrystallizedMTM_Len) / 100

            tmpTable.Rows.Add(NewRow)
        Next loopCount


    End Sub
    ''' <summary>
    ''' Fetch is called for every notification, taking the message off the route object. A type 1605
    ''' message whose 4-byte number at offset 24 equals the reply id sets ExitFlag, which ends
    ''' btnRefresh_Click's wait; the reply data itself is read there.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim Output As String = ""
        Dim UMSArr() As Byte
        UMSArr = UMSRouteObj.Fetch
        If UMSType = 1605 And Utility.GetNumber(UMSArr, 24, 4) = PacketReplyId Then
            ExitFlag = True
        End If
    End Sub
    ''' <summary>
    ''' Sends the query and waits in place for the reply, then fills and reformats the grid. The
    ''' button is disabled during the wait because Application.DoEvents keeps the form responsive,
    ''' and a second click would otherwise start a nested refresh.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False

        Dim socketSendArr As Byte()
        socketSendArr = Utility.GetSendArr_New(PacketRequestId)

        ' A Button in Tag is a non-array placeholder. The wait loop treats any byte array
        ' appearing in Tag as a reply chunk and puts a Button back after taking it.
        Me.Tag = New Button

        Dim RetVal As Integer
        Dim ReplyArr() As Byte
        Dim tmparray As Byte()
        ' Init.SocketRcvArr is emptied before sending, so after the wait an empty array means no
        ' reply data arrived for this query.
        Init.SocketRcvArr = New Byte(-1) {}
        RetVal = Init.MITAREN_MsgBridge.DispatchMsg(socketSendArr, PacketRequestId, PacketReplyId, Me, False, True)
        ' A send counts as successful only when DispatchMsg returns the full request length. Any
        ' other value shows a transmission error and skips the wait.
        If RetVal = socketSendArr.Length Then
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Client wise Margin/ MTM Query Sent, Waiting for Reply !")
            ExitFlag = False
            ' ReplayComing records whether a chunk has been stored yet, so the first chunk sizes
            ' ReplyArr and later chunks extend it.
            Dim ReplayComing As Boolean = False
            ' The loop ends only when ExitFlag becomes True. That happens in
            ' UMSRouteObj_UMSArrived on the matching reply id, in btnClose_Click or on closing.
            While Not ExitFlag
                If Me.Tag.GetType.IsArray Then
                    tmparray = CType(Me.Tag, Byte())
                    Me.Tag = New Button
                    ' Chunks are appended in arrival order. A 10-byte chunk sizes ReplyArr to 10;
                    ' a following 5-byte chunk grows it to 15 and is copied in at index 10.
                    If Not ReplayComing Then
                        ReDim Preserve ReplyArr(tmparray.GetLength(0) - 1)
                        Array.Copy(tmparray, 0, ReplyArr, 0, tmparray.GetLength(0))
                    Else
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + tmparray.GetLength(0) - 1)
                        Array.Copy(tmparray, 0, ReplyArr, ReplyArr.GetLength(0) - tmparray.GetLength(0), tmparray.GetLength(0))
                    End If
                    ReplayComing = True
                End If
                ' DoEvents processes pending window messages on each pass, which keeps the form
                ' painting and lets the Close button and closing events run. Without it the loop
                ' would freeze the form.
                Application.DoEvents()
            End While
            ' The bytes passed on come from Init.SocketRcvArr. An empty array means the query
            ' finished with no records, so the grid is not refilled and a completion status is
            ' shown.
            ReplyArr = Init.SocketRcvArr
            ReplayComing = IIf(ReplyArr.Length = 0, False, True)
            ' The pending reply node is removed whether or not data arrived.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If ReplayComing Then
                ' UpdateFBStatus shows the reply's status and returns it. A success status leads
                ' to FillGridData; any other status leaves the grid with its previous rows.
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                Else
                    ReDim ReplyArr(-1)
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Client wise Margin/ MTM Query Completed !")
                ReDim ReplyArr(-1)
            End If
            ' Formatting is reapplied after each completed wait, whether or not rows were loaded.
            ConfMainGrid()
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        ' The button is re-enabled on both paths, including a failed send.
        btnRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' Runs a refresh as soon as the form first appears, after Load has built and bound the
    ''' columns.
    ''' </summary>
    Private Sub frmClientwiseMargin_MTM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        btnRefresh_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Picks a header for Init.RepHeaderStr from the Serieswise or Clientwise flag, stamped with
    ''' the member and trader codes and the current date and time. If neither flag is set, the
    ''' previous header stays.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        If Serieswise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Serieswise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        ElseIf Clientwise Then
            Init.RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Clientwise) For ( " & Init.MemberCd & " - " & Init.TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
        End If
        ' The print range is the current grid selection, from its anchor cell to its lead cell.
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            .Header = Init.RepHeaderStr
        End With
        ' The print options form is recreated when its default instance was disposed, before it is
        ' pointed at this form and started.
        If printopts.IsDisposed Then
            My.Forms.printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    Function nFillGridData()
        Dim NewRow As DataRow
        Dim TmpStr1 As String
        Dim TmpStr2 As String
        Dim AllRecData As String
        Dim DLFileName As String
        Dim DLFilePath As String
        Dim recreader As System.IO.StreamReader
        Dim TmpRecord As String
        Dim TmpArr As New ArrayList
        Dim AllRecord As String
        Dim Tmprecsplit() As String
        Dim i As Integer
        Dim j As Integer
        Dim SearchStr As Integer
        Dim idx As Integer
        Dim tmpseriesidx As Integer

        DLFileName = "DL_TRADES.dat"
        DLFilePath = Init.PathStr & "\" & DLFileName
        idx = 0
        If System.IO.File.Exists(DLFilePath) Then
            recreader = New System.IO.StreamReader(DLFilePath)
            TmpRecord = recreader.ReadLine
            Do While Not TmpRecord Is Nothing
                TmpArr.Add(TmpRecord)
                TmpRecord = recreader.ReadLine
                idx = idx + 1
            Loop
            tmpTable.Rows.Clear()
            For i = 0 To TmpArr.Count - 1
                AllRecord = TmpArr(i).ToString
                Tmprecsplit = AllRecord.Split("|")
                SearchStr = Val(Tmprecsplit(0))
                IdxSeriesArr = Utility.FindSeriesArrIndex(SearchStr)
                NewRow = tmpTable.NewRow
                NewRow("BuySell") = IIf(Tmprecsplit(10).ToString = "B", "Buy", "Sell")
                NewRow("Symbol") = Init.SeriesArr(IdxSeriesArr).SeriesCode
                NewRow("ProductCode") = Utility.GetProductName(Init.SeriesArr(IdxSeriesArr).ProdId)
                NewRow("AssetCode") = Utility.GetAssetCode(Init.SeriesArr(IdxSeriesArr).ProdId)
                NewRow("Maturity") = Init.SeriesArr(IdxSeriesArr).SeriesExpDate

                If Init.SeriesArr(IdxSeriesArr).ProdType = "CO" Then
                    NewRow("CallPut") = IIf(Init.SeriesArr(IdxSeriesArr).Call_Put = "C", "Call", "Put")
                    NewRow("StrikePrice") = Format(Init.SeriesArr(IdxSeriesArr).StrikePrice / 100, "#0.00")
                End If
                NewRow("Quantity") = Val(Tmprecsplit(2))
                NewRow("Price") = (Val(Tmprecsplit(3)) / Init.SeriesArr(IdxSeriesArr).PriceDenom)
                TmpStr1 = Tmprecsplit(9).ToString

                If TmpStr1 = "N" Then
                    NewRow("ClientType") = "Normal"
                ElseIf TmpStr1 = "O" Then
                    NewRow("ClientType") = "OWN"
                ElseIf TmpStr1 = "I" Then
                    NewRow("ClientType") = "Institutional"
                End If
                NewRow("ClientCode") = Tmprecsplit(8).ToString
                NewRow("TradeId") = Tmprecsplit(1)
                NewRow("TradeTime") = Tmprecsplit(6).ToString
                NewRow("OrderId") = Tmprecsplit(5).ToString
                TmpStr2 = Tmprecsplit(11).ToString
                NewRow("OrderType") = Utility.GetOrderTypeName(TmpStr2, False)
                NewRow("OrderTime") = Tmprecsplit(7).ToString

                NewRow("OrderDate") = Microsoft.VisualBasic.Left(Tmprecsplit(13).ToString, 10)
                If TmpStr1 = "I" Then
                    TmpStr2 = Tmprecsplit(12).ToString
                    NewRow("Status") = Utility.GetStatus(TmpStr2, True)
                Else
                    NewRow("Status") = ""
                End If
                tmpTable.Rows.Add(NewRow)
            Next
            ConfMainGrid()
            recreader.Close()
        End If

        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            MainGrid.Sheets(0).Rows(i).ForeColor = IIf(tmpTable.Rows(i).Item("BuySell") = "Sell", Color.Red, Color.Blue)
        Next

    End Function
    ''' <summary>
    ''' Escape also closes the form on key release, alongside the KeyDown handler.
    ''' </summary>
    Private Sub frmTradeBook_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Utility.SetGrouping toggles grouping on the grid and its policy controls, and the column
    ''' layout is reapplied afterwards.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' A newly chosen grouping policy is applied to the grid immediately.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the clsCustColor scheme to panels, labels, links and buttons, then the grid skin.
    ''' Load calls it before the grid is configured, and it returns True.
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
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)
        Return True
    End Function
End Class
