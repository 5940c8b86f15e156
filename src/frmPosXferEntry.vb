Option Explicit On 

Public Class frmPosXferEntry

    Private Sub frmPosXferEntry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call getFormPosition(Me)
    End Sub

    Private Sub frmPosXferEntry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Close raises FormClosing, so Escape also runs getFormPosition.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmPosXferEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load runs before the form is first shown.
        Call setFormPosition(Me)
    End Sub

End Class
