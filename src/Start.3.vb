' Hosts the application's MDI main window. Most menu handlers here open a single report or status
' form as a centered child window. The UMS arrival handler copies each incoming byte message into
' two separate queues. The Touchline handler either focuses the existing default market watch
' window or calls ReadIsDefaultTrue and then ticks the matching entry in the market watch
' drop-down. The lock item shows the workstation lock form as a modal dialog.
Partial Public Class Start
    Inherits System.Windows.Forms.Form

#Region "Menu Events..."

    ''' <summary>
    ''' Every menu handler in this region follows the same steps. It sets MdiParent before Show, so
    ''' the form opens inside this window and not as a separate top-level window. It sets Dock to
    ''' None so the child is not stretched over the client area. It sets WindowState to Normal after
    ''' Show, so a child left minimized or maximized from an earlier use comes back at its normal
    ''' size.
    ''' </summary>
    Private Sub ClientwiseMarginToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmQR_ClientwiseMargin.MdiParent = Me
        ' The picture box is sent behind the other controls so that it does not hide the child
        ' form being shown.
        PictureBox1.SendToBack()
        frmQR_ClientwiseMargin.BringToFront()
        frmQR_ClientwiseMargin.Dock = DockStyle.None
        frmQR_ClientwiseMargin.StartPosition = FormStartPosition.CenterScreen
        frmQR_ClientwiseMargin.Show()
        frmQR_ClientwiseMargin.WindowState = FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' Same open sequence as the other menu handlers: the form becomes a child of this window, is
    ''' centered, is shown, and is restored to normal size.
    ''' </summary>
    Private Sub MembersOrdersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MembersOrdersToolStripMenuItem.Click
        frmQR_MemberOrders.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_MemberOrders.BringToFront()
        frmQR_MemberOrders.Dock = DockStyle.None
        frmQR_MemberOrders.StartPosition = FormStartPosition.CenterScreen
        frmQR_MemberOrders.Show()
        frmQR_MemberOrders.WindowState = FormWindowState.Normal
    End Sub
    Private Sub TMsTradesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TMsTradesToolStripMenuItem.Click
        frmQR_TMTrades.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_TMTrades.BringToFront()
        frmQR_TMTrades.Dock = DockStyle.None
        frmQR_TMTrades.StartPosition = FormStartPosition.CenterScreen
        frmQR_TMTrades.Show()
        frmQR_TMTrades.WindowState = FormWindowState.Normal
    End Sub
    Private Sub MembersTradesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MembersTradesToolStripMenuItem.Click
        frmQR_MemberTrades.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_MemberTrades.BringToFront()
        frmQR_MemberTrades.Dock = DockStyle.None
        frmQR_MemberTrades.StartPosition = FormStartPosition.CenterScreen
        frmQR_MemberTrades.Show()
        frmQR_MemberTrades.WindowState = FormWindowState.Normal
    End Sub
    Private Sub GroupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupToolStripMenuItem.Click
        frmQR_GroupTrades.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_GroupTrades.BringToFront()
        frmQR_GroupTrades.Dock = DockStyle.None
        frmQR_GroupTrades.StartPosition = FormStartPosition.CenterScreen
        frmQR_GroupTrades.Show()
        frmQR_GroupTrades.WindowState = FormWindowState.Normal
    End Sub
    Private Sub ProductMasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductMasterToolStripMenuItem.Click
        frmQR_ProductMaster.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_ProductMaster.BringToFront()
        frmQR_ProductMaster.Dock = DockStyle.None
        frmQR_ProductMaster.StartPosition = FormStartPosition.CenterScreen
        frmQR_ProductMaster.Show()
        frmQR_ProductMaster.WindowState = FormWindowState.Normal
    End Sub
    Private Sub SeriesMasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeriesMasterToolStripMenuItem.Click
        frmQR_SeriesMaster.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_SeriesMaster.BringToFront()
        frmQR_SeriesMaster.Dock = DockStyle.None
        frmQR_SeriesMaster.StartPosition = FormStartPosition.CenterScreen
        frmQR_SeriesMaster.Show()
        frmQR_SeriesMaster.WindowState = FormWindowState.Normal
    End Sub
    Private Sub InstMasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstMasterToolStripMenuItem.Click
        frmQR_InstMaster.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_InstMaster.BringToFront()
        frmQR_InstMaster.Dock = DockStyle.None
        frmQR_InstMaster.StartPosition = FormStartPosition.CenterScreen
        frmQR_InstMaster.Show()
        frmQR_InstMaster.WindowState = FormWindowState.Normal
    End Sub
    Private Sub MarketSummaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarketSummaryToolStripMenuItem.Click
        frmQR_MarketSummary.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_MarketSummary.BringToFront()
        frmQR_MarketSummary.Dock = DockStyle.None
        frmQR_MarketSummary.StartPosition = FormStartPosition.CenterScreen
        frmQR_MarketSummary.Show()
        frmQR_MarketSummary.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Opens the pending session form by the same steps as the other report items.
    ''' </summary>
    Private Sub PendingSessionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PendingSessionToolStripMenuItem.Click
        frmQR_PendingSession.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_PendingSession.BringToFront()
        frmQR_PendingSession.Dock = DockStyle.None
        frmQR_PendingSession.StartPosition = FormStartPosition.CenterScreen
        frmQR_PendingSession.Show()
        frmQR_PendingSession.WindowState = FormWindowState.Normal
    End Sub
    Private Sub ExchangeCalendarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeCalendarToolStripMenuItem.Click
        frmQR_ExchCalendar.MdiParent = Me
        PictureBox1.SendToBack()
        frmQR_ExchCalendar.BringToFront()
        frmQR_ExchCalendar.Dock = DockStyle.None
        frmQR_ExchCalendar.StartPosition = FormStartPosition.CenterScreen
        frmQR_ExchCalendar.Show()
        frmQR_ExchCalendar.WindowState = FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' The collateral item uses the same steps, with the collateral status form as the child.
    ''' </summary>
    Private Sub CollateralToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollateralToolStripMenuItem.Click
        frmCollStatus.MdiParent = Me
        PictureBox1.SendToBack()
        frmCollStatus.BringToFront()
        frmCollStatus.Dock = DockStyle.None
        frmCollStatus.StartPosition = FormStartPosition.CenterScreen
        frmCollStatus.Show()
        frmCollStatus.WindowState = FormWindowState.Normal
    End Sub
#End Region

#Region "Fill Message"
    ''' <summary>
    ''' Raised by UMSRouteObj when a message is ready. UMSType is not read here, so every message
    ''' type is queued the same way.
    ''' </summary>
    Private Sub UMSRouteObj_UMSArrived(ByVal UMSType As Integer) Handles UMSRouteObj.UMSArrived
        Dim UMSConnArray() As Byte
        Dim StmpArray As String = ""

        ' Fetch supplies the raw message bytes. GetLength(0) below is their count, so a 40-byte
        ' message appends 40 bytes to each queue.
        UMSConnArray = UMSRouteObj.Fetch


        ' The same bytes go into both queues, so each queue's reader gets its own full copy of
        ' every message.
        PostUMSFetchArr.CQ_Append(UMSConnArray, UMSConnArray.GetLength(0))
        PostUMSFetchArr1.CQ_Append(UMSConnArray, UMSConnArray.GetLength(0))


    End Sub

#End Region

#Region " ------------------------ Market Watch Events ----------------------- *|*|*Danger Zone*|*|* "

    'Touchline Menu Click opens MarketWatch defualt marketwatch
    Private Sub TouchlineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TouchlineToolStripMenuItem.Click

        Dim MwWatchdefaultObj As Utility.MarketWatchSettings
        Dim MwWatchdefaultCls As Utility.MWClass

        MwWatchdefaultObj = New Utility.MarketWatchSettings
        MwWatchdefaultCls = MwWatchdefaultObj.GetDefElement()

        Dim Message_Param As String

        ' The title is built in the same form as a market watch window caption. For example, a
        ' default named "Main" gives "Market Watch [ Main ]", and an open child is matched only on
        ' that exact text.
        Message_Param = "Market Watch" & " [ " & Trim(MwWatchdefaultCls.Name) & " ]"

        Dim i As Integer

        ' If a child window with that caption is already open, it only receives focus, and the
        ' method returns before ReadIsDefaultTrue runs, so no second copy is opened.
        For Each objForm As Form In Me.MdiChildren

            If Message_Param = objForm.Text Then
                objForm.Focus()
                Exit Sub
            End If

        Next
        ReadIsDefaultTrue()

        ' The bare trimmed name is reused here, because the drop-down items show the name without
        ' the "Market Watch [ ]" wrapper.
        Message_Param = Trim(MwWatchdefaultCls.Name)


        ' The upper bound of Count - 5 leaves the last four drop-down items out of the search.
        ' With 7 items, only indices 0 to 2 are compared.
        For i = 0 To Me.ToolStripDropDownButton1.DropDownItems.Count - 5

            Dim tsmi As ToolStripMenuItem = Me.ToolStripDropDownButton1.DropDownItems.Item(i)
            If Message_Param = tsmi.Text Then
                ' Only the first matching item is checked. Other items keep whatever checked state
                ' they already have.
                tsmi.Checked = True
                Exit For
            End If
        Next
    End Sub

#End Region

#Region " ---- LockWS---"
    Private Sub LockWorkstatipnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockWorkstatipnToolStripMenuItem.Click
        frmLockWS.StartPosition = FormStartPosition.CenterScreen
        ' ShowDialog is modal, so this handler does not return, and the rest of the main window
        ' cannot be used, until the lock form closes.
        frmLockWS.ShowDialog()


    End Sub


#End Region

End Class
