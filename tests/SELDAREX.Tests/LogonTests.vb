Imports SELDAREX

' The session jobs of the Access menu and the port allocation of the program's start, against the
' stand-in exchange.
Public Class LogonTests

    ''' <summary>
    ''' Every test here starts from a logged-off main window. MainWindow returns Start, and any open
    ''' session is ended first, so a logon in the test never meets a session left by another test.
    ''' </summary>
    Private Shared Function LoggedOff() As Start
        Dim Main As Start = Exchange.MainWindow()
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
        Return Main
    End Function

    <Fact>
    Public Sub LogOnButtonDownloadsToTheEndAndOpensTheMenus()
        Dim Main As Start = LoggedOff()
        Dim Status As String = ""
        ' WhenShown registers the handler before the click, because the download window opens
        ' while the logon runs. The condition waits for Continue to be enabled, so Status holds
        ' the reply text at the end of the download.
        Exchange.WhenShown(Of frmDownload)(Function(Dl) Dl.btnContinue.Enabled,
                                           Sub(Dl)
                                               Status = Dl.lblReplyText.Text
                                               Dl.btnContinue.PerformClick()
                                           End Sub)
        ' The trader id is the one the settings hold.
        Exchange.WhenShown(Of frmLogon)(Function(Lg) True,
                                        Sub(Lg)
                                            Lg.PasswordTextBox.Text = "tm01"
                                            Lg.OK.PerformClick()
                                        End Sub)
        ' The click runs the logon window, the download and the continue step through the handlers
        ' above, all before the asserts read the results.
        Main.tsbLogon.PerformClick()
        Assert.Equal("Download Complete!", Status)
        Assert.Equal("TM01", Init.TraderCd)
        ' More than one element means at least one series was filled in besides the unused slot 0.
        Assert.True(Init.SeriesArr.Length > 1)
        Assert.True(Main.PlaceBuyOrdersToolStripMenuItem.Enabled)
        ' Once the session is on, the order menu is enabled and Log On is disabled.
        Assert.False(Main.LogOnToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithTheServersMessage()
        LoggedOff()
        ' TryLogOn hands back the server's reply text instead of failing, so the refusal message
        ' itself can be compared.
        Assert.Equal("Invalid Password", Exchange.TryLogOn("TM01", "wrong"))
        Assert.NotEqual(Init.eLogOnStatus.LOGGED_ON, Init.LogOnStatus)
    End Sub

    ' The log-off window stays open on the server's refusal, for another try.
    <Fact>
    Public Sub LogOffButtonEndsTheSessionOnTheRightPassword()
        Dim Main As Start = Exchange.LogOn()
        Dim Refused As String = ""
        ' Both tries run in one handler on the same window instance, and the reply label is read
        ' between them.
        Exchange.WhenShown(Of frmLogOff)(Function(Lf) True,
                                         Sub(Lf)
                                             Lf.PasswordTextBox.Text = "wrong"
                                             Lf.OK.PerformClick()
                                             Refused = Lf.lblReplyText.Text
                                             Lf.PasswordTextBox.Text = "tm01"
                                             Lf.OK.PerformClick()
                                         End Sub)
        Main.tsbLogOff.PerformClick()
        Assert.Equal("Invalid Password", Refused)
        ' After log off, the menu states are the reverse of those after logon.
        Assert.Equal(Init.eLogOnStatus.LOGGED_OUT, Init.LogOnStatus)
        Assert.False(Main.PlaceBuyOrdersToolStripMenuItem.Enabled)
        Assert.True(Main.LogOnToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub ChangedPasswordIsTheOneTheNextLogOnTakes()
        Dim Main As Start = Exchange.LogOn()
        Dim Mismatch As String = ""
        Dim Said As String = ""
        Try
            ' AnswerMessageBox answers the next message box with OK and passes its text to the
            ' lambda. This is how the success message, shown after the window's own checks, is
            ' caught.
            Exchange.AnswerMessageBox(DialogResult.OK, Sub(T) Said = T)
            Exchange.WhenShown(Of frmChangePW)(Function(F) True,
                                               Sub(F)
                                                   F.txtOldPW.Text = "tm01"
                                                   F.txtNewPW.Text = "tm01new"
                                                   ' The retyped password differs from the new one only
                                                   ' in the case of its last letter, so the comparison
                                                   ' is case-sensitive. The expected label text has
                                                   ' "&&" because a label that uses mnemonics shows a
                                                   ' doubled ampersand as one.
                                                   F.txtReNewPW.Text = "tm01neW"
                                                   F.OK.PerformClick()
                                                   Mismatch = F.lblReplyText.Text
                                                   F.txtReNewPW.Text = "tm01new"
                                                   F.OK.PerformClick()
                                               End Sub)
            Main.ChangePasswordToolStripMenuItem.PerformClick()
            Assert.Equal("New Password && Retyped New Password do not match!", Mismatch)
            Assert.Equal("Password changed Successfully !", Said)

            Exchange.LogOff()
            ' After the change, a new logon refuses the old password and takes the new one.
            Assert.Equal("Invalid Password", Exchange.TryLogOn("TM01", "tm01"))
            Exchange.LogOn("TM01", "tm01new")
        Finally
            ' This runs in Finally, so a failed assert still ends the session and calls
            ' Exchange.Reset before later tests run.
            If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
            Exchange.Reset()
        End Try
    End Sub

    <Fact>
    Public Sub LockRefusesAWrongPasswordAndOpensOnTheRightOne()
        Dim Main As Start = Exchange.LogOn()
        Dim Refused As String = ""
        Dim StaysLocked As Boolean
        ' Close is called on the lock window after the refusal. StaysLocked reads Visible after
        ' that call, so the test checks that the window cannot be dismissed without the right
        ' password.
        Exchange.WhenShown(Of frmLockWS)(Function(F) True,
                                         Sub(F)
                                             F.txtPassword.Text = "wrong"
                                             F.btnUnlock.PerformClick()
                                             Refused = F.lblReplyText.Text
                                             F.Close()
                                             StaysLocked = F.Visible
                                             F.txtPassword.Text = "tm01"
                                             F.btnUnlock.PerformClick()
                                         End Sub)
        Main.LockWorkstatipnToolStripMenuItem.PerformClick()
        Assert.Equal("Wrong Password, Try Again !", Refused)
        Assert.True(StaysLocked)
        ' Forms.frmLockWS is the form's default instance, and it is hidden once the right password
        ' unlocks it.
        Assert.False(Forms.frmLockWS.Visible)
    End Sub

    ' Logged on, Exit asks first: Cancel keeps the session; Log Off & Exit logs off in the log-off
    ' window, and the program's message loop then ends with the main window.
    <Fact>
    Public Sub ExitAsksAndLogsOffBeforeTheProgramEnds()
        Dim Main As Start = Exchange.LogOn()
        ' Cancel in the exit dialog leaves the session on and the main window alive.
        Exchange.WhenShown(Of MyMsgBox_ExitDlg)(Function(D) True, Sub(D) D.btnCancel.PerformClick())
        Main.ExitToolStripMenuItem.PerformClick()
        Assert.Equal(Init.eLogOnStatus.LOGGED_ON, Init.LogOnStatus)
        Assert.False(Main.IsDisposed)

        ' Both handlers are queued before the loop runs. The exit dialog answers Log Off & Exit,
        ' and then the log-off window gets the right password.
        Exchange.WhenShown(Of MyMsgBox_ExitDlg)(Function(D) True, Sub(D) D.btnLogoffAndExit.PerformClick())
        Exchange.WhenShown(Of frmLogOff)(Function(Lf) True,
                                         Sub(Lf)
                                             Lf.PasswordTextBox.Text = "tm01"
                                             Lf.OK.PerformClick()
                                         End Sub)
        ' The program's own loop, as My.Application runs it; a loop left waiting for a quit message
        ' that never comes is ended after a while.
        Dim Program As New ApplicationContext(Main)
        Dim Hung As Boolean = False
        ' The 20-second timer is the way out if the window never closes. It marks Hung, clears the
        ' context's MainForm and ends the thread's message loop.
        Dim Limit As New Timer With {.Interval = 20000}
        AddHandler Limit.Tick, Sub()
                                   Limit.Stop()
                                   Hung = True
                                   Program.MainForm = Nothing
                                   Application.ExitThread()
                               End Sub
        Limit.Start()
        ' Exit is clicked by a handler that runs once Start is shown inside Application.Run, so
        ' the whole exit happens under that loop.
        Exchange.WhenShown(Of Start)(Function(M) True, Sub(M) M.ExitToolStripMenuItem.PerformClick())
        ' An ApplicationContext ends its loop when its MainForm closes. So if the loop ends
        ' without the timer firing, the log-off closed the main window by itself.
        Application.Run(Program)
        Limit.Dispose()
        Assert.False(Hung, "the program's message loop ended")
        Assert.Equal(Init.eLogOnStatus.LOGGED_OUT, Init.LogOnStatus)
        ' IsDisposed shows that the main window was closed, not only hidden.
        Assert.True(Main.IsDisposed)
    End Sub

    ' The allocator's refusal is shown with its message and the settings window opens, the
    ' allocation left undone.
    <Fact>
    Public Sub RefusedAllocationShowsTheMessageAndOpensTheSettings()
        ' The main window is closed so that showing Start again runs the start-up port allocation,
        ' now against an allocator set to refuse.
        Exchange.CloseMainWindow()
        ExchangeServer.TradingServer.Data.AllocatorOpen = False
        Dim Said As String = ""
        Try
            Exchange.AnswerMessageBox(DialogResult.OK, Sub(T) Said = T)
            ' Forms.Start is the default instance, and showing it runs the start-up code.
            Dim Main As Start = Forms.Start
            Main.Show()
            ' WaitFor polls until the settings window is visible, because it opens only after the
            ' refusal message has been answered.
            Assert.True(Exchange.WaitFor(Function() Forms.frmDefaultTagSet.Visible), "settings window")
            Assert.Contains("Trading system closed for maintenance", Said)
            ' MdiParent is the same Start instance, so the settings window opens inside the main
            ' window.
            Assert.Same(Main, Forms.frmDefaultTagSet.MdiParent)
            Assert.False(Main.PortAllocationFlag)
        Finally
            ' This runs in Finally, so later tests get a reset exchange and a fresh main window
            ' even when an assert fails.
            Exchange.Reset()
            Exchange.CloseMainWindow()
        End Try
    End Sub

    ' The settings name an allocator address where none listens: the program asks for another,
    ' allocates there and keeps it as the saved address.
    <Fact>
    Public Sub UnreachableAllocatorAsksForTheAddressAndKeepsIt()
        SettingsTests.WithSettingsKept(
            Sub()
                Exchange.CloseMainWindow()
                Dim Settings As New Utility.DefaultSettings
                Settings.ReadSettings()
                For Each Sett As Utility.Def_Setting In Settings.DefDet
                    ' Both the host entry and the URL entry for the production server get an
                    ' address where nothing listens. WriteSettings saves them before the main
                    ' window opens.
                    If Sett.ParameterTag = "HOST1" Or Sett.ParameterTag = "URL1" Then Sett.DefVal_ProdServer = "127.0.0.2"
                Next
                Settings.WriteSettings()
                Dim Asked As String = ""
                ' The address window comes up with the failing address in its box. The handler
                ' records that address and enters one that listens.
                Exchange.WhenShown(Of frmCTSConnIP)(Function(F) True,
                                                    Sub(F)
                                                        Asked = F.txtCTSIPAddress.Text
                                                        F.txtCTSIPAddress.Text = "127.0.0.1"
                                                        F.OK.PerformClick()
                                                    End Sub)
                Exchange.MainWindow()
                Assert.Equal("127.0.0.2", Asked)
                ' A new DefaultSettings instance reads the file again, which shows the address
                ' typed in was saved.
                Assert.Equal("127.0.0.1", New Utility.DefaultSettings().GetElementByName("HOST1").DefVal_ProdServer)
            End Sub)
    End Sub

End Class
