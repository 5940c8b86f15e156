<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCTSConnIP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblCTSIPAddress = New System.Windows.Forms.Label()
        Me.txtCTSIPAddress = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.lblMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(356, 42)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Connection to CTS failed. Enter the CTS IP address to try again."
        '
        'lblCTSIPAddress
        '
        Me.lblCTSIPAddress.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.lblCTSIPAddress.Location = New System.Drawing.Point(12, 58)
        Me.lblCTSIPAddress.Name = "lblCTSIPAddress"
        Me.lblCTSIPAddress.Size = New System.Drawing.Size(150, 26)
        Me.lblCTSIPAddress.TabIndex = 1
        Me.lblCTSIPAddress.Text = "CTS IP &Address"
        Me.lblCTSIPAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCTSIPAddress
        '
        Me.txtCTSIPAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCTSIPAddress.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.txtCTSIPAddress.Location = New System.Drawing.Point(168, 60)
        Me.txtCTSIPAddress.MaxLength = 15
        Me.txtCTSIPAddress.Name = "txtCTSIPAddress"
        Me.txtCTSIPAddress.Size = New System.Drawing.Size(151, 24)
        Me.txtCTSIPAddress.TabIndex = 2
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.Color.WhiteSmoke
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.OK.Location = New System.Drawing.Point(168, 98)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(106, 27)
        Me.OK.TabIndex = 3
        Me.OK.Text = "C&onnect"
        Me.OK.UseVisualStyleBackColor = False
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.Color.Black
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.Cancel.ForeColor = System.Drawing.Color.White
        Me.Cancel.Location = New System.Drawing.Point(282, 98)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(86, 27)
        Me.Cancel.TabIndex = 4
        Me.Cancel.Text = "&Cancel"
        Me.Cancel.UseVisualStyleBackColor = False
        '
        'frmCTSConnIP
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Beige
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(380, 137)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.txtCTSIPAddress)
        Me.Controls.Add(Me.lblCTSIPAddress)
        Me.Controls.Add(Me.lblMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCTSConnIP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CTS Connection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblCTSIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtCTSIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
End Class
