''' <summary>
''' Shows a trader's pending orders in a FarPoint spread grid that is bound to tmpTable, and lets
''' the user search, filter, group, print, export and remove them. Refresh builds a request packet,
''' dispatches it through MITAREN_MsgBridge and keeps pumping the message loop until
''' UMSRouteObj_UMSArrived, Cancel or closing sets ExitFlag. FillGridData then decodes the fixed
''' 104-byte records of the reply into tmpTable rows. Replies reach the form through Me.Tag, which
''' holds a Button as a placeholder until a byte array replaces it. RemoveData reads the active grid
''' row, including the hidden ContractId column, sends a delete packet built at eOrderDelReq
''' offsets, and drops the matching tmpTable row on success. The cMainGrid indexes must stay in the
''' same order as the columns added to tmpTable in the Load handler.
''' </summary>
Public Class frmQR_MemberOrders

    ''' <summary>
    ''' Route object for message bridge notifications. The Load handler registers it for type 1605
    ''' and adds it to the bridge register, and FormClosing removes it again; its UMSArrived event
    ''' is what ends a refresh wait.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute()
    ''' <summary>
    ''' Backing store of the grid. Every row shown in MainGrid is a row of this table, so
    ''' FillGridData, the search, the exports and RemoveData all read from or write to it.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Export copy of tmpTable with display headers and without the three hidden columns.
    ''' CreateExportTable rebuilds it from scratch on each call.
    ''' </summary>
    Private tblExport As New DataTable
    ''' <summary>
    ''' Index of the grid column the type-ahead search last ran in. MainGrid_LeaveCell compares it
    ''' with the new column to decide when to clear the typed prefix.
    ''' </summary>
    Private LastCol As Integer
    Dim tmpMastCode As String
    Dim tmpChange As Boolean

    ''' <summary>
    ''' Caption handed to the export helpers and shown in their messages.
    ''' </summary>
    Private FormName As String = "TM's Pending Orders"
    ''' <summary>
    ''' Loop guard for the refresh wait in btnRefresh_Click. It is set True by Cancel, by
    ''' FormClosing and by a matching UMS notification, and it is reset to False just before each
    ''' wait starts.
    ''' </summary>
    Private ExitFlag As Boolean
    ''' <summary>
    ''' Message id of the pending-order query. Its reply id below is what UMSRouteObj_UMSArrived
    ''' compares against before it ends the wait.
    ''' </summary>
    Private PacketRequestId As Int32 = 2060
    Private PacketReplyId As Int32 = 2560
#Region " Declarations"

    ''' <summary>
    ''' Byte offsets and lengths of the fields in the delete request. The fields are packed back to
    ''' back: ContractId at 70 plus 4 gives OrderId at 74, and 74 plus 25 gives BSFlag at 99,
    ''' followed by OrdType at 100.
    ''' </summary>
    Enum eOrderDelReq
        ContractId = 70 : OrderId = 74 : BSFlag = 99 : OrdType = 100
        ContractId_Len = 4 : OrderId_Len = 25 : BSFlag_Len = 1 : OrdType_Len = 1
    End Enum

    ''' <summary>
    ''' Offset and size of the record count in the query reply. OrdDetCount (230) is the same value
    ''' FillGridData passes to GetDLRows_New.
    ''' </summary>
    Enum eTMPendOrdReply
        OrdDetCount = 230 : OrdDetCount_Len = 2 : TotalLen = 2
    End Enum

    ''' <summary>
    ''' Layout of one pending-order record, with offsets measured from the start of the record's
    ''' slot. The fields are contiguous: 232+4=236, 236+4=240, 240+4=244, 244+8=252 is not used
    ''' because TimeStamp_Exp ends at 256, then 256 and 257 take one byte each, and 258+25=283, and
    ''' so on up to 335+1=336. That gives 336-232 = 104 = TotalLen. FillGridData repeats these
    ''' offsets as literal numbers, so a change here must also be made there.
    ''' </summary>
    Enum eTMPendOrdReplyDet
        ContractId = 232 : OrgOrdQty = 236 : PendOrdQty = 240 : OrdPrice = 244 : TimeStamp_Exp = 248 : BSFlag = 256 : OrdType = 257 : OrderId = 258
        OrdRetention = 283 : ClientCd = 286 : ClientType = 311 : RRFlag = 312 : TimeStamp_Ent = 313 : OrdSeqNo = 321 : TraderCd = 325 : OrderStatus = 335
        ContractId_Len = 4 : OrgOrdQty_Len = 4 : PendOrdQty_Len = 4 : OrdPrice_Len = 4 : TimeStamp_Exp_Len = 8 : BSFlag_Len = 1 : OrdType_Len = 1 : OrderId_Len = 25
        OrdRetention_Len = 3 : ClientCd_Len = 25 : ClientType_Len = 1 : RRFlag_Len = 1 : TimeStamp_Ent_Len = 8 : OrdSeqNo_Len = 4 : TraderCd_Len = 10 : OrderStatus_Len = 1
        TotalLen = 104
    End Enum

    ''' <summary>
    ''' Grid column indexes. Trader starts at 0 and counts up to Action = 14; Protection is pinned
    ''' at 15, so ContractId = 16, GroupId = 17 and TotCols = 18. This matches the 18 columns added
    ''' to tmpTable, in the same order, which RemoveData relies on when it reads cells by these
    ''' indexes.
    ''' </summary>
    Enum cMainGrid
        Trader = 0 : BuySell : ProductCode : AssetCode : Maturity : CallPut : StrikePrice : Quantity : Price : Retention : OrderID : OrderType : ClientCode : Time : Action
        Protection = 15 : ContractId : GroupId : TotCols
    End Enum

