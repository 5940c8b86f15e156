<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderMod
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderMod))
        Dim EmptyBorder3 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder4 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder1 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder2 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.chkAlertSetting = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnLimit = New System.Windows.Forms.Button()
        Me.chkSubmit2Batch = New System.Windows.Forms.CheckBox()
        Me.ipProtPrice = New FarPoint.Win.Input.FpDouble()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ipNoDays = New FarPoint.Win.Input.FpInteger()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbRetention = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ipOrdPrice = New FarPoint.Win.Input.FpDouble()
        Me.ipOrdQty = New FarPoint.Win.Input.FpInteger()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TLP = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblClientCode = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cmbOptionType = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cmbStrikePrice = New System.Windows.Forms.ComboBox()
        Me.lblAssetCode = New System.Windows.Forms.Label()
        Me.lblProdType = New System.Windows.Forms.Label()
        Me.lblMaturity = New System.Windows.Forms.Label()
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
        Me.lblReplyText.Size = New System.Drawing.Size(954, 19)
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
        'chkAlertSetting
        '
        Me.chkAlertSetting.FlatAppearance.CheckedBackColor = System.Drawing.Color.Yellow
        Me.chkAlertSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAlertSetting.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.chkAlertSetting.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chkAlertSetting.Location = New System.Drawing.Point(718, 52)
        Me.chkAlertSetting.Name = "chkAlertSetting"
        Me.chkAlertSetting.Size = New System.Drawing.Size(106, 21)
        Me.chkAlertSetting.TabIndex = 73
        Me.chkAlertSetting.Text = "Alert Settings"
        Me.chkAlertSetting.UseVisualStyleBackColor = True
        Me.chkAlertSetting.Visible = False
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Location = New System.Drawing.Point(533, 37)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(47, 13)
        Me.Label17.TabIndex = 69
        Me.Label17.Text = "Type"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.btnInfo)
        Me.Panel2.Controls.Add(Me.btnRefresh)
        Me.Panel2.Controls.Add(Me.btnLimit)
        Me.Panel2.Location = New System.Drawing.Point(701, 8)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(287, 36)
        Me.Panel2.TabIndex = 75
        '
        'btnInfo
        '
        Me.btnInfo.BackColor = System.Drawing.SystemColors.Control
        Me.btnInfo.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnInfo.Location = New System.Drawing.Point(168, 7)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(108, 23)
        Me.btnInfo.TabIndex = 46
        Me.btnInfo.Text = "Show &Information"
        Me.btnInfo.UseVisualStyleBackColor = False
        Me.btnInfo.Visible = False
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
        'chkSubmit2Batch
        '
        Me.chkSubmit2Batch.FlatAppearance.CheckedBackColor = System.Drawing.Color.Yellow
        Me.chkSubmit2Batch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSubmit2Batch.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.chkSubmit2Batch.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chkSubmit2Batch.Location = New System.Drawing.Point(871, 52)
        Me.chkSubmit2Batch.Name = "chkSubmit2Batch"
        Me.chkSubmit2Batch.Size = New System.Drawing.Size(116, 21)
        Me.chkSubmit2Batch.TabIndex = 74
        Me.chkSubmit2Batch.Text = "Submit to Batch"
        Me.chkSubmit2Batch.UseVisualStyleBackColor = True
        Me.chkSubmit2Batch.Visible = False
        '
        'ipProtPrice
        '
        Me.ipProtPrice.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipProtPrice.AllowClipboardKeys = True
        Me.ipProtPrice.AutoHeight = False
        Me.ipProtPrice.Border = EmptyBorder3
        Me.ipProtPrice.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipProtPrice.DecimalPlaces = 4
        Me.ipProtPrice.DecimalSeparator = "."
        Me.ipProtPrice.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.End
        Me.ipProtPrice.FixedPoint = True
        Me.ipProtPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipProtPrice.Location = New System.Drawing.Point(605, 53)
        Me.ipProtPrice.MarginRight = 2
        Me.ipProtPrice.MarginTop = 3
        Me.ipProtPrice.Name = "ipProtPrice"
        Me.ipProtPrice.NumberGroupSeparator = ","
        Me.ipProtPrice.Size = New System.Drawing.Size(99, 21)
        Me.ipProtPrice.TabIndex = 72
        Me.ipProtPrice.Text = "0"
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label13.Location = New System.Drawing.Point(602, 37)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(99, 13)
        Me.Label13.TabIndex = 71
        Me.Label13.Text = "Trigger Price"
        '
        'ipNoDays
        '
        Me.ipNoDays.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipNoDays.AllowClipboardKeys = True
        Me.ipNoDays.AutoHeight = False
        Me.ipNoDays.Border = EmptyBorder4
        Me.ipNoDays.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipNoDays.ButtonWidth = 15
        Me.ipNoDays.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.End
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
        Me.cmbRetention.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbRetention.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRetention.FormattingEnabled = True
        Me.cmbRetention.Items.AddRange(New Object() {"GFD", "GTC", "GTD"})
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
        Me.Label8.Location = New System.Drawing.Point(586, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 57
        Me.Label8.Text = "Price"
        '
        'ipOrdPrice
        '
        Me.ipOrdPrice.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipOrdPrice.AllowClipboardKeys = True
        Me.ipOrdPrice.AutoHeight = False
        Me.ipOrdPrice.Border = EmptyBorder1
        Me.ipOrdPrice.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipOrdPrice.DecimalPlaces = 4
        Me.ipOrdPrice.DecimalSeparator = "."
        Me.ipOrdPrice.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.End
        Me.ipOrdPrice.FixedPoint = True
        Me.ipOrdPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdPrice.Location = New System.Drawing.Point(586, 15)
        Me.ipOrdPrice.MarginRight = 2
        Me.ipOrdPrice.MarginTop = 3
        Me.ipOrdPrice.Name = "ipOrdPrice"
        Me.ipOrdPrice.NumberGroupSeparator = ","
        Me.ipOrdPrice.Size = New System.Drawing.Size(110, 21)
        Me.ipOrdPrice.TabIndex = 57
        Me.ipOrdPrice.Text = "0"
        '
        'ipOrdQty
        '
        Me.ipOrdQty.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipOrdQty.AllowClipboardKeys = True
        Me.ipOrdQty.AutoHeight = False
        Me.ipOrdQty.Border = EmptyBorder2
        Me.ipOrdQty.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdQty.ButtonWidth = 15
        Me.ipOrdQty.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.End
        Me.ipOrdQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdQty.Location = New System.Drawing.Point(519, 15)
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
        Me.Label7.Location = New System.Drawing.Point(516, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 200
        Me.Label7.Text = "Quantity"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label6.Location = New System.Drawing.Point(231, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 13)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Maturity"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label5.Location = New System.Drawing.Point(150, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 49
        Me.Label5.Text = "Product Type"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Asset Code"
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
        Me.TLP.Size = New System.Drawing.Size(996, 117)
        Me.TLP.TabIndex = 49
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lblClientCode)
        Me.Panel5.Controls.Add(Me.Label21)
        Me.Panel5.Controls.Add(Me.cmbOptionType)
        Me.Panel5.Controls.Add(Me.Label20)
        Me.Panel5.Controls.Add(Me.cmbStrikePrice)
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.Label2)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.lblReplyText)
        Me.Panel5.Controls.Add(Me.lblReplyImage)
        Me.Panel5.Controls.Add(Me.chkAlertSetting)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.Label17)
        Me.Panel5.Controls.Add(Me.ipOrdQty)
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Controls.Add(Me.ipOrdPrice)
        Me.Panel5.Controls.Add(Me.chkSubmit2Batch)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Controls.Add(Me.Label9)
        Me.Panel5.Controls.Add(Me.Label13)
        Me.Panel5.Controls.Add(Me.ipNoDays)
        Me.Panel5.Controls.Add(Me.Label12)
        Me.Panel5.Controls.Add(Me.cmbRetention)
        Me.Panel5.Controls.Add(Me.Label11)
        Me.Panel5.Controls.Add(Me.lblAssetCode)
        Me.Panel5.Controls.Add(Me.lblProdType)
        Me.Panel5.Controls.Add(Me.lblMaturity)
        Me.Panel5.Controls.Add(Me.lblClientType)
        Me.Panel5.Controls.Add(Me.lblOrdType)
        Me.Panel5.Controls.Add(Me.lblTranType)
        Me.Panel5.Controls.Add(Me.ipProtPrice)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 3)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(990, 108)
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
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label21.Location = New System.Drawing.Point(425, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(85, 13)
        Me.Label21.TabIndex = 80
        Me.Label21.Text = "Option Type"
        '
        'cmbOptionType
        '
        Me.cmbOptionType.Enabled = False
        Me.cmbOptionType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOptionType.FormattingEnabled = True
        Me.cmbOptionType.Location = New System.Drawing.Point(428, 15)
        Me.cmbOptionType.Name = "cmbOptionType"
        Me.cmbOptionType.Size = New System.Drawing.Size(82, 21)
        Me.cmbOptionType.Sorted = True
        Me.cmbOptionType.TabIndex = 55
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label20.Location = New System.Drawing.Point(322, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(85, 13)
        Me.Label20.TabIndex = 78
        Me.Label20.Text = "Strike Price"
        '
        'cmbStrikePrice
        '
        Me.cmbStrikePrice.Enabled = False
        Me.cmbStrikePrice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbStrikePrice.FormattingEnabled = True
        Me.cmbStrikePrice.Location = New System.Drawing.Point(325, 15)
        Me.cmbStrikePrice.Name = "cmbStrikePrice"
        Me.cmbStrikePrice.Size = New System.Drawing.Size(97, 21)
        Me.cmbStrikePrice.Sorted = True
        Me.cmbStrikePrice.TabIndex = 54
        '
        'lblAssetCode
        '
        Me.lblAssetCode.BackColor = System.Drawing.Color.White
        Me.lblAssetCode.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAssetCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAssetCode.Location = New System.Drawing.Point(4, 15)
        Me.lblAssetCode.Name = "lblAssetCode"
        Me.lblAssetCode.Size = New System.Drawing.Size(144, 21)
        Me.lblAssetCode.TabIndex = 201
        Me.lblAssetCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProdType
        '
        Me.lblProdType.BackColor = System.Drawing.Color.White
        Me.lblProdType.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProdType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblProdType.Location = New System.Drawing.Point(153, 15)
        Me.lblProdType.Name = "lblProdType"
        Me.lblProdType.Size = New System.Drawing.Size(75, 21)
        Me.lblProdType.TabIndex = 202
        Me.lblProdType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMaturity
        '
        Me.lblMaturity.BackColor = System.Drawing.Color.White
        Me.lblMaturity.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaturity.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblMaturity.Location = New System.Drawing.Point(234, 15)
        Me.lblMaturity.Name = "lblMaturity"
        Me.lblMaturity.Size = New System.Drawing.Size(82, 21)
        Me.lblMaturity.TabIndex = 203
        Me.lblMaturity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.lblOrdType.Location = New System.Drawing.Point(537, 53)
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
        'frmOrderMod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.MediumBlue
        Me.ClientSize = New System.Drawing.Size(996, 117)
        Me.Controls.Add(Me.TLP)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmOrderMod"
        Me.Opacity = 0.9R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Order Entry"
        Me.Panel2.ResumeLayout(False)
        Me.TLP.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents chkAlertSetting As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents chkSubmit2Batch As System.Windows.Forms.CheckBox
    Friend WithEvents ipProtPrice As FarPoint.Win.Input.FpDouble
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ipNoDays As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbRetention As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpDouble
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TLP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbOptionType As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmbStrikePrice As System.Windows.Forms.ComboBox
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents lblAssetCode As System.Windows.Forms.Label
    Friend WithEvents lblProdType As System.Windows.Forms.Label
    Friend WithEvents lblMaturity As System.Windows.Forms.Label
    Friend WithEvents lblClientType As System.Windows.Forms.Label
    Friend WithEvents lblOrdType As System.Windows.Forms.Label
    Friend WithEvents lblTranType As System.Windows.Forms.Label
    Friend WithEvents lblClientCode As System.Windows.Forms.Label
End Class
