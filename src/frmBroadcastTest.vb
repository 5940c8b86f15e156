' Shows broadcast messages of type 1708 while the form is open, adding one grid row per message
' with the local arrival time and the server time parsed from the message. Load registers the
' route object with the shared register, and FormClosing removes it. Shown sets up the two grid
' columns and clears the rows, and the arrival handler then adds rows.
Imports FarPoint.Win

Public Class frmBroadcastTest

  ''' <summary>
  ''' These values are also the column indexes, and TotCols gives the sheet its column count.
  ''' </summary>
  Public Enum cMainGrid
    MsgArrival
    Message
    TotCols
  End Enum

  Public WithEvents BCastRouteObj As New UMSRoute


  ''' <summary>
  ''' This pairs with the Add in Load, so the closed form no longer receives arrivals.
  ''' </summary>
  Private Sub frmBroadcastTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    'unregister for broadcast messages
    Init.NIML_MsgBridge.BCastRouteRegister.Remove(BCastRouteObj)

  End Sub

  Private Sub frmBroadcastTest_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

    Select Case e.KeyCode

      Case Keys.Escape
        Me.Close()

    End Select

  End Sub

  Private Sub frmBroadcastTest_Load(sender As Object, e As EventArgs) Handles Me.Load

    ' This lets the form see Escape even when the grid has focus.
    Me.KeyPreview = True

    'associate the UMS object with the proper message type and register for broadcast messages
    BCastRouteObj.RegisterUMSType(1708)
    Init.NIML_MsgBridge.BCastRouteRegister.Add(BCastRouteObj)

  End Sub

  Public Function ConfMainGrid() As Boolean

    Dim style As New Spread.CellType.NumberCellType
    Dim valueStyle As New Spread.CellType.NumberCellType
    Dim im As New Spread.InputMap

    ' Tab does nothing while focus is in the grid, so it does not move between cells.
    im = MainGrid.GetInputMap(Spread.InputMapMode.WhenAncestorOfFocused)
    im.Put(New Spread.Keystroke(Keys.Tab, Keys.None), Spread.SpreadActions.None)

    style.DecimalPlaces = 2
    valueStyle.DecimalPlaces = 2

    With MainGrid.Sheets(0)
      .ColumnHeader.RowCount = 1

      .ColumnHeader.Cells(0, cMainGrid.MsgArrival).Text = "Message Arrival"
      .ColumnHeader.Cells(0, cMainGrid.MsgArrival).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
      .ColumnHeader.Cells(0, cMainGrid.MsgArrival).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
      .Columns(cMainGrid.MsgArrival).Width = 100
      .Columns(cMainGrid.MsgArrival).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

      .ColumnHeader.Cells(0, cMainGrid.Message).Text = "Message"
      .ColumnHeader.Cells(0, cMainGrid.Message).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
      .ColumnHeader.Cells(0, cMainGrid.Message).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
      .Columns(cMainGrid.Message).Width = 300
      .Columns(cMainGrid.Message).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

    End With

    Utility.SetGridRow(MainGrid, 0)

    MainGrid.Sheets(0).Columns(cMainGrid.MsgArrival).Locked = True
    MainGrid.Sheets(0).Columns(cMainGrid.Message).Locked = True

    Return True

  End Function

  Private Sub frmBroadcastTest_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    ConfMainGrid()

    ' TotCols gives two columns, and with no rows each arrival appends from row 0.
    MainGrid.Sheets(0).Columns.Count = cMainGrid.TotCols
    MainGrid.Sheets(0).Rows.Count = 0


  End Sub

  Private Sub BCastRouteObj_UMSArrived(ByVal UMSType As Integer) Handles BCastRouteObj.UMSArrived
    'broadcast message arrival event - msg is a generic ASCII system status update

    Dim msgBuff() As Byte
    Dim buff As String = ""
    Dim currRow As Integer

    'get the message contents
    msgBuff = BCastRouteObj.Fetch()

    ' Only the type registered in Load is handled.
    If UMSType = 1708 Then

      'parse out the server's time from the message and display it
      Init.ServerTime = Mid(Utility.GetTimeStr(System.Text.Encoding.UTF8.GetString(msgBuff, 12, 8), True), 12, 8)

      With MainGrid.Sheets(0)
        ' The old count is the new row's index: with 3 rows, the message goes in row 3 once the
        ' count is 4.
        currRow = .Rows.Count
        .Rows.Count += 1

        .Cells(currRow, cMainGrid.MsgArrival).Text = Now.ToLongTimeString
        .Cells(currRow, cMainGrid.Message).Text = Init.ServerTime

      End With

    End If


  End Sub
End Class
