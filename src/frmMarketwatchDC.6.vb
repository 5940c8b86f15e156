' Colours market watch grid cells by per-column rules, finds grid rows by contract id, and handles
' the export, set-as-default, save-as and save menu commands for this form. Each rule is a
' comma-separated entry in DCColorArr whose index matches the column entry at the same index of
' MWDCColArr. UpdateSpreadColor applies one rule to one cell, and UpdtColorOnLoad applies the
' first twenty rules to every series row, using FindSeriesIdRow and tmpTable. The menu handlers
' take the profile name from the form caption, and they read or set the shared flags DefFlag,
' TouchLineActFlag and BlankLineFlag, which are handed to frmWMDCConfig.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Math
Imports FarPoint.CalcEngine

Partial Public Class frmMarketwatchDC
    Inherits System.Windows.Forms.Form

    'Added for setdefault for row data processing

    Private Function UpdateSpreadColor(ByVal FindSprRow() As System.Data.DataRow, ByVal FindIndx As Integer, ByVal FindRowIndx As Integer, ByVal TradeFlag As Boolean, ByVal ColIndx As Integer)


        'It is the DataSetRow that our spread is filled with for this Company
        Dim Index1 As Integer : Index1 = ColIndx
        ' Applies rule ColIndx to the cell in grid row FindRowIndx under that rule's column,
        ' reading data from the first row of FindSprRow; FindIndx is not read. Split fields used:
        ' 0 and 1 name the data columns compared, 5–7 and 8–10 are RGB foregrounds for greater and
        ' less, 14–16 and 17–19 are the matching backgrounds, and 21 is the trade mark.
        Dim tmpStr() As String

        ' Split keeps empty entries, so field positions stay fixed even when a colour is left
        ' blank; a rule with a condition must have at least 22 fields for field 21 to be read.
        tmpStr = DCColorArr(Index1).Split(",")

        ' A blank first field means the rule has no condition, so the cell keeps whatever colours
        ' it has.
        If String.IsNullOrEmpty(tmpStr(0).Trim) Then    'this is No Condition though NoColor
        Else
            ' A null in either compared column clears any rule colour back to the grid's own
            ' colours instead of comparing.
            If FindSprRow(0).Item(tmpStr(0)).GetType().Equals(System.Type.GetType("System.DBNull")) Or FindSprRow(0).Item(tmpStr(1)).GetType().Equals(System.Type.GetType("System.DBNull")) Then
                'Text forecolor change
                MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ResetForeColor()
                'Text backcolor change
                MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ResetBackColor()
            ElseIf tmpStr(0).Equals(tmpStr(1)) Then
                'It is ok to compare also with contract value but the Last Value is more accurate.
                'If LTP is greater than buyprice or sellprice (Not care for Trade Flag and with any color for ForeGround)
                'Added here for Redcolor indicator for Invalid Contract when the contract has no last data.

                If tmpStr(21) = "N" Or tmpStr(21) = "Y" And TradeFlag Then
                    'here compare the buy/sell value with LastTrdprice.If no last price comes then no change of color will happen.
                    If Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) = 0 Then
                        'Text forecolor change
                        MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ResetForeColor()
                        'Text backcolor change
                        MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ResetBackColor()
                    Else
                        ' Both fields name the same column, so the value is compared with the one
                        ' stored in LastValArr under that column name. A value that Val reads as
                        ' zero was already sent to the reset above. For example, 105 against a
                        ' stored 100 takes the greater branch.
                        If Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) > Val(LastValArr(tmpStr(1))) Then

                            ' Greater: foreground from fields 5–7, background from 14–16. Val
                            ' turns a blank field into 0, and Color.FromArgb throws for any
                            ' component outside 0 to 255.
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ForeColor = Color.FromArgb(CInt(Val(tmpStr(5))), CInt(Val(tmpStr(6))), CInt(Val(tmpStr(7))))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).BackColor = Color.FromArgb(CInt(Val(tmpStr(14))), CInt(Val(tmpStr(15))), CInt(Val(tmpStr(16))))
                        ElseIf Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) < Val(LastValArr(tmpStr(1))) Then

                            ' Less: foreground from fields 8–10, background from 17–19; an equal
                            ' value falls to the else branch, which restores the alternating row
                            ' colours.
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ForeColor = Color.FromArgb(CInt(Val(tmpStr(8))), CInt(Val(tmpStr(9))), CInt(Val(tmpStr(10))))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).BackColor = Color.FromArgb(CInt(Val(tmpStr(17))), CInt(Val(tmpStr(18))), CInt(Val(tmpStr(19))))
                        Else
                            'If there is no color for ForeGround then set it to default color
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ForeColor = IIf((FindRowIndx / 2) = CInt(FindRowIndx / 2), GridDefFG_EVEN, GridDefFG_ODD)
                            'If there is no color for BackGround then set it to default color
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).BackColor = IIf((FindRowIndx / 2) = CInt(FindRowIndx / 2), GridDefBG_EVEN, GridDefBG_ODD)
                        End If
                    End If
                End If
            Else
                ' And binds tighter than Or, so a rule marked N always applies, one marked Y
                ' applies only when TradeFlag is True, and any other mark leaves the cell
                ' unchanged; the branch above uses the same gate.
                If tmpStr(21) = "N" Or tmpStr(21) = "Y" And TradeFlag Then
                    'here compare the buy/sell value with LastTrdprice.If no last price comes then no change of color will happen.
                    'Added here for Redcolor indicator for Invalid Contract when the contract has no last data.
                    If Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) = 0 Then
                        'Text forecolor change
                        MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ResetForeColor()
                        'Text backcolor change
                        MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ResetBackColor()
                    Else
                        ' Different columns: field 0's value is compared with field 1's value from
                        ' the same data row, both passed through RemoveBraces before Val.
                        If Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) > Val(RemoveBraces(FindSprRow(0).Item(tmpStr(1)))) Then

                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ForeColor = Color.FromArgb(CInt(Val(tmpStr(5))), CInt(Val(tmpStr(6))), CInt(Val(tmpStr(7))))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).BackColor = Color.FromArgb(CInt(Val(tmpStr(14))), CInt(Val(tmpStr(15))), CInt(Val(tmpStr(16))))
                        ElseIf Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) < Val(RemoveBraces(FindSprRow(0).Item(tmpStr(1)))) Then

                            ' In the equal case below, even rows get the even colours: row 4 gives
                            ' 4/2 = 2 = CInt(2), while row 5 gives 2.5 against CInt(2.5) = 2 under
                            ' banker's rounding, so it gets the odd colours.
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ForeColor = Color.FromArgb(CInt(Val(tmpStr(8))), CInt(Val(tmpStr(9))), CInt(Val(tmpStr(10))))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).BackColor = Color.FromArgb(CInt(Val(tmpStr(17))), CInt(Val(tmpStr(18))), CInt(Val(tmpStr(19))))
                        Else
                            'If there is no color for ForeGround then set it to default color
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).ForeColor = IIf((FindRowIndx / 2) = CInt(FindRowIndx / 2), GridDefFG_EVEN, GridDefFG_ODD)
                            'If there is no color for BackGround then set it to default color
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(MWDCColArr(Index1).ColName).Index).BackColor = IIf((FindRowIndx / 2) = CInt(FindRowIndx / 2), GridDefBG_EVEN, GridDefBG_ODD)
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the grid row whose ContractId cell text, read through Val, equals PassSeriesId, or
    ''' -1 when no row matches. The loop does not stop at a match, so with duplicate ids the last
    ''' matching row wins. PassSeriesId is only read, though passed ByRef.
    ''' </summary>
    Private Function FindSeriesIdRow(ByRef PassSeriesId As Integer) As Integer
        Dim CRow As Integer = -1

        For Loopx As Integer = 0 To MainGrid.ActiveSheet.RowCount - 1
            If PassSeriesId = Val(MainGrid.ActiveSheet.GetText(Loopx, MainGrid.ActiveSheet.Columns("ContractId").Index)) Then
                CRow = Loopx
            End If
        Next
        Return CRow
    End Function


    ''' <summary>
    ''' Applies the stored rules once to every series row, but only rules comparing against
    ''' ClosePrice with trade mark N. Unlike UpdateSpreadColor it never resets or restores colours:
    ''' a null, zero or equal value leaves the cell as it is.
    ''' </summary>
    Private Sub UpdtColorOnLoad()

        Dim SeriesDCIdx As Integer, SpreadRow As Integer, FindSprRow() As System.Data.DataRow
        Dim tmpStr() As String

        'loop only series rows
        For LoopA As Integer = 1 To SeriesDCArr.GetLength(0) - 1
            ' SeriesDCArr is walked from index 1, so entry 0 is never coloured here.
            Dim SeriesDCId As Integer = SeriesDCArr(LoopA).SeriesId
            SeriesDCIdx = Utility.FindSeriesDCId(SeriesDCId)
            'get spreadrow for current seriesid 
            SpreadRow = FindSeriesIdRow(SeriesDCId)


            ' Select must return at least one row for this contract id, since element 0 is read
            ' for every rule below.
            FindSprRow = tmpTable.Select("ContractId=" & SeriesDCId.ToString)

            'Sticky colors
            For LoopB As Integer = 0 To 19
                ' Only rules 0 through 19 are checked, each paired with the column entry at the
                ' same index of MWDCColArr.
                tmpStr = DCColorArr(LoopB).Split(",")
                'If Condition 1 doesnot set the no condition but it may be no color for forecolor but there is a backcolor so it should color all the cells.           
                If String.IsNullOrEmpty(tmpStr(0).Trim) Then    'this is No Condition though NoColor
                Else
                    ' Both compared columns must hold values; a null in either skips the rule.
                    If Not (FindSprRow(0).Item(tmpStr(0)).GetType().Equals(System.Type.GetType("System.DBNull")) Or FindSprRow(0).Item(tmpStr(1)).GetType().Equals(System.Type.GetType("System.DBNull"))) Then
                        ' Only rules whose compare column is ClosePrice change colours here.
                        If tmpStr(1).Trim = "ClosePrice" Then
                            ' Rules marked Y are skipped on load; only N applies.
                            If tmpStr(21) = "N" Then
                                'Condition 3
                                If Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) = 0 Then
                                Else
                                    ' Values are passed through RemoveBraces here, so
                                    ' bracketed text reads as its number through Val.
                                    If Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) > Val(RemoveBraces(FindSprRow(0).Item(tmpStr(1)))) Then
                                        'Text forecolor change
                                        MainGrid.ActiveSheet.Cells(SpreadRow, MainGrid.ActiveSheet.Columns(MWDCColArr(LoopB).ColName).Index).ForeColor = Color.FromArgb(CInt(Val(tmpStr(5))), CInt(Val(tmpStr(6))), CInt(Val(tmpStr(7))))
                                        'Text backcolor change
                                        MainGrid.ActiveSheet.Cells(SpreadRow, MainGrid.ActiveSheet.Columns(MWDCColArr(LoopB).ColName).Index).BackColor = Color.FromArgb(CInt(Val(tmpStr(14))), CInt(Val(tmpStr(15))), CInt(Val(tmpStr(16))))
                                    ElseIf Val(RemoveBraces(FindSprRow(0).Item(tmpStr(0)))) < Val(RemoveBraces(FindSprRow(0).Item(tmpStr(1)))) Then
                                        'Text forecolor change
                                        MainGrid.ActiveSheet.Cells(SpreadRow, MainGrid.ActiveSheet.Columns(MWDCColArr(LoopB).ColName).Index).ForeColor = Color.FromArgb(CInt(Val(tmpStr(8))), CInt(Val(tmpStr(9))), CInt(Val(tmpStr(10))))
                                        'Text backcolor change
                                        MainGrid.ActiveSheet.Cells(SpreadRow, MainGrid.ActiveSheet.Columns(MWDCColArr(LoopB).ColName).Index).BackColor = Color.FromArgb(CInt(Val(tmpStr(17))), CInt(Val(tmpStr(18))), CInt(Val(tmpStr(19))))
                                    End If
                                End If
                            End If
                        End If


                        If (tmpStr(0).Trim = "BuyPrice" Or tmpStr(0).Trim = "SellPrice") And Not IsDBNull(FindSprRow(0).Item("LastTrdPrice")) Then
                            'Condition 3
                            If Val(FindSprRow(0).Item(tmpStr(0))) = 0 Then
                            Else
                            End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Prepares and shows the export dialog for an Excel export with headers. One table lists the
    ''' visible columns in display order, and the other holds the view's data rows without those
    ''' hidden in the grid.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ExpFormWithHD As New frmExport
        Dim dc As New DataColumn
        Dim drc As DataRow
        Dim tmpdt As New DataTable
        Dim FoundCol As Integer
        Dim tmpdt1 As New DataTable


        ' The dialog is reached through its default instance frmExport, the same one shown at the
        ' end, so the label, grids and flags set here are what the dialog uses.
        frmExport.lblExpDet.Text = ""
        frmExport.lblExpDet.Text = "You have chosen  to export " & FormName & " in MS Excel with Headers Format......."


        'Header
        dc = New DataColumn
        ' First column has a blank name and no set type; after binding, every row's value in it is
        ' set to True below.
        dc.ColumnName = " "
        tmpdt.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "ColName"
        dc.DataType = System.Type.GetType("System.String")
        dc.MaxLength = 50
        tmpdt.Columns.Add(dc)

        ' MWDCArrFindByCurrIdx maps a display position to its entry in MWDCColArr, so the rows
        ' list visible columns in grid order; positions with no entry (-1) and hidden columns are
        ' skipped.
        For loopA As Integer = 0 To MWDCColArr.Length - 1
            FoundCol = Utility.MWDCArrFindByCurrIdx(loopA)
            If FoundCol = -1 Then Continue For
            If MWDCColArr(FoundCol).ColVisible = False Then Continue For
            drc = tmpdt.NewRow()
            drc.Item("ColName") = MWDCColArr(FoundCol).ColName
            tmpdt.Rows.Add(drc)
        Next
        ' ToTable makes a new table from the view, so removing rows below leaves tmpDataView
        ' untouched.
        tmpdt1 = tmpDataView.ToTable

        With MainGrid.Sheets(0)

            ' For each hidden grid row, the ContractId is read from the column at
            ' MWDCColArr(0).ColCurrIdx, and the matching data row is dropped so the export holds
            ' only rows visible in the grid.
            For cnt As Integer = .Rows.Count - 1 To 0 Step -1

                If .Rows(cnt).Visible = False Then
                    'FOR FINDING THE SAME SOURCE ID IN COLUMN ZERO AND REMOVE IT FROM TABLE
                    FoundCol = -1
                    For cnt1 As Integer = 0 To tmpdt1.Rows.Count - 1
                        If .Cells(cnt, MWDCColArr(0).ColCurrIdx).Text = tmpdt1.Rows(cnt1).Item("ContractId") Then
                            FoundCol = cnt1
                            Exit For
                        End If
                    Next
                    If FoundCol <> -1 Then
                        ' Only the first matching data row is removed per hidden grid row; a
                        ' contract listed twice keeps its other copy.
                        tmpdt1.Rows.RemoveAt(FoundCol)
                    End If
                End If

            Next
        End With

        With frmExport
            ' ExpGrid gets the column-name table and NewExpGrid the trimmed data; every column row
            ' starts with column 0 set to True.
            .ExpGrid.Sheets(0).DataSource = tmpdt
            For cntr As Integer = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(cntr, 0).Value = True
            Next

            .PassEntryName = FormName
            .NewExpGrid.Sheets(0).DataSource = tmpdt1
            ' Of the three format flags only ExcelWithHDFlag is True, and tmpPassTbl gets the same
            ' trimmed table bound to NewExpGrid.
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = tmpdt1
        End With
        ' ShowDialog is modal, so this handler returns only after the dialog closes.
        frmExport.ShowDialog()

    End Sub

    ''' <summary>
    ''' Marks the profile shown by this form as the saved default, rewrites the settings with that
    ''' profile as the only default, rebuilds the profile menu on Start with the default in bold,
    ''' and tells each open market watch window whether it shows the default.
    ''' </summary>
    Private Sub SetAsDefToolStripMnuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetAsDefToolStripMnuItem.Click

        Dim isDefaultTmp As Utility.MWDCClass = New Utility.MWDCClass
        Dim iLoop As Integer
        Dim tmpOBJ As New Utility.MarketWatchDCSettings
        Dim DefChildValue As String = Me.Text

        Dim DefChildStr As String
        ' The profile name comes from the caption: the first 18 and last 2 characters are dropped
        ' and the rest trimmed. For a 30-character caption, Right keeps the last 12 and Left the
        ' first 10 of those, characters 19 to 28. A caption of 18 characters or fewer does
        ' nothing.
        If Len(DefChildValue) > 18 Then
            DefChildStr = Trim(Microsoft.VisualBasic.Right(DefChildValue, Len(DefChildValue) - 18))
            Dim SecondStr As String = Trim(Microsoft.VisualBasic.Left(DefChildStr, Len(DefChildStr) - 2))

            ' Nothing when no saved profile has this name; then nothing is written and the menu is
            ' not rebuilt.
            isDefaultTmp = tmpOBJ.GetElementByName(SecondStr)

            If Not isDefaultTmp Is Nothing Then
                isDefaultTmp.IS_DEFAULT = "Y"
                ' DefFlag is what the save and save-as handlers pass to the dialog as SetDef.
                DefFlag = True
                ' Settings are reloaded before editing, so the flags land on the fresh MWDCDet
                ' list that WriteSettings saves; every entry is cleared to N, then each entry with
                ' the chosen name is set to Y, which leaves one default unless names repeat.
                tmpOBJ.ReadSettings()
                For iLoop = 0 To tmpOBJ.MWDCDet.Count - 1
                    CType(tmpOBJ.MWDCDet(iLoop), Utility.MWDCClass).IS_DEFAULT = "N"
                Next
                For iLoop = 0 To tmpOBJ.MWDCDet.Count - 1
                    If CType(tmpOBJ.MWDCDet(iLoop), Utility.MWDCClass).Name = isDefaultTmp.Name Then
                        CType(tmpOBJ.MWDCDet(iLoop), Utility.MWDCClass).IS_DEFAULT = "Y"
                    End If
                Next
                tmpOBJ.WriteSettings()
            End If

            'CODING FOR INDICATING DEFAULT PROFILE WHEN A NEW FORM IS OPENED WITH DEFAULT PROFILE.
            If isDefaultTmp IsNot Nothing AndAlso isDefaultTmp.IS_DEFAULT = "Y" Then
                ' Items from Count-5 down to 0 are disposed, keeping the last four; disposing a
                ' ToolStripItem removes it from its owner, and walking backwards keeps the indices
                ' still to visit valid.
                For iLoop = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                    Dim rptItem As ToolStripMenuItem = CType(Start.ToolStripDropDownButtonDC.DropDownItems.Item(iLoop), System.Windows.Forms.ToolStripMenuItem)
                    rptItem.Dispose()
                Next
                For iLoop = 0 To tmpOBJ.MWDCDet.Count - 1
                    With Start
                        ' Inserting at iLoop rebuilds the profile items in MWDCDet order ahead of
                        ' the four kept items.
                        .ToolStripDropDownButtonDC.DropDownItems.Insert(iLoop, New ToolStripMenuItem(Trim(CType(tmpOBJ.MWDCDet(iLoop), Utility.MWDCClass).Name)))
                        If CType(tmpOBJ.MWDCDet(iLoop), Utility.MWDCClass).IS_DEFAULT = "Y" Then
                            Dim tmp1 As System.Drawing.Font
                            ' The scan covers only the profile items inserted so far: after the
                            ' third insert Count is 7 and n runs 0 to 2. A new Font is built
                            ' because a Font's style cannot be changed in place.
                            For n As Integer = 0 To .ToolStripDropDownButtonDC.DropDownItems.Count - 5
                                Dim rptItem As ToolStripMenuItem = CType(.ToolStripDropDownButtonDC.DropDownItems.Item(n), System.Windows.Forms.ToolStripMenuItem)
                                If Trim(CType(tmpOBJ.MWDCDet(iLoop), Utility.MWDCClass).Name) = rptItem.Text Then
                                    tmp1 = New Font(rptItem.Font.FontFamily, rptItem.Font.Size, FontStyle.Bold, GraphicsUnit.Point)
                                    .ToolStripDropDownButtonDC.DropDownItems(n).Font = tmp1
                                End If
                            Next
                        End If

                    End With
                Next
                ' The rebuilt items start unchecked, so only profiles open in a child window end
                ' up checked.
                For Each frm As Form In Start.MdiChildren
                    If frm.Name = "frmMarketwatchDC" Then
                        'Added code so that setdefault is allowed and page is changed
                        Dim entryname As String = frm.Text
                        Dim DefaultChildStr As String
                        ' Same caption slicing as above but with no length guard, so each such
                        ' child's caption must be longer than 18 characters.
                        DefaultChildStr = Trim(Microsoft.VisualBasic.Right(entryname, Len(entryname) - 18))
                        Dim SecondNameStr As String = Trim(Microsoft.VisualBasic.Left(DefaultChildStr, Len(DefaultChildStr) - 2))
                        For n As Integer = Start.ToolStripDropDownButtonDC.DropDownItems.Count - 5 To 0 Step -1
                            Dim rptItem As ToolStripMenuItem = CType(Start.ToolStripDropDownButtonDC.DropDownItems.Item(n), System.Windows.Forms.ToolStripMenuItem)
                            If SecondNameStr = rptItem.Text Then
                                rptItem.Checked = True
                            End If
                        Next
                        If SecondNameStr = isDefaultTmp.Name Then
                            ' CallByName reaches SetMnuCheckSetDefMW on the child by late binding;
                            ' only the child showing the new default gets True.
                            CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, True)
                        Else
                            CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, False)
                        End If
                    End If
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Save as: opens the configuration dialog filled from this form with a blank name and SaveAS
    ''' True, giving it a new frmMarketwatchDC tagged MWDC whose SaveFrom is this form; the dialog
    ''' is modal and disposed after it closes.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Dim frmMW As New frmWMDCConfig
        FillWMConfGeneralTab(frmMW)
        FillWMConfSeriesGrid(frmMW)
        FillWMConfColSel(frmMW)
        FillWMConfColor(frmMW)
        With frmMW
            .SaveAS = True
            .TabControl1.SelectedIndex = 0
            .txtMWName.Text = ""
            .ModiFlag = False
            .SetDef = DefFlag
            .TouchActSr = TouchLineActFlag
            .Bline = BlankLineFlag

            .tmpfrmMW = New frmMarketwatchDC
            .tmpfrmMW.Tag = "MWDC"
            .tmpfrmMW.SaveFrom = Me
        End With
        frmMW.ShowDialog()
        frmMW.Dispose()
    End Sub

    ''' <summary>
    ''' Saves the current profile in place: a configuration form is filled from this one, current
    ''' column widths are copied into MWDCColArr, and MakeLineStr is called without showing that
    ''' form. The reserved profile name in the comparison cannot be saved and shows NMCEDfltMsg
    ''' instead.
    ''' </summary>
    Private Sub SaveSettingsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SaveSettingsToolStripMenuItem.Click
        Dim tmpfrmMW As New frmWMDCConfig
        Dim loopA As Integer, CurrWidth As Integer, FromIndex As Integer
        Dim DefChildValue As String = Me.Text
        Dim DefChildStr As String, SecondNameStr As String
        If Len(DefChildValue) > 18 Then
            DefChildStr = Trim(Microsoft.VisualBasic.Right(DefChildValue, Len(DefChildValue) - 18))
            SecondNameStr = Trim(Microsoft.VisualBasic.Left(DefChildStr, Len(DefChildStr) - 2))

            ' The configuration form is filled before the name check, so this also happens for the
            ' reserved profile.
            FillWMConfGeneralTab(tmpfrmMW)
            FillWMConfSeriesGrid(tmpfrmMW)
            FillWMConfColSel(tmpfrmMW)
            FillWMConfColor(tmpfrmMW)
            If SecondNameStr <> "IIBX Default" Then
                ' Widths are mapped by display position through MWDCArrFindByCurrIdx, and grid
                ' columns with no entry keep their stored width. CInt rounds a width of 80.5 to 80
                ' under banker's rounding.
                For loopA = 0 To MainGrid.Sheets(0).Columns.Count - 1
                    CurrWidth = CInt(MainGrid.Sheets(0).Columns(loopA).Width)
                    FromIndex = Utility.MWDCArrFindByCurrIdx(loopA)
                    If FromIndex <> -1 Then MWDCColArr(FromIndex).ColWidth = CurrWidth
                Next
                MarketModiFlag = True

                With tmpfrmMW
                    .SaveAS = False
                    .ModiFlag = MarketModiFlag
                    .SetDef = DefFlag
                    ' The checkboxes mirror the same three flags held in SetDef, TouchActSr and
                    ' Bline, so both views of each flag agree.
                    If DefFlag = True Then
                        .ChkSetDef.Checked = True
                    Else
                        .ChkSetDef.Checked = False
                    End If
                    .TouchActSr = TouchLineActFlag
                    If TouchLineActFlag = True Then
                        .ChkTouchLine.Checked = True
                    Else
                        .ChkTouchLine.Checked = False
                    End If

                    .Bline = BlankLineFlag
                    If BlankLineFlag = True Then
                        .ChkBlnkLine.Checked = True
                    Else
                        .ChkBlnkLine.Checked = False
                    End If

                    ' tmpfrmMW is this form itself, not a new one as in save-as, so MakeLineStr is
                    ' handed the form being saved.
                    .tmpfrmMW = Me
                    .MakeLineStr()
                End With
            Else
                MsgBox(NMCEDfltMsg, MsgBoxStyle.Critical)
            End If
        End If
    End Sub

End Class
