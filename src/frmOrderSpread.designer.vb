<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderSpread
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
        Dim EmptyBorder1 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder
        Dim EmptyBorder2 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder
        Dim EmptyBorder3 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrderSpread))
        Dim EmptyBorder4 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSeriesSell = New System.Windows.Forms.Label()
        Me.lblSeriesBuy = New System.Windows.Forms.Label()
        Me.lblSeriesName = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ipOrdQty = New FarPoint.Win.Input.FpInteger()
        Me.ipOrdPrice = New FarPoint.Win.Input.FpCurrency()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbClientType = New System.Windows.Forms.ComboBox()
        Me.cmbClientCode = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbRetention = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ipNoDays = New FarPoint.Win.Input.FpInteger()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btnLimit = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.cmbOrdType = New System.Windows.Forms.ComboBox()
        Me.chkAlertSetting = New System.Windows.Forms.CheckBox()
        Me.lblReplyText = New System.Windows.Forms.Label()
        Me.lblReplyImage = New System.Windows.Forms.Label()
        Me.ipClientCode = New FarPoint.Win.Input.FpText()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbTranType = New System.Windows.Forms.ComboBox()
        Me.lblNearMonth = New System.Windows.Forms.Label()
        Me.lblFarMonth = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lblSellAssetCode = New System.Windows.Forms.Label()
        Me.lblSellProdType = New System.Windows.Forms.Label()
        Me.lblSellMaturity = New System.Windows.Forms.Label()
        Me.lblBuyMaturity = New System.Windows.Forms.Label()
        Me.lblBuyProdType = New System.Windows.Forms.Label()
        Me.lblBuyAssestCode = New System.Windows.Forms.Label()
        Me.lblOrdPriceNear = New System.Windows.Forms.Label()
        Me.lblOrderFarPrice = New System.Windows.Forms.Label()
        Me.pnlNrMonth = New System.Windows.Forms.Panel()
        Me.pnlFrMonth = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlNrMonth.SuspendLayout()
        Me.pnlFrMonth.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 26)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Market Watch"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Panel1.Controls.Add(Me.lblSeriesSell)
        Me.Panel1.Controls.Add(Me.lblSeriesBuy)
        Me.Panel1.Controls.Add(Me.lblSeriesName)
        Me.Panel1.Location = New System.Drawing.Point(118, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(632, 23)
        Me.Panel1.TabIndex = 14
        '
        'lblSeriesSell
        '
        Me.lblSeriesSell.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSeriesSell.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSeriesSell.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeriesSell.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSeriesSell.Location = New System.Drawing.Point(413, 0)
        Me.lblSeriesSell.Name = "lblSeriesSell"
        Me.lblSeriesSell.Size = New System.Drawing.Size(186, 23)
        Me.lblSeriesSell.TabIndex = 2
        Me.lblSeriesSell.Text = "lblSeriesSell"
        Me.lblSeriesSell.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSeriesSell.Visible = False
        '
        'lblSeriesBuy
        '
        Me.lblSeriesBuy.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSeriesBuy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSeriesBuy.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeriesBuy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSeriesBuy.Location = New System.Drawing.Point(227, 0)
        Me.lblSeriesBuy.Name = "lblSeriesBuy"
        Me.lblSeriesBuy.Size = New System.Drawing.Size(186, 23)
        Me.lblSeriesBuy.TabIndex = 1
        Me.lblSeriesBuy.Text = "lblSeriesBuy"
        Me.lblSeriesBuy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSeriesBuy.Visible = False
        '
        'lblSeriesName
        '
        Me.lblSeriesName.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblSeriesName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblSeriesName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSeriesName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSeriesName.Location = New System.Drawing.Point(0, 0)
        Me.lblSeriesName.Name = "lblSeriesName"
        Me.lblSeriesName.Size = New System.Drawing.Size(227, 23)
        Me.lblSeriesName.TabIndex = 0
        Me.lblSeriesName.Text = "lblSeriesName"
        Me.lblSeriesName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label4.Location = New System.Drawing.Point(4, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Asset Code"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label5.Location = New System.Drawing.Point(97, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Product Type"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label6.Location = New System.Drawing.Point(183, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Maturity"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label7.Location = New System.Drawing.Point(6, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Quantity"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ipOrdQty
        '
        Me.ipOrdQty.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipOrdQty.AllowClipboardKeys = True
        Me.ipOrdQty.AutoHeight = False
        Me.ipOrdQty.Border = EmptyBorder1
        Me.ipOrdQty.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdQty.ButtonWidth = 15
        Me.ipOrdQty.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipOrdQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdQty.Location = New System.Drawing.Point(6, 113)
        Me.ipOrdQty.MarginRight = 2
        Me.ipOrdQty.MarginTop = 3
        Me.ipOrdQty.MaxValue = 99999
        Me.ipOrdQty.MinValue = 0
        Me.ipOrdQty.Name = "ipOrdQty"
        Me.ipOrdQty.Size = New System.Drawing.Size(61, 21)
        Me.ipOrdQty.TabIndex = 1
        Me.ipOrdQty.Text = "0"
        '
        'ipOrdPrice
        '
        Me.ipOrdPrice.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipOrdPrice.AllowClipboardKeys = True
        Me.ipOrdPrice.AutoHeight = False
        Me.ipOrdPrice.Border = EmptyBorder2
        Me.ipOrdPrice.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipOrdPrice.CurrencySymbol = "Rs.  "
        Me.ipOrdPrice.DecimalPlaces = 2
        Me.ipOrdPrice.DecimalSeparator = "."
        Me.ipOrdPrice.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipOrdPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdPrice.Location = New System.Drawing.Point(74, 113)
        Me.ipOrdPrice.MarginRight = 2
        Me.ipOrdPrice.MarginTop = 3
        Me.ipOrdPrice.MaxValue = New Decimal(New Integer() {999999900, 0, 0, 131072})
        Me.ipOrdPrice.MinValue = New Decimal(New Integer() {999999900, 0, 0, -2147352576})
        Me.ipOrdPrice.Name = "ipOrdPrice"
        Me.ipOrdPrice.NumberGroupSeparator = ","
        Me.ipOrdPrice.Size = New System.Drawing.Size(89, 21)
        Me.ipOrdPrice.TabIndex = 3
        Me.ipOrdPrice.Text = "0"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label8.Location = New System.Drawing.Point(74, 98)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Spread Price"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label9.Location = New System.Drawing.Point(170, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(52, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Cl. Type"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbClientType
        '
        Me.cmbClientType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClientType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClientType.FormattingEnabled = True
        Me.cmbClientType.Items.AddRange(New Object() {"O", "N", "I"})
        Me.cmbClientType.Location = New System.Drawing.Point(170, 113)
        Me.cmbClientType.Name = "cmbClientType"
        Me.cmbClientType.Size = New System.Drawing.Size(52, 24)
        Me.cmbClientType.TabIndex = 5
        '
        'cmbClientCode
        '
        Me.cmbClientCode.Enabled = False
        Me.cmbClientCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbClientCode.FormattingEnabled = True
        Me.cmbClientCode.Location = New System.Drawing.Point(228, 113)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(130, 24)
        Me.cmbClientCode.Sorted = True
        Me.cmbClientCode.TabIndex = 29
        Me.cmbClientCode.Visible = False
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label10.Location = New System.Drawing.Point(228, 98)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Client Code"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label11.Location = New System.Drawing.Point(365, 98)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(85, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Retention"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbRetention
        '
        Me.cmbRetention.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRetention.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbRetention.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRetention.FormattingEnabled = True
        Me.cmbRetention.Items.AddRange(New Object() {"GFD", "GTC", "GTD"})
        Me.cmbRetention.Location = New System.Drawing.Point(365, 113)
        Me.cmbRetention.Name = "cmbRetention"
        Me.cmbRetention.Size = New System.Drawing.Size(75, 24)
        Me.cmbRetention.TabIndex = 9
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label12.Location = New System.Drawing.Point(447, 98)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Days"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ipNoDays
        '
        Me.ipNoDays.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Far
        Me.ipNoDays.AllowClipboardKeys = True
        Me.ipNoDays.AutoHeight = False
        Me.ipNoDays.Border = EmptyBorder3
        Me.ipNoDays.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipNoDays.ButtonWidth = 15
        Me.ipNoDays.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipNoDays.Enabled = False
        Me.ipNoDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipNoDays.Location = New System.Drawing.Point(447, 113)
        Me.ipNoDays.MarginRight = 2
        Me.ipNoDays.MarginTop = 3
        Me.ipNoDays.MaxValue = 999
        Me.ipNoDays.MinValue = 0
        Me.ipNoDays.Name = "ipNoDays"
        Me.ipNoDays.Size = New System.Drawing.Size(60, 21)
        Me.ipNoDays.TabIndex = 11
        Me.ipNoDays.Text = "0"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.Panel2.Controls.Add(Me.Button5)
        Me.Panel2.Controls.Add(Me.btnLimit)
        Me.Panel2.Location = New System.Drawing.Point(756, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(73, 86)
        Me.Panel2.TabIndex = 43
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Button5.Location = New System.Drawing.Point(6, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(64, 23)
        Me.Button5.TabIndex = 0
        Me.Button5.Text = "&Refresh"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'btnLimit
        '
        Me.btnLimit.BackColor = System.Drawing.SystemColors.Control
        Me.btnLimit.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.btnLimit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLimit.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnLimit.Location = New System.Drawing.Point(6, 57)
        Me.btnLimit.Name = "btnLimit"
        Me.btnLimit.Size = New System.Drawing.Size(63, 23)
        Me.btnLimit.TabIndex = 1
        Me.btnLimit.Text = "&Submit"
        Me.btnLimit.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label17.Location = New System.Drawing.Point(514, 98)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(47, 13)
        Me.Label17.TabIndex = 12
        Me.Label17.Text = "Type"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbOrdType
        '
        Me.cmbOrdType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrdType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrdType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOrdType.FormattingEnabled = True
        Me.cmbOrdType.Items.AddRange(New Object() {"Buy", "Sell"})
        Me.cmbOrdType.Location = New System.Drawing.Point(514, 113)
        Me.cmbOrdType.Name = "cmbOrdType"
        Me.cmbOrdType.Size = New System.Drawing.Size(61, 24)
        Me.cmbOrdType.TabIndex = 13
        '
        'chkAlertSetting
        '
        Me.chkAlertSetting.FlatAppearance.CheckedBackColor = System.Drawing.Color.Yellow
        Me.chkAlertSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAlertSetting.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.chkAlertSetting.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.chkAlertSetting.Location = New System.Drawing.Point(678, 113)
        Me.chkAlertSetting.Name = "chkAlertSetting"
        Me.chkAlertSetting.Size = New System.Drawing.Size(100, 21)
        Me.chkAlertSetting.TabIndex = 16
        Me.chkAlertSetting.Text = "Alert Settings"
        Me.chkAlertSetting.UseVisualStyleBackColor = True
        '
        'lblReplyText
        '
        Me.lblReplyText.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReplyText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplyText.ForeColor = System.Drawing.Color.Blue
        Me.lblReplyText.Location = New System.Drawing.Point(27, 148)
        Me.lblReplyText.Name = "lblReplyText"
        Me.lblReplyText.Size = New System.Drawing.Size(802, 19)
        Me.lblReplyText.TabIndex = 47
        Me.lblReplyText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReplyImage
        '
        Me.lblReplyImage.BackColor = System.Drawing.Color.Ivory
        Me.lblReplyImage.Image = CType(resources.GetObject("lblReplyImage.Image"), System.Drawing.Image)
        Me.lblReplyImage.Location = New System.Drawing.Point(6, 148)
        Me.lblReplyImage.Name = "lblReplyImage"
        Me.lblReplyImage.Size = New System.Drawing.Size(21, 19)
        Me.lblReplyImage.TabIndex = 46
        '
        'ipClientCode
        '
        Me.ipClientCode.AllowClipboardKeys = True
        Me.ipClientCode.AllowNull = True
        Me.ipClientCode.AutoCase = FarPoint.Win.Input.AutoCase.Upper
        Me.ipClientCode.AutoHeight = False
        Me.ipClientCode.Border = EmptyBorder4
        Me.ipClientCode.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipClientCode.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.SelectAll
        Me.ipClientCode.Enabled = False
        Me.ipClientCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipClientCode.Location = New System.Drawing.Point(228, 113)
        Me.ipClientCode.MarginLeft = 2
        Me.ipClientCode.MarginTop = 3
        Me.ipClientCode.MaxLength = 11
        Me.ipClientCode.Name = "ipClientCode"
        Me.ipClientCode.Size = New System.Drawing.Size(130, 21)
        Me.ipClientCode.TabIndex = 7
        Me.ipClientCode.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label2.Location = New System.Drawing.Point(582, 98)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Order Type"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbTranType
        '
        Me.cmbTranType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTranType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbTranType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTranType.FormattingEnabled = True
        Me.cmbTranType.Items.AddRange(New Object() {"Limit", "PFRK"})
        Me.cmbTranType.Location = New System.Drawing.Point(582, 113)
        Me.cmbTranType.Name = "cmbTranType"
        Me.cmbTranType.Size = New System.Drawing.Size(89, 24)
        Me.cmbTranType.TabIndex = 15
        '
        'lblNearMonth
        '
        Me.lblNearMonth.BackColor = System.Drawing.Color.DarkRed
        Me.lblNearMonth.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNearMonth.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblNearMonth.Location = New System.Drawing.Point(0, 0)
        Me.lblNearMonth.Name = "lblNearMonth"
        Me.lblNearMonth.Size = New System.Drawing.Size(369, 13)
        Me.lblNearMonth.TabIndex = 48
        Me.lblNearMonth.Text = "SELL NEAR MONTH "
        Me.lblNearMonth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFarMonth
        '
        Me.lblFarMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblFarMonth.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFarMonth.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lblFarMonth.Location = New System.Drawing.Point(0, 0)
        Me.lblFarMonth.Name = "lblFarMonth"
        Me.lblFarMonth.Size = New System.Drawing.Size(369, 13)
        Me.lblFarMonth.TabIndex = 49
        Me.lblFarMonth.Text = "BUY FAR MONTH "
        Me.lblFarMonth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label3.Location = New System.Drawing.Point(183, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 52
        Me.Label3.Text = "Maturity"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label20.Location = New System.Drawing.Point(97, 15)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(85, 13)
        Me.Label20.TabIndex = 51
        Me.Label20.Text = "Product Type"
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label21.Location = New System.Drawing.Point(4, 15)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(85, 13)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "Asset Code"
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label22.Location = New System.Drawing.Point(280, 15)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(85, 13)
        Me.Label22.TabIndex = 56
        Me.Label22.Text = "Order Price"
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.Label23.Location = New System.Drawing.Point(280, 15)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(85, 13)
        Me.Label23.TabIndex = 58
        Me.Label23.Text = "Order Price"
        '
        'lblSellAssetCode
        '
        Me.lblSellAssetCode.BackColor = System.Drawing.Color.White
        Me.lblSellAssetCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblSellAssetCode.ForeColor = System.Drawing.Color.Black
        Me.lblSellAssetCode.Location = New System.Drawing.Point(4, 30)
        Me.lblSellAssetCode.Name = "lblSellAssetCode"
        Me.lblSellAssetCode.Size = New System.Drawing.Size(85, 21)
        Me.lblSellAssetCode.TabIndex = 60
        Me.lblSellAssetCode.Text = "Asset Code"
        Me.lblSellAssetCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSellProdType
        '
        Me.lblSellProdType.BackColor = System.Drawing.Color.White
        Me.lblSellProdType.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblSellProdType.ForeColor = System.Drawing.Color.Black
        Me.lblSellProdType.Location = New System.Drawing.Point(97, 30)
        Me.lblSellProdType.Name = "lblSellProdType"
        Me.lblSellProdType.Size = New System.Drawing.Size(78, 21)
        Me.lblSellProdType.TabIndex = 61
        Me.lblSellProdType.Text = "Product Type"
        Me.lblSellProdType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSellMaturity
        '
        Me.lblSellMaturity.BackColor = System.Drawing.Color.White
        Me.lblSellMaturity.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblSellMaturity.ForeColor = System.Drawing.Color.Black
        Me.lblSellMaturity.Location = New System.Drawing.Point(183, 30)
        Me.lblSellMaturity.Name = "lblSellMaturity"
        Me.lblSellMaturity.Size = New System.Drawing.Size(85, 21)
        Me.lblSellMaturity.TabIndex = 62
        Me.lblSellMaturity.Text = "Maturity"
        Me.lblSellMaturity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBuyMaturity
        '
        Me.lblBuyMaturity.BackColor = System.Drawing.Color.White
        Me.lblBuyMaturity.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblBuyMaturity.ForeColor = System.Drawing.Color.Black
        Me.lblBuyMaturity.Location = New System.Drawing.Point(183, 30)
        Me.lblBuyMaturity.Name = "lblBuyMaturity"
        Me.lblBuyMaturity.Size = New System.Drawing.Size(85, 21)
        Me.lblBuyMaturity.TabIndex = 65
        Me.lblBuyMaturity.Text = "Maturity"
        Me.lblBuyMaturity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBuyProdType
        '
        Me.lblBuyProdType.BackColor = System.Drawing.Color.White
        Me.lblBuyProdType.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblBuyProdType.ForeColor = System.Drawing.Color.Black
        Me.lblBuyProdType.Location = New System.Drawing.Point(97, 30)
        Me.lblBuyProdType.Name = "lblBuyProdType"
        Me.lblBuyProdType.Size = New System.Drawing.Size(78, 21)
        Me.lblBuyProdType.TabIndex = 64
        Me.lblBuyProdType.Text = "Product Type"
        Me.lblBuyProdType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBuyAssestCode
        '
        Me.lblBuyAssestCode.BackColor = System.Drawing.Color.White
        Me.lblBuyAssestCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblBuyAssestCode.ForeColor = System.Drawing.Color.Black
        Me.lblBuyAssestCode.Location = New System.Drawing.Point(4, 30)
        Me.lblBuyAssestCode.Name = "lblBuyAssestCode"
        Me.lblBuyAssestCode.Size = New System.Drawing.Size(85, 21)
        Me.lblBuyAssestCode.TabIndex = 63
        Me.lblBuyAssestCode.Text = "Asset Code"
        Me.lblBuyAssestCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOrdPriceNear
        '
        Me.lblOrdPriceNear.BackColor = System.Drawing.Color.White
        Me.lblOrdPriceNear.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblOrdPriceNear.ForeColor = System.Drawing.Color.Black
        Me.lblOrdPriceNear.Location = New System.Drawing.Point(276, 30)
        Me.lblOrdPriceNear.Name = "lblOrdPriceNear"
        Me.lblOrdPriceNear.Size = New System.Drawing.Size(89, 21)
        Me.lblOrdPriceNear.TabIndex = 66
        Me.lblOrdPriceNear.Text = "lblOrderPriceNear"
        Me.lblOrdPriceNear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOrderFarPrice
        '
        Me.lblOrderFarPrice.BackColor = System.Drawing.Color.White
        Me.lblOrderFarPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lblOrderFarPrice.ForeColor = System.Drawing.Color.Black
        Me.lblOrderFarPrice.Location = New System.Drawing.Point(276, 30)
        Me.lblOrderFarPrice.Name = "lblOrderFarPrice"
        Me.lblOrderFarPrice.Size = New System.Drawing.Size(89, 21)
        Me.lblOrderFarPrice.TabIndex = 67
        Me.lblOrderFarPrice.Text = "lblOrderPriceNear"
        Me.lblOrderFarPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlNrMonth
        '
        Me.pnlNrMonth.BackColor = System.Drawing.Color.Red
        Me.pnlNrMonth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNrMonth.Controls.Add(Me.lblNearMonth)
        Me.pnlNrMonth.Controls.Add(Me.Label4)
        Me.pnlNrMonth.Controls.Add(Me.lblOrdPriceNear)
        Me.pnlNrMonth.Controls.Add(Me.Label5)
        Me.pnlNrMonth.Controls.Add(Me.Label6)
        Me.pnlNrMonth.Controls.Add(Me.Label22)
        Me.pnlNrMonth.Controls.Add(Me.lblSellAssetCode)
        Me.pnlNrMonth.Controls.Add(Me.lblSellMaturity)
        Me.pnlNrMonth.Controls.Add(Me.lblSellProdType)
        Me.pnlNrMonth.Location = New System.Drawing.Point(6, 33)
        Me.pnlNrMonth.Name = "pnlNrMonth"
        Me.pnlNrMonth.Size = New System.Drawing.Size(369, 57)
        Me.pnlNrMonth.TabIndex = 68
        '
        'pnlFrMonth
        '
        Me.pnlFrMonth.BackColor = System.Drawing.Color.Blue
        Me.pnlFrMonth.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFrMonth.Controls.Add(Me.lblFarMonth)
        Me.pnlFrMonth.Controls.Add(Me.Label21)
        Me.pnlFrMonth.Controls.Add(Me.lblOrderFarPrice)
        Me.pnlFrMonth.Controls.Add(Me.Label20)
        Me.pnlFrMonth.Controls.Add(Me.lblBuyMaturity)
        Me.pnlFrMonth.Controls.Add(Me.Label3)
        Me.pnlFrMonth.Controls.Add(Me.lblBuyProdType)
        Me.pnlFrMonth.Controls.Add(Me.Label23)
        Me.pnlFrMonth.Controls.Add(Me.lblBuyAssestCode)
        Me.pnlFrMonth.Location = New System.Drawing.Point(381, 33)
        Me.pnlFrMonth.Name = "pnlFrMonth"
        Me.pnlFrMonth.Size = New System.Drawing.Size(369, 57)
        Me.pnlFrMonth.TabIndex = 69
        '
        'frmOrderSpread
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Blue
        Me.ClientSize = New System.Drawing.Size(835, 175)
        Me.Controls.Add(Me.pnlFrMonth)
        Me.Controls.Add(Me.pnlNrMonth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbTranType)
        Me.Controls.Add(Me.ipClientCode)
        Me.Controls.Add(Me.lblReplyText)
        Me.Controls.Add(Me.lblReplyImage)
        Me.Controls.Add(Me.chkAlertSetting)
        Me.Controls.Add(Me.cmbOrdType)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ipNoDays)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cmbRetention)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmbClientCode)
        Me.Controls.Add(Me.cmbClientType)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ipOrdPrice)
        Me.Controls.Add(Me.ipOrdQty)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmOrderSpread"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Spread Order Entry"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlNrMonth.ResumeLayout(False)
        Me.pnlFrMonth.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpCurrency
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbClientType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbRetention As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ipNoDays As FarPoint.Win.Input.FpInteger
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnLimit As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents cmbOrdType As System.Windows.Forms.ComboBox
    Friend WithEvents chkAlertSetting As System.Windows.Forms.CheckBox
    Friend WithEvents lblReplyText As System.Windows.Forms.Label
    Friend WithEvents lblReplyImage As System.Windows.Forms.Label
    Friend WithEvents lblSeriesName As System.Windows.Forms.Label
    Friend WithEvents ipClientCode As FarPoint.Win.Input.FpText
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTranType As System.Windows.Forms.ComboBox
    Friend WithEvents lblNearMonth As System.Windows.Forms.Label
    Friend WithEvents lblFarMonth As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents lblSellAssetCode As System.Windows.Forms.Label
    Friend WithEvents lblSellProdType As System.Windows.Forms.Label
    Friend WithEvents lblSellMaturity As System.Windows.Forms.Label
    Friend WithEvents lblBuyMaturity As System.Windows.Forms.Label
    Friend WithEvents lblBuyProdType As System.Windows.Forms.Label
    Friend WithEvents lblBuyAssestCode As System.Windows.Forms.Label
    Friend WithEvents lblOrdPriceNear As System.Windows.Forms.Label
    Friend WithEvents lblOrderFarPrice As System.Windows.Forms.Label
    Friend WithEvents lblSeriesSell As System.Windows.Forms.Label
    Friend WithEvents lblSeriesBuy As System.Windows.Forms.Label
    Friend WithEvents pnlNrMonth As System.Windows.Forms.Panel
    Friend WithEvents pnlFrMonth As System.Windows.Forms.Panel
End Class
