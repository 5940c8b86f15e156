''' <summary>
''' Shows the full text of one exchange message. frmNewsHeadLines fills TxtNewsDet from the news
''' details reply and opens this window modally.
''' </summary>
Public Class frmNewsDetails

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmNewsDetails_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call SetColor()
    End Sub

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        Label5.ForeColor = clsCustColor.Label_Heading_ForeColor

        TxtNewsDet.ForeColor = clsCustColor.Text_ForeColor
        TxtNewsDet.BackColor = clsCustColor.Text_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        Return True
    End Function
End Class
