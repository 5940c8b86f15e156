Imports SELDAREX

' Settings, help, profile and window jobs from the main window's menus and keys.
Public Class SettingsTests

    ''' <summary>Runs the action and puts the program's DefSet.xml back as it was.</summary>
    Friend Shared Sub WithSettingsKept(ByVal Action As Action)
        Dim FileName As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DefSet.xml")
        Dim Saved As String = File.ReadAllText(FileName)
        Try
            Action()
        Finally
            File.WriteAllText(FileName, Saved)
            Utility.ReadDefTagSetXMLFile()
        End Try
    End Sub

    ''' <summary>Raises the main window's KeyDown as a key chord pressed on it does.</summary>
    Private Shared Sub Press(ByVal Main As Start, ByVal Chord As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, New Object() {New KeyEventArgs(Chord)})
    End Sub

    ' Profile > System Settings, logged off: the default trader changed there is the one the logon
    ' window offers after the program starts again.
    <Fact>
    Public Sub SystemSettingIsKeptAndUsedAtTheNextStart()
        WithSettingsKept(
            Sub()
                Dim Main As Start = Exchange.MainWindow()
                If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
                Main.DefaultSToolStripMenuItem.PerformClick()
                With Forms.frmDefaultTagSet.MainGrid.ActiveSheet
                    Dim Row As Integer = 0
                    While .Cells(Row, frmDefaultTagSet.cMainGrid.Parameter).Text <> "Default trader id"
                        Row += 1
                    End While
                    .Cells(Row, frmDefaultTagSet.cMainGrid.ProdServer).Text = "TM02"
                End With
                Forms.frmDefaultTagSet.btnSave.PerformClick()

                Exchange.CloseMainWindow()
                Init.Def_Trade_Id = ""
                Dim Offered As String = Nothing
                Exchange.WhenShown(Of frmLogon)(Function(Lg) True,
                                                Sub(Lg)
                                                    Offered = Lg.TextBox1.Text
                                                    Lg.Cancel.PerformClick()
                                                End Sub)
                Exchange.MainWindow().LogOnToolStripMenuItem.PerformClick()
                Assert.Equal("TM02", Offered)
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim Shown As String = ""
        Exchange.WhenShown(Of frmAbout)(Function(F) True,
                                        Sub(F)
                                            Shown = F.lblVersion.Text
                                            F.OK.PerformClick()
                                        End Sub)
        Exchange.MainWindow().AboutIXTAVELTraderWrokstationToolStripMenuItem.PerformClick()
        Assert.Contains(Init.VersionId & Init.BetaStr, Shown)
    End Sub

    ' The main menu's keys are listed as the menu stands for the session: items the dealer type
    ' hides are left out.
    <Fact>
    Public Sub ShortcutsListTheMainMenuKeysShown()
        Dim Main As Start = Exchange.LogOn()
        Dim Rows As New List(Of String)
        Exchange.WhenShown(Of frmShortcuts)(Function(F) True,
                                            Sub(F)
                                                With F.MainGrid.ActiveSheet
                                                    For i As Integer = 0 To .RowCount - 1
                                                        Rows.Add(.Cells(i, 0).Text & "|" & .Cells(i, 1).Text & "|" & .Cells(i, 2).Text)
                                                    Next
                                                End With
                                                F.OK.PerformClick()
                                            End Sub)
        Main.KeyboardShortcutsToolStripMenuItem.PerformClick()
        Assert.Contains("Main window|F4|Market Watch", Rows)
        Assert.Equal(Main.TouchlineQueryToolStripMenuItem.Available, Rows.Contains("Main window|Ctrl+U|Market Watch Query"))
        Assert.Contains("Market Watch|F1 or +|Buy order for the selected contract", Rows)
    End Sub

    ' Ctrl+Alt+I shows the broadcast counters; Ctrl+Alt+Shift+M shows Untitled on its second press.
    <Fact>
    Public Sub DebugWindowsOpenFromTheirKeys()
        Dim Main As Start = Exchange.MainWindow()
        Start.Var1 = 3
        Press(Main, Keys.Control Or Keys.Alt Or Keys.I)
        Assert.True(Forms.Form1.Visible)
        Assert.Equal("3", Forms.Form1.lblVar1.Text)
        ' Logged on, each market picture received counts on.
        Start.Var1 = 4
        Assert.True(Exchange.WaitFor(Function() Forms.Form1.lblVar1.Text = Start.Var1.ToString))
        Forms.Form1.Close()

        Dim Shown As Integer = 0
        Exchange.WhenShown(Of Untitled)(Function(F) True,
                                        Sub(F)
                                            Shown += 1
                                            F.Close()
                                        End Sub)
        Press(Main, Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.M)
        Exchange.WaitFor(Function() False, 1)
        Assert.Equal(0, Shown)
        Press(Main, Keys.Control Or Keys.Alt Or Keys.Shift Or Keys.M)
        Assert.Equal(1, Shown)
    End Sub

    ' Save Layout on Exit keeps the tickers switched on and the delivery market watch open for the
    ' next logon after the program starts again; unchecked, the next logon leaves it unchecked.
    <Fact>
    Public Sub SavedLayoutKeepsTheTickersForTheNextStart()
        Try
            Dim Main As Start = Exchange.LogOn()
            If Not Main.SaveLayoutOnExitToolStripMenuItem.Checked Then Main.SaveLayoutOnExitToolStripMenuItem.PerformClick()
            Main.MarketTradesTickerToolStripMenuItem.PerformClick()
            Assert.True(Main.panTicker_F.Visible)
            Main.ToolStripDropDownButtonDC.DropDownItems.Cast(Of ToolStripItem).First(Function(I) I.Text = "IIBX Default").PerformClick()
            Exchange.CloseMainWindow()

            Main = Exchange.LogOn()
            Assert.True(Main.SaveLayoutOnExitToolStripMenuItem.Checked)
            Assert.True(Main.MarketTradesTickerToolStripMenuItem.Checked)
            Assert.True(Main.panTicker_F.Visible)
            Assert.False(Main.SelfTickerToolStripMenuItem.Checked)
            Assert.True(Exchange.WaitFor(Function() Application.OpenForms.OfType(Of frmMarketwatchDC).Any(Function(F) F.Text = "Market Watch (DC)[ IIBX Default ]")), "delivery market watch reopened")
            Main.SaveLayoutOnExitToolStripMenuItem.PerformClick()
            Exchange.CloseMainWindow()

            Main = Exchange.LogOn()
            Assert.False(Main.SaveLayoutOnExitToolStripMenuItem.Checked)
            Assert.False(Main.MarketTradesTickerToolStripMenuItem.Checked)
        Finally
            File.Delete(Path.Combine(Init.PathStr, "SaveLayout.txt"))
        End Try
    End Sub

    <Fact>
    Public Sub RemoveSeriesFilterEmptiesTheFilter()
        Dim Main As Start = Exchange.LogOn()
        Dim FileName As String = Path.Combine(Init.PathStr, "Series_Filter.txt")
        File.WriteAllText(FileName, "1001" & vbCrLf)
        Main.RemoveSeriesFilterToolStripMenuItem.PerformClick()
        Assert.Equal("", File.ReadAllText(FileName))
    End Sub

    ' The tool button's Checked is what the trade confirmations read before printing a slip.
    <Fact>
    Public Sub PrintTradesOnlineSwitchesTradePrinting()
        Dim Main As Start = Exchange.LogOn()
        Dim Was As Boolean = Main.ToolStripButton1.Checked
        Main.PrintTradeOnlineToolStripMenuItem.PerformClick()
        Assert.NotEqual(Was, Main.ToolStripButton1.Checked)
        Main.PrintTradeOnlineToolStripMenuItem.PerformClick()
        Assert.Equal(Was, Main.ToolStripButton1.Checked)
        Assert.Equal(Was, Main.PrintTradeOnlineToolStripMenuItem.Checked)
    End Sub

    ' Window > Tile Vertical puts the windows side by side, Tile Horizontal one above the other,
    ' Cascade each lower and further right than the one before.
    <Fact>
    Public Sub WindowMenuArrangesTheWindows()
        Dim Main As Start = Exchange.LogOn()
        Main.ProductMasterToolStripMenuItem.PerformClick()
        Main.SeriesMasterToolStripMenuItem.PerformClick()
        Try
            Dim A As Form = Forms.frmQR_ProductMaster, B As Form = Forms.frmQR_SeriesMaster
            Main.TileVerticalToolStripMenuItem.PerformClick()
            Assert.Equal(A.Top, B.Top)
            Assert.NotEqual(A.Left, B.Left)
            Main.TileHorizontalToolStripMenuItem.PerformClick()
            Assert.Equal(A.Left, B.Left)
            Assert.NotEqual(A.Top, B.Top)
            Main.CascadeToolStripMenuItem.PerformClick()
            Assert.True(A.Top <> B.Top And A.Left <> B.Left And (A.Top < B.Top) = (A.Left < B.Left))
        Finally
            Forms.frmQR_ProductMaster.Close()
            Forms.frmQR_SeriesMaster.Close()
        End Try
    End Sub

End Class
