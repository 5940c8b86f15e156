' Stand-in exchange server: logon (frmLogon), logoff (frmLogOff) and change password (frmChangePW).

Public Class LogonHandlers

    ''' <summary>
    ''' The member's trader with the password whose PWDEnc the request carries, active and not
    ''' logged on elsewhere, is given the session laid out in frmLogon.FldReply.
    ''' </summary>
    <Answers(1001, 1501)>
    Public Shared Sub Logon(ByVal R As Request)
        Dim T As ExTrader = Data.Trader(R.TraderCode)
        If T Is Nothing OrElse T.Member <> R.MemberCode Then
            R.Answer(2, "Invalid Member or Trader Code")
            Exit Sub
        End If
        Dim Sent(frmLogon.FldRequest.Password_Len - 1) As Byte
        Array.Copy(R.Msg, frmLogon.FldRequest.Password, Sent, 0, Sent.Length)
        If Not Sent.SequenceEqual(Utility.PWDEnc(System.Text.Encoding.UTF8.GetBytes(T.Password))) Then
            R.Answer(3, "Invalid Password")
            Exit Sub
        End If
        If T.Status <> "A" Then
            R.Answer(4, "Trader " & T.Code & " is not active")
            Exit Sub
        End If
        SyncLock Clients
            If Clients.Exists(Function(C) C IsNot R.Client AndAlso C.Trader Is T) Then
                R.Answer(5, "Trader " & T.Code & " is already logged on")
                Exit Sub
            End If
        End SyncLock

        R.Client.Trader = T
        R.Answer(0, "Logged On Successfully", Sub(P)
                                                  PutText(P, frmLogon.FldReply.ClrMemberCode, T.ClearingMember, 10)
                                                  PutText(P, frmLogon.FldReply.MemberCode, T.Member, 10)
                                                  PutText(P, frmLogon.FldReply.TraderCode, T.Code, 10)
                                                  PutNum(P, frmLogon.FldReply.GroupId, T.GroupId)
                                                  PutNum(P, frmLogon.FldReply.DealerType, T.DealerType)
                                                  PutTime(P, frmLogon.FldReply.ServerDateTime, Date.Now)
                                                  PutText(P, frmLogon.FldReply.TCorrection, Data.TimeCorrection, 6)
                                                  PutText(P, frmLogon.FldReply.TraderStatus, T.Status, 1)
                                                  PutText(P, frmLogon.FldReply.GrpAdminFlag, T.GroupAdmin, 1)
                                                  PutText(P, frmLogon.FldReply.CustodianFlag, T.Custodian, 1)
                                                  PutText(P, frmLogon.FldReply.TradingRightsFlag, T.TradingRights, 1)
                                                  PutText(P, frmLogon.FldReply.ChangePWFlag, T.ChangePassword, 1)
                                                  PutNum(P, frmLogon.FldReply.CurrSess, Data.CurrentSession)
                                                  PutText(P, frmLogon.FldReply.MsgOftheDay, Data.MessageOfTheDay, frmLogon.FldReply.MsgOftheDay_Len)
                                              End Sub)
    End Sub

    ''' <summary>
    ''' frmLogOff sends its codes and the password as typed, 15 bytes at cSendArrOffset_New.
    ''' </summary>
    <Answers(1002, 1502)>
    Public Shared Sub Logoff(ByVal R As Request)
        Dim T As ExTrader = R.Client.Trader
        If T Is Nothing Then
            R.Answer(6, "Trader is not logged on")
        ElseIf T.Code <> R.TraderCode Or T.Member <> R.MemberCode Then
            R.Answer(2, "Invalid Member or Trader Code")
        ElseIf GetText(R.Msg, Init.cSendArrOffset_New, 15) <> T.Password Then
            R.Answer(3, "Invalid Password")
        Else
            R.Client.Trader = Nothing
            R.Answer(0, "Logged Off Successfully")
        End If
    End Sub

    ''' <summary>
    ''' frmChangePW sends the old and the new password, 15 bytes each from cSendArrOffset_New. The
    ''' logon carries a password through PWDEnc, which takes 8 characters at most.
    ''' </summary>
    <Answers(1003, 1503)>
    Public Shared Sub ChangePassword(ByVal R As Request)
        Dim T As ExTrader = R.Client.Trader
        Dim OldPW As String = GetText(R.Msg, Init.cSendArrOffset_New, 15)
        Dim NewPW As String = GetText(R.Msg, Init.cSendArrOffset_New + 15, 15)
        If T Is Nothing Then
            R.Answer(6, "Trader is not logged on")
        ElseIf OldPW <> T.Password Then
            R.Answer(3, "Invalid Old Password")
        ElseIf NewPW.Length = 0 Or NewPW.Length > frmLogon.FldRequest.Password_Len Then
            R.Answer(7, "New Password must have 1 to " & frmLogon.FldRequest.Password_Len & " characters")
        ElseIf NewPW = OldPW Then
            R.Answer(8, "New Password must differ from the Old Password")
        Else
            T.Password = NewPW
            T.ChangePassword = "N"
            R.Answer(0, "Password Changed Successfully")
        End If
    End Sub

End Class
