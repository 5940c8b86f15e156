' Settings, lock, help, profile and window jobs. Files go to a folder of their own through
' Init.PathStr; DefSet.xml is the one the program ships.
Public Class SettingsTests

    Private Function NewPathWithDefSet() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "SettingsTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DefSet.xml"), Path.Combine(dir, "DefSet.xml"))
        Init.PathStr = dir
        Return dir
    End Function

    Private Function SavedHost1() As SELDAREX.Utility.Def_Setting
        Return New SELDAREX.Utility.DefaultSettings().GetElementByName("HOST1")
    End Function

    <Fact>
    Public Sub SystemSettingsAreSavedAndReadAtTheNextStart()
        NewPathWithDefSet()
        Init.ServerType = Init.eCurrEvnt.PRODUCTION_SERVER
        Dim Settings As New SELDAREX.Utility.DefaultSettings
        Settings.ReadSettings()
        Dim Row As Integer = 0
        While CType(Settings.DefDet(Row), SELDAREX.Utility.Def_Setting).ParameterTag <> "HOST1"
            Row += 1
        End While

        Dim frm As New frmDefaultTagSet
        frm.Show()
        frm.MainGrid.ActiveSheet.Cells(Row, frmDefaultTagSet.cMainGrid.TestServer).Text = "localhost"
        frm.rbTest.Checked = True
        frm.btnSave.PerformClick()

        Assert.True(frm.IsDisposed)
        Assert.Equal("localhost", SavedHost1().DefVal_TestServer)
        Init.ServerType = Init.eCurrEvnt.PRODUCTION_SERVER
        Init.TNMCE_Central_Trading_Server_IP = ""
        SELDAREX.Utility.ReadDefTagSetXMLFile()
        Assert.True(Init.ServerType = Init.eCurrEvnt.TEST_SERVER)
        Assert.Equal("localhost", Init.TNMCE_Central_Trading_Server_IP)
    End Sub

    <Fact>
    Public Sub AllocatorAddressTypedInIsTriedAndSaved()
        NewPathWithDefSet()
        Dim Allocator As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Allocator.Start()
        Init.ServerType = Init.eCurrEvnt.PRODUCTION_SERVER
        Dim Settings As New SELDAREX.Utility.DefaultSettings
        Settings.GetElementByName("HOST1").DefVal_ProdServer = ""
        Settings.WriteSettings()
        Init.IXTAVEL_Central_Trading_Server_URL = "cts.invalid"
        Init.IXTAVEL_Central_Trading_Server_IP = ""
        Init.Port_Allocator_Port_No = CType(Allocator.LocalEndpoint, Net.IPEndPoint).Port
        ' Answers the address dialog once OpenPMBConnection shows it.
        Dim Answer As New Timer With {.Interval = 50}
        AddHandler Answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is frmCTSConnIP Then
                                            Answer.Stop()
                                            CType(f, frmCTSConnIP).txtCTSIPAddress.Text = "127.0.0.1"
                                            CType(f, frmCTSConnIP).OK.PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        Answer.Start()
        Dim st As New Start
        Try
            Assert.True(st.OpenPMBConnection())
            Assert.Equal("127.0.0.1", Init.IXTAVEL_Central_Trading_Server_IP)
            Assert.Equal("127.0.0.1", SavedHost1().DefVal_ProdServer)
        Finally
            Answer.Dispose()
            st.Dispose()
            Allocator.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub LockRefusesAWrongPasswordAndOpensOnTheRightOne()
        Init.PWStr = "trader1"
        Dim frm As New frmLockWS
        frm.Show()
        frm.txtPassword.Text = "trader2"
        frm.btnUnlock.PerformClick()
        frm.Close()
        Assert.False(frm.IsDisposed)
        Assert.True(frm.Visible)

        frm.txtPassword.Text = "trader1"
        frm.btnUnlock.PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim frm As New frmAbout
        frm.Show()
        Assert.Contains(Init.VersionId & Init.BetaStr, frm.lblVersion.Text)
        frm.Close()
    End Sub

    ' The main menu's keys are listed as the menu stands for the session: items the menu
    ' options hide are left out.
    <Fact>
    Public Sub ShortcutsListTheMainMenuKeysShown()
        Global.SELDAREX.My.MyProject.Forms.Start.SetMenuOption(False)
        Dim frm As New frmShortcuts
        frm.Show()
        Dim Rows As New List(Of String)
        With frm.MainGrid.ActiveSheet
            For i As Integer = 0 To .RowCount - 1
                Rows.Add(.Cells(i, 0).Text & "|" & .Cells(i, 1).Text & "|" & .Cells(i, 2).Text)
            Next
        End With
        frm.Close()
        Assert.Contains("Main window|F4|Market Watch", Rows)
        Assert.DoesNotContain("Main window|Ctrl+U|Market Watch Query", Rows)
        Assert.Contains("Market Watch|F1 or +|Buy order for the selected contract", Rows)
    End Sub

    <Fact>
    Public Sub DebugCountersStartAgainFromZero()
        Start.Var1 = 3 : Start.Var2 = 3 : Start.Var3 = 3 : Start.Var4 = 3
        Dim frm As New Form1
        frm.Show()
        Assert.Equal("3", frm.lblVar1.Text)
        frm.ResetVar()
        Assert.Equal(New Integer() {0, 0, 0, 0}, New Integer() {Start.Var1, Start.Var2, Start.Var3, Start.Var4})
        Assert.Equal("0", frm.lblVar4.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub SavedLayoutKeepsTheTickersUntilSaveLayoutIsUnchecked()
        NewPathWithDefSet()
        Using st As New Start
            st.SaveLayoutOnExitToolStripMenuItem.PerformClick()
            st.MarketTradesTickerToolStripMenuItem.PerformClick()
            st.SaveLayoutToFile()
        End Using
        Using st As New Start
            st.ReadLayoutSetFromFile()
            Assert.True(st.SaveLayoutOnExitToolStripMenuItem.Checked)
            Assert.True(st.MarketTradesTickerToolStripMenuItem.Checked)
            Assert.False(st.SelfTickerToolStripMenuItem.Checked)
            st.SaveLayoutOnExitToolStripMenuItem.PerformClick()
        End Using
        Using st As New Start
            st.ReadLayoutSetFromFile()
            Assert.False(st.SaveLayoutOnExitToolStripMenuItem.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveSeriesFilterEmptiesTheFilter()
        Dim dir As String = NewPathWithDefSet()
        File.WriteAllText(Path.Combine(dir, "Series_Filter.txt"), "GOLD" & vbCrLf)
        Using st As New Start
            st.RemoveSeriesFilterToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("", File.ReadAllText(Path.Combine(dir, "Series_Filter.txt")))
    End Sub

    ' The tool button's Checked is what the trade confirmations read before printing a slip.
    <Fact>
    Public Sub PrintTradesOnlineSwitchesTradePrinting()
        Using st As New Start
            st.PrintTradeOnlineToolStripMenuItem.PerformClick()
            Assert.True(st.ToolStripButton1.Checked)
            st.PrintTradeOnlineToolStripMenuItem.PerformClick()
            Assert.False(st.ToolStripButton1.Checked)
            Assert.False(st.PrintTradeOnlineToolStripMenuItem.Checked)
        End Using
    End Sub

End Class
