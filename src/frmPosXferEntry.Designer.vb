<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPosXferEntry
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPosXferEntry))
        Dim EmptyBorder1 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Dim EmptyBorder2 As FarPoint.Win.Input.EmptyBorder = New FarPoint.Win.Input.EmptyBorder()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbClientCode = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ipOrdPrice = New FarPoint.Win.Input.FpCurrency()
        Me.ipOrdQty = New FarPoint.Win.Input.FpInteger()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbSeriesCode = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnSell = New System.Windows.Forms.Button()
        Me.btnBuy = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(6, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(21, 18)
        Me.Label3.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Ivory
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(33, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(410, 15)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Posotion Transfer Request Feedback"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(298, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "Client Code"
        '
        'cmbClientCode
        '
        Me.cmbClientCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClientCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientCode.FormattingEnabled = True
        Me.cmbClientCode.Location = New System.Drawing.Point(301, 26)
        Me.cmbClientCode.Name = "cmbClientCode"
        Me.cmbClientCode.Size = New System.Drawing.Size(142, 21)
        Me.cmbClientCode.TabIndex = 36
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(203, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 13)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Price"
        '
        'ipOrdPrice
        '
        Me.ipOrdPrice.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Right
        Me.ipOrdPrice.AllowClipboardKeys = True
        Me.ipOrdPrice.AutoHeight = False
        Me.ipOrdPrice.Border = EmptyBorder1
        Me.ipOrdPrice.ButtonMarginColor = System.Drawing.SystemColors.Control
        Me.ipOrdPrice.CurrencySymbol = "Rs.  "
        Me.ipOrdPrice.DecimalPlaces = 2
        Me.ipOrdPrice.DecimalSeparator = "."
        Me.ipOrdPrice.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.Select
        Me.ipOrdPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdPrice.Location = New System.Drawing.Point(206, 26)
        Me.ipOrdPrice.MarginRight = 2
        Me.ipOrdPrice.MarginTop = 3
        Me.ipOrdPrice.MaxValue = New Decimal(New Integer() {999999900, 0, 0, 131072})
        Me.ipOrdPrice.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ipOrdPrice.Name = "ipOrdPrice"
        Me.ipOrdPrice.NumberGroupSeparator = ","
        Me.ipOrdPrice.Size = New System.Drawing.Size(89, 21)
        Me.ipOrdPrice.TabIndex = 34
        Me.ipOrdPrice.Text = "0"
        '
        'ipOrdQty
        '
        Me.ipOrdQty.AlignHorz = FarPoint.Win.Input.HorizontalAlignment.Right
        Me.ipOrdQty.AllowClipboardKeys = True
        Me.ipOrdQty.AutoHeight = False
        Me.ipOrdQty.Border = EmptyBorder2
        Me.ipOrdQty.ButtonMarginColor = System.Drawing.Color.Black
        Me.ipOrdQty.ButtonWidth = 15
        Me.ipOrdQty.EditModeCursorPosition = FarPoint.Win.Input.EditModeCursorPosition.Select
        Me.ipOrdQty.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipOrdQty.Location = New System.Drawing.Point(139, 26)
        Me.ipOrdQty.MarginRight = 2
        Me.ipOrdQty.MarginTop = 3
        Me.ipOrdQty.MaxValue = 99999
        Me.ipOrdQty.MinValue = 0
        Me.ipOrdQty.Name = "ipOrdQty"
        Me.ipOrdQty.Size = New System.Drawing.Size(61, 20)
        Me.ipOrdQty.TabIndex = 33
        Me.ipOrdQty.Text = "0"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(136, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Quantity"
        '
        'cmbSeriesCode
        '
        Me.cmbSeriesCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeriesCode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSeriesCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSeriesCode.FormattingEnabled = True
        Me.cmbSeriesCode.Items.AddRange(New Object() {"Cardamom", "Jute", "Pepper", "Rubber"})
        Me.cmbSeriesCode.Location = New System.Drawing.Point(9, 25)
        Me.cmbSeriesCode.Name = "cmbSeriesCode"
        Me.cmbSeriesCode.Size = New System.Drawing.Size(124, 21)
        Me.cmbSeriesCode.TabIndex = 31
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(6, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 13)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Series Code"
        '
        'btnSell
        '
        Me.btnSell.BackColor = System.Drawing.SystemColors.Control
        Me.btnSell.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.btnSell.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSell.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnSell.Location = New System.Drawing.Point(458, 56)
        Me.btnSell.Name = "btnSell"
        Me.btnSell.Size = New System.Drawing.Size(60, 23)
        Me.btnSell.TabIndex = 39
        Me.btnSell.Text = "&Sell"
        Me.btnSell.UseVisualStyleBackColor = False
        '
        'btnBuy
        '
        Me.btnBuy.BackColor = System.Drawing.SystemColors.Control
        Me.btnBuy.FlatAppearance.BorderColor = System.Drawing.Color.Goldenrod
        Me.btnBuy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBuy.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnBuy.Location = New System.Drawing.Point(458, 23)
        Me.btnBuy.Name = "btnBuy"
        Me.btnBuy.Size = New System.Drawing.Size(60, 23)
        Me.btnBuy.TabIndex = 38
        Me.btnBuy.Text = "&Buy"
        Me.btnBuy.UseVisualStyleBackColor = False
        '
        'frmPosXferEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(527, 84)
        Me.Controls.Add(Me.btnSell)
        Me.Controls.Add(Me.btnBuy)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cmbClientCode)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ipOrdPrice)
        Me.Controls.Add(Me.ipOrdQty)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmbSeriesCode)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmPosXferEntry"
        Me.ShowInTaskbar = False
        Me.Text = "Position Transfer Entry"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ipOrdPrice As FarPoint.Win.Input.FpCurrency
    Friend WithEvents ipOrdQty As FarPoint.Win.Input.FpInteger
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbSeriesCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSell As System.Windows.Forms.Button
    Friend WithEvents btnBuy As System.Windows.Forms.Button
End Class
