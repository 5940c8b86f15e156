' Part of the main MDI window: it opens child windows, recolours the trader and connection labels
' in the status strip, and loads saved market-watch layouts. Layouts come from MarketWatchSettings
' as MWClass records whose colours are comma-separated strings of six numbers, foreground red,
' green, blue then background red, green, blue. MW_Default_Click copies the record from
' GetDefElement into the controls of a new frmWMConfig dialog. ReadNMCEDefault copies the record
' with a fixed name into a new frmMarketwatch's grid styles and into shared mw... variables. Each
' child window gets MdiParent before Show, and PictureBox1 is sent back so the child is visible;
' the status labels change only when their update methods are called.
Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the record from GetDefElement, shows the frmMarketwatch window, lets it fill the
    ''' dialog's series, column and colour grids, then copies the record's name, frozen columns,
    ''' zoom, colours, flags, font and selections into the dialog's controls.
    ''' </summary>
    Private Sub MW_Default_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim MWObj As New MarketWatchSettings
        Dim xMW As MWClass
        Dim MWConfig As New frmWMConfig

        Dim MWName As String = ""
        Dim ConstraintName As String = ""

        Dim frmMW As New frmMarketwatch
        frmMW.Tag = "MW"

        ' Every colour part starts at 0, so a part missing from its stored string stays 0; a
        ' string with only three numbers, for example, leaves the background black.
        Dim Clnt_HeaderRowBG_R As Byte
        Dim Clnt_HeaderRowBG_G As Byte
        Dim Clnt_HeaderRowBG_B As Byte
        Dim Clnt_HeaderRowFG_R As Byte
        Dim Clnt_HeaderRowFG_G As Byte
        Dim Clnt_HeaderRowFG_B As Byte

        Dim Clnt_NormalOddFG_R As Byte
        Dim Clnt_NormalOddFG_G As Byte
        Dim Clnt_NormalOddFG_B As Byte
        Dim Clnt_NormalOddBG_R As Byte
        Dim Clnt_NormalOddBG_G As Byte
        Dim Clnt_NormalOddBG_B As Byte

        Dim Clnt_NormalEvenFG_R As Byte
        Dim Clnt_NormalEvenFG_G As Byte
        Dim Clnt_NormalEvenFG_B As Byte
        Dim Clnt_NormalEvenBG_R As Byte
        Dim Clnt_NormalEvenBG_G As Byte
        Dim Clnt_NormalEvenBG_B As Byte

        Dim Clnt_SelectedRowFG_R As Byte
        Dim Clnt_SelectedRowFG_G As Byte
        Dim Clnt_SelectedRowFG_B As Byte
        Dim Clnt_SelectedRowBG_R As Byte
        Dim Clnt_SelectedRowBG_G As Byte
        Dim Clnt_SelectedRowBG_B As Byte

        Dim i As Integer = 0
        Dim col As Integer = 0

        ' xMW holds the default record; every value written into the dialog below is read from it.
        xMW = MWObj.GetDefElement()

        ' The window is attached as an MDI child before Show so it opens inside this form.
        frmMarketwatch.MdiParent = Me
        PictureBox1.SendToBack()
        frmMarketwatch.BringToFront()
        frmMarketwatch.Dock = DockStyle.None
        frmMarketwatch.StartPosition = FormStartPosition.CenterScreen
        frmMarketwatch.Show()
        frmMarketwatch.WindowState = FormWindowState.Normal

        ' The selection loops further down only visit rows that already exist in the dialog's
        ' SeriesGrid and ExpGrid, so those rows must be in place before the loops run.
        frmMarketwatch.FillWMConfSeriesGrid(MWConfig)
        frmMarketwatch.FillWMConfColSel(MWConfig)
        frmMarketwatch.FillWMConfColor(MWConfig)

        With MWConfig

            ' The dialog opens on its first tab.
            .TabControl1.SelectedIndex = 0

            .txtMWName.Text = xMW.Name
            ' Val gives 0 for text that does not start with a number, so a blank FROZENCOLS
            ' freezes no columns.
            .udFrozenCl.Value = Val(xMW.FROZENCOLS)
            .udZoomFactor.Value = xMW.ZOOMLEVEL

            'Load Head Color
            Dim HeadRowFGBG As String = xMW.HEAD_ROW_FG_BG.ToString()
            ' Position decides meaning: parts 0-2 are foreground R, G, B, parts 3-5 background R,
            ' G, B, and parts past 5 are ignored. Example: "255,255,255,0,0,128" gives foreground
            ' (255,255,255) on background (0,0,128). An empty string splits into one empty part,
            ' which Val reads as 0.
            Dim HeadRowFGBGList() As String = xMW.HEAD_ROW_FG_BG.Split(",")

            For i = 0 To UBound(HeadRowFGBGList)
                HeadRowFGBG = HeadRowFGBGList(i)
                ' CByte rounds the Val result and raises OverflowException for anything outside 0
                ' to 255, such as "300" or "-1", so one bad part stops the whole load.
                If i = 0 Then Clnt_HeaderRowFG_R = CByte(Val(HeadRowFGBG))
                If i = 1 Then Clnt_HeaderRowFG_G = CByte(Val(HeadRowFGBG))
                If i = 2 Then Clnt_HeaderRowFG_B = CByte(Val(HeadRowFGBG))
                If i = 3 Then Clnt_HeaderRowBG_R = CByte(Val(HeadRowFGBG))
                If i = 4 Then Clnt_HeaderRowBG_G = CByte(Val(HeadRowFGBG))
                If i = 5 Then Clnt_HeaderRowBG_B = CByte(Val(HeadRowFGBG))
            Next

            ' The labels display each colour as their BackColor, for the foreground entry as well
            ' as the background one.
            .lblHBG.BackColor = Color.FromArgb(Clnt_HeaderRowBG_R, Clnt_HeaderRowBG_G, Clnt_HeaderRowBG_B)
            .lblHDFG.BackColor = Color.FromArgb(Clnt_HeaderRowFG_R, Clnt_HeaderRowFG_G, Clnt_HeaderRowFG_B)

            'Load Odd Row Color
            HeadRowFGBG = xMW.NOR_ROW_FG_BG_ODD.ToString()
            ' Same six-part layout and loop as the header string; the even-row and selected-row
            ' strings below follow it too.
            Dim OddRowFGBGList() As String = xMW.NOR_ROW_FG_BG_ODD.Split(",")

            For i = 0 To UBound(OddRowFGBGList)
                HeadRowFGBG = OddRowFGBGList(i)
                If i = 0 Then Clnt_NormalOddFG_R = CByte(Val(HeadRowFGBG))
                If i = 1 Then Clnt_NormalOddFG_G = CByte(Val(HeadRowFGBG))
                If i = 2 Then Clnt_NormalOddFG_B = CByte(Val(HeadRowFGBG))
                If i = 3 Then Clnt_NormalOddBG_R = CByte(Val(HeadRowFGBG))
                If i = 4 Then Clnt_NormalOddBG_G = CByte(Val(HeadRowFGBG))
                If i = 5 Then Clnt_NormalOddBG_B = CByte(Val(HeadRowFGBG))
            Next

            .lblBackColor.BackColor = Color.FromArgb(Clnt_NormalOddBG_R, Clnt_NormalOddBG_G, Clnt_NormalOddBG_B)
            .lblForeColor.BackColor = Color.FromArgb(Clnt_NormalOddFG_R, Clnt_NormalOddFG_G, Clnt_NormalOddFG_B)

            'Load Even Row Color
            HeadRowFGBG = xMW.NOR_ROW_FG_BG_EVEN.ToString()
            Dim EvenRowFGBGList() As String = xMW.NOR_ROW_FG_BG_EVEN.Split(",")

            For i = 0 To UBound(EvenRowFGBGList)
                HeadRowFGBG = EvenRowFGBGList(i)
                If i = 0 Then Clnt_NormalEvenFG_R = CByte(Val(HeadRowFGBG))
                If i = 1 Then Clnt_NormalEvenFG_G = CByte(Val(HeadRowFGBG))
                If i = 2 Then Clnt_NormalEvenFG_B = CByte(Val(HeadRowFGBG))
                If i = 3 Then Clnt_NormalEvenBG_R = CByte(Val(HeadRowFGBG))
                If i = 4 Then Clnt_NormalEvenBG_G = CByte(Val(HeadRowFGBG))
                If i = 5 Then Clnt_NormalEvenBG_B = CByte(Val(HeadRowFGBG))
            Next

            .lblERBG.BackColor = Color.FromArgb(Clnt_NormalEvenBG_R, Clnt_NormalEvenBG_G, Clnt_NormalEvenBG_B)
            .lblERowFG.BackColor = Color.FromArgb(Clnt_NormalEvenFG_R, Clnt_NormalEvenFG_G, Clnt_NormalEvenFG_B)

            'Load Sel Row Color
            HeadRowFGBG = xMW.SEL_ROW_FG_BG.ToString()
            Dim SelRowFGBGList() As String = xMW.SEL_ROW_FG_BG.Split(",")

            For i = 0 To UBound(SelRowFGBGList)
                HeadRowFGBG = SelRowFGBGList(i)
                If i = 0 Then Clnt_SelectedRowFG_R = CByte(Val(HeadRowFGBG))
                If i = 1 Then Clnt_SelectedRowFG_G = CByte(Val(HeadRowFGBG))
                If i = 2 Then Clnt_SelectedRowFG_B = CByte(Val(HeadRowFGBG))
                If i = 3 Then Clnt_SelectedRowBG_R = CByte(Val(HeadRowFGBG))
                If i = 4 Then Clnt_SelectedRowBG_G = CByte(Val(HeadRowFGBG))
                If i = 5 Then Clnt_SelectedRowBG_B = CByte(Val(HeadRowFGBG))
            Next

            .lblSRowBG.BackColor = Color.FromArgb(Clnt_SelectedRowBG_R, Clnt_SelectedRowBG_G, Clnt_SelectedRowBG_B)
            .lblSRowFG.BackColor = Color.FromArgb(Clnt_SelectedRowFG_R, Clnt_SelectedRowFG_G, Clnt_SelectedRowFG_B)

            ' Only "Y" ticks these boxes; any other value leaves them as the dialog already has
            ' them.
            If (xMW.IS_DEFAULT = "Y") Then .ChkSetDef.Checked = True
            If (xMW.BLANK_LINE_PRODUCT = "Y") Then .ChkBlnkLine.Checked = True

            .lblFont.Text = xMW.FONT.ToString()
            ' "-1" marks touch-line mode: the box is ticked and the tick column is locked instead
            ' of ticking individual series.
            If (xMW.SEL_SERIES = "-1") Then
                .ChkTouchLine.Checked = True
                .SeriesGrid.Sheets(0).Columns.Item(0).Locked = True
            Else
                ' Column 2 holds the series text and column 0 its tick. On the first pass (col =
                ' 0) every non-matching row is cleared; later passes only add ticks, so the grid
                ' ends with exactly the listed series ticked. Example: "A,B" ticks A and clears
                ' all others on pass 0, then ticks B on pass 1; names not found in the grid are
                ' ignored.
                Dim Selstr() As String = xMW.SEL_SERIES.Split(",")
                For col = 0 To UBound(Selstr)
                    For i = 0 To .SeriesGrid.Sheets(0).Rows.Count - 1
                        If .SeriesGrid.Sheets(0).Cells(i, 2).Text = Selstr(col) Then
                            .SeriesGrid.Sheets(0).Cells(i, 0).Value = True
                        ElseIf col = 0 Then
                            .SeriesGrid.Sheets(0).Cells(i, 0).Value = False
                        End If
                    Next
                Next
            End If

            ' Same clear-then-add matching for the shown columns, comparing column 1 of ExpGrid.
            ' An empty SEL_COLUMNS gives one empty entry, so only rows whose column-1 text is
            ' empty end up ticked.
            Dim SelCol() As String = xMW.SEL_COLUMNS.Split(",")
            For col = 0 To UBound(SelCol)
                For i = 0 To .ExpGrid.Sheets(0).Rows.Count - 1
                    If .ExpGrid.Sheets(0).Cells(i, 1).Text = SelCol(col) Then
                        .ExpGrid.Sheets(0).Cells(i, 0).Value = True
                    ElseIf col = 0 Then
                        .ExpGrid.Sheets(0).Cells(i, 0).Value = False
                    End If
                Next
            Next

            ' The saved rule of the first column: its first two entries are the texts of the two
            ' column-name cells, the rest its colours, width and trade flag.
            Dim ContrTypeList() As String = xMW.ContractType.Split(",")
            ' Entries with an index above frmWMConfig.cColorGrid.ClUComp are skipped, so a longer
            ' stored string never writes past that column of row 0.
            For col = 0 To UBound(ContrTypeList)
                If col <= frmWMConfig.cColorGrid.ClUComp Then .ColorGrid.Sheets(0).Cells(0, col).Text = ContrTypeList(col)
            Next


        End With

    End Sub


    ''' <summary>
    ''' Recolours the trader label from the shared TraderStatus: "A" dark green, "N" black, "I"
    ''' orange, and any other value, empty included, red. The text is always white-smoke and its
    ''' wording comes from GetTraderStatusName.
    ''' </summary>
    Public Sub UpdtTraderStatus()
        If TraderStatus = "A" Then
            tsslTraderStat.BackColor = System.Drawing.Color.DarkGreen
            tsslTraderStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslTraderStat.Text = GetTraderStatusName()

        ElseIf TraderStatus = "N" Then
            tsslTraderStat.BackColor = System.Drawing.Color.Black
            tsslTraderStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslTraderStat.Text = GetTraderStatusName()

        ElseIf TraderStatus = "I" Then
            tsslTraderStat.BackColor = System.Drawing.Color.Orange
            tsslTraderStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslTraderStat.Text = GetTraderStatusName()

        Else
            tsslTraderStat.BackColor = System.Drawing.Color.Red
            tsslTraderStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslTraderStat.Text = GetTraderStatusName()

        End If
    End Sub

    ''' <summary>
    ''' Recolours the connection label for the four eConnStatus values: NO_STATUS black, CONNECTING
    ''' orange, CONNECTED dark green, FAILED red. Any other value leaves the label's colours and
    ''' text unchanged.
    ''' </summary>
    Public Sub UpdtConnStatus()

        If ConnStatus = eConnStatus.NO_STATUS Then
            tsslConnStat.BackColor = System.Drawing.Color.Black
            tsslConnStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslConnStat.Text = GetConnStatusName(ConnStatus)
        ElseIf ConnStatus = eConnStatus.CONNECTING Then
            tsslConnStat.BackColor = System.Drawing.Color.Orange
            tsslConnStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslConnStat.Text = GetConnStatusName(ConnStatus)

        ElseIf ConnStatus = eConnStatus.CONNECTED Then
            tsslConnStat.BackColor = System.Drawing.Color.DarkGreen
            tsslConnStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslConnStat.Text = GetConnStatusName(ConnStatus)

        ElseIf ConnStatus = eConnStatus.FAILED Then
            tsslConnStat.BackColor = System.Drawing.Color.Red
            tsslConnStat.ForeColor = System.Drawing.Color.WhiteSmoke
            tsslConnStat.Text = GetConnStatusName(ConnStatus)

        End If

    End Sub


    ''' <summary>
    ''' Shows the form's default instance as an MDI child. MdiParent is set before Show so it opens
    ''' inside this window; PictureBox1 is sent back so it does not cover the child; StartPosition
    ''' only matters on the first Show; WindowState is set after Show so a minimized or maximized
    ''' window returns to normal size.
    ''' </summary>
    Private Sub tsPendInstOrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsPendInstOrd.Click
        frmPendingInstOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmPendingInstOrders.BringToFront()
        frmPendingInstOrders.Dock = DockStyle.None
        frmPendingInstOrders.StartPosition = FormStartPosition.CenterScreen
        frmPendingInstOrders.Show()
        frmPendingInstOrders.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Same steps as tsPendInstOrd_Click, for the returned-orders form.
    ''' </summary>
    Private Sub tsRetInstOrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsRetInstOrd.Click
        frmReturnedInstOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmReturnedInstOrders.BringToFront()
        frmReturnedInstOrders.Dock = DockStyle.None
        frmReturnedInstOrders.StartPosition = FormStartPosition.CenterScreen
        frmReturnedInstOrders.Show()
        frmReturnedInstOrders.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Same steps as tsPendInstOrd_Click, for the spot price form.
    ''' </summary>
    Private Sub SpotPriceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpotPriceToolStripMenuItem.Click
        frmSpotPriceWindow.MdiParent = Me
        PictureBox1.SendToBack()
        frmSpotPriceWindow.BringToFront()
        frmSpotPriceWindow.Dock = DockStyle.None
        frmSpotPriceWindow.StartPosition = FormStartPosition.CenterScreen
        frmSpotPriceWindow.Show()
        frmSpotPriceWindow.WindowState = FormWindowState.Normal
    End Sub


    ''' <summary>
    ''' Unchecks mnuItem when its text equals that of a drop-down item before the last four. The
    ''' loop ends at Count - 5, so the last four items are never compared, and with fewer than five
    ''' items nothing is compared. Example: with 7 items only indices 0 to 2 are checked. It returns
    ''' nothing.
    ''' </summary>
    Public Function MenuCheck(ByVal mnuItem As System.Windows.Forms.ToolStripMenuItem, ByVal mnuText As String)
        Dim cnt As Integer
        For cnt = 0 To ToolStripDropDownButton1.DropDownItems.Count - 5

            If ToolStripDropDownButton1.DropDownItems.Item(cnt).Text = mnuItem.Text Then
                If mnuItem.Checked = True Then
                    mnuItem.Checked = False
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Same as MenuCheck, but compares against the items of ToolStripDropDownButtonDC.
    ''' </summary>
    Public Function MenuCheck_DC(ByVal mnuItem As System.Windows.Forms.ToolStripMenuItem, ByVal mnuText As String)
        Dim cnt As Integer
        For cnt = 0 To ToolStripDropDownButtonDC.DropDownItems.Count - 5

            If ToolStripDropDownButtonDC.DropDownItems.Item(cnt).Text = mnuItem.Text Then
                If mnuItem.Checked = True Then
                    mnuItem.Checked = False
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Loads all saved layouts and, for each record whose Name equals DefMWName, styles the new
    ''' frmMW from it, copies the values into the shared mw... variables and shows the form. If no
    ''' record matches, nothing is shown. If several match, the same form is restyled and shown
    ''' again, and the last match's values remain.
    ''' </summary>
    Public Function ReadNMCEDefault()
        Dim MWObj As New MarketWatchSettings
        Dim xMW As MWClass
        Dim MWConfig As New frmWMConfig

        ' Only a record whose Name equals this exact text is applied.
        Dim DefMWName As String = "IIBX Default"

        Dim MWName As String = ""
        Dim ConstraintName As String = ""

        Dim frmMW As New frmMarketwatch
        frmMW.Tag = "MW"

        Dim HeaderRowBG_R As Byte
        Dim HeaderRowBG_G As Byte
        Dim HeaderRowBG_B As Byte
        Dim HeaderRowFG_R As Byte
        Dim HeaderRowFG_G As Byte
        Dim HeaderRowFG_B As Byte

        Dim NormalOddFG_R As Byte
        Dim NormalOddFG_G As Byte
        Dim NormalOddFG_B As Byte
        Dim NormalOddBG_R As Byte
        Dim NormalOddBG_G As Byte
        Dim NormalOddBG_B As Byte

        Dim NormalEvenFG_R As Byte
        Dim NormalEvenFG_G As Byte
        Dim NormalEvenFG_B As Byte
        Dim NormalEvenBG_R As Byte
        Dim NormalEvenBG_G As Byte
        Dim NormalEvenBG_B As Byte

        Dim SelectedRowFG_R As Byte
        Dim SelectedRowFG_G As Byte
        Dim SelectedRowFG_B As Byte
        Dim SelectedRowBG_R As Byte
        Dim SelectedRowBG_G As Byte
        Dim SelectedRowBG_B As Byte

        Dim HeadRowFGBG As String

        Dim HeadColorFG As Color
        Dim HeadColorBG As Color

        Dim NorOddColorFG As Color
        Dim NorOddColorBG As Color

        Dim NorEvenColorFG As Color
        Dim NorEvenColorBG As Color

        Dim SelColorFG As Color
        Dim SelColorBG As Color

        Dim BlnkLineBG As Color
        Dim BlnkLineFG As Boolean

        Dim TouchLineFlag As Boolean

        Dim i As Integer = 0
        Dim j As Integer = 0

        Dim fontstylelist() As String
        Dim fontstyleInt As Integer

        Call MakeMWColArr()

        Dim InitMW As Boolean

        ' InitMW is a new local that is never assigned, so it is False and this block always runs.
        If InitMW = False Then
            'Load default marketwatch
            MWObj.ReadSettings()

            Dim index As Integer

            ' The loop does not stop at the first match, so every matching record is applied in
            ' turn.
            For index = 0 To MWObj.MWDet.Count - 1

                If CType(MWObj.MWDet(index), MWClass).Name = DefMWName Then
                    xMW = CType(MWObj.MWDet.Item(index), MWClass)
                    With frmMW
                        Dim xViewMW As FarPoint.Win.Spread.SheetView = .MainGrid.Sheets(0)

                        .MarketModiFlag = True
                        .MarketWatchName = xMW.Name
                        ' Frozen columns and zoom are taken as stored, with no Val conversion.
                        xViewMW.FrozenColumnCount = (xMW.FROZENCOLS)
                        xViewMW.ZoomFactor = (xMW.ZOOMLEVEL)

                        'Code added to Set Color for Header row
                        HeadRowFGBG = xMW.HEAD_ROW_FG_BG
                        ' Same six-part layout: parts 0-2 foreground R, G, B, parts 3-5
                        ' background. The byte variables are declared once for the whole method,
                        ' so a missing part is 0 on the first match but keeps the earlier match's
                        ' value on later ones.
                        Dim HeaderRowFGBGArray() As String = xMW.HEAD_ROW_FG_BG.Split(",")
                        For i = 0 To UBound(HeaderRowFGBGArray)
                            HeadRowFGBG = HeaderRowFGBGArray(i)
                            If i = 0 Then HeaderRowFG_R = CByte(Val(HeadRowFGBG))
                            If i = 1 Then HeaderRowFG_G = CByte(Val(HeadRowFGBG))
                            If i = 2 Then HeaderRowFG_B = CByte(Val(HeadRowFGBG))
                            If i = 3 Then HeaderRowBG_R = CByte(Val(HeadRowFGBG))
                            If i = 4 Then HeaderRowBG_G = CByte(Val(HeadRowFGBG))
                            If i = 5 Then HeaderRowBG_B = CByte(Val(HeadRowFGBG))
                        Next

                        ' HeaderRowBG and HeaderRowFG are not declared in this method, so these
                        ' assignments change values held outside it.
                        HeaderRowBG = Color.FromArgb(HeaderRowBG_R, HeaderRowBG_G, HeaderRowBG_B)
                        HeaderRowFG = Color.FromArgb(HeaderRowFG_R, HeaderRowFG_G, HeaderRowFG_B)
                        'New Instrument Column Header Back color
                        xViewMW.ColumnHeader.DefaultStyle.BackColor = HeaderRowBG
                        xViewMW.ColumnHeader.DefaultStyle.ForeColor = HeaderRowFG

                        'Code added to Set Color for Odd row
                        HeadRowFGBG = xMW.NOR_ROW_FG_BG_ODD
                        Dim NormRowFGBGoddArr() As String = xMW.NOR_ROW_FG_BG_ODD.Split(",")
                        For i = 0 To UBound(NormRowFGBGoddArr)
                            HeadRowFGBG = NormRowFGBGoddArr(i)
                            If i = 0 Then NormalOddFG_R = CByte(Val(HeadRowFGBG))
                            If i = 1 Then NormalOddFG_G = CByte(Val(HeadRowFGBG))
                            If i = 2 Then NormalOddFG_B = CByte(Val(HeadRowFGBG))
                            If i = 3 Then NormalOddBG_R = CByte(Val(HeadRowFGBG))
                            If i = 4 Then NormalOddBG_G = CByte(Val(HeadRowFGBG))
                            If i = 5 Then NormalOddBG_B = CByte(Val(HeadRowFGBG))
                        Next

                        NorOddColorFG = Color.FromArgb(NormalOddFG_R, NormalOddFG_G, NormalOddFG_B)
                        NorOddColorBG = Color.FromArgb(NormalOddBG_R, NormalOddBG_G, NormalOddBG_B)
                        ' AlternatingRows(0) takes the odd-row colours and AlternatingRows(1) the
                        ' even-row colours.
                        xViewMW.AlternatingRows(0).ForeColor = NorOddColorFG
                        xViewMW.AlternatingRows(0).BackColor = NorOddColorBG

                        'Code added to Set Color for Even row
                        Dim NormRowFGBGevenArr() As String
                        HeadRowFGBG = xMW.NOR_ROW_FG_BG_EVEN.ToString()
                        NormRowFGBGevenArr = xMW.NOR_ROW_FG_BG_EVEN.Split(",")
                        For i = 0 To UBound(NormRowFGBGevenArr)
                            HeadRowFGBG = NormRowFGBGevenArr(i)
                            If i = 0 Then NormalEvenFG_R = CByte(Val(HeadRowFGBG))
                            If i = 1 Then NormalEvenFG_G = CByte(Val(HeadRowFGBG))
                            If i = 2 Then NormalEvenFG_B = CByte(Val(HeadRowFGBG))
                            If i = 3 Then NormalEvenBG_R = CByte(Val(HeadRowFGBG))
                            If i = 4 Then NormalEvenBG_G = CByte(Val(HeadRowFGBG))
                            If i = 5 Then NormalEvenBG_B = CByte(Val(HeadRowFGBG))
                        Next

                        NorEvenColorFG = Color.FromArgb(NormalEvenFG_R, NormalEvenFG_G, NormalEvenFG_B)
                        NorEvenColorBG = Color.FromArgb(NormalEvenBG_R, NormalEvenBG_G, NormalEvenBG_B)
                        xViewMW.AlternatingRows(1).ForeColor = NorEvenColorFG
                        xViewMW.AlternatingRows(1).BackColor = NorEvenColorBG

                        'Code added to Set Color for Selected row
                        Dim SelRowFGBGArr() As String
                        HeadRowFGBG = xMW.SEL_ROW_FG_BG.ToString()
                        SelRowFGBGArr = xMW.SEL_ROW_FG_BG.Split(",")
                        For i = 0 To UBound(SelRowFGBGArr)
                            HeadRowFGBG = SelRowFGBGArr(i)
                            If i = 0 Then SelectedRowFG_R = CByte(Val(HeadRowFGBG))
                            If i = 1 Then SelectedRowFG_G = CByte(Val(HeadRowFGBG))
                            If i = 2 Then SelectedRowFG_B = CByte(Val(HeadRowFGBG))
                            If i = 3 Then SelectedRowBG_R = CByte(Val(HeadRowFGBG))
                            If i = 4 Then SelectedRowBG_G = CByte(Val(HeadRowFGBG))
                            If i = 5 Then SelectedRowBG_B = CByte(Val(HeadRowFGBG))
                        Next

                        SelColorBG = Color.FromArgb(SelectedRowBG_R, SelectedRowBG_G, SelectedRowBG_B)
                        SelColorFG = Color.FromArgb(SelectedRowFG_R, SelectedRowFG_G, SelectedRowFG_B)

                        xViewMW.SelectionBackColor = SelColorBG
                        xViewMW.SelectionForeColor = SelColorFG

                        If (xMW.IS_DEFAULT = "Y") Then
                            .DefFlag = True
                        Else
                            .DefFlag = False
                        End If


                        If (xMW.BLANK_LINE_PRODUCT = "Y") Then
                            .BlankLineFlag = True
                        Else
                            .BlankLineFlag = False
                        End If


                        ' FONT is "name,style,size". The style word maps to FontStyle values: Bold
                        ' 1, Italic 2, BoldItalic 3 (Bold Or Italic), Underline 4, Strikeout 8. An
                        ' unknown word keeps the previous fontstyleInt, which starts as 0
                        ' (Regular). Example: "Sans,Bold,9.5" gives a bold 9.5-point font. Fewer
                        ' than three parts raise IndexOutOfRangeException.
                        fontstylelist = xMW.FONT.Split(",")
                        If fontstylelist(1) = "Regular" Then
                            fontstyleInt = 0
                        ElseIf fontstylelist(1) = "Bold" Then
                            fontstyleInt = 1
                        ElseIf fontstylelist(1) = "Italic" Then
                            fontstyleInt = 2
                        ElseIf fontstylelist(1) = "BoldItalic" Then
                            fontstyleInt = 3
                        ElseIf fontstylelist(1) = "Underline" Then
                            fontstyleInt = 4
                        ElseIf fontstylelist(1) = "Strikeout" Then
                            fontstyleInt = 8
                        End If
                        ' Val reads the size with a period as the decimal separator. A size of 0
                        ' or a non-number makes the Font constructor throw ArgumentException.
                        xViewMW.DefaultStyle.Font = New Font(fontstylelist(0).ToString, CSng(Val(fontstylelist(2))), _
                        CType(fontstyleInt, FontStyle), GraphicsUnit.Point)

                        ' TouchLineActFlag is only ever set to True here; any other value leaves
                        ' it as the new form has it.
                        If (xMW.SEL_SERIES = "-1") Then
                            .TouchLineActFlag = True
                        End If
                    End With

                        ' The form is placed in this MDI window at the top-left and at normal size
                        ' before it is shown.
                        frmMW.MdiParent = Me
                        PictureBox1.SendToBack()
                        frmMW.BringToFront()
                        frmMW.Dock = DockStyle.None
                        frmMW.WindowState = FormWindowState.Normal
                        frmMW.Location = New Point(0, 0)

                        frmMW.Text = "Market Watch [ " & DefMWName & " ]"

                        frmMW.StartPosition = FormStartPosition.CenterScreen

                        'Global variables for frmmarketwatch initialize
                        mwSource = DefMWName
                        ' These shared values repeat what was just applied to the grid. They are
                        ' set before Show, so they already hold this watch's settings when the
                        ' form first appears.
                        mwFrozenColumnCount = xMW.FROZENCOLS
                        mwZoomFactor = xMW.ZOOMLEVEL
                        mwHeaderRowBG = HeaderRowBG
                        mwHeaderRowFG = HeaderRowFG
                        mwNormalOddFG = NorOddColorFG
                        mwNormalOddBG = NorOddColorBG
                        mwNormalEvenFG = NorEvenColorFG
                        mwNormalEvenBG = NorEvenColorBG
                        mwSelectedRBG = SelColorBG
                        mwSelectedRFG = SelColorFG
                        ' A separate Font object from the grid's, built from the same three parts.
                        mwDefaultFont = New Font(fontstylelist(0).ToString, CSng(Val(fontstylelist(2))), _
                            CType(fontstyleInt, FontStyle), GraphicsUnit.Point)

                        ' Show runs after all styling, so the form appears already styled; with
                        ' several matching records it runs once per match.
                        frmMW.Show()

                End If
            Next
        End If

    End Function


End Class
