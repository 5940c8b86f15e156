' Shows trader-to-group assignments read from the pipe-delimited DL_GROUPS.dat file in a Spread
' grid, and lets the user change one trader's group and admin flag. On load the file is read three
' ways: FillGrid for the rows, FillCombo for the two lists, and the trader combo's change handler
' for the editors. Modify copies the active row into the editors, and Submit calls SetGroup.
' SetGroup packs a 32-byte request, dispatches it through the message bridge, and waits until the
' reply bytes appear in the form's Tag. The grid row is updated only when that reply reports zero.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Public Class frmTraderGroup
    ''' <summary>
    ''' Bound as the grid's data source at load and also read by the incremental search and the
    ''' export handlers; Cancel sets it to Nothing before closing.
    ''' </summary>
    Dim tmpTable As DataTable
    ''' <summary>
    ''' Column index last seen by LeaveCell; moving to a different column clears the typed search
    ''' text held in lblSearch.
    ''' </summary>
    Dim LastCol As Integer
    Dim tmpMastCode As String
    Dim FormName As String = "Trader Group"
    Dim tmpChange As Boolean
    ''' <summary>
    ''' Set by FormClosing so that the reply wait loop in SetGroup stops when the form closes;
    ''' SetGroup clears it before it starts waiting.
    ''' </summary>
    Dim ExitFlag As Boolean
    ''' <summary>
    ''' Type-ahead text shared by both combo boxes; it is cleared each time either combo gets focus.
    ''' </summary>
    Dim FindStr As String = ""

    ''' <summary>
    ''' Grid column positions; the code elsewhere uses the literals 0, 1 and 2, which match these
    ''' values.
    ''' </summary>
    Public Enum cMainGrid
        TraderCode = 0
        AdminFlag = 1
        GroupId = 2
        TotCols = 3
    End Enum

    ''' <summary>
    ''' Byte offsets in the request header; SetGroup writes its message type at 4, tag at 8 and
    ''' group count at 12 as literal offsets that match these values.
    ''' </summary>
    Public Enum SetGroupRqst
        MsgType = 4
        MsgTag = 8
        NoGrps = 12
        TotSize = 16
        PacketRepCount = 9
    End Enum

    ''' <summary>
    ''' Offsets within one group entry; counted from byte 20 of SetGroup's buffer they give GroupId
    ''' at 20, AdminFlag at 24 and TraderCode at 25, and the entry ends at 32, the buffer size.
    ''' </summary>
    Public Enum SetGroupRqstDet
        GroupId = 0
        AdminFlag = 4
        TraderCode = 5
        TotSize = 12
    End Enum

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        tmpTable = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' Setting ExitFlag here lets a SetGroup call still looping in DoEvents return False instead of
    ''' waiting on a closed form.
    ''' </summary>
    Private Sub frmTraderGroup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ExitFlag = True
        getFormPosition(Me)
    End Sub

    ''' <summary>
    ''' Order matters here: the table is created and bound before the grid is configured and filled,
    ''' and the combos must be filled before index 0 is selected below.
    ''' </summary>
    Private Sub frmTraderGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setFormPosition(Me)
        SetColor()
        Dim dcoldef As DataColumn = New DataColumn
        Dim Row As DataRow


        ' Columns are GroupId (max 12 chars), AdminFlag (Boolean) and TraderCode (max 7 chars);
        ' the search handlers pick one of them by the grid's active column index.
        tmpTable = New DataTable
        dcoldef = New DataColumn()

        dcoldef.ColumnName = "GroupId"
        dcoldef.DataType = System.Type.GetType("System.String")
        dcoldef.MaxLength = 12
        tmpTable.Columns.Add(dcoldef)

        dcoldef = New DataColumn()
        dcoldef.ColumnName = "AdminFlag"
        dcoldef.DataType = System.Type.GetType("System.Boolean")
        tmpTable.Columns.Add(dcoldef)

        dcoldef = New DataColumn()
        dcoldef.ColumnName = "TraderCode"
        dcoldef.DataType = System.Type.GetType("System.String")
        dcoldef.MaxLength = 7
        tmpTable.Columns.Add(dcoldef)

        MainGrid.Sheets(0).DataSource = tmpTable
        MainGrid.Sheets(0).SetColumnAllowAutoSort(-1, True)
        ConfMainGrid()
        ' Starts in step with the grid's initial active column, so the first LeaveCell does not
        ' clear the search text without reason.
        LastCol = 0
        FillGrid()
        FillCombo()
        ' Sorts the grid by Trader Code, so the first row matches the first trader in the combo
        ' only when the file is already in that order.
        MainGrid.Sheets(0).AutoSortColumn(0)
        ' Selecting index 0 raises SelectedIndexChanged, which loads the first trader's flag and
        ' group. With no groups file the combo is empty, and nothing is selected.
        If cmbTraderCode.Items.Count > 0 Then cmbTraderCode.SelectedIndex = 0
        Empty()

        BtnModify.Focus()

    End Sub

    ''' <summary>
    ''' Puts the editors back in view mode: all three disabled and the action button labelled for
    ''' Modify again.
    ''' </summary>
    Function Empty()
        cmbTraderCode.Enabled = False
        CmbGroupId.Enabled = False
        ChkAdminFlag.Enabled = False
        BtnModify.Text = "&Modify"
    End Function


    ''' <summary>
    ''' Fills both combos from the groups file, using field 0 as the group number and field 4 as the
    ''' trader code. Each value is compared only with the previous line's value, so a repeat is
    ''' dropped only when it follows directly. For example, groups 3, 3, 5, 3 give Group03, Group05,
    ''' Group03.
    ''' </summary>
    Function FillCombo()

        Dim ArrList As New ArrayList
        Dim Tempstr As String
        Dim GroupId As String
        Dim TraderCode As String

        Dim File As String
        Dim sr As StreamReader
        File = PathStr & "\DL_GROUPS.dat"
        ' Only the group list is cleared; the trader list is only added to, so a second call would
        ' append duplicate codes.
        CmbGroupId.Items.Clear()
        If System.IO.File.Exists(File) Then
            sr = New StreamReader(File)
            Tempstr = sr.ReadLine
            Do Until Tempstr Is Nothing
                Dim ar() As String
                ar = Tempstr.Split("|"c)

                If GroupId <> ar(0) Then
                    ' The string field is compared with a number through late-bound numeric
                    ' conversion, so "3" gives Group03 and "12" gives Group12; a non-numeric field
                    ' makes the comparison throw.
                    If ar(0) < 10 Then
                        CmbGroupId.Items.Add("Group0" + ar(0))
                    Else
                        CmbGroupId.Items.Add("Group" + ar(0))
                    End If
                    GroupId = ar(0)
                End If
                If TraderCode <> ar(4) Then
                    cmbTraderCode.Items.Add(ar(4))
                    TraderCode = ar(4)
                End If
                Tempstr = sr.ReadLine
            Loop
            sr.Close()
        End If
    End Function

    ''' <summary>
    ''' Reads every line first so the sheet's row count can be set once, then writes row i from line
    ''' i: field 4 goes to Trader Code, field 3 to Admin Flag (checked only for exactly "Y"), and
    ''' field 0 to Group Id with the same zero padding as FillCombo.
    ''' </summary>
    Function FillGrid()
        Dim i As Integer
        Dim DataArr() As String
        Dim Tempstr As String
        Dim File As String
        Dim sr As StreamReader
        Dim ArrList As New ArrayList
        File = PathStr & "\DL_GROUPS.dat"

        If System.IO.File.Exists(File) Then
            sr = New StreamReader(File)

            Tempstr = sr.ReadLine
            Do Until Tempstr Is Nothing
                ArrList.Add(Tempstr)
                Tempstr = sr.ReadLine
            Loop

            ' Sized to the line count, so an empty file leaves zero rows; a line with fewer than
            ' five fields throws when field 4 is read.
            MainGrid.Sheets(0).Rows.Count = ArrList.Count

            Dim tmpRowCnt As Integer = MainGrid.Sheets(0).Rows.Count
            For i = 0 To ArrList.Count - 1
                Tempstr = ArrList(i)
                DataArr = Tempstr.Split("|"c)
                MainGrid.Sheets(0).Cells(i, 0).Text = DataArr(4).ToString
                MainGrid.Sheets(0).Cells(i, 1).Value = IIf(DataArr(3).ToString = "Y", True, False)
                If DataArr(0) < 10 Then
                    MainGrid.Sheets(0).Cells(i, 2).Text = "Group0" + DataArr(0).ToString
                Else
                    MainGrid.Sheets(0).Cells(i, 2).Text = "Group" + DataArr(0).ToString
                End If

            Next i

            ' The success status is shown only when the file exists; with no file the grid and
            ' status are left as they were.
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Success, "Query Successful  ")
            sr.Close()
        End If

    End Function

    ''' <summary>
    ''' Sets the header text, widths and alignment for the three columns, makes Admin Flag a check
    ''' box column, and locks Trader Code and Admin Flag so that only Group Id can be edited. It is
    ''' called again after the grouping link is used, so these settings are reapplied.
    ''' </summary>
    Public Function ConfMainGrid()
        Dim bType As New CellType.CheckBoxCellType
        Dim im As New InputMap
        ' Maps Tab to no Spread action while focus is inside the grid, so the grid does not move
        ' between cells on Tab.
        im = MainGrid.GetInputMap(InputMapMode.WhenAncestorOfFocused)
        im.Put(New Keystroke(Keys.Tab, Keys.None), SpreadActions.None)
        With MainGrid.Sheets(0)


            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, 0).Text = "Trader Code"
            .ColumnHeader.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(0).Width = 100
            .Columns(0).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 1).Text = "Admin Flag"
            .ColumnHeader.Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
            .ColumnHeader.Cells(0, 1).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(1).Width = 70
            .Columns(1).VerticalAlignment = CellVerticalAlignment.Center

            .ColumnHeader.Cells(0, 2).Text = "Group Id"
            .ColumnHeader.Cells(0, 2).HorizontalAlignment = CellHorizontalAlignment.Left
            .ColumnHeader.Cells(0, 2).VerticalAlignment = CellVerticalAlignment.Center
            .Columns(2).Width = 100
            .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
        End With

        SetGridRow(MainGrid, 0)
        MainGrid.Sheets(0).Columns(0).Locked = True
        MainGrid.Sheets(0).Columns(1).CellType = bType
        MainGrid.Sheets(0).Columns(1).Locked = True
        MainGrid.Sheets(0).Columns(0).Locked = True

    End Function

    ''' <summary>
    ''' Ctrl+F opens Spread's own search dialog on the active sheet, separate from the type-to-find
    ''' search in KeyPress.
    ''' </summary>
    Private Sub MainGrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MainGrid.KeyDown
        If e.Control And e.KeyCode = Keys.F Then
            MainGrid.SearchWithDialog(MainGrid.ActiveSheetIndex, "", False, False, False, False, 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' Type-to-find in the active column. Each key adds to or removes from the text in lblSearch,
    ''' then the first match moves the active row. A key that finds nothing is removed again, so the
    ''' text always matches at least one row.
    ''' </summary>
    Private Sub MainGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MainGrid.KeyPress
        ' The column name comes from tmpTable by the grid's column index, so the search field and
        ' DataType test follow the table's column order.
        Dim findcol As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        Select Case e.KeyChar
            Case ControlChars.Back
                If lblSearch.Text.Length > 0 Then
                    Dim Row As Integer
                    Dim ColNo As Integer
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)

                    If tmpTable.Columns(findcol).DataType.Name = "String" Then


                        ' For string columns the typed text is escaped and used as a LIKE prefix.
                        ' The matches are sorted ascending, the first value is then found in the
                        ' grid's active column, and its row is made active.
                        Dim rowlist() As Data.DataRow = tmpTable.Select(findcol & " LIKE " & "'" & EscapeLikeValue(lblSearch.Text) & "*' ", findcol & " Asc")
                        If rowlist.Length > 0 Then
                            MainGrid.Search(0, rowlist(0).Item(findcol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, ColNo)
                            MainGrid.Sheets(0).ActiveRowIndex = Row
                        End If
                    Else

                        ' For columns that are not strings the grid is searched directly for the
                        ' text, and the row changes only when Search returns a row other than -1.
                        MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, ColNo)

                        If Not Row = -1 Then
                            MainGrid.Sheets(0).ActiveRowIndex = Row
                        End If

                    End If
                End If
                Exit Sub
            Case Else
                Dim Row As Integer
                Dim ColNo As Integer

                lblSearch.Text = lblSearch.Text & e.KeyChar

                If tmpTable.Columns(findcol).DataType.Name = "String" Then
                    ' For example, typing "T1" gives the filter "TraderCode LIKE 'T1*'" when
                    ' TraderCode is the column found for the active index, and the lowest matching
                    ' code is selected.
                    Dim rowlist() As Data.DataRow = tmpTable.Select(findcol & " LIKE " & "'" & EscapeLikeValue(lblSearch.Text) & "*' ", findcol & " Asc")
                    If rowlist.Length > 0 Then
                        MainGrid.Search(0, rowlist(0).Item(findcol), False, True, False, False, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, ColNo)
                        MainGrid.Sheets(0).ActiveRowIndex = Row
                    Else
                        ' No row starts with the new text, so the key just typed is dropped and
                        ' the selection stays where it was.
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If
                Else
                    MainGrid.Search(0, lblSearch.Text, False, False, False, True, 0, MainGrid.Sheets(0).ActiveColumnIndex, MainGrid.Sheets(0).Rows.Count, MainGrid.Sheets(0).ActiveColumnIndex, Row, ColNo)
                    If Not Row = -1 Then
                        MainGrid.Sheets(0).ActiveRowIndex = Row
                    Else
                        lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    End If

                End If
        End Select
    End Sub

    ''' <summary>
    ''' Makes typed text literal inside a DataTable LIKE pattern in single quotes. [, ], * and % are
    ''' wrapped in brackets so they are not read as wildcards, and each quote is doubled to stay
    ''' inside the string; for example a*b' becomes a[*]b''.
    ''' </summary>
    Private Function EscapeLikeValue(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(ch).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString
    End Function

    
    ''' <summary>
    ''' Resets the search text only when the column changes, so moving up or down within one column
    ''' keeps the prefix typed so far.
    ''' </summary>
    Private Sub MainGrid_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles MainGrid.LeaveCell
        If LastCol <> e.NewColumn Then
            lblSearch.Text = ""
            LastCol = e.NewColumn
        End If

    End Sub

    ''' <summary>
    ''' The link's own text holds the state: each click flips between the two captions and turns
    ''' auto-filter on or off for every column of the active sheet.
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
    ''' One handler serves all six export menu items. It builds a list table with an unnamed first
    ''' column and a ColName column holding three rows. The sender, form name, list and data table
    ''' are passed to SetExportFlagTrue, and the shared export form is then shown modally.
    ''' </summary>
    Private Sub MnuMark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuMark.Click, MnuExpToxlswithHD.Click, ExportToXmlToolStripMenuItem.Click, ExportToCSVToolStripMenuItem.Click, ExportToPDFToolStripMenuItem.Click, ExportToHTMLToolStripMenuItem.Click
        Dim Ta As Integer
        Dim expfrm As New frmExport
        Dim dcoldef As DataColumn = New DataColumn
        Dim Row As DataRow
        Dim dtExportDef As DataTable = New DataTable


        dcoldef = New DataColumn()
        dcoldef.ColumnName = " "
        dtExportDef.Columns.Add(dcoldef)

        dcoldef = New DataColumn()
        dcoldef.ColumnName = "ColName"
        dcoldef.DataType = System.Type.GetType("System.String")
        dcoldef.MaxLength = 50
        dtExportDef.Columns.Add(dcoldef)


        Row = dtExportDef.NewRow()
        Row("ColName") = "Session"
        dtExportDef.Rows.Add(Row)


        Row = dtExportDef.NewRow()
        Row("ColName") = "Start Time"
        dtExportDef.Rows.Add(Row)

        Row = dtExportDef.NewRow()
        Row("ColName") = "End Time"
        dtExportDef.Rows.Add(Row)


        SetExportFlagTrue(sender, FormName, dtExportDef, tmpTable)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Fills the shared frmExport directly instead of going through SetExportFlagTrue: it binds the
    ''' column list, ticks the first cell of every list row, sets only the XML flag and passes
    ''' tmpTable for export.
    ''' </summary>
    Private Sub ExportToXmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Ta As Integer
        Dim expfrm As New frmExport
        Dim dcoldef As DataColumn = New DataColumn
        Dim Row As DataRow
        Dim dtExportDef As DataTable = New DataTable

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in XML Format......."
        dcoldef = New DataColumn()
        dcoldef.ColumnName = " "
        dtExportDef.Columns.Add(dcoldef)

        dcoldef = New DataColumn()
        dcoldef.ColumnName = "ColName"
        dcoldef.DataType = System.Type.GetType("System.String")
        dcoldef.MaxLength = 50
        dtExportDef.Columns.Add(dcoldef)


        Row = dtExportDef.NewRow()
        Row("ColName") = "Session"
        dtExportDef.Rows.Add(Row)


        Row = dtExportDef.NewRow()
        Row("ColName") = "Start Time"
        dtExportDef.Rows.Add(Row)

        Row = dtExportDef.NewRow()
        Row("ColName") = "End Time"
        dtExportDef.Rows.Add(Row)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = dtExportDef
            For Ta = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Ta, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .ExcelWithHDFlag = False
            .XMLFlag = True
            .tmpPassTbl = tmpTable
        End With

        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Same as the XML handler, except that only ExcelWithHDFlag is set and the message names the
    ''' Excel with Headers format.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strPath As String
        Dim Ta As Integer
        Dim expfrm As New frmExport
        Dim dcoldef As DataColumn = New DataColumn
        Dim Row As DataRow
        Dim dtExportDef As DataTable = New DataTable
        Dim storageCellRange As FarPoint.Win.Spread.Model.CellRange

        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."
        dcoldef = New DataColumn()
        dcoldef.ColumnName = " "
        dtExportDef.Columns.Add(dcoldef)

        dcoldef = New DataColumn()
        dcoldef.ColumnName = "ColName"
        dcoldef.DataType = System.Type.GetType("System.String")
        dcoldef.MaxLength = 50
        dtExportDef.Columns.Add(dcoldef)


        Row = dtExportDef.NewRow()
        Row("ColName") = "Session"
        dtExportDef.Rows.Add(Row)


        Row = dtExportDef.NewRow()
        Row("ColName") = "Start Time"
        dtExportDef.Rows.Add(Row)

        Row = dtExportDef.NewRow()
        Row("ColName") = "End Time"
        dtExportDef.Rows.Add(Row)

        With frmExport
            .ExpGrid.Sheets(0).DataSource = dtExportDef
            For Ta = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(Ta, 0).Value = True
            Next
            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpTable
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpTable
        End With

        frmExport.ShowDialog()

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

    End Sub

  
    ''' <summary>
    ''' Hides the active row only; the row's data stays in the sheet, tmpTable and the groups file.
    ''' </summary>
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim RowIndex As Integer
        RowIndex = MainGrid.Sheets(0).ActiveRowIndex
        MainGrid.Sheets(0).Rows(RowIndex).Visible = False
    End Sub

   
    ''' <summary>
    ''' Scans the whole groups file for the selected trader code and loads that line's admin flag
    ''' and group into the editors. Each match overwrites the previous one, so the last matching
    ''' line wins; the editors keep their values when nothing matches.
    ''' </summary>
    Private Sub cmbTraderCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTraderCode.SelectedIndexChanged
        Dim strTracode As String
        Dim File As String
        Dim sr As StreamReader
        Dim ArrList As New ArrayList
        Dim Tempstr As String


        strTracode = cmbTraderCode.Text

        File = PathStr & "\DL_GROUPS.dat"

        If System.IO.File.Exists(File) Then
            sr = New StreamReader(File)
            Tempstr = sr.ReadLine
            Do Until Tempstr Is Nothing
                Dim ar() As String
                ar = Tempstr.Split("|"c)
                If strTracode = ar(4) Then
                    ChkAdminFlag.Checked = IIf(ar(3).ToString = "Y", True, False)
                    If ar(0) < 10 Then
                        CmbGroupId.Text = "Group0" + ar(0).ToString
                    Else
                        CmbGroupId.Text = "Group" + ar(0).ToString
                    End If
                End If
                Tempstr = sr.ReadLine
            Loop
            sr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Two-step button whose caption holds the state. Modify copies the active row's three cells
    ''' into the editors and enables the flag and group editors, leaving the trader code fixed.
    ''' Submit sends the change and, only when SetGroup returns True, writes the new group and flag
    ''' back to the same row.
    ''' </summary>
    Private Sub BtnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnModify.Click

        Dim Row As Integer

        Dim rowlist() As Data.DataRow
        Dim RwDtl As DataRow

        Dim findcol As String = tmpTable.Columns(MainGrid.Sheets(0).ActiveColumnIndex).ColumnName
        ' Read on every click; the row that Submit updates is the active row when Submit is
        ' pressed, not necessarily the one that was loaded by Modify.
        Row = MainGrid.Sheets(0).ActiveRowIndex

        Dim tmpStr As String = MainGrid.Sheets(0).GetText(Row, MainGrid.Sheets(0).ActiveColumnIndex)
        If BtnModify.Text = "&Modify" Then
            BtnModify.Text = "Submit"
            cmbTraderCode.Enabled = False
            ChkAdminFlag.Enabled = True
            CmbGroupId.Enabled = True
            ' Setting the combo's text can raise its SelectedIndexChanged, which reloads the flag
            ' and group from the file; the two lines after this one then set them from the grid
            ' row again.
            cmbTraderCode.Text = MainGrid.Sheets(0).GetText(Row, 0)
            CmbGroupId.Text = MainGrid.Sheets(0).GetText(Row, 2)
            ' The cell text is "True" or "False" and is converted to Boolean through the
            ' late-bound IIf condition.
            ChkAdminFlag.Checked = IIf(MainGrid.Sheets(0).GetText(Row, 1), True, False)

        ElseIf BtnModify.Text = "Submit" Then

            If SetGroup() Then
                MainGrid.Sheets(0).Cells(Row, 2).Text = CmbGroupId.Text
                MainGrid.Sheets(0).Cells(Row, 1).Value = ChkAdminFlag.Checked
            End If
            BtnModify.Text = "&Modify"
            cmbTraderCode.Enabled = False
            ChkAdminFlag.Enabled = False
            CmbGroupId.Enabled = False
            MainGrid.Focus()
        End If
        ' Runs after both branches, so focus ends on the flag check box even after the Submit
        ' branch has moved it to the grid.
        ChkAdminFlag.Focus()
    End Sub


    ''' <summary>
    ''' Builds one fixed 32-byte request from the editors, dispatches it with request code 1215 and
    ''' reply code 1315, and waits for the reply in Me.Tag. It returns True only when the reply
    ''' passes UpdateFBStatus and its 4-byte number at offset 12 is zero; a send failure, a failed
    ''' reply or closing the form all give False.
    ''' </summary>
    Function SetGroup() As Boolean

        Dim Byt0() As Byte
        Dim packetlength As Int32
        Dim Byt() As Byte
        Dim TempByt() As Byte
        Dim CurPos As Int32
        Dim Ta As Integer
        Dim tmpGroupId As Integer
        Dim EventDesc As New System.Text.StringBuilder

        Dim RetVal As Int32
        Dim tmpFbVal As Int32 = -1


        'Input Details
        Dim GroupId As String = CmbGroupId.Text
        Dim AdminFlag As Boolean = ChkAdminFlag.Checked
        Dim TraderCode As String = cmbTraderCode.Text

        ' New Byte(31) gives indexes 0 to 31, that is 32 bytes: a 20-byte header from offsets 0 to
        ' 16 followed by one group entry at 20 to 31.
        Byt0 = New Byte(31) {}

        Byt = GetInt2ByteArr(28)
        Array.Copy(Byt, 0, Byt0, 0, 4)

        Byt = GetInt2ByteArr(1215)
        Array.Copy(Byt, 0, Byt0, 4, 4)

        Byt = GetInt2ByteArr(5000)
        Array.Copy(Byt, 0, Byt0, 8, 4)

        ' Offsets 12 and 16 both receive 1, matching the single group entry written after them.
        Byt = GetInt2ByteArr(1)
        Array.Copy(Byt, 0, Byt0, 12, 4)

        Byt = GetInt2ByteArr(1)
        Array.Copy(Byt, 0, Byt0, 16, 4)

        ' Mid from position 6 skips the five letters of "Group", so "Group05" gives 5 and
        ' "Group12" gives 12. Text without a number after them gives 0.
        tmpGroupId = CInt(Val(Mid(GroupId, 6)))
        Byt = GetInt2ByteArr(tmpGroupId)
        Array.Copy(Byt, 0, Byt0, 20, 4)

        ' 89 and 78 are the character codes of Y and N, the same letters the groups file uses for
        ' this flag.
        Byt0(24) = IIf(ChkAdminFlag.Checked, 89, 78)
        ' The trimmed code is padded with spaces to exactly seven characters, for example "AB12"
        ' becomes "AB12" plus three spaces, and the first seven bytes are copied into offsets 25
        ' to 31. The trimmed code must be at most seven characters, the TraderCode column's limit,
        ' or Space receives a negative count.
        Byt = System.Text.Encoding.UTF8.GetBytes(Microsoft.VisualBasic.Trim(TraderCode) & Space(7 - (Microsoft.VisualBasic.Trim(TraderCode).Length)))
        Array.Copy(Byt, 0, Byt0, 25, 7)

        ' A non-array placeholder in Tag lets the wait loop tell whether a reply has arrived: the
        ' loop ends only once Tag holds an array.
        Me.Tag = New Button()
        ' The form itself is passed to DispatchMsg, and the loop below waits for Tag to become the
        ' reply bytes.
        RetVal = MITAREN_MsgBridge.DispatchMsg(Byt0, 1215, 1315, Me, True, True)

        ' A return equal to the buffer length counts as sent; any other value is treated as a
        ' transmission error without waiting.
        If RetVal = Byt0.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Trader Group modify Query Sent, Waiting for Reply !")
            ' There is no time limit here; the loop runs until Tag holds an array or the form
            ' closes. DoEvents keeps the form painting, and it also lets other event handlers run
            ' while this call is still waiting, so Modify is disabled during the wait.
            ExitFlag = False
            BtnModify.Enabled = False
            While (Me.Tag.GetType().IsArray = False) AndAlso Not ExitFlag
                Application.DoEvents()
            End While
            BtnModify.Enabled = True
            ' On close the reply registration for 1315 is removed before returning, as on the
            ' normal path below, so both exits clean it up.
            If ExitFlag Then
                MITAREN_MsgBridge.RemoveMsgNode(1315)
                Return False
            End If
            TempByt = DirectCast(Me.Tag, Byte())
            Me.Tag = Nothing
            MITAREN_MsgBridge.RemoveMsgNode(1315)
            ' The reply's own status is checked first; the number at offset 12 decides the result
            ' only when that status is success, and otherwise the result is forced to 1.
            If UpdateFBStatus(lblReplyImage, lblReplyText, TempByt) = eFBStatus.eFBStatus_Success Then
                tmpFbVal = GetNumber(TempByt, 12, 4)
            Else
                tmpFbVal = 1
            End If
        Else
            tmpFbVal = 1
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
        End If

        If tmpFbVal = 0 Then
            Return True
        Else
            Return False
        End If


    End Function


    ''' <summary>
    ''' Both combo boxes share one type-ahead handler and one search string.
    ''' </summary>
    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CmbGroupId.KeyPress, cmbTraderCode.KeyPress
        FindItemHelpString(sender, e)

    End Sub


    ''' <summary>
    ''' Type-ahead for a combo box. Letters, digits, punctuation and spaces are added to FindStr,
    ''' and the first item starting with it is selected. A character that finds no item is dropped
    ''' again, and handled keys do not reach the combo's own handling.
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim intFindVal As Integer
        Dim cmbSender As System.Windows.Forms.ComboBox = DirectCast(sender, ComboBox)

        If (Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar)) Then
            FindStr += e.KeyChar
            intFindVal = cmbSender.FindString(FindStr)
            If Not (intFindVal = -1) Then
                cmbSender.SelectedIndex = intFindVal
            Else
                ' Keeps FindStr equal to the longest prefix that still finds an item; for example
                ' typing "A", "B", "Z" where no item starts with "ABZ" leaves "AB".
                If Len(FindStr) > 0 Then FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            e.Handled = True
        End If
        ' Backspace, character code 8, shortens the prefix. Once it is empty the first item is
        ' selected, otherwise the shorter prefix is searched again.
        If Asc(e.KeyChar) = 8 Then

            If Len(FindStr) > 0 Then FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            ' Selecting an item on a combo with no items would fail, so this branch expects the
            ' list to be filled.
            If FindStr.Length = 0 Then
                cmbSender.SelectedIndex = 0
                e.Handled = True
            Else
                intFindVal = cmbSender.FindString(FindStr)
                If Not intFindVal = -1 Then cmbSender.SelectedIndex = intFindVal
                e.Handled = True
            End If
        End If
        ' Selects as many characters as the typed prefix, counted from the start of the current
        ' selection.
        cmbSender.SelectionLength = FindStr.Length
    End Sub
    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbGroupId.Enter, cmbTraderCode.Enter
        FindStr = ""
    End Sub
    ''' <summary>
    ''' After SetGrouping changes the grid's grouping state, ConfMainGrid runs again so the column
    ''' headers, widths and cell types are set once more.
    ''' </summary>
    Private Sub llGrouping_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llGrouping.LinkClicked
        SetGrouping(llGrouping, MainGrid, lblGroupingPolicy, cbGroupingPolicy)
        Call ConfMainGrid()
    End Sub

    Private Sub cbGroupingPolicy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGroupingPolicy.SelectedIndexChanged
        ApplyGroupingPolicy(MainGrid, cbGroupingPolicy)
    End Sub
    ''' <summary>
    ''' Applies the shared colour scheme to the panels, labels, links, combos, buttons and the grid
    ''' skin; it has no failure path and returns True in every case.
    ''' </summary>
    Public Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor


        lblSearch.ForeColor = clsCustColor.Label_ForeColor
        lblSearch.BackColor = clsCustColor.Label_BackColor

        lblGroupingPolicy.ForeColor = clsCustColor.Label_ForeColor
        lblGroupingPolicy.BackColor = clsCustColor.Label_BackColor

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

        cbGroupingPolicy.ForeColor = clsCustColor.cmbBox_foreColor
        cbGroupingPolicy.BackColor = clsCustColor.cmbBox_BackColor

        Label5.ForeColor = clsCustColor.Label_ForeColor
        Label5.BackColor = clsCustColor.Label_BackColor

        FlowLayoutPanel1.ForeColor = clsCustColor.Label_ForeColor
        FlowLayoutPanel1.BackColor = clsCustColor.Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        Panel5.BackColor = clsCustColor.RegularPanel_BackColor

        Label2.ForeColor = clsCustColor.Para_Label_ForeColor
        Label2.BackColor = clsCustColor.Para_Label_BackColor

        Label20.ForeColor = clsCustColor.Para_Label_ForeColor
        Label20.BackColor = clsCustColor.Para_Label_BackColor

        ChkAdminFlag.ForeColor = clsCustColor.ChkBox_GroupBox_ForeColor
        ChkAdminFlag.BackColor = clsCustColor.ChkBox_GroupBox_BackColor

        cmbTraderCode.ForeColor = clsCustColor.cmbBox_foreColor
        cmbTraderCode.BackColor = clsCustColor.cmbBox_BackColor

        CmbGroupId.ForeColor = clsCustColor.cmbBox_foreColor
        CmbGroupId.BackColor = clsCustColor.cmbBox_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor

        BtnModify.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnModify.BackColor = clsCustColor.ActionButton_BackColor

        BtnUpdate.ForeColor = clsCustColor.ActionButton_ForeColor
        BtnUpdate.BackColor = clsCustColor.ActionButton_BackColor

        btnDel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnDel.BackColor = clsCustColor.ActionButton_BackColor

        btnAdd.ForeColor = clsCustColor.ActionButton_ForeColor
        btnAdd.BackColor = clsCustColor.ActionButton_BackColor

        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        clsCustColor.SetGridSkin(MainGrid)

        Return True
    End Function
End Class
