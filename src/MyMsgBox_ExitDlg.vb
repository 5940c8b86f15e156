''' <summary>
''' Exit confirmation that records in SelButton which button closed it: 1 for log off and exit, 2
''' for exit anyway, 3 for cancel.
''' </summary>
Public Class MyMsgBox_ExitDlg
    ''' <summary>
    ''' Closing the form without a button keeps the current value, which starts at 1.
    ''' </summary>
    Public SelButton As Integer = 1

    Private Sub MyMsgBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub btnLogoffAndExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogoffAndExit.Click
        SelButton = 1
        Me.Close()
    End Sub

    Private Sub btnExitAnyway_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitAnyway.Click
        SelButton = 2
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        SelButton = 3
        Me.Close()
    End Sub
End Class
