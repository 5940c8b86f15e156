' Sets up the column grids of a market watch configuration form built on FarPoint Spread sheets,
' and initialises the form when it loads. ConfExpGrid and ConfNewExpGrid give their grids a header
' row, an editable checkbox column and a locked name column; ConfExpGrid also adds a hidden third
' column. On load, the form configures its grids, fills its combos and chooses a hint text from
' the selected tab. It then copies the shared flags SetDef, Bline and TouchActSr into their
' checkboxes.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmWMDCConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancel only closes the form and writes nothing back to SetDef, Bline or TouchActSr.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Function ConfExpGrid()
        Dim CChkType As New CheckBoxCellType

        With ExpGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, 1).Text = "Column Name"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center

            .Columns(1).Width = 300
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, 2).Text = "ColCode"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 300
            ' Column 2 is hidden, so its cell values stay on the sheet but are not shown to the
            ' user.
            .Columns(2).Visible = False
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
        End With
        ' The locking and checkbox cell type are applied after Utility.SetGridRow, so they are set
        ' on the sheet as that call leaves it.
        Utility.SetGridRow(ExpGrid, 0)
        With ExpGrid.Sheets(0)
            .Columns(0).Locked = False
            .Columns(0).CellType = CChkType
            .Columns(1).Locked = True

        End With
    End Function

    ''' <summary>
    ''' Builds the same layout as ConfExpGrid for NewExpGrid, but configures only the checkbox and
    ''' name columns, with no hidden third column.
    ''' </summary>
    Function ConfNewExpGrid()
        Dim CChkType As New CheckBoxCellType

        With NewExpGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center
            .ColumnHeader.Cells(0, 1).Text = "Column Name"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center

            .Columns(1).Width = 300
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
        End With
        Utility.SetGridRow(NewExpGrid, 0)
        With NewExpGrid.Sheets(0)
            .Columns(0).Locked = False
            .Columns(0).CellType = CChkType
            .Columns(1).Locked = True

        End With
    End Function

    Private Sub frmWMConfig_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' The grids, colors and combos are set up first, and only then are the checkboxes synced to
    ''' the shared flags.
    ''' </summary>
    Private Sub frmWMConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConfExpGrid()
        ConfSeriesGrid()
        ConfColorGrid()
        SetColor()
        FillCmbCLUChange()
        FillCmbCLUComp()
        ' The hint depends on an exact match with the tab caption, so a caption other than these
        ' four leaves lblExpDet unchanged.
        If TabControl1.SelectedTab.Text = "General" Then
            lblExpDet.Text = "General Configuration of Market Watch......."
        ElseIf TabControl1.SelectedTab.Text = "Series" Then
            lblExpDet.Text = "Select Series You wish to see in Market Watch Window......."
        ElseIf TabControl1.SelectedTab.Text = "Color" Then
            lblExpDet.Text = "Select Color You wish to see in Market Watch Window......."
        ElseIf TabControl1.SelectedTab.Text = "Column" Then
            lblExpDet.Text = "Select Column You wish to see in Market Watch Window......."
        End If

        If SetDef = True Then
            ChkSetDef.Checked = True
        Else
            ChkSetDef.Checked = False
        End If

        If Bline = True Then
            ChkBlnkLine.Checked = True
        Else
            ChkBlnkLine.Checked = False
        End If

        ' With TouchActSr set, the first column of the series grid is locked against editing.
        ' Because this runs after ConfSeriesGrid, this lock state is the one left in effect.
        If TouchActSr = True Then
            SeriesGrid.Sheets(0).Columns(0).Locked = True
            ChkTouchLine.Checked = True
        Else
            SeriesGrid.Sheets(0).Columns(0).Locked = False
            ChkTouchLine.Checked = False
        End If

        ' The search label is cleared on every load.
        lblSearch.Text = ""
    End Sub


End Class
