''' <summary>
''' Debugging window (Ctrl+Alt+I on the main window): the broadcast counters Start.Var1 to Var4,
''' counted by the main window's and the market watches' broadcast handlers. A market watch
''' starts them again from zero through ResetVar when it is shown.
''' </summary>
Public Class Form1

    Public Sub ResetVar()
        Start.Var1 = 0
        Start.Var2 = 0
        Start.Var3 = 0
        Start.Var4 = 0
        ShowVar()
    End Sub

    Private Sub ShowVar()
        lblVar1.Text = Start.Var1.ToString
        lblVar2.Text = Start.Var2.ToString
        lblVar3.Text = Start.Var3.ToString
        lblVar4.Text = Start.Var4.ToString
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowVar()
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ShowVar()
    End Sub

End Class
