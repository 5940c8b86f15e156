' Handles the main MDI window's menus and toolbar for opening child windows, running the on-screen
' server clock, keeping a per-member event log and managing DC market-watch windows. Most menu
' handlers follow one pattern: attach a shared form instance to this window as an MDI child, push
' PictureBox1 to the back, center the form, show it and restore it to Normal state. Saved
' market-watch views are listed in ToolStripDropDownButtonDC. Picking one builds a new
' frmMarketwatchDC from its stored colors, font, zoom and frozen columns, copies those values into
' the shared mw* fields, and ticks the item. The "Close All" entry closes those windows and clears
' the ticks. The event log is a text file under PathStr, written by WriteToEvenLogFile and read
' back into txtEventLog by ReadFromEvenLogFile, filtered by the current MemberCd and TraderCd.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.IO.Compression
Partial Public Class Start
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The pending, approved and rejected items all reuse the single frmInstTrades_Pending instance
    ''' and differ only in FormMode ("P", "C" or "R"). Because there is one instance, choosing
    ''' another item changes the mode of the same window instead of opening a second one.
    ''' </summary>
    Private Sub InstitutionalTradesConfirmationPendingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstitutionalTradesConfirmationPendingToolStripMenuItem.Click
        ' MdiParent must be assigned before Show so the form opens inside this window. Sending
        ' PictureBox1 to the back keeps it beneath the child in the z-order.
        frmInstTrades_Pending.MdiParent = Me
        PictureBox1.SendToBack()
        frmInstTrades_Pending.BringToFront()
        frmInstTrades_Pending.Dock = DockStyle.None
        frmInstTrades_Pending.StartPosition = FormStartPosition.CenterScreen
        frmInstTrades_Pending.FormMode = "P"
        frmInstTrades_Pending.Show()
        ' WindowState is set after Show, so a shared instance left minimized or maximized earlier
        ' comes back in Normal state.
        frmInstTrades_Pending.WindowState = FormWindowState.Normal
    End Sub

    Private Sub InstitutionalTradesConfirmationApprovedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstitutionalTradesConfirmationApprovedToolStripMenuItem.Click
        frmInstTrades_Pending.MdiParent = Me
        PictureBox1.SendToBack()
        frmInstTrades_Pending.BringToFront()
        frmInstTrades_Pending.Dock = DockStyle.None
        frmInstTrades_Pending.StartPosition = FormStartPosition.CenterScreen
        ' Mode "C" is what separates this handler from the pending and rejected handlers around
        ' it.
        frmInstTrades_Pending.FormMode = "C"
        frmInstTrades_Pending.Show()
        frmInstTrades_Pending.WindowState = FormWindowState.Normal
    End Sub

    Private Sub InstitutionalTradesConfirmationRejectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstitutionalTradesConfirmationRejectedToolStripMenuItem.Click
        frmInstTrades_Pending.MdiParent = Me
        PictureBox1.SendToBack()
        frmInstTrades_Pending.BringToFront()
        frmInstTrades_Pending.Dock = DockStyle.None
        frmInstTrades_Pending.StartPosition = FormStartPosition.CenterScreen
        ' Mode "R" selects the rejected view on the same shared window.
        frmInstTrades_Pending.FormMode = "R"
        frmInstTrades_Pending.Show()
        frmInstTrades_Pending.WindowState = FormWindowState.Normal
    End Sub

    Private Sub MarginViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginViewToolStripMenuItem.Click
        frmMarginView.MdiParent = Me
        PictureBox1.SendToBack()
        frmMarginView.BringToFront()
        frmMarginView.Dock = DockStyle.None
        frmMarginView.StartPosition = FormStartPosition.CenterScreen
        frmMarginView.Show()
        frmMarginView.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Any existing child whose Name is "frmMarketWatchQuery" is closed before the query form is
    ''' shown again. Closing inside the loop works because MdiChildren returns an array of the
    ''' children rather than the live collection.
    ''' </summary>
    Private Sub MarketWatchQueryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarketWatchQueryToolStripMenuItem.Click
        Dim mdiChildForm As Form
        For Each mdiChildForm In Me.MdiChildren
            If mdiChildForm.Name = "frmMarketWatchQuery" Then mdiChildForm.Close()
        Next
        frmMarketWatchQuery_130816.MdiParent = Me
        PictureBox1.SendToBack()
        frmMarketWatchQuery_130816.BringToFront()
        frmMarketWatchQuery_130816.Dock = DockStyle.None
        frmMarketWatchQuery_130816.StartPosition = FormStartPosition.CenterScreen
        ' ActiveWinName is read after the close loop, so it takes the caption of whatever child is
        ' active at that point. If no child is active, ActiveWinName keeps its earlier value.
        If Not Me.ActiveMdiChild Is Nothing Then
            frmMarketWatchQuery_130816.ActiveWinName = Me.ActiveMdiChild.Text
        End If
        frmMarketWatchQuery_130816.Show()
        frmMarketWatchQuery_130816.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Advances the locally kept ServerDateAndTime by however long the timer waited. Any interval
    ''' other than 60000 is treated as a one-off first step. For example, if the timer runs at 23000
    ''' ms while the clock reads 10:14:37, this tick moves it to 10:15:00 and switches to a
    ''' one-minute interval, so every later tick adds exactly one minute.
    ''' </summary>
    Private Sub tmrServerTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrServerTime.Tick
        If tmrServerTime.Interval = 60000 Then
            ServerDateAndTime = ServerDateAndTime.AddMinutes(1)
        Else
            ' The interval is divided by 1000 as a Double, so a part-second remainder such as 1500
            ' ms becomes 1.5 seconds and is not lost.
            ServerDateAndTime = ServerDateAndTime.AddSeconds(tmrServerTime.Interval / 1000)
            ' Stopping and starting the timer restarts the count under the new 60000 ms interval.
            tmrServerTime.Stop()
            tmrServerTime.Interval = 60000
            tmrServerTime.Start()
        End If
        ' Only hours and minutes are displayed, so the seconds from the first partial tick never
        ' show.
        tsslTime.Text = ServerDateAndTime.ToString("HH:mm")
    End Sub

    ''' <summary>
    ''' The button's Tag holds its state. When the Tag is "Down", the panel collapses to 24 pixels
    ''' high. Any other Tag, including an unset one on the first click, expands the panel to 125
    ''' pixels and sets the Tag to "Down". The panel's width is never changed.
    ''' </summary>
    Private Sub btnDown_and_Up_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDown_and_Up.Click
        If btnDown_and_Up.Tag = "Down" Then
            btnDown_and_Up.Tag = "Up"
            btnDown_and_Up.Image = My.Resources.up_arrow1
            TableLayoutPanel1.Size = New Drawing.Size(TableLayoutPanel1.Size.Width, 24)
        Else
            btnDown_and_Up.Tag = "Down"
            btnDown_and_Up.Image = My.Resources.down_arrow1
            TableLayoutPanel1.Size = New Drawing.Size(TableLayoutPanel1.Size.Width, 125)
        End If
    End Sub

    ''' <summary>
    ''' Serieswise and Clientwise are both cleared before Show, so the shared frmCCM_New instance
    ''' opens in neither mode even if another caller set one earlier.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        frmCCM_New.MdiParent = Me
        PictureBox1.SendToBack()
        frmCCM_New.BringToFront()
        frmCCM_New.Dock = DockStyle.None
        frmCCM_New.Serieswise = False
        frmCCM_New.Clientwise = False
        frmCCM_New.StartPosition = FormStartPosition.CenterScreen
        frmCCM_New.Show()
        frmCCM_New.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Opens the shared frmCCMSubmitted instance using the same parent, z-order, center and restore
    ''' steps as the other menu handlers.
    ''' </summary>
    Private Sub SubToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubToolStripMenuItem.Click
        frmCCMSubmitted.MdiParent = Me
        PictureBox1.SendToBack()
        frmCCMSubmitted.BringToFront()
        frmCCMSubmitted.Dock = DockStyle.None
        frmCCMSubmitted.StartPosition = FormStartPosition.CenterScreen
        frmCCMSubmitted.Show()
        frmCCMSubmitted.WindowState = FormWindowState.Normal
    End Sub

    Private Sub BroadcastTestingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BroadcastTestingToolStripMenuItem.Click
        frmBroadcastTest.MdiParent = Me
        PictureBox1.SendToBack()
        frmBroadcastTest.BringToFront()
        frmBroadcastTest.Dock = DockStyle.None
        frmBroadcastTest.StartPosition = FormStartPosition.CenterScreen
        frmBroadcastTest.Show()
        frmBroadcastTest.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Like the other simple openers, clicking this item again reuses the same instance rather than
    ''' creating a new window.
    ''' </summary>
    Private Sub OrderGenratorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OrderGenratorToolStripMenuItem.Click
        frmOrdGenerator.MdiParent = Me
        PictureBox1.SendToBack()
        frmOrdGenerator.BringToFront()
        frmOrdGenerator.Dock = DockStyle.None
        frmOrdGenerator.StartPosition = FormStartPosition.CenterScreen
        frmOrdGenerator.Show()
        frmOrdGenerator.WindowState = FormWindowState.Normal
    End Sub

    Private Sub MarginUtilizationMTMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarginUtilizationMTMToolStripMenuItem.Click
        frmClientwiseMargin_MTM.MdiParent = Me
        PictureBox1.SendToBack()
        frmClientwiseMargin_MTM.BringToFront()
        frmClientwiseMargin_MTM.Dock = DockStyle.None
        frmClientwiseMargin_MTM.StartPosition = FormStartPosition.CenterScreen
        frmClientwiseMargin_MTM.Show()
        frmClientwiseMargin_MTM.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Appends one record per call to PathStr\ELFolderName\ELFileName, creating the folder first if
    ''' it is missing. Each record is MemberCd, TraderCd and the message, separated by Chr(1) and
    ''' ended by CRLF. For example, member "M1", trader "T1" and "Login" produce M1, Chr(1), T1,
    ''' Chr(1), Login, CRLF. The function returns True whenever the write completes; file-system
    ''' errors are not caught here.
    ''' </summary>
    Public Function WriteToEvenLogFile(ByVal EventLogStr As String) As Boolean
        Dim strPath As String
        strPath = PathStr & "\" & ELFolderName & "\" & ELFileName

        If Not My.Computer.FileSystem.DirectoryExists(PathStr & "\" & ELFolderName) Then
            My.Computer.FileSystem.CreateDirectory(PathStr & "\" & ELFolderName)
        End If
        ' A message that itself contains Chr(1) is split into extra fields when read back.
        ' ReadFromEvenLogFile shows only the third field, so any text after such a character would
        ' not be displayed.
        EventLogStr = MemberCd & Chr(1) & TraderCd & Chr(1) & EventLogStr & vbCrLf

        ' The True argument appends to the file, so earlier records from every member and trader
        ' stay in the same file.
        My.Computer.FileSystem.WriteAllText(strPath, EventLogStr, True)
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the event log view for the current member and trader only. Every record from
    ''' WriteToEvenLogFile is split on Chr(1), and those whose first two fields match MemberCd and
    ''' TraderCd contribute their message. If the file does not exist, txtEventLog is set to empty
    ''' text. The function always returns True.
    ''' </summary>
    Public Function ReadFromEvenLogFile() As Boolean
        Dim sb As New StringBuilder("")
        Dim sfile As String
        sfile = PathStr & "\" & ELFolderName & "\\" & ELFileName

        If My.Computer.FileSystem.FileExists(sfile) Then
            Dim Txt As String = My.Computer.FileSystem.ReadAllText(sfile)
            Dim sCurRow() As String = Txt.Split(vbCrLf)
            If sCurRow.Length > 0 Then
                Dim Row() As String
                Dim i As Integer
                For i = 0 To sCurRow.Length - 1
                    Row = sCurRow(i).Split(Chr(1))
                    ' Pieces with fewer than three fields, such as the empty piece after the final
                    ' CRLF, are skipped.
                    If Row.Length < 3 Then
                        Continue For
                    End If

                    ' Both codes are compared after Trim, so whitespace or line-break characters
                    ' left at the edges of a piece by the split do not stop a match.
                    If Row(0).Trim = MemberCd And Row(1).Trim = TraderCd Then
                        ' Inserting at position 0 reverses the file order, so the newest entry
                        ' appears first. Records A, B, C written in that order display as C, B, A.
                        sb.Insert(0, Row(2) & vbCrLf)
                    End If
                Next
            End If
        End If

        txtEventLog.Text = sb.ToString

        Return True
    End Function

    Private Sub ToolStripDropDownButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButton1.Click
    End Sub

    ''' <summary>
    ''' Closes every child whose caption starts with the 12 characters "Market Watch" and whose Tag
    ''' is "MWDC", which matches the windows created in
    ''' ToolStripDropDownButtonDC_DropDownItemClicked. It then clears the tick on the leading
    ''' drop-down items.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        'close all market watch windows
        Dim MDIChild As Form
        Dim m_Tmp As String
        Const m_strChild As String = "Market Watch"
        Const dcTmp As String = "MWDC"

        ' The item count is captured before any window is closed, and it sets the upper bound of
        ' the untick loop below.
        Dim m_CountDC As Integer = Me.ToolStripDropDownButtonDC.DropDownItems.Count

        For Each MDIChild In Me.MdiChildren
            m_Tmp = Strings.Left(MDIChild.Text, 12)
            If m_Tmp = m_strChild And MDIChild.Tag = dcTmp Then
                MDIChild.Close()
            End If
        Next

        Dim i As Integer
        ' The loop covers indexes 0 to Count-5, leaving the last four drop-down entries untouched.
        ' With 9 items, indexes 0 to 4 are cleared and 5 to 8 are left as they are.
        For i = 0 To m_CountDC - 5
            Dim m_Item As System.Windows.Forms.ToolStripMenuItem = CType(ToolStripDropDownButtonDC.DropDownItems.Item(i), ToolStripMenuItem)
            If m_Item.Checked = True Then
                m_Item.Checked = False
            End If

        Next


    End Sub

    ''' <summary>
    ''' Starts a new DC market-watch definition. The shared frmMarketwatchDC is shown first, then
    ''' its current settings are loaded into a fresh frmWMDCConfig dialog, and that dialog opens
    ''' modally as a new, unnamed view. This handler does not return until the dialog closes.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim objfrm As New frmWMDCConfig
        ' mwZoomFactor is still 0 when no saved view has set the mw* fields (or the last one had
        ' zoom 0), so the default settings are read before the window is built.
        If mwZoomFactor = 0 Then ReadNMCEDefaultDC()
        CreatMWDC()
        frmMarketwatchDC.MdiParent = Me
        PictureBox1.SendToBack()
        frmMarketwatchDC.BringToFront()
        frmMarketwatchDC.Dock = DockStyle.None
        frmMarketwatchDC.StartPosition = FormStartPosition.CenterScreen
        frmMarketwatchDC.Show()
        frmMarketwatchDC.WindowState = FormWindowState.Normal
        ' The four Fill calls run after Show and before ShowDialog, so the dialog opens already
        ' holding the window's general, series, column and color settings.
        frmMarketwatchDC.FillWMConfGeneralTab(objfrm)
        frmMarketwatchDC.FillWMConfSeriesGrid(objfrm)
        frmMarketwatchDC.FillWMConfColSel(objfrm)
        frmMarketwatchDC.FillWMConfColor(objfrm)
        frmMarketwatchDC.MarketModiFlag = False
        With objfrm
            .TabControl1.SelectedIndex = 0
            ' tmpfrmMW gives the dialog a reference to the window it is configuring. isNewMW with
            ' an empty name marks the definition as new rather than an edit.
            .tmpfrmMW = frmMarketwatchDC
            .isNewMW = True
            .ModiFlag = False
            .txtMWName.Text = ""
        End With
        objfrm.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        frmMWDCDel.StartPosition = FormStartPosition.CenterScreen
        ' ShowDialog blocks, so the WindowState assignment runs only after the delete dialog has
        ' closed.
        frmMWDCDel.ShowDialog()
        frmMWDCDel.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Chooses what a drop-down click does from the item's text and its tick state. A named saved
    ''' view that is not yet ticked opens a new window built from its stored settings. An already
    ''' ticked item brings its existing window forward. "IIBX Default" loads the default settings.
    ''' "Close All" reuses the close handler. Separators are ignored by comparing the runtime type
    ''' name.
    ''' </summary>
    Private Sub ToolStripDropDownButtonDC_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripDropDownButtonDC.DropDownItemClicked
        Dim dcMWTmp As Utility.MWDCClass
        Dim dcMWDCSettings As New Utility.MarketWatchDCSettings

        If (e.ClickedItem.GetType.ToString = "System.Windows.Forms.ToolStripSeparator") Then
            Exit Sub
        End If

        Dim objtmpFrm As frmMarketwatchDC
        Dim objfrm As frmWMDCConfig
        Dim objfrmMW As frmMarketwatchDC

        Dim strMWSource As String = e.ClickedItem.Text
        Dim MWTag As String = e.ClickedItem.Tag
        Dim objToolStripMenuItem As ToolStripMenuItem = e.ClickedItem
        Dim SelectedItemchecked As Boolean = objToolStripMenuItem.Checked

        ' MakeMWDCColArr runs on every non-separator click, before any branch, including the focus
        ' and close branches.
        Call Utility.MakeMWDCColArr()
        Dim m_L As String
        Dim lCount As Integer

        Dim NormalOddFGColor As Color
        Dim NormalOddBGColor As Color
        Dim NormalEvenFGColor As Color
        Dim NormalEvenBGColor As Color
        Dim SelectedRowFGColor As Color
        Dim SelectedRowBGColor As Color

        Dim fnt() As String
        Dim i As Integer

        If strMWSource <> "IIBX Default" And strMWSource <> "Close All" Then
            ' A non-empty text that is not ticked leads to a settings lookup by name. If
            ' GetElementByName returns Nothing, nothing is opened and the item stays unticked.
            If strMWSource <> "" And SelectedItemchecked = False Then

                dcMWTmp = dcMWDCSettings.GetElementByName(strMWSource)
                If Not dcMWTmp Is Nothing Then
                    objToolStripMenuItem.Checked = True
                    ' Each saved view gets its own new frmMarketwatchDC rather than a shared
                    ' instance. The "MWDC" Tag is what lets the close handler find it later.
                    objtmpFrm = New frmMarketwatchDC
                    objtmpFrm.Tag = "MWDC"
                    With objtmpFrm
                        .MarketModiFlag = True
                        .MarketWatchName = dcMWTmp.Name
                        .MainGrid.Sheets(0).FrozenColumnCount = dcMWTmp.FROZENCOLS
                        .MainGrid.Sheets(0).ZoomFactor = dcMWTmp.ZOOMLEVEL

                        Dim sFG_BG() As String
                        Dim sHeaderRowFG_R As Byte
                        Dim sHeaderRowFG_G As Byte
                        Dim sHeaderRowFG_B As Byte
                        Dim sHeaderRowBG_R As Byte
                        Dim sHeaderRowBG_G As Byte
                        Dim sHeaderRowBG_B As Byte
                        Dim sNormalOddRowFG_R As Byte
                        Dim sNormalOddRowFG_G As Byte
                        Dim sNormalOddRowFG_B As Byte
                        Dim sNormalOddRowBG_R As Byte
                        Dim sNormalOddRowBG_G As Byte
                        Dim sNormalOddRowBG_B As Byte
                        Dim sNormalEvenRowFG_R As Byte
                        Dim sNormalEvenRowFG_G As Byte
                        Dim sNormalEvenRowFG_B As Byte
                        Dim sNormalEvenRowBG_R As Byte
                        Dim sNormalEvenRowBG_G As Byte
                        Dim sNormalEvenRowBG_B As Byte
                        Dim sSelectedRowFG_R As Byte
                        Dim sSelectedRowFG_G As Byte
                        Dim sSelectedRowFG_B As Byte
                        Dim sSelectedRowBG_R As Byte
                        Dim sSelectedRowBG_G As Byte
                        Dim sSelectedRowBG_B As Byte

                        ' HEAD_ROW_FG_BG holds six comma-separated numbers: foreground R, G, B,
                        ' then background R, G, B. For example, "0,0,0,255,255,255" gives black
                        ' text on a white header. Missing parts leave their Byte at 0, extra parts
                        ' are ignored, and Val turns non-numeric parts into 0. A value above 255
                        ' cannot be stored in a Byte and raises an overflow error.
                        m_L = dcMWTmp.HEAD_ROW_FG_BG.ToString
                        sFG_BG = dcMWTmp.HEAD_ROW_FG_BG.Split(",")

                        For lCount = 0 To UBound(sFG_BG)
                            m_L = sFG_BG(lCount)
                            If lCount = 0 Then
                                sHeaderRowFG_R = Val(m_L)
                            End If
                            If lCount = 1 Then
                                sHeaderRowFG_G = Val(m_L)
                            End If
                            If lCount = 2 Then
                                sHeaderRowFG_B = Val(m_L)
                            End If
                            If lCount = 3 Then
                                sHeaderRowBG_R = Val(m_L)
                            End If
                            If lCount = 4 Then
                                sHeaderRowBG_G = Val(m_L)
                            End If
                            If lCount = 5 Then
                                sHeaderRowBG_B = Val(m_L)
                            End If
                        Next
                        ' The header colors are kept in Init so they can be copied into
                        ' mwHeaderRowBG and mwHeaderRowFG further down.
                        Init.HeaderRowBG = System.Drawing.Color.FromArgb(sHeaderRowBG_R, sHeaderRowBG_G, sHeaderRowBG_B)
                        Init.HeaderRowFG = System.Drawing.Color.FromArgb(sHeaderRowFG_R, sHeaderRowFG_G, sHeaderRowFG_B)
                        .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.BackColor = Init.HeaderRowBG
                        .MainGrid.Sheets(0).ColumnHeader.DefaultStyle.ForeColor = Init.HeaderRowFG


                        ' Odd-row colors use the same six-number layout and are applied to
                        ' AlternatingRows(0). Even rows below go to AlternatingRows(1).
                        m_L = dcMWTmp.NOR_ROW_FG_BG_ODD.ToString
                        sFG_BG = dcMWTmp.NOR_ROW_FG_BG_ODD.Split(",")

                        For lCount = 0 To UBound(sFG_BG)
                            m_L = sFG_BG(lCount)
                            If lCount = 0 Then
                                sNormalOddRowFG_R = Val(m_L)
                            End If
                            If lCount = 1 Then
                                sNormalOddRowFG_G = Val(m_L)
                            End If
                            If lCount = 2 Then
                                sNormalOddRowFG_B = Val(m_L)
                            End If
                            If lCount = 3 Then
                                sNormalOddRowBG_R = Val(m_L)
                            End If
                            If lCount = 4 Then
                                sNormalOddRowBG_G = Val(m_L)
                            End If
                            If lCount = 5 Then
                                sNormalOddRowBG_B = Val(m_L)
                            End If
                        Next

                        NormalOddFGColor = System.Drawing.Color.FromArgb(sNormalOddRowFG_R, sNormalOddRowFG_G, sNormalOddRowFG_B)
                        NormalOddBGColor = System.Drawing.Color.FromArgb(sNormalOddRowBG_R, sNormalOddRowBG_G, sNormalOddRowBG_B)
                        .MainGrid.Sheets(0).AlternatingRows(0).ForeColor = NormalOddFGColor
                        .MainGrid.Sheets(0).AlternatingRows(0).BackColor = NormalOddBGColor

                        m_L = dcMWTmp.NOR_ROW_FG_BG_EVEN.ToString
                        sFG_BG = dcMWTmp.NOR_ROW_FG_BG_EVEN.Split(",")

                        For lCount = 0 To UBound(sFG_BG)
                            m_L = sFG_BG(lCount)
                            If lCount = 0 Then
                                sNormalEvenRowFG_R = Val(m_L)
                            End If
                            If lCount = 1 Then
                                sNormalEvenRowFG_G = Val(m_L)
                            End If
                            If lCount = 2 Then
                                sNormalEvenRowFG_B = Val(m_L)
                            End If
                            If lCount = 3 Then
                                sNormalEvenRowBG_R = Val(m_L)
                            End If
                            If lCount = 4 Then
                                sNormalEvenRowBG_G = Val(m_L)
                            End If
                            If lCount = 5 Then
                                sNormalEvenRowBG_B = Val(m_L)
                            End If
                        Next
                        NormalEvenFGColor = System.Drawing.Color.FromArgb(sNormalEvenRowFG_R, sNormalEvenRowFG_G, sNormalEvenRowFG_B)
                        NormalEvenBGColor = System.Drawing.Color.FromArgb(sNormalEvenRowBG_R, sNormalEvenRowBG_G, sNormalEvenRowBG_B)

                        .MainGrid.Sheets(0).AlternatingRows(1).ForeColor = NormalEvenFGColor
                        .MainGrid.Sheets(0).AlternatingRows(1).BackColor = NormalEvenBGColor

                        ' Selected-row colors also use the foreground-then-background order, even
                        ' though the background color is built first below.
                        m_L = dcMWTmp.SEL_ROW_FG_BG.ToString
                        sFG_BG = dcMWTmp.SEL_ROW_FG_BG.Split(",")

                        For lCount = 0 To UBound(sFG_BG)
                            m_L = sFG_BG(lCount)
                            If lCount = 0 Then
                                sSelectedRowFG_R = Val(m_L)
                            End If
                            If lCount = 1 Then
                                sSelectedRowFG_G = Val(m_L)
                            End If
                            If lCount = 2 Then
                                sSelectedRowFG_B = Val(m_L)
                            End If
                            If lCount = 3 Then
                                sSelectedRowBG_R = Val(m_L)
                            End If
                            If lCount = 4 Then
                                sSelectedRowBG_G = Val(m_L)
                            End If
                            If lCount = 5 Then
                                sSelectedRowBG_B = Val(m_L)
                            End If
                        Next

                        SelectedRowBGColor = System.Drawing.Color.FromArgb(sSelectedRowBG_R, sSelectedRowBG_G, sSelectedRowBG_B)
                        SelectedRowFGColor = System.Drawing.Color.FromArgb(sSelectedRowFG_R, sSelectedRowFG_G, sSelectedRowFG_B)

                        .MainGrid.Sheets(0).SelectionBackColor = SelectedRowBGColor
                        .MainGrid.Sheets(0).SelectionForeColor = SelectedRowFGColor

                        ' Only an exact "Y" counts as true here and for BLANK_LINE_PRODUCT;
                        ' lowercase or any other value gives False.
                        If dcMWTmp.IS_DEFAULT = "Y" Then
                            .DefFlag = True
                        Else
                            .DefFlag = False
                        End If

                        If dcMWTmp.BLANK_LINE_PRODUCT = "Y" Then
                            .BlankLineFlag = True
                        Else
                            .BlankLineFlag = False
                        End If

                        ' FONT is read as name, style, and then size from the last comma-separated
                        ' part, so "Arial,Bold,9" gives Arial Bold at 9 points. It needs at least
                        ' two parts. An unlisted style leaves i at 0, which is FontStyle.Regular.
                        ' Any parts between the style and the last part are ignored.
                        fnt = dcMWTmp.FONT.Split(",")
                        If fnt(1) = "Regular" Then
                            i = System.Drawing.FontStyle.Regular
                        ElseIf fnt(1) = "Bold" Then
                            i = System.Drawing.FontStyle.Bold
                        ElseIf fnt(1) = "Italic" Then
                            i = System.Drawing.FontStyle.Italic
                        ElseIf fnt(1) = "BoldItalic" Then
                            i = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
                        ElseIf fnt(1) = "Underline" Then
                            i = System.Drawing.FontStyle.Underline
                        ElseIf fnt(1) = "Strikeout" Then
                            i = System.Drawing.FontStyle.Strikeout
                        End If

                        .MainGrid.Sheets(0).DefaultStyle.Font = New System.Drawing.Font _
                                       (fnt(0).ToString(), Val(fnt(fnt.Length - 1)), i, System.Drawing.GraphicsUnit.Point)

                        ' TouchLineActFlag is only ever set to True here. For any value other than
                        ' "-1", the new form keeps its own default.
                        If dcMWTmp.SEL_SERIES = "-1" Then
                            .TouchLineActFlag = True
                        End If
                    End With

                    objtmpFrm.MdiParent = Me
                    PictureBox1.SendToBack()
                    objtmpFrm.BringToFront()
                    objtmpFrm.Dock = DockStyle.None
                    objtmpFrm.WindowState = FormWindowState.Normal
                    ' The caption built below follows the "Market Watch (DC)[ name ]" pattern. The
                    ' focus branches match on the whole caption, and the close handler matches on
                    ' its first 12 characters, so changing the format affects both.
                    objtmpFrm.Location = New System.Drawing.Point(0, 0)

                    objtmpFrm.Text = "Market Watch (DC)[ " & strMWSource & " ]"
                    objtmpFrm.StartPosition = FormStartPosition.CenterScreen


                    ' The applied settings are copied into the shared mw* fields, so the most
                    ' recently opened saved view becomes the current one. This also makes
                    ' mwZoomFactor nonzero whenever ZOOMLEVEL is nonzero.
                    mwSource = strMWSource
                    mwFrozenColumnCount = dcMWTmp.FROZENCOLS
                    mwZoomFactor = dcMWTmp.ZOOMLEVEL
                    mwHeaderRowBG = Init.HeaderRowBG
                    mwHeaderRowFG = Init.HeaderRowFG
                    mwNormalOddBG = NormalOddBGColor
                    mwNormalOddFG = NormalOddFGColor
                    mwNormalEvenFG = NormalEvenFGColor
                    mwNormalEvenBG = NormalEvenBGColor

                    mwSelectedRBG = SelectedRowBGColor
                    mwSelectedRFG = SelectedRowFGColor

                    ' mwDefaultFont is a separate Font object built from the same name, style and
                    ' size as the grid's font.
                    mwDefaultFont = New System.Drawing.Font(fnt(0).ToString(), Val(fnt(fnt.Length - 1)), i, System.Drawing.GraphicsUnit.Point)

                    objtmpFrm.Show()

                End If

            ElseIf SelectedItemchecked = True Then
                ' For a ticked item, every child whose caption matches the built title exactly is
                ' moved to the top-left corner and given focus. Nothing is created here.
                Dim winName As String = "Market Watch (DC)[ " & strMWSource & " ]"

                For Each mdiChildForm As Form In Me.MdiChildren
                    If winName = mdiChildForm.Text Then
                        mdiChildForm.Location = New Point(0, 0)
                        mdiChildForm.Focus()
                    End If
                Next
            End If
        ElseIf strMWSource = "IIBX Default" Then
            ' "IIBX Default" does not use the saved-settings lookup. Ticking it calls
            ' ReadNMCEDefaultDC, and a later click only refocuses a window with the matching
            ' title.
            If SelectedItemchecked = False Then
                objToolStripMenuItem.Checked = True
                ReadNMCEDefaultDC()
            ElseIf SelectedItemchecked = True Then
                Dim winName As String = "Market Watch (DC)[ " & strMWSource & " ]"

                For Each mdiChildForm As Form In Me.MdiChildren
                    If winName = mdiChildForm.Text Then
                        mdiChildForm.Location = New Point(0, 0)
                        mdiChildForm.Focus()
                    End If
                Next
            End If
        ElseIf strMWSource = "Close All" Then
            ' "Close All" is handled by calling the close handler directly with a new, empty
            ' EventArgs.
            Call ToolStripMenuItem1_Click(sender, New System.EventArgs)
        End If

    End Sub

    ''' <summary>
    ''' The DC pending order, returned order and trade book items open their shared forms using the
    ''' same steps as the other menu handlers.
    ''' </summary>
    Private Sub DCOrderBookPendingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCOrderBookPendingToolStripMenuItem.Click
        frmPendingOrdersDC.MdiParent = Me
        PictureBox1.SendToBack()
        frmPendingOrdersDC.BringToFront()
        frmPendingOrdersDC.Dock = DockStyle.None
        frmPendingOrdersDC.StartPosition = FormStartPosition.CenterScreen
        frmPendingOrdersDC.Show()
        frmPendingOrdersDC.WindowState = FormWindowState.Normal
    End Sub
    Private Sub DCOrderBookReturnedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCOrderBookReturnedToolStripMenuItem.Click
        frmReturnedOrdersDC.MdiParent = Me
        PictureBox1.SendToBack()
        frmReturnedOrdersDC.BringToFront()
        frmReturnedOrdersDC.Dock = DockStyle.None
        frmReturnedOrdersDC.StartPosition = FormStartPosition.CenterScreen
        frmReturnedOrdersDC.Show()
        frmReturnedOrdersDC.WindowState = FormWindowState.Normal
    End Sub
    Private Sub DCTradeBookToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCTradeBookToolStripMenuItem1.Click
        frmTradeBookDC.MdiParent = Me
        PictureBox1.SendToBack()
        frmTradeBookDC.BringToFront()
        frmTradeBookDC.Dock = DockStyle.None
        frmTradeBookDC.StartPosition = FormStartPosition.CenterScreen
        frmTradeBookDC.Show()
        frmTradeBookDC.WindowState = FormWindowState.Normal
    End Sub
End Class
