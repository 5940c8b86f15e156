' Windows form that lists the day's trades from a trade book reply and lets the user enter a
' replacement client code per trade, then writes those corrections to a per-day batch text file.
' When the form is shown, btnRefresh_Click sends a request and loops on Application.DoEvents until
' the reply is complete. FillGridData then decodes the fixed-layout byte reply into tmpTable, the
' DataTable the Spread grid is bound to. FillGridData also rereads the batch file and restores
' earlier new client codes by matching order and trade ids, so a refresh keeps saved work. Edits
' in the New Client column are checked on leaving edit mode and written by btnSubmit_Click;
' closing the form offers to submit if anything is unsaved.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Drawing.Printing
''' <summary>
''' Form state is shared through tmpTable and a few flags. The order of the columns added to
''' tmpTable in Load must match the cMainGrid indexes, because the grid binds to tmpTable by
''' position. The field order of the batch lines written by btnSubmit_Click must match the indexes
''' FillGridData reads back.
''' </summary>
Public Class frmErrTradeBook
  ''' <summary>
  ''' Byte offsets into the reply header. TradeCount is the position GetDLRows reads the row count
  ''' from. TotSize (72) is the length of a header-only reply; the refresh loop stops early on it,
  ''' and the older parser starts its records there. PacketRepCount is the number of records per
  ''' packet in the older parser.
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
    PacketRepCount = 6
  End Enum

  ''' <summary>
  ''' Byte offsets of the fields inside one reply record, used by FillGridData_OLD. A field's length
  ''' is the gap to the next offset, for example TradeId - SeriresId = 4 bytes, or TimeStamp -
  ''' TransactionId = 16 bytes. TotSize (72) is the step from one record to the next.
  ''' </summary>
  Enum FldReplyDet
    SeriresId = 0
    TradeId = 4
    Quantity = 8
    Price = 12
    ReasonId = 16
    TransactionId = 20
    TimeStamp = 36
    OrderTimeStamp = 44
    ClientCode = 52
    ClientType = 64
    ByeSellFlag = 65
    TransactType = 66
    Status = 67
    TotSize = 72
  End Enum

  ''' <summary>
  ''' Grid column indexes. They match tmpTable's column order, so cMainGrid.NewClient (11) is the
  ''' "NewClientCode" column. EditChange and Load use the literal 11 for the same column. TotCols is
  ''' the column count.
  ''' </summary>
  Enum cMainGrid
    BuySale = 0
    TraderCd = 1
    ProductCode = 2
    AssetCode = 3
    Maturity = 4
    CallPut = 5
    StrikePrice = 6
    Quantity = 7
    Price = 8
    ClientType = 9
    Client = 10
    NewClient = 11
    TradeId = 12
    TradeTime = 13
    OrderId = 14
    OrderType = 15
    OrderTime = 16
    OrderDate = 17
    Status = 18
    SeriesId = 19
    TotCols = 20
  End Enum

  ''' <summary>
  ''' Receives routed messages once Load registers it for type 1605. FormClosing takes it off the
  ''' shared register again.
  ''' </summary>
  Public WithEvents UMSRouteObj As New UMSRoute
  Dim tmpTable As New DataTable
  ''' <summary>
  ''' Column index from the last LeaveCell event. lblSearch is cleared only when the column actually
  ''' changes.
  ''' </summary>
  Dim LastCol As Integer
  Dim tmpMastCode As String
  Dim FormName As String = "Error Rectifaction (Daily)"
  ''' <summary>
  ''' Clientwise and Serieswise are set by the caller and choose the print header in BtnPrint_Click.
  ''' If neither is True, RepHeaderStr keeps its previous value.
  ''' </summary>
  Public Clientwise As Boolean
  Public Serieswise As Boolean
  Dim tmpChange As Boolean
  ''' <summary>
  ''' Ends the wait loop in btnRefresh_Click. It is set by a header-only reply, by a matching
  ''' UMSArrived message, or by the form closing.
  ''' </summary>
  Dim ExitFlag As Boolean
  ''' <summary>
  ''' The request id goes to GetSendArr and DispatchMsg. The reply id is compared at bytes 24-27 of
  ''' arriving type-1605 messages and its pending node is removed after the wait.
  ''' </summary>
  Dim PacketRequestId As Integer = 1469
  Dim PacketReplyId As Integer = 1569
  ''' <summary>
  ''' True while there are no unsubmitted grid edits. EditChange clears it and btnSubmit_Click sets
  ''' it again; FormClosing asks to submit while it is False.
  ''' </summary>
  Dim SaveFlag As Boolean = True

  ''' <summary>
  ''' The submit prompt runs before ExitFlag is set and the route is removed, so a submit chosen
  ''' here still writes the batch file. Setting ExitFlag also ends a refresh wait loop that may
  ''' still be spinning inside DoEvents.
  ''' </summary>
  Private Sub frmErrTradeBook_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If Not SaveFlag Then
      If MsgBox("Error Rectification Not Submited. Do You Want to Submit To Batch?", MsgBoxStyle.YesNo) = vbYes Then
        Call btnSubmit_Click(Nothing, Nothing)
      End If
    End If
    ExitFlag = True
    MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    Call Utility.getFormPosition(Me)
  End Sub
  Private Sub frmErrTradeBook_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' Escape closes the form. ConfMainGrid maps Escape to no action inside the grid so the grid
    ' does not consume it.
    If e.KeyCode = Keys.Escape Then Call Me.Close()
  End Sub
  ''' <summary>
  ''' Load registers the message route before Shown starts the first refresh, so the reply event can
  ''' reach this form. It then builds tmpTable's schema and binds the grid to it.
  ''' </summary>
  Private Sub frmErrTradeBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Call Utility.setFormPosition(Me)
    Call SetColor()
    ' The first DataColumn is replaced right away; each block below creates a new column. Their
    ' order defines the grid's column indexes.
    Dim col As DataColumn = New DataColumn
    UMSRouteObj.RegisterUMSType(1605)
    MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

    col = New DataColumn
    col.ColumnName = "BuySell"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 4
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "Trader"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "ProductCode"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 20
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "AssetCode"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 20
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "Maturity"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "CallPut"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "StrikePrice"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 12
    tmpTable.Columns.Add(col)

    ' Quantity and SeriesId are integer columns and Price is a decimal column; all other columns
    ' are strings. The MaxLength values bound what a DataRow accepts for the string columns.
    col = New DataColumn
    col.ColumnName = "Quantity"
    col.DataType = Type.GetType("System.Int32")
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "Price"
    col.DataType = Type.GetType("System.Decimal")
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "ClientType"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 15
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "ClientCode"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 25
    tmpTable.Columns.Add(col)

    col = New DataColumn
    ' The one column the user edits. FillGridData can also fill it from the batch file, and
    ' btnSubmit_Click reads it.
    col.ColumnName = "NewClientCode"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 25
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "TradeId"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 25
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "TradeTime"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "OrderId"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 25
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "OrderType"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "OrderTime"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "OrderDate"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "Status"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 10
    tmpTable.Columns.Add(col)

    col = New DataColumn
    col.ColumnName = "SeriesId"
    col.DataType = Type.GetType("System.Int32")
    tmpTable.Columns.Add(col)

    ' Binding happens before ConfMainGrid, so the header texts, cell types and locks set there
    ' apply to the bound columns.
    MainGrid.Sheets(0).DataSource = tmpTable

    MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
    Call ConfMainGrid()
    ' Rows start sorted on column 0 (Buy/Sell). The active cell is then put on column 11, the New
    ' Client column, so the user can type straight away.
    MainGrid.Sheets(0).AutoSortColumn(0)
    LastCol = 0
    MainGrid.Focus()
    MainGrid.Sheets(0).ActiveRowIndex = 0
    MainGrid.Sheets(0).SetActiveCell(0, 11)

  End Sub

  ''' <summary>
  ''' Sets header texts, widths, cell types and locks on the bound sheet. It runs on load, after
  ''' each successful refresh, and after a grouping toggle, so the layout is applied again each
  ''' time. It has no return statement.
  ''' </summary>
  Function ConfMainGrid()
    Dim numIPAdd As New NumberCellType()
    Dim NumInt As New NumberCellType()
    Dim NumLot As New NumberCellType()
    Dim DtCell = New DateTimeCellType
    Dim OrdTime = New DateTimeCellType
    Dim TradeTime = New DateTimeCellType
    Dim OrdDate = New DateTimeCellType
    Dim tmpCell = New TextCellType
    Dim imDefault As New InputMap
    ' Tab and Escape are mapped to no action while the grid or its editor has focus. Escape can
    ' then close the form instead of being handled by the grid.
    imDefault = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
    imDefault.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
    imDefault = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
    imDefault.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

    ' Trade and order times show as HH:mm:ss. Maturity uses "dd MMM" and Order Date uses the short
    ' date pattern.
    TradeTime.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
    TradeTime.UserDefinedFormat = "HH:mm:ss"
    OrdTime.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
    OrdTime.UserDefinedFormat = "HH:mm:ss"
    DtCell.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate
    OrdDate.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
    OrdDate.UserDefinedFormat = "dd MMM"
    ' Price allows 4 decimals up to 9999999999.9999, and Quantity allows whole numbers up to
    ' 999999. numIPAdd is set up but never assigned to a column here.
    NumIPAdd.DecimalPlaces = 4
    NumIPAdd.MaximumValue = 9999999999.9999#
    NumInt.DecimalPlaces = 4
    NumInt.MaximumValue = 9999999999.9999#
    NumLot.DecimalPlaces = 0
    NumLot.MaximumValue = 999999.0#
    ' The New Client editor allows at most 11 characters and converts typed letters to upper case.
    ' That is shorter than the 25 allowed by the DataColumn. Upper-casing lets typed lower-case
    ' letters pass the A-Z check in EditModeOff.
    tmpCell.MaxLength = 11
    tmpCell.CharacterCasing = CharacterCasing.Upper
      With MainGrid.Sheets(0)
        .ColumnHeader.RowCount = 1
        .ColumnHeader.Cells(0, cMainGrid.BuySale).Text = "Buy/Sell"
        .ColumnHeader.Cells(0, cMainGrid.BuySale).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.BuySale).Width = 68
      .Columns(cMainGrid.BuySale).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.TraderCd).Text = "Trader"
        .ColumnHeader.Cells(0, cMainGrid.TraderCd).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.TraderCd).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.TraderCd).Width = 100
      .Columns(cMainGrid.TraderCd).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.ProductCode).Text = "Product Code"
        .ColumnHeader.Cells(0, cMainGrid.ProductCode).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.ProductCode).Width = 200
      .Columns(cMainGrid.ProductCode).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Underlying Code"
        .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.AssetCode).Width = 200
      .Columns(cMainGrid.AssetCode).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.Maturity).Text = "Maturity"
        .ColumnHeader.Cells(0, cMainGrid.Maturity).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Maturity).Width = 80
      .Columns(cMainGrid.Maturity).VerticalAlignment = CellVerticalAlignment.Center
        .Columns(cMainGrid.Maturity).CellType = OrdDate

        .ColumnHeader.Cells(0, cMainGrid.CallPut).Text = "Call/Put"
        .ColumnHeader.Cells(0, cMainGrid.CallPut).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.CallPut).Width = 50
      .Columns(cMainGrid.CallPut).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.StrikePrice).Text = "Strike Price"
        .ColumnHeader.Cells(0, cMainGrid.StrikePrice).HorizontalAlignment = CellHorizontalAlignment.Right
      .ColumnHeader.Cells(0, cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.StrikePrice).Width = 95
      .Columns(cMainGrid.StrikePrice).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.Quantity).Text = "Quantity"
        .ColumnHeader.Cells(0, cMainGrid.Quantity).HorizontalAlignment = CellHorizontalAlignment.Right
      .ColumnHeader.Cells(0, cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Quantity).Width = 75
      .Columns(cMainGrid.Quantity).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Quantity).CellType = NumLot

        .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
        .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = CellHorizontalAlignment.Right
      .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Price).Width = 95
      .Columns(cMainGrid.Price).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Price).CellType = NumInt

        .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
        .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.ClientType).Width = 70
      .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.Client).Text = "Client"
        .ColumnHeader.Cells(0, cMainGrid.Client).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Client).Width = 250
      .Columns(cMainGrid.Client).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.NewClient).Text = "New Client"
        .ColumnHeader.Cells(0, cMainGrid.NewClient).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.NewClient).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.NewClient).Width = 250
      .Columns(cMainGrid.NewClient).VerticalAlignment = CellVerticalAlignment.Center
        .Columns(cMainGrid.NewClient).CellType = tmpCell

        .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "Trade ID"
        .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.TradeId).Width = 250
      .Columns(cMainGrid.TradeId).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.TradeTime).Text = "Trade Time"
        .ColumnHeader.Cells(0, cMainGrid.TradeTime).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.TradeTime).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.TradeTime).Width = 100
      .Columns(cMainGrid.TradeTime).VerticalAlignment = CellVerticalAlignment.Center
        .Columns(cMainGrid.TradeTime).CellType = TradeTime

        .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "Order ID"
        .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.OrderId).Width = 250
      .Columns(cMainGrid.OrderId).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.OrderType).Text = "Order Type"
        .ColumnHeader.Cells(0, cMainGrid.OrderType).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.OrderType).Width = 85
      .Columns(cMainGrid.OrderType).VerticalAlignment = CellVerticalAlignment.Center

        .ColumnHeader.Cells(0, cMainGrid.OrderTime).Text = "Order Time"
        .ColumnHeader.Cells(0, cMainGrid.OrderTime).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.OrderTime).Width = 100
      .Columns(cMainGrid.OrderTime).VerticalAlignment = CellVerticalAlignment.Center
        .Columns(cMainGrid.OrderTime).CellType = OrdTime

        .ColumnHeader.Cells(0, cMainGrid.OrderDate).Text = "Order Date"
        .ColumnHeader.Cells(0, cMainGrid.OrderDate).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.OrderDate).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.OrderDate).Width = 100
      .Columns(cMainGrid.OrderDate).VerticalAlignment = CellVerticalAlignment.Center
        .Columns(cMainGrid.OrderDate).CellType = DtCell

        .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
        .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.Status).Width = 100
      .Columns(cMainGrid.Status).VerticalAlignment = CellVerticalAlignment.Center

        ' SeriesId has an empty header, zero width and is hidden. It stays in tmpTable only so
        ' btnSubmit_Click can write it to the batch file.
        .ColumnHeader.Cells(0, cMainGrid.SeriesId).Text = ""
        .ColumnHeader.Cells(0, cMainGrid.SeriesId).HorizontalAlignment = CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.SeriesId).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.SeriesId).Width = 0
      .Columns(cMainGrid.SeriesId).VerticalAlignment = CellVerticalAlignment.Center
      .Columns(cMainGrid.SeriesId).Visible = False

      End With


      Call SetGridRow(MainGrid, 0)

      ' Every visible column is locked except New Client, so EditChange and EditModeOff only fire
      ' for that column.
      With MainGrid.Sheets(0)
        .Columns(cMainGrid.BuySale).Locked = True
        .Columns(cMainGrid.TraderCd).Locked = True
        .Columns(cMainGrid.ProductCode).Locked = True
        .Columns(cMainGrid.AssetCode).Locked = True
        .Columns(cMainGrid.Maturity).Locked = True
        .Columns(cMainGrid.CallPut).Locked = True
        .Columns(cMainGrid.StrikePrice).Locked = True
        .Columns(cMainGrid.Quantity).Locked = True
        .Columns(cMainGrid.Price).Locked = True
        .Columns(cMainGrid.ClientType).Locked = True
        .Columns(cMainGrid.Client).Locked = True
        .Columns(cMainGrid.NewClient).Locked = False
        .Columns(cMainGrid.TradeId).Locked = True
        .Columns(cMainGrid.TradeTime).Locked = True
        .Columns(cMainGrid.OrderId).Locked = True
        .Columns(cMainGrid.OrderType).Locked = True
        .Columns(cMainGrid.OrderTime).Locked = True
        .Columns(cMainGrid.OrderDate).Locked = True
        .Columns(cMainGrid.Status).Locked = True

      End With
  End Function

  ''' <summary>
  ''' Any edit marks the form unsaved. Only column 11 (New Client) turns Submit back on after a
  ''' refresh has left it enabled or disabled.
  ''' </summary>
  Private Sub MainGrid_EditChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles MainGrid.EditChange
    If (e.Column = 11) Then btnSubmit.Enabled = True
    SaveFlag = False
  End Sub
  ''' <summary>
  ''' Checks the New Client value when the editor closes. Every character must be A-Z or 0-9. And
  ''' binds tighter than Or in VB, so each character passes if it is in either range. For example
  ''' "AB 12" fails on the space, and the cell is blanked with a message. A valid code equal to the
  ''' row's current Client is also blanked. Blanking does not set SaveFlag back to True.
  ''' </summary>
  Private Sub MainGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGrid.EditModeOff
    Dim tmpStr As String = ""
    Dim tmpBool As Boolean = True
    If MainGrid.Sheets(0).ActiveColumnIndex = cMainGrid.NewClient Then
      If Not String.IsNullOrEmpty(MainGrid.Sheets(0).ActiveCell.Value) Then
        tmpStr = MainGrid.Sheets(0).ActiveCell.Value.ToString()
        Dim i As Integer
        ' The loop does not stop at the first bad character. tmpBool only records that at least
        ' one was found.
        For i = 0 To tmpStr.Length - 1
          If Not (Asc(tmpStr.Substring(i, 1)) >= Asc("A") And Asc(tmpStr.Substring(i, 1)) <= Asc("Z") Or Asc(tmpStr.Substring(i, 1)) >= Asc("0") And Asc(tmpStr.Substring(i, 1)) <= Asc("9")) Then
            tmpBool = False
          End If
        Next i
        If Not (tmpBool) Then
          MainGrid.Sheets(0).ActiveCell.Value = ""
          MsgBox("Client Code cannnot contain Space or Special Characters !")
        Else
          ' String.Equals compares exactly, so a code that differs from Client only in case is
          ' accepted.
          If tmpStr.Equals(MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Client).Value) Then
            MainGrid.Sheets(0).ActiveCell.Value = ""
            MsgBox("Buy & Sell Client Codes cannot be same !", MsgBoxStyle.Critical)
          End If
        End If
      End If
    End If
  End Sub
  Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
    ' Ctrl+F opens Spread's search dialog on the active sheet, starting from cell (0, 0).
    If e.Control And e.KeyCode = Keys.F Then 'Ctrl+F 
      MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
    End If
  End Sub

  ''' <summary>
  ''' Returns True when the active cell is unlocked, which in this grid means the New Client column.
  ''' On a locked cell the function reaches End Function and returns False, the Boolean default.
  ''' PassRow is not read.
  ''' </summary>
  Public Function Submit(ByVal PassRow As Integer) As Boolean
    If Not MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, MainGrid.Sheets(0).ActiveColumnIndex).Locked Then
      Return True
    Else

    End If
  End Function
  Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
  End Sub

  ''' <summary>
  ''' Clears the search label whenever the user moves to a different column.
  ''' </summary>
  Private Sub MainGrid_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
    If LastCol <> e.NewColumn Then
      lblSearch.Text = ""
      LastCol = e.NewColumn
    End If
  End Sub

  ''' <summary>
  ''' The link text holds the toggle state. "Apply Filter" turns auto-filter on for every column of
  ''' the active sheet, and the text then switches to "Remove Filter", which turns it off again.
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

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()

  End Sub

  ''' <summary>
  ''' Handles the mark item and all five export menu items. It builds a two-column list of the 19
  ''' visible column captions, one row per grid column except the hidden SeriesId, in grid order. It
  ''' then passes the sender, the form name, that list and tmpTable to SetExportFlagTrue and shows
  ''' the default frmExport instance as a dialog.
  ''' </summary>
  Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToXmlToolStripMenuItem.Click
    Dim frm As New frmExport
    Dim ref As Integer
    Dim col As New DataColumn
    Dim row As DataRow
    Dim dt As New DataTable
    ''For Excel Export
    col = New DataColumn                  'Checked
    ' Column 0 has a blank name and no type. The export dialog uses it for the per-column check
    ' mark.
    col.ColumnName = " "
    dt.Columns.Add(col)

    col = New DataColumn                  'Column Name
    col.ColumnName = "ColName"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 50
    dt.Columns.Add(col)

    row = dt.NewRow
    row("ColName") = "Buy/Sell"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trader"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Product Code"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Underlying Code"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Maturity"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Call/Put"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Strike Price"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Quantity"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Price"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Client Type"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Client"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "New Client"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trade ID"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trade Time"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order ID"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Type"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Time"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Date"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Status"
    dt.Rows.Add(row)


    ' sender identifies which menu item was clicked. SetExportFlagTrue receives it along with the
    ' caption list and the data.
    Call SetExportFlagTrue(sender, FormName, dt, tmpTable)
    frmExport.ShowDialog()
  End Sub

  ''' <summary>
  ''' Fills the default frmExport instance directly for XML export. It sets the same caption list,
  ''' ticks every caption row so all columns are selected, and passes tmpTable as both the data grid
  ''' source and tmpPassTbl. Only XMLFlag is set.
  ''' </summary>
  Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frm As New frmExport
    Dim col As New DataColumn
    Dim row As DataRow
    Dim dt As New DataTable
    frmExport.lblExpDet.Text = ""
    frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."
    ''For Excel Export
    col = New DataColumn                  'Checked
    col.ColumnName = " "
    dt.Columns.Add(col)

    col = New DataColumn                  'Column Name
    col.ColumnName = "ColName"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 50
    dt.Columns.Add(col)

    row = dt.NewRow
    row("ColName") = "Buy/Sell"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trader"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Product Code"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Underlying Code"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Maturity"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Call/Put"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Strike Price"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Quantity"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Price"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Client Type"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Client"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "New Client"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trade ID"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trade Time"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order ID"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Type"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Time"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Date"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Status"
    dt.Rows.Add(row)


    With frmExport
      .ExpGrid.Sheets(0).DataSource = dt
      Dim i As Integer
      ' Column 0 of every caption row is set True, so the dialog opens with all columns chosen.
      For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
        .ExpGrid.Sheets(0).Cells(i, 0).Value = True 'Checked Property
      Next i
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
  ''' Same setup as the XML variant, but the flags select Excel with headers. The export text in
  ''' lblExpDet is written before the caption list is built.
  ''' </summary>
  Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim frm As New frmExport
    Dim ref As Integer
    Dim col As New DataColumn
    Dim row As DataRow
    Dim dt As New DataTable
    frmExport.lblExpDet.Text = ""
    frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
    ''For Excel Export
    col = New DataColumn                  'Checked
    col.ColumnName = " "
    dt.Columns.Add(col)

    col = New DataColumn                  'Column Name
    col.ColumnName = "ColName"
    col.DataType = Type.GetType("System.String")
    col.MaxLength = 50
    dt.Columns.Add(col)

    row = dt.NewRow
    row("ColName") = "Buy/Sell"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trader"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Product Code"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Underlying Code"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Maturity"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Call/Put"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Strike Price"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Quantity"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Price"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Client Type"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Client"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "New Client"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trade ID"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Trade Time"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order ID"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Type"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Time"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Order Date"
    dt.Rows.Add(row)

    row = dt.NewRow
    row("ColName") = "Status"
    dt.Rows.Add(row)


    With frmExport
      .ExpGrid.Sheets(0).DataSource = dt
      Dim i As Integer
      For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
        .ExpGrid.Sheets(0).Cells(i, 0).Value = True 'Checked Property
      Next i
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
  ''' Decodes the reply into tmpTable. Records are 76 bytes, packed five per 512-byte packet, and
  ''' each record begins 76 bytes into its slot, at FieldOfset + 76. OWN ('O') and Institutional
  ''' ('I') client-type records are skipped. For every row kept, it looks in today's batch file for
  ''' a matching order and trade id and restores the saved new client code.
  ''' </summary>
  Private Sub FillGridData(ByRef ReplyArr() As Byte)

    Dim l_LoopCnt As Integer
    Dim i As Integer
    Dim l_TotRows As Integer
    Dim l_DataRow As DataRow
    Dim tmpStr As String
    Dim col As New DataColumn
    Dim FieldOfset As Integer
    Dim RowOfset As Integer
    Dim VarStr As String

    Dim line() As String
    Dim hDet() As String
    Dim FileStr As String
    Dim [cStr] As String

    ' The batch file name uses Now.Day, Now.Month and Now.Year as plain integers, so day and month
    ' are not zero-padded. btnSubmit_Click builds the name the same way, so both methods find the
    ' same file on the same day.
    If My.Computer.FileSystem.FileExists(PathStr & "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt") Then
      FileStr = My.Computer.FileSystem.ReadAllText(PathStr & "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt").Trim
    Else
      FileStr = ""
    End If
    ' Lines are split on CR only. Lines written with vbCrLf therefore keep a leading LF, which
    ' only affects the first field. The fields compared below are all trimmed before use.
    line = FileStr.Split(vbCr)

    tmpTable.Rows.Clear()

    ' The row count is read from the header at FldReply.TradeCount (68). Zero or a negative count
    ' skips the loop and leaves tmpTable empty.
    l_TotRows = GetDLRows(ReplyArr, FldReply.TradeCount)

    tmpTable.Rows.Clear()    'To empty the table from previous record
    For l_LoopCnt = 1 To l_TotRows
      ' Works out which packet holds record n and where inside it the record starts. For example,
      ' n=1 gives 0, n=5 gives 4*76 = 304, n=6 gives RowOfset 1 and so 512 + 0 = 512, and n=7
      ' gives 512 + 76 = 588. Field positions below add 76 and more to this base.
      RowOfset = Int((l_LoopCnt - 1) / 5)
      FieldOfset = (RowOfset * 512) + ((l_LoopCnt - (RowOfset * 5) - 1) * 76)
      ' Byte 144 is the client-type flag. Records whose flag trims to "O" or "I" are not added to
      ' the grid at all.
      If (GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 144, 1)) <> "O") _
          And (GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 144, 1)) <> "I") Then
        [cStr] = ""
        l_DataRow = tmpTable.NewRow

        ' Byte 143 is the side flag. "B" shows as Buy and anything else as Sell. btnSubmit_Click
        ' later uses the first letter of this text to order the client codes.
        l_DataRow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 143, 1)) = "B", "Buy", "Sell")
        ' The trader code is 6 bytes at +108, cut at the first terminator by GetZTString.
        l_DataRow("Trader") = GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 108, 6))
        ' The 4-byte series id at +76 drives the product name, underlying code and maturity, all
        ' through the series lookup helpers.
        l_DataRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, FieldOfset + 76, 4)))
        l_DataRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, FieldOfset + 76, 4)))
        l_DataRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, FieldOfset + 76, 4))

        ' Call/Put and strike price are filled only for product type "CO"; other rows leave both
        ' empty. The strike is stored in hundredths, so a raw 150000 becomes "1500.00".
        If (GetProductType(GetNumber(ReplyArr, FieldOfset + 76, 4)) = "CO") Then
          l_DataRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, FieldOfset + 76, 4)) = "C", "Call", "Put")
          l_DataRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, FieldOfset + 76, 4)) / 100, "#0.00")
        End If

        ' Quantity is the 4-byte number at +84. Price at +88 is in hundredths, so 12345 is stored
        ' as 123.45.
        l_DataRow("Quantity") = GetNumber(ReplyArr, FieldOfset + 84, 4)
        l_DataRow("Price") = GetNumber(ReplyArr, FieldOfset + 88, 4) / 100

        [cStr] = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 144, 1))
        If ([cStr] = "N") Then
          l_DataRow("ClientType") = "Normal"
        ElseIf [cStr] = "O" Then
          l_DataRow("ClientType") = "OWN"
        ElseIf [cStr] = "I" Then
          l_DataRow("ClientType") = "Institutional"
        End If

        ' The original client code is 12 bytes at +131. EditModeOff compares new codes against it,
        ' and btnSubmit_Click writes it next to the new code.
        l_DataRow("ClientCode") = GetZTString(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 131, 12))
        ' The numeric trade id is stored as text. The batch-file match compares it as a trimmed
        ' string with field 5 of each line.
        l_DataRow("TradeId") = GetNumber(ReplyArr, FieldOfset + 80, 4)
        ' Trade time (+115) and order time (+123) are 8-byte stamps turned into text by
        ' GetTimeStr. The date is the first ten characters and the time is everything from
        ' character 12 onward.
        l_DataRow("TradeTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 115, 8), False), 12)
        ' The order id is the 16-byte text at +92, trimmed. It is the first key in the batch-file
        ' match.
        l_DataRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 92, 16))

        ' The order type is the one-byte flag at +145, turned into a name by GetOrderTypeName.
        tmpStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 145, 1))
        l_DataRow("OrderType") = GetOrderTypeName(tmpStr, False)
        l_DataRow("OrderTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 123, 8), False), 12)
        l_DataRow("OrderDate") = Strings.Left(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 123, 8), False), 10)

        ' Status is left empty for every row this method adds.
        If [cStr] = "I" Then
          l_DataRow("Status") = ""
        Else
          l_DataRow("Status") = ""
        End If

        ' The series id is kept in the hidden column because btnSubmit_Click writes it as the
        ' first field of each batch line.
        l_DataRow("SeriesId") = GetNumber(ReplyArr, FieldOfset + 76, 4)
        Dim lineCntr As Integer
        ' Scans every batch line for every grid row. A line with at least 7 '|' fields matches
        ' when field 6 equals OrderId and field 5 equals TradeId. If several lines match, the last
        ' one wins.
        If Not String.IsNullOrEmpty(FileStr) Then
          For lineCntr = 0 To line.Length - 1
            hDet = line(lineCntr).Split("|")
            If hDet.Length() >= 7 Then
              If hDet(6).ToString().Trim().Equals(l_DataRow("OrderId").ToString().Trim()) Then
                If hDet(5).ToString().Trim().Equals(l_DataRow("TradeId").ToString().Trim()) Then
                  ' Batch lines hold the buy-side client in field 3 and the sell-side client in
                  ' field 4. The new code on a Buy row is therefore field 3, and on a Sell row
                  ' field 4, which mirrors the order used in btnSubmit_Click.
                  If (GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + 143, 1)) = "B") Then
                    l_DataRow("NewClientCode") = hDet(3).ToString().Trim()
                  Else
                    l_DataRow("NewClientCode") = hDet(4).ToString().Trim()
                  End If
                End If
              End If
            End If
          Next lineCntr
        End If
        tmpTable.Rows.Add(l_DataRow)
      End If
    Next
  End Sub
  ''' <summary>
  ''' Decodes a reply laid out as in FldReplyDet. Records are 72 bytes starting at TradeCount + 4
  ''' (72), with six records per packet of RepPacketSize bytes after a 72-byte header. Only OWN
  ''' ('O') records are skipped, and Institutional rows get a decoded status.
  ''' </summary>
  Private Sub FillGridData_OLD(ByRef ReplyArr() As Byte)

    Dim l_LoopCnt As Integer
    Dim i As Integer
    Dim l_TotRows As Integer
    Dim l_DataRow As DataRow
    Dim SeriesId As Integer
    Dim tmpStr As String
    Dim col As New DataColumn
    Dim FieldOfset As Integer

    Dim line() As String
    Dim hDet() As String
    Dim FileStr As String
    Dim [cStr] As String

    If My.Computer.FileSystem.FileExists(PathStr & "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt") Then
      FileStr = My.Computer.FileSystem.ReadAllText(PathStr & "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt").Trim
    Else
      FileStr = ""
    End If
    line = FileStr.Split(vbCr)

    tmpTable.Rows.Clear()

    l_TotRows = GetDLRows(ReplyArr, FldReply.TradeCount)

    ' The first record starts right after the 4-byte trade count, at 68 + 4 = 72.
    FieldOfset = FldReply.TradeCount + 4
    For l_LoopCnt = 1 To l_TotRows
      If GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.ClientType, 1)) <> "O" Then
        [cStr] = ""
        l_DataRow = tmpTable.NewRow

        l_DataRow("BuySell") = IIf(GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.ByeSellFlag, 1)) = "B", "Buy", "Sell")
        ' Field lengths come from gaps between FldReplyDet offsets, here TradeId - SeriresId = 4
        ' bytes for the series id.
        l_DataRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId)))
        l_DataRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId)))
        l_DataRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId))

        If (GetProductType(GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId)) = "CO") Then
          l_DataRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId)) = "C", "Call", "Put")
          l_DataRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId)) / 100, "#0.00")
        End If

        l_DataRow("Quantity") = GetNumber(ReplyArr, FieldOfset + FldReplyDet.Quantity, FldReplyDet.Price - FldReplyDet.Quantity)
        l_DataRow("Price") = GetNumber(ReplyArr, FieldOfset + FldReplyDet.Price, FldReplyDet.ReasonId - FldReplyDet.Price) / 100

        [cStr] = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.ClientType, 1))
        If ([cStr] = "N") Then
          l_DataRow("ClientType") = "Normal"
        ElseIf [cStr] = "O" Then
          l_DataRow("ClientType") = "OWN"
        ElseIf [cStr] = "I" Then
          l_DataRow("ClientType") = "Institutional"
        End If

        l_DataRow("ClientCode") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.ClientCode, 12))
        l_DataRow("TradeId") = GetNumber(ReplyArr, FieldOfset + FldReplyDet.TradeId, FldReplyDet.Quantity - FldReplyDet.TradeId)
        ' The trade stamp spans OrderTimeStamp - TimeStamp = 8 bytes. As in FillGridData, the time
        ' is taken from character 12 onward.
        l_DataRow("TradeTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.TimeStamp, FldReplyDet.OrderTimeStamp - FldReplyDet.TimeStamp), False), 12)
        l_DataRow("OrderId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.TransactionId, FldReplyDet.TimeStamp - FldReplyDet.TransactionId))

        tmpStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.TransactType, 1))
        l_DataRow("OrderType") = GetOrderTypeName(tmpStr, False)
        l_DataRow("OrderTime") = Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.OrderTimeStamp, 8), False), 12)
        l_DataRow("OrderDate") = Strings.Left(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.OrderTimeStamp, 8), False), 10)

        ' Only Institutional rows read the one-byte status flag and decode it with GetStatus;
        ' every other row gets an empty status.
        If [cStr] = "I" Then
          tmpStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.Status, 1))
          l_DataRow("Status") = GetStatus(tmpStr, True)
        Else
          l_DataRow("Status") = ""
        End If

        l_DataRow("SeriesId") = GetNumber(ReplyArr, FieldOfset + FldReplyDet.SeriresId, FldReplyDet.TradeId - FldReplyDet.SeriresId)
        Dim lineCntr As Integer
        If Not String.IsNullOrEmpty(FileStr) Then
          For lineCntr = 0 To line.Length - 1
            hDet = line(lineCntr).Split("|")
            ' This version needs exactly seven '|' fields before it compares order and trade ids.
            If hDet.Length() = 7 Then
              If hDet(6).ToString().Trim().Equals(l_DataRow("OrderId").ToString().Trim()) Then
                If hDet(5).ToString().Trim().Equals(l_DataRow("TradeId").ToString().Trim()) Then
                  If (GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FieldOfset + FldReplyDet.ByeSellFlag, 1)) = "B") Then
                    l_DataRow("NewClientCode") = hDet(3).ToString().Trim()
                  Else
                    l_DataRow("NewClientCode") = hDet(4).ToString().Trim()
                  End If
                End If
              End If
            End If
          Next lineCntr
        End If
        tmpTable.Rows.Add(l_DataRow)
      End If
      ' Steps to the next record. After every sixth record (PacketRepCount) it jumps to the next
      ' packet. For example, after record 6 it moves to (6/6)*RepPacketSize + 72, the first record
      ' past the next packet's header.
      FieldOfset = FieldOfset + FldReplyDet.TotSize
      If (l_LoopCnt) Mod (FldReply.PacketRepCount) = 0 Then FieldOfset = ((l_LoopCnt) / FldReply.PacketRepCount) * RepPacketSize + FldReply.TotSize
    Next

  End Sub

  ''' <summary>
  ''' A type-1605 message carrying the reply id at bytes 24-27 ends the wait loop in
  ''' btnRefresh_Click. The loop runs DoEvents, which lets this handler run while it waits. The
  ''' fetched bytes are not kept here; the grid is filled from SocketRcvArr.
  ''' </summary>
  Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
    Dim ReplyArr() As Byte
    Dim TmpCaption As String = ""

    ReplyArr = UMSRouteObj.Fetch

    'Process messages
    If ((UMSType = 1605) And (GetNumber(ReplyArr, 24, 4) = PacketReplyId)) Then
      ExitFlag = True
    End If

  End Sub
  ''' <summary>
  ''' Sends the trade book request and waits in place until the reply is done. It then fills the
  ''' grid. Both buttons stay disabled during the wait, because DoEvents still processes clicks and
  ''' a second refresh or submit could otherwise start inside this one.
  ''' </summary>
  Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
    btnRefresh.Enabled = False
    btnSubmit.Enabled = False
    Dim SendArr() As Byte
    Dim ReplyArr() As Byte
    Dim AckStatus As Boolean

    SendArr = GetSendArr(PacketRequestId)


    ' A Button in Tag is a placeholder that is not an array. The wait loop treats Tag turning into
    ' a byte array as the arrival of a new chunk.
    Me.Tag = New Button

    ' SocketRcvArr is emptied before dispatch, so an empty buffer after the wait means no data
    ' arrived for this request.
    SocketRcvArr = New Byte() {}
    Dim tmpSendLen As Integer = MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)

    ' Waiting happens only if the full request was written. A short or failed send goes straight
    ' to the transmission-error status.
    If (tmpSendLen = SendArr.Length) Then
      UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get Trade Book Query Sent, Waiting for Reply !")

      ExitFlag = False

      Dim TmpArr() As Byte
      Dim DataFlag As Boolean = False
      Dim AssetArr() As Byte
      While (Not ExitFlag)
        ' Each time Tag holds a byte array, that chunk is appended to AssetArr. Tag is then set
        ' back to a Button so the same chunk is not appended twice. For example, chunks of 512 and
        ' then 300 bytes grow AssetArr to 512 and then 812, with the second copied at index 512.
        If Me.Tag.GetType().IsArray() Then
          TmpArr = CType(Me.Tag, Byte())

          Me.Tag = New Button

          If (Not DataFlag) Then
            ReDim Preserve AssetArr(TmpArr.GetLength(0) - 1)       'Mentioned index => No of Bytes
            Array.Copy(TmpArr, 0, AssetArr, 0, TmpArr.GetLength(0))
          Else
            ReDim Preserve AssetArr(AssetArr.GetLength(0) + TmpArr.GetLength(0) - 1)
            Array.Copy(TmpArr, 0, AssetArr, AssetArr.GetLength(0) - TmpArr.GetLength(0), TmpArr.GetLength(0))
          End If
          DataFlag = True

          ' A total of exactly FldReply.TotSize (72) bytes is a header-only reply, so the wait
          ' stops at once. Any other size waits for UMSArrived or the form closing to set
          ' ExitFlag.
          If AssetArr.GetLength(0) = FldReply.TotSize Then
            ExitFlag = True
          End If

        End If
        ' Keeps the UI and message events running. Without it ExitFlag could never change and the
        ' loop would never end.
        Application.DoEvents()
      End While

      ' The grid is filled from SocketRcvArr, not from AssetArr. AssetArr only decides when to
      ' stop waiting.
      ReplyArr = SocketRcvArr

      DataFlag = IIf(ReplyArr.Length = 0, False, True)

      ' Removes the pending reply node for this reply id whether or not data arrived.
      MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)


      If (DataFlag) Then                                         'DataFlag = True If data is Arrived

        ' The grid is refilled only when UpdateFBStatus reports success for the reply.
        ' ConfMainGrid then applies the layout and locks again to the refreshed sheet.
        If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
          FillGridData(ReplyArr)
          Call ConfMainGrid()
        End If
      Else                                                        'No data Arrived But Query Successful

        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Trade Book Query Successfully Completed !")

      End If
    Else                                                          'If failed to send data

      UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")

    End If
    ' Both buttons are enabled again on every path, including a send failure.
    btnRefresh.Enabled = True
    btnSubmit.Enabled = True
  End Sub

  ''' <summary>
  ''' Builds the report header from member, trader and the current date and time. The print range
  ''' runs from the current selection's anchor cell to its lead cell. The print options form is
  ''' created again if it was disposed, and then printing starts for this form.
  ''' </summary>
  Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
    If Serieswise = True Then
      RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Serieswise) For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
    ElseIf Clientwise = True Then
      RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lTrade Book Report(Clientwise) For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
    End If


    With pi
      .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
      .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
      .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
      .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
      .Header = RepHeaderStr
    End With

    If (printopts.IsDisposed = True) Then
      printopts = New printopts
    End If


    printopts.printingfrm = Me     'Set Name of the Form You want to print
    printopts.StartPage(Me)
  End Sub

  ''' <summary>
  ''' Writes every row that has a new client code to today's batch file, one line each:
  ''' SeriesId|Quantity|Price|buy client|sell client|TradeId|OrderId|B or S. For a Buy row with
  ''' SeriesId 101, quantity 50, new code ABC1 and client XYZ9, the line starts 101|50|…|ABC1|XYZ9|.
  ''' </summary>
  Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
    btnSubmit.Enabled = False
    btnSubmit.Enabled = False
    Dim drTable() = tmpTable.Select()
    Dim linestr As String = ""
    Dim i As Integer
    For i = 0 To drTable.Length - 1
      ' Rows whose NewClientCode is empty or only spaces are left out of the file.
      If Not String.IsNullOrEmpty(drTable(i)("NewClientCode").ToString().Trim()) Then
        linestr += drTable(i)("SeriesId").ToString() + "|"
        linestr += drTable(i)("Quantity").ToString() + "|"
        linestr += drTable(i)("Price").ToString() + "|"
        ' The new code goes in the buy-client slot for Buy rows and in the sell-client slot for
        ' Sell rows. FillGridData reads fields 3 and 4 back in the same way.
        If Mid(drTable(i)("BuySell").ToString(), 1, 1) = "B" Then
          linestr += drTable(i)("NewClientCode").ToString() + "|"
          linestr += drTable(i)("ClientCode").ToString() + "|"
        Else
          linestr += drTable(i)("ClientCode").ToString() + "|"
          linestr += drTable(i)("NewClientCode").ToString() + "|"
        End If
        linestr += drTable(i)("TradeId").ToString() + "|"
        linestr += drTable(i)("OrderId").ToString() + "|"
        linestr += Mid(drTable(i)("BuySell").ToString(), 1, 1)
        linestr += vbCrLf
      End If
    Next
    ' The file is overwritten, not appended. If no row has a new code, the file is written empty
    ' and any earlier entries for the day are gone.
    My.Computer.FileSystem.WriteAllText(PathStr & "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt", linestr, False)
    If Not String.IsNullOrEmpty(linestr) Then
      UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Submitted to Batch Successfully !")
    Else
      UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "No Error Rectification to submit !")
    End If
    btnSubmit.Enabled = True
    ' SaveFlag is set True after every write, empty or not, so closing no longer prompts.
    SaveFlag = True
  End Sub

  ''' <summary>
  ''' The first refresh runs once the form is visible, so status messages can show during the wait.
  ''' </summary>
  Private Sub frmErrTradeBook_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    Call btnRefresh_Click(sender, e)
  End Sub

  ''' <summary>
  ''' Toggles grouping on the grid with its label and policy box. ConfMainGrid is then run again on
  ''' the sheet.
  ''' </summary>
  Private Sub llGrouping_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
    SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)

    ConfMainGrid()
  End Sub

  ''' <summary>
  ''' Applies the selected grouping policy to the grid.
  ''' </summary>
  Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
    ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
  End Sub

  ''' <summary>
  ''' Applies the shared colour scheme to the panels, labels, links, buttons and grid skin. It
  ''' always returns True.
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

    lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
    lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

    FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
    FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

    Panel3.BackColor = clsCustColor.ActionBar_BackColor

    btnSubmit.ForeColor = clsCustColor.ActionButton_ForeColor
    btnSubmit.BackColor = clsCustColor.ActionButton_BackColor

    BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
    BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

    btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
    btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

    btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
    btnClose.BackColor = clsCustColor.ActionButton_BackColor

    clsCustColor.SetGridSkin(MainGrid)
    Return True
  End Function

End Class