#End Region

#Region " Buttons "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting ExitFlag before Close lets a refresh wait that is still running leave its loop.
        ExitFlag = True
        Me.Close()
    End Sub

#End Region

#Region " Form Events "


    Private Sub frmQR_MemberOrders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Ends a refresh wait loop that may still be running.
        ExitFlag = True
        ' Unregisters the route so notifications stop reaching a form that is closing. The grid
        ' position is saved last.
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
        Call Utility.getFormPosition(Me)
    End Sub

    Private Sub frmQR_MemberOrders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Restores the saved window position and applies the theme colours before the grid is
        ' filled.
        Call Utility.setFormPosition(Me)
        Call SetColor()
        Dim col As New System.Data.DataColumn
        Dim row As System.Data.DataRow

        ' Register interest in message bridge notifications
        Call UMSRouteObj.RegisterUMSType(1605)
        Call Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' Each column's name, type and MaxLength define one tmpTable field. The order of the Add
        ' calls fixes the grid column indexes listed in cMainGrid, so a new column has to be added
        ' in step with that enum.
        col = New System.Data.DataColumn
        col.ColumnName = "Trader"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "BuySell"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 4
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "ProductCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "AssetCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "Maturity"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "CallPut"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "StrikePrice"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 12
        tmpTable.Columns.Add(col)

        ' Quantity, Price and ContractId are typed as numbers, not strings. Because of this the
        ' type-ahead search in MainGrid_KeyPress takes its non-string branch for them, and sorting
        ' compares them numerically.
        col = New System.Data.DataColumn
        col.ColumnName = "Quantity"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "Price"
        col.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "Retention"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 3
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "OrderId"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "OrderType"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "ClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "Time"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "Action"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)


        col = New System.Data.DataColumn
        col.ColumnName = "Protection"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "ContractId"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New System.Data.DataColumn
        col.ColumnName = "GroupId"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        ' The DataTable is bound before ConfMainGrid runs, so the header text and widths it sets
        ' apply to the columns created by the binding. Auto-sort is enabled on all columns (-1),
        ' and the grid starts sorted on column 0, the trader.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        Call ConfMainGrid()

        ' No column has been searched yet, so the first move into any column other than 0 clears
        ' the search prefix.
        LastCol = 0
    End Sub
#End Region

