<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangePW
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents txtOldPW As System.Windows.Forms.TextBox
    Friend WithEvents txtReNewPW As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangePW))
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.txtOldPW = New System.Windows.Forms.TextBox()
        Me.txtReNewPW = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNewPW = New System.Windows.Forms.TextBox()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.UsernameLabel.Location = New System.Drawing.Point(3, 110)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(170, 26)
        Me.UsernameLabel.TabIndex = 0
        Me.UsernameLabel.Text = "&Old Password"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 184)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(170, 26)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "&Retype New Password"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtOldPW
        '
        Me.txtOldPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOldPW.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.txtOldPW.Location = New System.Drawing.Point(180, 112)
        Me.txtOldPW.MaxLength = 15
        Me.txtOldPW.Name = "txtOldPW"
        Me.txtOldPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOldPW.Size = New System.Drawing.Size(151, 24)
        Me.txtOldPW.TabIndex = 1
        '
        'txtReNewPW
        '
        Me.txtReNewPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReNewPW.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.txtReNewPW.Location = New System.Drawing.Point(180, 188)
        Me.txtReNewPW.MaxLength = 15
        Me.txtReNewPW.Name = "txtReNewPW"
        Me.txtReNewPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReNewPW.Size = New System.Drawing.Size(151, 24)
        Me.txtReNewPW.TabIndex = 5
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.Color.WhiteSmoke
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OK.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.OK.Location = New System.Drawing.Point(92, 224)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(146, 27)
        Me.OK.TabIndex = 6
        Me.OK.Text = "Change &Password"
        Me.OK.UseVisualStyleBackColor = False
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.Color.Black
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cancel.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.Cancel.ForeColor = System.Drawing.Color.White
        Me.Cancel.Location = New System.Drawing.Point(246, 224)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(86, 27)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "&Cancel"
        Me.Cancel.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.Label1.Location = New System.Drawing.Point(3, 146)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(170, 26)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "&New Password"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNewPW
        '
        Me.txtNewPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNewPW.Font = New System.Drawing.Font("Arial", 10.8!)
        Me.txtNewPW.Location = New System.Drawing.Point(180, 150)
        Me.txtNewPW.MaxLength = 15
        Me.txtNewPW.Name = "txtNewPW"
        Me.txtNewPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPW.Size = New System.Drawing.Size(151, 24)
        Me.txtNewPW.TabIndex = 3
        '
        'lblReplyText
        '
        Me.lblReplyText.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReplyText.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplyText.ForeColor = System.Drawing.Color.Blue
        Me.lblReplyText.Location = New System.Drawing.Point(21, 266)
        Me.lblReplyText.Name = "lblReplyText"
        Me.lblReplyText.Size = New System.Drawing.Size(380, 19)
        Me.lblReplyText.TabIndex = 18
        Me.lblReplyText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReplyImage
        '
        Me.lblReplyImage.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyImage.Image = CType(resources.GetObject("lblReplyImage.Image"), System.Drawing.Image)
        Me.lblReplyImage.Location = New System.Drawing.Point(0, 266)
        Me.lblReplyImage.Name = "lblReplyImage"
        Me.lblReplyImage.Size = New System.Drawing.Size(21, 19)
        Me.lblReplyImage.TabIndex = 17
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackgroundImage = CType(resources.GetObject("LogoPictureBox.BackgroundImage"), System.Drawing.Image)
        Me.LogoPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LogoPictureBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.LogoPictureBox.Image = Global.SELDAREX.My.Resources.Resources.login
        Me.LogoPictureBox.InitialImage = Nothing
        Me.LogoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.LogoPictureBox.Margin = New System.Windows.Forms.Padding(0)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(401, 101)
        Me.LogoPictureBox.TabIndex = 19
        Me.LogoPictureBox.TabStop = False
        '
        'frmChangePW
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Beige
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(401, 287)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.lblReplyText)
        Me.Controls.Add(Me.lblReplyImage)
        Me.Controls.Add(Me.txtNewPW)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.txtReNewPW)
        Me.Controls.Add(Me.txtOldPW)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangePW"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Password"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNewPW As System.Windows.Forms.TextBox
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
End Class
