Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports FarPoint.Excel

Imports CommonFunctions
Imports CommonFunctions.Utility


Partial Public Class frmMarketwatch
    Inherits System.Windows.Forms.Form

    'Form specific items. 

    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim expfrm_MW As New frmExport
        Dim i As Integer
        Dim MWColArrIdx As Integer
        Dim newcol As DataColumn = New DataColumn
        Dim Newrow As DataRow
        Dim ColumNameTable As New DataTable
        Dim ExportTbl As New DataTable
        Dim k As Integer

        ' frmExport here is the default form instance; every setting below and the ShowDialog use
        ' that one instance.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " + FormName + " in XML Format......."

        'Generate column heading
        newcol = New DataColumn
        ' The blank-named first column holds the export tick box, set to True below.
        newcol.ColumnName = " "
        ColumNameTable.Columns.Add(newcol)


        newcol = New DataColumn
        newcol.ColumnName = "ColName"
        newcol.DataType = System.Type.GetType("System.String")
        newcol.MaxLength = 50
        ColumNameTable.Columns.Add(newcol)
        ' Walks display positions in order, so names come out in on-screen column order; positions
        ' with no column (-1) and hidden columns are skipped.
        For i = 0 To Init.MWColArr.Length - 1
            MWColArrIdx = Utility.MWArrFindByCurrIdx(i)
            If MWColArrIdx <> -1 Then
                If Init.MWColArr(MWColArrIdx).ColVisible = True Then
                    Newrow = ColumNameTable.NewRow
                    Newrow.Item("ColName") = Init.MWColArr(MWColArrIdx).ColName
                    ColumNameTable.Rows.Add(Newrow)
                End If
            End If
        Next i

        'generate col data.
        'The table created is a standard DataTable. The original data table that leads the marketwatch
        'is info table which contains the data associated with this marketwatch in the db table.
        'We put it in another table so we can change its itemname to its corresponding name
        'of the item displayed. That way when that column got renamed by the Stingray Grid, in the 
        'excel cell it will displayed the user desired column name.

        'Copy the contain from the tmpdataview to standard datable
        ExportTbl = tmpDataView.ToTable()

        'If this marketwatch does not include empty line, then we further truncated those non-active row too.
        Dim ActiveGridSheet As SheetView
        ActiveGridSheet = MainGrid.Sheets(0)
        Dim PassIndex As Integer
        ' Hidden grid rows are dropped from the export by matching their ContractId text from
        ' MWColArr entry 2. Each hidden row removes at most the first matching table row; a row
        ' with no match removes nothing.
        For i = ActiveGridSheet.Rows.Count - 1 To 0 Step -1
            If ActiveGridSheet.Rows(i).Visible = False Then
                PassIndex = -1
                For k = 0 To ExportTbl.Rows.Count - 1
                    If ActiveGridSheet.Cells(i, Init.MWColArr(2).ColCurrIdx).Text = ExportTbl.Rows(k).Item("ContractId") Then
                        PassIndex = k
                        Exit For
                    End If
                Next k
                If PassIndex <> -1 Then
                    ' RemoveAt shifts later table indexes, which is harmless because the inner
                    ' search starts again from 0 for each grid row.
                    ExportTbl.Rows.RemoveAt(PassIndex)
                End If
            End If
        Next i

        With frmExport
            'Assign the content to data grid 
            .ExpGrid.Sheets(0).DataSource = ColumNameTable

            'check all the column by default
            For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(i, 0).Value = True
            Next

            .PassEntryName = FormName
            ' The preview grid and tmpPassTbl refer to the same filtered table.
            .NewExpGrid.Sheets(0).DataSource = ExportTbl

            'Export as XML only
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = ExportTbl
        End With

        'Load and display form
        frmExport.ShowDialog()

    End Sub
    Private Sub udZoomFactor_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udZoomFactor.ValueChanged
        MainGrid.ZoomFactor = CSng(udZoomFactor.Value)
    End Sub

    Private Sub lblZoom_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblZoom.LinkClicked
        ' Raises ValueChanged, which puts the grid back to 100% zoom.
        udZoomFactor.Value = 1
    End Sub

    Private Sub cmbFrozenColumns_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFrozenColumns.SelectedIndexChanged
        Dim tmpCount As Integer
        Dim i As Integer
        i = 0
        tmpCount = 0
        ' SelectedIndex counts visible columns only, so hidden columns in between are added to the
        ' frozen count. With column 1 hidden and index 2 chosen, columns 0 and 2 are counted and
        ' FrozenColumnCount becomes 3.
        While tmpCount < cmbFrozenColumns.SelectedIndex
            If MainGrid.ActiveSheet.Columns.Item(i).Visible = True Then
                tmpCount = tmpCount + 1
            End If
            i = i + 1
        End While

        MainGrid.ActiveSheet.FrozenColumnCount = i

        ' Index 0 means nothing frozen and keeps single-cell selection; any frozen columns switch
        ' the sheet to whole-row selection.
        If cmbFrozenColumns.SelectedIndex = 0 Then
            MainGrid.ActiveSheet.OperationMode = OperationMode.SingleSelect
        Else
            MainGrid.ActiveSheet.OperationMode = OperationMode.RowMode
        End If
    End Sub

    Private Sub mnuUnfreezeCols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnfreezeCols.Click
        MainGrid.ActiveSheet.FrozenColumnCount = 0
        MainGrid.ActiveSheet.OperationMode = OperationMode.SingleSelect
    End Sub

    Private Sub mnuSeriesSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeriesSel.Click
        'Series Selection  

        Dim frmWMConf As New frmWMConfig
        Dim newFormName As String
        Dim strName As String
        Dim strNewName As String

        newFormName = Me.Text
        ' Titles of 14 characters or fewer open nothing. Otherwise the first 14 and last 2
        ' characters are dropped: a 30-character title yields its characters 15 to 28, trimmed.
        If Len(newFormName) > 14 Then
            strName = Trim(Microsoft.VisualBasic.Right(newFormName, Len(newFormName) - 14))
            strNewName = Trim(Microsoft.VisualBasic.Left(strName, Len(strName) - 2))

            ' The dialog is filled before the name check, so it is populated even when it is then
            ' refused.
            FillWMConfGeneralTab(frmWMConf)
            FillWMConfSeriesGrid(frmWMConf)
            FillWMConfColor(frmWMConf)
            FillWMConfColSel(frmWMConf)
            ' Tab 1 is the series tab.
            frmWMConf.TabControl1.SelectedIndex = 1

            ' The reserved default watch cannot be edited here; the message is shown instead of
            ' the dialog.
            If strNewName <> "WELLAFEN Default" Then
                ' Gives the dialog a reference back to this window.
                frmWMConf.tmpfrmMW = Me


                frmWMConf.ShowDialog()
            Else
                MsgBox(IXTAVELDfltMsg, MsgBoxStyle.Critical)
            End If
        End If

    End Sub

    Public Function FillWMConfSeriesGrid(ByVal tmpWMConf As frmWMConfig)
        Dim i As Integer

        Dim newcol As DataColumn = New DataColumn
        Dim Newrow As DataRow
        Dim EntryTable As New DataTable

        'Generate data
        newcol = New DataColumn
        ' The unnamed, untyped first column carries the tick box.
        newcol.ColumnName = " "
        EntryTable.Columns.Add(newcol)

        newcol = New DataColumn
        newcol.ColumnName = "ContractType"
        newcol.DataType = System.Type.GetType("System.String")
        newcol.MaxLength = 10
        EntryTable.Columns.Add(newcol)

        newcol = New DataColumn
        newcol.ColumnName = "ContractCode"
        newcol.DataType = System.Type.GetType("System.String")
        newcol.MaxLength = 25
        EntryTable.Columns.Add(newcol)

        newcol = New DataColumn
        newcol.ColumnName = "ContractId"
        newcol.DataType = System.Type.GetType("System.String")
        newcol.MaxLength = 10
        EntryTable.Columns.Add(newcol)

        newcol = New DataColumn
        newcol.ColumnName = "MastName"
        newcol.DataType = System.Type.GetType("System.String")
        newcol.MaxLength = 50
        EntryTable.Columns.Add(newcol)

        'Empty the temp table just in case.
        EntryTable.Rows.Clear()

        ' One row per grid row, hidden rows included, so SeriesGrid row i matches MainGrid row i
        ' until the sort below.
        For i = 0 To MainGrid.Sheets(0).Rows.Count - 1
            Newrow = EntryTable.NewRow
            ' MWColArr entries 0, 1, 2 and 21 supply type, code, id and MastName, each read at its
            ' current display position.
            Newrow.Item("ContractType") = MainGrid.Sheets(0).Cells(i, Init.MWColArr(0).ColCurrIdx).Text
            Newrow.Item("ContractCode") = MainGrid.Sheets(0).Cells(i, Init.MWColArr(1).ColCurrIdx).Text
            Newrow.Item("ContractId") = MainGrid.Sheets(0).Cells(i, Init.MWColArr(2).ColCurrIdx).Text
            Newrow.Item("MastName") = MainGrid.Sheets(0).Cells(i, Init.MWColArr(21).ColCurrIdx).Text
            EntryTable.Rows.Add(Newrow)
        Next


        'Load tmpWMConf with data and set highlight buttons
        With tmpWMConf

            'Prepare the passing series code grid first
            .SeriesGrid.Sheets(0).DataSource = EntryTable

            ' Must run before the sort below, because the tick is chosen by MainGrid row index.
            For i = 0 To .SeriesGrid.Sheets(0).Rows.Count - 1
                If MainGrid.Sheets(0).Rows(i).Visible = True Then
                    .SeriesGrid.Sheets(0).Cells(i, 0).Value = True
                Else
                    .SeriesGrid.Sheets(0).Cells(i, 0).Value = False
                End If
            Next


            If TouchLineActFlag = True Then
                .TouchActSr = True 'indicate user has check active for touch line
            Else
                .TouchActSr = False 'if the track active is unchecked then when add new series, we should also add it untouch for the series grid
            End If


            'It is important that we resort of the series grid first before we overwrite the datasource 
            '2 columns(data of the grid) variable collected by the series grid is used all over the sub routine,
            'user might want to reposition the series but since we do not re-sort it, it would still pass the 
            '2 columns variable in an order understandable by the series grid only but not the newly modified grid.
            'So that it would cause confusion. That's why it is important that we resort the grid.

            'Added on 3 march 2005 to sort the datagrid based on its column 2
            .SeriesGrid.Sheets(0).AutoSortColumn(2)
            'Pass the content to series grid
            .PassEntryName = FormName
            ' The same EntryTable instance is bound here and kept as tmpPassTbl.
            .NewSeriesGrid.Sheets(0).DataSource = EntryTable
            'Use for checking if user click on Update at General Tab
            .tmpPassTbl = EntryTable
        End With
    End Function

    Private Sub mnuColorSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColorSel.Click
        'Series Color 
        'since it uses the existing framework, therefore, we will need to open the config page. But the focus will be on tab page 3

        Dim frmWMConf As New frmWMConfig
        Dim newFormName As String
        Dim strName As String
        Dim strNewName As String

        newFormName = Me.Text
        If Len(newFormName) > 14 Then
            strName = Trim(Microsoft.VisualBasic.Right(newFormName, Len(newFormName) - 14))
            strNewName = Trim(Microsoft.VisualBasic.Left(strName, Len(strName) - 2))

            FillWMConfGeneralTab(frmWMConf)
            FillWMConfSeriesGrid(frmWMConf)
            FillWMConfColor(frmWMConf)
            FillWMConfColSel(frmWMConf)
            ' Tab 2 is the colour tab.
            frmWMConf.TabControl1.SelectedIndex = 2

            With frmWMConf
                If DefFlag = True Then
                    .SetDef = True
                Else
                    .SetDef = False
                End If
            End With

            If strNewName <> "WELLAFEN Default" Then
                frmWMConf.tmpfrmMW = Me

                frmWMConf.ShowDialog()
            Else
                MsgBox(IXTAVELDfltMsg, MsgBoxStyle.Critical)
            End If
        End If

    End Sub


    Public Function FillWMConfColor(ByVal tmpWMConf As frmWMConfig)
        Dim i As Integer
        Dim j As Integer
        Dim tmpArr() As String
        Dim DefBtn As New ButtonCellType
        Dim ChgColorBtn1 As New ButtonCellType
        Dim ChgColorBtn2 As New ButtonCellType
        Dim ChgColorBtn3 As New ButtonCellType
        Dim ChgColorBtn4 As New ButtonCellType
        Dim ChgColorBtn5 As New ButtonCellType


        With tmpWMConf
            .PassEntryName = FormName
            With .ColorGrid.Sheets(0)
                If MarketModiFlag = True Then
                    ' Always reads 31 entries, so ColorArr must hold at least indexes 0 to 30.
                    ' Each entry is comma separated with at least 22 fields: 0 and 1 are texts, 2
                    ' to 10 are fore colours and 11 to 19 back colours as RGB triples for columns
                    ' 4, 7 and 10, and 21 is the tick flag.
                    For i = 0 To 30
                        tmpArr = ColorArr(i).Split(",")
                        .Cells(i, 0).Text = tmpArr(0).ToString
                        .Cells(i, 1).Text = tmpArr(1).ToString

                        '22 April 2008 to get rid of all the transparent.
                        If .Cells(i, 0).Text <> "" And .Cells(i, 1).Text <> "" Then
                            .Cells(i, 4).ForeColor = System.Drawing.Color.FromArgb(Val(tmpArr(2)), Val(tmpArr(3)), Val(tmpArr(4)))
                            .Cells(i, 7).ForeColor = System.Drawing.Color.FromArgb(Val(tmpArr(5)), Val(tmpArr(6)), Val(tmpArr(7)))

                            .Cells(i, 10).ForeColor = System.Drawing.Color.FromArgb(Val(tmpArr(8)), Val(tmpArr(9)), Val(tmpArr(10)))

                            ' Any component outside 0 to 255 makes FromArgb throw.
                            .Cells(i, 4).BackColor = System.Drawing.Color.FromArgb(Val(tmpArr(11)), Val(tmpArr(12)), Val(tmpArr(13)))
                            .Cells(i, 7).BackColor = System.Drawing.Color.FromArgb(Val(tmpArr(14)), Val(tmpArr(15)), Val(tmpArr(16)))
                            .Cells(i, 10).BackColor = System.Drawing.Color.FromArgb(Val(tmpArr(17)), Val(tmpArr(18)), Val(tmpArr(19)))

                        End If

                        ' Any value other than "Y", including "y", leaves the box cleared.
                        If tmpArr(21).ToString = "Y" Then
                            .Cells(i, 11).Value = True
                        Else
                            .Cells(i, 11).Value = False
                        End If
                    Next i

                End If
            End With
        End With
    End Function

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim i As Integer
        Dim newFormName As String
        Dim strName As String
        Dim strNewName As String
        ' User clicks Conf, Marketwatch Setting
        Dim frmWMConf As New frmWMConfig

        newFormName = Me.Text
        If Len(newFormName) > 14 Then
            strName = Trim(Microsoft.VisualBasic.Right(newFormName, Len(newFormName) - 14))
            strNewName = Trim(Microsoft.VisualBasic.Left(strName, Len(strName) - 2))

            FillWMConfGeneralTab(frmWMConf)
            FillWMConfSeriesGrid(frmWMConf)
            FillWMConfColor(frmWMConf)
            FillWMConfColSel(frmWMConf)

            'Show form
            frmWMConf.TabControl1.SelectedIndex = 0

            If strNewName <> "WELLAFEN Default" Then
                frmWMConf.tmpfrmMW = Me

                frmWMConf.ShowDialog()
            Else
                MsgBox(IXTAVELDfltMsg, MsgBoxStyle.Critical)
            End If
        End If
        frmWMConf.Dispose()

    End Sub

    Public Function FillWMConfGeneralTab(ByVal tmpWMConf As frmWMConfig)
        'Pass sort option to the config form during initialization. 
        'Combo box of sort index in MW only get set by frmMWConfig
        'If user reconfigures the MW through frmMWConfig, then the focus
        'will be on General Tab  
        'Default as no sort 
        Dim UserSysFont As String
        Dim UserSysFontType As String
        Dim UserSysFontSize As String

        With tmpWMConf
            .SortStr1 = ""
            .SortStr2 = ""
            .SortStr3 = ""
            .SortStr4 = ""

            ' No selection leaves the sort string empty.
            If ToolStripComboBox1.SelectedItem Is Nothing = False Then
                .SortStr1 = ToolStripComboBox1.SelectedItem.ToString
            End If
            If ToolStripComboBox2.SelectedItem Is Nothing = False Then
                .SortStr2 = ToolStripComboBox2.SelectedItem.ToString
            End If
            If ToolStripComboBox3.SelectedItem Is Nothing = False Then
                .SortStr3 = ToolStripComboBox3.SelectedItem.ToString
            End If
            If ToolStripComboBox4.SelectedItem Is Nothing = False Then
                .SortStr4 = ToolStripComboBox4.SelectedItem.ToString
            End If

            If MarketModiFlag = True Then
                .ModiFlag = True
            Else
                .ModiFlag = False
            End If


            .PassEntryName = FormName


            'assigning the common info
            .txtMWName.Text = MarketWatchName

            'Populate tmpWMConf's datafields with current MW Setting options

            'Populate the color by first constructing another empty frame and store all the default color: 
            'pictureboxfc and pictureboxbg, to be use later
            .lblHBG.BackColor = MainGrid.Sheets(0).ColumnHeader.DefaultStyle.BackColor
            ' The labels act as colour swatches, so fore colours are stored in their BackColor.
            .lblHDFG.BackColor = MainGrid.Sheets(0).ColumnHeader.DefaultStyle.ForeColor

            .lblSRowFG.BackColor = MainGrid.Sheets(0).SelectionForeColor
            .lblSRowBG.BackColor = MainGrid.Sheets(0).SelectionBackColor

            ' AlternatingRows 0 and 1 are the two alternating row styles.
            .lblForeColor.BackColor = MainGrid.Sheets(0).AlternatingRows(0).ForeColor
            .lblBackColor.BackColor = MainGrid.Sheets(0).AlternatingRows(0).BackColor

            .lblERowFG.BackColor = MainGrid.Sheets(0).AlternatingRows(1).ForeColor
            .lblERBG.BackColor = MainGrid.Sheets(0).AlternatingRows(1).BackColor

            .udFrozenCl.Value = MainGrid.Sheets(0).FrozenColumnCount
            ' NumericUpDown throws if the zoom factor lies outside that control's Minimum and
            ' Maximum.
            .udZoomFactor.Value = MainGrid.ZoomFactor

            'As SpreadGrid does not support multiple font, we just take the first's font
            If MainGrid.Sheets(0).DefaultStyle.Font Is Nothing Then
                Dim tmpFont As Font
                tmpFont = New Font("Arial", 8.25, FontStyle.Regular)
                UserSysFontType = Init.mwDefaultFont.Name.ToString
                UserSysFontSize = Init.mwDefaultFont.Style.ToString
                UserSysFont = Init.mwDefaultFont.Size.ToString
            Else
                UserSysFontType = MainGrid.Sheets(0).DefaultStyle.Font.Name
                UserSysFontSize = MainGrid.Sheets(0).DefaultStyle.Font.Style.ToString
                UserSysFont = MainGrid.Sheets(0).DefaultStyle.Font.Size.ToString
            End If

            ' Shows name, style and size in that order despite the variable names; an 8.25 pt
            ' regular Arial font reads "Arial, Regular, 8.25".
            .lblFont.Text = UserSysFontType & ", " & UserSysFontSize & ", " & UserSysFont

            If DefFlag = True Then
                .SetDef = True
            Else
                .SetDef = False
            End If

            If BlankLineFlag = True Then
                .Bline = True
            Else
                .Bline = False
            End If
        End With
    End Function

    Private Sub BCastRouteObj_UMSArrived(ByVal UMSType As Integer) Handles BCastRouteObj.UMSArrived
        Dim CmdByte() As Byte
        Dim SerialNo As Integer
        Dim TmpStr As String
        SerialNo = -1
        CmdByte = BCastRouteObj.Fetch()

        ' No message is decoded in this handler; the raw bytes are queued with their full length.
        PostBCastFetchArr.CQ_Append(CmdByte, CmdByte.GetLength(0))

        ' Type 1707 also increments Start.Var3; all other types are only queued.
        If UMSType = 1707 Then
            Start.Var3 = Start.Var3 + 1
        End If

    End Sub

    ''' <summary>
    ''' BeforeFlag is untyped and read as a Boolean.
    ''' </summary>
    Public Function ResetUpdtTmpTable(ByVal BeforeFlag)
        Dim ColIdx As Integer
        Dim RowIdx As Integer
        Dim tmpSeriesId As Integer
        Dim PassRowIdx As Integer
        Dim PassIdx As Integer
        Dim tmpBkColor As Color
        Dim tmpFgColor As Color

        ' True clears the cell colours of every stored row back to the sheet default and
        ' refreshes; False reapplies the colours kept in SeriesIdArr. Rows whose series is no
        ' longer in the grid (-1) are skipped.
        If BeforeFlag Then
            'If Marketwatch contain empty line then LastSeriesIdArr will be -1 indicate unallocate memeory for the LastSeriesIdArr array
            '13 May 2008
            If LastSeriesIdArr <> -1 Then
                For RowIdx = 0 To LastSeriesIdArr
                    tmpSeriesId = SeriesIdArr(RowIdx, 0, 0)
                    PassRowIdx = FindSeriesIdRow(tmpSeriesId)
                    ' Writes back the same id, so the array content is unchanged.
                    SeriesIdArr(RowIdx, 0, 0) = tmpSeriesId
                    Select Case PassRowIdx
                        Case -1
                        Case Else
                            With MainGrid.Sheets(0)
                                For ColIdx = 0 To .ColumnCount - 1
                                    .Cells(PassRowIdx, ColIdx).ResetForeColor()
                                    .Cells(PassRowIdx, ColIdx).ResetBackColor()
                                Next ColIdx
                            End With
                    End Select
                Next
            End If
            MainGrid.Refresh()
        Else
            'If Marketwatch contain empty line then LastSeriesIdArr will be -1 indicate unallocate memeory for the LastSeriesIdArr array
            '13 May 2008
            If LastSeriesIdArr <> -1 Then
                For RowIdx = 0 To LastSeriesIdArr
                    tmpSeriesId = SeriesIdArr(RowIdx, 0, 0)
                    PassRowIdx = FindSeriesIdRow(tmpSeriesId)
                    SeriesIdArr(RowIdx, 0, 0) = tmpSeriesId
                    Select Case PassRowIdx
                        Case -1
                        Case Else
                            With MainGrid.Sheets(0)
                                For ColIdx = 1 To SeriesIdArr.GetLength(1) - 2
                                    ' Slot ColIdx of SeriesIdArr feeds grid column ColIdx - 1,
                                    ' with layer 0 as back colour and layer 1 as fore colour. With
                                    ' GetLength(1) = 5, slots 1 to 3 paint columns 0 to 2; slot 0
                                    ' is the series id and the last slot is not applied.
                                    .Cells(PassRowIdx, ColIdx - 1).BackColor = SeriesIdArr(RowIdx, ColIdx, 0)
                                    .Cells(PassRowIdx, ColIdx - 1).ForeColor = SeriesIdArr(RowIdx, ColIdx, 1)
                                Next ColIdx
                            End With
                    End Select
                Next
            End If
        End If
    End Function

    Public Function UpdtTmpTable_CP(ByVal PassSeriesId As Integer)
        Dim CRowIdx As Integer
        Dim MWRowIdx As Integer

        Dim CpSeriesIdRowidx As DataRow()
        CRowIdx = Utility.FindSeriesId(PassSeriesId)

        'Get row idx for this marketwatch array. So that we can refer this entry as positioning in tmpTable
        MWRowIdx = FindSeriesIdRow(PassSeriesId)

        ' Only positive indexes are updated; -1 and 0 leave tmpTable untouched.
        If CRowIdx > 0 Then
            ' Select returns an empty array when no row has this ContractId, and (0) then throws.
            ' The stored price is MWArr ClosePrice over SeriesArr PriceDenom at the same index,
            ' e.g. 12345 / 100 = 123.45.
            CpSeriesIdRowidx = tmpTable.Select("ContractId=" + PassSeriesId.ToString)   'Transferred to a temp table in order to aviod very detail improvement
            'After obtaining the CpSeriesIdRowidx, then passing to update array MWArr and directly update the tmpTable
            CpSeriesIdRowidx(0).Item("ClosePrice") = Init.MWArr(CRowIdx).ClosePrice / Init.SeriesArr(CRowIdx).PriceDenom
        End If
    End Function
End Class
