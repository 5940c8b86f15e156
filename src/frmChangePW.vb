' Lets the user change a password: OK_Click checks that all three fields are filled and the two
' new entries match, packs the trimmed old and new passwords into a request packet, dispatches it,
' then keeps the message loop running until the form's Tag holds a reply byte array.
' WaitForReplyFlag stops a second click from starting another request while that loop runs, and
' MenuFlag, set before the form loads, decides whether the user may cancel. On a successful reply
' the new password is stored in Init.PWStr and the form closes; otherwise the status is shown in
' the feedback labels.
Imports System.Text
Public Class frmChangePW
    ''' <summary>
    ''' When False, Load clears CancelButton and hides Cancel and the control box, so the form
    ''' cannot be dismissed by those means.
    ''' </summary>
    Public MenuFlag As Boolean
    ''' <summary>
    ''' Guards OK_Click against re-entry, since Application.DoEvents in the wait loop can deliver
    ''' another OK click while a request is pending.
    ''' </summary>
    Public WaitForReplyFlag As Boolean = False

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click

        Dim bytearr(), bytearr1() As Byte   'buffer for holding sending and receiving packet
        Dim Result As Integer

        Dim response() As Byte
        Dim EzeIDArr(7) As Byte

        If WaitForReplyFlag Then Exit Sub
        WaitForReplyFlag = True

        Dim lblName As String
        lblName = String.Empty
        ' Fields are checked in the order Old, New, Retype New and only the first blank one is
        ' reported; Trim makes whitespace-only input count as blank.
        If txtOldPW.Text.Trim.Equals(String.Empty) Then
            lblName = "Old"
        ElseIf txtNewPW.Text.Trim.Equals(String.Empty) Then
            lblName = "New"
        ElseIf txtReNewPW.Text.Trim.Equals(String.Empty) Then
            lblName = "Retype New"
        End If
        If Not lblName.Equals(String.Empty) Then
            lblReplyText.Text = lblName & "  Password can't be blank!"
            lblName = String.Empty
            WaitForReplyFlag = False
            Exit Sub
        End If

        If txtNewPW.Text.Equals(txtReNewPW.Text) Then
            bytearr = Utility.GetSendArr_New(1003)    'building sending packet
            ReDim Preserve bytearr1(14)
            bytearr1 = System.Text.Encoding.UTF8.GetBytes(Utility.PadR(txtOldPW.Text.Trim, 15))
            ' The old password fills the 15 bytes at the send offset and the new one the next 15;
            ' for example, an ASCII password padded to 15 characters encodes to exactly 15 bytes,
            ' filling offsets +0 to +14 and +15 to +29.
            Array.Copy(bytearr1, 0, bytearr, Init.cSendArrOffset_New + 0, 15)
            bytearr1 = System.Text.Encoding.UTF8.GetBytes(Utility.PadR(txtNewPW.Text.Trim, 15))
            Array.Copy(bytearr1, 0, bytearr, Init.cSendArrOffset_New + 15, 15)

            ' A Button in Tag marks that no reply has arrived; the wait loop below ends only when
            ' Tag is replaced by an array, which then becomes the response.
            Me.Tag = New Button
            lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
            lblReplyText.ForeColor = Color.Blue
            Result = Init.NIML_MsgBridge.DispatchMsg(bytearr, 1003, 1503, Me, True, True)  ' calling Send Packet fn

            ' A return equal to the packet length counts as a complete send; any other value
            ' reports a transmission error without waiting for a reply.
            If Result = bytearr.Length Then
                ' OK stays disabled during the wait so the pending request cannot be resubmitted
                ' from the button.
                OK.Enabled = False
                lblReplyText.Text = "Change Password Request Sent!, Waiting for Reply ...."
                While Not Me.Tag.GetType().IsArray
                    Application.DoEvents()
                End While
                response = Me.Tag
                ' Tag is cleared so the next request starts by setting a fresh marker.
                Me.Tag = Nothing
                'finished with waiting, set form settings
                OK.Enabled = True
                ' Only a success status stores the new password and closes the form; any other
                ' status is left on screen for the user to retry.
                If (Utility.UpdateFBStatus(lblReplyImage, lblReplyText, response) = Init.eFBStatus.eFBStatus_Success) Then
                    Init.PWStr = txtNewPW.Text.Trim
                    MsgBox("Password changed Successfully !", MsgBoxStyle.Information, "Change Password Status....")
                    Me.Close()
                End If
            Else
                Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            End If
        Else
            Utility.UpdateFBStatus(lblReplyImage, lblReplyText, Init.eFBStatus.eFBStatus_Error, "New Password && Retyped New Password do not match!")
        End If
        ' Reached on every path except the blank-field exit, which resets the flag itself, so
        ' later clicks are accepted again.
        WaitForReplyFlag = False
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub frmChangePW_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the form's position so setFormPosition can restore it on the next Load.
        Utility.getFormPosition(Me)
    End Sub

    Private Sub frmChangePW_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Position and colours are applied first, then all feedback and password fields are reset,
        ' so each opening starts empty.
        Utility.setFormPosition(Me)
        SetColor()

        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.ForeColor = Color.Blue
        lblReplyText.Text = ""

        txtOldPW.Text = ""
        txtNewPW.Text = ""
        txtReNewPW.Text = ""

        If Not MenuFlag Then
            Me.CancelButton = Nothing
            Me.Cancel.Visible = False
            Me.ControlBox = False
        End If
    End Sub

    Private Sub txtOldPW_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOldPW.GotFocus
        txtOldPW.SelectAll()
    End Sub

    Private Sub txtNewPW_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNewPW.GotFocus
        txtNewPW.SelectAll()
    End Sub

    Private Sub txtReNewPW_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtReNewPW.GotFocus
        txtReNewPW.SelectAll()
    End Sub

    Private Sub frmChangePW_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus goes to the old-password box once the form is visible, and its GotFocus handler
        ' selects any text.
        txtOldPW.Focus()
    End Sub

    ''' <summary>
    ''' Applies the shared colour scheme to labels, buttons and text boxes; it returns True in every
    ''' case.
    ''' </summary>
    Public Function SetColor() As Boolean
        'Label
        UsernameLabel.ForeColor = clsCustColor.Para_Label_ForeColor
        UsernameLabel.BackColor = clsCustColor.Para_Label_BackColor
        Label1.ForeColor = clsCustColor.Para_Label_ForeColor
        Label1.BackColor = clsCustColor.Para_Label_BackColor
        PasswordLabel.ForeColor = clsCustColor.Para_Label_ForeColor
        PasswordLabel.BackColor = clsCustColor.Para_Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor

        'Button
        OK.ForeColor = clsCustColor.Reg_Button_ForeColor
        OK.BackColor = clsCustColor.Reg_Button_BackColor
        Cancel.ForeColor = clsCustColor.Reg_Button_ForeColor
        Cancel.BackColor = clsCustColor.Reg_Button_BackColor

        'Textbox
        txtOldPW.ForeColor = clsCustColor.Text_ForeColor
        txtOldPW.BackColor = clsCustColor.Text_BackColor
        txtNewPW.ForeColor = clsCustColor.Text_ForeColor
        txtNewPW.BackColor = clsCustColor.Text_BackColor
        txtReNewPW.ForeColor = clsCustColor.Text_ForeColor
        txtReNewPW.BackColor = clsCustColor.Text_BackColor

        Return True
    End Function

End Class
