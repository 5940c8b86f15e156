' Colours market-watch grid cells by comparing prices, finds grid rows by contract id, and handles
' the context-menu actions for export with headers, set-as-default, save-as and save. Colour rules
' come from comma-separated strings in ColorArr, each giving a value column, a compare column,
' fore and back RGB triples for a rise or a fall, and an intraday flag. UpdateSpreadColor applies
' one rule to one cell on each update, while UpdtColorOnLoad applies them to every series at load.
' The menu handlers take the saved layout name from the form caption by dropping its first 14 and
' last two characters. They then fill and show the frmWMConfig or frmExport dialogs from this
' window's state.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win

Partial Public Class frmMarketwatch
    Inherits Form


#Region "Member Variables"

#End Region


    ''' <summary>
    ''' Recolours one grid cell for one colour-rule index. Field 0 of the rule is the value column
    ''' and field 1 the column it is compared with. Fields 5–7 and 14–16 are the fore and back RGB
    ''' used when the value is higher, fields 8–10 and 17–19 those used when it is lower, and field
    ''' 21 is "Y" or "N". FindSprRow(0) supplies the data and FindRowIndx the grid row, and
    ''' Init.MWColArr(ColIndx).ColName picks the grid column.
    ''' </summary>
    Private Function UpdateSpreadColor(ByVal FindSprRow() As DataRow, ByVal FindIndx As Integer, ByVal FindRowIndx As Integer, ByVal TradeFlag As Boolean, ByVal ColIndx As Integer)

        Dim ColVals() As String

        ' Each rule string needs at least 22 fields because field 21 is read below; an empty field
        ' 0 means the column has no rule and the cell is left alone.
        ColVals = ColorArr(ColIndx).Split(",")

        If String.IsNullOrEmpty(ColVals(0).Trim) = False Then
            ' Colouring runs only when both the value column and the compare column hold data;
            ' otherwise the cell's colours are reset further down.
            If FindSprRow(0)(ColVals(0)).GetType.Equals(System.Type.GetType("System.DBNull")) = False And _
               FindSprRow(0)(ColVals(1)).GetType.Equals(System.Type.GetType("System.DBNull")) = False Then
                ' When both fields name the same column, the comparison is with that column's
                ' previous value held in LastValArr, so the cell shows a tick up or down rather
                ' than a comparison with another column.
                If ColVals(0).Equals(ColVals(1)) Then
                    'Compare Value Change

                    If ColVals(21) = "N" Or (ColVals(21) = "Y" And TradeFlag = True) Then 'Intraday col will be updated only if TradeFlag is true

                        ' A zero value resets the cell and leaves the function, so an empty quote
                        ' is not painted as a fall; without this, 0 against a last value of 101.5
                        ' would take the lower colours.
                        If Val(RemoveBraces(FindSprRow(0)(ColVals(0)))) = 0 Then

                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ResetForeColor()
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ResetBackColor()

                            Exit Function
                        End If

                        ' Val reads the leading number of the text, so the comparison is numeric
                        ' and non-numeric text counts as 0. Example: 102 against a last value of
                        ' 101.5 takes the higher colours, and 101 takes the lower ones.
                        If Val(RemoveBraces(FindSprRow(0)(ColVals(0)))) > Val(LastValArr(ColVals(1))) Then
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(5)), Val(ColVals(6)), Val(ColVals(7)))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(14)), Val(ColVals(15)), Val(ColVals(16)))
                        ElseIf Val(RemoveBraces(FindSprRow(0)(ColVals(0)))) < Val(LastValArr(ColVals(1))) Then
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(8)), Val(ColVals(9)), Val(ColVals(10)))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(17)), Val(ColVals(18)), Val(ColVals(19)))
                        Else
                            ' Equal values restore the striped default. FindRowIndx / 2 equals its
                            ' CInt only for even rows: row 4 gives 2 = 2 and takes the even
                            ' colours, while row 3 gives 1.5 against 2 and takes the odd colours.
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ForeColor = IIf(FindRowIndx / 2 = CInt(FindRowIndx / 2), GridDefFG_EVEN, GridDefFG_ODD)
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).BackColor = IIf(FindRowIndx / 2 = CInt(FindRowIndx / 2), GridDefBG_EVEN, GridDefBG_ODD)
                        End If

                    End If

                Else

                    'Compare Two Column in a row value Change
                    If ColVals(21) = "N" Or (ColVals(21) = "Y" And TradeFlag = True) Then '- Intraday col will be updated only if TradeFlag is True

                        ' Same zero rule as above, applied before the value is compared with a
                        ' second column.
                        If Val(RemoveBraces(FindSprRow(0)(ColVals(0)))) = 0 Then

                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ResetForeColor()
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ResetBackColor()

                            Exit Function
                        End If

                        ' Here the comparison is with another column of the same DataRow, so the
                        ' colour shows where the value stands against that column, not how it
                        ' moved.
                        If Val(RemoveBraces(FindSprRow(0)(ColVals(0)))) > Val(RemoveBraces(FindSprRow(0)(ColVals(1)))) Then
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(5)), Val(ColVals(6)), Val(ColVals(7)))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(14)), Val(ColVals(15)), Val(ColVals(16)))
                        ElseIf Val(RemoveBraces(FindSprRow(0)(ColVals(0)))) < Val(RemoveBraces(FindSprRow(0)(ColVals(1)))) Then
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(8)), Val(ColVals(9)), Val(ColVals(10)))
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(17)), Val(ColVals(18)), Val(ColVals(19)))
                        Else
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ForeColor = IIf(FindRowIndx / 2 = CInt(FindRowIndx / 2), GridDefFG_EVEN, GridDefFG_ODD)
                            MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).BackColor = IIf(FindRowIndx / 2 = CInt(FindRowIndx / 2), GridDefBG_EVEN, GridDefBG_ODD)
                        End If

                    End If
                End If
            Else
                ' A DBNull in either column clears any earlier colouring so stale rise or fall
                ' colours do not persist.
                MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ResetForeColor()
                MainGrid.ActiveSheet.Cells(FindRowIndx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIndx).ColName).Index).ResetBackColor()
            End If
        End If

    End Function


    ''' <summary>
    ''' Scans every grid row and compares the ContractId cell text, read with Val, against the given
    ''' id. Returns -1 when nothing matches. When the id repeats, the last matching row wins because
    ''' the loop never stops early.
    ''' </summary>
    Private Function FindSeriesIdRow(ByRef PassSeriesId As Integer) As Integer

        Dim i As Integer
        Dim RowNo As Integer

        ' -1 is the not-found result handed back to callers.
        RowNo = -1

        For i = 0 To MainGrid.ActiveSheet.RowCount - 1
            If PassSeriesId = Val(MainGrid.ActiveSheet.GetText(i, MainGrid.ActiveSheet.Columns("ContractId").Index)) Then
                RowNo = i
            End If
        Next

        Return RowNo

    End Function


    ''' <summary>
    ''' Applies the colour rules to all series once, reading tmpTable instead of live updates.
    ''' Unlike UpdateSpreadColor, it skips intraday ("Y") rules, never reads LastValArr, and leaves
    ''' the colour unchanged when the two values are equal.
    ''' </summary>
    Private Sub UpdtColorOnLoad()

        Dim SeriesArrIdx As Integer
        Dim RowIdx As Integer
        Dim FindTmpRow() As DataRow
        Dim ColVals() As String
        Dim ColIdx As Integer
        Dim j As Integer
        Dim SeriesId As Integer

        ' Starts at index 1, so entry 0 of SeriesArr is never coloured.
        For j = 1 To SeriesArr.GetLength(0) - 1

            SeriesId = SeriesArr(j).SeriesId
            SeriesArrIdx = FindSeriesId(SeriesId)
            RowIdx = FindSeriesIdRow(SeriesId)

            ' Select takes a filter expression; the code below reads FindTmpRow(0) as the
            ' contract's row in tmpTable.
            FindTmpRow = tmpTable.Select("ContractId=" + SeriesId.ToString)

            ' Rules 0 through 30 inclusive, 31 in all, are checked for each series.
            For ColIdx = 0 To 30

                ColVals = ColorArr(ColIdx).Split(",")

                If String.IsNullOrEmpty(ColVals(0).Trim) = False Then
                    If FindTmpRow(0)(ColVals(0)).GetType.Equals(System.Type.GetType("System.DBNull")) = False And _
                       FindTmpRow(0)(ColVals(1)).GetType.Equals(System.Type.GetType("System.DBNull")) = False Then

                        ' Only rules whose compare column is ClosePrice are applied at load; other
                        ' pairs keep default colours until a live update recolours them.
                        If ColVals(1).Trim = "ClosePrice" Then

                            'Compare Value Change
                            If ColVals(21) = "N" Then

                                ' Continue For moves straight to the next rule, so the
                                ' BuyPrice/SellPrice block below is skipped for this rule as well.
                                If Val(FindTmpRow(0)(ColVals(0))) = 0 Then
                                    Continue For
                                End If

                                If Val(FindTmpRow(0)(ColVals(0))) > Val(FindTmpRow(0)(ColVals(1))) Then
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(5)), Val(ColVals(6)), Val(ColVals(7)))
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(14)), Val(ColVals(15)), Val(ColVals(16)))
                                ElseIf Val(FindTmpRow(0)(ColVals(0))) < Val(FindTmpRow(0)(ColVals(1))) Then
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(8)), Val(ColVals(9)), Val(ColVals(10)))
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(17)), Val(ColVals(18)), Val(ColVals(19)))
                                End If

                            End If
                        End If

                        ' Bid and ask columns are coloured by last trade against close, not by
                        ' their own value, so they follow the direction of the last trade. This
                        ' block runs after the ClosePrice block and overrides it when both apply
                        ' to the same rule.
                        If (ColVals(0).Trim = "BuyPrice" Or ColVals(0).Trim = "SellPrice") And FindTmpRow(0).IsNull("LastTrdPrice") = False Then

                            'Compare Two Column in a row value Change
                            If ColVals(21) = "N" Then
                                ' A zero bid or ask stays uncoloured even when a last trade
                                ' exists.
                                If Val(FindTmpRow(0)(ColVals(0))) = 0 Then
                                    Continue For
                                End If

                                If Val(FindTmpRow(0)("LastTrdPrice")) > Val(FindTmpRow(0)("ClosePrice")) Then
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(5)), Val(ColVals(6)), Val(ColVals(7)))
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(14)), Val(ColVals(15)), Val(ColVals(16)))
                                ElseIf Val(FindTmpRow(0)("LastTrdPrice")) < Val(FindTmpRow(0)("ClosePrice")) Then
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).ForeColor = System.Drawing.Color.FromArgb(Val(ColVals(8)), Val(ColVals(9)), Val(ColVals(10)))
                                    MainGrid.ActiveSheet.Cells(RowIdx, MainGrid.ActiveSheet.Columns(Init.MWColArr(ColIdx).ColName).Index).BackColor = System.Drawing.Color.FromArgb(Val(ColVals(17)), Val(ColVals(18)), Val(ColVals(19)))
                                End If

                            End If

                        End If

                    End If

                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Prepares the export dialog for an Excel export with headers. It builds a list of the visible
    ''' column names in display order and a copy of the data view with the hidden rows taken out.
    ''' Both are then handed to the default frmExport instance, which is shown modally.
    ''' </summary>
    Private Sub MnuExpToxlswithHD_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim ExpFrm As New frmExport()
        Dim NewCol As DataColumn = New DataColumn()
        Dim NewRow As DataRow
        Dim ColNmTbl As New DataTable()
        Dim i As Integer
        Dim colidx As Integer
        Dim ExpTbl As New DataTable()

        frmExport.lblExpDet.Text = ""
        ' The label goes on the default frmExport instance, the same one shown at the end; ExpFrm
        ' is not the form displayed.
        frmExport.lblExpDet.Text = "You have chosen  to export " + Me.FormName + " in MS Excel with Headers Format......."

        'create new col
        NewCol = New DataColumn()
        ' This first column is left untyped; every row of it is set to True further down, so it
        ' serves as a per-column selection flag.
        NewCol.ColumnName = " "
        'Add col to ColNmTbl
        ColNmTbl.Columns.Add(NewCol)

        'create new col
        NewCol = New DataColumn()
        NewCol.ColumnName = "ColName"
        NewCol.DataType = System.Type.GetType("System.String")
        NewCol.MaxLength = 50
        'Add col to ColNmTbl
        ColNmTbl.Columns.Add(NewCol)


        ' i walks display positions. MWArrFindByCurrIdx maps each position to its index in
        ' Init.MWColArr, returning -1 where there is none, so the names come out in on-screen
        ' order.
        For i = 0 To Init.MWColArr.Length - 1
            colidx = MWArrFindByCurrIdx(i)
            If colidx <> -1 Then
                If Init.MWColArr(colidx).ColVisible Then
                    NewRow = ColNmTbl.NewRow()
                    NewRow("ColName") = Init.MWColArr(colidx).ColName
                    ColNmTbl.Rows.Add(NewRow)
                End If
            End If
        Next

        ' ToTable copies the view into a new table, so rows can be removed here without changing
        ' the view itself.
        ExpTbl = tmpDataView.ToTable()

        With MainGrid.Sheets(0)

            Dim RowDelete As Integer

            ' Walks the grid rows backwards. Each hidden row removes the first ExpTbl row whose
            ' ContractId matches the grid cell in column Init.MWColArr(2).ColCurrIdx.
            For i = .Rows.Count - 1 To 0 Step -1

                If .Rows(i).Visible = False Then

                    RowDelete = -1

                    For SearchId = 0 To ExpTbl.Rows.Count - 1

                        If .Cells(i, Init.MWColArr(2).ColCurrIdx).Text = ExpTbl.Rows(SearchId)("ContractId") Then
                            RowDelete = SearchId
                            Exit For
                        End If

                    Next

                    ' When no table row matches a hidden grid row, ExpTbl is left as it is.
                    If RowDelete <> -1 Then
                        ExpTbl.Rows.RemoveAt(RowDelete)
                    End If

                End If

            Next

        End With

        With frmExport
            .ExpGrid.Sheets(0).DataSource = ColNmTbl
            Dim y As Integer
            ' Every listed column starts out selected for export.
            For y = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                .ExpGrid.Sheets(0).Cells(y, 0).Value = True
            Next
            .PassEntryName = Me.FormName
            .NewExpGrid.Sheets(0).DataSource = ExpTbl
            ' Only the with-headers flag is set True, choosing that export mode; tmpPassTbl
            ' receives the same filtered table as the preview grid.
            .ExcelFlag = False
            .XMLFlag = False
            .ExcelWithHDFlag = True
            .tmpPassTbl = ExpTbl
        End With
        frmExport.ShowDialog()
    End Sub

    ' Set As Default Configurations
    Private Sub SetAsDefToolStripMnuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetAsDefToolStripMnuItem.Click
        ' Marks the layout shown in this window as the single default and writes the settings
        ' back. It then rebuilds the layout entries in Start's drop-down with the default in bold,
        ' and updates the check marks in every open market-watch window.
        Dim elmt As New Utility.MWClass()
        Dim itm As ToolStripMenuItem
        Dim cnt As Integer
        Dim frm As Form
        Dim StrFrmName As String
        Dim tst As New Utility.MarketWatchSettings()
        Dim ftName As Font

        StrFrmName = MyBase.Text
        Dim SearchTag As String
        Dim UpStr As String
        Dim DefStr As String

        ' The layout name is the caption without its first 14 characters and last two, trimmed
        ' each time. Example: a 30-character caption keeps its last 16 characters and then drops
        ' two more. Captions of 14 characters or fewer change nothing.
        If Len(StrFrmName) > 14 Then
            UpStr = Trim(Microsoft.VisualBasic.Right(StrFrmName, Len(StrFrmName) - 14))
            DefStr = Trim(Microsoft.VisualBasic.Left(UpStr, Len(UpStr) - 2))

            ' GetElementByName returns Nothing when no saved layout has this name; then nothing is
            ' written or rebuilt.
            elmt = tst.GetElementByName(DefStr)
            If Not elmt Is Nothing Then
                elmt.IS_DEFAULT = "Y"
                DefFlag = True
                ' Settings are reread before editing so the write works on the current MWDet list.
                ' Every entry is set to "N" and only entries whose Name equals elmt.Name get "Y",
                ' so a single default results unless names repeat.
                tst.ReadSettings()
                For cnt = 0 To tst.MWDet.Count - 1
                    CType(tst.MWDet.Item(cnt), Utility.MWClass).IS_DEFAULT = "N"
                Next
                For cnt = 0 To tst.MWDet.Count - 1
                    If (CType(tst.MWDet.Item(cnt), Utility.MWClass).Name) = elmt.Name Then
                        CType(tst.MWDet.Item(cnt), Utility.MWClass).IS_DEFAULT = "Y"
                    End If
                Next
                tst.WriteSettings()

            End If

            If Not elmt Is Nothing AndAlso elmt.IS_DEFAULT = "Y" Then
                Dim ItemCnt As Integer

                ' The last four drop-down items are left in place and every item before them is
                ' disposed; Count - 5 is the index of the last item to go.
                For ItemCnt = Start.ToolStripDropDownButton1.DropDownItems.Count - 5 To 0 Step -1
                    itm = CType(Start.ToolStripDropDownButton1.DropDownItems.Item(ItemCnt), System.Windows.Forms.ToolStripMenuItem)
                    itm.Dispose()
                Next

                For cnt = 0 To tst.MWDet.Count - 1

                    ' Entries are inserted at positions 0, 1, 2 and so on, so the layouts stay in
                    ' MWDet order ahead of the four trailing items.
                    Start.ToolStripDropDownButton1.DropDownItems.Insert(cnt, New ToolStripMenuItem(Trim(CType(tst.MWDet.Item(cnt), Utility.MWClass).Name)))

                    If CType(tst.MWDet.Item(cnt), Utility.MWClass).IS_DEFAULT = "Y" Then

                        With Start
                            ' Searches the entries ahead of the trailing four by trimmed name and
                            ' bolds the default. A new Font is built because a Font's style cannot
                            ' be changed in place.
                            For ItemCnt = 0 To Start.ToolStripDropDownButton1.DropDownItems.Count - 5
                                itm = CType(Start.ToolStripDropDownButton1.DropDownItems.Item(ItemCnt), System.Windows.Forms.ToolStripMenuItem)

                                If Trim(CType(tst.MWDet.Item(cnt), Utility.MWClass).Name) = itm.Text Then
                                    ftName = New Font(itm.Font.FontFamily, itm.Font.Size, FontStyle.Bold, GraphicsUnit.Point)
                                    .ToolStripDropDownButton1.DropDownItems.Item(ItemCnt).Font = ftName
                                End If

                            Next
                        End With

                    End If

                Next


                ' For each open child form named frmMarketwatch, its layout name is read from its
                ' caption and the menu item with that name is checked. SetMnuCheckSetDefMW is then
                ' called late-bound, with True only for the window that shows the new default.
                For Each frm In Start.MdiChildren

                    If frm.Name = "frmMarketwatch" Then
                        SearchTag = frm.Text
                        UpStr = Trim(Microsoft.VisualBasic.Right(SearchTag, Len(SearchTag) - 14))
                        StrFrmName = Trim(Microsoft.VisualBasic.Left(UpStr, Len(UpStr) - 2))

                        For ItemCnt = Start.ToolStripDropDownButton1.DropDownItems.Count - 5 To 0 Step -1

                            itm = CType(Start.ToolStripDropDownButton1.DropDownItems.Item(ItemCnt), System.Windows.Forms.ToolStripMenuItem)

                            If StrFrmName = itm.Text Then
                                itm.Checked = True
                            End If
                        Next

                        If StrFrmName = elmt.Name Then
                            CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, True)
                        Else
                            CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, False)
                        End If

                    End If

                Next

            End If


        End If

    End Sub

    ' Save As Configurations
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        ' Save As fills a fresh config dialog from this window's current state in four steps. It
        ' then opens the dialog on the first tab with an empty name and ModiFlag off.
        Dim SaveAsConf As New frmWMConfig()
        FillWMConfGeneralTab(SaveAsConf)
        FillWMConfSeriesGrid(SaveAsConf)
        FillWMConfColSel(SaveAsConf)
        FillWMConfColor(SaveAsConf)

        With SaveAsConf
            .SaveAS = True
            .TabControl1.SelectedIndex = 0
            .txtMWName.Text = ""
            .ModiFlag = False
            .SetDef = DefFlag
            .TouchActSr = TouchLineActFlag
            .Bline = BlankLineFlag
            ' The dialog receives a new market-watch window tagged "MW" whose SaveFrom points back
            ' here, unlike the plain save, which passes this window itself.
            .tmpfrmMW = New frmMarketwatch
            .tmpfrmMW.Tag = "MW"
            .tmpfrmMW.SaveFrom = Me
        End With
        SaveAsConf.ShowDialog()
        ' Disposed once the modal dialog closes, since closing a form shown with ShowDialog does
        ' not dispose it.
        SaveAsConf.Dispose()

    End Sub

    ''' <summary>
    ''' Saves this window's layout under its current name. The config dialog is filled but never
    ''' shown; MakeLineStr is called on it directly.
    ''' </summary>
    Private Sub SaveSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSettingsToolStripMenuItem.Click
        Dim SaveSetConf As New frmWMConfig()
        Dim UpStr As String, SStr As String

        Dim NewWid As Integer
        Dim cnt As Integer

        Dim StrFrmName As String
        StrFrmName = MyBase.Text

        ' The name is taken from the caption as in the set-default handler; captions of 14
        ' characters or fewer do nothing.
        If Len(StrFrmName) > 14 Then

            UpStr = Trim(Microsoft.VisualBasic.Right(StrFrmName, Len(StrFrmName) - 14))
            SStr = Trim(Microsoft.VisualBasic.Left(UpStr, Len(UpStr) - 2))

            FillWMConfGeneralTab(SaveSetConf)
            FillWMConfSeriesGrid(SaveSetConf)
            FillWMConfColSel(SaveSetConf)
            FillWMConfColor(SaveSetConf)

            ' A layout with the name compared here is not saved; NMCEDfltMsg is shown instead.
            If SStr <> "IIBX Default" Then

                Dim idx As Integer
                ' Current on-screen widths are copied back into Init.MWColArr before saving, each
                ' display index mapped to its array entry; columns with no entry are skipped.
                For cnt = 0 To MainGrid.Sheets(0).Columns.Count - 1
                    NewWid = MainGrid.Sheets(0).Columns(cnt).Width
                    idx = MWArrFindByCurrIdx(cnt)
                    If idx <> -1 Then
                        Init.MWColArr(idx).ColWidth = NewWid
                    End If
                Next

                ' MarketModiFlag is set and passed as ModiFlag together with SaveAS = False.
                MarketModiFlag = True


                With SaveSetConf
                    .SaveAS = False
                    .ModiFlag = MarketModiFlag
                    .SetDef = DefFlag
                    ' The dialog's properties and its check boxes are both set from the same three
                    ' flags, DefFlag, TouchLineActFlag and BlankLineFlag.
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

                    ' tmpfrmMW is this window itself, so the save applies here rather than to a
                    ' new window as in Save As.
                    .tmpfrmMW = Me
                    .MakeLineStr()
                End With

            Else
                MsgBox(NMCEDfltMsg, MsgBoxStyle.Critical)

            End If

        End If

    End Sub

End Class
