''' <summary>
''' Institutional Client Transfer - Prepare. The window of frmNErrClientwisePosition_New (the
''' positions, the Modify/Accept panel and Submit to Batch) without its submit grid and the buttons
''' that send from it: the batch file written here is sent from frmNErrDeliverySubmit.
''' </summary>
Public Class frmNErrClientwisePosition
    Inherits frmNErrClientwisePosition_New

    Public Sub New()
        MyBase.New()
        Me.Name = "frmNErrClientwisePosition"
        Me.Text = "Institutional Client Transfer - Prepare"
        ' Row 2 of the layout holds the submit grid.
        TableLayoutPanel1.RowStyles(2).Height = 0
        Panel5.Visible = False
        btnSubmit.Visible = False
        BtnSubmitAll.Visible = False
        Me.ClientSize = New System.Drawing.Size(702, 350)
    End Sub

End Class
