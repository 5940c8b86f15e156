''' <summary>
''' Shows underlying figures (VaR, volatility, value and IM percentages) copied from the shared
''' AssetViewArr array into tmpTable, which is bound to the first sheet of MainGrid. Load builds
''' tmpTable's columns in the same order as cMainGrid and the grid's column indexes, binds the
''' table, formats the columns with ConfMainGrid and then fills rows with FillMainGrid; Refresh
''' repeats only the fill. Typing in the grid runs a type-ahead search whose text is kept in
''' lblSearch and cleared by LeaveCell when the column changes. The export menu items hand frmExport
''' a list of the nine column captions together with tmpTable itself.
''' </summary>
Public Class frmAssetView

    ''' <summary>
    ''' Declared WithEvents so that its UMSArrived event reaches BCastRouteObj_UMSArrived below.
    ''' </summary>
    Public WithEvents BCastRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing table for MainGrid's first sheet. Its column order must match the grid column
    ''' indexes used in ConfMainGrid, the export caption lists and the KeyPress lookup by
    ''' ActiveColumnIndex.
    ''' </summary>
    Dim tmpTable As DataTable = New DataTable
    ''' <summary>
    ''' Column the user was last in. MainGrid_LeaveCell compares against it to decide when to reset
    ''' the typed search text.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Passed to the export form as the entry name and used in its caption text.
    ''' </summary>
    Dim FormName As String = "Underlying View"
    Dim tmpChange As Boolean
    Dim ExitFlag As Boolean

    ''' <summary>
    ''' Values 0 to 8 match the position of each column in tmpTable and MainGrid, and TotCols equals
    ''' the column count, 9.
    ''' </summary>
    Public Enum cMainGrid
        AssetViewCode
        VaRHighPer
        VaRLowPer
        CurrentVaRPer
        DailyVolPer
        AnnualVolPer
        CurrentAssetValue
        ORIMPerc
        AppliedIMPerc
        TotCols
    End Enum

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Pairs with setFormPosition in Load, handing the form to getFormPosition as it closes.
    ''' </summary>
    Private Sub frmAssetView_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Order matters here. Columns are added to tmpTable before it is bound, and ConfMainGrid runs
    ''' after binding because it formats grid columns by index, which only exist once the DataSource
    ''' supplies them. FillMainGrid then adds the rows. The success status is shown whatever
    ''' FillMainGrid loaded, including no rows at all.
    ''' </summary>
    Private Sub frmAssetView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dCol As DataColumn
        setFormPosition(Me)
        SetColor()

        dCol = New DataColumn
        dCol = New DataColumn
        ' Text key column; MaxLength 15 limits codes to 15 characters. It is the only String-typed
        ' column, so it is the only one KeyPress searches with a LIKE prefix filter.
        dCol.ColumnName = "AssetViewCode"
        dCol.DataType = System.Type.GetType("System.String")
        dCol.MaxLength = 15
        tmpTable.Columns.Add(dCol)

        'Create a column for High Var % of Asset View.
        dCol = New DataColumn
        dCol.ColumnName = "VaRHighPer"
        ' Every column after the code is Decimal, so KeyPress searches those with the grid's own
        ' text search instead of a LIKE filter.
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Low Var % of Asset View.
        dCol = New DataColumn
        dCol.ColumnName = "VaRLowPer"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Current Var % of Asset View.
        dCol = New DataColumn
        dCol.ColumnName = "CurrentVaRPer"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Daily Volatility in %.
        dCol = New DataColumn
        dCol.ColumnName = "DailyVolPer"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Annual Volatility in %.
        dCol = New DataColumn
        dCol.ColumnName = "AnnualVolPer"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Current Asset Value.
        dCol = New DataColumn
        dCol.ColumnName = "CurrentAssetValue"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Overriding IM Percentage
        dCol = New DataColumn
        dCol.ColumnName = "ORIMPerc"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        'Create a column for Applied IM Percentage.
        dCol = New DataColumn
        dCol.ColumnName = "AppliedIMPerc"
        dCol.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(dCol)

        ' Binding creates the grid columns from tmpTable's columns in the same order.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ' Sorts the rows by the code column when the form opens.
        MainGrid.Sheets(0).AutoSortColumn(0)
        ConfMainGrid()
        FillMainGrid()
        ' Search tracking starts at column 0, so the first LeaveCell into another column clears
        ' lblSearch.
        LastCol = 0

        UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Success, "Get Underlying View Query Successfuly !")

    End Sub

    ''' <summary>
    ''' Sets header text, alignment, width and number format for each of the nine grid columns by
    ''' index, so it must run after tmpTable is bound. llGrouping calls it again after grouping is
    ''' toggled.
    ''' </summary>
    Function ConfMainGrid()
        '   	FarPoint.Win.Spread.CellType.NumberCellType
        '       Data types for spreadsheets that format as locale-specific decimal or integer numbers
        Dim tP7 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP3 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP4 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP5 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP6 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP9 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP10 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tP11 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim tInputMap5 As New FarPoint.Win.Spread.InputMap

        ' Escape is mapped to no action while focus is inside the grid, so the key does nothing
        ' there.
        tInputMap5 = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        tInputMap5.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' The percentage columns (1 to 5) show two decimals up to 999.
        tP7.DecimalPlaces = 2
        tP7.MaximumValue = 999

        tP3.DecimalPlaces = 2
        tP3.MaximumValue = 999

        tP4.DecimalPlaces = 2
        tP4.MaximumValue = 999

        tP5.DecimalPlaces = 2
        tP5.MaximumValue = 999

        tP6.DecimalPlaces = 2
        tP6.MaximumValue = 999

        ' Columns 6 to 8 allow up to 999999999999.99 with two decimals, instead of the 999 cap on
        ' the percentage columns.
        tP9.DecimalPlaces = 2
        tP9.MaximumValue = 999999999999.99

        tP10.DecimalPlaces = 2
        tP10.MaximumValue = 999999999999.99

        tP11.DecimalPlaces = 2
        tP11.MaximumValue = 999999999999.99

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = "Underlying Code"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 100
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center


            .ColumnHeader.Cells(0, 1).Text = "VaR High %"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 100
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).CellType = tP7

            .ColumnHeader.Cells(0, 2).Text = "VaR Low %"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).Width = 100
            .Columns(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(2).CellType = tP3

            .ColumnHeader.Cells(0, 3).Text = "Current VaR %"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).Width = 100
            .Columns(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(3).CellType = tP4

            .ColumnHeader.Cells(0, 4).Text = "Daily Vol %"
            .ColumnHeader.Cells(0, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).Width = 100
            .Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(4).CellType = tP5

            .ColumnHeader.Cells(0, 5).Text = "Annual Vol %"
            .ColumnHeader.Cells(0, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).Width = 100
            .Columns(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(5).CellType = tP6

            .ColumnHeader.Cells(0, 6).Text = "Current Underlying Value"
            .ColumnHeader.Cells(0, 6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(6).Width = 100
            .Columns(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(6).CellType = tP9

            .ColumnHeader.Cells(0, 7).Text = "Overriding IM%"
            .ColumnHeader.Cells(0, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' Width 0 hides the Overriding IM% column, and column 8 is hidden the same way.
            ' FillMainGrid sets both back to 0 after every fill.
            .Columns(7).Width = 0
            .Columns(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(7).CellType = tP10

            .ColumnHeader.Cells(0, 8).Text = "Applied IM%"
            .ColumnHeader.Cells(0, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, 8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(8).Width = 0
            .Columns(8).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(8).CellType = tP11

        End With
        SetGridRow(MainGrid, 0)

    End Function

    ''' <summary>
    ''' Ctrl+F opens the Spread search dialog over the active sheet, separately from the type-ahead
    ''' search in KeyPress.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search over the active column. Each typed character is appended to lblSearch, and
    ''' it is removed again if nothing matches, so lblSearch keeps the longest typed text that found
    ''' a row. Example: with codes ABC and ABD, typing A, B, X leaves lblSearch at AB and the active
    ''' row on ABC.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim CurrentRow As Integer
        Dim CurrentCol As Integer
        Dim dr As DataRow()
        Dim ColName As String
        ' Looks up the column by the grid's active column index, which relies on tmpTable and the
        ' grid sharing the same column order.
        ColName = tmpTable.Columns.Item(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Select Case e.KeyChar
            ' Backspace drops the last typed character and searches again with the shorter text;
            ' if lblSearch is already empty it does nothing. If the text becomes empty on the
            ' String column, LIKE '*' matches every row and the first code in ascending order
            ' becomes active.
            Case Chr(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then
                        ' For the String column, DataTable.Select finds rows whose value starts
                        ' with the typed text, sorted ascending. The first row's full value is
                        ' then located in the grid's active column, searching from row 0 to the
                        ' last row.
                        dr = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")
                        If dr.Length > 0 Then
                            MainGrid.Search(0, dr(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, CurrentRow, CurrentCol)
                            MainGrid.Sheets(0).ActiveRowIndex = CurrentRow
                        End If
                    Else
                        ' Decimal columns are searched in the grid directly with the typed text.
                        ' CurrentRow comes back -1 when nothing is found, and the active row is
                        ' then left as it was.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, CurrentRow, CurrentCol)
                        If CurrentRow <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = CurrentRow
                        End If
                    End If
                End If
            Case Else 'all other keys will search
                lblSearch.Text = lblSearch.Text & e.KeyChar
                If tmpTable.Columns(ColName).DataType.Name = "String" Then
                    dr = tmpTable.Select(ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", ColName & " Asc")
                    If dr.Length > 0 Then
                        MainGrid.Search(0, dr(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, CurrentRow, CurrentCol)
                        MainGrid.Sheets(0).ActiveRowIndex = CurrentRow
                    Else
                        ' No row starts with the new text, so the character just added is removed.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, CurrentRow, CurrentCol)
                    If CurrentRow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = CurrentRow
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a DataTable LIKE pattern. Brackets and wildcard characters
    ''' are wrapped in brackets, and a single quote is doubled so it cannot end the quoted string.
    ''' Example: A*B's becomes A[*]B''s.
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
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Clears the typed search text only when the new cell is in a different column, so moving
    ''' between rows keeps the prefix.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link's own caption holds the filter state. The caption Apply Filter turns auto-filter on
    ''' for every column of the active sheet and switches the caption; any other caption turns
    ''' auto-filter off.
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
    ''' One handler serves the mark menu and all five export menu items, and sender is passed
    ''' through to SetExportFlagTrue. tmpGrdTable lists the nine column captions in tmpTable's
    ''' column order, with an untyped first column named by a single space. It is passed along with
    ''' tmpTable and FormName before the export form's default instance is shown modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim expFORM As New frmExport
        Dim dCol As New DataColumn
        Dim dRow As DataRow
        Dim tmpGrdTable As New DataTable


        dCol = New DataColumn
        dCol.ColumnName = " "
        tmpGrdTable.Columns.Add(dCol)
        'Creating the second Column.
        dCol = New DataColumn
        dCol.ColumnName = "ColName"
        dCol.DataType = System.Type.GetType("System.String")
        dCol.MaxLength = 50
        tmpGrdTable.Columns.Add(dCol)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Underlying Code"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "VaR High %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "VaR Low %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Current VaR %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Daily Vol %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Annual Vol %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Current Underlying Value"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Overriding IM%"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Applied IM%"
        tmpGrdTable.Rows.Add(dRow)
        SetExportFlagTrue(sender, FormName, tmpGrdTable, tmpTable)
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Fills the export form's default instance directly for XML output. The caption list feeds
    ''' ExpGrid, tmpTable feeds both NewExpGrid and tmpPassTbl, and XMLFlag is the only format flag
    ''' set True.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim expFORM As New frmExport
        Dim dCol As New DataColumn
        Dim dRow As DataRow
        Dim tmpGrdTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        dCol = New DataColumn
        dCol.ColumnName = " "
        tmpGrdTable.Columns.Add(dCol)
        'Creating the second Column.
        dCol = New DataColumn
        dCol.ColumnName = "ColName"
        dCol.DataType = System.Type.GetType("System.String")
        dCol.MaxLength = 50
        tmpGrdTable.Columns.Add(dCol)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Underlying Code"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "VaR High %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "VaR Low %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Current VaR %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Daily Vol %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Annual Vol %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Current Underlying Value"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Overriding IM%"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Applied IM%"
        tmpGrdTable.Rows.Add(dRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpGrdTable
            Dim i As Integer
            ' Sets the first cell of every caption row to True, so each of the nine columns starts
            ' marked.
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
    ''' Works like the XML handler, but ExcelWithHDFlag is the only format flag set True and the
    ''' caption text differs.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim expFORM As New frmExport
        Dim dCol As New DataColumn
        Dim dRow As DataRow
        Dim tmpGrdTable As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
        dCol = New DataColumn
        dCol.ColumnName = " "
        tmpGrdTable.Columns.Add(dCol)
        'Creating the second Column.
        dCol = New DataColumn
        dCol.ColumnName = "ColName"
        dCol.DataType = System.Type.GetType("System.String")
        dCol.MaxLength = 50
        tmpGrdTable.Columns.Add(dCol)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Underlying Code"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "VaR High %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "VaR Low %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Current VaR %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Daily Vol %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Annual Vol %"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Current Underlying Value"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Overriding IM%"
        tmpGrdTable.Rows.Add(dRow)
        dRow = tmpGrdTable.NewRow()
        dRow("ColName") = "Applied IM%"
        tmpGrdTable.Rows.Add(dRow)
        With frmExport
            .ExpGrid.Sheets(0).DataSource = tmpGrdTable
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
    ''' Reloads rows from AssetViewArr without rebuilding the columns or reformatting the grid.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        FillMainGrid()
    End Sub

    ''' <summary>
    ''' Copies AssetViewArr into tmpTable, dividing every numeric field by 100. Clear removes the
    ''' rows but keeps the columns and the grid binding.
    ''' </summary>
    Private Sub FillMainGrid()

        tmpTable.Clear()
        Dim i As Integer
        Dim dRow As DataRow
        Dim totaarrcount As Integer

        ' If AssetViewArr has not been allocated, GetLength throws NullReferenceException and the
        ' count falls to 0, which leaves the table empty.
        Try
            totaarrcount = AssetViewArr.GetLength(0)
        Catch ex As NullReferenceException
            totaarrcount = 0
        End Try

        ' The loop starts at index 1, so element 0 of AssetViewArr is never shown, and a count of
        ' 0 or 1 adds no rows.
        For i = 1 To totaarrcount - 1
            dRow = tmpTable.NewRow
            dRow("AssetViewCode") = AssetViewArr(i).AssetCode
            ' Stored values are scaled by 100. For example, a DayHighVaRPerc of 1250 becomes 12.5
            ' and shows as 12.50 with the two-decimal cell type.
            dRow("VaRHighPer") = AssetViewArr(i).DayHighVaRPerc / 100
            dRow("VaRLowPer") = AssetViewArr(i).DayLowVaRPerc / 100
            dRow("CurrentVaRPer") = AssetViewArr(i).CurrVaRPerc / 100
            dRow("DailyVolPer") = AssetViewArr(i).DayVol / 100
            dRow("AnnualVolPer") = AssetViewArr(i).AnnVol / 100
            dRow("CurrentAssetValue") = AssetViewArr(i).AssetValue / 100
            dRow("ORIMPerc") = AssetViewArr(i).ORIMPerc / 100
            dRow("AppliedIMPerc") = AssetViewArr(i).AppliedIMPerc / 100
            tmpTable.Rows.Add(dRow)

        Next
        ' Hides the two IM columns again and restores the width of column 6 after each fill.
        MainGrid.Sheets(0).Columns(7).Width = 0
        MainGrid.Sheets(0).Columns(8).Width = 0
        MainGrid.Sheets(0).Columns(6).Width = 100

    End Sub

    Private Sub BCastRouteObj_UMSArrived(ByVal UMSType As Integer) Handles BCastRouteObj.UMSArrived
        Select Case UMSType
            Case Init.UMSMessages.BCastMsgAssetMaint


        End Select

    End Sub

    ''' <summary>
    ''' Regroups through SetGrouping, then reruns ConfMainGrid so the headers, widths and number
    ''' formats are set again on the grid.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked

        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()

    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged

        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)

    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme from clsCustColor to the panels, labels, links, buttons and
    ''' grid skin. It always returns True, and Load calls it before the grid is built.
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
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor
        clsCustColor.SetGridSkin(MainGrid)
        Return True

    End Function

End Class
