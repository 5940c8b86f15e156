' Handles the main window's menu clicks: it opens saved market-watch layouts as child windows,
' arranges child windows and opens the report and utility forms inside this MDI parent. For a
' market-watch item, the handler looks up the saved settings by the item's text. It parses the
' comma-separated RGB and font strings and applies them to a new frmMarketwatch grid. It copies
' the same values into the mw-prefixed variables, then shows the form. A menu item's Checked state
' records that its layout is open, and a click on a checked item refocuses the child whose caption
' matches. Most report handlers repeat one sequence: attach the form to this parent, send
' PictureBox1 back, undock, center, show and restore to normal size.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Single handler for every entry in the market-watch drop-down, covering saved layouts, the
    ''' fixed "IIBX Default" entry and "Close All". The branch taken depends on the item's text and
    ''' on whether it was already checked.
    ''' </summary>
    Private Sub ToolStripDropDownButton1_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripDropDownButton1.DropDownItemClicked
        Dim objMW As Utility.MWClass
        Dim mwSettings As New Utility.MarketWatchSettings
        Dim mdiChildFrm As frmMarketwatch
        Dim formCaption As String
        Dim Fr_odd, Br_odd, Fr_even, Br_even, sel_ColorB, sel_ColorF As Color
        Dim tempFont() As String
        Dim font_used As Integer

        ' Separators must be filtered out here because the DirectCast below to ToolStripMenuItem
        ' would throw InvalidCastException for a ToolStripSeparator.
        If e.ClickedItem.GetType().ToString = "System.Windows.Forms.ToolStripSeparator" Then
            Exit Sub
        End If
        Dim itemText As String = e.ClickedItem.Text
        Dim IsChecked As ToolStripMenuItem = DirectCast(e.ClickedItem, ToolStripMenuItem)
        ' The Checked value is read before anything changes it, so True here means the layout was
        ' already open when the user clicked.
        Dim bIschecked As Boolean = IsChecked.Checked
        ' Runs on every non-separator click before branching, including "Close All".
        MakeMWColArr()
        ' Any text other than the two fixed entries is treated as the name of a saved layout.
        If itemText <> "IIBX Default" And itemText <> "Close All" Then
            ' Empty text or an already-checked item skips creation. A checked item falls through
            ' to the refocus branch below.
            If itemText <> "" And bIschecked = False Then
                ' When no saved layout has this name, objMW is Nothing and nothing happens. The
                ' item then stays unchecked.
                objMW = mwSettings.GetElementByName(itemText)
                If (objMW IsNot Nothing) Then
                    ' The item is checked before the window is built, so a second click on it
                    ' takes the refocus path instead of opening a duplicate window.
                    IsChecked.Checked = True
                    mdiChildFrm = New frmMarketwatch
                    mdiChildFrm.Tag = "MW"
                    With mdiChildFrm
                        .MarketModiFlag = True
                        .MarketWatchName = objMW.Name
                        .MainGrid.Sheets(0).FrozenColumnCount = objMW.FROZENCOLS
                        .MainGrid.Sheets(0).ZoomFactor = objMW.ZOOMLEVEL

                        Dim temp As String
                        temp = objMW.HEAD_ROW_FG_BG.ToString
                        ' HEAD_ROW_FG_BG holds up to six numbers: foreground R,G,B and then
                        ' background R,G,B. For example, "255,255,255,0,0,128" gives white text on
                        ' a navy header. Missing positions stay 0 and items past the sixth are
                        ' ignored. Val reads the leading number, so non-numeric text gives 0, and
                        ' a value above 255 overflows the Byte conversion.
                        Dim arr() As String = objMW.HEAD_ROW_FG_BG.Split(",")
                        Dim hfr, hfg, hfb, hbr, hbg, hbb As Byte
                        For i As Integer = 0 To UBound(arr)
                            temp = arr(i)
                            If i = 0 Then hfr = Val(temp)
                            If i = 1 Then hfg = Val(temp)
                            If i = 2 Then hfb = Val(temp)

                            If i = 3 Then hbr = Val(temp)
                            If i = 4 Then hbg = Val(temp)
                            If i = 5 Then hbb = Val(temp)

                        Next i

                        ' HeaderRowBG and HeaderRowFG are not declared in this method, so they
                        ' persist beyond it. They are copied into mwHeaderRowBG and mwHeaderRowFG
                        ' further down.
                        HeaderRowBG = Color.FromArgb(hbr, hbg, hbb)
                        HeaderRowFG = Color.FromArgb(hfr, hfg, hfb)

                        .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.BackColor = HeaderRowBG
                        .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.ForeColor = HeaderRowFG

                        ' Same six-number layout as the header string, here for the odd-row style,
                        ' which goes into alternating-row index 0.
                        temp = objMW.NOR_ROW_FG_BG_ODD.ToString
                        Dim arr1() As String = objMW.NOR_ROW_FG_BG_ODD.Split(",")
                        Dim fr, fg, fb, br, bg, bb As Byte

                        For i As Integer = 0 To UBound(arr1)
                            temp = arr1(i)
                            If i = 0 Then fr = Val(temp)
                            If i = 1 Then fg = Val(temp)
                            If i = 2 Then fb = Val(temp)

                            If i = 3 Then br = Val(temp)
                            If i = 4 Then bg = Val(temp)
                            If i = 5 Then bb = Val(temp)

                        Next i

                        Fr_odd = Color.FromArgb(fr, fg, fb)
                        Br_odd = Color.FromArgb(br, bg, bb)
                        .MainGrid.Sheets(0).AlternatingRows(0).ForeColor = Fr_odd
                        .MainGrid.Sheets(0).AlternatingRows(0).BackColor = Br_odd

                        ' Even-row colours use the same six-number layout and go into
                        ' alternating-row index 1.
                        temp = objMW.NOR_ROW_FG_BG_EVEN.ToString
                        Dim arr2() As String = objMW.NOR_ROW_FG_BG_EVEN.Split(",")
                        Dim fr_e, fg_e, fb_e, br_e, bg_e, bb_e As Byte

                        For i As Integer = 0 To UBound(arr2)
                            temp = arr2(i)
                            If i = 0 Then fr_e = Val(temp)
                            If i = 1 Then fg_e = Val(temp)
                            If i = 2 Then fb_e = Val(temp)

                            If i = 3 Then br_e = Val(temp)
                            If i = 4 Then bg_e = Val(temp)
                            If i = 5 Then bb_e = Val(temp)

                        Next i

                        Fr_even = Color.FromArgb(fr_e, fg_e, fb_e)
                        Br_even = Color.FromArgb(br_e, bg_e, bb_e)
                        .MainGrid.Sheets(0).AlternatingRows(1).ForeColor = Fr_even
                        .MainGrid.Sheets(0).AlternatingRows(1).BackColor = Br_even

                        ' Selection colours use the same layout. Positions 0-2 become the
                        ' selection text colour and positions 3-5 become the selection background.
                        temp = objMW.SEL_ROW_FG_BG.ToString
                        Dim arr3() As String = objMW.SEL_ROW_FG_BG.Split(",")
                        Dim fr_s, fg_s, fb_s, br_s, bg_s, bb_s As Byte

                        For i As Integer = 0 To UBound(arr3)
                            temp = arr3(i)
                            If i = 0 Then fr_s = Val(temp)
                            If i = 1 Then fg_s = Val(temp)
                            If i = 2 Then fb_s = Val(temp)

                            If i = 3 Then br_s = Val(temp)
                            If i = 4 Then bg_s = Val(temp)
                            If i = 5 Then bb_s = Val(temp)

                        Next i
                        sel_ColorB = Color.FromArgb(br_s, bg_s, bb_s)
                        sel_ColorF = Color.FromArgb(fr_s, fg_s, fb_s)

                        .MainGrid.Sheets(0).SelectionBackColor = sel_ColorB
                        .MainGrid.Sheets(0).SelectionForeColor = sel_ColorF

                        ' Only an exact uppercase "Y" sets the flag. Any other value, including
                        ' "y" or an empty string, clears it.
                        If (objMW.IS_DEFAULT = "Y") Then
                            .DefFlag = True
                        Else
                            .DefFlag = False
                        End If

                        ' Same exact "Y" test as DefFlag above.
                        If (objMW.BLANK_LINE_PRODUCT = "Y") Then
                            .BlankLineFlag = True
                        Else
                            .BlankLineFlag = False
                        End If

                        ' FONT is read as name,style,...,size. Item 0 is the family, item 1 the
                        ' style word and the last item the point size. For example,
                        ' "Arial,Bold,10" gives 10-point bold Arial. With only two items, the size
                        ' would come from the style word and Val would return 0.
                        tempFont = objMW.FONT.Split(",")
                        ' The numbers match the FontStyle flags: Regular 0, Bold 1, Italic 2,
                        ' Underline 4, Strikeout 8. The value 3 is Bold combined with Italic. An
                        ' unrecognised style word leaves font_used at its initial 0, which is
                        ' Regular.
                        If tempFont(1) = "Regular" Then
                            font_used = 0
                        ElseIf tempFont(1) = "Bold" Then
                            font_used = 1
                        ElseIf tempFont(1) = "Italic" Then
                            font_used = 2
                        ElseIf tempFont(1) = "BoldItalic" Then
                            font_used = 3
                        ElseIf tempFont(1) = "Underline" Then
                            font_used = 4
                        ElseIf tempFont(1) = "Strikeout" Then
                            font_used = 8
                        End If
                        .MainGrid.Sheets(0).DefaultStyle.Font = New System.Drawing.Font(tempFont(0).ToString(), Val(tempFont(tempFont.Length - 1)), CType(font_used, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point)

                        ' Only the exact string "-1" sets TouchLineActFlag. Otherwise the flag
                        ' keeps whatever value the new form starts with.
                        If objMW.SEL_SERIES = "-1" Then
                            .TouchLineActFlag = True
                        End If
                    End With

                    ' The form is attached to this parent only after the grid is fully configured.
                    ' PictureBox1 is sent back so the new child is not drawn underneath it.
                    mdiChildFrm.MdiParent = Me
                    PictureBox1.SendToBack()

                    mdiChildFrm.BringToFront()
                    mdiChildFrm.Dock = DockStyle.None
                    mdiChildFrm.WindowState = FormWindowState.Normal
                    mdiChildFrm.Location = New Point(0, 0)
                    ' The refocus branches rebuild this exact caption to find the window again.
                    ' Changing the format here means changing them too.
                    mdiChildFrm.Text = "Market Watch [ " + itemText + " ]"
                    mdiChildFrm.StartPosition = FormStartPosition.CenterScreen
                    ' These variables hold the settings of the most recently opened layout. Each
                    ' new layout overwrites them.
                    mwSource = itemText
                    mwFrozenColumnCount = objMW.FROZENCOLS
                    mwZoomFactor = objMW.ZOOMLEVEL

                    mwHeaderRowBG = HeaderRowBG
                    mwHeaderRowFG = HeaderRowFG
                    mwNormalOddBG = Br_odd
                    mwNormalOddFG = Fr_odd
                    mwNormalEvenFG = Fr_even
                    mwNormalEvenBG = Br_even
                    mwSelectedRBG = sel_ColorB
                    mwSelectedRFG = sel_ColorF

                    ' A separate Font object is built from the same spec, so mwDefaultFont is not
                    ' the same object as the grid's font.
                    mwDefaultFont = New System.Drawing.Font(tempFont(0).ToString(), Val(tempFont(tempFont.Length - 1)), CType(font_used, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point)

                    mdiChildFrm.Show()
                End If

            ElseIf (bIschecked = True) Then
                ''FOR CHILD FORM'MARKET WATCH'
                formCaption = "Market Watch [ " + itemText + " ]"
                ' Children are matched by caption text. Every child with a matching caption is
                ' moved to the top-left corner and given focus.
                For Each mfrm As Form In Me.MdiChildren()
                    If (formCaption = mfrm.Text) Then
                        mfrm.Location = New Point(0, 0)
                        mfrm.Focus()
                    End If
                Next
            End If
        ElseIf itemText = "IIBX Default" Then
            ' On first use, building the default layout is handed to ReadNMCEDefault. The refocus
            ' branch below finds it only if its caption is "Market Watch [ IIBX Default ]".
            If bIschecked = False Then
                IsChecked.Checked = True
                ReadNMCEDefault()
            ElseIf (bIschecked = True) Then
                ''FOR CHILD FORM'MARKET WATCH'
                formCaption = "Market Watch [ " + itemText + " ]"
                ' Same caption-based refocus as the saved-layout branch above.
                For Each mfrm As Form In Me.MdiChildren()
                    If (formCaption = mfrm.Text) Then
                        mfrm.Location = New Point(0, 0)
                        mfrm.Focus()
                    End If
                Next
            End If

        ElseIf itemText = "Close All" Then

            ' Reuses the Close All menu handler, passing a fresh empty EventArgs. This item's own
            ' Checked state is left unchanged.
            CloseAllToolStripMenuItem_Click(sender, New System.EventArgs())

        End If

    End Sub

    ''' <summary>
    ''' LayoutMdi rearranges the child windows currently open in this parent. Cascade, tile vertical
    ''' and tile horizontal differ only in the MdiLayout value passed.
    ''' </summary>
    Private Sub CascadeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.Cascade)

    End Sub

    Private Sub TileVerticalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileVertical)

    End Sub

    Private Sub TileHorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)

    End Sub

    ''' <summary>
    ''' Same open sequence as the report forms below, except that the print button is left as it is.
    ''' </summary>
    Private Sub AssetViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssetViewToolStripMenuItem.Click
        frmAssetView.MdiParent = Me
        PictureBox1.SendToBack()
        frmAssetView.BringToFront()

        frmAssetView.Dock = DockStyle.None

        frmAssetView.StartPosition = FormStartPosition.CenterScreen
        frmAssetView.Show()
        ' WindowState is set after Show, so a form that was minimized or maximized earlier comes
        ' back at normal size.
        frmAssetView.WindowState = FormWindowState.Normal

    End Sub

    Private Sub MnuErrClientwisePosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Trader groups open only in a login or query session, and only when the configured trade id
    ''' equals the trading member id. The test-server pair is compared on the test server and the
    ''' default pair otherwise.
    ''' </summary>
    Private Sub TraderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraderToolStripMenuItem.Click
        If CurrSess = Enm_CurrentSession.LOGIN_SESSION Or CurrSess = Enm_CurrentSession.QUERY_SESSION Then
            ' IIf evaluates both arguments and returns Object, which converts to String on
            ' assignment.
            Dim svr As String = IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trade_Id, Def_Trade_Id)
            Dim mem As String = IIf(ServerType = eCurrEvnt.TEST_SERVER, TDef_Trad_Mem_Id, Def_Trad_Mem_Id)
            If svr = mem Then
                ' ShowDialog blocks this handler until the trader-group dialog closes.
                frmTraderGroup.ShowDialog()
            Else
                MsgBox("You are not authorised to use.", MsgBoxStyle.Information)
            End If
        Else
            MsgBox("Allowed in LOGIN OR QUERY session only !", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Each report handler below repeats the same steps on its own form. Each one makes the print
    ''' button visible before showing the form.
    ''' </summary>
    Private Sub MnuRepSubErrorRect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepSubErrorRect.Click
        frmSubEREntry.MdiParent = Me
        PictureBox1.SendToBack()
        frmSubEREntry.BringToFront()
        frmSubEREntry.Dock = DockStyle.None
        frmSubEREntry.BtnPrint.Visible = True
        frmSubEREntry.StartPosition = FormStartPosition.CenterScreen
        frmSubEREntry.Show()
        frmSubEREntry.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Unlike the other report handlers, this one does not touch the print button, so the form
    ''' keeps its own setting.
    ''' </summary>
    Private Sub MnuRepMarginColreporting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepMarginColreporting.Click
        frmMarginCollRep.MdiParent = Me
        PictureBox1.SendToBack()
        frmMarginCollRep.BringToFront()
        frmMarginCollRep.Dock = DockStyle.None
        frmMarginCollRep.StartPosition = FormStartPosition.CenterScreen
        frmMarginCollRep.Show()
        frmMarginCollRep.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Same open sequence as the other report forms, with printing enabled.
    ''' </summary>
    Private Sub MnuRepCollStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRepCollStatus.Click
        frmCollStatus.MdiParent = Me
        PictureBox1.SendToBack()
        frmCollStatus.BringToFront()
        frmCollStatus.Dock = DockStyle.None
        frmCollStatus.BtnPrint.Visible = True
        frmCollStatus.StartPosition = FormStartPosition.CenterScreen
        frmCollStatus.Show()
        frmCollStatus.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Clientwise position report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepClientwisePositionToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepClientwisePositionToolStrip.Click
        frmQR_ClientwisePosition.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_ClientwisePosition.BringToFront()
        frmQR_ClientwisePosition.Dock = DockStyle.None
        frmQR_ClientwisePosition.BtnPrint.Visible = True
        frmQR_ClientwisePosition.StartPosition = FormStartPosition.CenterScreen
        frmQR_ClientwisePosition.Show()
        frmQR_ClientwisePosition.WindowState = FormWindowState.Normal
    End Sub

    Private Sub RepClientwiseMarginToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmQR_ClientwiseMargin.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_ClientwiseMargin.BringToFront()
        frmQR_ClientwiseMargin.Dock = DockStyle.None
        frmQR_ClientwiseMargin.BtnPrint.Visible = True
        frmQR_ClientwiseMargin.StartPosition = FormStartPosition.CenterScreen
        frmQR_ClientwiseMargin.Show()
        frmQR_ClientwiseMargin.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Member orders report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepMemberOrderToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepMemberOrderToolStrip.Click
        frmQR_MemberOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_MemberOrders.BringToFront()
        frmQR_MemberOrders.Dock = DockStyle.None
        frmQR_MemberOrders.BtnPrint.Visible = True
        frmQR_MemberOrders.StartPosition = FormStartPosition.CenterScreen
        frmQR_MemberOrders.Show()
        frmQR_MemberOrders.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Trades report for TM, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepTMTradesToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepTMTradesToolStrip.Click
        frmQR_TMTrades.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_TMTrades.BringToFront()
        frmQR_TMTrades.Dock = DockStyle.None
        frmQR_TMTrades.BtnPrint.Visible = True
        frmQR_TMTrades.StartPosition = FormStartPosition.CenterScreen
        frmQR_TMTrades.Show()
        frmQR_TMTrades.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Member trades report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepMemberTradesToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepMemberTradesToolStrip.Click
        frmQR_MemberTrades.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_MemberTrades.BringToFront()
        frmQR_MemberTrades.Dock = DockStyle.None
        frmQR_MemberTrades.BtnPrint.Visible = True
        frmQR_MemberTrades.StartPosition = FormStartPosition.CenterScreen
        frmQR_MemberTrades.Show()
        frmQR_MemberTrades.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Group trades report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepGroupTradesToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepGroupTradesToolStrip.Click
        frmQR_GroupTrades.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_GroupTrades.BringToFront()
        frmQR_GroupTrades.Dock = DockStyle.None
        frmQR_GroupTrades.BtnPrint.Visible = True
        frmQR_GroupTrades.StartPosition = FormStartPosition.CenterScreen
        frmQR_GroupTrades.Show()
        frmQR_GroupTrades.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Product master listing, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub MnuProdMasterToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuProdMasterToolStrip.Click
        frmQR_ProductMaster.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_ProductMaster.BringToFront()
        frmQR_ProductMaster.Dock = DockStyle.None
        frmQR_ProductMaster.BtnPrint.Visible = True
        frmQR_ProductMaster.StartPosition = FormStartPosition.CenterScreen
        frmQR_ProductMaster.Show()
        frmQR_ProductMaster.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Series master listing, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepSeriesMasterToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepSeriesMasterToolStrip.Click
        frmQR_SeriesMaster.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_SeriesMaster.BringToFront()
        frmQR_SeriesMaster.Dock = DockStyle.None
        frmQR_SeriesMaster.BtnPrint.Visible = True
        frmQR_SeriesMaster.StartPosition = FormStartPosition.CenterScreen
        frmQR_SeriesMaster.Show()
        frmQR_SeriesMaster.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Instrument master listing, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepInstMasterToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepInstMasterToolStrip.Click
        frmQR_InstMaster.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_InstMaster.BringToFront()
        frmQR_InstMaster.Dock = DockStyle.None
        frmQR_InstMaster.BtnPrint.Visible = True
        frmQR_InstMaster.StartPosition = FormStartPosition.CenterScreen
        frmQR_InstMaster.Show()
        frmQR_InstMaster.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Market summary report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepMarketSummaryToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepMarketSummaryToolStrip.Click
        frmQR_MarketSummary.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_MarketSummary.BringToFront()
        frmQR_MarketSummary.Dock = DockStyle.None
        frmQR_MarketSummary.BtnPrint.Visible = True
        frmQR_MarketSummary.StartPosition = FormStartPosition.CenterScreen
        frmQR_MarketSummary.Show()
        frmQR_MarketSummary.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Pending session report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepPendSessionTMToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepPendSessionTMToolStrip.Click
        frmQR_PendingSession.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_PendingSession.BringToFront()
        frmQR_PendingSession.Dock = DockStyle.None
        frmQR_PendingSession.BtnPrint.Visible = True
        frmQR_PendingSession.StartPosition = FormStartPosition.CenterScreen
        frmQR_PendingSession.Show()
        frmQR_PendingSession.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Exchange calendar report, using the shared open sequence with printing enabled.
    ''' </summary>
    Private Sub RepExchangeCalToolStrip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepExchangeCalToolStrip.Click
        frmQR_ExchCalendar.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_ExchCalendar.BringToFront()
        frmQR_ExchCalendar.Dock = DockStyle.None
        frmQR_ExchCalendar.BtnPrint.Visible = True
        frmQR_ExchCalendar.StartPosition = FormStartPosition.CenterScreen
        frmQR_ExchCalendar.Show()
        frmQR_ExchCalendar.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' The alert settings open modally and are not attached to this parent. The WindowState line
    ''' runs only after the dialog closes, so it affects the next time the form is shown.
    ''' </summary>
    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        frmAlert.ShowDialog()
        frmAlert.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Exchange messages open like the reports but with the print button hidden.
    ''' </summary>
    Private Sub ExchangeMessagesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeMessagesToolStripMenuItem.Click
        frmNewsHeadLines.MdiParent = Me
        PictureBox1.SendToBack()
        frmNewsHeadLines.BringToFront()
        frmNewsHeadLines.Dock = DockStyle.None
        frmNewsHeadLines.BtnPrint.Visible = False
        frmNewsHeadLines.StartPosition = FormStartPosition.CenterScreen
        frmNewsHeadLines.Show()
        frmNewsHeadLines.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Both Serieswise and Clientwise are cleared before showing, so this menu always opens the
    ''' form with neither flag set, whatever an earlier opener left. Printing is hidden here.
    ''' </summary>
    Private Sub PrepareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrepareToolStripMenuItem.Click
        frmErrTradeBook.MdiParent = Me
        PictureBox1.SendToBack()
        frmErrTradeBook.BringToFront()
        frmErrTradeBook.Dock = DockStyle.None
        frmErrTradeBook.Serieswise = False
        frmErrTradeBook.Clientwise = False
        frmErrTradeBook.BtnPrint.Visible = False
        frmErrTradeBook.StartPosition = FormStartPosition.CenterScreen
        frmErrTradeBook.Show()
        frmErrTradeBook.WindowState = FormWindowState.Normal
    End Sub

End Class
