Imports FarPoint.Win.Spread

''' <summary>
''' Query / Report > Product Master: the products of the downloaded product master (ProdArr).
''' </summary>
Public Class frmQR_ProductMaster

    ''' <summary>
    ''' Grid column indexes, in the order of the tmpTable columns.
    ''' </summary>
    Enum cMainGrid
        ProdId
        ProdCode
        AssetCode
        TickSize
        PQF
        TradingUnit
        ''' <summary>
        ''' TotCols equals the column count (6) and bounds the column loops, so a new column goes
        ''' before it.
        ''' </summary>
        TotCols
    End Enum

    ''' <summary>
    ''' Filled by FillGridData from ProdArr in memory, with no server request, and bound to the grid
    ''' in Load.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Name passed to the export window.
    ''' </summary>
    Dim FormName As String = "Product Master"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmQR_ProductMaster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
    End Sub

    Private Sub frmQR_ProductMaster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        SetColor()

        ' Columns are added in cMainGrid order, since ConfMainGrid styles them by those indexes.
        tmpTable.Columns.Add("ProdId", System.Type.GetType("System.Int32"))
        tmpTable.Columns.Add("ProdCode", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("AssetCode", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("TickSize", System.Type.GetType("System.Decimal"))
        tmpTable.Columns.Add("PQF", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("TradingUnit", System.Type.GetType("System.String"))

        ' The -1 lets a header click sort any column.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)

        ' Called only here, so the rows show ProdArr as it was when the form loaded. Grouping
        ' changes do not refill them.
        FillGridData()
    End Sub

    ''' <summary>
    ''' One row a product; ProdArr holds the products from index 1. Tick sizes are in hundredths.
    ''' </summary>
    Private Sub FillGridData()
        Dim tmpRow As DataRow

        ' Cleared so that the table holds exactly the rows built below.
        tmpTable.Rows.Clear()
        ' If UBound(ProdArr) is 0, the loop does not run and the warning below is shown.
        For iRow As Integer = 1 To UBound(ProdArr)
            tmpRow = tmpTable.NewRow
            tmpRow("ProdId") = ProdArr(iRow).ProdId
            tmpRow("ProdCode") = ProdArr(iRow).ProdCode
            tmpRow("AssetCode") = ProdArr(iRow).AssetCode
            ' A raw tick size of 5 becomes 0.05, which ConfMainGrid's number cell shows with two
            ' decimals.
            tmpRow("TickSize") = ProdArr(iRow).TickSize / 100
            ' The price quotation is kept as the text PQFactStr holds.
            tmpRow("PQF") = ProdArr(iRow).PQFactStr
            tmpRow("TradingUnit") = ProdArr(iRow).TreadingUnit
            tmpTable.Rows.Add(tmpRow)
        Next
        ' Headers and formats are applied once the rows are in.
        ConfMainGrid()

        ' The status depends only on the row count.
        If tmpTable.Rows.Count = 0 Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "No Products Found !")
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Product Master Query Successfuly !")
        End If
    End Sub

    Function ConfMainGrid()
        Dim PriceCell As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim imRow As InputMap

        ' Tab and Escape do nothing while focus is in the grid or a control inside it.
        imRow = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        imRow.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        imRow.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

        ' Two decimals with no thousands separator; only the tick size column uses this cell type.
        PriceCell.DecimalPlaces = 2

        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.ProdId).Text = "Product Id"
            ' Numeric columns (id and tick size) are right aligned and text columns left aligned.
            .ColumnHeader.Cells(0, cMainGrid.ProdId).HorizontalAlignment = CellHorizontalAlignment.Right
            .Columns(cMainGrid.ProdId).Width = 80
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.ProdCode).Width = 120
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).Text = "Asset Code"
            .ColumnHeader.Cells(0, cMainGrid.AssetCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.AssetCode).Width = 120
            .ColumnHeader.Cells(0, cMainGrid.TickSize).Text = "Tick Size"
            .ColumnHeader.Cells(0, cMainGrid.TickSize).HorizontalAlignment = CellHorizontalAlignment.Right
            .Columns(cMainGrid.TickSize).Width = 80
            .Columns(cMainGrid.TickSize).CellType = PriceCell
            .ColumnHeader.Cells(0, cMainGrid.PQF).Text = "Price Quotation"
            .ColumnHeader.Cells(0, cMainGrid.PQF).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.PQF).Width = 120
            .ColumnHeader.Cells(0, cMainGrid.TradingUnit).Text = "Trading Unit"
            .ColumnHeader.Cells(0, cMainGrid.TradingUnit).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.TradingUnit).Width = 120
            ' Every header and column is centred vertically.
            For iCol As Integer = 0 To cMainGrid.TotCols - 1
                .ColumnHeader.Cells(0, iCol).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(iCol).VerticalAlignment = CellVerticalAlignment.Center
            Next
        End With
        SetGridRow(MainGrid, 0)
    End Function

    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        ' Ctrl+F opens the grid's search dialog on the active sheet.
        If e.Control = True And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The link text holds the filter state, so changing its wording would break the toggle.
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' All six export items; the export window takes the format from the item clicked.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click
        Dim tmpTbl As New DataTable

        ' Builds the column list from the grid headers, one row per column, with an empty first
        ' column.
        tmpTbl.Columns.Add(" ")
        tmpTbl.Columns.Add("ColName", System.Type.GetType("System.String"))
        For iCol As Integer = 0 To cMainGrid.TotCols - 1
            tmpTbl.Rows.Add(Nothing, MainGrid.Sheets(0).ColumnHeader.Cells(0, iCol).Text)
        Next

        ' tmpTable is handed over as the data to export.
        SetExportFlagTrue(sender, FormName, tmpTbl, tmpTable)
        frmExport.ShowDialog()
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            ' Prints the range from the selection's anchor cell to its lead cell.
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow
            ' The header carries the member and trader codes and the current date and time.
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lProduct Master For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' A disposed print options window is replaced before use.
        If printopts.IsDisposed() Then printopts = New printopts()
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Headers and formats are set again after grouping changes.
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub

    Function SetColor() As Boolean
        ' Colours come from clsCustColor, and the function always returns True.
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        For Each Link As LinkLabel In New LinkLabel() {llGrouping, LinkLabel1}
            Link.ForeColor = clsCustColor.Link_ForeColor
            Link.BackColor = clsCustColor.Link_BackColor
            Link.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
            Link.ActiveLinkColor = clsCustColor.Link_ActiveColor
            Link.LinkColor = clsCustColor.Link_LinkColor
            Link.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor
        Next

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        ' Only Print and Cancel get the action button colours here.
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
