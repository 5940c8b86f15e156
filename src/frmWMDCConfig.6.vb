' Drives the editing, marking and validation behaviour of a settings form that has three
' spreadsheet grids: a colour-rule grid, a series grid and an export-column grid. In the colour
' grid, edits to the first two columns are redirected to combo boxes laid over the cell. Those
' combos search as the user types, using the shared FindStr buffer, which is cleared on Enter; on
' Leave the combo's text is written back into the active row. Menu and button handlers copy, paste
' and clear rule rows, set or clear selection flags, reorder export rows and reset them from
' Init.MWDCColArr. Confirm runs ValidateTxtMWName before MakeLineStr, and the enums at the end
' give the column indices every handler relies on.
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType


Partial Public Class frmWMDCConfig
    Inherits System.Windows.Forms.Form

    'Copy-Paste

    Private Sub ColorGrid_EditChange(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles ColorGrid.EditChange
        Dim dtScrip As New DataTable, dtKeys As New DataTable
        ' Each branch places its combo exactly over the grid's editing control, so the list
        ' appears where the cell is being typed. Focus then moves to the combo, so its Leave
        ' handler later writes the choice back.
        If (e.Column = cColorGrid.ClUChange) Then
            cmbClUChange.Left = e.EditingControl.Left
            cmbClUChange.Top = e.EditingControl.Top
            cmbClUChange.Width = e.EditingControl.Width
            cmbClUChange.Height = e.EditingControl.Height
            ' The cell text is trimmed before the lookup so surrounding spaces do not stop a
            ' match. Text is then assigned directly so the combo shows the cell's current text
            ' even when the lookup selects nothing.
            cmbClUChange.SelectedValue = MWArrFindByColName(Trim(e.EditingControl.Text))
            cmbClUChange.Text = e.EditingControl.Text
            cmbClUChange.Visible = True
            cmbClUChange.Focus()
        ElseIf (e.Column = cColorGrid.ClUComp) Then
            CmbCLUComp.Left = e.EditingControl.Left
            CmbCLUComp.Top = e.EditingControl.Top
            CmbCLUComp.Width = e.EditingControl.Width
            CmbCLUComp.Height = e.EditingControl.Height
            ' Unlike the ClUChange branch, this one sets only SelectedValue and never copies the
            ' cell text into the combo.
            CmbCLUComp.SelectedValue = MWArrFindByColName(Trim(e.EditingControl.Text))
            CmbCLUComp.Visible = True
            CmbCLUComp.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The Visible test limits the write-back to a combo opened by ColorGrid_EditChange; hiding it
    ''' first means a later Leave does nothing. Afterwards the active cell moves to the ClUComp
    ''' column of the same row, so editing continues there.
    ''' </summary>
    Private Sub cmbClUChange_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbClUChange.Leave
        If (cmbClUChange.Visible) Then
            ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, cColorGrid.ClUChange).Text = cmbClUChange.Text
            cmbClUChange.Visible = False
            ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, cColorGrid.ClUComp)
        End If
    End Sub
    ''' <summary>
    ''' Same write-back as cmbClUChange_Leave, but for the ClUComp column; the active cell stays on
    ''' that column.
    ''' </summary>
    Private Sub CmbCLUComp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbCLUComp.Leave
        If (CmbCLUComp.Visible) Then
            ColorGrid.Sheets(0).Cells(ColorGrid.Sheets(0).ActiveRowIndex, cColorGrid.ClUComp).Text = CmbCLUComp.Text
            CmbCLUComp.Visible = False
            ColorGrid.Sheets(0).SetActiveCell(ColorGrid.Sheets(0).ActiveRowIndex, cColorGrid.ClUComp)
        End If
    End Sub
    ''' <summary>
    ''' Both overlay combos share this handler, so they use the same type-ahead search and the same
    ''' FindStr buffer.
    ''' </summary>
    Private Sub FindHelp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
       Handles CmbCLUComp.KeyPress, cmbClUChange.KeyPress
        FindItemHelpString(sender, e)
    End Sub
    ''' <summary>
    ''' FindStr holds the prefix typed so far, and ComboBox.FindString returns the first item that
    ''' starts with it. When an added character matches nothing, it is removed again, so the buffer
    ''' always holds the longest prefix that matched. Example: with items "LTP" and "LTQ", typing L
    ''' then T selects "LTP"; typing X next finds no item, and FindStr goes back to "LT".
    ''' </summary>
    Private Sub FindItemHelpString(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim i As Integer
        Dim cmbvalue As ComboBox = CType(sender, System.Windows.Forms.ComboBox)
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            FindStr += e.KeyChar
            i = cmbvalue.FindString(FindStr)
            If Not i = -1 Then
                cmbvalue.SelectedIndex = i
            Else
                If Len(FindStr) > 0 Then
                    FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
                End If
            End If
            ' Marking the key handled stops the combo's own key handling, so only this search
            ' changes the selection.
            e.Handled = True
        End If
        ' Backspace (character code 8) removes the last buffered character and searches again with
        ' the shorter prefix. When the buffer becomes empty, the first item is selected instead.
        If Asc(e.KeyChar) = 8 Then
            If Len(FindStr) > 0 Then
                FindStr = Mid(FindStr, 1, Len(FindStr) - 1)
            End If
            If FindStr.Length <> 0 Then
                i = cmbvalue.FindString(FindStr)
                If i = -1 Then
                Else
                    cmbvalue.SelectedIndex = i
                End If
                e.Handled = True
            Else
                cmbvalue.SelectedIndex = 0
                e.Handled = True
            End If
        End If
        ' The selection length is set to the buffer length, so the highlighted part of the text
        ' covers as many characters as have been typed.
        cmbvalue.SelectionLength = FindStr.Length
    End Sub
    ''' <summary>
    ''' Clearing the buffer each time a combo gets focus stops a search from carrying over between
    ''' the two combos or between visits.
    ''' </summary>
    Private Sub FindHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles CmbCLUComp.Enter, cmbClUChange.Enter
        FindStr = ""
    End Sub
   
    ''' <summary>
    ''' While checked, the series selection-flag column is locked so the flags cannot be edited.
    ''' Unchecking unlocks the column and then marks every series by calling btnSrMarkAll_Click.
    ''' </summary>
    Private Sub ChkTouchLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkTouchLine.CheckedChanged
        If ChkTouchLine.Checked Then
            Me.SeriesGrid.Sheets(0).Columns(cSeriesGrid.SelFlag).Locked = True
        Else
            Me.SeriesGrid.Sheets(0).Columns(cSeriesGrid.SelFlag).Locked = False
            btnSrMarkAll_Click(btnSrMarkAll, New System.EventArgs)
        End If

    End Sub
    ''' <summary>
    ''' Only the row index is stored. Paste reads the source row when it runs, so any changes made
    ''' to that row in between are what get pasted.
    ''' </summary>
    Private Sub Mnucopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mnucopy.Click
        tmpCopy = ColorGrid.Sheets(0).ActiveRowIndex
    End Sub
    ''' <summary>
    ''' For every column, copies text, back colour, fore colour and cell type from the stored row
    ''' into the active row. Pasting onto the copied row itself does nothing.
    ''' </summary>
    Private Sub MnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPaste.Click
        Dim i As Integer
        tmpPaste = ColorGrid.Sheets(0).ActiveRowIndex
        If tmpCopy = tmpPaste Then Exit Sub
        For i = 0 To ColorGrid.Sheets(0).ColumnCount - 1
            With ColorGrid.Sheets(0)
                .Cells(tmpPaste, i).Text = .Cells(tmpCopy, i).Text
                .Cells(tmpPaste, i).BackColor = .Cells(tmpCopy, i).BackColor
                .Cells(tmpPaste, i).ForeColor = .Cells(tmpCopy, i).ForeColor
                .Cells(tmpPaste, i).CellType = .Cells(tmpCopy, i).CellType
            End With
        Next
    End Sub
    ''' <summary>
    ''' When GetSelection(0) returns a range, only the rows of that first range get True in column
    ''' 0, and the method exits. Example: a range starting at row 3 with RowCount 4 marks rows 3 to
    ''' 6. A Nothing result is treated as no selection, and every row is marked.
    ''' </summary>
    Private Sub MnuSrMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSrMarkAll.Click
        Dim cellRange As CellRange = SeriesGrid.Sheets(0).GetSelection(0)
        Dim row As Integer
        Dim rowCount As Long
        Dim colCount As Long

        If Not cellRange Is Nothing Then
            Dim startRow As Integer = cellRange.Row
            Dim endRow As Integer = cellRange.Row + cellRange.RowCount - 1
            For row = startRow To endRow
                SeriesGrid.Sheets(0).Cells.Get(row, 0).Value = True
            Next
            Exit Sub
        End If

        ' The row and column counts are read before the loop and written back after it, so the
        ' sheet keeps its dimensions once the loop ends.
        rowCount = SeriesGrid.Sheets(0).Rows.Count
        colCount = SeriesGrid.Sheets(0).Columns.Count
        For row = 0 To SeriesGrid.Sheets(0).Rows.Count - 1
            SeriesGrid.Sheets(0).Cells.Get(row, 0).Value = True
        Next
        SeriesGrid.Sheets(0).Columns.Count = colCount
        SeriesGrid.Sheets(0).Rows.Count = rowCount
    End Sub
    ''' <summary>
    ''' Same as MnuSrMarkAll_Click, but sets the column-0 flags to False.
    ''' </summary>
    Private Sub MnuSrUnMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSrUnMarkAll.Click
        Dim cellRange As CellRange = SeriesGrid.Sheets(0).GetSelection(0)
        Dim row As Integer
        Dim rowCount As Long
        Dim colCount As Long

        If Not cellRange Is Nothing Then
            Dim startRow As Integer = cellRange.Row
            Dim endRow As Integer = cellRange.Row + cellRange.RowCount - 1
            For row = startRow To endRow
                SeriesGrid.Sheets(0).Cells.Get(row, 0).Value = False
            Next
            Exit Sub
        End If

        rowCount = SeriesGrid.Sheets(0).Rows.Count
        colCount = SeriesGrid.Sheets(0).Columns.Count
        For row = 0 To SeriesGrid.Sheets(0).Rows.Count - 1
            SeriesGrid.Sheets(0).Cells.Get(row, 0).Value = False
        Next
        SeriesGrid.Sheets(0).Columns.Count = colCount
        SeriesGrid.Sheets(0).Rows.Count = rowCount

    End Sub

    ''' <summary>
    ''' Same selection-or-whole-sheet rule as the series menu, applied to the column-0 flags of
    ''' ExpGrid.
    ''' </summary>
    Private Sub MnuClMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuClMarkAll.Click
        Dim cellRange As CellRange = ExpGrid.Sheets(0).GetSelection(0)
        Dim row As Integer
        Dim rowCount As Long
        Dim colCount As Long

        If Not cellRange Is Nothing Then
            Dim startRow As Integer = cellRange.Row
            Dim endRow As Integer = cellRange.Row + cellRange.RowCount - 1
            For row = startRow To endRow
                ExpGrid.Sheets(0).Cells.Get(row, 0).Value = True
            Next
            Exit Sub
        End If

        rowCount = ExpGrid.Sheets(0).Rows.Count
        colCount = ExpGrid.Sheets(0).Columns.Count
        For row = 0 To ExpGrid.Sheets(0).Rows.Count - 1
            ExpGrid.Sheets(0).Cells.Get(row, 0).Value = True
        Next
        ExpGrid.Sheets(0).Columns.Count = colCount
        ExpGrid.Sheets(0).Rows.Count = rowCount
    End Sub
    ''' <summary>
    ''' Same as MnuClMarkAll_Click, but clears the ExpGrid flags.
    ''' </summary>
    Private Sub MnuClUnMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuClUnMarkAll.Click

        Dim cellRange As CellRange = ExpGrid.Sheets(0).GetSelection(0)
        Dim row As Integer
        Dim rowCount As Long
        Dim colCount As Long

        If Not cellRange Is Nothing Then
            Dim startRow As Integer = cellRange.Row
            Dim endRow As Integer = cellRange.Row + cellRange.RowCount - 1
            For row = startRow To endRow
                ExpGrid.Sheets(0).Cells.Get(row, 0).Value = False
            Next
            Exit Sub
        End If

        rowCount = ExpGrid.Sheets(0).Rows.Count
        colCount = ExpGrid.Sheets(0).Columns.Count
        For row = 0 To ExpGrid.Sheets(0).Rows.Count - 1
            ExpGrid.Sheets(0).Cells.Get(row, 0).Value = False
        Next
        ExpGrid.Sheets(0).Columns.Count = colCount
        ExpGrid.Sheets(0).Rows.Count = rowCount

    End Sub

    ''' <summary>
    ''' Validation comes first, so nothing is built or saved when the name or column selection is
    ''' rejected. After MakeLineStr, the form is closed through the cancel handler, and the user is
    ''' told to reload the market watch window. When isNewMW is set, tmpfrmMW is also closed.
    ''' </summary>
    Private Sub btnConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfirm.Click
        Dim tmpSeries As MarketWatchDCSettings, tmpCols As MarketWatchDCSettings

        If Not ValidateTxtMWName() Then Exit Sub

        Call MakeLineStr()

        btnCancel_Click(sender, New System.EventArgs)
        MsgBox("If you have made changes either in colour configuration or column configuration." & vbCrLf & "Please, reload Market Watch window for changes to take place.", MsgBoxStyle.Exclamation)

        If isNewMW Then
            tmpfrmMW.Close()
        End If
    End Sub
    Private Sub txtMWName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMWName.Validating
    End Sub

    ''' <summary>
    ''' Returns False in three cases: the name is blank, the name box is enabled and
    ''' GetElementByName already finds that name, or no ExpGrid row is flagged. All checks run in
    ''' one call, so more than one message can appear.
    ''' </summary>
    Function ValidateTxtMWName() As Boolean
        Dim retVal As Boolean
        Dim tmpDc As New MWDCClass
        Dim tmpMwTmp As New MarketWatchDCSettings, tmpMw As MWDCClass
        retVal = True

        If Trim(txtMWName.Text) <> "" Then
            ' A disabled name box means an existing setting is being edited (see
            ' frmWMConfig_Shown), so the duplicate-name check is skipped.
            If txtMWName.Enabled = True Then
                tmpMw = tmpMwTmp.GetElementByName(txtMWName.Text)
                If Not tmpMw Is Nothing Then
                    MsgBox("Setting Name Alredy Exists.", MsgBoxStyle.Critical)
                    retVal = False
                End If
            End If
        Else
            MsgBox("Enter Setting Name.", MsgBoxStyle.Critical)
            retVal = False
        End If

        Dim row As Integer
        Dim gridView As SheetView
        gridView = ExpGrid.Sheets(0)
        ' Despite its name, rowCount is a flag; the loop sets it and stops at the first selected
        ' row.
        Dim rowCount As Boolean

        row = 0
        For row = 0 To gridView.RowCount - 1
            If gridView.Cells.Get(row, cExpGrid.SelFlag).Value Then
                rowCount = True
                Exit For
            End If
        Next
        gridView = Nothing
        If Not rowCount Then
            MsgBox("At least one column should be selected.", MsgBoxStyle.Critical)
            retVal = False
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' For each rule row where both ClUChange and ClUComp are filled, colours the button cells of
    ''' the three conditions from their sample cells. The fore colour of sample column 4 goes to
    ''' column 2 and its back colour to column 3; sample 7 feeds columns 5 and 6; sample 10 feeds
    ''' columns 8 and 9. Rows with either column blank are left unchanged.
    ''' </summary>
    Function SetColor()
        Dim i As Integer
        Dim buttonCellType3 As ButtonCellType = New ButtonCellType
        Dim buttonCellType4 As ButtonCellType = New ButtonCellType
        Dim buttonCellType5 As ButtonCellType = New ButtonCellType
        Dim buttonCellType6 As ButtonCellType = New ButtonCellType
        Dim buttonCellType7 As ButtonCellType = New ButtonCellType
        Dim buttonCellType8 As ButtonCellType = New ButtonCellType

        Dim gridView As SheetView
        gridView = ColorGrid.Sheets(0)

        For i = 0 To gridView.Rows.Count - 1
            If (gridView.Cells.Get(i, cColorGrid.ClUChange).Text <> "") And (gridView.Cells.Get(i, cColorGrid.ClUComp).Text <> "") Then

                ' Each cell gets its own new ButtonCellType, so setting one button's colour cannot
                ' recolour another cell.
                buttonCellType3 = New ButtonCellType
                buttonCellType3.ButtonColor = gridView.Cells.Get(i, 4).ForeColor
                gridView.Cells.Get(i, 2).CellType = buttonCellType3

                buttonCellType4 = New ButtonCellType
                buttonCellType4.ButtonColor = gridView.Cells.Get(i, 4).BackColor
                gridView.Cells.Get(i, 3).CellType = buttonCellType4


                buttonCellType5 = New ButtonCellType
                buttonCellType5.ButtonColor = gridView.Cells.Get(i, 7).ForeColor
                gridView.Cells.Get(i, 5).CellType = buttonCellType5

                buttonCellType6 = New ButtonCellType
                buttonCellType6.ButtonColor = gridView.Cells.Get(i, 7).BackColor
                gridView.Cells.Get(i, 6).CellType = buttonCellType6


                buttonCellType7 = New ButtonCellType
                buttonCellType7.ButtonColor = gridView.Cells.Get(i, 10).ForeColor
                gridView.Cells.Get(i, 8).CellType = buttonCellType7

                buttonCellType8 = New ButtonCellType
                buttonCellType8.ButtonColor = gridView.Cells.Get(i, 10).BackColor
                gridView.Cells.Get(i, 9).CellType = buttonCellType8

            End If

        Next
        gridView = Nothing
    End Function

    ''' <summary>
    ''' Reads the stored settings and marks every entry with the fixed name "IIBX Default" as
    ''' default ("Y"). For each such entry, the first item of Start's drop-down is made bold. The
    ''' settings are then written back; other entries' IS_DEFAULT values are not touched here.
    ''' </summary>
    Function SetNMCEDefault()

        Dim i As Integer
        Dim tmpDc As New MarketWatchDCSettings, tmpMw As New MWDCClass
        Dim tsm As ToolStripMenuItem
        Dim tsmNewFont As Font

        tmpDc.ReadSettings()
        For i = 0 To tmpDc.MWDCDet.Count - 1
            If CType(tmpDc.MWDCDet.Item(i), MWDCClass).Name = "IIBX Default" Then
                CType(tmpDc.MWDCDet.Item(i), MWDCClass).IS_DEFAULT = "Y"
                tsm = CType(Start.ToolStripDropDownButtonDC.DropDownItems(0), ToolStripMenuItem)
                ' A new Font is built because a font's style cannot be changed in place. It keeps
                ' the item's family and size and only adds bold.
                tsmNewFont = New Font(tsm.Font.FontFamily, tsm.Font.Size, FontStyle.Bold, GraphicsUnit.Point)
                Start.ToolStripDropDownButtonDC.DropDownItems(0).Font = tsmNewFont
            End If
        Next
        tmpDc.WriteSettings()

    End Function

    ''' <summary>
    ''' Resets every column of the active colour row. The three sample cells go back to "Sample" in
    ''' black on white, and UpdateTrade becomes False. Every other cell is emptied and set to black
    ''' on white.
    ''' </summary>
    Private Sub MnuClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuClear.Click
        Dim i As Integer
        Dim tmpCellType As ButtonCellType
        Dim tmpRow As Integer = ColorGrid.Sheets(0).ActiveRowIndex
        For i = 0 To ColorGrid.Sheets(0).ColumnCount - 1
            With ColorGrid.Sheets(0)
                If i = cColorGrid.CondSSample Then
                    .Cells(tmpRow, i).Text = "Sample"
                    .Cells(tmpRow, i).BackColor = Color.White
                    .Cells(tmpRow, i).ForeColor = Color.Black
                ElseIf i = cColorGrid.CondGSample Then
                    .Cells(tmpRow, i).Text = "Sample"
                    .Cells(tmpRow, i).BackColor = Color.White
                    .Cells(tmpRow, i).ForeColor = Color.Black
                ElseIf i = cColorGrid.CondLSample Then
                    .Cells(tmpRow, i).Text = "Sample"
                    .Cells(tmpRow, i).BackColor = Color.White
                    .Cells(tmpRow, i).ForeColor = Color.Black
                ElseIf i = cColorGrid.UpdateTrade Then
                    .Cells(tmpRow, i).Value = False
                Else
                    tmpCellType = CType(.Cells(tmpRow, i).CellType, ButtonCellType)
                    ' For button cells, the button colour is also reset to white; other cells only
                    ' have their text and colours cleared.
                    If Not tmpCellType Is Nothing Then
                        tmpCellType.ButtonColor = Color.White
                        .Cells(tmpRow, i).Text = ""

                        .Cells(tmpRow, i).BackColor = Color.White
                        .Cells(tmpRow, i).ForeColor = Color.Black
                    Else
                        .Cells(tmpRow, i).Text = ""
                        .Cells(tmpRow, i).BackColor = Color.White
                        .Cells(tmpRow, i).ForeColor = Color.Black
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Swaps the flag, name and code (columns 0 to 2) of the active ExpGrid row with the row above.
    ''' It then moves the active row up with the data and scrolls it into view. An index of -1 means
    ''' no active row, and row 0 cannot move up.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim tmpBl As Boolean
        Dim tmpStr As String, tmpStr2 As String

        If ExpGrid.Sheets(0).ActiveRowIndex = -1 Then Exit Sub
        If ExpGrid.Sheets(0).ActiveRowIndex = 0 Then
            MsgBox("You are at top position, Cann't Move Up.", MsgBoxStyle.Information)
            Exit Sub
        End If
        With ExpGrid.Sheets(0)
            ' The active row's values are saved first, because the next three lines overwrite them
            ' with the upper row's values.
            tmpStr = .Cells.Get(.ActiveRowIndex, 2).Text
            tmpStr2 = .Cells.Get(.ActiveRowIndex, 1).Text
            tmpBl = .Cells.Get(.ActiveRowIndex, 0).Value

            .Cells.Get(.ActiveRowIndex, 2).Text = .Cells.Get(.ActiveRowIndex - 1, 2).Text
            .Cells.Get(.ActiveRowIndex, 1).Text = .Cells.Get(.ActiveRowIndex - 1, 1).Text
            .Cells.Get(.ActiveRowIndex, 0).Value = .Cells.Get(.ActiveRowIndex - 1, 0).Value

            .Cells.Get(.ActiveRowIndex - 1, 2).Text = tmpStr
            .Cells.Get(.ActiveRowIndex - 1, 1).Text = tmpStr2
            .Cells.Get(.ActiveRowIndex - 1, 0).Value = tmpBl
        End With
        ExpGrid.Sheets(0).ActiveRowIndex = ExpGrid.Sheets(0).ActiveRowIndex - 1
        ExpGrid.ShowRow(0, ExpGrid.Sheets(0).ActiveRowIndex, VerticalPosition.Nearest)
    End Sub
    ''' <summary>
    ''' Mirror of btnMoveUp_Click: swaps columns 0 to 2 with the row below and follows the row down.
    ''' The last row cannot move.
    ''' </summary>
    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim tmpBl As Boolean
        Dim tmpStr As String, tmpStr3 As String

        If ExpGrid.Sheets(0).ActiveRowIndex = -1 Then Exit Sub
        If ExpGrid.Sheets(0).ActiveRowIndex = ExpGrid.Sheets(0).Rows.Count - 1 Then
            MsgBox("You are at Last position, Cann't Move Down.", MsgBoxStyle.Information)
            Exit Sub
        End If

        With ExpGrid.Sheets(0)
            tmpStr = .Cells.Get(.ActiveRowIndex, 1).Text
            tmpBl = .Cells.Get(.ActiveRowIndex, 0).Value
            tmpStr3 = .Cells.Get(.ActiveRowIndex, 2).Value

            .Cells.Get(.ActiveRowIndex, 1).Text = .Cells.Get(.ActiveRowIndex + 1, 1).Text
            .Cells.Get(.ActiveRowIndex, 0).Value = .Cells.Get(.ActiveRowIndex + 1, 0).Value
            .Cells.Get(.ActiveRowIndex, 2).Value = .Cells.Get(.ActiveRowIndex + 1, 2).Value

            .Cells.Get(.ActiveRowIndex + 1, 2).Text = tmpStr3
            .Cells.Get(.ActiveRowIndex + 1, 1).Text = tmpStr
            .Cells.Get(.ActiveRowIndex + 1, 0).Value = tmpBl
        End With

        ExpGrid.Sheets(0).ActiveRowIndex = ExpGrid.Sheets(0).ActiveRowIndex + 1
        ExpGrid.ShowRow(0, ExpGrid.Sheets(0).ActiveRowIndex, VerticalPosition.Nearest)
    End Sub
    ''' <summary>
    ''' Rewrites the first MWDCColArr.Length rows of ExpGrid in array order, with every flag set,
    ''' each description as the name and each column name as the code. The grid must have at least
    ''' that many rows, and rows beyond them are left unchanged.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dim i As Integer

        With ExpGrid.Sheets(0)
            For i = 0 To Init.MWDCColArr.Length - 1
                .Cells.Get(i, cExpGrid.SelFlag).Value = True
                .Cells.Get(i, cExpGrid.ColName).Text = Init.MWDCColArr(i).ColDesc
                .Cells.Get(i, cExpGrid.ColCode).Text = Init.MWDCColArr(i).ColName
            Next
        End With
    End Sub
    ''' <summary>
    ''' Unlike the context-menu versions, these buttons ignore the selection and always change every
    ''' row's flag.
    ''' </summary>
    Private Sub btnSrMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSrMarkAll.Click
        Dim i As Integer = 0

        With SeriesGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                .Cells(i, cSeriesGrid.SelFlag).Value = True
            Next
        End With
    End Sub
    Private Sub btnSrUnmarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSrUnmarkAll.Click
        Dim i As Integer = 0
        With SeriesGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                .Cells(i, cSeriesGrid.SelFlag).Value = False
            Next
        End With
    End Sub

    Private Sub btnclmMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnclmMarkAll.Click
        Dim i As Integer = 0
        With ExpGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                .Cells(i, cExpGrid.SelFlag).Value = True
            Next
        End With
    End Sub
    Private Sub btnclmUnMarkAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnclmUnMarkAll.Click
        Dim i As Integer = 0
        With ExpGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                .Cells(i, cExpGrid.SelFlag).Value = False
            Next
        End With
    End Sub


    ''' <summary>
    ''' Focuses the main control of whichever tab is open. A name already present means an existing
    ''' setting, so the name box is locked, and on the first tab focus goes to udFrozenCl instead.
    ''' </summary>
    Private Sub frmWMConfig_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Select Case TabControl1.SelectedIndex
            Case 0
                txtMWName.Focus()
            Case 1
                SeriesGrid.Focus()
            Case 2
                ColorGrid.Focus()
            Case 3
                ExpGrid.Focus()
        End Select
        If Trim(txtMWName.Text) <> "" Then
            txtMWName.Enabled = False
            If TabControl1.SelectedIndex = 0 Then
                udFrozenCl.Focus()
            End If
        Else
            txtMWName.Enabled = True
        End If
    End Sub


    Private Sub ColorGrid_EnterCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EnterCellEventArgs) Handles ColorGrid.EnterCell
    End Sub

    ''' <summary>
    ''' Searches the series grid as the user types. lblSearch shows the typed prefix, and only
    ''' letters, digits and Backspace are acted on. A character that matches nothing is removed
    ''' again, so the label keeps the last prefix that matched. Example: with codes "AB1", "AB2" and
    ''' "AC1", typing A then B selects AB1; typing Z next finds no rows, and the label goes back to
    ''' "AB".
    ''' </summary>
    Private Sub SeriesGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SeriesGrid.KeyPress

        Dim i As Integer, j As Integer, SearchRows As DataRow(), bln As Boolean = False
        Dim searchCol As String = "", startCol As Integer

        Dim dttmp As DataTable = SeriesGrid.Sheets(0).DataSource

        searchCol = "SeriesCode"
        ' startCol 1 is the SeriesCode column, so each grid Search reads only that column.
        startCol = 1

        Select Case e.KeyChar

            Case Chr(Keys.Back)
                If lblSearch.Text.Length > 0 Then
                    lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                    ' For a string column, DataTable.Select with LIKE 'prefix*', sorted ascending,
                    ' finds the lowest matching code. SeriesGrid.Search then locates that code to
                    ' get its grid row. Other column types use the grid's own search on the raw
                    ' label text.
                    If (dttmp.Columns(searchCol).DataType.Name = "String") Then
                        SearchRows = dttmp.Select(searchCol & " LIKE '" & lblSearch.Text & "*' ", searchCol & " Asc")
                        If SearchRows.Length > 0 Then
                            SeriesGrid.Search(0, CStr(SearchRows(0)(searchCol)), False, True, False, False, 0, startCol, SeriesGrid.Sheets(0).Rows.Count, startCol, i, j)
                            SeriesGrid.Sheets(0).ActiveRowIndex = i
                            SeriesGrid.ShowRow(0, i, VerticalPosition.Top)
                            bln = True
                        End If
                    Else
                        SeriesGrid.Search(0, lblSearch.Text, False, False, False, True, 0, startCol, SeriesGrid.Sheets(0).Rows.Count, startCol, i, j)
                        If i <> -1 Then
                            SeriesGrid.Sheets(0).ActiveRowIndex = i
                            SeriesGrid.ShowRow(0, i, VerticalPosition.Top)
                            bln = True
                        End If
                    End If
                End If

            Case Else

                If e.KeyChar >= "a" And e.KeyChar <= "z" Or e.KeyChar >= "A" And e.KeyChar <= "Z" _
                Or e.KeyChar >= "0" And e.KeyChar <= "9" Then
                    lblSearch.Text = lblSearch.Text & e.KeyChar
                    If (dttmp.Columns(searchCol).DataType.Name = "String") Then
                        SearchRows = dttmp.Select(searchCol & " LIKE '" & lblSearch.Text & "*' ", searchCol & " Asc")
                        If SearchRows.Length > 0 Then
                            SeriesGrid.Search(0, CStr(SearchRows(0)(searchCol)), False, True, False, True, 0, startCol, SeriesGrid.Sheets(0).Rows.Count, startCol, i, j)
                            SeriesGrid.Sheets(0).ActiveRowIndex = i
                            SeriesGrid.ShowRow(0, i, VerticalPosition.Top)
                            bln = True
                        Else
                            lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        End If
                    Else
                        SeriesGrid.Search(0, lblSearch.Text, False, False, False, True, 0, startCol, SeriesGrid.Sheets(0).Rows.Count, startCol, i, j)
                        If i <> -1 Then
                            SeriesGrid.Sheets(0).ActiveRowIndex = i
                            SeriesGrid.ShowRow(0, i, VerticalPosition.Top)
                            bln = True
                        Else
                            lblSearch.Text = Microsoft.VisualBasic.Left(lblSearch.Text, lblSearch.Text.Length - 1)
                        End If
                    End If

                End If
        End Select

        ' After a match, the whole active row is added to the selection so the found series is
        ' highlighted across all columns.
        If bln = True Then SeriesGrid.ActiveSheet.AddSelection(SeriesGrid.ActiveSheet.ActiveRowIndex, 0, 1, SeriesGrid.ActiveSheet.ColumnCount)

    End Sub

    ''' <summary>
    ''' Column indices of the colour grid. Each condition group takes three columns in the order
    ''' fore, back, sample (2 to 4, 5 to 7, 8 to 10), matching the fixed numbers used in SetColor.
    ''' TotCols is the column count.
    ''' </summary>
    Public Enum cColorGrid
        ClUChange = 0
        ClUComp = 1
        CondSameFG = 2
        CondSameBG = 3
        CondSSample = 4
        CondGrFG = 5
        CondGrBG = 6
        CondGSample = 7
        CondLsFG = 8
        CondLsBG = 9
        CondLSample = 10
        UpdateTrade = 11
        TotCols = 12
    End Enum
    ''' <summary>
    ''' Columns 0 to 2 here are the three that btnMoveUp_Click and btnMoveDown_Click swap; TotCols
    ''' is the column count.
    ''' </summary>
    Public Enum cExpGrid
        SelFlag = 0
        ColName = 1
        ColCode = 2
        TotCols = 3
    End Enum
    Public Enum cNewExpGrid
        SelFlag = 0
        ColName = 1
        TotCols = 2
    End Enum
    Public Enum cNewSeriesGrid
        SelFlag = 0
        RowName = 1
        TotCols = 2
    End Enum
    ''' <summary>
    ''' SeriesCode at index 1 is the column that SeriesGrid_KeyPress searches through startCol.
    ''' </summary>
    Public Enum cSeriesGrid
        SelFlag = 0
        SeriesCode = 1
        SeriesId = 2
        RowName = 3
        TotCols = 4
    End Enum

End Class
