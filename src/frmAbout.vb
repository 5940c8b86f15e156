''' <summary>
''' Help > About: the program's name and the version the title bar shows.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "Version " & Init.VersionId & Init.BetaStr
        lblProduct.ForeColor = clsCustColor.Para_Label_ForeColor
        lblVersion.ForeColor = clsCustColor.Para_Label_ForeColor
        OK.ForeColor = clsCustColor.Reg_Button_ForeColor
        OK.BackColor = clsCustColor.Reg_Button_BackColor
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.Close()
    End Sub

End Class
