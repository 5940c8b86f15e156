''' <summary>
''' Access > Log On: connects to the trading server the port allocator named, sends the logon
''' request (1001, reply 1501) with the password encoded by PWDEnc and, once the server accepts the
''' trader, takes the session from the reply, sets the status bar and runs the download window,
''' whose Continue enables the menus.
''' </summary>
Public Class frmLogon

    ''' <summary>
    ''' The logon request body after the GetSendArr_New header: the password as PWDEnc gives it.
    ''' </summary>
    Public Enum FldRequest
        Password = cSendArrOffset_New
        Password_Len = 8
    End Enum

    ''' <summary>
    ''' The logon reply: the header of a GetSendArr_New reply (eBroadCastReply) and its row count,
    ''' then the session the server grants. ServerDateTime has the 8-byte layout GetTimeStr reads;
    ''' the flags are "Y" or "N".
    ''' </summary>
    Public Enum FldReply
        ClrMemberCode = eBroadCastReply.TotalLen + 2
        MemberCode = ClrMemberCode + 10
        TraderCode = MemberCode + 10
        GroupId = TraderCode + 10
        DealerType = GroupId + 4
        ServerDateTime = DealerType + 4
        TCorrection = ServerDateTime + 8
        TraderStatus = TCorrection + 6
        GrpAdminFlag = TraderStatus + 1
        CustodianFlag = GrpAdminFlag + 1
        TradingRightsFlag = CustodianFlag + 1
        ChangePWFlag = TradingRightsFlag + 1
        CurrSess = ChangePWFlag + 1
        MsgOftheDay = CurrSess + 4
        MsgOftheDay_Len = 200
        TotSize = MsgOftheDay + MsgOftheDay_Len
    End Enum

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
        Dim SendArr() As Byte
        Dim ReplyArr() As Byte

        If TextBox1.Text.Trim = "" Or PasswordTextBox.Text.Trim = "" Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Trader Code and Password can't be blank!")
            Exit Sub
        End If

        ' As in frmLogOff, the codes typed become the defaults of the server type in use.
        If ServerType = eCurrEvnt.PRODUCTION_SERVER Then
            Def_Trad_Mem_Id = UsernameTextBox.Text.Trim
            Def_Trade_Id = TextBox1.Text.Trim
            ClrMemberCd = Def_Clr_Mem_Id
        Else
            TDef_Trad_Mem_Id = UsernameTextBox.Text.Trim
            TDef_Trade_Id = TextBox1.Text.Trim
            ClrMemberCd = TDef_Clr_Mem_Id
        End If
        MemberCd = UsernameTextBox.Text.Trim
        TraderCd = TextBox1.Text.Trim

        If frmLogOff.ConnectNIML() = False Then Exit Sub

        SendArr = GetSendArr_New(1001)
        Array.Copy(PWDEnc(System.Text.Encoding.UTF8.GetBytes(PasswordTextBox.Text.Trim)), 0, SendArr, FldRequest.Password, FldRequest.Password_Len)
        Start.PostUMSFetchArr.CQ_Append(SendArr, SendArr.GetLength(0))

        Me.Tag = New Button()
        UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Warning, "Log On Request Sent!, Waiting for Reply ....")
        If NIML_MsgBridge.DispatchMsg(SendArr, 1001, 1501, Me, True, True) <> SendArr.Length Then
            UpdateFBStatus(lblReplyImage, lblReplyText, eFBStatus.eFBStatus_Error, "Transmission Error, Try Again !")
            Exit Sub
        End If
        OK.Enabled = False
        While Not Me.Tag.GetType().IsArray
            Application.DoEvents()
        End While
        ReplyArr = CType(Me.Tag, Byte())
        Me.Tag = Nothing
        Start.PostUMSFetchArr.CQ_Append(ReplyArr, ReplyArr.GetLength(0))
        OK.Enabled = True

        ' A refusal stays on the window with the server's message, for another try.
        If UpdateFBStatus(lblReplyImage, lblReplyText, ReplyArr) <> eFBStatus.eFBStatus_Success Then Exit Sub

        ClrMemberCd = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.ClrMemberCode, 10))
        MemberCd = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.MemberCode, 10))
        TraderCd = GetTrimmedStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.TraderCode, 10))
        GroupId = GetNumber(ReplyArr, FldReply.GroupId, 4)
        DealerType = GetNumber(ReplyArr, FldReply.DealerType, 4)
        TCorrection = System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.TCorrection, 6)
        ServerDateAndTime = Date.ParseExact(GetTimeStr(System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.ServerDateTime, 8), True), "dd-MM-yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        ServerDate = ServerDateAndTime.Date
        ServerTime = Format(ServerDateAndTime, "HH:mm:ss")
        TraderStatus = Chr(ReplyArr(FldReply.TraderStatus))
        GrpAdminFlag = Chr(ReplyArr(FldReply.GrpAdminFlag))
        CustodianFlag = (Chr(ReplyArr(FldReply.CustodianFlag)) = "Y")
        TradingRightsFlag = (Chr(ReplyArr(FldReply.TradingRightsFlag)) = "Y")
        CurrSess = GetNumber(ReplyArr, FldReply.CurrSess, 4)
        MsgOftheDay = System.Text.Encoding.UTF8.GetString(ReplyArr, FldReply.MsgOftheDay, FldReply.MsgOftheDay_Len).Trim
        PWStr = PasswordTextBox.Text.Trim
        LogOnStatus = eLogOnStatus.LOGGED_ON

        ' The reverse of what frmLogOff undoes.
        ChangeLogOnStat(False)
        Start.UpdtTraderStatus()
        Start.Text = "Trader Workstation ver. " & VersionId & BetaStr & " - " & MemberCd & " / " & TraderCd
        Start.tsslSession.Text = GetSession(CurrSess)
        Start.tsslTime.Text = ServerDateAndTime.ToString("HH:mm")
        ' The first tick comes at the next full minute of the server's clock, later ones every minute.
        Start.tmrServerTime.Interval = (60 - ServerDateAndTime.Second) * 1000
        Start.tmrServerTime.Start()
        Start.DefaultSToolStripMenuItem.Enabled = False
        Me.Hide()

        ' The server asks for a new password before the first use of one it set.
        If Chr(ReplyArr(FldReply.ChangePWFlag)) = "Y" Then
            frmChangePW.MenuFlag = False
            frmChangePW.StartPosition = FormStartPosition.CenterScreen
            frmChangePW.ShowDialog()
        End If

        frmDownload.StartPosition = FormStartPosition.CenterScreen
        frmDownload.ShowDialog()
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub frmLogon_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        getFormPosition(Me)
    End Sub

    Private Sub frmLogon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        setFormPosition(Me)
        SetColor()
        UsernameTextBox.Text = CStr(IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trad_Mem_Id, TDef_Trad_Mem_Id))
        TextBox1.Text = CStr(IIf(ServerType = eCurrEvnt.PRODUCTION_SERVER, Def_Trade_Id, TDef_Trade_Id))
        PasswordTextBox.Text = ""
        lblReplyImage.Image = My.Resources.FBWarning.ToBitmap
        lblReplyText.Text = String.Empty
    End Sub

    Private Sub frmLogon_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        PasswordTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Always returns True.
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

        OK.ForeColor = clsCustColor.Reg_Button_ForeColor
        OK.BackColor = clsCustColor.Reg_Button_BackColor
        Cancel.ForeColor = clsCustColor.Reg_Button_ForeColor
        Cancel.BackColor = clsCustColor.Reg_Button_BackColor
        Return True
    End Function

End Class
