Imports SELDAREX

''' <summary>
''' Test helper: the stand-in exchange (stubs/ExchangeServer) started once in this process, and the
''' program's main window started and logged on to it the way a trader does it.
''' </summary>
Friend Module Exchange

    Private Started As Boolean

    ''' <summary>The stand-in's data as the tests left it; Reset loads its file again.</summary>
    Public Sub StartServer()
        If Started Then Return
        Reset()
        ExchangeServer.Allocator.Start(ExchangeServer.TradingServer.Data.AllocatorPort)
        ExchangeServer.TradingServer.Start(ExchangeServer.TradingServer.Data.TradingPort)
        ExchangeServer.Broadcast.Start()
        Started = True
    End Sub

    Public Sub Reset()
        ExchangeServer.TradingServer.Data = ExchangeServer.ExchangeData.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExchangeData.xml"))
    End Sub

    ''' <summary>The culture Start_Load gives the program's thread; xunit starts each test without it.</summary>
    Private ProgramCulture As Globalization.CultureInfo
    ''' <summary>The program's folder as Start_Load sets it; tests of settings point PathStr elsewhere, LogOn sets it back.</summary>
    Private ProgramPath As String

    ''' <summary>The main window, shown (Start_Load: settings, local store, port allocation).</summary>
    Public Function MainWindow() As Start
        StartServer()
        Dim Main As Start = Global.SELDAREX.My.MyProject.Forms.Start
        If Not Main.Visible Then
            Main.Show()
            Assert.True(WaitFor(Function() Main.PortAllocationFlag), "port allocation")
            ProgramCulture = Threading.Thread.CurrentThread.CurrentCulture
            ProgramPath = Init.PathStr
        End If
        Threading.Thread.CurrentThread.CurrentCulture = ProgramCulture
        Return Main
    End Function

    ''' <summary>
    ''' Logs on through Access > Log On as the trader, runs the download to its end and continues;
    ''' a trader already logged on stays. Returns the main window.
    ''' </summary>
    Public Function LogOn(Optional ByVal Trader As String = "TM01", Optional ByVal Password As String = "tm01") As Start
        Dim Main As Start = MainWindow()
        Init.PathStr = ProgramPath
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then
            If Init.TraderCd = Trader Then Return Main
            LogOff()
        End If
        WhenShown(Of frmDownload)(Function(Dl) Dl.btnContinue.Enabled, Sub(Dl) Dl.btnContinue.PerformClick())
        TryLogOn(Trader, Password)
        Assert.Equal(Init.eLogOnStatus.LOGGED_ON, Init.LogOnStatus)
        Return Main
    End Function

    ''' <summary>Fills the logon window, presses OK and returns its status line as it closes or stays.</summary>
    Public Function TryLogOn(ByVal Trader As String, ByVal Password As String) As String
        Dim Reply As String = ""
        WhenShown(Of frmLogon)(Function(Lg) True,
                               Sub(Lg)
                                   Lg.TextBox1.Text = Trader
                                   Lg.PasswordTextBox.Text = Password
                                   Lg.OK.PerformClick()
                                   Reply = Lg.lblReplyText.Text
                                   If Lg.Visible Then Lg.Close()
                               End Sub)
        MainWindow().LogOnToolStripMenuItem.PerformClick()
        Return Reply
    End Function

    ''' <summary>Access > Log Off, confirmed in the log-off window.</summary>
    Public Sub LogOff()
        WhenShown(Of frmLogOff)(Function(Lf) True,
                                Sub(Lf)
                                    Lf.PasswordTextBox.Text = Init.PWStr
                                    Lf.OK.PerformClick()
                                End Sub)
        MainWindow().LogOffToolStripMenuItem.PerformClick()
        Assert.True(WaitFor(Function() Init.LogOnStatus <> Init.eLogOnStatus.LOGGED_ON), "log off")
    End Sub

    ''' <summary>
    ''' Once a visible window of type T is ready, runs the action on it from the message loop, so a
    ''' modal window shown afterwards can be answered.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(ByVal Ready As Func(Of T, Boolean), ByVal Action As Action(Of T))
        Dim Poll As New Timer With {.Interval = 50}
        AddHandler Poll.Tick, Sub()
                                  Dim Frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(F) F.Visible)
                                  If Frm Is Nothing OrElse Not Ready(Frm) Then Return
                                  Poll.Stop()
                                  Poll.Dispose()
                                  Action(Frm)
                              End Sub
        Poll.Start()
    End Sub

    ''' <summary>Pumps the message loop until the condition holds; False after the time allowed.</summary>
    Public Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 15) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        While Not Condition()
            If Now > Until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return True
    End Function

End Module
