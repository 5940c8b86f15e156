' Shows the institutional client master as a read-only, sortable grid and lets the user search it,
' filter it, group it, print a selection and export it. At load, SetColor themes the controls, an
' in-memory DataTable is built and bound to the first sheet of MainGrid, ConfMainGrid lays out
' headers and locks the columns, and FillGridData copies the global InstClientArr into the table.
' The same table serves as the grid's data and as the data handed to the export form. The
' type-ahead search keeps its typed prefix in lblSearch and uses LastCol to clear that prefix
' whenever the active column changes.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Public Class frmQR_InstMaster

    ''' <summary>
    ''' Grid column positions, which must match the order in which the Load handler adds columns to
    ''' tmpTable, because ConfMainGrid addresses sheet columns by these values and MainGrid_KeyPress
    ''' maps the active column index straight to a tmpTable column; TotCols equals the number of
    ''' data columns (5).
    ''' </summary>
    Enum cMainGrid
        InstCode
        InstType
        InstName
        CMCode
        CMName
        TotCols
    End Enum
    ''' <summary>
    ''' Bound as the grid's data source at load, refilled by FillGridData, and passed whole to the
    ''' export form.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column index the type-ahead prefix belongs to; MainGrid_LeaveCell compares against it to
    ''' decide when to clear lblSearch.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Institutional Client Master"
    Dim tmpChange As Boolean

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmQR_InstMaster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '*** SAVES THE CURRENT FORMPOSITION BEFORE CLOSING OF FORM
        Call getFormPosition(Me)
    End Sub

    Private Sub frmQR_InstMaster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '*** RESETS THE FORM IF IT HAS LOST FOCUS OUTSIDE THE FORM
        Call setFormPosition(Me)

        '***SET COLOR
        SetColor()

        '*** CREATE TABLE
        Dim Adddtl As New DataColumn

        ' Columns are added in the same order as cMainGrid (InstCode = 0 … CMName = 4), so the
        ' grid's bound columns line up with the enum.
        Adddtl = New DataColumn
        Adddtl.ColumnName = "InstCode"
        Adddtl.DataType = System.Type.GetType("System.String")
        ' A DataColumn rejects a string longer than MaxLength, so FillGridData cuts each value to
        ' exactly these lengths before adding the row.
        Adddtl.MaxLength = 12
        tmpTable.Columns.Add(Adddtl)

        Adddtl = New DataColumn
        Adddtl.ColumnName = "InstType"
        Adddtl.DataType = System.Type.GetType("System.String")
        Adddtl.MaxLength = 3
        tmpTable.Columns.Add(Adddtl)

        Adddtl = New DataColumn
        Adddtl.ColumnName = "InstName"
        Adddtl.DataType = System.Type.GetType("System.String")
        Adddtl.MaxLength = 25
        tmpTable.Columns.Add(Adddtl)

        Adddtl = New DataColumn
        Adddtl.ColumnName = "CMCode"
        Adddtl.DataType = System.Type.GetType("System.String")
        Adddtl.MaxLength = 10
        tmpTable.Columns.Add(Adddtl)

        Adddtl = New DataColumn
        Adddtl.ColumnName = "CMName"
        Adddtl.DataType = System.Type.GetType("System.String")
        Adddtl.MaxLength = 25
        tmpTable.Columns.Add(Adddtl)

        ' The table is bound before any rows exist, so rows added later by FillGridData show up in
        ' the grid through the binding.
        MainGrid.Sheets(0).DataSource = tmpTable
        ' -1 enables header-click sorting on every column, then the grid starts sorted on the
        ' Institution Code column.
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)


        ' Layout runs once here and again at the end of FillGridData, so headers, widths and locks
        ' are in place after the rows arrive; LastCol starts at the first column, where the active
        ' cell begins.
        ConfMainGrid()
        LastCol = 0

        FillGridData()
        Dim tmdRow As DataRow
    End Sub

    Private Sub FillGridData()
        Dim iRow As Integer
        Dim Adddtl As New DataColumn

        tmpTable.Rows.Clear()
        Dim tmpDataRows As DataRow

        ' Copies elements 1 to UBound - 2; for example, with an upper bound of 10, elements 1
        ' through 8 are shown and elements 0, 9 and 10 are not, and with an upper bound below 3
        ' the loop never runs and the grid stays empty.
        For iRow = 1 To UBound(InstClientArr) - 2
            tmpDataRows = tmpTable.NewRow
            ' Each field is cut with Left to the MaxLength of its column (12, 3, 25, 10, 25) so
            ' Rows.Add cannot fail on an over-long value.
            tmpDataRows("InstCode") = Microsoft.VisualBasic.Left(InstClientArr(iRow).ClientCode, 12)
            tmpDataRows("InstType") = Microsoft.VisualBasic.Left(InstClientArr(iRow).ClientType, 3)
            tmpDataRows("InstName") = Microsoft.VisualBasic.Left(InstClientArr(iRow).ClientName, 25)
            tmpDataRows("CMCode") = Microsoft.VisualBasic.Left(InstClientArr(iRow).ClrMemberCd, 10)
            tmpDataRows("CMName") = Microsoft.VisualBasic.Left(InstClientArr(iRow).ClrMemberName, 25)
            tmpTable.Rows.Add(tmpDataRows)
        Next
        ConfMainGrid()

        Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Institutional Client Master Query Successfuly !")
    End Sub

    Function ConfMainGrid()
        Dim imRow As New InputMap

        ' Both keys are mapped to no action in the input map used while the grid holds focus, so
        ' Tab and Escape do nothing inside the grid.
        imRow = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imRow.Put(New Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        imRow = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        imRow.Put(New Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        '***************************************************************
        With MainGrid.Sheets(0)

            ' One header row holds the captions; each column gets its caption, left/centre
            ' alignment and a fixed pixel width.
            .ColumnHeader.RowCount = 1
            '************************************************
            .ColumnHeader.Cells(0, cMainGrid.InstCode).Text = "Institution Code"
            .ColumnHeader.Cells(0, cMainGrid.InstCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.InstCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.InstCode).Width = 120
            .Columns(cMainGrid.InstCode).VerticalAlignment = CellVerticalAlignment.Center
            '************************************************
            .ColumnHeader.Cells(0, cMainGrid.InstType).Text = "Institution Type"
            .ColumnHeader.Cells(0, cMainGrid.InstType).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.InstType).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.InstType).Width = 120
            .Columns(cMainGrid.InstType).VerticalAlignment = CellVerticalAlignment.Center
            '************************************************
            .ColumnHeader.Cells(0, cMainGrid.InstName).Text = "Institution Name"
            .ColumnHeader.Cells(0, cMainGrid.InstName).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.InstName).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.InstName).Width = 170
            .Columns(cMainGrid.InstName).VerticalAlignment = CellVerticalAlignment.Center
            '************************************************
            .ColumnHeader.Cells(0, cMainGrid.CMCode).Text = "CM Code"
            .ColumnHeader.Cells(0, cMainGrid.CMCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CMCode).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CMCode).Width = 80
            .Columns(cMainGrid.CMCode).VerticalAlignment = CellVerticalAlignment.Center
            '************************************************
            .ColumnHeader.Cells(0, cMainGrid.CMName).Text = "CM Name"
            .ColumnHeader.Cells(0, cMainGrid.CMName).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.CMName).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(cMainGrid.CMName).Width = 170
            .Columns(cMainGrid.CMName).VerticalAlignment = CellVerticalAlignment.Center
        End With
        ''************************************************

        SetGridRow(MainGrid, 0)

        With MainGrid.Sheets(0)

            ' Every data column is locked, so the grid is view-only and cells cannot be edited.
            .Columns(cMainGrid.InstCode).Locked = True
            .Columns(cMainGrid.InstType).Locked = True
            .Columns(cMainGrid.InstName).Locked = True
            .Columns(cMainGrid.CMCode).Locked = True
            .Columns(cMainGrid.CMName).Locked = True

        End With
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens Spread's built-in search dialog on the active sheet; plain typing is
        ' handled by the KeyPress type-ahead below.
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim irow As Integer
        Dim icol As Integer
        Dim tmpData() As DataRow
        Dim ColName As String
        ' The active column index is used directly as a tmpTable column index, which relies on the
        ' cMainGrid and table column orders matching.
        ColName = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        ' Backspace shortens the prefix; any other character extends it. In both cases the grid
        ' jumps to the first row whose value in the active column starts with the prefix.
        Select Case AscW(e.KeyChar)
            Case Keys.Back
                'Remove Last Character
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then
                        ' For string columns the prefix is matched with LIKE 'prefix*' and sorted
                        ' ascending, so tmpData(0) is the smallest matching value; after Backspace
                        ' down to an empty prefix, LIKE '*' matches every row and the jump goes to
                        ' the smallest value in the column.
                        tmpData = tmpTable.Select(ColName & " LIKE '" & EscapeFilterText(lblSearch.Text) & "*' ", ColName & " Asc")
                        If tmpData.Length > 0 Then
                            ' Finds that exact value in the grid, limited to the active column
                            ' from row 0 to the last row, and returns its grid row in irow, which
                            ' becomes the active row.
                            MainGrid.Search(0, tmpData(0).Item(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, irow, icol)
                            MainGrid.Sheets(0).ActiveRowIndex = irow
                        End If
                    Else
                        ' For a column of any other type, the typed text itself is searched in the
                        ' grid without the exact-match flag, and the row moves only when a match
                        ' is found (irow is not -1).
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, irow, icol)
                        If irow <> -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = irow
                        End If
                    End If
                End If
            Case Else
                ' The new character is appended first, then dropped again if nothing matches, so
                ' lblSearch only ever holds a prefix that some row starts with.
                lblSearch.Text += CStr(e.KeyChar)
                If tmpTable.Columns(ColName).DataType.Name = "String" Then
                    tmpData = tmpTable.Select(ColName & " LIKE '" & EscapeFilterText(lblSearch.Text) & "*' ", ColName & " Asc")
                    If tmpData.Length > 0 Then
                        MainGrid.Search(0, tmpData(0).Item(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, irow, icol)
                        MainGrid.Sheets(0).ActiveRowIndex = irow
                    Else
                        ' Example: names "ABC LTD" and "ABD CORP", the user types A, B, X. "ABX"
                        ' selects nothing, so the label goes back to "AB" and the active row stays
                        ' on "ABC LTD".
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    ' Same fallback as in the Backspace branch; here a failed match also removes
                    ' the character just typed.
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, irow, icol)
                    If irow <> -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = irow
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    '*** Makes typed text safe to use inside a LIKE filter expression
    Private Function EscapeFilterText(ByVal Value As String) As String
        Dim sb As New System.Text.StringBuilder
        ' Brackets and the * and % wildcards are wrapped in [ ] so they match as literal
        ' characters, and a single quote is doubled so it cannot end the quoted filter string. For
        ' example, O'Neil* becomes O''Neil[*].
        For Each ch As Char In Value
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

    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        ' The prefix is tied to one column, so moving to another column starts a fresh search;
        ' moving between rows in the same column keeps it.
        If Not LastCol = e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text doubles as the on/off state: it toggles Spread's auto-filter drop-downs on
        ' every column of the active sheet.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by the mark and all export menu items; the clicked item arrives as sender and goes to
    ''' SetExportFlagTrue together with the form name, the list of column captions and the grid's
    ''' data table, and the export dialog is then shown.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click
        Dim frm As New frmExport
        Dim AddColm As New DataColumn
        Dim tmpCol As DataRow
        Dim tmpTbl As New DataTable

        '*** EXPORT TO EXCEL

        AddColm = New DataColumn
        ' Caption list for the export dialog: a blank-named first column, then one row per grid
        ' column, in grid order, with its header text.
        AddColm.ColumnName = " "
        tmpTbl.Columns.Add(AddColm)

        AddColm = New DataColumn
        AddColm.ColumnName = "ColName"
        AddColm.DataType = System.Type.GetType("System.String")
        AddColm.MaxLength = 50
        tmpTbl.Columns.Add(AddColm)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Code"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Type"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Name"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "CM Code"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "CM Name"
        tmpTbl.Rows.Add(tmpCol)

        SetExportFlagTrue(sender, FormName, tmpTbl, tmpTable)

        ' The default form instance frmExport is what is shown, not the local frm, so it must be
        ' the same instance that SetExportFlagTrue prepared.
        frmExport.ShowDialog()
    End Sub

    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmExport
        Dim AddColm As New DataColumn
        Dim tmpCol As DataRow
        Dim tmpTbl As New DataTable

        ' Prepares the default frmExport instance for XML export: the caption list goes to
        ' ExpGrid, the form's data goes to NewExpGrid and tmpPassTbl, and only XMLFlag is set
        ' before the dialog is shown.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        AddColm = New DataColumn
        AddColm.ColumnName = " "
        tmpTbl.Columns.Add(AddColm)

        AddColm = New DataColumn
        AddColm.ColumnName = "ColName"
        AddColm.DataType = System.Type.GetType("System.String")
        AddColm.MaxLength = 50
        tmpTbl.Columns.Add(AddColm)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Code"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Type"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Name"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "CM Code"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "CM Name"
        tmpTbl.Rows.Add(tmpCol)

        Dim frmEXP As frmExport = frmExport
        Dim RowCnt As Integer
        frmEXP.ExpGrid.Sheets(0).DataSource = tmpTbl
        For RowCnt = 0 To frmEXP.ExpGrid.Sheets(0).Rows.Count - 1
            ' Sets the first cell of every caption row to True, so every column starts out
            ' selected for export.
            frmEXP.ExpGrid.Sheets(0).Cells(RowCnt, 0).Value = True
        Next

        frmEXP.PassEntryName = FormName
        frmEXP.NewExpGrid.Sheets(0).DataSource = tmpTable

        ' The format flags are set so that only one of them is True, which picks XML here.
        frmEXP.ExcelFlag = False
        frmEXP.ExcelWithHDFlag = False
        frmEXP.XMLFlag = True

        frmEXP.tmpPassTbl = tmpTable
        ' Setting the local variable to Nothing only drops this reference; the settings stay on
        ' the default instance that ShowDialog then opens.
        frmEXP = Nothing

        frmExport.ShowDialog()
    End Sub
    '*****

    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New frmExport
        Dim AddColm As New DataColumn
        Dim tmpCol As DataRow
        Dim tmpTbl As New DataTable

        '*** EXPORT TO EXCEL
        frmExport.lblExpDet.Text = ""
        ' Same preparation as the XML handler, except for the message text and the flag that is
        ' set, which here is ExcelWithHDFlag.
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        AddColm = New DataColumn
        AddColm.ColumnName = " "
        tmpTbl.Columns.Add(AddColm)

        AddColm = New DataColumn
        AddColm.ColumnName = "ColName"
        AddColm.DataType = System.Type.GetType("System.String")
        AddColm.MaxLength = 50
        tmpTbl.Columns.Add(AddColm)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Code"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Type"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "Institution Name"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "CM Code"
        tmpTbl.Rows.Add(tmpCol)

        tmpCol = tmpTbl.NewRow
        tmpCol.Item("ColName") = "CM Name"
        tmpTbl.Rows.Add(tmpCol)

        Dim frmEXP As frmExport = frmExport
        Dim RowCnt As Integer
        frmEXP.ExpGrid.Sheets(0).DataSource = tmpTbl
        For RowCnt = 0 To frmEXP.ExpGrid.Sheets(0).Rows.Count - 1
            frmEXP.ExpGrid.Sheets(0).Cells(RowCnt, 0).Value = True
        Next

        frmEXP.PassEntryName = FormName
        frmEXP.NewExpGrid.Sheets(0).DataSource = tmpTable

        frmEXP.ExcelFlag = False
        frmEXP.XMLFlag = False
        frmEXP.ExcelWithHDFlag = True

        frmEXP.tmpPassTbl = tmpTable
        frmEXP = Nothing

        frmExport.ShowDialog()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            ' Prints only the current selection: anchor and lead give the start and end row and
            ' column, in the order the user selected them.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' Header text in Spread print-header codes for font, size and style, containing the
            ' member and trader codes plus the current date (dd-MM-yyyy) and time.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lInstitutional Details For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr

        End With
        '***Display Print Option Form
        If printopts.IsDisposed() Then printopts = New printopts()
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' After grouping is switched on or off, the column captions, widths and locks are applied
        ' again to the sheet.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub


    ''' <summary>
    ''' Applies the colours from clsCustColor to the panels, labels, links, buttons, reply bar and
    ''' grid; it runs at load before the table is built.
    ''' </summary>
    Function SetColor() As Boolean
        'Primary Header Color
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor

        'Link color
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
        'Action Header Color
        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        'Action Buttons Color
        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor


        'Reply Bar Color
        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        'Spread Color
        clsCustColor.SetGridSkin(MainGrid)

        ' Always returns True; the Load handler does not use the result.
        Return True
    End Function

End Class
