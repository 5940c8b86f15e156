Imports SELDAREX

Public Class LogonTests

    <Fact>
    Public Sub LogOnDownloadsTheMastersAndOpensTheMenus()
        Dim Main As Start = Exchange.LogOn()
        Assert.Equal("TM01", Init.TraderCd)
        Assert.True(Init.SeriesArr.Length > 1)
        Assert.True(Main.PlaceBuyOrdersToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithTheServersMessage()
        Exchange.MainWindow()
        If Init.LogOnStatus = Init.eLogOnStatus.LOGGED_ON Then Exchange.LogOff()
        Assert.Equal("Invalid Password", Exchange.TryLogOn("TM01", "wrong"))
        Assert.NotEqual(Init.eLogOnStatus.LOGGED_ON, Init.LogOnStatus)
    End Sub

End Class
