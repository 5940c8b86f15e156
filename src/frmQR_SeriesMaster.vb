Imports FarPoint.Win.Spread

''' <summary>
''' Query > Contract Master, Report > Series Master: the contracts of the downloaded series master
''' (SeriesArr).
''' </summary>
Public Class frmQR_SeriesMaster

    ''' <summary>
    ''' Grid column indexes, in the order of the tmpTable columns.
    ''' </summary>
    Enum cMainGrid
        SeriesId
        SeriesCode
        SeriesName
        SeriesType
        ProdCode
        ProdType
        MarketLot
        Multiplier
        StartDate
        ExpiryDate
        TotCols
    End Enum

    ''' <summary>
    ''' Filled by FillGridData from SeriesArr in memory, with no server request, and bound to the
    ''' grid in Load.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Used as the export name; the print header uses the same words.
    ''' </summary>
    Dim FormName As String = "Contract Master"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmQR_SeriesMaster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
    End Sub

    Private Sub frmQR_SeriesMaster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        SetColor()

        ' Columns are added in cMainGrid order, since ConfMainGrid styles each one by those
        ' indexes.
        tmpTable.Columns.Add("SeriesId", System.Type.GetType("System.Int32"))
        tmpTable.Columns.Add("SeriesCode", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("SeriesName", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("SeriesType", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("ProdCode", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("ProdType", System.Type.GetType("System.String"))
        ' MarketLot is an Int32 and Multiplier a Decimal, while both dates are strings.
        tmpTable.Columns.Add("MarketLot", System.Type.GetType("System.Int32"))
        tmpTable.Columns.Add("Multiplier", System.Type.GetType("System.Decimal"))
        tmpTable.Columns.Add("StartDate", System.Type.GetType("System.String"))
        tmpTable.Columns.Add("ExpiryDate", System.Type.GetType("System.String"))

        ' The -1 lets a header click sort any column.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)

        ' Called only here, so the rows show SeriesArr as it was when the form loaded.
        FillGridData()
    End Sub

    ''' <summary>
    ''' One row a contract; SeriesArr holds the contracts from index 1.
    ''' </summary>
    Private Sub FillGridData()
        Dim tmpRow As DataRow

        ' Cleared so that the table holds exactly the rows built below.
        tmpTable.Rows.Clear()
        ' If UBound(SeriesArr) is 0, the loop does not run and the warning below is shown.
        For iRow As Integer = 1 To UBound(SeriesArr)
            tmpRow = tmpTable.NewRow
            ' Each field is copied as it stands; no value is scaled in this form.
            tmpRow("SeriesId") = SeriesArr(iRow).SeriesId
            tmpRow("SeriesCode") = SeriesArr(iRow).SeriesCode
            tmpRow("SeriesName") = SeriesArr(iRow).SeriesName
            tmpRow("SeriesType") = SeriesArr(iRow).SeriesType
            tmpRow("ProdCode") = SeriesArr(iRow).ProdCode
            tmpRow("ProdType") = SeriesArr(iRow).ProdType
            tmpRow("MarketLot") = SeriesArr(iRow).MarketLot
            tmpRow("Multiplier") = SeriesArr(iRow).Multiplier
            ' Start and expiry dates go in as the strings SeriesArr holds, so the grid shows and
            ' sorts them as text.
            tmpRow("StartDate") = SeriesArr(iRow).SeriesStartDate
            tmpRow("ExpiryDate") = SeriesArr(iRow).SeriesExpDate
            tmpTable.Rows.Add(tmpRow)
        Next
        ' Headers and widths are applied once the rows are in.
        ConfMainGrid()

        ' The status depends only on the row count.
        If tmpTable.Rows.Count = 0 Then
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "No Contracts Found !")
        Else
            Call UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get Contract Master Query Successfuly !")
        End If
    End Sub

    Function ConfMainGrid()
        Dim imRow As InputMap

        ' Tab and Escape do nothing while focus is in the grid or a control inside it.
        imRow = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        imRow.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        imRow.Put(New Keystroke(Keys.Escape, Keys.None), SpreadActions.None)

        ' No cell type is set here, so Multiplier shows in the grid's default format for its
        ' Decimal column.
        With MainGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).Text = "Contract Id"
            ' The id, market lot and multiplier are right aligned; every text column is left
            ' aligned.
            .ColumnHeader.Cells(0, cMainGrid.SeriesId).HorizontalAlignment = CellHorizontalAlignment.Right
            .Columns(cMainGrid.SeriesId).Width = 80
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).Text = "Contract Code"
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.SeriesCode).Width = 130
            .ColumnHeader.Cells(0, cMainGrid.SeriesName).Text = "Contract Name"
            .ColumnHeader.Cells(0, cMainGrid.SeriesName).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.SeriesName).Width = 170
            .ColumnHeader.Cells(0, cMainGrid.SeriesType).Text = "Contract Type"
            .ColumnHeader.Cells(0, cMainGrid.SeriesType).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.SeriesType).Width = 90
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).Text = "Product Code"
            .ColumnHeader.Cells(0, cMainGrid.ProdCode).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.ProdCode).Width = 100
            .ColumnHeader.Cells(0, cMainGrid.ProdType).Text = "Product Type"
            .ColumnHeader.Cells(0, cMainGrid.ProdType).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.ProdType).Width = 90
            .ColumnHeader.Cells(0, cMainGrid.MarketLot).Text = "Market Lot"
            .ColumnHeader.Cells(0, cMainGrid.MarketLot).HorizontalAlignment = CellHorizontalAlignment.Right
            .Columns(cMainGrid.MarketLot).Width = 80
            .ColumnHeader.Cells(0, cMainGrid.Multiplier).Text = "Multiplier"
            .ColumnHeader.Cells(0, cMainGrid.Multiplier).HorizontalAlignment = CellHorizontalAlignment.Right
            .Columns(cMainGrid.Multiplier).Width = 80
            .ColumnHeader.Cells(0, cMainGrid.StartDate).Text = "Start Date"
            .ColumnHeader.Cells(0, cMainGrid.StartDate).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.StartDate).Width = 90
            .ColumnHeader.Cells(0, cMainGrid.ExpiryDate).Text = "Expiry Date"
            .ColumnHeader.Cells(0, cMainGrid.ExpiryDate).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(cMainGrid.ExpiryDate).Width = 90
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
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/lContract Master For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        ' A disposed print options window is replaced before use.
        If printopts.IsDisposed() Then printopts = New printopts()
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        ' Headers and widths are set again after grouping changes.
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
