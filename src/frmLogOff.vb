' Lets the trader log off: the OK handler copies the member and trader IDs from the text boxes
' into the globals for the current server type, connects if needed, and sends the password in a
' log-off request. It then pumps messages until the reply byte array appears on the form's Tag. On
' a success status it marks the session logged out, saves the layout, closes the other MDI
' children, stops the message bridge and resets the main window's status displays. ConnectNIML
' keeps retrying until the link is up or the user gives up.
Imports System.Windows.Forms
Imports System.Drawing
Public Class frmLogOff

    Public ExitFlag As Boolean = False
    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click


        Dim pCMd_Logoff As Integer = 1002       '--Command For LogOff
        Dim pData_Byte() As Byte    '--Send Array
        Dim pTmp_Byte_Arr() As Byte   '--Temp 15 Byte Array
        Dim pRet_Value As Integer   '--For Checking Bytes Return from NIML

        Dim pCountLoop As Integer
        Dim pTmpUMSArr() As Byte
        Dim tmpForm As Form
        Dim pTmp8Byte(7) As Byte

        ' Production and the other server keep separate ID sets in Init; only the trading member
        ' and trader IDs come from the text boxes, while the clearing member ID is always taken
        ' from the stored setting.
        If ServerType = eCurrEvnt.PRODUCTION_SERVER Then
            Init.Def_Trad_Mem_Id = UsernameTextBox.Text.Trim
            Init.Def_Trade_Id = TextBox1.Text.Trim
            '--Set Clearing,Trading and Trader values from Textboxes to Global variables from Params Table
            ClrMemberCd = Def_Clr_Mem_Id
            MemberCd = Def_Trad_Mem_Id
            TraderCd = Def_Trade_Id
        Else
            Init.TDef_Trad_Mem_Id = UsernameTextBox.Text.Trim
            Init.TDef_Trade_Id = TextBox1.Text.Trim
            ClrMemberCd = TDef_Clr_Mem_Id
            MemberCd = TDef_Trad_Mem_Id
            TraderCd = TDef_Trade_Id
        End If
        '--Connect NIML If not connected already....
        If ConnectNIML() = True Then
            '--Get Send Byte Arr From Utility for LogOff
            pData_Byte = GetSendArr_New(1002)

            '--Password is Copied to temp 15 Byte Array
            ReDim Preserve pTmp_Byte_Arr(14)
            ' PadR pads the trimmed password to 15 characters, and only the first 15 encoded bytes
            ' are copied into the send array at cSendArrOffset_New.
            pTmp_Byte_Arr = System.Text.Encoding.UTF8.GetBytes(PadR(PasswordTextBox.Text.Trim, 15))

            '--Password byte array is copied to main send array
            Array.Copy(pTmp_Byte_Arr, 0, pData_Byte, Init.cSendArrOffset_New + 0, 15)

            '--Post Log Off request to FIFO Queue for Sending on Network 
            Start.PostUMSFetchArr.CQ_Append(pData_Byte, pData_Byte.GetLength(0))
            ' A Button is a non-array placeholder, so the wait loop below cannot end until Tag is
            ' replaced by a byte array.
            Me.Tag = New Button()
            '--Feedback From Server
            lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
            lblReplyText.ForeColor = Color.Blue
            ' The form itself is passed to DispatchMsg; success is judged by the return value
            ' equalling the full send length.
            pRet_Value = NIML_MsgBridge.DispatchMsg(pData_Byte, 1002, 1502, Me, True, True)
            If pRet_Value = pData_Byte.Length Then
                OK.Enabled = False
                lblReplyText.Text = "Log Off Request Sent!, Waiting for Reply ...."
                ' Busy wait that keeps the UI responsive through DoEvents; there is no timeout, so
                ' the loop runs until a reply array is stored on Tag.
                While Not Me.Tag.GetType().IsArray
                    System.Windows.Forms.Application.DoEvents()
                End While
                '--The reply Byte is stored on 'TAG' , to access it ,typecast it to byte Array......
                pTmpUMSArr = CType(Me.Tag, Byte())
                ' Clearing Tag means a later wait starts from a non-array value again.
                Me.Tag = Nothing
                ' The reply is appended to the same queue as the request.
                Start.PostUMSFetchArr.CQ_Append(pTmpUMSArr, pTmpUMSArr.GetLength(0))

                OK.Enabled = True

                ' Logged-out state is set only on a success status; otherwise UpdateFBStatus has
                ' already shown the result and OK is enabled again for a retry.
                If UpdateFBStatus(lblReplyImage, lblReplyText, pTmpUMSArr) = eFBStatus.eFBStatus_Success Then

                    Init.LogOnStatus = eLogOnStatus.LOGGED_OUT
                    Init.TraderStatus = "N"
                    Start.UpdtTraderStatus()
                    Start.Text = "IIBX Trader Workstation ver. " + Init.VersionId + Init.BetaStr
                    ' The handler keeps running after Close, so the cleanup below still takes
                    ' place.
                    Me.Close()
                    ChangeLogOnStat(True)

                    '--Save Form Layout
                    Start.SaveLayoutToFile()
                    Start.SetAltSettingFlag()

                    ' On Exit, Start's exit handler closes the main window once this dialog has
                    ' returned; closed from inside the dialog, it would end the dialog's message
                    ' loop instead of the program's.

                    For Each tmpForm In Start.MdiChildren
                        ' The log-off dialog is skipped by name when closing the other MDI
                        ' children.
                        If tmpForm.Name <> "frmLogOff" Then
                            tmpForm.Close()
                        End If
                    Next
                    Start.SetMenuOption(False)
                    DownloadFlag = False
                    TheKey = 0
                    ' The bridge is stopped before its connections are dropped, and ConnStatus is
                    ' then reset so the next ConnectNIML reconnects.
                    NIML_MsgBridge.StopMsgBridge()
                    NIML_MsgBridge.DisConnectAll()
                    ConnStatus = eConnStatus.NO_STATUS
                    Start.UpdtConnStatus()
                    Start.tsslSession.Text = "N/A"
                    Start.tsslTime.Text = "00:00"
                    Start.DefaultSToolStripMenuItem.Enabled = True
                    Start.rtbTicker_SE.Text = ""
                    Start.tmrServerTime.Stop()
                End If
            Else
                ' A short send leaves the dialog open and OK enabled so the user can try again.
                UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
                Return
            End If
        Else
            ' Reached only when the user chose Ignore in ConnectNIML; nothing is sent.
            Me.Close()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Returns True at once if already connected. Otherwise it loops: Retry tries again, Ignore
    ''' returns False, and Abort stops the timers and the bridge and then ends the program with End.
    ''' After a successful TCP connect it pumps messages until FirstPacketFlag is set, again with no
    ''' timeout.
    ''' </summary>
    Public Function ConnectNIML() As Boolean

        Dim pDoneFlag As Boolean

        If ConnStatus <> eConnStatus.CONNECTED Then
            pDoneFlag = False
            ConnectNIML = False
            While pDoneFlag = False
                '--Try To Connect with TCP server
                If Start.ConnectTCP = False Then
                    Select Case MsgBox("Connection to Server Failed !!!", MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, "Trying to Connect Server....")
                        Case MsgBoxResult.Abort
                            ConnectNIML = False
                            '--Stop All Timers
                            Start.UMSFetchTimer.Enabled = False
                            Start.UMSFetchTimer1.Enabled = False
                            Start.BCastFetchTimer.Enabled = False
                            NIML_MsgBridge.StopMsgBridge()
                            End
                        Case MsgBoxResult.Ignore
                            pDoneFlag = True
                            ConnectNIML = False
                        Case Else
                    End Select
                Else
                    '--If Connected then wait for the first packet
                    While NIML_MsgBridge.FirstPacketFlag = False
                        Application.DoEvents()
                    End While
                    pDoneFlag = True
                    ConnectNIML = True
                End If
            End While
        Else
            ConnectNIML = True
            Exit Function
        End If

    End Function

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub frmLogOff_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Paired with setFormPosition in Load so the dialog position is kept between openings.
        getFormPosition(Me)
    End Sub

    Private Sub frmLogOff_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()
        ' Fields are filled from the same ID set that OK writes back to, chosen by ServerType; the
        ' password always starts empty.
        Me.UsernameTextBox.Text = CStr(IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Init.Def_Trad_Mem_Id, Init.TDef_Trad_Mem_Id))
        Me.TextBox1.Text = CStr(IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Init.Def_Trad_Mem_Id, Init.TDef_Trad_Mem_Id))
        Me.TextBox1.Text = CStr(IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Init.Def_Trade_Id, Init.TDef_Trade_Id))
        Me.PasswordTextBox.Text = ""
        Me.lblReplyText.Text = String.Empty
    End Sub

    Private Sub frmLogOff_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Me.PasswordTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Applies the configured label and reply colours; the return value is always True.
    ''' </summary>
    Public Function SetColor() As Boolean
        UsernameLabel.ForeColor = clsCustColor.Para_Label_ForeColor
        UsernameLabel.BackColor = clsCustColor.Para_Label_BackColor

        Label1.ForeColor = clsCustColor.Para_Label_ForeColor
        Label1.BackColor = clsCustColor.Para_Label_BackColor

        PasswordLabel.ForeColor = clsCustColor.Para_Label_ForeColor
        PasswordLabel.BackColor = clsCustColor.Para_Label_BackColor

        lblReplyText.ForeColor = clsCustColor.ReplyText_ForeColor
        lblReplyText.BackColor = clsCustColor.ReplyText_BackColor
        Return True
    End Function

End Class
