' Shows client collateral figures in a sortable, filterable grid with type-ahead search, grouping,
' printing and export. Load builds tmpTable with three columns and two hard-coded rows, binds it
' to sheet 0 of MainGrid, and only then calls ConfMainGrid to set captions, widths and the number
' cell type. KeyPress keeps the typed prefix in lblSearch and moves the active row to the first
' match in the active column. LeaveCell clears that prefix whenever the column changes, tracked
' through LastCol. Export and print pass tmpTable, a list of column captions or the current
' selection bounds to shared helpers and forms.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.Chart
Imports FarPoint.Win
Imports FarPoint.CalcEngine
Imports FarPoint.Win.Spread.InputMap

Public Class frmQR_ClientwiseMargin

    ''' <summary>
    ''' Values 0, 1 and 2 are the sheet column indexes ConfMainGrid formats, in the same order Load
    ''' adds columns to tmpTable; reordering either side puts captions and the number cell type on
    ''' the wrong column. TotCols equals 3, the column count.
    ''' </summary>
    Enum cMainGrid
        ClientType
        ClientCode
        CollateralUsed
        TotCols
    End Enum

    ''' <summary>
    ''' Bound to sheet 0, queried by the type-ahead search and handed to export. KeyPress indexes
    ''' its Columns by the grid's active column index, so grid and table column order must stay the
    ''' same.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Index of the column the user last moved into; LeaveCell compares against it to decide when
    ''' the search prefix must be reset.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Passed to export as the entry name and placed in the export message text.
    ''' </summary>
    Dim FormName As String = "Clientwise Margin"

    ' Close the Window
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmQR_ClientwiseMargin_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Paired with the setFormPosition call made when the form loads.
        Call Utility.getFormPosition(Me)
    End Sub

    Private Sub frmQR_ClientwiseMargin_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call Utility.setFormPosition(Me)
        SetColor()
        Dim col As New DataColumn
        col = New DataColumn
        col.ColumnName = "ClientType"
        col.DataType = System.Type.GetType("System.String")
        ' A DataTable refuses a string longer than MaxLength with an exception, so client types
        ' are limited to 15 characters and codes to 13.
        col.MaxLength = 15
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 13
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "CollateralUsed"
        ' Because this column is Int32, the strings "1" and "5" assigned below are converted to
        ' integers on assignment; a non-numeric string would throw. Its type also sends KeyPress
        ' down the grid-search path.
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        Dim row As DataRow
        row = tmpTable.NewRow()
        row.Item("ClientType") = "N"
        row.Item("ClientCode") = "C0001"
        row.Item("CollateralUsed") = "1"
        tmpTable.Rows.Add(row)

        row = tmpTable.NewRow()
        row.Item("ClientType") = "O"
        row.Item("ClientCode") = "C0002"
        row.Item("CollateralUsed") = "5"
        tmpTable.Rows.Add(row)
        With MainGrid
            ' ConfMainGrid is called after binding so its captions, widths and cell type apply to
            ' the columns the binding creates.
            .Sheets(0).DataSource = tmpTable
            ' Column -1 turns auto sort on for every column; the next line then sorts ascending on
            ' ClientType, which leaves "N" before "O".
            .Sheets(0).SetColumnAllowAutoSort(-1, True)
            .Sheets(0).AutoSortColumn(0)
        End With

        Call ConfMainGrid()
        LastCol = 0
    End Sub

    ''' <summary>
    ''' Called from Load and again after each grouping toggle, so every setting here must stand up
    ''' to being applied more than once.
    ''' </summary>
    Function ConfMainGrid()

        Dim txtGrid As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim temGrid As New FarPoint.Win.Spread.InputMap
        temGrid = MainGrid.GetInputMap(InputMapMode.WhenFocused)
        ' Mapping Tab and Escape to SpreadActions.None removes the grid's built-in action for
        ' those keys while it has focus.
        temGrid.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        temGrid = MainGrid.GetInputMap(InputMapMode.WhenFocused)
        temGrid.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' Whole numbers only, with entries capped at 999999.
        txtGrid.DecimalPlaces = 0
        txtGrid.MaximumValue = 999999

        With Me.MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.ClientType).Text = "Client Type"
            .ColumnHeader.Cells(0, cMainGrid.ClientType).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientType).Width = 100
            .Columns(cMainGrid.ClientType).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.ClientCode).Text = "Client Code"
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.ClientCode).Width = 110
            .Columns(cMainGrid.ClientCode).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.CollateralUsed).Text = "Collateral Used"
            ' Right-aligned so the caption sits over the numbers below it.
            .ColumnHeader.Cells(0, cMainGrid.CollateralUsed).HorizontalAlignment = CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.CollateralUsed).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CollateralUsed).Width = 120
            .Columns(cMainGrid.CollateralUsed).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CollateralUsed).CellType = txtGrid

        End With
        Utility.SetGridRow(Me.MainGrid, 0)

    End Function

    'For Fast searching
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's own search dialog on the active sheet, separate from the
        ' type-ahead search in KeyPress.
        If e.Control And e.KeyCode = Keys.F Then
            Me.MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
    End Sub
    ''' <summary>
    ''' Type-ahead search. For a String column, DataTable.Select with a LIKE prefix sorted ascending
    ''' finds the smallest value that starts with lblSearch, and an exact grid search in the active
    ''' column then finds its row. Example: in ClientCode, typing "C" matches C0001 and C0002, so
    ''' the row holding C0001 becomes active; typing "9" next matches nothing, the "9" is dropped
    ''' and the row stays.
    ''' </summary>
    Private Sub MainGrid_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim R_idx As Integer
        Dim C_idx As Integer
        ' Takes the column name from the grid's active column index, relying on the grid and
        ' tmpTable having the same column order.
        Dim currColName As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case e.KeyChar
            Case ChrW(Keys.Back)

                ' Backspace on an empty prefix does nothing. Once the last character is removed,
                ' the pattern becomes "*", which matches every row, so the smallest value's row is
                ' selected.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    If tmpTable.Columns(currColName).DataType.Name = "String" Then
                        ' The escaped prefix plus a trailing "*" leaves only that final "*"
                        ' working as a wildcard.
                        Dim dRow() As DataRow = tmpTable.Select(currColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", currColName & " Asc")
                        If dRow.Length > 0 Then
                            MainGrid.Search(0, dRow(0).Item(currColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, R_idx, C_idx)
                            MainGrid.Sheets(0).ActiveRowIndex = R_idx
                        End If
                    Else
                        ' Numeric columns cannot use LIKE in Select, so the grid searches the text
                        ' of the active column with its final flag set. R_idx comes back -1 when
                        ' no cell matches, and the active row is then left alone.
                        Call MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, R_idx, C_idx)
                        If R_idx <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = R_idx
                        End If
                    End If
                End If
            Case Else

                ' Every other character, control characters included, is appended before
                ' searching.
                lblSearch.Text = lblSearch.Text & e.KeyChar

                If tmpTable.Columns(currColName).DataType.Name = "String" Then
                    Dim dRow() As DataRow = tmpTable.Select(currColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' ", currColName & " Asc")
                    If dRow.Length > 0 Then
                        MainGrid.Search(0, dRow(0).Item(currColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, R_idx, C_idx)
                        MainGrid.Sheets(0).ActiveRowIndex = R_idx
                    Else
                        ' No value starts with the extended prefix, so the new character is
                        ' removed again. lblSearch therefore only ever holds a prefix that
                        ' matched, and the active row stays where it was.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        Exit Sub
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, R_idx, C_idx)
                    If R_idx <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = R_idx
                    Else
                        ' Same rollback for numeric columns when the grid search reports -1.
                        lblSearch.Text = Strings.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        Exit Sub
                    End If
                End If

        End Select
    End Sub

    ' Doubles single quotes and wraps LIKE wildcard and bracket characters so they match literally.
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

    ''' <summary>
    ''' The prefix belongs to the column it was typed in, so it is cleared only when the column
    ''' changes; moving to another row in the same column keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link's caption doubles as the on/off state, so the designer's initial caption
        ' decides which branch the first click takes.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            ' Turns auto filter on or off across every column of the active sheet, from 0 to Count
            ' - 1.
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub
    ''' <summary>
    ''' One handler serves the mark item and five export menu items. It builds a table of column
    ''' captions, where the untyped " " column sits beside ColName, and hands the clicked item (as
    ''' sender), that table and tmpTable to Utility.SetExportFlagTrue before showing the frmExport
    ''' default instance modally.
    ''' </summary>
    Private Sub MnuMark_Click(sender As System.Object, e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim frmE As New frmExport
        'Set true to ExportFlag 
        Dim col As New DataColumn
        Dim row As DataRow
        Dim colTable As New DataTable
        col = New DataColumn
        col.ColumnName = " "
        colTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        colTable.Columns.Add(col)

        row = colTable.NewRow()
        row.Item("ColName") = "Client Type"
        colTable.Rows.Add(row)

        row = colTable.NewRow()
        row.Item("ColName") = "Client Code"
        colTable.Rows.Add(row)

        row = colTable.NewRow()
        row.Item("ColName") = "CollateralUsed"
        colTable.Rows.Add(row)

        Call Utility.SetExportFlagTrue(sender, FormName, colTable, tmpTable)
        frmExport.ShowDialog()

    End Sub
    ''' <summary>
    ''' Sets up the frmExport default instance directly for XML: the caption list goes to ExpGrid,
    ''' every caption row gets True in column 0, tmpTable becomes the data, and XMLFlag is the only
    ''' format flag set.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        Dim ColCount As Integer
        Dim frmE As New frmExport
        Dim col As New DataColumn
        Dim row As DataRow
        Dim colTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        col = New DataColumn
        col.ColumnName = " "
        colTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        colTable.Columns.Add(col)

        row = colTable.NewRow()
        row.Item("ColName") = "Client Type"
        colTable.Rows.Add(row)

        row = colTable.NewRow()
        row.Item("ColName") = "Client Code"
        colTable.Rows.Add(row)

        row = colTable.NewRow()
        row.Item("ColName") = "CollateralUsed"
        colTable.Rows.Add(row)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = colTable
            ' ExpGrid has one row per caption, so this sets column 0 of every row, covering all
            ' three columns.
            For ColCount = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(ColCount, 0).Value = True
            Next ColCount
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
    ''' Same setup as the XML export, but with ExcelWithHDFlag as the only format flag set.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(sender As System.Object, e As System.EventArgs)
        Dim ColCount As Integer
        Dim frmE As New frmExport
        Dim col As New DataColumn
        Dim row As DataRow
        Dim colTable As New DataTable
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        col = New DataColumn
        col.ColumnName = " "
        colTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ColName"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        colTable.Columns.Add(col)

        row = colTable.NewRow()
        row.Item("ColName") = "Client Type"
        colTable.Rows.Add(row)

        row = colTable.NewRow()
        row.Item("ColName") = "Client Code"
        colTable.Rows.Add(row)

        row = colTable.NewRow()
        row.Item("ColName") = "Collateral Used"
        colTable.Rows.Add(row)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = colTable
            For ColCount = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(ColCount, 0).Value = True
            Next ColCount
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
    ''' Copies the selection's anchor and lead cells into the start and end fields of Module1.pi,
    ''' then builds the report header and starts printing this form.
    ''' </summary>
    Private Sub BtnPrint_Click(sender As System.Object, e As System.EventArgs) Handles BtnPrint.Click
        With Module1.pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The slash codes are Spread print-header codes that set Arial 9 bold, left- and
            ' right-aligned sections, the page number and a new line. The title shows MemberCd and
            ' TraderCd with the current date as dd-MM-yyyy followed by the time of day.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lClientwise Margin Report For ( " & MemberCd & " - " & TraderCd & " ) " & "To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' A disposed instance cannot be reused, so a new printopts is created before it is handed
        ' this form.
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub
    Private Sub llGrouping_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Call Utility.SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ' Re-applies the captions, widths and number cell type after the grouping change.
        Call ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        Call Utility.ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Applies the clsCustColor palette to the panels, labels, links, buttons and grid skin. Load
    ''' calls it before binding the data, and it always returns True.
    ''' </summary>
    Function SetColor() As Boolean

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
        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function
End Class
