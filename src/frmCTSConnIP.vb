''' <summary>
''' Asked by OpenPMBConnection when the port allocator (CTS) can't be reached. The caller sets
''' CTSIPAddress to the saved address before ShowDialog and reads it afterwards: Connect keeps the
''' edited address, Cancel leaves the one the caller set.
''' </summary>
Public Class frmCTSConnIP
    Private CTSIPAddressStr As String = ""

    Public Property CTSIPAddress() As String
        Get
            Return CTSIPAddressStr
        End Get
        Set(ByVal value As String)
            CTSIPAddressStr = value
            txtCTSIPAddress.Text = value
        End Set
    End Property

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        CTSIPAddressStr = txtCTSIPAddress.Text.Trim
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub frmCTSConnIP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetColor()
    End Sub

    Private Sub frmCTSConnIP_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtCTSIPAddress.Focus()
        txtCTSIPAddress.SelectAll()
    End Sub

    Public Function SetColor() As Boolean
        lblMessage.ForeColor = clsCustColor.Para_Label_ForeColor
        lblMessage.BackColor = clsCustColor.Para_Label_BackColor
        lblCTSIPAddress.ForeColor = clsCustColor.Para_Label_ForeColor
        lblCTSIPAddress.BackColor = clsCustColor.Para_Label_BackColor

        OK.ForeColor = clsCustColor.Reg_Button_ForeColor
        OK.BackColor = clsCustColor.Reg_Button_BackColor
        Cancel.ForeColor = clsCustColor.Reg_Button_ForeColor
        Cancel.BackColor = clsCustColor.Reg_Button_BackColor

        txtCTSIPAddress.ForeColor = clsCustColor.Text_ForeColor
        txtCTSIPAddress.BackColor = clsCustColor.Text_BackColor

        Return True
    End Function

End Class