#Region " Configure Main TmOrd Grid "

    ''' <summary>
    ''' Sets the header text, widths, alignment and visibility for all 18 columns of sheet 0, and
    ''' disables the Tab and Escape keys in the grid. It is called again after each refill and after
    ''' grouping changes, so that the layout is set once more after those changes.
    ''' </summary>
    Function ConfMainGrid()

        Dim cellType1, cellType As Object


        cellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
        cellType1 = New FarPoint.Win.Spread.CellType.DateTimeCellType

        ' Second date-time cell type with a custom "dd MMM" pattern. Only cellType is assigned to
        ' a column below.
        cellType1.DateTimeFormat = 5
        cellType1.UserDefinedFormat = "dd MMM"

        Dim im As New FarPoint.Win.Spread.InputMap
        ' Mapping Tab and Escape to SpreadActions.None while the grid or a child control has focus
        ' means these keys do nothing inside the grid.
        im = CType(MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused), FarPoint.Win.Spread.InputMap)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        im = CType(MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused), FarPoint.Win.Spread.InputMap)
        im.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)


        cellType.DateTimeFormat = 4

        With MainGrid.Sheets(0)

            ' Header captions follow cMainGrid order. Columns 6 to 8 are right-aligned for
            ' numbers, and column 13 shows the time through the date-time cell type set up above.
            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, 0).Text = "Dealer Id"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(0).Width = 68
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 1).Text = "Buy/Sell"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(1).Width = 75
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 2).Text = "Product Code"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(2).Width = 90
            .Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(2).Visible = True

            .ColumnHeader.Cells(0, 3).Text = "Underlying Code"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(3).Width = 90
            .Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(3).Visible = True

            .ColumnHeader.Cells(0, 4).Text = "Maturity"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(4).Width = 80
            .Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 5).Text = "Call/Put"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(5).Width = 50
            .Columns(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 6).Text = "Strike Price"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(6).Width = 110
            .Columns(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 7).Text = "Quantiy"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(7).Width = 70
            .Columns(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 8).Text = "Price"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(8).Width = 110
            .Columns(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 9).Text = "Retention"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(9).Width = 100
            .Columns(9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 10).Text = "Order ID"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(10).Width = 120
            .Columns(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 11).Text = "Order Type"
            .ColumnHeader.Cells(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(11).Width = 85
            .Columns(11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 12).Text = "Client Code"
            .ColumnHeader.Cells(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(12).Width = 90
            .Columns(12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            .ColumnHeader.Cells(0, 13).Text = "Time"
            .ColumnHeader.Cells(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(13).Width = 100
            .Columns(13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(13).CellType = cellType

            .ColumnHeader.Cells(0, 14).Text = "Action"
            .ColumnHeader.Cells(0, 14).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(14).Width = 100
            .Columns(14).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom

            ' Columns 15 to 17 are hidden, but they still hold data. RemoveData reads the order's
            ' ContractId from column 16.
            .ColumnHeader.Cells(0, 15).Text = "Protection"
            .ColumnHeader.Cells(0, 15).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(15).Width = 100
            .Columns(15).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(15).Visible = False

            .ColumnHeader.Cells(0, 16).Text = "ContractId"
            .ColumnHeader.Cells(0, 16).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(16).Width = 100
            .Columns(16).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(16).Visible = False

            .ColumnHeader.Cells(0, 17).Text = "Group ID"
            .ColumnHeader.Cells(0, 17).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 17).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(17).Width = 100
            .Columns(17).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
            .Columns(17).Visible = False

        End With

        Utility.SetGridRow(MainGrid, 0)
    End Function

    '------------------------SEARCHING---------------------------------'

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's built-in search dialog on the active sheet, starting at the
        ' top-left cell.
        If e.Control = True And e.KeyCode = Keys.F Then
            Me.MainGrid.SearchWithDialog(Me.MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search within the active column. lblSearch holds the typed prefix, and each key
    ''' press re-runs the search and moves the active row. A character that leads to no match is
    ''' removed again, so the prefix always matches at least one row.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress

        Dim foundRowNo, foundColNo As Int32
        Dim drow() As DataRow

        Dim strColumn As String

        ' The column to search is taken from the grid's active column index. This only works
        ' because grid columns and tmpTable columns share one order.
        strColumn = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            ' Backspace shortens the prefix by one character and searches again; it does nothing
            ' when the prefix is already empty. Shortening to an empty prefix gives LIKE '*',
            ' which matches every row, so the first value in ascending order is selected.
            Case ControlChars.Back
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    If tmpTable.Columns(strColumn).DataType.Name = "String" Then
                        ' For string columns, the DataTable finds the lowest value that starts
                        ' with the prefix. The grid is then searched for that exact value in the
                        ' active column, and that cell's row becomes active. For example, typing
                        ' "AB" in the Trader column runs Trader LIKE 'AB*' sorted Trader Asc.
                        drow = tmpTable.Select(strColumn & " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", strColumn & " Asc")
                        If drow.Length > 0 Then
                            MainGrid.Search(0, drow(0)(strColumn), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, foundRowNo, foundColNo)
                            MainGrid.Sheets(0).ActiveRowIndex = foundRowNo
                        End If
                    Else
                        ' Numeric columns cannot use LIKE, so the typed text is searched directly
                        ' in the grid's active column. foundRowNo is -1 when nothing matches, and
                        ' the active row is then left unchanged.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, foundRowNo, foundColNo)
                        If Not (foundRowNo = -1) Then
                            MainGrid.Sheets(0).ActiveRowIndex = foundRowNo
                        End If
                    End If
                End If
            Case Else
                ' The new character is appended first, and the lookup below decides whether it
                ' stays.
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(strColumn).DataType.Name = "String" Then
                    drow = tmpTable.Select(strColumn & " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", strColumn & " Asc")
                    If drow.Length > 0 Then
                        MainGrid.Search(0, drow(0)(strColumn), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, foundRowNo, foundColNo)
                        MainGrid.Sheets(0).ActiveRowIndex = foundRowNo
                    Else
                        ' No row starts with the extended prefix, so the character just typed is
                        ' dropped. For example, with "AB" matching but "ABX" not, the label goes
                        ' back to "AB".
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, foundRowNo, foundColNo)
                    If Not (foundRowNo = -1) Then
                        MainGrid.Sheets(0).ActiveRowIndex = foundRowNo
                    Else
                        ' Same rollback for numeric columns: the prefix keeps only text that the
                        ' grid search could find.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a DataColumn LIKE pattern. The wildcards * and % and the
    ''' bracket characters are each wrapped in [ ], and a single quote is doubled so the value stays
    ''' inside its quoted string. For example, O'B* becomes O''B[*].
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In value
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' The prefix belongs to one column, so moving to a different column clears it. Moving
        ' between rows of the same column keeps it.
        If Not (LastCol = e.NewColumn) Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

#End Region

#Region " Filtering "


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' The link's own text serves as the on/off state. Clicking it turns auto-filter on or off
        ' for every column of the active sheet and swaps the caption.
        If (LinkLabel1.Text = "Apply Filter") Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

#End Region

#Region " Create Table for Export"

    ''' <summary>
    ''' Builds tblExport with the user-facing headers for the first 15 grid columns only, leaving
    ''' out Protection, ContractId and GroupId. It then copies every tmpTable row across field by
    ''' field. A new table is created on each call, so repeated exports do not pile up rows. The
    ''' shown code always returns True.
    ''' </summary>
    Function CreateExportTable() As Boolean

        Dim col As DataColumn
        Dim row As DataRow

        tblExport = New DataTable

        col = New DataColumn
        col.ColumnName = "Dealer Id"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Buy/Sell"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 4
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Product Code"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 20
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Underlying Code"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 20
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Maturity"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Call/Put"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Strike Price"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 12
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Quantity"
        col.DataType = System.Type.GetType("System.Int32")
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Price"
        col.DataType = System.Type.GetType("System.Decimal")
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Retention"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 3
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Order ID"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Order Type"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Client Code"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Time"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Action"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tblExport.Columns.Add(col)

        ' Each export row is filled by mapping the internal column name to its display header. For
        ' example, tmpTable's "Trader" goes to "Dealer Id" and "AssetCode" goes to "Underlying
        ' Code".
        For Each tmpRow As DataRow In tmpTable.Rows
            'fill it
            row = tblExport.NewRow

            row("Dealer Id") = tmpRow.Item("Trader")
            row("Buy/Sell") = tmpRow.Item("BuySell")
            row("Product Code") = tmpRow.Item("ProductCode")
            row("Underlying Code") = tmpRow.Item("AssetCode")
            row("Maturity") = tmpRow.Item("Maturity")
            row("Call/Put") = tmpRow.Item("CallPut")
            row("Strike Price") = tmpRow.Item("StrikePrice")
            row("Quantity") = tmpRow.Item("Quantity")
            row("Price") = tmpRow.Item("Price")
            row("Retention") = tmpRow.Item("Retention")
            row("Order ID") = tmpRow.Item("OrderId")
            row("Order Type") = tmpRow.Item("OrderType")
            row("Client Code") = tmpRow.Item("ClientCode")
            row("Time") = tmpRow.Item("Time")
            row("Action") = tmpRow.Item("Action")

            tblExport.Rows.Add(row)
        Next

        Return True

    End Function


#End Region

#Region " Export Related Functions "

    ''' <summary>
    ''' One handler serves the mark menu and all five export menu items. The clicked item is passed
    ''' on as sender, so the export utility can tell which format was chosen.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToCSVToolStripMenuItem.Click, _
         ExportToXmlToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, _
         ExportToHTMLToolStripMenuItem.Click


        Dim row As DataRow
        Dim col As DataColumn
        Dim i As Int32
        Dim tmpTblColName As New DataTable

        Dim frmExportObj As New frmExport

        ' tblExport is rebuilt first, so the export reflects the grid's current rows.
        Call CreateExportTable()
        ' tmpTblColName lists the exportable columns: a blank-named first column, then one row per
        ' header name, in the same order and spelling as the tblExport columns.
        col = New DataColumn
        col.ColumnName = " "
        tmpTblColName.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        tmpTblColName.Columns.Add(col)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Dealer Id"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Buy/Sell"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Product Code"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Underlying Code"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Maturity"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Call/Put"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Strike Price"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Quantity"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Price"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Retention"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Order ID"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Order Type"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Client Code"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Time"
        tmpTblColName.Rows.Add(row)

        row = tmpTblColName.NewRow()
        row.Item("ColName") = "Action"
        tmpTblColName.Rows.Add(row)

        ' The sender, form caption, column list and data are handed over together before the
        ' export dialog opens. The frmExport default instance is then shown modally.
        Call Utility.SetExportFlagTrue(sender, FormName, tmpTblColName, tblExport)

        frmExport.ShowDialog()

    End Sub


    ''' <summary>
    ''' Prepares the export dialog for XML output. It lists 17 column names in its own order,
    ''' including Group ID and Protection, and ticks the first cell of every listed row. It binds
    ''' tmpTable itself, not tblExport, as the data to export.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim row As Int32
        Dim col As DataColumn
        Dim rowitem As DataRow

        Dim frmExportObj As New frmExport
        Dim tmpTblColName As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."

        col = New DataColumn
        col.ColumnName = " "
        tmpTblColName.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        tmpTblColName.Columns.Add(col)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Group ID"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Client Code"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Product Code"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Asset Code"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Maturity"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Call/Put"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Strike Price"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Trader"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Buy/Sell"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Quantity"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Price"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Protection"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Retention"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Action"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Order ID"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Order Type"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Time"
        tmpTblColName.Rows.Add(rowitem)

        With frmExport.ExpGrid

            .Sheets(0).DataSource = tmpTblColName

            ' Cell 0 of each row in the column list is set to True, so every listed column starts
            ' out selected.
            For row = 0 To .Sheets(0).Rows.Count - 1
                .Sheets(0).Cells(row, 0).Value = True
            Next

        End With

        ''Pass Entry Name

        frmExport.PassEntryName = FormName
        frmExport.NewExpGrid.Sheets(0).DataSource = tmpTable

        ' Only one format flag is left True (XMLFlag), which is how frmExport is told the output
        ' format.
        frmExport.ExcelFlag = False
        frmExport.ExcelWithHDFlag = False
        frmExport.XMLFlag = True

        frmExport.tmpPassTbl = tmpTable

        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same preparation as the XML variant, but it sets ExcelWithHDFlag as the only format flag.
    ''' The column list and the bound tmpTable are identical.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim row As Int32

        Dim col As DataColumn
        Dim rowitem As DataRow
        Dim tmpTblColName As New DataTable
        Dim frmExportObj As New frmExport

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."

        col = New DataColumn
        col.ColumnName = " "
        tmpTblColName.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        tmpTblColName.Columns.Add(col)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Group ID"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Client Code"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Product Code"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Asset Code"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Maturity"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Call/Put"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Strike Price"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Trader"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Buy/Sell"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Quantity"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Price"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Protection"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Retention"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Action"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Order ID"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Order Type"
        tmpTblColName.Rows.Add(rowitem)

        rowitem = tmpTblColName.NewRow()
        rowitem.Item("ColName") = "Time"
        tmpTblColName.Rows.Add(rowitem)

        With frmExport.ExpGrid

            .Sheets(0).DataSource = tmpTblColName

            For row = 0 To .Sheets(0).Rows.Count - 1
                .Sheets(0).Cells(row, 0).Value = True
            Next

        End With

        ''Pass Entry Name

        frmExport.PassEntryName = FormName
        frmExport.NewExpGrid.Sheets(0).DataSource = tmpTable
        frmExport.ExcelFlag = False
        frmExport.XMLFlag = False
        frmExport.ExcelWithHDFlag = True

        frmExport.tmpPassTbl = tmpTable

        frmExport.ShowDialog()

    End Sub


#End Region

#Region " Refresh "

    ''' <summary>
    ''' Sends the pending-order query and waits for the reply without blocking the UI. The Refresh
    ''' button stays disabled until the whole exchange, including the grid refill, has finished.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click

        Dim SocketSendlen As Int32
        Dim SendArr(), ReplyArr(), ValueReceivedArr() As Byte
        Dim ValueWaiting As Boolean = False

        btnRefresh.Enabled = False

        SendArr = Utility.GetSendArr_New(PacketRequestId)

        ' A Button in Me.Tag marks "nothing received yet". Me is passed to DispatchMsg below, and
        ' the wait loop treats a byte array in Me.Tag as a received chunk. SocketRcvArr is emptied
        ' so that a reply from an earlier query cannot be mistaken for this one.
        Me.Tag = New System.Windows.Forms.Button
        SocketRcvArr = New Byte() {}

        'Send the Query
        SocketSendlen = MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        ' A send counts as successful only when the number of bytes reported equals the packet
        ' length; any other count goes to the transmission error branch.
        If SocketSendlen = SendArr.Length Then

            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get TM's Pending Order Query Sent, Waiting for Reply !")
            ExitFlag = False
            ' The loop runs until ExitFlag becomes True, which happens through
            ' UMSRouteObj_UMSArrived, Cancel or FormClosing. Application.DoEvents is what lets
            ' those handlers run; without it the loop would never end.
            While ExitFlag = False

                ' Each array placed in Me.Tag is taken and the placeholder is put back, so the
                ' same chunk is not appended twice.
                If Me.Tag.GetType.IsArray Then
                    ValueReceivedArr = CType(Me.Tag, Byte())
                    Me.Tag = New System.Windows.Forms.Button
                    If ValueWaiting = False Then
                        ReDim Preserve ReplyArr(ValueReceivedArr.GetLength(0) - 1)
                        Array.Copy(ValueReceivedArr, 0, ReplyArr, 0, ValueReceivedArr.GetLength(0))
                    Else
                        ' Later chunks grow the buffer and are copied to its end. For example,
                        ' with 100 bytes already held and a 50-byte chunk, the upper bound becomes
                        ' 149 (150 bytes) and the copy starts at index 150 - 50 = 100.
                        ReDim Preserve ReplyArr(ReplyArr.GetLength(0) + ValueReceivedArr.GetLength(0) - 1)
                        Array.Copy(ValueReceivedArr, 0, ReplyArr, ReplyArr.GetLength(0) - ValueReceivedArr.GetLength(0), ValueReceivedArr.GetLength(0))
                    End If

                    ValueWaiting = True

                End If

                Application.DoEvents()
            End While

            ' From here on, the reply used is SocketRcvArr, which was emptied before the send.
            ' ValueWaiting is then reused to mean that this reply is non-empty.
            ReplyArr = SocketRcvArr

            ValueWaiting = CBool(IIf(ReplyArr.Length = 0, False, True))

            ' The reply id is removed from the bridge once the wait is over.
            MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)

            ' An empty reply is reported as processed and leaves the grid as it is. A non-empty
            ' reply refills the grid only when its status is reported as success.
            If ValueWaiting = True Then
                ' Extract and convert data and update the grid
                If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = eFBStatus.eFBStatus_Success Then
                    FillGridData(ReplyArr)
                    ConfMainGrid()
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get TM's Pending Order Query Processed!")
            End If
        Else
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If


        btnRefresh.Enabled = True
    End Sub
