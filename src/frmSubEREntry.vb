' Shows submitted error rectifications in a Spread grid bound to a DataTable, with the data
' fetched through the message bridge and cached in a pipe-delimited file. When the form is shown,
' the grid is filled from DL_ERT.dat under Init.PathStr. Refresh sends request 1420 and waits in a
' DoEvents loop until the UMSArrived handler flags reply 1520 or a header-only reply arrives. It
' then rewrites the file with saveErrRect and reloads the grid through nFillGridData. The binary
' reply is read with the FldReply header offsets and 68-byte FldReplyDet records, six records per
' packet. Typing in the grid runs an incremental prefix search on the active column, and the
' export, print, filter and grouping actions work on the same table and grid.
Option Explicit On
Option Strict Off
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.IO
Imports System.Xml

Public Class frmSubEREntry

#Region "Enumerations"

    ''' <summary>
    ''' Ordinal positions of the grid columns. The values 0 to 13 follow the column order created in
    ''' Load and labelled in ConfMainGrid, and TotCols is 14, the column count.
    ''' </summary>
    Enum cMainGrid
        ProductCode
        AssetCode
        Maturity
        CallPut
        StrikePrice
        Quantity
        Price
        BuyClient
        BuyClientType
        SellClient
        SellClientType
        RectificationId
        BuyStatus
        SellStatus
        TotCols
    End Enum


    ''' <summary>
    ''' Byte offsets into the reply header. RepText at 12 runs up to MemberCode at 52, giving 40
    ''' bytes. Count at 68 is passed to GetDLRows, whose result is the number of records looped
    ''' over, and TotSize 72 is where the first record starts. PacketRepCount is not an offset but
    ''' the number of records held in each reply packet.
    ''' </summary>
    Enum FldReply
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
    ''' Byte offsets within one 68-byte record. The widths follow from the gaps and match the
    ''' lengths read in saveErrRect: TradeId takes 16 bytes (12 to 28), each client code takes 12,
    ''' the timestamp takes 8, and the client types and statuses take one byte each.
    ''' </summary>
    Enum FldReplyDet
        Series = 0
        Quantity = 4
        Price = 8
        TradeId = 12
        BuyClientCode = 28
        SellClientCode = 40
        TimeStamp = 52
        BuyClienttype = 60
        SelClienttype = 62
        BuyStatus = 63
        SelStatus = 64
        TotSize = 68
    End Enum
#End Region
    ''' <summary>
    ''' Backing store for sheet 0 of MainGrid. Its column order must match the header indices in
    ''' ConfMainGrid and the column list offered for export.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column index of the last cell the user moved into. It is used to clear the typed search
    ''' prefix when the column changes.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Receives message-bridge notifications for UMS type 1605 once it is registered in Load. It is
    ''' removed from the register again in FormClosing.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Entry name passed to the export form.
    ''' </summary>
    Dim FormName As String = "Submitted Error Rectification"

    ''' <summary>
    ''' Cleared before the refresh wait loop starts. It is set by the reply handler, by a
    ''' header-only reply, or by form closing, and any of these ends that loop.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Lets the refresh routine tell that its wait ended because the form closed, so it stops
    ''' without touching the cache file or the grid.
    ''' </summary>
    Dim FormClosingFlag As Boolean
    ''' <summary>
    ''' Id of the request sent on refresh, followed by the id of the matching reply. The reply id is
    ''' what the UMSArrived handler compares, and it is also what gets removed from the bridge's
    ''' pending messages afterwards.
    ''' </summary>
    Dim PacketRequestId As Integer = 1420
    Dim PacketReplyId As Integer = 1520

