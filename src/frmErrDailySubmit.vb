' Loads today's pipe-delimited batch file into a DataTable bound to a Spread grid and lets the
' user mark rows. Each pending row is sent as a byte message through
' MITAREN_MsgBridge.DispatchMsg, and the code waits for the reply to appear in the form's Tag.
' Load builds tmpTable's columns before FillGridData fills them by name, and the grid columns line
' up with the table columns through the cMainGrid indexes. Each reply sets the row's Status text
' and, on success, sets its StatusId to 0. SaveToFile then removes the accepted trades from the
' batch file and hides their rows.
Imports System.Data.SqlClient
Imports System.IO
Public Class frmErrDailySubmit
    Inherits System.Windows.Forms.Form
#Region " Constructor "
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing table for the grid. Load creates its columns, FillGridData replaces its rows, and
    ''' Submit selects from it. MainGrid_KeyPress looks up a table column by the grid's active
    ''' column index, so the table's column order must match cMainGrid.
    ''' </summary>
    Private tmpTable As New DataTable
    ''' <summary>
    ''' Index of the column the type-ahead buffer belongs to. MainGrid_LeaveCell compares it with
    ''' the new column and clears lblSearch when they differ.
    ''' </summary>
    Private LastCol As Integer
    Private tmpMastCode As String
    Private FormName As String = "Submit Entry"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region " Enumeration "
    ''' <summary>
    ''' Grid column indexes. Their order matches the order Load adds columns to tmpTable, so index n
    ''' names the same field in both. For example, 1 is SeriesCode and 10 is StatusId. TotCols is
    ''' 14, the total column count that ConfMainGrid assigns to the sheet.
    ''' </summary>
    Enum cMainGrid
        SelFlag
        SeriesCode
        Qty
        Price
        BuyClientType
        BuyClientCode
        SellClientType
        SellClientCode
        Status
        SeriesID
        StatusId
        OrderId
        BorS
        TradeId
        TotCols
    End Enum
#End Region

