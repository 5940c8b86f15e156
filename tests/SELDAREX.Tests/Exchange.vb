Imports SELDAREX

''' <summary>
''' Test helper: the stand-in exchange (stubs/ExchangeServer) started once in this process, and the
''' program's main window started and logged on to it the way a trader does it.
''' </summary>
Friend Module Exchange

    Private Started As Boolean

    ''' <summary>The program's default form instances (My.Forms).</summary>
    Public ReadOnly Property Forms As Global.SELDAREX.My.MyProject.MyForms
        Get
            Return Global.SELDAREX.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>The stand-in's data as the tests left it; Reset loads its file again.</summary>
    Public Sub StartServer()
        If Started Then Return
        Reset()
        ExchangeServer.Allocator.Start(ExchangeServer.TradingServer.Data.AllocatorPort)
        ExchangeServer.TradingServer.Start(ExchangeServer.TradingServer.Data.TradingPort)
        ExchangeServer.Broadcast.Start()
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf KeepFormsFromTheFinalizer
        Started = True
    End Sub

    ''' <summary>
    ''' The runner unloads the tests' domain at the end, and Mono then finalizes every object left,
    ''' the program's hidden modal windows too. A form's finalizer lays out the form that showed it
    ''' modally (a message box the form that showed it), whose fonts may already be finalized: GDI+
    ''' throws on the finalizer thread and the run fails. Forms nothing holds are finalized here
    ''' first, while all is alive; the forms the program holds, and the windows they own, are then
    ''' left out of the finalization.
    ''' </summary>
    Private Sub KeepFormsFromTheFinalizer(ByVal sender As Object, ByVal e As EventArgs)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Dim Held As Object = Global.SELDAREX.My.MyProject.Forms
        For Each Field As Reflection.FieldInfo In Held.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If GetType(Form).IsAssignableFrom(Field.FieldType) AndAlso Field.GetValue(Held) IsNot Nothing Then KeepFromTheFinalizer(CType(Field.GetValue(Held), Form))
        Next
        For Each Frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            KeepFromTheFinalizer(Frm)
        Next
    End Sub

    Private Sub KeepFromTheFinalizer(ByVal Frm As Form)
        GC.SuppressFinalize(Frm)
        For Each Owned As Form In Frm.OwnedForms
            KeepFromTheFinalizer(Owned)
        Next
    End Sub

    ''' <summary>Loads the data file again; a trader logged on stays logged on as the reloaded trader.</summary>
    Public Sub Reset()
        ExchangeServer.TradingServer.Data = ExchangeServer.ExchangeData.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExchangeData.xml"))
        SyncLock ExchangeServer.TradingServer.Clients
            For Each C As ExchangeServer.Client In ExchangeServer.TradingServer.Clients
                If C.Trader IsNot Nothing Then C.Trader = ExchangeServer.TradingServer.Data.Trader(C.Trader.Code)
            Next
        End SyncLock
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

    ''' <summary>
    ''' Closes the main window as Access > Exit does once logged off, so that the next MainWindow
    ''' starts the program again (settings, local store, allocation).
    ''' </summary>
    Public Sub CloseMainWindow()
        Dim Main As Start = MainWindow()
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then LogOff()
        Main.ExitToolStripMenuItem.PerformClick()
        Assert.True(Main.IsDisposed, "main window closed")
    End Sub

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

    ''' <summary>
    ''' Once a message box (MsgBox; under Mono a MessageBoxForm) is shown, hands its text to Said
    ''' and closes it with the answer given.
    ''' </summary>
    Public Sub AnswerMessageBox(ByVal Answer As DialogResult, Optional ByVal Said As Action(Of String) = Nothing)
        Dim Poll As New Timer With {.Interval = 50}
        AddHandler Poll.Tick, Sub()
                                  Dim Box As Form = Application.OpenForms.Cast(Of Form)().ToArray().FirstOrDefault(Function(F) F.Visible AndAlso F.GetType().Name = "MessageBoxForm")
                                  If Box Is Nothing Then Return
                                  Poll.Stop()
                                  Poll.Dispose()
                                  Dim Text As Reflection.FieldInfo = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                  If Said IsNot Nothing Then Said(If(Text Is Nothing, Box.Text, CStr(Text.GetValue(Box))))
                                  Box.DialogResult = Answer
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