#Region "FormEvents"
    ''' <summary>
    ''' Sets both flags first so that a refresh still waiting in its DoEvents loop exits and returns
    ''' early. It then saves the window position and unregisters the route object.
    ''' </summary>
    Private Sub frmSubEREntry_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        FormClosingFlag = True
        Utility.getFormPosition(Me)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Remove(UMSRouteObj)
    End Sub

    Private Sub frmSubEREntry_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Esc closes the form.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmSubEREntry_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Restores the saved window position, the counterpart of getFormPosition in FormClosing.
        Utility.setFormPosition(Me)
        SetColor()

        Dim DataColumn As New DataColumn
        ' Registers for UMS type 1605, the type that UMSArrived checks, before adding the route
        ' object to the bridge's register.
        UMSRouteObj.RegisterUMSType(1605)
        Init.MITAREN_MsgBridge.UMSRouteRegister.Add(UMSRouteObj)

        ' The columns below are added in display order. The MaxLength values cover the reply field
        ' widths: 16 for the 16-byte rectification id, 13 for the 12-byte client codes and 1 for
        ' each status byte.
        DataColumn = New DataColumn
        DataColumn.ColumnName = "ProductCode" 'Product Code
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 10
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "AssetCode" 'Asset Code
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 10
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "Maturity" 'Maturity
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 10
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "CallPut" 'Call Put
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 10
        tmpTable.Columns.Add(DataColumn)

        ' Strike price is kept as text because nFillGridData stores it already formatted to two
        ' decimals.
        DataColumn = New DataColumn
        DataColumn.ColumnName = "StrikePrice" 'Strike Price
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 12
        tmpTable.Columns.Add(DataColumn)

        ' Quantity and Price are numeric, which sends them down the non-text branch of the key
        ' search.
        DataColumn = New DataColumn
        DataColumn.ColumnName = "Quantity" 'Quantity
        DataColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "Price" 'Price
        DataColumn.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "BuyClient" 'BuyClient
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 13
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "BuyClientType" 'BuyClientType
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 15
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "SellClient" 'SellClient
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 13
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "SellClientType" 'SellClientType
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 15
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "RectificationId" 'RectificationId
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 16
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "BuyStatus" 'BuyStatus
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 1
        tmpTable.Columns.Add(DataColumn)

        DataColumn = New DataColumn
        DataColumn.ColumnName = "SellStatus" 'SellStatus
        DataColumn.DataType = System.Type.GetType("System.String")
        DataColumn.MaxLength = 1
        tmpTable.Columns.Add(DataColumn)

        ' Binding makes the grid columns follow the column order of tmpTable.
        MainGrid.Sheets(0).DataSource = tmpTable

        ' Passing -1 enables automatic sorting on every column; the sheet is then sorted on
        ' Product Code.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)

        ' Runs after binding so that its header text, widths and cell types apply to the bound
        ' columns.
        ConfMainGrid()
        LastCol = 0
    End Sub
    ''' <summary>
    ''' Applies header text, alignment, widths and cell types to the 14 bound columns by index. It
    ''' is called again after every reload and after every grouping change, so these settings are
    ''' put back each time.
    ''' </summary>
    Function ConfMainGrid()
        Dim CTMaturity As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim CTQuant As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim CTAvgPrice As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim CTPrice As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim inputmap As FarPoint.Win.Spread.InputMap = New FarPoint.Win.Spread.InputMap()
        ' Tab and Escape are mapped to no grid action while focus is inside the grid, so the grid
        ' does not handle those keys itself.
        inputmap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        inputmap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        inputmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)


        ' Maturity is shown as the day and abbreviated month through a user-defined date pattern.
        CTMaturity.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        CTMaturity.UserDefinedFormat = "dd MMM"
        CTAvgPrice.DecimalPlaces = 2
        CTAvgPrice.MaximumValue = 999999999999.99
        ' Price allows two decimals up to 999999999999.99. Quantity allows whole numbers up to
        ' 999999.
        CTPrice.DecimalPlaces = 2
        CTPrice.MaximumValue = 999999999999.99
        CTQuant.DecimalPlaces = 0
        CTQuant.MaximumValue = 999999
        ' The header indices 0 to 13 in this block must stay in step with the column order added
        ' in Load.
        With MainGrid.Sheets(0)
            '''''''''''''''''HEADER'''''''''''''''''''''''''
            .ColumnHeader.RowCount = 1
            'Product Code Header
            .ColumnHeader.Cells(0, 0).Text = "Product Code"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 100
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Asset Code Header
            .ColumnHeader.Cells(0, 1).Text = "Asset Code"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 90
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Maturity Header
            .ColumnHeader.Cells(0, 2).Text = "Maturity"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).Width = 80
            .Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).CellType = CTMaturity
            'Call Put Header
            .ColumnHeader.Cells(0, 3).Text = "Call/Put"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).Width = 50
            .Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Strike Price Header
            .ColumnHeader.Cells(0, 4).Text = "Strike Price"
            ' Strike price gets no number cell type because its values are preformatted strings,
            ' so only right alignment is set.
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).Width = 110
            .Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Quantity Header
            .ColumnHeader.Cells(0, 5).Text = "Quantity"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).Width = 70
            .Columns(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).CellType = CTQuant
            'Price Header
            .ColumnHeader.Cells(0, 6).Text = "Price"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(6).Width = 110
            .Columns(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(6).CellType = CTPrice
            'Buy Client Header
            .ColumnHeader.Cells(0, 7).Text = "Buy Client"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(7).Width = 100
            .Columns(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Buy Client Type Header
            .ColumnHeader.Cells(0, 8).Text = "Buy Client Type"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(8).Width = 120
            .Columns(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Sell Client Header
            .ColumnHeader.Cells(0, 9).Text = "Sell Client"
            .ColumnHeader.Cells(0, 9).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(9).Width = 100
            .Columns(9).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Sell Client Type Header
            .ColumnHeader.Cells(0, 10).Text = "Sell Client Type"
            .ColumnHeader.Cells(0, 10).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(10).Width = 120
            .Columns(10).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Rectification ID Header
            .ColumnHeader.Cells(0, 11).Text = "Rectification ID"
            .ColumnHeader.Cells(0, 11).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(11).Width = 110
            .Columns(11).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Buy Status Header
            .ColumnHeader.Cells(0, 12).Text = "Buy Satus"
            .ColumnHeader.Cells(0, 12).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(12).Width = 80
            .Columns(12).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            'Sell Status Header
            .ColumnHeader.Cells(0, 13).Text = "Sell Status"
            .ColumnHeader.Cells(0, 13).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(13).Width = 80
            .Columns(13).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        End With
        SetGridRow(MainGrid, 0)
    End Function
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the Spread search dialog for the active sheet.
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Incremental search. Each typed character extends the prefix shown in lblSearch, and the
    ''' active row moves to the first match in the active column. A character that matches nothing
    ''' is dropped again, so lblSearch only keeps prefixes that have a match.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim fRow As Integer
        Dim fCol As Integer
        Dim IRow As DataRow()
        Dim str As String
        Dim tmpstr As String

        ' The active grid column index is used as an index into tmpTable. This works because the
        ' grid is bound to the table with the same column order.
        str = tmpTable.Columns.Item(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Select Case e.KeyChar
            ' Backspace shortens the prefix and searches again, then exits so that the backspace
            ' itself is not appended.
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns.Item(str).DataType.Name = "String" Then
                        ' The typed prefix is escaped so it stays inside the Select filter
                        ' literal, and "*" makes it a prefix match. The first row in ascending
                        ' order gives the full cell value, which is then searched for in the
                        ' active column.
                        IRow = tmpTable.Select(str + " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", str + " Asc")
                        If IRow.Length > 0 Then
                            tmpstr = IRow(0)(str)
                            MainGrid.Search(0, tmpstr, False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, fRow, fCol)
                            MainGrid.Sheets(0).ActiveRowIndex = fRow
                        End If
                    Else
                        ' Numeric columns are searched directly on the grid with the typed text.
                        ' fRow is -1 when nothing is found, and in that case the active row stays
                        ' where it is.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, fRow, fCol)
                        If Not fRow = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = fRow
                        End If
                    End If
                End If
                Exit Sub
        End Select

        ' The key character is appended to the prefix before the search.
        lblSearch.Text = lblSearch.Text & e.KeyChar

        If tmpTable.Columns.Item(str).DataType.Name = "String" Then
            ' Example: typing A then B in the BuyClient column sets the prefix to AB. The filter
            ' BuyClient LIKE 'AB*' sorted ascending returns AB01 before AB02, so the grid row
            ' holding AB01 becomes active.
            IRow = tmpTable.Select(str + " LIKE '" + EscapeLikeValue(lblSearch.Text) + "*' ", str + " Asc")
            If IRow.Length > 0 Then
                tmpstr = IRow(0)(str)
                MainGrid.Search(0, tmpstr, False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, fRow, fCol)
                MainGrid.Sheets(0).ActiveRowIndex = fRow
            Else
                ' No row starts with the new prefix, so the last character is removed and the
                ' selection stays where it was.
                lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
            End If
        Else
            MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, fRow, fCol)
            If Not fRow = -1 Then
                MainGrid.Sheets(0).ActiveRowIndex = fRow
            Else
                ' The same rule applies to numeric columns: an unmatched character is taken back
                ' off the prefix.
                lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Escapes typed text for a DataTable LIKE pattern: wildcard and bracket characters are wrapped
    ''' in brackets and a single quote is doubled, so A*B' becomes A[*]B''.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal Value As String) As String
        Dim Result As New System.Text.StringBuilder
        For Each Ch As Char In Value
            Select Case Ch
                Case "["c, "]"c, "*"c, "%"c
                    Result.Append("[").Append(Ch).Append("]")
                Case "'"c
                    Result.Append("''")
                Case Else
                    Result.Append(Ch)
            End Select
        Next
        Return Result.ToString
    End Function

    ''' <summary>
    ''' The prefix belongs to one column, so moving to a different column starts a new search. Moves
    ''' within the same column keep the prefix.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        With MainGrid
            ' The link's caption doubles as the filter state. Apply Filter turns auto-filter on
            ' for every column and flips the caption; the other caption turns auto-filter off
            ' again.
            If LinkLabel1.Text = "Apply Filter" Then
                LinkLabel1.Text = "Remove Filter"
                .ActiveSheet.Columns(0, .ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
            Else
                LinkLabel1.Text = "Apply Filter"
                .ActiveSheet.Columns(0, .ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
            End If
        End With
    End Sub
#End Region
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Handles the mark item and all the export menu items. It builds a two-column list, a
    ''' blank-named select column plus ColName, with one row per grid column in the column order of
    ''' tmpTable. It hands this list, the clicked menu item, the entry name and tmpTable to
    ''' SetExportFlagTrue, then shows the export dialog.
    ''' </summary>
    Private Sub MnuMark_Click(sender As System.Object, e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frm As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim tmpdt As New DataTable

        dc = New DataColumn
        dc.ColumnName = " " 'Select
        tmpdt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tmpdt.Columns.Add(dc)

        dr = tmpdt.NewRow
        dr("ColName") = "Product Code"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Asset Code"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Maturity"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Call/Put"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Strike Price"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Quantity"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Price"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Client"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Client Type"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Client"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Client Type"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Rectification ID"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Status"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Status"
        tmpdt.Rows.Add(dr)

        SetExportFlagTrue(sender, FormName, tmpdt, tmpTable)
        frmExport.ShowDialog()

    End Sub

    Private Sub ExportToXmlToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        Dim frm As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim tmpdt As New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."

        dc = New DataColumn
        dc.ColumnName = " " 'Select
        tmpdt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tmpdt.Columns.Add(dc)

        dr = tmpdt.NewRow
        dr("ColName") = "Product Code"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Asset Code"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Maturity"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Call/Put"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Strike Price"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Quantity"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Price"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Client"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Client Type"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Client"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Client Type"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Rectification ID"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Status"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Status"
        tmpdt.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpdt
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False  'To ensure that Export to ExcelFile is not executed If It is Only Query
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    Private Sub MnuExpToxlswithHD_Click(sender As System.Object, e As System.EventArgs)
        Dim frm As New frmExport
        Dim dc As New DataColumn
        Dim dr As DataRow
        Dim tmpdt As New DataTable
        Dim i As Integer

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in MS Excel with Headers Format......."

        dc = New DataColumn
        dc.ColumnName = " " 'Select
        tmpdt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tmpdt.Columns.Add(dc)

        dr = tmpdt.NewRow
        dr("ColName") = "Product Code"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Asset Code"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Maturity"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Call/Put"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Strike Price"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Quantity"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Price"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Client"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Client Type"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Client"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Client Type"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Rectification ID"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Buy Status"
        tmpdt.Rows.Add(dr)

        dr = tmpdt.NewRow
        dr("ColName") = "Sell Status"
        tmpdt.Rows.Add(dr)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpdt
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False  'To ensure that Export to ExcelFile is not executed If It is Only Query
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpTable
        End With
        frmExport.ShowDialog()
    End Sub

    Private Sub FillGridData(ByRef ReplyArr() As Byte)
        Dim DataRow As DataRow
        Dim DataColumn As New System.Data.DataColumn
        Dim i As Integer
        Dim rCnt As Integer
        Dim dist As Integer
        tmpTable.Rows.Clear()
        rCnt = GetDLRows(ReplyArr, FldReply.Count)
        dist = FldReply.TotSize
        Dim BuystatusStr As String
        Dim SellstatusStr As String
        For i = 1 To rCnt
            BuystatusStr = ""
            SellstatusStr = ""
            DataRow = tmpTable.NewRow
            DataRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(GetNumber(ReplyArr, dist + FldReplyDet.Series, 4)))
            DataRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(GetNumber(ReplyArr, dist + FldReplyDet.Series, 4)))
            DataRow("Maturity") = GetSeriesMaturity(GetNumber(ReplyArr, dist + FldReplyDet.Series, 4))
            If GetProductType(GetNumber(ReplyArr, dist + FldReplyDet.Series, 4)) = "CO" Then
                DataRow("CallPut") = IIf(GetSeriesCallPut(GetNumber(ReplyArr, dist + FldReplyDet.Series, 4)) = "C", "Call", "Put")
                DataRow("StrikePrice") = Format(GetSeriesStrikePrice(GetNumber(ReplyArr, dist + FldReplyDet.Series, 4)) / 100, "#0.00")
            End If
            DataRow("Quantity") = GetNumber(ReplyArr, dist + FldReplyDet.Quantity, 4)
            DataRow("Price") = GetNumber(ReplyArr, dist + FldReplyDet.Price, 4) / 100
            DataRow("RectificationId") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.TradeId, 16))
            BuystatusStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.BuyClienttype, 1))
            If BuystatusStr = "N" Then
                DataRow("BuyClientType") = "Normal"
            ElseIf BuystatusStr = "O" Then
                DataRow("BuyClientType") = "OWN"
            ElseIf BuystatusStr = "I" Then
                DataRow("BuyClientType") = "Institutional"
            End If

            If BuystatusStr = "O" Then
                DataRow("BuyClient") = "own"
            Else
                DataRow("BuyClient") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.BuyClientCode, 12))
            End If

            SellstatusStr = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.SelClienttype, 1))
            If SellstatusStr = "N" Then
                DataRow("SellClientType") = "Normal"
            ElseIf SellstatusStr = "O" Then
                DataRow("SellClientType") = "OWN"
            ElseIf SellstatusStr = "I" Then
                DataRow("SellClientType") = "Institutional"
            End If

            If SellstatusStr = "O" Then
                DataRow("SellClient") = "own"
            Else
                DataRow("SellClient") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.SellClientCode, 12))
            End If

            DataRow("BuyStatus") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.BuyStatus, 1))
            DataRow("SellStatus") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.SelStatus, 1))

            tmpTable.Rows.Add(DataRow)
            dist = dist + FldReplyDet.TotSize
            If i Mod FldReply.PacketRepCount = 0 Then
                dist = i / FldReply.PacketRepCount * Init.RepPacketSize + FldReply.TotSize
            End If
        Next
    End Sub


    ''' <summary>
    ''' Fetch takes the arrived message. When the message is type 1605 and the 4-byte value at
    ''' offset 24 equals the reply id 1520, the refresh wait loop is told to stop; other messages
    ''' are fetched and ignored.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim RecvArr() As Byte
        RecvArr = UMSRouteObj.Fetch()
        If UMSType = 1605 And GetNumber(RecvArr, 24, 4) = PacketReplyId Then ExitFlag = True
    End Sub


    ''' <summary>
    ''' Sends the query, waits for the reply while pumping UI messages, rewrites the cache file from
    ''' the result and reloads the grid from that file. The button stays disabled for the whole
    ''' wait, so a second query cannot be started meanwhile.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As System.EventArgs) Handles btnRefresh.Click
        btnRefresh.Enabled = False

        Dim SendArr() As Byte
        Dim SendLen As Integer
        Dim ReplyArr() As Byte
        Dim ReplyFlag As Boolean
        Dim llBytes() As Byte

        SendArr = GetSendArr(PacketRequestId)
        ' Me.Tag is parked on a Button so the wait loop can tell when it has been replaced with a
        ' byte array. Init.SocketRcvArr is emptied beforehand because it is read as the reply once
        ' the loop ends.
        Me.Tag = New System.Windows.Forms.Button
        Init.SocketRcvArr = New Byte() {}
        SendLen = Init.MITAREN_MsgBridge.DispatchMsg(SendArr, PacketRequestId, PacketReplyId, Me, False, True)
        ' The query counts as sent only when DispatchMsg reports the full request length.
        ' Otherwise a transmission error is shown.
        If SendLen = SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Warning, "Get Submitted Error Rectification Query Sent, Waiting for Reply !")
            ExitFlag = False
            Dim stopWaiting As Boolean = False
            ' Ends when UMSArrived sees the matching reply id, when the bytes gathered equal the
            ' 72-byte header alone, which is a reply with no records, or when the form closes.
            Do While ExitFlag = False
                ' A byte array in Tag is one delivered chunk. Tag is reset at once so the next
                ' chunk can be told apart from this one.
                If Me.Tag.GetType.IsArray Then
                    ReplyArr = DirectCast(Me.Tag, Byte())
                    Me.Tag = New System.Windows.Forms.Button
                    ' stopWaiting records that a first chunk has arrived. The first chunk is
                    ' copied into llBytes and later chunks are appended after it, so chunks of 72
                    ' and 68 bytes leave llBytes 140 bytes long.
                    If Not stopWaiting Then
                        ReDim Preserve llBytes(ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, llBytes, 0, ReplyArr.GetLength(0))
                    Else
                        ReDim Preserve llBytes(llBytes.GetLength(0) + ReplyArr.GetLength(0) - 1)
                        Array.Copy(ReplyArr, 0, llBytes, llBytes.GetLength(0) - ReplyArr.GetLength(0), ReplyArr.GetLength(0))
                    End If
                    stopWaiting = True
                    If llBytes.GetLength(0) = FldReply.TotSize Then ExitFlag = True
                End If
                ' DoEvents lets UMSArrived, FormClosing and further Tag deliveries run while this
                ' handler is still waiting.
                Application.DoEvents()
            Loop
            ' A wait ended by closing the form leaves the cache file as it was.
            If FormClosingFlag Then
                Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
                Exit Sub
            End If

            ' From here on the reply used is Init.SocketRcvArr, not the chunks gathered in
            ' llBytes. An empty array means no reply data arrived.
            ReplyArr = Init.SocketRcvArr
            ReplyFlag = IIf(ReplyArr.Length = 0, False, True)
            ' The reply node is removed from the bridge before the result is processed.
            Init.MITAREN_MsgBridge.RemoveMsgNode(PacketReplyId)
            If ReplyFlag Then
                ' Only a reply that UpdateFBStatus reports as a success is saved. Any other status
                ' passes an empty array to saveErrRect in its place.
                If (UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) = Init.eFBStatus.eFBStatus_Success) Then
                    saveErrRect(ReplyArr)
                Else
                    ReplyArr = New Byte() {}
                    saveErrRect(ReplyArr)
                End If

            Else
                ' With no reply data, the query is reported as processed and an empty array is
                ' passed to saveErrRect.
                UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Submitted Error Rect. Query Processed!")
                ReplyArr = New Byte() {}
                saveErrRect(ReplyArr)
            End If
            ' The grid is refilled from the cache file, not from ReplyArr directly.
            nFillGridData()
            ConfMainGrid()
        Else
            UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If
        btnRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Loads the cached result of the last refresh as soon as the form is shown, without sending a
    ''' query.
    ''' </summary>
    Private Sub frmSubEREntry_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        nFillGridData()
    End Sub

    ''' <summary>
    ''' Prints the current selection, using the selection's anchor and lead cells as the print
    ''' range.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As System.Object, e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The header is built from Spread's slash formatting codes for Arial, size 9 and bold.
            ' It includes the member and trader codes, today's date as dd-MM-yyyy and the time of
            ' day.
            RepHeaderStr = "/fn""Arial""/fz""" & "9" & """/fb1/fi0/fu0/fk0/l" & "Submitted Error Rectifications Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now, "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""" & "9" & """/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With

        ' The printopts default instance is recreated if it has been disposed.
        If printopts.IsDisposed Then My.Forms.printopts = New printopts
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Rewrites DL_ERT.dat under Init.PathStr with one pipe-separated line per reply record.
    ''' nFillGridData later reads the file back, so the field order here and the indices used there
    ''' must agree. Each line holds the series id, rectification id, quantity, raw integer price,
    ''' buy and sell client codes, time, and buy and sell client types, each followed by a pipe.
    ''' </summary>
    Private Sub saveErrRect(ByRef ReplyArr() As Byte)
        Dim i As Integer
        Dim rCnt As Integer
        Dim dist As Integer
        Dim llStr As String = ""
        Dim fname As String = "DL_ERT.dat"
        ' rCnt drives the loop, and the records start right after the 72-byte header.
        rCnt = GetDLRows(ReplyArr, FldReply.Count)
        dist = FldReply.TotSize
        For i = 1 To rCnt
            llStr = llStr & GetNumber(ReplyArr, dist + FldReplyDet.Series, 4).ToString & "|"
            llStr = llStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.TradeId, 16)) & "|"
            llStr = llStr & GetNumber(ReplyArr, dist + FldReplyDet.Quantity, 4).ToString & "|"
            llStr = llStr & GetNumber(ReplyArr, dist + FldReplyDet.Price, 4).ToString & "|"
            llStr = llStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.BuyClientCode, 12)) & "|"
            llStr = llStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.SellClientCode, 12)) & "|"
            ' Keeps the eight characters starting at position 12 of the text returned by
            ' GetTimeStr.
            llStr = llStr & Mid(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.TimeStamp, 8), False), 12, 8) & "|" 'TimeStamp
            llStr = llStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.BuyClienttype, 1)) & "|" 'Buy Client Type
            llStr = llStr & GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, dist + FldReplyDet.SelClienttype, 1)) & "|" 'Sell Client Type

            ' Each record ends with a trailing pipe and CRLF, so Split in nFillGridData yields ten
            ' items with an empty last one.
            llStr = llStr & vbCrLf
            ' Advances 68 bytes to the next record. After every sixth record the offset jumps to
            ' the next packet instead: records 1 to 6 sit at 72, 140, 208, 276, 344 and 412, and
            ' record 7 is read at 1 × Init.RepPacketSize + 72. Each packet of Init.RepPacketSize
            ' bytes is therefore read as starting with its own 72-byte header.
            dist = dist + FldReplyDet.TotSize
            If i Mod FldReply.PacketRepCount = 0 Then
                ' i is a multiple of six here, so the division is exact; for example, i = 12 gives
                ' 2 × Init.RepPacketSize + 72.
                dist = i / FldReply.PacketRepCount * Init.RepPacketSize + FldReply.TotSize
            End If
        Next
        ' False overwrites the file rather than appending to it, so the cache holds only the
        ' latest query result.
        My.Computer.FileSystem.WriteAllText(Init.PathStr & "\" & fname, llStr, False)
    End Sub


    ''' <summary>
    ''' Rebuilds tmpTable from the cached DL_ERT.dat file, so the grid shows the last saved query
    ''' both when the form is first shown and after each refresh. When the file is missing, nothing
    ''' is changed and the current rows stay in place.
    ''' </summary>
    Function nFillGridData()
        Dim DataRow As DataRow
        Dim fname As String = "DL_ERT.dat"
        Dim FullPath As String
        FullPath = Init.PathStr & "\" & fname
        Dim sampleFile As System.IO.StreamReader
        Dim sLine As String
        Dim aLines As New ArrayList
        Dim sampleString As String
        Dim items() As String
        Dim i As Integer
        Dim cnt As Integer
        cnt = 0
        If File.Exists(FullPath) Then
            sampleFile = New System.IO.StreamReader(FullPath)
            sLine = sampleFile.ReadLine
            ' All lines are read first, and the table is cleared only once the whole file has been
            ' read.
            Do While sLine IsNot Nothing
                aLines.Add(sLine)
                sLine = sampleFile.ReadLine
                cnt = cnt + 1
            Loop
            tmpTable.Rows.Clear()
            Dim llBuystatusStr As String
            Dim llSellstatusStr As String
            For i = 0 To aLines.Count - 1
                sampleString = aLines.Item(i).ToString()
                ' Split indices follow the write order in saveErrRect: 0 series id, 1
                ' rectification id, 2 quantity, 3 price, 4 and 5 buy and sell client codes, 7 and
                ' 8 buy and sell client types.
                items = sampleString.Split("|")
                DataRow = tmpTable.NewRow

                ' Product, asset and maturity are looked up from the series id, which Val turns
                ' back into a number.
                DataRow("ProductCode") = GetProductName(GetProductIdfromSeriesId(Val(items(0))))
                DataRow("AssetCode") = GetAssetCode(GetProductIdfromSeriesId(Val(items(0))))
                DataRow("Maturity") = GetSeriesMaturity(Val(items(0)))
                ' Call/put and strike price are filled only when the product type is CO; for other
                ' products both cells stay empty. A strike of 150000 is shown as 150000 / 100 =
                ' 1500.00.
                If GetProductType(Val(items(0))) = "CO" Then
                    DataRow("CallPut") = IIf(GetSeriesCallPut(Val(items(0))) = "C", "Call", "Put")
                    DataRow("StrikePrice") = Format(GetSeriesStrikePrice(Val(items(0))) / 100, "#0.00")
                End If
                DataRow("Quantity") = Val(items(2))
                ' Price is stored in hundredths, so 12345 becomes 123.45.
                DataRow("Price") = Val(items(3)) / 100
                DataRow("RectificationId") = items(1).ToString
                llBuystatusStr = items(7).ToString
                If llBuystatusStr = "N" Then
                    DataRow("BuyClientType") = "Normal"
                ElseIf llBuystatusStr = "O" Then
                    DataRow("BuyClientType") = "OWN"
                ElseIf llBuystatusStr = "I" Then
                    DataRow("BuyClientType") = "Institutional"
                End If
                ' For an O type the client code is replaced by the text own; otherwise the stored
                ' code is shown.
                If llBuystatusStr = "O" Then
                    DataRow("BuyClient") = "own"
                Else
                    DataRow("BuyClient") = items(4).ToString
                End If
                llSellstatusStr = items(8).ToString
                If llSellstatusStr = "N" Then
                    DataRow("SellClientType") = "Normal"
                ElseIf llSellstatusStr = "O" Then
                    DataRow("SellClientType") = "OWN"
                ElseIf llSellstatusStr = "I" Then
                    DataRow("SellClientType") = "Institutional"
                End If

                If llSellstatusStr = "O" Then
                    DataRow("SellClient") = "own"
                Else
                    DataRow("SellClient") = items(5).ToString
                End If

                ' Statuses are not written to the cache file, so they are always blank after a
                ' reload.
                DataRow("BuyStatus") = ""
                DataRow("SellStatus") = ""
                tmpTable.Rows.Add(DataRow)
            Next
            ' Headers and cell types are applied again after the rows are rebuilt.
            ConfMainGrid()
            sampleFile.Close()
        End If

    End Function

    ''' <summary>
    ''' Toggles grouping through SetGrouping, then reapplies the column setup.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid skin. It is called from Load and always returns True.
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

        'Setting Grid Skin
        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function

End Class
