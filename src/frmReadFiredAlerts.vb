''' <summary>
''' Lists the alerts fired since the workstation started, as Utility.FiredAlertWriteToFile appends
''' them to FiredAlert.txt (one line per fired rule: time, product code and the rule met).
''' </summary>
Public Class frmReadFiredAlerts

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmReadFiredAlerts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tmpFile As String = Init.PathStr & "\FiredAlert.txt"

        Call SetColor()
        ' Start_Shown empties the file, so a missing file means no alert has fired.
        If My.Computer.FileSystem.FileExists(tmpFile) Then
            txtFiredAlerts.Text = My.Computer.FileSystem.ReadAllText(tmpFile)
        End If
        txtFiredAlerts.SelectionStart = 0
    End Sub

    ''' <summary>
    ''' Always returns True.
    ''' </summary>
    Function SetColor() As Boolean
        Panel2.BackColor = clsCustColor.ActionHeaderBar_BackColor
        Label5.ForeColor = clsCustColor.Label_Heading_ForeColor

        txtFiredAlerts.ForeColor = clsCustColor.Text_ForeColor
        txtFiredAlerts.BackColor = clsCustColor.Text_BackColor

        Panel3.BackColor = clsCustColor.ActionBar_BackColor
        btnCancel.ForeColor = clsCustColor.ActionButton_ForeColor
        btnCancel.BackColor = clsCustColor.ActionButton_BackColor

        Return True
    End Function
End Class
