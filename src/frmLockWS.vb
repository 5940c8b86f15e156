''' <summary>
''' Access > Lock Workstation. Shown modally over the main window, it stays until the password of
''' the trader who logged on (Init.PWStr, kept by the logon and by Change Password) is typed again.
''' The title-bar close and Alt+F4 are refused while it is locked.
''' </summary>
Public Class frmLockWS
    Private UnlockFlag As Boolean = False

    Private Sub btnUnlock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnlock.Click
        If txtPassword.Text.Trim = Trim(Init.PWStr) Then
            UnlockFlag = True
            Me.Close()
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Wrong Password, Try Again !")
            txtPassword.Focus()
            txtPassword.SelectAll()
        End If
    End Sub

    Private Sub frmLockWS_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not UnlockFlag And e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub

    Private Sub frmLockWS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetColor()
    End Sub

    ''' <summary>
    ''' The menu shows the same instance each time, so every showing starts locked and blank.
    ''' </summary>
    Private Sub frmLockWS_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            UnlockFlag = False
            lblLocked.Text = "Workstation Locked by Trader " & Init.TraderCd
            txtPassword.Text = ""
            lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
            lblReplyText.ForeColor = Color.Blue
            lblReplyText.Text = ""
            txtPassword.Focus()
        End If
    End Sub

    Public Function SetColor() As Boolean
        lblLocked.ForeColor = clsCustColor.Para_Label_ForeColor
        lblLocked.BackColor = clsCustColor.Para_Label_BackColor
        PasswordLabel.ForeColor = clsCustColor.Para_Label_ForeColor
        PasswordLabel.BackColor = clsCustColor.Para_Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        btnUnlock.ForeColor = clsCustColor.Reg_Button_ForeColor
        btnUnlock.BackColor = clsCustColor.Reg_Button_BackColor

        txtPassword.ForeColor = clsCustColor.Text_ForeColor
        txtPassword.BackColor = clsCustColor.Text_BackColor

        Return True
    End Function

End Class
