' A dialog that lets the user choose which columns of a DataTable go into an Excel or XML export.
' On load it colours the controls and lays out ExpGrid as a checkbox column beside a locked name
' column. On confirm it binds tmpPassTbl to NewExpGrid, right- or left-aligns each header by data
' type, then drops every column whose ExpGrid row is unchecked before saving. Row i of ExpGrid
' must stand for column i of NewExpGrid, because removal goes by that shared index. The caller
' sets tmpPassTbl and one export flag before showing the form.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Excel
Public Class frmColumnSel
    Public PassEntryName As String
    ''' <summary>
    ''' ExportGrid tests these in the order ExcelFlag, ExcelWithHDFlag, XMLFlag and acts on the
    ''' first that is True; with none set, nothing is saved.
    ''' </summary>
    Public ExcelFlag, XMLFlag, ExcelWithHDFlag As Boolean
    ''' <summary>
    ''' Table bound to NewExpGrid on confirm; each grid column's DataField must name one of its
    ''' columns, or the type lookup fails.
    ''' </summary>
    Public tmpPassTbl As DataTable

    ''' <summary>
    ''' Column indices of ExpGrid: SelFlag is 0, ColName is 1, and TotCols (2) is the column count.
    ''' </summary>
    Enum cExpGrid
        SelFlag = 0
        ColName
        TotCols
    End Enum
    Enum cNewExpGrid
        SelFlag = 0
        ColName
        TotCols
    End Enum

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds a one-row header, with a narrow blank-titled checkbox column (30 wide) and a wide
    ''' "Column Name" column (300 wide).
    ''' </summary>
    Public Function ConfExpGrid()
        Dim CheckBoxCellType As New CheckBoxCellType
        Dim mSheet As SheetView = ExpGrid.Sheets(0)

        mSheet.ColumnHeader.RowCount = 1
        mSheet.ColumnHeader.Cells(0, cExpGrid.SelFlag).Text = " "
        mSheet.ColumnHeader.Cells(0, cExpGrid.SelFlag).HorizontalAlignment = CellHorizontalAlignment.Center
        mSheet.ColumnHeader.Cells(0, cExpGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
        mSheet.Columns(cExpGrid.SelFlag).Width = 30
        mSheet.Columns(cExpGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
        mSheet.ColumnHeader.Cells(0, cExpGrid.ColName).Text = "Column Name"
        mSheet.ColumnHeader.Cells(0, cExpGrid.ColName).HorizontalAlignment = CellHorizontalAlignment.Left
        mSheet.ColumnHeader.Cells(0, cExpGrid.ColName).VerticalAlignment = CellVerticalAlignment.Center
        mSheet.Columns(cExpGrid.ColName).Width = 300
        mSheet.Columns(cExpGrid.ColName).VerticalAlignment = CellVerticalAlignment.Center
        mSheet = Nothing


        Utility.SetGridRow(ExpGrid, 0)
        With ExpGrid.Sheets(0)
            ' Only the checkbox column is left editable, so the user can tick rows but cannot
            ' change the names.
            .Columns(cExpGrid.SelFlag).Locked = False
            .Columns(cExpGrid.SelFlag).CellType = CheckBoxCellType
            .Columns(cExpGrid.ColName).Locked = True
        End With

    End Function

    ''' <summary>
    ''' Repeats the steps of ConfExpGrid, using cExpGrid indices on ExpGrid.
    ''' </summary>
    Public Function ConfNewExpGrid()
        Dim CheckBoxCellType As New CheckBoxCellType
        Dim mSheet As SheetView = ExpGrid.Sheets(0)

        mSheet.ColumnHeader.RowCount = 1
        mSheet.ColumnHeader.Cells(0, cExpGrid.SelFlag).Text = " "
        mSheet.ColumnHeader.Cells(0, cExpGrid.SelFlag).HorizontalAlignment = CellHorizontalAlignment.Center
        mSheet.ColumnHeader.Cells(0, cExpGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
        mSheet.Columns(cExpGrid.SelFlag).Width = 30
        mSheet.Columns(cExpGrid.SelFlag).VerticalAlignment = CellVerticalAlignment.Center
        mSheet.ColumnHeader.Cells(0, cExpGrid.ColName).Text = "Column Name"
        mSheet.ColumnHeader.Cells(0, cExpGrid.ColName).HorizontalAlignment = CellHorizontalAlignment.Left
        mSheet.ColumnHeader.Cells(0, cExpGrid.ColName).VerticalAlignment = CellVerticalAlignment.Center
        mSheet.Columns(cExpGrid.ColName).Width = 300
        mSheet.Columns(cExpGrid.ColName).VerticalAlignment = CellVerticalAlignment.Center
        mSheet = Nothing


        Utility.SetGridRow(ExpGrid, 0)
        With ExpGrid.Sheets(0)
            .Columns(cExpGrid.SelFlag).Locked = False
            .Columns(cExpGrid.SelFlag).CellType = CheckBoxCellType
            .Columns(cExpGrid.ColName).Locked = True
        End With

    End Function


    Private Sub frmExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Colours are set before the grid layout, and SetColor also applies the grid skin to
        ' ExpGrid.
        Call SetColor()
        Call ConfExpGrid()
    End Sub

    ''' <summary>
    ''' Binding happens here rather than on load, so NewExpGrid gets one column per table column
    ''' just before export.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirm.Click
        Dim cnt As Integer
        NewExpGrid.DataSource = tmpPassTbl
        For cnt = 0 To NewExpGrid.Sheets(0).Columns.Count - 1
            ' Headers of String or DateTime columns are left-aligned and those of Int32 or Decimal
            ' right-aligned; any other type keeps its default alignment.
            If tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(cnt).DataField).DataType.ToString = "System.String" Or tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(cnt).DataField).DataType.ToString = "System.DateTime" Then
                NewExpGrid.Sheets(0).ColumnHeader.Cells(0, cnt).HorizontalAlignment = CellHorizontalAlignment.Left
            ElseIf tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(cnt).DataField).DataType.ToString = "System.Int32" Or tmpPassTbl.Columns(NewExpGrid.Sheets(0).Columns(cnt).DataField).DataType.ToString = "System.Decimal" Then
                NewExpGrid.Sheets(0).ColumnHeader.Cells(0, cnt).HorizontalAlignment = CellHorizontalAlignment.Right
            End If
        Next
        Call ExportGrid(NewExpGrid)
        ' Reuses the cancel handler to close the form once the export has been tried, whether or
        ' not a file was chosen.
        Call btnCancel_Click(sender, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Removes the unchecked columns from tmpabc, saves it in the format picked by the flags, and
    ''' then unbinds NewExpGrid.
    ''' </summary>
    Public Function ExportGrid(ByVal tmpabc As FarPoint.Win.Spread.FpSpread)
        Dim i As Integer
        Dim ExpFileName As String
        Dim ExpXMLFileName As String

        Dim fpRoot As String = "fpRoot"
        Dim fpRow As String = "fpRow"

        ' The loop runs from the last row down, so removing column i leaves the indices of the
        ' columns still to be checked unchanged; e.g. with rows 1 and 3 unchecked out of 0 to 3,
        ' column 3 goes first and column 1 is still at index 1.
        For i = ExpGrid.Sheets(0).Rows.Count - 1 To 0 Step -1
            If ExpGrid.Sheets(0).Cells(i, 0).Value = False Then
                tmpabc.Sheets(0).Columns.Remove(i, 1)
            End If
        Next
        If ExcelFlag = True Then
            ExpFileName = ExportToExcelFile("Save Formatted Excel")
            ' An empty name means the dialog was cancelled, and no file is written.
            If ExpFileName <> "" Then tmpabc.SaveExcel(ExpFileName)
        ElseIf ExcelWithHDFlag = True Then
            ExpFileName = ExportToExcelFile("Save Formatted Excel")
            ' Same save as above, but with an explicit ExcelSaveFlags value passed to SaveExcel.
            If ExpFileName <> "" Then tmpabc.SaveExcel(ExpFileName, CType(4, ExcelSaveFlags))

        ElseIf XMLFlag = True Then
            ExpXMLFileName = ExportToFile("Save Formatted XML")
            ' Writes the first sheet as formatted XML, with fpRoot as the root element name and
            ' fpRow as the name for each row.
            If ExpXMLFileName <> "" Then fileXMLExport.ExportToXML(tmpabc.Sheets(0), ExpXMLFileName, fpRoot, fpRow, fileXMLExport.Flags.Formatted)
        End If

        ' Clearing the data source after the save undoes the binding made in btnExport_Click,
        ' including when no export ran.
        NewExpGrid.DataSource = Nothing
        NewExpGrid.Refresh()

    End Function


    ''' <summary>
    ''' Returns the chosen XML path; CheckFileExists is False, so a new file name is accepted.
    ''' </summary>
    Private Function ExportToFile(ByVal title As String) As String
        Dim sfdDialog As New SaveFileDialog
        Dim strDestPath As String

        strDestPath = Application.StartupPath & "\test.xml"

        sfdDialog.DefaultExt = "xml"
        sfdDialog.CheckFileExists = False
        sfdDialog.InitialDirectory = Application.StartupPath
        sfdDialog.Filter = "XML files (*.xml)|*.xml|All files (*.*)|*.*"
        sfdDialog.Title = title
        ' A cancelled dialog returns an empty string, and nothing is exported. An empty FileName,
        ' which Visual Basic treats as equal to Nothing, keeps the default path under the startup
        ' folder.
        If sfdDialog.ShowDialog() <> DialogResult.OK Then Return ""
        If sfdDialog.FileName <> Nothing Then
            strDestPath = sfdDialog.FileName
        End If

        Return strDestPath
    End Function


    ''' <summary>
    ''' Returns the chosen .xls path, or an empty string on cancel.
    ''' </summary>
    Private Function ExportToExcelFile(ByVal title As String) As String
        Dim sfdDialog As New SaveFileDialog
        Dim strDestPath As String

        strDestPath = Application.StartupPath & "\test.xls"

        sfdDialog.DefaultExt = "xls"
        sfdDialog.CheckFileExists = False
        sfdDialog.InitialDirectory = Application.StartupPath
        sfdDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
        sfdDialog.Title = title
        ' Same as ExportToFile, here with test.xls.
        If sfdDialog.ShowDialog() <> DialogResult.OK Then Return ""
        If sfdDialog.FileName <> Nothing Then
            strDestPath = sfdDialog.FileName
        End If

        Return strDestPath
    End Function

    ''' <summary>
    ''' Applies the shared label, action-bar and button colours and the grid skin; it always returns
    ''' True.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.ForeColor = clsCustColor.Label_ForeColor
        Panel2.BackColor = clsCustColor.Label_BackColor

        lblExpDet.ForeColor = clsCustColor.Label_ForeColor
        lblExpDet.BackColor = clsCustColor.Label_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnConfirm.ForeColor = clsCustColor.ActionButton_ForeColor
        btnConfirm.BackColor = clsCustColor.ActionButton_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(ExpGrid)
        Return True
    End Function
End Class
