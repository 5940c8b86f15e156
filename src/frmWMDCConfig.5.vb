' Sets up the FarPoint Spread grids and pickers on the configuration form, handles its colour and
' font buttons, exports the ticked series rows, and fills the two column-choice combo boxes. The
' colour buttons keep each choice in the BackColor of a matching label, and the font button keeps
' its choice in TmpFont. ConfColorGrid builds a fixed layout with rows driven by MWDCColArr.
' ColorGrid_ButtonClicked depends on that exact column order: a button column followed by its
' Sample column in each condition group. tmpSeriesExportGrid reads the checkbox column that
' ConfSeriesGrid creates, and it picks the export format from ExcelFlag, ExcelWithHDFlag and
' XMLFlag.
#Region "Imports Directives"
Imports System.Configuration
Imports System.Drawing
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

#End Region

Partial Public Class frmWMDCConfig
    Inherits System.Windows.Forms.Form

#Region " Public Variables "

#End Region

#Region " Methods..  "

#Region " Configure Grids "

    ''' <summary>
    ''' Lays out SeriesGrid as four columns: a tick box, Contract Code, Contract Id and Contract
    ''' Name. It is declared as a Function with no return statement, so callers get Nothing back.
    ''' The tick box in column 0 is what tmpSeriesExportGrid reads to decide which rows to keep.
    ''' </summary>
    Public Function ConfSeriesGrid()
        Dim cbt As CheckBoxCellType = New CheckBoxCellType()

        With Me.SeriesGrid.Sheets(0)
            ' Only one header row is used, so every header cell below is addressed with row index
            ' 0.
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Contract Code"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 200
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 2).Text = "Contract Id"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 70
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 3).Text = "Contract Name"
            .ColumnHeader.Cells(0, 3).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 300
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center
        End With

        ' Called after the headers and widths are set and before the block below, so the lock and
        ' cell-type settings made below replace anything this call sets on those columns.
        Utility.SetGridRow(Me.SeriesGrid, 0)

        With Me.SeriesGrid.Sheets(0)
            ' Column 0 is unlocked so the user can tick rows. Column 3 is locked, so the contract
            ' name can be seen but not edited.
            .Columns(0).Locked = False
            .Columns(0).CellType = cbt

            .Columns(3).Locked = True

            ' A column index of -1 turns auto-sort on for every column at once.
            .SetColumnAllowAutoSort(-1, True)
        End With
    End Function

    ''' <summary>
    ''' Same build order as ConfSeriesGrid, but with only two columns, a tick box and Contract Name.
    ''' The name column is locked and the tick column is editable.
    ''' </summary>
    Public Function ConfNewSeriesGrid()
        Dim cbt As CheckBoxCellType = New CheckBoxCellType()

        With Me.NewSeriesGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Contract Name"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 300
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

        End With

        Utility.SetGridRow(Me.NewSeriesGrid, 0)

        With Me.NewSeriesGrid.Sheets(0)
            .Columns(0).Locked = False
            .Columns(0).CellType = cbt

            .Columns(1).Locked = True
        End With
    End Function
#End Region

    ''' <summary>
    ''' Every colour button here follows one pattern. The dialog starts from the label's current
    ''' BackColor, and that label BackColor is the only place the choice is stored. Cancelling the
    ''' dialog leaves the stored colour unchanged.
    ''' </summary>
    Private Sub btnFG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFG.Click
        Me.ColorDialog.Color = Me.lblForeColor.BackColor
        If Me.ColorDialog.ShowDialog() = DialogResult.OK Then
            Me.lblForeColor.BackColor = Me.ColorDialog.Color
        End If
    End Sub

    Private Sub btnBG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBG.Click
        Me.ColorDialog.Color = Me.lblBackColor.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblBackColor.BackColor = Me.ColorDialog.Color
        End If
    End Sub

    Private Sub btnSRFG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSRFG.Click
        Me.ColorDialog.Color = Me.lblSRowFG.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblSRowFG.BackColor = Me.ColorDialog.Color
        End If
    End Sub


    Private Sub btnSRBG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSRBG.Click
        Me.ColorDialog.Color = Me.lblSRowBG.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblSRowBG.BackColor = Me.ColorDialog.Color
        End If
    End Sub


    ''' <summary>
    ''' The dialog starts from lblFont's own Font, but a chosen font is stored only in TmpFont. The
    ''' label shows a text description of it, and its Font property is left unchanged. For example,
    ''' Arial Bold at size 10 is shown as "Arial, Bold, 10".
    ''' </summary>
    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click
        Me.FontDialog.Font = Me.lblFont.Font
        If Me.FontDialog.ShowDialog = DialogResult.OK Then
            TmpFont = Me.FontDialog.Font
            Me.lblFont.Text = TmpFont.FontFamily.Name + ", " + TmpFont.Style.ToString + ", " + TmpFont.Size.ToString
        End If
    End Sub


    Private Sub btnERFG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnERFG.Click
        Me.ColorDialog.Color = Me.lblERowFG.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblERowFG.BackColor = Me.ColorDialog.Color
        End If
    End Sub

    Private Sub btnERBG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnERBG.Click
        Me.ColorDialog.Color = Me.lblERBG.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblERBG.BackColor = Me.ColorDialog.Color
        End If
    End Sub

    ''' <summary>
    ''' tmpabc must line up row for row with SeriesGrid, because row i of tmpabc is removed whenever
    ''' row i of SeriesGrid is not ticked. After that, only the rows still left in tmpabc are saved
    ''' in the format chosen by the form's flags.
    ''' </summary>
    Public Function tmpSeriesExportGrid(ByVal tmpabc As FarPoint.Win.Spread.FpSpread)
        Dim fileLoc As String
        ' These names are passed to the XML export as the root element name and the per-row
        ' element name.
        Dim XMLRootName As String = "fpRoot"
        Dim XMLRowName As String = "fpRow"
        Dim i As Int32
        Dim FileName As String

        ' The loop runs from the last row to the first, so removing a row never shifts the rows
        ' still to be checked. With four rows where only rows 1 and 3 are ticked, it removes 2 and
        ' then 0, leaving the former rows 1 and 3.
        For i = Me.SeriesGrid.Sheets(0).Rows.Count - 1 To 0 Step -1
            If Me.SeriesGrid.Sheets(0).Cells(i, 0).Value = False Then
                tmpabc.Sheets(0).Rows.Remove(i, 1)
            End If
        Next


        ' The flags are tested in order and only the first one set is used. If none is set,
        ' nothing is saved, but the unticked rows have already been removed from tmpabc.
        If Me.ExcelFlag Then
            FileName = ExportToExcelFile("Save Formatted Excel")
            tmpabc.SaveExcel(FileName)
        ElseIf Me.ExcelWithHDFlag Then
            FileName = ExportToExcelFile("Save Formatted Excel")
            ' This branch differs from the first only in passing SaveAsFiltered to SaveExcel.
            tmpabc.SaveExcel(FileName, FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered)
        ElseIf Me.XMLFlag Then
            fileLoc = ExportToFile("Save Formatted XML")
            Call fileXMLExport.ExportToXML(tmpabc.Sheets(0), fileLoc, XMLRootName, XMLRowName, fileXMLExport.Flags.Formatted)
        End If

    End Function

    Private Sub btnHFG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHFG.Click
        Me.ColorDialog.Color = Me.lblHDFG.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblHDFG.BackColor = Me.ColorDialog.Color
        End If
    End Sub


    Private Sub btnHBG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHBG.Click
        Me.ColorDialog.Color = Me.lblHBG.BackColor
        If Me.ColorDialog.ShowDialog = DialogResult.OK Then
            Me.lblHBG.BackColor = Me.ColorDialog.Color
        End If
    End Sub

    ''' <summary>
    ''' The status text is chosen by comparing the selected tab's caption text. A tab with any other
    ''' caption leaves lblExpDet unchanged.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab.Text = "General" Then
            lblExpDet.Text = "General Configuration of Market Watch......."
        ElseIf TabControl1.SelectedTab.Text = "Series" Then
            lblExpDet.Text = "Select Series You wish to see in Market Watch Window......."
        ElseIf TabControl1.SelectedTab.Text = "Color" Then
            lblExpDet.Text = "Select Color You wish to see in Market Watch Window......."
        ElseIf TabControl1.SelectedTab.Text = "Column" Then
            lblExpDet.Text = "Select Column You wish to see in Market Watch Window......."
        End If
    End Sub

    ''' <summary>
    ''' Builds a 12-column, 20-row rule grid. Column 0 is the column under change and column 1 the
    ''' column it is compared with. Three groups of F/G button, B/G button and Sample follow: Equal
    ''' in columns 2 to 4, Greater Than in 5 to 7, and Less Than in 8 to 10. Column 11 is the Update
    ''' On Trade tick box. The row headers come from MWDCColArr entries 0 to 19, so that array needs
    ''' at least 20 entries.
    ''' </summary>
    Public Function ConfColorGrid()
        Dim i As Int32
        Dim clmchng As New TextCellType()
        Dim clmcomp As New TextCellType()
        ' There is one ButtonCellType per button column, and each starts white. The click handler
        ' gives a single cell its own new instance to show the chosen colour, so these shared
        ' column types keep their white colour.
        Dim equalGRl As New ButtonCellType()
        Dim equalGBl As New ButtonCellType()
        Dim equalGRc As New ButtonCellType()
        Dim equalGBc As New ButtonCellType()
        Dim equalGRs As New ButtonCellType()
        Dim equalGBs As New ButtonCellType()
        Dim utChkBox As New CheckBoxCellType()


        Dim headerText5 As New GeneralCellType()
        ' The SheetCorner resource image is drawn at the top-left of the sheet corner cell through
        ' a GeneralCellType.
        Dim p As New Picture(My.Resources.SheetCorner)

        p.AlignHorz = FarPoint.Win.HorizontalAlignment.Left
        p.AlignVert = FarPoint.Win.VerticalAlignment.Top
        headerText5.BackgroundImage = p
        Me.ColorGrid.ActiveSheet.SheetCornerStyle.CellType = headerText5
        equalGRl.ButtonColor = System.Drawing.Color.White
        equalGBl.ButtonColor = System.Drawing.Color.White
        equalGRc.ButtonColor = System.Drawing.Color.White
        equalGBc.ButtonColor = System.Drawing.Color.White
        equalGRs.ButtonColor = System.Drawing.Color.White
        equalGBs.ButtonColor = System.Drawing.Color.White

        With Me.ColorGrid.Sheets(0)
            .Columns.Count = 12
            .Rows.Count = 20
            .ColumnHeader.RowCount = 3


            ' Header row 0 is hidden, so the visible header uses row 1 for the group titles and
            ' row 2 for the F/G, B/G and Sample captions beneath them.
            .ColumnHeader.Rows(0).Visible = False

            ' The arguments are row, column, row count and column count. This spans column 0
            ' across header rows 1 and 2, so its title fills both visible header rows.
            .Models.ColumnHeaderSpan.Add(1, 0, 2, 1)
            .ColumnHeader.Cells(1, 0).Text = "Column Under Change"
            .ColumnHeader.Cells(1, 0).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(1, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 135
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(2, 0).Text = " "
            .Columns(0).CellType = clmchng

            .ColumnHeader.Rows(1).Height = 30

            .Models.ColumnHeaderSpan.Add(1, 1, 2, 1)
            .ColumnHeader.Cells(1, 1).Text = "Column Under Comparison"
            .ColumnHeader.Cells(2, 1).Text = " "
            .ColumnHeader.Cells(1, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(1, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 160
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).CellType = clmcomp

            .ColumnHeader.Rows(2).Height = 30

            .ColumnHeader.Cells(1, 2).Text = "Condition: Equal"
            .ColumnHeader.Cells(2, 2).Text = "F/G Color"
            .ColumnHeader.Cells(2, 3).Text = "B/G Color"
            .ColumnHeader.Cells(2, 4).Text = "Sample"

            .ColumnHeader.Cells(1, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(1, 2).VerticalAlignment = CellVerticalAlignment.Center
            ' Column 2's width is set twice in this block, and the later value of 50 is the one
            ' that stays.
            .Columns(2).Width = 210
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(2, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 50
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
            ' The three Equal columns, 2 to 4, are hidden, so only the Greater Than and Less Than
            ' groups show, even though the Equal columns are still filled and unlocked below.
            .Columns(2).Visible = False

            .ColumnHeader.Cells(2, 3).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Width = 50
            .Columns(3).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(3).Visible = False

            .ColumnHeader.Cells(2, 4).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(4).Width = 50
            .Columns(4).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(4).Visible = False


            ' This spans header row 1 across columns 2, 3 and 4, so the "Condition: Equal" title
            ' sits over its three sub-columns.
            .Models.ColumnHeaderSpan.Add(1, 2, 1, 3)
            .ColumnHeader.Cells(1, 5).Text = "Condition: Greater Than"
            .ColumnHeader.Cells(2, 5).Text = "F/G Color"
            .ColumnHeader.Cells(2, 6).Text = "B/G Color"
            .ColumnHeader.Cells(2, 7).Text = "Sample"

            .ColumnHeader.Cells(1, 5).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(1, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).Width = 210
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(2, 5).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 5).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(5).Width = 50
            .Columns(5).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(2, 6).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 6).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(6).Width = 50
            .Columns(6).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(2, 7).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 7).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(7).Width = 50
            .Columns(7).VerticalAlignment = CellVerticalAlignment.Center

            ' This spans header row 1 across columns 5 to 7 under the "Condition: Greater Than"
            ' title.
            .Models.ColumnHeaderSpan.Add(1, 5, 1, 3)
            .ColumnHeader.Cells(1, 8).Text = "Condition: Less Than"
            .ColumnHeader.Cells(2, 8).Text = "F/G Color"
            .ColumnHeader.Cells(2, 9).Text = "B/G Color"
            .ColumnHeader.Cells(2, 10).Text = "Sample"

            .ColumnHeader.Cells(1, 8).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(1, 8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).Width = 210
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(2, 8).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 8).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(8).Width = 50
            .Columns(8).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(2, 9).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 9).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(9).Width = 50
            .Columns(9).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(2, 10).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(2, 10).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(10).Width = 50
            .Columns(10).VerticalAlignment = CellVerticalAlignment.Center

            ' This spans header row 1 across columns 8 to 10 under the "Condition: Less Than"
            ' title.
            .Models.ColumnHeaderSpan.Add(1, 8, 1, 3)
            .ColumnHeader.Cells(1, 11).Text = "Update On Trade"
            .ColumnHeader.Cells(1, 11).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(1, 11).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(11).Width = 70
            .Columns(11).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(2, 11).Text = " "
            .Columns(11).CellType = utChkBox
            ' Like columns 0 and 1, column 11 spans both visible header rows.
            .Models.ColumnHeaderSpan.Add(1, 11, 2, 1)

            .RowHeader.ColumnCount = 1
            ' For each of the 20 rows, this sets the row header caption from that row's ColDesc.
            ' It writes "Sample" into each group's preview cell and puts the shared white button
            ' types in the six button cells. It also sets the tick box cell type on each cell of
            ' column 11.
            For i = 0 To .Rows.Count - 1
                .RowHeader.Cells(i, 0).Text = MWDCColArr(i).ColDesc

                .Cells(i, 4).Text = "Sample"
                .Cells(i, 7).Text = "Sample"
                .Cells(i, 10).Text = "Sample"

                .Cells(i, 2).CellType = equalGRl
                .Cells(i, 3).CellType = equalGBl
                .Cells(i, 5).CellType = equalGRc
                .Cells(i, 6).CellType = equalGBc
                .Cells(i, 8).CellType = equalGRs
                .Cells(i, 9).CellType = equalGBs

                .Cells(i, 11).CellType = utChkBox
            Next i

            ' The row header column is widened to 120 so the ColDesc captions fit, and its text is
            ' left-aligned and vertically centred.
            .RowHeader.Columns(0).Width = 120
            .RowHeader.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Left
            .RowHeader.Columns(0).VerticalAlignment = CellVerticalAlignment.Center
        End With

        ' As in the other grids, the lock settings after this call replace whatever it sets on
        ' those columns.
        Utility.SetGridRow(Me.ColorGrid, 0)

        With Me.ColorGrid.Sheets(0)
            .Columns(0).Locked = False 'changed field
            .Columns(1).Locked = False 'comparison field
            .Columns(2).Locked = False ' equal fg
            .Columns(3).Locked = False 'equal bg
            ' The Sample columns stay locked because they are previews only.
            ' ColorGrid_ButtonClicked changes their colours when a button in the same group is
            ' used.
            .Columns(4).Locked = True
            .Columns(5).Locked = False 'greater fg
            .Columns(6).Locked = False 'greater bg
            .Columns(7).Locked = True 'greater sample
            .Columns(8).Locked = False 'less fg
            .Columns(9).Locked = False 'less bg
            .Columns(10).Locked = True 'less sample
            .Columns(11).Locked = False 'Update on trade
        End With

    End Function

    ''' <summary>
    ''' Fills cmbClUChange with each MWDCColArr entry that is both NUMERIC and DYNAMIC_VAL. It
    ''' builds a two-column DataTable and binds it so the combo shows ColName and returns ColId as
    ''' its value.
    ''' </summary>
    Public Function FillCmbCLUChange()
        Dim i As Integer
        Dim Col As DataColumn = New DataColumn()
        Dim Row As DataRow
        Dim Tbl As DataTable = New DataTable()

        Col = New DataColumn
        Col.ColumnName = "ColumnName"
        Col.DataType = Type.GetType("System.String")
        ' The DataTable enforces this limit, so a ColName longer than 30 characters makes the row
        ' assignment throw.
        Col.MaxLength = 30
        Tbl.Columns.Add(Col)

        Col = New DataColumn
        Col.ColumnName = "ColumnId"
        ' ColId is stored as Int16, so an id outside -32768 to 32767 fails when it is assigned to
        ' the row.
        Col.DataType = Type.GetType("System.Int16")
        Tbl.Columns.Add(Col)

        Tbl.Rows.Clear()
        ' UBound covers the whole array, so every entry is tested against both conditions. Each
        ' match adds one row, in array order.
        For i = 0 To UBound(MWDCColArr)
            If MWDCColArr(i).ColType = eMWColType.NUMERIC And MWDCColArr(i).ColSubType = eMWColSubType.DYNAMIC_VAL Then
                Row = Tbl.NewRow()
                Row("ColumnName") = MWDCColArr(i).ColName
                Row("ColumnId") = MWDCColArr(i).ColId
                Tbl.Rows.Add(Row)
            End If
        Next

        ' DataSource is assigned first and the member names after. The combo's displayed text and
        ' SelectedValue then come from the ColumnName and ColumnId fields.
        Me.cmbClUChange.DataSource = Tbl
        Me.cmbClUChange.DisplayMember = "ColumnName"
        Me.cmbClUChange.ValueMember = "ColumnId"
    End Function

    ''' <summary>
    ''' Same table and binding as FillCmbCLUChange, but the only test is NUMERIC. Every entry in the
    ''' change list therefore also appears here. A numeric entry whose subtype is not DYNAMIC_VAL
    ''' appears only in this comparison list.
    ''' </summary>
    Public Function FillCmbCLUComp()
        Dim i As Integer
        Dim Col As DataColumn = New DataColumn()
        Dim Row As DataRow
        Dim Tbl As DataTable = New DataTable()

        Col = New DataColumn
        Col.ColumnName = "ColumnName"
        Col.DataType = Type.GetType("System.String")
        Col.MaxLength = 30
        Tbl.Columns.Add(Col)

        Col = New DataColumn
        Col.ColumnName = "ColumnId"
        Col.DataType = Type.GetType("System.Int16")
        Tbl.Columns.Add(Col)

        Tbl.Rows.Clear()
        For i = 0 To UBound(MWDCColArr)
            If MWDCColArr(i).ColType = eMWColType.NUMERIC Then
                Row = Tbl.NewRow()
                Row("ColumnName") = MWDCColArr(i).ColName
                Row("ColumnId") = MWDCColArr(i).ColId

                Tbl.Rows.Add(Row)
            End If
        Next

        ' The comparison combo is bound the same way, showing ColumnName and returning ColumnId.
        Me.CmbCLUComp.DataSource = Tbl
        Me.CmbCLUComp.DisplayMember = "ColumnName"
        Me.CmbCLUComp.ValueMember = "ColumnId"
    End Function
