Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' Configuration of a futures market watch (MWConfig.xml): name, frozen columns, zoom, colours and
''' font on the General tab, the contracts shown, the colour rules of the columns and the columns
''' shown and their order. frmMarketwatch fills it through its FillWMConf... functions before it
''' is shown; Save writes the layout through MakeLineStr and lists it in the Mkt Watch (Futures)
''' tool menu. frmWMDCConfig is the same dialog for the delivery market watch.
''' </summary>
Public Class frmWMConfig

    Public SaveAS As Boolean                                'Save As: the layout is saved under a new name
    Public ModiFlag As Boolean                              'True replaces the saved layout of this name
    Public isNewMW As Boolean = False                       'Create Market Watch: tmpfrmMW is closed after saving
    Public SetDef, Bline, TouchActSr As Boolean             'Default, blank line after each product, touchline only
    Public PassEntryName As String
    Public tmpPassTbl, tmpPassColTbl As DataTable
    Public TmpFont As Font
    Public SortStr1 As String = ""
    Public SortStr2 As String = ""
    Public SortStr3 As String = ""
    Public SortStr4 As String = ""
    Public tmpfrmMW As frmMarketwatch                       'Market watch window the layout is applied to

    ''' <summary>
    ''' Columns of ColorGrid; one row per MWColArr entry. Equal rules are kept but not shown, as in
    ''' the delivery dialog, because the market watch colours only rises and falls.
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
    ''' Columns of ExpGrid, as FillWMConfColSel binds them.
    ''' </summary>
    Public Enum cExpGrid
        SelFlag = 0
        ColName = 1
        ColCode = 2
        TotCols = 3
    End Enum
    ''' <summary>
    ''' Columns of SeriesGrid, as FillWMConfSeriesGrid binds them.
    ''' </summary>
    Public Enum cSeriesGrid
        SelFlag = 0
        ContractType = 1
        ContractCode = 2
        ContractId = 3
        MastName = 4
        TotCols = 5
    End Enum

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmWMConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ConfExpGrid()
        ConfSeriesGrid()
        ConfColorGrid()
        TabControl1_SelectedIndexChanged(TabControl1, New System.EventArgs)
        ChkSetDef.Checked = SetDef
        ChkBlnkLine.Checked = Bline
        ' With touchline on, every contract with market data is shown and the ticks cannot change.
        ChkTouchLine.Checked = TouchActSr
        SeriesGrid.Sheets(0).Columns(cSeriesGrid.SelFlag).Locked = TouchActSr
    End Sub

    ''' <summary>
    ''' A name already filled in cannot change, so the layout is saved under its own name.
    ''' </summary>
    Private Sub frmWMConfig_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtMWName.Enabled = (Trim(txtMWName.Text) = "")
        If txtMWName.Enabled And TabControl1.SelectedIndex = 0 Then txtMWName.Focus()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0
                lblExpDet.Text = "General Configuration of Market Watch......."
            Case 1
                lblExpDet.Text = "Select Contracts You wish to see in Market Watch Window......."
            Case 2
                lblExpDet.Text = "Select Color You wish to see in Market Watch Window......."
            Case 3
                lblExpDet.Text = "Select Column You wish to see in Market Watch Window......."
        End Select
    End Sub