#Region " Form Events"
    ''' <summary>
    ''' Pairs with Utility.setFormPosition in Load, so the form's placement is handled on both open
    ''' and close.
    ''' </summary>
    Private Sub frmErrDailySubmit_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Utility.getFormPosition(Me)
    End Sub
    Private Sub frmErrDailySubmit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Reads every line of today's batch file into tmpTable, one row per line. Each line is split
    ''' on "|" and must have at least eight fields: 0 series id, 1 quantity, 2 price, 3 buy client,
    ''' 4 sell client, 5 trade id, 6 order id, 7 buy/sell flag. A shorter line throws on the missing
    ''' index. If the file does not exist, the grid and table are left as they were.
    ''' </summary>
    Public Function FillGridData()
        Dim arlExecHistory As New ArrayList
        Dim dr As DataRow
        Dim i, k As Integer
        Dim Rec() As String
        Dim RepLoc As String
        Dim RowCount As Integer
        ' Day and month are not zero-padded, so day 5 of month 3 gives "BatchERT_Daily_5_3_" plus
        ' the year. SaveToFile builds the same name, and the two expressions must stay identical
        ' or the rewrite targets a different file.
        RepLoc = PathStr + "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
        If System.IO.File.Exists(RepLoc) Then

            Dim Fs1 As New StreamReader(RepLoc)
            Dim Line As String
            Dim b As String
            ' k counts the lines read, so it ends equal to arlExecHistory.Count and gives the
            ' grid's row count.
            k = 0
            Line = Fs1.ReadLine()
            While Not Line Is Nothing
                arlExecHistory.Add(Line)
                Line = Fs1.ReadLine()
                k = k + 1
            End While
            RowCount = k
            MainGrid.Sheets(0).Rows.Count = RowCount
            ' Clearing first means a second call replaces the rows instead of appending duplicates
            ' of the same file lines.
            tmpTable.Rows.Clear()
            For i = 0 To arlExecHistory.Count - 1
                b = arlExecHistory(i).ToString
                Rec = b.Split("|")
                dr = tmpTable.NewRow
                dr.Item("SelFlag") = False
                ' Val reads the leading number of field 0, and a non-numeric field yields 0. The
                ' raw field is also kept below in SeriesId for sending.
                dr.Item("SeriesCode") = Utility.GetSeriesCode(Val(Rec(0).ToString))
                dr.Item("Quantity") = Rec(1).ToString
                dr.Item("Price") = Rec(2).ToString
                ' Both client types are fixed to "Normal". The submit handlers send only the first
                ' character, so every request carries Asc("N") in the two type bytes.
                dr.Item("BuyClientType") = "Normal"
                dr.Item("BuyClientCode") = Rec(3).ToString
                dr.Item("SellClientType") = "Normal"
                dr.Item("SellClientCode") = Rec(4).ToString
                ' Status stays blank until a reply arrives. StatusId 1 marks the row as pending;
                ' the submit paths send only rows whose StatusId is not 0, and 0 means accepted.
                dr.Item("Status") = ""

                dr.Item("StatusId") = 1
                ' SeriesId is an Int32 column, so field 0 must convert to an integer or the
                ' assignment throws. The string columns below enforce their MaxLength, so BorS
                ' must be one character and OrderId and TradeId at most 25.
                dr.Item("SeriesId") = Rec(0).ToString
                dr.Item("OrderId") = Rec(6).ToString
                dr.Item("BorS") = Rec(7).ToString
                dr.Item("TradeId") = Rec(5).ToString
                tmpTable.Rows.Add(dr)

            Next
            ' Reapplies header text, widths and cell types after the rows are bound, the same step
            ' Load runs before filling.
            ConfMainGrid()
            Fs1.Close()

        End If

    End Function
    ''' <summary>
    ''' Order matters here. Position and colours are set first, then the columns are defined and
    ''' bound, then the grid is configured and filled, and finally it is sorted by column 1, the
    ''' contract code.
    ''' </summary>
    Private Sub frmErrDailySubmit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim col As DataColumn
        Utility.setFormPosition(Me)

        SetColor()

        col = New DataColumn
        col = New DataColumn

        col.ColumnName = "SelFlag"
        ' Column data types drive the type-ahead search. MainGrid_KeyPress uses a LIKE prefix
        ' query only when DataType.Name is "String"; Int32 and Decimal columns go straight to a
        ' grid search.
        col.DataType = System.Type.GetType("System.Boolean")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SeriesCode"
        col.DataType = System.Type.GetType("System.String")
        ' Setting a value longer than MaxLength throws, so these limits are hard limits on the
        ' file's fields. For example, the Status column limit of 50 matches the TextCellType limit
        ' in ConfMainGrid.
        col.MaxLength = 20
        tmpTable.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Quantity"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Price"
        col.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "BuyClientType"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "BuyClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "SellClientType"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "SellClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Status"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SeriesId"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "StatusId"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrderId"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "BorS"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 1
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "TradeId"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        ' Binding makes the sheet rows mirror tmpTable. The -1 column index enables auto-sort on
        ' every column.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ConfMainGrid()
        LastCol = 0
        FillGridData()

        MainGrid.Sheets(0).AutoSortColumn(1)
    End Sub

    ''' <summary>
    ''' Sets the grid's column count, headers, widths, alignment and cell types. Columns 9 to 13 are
    ''' hidden with zero width because the submit handlers and SaveToFile read them. It is run on
    ''' load, after each fill and after grouping changes, so every setting here must be safe to
    ''' apply repeatedly.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim NumCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim PriceCellType As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim checkBoxCellType As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim TextCellType As New FarPoint.Win.Spread.CellType.TextCellType
        TextCellType.MaxLength = 50
        Dim inpmap As New FarPoint.Win.Spread.InputMap
        ' Tab and Escape are given no Spread action while the grid or a child has focus. This
        ' keeps them from triggering the grid's built-in handling.
        inpmap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        inpmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        inpmap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        inpmap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        ' Price cells show four decimals, but the submit paths send price times 100 as a whole
        ' Integer. The extra decimals are therefore rounded away on sending, and a price above
        ' 21474836.47 does not fit in the Integer.
        PriceCellType.DecimalPlaces = 4
        PriceCellType.MaximumValue = 9999999999.9999
        ' Quantity is shown as a whole number up to 999999, in line with the Int32 Quantity
        ' column.
        NumCellType.DecimalPlaces = 0
        NumCellType.MaximumValue = 999999


        With MainGrid.Sheets(0)

            ' TotCols is the last enum member, so it equals the number of real columns, 14.
            .Columns.Count = cMainGrid.TotCols
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).Text = " "

            .ColumnHeader.Cells(0, cMainGrid.SelFlag).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SelFlag).Width = 30
            .Columns(cMainGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).Text = "Contract Code"
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesCode).Width = 200
            .Columns(cMainGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.Qty).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Qty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Qty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Qty).Width = 100
            .Columns(cMainGrid.Qty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Qty).CellType = NumCellType

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = PriceCellType

            .ColumnHeader.Cells(0, cMainGrid.BuyClientType).Text = "Buy Client Type"
            .ColumnHeader.Cells(0, cMainGrid.BuyClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuyClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyClientType).Width = 85
            .Columns(cMainGrid.BuyClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.BuyClientCode).Text = "Buy Client Code"
            .ColumnHeader.Cells(0, cMainGrid.BuyClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuyClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyClientCode).Width = 250
            .Columns(cMainGrid.BuyClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SellClientType).Text = "Sell Client Type"
            .ColumnHeader.Cells(0, cMainGrid.SellClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SellClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellClientType).Width = 85
            .Columns(cMainGrid.SellClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SellClientCode).Text = "Sell Client Code"
            .ColumnHeader.Cells(0, cMainGrid.SellClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SellClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellClientCode).Width = 250
            .Columns(cMainGrid.SellClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 250
            .Columns(cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SeriesID).Text = "Series ID"
            .ColumnHeader.Cells(0, cMainGrid.SeriesID).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SeriesID).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' SeriesID, StatusId, OrderId, BorS and TradeId are hidden but still hold the values
            ' each request and the file rewrite read.
            .Columns(cMainGrid.SeriesID).Width = 0
            .Columns(cMainGrid.SeriesID).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesID).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.StatusId).Text = "StatusID"
            .ColumnHeader.Cells(0, cMainGrid.StatusId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.StatusId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StatusId).Width = 0
            .Columns(cMainGrid.StatusId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StatusId).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.OrderId).Text = "OrderId"
            .ColumnHeader.Cells(0, cMainGrid.OrderId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Width = 0
            .Columns(cMainGrid.OrderId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrderId).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.BorS).Text = "BorS"
            .ColumnHeader.Cells(0, cMainGrid.BorS).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BorS).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BorS).Width = 0
            .Columns(cMainGrid.BorS).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BorS).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.TradeId).Text = "TradeId"
            .ColumnHeader.Cells(0, cMainGrid.TradeId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Width = 0
            .Columns(cMainGrid.TradeId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.TradeId).Visible = False
        End With
        Utility.SetGridRow(MainGrid, 0)
        With MainGrid.Sheets(0)
            ' Only the SelFlag checkbox is editable. Status starts locked, and MainGrid_KeyDown
            ' unlocks or relocks it cell by cell.
            .Columns(cMainGrid.SelFlag).Locked = False
            .Columns(cMainGrid.SelFlag).CellType = checkBoxCellType
            .Columns(cMainGrid.SeriesCode).Locked = True
            .Columns(cMainGrid.Qty).Locked = True
            .Columns(cMainGrid.Price).Locked = True
            .Columns(cMainGrid.BuyClientType).Locked = True
            .Columns(cMainGrid.BuyClientCode).Locked = True
            .Columns(cMainGrid.SellClientType).Locked = True
            .Columns(cMainGrid.SellClientCode).Locked = True
            .Columns(cMainGrid.Status).Locked = True
            .Columns(cMainGrid.Status).CellType = TextCellType
            .Columns(cMainGrid.SeriesID).Locked = True
        End With
    End Function

    ''' <summary>
    ''' Ctrl+F opens the grid's own search dialog on the active sheet. VB compares before applying
    ''' And, so this tests Control and the F key together.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
        If e.KeyCode = Keys.Enter Then
            ' Enter unlocks the Status cell of the active row only, and Escape locks it again. Both
            ' branches check RowCount because an empty sheet has no active row.
            If MainGrid.Sheets(0).RowCount > 0 Then
                MainGrid.Sheets(0).Cells.Item(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Status).Locked = False
            End If
        End If
        If e.KeyCode = Keys.Escape And MainGrid.Sheets(0).RowCount > 0 Then
            MainGrid.Sheets(0).Cells.Item(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Status).Locked = True
        End If

    End Sub
    ''' <summary>
    ''' Type-ahead search in the active column. Each typed character is appended to lblSearch. If
    ''' nothing matches, that character is removed again, so the label always holds the longest
    ''' matching prefix. Backspace drops one character and searches again; with an empty label it
    ''' does nothing. Any other character, including Enter, takes the append branch.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        ' Maps the grid's active column to a tmpTable column by position; for example, active
        ' column 3 gives "Price".
        Dim ColName As String = tmpTable.Columns.Item(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Dim SearchRowIndex, SearchColIndex As Integer
        Dim rowArr() As DataRow
        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then

                        ' For text columns the table is queried first, because LIKE gives prefix
                        ' matching. If "AB" is typed in Contract Code, the query is "SeriesCode
                        ' LIKE 'AB*'" sorted ascending, and the first match's full value is then
                        ' searched for in the grid's active column to find its row index, since
                        ' grid order can differ from table order.
                        rowArr = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")
                        If rowArr.Length > 0 Then
                            MainGrid.Search(0, CStr(rowArr(0).Item(ColName)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, SearchRowIndex, SearchColIndex)
                            MainGrid.Sheets(0).ActiveRowIndex = SearchRowIndex
                        End If
                    Else
                        ' Non-text columns skip the table query and search the grid column
                        ' directly with the typed text; SearchRowIndex is -1 when nothing is
                        ' found.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, SearchRowIndex, SearchColIndex)
                        If Not SearchRowIndex = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = SearchRowIndex
                        End If
                    End If
                End If
            Case Else
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(ColName).DataType.Name = "String" Then
                    rowArr = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")
                    If rowArr.Length > 0 Then
                        MainGrid.Search(0, CStr(rowArr(0).Item(ColName)), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, SearchRowIndex, SearchColIndex)
                        MainGrid.Sheets(0).ActiveRowIndex = SearchRowIndex
                    Else
                        ' No table row starts with the new prefix, so the just-typed character is
                        ' removed and the active row stays where it was.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, SearchRowIndex, SearchColIndex)
                    If Not SearchRowIndex = -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = SearchRowIndex
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes user text literal inside a quoted DataTable LIKE pattern. Wildcard and bracket
    ''' characters are wrapped in brackets, and single quotes are doubled so the string literal
    ''' stays closed. For example, O'N* becomes O''N[*].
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
    ''' A typed prefix applies to one column only. Moving to another column starts a new buffer,
    ''' while moving within the same column keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub
    ''' <summary>
    ''' The link's own text holds the toggle state. "Apply Filter" turns auto-filter on for every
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
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks SelFlag (column 0) on every row of the first selection range. With no selection it
    ''' checks all rows, hidden ones included. Hidden rows are still skipped by btnSubmit_Click,
    ''' which tests Visible. The row and column counts are read before the loop and assigned back
    ''' after it.
    ''' </summary>
    Private Sub MnuClMarkAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuClMarkAll.Click
        Dim rg As FarPoint.Win.Spread.Model.CellRange
        Dim ctr As Integer
        Dim tRow As Long
        Dim tCol As Long
        Dim actCol As Integer
        rg = MainGrid.Sheets(0).GetSelection(0)



        If Not rg Is Nothing Then
            For ctr = rg.Row To rg.Row + rg.RowCount - 1
                MainGrid.Sheets(0).Cells.Item(ctr, 0).Value = True
            Next
        Else
            tRow = MainGrid.Sheets(0).Rows.Count
            tCol = MainGrid.Sheets(0).Columns.Count
            For ctr = 0 To MainGrid.Sheets(0).Rows.Count - 1
                MainGrid.Sheets(0).Cells.Item(ctr, 0).Value = True
            Next
            MainGrid.Sheets(0).Columns.Count = tCol
            MainGrid.Sheets(0).Rows.Count = tRow


        End If
    End Sub

    ''' <summary>
    ''' Mirror of MnuClMarkAll_Click that clears SelFlag instead of setting it, with the same
    ''' selection and no-selection cases.
    ''' </summary>
    Private Sub MnuClUnMarkAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuClUnMarkAll.Click
        Dim rg As FarPoint.Win.Spread.Model.CellRange
        Dim ctr As Integer
        Dim tRow As Long
        Dim tCol As Long
        Dim actCol As Integer
        rg = MainGrid.Sheets(0).GetSelection(0)
        If Not rg Is Nothing Then
            For ctr = rg.Row To rg.Row + rg.RowCount - 1
                MainGrid.Sheets(0).Cells.Item(ctr, 0).Value = False
            Next
        Else
            tRow = MainGrid.Sheets(0).Rows.Count
            tCol = MainGrid.Sheets(0).Columns.Count
            For ctr = 0 To MainGrid.Sheets(0).Rows.Count - 1
                MainGrid.Sheets(0).Cells.Item(ctr, 0).Value = False
            Next
            MainGrid.Sheets(0).Columns.Count = tCol
            MainGrid.Sheets(0).Rows.Count = tRow

        End If
    End Sub
    ''' <summary>
    ''' Sends every visible row whose StatusId is not 0, whether or not its checkbox is ticked. Rows
    ''' go one at a time, and each request waits for its reply before the next row is built. A row
    ''' that fails to send keeps its nonzero StatusId, so a later submit sends it again.
    ''' </summary>
    Private Sub BtnSubmitAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubmitAll.Click
        Dim arrSend() As Byte, arrInt4() As Byte
        Dim i As Integer
        Dim arrRepSt() As Byte
        Dim Result As Integer
        Dim Price As Integer
        Dim rowArr() As DataRow
        Dim xx As Integer
        Dim Flag As Boolean = False
        With MainGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                ' Rows hidden by SaveToFile after an earlier success are skipped through the
                ' Visible test, even though their StatusId is already 0.
                If .Cells(i, CInt(cMainGrid.StatusId)).Value <> 0 And .Rows(i).Visible Then
                    ' Message body layout from cSendArrOffset: +0 series id, +4 quantity, +8 price
                    ' times 100 (4 bytes each), +12 and +24 buy and sell client codes (12 bytes
                    ' each), +36 and +37 type characters, +38 and +39 "n", +40 buy/sell character,
                    ' +41 trade id (4 bytes), +45 "A".
                    arrSend = Utility.GetSendArr(1225)
                    arrInt4 = Utility.GetInt2ByteArr(.Cells(i, CInt(cMainGrid.SeriesID)).Value)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 0, 4)
                    arrInt4 = Utility.GetInt2ByteArr(.Cells(i, CInt(cMainGrid.Qty)).Value)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 4, 4)
                    ' The assignment to an Integer rounds half to even. A price of 12.345 gives
                    ' 1234.5 and is sent as 1234, while 12.355 gives 1235.5 and is sent as 1236.
                    Price = .Cells(i, CInt(cMainGrid.Price)).Value * 100
                    arrInt4 = Utility.GetInt2ByteArr(Price)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 8, 4)

                    ' Only the first character is sent, "N" for "Normal". Asc on an empty string
                    ' throws, so the cell must not be blank.
                    arrSend(cSendArrOffset + 36) = Asc(Mid(.Cells(i, CInt(cMainGrid.BuyClientType)).Text, 1, 1))
                    ' Right-padding to 12 and turning spaces into NUL bytes means "C001" becomes
                    ' C001 followed by eight zero bytes. Embedded spaces also become NUL, and only
                    ' the first 12 bytes are copied, so longer codes are cut off.
                    arrInt4 = System.Text.Encoding.UTF8.GetBytes(.Cells(i, CInt(cMainGrid.BuyClientCode)).Text.PadRight(12).Replace(" ", ChrW(0)))
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 12, 12)

                    arrSend(cSendArrOffset + 37) = Asc(Mid(.Cells(i, CInt(cMainGrid.SellClientType)).Text, 1, 1))
                    arrInt4 = System.Text.Encoding.UTF8.GetBytes(.Cells(i, CInt(cMainGrid.SellClientCode)).Text.PadRight(12).Replace(" ", ChrW(0)))
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 24, 12)

                    arrSend(cSendArrOffset + 38) = Asc("n")
                    arrSend(cSendArrOffset + 39) = Asc("n")

                    arrSend(cSendArrOffset + 40) = Asc(Mid(.Cells(i, CInt(cMainGrid.BorS)).Text, 1, 1))

                    arrInt4 = Utility.GetInt2ByteArr(.Cells(i, CInt(cMainGrid.TradeId)).Value)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 41, 4)

                    arrSend(cSendArrOffset + 45) = Asc("A")
                    ' The outgoing request is passed to CQ_Append before dispatch. The reply is
                    ' passed to it again after it arrives.
                    Start.PostUMSFetchArr.CQ_Append(arrSend, arrSend.GetLength(0))
                    ' Any non-array object works as the wait marker, since the loop below tests
                    ' only whether Tag has become an array.
                    Me.Tag = New Button

                    ' The form itself is passed to DispatchMsg, and the loop below treats the
                    ' first Byte array placed in Tag as the reply.
                    Result = MITAREN_MsgBridge.DispatchMsg(arrSend, 1225, 1325, Me, True, True)
                    ' A return equal to the full message length counts as sent. Anything else
                    ' shows a transmission error and leaves the row pending.
                    If Result = arrSend.Length Then
                        ' Both submit buttons are disabled while DoEvents keeps the form
                        ' responsive, so a click cannot start a second submit inside this wait.
                        ' The loop ends only once Tag holds an array.
                        BtnSubmitAll.Enabled = False
                        btnSubmit.Enabled = False
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        While Not Me.Tag.GetType().IsArray
                            Application.DoEvents()
                        End While
                        arrRepSt = CType(Me.Tag, Byte())
                        Me.Tag = Nothing
                        Start.PostUMSFetchArr.CQ_Append(arrRepSt, arrRepSt.GetLength(0))
                        BtnSubmitAll.Enabled = True
                        btnSubmit.Enabled = True
                        If UpdateFBStatus(lblReplyImage, lblReplyText, arrRepSt) = eFBStatus.eFBStatus_Success Then
                            ' Writing 0 as cell text marks the row accepted. SaveToFile and the
                            ' StatusId tests read it back through Val or the cell value.
                            .Cells(i, CInt(cMainGrid.StatusId)).Text = 0
                            Flag = True
                        End If
                        ' The reply's text at bytes 12 to 51 is shown whether or not the request
                        ' succeeded, so a rejection reason is visible on the row.
                        .Cells(i, CInt(cMainGrid.Status)).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(arrRepSt, 12, 40))
                    Else
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                End If
            Next

        End With
        ' The file is rewritten only when at least one row was accepted in this pass.
        If Flag Then SaveToFile()

    End Sub
    ''' <summary>
    ''' Sends every tmpTable row with StatusId other than 0, ignoring the checkbox and row
    ''' visibility. It builds its own 52-byte message with a 12-byte header of three integers, then
    ''' the body. All 52 bytes are rewritten for each row, so reusing arrSend carries nothing over
    ''' between rows.
    ''' </summary>
    Public Function Submit()

        Dim arrSend(51) As Byte
        Dim TmpArr() As Byte
        Dim i As Integer
        Dim arrRepSt() As Byte
        Dim Result As Integer
        Dim Price As Integer
        Dim rowArr() As DataRow
        Dim Flag As Boolean = False
        ' Selecting from the table instead of the grid means sorting, filtering and hidden rows
        ' have no effect on which rows are sent.
        rowArr = tmpTable.Select("StatusId<>0")
        For i = 0 To rowArr.Length - 1

            TmpArr = Utility.GetInt2ByteArr(48)
            Array.Copy(TmpArr, 0, arrSend, 0, 4)
            TmpArr = Utility.GetInt2ByteArr(1225)
            Array.Copy(TmpArr, 0, arrSend, 4, 4)
            TmpArr = Utility.GetInt2ByteArr(5000)
            Array.Copy(TmpArr, 0, arrSend, 8, 4)
            TmpArr = Utility.GetInt2ByteArr(CInt(rowArr(i).Item("SeriesId")))
            Array.Copy(TmpArr, 0, arrSend, 12, 4)
            TmpArr = Utility.GetInt2ByteArr(CInt(rowArr(i).Item("Quantity")))
            Array.Copy(TmpArr, 0, arrSend, 16, 4)
            ' CInt rounds half to even. A price of 10.125 gives 1012.5 and is sent as 1012.
            Price = CInt(rowArr(i).Item("Price") * 100)
            TmpArr = Utility.GetInt2ByteArr(Price)
            Array.Copy(TmpArr, 0, arrSend, 20, 4)
            ' The fields follow the grid handlers' layout, 12 bytes on: codes at 24 and 36, their
            ' types at 48 and 49.
            arrSend(48) = Asc(Mid(rowArr(i).Item("BuyClientType").ToString, 1, 1))
            TmpArr = System.Text.Encoding.UTF8.GetBytes(rowArr(i).Item("BuyClientCode").ToString.PadRight(12).Replace(" ", ChrW(0)))
            Array.Copy(TmpArr, 0, arrSend, 24, 12)
            arrSend(49) = Asc(Mid(rowArr(i).Item("SellClientType").ToString, 1, 1))
            TmpArr = System.Text.Encoding.UTF8.GetBytes(rowArr(i).Item("SellClientCode").ToString.PadRight(12).Replace(" ", ChrW(0)))
            Array.Copy(TmpArr, 0, arrSend, 36, 12)
            arrSend(50) = Asc("n")
            arrSend(51) = Asc("n")
            Start.PostUMSFetchArr.CQ_Append(arrSend, arrSend.GetLength(0))
            Me.Tag = New Button
            Result = MITAREN_MsgBridge.DispatchMsg(arrSend, 1225, 1325, Me, True, True)
            ' Only BtnSubmitAll is disabled during this wait; btnSubmit is left as it is.
            If Result = arrSend.Length Then
                BtnSubmitAll.Enabled = False
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                While Not Me.Tag.GetType().IsArray
                    Application.DoEvents()
                End While
                arrRepSt = CType(Me.Tag, Byte())
                Me.Tag = Nothing
                Start.PostUMSFetchArr.CQ_Append(arrRepSt, arrRepSt.GetLength(0))
                BtnSubmitAll.Enabled = True
                If UpdateFBStatus(lblReplyImage, lblReplyText, arrRepSt) = eFBStatus.eFBStatus_Success Then
                    ' The status changes go to the DataRow, which the bound grid then shows.
                    rowArr(i).Item("StatusId") = 0
                    Flag = True
                End If
                ' The status text is read from bytes 16 to 55 of the reply. AcceptChanges then
                ' marks the row unchanged in tmpTable.
                rowArr(i).Item("Status") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(arrRepSt, 16, 40))
                rowArr(i).AcceptChanges()

            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If

        Next
        If Flag Then SaveToFile()

    End Function
    ''' <summary>
    ''' Same request layout, wait and reply handling as BtnSubmitAll_Click. The one difference is
    ''' the condition: a row is sent only if its checkbox is ticked, its StatusId is not 0, and it
    ''' is visible.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim arrSend() As Byte, arrInt4() As Byte
        Dim i As Integer
        Dim arrRepSt() As Byte
        Dim Result As Integer
        Dim Price As Integer
        Dim rowArr() As DataRow
        Dim xx As Integer
        Dim Flag As Boolean = False
        With MainGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                If .Cells(i, CInt(cMainGrid.SelFlag)).Value And .Cells(i, CInt(cMainGrid.StatusId)).Value <> 0 And .Rows(i).Visible Then
                    arrSend = Utility.GetSendArr(1225)
                    arrInt4 = Utility.GetInt2ByteArr(.Cells(i, CInt(cMainGrid.SeriesID)).Value)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 0, 4)
                    arrInt4 = Utility.GetInt2ByteArr(.Cells(i, CInt(cMainGrid.Qty)).Value)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 4, 4)
                    Price = .Cells(i, CInt(cMainGrid.Price)).Value * 100
                    arrInt4 = Utility.GetInt2ByteArr(Price)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 8, 4)

                    arrSend(cSendArrOffset + 36) = Asc(Mid(.Cells(i, CInt(cMainGrid.BuyClientType)).Text, 1, 1))
                    arrInt4 = System.Text.Encoding.UTF8.GetBytes(.Cells(i, CInt(cMainGrid.BuyClientCode)).Text.PadRight(12).Replace(" ", ChrW(0)))
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 12, 12)

                    arrSend(cSendArrOffset + 37) = Asc(Mid(.Cells(i, CInt(cMainGrid.SellClientType)).Text, 1, 1))
                    arrInt4 = System.Text.Encoding.UTF8.GetBytes(.Cells(i, CInt(cMainGrid.SellClientCode)).Text.PadRight(12).Replace(" ", ChrW(0)))
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 24, 12)

                    arrSend(cSendArrOffset + 38) = Asc("n")
                    arrSend(cSendArrOffset + 39) = Asc("n")

                    arrSend(cSendArrOffset + 40) = Asc(Mid(.Cells(i, CInt(cMainGrid.BorS)).Text, 1, 1))

                    arrInt4 = Utility.GetInt2ByteArr(.Cells(i, CInt(cMainGrid.TradeId)).Value)
                    Array.Copy(arrInt4, 0, arrSend, cSendArrOffset + 41, 4)

                    arrSend(cSendArrOffset + 45) = Asc("A")
                    Start.PostUMSFetchArr.CQ_Append(arrSend, arrSend.GetLength(0))
                    Me.Tag = New Button

                    Result = MITAREN_MsgBridge.DispatchMsg(arrSend, 1225, 1325, Me, True, True)
                    If Result = arrSend.Length Then
                        BtnSubmitAll.Enabled = False
                        btnSubmit.Enabled = False
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        While Not Me.Tag.GetType().IsArray
                            Application.DoEvents()
                        End While
                        arrRepSt = CType(Me.Tag, Byte())
                        Me.Tag = Nothing
                        Start.PostUMSFetchArr.CQ_Append(arrRepSt, arrRepSt.GetLength(0))
                        BtnSubmitAll.Enabled = True
                        btnSubmit.Enabled = True
                        If UpdateFBStatus(lblReplyImage, lblReplyText, arrRepSt) = eFBStatus.eFBStatus_Success Then
                            .Cells(i, CInt(cMainGrid.StatusId)).Text = 0
                            Flag = True
                        End If
                        .Cells(i, CInt(cMainGrid.Status)).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(arrRepSt, 12, 40))
                    Else
                        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                End If
            Next

        End With
        If Flag Then SaveToFile()

    End Sub

    ''' <summary>
    ''' Rewrites today's batch file, keeping only lines whose order id and trade id do not belong
    ''' to an accepted grid row, then hides the accepted rows. The new content goes to tmp.seldarex first and
    ''' is copied over the batch file only after it is complete.
    ''' </summary>
    Public Function SaveToFile()
        Dim fs1 As StreamReader
        Dim fs2 As StreamWriter
        Dim RepLoc As String
        Dim line, Tseriescode As String
        Dim ind As Integer = 0
        Dim Flag As Boolean
        Dim SBCaptureNew As New System.Text.StringBuilder
        ' This path must stay identical to the one in FillGridData, or the rewrite would miss the
        ' file that was loaded.
        RepLoc = PathStr + "\BatchERT_Daily_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
        If System.IO.File.Exists(RepLoc) Then

            fs1 = New StreamReader(RepLoc)
            ' The writer opens with append False, so any earlier tmp.seldarex content is replaced.
            fs2 = New StreamWriter(PathStr + "\tmp.seldarex", False)
            Dim Rec() As String
            line = fs1.ReadLine()
            While Not line Is Nothing
                ' Every line, not only loaded ones, must have at least seven fields for Rec(6) to
                ' exist.
                Rec = line.Split("|")
                Flag = False
                ' Field 6 is the order id and field 5 the trade id, the values FillGridData
                ' stored in OrderId and TradeId. Together they tie a file line to a grid row.
                Tseriescode = Rec(6)
                With MainGrid.Sheets(0)
                    For ind = 0 To .Rows.Count - 1
                        ' The trade id is trimmed on both sides; the order id is compared as is.
                        ' Take the line "101|5|12.5|C1|C2|77|ORD9|B": it matches a grid row whose
                        ' OrderId is "ORD9" and whose TradeId is "77".
                        If Tseriescode = .Cells(ind, CInt(cMainGrid.OrderId)).Text AndAlso Rec(5).Trim = .Cells(ind, CInt(cMainGrid.TradeId)).Text.Trim Then
                            ' Val of an empty cell is 0, so a row with blank StatusId text also
                            ' counts as accepted. Every line matching an accepted trade is
                            ' dropped, duplicates included.
                            If Val(.Cells(ind, CInt(cMainGrid.StatusId)).Text) = 0 Then
                                Flag = True
                                Exit For
                            End If
                        End If
                    Next
                    ' Lines with no accepted matching row are written back unchanged, so pending
                    ' and failed trades stay in the file for the next load.
                    If Flag = False Then
                        line = Replace(line, vbCrLf, "")
                        fs2.WriteLine(line)
                    End If

                End With
                line = fs1.ReadLine()
            End While
            fs1.Close()
            fs2.Close()

            ' The batch file is overwritten only after both streams are closed, so a read failure
            ' leaves it untouched. tmp.seldarex is left in place afterwards.
            My.Computer.FileSystem.CopyFile(PathStr + "\tmp.seldarex", RepLoc, True)


        End If
        ' Runs even when the batch file is missing, so accepted rows are always hidden. They stay
        ' in tmpTable with StatusId 0.
        With MainGrid.Sheets(0)
            For ind = 0 To .RowCount - 1
                If Val(.Cells(ind, CInt(cMainGrid.StatusId)).Text) = 0 Then
                    .Rows(ind).Visible = False
                End If
            Next
        End With
    End Function

#End Region
    ''' <summary>
    ''' Grouping can change the sheet layout, so ConfMainGrid runs again to restore headers, widths
    ''' and cell types.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    ''' <summary>
    ''' Applies the grouping policy chosen in the combo box to the grid through the shared Utility
    ''' routine.
    ''' </summary>
    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the clsCustColor theme to the form's panels, labels, links, buttons and grid skin.
    ''' It always returns True. Load calls it before the grid columns are built.
    ''' </summary>
    Public Function SetColor() As Boolean

        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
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

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        btnSubmit.ForeColor = clsCustColor.ActionButton_ForeColor
        btnSubmit.BackColor = clsCustColor.ActionButton_BackColor
        BtnSubmitAll.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnSubmitAll.BackColor = clsCustColor.ActionButton_BackColor
        btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        btnClose.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function

End Class