#End Region


    ''' <summary>
    ''' Works on the active row, not e.Row, and picks the action by the clicked column. Each F/G or
    ''' B/G button reads and sets the ForeColor or BackColor of its group's Sample cell: columns 2
    ''' and 3 use 4, 5 and 6 use 7, and 8 and 9 use 10. After OK, the active cell moves to the next
    ''' button in the same row, so ActiveRowIndex still points at that row for the statements that
    ''' follow.
    ''' </summary>
    Private Sub ColorGrid_ButtonClicked(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles ColorGrid.ButtonClicked
        ' A new ButtonCellType is made for each click, so tinting the clicked cell does not change
        ' the white column-wide button types set in ConfColorGrid.
        Dim bbb As New ButtonCellType
        If e.Column = 2 Then
            ' The dialog starts from the Sample cell's current colour. Cancelling therefore leaves
            ' both the sample and the button as they were.
            Me.ClDColor.Color = Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 4).ForeColor

            If Me.ClDColor.ShowDialog() = DialogResult.OK Then
                Dim clr As Color = Me.ClDColor.Color
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 4).ForeColor = clr
                ' Moves the active cell to the B/G button in the same row. The later statements
                ' use ActiveRowIndex, which is still this row.
                Me.ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, 3)
                bbb.ButtonColor = clr
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 2).CellType = bbb
                ' For the Equal group only, the clicked button cell's own ForeColor is set as well
                ' as its button colour.
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 2).ForeColor = clr
            End If

        ElseIf e.Column = 3 Then
            Me.ClDColor.Color = Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 4).BackColor

            If Me.ClDColor.ShowDialog() = DialogResult.OK Then
                Dim clr As Color = Me.ClDColor.Color
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 4).BackColor = clr
                ' After a B/G choice, the active cell moves on to the Greater Than F/G button,
                ' column 5.
                Me.ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, 5)
                bbb.ButtonColor = clr
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 3).CellType = bbb
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 3).BackColor = clr
            End If

        ElseIf e.Column = 5 Then
            Me.ClDColor.Color = Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 7).ForeColor

            If Me.ClDColor.ShowDialog() = DialogResult.OK Then
                Dim clr As Color = Me.ClDColor.Color
                ' For example, choosing red on Greater Than F/G in row 3 sets cell (3,7) ForeColor
                ' to red. The active cell then moves to (3,6), and button (3,5) is tinted red.
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 7).ForeColor = clr
                Me.ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, 6)
                bbb.ButtonColor = clr
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 5).CellType = bbb
            End If

        ElseIf e.Column = 6 Then
            Me.ClDColor.Color = Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 7).BackColor

            If Me.ClDColor.ShowDialog() = DialogResult.OK Then
                Dim clr As Color = Me.ClDColor.Color
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 7).BackColor = clr
                ' After the Greater Than B/G choice, the active cell moves on to the Less Than F/G
                ' button, column 8.
                Me.ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, 8)
                bbb.ButtonColor = clr
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 6).CellType = bbb
            End If

        ElseIf e.Column = 8 Then
            Me.ClDColor.Color = Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 10).ForeColor

            If Me.ClDColor.ShowDialog() = DialogResult.OK Then
                Dim clr As Color = Me.ClDColor.Color
                ' The Less Than F/G button colours the text of its Sample cell in column 10.
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 10).ForeColor = clr
                Me.ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, 9)
                bbb.ButtonColor = clr
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 8).CellType = bbb
            End If

        ElseIf e.Column = 9 Then
            Me.ClDColor.Color = Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 10).BackColor

            If Me.ClDColor.ShowDialog() = DialogResult.OK Then
                Dim clr As Color = Me.ClDColor.Color
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 10).BackColor = clr
                ' The last button wraps the active cell back to column 0 of the same row.
                Me.ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, 0)
                bbb.ButtonColor = clr
                Me.ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, 9).CellType = bbb
            End If

        End If
    End Sub
End Class
