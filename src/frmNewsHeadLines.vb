Imports System.IO
Public Class frmNewsHeadLines

    Public CurrReq As Integer

    ''' <summary>
    ''' Raises UMSArrived for incoming messages; CellDoubleClick sets this field to Nothing after a
    ''' dispatched request, which detaches that handler.
    ''' </summary>
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Compared in UMSArrived with the 4-byte number at offset 24 of a type 1605 message.
    ''' </summary>
    Dim PassPacketReplyId As Integer

    ''' <summary>
    ''' Data source of the grid's only sheet. Its column order matches cMainGrid, which KeyPress
    ''' relies on when it turns the active column index into a column name, and the export handlers
    ''' copy its schema.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Rebuilt by MakeNewsDetailsTable and set to Nothing by FillNewsQuery after the details dialog
    ''' closes.
    ''' </summary>
    Dim tmpNewsTable As DataTable
    ''' <summary>
    ''' Last active grid column seen by LeaveCell; a change of column clears the typed search
    ''' prefix.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    ''' <summary>
    ''' Passed to the export helpers and used in the export status text.
    ''' </summary>
    Dim FormName As String = "News HeadLines"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Set by FormClosing or by a matching UMSArrived message; it ends the wait loop in
    ''' CellDoubleClick, which then drops the pending reply node and returns.
    ''' </summary>
    Dim ExitFlag As Boolean
    Private PacketRequestId As Integer = 3007
    Private PacketReplyId As Integer = 3507
    'For Getting News Details
    Private NewsPacketRequestId As Int32 = 3051
    Private NewsPacketReplyId As Int32 = 3551
    Public Enum FldReply As Integer
        MsgType = 4
        MsgTag = 8
        RepCode = 12
        RepText = 16
        MemberCode = 56
        TraderCode = 63
        NoofRec = 70
        TotSize = 74
        PacketRepCount = 6
    End Enum
    Public Enum FldReplyDet As Integer
        NewsId = 0
        NewsPriority = 4
        NewsHeadline = 6
        StartTime = 46
        EndTime = 54
        TotSize = 62
    End Enum

    Public Enum NewsFldReply As Integer
        MsgType = 0
        MsgTag = 4
        NewsID = 8
        TotSize = 16
        PacketRepCount = 1
    End Enum

    Public Enum NewsFldReplyDet As Integer
        MsgType = 0
        MsgTag = 4
        ReplyCode = 8
        RepText = 12
        MemberCode = 52
        TraderCode = 59
        NewsId = 66
        NewsDetails = 70
        TimeStamp = 470
        TotSize = 478
    End Enum
    ''' <summary>
    ''' Grid column indices. The order must stay in step with the columns MakeNewsHeadLineTable
    ''' adds, and TotCols sets the sheet's column count; FillGridData writes the same positions as
    ''' the literal numbers 0 to 5.
    ''' </summary>
    Public Enum cMainGrid
        NewsDate = 0
        StartTime = 1
        HeadLines = 2
        EndTime = 3
        NewsPriority = 4
        NewsId = 5
        TotCols = 6
    End Enum

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pairs with setFormPosition in Load. ExitFlag ends a news details wait still running.
    ''' </summary>
    Private Sub frmNewsHeadLines_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ExitFlag = True
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Builds, binds and styles only the empty grid; rows arrive when Shown runs the refresh.
    ''' </summary>
    Private Sub frmNewsHeadLines_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MakeNewsHeadLineTable()
        setFormPosition(Me)
        SetColor()
    End Sub
    ''' <summary>
    ''' Defines the six tmpTable columns in cMainGrid order, then binds the table to sheet 0 with
    ''' auto-sort on every column (-1) and an initial sort on column 0. It empties the sheet and
    ''' applies ConfMainGrid. MaxLength is capped at 10 for the date, 8 for each time and 100 for
    ''' the headline.
    ''' </summary>
    Function MakeNewsHeadLineTable()

        Dim tmpColumn As System.Data.DataColumn
        tmpColumn = New System.Data.DataColumn

        tmpColumn = New System.Data.DataColumn
        tmpColumn.ColumnName = "Date"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 10
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New System.Data.DataColumn
        tmpColumn.ColumnName = "Time"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 8
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New System.Data.DataColumn
        tmpColumn.ColumnName = "NewsHeadLine"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 100
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New System.Data.DataColumn
        tmpColumn.ColumnName = "EndTimeStamp"
        tmpColumn.DataType = System.Type.GetType("System.String")
        tmpColumn.MaxLength = 8
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New System.Data.DataColumn
        tmpColumn.ColumnName = "NewsPriority"
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)

        tmpColumn = New System.Data.DataColumn
        tmpColumn.ColumnName = "NewsId"
        tmpColumn.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(tmpColumn)

        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        MainGrid.Sheets(0).AutoSortColumn(0)
        MainGrid.Sheets(0).RowCount = 0
        ConfMainGrid()
        ' Search tracking starts at column 0, matching a freshly built grid.
        LastCol = 0
    End Function

    ''' <summary>
    ''' Sets header text, widths, alignment and cell types for every cMainGrid column. Refresh and
    ''' grouping changes run it again, so each step must stay safe to repeat.
    ''' </summary>
    Function ConfMainGrid()
        Dim CellDateTime As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim CellDateTime1 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim CellDateTime2 As New FarPoint.Win.Spread.CellType.DateTimeCellType
        Dim objInputMap As New FarPoint.Win.Spread.InputMap

        ' Tab and Escape are mapped to no action in the grid's input map, so pressing them while
        ' the grid has focus does nothing there.
        objInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        objInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)
        objInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        objInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ' The date column shows a short date; the start and end time columns show a long time.
        CellDateTime2.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.ShortDate
        CellDateTime.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.LongTime
        CellDateTime1.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.LongTime

        With MainGrid.Sheets(0)
            .Columns.Count = cMainGrid.TotCols

            .ColumnHeader.RowCount = 1

            .ColumnHeader.Cells(0, cMainGrid.NewsDate).Text = "Date"
            .ColumnHeader.Cells(0, cMainGrid.NewsDate).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.NewsDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewsDate).Width = 100
            .Columns(cMainGrid.NewsDate).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewsDate).CellType = CellDateTime2

            .ColumnHeader.Cells(0, cMainGrid.StartTime).Text = "Time"
            .ColumnHeader.Cells(0, cMainGrid.StartTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.StartTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StartTime).Width = 100
            .Columns(cMainGrid.StartTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.StartTime).CellType = CellDateTime

            .ColumnHeader.Cells(0, cMainGrid.HeadLines).Text = "HeadLines"
            .ColumnHeader.Cells(0, cMainGrid.HeadLines).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.HeadLines).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.HeadLines).Width = 350
            .Columns(cMainGrid.HeadLines).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.EndTime).Text = "End Time"
            .ColumnHeader.Cells(0, cMainGrid.EndTime).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.EndTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' End time, priority and id are hidden with zero width but keep their cell data;
            ' CellDoubleClick reads the id from column NewsId.
            .Columns(cMainGrid.EndTime).Width = 0
            .Columns(cMainGrid.EndTime).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.EndTime).CellType = CellDateTime1
            .Columns(cMainGrid.EndTime).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.NewsPriority).Text = "News Priority"
            .ColumnHeader.Cells(0, cMainGrid.NewsPriority).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.NewsPriority).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewsPriority).Width = 0
            .Columns(cMainGrid.NewsPriority).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewsPriority).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.NewsId).Text = "News Id"
            .ColumnHeader.Cells(0, cMainGrid.NewsId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.NewsId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewsId).Width = 0
            .Columns(cMainGrid.NewsId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.NewsId).Visible = False

        End With

        SetGridRow(MainGrid, 0)
    End Function

    ''' <summary>
    ''' Ctrl+F opens the spread's own search dialog on the active sheet.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Incremental search: each typed character is appended to lblSearch, and the active row jumps
    ''' to the first row whose active-column value starts with that text. For string columns
    ''' tmpTable finds the match with a LIKE prefix filter, which ignores case under the DataTable
    ''' default. Sorting is ascending, so the alphabetically first match wins, and that full value
    ''' is then located in the grid. Other columns search the grid for the typed text directly.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim ActRow As Integer
        Dim ActCol As Integer
        Dim tmpFilter As String
        Dim ColName As String

        ' Assumes grid column i is tmpTable column i, as cMainGrid lays out.
        ColName = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName

        Select Case (e.KeyChar)

            Case (ChrW(Keys.Back))

                ' Backspace on an empty prefix does nothing; otherwise the shortened prefix is
                ' searched again, and a miss leaves the active row where it was.
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    If tmpTable.Columns(ColName).DataType.Name = "String" Then
                        Dim tmpArr() As DataRow

                        ' Quotes, wildcards and brackets are escaped so the typed text stays a
                        ' literal inside the LIKE pattern. The trailing * makes this a prefix match.
                        tmpFilter = ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' "

                        tmpArr = tmpTable.Select(tmpFilter, ColName & " Asc")
                        If tmpArr.Length > 0 Then
                            ' The value of the first sorted match is searched in the active column
                            ' only, from row 0 to the last row, and the found row becomes active.
                            MainGrid.Search(0, tmpArr(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                            MainGrid.Sheets(0).ActiveRowIndex = ActRow
                        End If
                    Else
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                        ' -1 means the search found nothing.
                        If (ActRow <> -1) Then
                            MainGrid.Sheets(0).ActiveRowIndex = ActRow
                        End If
                    End If
                End If

            Case Else

                ' Every other key, control characters included, is appended before searching.
                lblSearch.Text = lblSearch.Text & e.KeyChar

                If tmpTable.Columns(ColName).DataType.Name = "String" Then

                    Dim tmpArr() As DataRow

                    tmpFilter = ColName & " LIKE '" & EscapeLikeValue(lblSearch.Text) & "*' "

                    tmpArr = tmpTable.Select(tmpFilter, ColName & " Asc")
                    If tmpArr.Length > 0 Then
                        MainGrid.Search(0, tmpArr(0)(ColName), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                        MainGrid.Sheets(0).ActiveRowIndex = ActRow
                    Else
                        ' A keystroke with no match is removed again, so lblSearch always holds a
                        ' prefix that matched. With rows Market and Merger, typing M, a, x leaves
                        ' Ma, and the active row stays on Market.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If

                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, ActRow, ActCol)
                    If (ActRow <> -1) Then
                        MainGrid.Sheets(0).ActiveRowIndex = ActRow
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The prefix belongs to one column, so moving to a different column clears it; moving between
    ''' rows in the same column keeps it.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) _
            Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link text holds the toggle state: Apply Filter turns auto-filter on for every column and
    ''' relabels the link, and any other text turns it off.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Handles all six export menu items. It builds ExpTbl, a list of the three exportable columns
    ''' (Date, Time, HeadLines) with an untitled first column. It also builds NewExpTbl, a copy of
    ''' tmpTable's schema filled row by row with the text of grid columns 0 to 2. The clicked item,
    ''' FormName, ExpTbl and tmpTable then go to SetExportFlagTrue before the default frmExport
    ''' instance is shown.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click,
                                                                  MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click,
                                                                    ExportToHTMLToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click
        Dim ExpForm As New frmExport
        Dim ExpTblColl As New DataColumn 'ExportTableDefination
        Dim ExpTblRow As DataRow
        Dim ExpTbl As New DataTable
        Dim TblRowCnt As Integer = 0
        Dim NewtblRow As DataRow
        Dim NewExpTbl As New DataTable

        ExpTblColl = New DataColumn
        ExpTblColl.ColumnName = " "
        ExpTbl.Columns.Add(ExpTblColl)

        ExpTblColl = New DataColumn
        ExpTblColl.ColumnName = "ColName"
        ExpTblColl.DataType = System.Type.GetType("System.String")
        ExpTblColl.MaxLength = 50
        ExpTbl.Columns.Add(ExpTblColl)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "Date"
        ExpTbl.Rows.Add(ExpTblRow)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "Time"
        ExpTbl.Rows.Add(ExpTblRow)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "HeadLines"
        ExpTbl.Rows.Add(ExpTblRow)

        ' Copy followed by Rows.Clear keeps tmpTable's columns without its rows; the three hidden
        ' columns stay empty in each new row.
        NewExpTbl = tmpTable.Copy
        NewExpTbl.Rows.Clear()

        With MainGrid.Sheets(0)
            For TblRowCnt = 0 To .Rows.Count - 1
                NewtblRow = NewExpTbl.NewRow
                NewtblRow("Date") = .Cells(TblRowCnt, 0).Text
                NewtblRow("Time") = .Cells(TblRowCnt, 1).Text
                NewtblRow("NewsHeadLine") = .Cells(TblRowCnt, 2).Text
                NewExpTbl.Rows.Add(NewtblRow)
            Next
        End With

        SetExportFlagTrue(sender, FormName, ExpTbl, tmpTable)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sets up the default frmExport instance for XML export directly. Every row of its column list
    ''' is marked True in column 0, and the grid-text copy becomes both its grid data source and
    ''' tmpPassTbl. Only XMLFlag is set; the other format flags are cleared.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Cnt As Integer 'To Count no of tmprow
        Dim ExpForm As New frmExport
        Dim ExpTblColl As New DataColumn 'ExportTableDefination
        Dim ExpTblRow As DataRow
        Dim ExpTbl As New DataTable
        Dim TblRowCnt As Integer = 0
        Dim NewtblRow As DataRow
        Dim NewExpTbl As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."

        ExpTblColl = New DataColumn
        ExpTblColl.ColumnName = " "
        ExpTbl.Columns.Add(ExpTblColl)

        ExpTblColl = New DataColumn
        ExpTblColl.ColumnName = "ColName"
        ExpTblColl.DataType = System.Type.GetType("System.String")
        ExpTblColl.MaxLength = 50
        ExpTbl.Columns.Add(ExpTblColl)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "Date"
        ExpTbl.Rows.Add(ExpTblRow)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "Time"
        ExpTbl.Rows.Add(ExpTblRow)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "HeadLines"
        ExpTbl.Rows.Add(ExpTblRow)

        NewExpTbl = tmpTable.Copy
        NewExpTbl.Rows.Clear()

        With MainGrid.Sheets(0)
            For TblRowCnt = 0 To .Rows.Count - 1
                NewtblRow = NewExpTbl.NewRow
                NewtblRow("Date") = .Cells(TblRowCnt, 0).Text
                NewtblRow("Time") = .Cells(TblRowCnt, 1).Text
                NewtblRow("NewsHeadLine") = .Cells(TblRowCnt, 2).Text
                NewExpTbl.Rows.Add(NewtblRow)
            Next
        End With

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTbl
            ' Column 0 is the untitled column of ExpTbl, set to True in each of its three rows.
            For Cnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Cnt, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = NewExpTbl
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = NewExpTbl
        End With
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Same preparation as the XML export, but only ExcelWithHDFlag is set and the status text
    ''' names the Excel with headers format.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Cnt As Integer 'To Count no of tmprow
        Dim ExpForm As New frmExport
        Dim ExpTblColl As New DataColumn 'ExportTableDefination
        Dim ExpTblRow As DataRow
        Dim ExpTbl As New DataTable
        Dim TblRowCnt As Integer = 0
        Dim NewtblRow As DataRow
        Dim NewExpTbl As New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."

        ExpTblColl = New DataColumn
        ExpTblColl.ColumnName = " "
        ExpTbl.Columns.Add(ExpTblColl)

        ExpTblColl = New DataColumn
        ExpTblColl.ColumnName = "ColName"
        ExpTblColl.DataType = System.Type.GetType("System.String")
        ExpTblColl.MaxLength = 50
        ExpTbl.Columns.Add(ExpTblColl)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "Date"
        ExpTbl.Rows.Add(ExpTblRow)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "Time"
        ExpTbl.Rows.Add(ExpTblRow)

        ExpTblRow = ExpTbl.NewRow
        ExpTblRow("ColName") = "HeadLines"
        ExpTbl.Rows.Add(ExpTblRow)

        NewExpTbl = tmpTable.Copy
        NewExpTbl.Rows.Clear()

        With MainGrid.Sheets(0)
            For TblRowCnt = 0 To .Rows.Count - 1
                NewtblRow = NewExpTbl.NewRow
                NewtblRow("Date") = .Cells(TblRowCnt, 0).Text
                NewtblRow("Time") = .Cells(TblRowCnt, 1).Text
                NewtblRow("NewsHeadLine") = .Cells(TblRowCnt, 2).Text
                NewExpTbl.Rows.Add(NewtblRow)
            Next
        End With

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ExpTbl
            For Cnt = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Cnt, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = NewExpTbl
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = NewExpTbl
        End With
        frmExport.ShowDialog()

    End Sub
    ''' <summary>
    ''' ConfMainGrid runs first so the column setup is in place; FillGridData then replaces the row
    ''' count and cell text.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ConfMainGrid()
        FillGridData()
    End Sub

    ''' <summary>
    ''' Reads every line of DL_NEWS.dat under PathStr, sizes the sheet to the line count and fills
    ''' one row per line from its pipe-separated fields. Field 0 goes to NewsId, 1 to NewsPriority,
    ''' 2 to HeadLines, 3 to StartTime and 4 to EndTime. Each line needs at least five fields, or
    ''' the indexing throws, and the Finally block still closes the reader.
    ''' </summary>
    Private Sub FillGridData()

        Dim strPath As String = PathStr + "\DL_NEWS.dat"
        Dim sr As StreamReader
        Dim line As String
        Dim NewsArr As New ArrayList
        Dim i As Integer

        ' With no file the grid is not touched, and the success status below is still shown.
        If File.Exists(strPath) Then
            ' The reader is opened before Try so Finally always has an open reader to close.
            sr = New StreamReader(strPath)
            Try

            line = sr.ReadLine()

            Do While (Not line Is Nothing)
                NewsArr.Add(line)
                line = sr.ReadLine()
            Loop

            ' Setting the row count directly replaces the size left by an earlier refresh; an
            ' empty file gives zero rows.
            MainGrid.Sheets(0).Rows.Count = NewsArr.Count

            Dim HeadLineStr() As String
            Dim tmpHeadLine As String

            For i = 0 To NewsArr.Count - 1

                tmpHeadLine = NewsArr(i)
                HeadLineStr = tmpHeadLine.Split("|")

                ' The date column always gets today's date, not a value from the file.
                MainGrid.Sheets(0).Cells(i, 0).Text = Format(Now.Date, "dd-MM-yyyy")
                MainGrid.Sheets(0).Cells(i, 5).Text = (HeadLineStr(0)).ToString
                MainGrid.Sheets(0).Cells(i, 4).Text = (HeadLineStr(1)).ToString
                MainGrid.Sheets(0).Cells(i, 2).Text = (HeadLineStr(2)).ToString
                ' Mid is 1-based and takes characters 12 through 19, so a field
                ' ABCDEFGHIJKLMNOPQRST yields LMNOPQRS; a field shorter than 12 characters gives
                ' an empty string.
                MainGrid.Sheets(0).Cells(i, 1).Text = Mid(HeadLineStr(3).ToString, 12, 8)

                ' The end time is written only when field 4 is exactly 20 characters long;
                ' otherwise that hidden cell is not written.
                If HeadLineStr(4).Length = 20 Then
                    MainGrid.Sheets(0).Cells(i, 3).Text = Mid(HeadLineStr(4).ToString, 12, 8)
                End If

            Next

            Finally
                sr.Close()
            End Try

        End If
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get News Headlines Query Successfuly !")

    End Sub
    ''' <summary>
    ''' Fetches the message on every arrival, but only a type 1605 message whose 4-byte number at
    ''' offset 24 equals PassPacketReplyId sets ExitFlag, which ends a pending wait in
    ''' CellDoubleClick.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim ReplyArr() As Byte
        Dim ErrStr As String = ""

        ReplyArr = UMSRouteObj.Fetch

        If UMSType = 1605 And GetNumber(ReplyArr, 24, 4) = PassPacketReplyId Then
            ExitFlag = True
        End If
    End Sub

    ''' <summary>
    ''' Prints the current selection: the anchor and lead of the selection model give the start and
    ''' end column and row. The header carries MemberCd, TraderCd and the current date and time. A
    ''' disposed printopts form is recreated before this form is handed to it.
    ''' </summary>
    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        With pi
            .ColStart = MainGrid.ActiveSheet.Models.Selection.AnchorColumn 'Str_Index
            .ColEnd = MainGrid.ActiveSheet.Models.Selection.LeadColumn 'End_Index
            .RowStart = MainGrid.ActiveSheet.Models.Selection.AnchorRow 'Str_Index
            .RowEnd = MainGrid.ActiveSheet.Models.Selection.LeadRow 'End_Index
            RepHeaderStr = "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/l" & "Pending Session Report For ( " & MemberCd & " - " & TraderCd & " ) To " & Format(Now(), "dd-MM-yyyy") & ", " & TimeOfDay & "/fn""Arial""/fz""9""/fb1/fi0/fu0/fk0/r/p/n"
            .Header = RepHeaderStr
        End With
        If printopts.IsDisposed Then
            printopts = New printopts
        End If
        printopts.printingfrm = Me
        printopts.StartPage(Me)
    End Sub

    ''' <summary>
    ''' Fetches the full text of the active row's news item. Val turns a blank or non-numeric NewsId
    ''' cell into 0, and an id of 0 sends nothing.
    ''' </summary>
    Private Sub MainGrid_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles MainGrid.CellDoubleClick
        Dim SelNewsId As Integer = CInt(Val(MainGrid.Sheets(0).GetText(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.NewsId)))
        If (SelNewsId <> 0) Then

            Dim PHSndArr() As Byte
            Dim ByteVal() As Byte
            Dim OutLen As Integer

            PHSndArr = GetSendArr_New(NewsPacketRequestId)
            ByteVal = GetInt2ByteArr(SelNewsId)

            ' The 4-byte id goes at offset 70 of the request built by GetSendArr_New; for id 42
            ' the four bytes from GetInt2ByteArr(42) fill positions 70 to 73.
            Array.Copy(ByteVal, 0, PHSndArr, 70, 4)

            ' The Button is only a non-array placeholder; the wait loop below runs until Tag holds
            ' an array.
            Me.Tag = New Button
            OutLen = MITAREN_MsgBridge.DispatchMsg(PHSndArr, NewsPacketRequestId, NewsPacketReplyId, Me, False, True)
            ' DispatchMsg reports how many bytes went out. Anything short of the full buffer
            ' length counts as a transmission error, and no wait happens.
            If (OutLen = PHSndArr.Length) Then
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Get News Details Query Sent, Waiting for Reply !")

                ' Waits with DoEvents until something stores an array in Me.Tag, or until closing
                ' the form sets ExitFlag. DoEvents lets other events on this form run while it
                ' waits, so the grid is disabled and a second double-click cannot start a
                ' request inside this one.
                MainGrid.Enabled = False
                Do While (Not Me.Tag.GetType().IsArray) And Not ExitFlag
                    System.Windows.Forms.Application.DoEvents()
                Loop
                ' On this path the reply node is dropped and the method returns at once, before
                ' the grid is enabled again.
                If ExitFlag Then
                    MITAREN_MsgBridge.RemoveMsgNode(NewsPacketReplyId)
                    Exit Sub
                End If
                MainGrid.Enabled = True

                Dim ReplyArr() As Byte
                ReplyArr = CType(Me.Tag, Byte())
                ' Tag is cleared and the pending node removed so the next double-click starts from
                ' a fresh placeholder.
                Me.Tag = Nothing

                MITAREN_MsgBridge.RemoveMsgNode(NewsPacketReplyId)

                ' A 4-byte zero at offset 59 of the reply means success; any other value is
                ' reported as a failure.
                If (GetNumber(ReplyArr, 59, 4) = 0) Then
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Get News Query Successful !")
                    FillNewsQuery(ReplyArr)
                Else
                    UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Get News Query Failed !")
                End If
            Else
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If
            ' Setting this WithEvents field to Nothing detaches UMSArrived, so later messages no
            ' longer reach this form through it.
            UMSRouteObj = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Creates a new three-column tmpNewsTable on each call: NewsId and NewsDetails as Int32, and
    ''' TimeStamp as a string of at most 40 characters.
    ''' </summary>
    Function MakeNewsDetailsTable()

        Dim NewsColumn As System.Data.DataColumn
        NewsColumn = New System.Data.DataColumn
        tmpNewsTable = New System.Data.DataTable

        NewsColumn = New System.Data.DataColumn
        NewsColumn.ColumnName = "NewsId"
        NewsColumn.DataType = System.Type.GetType("System.Int32")
        tmpNewsTable.Columns.Add(NewsColumn)

        NewsColumn = New System.Data.DataColumn
        NewsColumn.ColumnName = "NewsDetails"
        NewsColumn.DataType = System.Type.GetType("System.Int32")
        tmpNewsTable.Columns.Add(NewsColumn)

        NewsColumn = New System.Data.DataColumn
        NewsColumn.ColumnName = "TimeStamp"
        NewsColumn.DataType = System.Type.GetType("System.String")
        NewsColumn.MaxLength = 40
        tmpNewsTable.Columns.Add(NewsColumn)

    End Function

    ''' <summary>
    ''' Decodes 400 bytes from offset 230 of the reply as UTF-8, trims surrounding whitespace and
    ''' shows the text in a modal frmNewsDetails. tmpNewsTable is cleared after the dialog closes.
    ''' The reply must be at least 630 bytes long, or GetString throws.
    ''' </summary>
    Function FillNewsQuery(ByRef ReplyArr() As Byte)
        Dim NewFrmObj As frmNewsDetails = New frmNewsDetails
        With NewFrmObj
            .TxtNewsDet.Text = System.Text.Encoding.UTF8.GetString(ReplyArr, 230, 400).Trim
            .ShowDialog()
        End With
        tmpNewsTable = Nothing
    End Function
    ''' <summary>
    ''' Loading runs from Shown, so the file is read once the empty grid is already on screen.
    ''' </summary>
    Private Sub frmNewsHeadLines_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        btnRefresh_Click(sender, e)
    End Sub

    ''' <summary>
    ''' After SetGrouping, ConfMainGrid reapplies header text, widths, cell types and hidden
    ''' columns.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the clsCustColor theme to the header and action panels, labels, both link labels,
    ''' the grouping combo box, the three buttons, the reply text and the grid skin; it always
    ''' returns True.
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

        BtnPrint.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnPrint.BackColor = clsCustColor.ActionButton_BackColor

        btnRefresh.ForeColor = clsCustColor.ActionButton_ForeColor
        btnRefresh.BackColor = clsCustColor.ActionButton_BackColor

        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function

    ''' <summary>
    ''' Makes typed text literal inside a quoted LIKE pattern: [, ], * and % are wrapped in
    ''' brackets and a single quote is doubled.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                ' For example, A*B becomes A[*]B and O'Neil becomes O''Neil, so the trailing *
                ' that KeyPress adds stays the only active wildcard.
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
End Class