#End Region

#Region " Fill Main Grid "

    ''' <summary>
    ''' Rebuilds tmpTable from the reply. Records are 104 bytes long and are packed four per packet.
    ''' Series details are looked up through FindSeriesArrIndex on each record's ContractId, and
    ''' rows are recoloured afterwards according to Buy/Sell.
    ''' </summary>
    Private Sub FillGridData(ByRef ReplyArr() As Byte)

        Dim RowCnt, i, tmpSeriesArrIndex, tmpContractId As Int32
        Dim col As System.Data.DataColumn
        Dim row As System.Data.DataRow
        Dim PacketNo, ReplyRowLen As Int32
        Dim tmpOrderTypStr As String

        col = New System.Data.DataColumn

        'Clear the contents of the Grid Table First

        tmpTable.Rows.Clear()

        ' The record count is read with offset 230, the same value as eTMPendOrdReply.OrdDetCount.
        RowCnt = GetDLRows_New(ReplyArr, 230)

        For i = 1 To RowCnt

            ' Each packet holds four records. Record i lies in packet Int((i-1)/4), in slot i -
            ' 4*PacketNo (1 to 4) of that packet. For example, i = 6 gives packet 1, slot 2, so
            ' the record offset is RepPacketSize_New + 104. i = 4 gives packet 0 with offset 3*104
            ' = 312.
            PacketNo = CInt(Int((i - 1) / 4))
            ReplyRowLen = PacketNo * RepPacketSize_New + ((i - PacketNo * 4) - 1) * 104

            ' Field offsets below add the record offset to the eTMPendOrdReplyDet values written
            ' as literals (232 ContractId, 240 PendOrdQty, 244 OrdPrice, and so on).
            tmpContractId = GetNumber(ReplyArr, ReplyRowLen + 232, 4)
            tmpSeriesArrIndex = FindSeriesArrIndex(tmpContractId)

            row = tmpTable.NewRow

            ' Every row gets the same literal group value, which fills the hidden GroupId column.
            row("GroupId") = "Group"

            row("ClientCode") = System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyRowLen + 286, 25).Trim

            row("ProductCode") = SeriesArr(tmpSeriesArrIndex).ProdCode
            row("AssetCode") = GetAssetCode(SeriesArr(tmpSeriesArrIndex).ProdId)
            row("Maturity") = SeriesArr(tmpSeriesArrIndex).SeriesExpDate
            ' Call/Put and strike are filled only for series whose ProdType is "CO"; for other
            ' products both cells stay empty. The strike is stored in hundredths, so 12550 is
            ' shown as "125.50".
            If SeriesArr(tmpSeriesArrIndex).ProdType = "CO" Then
                row("CallPut") = CStr(IIf(SeriesArr(tmpSeriesArrIndex).Call_Put = "C", "Call", "Put"))
                row("StrikePrice") = Format(SeriesArr(tmpSeriesArrIndex).StrikePrice / 100, "#0.00")
            End If

            row("Trader") = System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyRowLen + 325, 10).Trim

            ' Byte 256 of the record is the buy/sell flag. "B" becomes "Buy", and any other byte
            ' becomes "Sell".
            row("BuySell") = CStr(IIf(Chr(ReplyArr(ReplyRowLen + 256)) = "B", "Buy", "Sell"))

            ' Quantity comes from the pending quantity at offset 240, not from the original
            ' quantity at 236.
            row("Quantity") = GetNumber(ReplyArr, ReplyRowLen + 240, 4)

            ' The raw price is divided by the series' PriceDenom. For example, a raw 10250 with a
            ' PriceDenom of 100 is stored as 102.5.
            row("Price") = (GetNumber(ReplyArr, ReplyRowLen + 244, 4) / SeriesArr(tmpSeriesArrIndex).PriceDenom)
            row("Protection") = 0

            row("Retention") = System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyRowLen + 283, 3).Trim

            ' Action is derived from byte 257, the order-type byte: "1" gives "A" and any other
            ' value gives "M". The same byte is decoded again below to get the order type name.
            row("Action") = CStr(IIf(Chr(ReplyArr(ReplyRowLen + 257)) = "1", "A", "M"))
            row("OrderId") = System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyRowLen + 258, 25).Trim

            tmpOrderTypStr = Chr(ReplyArr(ReplyRowLen + 257))
            row("OrderType") = GetOrderTypeName(tmpOrderTypStr, False)
            ' Takes 8 characters starting at character 12 of the text that GetTimeStr returns for
            ' the 8-byte entry timestamp at offset 313.
            row("Time") = Mid(CStr(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, ReplyRowLen + 313, 8), False)), 12, 8)

            row("ContractId") = tmpContractId

            tmpTable.Rows.Add(row)
        Next

        ' Colours by position: grid row i takes its colour from its own Buy/Sell cell. Sell is red
        ' and everything else is blue.
        For i = 0 To MainGrid.Sheets(0).RowCount - 1
            ' Recolouring reads grid cells, so it must run after the rows have been added to the
            ' bound table.
            With MainGrid.Sheets(0).Rows(i)
                .ForeColor = CType(IIf(MainGrid.Sheets(0).Cells(i, cMainGrid.BuySell).Text = "Sell", Color.Red, Color.Blue), System.Drawing.Color)
            End With
        Next

    End Sub

    Private Sub FillGridData_old(ByRef ReplyArr() As Byte)

    End Sub

#End Region

#Region " UMSArrived "

    ''' <summary>
    ''' Every notification is fetched from the route, but only type 1605 whose 4-byte number at body
    ''' offset 24 equals PacketReplyId (2560) ends the refresh wait. Other notifications are read
    ''' and ignored.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived

        Dim Body() As Byte
        Dim ErrMsg As String = ""

        Body = UMSRouteObj.Fetch()

        If UMSType = 1605 And GetNumber(Body, 24, 4) = Me.PacketReplyId Then
            ExitFlag = True
        End If
    End Sub
#End Region

#Region " Form Shown"

    Private Sub frmQR_MemberOrders_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Runs the first refresh once the form is visible, so the grid is loaded on opening
        ' without a click.
        Call btnRefresh_Click(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' The print range is the grid's current selection, from anchor to lead cell. The page header
    ''' carries MemberCd, TraderCd, today's date as dd-MM-yyyy and the time of day, embedded between
    ''' the print layout's formatting codes.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow

            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lMember Orders Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay() & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With

        ' A disposed print options form is replaced by a new instance before it is given this form
        ' and started.
        If printopts.IsDisposed = True Then printopts = New printopts

        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    ''' <summary>
    ''' Builds one text line per byte position of RepArr: the 1-based position, the single character
    ''' at that position, and the 2-byte and 4-byte numbers read from it. Ctr stops at Length - 5,
    ''' so every 4-byte read stays inside the array. For example, a 10-byte array gives Ctr 0 to 5,
    ''' and the last read covers bytes 5 to 8.
    ''' </summary>
    Function GetInfo1(ByVal RepArr() As Byte)

        Dim Ctr As Int32
        Dim tmpstr As String
        Dim strRecord As New System.Text.StringBuilder ' String
        On Error GoTo errhand
        For Ctr = 0 To RepArr.Length - 5
            tmpstr = (Ctr + 1).ToString & "-" & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(RepArr, Ctr, 1)) & "-" & GetNumber(RepArr, Ctr, 2).ToString & "-" & GetNumber(RepArr, Ctr, 4).ToString & vbNewLine
            strRecord.Append(tmpstr)
        Next

errhand:
        Resume Next
        System.IO.File.WriteAllText(PathStr & "\MemOrd.txt", strRecord.ToString)
    End Function

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Grouping is switched on or off by the utility, and the column layout is applied again
        ' afterwards.
        Utility.SetGrouping(Me.llGrouping, Me.MainGrid, Me.lblGroupingPolicy, Me.cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ' The policy chosen in the combo box is applied straight to the grid.
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Copies the colours of the shared theme onto the panels, labels, links and buttons, then lets
    ''' clsCustColor skin the grid. The shown code always returns True.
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
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor


        Call clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function


    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim readalert As New Utility.AlertMainClass
        Dim MainSettings As New Utility.AlertMainSettingsClass

        ' An empty grid has no active order to delete, so the handler stops here with an error
        ' message and sends nothing.
        If MainGrid.Sheets(0).RowCount = 0 Then
            'no records to remove
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Select an order to remove.")
            Exit Sub
        End If

        ' The confirmation prompt depends on the settings: the first alert entry's Confirmation
        ' text is split on commas, and only "Y" in the first field triggers the Yes/No question.
        MainSettings.ReadSettings()

        readalert = CType(MainSettings.AltDet(0), Utility.AlertMainClass)

        If readalert.Confirmation.Split(",")(0) = "Y" Then
            If MsgBox("This Entry will be removed." & vbNewLine & "Are you Sure ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Both buttons stay disabled during RemoveData, so a refresh cannot start while the delete
        ' is waiting for its reply.
        btnRemove.Enabled = False
        btnRefresh.Enabled = False

        RemoveData()

        btnRemove.Enabled = True
        btnRefresh.Enabled = True

    End Sub
    ''' <summary>
    ''' Sends a delete request for the active grid row and waits for the reply. On success it
    ''' removes the tmpTable row whose OrderId matches. The shown code returns True whatever the
    ''' outcome.
    ''' </summary>
    Function RemoveData() As Boolean

        Dim SendArr(), ValueReceivedArr() As Byte
        Dim SocketSendlen As Integer
        Dim rowtodelete, tmpRepMsgId As Int32
        Dim IntArr() As Byte
        Dim tmpstrstr As String
        ' The ContractId comes from hidden column 16 of the active row, and it is the first field
        ' written into the request.
        rowtodelete = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.ContractId).Value

        Dim ordertype As String
        Dim tmpMsgId As Int32
        Dim tmpOrderID As String
        Dim GroupID As String

        Dim tmpFind As Int32
        Dim tmpRowIndex As Int32

        ordertype = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderType).Text
        tmpOrderID = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderID).Text
        GroupID = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.Trader).Text

        ' tmpTable is searched for the first row with the same OrderId. tmpRowIndex stays -1 when
        ' no row matches.
        tmpRowIndex = -1
        For tmpFind = 0 To tmpTable.Rows.Count - 1
            If tmpTable.Rows(tmpFind).Item("OrderId").ToString = tmpOrderID Then
                tmpRowIndex = tmpFind
                Exit For
            End If
        Next

        ' The first letter of the order type text selects the request/reply message pair: "L" or
        ' "S" uses 2003/2503, and anything else uses 1232/1332. ordertype must not be empty, or
        ' Substring(0, 1) throws.
        If ordertype.Substring(0, 1) = "L" Or ordertype.Substring(0, 1) = "S" Then ' Deal Order
            tmpMsgId = 2003
            tmpRepMsgId = 2503
        Else ' Tradewindow, To Viewer Order
            tmpMsgId = 1232
            tmpRepMsgId = 1332

        End If

        SendArr = Utility.GetSendArr_New(tmpMsgId)

        'Contract ID
        IntArr = Utility.GetInt2ByteArr(rowtodelete)
        ' The four bytes from GetInt2ByteArr go to offset 70.
        Array.Copy(IntArr, 0, SendArr, eOrderDelReq.ContractId, eOrderDelReq.ContractId_Len)

        tmpstrstr = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.OrderID).Text.Trim

        ' The order id is written as UTF-8 bytes of the trimmed text, starting at offset 74. Its
        ' length is the encoded length of the text, which the 25-character column limit keeps
        ' within the 25-byte field for single-byte text.
        IntArr = System.Text.Encoding.UTF8.GetBytes(Trim(tmpstrstr))

        'OrderId 
        Array.Copy(IntArr, 0, SendArr, eOrderDelReq.OrderId, IntArr.Length)

        tmpstrstr = MainGrid.ActiveSheet.Cells(MainGrid.ActiveSheet.ActiveRowIndex, cMainGrid.BuySell).Text

        ' The first letter of "Buy" or "Sell" ("B" or "S") becomes the one-byte flag at offset 99.
        IntArr = System.Text.Encoding.UTF8.GetBytes(tmpstrstr.Substring(0, 1))

        'BS Flag 
        Array.Copy(IntArr, 0, SendArr, eOrderDelReq.BSFlag, 1)

        'Order Type 
        SendArr(eOrderDelReq.OrdType) = Asc((ordertype))

        'Send the Que Delete Query
        My.Forms.Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

        ' The Button placeholder is put back before dispatch. The wait below ends only when a byte
        ' array replaces it, and unlike the refresh wait it has no ExitFlag check.
        Me.Tag = New System.Windows.Forms.Button
        'Send the Order
        SocketSendlen = MITAREN_MsgBridge.DispatchMsg(SendArr, tmpMsgId, tmpRepMsgId, Me, True, True)
        ' Success again means the whole packet was sent. The reply is then taken from Me.Tag,
        ' passed to CQ_Append like the request was, and the reply id is removed from the bridge.
        If SocketSendlen = SendArr.Length Then

            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Pending Order Delete Query Sent, Waiting for Reply !")

            While Not Me.Tag.GetType.IsArray
                Application.DoEvents()
            End While

            ValueReceivedArr = CType(Me.Tag, Byte())
            Me.Tag = Nothing
            My.Forms.Start.PostUMSFetchArr.CQ_Append(ValueReceivedArr, ValueReceivedArr.GetLength(0))
            'Set Remove Message Id
            MITAREN_MsgBridge.RemoveMsgNode(tmpRepMsgId)
            ' Extract and convert data and update the grid
            If Utility.UpdateFBStatus(lblReplyImage, lblReplyText, ValueReceivedArr) = eFBStatus.eFBStatus_Success Then
                ' The deleted order leaves the bound table, and so the grid, only when the reply
                ' status is success. On failure the row stays visible.
                tmpTable.Rows.RemoveAt(tmpRowIndex)
            End If
        Else
            Call Utility.UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        Return True
    End Function

End Class
