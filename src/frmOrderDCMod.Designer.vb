<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderDCMod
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderDCMod))
        Dim EmptyBorder1 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder2 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder3 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnLimit = New System.Windows.Forms.Button()
        Me.ipNoDays = New FarPoint.Win.Input.FpInteger()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbRetention = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ipOrdPrice = New FarPoint.Win.Input.FpCurrency()
        Me.ipOrdQty = New FarPoint.Win.Input.FpInteger()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TLP = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblClientCode = New System.Windows.Forms.Label()
        Me.lblDCCode = New System.Windows.Forms.Label()
        Me.lblFCCode = New System.Windows.Forms.Label()
        Me.lblClientType = New System.Windows.Forms.Label()
        Me.lblOrdType = New System.Windows.Forms.Label()
        Me.lblTranType = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.TLP.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(426, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "Order Type"
        '
        'lblReplyText
        '
        Me.lblReplyText.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReplyText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplyText.ForeColor = System.Drawing.Color.Blue
        Me.lblReplyText.Location = New System.Drawing.Point(25, 81)
        Me.lblReplyText.Name = "lblReplyText"
        Me.lblReplyText.Size = New System.Drawing.Size(744, 19)
        Me.lblReplyText.TabIndex = 77
        Me.lblReplyText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReplyImage
        '
        Me.lblReplyImage.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyImage.Image = CType(resources.GetObject("lblReplyImage.Image"), System.Drawing.Image)
        Me.lblReplyImage.Location = New System.Drawing.Point(5, 81)
        Me.lblReplyImage.Name = "lblReplyImage"
        Me.lblReplyImage.Size = New System.Drawing.Size(21, 19)
        Me.lblReplyImage.TabIndex = 76
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Location = New System.Drawing.Point(523, 37)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(47, 13)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = "Type"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.btnRefresh)
        Me.Panel2.Controls.Add(Me.btnLimit)
        Me.Panel2.Location = New System.Drawing.Point(597, 8)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(172, 36)
        Me.Panel2.TabIndex = 75
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefresh.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(96, 7)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(66, 23)
        Me.btnRefresh.TabIndex = 45
        Me.btnRefresh.Text = "&Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnLimit
        '
        Me.btnLimit.BackColor = System.Drawing.SystemColors.Control
        Me.btnLimit.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.btnLimit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLimit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnLimit.Location = New System.Drawing.Point(14, 7)
        Me.btnLimit.Name = "btnLimit"
        Me.btnLimit.Size = New System.Drawing.Size(76, 23)
        Me.btnLimit.TabIndex = 44
        Me.btnLimit.Text = "&Submit"
        Me.btnLimit.UseVisualStyleBackColor = False
        '
        'ipNoDays
        '
        Me.ipNoDays.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Center
        Me.ipNoDays.AllowClipboardKeys = True
        Me.ipNoDays.AutoHeight = False
        Me.ipNoDays.Border = EmptyBorder1
        Me.ipNoDays.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipNoDays.ButtonWidth = 15
        Me.ipNoDays.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipNoDays.Enabled = False
        Me.ipNoDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipNoDays.Location = New System.Drawing.Point(365, 54)
        Me.ipNoDays.MarginRight = 2
        Me.ipNoDays.MarginTop = 3
        Me.ipNoDays.MaxValue = 999
        Me.ipNoDays.MinValue = 1
        Me.ipNoDays.Name = "ipNoDays"
        Me.ipNoDays.Size = New System.Drawing.Size(60, 20)
        Me.ipNoDays.TabIndex = 66
        Me.ipNoDays.Text = "1"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label12.Location = New System.Drawing.Point(362, 38)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 65
        Me.Label12.Text = "Days"
        '
        'cmbRetention
        '
        Me.cmbRetention.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRetention.Enabled = False
        Me.cmbRetention.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbRetention.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRetention.FormattingEnabled = True
        Me.cmbRetention.Items.AddRange(New Object() {"GFD"})
        Me.cmbRetention.Location = New System.Drawing.Point(284, 54)
        Me.cmbRetention.Name = "cmbRetention"
        Me.cmbRetention.Size = New System.Drawing.Size(75, 23)
        Me.cmbRetention.TabIndex = 64
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label11.Location = New System.Drawing.Point(284, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(85, 13)
        Me.Label11.TabIndex = 63
        Me.Label11.Text = "Retention"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label10.Location = New System.Drawing.Point(53, 38)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 60
        Me.Label10.Text = "Client Code"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label9.Location = New System.Drawing.Point(3, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 13)
        Me.Label9.TabIndex = 58
        Me.Label9.Text = "Cl. Type"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Location = New System.Drawing.Point(479, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 13)
        Me.Label8.TabIndex = 57
        Me.Label8.Text = "Price"
        '
        'ipOrdPrice
        '
        Me.ipOrdPrice.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Center
        Me.ipOrdPrice.AllowClipboardKeys = True
        Me.ipOrdPrice.AutoHeight = False
        Me.ipOrdPrice.Border = EmptyBorder2
        Me.ipOrdPrice.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipOrdPrice.CurrencySymbol = "$ "
        Me.ipOrdPrice.DecimalPlaces = 4
        Me.ipOrdPrice.DecimalSeparator = "."
        Me.ipOrdPrice.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipOrdPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdPrice.Location = New System.Drawing.Point(479, 15)
        Me.ipOrdPrice.MarginRight = 2
        Me.ipOrdPrice.MarginTop = 3
        Me.ipOrdPrice.MaxValue = New Decimal(New Integer() {999999900, 0, 0, 131072})
        Me.ipOrdPrice.MinValue = New Decimal(New Integer() {999999900, 0, 0, -2147352576})
        Me.ipOrdPrice.Name = "ipOrdPrice"
        Me.ipOrdPrice.NumberGroupSeparator = ","
        Me.ipOrdPrice.Size = New System.Drawing.Size(110, 21)
        Me.ipOrdPrice.TabIndex = 57
        Me.ipOrdPrice.Text = "0"
        '
        'ipOrdQty
        '
        Me.ipOrdQty.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Center
        Me.ipOrdQty.AllowClipboardKeys = True
        Me.ipOrdQty.AutoHeight = False
        Me.ipOrdQty.Border = EmptyBorder3
        Me.ipOrdQty.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdQty.ButtonWidth = 15
        Me.ipOrdQty.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipOrdQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdQty.Location = New System.Drawing.Point(366, 15)
        Me.ipOrdQty.MarginRight = 2
        Me.ipOrdQty.MarginTop = 3
        Me.ipOrdQty.MaxValue = 99999
        Me.ipOrdQty.MinValue = 0
        Me.ipOrdQty.Name = "ipOrdQty"
        Me.ipOrdQty.Size = New System.Drawing.Size(61, 20)
        Me.ipOrdQty.TabIndex = 56
        Me.ipOrdQty.Text = "0"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Location = New System.Drawing.Point(363, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 200
        Me.Label7.Text = "Quantity"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label5.Location = New System.Drawing.Point(173, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(127, 13)
        Me.Label5.TabIndex = 49
        Me.Label5.Text = "Future Contract"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Delivery Contract"
        '
        'TLP
        '
        Me.TLP.ColumnCount = 1
        Me.TLP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP.Controls.Add(Me.Panel5, 0, 0)
        Me.TLP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP.Location = New System.Drawing.Point(0, 0)
        Me.TLP.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP.Name = "TLP"
        Me.TLP.RowCount = 2
        Me.TLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TLP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TLP.Size = New System.Drawing.Size(782, 117)
        Me.TLP.TabIndex = 49
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblClientCode)
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.lblReplyText)
        Me.Panel5.Controls.Add(Me.lblReplyImage)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.Label17)
        Me.Panel5.Controls.Add(Me.ipOrdQty)
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Controls.Add(Me.ipOrdPrice)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Controls.Add(Me.Label9)
        Me.Panel5.Controls.Add(Me.ipNoDays)
        Me.Panel5.Controls.Add(Me.Label12)
        Me.Panel5.Controls.Add(Me.cmbRetention)
        Me.Panel5.Controls.Add(Me.Label11)
        Me.Panel5.Controls.Add(Me.lblDCCode)
        Me.Panel5.Controls.Add(Me.lblFCCode)
        Me.Panel5.Controls.Add(Me.lblClientType)
        Me.Panel5.Controls.Add(Me.lblOrdType)
        Me.Panel5.Controls.Add(Me.lblTranType)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(776, 108)
        Me.Panel5.TabIndex = 1
        '
        'lblClientCode
        '
        Me.lblClientCode.BackColor = System.Drawing.Color.White
        Me.lblClientCode.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblClientCode.Location = New System.Drawing.Point(54, 54)
        Me.lblClientCode.Name = "lblClientCode"
        Me.lblClientCode.Size = New System.Drawing.Size(223, 21)
        Me.lblClientCode.TabIndex = 207
        Me.lblClientCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDCCode
        '
        Me.lblDCCode.BackColor = System.Drawing.Color.White
        Me.lblDCCode.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDCCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblDCCode.Location = New System.Drawing.Point(4, 15)
        Me.lblDCCode.Name = "lblDCCode"
        Me.lblDCCode.Size = New System.Drawing.Size(166, 21)
        Me.lblDCCode.TabIndex = 201
        Me.lblDCCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFCCode
        '
        Me.lblFCCode.BackColor = System.Drawing.Color.White
        Me.lblFCCode.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFCCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblFCCode.Location = New System.Drawing.Point(176, 15)
        Me.lblFCCode.Name = "lblFCCode"
        Me.lblFCCode.Size = New System.Drawing.Size(183, 21)
        Me.lblFCCode.TabIndex = 202
        Me.lblFCCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblClientType
        '
        Me.lblClientType.BackColor = System.Drawing.Color.White
        Me.lblClientType.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblClientType.Location = New System.Drawing.Point(5, 54)
        Me.lblClientType.Name = "lblClientType"
        Me.lblClientType.Size = New System.Drawing.Size(40, 21)
        Me.lblClientType.TabIndex = 204
        Me.lblClientType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOrdType
        '
        Me.lblOrdType.BackColor = System.Drawing.Color.White
        Me.lblOrdType.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrdType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblOrdType.Location = New System.Drawing.Point(527, 53)
        Me.lblOrdType.Name = "lblOrdType"
        Me.lblOrdType.Size = New System.Drawing.Size(61, 21)
        Me.lblOrdType.TabIndex = 205
        Me.lblOrdType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTranType
        '
        Me.lblTranType.BackColor = System.Drawing.Color.White
        Me.lblTranType.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTranType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTranType.Location = New System.Drawing.Point(429, 53)
        Me.lblTranType.Name = "lblTranType"
        Me.lblTranType.Size = New System.Drawing.Size(89, 21)
        Me.lblTranType.TabIndex = 68
        Me.lblTranType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmOrderDCMod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MediumBlue
        Me.ClientSize = New System.Drawing.Size(782, 117)
        Me.Controls.Add(Me.TLP)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmOrderDCMod"
        Me.Opacity = 0.9R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Order Entry (DC)"
        Me.Panel2.ResumeLayout(False)
        Me.TLP.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents ipNoDays As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbRetention As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpCurrency
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TLP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents lblDCCode As System.Windows.Forms.Label
    Friend WithEvents lblFCCode As System.Windows.Forms.Label
    Friend WithEvents lblClientType As System.Windows.Forms.Label
    Friend WithEvents lblOrdType As System.Windows.Forms.Label
    Friend WithEvents lblTranType As System.Windows.Forms.Label
    Friend WithEvents lblClientCode As System.Windows.Forms.Label
End Class
