' Lets the user pick which columns of a DataTable to export, then writes them as Excel, XML, CSV,
' PDF or HTML. ExpGrid holds one check box per column, plus a bold frozen row 0 whose check box
' sets every other row, so row i maps to column i-1 of the export grid. On export, tmpPassTbl is
' bound to NewExpGrid and its headers are aligned by data type. Columns whose rows are unchecked
' are then removed, and the first format flag that is True picks the save dialog and writer. The
' caller must set tmpPassTbl, PassEntryName and a format flag before export, and the form closes
' itself afterwards.
Imports FarPoint.Win.Spread
Imports System.IO
Public Class frmExport
    ''' <summary>
    ''' Column positions in ExpGrid: 0 is the check box, 1 the column name, and TotCols (2) is the
    ''' column count.
    ''' </summary>
    Enum cExpGrid
        SelFlag
        ColName
        TotCols
    End Enum

    Enum cNewExpGrid

        SelFlag
        ColName
        TotCols
    End Enum


    ''' <summary>
    ''' Used as the suggested file name in every save dialog.
    ''' </summary>
    Public PassEntryName As String

    ''' <summary>
    ''' Format flags: ExportGrid tests them in the order Excel, ExcelWithHD, XML, CSV, PDF, HTML,
    ''' and only the first True one is written.
    ''' </summary>
    Public ExcelFlag As Boolean
    Public XMLFlag As Boolean
    Public ExcelWithHDFlag As Boolean

    ''' <summary>
    ''' Table bound to NewExpGrid on export; it is read without a null check, so it must be set
    ''' first.
    ''' </summary>
    Public tmpPassTbl As DataTable
    Public CSVFlag As Boolean

    Public PDFFlag As Boolean
    Public HTMLFlag As Boolean
    Public FilterFileType As String

    Public i As Integer

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ' Configure Selection Grid-- ExpGrid

    Function ConfExpGrid()

        ' A single check box cell type is shared by all of column 0, so every row, including the
        ' select-all row, gets a check box.
        Dim CheckBoxcol As New FarPoint.Win.Spread.CellType.CheckBoxCellType

        With Me.ExpGrid.Sheets(0)
            ' Inserts the select-all row at index 0, ahead of any column rows, so ExportGrid must
            ' subtract one to map a row to a grid column; frmExport_FormClosing removes this row
            ' again.
            .Rows.Add(0, 1)
            .Rows(0).Height = 30
            .Cells(0, cExpGrid.ColName).Text = "Column Name"
            ' The select-all box starts checked.
            .Cells(0, cExpGrid.SelFlag).Value = True
            ' Freezing row 0 keeps the select-all check box visible while the column list scrolls.
            .FrozenRowCount = 1
            .Rows(0).Font = New Font(ExpGrid.Font.FontFamily, ExpGrid.Font.Size, FontStyle.Bold)
            .Rows(0).BackColor = Color.LightGray
            .Rows(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .Rows(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.RowCount = 1


            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Column Name"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 300
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' The real column header is hidden, so the bold row 0 serves as the visible header.
            .ColumnHeader.Rows(0).Visible = False

        End With

        ' Display First Row Freeze in Fp SPread 
        Utility.SetGridRow(ExpGrid, 0)

        'ExpGrid Sheet1 Column 0  Locked is False
        With ExpGrid.Sheets(0)


            ' Only the check box column is editable; names in column 1 are locked so they cannot
            ' be changed.
            .Columns(0).Locked = False
            .Columns(0).CellType = CheckBoxcol
            .Columns(1).Locked = True


        End With
    End Function

    ''' <summary>
    ''' Applies the same column layout and locking to ExpGrid as ConfExpGrid, but it inserts no
    ''' select-all row and sets no header styling.
    ''' </summary>
    Function ConfNewExpGrid()
        Dim CheckBoxcol As New FarPoint.Win.Spread.CellType.CheckBoxCellType

        With Me.ExpGrid.Sheets(0)

            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = " "
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(0).Width = 30
            .Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Column Name"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(1).Width = 300
            .Columns(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        End With
        ''' Set Operation Grid Row Froze in Fp SPread 
        Utility.SetGridRow(ExpGrid, 0)

        'ExpGrid Sheet1 Column 0  Locked is False
        With ExpGrid.Sheets(0)

            .Columns(0).Locked = False
            .Columns(0).CellType = CheckBoxcol
            .Columns(1).Locked = True

        End With
    End Function


    ''' <summary>
    ''' Colours are applied first, then the grid is laid out, each time the form loads.
    ''' </summary>
    Private Sub frmExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetColor()
        ConfExpGrid()
    End Sub

    Private Sub ExpGrid_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpGrid.EditModeOff

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        ' Binding creates one NewExpGrid column per table column, in table order, and the loop
        ' below relies on each DataField naming a table column.
        NewExpGrid.DataSource = tmpPassTbl


        Dim u As Integer
        ' String and DateTime headers go left, Int32 and Decimal headers go right, and other types
        ' keep their default; for example, a Decimal amount column gets a right-aligned header.
        For u = 0 To NewExpGrid.Sheets(0).Columns.Count - 1
            If tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(u).DataField).DataType.ToString = "System.String" Or _
               tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(u).DataField).DataType.ToString = "System.DateTime" Then
                NewExpGrid.Sheets(0).ColumnHeader.Cells(0, u).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            ElseIf tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(u).DataField).DataType.ToString = "System.Int32" Or _
                   tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(u).DataField).DataType.ToString = "System.Decimal" Then
                NewExpGrid.Sheets(0).ColumnHeader.Cells(0, u).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            End If
        Next
        ' Widths are fitted before any columns are removed, so the remaining columns keep their
        ' fitted widths.
        Utility.SetAutoFitColumnWidth(NewExpGrid)
        ExportGrid(NewExpGrid)
        ' Closes the form whether the export succeeded, failed or was cancelled in the dialog.
        Call btnCancel_Click(sender, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Trims tmpabc to the checked columns, asks for a path and writes the chosen format; an empty
    ''' return from a dialog means the user cancelled and nothing is written.
    ''' </summary>
    Function ExportGrid(ByVal tmpabc As FarPoint.Win.Spread.FpSpread)

        Dim strFileName As String
        Dim i As Integer

        Dim RootElement As String = "fpRoot"
        Dim RowElement As String = "fpRow"

        ' Removing the columns of unselected rows from the export grid
        Try

            ' Walks backwards so each removal leaves lower column indexes unchanged. With rows
            ' 1..3, an unchecked row 3 removes column 2 first, and columns 0 and 1 keep their
            ' positions for rows 2 and 1.
            For i = ExpGrid.Sheets(0).Rows.Count - 1 To 1 Step -1

                If ExpGrid.Sheets(0).Cells(i, 0).Value = False Then
                    ' Row i maps to column i-1 because of the select-all row at index 0.
                    tmpabc.Sheets(0).Columns.Remove(i - 1, 1)
                End If
            Next

            If ExcelFlag Then

                strFileName = ExportToExcelFile("Save Formatted Excel")

                If strFileName <> Nothing Then tmpabc.SaveExcel(strFileName)


            ElseIf ExcelWithHDFlag Then
                strFileName = ExportToExcelFile("Save Formatted Excel with Headers")
                ' Same as the plain Excel save, but passes save flag value 4.
                If strFileName <> Nothing Then tmpabc.SaveExcel(strFileName, CType(4, FarPoint.Excel.ExcelSaveFlags))

            ElseIf XMLFlag Then

                strFileName = ExportToFile("Save Formatted XML")
                If strFileName <> Nothing Then fileXMLExport.ExportToXML(tmpabc.Sheets(0), strFileName, RootElement, RowElement, fileXMLExport.Flags.Formatted)

            ElseIf CSVFlag Then
                strFileName = ExportToCSVFile("Save Formatted CSV With Headers")
                ' Writes column headers, then rows separated by CRLF with cells separated by
                ' commas.
                If strFileName <> Nothing Then tmpabc.Sheets(0).SaveTextFile(strFileName, FarPoint.Win.Spread.TextFileFlags.None, FarPoint.Win.Spread.Model.IncludeHeaders.ColumnHeadersCustomOnly, vbCrLf, ",", "")


            ElseIf PDFFlag = True Then
                strFileName = ExportToPDFFile("Save Formatted PDF With Headers")

                If strFileName <> Nothing Then
                    Dim tmpPrintInfo As PrintInfo
                    Dim tmpMargin As PrintMargin
                    tmpPrintInfo = New PrintInfo()

                    With tmpPrintInfo

                        ' PDF output goes through the grid's print path, in landscape, to a newly
                        ' created file at the chosen path.
                        .PrintToPdf = True
                        .PdfWriteMode = PdfWriteMode.[New]
                        .PdfWriteTo = PdfWriteTo.File
                        .PdfFileName = strFileName
                        .Orientation = PrintOrientation.Landscape
                    End With

                    tmpMargin = New PrintMargin

                    ' Only the left and top margins are set, to 30 each.
                    tmpMargin.Left = Int32.Parse(30)
                    tmpMargin.Top = Int32.Parse(30)
                    tmpPrintInfo.Margin = tmpMargin

                    tmpabc.Sheets(0).PrintInfo = tmpPrintInfo
                    tmpabc.SafePrint(tmpabc, 0)
                    ' Returns straight after printing, so the data-source reset below is skipped
                    ' on this path.
                    Exit Function
                End If

            ElseIf HTMLFlag Then
                strFileName = ExportToHTMLFile("Save Formatted HTML With Headers")
                If strFileName <> Nothing Then tmpabc.Sheets(0).SaveHtml(strFileName)
            End If

        Catch ex As Exception

            ' Any failure during trimming or writing is reported in a message box and the method
            ' carries on to the reset.
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical)
        End Try

        ' Unbinding the table clears the export grid after the save.
        NewExpGrid.DataSource = Nothing
        Me.NewExpGrid.Refresh()

        Exit Function
    End Function

    ''' <summary>
    ''' Opens a save dialog in the application start folder with the entry name suggested. It
    ''' returns Nothing if the dialog is not confirmed with OK, and test.xml in that folder if the
    ''' dialog gives back no name.
    ''' </summary>
    Private Function ExportToFile(ByVal title As String) As String

        Dim fileDialog As New SaveFileDialog
        Dim fileName As String = Application.StartupPath & "\test.xml"

        fileDialog.DefaultExt = "xml"
        fileDialog.FileName = PassEntryName

        fileDialog.CheckFileExists = False
        fileDialog.InitialDirectory = Application.StartupPath
        fileDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        fileDialog.Title = title
        ' Returning Nothing here is what makes ExportGrid skip writing.
        If fileDialog.ShowDialog() <> DialogResult.OK Then Return Nothing

        If fileDialog.FileName <> Nothing Then
            fileName = fileDialog.FileName
        End If

        Return fileName
    End Function

    ''' <summary>
    ''' Same dialog flow as ExportToFile, with an .xls filter and a test.xls fallback.
    ''' </summary>
    Private Function ExportToExcelFile(ByVal title As String) As String

        Dim fileDialog As New SaveFileDialog
        Dim fileName As String = Application.StartupPath & "\test.xls"

        fileDialog.DefaultExt = "xls"
        fileDialog.FileName = PassEntryName

        fileDialog.CheckFileExists = False
        fileDialog.InitialDirectory = Application.StartupPath
        fileDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
        fileDialog.Title = title
        If fileDialog.ShowDialog() <> DialogResult.OK Then Return Nothing

        If fileDialog.FileName <> Nothing Then
            fileName = fileDialog.FileName
        End If

        Return fileName
    End Function

    ''' <summary>
    ''' Same dialog flow, with an .html filter and a test.html fallback.
    ''' </summary>
    Private Function ExportToHTMLFile(ByVal title As String) As String

        Dim fileDialog As New SaveFileDialog
        Dim fileName As String = Application.StartupPath & "\test.html"

        fileDialog.FileName = PassEntryName
        fileDialog.DefaultExt = "html"
        fileDialog.CheckFileExists = False
        fileDialog.InitialDirectory = Application.StartupPath
        fileDialog.Filter = "Html Files (*.html)|*.html|All files (*.*)|*.*"
        fileDialog.Title = title
        If fileDialog.ShowDialog() <> DialogResult.OK Then Return Nothing
        If fileDialog.FileName <> Nothing Then
            fileName = fileDialog.FileName
        End If

        Return fileName
    End Function

    ''' <summary>
    ''' Same dialog flow, with a .pdf filter and a test.PDF fallback.
    ''' </summary>
    Public Function ExportToPDFFile(ByVal title As String) As String
        Dim fileDialog As New SaveFileDialog
        Dim fileName As String = Application.StartupPath & "\test.PDF"

        fileDialog.DefaultExt = "pdf"
        fileDialog.FileName = PassEntryName

        fileDialog.CheckFileExists = False
        fileDialog.InitialDirectory = Application.StartupPath
        fileDialog.Filter = "PDF Files (*.pdf)|*.pdf|All files (*.*)|*.*"
        fileDialog.Title = title
        If fileDialog.ShowDialog() <> DialogResult.OK Then Return Nothing
        If fileDialog.FileName <> Nothing Then
            fileName = fileDialog.FileName
        End If

        Return fileName
    End Function

    ''' <summary>
    ''' Same dialog flow, with a .csv filter and a test.csv fallback.
    ''' </summary>
    Private Function ExportToCSVFile(ByVal title As String) As String

        Dim fileDialog As New SaveFileDialog
        Dim fileName As String = Application.StartupPath & "\test.csv"

        fileDialog.DefaultExt = "csv"
        fileDialog.FileName = PassEntryName

        fileDialog.CheckFileExists = False
        fileDialog.InitialDirectory = Application.StartupPath
        fileDialog.Filter = "CSV Files (*.csv)|*.csv|All files (*.*)|*.*"
        fileDialog.Title = title
        If fileDialog.ShowDialog() <> DialogResult.OK Then Return Nothing

        If fileDialog.FileName <> Nothing Then
            fileName = fileDialog.FileName
        End If

        Return fileName
    End Function

    Private Sub ExpGrid_ButtonClicked(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles ExpGrid.ButtonClicked

        ' Only the check box in the select-all row acts on the others; clicks in other rows change
        ' just their own box.
        If e.Row = 0 And e.Column = 0 Then
            Dim iCnt As Integer
            For iCnt = 1 To ExpGrid_Sheet1.Rows.Count - 1
                ' Copies the active (clicked) cell's value to every column row, so one click
                ' checks or clears all of them.
                ExpGrid_Sheet1.Cells(iCnt, 0).Value = ExpGrid_Sheet1.ActiveCell.Value
            Next
        End If
    End Sub

    Private Sub frmExport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Removes the select-all row that ConfExpGrid inserts at load, so ExpGrid goes back to
        ' holding only column rows.
        ExpGrid_Sheet1.Rows.Remove(0, 1)
    End Sub
    ''' <summary>
    ''' Applies the clsCustColor palette to the panels, label, buttons and grid, and always returns
    ''' True.
    ''' </summary>
    Public Function SetColor() As Boolean

        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        lblExpDet.ForeColor = clsCustColor.Label_ForeColor
        lblExpDet.BackColor = clsCustColor.Label_BackColor
        Me.Panel3.BackColor = clsCustColor.ActionBar_BackColor

        Me.btnExport.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnExport.BackColor = clsCustColor.ActionButton_BackColor

        Me.btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(Me.ExpGrid)

        Return True
    End Function

End Class