#Region " Configure Grids "

    ''' <summary>
    ''' A tick box, the column name and the hidden column code that SEL_COLUMNS stores.
    ''' </summary>
    Function ConfExpGrid()
        Dim CChkType As New CheckBoxCellType

        With ExpGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cExpGrid.SelFlag).Text = " "
            .ColumnHeader.Cells(0, cExpGrid.ColName).Text = "Column Name"
            .ColumnHeader.Cells(0, cExpGrid.ColCode).Text = "ColCode"
            .Columns(cExpGrid.SelFlag).Width = 30
            .Columns(cExpGrid.ColName).Width = 300
            .Columns(cExpGrid.ColCode).Visible = False
        End With
        Utility.SetGridRow(ExpGrid, 0)
        With ExpGrid.Sheets(0)
            .Columns(cExpGrid.SelFlag).Locked = False
            .Columns(cExpGrid.SelFlag).CellType = CChkType
            .Columns(cExpGrid.ColName).Locked = True
            .Columns(cExpGrid.ColCode).Locked = True
        End With
    End Function

    ''' <summary>
    ''' A tick box, then type, code, id and name of each contract; only the tick can change.
    ''' </summary>
    Function ConfSeriesGrid()
        Dim CChkType As New CheckBoxCellType
        Dim i As Integer

        With SeriesGrid.Sheets(0)
            .ColumnHeader.RowCount = 1
            .ColumnHeader.Cells(0, cSeriesGrid.SelFlag).Text = " "
            .ColumnHeader.Cells(0, cSeriesGrid.ContractType).Text = "Type"
            .ColumnHeader.Cells(0, cSeriesGrid.ContractCode).Text = "Contract Code"
            .ColumnHeader.Cells(0, cSeriesGrid.ContractId).Text = "Contract Id"
            .ColumnHeader.Cells(0, cSeriesGrid.MastName).Text = "Contract Name"
            .Columns(cSeriesGrid.SelFlag).Width = 30
            .Columns(cSeriesGrid.ContractType).Width = 40
            .Columns(cSeriesGrid.ContractCode).Width = 200
            .Columns(cSeriesGrid.ContractId).Width = 70
            .Columns(cSeriesGrid.MastName).Width = 300
        End With
        Utility.SetGridRow(SeriesGrid, 0)
        With SeriesGrid.Sheets(0)
            For i = 1 To cSeriesGrid.TotCols - 1
                .Columns(i).Locked = True
            Next
            .Columns(cSeriesGrid.SelFlag).Locked = False
            .Columns(cSeriesGrid.SelFlag).CellType = CChkType
        End With
    End Function

    ''' <summary>
    ''' One rule row per market watch column: the column whose value changes and the column it is
    ''' compared with (the same column compares with its previous value), then the fore and back
    ''' colour of a rise and of a fall, each shown on its Sample cell, and whether the rule waits for
    ''' a trade. FillWMConfColor has already written the saved rules into the cells.
    ''' </summary>
    Function ConfColorGrid()
        Dim i As Integer
        Dim cmbChange As New ComboBoxCellType
        Dim cmbComp As New ComboBoxCellType
        Dim ChgList As New List(Of String), CompList As New List(Of String)
        Dim ColorBtn As ButtonCellType
        Dim ChkBox As New CheckBoxCellType

        ' Only numeric columns can be compared, and only those that change during the day can be
        ' the column under change. The empty item switches a rule off.
        ChgList.Add("") : CompList.Add("")
        For i = 0 To UBound(MWColArr)
            If MWColArr(i).ColType = eMWColType.NUMERIC Then
                CompList.Add(MWColArr(i).ColName)
                If MWColArr(i).ColSubType = eMWColSubType.DYNAMIC_VAL Then ChgList.Add(MWColArr(i).ColName)
            End If
        Next
        cmbChange.Items = ChgList.ToArray
        cmbComp.Items = CompList.ToArray

        With ColorGrid.Sheets(0)
            .ColumnCount = cColorGrid.TotCols
            .RowCount = MWColArr.Length
            .ColumnHeader.RowCount = 2
            .Models.ColumnHeaderSpan.Add(0, cColorGrid.ClUChange, 2, 1)
            .Models.ColumnHeaderSpan.Add(0, cColorGrid.ClUComp, 2, 1)
            .Models.ColumnHeaderSpan.Add(0, cColorGrid.CondSameFG, 1, 3)
            .Models.ColumnHeaderSpan.Add(0, cColorGrid.CondGrFG, 1, 3)
            .Models.ColumnHeaderSpan.Add(0, cColorGrid.CondLsFG, 1, 3)
            .Models.ColumnHeaderSpan.Add(0, cColorGrid.UpdateTrade, 2, 1)
            .ColumnHeader.Cells(0, cColorGrid.ClUChange).Text = "Column Under Change"
            .ColumnHeader.Cells(0, cColorGrid.ClUComp).Text = "Column Under Comparison"
            .ColumnHeader.Cells(0, cColorGrid.CondSameFG).Text = "Condition: Equal"
            .ColumnHeader.Cells(0, cColorGrid.CondGrFG).Text = "Condition: Greater Than"
            .ColumnHeader.Cells(0, cColorGrid.CondLsFG).Text = "Condition: Less Than"
            .ColumnHeader.Cells(0, cColorGrid.UpdateTrade).Text = "Update On Trade"
            For i = cColorGrid.CondSameFG To cColorGrid.CondLSample Step 3
                .ColumnHeader.Cells(1, i).Text = "F/G Color"
                .ColumnHeader.Cells(1, i + 1).Text = "B/G Color"
                .ColumnHeader.Cells(1, i + 2).Text = "Sample"
            Next
            .Columns(cColorGrid.ClUChange).Width = 135
            .Columns(cColorGrid.ClUComp).Width = 160
            .Columns(cColorGrid.UpdateTrade).Width = 70
            .Columns(cColorGrid.ClUChange).CellType = cmbChange
            .Columns(cColorGrid.ClUComp).CellType = cmbComp
            .Columns(cColorGrid.UpdateTrade).CellType = ChkBox
            .Columns(cColorGrid.CondSameFG).Visible = False
            .Columns(cColorGrid.CondSameBG).Visible = False
            .Columns(cColorGrid.CondSSample).Visible = False

            .RowHeader.ColumnCount = 1
            .RowHeader.Columns(0).Width = 120
            For i = 0 To .RowCount - 1
                .RowHeader.Cells(i, 0).Text = MWColArr(i).ColDesc
                ' Each button takes the colour of its Sample cell, fore or back; a rule not set yet
                ' starts as black on white.
                For Each c As Integer In New Integer() {cColorGrid.CondSameFG, cColorGrid.CondGrFG, cColorGrid.CondLsFG}
                    .Cells(i, c + 2).Text = "Sample"
                    If .Cells(i, c + 2).BackColor.IsEmpty Then
                        .Cells(i, c + 2).ForeColor = Color.Black
                        .Cells(i, c + 2).BackColor = Color.White
                    End If
                    ColorBtn = New ButtonCellType
                    ColorBtn.ButtonColor = .Cells(i, c + 2).ForeColor
                    .Cells(i, c).CellType = ColorBtn
                    ColorBtn = New ButtonCellType
                    ColorBtn.ButtonColor = .Cells(i, c + 2).BackColor
                    .Cells(i, c + 1).CellType = ColorBtn
                Next
            Next
        End With

        Utility.SetGridRow(ColorGrid, 0)
        With ColorGrid.Sheets(0)
            For i = 0 To cColorGrid.TotCols - 1
                .Columns(i).Locked = (i = cColorGrid.CondSSample Or i = cColorGrid.CondGSample Or i = cColorGrid.CondLSample)
            Next
        End With
    End Function

