' Opens report windows inside this MDI main form from menu clicks, and frees designer components
' on disposal. Each click handler makes the form's default instance a child of this form, sends
' the background picture behind it, centers it, shows it and returns it to normal size.
Partial Class Start
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub ClientwisePositionToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ClientwisePositionToolStripMenuItem1.Click
        ' My.Forms gives the shared default instance, so repeated clicks reuse one window instead
        ' of opening duplicates.
        My.Forms.frmQR_ClientwisePosition_DC.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmQR_ClientwisePosition_DC.BringToFront()
        My.Forms.frmQR_ClientwisePosition_DC.Dock = DockStyle.None
        My.Forms.frmQR_ClientwisePosition_DC.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmQR_ClientwisePosition_DC.Show()
        ' This is set after Show, so a child left minimized or maximized is restored when its menu
        ' item is clicked again.
        My.Forms.frmQR_ClientwisePosition_DC.WindowState = FormWindowState.Normal
    End Sub

    Private Sub DailyMTMToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles DailyMTMToolStripMenuItem.Click
        My.Forms.frmMTM.MdiParent = Me
        PictureBox1.SendToBack()
        My.Forms.frmMTM.BringToFront()
        My.Forms.frmMTM.Dock = DockStyle.None
        My.Forms.frmMTM.StartPosition = FormStartPosition.CenterScreen
        My.Forms.frmMTM.Show()
        My.Forms.frmMTM.WindowState = FormWindowState.Normal
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose (disposing is True), not when called
        ' from finalization.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
