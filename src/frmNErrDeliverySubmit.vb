' Shows one day's batch of pending entries and lets the user mark, edit, delete and submit them.
' The entries are read from a pipe-delimited text file into an in-memory DataTable that is bound
' to a spreadsheet grid, and the entries still pending are written back to the same file. Load
' adds the table's columns in cMainGrid order, FillGridData reads the file, and ConfMainGrid lays
' out the grid; the submit handlers and SaveFile later read grid cells by those same positions.
' Each submission packs one row into a byte message, dispatches it, and pumps messages until a
' reply array appears in the form's Tag. ReplyCode is the shared state: rows start at 1, a
' successful reply overwrites it, and SaveFile keeps and shows only rows where it is nonzero.
Imports System.IO

Public Class frmNErrDeliverySubmit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grid column positions. They must match the order in which Load adds DataColumns, because the
    ''' grid is bound to that table and code below reads cells by raw index, e.g. 8 for Status, 9
    ''' for SeriesID and 10 for ReplyCode. TotCols (14) is the column count that ConfMainGrid sets.
    ''' </summary>
    Public Enum cMainGrid As Integer
        SelFlag = 0
        SeriesCode
        Qty
        Price
        BuyClientType
        BuyClientCode
        SellClientType
        SellClientCode
        Status
        SeriesID
        ReplyCode
        OrgClientType
        OrgClientCode
        GroupId
        TotCols
    End Enum
    Public WithEvents UMSRouteObj As New UMSRoute
    ''' <summary>
    ''' Backing data for the grid. It is created empty here, gets its columns in Load and its rows
    ''' in FillGridData. Column N of this table is column N of the grid.
    ''' </summary>
    Dim tmpTable As New DataTable
    ''' <summary>
    ''' Column in which the type-ahead search buffer was built; MainGrid_LeaveCell clears the buffer
    ''' when the active column changes.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Submit Entry"

    ''' <summary>
    ''' Records the form position, then rewrites the batch file, but only while the table still
    ''' holds rows; with an empty table the file stays as last written.
    ''' </summary>
    Private Sub frmNErrDeliverySubmit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
        If tmpTable.Rows.Count > 0 Then
            SaveFile()
        End If
    End Sub
    Private Sub frmNErrDeliverySubmit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, which runs FormClosing and therefore the save.
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Replaces tmpTable's rows with the lines of today's batch file, one row per line. When no
    ''' file exists for today, nothing is cleared or loaded.
    ''' </summary>
    Function FillGridData()
        Dim r As DataRow
        ' Day and month are not zero-padded, so day 5 of month 3 gives "BatchERT_Deli_5_3_"
        ' followed by the year. SaveFile builds the same name, so reads and writes on one calendar
        ' day share one file.
        Dim filePath As String = PathStr & "\BatchERT_Deli_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt"
        Dim objReader As StreamReader
        Dim sLine As String
        Dim arrText As New ArrayList
        Dim i As Integer
        Dim j As Integer
        Dim TmpStr$
        Dim tmpArr() As String
        Dim iRowCount As Integer = 0
        If File.Exists(filePath) Then
            objReader = New StreamReader(filePath)
            ' Lines are collected first so the sheet can be sized to the line count before any row
            ' is built.
            sLine = objReader.ReadLine()
            While Not sLine Is Nothing
                arrText.Add(sLine)
                sLine = objReader.ReadLine
                iRowCount += 1
            End While
            objReader.Close()
            j = iRowCount
            ' Sizes the sheet to the number of lines read, blank lines included.
            Me.MainGrid.Sheets(0).Rows.Count = j

            tmpTable.Rows.Clear()
            For i = 0 To arrText.Count - 1
                TmpStr = arrText(i).ToString()
                ' Each line needs at least ten pipe-separated fields, in the order SaveFile writes
                ' them: series id, quantity, price, buy code, buy type, sell code, sell type,
                ' original code, original type, group id. A shorter line raises an index error and
                ' stops the load; fields past the tenth are ignored.
                tmpArr = TmpStr.Split("|")
                r = tmpTable.NewRow()

                r("SelFlag") = False
                ' Val reads the leading number of the series id text and gives 0 for non-numeric
                ' text; that number goes to GetSeriesCode for the displayed code, while the raw
                ' text is stored as SeriesId further down.
                r("SeriesCode") = GetSeriesCode(Val(tmpArr(0).ToString()))
                ' Quantity and Price are Int32 and Decimal columns, so the text is converted on
                ' assignment and non-numeric text raises an error.
                r("Quantity") = tmpArr(1).ToString()
                r("Price") = tmpArr(2).ToString()
                r("BuyClientCode") = tmpArr(3).ToString()
                r("BuyClientType") = tmpArr(4).ToString()
                r("SellClientCode") = tmpArr(5).ToString()
                r("SellClientType") = tmpArr(6).ToString()
                r("OrgClientCode") = tmpArr(7).ToString()
                r("OrgClientType") = tmpArr(8).ToString()
                r("GroupId") = tmpArr(9).ToString()
                ' Every loaded row starts pending with ReplyCode 1, the nonzero value that
                ' SaveFile and the submit handlers look for.
                r("ReplyCode") = 1
                ' Status stays blank until a reply supplies text.
                r("Status") = ""
                r("SeriesId") = tmpArr(0).ToString()
                tmpTable.Rows.Add(r)
            Next i
            ' Reapplies the grid layout now that rows are present.
            ConfMainGrid()
            objReader.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds the table schema, binds it to the grid and loads the day's file. The order matters:
    ''' columns are added in cMainGrid order, the table is bound before ConfMainGrid so the layout
    ''' applies to the bound columns, and FillGridData runs last so rows land in a configured grid.
    ''' </summary>
    Private Sub frmErrDailySubmit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call setFormPosition(Me)
        ' The shared color scheme is applied before the grid is built.
        Call SetColor()
        Dim col As DataColumn
        col = New DataColumn
        col.ColumnName = "SelFlag"
        col.DataType = System.Type.GetType("System.Boolean")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SeriesCode"
        col.DataType = System.Type.GetType("System.String")
        ' MaxLength caps string values; assigning a longer value to a row of this table raises an
        ' error, e.g. a series code of 21 characters.
        col.MaxLength = 20
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Quantity"
        ' Quantity holds whole numbers; the grid column later limits it to 0 decimals and 999999.
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Price"
        col.DataType = System.Type.GetType("System.Decimal")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "BuyClientType"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "BuyClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SellClientType"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SellClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "Status"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 50
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "SeriesId"
        ' SeriesId is an integer; it is sent in the first four bytes of a request and written
        ' first on each saved line.
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "ReplyCode"
        ' ReplyCode decides which rows count as pending; see FillGridData and SaveFile.
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrgClientType"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 10
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "OrgClientCode"
        col.DataType = System.Type.GetType("System.String")
        col.MaxLength = 25
        tmpTable.Columns.Add(col)

        col = New DataColumn
        col.ColumnName = "GroupId"
        col.DataType = System.Type.GetType("System.Int32")
        tmpTable.Columns.Add(col)

        ' After binding, grid column N and table column N are the same field, which the
        ' index-based cell reads below depend on.
        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)

        ConfMainGrid()
        LastCol = 0
        Call FillGridData()
        ' The initial sort is on column 1, the series code.
        MainGrid.Sheets(0).AutoSortColumn(1)
    End Sub
    ''' <summary>
    ''' Rewrites today's batch file with every row whose ReplyCode is nonzero, hides grid rows whose
    ''' ReplyCode is zero, then reports success. Example: rows with ReplyCode 1, 0 and 1 give two
    ''' saved lines and one hidden row. The file is overwritten, not appended, so with no pending
    ''' rows it ends up empty.
    ''' </summary>
    Function SaveFile()
        Dim i As Integer
        Dim Content As String = ""
        Dim tmpDRow() As DataRow
        ' Select without a filter returns all current rows, in table order rather than the grid's
        ' sort order.
        tmpDRow = tmpTable.Select()
        Dim newstring As String = ""
        For i = 0 To tmpDRow.Length - 1
            If tmpDRow(i)("ReplyCode") <> 0 Then
                ' Fields are joined in the order FillGridData splits them, so a saved file reloads
                ' into the same columns.
                newstring = newstring & tmpDRow(i)("SeriesId").ToString() & "|"
                newstring = newstring & tmpDRow(i)("Quantity").ToString() & "|"
                newstring = newstring & tmpDRow(i)("Price").ToString() & "|"
                newstring = newstring & tmpDRow(i)("BuyClientCode").ToString() & "|"
                newstring = newstring & tmpDRow(i)("BuyClientType").ToString() & "|"
                newstring = newstring & tmpDRow(i)("SellClientCode").ToString() & "|"
                newstring = newstring & tmpDRow(i)("SellClientType").ToString() & "|"
                newstring = newstring & tmpDRow(i)("OrgClientCode").ToString() & "|"
                newstring = newstring & tmpDRow(i)("OrgClientType").ToString() & "|"
                newstring = newstring & tmpDRow(i)("GroupId").ToString()
                ' Each line ends with CR LF, which FillGridData's ReadLine accepts as a line end.
                newstring = newstring & vbCrLf
            End If
        Next
        With Me.MainGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                ' Column 10 is ReplyCode; Val gives 0 for blank text as well, so a row with an
                ' empty ReplyCode cell is hidden too.
                If Val(.Cells(i, 10).Text) = 0 Then
                    .Rows(i).Visible = False
                End If
            Next
        End With
        ' Same name as in FillGridData; False means overwrite rather than append.
        My.Computer.FileSystem.WriteAllText(PathStr & "\BatchERT_Deli_" & Now.Day & "_" & Now.Month & "_" & Now.Year & ".txt", newstring, False)
        Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Submitted to Batch Successfully !")
    End Function
    ''' <summary>
    ''' Applies headers, widths, alignment, cell types and lock states to the grid. It runs on load,
    ''' after FillGridData and after grouping changes, so every setting here must be safe to apply
    ''' again.
    ''' </summary>
    Function ConfMainGrid()
        ' ctNum6_0 is used for Quantity (whole numbers up to 999999) and ctNum14_4 for Price (four
        ' decimals, up to 9999999999.9999).
        Dim ctNum6_0 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ctNum14_4 As New FarPoint.Win.Spread.CellType.NumberCellType
        Dim ctCheck As New FarPoint.Win.Spread.CellType.CheckBoxCellType
        Dim ctText As New FarPoint.Win.Spread.CellType.TextCellType
        ctText.MaxLength = 50

        Dim newInputMap As New FarPoint.Win.Spread.InputMap
        newInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        ' Tab and Escape are mapped to no action while focus is inside the grid. Both statements
        ' fetch and change the same input map.
        newInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Tab, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        newInputMap = MainGrid.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused)
        newInputMap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Escape, Keys.None), FarPoint.Win.Spread.SpreadActions.None)

        ctNum14_4.DecimalPlaces = 4
        ctNum14_4.MaximumValue = 9999999999.9999

        ctNum6_0.DecimalPlaces = 0
        ctNum6_0.MaximumValue = 999999

        With MainGrid.Sheets(0)
            ' Exactly TotCols columns, matching the fourteen table columns.
            .Columns.Count = cMainGrid.TotCols
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).Text = " "
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, cMainGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SelFlag).Width = 30
            .Columns(cMainGrid.SelFlag).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).Text = "Contract Code"
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesCode).Width = 150
            .Columns(cMainGrid.SeriesCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Qty).Text = "Quantity"
            .ColumnHeader.Cells(0, cMainGrid.Qty).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Qty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Qty).Width = 100
            .Columns(cMainGrid.Qty).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Qty).CellType = ctNum6_0

            .ColumnHeader.Cells(0, cMainGrid.Price).Text = "Price"
            .ColumnHeader.Cells(0, cMainGrid.Price).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
            .ColumnHeader.Cells(0, cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).Width = 110
            .Columns(cMainGrid.Price).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Price).CellType = ctNum14_4

            .ColumnHeader.Cells(0, cMainGrid.BuyClientType).Text = "Buy Client Type"
            .ColumnHeader.Cells(0, cMainGrid.BuyClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuyClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyClientType).Width = 85
            .Columns(cMainGrid.BuyClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.BuyClientCode).Text = "Buy Client Code"
            .ColumnHeader.Cells(0, cMainGrid.BuyClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.BuyClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.BuyClientCode).Width = 200
            .Columns(cMainGrid.BuyClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SellClientType).Text = "Sell Client Type"
            .ColumnHeader.Cells(0, cMainGrid.SellClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SellClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellClientType).Width = 85
            .Columns(cMainGrid.SellClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SellClientCode).Text = "Sell Client Code"
            .ColumnHeader.Cells(0, cMainGrid.SellClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SellClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SellClientCode).Width = 100
            .Columns(cMainGrid.SellClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.Status).Text = "Status"
            .ColumnHeader.Cells(0, cMainGrid.Status).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.Status).Width = 250
            .Columns(cMainGrid.Status).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, cMainGrid.SeriesID).Text = "Series ID"
            .ColumnHeader.Cells(0, cMainGrid.SeriesID).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.SeriesID).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            ' SeriesID, ReplyCode, the original client fields and GroupId are hidden with zero
            ' width, but their cells still hold the values that the submit handlers and SaveFile
            ' read by index.
            .Columns(cMainGrid.SeriesID).Width = 0
            .Columns(cMainGrid.SeriesID).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.SeriesID).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).Text = "Reply  Code"
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyCode).Width = 0
            .Columns(cMainGrid.ReplyCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.ReplyCode).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.OrgClientType).Text = "Org Client Type"
            .ColumnHeader.Cells(0, cMainGrid.OrgClientType).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrgClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrgClientType).Width = 0
            .Columns(cMainGrid.OrgClientType).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrgClientType).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.OrgClientCode).Text = "Org Client Code"
            .ColumnHeader.Cells(0, cMainGrid.OrgClientCode).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.OrgClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrgClientCode).Width = 0
            .Columns(cMainGrid.OrgClientCode).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.OrgClientCode).Visible = False

            .ColumnHeader.Cells(0, cMainGrid.GroupId).Text = "GroupId"
            .ColumnHeader.Cells(0, cMainGrid.GroupId).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Width = 0
            .Columns(cMainGrid.GroupId).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            .Columns(cMainGrid.GroupId).Visible = False

        End With


        Call SetGridRow(MainGrid, 0)

        With MainGrid.Sheets(0)
            ' Only the selection checkbox is editable by default. The Status cell of a row is
            ' unlocked by Enter in MainGrid_KeyDown, and the Quantity cell by btnChange.
            .Columns(cMainGrid.SelFlag).Locked = False
            .Columns(cMainGrid.SelFlag).CellType = ctCheck


            .Columns(cMainGrid.SeriesCode).Locked = True
            .Columns(cMainGrid.Qty).Locked = True
            .Columns(cMainGrid.Price).Locked = True
            .Columns(cMainGrid.BuyClientType).Locked = True
            .Columns(cMainGrid.BuyClientCode).Locked = True
            .Columns(cMainGrid.SellClientType).Locked = True
            .Columns(cMainGrid.SellClientCode).Locked = True
            .Columns(cMainGrid.Status).Locked = True
            .Columns(cMainGrid.Status).CellType = ctText
            .Columns(cMainGrid.SeriesID).Locked = True
        End With
    End Function

    ''' <summary>
    ''' Ctrl+F opens the grid's search dialog on the active sheet. Enter unlocks the Status cell of
    ''' the active row, and Escape, when there are rows, locks it again.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If (e.Control And e.KeyCode = Keys.F) Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex)
        End If
        If (e.KeyCode = Keys.Enter) Then
            MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Status).Locked = False
        End If
        If (e.KeyCode = Keys.Escape And MainGrid.Sheets(0).RowCount > 0) Then
            MainGrid.Sheets(0).Cells(MainGrid.Sheets(0).ActiveRowIndex, cMainGrid.Status).Locked = True
        End If
    End Sub

    ''' <summary>
    ''' Type-ahead search in the active column. Typed characters accumulate in lblSearch, and each
    ''' keystroke moves the active row to the first value starting with the buffer. If nothing
    ''' matches, the character is dropped again, so the buffer always holds a prefix that found
    ''' something. Backspace shortens the buffer and searches again.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        Dim colHeader As String
        Dim tmpRowNum As Integer
        Dim tmpColNum As Integer
        Dim tmpDrows() As DataRow
        ' The column name is taken from tmpTable by the grid's active column index, which relies
        ' on both sharing one column order.
        colHeader = Me.tmpTable.Columns(Me.MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        ' Enter is left to MainGrid_KeyDown and never enters the buffer.
        If e.KeyChar = Chr(13) Then Exit Sub
        Select Case e.KeyChar
            Case Chr(Keys.Back)
                If Me.lblSearch.Text.Length > 0 Then
                    Me.lblSearch.Text = Strings.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)
                    'Construct String

                    If Me.tmpTable.Columns(colHeader).DataType.Name = "String" Then
                        ' String columns are matched through the DataTable with a LIKE prefix
                        ' filter sorted ascending. For example, buffer "AB" in SeriesCode gives
                        ' "SeriesCode LIKE 'AB*'". The first sorted value is then located in the
                        ' grid column to find its row.
                        tmpDrows = Me.tmpTable.Select(colHeader & " LIKE '" & EscapeLikeText(Me.lblSearch.Text) & "*' ", colHeader & " Asc")
                        If tmpDrows.Length > 0 Then
                            ' The search covers only the active column, from row 0 to the last
                            ' row, and returns the hit in tmpRowNum and tmpColNum.
                            MainGrid.Search(0, tmpDrows(0)(colHeader), False, True, False, False, 0, Me.MainGrid.Sheets(0).ActiveColumnIndex, Me.MainGrid.Sheets(0).Rows.Count, Me.MainGrid.Sheets(0).ActiveColumnIndex, tmpRowNum, tmpColNum)
                            Me.MainGrid.Sheets(0).ActiveRowIndex = tmpRowNum
                        End If
                    Else
                        ' Non-string columns are searched in the grid directly with the buffer
                        ' text; tmpRowNum of -1 leaves the active row where it was.
                        MainGrid.Search(0, Me.lblSearch.Text, False, False, False, True, 0, Me.MainGrid.Sheets(0).ActiveColumnIndex, Me.MainGrid.Sheets(0).Rows.Count, Me.MainGrid.Sheets(0).ActiveColumnIndex, tmpRowNum, tmpColNum)
                        If (tmpRowNum <> -1) Then
                            Me.MainGrid.Sheets(0).ActiveRowIndex = tmpRowNum
                        End If
                    End If

                End If
                Exit Sub
        End Select

        ' The new character is appended before searching, so the search uses the whole buffer.
        Me.lblSearch.Text = Me.lblSearch.Text & e.KeyChar

        If Me.tmpTable.Columns(colHeader).DataType.Name = "String" Then
            tmpDrows = Me.tmpTable.Select(colHeader & " LIKE '" & EscapeLikeText(Me.lblSearch.Text) & "*' ", colHeader & " Asc")
            If tmpDrows.Length > 0 Then
                MainGrid.Search(0, tmpDrows(0)(colHeader), False, True, False, False, 0, Me.MainGrid.Sheets(0).ActiveColumnIndex, Me.MainGrid.Sheets(0).Rows.Count, Me.MainGrid.Sheets(0).ActiveColumnIndex, tmpRowNum, tmpColNum)
                Me.MainGrid.Sheets(0).ActiveRowIndex = tmpRowNum
            Else
                ' No string match, so the character just typed is removed.
                Me.lblSearch.Text = Strings.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)
            End If
        Else

            MainGrid.Search(0, Me.lblSearch.Text, False, False, False, True, 0, Me.MainGrid.Sheets(0).ActiveColumnIndex, Me.MainGrid.Sheets(0).Rows.Count, Me.MainGrid.Sheets(0).ActiveColumnIndex, tmpRowNum, tmpColNum)

            If (tmpRowNum <> -1) Then
                Me.MainGrid.Sheets(0).ActiveRowIndex = tmpRowNum
            Else
                ' No match in a non-string column, so the character just typed is removed.
                Me.lblSearch.Text = Strings.Left(Me.lblSearch.Text, Me.lblSearch.Text.Length - 1)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prepares text for use inside a quoted DataTable LIKE pattern. Wildcard and bracket
    ''' characters are wrapped in brackets so they match literally, then single quotes are doubled.
    ''' Example: A*B'C becomes A[*]B''C, which the filter reads as the literal text A*B'C.
    ''' </summary>
    Private Function EscapeLikeText(ByVal s As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In s
            If c = "*"c Or c = "%"c Or c = "["c Or c = "]"c Then
                sb.Append("[").Append(c).Append("]")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString().Replace("'", "''")
    End Function

    ''' <summary>
    ''' Moving to another column empties the search buffer, so a prefix typed in one column is not
    ''' applied to another. Moving between rows in the same column keeps the buffer.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell

        If (LastCol <> e.NewColumn) Then
            Me.lblSearch.Text = ""
            LastCol = e.NewColumn
        End If
    End Sub

    ''' <summary>
    ''' The link caption doubles as the filter state. "Apply Filter" turns auto-filtering on for
    ''' every column and flips the caption to "Remove Filter"; the other caption turns filtering
    ''' off.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        If LinkLabel1.Text = "Apply Filter" Then
            LinkLabel1.Text = "Remove Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = True
        Else
            LinkLabel1.Text = "Apply Filter"
            MainGrid.ActiveSheet.Columns(0, MainGrid.ActiveSheet.Columns.Count - 1).AllowAutoFilter = False
        End If
    End Sub

    ''' <summary>
    ''' Closes through the same path as Escape, so FormClosing saves pending rows.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the selection box (column 0) for the rows of the first selected range, or for every
    ''' row when nothing is selected. The row and column counts are read before the loop and written
    ''' back after it.
    ''' </summary>
    Private Sub MnuClMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuClMarkAll.Click
        Dim rng As FarPoint.Win.Spread.Model.CellRange
        Dim i As Integer
        Dim j As Long
        Dim k As Long
        rng = MainGrid.Sheets(0).GetSelection(0)
        If Not rng Is Nothing Then
            For i = rng.Row To rng.Row + rng.RowCount - 1
                MainGrid.Sheets(0).Cells(i, 0).Value = True
            Next
        Else
            j = MainGrid.Sheets(0).Rows.Count
            k = MainGrid.Sheets(0).Columns.Count
            For i = 0 To MainGrid.Sheets(0).Rows.Count - 1
                MainGrid.Sheets(0).Cells(i, 0).Value = True
            Next
            MainGrid.Sheets(0).Columns.Count = k
            MainGrid.Sheets(0).Rows.Count = j
        End If
    End Sub

    ''' <summary>
    ''' Clears the selection box for the same rows that Mark All would check: those of the selected
    ''' range, or every row when there is no selection.
    ''' </summary>
    Private Sub MnuClUnMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuClUnMarkAll.Click
        Dim rng As FarPoint.Win.Spread.Model.CellRange
        Dim i As Integer
        Dim j As Long
        Dim k As Long
        rng = MainGrid.Sheets(0).GetSelection(0)
        If Not rng Is Nothing Then
            For i = rng.Row To rng.Row + rng.RowCount - 1
                MainGrid.Sheets(0).Cells(i, 0).Value = False
            Next
        Else
            j = MainGrid.Sheets(0).Rows.Count
            k = MainGrid.Sheets(0).Columns.Count
            For i = 0 To MainGrid.Sheets(0).Rows.Count - 1
                MainGrid.Sheets(0).Cells(i, 0).Value = False
            Next
            MainGrid.Sheets(0).Columns.Count = k
            MainGrid.Sheets(0).Rows.Count = j
        End If

    End Sub
    ''' <summary>
    ''' Sends each checked pending row, reading from tmpTable rather than from grid cells. Rows go
    ''' one at a time, each waiting for its reply before the next. On a successful reply the row's
    ''' ReplyCode takes the reply's number, and the file is rewritten once at the end if any reply
    ''' succeeded.
    ''' </summary>
    Function Submit()
        Dim tmpSendArr() As Byte
        Dim intBytes() As Byte

        Dim i As Integer
        Dim Reply As Integer
        Dim tmpReplyArr() As Byte
        Dim tmpInt As Integer
        Dim FileSave As Boolean = False
        Dim tmpDRow() As DataRow

        ' Only pending rows (ReplyCode not 0) are considered.
        tmpDRow = tmpTable.Select("ReplyCode<>0")

        For i = 0 To tmpDRow.Length - 1
            ' Val turns a True flag into -1, the numeric value Visual Basic gives True, so only
            ' checked rows pass.
            If Val(tmpDRow(i)("SelFlag")) = -1 Then
                ' Fields go at fixed offsets past cSendArrOffset: bytes 0-3 series id, 4-7
                ' quantity, 8-11 price in hundredths, 12-23 buy client code, 24-35 sell client
                ' code, 36 and 37 the first character of the buy and sell client types, 38 and 39
                ' the letter n.
                tmpSendArr = GetSendArr(1225)

                intBytes = GetInt2ByteArr(CInt(tmpDRow(i)("SeriesId")))
                System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 0, 4)

                intBytes = GetInt2ByteArr(CInt(tmpDRow(i)("Quantity")))
                System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 4, 4)

                ' CInt rounds the price scaled by 100 to an integer, e.g. 12.3456 gives 1234.56
                ' and is sent as 1235. Halves go to the even neighbour, so 0.125 gives 12.5 and is
                ' sent as 12.
                tmpInt = CInt(tmpDRow(i)("Price") * 100)
                intBytes = GetInt2ByteArr(tmpInt)
                System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 8, 4)

                ' Only the first character of the type is sent; an empty type makes Asc raise an
                ' error.
                tmpSendArr(cSendArrOffset + 36) = Asc(Mid(tmpDRow(i)("BuyClientType").ToString, 1, 1))
                ' The code is padded to 12 characters and its first 12 UTF-8 bytes are copied, so
                ' longer codes are cut. Shorter codes end in spaces here, while the button
                ' handlers turn those spaces into zero bytes.
                intBytes = System.Text.Encoding.UTF8.GetBytes(tmpDRow(i)("BuyClientCode").ToString.PadRight(12))
                System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 12, 12)

                tmpSendArr(cSendArrOffset + 37) = Asc(Mid(tmpDRow(i)("SellClientType").ToString, 1, 1))
                intBytes = System.Text.Encoding.UTF8.GetBytes(tmpDRow(i)("SellClientCode").ToString.PadRight(12))
                System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 24, 12)

                tmpSendArr(cSendArrOffset + 38) = Asc("n")
                tmpSendArr(cSendArrOffset + 39) = Asc("n")

                Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))

                ' Tag gets a non-array placeholder before dispatch; the wait loop below ends only
                ' once Tag has been replaced by the reply byte array.
                Me.Tag = New Button()
                ' A return value equal to the message length counts as sent. Anything else reports
                ' a transmission error and moves on to the next row without waiting.
                Reply = NIML_MsgBridge.DispatchMsg(tmpSendArr, 1225, 1325, Me, True, True)

                If (Reply = tmpSendArr.Length) Then
                    BtnSubmitAll.Enabled = False
                    Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                    While True
                        If (Me.Tag.GetType().IsArray) Then
                            Exit While
                        End If
                        Application.DoEvents()
                    End While

                    tmpReplyArr = CType(Me.Tag, Byte())
                    Me.Tag = Nothing
                    Start.PostUMSFetchArr.CQ_Append(tmpReplyArr, tmpReplyArr.GetLength(0))
                    BtnSubmitAll.Enabled = True

                    ' ReplyCode takes the value GetNumber reads at reply offset 8, length 4, but
                    ' only when the reply status is success. If that value is 0, the row stops
                    ' being pending and SaveFile drops and hides it.
                    If (UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, tmpReplyArr) = eFBStatus.eFBStatus_Success) Then
                        tmpDRow(i)("ReplyCode") = GetNumber(tmpReplyArr, 8, 4)
                        FileSave = True
                    End If
                    ' Reply bytes 12-51 are decoded as UTF-8, trimmed through GetTrimmedStr and
                    ' stored in Status, whether or not the reply was a success.
                    tmpDRow(i)("Status") = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tmpReplyArr, 12, 40))
                    tmpDRow(i).AcceptChanges()
                Else
                    UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                End If
            End If
        Next
        ' The file is rewritten once after the loop, and only if at least one reply succeeded.
        If FileSave = True Then
            SaveFile()
        End If
    End Function
    ''' <summary>
    ''' Sends every visible row that is checked and still pending, one at a time, each waiting for
    ''' its reply. Values are read from grid cells by index: 9 series id, 2 quantity, 3 price, 4 to
    ''' 7 client types and codes, 10 ReplyCode. Results are written back to cells 10 and 8.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim tmpSendArr() As Byte
        Dim intBytes() As Byte

        Dim Reply As Integer
        Dim tmpReplyArr() As Byte
        Dim tmpInt As Integer
        Dim FileSave As Boolean = False
        Dim i As Integer

        With Me.MainGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                ' Rows hidden by SaveFile (ReplyCode 0) are skipped even while still checked.
                If .Cells(i, 0).Value And .Cells(i, 10).Value <> 0 And .Rows(i).Visible Then
                    tmpSendArr = GetSendArr(1225)

                    intBytes = GetInt2ByteArr(CInt(.Cells(i, 9).Value))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 0, 4)

                    intBytes = GetInt2ByteArr(CInt(.Cells(i, 2).Value))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 4, 4)

                    ' Same scaling and rounding as in Submit: the price times 100, rounded to an
                    ' integer by CInt.
                    tmpInt = CInt(.Cells(i, 3).Value * 100)
                    intBytes = GetInt2ByteArr(tmpInt)
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 8, 4)

                    tmpSendArr(cSendArrOffset + 36) = Asc(Mid(.Cells(i, 4).Text, 1, 1))
                    ' Spaces, padding included, become zero bytes; e.g. code AB12 is sent as AB12
                    ' followed by eight zero bytes. An inner space in a code also becomes a zero
                    ' byte.
                    intBytes = System.Text.Encoding.UTF8.GetBytes(.Cells(i, 5).Text.PadRight(12).Replace(" ", Chr(0)))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 12, 12)

                    tmpSendArr(cSendArrOffset + 37) = Asc(Mid(.Cells(i, 6).Text, 1, 1))
                    intBytes = System.Text.Encoding.UTF8.GetBytes(.Cells(i, 7).Text.PadRight(12).Replace(" ", Chr(0)))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 24, 12)

                    tmpSendArr(cSendArrOffset + 38) = Asc("n")
                    tmpSendArr(cSendArrOffset + 39) = Asc("n")
                    ' Beyond the fields Submit writes, this message sets byte 40 to a space, bytes
                    ' 41-44 to the integer 99999 and byte 45 to the letter E.
                    tmpSendArr(cSendArrOffset + 40) = Asc(" ")
                    intBytes = GetInt2ByteArr(99999)
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 41, 4)
                    tmpSendArr(cSendArrOffset + 45) = Asc("E")

                    Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))

                    Me.Tag = New Button()
                    Reply = NIML_MsgBridge.DispatchMsg(tmpSendArr, 1225, 1325, Me, True, True)

                    If (Reply = tmpSendArr.Length) Then
                        BtnSubmitAll.Enabled = False
                        Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        ' The loop's only exit is Tag holding an array. Application.DoEvents keeps
                        ' the message loop running so the reply can be stored. Only the two submit
                        ' buttons are disabled during the wait, so other controls still respond.
                        btnSubmit.Enabled = False
                        While True
                            If (Me.Tag.GetType().IsArray) Then
                                Exit While
                            End If
                            Application.DoEvents()
                        End While

                        tmpReplyArr = CType(Me.Tag, Byte())
                        Me.Tag = Nothing
                        Start.PostUMSFetchArr.CQ_Append(tmpReplyArr, tmpReplyArr.GetLength(0))
                        BtnSubmitAll.Enabled = True

                        btnSubmit.Enabled = True
                        If (UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, tmpReplyArr) = eFBStatus.eFBStatus_Success) Then
                            ' On success the ReplyCode cell takes the value GetNumber reads at
                            ' reply offset 8, length 4; a zero there makes SaveFile hide the row.
                            .Cells(i, 10).Text = GetNumber(tmpReplyArr, 8, 4)
                            FileSave = True
                        End If
                        ' Status text comes from reply bytes 12-51 whether or not the reply was a
                        ' success.
                        .Cells(i, 8).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tmpReplyArr, 12, 40))
                    Else
                        UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                End If
            Next
        End With
        ' The batch file is rewritten once after all rows, only if some reply succeeded.
        If FileSave = True Then
            SaveFile()
        End If

    End Sub

    Private Sub frmNErrDeliverySubmit_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

    End Sub

    ''' <summary>
    ''' Works like btnSubmit_Click but ignores the checkbox: every visible row with a nonzero
    ''' ReplyCode is sent, one after another. The file is rewritten once at the end if any reply
    ''' succeeded.
    ''' </summary>
    Private Sub BtnSubmitAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubmitAll.Click
        Dim tmpSendArr() As Byte
        Dim intBytes() As Byte

        Dim Reply As Integer
        Dim tmpReplyArr() As Byte
        Dim tmpInt As Integer
        Dim FileSave As Boolean = False
        Dim i As Integer
        With Me.MainGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                If .Cells(i, 10).Value <> 0 And .Rows(i).Visible Then
                    tmpSendArr = GetSendArr(1225)

                    intBytes = GetInt2ByteArr(CInt(.Cells(i, 9).Value))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 0, 4)

                    intBytes = GetInt2ByteArr(CInt(.Cells(i, 2).Value))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 4, 4)

                    tmpInt = CInt(.Cells(i, 3).Value * 100)
                    intBytes = GetInt2ByteArr(tmpInt)
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 8, 4)

                    tmpSendArr(cSendArrOffset + 36) = Asc(Mid(.Cells(i, 4).Text, 1, 1))
                    intBytes = System.Text.Encoding.UTF8.GetBytes(.Cells(i, 5).Text.PadRight(12).Replace(" ", Chr(0)))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 12, 12)

                    tmpSendArr(cSendArrOffset + 37) = Asc(Mid(.Cells(i, 6).Text, 1, 1))
                    intBytes = System.Text.Encoding.UTF8.GetBytes(.Cells(i, 7).Text.PadRight(12).Replace(" ", Chr(0)))
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 24, 12)

                    tmpSendArr(cSendArrOffset + 38) = Asc("n")
                    tmpSendArr(cSendArrOffset + 39) = Asc("n")
                    tmpSendArr(cSendArrOffset + 40) = Asc(" ")
                    intBytes = GetInt2ByteArr(99999)
                    System.Array.Copy(intBytes, 0, tmpSendArr, cSendArrOffset + 41, 4)
                    tmpSendArr(cSendArrOffset + 45) = Asc("E")

                    Start.PostUMSFetchArr.CQ_Append(tmpSendArr, tmpSendArr.GetLength(0))

                    Me.Tag = New Button()
                    Reply = NIML_MsgBridge.DispatchMsg(tmpSendArr, 1225, 1325, Me, True, True)

                    If (Reply = tmpSendArr.Length) Then
                        ' Both submit buttons stay disabled while this row's reply is awaited and
                        ' are enabled again before the reply is read.
                        BtnSubmitAll.Enabled = False
                        btnSubmit.Enabled = False
                        Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Warning, "Add Error Rectification Request Sent!, Waiting for Reply ....")
                        While True
                            If (Me.Tag.GetType().IsArray) Then
                                Exit While
                            End If
                            Application.DoEvents()
                        End While

                        tmpReplyArr = CType(Me.Tag, Byte())
                        Me.Tag = Nothing
                        Start.PostUMSFetchArr.CQ_Append(tmpReplyArr, tmpReplyArr.GetLength(0))
                        BtnSubmitAll.Enabled = True
                        btnSubmit.Enabled = True

                        If (UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, tmpReplyArr) = eFBStatus.eFBStatus_Success) Then
                            ' A zero written here takes the row out of the pending set at the next
                            ' SaveFile.
                            .Cells(i, 10).Text = GetNumber(tmpReplyArr, 8, 4)
                            FileSave = True
                        End If
                        .Cells(i, 8).Text = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(tmpReplyArr, 12, 40))
                    Else
                        UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                    End If
                End If
            Next
        End With
        If FileSave = True Then
            SaveFile()
        End If
    End Sub

    ''' <summary>
    ''' Toggles grouping through SetGrouping, then reruns ConfMainGrid so headers, widths, cell
    ''' types and locks are set again afterwards.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        Call SetGrouping(Me.llGrouping, Me.MainGrid, Me.lblGroupingPolicy, Me.cbGroupingPolicy)
        ConfMainGrid()
    End Sub


    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ' Applies the policy chosen in the combo box to the grid.
        Call ApplyGroupingPolicy(Me.MainGrid, Me.cbGroupingPolicy)
    End Sub

    ''' <summary>
    ''' Removes every checked row, then rewrites the file from the remaining rows and reports
    ''' success. The loop runs from the last row to the first, so a removal does not shift indexes
    ''' still to be visited. AcceptChanges after each Delete commits the removal at once. SaveFile
    ''' runs even when nothing was checked.
    ''' </summary>
    Private Sub btnDeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSelected.Click
        Dim i As Integer
        For i = tmpTable.Rows.Count - 1 To 0 Step -1
            ' Column 0 is SelFlag.
            If tmpTable.Rows(i)(0) = True Then
                tmpTable.Rows(i).Delete()
                tmpTable.AcceptChanges()
            End If
        Next
        SaveFile()
        Call UpdateFBStatus(Me.lblReplyImage, Me.lblReplyText, eFBStatus.eFBStatus_Success, "Err. Rect. Deleted Successfully !")
    End Sub

    ''' <summary>
    ''' Toggles editing of the Quantity cell (column 2) of the active row; an empty grid returns at
    ''' once.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim i As Integer
        Dim tmpQty As Integer
        If Me.MainGrid.Sheets(0).RowCount <= 0 Then Exit Sub
        i = Me.MainGrid.Sheets(0).ActiveRowIndex
        ' The caption, including the & mnemonic, is the edit state. Change unlocks the active
        ' row's Quantity cell. Accept locks that same cell again, whichever row is active then.
        If btnChange.Text = "C&hange" Then
            btnChange.Text = "Accept"
            ' The row being edited is kept in the button's Tag, so Accept relocks that same cell.
            btnChange.Tag = i
            tmpQty = Math.Round(Me.MainGrid.Sheets(0).Cells(i, 2).Value, 0)
            Me.MainGrid.Sheets(0).Cells(i, 2).Locked = False
            ' The edit background marks the unlocked cell; Accept resets it to white.
            Me.MainGrid.Sheets(0).Cells(i, 2).BackColor = defBackColorEdit
            Me.MainGrid.Sheets(0).SetActiveCell(i, 2)
            Me.MainGrid.Focus()
        ElseIf btnChange.Text = "Accept" Then
            btnChange.Text = "C&hange"
            i = CInt(btnChange.Tag)
            Me.MainGrid.Sheets(0).Cells(i, 2).Locked = True
            Me.MainGrid.Sheets(0).Cells(i, 2).BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Applies the shared color scheme to the panels, labels, links, buttons, reply text and grid
    ''' skin; it returns True on every call.
    ''' </summary>
    Function SetColor() As Boolean
        'Form TableLayoutPanel1 Panel color Setting Code
        Me.Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        Me.FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        Me.FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor
        Me.Label5.ForeColor = clsCustColor.Label_ForeColor
        Me.Label5.BackColor = clsCustColor.Label_BackColor
        Me.lblSearch.ForeColor = clsCustColor.Label_ForeColor
        Me.lblSearch.BackColor = clsCustColor.Label_BackColor
        Me.lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        Me.lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor
        Me.cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        Me.cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        Me.llGrouping.ForeColor = clsCustColor.Link_ForeColor
        Me.llGrouping.BackColor = clsCustColor.Link_BackColor
        Me.llGrouping.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        Me.llGrouping.ActiveLinkColor = clsCustColor.Link_ActiveColor
        Me.llGrouping.LinkColor = clsCustColor.Link_LinkColor
        Me.llGrouping.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor

        Me.LinkLabel1.ForeColor = clsCustColor.Link_ForeColor
        Me.LinkLabel1.BackColor = clsCustColor.Link_BackColor
        Me.LinkLabel1.DisabledLinkColor = clsCustColor.Link_DisableLinkColor
        Me.LinkLabel1.ActiveLinkColor = clsCustColor.Link_ActiveColor
        Me.LinkLabel1.LinkColor = clsCustColor.Link_LinkColor
        Me.LinkLabel1.VisitedLinkColor = clsCustColor.Link_VisitedLinkColor
        'Form TableLayoutPanel1 Panel color Setting Code
        Me.Panel3.BackColor = clsCustColor.ActionBar_BackColor
        Me.btnSubmit.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnSubmit.BackColor = clsCustColor.ActionButton_BackColor

        Me.BtnSubmitAll.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.BtnSubmitAll.BackColor = clsCustColor.ActionButton_BackColor

        Me.btnChange.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnChange.BackColor = clsCustColor.ActionButton_BackColor

        Me.btnDeleteSelected.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnDeleteSelected.BackColor = clsCustColor.ActionButton_BackColor

        Me.btnClose.ForeColor = clsCustColor.ActionButton_ForeColor
        Me.btnClose.BackColor = clsCustColor.ActionButton_BackColor
        'Form TableLayoutPanel1 Panel color Setting Code
        Me.lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        Me.lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        'Form All FP Spreads Color Setting Code
        clsCustColor.SetGridSkin(Me.MainGrid)
        'Return Bool
        Return True
    End Function
End Class