#End Region

    ''' <summary>
    ''' A colour button opens the colour dialog on its Sample cell's colour; OK stores the colour on
    ''' the Sample cell and on the button.
    ''' </summary>
    Private Sub ColorGrid_ButtonClicked(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles ColorGrid.ButtonClicked
        Dim ColorBtn As New ButtonCellType
        Dim ForeFlag As Boolean
        Dim SampleCol As Integer

        Select Case e.Column
            Case cColorGrid.CondSameFG, cColorGrid.CondGrFG, cColorGrid.CondLsFG
                ForeFlag = True
                SampleCol = e.Column + 2
            Case cColorGrid.CondSameBG, cColorGrid.CondGrBG, cColorGrid.CondLsBG
                SampleCol = e.Column + 1
            Case Else
                Exit Sub
        End Select
        With ColorGrid.Sheets(0)
            ColorDialog.Color = IIf(ForeFlag, .Cells(e.Row, SampleCol).ForeColor, .Cells(e.Row, SampleCol).BackColor)
            If ColorDialog.ShowDialog() = DialogResult.OK Then
                If ForeFlag Then
                    .Cells(e.Row, SampleCol).ForeColor = ColorDialog.Color
                Else
                    .Cells(e.Row, SampleCol).BackColor = ColorDialog.Color
                End If
                ColorBtn.ButtonColor = ColorDialog.Color
                .Cells(e.Row, e.Column).CellType = ColorBtn
            End If
        End With
    End Sub

    ''' <summary>
    ''' Every colour button of the General tab opens the colour dialog on its swatch label, whose
    ''' BackColor is the colour kept; only OK changes it.
    ''' </summary>
    Private Sub ColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnHFG.Click, btnHBG.Click, btnFG.Click, btnBG.Click, btnERFG.Click, btnERBG.Click, btnSRFG.Click, btnSRBG.Click
        Dim Swatch As Label

        Select Case True
            Case sender Is btnHFG : Swatch = lblHDFG
            Case sender Is btnHBG : Swatch = lblHBG
            Case sender Is btnFG : Swatch = lblForeColor
            Case sender Is btnBG : Swatch = lblBackColor
            Case sender Is btnERFG : Swatch = lblERowFG
            Case sender Is btnERBG : Swatch = lblERBG
            Case sender Is btnSRFG : Swatch = lblSRowFG
            Case Else : Swatch = lblSRowBG
        End Select
        ColorDialog.Color = Swatch.BackColor
        If ColorDialog.ShowDialog() = DialogResult.OK Then Swatch.BackColor = ColorDialog.Color
    End Sub

    Private Sub btnFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFont.Click
        If TmpFont IsNot Nothing Then FontDialog.Font = TmpFont
        If FontDialog.ShowDialog() = DialogResult.OK Then
            TmpFont = FontDialog.Font
            lblFont.Text = TmpFont.FontFamily.Name + ", " + TmpFont.Style.ToString + ", " + TmpFont.Size.ToString
        End If
    End Sub

    ''' <summary>
    ''' While touchline is ticked the contract ticks cannot change; unticking it ticks every
    ''' contract.
    ''' </summary>
    Private Sub ChkTouchLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkTouchLine.CheckedChanged
        Dim i As Integer

        With SeriesGrid.Sheets(0)
            .Columns(cSeriesGrid.SelFlag).Locked = ChkTouchLine.Checked
            If Not ChkTouchLine.Checked Then
                For i = 0 To .Rows.Count - 1
                    .Cells(i, cSeriesGrid.SelFlag).Value = True
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Swaps the active column row with the one above or below; the saved order is the row order.
    ''' </summary>
    Private Sub btnMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click, btnMoveDown.Click
        Dim tmpRow As Integer = ExpGrid.Sheets(0).ActiveRowIndex
        Dim NewRow As Integer = tmpRow + IIf(sender Is btnMoveUp, -1, 1)
        Dim i As Integer
        Dim tmpVal As Object

        If tmpRow < 0 Or NewRow < 0 Or NewRow > ExpGrid.Sheets(0).Rows.Count - 1 Then Exit Sub
        With ExpGrid.Sheets(0)
            For i = 0 To cExpGrid.TotCols - 1
                tmpVal = .Cells(tmpRow, i).Value
                .Cells(tmpRow, i).Value = .Cells(NewRow, i).Value
                .Cells(NewRow, i).Value = tmpVal
            Next
            .ActiveRowIndex = NewRow
        End With
        ExpGrid.ShowRow(0, NewRow, VerticalPosition.Nearest)
    End Sub

    ''' <summary>
    ''' Nothing is saved unless the layout is valid. A new market watch window is closed after
    ''' saving; the saved layout opens from the tool menu.
    ''' </summary>
    Private Sub btnConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirm.Click
        If Not ValidateTxtMWName() Then Exit Sub

        Call MakeLineStr()
        Me.Close()
        If isNewMW Then
            tmpfrmMW.Close()
        Else
            MsgBox("If you have made changes either in colour configuration or column configuration." & vbCrLf & "Please, reload Market Watch window for changes to take place.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' A new name must be given and not be saved already, and at least one column must be ticked.
    ''' Every failed check shows its own message.
    ''' </summary>
    Function ValidateTxtMWName() As Boolean
        Dim MWObj As New MarketWatchSettings
        Dim i As Integer
        Dim ColFlag As Boolean = False

        ValidateTxtMWName = True
        If Trim(txtMWName.Text) = "" Then
            MsgBox("Enter Setting Name.", MsgBoxStyle.Critical)
            ValidateTxtMWName = False
        ElseIf txtMWName.Enabled And Not MWObj.GetElementByName(Trim(txtMWName.Text)) Is Nothing Then
            MsgBox("Setting Name Alredy Exists.", MsgBoxStyle.Critical)
            ValidateTxtMWName = False
        End If

        With ExpGrid.Sheets(0)
            For i = 0 To .RowCount - 1
                If CBool(.Cells(i, cExpGrid.SelFlag).Value) Then ColFlag = True
            Next
        End With
        If Not ColFlag Then
            MsgBox("At least one column should be selected.", MsgBoxStyle.Critical)
            ValidateTxtMWName = False
        End If
    End Function

    ''' <summary>
    ''' Applies the dialog to tmpfrmMW, stores the layout (a new one, or in place of the saved one of
    ''' this name when ModiFlag is set) and lists the saved layouts again in the tool menu, the
    ''' default in bold and the open ones ticked.
    ''' </summary>
    Public Function MakeLineStr()
        Dim MWObj As New MWClass
        Dim GeneralObj As New MarketWatchSettings
        Dim i, j, tmpRow As Integer
        Dim SerStr As String = "", ColStr As String = ""
        Dim tmpName As String
        Dim ShowRow As Boolean

        If TmpFont Is Nothing Then TmpFont = mwDefaultFont
        SetDef = ChkSetDef.Checked
        Bline = ChkBlnkLine.Checked

        ' The live window takes the General tab at once. Its title is parsed back below and in the
        ' market watch: "Market Watch [" is 14 characters and " ]" ends it.
        With tmpfrmMW
            .Text = "Market Watch [ " & Trim(txtMWName.Text) & " ]"
            .MarketWatchName = Trim(txtMWName.Text)
            .DefFlag = SetDef
            .BlankLineFlag = Bline
            .TouchLineActFlag = ChkTouchLine.Checked
            With .MainGrid.Sheets(0)
                .ColumnHeader.DefaultStyle.BackColor = lblHBG.BackColor
                .ColumnHeader.DefaultStyle.ForeColor = lblHDFG.BackColor
                .AlternatingRows(0).ForeColor = lblForeColor.BackColor
                .AlternatingRows(0).BackColor = lblBackColor.BackColor
                .AlternatingRows(1).ForeColor = lblERowFG.BackColor
                .AlternatingRows(1).BackColor = lblERBG.BackColor
                .SelectionForeColor = lblSRowFG.BackColor
                .SelectionBackColor = lblSRowBG.BackColor
                .DefaultStyle.Font = TmpFont
                .FrozenColumnCount = CInt(udFrozenCl.Value)
                .ZoomFactor = CSng(udZoomFactor.Value)
            End With
        End With

        MWObj.Name = Trim(txtMWName.Text)
        MWObj.FROZENCOLS = CInt(udFrozenCl.Value).ToString
        MWObj.ZOOMLEVEL = CDbl(udZoomFactor.Value).ToString
        ' Each colour pair is stored foreground first: "r,g,b,r,g,b".
        MWObj.HEAD_ROW_FG_BG = RGBStr(lblHDFG.BackColor) & "," & RGBStr(lblHBG.BackColor)
        MWObj.NOR_ROW_FG_BG_ODD = RGBStr(lblForeColor.BackColor) & "," & RGBStr(lblBackColor.BackColor)
        MWObj.NOR_ROW_FG_BG_EVEN = RGBStr(lblERowFG.BackColor) & "," & RGBStr(lblERBG.BackColor)
        MWObj.SEL_ROW_FG_BG = RGBStr(lblSRowFG.BackColor) & "," & RGBStr(lblSRowBG.BackColor)
        ' "name,style,size", as the market watch reads it back.
        MWObj.FONT = Trim(TmpFont.Name) & "," & Trim(Replace(TmpFont.Style.ToString, ", ", "")) & "," & Trim(TmpFont.Size)
        MWObj.IS_DEFAULT = IIf(SetDef, "Y", "N")
        MWObj.BLANK_LINE_PRODUCT = IIf(Bline, "Y", "N")
        MWObj.SortStr1 = SortStr1
        MWObj.SortStr2 = SortStr2
        MWObj.SortStr3 = SortStr3
        MWObj.SortStr4 = SortStr4

        ' Touchline is stored as "-1" and shows the contracts with a last price, a best buy or sell
        ' quantity or open interest, as the market watch does when it opens;
        ' otherwise SEL_SERIES lists the codes of the contracts left unticked, which are hidden.
        With tmpfrmMW.MainGrid.Sheets(0)
            For tmpRow = 0 To .Rows.Count - 1
                If ChkTouchLine.Checked Then
                    ShowRow = .Cells(tmpRow, MWColArr(10).ColCurrIdx).Text <> "" Or .Cells(tmpRow, MWColArr(6).ColCurrIdx).Text <> "" Or _
                              .Cells(tmpRow, MWColArr(9).ColCurrIdx).Text <> "" Or Val(.Cells(tmpRow, MWColArr(23).ColCurrIdx).Text) <> 0
                Else
                    ShowRow = True
                    For i = 0 To SeriesGrid.Sheets(0).Rows.Count - 1
                        If .Cells(tmpRow, MWColArr(2).ColCurrIdx).Text = SeriesGrid.Sheets(0).Cells(i, cSeriesGrid.ContractId).Text Then
                            ShowRow = CBool(SeriesGrid.Sheets(0).Cells(i, cSeriesGrid.SelFlag).Value)
                            Exit For
                        End If
                    Next
                End If
                .Rows(tmpRow).Visible = ShowRow
            Next
        End With
        If ChkTouchLine.Checked Then
            MWObj.SEL_SERIES = "-1"
        Else
            For i = 0 To SeriesGrid.Sheets(0).Rows.Count - 1
                If Not CBool(SeriesGrid.Sheets(0).Cells(i, cSeriesGrid.SelFlag).Value) Then
                    SerStr = SerStr & IIf(SerStr = "", "", ",") & SeriesGrid.Sheets(0).Cells(i, cSeriesGrid.ContractCode).Text
                End If
            Next
            MWObj.SEL_SERIES = SerStr
        End If

        ' "<column code>_1" for a shown column and "_0" for a hidden one, in display order.
        With ExpGrid.Sheets(0)
            For i = 0 To .Rows.Count - 1
                ColStr = ColStr & IIf(i = 0, "", ",") & .Cells(i, cExpGrid.ColCode).Text & IIf(CBool(.Cells(i, cExpGrid.SelFlag).Value), "_1", "_0")
            Next
        End With
        MWObj.SEL_COLUMNS = ColStr

        ' Row k holds the rule of MWColArr(k): the two column names, the fore colours of the equal,
        ' greater and less samples, their back colours, the column width and the trade flag.
        With ColorGrid.Sheets(0)
            For i = 0 To UBound(MWColArr)
                MWObj.SetVal(MWColArr(i).ColName, .Cells(i, cColorGrid.ClUChange).Text & "," & .Cells(i, cColorGrid.ClUComp).Text & "," & _
                             RGBStr(.Cells(i, cColorGrid.CondSSample).ForeColor) & "," & RGBStr(.Cells(i, cColorGrid.CondGSample).ForeColor) & "," & _
                             RGBStr(.Cells(i, cColorGrid.CondLSample).ForeColor) & "," & RGBStr(.Cells(i, cColorGrid.CondSSample).BackColor) & "," & _
                             RGBStr(.Cells(i, cColorGrid.CondGSample).BackColor) & "," & RGBStr(.Cells(i, cColorGrid.CondLSample).BackColor) & "," & _
                             MWColArr(i).ColWidth & "," & IIf(CBool(.Cells(i, cColorGrid.UpdateTrade).Value), "Y", "N"))
            Next
        End With

        ' A default layout takes the mark from every other one.
        GeneralObj.ReadSettings()
        If SetDef Then
            For i = 0 To GeneralObj.MWDet.Count - 1
                CType(GeneralObj.MWDet(i), MWClass).IS_DEFAULT = "N"
            Next
            GeneralObj.WriteSettings()
        End If
        If ModiFlag Then
            GeneralObj.SetElement(MWObj)
        Else
            GeneralObj.AddElement(MWObj)
        End If

        ' The saved names stand ahead of the four fixed items (separator, Close All, Create,
        ' Delete); AddMenuItem puts them back from the file.
        With Start.ToolStripDropDownButton1
            For i = .DropDownItems.Count - 5 To 0 Step -1
                .DropDownItems.RemoveAt(i)
            Next
            Utility.AddMenuItem()
            For Each frm As Form In Start.MdiChildren
                If TypeOf frm Is frmMarketwatch And Len(frm.Text) > 16 Then
                    tmpName = Trim(Microsoft.VisualBasic.Right(frm.Text, Len(frm.Text) - 14))
                    tmpName = Trim(Microsoft.VisualBasic.Left(tmpName, Len(tmpName) - 2))
                    For j = 0 To .DropDownItems.Count - 5
                        If .DropDownItems(j).Text = tmpName Then CType(.DropDownItems(j), ToolStripMenuItem).Checked = True
                    Next
                    ' The saved window takes its default mark; a new default takes it from the others.
                    If tmpName = MWObj.Name Then
                        CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, SetDef)
                    ElseIf SetDef Then
                        CallByName(frm, "SetMnuCheckSetDefMW", CallType.Method, False)
                    End If
                End If
            Next
        End With

        ' On Save As the window the layout came from stays open and is no longer the default.
        If SaveAS And SetDef Then CType(tmpfrmMW.SaveFrom, frmMarketwatch).SetAsDefToolStripMnuItem.Checked = False
        tmpfrmMW.SetAsDefToolStripMnuItem.Checked = SetDef
    End Function

    ''' <summary>
    ''' "r,g,b" of a colour; the alpha is not kept.
    ''' </summary>
    Private Function RGBStr(ByVal tmpColor As Color) As String
        Return tmpColor.R.ToString & "," & tmpColor.G.ToString & "," & tmpColor.B.ToString
    End Function
End Class
